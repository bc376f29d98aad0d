' Scores seven questionnaires for clsFactorScore, one public function each, and every function
' follows the same path. It resets its ByRef outputs, requires SplitClientInfo to accept the
' client info string, splits the answer string on g_AnswerSplitChar, and refuses any answer count
' other than that questionnaire's fixed length. Accepted answers are summed into total and factor
' scores, mostly as the chosen option minus one, and the scores are then matched against threshold
' tables to pick label text or dotted code strings. The functions share no state beyond
' SplitClientInfo and g_AnswerSplitChar, so they can be called in any order. Each returns True
' only when scoring finishes; a conversion or index error inside the Try yields False.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Math
Partial Public Class clsFactorScore

    ''' <summary>
    ''' Returns four factor scores from 30 answers in vFactorA and one dotted code per factor in
    ''' vDoctorIdeaA. Items are taken in consecutive blocks, so a factor's score is the sum of
    ''' (answer - 1) over its block.
    ''' </summary>
    Public Function GetEsliFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactorA() As Integer, ByRef vDoctorIdeaA() As String) As Boolean

        Dim flag As Boolean
        Dim i, j, factorIndex As Integer
        Dim AnswerA() As String
        ' One-based number of the last item of each factor: items 1-8, 9-15, 16-23 and 24-30 feed
        ' factors 0 to 3.
        Dim lastItemA() As Integer = {8, 15, 23, 30}
        factorIndex = 0

        Try

            ReDim vDoctorIdeaA(3)
            ' Both outputs are re-created before the input is checked, so a rejected call still
            ' hands back a zeroed four-element score array and an array of Nothing codes.
            ReDim vFactorA(3)

            For i = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
                vFactorA(i) = 0
            Next

            If SplitClientInfo(vInfo) = True Then

                AnswerA = VB.Split(vAnswer, g_AnswerSplitChar)
                If AnswerA.Length = 30 Then

                    For i = AnswerA.GetLowerBound(0) To AnswerA.GetUpperBound(0)
                        vFactorA(factorIndex) += CInt(AnswerA(i)) - 1
                        ' Moves to the next factor after the block's last index. After index 29,
                        ' factorIndex reaches 4, but the loop ends at that point, so vFactorA(4)
                        ' is never touched.
                        If i >= lastItemA(factorIndex) - 1 Then factorIndex += 1
                    Next

                    ' Row i holds factor i's three cut-offs, used as exclusive upper bounds for
                    ' codes .1 to .3.
                    Dim levelA(,) As Integer = {{6, 9, 13}, {6, 9, 13}, {6, 11, 15}, {5, 10, 14}}

                    For i = levelA.GetLowerBound(0) To levelA.GetUpperBound(0)
                        vDoctorIdeaA(i) = "31." & (i + 1).ToString & ".4"
                        For j = levelA.GetLowerBound(1) To levelA.GetUpperBound(1)
                            If vFactorA(i) < levelA(i, j) Then
                                ' The first cut-off the score falls below picks the code. For
                                ' example, factor 0 with score 7 fails 7 < 6 and passes 7 < 9,
                                ' giving "31.1.2", while a score of 13 or more keeps the default
                                ' "31.1.4".
                                vDoctorIdeaA(i) = "31." & (i + 1).ToString & "." & (j + 1).ToString
                                Exit For
                            End If
                        Next
                    Next

                    flag = True

                End If

            End If

            If flag = False Then
            End If

            GetEsliFactorScore = flag

        Catch ex As Exception
            ' Reached, for example, when an answer is not numeric and CInt throws; vFactorA may
            ' then already hold partial sums.
            GetEsliFactorScore = False
        End Try

    End Function
    ''' <summary>
    ''' Splits 14 answers into two seven-item scores: odd-numbered items go into vFactorA(0) and
    ''' even-numbered items into vFactorA(1), with their sum in vFactorA(2). Only the first two
    ''' scores get labels, in vAppraiseA(0) and vAppraiseA(1).
    ''' </summary>
    Public Function GetHadsFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactorA() As Integer, ByRef vAppraiseA() As String) As Boolean

        Dim flag As Boolean
        Dim i, j, k As Integer
        Dim AnswerA(), tempA() As String
        ' The row selects the scoring direction and the column selects the factor. In row 0, items
        ' 1,3,5,9,11 and 6,8,12 are reverse-scored; in row 1, items 7,13 and 2,4,10,14 are scored
        ' forward.
        Dim questionA(,) As String = {{"1,3,5,9,11 ", "6,8,12"}, {"7,13", "2,4,10,14"}}
        ' Maps options 1-4 to points: row 0 gives 3,2,1,0 and row 1 gives 0,1,2,3, so each item
        ' adds 0 to 3 and each factor ranges from 0 to 21.
        Dim answerlevelA(,) As Integer = {{3, 2, 1, 0}, {0, 1, 2, 3}}
        Try

            ReDim vAppraiseA(2)
            ReDim vFactorA(2)

            For i = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
                vFactorA(i) = 0
            Next

            If SplitClientInfo(vInfo) = True Then

                AnswerA = VB.Split(vAnswer, g_AnswerSplitChar)

                If AnswerA.Length = 14 Then

                    For i = questionA.GetLowerBound(0) To questionA.GetUpperBound(0)
                        For j = questionA.GetLowerBound(1) To questionA.GetUpperBound(1)
                            tempA = VB.Split(questionA(i, j), ",")
                            For k = tempA.GetLowerBound(0) To tempA.GetUpperBound(0)
                                ' tempA(k) is a one-based item number, and the answer's option
                                ' picks a column of answerlevelA, so an option outside 1 to 4
                                ' throws and the call returns False. For example, item 1 answered
                                ' 2 adds 2 to vFactorA(0).
                                vFactorA(j) += answerlevelA(i, CInt(AnswerA(CInt(tempA(k)) - 1)) - 1)
                            Next
                        Next
                    Next

                    vFactorA(2) = vFactorA(0) + vFactorA(1)

                    '在此对焦虑抑郁进行等级评定
                    Dim levelA() As Integer = {8, 10}
                    Dim appraiselevelA(,) As String = {{"无焦虑症状", "焦虑症状可疑", "有焦虑症状"}, {"无抑郁症状", "抑郁症状可疑", "有抑郁症状"}}
                    For i = appraiselevelA.GetLowerBound(0) To appraiselevelA.GetUpperBound(0)
                        ' Starts from the last label and replaces it with the first cut-off the
                        ' score does not exceed. A score of 0-8 gives the first label, 9-10 the
                        ' second, and 11 or more keeps the third; a score of 9 gives the second.
                        vAppraiseA(i) = appraiselevelA(i, appraiselevelA.GetUpperBound(1))
                        For j = levelA.GetLowerBound(0) To levelA.GetUpperBound(0)
                            If vFactorA(i) <= levelA(j) Then
                                vAppraiseA(i) = appraiselevelA(i, j)
                                Exit For
                            End If
                        Next
                    Next

                    flag = True
                End If
            End If

            If flag = False Then
            End If

            GetHadsFactorScore = flag

        Catch ex As Exception
            GetHadsFactorScore = False
        End Try

    End Function
    ''' <summary>
    ''' Returns the total of (answer - 1) over all 67 items in vFactorA(0) and two sub-scores over
    ''' listed items in vFactorA(1) and vFactorA(2); no labels are produced.
    ''' </summary>
    Public Function GetCprsFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactorA() As Integer) As Boolean

        Dim flag As Boolean
        Dim i, j As Integer
        Dim AnswerA(), factorA() As String
        ' One-based item numbers for the two sub-scores, with 21 and 17 items. Items 1, 3, 5, 6,
        ' 13, 16 and 19 appear in both lists, so those answers count toward both sub-scores.
        Dim AnswerMapA() As String = {"1,3,5,6,13,16,19,28,29,30,31,33,36,37,38,40,45,50,54,55,57", _
                                      "1,3,5,6,7,9,13,14,15,16,18,19,23,25,41,61,63"}

        Try

            ReDim vFactorA(2)  '考虑到将各分量的数据都保存至vFactorA(),所以改变数组元素为3

            For i = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
                vFactorA(i) = 0
            Next

            If SplitClientInfo(vInfo) = True Then

                AnswerA = VB.Split(vAnswer, g_AnswerSplitChar)
                If AnswerA.Length = 67 Then

                    '计算CPRS总分,原先CPRS总分是保存在vFactorA(0)的值
                    For i = AnswerA.GetLowerBound(0) To AnswerA.GetUpperBound(0)
                        vFactorA(0) += CInt(AnswerA(i)) - 1  '因为i应当是从1到67,但数列数组下标却是从0开始,所以AnserA(i)此时实际上并不是vAnswen中的第i项
                    Next

                    'CPRS的两个分量存储在vFactor(1)和vFactorA(2)
                    For i = AnswerMapA.GetLowerBound(0) To AnswerMapA.GetUpperBound(0)
                        factorA = VB.Split(AnswerMapA(i), ",")
                        For j = factorA.GetLowerBound(0) To factorA.GetUpperBound(0)
                            ' List index i writes to vFactorA(i + 1), keeping slot 0 for the total
                            ' computed above.
                            vFactorA(i + 1) += CInt(AnswerA(CInt(factorA(j)) - 1)) - 1
                        Next
                    Next

                    flag = True

                End If

            End If

            If flag = False Then
            End If

            GetCprsFactorScore = flag

        Catch ex As Exception
            GetCprsFactorScore = False
        End Try

    End Function
    ''' <summary>
    ''' Returns a 6x2 Single table: rows 1-5 hold each factor's raw sum in column 0 and its mean in
    ''' column 1, and row 0 column 0 holds the total of all factors. vAppraiseA(1) to vAppraiseA(5)
    ''' hold a severity label for each factor mean.
    ''' </summary>
    Public Function GetBprsFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactorA(,) As Single, ByRef vAppraiseA() As String) As Boolean

        Dim flag As Boolean
        Dim i, j As Integer
        Dim AnswerA(), factorA() As String
        '以下的18个问题分为5个因子
        Dim AnswerMapA() As String = {"1,2,5,9", "3,13,16,18", "4,8,12,15", "6,7,17", "10,11,14"}
        Dim levelA() As Integer
        Dim appraiselevelA() As String
        Try

            ReDim vAppraiseA(5)

            ReDim vFactorA(5, 1)

            For i = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
                For j = vFactorA.GetLowerBound(1) To vFactorA.GetUpperBound(1)
                    vFactorA(i, j) = 0
                Next
            Next

            If SplitClientInfo(vInfo) = True Then

                AnswerA = VB.Split(vAnswer, g_AnswerSplitChar)

                If AnswerA.Length = 18 Then
                    '计算因子分
                    For i = AnswerMapA.GetLowerBound(0) To AnswerMapA.GetUpperBound(0)
                        '对每个因子赋值
                        factorA = VB.Split(AnswerMapA(i), ",")
                        For j = factorA.GetLowerBound(0) To factorA.GetUpperBound(0)
                            ' Unlike the other scorers here, answers are added as given, without
                            ' subtracting one.
                            vFactorA(i + 1, 0) += CInt(AnswerA(CInt(factorA(j)) - 1))
                        Next
                        '计算每个因子的平均值
                        vFactorA(i + 1, 1) = Round(vFactorA(i + 1, 0) / (factorA.GetUpperBound(0) + 1), 2)
                        '计算总分
                        vFactorA(0, 0) += vFactorA(i + 1, 0)

                    Next i

                    '对各因子均分进行评分
                    levelA = {1, 2, 3, 4, 5, 6}
                    appraiselevelA = {"无症状", "可疑或很轻", "轻度", "中度", "偏重", "重度", "极重"}

                    For i = 1 To 5

                        vAppraiseA(i) = appraiselevelA(appraiselevelA.GetUpperBound(0))

                        For j = levelA.GetLowerBound(0) To levelA.GetUpperBound(0)
                            ' CInt rounds the mean to the nearest whole number, with halves going
                            ' to the even number, and the first cut-off not below that number
                            ' picks the label. A mean of 2.5 becomes 2 and gives the second label,
                            ' 3.75 becomes 4 and gives the fourth, and anything that rounds above
                            ' 6 keeps the last label set just before.
                            If CInt(vFactorA(i, 1)) <= levelA(j) Then
                                vAppraiseA(i) = appraiselevelA(j)
                                Exit For
                            End If
                        Next

                    Next



                    flag = True

                End If

            End If

            If flag = False Then
            End If

            GetBprsFactorScore = flag

        Catch ex As Exception
            GetBprsFactorScore = False
        End Try

    End Function
    ''' <summary>
    ''' Sums (answer - 1) over the first 11 of 13 items into vFactorA(0), keeps items 12 and 13
    ''' separately in vFactorA(1) and vFactorA(2), and grades only the 11-item sum.
    ''' </summary>
    Public Function GetBrmsFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactorA() As Integer, ByRef vAppraise As String, ByRef vDoctorIdea As String) As Boolean

        Dim flag As Boolean
        Dim i As Integer
        Dim AnswerA() As String

        Try

            ReDim vFactorA(2)

            For i = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
                vFactorA(i) = 0
            Next

            If SplitClientInfo(vInfo) = True Then

                AnswerA = VB.Split(vAnswer, g_AnswerSplitChar)
                If AnswerA.Length = 13 Then

                    For i = 0 To 10
                        vFactorA(0) += CInt(AnswerA(i)) - 1
                    Next

                    vFactorA(1) = CInt(AnswerA(11)) - 1
                    vFactorA(2) = CInt(AnswerA(12)) - 1

                    Dim levelA() As Integer = {5, 10, 22}
                    Dim appraiseA() As String = {"无明显躁狂症状", "有躁狂症状", "有一定严重程度的躁狂症状", "有严重的躁狂症状"}

                    vAppraise = appraiseA(appraiseA.GetUpperBound(0))
                    vDoctorIdea = "35.1.4"

                    ' Cut-offs are inclusive: a sum of 0-5 gives the first label and "35.1.1",
                    ' 6-10 the second and "35.1.2", 11-22 the third and "35.1.3", and 23 or more
                    ' keeps the last label and "35.1.4".
                    For i = levelA.GetLowerBound(0) To levelA.GetUpperBound(0)
                        If vFactorA(0) <= levelA(i) Then
                            vAppraise = appraiseA(i)
                            vDoctorIdea = "35.1." & (i + 1).ToString
                            Exit For
                        End If
                    Next

                    flag = True

                End If

            End If

            If flag = False Then
            End If

            GetBrmsFactorScore = flag

        Catch ex As Exception
            GetBrmsFactorScore = False
        End Try

    End Function
    ''' <summary>
    ''' Scores 24 items as answer minus one. Returns the overall sum in vFactorA(0), the sum of five
    ''' listed items in vFactorA(1) and those five items singly in vFactorA(2) to vFactorA(6). It
    ''' also returns a comma-joined list of the labels whose item scores 3 or more, and a code
    ''' graded from the overall sum.
    ''' </summary>
    Public Function GetSansFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactorA() As Integer, ByRef vAppraise As String, ByRef vDoctorIdea As String) As Boolean

        Dim flag As Boolean
        Dim i As Integer
        Dim AnswerA(), appraiseA() As String
        Dim appraiseLevelA() As Integer
        ' One-based item numbers, read both for the vFactorA(1) sum and, at zero-based indices 6,
        ' 11, 15, 20 and 23, for the single-item slots below.
        Dim itemA() As Integer = {7, 12, 16, 21, 24}

        Try

            ReDim vFactorA(6)

            For i = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
                vFactorA(i) = 0
            Next

            If SplitClientInfo(vInfo) = True Then

                AnswerA = VB.Split(vAnswer, g_AnswerSplitChar)

                If AnswerA.Length = 24 Then

                    For i = AnswerA.GetLowerBound(0) To AnswerA.GetUpperBound(0)
                        vFactorA(0) += CInt(AnswerA(i)) - 1
                    Next

                    For i = itemA.GetLowerBound(0) To itemA.GetUpperBound(0)
                        vFactorA(1) += CInt(AnswerA(itemA(i) - 1)) - 1
                    Next

                    vFactorA(2) = CInt(AnswerA(6)) - 1
                    vFactorA(3) = CInt(AnswerA(11)) - 1
                    vFactorA(4) = CInt(AnswerA(15)) - 1
                    vFactorA(5) = CInt(AnswerA(20)) - 1
                    vFactorA(6) = CInt(AnswerA(23)) - 1

                    appraiseA = {"情感平淡", "思维贫乏", "意志缺乏", "兴趣/社交缺乏", "注意障碍"}

                    vAppraise = ""
                    For i = appraiseA.GetLowerBound(0) To appraiseA.GetUpperBound(0)
                        ' Label i pairs with vFactorA(i + 2), the i-th item of itemA, so the label
                        ' order must match itemA's order.
                        If vFactorA(i + 2) >= 3 Then vAppraise = vAppraise & appraiseA(i) & ","
                    Next
                    ' Drops the trailing comma; when no item reaches 3, the result stays an empty
                    ' string.
                    If vAppraise.Length > 0 Then vAppraise = vAppraise.Substring(0, vAppraise.Length - 1)

                    appraiseLevelA = {54, 84}
                    vDoctorIdea = "36.1.3"

                    ' Inclusive cut-offs on the overall sum: 0-54 gives "36.1.1", 55-84 gives
                    ' "36.1.2", and 85 or more keeps "36.1.3". For example, a total of 60 gives
                    ' "36.1.2".
                    For i = appraiseLevelA.GetLowerBound(0) To appraiseLevelA.GetUpperBound(0)
                        If vFactorA(0) <= appraiseLevelA(i) Then
                            vDoctorIdea = "36.1." & (i + 1).ToString
                            Exit For
                        End If
                    Next

                    flag = True

                End If

            End If

            If flag = False Then
            End If

            GetSansFactorScore = flag

        Catch ex As Exception
            GetSansFactorScore = False
        End Try

    End Function
    ''' <summary>
    ''' Same scheme as GetSansFactorScore, for 34 items. The overall sum goes in vFactorA(0), and
    ''' items 7, 20, 25 and 34 are summed in vFactorA(1) and kept singly in vFactorA(2) to
    ''' vFactorA(5). Labels are listed for those items scoring 3 or more, and a code is graded from
    ''' the overall sum.
    ''' </summary>
    Public Function GetSapsFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactorA() As Integer, ByRef vAppraise As String, ByRef vDoctorIdea As String) As Boolean

        Dim flag As Boolean
        Dim i As Integer
        Dim AnswerA(), appraiseA() As String
        Dim appraiseLevelA() As Integer
        Dim itemA() As Integer = {7, 20, 25, 34}

        Try

            ReDim vFactorA(5)

            For i = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
                vFactorA(i) = 0
            Next

            If SplitClientInfo(vInfo) = True Then

                AnswerA = VB.Split(vAnswer, g_AnswerSplitChar)

                If AnswerA.Length = 34 Then

                    For i = AnswerA.GetLowerBound(0) To AnswerA.GetUpperBound(0)
                        vFactorA(0) += CInt(AnswerA(i)) - 1
                    Next

                    For i = itemA.GetLowerBound(0) To itemA.GetUpperBound(0)
                        vFactorA(1) += CInt(AnswerA(itemA(i) - 1)) - 1
                    Next

                    vFactorA(2) = CInt(AnswerA(6)) - 1
                    vFactorA(3) = CInt(AnswerA(19)) - 1
                    vFactorA(4) = CInt(AnswerA(24)) - 1
                    vFactorA(5) = CInt(AnswerA(33)) - 1

                    appraiseA = {"幻觉", "妄想", "怪异行为", "阳性思维形式障碍"}
                    vAppraise = ""
                    For i = appraiseA.GetLowerBound(0) To appraiseA.GetUpperBound(0)
                        ' Labels follow itemA's order, so label i tests vFactorA(i + 2). For
                        ' example, with items 7 and 25 at 3 or more, the result is the first and
                        ' third labels joined by a comma.
                        If vFactorA(i + 2) >= 3 Then vAppraise = vAppraise & appraiseA(i) & ","
                    Next
                    If vAppraise.Length > 0 Then vAppraise = vAppraise.Substring(0, vAppraise.Length - 1)

                    appraiseLevelA = {76, 118}
                    vDoctorIdea = "37.1.3"

                    ' A sum of 0-76 gives "37.1.1", 77-118 gives "37.1.2", and 119 or more keeps
                    ' "37.1.3".
                    For i = appraiseLevelA.GetLowerBound(0) To appraiseLevelA.GetUpperBound(0)
                        If vFactorA(0) <= appraiseLevelA(i) Then
                            vDoctorIdea = "37.1." & (i + 1).ToString
                            Exit For
                        End If
                    Next

                    flag = True

                End If

            End If

            If flag = False Then
            End If

            GetSapsFactorScore = flag

        Catch ex As Exception
            GetSapsFactorScore = False
        End Try

    End Function

End Class
