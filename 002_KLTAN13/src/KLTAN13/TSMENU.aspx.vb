Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace KLTAN13
''' <summary>
''' 集計メニュー（TMENU の集計）：ClsSumm の集計（別表Ｖ・別表Ｎ・別表Ｕの月の行を期間で足して別表集Ｖ・集Ｎ・集Ｕへ）を
''' 一つずつボタンで実行します。期間（開始年月・終了年月）と区分は画面で入れ、集計や印刷のボタンでセッションの Param にも入れます
''' （集Ｖ印刷などの印刷が g年月1・g年月2・gikbn1 を読みます）。
''' </summary>
Public Class TSMENU
    Inherits System.Web.UI.Page

    Private guserid As String
    Private gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Private gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    Private gﾈﾝｹﾞﾂ As Date
    Private gﾈﾝﾄﾞ As Date
    Private gdiv As Integer

    Dim cm As New ClsCommon

    Dim pm As New ClsCommon.Param_Struct

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Try
            ' With no Param in the session, Response.Redirect ends the request by aborting the
            ' thread, so none of the lines below run; the first Catch lets that abort pass without
            ' a log entry or alert.
            If Session("Param") Is Nothing Then
                Response.Redirect("../KLKYO/login.aspx?mode=timeout")
            Else
                pm = Session("Param")
            End If

            ' These copies are taken from the session on every request, postbacks included,
            ' because page fields start empty each time.
            guserid = pm.guserid
            gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ
            gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ
            gdiv = pm.gdiv

            ' Defaults are filled only on the first load, so on a postback the period and 区分 the
            ' user typed are kept.
            If IsPostBack = False Then
                NENDO.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) + "年度"
                TUKI.Text = cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) + "年" & gﾈﾝｹﾞﾂ.ToString("M月")
                ' The codes are padded to fixed width and the padded text goes into the lookup
                ' filters; a 都道府県 code of 1 becomes "01", giving "TCD = 01".
                TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
                TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
                HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
                HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text & " And HCD = " & HCD.Text, "")

                年月1.Text = gﾈﾝｹﾞﾂ.ToString("yyyy/MM")
                年月2.Text = gﾈﾝｹﾞﾂ.ToString("yyyy/MM")
                区分.Text = pm.gikbn1.ToString
            End If

        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            ' If the failure happens before guserid is set, the USER part of the log line is
            ' empty.
            cm.LogWrite("USER=" & guserid & " TSMENU_Page_Load  " & ex.Source & ":" & ex.Message)
            JMsgBox("TSMENU_Page_Load", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' 押されたボタンの名の ClsSumm の集計を、画面の期間（各月の 1 日、yyyy/MM/dd）と区分で実行します。
    ''' </summary>
    Protected Sub 集計_Click(sender As Object, e As EventArgs) Handles 集V前.Click, 集V集計50.Click, 集V集計51.Click, 集V集計52.Click,
            集V集計61.Click, 集V集計62.Click, 集V集計70.Click, 集V集計72.Click, 集N集計4.Click, 集N集計5.Click, 集N集計14.Click, 集N集計15.Click,
            集N集計31.Click, 集N集計32.Click, 集U前.Click, 集U前01.Click, 集U集計.Click, 集U集計01.Click, 集U集計02.Click,
            集V削除.Click, 集N削除.Click, 集U削除.Click

        ' The button ID picks the operation below, so each handled button's ID must match one of
        ' the Case strings exactly; an ID with no matching Case runs nothing, yet the log entry
        ' and the finish message are still written.
        Dim 処理名 As String = CType(sender, Button).ID
        MSG1.Text = ""

        ' 条件_Set also writes the period and 区分 into the session Param; on a validation error it
        ' has already shown its alert, so the handler simply stops.
        If 条件_Set() = False Then Exit Sub
        ' Both ends of the period are always the first of a month here, because 条件_Set appends
        ' "/01"; for example, 2023/04 in 年月1 becomes "2023/04/01".
        Dim s開始月 As String = pm.g年月1.ToString("yyyy/MM/dd")
        Dim s終了月 As String = pm.g年月2.ToString("yyyy/MM/dd")
        Dim i区分 As Integer = pm.gikbn1

        Dim sm As New ClsSumm
        Try
            ' The ClsSumm object is opened once per click, gets the page's insurer, month, 年度 and
            ' gdiv copied onto it, and is closed after the single selected operation.
            sm.Open()
            sm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            sm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            sm.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            sm.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
            sm.gdiv = gdiv

            Select Case 処理名
                Case "集V前" : sm.集V前(i区分)
                Case "集V集計50" : sm.集V集計50(s開始月, s終了月, i区分)
                Case "集V集計51" : sm.集V集計51(s開始月, s終了月, i区分)
                Case "集V集計52" : sm.集V集計52(s開始月, s終了月, i区分)
                Case "集V集計61" : sm.集V集計61(s開始月, s終了月, i区分)
                Case "集V集計62" : sm.集V集計62(s開始月, s終了月, i区分)
                Case "集V集計70" : sm.集V集計70(s開始月, s終了月, i区分)
                Case "集V集計72" : sm.集V集計72(s開始月, s終了月, i区分)
                Case "集N集計4" : sm.集N集計4(s開始月, s終了月, i区分)
                Case "集N集計5" : sm.集N集計5(s開始月, s終了月, i区分)
                ' The 集N集計14 to 32 and 集U operations receive only the period, and 集U前/集U前01
                ' receive nothing, so for those buttons the screen's 区分 reaches the log text but
                ' not the summary.
                Case "集N集計14" : sm.集N集計14(s開始月, s終了月)
                Case "集N集計15" : sm.集N集計15(s開始月, s終了月)
                Case "集N集計31" : sm.集N集計31(s開始月, s終了月)
                Case "集N集計32" : sm.集N集計32(s開始月, s終了月)
                Case "集U前" : sm.集U前()
                Case "集U前01" : sm.集U前01()
                Case "集U集計" : sm.集U集計(s開始月, s終了月)
                Case "集U集計01" : sm.集U集計01(s開始月, s終了月)
                Case "集U集計02" : sm.集U集計02(s開始月, s終了月)
                ' The three 削除 buttons share ClsSumm.WORK削除 and differ only in the table name
                ' passed.
                Case "集V削除" : sm.WORK削除("別表集V")
                Case "集N削除" : sm.WORK削除("別表集N")
                Case "集U削除" : sm.WORK削除("別表集U")
            End Select
            sm.Close()

            ' The log records the raw text of the two month boxes rather than the parsed dates,
            ' together with the button ID and 区分.
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "集計", 処理名 & "　" & 年月1.Text & "～" & 年月2.Text & "　区分" & i区分, "")
            MSG1.Text = 処理名 & "が終了しました。"

        Catch ex As Exception
            cm.LogWrite("USER=" & guserid & " TSMENU_" & 処理名 & "  " & ex.Source & ":" & ex.Message)
            JMsgBox(処理名, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' 押されたボタンの名の印刷（集V印刷11.aspx など）を別窓に開きます。印刷は、集計と同じく画面の期間と区分をセッションの Param に入れてから、それで行を選びます。
    ''' </summary>
    Protected Sub 印刷_Click(sender As Object, e As EventArgs) Handles 集V印刷11.Click, 集V印刷12.Click, 集V印刷21.Click, 集V印刷22.Click,
            集V印刷31.Click, 集V印刷32.Click, 集N印刷11.Click, 集N印刷12.Click, 集N印刷21.Click, 集N印刷22.Click, 集N印刷31.Click, 集N印刷32.Click,
            集U印刷.Click, 集U印刷01.Click, 集U印刷02.Click
        ' The print pages read the period and 区分 from the session, so 条件_Set must succeed and
        ' store them before the window opens.
        If 条件_Set() = False Then Exit Sub
        ' The button ID doubles as the page file name and the window name, so 集V印刷11 opens
        ' 集V印刷11.aspx.
        Window_Open(CType(sender, Button).ID & ".aspx", CType(sender, Button).ID)
    End Sub

    ''' <summary>
    ''' 画面の期間（各月の 1 日）と区分を確かめ、セッションの Param（g年月1・g年月2・gikbn1）に入れます。誤りは条件エラーを出して False を返します。
    ''' </summary>
    Private Function 条件_Set() As Boolean
        ' Each month box must parse as a date once "/01" is appended; Or evaluates both checks,
        ' and either failure stops the method.
        If IsDate(年月1.Text & "/01") = False Or IsDate(年月2.Text & "/01") = False Then
            JMsgBox("条件エラー", "処理年月が正しくありません。")
            Return False
        End If
        ' An equal start and end month is allowed; only a start later than the end is rejected.
        If CDate(年月1.Text & "/01") > CDate(年月2.Text & "/01") Then
            JMsgBox("条件エラー", "処理年月の範囲に誤りがあります。")
            Return False
        End If
        ' IsNumeric accepts decimals, and CInt below rounds them to the nearest even whole number,
        ' so 2.5 is stored as 2.
        If IsNumeric(区分.Text) = False Then
            JMsgBox("条件エラー", "区分が正しくありません。")
            Return False
        End If

        pm.g年月1 = CDate(年月1.Text & "/01")
        pm.g年月2 = CDate(年月2.Text & "/01")
        pm.gikbn1 = CInt(区分.Text)
        ' Writing pm back to the session is what makes the new period and 区分 visible to the print
        ' pages and to later requests.
        Session("Param") = pm
        Return True
    End Function

    Protected Sub 戻る_Click(sender As Object, e As EventArgs) Handles 戻る.Click
        Response.Redirect("TMENU.aspx", False)
    End Sub

    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")
        ' The script is registered on this response, so the window opens in the browser after the
        ' postback returns.
        ScriptManager.RegisterStartupScript(Me, Me.GetType(), "", String.Format("window.open('{0}','{1}','{2}');", pName, pTitle, "scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750"), True)
    End Sub

    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)

        ' Line breaks and quote characters are removed so the text can sit inside the
        ' single-quoted JavaScript string below.
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        ' pMsg1 is also the script key, so two alerts with the same title on one response register
        ' only once.
        ScriptManager.RegisterStartupScript(Page, Page.GetType, pMsg1, "alert('" & pMsg1 & "\n" & pMsg2 & "');", True)

    End Sub

End Class
End Namespace
