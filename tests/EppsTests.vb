Public Class EppsTests
    ' 225 answers: 1 (A), except the listed items and items from firstB on, which are 2 (B).
    Private Shared Function Sheet(ByVal flips As String, Optional ByVal firstB As Integer = 226) As String
        Dim a(224) As String
        For i As Integer = 0 To 224
            a(i) = If(i + 1 >= firstB, "2", "1")
        Next
        For Each s As String In Split(flips, ",")
            If s <> "" Then a(CInt(s) - 1) = "2"
        Next
        Return Join(a, "|")
    End Function

    ' Column c of rows 0-14, joined by commas.
    Private Shared Function Col(ByVal f(,) As Integer, ByVal c As Integer) As String
        Dim s(14) As String
        For i As Integer = 0 To 14 : s(i) = f(i, c).ToString : Next
        Return Join(s, ",")
    End Function

    <Fact>
    Public Sub Code9AllAMale()
        Dim save As New clsFactorSave
        Dim r As String = save.GetTableContentSQLvalue(9, "30|男|大学", Sheet(""))
        ' Every need: 14 A's in its row, no B's in its column; T = 50 + 10 × (14 − mean) / SD.
        AssertInsert(" INSERT INTO  [subEpps] (Cjy_o,Cjy_s,Cjy_d,Cby_o,Cby_s,Cby_d,Cxx_o,Cxx_s,Cxx_d,Bxy_o,Bxy_s,Bxy_d,Zzx_o,Zzx_s,Zzx_d," _
            & "Qjx_o,Qjx_s,Qjx_d,Tjy_o,Tjy_s,Tjy_d,Qzx_o,Qzx_s,Qzx_d,Zpx_o,Zpx_s,Zpx_d,Qbx_o,Qbx_s,Qbx_d," _
            & "Csx_o,Csx_s,Csx_d,Byx_o,Byx_s,Byx_d,Jyx_o,Jyx_s,Jyx_d,Xa_o,Xa_s,Xa_d,Gjx_o,Gjx_s,Gjx_d,Yzx_o,Yzx_d)  VALUES (" _
            & "14,46,'9.1.2',14,58,'9.2.2',14,59,'9.3.2',14,49,'9.4.2',14,49,'9.5.2',14,48,'9.6.2',14,46,'9.7.2',14,57,'9.8.2'," _
            & "14,43,'9.9.2',14,54,'9.10.2',14,50,'9.11.2',14,47,'9.12.2',14,53,'9.13.2',14,43,'9.14.2',14,53,'9.15.2',15,'9.16.1')", r)
    End Sub

    ' 151 (row 11, column 1): B moves a point from 慈善 to 成就 and breaks pair 1/151.
    ' Diagonal items are unscored; 11 alike pairs are consistent, 10 are not.
    <Theory>
    <InlineData("151", "15,14,14,14,14,14,14,14,14,14,13,14,14,14,14", 14, "9.16.1")>
    <InlineData("1,7,13,19", "14,14,14,14,14,14,14,14,14,14,14,14,14,14,14", 11, "9.16.1")>
    <InlineData("1,7,13,19,25", "14,14,14,14,14,14,14,14,14,14,14,14,14,14,14", 10, "9.16.2")>
    Public Sub KeyingAndConsistency(ByVal flips As String, ByVal raws As String, ByVal yzx As Integer, ByVal code As String)
        Dim score As New clsFactorScore, f(,) As Integer = Nothing, d() As String = Nothing
        Assert.True(score.GetEppsFactorScore("30|男|大学", Sheet(flips), f, d))
        Assert.Equal(raws, Col(f, 0))
        Assert.Equal(yzx, f(15, 0))
        Assert.Equal(code, d(15))
    End Sub

    <Fact>
    Public Sub FemaleNorms()
        Dim score As New clsFactorScore, f(,) As Integer = Nothing, d() As String = Nothing
        Assert.True(score.GetEppsFactorScore("30|女|大学", Sheet(""), f, d))
        Assert.Equal("52,54,59,49,54,42,44,53,50,48,45,43,53,49,57", Col(f, 1))
    End Sub

    ' A on items 1-75, B after: needs 1-5 score 14 + 10 = 24, needs 6-15 score 0 + 9 = 9.
    <Fact>
    Public Sub HighAndLowBands()
        Dim score As New clsFactorScore, f(,) As Integer = Nothing, d() As String = Nothing
        Assert.True(score.GetEppsFactorScore("30|男|大学", Sheet("", 76), f, d))
        Assert.Equal("24,70,9,36", f(0, 0) & "," & f(0, 1) & "," & f(5, 0) & "," & f(5, 1))
        Assert.Equal("9.1.1 9.6.3", d(0) & " " & d(5))
    End Sub

    <Fact>
    Public Sub WrongCountFails()
        Dim score As New clsFactorScore, f(,) As Integer = Nothing, d() As String = Nothing
        Assert.False(score.GetEppsFactorScore("30|男|大学", Sheet("").Substring(2), f, d))
    End Sub
End Class
