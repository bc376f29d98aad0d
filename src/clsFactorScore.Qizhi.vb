Option Strict Off
Option Explicit On

Partial Public Class clsFactorScore
	
	''' <summary>
	''' Needs exactly 60 answers, each 1..5. vFactorA(0..3) are the 胆汁质, 多血质, 粘液质 and 抑郁质
	''' sums of 15 items each (-30..30). vAppraiseA names the type each score makes, and
	''' vDoctorIdeaA is "10.<row+1>.<band>": 1 典型, 2 一般, 3 混合型, 4 not that type.
	''' </summary>
	Public Function GetQizhiFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactorA() As Integer, ByRef vAppraiseA() As String, ByRef vDoctorIdeaA() As String) As Boolean
		'功能：计算气质类型调查表
		'返入：vInfo -- 被测者信息，vAnswer -- 数据答案字符串
		'返出：vFactorA -- 各气质得分，vAppraiseA -- 各气质评语，vDoctorIdeaA -- 医生建议条目
		
		Dim i As Integer
		Dim j As Integer
		
		' The 1-based items of 胆汁质, 多血质, 粘液质 and 抑郁质, in row order.
		Dim ItemFactorA() As String = {"2,6,9,14,17,21,27,31,36,38,42,48,50,54,58", _
		                               "4,8,11,16,19,23,25,29,34,40,44,46,52,56,60", _
		                               "1,7,10,13,18,22,26,30,33,39,43,45,49,55,57", _
		                               "3,5,12,15,20,24,28,32,35,37,41,47,51,53,59"}
		' Options 1 (很符合) to 5 (很不符合) score 2 to -2. Any other answer is out of range, so
		' the call returns False.
		Dim SelectValueA() As Integer = {2, 1, 0, -1, -2}
		Dim NameA() As String = {"胆汁质", "多血质", "粘液质", "抑郁质"}
		
		Dim success As Boolean
		Dim DataA() As String
		Dim ItemIDA() As String
		
		Dim MaxScore As Integer
		Dim LeadCount As Integer
		Dim LeadLow As Integer
		Dim RestHigh As Integer
		Dim MixName As String
		Dim Clear As Boolean
		Dim Band As Integer
		
		Dim blnOk As Boolean
		blnOk = False
		
		Try
			ReDim vFactorA(3)
			ReDim vAppraiseA(3)
			ReDim vDoctorIdeaA(3)
			For i = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
				vFactorA(i) = 0
			Next 
			
			success = SplitClientInfo(vInfo)
			If success Then
				
				DataA = Split(vAnswer, g_AnswerSplitChar)
				If (DataA.Length = 60) Then
					For i = ItemFactorA.GetLowerBound(0) To ItemFactorA.GetUpperBound(0)
						ItemIDA = Split(ItemFactorA(i), ",")
						For j = ItemIDA.GetLowerBound(0) To ItemIDA.GetUpperBound(0)
							vFactorA(i) = vFactorA(i) + SelectValueA(CInt(DataA(CInt(ItemIDA(j)) - 1)) - 1)
						Next 
					Next 
					
					' The scores within 3 of the highest lead. When one to three lead and each is
					' more than 4 above every other score, a lone leader is 典型 above 20 and 一般
					' from 10, and two or three leaders make one 混合型; any other score is not
					' that type.
					MaxScore = vFactorA(0)
					For i = 1 To 3
						If vFactorA(i) > MaxScore Then MaxScore = vFactorA(i)
					Next 
					LeadCount = 0
					LeadLow = MaxScore
					RestHigh = -31
					MixName = ""
					For i = 0 To 3
						If vFactorA(i) >= MaxScore - 3 Then
							LeadCount = LeadCount + 1
							If vFactorA(i) < LeadLow Then LeadLow = vFactorA(i)
							MixName = MixName & "-" & NameA(i)
						ElseIf vFactorA(i) > RestHigh Then
							RestHigh = vFactorA(i)
						End If
					Next 
					Clear = (LeadCount <= 3) And (LeadLow - RestHigh > 4)
					
					For i = 0 To 3
						Band = 4
						If Clear And vFactorA(i) >= MaxScore - 3 Then
							If LeadCount > 1 Then
								Band = 3
							ElseIf vFactorA(i) > 20 Then
								Band = 1
							ElseIf vFactorA(i) >= 10 Then
								Band = 2
							End If
						End If
						Select Case Band
							Case 1
								vAppraiseA(i) = "典型" & NameA(i)
							Case 2
								vAppraiseA(i) = "一般" & NameA(i)
							Case 3
								vAppraiseA(i) = MixName.Substring(1) & "混合型"
							Case Else
								vAppraiseA(i) = "非" & NameA(i)
						End Select
						vDoctorIdeaA(i) = "10." & (i + 1).ToString & "." & Band.ToString
					Next 
					blnOk = True
				End If
			End If
			If Not blnOk Then
			End If
			
			GetQizhiFactorScore = blnOk
		Catch ex As Exception
			GetQizhiFactorScore = False
		End Try
	End Function
	
End Class
