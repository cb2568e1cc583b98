Imports System.Web
Imports KLTAN13

''' <summary>
''' TCHECK（メニューのチェック処理）のページのコード：P の選ぶ ClsCheckTan のチェックが ERR に入り、チェック結果（ERR様）へ移ること。
''' 行は TCD 99・HCD 941（見本データに無い保険者）に作り、終わりに消します。
''' </summary>
Public Class TCHECKTests
    Private Const TCD As Integer = 99
    Private Const HCD As Integer = 941
    ''' <summary>
    ''' ERR is cleaned with the two source tables because every TCHECK run writes its results there.
    ''' </summary>
    Private ReadOnly 表() As String = {"入所老人", "入所老人年", "ERR"}

    ''' <summary>
    ''' Each call is a fresh request and session; for example, p "T2" gives the query "P=T2,0".
    ''' Page_Load runs the chosen check at once. gmenu tells the page which menu it was reached
    ''' from.
    ''' </summary>
    Private Function 開く(ByVal p As String, ByVal nendo As Date, ByVal tuki As Date, ByVal menu As String) As TCHECK
        Dim pm As New ClsCommon.Param_Struct
        pm.guserid = "test"
        pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = TCD
        pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = HCD
        pm.gﾈﾝｹﾞﾂ = tuki
        pm.gﾈﾝﾄﾞ = nendo
        pm.gmenu = menu
        PageHarness.NewSession("http://localhost/KLTAN13/TCHECK.aspx", "P=" & p & ",0").Session("Param") = pm
        Dim pg As TCHECK = PageHarness.NewPage(Of TCHECK)()
        PageHarness.Invoke(pg, "Page_Load", pg, EventArgs.Empty)
        Return pg
    End Function

    ' ERR様 へ移り、ERR様 の読む pm（gskbn1：月報 G、gmenu3：終了で続ける CHKOK）が置かれていること
    Private Shared Sub 結果へ(ByVal gskbn1 As String)
        ' The redirect is URL-decoded before taking its file name because the target name is not
        ' ASCII.
        Assert.Equal("ERR様.aspx", IO.Path.GetFileName(HttpUtility.UrlDecode(HttpContext.Current.Response.RedirectLocation)))
        Dim pm As ClsCommon.Param_Struct = CType(HttpContext.Current.Session("Param"), ClsCommon.Param_Struct)
        ' The tests expect gskbn1 "G" after a monthly check and "N" after an annual check.
        Assert.Equal(gskbn1, pm.gskbn1)
        Assert.Equal("CHKOK.aspx", pm.gmenu3)
    End Sub

    ''' <summary>
    ''' The extra condition is appended as text, so it must be empty or begin with " AND".
    ''' </summary>
    Private Shared Function 件数(ByVal db As OdbcDbIf, ByVal where As String) As Long
        Return CLng(db.ExecuteSql("SELECT COUNT(*) FROM ERR WHERE TCD = ? AND HCD = ?" & where, New Object() {TCD, HCD}).Rows(0)(0))
    End Function

    ''' <summary>
    ''' Runs both before and after each test, so rows left by an earlier failed run cannot change
    ''' the counts.
    ''' </summary>
    Private Sub 片付け(ByVal db As OdbcDbIf)
        For Each t As String In 表
            db.ExecuteSql5("DELETE FROM " & t & " WHERE TCD = ? AND HCD = ?", New Object() {TCD, HCD})
        Next
    End Sub

    <Fact>
    Public Sub 月報のチェックは入所老人の誤りをERRに入れ直した行では出さない()
        Using db As New OdbcDbIf
            db.Connect("kokuho")
            片付け(db)
            Try
                ' 前月（6 月）と当月（7 月）：W5 = W51 + W4、当月の W4・W5・W52 は前月以下 → どのチェックも ○
                db.ExecuteSql5("INSERT INTO 入所老人 (NENDO, TUKI, TCD, HCD, W5, W51) VALUES (?, ?, ?, ?, 10, 10)", New Object() {#1/1/2024#, #6/1/2024#, TCD, HCD})
                db.ExecuteSql5("INSERT INTO 入所老人 (NENDO, TUKI, TCD, HCD, W5, W51) VALUES (?, ?, ?, ?, 10, 10)", New Object() {#1/1/2024#, #7/1/2024#, TCD, HCD})
                ' A T2 check from TGMENU is a monthly check, so the result page receives "G".
                Dim pg As TCHECK = 開く("T2", #1/1/2024#, #7/1/2024#, "TGMENU.aspx")
                結果へ("G")
                Assert.Equal(0L, 件数(db, " AND 正誤 = '×'"))
                ' The July data passes all ten checks, and each result is stored as a ○ row with
                ' KBN 20.
                Assert.Equal(10L, 件数(db, " AND 正誤 = '○' AND KBN = 20 AND TUKI = '2024/07/01'"))

                ' 当月の W51 を 7 に：EW00002（W5 = W51 + W4）だけが ×、ERR は入れ直し（重ならない）
                db.ExecuteSql5("UPDATE 入所老人 SET W51 = 7 WHERE TCD = ? AND HCD = ? AND TUKI = ?", New Object() {TCD, HCD, #7/1/2024#})
                ' Opening again reruns the check on the changed data.
                pg = 開く("T2", #1/1/2024#, #7/1/2024#, "TGMENU.aspx")
                Dim r As DataRow = db.ExecuteSql("SELECT 様式, ERRCD, 左辺, 右辺 FROM ERR WHERE TCD = ? AND HCD = ? AND 正誤 = '×'", New Object() {TCD, HCD}).Rows(0)
                ' 左辺 is W5 = 10. 右辺 is 7, because W4 was never inserted and only the new W51
                ' contributes.
                Assert.Equal({"入所老人Ｗ表", "EW00002", "10", "7"}, r.ItemArray.Select(Function(c) CStr(c)).ToArray())
                Assert.Equal(1L, 件数(db, " AND 正誤 = '×'"))
                ' The total stays at 10 after the second run, so each run replaces the earlier
                ' rows rather than adding to them.
                Assert.Equal(10L, 件数(db, ""))

                ' チェック完了は CHKOK へ
                PageHarness.Invoke(pg, "チェック完了_Click", pg, EventArgs.Empty)
                ' チェック完了 sends the browser on to CHKOK.
                Assert.EndsWith("CHKOK.aspx", HttpContext.Current.Response.RedirectLocation)
            Finally
                HttpContext.Current = Nothing
                片付け(db)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub 年報のチェックは年度の表を見て月報チェックは月報の表を見ない()
        Using db As New OdbcDbIf
            db.Connect("kokuho")
            片付け(db)
            Try
                ' The annual row breaks W5 = W51 + W4, since 10 is not equal to 7 + 0.
                db.ExecuteSql5("INSERT INTO 入所老人年 (NENDO, TCD, HCD, W5, W51, W4) VALUES (?, ?, ?, 10, 7, 0)", New Object() {#1/1/2023#, TCD, HCD})
                db.ExecuteSql5("INSERT INTO 入所老人 (NENDO, TUKI, TCD, HCD, W5) VALUES (?, ?, ?, ?, 10)", New Object() {#1/1/2023#, #7/1/2023#, TCD, HCD})

                ' 年報（TNMENU）：入老CHK年4 の EW00001（W5 = W51 + W4）が ×、ERR様 は年報（gskbn1 が G でない）
                開く("T3", #1/1/2023#, #7/1/2023#, "TNMENU.aspx")
                結果へ("N")
                Assert.Equal(1L, 件数(db, " AND 正誤 = '×'"))
                ' The annual error has KBN 12 and no TUKI, unlike the monthly rows of the first
                ' test.
                Assert.Equal(1L, 件数(db, " AND 正誤 = '×' AND KBN = 12 AND TUKI IS NULL AND ERRCD = 'EW00001'"))

                ' 月報チェック（経理別表と事業月報）は入所老人を見ないので、ERR は空に入れ直される
                開く("T4", #1/1/2023#, #7/1/2023#, "TGMENU.aspx")
                結果へ("G")
                ' The T4 check clears the annual × row too and writes nothing, because it reads
                ' neither 入所老人 table.
                Assert.Equal(0L, 件数(db, ""))
            Finally
                HttpContext.Current = Nothing
                片付け(db)
            End Try
        End Using
    End Sub
End Class
