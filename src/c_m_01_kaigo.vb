''' <summary>
''' Turns a numeric question code into text. Each of the code ranges 320001–320050, 321001–321050,
''' 322001–322050, 323001–323050 and 324001–324050 selects its own block. In that block, command 8
''' builds a label from the code's last three digits, and any other command passes com, mm and St to
''' the range's matching function in c_m_04_kaigo.
''' </summary>
Module c_m_01_kaigo
    Private ID_pr As String
    Public Siken_no As Long
    Public Siken_naiyo As String
    Public Siken_Kotae As String
    Public Siken_Kubun As String

    Public Function c_03_kaigo(ByVal com As Long, ByVal mm As Long, ByVal St As String) As String

        ' "?" is the result when mm falls in none of the ranges.
        Dim c_c As String = "?"
        If 320050 >= mm And mm >= 320001 Then
            If com = 8 Then
                ' mm Mod 1000 gives the number inside the range (320007 gives 7), and Str puts a
                ' leading space before a positive number.
                c_c = "平成２０年" & Str(mm Mod 1000) & " 問 "
            Else
                c_c = c_m_04_kaigo.c_20_Taku(com, mm, St)
            End If

        ElseIf 321050 >= mm And mm >= 321001 Then
            If com = 8 Then
                c_c = "平成２１年" & Str(mm Mod 1000) & " 問 "
            Else
                c_c = c_m_04_kaigo.c_21_Taku(com, mm, St)
            End If

        ElseIf 322050 >= mm And mm >= 322001 Then
            If com = 8 Then
                c_c = "平成２２年" & Str(mm Mod 1000) & " 問 "
            Else
                c_c = c_m_04_kaigo.c_22_Taku(com, mm, St)
            End If

        ElseIf 323050 >= mm And mm >= 323001 Then
            If com = 8 Then
                c_c = "平成２３年" & Str(mm Mod 1000) & " 問 "
            Else
                c_c = c_m_04_kaigo.c_23_Taku(com, mm, St)
            End If

        ElseIf 324050 >= mm And mm >= 324001 Then
            If com = 8 Then
                c_c = "平成２４年" & Str(mm Mod 1000) & " 問 "
            Else
                c_c = c_m_04_kaigo.c_24_Taku(com, mm, St)
            End If

        End If

        Return c_c
    End Function

End Module
