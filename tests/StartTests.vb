''' <summary>
''' Checks the form as it opens: the window title, the settings panel shown and the drill hidden,
''' and the three lists with their marks. It also checks what a ticked CheckBox4 sets up for
''' WebBrowser2, WebBrowser3 and the two timers.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub J1_Start_ShowsTitleAndThreeLists()
        Dim W_form As Form1 = OpenForm()
        Assert.Equal("宅地建物取引主任者　過去問題集　乙式　Ver0.751", W_form.Text)
        Assert.True(W_form.GroupBox1.Visible)
        Assert.False(W_form.GroupBox3.Visible)
        Dim W_counts = Items(W_form.ListBox1)
        Assert.Equal(6, W_counts.Length)
        Assert.StartsWith("＊", W_counts(1))
        ' Row 1 is the count in force at start: its text ends in ;8 and the list's Tag holds 8.
        Assert.EndsWith(";8", W_counts(1))
        Assert.Equal(1, W_counts.Count(Function(W_s) W_s.StartsWith("＊")))
        Assert.Equal(8, CInt(W_form.ListBox1.Tag))
        ' Skips the one-character mark and takes the text up to the first space.
        Assert.Equal({"権利変動", "法令制限", "税法その他", "宅建業法"}, Items(W_form.ListBox2).Select(Function(W_s) Mid(W_s, 2, InStr(W_s, " ") - 2)).ToArray())
        Assert.Equal({"平成２４年度", "平成２３年度", "平成２２年度", "平成２１年度", "平成２０年度"}, Items(W_form.ListBox3).Select(Function(W_s) Mid(W_s, 2, 6)).ToArray())
        W_form.Close()
    End Sub

    <Fact>
    Public Sub J11_Start_TickedCmBoxStartsTheBanners()
        Dim W_form As Form1 = OpenForm()
        Assert.True(W_form.CheckBox4.Checked)
        For Each W_browser In {W_form.WebBrowser2, W_form.WebBrowser3}
            Assert.False(W_browser.Visible)
            ' Hidden at start, and both Tags hold 1.
            Assert.Equal(1, CInt(W_browser.Tag))
        Next
        Assert.Equal(5000, W_form.Timer1.Interval)
        Assert.Equal(5000, W_form.Timer2.Interval)
        W_form.Close()
    End Sub
End Class
