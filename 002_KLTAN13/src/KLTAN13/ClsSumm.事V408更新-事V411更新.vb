' Copies figures from the 別表V table into matching rows of the V一覧表 summary table, with one
' function per report section. Each function reads the V一覧表 rows whose 大区分 is 1 and whose 中区分
' equals the argument, joined to the 別表V row with the same TCD, HCD, 年度/NENDO, 年月/TUKI and 区分. For
' each joined row it fills V1312 with one 別表V column from the previous month, fetched through
' Refer2, and fills V1313 onward with columns from the same month. The four functions share this
' shape and differ only in which 別表V columns they copy, whether V1316 is zeroed, and whether V1318
' is also set. Each row is written by its own UPDATE through db.ExecuteSql inside the read loop.
Imports KLTAN13.Const_Renamed
Imports KLTAN13.ClsComFunc
Imports System.Data.OleDb
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class ClsSumm

    ''************************************************************************************************
    '引数：  g中区分：　０：共通、１：一般、２：選挙
    '返り値: True=成功, False=失敗
    '機能説明：別表Vを集計(事業報告書１）
    '更新日： 2017/11/30(木)
    '************************************************************************************************

    Public Function 事V408更新(ByVal g中区分 As Integer) As Boolean
        ' The reader is declared outside the Try so the Finally block can dispose it even when the
        ' query or an update throws.
        Dim dw As OdbcDataReader = Nothing
        Dim retc As Boolean = False
        Dim wstr, upd As String

        '別表Ｖから取得
        wstr = "select "
        ' The tb1 key columns from TCD to 年度 are copied back into the UPDATE's where clause, and
        ' the tb2 columns supply the current-month values.
        wstr += " tb1.TCD as tb1_TCD"
        wstr += ",tb1.HCD as tb1_HCD"
        wstr += ",tb1.大区分 as tb1_大区分"
        wstr += ",tb1.中区分 as tb1_中区分"
        wstr += ",tb1.区分 as tb1_区分"
        wstr += ",tb1.年月 as tb1_年月"
        wstr += ",tb1.年度 as tb1_年度"
        wstr += ",tb1.V1312 as tb1_V1312"
        wstr += ",tb1.V1313 as tb1_V1313"
        wstr += ",tb1.V1314 as tb1_V1314"
        wstr += ",tb1.V1315 as tb1_V1315"
        wstr += ",tb1.V1316 as tb1_V1316"
        wstr += ",tb1.V1317 as tb1_V1317"
        wstr += ",tb2.V_69 as tb2_V_69"
        wstr += ",tb2.V_70 as tb2_V_70"
        wstr += ",tb2.V_71 as tb2_V_71"
        wstr += ",tb2.V_123 as tb2_V_123"
        wstr += ",tb2.V_72 as tb2_V_72"
        wstr += " from V一覧表 as tb1"
        ' Because this is an inner join, a V一覧表 row with no 別表V row for the same month and 区分 is
        ' not returned and keeps its old V1312–V1317 values.
        wstr += " inner join 別表V as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.年度 =  tb2.NENDO and tb1.年月 =  tb2.TUKI and tb1.区分 =  tb2.区分"
        ' 大区分 is fixed at 1 in all four functions, so rows with any other 大区分 are never touched.
        wstr += "  where  tb1.大区分 = 1  " _
              & "  and   tb1.中区分 =  " & g中区分

        Try
            ' If the result is empty, the loop is skipped and the function still returns True.
            dw = db.ExecuteSql2(wstr, -1)
            If dw.HasRows = True Then
                While dw.Read
                    Dim 年月前 As Date
                    Dim TCD As Decimal = dw("tb1_TCD")
                    Dim HCD As Decimal = dw("tb1_HCD")
                    ' The month key is read as a Date and moved back one calendar month with
                    ' DateAdd to find the prior month's 別表V row.
                    Dim 年月 As Date = dw("tb1_年月")
                    年月前 = DateAdd("m", -1, 年月)

                    '前月の年度に変換
                    Dim MM As String = 年月前.ToString.Substring(5, 2)
                    ' The month is cut from characters 5–6 of the date's default string, which
                    ' relies on a culture whose format starts with a four-digit year and a
                    ' separator, as in yyyy/MM/dd. The string assigned to 年度 is likewise parsed
                    ' back into a Date by culture.
                    Dim 年度 As Date
                    ' If 年月前 falls in months 01 through 04, it counts toward the previous year;
                    ' later months count toward their own year, and 年度 becomes January 1 of that
                    ' year. For a 年月 in June of year Y, 年月前 is May and 年度 is Y/01/01. For a 年月 in
                    ' May, 年月前 is April and 年度 is January 1 of Y−1.
                    If MM = "01" Or MM = "02" Or MM = "03" Or MM = "04" Then
                        年度 = DateAdd("yyyy", -1, 年月前).ToString.Substring(0, 4) & "/01/01"
                    Else
                        年度 = 年月前.ToString.Substring(0, 4) & "/01/01"
                    End If
                    '一覧表に更新
                    upd = "UPDATE V一覧表 SET "
                    ' V1312 gets the previous month's V_67, looked up by TCD, HCD, the derived 年度,
                    ' 年月前 and the current row's 区分. Refer2's result and the quoted Date keys are
                    ' pasted into the SQL in their default string form.
                    upd += " V1312 =  " & Refer2("別表V", "V_67", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & 年度 & "' And TUKI = '" & 年月前 & "' And 区分 = " & dw("tb1_区分"), "")
                    ' V1313–V1317 come from the joined 別表V row of the same month, in the order
                    ' V_69, V_70, V_71, V_123, V_72.
                    upd += ",V1313 =  " & dw("tb2_V_69")
                    upd += ",V1314 =  " & dw("tb2_V_70")
                    upd += ",V1315 =  " & dw("tb2_V_71")
                    upd += ",V1316 =  " & dw("tb2_V_123")
                    upd += ",V1317 =  " & dw("tb2_V_72")
                    ' The where clause repeats every key column of the source row, including 年度
                    ' and 年月, so each UPDATE targets the row the reader just returned.
                    upd += " where TCD  = " & dw("tb1_TCD") & " and HCD = " & dw("tb1_HCD") & " and 大区分 = " & dw("tb1_大区分")
                    upd += " and 中区分 = " & dw("tb1_中区分") & " and 区分  = " & dw("tb1_区分") _
                    & " and 年月 = '" & dw("tb1_年月") & "' and 年度 = '" & dw("tb1_年度") & "';"

                    ' Each row is written as soon as it is read, while the reader is still open;
                    ' this function does not undo rows updated before a later failure.
                    db.ExecuteSql(upd, -1)
                End While
            End If
            ' True is the only value returned here; any failure leaves through the Catch as an
            ' exception rather than as a False result.
            retc = True
            Return retc
        Catch ex As Exception
            ' The exception is rethrown with the function name prefixed to the message and the
            ' original kept as InnerException, so callers can see which section failed.
            Throw New Exception("事V408更新 " & ex.Message, ex)
        Finally
            ' Disposing the reader closes it whether the loop finished or threw.
            If dw IsNot Nothing Then dw.Dispose()
        End Try

    End Function


    ''************************************************************************************************
    '引数：  g中区分：　０：共通、１：一般、２：選挙
    '返り値: True=成功, False=失敗
    '機能説明：別表Vを集計(事業報告書２）
    '更新日： 2017/11/30(木)
    '************************************************************************************************

    Public Function 事V409更新(ByVal g中区分 As Integer) As Boolean
        Dim dw As OdbcDataReader = Nothing
        Dim retc As Boolean = False
        Dim wstr, upd As String

        '別表Ｖから取得
        wstr = "select "
        wstr += " tb1.TCD as tb1_TCD"
        wstr += ",tb1.HCD as tb1_HCD"
        wstr += ",tb1.大区分 as tb1_大区分"
        wstr += ",tb1.中区分 as tb1_中区分"
        wstr += ",tb1.区分 as tb1_区分"
        wstr += ",tb1.年月 as tb1_年月"
        wstr += ",tb1.年度 as tb1_年度"
        wstr += ",tb1.V1312 as tb1_V1312"
        wstr += ",tb1.V1313 as tb1_V1313"
        wstr += ",tb1.V1314 as tb1_V1314"
        wstr += ",tb1.V1315 as tb1_V1315"
        wstr += ",tb1.V1316 as tb1_V1316"
        wstr += ",tb1.V1317 as tb1_V1317"
        ' Section two takes four current-month columns (V_52A–V_55A), one fewer than 事V408更新, so
        ' V1316 has no source column.
        wstr += ",tb2.V_52A as tb2_V_52A"
        wstr += ",tb2.V_53A as tb2_V_53A"
        wstr += ",tb2.V_54A as tb2_V_54A"
        wstr += ",tb2.V_55A as tb2_V_55A"
        wstr += " from V一覧表 as tb1"
        wstr += " inner join 別表V as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.年度 =  tb2.NENDO and tb1.年月 =  tb2.TUKI and tb1.区分 =  tb2.区分"
        wstr += "  where  tb1.大区分 = 1  " _
              & "  and   tb1.中区分 =  " & g中区分

        Try
            dw = db.ExecuteSql2(wstr, -1)
            If dw.HasRows = True Then
                While dw.Read
                    Dim 年月前 As Date
                    Dim TCD As Decimal = dw("tb1_TCD")
                    Dim HCD As Decimal = dw("tb1_HCD")
                    Dim 年月 As Date = dw("tb1_年月")
                    年月前 = DateAdd("m", -1, 年月)

                    '前月の年度に変換
                    Dim MM As String = 年月前.ToString.Substring(5, 2)
                    Dim 年度 As Date
                    If MM = "01" Or MM = "02" Or MM = "03" Or MM = "04" Then
                        年度 = DateAdd("yyyy", -1, 年月前).ToString.Substring(0, 4) & "/01/01"
                    Else
                        年度 = 年月前.ToString.Substring(0, 4) & "/01/01"
                    End If
                    '一覧表に更新
                    upd = "UPDATE V一覧表 SET "
                    ' Here the previous-month figure is V_51A, found with the same 年度 and 年月前
                    ' derivation as in 事V408更新.
                    upd += " V1312 =  " & Refer2("別表V", "V_51A", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & 年度 & "' And TUKI = '" & 年月前 & "' And 区分 = " & dw("tb1_区分"), "")
                    upd += ",V1313 =  " & dw("tb2_V_52A")
                    upd += ",V1314 =  " & dw("tb2_V_53A")
                    upd += ",V1315 =  " & dw("tb2_V_54A")
                    ' V1316 is written as a literal 0, which overwrites any value the row already
                    ' held.
                    upd += ",V1316 =  " & 0
                    upd += ",V1317 =  " & dw("tb2_V_55A")
                    upd += " where TCD  = " & dw("tb1_TCD") & " and HCD = " & dw("tb1_HCD") & " and 大区分 = " & dw("tb1_大区分")
                    upd += " and 中区分 = " & dw("tb1_中区分") & " and 区分  = " & dw("tb1_区分") _
                    & " and 年月 = '" & dw("tb1_年月") & "' and 年度 = '" & dw("tb1_年度") & "';"

                    db.ExecuteSql(upd, -1)
                End While
            End If
            retc = True
            Return retc
        Catch ex As Exception
            Throw New Exception("事V409更新 " & ex.Message, ex)
        Finally
            If dw IsNot Nothing Then dw.Dispose()
        End Try

    End Function


    ''************************************************************************************************
    '引数：  g中区分：　０：共通、１：一般、２：選挙
    '返り値: True=成功, False=失敗
    '機能説明：別表Vを集計(事業報告書３－（１））
    '更新日： 2017/11/30(木)
    '************************************************************************************************

    Public Function 事V410更新(ByVal g中区分 As Integer) As Boolean
        Dim dw As OdbcDataReader = Nothing
        Dim retc As Boolean = False
        Dim wstr, upd As String

        '別表Ｖから取得
        wstr = "select "
        wstr += " tb1.TCD as tb1_TCD"
        wstr += ",tb1.HCD as tb1_HCD"
        wstr += ",tb1.大区分 as tb1_大区分"
        wstr += ",tb1.中区分 as tb1_中区分"
        wstr += ",tb1.区分 as tb1_区分"
        wstr += ",tb1.年月 as tb1_年月"
        wstr += ",tb1.年度 as tb1_年度"
        wstr += ",tb1.V1312 as tb1_V1312"
        wstr += ",tb1.V1313 as tb1_V1313"
        wstr += ",tb1.V1314 as tb1_V1314"
        wstr += ",tb1.V1315 as tb1_V1315"
        wstr += ",tb1.V1316 as tb1_V1316"
        wstr += ",tb1.V1317 as tb1_V1317"
        ' Section three-(1) uses V_57A–V_60A for the current month and V_56A for the previous
        ' month.
        wstr += ",tb2.V_57A as tb2_V_57A"
        wstr += ",tb2.V_58A as tb2_V_58A"
        wstr += ",tb2.V_59A as tb2_V_59A"
        wstr += ",tb2.V_60A as tb2_V_60A"
        wstr += " from V一覧表 as tb1"
        wstr += " inner join 別表V as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.年度 =  tb2.NENDO and tb1.年月 =  tb2.TUKI and tb1.区分 =  tb2.区分"
        wstr += "  where  tb1.大区分 = 1  " _
              & "  and   tb1.中区分 =  " & g中区分

        Try
            dw = db.ExecuteSql2(wstr, -1)
            If dw.HasRows = True Then
                While dw.Read
                    Dim 年月前 As Date
                    Dim TCD As Decimal = dw("tb1_TCD")
                    Dim HCD As Decimal = dw("tb1_HCD")
                    Dim 年月 As Date = dw("tb1_年月")
                    年月前 = DateAdd("m", -1, 年月)

                    '前月の年度に変換
                    Dim MM As String = 年月前.ToString.Substring(5, 2)
                    Dim 年度 As Date
                    If MM = "01" Or MM = "02" Or MM = "03" Or MM = "04" Then
                        年度 = DateAdd("yyyy", -1, 年月前).ToString.Substring(0, 4) & "/01/01"
                    Else
                        年度 = 年月前.ToString.Substring(0, 4) & "/01/01"
                    End If
                    '一覧表に更新
                    upd = "UPDATE V一覧表 SET "
                    upd += " V1312 =  " & Refer2("別表V", "V_56A", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & 年度 & "' And TUKI = '" & 年月前 & "' And 区分 = " & dw("tb1_区分"), "")
                    upd += ",V1313 =  " & dw("tb2_V_57A")
                    upd += ",V1314 =  " & dw("tb2_V_58A")
                    upd += ",V1315 =  " & dw("tb2_V_59A")
                    ' As in 事V409更新, V1316 is forced to 0 because this section has no matching 別表V
                    ' column.
                    upd += ",V1316 =  " & 0
                    upd += ",V1317 =  " & dw("tb2_V_60A")
                    upd += " where TCD  = " & dw("tb1_TCD") & " and HCD = " & dw("tb1_HCD") & " and 大区分 = " & dw("tb1_大区分")
                    upd += " and 中区分 = " & dw("tb1_中区分") & " and 区分  = " & dw("tb1_区分") _
                    & " and 年月 = '" & dw("tb1_年月") & "' and 年度 = '" & dw("tb1_年度") & "';"

                    db.ExecuteSql(upd, -1)
                End While
            End If
            retc = True
            Return retc
        Catch ex As Exception
            Throw New Exception("事V410更新 " & ex.Message, ex)
        Finally
            If dw IsNot Nothing Then dw.Dispose()
        End Try

    End Function


    ''************************************************************************************************
    '引数：  g中区分：　０：共通、１：一般、２：選挙
    '返り値: True=成功, False=失敗
    '機能説明：別表Vを集計(事業報告書３－（４））
    '更新日： 2017/11/30(木)
    '************************************************************************************************

    Public Function 事V411更新(ByVal g中区分 As Integer) As Boolean
        Dim dw As OdbcDataReader = Nothing
        Dim retc As Boolean = False
        Dim wstr, upd As String

        '別表Ｖから取得
        wstr = "select "
        wstr += " tb1.TCD as tb1_TCD"
        wstr += ",tb1.HCD as tb1_HCD"
        wstr += ",tb1.大区分 as tb1_大区分"
        wstr += ",tb1.中区分 as tb1_中区分"
        wstr += ",tb1.区分 as tb1_区分"
        wstr += ",tb1.年月 as tb1_年月"
        wstr += ",tb1.年度 as tb1_年度"
        wstr += ",tb1.V1312 as tb1_V1312"
        wstr += ",tb1.V1313 as tb1_V1313"
        wstr += ",tb1.V1314 as tb1_V1314"
        wstr += ",tb1.V1315 as tb1_V1315"
        wstr += ",tb1.V1316 as tb1_V1316"
        wstr += ",tb1.V1317 as tb1_V1317"
        ' This section also selects V1318 and a sixth 別表V column, V_116A, so it fills one more
        ' column than the other three functions.
        wstr += ",tb1.V1318 as tb1_V1318"
        wstr += ",tb2.V_91 as tb2_V_91"
        wstr += ",tb2.V_92 as tb2_V_92"
        wstr += ",tb2.V_93 as tb2_V_93"
        wstr += ",tb2.V_127 as tb2_V_127"
        wstr += ",tb2.V_94 as tb2_V_94"
        wstr += ",tb2.V_116A as tb2_V_116A"
        wstr += " from V一覧表 as tb1"
        wstr += " inner join 別表V as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.年度 =  tb2.NENDO and tb1.年月 =  tb2.TUKI and tb1.区分 =  tb2.区分"
        wstr += "  where  tb1.大区分 = 1  " _
              & "  and   tb1.中区分 =  " & g中区分

        Try
            dw = db.ExecuteSql2(wstr, -1)
            If dw.HasRows = True Then
                While dw.Read
                    Dim 年月前 As Date
                    Dim TCD As Decimal = dw("tb1_TCD")
                    Dim HCD As Decimal = dw("tb1_HCD")
                    Dim 年月 As Date = dw("tb1_年月")
                    年月前 = DateAdd("m", -1, 年月)

                    '前月の年度に変換
                    Dim MM As String = 年月前.ToString.Substring(5, 2)
                    Dim 年度 As Date
                    If MM = "01" Or MM = "02" Or MM = "03" Or MM = "04" Then
                        年度 = DateAdd("yyyy", -1, 年月前).ToString.Substring(0, 4) & "/01/01"
                    Else
                        年度 = 年月前.ToString.Substring(0, 4) & "/01/01"
                    End If
                    '一覧表に更新
                    upd = "UPDATE V一覧表 SET "
                    ' The previous-month value comes from V_89. The key derivation above is
                    ' identical to that of the other functions.
                    upd += " V1312 =  " & Refer2("別表V", "V_89", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & 年度 & "' And TUKI = '" & 年月前 & "' And 区分 = " & dw("tb1_区分"), "")
                    upd += ",V1313 =  " & dw("tb2_V_91")
                    upd += ",V1314 =  " & dw("tb2_V_92")
                    upd += ",V1315 =  " & dw("tb2_V_93")
                    upd += ",V1316 =  " & dw("tb2_V_127")
                    upd += ",V1317 =  " & dw("tb2_V_94")
                    ' Only this function sets V1318; the other three leave it unchanged.
                    upd += ",V1318 =  " & dw("tb2_V_116A")
                    upd += " where TCD  = " & dw("tb1_TCD") & " and HCD = " & dw("tb1_HCD") & " and 大区分 = " & dw("tb1_大区分")
                    upd += " and 中区分 = " & dw("tb1_中区分") & " and 区分  = " & dw("tb1_区分") _
                    & " and 年月 = '" & dw("tb1_年月") & "' and 年度 = '" & dw("tb1_年度") & "';"

                    db.ExecuteSql(upd, -1)
                End While
            End If
            retc = True
            Return retc
        Catch ex As Exception
            ' The message prefix names this section, so a failure here can be told apart from one
            ' in the other three functions.
            Throw New Exception("事V411更新 " & ex.Message, ex)
        Finally
            If dw IsNot Nothing Then dw.Dispose()
        End Try

    End Function


End Class
End Namespace
