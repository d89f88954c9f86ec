' Runs a numbered answer drill in the form, with TextBox2 acting as a command line: its
' TextChanged handler dispatches on the first token ("$s", "$a", "$m", "$p", "$gp", "$go", "$z",
' "$q"), and the key and button handlers drive the drill by writing those commands into it. The
' question on screen is Pick_Up_No, an index shared by the Pick_Up, Pick_Tit, Pick_Naiyo, Pick_St
' and Pick_Kotae arrays. Answers typed in TextBox1 are normalized and stored into Pick_St before
' each move, and "$go" then displays the new question. "$z" scores every answer against
' Pick_Kotae, writes an HTML report and then sends "$q", which checks CheckBox1. Separately,
' Timer1 steps WebBrowser2 through the scroll positions in l_cm, and the two list boxes keep their
' star marks, ListBox1.Tag and the Ch_0 on/off slots in step with the user's choice.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Element 0 is overwritten with c_sec each time "$go" shows a question.
    ''' </summary>
    Dim Time_R(0) As Long
    ''' <summary>
    ''' Holds c_sec as taken when "$s" starts a session; "$z" subtracts it from a fresh c_sec to get
    ''' the answering time.
    ''' </summary>
    Dim Ty As Long
    ''' <summary>
    ''' Zero-based index of the question on screen, shared by all Pick_* arrays; "$a" wraps it from
    ''' the upper bound of Pick_Up back to 0, and "$m"/"$p" wrap it from 0 up to that bound.
    ''' </summary>
    Dim Pick_Up_No As Long
    Dim CM_02_HTML As String
    Dim ID_pr As String
    Dim Ti_ms As Long
    Dim Ti_m As Long
    Private Const Ks_Otu_ID = "KS_Otu_670"
    Private Const Ks_Hei_ID = "KS_Hei_504"
    Private Const KH_Otu_ID = "KH_Otu_505"
    Private Const KH_Hei_ID = "KH_Hei_505"
    ''' <summary>
    ''' Scroll positions that Timer1_Tick visits in order on WebBrowser2; a negative entry sends the
    ''' cycle back to the first position.
    ''' </summary>
    Dim l_cm(0) As Long
    ''' <summary>
    ''' 1 while Shift is held in TextBox1 and 0 after it is released, so the arrow keys can tell
    ''' question navigation from scrolling.
    ''' </summary>
    Dim sH As Integer

    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents ListBox2 As System.Windows.Forms.ListBox
    Friend WithEvents WebBrowser2 As System.Windows.Forms.WebBrowser
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox

    Private Sub TextBox1_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs)
        Dim i_k As Long

        i_k = e.KeyCode
        If i_k = Keys.Enter Or i_k = Keys.Down Then
            Pick_St(Pick_Up_No) = TextBox1.Text
            TextBox2.Text = "$a "
            TextBox1.Text = Pick_St(Pick_Up_No)
        Else
            If i_k = Keys.Up Or i_k = Keys.Enter Then
                Pick_St(Pick_Up_No) = TextBox1.Text
                TextBox2.Text = "$m "
                TextBox1.Text = Pick_St(Pick_Up_No)
            Else

            End If
        End If

    End Sub

    Private Sub TextBox1_TextChanged(sender As Object, e As System.EventArgs)
        Dim a_st As String
        Dim a_ch As String
        Dim a_n As Long

        a_ch = TextBox1.Text
        a_st = ""
        For a_n = 1 To Len(a_ch) Step 1
            If Mid(a_ch, a_n, 1) >= "1" And Mid(a_ch, a_n, 1) <= "5" Then
                a_st = a_st & Mid(a_ch, a_n, 1)
            End If
        Next
        TextBox1.Text = a_st

    End Sub

    Private Sub Timer1_Tick(sender As System.Object, e As System.EventArgs) Handles Timer1.Tick
        Dim a_Bo As Long
        Dim a_iM As Long

        a_Bo = UBound(l_cm)
        If Not CheckBox4.Checked Then Exit Sub
        ' An l_cm with a single element (upper bound 0) disables the cycling.
        If a_Bo <> 0 Then
            Dim s As Long
            a_iM = WebBrowser2.Document.Body.ScrollTop

            ' Finds the current scroll position in l_cm and moves to the following entry; a
            ' position not in the list gives -1, so the cycle restarts at index 0. Example: with
            ' l_cm = {0, 400, 900, -1}, ScrollTop 400 gives s = 2 and scrolls to 900; at 900, s =
            ' 3 hits the -1 and the check below wraps to 0.
            s = Array.IndexOf(l_cm, a_iM)
            If s < 0 Then s = -1
            s = s + 1


            If l_cm(s) < 0 Then s = 0

            WebBrowser2.Document.Body.ScrollTop = l_cm(s)
            ' Each tick that scrolls sets the period to 3 × 60 × 1000 = 180000 ms, three minutes.
            Timer1.Interval = 3 * 60 * 1000
        Else

        End If

    End Sub


    ''' <summary>
    ''' Handlers that move between questions write "$go " back into TextBox2, which re-enters this
    ''' method synchronously and shows the new question before the outer call returns.
    ''' </summary>
    Private Sub TextBox2_TextChanged_1(sender As Object, e As System.EventArgs) Handles TextBox2.TextChanged
        Dim a_Bo As Long
        Dim T_V() As String
        Dim a_text As String
        Dim a_za As Long
        Dim a_out As String
        Dim a_Up As Long
        Dim i_s As String
        Dim i_s1 As String
        Dim i_s2 As String
        Dim i_s3 As String
        Dim FS As System.IO.FileStream
        Dim SR As System.IO.StreamReader
        Dim SW As System.IO.StreamWriter


        a_Bo = UBound(Pick_Up)

        ' When Pick_Up's upper bound is 0 or less, no command runs and CheckBox1 is checked
        ' instead, as "$q" does.
        If a_Bo <= 0 Then
            CheckBox1.Checked = True
            Exit Sub
        End If
        a_text = TextBox2.Text

        ' Clearing the box, as a cancelled "$z" does, re-enters here and stops at this check.
        If a_text = "" Then Exit Sub

        T_V = Split(a_text, " ")

        If T_V(0) = "$q" Then
            CheckBox1.Checked = True
            Exit Sub
        End If

        If T_V(0) = "$s" Then

            ' Starting a session rewinds to the first question, zeros Ti_m and Ti_ms and records
            ' the start time in Ty before showing question 0 through "$go".
            Pick_Up_No = 0
            a_Bo = UBound(Pick_Up)
            Ti_m = 0
            Ti_ms = 0
            Ty = c_sec

            TextBox2.Text = "$go "
            Exit Sub
        End If
        If T_V(0) = "$z" Then
            Dim SA As String


            a_Bo = UBound(Pick_Up)
            ' Only OK continues; any other result clears TextBox2 and abandons the finish.
            a_text = MessageBox.Show("試験を終わりますか？", "試験完了", MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
            If a_text <> vbOK Then

                TextBox2.Text = ""

                Exit Sub
            End If

            a_Bo = 0
            ' The report file lives in the current working directory and is created empty if
            ' missing, so the read below always finds a file.
            a_text = IO.Directory.GetCurrentDirectory & "\Kaigo_00_Test_Keltuka.html"
            If Dir(a_text) = "" Then
                FS = System.IO.File.Create(a_text)
                FS.Close()
            End If
            a_Bo = FileLen(a_text)

            SR = New System.IO.StreamReader(a_text, System.Text.Encoding.GetEncoding("utf-8"))
            SA = SR.ReadToEnd()
            SR.Close()

            ' Everything is anchored on the "<!--$ID_00-->" marker followed by CRLF; if it is
            ' absent, as in a new empty file, SA is replaced by a skeleton containing it, and only
            ' the second skeleton survives because it overwrites SA.
            a_Bo = InStr(SA, "<!--$ID_00-->" & vbCrLf)
            If a_Bo < 1 Then
                a_out = ""
                a_out = a_out & "<!-- -->" & vbCrLf
                a_out = a_out & "<html><head><title></title></head><body><B><p class=MsoNormal>" & vbCrLf
                a_out = a_out & "<!-- $bu --><!--$ID_00-->" & vbCrLf
                a_out = a_out & "</p></B></body></html>" & vbCrLf
                SA = a_out
                a_out = ""
                a_out = a_out & "<!-- Ver0.675-->" & vbCrLf
                a_out = a_out & "<html><head><title><!$044966-></title></head>" & vbCrLf
                a_out = a_out & "<!-- $bu --><!--$ID_00-->" & vbCrLf
                a_out = a_out & "</html>" & vbCrLf
                SA = a_out


            End If

            ' The file is truncated here; its old content survives only in SA and is written back
            ' at the end.
            FS = System.IO.File.Create(a_text)
            FS.Close()

            a_out = "<BR><BR>○" & Pick_Hed & "<BR>" & vbCrLf
            For a_Up = 0 To UBound(Pick_Up) Step 1
                a_out = a_out & "　" & Pick_Tit(a_Up) & "<BR>" & vbCrLf
                If Pick_St(a_Up) = "" Then
                    i_s = "NULL "
                Else
                    i_s = "  " & Pick_St(a_Up) & "  "
                End If

                a_out = a_out & "　解答　" & i_s & "<BR>" & vbCrLf

            Next


            ' The score counts exact string matches between the stored answer and Pick_Kotae; 3
            ' right out of 5 gives i_s = " 3/ 5", since Str puts a space before non-negative
            ' numbers.
            a_Bo = 0
            For a_Up = 0 To UBound(Pick_Up) Step 1

                If Pick_St(a_Up) = Pick_Kotae(a_Up) Then
                    a_Bo = a_Bo + 1
                End If

            Next
            i_s = Str(a_Bo) & "/" & Str(UBound(Pick_Up) + 1)

            ' Ty is set on $s, so this spans the whole session until now, taken as milliseconds.
            ' For example, 125000 gives " 2分 5秒".
            a_Up = c_sec


            ' Truncates to whole seconds, then splits them into minutes (Int of /60) and seconds
            ' (Mod 60); Pick_Hed keeps this suffix, so it also appears in the page title built
            ' below.
            a_Up = Int((a_Up - Ty) / 1000)
            Pick_Hed = Pick_Hed & "　解答時間" & Str(Int(a_Up / 60)) & "分" & Str(a_Up Mod 60) & "秒  正解率　" & i_s
            If ID_pr = KH_Hei_ID Or ID_pr = KH_Otu_ID Then a_out = "http://drill-site.example/drill/main.html"
            If ID_pr = Ks_Hei_ID Or ID_pr = Ks_Otu_ID Then a_out = "http://drill-site.example/drill/main_0S.html"
            ' The anchor built next links to CM_02_HTML.
            a_out = CM_02_HTML
            i_s3 = "　<a href=" & Chr(34) & a_out & Chr(34) & "> もっと過去問題が豊富です!乙式ダウンサイトへGO <BR></a>"
            ' The report first closes the bold paragraph left open before the marker, then shows
            ' the form caption, the link and the timed header, followed by a four-column table of
            ' title, given answer ("NULL" when empty), correct answer and ○/×.
            a_out = "</P></B>" & vbCrLf & "<p class=MsoNormal><B><BR><BR>　" & Me.Text & i_s3 & Pick_Hed & "<BR>" & vbCrLf
            a_out = a_out & "<table border=" & Chr(34) & "5" & Chr(34) & " cellspacing=" & Chr(34) & "15" _
            & Chr(34) & " cellpadding=" & Chr(34) & "10" & Chr(34) & ">"

            a_out = a_out & "<tr>" & vbCrLf
            a_out = a_out & "  <td>　　　出題　　　</td>" & vbCrLf
            a_out = a_out & "  <td>解答</td>" & vbCrLf
            a_out = a_out & "  <td>正解</td>" & vbCrLf
            a_out = a_out & "  <td>正否</td>" & vbCrLf
            a_out = a_out & "</tr>" & vbCrLf
            For a_Up = 0 To UBound(Pick_Up) Step 1
                a_out = a_out & "<tr>" & vbCrLf
                a_out = a_out & "  <td>" & Pick_Tit(a_Up) & "</td>" & vbCrLf
                If Pick_St(a_Up) = "" Then
                    i_s = "NULL"
                Else
                    i_s = Pick_St(a_Up)
                End If

                a_out = a_out & "  <td>" & i_s & "</td>" & vbCrLf
                a_out = a_out & "  <td>" & Pick_Kotae(a_Up) & "</td>" & vbCrLf
                If Pick_St(a_Up) = Pick_Kotae(a_Up) Then
                    i_s = "○"
                Else
                    i_s = "×"
                End If
                a_out = a_out & "  <td>" & i_s & "</td>" & vbCrLf
                a_out = a_out & "</tr>" & vbCrLf

            Next
            a_out = a_out & "</table></B></P>" & vbCrLf


            ' The @ signs become double quotes, giving a paragraph of class newPage that the
            ' head's CSS breaks before, so each question prints on its own page.
            i_s = "<p class=@newPage@></p><BR>"
            i_s1 = Replace(i_s, "@", Chr(34))
            a_out = a_out & i_s1 & vbCrLf

            ' Detail section: per question, the title, the Pick_Naiyo content, given and correct
            ' answer and ○/×, each followed by the page-break paragraph.
            i_s = "<BR>"
            For a_Up = 0 To UBound(Pick_Up) Step 1
                i_s = i_s & "<BR>" & Pick_Tit(a_Up) & "<BR><BR>" & Pick_Naiyo(a_Up)
                i_s = i_s & "<BR>解答＞＞" & Pick_St(a_Up) & "　　正解＞＞" & Pick_Kotae(a_Up)
                If Pick_St(a_Up) = Pick_Kotae(a_Up) Then
                    i_s = i_s & "　正否＞＞○<BR>"
                Else
                    i_s = i_s & "　正否＞＞×<BR>"
                End If
                i_s = i_s & vbCrLf
                i_s = i_s & i_s1 & vbCrLf
            Next


            ' Document-level tags inside question content become line breaks, and exact header,
            ' style and footer strings are removed where they still occur, so the detail can sit
            ' inside one wrapper in the middle of the page; Replace compares case-sensitively
            ' here, so only these spellings change.
            i_s = Replace(i_s, "<html>", vbCrLf)
            i_s = Replace(i_s, "</html>", vbCrLf)
            i_s = Replace(i_s, "<title>", vbCrLf)
            i_s = Replace(i_s, "</title>", vbCrLf)
            i_s = Replace(i_s, "<body>", vbCrLf)
            i_s = Replace(i_s, "</body>", vbCrLf)
            i_s = Replace(i_s, "<p>", vbCrLf)
            i_s = Replace(i_s, "</p>", vbCrLf)
            i_s = Replace(i_s, "<B>", vbCrLf)
            i_s = Replace(i_s, "</B>", vbCrLf)

            i_s1 = "<html><head><title></title></head><body><font face=" & Chr(34) & "ＭＳ ゴシック" _
             & Chr(34) & " size=4><B><p class=MsoNormal>" & vbCrLf
            i_s = Replace(i_s, i_s1, "")

            i_s1 = "<style type=" & Chr(34) & "text/css" & Chr(34) & "> <!-- body {line-height : 150% ; } --> </style>" & vbCrLf
            i_s = Replace(i_s, i_s1, "")

            i_s1 = "</p></B></font></body></html>" & vbCrLf
            i_s = Replace(i_s, i_s1, "")
            i_s1 = "<B><p><!Ver0675->" & vbCrLf
            i_s1 = i_s1 & "<body><font face=" & Chr(34) & "ＭＳ ゴシック" _
             & Chr(34) & " size=4><B><p class=MsoNormal>" & vbCrLf

            i_s1 = i_s1 & "<style type=" & Chr(34) & "text/css" & Chr(34) & "> <!-- body {line-height : 150% ; } --> </style>" & vbCrLf
            ' The detail is wrapped in its own header with the ＭＳ ゴシック font and 150% line height,
            ' closed after the last question.
            i_s = i_s1 & i_s
            i_s = i_s & "</p></B></font></body>" & vbCrLf
            ' Append is False, so the whole file is rewritten from SA in UTF-8.
            SW = New System.IO.StreamWriter(a_text, False, System.Text.Encoding.GetEncoding("utf-8"))


            ' The new report goes directly after the marker, so the newest result comes first and
            ' earlier results follow it.
            SA = Replace(SA, "<!--$ID_00-->" & vbCrLf, "<!--$ID_00-->" & vbCrLf & a_out & i_s)
            ' Everything before the marker is replaced by a freshly built head titled with the
            ' caption plus Pick_Hed and defining .newPage; the marker is present by now, so InStr
            ' returns at least 1 and Mid keeps the marker and all reports.
            a_Bo = InStr(SA, "<!--$ID_00-->")

            i_s = Me.Text & Pick_Hed
            a_out = ""
            a_out = a_out & "<!-- Ver0.675-->" & vbCrLf
            a_out = a_out & "<html><head><title>" & i_s & "</title>" & vbCrLf
            i_s2 = "<style type=@text/css@><!--"
            i_s2 = Replace(i_s2, "@", Chr(34))
            a_out = a_out & i_s2 & vbCrLf
            a_out = a_out & ".newPage { page-break-before: always; }" & vbCrLf
            a_out = a_out & "--></style>" & vbCrLf

            a_out = a_out & "</head>" & vbCrLf
            a_out = a_out & "<!-- $bu -->" & vbCrLf

            SA = a_out & Mid(SA, a_Bo)
            SW.Write(SA)

            SW.Close()

            ' Writing "$q" re-enters this handler, which checks CheckBox1.
            TextBox2.Text = "$q"
            Exit Sub
        End If

        If T_V(0) = "$a" Then
            ' Steps forward and wraps past the last question: with upper bound 9, index 9 becomes
            ' 10 and then 0.
            Pick_Up_No = Pick_Up_No + 1
            a_Bo = UBound(Pick_Up)

            If a_Bo < Pick_Up_No Then
                Pick_Up_No = 0
            End If


            TextBox2.Text = "$go "
            Exit Sub
        End If
        If T_V(0) = "$m" Then
            ' "$m" and "$p" behave alike: step back, and from 0 wrap to the upper bound of
            ' Pick_Up.
            Pick_Up_No = Pick_Up_No - 1
            a_Bo = UBound(Pick_Up)
            If Pick_Up_No < 0 Then Pick_Up_No = a_Bo

            TextBox2.Text = "$go "
            Exit Sub
        End If
        If T_V(0) = "$p" Then
            Pick_Up_No = Pick_Up_No - 1
            a_Bo = UBound(Pick_Up)
            If Pick_Up_No < 0 Then Pick_Up_No = a_Bo
            TextBox2.Text = "$go "
            Exit Sub
        End If

        If T_V(0) = "$gp" Then
            GroupBox3.Text = "????"
            i_s = ""
            ' Requests items 109001 through 109060 from c_m_01_kaigo.c_03_kaigo with first
            ' argument 1, turns only the first "<!" and first "->" of each into line breaks and
            ' shows them in WebBrowser1, leaving the drill state unchanged.
            For a_Up = 1 To 60 Step 1
                a_out = c_m_01_kaigo.c_03_kaigo(1, a_Up + 109000, "")
                a_out = Replace(a_out, "<!", "<BR>", 1, 1)
                a_out = Replace(a_out, "->", "<BR>", 1, 1)
                i_s = i_s & a_out & "<BR>" & "<BR>"

            Next
            WebBrowser1.DocumentText = i_s
            Exit Sub
        End If
        ' Any other token, empty or unknown, does nothing.
        If T_V(0) <> "$go" Then Exit Sub

        Time_R(0) = c_sec
        a_za = UBound(Pick_Up)

        ' Correct answers are fetched lazily: if the last Pick_Kotae entry is empty, every entry
        ' is filled from c_m_01_kaigo.c_03_kaigo with first argument 3 and the Pick_Up value, so
        ' this runs once as long as the last result is non-empty.
        If Pick_Kotae(a_za) = "" Then

            For a_Up = 0 To UBound(Pick_Up) Step 1
                a_Bo = Pick_Up(a_Up)
                Pick_Kotae(a_Up) = c_m_01_kaigo.c_03_kaigo(3, a_Bo, "")
            Next

        End If
        a_out = Pick_Tit(Pick_Up_No)
        GroupBox3.Text = a_out
        a_Bo = Pick_Up(Pick_Up_No)
        a_out = Pick_Naiyo(Pick_Up_No)
        WebBrowser1.DocumentText = a_out

    End Sub


    Private Sub TextBox1_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Dim i_k As Long
        i_k = e.KeyCode
        If i_k = Keys.ShiftKey Then sH = 1
    End Sub

    Private Sub TextBox1_KeyUp1(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyUp
        Dim i_k As Long
        Dim a_iH As Long


        i_k = e.KeyCode
        If i_k = Keys.ShiftKey Then sH = 0

        ' And binds tighter than Or, so this reads Enter Or (Down without Shift): Enter advances
        ' even with Shift held. The answer is stored before the command because the command
        ' changes Pick_Up_No; TextBox1 is then reloaded with what was stored for the new question.
        If i_k = Keys.Enter Or i_k = Keys.Down And sH = 0 Then
            Pick_St(Pick_Up_No) = TextBox1.Text
            TextBox2.Text = "$a "
            TextBox1.Text = Pick_St(Pick_Up_No)
        Else
            ' Up without Shift saves the answer and goes back one question.
            If i_k = Keys.Up And sH = 0 Then
                Pick_St(Pick_Up_No) = TextBox1.Text
                TextBox2.Text = "$m "
                TextBox1.Text = Pick_St(Pick_Up_No)
            Else
                If i_k = Keys.Up And sH = 1 Then
                    ' Shift+arrow scrolls WebBrowser1 instead, only when its content is taller
                    ' than the control, by a quarter of the control's height: height 400 gives a
                    ' step of 100, so ScrollTop 60 moves up to 0 after the clamp.
                    a_iH = WebBrowser1.Document.Body.ScrollRectangle.Height() - WebBrowser1.Size.Height()

                    If a_iH < 0 Then
                        Exit Sub
                    End If

                    a_iH = WebBrowser1.Size.Height()
                    a_iH = Int(a_iH / 4)
                    i_k = WebBrowser1.Document.Body.ScrollTop - a_iH

                    If i_k < 0 Then i_k = 0
                    WebBrowser1.Document.Body.ScrollTop = i_k
                Else
                    If i_k = Keys.Down And sH = 1 Then
                        a_iH = WebBrowser1.Document.Body.ScrollRectangle.Height() - WebBrowser1.Size.Height()

                        If a_iH < 0 Then
                            Exit Sub
                        End If

                        a_iH = WebBrowser1.Size.Height()
                        a_iH = Int(a_iH / 4)
                        i_k = WebBrowser1.Document.Body.ScrollTop + a_iH
                        WebBrowser1.Document.Body.ScrollTop = i_k

                    Else

                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Full-width １–５ become ASCII, other characters are dropped and the kept digits are sorted, so
    ''' "３ 1,2" becomes "123"; duplicates stay, so "11" remains "11".
    ''' </summary>
    Private Sub TextBox1_TextChanged_1(sender As Object, e As System.EventArgs) Handles TextBox1.TextChanged
        Dim a_st As String
        Dim a_ch As String
        Dim a_n As Long
        Dim a_itu(5) As String

        a_ch = TextBox1.Text
        a_ch = Replace(a_ch, "１", "1")
        a_ch = Replace(a_ch, "２", "2")
        a_ch = Replace(a_ch, "３", "3")
        a_ch = Replace(a_ch, "４", "4")
        a_ch = Replace(a_ch, "５", "5")
        a_st = ""
        '\uFF11=１
        '\uFF15=５
        For a_n = 1 To Len(a_ch) Step 1
            If Mid(a_ch, a_n, 1) >= "1" And Mid(a_ch, a_n, 1) <= "5" Then
                a_st = a_st & Mid(a_ch, a_n, 1)
                ' Each digit goes into the slot of its character position, leaving Nothing in
                ' skipped slots; Array.Sort puts those first and the Nothing comparison below
                ' skips them, along with any empty string.
                a_itu(a_n - 1) = Mid(a_ch, a_n, 1)
            End If
        Next

        Array.Sort(a_itu)
        a_st = ""
        For a_n = 0 To 5 Step 1
            If a_itu(a_n) <> Nothing Then
                a_st = a_st & a_itu(a_n)
            End If
        Next
        TextBox1.Text = a_st
    End Sub

    Private Sub Button2_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Button2.MouseUp
        ' "$z " hands the finish (confirm, score, write report) to the TextBox2 dispatcher.
        TextBox2.Text = "$z "
    End Sub

    Private Sub ListBox1_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles ListBox1.KeyUp
        Dim a_ch As String
        Dim a_sel As Long
        Dim a_Up As Long
        Dim i_p As Long
        If e.KeyCode <> Keys.Space Then Exit Sub

        a_sel = 0

        Label1.Text = ""
        a_sel = ListBox1.SelectedIndex
        If a_sel < 0 Then Exit Sub

        For a_Up = 0 To ListBox1.Items.Count - 1 Step 1

            If a_Up = a_sel Then
                a_ch = ListBox1.Items(a_Up)
                a_ch = "＊" & Mid(a_ch, 2)
                ListBox1.Items(a_Up) = a_ch
                i_p = InStr(a_ch, ";")
                ListBox1.Tag = Val(Mid(a_ch, i_p + 1))

            Else

                a_ch = ListBox1.Items(a_Up)
                a_ch = "　" & Mid(a_ch, 2)
                ListBox1.Items(a_Up) = a_ch
            End If
        Next

    End Sub

    ''' <summary>
    ''' Same marking as the Space handler above, done on mouse release.
    ''' </summary>
    Private Sub ListBox1_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles ListBox1.MouseUp
        Dim a_ch As String
        Dim a_sel As Long
        Dim a_Up As Long
        Dim i_p As Long
        Label1.Text = ""
        a_sel = ListBox1.SelectedIndex
        If a_sel < 0 Then Exit Sub

        For a_Up = 0 To ListBox1.Items.Count - 1 Step 1

            If a_Up = a_sel Then
                a_ch = ListBox1.Items(a_Up)
                a_ch = "＊" & Mid(a_ch, 2)
                ListBox1.Items(a_Up) = a_ch
                i_p = InStr(a_ch, ";")
                ListBox1.Tag = Val(Mid(a_ch, i_p + 1))

            Else
                a_ch = ListBox1.Items(a_Up)
                a_ch = "　" & Mid(a_ch, 2)
                ListBox1.Items(a_Up) = a_ch
            End If
        Next
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(sender As Object, e As System.EventArgs)

    End Sub

    Private Sub ListBox2_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles ListBox2.KeyUp
        Dim a_ch As String
        Dim a_sel As Long
        Dim a_sel1 As Long
        Dim a_Up As Long
        Dim a_Bo As Long
        If e.KeyCode <> Keys.Space Then Exit Sub
        ' Runs at most twice: switching off the last "On" slot fails the IndexOf check, shows the
        ' warning and continues; the second pass sees the row unstarred and switches it back on,
        ' so at least one row stays selected.
        For a_Up = 0 To 1
            If a_Up = 0 Then Label1.Text = ""
            a_sel = ListBox2.SelectedIndex
            If a_sel < 0 Then Exit Sub
            ' Ch_0 has three slots per row, the third (row*3+2) holding "On" or "Off"; row 4 uses
            ' index 14.
            a_sel1 = a_sel * 3
            a_ch = ListBox2.Items(a_sel)
            If Mid(a_ch, 1, 1) = "＊" Then
                a_ch = "　" & Mid(a_ch, 2)
                ListBox2.Items(a_sel) = a_ch
                Ch_0(a_sel1 + 2) = "Off"
                a_Bo = Array.IndexOf(Ch_0, "On")
                If a_Bo < 0 Then
                    Label1.Text = "ひとつは選択してください。" & vbCrLf
                    Continue For
                End If
            Else
                a_ch = "＊" & Mid(a_ch, 2)
                ListBox2.Items(a_sel) = a_ch
                Ch_0(a_sel1 + 2) = "On"
            End If
            Exit For

        Next
    End Sub

    Private Sub ListBox2_MouseUp1(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles ListBox2.MouseUp
        Dim a_ch As String
        Dim a_sel As Long
        Dim a_sel1 As Long
        Dim a_Up As Long
        Dim a_Bo As Long
        a_Up = 0

        If a_Up = 0 Then Label1.Text = ""
        a_sel = ListBox2.SelectedIndex
        If a_sel < 0 Then Exit Sub
        a_sel1 = a_sel * 3
        ' The clicked row's slot is set to "$On" so IndexOf finds only other rows that are "On";
        ' if none is, the warning is shown, the slot is set to "On" and nothing else changes,
        ' otherwise the row's star and slot are toggled.
        Ch_0(a_sel1 + 2) = "$On"
        a_Bo = Array.IndexOf(Ch_0, "On")
        If a_Bo < 0 Then
            Label1.Text = "ひとつは選択してください。" & vbCrLf
            Ch_0(a_sel1 + 2) = "On"
            Exit Sub
        End If
        a_ch = ListBox2.Items(a_sel)
        If Mid(a_ch, 1, 1) = "＊" Then
            a_ch = "　" & Mid(a_ch, 2)
            ListBox2.Items(a_sel) = a_ch
            Ch_0(a_sel1 + 2) = "Off"
        Else
            a_ch = "＊" & Mid(a_ch, 2)
            ListBox2.Items(a_sel) = a_ch
            Ch_0(a_sel1 + 2) = "On"
        End If

    End Sub

    Private Sub ListBox2_SelectedIndexChanged_1(sender As Object, e As System.EventArgs)

    End Sub
End Class
