Option Strict Off
Option Explicit On

Partial Public Class clsFactorScore

#Region " * MMPI明尼苏达多项人格测验 "
    ''' <summary>
    ''' Scores the MMPI from the full 566-item sheet or the short sheet of its first 399 items.
    ''' Answer 1 is true (是), 2 is false (否), anything else unanswered. Row 0 column 0 counts the
    ''' unanswered items. Rows 1 to 13 are L, F, K, Hs, D, Hy, Pd, Mf, Pa, Pt, Sc, Ma and Si, rows
    ''' 14 to 18 the additional scales Mani, Dy, Do, Re and Cn: column 0 the raw score, column 1
    ''' the T score. Row 19 column 0 is the F - K index. vType is not used.
    ''' </summary>
    Public Function GetMmpiFactorScore(ByRef vType As Integer, ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactorA(,) As Single, ByRef vAppraiseA() As String, ByRef vDoctorIdeaA() As String) As Boolean
        Dim bOK As Boolean = False
        Dim answerA() As String
        Dim itemA() As String
        Dim i As Integer, j As Integer, k As Integer
        ' Item numbers per scale, row i for vFactorA row i + 1. Column 0 scores a true answer,
        ' column 1 a false one.
        Dim keyA(,) As String = { _
            {"", "15,30,45,60,75,90,105,120,135,150,165,195,225,255,285"}, _
            {"14,23,27,31,34,35,40,42,48,49,50,53,56,66,85,121,123,139,146,151,156,168,184,197,200,202,205,206,209,210,211,215,218,227,245,246,247,252,256,269,275,286,291,293", _
             "17,20,54,65,75,83,112,113,115,164,169,177,185,196,199,220,257,258,272,276"}, _
            {"96", "30,39,71,89,124,129,134,138,142,148,160,170,171,180,183,217,234,267,272,296,316,322,368,370,372,373,375,386,397"}, _
            {"23,29,43,62,72,108,114,125,161,189,273", _
             "2,3,7,9,18,51,55,63,68,103,130,153,155,163,175,188,190,192,230,243,274,281"}, _
            {"5,13,23,32,41,43,52,67,86,104,130,138,142,158,159,182,189,193,236,259", _
             "2,8,9,18,30,36,39,46,51,57,58,64,80,88,89,95,98,107,122,131,145,152,153,154,155,160,178,191,207,208,233,241,242,248,263,270,271,272,285,296"}, _
            {"10,23,32,43,44,47,76,114,179,186,189,238,253", _
             "2,3,6,7,8,9,12,26,30,51,55,71,89,93,103,107,109,124,128,129,136,137,141,147,153,160,162,163,170,172,174,175,180,188,190,192,201,213,230,234,243,265,267,274,279,289,292"}, _
            {"16,21,24,32,33,35,38,42,61,67,84,94,102,106,110,118,127,215,216,224,239,244,245,284", _
             "8,20,37,82,91,96,107,134,137,141,155,170,171,173,180,183,201,231,235,237,248,267,287,289,294,296"}, _
            {"4,25,69,70,74,77,78,87,92,126,132,134,140,149,179,187,203,204,217,226,231,239,261,278,282,295,297,299", _
             "1,19,26,28,79,80,81,89,99,112,115,116,117,120,133,144,176,198,213,214,219,221,223,229,249,254,260,262,264,280,283,300"}, _
            {"15,16,22,24,27,35,110,121,123,127,151,157,158,202,275,284,291,293,299,305,317,338,341,364,365", _
             "93,107,109,111,117,124,268,281,294,313,316,319,327,347,348"}, _
            {"10,15,22,32,41,67,76,86,94,102,106,142,147,180,189,217,238,266,301,304,305,317,321,336,337,340,342,343,344,346,349,351,352,356,357,358,359,360,361", _
             "3,8,36,122,152,164,178,329,353"}, _
            {"15,16,21,22,24,32,33,35,38,40,41,47,52,76,97,104,121,156,157,159,168,179,182,194,202,210,212,238,241,251,259,266,273,282,291,297,301,303,305,307,312,320,324,325,332,334,335,339,341,345,349,350,352,354,355,356,360,363,364", _
             "8,17,20,37,65,103,119,177,178,187,192,196,220,276,281,306,309,322,330"}, _
            {"11,13,21,22,59,64,73,97,100,109,127,134,143,156,157,167,181,194,212,222,226,228,232,233,238,240,250,251,263,266,268,271,277,279,298", _
             "101,105,111,119,120,148,166,171,180,267,289"}, _
            {"32,67,82,111,117,124,138,147,171,172,180,201,236,267,278,292,304,316,321,332,336,342,357,377,383,398,411,427,436,455,473,487,549,564", _
             "25,33,57,91,99,119,126,143,193,208,229,231,254,262,281,296,309,353,359,371,391,400,415,440,446,449,450,451,462,469,479,481,482,505,521,547"}, _
            {"13,14,23,31,32,43,67,86,125,142,158,186,191,217,238,241,263,301,317,321,322,335,337,340,352,361,371,397,418,424,431,439,442,499,506,530,555", _
             "7,18,107,163,190,230,242,264,287,407,523,528"}, _
            {"19,21,24,41,63,67,70,82,86,98,100,138,141,158,165,180,189,201,212,236,239,259,267,304,305,321,337,338,343,357,361,375,395,397,398,411,418,424,431,455,465,487,499,504,520", _
             "9,79,107,163,170,193,264,369"}, _
            {"64,229,255,270,406,432,523", _
             "32,61,82,86,94,186,223,224,240,250,283,300,309,345,382,411,453,460,558,562"}, _
            {"58,111,173,221,294,412,452,473,552", _
             "6,28,30,33,56,93,105,124,160,203,301,309,321,342,371,430,434,448,469"}, _
            {"6,20,30,56,67,105,116,134,145,162,169,181,225,236,238,285,296,319,337,376,379,381,418,427,436,442,447,461,503,504,507,532,555,561", _
             "58,80,92,96,111,167,174,220,242,249,250,291,313,360,416,466"}}
        ' Share of K added to the raw score for the T score: Hs .5, Pd .4, Pt 1, Sc 1, Ma .2.
        Dim kPartA() As Single = {0, 0, 0, 0.5, 0, 0, 0.4, 0, 0, 1, 1, 0.2, 0, 0, 0, 0, 0, 0}
        ' Norms per scale, K-corrected where the scale takes K: male mean, male SD, female mean,
        ' female SD (Minnesota adult norms, rounded; the additional scales use one set for both sexes).
        Dim normA(,) As Single = {{4.2, 2.9, 4.3, 2.6}, {2.8, 3.7, 2.4, 2.9}, {13.7, 4.7, 12.9, 4.5}, _
                                  {11.1, 3.9, 12.2, 4.6}, {17.8, 4.5, 21, 5.2}, {18.7, 5.1, 20.5, 5.4}, _
                                  {19.1, 4.2, 19.8, 4.3}, {20.5, 5.1, 36.6, 4.7}, {7.9, 3.4, 8.2, 3.3}, _
                                  {26.4, 5.6, 28.5, 6.5}, {26, 5.9, 27, 6.8}, {17.5, 4.2, 17, 4.3}, _
                                  {25, 9, 27, 9.5}, {14, 8, 14, 8}, {20, 8.5, 20, 8.5}, _
                                  {16, 3.5, 16, 3.5}, {21, 4, 21, 4}, {25, 4.5, 25, 4.5}}
        Dim factorA() As String = {"说谎", "诈病", "校正", "疑病", "抑郁", "癔病", "精神病态", "男子气女子气", "偏执", _
                                   "精神衰弱", "精神分裂", "轻躁狂", "社会内向", "外显性焦虑", "依赖性", "支配性", "社会责任", "控制力"}
        Dim levelA() As String = {"分数偏低", "分数正常", "分数偏高", "分数明显偏高"}
        Dim intervalA() As Integer = {40, 60, 70}

        Try
            ReDim vFactorA(19, 1)
            ReDim vAppraiseA(19)
            ReDim vDoctorIdeaA(19)
            For i = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
                For j = vFactorA.GetLowerBound(1) To vFactorA.GetUpperBound(1)
                    vFactorA(i, j) = 0
                Next
            Next

            If Me.SplitClientInfo(vInfo) Then
                answerA = Split(vAnswer, g_AnswerSplitChar)
                If answerA.Length = 566 Or answerA.Length = 399 Then
                    For i = answerA.GetLowerBound(0) To answerA.GetUpperBound(0)
                        If answerA(i) <> "1" And answerA(i) <> "2" Then vFactorA(0, 0) += 1
                    Next
                    ' The 399-item sheet is padded with empty answers to 566, so items 400 to 566
                    ' match no key and are not counted as unanswered.
                    ReDim Preserve answerA(565)

                    For i = keyA.GetLowerBound(0) To keyA.GetUpperBound(0)
                        For k = 0 To 1
                            If keyA(i, k).Length > 0 Then
                                itemA = Split(keyA(i, k), ",")
                                For j = itemA.GetLowerBound(0) To itemA.GetUpperBound(0)
                                    If answerA(CInt(itemA(j)) - 1) = CStr(k + 1) Then vFactorA(i + 1, 0) += 1
                                Next
                            End If
                        Next
                    Next

                    Dim sexID As Integer = IIf(Me.m_ClientInfo.strSex = "男", 0, 2)
                    Dim correctedScore As Single
                    For i = 1 To 18
                        ' The K part is rounded half up to a whole number: K 13 adds 7 to Hs.
                        correctedScore = vFactorA(i, 0) + Int(kPartA(i - 1) * vFactorA(3, 0) + 0.5)
                        If i = 8 And sexID = 2 Then
                            ' Women's Mf T score runs the other way, so a high T marks interests
                            ' untypical of one's sex for both sexes.
                            vFactorA(i, 1) = Math.Round(50 + 10 * (normA(i - 1, sexID) - correctedScore) / normA(i - 1, sexID + 1), 2)
                        Else
                            vFactorA(i, 1) = Math.Round(50 + 10 * (correctedScore - normA(i - 1, sexID)) / normA(i - 1, sexID + 1), 2)
                        End If

                        ' T below 40 takes band 1, below 60 band 2, below 70 band 3, else band 4.
                        vAppraiseA(i) = factorA(i - 1) & levelA(3)
                        vDoctorIdeaA(i) = "5." & i.ToString & ".4"
                        For j = intervalA.GetLowerBound(0) To intervalA.GetUpperBound(0)
                            If vFactorA(i, 1) < intervalA(j) Then
                                vAppraiseA(i) = factorA(i - 1) & levelA(j)
                                vDoctorIdeaA(i) = "5." & i.ToString & "." & (j + 1).ToString
                                Exit For
                            End If
                        Next
                    Next

                    ' Fewer than 10 unanswered items give 5.0.1, fewer than 30 give 5.0.2, and 30
                    ' or more, an invalid sheet, give 5.0.3.
                    vDoctorIdeaA(0) = IIf(vFactorA(0, 0) < 10, "5.0.1", IIf(vFactorA(0, 0) < 30, "5.0.2", "5.0.3"))

                    ' The overall code follows the highest clinical T score, Hs to Si without Mf:
                    ' below 60 gives 5.19.1, below 70 gives 5.19.2, else 5.19.3.
                    Dim maxT As Single = 0
                    For i = 4 To 13
                        If i <> 8 And vFactorA(i, 1) > maxT Then maxT = vFactorA(i, 1)
                    Next
                    vDoctorIdeaA(19) = IIf(maxT < 60, "5.19.1", IIf(maxT < 70, "5.19.2", "5.19.3"))

                    ' Gough's F - K index on raw scores: above 9 suggests faking bad, below -11
                    ' faking good.
                    vFactorA(19, 0) = vFactorA(2, 0) - vFactorA(3, 0)
                    If vFactorA(19, 0) > 9 Then
                        vAppraiseA(19) = "F-K指数偏高，可能有夸大症状的倾向"
                    ElseIf vFactorA(19, 0) < -11 Then
                        vAppraiseA(19) = "F-K指数偏低，可能有掩饰或防御的倾向"
                    Else
                        vAppraiseA(19) = "F-K指数正常"
                    End If
                    bOK = True
                End If
            End If
            If bOK = False Then
            End If
            Return bOK
        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region

End Class
