' Recalculates 24 G0F columns on the GETUF04 rows selected by the class-level values
' gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ and gﾈﾝｹﾞﾂ, using FC_02 data with 区分 = 4. GF_42更新2 reads the
' matching rows through db.ExecuteSql2. For each row it builds one UPDATE whose values come from
' Refer2 calls against FC_02, keyed by that row's TUKI, TCD and HCD. Each UPDATE is sent with
' db.ExecuteSql while the reader is still open. Those three class-level values must be set before
' the call, because they are spliced directly into the SELECT.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class ClsGTenki


    'DBアクセス関連
    Public Function GF_42更新2() As Boolean
        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever returned a
        ' reader.
        Dim odr As Odbc.OdbcDataReader = Nothing
        ' Callers never actually receive this False: the method either reaches the True assignment
        ' after the loop or rethrows from the Catch.
        GF_42更新2 = False
        Dim sql As String

        ' Selects the key columns plus the same 24 G0F columns that the UPDATE below rewrites,
        ' each aliased with a tb1_ prefix; the loop reads fields by these aliases, so renaming an
        ' alias means changing the matching odr(...) lookup too.
        sql = "select "
        sql = sql & " tb1.PKSEQ as tb1_PKSEQ"
        sql = sql & ",tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.DIV as tb1_DIV"
        sql = sql & ",tb1.CHKKEY as tb1_CHKKEY"
        sql = sql & ",tb1.G0F325 as tb1_G0F325"
        sql = sql & ",tb1.G0F326 as tb1_G0F326"
        sql = sql & ",tb1.G0F327 as tb1_G0F327"
        sql = sql & ",tb1.G0F331 as tb1_G0F331"
        sql = sql & ",tb1.G0F332 as tb1_G0F332"
        sql = sql & ",tb1.G0F333 as tb1_G0F333"
        sql = sql & ",tb1.G0F516 as tb1_G0F516"
        sql = sql & ",tb1.G0F524 as tb1_G0F524"
        sql = sql & ",tb1.G0F532 as tb1_G0F532"
        sql = sql & ",tb1.G0F517 as tb1_G0F517"
        sql = sql & ",tb1.G0F525 as tb1_G0F525"
        sql = sql & ",tb1.G0F533 as tb1_G0F533"
        sql = sql & ",tb1.G0F518 as tb1_G0F518"
        sql = sql & ",tb1.G0F526 as tb1_G0F526"
        sql = sql & ",tb1.G0F534 as tb1_G0F534"
        sql = sql & ",tb1.G0F520 as tb1_G0F520"
        sql = sql & ",tb1.G0F528 as tb1_G0F528"
        sql = sql & ",tb1.G0F536 as tb1_G0F536"
        sql = sql & ",tb1.G0F521 as tb1_G0F521"
        sql = sql & ",tb1.G0F529 as tb1_G0F529"
        sql = sql & ",tb1.G0F537 as tb1_G0F537"
        sql = sql & ",tb1.G0F522 as tb1_G0F522"
        sql = sql & ",tb1.G0F530 as tb1_G0F530"
        sql = sql & ",tb1.G0F538 as tb1_G0F538"
        sql = sql & " from GETUF04 as tb1"
        ' TCD and HCD are inserted unquoted as numbers, while the month is converted to a string
        ' and wrapped in quotes, so each value's text form must be valid in that position.
        sql = sql & "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & _
                       "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & _
                       "   and   tb1.TUKI =  '" & CType(gﾈﾝｹﾞﾂ, String) & "'"
        Try

            odr = db.ExecuteSql2(sql)
            ' With no matching rows the loop is skipped and the method still returns True, so an
            ' empty month counts as success.
            If odr.HasRows Then

                While (odr.Read())
                    ' Each field is cast directly, so a NULL in NENDO, TUKI, TCD or HCD makes
                    ' CType throw, and that error reaches the Catch below.
                    Dim d_年度 As Date = CType(odr("tb1_NENDO"), Date)
                    ' d_月 is concatenated into every FC_02 condition, so the quoted TUKI text
                    ' comes from VB's Date-to-String conversion, not from the database's own
                    ' format.
                    Dim d_月 As Date = CType(odr("tb1_TUKI"), Date)
                    Dim d_得意先 As Decimal = CType(odr("tb1_TCD"), Decimal)
                    Dim d_品番 As Decimal = CType(odr("tb1_HCD"), Decimal)
                    Dim upd_sql As String

                    ' Every assignment follows one pattern: Refer2 gets the table FC_02, a column
                    ' expression and a condition on this row's TUKI, TCD and HCD with 区分 = 4. Its
                    ' result, cast to String, becomes the column's literal value.
                    upd_sql = "UPDATE GETUF04 SET "
                    ' G0F325 spans DIV 1 to 6, while G0F326 and G0F327 span DIV 1 to 8; for
                    ' example, a DIV 7 row is inside the range for G0F326 but not for G0F325.
                    upd_sql += " G0F325 =  " & CType(Refer2("FC_02", "sum(FC2_101)", _
                                "TUKI = '" & d_月 & "' And TCD = " & d_得意先 & " And HCD = " & d_品番 & " And DIV >= 1 And DIV <= 6 And 区分 = 4", ""), String)
                    upd_sql += ",G0F326 =  " & CType(Refer2("FC_02", "sum(FC2_103)", _
                                "TUKI = '" & d_月 & "' And TCD = " & d_得意先 & " And HCD = " & d_品番 & " And DIV >= 1 And DIV <= 8 And 区分 = 4", ""), String)
                    upd_sql += ",G0F327 =  " & CType(Refer2("FC_02", "sum(FC2_104)", _
                                "TUKI = '" & d_月 & "' And TCD = " & d_得意先 & " And HCD = " & d_品番 & " And DIV >= 1 And DIV <= 8 And 区分 = 4", ""), String)
                    ' The G0F331–G0F333 trio takes only DIV 7 and 8.
                    upd_sql += ",G0F331 =  " & CType(Refer2("FC_02", "sum(FC2_101)", _
                                "TUKI = '" & d_月 & "' And TCD = " & d_得意先 & " And HCD = " & d_品番 & " And DIV >= 7 And DIV <= 8 And 区分 = 4", ""), String)
                    upd_sql += ",G0F332 =  " & CType(Refer2("FC_02", "sum(FC2_103)", _
                                "TUKI = '" & d_月 & "' And TCD = " & d_得意先 & " And HCD = " & d_品番 & " And DIV >= 7 And DIV <= 8 And 区分 = 4", ""), String)
                    upd_sql += ",G0F333 =  " & CType(Refer2("FC_02", "sum(FC2_104)", _
                                "TUKI = '" & d_月 & "' And TCD = " & d_得意先 & " And HCD = " & d_品番 & " And DIV >= 7 And DIV <= 8 And 区分 = 4", ""), String)
                    ' Single-DIV columns pass the bare column instead of sum(...), in trios per
                    ' DIV: 516/524/532 for DIV 1, 517/525/533 for DIV 2, 520/528/536 for DIV 5 and
                    ' 522/530/538 for DIV 6. Each trio holds FC2_101, FC2_102 and FC2_103 in that
                    ' order.
                    upd_sql += ",G0F516 =  " & CType(Refer2("FC_02", "FC2_101", _
                                "TUKI = '" & d_月 & "' And TCD = " & d_得意先 & " And HCD = " & d_品番 & " And DIV = 1 And 区分 = 4", ""), String)
                    upd_sql += ",G0F524 =  " & CType(Refer2("FC_02", "FC2_102", _
                                "TUKI = '" & d_月 & "' And TCD = " & d_得意先 & " And HCD = " & d_品番 & " And DIV = 1 And 区分 = 4", ""), String)
                    upd_sql += ",G0F532 =  " & CType(Refer2("FC_02", "FC2_103", _
                                "TUKI = '" & d_月 & "' And TCD = " & d_得意先 & " And HCD = " & d_品番 & " And DIV = 1 And 区分 = 4", ""), String)
                    upd_sql += ",G0F517 =  " & CType(Refer2("FC_02", "FC2_101", _
                                "TUKI = '" & d_月 & "' And TCD = " & d_得意先 & " And HCD = " & d_品番 & " And DIV = 2 And 区分 = 4", ""), String)
                    upd_sql += ",G0F525 =  " & CType(Refer2("FC_02", "FC2_102", _
                                "TUKI = '" & d_月 & "' And TCD = " & d_得意先 & " And HCD = " & d_品番 & " And DIV = 2 And 区分 = 4", ""), String)
                    upd_sql += ",G0F533 =  " & CType(Refer2("FC_02", "FC2_103", _
                                "TUKI = '" & d_月 & "' And TCD = " & d_得意先 & " And HCD = " & d_品番 & " And DIV = 2 And 区分 = 4", ""), String)
                    ' DIV 3 and 4 share one summed range here, so G0F518, G0F526 and G0F534 have
                    ' no separate DIV 3 or DIV 4 counterpart, unlike DIV 1, 2, 5 and 6.
                    upd_sql += ",G0F518 =  " & CType(Refer2("FC_02", "sum(FC2_101)", _
                                "TUKI = '" & d_月 & "' And TCD = " & d_得意先 & " And HCD = " & d_品番 & " And DIV >= 3 And DIV <= 4 And 区分 = 4", ""), String)
                    upd_sql += ",G0F526 =  " & CType(Refer2("FC_02", "sum(FC2_102)", _
                                "TUKI = '" & d_月 & "' And TCD = " & d_得意先 & " And HCD = " & d_品番 & " And DIV >= 3 And DIV <= 4 And 区分 = 4", ""), String)
                    upd_sql += ",G0F534 =  " & CType(Refer2("FC_02", "sum(FC2_103)", _
                                "TUKI = '" & d_月 & "' And TCD = " & d_得意先 & " And HCD = " & d_品番 & " And DIV >= 3 And DIV <= 4 And 区分 = 4", ""), String)
                    upd_sql += ",G0F520 =  " & CType(Refer2("FC_02", "FC2_101", _
                                "TUKI = '" & d_月 & "' And TCD = " & d_得意先 & " And HCD = " & d_品番 & " And DIV = 5 And 区分 = 4", ""), String)
                    upd_sql += ",G0F528 =  " & CType(Refer2("FC_02", "FC2_102", _
                                "TUKI = '" & d_月 & "' And TCD = " & d_得意先 & " And HCD = " & d_品番 & " And DIV = 5 And 区分 = 4", ""), String)
                    upd_sql += ",G0F536 =  " & CType(Refer2("FC_02", "FC2_103", _
                                "TUKI = '" & d_月 & "' And TCD = " & d_得意先 & " And HCD = " & d_品番 & " And DIV = 5 And 区分 = 4", ""), String)


                    '2016/08/25                    
                    upd_sql += ",G0F521 =  " & CType(Refer2("FC_02", "sum(FC2_101)", _
                                "TUKI = '" & d_月 & "' And TCD = " & d_得意先 & " And HCD = " & d_品番 & " And DIV >= 7 And DIV <= 8 And 区分 = 4", ""), String)
                    ' The DIV 7–8 range repeats here: G0F521 has the same expression and condition
                    ' as G0F331, and G0F537 the same as G0F332. G0F529 carries the FC2_102 sum,
                    ' which the G0F331–G0F333 trio does not include.
                    upd_sql += ",G0F529 =  " & CType(Refer2("FC_02", "sum(FC2_102)", _
                                "TUKI = '" & d_月 & "' And TCD = " & d_得意先 & " And HCD = " & d_品番 & " And DIV >= 7 And DIV <= 8 And 区分 = 4", ""), String)
                    upd_sql += ",G0F537 =  " & CType(Refer2("FC_02", "sum(FC2_103)", _
                                "TUKI = '" & d_月 & "' And TCD = " & d_得意先 & " And HCD = " & d_品番 & " And DIV >= 7 And DIV <= 8 And 区分 = 4", ""), String)
                    upd_sql += ",G0F522 =  " & CType(Refer2("FC_02", "FC2_101", _
                                "TUKI = '" & d_月 & "' And TCD = " & d_得意先 & " And HCD = " & d_品番 & " And DIV = 6 And 区分 = 4", ""), String)
                    upd_sql += ",G0F530 =  " & CType(Refer2("FC_02", "FC2_102", _
                                "TUKI = '" & d_月 & "' And TCD = " & d_得意先 & " And HCD = " & d_品番 & " And DIV = 6 And 区分 = 4", ""), String)
                    upd_sql += ",G0F538 =  " & CType(Refer2("FC_02", "FC2_103", _
                                "TUKI = '" & d_月 & "' And TCD = " & d_得意先 & " And HCD = " & d_品番 & " And DIV = 6 And 区分 = 4", ""), String)
                    ' PKSEQ comes from the row just read, so each UPDATE touches only the row it
                    ' was computed for, even when several rows share TCD, HCD and TUKI.
                    upd_sql += " where PKSEQ = " & odr("tb1_PKSEQ") & ";"

                    ' One statement runs per row while odr is still open; a failure here stops the
                    ' loop at that row and goes to the Catch.
                    db.ExecuteSql(upd_sql)
                End While
            End If
            GF_42更新2 = True

        Catch ex As Exception
            ' Rethrows with the method name prefixed to the message and keeps the original as
            ' InnerException, so callers can see which update step failed.
            Throw New Exception("GF_42更新2 " & ex.Message, ex)
        Finally
            ' The check covers a failure inside ExecuteSql2 before odr was assigned; otherwise the
            ' reader is disposed on both the success and the error path.
            If odr IsNot Nothing Then
                odr.Dispose()
            End If
        End Try
    End Function

End Class
End Namespace
