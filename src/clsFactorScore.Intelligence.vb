' Scores three reasoning tests from a delimited answer string. Each method first needs
' SplitClientInfo(vInfo) to return True, then splits vAnswer on g_AnswerSplitChar and counts
' position-by-position matches against a fixed key. GetRwFactorScore also looks up an IQ and a
' level by the age in m_ClientInfo. GetGroupFactorScore maps its count to an age-banded appraisal
' string. Every method returns True only when the answer count equals its key length, and returns
' False on any exception, such as CInt meeting a non-numeric answer.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class clsFactorScore

    Public Function GetRwFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactorA() As Integer) As Boolean
        '标准型瑞文推理测验（SPM），A、B、C、D、E 五组，每组12题
        Dim arrKey() As Integer = {4, 5, 1, 2, 6, 3, 6, 2, 1, 3, 4, 5, _
                                      2, 6, 1, 2, 1, 3, 5, 6, 4, 3, 4, 5, _
                                      8, 2, 3, 8, 7, 4, 5, 1, 7, 6, 1, 2, _
                                      3, 4, 3, 7, 8, 6, 5, 4, 1, 2, 5, 6, _
                                      7, 6, 8, 2, 1, 5, 1, 6, 3, 2, 4, 5}
        '中国城市常模：各年龄组的起始年龄
        Dim arrAge() As Single = {5.5, 6, 6.5, 7, 7.5, 8, 8.5, 9, 9.5, 10, 10.5, 11, 11.5, 12, 12.5, 13, 13.5, 14, 14.5, 15, 15.5, 16, 16.5, 17, 20, 30, 40, 50, 60, 70}
        ' Raw scores at the 95th, 90th, 75th, 50th, 25th, 10th and 5th percentiles, one row per
        ' age group above.
        Dim arrNorm(,) As Integer = {{34, 29, 25, 16, 13, 12, 9}, {36, 31, 25, 17, 13, 12, 9}, {37, 31, 25, 18, 13, 12, 10}, _
                                     {43, 36, 25, 19, 13, 12, 10}, {44, 38, 31, 21, 15, 13, 10}, {44, 39, 31, 23, 15, 13, 10}, _
                                     {45, 40, 33, 29, 20, 14, 12}, {47, 43, 37, 33, 25, 14, 12}, {50, 47, 39, 35, 27, 17, 13}, _
                                     {50, 48, 42, 35, 27, 17, 13}, {50, 49, 42, 39, 32, 25, 18}, {52, 50, 43, 39, 33, 25, 19}, _
                                     {53, 50, 45, 42, 35, 25, 19}, {53, 52, 47, 42, 37, 27, 21}, {53, 52, 48, 43, 37, 28, 22}, _
                                     {54, 52, 49, 44, 39, 30, 25}, {55, 52, 50, 45, 40, 33, 26}, {55, 53, 50, 46, 42, 35, 30}, _
                                     {55, 53, 50, 47, 43, 36, 32}, {56, 54, 51, 48, 43, 36, 33}, {56, 55, 52, 49, 43, 40, 33}, _
                                     {56, 55, 52, 49, 45, 40, 36}, {57, 55, 52, 50, 45, 40, 36}, {57, 56, 53, 50, 45, 40, 37}, _
                                     {57, 56, 53, 49, 44, 37, 33}, {57, 55, 51, 46, 41, 34, 29}, {56, 54, 49, 43, 37, 29, 25}, _
                                     {54, 52, 47, 40, 33, 25, 22}, {54, 52, 46, 37, 30, 22, 19}, {52, 49, 44, 33, 26, 18, 17}}
        '百分等级对应的智商，最后一个用于低于第5百分位
        Dim arrIQ() As Integer = {125, 119, 110, 100, 90, 81, 75, 70}
        Dim blnOk As Boolean
        Dim i As Integer
        Dim intRow As Integer
        Dim arrAns() As String

        blnOk = False
        Try
            ' 0 total, 1 level, 2 IQ, 3 to 7 the sets A to E.
            ReDim vFactorA(7)

            ' Because vFactorA is reset to eight zeros before this check, rejected client info or
            ' a wrong answer count returns False with every slot zero.
            If SplitClientInfo(vInfo) Then
                arrAns = Split(vAnswer, g_AnswerSplitChar)

                If arrAns.Length = 60 Then

                    For i = arrAns.GetLowerBound(0) To arrAns.GetUpperBound(0)
                        ' CInt throws on a non-numeric answer, which lands in the Catch and
                        ' returns False with any counts made so far left in vFactorA.
                        If CInt(arrAns(i)) = arrKey(i) Then
                            vFactorA(0) = vFactorA(0) + 1
                            ' Integer division maps twelve consecutive answers to one set slot, so
                            ' answer index 25 gives 25 \ 12 = 2 and counts toward vFactorA(5), set
                            ' C.
                            vFactorA(3 + i \ 12) = vFactorA(3 + i \ 12) + 1
                        End If
                    Next i

                    ' The last group whose starting age the client has reached; ages under 5.5
                    ' use the first row, and 17 to 19 the row of 17.
                    intRow = 0
                    ' The loop runs over every group instead of stopping early, so the last group
                    ' reached wins: age 25 ends on index 24, the group starting at 20.
                    For i = 1 To arrAge.GetUpperBound(0)
                        If m_ClientInfo.sngAge >= arrAge(i) Then
                            intRow = i
                        End If
                    Next i

                    ' The highest percentile whose score the total reaches gives the IQ.
                    vFactorA(2) = arrIQ(7)
                    ' Example: for a client aged 10 (row 9: 50, 48, 42, 35, 27, 17, 13), a total
                    ' of 40 first reaches 35 at i = 3 and gets IQ 100. A total below 13 keeps
                    ' arrIQ(7), which is 70.
                    For i = 0 To 6
                        If vFactorA(0) >= arrNorm(intRow, i) Then
                            vFactorA(2) = arrIQ(i)
                            Exit For
                        End If
                    Next i

                    '等级：I 达到第95百分位，II 达到第75，III 高于第25，IV 高于第5，V 第5及以下
                    If vFactorA(0) >= arrNorm(intRow, 0) Then
                        vFactorA(1) = 1
                    ElseIf vFactorA(0) >= arrNorm(intRow, 2) Then
                        vFactorA(1) = 2
                    ElseIf vFactorA(0) > arrNorm(intRow, 4) Then
                        ' With the same row, a total of 40 fails 50 and 42 but exceeds 27, giving
                        ' level 3. The lower two tests use > rather than >=, so a total exactly at
                        ' the 25th-percentile score of 27 drops to level 4.
                        vFactorA(1) = 3
                    ElseIf vFactorA(0) > arrNorm(intRow, 6) Then
                        vFactorA(1) = 4
                    Else
                        vFactorA(1) = 5
                    End If

                    blnOk = True
                End If
            End If

            If Not blnOk Then
                '出错 
            End If
            GetRwFactorScore = blnOk
            Exit Function
        Catch ex As Exception
            GetRwFactorScore = False
        End Try
    End Function

    ''' <summary>
    ''' Scores a 36-item test as a plain count of answers equal to arrKey, with no norm lookup.
    ''' vFactor is zeroed first, so a rejected input returns False with vFactor at 0.
    ''' </summary>
    Public Function GetRwgjFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactor As Integer) As Boolean
        Dim arrKey() As Integer = {5, 1, 7, 4, 3, 1, 6, 1, 8, 4, 5, 6, 2, 1, 2, 4, 6, 7, 3, 8, 8, 7, 6, 3, 7, 2, 7, 5, 6, 5, 4, 8, 5, 1, 3, 2}
        Dim blnOk As Boolean
        Dim i As Integer
        Dim arrAns() As String

        blnOk = False
        Try
            vFactor = 0

            If SplitClientInfo(vInfo) Then
                arrAns = Split(vAnswer, g_AnswerSplitChar)

                If arrAns.Length = 36 Then

                    For i = arrAns.GetLowerBound(0) To arrAns.GetUpperBound(0)
                        ' The same CInt conversion as above applies, so non-numeric answers end in
                        ' the Catch and return False.
                        If CInt(arrAns(i)) = arrKey(i) Then
                            vFactor = vFactor + 1
                        End If
                    Next i

                    blnOk = True
                End If
            End If

            If Not blnOk Then
                '出错 
            End If
            GetRwgjFactorScore = blnOk
            Exit Function
        Catch ex As Exception
            GetRwgjFactorScore = False
        End Try
    End Function

    Public Function GetGroupFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactor As Integer, ByRef vAppraise As String) As Boolean
        Dim strKey As String
        Dim arrKey() As String
        Dim blnOk As Boolean
        Dim i As Integer
        Dim arrAns() As String

        ' The key is split on commas, but the answers are split on g_AnswerSplitChar. Answers are
        ' compared as exact strings, so each answer must match its key letter in the same form.
        strKey = "c,e,a,c,c,e,d,e,b,a,g,c,d,c,d,c,c,c,c,d,e,d,b,c,e,a,d,c,d,c,b,d,d,d,c,c,e,e,b,c,d,c,d,a,d,b,d,b,e,b,a,d,d,b,c,b,c,a,e,c"
        arrKey = Split(strKey, ",")

        blnOk = False
        Try
            vFactor = 0

            If SplitClientInfo(vInfo) Then
                arrAns = Split(vAnswer, g_AnswerSplitChar)

                If arrAns.Length = 60 Then

                    For i = arrAns.GetLowerBound(0) To arrAns.GetUpperBound(0)
                        If arrAns(i) = arrKey(i) Then
                            vFactor = vFactor + 1
                        End If
                    Next i

                    '查因子分档表
                    Dim arrFz(,) As Integer = {{11, 8, 46, 7}, {12, 10, 48, 9}, {13, 13, 51, 12}, {14, 15, 53, 14}, {15, 17, 55, 17}, {100, 19, 58, 18}}

                    For i = arrFz.GetLowerBound(0) To arrFz.GetUpperBound(0)
                        ' CInt rounds the age to the nearest whole number, with halves going to
                        ' the even number. So 12.5 becomes 12 and uses the row for 12, while 13.5
                        ' becomes 14.
                        If CInt(m_ClientInfo.sngAge) <= arrFz(i, 0) Then
                            If vFactor >= arrFz(i, 1) And vFactor <= arrFz(i, 2) Then
                                ' Example: at age 12 (row 12, 10, 48, 9), a count of 20 gives 82 +
                                ' (20 - 9) * 2 = 104, returned as the string "104".
                                vAppraise = (82 + (vFactor - arrFz(i, 3)) * 2).ToString
                            Else
                                If vFactor < arrFz(i, 1) Then
                                    vAppraise = "80以下"
                                ElseIf vFactor > arrFz(i, 2) Then
                                    vAppraise = "165以上"
                                End If
                            End If
                            ' Only the first row whose age ceiling the client does not exceed is
                            ' used. If no row matches, vAppraise keeps the value it was passed in
                            ' with.
                            Exit For
                        End If
                    Next i

                    blnOk = True
                End If
            End If

            If Not blnOk Then
                '出错 
            End If
            GetGroupFactorScore = blnOk
            Exit Function
        Catch ex As Exception
            GetGroupFactorScore = False
        End Try
    End Function

End Class
