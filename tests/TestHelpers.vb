Imports System.Reflection

''' <summary>
''' Drives Form1 as a user does: a fresh working folder, the form shown, the controls' own events
''' raised, and any MessageBox answered by the button that a user would press.
''' </summary>
Module TestHelpers
    ''' <summary>
    ''' Taken when the module first loads, before any WorkFolder call moves the current directory.
    ''' </summary>
    Public ReadOnly OriginalFolder As String = IO.Directory.GetCurrentDirectory()

    Public Function WorkFolder() As String
        ' A new GUID-named folder on each call, so no results or export file carries over between
        ' forms.
        Dim W_dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "takuken_" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(W_dir)
        ' Relative paths in the form and the tests resolve here from now on.
        IO.Directory.SetCurrentDirectory(W_dir)
        Return W_dir
    End Function

    Public Function OpenForm() As Form1
        WorkFolder()
        Dim W_form As New Form1()
        W_form.Show()
        ' Lets the queued load and show work run before the test touches the form.
        Application.DoEvents()
        Return W_form
    End Function

    Public Sub Raise(ByVal W_ctrl As Control, ByVal W_name As String, ByVal W_args As EventArgs)
        ' Calls the protected On method by name through reflection, which raises the event to its
        ' handlers without focus or a real mouse.
        GetType(Control).GetMethod(W_name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(W_ctrl, New Object() {W_args})
    End Sub

    Public Sub ClickRow(ByVal W_list As ListBox, ByVal W_row As Integer)
        ' Handlers read the selection, so it is set first; -1 leaves no row selected.
        W_list.SelectedIndex = W_row
        Raise(W_list, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
    End Sub

    Public Sub KeyRow(ByVal W_list As ListBox, ByVal W_row As Integer)
        W_list.SelectedIndex = W_row
        Raise(W_list, "OnKeyUp", New KeyEventArgs(Keys.Space))
    End Sub

    Public Sub Key(ByVal W_ctrl As Control, ByVal W_key As Keys)
        ' Down then up, so handlers on either event run.
        Raise(W_ctrl, "OnKeyDown", New KeyEventArgs(W_key))
        Raise(W_ctrl, "OnKeyUp", New KeyEventArgs(W_key))
    End Sub

    ''' <summary>Presses the button captioned W_button on the next MessageBox that opens.</summary>
    Public Function Answer(ByVal W_button As String) As Timer
        ' A Windows Forms timer ticks on the UI thread, and keeps ticking inside a MessageBox's
        ' modal loop, which is where it finds the button; Form1 itself is skipped.
        Dim W_timer As New Timer With {.Interval = 200}
        AddHandler W_timer.Tick, Sub()
                                     For Each W_open As Form In Application.OpenForms
                                         For Each W_c As Control In W_open.Controls
                                             If TypeOf W_c Is Button AndAlso W_c.Text = W_button AndAlso Not TypeOf W_open Is Form1 Then
                                                 ' Stopped before the press so one dialog gets one
                                                 ' answer; the caller still disposes it.
                                                 W_timer.Stop()
                                                 CType(W_c, Button).PerformClick()
                                                 Exit Sub
                                             End If
                                         Next
                                     Next
                                 End Sub
        W_timer.Start()
        Return W_timer
    End Function

    Public Function Items(ByVal W_list As ListBox) As String()
        ' A copy of the row texts as they stand now.
        Return W_list.Items.Cast(Of Object).Select(Function(W_o) CStr(W_o)).ToArray()
    End Function
End Module
