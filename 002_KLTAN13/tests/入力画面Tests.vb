Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports KLTAN13

''' <summary>
''' 基礎（TKMENU の入力）と年報（TNMENU の入力）の入力画面のページのコード：開くと行を出し、登録は表を更新します。
''' 行は TCD 99・HCD 931（見本データに無い保険者）に作り、終わりに消します。
''' </summary>
Public Class 入力画面Tests
    Private Const TCD As Integer = 99
    Private Const HCD As Integer = 931

    ''' <summary>
    ''' Each call puts a new Param into a new session and runs Page_Load; div and kbn become gdiv
    ''' and gikbn1, and in these tests kbn 5 brings up the 区分 5 row of 別表N年.
    ''' </summary>
    Private Shared Function 開く(Of T As {Page, New})(ByVal nendo As Date, ByVal tuki As Date, ByVal div As Integer, ByVal kbn As Integer) As T
        Dim pm As New ClsCommon.Param_Struct
        pm.guserid = "test"
        pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = TCD
        pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = HCD
        pm.gﾈﾝﾄﾞ = nendo
        pm.gﾈﾝｹﾞﾂ = tuki
        pm.gdiv = div
        pm.gikbn1 = kbn
        PageHarness.NewSession().Session("Param") = pm
        Dim pg As T = PageHarness.NewPage(Of T)()
        PageHarness.Invoke(pg, "Page_Load", pg, EventArgs.Empty)
        Return pg
    End Function

    Private Shared Function 欄(ByVal pg As Page, ByVal id As String) As TextBox
        ' Returns Nothing when the id is not found, and the cast throws when the control is not a
        ' TextBox.
        Return CType(pg.FindControl(id), TextBox)
    End Function

    Private Shared Function 値(ByVal db As OdbcDbIf, ByVal tbl As String, ByVal col As String, ByVal div As Integer) As Object
        ' Reads the first matching row; with no row, Rows(0) throws.
        Return db.ExecuteSql("SELECT " & col & " FROM " & tbl & " WHERE TCD = ? AND HCD = ? AND DIV = ?", New Object() {TCD, HCD, div}).Rows(0)(0)
    End Function

    Private Shared Sub 消す(ByVal db As OdbcDbIf, ParamArray tbls() As String)
        For Each tbl As String In tbls
            ' Deletes by TCD and HCD only, so every year and month of the test insurer is removed.
            db.ExecuteSql5("DELETE FROM " & tbl & " WHERE TCD = ? AND HCD = ?", New Object() {TCD, HCD})
        Next
    End Sub

    <Fact>
    Public Sub 基礎のV表は行を表示し登録で更新してV1更新02で再計算する()
        Using db As New OdbcDbIf
            db.Connect("kokuho")
            Try
                ' Each entry is the table, its DIV and the one column seeded with 10; every row
                ' gets 区分 0 and UPDCHK 'a'.
                For Each r As Object() In {New Object() {"V01_01", 1, "VN1_101"}, New Object() {"V01_05", 5, "VN1_501"}, New Object() {"V04_01", 1, "VN4_101"}, New Object() {"V04_02", 3, "VN4_631"}}
                    db.ExecuteSql5("INSERT INTO " & CStr(r(0)) & " (NENDO, TUKI, TCD, HCD, DIV, 区分, UPDCHK, " & CStr(r(2)) & ") VALUES (?, ?, ?, ?, ?, 0, 'a', 10)",
                                   New Object() {#1/1/2023#, #4/1/2024#, TCD, HCD, r(1)})
                Next
                Dim pg As V01画面02 = 開く(Of V01画面02)(#1/1/2023#, #4/1/2024#, 1, 0)
                ' Opening the second page below replaces the current context, so the first page's
                ' context is kept here and put back before its click.
                Dim ctx As HttpContext = HttpContext.Current
                Assert.Equal("10", 欄(pg, "VN1_101").Text)
                Assert.Equal("10", 欄(開く(Of V04画面02)(#1/1/2023#, #4/1/2024#, 1, 0), "VN4_101").Text)

                ' 全角で直して登録：V01_01 が変わり、V1更新02 が計（VN1_121）と V01_05 を足し直す
                HttpContext.Current = ctx
                欄(pg, "VN1_101").Text = "２５"
                ' Full-width digits are accepted: ２５ is stored as 25, the total VN1_121 becomes 25
                ' because VN1_101 is its only seeded part, V01_05 follows, and the text box shows
                ' the recomputed total.
                PageHarness.Invoke(pg, "登録ボタン_Click", pg, EventArgs.Empty)
                Assert.Equal(25D, 値(db, "V01_01", "VN1_101", 1))
                Assert.Equal(25D, 値(db, "V01_01", "VN1_121", 1))
                Assert.Equal(25D, 値(db, "V01_05", "VN1_501", 5))
                Assert.Equal("25", 欄(pg, "VN1_121").Text)
            Finally
                ' Cleared before the deletes so no page context outlives the test.
                HttpContext.Current = Nothing
                消す(db, "V01_01", "V01_05", "V04_01", "V04_02")
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub 年報の別表V年は行を表示し登録で更新する()
        Using db As New OdbcDbIf
            db.Connect("kokuho")
            Try
                ' Yearly rows: 別表V年 with V_45 10, and 別表N年 with 区分 5 and N_12 10.
                db.ExecuteSql5("INSERT INTO 別表V年 (NENDO, TCD, HCD, DIV, 区分, UPDCHK, V_45) VALUES (?, ?, ?, 0, 0, 'a', 10)", New Object() {#1/1/2017#, TCD, HCD})
                db.ExecuteSql5("INSERT INTO 別表N年 (NENDO, TCD, HCD, DIV, 区分, UPDCHK, N_12) VALUES (?, ?, ?, 0, 5, 'a', 10)", New Object() {#1/1/2017#, TCD, HCD})
                Dim pg As 別V画面年11 = 開く(Of 別V画面年11)(#1/1/2017#, #7/1/2017#, 0, 0)
                Dim ctx As HttpContext = HttpContext.Current
                Assert.Equal("10", 欄(pg, "V_45").Text)
                ' kbn 5 makes the 別N page show the 区分 5 row.
                Assert.Equal("10", 欄(開く(Of 別N画面年12)(#1/1/2017#, #7/1/2017#, 0, 5), "N_12").Text)

                HttpContext.Current = ctx
                欄(pg, "V_45").Text = "25"
                PageHarness.Invoke(pg, "登録ボタン_Click", pg, EventArgs.Empty)
                ' After registering, V_91A follows V_45 to 25, recalculated from the one seeded
                ' item.
                Assert.Equal(25D, 値(db, "別表V年", "V_45", 0))
                Assert.Equal(25D, 値(db, "別表V年", "V_91A", 0))
            Finally
                HttpContext.Current = Nothing
                消す(db, "別表V年", "別表N年")
            End Try
        End Using
    End Sub

End Class
