' Handles several jobs on the main form: inverting the on/off marks of two item lists, ticking
' rows in ListBox4, loading remote pages into WebBrowser2 and WebBrowser3, and exporting picked
' questions to an HTML file. Each browser runs a Tag state machine. With Tag 1, an index page
' picks one URL and navigates to it. The next completed load parses a '#'-separated list of scroll
' offsets into l_cm or q_cm, ending with -1. Timer2 then steps WebBrowser3 through q_cm, and
' Button4_Click reads the Pick_ arrays after running Button1_Click.
Imports VB = Microsoft.VisualBasic
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Chooses the exam-name prefix of the exported file name in Button4_Click; only KN, KH, KS and
    ''' TA add a prefix.
    ''' </summary>
    Dim ID_Name As String
    ''' <summary>
    ''' Scroll offsets for WebBrowser3, ending with -1. It starts with a single element, so an upper
    ''' bound of 0 tells Timer2_Tick that no list is loaded yet.
    ''' </summary>
    Dim q_cm(0) As Long

    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents WebBrowser3 As System.Windows.Forms.WebBrowser
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Swaps every "On" and "Off" in Ch_0 and redraws the matching ListBox2 rows. The checkbox acts
    ''' as a one-shot button.
    ''' </summary>
    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        Dim xk As Long
        Dim xi As Long = 0
        Dim SM As String
        ' Resetting Checked to False below raises this event again; this guard makes that second
        ' call return at once.
        If CheckBox2.Checked = False Then Exit Sub
        If xi = 0 Then Label1.Text = ""
        xi = Array.IndexOf(Ch_0, "Off")
        ' Inverting needs at least one "Off" entry, because otherwise every entry would end up
        ' off.
        If xi < 0 Then
            Label1.Text = "反転できません。" & vbCrLf
            CheckBox2.Checked = False
            Exit Sub
        End If
        CheckBox2.Checked = False
        ' Swapping goes through the temporary "$On"/"$Off" marks so that entries just turned on
        ' aren't caught by the pass that turns entries off.
        Do
            xi = Array.IndexOf(Ch_0, "On")
            If xi < 0 Then Exit Do
            Ch_0(xi) = "$On"
        Loop
        Do
            xi = Array.IndexOf(Ch_0, "Off")
            If xi < 0 Then Exit Do
            Ch_0(xi) = "$Off"
        Loop
        Do
            xi = Array.IndexOf(Ch_0, "$Off")
            If xi < 0 Then Exit Do
            Ch_0(xi) = "On"
            xk = xi
            ' Three Ch_0 entries belong to each ListBox2 row. For example, index 7 gives Int(7/3)
            ' = 2, so row 2 is marked.
            If xk <> 0 Then xk = Int(xk / 3)
            SM = ListBox2.Items(xk)
            ' The first character of a row is its mark: "＊" for on and a full-width space for off.
            SM = "＊" & Mid(SM, 2)
            ListBox2.Items(xk) = SM
        Loop
        Do
            xi = Array.IndexOf(Ch_0, "$On")
            If xi < 0 Then Exit Do
            Ch_0(xi) = "Off"
            xk = xi
            If xk <> 0 Then xk = Int(xk / 3)
            SM = ListBox2.Items(xk)
            SM = "　" & Mid(SM, 2)
            ListBox2.Items(xk) = SM
        Loop
    End Sub

    ''' <summary>
    ''' Assigning DocumentText raises WebBrowser2.DocumentCompleted, so that handler also runs on
    ''' this banner page.
    ''' </summary>
    Private Sub Button3_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button3.MouseUp
        Dim SM As String = ""
        Dim Quote As String

        Quote = """"
        SM = SM & "<html><head><title></title></head>"
        SM = SM & "<body marginheight=0 marginwidth=0 topmargin=0 leftmargin=0>"
        SM = SM & "<p><a href=" & Quote & "http://sponsor.example/" & Quote & " target=" & Quote & "_blank" & Quote & ">" & _
        "<img src=" & Quote & "c:\banner.gif" & Quote & " width=" & Quote & "140px" & Quote & " height=" & Quote & "70px" & Quote & " alt =" & Quote & _
        "株式会社サンプル" & Quote & " align=" & Quote & "bottom" & Quote & "></a> </P>"
        SM = SM & "</body></html>" & vbCrLf
        WebBrowser2.DocumentText = SM
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub GroupBox1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox1.Enter
    End Sub

    Private Sub WebBrowser1_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs)
    End Sub

    Private Sub GroupBox7_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub CheckBox3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Advances WebBrowser3 to the next offset in q_cm. It wraps to the first offset at the -1
    ''' terminator, and it also starts from the first offset when the current ScrollTop isn't in the
    ''' list.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        Dim xj As Long
        Dim tp As Long

        xj = UBound(q_cm)
        If CheckBox4.Checked = False Then Exit Sub
        If xj <> 0 Then
            tp = WebBrowser3.Document.Body.ScrollTop
            xj = Array.IndexOf(q_cm, tp)
            ' Example: with q_cm = {120, 480, -1} and ScrollTop at 480, the index goes from 1 to
            ' 2. q_cm(2) is -1, so it wraps to 0 and scrolls to 120.
            If xj < 0 Then xj = -1
            xj = xj + 1
            If q_cm(xj) < 0 Then xj = 0
            WebBrowser3.Document.Body.ScrollTop = q_cm(xj)
            ' After the first step, later ticks wait 180000 ms instead of the 6000 ms set when the
            ' list loads.
            Timer2.Interval = 180000
        End If
    End Sub

    ''' <summary>
    ''' First pass (hidden, Tag 1): reads the entry count after the "0423ID" marker and navigates to
    ''' one of the URLs that follow. Later passes parse the offsets after the marker into l_cm.
    ''' </summary>
    Private Sub WebBrowser2_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser2.DocumentCompleted
        Dim SM As String
        Dim CM() As String
        Dim xi As Long
        Dim xj As Long
        Dim CM_Count As Integer
        Dim xp As Integer

        xi = 0
        If WebBrowser2.Visible = False And WebBrowser2.Tag = 1 Then
            SM = WebBrowser2.DocumentText
            CM = Split(SM, "#", -1)
            xi = Array.IndexOf(CM, "0423ID")
            If xi < 0 Then Exit Sub
            CM_Count = Val(CM(xi + 1))
            ' The chosen entry is c_sec() Mod the count. For example, a count of 3 and a c_sec()
            ' of 7 give 1, so the browser opens CM(xi + 3), the second URL.
            xj = c_sec() Mod CM_Count
            WebBrowser2.Tag = 2
            xi = xi + 2
            SM = CM(xi + xj)
            WebBrowser2.Navigate(SM)
            ' Returns here so that the index page itself isn't parsed as an offset list.
            Exit Sub
        End If

        If WebBrowser2.Visible = False And WebBrowser2.Tag = 2 Then
            SM = WebBrowser2.DocumentText
            xp = 0
            WebBrowser2.Tag = 3
            SM = WebBrowser2.DocumentText
        End If

        xp = 0
        l_cm(xp) = -1
        SM = WebBrowser2.DocumentText
        CM = Split(SM, "#", -1)
        xi = Array.IndexOf(CM, "0423ID")
        If xi < 0 Then Exit Sub
        xi = xi + 1
        xp = 0
        ' Moves the entries after the marker to the front of CM until "end". For example,
        ' "a#0423ID#120#480#end#" leaves CM = {"120", "480"} with xp = 2.
        Do
            CM(xp) = CM(xi + xp)
            If CM(xi + xp) = "end" Then Exit Do
            xp = xp + 1
        Loop
        If xp < 1 Then Exit Sub
        ReDim Preserve CM(xp - 1)
        ' One extra slot holds the -1 terminator that marks the end of the offsets.
        ReDim Preserve l_cm(xp)
        c_Rnd_St(CM)
        For xj = 0 To UBound(CM)
            l_cm(xj) = Val(CM(xj))
        Next xj
        l_cm(xj) = -1
        WebBrowser2.Document.Body.ScrollTop = l_cm(0)
        SM = WebBrowser2.DocumentText
        ' The browser is shown only after a successful parse, so later loads skip both
        ' hidden-state branches.
        WebBrowser2.Visible = True
        Timer1.Interval = 5000
    End Sub

    Private Sub GroupBox3_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)

    End Sub

    Private Sub WebBrowser4_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs)

    End Sub

    ''' <summary>
    ''' Follows the same steps as WebBrowser2_DocumentCompleted, but uses the "04233ID" marker and
    ''' fills q_cm for Timer2_Tick.
    ''' </summary>
    Private Sub WebBrowser3_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser3.DocumentCompleted
        Dim SM As String
        Dim CM() As String
        Dim xi As Long
        Dim xj As Long
        Dim CM_Count As Integer
        Dim xp As Integer

        xi = 0
        If WebBrowser3.Visible = False And WebBrowser3.Tag = 1 Then
            SM = WebBrowser3.DocumentText
            CM = Split(SM, "#", -1)
            xi = Array.IndexOf(CM, "04233ID")
            If xi < 0 Then Exit Sub
            CM_Count = Val(CM(xi + 1))
            xj = c_sec() Mod CM_Count
            WebBrowser3.Tag = 2
            xi = xi + 2
            WebBrowser3.Navigate(CM(xi + xj))
            Exit Sub
        End If

        If WebBrowser3.Visible = False And WebBrowser3.Tag = 2 Then WebBrowser3.Tag = 3

        xp = 0
        q_cm(xp) = -1
        SM = WebBrowser3.DocumentText
        CM = Split(SM, "#", -1)
        xi = Array.IndexOf(CM, "04233ID")
        If xi < 0 Then Exit Sub
        xi = xi + 1
        xp = 0
        Do
            CM(xp) = CM(xi + xp)
            If CM(xi + xp) = "end" Then Exit Do
            xp = xp + 1
        Loop
        If xp < 1 Then Exit Sub
        ReDim Preserve CM(xp - 1)
        ReDim Preserve q_cm(xp)
        c_Rnd_St(CM)
        For xj = 0 To UBound(CM)
            q_cm(xj) = Val(CM(xj))
        Next xj
        q_cm(xj) = -1
        ' Starts at the first offset. Timer2_Tick continues from here after 6000 ms.
        WebBrowser3.Document.Body.ScrollTop = q_cm(0)
        WebBrowser3.Visible = True
        Timer2.Interval = 6000
    End Sub

    Private Sub CheckBox5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' The Space key toggles the tick of the selected ListBox4 row, using the same rules as a mouse
    ''' click.
    ''' </summary>
    Private Sub ListBox4_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListBox4.KeyUp
        Dim xi As Long
        Dim SM As String
        Dim CDic As Long
        Dim ListCount As Long
        Dim CDic_Key As Long
        Dim nn As Long
        If e.KeyCode <> Keys.Space Then Exit Sub
        ListCount = ListBox4.Items.Count
        CDic_Key = ListBox4.Tag
        If CDic_Key < 0 Then
        End If
        CDic = 0
        If CDic = 0 Then Label1.Text = ""
        xi = ListBox4.SelectedIndex
        If xi < 0 Then Exit Sub
        SM = ListBox4.Items(xi)
        If Mid(SM, 1, 1) = "　" Then
            ' Bit xi of Tag follows the tick of row xi. Ticking is always allowed, but unticking
            ' happens only while another row stays ticked, so at least one row remains ticked. With
            ' no row selected nothing happens.
            ListBox4.Tag = ListBox4.Tag Xor (2 ^ xi)
            SM = "＊" & Mid(SM, 2)
            ListBox4.Items(xi) = SM
            Exit Sub
        End If
        CDic = -1
        ' Looks for any other ticked row. Without one, unticking is refused and a message is shown
        ' in Label1.
        For nn = 0 To (ListBox4.Items.Count - 1)
            SM = ListBox4.Items(nn)
            If nn <> xi And Mid(SM, 1, 1) = "＊" Then
                CDic = nn
                Exit For
            End If
        Next nn
        If CDic >= 0 Then
            SM = ListBox4.Items(xi)
            ListBox4.Tag = ListBox4.Tag Xor (2 ^ xi)
            SM = "　" & Mid(SM, 2)
            ListBox4.Items(xi) = SM
        Else
            Label1.Text = "ひとつは選択してください。" & vbCrLf
        End If
    End Sub

    ''' <summary>
    ''' Does the same as ListBox4_KeyUp on every mouse release over the list, without checking which
    ''' key or button was used.
    ''' </summary>
    Private Sub ListBox4_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListBox4.MouseUp
        Dim xi As Long
        Dim SM As String
        Dim CDic As Long
        Dim ListCount As Long
        Dim CDic_Key As Long
        Dim nn As Long
        ListCount = ListBox4.Items.Count
        CDic_Key = ListBox4.Tag
        If CDic_Key < 0 Then
        End If
        CDic = 0
        If CDic = 0 Then Label1.Text = ""
        xi = ListBox4.SelectedIndex
        If xi < 0 Then Exit Sub
        SM = ListBox4.Items(xi)
        If Mid(SM, 1, 1) = "　" Then
            ' Ticking is always allowed. It flips bit xi of Tag and marks the row with "＊".
            ListBox4.Tag = ListBox4.Tag Xor (2 ^ xi)
            SM = "＊" & Mid(SM, 2)
            ListBox4.Items(xi) = SM
            Exit Sub
        End If
        CDic = -1
        For nn = 0 To (ListBox4.Items.Count - 1)
            SM = ListBox4.Items(nn)
            If nn <> xi And Mid(SM, 1, 1) = "＊" Then
                CDic = nn
                Exit For
            End If
        Next nn
        ' A row is unticked only when another row is still ticked.
        If CDic >= 0 Then
            SM = ListBox4.Items(xi)
            ListBox4.Tag = ListBox4.Tag Xor (2 ^ xi)
            SM = "　" & Mid(SM, 2)
            ListBox4.Items(xi) = SM
        Else
            Label1.Text = "ひとつは選択してください。" & vbCrLf
        End If
    End Sub

    Private Sub ListBox4_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub ListBox3_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox3.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Does the same as CheckBox2_CheckedChanged, but for LBc_03 and ListBox3, with three entries
    ''' per row.
    ''' </summary>
    Private Sub CheckBox5_CheckedChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox5.CheckedChanged
        Dim xk As Long
        Dim xi As Long = 0
        Dim SM As String
        If CheckBox5.Checked = False Then Exit Sub
        If xi = 0 Then Label1.Text = ""
        xi = Array.IndexOf(LBc_03, "Off")
        If xi < 0 Then
            Label1.Text = "反転できません。" & vbCrLf
            CheckBox5.Checked = False
            Exit Sub
        End If
        CheckBox5.Checked = False
        Do
            xi = Array.IndexOf(LBc_03, "On")
            If xi < 0 Then Exit Do
            LBc_03(xi) = "$On"
        Loop
        Do
            xi = Array.IndexOf(LBc_03, "Off")
            If xi < 0 Then Exit Do
            LBc_03(xi) = "$Off"
        Loop
        Do
            xi = Array.IndexOf(LBc_03, "$Off")
            If xi < 0 Then Exit Do
            LBc_03(xi) = "On"
            xk = xi
            If xk <> 0 Then xk = Int(xk / 3)
            SM = ListBox3.Items(xk)
            SM = "＊" & Mid(SM, 2)
            ListBox3.Items(xk) = SM
        Loop
        Do
            xi = Array.IndexOf(LBc_03, "$On")
            If xi < 0 Then Exit Do
            LBc_03(xi) = "Off"
            xk = xi
            If xk <> 0 Then xk = Int(xk / 3)
            SM = ListBox3.Items(xk)
            SM = "　" & Mid(SM, 2)
            ListBox3.Items(xk) = SM
        Loop
    End Sub

    ''' <summary>
    ''' Builds one HTML document with a page for each picked question, followed by an answer table.
    ''' After a Yes/No prompt, it writes the document to the current directory under a time-stamped
    ''' name.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim SMA As String
        Dim SMB As String
        Dim SMC As String
        Dim SMD As String
        Dim SME As String
        Dim xj As Long
        Dim xk As Long
        Dim SMM As String
        Dim SMN As String
        Dim SMO As String
        Dim fn As System.IO.StreamWriter
        Dim xo As Long
        Dim SMS As String

        Button1_Click(sender, e)

        xo = UBound(Pick_Naiyo)
        ' Stops when Pick_Naiyo has an upper bound of 0 after Button1_Click has run.
        If xo = 0 Then Exit Sub
        ' The page-break paragraph is written as "</$p>" so that the "</p>" removal below leaves
        ' it intact. The last Replace restores it.
        SMM = "<p class=@newPage@></$p><BR>"
        SMN = Replace(SMM, "@", """")
        SMM = ""
        For xj = 0 To UBound(Pick_Up)
            SMM = SMM & "<BR>" & Pick_Tit(xj) & "<BR>" & Pick_Naiyo(xj)
            SMM = SMM & "<BR>＞<BR>" & vbCrLf
            SMM = SMM & SMN & vbCrLf
        Next xj
        ' Removes document and paragraph tags from the question text so that it can be placed
        ' inside the single body built here.
        SMM = Replace(SMM, "<html>", vbCrLf)
        SMM = Replace(SMM, "</html>", vbCrLf)
        SMM = Replace(SMM, "<head>", vbCrLf)
        SMM = Replace(SMM, "</head>", vbCrLf)
        SMM = Replace(SMM, "<title>", vbCrLf)
        SMM = Replace(SMM, "</title>", vbCrLf)
        SMM = Replace(SMM, "<body>", vbCrLf)
        SMM = Replace(SMM, "</body>", vbCrLf)
        SMM = Replace(SMM, "<p>", vbCrLf)
        SMM = Replace(SMM, "</p>", vbCrLf)
        SMM = Replace(SMM, "<B>", vbCrLf)
        SMM = Replace(SMM, "</B>", vbCrLf)
        SMM = Replace(SMM, "</$p>", "</p>")

        SMA = "<B>" & vbCrLf & SMM & "</B>" & vbCrLf

        SMB = CM_02_HTML

        SMO = "　<a href=""" & SMB & """> もっと過去問題が豊富です!乙式ダウンサイトへGO <BR></a>"
        SMC = "</P></B>" & vbCrLf & _
        "<p class=MsoNormal><B><BR><BR>　" & Me.Text & SMO & Pick_Hed & "<BR>" & vbCrLf
        SMC = SMC & "<table border=""5"" cellspacing=""15"" cellpadding=""10"">"
        SMC = SMC & "<tr>" & vbCrLf
        SMC = SMC & "  <td>　　　出題　　　</td>" & vbCrLf
        SMC = SMC & "  <td>正解</td>" & vbCrLf
        SMC = SMC & "</tr>" & vbCrLf
        xo = UBound(Pick_Up)
        ' Each row pairs a question title from Pick_Tit with its answer from Pick_Kotae.
        For xk = 0 To xo
            SMC = SMC & "<tr>" & vbCrLf
            SMC = SMC & "  <td>" & Pick_Tit(xk) & "</td>" & vbCrLf
            If Pick_St(xk) = "" Then
                SMS = "NULL"
            Else
                SMS = Pick_St(xk)
            End If
            SMC = SMC & "  <td>" & Pick_Kotae(xk) & "</td>" & vbCrLf
            SMC = SMC & "</tr>" & vbCrLf
        Next xk
        SMC = SMC & "</table></B></P>" & vbCrLf
        SMM = "<p class=@newPage@></$p><BR>"
        SMN = Replace(SMM, "@", """")
        SME = SMC
        SMD = Me.Text & Pick_Hed

        SMC = ""
        SMC = SMC & "<!-- Ver0.675-->" & vbCrLf
        SMC = SMC & "<html><head><title>" & SMD & "</title>" & vbCrLf
        SMM = "<style type=@text/css@><!--"
        SMM = Replace(SMM, "@", """")
        SMC = SMC & SMM & vbCrLf
        ' The newPage class makes each question paragraph start on a new printed page.
        SMC = SMC & ".newPage { page-break-before: always; }" & vbCrLf
        SMC = SMC & "--></style>" & vbCrLf
        SMC = SMC & "</head>" & vbCrLf
        SMM = SMC & SMA & SME & vbCrLf
        SMM = SMM & "</html>" & vbCrLf

        SMD = System.DateTime.Now
        ' Turns the date and time text into the file name. Only the first two slashes, the first
        ' space and the first two colons are replaced, then a final suffix is added. Separators
        ' that aren't present are left as they are.
        SMD = Replace(SMD, "/", "年", 1, 1)
        SMD = Replace(SMD, "/", "月", 1, 1)
        SMD = Replace(SMD, " ", "日", 1, 1)
        SMD = Replace(SMD, ":", "時", 1, 1)
        SMD = Replace(SMD, ":", "分", 1, 1)
        SMD = SMD & "秒"

        If ID_Name = "KN" Then SMD = "看護師国家試験_" & SMD
        If ID_Name = "KH" Then SMD = "介護福祉士試験_" & SMD
        If ID_Name = "KS" Then SMD = "介護支援専門員_" & SMD
        If ID_Name = "TA" Then SMD = "宅地建物取引主任者_" & SMD

        SMD = IO.Directory.GetCurrentDirectory & "\" & SMD & ".html"

        SMA = MessageBox.Show(SMD & vbCrLf & "出題はHTMLファイルに出力されます。よろしいですか？", "出題ファイル", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
        ' Nothing is written unless Yes is chosen.
        If SMA <> vbYes Then Exit Sub
        ' Opens with append set to False, so a file with the same name is overwritten. The file is
        ' written as UTF-8.
        fn = New IO.StreamWriter(SMD, False, System.Text.Encoding.GetEncoding("utf-8"))
        fn.Write(SMM)
        fn.Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
End Class
