Imports System
Imports System.Data.Odbc
Imports System.Web.UI
Imports System.Web.UI.WebControls
Namespace KLTAN13
''' <summary>
''' Menu page for one fiscal year (gﾈﾝﾄﾞ), prefecture (TCD) and insurer (HCD). It shows which of
''' five forms have data (有無) and how far the status row has progressed (状況). It then routes the
''' user to input screens, batch totals, batch checking or printing. Choices survive round trips
''' through Session("TNMENU"), and hand-offs to other pages go through Session("Param").
''' </summary>
Public Class TNMENU
    Inherits System.Web.UI.Page

    Private Structure MenuF
        Dim 処理F As Integer
        Dim 被保F As Integer
        Dim 複保F As Integer
        Dim 継続F As String
        Dim 再設F As Integer
        Dim 選択F() As Integer
    End Structure

    Dim guserid As String '         ''ユーザＩＤ
    ''' <summary>
    ''' Page-level copies of the Session("Param") values, refilled at the start of every request by
    ''' Page_Load and again by Prs_ParamSet. Changing pm without copying it back leaves these stale
    ''' for the rest of the request, and the form and print calls read these fields, not pm.
    ''' </summary>
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    Dim gﾈﾝｹﾞﾂ As Date '         ''年月度
    Dim gﾈﾝﾄﾞ As Date
    Dim gdiv As Integer
    Dim gklpara As String = ""
    Dim gken As String = ""
    Dim ggap As String = ""
    Dim gopt1 As String = ""
    '
    Dim gmenu As String
    Dim gmenu1 As String
    Dim gmenu2 As String
    Dim gmenu3 As String
    Dim gikbn1 As Integer
    Dim gikbn2 As Integer
    Dim gikbn3 As Integer
    Dim gskbn1 As String
    Dim gskbn2 As String
    Dim gskbn3 As String
    Dim gchkkey As String
    '
    Dim gupdchk(8) As String
    ''' <summary>
    ''' Per-form presence flags. Indexes 1 to 5 come from columns flg01 to flg05 and drive the
    ''' labels 有無V, 有無N, 有無U, 有無W and 有無M in that order; every other index stays 0. Prs_ボタンCtrl
    ''' enables a form button only when its flag is 1.
    ''' </summary>
    Dim g有無f1(99) As Integer
    ''' <summary>
    ''' Stage flags 1 to 5 set by Prs_状況Set. They are either all 0 or a run of 1s starting at index
    ''' 1; for example, a row with ﾁｪｯｸf = 1 gives 1,1,1,0,0. Index 3 gates the batch check and
    ''' index 4 picks the confirm wording.
    ''' </summary>
    Dim g状況f(10) As Integer
    Dim cm As New ClsCommon
    Dim pm As ClsCommon.Param_Struct = New ClsCommon.Param_Struct
    Dim mae As New ClsMae
    Dim tan As New TanClass
    Dim kou As New ClsKousing
    ''' <summary>
    ''' Saved menu state kept in Session("TNMENU"): the chosen 処理 (1–4), the chosen 被保 (1–5), 複保F
    ''' (set to 0 when first created and passed to the form and print routines), the one-shot
    ''' restore flag 再設F, and 選択F(1..5) mirroring SEL_001..SEL_005.
    ''' </summary>
    Dim Mn As ClsCommon.MenuF = New ClsCommon.MenuF
    ''' <summary>
    ''' Insurer-number ranges: the full range 1–887, split at 299/300 into two subranges. EdHcd全 is
    ''' the upper bound passed to every form and print routine called from this page.
    ''' </summary>
    Const StHcd全 As Integer = 1
    Const EdHcd全 As Integer = 887
    Const StHcd市 As Integer = 1
    Const EdHcd市 As Integer = 299
    Const StHcd組 As Integer = 300
    Const EdHcd組 As Integer = 887
    ''' <summary>
    ''' Print selection written by PriSelSet into Session("PriSel"); Sel(1..5) marks which of the
    ''' five forms are to be printed.
    ''' </summary>
    Dim Psel As ClsCommon.PriSel_Struct = New ClsCommon.PriSel_Struct
    ''' <summary>
    ''' Number of selectable forms. It ties together the checkboxes SEL_001..SEL_005, the arrays 選択F
    ''' and Sel, and the form indexes 1–5 used by PriSelSet and the form buttons.
    ''' </summary>
    Const 選択数 As Integer = 5

    ''' <summary>
    ''' Runs on every request before the choice-change and click handlers. It reloads the session
    ''' parameters and sets up the read-only header on first display. It then restores or creates
    ''' the saved menu state and recomputes 有無, 状況 and button states, so each handler starts from
    ''' current data.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            If Session("Param") Is Nothing Then
                ' With no Session("Param") the session is treated as expired.
                ' Response.Redirect(url) ends the response by raising a ThreadAbortException,
                ' which the first Catch swallows, so nothing after this line runs.
                Response.Redirect("../KLKYO/login.aspx?mode=timeout") 'timeout
            Else
                '        ''パラメラを変数に取り込む
                pm = CType(Session("Param"), ClsCommon.Param_Struct)
            End If
            gklpara = pm.gklpara
            '
            guserid = pm.guserid
            gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ
            gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ
            gdiv = pm.gdiv
            gken = pm.gken
            ggap = pm.ggap
            '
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
            '
            If IsPostBack Then
            Else
                ' First display only. The header boxes are filled once here and are not reset on
                ' postbacks.
                NENDO.ReadOnly = True
                TCD.ReadOnly = True
                TNM.ReadOnly = True
                ' HCD is editable only when ggap is "1", and edits are handled by HCD_TextChanged.
                ' Otherwise it is locked and tinted.
                If ggap = "1" Then
                    HCD.ReadOnly = False
                    HCD.BackColor = Drawing.Color.White
                Else
                    HCD.ReadOnly = True
                    HCD.BackColor = Drawing.Color.FromArgb(255, 255, 192)
                End If
                HNM.ReadOnly = True

                '==========================================
                NENDO.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度"
                ' Two digits with a leading zero: 5 becomes "05" and 13 stays "13". The same text
                ' is used unquoted as a number in the master lookup condition.
                TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
                TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
                ' Three digits with leading zeros: 7 becomes "007". HCD_TextChanged and
                ' Prs_ボタンCtrl write HCD in the same format.
                HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
                ' The condition compares numbers, for example "TCD = 13 And HCD = 007", so the
                ' leading zeros do not matter to the lookup.
                HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text & " And HCD = " & HCD.Text, "")

                ''
                状況1.ReadOnly = True
                状況2.ReadOnly = True
                状況3.ReadOnly = True
                状況4.ReadOnly = True
                ''
                矢1.ReadOnly = True
                矢2.ReadOnly = True
                矢3.ReadOnly = True
                '

            End If
            ' First visit in this session: default to 処理F 1 and 被保F 1 with no forms selected.
            ' ReDim Preserve inside the loop grows 選択F to bounds 0..5; index 0 is never used.
            If Session("TNMENU") Is Nothing Then
                Mn.処理F = 1
                Mn.被保F = 1
                Mn.複保F = 0
                Mn.継続F = ""
                Mn.再設F = 0
                For i As Integer = 1 To 選択数
                    ReDim Preserve Mn.選択F(i)
                    Mn.選択F(i) = 0
                Next
                Session("TNMENU") = Mn
            Else
                Mn = CType(Session("TNMENU"), ClsCommon.MenuF)
                ' The saved choices are pushed back into the controls only when 再設F is 1. That
                ' happens when Prs_処理Ctrl saved a 処理1–3 choice before the page redirected away;
                ' otherwise the controls keep their markup or posted state.
                If Mn.再設F = 1 Then
                    '' 処理
                    Select Case Mn.処理F
                        Case 1
                            処理1.Checked = True
                            処理2.Checked = False
                            処理3.Checked = False
                            処理4.Checked = False
                        Case 2
                            処理1.Checked = False
                            処理2.Checked = True
                            処理3.Checked = False
                            処理4.Checked = False
                        Case 3
                            処理1.Checked = False
                            処理2.Checked = False
                            処理3.Checked = True
                            処理4.Checked = False
                        Case 4
                            処理1.Checked = False
                            処理2.Checked = False
                            処理3.Checked = False
                            処理4.Checked = True

                    End Select
                    '' 被保
                    Select Case Mn.被保F
                        Case 1
                            被保1.Checked = True
                            被保2.Checked = False
                            被保3.Checked = False
                            被保4.Checked = False
                            被保5.Checked = False
                        Case 2
                            被保1.Checked = False
                            被保2.Checked = True
                            被保3.Checked = False
                            被保4.Checked = False
                            被保5.Checked = False
                        Case 3
                            被保1.Checked = False
                            被保2.Checked = False
                            被保3.Checked = True
                            被保4.Checked = False
                            被保5.Checked = False
                        Case 4
                            被保1.Checked = False
                            被保2.Checked = False
                            被保3.Checked = False
                            被保4.Checked = True
                            被保5.Checked = False
                        Case 5
                            被保1.Checked = False
                            被保2.Checked = False
                            被保3.Checked = False
                            被保4.Checked = False
                            被保5.Checked = True
                    End Select
                    For i As Integer = 1 To 選択数
                        If Mn.選択F(i) = 1 Then
                            ' Selected forms are only ever checked here, never cleared. Unchecking
                            ' is left to Prs_ボタンCtrlOff and Prs_ボタンCtrl, which run later in this
                            ' load.
                            CType(Page.FindControl("SEL_" & i.ToString("000")), CheckBox).Checked = True
                        End If
                    Next
                End If
                ' Clearing the flag makes the restore one-shot. Later postbacks on this page keep
                ' what the user posts instead of reapplying the saved state each time.
                Mn.再設F = 0
                Session("TNMENU") = Mn
            End If
            ' The order matters. Prs_ボタンCtrl reads g有無f1 filled by Prs_有無Set, and through
            ' Prs_ClientCtrl it reads g状況f filled by Prs_状況Set.
            Prs_有無Set()
            Prs_状況Set()
            Prs_ボタンCtrl()
        Catch ThreadEx As System.Threading.ThreadAbortException
            'ﾚｽﾎﾟﾝｽフラッシュ時に発生するスレッド例外を補足し、無処理とします。
        Catch ex As Exception
            ' Any other failure in the load is logged with client address, browser and user, then
            ' shown as an alert, and the rest of the load is skipped.
            Dim wUserIP As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim wBrowser As String = Request.Browser.Browser & Request.Browser.Version
            Dim wUser As String = guserid
            ' An unassigned String compares equal to "" in VB. This fallback therefore also covers
            ' failures that happen before guserid is copied from the parameters.
            If wUser = "" AndAlso Session("USERID") IsNot Nothing Then
                wUser = CStr(Session("USERID"))
            End If
            cm.LogWrite("USERIP=" & wUserIP & " BROWSER=" & wBrowser & " USER=" & wUser & " TNMENU_Page_Load " & " " & ex.Source & ":" & ex.Message())
            JMsgBox("TNMENU_Page_Load", ex.Message)
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the browser-side confirm prompts for 一括処理 and データ入出力. Both are cleared first so a
    ''' prompt from an earlier choice never lingers, and a later assignment replaces an earlier one.
    ''' </summary>
    Private Sub Prs_ClientCtrl()
        年V.OnClientClick = ""
        年N.OnClientClick = ""
        年U.OnClientClick = ""
        年W.OnClientClick = ""
        年M.OnClientClick = ""
        一括処理.OnClientClick = ""
        データ入出力.OnClientClick = ""

        ' Label of the first checked 被保 choice, tested in order 1 to 5. It is empty when none is
        ' checked, which leaves only the newline before the question.
        Dim msg01 As String = If(被保1.Checked = True, "＜全体＞", If(被保2.Checked = True, "＜前期高齢者分＞", If(被保3.Checked = True, "＜70歳以上一般分＞", If(被保4.Checked = True, "＜70歳以上現役並み所得者分＞", If(被保5.Checked = True, "＜未就学児分＞", "")))))
        ' Stage 4 not yet reached, so the data button asks for confirmation; the prompt text calls
        ' this the check stage.
        If g状況f(4) = 0 Then
            データ入出力.OnClientClick = "return confirm('チェック処理まで完了していませんが、データ入出力処理を行いますか？');"
        End If
        If 処理1.Checked = True Then
            一括処理.OnClientClick = "return confirm('一括集計処理を行いますか？');"
        End If
        If 処理3.Checked = True Then
            一括処理.OnClientClick = "return confirm('一括チェック処理を行いますか？');"
        End If
        If 処理4.Checked = True Then
            ' For 処理4 there are four wordings: selective or whole print (from SelStatus) crossed
            ' with whether stage 4 has been reached. For example, SEL_002 checked and g状況f(4) = 0
            ' gives the selective-print prompt that warns checking is unfinished.
            If SelStatus() = True Then
                If g状況f(4) = 1 Then
                    一括処理.OnClientClick = "return confirm('" & msg01 & "\n選択印刷処理を行いますか？');"
                Else
                    一括処理.OnClientClick = "return confirm('" & msg01 & "\nチェック処理まで完了していませんが選択印刷処理を行いますか？');"
                End If

            Else
                If g状況f(4) = 1 Then
                    一括処理.OnClientClick = "return confirm('" & msg01 & "\n一括印刷処理を行いますか？');"
                Else
                    一括処理.OnClientClick = "return confirm('" & msg01 & "\nチェック処理まで完了していませんが一括印刷処理を行いますか？');"

                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Saves the current choices into Mn and the session before an action, and clears the
    ''' sub-screen keys in the parameters. Every form button and the batch button call this before
    ''' acting.
    ''' </summary>
    Private Sub Prs_処理Ctrl()
        ' 再設F is set only for 処理1–3, whose branches redirect away from this page; Page_Load uses
        ' it on the next visit to restore the choices.
        If 処理1.Checked = True Or 処理2.Checked = True Or 処理3.Checked = True Then
            Mn.再設F = 1
        Else
            Mn.再設F = 0
        End If
        ' If more than one were checked, the last one tested wins, so 処理4 beats 処理1–3 and 被保5
        ' beats the lower ones. When none is checked, the previous value stays.
        If 処理1.Checked = True Then
            Mn.処理F = 1
        End If
        If 処理2.Checked = True Then
            Mn.処理F = 2
        End If
        If 処理3.Checked = True Then
            Mn.処理F = 3
        End If
        If 処理4.Checked = True Then
            Mn.処理F = 4
        End If
        If 被保1.Checked = True Then
            Mn.被保F = 1
        End If
        If 被保2.Checked = True Then
            Mn.被保F = 2
        End If
        If 被保3.Checked = True Then
            Mn.被保F = 3
        End If
        If 被保4.Checked = True Then
            Mn.被保F = 4
        End If
        If 被保5.Checked = True Then
            Mn.被保F = 5
        End If
        For i As Integer = 1 To 選択数
            ReDim Preserve Mn.選択F(i)
            ' 選択F(i) is 1 when SEL_00i is checked and 0 otherwise. IIf returns an Object that is
            ' converted to Integer on assignment.
            Mn.選択F(i) = IIf(CType(Page.FindControl("SEL_" & i.ToString("000")), CheckBox).Checked, 1, 0)
        Next
        Session("TNMENU") = Mn
        pm.gmenu = "TNMENU.aspx"
        pm.gikbn1 = 0
        pm.gikbn2 = 0
        pm.gikbn3 = 0
        pm.gskbn1 = ""
        pm.gskbn2 = ""
        pm.gskbn3 = ""
        ' pm goes back to the session so the next page sees gmenu "TNMENU.aspx" and cleared
        ' sub-keys.
        Session("Param") = pm
    End Sub

    ''' <summary>
    ''' Makes sure the presence rows exist and are updated for all five divisions, sets 作成MSG for
    ''' the first division that is not fully created, then reads the row for the checked 被保 choice
    ''' into g有無f1 and the labels. The code maps the choices to div codes as 被保1→30, 被保2→35, 被保3→32,
    ''' 被保4→33, 被保5→34.
    ''' </summary>
    Private Sub Prs_有無Set()
        Dim wdr As OdbcDataReader = Nothing
        Dim wstrSQL As String = ""
        Dim db_handle As OdbcDbIf = New OdbcDbIf
        Dim wValue As Integer
        '
        For wValue = 0 To 99
            ' All flags are cleared first, so if anything below exits early or fails, Prs_ボタンCtrl
            ' sees every form as absent.
            g有無f1(wValue) = 0
        Next
        作成MSG.Text = ""

        ' One TTAN作 call per div code. The first failure shows its message and stops, leaving the
        ' flags at 0 and the 有無 labels unchanged.
        If tan.TTAN作(0, gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 30) = False Then
            JMsgBox("有無ファイル", "全体の作成に失敗しました。")
            Exit Sub
        End If
        If tan.TTAN作(0, gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 32) = False Then
            JMsgBox("有無ファイル", "70歳一般の作成に失敗しました。")
            Exit Sub
        End If
        If tan.TTAN作(0, gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 33) = False Then
            JMsgBox("有無ファイル", "70歳現役の作成に失敗しました。")
            Exit Sub
        End If
        If tan.TTAN作(0, gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 34) = False Then
            JMsgBox("有無ファイル", "未就学児の作成に失敗しました。")
            Exit Sub
        End If
        If tan.TTAN作(0, gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 35) = False Then
            JMsgBox("有無ファイル", "前期高齢者の作成に失敗しました。")
            Exit Sub
        End If

        ' ''年度の比較
        Dim wOver As Integer
        ' wOver is reset before each TTAN更新3 call and compared afterwards. Only the first mismatch
        ' writes 作成MSG, because each IIf keeps any text already there. Div 30 is compared with 4
        ' from the later threshold year on and with 5 before it; the other divs are compared with
        ' 2. For example, wOver = 1 for div 35 with no earlier message shows the 前期高齢者分 notice.
        wOver = 0
        If tan.TTAN更新3(0, gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 30, wOver) = False Then
            JMsgBox("月報有無ファイル", "全体分の更新に失敗しました。")
            Exit Sub
        End If
        ' 2021年4月の対応
        If gﾈﾝﾄﾞ >= CDate("2021/01/01") Then
            作成MSG.Text = IIf(作成MSG.Text = "" And wOver <> 4, "※「全体」に作成されていない様式が存在します。", 作成MSG.Text)
        Else
            作成MSG.Text = IIf(作成MSG.Text = "" And wOver <> 5, "※「全体」に作成されていない様式が存在します。", 作成MSG.Text)
        End If
        wOver = 0
        If tan.TTAN更新3(0, gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 35, wOver) = False Then
            JMsgBox("月報有無ファイル", "全体分の更新に失敗しました。")
            Exit Sub
        End If

        作成MSG.Text = IIf(作成MSG.Text = "" And wOver <> 2, "※「前期高齢者分」に作成されていない様式が存在します。", 作成MSG.Text)
        wOver = 0
        If tan.TTAN更新3(0, gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 32, wOver) = False Then
            JMsgBox("月報有無ファイル", "全体分の更新に失敗しました。")
            Exit Sub
        End If

        作成MSG.Text = IIf(作成MSG.Text = "" And wOver <> 2, "※「70歳以上一般分」に作成されていない様式が存在します。", 作成MSG.Text)
        wOver = 0
        If tan.TTAN更新3(0, gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 33, wOver) = False Then
            JMsgBox("月報有無ファイル", "全体分の更新に失敗しました。")
            Exit Sub
        End If

        作成MSG.Text = IIf(作成MSG.Text = "" And wOver <> 2, "※「70歳以上現役並み所得者分」に作成されていない様式が存在します。", 作成MSG.Text)
        wOver = 0
        If tan.TTAN更新3(0, gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 34, wOver) = False Then
            JMsgBox("月報有無ファイル", "全体分の更新に失敗しました。")
            Exit Sub
        End If
        作成MSG.Text = IIf(作成MSG.Text = "" And wOver <> 2, "※「未就学児分」に作成されていない様式が存在します。", 作成MSG.Text)
        '
        wstrSQL = "Select"
        wstrSQL = wstrSQL & " *"
        wstrSQL = wstrSQL & " From 東単有無表"
        ' gﾈﾝﾄﾞ is a Date, so & turns it into text using the current culture's date format before
        ' quoting. tcd and hcd are appended as bare numbers.
        wstrSQL = wstrSQL & " Where nendo ='" & gﾈﾝﾄﾞ & "'"
        wstrSQL = wstrSQL & "   And tcd =" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        wstrSQL = wstrSQL & "   And hcd =" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        ' Appends the div of the checked 被保 choice, for example 被保3 → " And div = 32". With none
        ' checked there is no div filter, and whichever row comes first is read.
        If 被保1.Checked = True Then
            wstrSQL = wstrSQL & " And div = 30"
        End If
        If 被保2.Checked = True Then
            wstrSQL = wstrSQL & " And div = 35"
        End If
        If 被保3.Checked = True Then
            wstrSQL = wstrSQL & " And div = 32"

        End If
        If 被保4.Checked = True Then
            wstrSQL = wstrSQL & " And div = 33"
        End If
        If 被保5.Checked = True Then
            wstrSQL = wstrSQL & " And div = 34"
        End If
        wstrSQL = wstrSQL & ";"
        ' ''
        For wValue = 0 To 5
            g有無f1(wValue) = 0
        Next
        Try
            db_handle.Connect("kokuho")
            wdr = db_handle.ExecuteSql2(wstrSQL, -1)
            ' Only the first row is read. A null flag column makes CInt throw; the Catch then
            ' reports it, leaving the flags read so far set and the rest at 0.
            If wdr.HasRows Then
                wdr.Read()
                g有無f1(1) = CInt(wdr!flg01)
                g有無f1(2) = CInt(wdr!flg02)
                g有無f1(3) = CInt(wdr!flg03)
                g有無f1(4) = CInt(wdr!flg04)
                g有無f1(5) = CInt(wdr!flg05)
                ' Each label shows "有" in blue when its flag is 1 and "無" in red otherwise. When
                ' no row is found, all five show "無".
                If g有無f1(1) = 1 Then
                    有無V.Text = "有"
                    有無V.ForeColor = Drawing.Color.Blue
                Else
                    有無V.Text = "無"
                    有無V.ForeColor = Drawing.Color.Red
                End If
                If g有無f1(2) = 1 Then
                    有無N.Text = "有"
                    有無N.ForeColor = Drawing.Color.Blue
                Else
                    有無N.Text = "無"
                    有無N.ForeColor = Drawing.Color.Red
                End If
                If g有無f1(3) = 1 Then
                    有無U.Text = "有"
                    有無U.ForeColor = Drawing.Color.Blue
                Else
                    有無U.Text = "無"
                    有無U.ForeColor = Drawing.Color.Red
                End If
                If g有無f1(4) = 1 Then
                    有無W.Text = "有"
                    有無W.ForeColor = Drawing.Color.Blue
                Else
                    有無W.Text = "無"
                    有無W.ForeColor = Drawing.Color.Red
                End If
                If g有無f1(5) = 1 Then
                    有無M.Text = "有"
                    有無M.ForeColor = Drawing.Color.Blue
                Else
                    有無M.Text = "無"
                    有無M.ForeColor = Drawing.Color.Red
                End If
            Else                            ''

                有無V.Text = "無"
                有無V.ForeColor = Drawing.Color.Red
                有無N.Text = "無"
                有無N.ForeColor = Drawing.Color.Red
                有無U.Text = "無"
                有無U.ForeColor = Drawing.Color.Red
                有無W.Text = "無"
                有無W.ForeColor = Drawing.Color.Red
                有無M.Text = "無"
                有無M.ForeColor = Drawing.Color.Red


            End If
            ' On the normal path the connection is closed and the reader disposed here. The
            ' Finally disposes the handle whether or not an exception occurred.
            db_handle.Disconnect()
            wdr.Dispose()
        Catch ex As Exception
            JMsgBox("有無Set", ex.Message)
        Finally
            db_handle.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Reads the DIV 3 status row from 東単状況F, fills the check and print timestamps, colours the
    ''' five stage boxes and four arrows, and sets g状況f. Stages are tested from highest to lowest
    ''' (完了f, ＦＤf, ﾁｪｯｸf, 画面f = 1, 画面f = 0); the first match paints the display and exits.
    ''' </summary>
    Private Sub Prs_状況Set()
        ''状況表
        Dim wdr As OdbcDataReader = Nothing
        Dim wstrSQL As String = ""
        Dim db_handle As OdbcDbIf = New OdbcDbIf
        ' Tracks whether the Finally still has to disconnect. Every Exit Sub inside the Try still
        ' runs the Finally, which is where those branches close the connection and dispose the
        ' reader.
        Dim wpConnect As Boolean = False
        Dim wValue As Integer
        '
        wstrSQL = "Select"
        wstrSQL = wstrSQL & " *"
        wstrSQL = wstrSQL & " From 東単状況F"
        wstrSQL = wstrSQL & " Where NENDO ='" & gﾈﾝﾄﾞ & "'"
        wstrSQL = wstrSQL & "   And TCD =" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        wstrSQL = wstrSQL & "   And HCD =" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        wstrSQL = wstrSQL & "   And DIV = 3"
        wstrSQL = wstrSQL & ";"
        '
        For wValue = 0 To 10
            ' Cleared first, so an error or an unmatched row leaves all stages at 0, and 一括処理 then
            ' refuses a batch check.
            g状況f(wValue) = 0
        Next
        Try
            db_handle.Connect("kokuho")
            wpConnect = True
            wdr = db_handle.ExecuteSql2(wstrSQL, -1)
            If wdr.HasRows Then
                wdr.Read()
                ' Shows GetWareki of the date as yyyyMMdd, then "年", the month and day, and the
                ' stored time text. A value that is not a date shows as blank.
                If IsDate(wdr!ﾁｪｯｸ日付) Then
                    ''
                    ﾁｪｯｸ日時.Text = cm.GetWareki(Format(wdr!ﾁｪｯｸ日付, "yyyyMMdd").ToString) & "年" & Format(wdr!ﾁｪｯｸ日付, "M月d日 ") & wdr!ﾁｪｯｸ時間.ToString
                Else
                    ﾁｪｯｸ日時.Text = ""
                End If
                If IsDate(wdr!印刷日付) Then
                    ''
                    印刷日時.Text = cm.GetWareki(Format(wdr!印刷日付, "yyyyMMdd").ToString) & "年" & Format(wdr!印刷日付, "M月d日 ") & wdr!印刷時間.ToString
                Else
                    印刷日時.Text = ""
                End If
                '
                If wdr!完了f = 1 Then   ''                                                  ''完了
                    '
                    状況1.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                    状況2.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                    状況3.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                    状況4.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                    状況5.BackColor = Drawing.Color.FromArgb(135, 206, 235)
                    ''
                    状況1.ForeColor = Drawing.Color.FromArgb(128, 0, 0)
                    状況2.ForeColor = Drawing.Color.FromArgb(128, 0, 0)
                    状況3.ForeColor = Drawing.Color.FromArgb(128, 0, 0)
                    状況4.ForeColor = Drawing.Color.FromArgb(128, 0, 0)
                    状況5.ForeColor = Drawing.Color.FromArgb(0, 0, 255)
                    ''
                    矢1.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                    矢2.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                    矢3.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                    矢4.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                    ''
                    矢1.ForeColor = Drawing.Color.FromArgb(128, 0, 0)
                    矢2.ForeColor = Drawing.Color.FromArgb(128, 0, 0)
                    矢3.ForeColor = Drawing.Color.FromArgb(128, 0, 0)
                    矢4.ForeColor = Drawing.Color.FromArgb(128, 0, 0)
                    ''
                    矢1.Text = "▼"
                    矢2.Text = "▼"
                    矢3.Text = "▼"
                    矢4.Text = "▼"
                    ' Completed: all five stages reached. 状況5 gets the (135,206,235) highlight and
                    ' every arrow is the filled ▼.
                    g状況f(1) = 1
                    g状況f(2) = 1
                    g状況f(3) = 1
                    g状況f(4) = 1
                    g状況f(5) = 1
                    Exit Sub
                ElseIf wdr!ＦＤf = 1 Then
                    状況1.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                    状況2.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                    状況3.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                    状況4.BackColor = Drawing.Color.FromArgb(135, 206, 235)
                    状況5.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                    ''
                    状況1.ForeColor = Drawing.Color.FromArgb(128, 0, 0)
                    状況2.ForeColor = Drawing.Color.FromArgb(128, 0, 0)
                    状況3.ForeColor = Drawing.Color.FromArgb(128, 0, 0)
                    状況4.ForeColor = Drawing.Color.FromArgb(0, 0, 255)
                    状況5.ForeColor = Drawing.Color.FromArgb(0, 128, 0)
                    ''
                    矢1.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                    矢2.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                    矢3.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                    矢4.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                    ''
                    矢1.ForeColor = Drawing.Color.FromArgb(128, 0, 0)
                    矢2.ForeColor = Drawing.Color.FromArgb(128, 0, 0)
                    矢3.ForeColor = Drawing.Color.FromArgb(128, 0, 0)
                    矢4.ForeColor = Drawing.Color.FromArgb(0, 128, 0)
                    ''
                    矢1.Text = "▼"
                    矢2.Text = "▼"
                    矢3.Text = "▼"
                    矢4.Text = "▽"
                    ' FD stage: stages 1–4 reached. 状況4 is highlighted and only 矢4 is the hollow
                    ' ▽.
                    g状況f(1) = 1
                    g状況f(2) = 1
                    g状況f(3) = 1
                    g状況f(4) = 1
                    g状況f(5) = 0
                    '
                    ''
                    Exit Sub
                ElseIf wdr!ﾁｪｯｸf = 1 Then
                    状況1.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                    状況2.BackColor = Drawing.Color.FromArgb(135, 206, 235)
                    状況3.BackColor = Drawing.Color.FromArgb(135, 206, 235)
                    状況4.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                    状況5.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                    ''
                    状況1.ForeColor = Drawing.Color.FromArgb(0, 128, 0)
                    状況2.ForeColor = Drawing.Color.FromArgb(0, 0, 255)
                    状況3.ForeColor = Drawing.Color.FromArgb(0, 0, 255)
                    状況4.ForeColor = Drawing.Color.FromArgb(0, 128, 0)
                    状況5.ForeColor = Drawing.Color.FromArgb(0, 128, 0)
                    ''
                    矢1.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                    矢2.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                    矢3.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                    矢4.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                    ''
                    矢1.ForeColor = Drawing.Color.FromArgb(128, 0, 0)
                    矢2.ForeColor = Drawing.Color.FromArgb(128, 0, 0)
                    矢3.ForeColor = Drawing.Color.FromArgb(0, 128, 0)
                    矢4.ForeColor = Drawing.Color.FromArgb(0, 128, 0)
                    ''
                    矢1.Text = "▼"
                    矢2.Text = "OR"
                    矢3.Text = "▽"
                    矢4.Text = "▽"
                    ' Check stage: stages 1–3 reached. 状況2 and 状況3 are both highlighted and 矢2
                    ' reads "OR".
                    g状況f(1) = 1
                    g状況f(2) = 1
                    g状況f(3) = 1
                    g状況f(4) = 0
                    g状況f(5) = 0
                    Exit Sub
                ElseIf wdr!画面f = 1 Then
                    状況1.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                    状況2.BackColor = Drawing.Color.FromArgb(135, 206, 235)
                    状況3.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                    状況4.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                    状況5.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                    ''
                    状況1.ForeColor = Drawing.Color.FromArgb(0, 128, 0)
                    状況2.ForeColor = Drawing.Color.FromArgb(0, 0, 255)
                    状況3.ForeColor = Drawing.Color.FromArgb(0, 128, 0)
                    状況4.ForeColor = Drawing.Color.FromArgb(0, 128, 0)
                    状況5.ForeColor = Drawing.Color.FromArgb(0, 128, 0)
                    ''
                    矢1.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                    矢2.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                    矢3.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                    矢4.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                    ''
                    矢1.ForeColor = Drawing.Color.FromArgb(128, 0, 0)
                    矢2.ForeColor = Drawing.Color.FromArgb(0, 128, 0)
                    矢3.ForeColor = Drawing.Color.FromArgb(0, 128, 0)
                    矢4.ForeColor = Drawing.Color.FromArgb(0, 128, 0)
                    ''
                    矢1.Text = "▼"
                    矢2.Text = "▽"
                    矢3.Text = "▽"
                    矢4.Text = "▽"
                    ' 画面f = 1: stages 1–2 reached, with 状況2 highlighted.
                    g状況f(1) = 1
                    g状況f(2) = 1
                    g状況f(3) = 0
                    g状況f(4) = 0
                    g状況f(5) = 0
                    Exit Sub
                ElseIf wdr!画面f = 0 Then
                    状況1.BackColor = Drawing.Color.FromArgb(135, 206, 235)
                    状況2.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                    状況3.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                    状況4.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                    状況5.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                    ''
                    状況1.ForeColor = Drawing.Color.FromArgb(0, 0, 255)
                    状況2.ForeColor = Drawing.Color.FromArgb(0, 128, 0)
                    状況3.ForeColor = Drawing.Color.FromArgb(0, 128, 0)
                    状況4.ForeColor = Drawing.Color.FromArgb(0, 128, 0)
                    状況5.ForeColor = Drawing.Color.FromArgb(0, 128, 0)
                    ''
                    矢1.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                    矢2.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                    矢3.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                    矢4.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                    ''
                    矢1.ForeColor = Drawing.Color.FromArgb(0, 128, 0)
                    矢2.ForeColor = Drawing.Color.FromArgb(0, 128, 0)
                    矢3.ForeColor = Drawing.Color.FromArgb(0, 128, 0)
                    矢4.ForeColor = Drawing.Color.FromArgb(0, 128, 0)
                    ''
                    矢1.Text = "▽"
                    矢2.Text = "▽"
                    矢3.Text = "▽"
                    矢4.Text = "▽"
                    ' 画面f = 0: only stage 1 reached, with 状況1 highlighted and all arrows hollow.
                    g状況f(1) = 1
                    g状況f(2) = 0
                    g状況f(3) = 0
                    g状況f(4) = 0
                    g状況f(5) = 0

                    ' Any 画面f value other than 0 or 1 falls through the chain, leaving g状況f all 0
                    ' and the colours as they were.
                    Exit Sub
                Else
                    ''
                End If
            Else
                ''
                If tan.TNS作(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝﾄﾞ, 0) = False Then
                    ' No status row yet, so TNS作 is asked to create one. On failure the alert is
                    ' shown and the display is left as it was; on success the page shows stage 1
                    ' only, the same as 画面f = 0.
                    JMsgBox("状況ファイル", "作成に失敗しました。")
                    Exit Sub
                End If
                状況1.BackColor = Drawing.Color.FromArgb(135, 206, 235)
                状況2.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                状況3.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                状況4.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                状況5.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                ''
                状況1.ForeColor = Drawing.Color.FromArgb(0, 0, 255)
                状況2.ForeColor = Drawing.Color.FromArgb(0, 128, 0)
                状況3.ForeColor = Drawing.Color.FromArgb(0, 128, 0)
                状況4.ForeColor = Drawing.Color.FromArgb(0, 128, 0)
                状況5.ForeColor = Drawing.Color.FromArgb(0, 128, 0)
                ''
                矢1.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                矢2.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                矢3.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                矢4.BackColor = Drawing.Color.FromArgb(255, 237, 169)
                ''
                矢1.ForeColor = Drawing.Color.FromArgb(0, 128, 0)
                矢2.ForeColor = Drawing.Color.FromArgb(0, 128, 0)
                矢3.ForeColor = Drawing.Color.FromArgb(0, 128, 0)
                矢4.ForeColor = Drawing.Color.FromArgb(0, 128, 0)
                ''
                矢1.Text = "▽"
                矢2.Text = "▽"
                矢3.Text = "▽"
                矢4.Text = "▽"
                g状況f(1) = 1
                g状況f(2) = 0
                g状況f(3) = 0
                g状況f(4) = 0
                g状況f(5) = 0
                ''
            End If
            db_handle.Disconnect()
            wpConnect = False
            wdr.Dispose()
        Catch ex As Exception
            JMsgBox("状況Set", ex.Message)
        Finally
            ' Disconnects only if the normal path above did not, which covers the Exit Sub
            ' branches and exceptions raised after connecting.
            If wpConnect = True Then
                db_handle.Disconnect()
                If wdr IsNot Nothing Then wdr.Dispose()
            End If
            db_handle.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Enables all five form buttons in black, shows their 有無 labels, enables 一括処理 in navy and
    ''' enables every SEL box.
    ''' </summary>
    Private Sub Prs_ボタンCtrlOn()
        '
        年V.Enabled = True
        年V.ForeColor = Drawing.Color.Black
        有無V.Visible = True
        '
        年N.Enabled = True
        年N.ForeColor = Drawing.Color.Black
        有無N.Visible = True
        '
        年U.Enabled = True
        年U.ForeColor = Drawing.Color.Black
        有無U.Visible = True
        '
        年W.Enabled = True
        年W.ForeColor = Drawing.Color.Black
        有無W.Visible = True
        '
        年M.Enabled = True
        年M.ForeColor = Drawing.Color.Black
        有無M.Visible = True
        '
        一括処理.Enabled = True
        一括処理.ForeColor = Drawing.Color.Navy
        For i As Integer = 1 To 選択数
            CType(Page.FindControl("SEL_" & i.ToString("000")), CheckBox).Enabled = True
        Next
    End Sub
    ''' <summary>
    ''' Baseline state: every form button is disabled and grey, and the 有無 labels are hidden. SEL
    ''' boxes are disabled and, unless 処理4 is chosen, also unchecked, so a print selection does not
    ''' carry over into other actions.
    ''' </summary>
    Private Sub Prs_ボタンCtrlOff()
        '
        年V.Enabled = False
        年V.ForeColor = Drawing.Color.Gray
        有無V.Visible = False
        '
        年N.Enabled = False
        年N.ForeColor = Drawing.Color.Gray
        有無N.Visible = False
        '
        年U.Enabled = False
        年U.ForeColor = Drawing.Color.Gray
        有無U.Visible = False
        '
        年W.Enabled = False
        年W.ForeColor = Drawing.Color.Gray
        有無W.Visible = False
        '
        年M.Enabled = False
        年M.ForeColor = Drawing.Color.Gray
        有無M.Visible = False
        '
        一括処理.Enabled = False
        一括処理.ForeColor = Drawing.Color.Gray
        For i As Integer = 1 To 選択数
            CType(Page.FindControl("SEL_" & i.ToString("000")), CheckBox).Enabled = False
            If 処理4.Checked = False Then
                CType(Page.FindControl("SEL_" & i.ToString("000")), CheckBox).Checked = False
            End If
        Next
    End Sub
    ''' <summary>
    ''' Starts from the all-off state and enables only what the current choices and presence flags
    ''' allow. It is called from Page_Load, from every choice-change handler and from
    ''' HCD_TextChanged.
    ''' </summary>
    Private Sub Prs_ボタンCtrl()
        ''
        Prs_ボタンCtrlOff()
        ' Runs right after Prs_ボタンCtrlOff, so SelStatus inside Prs_ClientCtrl does not count SEL
        ' boxes that were just unchecked.
        Prs_ClientCtrl()
        '
        If HCD.Text = "" Then
            ' An empty HCD is refilled from the parameter value and its name looked up again.
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text & " And HCD = " & HCD.Text, "")

        End If
        '
        有無V.Visible = True
        有無N.Visible = True
        '
        If 被保1.Checked = True Then
            有無U.Visible = True
            ' 2021年4月の対応
            If gﾈﾝﾄﾞ >= CDate("2021/01/01") Then
                有無W.Visible = False
            Else
                有無W.Visible = True
            End If
            有無M.Visible = True

        End If
        ' The labels above are visible as follows: V and N always, U and M only under 被保1, and W
        ' only under 被保1 before the later threshold year. For input (処理2), V and N need their flag
        ' to be 1; U and W need 被保1 and their flag; 年M needs only 被保1.
        If 処理2.Checked = True Then
            If g有無f1(1) = 1 Then
                年V.Enabled = True
                年V.ForeColor = Drawing.Color.Black
            End If
            If g有無f1(2) = 1 Then
                年N.Enabled = True
                年N.ForeColor = Drawing.Color.Black
            End If
            If 被保1.Checked = True Then
                If g有無f1(3) = 1 Then
                    年U.Enabled = True
                    年U.ForeColor = Drawing.Color.Black
                End If
                If g有無f1(4) = 1 Then
                    年W.Enabled = True
                    年W.ForeColor = Drawing.Color.Black
                End If
                年M.Enabled = True
                年M.ForeColor = Drawing.Color.Black
            End If
        End If
        ' For printing (処理4), each button and its matching SEL box are enabled only when its flag
        ' is 1, and U, W and M additionally need 被保1. For example, 被保2 with every flag at 1
        ' enables only 年V, 年N, SEL_001 and SEL_002.
        If 処理4.Checked = True Then
            If g有無f1(1) = 1 Then
                年V.Enabled = True
                年V.ForeColor = Drawing.Color.Black
                SEL_001.Enabled = True
            End If
            If g有無f1(2) = 1 Then
                年N.Enabled = True
                年N.ForeColor = Drawing.Color.Black
                SEL_002.Enabled = True
            End If
            If 被保1.Checked = True Then
                If g有無f1(3) = 1 Then
                    年U.Enabled = True
                    年U.ForeColor = Drawing.Color.Black
                    SEL_003.Enabled = True
                End If
                If g有無f1(4) = 1 Then
                    年W.Enabled = True
                    年W.ForeColor = Drawing.Color.Black
                    SEL_004.Enabled = True
                End If
                If g有無f1(5) = 1 Then
                    年M.Enabled = True
                    年M.ForeColor = Drawing.Color.Black
                    SEL_005.Enabled = True
                End If
            End If
            For i As Integer = 1 To 選択数
                ' SEL boxes left disabled are unchecked, so a hidden selection cannot turn a print
                ' into a selective print.
                If CType(Page.FindControl("SEL_" & i.ToString("000")), CheckBox).Enabled = False Then
                    CType(Page.FindControl("SEL_" & i.ToString("000")), CheckBox).Checked = False
                End If
            Next
        End If
        ' 一括処理 is usable for 処理1, 3 and 4. It stays disabled for 処理2, which works through the form
        ' buttons.
        If 処理1.Checked = True Or 処理3.Checked = True Or 処理4.Checked = True Then
            一括処理.Enabled = True
            一括処理.ForeColor = Drawing.Color.Navy
        End If
        ' The caption tells the user whether the batch print covers only the checked forms or all
        ' of them.
        If SelStatus() = True Then
            一括処理.Text = "選択処理"
        Else
            一括処理.Text = "一括処理"

        End If
    End Sub

    ''' <summary>
    ''' Posted choices are applied before Load, so Page_Load has already re-read 有無 and 状況 with the
    ''' new choice. This only repeats the button calculation.
    ''' </summary>
    Protected Sub 処理1_CheckedChanged(sender As Object, e As EventArgs) Handles 処理1.CheckedChanged
        Prs_ボタンCtrl()
    End Sub

    Protected Sub 処理2_CheckedChanged(sender As Object, e As EventArgs) Handles 処理2.CheckedChanged
        Prs_ボタンCtrl()
    End Sub

    Protected Sub 処理3_CheckedChanged(sender As Object, e As EventArgs) Handles 処理3.CheckedChanged
        Prs_ボタンCtrl()
    End Sub

    Protected Sub 処理4_CheckedChanged(sender As Object, e As EventArgs) Handles 処理4.CheckedChanged
        Prs_ボタンCtrl()
    End Sub

    ''' <summary>
    ''' The presence flags were already read for the newly posted 被保 choice in Page_Load, so the
    ''' enabled buttons follow that choice's div.
    ''' </summary>
    Protected Sub 被保1_CheckedChanged(sender As Object, e As EventArgs) Handles 被保1.CheckedChanged
        Prs_ボタンCtrl()
    End Sub

    Protected Sub 被保2_CheckedChanged(sender As Object, e As EventArgs) Handles 被保2.CheckedChanged
        Prs_ボタンCtrl()
    End Sub

    Protected Sub 被保3_CheckedChanged(sender As Object, e As EventArgs) Handles 被保3.CheckedChanged
        Prs_ボタンCtrl()
    End Sub

    Protected Sub 被保4_CheckedChanged(sender As Object, e As EventArgs) Handles 被保4.CheckedChanged
        Prs_ボタンCtrl()
    End Sub

    Protected Sub 被保5_CheckedChanged(sender As Object, e As EventArgs) Handles 被保5.CheckedChanged
        Prs_ボタンCtrl()
    End Sub

    Protected Sub HCD_TextChanged(sender As Object, e As EventArgs) Handles HCD.TextChanged
        ' Non-numeric text, or a value that would overflow Integer after rounding, reverts to the
        ' current number so the CInt below cannot fail. For example, "abc" restores the previous
        ' number. "12" is stored as 12 and shown as "012", and "12.5" becomes 12 because CInt
        ' rounds halves to even.
        If IsNumeric(HCD.Text) = False OrElse Math.Round(CDbl(HCD.Text)) > Integer.MaxValue OrElse Math.Round(CDbl(HCD.Text)) < Integer.MinValue Then
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        End If
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = CInt(HCD.Text)
        ' The new number is written to the session so later requests and other pages use it.
        pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = CInt(HCD.Text)
        Session("Param") = pm
        HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")

        HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text & " And HCD = " & HCD.Text, "")
        '
        Prs_有無Set()
        ' Page_Load in this request ran with the old number, so presence, status and buttons are
        ' rebuilt for the new insurer.
        Prs_状況Set()
        Prs_ボタンCtrl()

    End Sub
    ''' <summary>
    ''' Maps the 被保 choice to gikbn1 as 1→0, 2→5, 3→2, 4→3, 5→4, which is the div code used in
    ''' Prs_有無Set minus 30. With none checked, gikbn1 keeps its previous value. It then sets gdiv,
    ''' clears the sub-keys and saves the parameters.
    ''' </summary>
    Private Sub Prs_ParamSet(wDIV As Integer)
        If 被保1.Checked = True Then
            pm.gikbn1 = 0
        ElseIf 被保2.Checked = True Then
            pm.gikbn1 = 5
        ElseIf 被保3.Checked = True Then
            pm.gikbn1 = 2
        ElseIf 被保4.Checked = True Then
            pm.gikbn1 = 3
        ElseIf 被保5.Checked = True Then
            pm.gikbn1 = 4
        End If
        pm.gdiv = wDIV
        pm.gmenu = "TNMENU.aspx"
        pm.gmenu1 = ""
        pm.gmenu2 = ""
        pm.gmenu3 = ""
        pm.gikbn2 = 0
        pm.gikbn3 = 0
        pm.gskbn1 = ""
        pm.gskbn2 = ""
        pm.gskbn3 = ""
        Session("Param") = pm
        ' Copies the new values back into the page fields, because the form, print and log calls
        ' that follow read these fields rather than pm.
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ
        gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ
        gdiv = pm.gdiv
        gikbn1 = pm.gikbn1
        gikbn2 = pm.gikbn2
        gikbn3 = pm.gikbn3
        gskbn1 = pm.gskbn1
        gskbn2 = pm.gskbn2
        gskbn3 = pm.gskbn3
    End Sub
    ''' <summary>
    ''' For input (処理2), prepares the V data through mae and redirects to the V screen chosen by
    ''' gikbn1 and the earlier threshold year. For printing (処理4), prints V alone.
    ''' </summary>
    Protected Sub 年V_Click(sender As Object, e As EventArgs) Handles 年V.Click
        Prs_処理Ctrl()
        Prs_ParamSet(0)
        If 処理2.Checked = True Then
            mae.Open()

            mae.TAN前_別年("別表V年", gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ,
                           gdiv, gikbn1, Mn.複保F, 1, EdHcd全)
            ''            
            mae.Close()
            ' For example, gikbn1 0 with gﾈﾝﾄﾞ at or after the threshold goes to 別V画面年21.aspx, and
            ' gikbn1 2 before it goes to 別V画面年12.aspx.
            If gikbn1 = 0 Then
                ' 2018年1月の対応
                If gﾈﾝﾄﾞ >= CDate("2018/01/01") Then
                    Response.Redirect("別V画面年21.aspx")
                Else
                    Response.Redirect("別V画面年11.aspx")
                End If

            Else
                If gﾈﾝﾄﾞ >= CDate("2018/01/01") Then
                    Response.Redirect("別V画面年22.aspx")
                Else
                    Response.Redirect("別V画面年12.aspx")
                End If
            End If
        End If
        If 処理4.Checked = True Then
            ' Only form 1 is marked in Session("PriSel"). The print window opens in the browser
            ' after this response, by which time the selection is stored.
            PriSelSet(1)
            Window_Open("TPRINT.aspx?P=T3", "別表Ｖ表印刷")
            tan.TNS印(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝﾄﾞ, Mn.複保F, 1, EdHcd全)
            ' The bracketed label comes from gikbn1 as set by Prs_ParamSet, for example 2 gives
            ' "(70一般)".
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝﾄﾞ, HNM.Text, "地単年報", "印刷処理　別表Ｖ表" & If(gikbn1 = 0, "(全体)", If(gikbn1 = 1, "(一般)",
                             If(gikbn1 = 2, "(70一般)", If(gikbn1 = 3, "(70現役)", If(gikbn1 = 4, "(未就学)", If(gikbn1 = 5, "(前高齢)", "")))))), "")
            ' Status is re-read after TNS印 so the stage display is redrawn in the same response.
            Prs_状況Set()
        End If

    End Sub

    ''' <summary>
    ''' Same flow as 年V_Click for form N, with its own screens and print index 2.
    ''' </summary>
    Protected Sub 年N_Click(sender As Object, e As EventArgs) Handles 年N.Click
        Prs_処理Ctrl()
        Prs_ParamSet(0)
        If 処理2.Checked = True Then
            mae.Open()

            mae.TAN前_別年("別表N年", gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ,
                           gdiv, gikbn1, Mn.複保F, 1, EdHcd全)
            ''
            mae.Close()
            If gikbn1 = 0 Then
                ' 2018年1月の対応
                If gﾈﾝﾄﾞ >= CDate("2018/01/01") Then
                    Response.Redirect("別N画面年21.aspx")
                Else
                    Response.Redirect("別N画面年11.aspx")
                End If

            Else
                ' 2018年1月の対応
                If gﾈﾝﾄﾞ >= CDate("2018/01/01") Then
                    Response.Redirect("別N画面年22.aspx")
                Else
                    Response.Redirect("別N画面年12.aspx")
                End If

            End If
        End If
        If 処理4.Checked = True Then
            PriSelSet(2)
            Window_Open("TPRINT.aspx?P=T3", "別表Ｎ表印刷")
            tan.TNS印(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝﾄﾞ, Mn.複保F, 1, EdHcd全)
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝﾄﾞ, HNM.Text, "地単年報", "印刷処理　別表Ｎ表" & If(gikbn1 = 0, "(全体)", If(gikbn1 = 1, "(一般)",
                             If(gikbn1 = 2, "(70一般)", If(gikbn1 = 3, "(70現役)", If(gikbn1 = 4, "(未就学)", If(gikbn1 = 5, "(前高齢)", "")))))), "")
            Prs_状況Set()
        End If
    End Sub

    ''' <summary>
    ''' Same flow for form U, but its screen depends only on the threshold year, not on gikbn1;
    ''' print index 3.
    ''' </summary>
    Protected Sub 年U_Click(sender As Object, e As EventArgs) Handles 年U.Click
        Prs_処理Ctrl()
        Prs_ParamSet(0)
        If 処理2.Checked = True Then
            mae.Open()

            mae.TAN前_別年("別表U年", gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ,
                           gdiv, gikbn1, Mn.複保F, 1, EdHcd全)
            ''
            mae.Close()
            ' 2018年1月の対応
            If gﾈﾝﾄﾞ >= CDate("2018/01/01") Then
                Response.Redirect("別U画面年01.aspx")
            Else
                Response.Redirect("別U画面年.aspx")
            End If

        End If
        If 処理4.Checked = True Then
            PriSelSet(3)
            Window_Open("TPRINT.aspx?P=T3", "別表Ｕ表印刷")
            tan.TNS印(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝﾄﾞ, Mn.複保F, 1, EdHcd全)
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝﾄﾞ, HNM.Text, "地単年報", "印刷処理　別表Ｕ表" & If(gikbn1 = 0, "(全体)", If(gikbn1 = 1, "(一般)",
                             If(gikbn1 = 2, "(70一般)", If(gikbn1 = 3, "(70現役)", If(gikbn1 = 4, "(未就学)", If(gikbn1 = 5, "(前高齢)", "")))))), "")
            Prs_状況Set()
        End If

    End Sub

    ''' <summary>
    ''' Form W uses gdiv 1 and TAN前_別年2 and has a single screen; print index 4.
    ''' </summary>
    Protected Sub 年W_Click(sender As Object, e As EventArgs) Handles 年W.Click
        Prs_処理Ctrl()
        Prs_ParamSet(1)
        If 処理2.Checked = True Then
            mae.Open()

            mae.TAN前_別年2("入所老人年", gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ,
                           gdiv, gikbn1, Mn.複保F, 1, EdHcd全)
            ''
            mae.Close()
            Response.Redirect("入老画面年3.aspx")
        End If
        If 処理4.Checked = True Then
            PriSelSet(4)
            Window_Open("TPRINT.aspx?P=T3", "入所老人印刷")
            tan.TNS印(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝﾄﾞ, Mn.複保F, 1, EdHcd全)
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝﾄﾞ, HNM.Text, "地単年報", "印刷処理　入所老人" & If(gikbn1 = 0, "(全体)", If(gikbn1 = 1, "(一般)",
                             If(gikbn1 = 2, "(70一般)", If(gikbn1 = 3, "(70現役)", If(gikbn1 = 4, "(未就学)", If(gikbn1 = 5, "(前高齢)", "")))))), "")
            Prs_状況Set()
        End If
    End Sub

    ''' <summary>
    ''' Form M has a single screen; print index 5.
    ''' </summary>
    Protected Sub 年M_Click(sender As Object, e As EventArgs) Handles 年M.Click
        Prs_処理Ctrl()
        Prs_ParamSet(0)
        If 処理2.Checked = True Then
            mae.Open()

            mae.TAN前_別年("別表M年", gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ,
                           gdiv, gikbn1, Mn.複保F, 1, EdHcd全)
            ''
            mae.Close()
            Response.Redirect("別M画面年2.aspx")
        End If
        If 処理4.Checked = True Then
            PriSelSet(5)
            Window_Open("TPRINT.aspx?P=T3", "別表Ｍ表印刷")
            tan.TNS印(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝﾄﾞ, Mn.複保F, 1, EdHcd全)
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝﾄﾞ, HNM.Text, "地単年報", "印刷処理　別表Ｍ表" & If(gikbn1 = 0, "(全体)", If(gikbn1 = 1, "(一般)",
                             If(gikbn1 = 2, "(70一般)", If(gikbn1 = 3, "(70現役)", If(gikbn1 = 4, "(未就学)", If(gikbn1 = 5, "(前高齢)", "")))))), "")
            Prs_状況Set()
        End If

    End Sub

    Protected Sub ヘルプ_Click(sender As Object, e As EventArgs) Handles ヘルプ.Click
        Window_Open("PDF/HELP_TOKYO5.pdf", "ヘルプ")
    End Sub

    ''' <summary>
    ''' The confirm prompt set in Prs_ClientCtrl appears only while stage 4 has not been reached;
    ''' the parameters are saved before leaving.
    ''' </summary>
    Protected Sub データ入出力_Click(sender As Object, e As EventArgs) Handles データ入出力.Click
        '
        ''パラメータに設定
        pm.gmenu = "TNMENU.aspx"
        pm.gmenu1 = ""
        pm.gmenu2 = ""
        pm.gmenu3 = ""
        Session("Param") = pm
        Response.Redirect("FDNTMENU4.aspx")
    End Sub

    Protected Sub 一括処理_Click(sender As Object, e As EventArgs) Handles 一括処理.Click
        Dim wPer As Integer = 0
        ' The batch check needs stage 3 to be reached. The refusal happens before Prs_処理Ctrl, so a
        ' refused run saves no state.
        If 処理3.Checked = True Then
            ''
            If g状況f(3) = 0 Then
                JMsgBox("入力処理が終了していません！", "未就学児分の「別表Ｎ」の入力処理を行って下さい。")
                Exit Sub
            End If
        End If
        Prs_処理Ctrl()
        If 処理1.Checked = True Then
            mae.Open()

            Dim S As String
            ' i runs over 0, 2, 3, 4 and 5, the same values Prs_ParamSet can produce. V and N are
            ' prepared for each; U, 入所老人 and M only for i = 0, and 入所老人 only before the later
            ' threshold year. 複保F is passed as 0 here, and gdiv is 1 only for 入所老人.
            For i As Integer = 0 To 5
                If i <> 1 Then
                    mae.TAN前_別年("別表V年", gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0, i, 0, 1, EdHcd全)
                    mae.TAN前_別年("別表N年", gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0, i, 0, 1, EdHcd全)
                    If i = 0 Then
                        mae.TAN前_別年("別表U年", gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0, i, 0, 1, EdHcd全)
                        ' 2021年4月の対応
                        If gﾈﾝﾄﾞ < CDate("2021/01/01") Then
                            mae.TAN前_別年2("入所老人年", gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 1, i, 0, 1, EdHcd全)
                        End If
                        mae.TAN前_別年("別表M年", gﾈﾝﾄﾞ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0, i, 0, 1, EdHcd全)
                    End If
                End If

            Next
            ''
            mae.Close()
            S = ""
            ' The resulting target is "TTENKI.aspx?P=T3,9".
            S = S & "TTENKI.aspx?P=T3"
            S = S & ",9"
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝﾄﾞ, HNM.Text, "地単年報", "集計処理（一括）", "")
            Response.Redirect(S)
        End If
        If 処理3.Checked = True Then
            Dim S As String
            S = ""
            S = S & "TCHECK.aspx?P=T3"
            ' wPer is always 0 here, giving "TCHECK.aspx?P=T3,0".
            S = S & "," & wPer.ToString
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝﾄﾞ, HNM.Text, "地単年報", "チェック処理（一括）", "")
            Response.Redirect(S)

        End If
        If 処理4.Checked = True Then
            ' Prs_ParamSet(0) refreshes gikbn1 for the log label. PriSelSet(999) copies the
            ' checked boxes, and PriSelSet(0) selects all five forms.
            Prs_ParamSet(0)
            If SelStatus() = True Then
                PriSelSet(999)
                cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝﾄﾞ, HNM.Text, "地単年報", "印刷処理（選択）" & If(gikbn1 = 0, "(全体)", If(gikbn1 = 1, "(一般)",
                             If(gikbn1 = 2, "(70一般)", If(gikbn1 = 3, "(70現役)", If(gikbn1 = 4, "(未就学)", If(gikbn1 = 5, "(前高齢)", "")))))), "")
            Else
                PriSelSet(0)
                cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝﾄﾞ, HNM.Text, "地単年報", "印刷処理（一括）" & If(gikbn1 = 0, "(全体)", If(gikbn1 = 1, "(一般)",
                             If(gikbn1 = 2, "(70一般)", If(gikbn1 = 3, "(70現役)", If(gikbn1 = 4, "(未就学)", If(gikbn1 = 5, "(前高齢)", "")))))), "")
            End If
            Window_Open("TPRINT.aspx?P=T3", "一括印刷")
            tan.TNS印(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝﾄﾞ, Mn.複保F, 1, EdHcd全)
            Prs_状況Set()
        End If
    End Sub

    ''' <summary>
    ''' Passing False lets the rest of the page lifecycle finish instead of aborting the thread.
    ''' </summary>
    Protected Sub 終了_Click(sender As Object, e As EventArgs) Handles 終了.Click
        '
        Response.Redirect("TMENU.aspx", False)
    End Sub

    ''  印刷画面を開く
    Private Sub Window_Open(ByVal pName As String,
                        Optional ByVal pTitle As String = "印刷画面")

        ' The startup script is registered with an empty key. ScriptManager ignores a second
        ' registration with the same type and key in one request, so at most one window opens per
        ' postback.
        ScriptManager.RegisterStartupScript(Me,
                          Me.GetType(),
                          "",
                          "window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750');",
                          True)
    End Sub

    ''　メッセージを表示
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)

        ' Removes CR, LF and both quote characters so the text stays inside the single-quoted
        ' JavaScript literal. The title doubles as the script key, so a repeated title in one
        ' request shows only its first alert.
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        ScriptManager.RegisterStartupScript(Me,
                          Me.GetType(),
                          pMsg1,
                          "alert('" & pMsg1 & "\n" & pMsg2 & "');",
                          True)
    End Sub
    ''' <summary>
    ''' Returns True when rows exist if pKbn is 1, and True when no rows exist for any other pKbn.
    ''' For example, pKbn 2 with no rows returns True.
    ''' </summary>
    Public Function Exist(ByVal pKbn As Integer, ByVal pTable As String, ByVal pData As String,
                          Optional ByVal pCond As String = "") As Boolean

        ''　テーブルに指定の項目の存在をチェックする
        ''　pKbn=1:データ存在（返り値 True）/ 0:無し（返り値 False）
        ''　pKbn=2:データ無し（返り値 True）/ 1:有り（返り値 False）

        Dim cn As OdbcDbIf = New OdbcDbIf
        Dim fg As Boolean = False

        Dim wstrSQL As String = ""

        ' The query has the form "SELECT <pData> FROM <pTable> WHERE <pCond>;", and the WHERE part
        ' is omitted when pCond is empty.
        wstrSQL = "SELECT " & pData & " FROM " & pTable
        If pCond <> "" Then
            wstrSQL = wstrSQL & " WHERE " & pCond
        End If
        wstrSQL = wstrSQL & ";"

        cn.Connect("kokuho")
        Try
            Dim dr As OdbcDataReader

            dr = cn.ExecuteSql2(wstrSQL, -1)
            If dr.HasRows Then
                'データあり
                If pKbn = 1 Then
                    fg = True
                Else
                    fg = False
                End If
            Else
                'データなし
                If pKbn = 1 Then
                    fg = False
                Else
                    fg = True
                End If

            End If
            dr.Dispose()
        Catch ex As Exception
            ' Errors are rethrown with an "Exist " prefix and the original exception kept as
            ' inner; the connection is closed in the Finally.
            Throw New Exception("Exist " & ex.Message, ex)
        Finally
            cn.Disconnect()
            cn.Dispose()
        End Try

        Return fg

    End Function
    '
    Private Sub SEL_CheckedChanged(sender As Object, e As EventArgs) Handles SEL_001.CheckedChanged, SEL_002.CheckedChanged,
                                                                           SEL_003.CheckedChanged, SEL_004.CheckedChanged, SEL_005.CheckedChanged
        ' Only the caption changes here; the full button recalculation has already run in
        ' Page_Load for this postback.
        If SelStatus() = True Then
            一括処理.Text = "選択処理"
        Else
            一括処理.Text = "一括処理"
        End If
    End Sub
    '
    Private Function SelStatus() As Boolean
        ' True as soon as any of SEL_001..SEL_005 is checked, and False when none is.
        Dim fg As Boolean = False

        For i As Integer = 1 To 選択数
            If CType(Page.FindControl("SEL_" & i.ToString("000")), CheckBox).Checked = True Then
                fg = True
                Exit For
            End If
        Next

        Return fg
    End Function
    ''' <summary>
    ''' wSel 0 selects all five forms, 999 copies the checkboxes, and any other value selects only
    ''' that index. For example, PriSelSet(3) gives Sel(1..5) = 0,0,1,0,0, and a value such as 7
    ''' selects none.
    ''' </summary>
    Private Sub PriSelSet(ByVal wSel As Integer)
        '
        If wSel = 0 Then
            For i As Integer = 1 To 選択数
                ReDim Preserve Psel.Sel(i)
                Psel.Sel(i) = 1
            Next
        ElseIf wSel = 999 Then
            For i As Integer = 1 To 選択数
                ReDim Preserve Psel.Sel(i)
                If CType(Page.FindControl("SEL_" & i.ToString("000")), CheckBox).Checked = True Then
                    Psel.Sel(i) = 1
                Else
                    Psel.Sel(i) = 0

                End If
            Next
        Else
            For i As Integer = 1 To 選択数
                ReDim Preserve Psel.Sel(i)
                If i = wSel Then
                    Psel.Sel(i) = 1
                Else
                    Psel.Sel(i) = 0

                End If
            Next
        End If
        ' Psel is created fresh with each request, so the stored selection never carries entries
        ' from an earlier request.
        Session("PriSel") = Psel
    End Sub

End Class
End Namespace
