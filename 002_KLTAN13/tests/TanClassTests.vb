Imports KLTAN13

''' <summary>
''' 東単の作成状況（TanClass）と入力前処理（ClsMae）を、メニューと画面が呼ぶ形で呼び、メニューが
''' 読み返す東単状況F・東単有無表の列を確かめます。TCD 99・HCD 261-269 の行を使い、前後で消します。
''' </summary>
Public Class TanClassTests
    Implements IDisposable

    ''' <summary>
    ''' HCD 261 is the base insurer; some tests also reach 262 to 264.
    ''' </summary>
    Private Const TCD As Integer = 99
    Private Const HCD As Integer = 261
    Private ReadOnly 月 As Date = #6/1/2024#
    Private ReadOnly 年度 As Date = #1/1/2024#
    Private ReadOnly cm As New ClsCommon
    Private ReadOnly tan As New TanClass
    Private ReadOnly mae As New ClsMae

    Public Sub New()
        片付け()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        片付け()
    End Sub

    Private Sub 片付け()
        For Each t As String In New String() {"東単状況F", "東単有無表", "保険者マスタ", "別表V", "KB_01", "KB_02", "KB_03", "CC_01", "FC_01",
                                              "V01_01", "V01_05", "別表V年", "入所老人年"}
            ' The delete spans the whole band 261 to 269 because the master and multi-insurer
            ' tests create rows beyond 261.
            SQL("DELETE FROM " & t & " WHERE TCD = ? AND HCD BETWEEN 261 AND 269", TCD)
        Next
    End Sub

    ''' <summary>
    ''' Opens a fresh connection for every statement; text starting exactly with SELECT
    ''' (case-sensitive) returns the table, and anything else runs through ExecuteSql5 and returns
    ''' Nothing.
    ''' </summary>
    Private Function SQL(ByVal pSql As String, ByVal ParamArray pValues() As Object) As DataTable
        Using db As New OdbcDbIf
            db.Connect("kokuho")
            If pSql.StartsWith("SELECT") Then Return db.ExecuteSql(pSql, pValues)
            db.ExecuteSql5(pSql, pValues)
            Return Nothing
        End Using
    End Function

    ''' <summary>メニューの読み返し（cm.Refer2）と同じ条件で1列を読みます。</summary>
    Private Function 読む(ByVal pTable As String, ByVal pItem As String, ByVal pKey As String, ByVal pDate As Date, ByVal pHCD As Integer, ByVal pDIV As Integer) As Decimal
        ' Inlines the date as yyyy-MM-dd together with TCD, HCD and DIV into a literal condition;
        ' the value comes back as Decimal, so the asserts compare it with 1D or 0D.
        Return cm.Refer2(pTable, pItem, pKey & " = '" & pDate.ToString("yyyy-MM-dd") & "' AND TCD = " & TCD & " AND HCD = " & pHCD & " AND DIV = " & pDIV, "")
    End Function

    ''' <summary>
    ''' ClsMae calls in these tests run between Open and Close; this wraps a group of them in that
    ''' order.
    ''' </summary>
    Private Sub 前処理(ByVal p As Action)
        mae.Open()
        p()
        mae.Close()
    End Sub

    <Fact>
    Public Sub 月報の状況は一度だけ作られ画面の登録で画面Fが立つ()
        ' Both calls return True and the count below stays 1, so a second create does not add a
        ' second status row.
        Assert.True(tan.TTS作(TCD, HCD, 月, 0))
        Assert.True(tan.TTS作(TCD, HCD, 月, 0))
        ' Counts the DIV 2 rows for HCD 261 to prove there is exactly one.
        Assert.Equal(1D, cm.Refer2("東単状況F", "COUNT(*)", "TCD = 99 AND HCD = 261 AND DIV = 2", ""))
        ' A new status row starts with 画面F at 0.
        Assert.Equal(0D, 読む("東単状況F", "画面F", "TUKI", 月, HCD, 2))

        ' Registering the screen sets both 画面F and 前処理F to 1.
        tan.TTS画(TCD, HCD, 月, 0)
        Assert.Equal(1D, 読む("東単状況F", "画面F", "TUKI", 月, HCD, 2))
        Assert.Equal(1D, 読む("東単状況F", "前処理F", "TUKI", 月, HCD, 2))
    End Sub

    <Fact>
    Public Sub 画面の登録は先の段階を戻しチェック済と未就学の印は残す()
        tan.TNS作(TCD, HCD, 年度, 0)
        tan.TNS作(TCD, 262, 年度, 0)
        ' Only HCD 261 gets every later-stage flag and a print date; 262 keeps the values TNS作
        ' gave it.
        SQL("UPDATE 東単状況F SET ﾁｪｯｸF = 1, 印刷F = 1, ＦＤF = 1, 完了F = 1, 印刷日付 = ? WHERE TCD = 99 AND HCD = 261", Date.Today)

        ' The last argument is 0 for 261 and 1 for 262: with 0, ＦＤF, 完了F and 印刷日付 are cleared
        ' while ﾁｪｯｸF stays 1; with 1, ﾁｪｯｸF ends at 1 although the test never set it on 262.
        tan.TNS画(TCD, HCD, 年度, 0)
        tan.TNS画(TCD, 262, 年度, 1)

        Assert.Equal(1D, 読む("東単状況F", "ﾁｪｯｸF", "NENDO", 年度, HCD, 3))
        ' Adding the two flags checks in one assert that both were cleared.
        Assert.Equal(0D, 読む("東単状況F", "ＦＤF", "NENDO", 年度, HCD, 3) + 読む("東単状況F", "完了F", "NENDO", 年度, HCD, 3))
        Assert.True(IsDBNull(SQL("SELECT 印刷日付 FROM 東単状況F WHERE TCD = 99 AND HCD = 261").Rows(0)(0)))
        Assert.Equal(1D, 読む("東単状況F", "ﾁｪｯｸF", "NENDO", 年度, 262, 3))
    End Sub

    <Fact>
    Public Sub 印刷は範囲内の保険者に日付を押し報告はＦＤ済の月を完了にする()
        tan.TTS作(TCD, HCD, 月, 0)
        tan.TTS作(TCD, HCD, #7/1/2024#, 0)
        ' The range 1 to 260 leaves HCD 261 out, so no print date is stamped; the range 1 to 887
        ' below includes it and stamps today.
        tan.TTS印(TCD, HCD, 月, 0, 1, 260)
        Assert.True(IsDBNull(SQL("SELECT 印刷日付 FROM 東単状況F WHERE TCD = 99 AND HCD = 261 AND TUKI = ?", 月).Rows(0)(0)))
        tan.TTS印(TCD, HCD, 月, 0, 1, 887)
        Assert.Equal(Date.Today, SQL("SELECT 印刷日付 FROM 東単状況F WHERE TCD = 99 AND HCD = 261 AND TUKI = ?", 月).Rows(0)(0))

        ' Only the first month gets 印刷F and ＦＤF, so TTS完2 over both months marks just that row 完了F
        ' and leaves the second month at 0.
        SQL("UPDATE 東単状況F SET 印刷F = 1, ＦＤF = 1 WHERE TCD = 99 AND HCD = 261 AND TUKI = ?", 月)
        tan.TTS完2("2024/06/01", "2024/07/01", TCD, HCD)
        Assert.Equal(1D, 読む("東単状況F", "完了F", "TUKI", 月, HCD, 2))
        Assert.Equal(0D, 読む("東単状況F", "完了F", "TUKI", #7/1/2024#, HCD, 2))
    End Sub

    <Fact>
    Public Sub 別表の前処理で作った行を有無表が数える()
        前処理(Sub() mae.TAN前_別月("別表V", 年度, 月, TCD, HCD, 0, 0, 0, 1, 887))
        Dim cnt As Integer = 0
        ' TTAN作 creates the DIV 20 presence row; TTAN更新2 then sets its flags and hands the count
        ' back through cnt.
        Assert.True(tan.TTAN作(0, 月, TCD, HCD, 20))
        Assert.True(tan.TTAN更新2(0, 月, TCD, HCD, 20, cnt))

        ' One 別表V row gives cnt 1, FLG02 1, FLG01 and FLG03 0, and TOTAL 1.
        Assert.Equal(1, cnt)
        Assert.Equal(1D, 読む("東単有無表", "FLG02", "TUKI", 月, HCD, 20))
        Assert.Equal(0D, 読む("東単有無表", "FLG01", "TUKI", 月, HCD, 20) + 読む("東単有無表", "FLG03", "TUKI", 月, HCD, 20))
        Assert.Equal(1D, 読む("東単有無表", "TOTAL", "TUKI", 月, HCD, 20))
    End Sub

    <Fact>
    Public Sub 四月は前年度と当年度を分け区分の無い表は全体だけ数える()
        Dim 四月 As Date = #4/1/2024#
        前処理(Sub()
                 ' In April rows exist for both years: 別表V for the previous and the current year,
                 ' KB_01 for the current year and CC_01 for the previous year.
                 mae.TAN前_別月("別表V", #1/1/2023#, 四月, TCD, HCD, 0, 0, 0, 1, 887)
                 mae.TAN前_別月("別表V", 年度, 四月, TCD, HCD, 0, 0, 0, 1, 887)
                 mae.TAN前_別月2("KB_01", 年度, 四月, TCD, HCD, 1, 0, 0, 1, 887)
                 mae.TAN前_調("CC_01", #1/1/2023#, 四月, TCD, HCD, 3, 0, 0, 1, 887)
             End Sub)
        Dim cnt As Integer = 0
        ' No TTAN作 call comes first here, yet the asserts below read the DIV 20 row after TTAN更新2.
        tan.TTAN更新2(0, 四月, TCD, HCD, 20, cnt)
        ' Four rows give TOTAL 4 but cnt 3, so cnt and TOTAL are not the same number; the product
        ' below is nonzero only when FLG01, FLG02 and FLG09 are all set.
        Assert.Equal(3, cnt)
        Assert.Equal(1D, 読む("東単有無表", "FLG01", "TUKI", 四月, HCD, 20) * 読む("東単有無表", "FLG02", "TUKI", 四月, HCD, 20) * 読む("東単有無表", "FLG09", "TUKI", 四月, HCD, 20))
        Assert.Equal(1D, 読む("東単有無表", "FLG13", "TUKI", 四月, HCD, 20))
        Assert.Equal(4D, 読む("東単有無表", "TOTAL", "TUKI", 四月, HCD, 20))

        ' cnt is reused: DIV 22 finds nothing and sets it to 0 rather than adding to 3.
        tan.TTAN更新2(0, 四月, TCD, HCD, 22, cnt)
        Assert.Equal(0, cnt)
    End Sub

    <Fact>
    Public Sub 基礎と年報の有無表は様式ごとの行と区分で立つ()
        前処理(Sub()
                 ' Fills two V01 tables for the month and two yearly tables, 別表V年 and 入所老人年.
                 mae.TAN前_下("V01_01", 年度, 月, TCD, HCD, 2, 2, 0, 1, 887)
                 mae.TAN前_下("V01_05", 年度, 月, TCD, HCD, 5, 2, 0, 1, 887)
                 mae.TAN前_別年("別表V年", 年度, TCD, HCD, 0, 0, 0, 1, 887)
                 mae.TAN前_別年2("入所老人年", 年度, TCD, HCD, 1, 0, 0, 1, 887)
             End Sub)
        Dim cnt As Integer = 0
        ' Although two V01 tables were filled, DIV 12 gives cnt 1 and sets FLG02; DIV 10 gives 0.
        tan.TTAN更新1(0, 月, TCD, HCD, 12, cnt)
        Assert.Equal(1, cnt)
        Assert.Equal(1D, 読む("東単有無表", "FLG02", "TUKI", 月, HCD, 12))
        tan.TTAN更新1(0, 月, TCD, HCD, 10, cnt)
        Assert.Equal(0, cnt)

        ' The yearly check reads by NENDO: DIV 30 counts both yearly rows and sets FLG04, and DIV
        ' 32 counts none.
        tan.TTAN更新3(0, 年度, TCD, HCD, 30, cnt)
        Assert.Equal(2, cnt)
        Assert.Equal(1D, 読む("東単有無表", "FLG04", "NENDO", 年度, HCD, 30))
        tan.TTAN更新3(0, 年度, TCD, HCD, 32, cnt)
        Assert.Equal(0, cnt)
    End Sub

    <Fact>
    Public Sub 前処理の行は画面が読み楽観ロックで更新できる()
        前処理(Sub()
                 ' A second call with the same keys still leaves exactly one row, whose V_1 starts
                 ' at 0.
                 mae.TAN前_別月("別表V", 年度, 月, TCD, HCD, 0, 2, 0, 1, 887)
                 mae.TAN前_別月("別表V", 年度, 月, TCD, HCD, 0, 2, 0, 1, 887)
             End Sub)
        Dim dt As DataTable = SQL("SELECT CHKKEY, UPDCHK, V_1 FROM 別表V WHERE TCD = 99 AND HCD = 261 AND TUKI = ? AND NENDO = ? AND 区分 = 2 AND DIV = 0", 月, 年度)
        Assert.Equal(1, dt.Rows.Count)
        ' CHKKEY is pinned to this exact string for these keys.
        Assert.Equal("20242024069926100", dt.Rows(0)("CHKKEY"))
        Assert.Equal(0D, CDec(dt.Rows(0)("V_1")))
        Dim upd As Integer
        Using db As New OdbcDbIf
            db.Connect("kokuho")
            ' Matching on the UPDCHK just read changes one row; once another update has replaced
            ' that value, the same statement would match no row.
            upd = db.ExecuteSql5("UPDATE 別表V SET V_1 = 5, UPDCHK = 'x' WHERE TCD = 99 AND HCD = 261 AND 区分 = 2 AND UPDCHK = ?", New Object() {dt.Rows(0)("UPDCHK")})
        End Using
        Assert.Equal(1, upd)
    End Sub

    <Fact>
    Public Sub 前処理は保険者の範囲と複数保険者の選択に従う()
        ' Master rows: 262 and 264 are selected and 263 is not; 261 has no master row.
        SQL("INSERT INTO 保険者マスタ (TCD, HCD, SEL) VALUES (99, 262, 1), (99, 263, 0), (99, 264, 1)")
        前処理(Sub()
                 ' FC_01 over 1 to 260 covers none of 261 to 269, so the count below is 0.
                 mae.TAN前_調("FC_01", 年度, 月, TCD, HCD, 1, 0, 0, 1, 260)
                 ' With the eighth argument 1 and the range 261 to 263, only 262 gets a row: 263
                 ' is unselected, 264 lies outside the range and 261 has no master row.
                 mae.TAN前_調("CC_01", 年度, 月, TCD, HCD, 1, 0, 1, 261, 263)
             End Sub)
        Assert.Equal(0D, cm.Refer2("FC_01", "COUNT(*)", "TCD = 99 AND HCD BETWEEN 261 AND 269", ""))
        Assert.Equal(262D, cm.Refer2("CC_01", "MAX(HCD)", "TCD = 99 AND HCD BETWEEN 261 AND 269", ""))
        Assert.Equal(1D, cm.Refer2("CC_01", "COUNT(*)", "TCD = 99 AND HCD BETWEEN 261 AND 269", ""))

        mae.Open()
        ' An unknown table makes TAN前_下 throw a plain Exception whose message starts with its own
        ' name; Close still runs because Assert.Throws catches the exception.
        Dim ex As Exception = Assert.Throws(Of Exception)(Sub() mae.TAN前_下("V99_99", 年度, 月, TCD, HCD, 1, 0, 0, 1, 887))
        mae.Close()
        Assert.StartsWith("TAN前_下 ", ex.Message)
    End Sub

    <Fact>
    Public Sub 経理別表は三表が帳票区分で結ばれる行になる()
        前処理(Sub()
                 ' The same keys in all three KB tables must produce rows that join on 帳票区分,
                 ' giving exactly one DIV 2 match.
                 For Each t As String In New String() {"KB_01", "KB_02", "KB_03"}
                     mae.TAN前_別月2(t, 年度, 月, TCD, HCD, 2, 0, 0, 1, 887)
                 Next
             End Sub)
        Dim dt As DataTable = SQL("SELECT tb1.DIV FROM KB_01 as tb1" &
                                  " inner join KB_02 as tb2 on tb1.NENDO = tb2.NENDO and tb1.TUKI = tb2.TUKI and tb1.TCD = tb2.TCD and tb1.HCD = tb2.HCD and tb1.帳票区分 = tb2.帳票区分" &
                                  " inner join KB_03 as tb3 on tb1.NENDO = tb3.NENDO and tb1.TUKI = tb3.TUKI and tb1.TCD = tb3.TCD and tb1.HCD = tb3.HCD and tb1.帳票区分 = tb3.帳票区分" &
                                  " WHERE tb1.TCD = 99 AND tb1.HCD = 261 AND tb1.NENDO = ? AND tb1.TUKI = ? AND tb1.DIV = 2", 年度, 月)
        Assert.Equal(1, dt.Rows.Count)
    End Sub
End Class
