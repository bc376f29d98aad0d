Public Class RwTests
    Const Key As String = "4|5|1|2|6|3|6|2|1|3|4|5|2|6|1|2|1|3|5|6|4|3|4|5|8|2|3|8|7|4|5|1|7|6|1|2|3|4|3|7|8|6|5|4|1|2|5|6|7|6|8|2|1|5|1|6|3|2|4|5"

    ' The first n items as keyed, the rest answered 0 (never right).
    Private Shared Function Sheet(n As Integer) As String
        Dim a() As String = Split(Key, "|")
        For i As Integer = n To 59
            a(i) = "0"
        Next
        Return Join(a, "|")
    End Function

    Private Shared Function Score(info As String, answers As String) As Integer()
        Dim f() As Integer = Nothing
        Assert.True(New clsFactorScore().GetRwFactorScore(info, answers, f))
        Return f
    End Function

    <Fact>
    Public Sub KeyScoresFullMarks()
        Dim save As New clsFactorSave
        AssertInsert(" INSERT INTO  [subRw] (CorrectAmount_o,Level_o,IQ_o,Zjbb_o,Ltbj_o,Bjtl_o,Xlgx_o,Cxtl_o)  VALUES(60,1,125,12,12,12,12,12)",
                     save.GetTableContentSQLvalue(1, "25|男|大学", Key))
    End Sub

    ' Set A all right, then 3 more wrong in each later set: 12, 9, 6, 3, 0, total 30, which is
    ' under the 5th percentile (33) at 25.
    <Fact>
    Public Sub CountsEachSet()
        Dim a() As String = Split(Key, "|")
        For s As Integer = 1 To 4
            For i As Integer = 12 * s + 12 - 3 * s To 12 * s + 11
                a(i) = "0"
            Next
        Next
        Assert.Equal(New Integer() {30, 5, 70, 12, 9, 6, 3, 0}, Score("25|男|大学", Join(a, "|")))
    End Sub

    ' Age 25 uses the 20-29 row: 57, 56, 53, 49, 44, 37, 33 at the 95th to 5th percentiles.
    <Theory>
    <InlineData(57, 1, 125)>
    <InlineData(56, 2, 119)>
    <InlineData(53, 2, 110)>
    <InlineData(52, 3, 100)>
    <InlineData(45, 3, 90)>
    <InlineData(44, 4, 90)>
    <InlineData(37, 4, 81)>
    <InlineData(34, 4, 75)>
    <InlineData(33, 5, 75)>
    Public Sub LevelAndIqBands(n As Integer, level As Integer, iq As Integer)
        Dim f() As Integer = Score("25|男|大学", Sheet(n))
        Assert.Equal(New Integer() {n, level, iq}, New Integer() {f(0), f(1), f(2)})
    End Sub

    ' Under 5.5 uses the 5.5 row, 9.9 the 9.5 row, 19 the 17 row, 30 the 30-39 row, 75 the 70 row.
    <Theory>
    <InlineData("5", 40, 1, 125)>
    <InlineData("9.9", 40, 2, 110)>
    <InlineData("19", 45, 4, 90)>
    <InlineData("30", 46, 3, 100)>
    <InlineData("75", 40, 3, 100)>
    Public Sub AgePicksNormRow(age As String, n As Integer, level As Integer, iq As Integer)
        Dim f() As Integer = Score(age & "|女|大学", Sheet(n))
        Assert.Equal(New Integer() {level, iq}, New Integer() {f(1), f(2)})
    End Sub

    <Fact>
    Public Sub FiftyNineAnswersFail()
        Dim score As New clsFactorScore
        Dim f() As Integer = Nothing
        Assert.False(score.GetRwFactorScore("25|男|大学", Key.Substring(2), f))
        Assert.Equal(New Integer(7) {}, f)
    End Sub
End Class
