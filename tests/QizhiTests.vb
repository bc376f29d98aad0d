Option Strict Off
Option Explicit On

Public Class QizhiTests
    Const I As String = "30|男|大学"
    ' The published items of 胆汁质, 多血质, 粘液质 and 抑郁质.
    Shared ReadOnly Key() As String = {"2,6,9,14,17,21,27,31,36,38,42,48,50,54,58", "4,8,11,16,19,23,25,29,34,40,44,46,52,56,60",
                                       "1,7,10,13,18,22,26,30,33,39,43,45,49,55,57", "3,5,12,15,20,24,28,32,35,37,41,47,51,53,59"}

    ' A sheet whose four scores are s: item j of a group scores Floor((s + j) / 15), as even as -2..2 allows.
    Shared Function Sheet(ParamArray s() As Integer) As String
        Dim a(59) As String
        For g = 0 To 3
            For j = 0 To 14
                a(Split(Key(g), ",")(j) - 1) = 3 - Math.Floor((s(g) + j) / 15)
            Next
        Next
        Return Join(a, "|")
    End Function

    <Fact>
    Public Sub Code10NamesTheFavouredTemperament()
        ' 胆汁质 5 x "2" = 5; 多血质 8 x "1" + 7 x "2" = 23; 粘液质 6 x "4" = -6; 抑郁质 5 x "5" + 5 x "4" = -15.
        Dim save As New clsFactorSave
        Dim sql = save.GetTableContentSQLvalue(10, I, "4|2|5|1|5|2|4|1|2|4|1|5|4|2|5|1|2|4|1|5|3|4|1|4|1|3|3|4|1|3|3|4|3|2|4|3|4|3|3|2|3|3|3|2|3|2|3|3|3|3|3|2|3|3|3|2|3|3|3|2")
        AssertInsert(" INSERT INTO  [subQizhi] (Dzz_o,Dzz_a,Dzz_d,Dxz_o,Dxz_a,Dxz_d,Nyz_o,Nyz_a,Nyz_d,Yyz_o,Yyz_a,Yyz_d)  VALUES (5,'非胆汁质','10.1.4',23,'典型多血质','10.2.1',-6,'非粘液质','10.3.4',-15,'非抑郁质','10.4.4')", sql)
    End Sub

    ' The first two sheets give each group answers no other group has, and use every option.
    <Theory>
    <InlineData(21, 0, 0, -30, "典型胆汁质,非多血质,非粘液质,非抑郁质 1444")>
    <InlineData(0, 20, -15, 0, "非胆汁质,一般多血质,非粘液质,非抑郁质 4244")>
    <InlineData(12, 0, 9, 4, "胆汁质-粘液质混合型,非多血质,胆汁质-粘液质混合型,非抑郁质 3434")>
    <InlineData(-10, 5, 3, 2, "非胆汁质,多血质-粘液质-抑郁质混合型,多血质-粘液质-抑郁质混合型,多血质-粘液质-抑郁质混合型 4333")>
    <InlineData(0, 0, 9, 4, "非胆汁质,非多血质,非粘液质,非抑郁质 4444")>
    <InlineData(0, 0, 15, 11, "非胆汁质,非多血质,非粘液质,非抑郁质 4444")>
    <InlineData(1, 0, 0, 0, "非胆汁质,非多血质,非粘液质,非抑郁质 4444")>
    Public Sub TypeRules(a As Integer, b As Integer, c As Integer, d As Integer, expected As String)
        Dim f() As Integer, ap(), dr() As String
        Assert.True(New clsFactorScore().GetQizhiFactorScore(I, Sheet(a, b, c, d), f, ap, dr))
        Assert.Equal({a, b, c, d}, f)
        Dim bands = ""
        For r = 0 To 3
            Assert.StartsWith("10." & (r + 1) & ".", dr(r))
            bands &= Right(dr(r), 1)
        Next
        Assert.Equal(expected, Join(ap, ",") & " " & bands)
    End Sub

    ' 59 answers, or an answer outside 1..5, fail with the outputs still sized for the caller.
    <Theory>
    <InlineData("")>
    <InlineData("6")>
    Public Sub BadSheetFails(bad As String)
        Dim s = Sheet(0, 0, 0, 0), f() As Integer, ap(), dr() As String
        s = If(bad = "", Mid(s, 3), bad & Mid(s, 2))
        Assert.False(New clsFactorScore().GetQizhiFactorScore(I, s, f, ap, dr))
        Assert.Equal(3, UBound(dr))
    End Sub
End Class
