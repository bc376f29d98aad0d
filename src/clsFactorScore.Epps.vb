Option Strict Off
Option Explicit On

Partial Public Class clsFactorScore

    ''' <summary>
    ''' 个性偏好调查表（EPPS）。vAnswer holds 225 "|"-separated forced-choice answers, 1 for A and
    ''' 2 for B. On True, vFactorA rows 0-14 hold the raw score of the fifteen needs in column 0
    ''' and the T score in column 1; row 15 holds the consistency count in column 0.
    ''' vDoctorIdeaA(0-15) hold the codes "9.&lt;row+1&gt;.&lt;band&gt;".
    ''' </summary>
    Public Function GetEppsFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactorA(,) As Integer, ByRef vDoctorIdeaA() As String) As Boolean
        Dim blnOK As Boolean = False
        Dim i As Integer, n As Integer
        Dim vAns() As String
        Dim vItemA() As String
        Dim vRowItemsA() As String, vColItemsA() As String
        Dim vMeanA() As Single, vSdA() As Single

        ' Answer sheet: 15 rows × 15 columns, one need per row and the same need per column, in
        ' the order 成就 顺从 秩序 表现 自主 亲和 省察 求助 支配 谦卑 慈善 变异 坚毅 异性恋 攻击.
        ' An A in row i and a B in column i each add one to need i. The diagonal cells
        ' (1,7,13,...,225) repeat items of their column and are not scored, so a need scores 0-28.
        ReDim vRowItemsA(14)
        vRowItemsA(0) = "6,11,16,21,26,31,36,41,46,51,56,61,66,71"
        vRowItemsA(1) = "2,12,17,22,27,32,37,42,47,52,57,62,67,72"
        vRowItemsA(2) = "3,8,18,23,28,33,38,43,48,53,58,63,68,73"
        vRowItemsA(3) = "4,9,14,24,29,34,39,44,49,54,59,64,69,74"
        vRowItemsA(4) = "5,10,15,20,30,35,40,45,50,55,60,65,70,75"
        vRowItemsA(5) = "76,81,86,91,96,106,111,116,121,126,131,136,141,146"
        vRowItemsA(6) = "77,82,87,92,97,102,112,117,122,127,132,137,142,147"
        vRowItemsA(7) = "78,83,88,93,98,103,108,118,123,128,133,138,143,148"
        vRowItemsA(8) = "79,84,89,94,99,104,109,114,124,129,134,139,144,149"
        vRowItemsA(9) = "80,85,90,95,100,105,110,115,120,130,135,140,145,150"
        vRowItemsA(10) = "151,156,161,166,171,176,181,186,191,196,206,211,216,221"
        vRowItemsA(11) = "152,157,162,167,172,177,182,187,192,197,202,212,217,222"
        vRowItemsA(12) = "153,158,163,168,173,178,183,188,193,198,203,208,218,223"
        vRowItemsA(13) = "154,159,164,169,174,179,184,189,194,199,204,209,214,224"
        vRowItemsA(14) = "155,160,165,170,175,180,185,190,195,200,205,210,215,220"

        ReDim vColItemsA(14)
        vColItemsA(0) = "2,3,4,5,76,77,78,79,80,151,152,153,154,155"
        vColItemsA(1) = "6,8,9,10,81,82,83,84,85,156,157,158,159,160"
        vColItemsA(2) = "11,12,14,15,86,87,88,89,90,161,162,163,164,165"
        vColItemsA(3) = "16,17,18,20,91,92,93,94,95,166,167,168,169,170"
        vColItemsA(4) = "21,22,23,24,96,97,98,99,100,171,172,173,174,175"
        vColItemsA(5) = "26,27,28,29,30,102,103,104,105,176,177,178,179,180"
        vColItemsA(6) = "31,32,33,34,35,106,108,109,110,181,182,183,184,185"
        vColItemsA(7) = "36,37,38,39,40,111,112,114,115,186,187,188,189,190"
        vColItemsA(8) = "41,42,43,44,45,116,117,118,120,191,192,193,194,195"
        vColItemsA(9) = "46,47,48,49,50,121,122,123,124,196,197,198,199,200"
        vColItemsA(10) = "51,52,53,54,55,126,127,128,129,130,202,203,204,205"
        vColItemsA(11) = "56,57,58,59,60,131,132,133,134,135,206,208,209,210"
        vColItemsA(12) = "61,62,63,64,65,136,137,138,139,140,211,212,214,215"
        vColItemsA(13) = "66,67,68,69,70,141,142,143,144,145,216,217,218,220"
        vColItemsA(14) = "71,72,73,74,75,146,147,148,149,150,221,222,223,224"

        ' The 15 repeated pairs: each diagonal item and the item of its column it repeats.
        Dim vPairs As String = "1,151|7,157|13,163|19,169|25,175|26,101|32,107|38,113|44,119|50,125|51,201|57,207|63,213|69,219|75,225"

        Try
            ReDim vFactorA(15, 1)
            ReDim vDoctorIdeaA(15)
            For i = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
                vFactorA(i, 0) = 0
                vFactorA(i, 1) = 0
                vDoctorIdeaA(i) = ""
            Next
            If SplitClientInfo(vInfo) Then
                vAns = Split(vAnswer, g_AnswerSplitChar)
                If vAns.Length = 225 Then
                    ' A non-numeric answer throws and the Catch returns False.
                    For i = 0 To 14
                        vItemA = Split(vRowItemsA(i), ",")
                        For n = vItemA.GetLowerBound(0) To vItemA.GetUpperBound(0)
                            If CInt(vAns(CInt(vItemA(n)) - 1)) = 1 Then vFactorA(i, 0) = vFactorA(i, 0) + 1
                        Next
                        vItemA = Split(vColItemsA(i), ",")
                        For n = vItemA.GetLowerBound(0) To vItemA.GetUpperBound(0)
                            If CInt(vAns(CInt(vItemA(n)) - 1)) = 2 Then vFactorA(i, 0) = vFactorA(i, 0) + 1
                        Next
                    Next

                    ' Consistency: the number of repeated pairs answered alike.
                    Dim vPairA() As String = Split(vPairs, "|")
                    For i = vPairA.GetLowerBound(0) To vPairA.GetUpperBound(0)
                        vItemA = Split(vPairA(i), ",")
                        If CInt(vAns(CInt(vItemA(0)) - 1)) = CInt(vAns(CInt(vItemA(1)) - 1)) Then
                            vFactorA(15, 0) = vFactorA(15, 0) + 1
                        End If
                    Next

                    ' 常模：大学生，男、女 (mean, SD per need in row order). Only "男" takes the
                    ' male table.
                    If m_ClientInfo.strSex = "男" Then
                        vMeanA = {15.66, 11.21, 10.23, 14.4, 14.34, 15.0, 16.12, 10.74, 17.44, 12.24, 14.04, 15.51, 12.66, 17.65, 12.79}
                        vSdA = {4.13, 3.59, 4.31, 3.53, 4.45, 4.32, 5.23, 4.7, 4.88, 4.93, 4.8, 4.74, 5.3, 5.48, 4.59}
                    Else
                        vMeanA = {13.08, 12.4, 10.24, 14.28, 12.29, 17.4, 17.32, 12.53, 14.18, 15.11, 16.42, 17.2, 12.63, 14.34, 10.59}
                        vSdA = {4.19, 3.72, 4.37, 3.65, 4.34, 4.07, 5.19, 4.75, 4.6, 4.94, 4.7, 4.87, 5.19, 5.39, 4.61}
                    End If

                    For i = 0 To 14
                        ' T = 50 + 10 × (raw − mean) / SD, rounded by CInt. Example: male 成就 raw
                        ' 14 gives 50 + 10 × (14 − 15.66) / 4.13 = 45.98, so 46.
                        vFactorA(i, 1) = CInt(50 + 10 * (vFactorA(i, 0) - vMeanA(i)) / vSdA(i))
                        ' Band 1 high (T 60 and up), 2 average (41-59), 3 low (40 and below).
                        If vFactorA(i, 1) >= 60 Then
                            vDoctorIdeaA(i) = "9." & CStr(i + 1) & ".1"
                        ElseIf vFactorA(i, 1) > 40 Then
                            vDoctorIdeaA(i) = "9." & CStr(i + 1) & ".2"
                        Else
                            vDoctorIdeaA(i) = "9." & CStr(i + 1) & ".3"
                        End If
                    Next

                    ' 11 or more alike answers: consistent (1); fewer: answers doubtful (2).
                    If vFactorA(15, 0) >= 11 Then
                        vDoctorIdeaA(15) = "9.16.1"
                    Else
                        vDoctorIdeaA(15) = "9.16.2"
                    End If

                    blnOK = True
                End If
            End If
            Return blnOK
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
