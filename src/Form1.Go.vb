' Builds a random set of quiz questions from the rows ticked in a list and prepares the form to
' show them. ListBox3 rows switch between a "＊" (on) and a full-width space (off) prefix on Space
' or mouse release, and LBc_03 mirrors each row's state. The Go handler takes the token pools in
' Ch_0 flagged "On", drops pools that mention any unticked row, filters and shuffles them with
' c_Rnd_St, and cuts them to the count in ListBox1.Tag. It then fills the parallel Pick_ arrays.
' Only a click from the Go button goes on to check the results file and reset the layout.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " 変数の定義"
    ''' <summary>
    ''' Button1_Click reads this in pairs: an entry equal to "On" marks the entry just before it as
    ''' a pool of question tokens.
    ''' </summary>
    Dim Ch_0(0) As String '長年ファイル内容 （Nen_Heisei_H篩１対１に対応）1行の内容 :17:データ

    ''' <summary>
    ''' Pick_Up, Pick_St, Pick_Tit, Pick_Kotae and Pick_Naiyo are parallel arrays indexed by
    ''' question order and resized together in Button1_Click.
    ''' </summary>
    Dim Pick_Up() As Long '出題番号に：serial番号：出題番号
    Dim Pick_St() As String '出題リストの問題番号
    Dim Pick_Naiyo() As String '答えの問題内容
    Dim Pick_Tit() As String '出題タイトル " 1 /22 平成２９年度　第３５問"
    Dim Pick_Kotae() As String '答えの段落番号
    Dim Pick_Hed As String '出題結果の先頭行
    ''' <summary>
    ''' Row r of ListBox3 keeps its state at index r*3+2; the other slots are never read by the
    ''' handlers here.
    ''' </summary>
    Dim LBc_03() As String '一覧の選択状態 "On" & "Off"
    ''' <summary>
    ''' Base width GroupBox3 is reset to on each Go; CheckBox3 adds 155 to it.
    ''' </summary>
    Const G_3_W As Integer = 460
    Dim ID_Ver As String
    Dim ID_Siki As String
    Dim CM_00_HTML As String
    Dim CM_03_HTML As String
    Dim Kou_0() As String 'バナーのページ ひとつに3つ
    Dim c_Time(2) As Long
    Dim Nendo As Long
    Dim Nendo_Size As Long
    Private Const KN_Otu_ID = "KN_Otu_600"
    Private Const Taku_Otu_ID = "TA_Otu_751"

    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents ListBox3 As System.Windows.Forms.ListBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents ListBox4 As System.Windows.Forms.ListBox
#End Region


#Region "一覧のマウス KeyUp"
    ''' <summary>
    ''' Only Space toggles the row; Label1 is cleared on every Space press, because Sw_Btn_1 has
    ''' just been set to 0.
    ''' </summary>
    Private Sub ListBox3_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListBox3.KeyUp
        If e.KeyCode <> Keys.Space Then Exit Sub
        Dim Sw_Btn_1, Sw_Btn_2, Sw_Cha, Sw_1 As Long
        Dim W_str, W_Mid As String

        Sw_Cha = ListBox3.Items.Count : Sw_1 = CLng(ListBox3.Tag)
        Sw_Btn_1 = 0
        If Sw_Btn_1 = 0 Then Label1.Text = "" '最初だけクリアー


        Sw_Btn_1 = Array.IndexOf(LBc_03, "On")
        Sw_Btn_2 = Array.LastIndexOf(LBc_03, "On")

        Sw_Cha = ListBox3.SelectedIndex
        If Sw_Cha < 0 Then Exit Sub
        ' For example, row 4 maps to slot 14 of LBc_03.
        Sw_Cha = Sw_Cha * 3 + 2
        ' If the first and last "On" are the same slot and it is this row's, this row is the only
        ' one ticked, so unticking it is refused.
        If Sw_Btn_1 = Sw_Btn_2 And Sw_Btn_1 = Sw_Cha Then
            Label1.Text = "ひとつは選択してください。" & ControlChars.CrLf : Exit Sub
        End If

        Sw_Cha = ListBox3.SelectedIndex
        W_str = ListBox3.Items(Sw_Cha)
        Sw_Btn_1 = Sw_Cha * 3 + 2

        ' The prefix and the LBc_03 state must agree; if they differ, neither branch runs and the
        ' row is left unchanged.
        If Mid(W_str, 1, 1) = "＊" And LBc_03(Sw_Btn_1) = "On" Then
            LBc_03(Sw_Btn_1) = "Off"
            W_Mid = "　" & Mid(W_str, 2)
            ListBox3.Items.Item(Sw_Cha) = W_Mid

        ElseIf Mid(W_str, 1, 1) = "　" And LBc_03(Sw_Btn_1) = "Off" Then
            W_Mid = "＊" & Mid(W_str, 2)
            LBc_03(Sw_Btn_1) = "On"
            ListBox3.Items.Item(Sw_Cha) = W_Mid

        End If
    End Sub
#End Region


#Region "一覧のマウス MouseUp"
    ''' <summary>
    ''' Same toggle and last-row guard as the Space handler, but it runs on release of any mouse
    ''' button with no key filter.
    ''' </summary>
    Private Sub ListBox3_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListBox3.MouseUp
        Dim Sw_Btn_1, Sw_Btn_2, Sw_Cha, Sw_1 As Long
        Dim W_str, W_Mid As String

        Sw_Cha = ListBox3.Items.Count : Sw_1 = CLng(ListBox3.Tag)
        Sw_Btn_1 = 0
        If Sw_Btn_1 = 0 Then Label1.Text = "" '最初だけクリアー

        Sw_Btn_1 = Array.IndexOf(LBc_03, "On")
        Sw_Btn_2 = Array.LastIndexOf(LBc_03, "On")

        Sw_Cha = ListBox3.SelectedIndex
        If Sw_Cha < 0 Then Exit Sub
        Sw_Cha = Sw_Cha * 3 + 2
        If Sw_Btn_1 = Sw_Btn_2 And Sw_Btn_1 = Sw_Cha Then
            Label1.Text = "ひとつは選択してください。" & ControlChars.CrLf : Exit Sub
        End If

        Sw_Cha = ListBox3.SelectedIndex
        W_str = ListBox3.Items(Sw_Cha)
        Sw_Btn_1 = Sw_Cha * 3 + 2

        If Mid(W_str, 1, 1) = "＊" And LBc_03(Sw_Btn_1) = "On" Then
            LBc_03(Sw_Btn_1) = "Off"
            W_Mid = "　" & Mid(W_str, 2)
            ListBox3.Items.Item(Sw_Cha) = W_Mid

        ElseIf Mid(W_str, 1, 1) = "　" And LBc_03(Sw_Btn_1) = "Off" Then
            W_Mid = "＊" & Mid(W_str, 2)
            LBc_03(Sw_Btn_1) = "On"
            ListBox3.Items.Item(Sw_Cha) = W_Mid

        End If
        Exit Sub
    End Sub
#End Region


#Region "問題一覧"
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click 'Go button
        Dim Sw_t, Sw_1, Sw_k, Sw_Cha, Sw_n_At, Sw_Off_Max As Long
        Dim W_Mid, W_Top As String
        ReDim Pick_Naiyo(0) '念のため

        Sw_Off_Max = ListBox3.Items.Count + 1
        Dim LBc_Seikei(Sw_Off_Max) As String '出題する問題
        Sw_t = 0 : Dim Sw_Min_3, W_sti As Long :
        Dim W_Item As String

        Dim Sw3, W_Count As Long
        For Sw_k = 0 To ListBox3.Items.Count - 1 Step 1
            W_Item = ListBox3.Items(Sw_k)
            ' With binary comparison, a row starting with the full-width space sorts below "＊", so
            ' only unticked rows are collected. Their text after the first ";" is kept, or the
            ' whole text if there is none.
            If W_Item < "＊" Then
                Sw3 = InStr(W_Item, ";")
                LBc_Seikei(Sw_t) = Mid(W_Item, Sw3 + 1)
                ' The blank slot after the last entry ends the exclusion loop below.
                Sw_t = Sw_t + 1 : LBc_Seikei(Sw_t) = "" '念のためにクリアー
            End If
        Next Sw_k

        Sw_Min_3 = UBound(Ch_0)
        W_sti = CLng(ListBox3.Tag) '指定 $a ～ $z

        Dim W_Arraystr, W_arry3() As String

        W_Arraystr = "" : W_Top = ""

        For Sw_k = 0 To Sw_Min_3
            If Ch_0(Sw_k) = "On" Then
                Sw3 = Sw_k
                ' The gathered pools are separated by "#" inside the stored text; the trailing " #
                ' @end @" keeps a final segment for the split.
                W_Arraystr = W_Arraystr & " " & Ch_0(Sw_k - 1)
            End If
        Next Sw_k

        W_arry3 = Split(W_Arraystr & " # @end @", "#")

        For Sw_1 = 0 To UBound(LBc_Seikei)
            If LBc_Seikei(Sw_1) = "" Then Exit For
            If LBc_Seikei(Sw_1) = Nothing Then Exit For
            For Sw_t = 0 To UBound(W_arry3)
                Sw3 = InStr(W_arry3(Sw_t), LBc_Seikei(Sw_1))
                ' A pool that contains any unticked row's text is blanked as a whole.
                If Sw3 > 0 Then W_arry3(Sw_t) = ""
            Next Sw_t
        Next Sw_1

        Sw_t = 0 : W_Arraystr = ""
        ' Starting at 1 discards the segment before the first "#".
        For Sw_k = 1 To UBound(W_arry3)
            If Not W_arry3(Sw_k) = Nothing Then
                W_Arraystr = W_Arraystr & " " & W_arry3(Sw_k)
            End If
        Next Sw_k
        Sw_t = 0 : W_arry3 = Split(W_Arraystr & " @end", " ")
        Sw3 = 0 : W_Top = ""
        ' Compacts in place: only tokens containing "$n" advance Sw3, so the others are
        ' overwritten, and "@end" stops the scan.
        For Sw_k = 0 To UBound(W_arry3)
            W_arry3(Sw3) = W_arry3(Sw_k)
            If W_arry3(Sw3) = "@end" Then Exit For
            '===========番号削除
            Sw_n_At = InStr(W_arry3(Sw3), "$n")
            If Sw_n_At > 0 Then
                W_arry3(Sw3) = W_arry3(Sw_k) : Sw3 = Sw3 + 1
                W_Top = W_Top & " " & W_arry3(Sw3)
            End If
        Next Sw_k
        ReDim Preserve W_arry3(Sw3 - 1)

        ' Val reads the leading digits; for example, "1000123$n" gives 1000123, which is kept only
        ' when bit 1 of ListBox4.Tag is set. Values between 2000000 and 3000000 need bit 2.
        If ListBox4.Visible = True Then 'クイックについて '0.62
            Sw3 = 0 : W_Top = ""
            For Sw_k = 0 To UBound(W_arry3)
                W_arry3(Sw3) = W_arry3(Sw_k) : Sw_t = Val(W_arry3(Sw3))
                If Sw_t > 1000000 And Sw_t < 2000000 Then
                    If (ListBox4.Tag And 1) <> 0 Then Sw3 = Sw3 + 1
                End If
                If Sw_t > 2000000 And Sw_t < 3000000 Then
                    If (ListBox4.Tag And 2) <> 0 Then Sw3 = Sw3 + 1
                End If
            Next Sw_k : ReDim Preserve W_arry3(Sw3 - 1)
        End If

        W_Count = ListBox1.Tag
        ' ListBox1.Tag holds the number of questions to ask; Sw3 is the pool size left after
        ' filtering.
        If Sw3 < W_Count Then Label1.Text = "該当する問題数が足りません。" & ControlChars.CrLf : Exit Sub
        ' The shuffle works on W_arry3 itself, so trimming afterwards keeps a random subset.
        c_Rnd_St(W_arry3) : ReDim Preserve W_arry3(CLng(ListBox1.Tag) - 1)

        For Sw_t = 0 To UBound(W_arry3)
            ' Builds a sort key: for example, "2000035$n" becomes "A 1035:2000035$n" and
            ' "1000007$n" becomes "B 1007:1000007$n". Mod 1000 + 1000 always gives four digits,
            ' and Str adds a leading space.
            Sw_Cha = Val(W_arry3(Sw_t)) : Sw_Cha = Int(Sw_Cha / 1000000) : W_Mid = "A"
            If Sw_Cha <> 2 Then W_Mid = "B"
            Sw_Cha = Val(W_arry3(Sw_t)) Mod 1000 + 1000
            W_arry3(Sw_t) = W_Mid & Str(Sw_Cha) & ":" & W_arry3(Sw_t)
        Next Sw_t

        ' The sort puts the 2000000 series first, then orders by the last three digits.
        Array.Sort(W_arry3)

        Dim Sw_Pick As Long
        Sw_Pick = UBound(W_arry3)
        ReDim Pick_Up(Sw_Pick) : ReDim Pick_St(Sw_Pick) : ReDim Pick_Kotae(Sw_Pick)
        ReDim Preserve Pick_Tit(Sw_Pick) : ReDim Pick_Naiyo(Sw_Pick)
        Pick_Kotae(Sw_Pick) = "" 'クリア

        W_Mid = DateTime.Now
        Pick_Hed = Str(Sw_Pick + 1) & " 問出題 " & W_Mid & " ～ " '問出題行

        For Sw_t = 0 To UBound(W_arry3)
            ' Removes the sort key again, back to the text after the first ":".
            Sw3 = InStr(W_arry3(Sw_t), ":") : W_arry3(Sw_t) = Mid(W_arry3(Sw_t), Sw3 + 1)
            Pick_Up(Sw_t) = Val(W_arry3(Sw_t)) : Pick_St(Sw_t) = ""
            Sw_1 = Pick_Up(Sw_t) : W_Mid = c_03_kaigo(8, Sw_1, "")
            Pick_Tit(Sw_t) = "  " & Str(Sw_t + 1) & " /" & Str(UBound(Pick_Up) + 1) & "   " & W_Mid
            W_Mid = c_03_kaigo(0, Sw_1, "")
            ' Siken_Kotae and Siken_naiyo are read straight after the c_03_kaigo(0, ...) call, so
            ' the call order matters.
            Pick_Kotae(Sw_t) = Siken_Kotae : Pick_Naiyo(Sw_t) = Siken_naiyo
        Next Sw_t

        '====================================================================
        '試験結果ファイルのチェックと読み込み
        '====================================================================
        W_Mid = sender.ToString
        ' The Pick_ arrays are already filled at this point, so a caller other than the Go button
        ' gets the selection without the file check and layout reset.
        If W_Mid <> "System.Windows.Forms.Button, Text: Go" Then Exit Sub 'PDFの時脱出
        Dim W_log, W_dat_2, W_Sikenn_1 As String

        Dim fs As System.IO.FileStream, sr As System.IO.StreamReader
        W_log = System.IO.Directory.GetCurrentDirectory() & "\Kaigo_00_Test_Keltuka.html"
        If Dir(W_log) = "" Then : fs = System.IO.File.Create(W_log) : fs.Close() : End If
        ' 4194304 bytes is 4 MiB; above it a message is shown and the handler stops before
        ' reading.
        Dim FL As Long = FileLen(W_log) : If FL > 4194304 Then 'HTMLで一覧から選択式なのでメモリ空け
            W_dat_2 = MessageBox.Show(W_log & ControlChars.CrLf & _
                                      "試験結果ファイルの容量が限度です。名前を変えるか削除してください。", _
                                      "試験結果ファイル", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        sr = New System.IO.StreamReader(W_log, System.Text.Encoding.GetEncoding("utf-8"))
        W_Sikenn_1 = sr.ReadToEnd() : sr.Close()


        '==============================================
        TextBox1.Text = "" : CheckBox1.Checked = False
        ' The widths are reset on every run so that the CheckBox3 widening of 155 is not applied
        ' twice.
        GroupBox3.Width = G_3_W : WebBrowser1.Width = 454
        If CheckBox3.Checked = True Then
            GroupBox3.Width = GroupBox3.Width + 155 : WebBrowser1.Width = WebBrowser1.Width + 155
            WebBrowser1.Left = 0
        End If
        WebBrowser1.Left = 0 : TextBox2.Text = "$s "


    End Sub
#End Region


#Region "時間計算"
    ''' <summary>
    ''' Returns milliseconds since the start of the current year: for example, 2 January at
    ''' 01:00:00.000 gives 86400000 + 3600000 = 90000000.
    ''' </summary>
    Private Function c_sec() As Long
        Dim dt As DateTime : Dim W_time, w_time_2, W_time_ms As Long :
        dt = DateTime.Now
        W_time = dt.DayOfYear : W_time_ms = dt.Hour : W_time_2 = dt.Minute
        Dim W_second As Integer = dt.Second
        Dim W_time_1 As Integer = dt.Millisecond
        W_time = W_time * 24 * 60 * 60 * 1000 :
        W_time = W_time - (86400000) : W_time = W_time + (W_time_ms * 60 * 60 * 1000)
        W_time = W_time + (w_time_2 * 60 * 1000) : W_time = W_time + (W_second * 1000) : W_time = W_time + W_time_1
        Debug.Print(W_time)
        Return W_time
    End Function
#End Region


#Region "乱数並べ替え"
    ''' <summary>
    ''' An array passed ByVal still refers to the caller's array, so the shuffle changes the
    ''' caller's array in place.
    ''' </summary>
    Private Sub c_Rnd_St(ByVal a_St() As String)
        Dim W_rnd As New Random : Dim W_i, W_j As Long : Dim W_s As String
        ' Fisher-Yates: each slot from the top down swaps with a random slot at or below it.
        For W_i = UBound(a_St) To 1 Step -1
            W_j = W_rnd.Next(0, W_i + 1)
            W_s = a_St(W_i) : a_St(W_i) = a_St(W_j) : a_St(W_j) = W_s
        Next W_i
    End Sub
#End Region


End Class
