Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class clsFactorScore

    Public Function GetRwgjFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactor As Integer) As Boolean
        Dim tmpAnswer() As Integer = {5, 1, 7, 4, 3, 1, 6, 1, 8, 4, 5, 6, 2, 1, 2, 4, 6, 7, 3, 8, 8, 7, 6, 3, 7, 2, 7, 5, 6, 5, 4, 8, 5, 1, 3, 2}
        Dim blnOk As Boolean
        Dim i As Integer
        Dim arrAns() As String

        blnOk = False
        Try
            vFactor = 0

            If SplitClientInfo(vInfo) Then
                arrAns = Split(vAnswer, "|")

                ' Any other answer count returns False with vFactor left at 0.
                If arrAns.Length = 36 Then

                    For i = arrAns.GetLowerBound(0) To arrAns.GetUpperBound(0)
                        ' A non-numeric answer throws here, and the function returns False with
                        ' vFactor holding the count reached so far.
                        If CInt(arrAns(i)) = tmpAnswer(i) Then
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
        Dim arrTemp() As String
        Dim tmpAnswer As String
        Dim tmpArray() As String
        Dim blnOk As Boolean
        Dim i As Integer
        Dim arrAns() As String

        tmpAnswer = "c,e,a,c,c,e,d,e,b,a,g,c,d,c,d,c,c,c,c,d,e,d,b,c,e,a,d,c,d,c,b,d,d,d,c,c,e,月,b,c,d,c,d,a,d,b,d,b,e,b,a,d,d,b,c,b,c,a,e,c"
        tmpArray = Split(tmpAnswer, ",")

        blnOk = False
        Try
            vFactor = 0

            If SplitClientInfo(vInfo) Then
                arrAns = Split(vAnswer, "|")

                If arrAns.Length = 60 Then

                    For i = arrAns.GetLowerBound(0) To arrAns.GetUpperBound(0)
                        ' Plain string equality, so an answer must match the key exactly,
                        ' including case.
                        If arrAns(i) = tmpArray(i) Then
                            vFactor = vFactor + 1
                        End If
                    Next i

                    '查因子分档表
                    Dim arrFz(,) As Integer = {{11, 8, 46, 7}, {12, 10, 48, 9}, {13, 13, 51, 12}, {14, 15, 53, 14}, {15, 17, 55, 17}, {100, 19, 58, 18}}

                    For i = arrFz.GetLowerBound(0) To arrFz.GetUpperBound(0)
                        ' Rows are checked by rising age limit, so the first limit at or above the
                        ' rounded age is used. Ages over 100 match no row and leave vAppraise as
                        ' the caller passed it.
                        If CInt(m_ClientInfo.sngAge) <= arrFz(i, 0) Then
                            If vFactor >= arrFz(i, 1) And vFactor <= arrFz(i, 2) Then
                                ' Each correct answer above the band's base adds 2 to 82. For
                                ' example, the age 11 row {11, 8, 46, 7} with 20 correct gives 82
                                ' + (20 - 7) * 2 = 108.
                                vAppraise = (82 + (vFactor - arrFz(i, 3)) * 2).ToString
                            Else
                                If vFactor < arrFz(i, 1) Then
                                    vAppraise = "80以下"
                                ElseIf vFactor > arrFz(i, 2) Then
                                    vAppraise = "165以上"
                                End If
                            End If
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
