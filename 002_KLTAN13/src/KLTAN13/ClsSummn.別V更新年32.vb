Imports KLTAN13.ModuleProc
Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class ClsSummn

    ''' <summary>
    ''' Totals the monthly 別表V rows for the current NENDO, TCD and HCD whose TUKI falls between gSYM
    ''' and gEYM, one total per 区分. It writes those totals onto the matching rows of 別表V年. The
    ''' select groups by NENDO, TCD, HCD and 区分, and each returned group drives one UPDATE keyed on
    ''' those same four values, so a group with no row in 別表V年 changes nothing. The filter values
    ''' come from the fields gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ and gﾈﾝﾄﾞ, which must be set before the
    ''' call. The function either returns True or throws.
    ''' </summary>
    Function 別V更新年32(ByVal gSYM As String, ByVal gEYM As String) As Boolean
        ' Declared outside the Try so the Finally block can dispose whatever reader was opened,
        ' and left as Nothing so that block can tell when the query never produced one.
        Dim ORd As OdbcDataReader = Nothing
        ' Stays False only on paths that throw, so a caller that gets a value back always gets
        ' True.
        Dim rtn01 As Boolean = False
        Dim Sql As String
        ' Rebuilt from scratch for every grouped row in the read loop.
        Dim sqlU = ""
        ' Each sum is aliased with a tb1_ prefix because the read loop looks values up by those
        ' alias names, so a column added here needs the same alias there.
        Sql = "select "
        Sql += " NENDO as tb1_NENDO"
        Sql += ",TCD   as tb1_TCD"
        Sql += ",HCD   as tb1_HCD"
        Sql += ",区分  as tb1_区分"
        ' The summed columns come in blocks of five whose fourth member (V_111, V_113, V_118A,
        ' V_304 and so on) feeds V_95A. V_52A to V_55A and V_57A to V_60A come in blocks of four
        ' with no such member.
        Sql += ", sum(V_3) as tb1_V_3" ' "V_3"
        Sql += ", sum(V_4) as tb1_V_4" ' "V_4"
        Sql += ", sum(V_5) as tb1_V_5" ' "V_5"
        Sql += ", sum(V_111) as tb1_V_111" ' "V_111"
        Sql += ", sum(V_6) as tb1_V_6" ' "V_6"
        Sql += ", sum(V_14) as tb1_V_14" ' "V_14"
        Sql += ", sum(V_15) as tb1_V_15" ' "V_15"
        Sql += ", sum(V_16) as tb1_V_16" ' "V_16"
        Sql += ", sum(V_113) as tb1_V_113" ' "V_113"
        Sql += ", sum(V_17) as tb1_V_17" ' "V_17"
        Sql += ", sum(V_25) as tb1_V_25"
        Sql += ", sum(V_26) as tb1_V_26" ' "V_26"
        Sql += ", sum(V_27) as tb1_V_27" ' "V_27"
        Sql += ", sum(V_115) as tb1_V_115" ' "V_115"
        Sql += ", sum(V_28) as tb1_V_28" ' "V_28"
        Sql += ", sum(V_36) as tb1_V_36" ' "V_36"
        Sql += ", sum(V_37) as tb1_V_37" ' "V_37"
        Sql += ", sum(V_38) as tb1_V_38" ' "V_38"
        Sql += ", sum(V_117) as tb1_V_117" ' "V_117"
        Sql += ", sum(V_39) as tb1_V_39" ' "V_39"
        Sql += ", sum(V_47) as tb1_V_47"
        Sql += ", sum(V_48) as tb1_V_48" ' "V_48"
        Sql += ", sum(V_49) as tb1_V_49" ' "V_49"
        Sql += ", sum(V_119) as tb1_V_119" ' "V_119"
        Sql += ", sum(V_50) as tb1_V_50" ' "V_50"
        Sql += ", sum(V_62A) as tb1_V_62A" ' "V_62A"
        Sql += ", sum(V_63A) as tb1_V_63A" ' "V_63A"
        Sql += ", sum(V_64A) as tb1_V_64A" ' "V_64A"
        Sql += ", sum(V_118A) as tb1_V_118A" ' "V_118A"
        Sql += ", sum(V_65A) as tb1_V_65A" ' "V_65A"
        Sql += ", sum(V_301) as tb1_V_301" ' "V_301"
        Sql += ", sum(V_302) as tb1_V_302" ' "V_302"
        Sql += ", sum(V_303) as tb1_V_303" ' "V_303"
        Sql += ", sum(V_304) as tb1_V_304" ' "V_304"
        Sql += ", sum(V_305) as tb1_V_305" ' "V_305"
        Sql += ", sum(V_58) as tb1_V_58" ' "V_58"
        Sql += ", sum(V_59) as tb1_V_59" ' "V_59"
        Sql += ", sum(V_60) as tb1_V_60" ' "V_60"
        Sql += ", sum(V_121) as tb1_V_121" ' "V_121"
        Sql += ", sum(V_61) as tb1_V_61" ' "V_61"
        Sql += ", sum(V_69) as tb1_V_69"
        Sql += ", sum(V_70) as tb1_V_70" ' "V_70"
        Sql += ", sum(V_71) as tb1_V_71" ' "V_71"
        Sql += ", sum(V_123) as tb1_V_123" ' "V_123"
        Sql += ", sum(V_72) as tb1_V_72" ' "V_72"
        Sql += ", sum(V_52A) as tb1_V_52A" ' "V_52A"
        Sql += ", sum(V_53A) as tb1_V_53A" ' "V_53A"
        Sql += ", sum(V_54A) as tb1_V_54A" ' "V_54A"
        Sql += ", sum(V_55A) as tb1_V_55A" ' "V_55A"
        Sql += ", sum(V_57A) as tb1_V_57A" ' "V_57A"
        Sql += ", sum(V_58A) as tb1_V_58A" ' "V_58A"
        Sql += ", sum(V_59A) as tb1_V_59A" ' "V_59A"
        Sql += ", sum(V_60A) as tb1_V_60A" ' "V_60A"
        Sql += ", sum(V_91) as tb1_V_91" ' "V_91"
        Sql += ", sum(V_92) as tb1_V_92" ' "V_92"
        Sql += ", sum(V_93) as tb1_V_93" ' "V_93"
        Sql += ", sum(V_127) as tb1_V_127" ' "V_127"
        Sql += ", sum(V_94) as tb1_V_94" ' "V_94"
        Sql += " from 別表V as tb1 "
        ' TUKI is compared as quoted text, so the range includes both gSYM and gEYM and only
        ' orders correctly when they share TUKI's format; their single quotes are doubled before
        ' embedding. TCD and HCD go in unquoted as numbers. The literal 001 is just 1, so HCD must
        ' lie in 1 to 887, and a gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ outside that range yields no rows.
        Sql += "  where tb1.TCD =  " + Me.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString + " and tb1.HCD = " + Me.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString + " and tb1.NENDO = '" & Me.gﾈﾝﾄﾞ & "' and tb1.TUKI between '" & Replace(gSYM, "'", "''") & "' and '" & Replace(gEYM, "'", "''") & "' and tb1.HCD between 001 and 887 "
        ' Grouping by 区分 as well as the key fields gives one total row per 区分, so each 区分 is
        ' updated separately below.
        Sql += " group by nendo, tcd, hcd, 区分;"

        Try
            ORd = db.ExecuteSql2(Sql)

            ' With no matching rows nothing is updated, yet the function still returns True.
            If ORd.HasRows Then
                While ORd.Read
                    sqlU = "UPDATE 別表V年 SET "
                    sqlU += " V_3 =  " & ORd("tb1_V_3")
                    sqlU += ",V_4 =  " & ORd("tb1_V_4")
                    sqlU += ",V_5 =  " & ORd("tb1_V_5")
                    sqlU += ",V_111 =  " & ORd("tb1_V_111")
                    sqlU += ",V_6 =  " & ORd("tb1_V_6")
                    sqlU += ",V_14 =  " & ORd("tb1_V_14")
                    sqlU += ",V_15 =  " & ORd("tb1_V_15")
                    sqlU += ",V_16 =  " & ORd("tb1_V_16")
                    sqlU += ",V_113 =  " & ORd("tb1_V_113")
                    sqlU += ",V_17 =  " & ORd("tb1_V_17")
                    ' The A-suffixed columns V_111A to V_117A and V_100A are not taken from 別表V;
                    ' every update resets them to 0.
                    sqlU += ",V_111A = 0"
                    sqlU += ",V_25 =  " & ORd("tb1_V_25")
                    sqlU += ",V_26 =  " & ORd("tb1_V_26")
                    sqlU += ",V_27 =  " & ORd("tb1_V_27")
                    sqlU += ",V_115 =  " & ORd("tb1_V_115")
                    sqlU += ",V_28 =  " & ORd("tb1_V_28")
                    sqlU += ",V_112A = 0"
                    sqlU += ",V_36 =  " & ORd("tb1_V_36")
                    sqlU += ",V_37 =  " & ORd("tb1_V_37")
                    sqlU += ",V_38 =  " & ORd("tb1_V_38")
                    sqlU += ",V_117 =  " & ORd("tb1_V_117")
                    sqlU += ",V_39 =  " & ORd("tb1_V_39")
                    sqlU += ",V_113A = 0"
                    sqlU += ",V_47 =  " & ORd("tb1_V_47")
                    sqlU += ",V_48 =  " & ORd("tb1_V_48")
                    sqlU += ",V_49 =  " & ORd("tb1_V_49")
                    sqlU += ",V_119 =  " & ORd("tb1_V_119")
                    sqlU += ",V_50 =  " & ORd("tb1_V_50")
                    sqlU += ",V_114A = 0"
                    sqlU += ",V_62A =  " & ORd("tb1_V_62A")
                    sqlU += ",V_63A =  " & ORd("tb1_V_63A")
                    sqlU += ",V_64A =  " & ORd("tb1_V_64A")
                    sqlU += ",V_118A =  " & ORd("tb1_V_118A")
                    sqlU += ",V_65A =  " & ORd("tb1_V_65A")
                    sqlU += ",V_301 =  " & ORd("tb1_V_301")
                    sqlU += ",V_302 =  " & ORd("tb1_V_302")
                    sqlU += ",V_303 =  " & ORd("tb1_V_303")
                    sqlU += ",V_304 =  " & ORd("tb1_V_304")
                    sqlU += ",V_305 =  " & ORd("tb1_V_305")
                    sqlU += ",V_115A = 0"
                    sqlU += ",V_58 =  " & ORd("tb1_V_58")
                    sqlU += ",V_59 =  " & ORd("tb1_V_59")
                    sqlU += ",V_60 =  " & ORd("tb1_V_60")
                    sqlU += ",V_121 =  " & ORd("tb1_V_121")
                    sqlU += ",V_61 =  " & ORd("tb1_V_61")
                    sqlU += ",V_69 =  " & ORd("tb1_V_69")
                    sqlU += ",V_70 =  " & ORd("tb1_V_70")
                    sqlU += ",V_71 =  " & ORd("tb1_V_71")
                    sqlU += ",V_123 =  " & ORd("tb1_V_123")
                    sqlU += ",V_72 =  " & ORd("tb1_V_72")
                    sqlU += ",V_52A =  " & ORd("tb1_V_52A")
                    sqlU += ",V_53A =  " & ORd("tb1_V_53A")
                    sqlU += ",V_54A =  " & ORd("tb1_V_54A")
                    sqlU += ",V_55A =  " & ORd("tb1_V_55A")
                    sqlU += ",V_57A =  " & ORd("tb1_V_57A")
                    sqlU += ",V_58A =  " & ORd("tb1_V_58A")
                    sqlU += ",V_59A =  " & ORd("tb1_V_59A")
                    sqlU += ",V_60A =  " & ORd("tb1_V_60A")
                    sqlU += ",V_91 =  " & ORd("tb1_V_91")
                    sqlU += ",V_92 =  " & ORd("tb1_V_92")
                    sqlU += ",V_93 =  " & ORd("tb1_V_93")
                    sqlU += ",V_127 =  " & ORd("tb1_V_127")
                    sqlU += ",V_94 =  " & ORd("tb1_V_94")
                    sqlU += ",V_116A = 0"
                    '大枠必要
                    sqlU += ",V_92A =  " & ORd("tb1_V_3") + ORd("tb1_V_14") + ORd("tb1_V_25") + ORd("tb1_V_36") + ORd("tb1_V_47") + ORd("tb1_V_62A") + ORd("tb1_V_301") + ORd("tb1_V_58") + ORd("tb1_V_69") + ORd("tb1_V_52A") + ORd("tb1_V_57A") + ORd("tb1_V_91")
                    ' In VB, + binds tighter than &, so on this line and the V_92A line the reader
                    ' values are added first and only the total is appended to the SQL text. Each
                    ' of V_92A to V_96A gathers one block position across all blocks: a group with
                    ' V_4 = 10, V_15 = 5 and the other listed values 0 gives V_93A = 15.
                    sqlU += ",V_93A =  " & ORd("tb1_V_4") + ORd("tb1_V_15") + ORd("tb1_V_26") + ORd("tb1_V_37") + ORd("tb1_V_48") + ORd("tb1_V_63A") + ORd("tb1_V_302") + ORd("tb1_V_59") + ORd("tb1_V_70") + ORd("tb1_V_53A") + ORd("tb1_V_58A") + ORd("tb1_V_92")
                    sqlU += ",V_94A =  " & ORd("tb1_V_5") + ORd("tb1_V_16") + ORd("tb1_V_27") + ORd("tb1_V_38") + ORd("tb1_V_49") + ORd("tb1_V_64A") + ORd("tb1_V_303") + ORd("tb1_V_60") + ORd("tb1_V_71") + ORd("tb1_V_54A") + ORd("tb1_V_59A") + ORd("tb1_V_93")
                    ' Only ten terms here, against twelve in the other totals, because the V_52A
                    ' and V_57A blocks have no fourth member.
                    sqlU += ",V_95A =  " & ORd("tb1_V_111") + ORd("tb1_V_113") + ORd("tb1_V_115") + ORd("tb1_V_117") + ORd("tb1_V_119") + ORd("tb1_V_118A") + ORd("tb1_V_304") + ORd("tb1_V_121") + ORd("tb1_V_123") + ORd("tb1_V_127")
                    sqlU += ",V_96A =  " & ORd("tb1_V_6") + ORd("tb1_V_17") + ORd("tb1_V_28") + ORd("tb1_V_39") + ORd("tb1_V_50") + ORd("tb1_V_65A") + ORd("tb1_V_305") + ORd("tb1_V_61") + ORd("tb1_V_72") + ORd("tb1_V_55A") + ORd("tb1_V_60A") + ORd("tb1_V_94")
                    sqlU += ",V_117A = 0"
                    sqlU += ",V_100A = 0"
                    ' The WHERE uses the grouped row's own key values, quoting NENDO as text and
                    ' leaving TCD, HCD and 区分 unquoted, so only the 別表V年 row for that exact group
                    ' is touched.
                    sqlU += " where NENDO = '" & ORd("tb1_NENDO") & "'" & " and TCD = " & ORd("tb1_TCD") & " and HCD = " & ORd("tb1_HCD") & " and 区分 = " & ORd("tb1_区分") & ";"
                    ' One UPDATE runs per group while the reader is still being iterated.
                    db.ExecuteSql(sqlU)
                End While
            End If

            rtn01 = True
        Catch ex As Exception
            ' A failure in the select or in any update is rethrown with the function name prefixed
            ' to the message, keeping the original as the inner exception.
            Throw New Exception("別V更新年32 " & ex.Message, ex)
        Finally
            ' Runs on success and failure alike, so the reader is released even when an update
            ' throws mid-loop.
            If ORd IsNot Nothing Then
                ORd.Dispose()
            End If
        End Try

        Return rtn01
    End Function

End Class
End Namespace
