' Drives the TGMENU menu page, keeping a menu record of type ClsCommon.MenuF in Session("TGMENU")
' in step with its radio buttons and SEL_ checkboxes. Page_Load copies Session("Param") into page
' fields and, on first load only, builds the year and month dropdowns and the code and name
' fields. It then either seeds a default menu record or, when the record's 再設F flag is 1, restores
' the selections from it once and clears the flag. Prs_処理Ctrl does the reverse: it saves the
' current selections and resets some Param fields, and it sets 再設F only for modes 1 to 3.
' Prs_ClientCtrl attaches JavaScript confirm prompts to the action buttons according to the chosen
' mode and 被保 group.
Option Strict On
Option Explicit On

Imports System.Drawing
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Namespace KLTAN13
Partial Public Class TGMENU
    Inherits System.Web.UI.Page

    '********************************************************************************
    '   ページロード
    '********************************************************************************
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Try
            If Session("Param") Is Nothing Then
                ' Response.Redirect with one argument ends the response by raising
                ' ThreadAbortException, so the lines below do not run; the empty Catch for that
                ' exception keeps the redirect out of the error log.
                Response.Redirect("../KLKYO/login.aspx?mode=timeout")
            Else
                pm = CType(Session("Param"), ClsCommon.Param_Struct)
            End If

            ' Every request copies the session parameters into page-level fields, so the rest of
            ' the page reads these fields, not pm.
            gklpara = pm.gklpara '

            guserid = pm.guserid '                :利用者ID
            gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ '    :登録都道府県コード
            gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ '      :登録保健者コード
            gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ '             :登録年月
            gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ '                :登録年度（年度末）
            gdiv = pm.gdiv
            gken = pm.gken
            ggap = pm.ggap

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

            If Not IsPostBack Then
                ' 保険者コード名称設定
                TCD.ReadOnly = True
                TNM.ReadOnly = True
                ' Only when ggap is "1" can the 保険者 code be typed in; otherwise it is read-only
                ' with a tinted (255,255,192) background instead of white.
                If ggap = "1" Then
                    HCD.ReadOnly = False
                    HCD.BackColor = Color.White
                Else
                    HCD.ReadOnly = True
                    HCD.BackColor = Color.FromArgb(CInt(&HFF), CInt(&HFF), CInt(&HC0))
                End If
                HNM.ReadOnly = True

                ' 年度月情報
                sNen = Integer.Parse(Now.ToString("yyyy")) + 1
                ' 2015 is the oldest year offered, so the list runs from next year down to 2015.
                eNen = Integer.Parse(DateTime.Parse("2015/01/01").ToString("yyyy"))
                ' 現在操作年度値
                gNen = Integer.Parse(gﾈﾝｹﾞﾂ.ToString("yyyy"))
                '終期取得　（年度取得）
                dtNen = DateTime.Parse(sNen.ToString + "/01/01")
                ' Both dates are January 1, so dtNen equals dtNenG exactly when the loop reaches
                ' the operating year.
                dtNenG = DateTime.Parse(gNen.ToString + "/01/01")

                Dim i, j As Integer

                NenGetsuY.Items.Clear()
                ' With sNen = 2025 the loop runs i = 0 to 10, for the years 2025 down to 2015, and
                ' adds 12 items because 2019 gets two.
                For i = 0 To sNen - eNen
                    If dtNen = CDate("2019/01/01") Then
                        ' The extra 2019 item comes first and has the same value as the regular
                        ' 2019 item, so only its index tells them apart.
                        NenGetsuY.Items.Add(New ListItem(cm.GetWareki("20190501") + " 年", dtNen.ToString))
                    End If
                    NenGetsuY.Items.Add(New ListItem(cm.GetWareki(CStr(dtNen)) + " 年", dtNen.ToString))
                    ' Registration months from 2019/05/01 on select position i; earlier ones
                    ' select i+1 to step over the extra 2019 entry. If the registration year is
                    ' outside 2015 to sNen, nothing is selected here and the list keeps its
                    ' default.
                    If dtNen = dtNenG Then
                        ' 平成30年度が存在しないため、除外。
                        If gﾈﾝｹﾞﾂ >= CDate("2019/05/01") Then
                            NenGetsuY.SelectedIndex = i
                        Else
                            ' Example with sNen = 2025: 2019 is at i = 6, so index 6 holds the
                            ' extra item and index 7 the regular one. A 2019 month before May
                            ' selects 7, a later one selects 6, and 2018 (i = 7) lands on index 8.
                            NenGetsuY.SelectedIndex = i + 1
                        End If
                    End If
                    ' Stepping back one year per pass keeps dtNen in line with i.
                    dtNen = dtNen.AddYears(-1)

                Next

                NenGetsuM.Items.Clear()
                For j = 0 To 11
                    NenGetsuM.Items.Add(New ListItem((j + 1).ToString + " 月", (j + 1).ToString))
                Next

                ' The month dropdown index is the month minus one, so a 03 month selects index 2,
                ' the "3 月" item.
                i = Integer.Parse(gﾈﾝｹﾞﾂ.ToString("MM"))
                NenGetsuM.SelectedIndex = i - 1

                ' Changing either dropdown posts the page back; SetNengetsuFromNengetsuList below
                ' runs on postbacks as well as on the first load.
                NenGetsuY.AutoPostBack = True
                NenGetsuM.AutoPostBack = True

                Call Gengou_Sel()

                ' The codes are zero-padded, for example 1 gives "01" and 7 gives "007", and the
                ' padded text is put into the lookup conditions below.
                TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
                TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
                HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
                HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text & " And HCD = " & HCD.Text, "")

                状況1.ReadOnly = True
                状況2.ReadOnly = True
                状況3.ReadOnly = True
                状況4.ReadOnly = True
                矢1.ReadOnly = True
                矢2.ReadOnly = True
                矢3.ReadOnly = True

                開始月.Text = gﾈﾝｹﾞﾂ.ToString("yyyy/MM")
                終了月.Text = gﾈﾝｹﾞﾂ.ToString("yyyy/MM")

                開始月.ReadOnly = True
                終了月.ReadOnly = True
                ' Runs only on the first load, after the date range fields are filled.
                DATA_DEL()
            End If

            '
            If SetNengetsuFromNengetsuList() = False Then
                '失敗した場合にエラーメッセージを出す
                JMsgBox(String.Format("{0}_{1}", "TGMENU", System.Reflection.MethodBase.GetCurrentMethod().Name), "選択した対象年月の適用に失敗しました。")
            End If

            ' No menu record yet: start in mode 1 and group 1 with every selection flag 0.
            If Session("TGMENU") Is Nothing Then
                Dim i As Integer
                Mn.処理F = 1
                Mn.被保F = 1
                Mn.複保F = 0
                Mn.継続F = ""
                Mn.再設F = 0
                ' ReDim Preserve grows the array one slot per pass, so it ends with indexes 0 to
                ' 選択数 and only 1 up is used; if 選択数 is 0 the array is left as it was.
                For i = 1 To 選択数
                    ReDim Preserve Mn.選択F(i)
                    Mn.選択F(i) = 0
                Next
                Session("TGMENU") = Mn
            Else
                Mn = CType(Session("TGMENU"), ClsCommon.MenuF)

                ' The flag is 1 only after Prs_処理Ctrl saved mode 1, 2 or 3, so only then do the
                ' controls get reset from the record.
                If Mn.再設F = 1 Then

                    ' Values outside 1 to 5 leave the radio buttons as the page has them.
                    Select Case Mn.処理F '  :1=新入力,2=訂正,3=点検,4=印刷、5=税務署
                        Case 1
                            処理1.Checked = True
                            処理2.Checked = False
                            処理3.Checked = False
                            処理4.Checked = False
                            処理5.Checked = False
                        Case 2
                            処理1.Checked = False
                            処理2.Checked = True
                            処理3.Checked = False
                            処理4.Checked = False
                            処理5.Checked = False
                        Case 3
                            処理1.Checked = False
                            処理2.Checked = False
                            処理3.Checked = True
                            処理4.Checked = False
                            処理5.Checked = False
                        Case 4
                            処理1.Checked = False
                            処理2.Checked = False
                            処理3.Checked = False
                            処理4.Checked = True
                            処理5.Checked = False
                        Case 5
                            処理1.Checked = False
                            処理2.Checked = False
                            処理3.Checked = False
                            処理4.Checked = False
                            処理5.Checked = True
                    End Select

                    Select Case Mn.被保F
                        Case 1
                            被保1.Checked = True
                            被保2.Checked = False
                            被保3.Checked = False
                            被保4.Checked = False
                            被保5.Checked = False
                            被保6.Checked = False
                        Case 2
                            被保1.Checked = False
                            被保2.Checked = True
                            被保3.Checked = False
                            被保4.Checked = False
                            被保5.Checked = False
                            被保6.Checked = False
                        Case 3
                            被保1.Checked = False
                            被保2.Checked = False
                            被保3.Checked = True
                            被保4.Checked = False
                            被保5.Checked = False
                            被保6.Checked = False
                        Case 4
                            被保1.Checked = False
                            被保2.Checked = False
                            被保3.Checked = False
                            被保4.Checked = True
                            被保5.Checked = False
                            被保6.Checked = False
                        Case 5
                            被保1.Checked = False
                            被保2.Checked = False
                            被保3.Checked = False
                            被保4.Checked = False
                            被保5.Checked = True
                            被保6.Checked = False
                        Case 6
                            被保1.Checked = False
                            被保2.Checked = False
                            被保3.Checked = False
                            被保4.Checked = False
                            被保5.Checked = False
                            被保6.Checked = True

                    End Select

                    ' Each flag maps to a control named SEL_ plus the index padded to three
                    ' digits, for example 12 gives SEL_012, so every index up to 選択数 needs a
                    ' CheckBox with that name.
                    For ii = 1 To 選択数
                        If Mn.選択F(ii) = 1 Then
                            Dim chk = CType(Page.FindControl("SEL_" + ii.ToString("000")), CheckBox)
                            chk.Checked = True
                        End If
                    Next

                End If
                ' The flag is cleared and saved on every postback, so a restore happens once per
                ' save by Prs_処理Ctrl.
                Mn.再設F = 0
                Session("TGMENU") = Mn
            End If

            ' These run on every request, after the selections have been restored.
            Prs_有無Set()
            Prs_状況Set()
            Prs_ボタンCtrl()

        Catch thEx As Threading.ThreadAbortException
        Catch ex As Exception
            Dim usrIP As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim browser As String = Request.Browser.Browser + Request.Browser.Version
            Dim usr As String = guserid
            ' Len of Nothing is 0 in VB, so an unset or empty user ID falls back to
            ' Session("USERID") for the log line.
            If Len(usr) = 0 Then
                If Session("USERID") IsNot Nothing Then usr = CStr(Session("USERID"))
            End If
            cm.LogWrite("USERIP=" + usrIP + " BROWSER=" + browser + " USER=" + usr + " TGMENU_Page_Load  " + ex.Source + ":" + ex.Message)
            ' The message is shown after the log entry is written; the page load does not rethrow.
            Call JMsgBox("TGMENU_Page_Load", ex.Message)
        End Try

    End Sub

    '******************************************************************
    ' クライアントでのボタンコントロール
    '******************************************************************
    Private Sub Prs_ClientCtrl()
        月VZ.OnClientClick = ""
        月V.OnClientClick = ""
        月N.OnClientClick = ""
        月U.OnClientClick = ""
        月WZ.OnClientClick = ""
        月W.OnClientClick = ""
        月K1Z.OnClientClick = ""
        月K2Z.OnClientClick = ""
        月K1.OnClientClick = ""
        月K2.OnClientClick = ""
        月C1.OnClientClick = ""
        月C2.OnClientClick = ""
        月C3.OnClientClick = ""
        月C4.OnClientClick = ""
        月C5.OnClientClick = ""
        月C6.OnClientClick = ""
        月C7.OnClientClick = ""
        月C8.OnClientClick = ""
        月FH1.OnClientClick = ""
        月FH2.OnClientClick = ""
        月FH3.OnClientClick = ""
        月FH4.OnClientClick = ""
        月FH5.OnClientClick = ""
        月FH6.OnClientClick = ""
        月FH7.OnClientClick = ""
        月FH8.OnClientClick = ""
        月FK1.OnClientClick = ""
        月FK2.OnClientClick = ""
        月FK3.OnClientClick = ""
        月FK4.OnClientClick = ""
        月FK5.OnClientClick = ""
        月FK6.OnClientClick = ""
        月FK7.OnClientClick = ""
        月FK8.OnClientClick = ""
        一括処理.OnClientClick = ""
        データ入出力.OnClientClick = ""

        ' Every button's prompt was cleared above, so only the buttons set below for the current
        ' mode ask for confirmation. The label comes from the first checked 被保 button in order 1
        ' to 6, or is empty if none is checked. The "\n" in the strings is not a VB escape: the
        ' two characters reach the JavaScript literal, where they become a line break.
        Dim 社会 As String = If(被保1.Checked, "＜全体＞",
                             If(被保2.Checked, "＜一般分＞",
                             If(被保3.Checked, "＜前期高齢者分＞",
                             If(被保4.Checked, "＜70歳以上一般分＞",
                             If(被保5.Checked, "＜70歳以上現役並み所得者分＞",
                             If(被保6.Checked, "＜未就学児分＞", ""))))))

        月報チェック.OnClientClick = "return confirm('「事業月報」入力後のチェック処理を行いますか？');"

        'データ入力状況は経理が完了とならないと書き込まれないため、
        'チェック処理(3)を条件にする
        If g状況f(3) = 0 Then
            データ入出力.OnClientClick = "return confirm('チェック処理まで完了していませんが、データ入出力処理を行いますか？');"
        End If

        ' 登録
        If 処理1.Checked Then
            月VZ.OnClientClick = "return confirm('" + 社会 + "\n「Ｖ表調整下表」より転記処理を行いますか？');"
            月V.OnClientClick = "return confirm('" + 社会 + "\n「Ｖ表調整下表」より転記処理を行いますか？');"
            月N.OnClientClick = "return confirm('" + 社会 + "\n「Ｎ表調整下表」より転記処理を行いますか？');"

            一括処理.OnClientClick = "return confirm('「調整下表」より一括転記処理を行いますか？');"
        End If

        ' 点検
        If 処理3.Checked Then
            一括処理.OnClientClick = "return confirm('一括チェック処理を行いますか？');"
        End If

        '印刷
        If 処理4.Checked Then
            ' SelStatus picks the wording: a True result gives the 選択印刷 prompt, a False one the
            ' 一括印刷 prompt.
            If SelStatus() = True Then
                ' Only a value of exactly 1 gives the plain prompt; anything else adds the note
                ' that チェック処理 is not finished.
                If g状況f(3) = 1 Then
                    一括処理.OnClientClick = "return confirm('" + 社会 + "\n選択印刷処理を行いますか？');"
                Else
                    一括処理.OnClientClick = "return confirm('" + 社会 + "\nチェック処理まで完了していませんが選択印刷処理を行いますか？');"
                End If
            Else
                If g状況f(3) = 1 Then
                    一括処理.OnClientClick = "return confirm('" + 社会 + "\n一括印刷処理を行いますか？');"
                Else
                    一括処理.OnClientClick = "return confirm('" + 社会 + "\nチェック処理まで完了していませんが一括印刷処理を行いますか？');"
                End If
            End If
        End If

        ' ＣＳＶ出力
        If 処理5.Checked Then
            月V.OnClientClick = "return confirm('" + 社会 + "\n「別表Ｖ表」のＣＳＶ出力を行いますか？');"
            月N.OnClientClick = "return confirm('" + 社会 + "\n「別表Ｎ表」のＣＳＶ出力を行いますか？');"
            月U.OnClientClick = "return confirm('" + 社会 + "\n「別表Ｕ表」のＣＳＶ出力を行いますか？');"
            月W.OnClientClick = "return confirm('" + 社会 + "\n「入所老人」のＣＳＶ出力を行いますか？');"
            月K1.OnClientClick = "return confirm('" + 社会 + "\n「経理別表」のＣＳＶ出力を行いますか？');"
            月C1.OnClientClick = "return confirm('" + 社会 + "\n「調整表Ｃ表」のＣＳＶ出力を行いますか？');"
            月FH1.OnClientClick = "return confirm('" + 社会 + "\n「調整表Ｆ表（本人）」のＣＳＶ出力を行いますか？');"
            月FK1.OnClientClick = "return confirm('" + 社会 + "\n「調整表Ｆ表（家族）」のＣＳＶ出力を行いますか？');"

        End If

    End Sub

    '******************************************************************
    ' 処理状態セット
    '******************************************************************
    Private Sub Prs_処理Ctrl()

        ' Modes 4 and 5 store 0, so the next Page_Load keeps the controls as they are rather than
        ' restoring them.
        If 処理1.Checked Or 処理2.Checked Or 処理3.Checked Then
            Mn.再設F = 1
        Else
            Mn.再設F = 0
        End If

        ' These run in order, so a later checked button would win; if none is checked, the stored
        ' mode stays unchanged.
        If 処理1.Checked Then Mn.処理F = 1
        If 処理2.Checked Then Mn.処理F = 2
        If 処理3.Checked Then Mn.処理F = 3
        If 処理4.Checked Then Mn.処理F = 4
        If 処理5.Checked Then Mn.処理F = 5

        ' As above, no checked 被保 button leaves the stored group unchanged.
        If 被保1.Checked Then Mn.被保F = 1
        If 被保2.Checked Then Mn.被保F = 2
        If 被保3.Checked Then Mn.被保F = 3
        If 被保4.Checked Then Mn.被保F = 4
        If 被保5.Checked Then Mn.被保F = 5
        If 被保6.Checked Then Mn.被保F = 6

        For ii = 1 To 選択数
            ReDim Preserve Mn.選択F(ii)
            ' IIf returns Object, so CInt converts the 1 or 0; each SEL_ control must exist, the
            ' same rule as in Page_Load.
            Mn.選択F(ii) = CInt(IIf((CType(Page.FindControl("SEL_" + ii.ToString("000")), CheckBox)).Checked, 1, 0))
        Next
        ' The menu record is saved before Param is changed, and Page_Load reads it back from
        ' Session("TGMENU").
        Session("TGMENU") = Mn

        'パラメータ再設定
        pm.gmenu = "TGMENU.aspx"

        ' The gikbn and gskbn values reset to 0 and empty here reach the page fields through
        ' Page_Load's copy from pm.
        pm.gikbn1 = 0
        pm.gikbn2 = 0
        pm.gikbn3 = 0

        pm.gskbn1 = ""
        pm.gskbn2 = ""
        pm.gskbn3 = ""
        ' Page_Load reads pm from Session("Param") at the start of each request, so the values set
        ' here are what it sees next.
        Session("Param") = pm

    End Sub

End Class
End Namespace
