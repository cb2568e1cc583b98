' Implements the load and menu-state logic of a menu page. Page_Load copies the session's
' Param_Struct into page fields, and sends the user to the login page when it is missing. On the
' first request it builds the year/month dropdowns and locks the code fields. On every request it
' syncs the radio buttons and SEL_ checkboxes with the MenuF object kept in Session("TKMENU"), and
' shows or hides controls by gﾈﾝｹﾞﾂ. Prs_処理Ctrl writes the current choices back into that object
' and sets 再設F, so the next Page_Load restores them once and then clears the flag. Prs_ClientCtrl
' attaches confirm dialogs that depend on the same choices.
Option Strict On

Imports System.Web.UI.WebControls

Namespace KLTAN13
Partial Public Class TKMENU
    Inherits System.Web.UI.Page

    '共通クラスのインスタンス--必ず戻すこと

    ''' <summary>
    ''' 初期処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try

            If Session("Param") Is Nothing Then
                ' Response.Redirect(url) ends the response by raising ThreadAbortException, which
                ' the empty first Catch absorbs, so a timeout redirect is not logged or shown as
                ' an error.
                Response.Redirect("../KLKYO/login.aspx?mode=timeout")
            Else
                'Param情報の引継ぎ(全画面に引き継がなければならない情報)
                pm = CType(Session("Param"), ClsCommon.Param_Struct)
            End If

            ' These page-level copies let the rest of the page's code read the session values
            ' without casting Session("Param") again.
            gklpara = pm.gklpara
            guserid = pm.guserid
            gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ
            gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ
            gdiv = pm.gdiv
            gken = pm.gken
            ggap = pm.ggap

            ' Prs_処理Ctrl later overwrites gmenu and the kbn values on pm before storing pm back in
            ' the session.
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
            '-------------------------------------------------
            If IsPostBack = False Then
                ''リードオンリー設定（被保険者コード以外）
                TCD.ReadOnly = True
                TNM.ReadOnly = True
                ' Only ggap "1" makes HCD editable, with a white background; every other value
                ' locks it and gives it a pale yellow background.
                If ggap = "1" Then
                    HCD.ReadOnly = False
                    HCD.BackColor = Drawing.Color.White
                Else
                    HCD.ReadOnly = True
                    HCD.BackColor = Drawing.Color.FromArgb(255, 255, 192)
                End If

                HNM.ReadOnly = True

                '西暦設定用（2015年以降 〜 翌年）
                sNen = Integer.Parse(Now().ToString("yyyy")) + 1
                ' The list runs from next year down to 2015. With current year Y, sNen = Y + 1 and
                ' the loop makes Y - 2013 passes, plus one extra entry when 2019 is in range.
                eNen = Integer.Parse(Date.Parse("2015/01/01").ToString("yyyy"))

                ' dtNenG is compared with each listed year to choose the entry to select. If
                ' gﾈﾝｹﾞﾂ's year is outside the range, the loop selects nothing.
                gNen = Integer.Parse(gﾈﾝｹﾞﾂ.ToString("yyyy"))

                dtNen = Date.Parse(sNen.ToString() + "/01/01")
                dtNenG = Date.Parse(gNen.ToString() + "/01/01")

                '年号点表示用データ生成（年号）
                NenGetsuY.Items.Clear()
                For icnt = 0 To sNen - eNen
                    ' In the 2019 pass two entries are added with the same Value, so only their
                    ' position tells them apart.
                    If dtNen = CDate("2019/01/01") Then
                        ' 2019年05月1日を追加
                        NenGetsuY.Items.Add(New System.Web.UI.WebControls.ListItem(cm.GetWareki("20190501") & " 年", dtNen.ToString()))
                    End If
                    NenGetsuY.Items.Add(New System.Web.UI.WebControls.ListItem(cm.GetWareki(CStr(dtNen)) & " 年", dtNen.ToString()))
                    ' Once the extra 2019 entry exists, every item from 2019 down sits at index
                    ' icnt + 1. Index icnt then points at the entry listed just above it. Target
                    ' months from 2019/05/01 on take icnt; earlier ones take icnt + 1.
                    If dtNen = dtNenG Then
                        If gﾈﾝｹﾞﾂ >= CDate("2019/05/01") Then
                            ' Example with sNen = 2021: 2019 is reached at icnt = 2, so the extra
                            ' entry lands at index 2 and the regular 2019 entry at 3. A gﾈﾝｹﾞﾂ of
                            ' 2019/04 therefore selects 3.
                            NenGetsuY.SelectedIndex = icnt
                        Else
                            NenGetsuY.SelectedIndex = icnt + 1
                        End If
                    End If
                    ' Stepping back one year per pass keeps the list newest first.
                    dtNen = dtNen.AddYears(-1)
                Next

                '年月表示用データ生成（月）
                NenGetsuM.Items.Clear()
                For icnt = 0 To 11
                    ' The display text is "N 月" and the value is the plain number without zero
                    ' padding, from 1 to 12.
                    NenGetsuM.Items.Add(New System.Web.UI.WebControls.ListItem((icnt + 1).ToString + " 月", (icnt + 1).ToString))
                Next

                ' The month of gﾈﾝｹﾞﾂ gives the zero-based index, e.g. "07" → 7 → SelectedIndex 6.
                Dim ii As Integer = Integer.Parse(gﾈﾝｹﾞﾂ.ToString("MM"))
                NenGetsuM.SelectedIndex = ii - 1
                ' A change in either list posts back. The lists are not rebuilt on postback, so
                ' SetNengetsuFromNengetsuList reads the user's choice.
                NenGetsuY.AutoPostBack = True
                NenGetsuM.AutoPostBack = True

                ' Runs only after both lists are filled and their selections set.
                Gengou_Sel()

                '画面の項目制御
                TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
                ' The codes are zero-padded (two digits for TCD, three for HCD), and that padded
                ' text is shown and also placed in the lookup conditions.
                TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
                HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
                HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text & " And HCD = " & HCD.Text, "")
                状況1.ReadOnly = True
                状況2.ReadOnly = True
                状況3.ReadOnly = True
                矢1.ReadOnly = True
                矢2.ReadOnly = True
                開始月.Text = gﾈﾝｹﾞﾂ.ToString("yyyy/MM")
                終了月.Text = gﾈﾝｹﾞﾂ.ToString("yyyy/MM")
                開始月.ReadOnly = True
                終了月.ReadOnly = True
            End If

            ' ドロップダウンに選択されている対象年月を取得する
            If Not SetNengetsuFromNengetsuList() Then
                ' This runs on every request, including postbacks. On failure only a message is
                ' shown and loading continues.
                JMsgBox(String.Format("{0}_{1}", "TKMENU", System.Reflection.MethodBase.GetCurrentMethod().Name), "選択した対象年月の適用に失敗しました。")
            End If

            'メニューフラグ格納クラス
            If Session("TKMENU") Is Nothing Then
                '初期値の設定と内容の格納
                Mn.処理F = 1
                ' First visit defaults: 処理F 1 and 被保F 1 correspond to 処理1 and 被保1, and 再設F 0 means
                ' nothing is restored.
                Mn.被保F = 1
                Mn.複保F = 0
                Mn.継続F = ""
                Mn.再設F = 0

                For icnt = 1 To 選択数
                    ' The array grows one slot per pass to upper bound 選択数. Slots 1 to 選択数 are
                    ' zeroed and slot 0 is never written.
                    ReDim Preserve Mn.選択F(icnt)
                    Mn.選択F(icnt) = 0
                Next
                Session("TKMENU") = Mn
            Else
                Mn = CType(Session("TKMENU"), ClsCommon.MenuF)

                '再設定
                If Mn.再設F = 1 Then
                    '状態を更新

                    Select Case Mn.処理F
                        ' A 処理F outside 1 to 4 matches no case, and the radio buttons keep their
                        ' current state.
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

                    ' A 被保F outside 1 to 5 likewise leaves the radio buttons untouched.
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

                    For icnt = 1 To 選択数
                        If Mn.選択F(icnt) = 1 Then
                            ' The control name is built as "SEL_" plus three digits, e.g. icnt 7 →
                            ' "SEL_007". Flags of 0 leave the box as it is. A missing control
                            ' yields Nothing, and the property access then raises into the outer
                            ' Catch.
                            DirectCast(Page.FindControl("SEL_" + icnt.ToString("000")), CheckBox).Checked = True
                        End If
                    Next
                End If
                ' The flag is cleared in either case, so a restore happens only on the first load
                ' after Prs_処理Ctrl sets it.
                Mn.再設F = 0
                'メニューフラグ格納クラス
                Session("TKMENU") = Mn
            End If

            ' The two date gates are separate: a gﾈﾝｹﾞﾂ of 2023/05 shows the V89 controls and
            ' SEL_027/028 but still hides the N89 ones.
            If gﾈﾝｹﾞﾂ >= CDate("2023/05/01") Then
                様V89A.Visible = True
                様V89N.Visible = True
                有無V89A.Visible = True
                有無V89N.Visible = True
                SEL_027.Visible = True
                SEL_028.Visible = True
            Else
                様V89A.Visible = False
                様V89N.Visible = False
                有無V89A.Visible = False
                有無V89N.Visible = False
                SEL_027.Visible = False
                SEL_028.Visible = False
            End If

            ' From 2023/06 on, the N89 controls and SEL_029/030 appear as well.
            If gﾈﾝｹﾞﾂ >= CDate("2023/06/01") Then
                様N89A.Visible = True
                様N89N.Visible = True
                有無N89A.Visible = True
                有無N89N.Visible = True
                SEL_029.Visible = True
                SEL_030.Visible = True
            Else
                様N89A.Visible = False
                様N89N.Visible = False
                有無N89A.Visible = False
                有無N89N.Visible = False
                SEL_029.Visible = False
                SEL_030.Visible = False
            End If

            'リターンされてきた時点で、入力要支援者に有りが存在するならば、選択欄へのチェックを自動的に実施する
            Prs_有無Set()

            '状況の設定
            Prs_状況Set()

            ' Runs last, after visibility, the 有無 checks and the status have been set for this
            ' request.
            Prs_ボタンCtrl()

        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            ' The log line records the client IP, the browser name and version, and the user.
            Dim UserIP As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim BROWSER As String = Request.Browser.Browser & Request.Browser.Version
            Dim USER As String = guserid
            ' An unset guserid also compares equal to "" in VB, so an error raised before guserid
            ' is copied still falls back to Session("USERID").
            If USER = "" AndAlso Not Session("USERID") Is Nothing Then
                USER = CType(Session("USERID"), String)
            End If
            cm.LogWrite("USERIP=" & UserIP & " BROWSER=" & BROWSER & " USER=" & USER & " TKMENU_Page_Load  " & ex.Source & ":" & ex.Message)
            ' After logging, the exception message is shown to the user and the page keeps
            ' rendering.
            JMsgBox("TKMENU_Page_Load", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' クライアント制御
    ''' </summary>
    Private Sub Prs_ClientCtrl()

        'メニュー用
        様V10.OnClientClick = ""
        様V21.OnClientClick = ""
        様V88A.OnClientClick = ""
        様V88N.OnClientClick = ""
        様V41.OnClientClick = ""
        様V51.OnClientClick = ""
        様V80.OnClientClick = ""
        様V81.OnClientClick = ""
        様V82N.OnClientClick = ""
        様V82A.OnClientClick = ""
        様V86.OnClientClick = ""
        様V87.OnClientClick = ""
        様V88.OnClientClick = ""
        様N10.OnClientClick = ""
        様N21.OnClientClick = ""
        様N88A.OnClientClick = ""
        様N88N.OnClientClick = ""
        様N41.OnClientClick = ""
        様N51.OnClientClick = ""
        様N80.OnClientClick = ""
        様N81.OnClientClick = ""
        様N82N.OnClientClick = ""
        様N82A.OnClientClick = ""
        様N86.OnClientClick = ""
        様N87.OnClientClick = ""
        様N88.OnClientClick = ""
        一括処理.OnClientClick = ""

        'アラート
        Dim strAlt As String = ""

        '処理メニュー（アラート）
        If 被保1.Checked = True Then
            ' strAlt takes the label of the first checked 被保 option and stays empty when none is
            ' checked. It is prefixed to the print and CSV confirmations below.
            strAlt = "＜全体＞"
        ElseIf 被保2.Checked = True Then
            strAlt = "＜前期高齢者分＞"
        ElseIf 被保3.Checked = True Then
            strAlt = "＜70歳以上一般分＞"
        ElseIf 被保4.Checked = True Then
            strAlt = "＜70歳以上現役並み所得者分＞"
        ElseIf 被保5.Checked = True Then
            strAlt = "＜未就学児分＞"
        End If

        ' This confirmation has no strAlt prefix. If 処理3 is also checked, its later assignment
        ' replaces this one.
        If 処理2.Checked = True Then
            一括処理.OnClientClick = "return confirm('一括更新処理を行いますか？');"
        End If

        If 処理3.Checked = True Then
            ' SelStatus chooses the selective-print wording over the bulk-print wording.
            If SelStatus() Then
                ' Any g状況f(2) other than 1 switches to the wording that warns the update step has
                ' not finished.
                If g状況f(2) = 1 Then
                    一括処理.OnClientClick = "return confirm('" + strAlt + "\n選択印刷処理を行いますか？');"
                Else
                    一括処理.OnClientClick = "return confirm('" + strAlt + "\n更新処理まで完了していませんが選択印刷処理を行いますか？');"
                End If
            Else
                If g状況f(2) = 1 Then
                    一括処理.OnClientClick = "return confirm('" + strAlt + "\n一括印刷処理を行いますか？');"
                Else
                    一括処理.OnClientClick = "return confirm('" + strAlt + "\n更新処理まで完了していませんが一括印刷処理を行いますか？');"
                End If
            End If

        End If

        ' Only these eight CSV buttons get a confirmation. The other 様 buttons keep the empty
        ' handler set at the top. The "\n" in each VB literal stays a backslash-n, which
        ' JavaScript reads as a line break inside confirm().
        If 処理4.Checked = True Then
            様V10.OnClientClick = "return confirm('" + strAlt + "\n「Ｖ表調整下表【No.１】」のＣＳＶ出力を行いますか？');"
            様V41.OnClientClick = "return confirm('" + strAlt + "\n「Ｖ表調整下表【No.２】」のＣＳＶ出力を行いますか？');"
            様V81.OnClientClick = "return confirm('" + strAlt + "\n「Ｖ表調整下表【No.３】」のＣＳＶ出力を行いますか？');"
            様V87.OnClientClick = "return confirm('" + strAlt + "\n「Ｖ表調整下表【No.４】」のＣＳＶ出力を行いますか？');"
            様N10.OnClientClick = "return confirm('" + strAlt + "\n「Ｎ表調整下表【No.１】」のＣＳＶ出力を行いますか？');"
            様N41.OnClientClick = "return confirm('" + strAlt + "\n「Ｎ表調整下表【No.２】」のＣＳＶ出力を行いますか？');"
            様N82N.OnClientClick = "return confirm('" + strAlt + "\n「Ｎ表調整下表【No.３】」のＣＳＶ出力を行いますか？');"
            様N88.OnClientClick = "return confirm('" + strAlt + "\n「Ｎ表調整下表【No.４】」のＣＳＶ出力を行いますか？');"
        End If

    End Sub

    ''' <summary>
    ''' 処理制御
    ''' </summary>
    Private Sub Prs_処理Ctrl()
        If 処理1.Checked = True Or 処理2.Checked = True Then
            ' Only 処理1 and 処理2 ask the next Page_Load to restore the radio buttons and checkboxes.
            ' 処理3 and 処理4 leave them at their defaults.
            Mn.再設F = 1
        Else
            Mn.再設F = 0
        End If

        '処理制御
        If 処理1.Checked Then Mn.処理F = 1
        ' If more than one is checked, the last matching line decides the stored value.
        If 処理2.Checked Then Mn.処理F = 2
        If 処理3.Checked Then Mn.処理F = 3
        If 処理4.Checked Then Mn.処理F = 4
        '被保険者
        If 被保1.Checked Then Mn.被保F = 1
        ' The 被保 options follow the same rule, giving 1 to 5.
        If 被保2.Checked Then Mn.被保F = 2
        If 被保3.Checked Then Mn.被保F = 3
        If 被保4.Checked Then Mn.被保F = 4
        If 被保5.Checked Then Mn.被保F = 5

        '選択内容オブジェクト化
        For icnt = 1 To 選択数
            ReDim Preserve Mn.選択F(icnt)
            ' Each slot becomes 1 for a checked SEL_ box and 0 otherwise, the same encoding
            ' Page_Load reads when 再設F is 1.
            Mn.選択F(icnt) = CInt(IIf(DirectCast(Page.FindControl("SEL_" + icnt.ToString("000")), CheckBox).Checked, 1, 0))
        Next

        '状態の保存
        Session("TKMENU") = Mn

        ' pm is stored back with this page as gmenu and cleared kbn values, so later pages see no
        ' leftover selection from earlier screens.
        pm.gmenu = "TKMENU.aspx"
        pm.gikbn1 = 0
        pm.gikbn2 = 0
        pm.gikbn3 = 0
        pm.gskbn1 = ""
        pm.gskbn2 = ""
        pm.gskbn3 = ""
        Session("Param") = pm
    End Sub

End Class
End Namespace
