Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace KLTAN13
''' <summary>
''' 更新メニュー（TMENU の更新）：ClsSumm の一覧表の作成（事N作成・事V14作成 など、開始月から 12 か月分の行）と
''' 更新（事N301更新～事V417更新、別表Ｎ・別表Ｖの月の値を中区分の行へ）を一つずつボタンで実行します。
''' 大区分・中区分・開始年月・区分は画面で入れ、作成・更新や印刷のボタンで中区分と区分をセッションの Param にも入れます
''' （事V印刷4・事N印刷01 などの印刷が gikbn2・gikbn1 を読みます）。
''' </summary>
Public Class TDMENU
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' These fields are copied from Session("Param") on every request, including postbacks, before
    ''' any button handler runs.
    ''' </summary>
    Private guserid As String
    Private gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Private gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    Private gﾈﾝｹﾞﾂ As Date
    Private gﾈﾝﾄﾞ As Date
    Private gdiv As Integer

    Dim cm As New ClsCommon

    ''' <summary>
    ''' The new value is replaced by the session copy in Page_Load; 条件_Set writes it back after
    ''' changing g年月1, gikbn1 and gikbn2.
    ''' </summary>
    Dim pm As New ClsCommon.Param_Struct

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Try
            ' Redirect without False throws ThreadAbortException. The empty Catch for that type
            ' keeps it out of the error log, and the runtime rethrows it at the end of the Catch,
            ' so the page still stops.
            If Session("Param") Is Nothing Then
                Response.Redirect("../KLKYO/login.aspx?mode=timeout")
            Else
                ' The session object is assigned without an explicit cast, so the conversion
                ' happens at run time.
                pm = Session("Param")
            End If

            guserid = pm.guserid
            gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ
            gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ
            gdiv = pm.gdiv

            ' The screen is filled only on the first request, so values the user types into 大区分,
            ' 中区分, 年月1 and 区分 survive postbacks.
            If IsPostBack = False Then
                NENDO.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) + "年度"
                TUKI.Text = cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) + "年" & gﾈﾝｹﾞﾂ.ToString("M月")
                ' The codes are zero-padded, so 1 shows as 01 and 5 as 005, and those same texts
                ' are placed in the Refer conditions.
                TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
                TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
                HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
                HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text & " And HCD = " & HCD.Text, "")

                大区分.Text = "1"
                中区分.Text = pm.gikbn2.ToString
                年月1.Text = gﾈﾝｹﾞﾂ.ToString("yyyy/MM")
                区分.Text = pm.gikbn1.ToString
            End If

        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            cm.LogWrite("USER=" & guserid & " TDMENU_Page_Load  " & ex.Source & ":" & ex.Message)
            JMsgBox("TDMENU_Page_Load", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' 押されたボタンの名の ClsSumm の作成・更新を、画面の大区分・中区分・開始年月（1 日、yyyy/MM/dd）・区分で実行します。
    ''' </summary>
    Protected Sub 更新_Click(sender As Object, e As EventArgs) Handles 事N作成.Click, 事N作成減免.Click, 事N作成訪.Click, 事V14作成.Click, 事V15作成.Click,
            事N301更新.Click, 事N302更新.Click, 事N303更新.Click, 事N304更新.Click, 事N305更新.Click, 事N306更新.Click, 事N307更新.Click, 事N308更新.Click,
            事N309更新.Click, 事N310更新.Click, 事N311更新.Click, 事N313更新.Click, 事N315更新.Click, 事N316更新.Click, 事N318更新.Click, 事N319更新.Click,
            事V401更新.Click, 事V402更新.Click, 事V403更新.Click, 事V404更新.Click, 事V405更新.Click, 事V406更新.Click, 事V407更新.Click, 事V408更新.Click,
            事V409更新.Click, 事V410更新.Click, 事V411更新.Click, 事V412更新.Click, 事V413更新.Click, 事V414更新.Click, 事V416更新.Click, 事V417更新.Click,
            V一覧削除.Click, N一覧削除.Click, X1一覧削除.Click, X3一覧削除.Click

        ' The button ID chooses the routine below, so each ID must match its Case text exactly. An
        ' ID with no Case runs nothing but is still logged and reported as finished.
        Dim 処理名 As String = CType(sender, Button).ID
        MSG1.Text = ""

        ' 条件_Set shows its own message on failure, so this handler just stops.
        If 条件_Set() = False Then Exit Sub
        ' After 条件_Set, g年月1 is always the first of the month. For example, 年月1 "2023/04" becomes
        ' 2023/04/01 and is passed as "2023/04/01"; the / in the pattern is the current culture's
        ' date separator.
        Dim s開始月 As String = pm.g年月1.ToString("yyyy/MM/dd")
        ' 大区分 is read from the text box, which 条件_Set has only checked as numeric, whereas 中区分 and
        ' 区分 are read back from pm, where 条件_Set stored them as integers.
        Dim i大区分 As Integer = CInt(大区分.Text)
        Dim i中区分 As Integer = pm.gikbn2
        Dim i区分 As Integer = pm.gikbn1

        Dim sm As New ClsSumm
        Try
            ' The codes and dates are assigned after Open, and each creation or update routine
            ' then reads them from sm.
            sm.Open()
            sm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            sm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            sm.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            sm.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
            sm.gdiv = gdiv

            ' Creation routines take 大区分, 中区分 and the start month (and some also take 区分); update
            ' routines take only 中区分; deletion routines take just a work table name.
            Select Case 処理名
                Case "事N作成" : sm.事N作成(i大区分, i中区分, s開始月, i区分)
                Case "事N作成減免" : sm.事N作成減免(i大区分, i中区分, s開始月)
                Case "事N作成訪" : sm.事N作成訪(i大区分, i中区分, s開始月, i区分)
                Case "事V14作成" : sm.事V14作成(i大区分, i中区分, s開始月)
                Case "事V15作成" : sm.事V15作成(i大区分, i中区分, s開始月)
                Case "事N301更新" : sm.事N301更新(i中区分)
                Case "事N302更新" : sm.事N302更新(i中区分)
                Case "事N303更新" : sm.事N303更新(i中区分)
                Case "事N304更新" : sm.事N304更新(i中区分)
                Case "事N305更新" : sm.事N305更新(i中区分)
                Case "事N306更新" : sm.事N306更新(i中区分)
                Case "事N307更新" : sm.事N307更新(i中区分)
                Case "事N308更新" : sm.事N308更新(i中区分)
                Case "事N309更新" : sm.事N309更新(i中区分)
                Case "事N310更新" : sm.事N310更新(i中区分)
                Case "事N311更新" : sm.事N311更新(i中区分)
                Case "事N313更新" : sm.事N313更新(i中区分)
                Case "事N315更新" : sm.事N315更新(i中区分)
                Case "事N316更新" : sm.事N316更新(i中区分)
                Case "事N318更新" : sm.事N318更新(i中区分)
                Case "事N319更新" : sm.事N319更新(i中区分)
                Case "事V401更新" : sm.事V401更新(i中区分)
                Case "事V402更新" : sm.事V402更新(i中区分)
                Case "事V403更新" : sm.事V403更新(i中区分)
                Case "事V404更新" : sm.事V404更新(i中区分)
                Case "事V405更新" : sm.事V405更新(i中区分)
                Case "事V406更新" : sm.事V406更新(i中区分)
                Case "事V407更新" : sm.事V407更新(i中区分)
                Case "事V408更新" : sm.事V408更新(i中区分)
                Case "事V409更新" : sm.事V409更新(i中区分)
                Case "事V410更新" : sm.事V410更新(i中区分)
                Case "事V411更新" : sm.事V411更新(i中区分)
                Case "事V412更新" : sm.事V412更新(i中区分)
                Case "事V413更新" : sm.事V413更新(i中区分)
                Case "事V414更新" : sm.事V414更新(i中区分)
                Case "事V416更新" : sm.事V416更新(i中区分)
                Case "事V417更新" : sm.事V417更新(i中区分)
                Case "V一覧削除" : sm.WORK削除("V一覧表")
                Case "N一覧削除" : sm.WORK削除("N一覧表")
                Case "X1一覧削除" : sm.WORK削除("X1一覧表")
                Case "X3一覧削除" : sm.WORK削除("X3一覧表")
            End Select
            sm.Close()

            ' The log records the button ID, the three divisions and the raw 年月1 text, which gives
            ' the exact inputs of each run.
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "更新", 処理名 & "　大区分" & i大区分 & "　中区分" & i中区分 & "　" & 年月1.Text & "　区分" & i区分, "")
            MSG1.Text = 処理名 & "が終了しました。"

        Catch ex As Exception
            ' On failure, the button ID is logged as the process name and the message is shown;
            ' MSG1 stays empty because it was cleared above.
            cm.LogWrite("USER=" & guserid & " TDMENU_" & 処理名 & "  " & ex.Source & ":" & ex.Message)
            JMsgBox(処理名, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' 押されたボタンの名の印刷（事V印刷4.aspx など）を別窓に開きます。印刷は、作成・更新と同じく画面の中区分と区分をセッションの Param に入れてから、それで行を選びます。
    ''' </summary>
    Protected Sub 印刷_Click(sender As Object, e As EventArgs) Handles 事V印刷4.Click, 事N印刷01.Click, 事N印刷減免.Click
        ' If validation fails, no window opens, and the session Param keeps its previous values.
        If 条件_Set() = False Then Exit Sub
        ' The button ID gives both the page and the window name. For example, 事N印刷01 opens
        ' 事N印刷01.aspx in a window named 事N印刷01, so pressing it again reloads that same window
        ' instead of opening another.
        Window_Open(CType(sender, Button).ID & ".aspx", CType(sender, Button).ID)
    End Sub

    ''' <summary>
    ''' 画面の開始年月（1 日）と大区分・中区分・区分を確かめ、セッションの Param（g年月1・gikbn1・gikbn2）に入れます。誤りは条件エラーを出して False を返します。
    ''' </summary>
    Private Function 条件_Set() As Boolean
        ' The day is appended before the check, so "2023/4" is accepted as 2023/4/01, while
        ' "2023/13" or an empty box is rejected.
        If IsDate(年月1.Text & "/01") = False Then
            JMsgBox("条件エラー", "開始年月が正しくありません。")
            Return False
        End If
        ' Or evaluates every test, and any one non-numeric box rejects all three.
        If IsNumeric(大区分.Text) = False Or IsNumeric(中区分.Text) = False Or IsNumeric(区分.Text) = False Then
            JMsgBox("条件エラー", "大区分・中区分・区分が正しくありません。")
            Return False
        End If

        ' The same text that passed IsDate is converted here, so g年月1 is always day 1.
        pm.g年月1 = CDate(年月1.Text & "/01")
        ' CInt rounds a decimal entry that IsNumeric accepted, so "1.5" is stored as 2.
        pm.gikbn1 = CInt(区分.Text)
        pm.gikbn2 = CInt(中区分.Text)
        ' Storing pm back into the session is what lets the print pages and later postbacks see
        ' these values.
        Session("Param") = pm
        Return True
    End Function

    Protected Sub 戻る_Click(sender As Object, e As EventArgs) Handles 戻る.Click
        ' False lets the request finish without throwing ThreadAbortException.
        Response.Redirect("TMENU.aspx", False)
    End Sub

    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")
        ' The fixed features string opens a resizable, scrollable window of 900 by 750 at the
        ' top-left corner.
        ScriptManager.RegisterStartupScript(Me, Me.GetType(), "", String.Format("window.open('{0}','{1}','{2}');", pName, pTitle, "scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750"), True)
    End Sub

    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)

        ' CR, LF and both quote marks are removed so the message fits inside the single-quoted
        ' JavaScript alert string.
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        ' The title is used as the script key, so alerts with different titles each appear, while
        ' a repeated title in one request is registered only once.
        ScriptManager.RegisterStartupScript(Page, Page.GetType, pMsg1, "alert('" & pMsg1 & "\n" & pMsg2 & "');", True)

    End Sub

End Class
End Namespace
