Public Class MmpiTests
    Const Cols As String = "Drop_o,Drop_d,Lie_o,Lie_s,Lie_a,Lie_d,Infra_o,Infra_s,Infra_a,Infra_d,Defen_o,Defen_s,Defen_a,Defen_d,Hypoch_o,Hypoch_s,Hypoch_a,Hypoch_d,Depre_o,Depre_s,Depre_a,Depre_d," _
        & "Hyste_o,Hyste_s,Hyste_a,Hyste_d,Psychop_o,Psychop_s,Psychop_a,Psychop_d,Mascu_o,Mascu_s,Mascu_a,Mascu_d,Para_o,Para_s,Para_a,Para_d,Psychas_o,Psychas_s,Psychas_a,Psychas_d,Schi_o,Schi_s,Schi_a,Schi_d,Hypoma_o,Hypoma_s,Hypoma_a,Hypoma_d," _
        & "Social_o,Social_s,Social_a,Social_d,TotalResult_d,Mani_o,Mani_s,Mani_a,Mani_d,Depend_o,Depend_s,Depend_a,Depend_d,Domi_o,Domi_s,Domi_a,Domi_d,Respon_o,Respon_s,Respon_a,Respon_d,Control_o,Control_s,Control_a,Control_d,Differ_o,Differ_a"

    Private Shared Function Sheet(ByVal n As Integer, ByVal fill As String) As String()
        Dim a(n - 1) As String
        For i As Integer = 0 To n - 1
            a(i) = fill
        Next
        Return a
    End Function

    Private Shared Function Score(ByVal info As String, ByVal a() As String, ByRef f(,) As Single, ByRef app() As String, ByRef d() As String) As Boolean
        Return New clsFactorScore().GetMmpiFactorScore(0, info, Join(a, "|"), f, app, d)
    End Function

    Private Shared Sub AssertRow(ByVal code As Integer, ByVal info As String, ByVal a() As String, ByVal v As String)
        AssertInsert(" INSERT INTO  [subMmpi] (" & Cols & ")  VALUES (" & v & ")", New clsFactorSave().GetTableContentSQLvalue(code, info, Join(a, "|")))
    End Sub

    ' All false: each raw score is the scale's count of false-keyed items; K 29 adds 15, 12, 29,
    ' 29 and 6 to Hs, Pd, Pt, Sc and Ma. F - K = 20 - 29.
    <Fact>
    Public Sub Code5FullSheetMale()
        AssertRow(5, "30|男|大学", Sheet(566, "2"), "0,'5.0.1',15,87.24,'说谎分数明显偏高','5.1.4',20,96.49,'诈病分数明显偏高','5.2.4',29,82.55,'校正分数明显偏高','5.3.4'," _
            & "22,116.41,'疑病分数明显偏高','5.4.4',40,99.33,'抑郁分数明显偏高','5.5.4',47,105.49,'癔病分数明显偏高','5.6.4',26,95,'精神病态分数明显偏高','5.7.4'," _
            & "32,72.55,'男子气女子气分数明显偏高','5.8.4',15,70.88,'偏执分数明显偏高','5.9.4',9,70.71,'精神衰弱分数明显偏高','5.10.4',19,87.29,'精神分裂分数明显偏高','5.11.4'," _
            & "11,48.81,'轻躁狂分数正常','5.12.2',36,62.22,'社会内向分数偏高','5.13.3','5.19.3',12,47.5,'外显性焦虑分数正常','5.14.2',8,35.88,'依赖性分数偏低','5.15.1'," _
            & "20,61.43,'支配性分数偏高','5.16.3',19,45,'社会责任分数正常','5.17.2',16,30,'控制力分数偏低','5.18.1',-9,'F-K指数正常'")
    End Sub

    ' All true on the short sheet: items past 399 score nothing and are not unanswered, so Si
    ' counts 26 of its 34 true items and Mani 28 of 37. Women's Mf T runs downward: 36.6 - 28.
    <Fact>
    Public Sub Code6ShortSheetFemale()
        AssertRow(6, "30|女|大学", Sheet(399, "1"), "0,'5.0.1',0,33.46,'说谎分数偏低','5.1.1',44,193.45,'诈病分数明显偏高','5.2.4',1,23.56,'校正分数偏低','5.3.1'," _
            & "11,49.57,'疑病分数正常','5.4.2',20,48.08,'抑郁分数正常','5.5.2',13,36.11,'癔病分数偏低','5.6.1',24,59.77,'精神病态分数正常','5.7.2'," _
            & "28,68.3,'男子气女子气分数偏高','5.8.3',25,100.91,'偏执分数明显偏高','5.9.4',39,67.69,'精神衰弱分数偏高','5.10.3',59,98.53,'精神分裂分数明显偏高','5.11.4'," _
            & "35,91.86,'轻躁狂分数明显偏高','5.12.4',26,48.95,'社会内向分数正常','5.13.2','5.19.3',28,67.5,'外显性焦虑分数偏高','5.14.3',35,67.65,'依赖性分数偏高','5.15.3'," _
            & "4,15.71,'支配性分数偏低','5.16.1',5,10,'社会责任分数偏低','5.17.1',22,43.33,'控制力分数正常','5.18.2',43,'F-K指数偏高，可能有夸大症状的倾向'")
    End Sub

    ' One answered item: L keys 15 false, K keys 96 true.
    <Theory>
    <InlineData(15, "2", 1, 1)>
    <InlineData(96, "1", 3, 1)>
    <InlineData(96, "2", 3, 0)>
    Public Sub KeysTrueAndFalse(ByVal item As Integer, ByVal ans As String, ByVal row As Integer, ByVal raw As Single)
        Dim f(,) As Single = Nothing, app() As String = Nothing, d() As String = Nothing
        Dim a() As String = Sheet(566, "0")
        a(item - 1) = ans
        Assert.True(Score("30|男|大学", a, f, app, d))
        Assert.Equal(raw, f(row, 0))
    End Sub

    ' K 13 from items on no K-corrected scale: Hs, Pd, Pt, Sc and Ma stay raw 0 and take 7 (6.5
    ' rounded up), 5, 13, 13 and 3. F - K = -13; no clinical T reaches 60.
    <Fact>
    Public Sub KCorrectionAndLowProfile()
        Dim f(,) As Single = Nothing, app() As String = Nothing, d() As String = Nothing
        Dim a() As String = Sheet(566, "0")
        For Each i As Integer In New Integer() {30, 39, 71, 89, 124, 129, 368, 370, 372, 373, 375, 386, 397}
            a(i - 1) = "2"
        Next
        Assert.True(Score("30|男|大学", a, f, app, d))
        Assert.Equal(New Single() {13, 0, 0, 0, 0, 0}, New Single() {f(3, 0), f(4, 0), f(7, 0), f(10, 0), f(11, 0), f(12, 0)})
        Assert.Equal(New Single() {39.49, 16.43, 26.07, 27.97, 15.48}, New Single() {f(4, 1), f(7, 1), f(10, 1), f(11, 1), f(12, 1)})
        Assert.Equal("F-K指数偏低，可能有掩饰或防御的倾向|5.19.1", app(19) & "|" & d(19))
    End Sub

    ' Unanswered is anything but 1 and 2, counted only over the items given.
    <Theory>
    <InlineData(566, 9, "5.0.1")>
    <InlineData(566, 10, "5.0.2")>
    <InlineData(399, 399, "5.0.3")>
    Public Sub CountsUnanswered(ByVal n As Integer, ByVal blanks As Integer, ByVal code As String)
        Dim f(,) As Single = Nothing, app() As String = Nothing, d() As String = Nothing
        Dim a() As String = Sheet(n, "2")
        For i As Integer = 0 To blanks - 1
            a(i) = IIf(i Mod 2 = 0, "", "3")
        Next
        Assert.True(Score("30|男|大学", a, f, app, d))
        Assert.Equal(CSng(blanks), f(0, 0))
        Assert.Equal(code, d(0))
    End Sub

    ' The all-false sheet of Code5FullSheetMale for a woman: L 15 on 4.3/2.6, Mf 32 reversed on 36.6/4.7.
    <Fact>
    Public Sub WomenTakeFemaleNorms()
        Dim f(,) As Single = Nothing, app() As String = Nothing, d() As String = Nothing
        Assert.True(Score("30|女|大学", Sheet(566, "2"), f, app, d))
        Assert.Equal(New Single() {91.15, 59.79}, New Single() {f(1, 1), f(8, 1)})
    End Sub

    <Fact>
    Public Sub RejectsOtherCount()
        Dim f(,) As Single = Nothing, app() As String = Nothing, d() As String = Nothing
        Assert.False(Score("30|男|大学", Sheet(565, "2"), f, app, d))
    End Sub
End Class
