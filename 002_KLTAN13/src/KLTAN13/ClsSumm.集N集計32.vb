' Totals the detail table 別表N over an inclusive range of months and writes the results into the
' matching rows of 別表集N. One grouped SELECT sums every N_ column for each TCD, HCD and 区分 key. The
' rows are then read one by one, and each becomes its own UPDATE. Some columns are copied as they
' are, some are merged in pairs, and N_91A to N_94A receive cross-column totals. The reader is
' shared by the loop and the Finally block, which disposes it whatever the outcome.
Namespace KLTAN13
Partial Public Class ClsSumm


    ''' <summary>
    ''' The two month strings bound the TUKI filter and are compared as text by the SQL BETWEEN, so
    ''' both must use the same format as TUKI for the range to select the intended rows.
    ''' </summary>
    Public Function 集N集計32(ByVal g開始月 As String, ByVal g終了月 As String) As Boolean

        ' Declared outside the Try so that the Finally block can dispose it even if the query or
        ' any UPDATE throws.
        Dim dbDR As Odbc.OdbcDataReader = Nothing
        Dim ret As Boolean = False

        Dim strSQL As String
        ' Every aggregate is aliased with a tb1_ prefix, and the loop below reads the values back
        ' by exactly these aliases, so renaming one here means renaming its lookup too.
        strSQL = "select "
        strSQL = strSQL & " TCD   as tb1_TCD"
        strSQL = strSQL & ",HCD   as tb1_HCD"
        strSQL = strSQL & ",区分  as tb1_区分"
        strSQL = strSQL & ", sum(N_2) as tb1_N_2"
        strSQL = strSQL & ", sum(N_3) as tb1_N_3"
        strSQL = strSQL & ", sum(N_4) as tb1_N_4"
        strSQL = strSQL & ", sum(N_12) as tb1_N_12"
        strSQL = strSQL & ", sum(N_13) as tb1_N_13"
        strSQL = strSQL & ", sum(N_14) as tb1_N_14"
        strSQL = strSQL & ", sum(N_15) as tb1_N_15"
        strSQL = strSQL & ", sum(N_22) as tb1_N_22"
        strSQL = strSQL & ", sum(N_23) as tb1_N_23"
        strSQL = strSQL & ", sum(N_24) as tb1_N_24"
        strSQL = strSQL & ", sum(N_25) as tb1_N_25"
        strSQL = strSQL & ", sum(N_32) as tb1_N_32"
        strSQL = strSQL & ", sum(N_33) as tb1_N_33"
        strSQL = strSQL & ", sum(N_34) as tb1_N_34"
        strSQL = strSQL & ", sum(N_35) as tb1_N_35"
        strSQL = strSQL & ", sum(N_42) as tb1_N_42"
        strSQL = strSQL & ", sum(N_43) as tb1_N_43"
        strSQL = strSQL & ", sum(N_44) as tb1_N_44"
        strSQL = strSQL & ", sum(N_45) as tb1_N_45"
        strSQL = strSQL & ", sum(N_61A) as tb1_N_61A"
        strSQL = strSQL & ", sum(N_62A) as tb1_N_62A"
        strSQL = strSQL & ", sum(N_63A) as tb1_N_63A"
        strSQL = strSQL & ", sum(N_64A) as tb1_N_64A"
        strSQL = strSQL & ", sum(N_102) as tb1_N_102"
        strSQL = strSQL & ", sum(N_103) as tb1_N_103"
        strSQL = strSQL & ", sum(N_104) as tb1_N_104"
        strSQL = strSQL & ", sum(N_105) as tb1_N_105"
        strSQL = strSQL & ", sum(N_52) as tb1_N_52"
        strSQL = strSQL & ", sum(N_53) as tb1_N_53"
        strSQL = strSQL & ", sum(N_54) as tb1_N_54"
        strSQL = strSQL & ", sum(N_55) as tb1_N_55"
        strSQL = strSQL & ", sum(N_62) as tb1_N_62"
        strSQL = strSQL & ", sum(N_63) as tb1_N_63"
        strSQL = strSQL & ", sum(N_64) as tb1_N_64"
        strSQL = strSQL & ", sum(N_65) as tb1_N_65"
        ' N_72 to N_75 are never written back under their own names; they are only added into N_62
        ' to N_65 and into the four totals.
        strSQL = strSQL & ", sum(N_72) as tb1_N_72"
        strSQL = strSQL & ", sum(N_73) as tb1_N_73"
        strSQL = strSQL & ", sum(N_74) as tb1_N_74"
        strSQL = strSQL & ", sum(N_75) as tb1_N_75"
        strSQL = strSQL & ", sum(N_41A) as tb1_N_41A"
        strSQL = strSQL & ", sum(N_42A) as tb1_N_42A"
        strSQL = strSQL & ", sum(N_43A) as tb1_N_43A"
        strSQL = strSQL & ", sum(N_44A) as tb1_N_44A"
        strSQL = strSQL & ", sum(N_45A) as tb1_N_45A"
        strSQL = strSQL & ", sum(N_46A) as tb1_N_46A"
        strSQL = strSQL & ", sum(N_47A) as tb1_N_47A"
        strSQL = strSQL & ", sum(N_48A) as tb1_N_48A"
        strSQL = strSQL & ", sum(N_109A) as tb1_N_109A"
        strSQL = strSQL & ", sum(N_110A) as tb1_N_110A"
        strSQL = strSQL & ", sum(N_111A) as tb1_N_111A"
        strSQL = strSQL & ", sum(N_112A) as tb1_N_112A"
        strSQL = strSQL & ", sum(N_113A) as tb1_N_113A"
        strSQL = strSQL & ", sum(N_114A) as tb1_N_114A"
        strSQL = strSQL & ", sum(N_115A) as tb1_N_115A"
        strSQL = strSQL & ", sum(N_116A) as tb1_N_116A"
        strSQL = strSQL & ", sum(N_82) as tb1_N_82"
        strSQL = strSQL & ", sum(N_83) as tb1_N_83"
        strSQL = strSQL & ", sum(N_84) as tb1_N_84"
        strSQL = strSQL & ", sum(N_85) as tb1_N_85"
        ' N_111 to N_115 are copied through unchanged and take no part in the N_91A to N_94A
        ' totals.
        strSQL = strSQL & ", sum(N_111) as tb1_N_111"
        strSQL = strSQL & ", sum(N_112) as tb1_N_112"
        strSQL = strSQL & ", sum(N_113) as tb1_N_113"
        strSQL = strSQL & ", sum(N_114) as tb1_N_114"
        strSQL = strSQL & ", sum(N_115) as tb1_N_115"
        strSQL = strSQL & " from 別表N as tb1 "

        ' Single quotes in the month strings are doubled, so a value such as a'b becomes 'a''b'
        ' and cannot close the literal early. BETWEEN includes both end months. Rows with 区分 = 0
        ' are left out of every sum.
        strSQL = strSQL & "  where  tb1.TUKI between  '" & Replace(g開始月, "'", "''") & "' and '" & Replace(g終了月, "'", "''") & "' and tb1.区分 <> 0 "

        ' The grouping keys are the same three columns that the UPDATE matches on, so each result
        ' row addresses at most one key in 別表集N.
        strSQL = strSQL & " group by tcd, hcd, 区分;"
        Try

            dbDR = db.ExecuteSql2(strSQL, -1)
            ' With no detail rows in the range, no UPDATE runs and the method still reports
            ' success.
            If dbDR.HasRows Then
                While dbDR.Read()
                    ' An UPDATE only changes rows that already exist in 別表集N, so a key with no row
                    ' there is summed but silently written nowhere.
                    strSQL = "UPDATE 別表集N SET "
                    strSQL += " N_2 =  " & dbDR("tb1_N_2")
                    strSQL += ",N_3 =  " & dbDR("tb1_N_3")
                    strSQL += ",N_4 =  " & dbDR("tb1_N_4")
                    strSQL += ",N_12 =  " & dbDR("tb1_N_12")
                    strSQL += ",N_13 =  " & dbDR("tb1_N_13")
                    strSQL += ",N_14 =  " & dbDR("tb1_N_14")
                    strSQL += ",N_15 =  " & dbDR("tb1_N_15")
                    strSQL += ",N_22 =  " & dbDR("tb1_N_22")
                    strSQL += ",N_23 =  " & dbDR("tb1_N_23")
                    strSQL += ",N_24 =  " & dbDR("tb1_N_24")
                    strSQL += ",N_25 =  " & dbDR("tb1_N_25")
                    strSQL += ",N_32 =  " & dbDR("tb1_N_32")
                    strSQL += ",N_33 =  " & dbDR("tb1_N_33")
                    strSQL += ",N_34 =  " & dbDR("tb1_N_34")
                    strSQL += ",N_35 =  " & dbDR("tb1_N_35")
                    strSQL += ",N_42 =  " & dbDR("tb1_N_42")
                    strSQL += ",N_43 =  " & dbDR("tb1_N_43")
                    strSQL += ",N_44 =  " & dbDR("tb1_N_44")
                    strSQL += ",N_45 =  " & dbDR("tb1_N_45")
                    strSQL += ",N_61A =  " & dbDR("tb1_N_61A")
                    strSQL += ",N_62A =  " & dbDR("tb1_N_62A")
                    strSQL += ",N_63A =  " & dbDR("tb1_N_63A")
                    strSQL += ",N_64A =  " & dbDR("tb1_N_64A")
                    strSQL += ",N_102 =  " & dbDR("tb1_N_102")
                    strSQL += ",N_103 =  " & dbDR("tb1_N_103")
                    strSQL += ",N_104 =  " & dbDR("tb1_N_104")
                    strSQL += ",N_105 =  " & dbDR("tb1_N_105")
                    strSQL += ",N_52 =  " & dbDR("tb1_N_52")
                    strSQL += ",N_53 =  " & dbDR("tb1_N_53")
                    strSQL += ",N_54 =  " & dbDR("tb1_N_54")
                    strSQL += ",N_55 =  " & dbDR("tb1_N_55")
                    ' In VB, + binds tighter than &, so the two values are added as numbers before
                    ' they are joined to the text. If N_62 sums to 5 and N_72 to 3, the statement
                    ' gets N_62 = 8 and not "53".
                    strSQL += ",N_62 =  " & dbDR("tb1_N_62") + dbDR("tb1_N_72")
                    strSQL += ",N_63 =  " & dbDR("tb1_N_63") + dbDR("tb1_N_73")
                    strSQL += ",N_64 =  " & dbDR("tb1_N_64") + dbDR("tb1_N_74")
                    strSQL += ",N_65 =  " & dbDR("tb1_N_65") + dbDR("tb1_N_75")
                    strSQL += ",N_41A =  " & dbDR("tb1_N_41A")
                    strSQL += ",N_42A =  " & dbDR("tb1_N_42A")
                    strSQL += ",N_43A =  " & dbDR("tb1_N_43A")
                    strSQL += ",N_44A =  " & dbDR("tb1_N_44A")
                    strSQL += ",N_45A =  " & dbDR("tb1_N_45A")
                    strSQL += ",N_46A =  " & dbDR("tb1_N_46A")
                    strSQL += ",N_47A =  " & dbDR("tb1_N_47A")
                    strSQL += ",N_48A =  " & dbDR("tb1_N_48A")
                    strSQL += ",N_109A =  " & dbDR("tb1_N_109A")
                    strSQL += ",N_110A =  " & dbDR("tb1_N_110A")
                    strSQL += ",N_111A =  " & dbDR("tb1_N_111A")
                    strSQL += ",N_112A =  " & dbDR("tb1_N_112A")
                    strSQL += ",N_113A =  " & dbDR("tb1_N_113A")
                    strSQL += ",N_114A =  " & dbDR("tb1_N_114A")
                    strSQL += ",N_115A =  " & dbDR("tb1_N_115A")
                    strSQL += ",N_116A =  " & dbDR("tb1_N_116A")
                    strSQL += ",N_82 =  " & dbDR("tb1_N_82")
                    strSQL += ",N_83 =  " & dbDR("tb1_N_83")
                    strSQL += ",N_84 =  " & dbDR("tb1_N_84")
                    strSQL += ",N_85 =  " & dbDR("tb1_N_85")
                    ' Each of N_91A to N_94A adds 14 summed values from one position of the column
                    ' groups, with N_62 and N_72 merged first. For example, if every term is 1
                    ' except N_62 = 2 and N_72 = 3, then N_91A = 12 × 1 + (2 + 3) = 17.
                    strSQL += ",N_91A =  " & dbDR("tb1_N_2") + dbDR("tb1_N_12") + dbDR("tb1_N_22") + dbDR("tb1_N_32") + dbDR("tb1_N_42") + dbDR("tb1_N_61A") + dbDR("tb1_N_102") + dbDR("tb1_N_52") + (dbDR("tb1_N_62") + dbDR("tb1_N_72")) + dbDR("tb1_N_41A") + dbDR("tb1_N_45A") + dbDR("tb1_N_109A") + dbDR("tb1_N_113A") + dbDR("tb1_N_82")
                    strSQL += ",N_92A =  " & dbDR("tb1_N_3") + dbDR("tb1_N_13") + dbDR("tb1_N_23") + dbDR("tb1_N_33") + dbDR("tb1_N_43") + dbDR("tb1_N_62A") + dbDR("tb1_N_103") + dbDR("tb1_N_53") + (dbDR("tb1_N_63") + dbDR("tb1_N_73")) + dbDR("tb1_N_42A") + dbDR("tb1_N_46A") + dbDR("tb1_N_110A") + dbDR("tb1_N_114A") + dbDR("tb1_N_83")
                    strSQL += ",N_93A =  " & dbDR("tb1_N_4") + dbDR("tb1_N_14") + dbDR("tb1_N_24") + dbDR("tb1_N_34") + dbDR("tb1_N_44") + dbDR("tb1_N_63A") + dbDR("tb1_N_104") + dbDR("tb1_N_54") + (dbDR("tb1_N_64") + dbDR("tb1_N_74")) + dbDR("tb1_N_43A") + dbDR("tb1_N_47A") + dbDR("tb1_N_111A") + dbDR("tb1_N_115A") + dbDR("tb1_N_84")
                    ' The total starts from the literal 0 in the place where the other three
                    ' totals use N_2, N_3 or N_4, because no matching fourth column of that group
                    ' is selected.
                    strSQL += ",N_94A =  " & 0 + dbDR("tb1_N_15") + dbDR("tb1_N_25") + dbDR("tb1_N_35") + dbDR("tb1_N_45") + dbDR("tb1_N_64A") + dbDR("tb1_N_105") + dbDR("tb1_N_55") + (dbDR("tb1_N_65") + dbDR("tb1_N_75")) + dbDR("tb1_N_44A") + dbDR("tb1_N_48A") + dbDR("tb1_N_112A") + dbDR("tb1_N_116A") + dbDR("tb1_N_85")
                    strSQL += ",N_111 =  " & dbDR("tb1_N_111")
                    strSQL += ",N_112 =  " & dbDR("tb1_N_112")
                    strSQL += ",N_113 =  " & dbDR("tb1_N_113")
                    strSQL += ",N_114 =  " & dbDR("tb1_N_114")
                    strSQL += ",N_115 =  " & dbDR("tb1_N_115")

                    ' The key values are joined in without quotes, so they must render as literals
                    ' that the TCD, HCD and 区分 columns accept.
                    strSQL += " where TCD = " & dbDR("tb1_TCD") & " And HCD = " & dbDR("tb1_HCD") & " And 区分 = " & dbDR("tb1_区分") & ";"

                    ' Statements run one at a time while the reader is still open. No transaction
                    ' is opened here, so an error partway through leaves the earlier keys already
                    ' updated.
                    db.ExecuteSql(strSQL, -1)

                End While
            End If

            ' Set only after every grouped row has been written.
            ret = True

        Catch ex As Exception
            ' The method name is added to the message so that the caller can tell which summary
            ' failed, and the original exception is kept as the inner exception.
            Throw New Exception("集N集計32 " & ex.Message, ex)
        Finally
            If dbDR IsNot Nothing Then
                dbDR.Dispose()
            End If
        End Try

        ' Because every failure is rethrown, the value seen by a caller is always True.
        Return (ret)

    End Function

End Class
End Namespace
