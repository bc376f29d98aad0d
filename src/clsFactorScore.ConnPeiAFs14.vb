' Scores four questionnaires from a delimited answer string and hands the results back through
' ByRef parameters. Each method first calls SplitClientInfo on the client string and then splits
' the answers on g_AnswerSplitChar. It insists on an exact answer count (48, 54, 60 or 14) and
' looks answers up by 1-based item numbers. Each method returns True only when both checks pass
' and no exception occurs. Only GetConnFactorScore reads m_ClientInfo, so it depends on
' SplitClientInfo having filled it for the current client. Result codes follow the patterns
' "56.x.y", "57.1.y" and "58.x.y".
Partial Public Class clsFactorScore
#Region "定义类级变量"
#End Region

#Region "子函数"
    ''' <summary>
    ''' Returns six factor values, each the mean item answer minus one, rounded to two places. A
    ''' factor gets doctor-idea code ".1" when its value is above the sex- and age-specific norm
    ''' mean plus one SD, and ".2" when it is below the mean minus one SD. Within one SD the entry
    ''' stays Nothing. vFactorA is zeroed before validation, so a False return may still leave zeros
    ''' in it.
    ''' </summary>
    Public Function GetConnFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactorA() As Single, ByRef vDoctorIdeaA() As String) As Boolean
        Dim aryAnswer() As String
        ' Each string lists the 1-based answer numbers for one factor, and the order matches iBase
        ' and the norm columns. Some items, such as 4, 11 and 13, count toward more than one
        ' factor.
        Dim aryFactor() As String = {"2,8,14,19,20,21,22,23,27,33,34,39", "10,25,31,37", "32,41,43,44,48", "4,5,11,13", "12,16,24,47", "4,7,11,13,14,25,31,33,37,38"}
        Dim i As Integer, j As Integer
        Dim aryItem() As String
        Dim aryScoreA(,) As Single
        Dim iBase() As Integer
        Dim aryStatD(,) As Single
        Dim aryStatDM(,) As Single
        Dim aryStatDF(,) As Single
        Dim aryStat10(,) As Single
        Dim aryStat13(,) As Single
        Dim aryStat16(,) As Single
        Dim aryStat19(,) As Single
        Dim result As Boolean

        Try
            ' Both output arrays are rebuilt here on every call, so the caller's earlier arrays
            ' and their contents are replaced.
            ReDim vDoctorIdeaA(5) '给医生意见数组分配空间
            ReDim vFactorA(5)
            For i = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
                vFactorA(i) = 0
            Next
            ' Column 0 holds the raw item sum for each factor and column 1 the standardised score
            ' computed from it.
            ReDim aryScoreA(5, 1)
            For i = aryScoreA.GetLowerBound(0) To aryScoreA.GetUpperBound(0)
                For j = aryScoreA.GetLowerBound(1) To aryScoreA.GetUpperBound(1)
                    aryScoreA(i, j) = 0
                Next
            Next

            ' SplitClientInfo must succeed first, because the sex and age branches below read
            ' m_ClientInfo.
            If SplitClientInfo(vInfo) Then   '答案项分解是否成功
                aryAnswer = Split(vAnswer, g_AnswerSplitChar)
                If aryAnswer.Length = 48 Then  '答案长度是否等于48
                    For i = aryFactor.GetLowerBound(0) To aryFactor.GetUpperBound(0)
                        aryItem = Split(aryFactor(i), ",")
                        For j = aryItem.GetLowerBound(0) To aryItem.GetUpperBound(0)
                            ' The item number is turned into a zero-based index into the answers.
                            ' A non-numeric answer or item makes CInt throw, which ends in the
                            ' Catch and a False return.
                            aryScoreA(i, 0) = aryScoreA(i, 0) + CInt(aryAnswer(CInt(aryItem(j)) - 1))
                        Next
                    Next
                    ' Each base equals the number of items in the matching aryFactor string. (sum
                    ' - base) / base is therefore the mean answer minus one.
                    ReDim iBase(5)   '设置各分量表项目数基数
                    iBase(0) = 12 : iBase(1) = 4 : iBase(2) = 5
                    iBase(3) = 4 : iBase(4) = 4 : iBase(5) = 10
                    ' Any value other than "男" falls through to the second table set, including an
                    ' empty or unexpected sex field.
                    If m_ClientInfo.strSex = "男" Then '计算男性团体T分
                        ' Case Is < n picks the first band the age falls under, giving the bands
                        ' below 6, 6–9, 9–12, 12–15 and 15 or over. In every table, row 0 is the
                        ' norm mean and row 1 the norm SD for each of the six factors.
                        Select Case m_ClientInfo.sngAge
                            Case Is < 6
                                ReDim aryStat10(1, 5)
                                aryStat10(0, 0) = 0.53
                                aryStat10(0, 1) = 0.5
                                aryStat10(0, 2) = 0.07
                                aryStat10(0, 3) = 1.01
                                aryStat10(0, 4) = 0.61
                                aryStat10(0, 5) = 0.72
                                aryStat10(1, 0) = 0.39
                                aryStat10(1, 1) = 0.33
                                aryStat10(1, 2) = 0.15
                                aryStat10(1, 3) = 0.65
                                aryStat10(1, 4) = 0.61
                                aryStat10(1, 5) = 0.4
                                ' aryStatD only refers to the chosen table, so it is read through
                                ' the same array afterwards.
                                aryStatD = aryStat10
                            Case Is < 9
                                ReDim aryStat13(1, 5)
                                aryStat13(0, 0) = 0.5
                                aryStat13(0, 1) = 0.64
                                aryStat13(0, 2) = 0.13
                                aryStat13(0, 3) = 0.93
                                aryStat13(0, 4) = 0.51
                                aryStat13(0, 5) = 0.69
                                aryStat13(1, 0) = 0.4
                                aryStat13(1, 1) = 0.45
                                aryStat13(1, 2) = 0.23
                                aryStat13(1, 3) = 0.6
                                aryStat13(1, 4) = 0.51
                                aryStat13(1, 5) = 0.46
                                aryStatD = aryStat13
                            Case Is < 12
                                ReDim aryStat16(1, 5)
                                aryStat16(0, 0) = 0.53
                                aryStat16(0, 1) = 0.54
                                aryStat16(0, 2) = 0.18
                                aryStat16(0, 3) = 0.92
                                aryStat16(0, 4) = 0.42
                                aryStat16(0, 5) = 0.66
                                aryStat16(1, 0) = 0.38
                                aryStat16(1, 1) = 0.52
                                aryStat16(1, 2) = 0.26
                                aryStat16(1, 3) = 0.6
                                aryStat16(1, 4) = 0.47
                                aryStat16(1, 5) = 0.44
                                aryStatD = aryStat16
                            Case Is < 15
                                ReDim aryStat19(1, 5)
                                aryStat19(0, 0) = 0.49
                                aryStat19(0, 1) = 0.66
                                aryStat19(0, 2) = 0.22
                                aryStat19(0, 3) = 0.82
                                aryStat19(0, 4) = 0.58
                                aryStat19(0, 5) = 0.62
                                aryStat19(1, 0) = 0.41
                                aryStat19(1, 1) = 0.57
                                aryStat19(1, 2) = 0.44
                                aryStat19(1, 3) = 0.54
                                aryStat19(1, 4) = 0.59
                                aryStat19(1, 5) = 0.45
                                aryStatD = aryStat19
                            Case Else
                                ReDim aryStatDM(1, 5)
                                aryStatDM(0, 0) = 0.47
                                aryStatDM(0, 1) = 0.62
                                aryStatDM(0, 2) = 0.13
                                aryStatDM(0, 3) = 0.7
                                aryStatDM(0, 4) = 0.59
                                aryStatDM(0, 5) = 0.51
                                aryStatDM(1, 0) = 0.44
                                aryStatDM(1, 1) = 0.55
                                aryStatDM(1, 2) = 0.26
                                aryStatDM(1, 3) = 0.51
                                aryStatDM(1, 4) = 0.58
                                aryStatDM(1, 5) = 0.41
                                aryStatD = aryStatDM
                        End Select
                    Else
                        '计算女性团体T分
                        Select Case m_ClientInfo.sngAge
                            ' The female tables use the same age bands and the same row layout
                            ' (mean, then SD) as the male ones.
                            Case Is < 6
                                ReDim aryStatDF(1, 5)
                                aryStatDF(0, 0) = 0.49
                                aryStatDF(0, 1) = 0.62
                                aryStatDF(0, 2) = 0.1
                                aryStatDF(0, 3) = 1.15
                                aryStatDF(0, 4) = 0.51
                                aryStatDF(0, 5) = 0.78
                                aryStatDF(1, 0) = 0.35
                                aryStatDF(1, 1) = 0.57
                                aryStatDF(1, 2) = 0.17
                                aryStatDF(1, 3) = 0.77
                                aryStatDF(1, 4) = 0.59
                                aryStatDF(1, 5) = 0.56
                                aryStatD = aryStatDF
                            Case Is < 9
                                ReDim aryStatDF(1, 5)
                                aryStatDF(0, 0) = 0.41
                                aryStatDF(0, 1) = 0.45
                                aryStatDF(0, 2) = 0.19
                                aryStatDF(0, 3) = 0.95
                                aryStatDF(0, 4) = 0.57
                                aryStatDF(0, 5) = 0.59
                                aryStatDF(1, 0) = 0.28
                                aryStatDF(1, 1) = 0.38
                                aryStatDF(1, 2) = 0.27
                                aryStatDF(1, 3) = 0.59
                                aryStatDF(1, 4) = 0.66
                                aryStatDF(1, 5) = 0.35
                                aryStatD = aryStatDF
                            Case Is < 12
                                ReDim aryStatDF(1, 5)
                                aryStatDF(0, 0) = 0.4
                                aryStatDF(0, 1) = 0.43
                                aryStatDF(0, 2) = 0.17
                                aryStatDF(0, 3) = 0.8
                                aryStatDF(0, 4) = 0.49
                                aryStatDF(0, 5) = 0.52
                                aryStatDF(1, 0) = 0.36
                                aryStatDF(1, 1) = 0.38
                                aryStatDF(1, 2) = 0.28
                                aryStatDF(1, 3) = 0.59
                                aryStatDF(1, 4) = 0.57
                                aryStatDF(1, 5) = 0.34
                                aryStatD = aryStatDF
                            Case Is < 15
                                ReDim aryStatDF(1, 5)
                                aryStatDF(0, 0) = 0.39
                                aryStatDF(0, 1) = 0.44
                                aryStatDF(0, 2) = 0.23
                                aryStatDF(0, 3) = 0.72
                                aryStatDF(0, 4) = 0.54
                                aryStatDF(0, 5) = 0.49
                                aryStatDF(1, 0) = 0.4
                                aryStatDF(1, 1) = 0.45
                                aryStatDF(1, 2) = 0.28
                                aryStatDF(1, 3) = 0.55
                                aryStatDF(1, 4) = 0.53
                                aryStatDF(1, 5) = 0.34
                                aryStatD = aryStatDF
                            Case Else
                                ReDim aryStatDF(1, 5)
                                aryStatDF(0, 0) = 0.37
                                aryStatDF(0, 1) = 0.35
                                aryStatDF(0, 2) = 0.19
                                aryStatDF(0, 3) = 0.6
                                aryStatDF(0, 4) = 0.51
                                aryStatDF(0, 5) = 0.42
                                aryStatDF(1, 0) = 0.33
                                aryStatDF(1, 1) = 0.38
                                aryStatDF(1, 2) = 0.25
                                aryStatDF(1, 3) = 0.55
                                aryStatDF(1, 4) = 0.53
                                aryStatDF(1, 5) = 0.34
                                aryStatD = aryStatDF
                        End Select
                    End If

                    ' Standard-score form 50 + 10·(x − mean)/SD. For example, a factor-1 sum of 8
                    ' over 4 items gives x = 1.0. With a male age-7 norm (0.64, 0.45) that is 50 +
                    ' 10·0.36/0.45 = 58.
                    For i = aryScoreA.GetLowerBound(0) To aryScoreA.GetUpperBound(0)
                        aryScoreA(i, 1) = 50 + (10 * ((aryScoreA(i, 0) - iBase(i)) / iBase(i) - aryStatD(0, i)) / aryStatD(1, i))
                    Next
                    For i = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
                        ' The returned value is the unstandardised mean-minus-one, rounded to two
                        ' decimals. The classification below compares this rounded value, not the
                        ' score held in aryScoreA.
                        vFactorA(i) = CSng(Math.Round((aryScoreA(i, 0) - iBase(i)) / iBase(i), 2))

                        ' Continuing the example, 1.0 against 0.64 ± 0.45 is neither above 1.09
                        ' nor below 0.19, so no code is set for that factor.
                        If vFactorA(i) > aryStatD(0, i) + aryStatD(1, i) Then
                            vDoctorIdeaA(i) = "56." & (i + 1).ToString & ".1"
                        ElseIf vFactorA(i) < aryStatD(0, i) - aryStatD(1, i) Then
                            vDoctorIdeaA(i) = "56." & (i + 1).ToString & ".2"
                        End If
                    Next
                    result = True
                End If
            End If
            GetConnFactorScore = result
        Catch eX As System.Exception
            ' Any exception, including CInt failing on a bad answer, turns into False. The outputs
            ' may then be partly filled.
            GetConnFactorScore = False
        End Try
    End Function

    ''' <summary>
    ''' Sums one total over all 54 answers, with some items scored forward and others reversed. The
    ''' total is then mapped to one of five appraisal strings and a matching "57.1.n" code.
    ''' </summary>
    Function GetPeiFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactor As Integer, ByRef vAppraise As String, ByRef vDoctorIdea As String) As Boolean
        Dim aryAnswer() As String
        Dim aryItem(1, 26) As Integer
        Dim i As Integer, j As Integer
        Dim aryScore(1, 3) As Integer
        Dim baseArray() As Integer
        Dim AppraiseArray() As String
        Dim result As Boolean

        ' Row 0 holds the forward-scored items and row 1 the reverse-scored ones, 27 items each.
        ' Together they cover every item from 1 to 54 exactly once.
        aryItem(0, 0) = 2 : aryItem(0, 1) = 3 : aryItem(0, 2) = 7 : aryItem(0, 3) = 8 : aryItem(0, 4) = 9 : aryItem(0, 5) = 13 : aryItem(0, 6) = 15
        aryItem(0, 7) = 16 : aryItem(0, 8) = 18 : aryItem(0, 9) = 21 : aryItem(0, 10) = 22 : aryItem(0, 11) = 23 : aryItem(0, 12) = 25
        aryItem(0, 13) = 28 : aryItem(0, 14) = 29 : aryItem(0, 15) = 30 : aryItem(0, 16) = 32 : aryItem(0, 17) = 34 : aryItem(0, 18) = 35
        aryItem(0, 19) = 38 : aryItem(0, 20) = 40 : aryItem(0, 21) = 44 : aryItem(0, 22) = 45 : aryItem(0, 23) = 49 : aryItem(0, 24) = 52
        aryItem(0, 25) = 53 : aryItem(0, 26) = 54
        aryItem(1, 0) = 1 : aryItem(1, 1) = 4 : aryItem(1, 2) = 5 : aryItem(1, 3) = 6 : aryItem(1, 4) = 10 : aryItem(1, 5) = 11 : aryItem(1, 6) = 12
        aryItem(1, 7) = 14 : aryItem(1, 8) = 17 : aryItem(1, 9) = 19 : aryItem(1, 10) = 20 : aryItem(1, 11) = 24 : aryItem(1, 12) = 26
        aryItem(1, 13) = 27 : aryItem(1, 14) = 31 : aryItem(1, 15) = 33 : aryItem(1, 16) = 36 : aryItem(1, 17) = 37 : aryItem(1, 18) = 39
        aryItem(1, 19) = 41 : aryItem(1, 20) = 42 : aryItem(1, 21) = 43 : aryItem(1, 22) = 46 : aryItem(1, 23) = 47 : aryItem(1, 24) = 48
        aryItem(1, 25) = 50 : aryItem(1, 26) = 51


        ' Indexed by row and answer − 1. Answers 1–4 score 1–4 on row 0 and 4–1 on row 1, so the
        ' total lies between 54 and 216. An answer outside 1–4 indexes out of range and the method
        ' returns False.
        aryScore(0, 0) = 1 : aryScore(0, 1) = 2 : aryScore(0, 2) = 3 : aryScore(0, 3) = 4
        aryScore(1, 0) = 4 : aryScore(1, 1) = 3 : aryScore(1, 2) = 2 : aryScore(1, 3) = 1

        Try
            ' Only vFactor is reset. vAppraise and vDoctorIdea keep their incoming values when the
            ' count check fails.
            vFactor = 0

            If SplitClientInfo(vInfo) Then   '答案项分解是否成功
                aryAnswer = Split(vAnswer, g_AnswerSplitChar)
                ' Any count other than 54 leaves result False and the outputs untouched, apart
                ' from vFactor being 0.
                If aryAnswer.Length = 54 Then   '答案长度是否等于54
                    For i = aryItem.GetLowerBound(0) To aryItem.GetUpperBound(0)
                        For j = aryItem.GetLowerBound(1) To aryItem.GetUpperBound(1)
                            vFactor = vFactor + aryScore(i, CInt(aryAnswer(aryItem(i, j) - 1)) - 1)
                        Next
                    Next
                    ReDim baseArray(3)
                    ' Upper bounds, inclusive, for the first four appraisal levels, checked in
                    ' ascending order.
                    baseArray(0) = 108 : baseArray(1) = 136 : baseArray(2) = 161 : baseArray(3) = 190
                    ReDim AppraiseArray(4)
                    AppraiseArray(0) = "无自信" : AppraiseArray(1) = "有些自信" : AppraiseArray(2) = "比较自信"
                    AppraiseArray(3) = "自信" : AppraiseArray(4) = "非常自信"

                    ' The top level is the default and is kept only when the total exceeds every
                    ' bound, here above 190.
                    vAppraise = AppraiseArray(AppraiseArray.GetUpperBound(0))
                    vDoctorIdea = "57.1.5"
                    ' The first bound at or above the total wins. For example, a total of 150
                    ' passes 108 and 136 and stops at 161, giving level index 2 and code "57.1.3".
                    For i = baseArray.GetLowerBound(0) To baseArray.GetUpperBound(0)
                        If vFactor <= baseArray(i) Then
                            vAppraise = AppraiseArray(i)
                            vDoctorIdea = "57.1." & (i + 1).ToString
                            Exit For
                        End If
                    Next
                    result = True
                End If
            End If
            GetPeiFactorScore = result
        Catch eX As System.Exception
            GetPeiFactorScore = False
        End Try
    End Function

    ''' <summary>
    ''' Scores 60 yes/no answers into three scales plus a total of the first two. Scales 0 and 1 and
    ''' the total each get a level label and a "58.n.m" code. Scale 2 only decides whether the test
    ''' was taken cooperatively. All three output arrays have four entries.
    ''' </summary>
    Function GetAFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactorA() As Integer, ByRef vAppraiseA() As String, ByRef vDoctorIdeaA() As String) As Boolean
        Dim aryAnswer() As String
        Dim aryFactor(1, 2) As String
        Dim aryScore(1, 1) As Integer
        Dim i As Integer, j As Integer
        Dim aryItem() As String
        Dim iK As Integer
        Dim arrayBase(,) As Integer
        Dim factorStr(,) As String
        Dim index As Integer
        Dim result As Boolean

        ' The first index picks the scoring direction and the second the scale. Row 0 items score
        ' on answer 2, row 1 items score on answer 1. Scales 0 and 1 have 25 items each and scale
        ' 2 has 10.
        aryFactor(0, 0) = "1,14,19,30,54"
        aryFactor(0, 1) = "18,36,45,49,51"
        aryFactor(0, 2) = "13,33,37,48,56"
        aryFactor(1, 0) = "2,3,6,7,10,11,21,22,26,27,32,34,40,42,44,46,50,53,55,58"
        aryFactor(1, 1) = "4,5,9,12,15,16,17,23,25,28,29,31,35,38,39,41,47,57,59,60"
        aryFactor(1, 2) = "8,20,24,43,52"

        ' Maps answer 1 or 2 to 0 or 1 for row 0 and the reverse for row 1. Any other answer
        ' indexes out of range and the method returns False.
        aryScore(0, 0) = 0 : aryScore(0, 1) = 1
        aryScore(1, 0) = 1 : aryScore(1, 1) = 0

        Try

            ' The outputs are recreated before validation, so a False return from a bad count
            ' still leaves a zeroed vFactorA and empty strings.
            ReDim vAppraiseA(3)
            ReDim vDoctorIdeaA(3)
            ReDim vFactorA(3)
            For i = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
                vFactorA(i) = 0
            Next


            If SplitClientInfo(vInfo) Then   '答案项分解是否成功
                aryAnswer = Split(vAnswer, g_AnswerSplitChar)
                If aryAnswer.Length = 60 Then   '答案长度是否等于60
                    For i = aryFactor.GetLowerBound(0) To aryFactor.GetUpperBound(0)
                        For j = aryFactor.GetLowerBound(1) To aryFactor.GetUpperBound(1)
                            aryItem = Split(aryFactor(i, j), ",")
                            For iK = aryItem.GetLowerBound(0) To aryItem.GetUpperBound(0)
                                ' The sum goes into vFactorA(j), so the two scoring directions of
                                ' the same scale add into one total.
                                vFactorA(j) = vFactorA(j) + aryScore(i, CInt(aryAnswer((CInt(aryItem(iK)) - 1))) - 1)
                            Next
                        Next
                    Next
                    ' Index 3 stores the combined total of scales 0 and 1, which ranges from 0 to
                    ' 50.
                    vFactorA(3) = vFactorA(0) + vFactorA(1)

                    ' Rows 0 and 1 hold descending thresholds for scales 0 and 1, and row 2 holds
                    ' them for the total at index 3. Scale 2 has no threshold row.
                    ReDim arrayBase(2, 3)
                    arrayBase(0, 0) = 20
                    arrayBase(0, 1) = 15
                    arrayBase(0, 2) = 10
                    arrayBase(0, 3) = 5
                    arrayBase(1, 0) = 20
                    arrayBase(1, 1) = 15
                    arrayBase(1, 2) = 10
                    arrayBase(1, 3) = 5
                    arrayBase(2, 0) = 37
                    arrayBase(2, 1) = 29
                    arrayBase(2, 2) = 27
                    arrayBase(2, 3) = 19

                    ReDim factorStr(2, 4)
                    factorStr(0, 0) = "强"
                    factorStr(0, 1) = "较强"
                    factorStr(0, 2) = "中等"
                    factorStr(0, 3) = "较弱"
                    factorStr(0, 4) = "弱"

                    factorStr(1, 0) = "强"
                    factorStr(1, 1) = "较强"
                    factorStr(1, 2) = "中等"
                    factorStr(1, 3) = "较弱"
                    factorStr(1, 4) = "弱"

                    ' The total's labels run from the highest band at position 0 to the lowest at
                    ' position 4, matching the threshold order of row 2.
                    factorStr(2, 0) = "A 型行为"
                    factorStr(2, 1) = "A-型行为"
                    factorStr(2, 2) = "M 型行为"
                    factorStr(2, 3) = "B-型行为"
                    factorStr(2, 4) = "B 型行为"


                    index = 0
                    For i = arrayBase.GetLowerBound(0) To arrayBase.GetUpperBound(0)
                        ' Maps threshold rows 0, 1 and 2 to output slots 0, 1 and 3, skipping slot
                        ' 2, which is handled separately below.
                        index = IIf(i <= 1, i, i + 1)
                        ' Each slot defaults to the lowest label and the ".5" code, used when the
                        ' score is below every threshold.
                        vAppraiseA(index) = factorStr(i, factorStr.GetUpperBound(1))
                        vDoctorIdeaA(index) = "58." & (index + 1).ToString & ".5"
                        For j = arrayBase.GetLowerBound(1) To arrayBase.GetUpperBound(1)
                            ' The first threshold the score reaches sets level j. For example, a
                            ' total of 30 fails 37 and meets 29, giving the second label and code
                            ' "58.4.2".
                            If vFactorA(index) >= arrayBase(i, j) Then
                                vAppraiseA(index) = factorStr(i, j)
                                vDoctorIdeaA(index) = "58." & (index + 1).ToString & "." & (j + 1).ToString
                                Exit For
                            End If
                        Next
                    Next
                    ' Above 6 points on scale 2 the slot gets the masking message and code
                    ' "58.3.1". Otherwise it gets the cooperative message and an empty code.
                    vAppraiseA(2) = IIf(vFactorA(2) > 6, "测验时有掩饰或不认真的现象", "测验合作")
                    vDoctorIdeaA(2) = IIf(vFactorA(2) > 6, "58.3.1", "")
                    result = True
                End If
            End If
            GetAFactorScore = result
        Catch eX As System.Exception
            GetAFactorScore = False
        End Try
    End Function

    ''' <summary>
    ''' Returns three integer scores from a 14-answer form: one from items 1–8, one from items 9–14
    ''' and their sum. No appraisal is produced.
    ''' </summary>
    Function GetFs14FactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactorA() As Integer) As Boolean
        Dim aryAnswer() As String
        Dim aryFactor(1, 2) As Integer
        Dim aryScore(1, 1) As Integer
        Dim i As Integer, j As Integer
        Dim result As Boolean

        ' Row 0 items (10, 13, 14) score 1 on answer 2 and row 1 items (9, 11, 12) score 1 on
        ' answer 1. The same aryScore lookup as the 60-item method is used.
        aryFactor(0, 0) = 10 : aryFactor(0, 1) = 13 : aryFactor(0, 2) = 14
        aryFactor(1, 0) = 9 : aryFactor(1, 1) = 11 : aryFactor(1, 2) = 12

        aryScore(0, 0) = 0 : aryScore(0, 1) = 1
        aryScore(1, 0) = 1 : aryScore(1, 1) = 0

        Try

            ' Recreated and zeroed before any validation, so the caller always receives a
            ' three-element array.
            ReDim vFactorA(2)
            For i = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
                vFactorA(i) = 0
            Next


            If SplitClientInfo(vInfo) Then   '答案项分解是否成功
                aryAnswer = Split(vAnswer, g_AnswerSplitChar)
                If aryAnswer.Length = 14 Then   '答案长度是否等于14
                    For i = 0 To 7
                        ' Items 1–8 score 2 − answer, so answer 1 adds 1 and answer 2 adds 0. This
                        ' gives 0–8 for answers limited to 1 and 2.
                        vFactorA(0) = vFactorA(0) + (2 - CInt(aryAnswer(i)))
                    Next

                    For i = aryFactor.GetLowerBound(0) To aryFactor.GetUpperBound(0)
                        For j = aryFactor.GetLowerBound(1) To aryFactor.GetUpperBound(1)
                            ' Each item adds 0 or 1, so this score runs from 0 to 6. With all
                            ' answers equal to 1, only items 9, 11 and 12 score, giving 3.
                            vFactorA(1) = vFactorA(1) + aryScore(i, CInt(aryAnswer((aryFactor(i, j) - 1))) - 1)
                        Next
                    Next
                    ' Continuing the all-1 example, 8 + 3 gives a total of 11.
                    vFactorA(2) = vFactorA(0) + vFactorA(1)

                    result = True
                End If
            End If
            GetFs14FactorScore = result
        Catch eX As System.Exception
            ' A non-numeric answer, or an answer other than 1 or 2 on items 9–14, throws and is
            ' reported as False.
            GetFs14FactorScore = False
        End Try
    End Function

#End Region
End Class
