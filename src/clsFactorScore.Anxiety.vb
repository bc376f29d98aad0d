' Scores several questionnaires from a client info string and an answer string whose answers are
' separated by g_AnswerSplitChar. Every function follows the same path: it resets its outputs,
' continues only if SplitClientInfo accepts vInfo, splits the answers and requires an exact answer
' count. It then turns each answer into item points through fixed item and score tables and sums
' them into a total or subscales. Finally it picks an appraisal text and/or a guidance code from
' ascending thresholds, returning True. Any exception, such as a non-numeric answer or an answer
' outside the score table, is caught and returns False, possibly leaving outputs partly filled.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class clsFactorScore

    '******************************************************************************************
    'Description:焦虑自评量表(SAS)因子分
    'Input:      vInfo---客户信息
    '            vAnswer---答案
    '            vAppraise---因子分评析
    '            vDoctorIdea---医师指导项
    'Output:     vFactor---因子分
    'Midified:   Date:2004.2.20
    '******************************************************************************************
    Public Function GetStai1FactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactor As Integer, ByRef vAppraise As String, ByRef vDoctorIdea As String) As Boolean
        Dim ret As Boolean = False
        Dim i, j As Integer

        ' Item numbers are 1-based. Row 0 lists items scored directly and row 1 lists items scored
        ' in reverse, so the row index also selects the matching row of MyScoreArr.
        Dim MyFactorArr(,) As Integer = {{3, 4, 6, 7, 9, 12, 13, 14, 17, 18}, {1, 2, 5, 8, 10, 11, 15, 16, 19, 20}}
        ' Maps an answer of 1 to 4 to its points, with the answer minus one as the column. Row 0
        ' gives a→a and row 1 gives a→5-a, so the 20 items total between 20 and 80.
        Dim MyScoreArr(,) As Integer = {{1, 2, 3, 4}, {4, 3, 2, 1}}
        Dim MySplit() As String

        Dim MyCheckScoreArr() As Integer
        Dim MyCheckAppraiseStrArr() As String
        Try
            vFactor = 0
            ' When SplitClientInfo returns False, nothing else runs: vAppraise and vDoctorIdea
            ' keep their incoming values, vFactor stays 0 and the function returns False.
            If SplitClientInfo(vInfo) = True Then
                'Split答案
                MySplit = VB.Split(vAnswer, g_AnswerSplitChar)

                ' Any other answer count, including an empty string that splits into one element,
                ' skips scoring and leaves the result False.
                If MySplit.Length = 20 Then
                    For i = MyFactorArr.GetLowerBound(0) To MyFactorArr.GetUpperBound(0)
                        For j = MyFactorArr.GetLowerBound(1) To MyFactorArr.GetUpperBound(1)
                            ' Example with every answer 1: the ten direct items give 10×1 and the
                            ' ten reverse items give 10×4, so vFactor is 50. An answer of 0 or 5
                            ' indexes outside MyScoreArr and throws, which the Catch turns into
                            ' False.
                            vFactor = vFactor + MyScoreArr(i, CInt(MySplit(MyFactorArr(i, j) - 1)) - 1)
                        Next
                    Next

                    MyCheckScoreArr = New Integer() {49, 59, 69}
                    MyCheckAppraiseStrArr = New String() {"目前无焦虑状态", "目前处于（轻度）焦虑状态", "目前处于（中度）焦虑状态", "目前处于（重度）焦虑状态"}
                    ' The last appraisal is preset and code "23.1.4" goes with it, so a total
                    ' above the highest threshold (69) falls into the top band without a loop
                    ' match.
                    vAppraise = MyCheckAppraiseStrArr(MyCheckAppraiseStrArr.GetUpperBound(0))

                    vDoctorIdea = "23.1.4"

                    For i = MyCheckScoreArr.GetLowerBound(0) To MyCheckScoreArr.GetUpperBound(0)
                        ' Thresholds are ascending and Exit For keeps the first one the total does
                        ' not exceed. Example: 50 is not ≤49 but is ≤59, so i=1 gives the second
                        ' text and "23.1.2".
                        If (vFactor <= MyCheckScoreArr(i)) Then
                            vAppraise = MyCheckAppraiseStrArr(i)
                            vDoctorIdea = "23.1." & (i + 1).ToString
                            Exit For
                        End If
                    Next

                    ret = True
                End If
            End If

            If ret = False Then
            End If

            '返回
            GetStai1FactorScore = ret
        Catch ex As Exception
            ' The exception is dropped. vFactor may already hold a partial sum, and vAppraise and
            ' vDoctorIdea may be unchanged or set.
            GetStai1FactorScore = False
        End Try
    End Function


    Public Function GetStai2FactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactor As Integer, ByRef vAppraise As String, ByRef vDoctorIdea As String) As Boolean
        Dim ret As Boolean = False
        Dim i, j As Integer

        ' Same scheme as GetStai1FactorScore, but with a different split of the 20 items into
        ' direct (row 0) and reversed (row 1).
        Dim MyFactorArr(,) As Integer = {{2, 5, 8, 9, 11, 12, 15, 17, 18, 20}, {1, 3, 4, 6, 7, 10, 13, 14, 16, 19}}
        Dim MyScoreArr(,) As Integer = {{1, 2, 3, 4}, {4, 3, 2, 1}}
        Dim MySplit() As String

        Dim MyCheckScoreArr() As Integer
        Dim MyCheckAppraiseStrArr() As String
        Try
            vFactor = 0
            If SplitClientInfo(vInfo) = True Then
                'Split答案
                MySplit = VB.Split(vAnswer, g_AnswerSplitChar)

                If MySplit.Length = 20 Then
                    For i = MyFactorArr.GetLowerBound(0) To MyFactorArr.GetUpperBound(0)
                        For j = MyFactorArr.GetLowerBound(1) To MyFactorArr.GetUpperBound(1)
                            ' Example with every answer 2: ten direct items give 10×2 and ten
                            ' reversed items give 10×3, for a total of 50, which the band loop
                            ' places at "24.1.2".
                            vFactor = vFactor + MyScoreArr(i, CInt(MySplit(MyFactorArr(i, j) - 1)) - 1)
                        Next
                    Next

                    MyCheckScoreArr = New Integer() {49, 59, 69}
                    MyCheckAppraiseStrArr = New String() {"通常无焦虑特质", "通常有（轻度）焦虑特质", "通常有（中度）焦虑特质", "通常有（重度）焦虑特质"}
                    vAppraise = MyCheckAppraiseStrArr(MyCheckAppraiseStrArr.GetUpperBound(0))

                    ' Preset for the top band. The loop below replaces it only when the total is
                    ' at most 69, producing codes "24.1.1" to "24.1.3".
                    vDoctorIdea = "24.1.4"

                    For i = MyCheckScoreArr.GetLowerBound(0) To MyCheckScoreArr.GetUpperBound(0)
                        If (vFactor <= MyCheckScoreArr(i)) Then
                            vAppraise = MyCheckAppraiseStrArr(i)
                            vDoctorIdea = "24.1." & (i + 1).ToString
                            Exit For
                        End If
                    Next

                    ret = True
                End If
            End If

            If ret = False Then
            End If

            '返回
            GetStai2FactorScore = ret
        Catch ex As Exception
            GetStai2FactorScore = False
        End Try
    End Function

    '******************************************************************************************
    'Description:汉密尔顿焦虑量表(HAMA)因子分
    'Input:      vInfo---客户信息
    '            vAnswer---答案
    '            vAppraise---因子分评析
    '            vDoctorIdea---医师指导项
    'Output:     vFactorA---因子分
    'Midified:   Date:2004.1.28
    '******************************************************************************************
    Public Function GetHamaFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactorA() As Integer, ByRef vAppraise As String, ByRef vDoctorIdea As String) As Boolean
        Dim ret As Boolean = False
        Dim i, j As Integer

        ' Row 0 (items 7 to 13) feeds vFactorA(1) and row 1 (items 1 to 6 and 14) feeds
        ' vFactorA(2). vFactorA(0) becomes their sum.
        Dim MyFactorArr(,) As Integer = {{7, 8, 9, 10, 11, 12, 13}, {1, 2, 3, 4, 5, 6, 14}}
        Dim MySplit() As String

        Dim MyCheckScoreArr() As Integer
        Dim MyCheckAppraiseStrArr() As String
        Try
            '初始化因子分
            ReDim vFactorA(2)
            ' ReDim gives the caller a new three-element array whatever was passed in. Index 0 is
            ' the total and indexes 1 and 2 are the two subscales.
            For i = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
                vFactorA(i) = 0
            Next

            If SplitClientInfo(vInfo) = True Then
                'Split答案
                MySplit = VB.Split(vAnswer, g_AnswerSplitChar)

                If MySplit.Length = 14 Then
                    For i = MyFactorArr.GetLowerBound(0) To MyFactorArr.GetUpperBound(0)
                        For j = MyFactorArr.GetLowerBound(1) To MyFactorArr.GetUpperBound(1)
                            ' Each item scores its answer minus one, so an answer of 1 adds
                            ' nothing. There is no upper bound check here, so any integer answer
                            ' is accepted.
                            vFactorA(i + 1) = vFactorA(i + 1) + (CInt(MySplit(MyFactorArr(i, j) - 1)) - 1)
                        Next
                        ' Added only after a row's inner loop finishes, so the total receives each
                        ' completed subscale exactly once.
                        vFactorA(0) = vFactorA(0) + vFactorA(i + 1)
                    Next

                    ' Four ascending thresholds give five bands, codes "25.1.1" to "25.1.5".
                    ' Example with every answer 2: each subscale is 7, the total is 14, and it
                    ' first fits ≤20, so the code is "25.1.3".
                    MyCheckScoreArr = New Integer() {6, 13, 20, 28}
                    MyCheckAppraiseStrArr = New String() {"没有焦虑症状", "可能有焦虑症状", "肯定有焦虑症状", "可能有明显焦虑症状", "可能有严重焦虑症状"}
                    vAppraise = MyCheckAppraiseStrArr(MyCheckAppraiseStrArr.GetUpperBound(0))

                    vDoctorIdea = "25.1.5"

                    For i = MyCheckScoreArr.GetLowerBound(0) To MyCheckScoreArr.GetUpperBound(0)
                        If (vFactorA(0) <= MyCheckScoreArr(i)) Then
                            vAppraise = MyCheckAppraiseStrArr(i)
                            vDoctorIdea = "25.1." & (i + 1).ToString
                            Exit For
                        End If
                    Next

                    ret = True
                End If
            End If

            If ret = False Then
            End If

            '返回
            GetHamaFactorScore = ret
        Catch ex As Exception
            GetHamaFactorScore = False
        End Try
    End Function

    '******************************************************************************************
    'Description:贝克焦虑问卷因子分
    'Input:      vInfo---客户信息
    '            vAnswer---答案
    '            vAppraise---因子分评析
    '            vDoctorIdea---医师指导项
    'Output:     vFactorA---因子分
    'Midified:   Date:2005.1.17
    '******************************************************************************************
    Public Function GetBaiFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactorA(,) As Single, ByRef vAppraise As String, ByRef vDoctorIdea As String) As Boolean
        Dim ret As Boolean = False
        Dim i, j As Integer

        Dim MySplit() As String

        Try
            '初始化因子分
            ReDim vFactorA(0, 1)
            ' Index (0,0) holds the raw sum and (0,1) holds the scaled score. Both start at zero
            ' so a rejected input returns zeros.
            For i = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
                For j = vFactorA.GetLowerBound(1) To vFactorA.GetUpperBound(1)
                    vFactorA(i, j) = 0
                Next
            Next

            If SplitClientInfo(vInfo) = True Then
                'Split答案
                MySplit = VB.Split(vAnswer, g_AnswerSplitChar)

                ' All 21 answers count equally and are summed as given, with no minus one and no
                ' range check.
                If MySplit.Length = 21 Then
                    For i = MySplit.GetLowerBound(0) To MySplit.GetUpperBound(0)
                        vFactorA(0, 0) = vFactorA(0, 0) + CInt(MySplit(i))
                    Next

                    ' The raw sum is scaled by 1.19 and rounded to two decimals. Example: a raw 37
                    ' gives 44.03 and a raw 38 gives 45.22.
                    vFactorA(0, 1) = Math.Round(vFactorA(0, 0) * 1.19, 2)

                    ' The split uses the scaled score, not the raw sum, so 37 stays in the first
                    ' band ("26.1.1") and 38 moves to "26.1.2".
                    If vFactorA(0, 1) < 45 Then
                        vAppraise = "无焦虑症状"
                        vDoctorIdea = "26.1.1"
                    Else
                        vAppraise = "有焦虑症状"
                        vDoctorIdea = "26.1.2"
                    End If

                    ret = True
                End If
            End If

            If ret = False Then
            End If

            '返回
            GetBaiFactorScore = ret
        Catch ex As Exception
            GetBaiFactorScore = False
        End Try
    End Function

    ''' <summary>
    ''' Scores 48 answers taken as 24 consecutive pairs and sets only an appraisal text; there is no
    ''' guidance code output. vFactorA holds the first-of-pair sum, the second-of-pair sum and their
    ''' total.
    ''' </summary>
    Public Function GetLsasFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactorA() As Integer, ByRef vAppraise As String) As Boolean
        Dim ret As Boolean = False
        Dim i As Integer

        Dim MySplit() As String

        Dim MyCheckScoreArr() As Integer
        Dim MyCheckAppraiseStrArr() As String
        Try
            '初始化因子分
            ReDim vFactorA(2)
            For i = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
                vFactorA(i) = 0
            Next

            If SplitClientInfo(vInfo) = True Then
                'Split答案
                MySplit = VB.Split(vAnswer, g_AnswerSplitChar)

                If MySplit.Length = 48 Then
                    ' Stepping by 2 from index 0 reads pairs (0,1), (2,3) and so on to (46,47).
                    ' The exact count of 48 above keeps i+1 in range.
                    For i = MySplit.GetLowerBound(0) To MySplit.GetUpperBound(0) Step 2
                        ' Each answer scores minus one, so an answer of 1 counts zero.
                        vFactorA(0) = vFactorA(0) + (CInt(MySplit(i)) - 1)
                        vFactorA(1) = vFactorA(1) + (CInt(MySplit(i + 1)) - 1)
                    Next
                    ' Example with every answer 2: each half is 24, the total is 48, and since 48
                    ' ≤ 49 the second appraisal text is chosen.
                    vFactorA(2) = vFactorA(0) + vFactorA(1)

                    MyCheckScoreArr = New Integer() {26, 49}
                    MyCheckAppraiseStrArr = New String() {"正常", "有社交焦虑", "有较严重的社交焦虑障碍"}
                    vAppraise = MyCheckAppraiseStrArr(MyCheckAppraiseStrArr.GetUpperBound(0))

                    For i = MyCheckScoreArr.GetLowerBound(0) To MyCheckScoreArr.GetUpperBound(0)
                        If (vFactorA(2) <= MyCheckScoreArr(i)) Then
                            vAppraise = MyCheckAppraiseStrArr(i)
                            Exit For
                        End If
                    Next

                    ret = True
                End If
            End If

            If ret = False Then
            End If

            '返回
            GetLsasFactorScore = ret
        Catch ex As Exception
            GetLsasFactorScore = False
        End Try
    End Function

    '******************************************************************************************
    'Description:负性评价恐惧量表(FNE)因子分
    'Input:      vInfo---客户信息
    '            vAnswer---答案
    '            vAppraise---因子分评析
    '            vDoctorIdea---医师指导项
    'Output:     vFactor---因子分
    'Midified:   Date:2004.1.27
    '******************************************************************************************
    Public Function GetFneFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactor As Integer, ByRef vAppraise As String, ByRef vDoctorIdea As String) As Boolean
        Dim ret As Boolean = False
        Dim i, j As Integer

        ' Item numbers are kept as comma lists and split per row. Row 0 items score directly and
        ' row 1 items score reversed through MyScoreArr.
        Dim MyFactorArr() As String = {"1,3,5,6,8,9,11,12", "2,4,7,10"}
        ' Answers of 1 to 5 map to a in row 0 and to 6-a in row 1, so the 12 items total between
        ' 12 and 60.
        Dim MyScoreArr(,) As Integer = {{1, 2, 3, 4, 5}, {5, 4, 3, 2, 1}}
        Dim MySplit(), MyItemArr() As String

        Dim MyCheckScoreArr() As Integer
        Dim MyCheckAppraiseStrArr() As String
        Try
            vFactor = 0
            If SplitClientInfo(vInfo) = True Then
                'Split答案
                MySplit = VB.Split(vAnswer, g_AnswerSplitChar)

                If MySplit.Length = 12 Then
                    For i = MyFactorArr.GetLowerBound(0) To MyFactorArr.GetUpperBound(0)
                        MyItemArr = VB.Split(MyFactorArr(i), ",")
                        For j = MyItemArr.GetLowerBound(0) To MyItemArr.GetUpperBound(0)
                            ' Example with every answer 5: the eight direct items give 40 and the
                            ' four reversed items give 4, for a total of 44. That meets the second
                            ' threshold, giving "28.1.2".
                            vFactor = vFactor + MyScoreArr(i, CInt(MySplit(CInt(MyItemArr(j)) - 1)) - 1)
                        Next
                    Next

                    ' A total above 52 keeps the preset top band, "28.1.4".
                    MyCheckScoreArr = New Integer() {36, 44, 52}
                    MyCheckAppraiseStrArr = New String() {"正常范围", "轻度惧怕否定", "中度惧怕否定", "重度惧怕否定"}
                    vAppraise = MyCheckAppraiseStrArr(MyCheckAppraiseStrArr.GetUpperBound(0))

                    vDoctorIdea = "28.1.4"

                    For i = MyCheckScoreArr.GetLowerBound(0) To MyCheckScoreArr.GetUpperBound(0)
                        If (vFactor <= MyCheckScoreArr(i)) Then
                            vAppraise = MyCheckAppraiseStrArr(i)
                            vDoctorIdea = "28.1." & (i + 1).ToString
                            Exit For
                        End If
                    Next
                    ret = True
                End If
            End If
            If ret = False Then
            End If

            '返回
            GetFneFactorScore = ret
        Catch ex As Exception
            GetFneFactorScore = False
        End Try
    End Function

    '******************************************************************************************
    'Description:焦虑害羞问卷因子分
    'Input:      vInfo---客户信息
    '            vAnswer---答案
    '            vAppraise---因子分评析
    '            vDoctorIdea---医师指导项
    'Output:     vFactor---因子分
    'Midified:   Date:2004.1.29
    '******************************************************************************************
    Public Function GetAskFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactorA() As Single, ByRef vDoctorIdeaA() As String) As Boolean
        Dim ret As Boolean = False
        Dim i, j, k As Integer

        ' Column j is subscale j and row i is the answer value (i+1) that earns points for the
        ' listed items. Row 1 lists every item of a subscale, which are items j+1, j+8 and so on
        ' in steps of 7. Rows 0 and 2 list only the items scored for answers 1 and 3.
        Dim MyFactorArr(,) As String = {{"1,29,57,64,71,106,148,155,197,204", "16,23,30,37,51,79,121,128,142,177,205", "3,24,31,38,45,52,59,73,80,101,108,115,129,136,143,150,164,171,178,185,192,199,206", "4,11,18,25,32,39,46,53,60,67,74,81,88,95,102,109,130,137,144,151,158,165,172,179,186,193,200,207", "12,19,33,75,89,96,131,138,180", "13,20,27,34,41,48,55,62,69,76,83,90,97,111,118,125,132,139,146,153,160,174,181,188,195,202,209", "7,14,21,28,35,42,49,56,63,77,84,91,98,105,112,119,126,133,140,154,161,168,175,182,189,196,203"}, {"1,8,15,22,29,36,43,50,57,64,71,78,85,92,99,106,113,120,127,134,141,148,155,162,169,176,183,190,197,204", "2,9,16,23,30,37,44,51,58,65,72,79,86,93,100,107,114,121,128,135,142,149,156,163,170,177,184,191,198,205", "3,10,17,24,31,38,45,52,59,66,73,80,87,94,101,108,115,122,129,136,143,150,157,164,171,178,185,192,199,206", "4,11,18,25,32,39,46,53,60,67,74,81,88,95,102,109,116,123,130,137,144,151,158,165,172,179,186,193,200,207", "5,12,19,26,33,40,47,54,61,68,75,82,89,96,103,110,117,124,131,138,145,152,159,166,173,180,187,194,201,208", "6,13,20,27,34,41,48,55,62,69,76,83,90,97,104,111,118,125,132,139,146,153,160,167,174,181,188,195,202,209", "7,14,21,28,35,42,49,56,63,70,77,84,91,98,105,112,119,126,133,140,147,154,161,168,175,182,189,196,203,210"}, {"8,15,22,36,43,50,78,85,92,99,113,120,127,134,141,162,169,176,183,190", "2,9,44,58,65,72,86,93,100,107,114,135,149,156,163,170,184,191,198", "10,17,66,87,94,122,157", "116,123", "5,26,40,47,54,61,68,82,103,110,117,124,145,152,159,166,173,187,194,201,208", "6,104,167", "70,147,210"}}
        ' Row i gives points only when the answer equals i+1: 1 point for answer 1 in row 0, 0.5
        ' for answer 2 in row 1, and 1 for answer 3 in row 2. Any other pairing scores 0.
        Dim MyScoreArr(,) As Single = {{1, 0, 0}, {0, 0.5, 0}, {0, 0, 1}}
        Dim MySplit(), MyItemArr() As String

        Dim MyCheckScoreArr(,) As Integer

        Try
            ' Seven subscales, each with a code slot. If the input is rejected, the codes stay
            ' Nothing and the scores stay 0.
            ReDim vDoctorIdeaA(6)
            ReDim vFactorA(6)
            For i = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
                vFactorA(i) = 0
            Next
            If SplitClientInfo(vInfo) = True Then
                'Split答案
                MySplit = VB.Split(vAnswer, g_AnswerSplitChar)

                If MySplit.Length = 210 Then
                    For i = MyFactorArr.GetLowerBound(0) To MyFactorArr.GetUpperBound(0)
                        For j = MyFactorArr.GetLowerBound(1) To MyFactorArr.GetUpperBound(1)
                            MyItemArr = VB.Split(MyFactorArr(i, j), ",")
                            For k = MyItemArr.GetLowerBound(0) To MyItemArr.GetUpperBound(0)
                                ' An item listed in several rows is scored once per listing.
                                ' Example: item 8 answered 3 adds 1 through row 2 and 0 through
                                ' row 1; item 1 answered 1 adds 1 through row 0. Any item answered
                                ' 2 adds 0.5.
                                vFactorA(j) = vFactorA(j) + MyScoreArr(i, CInt(MySplit(CInt(MyItemArr(k)) - 1)) - 1)
                            Next
                        Next
                    Next

                    ' Holds four ascending thresholds for each of the seven subscales. Row i is
                    ' compared with vFactorA(i).
                    ReDim MyCheckScoreArr(6, 3)
                    MyCheckScoreArr(0, 0) = 8
                    MyCheckScoreArr(0, 1) = 14
                    MyCheckScoreArr(0, 2) = 21
                    MyCheckScoreArr(0, 3) = 26
                    MyCheckScoreArr(1, 0) = 8
                    MyCheckScoreArr(1, 1) = 14
                    MyCheckScoreArr(1, 2) = 22
                    MyCheckScoreArr(1, 3) = 26
                    MyCheckScoreArr(2, 0) = 7
                    MyCheckScoreArr(2, 1) = 15
                    MyCheckScoreArr(2, 2) = 23
                    MyCheckScoreArr(2, 3) = 28
                    MyCheckScoreArr(3, 0) = 4
                    MyCheckScoreArr(3, 1) = 9
                    MyCheckScoreArr(3, 2) = 15
                    MyCheckScoreArr(3, 3) = 22
                    MyCheckScoreArr(4, 0) = 7
                    MyCheckScoreArr(4, 1) = 14
                    MyCheckScoreArr(4, 2) = 20
                    MyCheckScoreArr(4, 3) = 25
                    MyCheckScoreArr(5, 0) = 3
                    MyCheckScoreArr(5, 1) = 5
                    MyCheckScoreArr(5, 2) = 14
                    MyCheckScoreArr(5, 3) = 20
                    MyCheckScoreArr(6, 0) = 3
                    MyCheckScoreArr(6, 1) = 7
                    MyCheckScoreArr(6, 2) = 14
                    MyCheckScoreArr(6, 3) = 21

                    For i = MyCheckScoreArr.GetLowerBound(0) To MyCheckScoreArr.GetUpperBound(0)
                        ' Preset to band 5 for subscale i+1, which is kept when the score exceeds
                        ' all four of its thresholds.
                        vDoctorIdeaA(i) = "29." & (i + 1).ToString & ".5"
                        For j = MyCheckScoreArr.GetLowerBound(1) To MyCheckScoreArr.GetUpperBound(1)
                            ' The Single score is compared with whole-number thresholds. Example:
                            ' subscale 0 at 14.5 fails ≤8 and ≤14 but passes ≤21, giving "29.1.3".
                            If vFactorA(i) <= MyCheckScoreArr(i, j) Then
                                vDoctorIdeaA(i) = "29." & (i + 1).ToString & "." & (j + 1).ToString
                                Exit For
                            End If
                        Next
                    Next

                    ret = True
                End If
            End If

            If ret = False Then
            End If

            '返回
            GetAskFactorScore = ret
        Catch ex As Exception
            GetAskFactorScore = False
        End Try
    End Function

    '******************************************************************************************
    'Description:自评忧郁量表(SDS)因子分
    'Input:      vInfo---客户信息
    '            vAnswer---答案
    '            vDoctorIdea---医师指导项
    'Output:     vFactor---因子分
    'Midified:   Date:2004.2.17
    '******************************************************************************************
    Public Function GetSadFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactor As Integer, ByRef vDoctorIdea As String) As Boolean
        Dim ret As Boolean = False
        Dim i, j As Integer

        ' Row 0 items earn a point for answer 2 and row 1 items earn a point for answer 1, so the
        ' total counts keyed answers from 0 to 28.
        Dim MyFactorArr(,) As Integer = {{1, 3, 4, 6, 7, 9, 12, 15, 17, 19, 22, 25, 27, 28}, {2, 5, 8, 10, 11, 13, 14, 16, 18, 20, 21, 23, 24, 26}}
        ' Only answers 1 and 2 are valid. A 3 indexes past the two columns and throws, which
        ' returns False.
        Dim MyScoreArr(,) As Integer = {{0, 1}, {1, 0}}
        Dim MySplit() As String

        Dim MyCheckScoreArr() As Integer
        Try
            vFactor = 0
            If SplitClientInfo(vInfo) = True Then
                'Split答案
                MySplit = VB.Split(vAnswer, g_AnswerSplitChar)

                If MySplit.Length = 28 Then
                    For i = MyFactorArr.GetLowerBound(0) To MyFactorArr.GetUpperBound(0)
                        For j = MyFactorArr.GetLowerBound(1) To MyFactorArr.GetUpperBound(1)
                            ' Example with every answer 2: each of the 14 row 0 items adds 1 and
                            ' each row 1 item adds 0, for a total of 14.
                            vFactor = vFactor + MyScoreArr(i, CInt(MySplit(MyFactorArr(i, j) - 1)) - 1)
                        Next
                    Next

                    ' Only a guidance code is produced. Example: 14 fails ≤13 and meets ≤17,
                    ' giving "30.1.2", and totals above 21 keep "30.1.4".
                    MyCheckScoreArr = New Integer() {13, 17, 21}

                    vDoctorIdea = "30.1.4"

                    For i = MyCheckScoreArr.GetLowerBound(0) To MyCheckScoreArr.GetUpperBound(0)
                        If (vFactor <= MyCheckScoreArr(i)) Then
                            vDoctorIdea = "30.1." & (i + 1).ToString
                            Exit For
                        End If
                    Next

                    ret = True
                End If
            End If

            If ret = False Then
            End If

            '返回
            GetSadFactorScore = ret
        Catch ex As Exception
            GetSadFactorScore = False
        End Try
    End Function
End Class
