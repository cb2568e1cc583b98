' Sums the U_ columns of 別表U for one fixed TCD, HCD and NENDO over the TUKI range gSYM to gEYM,
' then writes those sums into the matching row of 別表U年. The select and the update share their key
' columns, so each grouped result row drives exactly one UPDATE keyed by the same NENDO, TCD and
' HCD. Besides copying each summed column, the update fills U_91 to U_95 with totals built from
' fixed groups of the summed columns.
Namespace KLTAN13
Partial Public Class ClsSummn

    ''' <summary>
    ''' Returns True once every update has been issued, including when no source rows match; any
    ''' failure is rethrown instead of returning False.
    ''' </summary>
    Public Function 別U更新年01(ByVal gSYM As String, ByVal gEYM As String) As Boolean

        ' Starts as Nothing so the Finally block can tell whether a reader was ever opened.
        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim r As Boolean = False
        Dim sql As String

        ' Only the listed U_ columns are read; U_91 to U_95 are not taken from 別表U but derived
        ' from these sums in the update.
        sql = "select "
        sql += " NENDO as tb1_NENDO"
        sql += ",TCD   as tb1_TCD"
        sql += ",HCD   as tb1_HCD"
        sql += ", sum(U_1) as tb1_U_1"
        sql += ", sum(U_2) as tb1_U_2"
        sql += ", sum(U_3) as tb1_U_3"
        sql += ", sum(U_4) as tb1_U_4"
        sql += ", sum(U_5) as tb1_U_5"
        sql += ", sum(U_21) as tb1_U_21"
        sql += ", sum(U_26) as tb1_U_26"
        sql += ", sum(U_27) as tb1_U_27"
        sql += ", sum(U_28) as tb1_U_28"
        sql += ", sum(U_29) as tb1_U_29"
        sql += ", sum(U_30) as tb1_U_30"
        sql += ", sum(U_31) as tb1_U_31"
        sql += ", sum(U_32) as tb1_U_32"
        sql += ", sum(U_33) as tb1_U_33"
        sql += ", sum(U_34) as tb1_U_34"
        sql += ", sum(U_35) as tb1_U_35"
        sql += ", sum(U_36) as tb1_U_36"
        sql += ", sum(U_37) as tb1_U_37"
        sql += ", sum(U_38) as tb1_U_38"
        sql += ", sum(U_39) as tb1_U_39"
        sql += ", sum(U_40) as tb1_U_40"
        sql += ", sum(U_41) as tb1_U_41"
        sql += ", sum(U_42) as tb1_U_42"
        sql += ", sum(U_43) as tb1_U_43"
        sql += ", sum(U_44) as tb1_U_44"
        sql += ", sum(U_45) as tb1_U_45"
        sql += ", sum(U_46) as tb1_U_46"
        sql += ", sum(U_47) as tb1_U_47"
        sql += ", sum(U_48) as tb1_U_48"
        sql += ", sum(U_49) as tb1_U_49"
        sql += ", sum(U_50) as tb1_U_50"
        sql += ", sum(U_51) as tb1_U_51"
        sql += ", sum(U_55) as tb1_U_55"
        sql += ", sum(U_56) as tb1_U_56"
        sql += ", sum(U_60) as tb1_U_60"
        sql += ", sum(U_61) as tb1_U_61"
        sql += ", sum(U_66) as tb1_U_66"
        sql += ", sum(U_71) as tb1_U_71"
        sql += ", sum(U_72) as tb1_U_72"
        sql += ", sum(U_73) as tb1_U_73"
        sql += ", sum(U_74) as tb1_U_74"
        sql += ", sum(U_75) as tb1_U_75"
        sql += ", sum(U_81) as tb1_U_81"
        sql += ", sum(U_82) as tb1_U_82"
        sql += ", sum(U_83) as tb1_U_83"
        sql += ", sum(U_84) as tb1_U_84"
        sql += ", sum(U_85) as tb1_U_85"
        sql += " from 別表U as tb1 "
        ' Only gSYM and gEYM have their single quotes doubled; the three globals are concatenated
        ' as they are, with NENDO quoted as text and TCD and HCD left unquoted as numbers. BETWEEN
        ' includes both ends, and the literal 001 is simply 1, so this HCD range only decides
        ' whether the single fixed HCD produces any rows at all.
        sql += "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " and tb1.HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " and tb1.NENDO = '" & gﾈﾝﾄﾞ & "' and tb1.TUKI between '" & Replace(gSYM, "'", "''") & "' and '" & Replace(gEYM, "'", "''") & "' and tb1.HCD between 001 and 887 "
        ' All three group keys are pinned by the where clause, so this yields at most one row, and
        ' none when nothing matches.
        sql += " group by nendo, tcd, hcd;"

        '★SQL実行
        Try

            dr = db.ExecuteSql2(sql)

            Dim sql2 As String

            ' With no rows the loop is skipped, nothing is updated and the method still reports
            ' success.
            If dr.HasRows = True Then
                While dr.Read = True

                    ' Only an existing 別表U年 row can change; if no row has these keys the statement
                    ' affects nothing and no row is added.
                    sql2 = "UPDATE 別表U年 SET "
                    sql2 += " U_1 =  " & dr("tb1_U_1")
                    sql2 += ",U_2 =  " & dr("tb1_U_2")
                    sql2 += ",U_3 =  " & dr("tb1_U_3")
                    sql2 += ",U_4 =  " & dr("tb1_U_4")
                    sql2 += ",U_5 =  " & dr("tb1_U_5")

                    sql2 += ",U_21 =  " & dr("tb1_U_21")
                    sql2 += ",U_26 =  " & dr("tb1_U_26")
                    sql2 += ",U_27 =  " & dr("tb1_U_27")
                    sql2 += ",U_28 =  " & dr("tb1_U_28")
                    sql2 += ",U_29 =  " & dr("tb1_U_29")
                    sql2 += ",U_30 =  " & dr("tb1_U_30")
                    sql2 += ",U_31 =  " & dr("tb1_U_31")
                    sql2 += ",U_32 =  " & dr("tb1_U_32")
                    sql2 += ",U_33 =  " & dr("tb1_U_33")
                    sql2 += ",U_34 =  " & dr("tb1_U_34")
                    sql2 += ",U_35 =  " & dr("tb1_U_35")
                    sql2 += ",U_36 =  " & dr("tb1_U_36")
                    sql2 += ",U_37 =  " & dr("tb1_U_37")
                    sql2 += ",U_38 =  " & dr("tb1_U_38")
                    sql2 += ",U_39 =  " & dr("tb1_U_39")
                    sql2 += ",U_40 =  " & dr("tb1_U_40")
                    sql2 += ",U_41 =  " & dr("tb1_U_41")
                    sql2 += ",U_42 =  " & dr("tb1_U_42")
                    sql2 += ",U_43 =  " & dr("tb1_U_43")
                    sql2 += ",U_44 =  " & dr("tb1_U_44")
                    sql2 += ",U_45 =  " & dr("tb1_U_45")
                    sql2 += ",U_46 =  " & dr("tb1_U_46")
                    sql2 += ",U_47 =  " & dr("tb1_U_47")
                    sql2 += ",U_48 =  " & dr("tb1_U_48")
                    sql2 += ",U_49 =  " & dr("tb1_U_49")
                    sql2 += ",U_50 =  " & dr("tb1_U_50")
                    sql2 += ",U_51 =  " & dr("tb1_U_51")
                    sql2 += ",U_55 =  " & dr("tb1_U_55")
                    sql2 += ",U_56 =  " & dr("tb1_U_56")
                    sql2 += ",U_60 =  " & dr("tb1_U_60")
                    sql2 += ",U_61 =  " & dr("tb1_U_61")
                    sql2 += ",U_66 =  " & dr("tb1_U_66")
                    sql2 += ",U_71 =  " & dr("tb1_U_71")
                    sql2 += ",U_72 =  " & dr("tb1_U_72")
                    sql2 += ",U_73 =  " & dr("tb1_U_73")
                    sql2 += ",U_74 =  " & dr("tb1_U_74")
                    sql2 += ",U_75 =  " & dr("tb1_U_75")

                    sql2 += ",U_81 =  " & dr("tb1_U_81")
                    sql2 += ",U_82 =  " & dr("tb1_U_82")
                    sql2 += ",U_83 =  " & dr("tb1_U_83")
                    sql2 += ",U_84 =  " & dr("tb1_U_84")
                    sql2 += ",U_85 =  " & dr("tb1_U_85")

                    ' Because + binds tighter than &, the twelve values are added numerically
                    ' before the result is appended to the text; for example, if each is 2, U_91
                    ' is set to 24.
                    sql2 += ",U_91 =  " & dr("tb1_U_21") + dr("tb1_U_26") + dr("tb1_U_31") + dr("tb1_U_36") + dr("tb1_U_41") + dr("tb1_U_81") + dr("tb1_U_46") + dr("tb1_U_51") + dr("tb1_U_56") + dr("tb1_U_61") + dr("tb1_U_66") + dr("tb1_U_71")
                    sql2 += ",U_92 =  " & dr("tb1_U_27") + dr("tb1_U_32") + dr("tb1_U_37") + dr("tb1_U_42") + dr("tb1_U_82") + dr("tb1_U_47") + dr("tb1_U_72")
                    sql2 += ",U_93 =  " & dr("tb1_U_28") + dr("tb1_U_33") + dr("tb1_U_38") + dr("tb1_U_43") + dr("tb1_U_83") + dr("tb1_U_48") + dr("tb1_U_73")
                    sql2 += ",U_94 =  " & dr("tb1_U_29") + dr("tb1_U_34") + dr("tb1_U_39") + dr("tb1_U_44") + dr("tb1_U_84") + dr("tb1_U_49") + dr("tb1_U_74")
                    sql2 += ",U_95 =  " & dr("tb1_U_30") + dr("tb1_U_35") + dr("tb1_U_40") + dr("tb1_U_45") + dr("tb1_U_85") + dr("tb1_U_50") + dr("tb1_U_55") + dr("tb1_U_60") + dr("tb1_U_75")

                    ' The key values come back from the grouped row, so they equal the filter
                    ' values used in the select.
                    sql2 += " where NENDO = '" & dr("tb1_NENDO") & "'" '年度
                    sql2 += " and TCD = " & dr("tb1_TCD") '都道府県
                    sql2 += " and HCD = " & dr("tb1_HCD") '保険者番号
                    sql2 += ";"

                    ' Each update runs while the reader is still open on the select's result.
                    db.ExecuteSql(sql2)

                End While
            End If

            ' Reached only after the loop finishes without an exception.
            r = True
        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original exception as the
            ' inner exception for the caller.
            Throw New Exception("別U更新年01 " + ex.Message, ex)
        Finally
            ' Runs on success and on failure, so the reader is released either way.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        Return r

    End Function

End Class
End Namespace
