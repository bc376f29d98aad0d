' Turns a delimited answer string into sixteen factor scores, eight derived scores and a code
' string for each factor. Each answer (option 1 to 3) becomes an item score through one of five
' keying patterns. The item scores are summed into sixteen raw scores, which are mapped to stens 1
' to 10 through a norm table picked by the sex and age in m_ClientInfo. Rows 16 to 23 are then
' derived from those stens, and vDoctorIdeaA codes are chosen from sten thresholds.
' SplitClientInfo must succeed before m_ClientInfo is read, and any exception makes the function
' return False.
Option Strict Off
Option Explicit On

Partial Public Class clsFactorScore

    
    ''' <summary>
    ''' Returns True only when the client info splits and exactly 187 answers arrive. On return
    ''' vFactorA is 24 by 2: column 0 holds raw scores for rows 0-15 and derived scores for rows
    ''' 16-23, and column 1 holds stens for rows 0-15. vDoctorIdeaA has 24 slots, of which only 0-15
    ''' are filled.
    ''' </summary>
    Public Function Get16PfFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactorA(,) As Single, ByRef vDoctorIdeaA() As String) As Boolean
        ' Indexed by item number minus one; the item numbers listed in the keys run from 1 to 186,
        ' so the last slot and the 187th answer are never used.
        Dim arrItemScore(186) As Integer
        Dim blnOK As Boolean = False
        Dim i As Integer, l As Integer, m As Integer
        Dim vAns() As String
        Dim vItemsA() As String, vKeysA() As String
        Dim vFactorArray(,) As Integer
        Dim n As Integer
        Dim tmpA() As String
        Dim z() As Integer
        ' Rows are keying patterns and columns are answer options 1 to 3 (column = answer - 1).
        ' Row 0 scores 0/1/2 and row 1 reverses this to 2/1/0, while rows 2 to 4 give one point
        ' only for option 2, 3 or 1 respectively.
        Dim vSwitchArray(4, 2) As Integer
        vSwitchArray(0, 0) = 0
        vSwitchArray(0, 1) = 1
        vSwitchArray(0, 2) = 2
        vSwitchArray(1, 0) = 2
        vSwitchArray(1, 1) = 1
        vSwitchArray(1, 2) = 0
        vSwitchArray(2, 0) = 0
        vSwitchArray(2, 1) = 1
        vSwitchArray(2, 2) = 0
        vSwitchArray(3, 0) = 0
        vSwitchArray(3, 1) = 0
        vSwitchArray(3, 2) = 1
        vSwitchArray(4, 0) = 1
        vSwitchArray(4, 1) = 0
        vSwitchArray(4, 2) = 0

        ' vFactorArray serves first as the answer-to-score table and is later replaced by a 16 by
        ' 10 norm table once the item scores are done.
        vFactorArray = vSwitchArray
        ReDim tmpA(4)
        ' Each entry lists the 1-based item numbers scored with the matching row of vSwitchArray,
        ' so entries 0 and 1 hold two-way scored items and entries 2 to 4 hold one-point items.
        tmpA(0) = "26,27,51,76,151" & "," & "5,29,79,80,154" & "," & _
                  "6,31,32,57,81,106" & "," & "8,82,83,107,108,157,158" & "," & _
                  "9,34,84,159" & "," & "35,60,61,85,86,135,161" & "," & _
                  "11,12,62,87,137,162" & "," & "63,64,89,139" & "," & _
                  "14,15,90,116,141,165,166" & "," & "16,41,66,67,92" & "," & _
                  "19,44,68,93,94,144" & "," & "45,95,120,170" & "," & _
                  "22,96,97,121,122" & "," & "23,24,123,172" & "," & _
                  "75,100,125,175"
        tmpA(1) = "3,52,101,126,176" & "," & "4,30,55,104,105,129,130,179" & "," & _
                  "7,56,131,155,156,180,181" & "," & "33,58,132,133,182,183" & "," & _
                  "59,109,134,160,184,185" & "," & "10,36,110,111,136,186" & "," & _
                  "37,112,138,163" & "," & "13,38,88,113,114,164" & "," & _
                  "39,40,65,91,115,140" & "," & "17,42,117,142,167" & "," & _
                  "18,43,69,118,119,143,168" & "," & "20,21,46,70,145,169" & "," & _
                  "47,71,72,146,171" & "," & "48,73,98,147,148,173" & "," & _
                  "25,49,50,74,99,124,149,150,174"
        tmpA(2) = "28,53,54,78,103,128,152"
        tmpA(3) = "77,102,127,153"
        tmpA(4) = "177,178"


        vKeysA = tmpA

        ' Entry i lists the items whose scores sum to raw factor i. Entry 1 draws only on 13
        ' one-point items, so its raw maximum is 13, while entry 0 has 10 two-way items and a
        ' maximum of 20.
        ReDim tmpA(15)
        tmpA(0) = "3,52,101,126,176" & _
                  "," & "26,27,51,76,151"
        tmpA(1) = "28,53,54,78,103,128,152" & _
                  "," & "77,102,127,153" & _
                  "," & "177,178"
        tmpA(2) = "4,30,55,104,105,129,130,179" & _
                  "," & "5,29,79,80,154"
        tmpA(3) = "7,56,131,155,156,180,181" & _
                  "," & "6,31,32,57,81,106"
        tmpA(4) = "33,58,132,133,182,183" & _
                  "," & "8,82,83,107,108,157,158"
        tmpA(5) = "59,109,134,160,184,185" & _
                  "," & "9,34,84,159"
        tmpA(6) = "10,36,110,111,136,186" & _
                  "," & "35,60,61,85,86,135,161"
        tmpA(7) = "37,112,138,163" & _
                  "," & "11,12,62,87,137,162"
        tmpA(8) = "13,38,88,113,114,164" & _
                  "," & "63,64,89,139"
        tmpA(9) = "39,40,65,91,115,140" & _
                  "," & "14,15,90,116,141,165,166"
        tmpA(10) = "17,42,117,142,167" & _
                  "," & "16,41,66,67,92"
        tmpA(11) = "18,43,69,118,119,143,168" & _
                  "," & "19,44,68,93,94,144"
        tmpA(12) = "20,21,46,70,145,169" & _
                  "," & "45,95,120,170"
        tmpA(13) = "47,71,72,146,171" & _
                  "," & "22,96,97,121,122"
        tmpA(14) = "48,73,98,147,148,173" & _
                  "," & "23,24,123,172"
        tmpA(15) = "25,49,50,74,99,124,149,150,174" & _
                  "," & "75,100,125,175"
        vItemsA = tmpA
        Try
            ' The outputs are sized and zeroed before any validation, so a failing call still
            ' hands back a 24 by 2 array of zeros and a string array of Nothing.
            ReDim vDoctorIdeaA(23)
            ReDim vFactorA(23, 1)
            For i = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
                For n = vFactorA.GetLowerBound(1) To vFactorA.GetUpperBound(1)
                    vFactorA(i, n) = 0.0#
                Next
            Next
            ' The sex and age read below come from m_ClientInfo, which is consulted only after
            ' this call returns True.
            If SplitClientInfo(vInfo) Then
                vAns = Split(vAnswer, g_AnswerSplitChar)
                ' Any other element count skips scoring and returns False, leaving the outputs
                ' zeroed.
                If vAns.Length = 187 Then
                    For i = vKeysA.GetLowerBound(0) To vKeysA.GetUpperBound(0)
                        tmpA = Split(vKeysA(i), ",")
                        For n = tmpA.GetLowerBound(0) To tmpA.GetUpperBound(0)
                            ' Example: item 26 is in key 0, so an answer of "3" at element 25
                            ' gives vSwitchArray(0, 2) = 2, while the same answer to item 3 (key
                            ' 1) gives 0. A non-numeric answer, or one outside 1 to 3, throws and
                            ' is caught below, so the function returns False.
                            arrItemScore(CInt(tmpA(n).Trim) - 1) = vFactorArray(i, CInt(vAns(CInt(tmpA(n).Trim) - 1)) - 1)
                        Next
                    Next
                    For i = vItemsA.GetLowerBound(0) To vItemsA.GetUpperBound(0)
                        tmpA = Split(vItemsA(i), ",")
                        For n = tmpA.GetLowerBound(0) To tmpA.GetUpperBound(0)
                            ' The raw score for factor i is the plain sum of its item scores.
                            vFactorA(i, 0) = vFactorA(i, 0) + arrItemScore(CInt(tmpA(n)) - 1)
                        Next
                    Next
                    ' Clients whose strSex equals this literal use the first three norm tables,
                    ' and any other value, including an empty one, uses the second set. The age
                    ' bands are up to 18, above 18 up to 23, and above 23.
                    If m_ClientInfo.strSex = "男" Then
                        Select Case m_ClientInfo.sngAge
                            Case Is <= 18
                                ' Each row holds ascending upper raw-score limits for stens 1 to
                                ' 10 of one factor. In rows 0 to 2 the last limit equals the
                                ' largest possible raw sum (20, 13, 26).
                                vFactorArray = {{2, 3, 5, 7, 9, 10, 12, 14, 16, 20}, {4, 5, 6, 7, 8, 9, 10, 11, 12, 13}, {7, 9, 11, 13, 15, 17, 18, 20, 22, 26}, {4, 6, 7, 9, 11, 13, 14, 16, 18, 26}, {4, 6, 8, 10, 12, 14, 16, 18, 20, 26}, {6, 8, 9, 11, 12, 14, 16, 17, 19, 20}, {2, 4, 6, 8, 10, 12, 14, 16, 18, 26}, {3, 5, 7, 8, 10, 12, 13, 15, 16, 20}, {6, 7, 9, 10, 11, 13, 14, 15, 17, 20}, {5, 7, 9, 10, 12, 14, 16, 17, 19, 26}, {3, 4, 5, 7, 8, 9, 10, 12, 13, 20}, {3, 5, 7, 9, 11, 13, 15, 17, 19, 26}, {5, 7, 8, 10, 11, 13, 14, 16, 17, 20}, {5, 7, 8, 10, 12, 13, 15, 17, 18, 20}, {6, 7, 9, 10, 12, 13, 15, 17, 18, 20}, {3, 5, 7, 9, 11, 13, 15, 17, 19, 26}}
                            Case Is <= 23
                                vFactorArray = {{1, 3, 5, 7, 8, 10, 12, 14, 15, 20}, {4, 5, 6, 7, 8, 9, 10, 11, 12, 13}, {7, 9, 11, 12, 14, 16, 17, 19, 21, 26}, {4, 6, 7, 9, 11, 13, 14, 16, 18, 26}, {4, 6, 8, 10, 12, 14, 16, 18, 20, 26}, {6, 7, 9, 11, 12, 14, 15, 17, 18, 20}, {2, 4, 6, 8, 10, 12, 14, 16, 18, 26}, {4, 6, 7, 9, 10, 11, 13, 14, 16, 20}, {6, 7, 9, 10, 11, 13, 14, 15, 17, 20}, {5, 7, 9, 10, 12, 14, 15, 17, 19, 26}, {3, 4, 6, 7, 8, 10, 11, 12, 14, 20}, {3, 5, 7, 8, 10, 12, 14, 16, 17, 26}, {6, 7, 9, 10, 11, 13, 14, 16, 17, 20}, {6, 8, 9, 11, 12, 14, 16, 17, 19, 20}, {6, 7, 9, 10, 12, 13, 15, 16, 18, 20}, {3, 5, 7, 9, 11, 13, 15, 16, 18, 26}}
                            Case Else
                                vFactorArray = {{3, 4, 6, 8, 9, 11, 12, 14, 15, 20}, {3, 4, 5, 6, 7, 9, 10, 11, 12, 13}, {8, 10, 11, 13, 15, 16, 18, 20, 21, 26}, {4, 5, 7, 9, 11, 12, 14, 16, 18, 26}, {3, 5, 6, 8, 10, 12, 14, 16, 18, 26}, {6, 8, 10, 11, 13, 14, 16, 18, 19, 20}, {2, 4, 6, 8, 10, 11, 13, 15, 17, 26}, {5, 6, 8, 9, 11, 12, 13, 15, 16, 20}, {6, 7, 8, 9, 11, 12, 13, 14, 15, 20}, {6, 7, 9, 10, 12, 14, 15, 17, 19, 26}, {3, 4, 6, 7, 8, 9, 11, 12, 13, 20}, {3, 5, 7, 9, 11, 12, 14, 16, 18, 26}, {5, 7, 8, 10, 11, 13, 14, 16, 17, 20}, {6, 7, 9, 11, 12, 14, 16, 17, 19, 20}, {6, 8, 9, 11, 12, 14, 15, 17, 18, 20}, {3, 5, 7, 8, 10, 12, 14, 16, 18, 26}}
                        End Select
                    Else
                        Select Case m_ClientInfo.sngAge
                            Case Is <= 18
                                vFactorArray = {{2, 4, 6, 7, 9, 11, 13, 15, 16, 20}, {4, 5, 6, 7, 8, 9, 10, 11, 12, 13}, {7, 9, 11, 12, 14, 16, 18, 19, 21, 26}, {3, 5, 7, 8, 10, 12, 14, 15, 17, 26}, _
                                {5, 7, 9, 10, 12, 14, 16, 18, 20, 26}, {6, 8, 9, 11, 13, 14, 16, 17, 19, 20}, {2, 4, 6, 8, 10, 12, 14, 15, 17, 26}, {5, 6, 8, 9, 11, 12, 13, 15, 16, 20}, _
                                {6, 7, 8, 10, 11, 12, 14, 15, 17, 20}, {7, 9, 10, 12, 13, 15, 16, 18, 20, 26}, {3, 4, 6, 7, 8, 9, 11, 12, 13, 20}, {3, 5, 7, 9, 11, 13, 15, 16, 18, 26}, _
                                {6, 8, 9, 10, 12, 13, 14, 16, 17, 20}, {5, 6, 8, 10, 12, 13, 15, 17, 18, 20}, {6, 8, 9, 11, 12, 14, 15, 17, 18, 20}, {3, 5, 6, 8, 10, 12, 14, 16, 18, 26}}
                            Case Is <= 23
                                vFactorArray = {{2, 4, 5, 7, 9, 11, 13, 14, 16, 20}, {4, 5, 6, 7, 8, 9, 10, 11, 12, 13}, {7, 9, 11, 12, 14, 16, 17, 19, 21, 26}, {3, 5, 6, 8, 10, 12, 13, 15, 17, 26}, _
                                {5, 7, 8, 10, 12, 14, 16, 18, 19, 26}, {6, 7, 9, 10, 12, 13, 15, 16, 18, 20}, {2, 4, 6, 8, 10, 12, 13, 15, 17, 26}, {6, 7, 9, 10, 11, 13, 14, 16, 17, 20}, _
                                {6, 8, 9, 10, 11, 13, 14, 15, 16, 20}, {6, 8, 10, 12, 14, 15, 17, 19, 21, 26}, {4, 5, 6, 7, 9, 10, 11, 12, 13, 20}, {4, 6, 8, 9, 11, 13, 15, 17, 18, 26}, _
                                {5, 7, 8, 10, 11, 13, 14, 15, 17, 20}, {6, 7, 9, 11, 12, 14, 16, 17, 19, 20}, {6, 8, 9, 11, 13, 14, 16, 18, 19, 20}, {3, 5, 7, 9, 11, 13, 15, 17, 19, 26}}
                            Case Else
                                vFactorArray = {{3, 5, 6, 8, 10, 11, 13, 15, 16, 20}, {4, 5, 6, 7, 8, 9, 10, 11, 12, 13}, {7, 9, 11, 13, 14, 16, 18, 19, 21, 26}, {3, 5, 6, 8, 9, 11, 13, 14, 16, 26}, _
                                {2, 4, 6, 8, 10, 12, 14, 16, 18, 26}, {7, 9, 10, 12, 13, 15, 17, 18, 19, 20}, {1, 3, 5, 7, 8, 10, 12, 14, 16, 26}, {6, 7, 9, 10, 11, 13, 14, 15, 17, 20}, _
                                {5, 6, 8, 9, 10, 12, 13, 14, 16, 20}, {6, 7, 9, 11, 12, 14, 16, 18, 19, 26}, {4, 5, 6, 8, 9, 10, 11, 12, 14, 20}, {5, 7, 8, 10, 12, 14, 15, 17, 19, 26}, _
                                {5, 6, 8, 9, 11, 12, 14, 15, 17, 20}, {5, 7, 8, 10, 11, 13, 15, 16, 18, 20}, {7, 8, 10, 11, 13, 14, 15, 17, 18, 20}, {3, 5, 7, 9, 11, 13, 15, 17, 19, 26}}
                        End Select
                    End If
                    ' The sten is one plus the index of the first limit the raw score does not
                    ' exceed. Example with the first table, row 0 {2,3,5,7,9,...}: raw 8 passes 2,
                    ' 3, 5 and 7 and stops at 9 (m = 4), giving sten 5. A raw score above every
                    ' limit leaves the sten at 0.
                    For i = vFactorArray.GetLowerBound(0) To vFactorArray.GetUpperBound(0)
                        For m = vFactorArray.GetLowerBound(1) To vFactorArray.GetUpperBound(1)
                            If vFactorA(i, 0) <= vFactorArray(i, m) Then
                                vFactorA(i, 1) = m + 1
                                Exit For
                            End If
                        Next
                    Next

                    ' Derived scores read only the stens in column 1 and go into column 0 of rows
                    ' 16 to 23. With every sten at 5 this one is (38 + 2*(5-5-5-5) + 15 + 20) / 10
                    ' = 5.3.
                    vFactorA(16, 0) = Math.Round((38 + 2 * (vFactorA(8, 1) - vFactorA(2, 1) - vFactorA(6, 1) - vFactorA(14, 1)) + 3 * vFactorA(11, 1) + 4 * vFactorA(15, 1)) / 10, 2)
                    vFactorA(17, 0) = Math.Round((2 * (vFactorA(0, 1) - vFactorA(13, 1)) + 3 * vFactorA(3, 1) + 4 * vFactorA(4, 1) + 5 * vFactorA(6, 1) - 11) / 10, 2)
                    vFactorA(18, 0) = Math.Round((77 + 2 * (vFactorA(2, 1) + vFactorA(3, 1) + vFactorA(4, 1) + vFactorA(10, 1) - vFactorA(9, 1)) - 4 * vFactorA(0, 1) - 6 * vFactorA(7, 1)) / 10, 2)
                    vFactorA(19, 0) = Math.Round((4 * (vFactorA(3, 1) + vFactorA(12, 1) + vFactorA(13, 1)) + 3 * (vFactorA(9, 1) - vFactorA(0, 1)) - 2 * vFactorA(5, 1)) / 10, 2)
                    ' Here 11 minus a sten mirrors it on the 1 to 10 scale, so sten 3 counts as 8.
                    ' With all stens at 5 the result is 5 + 5 + 6 + 6 = 22.
                    vFactorA(20, 0) = Math.Round(vFactorA(2, 1) + vFactorA(4, 1) + 11 - vFactorA(11, 1) + 11 - vFactorA(15, 1), 2)

                    vFactorA(21, 0) = Math.Round((vFactorA(14, 1) + vFactorA(5, 1) + vFactorA(2, 1)) * 2 + vFactorA(3, 1) + vFactorA(10, 1) + vFactorA(12, 1) + vFactorA(13, 1), 2)
                    ' This is unscaled like rows 20, 21 and 23, so it can run well past 10. With
                    ' all stens at 5 it is 24*2 + 5+5+5+6+5+10 = 84.
                    vFactorA(22, 0) = Math.Round((11 - vFactorA(0, 1) + vFactorA(1, 1) + 11 - vFactorA(4, 1) + vFactorA(7, 1)) * 2 + vFactorA(3, 1) + vFactorA(6, 1) + vFactorA(9, 1) + 11 - vFactorA(10, 1) + vFactorA(12, 1) + 2 * vFactorA(13, 1), 2)
                    vFactorA(23, 0) = Math.Round(vFactorA(1, 1) + vFactorA(5, 1) + vFactorA(14, 1) + 11 - vFactorA(4, 1), 2)

                    'add 4.1.n Doctor idea


                    ReDim z(3)
                    'set z() = {8,7,5,4}
                    z(0) = 8
                    z(1) = 7
                    z(2) = 5
                    z(3) = 4
                    ' Indexes 1 and 12 are skipped by bumping i, which codes the next factor in
                    ' the same pass. Those two get the three-band rule below.
                    For i = 0 To 15
                        If i = 1 Or i = 12 Then i = i + 1
                        ' The default suffix 5 covers stens below 4, including 0. The loop then
                        ' takes the first threshold in z the sten reaches, so sten 9 gives suffix
                        ' 1, 7 gives 2, 6 gives 3 and 4 gives 4. The middle number is the 1-based
                        ' factor, so index 3 yields "4.4.x".
                        vDoctorIdeaA(i) = "4." & CStr(i + 1) & ".5"
                        For l = z.GetLowerBound(0) To z.GetUpperBound(0)
                            If vFactorA(i, 1) >= z(l) Then
                                vDoctorIdeaA(i) = "4." & CStr(i + 1) & "." & CStr(l + 1)
                                Exit For
                            End If
                        Next
                    Next
                    'set z() = {2,13}
                    ReDim z(1)
                    ' Here z holds 1-based factor numbers, not thresholds. Indexes 1 and 12 get
                    ' suffix 1 for stens of 8 or more, 2 for 4 to 7, and 3 below 4, so sten 6 at
                    ' index 1 gives "4.2.2".
                    z(0) = 2
                    z(1) = 13
                    Dim sngVal As Single
                    For i = z.GetLowerBound(0) To z.GetUpperBound(0)
                        sngVal = vFactorA(z(i) - 1, 1)
                        If sngVal >= 8 Then
                            vDoctorIdeaA(z(i) - 1) = "4." & z(i).ToString & ".1"
                        ElseIf sngVal >= 4 Then
                            vDoctorIdeaA(z(i) - 1) = "4." & z(i).ToString & ".2"
                        Else
                            vDoctorIdeaA(z(i) - 1) = "4." & z(i).ToString & ".3"
                        End If
                    Next

                    blnOK = True
                End If
            End If
            If blnOK = False Then
            End If
            Return blnOK
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
