' Totals the monthly rows of 別表N whose 区分 is 0 over a month range and writes each key's totals
' into the matching 別表集N row. One aggregate query groups by TCD, HCD and 区分 and returns every N_
' column summed. The reader is then walked row by row, and for each group an UPDATE string is
' built and run through db.ExecuteSql. Most target columns take the summed value directly, but
' N_62 to N_65 receive the sum of two source columns and N_91A to N_94A receive cross-column
' totals. Only rows already present in 別表集N are changed; nothing is inserted.
Imports System.Data.Common
Imports System.Data.SqlClient

Namespace KLTAN13
Partial Public Class ClsSumm

    '----------------------------------------------------------------------
    Public Function 集N集計31(ByVal g開始月 As String, ByVal g終了月 As String) As Boolean
        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 returned a reader
        ' before any failure.
        Dim rd As System.Data.Odbc.OdbcDataReader = Nothing
        集N集計31 = False

        ' Every sum is aliased with a tb1_ prefix, and the loop below reads values back by those
        ' aliases, so an alias renamed here must also be renamed in the matching rd(...) lookup.
        Dim sql As String = "select "
        sql = sql & " TCD   as tb1_TCD"
        sql = sql & ",HCD   as tb1_HCD"
        sql = sql & ",区分  as tb1_区分"
        sql = sql & ", sum(N_2) as tb1_N_2"
        sql = sql & ", sum(N_3) as tb1_N_3"
        sql = sql & ", sum(N_4) as tb1_N_4"
        sql = sql & ", sum(N_12) as tb1_N_12"
        sql = sql & ", sum(N_13) as tb1_N_13"
        sql = sql & ", sum(N_14) as tb1_N_14"
        sql = sql & ", sum(N_15) as tb1_N_15"
        sql = sql & ", sum(N_22) as tb1_N_22"
        sql = sql & ", sum(N_23) as tb1_N_23"
        sql = sql & ", sum(N_24) as tb1_N_24"
        sql = sql & ", sum(N_25) as tb1_N_25"
        sql = sql & ", sum(N_32) as tb1_N_32"
        sql = sql & ", sum(N_33) as tb1_N_33"
        sql = sql & ", sum(N_34) as tb1_N_34"
        sql = sql & ", sum(N_35) as tb1_N_35"
        sql = sql & ", sum(N_42) as tb1_N_42"
        sql = sql & ", sum(N_43) as tb1_N_43"
        sql = sql & ", sum(N_44) as tb1_N_44"
        sql = sql & ", sum(N_45) as tb1_N_45"
        sql = sql & ", sum(N_61A) as tb1_N_61A"
        sql = sql & ", sum(N_62A) as tb1_N_62A"
        sql = sql & ", sum(N_63A) as tb1_N_63A"
        sql = sql & ", sum(N_64A) as tb1_N_64A"
        sql = sql & ", sum(N_102) as tb1_N_102"
        sql = sql & ", sum(N_103) as tb1_N_103"
        sql = sql & ", sum(N_104) as tb1_N_104"
        sql = sql & ", sum(N_105) as tb1_N_105"
        sql = sql & ", sum(N_52) as tb1_N_52"
        sql = sql & ", sum(N_53) as tb1_N_53"
        sql = sql & ", sum(N_54) as tb1_N_54"
        sql = sql & ", sum(N_55) as tb1_N_55"
        sql = sql & ", sum(N_62) as tb1_N_62"
        sql = sql & ", sum(N_63) as tb1_N_63"
        sql = sql & ", sum(N_64) as tb1_N_64"
        sql = sql & ", sum(N_65) as tb1_N_65"
        sql = sql & ", sum(N_72) as tb1_N_72"
        sql = sql & ", sum(N_73) as tb1_N_73"
        sql = sql & ", sum(N_74) as tb1_N_74"
        sql = sql & ", sum(N_75) as tb1_N_75"
        sql = sql & ", sum(N_41A) as tb1_N_41A"
        sql = sql & ", sum(N_42A) as tb1_N_42A"
        sql = sql & ", sum(N_43A) as tb1_N_43A"
        sql = sql & ", sum(N_44A) as tb1_N_44A"
        sql = sql & ", sum(N_45A) as tb1_N_45A"
        sql = sql & ", sum(N_46A) as tb1_N_46A"
        sql = sql & ", sum(N_47A) as tb1_N_47A"
        sql = sql & ", sum(N_48A) as tb1_N_48A"
        sql = sql & ", sum(N_109A) as tb1_N_109A"
        sql = sql & ", sum(N_110A) as tb1_N_110A"
        sql = sql & ", sum(N_111A) as tb1_N_111A"
        sql = sql & ", sum(N_112A) as tb1_N_112A"
        sql = sql & ", sum(N_113A) as tb1_N_113A"
        sql = sql & ", sum(N_114A) as tb1_N_114A"
        sql = sql & ", sum(N_115A) as tb1_N_115A"
        sql = sql & ", sum(N_116A) as tb1_N_116A"
        sql = sql & ", sum(N_101A) as tb1_N_101A"
        sql = sql & ", sum(N_102A) as tb1_N_102A"
        sql = sql & ", sum(N_103A) as tb1_N_103A"
        sql = sql & ", sum(N_104A) as tb1_N_104A"
        sql = sql & ", sum(N_105A) as tb1_N_105A"
        sql = sql & ", sum(N_106A) as tb1_N_106A"
        sql = sql & ", sum(N_107A) as tb1_N_107A"
        sql = sql & ", sum(N_82) as tb1_N_82"
        sql = sql & ", sum(N_83) as tb1_N_83"
        sql = sql & ", sum(N_84) as tb1_N_84"
        sql = sql & ", sum(N_85) as tb1_N_85"
        sql = sql & ", sum(N_111) as tb1_N_111"
        sql = sql & ", sum(N_112) as tb1_N_112"
        sql = sql & ", sum(N_113) as tb1_N_113"
        sql = sql & ", sum(N_114) as tb1_N_114"
        sql = sql & ", sum(N_115) as tb1_N_115"
        sql = sql & " from 別表N as tb1 "
        ' The month bounds are inlined as quoted literals with any single quote doubled, so a
        ' bound such as O'B reaches the query as 'O''B'. BETWEEN includes both ends, so a range
        ' whose start equals its end selects a single TUKI value.
        sql = sql & "  where  tb1.TUKI between  '" & Replace(g開始月, "'", "''") & "' And '" & Replace(g終了月, "'", "''") & "'"
        ' Only 区分 = 0 rows are summed, so every group, and every UPDATE key built from it, carries
        ' 区分 0.
        sql = sql & "  and   tb1.区分 = 0 "
        ' Grouping yields one result row per TCD and HCD pair, each column being the total of that
        ' pair's rows in the range.
        sql = sql & " group by" & " tcd, hcd, 区分;"

        Try
            ' ExecuteSql2 supplies the reader; the UPDATEs below are issued through db.ExecuteSql
            ' while this reader is still open and being advanced.
            rd = db.ExecuteSql2(sql, -1)
            ' With no matching source rows the loop is skipped, no table is touched and the
            ' function still returns True.
            If rd.HasRows Then

                While (rd.Read = True)
                    ' One UPDATE is built per group. Most target column names equal the source
                    ' aliases without the tb1_ prefix, so those values are copied one to one.
                    Dim u As String = "UPDATE 別表集N SET "
                    u = u & " N_2 =  " & rd("tb1_N_2")
                    u = u & ",N_3 =  " & rd("tb1_N_3")
                    u = u & ",N_4 =  " & rd("tb1_N_4")
                    u = u & ",N_12 =  " & rd("tb1_N_12")
                    u = u & ",N_13 =  " & rd("tb1_N_13")
                    u = u & ",N_14 =  " & rd("tb1_N_14")
                    u = u & ",N_15 =  " & rd("tb1_N_15")
                    u = u & ",N_22 =  " & rd("tb1_N_22")
                    u = u & ",N_23 =  " & rd("tb1_N_23")
                    u = u & ",N_24 =  " & rd("tb1_N_24")
                    u = u & ",N_25 =  " & rd("tb1_N_25")
                    u = u & ",N_32 =  " & rd("tb1_N_32")
                    u = u & ",N_33 =  " & rd("tb1_N_33")
                    u = u & ",N_34 =  " & rd("tb1_N_34")
                    u = u & ",N_35 =  " & rd("tb1_N_35")
                    u = u & ",N_42 =  " & rd("tb1_N_42")
                    u = u & ",N_43 =  " & rd("tb1_N_43")
                    u = u & ",N_44 =  " & rd("tb1_N_44")
                    u = u & ",N_45 =  " & rd("tb1_N_45")
                    u = u & ",N_61A =  " & rd("tb1_N_61A")
                    u = u & ",N_62A =  " & rd("tb1_N_62A")
                    u = u & ",N_63A =  " & rd("tb1_N_63A")
                    u = u & ",N_64A =  " & rd("tb1_N_64A")
                    u = u & ",N_102 =  " & rd("tb1_N_102")
                    u = u & ",N_103 =  " & rd("tb1_N_103")
                    u = u & ",N_104 =  " & rd("tb1_N_104")
                    u = u & ",N_105 =  " & rd("tb1_N_105")
                    u = u & ",N_52 =  " & rd("tb1_N_52")
                    u = u & ",N_53 =  " & rd("tb1_N_53")
                    u = u & ",N_54 =  " & rd("tb1_N_54")
                    u = u & ",N_55 =  " & rd("tb1_N_55")
                    ' In VB, + binds tighter than &, so the two columns are added before the
                    ' result is appended. With 5 in N_62 and 3 in N_72, N_62 is set to 8, and N_63
                    ' to N_65 follow the same pairing with N_73 to N_75.
                    u = u & ",N_62 =  " & rd("tb1_N_62") + rd("tb1_N_72")
                    u = u & ",N_63 =  " & rd("tb1_N_63") + rd("tb1_N_73")
                    u = u & ",N_64 =  " & rd("tb1_N_64") + rd("tb1_N_74")
                    u = u & ",N_65 =  " & rd("tb1_N_65") + rd("tb1_N_75")
                    u = u & ",N_41A =  " & rd("tb1_N_41A")
                    u = u & ",N_42A =  " & rd("tb1_N_42A")
                    u = u & ",N_43A =  " & rd("tb1_N_43A")
                    u = u & ",N_44A =  " & rd("tb1_N_44A")
                    u = u & ",N_45A =  " & rd("tb1_N_45A")
                    u = u & ",N_46A =  " & rd("tb1_N_46A")
                    u = u & ",N_47A =  " & rd("tb1_N_47A")
                    u = u & ",N_48A =  " & rd("tb1_N_48A")
                    u = u & ",N_109A =  " & rd("tb1_N_109A")
                    u = u & ",N_110A =  " & rd("tb1_N_110A")
                    u = u & ",N_111A =  " & rd("tb1_N_111A")
                    u = u & ",N_112A =  " & rd("tb1_N_112A")
                    u = u & ",N_113A =  " & rd("tb1_N_113A")
                    u = u & ",N_114A =  " & rd("tb1_N_114A")
                    u = u & ",N_115A =  " & rd("tb1_N_115A")
                    u = u & ",N_116A =  " & rd("tb1_N_116A")
                    u = u & ",N_101A =  " & rd("tb1_N_101A")
                    u = u & ",N_102A =  " & rd("tb1_N_102A")
                    u = u & ",N_103A =  " & rd("tb1_N_103A")
                    u = u & ",N_104A =  " & rd("tb1_N_104A")
                    u = u & ",N_105A =  " & rd("tb1_N_105A")
                    u = u & ",N_106A =  " & rd("tb1_N_106A")
                    u = u & ",N_107A =  " & rd("tb1_N_107A")
                    u = u & ",N_82 =  " & rd("tb1_N_82")
                    u = u & ",N_83 =  " & rd("tb1_N_83")
                    u = u & ",N_84 =  " & rd("tb1_N_84")
                    u = u & ",N_85 =  " & rd("tb1_N_85")
                    ' N_91A totals the first member of each column family: N_2, N_12, N_22, N_32,
                    ' N_42, N_61A, N_102, N_52, the combined N_62 plus N_72, N_41A, N_45A, N_109A,
                    ' N_113A and N_82. The outer parentheses make the whole sum happen before
                    ' concatenation.
                    u = u & ",N_91A =  " & (rd("tb1_N_2") + rd("tb1_N_12") + rd("tb1_N_22") + rd("tb1_N_32") +
                                            rd("tb1_N_42") + rd("tb1_N_61A") + rd("tb1_N_102") + rd("tb1_N_52") + (rd("tb1_N_62") + rd("tb1_N_72")) + rd("tb1_N_41A") + rd("tb1_N_45A") +
                                            rd("tb1_N_109A") + rd("tb1_N_113A") + rd("tb1_N_82"))
                    ' N_92A repeats the pattern one column along in each family, for example N_3,
                    ' N_13, and N_42A with N_46A.
                    u = u & ",N_92A =  " & (rd("tb1_N_3") + rd("tb1_N_13") + rd("tb1_N_23") + rd("tb1_N_33") +
                                            rd("tb1_N_43") + rd("tb1_N_62A") + rd("tb1_N_103") + rd("tb1_N_53") + (rd("tb1_N_63") + rd("tb1_N_73")) + rd("tb1_N_42A") + rd("tb1_N_46A") +
                                            rd("tb1_N_110A") + rd("tb1_N_114A") + rd("tb1_N_83"))
                    u = u & ",N_93A =  " & (rd("tb1_N_4") + rd("tb1_N_14") + rd("tb1_N_24") + rd("tb1_N_34") +
                                            rd("tb1_N_44") + rd("tb1_N_63A") + rd("tb1_N_104") + rd("tb1_N_54") + (rd("tb1_N_64") + rd("tb1_N_74")) + rd("tb1_N_43A") + rd("tb1_N_47A") +
                                            rd("tb1_N_111A") + rd("tb1_N_115A") + rd("tb1_N_84"))
                    ' The N_2 family has only three members (N_2, N_3, N_4), so the leading 0
                    ' holds its place in this fourth total. The rest follows the same layout using
                    ' N_15, N_25 and so on.
                    u = u & ",N_94A =  " & (0 + rd("tb1_N_15") + rd("tb1_N_25") + rd("tb1_N_35") + rd("tb1_N_45") +
                                            rd("tb1_N_64A") + rd("tb1_N_105") + rd("tb1_N_55") + (rd("tb1_N_65") + rd("tb1_N_75")) + rd("tb1_N_44A") + rd("tb1_N_48A") +
                                            rd("tb1_N_112A") + rd("tb1_N_116A") + rd("tb1_N_85"))

                    ' N_111 to N_115 are copied as they are and, like N_101A to N_107A, take no
                    ' part in the N_91A to N_94A totals.
                    u = u & ",N_111 =  " & rd("tb1_N_111")
                    u = u & ",N_112 =  " & rd("tb1_N_112")
                    u = u & ",N_113 =  " & rd("tb1_N_113")
                    u = u & ",N_114 =  " & rd("tb1_N_114")
                    u = u & ",N_115 =  " & rd("tb1_N_115")
                    ' TCD, HCD and 区分 are appended unquoted, so they go in as bare literals. A key
                    ' pair with no row in 別表集N matches zero rows, and no row is added.
                    u = u & " where TCD = " & rd("tb1_TCD") & " and HCD = " & rd("tb1_HCD") & " and 区分 = " & rd("tb1_区分") & ";"

                    ' Statements are sent one group at a time, in the order the reader returns the
                    ' groups.
                    db.ExecuteSql(u, -1)
                End While
            End If
            集N集計31 = True
        Catch ex As Exception
            ' Any failure, whether in the query, the reading or an UPDATE, is rethrown with the
            ' method name prefixed to the message and the original kept as the inner exception.
            Throw New Exception("集N集計31 " & ex.Message, ex)
        Finally
            ' Runs on success and failure alike, so the reader is released even when an UPDATE
            ' throws mid-loop.
            If rd IsNot Nothing Then
                rd.Dispose()
            End If
        End Try

    End Function

End Class
End Namespace
