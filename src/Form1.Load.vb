' Sets up the main form and runs a small command language typed into TextBox2. On load, the form
' fixes the tab order and picks the remote page addresses from ID_Name. It sets the window caption
' and question-count choices from ID_Name or ID_pr, then wraps one or two banner pages into the
' triples of Kou_0. The command handler reads the first space-separated word of TextBox2 and moves
' Pick_Up_No through the parallel arrays Pick_Up, Pick_Tit, Pick_St and Pick_Kotae, which must
' already be filled. Most commands finish by writing another command back into TextBox2, so one
' command leads into the next. The "$z" command scores the answers and adds a table to
' Kaigo_00_Test_Keltuka.html, the same file whose size the load handler checks.
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs once when the form loads. Most work happens in order, but when CheckBox4 is ticked it
    ''' stops after starting the two hidden browsers, so a_Rnd and Kou_0 are not built and c_Time(0)
    ''' stays -1.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim KaigoHTML As String
        Dim ErMsg As String
        Dim i As Long
        Dim j As Long
        Dim l As Long
        Dim Quote As String
        Dim Work_Dir As String
        Dim a_Rnd() As String
        ReDim a_Rnd(0)

        j = 0
        ' Tab order counts up from GroupBox1. If GroupBox1.TabIndex is 0, ListBox1 gets 1, Button1
        ' gets 8, WebBrowser3 gets 10 and GroupBox3 gets 11.
        j = Me.GroupBox1.TabIndex
        j = j + 1
        Me.ListBox1.TabIndex = j
        j = j + 1
        Me.ListBox2.TabIndex = j
        j = j + 1
        Me.CheckBox2.TabIndex = j
        j = j + 1
        Me.ListBox3.TabIndex = j
        j = j + 1
        Me.CheckBox5.TabIndex = j
        j = j + 1
        Me.ListBox4.TabIndex = j
        j = j + 1
        Me.Button4.TabIndex = j
        j = j + 1
        Me.Button1.TabIndex = j

        j = j + 1
        Me.WebBrowser1.TabIndex = j
        j = j + 1
        Me.WebBrowser3.TabIndex = j
        j = j + 1
        Me.GroupBox3.TabIndex = j

        ' Adding 0 gives WebBrowser1 and TextBox1 the same index as GroupBox3, 11 in the example
        ' above. This replaces the 9 that WebBrowser1 got earlier, and Button2 then gets 12.
        j = j + 0
        Me.WebBrowser1.TabIndex = j
        j = j + 0
        Me.TextBox1.TabIndex = j
        j = j + 1
        Me.Button2.TabIndex = j

        CM_00_HTML = "C:\02_HTML\Pass_00.html"
        ' Only the last of these three assignments takes effect. The ID_Name blocks below may
        ' replace it, and they also set CM_03_HTML and CM_02_HTML.
        CM_00_HTML = "http://cm-site.example/CM_00/Pass_00.html"
        CM_00_HTML = "http://cm-site.example/CM_00/Pass_00.html"

        If ID_Name = "KS" Then
            CM_00_HTML = "http://cm-host.example/cm_s_00/pass_00.html"
            CM_03_HTML = "http://cm-host.example/cm_s_t_00/pass_00.html"
            CM_02_HTML = "http://cm-host.example/drill/main.html"
        End If

        If ID_Name = "TA" Then
            CM_00_HTML = "http://cm-host.example/cm_s_00/pass_00.html"
            ' Replaces the value set on the line before, so for "TA" CM_00_HTML points to the
            ' mirror host.
            CM_00_HTML = "http://cm-mirror.example/cm_Tan_00/pass_00.html"
            CM_03_HTML = "http://cm-host.example/cm_s_t_00/pass_00.html"
            CM_02_HTML = "http://cm-host.example/drill/main.html"
        End If

        If ID_Name = "KH" Then
            CM_00_HTML = "http://cm-host.example/cm_00/pass_00.html"
            CM_03_HTML = "http://cm-host.example/cm_t_00/pass_00.html"
            CM_02_HTML = "http://cm-host.example/drill/main.html"
        End If

        If ID_Name = "KN" Then
            CM_00_HTML = "http://cm-host.example/cm_n_00/pass_00.html"
            CM_03_HTML = "http://cm-host.example/cm_n_t_00/pass_00.html"
            CM_02_HTML = "http://cm-host.example/drill/main.html"
        End If

        ' A Tag of 0 marks a browser as not started. The CheckBox4 branch below sets it to 1.
        WebBrowser2.Tag = 0
        WebBrowser3.Tag = 0

        Me.MaximizeBox = False
        ' Setting the minimum and maximum size to the same value, with MaximizeBox off, locks the
        ' window at 640 by 480.
        Me.MinimumSize = New System.Drawing.Size(640, 480)
        Me.MaximumSize = New System.Drawing.Size(640, 480)

        KaigoHTML = Directory.GetCurrentDirectory() + "\Kaigo_00_Test_Keltuka.html"
        ' Dir returns "" when the file is missing, so a missing results file skips the size check.
        If Dir(KaigoHTML) = "" Then
        Else
            j = FileLen(KaigoHTML)
            ' The limit is 4194304 bytes (4 MiB). When it is exceeded, End shuts the whole
            ' application down after the message. The "$z" command uses a lower limit of 1 MiB, so
            ' a file between the two sizes opens here but cannot be added to.
            If j > 4194304 Then
                ErMsg = MessageBox.Show(KaigoHTML & vbCrLf & "試験結果ファイルの容量が限度です。名前を変えるか削除してください。", "試験結果ファイル", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End
                Exit Sub
            End If
        End If

        ' From here KaigoHTML holds the window caption and no longer the file path. Each ID_Name
        ' block starts from "" and leaves it empty when no ID_Siki and ID_Ver pair matches.
        If ID_Name = "KS" Then
            KaigoHTML = ""
            If ID_Siki = "Otu" And ID_Ver = "Ver0.508" Then
                KaigoHTML = "介護支援専門員試験　過去問題集　乙式　Ver0.508"
            End If
            If ID_Siki = "Otu" And ID_Ver = "Ver0.600" Then
                KaigoHTML = "介護支援専門員試験　過去問題集　乙式　Ver0.600"
            End If
            ' ID_Ver is compared as a string. For example, "Ver0.61" is greater than "Ver0.600"
            ' because '1' sorts after '0' at the sixth character.
            If ID_Siki = "Otu" And ID_Ver > "Ver0.600" Then
                KaigoHTML = "介護支援専門員試験　過去問題集　乙式　" & ID_Ver
            End If

            ' The answer box takes up to 3 characters for this ID and 1 for the others.
            TextBox1.MaxLength = 3

            ' Each item is display text, then ";", then the question count. The item marked "＊" is
            ' the default, and ListBox1.Tag repeats its count (8 here).
            ListBox1.Items.Add("　　　４問                                      ;4")
            ListBox1.Items.Add("＊　　８問                                      ;8")
            ListBox1.Items.Add("　　１４問                                      ;14")
            ListBox1.Items.Add("　　２０問                                      ;20")
            ListBox1.Items.Add("　　２５問                                      ;25")
            ListBox1.Items.Add("　　５０問                                      ;50")
            ListBox1.Tag = 8
        ElseIf ID_Name = "TA" Then
            KaigoHTML = ""
            If ID_Siki = "Otu" And ID_Ver > "Ver0.600" Then
                KaigoHTML = "宅地建物取引主任者　過去問題集　乙式　" & ID_Ver
            End If

            TextBox1.MaxLength = 1

            ListBox1.Items.Add("　　　４問                                      ;4")
            ListBox1.Items.Add("＊　　８問                                      ;8")
            ListBox1.Items.Add("　　１４問                                      ;14")
            ListBox1.Items.Add("　　２０問                                      ;20")
            ListBox1.Items.Add("　　２５問                                      ;25")
            ListBox1.Items.Add("　　５０問                                      ;50")
            ListBox1.Tag = 8
        ElseIf ID_Name = "KH" Then
            KaigoHTML = ""
            If ID_Siki = "Otu" And ID_Ver = "Ver0.600" Then
                KaigoHTML = "介護福祉士試験　過去問題集　乙式　Ver0.600"
            End If
            If ID_Siki = "Otu" And ID_Ver > "Ver0.600" Then
                KaigoHTML = "介護福祉士試験　過去問題集　乙式　" & ID_Ver
            End If

            TextBox1.MaxLength = 1

            ListBox1.Items.Add("　　　４問                                      ;4")
            ListBox1.Items.Add("＊　　８問                                      ;8")
            ListBox1.Items.Add("　　１６問                                      ;16")
            ListBox1.Items.Add("　　３０問                                      ;30")
            ListBox1.Items.Add("　　６０問                                      ;60")
            ListBox1.Items.Add("　１２０問                                      ;120")
            ListBox1.Tag = 8
        ElseIf ID_Name = "KN" Then
            KaigoHTML = ""
            If ID_Siki = "Otu" And ID_Ver = "Ver0.600" Then
                KaigoHTML = "看護師国家試験　過去問題集　乙式　Ver0.600"
            End If
            If ID_Siki = "Otu" And ID_Ver > "Ver0.600" Then
                KaigoHTML = "看護師国家試験　過去問題集　乙式　" & ID_Ver
            End If

            TextBox1.MaxLength = 1

            ListBox1.Items.Add("　　　５問                                      ;5")
            ListBox1.Items.Add("＊　１０問                                      ;10")
            ListBox1.Items.Add("　　１５問                                      ;15")
            ListBox1.Items.Add("　　３０問                                      ;30")
            ListBox1.Items.Add("　　６０問                                      ;60")
            ListBox1.Items.Add("　　７５問                                      ;75")
            ListBox1.Items.Add("　　９０問                                      ;90")
            ListBox1.Items.Add("　１２０問                                      ;120")
            ListBox1.Items.Add("　１５０問                                      ;150")
            ListBox1.Tag = 10
        Else
            ' This branch does not clear KaigoHTML first. If ID_pr matches none of these IDs, the
            ' caption stays as the results-file path and ListBox1 gets no items.
            If ID_pr = KN_Otu_ID Then
                KaigoHTML = "看護師国家試験　過去問題集　乙式　Ver0.600"
                TextBox1.MaxLength = 1
            End If

            If ID_pr = KH_Otu_ID Then
                KaigoHTML = "介護福祉士試験　過去問題集　乙式　Ver0.505"
                TextBox1.MaxLength = 1
            End If

            If ID_pr = KH_Hei_ID Then
                KaigoHTML = "介護福祉士試験　過去問題集　丙式　Ver0.505"
                TextBox1.MaxLength = 1
            End If

            If ID_pr = Ks_Otu_ID Then
                KaigoHTML = "介護支援専門員試験　過去問題集　乙式　Ver0.504"
                TextBox1.MaxLength = 3
            End If

            If ID_pr = Ks_Hei_ID Then
                KaigoHTML = "介護支援専門員試験　過去問題集　丙式　Ver0.504"
                TextBox1.MaxLength = 3
            End If

            If ID_pr = Ks_Otu_ID Or ID_pr = Ks_Hei_ID Then
                ListBox1.Items.Add("　　　５問                                      ;5")
                ListBox1.Items.Add("＊　１０問                                      ;10")
                ListBox1.Items.Add("　　１５問                                      ;15")
                ListBox1.Items.Add("　　２５問                                      ;25")
                ListBox1.Items.Add("　　４５問                                      ;45")
                ListBox1.Items.Add("　　６０問                                      ;60")
                ListBox1.Tag = 10
            End If

            If ID_pr = KH_Otu_ID Or ID_pr = KH_Hei_ID Then
                ListBox1.Items.Add("　　　４問                                      ;4")
                ListBox1.Items.Add("＊　　８問                                      ;8")
                ListBox1.Items.Add("　　１６問                                      ;16")
                ListBox1.Items.Add("　　３０問                                      ;30")
                ListBox1.Items.Add("　　６０問                                      ;60")
                ListBox1.Items.Add("　１２０問                                      ;120")
                ListBox1.Tag = 8
            End If
        End If

        ' When CheckBox3 is ticked, both form markers in the caption are changed to the third
        ' marker.
        If CheckBox3.Checked Then
            KaigoHTML = Replace(KaigoHTML, "丙式", "甲式")
            KaigoHTML = Replace(KaigoHTML, "乙式", "甲式")
        End If

        Me.Text = KaigoHTML
        ' All three c_Time slots start at -1. Only the full load path at the end sets slot 0 to 0.
        c_Time(0) = -1
        c_Time(1) = -1
        c_Time(2) = -1

        ' Work_Dir makes img src an absolute local path to a gif in the working folder.
        Quote = """"
        Work_Dir = Directory.GetCurrentDirectory()

        j = 0
        i = 0

        ' Loads both remote pages in browsers that stay hidden and sets their Tags to 1. Each
        ' timer's interval is set to 5000 ms, but neither timer is started here.
        If CheckBox4.Checked Then
            Me.WebBrowser2.Navigate(CM_00_HTML)
            Me.WebBrowser2.Visible = False
            WebBrowser2.Tag = 1
            Timer1.Interval = 5000
            Me.WebBrowser3.Navigate(CM_03_HTML)
            Me.WebBrowser3.Visible = False
            WebBrowser3.Tag = 1
            Timer2.Interval = 5000
            Exit Sub
        End If

        ' Builds the first banner page for the five listed product IDs. The image comes from the
        ' working folder, and the link opens in a new window.
        If ID_pr = Ks_Hei_ID Or ID_pr = Ks_Otu_ID Or ID_pr = KH_Hei_ID Or ID_pr = KH_Otu_ID Or ID_pr = KN_Otu_ID Then
            KaigoHTML = ""

            KaigoHTML = KaigoHTML & "<html><head><title></title></head>"
            KaigoHTML = KaigoHTML & "<body marginheight=0 marginwidth=0 topmargin=0 leftmargin=0>"
            KaigoHTML = KaigoHTML & "<p><a href=" & Quote & "http://drill.cm-site.example/main_0K.html" & Quote & " target=" & Quote & "_blank" & Quote & "><img src=" & Quote & Work_Dir & "\20100406_CM_06.gif" & Quote & " width=" & Quote & "140px" & Quote & " height=" & Quote & "70px" & Quote & " alt =" & Quote & "サンプル工房 丙式 V0501" & Quote & " align=" & Quote & "bottom" & Quote & "></a> </P>"

            ' Str puts a leading space before a positive number, so for j = 0 the page ends with
            ' "<!--  0 -->". This trailer makes each banner page's text different.
            KaigoHTML = KaigoHTML & "</body></html>" & vbCrLf & "<!-- " & Str(j) & " -->"

            ' When j is 0, ReDim Preserve keeps the single slot. If no ID matched above, a_Rnd(0)
            ' stays Nothing and is still copied into Kou_0.
            ReDim Preserve a_Rnd(j)
            a_Rnd(j) = KaigoHTML
            j = j + 1
        End If

        ' Only Ks_Hei_ID gets a second banner, so a_Rnd ends with either one or two entries.
        If ID_pr = Ks_Hei_ID Then
            KaigoHTML = ""

            KaigoHTML = KaigoHTML & "<html><head><title></title></head>"
            KaigoHTML = KaigoHTML & "<body marginheight=0 marginwidth=0 topmargin=0 leftmargin=0>"
            KaigoHTML = KaigoHTML & "<p><a href=" & Quote & "http://drill.cm-site.example/main_0S.html" & Quote & " target=" & Quote & "_blank" & Quote & "><img src=" & Quote & Work_Dir & "\Otu_S03.gif" & Quote & " width=" & Quote & "140px" & Quote & " height=" & Quote & "70px" & Quote & " alt =" & Quote & "サンプル工房 丙式 V0501" & Quote & " align=" & Quote & "bottom" & Quote & "></a> </P>"

            KaigoHTML = KaigoHTML & "</body></html>" & vbCrLf & "<!-- " & Str(j) & " -->"

            ReDim Preserve a_Rnd(j)
            a_Rnd(j) = KaigoHTML
            j = j + 1
        End If

        c_Rnd_St(a_Rnd)

        If CM_label_01.Text = "" Then
        Else
        End If

        i = 0
        l = UBound(a_Rnd)
        ' Kou_0 gets three slots for each a_Rnd entry. With two banners, UBound is 1, so l = 1 * 3
        ' + 2 = 5, giving slots 0 to 5.
        l = l * 3 + 2

        ReDim Preserve Kou_0(l)

        l = 0
        ' Each triple is filled as "0$off", then "", then the banner page. In the two-banner case,
        ' j takes the values 0 and 3, and l picks a_Rnd(0) and then a_Rnd(1).
        For j = 0 To UBound(Kou_0) Step 3
            Kou_0(j) = "0$off"
            Kou_0(j + 1) = ""
            Kou_0(j + 2) = a_Rnd(l)
            l = l + 1
        Next

        c_Time(0) = 0

    End Sub

    Private Sub ListBox2_SelectedIndexChanged(sender As System.Object, e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Handles one command at a time, read from the first space-separated word in TextBox2. When
    ''' this method is attached to TextBox2's TextChanged event, each command that writes "$go ",
    ''' "$q" or "" back into the box runs this method again.
    ''' </summary>
    Private Sub TextBox2_TextChanged(sender As System.Object, e As System.EventArgs)
        Dim TextBox2S, KaigoHTML As String
        Dim s_s() As String
        Dim i, i1 As Long
        Dim ErMsg As String
        Dim s0, s1, s2 As String
        Dim Stream As FileStream
        Dim Writer As StreamWriter
        Dim Reader As StreamReader
        Dim j As Long

        ' An upper bound of 0 or less means at most one picked question. In that case the method
        ' ticks CheckBox1 and does nothing else.
        i = UBound(Pick_Up)
        If i <= 0 Then
            CheckBox1.Checked = True
            Exit Sub
        End If

        TextBox2S = TextBox2.Text

        If TextBox2S = "" Then
            Exit Sub
        End If

        s_s = Split(TextBox2S, " ")

        If s_s(0) = "$q" Then
            CheckBox1.Checked = True
            Exit Sub
        End If

        ' Restarts from the first question and resets both timer counters.
        If s_s(0) = "$s" Then
            Pick_Up_No = 0
            i = UBound(Pick_Up)
            Ti_m = 0
            Ti_ms = 0
            ' Writing "$go " back into the box is how this command, "$a", "$m" and "$p" reach the
            ' display step at the end of the method.
            TextBox2.Text = "$go "
            Exit Sub
        End If

        ' Asks whether to finish the test. On Yes, the method scores the answers and adds the
        ' result to the results file, then sends "$q". On No or Cancel, it clears the box.
        If s_s(0) = "$z" Then
            i = UBound(Pick_Up)
            TextBox2S = MessageBox.Show("試験を終わりますか？", "試験完了", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)

            ' No and Cancel both fall to the Else branch.
            If TextBox2S = vbYes Then
                i = 0
                KaigoHTML = Directory.GetCurrentDirectory() & "\Kaigo_00_Test_Keltuka.html"

                ' Creates an empty results file when none exists, so FileLen and the reader below
                ' have a file to work on.
                If Dir(KaigoHTML) = "" Then
                    Stream = File.Create(KaigoHTML)
                    Stream.Close()
                End If

                i = FileLen(KaigoHTML)

                ' When the 1 MiB limit is exceeded, the method exits before anything is written,
                ' and "$z" stays in the box.
                If i > 1 * 1024 * 1024 Then
                    ErMsg = MessageBox.Show(KaigoHTML & vbCrLf & "試験結果ファイルの容量が限度です。名前を変えるか削除してください。", "試験結果ファイル", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If

                Reader = New System.IO.StreamReader(KaigoHTML, System.Text.Encoding.GetEncoding("utf-8"))
                s1 = Reader.ReadToEnd()

                Reader.Close()

                ' The marker line is where each new result goes. If the file has no marker, all of
                ' its old contents are replaced by a new skeleton page that contains the marker.
                i = InStr(s1, "<!--$ID_00-->" & vbCrLf)

                If i < 1 Then
                    s0 = ""
                    s0 = s0 & "<!-- -->" & vbCrLf
                    s0 = s0 & "<html><head><title></title></head><body><B><p class=MsoNormal>" & vbCrLf
                    s0 = s0 & "<!-- $bu --><!--$ID_00-->" & vbCrLf
                    s0 = s0 & "</p></B></body></html>" & vbCrLf
                    s1 = s0
                End If

                Stream = File.Create(KaigoHTML)
                Stream.Close()

                s0 = "<BR><BR>○" & Pick_Hed & "<BR>" & vbCrLf

                For j = 0 To UBound(Pick_Up)
                    s0 = s0 & "　" & Pick_Tit(j) & "<BR>" & vbCrLf
                    If Pick_St(j) = "" Then
                        s2 = "NULL "
                    Else
                        s2 = "  " & Pick_St(j) & "  "
                    End If

                    s0 = s0 & "　解答　" & s2 & "<BR>" & vbCrLf
                Next

                ' A question counts as correct only when the stored answer exactly matches the
                ' string in Pick_Kotae, so an empty answer matches only an empty correct answer.
                i = 0
                For j = 0 To UBound(Pick_Up)
                    If Pick_St(j) = Pick_Kotae(j) Then
                        i = i + 1

                    End If
                Next

                ' For example, 7 correct out of 8 gives " 7/ 8", because Str adds a leading space.
                s2 = Str(i) & "/" & Str(UBound(Pick_Up) + 1)
                ' Ti_m is in seconds. For example, 125 gives " 2" minutes and " 5" seconds.
                ' Pick_Hed is changed in place, so running "$z" again adds a second time and
                ' score.
                Pick_Hed = Pick_Hed & "　解答時間" & Str(Int(Ti_m / 60)) & "分" & Str(Ti_m Mod 60) & "秒  正解率　" & s2

                ' The table is built from this header. Each row shows the title, the given answer
                ' ("NULL" when empty), the correct answer and ○ or ×.
                s0 = "<BR><BR>　" & Pick_Hed & "<BR>" & vbCrLf

                s0 = s0 & "<table border=""5"" cellspacing=""15"" cellpadding=""10"">"

                s0 = s0 & "<tr>" & vbCrLf
                s0 = s0 & "  <td>　　　出題　　　</td>" & vbCrLf
                s0 = s0 & "  <td>解答</td>" & vbCrLf
                s0 = s0 & "  <td>正解</td>" & vbCrLf
                s0 = s0 & "  <td>正否</td>" & vbCrLf
                s0 = s0 & "</tr>" & vbCrLf
                For j = 0 To UBound(Pick_Up)
                    s0 = s0 & "<tr>" & vbCrLf
                    s0 = s0 & "  <td>" & Pick_Tit(j) & "</td>" & vbCrLf

                    If Pick_St(j) = "" Then
                        s2 = "NULL"
                    Else
                        s2 = Pick_St(j)
                    End If

                    s0 = s0 & "  <td>" & s2 & "</td>" & vbCrLf
                    s0 = s0 & "  <td>" & Pick_Kotae(j) & "</td>" & vbCrLf

                    If Pick_St(j) = Pick_Kotae(j) Then
                        s2 = "○"
                    Else
                        s2 = "×"
                    End If

                    s0 = s0 & "  <td>" & s2 & "</td>" & vbCrLf
                    s0 = s0 & "</tr>" & vbCrLf

                Next

                s0 = s0 & "</table>"

                Writer = New StreamWriter(KaigoHTML, False, System.Text.Encoding.GetEncoding("utf-8"))

                ' The new table goes directly after the marker, so the newest result appears above
                ' the older ones.
                s1 = Replace(s1, "<!--$ID_00-->" & vbCrLf, "<!--$ID_00-->" & vbCrLf & s0)
                Writer.Write(s1)
                Writer.Close()

                TextBox2.Text = "$q"
            Else
                TextBox2.Text = ""
            End If
            Exit Sub
        End If

        ' Moves to the next question and wraps past the last one back to index 0.
        If s_s(0) = "$a" Then
            Pick_Up_No = Pick_Up_No + 1
            i = UBound(Pick_Up)
            If i < Pick_Up_No Then
                Pick_Up_No = 0
            End If
            TextBox2.Text = "$go "
            Exit Sub
        End If

        ' Moves to the previous question and wraps from index 0 to the last one. "$p" below does
        ' the same thing.
        If s_s(0) = "$m" Then
            Pick_Up_No = Pick_Up_No - 1
            i = UBound(Pick_Up)
            If Pick_Up_No < 0 Then
                Pick_Up_No = i
            End If
            TextBox2.Text = "$go "
            Exit Sub
        End If

        If s_s(0) = "$p" Then
            Pick_Up_No = Pick_Up_No - 1
            i = UBound(Pick_Up)
            If Pick_Up_No < 0 Then
                Pick_Up_No = i
            End If
            TextBox2.Text = "$go "
            Exit Sub
        End If

        ' Any other first word, including an unknown command, is ignored.
        If s_s(0) <> "$go" Then
            Exit Sub
        End If

        i = UBound(Pick_Up)

        ' An empty correct answer in the last slot means the answers have not been loaded yet.
        ' Mode 3 of c_03_kaigo then fills the correct answer for every picked item in one pass.
        If Pick_Kotae(i) = "" Then
            For j = 0 To UBound(Pick_Up)
                i1 = Pick_Up(j)
                Pick_Kotae(j) = c_m_01_kaigo.c_03_kaigo(3, i1, "")
            Next
        End If

        ' Shows the current question's title in GroupBox3 and its page, from mode 1, in
        ' WebBrowser1. Pick_Up_No must be within the bounds of the parallel arrays.
        s1 = Pick_Tit(Pick_Up_No)
        GroupBox3.Text = s1
        i1 = Pick_Up(Pick_Up_No)
        KaigoHTML = c_m_01_kaigo.c_03_kaigo(1, i1, "")

        WebBrowser1.DocumentText = KaigoHTML
        ' The correct answer for the shown item is fetched again each time it is displayed.
        Pick_Kotae(Pick_Up_No) = c_m_01_kaigo.c_03_kaigo(3, i1, "")

    End Sub
End Class
