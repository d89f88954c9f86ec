' Builds shared selection tables that group numbered items by the category string c_03_kaigo
' returns, and on each change of CheckBox1 swaps which of GroupBox1 and GroupBox3 is shown. The
' handler picks one branch from the shared ID_Name and ID_pr values. Each branch walks fixed
' numeric code ranges, one or two per session or year, and fills three stores: Ch_0 as key, body
' and flag triples per category; LBc_03 as label, empty and flag triples per session; and the
' items of ListBox2 and ListBox3, plus ListBox4 in the KN branch. A Ch_0 body and the matching
' LBc_03 label share one "$...$m" tag per session, such as $q099$m or $y2012$m, which ties each
' run of codes to its session entry. Once Ch_0 has grown past index 0 the build is skipped, so
' later toggles only switch the group boxes.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The group boxes are toggled before the build guard, so the visibility switch happens even
    ''' when the tables already exist. Each range is walked in ascending order. A run of consecutive
    ''' codes that map to one category becomes one " # tag  code$n  code$n ..." segment in that
    ''' category's Ch_0 body, and a new segment starts whenever the category changes. Ch_kubun (the
    ''' previous category) and Al_I (that category's Ch_0 key index) carry over between iterations,
    ''' and the append-only path depends on both staying set from the earlier pass.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged

        ' Reused for two jobs: the current item code inside each Do loop and, after each session,
        ' the LBc_03 insertion index.
        Dim Cn_I01 As Long
        ' Counts categories newly added to Ch_0 since the current session started; it becomes the
        ' @ number of the ListBox2 item.
        Dim i As Long

        ' Prefix for LBc_03 labels, and for ListBox3 items in the year branches.
        Dim Ch_I As String
        ' Text form of i; Str gives it a leading space.
        Dim Ch_no As String
        ' Search key, "$l" plus the category, used to find an existing triple in Ch_0.
        Dim Ch_f As String
        ' Flag stored as the third element of each LBc_03 triple; it is "On" everywhere except the
        ' KS years from 2008 down when ID_pr equals Ks_Hei_ID.
        Dim Ch_l As String
        Dim Ch_yy As String
        ' Category of the previous code; an empty value forces the first code of a session to open
        ' a new tagged segment.
        Dim Ch_kubun As String

        ' Index in Ch_0 of the current category's key; the body is at Al_I + 1 and the flag at
        ' Al_I + 2.
        Dim Al_I As Long

        ' Each group below writes the same four shared values, so the last group (TA, Ver0.751) is
        ' what the branch tests further down see.
        ID_pr = KH_Otu_ID
        ID_Name = "KS"
        ID_Ver = "Ver0.508"
        ID_Siki = "Otu"

        ID_pr = KH_Otu_ID
        ID_Name = "KH"
        ID_Ver = "Ver0.600"
        ID_Siki = "Otu"

        ID_pr = KH_Otu_ID
        ID_Name = "KS"
        ID_Ver = "Ver0.600"
        ID_Siki = "Otu"

        ID_pr = KN_Otu_ID
        ID_Name = "KN"
        ID_Ver = "Ver0.600"
        ID_Siki = "Otu"

        ID_pr = Ks_Otu_ID
        ID_Name = "KS"
        ID_Ver = "Ver0.670"
        ID_Siki = "Otu"

        ID_pr = KN_Otu_ID
        ID_Name = "KN"
        ID_Ver = "Ver0.675"
        ID_Siki = "Otu"

        ID_pr = KH_Otu_ID
        ID_Name = "KH"
        ID_Ver = "Ver0.675"
        ID_Siki = "Otu"

        ID_pr = Ks_Otu_ID
        ID_Name = "KS"
        ID_Ver = "Ver0.675"
        ID_Siki = "Otu"

        ID_pr = Ks_Otu_ID
        ID_Name = "KS"
        ID_Ver = "Ver0.697"
        ID_Siki = "Otu"

        ID_pr = Ks_Otu_ID
        ID_Name = "KS"
        ID_Ver = "Ver0.699"
        ID_Siki = "Otu"

        ID_pr = Ks_Otu_ID
        ID_Name = "KS"
        ID_Ver = "Ver0.701"
        ID_Siki = "Otu"

        ID_pr = Ks_Otu_ID
        ID_Name = "KS"
        ID_Ver = "Ver0.751"
        ID_Siki = "Otu"

        ' With ID_Name "TA", the KN and KS tests fail and the KH test excludes "TA" explicitly, so
        ' the last branch, which builds the $H-tagged tables, is the one that runs.
        ID_pr = Taku_Otu_ID
        ID_Name = "TA"
        ID_Ver = "Ver0.751"
        ID_Siki = "Otu"


        ' Checked shows GroupBox1 and hides GroupBox3; unchecked does the reverse.
        If CheckBox1.Checked = True Then
            GroupBox1.Visible = True
            GroupBox3.Visible = False
        Else
            GroupBox3.Visible = True
            GroupBox1.Visible = False
        End If

        ' Build guard: an upper bound above 0 means an earlier call already appended category
        ' triples. The build expects Ch_0 to have exactly one element here (upper bound 0),
        ' because the first append writes to index UBound(Ch_0).
        Cn_I01 = UBound(Ch_0)
        If Cn_I01 > 0 Then Exit Sub

        ' Cleared here once; each session block clears Ch_kubun again before its first range.
        Ch_kubun = ""
        Ch_yy = ""

        ' KN branch: five sessions, 99 down to 95, each walked as two ranges whose codes begin
        ' with 1 and 2, e.g. 1099001..1099120 and 2099001..2099120. If no branch matches at all,
        ' nothing is appended, Ch_0 keeps upper bound 0, and the next toggle attempts the build
        ' again.
        If ID_Name = "KN" Then
            ' Every branch sets the same Nendo and Nendo_Size values.
            Nendo = 1
            Nendo_Size = 3
            ' Ch_I and Ch_l stay "＊" and "On" for the whole KN branch.
            Ch_I = "＊"
            Ch_l = "On"

            Ch_kubun = ""
            ' i restarts at 0 for each session, so the ListBox2 @ numbers count only the
            ' categories first found within that session; a category found in an earlier session
            ' keeps its earlier item.
            i = 0 : Cn_I01 = 1099001
            Do
                ' The returned string is used only as the category key; equal strings from
                ' different codes or sessions land in the same Ch_0 triple.
                Ch_yy = c_03_kaigo(2, Cn_I01, "")
                ' A change of category, including the first code after Ch_kubun is cleared, opens
                ' a new tagged segment; otherwise the code joins the open segment.
                If Ch_yy <> Ch_kubun Then
                    Ch_f = "$l" + Ch_yy
                    ' Array.IndexOf does an exact string match against every Ch_0 element, and -1
                    ' means the category has no triple yet. A category seen before, even in
                    ' another session, reuses its triple and gets another segment in the same
                    ' body.
                    Al_I = Array.IndexOf(Ch_0, Ch_f)
                    If Al_I < 0 Then
                        ' An append reuses the current last slot as the new key and grows the
                        ' array by three. Example: with UBound 0, Al_I = 0 and ReDim to 3 give key
                        ' 0, body 1, flag 2 and a spare slot 3. The next new category then gets
                        ' Al_I = 3, slots 3..5 and spare slot 6.
                        Al_I = UBound(Ch_0)
                        ReDim Preserve Ch_0(Al_I + 3)
                        Ch_0(Al_I + 1) = ""
                        Ch_0(Al_I) = "$l" + Ch_yy + ""
                        ' Str prefixes a space to non-negative numbers, so the first new category
                        ' gives Ch_no " 0" and an item ending "@ 0".
                        Ch_no = Str(i) : i = i + 1
                        ' One ListBox2 item per new category; the text after ';' carries the "$On
                        ' @n" tag, where n is the per-session count.
                        ListBox2.Items.Add("＊" + Ch_yy + "                              ;$On @" + Ch_no)
                        ' The Ch_0 flag is the literal "On" in every branch, whatever Ch_l holds.
                        Ch_0(Al_I + 1 + 1) = "On"
                    End If
                    ' Opens a segment with the session tag and then the code. Example: first code
                    ' 1099001 of a category appends " # $q099$m  1099001$n ", with the second
                    ' space coming from Str.
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & " # $q099$m " & Str(Cn_I01) & "$n "
                    Ch_kubun = Ch_yy
                Else
                    ' Same category as the previous code, so only the code is appended, at the
                    ' Al_I left by an earlier iteration. After 1099001 and 1099002 the body reads
                    ' " # $q099$m  1099001$n  1099002$n ".
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & Str(Cn_I01) & "$n "
                End If
                ' The loop is post-tested, so codes 1099001 through 1099120 inclusive are walked,
                ' 120 in all.
                Cn_I01 = Cn_I01 + 1
            Loop Until Cn_I01 > 1099120

            ' Second range of the same session. Ch_kubun is not cleared, so if 2099001 has the
            ' same category as 1099120, it continues the open $q099$m segment with no new marker.
            Cn_I01 = 2099001
            Do
                Ch_yy = c_03_kaigo(2, Cn_I01, "")
                If Ch_yy <> Ch_kubun Then
                    Ch_f = "$l" + Ch_yy
                    Al_I = Array.IndexOf(Ch_0, Ch_f)
                    If Al_I < 0 Then
                        Al_I = UBound(Ch_0)
                        ReDim Preserve Ch_0(Al_I + 3)
                        Ch_0(Al_I + 1) = ""
                        Ch_0(Al_I) = "$l" + Ch_yy + ""
                        Ch_no = Str(i) : i = i + 1
                        ListBox2.Items.Add("＊" + Ch_yy + "                              ;$On @" + Ch_no)
                        Ch_0(Al_I + 1 + 1) = "On"
                    End If
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & " # $q099$m " & Str(Cn_I01) & "$n "
                    Ch_kubun = Ch_yy
                Else
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & Str(Cn_I01) & "$n "
                End If
                Cn_I01 = Cn_I01 + 1
            Loop Until Cn_I01 > 2099120
            ' With -1, the ReDim below sizes LBc_03 to indices 0..2, so the first session drops
            ' whatever LBc_03 held before; later sessions append after UBound instead.
            Cn_I01 = -1
            ' ListBox3 gets one item per session, in block order (99 first), carrying the same
            ' $q099$m tag as the Ch_0 segments.
            ListBox3.Items.Add("＊第９９回　　　　           ;$q099$m")
            ReDim Preserve LBc_03(Cn_I01 + 3)
            Cn_I01 = Cn_I01 + 1
            ' LBc_03 triple: a label made of prefix Ch_I and the session tag, an empty second
            ' element, then the Ch_l flag.
            LBc_03(Cn_I01) = Ch_I & "第９９回           ;$q099$m"
            LBc_03(Cn_I01 + 1) = ""
            LBc_03(Cn_I01 + 2) = Ch_l

            Ch_kubun = ""
            ' Session 98 uses the same two 120-code ranges under the $q098$m tag; i and Ch_kubun
            ' restart.
            i = 0 : Cn_I01 = 1098001
            Do
                Ch_yy = c_03_kaigo(2, Cn_I01, "")
                If Ch_yy <> Ch_kubun Then
                    Ch_f = "$l" + Ch_yy
                    Al_I = Array.IndexOf(Ch_0, Ch_f)
                    If Al_I < 0 Then
                        Al_I = UBound(Ch_0)
                        ReDim Preserve Ch_0(Al_I + 3)
                        Ch_0(Al_I + 1) = ""
                        Ch_0(Al_I) = "$l" + Ch_yy + ""
                        Ch_no = Str(i) : i = i + 1
                        ListBox2.Items.Add("＊" + Ch_yy + "                              ;$On @" + Ch_no)
                        Ch_0(Al_I + 1 + 1) = "On"
                    End If
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & " # $q098$m " & Str(Cn_I01) & "$n "
                    Ch_kubun = Ch_yy
                Else
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & Str(Cn_I01) & "$n "
                End If
                Cn_I01 = Cn_I01 + 1
            Loop Until Cn_I01 > 1098120

            ' Second half of session 98, 2098001..2098120, again continuing without clearing
            ' Ch_kubun.
            Cn_I01 = 2098001
            Do
                Ch_yy = c_03_kaigo(2, Cn_I01, "")
                If Ch_yy <> Ch_kubun Then
                    Ch_f = "$l" + Ch_yy
                    Al_I = Array.IndexOf(Ch_0, Ch_f)
                    If Al_I < 0 Then
                        Al_I = UBound(Ch_0)
                        ReDim Preserve Ch_0(Al_I + 3)
                        Ch_0(Al_I + 1) = ""
                        Ch_0(Al_I) = "$l" + Ch_yy + ""
                        Ch_no = Str(i) : i = i + 1
                        ListBox2.Items.Add("＊" + Ch_yy + "                              ;$On @" + Ch_no)
                        Ch_0(Al_I + 1 + 1) = "On"
                    End If
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & " # $q098$m " & Str(Cn_I01) & "$n "
                    Ch_kubun = Ch_yy
                Else
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & Str(Cn_I01) & "$n "
                End If
                Cn_I01 = Cn_I01 + 1
            Loop Until Cn_I01 > 2098120
            ' Append after the existing triples: with session 99 at 0..2, UBound is 2, ReDim to 5
            ' follows, Cn_I01 becomes 3, and session 98 fills 3..5. Unlike Ch_0, LBc_03 keeps no
            ' spare slot.
            Cn_I01 = UBound(LBc_03)
            ListBox3.Items.Add("＊第９８回　　　　           ;$q098$m")
            ReDim Preserve LBc_03(Cn_I01 + 3)
            Cn_I01 = Cn_I01 + 1
            LBc_03(Cn_I01) = Ch_I & "第９８回           ;$q098$m"
            LBc_03(Cn_I01 + 1) = ""
            LBc_03(Cn_I01 + 2) = Ch_l

            Ch_kubun = ""
            ' Session 97 walks a wider first range than 99 and 98: 150 codes, 1097001..1097150.
            i = 0 : Cn_I01 = 1097001
            Do
                Ch_yy = c_03_kaigo(2, Cn_I01, "")
                If Ch_yy <> Ch_kubun Then
                    Ch_f = "$l" + Ch_yy
                    Al_I = Array.IndexOf(Ch_0, Ch_f)
                    If Al_I < 0 Then
                        Al_I = UBound(Ch_0)
                        ReDim Preserve Ch_0(Al_I + 3)
                        Ch_0(Al_I + 1) = ""
                        Ch_0(Al_I) = "$l" + Ch_yy + ""
                        Ch_no = Str(i) : i = i + 1
                        ListBox2.Items.Add("＊" + Ch_yy + "                              ;$On @" + Ch_no)
                        Ch_0(Al_I + 1 + 1) = "On"
                    End If
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & " # $q097$m " & Str(Cn_I01) & "$n "
                    Ch_kubun = Ch_yy
                Else
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & Str(Cn_I01) & "$n "
                End If
                Cn_I01 = Cn_I01 + 1
            Loop Until Cn_I01 > 1097150

            ' The second range of session 97 is shorter, 90 codes, 2097001..2097090.
            Cn_I01 = 2097001
            Do
                Ch_yy = c_03_kaigo(2, Cn_I01, "")
                If Ch_yy <> Ch_kubun Then
                    Ch_f = "$l" + Ch_yy
                    Al_I = Array.IndexOf(Ch_0, Ch_f)
                    If Al_I < 0 Then
                        Al_I = UBound(Ch_0)
                        ReDim Preserve Ch_0(Al_I + 3)
                        Ch_0(Al_I + 1) = ""
                        Ch_0(Al_I) = "$l" + Ch_yy + ""
                        Ch_no = Str(i) : i = i + 1
                        ListBox2.Items.Add("＊" + Ch_yy + "                              ;$On @" + Ch_no)
                        Ch_0(Al_I + 1 + 1) = "On"
                    End If
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & " # $q097$m " & Str(Cn_I01) & "$n "
                    Ch_kubun = Ch_yy
                Else
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & Str(Cn_I01) & "$n "
                End If
                Cn_I01 = Cn_I01 + 1
            Loop Until Cn_I01 > 2097090
            Cn_I01 = UBound(LBc_03)
            ListBox3.Items.Add("＊第９７回　　　　           ;$q097$m")
            ReDim Preserve LBc_03(Cn_I01 + 3)
            Cn_I01 = Cn_I01 + 1
            LBc_03(Cn_I01) = Ch_I & "第９７回           ;$q097$m"
            LBc_03(Cn_I01 + 1) = ""
            LBc_03(Cn_I01 + 2) = Ch_l

            Ch_kubun = ""
            ' Session 96 uses the same 150/90 split as 97.
            i = 0 : Cn_I01 = 1096001
            Do
                Ch_yy = c_03_kaigo(2, Cn_I01, "")
                If Ch_yy <> Ch_kubun Then
                    Ch_f = "$l" + Ch_yy
                    Al_I = Array.IndexOf(Ch_0, Ch_f)
                    If Al_I < 0 Then
                        Al_I = UBound(Ch_0)
                        ReDim Preserve Ch_0(Al_I + 3)
                        Ch_0(Al_I + 1) = ""
                        Ch_0(Al_I) = "$l" + Ch_yy + ""
                        Ch_no = Str(i) : i = i + 1
                        ListBox2.Items.Add("＊" + Ch_yy + "                              ;$On @" + Ch_no)
                        Ch_0(Al_I + 1 + 1) = "On"
                    End If
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & " # $q096$m " & Str(Cn_I01) & "$n "
                    Ch_kubun = Ch_yy
                Else
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & Str(Cn_I01) & "$n "
                End If
                Cn_I01 = Cn_I01 + 1
            Loop Until Cn_I01 > 1096150

            ' Second half of session 96, 2096001..2096090.
            Cn_I01 = 2096001
            Do
                Ch_yy = c_03_kaigo(2, Cn_I01, "")
                If Ch_yy <> Ch_kubun Then
                    Ch_f = "$l" + Ch_yy
                    Al_I = Array.IndexOf(Ch_0, Ch_f)
                    If Al_I < 0 Then
                        Al_I = UBound(Ch_0)
                        ReDim Preserve Ch_0(Al_I + 3)
                        Ch_0(Al_I + 1) = ""
                        Ch_0(Al_I) = "$l" + Ch_yy + ""
                        Ch_no = Str(i) : i = i + 1
                        ListBox2.Items.Add("＊" + Ch_yy + "                              ;$On @" + Ch_no)
                        Ch_0(Al_I + 1 + 1) = "On"
                    End If
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & " # $q096$m " & Str(Cn_I01) & "$n "
                    Ch_kubun = Ch_yy
                Else
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & Str(Cn_I01) & "$n "
                End If
                Cn_I01 = Cn_I01 + 1
            Loop Until Cn_I01 > 2096090
            Cn_I01 = UBound(LBc_03)
            ListBox3.Items.Add("＊第９６回　　　　           ;$q096$m")
            ReDim Preserve LBc_03(Cn_I01 + 3)
            Cn_I01 = Cn_I01 + 1
            LBc_03(Cn_I01) = Ch_I & "第９６回           ;$q096$m"
            LBc_03(Cn_I01 + 1) = ""
            LBc_03(Cn_I01 + 2) = Ch_l

            Ch_kubun = ""
            ' Session 95 is the last KN session, again 150 then 90 codes; after it LBc_03 holds
            ' five triples at 0..14.
            i = 0 : Cn_I01 = 1095001
            Do
                Ch_yy = c_03_kaigo(2, Cn_I01, "")
                If Ch_yy <> Ch_kubun Then
                    Ch_f = "$l" + Ch_yy
                    Al_I = Array.IndexOf(Ch_0, Ch_f)
                    If Al_I < 0 Then
                        Al_I = UBound(Ch_0)
                        ReDim Preserve Ch_0(Al_I + 3)
                        Ch_0(Al_I + 1) = ""
                        Ch_0(Al_I) = "$l" + Ch_yy + ""
                        Ch_no = Str(i) : i = i + 1
                        ListBox2.Items.Add("＊" + Ch_yy + "                              ;$On @" + Ch_no)
                        Ch_0(Al_I + 1 + 1) = "On"
                    End If
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & " # $q095$m " & Str(Cn_I01) & "$n "
                    Ch_kubun = Ch_yy
                Else
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & Str(Cn_I01) & "$n "
                End If
                Cn_I01 = Cn_I01 + 1
            Loop Until Cn_I01 > 1095150

            Cn_I01 = 2095001
            Do
                Ch_yy = c_03_kaigo(2, Cn_I01, "")
                If Ch_yy <> Ch_kubun Then
                    Ch_f = "$l" + Ch_yy
                    Al_I = Array.IndexOf(Ch_0, Ch_f)
                    If Al_I < 0 Then
                        Al_I = UBound(Ch_0)
                        ReDim Preserve Ch_0(Al_I + 3)
                        Ch_0(Al_I + 1) = ""
                        Ch_0(Al_I) = "$l" + Ch_yy + ""
                        Ch_no = Str(i) : i = i + 1
                        ListBox2.Items.Add("＊" + Ch_yy + "                              ;$On @" + Ch_no)
                        Ch_0(Al_I + 1 + 1) = "On"
                    End If
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & " # $q095$m " & Str(Cn_I01) & "$n "
                    Ch_kubun = Ch_yy
                Else
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & Str(Cn_I01) & "$n "
                End If
                Cn_I01 = Cn_I01 + 1
            Loop Until Cn_I01 > 2095090
            Cn_I01 = UBound(LBc_03)
            ListBox3.Items.Add("＊第９５回　　　　           ;$q095$m")
            ReDim Preserve LBc_03(Cn_I01 + 3)
            Cn_I01 = Cn_I01 + 1
            LBc_03(Cn_I01) = Ch_I & "第９５回           ;$q095$m"
            LBc_03(Cn_I01 + 1) = ""
            LBc_03(Cn_I01 + 2) = Ch_l

            ' This handler shows ListBox4 only in the KN branch. The tags of its two items begin
            ' with 1 and 2, the same leading digits as the two code ranges walked per session.
            ListBox4.Visible = True
            ListBox4.Items.Add("＊午　　前　　　           ;$q1000000m")
            ListBox4.Items.Add("＊午　　後　　　           ;$q2000000m")
            ' The other branches of this handler leave ListBox4 untouched.
            ListBox4.Tag = 3

        ElseIf ID_Name = "KS" Then
            ' KS branch: ten years, tags $y2012$m down to $y2003$m, each walked as one range of 60
            ' codes, e.g. 112001..112060 for $y2012$m.
            Nendo = 1
            Nendo_Size = 3
            Ch_I = "＊"
            Ch_l = "On"

            Ch_kubun = ""
            ' i and Ch_kubun restart for the first year.
            i = 0 : Cn_I01 = 112001
            Do
                Ch_yy = c_03_kaigo(2, Cn_I01, "")
                If Ch_yy <> Ch_kubun Then
                    Ch_f = "$l" + Ch_yy
                    Al_I = Array.IndexOf(Ch_0, Ch_f)
                    If Al_I < 0 Then
                        Al_I = UBound(Ch_0)
                        ReDim Preserve Ch_0(Al_I + 3)
                        Ch_0(Al_I + 1) = ""
                        Ch_0(Al_I) = "$l" + Ch_yy + ""
                        Ch_no = Str(i) : i = i + 1
                        ListBox2.Items.Add("＊" + Ch_yy + "                              ;$On @" + Ch_no)
                        Ch_0(Al_I + 1 + 1) = "On"
                    End If
                    ' The $y2012$m tag opens each segment for this year and matches the LBc_03
                    ' label built below.
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & " # $y2012$m " & Str(Cn_I01) & "$n "
                    Ch_kubun = Ch_yy
                Else
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & Str(Cn_I01) & "$n "
                End If
                Cn_I01 = Cn_I01 + 1
            Loop Until Cn_I01 > 112060
            ' As in the KN branch, the first year rebuilds LBc_03 at 0..2.
            Cn_I01 = -1
            ' ListBox3 items here use Ch_I, so their prefix follows the same switch as the LBc_03
            ' labels.
            ListBox3.Items.Add(Ch_I & "２０１２年度　　　　           ;$y2012$m")
            ReDim Preserve LBc_03(Cn_I01 + 3)
            Cn_I01 = Cn_I01 + 1
            LBc_03(Cn_I01) = Ch_I & "２０１２年度      　           ;$y2012$m"
            LBc_03(Cn_I01 + 1) = ""
            LBc_03(Cn_I01 + 2) = Ch_l

            Ch_kubun = ""
            ' Year tagged $y2011$m: codes 111001..111060.
            i = 0 : Cn_I01 = 111001
            Do
                Ch_yy = c_03_kaigo(2, Cn_I01, "")
                If Ch_yy <> Ch_kubun Then
                    Ch_f = "$l" + Ch_yy
                    Al_I = Array.IndexOf(Ch_0, Ch_f)
                    If Al_I < 0 Then
                        Al_I = UBound(Ch_0)
                        ReDim Preserve Ch_0(Al_I + 3)
                        Ch_0(Al_I + 1) = ""
                        Ch_0(Al_I) = "$l" + Ch_yy + ""
                        Ch_no = Str(i) : i = i + 1
                        ListBox2.Items.Add("＊" + Ch_yy + "                              ;$On @" + Ch_no)
                        Ch_0(Al_I + 1 + 1) = "On"
                    End If
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & " # $y2011$m " & Str(Cn_I01) & "$n "
                    Ch_kubun = Ch_yy
                Else
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & Str(Cn_I01) & "$n "
                End If
                Cn_I01 = Cn_I01 + 1
            Loop Until Cn_I01 > 111060
            Cn_I01 = UBound(LBc_03)
            ListBox3.Items.Add(Ch_I & "２０１１年度　　　　           ;$y2011$m")
            ReDim Preserve LBc_03(Cn_I01 + 3)
            Cn_I01 = Cn_I01 + 1
            LBc_03(Cn_I01) = Ch_I & "２０１１年度　　　　           ;$y2011$m"
            LBc_03(Cn_I01 + 1) = ""
            LBc_03(Cn_I01 + 2) = Ch_l

            Ch_kubun = ""
            ' Year tagged $y2010$m: codes 110001..110060.
            i = 0 : Cn_I01 = 110001
            Do
                Ch_yy = c_03_kaigo(2, Cn_I01, "")
                If Ch_yy <> Ch_kubun Then
                    Ch_f = "$l" + Ch_yy
                    Al_I = Array.IndexOf(Ch_0, Ch_f)
                    If Al_I < 0 Then
                        Al_I = UBound(Ch_0)
                        ReDim Preserve Ch_0(Al_I + 3)
                        Ch_0(Al_I + 1) = ""
                        Ch_0(Al_I) = "$l" + Ch_yy + ""
                        Ch_no = Str(i) : i = i + 1
                        ListBox2.Items.Add("＊" + Ch_yy + "                              ;$On @" + Ch_no)
                        Ch_0(Al_I + 1 + 1) = "On"
                    End If
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & " # $y2010$m " & Str(Cn_I01) & "$n "
                    Ch_kubun = Ch_yy
                Else
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & Str(Cn_I01) & "$n "
                End If
                Cn_I01 = Cn_I01 + 1
            Loop Until Cn_I01 > 110060
            Cn_I01 = UBound(LBc_03)
            ListBox3.Items.Add(Ch_I & "２０１０年度　　　　           ;$y2010$m")
            ReDim Preserve LBc_03(Cn_I01 + 3)
            Cn_I01 = Cn_I01 + 1
            LBc_03(Cn_I01) = Ch_I & "２０１０年度　　　　           ;$y2010$m"
            LBc_03(Cn_I01 + 1) = ""
            LBc_03(Cn_I01 + 2) = Ch_l

            Ch_kubun = ""
            ' Year tagged $y2009$m: codes 109001..109060. It is built before the Ch_I switch, so
            ' it always gets "＊" and "On".
            i = 0 : Cn_I01 = 109001
            Do
                Ch_yy = c_03_kaigo(2, Cn_I01, "")
                If Ch_yy <> Ch_kubun Then
                    Ch_f = "$l" + Ch_yy
                    Al_I = Array.IndexOf(Ch_0, Ch_f)
                    If Al_I < 0 Then
                        Al_I = UBound(Ch_0)
                        ReDim Preserve Ch_0(Al_I + 3)
                        Ch_0(Al_I + 1) = ""
                        Ch_0(Al_I) = "$l" + Ch_yy + ""
                        Ch_no = Str(i) : i = i + 1
                        ListBox2.Items.Add("＊" + Ch_yy + "                              ;$On @" + Ch_no)
                        Ch_0(Al_I + 1 + 1) = "On"
                    End If
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & " # $y2009$m " & Str(Cn_I01) & "$n "
                    Ch_kubun = Ch_yy
                Else
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & Str(Cn_I01) & "$n "
                End If
                Cn_I01 = Cn_I01 + 1
            Loop Until Cn_I01 > 109060
            Cn_I01 = UBound(LBc_03)
            ListBox3.Items.Add(Ch_I & "２００９年度　　　　           ;$y2009$m")
            ReDim Preserve LBc_03(Cn_I01 + 3)
            Cn_I01 = Cn_I01 + 1
            LBc_03(Cn_I01) = Ch_I & "２００９年度　　　　           ;$y2009$m"
            LBc_03(Cn_I01 + 1) = ""
            LBc_03(Cn_I01 + 2) = Ch_l

            ' From $y2008$m on, prefix and flag depend on ID_pr: Ks_Otu_ID keeps "＊"/"On",
            ' Ks_Hei_ID gives "__"/"Ro", and any other ID_pr leaves the previous pair. This
            ' changes only the LBc_03 triples and ListBox3 items; Ch_0 flags and ListBox2 items
            ' stay "On" and "＊".
            If ID_pr = Ks_Otu_ID Then Ch_I = "＊" : Ch_l = "On"
            If ID_pr = Ks_Hei_ID Then Ch_I = "__" : Ch_l = "Ro"

            Ch_kubun = ""
            ' Year tagged $y2008$m: codes 108001..108060.
            i = 0 : Cn_I01 = 108001
            Do
                Ch_yy = c_03_kaigo(2, Cn_I01, "")
                If Ch_yy <> Ch_kubun Then
                    Ch_f = "$l" + Ch_yy
                    Al_I = Array.IndexOf(Ch_0, Ch_f)
                    If Al_I < 0 Then
                        Al_I = UBound(Ch_0)
                        ReDim Preserve Ch_0(Al_I + 3)
                        Ch_0(Al_I + 1) = ""
                        Ch_0(Al_I) = "$l" + Ch_yy + ""
                        Ch_no = Str(i) : i = i + 1
                        ListBox2.Items.Add("＊" + Ch_yy + "                              ;$On @" + Ch_no)
                        Ch_0(Al_I + 1 + 1) = "On"
                    End If
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & " # $y2008$m " & Str(Cn_I01) & "$n "
                    Ch_kubun = Ch_yy
                Else
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & Str(Cn_I01) & "$n "
                End If
                Cn_I01 = Cn_I01 + 1
            Loop Until Cn_I01 > 108060
            Cn_I01 = UBound(LBc_03)
            ListBox3.Items.Add(Ch_I & "２００８年度　　　　           ;$y2008$m")
            ReDim Preserve LBc_03(Cn_I01 + 3)
            Cn_I01 = Cn_I01 + 1
            LBc_03(Cn_I01) = Ch_I & "２００８年度　　　　           ;$y2008$m"
            LBc_03(Cn_I01 + 1) = ""
            LBc_03(Cn_I01 + 2) = Ch_l

            ' Same test as before $y2008$m, so it gives the same pair; the years $y2006$m to
            ' $y2003$m have no such lines and keep that pair too.
            If ID_pr = Ks_Otu_ID Then Ch_I = "＊" : Ch_l = "On"
            If ID_pr = Ks_Hei_ID Then Ch_I = "__" : Ch_l = "Ro"

            Ch_kubun = ""
            ' Year tagged $y2007$m: codes 107001..107060.
            i = 0 : Cn_I01 = 107001
            Do
                Ch_yy = c_03_kaigo(2, Cn_I01, "")
                If Ch_yy <> Ch_kubun Then
                    Ch_f = "$l" + Ch_yy
                    Al_I = Array.IndexOf(Ch_0, Ch_f)
                    If Al_I < 0 Then
                        Al_I = UBound(Ch_0)
                        ReDim Preserve Ch_0(Al_I + 3)
                        Ch_0(Al_I + 1) = ""
                        Ch_0(Al_I) = "$l" + Ch_yy + ""
                        Ch_no = Str(i) : i = i + 1
                        ListBox2.Items.Add("＊" + Ch_yy + "                              ;$On @" + Ch_no)
                        Ch_0(Al_I + 1 + 1) = "On"
                    End If
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & " # $y2007$m " & Str(Cn_I01) & "$n "
                    Ch_kubun = Ch_yy
                Else
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & Str(Cn_I01) & "$n "
                End If
                Cn_I01 = Cn_I01 + 1
            Loop Until Cn_I01 > 107060
            Cn_I01 = UBound(LBc_03)
            ListBox3.Items.Add(Ch_I & "２００７年度　　　　           ;$y2007$m")
            ReDim Preserve LBc_03(Cn_I01 + 3)
            Cn_I01 = Cn_I01 + 1
            LBc_03(Cn_I01) = Ch_I & "２００７年度　　　　           ;$y2007$m"
            LBc_03(Cn_I01 + 1) = ""
            LBc_03(Cn_I01 + 2) = Ch_l

            Ch_kubun = ""
            ' Year tagged $y2006$m: codes 106001..106060.
            i = 0 : Cn_I01 = 106001
            Do
                Ch_yy = c_03_kaigo(2, Cn_I01, "")
                If Ch_yy <> Ch_kubun Then
                    Ch_f = "$l" + Ch_yy
                    Al_I = Array.IndexOf(Ch_0, Ch_f)
                    If Al_I < 0 Then
                        Al_I = UBound(Ch_0)
                        ReDim Preserve Ch_0(Al_I + 3)
                        Ch_0(Al_I + 1) = ""
                        Ch_0(Al_I) = "$l" + Ch_yy + ""
                        Ch_no = Str(i) : i = i + 1
                        ListBox2.Items.Add("＊" + Ch_yy + "                              ;$On @" + Ch_no)
                        Ch_0(Al_I + 1 + 1) = "On"
                    End If
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & " # $y2006$m " & Str(Cn_I01) & "$n "
                    Ch_kubun = Ch_yy
                Else
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & Str(Cn_I01) & "$n "
                End If
                Cn_I01 = Cn_I01 + 1
            Loop Until Cn_I01 > 106060
            Cn_I01 = UBound(LBc_03)
            ListBox3.Items.Add(Ch_I & "２００６年度　　　　           ;$y2006$m")
            ReDim Preserve LBc_03(Cn_I01 + 3)
            Cn_I01 = Cn_I01 + 1
            LBc_03(Cn_I01) = Ch_I & "２００６年度　　　　           ;$y2006$m"
            LBc_03(Cn_I01 + 1) = ""
            LBc_03(Cn_I01 + 2) = Ch_l

            Ch_kubun = ""
            ' Year tagged $y2005$m: codes 105001..105060.
            i = 0 : Cn_I01 = 105001
            Do
                Ch_yy = c_03_kaigo(2, Cn_I01, "")
                If Ch_yy <> Ch_kubun Then
                    Ch_f = "$l" + Ch_yy
                    Al_I = Array.IndexOf(Ch_0, Ch_f)
                    If Al_I < 0 Then
                        Al_I = UBound(Ch_0)
                        ReDim Preserve Ch_0(Al_I + 3)
                        Ch_0(Al_I + 1) = ""
                        Ch_0(Al_I) = "$l" + Ch_yy + ""
                        Ch_no = Str(i) : i = i + 1
                        ListBox2.Items.Add("＊" + Ch_yy + "                              ;$On @" + Ch_no)
                        Ch_0(Al_I + 1 + 1) = "On"
                    End If
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & " # $y2005$m " & Str(Cn_I01) & "$n "
                    Ch_kubun = Ch_yy
                Else
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & Str(Cn_I01) & "$n "
                End If
                Cn_I01 = Cn_I01 + 1
            Loop Until Cn_I01 > 105060
            Cn_I01 = UBound(LBc_03)
            ListBox3.Items.Add(Ch_I & "２００５年度　　　　           ;$y2005$m")
            ReDim Preserve LBc_03(Cn_I01 + 3)
            Cn_I01 = Cn_I01 + 1
            LBc_03(Cn_I01) = Ch_I & "２００５年度　　　　           ;$y2005$m"
            LBc_03(Cn_I01 + 1) = ""
            LBc_03(Cn_I01 + 2) = Ch_l


            Ch_kubun = ""
            ' Year tagged $y2004$m: codes 104001..104060.
            i = 0 : Cn_I01 = 104001
            Do
                Ch_yy = c_03_kaigo(2, Cn_I01, "")
                If Ch_yy <> Ch_kubun Then
                    Ch_f = "$l" + Ch_yy
                    Al_I = Array.IndexOf(Ch_0, Ch_f)
                    If Al_I < 0 Then
                        Al_I = UBound(Ch_0)
                        ReDim Preserve Ch_0(Al_I + 3)
                        Ch_0(Al_I + 1) = ""
                        Ch_0(Al_I) = "$l" + Ch_yy + ""
                        Ch_no = Str(i) : i = i + 1
                        ListBox2.Items.Add("＊" + Ch_yy + "                              ;$On @" + Ch_no)
                        Ch_0(Al_I + 1 + 1) = "On"
                    End If
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & " # $y2004$m " & Str(Cn_I01) & "$n "
                    Ch_kubun = Ch_yy
                Else
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & Str(Cn_I01) & "$n "
                End If
                Cn_I01 = Cn_I01 + 1
            Loop Until Cn_I01 > 104060
            Cn_I01 = UBound(LBc_03)
            ListBox3.Items.Add(Ch_I & "２００４年度　　　　           ;$y2004$m")
            ReDim Preserve LBc_03(Cn_I01 + 3)
            Cn_I01 = Cn_I01 + 1
            LBc_03(Cn_I01) = Ch_I & "２００４年度　　　　           ;$y2004$m"
            LBc_03(Cn_I01 + 1) = ""
            LBc_03(Cn_I01 + 2) = Ch_l

            Ch_kubun = ""
            ' Year tagged $y2003$m, the last KS year; afterwards LBc_03 holds ten triples at
            ' 0..29.
            i = 0 : Cn_I01 = 103001
            Do
                Ch_yy = c_03_kaigo(2, Cn_I01, "")
                If Ch_yy <> Ch_kubun Then
                    Ch_f = "$l" + Ch_yy
                    Al_I = Array.IndexOf(Ch_0, Ch_f)
                    If Al_I < 0 Then
                        Al_I = UBound(Ch_0)
                        ReDim Preserve Ch_0(Al_I + 3)
                        Ch_0(Al_I + 1) = ""
                        Ch_0(Al_I) = "$l" + Ch_yy + ""
                        Ch_no = Str(i) : i = i + 1
                        ListBox2.Items.Add("＊" + Ch_yy + "                              ;$On @" + Ch_no)
                        Ch_0(Al_I + 1 + 1) = "On"
                    End If
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & " # $y2003$m " & Str(Cn_I01) & "$n "
                    Ch_kubun = Ch_yy
                Else
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & Str(Cn_I01) & "$n "
                End If
                Cn_I01 = Cn_I01 + 1
            Loop Until Cn_I01 > 103060
            Cn_I01 = UBound(LBc_03)
            ListBox3.Items.Add(Ch_I & "２００３年度　　　　           ;$y2003$m")
            ReDim Preserve LBc_03(Cn_I01 + 3)
            Cn_I01 = Cn_I01 + 1
            LBc_03(Cn_I01) = Ch_I & "２００３年度　　　　           ;$y2003$m"
            LBc_03(Cn_I01 + 1) = ""
            LBc_03(Cn_I01 + 2) = Ch_l

        ElseIf ID_Name = "KH" OrElse (ID_Name <> "TA" AndAlso (ID_pr = KH_Hei_ID OrElse ID_pr = KH_Otu_ID)) Then
            ' KH branch: taken for ID_Name "KH", or for any ID_Name other than "TA" that reaches
            ' here when ID_pr is KH_Hei_ID or KH_Otu_ID. It has five rounds, 22 down to 18, each
            ' one range of 120 codes such as 22001..22120.
            Nendo = 1
            Nendo_Size = 3
            Ch_I = "＊"
            Ch_l = "On"

            Ch_kubun = ""
            ' Round 22: i and Ch_kubun restart.
            i = 0 : Cn_I01 = 22001
            Do
                Ch_yy = c_03_kaigo(2, Cn_I01, "")
                If Ch_yy <> Ch_kubun Then
                    Ch_f = "$l" + Ch_yy
                    Al_I = Array.IndexOf(Ch_0, Ch_f)
                    If Al_I < 0 Then
                        Al_I = UBound(Ch_0)
                        ReDim Preserve Ch_0(Al_I + 3)
                        Ch_0(Al_I + 1) = ""
                        Ch_0(Al_I) = "$l" + Ch_yy + ""
                        Ch_no = Str(i) : i = i + 1
                        ListBox2.Items.Add("＊" + Ch_yy + "                              ;$On @" + Ch_no)
                        Ch_0(Al_I + 1 + 1) = "On"
                    End If

                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & " # $y22$m " & Str(Cn_I01) & "$n "
                    Ch_kubun = Ch_yy
                Else
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & Str(Cn_I01) & "$n "
                End If
                Cn_I01 = Cn_I01 + 1
            Loop Until Cn_I01 > 22120
            ' The first round rebuilds LBc_03 at 0..2.
            Cn_I01 = -1
            ' ListBox3 items in this branch use a literal "＊" instead of Ch_I; both hold "＊" here.
            ListBox3.Items.Add("＊第２２回　　　　           ;$y22$m")
            ReDim Preserve LBc_03(Cn_I01 + 3)
            Cn_I01 = Cn_I01 + 1
            LBc_03(Cn_I01) = Ch_I & "第２２回           ;$y22$m"
            LBc_03(Cn_I01 + 1) = ""
            LBc_03(Cn_I01 + 2) = Ch_l

            Ch_kubun = ""
            ' Round 21: codes 21001..21120.
            i = 0 : Cn_I01 = 21001
            Do
                Ch_yy = c_03_kaigo(2, Cn_I01, "")
                If Ch_yy <> Ch_kubun Then
                    Ch_f = "$l" + Ch_yy
                    Al_I = Array.IndexOf(Ch_0, Ch_f)
                    If Al_I < 0 Then
                        Al_I = UBound(Ch_0)
                        ReDim Preserve Ch_0(Al_I + 3)
                        Ch_0(Al_I + 1) = ""
                        Ch_0(Al_I) = "$l" + Ch_yy + ""
                        Ch_no = Str(i) : i = i + 1
                        ListBox2.Items.Add("＊" + Ch_yy + "                              ;$On @" + Ch_no)
                        Ch_0(Al_I + 1 + 1) = "On"
                    End If

                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & " # $y21$m " & Str(Cn_I01) & "$n "
                    Ch_kubun = Ch_yy
                Else
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & Str(Cn_I01) & "$n "
                End If
                Cn_I01 = Cn_I01 + 1
            Loop Until Cn_I01 > 21120
            Cn_I01 = UBound(LBc_03)
            ListBox3.Items.Add("＊第２１回　　　　           ;$y21$m")
            ReDim Preserve LBc_03(Cn_I01 + 3)
            Cn_I01 = Cn_I01 + 1
            LBc_03(Cn_I01) = Ch_I & "第２１回           ;$y21$m"
            LBc_03(Cn_I01 + 1) = ""
            LBc_03(Cn_I01 + 2) = Ch_l

            Ch_kubun = ""

            Ch_kubun = ""
            ' Round 20: codes 20001..20120.
            i = 0 : Cn_I01 = 20001
            Do
                Ch_yy = c_03_kaigo(2, Cn_I01, "")
                If Ch_yy <> Ch_kubun Then
                    Ch_f = "$l" + Ch_yy
                    Al_I = Array.IndexOf(Ch_0, Ch_f)
                    If Al_I < 0 Then
                        Al_I = UBound(Ch_0)
                        ReDim Preserve Ch_0(Al_I + 3)
                        Ch_0(Al_I + 1) = ""
                        Ch_0(Al_I) = "$l" + Ch_yy + ""
                        Ch_no = Str(i) : i = i + 1
                        ListBox2.Items.Add("＊" + Ch_yy + "                              ;$On @" + Ch_no)
                        Ch_0(Al_I + 1 + 1) = "On"
                    End If

                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & " # $y20$m " & Str(Cn_I01) & "$n "
                    Ch_kubun = Ch_yy
                Else
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & Str(Cn_I01) & "$n "
                End If
                Cn_I01 = Cn_I01 + 1
            Loop Until Cn_I01 > 20120
            Cn_I01 = UBound(LBc_03)
            ListBox3.Items.Add("＊第２０回　　　　           ;$y20$m")
            ReDim Preserve LBc_03(Cn_I01 + 3)
            Cn_I01 = Cn_I01 + 1
            LBc_03(Cn_I01) = Ch_I & "第２０回           ;$y20$m"
            LBc_03(Cn_I01 + 1) = ""
            LBc_03(Cn_I01 + 2) = Ch_l

            Ch_kubun = ""
            ' Round 19: codes 19001..19120.
            i = 0 : Cn_I01 = 19001
            Do
                Ch_yy = c_03_kaigo(2, Cn_I01, "")
                If Ch_yy <> Ch_kubun Then
                    Ch_f = "$l" + Ch_yy
                    Al_I = Array.IndexOf(Ch_0, Ch_f)
                    If Al_I < 0 Then
                        Al_I = UBound(Ch_0)
                        ReDim Preserve Ch_0(Al_I + 3)
                        Ch_0(Al_I + 1) = ""
                        Ch_0(Al_I) = "$l" + Ch_yy + ""
                        Ch_no = Str(i) : i = i + 1
                        ListBox2.Items.Add("＊" + Ch_yy + "                              ;$On @" + Ch_no)
                        Ch_0(Al_I + 1 + 1) = "On"
                    End If

                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & " # $y19$m " & Str(Cn_I01) & "$n "
                    Ch_kubun = Ch_yy
                Else
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & Str(Cn_I01) & "$n "
                End If
                Cn_I01 = Cn_I01 + 1
            Loop Until Cn_I01 > 19120
            Cn_I01 = UBound(LBc_03)
            ListBox3.Items.Add("＊第１９回　　　　           ;$y19$m")
            ReDim Preserve LBc_03(Cn_I01 + 3)
            Cn_I01 = Cn_I01 + 1
            LBc_03(Cn_I01) = Ch_I & "第１９回           ;$y19$m"
            LBc_03(Cn_I01 + 1) = ""
            LBc_03(Cn_I01 + 2) = Ch_l

            Ch_kubun = ""
            ' Round 18 is the last KH round; LBc_03 ends with five triples at 0..14.
            i = 0 : Cn_I01 = 18001
            Do
                Ch_yy = c_03_kaigo(2, Cn_I01, "")
                If Ch_yy <> Ch_kubun Then
                    Ch_f = "$l" + Ch_yy
                    Al_I = Array.IndexOf(Ch_0, Ch_f)
                    If Al_I < 0 Then
                        Al_I = UBound(Ch_0)
                        ReDim Preserve Ch_0(Al_I + 3)
                        Ch_0(Al_I + 1) = ""
                        Ch_0(Al_I) = "$l" + Ch_yy + ""
                        Ch_no = Str(i) : i = i + 1
                        ListBox2.Items.Add("＊" + Ch_yy + "                              ;$On @" + Ch_no)
                        Ch_0(Al_I + 1 + 1) = "On"
                    End If

                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & " # $y18$m " & Str(Cn_I01) & "$n "
                    Ch_kubun = Ch_yy
                Else
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & Str(Cn_I01) & "$n "
                End If
                Cn_I01 = Cn_I01 + 1
            Loop Until Cn_I01 > 18120
            Cn_I01 = UBound(LBc_03)
            ListBox3.Items.Add("＊第１８回　　　　           ;$y18$m")
            ReDim Preserve LBc_03(Cn_I01 + 3)
            Cn_I01 = Cn_I01 + 1
            LBc_03(Cn_I01) = Ch_I & "第１８回           ;$y18$m"
            LBc_03(Cn_I01 + 1) = ""
            LBc_03(Cn_I01 + 2) = Ch_l

        ElseIf ID_Name = "TA" OrElse ID_pr = Ks_Hei_ID OrElse ID_pr = Ks_Otu_ID Then
            ' Final branch: ID_Name "TA", or ID_pr Ks_Hei_ID or Ks_Otu_ID when ID_Name matched
            ' none of the earlier tests. It covers five years tagged $H24$m down to $H20$m, each
            ' one range of 50 codes, e.g. 324001..324050.
            Nendo = 1
            Nendo_Size = 3
            Ch_I = "＊"
            Ch_l = "On"

            Ch_kubun = ""
            ' Year $H24$m: i and Ch_kubun restart.
            i = 0 : Cn_I01 = 324001
            Do
                Ch_yy = c_03_kaigo(2, Cn_I01, "")
                If Ch_yy = "?" Then Cn_I01 = Cn_I01
                If Ch_yy <> Ch_kubun Then
                    Ch_f = "$l" + Ch_yy
                    Al_I = Array.IndexOf(Ch_0, Ch_f)
                    If Al_I < 0 Then
                        Al_I = UBound(Ch_0)
                        ReDim Preserve Ch_0(Al_I + 3)
                        Ch_0(Al_I + 1) = ""
                        Ch_0(Al_I) = "$l" + Ch_yy + ""
                        Ch_no = Str(i) : i = i + 1
                        ListBox2.Items.Add("＊" + Ch_yy + "                              ;$On @" + Ch_no)
                        Ch_0(Al_I + 1 + 1) = "On"
                    End If

                    ' The $H24$m tag opens each segment for this year.
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & " # $H24$m " & Str(Cn_I01) & "$n "
                    Ch_kubun = Ch_yy
                Else
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & Str(Cn_I01) & "$n "
                End If
                Cn_I01 = Cn_I01 + 1
            Loop Until Cn_I01 > 324050
            ' The first year rebuilds LBc_03 at 0..2.
            Cn_I01 = -1
            ' Ch_I stays "＊" throughout this branch, so every ListBox3 item and label here starts
            ' with it.
            ListBox3.Items.Add(Ch_I & "平成２４年度　　　　           ;$H24$m")
            ReDim Preserve LBc_03(Cn_I01 + 3)
            Cn_I01 = Cn_I01 + 1
            LBc_03(Cn_I01) = Ch_I & "平成２４年度　　　　           ;$H24$m"
            LBc_03(Cn_I01 + 1) = ""
            LBc_03(Cn_I01 + 2) = Ch_l

            Ch_kubun = ""
            ' Year $H23$m: codes 323001..323050, stored at LBc_03 3..5.
            i = 0 : Cn_I01 = 323001
            Do
                Ch_yy = c_03_kaigo(2, Cn_I01, "")
                If Ch_yy <> Ch_kubun Then
                    Ch_f = "$l" + Ch_yy
                    Al_I = Array.IndexOf(Ch_0, Ch_f)
                    If Al_I < 0 Then
                        Al_I = UBound(Ch_0)
                        ReDim Preserve Ch_0(Al_I + 3)
                        Ch_0(Al_I + 1) = ""
                        Ch_0(Al_I) = "$l" + Ch_yy + ""
                        Ch_no = Str(i) : i = i + 1
                        ListBox2.Items.Add("＊" + Ch_yy + "                              ;$On @" + Ch_no)
                        Ch_0(Al_I + 1 + 1) = "On"
                    End If
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & " # $H23$m " & Str(Cn_I01) & "$n "
                    Ch_kubun = Ch_yy
                Else
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & Str(Cn_I01) & "$n "
                End If
                Cn_I01 = Cn_I01 + 1
            Loop Until Cn_I01 > 323050
            Cn_I01 = UBound(LBc_03)
            ListBox3.Items.Add(Ch_I & "平成２３年度　　　　           ;$H23$m")
            ReDim Preserve LBc_03(Cn_I01 + 3)
            Cn_I01 = Cn_I01 + 1
            LBc_03(Cn_I01) = Ch_I & "平成２３年度　　　　           ;$H23$m"
            LBc_03(Cn_I01 + 1) = ""
            LBc_03(Cn_I01 + 2) = Ch_l

            Ch_kubun = ""
            ' Year $H22$m: codes 322001..322050, stored at LBc_03 6..8.
            i = 0 : Cn_I01 = 322001
            Do
                Ch_yy = c_03_kaigo(2, Cn_I01, "")
                If Ch_yy <> Ch_kubun Then
                    Ch_f = "$l" + Ch_yy
                    Al_I = Array.IndexOf(Ch_0, Ch_f)
                    If Al_I < 0 Then
                        Al_I = UBound(Ch_0)
                        ReDim Preserve Ch_0(Al_I + 3)
                        Ch_0(Al_I + 1) = ""
                        Ch_0(Al_I) = "$l" + Ch_yy + ""
                        Ch_no = Str(i) : i = i + 1
                        ListBox2.Items.Add("＊" + Ch_yy + "                              ;$On @" + Ch_no)
                        Ch_0(Al_I + 1 + 1) = "On"
                    End If
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & " # $H22$m " & Str(Cn_I01) & "$n "
                    Ch_kubun = Ch_yy
                Else
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & Str(Cn_I01) & "$n "
                End If
                Cn_I01 = Cn_I01 + 1
            Loop Until Cn_I01 > 322050
            Cn_I01 = UBound(LBc_03)
            ListBox3.Items.Add(Ch_I & "平成２２年度　　　　           ;$H22$m")
            ReDim Preserve LBc_03(Cn_I01 + 3)
            Cn_I01 = Cn_I01 + 1
            LBc_03(Cn_I01) = Ch_I & "平成２２年度　　　　           ;$H22$m"
            LBc_03(Cn_I01 + 1) = ""
            LBc_03(Cn_I01 + 2) = Ch_l

            Ch_kubun = ""
            ' Year $H21$m: codes 321001..321050, stored at LBc_03 9..11.
            i = 0 : Cn_I01 = 321001
            Do
                Ch_yy = c_03_kaigo(2, Cn_I01, "")
                If Ch_yy <> Ch_kubun Then
                    Ch_f = "$l" + Ch_yy
                    Al_I = Array.IndexOf(Ch_0, Ch_f)
                    If Al_I < 0 Then
                        Al_I = UBound(Ch_0)
                        ReDim Preserve Ch_0(Al_I + 3)
                        Ch_0(Al_I + 1) = ""
                        Ch_0(Al_I) = "$l" + Ch_yy + ""
                        Ch_no = Str(i) : i = i + 1
                        ListBox2.Items.Add("＊" + Ch_yy + "                              ;$On @" + Ch_no)
                        Ch_0(Al_I + 1 + 1) = "On"
                    End If
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & " # $H21$m " & Str(Cn_I01) & "$n "
                    Ch_kubun = Ch_yy
                Else
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & Str(Cn_I01) & "$n "
                End If
                Cn_I01 = Cn_I01 + 1
            Loop Until Cn_I01 > 321050
            Cn_I01 = UBound(LBc_03)
            ListBox3.Items.Add(Ch_I & "平成２１年度　　　　           ;$H21$m")
            ReDim Preserve LBc_03(Cn_I01 + 3)
            Cn_I01 = Cn_I01 + 1
            LBc_03(Cn_I01) = Ch_I & "平成２１年度　　　　           ;$H21$m"
            LBc_03(Cn_I01 + 1) = ""
            LBc_03(Cn_I01 + 2) = Ch_l

            Ch_kubun = ""
            ' Year $H20$m: codes 320001..320050, the last range this branch walks.
            i = 0 : Cn_I01 = 320001
            Do
                Ch_yy = c_03_kaigo(2, Cn_I01, "")
                If Ch_yy <> Ch_kubun Then
                    Ch_f = "$l" + Ch_yy
                    Al_I = Array.IndexOf(Ch_0, Ch_f)
                    If Al_I < 0 Then
                        Al_I = UBound(Ch_0)
                        ReDim Preserve Ch_0(Al_I + 3)
                        Ch_0(Al_I + 1) = ""
                        Ch_0(Al_I) = "$l" + Ch_yy + ""
                        Ch_no = Str(i) : i = i + 1
                        ListBox2.Items.Add("＊" + Ch_yy + "                              ;$On @" + Ch_no)
                        Ch_0(Al_I + 1 + 1) = "On"
                    End If
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & " # $H20$m " & Str(Cn_I01) & "$n "
                    Ch_kubun = Ch_yy
                Else
                    Ch_0(Al_I + 1) = Ch_0(Al_I + 1) & Str(Cn_I01) & "$n "
                End If
                Cn_I01 = Cn_I01 + 1
            Loop Until Cn_I01 > 320050
            ' UBound is 11 after four years, so $H20$m lands at 12..14.
            Cn_I01 = UBound(LBc_03)
            ListBox3.Items.Add(Ch_I & "平成２０年度　　　　           ;$H20$m")
            ReDim Preserve LBc_03(Cn_I01 + 3)
            Cn_I01 = Cn_I01 + 1
            LBc_03(Cn_I01) = Ch_I & "平成２０年度　　　　           ;$H20$m"
            LBc_03(Cn_I01 + 1) = ""
            ' Ch_l is "On" here; it was set at the start of this branch and never changed within
            ' it.
            LBc_03(Cn_I01 + 2) = Ch_l
        End If

    End Sub
End Class
