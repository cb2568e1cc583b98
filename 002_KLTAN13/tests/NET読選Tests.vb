Imports System.IO
Imports System.Web
Imports System.Web.UI.WebControls
Imports KLTAN13

''' <summary>
''' NET読選 / NET読選G：UpPath にある県の報告ファイルを並べ、選んだものだけ ﾈｯﾄﾜｰｸＦ の読込Ｆ を 1 にして、
''' 選択を Session("NET読選") / Session("NET読選G") に置き、データ入出力メニューへ戻る。
''' 都道府県 99（見本データに無い）、UpPath は一時フォルダ。行は終わりに消します。
''' </summary>
Public Class NET読選Tests
    Private Const TCD As Integer = 99
    ''' <summary>
    ''' Built once per test-class instance, and xUnit makes a new instance for each test, so each
    ''' test gets its own empty folder under the temp path with a GUID in the name. Runs therefore
    ''' never see one another's report files.
    ''' </summary>
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "netyomi" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' Writes the named files empty, since only their names are used. It then stores Param in a
    ''' fresh session and points UpPath at the folder before the page is built. Page_Load runs last,
    ''' so it sees both the session and the folder.
    ''' </summary>
    Private Function 開く(Of T As {System.Web.UI.Page, New})(ByVal files() As String) As T
        Directory.CreateDirectory(dir)
        For Each f As String In files
            File.WriteAllText(Path.Combine(dir, f), "")
        Next
        Dim pm As New ClsCommon.Param_Struct
        pm.guserid = "test-netyomi"
        pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = TCD
        pm.gﾈﾝｹﾞﾂ = #4/1/2019#
        pm.gﾈﾝﾄﾞ = #1/1/2019#
        PageHarness.NewSession().Session("Param") = pm
        System.Configuration.ConfigurationManager.AppSettings.Set("UpPath", dir)
        Dim pg As T = PageHarness.NewPage(Of T)()
        PageHarness.Invoke(pg, "Page_Load", pg, EventArgs.Empty)
        Return pg
    End Function

    ''' <summary>
    ''' Returns one "HCD:読込Ｆ:yyyyMM:圧縮ファイル" entry per row, ordered by HCD and joined with spaces.
    ''' The year-month comes from NENDO for DIV "N" and from TUKI otherwise. For example, HCD 963,
    ''' flag 1 and NENDO 2019/01/01 give "963:1:201901:dn999632019.lzh".
    ''' </summary>
    Private Shared Function 読込Ｆ(ByVal db As OdbcDbIf, ByVal div As String) As String
        Dim t As DataTable = db.ExecuteSql("SELECT HCD, 読込Ｆ, NENDO, TUKI, 圧縮ファイル FROM ﾈｯﾄﾜｰｸＦ WHERE TCD = ? AND DIV = ? ORDER BY HCD", New Object() {TCD, div})
        Return String.Join(" ", t.Rows.Cast(Of DataRow).Select(Function(r) r("HCD") & ":" & r("読込Ｆ") & ":" & CDate(If(div = "N", r("NENDO"), r("TUKI"))).ToString("yyyyMM") & ":" & r("圧縮ファイル")))
    End Function

    <Fact>
    Public Sub 年報の県読込で選んだ報告だけ読込Fを1にしてFDNTMENU4へ戻る()
        Using db As New OdbcDbIf
            db.Connect("kokuho")
            Try
                ' 前に選ばれたままの行（ファイルはもう無い）は選択から外れる
                db.ExecuteSql5("INSERT INTO ﾈｯﾄﾜｰｸＦ (NENDO, TCD, HCD, DIV, 圧縮ファイル, 読込Ｆ) VALUES ('2018/01/01', ?, 965, 'N', 'dn999652018.lzh', 1)", New Object() {TCD})
                ' Four files are created, but the assertion below expects only the first two in
                ' the list. "dn99963x.lzh" and the "dg" file must be left out of the annual list.
                Dim pg As NET読選 = 開く(Of NET読選)({"dn999632019.lzh", "dn9996420192020.lzh", "dn99963x.lzh", "dg99963201904.lzh"})
                Dim 選択 As CheckBoxList = CType(pg.FindControl("選択"), CheckBoxList)
                ' Values are sorted because the test does not rely on the order in which the page
                ' fills the list.
                Assert.Equal({"dn999632019.lzh", "dn9996420192020.lzh"}, 選択.Items.Cast(Of ListItem).Select(Function(x) x.Value).OrderBy(Function(x) x).ToArray())
                選択.Items.FindByValue("dn9996420192020.lzh").Selected = False

                ' Items start selected after Page_Load, so the 964 report was deselected just
                ' above and only the 963 report is still chosen.
                PageHarness.Invoke(pg, "読込_Click", pg, EventArgs.Empty)

                ' Both listed files get a row, but only the selected 963 gets flag 1. The
                ' unselected 964 and the earlier 965 row both end at 0, so the click resets every
                ' row of the prefecture before flagging the selection.
                Assert.Equal("963:1:201901:dn999632019.lzh 964:0:201901:dn9996420192020.lzh 965:0:201801:dn999652018.lzh", 読込Ｆ(db, "N"))
                ' The session keeps only the names that were selected, not every listed file.
                Assert.Equal({"dn999632019.lzh"}, CType(HttpContext.Current.Session("NET読選"), String()))
                Assert.EndsWith("FDNTMENU4.aspx", pg.Response.RedirectLocation)
            Finally
                ' Clears the ambient context so the next test cannot read this session. The
                ' folder, the ﾈｯﾄﾜｰｸＦ rows of TCD 99 and the log情報 rows under the test user are
                ' all removed even when an assertion failed.
                HttpContext.Current = Nothing
                Directory.Delete(dir, True)
                db.ExecuteSql5("DELETE FROM ﾈｯﾄﾜｰｸＦ WHERE TCD = ?", New Object() {TCD})
                db.ExecuteSql5("DELETE FROM log情報 WHERE USERID = 'test-netyomi'", New Object() {})
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub 月報の県読込で選んだ報告の月の行を読込F1にしてFDGTMENU3へ戻る()
        Using db As New OdbcDbIf
            db.Connect("kokuho")
            Try
                ' Nothing is deselected here, so the monthly page acts on all it lists. The "dn"
                ' file gives no DIV "G" row.
                Dim pg As NET読選G = 開く(Of NET読選G)({"dg99966201904.lzh", "dn999632019.lzh"})
                PageHarness.Invoke(pg, "読込_Click", pg, EventArgs.Empty)

                ' For DIV "G" the year-month shown comes from TUKI, which is 201904 for this file.
                Assert.Equal("966:1:201904:dg99966201904.lzh", 読込Ｆ(db, "G"))
                Assert.Equal({"dg99966201904.lzh"}, CType(HttpContext.Current.Session("NET読選G"), String()))
                Assert.EndsWith("FDGTMENU3.aspx", pg.Response.RedirectLocation)
            Finally
                HttpContext.Current = Nothing
                Directory.Delete(dir, True)
                db.ExecuteSql5("DELETE FROM ﾈｯﾄﾜｰｸＦ WHERE TCD = ?", New Object() {TCD})
                db.ExecuteSql5("DELETE FROM log情報 WHERE USERID = 'test-netyomi'", New Object() {})
            End Try
        End Using
    End Sub
End Class
