Imports System.Web
Imports System.Web.UI.WebControls
Imports KLTAN13

''' <summary>
''' 更新メニュー TDMENU：事N作成（N一覧表に開始月から 12 か月の行）と事N301更新（別表Ｎの月の N_2～N_5 を
''' 中区分の行の N2313～N2316 へ）をページのボタンで。行は TCD 99・HCD 962・中区分 96 に作り、終わりに消します。
''' </summary>
Public Class TDMENUTests
    Private Const TCD As Integer = 99
    Private Const HCD As Integer = 962

    <Fact>
    Public Sub 事N作成と事N301更新で別表Nの月の値がN一覧表に入る()
        Using db As New OdbcDbIf
            db.Connect("kokuho")
            Try
                ' One 別表N row for April 2019 holds N_2 to N_5 = 11 to 14. Those values should
                ' reach N2313 to N2316 of the April list row.
                db.ExecuteSql5("INSERT INTO 別表N (NENDO, TUKI, TCD, HCD, DIV, 区分, N_2, N_3, N_4, N_5) VALUES (?, ?, ?, ?, 0, 0, 11, 12, 13, 14)",
                               New Object() {#1/1/2019#, #4/1/2019#, TCD, HCD})

                Dim pm As New ClsCommon.Param_Struct
                pm.guserid = "test-dmenu"
                pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = TCD
                pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = HCD
                pm.gﾈﾝｹﾞﾂ = #4/1/2019#
                pm.gﾈﾝﾄﾞ = #1/1/2019#
                PageHarness.NewSession().Session("Param") = pm
                Dim pg As TDMENU = PageHarness.NewPage(Of TDMENU)()
                PageHarness.Invoke(pg, "Page_Load", pg, EventArgs.Empty)

                ' 中区分 is entered before the clicks; the handler reads it from the screen.
                CType(pg.FindControl("中区分"), TextBox).Text = "96"
                ' The same handler runs with each button as sender, so the sender decides the
                ' action. 事N作成 must come first, because 事N301更新 fills rows that it created.
                For Each b As String In {"事N作成", "事N301更新"}
                    PageHarness.Invoke(pg, "更新_Click", pg.FindControl(b), EventArgs.Empty)
                Next

                Dim t As DataTable = db.ExecuteSql("SELECT 年月, N2313, N2314, N2315, N2316 FROM N一覧表 WHERE TCD = ? AND HCD = ? AND 大区分 = 1 AND 中区分 = 96 AND 区分 = 0 ORDER BY 年月",
                                                   New Object() {TCD, HCD})
                ' Starting at 2019/04, twelve months run to 2020/03.
                Assert.Equal(12, t.Rows.Count)
                Assert.Equal(#4/1/2019#, t.Rows(0)("年月"))
                Assert.Equal(#3/1/2020#, t.Rows(11)("年月"))
                ' Only the April row receives the 別表N values, because the other months have no
                ' source row.
                Assert.Equal({11D, 12D, 13D, 14D}, {t.Rows(0)("N2313"), t.Rows(0)("N2314"), t.Rows(0)("N2315"), t.Rows(0)("N2316")})
                ' May has no 別表N row, so its value stays 0.
                Assert.Equal(0D, t.Rows(1)("N2313"))
                ' The entered 中区分 is also kept in the session's Param as gikbn2.
                Assert.Equal(96, CType(HttpContext.Current.Session("Param"), ClsCommon.Param_Struct).gikbn2)
            Finally
                HttpContext.Current = Nothing
                ' List rows go first, then source rows, then the log rows under the test user.
                db.ExecuteSql5("DELETE FROM N一覧表 WHERE TCD = ? AND HCD = ?", New Object() {TCD, HCD})
                db.ExecuteSql5("DELETE FROM 別表N WHERE TCD = ? AND HCD = ?", New Object() {TCD, HCD})
                db.ExecuteSql5("DELETE FROM log情報 WHERE USERID = 'test-dmenu'", New Object() {})
            End Try
        End Using
    End Sub
End Class
