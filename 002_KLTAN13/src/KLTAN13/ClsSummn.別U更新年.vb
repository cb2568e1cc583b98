' Totals the U columns of 別表U over a range of months for one TCD and HCD pair taken from
' class-level values, and writes each total into the matching row of 別表U年. A single grouped SELECT
' is read row by row, and each result row becomes one UPDATE sent through the same db object while
' the reader is still open. Besides copying the summed columns, five extra columns, U_91 to U_95,
' are filled with sums of fixed groups of them. Rows are only updated, so a year row missing from
' 別表U年 gets nothing.
Imports System.Data.Odbc
Namespace KLTAN13

Partial Public Class ClsSummn

    ''' <summary>
    ''' gSYM and gEYM bound TUKI inclusively. Since both are quoted as text, they are compared as
    ''' strings, so they must share one format for the range to hold.
    ''' </summary>
    Public Function 別U更新年(ByVal gSYM As String, ByVal gEYM As String) As Boolean
        Dim dbReader As OdbcDataReader = Nothing
        Dim retValue As Boolean = False
        Dim mSQL As String
        mSQL = "Select "
        mSQL &= " NENDO As tb1_NENDO"
        mSQL &= ",TCD   As tb1_TCD"
        mSQL &= ",HCD   As tb1_HCD"

        mSQL &= ", sum(U_1) As tb1_U_1"
        mSQL &= ", sum(U_2) As tb1_U_2"
        mSQL &= ", sum(U_3) As tb1_U_3"
        mSQL &= ", sum(U_4) As tb1_U_4"
        mSQL &= ", sum(U_5) As tb1_U_5"
        mSQL &= ", sum(U_21) As tb1_U_21"
        mSQL &= ", sum(U_26) As tb1_U_26"
        mSQL &= ", sum(U_27) As tb1_U_27"
        mSQL &= ", sum(U_28) As tb1_U_28"
        mSQL &= ", sum(U_29) As tb1_U_29"
        mSQL &= ", sum(U_30) As tb1_U_30"
        mSQL &= ", sum(U_31) As tb1_U_31"
        mSQL &= ", sum(U_32) As tb1_U_32"
        mSQL &= ", sum(U_33) As tb1_U_33"
        mSQL &= ", sum(U_34) As tb1_U_34"
        mSQL &= ", sum(U_35) As tb1_U_35"
        mSQL &= ", sum(U_36) As tb1_U_36"
        mSQL &= ", sum(U_37) As tb1_U_37"
        mSQL &= ", sum(U_38) As tb1_U_38"
        mSQL &= ", sum(U_39) As tb1_U_39"
        mSQL &= ", sum(U_40) As tb1_U_40"
        mSQL &= ", sum(U_41) As tb1_U_41"
        mSQL &= ", sum(U_42) As tb1_U_42"
        mSQL &= ", sum(U_43) As tb1_U_43"
        mSQL &= ", sum(U_44) As tb1_U_44"
        mSQL &= ", sum(U_45) As tb1_U_45"
        mSQL &= ", sum(U_46) As tb1_U_46"
        mSQL &= ", sum(U_47) As tb1_U_47"
        mSQL &= ", sum(U_48) As tb1_U_48"
        mSQL &= ", sum(U_49) As tb1_U_49"
        mSQL &= ", sum(U_50) As tb1_U_50"
        mSQL &= ", sum(U_51) As tb1_U_51"
        mSQL &= ", sum(U_55) As tb1_U_55"
        mSQL &= ", sum(U_56) As tb1_U_56"
        mSQL &= ", sum(U_60) As tb1_U_60"
        mSQL &= ", sum(U_61) As tb1_U_61"
        mSQL &= ", sum(U_66) As tb1_U_66"
        mSQL &= ", sum(U_71) As tb1_U_71"
        mSQL &= ", sum(U_72) As tb1_U_72"
        mSQL &= ", sum(U_73) As tb1_U_73"
        mSQL &= ", sum(U_74) As tb1_U_74"
        mSQL &= ", sum(U_75) As tb1_U_75"
        mSQL &= " from 別表U As tb1 "

        mSQL &= "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString
        mSQL &= " And tb1.HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString
        ' Each single quote is doubled so a quote in the input stays inside the literal instead of
        ' ending it.
        mSQL &= " And tb1.TUKI between '" & Replace(gSYM, "'", "''") & "' and '" & Replace(gEYM, "'", "''") & "'"
        ' 001 is the number 1. Together with the equality on HCD above, rows are found only when
        ' the fixed HCD value lies between 1 and 887.
        mSQL &= " and tb1.HCD between 001 and 887 "

        ' TCD and HCD are already pinned by the WHERE clause, so in practice there is one result
        ' row per NENDO found in the month range.
        mSQL &= " group by nendo, tcd, hcd;"

        Try
            dbReader = db.ExecuteSql2(mSQL)
            ' If no rows match, no UPDATE runs and the function still returns True.
            If dbReader.HasRows Then
                Dim strSQL As String
                Do While dbReader.Read = True
                    strSQL = "UPDATE 別表U年 SET "
                    ' Each summed column is written as its own text form straight into the SQL,
                    ' without quotes, so the value must print as a valid SQL number.
                    strSQL += " U_1 =  " & dbReader.Item("tb1_U_1")
                    strSQL += ",U_2 =  " & dbReader.Item("tb1_U_2")
                    strSQL += ",U_3 =  " & dbReader.Item("tb1_U_3")
                    strSQL += ",U_4 =  " & dbReader.Item("tb1_U_4")
                    strSQL += ",U_5 =  " & dbReader.Item("tb1_U_5")
                    strSQL += ",U_21 =  " & dbReader.Item("tb1_U_21")
                    strSQL += ",U_26 =  " & dbReader.Item("tb1_U_26")
                    strSQL += ",U_27 =  " & dbReader.Item("tb1_U_27")
                    strSQL += ",U_28 =  " & dbReader.Item("tb1_U_28")
                    strSQL += ",U_29 =  " & dbReader.Item("tb1_U_29")
                    strSQL += ",U_30 =  " & dbReader.Item("tb1_U_30")
                    strSQL += ",U_31 =  " & dbReader.Item("tb1_U_31")
                    strSQL += ",U_32 =  " & dbReader.Item("tb1_U_32")
                    strSQL += ",U_33 =  " & dbReader.Item("tb1_U_33")
                    strSQL += ",U_34 =  " & dbReader.Item("tb1_U_34")
                    strSQL += ",U_35 =  " & dbReader.Item("tb1_U_35")
                    strSQL += ",U_36 =  " & dbReader.Item("tb1_U_36")
                    strSQL += ",U_37 =  " & dbReader.Item("tb1_U_37")
                    strSQL += ",U_38 =  " & dbReader.Item("tb1_U_38")
                    strSQL += ",U_39 =  " & dbReader.Item("tb1_U_39")
                    strSQL += ",U_40 =  " & dbReader.Item("tb1_U_40")
                    strSQL += ",U_41 =  " & dbReader.Item("tb1_U_41")
                    strSQL += ",U_42 =  " & dbReader.Item("tb1_U_42")
                    strSQL += ",U_43 =  " & dbReader.Item("tb1_U_43")
                    strSQL += ",U_44 =  " & dbReader.Item("tb1_U_44")
                    strSQL += ",U_45 =  " & dbReader.Item("tb1_U_45")
                    strSQL += ",U_46 =  " & dbReader.Item("tb1_U_46")
                    strSQL += ",U_47 =  " & dbReader.Item("tb1_U_47")
                    strSQL += ",U_48 =  " & dbReader.Item("tb1_U_48")
                    strSQL += ",U_49 =  " & dbReader.Item("tb1_U_49")
                    strSQL += ",U_50 =  " & dbReader.Item("tb1_U_50")
                    strSQL += ",U_51 =  " & dbReader.Item("tb1_U_51")
                    strSQL += ",U_55 =  " & dbReader.Item("tb1_U_55")
                    strSQL += ",U_56 =  " & dbReader.Item("tb1_U_56")
                    strSQL += ",U_60 =  " & dbReader.Item("tb1_U_60")
                    strSQL += ",U_61 =  " & dbReader.Item("tb1_U_61")
                    strSQL += ",U_66 =  " & dbReader.Item("tb1_U_66")
                    strSQL += ",U_71 =  " & dbReader.Item("tb1_U_71")
                    strSQL += ",U_72 =  " & dbReader.Item("tb1_U_72")
                    strSQL += ",U_73 =  " & dbReader.Item("tb1_U_73")
                    strSQL += ",U_74 =  " & dbReader.Item("tb1_U_74")
                    strSQL += ",U_75 =  " & dbReader.Item("tb1_U_75")
                    ' In VB, + binds tighter than &, so the listed column values are added
                    ' together first and only the total is appended. For example, U_21 = 3, U_26 =
                    ' 4 and every other listed column at 0 gives "U_91 =  7". U_91 takes U_21,
                    ' U_26, U_31 and the rest up to U_71. The next four lines do the same for
                    ' their own fixed groups.
                    strSQL += ",U_91 =  " & dbReader.Item("tb1_U_21") + dbReader.Item("tb1_U_26") + dbReader.Item("tb1_U_31") + dbReader.Item("tb1_U_36") + dbReader.Item("tb1_U_41") + dbReader.Item("tb1_U_46") + dbReader.Item("tb1_U_51") + dbReader.Item("tb1_U_56") + dbReader.Item("tb1_U_61") + dbReader.Item("tb1_U_66") + dbReader.Item("tb1_U_71")
                    strSQL += ",U_92 =  " & dbReader.Item("tb1_U_27") + dbReader.Item("tb1_U_32") + dbReader.Item("tb1_U_37") + dbReader.Item("tb1_U_42") + dbReader.Item("tb1_U_47") + dbReader.Item("tb1_U_72")
                    strSQL += ",U_93 =  " & dbReader.Item("tb1_U_28") + dbReader.Item("tb1_U_33") + dbReader.Item("tb1_U_38") + dbReader.Item("tb1_U_43") + dbReader.Item("tb1_U_48") + dbReader.Item("tb1_U_73")
                    strSQL += ",U_94 =  " & dbReader.Item("tb1_U_29") + dbReader.Item("tb1_U_34") + dbReader.Item("tb1_U_39") + dbReader.Item("tb1_U_44") + dbReader.Item("tb1_U_49") + dbReader.Item("tb1_U_74")
                    strSQL += ",U_95 =  " & dbReader.Item("tb1_U_30") + dbReader.Item("tb1_U_35") + dbReader.Item("tb1_U_40") + dbReader.Item("tb1_U_45") + dbReader.Item("tb1_U_50") + dbReader.Item("tb1_U_55") + dbReader.Item("tb1_U_60") + dbReader.Item("tb1_U_75")
                    ' NENDO is quoted as text while TCD and HCD go in as bare numbers, matching
                    ' how the SELECT compared them.
                    strSQL += " where NENDO = '" & dbReader.Item("tb1_NENDO") & "'" _
                        & " and TCD = " & dbReader.Item("tb1_TCD") _
                        & " and HCD = " & dbReader.Item("tb1_HCD") _
                        & ";"
                    ' The update runs while the reader is still positioned on its row, so the
                    ' connection behind db must allow a command to run while a reader is open.
                    db.ExecuteSql(strSQL)
                Loop
            End If
            retValue = True
        Catch ex As Exception
            ' The method name is put before the message, and the original exception is kept as the
            ' inner exception for tracing.
            Throw New Exception("別U更新年 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure, so the reader is always released. It is Nothing
            ' only if ExecuteSql2 threw.
            If dbReader IsNot Nothing Then
                dbReader.Dispose()
            End If
        End Try
        ' Any failure is rethrown above, so whenever this line is reached the value is True.
        Return retValue
    End Function

End Class
End Namespace
