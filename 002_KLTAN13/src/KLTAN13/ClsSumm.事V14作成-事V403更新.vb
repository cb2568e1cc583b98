' Builds and maintains rows of the V一覧表 table through the shared db object, using SQL text
' assembled by string concatenation. 事V14作成 and 事V15作成 each insert twelve monthly rows from a
' start month, with 区分 0 or 2, a 年度 date derived from each month, and zeroed V columns. 事V401更新,
' 事V402更新 and 事V403更新 read V一覧表 rows with 大区分 1 joined to 別表V on the same key. They then overwrite
' V1312 onward from the joined columns, plus a previous-month value fetched through Refer2. Each
' method wraps any failure in a new Exception prefixed with its own name instead of returning
' False.
Option Explicit On

Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class ClsSumm

    ''' <summary>
    ''' V14レコード作成
    ''' </summary>
    Public Function 事V14作成(ByVal g大区分 As Integer, ByVal g中区分 As Integer, ByVal g開始月 As String) As Boolean
        事V14作成 = False

        Dim SQL As String
        Dim WK月 As Integer
        Dim WK月Date As DateTime

        Dim EDIT_WK月 As String

        Try
            ' Runs once per month for twelve consecutive months, and WK月 1 is the start month
            ' itself, so a start of 2023/04/01 yields 2023/04/01 through 2024/03/01. g開始月 must
            ' parse as a date, or DateAdd throws.
            For WK月 = 1 To 12

                '設定情報の年月開始月を加算
                WK月Date = DateAdd("m", WK月 - 1, g開始月)

                ' Reads the month as characters 6 and 7 of the culture-formatted date. This
                ' assumes ToString renders a four-digit year, one separator and a two-digit month,
                ' as in 2024/01/01 0:00:00 giving "01".
                EDIT_WK月 = WK月Date.ToString().Substring(5, 2)

                'V14レコードの用意
                SQL = "insert into V一覧表("
                SQL += "  TCD"
                SQL += " ,HCD"
                SQL += " ,大区分"
                SQL += " ,中区分"
                SQL += " ,区分"
                SQL += " ,年月"
                SQL += " ,年度"
                SQL += " ,V1312"
                SQL += " ,V1313"
                SQL += ")"
                SQL += " values("
                ' TCD and HCD come from gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ and gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, written unquoted, and all
                ' twelve rows get the same pair.
                SQL += " " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
                SQL += "," & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
                SQL += "," & g大区分
                SQL += "," & g中区分
                ' 区分 0 separates these rows from the 区分 2 rows of 事V15作成. The update methods join
                ' on 区分, so this decides which 別表V row each one pairs with.
                SQL += "," & 0
                ' The month is quoted as text in the culture's date format. Worked 年度 with start
                ' 2023/04/01: WK月 10 gives 2024/01, month "01", so 年度 is 2023/01/01. WK月 9 gives
                ' 2023/12, also 2023/01/01.
                SQL += ",'" & DateAdd("m", WK月 - 1, g開始月) & "'"
                '年月が1～3月の時年度は年を-1でセットする
                SQL += ",'" & If(EDIT_WK月 = "01" Or EDIT_WK月 = "02" Or EDIT_WK月 = "03",
                                  DateAdd("yyyy", -1, WK月Date).ToString().Substring(0, 4) & "/01/01",
                                  WK月Date.ToString().Substring(0, 4) & "/01/01") & "'"
                ' V1312 and V1313 start at zero until an update method overwrites them.
                SQL += "," & 0
                SQL += "," & 0
                SQL += ");"
                'V14レコードの更新
                db.ExecuteSql(SQL, -1)

            Next

            事V14作成 = True

        Catch ex As Exception
            ' The result is either True or an exception, never False. Rows inserted in earlier
            ' iterations are not removed by this method.
            Throw New Exception("事V14作成 " & ex.Message, ex)
        Finally

        End Try

    End Function

    ''' <summary>
    ''' V15レコード作成
    ''' </summary>
    Public Function 事V15作成(ByVal g大区分 As Integer, ByVal g中区分 As Integer, ByVal g開始月 As String) As Boolean
        事V15作成 = False

        Dim SQL As String
        Dim WK月 As Integer
        Dim WK月Date As DateTime

        Dim EDIT_WK月 As String

        Try
            ' Same twelve-month walk as 事V14作成. Example with start 2023/06/01: WK月 8 gives 2024/01
            ' and WK月 12 gives 2024/05, and both get 年度 2023/01/01 under the 01 to 05 rule.
            For WK月 = 1 To 12

                '設定情報の年月開始月を加算
                WK月Date = DateAdd("m", WK月 - 1, g開始月)

                EDIT_WK月 = WK月Date.ToString().Substring(5, 2)

                'V15レコードの用意
                SQL = "insert into V一覧表("
                SQL += "  TCD"
                SQL += " ,HCD"
                SQL += " ,大区分"
                SQL += " ,中区分"
                SQL += " ,区分"
                SQL += " ,年月"
                SQL += " ,年度"
                SQL += " ,V1312"
                SQL += ")"
                SQL += " values("
                SQL += " " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
                SQL += "," & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
                SQL += "," & g大区分
                SQL += "," & g中区分
                ' 区分 2 keeps these rows apart from the 区分 0 rows written by 事V14作成.
                SQL += "," & 2
                SQL += ",'" & DateAdd("m", WK月 - 1, g開始月) & "'"
                '年月が1～5月の時年度は年を-1でセットする
                SQL += ",'" & If(EDIT_WK月 = "01" Or EDIT_WK月 = "02" Or EDIT_WK月 = "03" Or EDIT_WK月 = "04" Or EDIT_WK月 = "05",
                                  DateAdd("yyyy", -1, WK月Date).ToString().Substring(0, 4) & "/01/01",
                                  WK月Date.ToString().Substring(0, 4) & "/01/01") & "'"
                ' Only V1312 is zeroed. V1313 is absent from the column list, so it gets whatever
                ' the table itself assigns.
                SQL += "," & 0
                SQL += ");"
                'V15レコードの更新
                db.ExecuteSql(SQL, -1)

            Next

            事V15作成 = True

        Catch ex As Exception
            ' Rethrows with the method name as prefix, keeping the original as the inner
            ' exception.
            Throw New Exception("事V15作成 " & ex.Message, ex)
        Finally

        End Try

    End Function

    ''' <summary>
    ''' V1312～V1317までの更新処理
    ''' </summary>
    Public Function 事V401更新(ByVal g中区分 As Integer) As Boolean

        ' Declared outside Try so the Finally block can dispose the reader even when the query
        ' fails.
        Dim dr As OdbcDataReader = Nothing

        事V401更新 = False

        '更新用データの読込
        Dim SQL As String = "select "
        SQL = SQL & " tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.大区分 as tb1_大区分"
        SQL = SQL & ",tb1.中区分 as tb1_中区分"
        SQL = SQL & ",tb1.区分 as tb1_区分"
        SQL = SQL & ",tb1.年月 as tb1_年月"
        SQL = SQL & ",tb1.年度 as tb1_年度"
        SQL = SQL & ",tb1.V1312 as tb1_V1312"
        SQL = SQL & ",tb1.V1313 as tb1_V1313"
        SQL = SQL & ",tb1.V1314 as tb1_V1314"
        SQL = SQL & ",tb1.V1315 as tb1_V1315"
        SQL = SQL & ",tb1.V1316 as tb1_V1316"
        SQL = SQL & ",tb1.V1317 as tb1_V1317"

        SQL = SQL & ",tb2.V_3 as tb2_V_3"
        SQL = SQL & ",tb2.V_4 as tb2_V_4"
        SQL = SQL & ",tb2.V_5 as tb2_V_5"
        SQL = SQL & ",tb2.V_111 as tb2_V_111"
        SQL = SQL & ",tb2.V_6 as tb2_V_6"
        SQL = SQL & " from V一覧表 as tb1"
        ' The inner join keeps only V一覧表 rows that have a 別表V row with equal TCD, HCD, 年度, 年月 and
        ' 区分. Rows without such a partner are never updated.
        SQL = SQL & " inner join 別表V as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.年度 =  tb2.NENDO and tb1.年月 =  tb2.TUKI and tb1.区分 =  tb2.区分"
        ' Always reads 大区分 1, whatever the caller passes. g中区分 only narrows the set, and the other
        ' two update methods use the same filter.
        SQL = SQL & "  where  tb1.大区分 = " & 1 & "  " & " and  " & " tb1.中区分 =  " & g中区分

        Try

            ' Each row's UPDATE is issued through db.ExecuteSql while this reader is still open.
            dr = db.ExecuteSql2(SQL, -1)

            ' When no rows match, nothing is updated and the method still returns True.
            If dr.HasRows Then

                While dr.Read

                    Dim USQL As String

                    Dim W_TCD As Decimal
                    Dim W_HCD As Decimal
                    Dim W_先月 As Date
                    Dim W_先年度 As Date

                    ' TCD and HCD are kept to rebuild the previous-month condition passed to
                    ' Refer2.
                    W_TCD = dr.Item("tb1_TCD")
                    W_HCD = dr.Item("tb1_HCD")
                    W_先月 = dr.Item("tb1_年月")

                    '更新用年度の取得
                    W_先月 = DateAdd("m", -1, W_先月)
                    ' Months 01 to 04 of the previous month fall into the prior year. For example,
                    ' 年月 2023/05/01 gives 先月 2023/04/01 and 先年度 2022/01/01. 年月 2023/06/01 gives 先月
                    ' 2023/05/01 and 先年度 2023/01/01.
                    Dim EDIT_WK月 As String = W_先月.ToString().Substring(5, 2)
                    ' W_先年度 is a Date, so the "YYYY/01/01" string is converted on assignment. It
                    ' is turned back into culture-formatted text when concatenated into the Refer2
                    ' condition.
                    W_先年度 = If(EDIT_WK月 = "01" Or EDIT_WK月 = "02" Or EDIT_WK月 = "03" Or EDIT_WK月 = "04",
                        DateAdd("yyyy", -1, W_先月).ToString().Substring(0, 4) & "/01/01",
                        W_先月.ToString().Substring(0, 4) & "/01/01")

                    USQL = "UPDATE V一覧表 SET "
                    ' V1312 is not taken from the joined row. It comes from column V_1 of the 別表V
                    ' row for the same TCD, HCD and 区分 at the previous month and its 年度, as
                    ' returned by Refer2. That value is concatenated unquoted.
                    USQL = USQL & " V1312 =  " & Refer2("別表V", "V_1", "TCD = " & W_TCD & " And HCD = " & W_HCD & " And NENDO = '" &
                                                        W_先年度 & "' And TUKI = '" & W_先月 & "' And 区分 = " & dr.Item("tb1_区分"), "")
                    ' V1313 to V1317 receive V_3, V_4, V_5, V_111 and V_6 of the joined row, in
                    ' that order, as raw SQL text. A null value concatenates as nothing, which
                    ' leaves the SET clause incomplete, so the statement fails and the method
                    ' throws.
                    USQL += ",V1313 =  " & dr.Item("tb2_V_3")
                    USQL += ",V1314 =  " & dr.Item("tb2_V_4")
                    USQL += ",V1315 =  " & dr.Item("tb2_V_5")
                    USQL += ",V1316 =  " & dr.Item("tb2_V_111")
                    USQL += ",V1317 =  " & dr.Item("tb2_V_6")

                    ' The WHERE clause repeats every key column of the row just read, so each
                    ' UPDATE targets exactly that V一覧表 row.
                    USQL += " where TCD  = " & dr.Item("tb1_TCD") & " and HCD = " & dr.Item("tb1_HCD") & " and 大区分 = " & dr.Item("tb1_大区分")
                    USQL += " and 中区分 = " & dr.Item("tb1_中区分") & " and 区分  = " & dr.Item("tb1_区分") & " and 年月 = '" & dr.Item("tb1_年月") & "' and 年度 = '" & dr.Item("tb1_年度") & "';"

                    'V一覧表レコードの更新
                    db.ExecuteSql(USQL, -1)

                End While

            End If

            事V401更新 = True

        Catch ex As Exception
            ' Rows updated before a failure stay updated; the error is rethrown with the method
            ' name as prefix.
            Throw New Exception("事V401更新 " & ex.Message, ex)
        Finally
            ' Runs on success and failure alike. The reader is still Nothing if ExecuteSql2 threw.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' V1312～V1318（介護24時間）の更新処理
    ''' </summary>
    Public Function 事V402更新(ByVal g中区分 As Integer) As Boolean

        Dim dr As OdbcDataReader = Nothing

        事V402更新 = False

        '更新用データの読込
        Dim SQL As String = "select "
        SQL = SQL & " tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.大区分 as tb1_大区分"
        SQL = SQL & ",tb1.中区分 as tb1_中区分"
        SQL = SQL & ",tb1.区分 as tb1_区分"
        SQL = SQL & ",tb1.年月 as tb1_年月"
        SQL = SQL & ",tb1.年度 as tb1_年度"
        SQL = SQL & ",tb1.V1312 as tb1_V1312"
        SQL = SQL & ",tb1.V1313 as tb1_V1313"
        SQL = SQL & ",tb1.V1314 as tb1_V1314"
        SQL = SQL & ",tb1.V1315 as tb1_V1315"
        SQL = SQL & ",tb1.V1316 as tb1_V1316"
        SQL = SQL & ",tb1.V1317 as tb1_V1317"
        SQL = SQL & ",tb1.V1318 as tb1_V1318"

        ' These six columns fill V1313 to V1318 in the order listed, one more target column than
        ' 事V401更新.
        SQL = SQL & ",tb2.V_14 as tb2_V_14"
        SQL = SQL & ",tb2.V_15 as tb2_V_15"
        SQL = SQL & ",tb2.V_16 as tb2_V_16"
        SQL = SQL & ",tb2.V_113 as tb2_V_113"
        SQL = SQL & ",tb2.V_17 as tb2_V_17"
        SQL = SQL & ",tb2.V_111A as tb2_V_111A"
        SQL = SQL & " from V一覧表 as tb1"
        ' Same join and 大区分 1 filter as 事V401更新, so only rows that have a matching 別表V row are
        ' touched.
        SQL = SQL & " inner join 別表V as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.年度 =  tb2.NENDO and tb1.年月 =  tb2.TUKI and tb1.区分 =  tb2.区分"
        SQL = SQL & "  where  tb1.大区分 = " & 1 & "  " & " and  " & " tb1.中区分 =  " & g中区分

        Try

            dr = db.ExecuteSql2(SQL, -1)

            If dr.HasRows Then

                While dr.Read

                    Dim USQL As String

                    Dim W_TCD As Decimal
                    Dim W_HCD As Decimal
                    Dim W_先月 As Date
                    Dim W_先年度 As Date

                    W_TCD = dr.Item("tb1_TCD")
                    W_HCD = dr.Item("tb1_HCD")
                    W_先月 = dr.Item("tb1_年月")

                    '更新用年度の取得
                    W_先月 = DateAdd("m", -1, W_先月)
                    ' Same previous-month rule as 事V401更新. For example, 年月 2024/02/01 gives 先月
                    ' 2024/01/01, month "01", and 先年度 2023/01/01.
                    Dim EDIT_WK月 As String = W_先月.ToString().Substring(5, 2)
                    W_先年度 = If(EDIT_WK月 = "01" Or EDIT_WK月 = "02" Or EDIT_WK月 = "03" Or EDIT_WK月 = "04",
                        DateAdd("yyyy", -1, W_先月).ToString().Substring(0, 4) & "/01/01",
                        W_先月.ToString().Substring(0, 4) & "/01/01")

                    USQL = "UPDATE V一覧表 SET "
                    ' Here V1312 takes V_12 of the previous-month 別表V row instead of V_1.
                    USQL = USQL & " V1312 =  " & Refer2("別表V", "V_12", "TCD = " & W_TCD & " And HCD = " & W_HCD & " And NENDO = '" & W_先年度 & "' And TUKI = '" & W_先月 & "' And 区分 = " & dr.Item("tb1_区分"), "")
                    USQL += ",V1313 =  " & dr.Item("tb2_V_14")
                    USQL += ",V1314 =  " & dr.Item("tb2_V_15")
                    USQL += ",V1315 =  " & dr.Item("tb2_V_16")
                    USQL += ",V1316 =  " & dr.Item("tb2_V_113")
                    USQL += ",V1317 =  " & dr.Item("tb2_V_17")
                    ' V1318 receives V_111A. A null there fails the statement just as in the other
                    ' columns.
                    USQL += ",V1318 =  " & dr.Item("tb2_V_111A")

                    USQL += " where TCD  = " & dr.Item("tb1_TCD") & " and HCD = " & dr.Item("tb1_HCD") & " and 大区分 = " & dr.Item("tb1_大区分")
                    ' The key match is identical to 事V401更新, so rows of other 大区分 or 中区分 are left
                    ' alone.
                    USQL += " and 中区分 = " & dr.Item("tb1_中区分") & " and 区分  = " & dr.Item("tb1_区分") & " and 年月 = '" & dr.Item("tb1_年月") & "' and 年度 = '" & dr.Item("tb1_年度") & "';"

                    'V一覧表レコードの更新
                    db.ExecuteSql(USQL, -1)

                End While

            End If

            事V402更新 = True

        Catch ex As Exception
            ' Rethrows with the method name as prefix, keeping the original as the inner
            ' exception.
            Throw New Exception("事V402更新 " & ex.Message, ex)
        Finally
            ' Disposes the reader whether the loop finished or threw.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' V1312～V1318（定期巡回サービス）の更新処理
    ''' </summary>
    Public Function 事V403更新(ByVal g中区分 As Integer) As Boolean

        Dim dr As OdbcDataReader = Nothing

        事V403更新 = False

        '更新用データの読込
        Dim SQL As String = "select "
        SQL = SQL & " tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.大区分 as tb1_大区分"
        SQL = SQL & ",tb1.中区分 as tb1_中区分"
        SQL = SQL & ",tb1.区分 as tb1_区分"
        SQL = SQL & ",tb1.年月 as tb1_年月"
        SQL = SQL & ",tb1.年度 as tb1_年度"
        SQL = SQL & ",tb1.V1312 as tb1_V1312"
        SQL = SQL & ",tb1.V1313 as tb1_V1313"
        SQL = SQL & ",tb1.V1314 as tb1_V1314"
        SQL = SQL & ",tb1.V1315 as tb1_V1315"
        SQL = SQL & ",tb1.V1316 as tb1_V1316"
        SQL = SQL & ",tb1.V1317 as tb1_V1317"
        SQL = SQL & ",tb1.V1318 as tb1_V1318"

        ' V_25, V_26, V_27, V_115, V_28 and V_112A fill V1313 to V1318 in that order.
        SQL = SQL & ",tb2.V_25 as tb2_V_25"
        SQL = SQL & ",tb2.V_26 as tb2_V_26"
        SQL = SQL & ",tb2.V_27 as tb2_V_27"
        SQL = SQL & ",tb2.V_115 as tb2_V_115"
        SQL = SQL & ",tb2.V_28 as tb2_V_28"
        SQL = SQL & ",tb2.V_112A as tb2_V_112A"
        SQL = SQL & " from V一覧表 as tb1"
        SQL = SQL & " inner join 別表V as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.年度 =  tb2.NENDO and tb1.年月 =  tb2.TUKI and tb1.区分 =  tb2.区分"
        SQL = SQL & "  where  tb1.大区分 = " & 1 & "  " & " and  " & " tb1.中区分 =  " & g中区分

        Try

            dr = db.ExecuteSql2(SQL, -1)

            If dr.HasRows Then

                While dr.Read

                    Dim USQL As String

                    Dim W_TCD As Decimal
                    Dim W_HCD As Decimal
                    Dim W_先月 As Date
                    Dim W_先年度 As Date

                    W_TCD = dr.Item("tb1_TCD")
                    W_HCD = dr.Item("tb1_HCD")
                    W_先月 = dr.Item("tb1_年月")

                    '更新用年度の取得
                    W_先月 = DateAdd("m", -1, W_先月)
                    ' Example: 年月 2023/01/01 gives 先月 2022/12/01, month "12", so 先年度 stays
                    ' 2022/01/01.
                    Dim EDIT_WK月 As String = W_先月.ToString().Substring(5, 2)
                    W_先年度 = If(EDIT_WK月 = "01" Or EDIT_WK月 = "02" Or EDIT_WK月 = "03" Or EDIT_WK月 = "04",
                        DateAdd("yyyy", -1, W_先月).ToString().Substring(0, 4) & "/01/01",
                        W_先月.ToString().Substring(0, 4) & "/01/01")

                    USQL = "UPDATE V一覧表 SET "
                    ' The previous-month value for V1312 comes from column V_23.
                    USQL = USQL & " V1312 =  " & Refer2("別表V", "V_23", "TCD = " & W_TCD & " And HCD = " & W_HCD & " And NENDO = '" & W_先年度 & "' And TUKI = '" & W_先月 & "' And 区分 = " & dr.Item("tb1_区分"), "")
                    USQL += ",V1313 =  " & dr.Item("tb2_V_25")
                    USQL += ",V1314 =  " & dr.Item("tb2_V_26")
                    USQL += ",V1315 =  " & dr.Item("tb2_V_27")
                    USQL += ",V1316 =  " & dr.Item("tb2_V_115")
                    USQL += ",V1317 =  " & dr.Item("tb2_V_28")
                    USQL += ",V1318 =  " & dr.Item("tb2_V_112A")

                    USQL += " where TCD  = " & dr.Item("tb1_TCD") & " and HCD = " & dr.Item("tb1_HCD") & " and 大区分 = " & dr.Item("tb1_大区分")
                    USQL += " and 中区分 = " & dr.Item("tb1_中区分") & " and 区分  = " & dr.Item("tb1_区分") & " and 年月 = '" & dr.Item("tb1_年月") & "' and 年度 = '" & dr.Item("tb1_年度") & "';"

                    'V一覧表レコードの更新
                    db.ExecuteSql(USQL, -1)

                End While

            End If

            事V403更新 = True

        Catch ex As Exception
            ' Rethrows with the method name as prefix. Earlier row updates are not undone here.
            Throw New Exception("事V403更新 " & ex.Message, ex)
        Finally
            ' Disposes the reader whether the loop finished or threw.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

    End Function

End Class
End Namespace
