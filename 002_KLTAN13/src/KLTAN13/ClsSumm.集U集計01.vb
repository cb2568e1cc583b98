' Totals the 別表U figures for a range of months and copies those totals into 別表集U. A single grouped
' SELECT, run through db.ExecuteSql2, returns one row per TCD, HCD and 区分 in the range. For each
' row, one UPDATE is built and passed to db.ExecuteSql while the reader is still open. The reader
' is disposed on every path, and any error is rethrown with the method name added.
Imports System.Data.Odbc
Imports System.Web
Imports KLTAN13.ClsCommon

Namespace KLTAN13
Partial Public Class ClsSumm
    ''' <summary>
    ''' Sums the 別表U values for every month from g開始月 to g終了月, both inclusive, per TCD, HCD and 区分,
    ''' and writes each group's sums into the 別表集U row with the same TCD, HCD and 区分. It returns True
    ''' when the loop completes and throws on any error, so False is only the starting value.
    ''' </summary>
    Function 集U集計01(g開始月 As String, g終了月 As String) As Boolean
        集U集計01 = False

        ' The reader starts as Nothing so that the Finally block can tell whether ExecuteSql2 ever
        ' returned one before it disposes it.
        Dim dr As OdbcDataReader
        dr = Nothing
        ' Every summed column gets a tb1_ alias, and the loop reads the values back by those
        ' aliases. Adding a U column therefore means adding it both here and in the UPDATE list,
        ' with the same alias.
        Dim SQLstr As String = "select "
        SQLstr = SQLstr + " TCD   as tb1_TCD"
        SQLstr = SQLstr + ",HCD   as tb1_HCD"
        SQLstr = SQLstr + ",区分  as tb1_区分"
        SQLstr = SQLstr + ", sum(U_1) as tb1_U_1"
        SQLstr = SQLstr + ", sum(U_2) as tb1_U_2"
        SQLstr = SQLstr + ", sum(U_3) as tb1_U_3"
        SQLstr = SQLstr + ", sum(U_4) as tb1_U_4"
        SQLstr = SQLstr + ", sum(U_5) as tb1_U_5"
        SQLstr = SQLstr + ", sum(U_21) as tb1_U_21"
        SQLstr = SQLstr + ", sum(U_26) as tb1_U_26"
        SQLstr = SQLstr + ", sum(U_27) as tb1_U_27"
        SQLstr = SQLstr + ", sum(U_28) as tb1_U_28"
        SQLstr = SQLstr + ", sum(U_29) as tb1_U_29"
        SQLstr = SQLstr + ", sum(U_30) as tb1_U_30"
        SQLstr = SQLstr + ", sum(U_31) as tb1_U_31"
        SQLstr = SQLstr + ", sum(U_32) as tb1_U_32"
        SQLstr = SQLstr + ", sum(U_33) as tb1_U_33"
        SQLstr = SQLstr + ", sum(U_34) as tb1_U_34"
        SQLstr = SQLstr + ", sum(U_35) as tb1_U_35"
        SQLstr = SQLstr + ", sum(U_36) as tb1_U_36"
        SQLstr = SQLstr + ", sum(U_37) as tb1_U_37"
        SQLstr = SQLstr + ", sum(U_38) as tb1_U_38"
        SQLstr = SQLstr + ", sum(U_39) as tb1_U_39"
        SQLstr = SQLstr + ", sum(U_40) as tb1_U_40"
        SQLstr = SQLstr + ", sum(U_41) as tb1_U_41"
        SQLstr = SQLstr + ", sum(U_42) as tb1_U_42"
        SQLstr = SQLstr + ", sum(U_43) as tb1_U_43"
        SQLstr = SQLstr + ", sum(U_44) as tb1_U_44"
        SQLstr = SQLstr + ", sum(U_45) as tb1_U_45"
        ' U_81 to U_85 come between U_45 and U_46 in both this list and the UPDATE list. The
        ' values are matched by alias name, not by position, so this ordering has no effect on the
        ' result.
        SQLstr = SQLstr + ", sum(U_81) as tb1_U_81"
        SQLstr = SQLstr + ", sum(U_82) as tb1_U_82"
        SQLstr = SQLstr + ", sum(U_83) as tb1_U_83"
        SQLstr = SQLstr + ", sum(U_84) as tb1_U_84"
        SQLstr = SQLstr + ", sum(U_85) as tb1_U_85"
        SQLstr = SQLstr + ", sum(U_46) as tb1_U_46"
        SQLstr = SQLstr + ", sum(U_47) as tb1_U_47"
        SQLstr = SQLstr + ", sum(U_48) as tb1_U_48"
        SQLstr = SQLstr + ", sum(U_49) as tb1_U_49"
        SQLstr = SQLstr + ", sum(U_50) as tb1_U_50"
        SQLstr = SQLstr + ", sum(U_51) as tb1_U_51"
        SQLstr = SQLstr + ", sum(U_55) as tb1_U_55"
        SQLstr = SQLstr + ", sum(U_56) as tb1_U_56"
        SQLstr = SQLstr + ", sum(U_60) as tb1_U_60"
        SQLstr = SQLstr + ", sum(U_61) as tb1_U_61"
        SQLstr = SQLstr + ", sum(U_66) as tb1_U_66"
        SQLstr = SQLstr + ", sum(U_71) as tb1_U_71"
        SQLstr = SQLstr + ", sum(U_72) as tb1_U_72"
        SQLstr = SQLstr + ", sum(U_73) as tb1_U_73"
        SQLstr = SQLstr + ", sum(U_74) as tb1_U_74"
        SQLstr = SQLstr + ", sum(U_75) as tb1_U_75"
        SQLstr = SQLstr + ", sum(U_91) as tb1_U_91"
        SQLstr = SQLstr + ", sum(U_92) as tb1_U_92"
        SQLstr = SQLstr + ", sum(U_93) as tb1_U_93"
        SQLstr = SQLstr + ", sum(U_94) as tb1_U_94"
        SQLstr = SQLstr + ", sum(U_95) as tb1_U_95"
        SQLstr = SQLstr + " from 別表U as tb1 "
        ' Both bounds are sent as quoted literals, and any single quote inside them is doubled so
        ' it stays part of the literal. For example, ab'c becomes 'ab''c'. BETWEEN includes both
        ' ends. If g開始月 is later than g終了月, nothing matches and no groups come back.
        SQLstr = SQLstr + "  where  tb1.TUKI between  '" & Replace(g開始月, "'", "''") & "' and '" & Replace(g終了月, "'", "''") & "'"
        ' Each distinct combination of TCD, HCD and 区分 gives one result row, and so exactly one
        ' UPDATE below.
        SQLstr = SQLstr + " group by tcd, hcd, 区分;"
        Dim SumSQLstr As String = ""
        Try
            dr = db.ExecuteSql2(SQLstr, -1)
            ' With no rows the loop is skipped, no UPDATE is run, and the method still returns
            ' True.
            If dr.HasRows Then
                While dr.Read
                    ' The statement is assigned fresh here rather than appended to, so nothing
                    ' from the previous group's UPDATE carries over.
                    SumSQLstr = "UPDATE 別表集U SET "
                    ' Each sum is turned into text and placed directly into the statement, not
                    ' passed as a parameter. The text the reader produces for a value is exactly
                    ' what the database receives.
                    SumSQLstr += " U_1 =  " & dr("tb1_U_1")
                    SumSQLstr += ",U_2 =  " & dr("tb1_U_2")
                    SumSQLstr += ",U_3 =  " & dr("tb1_U_3")
                    SumSQLstr += ",U_4 =  " & dr("tb1_U_4")
                    SumSQLstr += ",U_5 =  " & dr("tb1_U_5")
                    SumSQLstr += ",U_21 =  " & dr("tb1_U_21")
                    SumSQLstr += ",U_26 =  " & dr("tb1_U_26")
                    SumSQLstr += ",U_27 =  " & dr("tb1_U_27")
                    SumSQLstr += ",U_28 =  " & dr("tb1_U_28")
                    SumSQLstr += ",U_29 =  " & dr("tb1_U_29")
                    SumSQLstr += ",U_30 =  " & dr("tb1_U_30")
                    SumSQLstr += ",U_31 =  " & dr("tb1_U_31")
                    SumSQLstr += ",U_32 =  " & dr("tb1_U_32")
                    SumSQLstr += ",U_33 =  " & dr("tb1_U_33")
                    SumSQLstr += ",U_34 =  " & dr("tb1_U_34")
                    SumSQLstr += ",U_35 =  " & dr("tb1_U_35")
                    SumSQLstr += ",U_36 =  " & dr("tb1_U_36")
                    SumSQLstr += ",U_37 =  " & dr("tb1_U_37")
                    SumSQLstr += ",U_38 =  " & dr("tb1_U_38")
                    SumSQLstr += ",U_39 =  " & dr("tb1_U_39")
                    SumSQLstr += ",U_40 =  " & dr("tb1_U_40")
                    SumSQLstr += ",U_41 =  " & dr("tb1_U_41")
                    SumSQLstr += ",U_42 =  " & dr("tb1_U_42")
                    SumSQLstr += ",U_43 =  " & dr("tb1_U_43")
                    SumSQLstr += ",U_44 =  " & dr("tb1_U_44")
                    SumSQLstr += ",U_45 =  " & dr("tb1_U_45")
                    SumSQLstr += ",U_81 =  " & dr("tb1_U_81")
                    SumSQLstr += ",U_82 =  " & dr("tb1_U_82")
                    SumSQLstr += ",U_83 =  " & dr("tb1_U_83")
                    SumSQLstr += ",U_84 =  " & dr("tb1_U_84")
                    SumSQLstr += ",U_85 =  " & dr("tb1_U_85")
                    SumSQLstr += ",U_46 =  " & dr("tb1_U_46")
                    SumSQLstr += ",U_47 =  " & dr("tb1_U_47")
                    SumSQLstr += ",U_48 =  " & dr("tb1_U_48")
                    SumSQLstr += ",U_49 =  " & dr("tb1_U_49")
                    SumSQLstr += ",U_50 =  " & dr("tb1_U_50")
                    SumSQLstr += ",U_51 =  " & dr("tb1_U_51")
                    SumSQLstr += ",U_55 =  " & dr("tb1_U_55")
                    SumSQLstr += ",U_56 =  " & dr("tb1_U_56")
                    SumSQLstr += ",U_60 =  " & dr("tb1_U_60")
                    SumSQLstr += ",U_61 =  " & dr("tb1_U_61")
                    SumSQLstr += ",U_66 =  " & dr("tb1_U_66")
                    SumSQLstr += ",U_71 =  " & dr("tb1_U_71")
                    SumSQLstr += ",U_72 =  " & dr("tb1_U_72")
                    SumSQLstr += ",U_73 =  " & dr("tb1_U_73")
                    SumSQLstr += ",U_74 =  " & dr("tb1_U_74")
                    SumSQLstr += ",U_75 =  " & dr("tb1_U_75")
                    SumSQLstr += ",U_91 =  " & dr("tb1_U_91")
                    SumSQLstr += ",U_92 =  " & dr("tb1_U_92")
                    SumSQLstr += ",U_93 =  " & dr("tb1_U_93")
                    SumSQLstr += ",U_94 =  " & dr("tb1_U_94")
                    SumSQLstr += ",U_95 =  " & dr("tb1_U_95")
                    ' The codes are appended without quotes, so they appear as bare literals. A
                    ' TCD, HCD and 区分 with no row in 別表集U is not inserted; the UPDATE simply
                    ' changes nothing.
                    SumSQLstr += " where TCD = " & dr("tb1_TCD") & " and HCD = " & dr("tb1_HCD") & " and 区分 = " & dr("tb1_区分") & ";"

                    ' Each group's UPDATE runs as soon as it is built, before the next row is
                    ' read. Nothing here opens a transaction, so if a later statement throws, the
                    ' groups already written stay written and the remaining groups are not
                    ' processed.
                    db.ExecuteSql(SumSQLstr, -1)

                End While

            End If

            集U集計01 = True
        Catch ex As Exception
            ' The original exception is kept as InnerException, and its message is prefixed with
            ' the method name. A failure therefore reads as "集U集計01 " followed by the underlying
            ' message.
            Throw New Exception("集U集計01 " + ex.Message, ex)
        Finally
            ' Runs on both success and failure. The null check covers the case where ExecuteSql2
            ' threw before a reader was assigned.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

    End Function

End Class
End Namespace
