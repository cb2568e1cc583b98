' Copies eight data columns in table FC_02 from the 区分 = 1 rows onto the 区分 = 0 rows for the
' current gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ and gﾈﾝｹﾞﾂ. A reader selects the target rows, and each one
' is matched to its source by DIV. For every column, the value is looked up through Refer and
' written back with one UPDATE per row.
Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class ClsKousing

    '-------------------------------------------------------------------------------
    'F_02COPY
    '-------------------------------------------------------------------------------
    Public Function F_02COPY() As Boolean

        Dim sql As String

        Dim tb As OdbcDataReader = Nothing
        ' Stays False until every selected row has been updated, and any error is rethrown with
        ' the method name as a prefix.
        F_02COPY = False

        'SQL文の設定
        '変動率計算表テーブル条件設定
        sql = "select "
        ' PKSEQ addresses the UPDATE, and DIV picks the matching source row.
        sql = sql & " tb1.PKSEQ as tb1_PKSEQ"
        sql = sql & ",tb1.FC2_020 as tb1_FC2_020"
        sql = sql & ",tb1.FC2_030 as tb1_FC2_030"
        sql = sql & ",tb1.FC2_040 as tb1_FC2_040"
        sql = sql & ",tb1.FC2_050 as tb1_FC2_050"
        sql = sql & ",tb1.FC2_060 as tb1_FC2_060"
        sql = sql & ",tb1.FC2_070 as tb1_FC2_070"
        sql = sql & ",tb1.FC2_080 as tb1_FC2_080"
        sql = sql & ",tb1.FC2_090 as tb1_FC2_090"
        sql = sql & ",tb1.DIV as tb1_DIV" ' 2016.03.11
        sql = sql & " from FC_02 as tb1"
        ' Only 区分 = 0 rows are targets. The two codes go in unquoted and gﾈﾝｹﾞﾂ goes in quoted.
        sql = sql & "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "  and  tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "  and  tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "' and  tb1.区分 = 0 " '2016.03.11 追加

        Try
            tb = db.ExecuteSql2(sql)

            ' With no matching rows nothing is written, and the function still returns True.
            If tb.HasRows = True Then
                While (tb.Read)
                    'UPDATE対象の都道府県、保険者、年月（2016.03.01）
                    sql = "UPDATE FC_02 SET "

                    ' Each value is read from the 区分 = 1 row with the same TCD, HCD, TUKI and the
                    ' current row's DIV. For example, DIV 3 is copied from the 区分 = 1, DIV 3 row.
                    ' The value is then passed through SqlLiteral and written as a quoted string.
                    sql = sql & " FC2_020 = " & " '" & SqlLiteral(Refer("FC_02", "FC2_020", "TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And TUKI = '" & gﾈﾝｹﾞﾂ & "' And 区分 = 1 And DIV = " & tb.Item("tb1_DIV"), "")) & "'"
                    sql = sql & ",FC2_030 = " & " '" & SqlLiteral(Refer("FC_02", "FC2_030", "TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And TUKI = '" & gﾈﾝｹﾞﾂ & "' And 区分 = 1 And DIV = " & tb.Item("tb1_DIV"), "")) & "'"
                    sql = sql & ",FC2_040 = " & " '" & SqlLiteral(Refer("FC_02", "FC2_040", "TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And TUKI = '" & gﾈﾝｹﾞﾂ & "' And 区分 = 1 And DIV = " & tb.Item("tb1_DIV"), "")) & "'"
                    sql = sql & ",FC2_050 = " & " '" & SqlLiteral(Refer("FC_02", "FC2_050", "TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And TUKI = '" & gﾈﾝｹﾞﾂ & "' And 区分 = 1 And DIV = " & tb.Item("tb1_DIV"), "")) & "'"
                    sql = sql & ",FC2_060 = " & " '" & SqlLiteral(Refer("FC_02", "FC2_060", "TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And TUKI = '" & gﾈﾝｹﾞﾂ & "' And 区分 = 1 And DIV = " & tb.Item("tb1_DIV"), "")) & "'"
                    sql = sql & ",FC2_070 = " & " '" & SqlLiteral(Refer("FC_02", "FC2_070", "TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And TUKI = '" & gﾈﾝｹﾞﾂ & "' And 区分 = 1 And DIV = " & tb.Item("tb1_DIV"), "")) & "'"
                    sql = sql & ",FC2_080 = " & " '" & SqlLiteral(Refer("FC_02", "FC2_080", "TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And TUKI = '" & gﾈﾝｹﾞﾂ & "' And 区分 = 1 And DIV = " & tb.Item("tb1_DIV"), "")) & "'"
                    sql = sql & ",FC2_090 = " & " '" & SqlLiteral(Refer("FC_02", "FC2_090", "TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And TUKI = '" & gﾈﾝｹﾞﾂ & "' And 区分 = 1 And DIV = " & tb.Item("tb1_DIV"), "")) & "'"

                    sql += " where PKSEQ = " & tb.Item("tb1_PKSEQ") & ";"

                    ' Runs once per row while the reader is still open.
                    db.ExecuteSql(sql)

                End While
            End If


            F_02COPY = True
        Catch ex As Exception
            Throw New Exception("F_02COPY " & ex.Message, ex)
        Finally
            ' Closes the reader whether the loop finished or threw.
            If tb IsNot Nothing Then tb.Dispose()
        End Try
    End Function

End Class
End Namespace
