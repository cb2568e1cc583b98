Imports System.IO
Imports System.Configuration

Namespace KLTAN13
''' <summary>
''' 事業年報の県の読込（FDNTMENU4 から Server.Transfer）で読む報告データの選択：UpPath に置かれた
''' この都道府県の報告（dnTTHHHyyyy.lzh / dnTTHHHyyyyyyyy.lzh）を並べ、選んだものを ﾈｯﾄﾜｰｸＦ の読込Ｆ = 1、
''' ほかを 0 にします（FDNTMENU4 の県読込処理が読込Ｆ = 1 の圧縮ファイルを読みます）。
''' 読込で Session("NET読選") に選んだファイル名を置いて FDNTMENU4 へ戻り、メニューは読込処理を始めます。
''' </summary>
Public Class NET読選
    Inherits System.Web.UI.Page

    Private guserid As String
    Private gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Private gﾈﾝﾄﾞ As Date
    Private gﾈﾝｹﾞﾂ As Date

    Dim cm As New ClsCommon
    Dim pm As New ClsCommon.Param_Struct

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' With one argument, Response.Redirect ends the request, so the lines below run only when
        ' a session parameter exists.
        If Session("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = Session("Param")
        End If
        ' These fields are refilled from the session on every request, postbacks included, because
        ' a page instance lasts for one request only.
        guserid = pm.guserid
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ
        gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ

        If IsPostBack = False Then
            ' ToString("00") pads the code, for example 8 becomes "08", so it matches the
            ' two-digit prefix in the file names and the TCD text in the Refer filters.
            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")

            ' dn + 都道府県(2) + 保険者(3) + 年度(4)[+ 終了年度(4)] + .lzh
            For Each f As String In Directory.GetFiles(ConfigurationManager.AppSettings("UpPath"), "dn" & TCD.Text & "*.lzh")
                Dim fn As String = Path.GetFileName(f)
                ' A length of 15 is "dn" plus 2, 3 and 4 digits plus ".lzh", and 19 adds a
                ' four-digit end year. For "dn081232013.lzh", the check covers Substring(2, 9),
                ' which is "081232013".
                If (fn.Length = 15 Or fn.Length = 19) AndAlso IsNumeric(fn.Substring(2, fn.Length - 6)) Then
                    Dim hnm As String = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text & " AND HCD = " & fn.Substring(4, 3), "")
                    Dim li As New ListItem(fn.Substring(4, 3) & "　" & hnm & "　" & fn.Substring(7, 4) & "年度　" & fn, fn)
                    ' Every listed file starts selected, so pressing 読込 without changes marks all
                    ' of them.
                    li.Selected = True
                    選択.Items.Add(li)
                End If
            Next
            If 選択.Items.Count = 0 Then MSG1.Text = "読み込む報告データがありません。"
        End If
    End Sub

    Protected Sub 読込_Click(sender As Object, e As EventArgs) Handles 読込.Click
        Dim db As New OdbcDbIf
        Dim sel As New List(Of String)
        Try
            db.Connect("kokuho")
            db.BeginTransaction()
            ' Clearing every DIV 'N' flag for this prefecture first leaves 読込Ｆ at 0 for rows whose
            ' file is no longer listed.
            db.ExecuteSql5("UPDATE ﾈｯﾄﾜｰｸＦ SET 読込Ｆ = 0 WHERE TCD = ? AND DIV = 'N'", New Object() {gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ})
            For Each li As ListItem In 選択.Items
                Dim fn As String = li.Value
                ' The order must match the ? placeholders in both the UPDATE and the INSERT: flag,
                ' year, TCD, HCD and file name. "dn081232013.lzh" gives the date 2013/01/01, and a
                ' 19-character name uses only its first year.
                Dim v() As Object = {If(li.Selected, 1, 0), CDate(fn.Substring(7, 4) & "/01/01"), gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, CInt(fn.Substring(4, 3)), fn}
                ' When no row matches this year, HCD and file name, the UPDATE affects 0 rows and
                ' the same values are inserted.
                If db.ExecuteSql5("UPDATE ﾈｯﾄﾜｰｸＦ SET 読込Ｆ = ?, 存在有無 = 1 WHERE NENDO = ? AND TCD = ? AND HCD = ? AND DIV = 'N' AND 圧縮ファイル = ?", v) = 0 Then
                    db.ExecuteSql5("INSERT INTO ﾈｯﾄﾜｰｸＦ (読込Ｆ, NENDO, TCD, HCD, 圧縮ファイル, DIV, 存在有無, 圧縮有無, 読込SEQ) VALUES (?, ?, ?, ?, ?, 'N', 1, 1, 0)", v)
                End If
                If li.Selected Then sel.Add(fn)
            Next
            Call cm.Log_Put(db, guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, TNM.Text, "事業年報", "読込データ選択（" & sel.Count & "件）", "")
            db.CommitTransaction()
        Catch ex As Exception
            ' On any failure, the clear and every update are undone, so the flags stay as they
            ' were. Exit Sub then keeps the page with the message and skips the session value and
            ' the redirect.
            db.RollbackTransaction()
            MSG1.Text = ex.Message
            Exit Sub
        Finally
            db.Disconnect()
        End Try

        ' This holds only the selected names, and is an empty array when none is chosen.
        Session("NET読選") = sel.ToArray()
        ' Passing False lets the request finish normally instead of ending it at once.
        Response.Redirect("FDNTMENU4.aspx", False)
    End Sub

    Protected Sub 戻る_Click(sender As Object, e As EventArgs) Handles 戻る.Click
        Response.Redirect("FDNTMENU4.aspx", False)
    End Sub

End Class
End Namespace
