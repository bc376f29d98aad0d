' Builds one SQL INSERT statement that stores a finished questionnaire's scores in that scale's
' results table. GetTableContentSQLvalue chooses a scoring call by numeric table code and hands it
' the info and answer strings with placeholder output variables. It then reads back what the call
' left there and writes a column list plus a matching VALUES list. GetAssembleSQLvalue renders a
' run of array rows in one of eight fixed layouts, and TransArrayOne and TransArrayTwo copy
' integer score arrays into Single arrays so those layouts can read them. The local arrays are
' passed by reference through all of these calls, so their lengths after scoring also decide which
' text array a layout uses.
Option Strict On
''' <summary>
''' Declares no fields, so each method works only on its own arguments and locals, and one instance
''' can serve any number of calls.
''' </summary>
Public Class clsFactorSave
    ''' <summary>
    ''' Returns the whole statement text. It returns an empty string for code 62 and whenever
    ''' anything inside the Try throws. Each Case makes one scorer call, then appends the table
    ''' name, a bracketed column list and a VALUES list. That list must match the columns one for
    ''' one: numbers go in bare and texts go in single quotes. A code that matches no Case leaves
    ''' only the INSERT INTO prefix.
    ''' </summary>
    Public Function GetTableContentSQLvalue(ByVal vTableCode As Integer, _
                                            ByVal vInfo As String, ByVal vAnswer As String) As String
        '根据表码和所答锁定量表，进行计分。
        '将量表的计分分数连成一串，通过分隔符决定这串代码中的哪一段计入阵列中的某个数据域。
        '每个量表的所有计分结果组成的字符串，即是计入该量表对应数据表内的一条记录。
        Dim objFactorScore As New clsFactorScore     '记录分数

        Dim R_Out As Boolean = False        '标示计分状态
        ' Receives the single integer total from the scorers that report just one score. It is
        ' then written bare, as tFactor or tFactor.ToString.
        Dim tFactor As Integer = 0 '     整数因子

        ' The initializer {0} makes a one-element array with upper bound 0. Scorers that return a
        ' list of integer factors receive this array, and the code reads elements 0, 1, 2 and so
        ' on from what they leave in it.
        Dim tFacA1() As Integer = {0}                 '整数因子阵列
        ' The initializer {{0},{0}} makes a 2 by 1 array, so GetUpperBound(0) is 1 until a scorer
        ' or TransArrayTwo replaces the array. Type 4 compares that bound with tAppraiseA's upper
        ' bound.
        Dim tFacTA1(,) As Integer = {{0}, {0}}        '整数因子二维阵列
        ' Serves two roles. Single-valued scorers (codes 29, 52 to 56) write into it directly. For
        ' integer scorers, TransArrayOne overwrites it with a Single copy of tFacA1 before it is
        ' handed to GetAssembleSQLvalue.
        Dim tFacA2() As Single = {0}                  '单精度因子阵列
        Dim tFacTA2(,) As Single = {{0}, {0}}         '单精度因子二维阵列
        Dim tAppraise As String = ""                  '评语
        ' Starts as {""}, with length 1 and upper bound 0, and keeps that shape unless a scorer
        ' replaces it. That fixed shape is what the type 1 and type 4 layouts measure against.
        Dim tAppraiseA() As String = {""}             '评语阵列
        Dim tDoctorIdea As String = "" '                医生建议
        ' tAppraiseA and tDoctorIdeaA are passed as vAppraiseA and vDoctorIdeaA. Their lengths decide
        ' which one types 1 and 4 of GetAssembleSQLvalue read from.
        Dim tDoctorIdeaA() As String = {""}  '         医生建议阵列

        ' Accumulates the statement text. Each Case appends to it and never resets it, except code
        ' 62.
        Dim tVar As String = ""

        Try
            ' The leading and trailing spaces keep the keyword apart from anything concatenated
            ' before or after it.
            tVar = " INSERT INTO "

            ' Each Case pairs one scorer with one table. Codes 5 and 6, 15 and 16, and 52 to 55
            ' share a branch and therefore a table.
            Select Case vTableCode
                Case 1
                    R_Out = objFactorScore.GetRwFactorScore(vInfo, vAnswer, tFacA1)
                    ' TransArrayOne runs first. It replaces tFacA2 with a Single copy of tFacA1
                    ' and returns it. Type 0 over rows 0 to 7 then yields 8 bare numbers, one for
                    ' each of the 8 listed columns. If tFacA1 ends up with fewer than 8 elements,
                    ' the index error reaches the Catch.
                    tVar = tVar & " [subRw] (CorrectAmount_o,Level_o,IQ_o,Zjbb_o,Ltbj_o,Bjtl_o,Xlgx_o,Cxtl_o) " _
                            & " VALUES(" & GetAssembleSQLvalue(0, TransArrayOne(tFacA1, tFacA2), tFacTA2, tAppraiseA, tDoctorIdeaA, 0, 7) & ")"

                Case 2
                    R_Out = objFactorScore.GetRwgjFactorScore(vInfo, vAnswer, tFactor)
                    ' Only one column is written, so the result is a single integer total.
                    tVar = tVar & " [subRwgj] (CorrectAmount_o) VALUES (" & tFactor & ")"

                Case 3
                    R_Out = objFactorScore.GetGroupFactorScore(vInfo, vAnswer, tFactor, tAppraise)
                    ' tAppraise is written quoted into IQ_o, so this column receives the text
                    ' result and not a number.
                    tVar = tVar & " [subGroup] (CorrectAmount_o,IQ_o) VALUES (" & tFactor & ",'" & tAppraise & "')"

                Case 4
                    '卡特尔16_主要人格因子PF
                    R_Out = objFactorScore.Get16PfFactorScore(vInfo, vAnswer, tFacTA2, tDoctorIdeaA)
                    ' Type 4 over rows 0 to 15 gives 16 × 3 = 48 values: column 0, column 1 and a
                    ' quoted text per row. Column 0 of rows 16 to 23 then adds 8 more values, for
                    ' 56 in all. tAppraiseA keeps upper bound 0 here, so the texts come from
                    ' tDoctorIdeaA unless tFacTA2 has exactly one row.
                    tVar = tVar & " [sub16Pf] (Lqx_o,Lqx_s,Lqx_d,Chx_o,Chx_s,Chx_d,Wdx_o,Wdx_s,Wdx_d,Cqx_o,Cqx_s,Cqx_d,Xfx_o,Xfx_s,Xfx_d,Yhx_o,Yhx_s,Yhx_d,Gwx_o,Gwx_s,Gwx_d,Mgx_o,Mgx_s,Mgx_d,Hyx_o,Hyx_s,Hyx_d,Hxx_o,Hxx_s,Hxx_d,Sgx_o,Sgx_s,Sgx_d,Ylx_o,Ylx_s,Ylx_d,Syx_o,Syx_s,Syx_d,Dlx_o,Dlx_s,Dlx_d,Zlx_o,Zlx_s,Zlx_d,Jzx_o,Jzx_s,Jzx_d,Syyjl_o,Nxywx_o,Gqax_o,Qnygd_o,Xljk_o,Zyycj_o,Czlgx_o,Zxhj_o) " _
                            & "VALUES (" & GetAssembleSQLvalue(4, tFacA2, tFacTA2, tAppraiseA, tDoctorIdeaA, 0, 15) _
                            & "," & tFacTA2(16, 0).ToString & "," & tFacTA2(17, 0).ToString & "," & tFacTA2(18, 0).ToString _
                            & "," & tFacTA2(19, 0).ToString & "," & tFacTA2(20, 0).ToString & "," & tFacTA2(21, 0).ToString _
                            & "," & tFacTA2(22, 0).ToString & "," & tFacTA2(23, 0).ToString & ")"

                Case 5, 6
                    ' tMmpiType is declared inside this branch, so it starts at 0 on every call
                    ' and for both codes 5 and 6. It is passed as the scorer's first argument.
                    Dim tMmpiType As Integer = 0
                    R_Out = objFactorScore.GetMmpiFactorScore(tMmpiType, vInfo, vAnswer, tFacTA2, tAppraiseA, tDoctorIdeaA)
                    ' The values are laid out as follows. Drop takes row 0 column 0 and
                    ' tDoctorIdeaA(0). Rows 1 to 13 give 52 values. TotalResult_d takes
                    ' tDoctorIdeaA(19). Rows 14 to 18 give 20 values. Differ takes row 19 column 0
                    ' and tAppraiseA(19).
                    tVar = tVar & " [subMmpi] (Drop_o,Drop_d,Lie_o,Lie_s,Lie_a,Lie_d,Infra_o,Infra_s,Infra_a,Infra_d," _
                            & "Defen_o,Defen_s,Defen_a,Defen_d,Hypoch_o,Hypoch_s,Hypoch_a,Hypoch_d,Depre_o,Depre_s,Depre_a,Depre_d," _
                            & "Hyste_o,Hyste_s,Hyste_a,Hyste_d,Psychop_o,Psychop_s,Psychop_a,Psychop_d,Mascu_o,Mascu_s,Mascu_a,Mascu_d," _
                            & "Para_o,Para_s,Para_a,Para_d,Psychas_o,Psychas_s,Psychas_a,Psychas_d,Schi_o,Schi_s,Schi_a,Schi_d,Hypoma_o,Hypoma_s,Hypoma_a,Hypoma_d," _
                            & "Social_o,Social_s,Social_a,Social_d,TotalResult_d,Mani_o,Mani_s,Mani_a,Mani_d,Depend_o,Depend_s,Depend_a,Depend_d,Domi_o,Domi_s,Domi_a,Domi_d," _
                            & "Respon_o,Respon_s,Respon_a,Respon_d,Control_o,Control_s,Control_a,Control_d,Differ_o,Differ_a) " _
                            & " VALUES (" & tFacTA2(0, 0).ToString & ",'" & tDoctorIdeaA(0) _
                            & "'," & GetAssembleSQLvalue(5, tFacA2, tFacTA2, tAppraiseA, tDoctorIdeaA, 1, 13) _
                            & ",'" & tDoctorIdeaA(19) & "'," & GetAssembleSQLvalue(5, tFacA2, tFacTA2, tAppraiseA, tDoctorIdeaA, 14, 18) & "," _
                            & tFacTA2(19, 0).ToString & ",'" & tAppraiseA(19) & "')"

                Case 7
                    R_Out = objFactorScore.GetEpqFactorScore(vInfo, vAnswer, tFacTA2, tDoctorIdeaA)
                    ' Type 4 over rows 0 to 3 gives 12 values, 3 per row, matching the 12 columns.
                    ' Because tAppraiseA is never filled here, the texts come from tDoctorIdeaA(0)
                    ' to (3), unless tFacTA2 is left with a single row.
                    tVar = tVar & " [subEpq] (Jsz_o,Jsz_s,Jsz_d,Nwx_o,Nwx_s,Nwx_d,Sjz_o,Sjz_s,Sjz_d,Yscd_o,Yscd_s,Yscd_d) " _
                            & " VALUES (" & GetAssembleSQLvalue(4, tFacA2, tFacTA2, tAppraiseA, tDoctorIdeaA, 0, 3) & ")"

                Case 8
                    '儿童版
                    R_Out = objFactorScore.GetXepqFactorScore(vInfo, vAnswer, tFacTA2)
                    ' Type 3 writes only columns 0 and 1 of rows 0 to 3, giving 8 numbers with no
                    ' text. That matches the _o and _s pairs of four factors.
                    tVar = tVar & " [subXEpq] (Jsz_o,Jsz_s,Nwx_o,Nwx_s,Sjz_o,Sjz_s,Yscd_o,Yscd_s) " _
                            & " VALUES (" & GetAssembleSQLvalue(3, tFacA2, tFacTA2, tAppraiseA, tDoctorIdeaA, 0, 3) & ")"

                Case 9
                    '个性偏好调查表
                    R_Out = objFactorScore.GetEppsFactorScore(vInfo, vAnswer, tFacTA1, tDoctorIdeaA)
                    ' TransArrayTwo replaces tFacTA2 with a Single copy of tFacTA1. Rows 0 to 14
                    ' give 45 values. Row 15 is read straight from the integer array, with its
                    ' text in tDoctorIdeaA(15). tAppraiseA still has upper bound 0 here, so type 4
                    ' uses tDoctorIdeaA whenever the score array has more than one row.
                    tVar = tVar & " [subEpps] (Cjy_o,Cjy_s,Cjy_d,Cby_o,Cby_s,Cby_d,Cxx_o,Cxx_s,Cxx_d,Bxy_o,Bxy_s,Bxy_d,Zzx_o,Zzx_s,Zzx_d," _
                            & "Qjx_o,Qjx_s,Qjx_d,Tjy_o,Tjy_s,Tjy_d,Qzx_o,Qzx_s,Qzx_d,Zpx_o,Zpx_s,Zpx_d,Qbx_o,Qbx_s,Qbx_d," _
                            & "Csx_o,Csx_s,Csx_d,Byx_o,Byx_s,Byx_d,Jyx_o,Jyx_s,Jyx_d,Xa_o,Xa_s,Xa_d,Gjx_o,Gjx_s,Gjx_d,Yzx_o,Yzx_d) " _
                            & " VALUES (" & GetAssembleSQLvalue(4, tFacA2, TransArrayTwo(tFacTA1, tFacTA2), tAppraiseA, tDoctorIdeaA, 0, 14) & "," _
                            & tFacTA1(15, 0).ToString & ",'" & tDoctorIdeaA(15) & "')"

                Case 10
                    '气质量表
                    R_Out = objFactorScore.GetQizhiFactorScore(vInfo, vAnswer, tFacA1, tAppraiseA, tDoctorIdeaA)
                    ' Type 2 writes one number and then two quoted texts per row. Rows 0 to 3 give
                    ' 12 values, so tAppraiseA and tDoctorIdeaA must both hold at least four
                    ' elements after scoring.
                    tVar = tVar & " [subQizhi] (Dzz_o,Dzz_a,Dzz_d,Dxz_o,Dxz_a,Dxz_d,Nyz_o,Nyz_a,Nyz_d,Yyz_o,Yyz_a,Yyz_d) " _
                            & " VALUES (" & GetAssembleSQLvalue(2, TransArrayOne(tFacA1, tFacA2), tFacTA2, tAppraiseA, tDoctorIdeaA, 0, 3) & ")"

                Case 11
                    R_Out = objFactorScore.GetPhiFactorScore(vInfo, vAnswer, tFacTA2, tAppraiseA, tDoctorIdeaA)
                    ' Type 5 over rows 0 to 9 gives 10 × 4 = 40 values: column 0, column 1, the
                    ' appraisal text and the doctor text. tDoctorIdeaA(10) supplies the
                    ' forty-first column, Total_d, so tDoctorIdeaA must reach index 10.
                    tVar = tVar & " [subPhi] (Som_o,Som_s,Som_a,Som_d,Dep_o,Dep_s,Dep_a,Dep_d,Anx_o,Anx_s,Anx_a,Anx_d,Psd_o,Psd_s,Psd_a,Psd_d," _
                            & "Hyp_o,Hyp_s,Hyp_a,Hyp_d,Unr_o,Unr_s,Unr_a,Unr_d,Hma_o,Hma_s,Hma_a,Hma_d,Q_o,Q_s,Q_a,Q_d,Lie_o,Lie_s,Lie_a,Lie_d,F_o,F_s,F_a,F_d,Total_d) " _
                            & " VALUES (" & GetAssembleSQLvalue(5, tFacA2, tFacTA2, tAppraiseA, tDoctorIdeaA, 0, 9) & ",'" & tDoctorIdeaA(10) & "')"

                Case 12
                    '90症状自评量表
                    R_Out = objFactorScore.GetScl90FactorScore(vInfo, vAnswer, tFacTA2, tAppraiseA, tDoctorIdeaA)
                    ' Rows 0 to 4 contribute only column 0, covering the five summary columns.
                    ' Rows 5 to 13 give 9 × 4 = 36 values. Row 14, the Other factor, gives two
                    ' numbers and tAppraiseA(14), with no fourth value.
                    tVar = tVar & " [subScl90] (Total_o,Total_ave,Nst_o,Pst_o,Pst_ave,Som_o,Som_ave,Som_a,Som_d,Obs_o,Obs_ave,Obs_a,Obs_d,Int_o,Int_ave,Int_a,Int_d," _
                        & "Dep_o,Dep_ave,Dep_a,Dep_d,Anx_o,Anx_ave,Anx_a,Anx_d,Hos_o,Hos_ave,Hos_a,Hos_d,Pno_o,Pno_ave,Pno_a,Pno_d,Par_o,Par_ave,Par_a,Par_d," _
                        & "Psy_o,Psy_ave,Psy_a,Psy_d,Other_o,Other_ave,Other_a) " _
                        & " VALUES (" & tFacTA2(0, 0).ToString & "," & tFacTA2(1, 0).ToString & "," & tFacTA2(2, 0).ToString _
                            & "," & tFacTA2(3, 0).ToString & "," & tFacTA2(4, 0).ToString & "," & GetAssembleSQLvalue(5, tFacA2, tFacTA2, tAppraiseA, tDoctorIdeaA, 5, 13) _
                            & "," & tFacTA2(14, 0).ToString & "," & tFacTA2(14, 1).ToString & ",'" & tAppraiseA(14) & "')"

                Case 13
                    R_Out = objFactorScore.GetUpiFactorScore(vInfo, vAnswer, tFactor, tAppraiseA)
                    ' Total_o comes from tFactor. Type 7 then adds eight quoted texts,
                    ' tAppraiseA(0) to (7).
                    tVar = tVar & " [subUpi] (Total_o,Total_a1,Total_a2,Total_a3,Total_a4,Total_a5,Total_a6,Total_a7,Total_a8) " _
                                & " VALUES (" & tFactor & "," & GetAssembleSQLvalue(7, tFacA2, tFacTA2, tAppraiseA, tDoctorIdeaA, 0, 7) & ")"

                Case 14
                    R_Out = objFactorScore.GetGhqFactorScore(vInfo, vAnswer, tFacA1, tAppraiseA)
                    ' Type 1 over rows 0 to 4 gives 10 values. This scorer fills tAppraiseA. If
                    ' the scorer leaves tFacA1 and tAppraiseA with the same length, the texts come
                    ' from tAppraiseA. If the lengths differ, type 1 reads tDoctorIdeaA, which
                    ' this code never fills.
                    tVar = tVar & " [subGhq] (Sljk_o,Sljk_a,Jsxl_o,Jsxl_a,Shhd_o,Shhd_a,Shtd_o,Shtd_a,Total_o,Total_a) " _
                            & " VALUES (" & GetAssembleSQLvalue(1, TransArrayOne(tFacA1, tFacA2), tFacTA2, tAppraiseA, tDoctorIdeaA, 0, 4) & ")"

                Case 15, 16
                    R_Out = objFactorScore.GetCmiFactorScore(vInfo, vAnswer, tFacA1)
                    ' Codes 15 and 16 share subCmi. Type 0 over rows 0 to 19 writes 20 bare
                    ' numbers, one per listed column, so tFacA1 must hold at least 20 elements.
                    tVar = tVar & " [subCmi] (Total_o,MR_o,Yhe_o,Hxxt_o,Xxgxt_o,Xhxt_o,Jrgg_o,Pf_o,Sjxt_o,Szmn_o,Plg_o,Jwjk_o,Jwbs_o,Xg_o,Bsy_o,Yy_o,Jl_o,Mg_o,Fn_o,Jz_o) " _
                            & " VALUES (" & GetAssembleSQLvalue(0, TransArrayOne(tFacA1, tFacA2), tFacTA2, tAppraiseA, tDoctorIdeaA, 0, 19) & ")"


                Case 17
                    '抑郁自评量表 SDS
                    R_Out = objFactorScore.GetSdsFactorScore(vInfo, vAnswer, tFacTA2, tAppraise, tDoctorIdea)
                    ' Reads row 0 only, from both columns. The code needs tFacTA2 to have at least
                    ' two columns after scoring.
                    tVar = tVar & " [subSds] (Total_o,Total_s,Total_a,Total_d) " _
                            & " VALUES (" & tFacTA2(0, 0).ToString & "," & tFacTA2(0, 1).ToString & ",'" & tAppraise & "','" & tDoctorIdea & "')"

                Case 18
                    '汉密尔顿抑郁量表 
                    R_Out = objFactorScore.GetHamdFactorScore(vInfo, vAnswer, tFacA1, tAppraise, tDoctorIdea)
                    tVar = tVar & " [subHamd] (Total_o,Total_a,Total_d,Jl_o,Tz_o,Rsza_o,Rybh_o,Zz_o,Smza_o,Jwg_o,Qszz_o) " _
                            & " VALUES (" & tFacA1(0).ToString & ",'" & tAppraise & "','" & tDoctorIdea & "'," & GetAssembleSQLvalue(0, TransArrayOne(tFacA1, tFacA2), tFacTA2, tAppraiseA, tDoctorIdeaA, 1, 8) & ")"

                Case 19
                    '贝克抑郁量表 
                    R_Out = objFactorScore.GetBdiFactorScore(vInfo, vAnswer, tFactor, tAppraise, tDoctorIdea)
                    ' Writes the integer total bare, then the appraisal and doctor texts quoted.
                    ' Codes 20, 21, 23, 24, 28, 47, 48, 51, 57, 63 and 71 repeat this three-column
                    ' pattern with their own tables.
                    tVar = tVar & " [subBdi] (Total_o,Total_a,Total_d) " _
                            & " VALUES (" & tFactor.ToString & ",'" & tAppraise & "','" & tDoctorIdea & "')"

                Case 20
                    R_Out = objFactorScore.GetCesFactorScore(vInfo, vAnswer, tFactor, tAppraise, tDoctorIdea)
                    tVar = tVar & " [subCes] (Total_o,Total_a,Total_d) " _
                            & " VALUES (" & tFactor.ToString & ",'" & tAppraise & "','" & tDoctorIdea & "')"

                Case 21
                    R_Out = objFactorScore.GetNdiFactorScore(vInfo, vAnswer, tFactor, tAppraise, tDoctorIdea)
                    tVar = tVar & " [subNdi] (Total_o,Total_a,Total_d) " _
                            & " VALUES (" & tFactor.ToString & ",'" & tAppraise & "','" & tDoctorIdea & "')"

                Case 22
                    'Zung 焦虑自评量表 SAS
                    R_Out = objFactorScore.GetSasFactorScore(vInfo, vAnswer, tFacTA2, tAppraise, tDoctorIdea)
                    tVar = tVar & " [subSas] (Total_o,Total_s,Total_a,Total_d) " _
                            & " VALUES (" & tFacTA2(0, 0).ToString & "," & tFacTA2(0, 1).ToString & ",'" & tAppraise & "','" & tDoctorIdea & "')"

                Case 23
                    '状态焦虑量表
                    R_Out = objFactorScore.GetStai1FactorScore(vInfo, vAnswer, tFactor, tAppraise, tDoctorIdea)
                    tVar = tVar & " [subStai1] (Total_o,Total_a,Total_d) " _
                            & " VALUES (" & tFactor.ToString & ",'" & tAppraise & "','" & tDoctorIdea & "')"

                Case 24
                    '特质焦虑量表
                    R_Out = objFactorScore.GetStai2FactorScore(vInfo, vAnswer, tFactor, tAppraise, tDoctorIdea)
                    tVar = tVar & " [subStai2] (Total_o,Total_a,Total_d) " _
                            & " VALUES (" & tFactor.ToString & ",'" & tAppraise & "','" & tDoctorIdea & "')"

                Case 25
                    '汉密尔顿焦虑量表
                    R_Out = objFactorScore.GetHamaFactorScore(vInfo, vAnswer, tFacA1, tAppraise, tDoctorIdea)
                    ' Elements 0, 1 and 2 of tFacA1 are read directly, with element 0 as the total
                    ' placed before the two texts. Fewer than three elements raises an index error
                    ' that the Catch turns into an empty result.
                    tVar = tVar & " [subHama] (Total_o,Total_a,Total_d,Qth_o,Jsh_o) " _
                            & " VALUES (" & tFacA1(0).ToString & ",'" & tAppraise & "','" & tDoctorIdea & "'," & tFacA1(1).ToString & "," & tFacA1(2).ToString & ")"

                Case 26
                    '贝克焦虑量表
                    R_Out = objFactorScore.GetBaiFactorScore(vInfo, vAnswer, tFacTA2, tAppraise, tDoctorIdea)
                    tVar = tVar & " [subBai] (Total_o,Total_s,Total_a,Total_d) " _
                            & " VALUES (" & tFacTA2(0, 0).ToString & "," & tFacTA2(0, 1).ToString & ",'" & tAppraise & "','" & tDoctorIdea & "')"


                Case 27
                    R_Out = objFactorScore.GetLsasFactorScore(vInfo, vAnswer, tFacA1, tAppraise)
                    ' Element 2 is the total here, written after the two part scores in elements 0
                    ' and 1, followed by one quoted appraisal.
                    tVar = tVar & " [subLsas] (Hp_o,Hb_o,Total_o,Total_a) " _
                            & " VALUES (" & tFacA1(0).ToString & "," & tFacA1(1).ToString & "," & tFacA1(2).ToString & ",'" & tAppraise & "')"

                Case 28
                    R_Out = objFactorScore.GetFneFactorScore(vInfo, vAnswer, tFactor, tAppraise, tDoctorIdea)
                    tVar = tVar & " [subFne] (Total_o,Total_a,Total_d) " _
                            & " VALUES (" & tFactor.ToString & ",'" & tAppraise & "','" & tDoctorIdea & "')"

                Case 29
                    R_Out = objFactorScore.GetAskFactorScore(vInfo, vAnswer, tFacA2, tDoctorIdeaA)
                    ' tAppraiseA is never filled for this code. Its length of 1 therefore makes
                    ' type 1 take the texts from tDoctorIdeaA, unless tFacA2 also has a single
                    ' element.
                    tVar = tVar & " [subAsk] (Zbg_o,Zbg_d,Yyx_o,Yyx_d,Jl_o,Jl_d,Qbzt_o,Qbzt_d,Zzx_o,Zzx_d,Yxb_o,Yxb_d,Fzg_o,Fzg_d) " _
                        & " VALUES (" & GetAssembleSQLvalue(1, tFacA2, tFacTA2, tAppraiseA, tDoctorIdeaA, 0, 6) & ")"

                Case 30
                    R_Out = objFactorScore.GetSadFactorScore(vInfo, vAnswer, tFactor, tDoctorIdea)
                    ' Writes the integer total bare and then the doctor text quoted. Codes 40, 72,
                    ' 73 and 75 use the same two-column pattern.
                    tVar = tVar & " [subSad] (Total_o,Total_d) " _
                        & " VALUES (" & tFactor.ToString & ",'" & tDoctorIdea & "')"

                Case 31
                    R_Out = objFactorScore.GetEsliFactorScore(vInfo, vAnswer, tFacA1, tDoctorIdeaA)
                    ' This scorer fills only tDoctorIdeaA, so tAppraiseA keeps length 1. Type 1
                    ' over rows 0 to 3 therefore pairs each of 4 numbers with tDoctorIdeaA(i),
                    ' giving 8 values. The only exception is a tFacA1 of exactly one element.
                    tVar = tVar & " [subEsli] (Qxgl_o,Qxgl_d,Sjgl_o,Sjgl_d,Qxgd_o,Qxgd_d,Sjgd_o,Sjgd_d) " _
                        & " VALUES (" & GetAssembleSQLvalue(1, TransArrayOne(tFacA1, tFacA2), tFacTA2, tAppraiseA, tDoctorIdeaA, 0, 3) & ")"


                Case 32
                    R_Out = objFactorScore.GetHadsFactorScore(vInfo, vAnswer, tFacA1, tAppraiseA)
                    ' Reads elements 0 and 1 of both arrays directly, each number followed by its
                    ' own appraisal. Element 2, the total, goes last without any text.
                    tVar = tVar & " [subHads] (Jl_o,Jl_a,Yy_o,Yy_a,Total_o) " _
                            & " VALUES (" & tFacA1(0).ToString & ",'" & tAppraiseA(0) & "'," & tFacA1(1).ToString & ",'" & tAppraiseA(1) & "'," & tFacA1(2).ToString & ")"

                Case 33
                    R_Out = objFactorScore.GetCprsFactorScore(vInfo, vAnswer, tFacA1)
                    tVar = tVar & " [subCprs] (Total_o,Jsfl_o,Yyz_o) " _
                        & " VALUES (" & tFacA1(0).ToString & "," & tFacA1(1).ToString & "," & tFacA1(2).ToString & ")"

                Case 34
                    R_Out = objFactorScore.GetBprsFactorScore(vInfo, vAnswer, tFacTA2, tAppraiseA)
                    ' Row 0 column 0 is written as Total_o. Type 4 over rows 1 to 5 then adds 5 ×
                    ' 3 = 15 values, for 16 columns. Which text array is used depends on whether
                    ' tFacTA2's row bound equals tAppraiseA's after scoring.
                    tVar = tVar & " [subBprs] (Total_o,Jlyy_o,Jlyy_ave,Jlyy_a,Qfhl_o,Qfhl_ave,Qfhl_a,Swza_o,Swza_ave,Swza_a,Jhx_o,Jhx_ave,Jhx_a,Ddcy_o,Ddcy_ave,Ddcy_a) " _
                        & " VALUES (" & tFacTA2(0, 0).ToString & "," & GetAssembleSQLvalue(4, tFacA2, tFacTA2, tAppraiseA, tDoctorIdeaA, 1, 5) & ")"


                Case 35
                    R_Out = objFactorScore.GetBrmsFactorScore(vInfo, vAnswer, tFacA1, tAppraise, tDoctorIdea)
                    tVar = tVar & " [subBrms] (Total_o,Total_a,Total_d,Hj_o,Wx_o) " _
                        & " VALUES (" & tFacA1(0).ToString & ",'" & tAppraise & "','" & tDoctorIdea & "'," & tFacA1(1).ToString _
                            & "," & tFacA1(2).ToString & ")"

                Case 36
                    R_Out = objFactorScore.GetSansFactorScore(vInfo, vAnswer, tFacA1, tAppraise, tDoctorIdea)
                    ' Element 0 and the doctor text come first. Type 0 over elements 1 to 6 gives
                    ' the six sub-scores Flb_o to Zyza_o, and tAppraise closes the list as Tcyx_a.
                    tVar = tVar & " [subSans] (Total_o,Total_d,Flb_o,Qxpd_o,Swpf_o,Yzqf_o,Xq_o,Zyza_o,Tcyx_a) " _
                        & " VALUES (" & tFacA1(0).ToString & ",'" & tDoctorIdea & "'," _
                            & GetAssembleSQLvalue(0, TransArrayOne(tFacA1, tFacA2), tFacTA2, tAppraiseA, tDoctorIdeaA, 1, 6) & _
                            ",'" & tAppraise & "')"

                Case 37
                    R_Out = objFactorScore.GetSapsFactorScore(vInfo, vAnswer, tFacA1, tAppraise, tDoctorIdea)
                    ' This follows the same order as code 36, but type 0 covers elements 1 to 5,
                    ' giving five sub-scores before the closing appraisal.
                    tVar = tVar & " [subSaps] (Total_o,Total_d,Flb_o,Hj_o,Wx_o,Gyxw_o,Yxsw_o,Tcyx_a) " _
                        & " VALUES (" & tFacA1(0).ToString & ",'" & tDoctorIdea & "'," _
                            & GetAssembleSQLvalue(0, TransArrayOne(tFacA1, tFacA2), tFacTA2, tAppraiseA, tDoctorIdeaA, 1, 5) & _
                            ",'" & tAppraise & "')"

                Case 38
                    R_Out = objFactorScore.GetTessFactorScore(vInfo, vAnswer, tFacTA2, tAppraiseA)
                    ' Type 6 writes all four columns of rows 0 to 6, giving 7 × 4 = 28 numbers.
                    ' tAppraiseA(0) to (3) then fill the four text columns, 32 in all. tFacTA2
                    ' needs at least four columns and seven rows.
                    tVar = tVar & " [subTess] (Xwdx_yz_o,Xwdx_yz_ave,Xwdx_cl_o,Xwdx_cl_ave,Hyyc_yz_o,Hyyc_yz_ave,Hyyc_cl_o,Hyyc_cl_ave,Sjx_yz_o,Sjx_yz_ave," _
                        & "Sjx_cl_o,Sjx_cl_ave,Zwsj_yz_o,Zwsj_yz_ave,Zwsj_cl_o,Zwsj_cl_ave,Xxg_yz_o,Xxg_yz_ave,Xxg_cl_o,Xxg_cl_ave," _
                        & "Other_yz_o,Other_yz_ave,Other_cl_o,Other_cl_ave,Total_yz_o,Total_yz_ave,Total_cl_o,Total_cl_ave,Answer34_a,Answer35_a,Yzcd_a,Tkcd_a) " _
                        & " VALUES (" & GetAssembleSQLvalue(6, tFacA2, tFacTA2, tAppraiseA, tDoctorIdeaA, 0, 6) _
                            & ",'" & tAppraiseA(0) & "','" & tAppraiseA(1) & "','" & tAppraiseA(2) & "','" & tAppraiseA(3) & "')"

                Case 39
                    R_Out = objFactorScore.GetSersFactorScore(vInfo, vAnswer, tFactor, tAppraiseA, tDoctorIdea)
                    ' Type 7 writes tAppraiseA(0) to (13) as 14 quoted texts. The integer total
                    ' and the doctor text follow, 16 columns in all.
                    tVar = tVar & " [subSers] (Stpj_a,Tt_a,Smza_a,Ty_a,Zlxxt_a,Xj_a,Zc_a,Ch_a,Kg_a,Bm_a,Pnza_a,Ss_a,Xgnza_a,Qtzz_a,Total_o,Total_d) " _
                        & " VALUES (" & GetAssembleSQLvalue(7, tFacA2, tFacTA2, tAppraiseA, tDoctorIdeaA, 0, 13) _
                            & "," & tFactor.ToString & ",'" & tDoctorIdea & "')"

                Case 40
                    R_Out = objFactorScore.GetResesFactorScore(vInfo, vAnswer, tFactor, tDoctorIdea)
                    tVar = tVar & " [subReses] (Total_o,Total_d) " _
                        & " VALUES (" & tFactor.ToString & ",'" & tDoctorIdea & "')"

                Case 41
                    ' ADL
                    R_Out = objFactorScore.GetAdlFactorScore(vInfo, vAnswer, tFacA1, tAppraise)
                    ' Element 0 is the total and is followed by its appraisal. Elements 1 and 2
                    ' follow as the two part scores.
                    tVar = tVar & " [subAdl] (Total_o,Total_a,Qtsh_o,Gjx_o) " _
                        & " VALUES (" & tFacA1(0).ToString & ",'" & tAppraise & "'," & tFacA1(1).ToString _
                            & "," & tFacA1(2).ToString & ")"

                Case 42
                    R_Out = objFactorScore.GetSdssFactorScore(vInfo, vAnswer, tFactor, tAppraiseA)
                    ' The total comes from tFactor. Type 7 then adds tAppraiseA(0) to (10), 11
                    ' quoted texts that run from Total_a through Zrx_a.
                    tVar = tVar & " [subSdss] (Total_o,Total_a,Zyhgz_a,Hyzn_a,Fmzn_a,Shx_a,Jtw_a,Jtn_a,Jtzn_a,Grsh_a,Dwj_a,Zrx_a) " _
                        & " VALUES (" & tFactor.ToString _
                            & "," & GetAssembleSQLvalue(7, tFacA2, tFacTA2, tAppraiseA, tDoctorIdeaA, 0, 10) & ")"

                Case 43
                    ' 耶鲁布朗强迫症状量表
                    R_Out = objFactorScore.GetYaleBrownFactorScore(vInfo, vAnswer, tFacA1, tDoctorIdea)
                    ' The two part scores in elements 0 and 1 come before the total in element 2,
                    ' then the doctor text.
                    tVar = tVar & " [subYaleBrown] (Qpsw_o,Qpxw_o,Total_o,Total_d) " _
                        & " VALUES (" & tFacA1(0).ToString & "," & tFacA1(1).ToString & "," & tFacA1(2).ToString & ",'" & tDoctorIdea & "')"

                Case 44
                    R_Out = objFactorScore.GetNosieFactorScore(vInfo, vAnswer, tFacA1)
                    ' Type 0 over elements 0 to 9 gives 10 bare numbers. The last element lands in
                    ' Total_o, so the total is stored after the nine sub-scores.
                    tVar = tVar & " [subNosie] (Shnl_o,Shxq_o,Grzj_o,Jn_o,Ch_o,Yy_o,Jsbbx_o,Zjjys_o,Zxjys_o,Total_o) " _
                        & " VALUES (" & GetAssembleSQLvalue(0, TransArrayOne(tFacA1, tFacA2), tFacTA2, tAppraiseA, tDoctorIdeaA, 0, 9) & ")"

                Case 45
                    R_Out = objFactorScore.GetMastFactorScore(vInfo, vAnswer, tFactor, tAppraise)
                    tVar = tVar & " [subMast] (Total_o,Total_a) " _
                        & " VALUES (" & tFactor.ToString & ",'" & tAppraise & "')"

                Case 46
                    R_Out = objFactorScore.GetScapFactorScore(vInfo, vAnswer, tFacA1)
                    ' Writes just two integers, elements 0 and 1, with no text.
                    tVar = tVar & " [subScap] (Total_o,TotalImpress_o) " _
                        & " VALUES (" & tFacA1(0).ToString & "," & tFacA1(1).ToString & ")"

                Case 47
                    ' 老年人抑郁量表
                    R_Out = objFactorScore.GetGdsFactorScore(vInfo, vAnswer, tFactor, tAppraise, tDoctorIdea)
                    tVar = tVar & " [subGds] (Total_o,Total_a,Total_d) " _
                        & " VALUES (" & tFactor.ToString & ",'" & tAppraise & "','" & tDoctorIdea & "')"

                Case 48
                    R_Out = objFactorScore.GetBssdFactorScore(vInfo, vAnswer, tFactor, tAppraise, tDoctorIdea)
                    tVar = tVar & " [subBssd] (Total_o,Total_a,Total_d) " _
                        & " VALUES (" & tFactor.ToString & ",'" & tAppraise & "','" & tDoctorIdea & "')"

                Case 49
                    R_Out = objFactorScore.GetHisFactorScore(vInfo, vAnswer, tFacA1, tAppraise, tDoctorIdea)
                    ' Element 0 is followed by its two texts. Element 1 goes last, on its own.
                    tVar = tVar & " [subHis] (Hach_o,Hach_a,Hach_d,Rosen_o) " _
                        & " VALUES (" & tFacA1(0).ToString & ",'" & tAppraise & "','" & tDoctorIdea & "'," & tFacA1(1).ToString & ")"

                Case 50
                    R_Out = objFactorScore.GetHdsFactorScore(vInfo, vAnswer, tFactor, tAppraise)
                    tVar = tVar & " [subHds] (Total_o,Total_a) " _
                        & " VALUES (" & tFactor.ToString & ",'" & tAppraise & "')"

                Case 51
                    'mmse 小型精神状态检查表
                    R_Out = objFactorScore.GetMmseFactorScore(vInfo, vAnswer, tFactor, tAppraise, tDoctorIdea)
                    tVar = tVar & " [subMmse] (Total_o,Total_a,Total_d) " _
                        & " VALUES (" & tFactor.ToString & ",'" & tAppraise & "','" & tDoctorIdea & "')"

                ' Elements 0 to 3 are written bare. Type 1 over rows 4 to 12 then adds 9 × 2 = 18
                ' values for Factor1 to Factor9. tAppraiseA keeps length 1, so the texts come from
                ' tDoctorIdeaA(4) to (12). This requires tDoctorIdeaA to reach index 12, because
                ' the index follows the score row.
                Case 52 To 55
                    '儿童行为量表
                    R_Out = objFactorScore.GetCbclFactorScore(vInfo, vAnswer, tFacA2, tDoctorIdeaA)
                    ' Codes 52 to 55 share subCbcl.
                    tVar = tVar & " [subCbcl] (Total_o,Hdnl_o,Sjnl_o,Xxnl_o,Factor1_o,Factor1_d,Factor2_o,Factor2_d,Factor3_o,Factor3_d," _
                                        & "Factor4_o,Factor4_d,Factor5_o,Factor5_d,Factor6_o,Factor6_d,Factor7_o,Factor7_d,Factor8_o,Factor8_d,Factor9_o,Factor9_d) " _
                            & " VALUES (" & tFacA2(0).ToString & "," & tFacA2(1).ToString & "," & tFacA2(2).ToString & "," & tFacA2(3).ToString _
                            & "," & GetAssembleSQLvalue(1, tFacA2, tFacTA2, tAppraiseA, tDoctorIdeaA, 4, 12) & ")"

                Case 56
                    'Connor儿童行为量表
                    R_Out = objFactorScore.GetConnFactorScore(vInfo, vAnswer, tFacA2, tDoctorIdeaA)
                    ' Type 1 over rows 0 to 5 gives 12 values, an average and a text for each
                    ' factor. The texts come from tDoctorIdeaA because tAppraiseA is left at
                    ' length 1.
                    tVar = tVar & " [subConn] (Pxwt_ave,Pxwt_d,Xxwt_ave,Xxwt_d,Xsza_ave,Xsza_d,Cddd_ave,Cddd_d,Jl_ave,Jl_d,Ddzs_ave,Ddzs_d) " _
                                & " VALUES (" & GetAssembleSQLvalue(1, tFacA2, tFacTA2, tAppraiseA, tDoctorIdeaA, 0, 5) & ")"

                Case 57
                    R_Out = objFactorScore.GetPeiFactorScore(vInfo, vAnswer, tFactor, tAppraise, tDoctorIdea)
                    tVar = tVar & " [subPei] (Total_o,Total_a,Total_d) " _
                        & " VALUES (" & tFactor.ToString & ",'" & tAppraise & "','" & tDoctorIdea & "')"

                Case 58
                    R_Out = objFactorScore.GetAFactorScore(vInfo, vAnswer, tFacA1, tAppraiseA, tDoctorIdeaA)
                    ' Type 2 over rows 0 to 3 gives 12 values: a number, an appraisal and a doctor
                    ' text for each row. All three arrays must reach index 3.
                    tVar = tVar & " [subA] (Sjcm_o,Sjcm_a,Sjcm_d,Zqhs_o,Zqhs_a,Zqhs_d,Lie_o,Lie_a,Lie_d,Total_o,Total_a,Total_d) " _
                        & " VALUES (" & GetAssembleSQLvalue(2, TransArrayOne(tFacA1, tFacA2), tFacTA2, tAppraiseA, tDoctorIdeaA, 0, 3) & ")"

                Case 59
                    R_Out = objFactorScore.GetFs14FactorScore(vInfo, vAnswer, tFacA1)
                    tVar = tVar & " [subFs14] (Qtpl_o,Nlpl_o,Total_o) " _
                        & " VALUES (" & tFacA1(0).ToString & "," & tFacA1(1).ToString & "," & tFacA1(2).ToString & ")"

                Case 60
                    '匹兹堡睡眠质量指数PSQI
                    R_Out = objFactorScore.GetPsqiFactorScore(vInfo, vAnswer, tFacTA2, tAppraiseA)
                    ' Column 1 of each row is written, never column 0. Row 7 contributes only its
                    ' text tAppraiseA(7), for Yxsm_a, so the value count stays at 17 to match the
                    ' columns.
                    tVar = tVar & " [subPsqi] (Zgsmzl_s,Zgsmzl_a,Smqfq_s,Smqfq_a,Smcxx_s,Smcxx_a,Xgxsm_s,Xgxsm_a,Smwl_s,Smwl_a,Sysmyw_s,Sysmyw_a," _
                        & "Btgnwl_s,Btgnwl_a,Yxsm_a,Smzlzs_s,Smzlzs_a) " _
                        & " VALUES (" & tFacTA2(0, 1).ToString & ",'" & tAppraiseA(0) & "'," & tFacTA2(1, 1).ToString & ",'" & tAppraiseA(1) _
                        & "'," & tFacTA2(2, 1).ToString & ",'" & tAppraiseA(2) & "'," & tFacTA2(3, 1).ToString & ",'" & tAppraiseA(3) _
                        & "'," & tFacTA2(4, 1).ToString & ",'" & tAppraiseA(4) & "'," & tFacTA2(5, 1).ToString & ",'" & tAppraiseA(5) _
                        & "'," & tFacTA2(6, 1).ToString & ",'" & tAppraiseA(6) & "','" & tAppraiseA(7) _
                        & "'," & tFacTA2(8, 1).ToString & ",'" & tAppraiseA(8) & "')"

                Case 61
                    R_Out = objFactorScore.GetUclaFactorScore(vInfo, vAnswer, tFacTA2, tDoctorIdea)
                    ' Row 0, columns 0 and 1, then the doctor text, giving three values.
                    tVar = tVar & " [subUcla] (Total_o,Total_s,Total_d) " _
                        & " VALUES (" & tFacTA2(0, 0).ToString & "," & tFacTA2(0, 1).ToString & ",'" & tDoctorIdea & "')"

                Case 62
                    ' The scorer is called with no arguments and its result is not kept. Clearing
                    ' tVar makes this method return an empty string for code 62.
                    objFactorScore.GetSmdcFactorScore()
                    tVar = ""

                Case 63
                    R_Out = objFactorScore.GetAsssmFactorScore(vInfo, vAnswer, tFactor, tAppraise, tDoctorIdea)
                    tVar = tVar & " [subAsssm] (Total_o,Total_a,Total_d) " _
                                & " VALUES (" & tFactor.ToString & ",'" & tAppraise & "','" & tDoctorIdea & "')"

                Case 64
                    R_Out = objFactorScore.GetDsqFactorScore(vInfo, vAnswer, tFacTA2, tAppraise, tDoctorIdeaA)
                    ' Type 4 over rows 0 to 3 gives 12 values. The scalar tAppraise then fills
                    ' Ztcfy_a. tAppraiseA is not passed to the scorer, so its upper bound stays 0.
                    tVar = tVar & " [subDsq] (Bcsfy_o,Bcsfy_ave,Bcsfy_d,Csjz_o,Csjz_ave,Csjz_d,Zjxfy_o,Zjxfy_ave,Zjxfy_d,Ysjz_o,Ysjz_ave,Ysjz_d,Ztcfy_a) " _
                        & " VALUES (" & GetAssembleSQLvalue(4, tFacA2, tFacTA2, tAppraiseA, tDoctorIdeaA, 0, 3) & ",'" & tAppraise & "')"

                Case 65
                    R_Out = objFactorScore.GetYffsFactorScore(vInfo, vAnswer, tFacTA2)
                    ' Type 3 over rows 0 to 5 gives 12 numbers, the two columns of each of six
                    ' rows, matching the _t and _v pairs.
                    tVar = tVar & " [subYffs] (Jjwt_t,Jjwt_v,Hlh_t,Hlh_v,Zz_t,Zz_v,Qz_t,Qz_v,Hx_t,Hx_v,Tb_t,Tb_v) " _
                            & " VALUES (" & GetAssembleSQLvalue(3, tFacA2, tFacTA2, tAppraiseA, tDoctorIdeaA, 0, 5) & ")"

                Case 66
                    '《生活事件量表》(life event scale,LES)
                    R_Out = objFactorScore.GetLesFactorScore(vInfo, vAnswer, tFacTA2)
                    ' Type 3 over rows 0 to 11 gives 24 numbers, paired as the _f and _i columns
                    ' of twelve rows.
                    tVar = tVar & " [subLes] (Fxsj_f,Fxsj_i,Exsj_f,Exsj_i,Zxsj_f,Zxsj_i,Total_f,Total_i,Xx_f,Xx_i,Hy_f,Hy_i,Jk_f,Jk_i,Jt_f,Jt_i," _
                                        & "Gzyjj_f,Gzyjj_i,Rjgx_f,Rjgx_i,Hjwt_f,Hjwt_i,Flyzz_f,Flyzz_i) " _
                        & " VALUES (" & GetAssembleSQLvalue(3, tFacA2, tFacTA2, tAppraiseA, tDoctorIdeaA, 0, 11) & ")"

                Case 67
                    R_Out = objFactorScore.GetIssiFactorScore(vInfo, vAnswer, tFacA1, tDoctorIdeaA)
                    ' Type 1 over rows 0 to 2 gives 6 values, with texts from tDoctorIdeaA.
                    ' Element 3 of tFacA1 is read directly for Total_o, so the scorer must leave
                    ' at least four elements.
                    tVar = tVar & " [subIssi] (Kgzc_o,Kgzc_d,Zgzc_o,Zgzc_d,Zclyd_o,Zclyd_d,Total_o) " _
                        & " VALUES (" & GetAssembleSQLvalue(1, TransArrayOne(tFacA1, tFacA2), tFacTA2, tAppraiseA, tDoctorIdeaA, 0, 2) _
                            & "," & tFacA1(3).ToString & ")"

                Case 68
                    R_Out = objFactorScore.GetJyydFactorScore(vInfo, vAnswer, tFacA1)
                    tVar = tVar & " [subJyyd] (Jjyd_o,Xjyd_o) " _
                        & " VALUES (" & tFacA1(0).ToString & "," & tFacA1(1).ToString & ")"

                Case 69
                    R_Out = objFactorScore.GetFesFactorScore(vInfo, vAnswer, tFacA1, tDoctorIdeaA)
                    ' Type 1 over rows 0 to 9 gives 20 values, each number paired with
                    ' tDoctorIdeaA(i), since this scorer leaves tAppraiseA at length 1.
                    tVar = tVar & " [subFes] (Qmd_o,Qmd_d,Qgbd_o,Qgbd_d,Mdx_o,Mdx_d,Dlx_o,Dlx_d,Cgx_o,Cgx_d," _
                        & "Zsx_o,Zsx_d,Ylx_o,Ylx_d,Ddzjg_o,Ddzjg_d,Zzx_o,Zzx_d,Kzx_o,Kzx_d) " _
                        & " VALUES (" & GetAssembleSQLvalue(1, TransArrayOne(tFacA1, tFacA2), tFacTA2, tAppraiseA, tDoctorIdeaA, 0, 9) & ")"
                Case 70
                    'Olson家庭功能量表
                    R_Out = objFactorScore.GetOlsonFactorScore(vInfo, vAnswer, tFacTA2, tDoctorIdeaA)
                    ' Row 0 column 0 is the overall total. Type 4 over rows 1 to 12 adds 12 × 3 =
                    ' 36 values, for 37 columns in all.
                    tVar = tVar & " [subOlson] (Total_o,Gflxh_o,Gflxh_s,Gflxh_d,Hymyd_o,Hymyd_s,Hymyd_d,Xgxrx_o,Xgxrx_s,Xgxrx_d,Fqjl_o,Fqjl_s,Fqjl_d," _
                                    & "Jjct_o,Jjct_s,Jjct_d,Jjap_o,Jjap_s,Jjap_d,Yyhd_o,Yyhd_s,Yyhd_d,Xsh_o,Xsh_s,Xsh_d,Znhhy_o,Znhhy_s,Znhhy_d,Yqygx_o,Yqygx_s,Yqygx_d," _
                                    & "Jspdx_o,Jspdx_s,Jspdx_d,Xyyzx_o,Xyyzx_s,Xyyzx_d) " _
                            & " VALUES (" & tFacTA2(0, 0).ToString & "," _
                            & GetAssembleSQLvalue(4, tFacA2, tFacTA2, tAppraiseA, tDoctorIdeaA, 1, 12) & ")"

                Case 71
                    R_Out = objFactorScore.GetLsrFactorScore(vInfo, vAnswer, tFactor, tAppraise, tDoctorIdea)
                    tVar = tVar & " [subLsr] (Total_o,Total_a,Total_d) " _
                        & " VALUES (" & tFactor.ToString & ",'" & tAppraise & "','" & tDoctorIdea & "')"

                Case 72
                    R_Out = objFactorScore.GetLsiaFactorScore(vInfo, vAnswer, tFactor, tDoctorIdea)
                    tVar = tVar & " [subLsia] (Total_o,Total_d) " _
                        & " VALUES (" & tFactor.ToString & ",'" & tDoctorIdea & "')"

                Case 73
                    R_Out = objFactorScore.GetLsibFactorScore(vInfo, vAnswer, tFactor, tDoctorIdea)
                    tVar = tVar & " [subLsib] (Total_o,Total_d) " _
                        & " VALUES (" & tFactor.ToString & ",'" & tDoctorIdea & "')"

                Case 74
                    R_Out = objFactorScore.GetMotionFactorScore(vInfo, vAnswer, tFacA1, tDoctorIdea)
                    tVar = tVar & " [subMotion] (Zxqg_o,Fxqg_o,Qgph_o,Qgph_d) " _
                        & " VALUES (" & tFacA1(0).ToString & "," & tFacA1(1).ToString & "," & tFacA1(2).ToString & ",'" & tDoctorIdea & "')"

                Case 75
                    R_Out = objFactorScore.GetGwbFactorScore(vInfo, vAnswer, tFactor, tDoctorIdea)
                    tVar = tVar & " [subGwb] (Total_o,Total_d) " _
                        & " VALUES (" & tFactor.ToString & ",'" & tDoctorIdea & "')"

                Case 76
                    '健康状态量表
                    R_Out = objFactorScore.GetHsqFactorScore(vInfo, vAnswer, tFacTA2, tAppraise)
                    ' Type 3 over rows 0 to 7 gives 16 numbers. The single appraisal text follows
                    ' as Jkbh_a.
                    tVar = tVar & " [subHsq] (Sljn_o,Sljn_s,Slzn_o,Slzn_s,Qttt_o,Qttt_s,Ybjkzk_o,Ybjkzk_s,Jl_o,Jl_s,Shgn_o,Shgn_s,Qgzn_o," _
                        & "Qgzn_s,Jsjk_o,Jsjk_s,Jkbh_a) " _
                        & " VALUES (" & GetAssembleSQLvalue(3, tFacA2, tFacTA2, tAppraiseA, tDoctorIdeaA, 0, 7) & ",'" & tAppraise & "')"


                Case 77
                    R_Out = objFactorScore.GetEdFactorScore(vInfo, vAnswer, tFactor, tAppraise)
                    tVar = tVar & " [subEd] (Total_o,Total_a) " _
                        & " VALUES (" & tFactor.ToString & ",'" & tAppraise & "')"

                Case 78
                    R_Out = objFactorScore.GetSpdallFactorScore(vInfo, vAnswer, tFactor, tAppraise)
                    tVar = tVar & " [subSpdall] (Total_o,Total_a) " _
                        & " VALUES (" & tFactor.ToString & ",'" & tAppraise & "')"

                Case 79
                    R_Out = objFactorScore.GetSpdmFactorScore(vInfo, vAnswer, tFacTA2, tAppraise)
                    ' This shares its layout with code 80: 16 numbers from type 3 over rows 0 to
                    ' 7, then one appraisal. Only the table and a few column names differ.
                    tVar = tVar & " [subSpdm] (Pl_o,Pl_s,Wjl_o,Wjl_s,Nxbmz_o,Nxbmz_s,Nxhb_o,Nxhb_s,Nxwxg_o,Nxwxg_s,Yw_o," _
                        & "Yw_s,Zx_o,Zx_s,Total_o,Total_s,Total_a) " _
                        & " VALUES (" & GetAssembleSQLvalue(3, tFacA2, tFacTA2, tAppraiseA, tDoctorIdeaA, 0, 7) & ",'" & tAppraise & "')"

                Case 80
                    R_Out = objFactorScore.GetSpdfFactorScore(vInfo, vAnswer, tFacTA2, tAppraise)
                    tVar = tVar & " [subSpdf] (Pl_o,Pl_s,Wjl_o,Wjl_s,Nxbmz_o,Nxbmz_s,Nxhb_o,Nxhb_s,Nxwxg_o,Nxwxg_s,Ydjl_o," _
                        & "Ydjl_s,Qfxkl_o,Qfxkl_s,Total_o,Total_s,Total_a) " _
                        & " VALUES (" & GetAssembleSQLvalue(3, tFacA2, tFacTA2, tAppraiseA, tDoctorIdeaA, 0, 7) & ",'" & tAppraise & "')"

                Case 81
                    'WHOQOL—100 量表
                    R_Out = objFactorScore.GetWhoqolFactorScore(vInfo, vAnswer, tFacTA2)
                    ' Type 3 over rows 0 to 29 gives 60 numbers, the _o and _s values of thirty
                    ' rows. The last row holds the total.
                    tVar = tVar & " [subWhoqol] (Physiology_o,Physiology_s,Pain_o,Pain_s,Energy_o,Energy_s,Sleep_o,Sleep_s," _
                        & "Psychology_o,Psychology_s,Feel_o,Feel_s,Think_o,Think_s,Esteem_o,Esteem_s," _
                        & "Body_o,Body_s,Neg_o,Neg_s,Independence_o,Independence_s,Mobile_o,Mobile_s,Active_o,Active_s,Medic_o,Medic_s," _
                        & "Work_o,Work_s,Society_o,Society_s,Rela_o,Rela_s,Supp_o,Supp_s,Sex_o,Sex_s,Environment_o,Environment_s," _
                        & "Safe_o,Safe_s,Home_o,Home_s,Fina_o,Fina_s,Serve_o,Serve_s,Info_o,Info_s,Leisure_o,Leisure_s," _
                        & "Envi_o,Envi_s,Traffic_o,Traffic_s,Spirit_o,Spirit_s,Total_o,Total_s) " _
                        & " VALUES (" & GetAssembleSQLvalue(3, tFacA2, tFacTA2, tAppraiseA, tDoctorIdeaA, 0, 29) & ")"

                Case 82
                    R_Out = objFactorScore.GetMunshFactorScore(vInfo, vAnswer, tFacA1, tDoctorIdea)
                    ' Rows 0 to 4 give five numbers, followed by the quoted tDoctorIdea.
                    tVar = tVar & " [subMunsh] (Zxqg_o,Fxqg_o,Ybzxty_o,Ybfxty_o,Total_o,Total_d) " _
                        & " VALUES (" & GetAssembleSQLvalue(0, TransArrayOne(tFacA1, tFacA2), tFacTA2, tAppraiseA, tDoctorIdeaA, 0, 4) & ",'" & tDoctorIdea & "')"

            End Select
            ' Assigning to the function name sets the return value. This line is reached only if
            ' every Case step finished without throwing.
            GetTableContentSQLvalue = tVar
        Catch err As Exception
            ' Catches failures from the scorer call, from any index read past an array's end, and
            ' from the rethrow in GetAssembleSQLvalue. In that last case the user sees two message
            ' boxes in a row.
            MsgBox("量表的外围计分有误！", MsgBoxStyle.Exclamation, "错误 GetTableContentSQLvalue")
            ' An empty string is the only failure signal a caller receives. Code 62 also returns
            ' an empty string, so the two cases look the same to the caller.
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Joins one SQL value per element, from index vLower to vUpper inclusive, into a
    ''' comma-separated list. vType picks the layout: 0 gives vFacA; 1 gives vFacA plus one quoted
    ''' text; 2 gives vFacA plus vAppraiseA and vDoctorIdeaA texts; 3 gives vFacTA columns 0 and 1;
    ''' 4 gives columns 0 and 1 plus one quoted text; 5 gives columns 0 and 1 plus vAppraiseA and
    ''' vDoctorIdeaA; 6 gives columns 0 to 3; 7 gives only vAppraiseA, quoted. The caller's column
    ''' list must match this layout exactly. For example, type 5 over rows 1 to 13 yields 13 × 4 =
    ''' 52 values.
    ''' </summary>
    Private Function GetAssembleSQLvalue(ByVal vType As Integer, _
                                        ByRef vFacA() As Single, ByRef vFacTA(,) As Single, _
                                        ByRef vAppraiseA() As String, ByRef vDoctorIdeaA() As String, _
                                        ByVal vLower As Integer, ByVal vUpper As Integer) As String
        '将记录值集合起来成为一串，通过分隔符，进行插入数据库时的连接
        '根据vtype确定各个阵列元素的放置 0是vFacA值，1是vFacA,vAppraiseA值，2是vFacA与vAppraiseA和vDoctorIdeaA值
        '3是vFacTA值，4是vFacTA,vAppraiseA值，5是vFacTA与vAppraiseA和vDoctorIdeaA值,6是vFacTA所有四个条目的值，7是vAppraiseA的值的有引号的串
        '一次加入多个阵列元素，从vLower开始，到vUpper结束。
        Dim i As Integer
        ' Every branch appends a trailing comma after each element, and the final comma is removed
        ' once the Select finishes.
        Dim mvResult As String = ""
        Try
            ' Each layout reads index i from every array it uses. Any array shorter than vUpper +
            ' 1 raises an index error that the Catch reports and passes on.
            Select Case vType
                Case 0
                    For i = vLower To vUpper
                        ' Example: vFacA {12, 7, 30} with rows 0 to 2 builds "12,7,30,". The trim
                        ' then leaves "12,7,30".
                        mvResult = mvResult & vFacA(i).ToString & ","
                    Next i
                Case 1
                    ' The text array is chosen by length alone. If the score array and vAppraiseA
                    ' have the same length, vAppraiseA is used; otherwise vDoctorIdeaA is. A caller
                    ' that never filled tAppraiseA passes the one-element {""}, so any longer score
                    ' array falls through to vDoctorIdeaA. A score array of exactly one element
                    ' would pick vAppraiseA instead.
                    If vFacA.Length = vAppraiseA.Length Then
                        For i = vLower To vUpper
                            ' Each row yields a bare number followed by a quoted text. Example: 5
                            ' and "mild" give 5,'mild',. The text index is the same i, so
                            ' vAppraiseA must reach vUpper.
                            mvResult = mvResult & vFacA(i).ToString & ",'" & vAppraiseA(i) & "',"
                        Next i
                    Else
                        For i = vLower To vUpper
                            ' Here the texts come from vDoctorIdeaA at the same index as the
                            ' score. A caller that starts at row 4, as code 52 does, therefore
                            ' needs vDoctorIdeaA to hold entries 4 onward.
                            mvResult = mvResult & vFacA(i).ToString & ",'" & vDoctorIdeaA(i) & "',"
                        Next i
                    End If

                Case 2
                    For i = vLower To vUpper
                        ' Writes three values per row. Both text arrays must reach vUpper even
                        ' when one of them was never filled by the scorer.
                        mvResult = mvResult & vFacA(i).ToString & ",'" & vAppraiseA(i) & "','" & vDoctorIdeaA(i) & "',"
                    Next i
                Case 3
                    For i = vLower To vUpper
                        ' Reads only columns 0 and 1 and ignores any further columns. Example: row
                        ' {20, 55} becomes 20,55,.
                        mvResult = mvResult & vFacTA(i, 0).ToString & "," & vFacTA(i, 1).ToString & ","
                    Next i
                Case 4
                    ' This is the same choice as type 1, but it compares upper bounds: the first
                    ' dimension of vFacTA against vAppraiseA. A two-dimensional array whose row
                    ' count equals vAppraiseA's length takes the vAppraiseA branch.
                    If vFacTA.GetUpperBound(0) = vAppraiseA.GetUpperBound(0) Then
                        For i = vLower To vUpper
                            ' Writes three values per row: two numbers and one appraisal. Example:
                            ' row {8, 6.5} with appraisal "high" gives 8,6.5,'high',.
                            mvResult = mvResult & vFacTA(i, 0).ToString & "," & vFacTA(i, 1).ToString & ",'" & vAppraiseA(i) & "',"
                        Next i
                    Else
                        For i = vLower To vUpper
                            mvResult = mvResult & vFacTA(i, 0).ToString & "," & vFacTA(i, 1).ToString & ",'" & vDoctorIdeaA(i) & "',"
                        Next i
                    End If

                Case 5
                    For i = vLower To vUpper
                        ' Writes four values per row: column 0, column 1, the appraisal and the
                        ' doctor text. Thirteen rows therefore give 52 values.
                        mvResult = mvResult & vFacTA(i, 0).ToString & "," & vFacTA(i, 1).ToString & ",'" & vAppraiseA(i) & "','" & vDoctorIdeaA(i) & "',"
                    Next i
                Case 6
                    For i = vLower To vUpper
                        ' Needs vFacTA to have at least four columns, upper bound 3 or more in
                        ' dimension 1. Otherwise column 2 or 3 raises an index error.
                        mvResult = mvResult & vFacTA(i, 0).ToString & "," & vFacTA(i, 1).ToString & "," & vFacTA(i, 2).ToString & "," & vFacTA(i, 3).ToString & ","
                    Next i
                Case 7
                    For i = vLower To vUpper
                        ' Ignores both number arrays. Each element of vAppraiseA becomes a quoted
                        ' text, so callers add any numeric columns themselves.
                        mvResult = mvResult & "'" & vAppraiseA(i) & "',"
                    Next i
                Case Else
                    ' After this message the Select ends with mvResult still empty, so the
                    ' following trim throws.
                    MsgBox("参数有误！", MsgBoxStyle.Exclamation, "错误")
            End Select
            ' Every branch ends each element with a comma, and this line strips the last one. If
            ' nothing was appended, Substring(0, -1) throws. That happens when vLower > vUpper or
            ' when vType falls into Case Else. The Catch then shows a second message and passes
            ' the exception on.
            mvResult = mvResult.Substring(0, mvResult.Length - 1)
            Return mvResult
        Catch err As Exception
            ' Shows the exception's source and message. Throw without an argument keeps the
            ' original exception, so GetTableContentSQLvalue's Catch receives it unchanged.
            MsgBox(err.Source & " " & err.Message, MsgBoxStyle.Exclamation, "内部错误 clsFactorSave")
            ' An exception partway through a loop is passed on, so GetTableContentSQLvalue returns
            ' "" and no partial value list reaches its statement.
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Widens each Integer into a Single, which Option Strict allows without a cast. Because vSng
    ''' is ByRef and is redimensioned, the caller's own array variable is replaced, not just the
    ''' returned value. Example: vInt {3, 9, 14} leaves vSng as a new three-element array 3, 9, 14.
    ''' </summary>
    Private Function TransArrayOne(ByRef vInt() As Integer, ByRef vSng() As Single) As Single()
        '将整数阵列，转为单精度阵列
        ReDim vSng(vInt.GetUpperBound(0))
        Dim i As Integer
        ' Uses vInt's own bounds, so each source element is copied once into the same index.
        For i = vInt.GetLowerBound(0) To vInt.GetUpperBound(0)
            vSng(i) = vInt(i)
        Next i
        ' Returns the same array the caller's vSng now refers to. That lets it be used inline as
        ' an argument while also updating the caller's variable.
        Return vSng
    End Function


    ''' <summary>
    ''' This is the two-dimensional version of TransArrayOne. The ByRef vSngA is redimensioned to
    ''' vIntA's bounds in both dimensions and filled element by element. Example: a 16 by 2 integer
    ''' array produces a Single array with upper bounds 15 and 1 and the same values.
    ''' </summary>
    Private Function TransArrayTwo(ByRef vIntA(,) As Integer, ByRef vSngA(,) As Single) As Single(,)
        '将整数阵列，转为单精度阵列
        ReDim vSngA(vIntA.GetUpperBound(0), vIntA.GetUpperBound(1))
        Dim a, b As Integer
        For a = vIntA.GetLowerBound(0) To vIntA.GetUpperBound(0)
            For b = vIntA.GetLowerBound(1) To vIntA.GetUpperBound(1)
                ' The nested loops visit every row and column pair, so no element is left at the
                ' Single default of 0.
                vSngA(a, b) = vIntA(a, b)
            Next b
        Next a
        ' The caller's vSngA variable also refers to this new array. In code 9 that replaces the
        ' shared tFacTA2 local for the remainder of the statement.
        Return vSngA
    End Function

End Class
