' Refreshes the V1312–V1317 columns of V一覧表 rows that have 大区分 = 1 and the given 中区分, taking
' values from the 別表V row with the same TCD, HCD, 年度 (NENDO), 年月 (TUKI) and 区分. Each method runs
' one select through db.ExecuteSql2, walks the reader, and builds and runs one UPDATE per row
' through db.ExecuteSql, keyed on all seven identifying columns of the row just read. 事V414更新,
' 事V416更新 and 事V417更新 also fetch V1312 through Refer2 from the 別表V row one month earlier, deriving
' that row's NENDO from the month. Errors are rethrown with the method name prefixed, and the
' reader is disposed in Finally. The methods share only db and Refer2, and nothing here makes one
' depend on another having run first.
Namespace KLTAN13
Partial Public Class ClsSumm

    ''' <summary>
    ''' Sets V1312 from 別表V.V_97A and V1313 from V_98A for each matching row. Other V13xx columns
    ''' are left as they are.
    ''' </summary>
    Public Function 事V412更新(g中区分 As Integer) As Boolean
        Dim sql As String
        Dim w当R As Odbc.OdbcDataReader = Nothing
        Dim is成功 As Boolean = False

        sql = "select "
        sql = sql & " tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.大区分 as tb1_大区分"
        sql = sql & ",tb1.中区分 as tb1_中区分"
        sql = sql & ",tb1.区分 as tb1_区分"
        sql = sql & ",tb1.年月 as tb1_年月"
        sql = sql & ",tb1.年度 as tb1_年度"
        sql = sql & ",tb1.V1312 as tb1_V1312"
        sql = sql & ",tb1.V1313 as tb1_V1313"

        sql = sql & ",tb2.V_97A as tb2_V_97A"
        sql = sql & ",tb2.V_98A as tb2_V_98A"

        sql = sql & " from V一覧表 as tb1"

        ' Because this is an inner join, a V一覧表 row with no 別表V row of the same key is not
        ' returned, so it is not updated and keeps its old values.
        sql = sql & " inner join 別表V as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.年度 =  tb2.NENDO and tb1.年月 =  tb2.TUKI and tb1.区分 =  tb2.区分"

        sql = sql & "  where  tb1.大区分 = 1"
        ' g中区分 is an Integer, so it is appended as plain digits. The 大区分 filter is fixed at 1 in
        ' every method.
        sql = sql & "   and   tb1.中区分 =  " & g中区分


        Try
            w当R = db.ExecuteSql2(sql, -1)
            ' With no rows the loop is skipped, and the method still reports success.
            If w当R.HasRows Then
                While w当R.Read()

                    Dim sql_update As String = "UPDATE V一覧表 SET "

                    sql_update += " V1312 =  " & w当R("tb2_V_97A")
                    sql_update += ",V1313 =  " & w当R("tb2_V_98A")
                    ' The WHERE repeats every key column of the row read, so the update hits
                    ' exactly the rows sharing that key. 年月 and 年度 are quoted as strings, and the
                    ' other key columns go in unquoted.
                    sql_update += " where TCD  = " & w当R("tb1_TCD") & " and HCD = " & w当R("tb1_HCD") & " and 大区分 = " & w当R("tb1_大区分")
                    sql_update += " and 中区分 = " & w当R("tb1_中区分") & " and 区分  = " & w当R("tb1_区分") & " and 年月 = '" & w当R("tb1_年月") & "' and 年度 = '" & w当R("tb1_年度") & "';"

                    ' Each update runs while the select reader is still open, one statement per
                    ' row read.
                    db.ExecuteSql(sql_update, -1)

                End While
            End If
            ' This is reached only after every row is processed. Any failure throws instead, so
            ' the method never returns False.
            is成功 = True

        Catch ex As Exception
            ' The original exception is kept as InnerException, and the message gains the method
            ' name so the failing step can be identified.
            Throw New Exception("事V412更新 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure, so the reader is released even when an update
            ' throws mid-loop.
            If w当R IsNot Nothing Then w当R.Dispose()
        End Try

        Return (is成功)
    End Function

    ''' <summary>
    ''' Same flow as 事V412更新, but it only sets V1312, taking it from 別表V.V_100A.
    ''' </summary>
    Public Function 事V413更新(g中区分 As Integer) As Boolean
        Dim sql As String
        Dim w当R As Odbc.OdbcDataReader = Nothing
        Dim is成功 As Boolean = False

        sql = "select "
        sql = sql & " tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.大区分 as tb1_大区分"
        sql = sql & ",tb1.中区分 as tb1_中区分"
        sql = sql & ",tb1.区分 as tb1_区分"
        sql = sql & ",tb1.年月 as tb1_年月"
        sql = sql & ",tb1.年度 as tb1_年度"
        sql = sql & ",tb1.V1312 as tb1_V1312"

        sql = sql & ",tb2.V_100A as tb2_V_100A"

        sql = sql & " from V一覧表 as tb1"

        sql = sql & " inner join 別表V as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.年度 =  tb2.NENDO and tb1.年月 =  tb2.TUKI and tb1.区分 =  tb2.区分"

        sql = sql & "  where  tb1.大区分 = 1"
        sql = sql & "   and   tb1.中区分 =  " & g中区分


        Try
            w当R = db.ExecuteSql2(sql, -1)
            If w当R.HasRows Then
                While w当R.Read()

                    Dim sql_update As String = "UPDATE V一覧表 SET "

                    sql_update += " V1312 =  " & w当R("tb2_V_100A")

                    sql_update += " where TCD  = " & w当R("tb1_TCD") & " and HCD = " & w当R("tb1_HCD") & " and 大区分 = " & w当R("tb1_大区分")
                    sql_update += " and 中区分 = " & w当R("tb1_中区分") & " and 区分  = " & w当R("tb1_区分") & " and 年月 = '" & w当R("tb1_年月") & "' and 年度 = '" & w当R("tb1_年度") & "';"

                    db.ExecuteSql(sql_update, -1)

                End While
            End If
            is成功 = True

        Catch ex As Exception
            Throw New Exception("事V413更新 " & ex.Message, ex)
        Finally
            If w当R IsNot Nothing Then w当R.Dispose()
        End Try

        Return (is成功)
    End Function

    ''' <summary>
    ''' Sets V1313–V1317 from the same-month 別表V columns V_62A, V_63A, V_64A, V_118A and V_65A.
    ''' V1312 comes instead from V_61A of the previous month, fetched separately through Refer2.
    ''' </summary>
    Public Function 事V414更新(g中区分 As Integer) As Boolean
        Dim sql As String
        Dim w当R As Odbc.OdbcDataReader = Nothing
        Dim is成功 As Boolean = False

        sql = "select "
        sql = sql & " tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.大区分 as tb1_大区分"
        sql = sql & ",tb1.中区分 as tb1_中区分"
        sql = sql & ",tb1.区分 as tb1_区分"
        sql = sql & ",tb1.年月 as tb1_年月"
        sql = sql & ",tb1.年度 as tb1_年度"
        sql = sql & ",tb1.V1312 as tb1_V1312"
        sql = sql & ",tb1.V1313 as tb1_V1313"
        sql = sql & ",tb1.V1314 as tb1_V1314"
        sql = sql & ",tb1.V1315 as tb1_V1315"
        sql = sql & ",tb1.V1316 as tb1_V1316"
        sql = sql & ",tb1.V1317 as tb1_V1317"

        sql = sql & ",tb2.V_62A as tb2_V_62A"
        sql = sql & ",tb2.V_63A as tb2_V_63A"
        sql = sql & ",tb2.V_64A as tb2_V_64A"
        sql = sql & ",tb2.V_118A as tb2_V_118A"
        sql = sql & ",tb2.V_65A as tb2_V_65A"


        sql = sql & " from V一覧表 as tb1"

        sql = sql & " inner join 別表V as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.年度 =  tb2.NENDO and tb1.年月 =  tb2.TUKI and tb1.区分 =  tb2.区分"

        sql = sql & "  where  tb1.大区分 = 1"
        sql = sql & "   and   tb1.中区分 =  " & g中区分

        Try
            w当R = db.ExecuteSql2(sql, -1)

            If w当R.HasRows Then
                Dim TCD As Decimal, HCD As Decimal

                While w当R.Read()
                    ' Kept as Decimal so they can be concatenated into the Refer2 condition for
                    ' the previous-month lookup.
                    TCD = w当R("tb1_TCD")
                    HCD = w当R("tb1_HCD")

                    Dim 年月 As Date = CDate(w当R("tb1_年月"))
                    ' 計算月 is one month before the row's 年月. For example, 年月 2020/01/01 gives
                    ' 2019/12/01, crossing the year boundary.
                    Dim 計算月 As Date = DateAdd("m", -1, 年月)
                    '12ヶ月のテーブル参照で1月〜4月の場合
                    Dim K As String = 計算月.ToString.Substring(5, 2)
                    Dim 年度 As Date
                    ' A 計算月 in months 1–4 is assigned to the previous year's 年度. For example,
                    ' 2020/03/01 gives 年度 2019/01/01, while 2020/05/01 gives 2020/01/01. The
                    ' string is converted implicitly into the Date variable.
                    If K = "01" Or K = "02" Or K = "03" Or K = "04" Then
                        年度 = DateAdd("yyyy", -1, 計算月).ToString.Substring(0, 4) & "/01/01"
                    Else
                        年度 = 計算月.ToString.Substring(0, 4) & "/01/01"
                    End If

                    Dim sql_update As String = "UPDATE V一覧表 SET "

                    ' 年度 and 計算月 are inserted in their default string form to match NENDO and
                    ' TUKI. The previous month uses the current row's 区分. Whatever Refer2 returns
                    ' is appended directly as the V1312 value.
                    sql_update += " V1312 =  " & Refer2("別表V", "V_61A", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & 年度 & "' And TUKI = '" & 計算月 & "' And 区分 = " & w当R("tb1_区分"), "")
                    ' These remaining columns come from the same-month row already joined in the
                    ' select, so no extra lookup is needed.
                    sql_update += ",V1313 =  " & w当R("tb2_V_62A")
                    sql_update += ",V1314 =  " & w当R("tb2_V_63A")
                    sql_update += ",V1315 =  " & w当R("tb2_V_64A")
                    sql_update += ",V1316 =  " & w当R("tb2_V_118A")
                    sql_update += ",V1317 =  " & w当R("tb2_V_65A")
                    sql_update += " where TCD  = " & w当R("tb1_TCD") & " and HCD = " & w当R("tb1_HCD") & " and 大区分 = " & w当R("tb1_大区分")
                    sql_update += " and 中区分 = " & w当R("tb1_中区分") & " and 区分  = " & w当R("tb1_区分") & " and 年月 = '" & w当R("tb1_年月") & "' and 年度 = '" & w当R("tb1_年度") & "';"

                    ' Executed per row inside the loop, so rows updated before a failure stay
                    ' updated.
                    db.ExecuteSql(sql_update, -1)
                End While
            End If
            is成功 = True

        Catch ex As Exception
            Throw New Exception("事V414更新 " & ex.Message, ex)
        Finally
            If w当R IsNot Nothing Then w当R.Dispose()
        End Try

        Return (is成功)
    End Function


    ''' <summary>
    ''' Same flow as 事V414更新. V1312 comes from previous-month V_121A, V1313–V1315 from
    ''' V_122A–V_124A, and V1317 from V_125A. V1316 is set to zero.
    ''' </summary>
    Public Function 事V416更新(g中区分 As Integer) As Boolean
        Dim sql As String
        Dim w当R As Odbc.OdbcDataReader = Nothing
        Dim is成功 As Boolean = False

        sql = "select "
        sql = sql & " tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.大区分 as tb1_大区分"
        sql = sql & ",tb1.中区分 as tb1_中区分"
        sql = sql & ",tb1.区分 as tb1_区分"
        sql = sql & ",tb1.年月 as tb1_年月"
        sql = sql & ",tb1.年度 as tb1_年度"
        sql = sql & ",tb1.V1312 as tb1_V1312"
        sql = sql & ",tb1.V1313 as tb1_V1313"
        sql = sql & ",tb1.V1314 as tb1_V1314"
        sql = sql & ",tb1.V1315 as tb1_V1315"
        sql = sql & ",tb1.V1316 as tb1_V1316"
        sql = sql & ",tb1.V1317 as tb1_V1317"

        sql = sql & ",tb2.V_122A as tb2_V_122A"
        sql = sql & ",tb2.V_123A as tb2_V_123A"
        sql = sql & ",tb2.V_124A as tb2_V_124A"
        sql = sql & ",tb2.V_125A as tb2_V_125A"


        sql = sql & " from V一覧表 as tb1"

        sql = sql & " inner join 別表V as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.年度 =  tb2.NENDO and tb1.年月 =  tb2.TUKI and tb1.区分 =  tb2.区分"

        sql = sql & "  where  tb1.大区分 = 1"
        sql = sql & "   and   tb1.中区分 =  " & g中区分

        Try
            w当R = db.ExecuteSql2(sql, -1)

            If w当R.HasRows Then
                Dim TCD As Decimal, HCD As Decimal

                While w当R.Read()
                    TCD = w当R("tb1_TCD")
                    HCD = w当R("tb1_HCD")

                    Dim 年月 As Date = CDate(w当R("tb1_年月"))
                    ' Same previous-month derivation as in 事V414更新: 年月 2021/02/01 gives 計算月
                    ' 2021/01/01.
                    Dim 計算月 As Date = DateAdd("m", -1, 年月)
                    '12ヶ月のテーブル参照で1月〜4月の場合
                    Dim K As String = 計算月.ToString.Substring(5, 2)
                    Dim 年度 As Date
                    ' 計算月 2021/01/01 falls in months 1–4, so 年度 becomes 2020/01/01.
                    If K = "01" Or K = "02" Or K = "03" Or K = "04" Then
                        年度 = DateAdd("yyyy", -1, 計算月).ToString.Substring(0, 4) & "/01/01"
                    Else
                        年度 = 計算月.ToString.Substring(0, 4) & "/01/01"
                    End If

                    Dim sql_update As String = "UPDATE V一覧表 SET "

                    ' The previous-month V_121A is read through Refer2, using the same key
                    ' condition format as 事V414更新.
                    sql_update += " V1312 =  " & Refer2("別表V", "V_121A", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & 年度 & "' And TUKI = '" & 計算月 & "' And 区分 = " & w当R("tb1_区分"), "")
                    sql_update += ",V1313 =  " & w当R("tb2_V_122A")
                    sql_update += ",V1314 =  " & w当R("tb2_V_123A")
                    sql_update += ",V1315 =  " & w当R("tb2_V_124A")
                    ' Every updated row gets the literal 0 here. No 別表V column is read for V1316.
                    sql_update += ",V1316 =  " & 0
                    sql_update += ",V1317 =  " & w当R("tb2_V_125A")
                    sql_update += " where TCD  = " & w当R("tb1_TCD") & " and HCD = " & w当R("tb1_HCD") & " and 大区分 = " & w当R("tb1_大区分")
                    sql_update += " and 中区分 = " & w当R("tb1_中区分") & " and 区分  = " & w当R("tb1_区分") & " and 年月 = '" & w当R("tb1_年月") & "' and 年度 = '" & w当R("tb1_年度") & "';"

                    ' One update per row, run while the reader is still open.
                    db.ExecuteSql(sql_update, -1)
                End While
            End If
            is成功 = True

        Catch ex As Exception
            Throw New Exception("事V416更新 " & ex.Message, ex)
        Finally
            If w当R IsNot Nothing Then w当R.Dispose()
        End Try

        Return (is成功)
    End Function

    ''' <summary>
    ''' Same layout as 事V416更新. V1312 comes from previous-month V_126A, V1313–V1315 from
    ''' V_127A–V_129A, V1316 is 0, and V1317 is from V_130A.
    ''' </summary>
    Public Function 事V417更新(g中区分 As Integer) As Boolean
        Dim sql As String
        Dim w当R As Odbc.OdbcDataReader = Nothing
        Dim is成功 As Boolean = False

        sql = "select "
        sql = sql & " tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.大区分 as tb1_大区分"
        sql = sql & ",tb1.中区分 as tb1_中区分"
        sql = sql & ",tb1.区分 as tb1_区分"
        sql = sql & ",tb1.年月 as tb1_年月"
        sql = sql & ",tb1.年度 as tb1_年度"
        sql = sql & ",tb1.V1312 as tb1_V1312"
        sql = sql & ",tb1.V1313 as tb1_V1313"
        sql = sql & ",tb1.V1314 as tb1_V1314"
        sql = sql & ",tb1.V1315 as tb1_V1315"
        sql = sql & ",tb1.V1316 as tb1_V1316"
        sql = sql & ",tb1.V1317 as tb1_V1317"

        sql = sql & ",tb2.V_127A as tb2_V_127A"
        sql = sql & ",tb2.V_128A as tb2_V_128A"
        sql = sql & ",tb2.V_129A as tb2_V_129A"
        sql = sql & ",tb2.V_130A as tb2_V_130A"


        sql = sql & " from V一覧表 as tb1"

        sql = sql & " inner join 別表V as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.年度 =  tb2.NENDO and tb1.年月 =  tb2.TUKI and tb1.区分 =  tb2.区分"

        sql = sql & "  where  tb1.大区分 = 1"
        sql = sql & "   and   tb1.中区分 =  " & g中区分

        Try
            w当R = db.ExecuteSql2(sql, -1)

            If w当R.HasRows Then

                Dim TCD As Decimal, HCD As Decimal

                While w当R.Read()
                    TCD = w当R("tb1_TCD")
                    HCD = w当R("tb1_HCD")

                    Dim 年月 As Date = CDate(w当R("tb1_年月"))
                    ' For example, 年月 2020/05/01 gives 計算月 2020/04/01. Month 04 is in the 1–4
                    ' range, so 年度 becomes 2019/01/01.
                    Dim 計算月 As Date = DateAdd("m", -1, 年月)
                    '12ヶ月のテーブル参照で1月〜4月の場合
                    Dim K As String = 計算月.ToString.Substring(5, 2)
                    Dim 年度 As Date
                    If K = "01" Or K = "02" Or K = "03" Or K = "04" Then
                        年度 = DateAdd("yyyy", -1, 計算月).ToString.Substring(0, 4) & "/01/01"
                    Else
                        年度 = 計算月.ToString.Substring(0, 4) & "/01/01"
                    End If

                    Dim sql_update As String = "UPDATE V一覧表 SET "

                    ' The previous-month V_126A is looked up through Refer2, matched on NENDO and
                    ' TUKI as derived above.
                    sql_update += " V1312 =  " & Refer2("別表V", "V_126A", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & 年度 & "' And TUKI = '" & 計算月 & "' And 区分 = " & w当R("tb1_区分"), "")
                    sql_update += ",V1313 =  " & w当R("tb2_V_127A")
                    sql_update += ",V1314 =  " & w当R("tb2_V_128A")
                    sql_update += ",V1315 =  " & w当R("tb2_V_129A")
                    ' Written as zero on every row, as in 事V416更新.
                    sql_update += ",V1316 =  " & 0
                    sql_update += ",V1317 =  " & w当R("tb2_V_130A")
                    sql_update += " where TCD  = " & w当R("tb1_TCD") & " and HCD = " & w当R("tb1_HCD") & " and 大区分 = " & w当R("tb1_大区分")
                    sql_update += " and 中区分 = " & w当R("tb1_中区分") & " and 区分  = " & w当R("tb1_区分") & " and 年月 = '" & w当R("tb1_年月") & "' and 年度 = '" & w当R("tb1_年度") & "';"

                    db.ExecuteSql(sql_update, -1)
                End While
            End If
            ' Set only when the loop finishes without an exception.
            is成功 = True

        Catch ex As Exception
            ' Prefixes the method name and keeps the original exception as InnerException.
            Throw New Exception("事V417更新 " & ex.Message, ex)
        Finally
            ' Releases the reader whether the loop finished or threw.
            If w当R IsNot Nothing Then w当R.Dispose()
        End Try

        Return (is成功)
    End Function

End Class
End Namespace
