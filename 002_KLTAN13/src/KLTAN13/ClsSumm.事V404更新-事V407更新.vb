' Refreshes the V1312 to V1318 columns of V一覧表 from the 別表V table for rows whose 大区分 is 1 and
' whose 中区分 equals the caller's value. Each of the four functions follows the same path and
' differs only in which 別表V columns it copies. First it reads the V一覧表 rows joined to the 別表V row
' with the same key. Then, for each row, it issues an UPDATE. V1312 comes from a separate lookup
' of the previous month's 別表V row, and the remaining columns come from the same-month joined row.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class ClsSumm

    ''' <summary>
    ''' Copies the previous month's V_34 into V1312. It copies the same-month V_36, V_37, V_38,
    ''' V_117, V_39 and V_113A into V1313 to V1318. The return value is always True when the
    ''' function returns, because every failure is rethrown instead.
    ''' </summary>
    Public Function 事V404更新(g中区分 As Integer) As Boolean

        Dim rs As OdbcDataReader = Nothing
        Dim success As Boolean = False
        Dim sql As String, up_sql As String

        sql = "select "
        sql &= " tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.大区分 as tb1_大区分"
        sql &= ",tb1.中区分 as tb1_中区分"
        sql &= ",tb1.区分 as tb1_区分"
        sql &= ",tb1.年月 as tb1_年月"
        sql &= ",tb1.年度 as tb1_年度"
        sql &= ",tb1.V1312 as tb1_V1312" '変動費計
        sql &= ",tb1.V1313 as tb1_V1313" '変動費労務費
        sql &= ",tb1.V1314 as tb1_V1314" '変動費内(2)
        sql &= ",tb1.V1315 as tb1_V1315" '変動費内(3)
        sql &= ",tb1.V1316 as tb1_V1316" '変動費内(4)
        sql &= ",tb1.V1317 as tb1_V1317" '変動費内(5)
        sql &= ",tb1.V1318 as tb1_V1318" '変動費内(6)

        sql &= ",tb2.V_36 as tb2_V_36"
        sql &= ",tb2.V_37 as tb2_V_37"
        sql &= ",tb2.V_38 as tb2_V_38"
        sql &= ",tb2.V_117 as tb2_V_117"
        sql &= ",tb2.V_39 as tb2_V_39"
        sql &= ",tb2.V_113A as tb2_V_113A"

        sql &= " from V一覧表 as tb1"

        ' The inner join drops any V一覧表 row that has no 別表V row with the same TCD, HCD, year key,
        ' month and 区分, so such rows are never updated.
        sql &= " inner join 別表V as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.年度 =  tb2.NENDO and tb1.年月 =  tb2.TUKI and tb1.区分 =  tb2.区分"

        ' g中区分 is an Integer concatenated as text, so it reaches the SQL as a bare numeric
        ' literal.
        sql &= "  where  tb1.大区分 = 1   and   tb1.中区分 =  " & g中区分

        Try
            rs = db.ExecuteSql2(sql, -1)
            ' With no matching rows, nothing is updated and the function still reports True.
            If rs.HasRows = True Then

                Dim nen1 As Date
                Dim nen11 As String

                While rs.Read()
                    Dim aTCD As Decimal = rs("tb1_TCD")
                    Dim aHCD As Decimal = rs("tb1_HCD")
                    Dim date1 As Date = rs("tb1_年月")
                    ' The V1312 value is taken from the month before the row's 年月, so the lookup
                    ' key is shifted back one month here.
                    Dim date2 As Date = DateAdd("m", -1, date1)
                    ' Taking characters 5–6 as the month only works if the current culture renders
                    ' dates as yyyy/MM/dd.
                    nen11 = date2.ToString.Substring(5, 2)

                    ' Months 01 to 04 are counted under the previous year's key. For example, 年月
                    ' 2021/05/01 gives date2 2021/04/01 and nen1 2020/01/01. 年月 2021/06/01 gives
                    ' date2 2021/05/01 and nen1 2021/01/01.
                    If nen11 = "01" Or nen11 = "02" Or nen11 = "03" Or nen11 = "04" Then
                        ' nen1 is a Date built from a "yyyy/01/01" string, so the year key always
                        ' points at January 1.
                        nen1 = DateAdd("yyyy", -1, date2).ToString.Substring(0, 4) & "/01/01"
                    Else
                        nen1 = date2.ToString.Substring(0, 4) & "/01/01"
                    End If

                    up_sql = "UPDATE V一覧表 SET "
                    ' Refer2's result is spliced into the SQL text unchanged, so it must render as
                    ' something valid after "V1312 =". The condition quotes nen1 and date2 using
                    ' their default string conversion.
                    up_sql &= " V1312 =  " & Refer2("別表V", "V_34", "TCD = " & aTCD & " And HCD = " & aHCD & " And NENDO = '" & nen1 & "' And TUKI = '" & date2 & "' And 区分 = " & rs("tb1_区分"), "")
                    ' These values come straight from the joined row for the same month and 区分,
                    ' with no conversion or null handling before concatenation.
                    up_sql &= ",V1313 =  " & rs("tb2_V_36")
                    up_sql &= ",V1314 =  " & rs("tb2_V_37")
                    up_sql &= ",V1315 =  " & rs("tb2_V_38")
                    up_sql &= ",V1316 =  " & rs("tb2_V_117")
                    up_sql &= ",V1317 =  " & rs("tb2_V_39")
                    up_sql &= ",V1318 =  " & rs("tb2_V_113A")

                    ' The WHERE clause repeats every key column read from the row, so each UPDATE
                    ' targets only the row currently being read.
                    up_sql &= " where TCD  = " & rs("tb1_TCD")
                    up_sql &= " and HCD = " & rs("tb1_HCD")
                    up_sql &= " and 大区分 = " & rs("tb1_大区分")
                    up_sql &= " and 中区分 = " & rs("tb1_中区分")
                    up_sql &= " and 区分  = " & rs("tb1_区分")
                    ' 年月 and 年度 are compared as quoted text built from the reader's values. They
                    ' must convert back to the stored values for the row to be matched.
                    up_sql &= " and 年月 = '" & rs("tb1_年月") & "'"
                    up_sql &= " and 年度 = '" & rs("tb1_年度") & "';"
                    ' Each UPDATE runs while the reader is still open. A failure partway leaves
                    ' earlier rows already updated.
                    db.ExecuteSql(up_sql, -1)

                End While
            End If

            ' This is the only return path; success is never returned as False.
            success = True
            Return success
        Catch ex As Exception
            ' The function name is prefixed to the message, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("事V404更新 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both normal return and exception, after the loop has
            ' finished using it.
            If rs IsNot Nothing Then rs.Dispose()
        End Try

    End Function


    ''' <summary>
    ''' Same flow as 事V404更新. The previous month's V_45 goes into V1312, and the same-month V_47,
    ''' V_48, V_49, V_119, V_50 and V_114A go into V1313 to V1318.
    ''' </summary>
    Public Function 事V405更新(g中区分 As Integer) As Boolean

        Dim rs As OdbcDataReader = Nothing
        Dim success As Boolean = False
        Dim sql As String, up_sql As String

        sql = "select "
        sql &= " tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.大区分 as tb1_大区分"
        sql &= ",tb1.中区分 as tb1_中区分"
        sql &= ",tb1.区分 as tb1_区分"
        sql &= ",tb1.年月 as tb1_年月"
        sql &= ",tb1.年度 as tb1_年度"
        sql &= ",tb1.V1312 as tb1_V1312" '変動費計
        sql &= ",tb1.V1313 as tb1_V1313" '変動費労務費
        sql &= ",tb1.V1314 as tb1_V1314" '変動費内(2)
        sql &= ",tb1.V1315 as tb1_V1315" '変動費内(3)
        sql &= ",tb1.V1316 as tb1_V1316" '変動費内(4)
        sql &= ",tb1.V1317 as tb1_V1317" '変動費内(5)
        sql &= ",tb1.V1318 as tb1_V1318" '変動費内(6)

        sql &= ",tb2.V_47 as tb2_V_47"
        sql &= ",tb2.V_48 as tb2_V_48"
        sql &= ",tb2.V_49 as tb2_V_49"
        sql &= ",tb2.V_119 as tb2_V_119"
        sql &= ",tb2.V_50 as tb2_V_50"
        sql &= ",tb2.V_114A as tb2_V_114A"

        sql &= " from V一覧表 as tb1"

        sql &= " inner join 別表V as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.年度 =  tb2.NENDO and tb1.年月 =  tb2.TUKI and tb1.区分 =  tb2.区分"

        sql &= "  where  tb1.大区分 = 1   and   tb1.中区分 =  " & g中区分

        Try
            rs = db.ExecuteSql2(sql, -1)
            If rs.HasRows = True Then

                Dim nen1 As Date
                Dim nen11 As String

                While rs.Read()
                    Dim aTCD As Decimal = rs("tb1_TCD")
                    Dim aHCD As Decimal = rs("tb1_HCD")
                    Dim date1 As Date = rs("tb1_年月")
                    Dim date2 As Date = DateAdd("m", -1, date1)
                    ' Same culture-dependent month extraction as in 事V404更新.
                    nen11 = date2.ToString.Substring(5, 2)

                    ' Months 01 to 04 of the previous month fall back one year, giving the same
                    ' year key as in 事V404更新.
                    If nen11 = "01" Or nen11 = "02" Or nen11 = "03" Or nen11 = "04" Then
                        nen1 = DateAdd("yyyy", -1, date2).ToString.Substring(0, 4) & "/01/01"
                    Else
                        nen1 = date2.ToString.Substring(0, 4) & "/01/01"
                    End If

                    up_sql = "UPDATE V一覧表 SET "
                    ' Only the column name V_45 differs from the 事V404更新 lookup; the key condition
                    ' is identical.
                    up_sql &= " V1312 =  " & Refer2("別表V", "V_45", "TCD = " & aTCD & " And HCD = " & aHCD & " And NENDO = '" & nen1 & "' And TUKI = '" & date2 & "' And 区分 = " & rs("tb1_区分"), "")
                    up_sql &= ",V1313 =  " & rs("tb2_V_47")
                    up_sql &= ",V1314 =  " & rs("tb2_V_48")
                    up_sql &= ",V1315 =  " & rs("tb2_V_49")
                    up_sql &= ",V1316 =  " & rs("tb2_V_119")
                    up_sql &= ",V1317 =  " & rs("tb2_V_50")
                    up_sql &= ",V1318 =  " & rs("tb2_V_114A")

                    up_sql &= " where TCD  = " & rs("tb1_TCD")
                    up_sql &= " and HCD = " & rs("tb1_HCD")
                    up_sql &= " and 大区分 = " & rs("tb1_大区分")
                    up_sql &= " and 中区分 = " & rs("tb1_中区分")
                    up_sql &= " and 区分  = " & rs("tb1_区分")
                    up_sql &= " and 年月 = '" & rs("tb1_年月") & "'"
                    up_sql &= " and 年度 = '" & rs("tb1_年度") & "';"
                    ' One UPDATE is issued per joined row, each using that row's full key.
                    db.ExecuteSql(up_sql, -1)

                End While
            End If

            success = True
            Return success
        Catch ex As Exception
            Throw New Exception("事V405更新 " & ex.Message, ex)
        Finally
            If rs IsNot Nothing Then rs.Dispose()
        End Try


    End Function


    ''' <summary>
    ''' Same flow as 事V404更新. The previous month's V_300 goes into V1312, and the same-month V_301,
    ''' V_302, V_303, V_304, V_305 and V_115A go into V1313 to V1318.
    ''' </summary>
    Public Function 事V406更新(g中区分 As Integer) As Boolean

        Dim rs As OdbcDataReader = Nothing
        Dim success As Boolean = False
        Dim sql As String, up_sql As String

        sql = "select "
        sql &= " tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.大区分 as tb1_大区分"
        sql &= ",tb1.中区分 as tb1_中区分"
        sql &= ",tb1.区分 as tb1_区分"
        sql &= ",tb1.年月 as tb1_年月"
        sql &= ",tb1.年度 as tb1_年度"
        sql &= ",tb1.V1312 as tb1_V1312" '変動費計
        sql &= ",tb1.V1313 as tb1_V1313" '変動費労務費
        sql &= ",tb1.V1314 as tb1_V1314" '変動費内(2)
        sql &= ",tb1.V1315 as tb1_V1315" '変動費内(3)
        sql &= ",tb1.V1316 as tb1_V1316" '変動費内(4)
        sql &= ",tb1.V1317 as tb1_V1317" '変動費内(5)
        sql &= ",tb1.V1318 as tb1_V1318" '変動費内(6)

        sql &= ",tb2.V_301 as tb2_V_301"
        sql &= ",tb2.V_302 as tb2_V_302"
        sql &= ",tb2.V_303 as tb2_V_303"
        sql &= ",tb2.V_304 as tb2_V_304"
        sql &= ",tb2.V_305 as tb2_V_305"
        sql &= ",tb2.V_115A as tb2_V_115A"

        sql &= " from V一覧表 as tb1"

        sql &= " inner join 別表V as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.年度 =  tb2.NENDO and tb1.年月 =  tb2.TUKI and tb1.区分 =  tb2.区分"

        sql &= "  where  tb1.大区分 = 1   and   tb1.中区分 =  " & g中区分

        Try
            rs = db.ExecuteSql2(sql, -1)
            If rs.HasRows = True Then

                Dim nen1 As Date
                Dim nen11 As String

                While rs.Read()
                    Dim aTCD As Decimal = rs("tb1_TCD")
                    Dim aHCD As Decimal = rs("tb1_HCD")
                    Dim date1 As Date = rs("tb1_年月")
                    Dim date2 As Date = DateAdd("m", -1, date1)
                    nen11 = date2.ToString.Substring(5, 2)

                    If nen11 = "01" Or nen11 = "02" Or nen11 = "03" Or nen11 = "04" Then
                        nen1 = DateAdd("yyyy", -1, date2).ToString.Substring(0, 4) & "/01/01"
                    Else
                        nen1 = date2.ToString.Substring(0, 4) & "/01/01"
                    End If

                    up_sql = "UPDATE V一覧表 SET "
                    ' The previous-month lookup reads V_300, using the same TCD, HCD, year key,
                    ' month and 区分 condition as the other functions.
                    up_sql &= " V1312 =  " & Refer2("別表V", "V_300", "TCD = " & aTCD & " And HCD = " & aHCD & " And NENDO = '" & nen1 & "' And TUKI = '" & date2 & "' And 区分 = " & rs("tb1_区分"), "")
                    up_sql &= ",V1313 =  " & rs("tb2_V_301")
                    up_sql &= ",V1314 =  " & rs("tb2_V_302")
                    up_sql &= ",V1315 =  " & rs("tb2_V_303")
                    up_sql &= ",V1316 =  " & rs("tb2_V_304")
                    up_sql &= ",V1317 =  " & rs("tb2_V_305")
                    ' V1318 here comes from V_115A of the same-month joined row.
                    up_sql &= ",V1318 =  " & rs("tb2_V_115A")

                    up_sql &= " where TCD  = " & rs("tb1_TCD")
                    up_sql &= " and HCD = " & rs("tb1_HCD")
                    up_sql &= " and 大区分 = " & rs("tb1_大区分")
                    up_sql &= " and 中区分 = " & rs("tb1_中区分")
                    up_sql &= " and 区分  = " & rs("tb1_区分")
                    up_sql &= " and 年月 = '" & rs("tb1_年月") & "'"
                    up_sql &= " and 年度 = '" & rs("tb1_年度") & "';"
                    db.ExecuteSql(up_sql, -1)

                End While
            End If

            success = True
            Return success
        Catch ex As Exception
            Throw New Exception("事V406更新 " & ex.Message, ex)
        Finally
            If rs IsNot Nothing Then rs.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Same flow as 事V404更新, but only V1312 to V1317 are written. The previous month's V_56 goes
    ''' into V1312, and the same-month V_58, V_59, V_60, V_121 and V_61 go into V1313 to V1317.
    ''' V1318 is left as stored.
    ''' </summary>
    Public Function 事V407更新(g中区分 As Integer) As Boolean

        Dim rs As OdbcDataReader = Nothing
        Dim success As Boolean = False
        Dim sql As String, up_sql As String

        sql = "select "
        sql &= " tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.大区分 as tb1_大区分"
        sql &= ",tb1.中区分 as tb1_中区分"
        sql &= ",tb1.区分 as tb1_区分"
        sql &= ",tb1.年月 as tb1_年月"
        sql &= ",tb1.年度 as tb1_年度"
        sql &= ",tb1.V1312 as tb1_V1312" '変動費計
        sql &= ",tb1.V1313 as tb1_V1313" '変動費労務費
        sql &= ",tb1.V1314 as tb1_V1314" '変動費内(2)
        sql &= ",tb1.V1315 as tb1_V1315" '変動費内(3)
        sql &= ",tb1.V1316 as tb1_V1316" '変動費内(4)
        sql &= ",tb1.V1317 as tb1_V1317" '変動費内(5)

        ' Only five same-month 別表V columns are read here, matching the five columns set after
        ' V1312.
        sql &= ",tb2.V_58 as tb2_V_58"
        sql &= ",tb2.V_59 as tb2_V_59"
        sql &= ",tb2.V_60 as tb2_V_60"
        sql &= ",tb2.V_121 as tb2_V_121"
        sql &= ",tb2.V_61 as tb2_V_61"

        sql &= " from V一覧表 as tb1"

        sql &= " inner join 別表V as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.年度 =  tb2.NENDO and tb1.年月 =  tb2.TUKI and tb1.区分 =  tb2.区分"

        sql &= "  where  tb1.大区分 = 1   and   tb1.中区分 =  " & g中区分

        Try
            rs = db.ExecuteSql2(sql, -1)
            If rs.HasRows = True Then

                Dim nen1 As Date
                Dim nen11 As String

                While rs.Read()
                    Dim aTCD As Decimal = rs("tb1_TCD")
                    Dim aHCD As Decimal = rs("tb1_HCD")
                    Dim date1 As Date = rs("tb1_年月")
                    Dim date2 As Date = DateAdd("m", -1, date1)
                    nen11 = date2.ToString.Substring(5, 2)

                    If nen11 = "01" Or nen11 = "02" Or nen11 = "03" Or nen11 = "04" Then
                        nen1 = DateAdd("yyyy", -1, date2).ToString.Substring(0, 4) & "/01/01"
                    Else
                        nen1 = date2.ToString.Substring(0, 4) & "/01/01"
                    End If

                    up_sql = "UPDATE V一覧表 SET "
                    ' The previous-month lookup reads V_56, with the same year-key rule applied to
                    ' date2.
                    up_sql &= " V1312 =  " & Refer2("別表V", "V_56", "TCD = " & aTCD & " And HCD = " & aHCD & " And NENDO = '" & nen1 & "' And TUKI = '" & date2 & "' And 区分 = " & rs("tb1_区分"), "")
                    up_sql &= ",V1313 =  " & rs("tb2_V_58")
                    up_sql &= ",V1314 =  " & rs("tb2_V_59")
                    up_sql &= ",V1315 =  " & rs("tb2_V_60")
                    up_sql &= ",V1316 =  " & rs("tb2_V_121")
                    ' The SET list ends at V1317, so any existing V1318 value in the row is
                    ' unchanged.
                    up_sql &= ",V1317 =  " & rs("tb2_V_61")

                    up_sql &= " where TCD  = " & rs("tb1_TCD")
                    up_sql &= " and HCD = " & rs("tb1_HCD")
                    up_sql &= " and 大区分 = " & rs("tb1_大区分")
                    up_sql &= " and 中区分 = " & rs("tb1_中区分")
                    up_sql &= " and 区分  = " & rs("tb1_区分")
                    up_sql &= " and 年月 = '" & rs("tb1_年月") & "'"
                    up_sql &= " and 年度 = '" & rs("tb1_年度") & "';"
                    db.ExecuteSql(up_sql, -1)

                End While
            End If

            success = True
            Return success
        Catch ex As Exception
            ' The message prefix names this function, so the caller can tell which of the four
            ' updates failed.
            Throw New Exception("事V407更新 " & ex.Message, ex)
        Finally
            If rs IsNot Nothing Then rs.Dispose()
        End Try

    End Function

End Class
End Namespace
