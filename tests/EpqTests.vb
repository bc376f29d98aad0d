Option Strict Off
Option Explicit On

Public Class EpqTests
    ' Answers, all no (2) but the listed items, which are yes (1).
    Private Shared Function Sheet(ByVal yes As String, Optional ByVal count As Integer = 88) As String
        ' Builds count answers of 2: Space gives count blanks, Replace turns each into "|2", and
        ' Mid drops the leading bar, so 88 gives 88 items.
        Dim a() As String = Split(Mid(Replace(Space(count), " ", "|2"), 2), "|")
        For Each s As String In Split(yes, ",")
            ' Item n lands at index n - 1. Splitting an empty list still yields one empty element,
            ' which the check skips, so Sheet("") stays all no.
            If s <> "" Then a(CInt(s) - 1) = "1"
        Next
        Return Join(a, "|")
    End Function

    ' Column col (0 raw, 1 T) of rows P, E, N, L.
    Private Shared Function Scores(ByVal code As Integer, ByVal info As String, ByVal yes As String, ByVal col As Integer) As String
        ' Code 7 is the adult scorer, which also fills description codes in d. Any other code goes
        ' to the children's scorer, which has no d argument.
        Dim score As New clsFactorScore, f(,) As Single = Nothing, d() As String = Nothing
        If code = 7 Then
            Assert.True(score.GetEpqFactorScore(info, Sheet(yes), f, d))
        Else
            Assert.True(score.GetXepqFactorScore(info, Sheet(yes), f))
        End If
        ' Joins column col of rows 0 to 3 in that order, so the expected strings read P, E, N, L.
        Return f(0, col) & "," & f(1, col) & "," & f(2, col) & "," & f(3, col)
    End Function

    ' Adult: odd items yes, male 30-39. Children: even items yes, girls 9-10.
    <Theory>
    <InlineData(7, "30|男|大学", "1|2", "[subEpq] (Jsz_o,Jsz_s,Jsz_d,Nwx_o,Nwx_s,Nwx_d,Sjz_o,Sjz_s,Sjz_d,Yscd_o,Yscd_s,Yscd_d)  VALUES (13,74.55,'7.1.1',14,59.07,'7.2.2',19,65.7,'7.3.1',14,54.39,'7.4.3')")>
    <InlineData(8, "10|女|小学", "2|1", "[subXEpq] (Jsz_o,Jsz_s,Nwx_o,Nwx_s,Sjz_o,Sjz_s,Yscd_o,Yscd_s)  VALUES (3,45.36,2,7.78,23,75.32,10,30.56)")>
    Public Sub ScoresWholeRow(ByVal code As Integer, ByVal info As String, ByVal pair As String, ByVal expected As String)
        Dim save As New clsFactorSave
        ' Repeats the pair 44 times after one bar, giving 88 answers. "1|2" makes the odd items
        ' yes, and "2|1" makes the even items yes.
        Dim s As String = save.GetTableContentSQLvalue(code, info, Mid(Replace(Space(44), " ", "|" & pair), 2))
        AssertInsert(" INSERT INTO  " & expected, s)
    End Sub

    ' All no gives adult 12,3,0,15 and children 2,2,0,14; one yes moves its own scale by one.
    <Theory>
    <InlineData(7, "26", "13,3,0,15")>
    <InlineData(7, "88", "11,3,0,15")>
    <InlineData(7, "1", "12,4,0,15")>
    <InlineData(7, "21", "12,2,0,15")>
    <InlineData(7, "3", "12,3,1,15")>
    <InlineData(7, "20", "12,3,0,16")>
    <InlineData(7, "4", "12,3,0,14")>
    <InlineData(8, "12", "3,2,0,14")>
    <InlineData(8, "27", "1,2,0,14")>
    <InlineData(8, "1", "2,3,0,14")>
    <InlineData(8, "9", "2,1,0,14")>
    <InlineData(8, "88", "2,2,1,14")>
    <InlineData(8, "8", "2,2,0,15")>
    <InlineData(8, "4", "2,2,0,13")>
    Public Sub KeysEachScale(ByVal code As Integer, ByVal yes As String, ByVal raws As String)
        ' Only column 0, the raw counts, is compared, with the same adult male 30|男|大学 info for
        ' both codes.
        Assert.Equal(raws, Scores(code, "30|男|大学", yes, 0))
    End Sub

    ' The all-no sheet against the norm row of each sex and age group edge.
    <Theory>
    <InlineData(7, "19|男|大学", "66.09,31,26.13,62.93")>
    <InlineData(7, "20|男|大学", "68.36,32.65,27.59,60.14")>
    <InlineData(7, "60|男|大学", "74.93,34.65,31.03,52.09")>
    <InlineData(7, "30|女|大学", "76.81,35.44,26.46,54.06")>
    <InlineData(8, "8|男|小学", "38.33,5.43,27.61,41.67")>
    <InlineData(8, "9|男|小学", "39.09,4.57,26.96,43.95")>
    <InlineData(8, "13|女|小学", "43.2,13.5,24.4,48.81")>
    Public Sub PicksNormsBySexAndAge(ByVal code As Integer, ByVal info As String, ByVal ts As String)
        ' Column 1 holds the T scores, so each case checks which norm row the age and sex select
        ' for the same all-no raw scores.
        Assert.Equal(ts, Scores(code, info, "", 1))
    End Sub

    ' Adult N, male 30-39 (10.93, 5.14): raw 17 → T 61.81, 15 → 57.92, 8 → 44.3, 7 → 42.35, 5 → 38.46.
    <Theory>
    <InlineData(17, "7.3.1")>
    <InlineData(15, "7.3.2")>
    <InlineData(8, "7.3.3")>
    <InlineData(7, "7.3.4")>
    <InlineData(5, "7.3.5")>
    Public Sub BandsTheTScore(ByVal raw As Integer, ByVal code As String)
        Dim n() As String = Split("3,7,12,15,19,23,27,31,35,39,43,47,51,57,59,63,67", ",")
        ' Keeps the first raw item numbers, so raw 5 answers yes to items 3, 7, 12, 15 and 19, and
        ' raw 17 keeps the whole list.
        ReDim Preserve n(raw - 1)
        Dim score As New clsFactorScore, f(,) As Single = Nothing, d() As String = Nothing
        Assert.True(score.GetEpqFactorScore("30|男|大学", Sheet(Join(n, ",")), f, d))
        ' d(2) is the description code for row 2, the third scale.
        Assert.Equal(code, d(2))
    End Sub

    ' Both counts fail the count check; without it 89 would still score.
    <Theory>
    <InlineData(87)>
    <InlineData(89)>
    Public Sub RejectsWrongCount(ByVal count As Integer)
        Dim score As New clsFactorScore, f(,) As Single = Nothing, d() As String = Nothing
        ' Both scorers get the same wrong-length sheet, and each must return False.
        Assert.False(score.GetEpqFactorScore("30|男|大学", Sheet("", count), f, d))
        Assert.False(score.GetXepqFactorScore("10|女|小学", Sheet("", count), f))
    End Sub
End Class
