' Creates monthly rows in three list tables for a given 大区分 and 中区分, then fills some of them from
' 別表N. The 作成 functions insert 12, 48 or 60 rows with every amount column set to 0. Each row is
' keyed by gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 大区分, 中区分 and 年月, plus 区分 for N一覧表 and X3一覧表. The 更新
' functions join those rows to 別表N on the same keys and copy its amounts in, one UPDATE per joined
' row, so they only change rows an insert has already created. All SQL is built by concatenation
' and run through the shared db object, and every failure is rethrown with the function name as a
' prefix.
Imports System.Data.Odbc
Imports System.Web
Imports System.Web.UI


Namespace KLTAN13
Partial Public Class ClsSumm

#Region "事業所得用の更新"
    ''' <summary>
    ''' 事業N315用の更新
    ''' </summary>
    ''' <param name="g中区分">中区分</param>
    Public Function 事N315更新(g中区分 As Integer) As Boolean
        ' The reader is declared outside Try so that Finally can dispose it; if ExecuteSql2 throws
        ' before assignment, it stays Nothing and is skipped.
        Dim dr As OdbcDataReader = Nothing
        事N315更新 = 0
        Dim sSQL As String

        sSQL = "select "
        sSQL &= " tb1.TCD as tb1_TCD"
        sSQL &= ",tb1.HCD as tb1_HCD"
        sSQL &= ",tb1.大区分 as tb1_大区分"
        sSQL &= ",tb1.中区分 as tb1_中区分"
        sSQL &= ",tb1.年月 as tb1_年月"
        sSQL &= ",tb1.X3312 as tb1_X3312"
        sSQL &= ",tb1.X3313 as tb1_X3313"
        sSQL &= ",tb1.X3314 as tb1_X3314"
        sSQL &= ",tb1.X3315 as tb1_X3315"
        sSQL &= ",tb1.X3316 as tb1_X3316"
        sSQL &= ",tb1.X3317 as tb1_X3317"
        sSQL &= ",tb1.X3322 as tb1_X3322"
        sSQL &= ",tb2.N_101A as tb2_N_101A"
        sSQL &= ",tb2.N_102A as tb2_N_102A"
        sSQL &= ",tb2.N_103A as tb2_N_103A"
        sSQL &= ",tb2.N_104A as tb2_N_104A"
        sSQL &= ",tb2.N_105A as tb2_N_105A"
        sSQL &= ",tb2.N_106A as tb2_N_106A"
        sSQL &= ",tb2.N_107A as tb2_N_107A"
        sSQL &= " from X1一覧表 as tb1"
        ' The join uses only TCD, HCD and 年月 = TUKI because X1一覧表 has no 区分 column, so the 区分 = 0
        ' filter below decides which 別表N row supplies the amounts. If several 別表N rows with 区分 0
        ' share a key, each one issues its own UPDATE and the last one read wins.
        sSQL &= " inner join 別表N as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.年月 =  tb2.TUKI"
        ' Only rows with 大区分 1 are touched, whatever 大区分 the inserting call used.
        sSQL &= "  where  tb1.大区分 = 1 " _
            & "  and   tb1.中区分 =  " & CStr(g中区分) _
            & "  and   tb2.区分 = 0 "
        Try
            ' ExecuteSql2 returns an open reader, and each row's UPDATE goes through db.ExecuteSql
            ' while this reader is still being read.
            dr = db.ExecuteSql2(sSQL, -1)
            If dr.HasRows Then
                Do While dr.Read
                    ' The WHERE clause repeats the full key of the X1一覧表 row just read. 年月 is the
                    ' only key value quoted as text; the others are written as bare numbers.
                    Dim uSQL As String = "UPDATE X1一覧表 SET "
                    uSQL += " X3312 =  " & dr("tb2_N_101A") '土地　年間収入金額（総収入金額）
                    uSQL += ",X3313 =  " & dr("tb2_N_102A") '土地　実額による必要経費の額
                    uSQL += ",X3314 =  " & dr("tb2_N_103A") '土地　本年以降に生ずる不動産所得の金額
                    uSQL += ",X3315 =  " & dr("tb2_N_104A") '土地　控除した金額
                    uSQL += ",X3316 =  " & dr("tb2_N_105A") '土地　翌年以降に繰り越される損失額
                    uSQL += ",X3317 =  " & dr("tb2_N_106A") '土地　２の内、本年の所得金額を計算する上で控除した金額

                    uSQL += ",X3322 =  " & dr("tb2_N_107A") '建物　総収入金額
                    uSQL += " where TCD  = " & dr("tb1_TCD")
                    uSQL += " and HCD = " & dr("tb1_HCD")
                    uSQL += " and 大区分 = " & dr("tb1_大区分")
                    uSQL += " and 中区分 = " & dr("tb1_中区分")
                    uSQL += " and 年月 = '" & dr("tb1_年月") & "';"
                    ' Each row is its own statement, so an exception here leaves the updates of
                    ' earlier rows in place; nothing in this method undoes them.
                    db.ExecuteSql(uSQL, -1)
                Loop
            End If
            事N315更新 = True
        Catch ex As Exception
            ' The original exception is kept as the inner exception, so callers can still reach
            ' the ODBC error behind the prefixed message.
            Throw New Exception("事N315更新 " & ex.Message, ex)
        Finally
            ' Runs on both the success path and the failure path, so the reader is closed either
            ' way.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' 事N316用の更新
    ''' </summary>
    ''' <param name="g中区分">中区分</param>
    Public Function 事N316更新(g中区分 As Integer) As Boolean
        Dim dr As OdbcDataReader = Nothing
        事N316更新 = 0
        Dim sSQL As String

        sSQL = "select "
        sSQL &= " tb1.TCD as tb1_TCD"
        sSQL &= ",tb1.HCD as tb1_HCD"
        sSQL &= ",tb1.大区分 as tb1_大区分"
        sSQL &= ",tb1.中区分 as tb1_中区分"
        sSQL &= ",tb1.区分 as tb1_区分"
        sSQL &= ",tb1.年月 as tb1_年月"
        sSQL &= ",tb1.N2313 as tb1_N2313"
        sSQL &= ",tb1.N2314 as tb1_N2314"
        sSQL &= ",tb1.N2315 as tb1_N2315"
        sSQL &= ",tb1.N2316 as tb1_N2316"
        sSQL &= ",tb2.N_61A as tb2_N_61A"
        sSQL &= ",tb2.N_62A as tb2_N_62A"
        sSQL &= ",tb2.N_63A as tb2_N_63A"
        sSQL &= ",tb2.N_64A as tb2_N_64A"
        sSQL &= " from N一覧表 as tb1"
        ' Unlike 事N315更新, this join also matches 区分, so each 区分 block created by 事N作成 pulls the
        ' 別表N row with its own 区分, and no 区分 filter is needed.
        sSQL &= " inner join 別表N as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.年月 =  tb2.TUKI and tb1.区分 =  tb2.区分"
        sSQL &= "  where  tb1.大区分 = 1 " _
            & "  and   tb1.中区分 =  " & CStr(g中区分)
        Try
            dr = db.ExecuteSql2(sSQL, -1)
            If dr.HasRows Then
                Do While dr.Read
                    ' 区分 is part of the WHERE key because N一覧表 holds one row per month for each 区分
                    ' block.
                    Dim uSQL As String = "UPDATE N一覧表 SET "
                    ' 事N318更新 and 事N319更新 write these same four columns, N2313 to N2316, on the
                    ' same joined rows, so whichever of the three runs last decides the stored
                    ' values.
                    uSQL += " N2313 =  " & dr("tb2_N_61A") '年間所得金額の合計額
                    uSQL += ",N2314 =  " & dr("tb2_N_62A") '必要経費の額の合計額
                    uSQL += ",N2315 =  " & dr("tb2_N_63A") '本年以降に生ずる不動産所得の金額の合計額
                    uSQL += ",N2316 =  " & dr("tb2_N_64A") '控除した金額の合計額

                    uSQL += " where TCD  = " & dr("tb1_TCD")
                    uSQL += " and HCD = " & dr("tb1_HCD")
                    uSQL += " and 大区分 = " & dr("tb1_大区分")
                    uSQL += " and 中区分 = " & dr("tb1_中区分")
                    uSQL += " and 区分  = " & dr("tb1_区分")
                    uSQL += " and 年月 = '" & dr("tb1_年月") & "';"
                    db.ExecuteSql(uSQL, -1)
                Loop
            End If
            事N316更新 = True
        Catch ex As Exception
            Throw New Exception("事N316更新 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then dr.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' 事業は作成するだけで金額の計算は行なっていない
    ''' 事N318用の更新
    ''' </summary>
    ''' <param name="g中区分">中区分</param>
    Public Function 事N318更新(g中区分 As Integer) As Boolean
        Dim dr As OdbcDataReader = Nothing
        事N318更新 = 0
        Dim sSQL As String

        sSQL = "select "
        sSQL &= " tb1.TCD as tb1_TCD"
        sSQL &= ",tb1.HCD as tb1_HCD"
        sSQL &= ",tb1.大区分 as tb1_大区分"
        sSQL &= ",tb1.中区分 as tb1_中区分"
        sSQL &= ",tb1.区分 as tb1_区分"
        sSQL &= ",tb1.年月 as tb1_年月"
        sSQL &= ",tb1.N2313 as tb1_N2313"
        sSQL &= ",tb1.N2314 as tb1_N2314"
        sSQL &= ",tb1.N2315 as tb1_N2315"
        sSQL &= ",tb1.N2316 as tb1_N2316"
        sSQL &= ",tb2.N_109A as tb2_N_109A"
        sSQL &= ",tb2.N_110A as tb2_N_110A"
        sSQL &= ",tb2.N_111A as tb2_N_111A"
        sSQL &= ",tb2.N_112A as tb2_N_112A"
        sSQL &= " from N一覧表 as tb1"
        ' Same join and filter as 事N316更新; only the source columns differ, N_109A to N_112A.
        sSQL &= " inner join 別表N as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.年月 =  tb2.TUKI and tb1.区分 =  tb2.区分"
        sSQL &= "  where  tb1.大区分 = 1 " _
            & "  and   tb1.中区分 =  " & CStr(g中区分)
        Try
            dr = db.ExecuteSql2(sSQL, -1)
            If dr.HasRows Then
                Do While dr.Read
                    Dim uSQL As String = "UPDATE N一覧表 SET "
                    ' Overwrites whatever 事N316更新 or 事N319更新 stored earlier in N2313 to N2316 for
                    ' these rows.
                    uSQL += " N2313 =  " & dr("tb2_N_109A") '前年中の所得に対する所得税の額の合計額
                    uSQL += ",N2314 =  " & dr("tb2_N_110A") '本年中に経過した純損失金額の合計額を
                    uSQL += ",N2315 =  " & dr("tb2_N_111A") '算出する上でこの表に記載した所得税額の控除額の合計額
                    uSQL += ",N2316 =  " & dr("tb2_N_112A") '本年中の純損失金額の合計額

                    uSQL += " where TCD  = " & dr("tb1_TCD")
                    uSQL += " and HCD = " & dr("tb1_HCD")
                    uSQL += " and 大区分 = " & dr("tb1_大区分")
                    uSQL += " and 中区分 = " & dr("tb1_中区分")
                    uSQL += " and 区分  = " & dr("tb1_区分")
                    uSQL += " and 年月 = '" & dr("tb1_年月") & "';"
                    db.ExecuteSql(uSQL, -1)
                Loop
            End If
            事N318更新 = True
        Catch ex As Exception
            Throw New Exception("事N318更新 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then dr.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' 事業は作成するだけで金額の計算は行なっていない
    ''' 事N319用の更新
    ''' </summary>
    ''' <param name="g中区分">中区分</param>
    Public Function 事N319更新(g中区分 As Integer) As Boolean
        Dim dr As OdbcDataReader = Nothing
        事N319更新 = 0
        Dim sSQL As String

        sSQL = "select "
        sSQL &= " tb1.TCD as tb1_TCD"
        sSQL &= ",tb1.HCD as tb1_HCD"
        sSQL &= ",tb1.大区分 as tb1_大区分"
        sSQL &= ",tb1.中区分 as tb1_中区分"
        sSQL &= ",tb1.区分 as tb1_区分"
        sSQL &= ",tb1.年月 as tb1_年月"
        sSQL &= ",tb1.N2313 as tb1_N2313"
        sSQL &= ",tb1.N2314 as tb1_N2314"
        sSQL &= ",tb1.N2315 as tb1_N2315"
        sSQL &= ",tb1.N2316 as tb1_N2316"
        sSQL &= ",tb2.N_113A as tb2_N_113A"
        sSQL &= ",tb2.N_114A as tb2_N_114A"
        sSQL &= ",tb2.N_115A as tb2_N_115A"
        sSQL &= ",tb2.N_116A as tb2_N_116A"
        sSQL &= " from N一覧表 as tb1"
        ' Same join once more, this time reading N_113A to N_116A.
        sSQL &= " inner join 別表N as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.年月 =  tb2.TUKI and tb1.区分 =  tb2.区分"
        sSQL &= "  where  tb1.大区分 = 1 " _
            & "  and   tb1.中区分 =  " & CStr(g中区分)
        Try
            dr = db.ExecuteSql2(sSQL, -1)
            If dr.HasRows Then
                Do While dr.Read
                    Dim uSQL As String = "UPDATE N一覧表 SET "
                    ' Overwrites the same four columns written by 事N316更新 and 事N318更新.
                    uSQL += " N2313 =  " & dr("tb2_N_113A") '前年中の所得に対する所得税の額
                    uSQL += ",N2314 =  " & dr("tb2_N_114A") '本年中の雑損、医療費及び寄附金控除の額
                    uSQL += ",N2315 =  " & dr("tb2_N_115A") '本年中の調整控除額
                    uSQL += ",N2316 =  " & dr("tb2_N_116A") '本年中に新たに純損失の金額

                    uSQL += " where TCD  = " & dr("tb1_TCD")
                    uSQL += " and HCD = " & dr("tb1_HCD")
                    uSQL += " and 大区分 = " & dr("tb1_大区分")
                    uSQL += " and 中区分 = " & dr("tb1_中区分")
                    uSQL += " and 区分  = " & dr("tb1_区分")
                    uSQL += " and 年月 = '" & dr("tb1_年月") & "';"
                    db.ExecuteSql(uSQL, -1)
                Loop
            End If
            事N319更新 = True
        Catch ex As Exception
            Throw New Exception("事N319更新 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then dr.Dispose()
        End Try
    End Function



#End Region

#Region "基本用の作成"
    ''' <summary>
    ''' (N)事業用
    ''' </summary>
    ''' <param name="g大区分">大区分１〜</param>
    ''' <param name="g開始月">開始月なのでその月から１年間ＮＯ:の開始月は四月</param>
    ''' <remarks>
    ''' 法人はインボイスより変更
    ''' 以前は12件作成していたが
    ''' 2002/12/01 から 2008/06/01 まで ４年間で48か月
    ''' 2008/07/01 以降は ５年で60か月 に変更 要するに partの数に合わせる
    ''' </remarks>
    Public Function 事N作成(g大区分 As Integer, g中区分 As Integer, g開始月 As String, g区分 As Integer) As Boolean
        事N作成 = False
        Dim isSQL As String
        ' Number of monthly rows to insert. When g区分 is negative, each group of 12 gets its own
        ' 区分.
        Dim jissuu As Integer = 0


        ' Dates are compared as strings, which orders correctly only for zero-padded yyyy/MM/dd
        ' text. With a negative g区分, a start from 2002/12/01 to 2008/06/01 gives 48 rows and a
        ' start from 2008/07/01 on gives 60. A start between those, such as 2008/06/15, an earlier
        ' start, or a g区分 of 0 or more gives 12.
        If g開始月 >= "2002/12/01" And g開始月 <= "2008/06/01" And g区分 < 0 Then
            jissuu = 48
        ElseIf g開始月 >= "2008/07/01" And g区分 < 0 Then
            jissuu = 5 * 12
        Else
            jissuu = 12
        End If
        Try
            ' Each iteration inserts one row; with 60 rows, i runs from 1 to 60 across five
            ' 12-month blocks.
            For i As Integer = 1 To jissuu
                isSQL = "insert into N一覧表("
                isSQL &= "  TCD"
                isSQL &= " ,HCD"
                isSQL &= " ,大区分"
                isSQL &= " ,中区分"
                isSQL &= " ,区分"
                isSQL &= " ,年月"
                isSQL &= " ,N2312"
                isSQL &= " ,N2313"
                isSQL &= " ,N2314"
                isSQL &= " ,N2315"
                isSQL &= " ,N2316"
                isSQL &= ")"
                isSQL &= " values("
                ' TCD and HCD come from the class-level values gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ and gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ,
                ' not from parameters, so whatever they hold at call time is written.
                isSQL &= " " & CStr(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
                isSQL &= "," & CStr(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
                isSQL &= "," & CStr(g大区分)
                ' 区分 and 年月 come next. A 区分 of 0 or more is written to every row. Otherwise rows
                ' 1–12 get 0, 13–24 get 2, 25–36 get 3, 37–48 get 4 and 49–60 get 5, so 1 is never
                ' produced. 年月 restarts at g開始月 in each block: with start 2009/04/01 and 60 rows,
                ' i = 14 gives 区分 2 and one month added, 2009/05/01. The Date from DateAdd becomes
                ' text through concatenation and is quoted.
                isSQL &= "," & CStr(g中区分)
                '区分
                isSQL &= "," & CStr(If(g区分 >= 0, g区分, If(i >= 1 And i <= 12, 0, If(i >= 13 And i <= 24, 2, If(i >= 25 And i <= 36, 3, If(i >= 37 And i <= 48, 4, If(i >= 49 And i <= 60, 5, -1)))))))
                '開始月
                isSQL += ",'" & If(g区分 >= 0, DateAdd("m", i - 1, g開始月), If(i >= 1 And i <= 12, DateAdd("m", i - 1, g開始月), If(i >= 13 And i <= 24, DateAdd("m", i - 13, g開始月), If(i >= 25 And i <= 36, DateAdd("m", i - 25, g開始月), If(i >= 37 And i <= 48, DateAdd("m", i - 37, g開始月), If(i >= 49 And i <= 60, DateAdd("m", i - 49, g開始月), "")))))) & "'"
                ' Every amount starts at 0. The 更新 functions later overwrite N2313 to N2316 from
                ' 別表N, but none of them sets N2312.
                isSQL &= "," & CStr(0) 'N2312 事業所得の金額　合計額
                isSQL &= "," & CStr(0) 'N2313 年間所得．．の額の合計額
                isSQL &= "," & CStr(0) 'N2314 必要経費．．の合計額
                isSQL &= "," & CStr(0) 'N2315 本年以降に．．．の合計額
                isSQL &= "," & CStr(0) 'N2316 特定居住用宅地等．．．の合計額
                isSQL &= ");"
                ' One statement per row; if one fails, the rows already inserted remain, because
                ' nothing here deletes them, and the error is rethrown.
                db.ExecuteSql(isSQL, -1)
            Next
            事N作成 = True
        Catch ex As Exception
            Throw New Exception("事N作成 " & ex.Message, ex)
        Finally
        End Try
    End Function
    ''' <summary>
    ''' (N)減免より生成
    ''' 基本となるwaitの作成
    ''' </summary>
    ''' <param name="g大区分">大区分５〜６</param>
    ''' <param name="g開始月">開始月なのでその月から１２か月間</param>
    Public Function 事N作成減免(g大区分 As Integer, g中区分 As Integer, g開始月 As String) As Boolean
        事N作成減免 = False
        Dim isSQL As String
        Try
            ' Always 12 rows of consecutive months starting at g開始月. X1一覧表 has no 区分 column, so
            ' there are no blocks.
            Dim jissuu As Integer = 12
            For i As Integer = 1 To jissuu
                isSQL = "insert into X1一覧表("
                isSQL &= "  TCD"
                isSQL &= " ,HCD"
                isSQL &= " ,大区分"
                isSQL &= " ,中区分"
                isSQL &= " ,年月"
                isSQL &= " ,X3312"
                isSQL &= " ,X3313"
                isSQL &= " ,X3314"
                isSQL &= " ,X3315"
                isSQL &= " ,X3316"
                isSQL &= " ,X3317"
                isSQL &= " ,X3322"
                isSQL &= ")"
                isSQL &= " values("
                isSQL &= " " & CStr(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
                isSQL &= "," & CStr(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
                isSQL &= "," & CStr(g大区分)
                isSQL &= "," & CStr(g中区分)
                '開始月
                isSQL += ",'" & DateAdd("m", i - 1, g開始月) & "'"
                ' 事N315更新 later fills these seven zeros from N_101A to N_107A, but only for rows
                ' with 大区分 1.
                isSQL &= "," & CStr(0) 'X3312 土地　年間収入金額（総収入金額）
                isSQL &= "," & CStr(0) 'X3313 土地　実額による必要経費の額
                isSQL &= "," & CStr(0) 'X3314 土地　本年以降に生ずる不動産所得の金額
                isSQL &= "," & CStr(0) 'X3315 土地　控除した金額
                isSQL &= "," & CStr(0) 'X3316 土地　翌年以降に繰り越される損失額
                isSQL &= "," & CStr(0) 'X3317 土地　２の内、本年の所得金額を計算する上で控除した金額
                isSQL &= "," & CStr(0) 'X3322 建物　総収入金額

                isSQL &= ");"
                db.ExecuteSql(isSQL, -1)
            Next
            事N作成減免 = True
        Catch ex As Exception
            ' On failure, the months inserted before the error stay in X1一覧表.
            Throw New Exception("事N作成減免 " & ex.Message, ex)
        Finally
        End Try
    End Function
    ''' <summary>
    ''' (N)訪問用のデータの作成
    ''' </summary>
    ''' <param name="g大区分">大区分１〜</param>
    ''' <param name="g開始月">開始月なのでその月から１年間ＮＯ:の開始月は四月</param>
    ''' <remarks>
    ''' 2008/07/01 以降は ５年で60か月 に変更 要するに partの数に合わせる
    ''' </remarks>
    Public Function 事N作成訪(g大区分 As Integer, g中区分 As Integer, g開始月 As String, g区分 As Integer) As Boolean
        事N作成訪 = False
        Dim isSQL As String
        Dim jissuu As Integer = 0

        ' The counts match 事N作成, but the tests run in the other order. Any start from 2002/12/01
        ' up to before 2008/07/01 gets 48 here, so 2008/06/15 gives 48 rows here but 12 in 事N作成.
        ' As above, the comparison is textual.
        If g開始月 >= "2008/07/01" And g区分 < 0 Then
            jissuu = 5 * 12
        ElseIf g開始月 >= "2002/12/01" And g区分 < 0 Then
            jissuu = 48
        Else
            jissuu = 12
        End If
        Try
            For i As Integer = 1 To jissuu
                ' None of the 更新 functions above update X3一覧表, so its six amount columns stay 0
                ' after this call.
                isSQL = "insert into X3一覧表("
                isSQL &= "  TCD"
                isSQL &= " ,HCD"
                isSQL &= " ,大区分"
                isSQL &= " ,中区分"
                isSQL &= " ,区分"
                isSQL &= " ,年月"
                isSQL &= " ,X3812"
                isSQL &= " ,X3813"
                isSQL &= " ,X3814"
                isSQL &= " ,X3815"
                ' X3817 is listed before X3816, and the values list follows the same order; both
                ' get 0.
                isSQL &= " ,X3817"
                isSQL &= " ,X3816"
                isSQL &= ")"
                isSQL &= " values("
                isSQL &= " " & CStr(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
                isSQL &= "," & CStr(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
                isSQL &= "," & CStr(g大区分)
                ' 区分 and 年月 follow the same block rules as in 事N作成: 0, 2, 3, 4, 5 per 12 rows,
                ' with months restarting at g開始月 in each block.
                isSQL &= "," & CStr(g中区分)
                '区分
                isSQL &= "," & CStr(If(g区分 >= 0, g区分, If(i >= 1 And i <= 12, 0, If(i >= 13 And i <= 24, 2, If(i >= 25 And i <= 36, 3, If(i >= 37 And i <= 48, 4, If(i >= 49 And i <= 60, 5, -1)))))))
                '開始月
                isSQL += ",'" & If(g区分 >= 0, DateAdd("m", i - 1, g開始月), If(i >= 1 And i <= 12, DateAdd("m", i - 1, g開始月), If(i >= 13 And i <= 24, DateAdd("m", i - 13, g開始月), If(i >= 25 And i <= 36, DateAdd("m", i - 25, g開始月), If(i >= 37 And i <= 48, DateAdd("m", i - 37, g開始月), If(i >= 49 And i <= 60, DateAdd("m", i - 49, g開始月), "")))))) & "'"
                isSQL &= "," & CStr(0) 'X3812 年間所得金額の合計額
                isSQL &= "," & CStr(0) 'X3813 必要経費の額の合計額
                isSQL &= "," & CStr(0) 'X3814 本年以降に生ずる不動産所得の金額の合計額
                isSQL &= "," & CStr(0) 'X3815 控除した金額の合計額
                isSQL &= "," & CStr(0) 'X3817 前年中の所得に対する所得税の額の合計額
                isSQL &= "," & CStr(0) 'X3816 本年中に経過した純損失の金額を算出する上でこの表に記載した所得税額の控除額の合計額
                isSQL &= ");"
                db.ExecuteSql(isSQL, -1)
            Next
            事N作成訪 = True
        Catch ex As Exception
            ' As in the other functions, the inner exception is kept, and rows inserted before the
            ' failure are not removed.
            Throw New Exception("事N作成訪 " & ex.Message, ex)
        Finally
        End Try
    End Function
#End Region

End Class
End Namespace
