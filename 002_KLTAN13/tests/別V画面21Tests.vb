Imports System.Web
Imports System.Web.UI.WebControls
Imports KLTAN13

''' <summary>
''' 別V画面21（月報 別表Ｖ 全体、2018/07 から）を TGMENU の訂正で開いたときのページのコード：
''' 行の表示、登録（別表Ｖの更新・別V更新21 の再計算・再表示）、古い UPDCHK での登録の拒否。
''' 行は TCD 99・HCD 921（見本データに無い保険者）に作り、終わりに消します。
''' </summary>
Public Class 別V画面21Tests
    Private Const TCD As Integer = 99
    Private Const HCD As Integer = 921

    ''' <summary>
    ''' Every call makes a new session with the same Param, so two calls stand for two users opening
    ''' the same row.
    ''' </summary>
    Private Function 開く() As 別V画面21
        Dim pm As New ClsCommon.Param_Struct
        pm.guserid = "test"
        pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = TCD
        pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = HCD
        pm.gﾈﾝｹﾞﾂ = #7/1/2018#
        pm.gﾈﾝﾄﾞ = #1/1/2018#
        pm.gdiv = 0
        pm.gikbn1 = 0
        pm.gmenu = "TGMENU.aspx"
        PageHarness.NewSession().Session("Param") = pm
        Dim pg As 別V画面21 = PageHarness.NewPage(Of 別V画面21)()
        PageHarness.Invoke(pg, "Page_Load", pg, EventArgs.Empty)
        Return pg
    End Function

    Private Shared Function 欄(ByVal pg As 別V画面21, ByVal id As String) As TextBox
        Return CType(pg.FindControl(id), TextBox)
    End Function

    Private Shared Function 値(ByVal db As OdbcDbIf, ByVal col As String) As Object
        ' Reads the first row for the insurer; the test keeps only one.
        Return db.ExecuteSql("SELECT " & col & " FROM 別表V WHERE TCD = ? AND HCD = ?", New Object() {TCD, HCD}).Rows(0)(0)
    End Function

    <Fact>
    Public Sub 行を表示し登録は別表Vを更新して再計算し古いUPDCHKの登録は拒む()
        Using db As New OdbcDbIf
            db.Connect("kokuho")
            ' Deletes first, so leftovers from an interrupted run cannot leave a second row.
            db.ExecuteSql5("DELETE FROM 別表V WHERE TCD = ? AND HCD = ?", New Object() {TCD, HCD})
            Try
                ' This UPDCHK is the token a register must still match; V_3 is left out of the
                ' insert.
                db.ExecuteSql5("INSERT INTO 別表V (NENDO, TUKI, TCD, HCD, DIV, 区分, UPDCHK, V_1, V_12, V_901) VALUES (?, ?, ?, ?, 0, 0, ?, ?, ?, ?)",
                               New Object() {#1/1/2018#, #7/1/2018#, TCD, HCD, "2018/07/01 09:00:001", 1000D, 200D, "備考"})

                ' 二人が同じ行を開く
                Dim p1 As 別V画面21 = 開く()
                Dim s1 As HttpContext = HttpContext.Current
                Dim p2 As 別V画面21 = 開く()
                Dim s2 As HttpContext = HttpContext.Current
                ' Numbers are shown with digit grouping (1000 as 1,000), and V_3, never inserted,
                ' shows 0.
                Assert.Equal("1,000", 欄(p1, "V_1").Text)
                Assert.Equal("200", 欄(p1, "V_12").Text)
                Assert.Equal("0", 欄(p1, "V_3").Text)
                Assert.Equal("備考", 欄(p1, "V_901").Text)

                ' 一人目が V_1 を全角で直して登録：別表V が変わり、別V更新21 が V_91A を足し直して画面に出る
                HttpContext.Current = s1
                欄(p1, "V_1").Text = "１５００"
                ' Full-width １５００ is stored as 1500, and V_91A becomes 1500 + 200 = 1700, matching
                ' V_1 plus V_12, the only other seeded amount.
                PageHarness.Invoke(p1, "登録ボタン_Click", p1, EventArgs.Empty)
                Assert.Equal(1500D, 値(db, "V_1"))
                Assert.Equal(1700D, 値(db, "V_91A"))
                Assert.Equal("1,700", 欄(p1, "V_91A").Text)
                ' After a successful register the back button carries no client script.
                Assert.Equal("", CType(p1.FindControl("戻るボタン"), Button).OnClientClick)
                ' A register writes a new UPDCHK and keeps it in Session("UpdChk") at index 1, so
                ' the same user can register again.
                Dim upd As String = CStr(値(db, "UPDCHK"))
                Assert.NotEqual("2018/07/01 09:00:001", upd)
                Assert.Equal(upd, CType(s1.Session("UpdChk"), String())(1))

                ' 指数の形（1e3）は数字の欄の誤りとして知らせ、登録しない
                欄(p1, "V_1").Text = "1e3"
                ' 1e3 is refused as a number: V_1 stays 1500 and the Mess1 script is registered.
                PageHarness.Invoke(p1, "登録ボタン_Click", p1, EventArgs.Empty)
                Assert.Equal(1500D, 値(db, "V_1"))
                Assert.True(p1.ClientScript.IsClientScriptBlockRegistered(GetType(別V画面21), "Mess1"))

                ' 二人目は開いたときの UPDCHK のまま登録：拒まれ（メッセージを出し、未登録のまま）、行は一人目の登録のまま
                HttpContext.Current = s2
                欄(p2, "V_1").Text = "9"
                ' The second page still holds the first UPDCHK, so its register matches nothing:
                ' the value and the token stay as the first user left them, Mess1 is shown and the
                ' back button gets a client script.
                PageHarness.Invoke(p2, "登録ボタン_Click", p2, EventArgs.Empty)
                Assert.Equal(1500D, 値(db, "V_1"))
                Assert.Equal(upd, 値(db, "UPDCHK"))
                Assert.True(p2.ClientScript.IsClientScriptBlockRegistered(GetType(別V画面21), "Mess1"))
                Assert.NotEqual("", CType(p2.FindControl("戻るボタン"), Button).OnClientClick)
            Finally
                ' Cleared before the delete so no page context outlives the test.
                HttpContext.Current = Nothing
                db.ExecuteSql5("DELETE FROM 別表V WHERE TCD = ? AND HCD = ?", New Object() {TCD, HCD})
            End Try
        End Using
    End Sub
End Class
