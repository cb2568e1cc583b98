Imports System.Reflection

Namespace KLTAN13
''' <summary>
''' チェック処理：メニューの P（T2：月報 TGMENU、T4：月報チェック TGMENU、T3：年報 TN、T1：基礎 TKMENU）で
''' ClsCheckTan のチェックを走らせ、結果（ERRCHK の列）をこの保険者の ERR に入れ直し、チェック結果（ERR様）へ移ります
''' （pm.gskbn1 は月報 G・年報 N、ERR様 の終了は印刷F が 1 でなければ pm.gmenu3 のチェック完了（CHKOK）へ）。
''' P にチェックが無ければここに残り、チェック完了（CHKOK）、メニュー（pm.gmenu）へ。
''' </summary>
Partial Public Class TCHECK
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' These fields are copied from the session Param on every request, including postbacks, so the
    ''' button handlers can read them.
    ''' </summary>
    Dim guserid As String
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    Dim gﾈﾝｹﾞﾂ As Date
    Dim gﾈﾝﾄﾞ As Date
    Dim gmenu As String
    Dim gP As String        'T1～T4

    Dim cm As New ClsCommon
    ''' <summary>
    ''' Page_Load sets gskbn1 and gmenu3 on this value and stores it back into Session("Param")
    ''' before moving to ERR様, so the next page reads those values from the session.
    ''' </summary>
    Dim pm As ClsCommon.Param_Struct = Nothing   'Page間パラメーター構造体

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Session("Param") Is Nothing Then
            ' Response.Redirect without False ends the request by throwing ThreadAbortException,
            ' so the copying below runs only when a session parameter exists.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = DirectCast(Session("Param"), ClsCommon.Param_Struct)
        End If
        guserid = pm.guserid
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ
        gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ
        gmenu = pm.gmenu
        ' P=T2,0：後ろの数はメニューが 0 を付けるだけで、ここでは使いません
        gP = Split(Request.QueryString("P") & ",", ",")(0)

        ' The check runs only on the first request; postbacks come from the 完了 and 終了 buttons,
        ' which only redirect.
        If Not IsPostBack Then
            Dim wHNM As String = cm.Refer("保険者マスタ", "HNM", "TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " AND HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, "")
            ' T3 is a yearly report, so its heading uses the fiscal year; every other P uses the
            ' year and month, and only T4 gets the 月報チェック label.
            If gP = "T3" Then
                見出し.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度　年報チェック結果　" & wHNM
            Else
                見出し.Text = cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & Format(gﾈﾝｹﾞﾂ, "M月") & "　" & If(gP = "T4", "月報チェック", "チェック") & "結果　" & wHNM
            End If
            Try
                ' Check_Exec returns False only for a P other than T2, T3 or T4, for example T1,
                ' which leaves the user on this page with the message.
                If Check_Exec() Then
                    Dim dt As DataTable = Err_Read()
                    件数.Text = If(dt.Rows.Count = 0, "エラーはありません。", "エラー " & dt.Rows.Count & " 件")
                    cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, wHNM, If(gP = "T3", "地単年報", "地単月報"), "チェック結果", 件数.Text)
                    pm.gskbn1 = If(gP = "T3", "N", "G")
                    pm.gmenu3 = "CHKOK.aspx"
                    Session("Param") = pm
                    ' Passing False lets the request finish normally instead of throwing
                    ' ThreadAbortException inside this Try, so the Catch below never sees the
                    ' redirect.
                    Response.Redirect("ERR様.aspx", False)
                Else
                    件数.Text = "この処理のチェックはありません。"
                End If
            Catch ex As Exception
                Dim sIP As String = System.Web.HttpContext.Current.Request.UserHostAddress
                Dim sBrowser As String = Request.Browser.Browser & Request.Browser.Version
                ' Failures are written to the error log with the client IP, browser, user and
                ' method name, and then shown to the user as an alert.
                cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, sIP, sBrowser, guserid, "TCHECK", MethodBase.GetCurrentMethod().Name, ex.Source, ex.Message))
                JMsgBox("チェック処理", ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' P のチェックを ClsCheckTan で走らせ、ERRCHK の各列（1～OUTCNT）の各チェック n（ERRCD は 5+n、
    ''' 左辺 69+n、右辺 133+n、正誤 197+n）をこの保険者の ERR に入れ直します。P にチェックが無ければ False。
    ''' </summary>
    Private Function Check_Exec() As Boolean
        Dim db As New OdbcDbIf
        Dim chk As New ClsCheckTan
        Dim wNendo As String = gﾈﾝﾄﾞ.ToString("yyyy/MM/dd")
        Dim wTuki As String = gﾈﾝｹﾞﾂ.ToString("yyyy/MM/dd")
        Dim tcd As Integer = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        Dim hcd As Integer = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ

        ' This test runs before the connection is opened, so an unsupported P never touches the
        ' database. Because And does not short-circuit, all three comparisons are evaluated.
        If gP <> "T2" And gP <> "T3" And gP <> "T4" Then Return False
        Try
            db.Connect("kokuho")
            ' The checks use this same connection, so the ERR rewrite below shares it with them.
            chk.dbj = db
            chk.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = tcd
            chk.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = hcd
            chk.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
            chk.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            chk.WORK_SET()
            Select Case gP
                Case "T2"   '月報：給付別表Ｖ・Ｎ・Ｕ、入所老人Ｗ表、経理別表
                    ' Both year variants are called one after the other, and the calls carry no
                    ' year test, so choosing by fiscal year can only happen inside ClsCheckTan.
                    chk.別VCHK51(wNendo, wTuki, tcd, hcd)    '年度 2022 まで
                    chk.別VCHK61(wNendo, wTuki, tcd, hcd)    '年度 2023 から
                    chk.別VCHK52(wNendo, wTuki, tcd, hcd)
                    chk.別VCHK55(wNendo, wTuki, tcd, hcd)
                    chk.別NCHK61(wNendo, wTuki, tcd, hcd)
                    chk.別NCHK52(wNendo, wTuki, tcd, hcd)
                    chk.別NCHK53(wNendo, wTuki, tcd, hcd)
                    chk.別UCHK3(wNendo, wTuki, tcd, hcd)
                    chk.入老CHK2(wNendo, wTuki, tcd, hcd)
                    chk.経別CHK1(wNendo, wTuki, tcd, hcd)
                    chk.経別CHK3(wNendo, wTuki, tcd, hcd)
                Case "T4"   '月報チェック：経理別表と事業月報（GETUB0・GETUE0）
                    chk.経別CHK2(wNendo, wTuki, tcd, hcd)
                    chk.経別CHK4(wNendo, wTuki, tcd, hcd)
                Case "T3"   '年報
                    chk.別VCHK年61(wNendo, tcd, hcd)
                    chk.別VCHK年52(wNendo, tcd, hcd)
                    chk.別VCHK年63(wNendo, tcd, hcd)
                    chk.別VCHK年64(wNendo, tcd, hcd)
                    chk.別VCHK年55(wNendo, tcd, hcd)
                    chk.別NCHK年62(wNendo, tcd, hcd)
                    chk.別NCHK年63(wNendo, tcd, hcd)
                    chk.別NCHK年64(wNendo, tcd, hcd)
                    chk.別NCHK年65(wNendo, tcd, hcd)
                    chk.別UCHK年01(wNendo, tcd, hcd)
                    chk.入老CHK年4(wNendo, tcd, hcd)
                    chk.別MCHK年(wNendo, tcd, hcd)
            End Select

            ' The transaction starts only after every check has run, so it covers just the DELETE
            ' and INSERTs. If any insert fails, the rollback restores this insurer's previous ERR
            ' rows.
            db.BeginTransaction()
            ' Every ERR row for this TCD and HCD is removed, whatever its NENDO or TUKI, so ERR
            ' ends up holding only this run's results.
            db.ExecuteSql5("DELETE FROM ERR WHERE TCD = ? AND HCD = ?", New Object() {tcd, hcd})
            ' If OUTCNT is 0, the inner loop never runs and the commit leaves ERR empty for this
            ' insurer.
            For j As Integer = 1 To chk.OUTCNT
                For n As Integer = 1 To 64
                    ' An empty code marks an unused slot n. For example, n = 3 reads ERRCD from
                    ' row 8, 左辺 from row 72, 右辺 from row 136 and 正誤 from row 200 of column j.
                    If chk.ERRCHK(5 + n, j) <> "" Then
                        ' NENDO (row 0) must parse as a date, or CDate throws and the whole
                        ' rewrite rolls back. An empty TUKI (row 1) becomes Nothing, which Command
                        ' sends as NULL. KBN comes from row 5 and 様式 from row 4.
                        db.ExecuteSql5("INSERT INTO ERR (NENDO, TUKI, TCD, HCD, KBN, 様式, ERRCD, 左辺, 右辺, 正誤) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
                                       New Object() {CDate(chk.ERRCHK(0, j)), If(chk.ERRCHK(1, j) = "", Nothing, CObj(CDate(chk.ERRCHK(1, j)))), tcd, hcd,
                                                     CInt(chk.ERRCHK(5, j)), chk.ERRCHK(4, j), chk.ERRCHK(5 + n, j),
                                                     chk.ERRCHK(69 + n, j), chk.ERRCHK(133 + n, j), chk.ERRCHK(197 + n, j)})
                    End If
                Next
            Next
            db.CommitTransaction()
        Catch
            ' After the rollback, the exception is rethrown so that Page_Load logs it and shows
            ' it.
            db.RollbackTransaction()
            Throw
        Finally
            db.Disconnect()
        End Try
        ' True means only that checks ran; it says nothing about errors, which Err_Read counts
        ' afterward.
        Return True
    End Function

    ''' <summary>この保険者の ERR の × の行</summary>
    Private Function Err_Read() As DataTable
        ' Using disposes the connection even though Return leaves from inside the block.
        Using db As New OdbcDbIf
            db.Connect("kokuho")
            ' Only rows whose 正誤 is × are listed, sorted by KBN and then ERRCD, so the count shown
            ' is of failed checks only.
            Return db.ExecuteSql("SELECT 様式, ERRCD AS ""ERRCD"", 左辺, 右辺, 正誤 FROM ERR WHERE TCD = ? AND HCD = ? AND 正誤 = '×' ORDER BY KBN, ERRCD",
                                 New Object() {gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ})
        End Using
    End Function

    Protected Sub チェック完了_Click(sender As Object, e As EventArgs) Handles チェック完了.Click
        ' Redirect without False ends the request at once.
        Response.Redirect("CHKOK.aspx")
    End Sub

    Protected Sub 終了_Click(sender As Object, e As EventArgs) Handles 終了.Click
        ' gmenu comes from the session Param that was copied in Page_Load.
        Response.Redirect(gmenu)
    End Sub

    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        ' CR, LF and both quote marks are removed so the message fits inside the single-quoted
        ' JavaScript string; the literal \n in the script becomes a line break in the alert.
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        ' The fixed key Mess1 means only the first alert registered in a request is sent.
        ClientScript.RegisterClientScriptBlock(Me.GetType(), "Mess1",
                                               "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>")
    End Sub

End Class
End Namespace
