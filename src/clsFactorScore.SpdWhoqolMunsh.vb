' Scores five questionnaires from delimited answer strings: two 28-item scales with forward and
' reverse items and nine banded levels, a 103-entry quality-of-life questionnaire averaged into
' domains and rescaled to 0-100, and a 24-item sleep questionnaire giving a combined score and an
' advice code. Each public method follows one path: SplitClientInfo must accept vInfo, the answers
' are split on g_AnswerSplitChar and their count checked, each item's answer is looked up in a
' forward or reversed score table and added to its factor, then totals and bands are derived.
' Results go back through ByRef parameters, and array outputs are resized and zeroed first. Any
' parse or index error is caught and becomes a False return, which can leave outputs partly
' filled. The Imports brings Round into scope for the WHOQOL averages.
Imports System.Math

Partial Public Class clsFactorScore

#Region "私有变量......................"

   Private Structure tyClientInfo
      Dim sngAge As Single             '年龄
      Dim strSex As String             '性别，男为M(Man),女为F(Women)。
      Dim strEducation As String       '教育程度，(小学、初中、高中、大学)。
   End Structure
#End Region

#Region "变量设置......................"

#End Region


#Region "计算得分[GetSpdallFactorScore]"
   '函数名: GetSpdallFactorScore
   '功  能: 计算问卷总分及结论
   '参  数:
   '   vInfo 设置基本信息的字符串
   '   vAnswer 答案字符串
   '   vFactor 存放总分
   '   vAppraise 存放结论
   '返回值: 成功返回true，否则返回false
   '日  期: 2004-8-9 11:28
   Public Function GetSpdallFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactor As Integer, ByRef vAppraise As String) As Boolean
      Dim bln_success As Boolean '操作成功标志
      Dim i As Integer
      Dim intArray(,) As Integer
      Dim intArray2(,) As Integer


      '因子A
      Dim intArrayA(1, 13) As Integer
      ' Row 0 lists the 1-based item numbers scored forward and row 1 those scored in reverse;
      ' together they name each of items 1 to 28 exactly once, so the total runs from 0 to 84.
      intArrayA(0, 0) = 3
      intArrayA(0, 1) = 6
      intArrayA(0, 2) = 7
      intArrayA(0, 3) = 8
      intArrayA(0, 4) = 11
      intArrayA(0, 5) = 13
      intArrayA(0, 6) = 16
      intArrayA(0, 7) = 18
      intArrayA(0, 8) = 19
      intArrayA(0, 9) = 21
      intArrayA(0, 10) = 23
      intArrayA(0, 11) = 24
      intArrayA(0, 12) = 26
      intArrayA(0, 13) = 27
      intArrayA(1, 0) = 1
      intArrayA(1, 1) = 2
      intArrayA(1, 2) = 4
      intArrayA(1, 3) = 5
      intArrayA(1, 4) = 9
      intArrayA(1, 5) = 10
      intArrayA(1, 6) = 12
      intArrayA(1, 7) = 14
      intArrayA(1, 8) = 15
      intArrayA(1, 9) = 17
      intArrayA(1, 10) = 20
      intArrayA(1, 11) = 22
      intArrayA(1, 12) = 25
      intArrayA(1, 13) = 28
      intArray = intArrayA
      '因子A的分值
      Dim intArrayA2(1, 3) As Integer
      ' Lookup table indexed by (direction row, answer - 1). A forward item scores answers 1 to 4
      ' as 0 to 3, and a reverse item scores them as 3 down to 0. An answer outside 1-4 makes the
      ' index throw, and the method returns False.
      intArrayA2(0, 0) = 0
      intArrayA2(0, 1) = 1
      intArrayA2(0, 2) = 2
      intArrayA2(0, 3) = 3
      intArrayA2(1, 0) = 3
      intArrayA2(1, 1) = 2
      intArrayA2(1, 2) = 1
      intArrayA2(1, 3) = 0
      intArray2 = intArrayA2

      ' Every parse and lookup sits inside this Try, so a non-numeric answer or an out-of-range
      ' index ends as a False return instead of an exception.
      Try
         '初始化变量
         vFactor = 0


         '验证答案及基本信息
         '是否成功设置信息
         bln_success = SplitClientInfo(vInfo)
         ' The empty Then branch lets failure fall through with bln_success False; vFactor is
         ' already 0 and vAppraise keeps whatever the caller passed.
         If bln_success = False Then
         Else
            'A.分割到数组
            Dim strAnswers() As String
            ' Each element must convert to an integer; a blank or text entry makes CType throw
            ' later inside the summing loop.
            strAnswers = vAnswer.Split(g_AnswerSplitChar.ToCharArray)
            '判断分割完后的数组得长度是否正确，条目总数
            bln_success = (strAnswers.Length = 28)
            If bln_success = False Then
            Else
               ' intArray(x, y) gives an item number, and subtracting 1 gives its answer index;
               ' that answer minus 1 picks the column in intArray2 row x. Example: item 1 is
               ' reverse (row 1), so an answer of "2" adds intArray2(1, 1) = 2.
               For x As Integer = intArray.GetLowerBound(0) To intArray.GetUpperBound(0)
                  'B.确定所属分量
                  For y As Integer = intArray.GetLowerBound(1) To intArray.GetUpperBound(1)
                     '计算分量得分
                     vFactor = vFactor + intArray2(x, CType(strAnswers(intArray(x, y) - 1), Integer) - 1)
                  Next

               Next
               ' Upper bounds of the first eight bands. A total takes the first band whose bound
               ' it does not exceed, and anything above 46 keeps the ninth label. Example: all
               ' answers 1 give 14×0 + 14×3 = 42, which exceeds 41 and stops at 46, so i = 7 and
               ' the label is 严重.
               Dim intArrayY() As Integer = {16, 21, 25, 29, 33, 37, 41, 46}
               Dim strArrayAppraise() As String = {"很好", "非常好", "好", "较好", "一般", "较差", "差", "严重", "非常严重"}

               '默认,为最后分类,判断分数属于哪个值，结论
               vAppraise = strArrayAppraise(strArrayAppraise.GetUpperBound(0))
               For i = intArrayY.GetLowerBound(0) To intArrayY.GetUpperBound(0)
                  If vFactor <= intArrayY(i) Then vAppraise = strArrayAppraise(i) : Exit For
               Next

               bln_success = True
            End If
         End If
         If bln_success = False Then
         End If
         '结束
         GetSpdallFactorScore = bln_success
      Catch ex As Exception
         ' vFactor may hold a partial sum here, because it accumulates item by item until the
         ' failing lookup.
         GetSpdallFactorScore = False
      End Try
   End Function


#End Region




#Region "计算得分[GetSpdmFactorScore]"
   '函数名: GetSpdmFactorScore
   '功  能: 计算各因子得分及结论
   '参  数:
   '   vInfo 设置基本信息的字符串
   '   vAnswer 答案字符串
   '   vFactorA 存放各分量数字组
   '   vAppraise 存放结论
   '返回值: 成功返回true，否则返回false
   '日  期: 2004-8-9 11:28
   Public Function GetSpdmFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactorA(,) As Single, ByRef vAppraise As String) As Boolean

      Dim bln_success As Boolean '操作成功标志
      Dim i, j As Integer
      Dim intArray(,) As Integer


      '因子A
      Dim strArrayA(1, 6) As String
      ' Column y is factor y (0-6). Row 0 holds comma-separated item numbers scored forward and
      ' row 1 those scored in reverse, and an empty string means that direction has no items for
      ' the factor. Only the items named here affect scores, yet all 28 answers must be present.
      strArrayA(0, 0) = "17"
      strArrayA(0, 1) = "2"
      strArrayA(0, 2) = "5,11"
      strArrayA(0, 3) = "7,14,22,28"
      strArrayA(0, 4) = "6,20"
      strArrayA(0, 5) = "10,23"
      strArrayA(0, 6) = "24,27"

      strArrayA(1, 0) = "1"
      strArrayA(1, 1) = "9"
      strArrayA(1, 2) = "15,21"
      strArrayA(1, 3) = ""
      strArrayA(1, 4) = "12,25"
      strArrayA(1, 5) = "3,16"
      strArrayA(1, 6) = "4,13"
      '因子A的分值
      Dim intArrayA(1, 4) As Integer
      ' Five-point table: a forward item scores answers 1 to 5 as 0 to 4, and a reverse item as 4
      ' down to 0. Answers outside 1-5 throw and give False.
      intArrayA(0, 0) = 0
      intArrayA(0, 1) = 1
      intArrayA(0, 2) = 2
      intArrayA(0, 3) = 3
      intArrayA(0, 4) = 4
      intArrayA(1, 0) = 4
      intArrayA(1, 1) = 3
      intArrayA(1, 2) = 2
      intArrayA(1, 3) = 1
      intArrayA(1, 4) = 0
      intArray = intArrayA

      Try
         '初始化变量
         ReDim vFactorA(7, 1)
         ' The ReDim replaces the caller's array with 8 rows by 2 columns. Column 0 holds raw
         ' sums, column 1 the band from 1 to 9, and row 7 is the total.
         For i = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
            For j = vFactorA.GetLowerBound(1) To vFactorA.GetUpperBound(1)
               vFactorA(i, j) = 0
            Next
         Next

         '验证答案及基本信息
         '是否成功设置信息
         bln_success = SplitClientInfo(vInfo)
         If bln_success = False Then
         Else
            'A.分割到数组
            Dim strAnswers() As String
            strAnswers = vAnswer.Split(g_AnswerSplitChar.ToCharArray)
            '判断分割完后的数组得长度是否正确，条目总数
            bln_success = (strAnswers.Length = 28)
            If bln_success = False Then
            Else
               For x As Integer = strArrayA.GetLowerBound(0) To strArrayA.GetUpperBound(0)
                  'B.确定所属分量
                  For y As Integer = strArrayA.GetLowerBound(1) To strArrayA.GetUpperBound(1)
                     '计算分量得分
                     If strArrayA(x, y).Length > 0 Then
                        ' Each piece must convert to an item number from 1 to 28, and that item's
                        ' answer selects the score in row x of intArray. Example: factor 2 adds
                        ' item 5 forward and item 15 reverse, so answers 3 and 3 give 2 + 2 = 4.
                        Dim strArray() As String = strArrayA(x, y).Split(",".ToCharArray)
                        For z As Integer = strArray.GetLowerBound(0) To strArray.GetUpperBound(0)
                           vFactorA(y, 0) = vFactorA(y, 0) + intArray(x, CType(strAnswers(CType(strArray(z), Integer) - 1), Integer) - 1)
                        Next
                     End If
                  Next
               Next
               '7-总分(0-6之和)
               For x As Integer = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0) - 1
                  ' The loop stops one short of the upper bound, so the total sums rows 0 to 6 and
                  ' never adds itself.
                  vFactorA(7, 0) = vFactorA(7, 0) + vFactorA(x, 0)
               Next

               '因子原始值转换为指标值
               For y As Integer = 0 To 1
                  ' Factors 0 and 1 each have one forward and one reverse item, so their raw sums
                  ' run from 0 to 8. Adding 1 gives bands 1 to 9 directly, with no threshold
                  ' table.
                  vFactorA(y, 1) = vFactorA(y, 0) + 1
               Next

                  ' Row x holds the upper bounds of bands 1 to 8 for vFactorA row x + 2, so table
                  ' row 5 bands the total. A raw value takes band y + 1 at the first bound it does
                  ' not exceed; otherwise it keeps the default 9. Example: a total of 25 passes
                  ' 12, 16, 20 and 24 and stops at 28 (y = 4), giving band 5.
                  Dim intArrayY(5, 7) As Integer
                  intArrayY(0, 0) = 2
                  intArrayY(0, 1) = 3
                  intArrayY(0, 2) = 5
                  intArrayY(0, 3) = 7
                  intArrayY(0, 4) = 9
                  intArrayY(0, 5) = 11
                  intArrayY(0, 6) = 12
                  intArrayY(0, 7) = 13
                  intArrayY(1, 0) = 0
                  intArrayY(1, 1) = 1
                  intArrayY(1, 2) = 2
                  intArrayY(1, 3) = 3
                  intArrayY(1, 4) = 5
                  intArrayY(1, 5) = 7
                  intArrayY(1, 6) = 9
                  intArrayY(1, 7) = 11
                  intArrayY(2, 0) = 0
                  intArrayY(2, 1) = 1
                  intArrayY(2, 2) = 2
                  intArrayY(2, 3) = 3
                  intArrayY(2, 4) = 4
                  intArrayY(2, 5) = 6
                  intArrayY(2, 6) = 8
                  intArrayY(2, 7) = 10
                  intArrayY(3, 0) = 0
                  intArrayY(3, 1) = 1
                  intArrayY(3, 2) = 2
                  intArrayY(3, 3) = 3
                  intArrayY(3, 4) = 5
                  intArrayY(3, 5) = 9
                  intArrayY(3, 6) = 11
                  intArrayY(3, 7) = 13
                  intArrayY(4, 0) = 0
                  intArrayY(4, 1) = 1
                  intArrayY(4, 2) = 2
                  intArrayY(4, 3) = 4
                  intArrayY(4, 4) = 5
                  intArrayY(4, 5) = 7
                  intArrayY(4, 6) = 9
                  intArrayY(4, 7) = 11
                  intArrayY(5, 0) = 12
                  intArrayY(5, 1) = 16
                  intArrayY(5, 2) = 20
                  intArrayY(5, 3) = 24
                  intArrayY(5, 4) = 28
                  intArrayY(5, 5) = 34
                  intArrayY(5, 6) = 42
                  intArrayY(5, 7) = 49
                  '设置指标值(标准分)
                  For x As Integer = intArrayY.GetLowerBound(0) To intArrayY.GetUpperBound(0)
                     '默认,为最后分类
                     vFactorA(x + 2, 1) = 9
                     '判断分数属于哪个值
                     For y As Integer = intArrayY.GetLowerBound(1) To intArrayY.GetUpperBound(1)
                        ' Raw sums are whole numbers stored as Single, so comparing them with the
                        ' Integer bounds is exact.
                        If vFactorA(x + 2, 0) <= intArrayY(x, y) Then vFactorA(x + 2, 1) = y + 1 : Exit For
                     Next
                  Next

               ' The band of the total (row 7, column 1) minus 1 indexes these nine labels, so
               ' band 1 gives the first label and band 9 the last. They are the same labels
               ' GetSpdallFactorScore uses.
               Dim strArrayAppraise() As String = {"很好", "非常好", "好", "较好", "一般", "较差", "差", "严重", "非常严重"}
               '输出结论
               vAppraise = strArrayAppraise(CType(vFactorA(7, 1), Integer) - 1)

               bln_success = True
            End If
         End If
         If bln_success = False Then
         End If
         '结束
         GetSpdmFactorScore = bln_success
      Catch ex As Exception
         ' vFactorA has already been resized, so it may be partly summed when this runs.
         GetSpdmFactorScore = False
      End Try
   End Function

#End Region


#Region "计算得分[GetSpdfFactorScore]"
   '函数名: GetSpdfFactorScore
   '功  能: 计算各因子得分及结论
   '参  数:
   '   vInfo 设置基本信息的字符串
   '   vAnswer 答案字符串
   '   vFactorA 存放各分量数字组
   '   vAppraise 存放结论
   '返回值: 成功返回true，否则返回false
   '日  期: 2004-8-9 11:28
   Public Function GetSpdfFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactorA(,) As Single, ByRef vAppraise As String) As Boolean
      Dim bln_success As Boolean '操作成功标志
      Dim i, j As Integer
      Dim intArray(,) As Integer


      '因子A
      Dim strArrayA(1, 6) As String
      ' Same layout as GetSpdmFactorScore, with one column per factor, forward items in row 0 and
      ' reverse items in row 1, but with this questionnaire's item sets. Factor 3 again has
      ' forward items only.
      strArrayA(0, 0) = "3"
      strArrayA(0, 1) = "16"
      strArrayA(0, 2) = "18,22"
      strArrayA(0, 3) = "7,13,20,23"
      strArrayA(0, 4) = "12,25"
      strArrayA(0, 5) = "6,24"
      strArrayA(0, 6) = "14,28"

      strArrayA(1, 0) = "15"
      strArrayA(1, 1) = "2"
      strArrayA(1, 2) = "5,10"
      strArrayA(1, 3) = ""
      strArrayA(1, 4) = "9,19"
      strArrayA(1, 5) = "11,17"
      strArrayA(1, 6) = "8,21"
      '因子A的分值
      Dim intArrayA(1, 4) As Integer
      ' The same five-point forward and reverse table, so answers must be from 1 to 5.
      intArrayA(0, 0) = 0
      intArrayA(0, 1) = 1
      intArrayA(0, 2) = 2
      intArrayA(0, 3) = 3
      intArrayA(0, 4) = 4
      intArrayA(1, 0) = 4
      intArrayA(1, 1) = 3
      intArrayA(1, 2) = 2
      intArrayA(1, 3) = 1
      intArrayA(1, 4) = 0
      intArray = intArrayA

      Try
         '初始化变量
         ReDim vFactorA(7, 1)
         ' The output is a fresh 8 × 2 array: column 0 raw, column 1 band, row 7 total.
         For i = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
            For j = vFactorA.GetLowerBound(1) To vFactorA.GetUpperBound(1)
               vFactorA(i, j) = 0
            Next
         Next

         '验证答案及基本信息
         '是否成功设置信息
         bln_success = SplitClientInfo(vInfo)
         If bln_success = False Then
         Else
            'A.分割到数组
            Dim strAnswers() As String
            strAnswers = vAnswer.Split(g_AnswerSplitChar.ToCharArray)
            '判断分割完后的数组得长度是否正确，条目总数
            bln_success = (strAnswers.Length = 28)
            If bln_success = False Then
            Else
               For x As Integer = strArrayA.GetLowerBound(0) To strArrayA.GetUpperBound(0)
                  'B.确定所属分量
                  For y As Integer = strArrayA.GetLowerBound(1) To strArrayA.GetUpperBound(1)
                     '计算分量得分
                     If strArrayA(x, y).Length > 0 Then
                        Dim strArray() As String = strArrayA(x, y).Split(",".ToCharArray)
                        For z As Integer = strArray.GetLowerBound(0) To strArray.GetUpperBound(0)
                           ' Example: factor 1 adds item 16 forward and item 2 reverse. Answers 4
                           ' and 4 give 3 + 1 = 4 raw, which becomes band 5 below.
                           vFactorA(y, 0) = vFactorA(y, 0) + intArray(x, CType(strAnswers(CType(strArray(z), Integer) - 1), Integer) - 1)
                        Next
                     End If
                  Next
               Next

               '7-总分(0-6之和)
               For x As Integer = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0) - 1
                  vFactorA(7, 0) = vFactorA(7, 0) + vFactorA(x, 0)
               Next

               '因子原始值转换为指标值
               For y As Integer = 0 To 1
                  vFactorA(y, 1) = vFactorA(y, 0) + 1
               Next

                  ' These bounds differ from GetSpdmFactorScore. The total (table row 5) uses 20
                  ' up to 67, so a total of 40 passes 37 and stops at 45, giving band 5.
                  Dim intArrayY(5, 7) As Integer
                  intArrayY(0, 0) = 1
                  intArrayY(0, 1) = 3
                  intArrayY(0, 2) = 5
                  intArrayY(0, 3) = 7
                  intArrayY(0, 4) = 9
                  intArrayY(0, 5) = 11
                  intArrayY(0, 6) = 13
                  intArrayY(0, 7) = 14
                  intArrayY(1, 0) = 0
                  intArrayY(1, 1) = 1
                  intArrayY(1, 2) = 2
                  intArrayY(1, 3) = 3
                  intArrayY(1, 4) = 5
                  intArrayY(1, 5) = 7
                  intArrayY(1, 6) = 9
                  intArrayY(1, 7) = 11
                  intArrayY(2, 0) = 0
                  intArrayY(2, 1) = 1
                  intArrayY(2, 2) = 2
                  intArrayY(2, 3) = 3
                  intArrayY(2, 4) = 4
                  intArrayY(2, 5) = 6
                  intArrayY(2, 6) = 8
                  intArrayY(2, 7) = 10
                  intArrayY(3, 0) = 0
                  intArrayY(3, 1) = 1
                  intArrayY(3, 2) = 2
                  intArrayY(3, 3) = 3
                  intArrayY(3, 4) = 5
                  intArrayY(3, 5) = 7
                  intArrayY(3, 6) = 10
                  intArrayY(3, 7) = 12
                  intArrayY(4, 0) = 0
                  intArrayY(4, 1) = 3
                  intArrayY(4, 2) = 5
                  intArrayY(4, 3) = 8
                  intArrayY(4, 4) = 11
                  intArrayY(4, 5) = 13
                  intArrayY(4, 6) = 14
                  intArrayY(4, 7) = 15
                  intArrayY(5, 0) = 20
                  intArrayY(5, 1) = 25
                  intArrayY(5, 2) = 30
                  intArrayY(5, 3) = 37
                  intArrayY(5, 4) = 45
                  intArrayY(5, 5) = 52
                  intArrayY(5, 6) = 59
                  intArrayY(5, 7) = 67
                  '设置指标值(标准分)
                  For x As Integer = intArrayY.GetLowerBound(0) To intArrayY.GetUpperBound(0)
                     '默认,为最后分类
                     vFactorA(x + 2, 1) = 9
                     '判断分数属于哪个值
                     For y As Integer = intArrayY.GetLowerBound(1) To intArrayY.GetUpperBound(1)
                        If vFactorA(x + 2, 0) <= intArrayY(x, y) Then vFactorA(x + 2, 1) = y + 1 : Exit For
                     Next
                  Next

               ' The label index is the total's band minus 1, so band 9 selects the last label.
               Dim strArrayAppraise() As String = {"很好", "非常好", "好", "较好", "一般", "较差", "差", "严重", "非常严重"}
               '输出结论
               vAppraise = strArrayAppraise(CType(vFactorA(7, 1), Integer) - 1)
                  bln_success = True
               End If
            End If
            If bln_success = False Then
            End If
            '结束
            GetSpdfFactorScore = bln_success
         Catch ex As Exception
         ' Any partial sums already written to vFactorA stay in place when the method returns
         ' False.
         GetSpdfFactorScore = False
         End Try
   End Function

#End Region

#Region "计算生活质量量表(WHOQOL)得分[GetWhoqolFactorScore]"
   '函数名: GetWhoqolFactorScore
   '功  能: 计算生活质量量表得分
   '参  数:
   '   vInfo 设置基本信息的字符串
   '   vAnswer 答案字符串
   '   vFactorA 存放各分量数字组
   '返回值: 成功返回true，否则返回false
   '日  期: 2004-8-9 11:28
   Public Function GetWhoqolFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactorA(,) As Single) As Boolean
      Dim bln_success As Boolean '操作成功标志
      Dim i, j As Integer
      Dim intArray2(,) As Integer


      '因子A1
      Dim strArrayA(1, 29) As String
      ' Column y feeds vFactorA row y. Rows 0, 4, 10, 15 and 19 have no items because they are
      ' computed later from other rows. Every other row names four items across its forward and
      ' reverse strings, so each raw sum runs from 4 to 20.
      strArrayA(0, 0) = ""
      strArrayA(0, 1) = "86,1,2,3"
      strArrayA(0, 2) = "40,56"
      strArrayA(0, 3) = "83,57"
      strArrayA(0, 4) = ""
      strArrayA(0, 5) = "8,87,9,10"
      strArrayA(0, 6) = "84,58,11,59"
      strArrayA(0, 7) = "12,13,60,61"
      strArrayA(0, 8) = "41,62"
      strArrayA(0, 9) = "88,16,17,18"
      strArrayA(0, 10) = ""
      strArrayA(0, 11) = "93,96"
      strArrayA(0, 12) = "42,63"
      strArrayA(0, 13) = "43,21,22,23"
      strArrayA(0, 14) = "89,90,92,91"
      strArrayA(0, 15) = ""
      strArrayA(0, 16) = "80,64,68"
      strArrayA(0, 17) = "44,45,66,67"
      strArrayA(0, 18) = "82,25,65"
      strArrayA(0, 19) = ""
      strArrayA(0, 20) = "27,28,69"
      strArrayA(0, 21) = "30,46,70,31"
      strArrayA(0, 22) = "47,71"
      strArrayA(0, 23) = "34,85,72,73"
      strArrayA(0, 24) = "48,49,74,75"
      strArrayA(0, 25) = "50,51,35,76"
      strArrayA(0, 26) = "36,77,78"
      strArrayA(0, 27) = "52,79"
      strArrayA(0, 28) = "97,98,99,100"
      strArrayA(0, 29) = "81,53,54,55"

      strArrayA(1, 0) = ""
      strArrayA(1, 1) = ""
      strArrayA(1, 2) = "4,5"
      strArrayA(1, 3) = "6,7"
      strArrayA(1, 4) = ""
      strArrayA(1, 5) = ""
      strArrayA(1, 6) = ""
      strArrayA(1, 7) = ""
      strArrayA(1, 8) = "14,15"
      strArrayA(1, 9) = ""
      strArrayA(1, 10) = ""
      strArrayA(1, 11) = "94,95"
      strArrayA(1, 12) = "19,20"
      strArrayA(1, 13) = ""
      strArrayA(1, 14) = ""
      strArrayA(1, 15) = ""
      strArrayA(1, 16) = "24"
      strArrayA(1, 17) = ""
      strArrayA(1, 18) = "26"
      strArrayA(1, 19) = ""
      strArrayA(1, 20) = "29"
      strArrayA(1, 21) = ""
      strArrayA(1, 22) = "32,33"
      strArrayA(1, 23) = ""
      strArrayA(1, 24) = ""
      strArrayA(1, 25) = ""
      strArrayA(1, 26) = "37"
      strArrayA(1, 27) = "38,39"
      strArrayA(1, 28) = ""
      strArrayA(1, 29) = ""

      '因子A1所对应得分值
      Dim intArrayA(1, 4) As Integer
      ' A forward item scores answers 1 to 5 as 1 to 5, and a reverse item as 5 down to 1. Unlike
      ' the other scales, the lowest item score is 1. Answers outside 1-5 throw.
      intArrayA(0, 0) = 1
      intArrayA(0, 1) = 2
      intArrayA(0, 2) = 3
      intArrayA(0, 3) = 4
      intArrayA(0, 4) = 5
      intArrayA(1, 0) = 5
      intArrayA(1, 1) = 4
      intArrayA(1, 2) = 3
      intArrayA(1, 3) = 2
      intArrayA(1, 4) = 1
      intArray2 = intArrayA

      Try
         '初始化变量
         ReDim vFactorA(29, 1)
         ' The output is 30 × 2: column 0 holds the raw or averaged score, and column 1 its 0-100
         ' value.
         For i = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
            For j = vFactorA.GetLowerBound(1) To vFactorA.GetUpperBound(1)
               vFactorA(i, j) = 0
            Next
         Next

         '验证答案及基本信息
         Dim strAnswers() As String
         ' Visual Basic's Split treats the whole g_AnswerSpecialSplitChar string as one delimiter.
         ' Only section 0 of the result is scored.
         strAnswers = Split(vAnswer, g_AnswerSpecialSplitChar)

         '是否成功设置信息
         bln_success = SplitClientInfo(vInfo)
         If bln_success = False Then
         Else
            '答案个数正确？
            Dim strItemAnswers() As String
            strItemAnswers = strAnswers(0).Split(g_AnswerSplitChar.ToCharArray)
            ' Exactly 103 entries are required, although the item table reads only item numbers up
            ' to 100.
            bln_success = (strItemAnswers.Length = 103)
            If bln_success = False Then
            Else
               '计算分量得分
               For x As Integer = strArrayA.GetLowerBound(0) To strArrayA.GetUpperBound(0)
                  'B.确定所属分量
                  For y As Integer = strArrayA.GetLowerBound(1) To strArrayA.GetUpperBound(1)
                     '计算分量得分
                     If strArrayA(x, y).Length > 0 Then

                        Dim strArray2() As String = strArrayA(x, y).Split(",".ToCharArray)
                        For z As Integer = strArray2.GetLowerBound(0) To strArray2.GetUpperBound(0)
                           ' Example: row 2 takes items 40 and 56 forward and items 4 and 5
                           ' reverse. Answers 4, 4, 2 and 2 give 4 + 4 + 4 + 4 = 16.
                           vFactorA(y, 0) = vFactorA(y, 0) + intArray2(x, CType(strItemAnswers(CType(strArray2(z), Integer) - 1), Integer) - 1)
                        Next
                     End If
                  Next
               Next
               ' Each domain row is the average of its facet rows, rounded to two decimals.
               ' Subtracting a facet from 24 reverses it within the same 4-20 range. Example: rows
               ' 1, 2 and 3 at 10, 14 and 16 give (24 - 10 + 14 + 16) / 3 = 14.67.
               vFactorA(0, 0) = CType(Round((24 - vFactorA(1, 0) + vFactorA(2, 0) + vFactorA(3, 0)) / 3, 2), Single)
               ' Row 9 is the reversed facet in this domain; rows 5 to 8 are added as they are.
               vFactorA(4, 0) = CType(Round((vFactorA(5, 0) + vFactorA(6, 0) + vFactorA(7, 0) + vFactorA(8, 0) + 24 - vFactorA(9, 0)) / 5, 2), Single)
               ' Row 13 is the reversed facet in this four-row average.
               vFactorA(10, 0) = CType(Round((vFactorA(11, 0) + vFactorA(12, 0) + 24 - vFactorA(13, 0) + vFactorA(14, 0)) / 4, 2), Single)
               vFactorA(15, 0) = CType(Round((vFactorA(16, 0) + vFactorA(17, 0) + vFactorA(18, 0)) / 3, 2), Single)
               ' This averages rows 20 to 27. Rows 28 and 29 belong to none of the five averages,
               ' but the next loop still rescales them.
               vFactorA(19, 0) = CType(Round((vFactorA(20, 0) + vFactorA(21, 0) + vFactorA(22, 0) + vFactorA(23, 0) + vFactorA(24, 0) + vFactorA(25, 0) + vFactorA(26, 0) + vFactorA(27, 0)) / 8, 2), Single)

               '转换分值
               For i = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
                  ' This maps the 4-20 range linearly onto 0-100 for every row, domains included:
                  ' (raw - 4) × 100 / 16. So 4 becomes 0, 12 becomes 50, 20 becomes 100, and 14.67
                  ' becomes about 66.69.
                  vFactorA(i, 1) = CType(Round((vFactorA(i, 0) - 4) * 100 / 16, 2), Single)
               Next

               bln_success = True
            End If
         End If
            If bln_success = False Then
            End If
            '结束
            GetWhoqolFactorScore = bln_success
         Catch ex As Exception
         ' Column values may already be partly set if summing failed partway.
         GetWhoqolFactorScore = False
         End Try
   End Function
#End Region
#Region "计算慕氏睡眠自症问卷得分[GetMunshFactorScore]"
   '函数名: GetMunshFactorScore
   '功  能: 计算慕氏睡眠自症问卷得分
   '参  数:
   '   vInfo 设置基本信息的字符串
   '   vAnswer 答案字符串
   '   vFactorA 存放各分量数字组
   '   vDoctorIdea 存放医生建议编号
   '返回值: 成功返回true，否则返回false
   '日  期: 2004-8-9 11:28
   Public Function GetMunshFactorScore(ByVal vInfo As String, ByVal vAnswer As String, ByRef vFactorA() As Integer, ByRef vDoctorIdea As String) As Boolean
      Dim bln_success As Boolean '操作成功标志
      Dim i As Integer
      Dim strAnswers() As String
      Dim strArray2() As String
      Dim strArray3() As String
      Dim intArray() As Integer

      '因子A
      Dim strArrayA(3) As String
      ' Four groups of item numbers, one for each of vFactorA(0) to vFactorA(3). Item 19 is in no
      ' group and is handled separately below.
      strArrayA(0) = "1,2,3,4,10"
      strArrayA(1) = "5,6,7,8,9"
      strArrayA(2) = "12,14,15,21,23,24"
      strArrayA(3) = "11,13,16,17,18,20,22"
      strArray2 = strArrayA

      Try
         '初始化变量
         ReDim vFactorA(4)
         ' vFactorA(0) to vFactorA(3) hold the group sums and vFactorA(4) the combined score. The
         ' ReDim above discards the caller's array.
         For i = vFactorA.GetLowerBound(0) To vFactorA.GetUpperBound(0)
            vFactorA(i) = 0
         Next

         '验证答案及基本信息
         '是否成功设置信息
         bln_success = SplitClientInfo(vInfo)
         If bln_success = False Then
         Else
            'A.分割到数组
            strAnswers = vAnswer.Split(g_AnswerSplitChar.ToCharArray)
            '判断分割完后的数组的长度是否正确
            bln_success = (strAnswers.Length = 24)
            If bln_success = False Then
            Else
               '计算分量得分
               For x As Integer = strArray2.GetLowerBound(0) To strArray2.GetUpperBound(0)
                  'B.确定所属分量
                  strArray3 = strArray2(x).Split(",".ToCharArray)
                  For y As Integer = strArray3.GetLowerBound(0) To strArray3.GetUpperBound(0)
                     ' Each answer contributes its value minus 1, with no table lookup, so any
                     ' integer is accepted. Only a non-numeric entry throws.
                     vFactorA(x) = vFactorA(x) + (CType(strAnswers(CType(strArray3(y), Integer) - 1), Integer) - 1)
                  Next
               Next

               ' bln_success serves as a temporary here: when item 19's answer is below 3, group 2
               ' gains one point.
               bln_success = (CType(strAnswers(18), Integer) < 3)
               If bln_success = True Then vFactorA(2) = vFactorA(2) + 1

               ' Groups 0 and 2 are added, groups 1 and 3 subtracted, and 24 is added. Example:
               ' sums of 4, 6, 3 and 10 give 4 - 6 + 3 - 10 + 24 = 15.
               vFactorA(4) = vFactorA(0) - vFactorA(1) + vFactorA(2) - vFactorA(3) + 24
               intArray = {14, 34}
               ' This default covers scores above 34. A score of at most 14 gives suffix 1, and 15
               ' to 34 gives suffix 2, so the example score of 15 yields "82.1.2".
               vDoctorIdea = "82.1.3"
               For i = intArray.GetLowerBound(0) To intArray.GetUpperBound(0)
                  If vFactorA(4) <= intArray(i) Then
                     vDoctorIdea = "82.1." & (i + 1).ToString
                     Exit For
                  End If
               Next

               ' This overwrites the item-19 test result, so that test never affects the return
               ' value.
               bln_success = True
            End If
         End If
         If bln_success = False Then
         End If
         '结束
         GetMunshFactorScore = bln_success
      Catch ex As Exception
         ' vDoctorIdea keeps the caller's value if the failure happened before it was assigned.
         GetMunshFactorScore = False
      End Try
   End Function

#End Region

End Class
