' Scores four dementia screening questionnaires and one 146-item behaviour checklist from a
' delimited answer string. Every public function follows the same path: SplitClientInfo(vInfo)
' must succeed, the answers are split on g_AnswerSplitChar and must have the exact item count, and
' then answer codes are mapped to points and placed in bands. Education in m_ClientInfo picks the
' cut-offs for the dementia scales, while sex and age pick the checklist's item lists and bands.
' Results go back through ByRef arguments, with codes such as 48.1.2 naming the scale, factor and
' band. Each function returns True only after a full scoring pass; a wrong item count, a failed
' SplitClientInfo or any exception, such as a non-numeric or out-of-range answer, yields False.
Partial Public Class clsFactorScore
#Region "认知功能诊断"
   '------------------------------------------------
   ' 编码:48
   ' 名称:BSSD 老年性痴呆诊断量表(30项)
   '------------------------------------------------
   Public Function GetBssdFactorScore(ByVal vInfo As String,
                                      ByVal vAnswer As String,
                                     ByRef vFactor As Integer,
                                     ByRef vAppraise As String,
                                     ByRef vDoctorIdea As String) As Boolean
      Dim rv As Boolean = False
      Dim i As Integer
      Dim txt() As String
      Dim eduRow As Integer
      Dim factorA(,) As Integer
      Dim AppraiseA() As String
      Dim j As Integer
      Try
         vFactor = 0
         If SplitClientInfo(vInfo) Then
            txt = Split(vAnswer, g_AnswerSplitChar)
            If txt.Length = 30 Then
               For i = txt.GetLowerBound(0) To txt.GetUpperBound(0)
                  ' Each answer adds 2 minus its code, so code 1 scores 1 and code 2 scores 0. A
                  ' non-numeric answer throws, and the function returns False with vFactor only
                  ' partly summed.
                  vFactor = vFactor + (2 - CInt(txt(i)))
               Next

               ' Education picks the cut-off row: row 0 for 文盲, row 1 for 小学, and row 2 for every
               ' other value, including an empty one.
               eduRow = 2
               Select Case m_ClientInfo.strEducation
                  Case "文盲"
                     eduRow = 0
                  Case "小学"
                     eduRow = 1
               End Select

               ' Each row holds cut-offs in descending order. Column j is the lowest score that
               ' still falls in band j, so a score below the last column falls to band 3.
               ReDim factorA(2, 2)
               factorA(0, 0) = 17
               factorA(0, 1) = 10
               factorA(0, 2) = 5
               factorA(1, 0) = 20
               factorA(1, 1) = 14
               factorA(1, 2) = 8
               factorA(2, 0) = 23
               factorA(2, 1) = 17
               factorA(2, 2) = 10

               ReDim AppraiseA(3)
               AppraiseA(0) = "正常"
               AppraiseA(1) = "有痴呆表现"
               AppraiseA(2) = "有痴呆表现"
               AppraiseA(3) = "有痴呆表现"
               ' Start from the worst band and its code 48.1.4, then take the first column whose
               ' cut-off the score reaches. For example, a 小学 client scoring 15 misses 20, meets
               ' 14, and gets band 1, 有痴呆表现, code 48.1.2.
               vAppraise = AppraiseA(AppraiseA.GetUpperBound(0))
               vDoctorIdea = "48.1.4"
               For j = factorA.GetLowerBound(1) To factorA.GetUpperBound(1)
                  If vFactor >= factorA(eduRow, j) Then
                     vAppraise = AppraiseA(j)
                     vDoctorIdea = "48.1." & (j + 1).ToString
                     Exit For
                  End If
               Next
               rv = True
            End If
         End If
         ' While rv is still False, leaving the Try skips the Return, so the function ends with
         ' its default value False.
         If Not rv Then Exit Try
         Return rv
      Catch ex As Exception
         Return False
      End Try
   End Function
   '------------------------------------------------
   ' 编码:49
   ' 名称:HIS 老年痴呆辅助诊断量表(13项)
   '------------------------------------------------
   Public Function GetHisFactorScore(ByVal vInfo As String,
                                     ByVal vAnswer As String,
                                     ByRef vFactorA() As Integer,
                                     ByRef vAppraise As String,
                                     ByRef vDoctorIdea As String) As Boolean
      Dim rv As Boolean = False
      Dim i As Integer
      Dim txt() As String
      Dim iTmp() As String
      Dim j As Integer
      Dim k As Integer
      Dim cateA() As Integer
      Dim AppraiseA() As String

      ' Row i lists the 1-based questions of factor i, split into two columns. Factor 0 covers all
      ' 13 questions and factor 1 covers a subset of them.
      Dim factorQuestion(1, 1) As String
      factorQuestion(0, 0) = "2,4,5,6,7,8,9,11"
      factorQuestion(0, 1) = "1,3,10,12,13"
      factorQuestion(1, 0) = "2,5,7,8,9,11"
      factorQuestion(1, 1) = "1,10,13"

      ' Indexed by column and by answer code minus 1. An answer of 1 scores 1 in the first column
      ' and 2 in the second, while answer 2 scores nothing. Any other code is out of range,
      ' throws, and makes the function return False.
      Dim factorQValue(1, 1) As Integer
      factorQValue(0, 0) = 1
      factorQValue(0, 1) = 0
      factorQValue(1, 0) = 2
      factorQValue(1, 1) = 0

      Try
         ' ReDim without Preserve hands the caller a fresh two-element array, so any array passed
         ' in is replaced rather than reused.
         ReDim vFactorA(1)
         For i = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
            vFactorA(i) = 0
         Next
         If SplitClientInfo(vInfo) Then
            txt = Split(vAnswer, g_AnswerSplitChar)
            If txt.Length = 13 Then
               For i = factorQuestion.GetLowerBound(0) To factorQuestion.GetUpperBound(0)
                  For j = factorQuestion.GetLowerBound(1) To factorQuestion.GetUpperBound(1)
                     iTmp = Split(factorQuestion(i, j), ",")
                     For k = iTmp.GetLowerBound(0) To iTmp.GetUpperBound(0)
                        ' Looks up the question's answer as txt(q - 1), then adds the points for
                        ' this column. With the lists above, factor 0 can reach 8 + 5 × 2 = 18.
                        vFactorA(i) = vFactorA(i) + factorQValue(j, CInt(txt(CInt(iTmp(k)) - 1)) - 1)
                     Next
                  Next
               Next

               ' Only vFactorA(0) is banded. A score of 3 or less is band 0, 4 to 6 is band 1, and
               ' anything above 6 keeps the default band 2 and code 49.1.3; for example, 5 points
               ' gives 49.1.2.
               ReDim cateA(1)
               cateA(0) = 3
               cateA(1) = 6

               ReDim AppraiseA(2)
               AppraiseA(0) = "属老年性痴呆    (Hachinski指数)"
               AppraiseA(1) = "属混合性痴呆    (Hachinski指数)"
               AppraiseA(2) = "属血管性痴呆    (Hachinski指数)"
               vAppraise = AppraiseA(AppraiseA.GetUpperBound(0))
               vDoctorIdea = "49.1.3"
               For j = cateA.GetLowerBound(0) To cateA.GetUpperBound(0)
                  If vFactorA(0) <= cateA(j) Then
                     vAppraise = AppraiseA(j)
                     vDoctorIdea = "49.1." & (j + 1).ToString
                     Exit For
                  End If
               Next
               rv = True
            End If
         End If
         If Not rv Then Exit Try
         Return rv
      Catch ex As Exception
         Return False
      End Try
   End Function
   '------------------------------------------------
   ' 编码:50
   ' 名称:HDS 长谷川老年期痴呆量表(痴呆诊断和评价)(13项)
   '------------------------------------------------
   Public Function GetHdsFactorScore(ByVal vInfo As String,
                             ByVal vAnswer As String,
                             ByRef vFactor As Integer,
                             ByRef vAppraise As String) As Boolean
      Dim rv As Boolean = False
      ' Groups of 1-based question numbers. Group i reads row i of factorValue, and together the
      ' groups cover each of the 13 questions exactly once.
      Dim factorBase() As String = {"1,8", "2,4,7", "3,5,9,10,11,12", "6", "13"}
      Dim i As Integer
      Dim txt() As String
      Dim iTmp() As String
      Dim j As Integer
      Dim sngTotal As Single = 0
      ' Points by group and by answer code minus 1. In the first four groups only answer 1 earns
      ' points (3, 2.5, 2 and 3.5), while question 13 is graded from 3.5 down to 0 over codes 1 to
      ' 5, so the total runs from 0 to 32.5. A code above 5 throws and the function returns False.
      Dim factorValue(,) As Single = {{3, 0, 0, 0, 0},
                                     {2.5, 0, 0, 0, 0},
                                     {2, 0, 0, 0, 0},
                                     {3.5, 0, 0, 0, 0},
                                     {3.5, 2.5, 1.5, 0.5, 0}}
      Try
         vFactor = 0
         If SplitClientInfo(vInfo) Then
            txt = Split(vAnswer, g_AnswerSplitChar)
            If txt.Length = 13 Then
               For i = factorBase.GetLowerBound(0) To factorBase.GetUpperBound(0)
                  iTmp = Split(factorBase(i), ",")
                  For j = iTmp.GetLowerBound(0) To iTmp.GetUpperBound(0)
                     sngTotal = sngTotal + factorValue(i, CInt(txt(CInt(iTmp(j)) - 1)) - 1)
                  Next
               Next
               ' The half points are added up first and rounded once, half to even.
               vFactor = CInt(sngTotal)
               ' Cut-offs rise with education: under 16 for 文盲, under 20 for 小学, and under 24 for
               ' every other value. A score equal to the cut-off counts as 正常.
               Select Case m_ClientInfo.strEducation
                  Case "文盲"
                     vAppraise = IIf(vFactor < 16, "痴呆", "正常")
                  Case "小学"
                     vAppraise = IIf(vFactor < 20, "可能有痴呆", "正常")
                  Case Else
                     vAppraise = IIf(vFactor < 24, "可能有痴呆", "正常")
               End Select
               rv = True
            End If
         End If
         If Not rv Then Exit Try
         Return rv
      Catch ex As Exception
         Return False
      End Try
   End Function
   '------------------------------------------------
   ' 编码:51
   ' 名称:MMSE 简明精神状态检查量表(30项)
   '------------------------------------------------
   Public Function GetMmseFactorScore(ByVal vInfo As String,
                                      ByVal vAnswer As String,
                                      ByRef vFactor As Integer,
                                      ByRef vAppraise As String,
                                      ByRef vDoctorIdea As String) As Boolean
      Dim rv As Boolean = False
      Dim i As Integer
      Dim txt() As String
      Dim eduRow As Integer
      Dim factorA(,) As Integer
      Dim AppraiseA() As String
      Dim j As Integer
      Try
         vFactor = 0
         If SplitClientInfo(vInfo) Then
            txt = Split(vAnswer, g_AnswerSplitChar)
            If txt.Length = 30 Then
               For i = txt.GetLowerBound(0) To txt.GetUpperBound(0)
                  ' Only answers coded 1 count, one point each, so the score runs from 0 to 30.
                  ' Other numeric codes add nothing, but a non-numeric one throws.
                  If CInt(txt(i)) = 1 Then vFactor = vFactor + 1
               Next

               eduRow = 2
               Select Case m_ClientInfo.strEducation
                  Case "文盲"
                     eduRow = 0
                  Case "小学"
                     eduRow = 1
               End Select

               ' The banding works as in the BSSD function but with higher cut-offs. For example,
               ' a 文盲 client scoring 14 misses 18, meets 13, and gets code 51.1.2.
               ReDim factorA(2, 2)
               factorA(0, 0) = 18
               factorA(0, 1) = 13
               factorA(0, 2) = 6
               factorA(1, 0) = 21
               factorA(1, 1) = 16
               factorA(1, 2) = 11
               factorA(2, 0) = 25
               factorA(2, 1) = 20
               factorA(2, 2) = 15

               ReDim AppraiseA(3)
               AppraiseA(0) = "正常"
               AppraiseA(1) = "有痴呆表现"
               AppraiseA(2) = "有痴呆表现"
               AppraiseA(3) = "有痴呆表现"
               vAppraise = AppraiseA(AppraiseA.GetUpperBound(0))
               vDoctorIdea = "51.1.4"
               For j = factorA.GetLowerBound(1) To factorA.GetUpperBound(1)
                  If vFactor >= factorA(eduRow, j) Then
                     vAppraise = AppraiseA(j)
                     vDoctorIdea = "51.1." & (j + 1).ToString
                     Exit For
                  End If
               Next
               rv = True
            End If
         End If
         If Not rv Then Exit Try
         Return rv
      Catch ex As Exception
         Return False
      End Try
   End Function
#End Region
   ''' <summary>
   ''' Scores a 146-item checklist into 13 slots. Slot 0 is the sum of the list-based factors, slots
   ''' 1 to 3 are weighted composites of the first 26 answers, and slots 4 onward are per-list sums
   ''' banded into doctor codes.
   ''' </summary>
   Public Function GetCbclFactorScore(ByVal vInfo As String,
                                      ByVal vAnswer As String,
                                      ByRef vFactorA() As Single,
                                      ByRef vDoctorIdeaA() As String) As Boolean
      Dim rv As Boolean = False
      Dim i As Integer
      Dim txt() As String
      Dim nTmp As Integer
      Dim factorPointA(,) As Integer = {{0, 0, 1, 2, 0}, {0, 1, 2, 3, 0}}
      Dim pointA() As Integer
      Dim cateA(,) As Integer
      Dim cate As Integer
      Dim iTmp() As String
      Dim j As Integer
      Dim ques() As String

      Try
         ' Fresh 13-entry arrays replace whatever the caller passed. Slots the chosen group does
         ' not fill stay 0 in vFactorA and Nothing in vDoctorIdeaA; this always includes entries 0
         ' to 3, and entry 12 as well for code 55.
         vDoctorIdeaA = New String(12) {}
         ReDim vFactorA(12)
         For i = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
            vFactorA(i) = 0
         Next
         If SplitClientInfo(vInfo) Then
            txt = Split(vAnswer, g_AnswerSplitChar)
            If txt.Length = 146 Then
               ' Answers 1 to 26 become points. The first 16 use row 0 of factorPointA, where
               ' codes 1 to 5 score 0, 0, 1, 2, 0. From index 16 on, nTmp stays 1, so row 1
               ' applies and the codes score 0, 1, 2, 3, 0.
               ReDim pointA(25)
               nTmp = 0
               For i = pointA.GetLowerBound(0) To pointA.GetUpperBound(0)
                  If i = 16 Then nTmp = nTmp + 1
                  pointA(i) = factorPointA(nTmp, CInt(txt(i)) - 1)
               Next
               ' The three composites weight some items by 0.5, 1/3 or 1/7 and round to two
               ' decimals; the / operator divides in floating point. For example, if answers 17 to
               ' 23 all score 1, the first term of slot 3 is 7/7 = 1.
               vFactorA(1) = CSng(Math.Round(pointA(0) + 0.5 * (pointA(1) + pointA(2) + pointA(4) + pointA(5)) + pointA(3) + pointA(8) + pointA(9), 2))
               vFactorA(2) = CSng(Math.Round(pointA(6) + pointA(7) + pointA(10) + pointA(11) + (pointA(12) + pointA(13) + pointA(14)) / 3 + pointA(15), 2))
               vFactorA(3) = CSng(Math.Round((pointA(16) + pointA(17) + pointA(18) + pointA(19) + pointA(20) + pointA(21) + pointA(22)) / 7 + pointA(23) + pointA(24) + pointA(25), 2))

               ' Sex and age choose the table code, the item lists and the bands. 男 under 12 gives
               ' 52, 男 aged 12 or more gives 53, any other sex value under 12 gives 54, and the
               ' rest give 55, which has eight lists instead of nine.
               If m_ClientInfo.strSex = "男" Then
                  If m_ClientInfo.sngAge < 12 Then
                     cate = 52
                     ques = New String() {"37,55,56,66,73,76,92,103,108", "38,40,44,57,58,59,60,61,71,76,78,104,121,122,124,136,145", "39,98,102,104,108,113,119,136", "35,39,43,72,73,76,80,99,109,113,116,117,118,125,126,133", "75,77,80,82,83,84,87,88,110", "51,60,64,68,74,97,135,144", "27,34,36,39,43,46,67,94,95,97", "29,33,42,45,48,49,51,53,63,69,74,80,101,107,119,120,121,123,126,127,128,130,137", "46,47,49,65,69,100,105,114,115,123,134,139"}
                     ' Each pair holds the upper limits of bands 1 and 2 for the list with the
                     ' same index. ques and cateA are walked by separate loops, so both must keep
                     ' the same number of entries.
                     cateA = {{2, 6}, {2, 10}, {2, 6}, {2, 9}, {1, 7}, {2, 6}, {4, 11}, {6, 20}, {2, 8}}
                  Else
                     cate = 53
                     ques = New String() {"62,75,76,77,80,82,83,84,85,86,87,88,113,135,145", "31,37,56,57,58,66,77,78,132,135", "39,68,98,102,104,108,113,119,120,121,122,135,136,144,145", "27,37,40,45,97,141,142", "33,35,43,57,96,99,117,118,137", "27,38,46,47,51,59,60,61,63,64,74,95,97,144", "46,47,49,65,69,94,100,105,114,115,134,138,139", "29,36,42,45,48,53,60,63,67,71,90,101,119,120,121,122,123,126,127,128,130,137", "27,34,36,49,67,70,71,94,95,107"}
                     cateA = {{3, 11}, {3, 8}, {4, 15}, {2, 6}, {2, 6}, {3, 11}, {2, 9}, {6, 19}, {4, 10}}
                  End If
               Else
                  If m_ClientInfo.sngAge < 12 Then
                     cate = 54
                     ques = New String() {"37,38,56,57,58,59,60,61,64,71,76,78,104,108,121,136,144,145", "39,68,98,102,108,113,120,121,135,136,144", "28,73,77,80,82,83,84,85,86,87,88,110,125", "35,44,66,99,100,103,109,117,118,124,133", "27,34,36,39,43,49,64,67,74,94,95,97,112,113", "78,93,96,106,126,129", "65,69,100,114,115,123", "29,33,40,42,45,47,48,49,51,53,59,63,67,74,101,107,119,126,127,128,130,137,142", "31,41,42,46,47,63,90"}
                     cateA = {{4, 14}, {3, 9}, {2, 9}, {1, 4}, {3, 11}, {2, 4}, {1, 3}, {6, 19}, {1, 4}}
                  Else
                     cate = 55
                     ques = New String() {"35,38,40,43,55,56,57,58,59,60,61,71,73,76,78,104,109,133,145", "56,77,82,83,84,85,87,88", "43,55,66,73,103,113,117,118,129", "68,80,98,102,104,108,110,113,119,121,135,136,144", "27,34,36,37,39,43,51,64,74,91,95,97,113,116,131", "34,48,49,52,65,67,69,94,96,100,102,114,115,123,134,138", "29,33,42,45,48,53,59,60,63,90,101,107,119,120,121,122,123,126,127,128,130,137", "41,46,47,51,60,63,74,90,114,130,139"}
                     cateA = {{9, 18}, {2, 8}, {1, 4}, {4, 13}, {4, 12}, {4, 12}, {5, 18}, {1, 5}}
                  End If
               End If

               For i = ques.GetLowerBound(0) To ques.GetUpperBound(0)
                  iTmp = Split(ques(i), ",")
                  For j = iTmp.GetLowerBound(0) To iTmp.GetUpperBound(0)
                     ' Each listed 1-based item adds its code minus 1, so code 1 adds 0 and code 3
                     ' adds 2. List totals start at slot 4.
                     vFactorA(i + 4) = vFactorA(i + 4) + (CInt(txt(CInt(iTmp(j)) - 1)) - 1)
                  Next
                  ' Slot 0 adds up the list totals, so an item that appears in two lists is
                  ' counted twice. For example, item 76 appears in the first two lists of code 52.
                  vFactorA(0) = vFactorA(0) + vFactorA(i + 4)
               Next

               For i = cateA.GetLowerBound(0) To cateA.GetUpperBound(0)
                  ' The default is band 3. A total at or below the first limit gives band 1;
                  ' otherwise a total at or below the second limit gives band 2. For example, list
                  ' 1 of code 52 has limits 2 and 6, so a total of 4 gives 52.1.2.
                  vDoctorIdeaA(i + 4) = cate & "." & (i + 1).ToString & ".3"
                  For j = cateA.GetLowerBound(1) To cateA.GetUpperBound(1)
                     If vFactorA(i + 4) <= cateA(i, j) Then
                        vDoctorIdeaA(i + 4) = cate & "." & (i + 1).ToString & "." & (j + 1).ToString
                        Exit For
                     End If
                  Next
               Next

               rv = True
            End If
         End If
         If Not rv Then Exit Try
         Return rv
      Catch ex As Exception
         Return False
      End Try
   End Function

End Class
