Imports System.Web
Imports System.Web.UI.WebControls
Imports KLTAN13

''' <summary>
''' 集計メニュー TSMENU：集V前（別表集Ｖの行を作る）と集V集計50（別表Ｖの月の行を期間で足して入れる）、
''' 集U前と集U集計01・02（別表Ｕを区分ごとに期間で足して別表集Ｕのその区分の行へ）をページのボタンで。
''' 集V集計51・61（保険者ごとの明細を引く）、集計の前に TSMENU の集V印刷22 を押して別窓に開く PDF（画面の期間と区分の行）も。
''' 行は TCD 99・HCD 961（見本データに無い保険者）に作り、終わりに消します。
''' </summary>
Public Class TSMENUTests
    Private Const TCD As Integer = 99
    Private Const HCD As Integer = 961

    <Fact>
    Public Sub 集V前と集V集計50で別表Vの期間の和が別表集Vに入る()
        Using db As New OdbcDbIf
            db.Connect("kokuho")
            Try
                ' 3・4・5 月の行：V_3 は期間（4～5 月）の和、V_1 は一月前へずらした期間（3～4 月）の和になる
                For Each r As Object() In {New Object() {#3/1/2019#, 1D, 10D}, New Object() {#4/1/2019#, 2D, 20D}, New Object() {#5/1/2019#, 4D, 30D}}
                    ' Each entry is TUKI, V_1 and V_3. V_3 over April–May is 20 + 30 = 50, and V_1
                    ' over March–April is 1 + 2 = 3.
                    db.ExecuteSql5("INSERT INTO 別表V (NENDO, TUKI, TCD, HCD, DIV, 区分, V_1, V_3) VALUES (?, ?, ?, ?, 0, 0, ?, ?)",
                                   New Object() {#1/1/2019#, r(0), TCD, HCD, r(1), r(2)})
                Next

                Dim pm As New ClsCommon.Param_Struct
                pm.guserid = "test-smenu"
                pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = TCD
                pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = HCD
                pm.gﾈﾝｹﾞﾂ = #5/1/2019#
                pm.gﾈﾝﾄﾞ = #1/1/2019#
                PageHarness.NewSession().Session("Param") = pm
                Dim pg As TSMENU = PageHarness.NewPage(Of TSMENU)()
                PageHarness.Invoke(pg, "Page_Load", pg, EventArgs.Empty)
                ' Page_Load fills 年月1 from gﾈﾝｹﾞﾂ, which is 2019/05.
                Assert.Equal("2019/05", CType(pg.FindControl("年月1"), TextBox).Text)

                ' The screen value is changed before the clicks, and the handler takes the period
                ' from it.
                CType(pg.FindControl("年月1"), TextBox).Text = "2019/04"
                ' One handler serves every 集計 button and tells them apart by sender. 集V前 must run
                ' first so that 集V集計50 has a 別表集V row to write.
                For Each b As String In {"集V前", "集V集計50"}
                    PageHarness.Invoke(pg, "集計_Click", pg.FindControl(b), EventArgs.Empty)
                Next

                Dim t As DataTable = db.ExecuteSql("SELECT V_1, V_3, V_91A FROM 別表集V WHERE TCD = ? AND HCD = ? AND 区分 = 0", New Object() {TCD, HCD})
                ' Exactly one 区分 0 row exists, so 集V前 did not create a duplicate.
                Assert.Equal(1, t.Rows.Count)
                Assert.Equal(50D, t.Rows(0)("V_3"))
                Assert.Equal(3D, t.Rows(0)("V_1"))
                ' V_91A is expected to equal V_1, which is 3.
                Assert.Equal(3D, t.Rows(0)("V_91A"))
                Assert.Equal("集V集計50が終了しました。", CType(pg.FindControl("MSG1"), Label).Text)
                ' The click also stores the screen's 2019/04 as g年月1 in the session Param.
                Assert.Equal(#4/1/2019#, CType(HttpContext.Current.Session("Param"), ClsCommon.Param_Struct).g年月1)
            Finally
                HttpContext.Current = Nothing
                db.ExecuteSql5("DELETE FROM 別表集V WHERE TCD = ? AND HCD = ?", New Object() {TCD, HCD})
                db.ExecuteSql5("DELETE FROM 別表V WHERE TCD = ? AND HCD = ?", New Object() {TCD, HCD})
                db.ExecuteSql5("DELETE FROM log情報 WHERE USERID = 'test-smenu'", New Object() {})
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub 集V集計51と61は保険者ごとに自分の明細だけを引く()
        Using db As New OdbcDbIf
            db.Connect("kokuho")
            Try
                ' 二つの保険者の別表集Ｖ（V_3 1000）と 4 月の別表Ｖ（V_3 300）：どちらも 700 になる
                For Each h As Integer In {HCD, HCD + 1}
                    db.ExecuteSql5("INSERT INTO 別表集V (TCD, HCD, DIV, 区分, V_3) VALUES (?, ?, 0, 0, 1000)", New Object() {TCD, h})
                    db.ExecuteSql5("INSERT INTO 別表V (NENDO, TUKI, TCD, HCD, DIV, 区分, V_3) VALUES (?, ?, ?, ?, 0, 0, 300)", New Object() {#1/1/2019#, #4/1/2019#, TCD, h})
                Next

                Dim pm As New ClsCommon.Param_Struct
                pm.guserid = "test-smenu"
                pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = TCD
                pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = HCD
                pm.gﾈﾝｹﾞﾂ = #5/1/2019#
                pm.gﾈﾝﾄﾞ = #1/1/2019#
                PageHarness.NewSession().Session("Param") = pm
                Dim pg As TSMENU = PageHarness.NewPage(Of TSMENU)()
                PageHarness.Invoke(pg, "Page_Load", pg, EventArgs.Empty)
                CType(pg.FindControl("年月1"), TextBox).Text = "2019/04"
                For Each b As String In {"集V集計51", "集V集計61"}
                    ' V_3 is reset to 1000 before each button, so both runs start from the same
                    ' value.
                    db.ExecuteSql5("UPDATE 別表集V SET V_3 = 1000 WHERE TCD = ? AND HCD IN (?, ?)", New Object() {TCD, HCD, HCD + 1})
                    PageHarness.Invoke(pg, "集計_Click", pg.FindControl(b), EventArgs.Empty)

                    Assert.Equal(b & "が終了しました。", CType(pg.FindControl("MSG1"), Label).Text)
                    Dim t As DataTable = db.ExecuteSql("SELECT V_3 FROM 別表集V WHERE TCD = ? AND HCD IN (?, ?)", New Object() {TCD, HCD, HCD + 1})
                    ' Each insurer ends at 1000 − 300 = 700, not 400, so each subtracts only its
                    ' own 300.
                    Assert.Equal({700D, 700D}, t.Rows.Cast(Of DataRow).Select(Function(r) CDec(r("V_3"))))
                Next
            Finally
                HttpContext.Current = Nothing
                db.ExecuteSql5("DELETE FROM 別表集V WHERE TCD = ? AND HCD IN (?, ?)", New Object() {TCD, HCD, HCD + 1})
                db.ExecuteSql5("DELETE FROM 別表V WHERE TCD = ? AND HCD IN (?, ?)", New Object() {TCD, HCD, HCD + 1})
                db.ExecuteSql5("DELETE FROM log情報 WHERE USERID = 'test-smenu'", New Object() {})
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub 集U集計01と02は区分ごとの和をその区分の別表集Uの行に入れる()
        Using db As New OdbcDbIf
            db.Connect("kokuho")
            Try
                ' 区分 0 と 1 の別表Ｕ（5・6 月）。別表集Ｕの行は集U前が区分 0 を、ここで区分 1 を作る
                For Each r As Object() In {New Object() {#5/1/2024#, 0, 1D}, New Object() {#6/1/2024#, 0, 2D}, New Object() {#5/1/2024#, 1, 10D}, New Object() {#6/1/2024#, 1, 20D}}
                    db.ExecuteSql5("INSERT INTO 別表U (NENDO, TUKI, TCD, HCD, DIV, 区分, U_1) VALUES (?, ?, ?, ?, 0, ?, ?)",
                                   New Object() {#1/1/2024#, r(0), TCD, HCD, r(1), r(2)})
                Next
                db.ExecuteSql5("INSERT INTO 別表集U (TCD, HCD, DIV, 区分) VALUES (?, ?, 0, 1)", New Object() {TCD, HCD})

                Dim pm As New ClsCommon.Param_Struct
                pm.guserid = "test-smenu"
                pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = TCD
                pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = HCD
                pm.gﾈﾝｹﾞﾂ = #6/1/2024#
                pm.gﾈﾝﾄﾞ = #1/1/2024#
                PageHarness.NewSession().Session("Param") = pm
                Dim pg As TSMENU = PageHarness.NewPage(Of TSMENU)()
                PageHarness.Invoke(pg, "Page_Load", pg, EventArgs.Empty)
                CType(pg.FindControl("年月1"), TextBox).Text = "2024/05"
                ' 集U前 runs once with 年月1 at 2024/05, before both tally buttons.
                PageHarness.Invoke(pg, "集計_Click", pg.FindControl("集U前"), EventArgs.Empty)

                For Each b As String In {"集U集計01", "集U集計02"}
                    ' Both rows already hold their sums after 集U集計01. Running 02 afterwards must
                    ' leave 3 and 30, not double them.
                    PageHarness.Invoke(pg, "集計_Click", pg.FindControl(b), EventArgs.Empty)
                    Assert.Equal(b & "が終了しました。", CType(pg.FindControl("MSG1"), Label).Text)
                    Dim t As DataTable = db.ExecuteSql("SELECT 区分, U_1 FROM 別表集U WHERE TCD = ? AND HCD = ? ORDER BY 区分", New Object() {TCD, HCD})
                    Assert.Equal(2, t.Rows.Count)
                    Assert.Equal(3D, t.Rows(0)("U_1"))
                    Assert.Equal(30D, t.Rows(1)("U_1"))
                Next
            Finally
                HttpContext.Current = Nothing
                db.ExecuteSql5("DELETE FROM 別表集U WHERE TCD = ? AND HCD = ?", New Object() {TCD, HCD})
                db.ExecuteSql5("DELETE FROM 別表U WHERE TCD = ? AND HCD = ?", New Object() {TCD, HCD})
                db.ExecuteSql5("DELETE FROM log情報 WHERE USERID = 'test-smenu'", New Object() {})
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub 集V印刷22は集計の前に押しても画面の区分の行をPDFにする()
        Using db As New OdbcDbIf
            db.Connect("kokuho")
            Try
                ' Only a 区分 1 row exists, so 4321 can reach the PDF only if the print uses the
                ' screen's 区分.
                db.ExecuteSql5("INSERT INTO 別表集V (TCD, HCD, DIV, 区分, V_1) VALUES (?, ?, 0, 1, 4321)", New Object() {TCD, HCD})

                ' サインインが残す Param（期間も区分もまだ無い。g種別 はどこも入れない）で TSMENU を開き、区分 1 にして集V印刷22 を押す
                Dim pm As New ClsCommon.Param_Struct
                pm.guserid = "test-smenu"
                pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = TCD
                pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = HCD
                pm.gﾈﾝｹﾞﾂ = #6/1/2024#
                pm.gﾈﾝﾄﾞ = #1/1/2024#
                PageHarness.NewSession().Session("Param") = pm
                Dim menu As TSMENU = PageHarness.NewPage(Of TSMENU)()
                PageHarness.Invoke(menu, "Page_Load", menu, EventArgs.Empty)
                CType(menu.FindControl("年月1"), TextBox).Text = "2024/05"
                CType(menu.FindControl("区分"), TextBox).Text = "1"
                ' The menu's print click runs before any tally. It is expected to copy the
                ' screen's 年月1 into the session Param for the new window.
                PageHarness.Invoke(menu, "印刷_Click", menu.FindControl("集V印刷22"), EventArgs.Empty)
                ' The Param is read back to carry it into the second request, as the shared
                ' session would.
                pm = HttpContext.Current.Session("Param")
                Assert.Equal(#5/1/2024#, pm.g年月1)

                ' 別窓の要求（同じセッション）
                Dim ctx As HttpContext = PageHarness.NewSession("http://localhost/KLTAN13/集V印刷22.aspx")
                ctx.Session("Param") = pm
                ' The response filter collects every byte the page writes. Flush pushes the
                ' buffered output through the filter into the MemoryStream.
                Dim pdf As New IO.MemoryStream
                ctx.Response.Filter = pdf
                Dim pg As 集V印刷22 = PageHarness.NewPage(Of 集V印刷22)()
                PageHarness.Invoke(pg, "Page_Load", pg, EventArgs.Empty)
                ctx.Response.Flush()

                ' The comparison is case-sensitive, so the exact casing "Application/pdf" is
                ' expected.
                Assert.Equal("Application/pdf", ctx.Response.ContentType)
                ' The bytes are written to a file because pdftotext is given a file path here.
                IO.File.WriteAllBytes("集V印刷22.pdf", pdf.ToArray())
                Dim psi As New Diagnostics.ProcessStartInfo("pdftotext", "集V印刷22.pdf -")
                psi.UseShellExecute = False
                psi.RedirectStandardOutput = True
                psi.StandardOutputEncoding = Text.Encoding.UTF8
                Using pr As Diagnostics.Process = Diagnostics.Process.Start(psi)
                    Dim s As String = pr.StandardOutput.ReadToEnd()
                    Assert.Contains("tb1_v_1=4321", s)
                    ' 種別 prints empty, because nothing in this flow sets g種別.
                    Assert.Contains("種別= 年月1=", s)
                End Using
            Finally
                HttpContext.Current = Nothing
                ' The temporary PDF and the 別表集V row are removed even when an assertion failed.
                IO.File.Delete("集V印刷22.pdf")
                db.ExecuteSql5("DELETE FROM 別表集V WHERE TCD = ? AND HCD = ?", New Object() {TCD, HCD})
            End Try
        End Using
    End Sub
End Class
