' Totals the 別表N detail rows for one 区分 over an inclusive month range, then writes those totals
' into the matching rows of 別表集N. A single grouped SELECT returns one row per TCD/HCD/区分
' combination, with every column aliased with a tb1_ prefix. For each row the reader returns, an
' UPDATE string is built from those aliases and run through db. Most columns are copied
' one-to-one, N_62–N_65 are merged with N_72–N_75, and N_91A–N_94A get totals computed here. Only
' UPDATE statements are issued, so combinations with no row in 別表集N are never inserted.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class ClsSumm
    '
    ' 集N集計5
    '
    Public Function 集N集計5(ByVal g開始月 As String, g終了月 As String, ByVal g区分 As Integer) As Boolean
        ' Declared outside the Try so the Finally block can dispose it; it stays Nothing if the
        ' query itself throws.
        Dim dr As OdbcDataReader = Nothing
        集N集計5 = False

        ' Every aggregate is aliased tb1_<column>, and the update loop reads values back by those
        ' alias names, so renaming a column here needs the same change in the loop.
        Dim sql As String = ""
        sql = "select "
        sql += " TCD   as tb1_TCD"
        sql += ",HCD   as tb1_HCD"
        sql += ",区分  as tb1_区分"
        sql += ", sum(N_2) as tb1_N_2"

        sql += ", sum(N_3) as tb1_N_3"

        sql += ", sum(N_4) as tb1_N_4"

        sql += ", sum(N_12) as tb1_N_12"

        sql += ", sum(N_13) as tb1_N_13"

        sql += ", sum(N_14) as tb1_N_14"

        sql += ", sum(N_15) as tb1_N_15"

        sql += ", sum(N_22) as tb1_N_22"

        sql += ", sum(N_23) as tb1_N_23"

        sql += ", sum(N_24) as tb1_N_24"

        sql += ", sum(N_25) as tb1_N_25"

        sql += ", sum(N_32) as tb1_N_32"

        sql += ", sum(N_33) as tb1_N_33"

        sql += ", sum(N_34) as tb1_N_34"

        sql += ", sum(N_35) as tb1_N_35"

        sql += ", sum(N_42) as tb1_N_42"

        sql += ", sum(N_43) as tb1_N_43"

        sql += ", sum(N_44) as tb1_N_44"

        sql += ", sum(N_45) as tb1_N_45"

        sql += ", sum(N_61A) as tb1_N_61A"

        sql += ", sum(N_62A) as tb1_N_62A"

        sql += ", sum(N_63A) as tb1_N_63A"

        sql += ", sum(N_64A) as tb1_N_64A"

        sql += ", sum(N_102) as tb1_N_102"

        sql += ", sum(N_103) as tb1_N_103"

        sql += ", sum(N_104) as tb1_N_104"

        sql += ", sum(N_105) as tb1_N_105"

        sql += ", sum(N_52) as tb1_N_52"

        sql += ", sum(N_53) as tb1_N_53"

        sql += ", sum(N_54) as tb1_N_54"

        sql += ", sum(N_55) as tb1_N_55"

        sql += ", sum(N_62) as tb1_N_62"

        sql += ", sum(N_63) as tb1_N_63"

        sql += ", sum(N_64) as tb1_N_64"

        sql += ", sum(N_65) as tb1_N_65"

        sql += ", sum(N_72) as tb1_N_72"

        sql += ", sum(N_73) as tb1_N_73"

        sql += ", sum(N_74) as tb1_N_74"

        sql += ", sum(N_75) as tb1_N_75"

        sql += ", sum(N_41A) as tb1_N_41A"

        sql += ", sum(N_42A) as tb1_N_42A"

        sql += ", sum(N_43A) as tb1_N_43A"

        sql += ", sum(N_44A) as tb1_N_44A"

        sql += ", sum(N_45A) as tb1_N_45A"

        sql += ", sum(N_46A) as tb1_N_46A"

        sql += ", sum(N_47A) as tb1_N_47A"

        sql += ", sum(N_48A) as tb1_N_48A"

        sql += ", sum(N_101A) as tb1_N_101A"

        sql += ", sum(N_102A) as tb1_N_102A"

        sql += ", sum(N_103A) as tb1_N_103A"

        sql += ", sum(N_104A) as tb1_N_104A"

        sql += ", sum(N_105A) as tb1_N_105A"

        sql += ", sum(N_106A) as tb1_N_106A"

        sql += ", sum(N_107A) as tb1_N_107A"

        sql += ", sum(N_82) as tb1_N_82"

        sql += ", sum(N_83) as tb1_N_83"

        sql += ", sum(N_84) as tb1_N_84"

        sql += ", sum(N_85) as tb1_N_85"

        sql += ", sum(N_111) as tb1_N_111"

        sql += ", sum(N_112) as tb1_N_112"

        sql += ", sum(N_113) as tb1_N_113"

        sql += ", sum(N_114) as tb1_N_114"

        sql += ", sum(N_115) as tb1_N_115"

        sql += ", sum(N_116) as tb1_N_116"


        sql += " from 別表N as tb1 "
        ' Single quotes in the month strings are doubled so each stays one SQL literal, and
        ' BETWEEN includes both the start and end month. g区分 is concatenated as an unquoted
        ' integer.
        sql += "  where  tb1.TUKI between  '" & Replace(g開始月, "'", "''") & "' And '" & Replace(g終了月, "'", "''") & "'   and   tb1.区分 =  " & g区分
        ' Grouping by the same three keys the UPDATE matches on yields at most one UPDATE per
        ' target row.
        sql += " group by tcd, hcd, 区分;"

        Try
            dr = db.ExecuteSql2(sql, -1)
            ' When no detail rows match, no update runs and the function still returns True.
            If dr.HasRows Then
                While dr.Read
                    ' Each reader row produces one complete UPDATE statement, which is executed
                    ' before the next Read.
                    Dim uSql As String = "UPDATE 別表集N SET "

                    ' Plain columns concatenate the summed value into the statement text as it is.
                    uSql += " N_2 =  " & dr("tb1_N_2")

                    uSql += ",N_3 =  " & dr("tb1_N_3")

                    uSql += ",N_4 =  " & dr("tb1_N_4")

                    uSql += ",N_12 =  " & dr("tb1_N_12")

                    uSql += ",N_13 =  " & dr("tb1_N_13")

                    uSql += ",N_14 =  " & dr("tb1_N_14")

                    uSql += ",N_15 =  " & dr("tb1_N_15")

                    uSql += ",N_22 =  " & dr("tb1_N_22")

                    uSql += ",N_23 =  " & dr("tb1_N_23")

                    uSql += ",N_24 =  " & dr("tb1_N_24")

                    uSql += ",N_25 =  " & dr("tb1_N_25")

                    uSql += ",N_32 =  " & dr("tb1_N_32")

                    uSql += ",N_33 =  " & dr("tb1_N_33")

                    uSql += ",N_34 =  " & dr("tb1_N_34")

                    uSql += ",N_35 =  " & dr("tb1_N_35")

                    uSql += ",N_42 =  " & dr("tb1_N_42")

                    uSql += ",N_43 =  " & dr("tb1_N_43")

                    uSql += ",N_44 =  " & dr("tb1_N_44")

                    uSql += ",N_45 =  " & dr("tb1_N_45")

                    uSql += ",N_61A =  " & dr("tb1_N_61A")

                    uSql += ",N_62A =  " & dr("tb1_N_62A")

                    uSql += ",N_63A =  " & dr("tb1_N_63A")

                    uSql += ",N_64A =  " & dr("tb1_N_64A")

                    uSql += ",N_102 =  " & dr("tb1_N_102")

                    uSql += ",N_103 =  " & dr("tb1_N_103")

                    uSql += ",N_104 =  " & dr("tb1_N_104")

                    uSql += ",N_105 =  " & dr("tb1_N_105")

                    uSql += ",N_52 =  " & dr("tb1_N_52")

                    uSql += ",N_53 =  " & dr("tb1_N_53")

                    uSql += ",N_54 =  " & dr("tb1_N_54")

                    uSql += ",N_55 =  " & dr("tb1_N_55")

                    ' + binds tighter than &, so the two sums are added before concatenation; for
                    ' example, N_62 sum 10 and N_72 sum 5 write N_62 = 15. N_72–N_75 are not
                    ' written to columns of their own.
                    uSql += ",N_62 =  " & dr("tb1_N_62") + dr("tb1_N_72")

                    uSql += ",N_63 =  " & dr("tb1_N_63") + dr("tb1_N_73")

                    uSql += ",N_64 =  " & dr("tb1_N_64") + dr("tb1_N_74")

                    uSql += ",N_65 =  " & dr("tb1_N_65") + dr("tb1_N_75")

                    uSql += ",N_41A =  " & dr("tb1_N_41A")

                    uSql += ",N_42A =  " & dr("tb1_N_42A")

                    uSql += ",N_43A =  " & dr("tb1_N_43A")

                    uSql += ",N_44A =  " & dr("tb1_N_44A")

                    uSql += ",N_45A =  " & dr("tb1_N_45A")

                    uSql += ",N_46A =  " & dr("tb1_N_46A")

                    uSql += ",N_47A =  " & dr("tb1_N_47A")

                    uSql += ",N_48A =  " & dr("tb1_N_48A")

                    uSql += ",N_101A =  " & dr("tb1_N_101A")

                    uSql += ",N_102A =  " & dr("tb1_N_102A")

                    uSql += ",N_103A =  " & dr("tb1_N_103A")

                    uSql += ",N_104A =  " & dr("tb1_N_104A")

                    uSql += ",N_105A =  " & dr("tb1_N_105A")

                    uSql += ",N_106A =  " & dr("tb1_N_106A")

                    uSql += ",N_107A =  " & dr("tb1_N_107A")

                    uSql += ",N_82 =  " & dr("tb1_N_82")

                    uSql += ",N_83 =  " & dr("tb1_N_83")

                    uSql += ",N_84 =  " & dr("tb1_N_84")

                    uSql += ",N_85 =  " & dr("tb1_N_85")

                    ' N_91A to N_94A each add the nth member of every column group. N_91A takes
                    ' N_2, N_12, N_22, N_32, N_42, N_61A, N_102, N_52, N_62+N_72, N_41A, N_45A and
                    ' N_82, and each following total shifts every term by one. N_101A–N_107A and
                    ' N_111–N_116 are not part of any of these totals.
                    uSql += ",N_91A =  " & dr("tb1_N_2") + dr("tb1_N_12") + dr("tb1_N_22") + dr("tb1_N_32") + dr("tb1_N_42") + dr("tb1_N_61A") + dr("tb1_N_102") + dr("tb1_N_52") + (dr("tb1_N_62") + dr("tb1_N_72")) + dr("tb1_N_41A") + dr("tb1_N_45A") + dr("tb1_N_82")

                    uSql += ",N_92A =  " & dr("tb1_N_3") + dr("tb1_N_13") + dr("tb1_N_23") + dr("tb1_N_33") + dr("tb1_N_43") + dr("tb1_N_62A") + dr("tb1_N_103") + dr("tb1_N_53") + (dr("tb1_N_63") + dr("tb1_N_73")) + dr("tb1_N_42A") + dr("tb1_N_46A") + dr("tb1_N_83")

                    uSql += ",N_93A =  " & dr("tb1_N_4") + dr("tb1_N_14") + dr("tb1_N_24") + dr("tb1_N_34") + dr("tb1_N_44") + dr("tb1_N_63A") + dr("tb1_N_104") + dr("tb1_N_54") + (dr("tb1_N_64") + dr("tb1_N_74")) + dr("tb1_N_43A") + dr("tb1_N_47A") + dr("tb1_N_84")

                    ' The first group has only N_2–N_4, so this total starts from the literal 0
                    ' and then adds N_15 and the rest.
                    uSql += ",N_94A =  " & 0 + dr("tb1_N_15") + dr("tb1_N_25") + dr("tb1_N_35") + dr("tb1_N_45") + dr("tb1_N_64A") + dr("tb1_N_105") + dr("tb1_N_55") + (dr("tb1_N_65") + dr("tb1_N_75")) + dr("tb1_N_44A") + dr("tb1_N_48A") + dr("tb1_N_85")

                    uSql += ",N_111 =  " & dr("tb1_N_111")

                    uSql += ",N_112 =  " & dr("tb1_N_112")

                    uSql += ",N_113 =  " & dr("tb1_N_113")

                    uSql += ",N_114 =  " & dr("tb1_N_114")

                    uSql += ",N_115 =  " & dr("tb1_N_115")

                    uSql += ",N_116 =  " & dr("tb1_N_116")

                    ' Key values are concatenated without quotes, so they appear as bare literals
                    ' in the WHERE clause. An UPDATE whose keys match no row changes nothing and
                    ' raises no error.
                    uSql += " where TCD = " & dr("tb1_TCD") & " and HCD = " & dr("tb1_HCD") & " and 区分 = " & dr("tb1_区分") & ";"

                    db.ExecuteSql(uSql, -1)
                End While
            End If
            集N集計5 = True
        Catch ex As Exception
            ' A failure in the query or in any single UPDATE is rethrown with the method name
            ' prefixed and the original kept as the inner exception. Updates already executed
            ' before the failure are not rolled back here. The method therefore either returns
            ' True or throws.
            Throw New Exception("集N集計5 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure, so the reader is disposed even when an UPDATE
            ' throws partway through the loop.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
    End Function

End Class
End Namespace
