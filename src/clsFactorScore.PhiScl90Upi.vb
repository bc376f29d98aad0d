' Scores three answer sheets, each given as a separator-delimited string of numeric answers, into
' factor tables, rating marks and result codes held in ByRef arrays that each function re-creates
' on every call. Every function calls SplitClientInfo first and scores only if it returns True;
' the first function then reads m_ClientInfo.strSex to choose one of two norm tables. Each then
' splits the answers with g_AnswerSplitChar, requires an exact item count, and tallies answers
' against fixed lists of 1-based item numbers. The results are derived from those tallies. A
' function returns True only when every step has run; a wrong count, a False from SplitClientInfo
' or any exception (such as a non-numeric answer failing CInt) gives False.
Partial Public Class clsFactorScore

#Region " 心理素质测验（UPI,SCL-90,PHI） "


    ''' <summary>
    ''' 得到PHI结果
    ''' </summary>
    ''' <param name="vInfo"></param>
    ''' <param name="vAnswer"></param>
    ''' <param name="vFactorA">PHI量表八项因子和分数，第一列是粗分，第二列是标准分</param>
    ''' <param name="vAppraiseA">十个评价，只有两个取值，一个单星,一个双星</param>
    ''' <param name="vDoctorIdeaA">职业意见</param>
    ''' <returns>Boolean,True成功,否则失败</returns>
    ''' <remarks>PHI量表及常模</remarks>
    Public Function GetPhiFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactorA(,) As Single, ByRef vAppraiseA() As String, ByRef vDoctorIdeaA() As String) As Boolean

        ' bln becomes True only as the last scoring step, so every early exit returns False.
        Dim bln As Boolean = False

        Const cFactorNumber = 10   '因子数目

        Try
            Dim Flag As Boolean
            Dim m, n As Integer


            Dim MeansA(,) As Single   '平均值

            ' vAppraiseA and vFactorA get ten rows (0 to 9), but vDoctorIdeaA gets eleven: index
            ' 10 holds the combined two-factor code set near the end.
            ReDim vAppraiseA(cFactorNumber - 1)
            ReDim vDoctorIdeaA(cFactorNumber)
            ReDim vFactorA(cFactorNumber - 1, 1)


            For m = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
                For n = vFactorA.GetLowerBound(1) To vFactorA.GetUpperBound(1)
                    vFactorA(m, n) = 0
                Next n
            Next m

            ' Nothing is scored unless this returns True, and m_ClientInfo.strSex is read only
            ' after this call.
            Flag = SplitClientInfo(vInfo)

            If Flag Then
                Dim AnswerA() As String
                AnswerA = Split(vAnswer, g_AnswerSplitChar)
                ' Exit Try skips the remaining steps with bln still False, so any count other than
                ' 168 returns False.
                If AnswerA.Length <> 168 Then Exit Try

                ' Each array index is a factor index and each string lists 1-based item numbers.
                ' An item in a minus list scores a point when answered 2, and an item in a plus
                ' list scores when answered 1. Empty strings are skipped by the Length tests
                ' below.
                Dim ExponentMinusA() As String  '因子反减指数（选3若该指数项为1分）
                ReDim ExponentMinusA(cFactorNumber - 1)
                Dim ExponentPlusA() As String  '因子正加指数（选3若该指数项为2分）
                ReDim ExponentPlusA(cFactorNumber - 1)

                ExponentMinusA(0) = "1,8,24,26,33,47,73,74,79,82,83,93,94,95,113,119"
                ExponentMinusA(1) = "3,17,21,40,60,65,85,91,103,118,124,125,133,135,150"
                ExponentMinusA(2) = "4,51,80"
                ExponentMinusA(3) = "3,45"
                ExponentMinusA(4) = "43,85,98"
                ExponentMinusA(5) = "98"
                ExponentMinusA(6) = ""
                ExponentMinusA(7) = "" '无
                ExponentMinusA(8) = "13,28,36,42,43,49,58,104"
                ExponentMinusA(9) = "74,84,94,95,110,125"

                ExponentPlusA(0) = "10,14,20,30,34,50,52,56,63,78,122"
                ExponentPlusA(1) = "19,32,37,39,48,69,76,88,92,105,114"
                ExponentPlusA(2) = "2,14,68,86,90,109,115,138,142,144,145,147,148,154,155,157,158,159,160,163"
                ExponentPlusA(3) = "7,9,15,16,23,27,29,38,44,46,53,55,57,70,102,108,112,116,120,121,130,139"
                ExponentPlusA(4) = "7,11,14,54,59,62,64,67,75,97,99,127,128,130,132,137,145,151,161,162,164"
                ExponentPlusA(5) = "6,18,25,31,61,72,77,89,117,127,129,134,136,140,141,143,146,149,152,153,156"
                ExponentPlusA(6) = "5,9,12,35,53,60,74,81,87,96,101,107,111,123,131,146,165,166,167,168"
                ExponentPlusA(7) = ""  '无
                ExponentPlusA(8) = ""  '无
                ExponentPlusA(9) = "10,22,23,27,38,61,70,72,89,97,100,102,105,106,122,126,160"

                Dim ExponentA() As String

                For m = ExponentMinusA.GetLowerBound(0) To ExponentMinusA.GetUpperBound(0)
                    If ExponentMinusA(m).Length > 0 Then
                        ExponentA = Split(ExponentMinusA(m), ",")
                        For n = ExponentA.GetLowerBound(0) To ExponentA.GetUpperBound(0)
                            ' Item numbers are 1-based, so item 1 reads AnswerA(0). A non-numeric
                            ' answer makes CInt throw, and the Catch returns False.
                            If CInt(AnswerA(CInt(ExponentA(n)) - 1)) = 2 Then
                                vFactorA(m, 0) = vFactorA(m, 0) + 1
                            End If
                        Next n
                    End If
                Next m

                For m = ExponentPlusA.GetLowerBound(0) To ExponentPlusA.GetUpperBound(0)
                    If ExponentPlusA(m).Length > 0 Then
                        ExponentA = Split(ExponentPlusA(m), ",")
                        For n = ExponentA.GetLowerBound(0) To ExponentA.GetUpperBound(0)
                            If CInt(AnswerA(CInt(ExponentA(n)) - 1)) = 1 Then
                                vFactorA(m, 0) = vFactorA(m, 0) + 1
                            End If
                        Next n
                    End If
                Next m

                '第7个因子取值的特殊处理
                For m = AnswerA.GetLowerBound(0) To AnswerA.GetUpperBound(0)
                    ' Factor 7 has empty minus and plus lists, so its raw score is only the count
                    ' of answers equal to 3 across all 168 items.
                    If CInt(AnswerA(m)) = 3 Then
                        vFactorA(7, 0) = vFactorA(7, 0) + 1
                    End If
                Next m


                '套入常模计算
                If Me.m_ClientInfo.strSex = "男" Then
                    Dim aryTemp1(,) As Single
                    ' Column index is the factor index. Row 0 is subtracted from the raw score and
                    ' row 1 is the divisor in the standard-score formula below.
                    ReDim aryTemp1(1, cFactorNumber - 1)

                    aryTemp1(0, 0) = 6.56
                    aryTemp1(0, 1) = 8.9
                    aryTemp1(0, 2) = 7.4
                    aryTemp1(0, 3) = 6.76
                    aryTemp1(0, 4) = 6.89
                    aryTemp1(0, 5) = 6.02
                    aryTemp1(0, 6) = 6.73
                    aryTemp1(0, 7) = 3.78
                    aryTemp1(0, 8) = 2.81
                    aryTemp1(0, 9) = 2.76

                    aryTemp1(1, 0) = 4.02
                    aryTemp1(1, 1) = 3.68
                    aryTemp1(1, 2) = 4.44
                    aryTemp1(1, 3) = 3.6
                    aryTemp1(1, 4) = 3.54
                    aryTemp1(1, 5) = 3.72
                    aryTemp1(1, 6) = 3.7
                    aryTemp1(1, 7) = 5.24
                    aryTemp1(1, 8) = 1.68
                    aryTemp1(1, 9) = 2.13

                    MeansA = aryTemp1
                Else
                    ' Every strSex value other than "男", including an empty one, uses this second
                    ' table.
                    Dim aryTemp1(,) As Single
                    ReDim aryTemp1(1, cFactorNumber - 1)

                    aryTemp1(0, 0) = 7.37
                    aryTemp1(0, 1) = 9.83
                    aryTemp1(0, 2) = 8.07
                    aryTemp1(0, 3) = 6.23
                    aryTemp1(0, 4) = 7.23
                    aryTemp1(0, 5) = 6.41
                    aryTemp1(0, 6) = 6.67
                    aryTemp1(0, 7) = 3.82
                    aryTemp1(0, 8) = 2.73
                    aryTemp1(0, 9) = 2.65

                    aryTemp1(1, 0) = 4.08
                    aryTemp1(1, 1) = 3.84
                    aryTemp1(1, 2) = 4.44
                    aryTemp1(1, 3) = 3.4
                    aryTemp1(1, 4) = 3.61
                    aryTemp1(1, 5) = 3.8
                    aryTemp1(1, 6) = 3.65
                    aryTemp1(1, 7) = 5.06
                    aryTemp1(1, 8) = 1.66
                    aryTemp1(1, 9) = 1.93

                    '女表
                    MeansA = aryTemp1
                End If

                For m = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
                    ' Example with the first table, factor 0 and a raw score of 10: (10 - 6.56) /
                    ' 4.02 = 0.856. That gives 50 + 8.56 = 58.56, which CInt rounds to 59.
                    vFactorA(m, 1) = CInt(50 + 10 * (vFactorA(m, 0) - MeansA(0, m)) / MeansA(1, m))
                Next m


                For m = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
                    ' A standard score of 70 or more gets "**" and 60 to 69 gets "*". Below 60 the
                    ' entry stays Nothing from the ReDim.
                    If vFactorA(m, 1) >= 70 Then
                        vAppraiseA(m) = "**"
                    ElseIf vFactorA(m, 1) >= 60 Then
                        vAppraiseA(m) = "*"
                    End If
                Next m

                '职业意见处理
                Dim aracRating(,) As String
                ' Row is the factor and columns hold descending thresholds; the trailing 0 in each
                ' row acts as the floor. The values are stored as strings because the array is
                ' String, and CInt converts them back for the comparison.
                ReDim aracRating(cFactorNumber - 1, 4)

                aracRating(0, 0) = 81
                aracRating(0, 1) = 71
                aracRating(0, 2) = 61
                aracRating(0, 3) = 41
                aracRating(0, 4) = 0

                aracRating(1, 0) = 70
                aracRating(1, 1) = 60
                aracRating(1, 2) = 51
                aracRating(1, 3) = 0
                aracRating(1, 4) = 0

                aracRating(2, 0) = 70
                aracRating(2, 1) = 60
                aracRating(2, 2) = 51
                aracRating(2, 3) = 0
                aracRating(2, 4) = 0

                aracRating(3, 0) = 70
                aracRating(3, 1) = 60
                aracRating(3, 2) = 51
                aracRating(3, 3) = 0
                aracRating(3, 4) = 0

                aracRating(4, 0) = 70
                aracRating(4, 1) = 60
                aracRating(4, 2) = 51
                aracRating(4, 3) = 0
                aracRating(4, 4) = 0


                aracRating(5, 0) = 70
                aracRating(5, 1) = 60
                aracRating(5, 2) = 51
                aracRating(5, 3) = 0
                aracRating(5, 4) = 0

                aracRating(6, 0) = 70
                aracRating(6, 1) = 60
                aracRating(6, 2) = 51
                aracRating(6, 3) = 0
                aracRating(6, 4) = 0


                aracRating(7, 0) = 63
                aracRating(7, 1) = 51
                aracRating(7, 2) = 0
                aracRating(7, 3) = 0
                aracRating(7, 4) = 0


                aracRating(8, 0) = 71
                aracRating(8, 1) = 61
                aracRating(8, 2) = 0
                aracRating(8, 3) = 0
                aracRating(8, 4) = 0


                aracRating(9, 0) = 90
                aracRating(9, 1) = 71
                aracRating(9, 2) = 61
                aracRating(9, 3) = 0
                aracRating(9, 4) = 0

                For m = aracRating.GetLowerBound(0) To aracRating.GetUpperBound(0)
                    For n = aracRating.GetLowerBound(1) To aracRating.GetUpperBound(1)
                        ' Because the thresholds descend, the first one met wins. For example,
                        ' factor 0 with a score of 65 fails 81 and 71 and meets 61 at n = 2,
                        ' giving "11.1.3". A score below every threshold leaves the entry Nothing.
                        If vFactorA(m, 1) >= CInt(aracRating(m, n)) Then
                            vDoctorIdeaA(m) = "11." & (m + 1).ToString & "." & (n + 1).ToString
                            Exit For
                        End If
                    Next n
                Next m

                Dim YerciA() As Single  '总耶基分数
                ' Only the first seven factors (0 to 6) take part in the pair check. NumberA holds
                ' their 1-based factor numbers and is reordered along with the scores.
                ReDim YerciA(6)
                Dim NumberA() As Integer   '顺序排列
                ReDim NumberA(6)
                NumberA(0) = 1
                NumberA(1) = 2
                NumberA(2) = 3
                NumberA(3) = 4
                NumberA(4) = 5
                NumberA(5) = 6
                NumberA(6) = 7

                Dim sMostRating As String = ""  '第10种情况控制

                For m = YerciA.GetLowerBound(0) To YerciA.GetUpperBound(0)
                    YerciA(m) = vFactorA(m, 1)
                    If YerciA(m) >= 60 Then
                        ' The bonus is (6 - m) / 100: 0.06 for factor 0 down to 0 for factor 6.
                        ' Standard scores are whole numbers, so it only breaks ties. When factors
                        ' 1 and 4 both score 65, they become 65.06 and 65.03.
                        YerciA(m) = YerciA(m) + (6 - m) / 100
                    End If
                Next m

                ' Array.Sort(keys, items) sorts ascending and moves NumberA in step, so positions
                ' 5 and 6 end up holding the two highest scores and their factor numbers. Without
                ' the bonus, tied scores of 60 or more would sort in no defined order.
                Array.Sort(YerciA, NumberA)


                ' The 21 entries are every pair of distinct digits 1 to 7, smaller digit first.
                ' Any two top factors therefore match exactly one entry, whose index plus 1
                ' becomes the code suffix.
                Dim ExclusiveA(20) As Integer  '完全排斥
                ExclusiveA(0) = 12
                ExclusiveA(1) = 13
                ExclusiveA(2) = 14
                ExclusiveA(3) = 15
                ExclusiveA(4) = 16
                ExclusiveA(5) = 17
                ExclusiveA(6) = 23
                ExclusiveA(7) = 24
                ExclusiveA(8) = 25
                ExclusiveA(9) = 26
                ExclusiveA(10) = 27
                ExclusiveA(11) = 34
                ExclusiveA(12) = 35
                ExclusiveA(13) = 36
                ExclusiveA(14) = 37
                ExclusiveA(15) = 45
                ExclusiveA(16) = 46
                ExclusiveA(17) = 47
                ExclusiveA(18) = 56
                ExclusiveA(19) = 57
                ExclusiveA(20) = 67

                ' After the ascending sort YerciA(6) is never below YerciA(5), so the test really
                ' asks whether the second-highest score reaches 60.
                If YerciA(5) >= 60 And YerciA(6) >= 60 Then
                    If NumberA(5) > NumberA(6) Then
                        ' The smaller factor number goes first to match the ExclusiveA order. For
                        ' example, top factors 5 and 2 form "25", which is ExclusiveA(8), so the
                        ' code is "11.11.9".
                        sMostRating = NumberA(6).ToString & NumberA(5).ToString
                    Else
                        sMostRating = NumberA(5).ToString & NumberA(6).ToString
                    End If
                    For m = ExclusiveA.GetLowerBound(0) To ExclusiveA.GetUpperBound(0)
                        If CInt(sMostRating) = ExclusiveA(m) Then
                            vDoctorIdeaA(10) = "11.11." & (m + 1).ToString
                            Exit For

                        End If

                    Next

                    ' With the combined code set, the single-factor codes for those two factors
                    ' are blanked, so only the pair code describes them.
                    vDoctorIdeaA(NumberA(5) - 1) = ""
                    vDoctorIdeaA(NumberA(6) - 1) = "" '全部
                End If

                bln = True

            End If

            If bln = False Then Return False

        Catch ex As Exception
            Return False
        End Try

        Return bln


    End Function

    ''' <summary>
    ''' 得到SCL-90结果
    ''' </summary>
    ''' <param name="vInfo">客户信息临时字符串</param>
    ''' <param name="vAnswer">答案</param>
    ''' <param name="vFactorA">FACTOR</param>
    ''' <param name="vAppraiseA">评价，是心理问题和不是心理问题的判断取值，一个*号,一个**号</param>
    ''' <param name="vDoctorIdeaA">医生的解释,9个因子+附加部分5个严重指数=14</param>
    ''' <returns>boolean</returns>
    ''' <remarks>第五行是严重指数</remarks>
    Public Function GetScl90FactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactorA(,) As Single, ByRef vAppraiseA() As String, ByRef vDoctorIdeaA() As String) As Boolean

        Dim bln As Boolean = False

        Const cFactorNumber = 14    '因子数目

        Try
            Dim Flag As Boolean
            Dim m, n As Integer



            ' Each array has 15 rows (0 to 14). Rows 0 to 4 hold whole-test indices in column 0,
            ' and rows 5 to 14 hold the ten item groups. Column 1 of rows 0 to 4, and the
            ' appraisal and code entries 0 to 4, are never written.
            ReDim vAppraiseA(cFactorNumber)
            ReDim vDoctorIdeaA(cFactorNumber)
            ReDim vFactorA(cFactorNumber, 1)

            For m = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
                For n = vFactorA.GetLowerBound(1) To vFactorA.GetUpperBound(1)
                    vFactorA(m, n) = 0
                Next n
            Next m

            Flag = SplitClientInfo(vInfo)

            If Flag Then
                Dim AnswerA() As String
                AnswerA = Split(vAnswer, g_AnswerSplitChar)
                ' Exit Function leaves the default return value False, so any count other than 90
                ' fails.
                If AnswerA.Length <> 90 Then Exit Function

                Dim ExponentA() As String

                ' Together the ten groups list each item from 1 to 90 exactly once. Row 0
                ' therefore ends as the sum of all answers, and row 2 as the count of answers
                ' equal to 1.
                Dim exponent(9) As String

                exponent(0) = "1,4,12,27,40,42,48,49,52,53,56,58"
                exponent(1) = "3,9,10,28,38,45,46,51,55,65"
                exponent(2) = "6,21,34,36,37,41,61,69,73"
                exponent(3) = "5,14,15,20,22,26,29,30,31,32,54,71,79"
                exponent(4) = "2,17,23,33,39,57,72,78,80,86"
                exponent(5) = "11,24,63,67,74,81"
                exponent(6) = "13,25,47,50,70,75,82"
                exponent(7) = "8,18,43,68,76,83"
                exponent(8) = "7,16,35,62,77,84,85,87,88,90"
                exponent(9) = "19,44,59,60,64,66,89"

                For m = exponent.GetLowerBound(0) To exponent.GetUpperBound(0)
                    ExponentA = Split(exponent(m), ",")
                    For n = ExponentA.GetLowerBound(0) To ExponentA.GetUpperBound(0)
                        ' Column 0 of row m+5 sums the group's answers, while row 2 counts the
                        ' answers equal to 1 across all groups.
                        vFactorA(m + 5, 0) = vFactorA(m + 5, 0) + CInt(AnswerA(CInt(ExponentA(n)) - 1))
                        If CInt(AnswerA(CInt(ExponentA(n)) - 1)) = 1 Then vFactorA(2, 0) = vFactorA(2, 0) + 1
                    Next n
                    ' Column 1 is the group mean rounded to two places. For example, group 5 has
                    ' six items, so a sum of 15 gives 2.5.
                    vFactorA(m + 5, 1) = CSng(Math.Round(vFactorA(m + 5, 0) / (ExponentA.GetUpperBound(0) + 1), 2))
                    vFactorA(0, 0) = vFactorA(0, 0) + vFactorA(m + 5, 0)
                Next m

                '计算5个严重指数
                vFactorA(1, 0) = CSng(Math.Round(vFactorA(0, 0) / 90, 2))
                ' Row 1 is the mean of all 90 answers and row 3 counts the answers other than 1.
                ' Row 4 is the mean of those other answers, since each answer of 1 adds exactly 1
                ' to the total. Example: 80 answers of 1 and 10 of 3 give a total of 110. That
                ' makes row 1 = 1.22, row 2 = 80, row 3 = 10 and row 4 = (110 - 80) / 10 = 3.
                vFactorA(3, 0) = 90 - vFactorA(2, 0)
                ' When all 90 answers are 1, row 3 is 0; row 4 is set to 1 instead of dividing by
                ' zero.
                If vFactorA(3, 0) > 0 Then
                    vFactorA(4, 0) = CSng(Math.Round((vFactorA(0, 0) - vFactorA(2, 0)) / vFactorA(3, 0), 2))
                Else
                    vFactorA(4, 0) = 1
                End If

                '处理vAppraiseA()

                Dim AppraiseA() As String
                AppraiseA = New String() {"无", "轻", "中", "重", "极重"}

                Dim RankingA() As Single
                ' The n-th label is used when the group mean is below RankingA(n). A mean of 4.5
                ' or more keeps the last label and a suffix of 5.
                RankingA = New Single() {1.5, 2.5, 3.5, 4.5}

                For m = 0 To 9
                    vAppraiseA(m + 5) = AppraiseA(AppraiseA.GetUpperBound(0))
                    vDoctorIdeaA(m + 5) = "12." & (m + 1).ToString & ".5"
                    For n = RankingA.GetLowerBound(0) To RankingA.GetUpperBound(0)
                        ' Example: a mean of 2.5 fails 1.5 and 2.5 and passes 3.5 at n = 2. The
                        ' group gets "中" and the code "12.(m+1).3".
                        If vFactorA(m + 5, 1) < RankingA(n) Then
                            vAppraiseA(m + 5) = AppraiseA(n)
                            vDoctorIdeaA(m + 5) = "12." & (m + 1).ToString & "." & (n + 1).ToString
                            Exit For
                        End If
                    Next n
                Next m

                bln = True

            End If

            If bln = False Then Exit Function

        Catch ex As Exception
            Return False
        End Try

        Return bln
    End Function

    '计算UPI结果，应该包括两类（一类是有问题的判断，一类是判断有几个问题）
    Public Function GetUpiFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactor As Integer, ByRef vAppraiseA() As String) As Boolean
        Dim bln As Boolean = False


        Try
            Dim Flag As Boolean

            Dim m As Integer

            '是否是敏感选项
            Dim SensitiveProblem As Integer = 0

            '辅助题目的选择

            Dim OtherChoseA() As Integer
            Dim AnswerOtherA() As String

            ' Entry 0 receives the result class. Entries 1 to 7 receive one message per item in
            ' OtherChoseA order, and items not answered 2 leave their entry Nothing.
            ReDim vAppraiseA(7)
            vFactor = 0   '因子

            Flag = False

            '分析数据
            Dim AnswerA() As String
            ' Segment 0 holds the item answers and segment 1 a comma-separated list; segment 2 is
            ' only tested for being non-empty. Once client info passes, both later segments are
            ' always read, so fewer than three segments throws and the Catch returns False.
            AnswerA = Split(vAnswer, g_AnswerSpecialSplitChar)

            '前二十五题
            If SplitClientInfo(vInfo) Then
                Dim ItemAnswerA() As String
                ItemAnswerA = Split(AnswerA(0), g_AnswerSplitChar)
                ' Any count other than 63 exits with the default False.
                If ItemAnswerA.Length <> 63 Then Exit Function

                '判断是否为第一类结果
                For m = ItemAnswerA.GetLowerBound(0) To ItemAnswerA.GetUpperBound(0)
                    ' Selection uses the 1-based item number. Items 5, 20, 35 and 50 are ignored,
                    ' and items 61 to 63 answered 2 feed SensitiveProblem. Each of the other 56
                    ' items answered 2 adds 1 to vFactor.
                    Select Case m + 1
                        Case 5, 20, 35, 50
                            '不计入因子分数
                        Case 61, 62, 63  '辅助问题在最后经过单独处理
                            If CInt(ItemAnswerA(m)) = 2 Then
                                SensitiveProblem = SensitiveProblem + 1
                            End If
                        Case Else
                            If CInt(ItemAnswerA(m)) = 2 Then
                                vFactor = vFactor + 1
                            End If
                    End Select
                Next

                '最后三种类型是辅助问题
                If AnswerA(1).Length > 0 Then
                    Dim MultiChoseA() As String
                    MultiChoseA = Split(AnswerA(1), ",")

                    ' When the ASCII comma gives one part or fewer, the list is split again on the
                    ' full-width comma. A one-entry list such as "8" just stays a single part.
                    If MultiChoseA.Length <= 1 Then
                        MultiChoseA = Split(AnswerA(1), "，")
                    End If

                    For m = MultiChoseA.GetLowerBound(0) To MultiChoseA.GetUpperBound(0)
                        ' This is an exact string match, so an entry with surrounding spaces does
                        ' not set Flag.
                        Select Case MultiChoseA(m)
                            Case "8", "16", "25", "26"
                                Flag = True
                                Exit For
                        End Select
                    Next
                End If

                ' VB Or does not short-circuit, so every item here is converted even after a
                ' match, and one non-numeric item fails the call. ItemAnswerA(24) is item 25. The first
                ' class is tested before the second.
                If vFactor >= 25 Or CInt(ItemAnswerA(24)) = 2 Or SensitiveProblem >= 2 Or _
                    Flag = True Or AnswerA(2).Length > 0 Then
                    ' The first class applies when any of these hold: at least 25 counted items,
                    ' item 25 answered 2, two or more of items 61 to 63 answered 2, a list entry
                    ' of 8, 16, 25 or 26, or a non-empty third segment.
                    vAppraiseA(0) = "第一类结果：有明显的心理问题,请尽快到咨询机构面谈！"

                ElseIf vFactor >= 20 Or SensitiveProblem >= 1 Or _
                    CInt(ItemAnswerA(7)) = 2 Or CInt(ItemAnswerA(15)) = 2 Or CInt(ItemAnswerA(25)) = 2 Then
                    ' Indexes 7, 15 and 25 are items 8, 16 and 26. Example: vFactor = 22 with none
                    ' of the first-class conditions lands here.
                    vAppraiseA(0) = "第二类结果：可能有心理问题,应该引起关注！"

                Else
                    vAppraiseA(0) = "第三类结果：心理健康！"

                End If


                ' These arrays are parallel. OtherChoseA(m) is a 1-based item number, and when
                ' that item is answered 2, AnswerOtherA(m) goes to vAppraiseA(m + 1). Items 61 to
                ' 63 are indexes 60 to 62 of the 63 answers.
                OtherChoseA = New Integer() {25, 8, 16, 26, 61, 62, 63}
                AnswerOtherA = New String() {"第二十五题做肯定回答：想轻生。", _
                    "第八题做肯定回答：自己的过去和家庭是不幸的。", _
                    "第十六题做肯定回答：常常失眠。", _
                    "第二十六题做肯定回答：对任何事情都没有兴趣。", _
                    "辅助题第一题做肯定回答：至今为止，感到在自身健康方面有问题。", _
                    "辅助题第二题做肯定回答：曾经觉得心理卫生方面有问题。", _
                    "辅助题第三题做肯定回答：至今为止，曾经接受过心理卫生的咨询和治疗。"}

                For m = OtherChoseA.GetLowerBound(0) To OtherChoseA.GetUpperBound(0)
                    If CInt(ItemAnswerA(OtherChoseA(m) - 1)) = 2 Then
                        vAppraiseA(m + 1) = AnswerOtherA(m)
                    End If
                Next

                bln = True
            End If


            If bln = False Then Exit Try

        Catch ex As Exception
            Return False
        End Try

        Return bln
    End Function

#End Region

End Class
