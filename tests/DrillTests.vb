''' <summary>
''' Drives the drill from start to finish. Go (Button1) opens the question panel, and Enter, Up and
''' Down in TextBox1 move through the questions. Button2 finishes and writes the results file, and
''' Button4 exports the chosen questions. Each test starts from OpenForm, so the folder and the
''' results file are new. Finish and the export tests arm Answer before the click, because the form
''' then waits on a MessageBox. Shown turns the title on show into the code that c_03_kaigo takes,
''' so tests can look up the right answer and title.
''' </summary>
Public Class DrillTests
    ''' <summary>
    ''' A relative path, so it is read from the folder OpenForm made current.
    ''' </summary>
    Private Const Results As String = "Kaigo_00_Test_Keltuka.html"

    ' The question on show, read back from its title such as "   1 / 8   平成２４年 16 問 ".
    Private Function Shown(ByVal W_form As Form1) As Long
        Dim W_t As String = W_form.GroupBox3.Text
        ' The year digit is three characters after the start of the era text, found in a string of
        ' full-width digits: in the sample title it is ４, at index 4.
        Dim W_y As Integer = "０１２３４".IndexOf(Mid(W_t, InStr(W_t, "平成２") + 3, 1))
        ' Val reads the number after the year mark and stops at the space. " 16 問 " gives 16, so
        ' the sample title gives 320000 + 4000 + 16 = 324016, the code form QuestionBankTests
        ' uses.
        Return 320000 + W_y * 1000 + Val(Mid(W_t, InStr(W_t, "年") + 1))
    End Function

    ''' <summary>
    ''' Presses Enter eight times with nothing typed and records the title after each press; ToArray
    ''' runs the lazy Select at once, so the presses happen inside this call.
    ''' </summary>
    Private Function Walk(ByVal W_form As Form1) As String()
        Return Enumerable.Range(0, 8).Select(Function(W_i)
                                                 Key(W_form.TextBox1, Keys.Enter)
                                                 Return W_form.GroupBox3.Text
                                             End Function).ToArray()
    End Function

    ''' <summary>
    ''' Clicks each row whose tick (a leading ＊) differs from whether its index is in W_rows. On a
    ''' new form the listed rows are already ticked, so only the others get clicked and a ticked row
    ''' always remains.
    ''' </summary>
    Private Sub Tick(ByVal W_list As ListBox, ByVal ParamArray W_rows() As Integer)
        For W_i As Integer = 0 To W_list.Items.Count - 1
            If W_rows.Contains(W_i) <> Items(W_list)(W_i).StartsWith("＊") Then ClickRow(W_list, W_i)
        Next
    End Sub

    Private Function Finish(ByVal W_form As Form1, ByVal W_button As String) As String
        ' Armed first: the mouse-up blocks in a MessageBox, and the timer presses W_button inside
        ' that modal loop.
        Dim W_timer = Answer(W_button)
        Raise(W_form.Button2, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
        W_timer.Dispose()
        ' Read after the dialog closes, so it holds what the chosen button left.
        Return IO.File.ReadAllText(Results)
    End Function

    <Fact>
    Public Sub J6_Go_StartsTheDrillOrSaysTooFew()
        Dim W_form As Form1 = OpenForm()
        W_form.Button1.PerformClick()
        Assert.True(W_form.GroupBox3.Visible)
        Assert.False(W_form.GroupBox1.Visible)
        Assert.Contains("1 / 8", W_form.GroupBox3.Text)
        Assert.Contains(c_03_kaigo(8, Shown(W_form), ""), W_form.GroupBox3.Text)
        ' The pick is at random: two runs of 8 out of 250 questions do not match.
        Dim W_picks = Walk(W_form)
        W_form.Close()
        W_form = OpenForm()
        W_form.Button1.PerformClick()
        Assert.NotEqual(W_picks, Walk(W_form))
        W_form.Close()

        W_form = OpenForm()
        ' One subject, one year and count row 5, which SelectionTests shows asks for 50 questions,
        ' so Go refuses and keeps the settings panel.
        Tick(W_form.ListBox2, 3)
        Tick(W_form.ListBox3, 4)
        ClickRow(W_form.ListBox1, 5)
        W_form.Button1.PerformClick()
        Assert.StartsWith("該当する問題数が足りません。", W_form.Label1.Text)
        Assert.True(W_form.GroupBox1.Visible)
        Assert.False(W_form.GroupBox3.Visible)
        W_form.Close()
    End Sub

    <Fact>
    Public Sub J7_Drill_FiltersAnswersAndMoves()
        Dim W_form As Form1 = OpenForm()
        W_form.Button1.PerformClick()
        ' TextBox1 turns a full-width digit into its plain form and clears 7.
        W_form.TextBox1.Text = "３"
        Assert.Equal("3", W_form.TextBox1.Text)
        W_form.TextBox1.Text = "7"
        Assert.Equal("", W_form.TextBox1.Text)
        W_form.TextBox1.Text = "2"
        ' Enter stores the answer, moves on and clears the box.
        Key(W_form.TextBox1, Keys.Enter)
        Assert.Contains("2 / 8", W_form.GroupBox3.Text)
        Assert.Equal("", W_form.TextBox1.Text)
        Key(W_form.TextBox1, Keys.Down)
        Assert.Contains("3 / 8", W_form.GroupBox3.Text)
        Key(W_form.TextBox1, Keys.Up)
        Key(W_form.TextBox1, Keys.Up)
        Assert.Contains("1 / 8", W_form.GroupBox3.Text)
        ' Going back shows the answer stored for question 1; Up from the first question wraps to
        ' the last.
        Assert.Equal("2", W_form.TextBox1.Text)
        Key(W_form.TextBox1, Keys.Up)
        Assert.Contains("8 / 8", W_form.GroupBox3.Text)
        W_form.Close()
    End Sub

    <Fact>
    Public Sub J8_Finish_ScoresAndWritesNewestFirst()
        Dim W_form As Form1 = OpenForm()
        ' Row 0 asks for four questions.
        ClickRow(W_form.ListBox1, 0)
        W_form.Button1.PerformClick()
        ' At least a second passes before Finish, so the seconds in the time line are not zero.
        Threading.Thread.Sleep(1100)
        Dim W_first As Long = Shown(W_form)
        W_form.TextBox1.Text = c_03_kaigo(3, W_first, "")
        Key(W_form.TextBox1, Keys.Enter)
        Dim W_right As String = c_03_kaigo(3, Shown(W_form), "")
        ' Gives 2 when the key is 1 and 1 otherwise, so this answer never matches.
        W_form.TextBox1.Text = If(W_right = "1", "2", "1")
        Key(W_form.TextBox1, Keys.Enter)

        ' Go made the results file empty; Cancel leaves it so.
        Assert.Equal("", Finish(W_form, "Cancel"))
        Assert.True(W_form.GroupBox3.Visible)
        ' Cancel keeps the drill on question 3, where the two Enters left it.
        Assert.Contains("3 / 4", W_form.GroupBox3.Text)

        Dim W_html As String = Finish(W_form, "OK")
        Assert.Contains("正解率　 1/ 4", W_html)
        ' The time runs from Go, not from the last question shown.
        Assert.Matches("解答時間 0分 [1-9]秒", W_html)
        ' One right answer; the wrong one and the two left unanswered count as crosses.
        Assert.Equal(1, CountOf(W_html, "<td>○</td>"))
        Assert.Equal(3, CountOf(W_html, "<td>×</td>"))
        Assert.Contains("解答＞＞" & c_03_kaigo(3, W_first, "") & "　　正解＞＞", W_html)
        ' One list per question page, four questions.
        Assert.Equal(4, CountOf(W_html, "<ol>"))
        Assert.True(W_form.CheckBox1.Checked)
        Assert.True(W_form.GroupBox1.Visible)

        ClickRow(W_form.ListBox1, 1)
        W_form.Button1.PerformClick()
        W_html = Finish(W_form, "OK")
        ' The second run adds 8 pages to the 4 already there: 12 in all.
        Assert.Equal(12, CountOf(W_html, "<ol>"))
        ' The newer block comes before the older one.
        Assert.True(W_html.IndexOf(" 8 問出題") < W_html.IndexOf(" 4 問出題"))
        W_form.Close()
    End Sub

    <Fact>
    Public Sub J9_Export_WritesTheChosenQuestionsOnlyOnYes()
        Dim W_form As Form1 = OpenForm()
        ' Subject row 3, year row 2 and count row 2 (14, per SelectionTests) give fourteen
        ' exported questions.
        Tick(W_form.ListBox2, 3)
        Tick(W_form.ListBox3, 2)
        ClickRow(W_form.ListBox1, 2)
        Dim W_timer = Answer("No")
        W_form.Button4.PerformClick()
        W_timer.Dispose()
        ' No writes no file.
        Assert.Empty(IO.Directory.GetFiles(".", "宅地建物取引主任者_*.html"))

        W_timer = Answer("Yes")
        W_form.Button4.PerformClick()
        W_timer.Dispose()
        Dim W_html As String = IO.File.ReadAllText(IO.Directory.GetFiles(".", "宅地建物取引主任者_*.html").Single())
        Dim W_titles = Text.RegularExpressions.Regex.Matches(W_html, "<td>.*?(平成２.年) *(\d+) 問 </td>").Cast(Of Text.RegularExpressions.Match)().ToArray()
        Assert.Equal(14, W_titles.Length)
        Assert.All(W_titles, Sub(W_m)
                                 Assert.Equal("平成２２年", W_m.Groups(1).Value)
                                 ' Every title comes from the single ticked year and falls in
                                 ' questions 26 to 45, the range the test expects for the ticked
                                 ' subject.
                                 Assert.InRange(CInt(W_m.Groups(2).Value), 26, 45)
                             End Sub)
        Assert.Equal(14, CountOf(W_html, "<ol>"))
        Assert.True(W_form.GroupBox1.Visible)
        W_form.Close()
    End Sub

    <Fact>
    Public Sub ResultsFileOver4MiB_StopsGo()
        Dim W_form As Form1 = OpenForm()
        ' New Byte(4194304) makes 4194305 bytes because VB takes the upper bound: one byte past 4
        ' MiB.
        IO.File.WriteAllBytes(Results, New Byte(4194304) {})
        ' OK closes the warning Go shows; the settings panel stays up.
        Dim W_timer = Answer("OK")
        W_form.Button1.PerformClick()
        W_timer.Dispose()
        Assert.True(W_form.GroupBox1.Visible)
        Assert.False(W_form.GroupBox3.Visible)
        W_form.Close()
    End Sub

    ''' <summary>
    ''' Counts non-overlapping matches by how much shorter the text gets once they are removed: for
    ''' "&lt;ol&gt;" a drop of 48 characters means 12. W_part must not be empty.
    ''' </summary>
    Private Function CountOf(ByVal W_text As String, ByVal W_part As String) As Integer
        Return (W_text.Length - W_text.Replace(W_part, "").Length) \ W_part.Length
    End Function
End Class
