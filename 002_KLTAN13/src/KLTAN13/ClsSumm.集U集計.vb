' Totals the U columns of 別表U over an inclusive month range and writes those totals into the
' matching rows of 別表集U. A single grouped SELECT yields one row per TCD, HCD and 区分 combination.
' For each row, an UPDATE is built and run through db while the reader is still being read
' forward. The function returns True when it finishes, including when the range matches nothing,
' and any failure is rethrown with the method name put in front of the message.
Imports System.Data.Odbc
Imports KLTAN13.MainModule
Imports KLTAN13.DBUtil


Namespace KLTAN13
Partial Public Class ClsSumm

    'ある年月で集計して別表集に書き込む
    ''' <summary>
    ''' 集U集計(g開始月, g終了月)
    ''' </summary>
    Function 集U集計(ByVal g開始月 As String, ByVal g終了月 As String) As Boolean

        ' Declared outside the Try so the Finally block can dispose of it whatever happens.
        Dim rd As OdbcDataReader = Nothing
        集U集計 = False
        ' Each summed column gets a tb1_ alias, and the UPDATE below reads values back by those
        ' aliases, so a column added or removed here must also be added or removed there.
        Dim ssql As String = "select "

        ssql &= " TCD   as tb1_TCD"
        ssql &= ",HCD   as tb1_HCD"
        ssql &= ",区分  as tb1_区分"

        ssql &= ", sum(U_1) as tb1_U_1"
        ssql &= ", sum(U_2) as tb1_U_2"
        ssql &= ", sum(U_3) as tb1_U_3"
        ssql &= ", sum(U_4) as tb1_U_4"
        ssql &= ", sum(U_5) as tb1_U_5"
        ssql &= ", sum(U_21) as tb1_U_21"
        ssql &= ", sum(U_26) as tb1_U_26"
        ssql &= ", sum(U_27) as tb1_U_27"
        ssql &= ", sum(U_28) as tb1_U_28"
        ssql &= ", sum(U_29) as tb1_U_29"
        ssql &= ", sum(U_30) as tb1_U_30"
        ssql &= ", sum(U_31) as tb1_U_31"
        ssql &= ", sum(U_32) as tb1_U_32"
        ssql &= ", sum(U_33) as tb1_U_33"
        ssql &= ", sum(U_34) as tb1_U_34"
        ssql &= ", sum(U_35) as tb1_U_35"
        ssql &= ", sum(U_36) as tb1_U_36"
        ssql &= ", sum(U_37) as tb1_U_37"
        ssql &= ", sum(U_38) as tb1_U_38"
        ssql &= ", sum(U_39) as tb1_U_39"
        ssql &= ", sum(U_40) as tb1_U_40"
        ssql &= ", sum(U_41) as tb1_U_41"
        ssql &= ", sum(U_42) as tb1_U_42"
        ssql &= ", sum(U_43) as tb1_U_43"
        ssql &= ", sum(U_44) as tb1_U_44"
        ssql &= ", sum(U_45) as tb1_U_45"
        ssql &= ", sum(U_46) as tb1_U_46"
        ssql &= ", sum(U_47) as tb1_U_47"
        ssql &= ", sum(U_48) as tb1_U_48"
        ssql &= ", sum(U_49) as tb1_U_49"
        ssql &= ", sum(U_50) as tb1_U_50"
        ssql &= ", sum(U_51) as tb1_U_51"
        ssql &= ", sum(U_55) as tb1_U_55"
        ssql &= ", sum(U_56) as tb1_U_56"
        ssql &= ", sum(U_60) as tb1_U_60"
        ssql &= ", sum(U_61) as tb1_U_61"
        ssql &= ", sum(U_66) as tb1_U_66"
        ssql &= ", sum(U_71) as tb1_U_71"
        ssql &= ", sum(U_72) as tb1_U_72"
        ssql &= ", sum(U_73) as tb1_U_73"
        ssql &= ", sum(U_74) as tb1_U_74"
        ssql &= ", sum(U_75) as tb1_U_75"
        ssql &= ", sum(U_91) as tb1_U_91"
        ssql &= ", sum(U_92) as tb1_U_92"
        ssql &= ", sum(U_93) as tb1_U_93"
        ssql &= ", sum(U_94) as tb1_U_94"
        ssql &= ", sum(U_95) as tb1_U_95"


        ssql &= " from 別表U as tb1 "

        ' BETWEEN includes both end months, and values are compared in TUKI's own ordering, so
        ' passing the same month as start and end totals just that month. Doubling each single
        ' quote keeps a quote in either argument inside its literal.
        ssql &= "  where  tb1.TUKI between  " & "'" & Replace(g開始月, "'", "''") & "' and " & "'" & Replace(g終了月, "'", "''") & "'"
        ' Each result row is one TCD, HCD, 区分 combination, and it maps to exactly one UPDATE
        ' target below.
        ssql &= " group by tcd, hcd, 区分;"

        Try
            rd = db.ExecuteSql2(ssql, -1)
            ' When no rows fall in range, nothing is written, yet the function still reports
            ' success.
            If rd.HasRows = True Then

                While rd.Read = True


                    ' Existing 別表集U values are overwritten with the totals, not added to. A group
                    ' whose key has no row in 別表集U changes nothing, because no row is inserted.
                    Dim sql As String = "UPDATE 別表集U SET "

                    sql += " U_1 =  " & rd("tb1_U_1")
                    sql += ",U_2 =  " & rd("tb1_U_2")
                    sql += ",U_3 =  " & rd("tb1_U_3")
                    sql += ",U_4 =  " & rd("tb1_U_4")
                    sql += ",U_5 =  " & rd("tb1_U_5")

                    sql += ",U_21 =  " & rd("tb1_U_21")
                    sql += ",U_26 =  " & rd("tb1_U_26")
                    sql += ",U_27 =  " & rd("tb1_U_27")
                    sql += ",U_28 =  " & rd("tb1_U_28")
                    sql += ",U_29 =  " & rd("tb1_U_29")
                    sql += ",U_30 =  " & rd("tb1_U_30")
                    sql += ",U_31 =  " & rd("tb1_U_31")
                    sql += ",U_32 =  " & rd("tb1_U_32")
                    sql += ",U_33 =  " & rd("tb1_U_33")
                    sql += ",U_34 =  " & rd("tb1_U_34")
                    sql += ",U_35 =  " & rd("tb1_U_35")
                    sql += ",U_36 =  " & rd("tb1_U_36")
                    sql += ",U_37 =  " & rd("tb1_U_37")
                    sql += ",U_38 =  " & rd("tb1_U_38")
                    sql += ",U_39 =  " & rd("tb1_U_39")
                    sql += ",U_40 =  " & rd("tb1_U_40")
                    sql += ",U_41 =  " & rd("tb1_U_41")
                    sql += ",U_42 =  " & rd("tb1_U_42")
                    sql += ",U_43 =  " & rd("tb1_U_43")
                    sql += ",U_44 =  " & rd("tb1_U_44")
                    sql += ",U_45 =  " & rd("tb1_U_45")
                    sql += ",U_46 =  " & rd("tb1_U_46")
                    sql += ",U_47 =  " & rd("tb1_U_47")
                    sql += ",U_48 =  " & rd("tb1_U_48")
                    sql += ",U_49 =  " & rd("tb1_U_49")
                    sql += ",U_50 =  " & rd("tb1_U_50")
                    sql += ",U_51 =  " & rd("tb1_U_51")
                    sql += ",U_55 =  " & rd("tb1_U_55")
                    sql += ",U_56 =  " & rd("tb1_U_56")
                    sql += ",U_60 =  " & rd("tb1_U_60")
                    sql += ",U_61 =  " & rd("tb1_U_61")
                    sql += ",U_66 =  " & rd("tb1_U_66")
                    sql += ",U_71 =  " & rd("tb1_U_71")
                    sql += ",U_72 =  " & rd("tb1_U_72")
                    sql += ",U_73 =  " & rd("tb1_U_73")
                    sql += ",U_74 =  " & rd("tb1_U_74")
                    sql += ",U_75 =  " & rd("tb1_U_75")
                    sql += ",U_91 =  " & rd("tb1_U_91")
                    sql += ",U_92 =  " & rd("tb1_U_92")
                    sql += ",U_93 =  " & rd("tb1_U_93")
                    sql += ",U_94 =  " & rd("tb1_U_94")
                    sql += ",U_95 =  " & rd("tb1_U_95")



                    ' The three key values are placed unquoted, exactly as the reader returns
                    ' them, and they match the grouping columns of the SELECT.
                    sql += " where TCD = " & rd("tb1_TCD") & " and HCD = " & rd("tb1_HCD") & " and 区分 = " & rd("tb1_区分") & ";"
                    ' Each group is written as its own statement, in reader order. If one throws,
                    ' the loop stops and the remaining groups are not written.
                    db.ExecuteSql(sql, -1)
                End While
            End If
            集U集計 = True
        Catch ex As Exception
            ' The original exception is kept as InnerException and the message is prefixed with
            ' the method name. On failure, the caller therefore gets an exception instead of a
            ' False result.
            Throw New Exception("集U集計 " & ex.Message, ex)
        Finally
            ' This runs on both success and failure, so the reader is released even when an UPDATE
            ' throws.
            If rd IsNot Nothing Then
                rd.Dispose()
            End If
        End Try


    End Function


End Class
End Namespace
