' Builds answer sheets by repeating a unit string and checks them two ways: through
' clsFactorSave.GetTableContentSQLvalue, where AssertInsert compares the whole INSERT text and
' also checks that the column count equals the value count, and through clsFactorScore's
' Get<name>FactorScore methods, reached by reflection in Run. Run passes only the info and
' answers, so the tests read each scorer's ByRef outputs back from the argument array by position.
' Option Strict Off lets those Object slots be assigned or converted to typed arrays and values
' without explicit casts.
Option Strict Off
Option Explicit On
' Table codes 2, 3, 4 and 11 to 30 through clsFactorSave, and the rules they rest on.
Public Class TableCodes2To30Tests
    ''' <summary>
    ''' The fields are age, sex and education, separated by "|". The norm-selection theories below
    ''' vary exactly these three fields.
    ''' </summary>
    Private Const Info As String = "23|男|大专"

    ''' <summary>
    ''' The unit may itself hold several answers: Items("1|2|3", 62) gives 186 answers. With the
    ''' tail "|1" that makes the 187 answers used for 16Pf, and Items("c", 60) gives 60 single
    ''' answers.
    ''' </summary>
    Private Shared Function Items(ByVal unit As String, ByVal times As Integer) As String
        ' The copies are joined with "|" only between them. Any tail is therefore appended with
        ' its own leading "|" or "@@".
        Return String.Join("|", Enumerable.Repeat(unit, times))
    End Function

    ' Calls Get<name>FactorScore with empty outputs. Slot 0 of the returned arguments then holds
    ' its result and the later slots its outputs.
    Private Shared Function Run(ByVal name As String, ByVal vInfo As String, ByVal answers As String) As Object()
        ' The method is found by name alone. A name with no matching public method leaves m as
        ' Nothing, and the next line then fails.
        Dim m = GetType(clsFactorScore).GetMethod("Get" & name & "FactorScore")
        ' The array has one slot per declared parameter. Every slot after the first two stays
        ' Nothing, so each scorer receives empty ByRef outputs and has to create them itself.
        Dim args(m.GetParameters().Length - 1) As Object
        args(0) = vInfo
        args(1) = answers
        ' Invoke copies ByRef parameter values back into args. Overwriting slot 0 with the Boolean
        ' result therefore happens only after the call, once the info string is no longer needed.
        ' Slots 2 and up keep the outputs that callers read as r(2) and r(3).
        args(0) = m.Invoke(New clsFactorScore, args)
        Return args
    End Function

    ' One valid sheet per code, info 23|男|大专. The texts of code 14 come from tContentsA1 (type 1,
    ' score array and texts of equal length), those of code 29 (type 1) and code 4 (type 4) from
    ' tContentsA2: these statements show GetAssembleSQLvalue's choice. Code 24 pins the scorer's
    ' key, which reverses item 4 (the published trait key scores it forward).
    <Theory>
    <InlineData(2, "1|2|3|4|5|6|7|8|9", 4, "", " INSERT INTO  [subRwgj] (CorrectAmount_o) VALUES (3)")>
    <InlineData(3, "c", 60, "", " INSERT INTO  [subGroup] (CorrectAmount_o,IQ_o) VALUES (19,'84')")>
    <InlineData(4, "2", 187, "", " INSERT INTO  [sub16Pf] (Lqx_o,Lqx_s,Lqx_d,Chx_o,Chx_s,Chx_d,Wdx_o,Wdx_s,Wdx_d,Cqx_o,Cqx_s,Cqx_d,Xfx_o,Xfx_s,Xfx_d,Yhx_o,Yhx_s,Yhx_d,Gwx_o,Gwx_s,Gwx_d,Mgx_o,Mgx_s,Mgx_d,Hyx_o,Hyx_s,Hyx_d,Hxx_o,Hxx_s,Hxx_d,Sgx_o,Sgx_s,Sgx_d,Ylx_o,Ylx_s,Ylx_d,Syx_o,Syx_s,Syx_d,Dlx_o,Dlx_s,Dlx_d,Zlx_o,Zlx_s,Zlx_d,Jzx_o,Jzx_s,Jzx_d,Syyjl_o,Nxywx_o,Gqax_o,Qnygd_o,Xljk_o,Zyycj_o,Czlgx_o,Zxhj_o) VALUES (10,6,'4.1.3',7,4,'4.2.2',13,5,'4.3.3',13,6,'4.4.3',13,6,'4.5.3',10,4,'4.6.4',13,7,'4.7.2',10,5,'4.8.3',10,4,'4.9.4',13,6,'4.10.3',10,6,'4.11.3',13,7,'4.12.2',10,4,'4.13.2',10,4,'4.14.4',10,4,'4.15.4',13,6,'4.16.3',5.9,7,5.7,4.8,20,46,74,17)")>
    <InlineData(4, "1|2|3", 62, "|1", " INSERT INTO  [sub16Pf] (Lqx_o,Lqx_s,Lqx_d,Chx_o,Chx_s,Chx_d,Wdx_o,Wdx_s,Wdx_d,Cqx_o,Cqx_s,Cqx_d,Xfx_o,Xfx_s,Xfx_d,Yhx_o,Yhx_s,Yhx_d,Gwx_o,Gwx_s,Gwx_d,Mgx_o,Mgx_s,Mgx_d,Hyx_o,Hyx_s,Hyx_d,Hxx_o,Hxx_s,Hxx_d,Sgx_o,Sgx_s,Sgx_d,Ylx_o,Ylx_s,Ylx_d,Syx_o,Syx_s,Syx_d,Dlx_o,Dlx_s,Dlx_d,Zlx_o,Zlx_s,Zlx_d,Jzx_o,Jzx_s,Jzx_d,Syyjl_o,Nxywx_o,Gqax_o,Qnygd_o,Xljk_o,Zyycj_o,Czlgx_o,Zxhj_o) VALUES (9,6,'4.1.3',6,3,'4.2.3',11,3,'4.3.5',14,7,'4.4.2',11,5,'4.5.3',15,7,'4.6.2',12,6,'4.7.3',15,9,'4.8.1',10,4,'4.9.4',18,9,'4.10.1',8,5,'4.11.3',12,6,'4.12.3',15,8,'4.13.1',6,1,'4.14.5',11,5,'4.15.3',12,6,'4.16.3',6,7,2.1,5.9,18,51,84,21)")>
    <InlineData(11, "1|1|2|3", 42, "", " INSERT INTO  [subPhi] (Som_o,Som_s,Som_a,Som_d,Dep_o,Dep_s,Dep_a,Dep_d,Anx_o,Anx_s,Anx_a,Anx_d,Psd_o,Psd_s,Psd_a,Psd_d,Hyp_o,Hyp_s,Hyp_a,Hyp_d,Unr_o,Unr_s,Unr_a,Unr_d,Hma_o,Hma_s,Hma_a,Hma_d,Q_o,Q_s,Q_a,Q_d,Lie_o,Lie_s,Lie_a,Lie_d,F_o,F_s,F_a,F_d,Total_d)  VALUES (12,64,'*','',8,48,'','11.2.4',12,60,'*','11.3.2',11,62,'*','11.4.2',10,59,'','11.5.3',13,69,'*','',9,56,'','11.7.3',42,123,'**','11.8.1',1,39,'','11.9.3',13,98,'**','11.10.1','11.11.5')")>
    <InlineData(12, "1|2|3|4|5", 18, "", " INSERT INTO  [subScl90] (Total_o,Total_ave,Nst_o,Pst_o,Pst_ave,Som_o,Som_ave,Som_a,Som_d,Obs_o,Obs_ave,Obs_a,Obs_d,Int_o,Int_ave,Int_a,Int_d,Dep_o,Dep_ave,Dep_a,Dep_d,Anx_o,Anx_ave,Anx_a,Anx_d,Hos_o,Hos_ave,Hos_a,Hos_d,Pno_o,Pno_ave,Pno_a,Pno_d,Par_o,Par_ave,Par_a,Par_d,Psy_o,Psy_ave,Psy_a,Psy_d,Other_o,Other_ave,Other_a)  VALUES (270,3,18,72,3.5,32,2.67,'中','12.1.3',35,3.5,'重','12.2.4',18,2,'轻','12.3.2',43,3.31,'中','12.4.3',27,2.7,'中','12.5.3',15,2.5,'中','12.6.3',27,3.86,'重','12.7.4',16,2.67,'中','12.8.3',31,3.1,'中','12.9.3',26,3.71,'重')")>
    <InlineData(13, "2", 63, "@@@@", " INSERT INTO  [subUpi] (Total_o,Total_a1,Total_a2,Total_a3,Total_a4,Total_a5,Total_a6,Total_a7,Total_a8)  VALUES (56,'第一类结果：有明显的心理问题,请尽快到咨询机构面谈！','第二十五题做肯定回答：想轻生。','第八题做肯定回答：自己的过去和家庭是不幸的。','第十六题做肯定回答：常常失眠。','第二十六题做肯定回答：对任何事情都没有兴趣。','辅助题第一题做肯定回答：至今为止，感到在自身健康方面有问题。','辅助题第二题做肯定回答：曾经觉得心理卫生方面有问题。','辅助题第三题做肯定回答：至今为止，曾经接受过心理卫生的咨询和治疗。')")>
    <InlineData(14, "1|2|3|4", 7, "", " INSERT INTO  [subGhq] (Sljk_o,Sljk_a,Jsxl_o,Jsxl_a,Shhd_o,Shhd_a,Shtd_o,Shtd_a,Total_o,Total_a)  VALUES (16,'有中度问题',17,'有中度问题',18,'有中度问题',19,'有中度问题',70,'有健康问题')")>
    <InlineData(15, "1|2|2", 65, "", " INSERT INTO  [subCmi] (Total_o,MR_o,Yhe_o,Hxxt_o,Xxgxt_o,Xhxt_o,Jrgg_o,Pf_o,Sjxt_o,Szmn_o,Plg_o,Jwjk_o,Jwbs_o,Xg_o,Bsy_o,Yy_o,Jl_o,Mg_o,Fn_o,Jz_o)  VALUES (65,17,3,6,5,7,3,2,6,4,2,3,5,2,4,2,3,2,3,3)")>
    <InlineData(16, "1|2|2", 65, "", " INSERT INTO  [subCmi] (Total_o,MR_o,Yhe_o,Hxxt_o,Xxgxt_o,Xhxt_o,Jrgg_o,Pf_o,Sjxt_o,Szmn_o,Plg_o,Jwjk_o,Jwbs_o,Xg_o,Bsy_o,Yy_o,Jl_o,Mg_o,Fn_o,Jz_o)  VALUES (65,17,3,6,5,7,3,2,6,4,2,3,5,2,4,2,3,2,3,3)")>
    <InlineData(17, "1|2|3|4", 5, "", " INSERT INTO  [subSds] (Total_o,Total_s,Total_a,Total_d)  VALUES (50,62.5,'有（中度）抑郁症状','17.1.3')")>
    <InlineData(18, "1|2|3", 8, "", " INSERT INTO  [subHamd] (Total_o,Total_a,Total_d,Jl_o,Tz_o,Rsza_o,Rybh_o,Zz_o,Smza_o,Jwg_o,Qszz_o)  VALUES (24,'可能有中度的抑郁症状','18.1.3',6,0,8,2,2,3,3,0)")>
    <InlineData(19, "2", 13, "", " INSERT INTO  [subBdi] (Total_o,Total_a,Total_d)  VALUES (13,'轻度','19.1.2')")>
    <InlineData(20, "1|2|3|4", 5, "", " INSERT INTO  [subCes] (Total_o,Total_a,Total_d)  VALUES (18,'可能有抑郁症状','20.1.2')")>
    <InlineData(21, "2|1", 5, "", " INSERT INTO  [subNdi] (Total_o,Total_a,Total_d)  VALUES (9,'内因性忧郁症','21.1.1')")>
    <InlineData(22, "1|2|3|4", 5, "", " INSERT INTO  [subSas] (Total_o,Total_s,Total_a,Total_d)  VALUES (61,76.25,'有（重度）焦虑症状','22.1.4')")>
    <InlineData(23, "1|2|3|4", 5, "", " INSERT INTO  [subStai1] (Total_o,Total_a,Total_d)  VALUES (46,'目前无焦虑状态','23.1.1')")>
    <InlineData(24, "1|2|3|4", 5, "", " INSERT INTO  [subStai2] (Total_o,Total_a,Total_d)  VALUES (50,'通常有（轻度）焦虑特质','24.1.2')")>
    <InlineData(25, "1|2", 7, "", " INSERT INTO  [subHama] (Total_o,Total_a,Total_d,Qth_o,Jsh_o)  VALUES (7,'可能有焦虑症状','25.1.2',3,4)")>
    <InlineData(26, "1|2|3", 7, "", " INSERT INTO  [subBai] (Total_o,Total_s,Total_a,Total_d)  VALUES (42,49.98,'有焦虑症状','26.1.2')")>
    <InlineData(27, "1|2|3|4", 12, "", " INSERT INTO  [subLsas] (Hp_o,Hb_o,Total_o,Total_a)  VALUES (24,48,72,'有较严重的社交焦虑障碍')")>
    <InlineData(28, "1|2|3|4", 3, "", " INSERT INTO  [subFne] (Total_o,Total_a,Total_d)  VALUES (32,'正常范围','28.1.1')")>
    <InlineData(29, "1|3", 105, "", " INSERT INTO  [subAsk] (Zbg_o,Zbg_d,Yyx_o,Yyx_d,Jl_o,Jl_d,Qbzt_o,Qbzt_d,Zzx_o,Zzx_d,Yxb_o,Yxb_d,Fzg_o,Fzg_d)  VALUES (17,'29.1.3',18,'29.2.3',16,'29.3.3',15,'29.4.3',16,'29.5.3',16,'29.6.4',16,'29.7.4')")>
    <InlineData(30, "1|2", 14, "", " INSERT INTO  [subSad] (Total_o,Total_d)  VALUES (10,'30.1.1')")>
    Public Sub ScoresToStatement(ByVal code As Integer, ByVal unit As String, ByVal times As Integer, ByVal tail As String, ByVal expected As String)
        ' The tail is concatenated directly to the repeated items. For code 13, for example,
        ' "@@@@" follows the 63 answers and marks empty chosen-item and text parts instead of
        ' adding a 64th answer.
        AssertInsert(expected, New clsFactorSave().GetTableContentSQLvalue(code, Info, Items(unit, times) & tail))
    End Sub

    ' A valid sheet scores; the same sheet one answer short makes the scorer return False.
    <Theory>
    <InlineData("Rwgj", "1", 36, "")>
    <InlineData("Group", "c", 60, "")>
    <InlineData("16Pf", "2", 187, "")>
    <InlineData("Phi", "1", 168, "")>
    <InlineData("Scl90", "2", 90, "")>
    <InlineData("Upi", "1", 63, "@@@@")>
    <InlineData("Ghq", "1", 28, "")>
    <InlineData("Cmi", "1", 195, "")>
    <InlineData("Sds", "2", 20, "")>
    <InlineData("Hamd", "2", 24, "")>
    <InlineData("Bdi", "1", 13, "")>
    <InlineData("Ces", "1", 20, "")>
    <InlineData("Ndi", "2", 10, "")>
    <InlineData("Sas", "1", 20, "")>
    <InlineData("Stai1", "1", 20, "")>
    <InlineData("Stai2", "2", 20, "")>
    <InlineData("Hama", "2", 14, "")>
    <InlineData("Bai", "2", 21, "")>
    <InlineData("Lsas", "2", 48, "")>
    <InlineData("Fne", "3", 12, "")>
    <InlineData("Ask", "2", 210, "")>
    <InlineData("Sad", "1", 28, "")>
    <InlineData("Esli", "2", 30, "")>
    <InlineData("Hads", "2", 14, "")>
    <InlineData("Cprs", "2", 67, "")>
    <InlineData("Bprs", "3", 18, "")>
    <InlineData("Brms", "2", 13, "")>
    <InlineData("Sans", "4", 24, "")>
    <InlineData("Saps", "4", 34, "")>
    <InlineData("Tess", "2", 72, "@@T1@@T2")>
    <InlineData("Sers", "2", 14, "")>
    <InlineData("Reses", "3", 10, "")>
    <InlineData("Adl", "1", 14, "")>
    <InlineData("Sdss", "1|2|3|1|1|1|1|1|1|1", 1, "")>
    <InlineData("YaleBrown", "2", 10, "")>
    <InlineData("Nosie", "3", 30, "")>
    <InlineData("Mast", "1", 25, "")>
    <InlineData("Scap", "5", 19, "")>
    <InlineData("Gds", "1", 30, "")>
    <InlineData("Bssd", "1", 30, "")>
    <InlineData("His", "1", 13, "")>
    <InlineData("Hds", "1", 13, "")>
    <InlineData("Mmse", "1", 30, "")>
    <InlineData("Cbcl", "1", 146, "")>
    <InlineData("Conn", "2", 48, "")>
    <InlineData("Pei", "1", 54, "")>
    <InlineData("A", "1", 60, "")>
    <InlineData("Fs14", "1", 14, "")>
    <InlineData("Psqi", "1", 24, "@@23:00@@7:00@@6:30@@")>
    <InlineData("Ucla", "1", 20, "")>
    <InlineData("Asssm", "2", 8, "")>
    <InlineData("Dsq", "5", 88, "")>
    <InlineData("Yffs", "1", 124, "")>
    <InlineData("Les", "1", 65, "")>
    <InlineData("Issi", "1", 14, "")>
    <InlineData("Jyyd", "2", 20, "")>
    <InlineData("Fes", "1", 90, "")>
    <InlineData("Olson", "3", 124, "")>
    <InlineData("Lsr", "2", 5, "")>
    <InlineData("Lsia", "1", 20, "")>
    <InlineData("Lsib", "1", 12, "")>
    <InlineData("Motion", "1|2", 5, "")>
    <InlineData("Gwb", "1", 33, "")>
    <InlineData("Hsq", "1", 36, "")>
    <InlineData("Ed", "3", 5, "")>
    <InlineData("Spdall", "1", 28, "")>
    <InlineData("Spdm", "1", 28, "")>
    <InlineData("Spdf", "1", 28, "")>
    <InlineData("Whoqol", "3", 103, "")>
    <InlineData("Munsh", "2", 24, "")>
    Public Sub ScorerRejectsWrongCount(ByVal name As String, ByVal unit As String, ByVal times As Integer, ByVal tail As String)
        ' For Sdss the unit is already the whole ten-answer sheet with times 1. For Motion, "1|2"
        ' repeated 5 times gives ten answers.
        Dim full As String = Items(unit, times)
        ' This info describes a 10-year-old, unlike Info. The sheet must first score True, so that
        ' the False on the next line can only come from the shortened count.
        Assert.True(CBool(Run(name, "10|男|小学", full & tail)(0)))
        ' Cutting at the last "|" drops exactly the final answer, for example Sdss goes from ten
        ' answers to nine. The tail is re-appended so that the "@@" parts stay intact and only the
        ' item count changes.
        Assert.False(CBool(Run(name, "10|男|小学", full.Substring(0, full.LastIndexOf("|")) & tail)(0)))
    End Sub

    ' Empty info, fewer than three fields and a non-numeric age make SplitClientInfo fail.
    <Theory>
    <InlineData("")>
    <InlineData("25|男")>
    <InlineData("abc|男|大学")>
    Public Sub BadClientInfoFailsScoring(ByVal vInfo As String)
        ' Twenty answers of "2" make a valid Sds sheet, as the count test above shows. The False
        ' result can therefore come only from the info string.
        Assert.False(CBool(Run("Sds", vInfo, Items("2", 20))(0)))
    End Sub

    ' Sex 男 versus any other value picks the norm table, and for 16PF the age picks the band (to 18,
    ' to 23, above); compared are the standard scores, column 1. The statements above cover 男 aged 23.
    <Theory>
    <InlineData("16Pf", "18|男|大专", "2", 187, "6,4,4,6,6,4,7,5,4,6,7,6,4,4,4,6")>
    <InlineData("16Pf", "24|男|大专", "2", 187, "6,5,4,7,7,3,7,5,5,6,7,7,4,4,4,7")>
    <InlineData("16Pf", "18|女|大专", "2", 187, "6,4,5,7,6,4,7,5,4,5,7,6,4,4,4,7")>
    <InlineData("16Pf", "23|女|大专", "2", 187, "6,4,5,7,6,4,7,4,4,5,6,6,4,4,4,6")>
    <InlineData("16Pf", "24|女|大专", "2", 187, "5,4,4,7,7,3,8,4,5,6,6,6,5,4,3,6")>
    <InlineData("Phi", "23|女|大专", "1|1|2|3", 42, "61,45,59,64,58,67,56,125,40,104")>
    Public Sub SexAndAgePickNorms(ByVal name As String, ByVal vInfo As String, ByVal unit As String, ByVal times As Integer, ByVal expected As String)
        ' Slot 2 is the first output after info and answers, a two-dimensional Single array.
        ' Column 0 holds raw scores and column 1 holds the standard scores compared here.
        Dim f(,) As Single = Run(name, vInfo, Items(unit, times))(2)
        Dim s As String = ""
        ' The loop stops after 16 rows or at the array's own end, whichever comes first. The
        ' expected strings hold 16 values for 16Pf and 10 for Phi.
        For i As Integer = 0 To Math.Min(15, f.GetUpperBound(0))
            ' Every value gets a leading comma. The Substring(1) below removes only the first one,
            ' so the joined text matches the expected comma list.
            s &= "," & f(i, 1).ToString
        Next
        Assert.Equal(expected, s.Substring(1))
    End Sub

    ' Age picks the Group norm row: the first age limit (11 to 15, then 100) at or above it; above 100
    ' none, leaving IQ unset. Counts outside the row's range give the two open bands; the full key
    ' scores all 60.
    <Theory>
    <InlineData(11, "c", 60, 19, "106")>
    <InlineData(12, "c", 60, 19, "102")>
    <InlineData(13, "c", 60, 19, "96")>
    <InlineData(14, "c", 60, 19, "92")>
    <InlineData(15, "c", 60, 19, "86")>
    <InlineData(101, "c", 60, 19, Nothing)>
    <InlineData(12, "a|b|c|d|e", 12, 7, "80以下")>
    <InlineData(12, "c|e|a|c|c|e|d|e|b|a|g|c|d|c|d|c|c|c|c|d|e|d|b|c|e|a|d|c|d|c|b|d|d|d|c|c|e|e|b|c|d|c|d|a|d|b|d|b|e|b|a|d|d|b|c|b|c|a|e|c", 1, 60, "165以上")>
    Public Sub GroupAgePicksNormRow(ByVal age As Integer, ByVal unit As String, ByVal times As Integer, ByVal count As Integer, ByVal iq As String)
        ' Run returns the count in slot 2 and the IQ text in slot 3. The age is the only field
        ' that changes between rows here.
        Dim r() As Object = Run("Group", age & "|男|小学", Items(unit, times))
        Assert.Equal(count, CInt(r(2)))
        ' DirectCast accepts Nothing. The age-101 row thus checks that the IQ output is still
        ' Nothing, not an empty string.
        Assert.Equal(iq, DirectCast(r(3), String))
    End Sub

    ' Upi answers: 63 items @@ chosen items @@ text. A chosen 8, 16, 25 or 26 (ASCII or full-width
    ' comma) or any text gives the first class; a missing part fails the call.
    <Theory>
    <InlineData("@@@@", "第三类结果：心理健康！")>
    <InlineData("@@1,2@@", "第三类结果：心理健康！")>
    <InlineData("@@1,8@@", "第一类结果：有明显的心理问题,请尽快到咨询机构面谈！")>
    <InlineData("@@3，26@@", "第一类结果：有明显的心理问题,请尽快到咨询机构面谈！")>
    <InlineData("@@@@x", "第一类结果：有明显的心理问题,请尽快到咨询机构面谈！")>
    <InlineData("@@", Nothing)>
    <InlineData("", Nothing)>
    Public Sub UpiAnswerParts(ByVal parts As String, ByVal result As String)
        ' The parts begin with "@@", which separates the 63 answers from the chosen items and then
        ' the free text. The "" row leaves neither separator in place.
        Dim r() As Object = Run("Upi", Info, Items("1", 63) & parts)
        ' A row expects success exactly when it names a result text. The "@@" and "" rows must
        ' make the scorer return False.
        Assert.Equal(result IsNot Nothing, CBool(r(0)))
        ' Indexing r(3) assumes the scorer creates its string array output even when it fails. The
        ' failing rows expect that array to exist with element 0 still Nothing.
        Assert.Equal(result, DirectCast(r(3), String())(0))
    End Sub
End Class
