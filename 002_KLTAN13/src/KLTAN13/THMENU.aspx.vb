' Serves a deletion screen that removes one prefecture's and one insurer's rows from a chosen set
' of monthly and yearly report tables over a month range and/or a fiscal-year range, then resets
' the matching status rows. Page_Load restores the prefecture, insurer, month and year from the
' session Param structure. On first display it fills the read-only header and the default ranges,
' and on every request it rebuilds which of the three checkbox groups is enabled from the 処理1–処理3
' selection. The checkbox handlers and the select-all and clear-all buttons keep the delete button
' enabled only while some table is ticked. 削除_Click validates the ranges with 日付チェック, normalises
' them with 日付文字列, and runs every delete, log entry and status update inside one transaction.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports KLTAN13.TanClass

Namespace KLTAN13 
Public Class THMENU
    Inherits System.Web.UI.Page

    '共通クラス
    Dim guserid As String
    ''' <summary>
    ''' Refilled from the session Param structure on every load. The prefecture and insurer numbers
    ''' held here scope every DELETE and the status UPDATE in 削除_Click.
    ''' </summary>
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    Dim gﾈﾝｹﾞﾂ As Date
    Dim gﾈﾝﾄﾞ As Date
    Dim gdiv As Integer
    Dim gklpara As String = ""
    '*****************
    '***  会計引継  ***
    '*****************

    Dim gken As String = ""
    Dim ggap As String = ""
    Dim gopt1 As String = ""

    '共通情報
    Dim gmenu As String
    ''' <summary>
    ''' Menu and category values carried through the session Param structure; Page_Load copies them
    ''' fresh on each request because the page object is rebuilt per request.
    ''' </summary>
    Dim gmenu1 As String
    Dim gmenu2 As String
    Dim gmenu3 As String
    Dim gikbn1 As Integer
    Dim gikbn2 As Integer
    Dim gikbn3 As Integer
    Dim gskbn1 As String
    Dim gskbn2 As String
    Dim gskbn3 As String
    '保存情報
    Dim gchkkey As String
    Dim gupdchk(8) As String

    Dim cm As New ClsCommon
    ''' <summary>
    ''' Replaced by the session's Param_Struct in Page_Load; the New instance only stands until that
    ''' assignment.
    ''' </summary>
    Dim pm As ClsCommon.Param_Struct = New ClsCommon.Param_Struct
    Dim mae As New ClsMae
    Dim tan As New TanClass
    Dim kou As New ClsKousin

    ''' <summary>
    ''' Runs on every request, including postbacks, so the fields are refilled from the session each
    ''' time, and checkbox enablement is rebuilt before any click or CheckedChanged handler of the
    ''' same postback runs.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            'セッションスタート
            If Session("Param") Is Nothing Then
                ' Redirect with its default ending of the response raises ThreadAbortException,
                ' which the first Catch below swallows so a session timeout is not logged as an
                ' error.
                Response.Redirect("../KLKYO/login.aspx?mode=timeout")
            Else
                pm = Session("Param")
            End If
            gklpara = pm.gklpara
            'パラメータのユーザーＩＤをグローバルへセット
            guserid = pm.guserid                        'ユーザーＩＤ
            ' These two numbers become the TCD and HCD conditions in every statement 削除_Click
            ' sends.
            gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ          '都道府県Ｎｏ
            gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ              '保険者Ｎｏ
            ' The session month and year seed both the header display and the default range boxes
            ' below.
            gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ                          '月度
            gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ                            '年度
            gdiv = pm.gdiv                              'システムdiv
            '******************
            '***  会計引継    ***
            '******************
            gken = pm.gken
            ggap = pm.ggap
            '******************
            gmenu = pm.gmenu
            gmenu1 = pm.gmenu1
            gmenu2 = pm.gmenu2
            gmenu3 = pm.gmenu3

            gikbn1 = pm.gikbn1
            gikbn2 = pm.gikbn2
            gikbn3 = pm.gikbn3
            gskbn1 = pm.gskbn1
            gskbn2 = pm.gskbn2
            gskbn3 = pm.gskbn3

            '**********************************************************
            If IsPostBack = False Then
                'テキストボックスの初期設定
                NENDO.ReadOnly = True
                TUKI.ReadOnly = True
                TCD.ReadOnly = True
                TNM.ReadOnly = True
                HCD.ReadOnly = True
                HNM.ReadOnly = True

                ' GetWareki receives the date as an eight-digit yyyyMMdd string. 年度 is appended
                ' for the year box, and the month box gets 年 plus the unpadded month number with
                ' 月.
                NENDO.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) + "年度"
                TUKI.Text = cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) + "年" + gﾈﾝｹﾞﾂ.ToString("M月")
                TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
                ' Name lookups build their condition from the zero-padded code text, e.g. insurer
                ' number 7 is shown as 007 and the condition reads HCD = 007.
                TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " + TCD.Text, "")
                HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
                HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " + TCD.Text + " And HCD = " + HCD.Text, "")

                ' Both ends of each range default to the session's month and year, so an untouched
                ' form targets exactly one month and one fiscal year; yyyy/MM is the form 日付チェック
                ' expects before appending /01.
                SYM.Text = gﾈﾝｹﾞﾂ.ToString("yyyy/MM")
                EYM.Text = gﾈﾝｹﾞﾂ.ToString("yyyy/MM")
                SYY.Text = gﾈﾝﾄﾞ.ToString("yyyy")
                EYY.Text = gﾈﾝﾄﾞ.ToString("yyyy")

                ' Selecting the whole value on focus lets the user overtype a default range value
                ' in one keystroke sequence.
                SYM.Attributes.Add("onfocus", "this.select();")
                EYM.Attributes.Add("onfocus", "this.select();")
                SYY.Attributes.Add("onfocus", "this.select();")
                EYY.Attributes.Add("onfocus", "this.select();")

                SYM.Focus()
            End If
            ' Runs on postbacks too: all groups are disabled first and then the group for the
            ' current 処理 selection is re-enabled, so enablement is recalculated on each request.
            Prs_ボタンCtrl()

        Catch ex As System.Threading.ThreadAbortException
            ' 何もしない

        Catch ex As Exception
            ' Error path: the client address and browser are logged with the user, falling back to
            ' Session USERID when guserid is still empty, e.g. when the failure happened before
            ' the Param values were copied.
            Dim ipaddress As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim browser As String = Request.Browser.Browser + Request.Browser.Version
            Dim userid As String = guserid
            If userid = "" Then
                If Session("USERID") IsNot Nothing Then userid = Session("USERID")
            End If
            cm.LogWrite("USERIP=" + ipaddress + " BROWSER=" + browser + " USER=" + userid + " THMENU_Page_Load  " + ex.Source + ":" + ex.Message)
            ' The same message is shown in the browser; the method name doubles as the alert title
            ' and script key.
            JMsgBox("THMENU_Page_Load", ex.Message)
        Finally
        End Try
    End Sub

    ' チェックボックスコントロール（使用可とする)
    Private Sub Prs_ボタンCtrlOn()
        ' チェックボックスコントロール（使用可とする)
        For i As Integer = 1 To 8
            ' Groups 1 and 2 have eight boxes each (CHK101–CHK108, CHK201–CHK208) and group 3 only
            ' five (CHK301–CHK305), hence the i <= 5 guard; IDs are built from a two-digit suffix,
            ' so a box missing from the page makes DirectCast return Nothing and the next line
            ' throw.
            Dim Obj101 As CheckBox = DirectCast(Page.FindControl("CHK1" & i.ToString("00")), CheckBox)
            Obj101.Enabled = True
            Obj101.ForeColor = System.Drawing.Color.Black
            '--------------------------------------------
            Dim Obj102 As CheckBox = DirectCast(Page.FindControl("CHK2" & i.ToString("00")), CheckBox)
            Obj102.Enabled = True
            Obj102.ForeColor = System.Drawing.Color.Black
            '--------------------------------------------
            If i <= 5 Then
                Dim Obj103 As CheckBox = DirectCast(Page.FindControl("CHK3" & i.ToString("00")), CheckBox)
                Obj103.Enabled = True
                Obj103.ForeColor = System.Drawing.Color.Black
            End If
        Next

        削除.Enabled = True
        削除.ForeColor = System.Drawing.Color.Red
    End Sub

    ' チェックボックスコントロール（使用不可とする)
    Private Sub Prs_ボタンCtrlOff()
        ' チェックボックスコントロール（使用不可とする)
        For i As Integer = 1 To 8
            ' Disabled boxes are greyed, and the delete button goes grey with them;
            ' SetDelButtonStatus later turns it back on only if some box is ticked.
            Dim Obj101 As CheckBox = DirectCast(Page.FindControl("CHK1" & i.ToString("00")), CheckBox)
            Obj101.Enabled = False
            Obj101.ForeColor = System.Drawing.Color.Gray
            '--------------------------------------------
            Dim Obj102 As CheckBox = DirectCast(Page.FindControl("CHK2" & i.ToString("00")), CheckBox)
            Obj102.Enabled = False
            Obj102.ForeColor = System.Drawing.Color.Gray
            '--------------------------------------------
            If i <= 5 Then
                Dim Obj103 As CheckBox = DirectCast(Page.FindControl("CHK3" & i.ToString("00")), CheckBox)
                Obj103.Enabled = False
                Obj103.ForeColor = System.Drawing.Color.Gray
            End If
        Next

        削除.Enabled = False
        削除.ForeColor = System.Drawing.Color.Gray
    End Sub

    ''' <summary>
    ''' Order matters: everything is switched off first, so after Prs_ClientCtrl only the groups
    ''' matching checked 処理 options are enabled, and none when no option is checked.
    ''' </summary>
    Private Sub Prs_ボタンCtrl()
        'ボタン初期制御
        Prs_ボタンCtrlOff()
        Prs_ClientCtrl()
    End Sub

    ''' <summary>
    ''' For each checked 処理 option its own group is enabled and the boxes of the other groups are
    ''' unticked, so ticks left in a disabled group do not reach 削除_Click. Example: switching from
    ''' 処理1 to 処理2 enables CHK201–CHK208 and clears CHK101–CHK108 and CHK301–CHK305.
    ''' </summary>
    Private Sub Prs_ClientCtrl()
        削除.OnClientClick = ""

        ' 処理１がチェックされていたら、処理対象の表を選択可能とする
        If 処理1.Checked = True Then
            For i As Integer = 1 To 8
                Dim Obj101 As CheckBox = DirectCast(Page.FindControl("CHK1" & i.ToString("00")), CheckBox)
                Obj101.Enabled = True
                Obj101.ForeColor = System.Drawing.Color.Black
                '--------------------------------------------
                Dim Obj102 As CheckBox = DirectCast(Page.FindControl("CHK2" & i.ToString("00")), CheckBox)
                Obj102.Checked = False
                '--------------------------------------------
                If i <= 5 Then
                    Dim Obj103 As CheckBox = DirectCast(Page.FindControl("CHK3" & i.ToString("00")), CheckBox)
                    Obj103.Checked = False
                End If
            Next
        End If

        ' 処理２がチェックされていたら、処理対象の表を選択可能とする
        If 処理2.Checked = True Then
            For i As Integer = 1 To 8
                Dim Obj101 As CheckBox = DirectCast(Page.FindControl("CHK2" & i.ToString("00")), CheckBox)
                Obj101.Enabled = True
                Obj101.ForeColor = System.Drawing.Color.Black
                '--------------------------------------------
                Dim Obj102 As CheckBox = DirectCast(Page.FindControl("CHK1" & i.ToString("00")), CheckBox)
                Obj102.Checked = False
                '--------------------------------------------
                If i <= 5 Then
                    Dim Obj103 As CheckBox = DirectCast(Page.FindControl("CHK3" & i.ToString("00")), CheckBox)
                    Obj103.Checked = False
                End If
            Next
        End If

        ' 処理３がチェックされていたら、処理対象の表を選択可能とする
        If 処理3.Checked = True Then
            ' Group 3 has only five boxes, so enabling is limited to i <= 5, while unticking
            ' groups 1 and 2 runs over all eight.
            For i As Integer = 1 To 8
                If i <= 5 Then
                    Dim Obj101 As CheckBox = DirectCast(Page.FindControl("CHK3" & i.ToString("00")), CheckBox)
                    Obj101.Enabled = True
                    Obj101.ForeColor = System.Drawing.Color.Black
                End If
                Dim Obj102 As CheckBox = DirectCast(Page.FindControl("CHK1" & i.ToString("00")), CheckBox)
                Obj102.Checked = False
                '--------------------------------------------
                Dim Obj103 As CheckBox = DirectCast(Page.FindControl("CHK2" & i.ToString("00")), CheckBox)
                Obj103.Checked = False
            Next
        End If

        ' チェックされている表があれば、[削除]ボタンを使用可能とする
        SetDelButtonStatus()


        ' 削除ボタン押下時は削除前確認処理を行う
        削除.OnClientClick = "return confirm('選択されているデータの削除を行います。よろしいですか？')"
    End Sub

    ' 表が一つでもチェックされている場合のみ、[削除]ボタンを使用可能とする
    Private Sub SEL_CheckedChanged(sender As Object, e As EventArgs) Handles CHK101.CheckedChanged, CHK102.CheckedChanged, CHK103.CheckedChanged, CHK104.CheckedChanged, CHK105.CheckedChanged, CHK106.CheckedChanged, CHK107.CheckedChanged, CHK108.CheckedChanged, CHK201.CheckedChanged, CHK202.CheckedChanged, CHK203.CheckedChanged, CHK204.CheckedChanged, CHK205.CheckedChanged, CHK206.CheckedChanged, CHK207.CheckedChanged, CHK208.CheckedChanged, CHK301.CheckedChanged, CHK302.CheckedChanged, CHK303.CheckedChanged, CHK304.CheckedChanged, CHK305.CheckedChanged
        ' Shared handler for all twenty-one table boxes; it re-evaluates the delete button after
        ' any tick or untick.
        SetDelButtonStatus()
    End Sub
    ' 表が一つでもチェックされている場合のみ、[削除]ボタンを使用可能とする
    Private Sub SetDelButtonStatus()
        Dim i As Integer
        ' f turns True at the first ticked box in any group. Exit For leaves only that group's
        ' loop, and the later loops can only set f True again, never back to False. Example: with
        ' only CHK203 ticked, the first loop finds nothing, the second stops at i = 3, the third
        ' finds nothing, and f stays True.
        Dim f As Boolean = False

        For i = 1 To 8
            If DirectCast(Page.FindControl("CHK1" & i.ToString("00")), CheckBox).Checked = True Then
                f = True
                Exit For
            End If
        Next

        For i = 1 To 8
            If DirectCast(Page.FindControl("CHK2" & i.ToString("00")), CheckBox).Checked = True Then
                f = True
                Exit For
            End If
        Next

        For i = 1 To 5
            If DirectCast(Page.FindControl("CHK3" & i.ToString("00")), CheckBox).Checked = True Then
                f = True
                Exit For
            End If
        Next

        If f = True Then
            削除.Enabled = True
            削除.ForeColor = System.Drawing.Color.Red
        Else
            削除.Enabled = False
            削除.ForeColor = System.Drawing.Color.Gray
        End If
    End Sub

    ''' <summary>
    ''' The month range is checked when 処理1 or 処理2 is selected, and the year range when 処理2 or 処理3
    ''' is, so 処理2 needs both. The first failing check shows an alert, focuses its box and returns
    ''' False; True is returned only after every applicable check passes.
    ''' </summary>
    Private Function 日付チェック() As Boolean
        If 処理1.Checked = True Or 処理2.Checked Then
            If SYM.Text = "" Then
                JMsgBox("条件エラー", "開始年月が未入力です。")
                SYM.Focus()
                日付チェック = False
                Exit Function
            End If
            If EYM.Text = "" Then
                JMsgBox("条件エラー", "終了年月が未入力です。")
                EYM.Focus()
                日付チェック = False
                Exit Function
            End If
            ' A month entry is accepted only if appending /01 yields a parseable date, e.g. YYYY/4
            ' becomes YYYY/4/01.
            If IsDate(SYM.Text & "/01") = False Then
                JMsgBox("条件エラー", "開始年月が正しくありません。")
                SYM.Focus()
                日付チェック = False
                Exit Function
            End If
            If IsDate(EYM.Text & "/01") = False Then
                JMsgBox("条件エラー", "終了年月が正しくありません。")
                EYM.Focus()
                日付チェック = False
                Exit Function
            End If
            ' Both ends are normalised to zero-padded yyyy/MM/dd before comparing, so text order
            ' matches date order whatever the month's digit count.
            If 日付文字列(Trim(SYM.Text) & "/01") > 日付文字列(Trim(EYM.Text) & "/01") Then
                JMsgBox("条件エラー", "処理年月の範囲に誤りがあります。")
                SYM.Focus()
                日付チェック = False
                Exit Function
            End If
        End If
        If 処理2.Checked = True Or 処理3.Checked Then
            If SYY.Text = "" Then
                JMsgBox("条件エラー", "開始年度が未入力です。")
                SYY.Focus()
                日付チェック = False
                Exit Function
            End If
            If EYY.Text = "" Then
                JMsgBox("条件エラー", "終了年度が未入力です。")
                EYY.Focus()
                日付チェック = False
                Exit Function
            End If
            ' A year entry is accepted if YYYY/01/01 parses; the start year must not follow the
            ' end year, compared on the entered text with /01/01 appended.
            If IsDate(SYY.Text & "/01/01") = False Then
                JMsgBox("条件エラー", "開始年度が正しくありません。")
                SYY.Focus()
                日付チェック = False
                Exit Function
            End If
            If IsDate(EYY.Text & "/01/01") = False Then
                JMsgBox("条件エラー", "終了年度が正しくありません。")
                EYY.Focus()
                日付チェック = False
                Exit Function
            End If
            If SYY.Text & "/01/01" > EYY.Text & "/01/01" Then
                JMsgBox("条件エラー", "処理年度の範囲に誤りがあります。")
                SYY.Focus()
                日付チェック = False
                Exit Function
            End If
        End If
        日付チェック = True
    End Function


    ''' <summary>
    ''' The confirm dialog set in Prs_ClientCtrl runs in the browser before this postback. If
    ''' validation fails, the method returns before any database work.
    ''' </summary>
    Protected Sub 削除_Click(sender As Object, e As EventArgs) Handles 削除.Click
        Dim cn As New OdbcDbIf
        Dim gn As New LanvotroClass

        Dim sqlst As String = ""
        Dim skin As String
        Dim ekin As String
        Dim snendo As String
        Dim enendo As String

        If 日付チェック() = False Then
            Exit Sub
        End If
        ' All four bounds are always normalised, even ranges 日付チェック skipped; an unparsable one
        ' becomes an empty string. Example: YYYY/4 becomes YYYY/04/01 and a year entry YYYY
        ' becomes YYYY/01/01, so BETWEEN compares zero-padded yyyy/MM/dd strings.
        skin = 日付文字列(Trim(SYM.Text) + "/01")
        ekin = 日付文字列(Trim(EYM.Text) + "/01")
        snendo = 日付文字列(Trim(SYY.Text) + "/01/01")
        enendo = 日付文字列(Trim(EYY.Text) + "/01/01")

        Try
            ' Uses the connection name kokuho. Every delete, every Log_Put call and the final
            ' status update come after BeginTransaction, so the Catch rolls them back together on
            ' any exception.
            cn.Connect("kokuho") 'DB接続
            cn.BeginTransaction()

            ''''''''''''''''''''
            ' チェックされたテーブルの当該保険者のデータを削除
            ' 削除したテーブルは、東単状況Fの当該データをクリア
            ''''''''''''''''''''
            '**************************
            '***  地単月報の削除処理  ***
            '**************************
            If CHK101.Checked = True Then
                'Ｖ－１
                sqlst = ""
                ' Each ticked table gets a DELETE limited to the session's TCD and HCD and to the
                ' month range on TUKI, with BETWEEN including both end months; V-1 clears two
                ' tables in one batch joined by semicolons.
                sqlst += " delete from V01_01 As tb1"
                sqlst += " where tb1.TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.TUKI between '" & skin & "' and '" & ekin & "'"
                sqlst += ";"
                sqlst += " delete from V01_05 as tb1"
                sqlst += " where tb1.TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.TUKI between '" & skin & "' and '" & ekin & "'"
                sqlst += ";"
                cn.ExecuteSql5(sqlst, -1)
                ' Log_Put receives the open connection, the user, the range and the insurer name
                ' shown in HNM; month-based tables log skin and ekin.
                Call cm.Log_Put(cn, guserid, skin, ekin, HNM.Text, "地単月報基礎", "削除処理　Ｖ表No.1", "")
            End If
            If CHK102.Checked = True Then
                'Ｖ－２
                sqlst = ""
                sqlst += " delete from V02_01 As tb1"
                sqlst += " where tb1.TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.TUKI between '" & skin & "' and '" & ekin & "'"
                sqlst += ";"
                cn.ExecuteSql5(sqlst, -1)
                Call cm.Log_Put(cn, guserid, skin, ekin, HNM.Text, "地単月報基礎", "削除処理　Ｖ表No.2", "")
            End If
            If CHK103.Checked = True Then
                'Ｖ－３
                sqlst = ""
                sqlst += " delete from V03_01 As tb1"
                sqlst += " where tb1.TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.TUKI between '" & skin & "' and '" & ekin & "'"
                sqlst += ";"
                cn.ExecuteSql5(sqlst, -1)
                Call cm.Log_Put(cn, guserid, skin, ekin, HNM.Text, "地単月報基礎", "削除処理　Ｖ表No.3", "")
            End If
            If CHK104.Checked = True Then
                'Ｖ－４
                sqlst = ""
                sqlst += " delete from V04_01 As tb1"
                sqlst += " where tb1.TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.TUKI between '" & skin & "' and '" & ekin & "'"
                sqlst += ";"
                ' The V-4 batch clears V04_01 and V04_02 under identical conditions.
                sqlst += " delete from V04_02 As tb1"
                sqlst += " where tb1.TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.TUKI between '" & skin & "' and '" & ekin & "'"
                sqlst += ";"
                cn.ExecuteSql5(sqlst, -1)
                Call cm.Log_Put(cn, guserid, skin, ekin, HNM.Text, "地単月報基礎", "削除処理　Ｖ表No.4", "")
            End If
            If CHK105.Checked = True Then
                'Ｎ－１
                sqlst = ""
                sqlst += " delete from N01_01 As tb1"
                sqlst += " where tb1.TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.TUKI between '" & skin & "' and '" & ekin & "'"
                sqlst += ";"
                ' N-1 and N-4 also pair a base table with a second table and send both statements
                ' in one call.
                sqlst += " delete from N01_05 as tb1"
                sqlst += " where tb1.TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.TUKI between '" & skin & "' and '" & ekin & "'"
                sqlst += ";"
                cn.ExecuteSql5(sqlst, -1)
                Call cm.Log_Put(cn, guserid, skin, ekin, HNM.Text, "地単月報基礎", "削除処理　Ｎ表No.1", "")
            End If
            If CHK106.Checked = True Then
                'Ｎ－２
                sqlst = ""
                sqlst += " delete from N02_01 As tb1"
                sqlst += " where tb1.TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.TUKI between '" & skin & "' and '" & ekin & "'"
                sqlst += ";"
                cn.ExecuteSql5(sqlst, -1)
                Call cm.Log_Put(cn, guserid, skin, ekin, HNM.Text, "地単月報基礎", "削除処理　Ｎ表No.2", "")
            End If
            If CHK107.Checked = True Then
                'Ｎ－３
                sqlst = ""
                sqlst += " delete from N03_01 As tb1"
                sqlst += " where tb1.TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.TUKI between '" & skin & "' and '" & ekin & "'"
                sqlst += ";"
                cn.ExecuteSql5(sqlst, -1)
                Call cm.Log_Put(cn, guserid, skin, ekin, HNM.Text, "地単月報基礎", "削除処理　Ｎ表No.3", "")
            End If
            If CHK108.Checked = True Then
                'Ｎ－４
                sqlst = ""
                sqlst += " delete from N04_01 As tb1"
                sqlst += " where tb1.TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.TUKI between '" & skin & "' and '" & ekin & "'"
                sqlst += ";"
                sqlst += " delete from N04_05 As tb1"
                sqlst += " where tb1.TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.TUKI between '" & skin & "' and '" & ekin & "'"
                sqlst += ";"
                cn.ExecuteSql5(sqlst, -1)
                Call cm.Log_Put(cn, guserid, skin, ekin, HNM.Text, "地単月報基礎", "削除処理　Ｎ表No.4", "")
            End If

            ' Within group 2, 別表V, 入所老人 and the three KB tables are filtered on the fiscal-year
            ' range (NENDO) as well as the month range (TUKI); 別表N, 別表U, CC_01, FC_01 and FC_02
            ' filter on TUKI only.
            If CHK201.Checked = True Then
                'Ｖ表
                sqlst = ""
                sqlst += " delete from 別表V As tb1"
                sqlst += " where tb1.TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.NENDO between '" & snendo & "' and '" & enendo & "'"
                sqlst += "   and tb1.TUKI between '" & skin & "' and '" & ekin & "'"
                sqlst += ";"
                cn.ExecuteSql5(sqlst, -1)
                Call cm.Log_Put(cn, guserid, skin, ekin, HNM.Text, "地単月報", "削除処理　別表Ｖ表", "")
            End If
            If CHK202.Checked = True Then
                'Ｎ表
                sqlst = ""
                sqlst += " delete from 別表N As tb1"
                sqlst += " where tb1.TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.TUKI between '" & skin & "' and '" & ekin & "'"
                sqlst += ";"
                cn.ExecuteSql5(sqlst, -1)
                Call cm.Log_Put(cn, guserid, skin, ekin, HNM.Text, "地単月報", "削除処理　別表Ｎ表", "")
            End If
            If CHK203.Checked = True Then
                'Ｕ表
                sqlst = ""
                sqlst += " delete from 別表U As tb1"
                sqlst += " where tb1.TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.TUKI between '" & skin & "' and '" & ekin & "'"
                sqlst += ";"
                cn.ExecuteSql5(sqlst, -1)
                Call cm.Log_Put(cn, guserid, skin, ekin, HNM.Text, "地単月報", "削除処理　別表Ｕ表", "")
            End If
            If CHK204.Checked = True Then
                'Ｍ表
                sqlst = ""
                sqlst += " delete from 入所老人 As tb1"
                sqlst += " where tb1.TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.NENDO between '" & snendo & "' and '" & enendo & "'"
                sqlst += "   and tb1.TUKI between '" & skin & "' and '" & ekin & "'"
                sqlst += ";"
                cn.ExecuteSql5(sqlst, -1)
                Call cm.Log_Put(cn, guserid, skin, ekin, HNM.Text, "地単月報", "削除処理　入所老人", "")
            End If
            If CHK205.Checked = True Then
                'Ｋ表
                sqlst = ""
                ' One checkbox clears KB_01, KB_02 and KB_03 in one batch, all with the same
                ' prefecture, insurer, year and month conditions.
                sqlst += " delete from KB_01 As tb1"
                sqlst += " where tb1.TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.NENDO between '" & snendo & "' and '" & enendo & "'"
                sqlst += "   and tb1.TUKI between '" & skin & "' and '" & ekin & "'"
                sqlst += ";"
                sqlst += " delete from KB_02 As tb1"
                sqlst += " where tb1.TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.NENDO between '" & snendo & "' and '" & enendo & "'"
                sqlst += "   and tb1.TUKI between '" & skin & "' and '" & ekin & "'"
                sqlst += ";"
                sqlst += " delete from KB_03 As tb1"
                sqlst += " where tb1.TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.NENDO between '" & snendo & "' and '" & enendo & "'"
                sqlst += "   and tb1.TUKI between '" & skin & "' and '" & ekin & "'"
                sqlst += ";"
                cn.ExecuteSql5(sqlst, -1)
                Call cm.Log_Put(cn, guserid, skin, ekin, HNM.Text, "地単月報", "削除処理　経理別表", "")
            End If
            If CHK206.Checked = True Then
                'Ｃ表
                sqlst = ""
                sqlst += " delete from CC_01 As tb1"
                sqlst += " where tb1.TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.TUKI between '" & skin & "' and '" & ekin & "'"
                sqlst += ";"
                cn.ExecuteSql5(sqlst, -1)
                Call cm.Log_Put(cn, guserid, skin, ekin, HNM.Text, "地単月報", "削除処理　Ｃ表", "")
            End If
            If CHK207.Checked = True Then
                'Ｆ本人表
                sqlst = ""
                sqlst += " delete from FC_01 As tb1"
                sqlst += " where tb1.TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.TUKI between '" & skin & "' and '" & ekin & "'"
                sqlst += ";"
                cn.ExecuteSql5(sqlst, -1)
                Call cm.Log_Put(cn, guserid, skin, ekin, HNM.Text, "地単月報", "削除処理　Ｆ表本人", "")
            End If
            If CHK208.Checked = True Then
                'Ｆ家族表
                sqlst = ""
                sqlst += " delete from FC_02 As tb1"
                sqlst += " where tb1.TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.TUKI between '" & skin & "' and '" & ekin & "'"
                sqlst += ";"
                cn.ExecuteSql5(sqlst, -1)
                Call cm.Log_Put(cn, guserid, skin, ekin, HNM.Text, "地単月報", "削除処理　Ｆ表家族", "")
            End If

            '**************************
            '***  地単年報の削除処理  ***
            '**************************
            If CHK301.Checked = True Then
                'Ｖ表
                sqlst = ""
                ' Group 3 tables are yearly and filtered only by NENDO, so their log entries pass
                ' snendo and enendo instead of the month range.
                sqlst += " delete from 別表V年 As tb1"
                sqlst += " where tb1.TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.NENDO between '" & snendo & "' and '" & enendo & "'"
                sqlst += ";"
                cn.ExecuteSql5(sqlst, -1)
                Call cm.Log_Put(cn, guserid, snendo, enendo, HNM.Text, "地単年報", "削除処理　別表Ｖ表", "")
            End If
            If CHK302.Checked = True Then
                'Ｎ表
                sqlst = ""
                sqlst += " delete from 別表N年 As tb1"
                sqlst += " where tb1.TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.NENDO between '" & snendo & "' and '" & enendo & "'"
                sqlst += ";"
                cn.ExecuteSql5(sqlst, -1)
                Call cm.Log_Put(cn, guserid, snendo, enendo, HNM.Text, "地単年報", "削除処理　別表Ｎ表", "")
            End If
            If CHK303.Checked = True Then
                'Ｕ表
                sqlst = ""
                sqlst += " delete from 別表U年 As tb1"
                sqlst += " where tb1.TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.NENDO between '" & snendo & "' and '" & enendo & "'"
                sqlst += ";"
                cn.ExecuteSql5(sqlst, -1)
                Call cm.Log_Put(cn, guserid, snendo, enendo, HNM.Text, "地単年報", "削除処理　別表Ｕ表", "")
            End If
            If CHK304.Checked = True Then
                'Ｍ表
                sqlst = ""
                sqlst += " delete from 入所老人年 As tb1"
                sqlst += " where tb1.TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.NENDO between '" & snendo & "' and '" & enendo & "'"
                sqlst += ";"
                cn.ExecuteSql5(sqlst, -1)
                Call cm.Log_Put(cn, guserid, snendo, enendo, HNM.Text, "地単年報", "削除処理　入所老人", "")
            End If
            If CHK305.Checked = True Then
                'Ｍ表
                sqlst = ""
                sqlst += " delete from 別表M年 As tb1"
                sqlst += " where tb1.TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
                sqlst += "   and tb1.NENDO between '" & snendo & "' and '" & enendo & "'"
                sqlst += ";"
                cn.ExecuteSql5(sqlst, -1)
                Call cm.Log_Put(cn, guserid, snendo, enendo, HNM.Text, "地単年報", "削除処理　別表Ｍ表", "")
            End If

            '''''''''''''''''''''''''''''''''''''''
            ' 作成状況ファイルの当該データをクリア
            '''''''''''''''''''''''''''''''''''''''
            sqlst = ""
            ' After the deletes, status rows for the same prefecture and insurer are reset: 前処理F
            ' and 画面F to 1, the other six flags to 0, and the check and print date/time columns to
            ' Null. This update runs on every delete, whichever tables were ticked.
            sqlst += " update 東単状況F As tb1 set"
            sqlst += " 前処理F  = 1"
            sqlst += ",画面F    = 1"
            sqlst += ",更新F    = 0"
            sqlst += ",ﾁｪｯｸF    = 0"
            sqlst += ",印刷F    = 0"
            sqlst += ",集計F    = 0"
            sqlst += ",ＦＤF    = 0"
            sqlst += ",完了F    = 0"
            sqlst += ",ﾁｪｯｸ日付 = Null"
            sqlst += ",ﾁｪｯｸ時間 = Null"
            sqlst += ",印刷日付 = Null"
            sqlst += ",印刷時間 = Null"
            sqlst += " where tb1.TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            sqlst += "   and tb1.HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            ' The selected 処理 option chooses which status rows are reset: DIV 1 and DIV 2 rows are
            ' selected by the month range, DIV 3 rows by the fiscal-year range.
            If 処理1.Checked = True Then
                sqlst += "   and tb1.TUKI between '" & skin & "' and '" & ekin & "'"
                sqlst += "   and tb1.DIV  = 1"
            End If
            If 処理2.Checked = True Then
                sqlst += "   and tb1.TUKI between '" & skin & "' and '" & ekin & "'"
                sqlst += "   and tb1.DIV  = 2"
            End If
            If 処理3.Checked = True Then
                sqlst += "   and tb1.NENDO between '" & snendo & "' and '" & enendo & "'"
                sqlst += "   and tb1.DIV  = 3"
            End If
            sqlst += ";"
            cn.ExecuteSql5(sqlst, -1)

            ' Commit comes only after the status update succeeds, and the success alert is
            ' registered after commit.
            cn.CommitTransaction()

            JMsgBox("確認", "削除しました。")

        Catch ex As Exception
            ' A failure in any delete, log call or the update undoes the whole batch, and the
            ' exception message is shown instead of the success alert.
            cn.RollbackTransaction()
            JMsgBox("削除_Click", ex.Message)
        Finally
            ' Disconnect runs on both the success and the failure path.
            cn.Disconnect()
        End Try
    End Sub

    ''' <summary>
    ''' Enablement is recomputed first, so only boxes of the currently selected group get ticked;
    ''' disabled boxes keep their state.
    ''' </summary>
    Protected Sub 全選択_Click(sender As Object, e As EventArgs) Handles 全選択.Click
        Prs_ボタンCtrl()
        For i As Integer = 1 To 8
            If DirectCast(Page.FindControl("CHK1" & i.ToString("00")), CheckBox).Enabled = True Then
                DirectCast(Page.FindControl("CHK1" & i.ToString("00")), CheckBox).Checked = True
            End If
            If DirectCast(Page.FindControl("CHK2" & i.ToString("00")), CheckBox).Enabled = True Then
                DirectCast(Page.FindControl("CHK2" & i.ToString("00")), CheckBox).Checked = True
            End If
            If i <= 5 Then
                If DirectCast(Page.FindControl("CHK3" & i.ToString("00")), CheckBox).Enabled = True Then
                    DirectCast(Page.FindControl("CHK3" & i.ToString("00")), CheckBox).Checked = True
                End If
            End If

        Next

        ' チェックされている表があれば、[削除]ボタンを使用可能とする
        SetDelButtonStatus()
    End Sub

    ''' <summary>
    ''' Unticks all twenty-one boxes regardless of enablement, which leaves the delete button
    ''' disabled.
    ''' </summary>
    Protected Sub 全解除_Click(sender As Object, e As EventArgs) Handles 全解除.Click
        For i As Integer = 1 To 8
            DirectCast(Page.FindControl("CHK1" & i.ToString("00")), CheckBox).Checked = False
            DirectCast(Page.FindControl("CHK2" & i.ToString("00")), CheckBox).Checked = False
            If i <= 5 Then
                DirectCast(Page.FindControl("CHK3" & i.ToString("00")), CheckBox).Checked = False
            End If
        Next

        ' チェックされている表があれば、[削除]ボタンを使用可能とする
        SetDelButtonStatus()
    End Sub
    Protected Sub 終了_Click(sender As Object, e As EventArgs) Handles 終了.Click
        ' Passing False lets the response continue instead of ending it, so no
        ' ThreadAbortException is raised here.
        Response.Redirect("TMENU.aspx", False)
    End Sub

    ''' <summary>
    ''' Opens pName in a new browser window once the page loads, with a fixed 900×750 scrollable,
    ''' resizable frame; pTitle is the window name, so calls with the same title target the same
    ''' window.
    ''' </summary>
    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")
        Const pValidate As String = "scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750"
        ScriptManager.RegisterStartupScript(Page, Me.GetType(), "", "window.open('" & pName & "','" & pTitle & "','" & pValidate & "');", True)
    End Sub

    Private Function 日付文字列(ByVal pText As String) As String
        Dim d As Date
        ' Parses with the server's current culture and formats with the invariant culture, so the
        ' result always has slash separators and a zero-padded month and day; unparsable text
        ' returns an empty string.
        If Date.TryParse(pText, d) Then
            Return d.ToString("yyyy/MM/dd", System.Globalization.CultureInfo.InvariantCulture)
        End If
        Return ""
    End Function

    Private Sub JMsgBox(pMsg1 As String, pMsg2 As String)
        ' Carriage returns, line feeds and both quote characters are stripped because the message
        ' is embedded in a single-quoted JavaScript literal. The title is the script key, so a
        ' second alert with the same title in one request is not registered again.
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        ScriptManager.RegisterStartupScript(Page, Me.GetType(), pMsg1, "alert('" & pMsg1 & "\n" & pMsg2 & "');", True)
    End Sub


End Class
End Namespace
