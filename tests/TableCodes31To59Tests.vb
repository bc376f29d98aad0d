Option Strict Off
Option Explicit On
' Table codes 31 to 59 through clsFactorSave, and the rules they rest on.
Public Class TableCodes31To59Tests
    Private Const Adult As String = "25|男|大学"

    ' n copies of v joined by "|".
    Private Shared Function Rep(ByVal v As String, ByVal n As Integer) As String
        Return String.Join("|", Enumerable.Repeat(v, n))
    End Function

    ' Scores one sheet and asserts the whole statement for table sub<table>.
    Private Shared Sub Check(ByVal code As Integer, ByVal info As String, ByVal answers As String, ByVal table As String, ByVal cols As String, ByVal vals As String)
        Dim save As New clsFactorSave
        AssertInsert(" INSERT INTO  [sub" & table & "] (" & cols & ")  VALUES (" & vals & ")", save.GetTableContentSQLvalue(code, info, answers))
    End Sub

    <Theory>
    <InlineData(31, "2", 30, "Esli", "Qxgl_o,Qxgl_d,Sjgl_o,Sjgl_d,Qxgd_o,Qxgd_d,Sjgd_o,Sjgd_d", "8,'31.1.2',7,'31.2.2',8,'31.3.2',7,'31.4.2'")>
    <InlineData(32, "2", 14, "Hads", "Jl_o,Jl_a,Yy_o,Yy_a,Total_o", "12,'有焦虑症状',10,'抑郁症状可疑',22")>
    <InlineData(33, "2", 67, "Cprs", "Total_o,Jsfl_o,Yyz_o", "67,21,17")>
    <InlineData(34, "3", 18, "Bprs", "Total_o,Jlyy_o,Jlyy_ave,Jlyy_a,Qfhl_o,Qfhl_ave,Qfhl_a,Swza_o,Swza_ave,Swza_a,Jhx_o,Jhx_ave,Jhx_a,Ddcy_o,Ddcy_ave,Ddcy_a", "54,12,3,'轻度',12,3,'轻度',12,3,'轻度',9,3,'轻度',9,3,'轻度'")>
    <InlineData(36, "4", 24, "Sans", "Total_o,Total_d,Flb_o,Qxpd_o,Swpf_o,Yzqf_o,Xq_o,Zyza_o,Tcyx_a", "72,'36.1.2',15,3,3,3,3,3,'情感平淡,思维贫乏,意志缺乏,兴趣/社交缺乏,注意障碍'")>
    <InlineData(37, "4", 34, "Saps", "Total_o,Total_d,Flb_o,Hj_o,Wx_o,Gyxw_o,Yxsw_o,Tcyx_a", "102,'37.1.2',12,3,3,3,3,'幻觉,妄想,怪异行为,阳性思维形式障碍'")>
    <InlineData(39, "2", 14, "Sers", "Stpj_a,Tt_a,Smza_a,Ty_a,Zlxxt_a,Xj_a,Zc_a,Ch_a,Kg_a,Bm_a,Pnza_a,Ss_a,Xgnza_a,Qtzz_a,Total_o,Total_d", "'轻度','轻度','轻度','轻度','轻度','轻度','轻度','轻度','轻度','轻度','轻度','轻度','轻度','轻度',14,'39.1.1'")>
    <InlineData(40, "3", 10, "Reses", "Total_o,Total_d", "20,'40.1.2'")>
    <InlineData(41, "1", 14, "Adl", "Total_o,Total_a,Qtsh_o,Gjx_o", "14,'无功能障碍',6,8")>
    <InlineData(44, "3", 30, "Nosie", "Shnl_o,Shxq_o,Grzj_o,Jn_o,Ch_o,Yy_o,Jsbbx_o,Zjjys_o,Zxjys_o,Total_o", "20,20,16,24,12,12,16,56,64,120")>
    <InlineData(45, "1", 25, "Mast", "Total_o,Total_a", "38,'较重'")>
    <InlineData(47, "1", 30, "Gds", "Total_o,Total_a,Total_d", "20,'轻度抑郁','47.1.2'")>
    <InlineData(49, "1", 13, "His", "Hach_o,Hach_a,Hach_d,Rosen_o", "18,'属血管性痴呆    (Hachinski指数)','49.1.3',12")>
    <InlineData(57, "1", 54, "Pei", "Total_o,Total_a,Total_d", "135,'有些自信','57.1.2'")>
    <InlineData(58, "1", 60, "A", "Sjcm_o,Sjcm_a,Sjcm_d,Zqhs_o,Zqhs_a,Zqhs_d,Lie_o,Lie_a,Lie_d,Total_o,Total_a,Total_d", "20,'强','58.1.1',20,'强','58.2.1',5,'测验合作','',40,'A 型行为','58.4.1'")>
    <InlineData(59, "1", 14, "Fs14", "Qtpl_o,Nlpl_o,Total_o", "8,3,11")>
    Public Sub ScoresUniformSheet(ByVal code As Integer, ByVal v As String, ByVal n As Integer, ByVal table As String, ByVal cols As String, ByVal vals As String)
        Check(code, Adult, Rep(v, n), table, cols, vals)
    End Sub

    <Theory>
    <InlineData(35, "2|2|2|2|2|2|2|2|2|2|2|3|1", "Brms", "Total_o,Total_a,Total_d,Hj_o,Wx_o", "11,'有一定严重程度的躁狂症状','35.1.3',2,0")>
    <InlineData(42, "1|2|3|1|1|1|1|1|1|1", "Sdss", "Total_o,Total_a,Zyhgz_a,Hyzn_a,Fmzn_a,Shx_a,Jtw_a,Jtn_a,Jtzn_a,Grsh_a,Dwj_a,Zrx_a", "3,'有社会功能缺陷','无','有功能缺陷','严重功能缺陷','无','无','无','无','无','无','无'")>
    <InlineData(43, "2|2|2|2|2|3|3|3|3|3", "YaleBrown", "Qpsw_o,Qpxw_o,Total_o,Total_d", "5,10,15,'43.1.3'")>
    <InlineData(46, "5|5|5|5|5|5|5|5|5|5|5|5|5|5|5|5|5|5|3", "Scap", "Total_o,TotalImpress_o", "90,3")>
    Public Sub ScoresGivenSheet(ByVal code As Integer, ByVal answers As String, ByVal table As String, ByVal cols As String, ByVal vals As String)
        Check(code, Adult, answers, table, cols, vals)
    End Sub

    ' 72 codes 2, but questions 34 and 35 raw 3 and 4: every group mean is 1, and Total holds the
    ' 33 grouped questions only. The texts after "@@" lead the appraisals of
    ' questions 34 and 35; with one missing, the scorer stops there and the rest stay empty.
    <Theory>
    <InlineData("@@T1@@T2", "'T1    轻度','T2    中度','轻','轻'")>
    <InlineData("@@T1", "'T1    轻度','','',''")>
    Public Sub TessReadsAtAtParts(ByVal texts As String, ByVal appraisals As String)
        Check(38, Adult, Rep("2", 66) & "|3|2|4|2|2|2" & texts, "Tess", "Xwdx_yz_o,Xwdx_yz_ave,Xwdx_cl_o,Xwdx_cl_ave,Hyyc_yz_o,Hyyc_yz_ave,Hyyc_cl_o,Hyyc_cl_ave,Sjx_yz_o,Sjx_yz_ave," _
              & "Sjx_cl_o,Sjx_cl_ave,Zwsj_yz_o,Zwsj_yz_ave,Zwsj_cl_o,Zwsj_cl_ave,Xxg_yz_o,Xxg_yz_ave,Xxg_cl_o,Xxg_cl_ave," _
              & "Other_yz_o,Other_yz_ave,Other_cl_o,Other_cl_ave,Total_yz_o,Total_yz_ave,Total_cl_o,Total_cl_ave,Answer34_a,Answer35_a,Yzcd_a,Tkcd_a",
              "7,1,7,1,3,1,3,1,4,1,4,1,8,1,8,1,5,1,5,1,6,1,6,1,33,1,33,1," & appraisals)
    End Sub

    ' Education picks the cut-off row: the same score passes for one and fails for another.
    ' A sheet of `ones` answers 1 then 2s scores `ones` in both scales.
    <Theory>
    <InlineData(48, "Bssd", "小学", 20, "20,'正常','48.1.1'")>
    <InlineData(48, "Bssd", "文盲", 17, "17,'正常','48.1.1'")>
    <InlineData(48, "Bssd", "大学", 20, "20,'有痴呆表现','48.1.2'")>
    <InlineData(51, "Mmse", "文盲", 18, "18,'正常','51.1.1'")>
    <InlineData(51, "Mmse", "小学", 18, "18,'有痴呆表现','51.1.2'")>
    <InlineData(51, "Mmse", "大学", 18, "18,'有痴呆表现','51.1.3'")>
    Public Sub EducationPicksCutOffs(ByVal code As Integer, ByVal table As String, ByVal edu As String, ByVal ones As Integer, ByVal vals As String)
        Check(code, "70|男|" & edu, Rep("1", ones) & "|" & Rep("2", 30 - ones), table, "Total_o,Total_a,Total_d", vals)
    End Sub

    ' Half points are added up first and rounded once, half to even: 32.5 gives 32, 20.5 gives
    ' 20, and 2.5 * 3 = 7.5 gives 8. Education picks the cut-off and text.
    <Theory>
    <InlineData("大学", "1|1|1|1|1|1|1|1|1|1|1|1|1", "32,'正常'")>
    <InlineData("文盲", "2|1|2|1|2|2|1|2|2|2|2|2|5", "8,'痴呆'")>
    <InlineData("小学", "1|1|1|1|1|1|1|2|2|2|2|2|2", "20,'正常'")>
    <InlineData("大学", "1|1|1|1|1|1|1|2|2|2|2|2|2", "20,'可能有痴呆'")>
    Public Sub HdsRoundsOnceAndUsesEducation(ByVal edu As String, ByVal answers As String, ByVal vals As String)
        Check(50, "70|男|" & edu, answers, "Hds", "Total_o,Total_a", vals)
    End Sub

    ' Sex and age (below 12 or not) pick the item set and norms, whatever the code 52 to 55.
    ' Codes 3 score 1 on items 1-16 and 2 on items 17-26; codes 2 score 1 on each behaviour item.
    <Theory>
    <InlineData(52, "11|男|小学", "112,6,6,8,9,'52.1.3',17,'52.2.3',8,'52.3.3',16,'52.4.3',9,'52.5.3',8,'52.6.3',10,'52.7.2',23,'52.8.3',12,'52.9.3'")>
    <InlineData(53, "12|男|初中", "115,6,6,8,15,'53.1.3',10,'53.2.3',15,'53.3.2',7,'53.4.3',9,'53.5.3',14,'53.6.3',13,'53.7.3',22,'53.8.3',10,'53.9.2'")>
    <InlineData(54, "11|女|小学", "109,6,6,8,18,'54.1.3',11,'54.2.3',13,'54.3.3',11,'54.4.3',14,'54.5.3',6,'54.6.3',6,'54.7.3',23,'54.8.3',7,'54.9.3'")>
    <InlineData(55, "12|女|初中", "113,6,6,8,19,'55.1.3',8,'55.2.2',9,'55.3.3',13,'55.4.2',15,'55.5.3',16,'55.6.3',22,'55.7.3',11,'55.8.3',0,''")>
    Public Sub CbclSexAndAgePickSet(ByVal code As Integer, ByVal info As String, ByVal vals As String)
        Check(code, info, Rep("3", 26) & "|" & Rep("2", 120), "Cbcl", "Total_o,Hdnl_o,Sjnl_o,Xxnl_o,Factor1_o,Factor1_d,Factor2_o,Factor2_d,Factor3_o,Factor3_d," _
              & "Factor4_o,Factor4_d,Factor5_o,Factor5_d,Factor6_o,Factor6_d,Factor7_o,Factor7_d,Factor8_o,Factor8_d,Factor9_o,Factor9_d", vals)
    End Sub

    ' Age picks the norm row: the same sheet (item 4 = 2, the rest 1) gives a boy of 4 and one of
    ' 16 different codes; a girl of 4 takes the female under-6 row.
    <Theory>
    <InlineData("8|男|小学", "2", "1,'56.1.1',1,'',1,'56.3.1',1,'',1,'',1,''")>
    <InlineData("4|男|小学", "1", "0,'56.1.2',0,'56.2.2',0,'',0.25,'56.4.2',0,'',0.1,'56.6.2'")>
    <InlineData("16|男|初中", "1", "0,'56.1.2',0,'56.2.2',0,'',0.25,'',0,'56.5.2',0.1,''")>
    <InlineData("4|女|小学", "1", "0,'56.1.2',0,'56.2.2',0,'',0.25,'56.4.2',0,'',0.1,'56.6.2'")>
    Public Sub ConnAgePicksNorms(ByVal info As String, ByVal rest As String, ByVal vals As String)
        Check(56, info, Rep(rest, 3) & "|2|" & Rep(rest, 44), "Conn", "Pxwt_ave,Pxwt_d,Xxwt_ave,Xxwt_d,Xsza_ave,Xsza_d,Cddd_ave,Cddd_d,Jl_ave,Jl_d,Ddzs_ave,Ddzs_d", vals)
    End Sub
End Class
