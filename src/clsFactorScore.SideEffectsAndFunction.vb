' Scores a set of questionnaires. Each public function passes the client info to SplitClientInfo
' and splits the answer text on the item separator. It requires an exact item count, then fills
' ByRef totals, group sums, text labels or level codes of the form "NN.1.k". Answers arrive as
' numeric option codes starting at 1. Some scales subtract 1 so the first option scores zero, and
' others look the code up in a fixed score table. Labels and level codes come from ascending
' threshold arrays, where the first threshold the score does not exceed picks the entry. A
' function returns True only when both checks pass and no exception is raised; any exception
' returns False.
Partial Public Class clsFactorScore

    ''' <summary>
    ''' Separates the top-level sections of the vertigo answer text: the paired item codes come
    ''' first, then two free-text entries that prefix the first two appraisals.
    ''' </summary>
    Private Const g_AnswerSpecialSplitChar As String = "@@"

	'//眩晕症状计分
	Public Function GetTessFactorScore( _
	ByVal vInfo As String, _
	ByVal vAnswer As String, _
	ByRef vFactorA(,) As Single, _
	ByRef vAppraiseA() As String) As Boolean
		Dim IsOk As Boolean = False
		' Cumulative question bounds: rows 0 to 5 hold questions 1-7, 8-10, 11-14, 15-22, 23-27
		' and 28-33. Questions past 33 are in no group, and row 6 sums rows 0 to 5.
		Dim tAskNumberA() As Integer = {0, 7, 10, 14, 22, 27, 33, 36}
		Dim tAnswer() As String
		Dim tSplitAnswer() As String
		Dim tJ As Integer
		Dim tK As Integer
		Dim tAppraise1() As String
		Dim tAppraise2() As String
		Try
			'//创建变量计算所需确定的内容
			ReDim vAppraiseA(3)
			' Seven rows by four columns. The outputs are zeroed before any check, so a failed
			' call still hands back a cleared grid and four empty appraisal slots.
			ReDim vFactorA(6, 3)
			'//vFactorA（，0）-原始分总和
			'//vFactorA（，1）-原始分平均
			'//vFactorA（，2）-换算分总和
			'//vFactorA（，3）-换算分平均
			For tK = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
				For tJ = vFactorA.GetLowerBound(1) To vFactorA.GetUpperBound(1)
					vFactorA(tK, tJ) = 0
				Next
			Next
			tAnswer = Split(vAnswer, g_AnswerSpecialSplitChar)
			If SplitClientInfo(vInfo) Then
				'//计算
				tSplitAnswer = Split(tAnswer(0), g_AnswerSplitChar)
				' Thirty-six questions, each a pair of raw code and converted code, give 72 items;
				' any other count leaves IsOk False.
				If tSplitAnswer.Length = 72 Then
					tK = 0
					' tJ steps over raw entries only; tJ + 1 is the converted entry of the same
					' question, and tJ / 2 + 1 is the 1-based question number.
					For tJ = tSplitAnswer.GetLowerBound(0) To tSplitAnswer.GetUpperBound(0) Step 2
						' Crossing a group bound closes the previous row by averaging over its
						' question count. Example: seven questions in row 0 with raw sum 14 give
						' an average of 2. Question 34 closes row 5 and moves tK to 6.
						If (tJ / 2 + 1 > tAskNumberA(tK + 1)) Then
							vFactorA(tK, 1) = Math.Round(vFactorA(tK, 0) / (tAskNumberA(tK + 1) - tAskNumberA(tK)), 2)
							vFactorA(tK, 3) = Math.Round(vFactorA(tK, 2) / (tAskNumberA(tK + 1) - tAskNumberA(tK)), 2)
							tK = tK + 1
						End If
						' From question 34 on, tK is 6, so those answers add to no row; row 6 is
						' filled only by the summing loop below.
						If tK < 6 Then
							vFactorA(tK, 0) = vFactorA(tK, 0) + (CInt(tSplitAnswer(tJ)) - 1)
							vFactorA(tK, 2) = vFactorA(tK, 2) + (CInt(tSplitAnswer(tJ + 1)) - 1)
						End If
					Next
					'//总量表值
					For tJ = 0 To 5
						vFactorA(6, 0) = vFactorA(6, 0) + vFactorA(tJ, 0)
						vFactorA(6, 2) = vFactorA(6, 2) + vFactorA(tJ, 2)
					Next
					' The scale average divides by the 33 grouped questions, not by all 36.
					vFactorA(6, 1) = Math.Round(vFactorA(6, 0) / (36 - 3), 2)
					vFactorA(6, 3) = Math.Round(vFactorA(6, 2) / (36 - 3), 2)
                    tAppraise1 = New String() {"无该项症状", "极轻或可疑", "轻度", "中度", "重度"}
                    tAppraise2 = New String() {"无", "轻", "中", "重", "不肯定"}
                    ' Indices 66 and 68 are the raw codes of questions 34 and 35; a code of 1 to 5
                    ' selects the severity word. A code outside that range raises and the function
                    ' returns False.
                    vAppraiseA(0) = tAnswer(1) + Space(4) + tAppraise1(CInt(tSplitAnswer(66)) - 1)
                    vAppraiseA(1) = tAnswer(2) + Space(4) + tAppraise1(CInt(tSplitAnswer(68)) - 1)
                    ' Indices 70 and 71 are the two codes of question 36, each mapped through the
                    ' four-level list that ends with an uncertain option.
                    vAppraiseA(2) = tAppraise2(CInt(tSplitAnswer(70)) - 1)
                    vAppraiseA(3) = tAppraise2(CInt(tSplitAnswer(71)) - 1)
					'//后处理
					IsOk = True
				End If
			End If
			If Not IsOk Then
			End If
			Return IsOk
		Catch ex As Exception
			Return False
		End Try
	End Function

	'//社会支持量表计分
	Public Function GetSersFactorScore( _
	ByVal vInfo As String, _
	ByVal vAnswer As String, _
	ByRef vFactor As Integer, _
	ByRef vAppraiseA() As String, _
	ByRef vDoctorIdea As String) As Boolean
		Dim IsOk As Boolean = False
		Dim tIndex As Integer
		Dim tAnswer() As String
		Dim tAppraise1() As String
		Dim tAppraiseLev() As Integer
		Try
			'//创建变量计算所需确定的内容
			ReDim vAppraiseA(13)
			vFactor = 0
			If SplitClientInfo(vInfo) Then
				tAnswer = Split(vAnswer, g_AnswerSplitChar)
				' Fourteen items; each code minus 1 adds to the total, and the code itself (1 to
				' 4) picks that item's severity word.
				If tAnswer.Length = 14 Then
					'//计算
					tAppraise1 = New String() {"没有", "轻度", "中度", "重度"}
					For tIndex = tAnswer.GetLowerBound(0) To tAnswer.GetUpperBound(0)
						vFactor = vFactor + CInt(tAnswer(tIndex)) - 1
						vAppraiseA(tIndex) = tAppraise1(CInt(tAnswer(tIndex)) - 1)
					Next
					'//后处理
					tAppraiseLev = New Integer() {18, 29}
					' Default level 3 stands when the total exceeds 29. Example: all answers 3
					' give 14 × 2 = 28, which passes 18 and stops at 29, giving "39.1.2".
					vDoctorIdea = "39.1.3"
					For tIndex = tAppraiseLev.GetLowerBound(0) To tAppraiseLev.GetUpperBound(0)
						If vFactor <= tAppraiseLev(tIndex) Then
							vDoctorIdea = "39.1." & (tIndex + 1).ToString
							Exit For
						End If
					Next
					IsOk = True
				End If
			End If
			If Not IsOk Then
			End If
			Return IsOk
		Catch ex As Exception
			Return False
		End Try
	End Function

	'//应对能力量表计分
	Public Function GetResesFactorScore( _
	ByVal vInfo As String, _
	ByVal vAnswer As String, _
	ByRef vFactor As Integer, _
	ByRef vDoctorIdea As String) As Boolean
		Dim IsOk As Boolean = False
		Dim tIndex As Integer
		Dim tAnswer() As String
		Dim tAppraiseLev() As Integer
		Try
			'//创建变量计算所需确定的内容
			vFactor = 0
			If SplitClientInfo(vInfo) Then
				tAnswer = Split(vAnswer, g_AnswerSplitChar)
				' Ten items summed as code minus 1; vDoctorIdea is only assigned when the count
				' matches.
				If tAnswer.Length = 10 Then
					'//计算
					For tIndex = tAnswer.GetLowerBound(0) To tAnswer.GetUpperBound(0)
						vFactor = vFactor + CInt(tAnswer(tIndex)) - 1
					Next
					'//后处理
					vDoctorIdea = "40.1.3"
					tAppraiseLev = New Integer() {18, 29}
					' Total ≤ 18 gives "40.1.1", ≤ 29 gives "40.1.2", otherwise the preset
					' "40.1.3" stays.
					For tIndex = tAppraiseLev.GetLowerBound(0) To tAppraiseLev.GetUpperBound(0)
						If vFactor <= tAppraiseLev(tIndex) Then
							vDoctorIdea = "40.1." & (tIndex + 1).ToString
							Exit For
						End If
					Next
					IsOk = True
				End If
			End If
			If Not IsOk Then
			End If
			Return IsOk
		Catch ex As Exception
			Return False
		End Try
	End Function

	'//日常生活能力量表计分
	Public Function GetAdlFactorScore( _
	ByVal vInfo As String, _
	ByVal vAnswer As String, _
	ByRef vFactorA() As Integer, _
	ByRef vAppraise As String) As Boolean
		Dim IsOk As Boolean = False
		Dim tIndex As Integer
		Dim tJ As Integer
		' Two question groups of 6 and 8 numbers, covering items 1 to 14 once each; group k sums
		' into vFactorA(k + 1).
		Dim tQuestionNumberA() As String = New String() {"2,6,7,8,10,12", "1,3,4,5,9,11,13,14"}
		Dim tAnswer() As String
		Dim tSplitQNumberA() As String
		Dim tHighCount As Integer = 0
		Try
			'//创建变量计算所需确定的内容
			ReDim vFactorA(2)
			For tIndex = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
				vFactorA(tIndex) = 0
			Next
			If SplitClientInfo(vInfo) Then
				tAnswer = Split(vAnswer, g_AnswerSplitChar)
				If tAnswer.Length = 14 Then
					For tIndex = tQuestionNumberA.GetLowerBound(0) To tQuestionNumberA.GetUpperBound(0)
						tSplitQNumberA = Split(tQuestionNumberA(tIndex), ",")
						For tJ = tSplitQNumberA.GetLowerBound(0) To tSplitQNumberA.GetUpperBound(0)
							' Raw codes are added without subtracting 1. Each answer of 3 or more
							' also counts toward tHighCount across both groups.
							vFactorA(tIndex + 1) = vFactorA(tIndex + 1) + CInt(tAnswer(CInt(tSplitQNumberA(tJ)) - 1))
							If CInt(tAnswer(CInt(tSplitQNumberA(tJ)) - 1)) >= 3 Then
								tHighCount = tHighCount + 1
							End If
						Next
						' vFactorA(0) gathers each group sum after that group finishes, so it ends
						' as the total of all 14 codes.
						vFactorA(0) = vFactorA(0) + vFactorA(tIndex + 1)
					Next
					vAppraise = "明显功能障碍"
					' Below 15 means no impairment. A total of 15 to 21 with at most one answer of
					' 3 or more means some decline. Anything else keeps the marked-impairment
					' label; for example, a total of 20 with two answers of 3 is marked.
					If vFactorA(0) < 15 Then
						vAppraise = "无功能障碍"
					ElseIf vFactorA(0) <= 21 And tHighCount < 2 Then
						vAppraise = "功能有一定程度的下降"
					End If
					'//后处理
					IsOk = True
				End If
			End If
			If Not IsOk Then
			End If
			Return IsOk
		Catch ex As Exception
			Return False
		End Try
	End Function

	'//长谷川痴呆筛查量表计分
	Public Function GetSdssFactorScore( _
	ByVal vInfo As String, _
	ByVal vAnswer As String, _
	ByRef vFactor As Integer, _
	ByRef vAppraiseA() As String) As Boolean
		Dim IsOk As Boolean = False
		Dim tIndex As Integer
		Dim tAnswer() As String
		Try
			'//创建变量计算所需确定的内容
			ReDim vAppraiseA(10)
            vFactor = 0
			If SplitClientInfo(vInfo) Then
				tAnswer = Split(vAnswer, g_AnswerSplitChar)
                If tAnswer.Length = 10 Then
                    '//计算
                    For tIndex = 0 To 9
                        vFactor = vFactor + CInt(tAnswer(tIndex)) - 1
                    Next
                    '//后处理
                    vAppraiseA(0) = CStr(IIf(vFactor < 2, "正常", "有社会功能缺陷"))
                    For tIndex = 0 To 9
                        vAppraiseA(tIndex + 1) = "无"
                        ' Code 2 and code 3 get the two deficit labels; any other code, including
                        ' 1, leaves "无".
                        If CInt(tAnswer(tIndex)) = 2 Then
                            vAppraiseA(tIndex + 1) = "有功能缺陷"
                        ElseIf CInt(tAnswer(tIndex)) = 3 Then
                            vAppraiseA(tIndex + 1) = "严重功能缺陷"
                        End If
                    Next
                    IsOk = True
                End If
			End If
			If Not IsOk Then
			End If
			Return IsOk
		Catch ex As Exception
			Return False
		End Try
	End Function

	'//精神状况量表计分
	Public Function GetYaleBrownFactorScore( _
	ByVal vInfo As String, _
	ByVal vAnswer As String, _
	ByRef vFactorA() As Integer, _
	ByRef vDoctorIdea As String) As Boolean
		Dim IsOk As Boolean = False
		' Items 1 to 5 sum into vFactorA(0) and items 6 to 10 into vFactorA(1), each as code minus
		' 1; vFactorA(2) collects both.
		Dim tNumberGroupA(,) As Integer = New Integer(1, 4) {{1, 2, 3, 4, 5}, {6, 7, 8, 9, 10}}
		Dim tIndex As Integer
		Dim tJ As Integer
		Dim tAnswer() As String
		Dim tAppraiseLev() As Integer
		Try
			'//创建变量计算所需确定的内容
			ReDim vFactorA(2)
			For tIndex = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
				vFactorA(tIndex) = 0
			Next
			If SplitClientInfo(vInfo) Then
				tAnswer = Split(vAnswer, g_AnswerSplitChar)
				If tAnswer.Length = 10 Then
					'//计算
					For tIndex = tNumberGroupA.GetLowerBound(0) To tNumberGroupA.GetUpperBound(0)
						For tJ = tNumberGroupA.GetLowerBound(1) To tNumberGroupA.GetUpperBound(1)
							vFactorA(tIndex) = vFactorA(tIndex) + CInt(tAnswer(tNumberGroupA(tIndex, tJ) - 1)) - 1
						Next
						vFactorA(2) = vFactorA(2) + vFactorA(tIndex)
					Next
					'//后处理
					tAppraiseLev = New Integer() {4, 10, 20, 30}
					' The four thresholds map to levels 1 to 4, and anything above 30 keeps the
					' preset level 4. Example: a total of 15 passes 4 and 10 and stops at 20,
					' giving "43.1.3".
					vDoctorIdea = "43.1.4"
					For tIndex = tAppraiseLev.GetLowerBound(0) To tAppraiseLev.GetUpperBound(0)
						If vFactorA(2) <= tAppraiseLev(tIndex) Then
							vDoctorIdea = "43.1." & (tIndex + 1).ToString
							Exit For
						End If
					Next
					IsOk = True
				End If
			End If
			If Not IsOk Then
			End If
			Return IsOk
		Catch ex As Exception
			Return False
		End Try
	End Function

	'//匹兹堡睡眠质量指数量表计分
	Public Function GetNosieFactorScore( _
	ByVal vInfo As String, _
	ByVal vAnswer As String, _
	ByRef vFactorA() As Integer) As Boolean
		Dim IsOk As Boolean = False
		Dim tIndex As Integer
		' Seven groups map to vFactorA(0) to vFactorA(6); the empty third entry is skipped by the
		' length test, and its slot is computed separately below. Items 1, 8, 16 and 30 are in no
		' list and feed only that separate slot.
		Dim tQuestionNumberA() As String = New String() {"13,14,21,24,25", "4,9,15,17,19", "", "2,6,10,11,12,29", "5,22,27", "3,18,23", "7,20,26,28"}
		' Option codes 1 to 5 become 0, 2, 4, 6 or 8 points; a code outside 1 to 5 raises and
		' returns False.
		Dim tScoreA() As Integer = New Integer() {0, 2, 4, 6, 8}
		Dim tAnswer() As String
		Dim tSplitQNumberA() As String
		Dim tJ As Integer
		Dim tGroupSumA() As Integer
		Dim tNumberGroupA(,) As Integer
		Try
			'//创建变量计算所需确定的内容
			ReDim vFactorA(9)
			For tIndex = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
				vFactorA(tIndex) = 0
			Next
			If SplitClientInfo(vInfo) Then
				tAnswer = Split(vAnswer, g_AnswerSplitChar)
				If tAnswer.Length = 30 Then
					'//计算
					For tIndex = tQuestionNumberA.GetLowerBound(0) To tQuestionNumberA.GetUpperBound(0)
						If tQuestionNumberA(tIndex).Length > 0 Then
							tSplitQNumberA = Split(tQuestionNumberA(tIndex), ",")
							For tJ = tSplitQNumberA.GetLowerBound(0) To tSplitQNumberA.GetUpperBound(0)
								vFactorA(tIndex) = vFactorA(tIndex) + tScoreA(CInt(tAnswer(CInt(tSplitQNumberA(tJ)) - 1)) - 1)
							Next
						End If
					Next
					' Five items of at most 8 points give at most 40, so this reverses group 0 to
					' run from 40 down to 0.
					vFactorA(0) = 40 - vFactorA(0)
					tGroupSumA = New Integer(1) {}
					tNumberGroupA = New Integer(1, 1) {{8, 30}, {1, 16}}
					For tIndex = tNumberGroupA.GetLowerBound(0) To tNumberGroupA.GetUpperBound(0)
						For tJ = tNumberGroupA.GetLowerBound(1) To tNumberGroupA.GetUpperBound(1)
							tGroupSumA(tIndex) = tGroupSumA(tIndex) + CInt(tAnswer(tNumberGroupA(tIndex, tJ) - 1)) - 1
						Next
					Next
					' Each pair sums code minus 1: items 8 and 30 add, items 1 and 16 subtract,
					' the result is shifted by 8 and doubled. Example: all four coded 3 give (8 +
					' 4 - 4) × 2 = 16.
					vFactorA(2) = (8 + tGroupSumA(0) - tGroupSumA(1)) * 2
					vFactorA(7) = vFactorA(0) + vFactorA(1) + vFactorA(2)
					vFactorA(8) = vFactorA(3) + vFactorA(4) + vFactorA(5) + vFactorA(6)
					' Slots 7 and 8 total the first three and the last four groups; slot 9 offsets
					' their difference by 128.
					vFactorA(9) = 128 + vFactorA(7) - vFactorA(8)
					'//后处理
					IsOk = True
				End If
			End If
			If Not IsOk Then
			End If
			Return IsOk
		Catch ex As Exception
			Return False
		End Try
	End Function

	'//移民适应量表计分
	Public Function GetMastFactorScore( _
	ByVal vInfo As String, _
	ByVal vAnswer As String, _
	ByRef vFactor As Integer, _
	ByRef vAppraise As String) As Boolean
		Dim IsOk As Boolean = False
		Dim tJ As Integer
		Dim tIndex As Integer
		' The five groups pair row by row with tScoreBaseArray; within a row, column 0 scores
		' option 1 and column 1 scores option 2.
		Dim tQuestionNumberA() As String = New String() {"2,5,7,8", "9", "4,6,10,17", "19", "3,11,12,13,14,15,16,18,20,21,22,23"}
		Dim tScoreBaseArray(,) As Integer = New Integer(4, 1) {{0, 2}, {5, 0}, {1, 0}, {5, 2}, {2, 0}}
		Dim tAnswer() As String
		Dim tSplitQNumberA() As String
		Dim tAppraiseLevel() As Integer
		Dim tAppraiseString() As String
		Try
			'//创建变量计算所需确定的内容
			vFactor = 0
			If SplitClientInfo(vInfo) Then
				tAnswer = Split(vAnswer, g_AnswerSplitChar)
				' Only items 2 to 23 are scored; item 1, the unscored opening question, and
				' items 24 and 25 only count toward the length check.
				If tAnswer.Length = 25 Then
					'//计算
					For tIndex = tQuestionNumberA.GetLowerBound(0) To tQuestionNumberA.GetUpperBound(0)
						tSplitQNumberA = Split(tQuestionNumberA(tIndex), ",")
						For tJ = tSplitQNumberA.GetLowerBound(0) To tSplitQNumberA.GetUpperBound(0)
							' Only codes 1 and 2 fit the two-column table; any other code raises
							' and returns False. Example: answering 1 on item 9 adds 5, answering
							' 2 adds 0.
							vFactor = vFactor + tScoreBaseArray(tIndex, CInt(tAnswer(CInt(tSplitQNumberA(tJ)) - 1)) - 1)
						Next
					Next
					'//后处理
					tAppraiseLevel = New Integer() {0, 4, 6, 25, 39}
					tAppraiseString = New String() {"无", "低", "轻", "中度", "较重", "严重"}
					' Five thresholds select among six labels; a score above 39 keeps the last
					' label. Example: a score of 5 passes 0 and 4 and stops at 6, giving "轻".
					vAppraise = tAppraiseString(tAppraiseString.GetUpperBound(0))
					For tIndex = tAppraiseLevel.GetLowerBound(0) To tAppraiseLevel.GetUpperBound(0)
						If vFactor <= tAppraiseLevel(tIndex) Then
							vAppraise = tAppraiseString(tIndex)
							Exit For
						End If
					Next
					IsOk = True
				End If
			End If
			If Not IsOk Then
			End If
			Return IsOk
		Catch ex As Exception
			Return False
		End Try
	End Function

	'//Barthel指数量表计分
	Public Function GetScapFactorScore( _
	ByVal vInfo As String, _
	ByVal vAnswer As String, _
	ByRef vFactorA() As Integer) As Boolean
		Dim IsOk As Boolean = False
		Dim tIndex As Integer
		Dim tAnswer() As String
		Try
			'//创建变量计算所需确定的内容
			ReDim vFactorA(1)
			For tIndex = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
				vFactorA(tIndex) = 0
			Next
			If SplitClientInfo(vInfo) Then
				tAnswer = Split(vAnswer, g_AnswerSplitChar)
				' Nineteen items: the first eighteen raw codes are summed without adjustment into
				' vFactorA(0), and the last is stored alone in vFactorA(1).
				If tAnswer.Length = 19 Then
					'//计算
					For tIndex = 0 To 17
						vFactorA(0) = vFactorA(0) + CInt(tAnswer(tIndex))
					Next
					vFactorA(1) = CInt(tAnswer(18))
					'//后处理
					IsOk = True
				End If
			End If
			If Not IsOk Then
			End If
			Return IsOk
		Catch ex As Exception
			Return False
		End Try
	End Function

	'//老年抑郁表计分
	Public Function GetGdsFactorScore( _
	ByVal vInfo As String, _
	ByVal vAnswer As String, _
	ByRef vFactor As Integer, _
	ByRef vAppraise As String, _
	ByRef vDoctorIdea As String) As Boolean
		Dim IsOk As Boolean = False
		Dim tIndex As Integer
		Dim tJ As Integer
		' Group 0 scores a point for option 2, and group 1, the other twenty items, scores a point
		' for option 1; together they cover items 1 to 30 once each.
		Dim tQuestionNumberA() As String = New String() {"1,5,7,9,15,19,21,27,29,30", "2,3,4,6,8,10,11,12,13,14,16,17,18,20,22,23,24,25,26,28"}
		Dim tScoreBaseArray(,) As Integer = New Integer(1, 1) {{0, 1}, {1, 0}}
		Dim tAnswer() As String
		Dim tSplitQNumberA() As String
		Dim tAppraiseLevel() As Integer
		Dim tAppraiseString() As String
		Try
			'//创建变量计算所需确定的内容
			vFactor = 0
			If SplitClientInfo(vInfo) Then
				tAnswer = Split(vAnswer, g_AnswerSplitChar)
				If tAnswer.Length = 30 Then
					'//计算
					For tIndex = tQuestionNumberA.GetLowerBound(0) To tQuestionNumberA.GetUpperBound(0)
						tSplitQNumberA = Split(tQuestionNumberA(tIndex), ",")
						For tJ = tSplitQNumberA.GetLowerBound(0) To tSplitQNumberA.GetUpperBound(0)
							' Only codes 1 and 2 fit the table. Example: answering 1 everywhere
							' scores 0 from group 0 and 20 from group 1, a total of 20.
							vFactor = vFactor + tScoreBaseArray(tIndex, CInt(tAnswer(CInt(tSplitQNumberA(tJ)) - 1)) - 1)
						Next
					Next
					'//后处理
					tAppraiseLevel = New Integer() {10, 20}
					tAppraiseString = New String() {"正常", "轻度抑郁", "中重度抑郁"}
					vAppraise = tAppraiseString(tAppraiseString.GetUpperBound(0))
					vDoctorIdea = "47.1.3"
					' A total ≤ 10 gives the first label and "47.1.1", ≤ 20 gives the second label
					' and "47.1.2", and above 20 the preset third label and "47.1.3" stay; the
					' all-1 total of 20 gives "47.1.2".
					For tIndex = tAppraiseLevel.GetLowerBound(0) To tAppraiseLevel.GetUpperBound(0)
						If vFactor <= tAppraiseLevel(tIndex) Then
							vAppraise = tAppraiseString(tIndex)
							vDoctorIdea = "47.1." & (tIndex + 1).ToString
							Exit For
						End If
					Next
					IsOk = True
				End If
			End If
			If Not IsOk Then
			End If
			Return IsOk
		Catch ex As Exception
			Return False
		End Try
	End Function

End Class
