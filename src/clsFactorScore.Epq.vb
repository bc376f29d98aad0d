Option Strict Off
Option Explicit On

Partial Public Class clsFactorScore

#Region " * EPQ 艾森克个性问卷 "
    ''' <summary>
    ''' Scores the 88-item adult form. vAnswer holds "|"-separated answers, 1 yes (是) and 2 no (否).
    ''' On True, vFactorA rows 0-3 (P 精神质, E 内外向, N 神经质, L 掩饰程度) hold the raw score in
    ''' column 0 and the T score in column 1, and vDoctorIdeaA(i) holds the code "7.<i+1>.<band>".
    ''' </summary>
    Public Function GetEpqFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactorA(,) As Single, ByRef vDoctorIdeaA() As String) As Boolean
        ' Items per scale P, E, N, L. A plain number scores a yes, a negative one scores a no.
        Dim keyA() As String = {"-2,-6,-9,-11,-18,-22,26,30,34,-38,-42,46,50,-56,-62,66,68,-72,75,76,81,85,-88", _
                                "1,5,10,13,14,17,-21,25,-29,33,37,41,-45,49,53,55,61,65,71,80,84", _
                                "3,7,12,15,19,23,27,31,35,39,43,47,51,57,59,63,67,69,73,74,77,78,82,86", _
                                "-4,-8,-16,20,-24,-28,32,36,-40,-44,-48,-52,-54,58,-60,-64,-70,-79,-83,87"}
        ' Upper ages of the groups 16-19, 20-29, 30-39, 40-49, 50-59; older takes the last group.
        Dim ageA() As Integer = {19, 29, 39, 49, 59}
        ' Mean and SD of P, E, N and L, one row per age group, the male rows first.
        Dim normA(,) As Single = {{6.61, 3.35, 11.34, 4.39, 12.08, 5.06, 9.92, 3.93}, _
                                  {5.94, 3.3, 10.58, 4.37, 11.36, 5.07, 10.78, 4.16}, _
                                  {5.29, 3.14, 10.1, 4.3, 10.93, 5.14, 12.2, 4.1}, _
                                  {4.91, 2.96, 9.78, 4.28, 10.59, 5.2, 13.18, 3.96}, _
                                  {4.73, 2.92, 9.74, 4.26, 10.38, 5.21, 13.7, 3.8}, _
                                  {4.67, 2.94, 9.63, 4.32, 9.75, 5.14, 14.24, 3.64}, _
                                  {5.41, 3.03, 10.04, 4.28, 13.32, 4.98, 10.84, 3.83}, _
                                  {4.96, 2.95, 9.51, 4.26, 12.64, 5.11, 11.97, 4.08}, _
                                  {4.44, 2.82, 9.1, 4.19, 12.24, 5.2, 13.4, 3.94}, _
                                  {4.19, 2.71, 8.94, 4.2, 11.98, 5.28, 14.21, 3.69}, _
                                  {4.05, 2.66, 9.1, 4.25, 11.49, 5.32, 14.58, 3.55}, _
                                  {4.1, 2.7, 9.2, 4.36, 10.84, 5.33, 14.93, 3.41}}
        ' Lowest T score of bands 1-4: high, tending high, middle, tending low. Below 38.5 is band 5.
        Dim intervalA() As Single = {61.5, 56.7, 43.3, 38.5}
        Dim bOK As Boolean = False

        Try
            ' ReDim leaves zeros and Nothing, so a False return hands back cleared outputs.
            ReDim vFactorA(3, 1)
            ReDim vDoctorIdeaA(3)
            If Me.SplitClientInfo(vInfo) Then
                If GetEpqScaleScore(vAnswer, keyA, ageA, normA, vFactorA) Then
                    For i As Integer = 0 To 3
                        vDoctorIdeaA(i) = "7." & (i + 1).ToString & ".5"
                        For j As Integer = intervalA.GetLowerBound(0) To intervalA.GetUpperBound(0)
                            If vFactorA(i, 1) >= intervalA(j) Then
                                vDoctorIdeaA(i) = "7." & (i + 1).ToString & "." & (j + 1).ToString
                                Exit For
                            End If
                        Next
                    Next
                    bOK = True
                End If
            End If
            Return bOK
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Scores the 88-item children's form (儿童版). vAnswer holds "|"-separated answers, 1 yes and
    ''' 2 no. On True, vFactorA rows 0-3 (P, E, N, L) hold the raw score in column 0 and the T score
    ''' from the children's norms in column 1.
    ''' </summary>
    Public Function GetXepqFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactorA(,) As Single) As Boolean
        ' Items per scale P, E, N, L, signed as in the adult key.
        Dim keyA() As String = {"3,7,12,15,19,23,-27,31,35,39,43,47,51,-55,59,63,67,75", _
                                "1,5,-9,13,17,21,25,29,33,-37,41,45,49,53,57,61,65,69,73,77,79,81,83,85,87", _
                                "2,6,10,14,18,22,26,30,34,38,42,46,50,54,58,62,66,70,74,78,82,86,88", _
                                "-4,8,-11,-16,-20,24,-28,32,-36,40,-44,48,-52,56,-60,64,-68,-71,-72,-76,80,-84"}
        ' Upper ages of the groups 7-8, 9-10, 11-12; older takes the 13-15 group.
        Dim ageA() As Integer = {8, 10, 12}
        ' Mean and SD of P, E, N and L, one row per age group, the boys' rows first.
        Dim normA(,) As Single = {{6.2, 3.6, 17.6, 3.5, 10.3, 4.6, 17, 3.6}, _
                                  {5.6, 3.3, 17.9, 3.5, 10.6, 4.6, 16.3, 3.8}, _
                                  {5.2, 3.1, 17.9, 3.6, 11.2, 4.7, 15.4, 4}, _
                                  {5, 3, 17.4, 3.9, 11.9, 4.9, 13.9, 4.2}, _
                                  {4.8, 3.1, 16.9, 3.6, 10.8, 4.6, 17.6, 3.4}, _
                                  {4.3, 2.8, 17.2, 3.6, 11.1, 4.7, 17, 3.6}, _
                                  {3.9, 2.6, 17.1, 3.8, 11.9, 4.8, 16.1, 3.9}, _
                                  {3.7, 2.5, 16.6, 4, 12.8, 5, 14.5, 4.2}}
        Dim bOK As Boolean = False

        Try
            ReDim vFactorA(3, 1)
            If Me.SplitClientInfo(vInfo) Then
                bOK = GetEpqScaleScore(vAnswer, keyA, ageA, normA, vFactorA)
            End If
            Return bOK
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Keys the 88 answers of either form into raw scores in vFactorA column 0 and puts the T score
    ''' 50 + 10 × (raw - mean) / SD in column 1. The norm row is the client's age group, counted
    ''' from vAgeA, plus the number of groups for any sex but "男". Another count returns False.
    ''' </summary>
    Private Function GetEpqScaleScore(ByVal vAnswer As String, ByVal vKeyA() As String, ByVal vAgeA() As Integer, _
                                      ByVal vNormA(,) As Single, ByRef vFactorA(,) As Single) As Boolean
        Dim answerA() As String = Split(vAnswer, g_AnswerSplitChar)
        If answerA.Length <> 88 Then
            Return False
        End If

        Dim idxRow As Integer = IIf(m_ClientInfo.strSex = "男", 0, vAgeA.Length + 1)
        For i As Integer = vAgeA.GetLowerBound(0) To vAgeA.GetUpperBound(0)
            If m_ClientInfo.sngAge > vAgeA(i) Then
                idxRow += 1
            End If
        Next

        For i As Integer = vKeyA.GetLowerBound(0) To vKeyA.GetUpperBound(0)
            Dim itemA() As String = Split(vKeyA(i), ",")
            For j As Integer = itemA.GetLowerBound(0) To itemA.GetUpperBound(0)
                Dim n As Integer = CInt(itemA(j))
                ' A non-number answer throws and the scorer returns False. Any answer but the
                ' keyed one scores nothing.
                If CInt(answerA(Math.Abs(n) - 1)) = IIf(n > 0, 1, 2) Then
                    vFactorA(i, 0) += 1
                End If
            Next
            ' Example: adult P raw 13 on the male 30-39 row gives 50 + 10 × (13 - 5.29) / 3.14 = 74.55.
            vFactorA(i, 1) = Math.Round(50 + (vFactorA(i, 0) - vNormA(idxRow, 2 * i)) * 10 / vNormA(idxRow, 2 * i + 1), 2)
        Next
        Return True
    End Function
#End Region

End Class
