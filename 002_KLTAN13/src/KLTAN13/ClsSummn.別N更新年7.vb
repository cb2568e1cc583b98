' Adds up the 別表N rows for one year (gﾈﾝﾄﾞ), TCD and HCD over the TUKI range gSYM to gEYM, and
' writes the totals into the matching 別表N年 rows. One grouped SELECT yields a row for each 区分, and
' each row drives one UPDATE keyed on NENDO, TCD, HCD and 区分. Along the way the update derives the
' totals N_91A to N_94A, forces N_5 and N_116 to zero, and keeps the N_101A to N_107A sums only
' for 区分 0. The function returns True once every row is written; any failure is rethrown instead.
Option Explicit On

Imports System.Data.Odbc        '### 2020.04.15 VB6化

Namespace KLTAN13
Partial Public Class ClsSummn

    '////////////////////////////////////////////////////////////////////////////////
    '   機能      : 法人の年額７のデータを更新する
    '////////////////////////////////////////////////////////////////////////////////
    Public Function 別N更新年7(ByVal gSYM As String,
                               ByVal gEYM As String) As Boolean '### ADD 2020.04.15 VB6化時にタイプミスを修正(ｸﾞﾛｰﾊﾞﾙ変数(gSyonen)を使用していたため) 

        ' Reader for the grouped totals; it stays open while the UPDATEs run and is closed in
        ' Finally.
        Dim dRs As OdbcDataReader = Nothing     '### 2020.04.15 VB6化

        Dim dSQL As String

        ' Holds the UPDATE text for the current reader row and is rebuilt from scratch on every
        ' pass.
        Dim dugisyuSQL_1 As String


        ' Starts False, but the Catch always rethrows, so in practice the caller gets True or an
        ' exception.
        Dim ret = False


        dSQL = "select "
        dSQL += " NENDO as tb1_NENDO"
        dSQL += ",TCD   as tb1_TCD"
        dSQL += ",HCD   as tb1_HCD"
        dSQL += ",区分  as tb1_区分"
        ' Each column is summed and aliased with a tb1_ prefix, and the loop reads the values back
        ' by those alias names. A column added here needs the same alias in the UPDATE below.
        dSQL += ", sum(N_2) as tb1_N_2"
        dSQL += ", sum(N_3) as tb1_N_3"
        dSQL += ", sum(N_4) as tb1_N_4"
        dSQL += ", sum(N_12) as tb1_N_12"
        dSQL += ", sum(N_13) as tb1_N_13"
        dSQL += ", sum(N_14) as tb1_N_14"
        dSQL += ", sum(N_15) as tb1_N_15"
        dSQL += ", sum(N_22) as tb1_N_22"
        dSQL += ", sum(N_23) as tb1_N_23"
        dSQL += ", sum(N_24) as tb1_N_24"
        dSQL += ", sum(N_25) as tb1_N_25"
        dSQL += ", sum(N_32) as tb1_N_32"
        dSQL += ", sum(N_33) as tb1_N_33"
        dSQL += ", sum(N_34) as tb1_N_34"
        dSQL += ", sum(N_35) as tb1_N_35"
        dSQL += ", sum(N_42) as tb1_N_42"
        dSQL += ", sum(N_43) as tb1_N_43"
        dSQL += ", sum(N_44) as tb1_N_44"
        dSQL += ", sum(N_45) as tb1_N_45"
        dSQL += ", sum(N_61A) as tb1_N_61A"
        dSQL += ", sum(N_62A) as tb1_N_62A"
        dSQL += ", sum(N_63A) as tb1_N_63A"
        dSQL += ", sum(N_64A) as tb1_N_64A"
        dSQL += ", sum(N_102) as tb1_N_102"
        dSQL += ", sum(N_103) as tb1_N_103"
        dSQL += ", sum(N_104) as tb1_N_104"
        dSQL += ", sum(N_105) as tb1_N_105"
        dSQL += ", sum(N_52) as tb1_N_52"
        dSQL += ", sum(N_53) as tb1_N_53"
        dSQL += ", sum(N_54) as tb1_N_54"
        dSQL += ", sum(N_55) as tb1_N_55"
        dSQL += ", sum(N_62) as tb1_N_62"
        dSQL += ", sum(N_63) as tb1_N_63"
        dSQL += ", sum(N_64) as tb1_N_64"
        dSQL += ", sum(N_65) as tb1_N_65"
        dSQL += ", sum(N_41A) as tb1_N_41A"
        dSQL += ", sum(N_42A) as tb1_N_42A"
        dSQL += ", sum(N_43A) as tb1_N_43A"
        dSQL += ", sum(N_44A) as tb1_N_44A"
        dSQL += ", sum(N_45A) as tb1_N_45A"
        dSQL += ", sum(N_46A) as tb1_N_46A"
        dSQL += ", sum(N_47A) as tb1_N_47A"
        dSQL += ", sum(N_48A) as tb1_N_48A"
        dSQL += ", sum(N_82) as tb1_N_82"
        dSQL += ", sum(N_83) as tb1_N_83"
        dSQL += ", sum(N_84) as tb1_N_84"
        dSQL += ", sum(N_85) as tb1_N_85"
        dSQL += ", sum(N_111) as tb1_N_111"
        dSQL += ", sum(N_112) as tb1_N_112"
        dSQL += ", sum(N_113) as tb1_N_113"
        dSQL += ", sum(N_114) as tb1_N_114"
        dSQL += ", sum(N_115) as tb1_N_115"
        dSQL += ", sum(N_101A) as tb1_N_101A"
        dSQL += ", sum(N_102A) as tb1_N_102A"
        dSQL += ", sum(N_103A) as tb1_N_103A"
        dSQL += ", sum(N_104A) as tb1_N_104A"
        dSQL += ", sum(N_105A) as tb1_N_105A"
        dSQL += ", sum(N_106A) as tb1_N_106A"
        dSQL += ", sum(N_107A) as tb1_N_107A"
        ' Only 別表N is read. The 別表N年 table is written to but not read here.
        dSQL += " from 別表N as tb1 "
        ' The year and code filters come from class-level values. TUKI is compared as text between
        ' gSYM and gEYM, with embedded single quotes doubled so they stay inside the literals. The
        ' extra HCD range 1 to 887 means an HCD outside that range matches nothing, and the method
        ' still returns True.
        dSQL += "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "  " _
                                       & " and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " " _
                                       & "and tb1.NENDO =  '" & gﾈﾝﾄﾞ & "' " _
                                       & "and tb1.TUKI between '" & Replace(gSYM, "'", "''") & "' and '" & Replace(gEYM, "'", "''") & "'" _
                                       & " and tb1.HCD between 001 and 887 "

        ' Since year, TCD and HCD are each fixed by the WHERE clause, this grouping effectively
        ' gives one row for each 区分 value present in the month range.
        dSQL += " group by nendo, tcd, hcd, 区分;"

        Try
            ' Runs the aggregate query and gets back the reader that the loop below walks.
            dRs = db.ExecuteSql2(dSQL)      '### 2020.04.15 VB6化

            ' With no matching rows nothing is updated, and the method still reaches ret = True.
            If dRs.HasRows Then

                Do While dRs.Read()

                    ' Each reader row becomes one UPDATE. The aggregated values are concatenated
                    ' straight into the SQL text, so their string form must be valid SQL numbers.
                    dugisyuSQL_1 = "UPDATE 別表N年 SET "
                    dugisyuSQL_1 += " N_2 =  " & dRs("tb1_N_2")
                    dugisyuSQL_1 += ",N_3 =  " & dRs("tb1_N_3")
                    dugisyuSQL_1 += ",N_4 =  " & dRs("tb1_N_4")
                    ' N_5 has no source column in the SELECT and is always reset to 0. For the
                    ' same reason N_94A has no N_5-style term.
                    dugisyuSQL_1 += ",N_5 = 0"
                    dugisyuSQL_1 += ",N_12 =  " & dRs("tb1_N_12")
                    dugisyuSQL_1 += ",N_13 =  " & dRs("tb1_N_13")
                    dugisyuSQL_1 += ",N_14 =  " & dRs("tb1_N_14")
                    dugisyuSQL_1 += ",N_15 =  " & dRs("tb1_N_15")
                    dugisyuSQL_1 += ",N_22 =  " & dRs("tb1_N_22")
                    dugisyuSQL_1 += ",N_23 =  " & dRs("tb1_N_23")
                    dugisyuSQL_1 += ",N_24 =  " & dRs("tb1_N_24")
                    dugisyuSQL_1 += ",N_25 =  " & dRs("tb1_N_25")
                    dugisyuSQL_1 += ",N_32 =  " & dRs("tb1_N_32")
                    dugisyuSQL_1 += ",N_33 =  " & dRs("tb1_N_33")
                    dugisyuSQL_1 += ",N_34 =  " & dRs("tb1_N_34")
                    dugisyuSQL_1 += ",N_35 =  " & dRs("tb1_N_35")
                    dugisyuSQL_1 += ",N_42 =  " & dRs("tb1_N_42")
                    dugisyuSQL_1 += ",N_43 =  " & dRs("tb1_N_43")
                    dugisyuSQL_1 += ",N_44 =  " & dRs("tb1_N_44")
                    dugisyuSQL_1 += ",N_45 =  " & dRs("tb1_N_45")
                    dugisyuSQL_1 += ",N_61A =  " & dRs("tb1_N_61A")
                    dugisyuSQL_1 += ",N_62A =  " & dRs("tb1_N_62A")
                    dugisyuSQL_1 += ",N_63A =  " & dRs("tb1_N_63A")
                    dugisyuSQL_1 += ",N_64A =  " & dRs("tb1_N_64A")
                    dugisyuSQL_1 += ",N_102 =  " & dRs("tb1_N_102")
                    dugisyuSQL_1 += ",N_103 =  " & dRs("tb1_N_103")
                    dugisyuSQL_1 += ",N_104 =  " & dRs("tb1_N_104")
                    dugisyuSQL_1 += ",N_105 =  " & dRs("tb1_N_105")
                    dugisyuSQL_1 += ",N_52 =  " & dRs("tb1_N_52")
                    dugisyuSQL_1 += ",N_53 =  " & dRs("tb1_N_53")
                    dugisyuSQL_1 += ",N_54 =  " & dRs("tb1_N_54")
                    dugisyuSQL_1 += ",N_55 =  " & dRs("tb1_N_55")
                    dugisyuSQL_1 += ",N_62 =  " & dRs("tb1_N_62")
                    dugisyuSQL_1 += ",N_63 =  " & dRs("tb1_N_63")
                    dugisyuSQL_1 += ",N_64 =  " & dRs("tb1_N_64")
                    dugisyuSQL_1 += ",N_65 =  " & dRs("tb1_N_65")
                    dugisyuSQL_1 += ",N_41A =  " & dRs("tb1_N_41A")
                    dugisyuSQL_1 += ",N_42A =  " & dRs("tb1_N_42A")
                    dugisyuSQL_1 += ",N_43A =  " & dRs("tb1_N_43A")
                    dugisyuSQL_1 += ",N_44A =  " & dRs("tb1_N_44A")
                    dugisyuSQL_1 += ",N_45A =  " & dRs("tb1_N_45A")
                    dugisyuSQL_1 += ",N_46A =  " & dRs("tb1_N_46A")
                    dugisyuSQL_1 += ",N_47A =  " & dRs("tb1_N_47A")
                    dugisyuSQL_1 += ",N_48A =  " & dRs("tb1_N_48A")
                    dugisyuSQL_1 += ",N_82 =  " & dRs("tb1_N_82")
                    dugisyuSQL_1 += ",N_83 =  " & dRs("tb1_N_83")
                    dugisyuSQL_1 += ",N_84 =  " & dRs("tb1_N_84")
                    dugisyuSQL_1 += ",N_85 =  " & dRs("tb1_N_85")
                    ' N_91A is the sum of the twelve "first" columns of each group, computed on
                    ' the client. For example, with tb1_N_2 = 10, tb1_N_12 = 5 and the other ten
                    ' at 0, it writes N_91A = 15. N_92A and N_93A follow the same pattern for the
                    ' second and third columns.
                    dugisyuSQL_1 += ",N_91A =  " & (dRs("tb1_N_2") + dRs("tb1_N_12") + dRs("tb1_N_22") + dRs("tb1_N_32") + dRs("tb1_N_42") + dRs("tb1_N_61A") + dRs("tb1_N_102") + dRs("tb1_N_52") + dRs("tb1_N_62") + dRs("tb1_N_41A") + dRs("tb1_N_45A") + dRs("tb1_N_82"))
                    dugisyuSQL_1 += ",N_92A =  " & (dRs("tb1_N_3") + dRs("tb1_N_13") + dRs("tb1_N_23") + dRs("tb1_N_33") + dRs("tb1_N_43") + dRs("tb1_N_62A") + dRs("tb1_N_103") + dRs("tb1_N_53") + dRs("tb1_N_63") + dRs("tb1_N_42A") + dRs("tb1_N_46A") + dRs("tb1_N_83"))
                    dugisyuSQL_1 += ",N_93A =  " & (dRs("tb1_N_4") + dRs("tb1_N_14") + dRs("tb1_N_24") + dRs("tb1_N_34") + dRs("tb1_N_44") + dRs("tb1_N_63A") + dRs("tb1_N_104") + dRs("tb1_N_54") + dRs("tb1_N_64") + dRs("tb1_N_43A") + dRs("tb1_N_47A") + dRs("tb1_N_84"))
                    ' N_94A adds only eleven terms, because the group led by N_2 to N_4 has no
                    ' fourth column here.
                    dugisyuSQL_1 += ",N_94A =  " & (dRs("tb1_N_15") + dRs("tb1_N_25") + dRs("tb1_N_35") + dRs("tb1_N_45") + dRs("tb1_N_64A") + dRs("tb1_N_105") + dRs("tb1_N_55") + dRs("tb1_N_65") + dRs("tb1_N_44A") + dRs("tb1_N_48A") + dRs("tb1_N_85"))
                    dugisyuSQL_1 += ",N_111 =  " & dRs("tb1_N_111")
                    dugisyuSQL_1 += ",N_112 =  " & dRs("tb1_N_112")
                    dugisyuSQL_1 += ",N_113 =  " & dRs("tb1_N_113")
                    dugisyuSQL_1 += ",N_114 =  " & dRs("tb1_N_114")
                    dugisyuSQL_1 += ",N_115 =  " & dRs("tb1_N_115")
                    ' N_116 is not selected and is always written as 0.
                    dugisyuSQL_1 += ",N_116 = 0"

                    '### 2020.04.15 VB6化
                    dugisyuSQL_1 += ",N_101A =  " & If(dRs("tb1_区分") = 0, CType(dRs("tb1_N_101A"), Object), 0)
                    ' For N_101A to N_107A, only rows with 区分 = 0 keep their sums, and every other
                    ' 区分 gets 0. The CType to Object gives both If branches one type, so the sum
                    ' and the literal 0 can share the expression.
                    dugisyuSQL_1 += ",N_102A =  " & If(dRs("tb1_区分") = 0, CType(dRs("tb1_N_102A"), Object), 0)
                    dugisyuSQL_1 += ",N_103A =  " & If(dRs("tb1_区分") = 0, CType(dRs("tb1_N_103A"), Object), 0)
                    dugisyuSQL_1 += ",N_104A =  " & If(dRs("tb1_区分") = 0, CType(dRs("tb1_N_104A"), Object), 0)
                    dugisyuSQL_1 += ",N_105A =  " & If(dRs("tb1_区分") = 0, CType(dRs("tb1_N_105A"), Object), 0)
                    dugisyuSQL_1 += ",N_106A =  " & If(dRs("tb1_区分") = 0, CType(dRs("tb1_N_106A"), Object), 0)
                    dugisyuSQL_1 += ",N_107A =  " & If(dRs("tb1_区分") = 0, CType(dRs("tb1_N_107A"), Object), 0)

                    ' The key reuses the grouped row's own values, so each UPDATE hits only the
                    ' 別表N年 row for that year, TCD, HCD and 区分. If no such row exists, nothing is
                    ' written for it and no error is raised.
                    dugisyuSQL_1 += " where NENDO = '" & dRs("tb1_NENDO") & "'" _
                                        & " And TCD = " & dRs("tb1_TCD") _
                                        & " And HCD = " & dRs("tb1_HCD") _
                                        & " And 区分 = " & dRs("tb1_区分") & ";"

                    ' Each UPDATE is executed at once, inside the read loop. A failure partway
                    ' leaves the earlier rows already updated.
                    db.ExecuteSql(dugisyuSQL_1)     '### 2020.04.15 VB6化

                Loop
            End If
            ' Reached only after every grouped row has been processed, or when there were none.
            ret = True
        Catch ex As Exception
            ' Wraps the error with the method name as a prefix and keeps the original exception as
            ' InnerException, so callers can trace it.
            Throw New Exception("別N更新年7 " & ex.Message, ex)
        Finally
            ' Runs on success and on failure alike, so the reader is released even when the query
            ' or an UPDATE throws.
            If dRs IsNot Nothing Then       '### 2020.04.15 VB6化
                dRs.Dispose()
            End If
        End Try


        ' Always True at this point, because the only other path out of the Try is the rethrow.
        Return ret

    End Function
End Class
End Namespace
