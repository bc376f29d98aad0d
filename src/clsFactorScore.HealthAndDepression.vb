' Scores several questionnaires from one delimited answer string. Each method calls
' SplitClientInfo with vInfo and stops if it returns False. It then splits vAnswer on
' g_AnswerSplitChar, requires an exact item count, and sums per-item values, some of them
' reverse-scored. Each total is mapped to an appraisal band through a short table of cut points,
' and the results come back through ByRef arguments. A method returns True only when the info was
' accepted and the count matched; any exception, such as CInt failing on a non-numeric answer,
' makes it return False.
Option Strict Off
Option Explicit On

Partial Public Class clsFactorScore
	
	''' <summary>
	''' Takes 28 answers read as four blocks of seven consecutive items. vFactorA(0) to vFactorA(3)
	''' receive the block sums, vFactorA(4) receives the total, and vAppraiseA receives one
	''' appraisal per score.
	''' </summary>
	Public Function GetGhqFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactorA() As Integer, ByRef vAppraiseA() As String) As Boolean
		'功能：计算GHQ心理健康状况自评量表数据
		'
		'返入：vAnswer -- 数据答案字符串
		'返出：vFactorA -- 各因子分数，vAppraiseA() -- 各因子评语
		
		Dim i As Integer
		Dim j As Integer
		
		Dim success As Boolean
		Dim DataA() As String
		
		Dim LevelCutA(,) As Integer
		Dim m As Integer
		Dim aAppraise(,) As String
		
		Dim blnOk As Boolean
		blnOk = False
		
		Try
			' ReDim with upper bound 4 gives five elements, indices 0 to 4. Both outputs are reset
			' before any check, so a False return still leaves zeroed scores and empty appraisals.
			ReDim vAppraiseA(4)
			ReDim vFactorA(4)
			For i = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
				vFactorA(i) = 0
			Next 
			
			success = SplitClientInfo(vInfo)
			If success Then
				
				DataA = Split(vAnswer, g_AnswerSplitChar)
				If (DataA.Length = 28) Then
					For i = 0 To 3
						For j = 0 To 6
							' Answer index i*7+j puts answers 0–6 in block 0, 7–13 in block 1, and
							' so on; block 2 reads answers 14 to 20.
							vFactorA(i) = vFactorA(i) + CInt(DataA(i * 7 + j))
						Next 
						' The total is increased after each block is finished, so vFactorA(4) ends
						' as the sum of all 28 answers.
						vFactorA(4) = vFactorA(4) + vFactorA(i)
					Next 
					
					' Row 0 holds the cut points for the four block scores and row 1 those for the
					' total. Each row is ascending, so the first cut that the score does not
					' exceed picks the band.
					ReDim LevelCutA(1, 2)
					LevelCutA(0, 0) = 7
					LevelCutA(0, 1) = 14
					LevelCutA(0, 2) = 21
					LevelCutA(1, 0) = 28
					LevelCutA(1, 1) = 56
					LevelCutA(1, 2) = 84
					
					ReDim aAppraise(1, 3)
					aAppraise(0, 0) = "好"
					aAppraise(0, 1) = "正常"
					aAppraise(0, 2) = "有中度问题"
					aAppraise(0, 3) = "有重度问题"
					aAppraise(1, 0) = "健康"
					aAppraise(1, 1) = "基本健康"
					aAppraise(1, 2) = "有健康问题"
					aAppraise(1, 3) = "有严重健康问题"
					
					' m becomes 1 only at index 4, so the total uses the second row of cuts and
					' appraisals and the blocks use the first.
					m = 0
					For i = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
						If (i >= 4) Then
							m = 1
						End If
						' The default is the last, most severe column, which applies when the
						' score exceeds every cut. For example, a block score of 15 fails the test
						' against 7 and against 14, passes against 21, and gets column 2. A total
						' of 90 exceeds 84 and keeps column 3.
						vAppraiseA(i) = aAppraise(m, aAppraise.GetUpperBound(1))
						For j = LevelCutA.GetLowerBound(1) To LevelCutA.GetUpperBound(1)
							If (vFactorA(i) <= LevelCutA(m, j)) Then
								vAppraiseA(i) = aAppraise(m, j)
								Exit For
							End If
						Next 
					Next 
					blnOk = True
				End If
			End If
			If Not blnOk Then
			End If
			
			GetGhqFactorScore = blnOk
		Catch ex As Exception
			GetGhqFactorScore = False
		End Try
	End Function
	
	''' <summary>
	''' Takes 195 answers in 18 consecutive sections and adds section k's points into vFactorA(k+2).
	''' vFactorA(0) is the sum of all sections and vFactorA(1) is the sum of the last six.
	''' </summary>
	Public Function GetCmiFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactorA() As Integer) As Boolean
		'功能：计算CMI躯体化障碍
		'
		'返入：vAnswer -- 数据答案字符串
		'返出：vFactorA -- 各因子分数
		
		Dim i As Integer
		Dim j As Integer
		
		' Each entry is the exclusive end index of a section, that is, the running count of items
		' through that section. The last entry, 195, equals the required answer count.
		Dim SectionEndA() As Integer = {9, 27, 40, 63, 71, 78, 96, 107, 114, 123, 138, 144, 156, 162, 171, 177, 186, 195}
		
		Dim success As Boolean
		Dim DataA() As String
		
		Dim blnOk As Boolean
		blnOk = False
		
		Try
			ReDim vFactorA(19)
			For i = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
				vFactorA(i) = 0
			Next 
			
			success = SplitClientInfo(vInfo)
			If success Then
				
				DataA = Split(vAnswer, g_AnswerSplitChar)
				If (DataA.Length = 195) Then
					j = 0
					For i = DataA.GetLowerBound(0) To DataA.GetUpperBound(0)
						' The section index advances once when i reaches the current end. At i=8,
						' j stays 0; at i=9, j becomes 1, so answer 9 goes into vFactorA(3).
						' Because 195 is never reached, j tops out at 17 and j+2 at 19, the last
						' slot.
						If i >= SectionEndA(j) Then j = j + 1
						' Each answer scores 2 minus its value, so a value of 1 adds 1 and a value
						' of 2 adds nothing.
						vFactorA(j + 2) = vFactorA(j + 2) + (2 - CInt(DataA(i)))
					Next i
					
					For i = 2 To 19
						vFactorA(0) = vFactorA(0) + vFactorA(i)
					Next 
					' Indices 14 to 19 hold sections 13 to 18 when counted from one.
					vFactorA(1) = vFactorA(14) + vFactorA(15) + vFactorA(16) + vFactorA(17) + vFactorA(18) + vFactorA(19)
					blnOk = True
				End If
			End If
			If Not blnOk Then
			End If
			
			GetCmiFactorScore = blnOk
		Catch ex As Exception
			GetCmiFactorScore = False
		End Try
	End Function
	
	''' <summary>
	''' Takes 20 answers. The items in the first row of ItemFactorA are added as given; those in the
	''' second row are reverse-scored as 5 minus the answer. vFactorA(0,0) holds the raw sum and
	''' vFactorA(0,1) holds the raw sum times 1.25.
	''' </summary>
	Public Function GetSdsFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactorA(,) As Single, ByRef vAppraise As String, ByRef vDoctorIdea As String) As Boolean
		'功能：计算SDS抑郁自评量表
		'返入：vAnswer -- 数据答案字符串
		'返出：vFactorA -- 各因子分数
		'      vAppraise -- 各项评语，vDoctorIdea -- 医生处理意见
		
		Dim i As Integer
		Dim j As Integer
		
		Dim ItemFactorA(,) As Integer = {{1, 3, 4, 7, 8, 9, 10, 13, 15, 19}, {2, 5, 6, 11, 12, 14, 16, 17, 18, 20}}
		
		Dim success As Boolean
		Dim DataA() As String
		
		Dim LevelCutA() As Integer
		Dim AppraiseA() As String
		
		Dim blnOk As Boolean
		blnOk = False
		
		Try
			ReDim vFactorA(0, 1)
			For i = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
				For j = vFactorA.GetLowerBound(1) To vFactorA.GetUpperBound(1)
					vFactorA(i, j) = 0
				Next 
			Next 
			
			success = SplitClientInfo(vInfo)
			If success Then
				
				DataA = Split(vAnswer, g_AnswerSplitChar)
				If (DataA.Length = 20) Then
					For i = ItemFactorA.GetLowerBound(0) To ItemFactorA.GetUpperBound(0)
						If (i = 0) Then
							For j = ItemFactorA.GetLowerBound(1) To ItemFactorA.GetUpperBound(1)
								' Item numbers in ItemFactorA count from one, so each is reduced
								' by one to index DataA.
								vFactorA(0, 0) = vFactorA(0, 0) + CInt(DataA(ItemFactorA(i, j) - 1))
							Next 
						Else
							For j = ItemFactorA.GetLowerBound(1) To ItemFactorA.GetUpperBound(1)
								vFactorA(0, 0) = vFactorA(0, 0) + (5 - CInt(DataA(ItemFactorA(i, j) - 1)))
							Next 
						End If
					Next 
					' The scaled score is rounded to two decimals. For example, a raw sum of 41
					' gives 51.25.
					vFactorA(0, 1) = CSng(System.Math.Round(vFactorA(0, 0) * 1.25, 2))
					
					LevelCutA = New Integer() {39, 47, 55}
					AppraiseA = New String() {"无", "有（轻度）", "有（中度）", "有（重度）"}
					vAppraise = AppraiseA(AppraiseA.GetUpperBound(0)) & "抑郁症状"
					vDoctorIdea = "17.1.4"
					' The bands use the raw sum, not the scaled score. A raw sum of 44 fails the
					' test against 39, passes against 47, and gives band 1 with advice code
					' "17.1.2". A raw sum above 55 keeps the default band and "17.1.4".
					For j = LevelCutA.GetLowerBound(0) To LevelCutA.GetUpperBound(0)
						If (vFactorA(0, 0) <= LevelCutA(j)) Then
							vAppraise = AppraiseA(j) & "抑郁症状"
							vDoctorIdea = "17.1." & (j + 1).ToString
							Exit For
						End If
					Next 
					blnOk = True
				End If
			End If
			If Not blnOk Then
			End If
			
			GetSdsFactorScore = blnOk
		Catch ex As Exception
			GetSdsFactorScore = False
		End Try
	End Function
	
	''' <summary>
	''' Takes 24 answers grouped into eight factors. Each group lists 1-based item numbers, and
	''' every item from 1 to 24 appears in exactly one group. Each answer minus 1 is added to
	''' vFactorA(group+1), and vFactorA(0) collects all eight groups.
	''' </summary>
	Public Function GetHamdFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactorA() As Integer, ByRef vAppraise As String, ByRef vDoctorIdea As String) As Boolean
		'功能：计算Hamd汉密尔顿抑郁症量表
		'返入：vAnswer -- 数据答案字符串
		'返出：vFactorA -- 各因子分数
		'      vAppraise -- 各项评语，vDoctorIdea -- 医生处理意见
		
		Dim i As Integer
		Dim j As Integer
		
		Dim ItemFactorA() As String = {"10,11,12,15,17", "16", "2,3,9,19,20,21", "18", "1,7,8,14", "4,5,6", "22,23,24", "13"}
		
		Dim success As Boolean
		Dim DataA() As String
		Dim ItemIDA() As String
		
		Dim LevelCutA() As Integer
		Dim AppraiseA() As String
		
		Dim blnOk As Boolean
		blnOk = False
		
		Try
			ReDim vFactorA(8)
			For i = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
				vFactorA(i) = 0
			Next 
			
			success = SplitClientInfo(vInfo)
			If success Then
				
				DataA = Split(vAnswer, g_AnswerSplitChar)
				If (DataA.Length = 24) Then
					For i = ItemFactorA.GetLowerBound(0) To ItemFactorA.GetUpperBound(0)
						ItemIDA = Split(ItemFactorA(i), ",")
						For j = ItemIDA.GetLowerBound(0) To ItemIDA.GetUpperBound(0)
							vFactorA(i + 1) = vFactorA(i + 1) + (CInt(DataA(CInt(ItemIDA(j)) - 1)) - 1)
						Next 
						vFactorA(0) = vFactorA(0) + vFactorA(i + 1)
					Next 
					
					' With the cuts 7, 19 and 34, a total of 20 fails the tests against 7 and 19,
					' passes against 34, and gives band 2 with advice code "18.1.3". A total of 35
					' or more keeps "18.1.4".
					LevelCutA = New Integer() {7, 19, 34}
					AppraiseA = New String() {"没有抑郁症状", "可能有抑郁症状", "可能有中度的抑郁症状", "可能有严重抑郁症状"}
					vAppraise = AppraiseA(AppraiseA.GetUpperBound(0))
					vDoctorIdea = "18.1.4"
					For j = LevelCutA.GetLowerBound(0) To LevelCutA.GetUpperBound(0)
						If (vFactorA(0) <= LevelCutA(j)) Then
							vAppraise = AppraiseA(j)
							vDoctorIdea = "18.1." & (j + 1).ToString
							Exit For
						End If
					Next 
					blnOk = True
				End If
			End If
			If Not blnOk Then
			End If
			
			GetHamdFactorScore = blnOk
		Catch ex As Exception
			GetHamdFactorScore = False
		End Try
	End Function
	
	''' <summary>
	''' Adds each of the 13 answers minus one. For example, thirteen answers of 2 give 13, which
	''' fails the test against 4, passes against 13, and gives "轻度" with advice code "19.1.2".
	''' </summary>
	Public Function GetBdiFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactor As Integer, ByRef vAppraise As String, ByRef vDoctorIdea As String) As Boolean
		'功能：计算BDI 贝克抑郁自评量表
		'返入：vInfo -- 被测者信息，vAnswer -- 数据答案字符串
		'返出：Yes or No，vFactor -- 自评分数，vAppraise -- 自评结论
		'      vDoctorIdea -- 医生建议条目
		
		Dim i As Integer
		Dim j As Integer
		
		Dim success As Boolean
		Dim DataA() As String
		
		Dim LevelCutA() As Integer
		Dim AppraiseA() As String
		
		Dim blnOk As Boolean
		blnOk = False
		
		Try
			vFactor = 0
			success = SplitClientInfo(vInfo)
			If success Then
				DataA = Split(vAnswer, g_AnswerSplitChar)
				If (DataA.Length = 13) Then
					For i = DataA.GetLowerBound(0) To DataA.GetUpperBound(0)
						vFactor = vFactor + (CInt(DataA(i)) - 1)
					Next 
					
					LevelCutA = New Integer() {4, 13, 21}
					AppraiseA = New String() {"无抑郁或极轻度", "轻度", "中度", "重度"}
					vAppraise = AppraiseA(AppraiseA.GetUpperBound(0))
					vDoctorIdea = "19.1.4"
					For j = LevelCutA.GetLowerBound(0) To LevelCutA.GetUpperBound(0)
						If (vFactor <= LevelCutA(j)) Then
							vAppraise = AppraiseA(j)
							vDoctorIdea = "19.1." & (j + 1).ToString
							Exit For
						End If
					Next 
					blnOk = True
				End If
			End If
			If Not blnOk Then
			End If
			
			GetBdiFactorScore = blnOk
		Catch ex As Exception
			GetBdiFactorScore = False
		End Try
	End Function
	
	''' <summary>
	''' SelectValueA turns answer codes 1 to 4 into points. Row 0 gives 0 to 3 for most items, and
	''' row 1 gives 3 down to 0 for items 4, 8, 12 and 16. A code outside 1 to 4 indexes past the
	''' row, and the resulting exception makes the method return False.
	''' </summary>
	Public Function GetCesFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactor As Integer, ByRef vAppraise As String, ByRef vDoctorIdea As String) As Boolean
		'功能：CES-D抑郁自评量表
		'返入：vInfo -- 被测者信息，vAnswer -- 数据答案字符串
		'返出：Yes or No，vFactor -- 自评分数，vAppraise -- 自评结论
		'      vDoctorIdea -- 医生建议条目
		
		Dim i As Integer
		Dim j As Integer
		
		Dim ItemFactorA() As String = {"1,2,3,5,6,7,9,10,11,13,14,15,17,18,19,20", "4,8,12,16"}
		Dim SelectValueA(,) As Integer = New Integer(,) {{0, 1, 2, 3}, {3, 2, 1, 0}}
		
		Dim success As Boolean
		Dim DataA() As String
		Dim ItemIDA() As String
		
		Dim LevelCutA() As Integer
		Dim AppraiseA() As String
		
		Dim blnOk As Boolean
		blnOk = False
		
		Try
			vFactor = 0
			success = SplitClientInfo(vInfo)
			If success Then
				
				DataA = Split(vAnswer, g_AnswerSplitChar)
				If (DataA.Length = 20) Then
					For i = ItemFactorA.GetLowerBound(0) To ItemFactorA.GetUpperBound(0)
						ItemIDA = Split(ItemFactorA(i), ",")
						For j = ItemIDA.GetLowerBound(0) To ItemIDA.GetUpperBound(0)
							vFactor = vFactor + SelectValueA(i, CInt(DataA(CInt(ItemIDA(j)) - 1)) - 1)
						Next 
					Next 
					
					' Two cut points give three bands: 15 or less is band 0, 16 to 19 is band 1,
					' and 20 or more keeps the default band with advice code "20.1.3".
					LevelCutA = New Integer() {15, 19}
					AppraiseA = New String() {"无抑郁症状", "可能有抑郁症状", "有抑郁症状"}
					vAppraise = AppraiseA(AppraiseA.GetUpperBound(0))
					vDoctorIdea = "20.1.3"
					For j = LevelCutA.GetLowerBound(0) To LevelCutA.GetUpperBound(0)
						If (vFactor <= LevelCutA(j)) Then
							vAppraise = AppraiseA(j)
							vDoctorIdea = "20.1." & (j + 1).ToString
							Exit For
						End If
					Next 
					blnOk = True
				End If
			End If
			If Not blnOk Then
			End If
			
			GetCesFactorScore = blnOk
		Catch ex As Exception
			GetCesFactorScore = False
		End Try
	End Function
	
	''' <summary>
	''' Takes 10 answers coded 1 or 2. Code 2 always scores 0. Code 1 scores -1 for items 7 and 9,
	''' +1 for items 1, 3, 5 and 10, and +2 for items 2, 4, 6 and 8, so totals run from -2 to 12.
	''' </summary>
	Public Function GetNdiFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactor As Integer, ByRef vAppraise As String, ByRef vDoctorIdea As String) As Boolean
		'功能：ND梅病绪状态舒夫量表
		'返入：vInfo -- 被测者信息，vAnswer -- 数据答案字符串
		'返出：Yes or No，vFactor -- 自评分数，vAppraise -- 自评结论
		'      vDoctorIdea -- 医生建议条目
		
		Dim i As Integer
		Dim j As Integer
		
		Dim ItemFactorA() As String = {"7,9", "1,3,5,10", "2,4,6,8"}
		Dim SelectValueA(,) As Integer = New Integer(,) {{- 1, 0}, {1, 0}, {2, 0}}
		
		Dim success As Boolean
		Dim DataA() As String
		Dim ItemIDA() As String
		
		Dim LevelCutA() As Integer
		Dim AppraiseA() As String
		
		Dim blnOk As Boolean
		blnOk = False
		
		Try
			vFactor = 0
			success = SplitClientInfo(vInfo)
			If success Then
				
				DataA = Split(vAnswer, g_AnswerSplitChar)
				If (DataA.Length = 10) Then
					For i = ItemFactorA.GetLowerBound(0) To ItemFactorA.GetUpperBound(0)
						ItemIDA = Split(ItemFactorA(i), ",")
						For j = ItemIDA.GetLowerBound(0) To ItemIDA.GetUpperBound(0)
							vFactor = vFactor + SelectValueA(i, CInt(DataA(CInt(ItemIDA(j)) - 1)) - 1)
						Next 
					Next 
					
					' Unlike the other methods, the cuts descend and the test is ">=". A total of
					' 6 or more gives band 0, exactly 5 gives band 1, and 4 or less keeps the
					' default band 2.
					LevelCutA = New Integer() {6, 5}
					AppraiseA = New String() {"内因性忧郁症", "为可疑内因性忧郁症", "可考虑为抑郁性神经症"}
					vAppraise = AppraiseA(AppraiseA.GetUpperBound(0))
					vDoctorIdea = "21.1.3"
					For j = LevelCutA.GetLowerBound(0) To LevelCutA.GetUpperBound(0)
						If (vFactor >= LevelCutA(j)) Then
							vAppraise = AppraiseA(j)
							' The advice code is the band plus one. Band 0 gives "21.1.1", band 1
							' gives "21.1.2", and the default is "21.1.3".
							vDoctorIdea = "21.1." & (j + 1).ToString
							Exit For
						End If
					Next 
					blnOk = True
				End If
			End If
			If Not blnOk Then
			End If
			
			GetNdiFactorScore = blnOk
		Catch ex As Exception
			GetNdiFactorScore = False
		End Try
	End Function
	
	''' <summary>
	''' Scores like the SDS method but reads points from SelectValueA. Row 0 maps codes 1 to 4 onto
	''' 1 to 4, and row 1 reverses them to 4 down to 1 for items 5, 9, 13, 17 and 19. The raw sum
	''' goes to vFactorA(0,0) and the raw sum times 1.25 to vFactorA(0,1).
	''' </summary>
	Public Function GetSasFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactorA(,) As Single, ByRef vAppraise As String, ByRef vDoctorIdea As String) As Boolean
		'功能：SAS焦虑自评量表
		'返入：vInfo -- 被测试信息，vAnswer -- 数据答案字符串
		'返出：Yes or No，vFactorA -- 各因子分数
		'      vAppraise -- 各项评语，vDoctorIdea -- 医生处理意见
		
		Dim i As Integer
		Dim j As Integer
		
		Dim ItemFactorA() As String = {"1,2,3,4,6,7,8,10,11,12,14,15,16,18,20", "5,9,13,17,19"}
		Dim SelectValueA(,) As Integer = New Integer(,) {{1, 2, 3, 4}, {4, 3, 2, 1}}
		
		Dim success As Boolean
		Dim DataA() As String
		Dim ItemIDA() As String
		
		Dim LevelCutA() As Integer
		Dim AppraiseA() As String
		
		Dim blnOk As Boolean
		blnOk = False
		
		Try
			ReDim vFactorA(0, 1)
			For i = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
				For j = vFactorA.GetLowerBound(1) To vFactorA.GetUpperBound(1)
					vFactorA(i, j) = 0
				Next 
			Next 
			
			success = SplitClientInfo(vInfo)
			If success Then
				
				DataA = Split(vAnswer, g_AnswerSplitChar)
				If (DataA.Length = 20) Then
					For i = ItemFactorA.GetLowerBound(0) To ItemFactorA.GetUpperBound(0)
						ItemIDA = Split(ItemFactorA(i), ",")
						For j = ItemIDA.GetLowerBound(0) To ItemIDA.GetUpperBound(0)
							vFactorA(0, 0) = vFactorA(0, 0) + SelectValueA(i, CInt(DataA(CInt(ItemIDA(j)) - 1)) - 1)
						Next 
					Next 
					vFactorA(0, 1) = CSng(System.Math.Round(vFactorA(0, 0) * 1.25, 2))
					
					LevelCutA = New Integer() {39, 47, 55}
					AppraiseA = New String() {"无", "有（轻度）", "有（中度）", "有（重度）"}
					vAppraise = AppraiseA(AppraiseA.GetUpperBound(0)) & "焦虑症状"
					vDoctorIdea = "22.1.4"
					' The bands again test the raw sum. A raw sum of 56 exceeds all three cuts and
					' keeps "有（重度）焦虑症状" with advice code "22.1.4".
					For j = LevelCutA.GetLowerBound(0) To LevelCutA.GetUpperBound(0)
						If (vFactorA(0, 0) <= LevelCutA(j)) Then
							vAppraise = AppraiseA(j) & "焦虑症状"
							vDoctorIdea = "22.1." & (j + 1).ToString
							Exit For
						End If
					Next 
					blnOk = True
				End If
			End If
			If Not blnOk Then
			End If
			
			GetSasFactorScore = blnOk
		Catch ex As Exception
			GetSasFactorScore = False
		End Try
	End Function
End Class
