' Runs the monthly-report buttons of the TGMENU page. Each Click handler resets the screen state
' and stores its report parameters, then acts on whichever of the update (処理2), print (処理4) and
' CSV (処理5) options is checked. The update path has several steps: mae prepares data for one or
' more table names and is closed, then kou opens, receives the g-prefixed selection values, runs
' the report's update method and closes. The page then redirects to that report's edit screen. The
' print path picks a layout, opens TPRINT.aspx, calls tan.TTS印 and logs the action, and the CSV
' path, where present, checks dates before naming the output file.
Namespace KLTAN13
Partial Public Class TGMENU
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Unlike the other handlers, this one calls TAN前_別月 rather than TAN前_別月2. It also picks one of
    ''' three kou update methods and edit pages from gﾈﾝｹﾞﾂ.
    ''' </summary>
    Protected Sub 月U_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 月U.Click
        Dim c_dtok As Boolean = True
        ' Every handler in this class calls Prs_処理Ctrl before Prs_ParamSet, so the parameters are
        ' stored after the screen reset.
        Call Prs_処理Ctrl()           '画面初期処理
        'パラメータ設定
        Call Prs_ParamSet("U", 0, 9)
        'データ作成
        If 処理2.Checked Then        '更新処理
            ' mae is opened only around its TAN前_ call and closed before kou opens, so the two
            ' connections are never open at the same time in these handlers.
            mae.Open()    '接続オープン

            ' The trailing Mn.複保F, 1, 887 arguments are the same in every handler here and are
            ' passed again to tan.TTS印 in the print path.
            Call mae.TAN前_別月("別表U", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1,
                Mn.複保F, 1, 887)
            mae.Close()

            ' kou's update methods are called here without arguments, so the selection reaches kou
            ' through these field assignments, and they must come before the update call.
            kou.Open()
            kou.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            ' The bands are tested newest first and the first true test wins. A month on or after
            ' the later cutoff runs 別U更新02 and never reaches the earlier test, and only months
            ' before both cutoffs fall through to 別U更新.
            If gﾈﾝｹﾞﾂ >= "2023/06/01" Then
                kou.別U更新02()
            ElseIf gﾈﾝｹﾞﾂ >= "2018/07/01" Then
                kou.別U更新01()
            Else
                kou.別U更新()
            End If

            kou.Close()

            ' These tests repeat the update bands above, so the edit page always matches the
            ' update variant that just ran; change both chains together.
            If gﾈﾝｹﾞﾂ >= "2023/06/01" Then
                ' Response.Redirect ends the current response, so when 処理2 is checked, the print
                ' and CSV branches below do not run on the same click.
                Response.Redirect("別U画面02.aspx")
            ElseIf gﾈﾝｹﾞﾂ >= "2018/07/01" Then
                Response.Redirect("別U画面01.aspx")
            Else
                Response.Redirect("別U画面.aspx")
            End If
        End If

        ' The print branch is tested separately from the update branch, but in practice it only
        ' runs when 処理2 is unchecked, because the update path redirects.
        If 処理4.Checked Then '印刷
            ' Each handler passes its own PriSelSet value (4 through 11 across this class), which
            ' selects what TPRINT.aspx prints.
            Call PriSelSet(4)
            '印刷
            Call Window_Open("TPRINT.aspx?P=T2", "別表Ｕ表印刷")
            Call tan.TTS印(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, Mn.複保F, 1, 887) ' 前期高齢二段表示対応 2016/07/07
            Call cm.Log_Put(guserid, CStr(gﾈﾝﾄﾞ), CStr(gﾈﾝｹﾞﾂ), Me.HNM.Text,
                "地単月報", "印刷処理　別表Ｕ表" & If(gikbn1 = 0, "(全体)",
                                                         If(gikbn1 = 1, "(一般)",
                                                         If(gikbn1 = 2, "(70一般)",
                                                         If(gikbn1 = 3, "(70現役)",
                                                         If(gikbn1 = 4, "(未就学)",
                                                         If(gikbn1 = 5, "(前高齢)", "")))))), "")

            ' Prs_状況Set is called last in the print path, after the log entry is written.
            Call Prs_状況Set()
        End If

        ' The CSV branch is nested: it runs only when 処理5 is checked and CSV_DATECHK returns True.
        ' Of the 被保 options, only 被保1 produces a file for this report (code "U00").
        If 処理5.Checked Then       'ＣＳＶ作成
            If c_dtok = True Then
                If CSV_DATECHK() Then
                    If 被保1.Checked = True Then
                        CSVFILE_NAME_SET(Mn.複保F, "U00", "別表Ｕ表(全体)", "別表U(全体).csv")
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' This handler matches 月W_Click except for the "WZ" parameter code, the print selection and
    ''' title, and the lack of a CSV branch.
    ''' </summary>
    Protected Sub 月WZ_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 月WZ.Click

        Call Prs_処理Ctrl()           '画面初期処理
        'パラメータ設定
        Call Prs_ParamSet("WZ", 1, 9)
        'データ作成
        If 処理2.Checked Then        '更新処理
            mae.Open()    '接続オープン

            ' The 入所老人 reports use TAN前_別月2 with one table name and have no month-based variants.
            Call mae.TAN前_別月2("入所老人", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1,
                 Mn.複保F, 1, 887)


            mae.Close()

            kou.Open()
            kou.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            ' 入老更新3 is the only update method on this path, whatever the value of gﾈﾝｹﾞﾂ.
            kou.入老更新3()

            kou.Close()

            ' The redirect ends the response, so the print branch below is skipped whenever the
            ' update ran.
            Response.Redirect("入老画面3.aspx")

        End If

        ' The print title "入所老人（前年）" distinguishes this button from 月W, which prints the same
        ' report under its own title.
        If 処理4.Checked Then '印刷
            Call PriSelSet(5)
            '印刷
            Call Window_Open("TPRINT.aspx?P=T2", "入所老人（前年）印刷")
            Call tan.TTS印(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, Mn.複保F, 1, 887) ' 前期高齢二段表示対応 2016/07/07
            ' The log suffix is built from gikbn1 the same way as in every other print path;
            ' values outside 0 to 5 leave it empty.
            Call cm.Log_Put(guserid, CStr(gﾈﾝﾄﾞ), CStr(gﾈﾝｹﾞﾂ), Me.HNM.Text,
                "地単月報", "印刷処理　入所老人（前年）" & If(gikbn1 = 0, "(全体)",
                                                         If(gikbn1 = 1, "(一般)",
                                                         If(gikbn1 = 2, "(70一般)",
                                                         If(gikbn1 = 3, "(70現役)",
                                                         If(gikbn1 = 4, "(未就学)",
                                                         If(gikbn1 = 5, "(前高齢)", "")))))), "")

            Call Prs_状況Set()
        End If
    End Sub

    ''' <summary>
    ''' This handler shares its update path with 月WZ_Click. It differs in the "W" parameter code, in
    ''' print selection 6, and in having a CSV branch.
    ''' </summary>
    Protected Sub 月W_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 月W.Click
        Dim c_dtok As Boolean = True
        Call Prs_処理Ctrl()           '画面初期処理
        'パラメータ設定
        Call Prs_ParamSet("W", 1, 9)
        'データ作成
        If 処理2.Checked Then        '更新処理
            mae.Open()    '接続オープン

            ' This call is the same as in 月WZ_Click, so both buttons prepare the same data through
            ' mae.
            Call mae.TAN前_別月2("入所老人", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1,
                Mn.複保F, 1, 887)


            mae.Close()

            kou.Open()
            kou.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            kou.入老更新3()

            kou.Close()

            ' The redirect ends the response, which keeps the print and CSV branches of this click
            ' from running.
            Response.Redirect("入老画面3.aspx")

        End If

        If 処理4.Checked Then '印刷
            ' Print selection 6 belongs to this button, and 5 belongs to 月WZ.
            Call PriSelSet(6)
            '印刷
            Call Window_Open("TPRINT.aspx?P=T2", "入所老人印刷")
            Call tan.TTS印(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, Mn.複保F, 1, 887) ' 前期高齢二段表示対応 2016/07/07
            Call cm.Log_Put(guserid, CStr(gﾈﾝﾄﾞ), CStr(gﾈﾝｹﾞﾂ), Me.HNM.Text,
                "地単月報", "印刷処理　入所老人" & If(gikbn1 = 0, "(全体)",
                                                         If(gikbn1 = 1, "(一般)",
                                                         If(gikbn1 = 2, "(70一般)",
                                                         If(gikbn1 = 3, "(70現役)",
                                                         If(gikbn1 = 4, "(未就学)",
                                                         If(gikbn1 = 5, "(前高齢)", "")))))), "")

            Call Prs_状況Set()
        End If


        ' The CSV file is written only for 被保1 (code "W00"). The other 被保 options produce no file
        ' from this handler.
        If 処理5.Checked Then       'ＣＳＶ作成
            If c_dtok = True Then
                If CSV_DATECHK() Then
                    If 被保1.Checked = True Then
                        CSVFILE_NAME_SET(Mn.複保F, "W00", "入所老人(全体)", "入老(全体).csv")
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' The four 経理別表 handlers (月K1Z, 月K2Z, 月K1, 月K2) share one update path. They differ in
    ''' parameter code ("KZ" or "K"), the second parameter (1 or 2), print selection and title, and
    ''' only 月K1 writes a CSV.
    ''' </summary>
    Protected Sub 月K1Z_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 月K1Z.Click


        Call Prs_処理Ctrl()           '画面初期処理
        'パラメータ設定
        Call Prs_ParamSet("KZ", 1, 9)
        'データ作成
        If 処理2.Checked Then        '更新処理
            mae.Open()    '接続オープン

            ' All three KB tables are prepared in order through mae before it closes, and only
            ' then does KB_1更新 run on kou.
            Call mae.TAN前_別月2("KB_01", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1,
                 Mn.複保F, 1, 887)
            Call mae.TAN前_別月2("KB_02", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1,
                Mn.複保F, 1, 887)
            Call mae.TAN前_別月2("KB_03", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1,
                Mn.複保F, 1, 887)

            mae.Close()

            kou.Open()
            kou.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            ' The update method takes no arguments, so it depends on the kou fields assigned just
            ' above.
            kou.KB_1更新()

            kou.Close()

            ' All four 経理別表 buttons redirect to the same edit page after updating.
            Response.Redirect("KB_1画面.aspx")

        End If

        If 処理4.Checked Then '印刷
            Call PriSelSet(7)
            '印刷
            Call Window_Open("TPRINT.aspx?P=T2", "経理別表一般（前年）印刷")
            ' The print call receives the same selection values that were given to kou in the
            ' update path.
            Call tan.TTS印(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, Mn.複保F, 1, 887) ' 前期高齢二段表示対応 2016/07/07
            Call cm.Log_Put(guserid, CStr(gﾈﾝﾄﾞ), CStr(gﾈﾝｹﾞﾂ), Me.HNM.Text,
                "地単月報", "印刷処理　経理別表一般（前年）" & If(gikbn1 = 0, "(全体)",
                                                         If(gikbn1 = 1, "(一般)",
                                                         If(gikbn1 = 2, "(70一般)",
                                                         If(gikbn1 = 3, "(70現役)",
                                                         If(gikbn1 = 4, "(未就学)",
                                                         If(gikbn1 = 5, "(前高齢)", "")))))), "")

            Call Prs_状況Set()
        End If
    End Sub

    ''' <summary>
    ''' This handler has the same update path as 月K1Z; only the second Prs_ParamSet argument (2) and
    ''' the print selection (8) and title differ.
    ''' </summary>
    Protected Sub 月K2Z_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 月K2Z.Click


        Call Prs_処理Ctrl()           '画面初期処理
        'パラメータ設定
        Call Prs_ParamSet("KZ", 2, 9)
        'データ作成
        If 処理2.Checked Then        '更新処理
            mae.Open()    '接続オープン

            ' These are the same three KB table preparations as in 月K1Z.
            Call mae.TAN前_別月2("KB_01", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1,
                Mn.複保F, 1, 887)
            Call mae.TAN前_別月2("KB_02", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1,
                 Mn.複保F, 1, 887)
            Call mae.TAN前_別月2("KB_03", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1,
                 Mn.複保F, 1, 887)

            mae.Close()

            kou.Open()
            kou.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            kou.KB_1更新()

            kou.Close()

            Response.Redirect("KB_1画面.aspx")

        End If

        If 処理4.Checked Then '印刷
            ' Print selection 8 is this button's layout; 月K1Z uses 7.
            Call PriSelSet(8)
            '印刷
            Call Window_Open("TPRINT.aspx?P=T2", "経理別表退職（前年）印刷")
            Call tan.TTS印(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, Mn.複保F, 1, 887) ' 前期高齢二段表示対応 2016/07/07
            Call cm.Log_Put(guserid, CStr(gﾈﾝﾄﾞ), CStr(gﾈﾝｹﾞﾂ), Me.HNM.Text,
                "地単月報", "印刷処理　経理別表退職（前年）" & If(gikbn1 = 0, "(全体)",
                                                         If(gikbn1 = 1, "(一般)",
                                                         If(gikbn1 = 2, "(70一般)",
                                                         If(gikbn1 = 3, "(70現役)",
                                                         If(gikbn1 = 4, "(未就学)",
                                                         If(gikbn1 = 5, "(前高齢)", "")))))), "")

            Call Prs_状況Set()
        End If
    End Sub
    ''' <summary>
    ''' Among the 経理別表 buttons, this is the only one with a CSV branch; it writes "K00" when 被保1 is
    ''' checked.
    ''' </summary>
    Protected Sub 月K1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 月K1.Click
        Dim c_dtok As Boolean = True
        Call Prs_処理Ctrl()           '画面初期処理
        'パラメータ設定
        Call Prs_ParamSet("K", 1, 9)
        'データ作成
        If 処理2.Checked Then        '更新処理
            mae.Open()    '接続オープン

            ' The table names are prepared in the order KB_01, KB_02, KB_03, matching the other
            ' 経理別表 handlers.
            Call mae.TAN前_別月2("KB_01", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1,
                Mn.複保F, 1, 887)
            Call mae.TAN前_別月2("KB_02", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1,
                 Mn.複保F, 1, 887)
            Call mae.TAN前_別月2("KB_03", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1,
                Mn.複保F, 1, 887)

            mae.Close()

            kou.Open()
            kou.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            kou.KB_1更新()

            kou.Close()

            Response.Redirect("KB_1画面.aspx")

        End If

        If 処理4.Checked Then '印刷
            ' Print selection 9 distinguishes this button's output from the other 経理別表 buttons,
            ' which use 7, 8 and 10.
            Call PriSelSet(9)
            '印刷
            Call Window_Open("TPRINT.aspx?P=T2", "経理別表一般印刷")
            Call tan.TTS印(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, Mn.複保F, 1, 887) ' 前期高齢二段表示対応 2016/07/07
            Call cm.Log_Put(guserid, CStr(gﾈﾝﾄﾞ), CStr(gﾈﾝｹﾞﾂ), Me.HNM.Text,
                "地単月報", "印刷処理　経理別表一般" & If(gikbn1 = 0, "(全体)",
                                                         If(gikbn1 = 1, "(一般)",
                                                         If(gikbn1 = 2, "(70一般)",
                                                         If(gikbn1 = 3, "(70現役)",
                                                         If(gikbn1 = 4, "(未就学)",
                                                         If(gikbn1 = 5, "(前高齢)", "")))))), "")

            Call Prs_状況Set()
        End If

        ' Other 被保 options produce no CSV file from this handler.
        If 処理5.Checked Then       'ＣＳＶ作成
            If c_dtok = True Then
                If CSV_DATECHK() Then
                    If 被保1.Checked = True Then
                        CSVFILE_NAME_SET(Mn.複保F, "K00", "経理別表(全体)", "経別(全体).csv")
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' This handler has the same update path as 月K1 with second parameter 2, but it has no CSV
    ''' branch.
    ''' </summary>
    Protected Sub 月K2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 月K2.Click


        Call Prs_処理Ctrl()           '画面初期処理
        'パラメータ設定
        Call Prs_ParamSet("K", 2, 9)
        'データ作成
        If 処理2.Checked Then        '更新処理
            mae.Open()    '接続オープン

            Call mae.TAN前_別月2("KB_01", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1,
                Mn.複保F, 1, 887)

            Call mae.TAN前_別月2("KB_02", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1,
                 Mn.複保F, 1, 887)
            Call mae.TAN前_別月2("KB_03", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1,
                 Mn.複保F, 1, 887)

            mae.Close()

            kou.Open()
            kou.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            kou.KB_1更新()

            kou.Close()

            Response.Redirect("KB_1画面.aspx")

        End If

        If 処理4.Checked Then '印刷
            ' Print selection 10 is the last of the 経理別表 layouts in this class.
            Call PriSelSet(10)
            '印刷
            Call Window_Open("TPRINT.aspx?P=T2", "経理別表退職印刷")
            Call tan.TTS印(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, Mn.複保F, 1, 887) ' 前期高齢二段表示対応 2016/07/07
            Call cm.Log_Put(guserid, CStr(gﾈﾝﾄﾞ), CStr(gﾈﾝｹﾞﾂ), Me.HNM.Text,
                "地単月報", "印刷処理　経理別表退職" & If(gikbn1 = 0, "(全体)",
                                                         If(gikbn1 = 1, "(一般)",
                                                         If(gikbn1 = 2, "(70一般)",
                                                         If(gikbn1 = 3, "(70現役)",
                                                         If(gikbn1 = 4, "(未就学)",
                                                         If(gikbn1 = 5, "(前高齢)", "")))))), "")

            Call Prs_状況Set()
        End If
    End Sub

    ''' <summary>
    ''' The four Ｃ表 handlers (月C1 to 月C4) share one update path built on TAN前_調 with "CC_01". Only
    ''' 月C1 has print and CSV branches.
    ''' </summary>
    Protected Sub 月C1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 月C1.Click


        Call Prs_処理Ctrl()           '画面初期処理
        'パラメータ設定
        Call Prs_ParamSet("C", 1, 9)
        'データ作成
        If 処理2.Checked Then        '更新処理
            mae.Open()    '接続オープン

            Call mae.TAN前_調("CC_01", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1,
                Mn.複保F, 1, 887)

            mae.Close()

            kou.Open()
            kou.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            ' C_01COPY runs only when gikbn1 is 0, and always before C_01更新2. Any other gikbn1
            ' value goes straight to the update.
            If gikbn1 = 0 Then
                kou.C_01COPY()
            End If
            ' gikbn1 is passed both as an argument and through the kou field assigned above.
            kou.C_01更新2(gikbn1)

            kou.Close()

            ' All four Ｃ表 buttons redirect to C_01画面2.aspx, which ends this response before any
            ' print or CSV step.
            Response.Redirect("C_01画面2.aspx")

        End If

        If 処理4.Checked Then '印刷
            ' Print selection 11 is the highest value used in this class.
            Call PriSelSet(11)
            '印刷
            Call Window_Open("TPRINT.aspx?P=T2", "Ｃ表（１）印刷")
            Call tan.TTS印(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, Mn.複保F, 1, 887) ' 前期高齢二段表示対応 2016/07/07

            Call cm.Log_Put(guserid, CStr(gﾈﾝﾄﾞ), CStr(gﾈﾝｹﾞﾂ), Me.HNM.Text,
                "地単月報", "印刷処理　Ｃ表（１）" & If(gikbn1 = 0, "(全体)",
                                                         If(gikbn1 = 1, "(一般)",
                                                         If(gikbn1 = 2, "(70一般)",
                                                         If(gikbn1 = 3, "(70現役)",
                                                         If(gikbn1 = 4, "(未就学)",
                                                         If(gikbn1 = 5, "(前高齢)", "")))))), "")

            Call Prs_状況Set()
        End If

        If 処理5.Checked Then       'ＣＳＶ作成
            ' Unlike the other CSV branches, this one has no c_dtok check and can produce a file
            ' for any of six 被保 options.
            If CSV_DATECHK() Then

                ' c is always True here, so each test below is really "is this option checked".
                Dim c As Boolean = True

                ' The ElseIf chain writes at most one file: the first checked box in the order 被保1
                ' to 被保6. For example, if 被保1 and 被保2 are unchecked and 被保3 is checked, the "C50"
                ' file named 調整C(前期).csv is produced. If none is checked, nothing is written.
                If c = 被保1.Checked Then
                    CSVFILE_NAME_SET(Mn.複保F, "C10", "Ｃ表(全体)", "調整C(全体).csv")
                ElseIf c = 被保2.Checked Then
                    CSVFILE_NAME_SET(Mn.複保F, "C60", "Ｃ表(一般)", "調整C(一般).csv")
                ElseIf c = 被保3.Checked Then
                    CSVFILE_NAME_SET(Mn.複保F, "C50", "Ｃ表(前高齢)", "調整C(前期).csv")
                ElseIf c = 被保4.Checked Then
                    CSVFILE_NAME_SET(Mn.複保F, "C20", "Ｃ表(70一般)", "調整C(70一).csv")
                ElseIf c = 被保5.Checked Then
                    CSVFILE_NAME_SET(Mn.複保F, "C30", "Ｃ表(70現役)", "調整C(70現).csv")
                ElseIf c = 被保6.Checked Then
                    CSVFILE_NAME_SET(Mn.複保F, "C40", "Ｃ表(未就学)", "調整C(未就).csv")
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' This handler matches the 月C1 update path except for the second Prs_ParamSet argument (2). It
    ''' has no print or CSV branch.
    ''' </summary>
    Protected Sub 月C2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 月C2.Click


        Call Prs_処理Ctrl()           '画面初期処理
        'パラメータ設定
        Call Prs_ParamSet("C", 2, 9)
        'データ作成
        If 処理2.Checked Then        '更新処理
            mae.Open()    '接続オープン

            Call mae.TAN前_調("CC_01", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1,
                Mn.複保F, 1, 887)

            mae.Close()

            kou.Open()
            kou.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            ' The copy runs only for gikbn1 = 0, as in 月C1, and is done before the update.
            If gikbn1 = 0 Then
                kou.C_01COPY()
            End If
            kou.C_01更新2(gikbn1)

            kou.Close()

            Response.Redirect("C_01画面2.aspx")

        End If

    End Sub
    ''' <summary>
    ''' This handler is the same as 月C2 except for the second Prs_ParamSet argument (3).
    ''' </summary>
    Protected Sub 月C3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 月C3.Click


        Call Prs_処理Ctrl()           '画面初期処理
        'パラメータ設定
        Call Prs_ParamSet("C", 3, 9)
        'データ作成
        If 処理2.Checked Then        '更新処理
            mae.Open()    '接続オープン

            Call mae.TAN前_調("CC_01", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1,
                Mn.複保F, 1, 887)

            mae.Close()

            kou.Open()
            kou.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            ' The same gikbn1 = 0 rule applies here: the copy first, then the update.
            If gikbn1 = 0 Then
                kou.C_01COPY()
            End If

            kou.C_01更新2(gikbn1)

            kou.Close()

            Response.Redirect("C_01画面2.aspx")

        End If

    End Sub
    ''' <summary>
    ''' This handler is the same as 月C2 except for the second Prs_ParamSet argument (4).
    ''' </summary>
    Protected Sub 月C4_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 月C4.Click


        Call Prs_処理Ctrl()           '画面初期処理
        'パラメータ設定
        Call Prs_ParamSet("C", 4, 9)
        'データ作成
        If 処理2.Checked Then        '更新処理
            mae.Open()    '接続オープン

            Call mae.TAN前_調("CC_01", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1,
                Mn.複保F, 1, 887)

            mae.Close()

            kou.Open()
            kou.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            ' The copy runs only when gikbn1 is 0, before C_01更新2, keeping the same order as the
            ' other Ｃ表 handlers.
            If gikbn1 = 0 Then
                kou.C_01COPY()
            End If
            kou.C_01更新2(gikbn1)

            kou.Close()

            ' After the update, the page redirects to the shared Ｃ表 edit page, which ends this
            ' response.
            Response.Redirect("C_01画面2.aspx")

        End If

    End Sub

End Class
End Namespace
