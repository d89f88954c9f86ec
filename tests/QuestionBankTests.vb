''' <summary>
''' Checks c_03_kaigo, which returns one field of a question chosen by mode: 1 the page, 2 the
''' subject, 3 the answer, 8 the title, and 0 the page while also setting Siken_Kotae and
''' Siken_naiyo. Codes read 32, then a year digit, then a three-digit question number.
''' </summary>
Public Class QuestionBankTests
    <Theory>
    <InlineData(320007, "権利変動", "3", "注意義務に関する次の記述", "平成２０年 7 問 ")>
    <InlineData(321015, "法令制限", "3", "国土利用計画法第２３条", "平成２１年 15 問 ")>
    <InlineData(322002, "権利変動", "4", "なお、表見代理は成立しない", "平成２２年 2 問 ")>
    <InlineData(323001, "権利変動", "4", "Ａ所有の甲土地につき、ＡとＢとの間で売買契約", "平成２３年 1 問 ")>
    <InlineData(324017, "法令制限", "3", "都市計画法による許可を受ける必要のある開発行為", "平成２４年 17 問 ")>
    Public Sub J12_QuestionBank_EachYear(ByVal mm As Long, ByVal W_subject As String, ByVal W_answer As String, ByVal W_text As String, ByVal W_title As String)
        Assert.Equal(W_subject, c_03_kaigo(2, mm, ""))
        Assert.Equal(W_answer, c_03_kaigo(3, mm, ""))
        Dim W_page As String = c_03_kaigo(1, mm, "")
        Assert.Contains(W_text, W_page)
        Assert.Contains("<ol>", W_page)
        Assert.Equal(W_title, c_03_kaigo(8, mm, ""))
        ' Mode 0 is the one Go reads: it leaves the answer and the page behind.
        Siken_Kotae = "" : Siken_naiyo = ""
        Assert.Equal(W_page, c_03_kaigo(0, mm, ""))
        Assert.Equal(W_answer, Siken_Kotae)
        Assert.Equal(W_page, Siken_naiyo)
    End Sub

    <Fact>
    Public Sub EveryPage_ListsItsFourChoices()
        ' Five years, questions 1 to 50 each: 320001 to 320050 up to 324001 to 324050.
        For Each mm In Enumerable.Range(0, 5).SelectMany(Function(W_y) Enumerable.Range(320001 + W_y * 1000, 50))
            Dim W_page As String = c_03_kaigo(1, mm, "")
            ' Counts <li> by the length lost on removing it, divided by its four characters.
            Assert.True(4 = (W_page.Length - W_page.Replace("<li>", "").Length) \ 4, mm & " lists other than four choices")
        Next
    End Sub

    <Fact>
    Public Sub OutsideEveryRange_GivesQuestionMark()
        ' Question 51 lies past the 50 per year that EveryPage_ListsItsFourChoices walks.
        Assert.Equal("?", c_03_kaigo(2, 320051, ""))
    End Sub
End Class
