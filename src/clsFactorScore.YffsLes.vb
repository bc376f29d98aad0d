' Strict is off so the Object from IIf and the Double from Math.Round convert implicitly when
' stored into the Single result array.
Option Strict Off
Option Explicit On

Imports ClibBasic
Partial Public Class clsFactorScore

    ''' <summary>
    ''' Returns True only when the client info splits and the answer string has exactly 124 fields;
    ''' on any other outcome vFactorA is still resized to 6x2 and starts zeroed, and a failed CInt
    ''' or index lookup is caught and reported as False.
    ''' </summary>
    Public Function GetYffsFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactorA(,) As Single) As Boolean
        Dim blnResult As Boolean
        Dim i As Integer
        Dim j As Integer
        Dim ctlReverseItem As Integer()

        ' Each entry lists 1-based item numbers for the factor with the same index; item n reads
        ' its first answer at field 2n-2 and its follow-up at field 2n-1.
        Dim ctlYffsGroup(5) As String
        ctlYffsGroup(0) = "1,2,3,5,8,29,31,40,46,51,55"
        ctlYffsGroup(1) = "6,9,18,20,30,33,38,52,54,58,61"
        ctlYffsGroup(2) = "15,23,25,37,39,48,50,56,57,59"
        ctlYffsGroup(3) = "10,11,14,43,53,60,62"
        ctlYffsGroup(4) = "4,12,17,21,22,26,28,41,45,49"
        ctlYffsGroup(5) = "7,13,16,19,24,27,32,35,44,47"

        ' Maps a follow-up answer v to intOddDirect(v - 1), so 1 gives 1, 2 gives 2 and 3 gives 0;
        ' any other value leaves the index range and throws.
        Dim intOddDirect(2) As Integer

        Dim ss() As String
        Dim ss2() As String

        intOddDirect(0) = 1
        intOddDirect(1) = 2
        intOddDirect(2) = 0

        Try
            ReDim vFactorA(5, 1)
            For i = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
                For j = vFactorA.GetLowerBound(1) To vFactorA.GetUpperBound(1)
                    vFactorA(i, j) = 0
                Next j
            Next i

            If SplitClientInfo(vInfo) Then

                ss = Split(vAnswer, g_AnswerSplitChar)
                If UBound(ss) = 123 Then

                    For i = ctlYffsGroup.GetLowerBound(0) To ctlYffsGroup.GetUpperBound(0)
                        ss2 = Split(ctlYffsGroup(i), ",")
                        For j = ss2.GetLowerBound(0) To ss2.GetUpperBound(0)
                            ' A first answer of 1 adds 1 to the count and 2 adds 0; only answers
                            ' of 1 also add their mapped follow-up into column 1.
                            vFactorA(i, 0) += 2 - CInt(ss(CInt(ss2(j)) * 2 - 2))
                            If CInt(ss(CInt(ss2(j)) * 2 - 2)) = 1 Then
                                vFactorA(i, 1) += intOddDirect(CInt(ss(CInt(ss2(j)) * 2 - 1)) - 1)
                            End If
                        Next j
                    Next i

                    ' Items 36 and 42 score the other way round: an answer of 2 counts toward
                    ' factor 3, and only then is its follow-up added.
                    ctlReverseItem = {36, 42}
                    For i = ctlReverseItem.GetLowerBound(0) To ctlReverseItem.GetUpperBound(0)
                        vFactorA(3, 0) += CInt(ss(ctlReverseItem(i) * 2 - 2)) - 1
                        If CInt(ss(ctlReverseItem(i) * 2 - 2)) = 2 Then
                            vFactorA(3, 1) += intOddDirect(CInt(ss(ctlReverseItem(i) * 2 - 1)) - 1)
                        End If
                    Next i

                    ' Field 36 is item 19's first answer and field 76 is item 39's; an answer of 2
                    ' on either adds one count and its mapped follow-up to factors 0 and 3
                    ' respectively.
                    If CInt(ss(36)) = 2 Then
                        vFactorA(0, 0) += 1 : vFactorA(0, 1) += intOddDirect(CInt(ss(37)) - 1)
                    End If

                    If CInt(ss(76)) = 2 Then
                        vFactorA(3, 0) += 1 : vFactorA(3, 1) += intOddDirect(CInt(ss(77)) - 1)
                    End If

                    Dim intNorm() As Integer = {12, 11, 10, 10, 10, 10}

                    ' Column 1 is divided by the raw count before column 0 is itself rescaled, so
                    ' the two lines must stay in this order. Example: 6 items answered 1 with
                    ' follow-ups summing to 9 gives column 1 = 9 / 6 = 1.5 and column 0 = 6 / 12 =
                    ' 0.5. A zero count divides by 1 instead.
                    For i = intNorm.GetLowerBound(0) To intNorm.GetUpperBound(0)
                        vFactorA(i, 1) = Math.Round(vFactorA(i, 1) / IIf(vFactorA(i, 0) <= 0, 1, vFactorA(i, 0)), 2)
                        vFactorA(i, 0) = Math.Round(vFactorA(i, 0) / intNorm(i), 2)
                    Next i

                    blnResult = True

                End If
            End If

            GetYffsFactorScore = blnResult

        Catch ex As Exception
            GetYffsFactorScore = False
        End Try

    End Function


    ''' <summary>
    ''' Returns True only when the client info splits and the answer string has exactly 65 fields,
    ''' one per item; vFactorA becomes 12x2 and is zeroed first. The values stay raw counts and
    ''' weight sums with no rescaling.
    ''' </summary>
    Public Function GetLesFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactorA(,) As Single) As Boolean
        Dim blnResult As Boolean
        Dim i As Integer
        Dim j As Integer

        Const conLastFactor As Integer = 11
        Dim ctlLesGroup(conLastFactor) As String
        ctlLesGroup(0) = "1,2,3,4,5,6,8,9,10,11,12,13,15,16,18,21,22,24,26,29,33,34,35,36,37,38,39,40,41,42,43,44,45,48,49,50,51,53,54,55,56,59,61,62,63,64"
        ctlLesGroup(1) = "7,14,19,20,23,25,27,28,30,31,32,47,57"
        ctlLesGroup(2) = "17,46,52,58,60,65"
        ' Factor 3 has no item list; the empty string is skipped and the factor is filled instead
        ' by the loop over every item below.
        ctlLesGroup(3) = ""
        ctlLesGroup(4) = "29,39,44,53,60"
        ctlLesGroup(5) = "4,6,14,16,17,23,25,34,45"
        ctlLesGroup(6) = "1,2,3,10,11,21,28,54,64"
        ctlLesGroup(7) = "5,7,13,26,27,32,47,55,61"
        ctlLesGroup(8) = "8,18,19,22,30,33,37,38,42,43,49,50,51,52,57"
        ctlLesGroup(9) = "36,40,48,56,62,63"
        ctlLesGroup(10) = "46,58,59,65"
        ctlLesGroup(11) = "9,12,15,20,24,31,35,41"

        Dim intItemNorm() As Integer
        ' Weights are indexed by item (index i for item i + 1); exactly one of the four tables is
        ' used, chosen by client age.
        Dim intNormRaw_20_29 As Integer() = {113, 102, 110, 65, 73, 64, 62, 61, 49, 60, 56, 47, 51, 50, 43, 55, 48, 43, 43, 41, 42, 42, _
                45, 36, 42, 34, 29, 44, 41, 28, 29, 34, 36, 42, 31, 37, 32, 29, 44, 40, 32, 28, 31, 38, 30, 22, _
                32, 36, 25, 23, 18, 25, 26, 25, 23, 21, 26, 20, 20, 20, 17, 16, 16, 12, 12}
        Dim intNormRaw_30_49 As Integer() = {112, 106, 95, 68, 58, 60, 60, 52, 59, 52, 53, 52, 52, 50, 53, 45, 52, 50, 49, 46, 43, 41, 36, 43, _
                40, 44, 44, 38, 39, 44, 41, 41, 38, 36, 40, 37, 38, 40, 30, 33, 35, 38, 34, 29, 34, 36, 32, 28, 31, 30, _
                28, 27, 25, 26, 25, 27, 25, 23, 21, 21, 20, 20, 20, 19, 18}
        Dim intNormRaw_50_59 As Integer() = {100, 97, 81, 61, 53, 53, 49, 54, 62, 44, 48, 51, 47, 50, 54, 44, 41, 49, 47, 51, 46, 47, 38, 42, _
                36, 44, 52, 33, 41, 47, 53, 39, 36, 32, 42, 35, 40, 43, 33, 28, 34, 42, 39, 30, 29, 39, 29, 25, 35, 32, _
                35, 26, 23, 25, 29, 23, 23, 32, 25, 22, 20, 21, 19, 21, 18}
        Dim intNormRaw_60_69 As Integer() = {104, 84, 60, 60, 54, 56, 48, 74, 80, 32, 37, 71, 46, 50, 53, 42, 39, 53, 47, 47, 46, 40, 57, 43, _
                35, 29, 39, 27, 26, 40, 59, 33, 34, 19, 36, 33, 33, 34, 33, 26, 37, 23, 31, 26, 28, 25, 16, 23, 38, 20, _
                29, 25, 17, 23, 19, 30, 14, 25, 14, 16, 19, 17, 16, 25, 22}

        ' Row i lists three 1-based factor numbers for item i + 1; the middle column is 4 in every
        ' row, so factor 3 receives each weight that is added.
        Dim intItemFactor As Integer(,) = New Integer(64, 2) { _
           {1, 4, 7}, {1, 4, 7}, {1, 4, 7}, {1, 4, 6}, {1, 4, 8}, {1, 4, 6}, _
           {2, 4, 8}, {1, 4, 9}, {1, 4, 12}, {1, 4, 7}, {1, 4, 7}, {1, 4, 12}, _
           {1, 4, 8}, {2, 4, 6}, {1, 4, 12}, {1, 4, 6}, {3, 4, 6}, {1, 4, 9}, _
           {2, 4, 9}, {2, 4, 12}, {1, 4, 7}, {1, 4, 9}, {2, 4, 6}, {1, 4, 12}, _
           {2, 4, 6}, {1, 4, 8}, {2, 4, 8}, {2, 4, 7}, {1, 4, 5}, {2, 4, 9}, _
           {2, 4, 12}, {2, 4, 8}, {1, 4, 9}, {1, 4, 6}, {1, 4, 12}, {1, 4, 10}, _
           {1, 4, 9}, {1, 4, 9}, {1, 4, 5}, {1, 4, 10}, {1, 4, 12}, {1, 4, 9}, _
           {1, 4, 9}, {1, 4, 5}, {1, 4, 6}, {3, 4, 11}, {2, 4, 8}, {1, 4, 10}, _
           {1, 4, 9}, {1, 4, 9}, {1, 4, 9}, {3, 4, 9}, {1, 4, 5}, {1, 4, 7}, _
           {1, 4, 8}, {1, 4, 10}, {2, 4, 9}, {3, 4, 11}, {1, 4, 11}, {3, 4, 5}, _
           {1, 4, 8}, {1, 4, 10}, {1, 4, 10}, {1, 4, 7}, {3, 4, 11}}

        Dim ss() As String
        Dim ss2() As String

        Try

            ReDim vFactorA(conLastFactor, 1)
            For i = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
                For j = vFactorA.GetLowerBound(1) To vFactorA.GetUpperBound(1)
                    vFactorA(i, j) = 0
                Next j
            Next i

            If SplitClientInfo(vInfo) = True Then
                ss = Split(vAnswer, g_AnswerSplitChar)
                If UBound(ss) = 64 Then

                    For i = 0 To conLastFactor
                        If ctlLesGroup(i).Length > 0 Then
                            ss2 = Split(ctlLesGroup(i), ",")
                            For j = 0 To UBound(ss2)
                                ' Each answer of 1 adds one to the factor's column 0, and 2 adds
                                ' nothing.
                                vFactorA(i, 0) += 2 - CInt(ss(CInt(ss2(j)) - 1))
                            Next j
                        End If
                    Next i

                    ' Counts answers of 1 over all 65 items into factor 3, the factor whose group
                    ' string is empty.
                    For i = 0 To UBound(ss)
                        vFactorA(3, 0) += 2 - CInt(ss(i))
                    Next

                    For i = 0 To UBound(ss)
                        With m_ClientInfo
                            ' Bands are under 30, under 50, under 60, and 60 or over; the choice
                            ' depends only on age, so it is the same on every pass.
                            If .sngAge < 30 Then
                                intItemNorm = intNormRaw_20_29
                            ElseIf .sngAge < 50 Then
                                intItemNorm = intNormRaw_30_49
                            ElseIf .sngAge < 60 Then
                                intItemNorm = intNormRaw_50_59
                            Else
                                intItemNorm = intNormRaw_60_69
                            End If
                        End With

                        ' For an item answered 1, its age-banded weight is added to column 1 of
                        ' all three listed factors. Example: item 1 answered 1 at age 25 adds 113
                        ' to factors 0, 3 and 6.
                        For j = 0 To UBound(intItemFactor, 2)
                            If CInt(ss(i)) = 1 Then
                                vFactorA(intItemFactor(i, j) - 1, 1) += intItemNorm(i)
                            End If
                        Next j
                    Next i

                    blnResult = True

                End If
            End If

            ' Stays False when either check fails, though vFactorA has already been resized and
            ' zeroed.
            GetLesFactorScore = blnResult

        Catch ex As Exception
            GetLesFactorScore = False
        End Try

    End Function

End Class
