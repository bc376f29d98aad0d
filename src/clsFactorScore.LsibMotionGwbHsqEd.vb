' Scores five questionnaires from answer strings and turns each result into a score plus a band
' code or text label, both returned through ByRef arguments. Every function first passes vInfo to
' SplitClientInfo, splits vAnswer on g_AnswerSplitChar and requires an exact answer count before
' scoring. Scores come from fixed tables that map each answer's 1-based option number to points. A
' False result leaves the band output unassigned. A non-numeric answer, or an option number
' outside a lookup table, throws, and the Catch turns that into False.
Option Explicit On

Partial Public Class clsFactorScore

#Region "member"

#End Region

#Region "法国生活质量Lsib"
    ''' <summary>
    ''' Items are 1-based positions in vAnswer, and each answer must be option 1 to 3. With 12
    ''' answers the score ranges from 0 to 23, since item 1 gives at most 1 point and each of the
    ''' other eleven items gives at most 2.
    ''' </summary>
    Public Function GetLsibFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactor As Integer, ByRef vDoctorIdea As String) As Boolean
        Dim bGetLsibFactorScoreResult As Boolean = False
        ' Each entry lists the item numbers scored with the matching row of tmpFactorResult.
        Dim arrFactor(2) As String
        arrFactor(0) = "1"
        arrFactor(1) = "6"
        arrFactor(2) = "2,3,4,5,7,8,9,10,11,12"

        ' Row i gives the points for options 1, 2 and 3 of the items in arrFactor(i). Item 1
        ' scores only option 1 (1 point), item 6 scores only option 1 (2 points), and the other
        ' items score 2, 1 or 0.
        Dim tmpFactorResult(2, 2) As Integer
        tmpFactorResult(0, 0) = 1 : tmpFactorResult(0, 1) = 0 : tmpFactorResult(0, 2) = 0
        tmpFactorResult(1, 0) = 2 : tmpFactorResult(1, 1) = 0 : tmpFactorResult(1, 2) = 0
        tmpFactorResult(2, 0) = 2 : tmpFactorResult(2, 1) = 1 : tmpFactorResult(2, 2) = 0
        Try
            ' vFactor is zeroed before the checks, so a failed call never returns an earlier
            ' total, though an exception part way through the sum leaves a partial total.
            vFactor = 0
            If SplitClientInfo(vInfo) Then
                Dim arrAnswer As String() = Split(vAnswer, g_AnswerSplitChar)
                If arrAnswer.Length = 12 Then
                    For i As Integer = arrFactor.GetLowerBound(0) To arrFactor.GetUpperBound(0)
                        Dim tmpArrCur() As String = Split(arrFactor(i), ",")
                        For j As Integer = tmpArrCur.GetLowerBound(0) To tmpArrCur.GetUpperBound(0)
                            ' Option 4 or higher, or 0, indexes outside the row and throws, so the
                            ' whole call returns False.
                            vFactor += tmpFactorResult(i, CInt(arrAnswer(CInt(tmpArrCur(j)) - 1)) - 1)
                        Next
                    Next
                    ' The thresholds are tested in descending order and the first one met wins.
                    ' For example, all answers 1 give 23, so the code is "73.1.1". All answers 2
                    ' give 10 (only the ten 2-point items score 1 each), so the code is "73.1.2".
                    ' Anything below 8 keeps "73.1.3".
                    Dim arrIdea() As Integer = {13, 8}
                    vDoctorIdea = "73.1.3"
                    For i As Integer = arrIdea.GetLowerBound(0) To arrIdea.GetUpperBound(0)
                        If vFactor >= arrIdea(i) Then
                            vDoctorIdea = "73.1." & (i + 1).ToString()
                            Exit For
                        End If
                    Next
                    bGetLsibFactorScoreResult = True
                End If
            End If
            If Not bGetLsibFactorScoreResult Then
            End If
            Return bGetLsibFactorScoreResult
        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region

#Region "运动行为问卷"
    ''' <summary>
    ''' 得运动行为问卷分数
    ''' </summary>
    Public Function GetMotionFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactorA() As Integer, ByRef vDoctorIdea As String) As Boolean
        ' Odd items 1 to 9 feed vFactorA(0) and even items 2 to 10 feed vFactorA(1). Each answer
        ' adds 2 minus its option, so option 1 adds 1 and option 2 adds 0, which puts each sum in
        ' the range 0 to 5 for those options.
        Dim bGetMotionFactorScoreResult As Boolean = False
        Dim arrItemNo(1, 4) As Integer
        arrItemNo(0, 0) = 1 : arrItemNo(0, 1) = 3 : arrItemNo(0, 2) = 5 : arrItemNo(0, 3) = 7 : arrItemNo(0, 4) = 9
        arrItemNo(1, 0) = 2 : arrItemNo(1, 1) = 4 : arrItemNo(1, 2) = 6 : arrItemNo(1, 3) = 8 : arrItemNo(1, 4) = 10
        Try
            ' The caller's array is replaced by three fresh elements even when scoring later
            ' fails.
            ReDim vFactorA(2)
            For index As Integer = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
                vFactorA(index) = 0
            Next
            If SplitClientInfo(vInfo) Then
                Dim arrAnswer As String() = Split(vAnswer, g_AnswerSplitChar)
                If arrAnswer.Length = 10 Then
                    For i As Integer = arrItemNo.GetLowerBound(0) To arrItemNo.GetUpperBound(0)
                        For j As Integer = arrItemNo.GetLowerBound(1) To arrItemNo.GetUpperBound(1)
                            vFactorA(i) += (2 - CInt(arrAnswer(arrItemNo(i, j) - 1)))
                        Next
                    Next

                    ' This shifts the difference into the range 0 to 10. For example, odd items
                    ' all 1 and even items all 2 give 5 - 0 + 5 = 10. All answers 1 give 5 - 5 + 5
                    ' = 5.
                    vFactorA(2) = vFactorA(0) - vFactorA(1) + 5

                    ' Checked from the highest threshold down: 7 or more gives "74.1.1", 4 to 6
                    ' gives "74.1.2", and anything lower gives "74.1.3". The example totals of 10
                    ' and 5 give "74.1.1" and "74.1.2".
                    Dim arrIdea() As Integer = {7, 4}
                    vDoctorIdea = "74.1.3"
                    For i As Integer = arrIdea.GetLowerBound(0) To arrIdea.GetUpperBound(0)
                        If vFactorA(2) >= arrIdea(i) Then
                            vDoctorIdea = "74.1." & (i + 1).ToString()
                            Exit For
                        End If
                    Next
                    bGetMotionFactorScoreResult = True
                End If
            End If
            If Not bGetMotionFactorScoreResult Then
            End If
            Return bGetMotionFactorScoreResult
        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region

#Region "功能性腹泻"
    ''' <summary>
    ''' 得分
    ''' </summary>
    ''' <param name="vInfo">病人信息</param>
    ''' <param name="vAnswer">结果</param>
    ''' <param name="vFactor">返回分数</param>
    ''' <param name="vDoctorIdea">结果判断</param>
    Public Function GetGwbFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactor As Integer, ByRef vDoctorIdea As String) As Boolean
        ' Needs exactly 33 answers, each with an option from 1 to 11. The table rows allow a total
        ' of up to 300 (220 + 30 + 10 + 20 + 20).
        Dim bGetGwbFactorScoreResult As Boolean = False
        ' These five groups cover every item from 1 to 33 exactly once. Each group is scored with
        ' the matching row of tmpFactorResult.
        Dim arrFactor(4) As String
        arrFactor(0) = "2,4,5,8,10,12,14,19,20,21,22,23,24,25,26,27,28,29,30,31,32,33"
        arrFactor(1) = "1,3,9,11,13"
        arrFactor(2) = "6,7"
        arrFactor(3) = "15,16"
        arrFactor(4) = "17,18"

        ' Columns are option minus 1. Row 0 gives the option number itself (10 for option 10, 0
        ' for option 11). Rows 1 to 3 count down from 6, 5 or 10. Row 4 gives the option minus 1.
        Dim tmpFactorResult(4, 10) As Integer
        tmpFactorResult(0, 0) = 1 : tmpFactorResult(0, 1) = 2 : tmpFactorResult(0, 2) = 3 : tmpFactorResult(0, 3) = 4 : tmpFactorResult(0, 4) = 5 : tmpFactorResult(0, 5) = 6 : tmpFactorResult(0, 6) = 7 : tmpFactorResult(0, 7) = 8 : tmpFactorResult(0, 8) = 9 : tmpFactorResult(0, 9) = 10 : tmpFactorResult(0, 10) = 0
        tmpFactorResult(1, 0) = 6 : tmpFactorResult(1, 1) = 5 : tmpFactorResult(1, 2) = 4 : tmpFactorResult(1, 3) = 3 : tmpFactorResult(1, 4) = 2 : tmpFactorResult(1, 5) = 1 : tmpFactorResult(1, 6) = 0 : tmpFactorResult(1, 7) = 0 : tmpFactorResult(1, 8) = 0 : tmpFactorResult(1, 9) = 0 : tmpFactorResult(1, 10) = 0
        tmpFactorResult(2, 0) = 5 : tmpFactorResult(2, 1) = 4 : tmpFactorResult(2, 2) = 3 : tmpFactorResult(2, 3) = 2 : tmpFactorResult(2, 4) = 1 : tmpFactorResult(2, 5) = 0 : tmpFactorResult(2, 6) = 0 : tmpFactorResult(2, 7) = 0 : tmpFactorResult(2, 8) = 0 : tmpFactorResult(2, 9) = 0 : tmpFactorResult(2, 10) = 0
        tmpFactorResult(3, 0) = 10 : tmpFactorResult(3, 1) = 9 : tmpFactorResult(3, 2) = 8 : tmpFactorResult(3, 3) = 7 : tmpFactorResult(3, 4) = 6 : tmpFactorResult(3, 5) = 5 : tmpFactorResult(3, 6) = 4 : tmpFactorResult(3, 7) = 3 : tmpFactorResult(3, 8) = 2 : tmpFactorResult(3, 9) = 1 : tmpFactorResult(3, 10) = 0
        tmpFactorResult(4, 0) = 0 : tmpFactorResult(4, 1) = 1 : tmpFactorResult(4, 2) = 2 : tmpFactorResult(4, 3) = 3 : tmpFactorResult(4, 4) = 4 : tmpFactorResult(4, 5) = 5 : tmpFactorResult(4, 6) = 6 : tmpFactorResult(4, 7) = 7 : tmpFactorResult(4, 8) = 8 : tmpFactorResult(4, 9) = 9 : tmpFactorResult(4, 10) = 10
        Try
            vFactor = 0
            If SplitClientInfo(vInfo) Then
                Dim arrAnswer As String() = Split(vAnswer, g_AnswerSplitChar)
                If arrAnswer.Length = 33 Then
                    For i As Integer = arrFactor.GetLowerBound(0) To arrFactor.GetUpperBound(0)
                        Dim tmpArrCur() As String = Split(arrFactor(i), ",")
                        For j As Integer = tmpArrCur.GetLowerBound(0) To tmpArrCur.GetUpperBound(0)
                            ' For example, if item 6 (group 2) is answered 2, it adds
                            ' tmpFactorResult(2, 1), which is 4.
                            vFactor += tmpFactorResult(i, CInt(arrAnswer(CInt(tmpArrCur(j)) - 1)) - 1)
                        Next
                    Next
                    ' A total of 102 or more gives "75.1.1", 87 to 101 gives "75.1.2", and
                    ' anything lower gives "75.1.3".
                    Dim arrIdea() As Integer = {102, 87}
                    vDoctorIdea = "75.1.3"
                    For i As Integer = arrIdea.GetLowerBound(0) To arrIdea.GetUpperBound(0)
                        If vFactor >= arrIdea(i) Then
                            vDoctorIdea = "75.1." & (i + 1).ToString()
                            Exit For
                        End If
                    Next
                    bGetGwbFactorScoreResult = True
                End If
            End If
            If Not bGetGwbFactorScoreResult Then
            End If
            Return bGetGwbFactorScoreResult
        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region

#Region "儿童幸福感"
    ''' <summary>
    ''' 儿童幸福感得分
    ''' </summary>
    ''' <param name="vInfo">病人信息</param>
    ''' <param name="vAnswer">回答结果</param>
    ''' <param name="vFactorA">所得因子分</param>
    Public Function GetHsqFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactorA(,) As Single, ByRef vAppraise As String) As Boolean
        ' Scores eight factors from the first segment of the answer string. Row i of vFactorA
        ' holds factor i: column 0 is the raw total (after filling in missing items) and column 1
        ' is that total scaled from 0 to 100.
        Dim bGetHsqFactorScoreResult As Boolean = False
        Dim arrNoAnswer(7) As Integer '各因子没有回答个数数组
        Dim arrWillDo(7) As Single '各因子可替代的分数数组
        Try
            ' The output is replaced and zeroed before the checks, so a False result returns all
            ' zeros unless an exception interrupts scoring.
            ReDim vFactorA(7, 1)
            For i As Integer = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
                For j As Integer = vFactorA.GetLowerBound(1) To vFactorA.GetUpperBound(1)
                    vFactorA(i, j) = 0
                Next
            Next 'For
            If SplitClientInfo(vInfo) Then
                ' Only the part before the first g_AnswerSpecialSplitChar is scored. Anything
                ' after it is ignored.
                Dim arrAnswer As String() = Split(vAnswer, g_AnswerSpecialSplitChar)
                Dim arrOther As String() = Split(arrAnswer(0), g_AnswerSplitChar)
                If arrOther.Length = 36 Then
                    '1.家庭幸福
                    For i = 2 To 11
                        ' The indexes below are zero-based positions in arrOther. Any option above
                        ' a factor's limit counts as unanswered for that factor and adds nothing.
                        If CInt(arrOther(i)) <= 3 Then '选择一月或更高频率回答都算合法
                            vFactorA(0, 0) += CInt(arrOther(i))
                        Else
                            '没有回答的
                            arrNoAnswer(0) += 1
                        End If
                    Next
                    For i = 12 To 15
                        If CInt(arrOther(i)) <= 2 Then
                            vFactorA(1, 0) += CInt(arrOther(i))
                        Else
                            '没有回答的
                            arrNoAnswer(1) += 1
                        End If
                    Next
                    '2.精神/心理健康
                    '每个有7种选择的转换成分值
                    Dim arrSingleFactor1() As Single = {6, 5.4, 4.2, 3.1, 2.2, 1, 0}
                    ' Factor 2 has no unanswered case. Options 1 to 7 of position 20 map to 6 down
                    ' to 0, and any other value throws.
                    vFactorA(2, 0) += arrSingleFactor1(CInt(arrOther(20)) - 1) '关于题目20的分值
                    '暂时是第二个不选的核心分数为0,第三个不选推一个核心分数, 两个都不选到最后才推两个
                    Dim arrSingleFactor01() As Single = {6, 4.75, 3.5, 2.25, 1, 0, 0}
                    ' How position 21 scores depends on position 20. For example, 20 = 3 and 21 =
                    ' 1 gives 4.2 + 5 = 9.2. 20 = 1 and 21 = 1 gives 6 + 6 = 12. 20 = 7 and 21 = 3
                    ' gives 0 + 3.5 = 3.5.
                    Select Case CInt(arrOther(21))
                        Case 1
                            If CInt(arrOther(20)) >= 2 And CInt(arrOther(20)) <= 6 Then
                                '满分推
                                vFactorA(2, 0) += (6 - CInt(arrOther(21)))
                            Else
                                '按费太总的推法,只推一个核心分
                                vFactorA(2, 0) += arrSingleFactor01(CInt(arrOther(21)) - 1)
                            End If
                        Case Else
                            If CInt(arrOther(20)) <= 6 Then
                                '满分推
                                vFactorA(2, 0) += (6 - CInt(arrOther(21)))
                            Else
                                '按费太总的推法,只推一个核心分
                                vFactorA(2, 0) += arrSingleFactor01(CInt(arrOther(21)) - 1)
                            End If
                    End Select

                    '3.学校生活套
                    Dim arrSingleFactor() As Single = {5, 4.4, 3.4, 2, 1, 0, 0}
                    ' Factor 3 uses positions 0 and 32 to 35. arrWillDo(3) keeps the weighted
                    ' value of position 0 so the fill-in step below can tell whether that item was
                    ' answered.
                    If CInt(arrOther(0)) <= 5 Then
                        vFactorA(3, 0) += (arrSingleFactor(CInt(arrOther(0)) - 1))
                        arrWillDo(3) += arrSingleFactor(CInt(arrOther(0)) - 1)
                    Else
                        '没有回答的
                        arrNoAnswer(3) += 1
                    End If
                    '3.2 三个学校设施是否满意, 有两种回答.暂时的做法是1,2,5,6满意算1分,不满意算0分
                    For i = 0 To 2 Step 2
                        ' Positions 32 and 34 add their option as is, while positions 33 and 35
                        ' below are reversed as 6 minus the option. Each of the four items is
                        ' therefore worth 1 to 5.
                        If CInt(arrOther(32 + i)) <= 5 Then
                            vFactorA(3, 0) += CInt(arrOther(32 + i))
                        Else
                            '没有回答的
                            arrNoAnswer(3) += 1
                        End If
                    Next
                    '按满意程度反转取值
                    For i = 0 To 2 Step 2
                        If CInt(arrOther(33 + i)) <= 5 Then
                            vFactorA(3, 0) += (6 - CInt(arrOther(i + 33)))
                        Else
                            '没有回答的
                            arrNoAnswer(3) += 1
                        End If
                    Next
                    '学校生活不可替代的核心分, 不满意的核心分是不加分
                    Dim arrImportant1() As Integer = {23, 27, 29, 31}
                    ' Factor 4 uses positions 22, 26, 28 and 30, each reversed as 7 minus the
                    ' option, so each item is worth 1 to 6.
                    For i = arrImportant1.GetLowerBound(0) To arrImportant1.GetUpperBound(0)
                        If CInt(arrOther(arrImportant1(i) - 1)) <= 6 Then
                            vFactorA(4, 0) += (7 - CInt(arrOther(arrImportant1(i) - 1)))
                        Else
                            '没有回答的
                            arrNoAnswer(4) += 1
                        End If
                    Next
                    ' Factor 5 has two items: position 19, reversed to 1 to 5, and position 31,
                    ' mapped through arrImportant2 to 1 to 5.
                    If CInt(arrOther(19)) <= 5 Then
                        vFactorA(5, 0) += (6 - CInt(arrOther(19)))
                    Else
                        '没有回答的
                        arrNoAnswer(5) += 1
                    End If

                    '不满意的核心分
                    Dim arrImportant2() As Integer = {1, 2, 3, 3, 4, 5}
                    If CInt(arrOther(31)) <= 6 Then
                        vFactorA(5, 0) += arrImportant2(CInt(arrOther(31)) - 1)
                    Else
                        '没有回答的
                        arrNoAnswer(5) += 1
                    End If
                    '在家能预习的核心分, "有点有"是不推1分,选"很多都不会","不会"则不加分
                    For i = 0 To 2
                        ' Factor 6 uses positions 16 to 18, and each adds 1 or 2.
                        If CInt(arrOther(16 + i)) <= 2 Then
                            vFactorA(6, 0) += CInt(arrOther(16 + i))
                        Else
                            '没有回答的
                            arrNoAnswer(6) += 1
                        End If
                    Next
                    '小明缺乏的核心分
                    Dim arrImportant3() As Integer = {24, 25, 28}
                    For i = arrImportant3.GetLowerBound(0) To arrImportant3.GetUpperBound(0)
                        ' Factor 7 uses positions 23, 24 and 27 as is, plus positions 25 and 29
                        ' reversed in the next loop, giving five items worth 1 to 6 each.
                        If CInt(arrOther(arrImportant3(i) - 1)) <= 6 Then
                            vFactorA(7, 0) += CInt(arrOther(arrImportant3(i) - 1))
                        Else
                            '没有回答的
                            arrNoAnswer(7) += 1
                        End If
                    Next
                    '在家喜欢家庭作业的核心分, 其他3个是全不满足给1分
                    Dim arrImportant4() As Integer = {26, 30}
                    For i = arrImportant4.GetLowerBound(0) To arrImportant4.GetUpperBound(0)
                        If CInt(arrOther(arrImportant4(i) - 1)) <= 6 Then
                            vFactorA(7, 0) += (7 - CInt(arrOther(arrImportant4(i) - 1)))
                        Else
                            '没有回答的
                            arrNoAnswer(7) += 1
                        End If
                    Next
                    'B.根据规则:题目不超过2个空,此因子取总分平均后比较结果 [可替代的分数/(招出的空 - 当前已经选择的个数) * 自己选择的数]
                    Dim arrFactorNum1() As Integer = {0, 1, 4, 5, 6, 7} '不进入新替代方案的因子数组
                    ' arrFactorNum(i) is the item count of factor arrFactorNum1(i). The two arrays
                    ' are matched by position.
                    Dim arrFactorNum() As Integer = {10, 4, 4, 2, 3, 5} '各个因子的总问题数
                    For i = arrFactorNum1.GetLowerBound(0) To arrFactorNum1.GetUpperBound(0)
                        ' If more than half the items (rounded down) are unanswered, the factor is
                        ' zeroed. For factor 5, with 2 items, that means both items are missing.
                        If arrNoAnswer(arrFactorNum1(i)) > Fix(arrFactorNum(i) / 2) Then
                            '没有替代,不加分
                            vFactorA(arrFactorNum1(i), 0) = 0
                        Else
                            ' Each missing item is filled with the mean of the answered ones. For
                            ' example, factor 0 with 8 answered items totalling 16 and 2 missing
                            ' gives 16 + 16/8*2 = 20. The zeroing rule keeps the divisor above 0.
                            vFactorA(arrFactorNum1(i), 0) += Math.Round((vFactorA(arrFactorNum1(i), 0) / (arrFactorNum(i) - arrNoAnswer(arrFactorNum1(i))) * arrNoAnswer(arrFactorNum1(i))), 2)
                        End If
                    Next
                    '第3个因子的处理，按照以前方式平均 2014.9.20
                    If arrNoAnswer(3) > 2 Then
                        '没有替代,不加分
                        vFactorA(3, 0) = 0
                    Else
                        ' A zero here means position 0 was unanswered, so the mean is taken over
                        ' all 5 items.
                        If arrWillDo(3) = 0 Then
                            vFactorA(3, 0) += Math.Round((vFactorA(3, 0) / (5 - arrNoAnswer(3)) * arrNoAnswer(3)), 2)
                        Else
                            ' When position 0 was answered, its weighted value is left out of the
                            ' mean, and only the other four items are averaged to fill the gaps.
                            vFactorA(3, 0) += Math.Round(((vFactorA(3, 0) - arrWillDo(3)) / (4 - arrNoAnswer(3)) * arrNoAnswer(3)), 2)
                        End If
                    End If

                    Dim arrFactorNum05(1, 7) As Integer '原先十个题目的因子 (第2行数字位招到替代标注, 第一行是招到了几个)
                    ' For each factor, row 0 equals the lowest possible raw total and row 1 equals
                    ' the span up to the highest. For example, factor 0 runs from 10 (ten items at
                    ' 1) to 30 (ten at 3), giving offset 10 and span 20.
                    arrFactorNum05(0, 0) = 10 : arrFactorNum05(0, 1) = 4 : arrFactorNum05(0, 2) = 2 : arrFactorNum05(0, 3) = 5 : arrFactorNum05(0, 4) = 4 : arrFactorNum05(0, 5) = 2 : arrFactorNum05(0, 6) = 3 : arrFactorNum05(0, 7) = 5
                    arrFactorNum05(1, 0) = 20 : arrFactorNum05(1, 1) = 4 : arrFactorNum05(1, 2) = 10 : arrFactorNum05(1, 3) = 20 : arrFactorNum05(1, 4) = 20 : arrFactorNum05(1, 5) = 8 : arrFactorNum05(1, 6) = 3 : arrFactorNum05(1, 7) = 25
                    '每个因子 RondomRound(原分 / 认可的满分 * 100分)
                    For i = arrFactorNum05.GetLowerBound(1) To arrFactorNum05.GetUpperBound(1)
                        If vFactorA(i, 0) <= 0 Then
                            vFactorA(i, 1) = 0
                        Else
                            ' This maps the lowest total to 0 and the highest to 100. For example,
                            ' factor 0 with a raw total of 20 gives (20 - 10) / 20 * 100 = 50.
                            ' CInt rounds halves to the nearest even number.
                            vFactorA(i, 1) = CInt(((vFactorA(i, 0) - arrFactorNum05(0, i)) / arrFactorNum05(1, i)) * 100)
                        End If
                    Next
                    Dim arrAppraise() As String = {"比一年前好多了", "比一年前好一些", "和一年前差不多", "比一年前差一些", "比一年前差多了", "没有回答"}
                    ' Position 1 selects one of six labels, from much better than a year ago to
                    ' much worse, and any option above 6 is clamped to the last label, meaning no
                    ' answer. Option 0 or below indexes outside the array and throws.
                    Dim arrIndex As Integer = CInt(IIf(CInt(arrOther(1)) > 6, 6, CInt(arrOther(1))))
                    vAppraise = arrAppraise(arrIndex - 1)
                    bGetHsqFactorScoreResult = True '计算成功
                End If
            End If
            If Not bGetHsqFactorScoreResult Then
            End If
            Return bGetHsqFactorScoreResult
        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region

#Region "男性阳痿检查表(ED检查表)"
    ''' <summary>
    ''' 男性阳痿检查表(ED检查表)
    ''' </summary>
    Public Function GetEdFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactor As Integer, ByRef vAppraise As String) As Boolean
        ' Needs exactly 5 answers. Each adds its option minus 1 to the score, so options 1 to 6
        ' give a total from 0 to 25.
        Dim bGetEdFactorScoreResult As Boolean = False
        Try
            vFactor = 0
            If SplitClientInfo(vInfo) Then
                Dim arrAnswer As String() = Split(vAnswer, g_AnswerSplitChar)
                If arrAnswer.Length = 5 Then
                    For i = arrAnswer.GetLowerBound(0) To arrAnswer.GetUpperBound(0)
                        vFactor += CInt(arrAnswer(i)) - 1
                    Next
                    ' These are upper limits, tested in ascending order. A total up to 7 gives the
                    ' severe label, 8 to 11 moderate, 12 to 21 mild, and anything above 21 keeps
                    ' the no-ED label set first. For example, all answers 5 give 20, which is
                    ' mild.
                    Dim arrRisk() As Integer = {7, 11, 21}
                    Dim arrAppraise() As String = {"严重ED，医生需要引起关注", "中度ED，医生需要引起关注", "轻度ED，医生需要引起关注", "未患ED"}
                    ' The last label is the default, used when no upper limit is reached.
                    vAppraise = arrAppraise(arrAppraise.GetUpperBound(0))
                    For i = arrRisk.GetLowerBound(0) To arrRisk.GetUpperBound(0)
                        If vFactor <= arrRisk(i) Then
                            vAppraise = arrAppraise(i)
                            Exit For
                        End If
                    Next
                    bGetEdFactorScoreResult = True
                End If
            End If
            If Not bGetEdFactorScoreResult Then
            End If
            Return bGetEdFactorScoreResult
        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region

End Class
