Public Class SelectionTests
    <Fact>
    Public Sub J2_QuestionCount_ClickAndSpaceMoveTheMark()
        Dim W_form As Form1 = OpenForm()
        ' A click on the list's blank area, with no row selected, leaves the mark where it is.
        ClickRow(W_form.ListBox1, -1)
        Assert.StartsWith("＊", Items(W_form.ListBox1)(1))
        ClickRow(W_form.ListBox1, 2)
        Assert.Equal(14, CInt(W_form.ListBox1.Tag))
        Assert.Equal({False, False, True, False, False, False}, Items(W_form.ListBox1).Select(Function(W_s) W_s.StartsWith("＊")).ToArray())
        Assert.True(Items(W_form.ListBox1).Where(Function(W_s, W_i) W_i <> 2).All(Function(W_s) W_s.StartsWith("　")))
        KeyRow(W_form.ListBox1, 5)
        Assert.Equal(50, CInt(W_form.ListBox1.Tag))
        Assert.StartsWith("＊", Items(W_form.ListBox1)(5))
        Assert.StartsWith("　", Items(W_form.ListBox1)(2))
        W_form.Close()
    End Sub

    ' Unticks every row but the last by clicks, then tries the last one by W_last.
    Private Sub LastTickIsKept(ByVal W_form As Form1, ByVal W_list As ListBox, ByVal W_last As Action(Of ListBox, Integer))
        Dim W_n As Integer = W_list.Items.Count
        ' With no row selected nothing changes.
        W_last(W_list, -1)
        Assert.True(Items(W_list).All(Function(W_s) W_s.StartsWith("＊")))
        ClickRow(W_list, 0)
        Assert.StartsWith("　", Items(W_list)(0))
        ClickRow(W_list, 0)
        Assert.StartsWith("＊", Items(W_list)(0))
        For W_i As Integer = 0 To W_n - 2
            ClickRow(W_list, W_i)
        Next
        Assert.Equal("", W_form.Label1.Text)
        W_last(W_list, W_n - 1)
        Assert.StartsWith("ひとつは選択してください。", W_form.Label1.Text)
        Assert.StartsWith("＊", Items(W_list)(W_n - 1))
        ' A space on a ticked row that is not the last one still unticks it.
        KeyRow(W_list, 0)
        Assert.StartsWith("＊", Items(W_list)(0))
        KeyRow(W_list, 0)
        Assert.StartsWith("　", Items(W_list)(0))
        Assert.Equal("", W_form.Label1.Text)
    End Sub

    ' Runs LastTickIsKept on a fresh form, refusing the last row once by a click and once by Space.
    Private Sub ByClickAndSpace(ByVal W_pick As Func(Of Form1, ListBox))
        For Each W_last As Action(Of ListBox, Integer) In New Action(Of ListBox, Integer)() {AddressOf ClickRow, AddressOf KeyRow}
            Dim W_form As Form1 = OpenForm()
            LastTickIsKept(W_form, W_pick(W_form), W_last)
            W_form.Close()
        Next
    End Sub

    <Fact>
    Public Sub J3_Subjects_ToggleAndKeepTheLastTick()
        ByClickAndSpace(Function(W_form) W_form.ListBox2)
    End Sub

    <Fact>
    Public Sub J4_Years_ToggleAndKeepTheLastTick()
        ByClickAndSpace(Function(W_form) W_form.ListBox3)
    End Sub

    Private Sub InvertSwapsTicks(ByVal W_form As Form1, ByVal W_list As ListBox, ByVal W_box As CheckBox)
        W_box.Checked = True
        Assert.StartsWith("反転できません。", W_form.Label1.Text)
        Assert.False(W_box.Checked)
        Assert.True(Items(W_list).All(Function(W_s) W_s.StartsWith("＊")))
        ClickRow(W_list, 1)
        W_box.Checked = True
        Assert.False(W_box.Checked)
        Assert.Equal("", W_form.Label1.Text)
        Assert.Equal(Enumerable.Range(0, W_list.Items.Count).Select(Function(W_i) W_i = 1).ToArray(),
                     Items(W_list).Select(Function(W_s) W_s.StartsWith("＊")).ToArray())
        ' The flipped state is what the next click reads: row 1 is now the only tick.
        ClickRow(W_list, 1)
        Assert.StartsWith("ひとつは選択してください。", W_form.Label1.Text)
    End Sub

    <Fact>
    Public Sub J5_Invert_SubjectsAndYears()
        Dim W_form As Form1 = OpenForm()
        InvertSwapsTicks(W_form, W_form.ListBox2, W_form.CheckBox2)
        InvertSwapsTicks(W_form, W_form.ListBox3, W_form.CheckBox5)
        W_form.Close()
    End Sub

    <Fact>
    Public Sub J10_Panels_SwapAndListsAreBuiltOnce()
        Dim W_form As Form1 = OpenForm()
        W_form.CheckBox1.Checked = False
        Assert.True(W_form.GroupBox3.Visible)
        Assert.False(W_form.GroupBox1.Visible)
        W_form.CheckBox1.Checked = True
        Assert.True(W_form.GroupBox1.Visible)
        Assert.False(W_form.GroupBox3.Visible)
        Assert.Equal(4, W_form.ListBox2.Items.Count)
        Assert.Equal(5, W_form.ListBox3.Items.Count)
        W_form.Close()
    End Sub
End Class
