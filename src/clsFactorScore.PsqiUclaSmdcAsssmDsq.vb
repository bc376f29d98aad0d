' Scores several sleep and self-report questionnaires from a delimited answer string and returns
' the results through ByRef arrays and strings. Each scorer resets its numeric outputs and
' requires SplitClientInfo to succeed on the client info. It then splits the answers with
' g_AnswerSplitChar and goes on only when the item count is exact, so a wrong count returns False.
' Where a two-column array is used, column 0 holds raw sums and column 1 derived scores, and
' levels come from scanning ascending limits with the last level as the default. Any conversion or
' index error is caught and reported as False.
Option Strict Off
Option Explicit On

Partial Public Class clsFactorScore

#Region " * PSQI "
    ''' <summary>
    ''' vAnswer is first split by g_AnswerSpecialSplitChar: part 0 holds the 24 item answers, parts
    ''' 1 to 3 hold times, and part 4 holds free text for row 7. Rows 0 to 6 end up as component
    ''' scores of 0 to 3, and row 8 holds the total.
    ''' </summary>
    Public Function GetPsqiFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactorA(,) As Single, ByRef vAppraiseA() As String) As Boolean
        Dim bOK As Boolean = False
        Dim feedBackA() As String, answerA() As String

        Try
            ReDim vAppraiseA(8)
            ReDim vFactorA(8, 1)

            For i As Integer = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
                For j As Integer = vFactorA.GetLowerBound(1) To vFactorA.GetUpperBound(1)
                    vFactorA(i, j) = 0
                Next
            Next

            feedBackA = Split(vAnswer, g_AnswerSpecialSplitChar)

            If Me.SplitClientInfo(vInfo) Then
                answerA = Split(feedBackA(0), g_AnswerSplitChar)
                If answerA.Length = 24 Then
                    ' Items are coded from 1, so subtracting 1 puts the component on 0 to 3;
                    ' answerA(14) is item 15.
                    vFactorA(0, 0) = CInt(answerA(14)) - 1
                    vFactorA(0, 1) = vFactorA(0, 0)

                    Dim id1A() As Integer = {2, 5}
                    For i As Integer = id1A.GetLowerBound(0) To id1A.GetUpperBound(0)
                        vFactorA(1, 0) += CInt(answerA(id1A(i) - 1)) - 1
                    Next

                    If True Then
                        ' Dividing the 0 to 6 sum by 1.8 and rounding maps it onto 0 to 3: sums 1
                        ' and 2 score 1, 3 and 4 score 2, and 5 and 6 score 3 (for example, 4
                        ' gives 2.22 and scores 2).
                        vFactorA(1, 1) = Math.Round(vFactorA(1, 0) / 1.8)
                    End If

                    Dim timesA() As String
                    Dim sleepHours As Single
                    Dim tmpTimes() As Single
                    ReDim tmpTimes(2)
                    ' Each part is read as hh:mm and turned into decimal hours, so 7:30 becomes
                    ' 7.5. A part without a colon is assigned as is, which relies on the implicit
                    ' conversion allowed by Option Strict Off. A missing or non-numeric part
                    ' throws, and the method returns False.
                    For i As Integer = 1 To 3
                        timesA = Split(feedBackA(i), ":")
                        If timesA.GetUpperBound(0) > 0 Then
                            tmpTimes(i - 1) = Math.Round((CInt(timesA(0)) * 60 + CInt(timesA(1))) / 60, 2)
                        Else
                            tmpTimes(i - 1) = timesA(0)
                        End If
                    Next
                    ' The third time is read as the hours slept: 7 or more scores 0, 6 up to 7
                    ' scores 1, 5 up to 6 scores 2, and under 5 scores 3, so 5.75 scores 2.
                    sleepHours = tmpTimes(2)
                    If sleepHours >= 7 Then
                        vFactorA(2, 0) = 0
                    ElseIf sleepHours >= 6 Then
                        vFactorA(2, 0) = 1
                    ElseIf sleepHours >= 5 Then
                        vFactorA(2, 0) = 2
                    ElseIf sleepHours < 5 Then
                        vFactorA(2, 0) = 3
                    End If
                    vFactorA(2, 1) = vFactorA(2, 0)

                    ' Ratio of the third time to the hours from the first time to the second, over
                    ' midnight when the first is not earlier. Example: 23:00, 7:00 and 6:30 give
                    ' 6.5 / 8 = 0.81, which meets 0.75 and scores 1; 0:30 and 7:00 span 6.5 hours.
                    Dim sleepEfficiency As Single = Math.Round(tmpTimes(2) / (IIf(tmpTimes(0) >= tmpTimes(1), 24, 0) - tmpTimes(0) + tmpTimes(1)), 2)
                    ' Bounds are checked from highest to lowest, and the index of the first one
                    ' met is the score. So 0.70 fails 0.85 and 0.75, meets 0.65 and scores 2;
                    ' below 0.65 the preset 3 stays.
                    Dim efficiencyBoundA() As Single = {0.85, 0.75, 0.65}
                    vFactorA(3, 0) = 3
                    For i As Integer = efficiencyBoundA.GetLowerBound(0) To efficiencyBoundA.GetUpperBound(0)
                        If sleepEfficiency >= efficiencyBoundA(i) Then
                            vFactorA(3, 0) = i
                            Exit For
                        End If
                    Next
                    vFactorA(3, 1) = vFactorA(3, 0)


                    For i As Integer = 6 To 14
                        vFactorA(4, 0) += CInt(answerA(i - 1)) - 1
                    Next

                    ' Dividing the 0 to 27 sum by 9 and rounding any remainder up is a ceiling. A
                    ' sum of 0 scores 0, 1 to 9 score 1, 10 to 18 score 2, and 19 to 27 score 3.
                    ' For example, 10 leaves remainder 1 and gives 10 \ 9 + 1 = 2.
                    Dim remainder As Integer = vFactorA(4, 0) Mod 9
                    vFactorA(4, 1) = IIf(remainder > 0, vFactorA(4, 0) \ 9 + 1, vFactorA(4, 0) \ 9)

                    vFactorA(5, 0) = CInt(answerA(15)) - 1
                    vFactorA(5, 1) = vFactorA(5, 0)
                    For i As Integer = 17 To 18
                        vFactorA(6, 0) += CInt(answerA(i - 1)) - 1
                    Next
                    If True Then
                        vFactorA(6, 1) = Math.Round(vFactorA(6, 0) / 1.8)
                    End If

                    ' Clears the raw column of rows 0 to 7 so only the 0 to 3 scores remain, and
                    ' adds them into row 8 column 1. Row 7 is never set, so the total covers seven
                    ' components and ranges from 0 to 21.
                    For i As Integer = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0) - 1
                        vFactorA(i, 0) = 0
                        vFactorA(8, 1) += vFactorA(i, 1)
                    Next

                    ' Row i holds the upper limits for levels 0 to 2 of factor i, and a score
                    ' above the last limit keeps level 3. For the total row, 9 is above 7 but
                    ' within 14, so it gets level 2. Row 7 is a placeholder that the loop skips.
                    Dim intervalA(,) As Integer = {{0, 1, 2}, {0, 1, 2}, {0, 1, 2}, {0, 1, 2}, _
                                                    {0, 1, 2}, {0, 1, 2}, {0, 1, 2}, {0, 0, 0}, _
                                                    {0, 7, 14}}

                    Dim factorA() As String = {"主观睡眠质量", "睡眠潜伏期", "睡眠持续性", "习惯性睡眠效率", _
                                               "睡眠紊乱", "使用睡眠药物", "白天功能紊乱", "", "睡眠质量"}

                    ' Rows must stay aligned with factorA, with four descriptors for levels 0 to
                    ' 3.
                    Dim desc(,) As String = {{"非常好", "比较好", "不好", "非常差"}, _
                                            {"短", "比较短", "比较长", "非常长"}, _
                                            {"长", "比较长", "比较短", "非常短"}, _
                                            {"非常高", "比较高", "比较低", "非常低"}, _
                                            {"没有", "比较少", "比较多", "非常多"}, _
                                            {"没有", "比较少", "比较多", "非常多"}, _
                                            {"没有", "比较少", "比较多", "非常多"}, _
                                            {"", "", "", ""}, _
                                            {"没有困难", "少数方面有困难", "较多方面有困难", "几乎所有方面都非常困难"}}
                    ' The level 3 text is preset before the scan, so a score beyond every limit is
                    ' still described.
                    For i As Integer = intervalA.GetLowerBound(0) To intervalA.GetUpperBound(0)
                        If i <> 7 Then
                            vAppraiseA(i) = factorA(i) & desc(i, 3)
                            For j As Integer = intervalA.GetLowerBound(1) To intervalA.GetUpperBound(1)
                                If vFactorA(i, 1) <= intervalA(i, j) Then
                                    '4,5,6 number 睡眠紊乱，使用睡眠药物，白天功能紊乱
                                    If (i >= 4 And i <= 6) Then
                                        vAppraiseA(i) = desc(i, j) & factorA(i)
                                    Else
                                        vAppraiseA(i) = factorA(i) & desc(i, j)
                                    End If
                                    Exit For
                                End If
                            Next
                        End If
                    Next

                    ' Fewer than five parts in vAnswer makes this index throw, and the method
                    ' returns False.
                    vAppraiseA(7) = IIf(feedBackA(4).Length > 0, feedBackA(4), "没有")
                    bOK = True
                End If
            End If

            If bOK = False Then

            End If
            Return bOK
        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region

#Region " * UCLA五十因子 "
    ''' <summary>
    ''' Sums 20 items into one raw score, converts it to a standard score with one of two norm rows,
    ''' and picks a level code. It reads m_ClientInfo.strSex, so SplitClientInfo has to succeed
    ''' first.
    ''' </summary>
    Public Function GetUclaFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactorA(,) As Single, ByRef vDoctorIdea As String) As Boolean
        Dim bOK As Boolean = False
        Dim answerA() As String
        ' These are one-based item numbers. Items in the first list score through row 0 of rankA,
        ' and items in the second list through row 1.
        Dim factorA() As String = {"2,3,4,7,8,11,12,13,14,17,18", _
                                   "1,5,6,9,10,15,16,19,20"}
        ' Row 1 reverses answers 1 to 4 into 4 to 1, so a successful raw total lies between 20 and
        ' 80. An answer outside 1 to 4 indexes past the row, throws, and returns False.
        Dim rankA(,) As Integer = {{1, 2, 3, 4}, {4, 3, 2, 1}}

        Try
            ReDim vFactorA(0, 1)
            For i As Integer = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
                For j As Integer = vFactorA.GetLowerBound(1) To vFactorA.GetUpperBound(1)
                    vFactorA(i, j) = 0
                Next
            Next

            If Me.SplitClientInfo(vInfo) Then
                answerA = Split(vAnswer, g_AnswerSplitChar)
                If answerA.Length = 20 Then
                    For i As Integer = factorA.GetLowerBound(0) To factorA.GetUpperBound(0)
                        Dim tmpFactorA() As String = Split(factorA(i), ",")
                        For j As Integer = tmpFactorA.GetLowerBound(0) To tmpFactorA.GetUpperBound(0)
                            vFactorA(0, 0) += rankA(i, CInt(answerA(CInt(tmpFactorA(j)) - 1)) - 1)
                        Next
                    Next
                    '查x1,x2
                    Dim x1x2A(,) As Single = {{37.1, 10.9}, {36.1, 10.1}}
                    ' Norm row 0 is used only when strSex equals that label exactly; any other
                    ' value uses row 1.
                    Dim idxSex As Integer = IIf(Me.m_ClientInfo.strSex = "男", 0, 1)
                    ' The standard score is 50 + (raw - mean) * 10 / sd, rounded to 2 places. With
                    ' row 0, a raw score of 48 gives 50 + 10.9 * 10 / 10.9 = 60.
                    vFactorA(0, 1) = Math.Round(50 + (vFactorA(0, 0) - x1x2A(idxSex, 0)) * 10 / x1x2A(idxSex, 1), 2)
                    ' Scores up to 46, 57 and 68 get codes ending in 1, 2 and 3, and anything
                    ' higher keeps the ending 4. So 60 yields "61.1.3".
                    Dim intervalA() As Integer = {46, 57, 68}
                    vDoctorIdea = "61.1.4"
                    For i As Integer = intervalA.GetLowerBound(0) To intervalA.GetUpperBound(0)
                        If vFactorA(0, 1) <= intervalA(i) Then
                            vDoctorIdea = "61.1." & (i + 1).ToString
                            Exit For
                        End If
                    Next
                    bOK = True
                End If
            End If
            If bOK = False Then
            End If
            Return bOK
        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region

#Region " * SMDC，72个量表，目前未做，因无应用 "
    Public Function GetSmdcFactorScore() As Boolean
        Return False
    End Function
#End Region


#Region " * ASSM "
    Public Function GetAsssmFactorScore(ByVal vInfo As String, ByVal vAnswer As String, _
                                        ByRef vFactor As Integer, ByRef vAppraise As String, ByRef vDoctorIdea As String) As Boolean
        Dim bOK As Boolean = False
        Dim answerA() As String
        Try
            vFactor = 0
            If Me.SplitClientInfo(vInfo) Then
                answerA = Split(vAnswer, g_AnswerSplitChar)
                If answerA.Length = 8 Then
                    For i As Integer = answerA.GetLowerBound(0) To answerA.GetUpperBound(0)
                        vFactor += CInt(answerA(i)) - 1
                    Next

                    ' This comparison is strict, unlike the other scorers. Totals below 4 get
                    ' level 1, 4 to 6 get level 2, and 7 or more keep level 3, so 6 gives
                    ' "63.1.2". vAppraise and vDoctorIdea are written only on this path.
                    Dim intervalA() As Integer = {4, 7}
                    Dim levelDesc() As String = {"无睡眠障碍", "可疑失眠", "失眠"}

                    vAppraise = levelDesc(levelDesc.GetUpperBound(0))
                    vDoctorIdea = "63.1.3"
                    For i As Integer = intervalA.GetLowerBound(0) To intervalA.GetUpperBound(0)
                        If vFactor < intervalA(i) Then
                            vAppraise = levelDesc(i)
                            vDoctorIdea = "63.1." & (i + 1).ToString()
                            Exit For
                        End If
                    Next

                    bOK = True
                End If
            End If
            If bOK = False Then
            End If
            Return bOK
        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region


#Region " * DSQ "
    ''' <summary>
    ''' Sums 88 items into 25 factors and averages each factor over its items. Factors whose mean
    ''' exceeds 7 are named in vAppraise. The factors are grouped into four blocks, whose sums and
    ''' per-item means fill vFactorA, and each block gets a level code in vDoctorIdeaA.
    ''' </summary>
    Public Function GetDsqFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactorA(,) As Single, _
                     ByRef vAppraise As String, ByRef vDoctorIdeaA() As String) As Boolean

        ' One-based item lists, aligned by position with factorDescA; together they hold 88 item
        ' numbers, matching the required answer count.
        Dim factorA() As String = {"4,12,25,36,55,60,66,72,87", _
                                   "2,22,39,45,54", _
                                   "7,21,27,33,46", _
                                   "69,75,82", _
                                   "40", _
                                   "43,53,64", _
                                   "9,67", _
                                   "28,62", _
                                   "5,74,84", _
                                   "3,59", _
                                   "8,61,34", _
                                   "13,47,56,63,65", _
                                   "71,78,88", _
                                   "10,17,29,41,50", _
                                   "32,35,49", _
                                   "51,58", _
                                   "1", _
                                   "11,18,23,24,30,37", _
                                   "70,76,77,83", _
                                   "19", _
                                   "16,42,52", _
                                   "80,86", _
                                   "73,79,85", _
                                   "68,81", _
                                   "6,14,15,20,26,31,38,44,48,57"}
        Dim factorDescA() As String = {"投身", _
                                   "被动攻击", _
                                   "潜意显现", _
                                   "抱怨", _
                                   "幻想", _
                                   "分裂", _
                                   "退缩", _
                                   "躯体化", _
                                   "升华", _
                                   "压抑", _
                                   "幽默", _
                                   "反作用形成", _
                                   "解除", _
                                   "制止", _
                                   "回避", _
                                   "理想化", _
                                   "假性利他", _
                                   "伴无能之全能", _
                                   "隔离", _
                                   "同一化", _
                                   "否认", _
                                   "交往倾向", _
                                   "消耗倾向", _
                                   "期望", _
                                   "掩饰因子"}

        Dim answerA() As String
        Dim facItemA() As String
        Dim factor(factorDescA.GetUpperBound(0), 1) As Single
        ' Block sizes in factors: the first 8 form block 0, the next 3 block 1, the next 13 block
        ' 2, and the last one block 3, which accounts for all 25.
        Dim revCnt(3) As Integer
        revCnt(0) = 8
        revCnt(1) = 3
        revCnt(2) = 13
        revCnt(3) = 1
        Dim idx1 As Integer = 0
        Dim idx2 As Integer = 0
        Dim bOK As Boolean = False

        Try
            vAppraise = ""
            ReDim vDoctorIdeaA(3)
            ReDim vFactorA(3, 1)
            For i As Integer = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
                For j As Integer = vFactorA.GetLowerBound(1) To vFactorA.GetUpperBound(1)
                    vFactorA(i, j) = 0
                Next
            Next
            If Me.SplitClientInfo(vInfo) Then
                answerA = Split(vAnswer, g_AnswerSplitChar)
                If answerA.Length = 88 Then
                    For i As Integer = factorA.GetLowerBound(0) To factorA.GetUpperBound(0)
                        ' idx1 counts the factors already added to the current block. Reaching the
                        ' block's size switches to the next block before the factor is added, so
                        ' factor index 8 opens block 1.
                        If idx1 >= revCnt(idx2) Then
                            idx2 += 1
                            idx1 = 0
                        End If

                        facItemA = Split(factorA(i), ",")
                        For j As Integer = facItemA.GetLowerBound(0) To facItemA.GetUpperBound(0)
                            ' Answers are summed as given, without the -1 used by the other
                            ' scorers.
                            factor(i, 0) += CInt(answerA(CInt(facItemA(j)) - 1))
                        Next
                        vFactorA(idx2, 0) += factor(i, 0)
                        idx1 += 1
                        ' A factor whose 3 items sum to 24 has a mean of 8.00, which exceeds 7, so
                        ' it is named.
                        factor(i, 1) = Math.Round(factor(i, 0) / (facItemA.GetUpperBound(0) + 1), 2)
                        If factor(i, 1) > 7 Then
                            vAppraise = vAppraise & factorDescA(i) & "，"
                        End If
                    Next
                    If vAppraise.Length > 0 Then
                        ' Removes the separator left after the last name; if no factor is above 7,
                        ' the text stays empty.
                        vAppraise = vAppraise.Substring(0, vAppraise.Length - 1)
                    End If
                    ' These are the item counts of each block (30, 8, 40 and 10), so column 1
                    ' becomes a per-item mean rounded to a whole number; for example, 150 over 30
                    ' gives 5.
                    Dim revTotalCntA() As Integer = {30, 8, 40, 10}
                    '计算各大项平均分
                    For i As Integer = revTotalCntA.GetLowerBound(0) To revTotalCntA.GetUpperBound(0)
                        vFactorA(i, 1) = Math.Round(vFactorA(i, 0) / revTotalCntA(i))
                    Next

                    ' Blocks 0 to 2 use limits 4, 6 and 7, and block 3 uses 2, 3 and 5. The first
                    ' limit not exceeded gives the last code part, otherwise 4 stays, so a block 0
                    ' mean of 5 yields "64.1.2".
                    Dim vDoctorIdeaIntervalA(,) As Integer = {{4, 6, 7}, {4, 6, 7}, {4, 6, 7}, {2, 3, 5}}
                    For i As Integer = vDoctorIdeaIntervalA.GetLowerBound(0) To vDoctorIdeaIntervalA.GetUpperBound(0)
                        vDoctorIdeaA(i) = "64." & (i + 1).ToString & ".4"
                        For j As Integer = vDoctorIdeaIntervalA.GetLowerBound(1) To vDoctorIdeaIntervalA.GetUpperBound(1)
                            If vFactorA(i, 1) <= vDoctorIdeaIntervalA(i, j) Then
                                vDoctorIdeaA(i) = "64." & (i + 1).ToString & "." & (j + 1).ToString
                                Exit For
                            End If
                        Next
                    Next

                    bOK = True
                End If
            End If
            If bOK = False Then
            End If
            Return bOK
        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region

End Class
