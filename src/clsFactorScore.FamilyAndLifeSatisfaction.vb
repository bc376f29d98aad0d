' Scores several questionnaires from delimited answer strings, one function per scale, all in the
' same pattern. Each function sizes and zeroes its ByRef outputs, checks the client info with
' SplitClientInfo, and splits the answers. It returns False unless the answer count is exact. Item
' scores are summed into factor totals through tables of 1-based item numbers. Totals are then
' matched against ascending cut-off tables to build dotted interpretation codes. Any conversion or
' index error is caught and returns False, and outputs may already be partly filled.
Option Strict Off
Option Explicit On
Partial Public Class clsFactorScore
	
	
	'client default info
	
	Public Function GetIssiFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactorA() As Integer, ByRef vDoctorIdeaA() As String) As Boolean
		'===============================================================
		'Name:GetIssiFactorScore
		'===============================================================
		
		Dim bFlag As Boolean = False
		Try
			' Groups of 1-based item numbers for factors 0 to 2. Items 10 and 11 are not summed;
			' they only decide whether the extra sections below are read.
			Dim issi_Idx3() As String = New String() {"2", "1,3,4,5,6,7,8,9", "12,13,14"}
			Dim tempi, tempj As Integer
			Dim Options() As String
			Dim sOptions() As String
			Dim tempIdx() As String
			
			'init
			ReDim vDoctorIdeaA(3)
			' ReDim(3) gives four slots, 0 to 3. The outputs are reset even when the function
			' later returns False.
			ReDim vFactorA(3)
			For tempi = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
				vFactorA(tempi) = 0
			Next 'tempi
			
			' The answer holds sections separated by g_AnswerSpecialSplitChar: section 0 is the 14
			' main items, and sections 1 and 2 are extra item lists.
			Options = Split(vAnswer, g_AnswerSpecialSplitChar)
			If SplitClientInfo(vInfo) Then    '切分 client Info
				sOptions = Split(Options(0), g_AnswerSplitChar)
				If sOptions.Length = 14 Then
					'Read options and fill in option items
					For tempi = issi_Idx3.GetLowerBound(0) To issi_Idx3.GetUpperBound(0)
						tempIdx = Split(issi_Idx3(tempi), ",")
						For tempj = tempIdx.GetLowerBound(0) To tempIdx.GetUpperBound(0)
							' Converts the item number to a zero-based index, so "2" reads
							' sOptions(1).
							vFactorA(tempi) = vFactorA(tempi) + CInt(sOptions(CInt(tempIdx(tempj)) - 1))
						Next 'tempj
					Next 'tempi
					
					For tempi = 1 To 2
						' sOptions(9) and sOptions(10) are items 10 and 11. An answer of 2 makes
						' section 1 or 2 required; if that section is missing or has fewer than 9
						' entries, the index error is caught and the function returns False.
						If CInt(sOptions(8 + tempi)) = 2 Then 'have child
							tempIdx = Split(Options(tempi), g_AnswerSplitChar)
							For tempj = 0 To 8
								' Each of the first nine entries equal to 1 adds one point to
								' factor 0.
								If CInt(tempIdx(tempj)) = 1 Then
									vFactorA(0) = vFactorA(0) + 1
								End If
							Next 'tempj
						End If
					Next 'tempi
					
					' Slot 3 holds the total of the three factors. No interpretation code is
					' produced for it, so vDoctorIdeaA(3) stays unset.
					vFactorA(3) = vFactorA(0) + vFactorA(1) + vFactorA(2)
					
					'begin doctor idea
					Dim TableOfScore_11(,) As Integer = New Integer(,) {{7, 9, 13, 15}, {9, 11, 14, 16}, {4, 5, 9, 10}}
					'check out the issi in index1
					For tempi = TableOfScore_11.GetLowerBound(0) To TableOfScore_11.GetUpperBound(0)
						' This is the fallback code when the score exceeds every cut-off in its
						' row. Each row must be ascending because the first cut-off that is not
						' below the score wins. Example: factor 0 = 8 against {7, 9, 13, 15} gives
						' "67.1.2".
						vDoctorIdeaA(tempi) = "67." & (tempi + 1).ToString & ".5"
						For tempj = TableOfScore_11.GetLowerBound(1) To TableOfScore_11.GetUpperBound(1)
							If vFactorA(tempi) <= TableOfScore_11(tempi, tempj) Then
								vDoctorIdeaA(tempi) = "67." & (tempi + 1).ToString & "." & (tempj + 1).ToString
								Exit For
							End If
						Next 'tempj
					Next 'tempi
					
					bFlag = True
				End If
			End If
			If Not bFlag Then
			End If
			GetIssiFactorScore = bFlag
		Catch ex As Exception
			GetIssiFactorScore = False
		End Try
	End Function
	
	Public Function GetJyydFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactorA() As Integer) As Boolean
		'===============================================================
		'Name:GetJyydFactorScore
		'explan:
		'         analysis of yiyuan yingdusu
		'===============================================================
		
		Dim bFlag As Boolean = False
		Try
			Dim tempi As Integer
			Dim Options() As String
			
			'init
			ReDim vFactorA(1)
			For tempi = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
				vFactorA(tempi) = 0
			Next 'tempi
			
			If SplitClientInfo(vInfo) Then    '切分 client Info
				' Twenty items, each scored as answer minus 1, so an answer of 3 adds 2.
				Options = Split(vAnswer, g_AnswerSplitChar)
				If Options.Length = 20 Then
					'Read options and fill in option items
					Dim dindx As Integer = 0
					For tempi = Options.GetLowerBound(0) To Options.GetUpperBound(0)
						' Items at indices 0 to 11 go to factor 0, and indices 12 to 19 go to
						' factor 1.
						If tempi = 12 Then dindx = 1
						vFactorA(dindx) = vFactorA(dindx) + (CInt(Options(tempi)) - 1)
					Next
					
					bFlag = True
				End If
			End If
			If Not bFlag Then
			End If
			GetJyydFactorScore = bFlag
		Catch ex As Exception
			GetJyydFactorScore = False
		End Try
	End Function
	
	
	
	Public Function GetFesFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactorA() As Integer, ByRef vDoctorIdeaA() As String) As Boolean
		'===============================================================
		'Name:GetFesFactorScore
		'explan:
		'         按因子计分 fes
		'===============================================================
		
		Dim bFlag As Boolean = False
		Try
			' Row 0 lists the items where answer 2 scores a point, and row 1 lists those where
			' answer 1 does. Column j is factor j.
			Dim strFactorItem(,) As String = New String(,) {{"11,41,61", "2,22,52,72", "13,33,63", "4,54", "55,65", "16,36,46,76", "7,27,57,87", "18,38,88", "29,49,79", "10,20,60,70"}, {"1,21,31,51,71,81", "12,32,42,62,82", "3,23,43,53,73,83", "14,24,34,44,64,74,84", "5,15,25,35,45,75,85", "6,26,56,66,86", "17,37,47,67,77", "8,28,48,58,68,78", "9,19,39,59,69,89", "30,40,50,80,90"}}
			'FES分为十个因子
			Dim iPolar(,) As Integer = New Integer(,) {{0, 1}, {1, 0}}
			Dim tempi, tempj As Integer
			Dim Options() As String
			Dim tempFactorItem() As String
			Dim tempd As Integer
			
			'初始化
			ReDim vDoctorIdeaA(9)
			ReDim vFactorA(9)
			For tempi = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
				vFactorA(tempi) = 0
			Next 'tempi
			
			If SplitClientInfo(vInfo) Then
				Options = Split(vAnswer, g_AnswerSplitChar)
				If Options.Length = 90 Then
					For tempi = strFactorItem.GetLowerBound(0) To strFactorItem.GetUpperBound(0)
						For tempj = strFactorItem.GetLowerBound(1) To strFactorItem.GetUpperBound(1)
							tempFactorItem = Split(strFactorItem(tempi, tempj), ",")
							For tempd = tempFactorItem.GetLowerBound(0) To tempFactorItem.GetUpperBound(0)
								' Answers must be 1 or 2. Any other value indexes outside iPolar,
								' and the error is caught and returns False.
								vFactorA(tempj) = vFactorA(tempj) + iPolar(tempi, CInt(Options(CInt(tempFactorItem(tempd)) - 1)) - 1)
							Next 'tempd
						Next 'tempj
					Next 'tempi
					
					'进行常模比较
					Dim vFactorTable(,) As Single = New Single(,) {{5.8, 7.6}, {3.1, 5.7}, {1.9, 2.1}, {4.4, 5.7}, {5.1, 6.7}, {3.5, 5.5}, {2.9, 4.8}, {3.9, 5.2}, {4.9, 6.6}, {1.8, 3.5}}
					For tempi = vFactorTable.GetLowerBound(0) To vFactorTable.GetUpperBound(0)
						' Two cut-offs per factor: score <= first gives ".1", <= second gives
						' ".2", otherwise ".3". Example: factor 3 = 2 against {1.9, 2.1} gives
						' "69.3.2".
						vDoctorIdeaA(tempi) = "69." & (tempi + 1).ToString & ".3"
						For tempj = vFactorTable.GetLowerBound(1) To vFactorTable.GetUpperBound(1)
							If vFactorA(tempi) <= vFactorTable(tempi, tempj) Then
								vDoctorIdeaA(tempi) = "69." & (tempi + 1).ToString & "." & (tempj + 1).ToString
								Exit For
							End If
						Next 'tempj
					Next 'tempi
					
					bFlag = True
				End If
			End If
			If Not bFlag Then
			End If
			GetFesFactorScore = bFlag
		Catch ex As Exception
			GetFesFactorScore = False
		End Try
	End Function
	
	Public Function GetOlsonFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactorA(,) As Single, ByRef vDoctorIdeaA() As String) As Boolean
		'===============================================================
		'Name:GetOlsonFactorScore
		'explan:
		'         十二个因子
		'===============================================================
		
		Dim bFlag As Boolean = False
		Try
			'key各个因子的正负值 0-负值 1-正值
			Dim OlsonSelectTableKey(,) As String = New String(,) {{"64,70,101,117,118,123", "14,32,52,53,88,99", "8,13,24,30,37,44,63,78,95,115", "6,40,54,66,73,81,98", "4,10,71,74,79,96,112 ", "16,26,77,85,93,110", "17,18,28,72,84", "25,47,69,106,111", "5,49,59,87,94", "7,48,57,86,90,92", "12,29,43,55,61,75, 97,105", "3,56,100"}, {"34,42,116,119,120,121,122,124", "19,36,82,113", "", "2,91,109", "39,58,83 ", "20,38,45,51", "1,31,33,60,114", "9,15,41,62,107", "21,35,50,67,102", "27,68,103,108", "23,80", "11,22,46,65,76,89,104"}}
			Dim iPolar(,) As Integer = New Integer(,) {{1, 2, 3, 4, 5}, {5, 4, 3, 2, 1}} '表示因子的正反分
			Dim tempi, tempj As Integer
			Dim Options() As String
			Dim tempFactorItem() As String
			Dim tempd As Integer
			
			'init
			ReDim vDoctorIdeaA(12)
			' Row 0 holds the total and rows 1 to 12 hold the factors. Column 0 is the raw score
			' and column 1 the converted score; vFactorA(0, 1) is never filled.
			ReDim vFactorA(12, 1)
			For tempi = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
				For tempj = vFactorA.GetLowerBound(1) To vFactorA.GetUpperBound(1)
					vFactorA(tempi, tempj) = 0.0!
				Next 'tempj
			Next 'tempi
			
			If SplitClientInfo(vInfo) Then
				Options = Split(vAnswer, g_AnswerSplitChar)
				If Options.Length = 124 Then
					'原始分
					For tempi = OlsonSelectTableKey.GetLowerBound(0) To OlsonSelectTableKey.GetUpperBound(0)
						For tempj = OlsonSelectTableKey.GetLowerBound(1) To OlsonSelectTableKey.GetUpperBound(1)
							' The empty entry must be skipped because CInt on the single empty
							' piece from Split would throw.
							If OlsonSelectTableKey(tempi, tempj).Length > 0 Then
								tempFactorItem = Split(OlsonSelectTableKey(tempi, tempj), ",")
								For tempd = tempFactorItem.GetLowerBound(0) To tempFactorItem.GetUpperBound(0)
									' Answers must be 1 to 5. With row 1, an answer of 2 scores 4.
									vFactorA(tempj + 1, 0) = vFactorA(tempj + 1, 0) + iPolar(tempi, CInt(Options(CInt(tempFactorItem(tempd)) - 1)) - 1)
								Next 'tempd
							End If
						Next 'tempj
					Next 'tempi
					
					For tempi = vFactorA.GetLowerBound(0) + 1 To vFactorA.GetUpperBound(0)
						vFactorA(0, 0) = vFactorA(0, 0) + vFactorA(tempi, 0)
					Next 'tempi
					
					Dim OlsonRateTable(,) As Integer
					' m_ClientInfo.strSex is read only after SplitClientInfo has returned True.
					' Any value other than "男" selects the second table.
					If m_ClientInfo.strSex = "男" Then '男1
						Dim CMTable1(,) As Integer = New Integer(,) {{46, 8}, {37, 6}, {35, 6}, {35, 6}, {34, 6}, {37, 6}, {34, 4}, {37, 7}, {38, 6}, {38, 6}, {29, 5}, {39, 7}}
						OlsonRateTable = CMTable1
					Else '女2
						Dim CMTable2(,) As Integer = New Integer(,) {{46, 8}, {37, 7}, {34, 6}, {34, 7}, {34, 6}, {38, 7}, {35, 4}, {38, 7}, {38, 6}, {39, 6}, {28, 6}, {40, 6}}
						OlsonRateTable = CMTable2
					End If
					
					'转换
					For tempi = OlsonRateTable.GetLowerBound(0) To OlsonRateTable.GetUpperBound(0)
						' Converts to a score with mean 50 and 10 per standard deviation using the
						' table's {mean, sd} pair. Example: raw 54 against {46, 8} gives 50 +
						' 8*10/8 = 60. Math.Round rounds halves to even.
						vFactorA(tempi + 1, 1) = vFactorA(tempi + 1, 1) + Math.Round(50 + (vFactorA(tempi + 1, 0) - OlsonRateTable(tempi, 0)) * 10 / OlsonRateTable(tempi, 1))
					Next 'tempi
					
					'计算每个因子的等级
					'key 小于level1,level2,level3,level4
					Dim OlsonCutLevelTable(,) As Integer = New Integer(,) {{42, 54, -1, -1}, {20, 30, 37, 43}, {20, 29, 35, 40}, {20, 28, 35, 40}, {20, 28, 34, 40}, {20, 29, 36, 43}, {24, 29, 34, 39}, {20, 29, 37, 44}, {20, 30, 38, 44}, {20, 31, 38, 44}, {22, 29, 40, -1}, {30, 40, -1, -1}}
					' This is the level used when the raw score exceeds every real cut-off in its
					' row. The -1 entries never match, because each raw factor score is at least
					' its item count.
					Dim OlsonLevelCount() As Integer = New Integer() {3, 5, 5, 5, 5, 5, 5, 5, 5, 5, 4, 3}
					
					'find bad factor
					For tempi = OlsonCutLevelTable.GetLowerBound(0) To OlsonCutLevelTable.GetUpperBound(0)
						vDoctorIdeaA(tempi + 1) = "70." & (tempi + 1).ToString & "." & OlsonLevelCount(tempi)
						For tempj = OlsonCutLevelTable.GetLowerBound(1) To OlsonCutLevelTable.GetUpperBound(1)
							' Levels compare the raw column, not the converted one. Example:
							' factor 1 raw 50 against {42, 54, -1, -1} gives "70.1.2", and raw 60
							' gives "70.1.3". vDoctorIdeaA(0) is left unset.
							If vFactorA(tempi + 1, 0) <= OlsonCutLevelTable(tempi, tempj) Then
								vDoctorIdeaA(tempi + 1) = "70." & (tempi + 1).ToString & "." & (tempj + 1).ToString
								Exit For
							End If
						Next 'tempj
					Next 'tempi
					
					bFlag = True
				End If
			End If
			If Not bFlag Then
			End If
			GetOlsonFactorScore = bFlag
		Catch ex As Exception
			GetOlsonFactorScore = False
		End Try
	End Function
	
	Public Function GetLsrFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactor As Integer, ByRef vAppraise As String, ByRef vDoctorIdea As String) As Boolean
		'===============================================================
		'Name:GetLsrFactorScore
		'explan:
		'       日常生活事件
		'===============================================================
		
		Dim bFlag As Boolean = False
		Try
			Dim tempi As Integer
			Dim Options() As String
			
			'init
			vFactor = 0
			If SplitClientInfo(vInfo) Then
				Options = Split(vAnswer, g_AnswerSplitChar)
				If Options.Length = 5 Then
					'Read options and fill in option items
					For tempi = Options.GetLowerBound(0) To Options.GetUpperBound(0)
						' Reverses each answer, so 1 scores 5 and 5 scores 1. Five items therefore
						' give 5 to 25 for answers in range.
						vFactor = vFactor + (6 - CInt(Options(tempi)))
					Next
					
					'Distinguish appraise
					Dim tableOfSum() As Integer = New Integer() {19, 12}
					' Labels line up with tableOfSum by index, and the last label is the fallback.
					Dim tableOfAppr() As String = New String() {"满意", "一般", "不满意"}
					'init
					vAppraise = tableOfAppr(tableOfAppr.GetUpperBound(0))
					vDoctorIdea = "71.1.3"
					'read table
					For tempi = tableOfSum.GetLowerBound(0) To tableOfSum.GetUpperBound(0)
						' Cut-offs are descending, so the first one reached wins. Example: all
						' answers 2 gives 20, which is at least 19, so the result is "满意" and
						' "71.1.1". A total of 15 gives "71.1.2".
						If vFactor >= tableOfSum(tempi) Then
							vAppraise = tableOfAppr(tempi)
							vDoctorIdea = "71.1." & (tempi + 1).ToString
							Exit For
						End If
					Next 'tempi
					
					bFlag = True
				End If
			End If
			If Not bFlag Then
			End If
			GetLsrFactorScore = bFlag
		Catch ex As Exception
			GetLsrFactorScore = False
		End Try
	End Function
	
	Public Function GetLsiaFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactor As Integer, ByRef vDoctorIdea As String) As Boolean
		'===============================================================
		'Name:GetLsiaFactorScore
		'explan:
		'       生活满意度
		'===============================================================
		
		Dim bFlag As Boolean = False
		Try
			Dim tempi, tempj As Integer
			' For items in the first group, answer 1 scores a point; for the second group, answer
			' 2 does. Answer 3 scores nothing, and any value outside 1 to 3 throws and returns
			' False.
			Dim polarArray() As String = New String() {"1,2,4,6,8,9,11,12,13,15,16,19", "3,5,7,10,14,17,18,20"}
			Dim polarMatrix(,) As Integer = New Integer(,) {{1, 0, 0}, {0, 1, 0}}
			Dim Options() As String
			Dim sOptions() As String
			
			'init
			vFactor = 0
			If SplitClientInfo(vInfo) Then
				Options = Split(vAnswer, g_AnswerSplitChar)
				If Options.Length = 20 Then
					'Read options and fill in option items
					For tempi = polarArray.GetLowerBound(0) To polarArray.GetUpperBound(0)
						sOptions = Split(polarArray(tempi), ",")
						For tempj = sOptions.GetLowerBound(0) To sOptions.GetUpperBound(0)
							vFactor = vFactor + polarMatrix(tempi, CInt(Options(CInt(sOptions(tempj)) - 1)) - 1)
						Next
					Next
					
					'Distinguish appraise
					Dim tableOfSum() As Integer = New Integer() {13, 8}
					'init
					vDoctorIdea = "72.1.3"
					
					'read table
					For tempi = tableOfSum.GetLowerBound(0) To tableOfSum.GetUpperBound(0)
						' A total of 13 or more gives "72.1.1", 8 to 12 gives "72.1.2", and
						' anything lower keeps "72.1.3".
						If vFactor >= tableOfSum(tempi) Then
							vDoctorIdea = "72.1." & (tempi + 1).ToString
							Exit For
						End If
					Next 'tempi
					
					bFlag = True
				End If
			End If
			If Not bFlag Then
			End If
			GetLsiaFactorScore = bFlag
		Catch ex As Exception
			GetLsiaFactorScore = False
		End Try
	End Function
End Class
