' Parses a pipe-separated age, sex and education string into m_ClientInfo and returns True only on
' success; an empty string loads fixed defaults and returns False.
Partial Public Class clsFactorScore
    Const g_AnswerSplitChar As String = "|"

    Private m_ClientInfo As tyClientInfo
    '2013年8月24日              新建    

    Private Function SplitClientInfo(ByVal vInfo As String) As Boolean
        Dim arrInfo() As String
        Try
            If vInfo.Length > 0 Then
                arrInfo = Split(vInfo, g_AnswerSplitChar)
                m_ClientInfo.sngAge = CSng(arrInfo(0))
                m_ClientInfo.strSex = arrInfo(1)
                m_ClientInfo.strEducation = arrInfo(2)
                Return True
            Else
                m_ClientInfo.sngAge = 20
                m_ClientInfo.strSex = "男"
                m_ClientInfo.strEducation = "大专"
                Return False
            End If
        Catch ex As Exception
            ' Reached on Nothing input, fewer than three fields or a non-numeric age; any fields
            ' set before the failure keep their new values.
            Return False
        End Try
    End Function
End Class
