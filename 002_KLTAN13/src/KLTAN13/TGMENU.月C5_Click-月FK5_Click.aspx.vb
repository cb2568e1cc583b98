Imports System.Data.SqlClient
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class TGMENU
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Handles the Ｃ表（２） button. It acts on two options. 処理2 runs the pre-step on mae, then the
    ''' adjustment on kou, then leaves for C_01画面2.aspx. 処理4 opens the print window, prints through
    ''' tan and writes a log entry. Because 処理2 ends in a redirect, the two never both run in one
    ''' click.
    ''' </summary>
    Protected Sub 月C5_Click(sender As Object, e As EventArgs) Handles 月C5.Click
        ' Every handler calls Prs_処理Ctrl and Prs_ParamSet before any option is read.
        Prs_処理Ctrl()
        ' The letter and number match the handler's name, C and 5 here. The third argument is 9 in
        ' every handler in this file.
        Prs_ParamSet("C", 5, 9)
        If 処理2.Checked = True Then
            '前処理
            mae.Open()
            '@月C5＆単位調実行の前に主キーで前処理を実行させている
            '扶助別係数データ作成
            mae.TAN前_調("CC_01", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, 1, 887)
            ' mae is closed before kou opens, so the two are never open together on this path.
            ' With no Try/Finally, an exception from TAN前_調 leaves mae open and kou is never
            ' touched.
            mae.Close()
            '処理
            kou.Open()
            ' These fields are the only way this page hands the keys to kou, so all six must be
            ' set before C_01COPY, which takes no arguments.
            kou.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            ' The copy runs only for 0 (全体); every other group goes straight to the update.
            If gikbn1 = 0 Then
                kou.C_01COPY()
            End If
            ' C_01更新2 runs for every group, and for 0 it runs right after the copy. It gets gikbn1
            ' both as this argument and through kou.gikbn1 set above. If the copy or the update
            ' throws, kou.Close and the redirect are skipped.
            kou.C_01更新2(gikbn1)
            ' Close before Redirect. Response.Redirect(url) ends the response, so nothing after it
            ' in this handler runs, including the print block below.
            kou.Close()
            Response.Redirect("C_01画面2.aspx")
        End If

        ' Reached only when 処理2 is not checked, because the branch above always redirects.
        If 処理4.Checked = True Then
            ' PriSelSet gets a number fixed per handler: 15 here, and 19, 23, 27 and 31 in 月FH1,
            ' 月FH5, 月FK1 and 月FK5. Each handler pairs its number with its own window title on the
            ' next line.
            PriSelSet(15)
            ' Every print block opens TPRINT.aspx with the same query P=T2, and only the title
            ' differs between them. The window is requested before TTS印 runs.
            Window_Open("TPRINT.aspx?P=T2", "Ｃ表（２）印刷")
            ' TTS印 takes gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ and gﾈﾝｹﾞﾂ in that order, unlike TAN前_調,
            ' which starts with gﾈﾝﾄﾞ and gﾈﾝｹﾞﾂ, and gﾈﾝﾄﾞ is not passed here. Keep the positions
            ' when editing. The C handlers pass 887 last, where the F handlers pass EdHcd市.
            tan.TTS印(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, Mn.複保F, 1, 887)
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報", "印刷処理　Ｃ表（２）" &
                       If(gikbn1 = 0, "(全体)",
                       If(gikbn1 = 1, "(一般)",
                       If(gikbn1 = 2, "(70一般)",
                       If(gikbn1 = 3, "(70現役)",
                       If(gikbn1 = 4, "(未就学)",
                       If(gikbn1 = 5, "(前高齢)", "")))))) & "", "")
            ' Prs_状況Set runs last, only after TTS印 and Log_Put have returned, so an exception from
            ' either of them skips it.
            Prs_状況Set()
        End If

    End Sub
    ''' <summary>
    ''' Follows the same adjustment path as 月C5, with 6 passed to Prs_ParamSet. There is no print
    ''' option, so with 処理2 unchecked the click runs only the two setup calls.
    ''' </summary>
    Protected Sub 月C6_Click(sender As Object, e As EventArgs) Handles 月C6.Click
        Prs_処理Ctrl()
        Prs_ParamSet("C", 6, 9)
        If 処理2.Checked = True Then
            '前処理
            mae.Open()
            '@月C6処理の前に主キーで前処理を実行させている
            '扶助別係数データ作成
            mae.TAN前_調("CC_01", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, 1, 887)
            mae.Close()
            kou.Open()
            kou.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            If gikbn1 = 0 Then
                kou.C_01COPY()
            End If
            kou.C_01更新2(gikbn1)
            kou.Close()
            Response.Redirect("C_01画面2.aspx")
        End If
    End Sub
    ''' <summary>
    ''' Identical to 月C6 apart from the number 7 passed to Prs_ParamSet. It also ends in
    ''' C_01画面2.aspx and has no print option.
    ''' </summary>
    Protected Sub 月C7_Click(sender As Object, e As EventArgs) Handles 月C7.Click
        Prs_処理Ctrl()
        Prs_ParamSet("C", 7, 9)
        If 処理2.Checked = True Then
            '前処理
            mae.Open()
            '@月C7＆単位調実行の前に主キーで前処理を実行させている
            '扶助別係数データ作成
            mae.TAN前_調("CC_01", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, 1, 887)
            mae.Close()
            kou.Open()
            kou.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            If gikbn1 = 0 Then
                kou.C_01COPY()
            End If
            kou.C_01更新2(gikbn1)
            kou.Close()
            Response.Redirect("C_01画面2.aspx")
        End If
    End Sub
    ''' <summary>
    ''' Identical to 月C6 apart from the number 8 passed to Prs_ParamSet. Only a checked 処理2 does
    ''' anything after setup.
    ''' </summary>
    Protected Sub 月C8_Click(sender As Object, e As EventArgs) Handles 月C8.Click
        Prs_処理Ctrl()
        Prs_ParamSet("C", 8, 9)
        If 処理2.Checked = True Then
            '前処理
            mae.Open()
            '@月C8処理の前に主キーで前処理を実行させている
            '扶助別係数データ作成
            mae.TAN前_調("CC_01", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, 1, 887)
            mae.Close()
            kou.Open()
            kou.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            If gikbn1 = 0 Then
                kou.C_01COPY()
            End If
            kou.C_01更新2(gikbn1)
            kou.Close()
            Response.Redirect("C_01画面2.aspx")
        End If
    End Sub
    ''' <summary>
    ''' Handles the Ｆ表本人（１） button, with three options. 処理2 adjusts through FC_01 and the F_01 calls
    ''' and redirects to F_01画面2.aspx. 処理4 prints, and 処理5 picks a CSV file name. With 処理2
    ''' unchecked, print and CSV can both run in one click, print first.
    ''' </summary>
    Protected Sub 月FH1_Click(sender As Object, e As EventArgs) Handles 月FH1.Click
        Prs_処理Ctrl()
        Prs_ParamSet("F", 1, 9)
        If 処理2.Checked = True Then
            '前処理
            mae.Open()
            '扶助別係数作成
            mae.TAN前_調("FC_01", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, 1, EdHcd市)
            mae.Close()
            '処理
            kou.Open()
            kou.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            ' As with the C table, F_01COPY runs only for 全体.
            If gikbn1 = 0 Then
                kou.F_01COPY()
            End If
            ' F_01更新2 runs for every group, and for 0 it follows the copy. It receives gikbn1 both
            ' here and through kou.gikbn1.
            kou.F_01更新2(gikbn1)
            kou.Close()
            ' Redirect ends the request, so with 処理2 checked neither the print nor the CSV block
            ' below runs.
            Response.Redirect("F_01画面2.aspx")
        End If

        ' This is a separate If, not ElseIf, and it is followed by the 処理5 check, so one click
        ' without 処理2 can both print and set a CSV name.
        If 処理4.Checked = True Then
            PriSelSet(19)
            Window_Open("TPRINT.aspx?P=T2", "Ｆ表本人（１）印刷")
            tan.TTS印(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, Mn.複保F, 1, EdHcd市)
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報", "印刷処理　Ｆ表本人（１）" &
                       If(gikbn1 = 0, "(全体)",
                       If(gikbn1 = 1, "(一般)",
                       If(gikbn1 = 2, "(70一般)",
                       If(gikbn1 = 3, "(70現役)",
                       If(gikbn1 = 4, "(未就学)",
                       If(gikbn1 = 5, "(前高齢)", "")))))) & "", "")
            Prs_状況Set()
        End If

        ' Checked after printing, so when 処理4 and 処理5 are both set, a failed date check still
        ' leaves the print window and log entry done.
        If 処理5.Checked = True Then
            ' When CSV_DATECHK returns False, the handler leaves without setting any file.
            If CSV_DATECHK() = False Then Exit Sub
            ' Select Case True takes the first checked 被保 button. 被保6 has no case here, so with it
            ' checked no file is set. Each code (F11, F16, F12, F13) is paired with its title and
            ' file name, and the three must be changed together.
            Select Case True
                Case 被保1.Checked
                    ' Across the 本人 codes here and the 家族 codes in 月FK1, the second digit follows
                    ' the group: 1 for 全体, 6 for 一般, 2 for 70一般, 3 for 70現役, and 4 for 未就学 in
                    ' 月FK1. For example, 被保4 here gives F12.
                    CSVFILE_NAME_SET(CStr(Mn.複保F), "F11", "Ｆ表本人(全体)", "調整F本(全体).csv")
                Case 被保2.Checked
                    CSVFILE_NAME_SET(CStr(Mn.複保F), "F16", "Ｆ表本人(一般)", "調整F本(一般).csv")
                Case 被保4.Checked
                    CSVFILE_NAME_SET(CStr(Mn.複保F), "F12", "Ｆ表本人(70一般)", "調整F本(70一).csv")
                Case 被保5.Checked
                    CSVFILE_NAME_SET(CStr(Mn.複保F), "F13", "Ｆ表本人(70現役)", "調整F本(70現).csv")
            End Select
        End If

    End Sub
    ''' <summary>
    ''' Adjustment-only handler: the same FC_01 and F_01 path as 月FH1, with 2 passed to
    ''' Prs_ParamSet. It has no print or CSV option.
    ''' </summary>
    Protected Sub 月FH2_Click(sender As Object, e As EventArgs) Handles 月FH2.Click
        Prs_処理Ctrl()
        Prs_ParamSet("F", 2, 9)
        If 処理2.Checked = True Then
            '前処理
            mae.Open()
            '扶助別係数作成
            mae.TAN前_調("FC_01", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, 1, EdHcd市)
            mae.Close()
            kou.Open()
            kou.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            If gikbn1 = 0 Then
                kou.F_01COPY()
            End If
            kou.F_01更新2(gikbn1)
            kou.Close()
            Response.Redirect("F_01画面2.aspx")

        End If

    End Sub
    ''' <summary>
    ''' Adjustment-only, as 月FH2, with 3 passed to Prs_ParamSet and F_01画面2.aspx as its target.
    ''' </summary>
    Protected Sub 月FH3_Click(sender As Object, e As EventArgs) Handles 月FH3.Click
        Prs_処理Ctrl()
        Prs_ParamSet("F", 3, 9)
        If 処理2.Checked = True Then
            '前処理
            mae.Open()
            '扶助別係数作成
            mae.TAN前_調("FC_01", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, 1, EdHcd市)
            mae.Close()
            kou.Open()
            kou.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            If gikbn1 = 0 Then
                kou.F_01COPY()
            End If
            kou.F_01更新2(gikbn1)
            kou.Close()
            Response.Redirect("F_01画面2.aspx")

        End If

    End Sub
    ''' <summary>
    ''' Adjustment-only, as 月FH2, with 4 passed to Prs_ParamSet.
    ''' </summary>
    Protected Sub 月FH4_Click(sender As Object, e As EventArgs) Handles 月FH4.Click
        Prs_処理Ctrl()
        Prs_ParamSet("F", 4, 9)
        If 処理2.Checked = True Then
            '前処理
            mae.Open()
            '扶助別係数作成
            mae.TAN前_調("FC_01", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, 1, EdHcd市)
            mae.Close()
            kou.Open()
            kou.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            If gikbn1 = 0 Then
                kou.F_01COPY()
            End If
            kou.F_01更新2(gikbn1)
            kou.Close()
            Response.Redirect("F_01画面2.aspx")

        End If

    End Sub

    ''' <summary>
    ''' Adjusts as 月FH1 does, with 5 passed to Prs_ParamSet, and adds a print option for Ｆ表本人（２）. It
    ''' has no CSV option.
    ''' </summary>
    Protected Sub 月FH5_Click(sender As Object, e As EventArgs) Handles 月FH5.Click
        Prs_処理Ctrl()
        Prs_ParamSet("F", 5, 9)
        If 処理2.Checked = True Then
            '前処理
            mae.Open()
            '扶助別係数作成
            mae.TAN前_調("FC_01", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, 1, EdHcd市)
            mae.Close()
            kou.Open()
            kou.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            If gikbn1 = 0 Then
                kou.F_01COPY()
            End If
            kou.F_01更新2(gikbn1)
            kou.Close()
            Response.Redirect("F_01画面2.aspx")
        End If

        ' Runs only when 処理2 is not checked. The log suffix follows the same mapping as in 月C5.
        If 処理4.Checked = True Then
            PriSelSet(23)
            Window_Open("TPRINT.aspx?P=T2", "Ｆ表本人（２）印刷")
            tan.TTS印(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, Mn.複保F, 1, EdHcd市)
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報", "印刷処理　Ｆ表本人（２）" &
                       If(gikbn1 = 0, "(全体)",
                       If(gikbn1 = 1, "(一般)",
                       If(gikbn1 = 2, "(70一般)",
                       If(gikbn1 = 3, "(70現役)",
                       If(gikbn1 = 4, "(未就学)",
                       If(gikbn1 = 5, "(前高齢)", "")))))) & "", "")
            Prs_状況Set()
        End If

    End Sub
    ''' <summary>
    ''' Adjustment-only, as 月FH2, with 6 passed to Prs_ParamSet.
    ''' </summary>
    Protected Sub 月FH6_Click(sender As Object, e As EventArgs) Handles 月FH6.Click
        Prs_処理Ctrl()
        Prs_ParamSet("F", 6, 9)
        If 処理2.Checked = True Then
            '前処理
            mae.Open()
            '扶助別係数作成
            mae.TAN前_調("FC_01", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, 1, EdHcd市)
            mae.Close()
            kou.Open()
            kou.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            If gikbn1 = 0 Then
                kou.F_01COPY()
            End If
            kou.F_01更新2(gikbn1)
            kou.Close()
            Response.Redirect("F_01画面2.aspx")

        End If


    End Sub
    ''' <summary>
    ''' Adjustment-only, as 月FH2, with 7 passed to Prs_ParamSet.
    ''' </summary>
    Protected Sub 月FH7_Click(sender As Object, e As EventArgs) Handles 月FH7.Click
        Prs_処理Ctrl()
        Prs_ParamSet("F", 7, 9)
        If 処理2.Checked = True Then
            '前処理
            mae.Open()
            '扶助別係数作成
            mae.TAN前_調("FC_01", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, 1, EdHcd市)
            mae.Close()
            kou.Open()
            kou.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            If gikbn1 = 0 Then
                kou.F_01COPY()

            End If
            kou.F_01更新2(gikbn1)
            kou.Close()
            Response.Redirect("F_01画面2.aspx")
        End If

    End Sub
    ''' <summary>
    ''' Adjustment-only, as 月FH2, with 8 passed to Prs_ParamSet.
    ''' </summary>
    Protected Sub 月FH8_Click(sender As Object, e As EventArgs) Handles 月FH8.Click
        Prs_処理Ctrl()
        Prs_ParamSet("F", 8, 9)
        If 処理2.Checked = True Then
            '前処理
            mae.Open()
            '扶助別係数作成
            mae.TAN前_調("FC_01", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, 1, EdHcd市)
            mae.Close()
            kou.Open()
            kou.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            If gikbn1 = 0 Then
                kou.F_01COPY()
            End If
            kou.F_01更新2(gikbn1)
            kou.Close()
            Response.Redirect("F_01画面2.aspx")

        End If
    End Sub
    ''' <summary>
    ''' Counterpart of 月FH1. Prs_ParamSet gets the same F, 1, 9 here, so the two differ only in the
    ''' FC_02 key, the F_02 calls, the F_02画面2.aspx target and the print and CSV labels.
    ''' </summary>
    Protected Sub 月FK1_Click(sender As Object, e As EventArgs) Handles 月FK1.Click
        Prs_処理Ctrl()
        Prs_ParamSet("F", 1, 9)
        If 処理2.Checked = True Then
            '前処理
            mae.Open()
            '扶助別係数作成
            mae.TAN前_調("FC_02", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, 1, EdHcd市)
            mae.Close()
            '処理
            kou.Open()
            kou.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            ' F_02COPY runs only for 全体; other groups only update.
            If gikbn1 = 0 Then
                kou.F_02COPY()
            End If
            ' F_02更新2 runs for every group, and for 0 it runs after F_02COPY.
            kou.F_02更新2(gikbn1)
            kou.Close()
            ' Redirect ends the request here too, so print and CSV never follow an adjustment.
            Response.Redirect("F_02画面2.aspx")
        End If

        If 処理4.Checked = True Then
            PriSelSet(27)
            Window_Open("TPRINT.aspx?P=T2", "Ｆ表家族（１）印刷")
            tan.TTS印(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, Mn.複保F, 1, EdHcd市)
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報", "印刷処理　Ｆ表家族（１）" &
                       If(gikbn1 = 0, "(全体)",
                       If(gikbn1 = 1, "(一般)",
                       If(gikbn1 = 2, "(70一般)",
                       If(gikbn1 = 3, "(70現役)",
                       If(gikbn1 = 4, "(未就学)",
                       If(gikbn1 = 5, "(前高齢)", "")))))) & "", "")
            Prs_状況Set()
        End If

        ' A failed CSV_DATECHK exits here after any print above has already run.
        If 処理5.Checked = True Then
            If CSV_DATECHK() = False Then Exit Sub
            ' Unlike 月FH1, this list has a case for 被保6 (未就学). The first checked button wins, and
            ' with none checked nothing is set.
            Select Case True
                Case 被保1.Checked
                    ' F21 to F26 pair with 家族 titles and 調整F家 file names, as F11 to F16 pair with
                    ' 本人 titles and 調整F本 names in 月FH1. The code, title and file name in each case
                    ' go together.
                    CSVFILE_NAME_SET(CStr(Mn.複保F), "F21", "Ｆ表家族(全体)", "調整F家(全体).csv")
                Case 被保2.Checked
                    CSVFILE_NAME_SET(CStr(Mn.複保F), "F26", "Ｆ表家族(一般)", "調整F家(一般).csv")
                Case 被保4.Checked
                    CSVFILE_NAME_SET(CStr(Mn.複保F), "F22", "Ｆ表家族(70一般)", "調整F家(70一).csv")
                Case 被保5.Checked
                    CSVFILE_NAME_SET(CStr(Mn.複保F), "F23", "Ｆ表家族(70現役)", "調整F家(70現).csv")
                Case 被保6.Checked
                    CSVFILE_NAME_SET(CStr(Mn.複保F), "F24", "Ｆ表家族(未就学)", "調整F家(未就).csv")
            End Select
        End If

    End Sub
    ''' <summary>
    ''' Adjustment-only: the same FC_02 and F_02 path as 月FK1, with 2 passed to Prs_ParamSet.
    ''' </summary>
    Protected Sub 月FK2_Click(sender As Object, e As EventArgs) Handles 月FK2.Click
        Prs_処理Ctrl()
        Prs_ParamSet("F", 2, 9)
        If 処理2.Checked = True Then
            '前処理
            mae.Open()
            '扶助別係数作成
            mae.TAN前_調("FC_02", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, 1, EdHcd市)
            mae.Close()
            kou.Open()
            kou.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            If gikbn1 = 0 Then
                kou.F_02COPY()
            End If
            kou.F_02更新2(gikbn1)
            kou.Close()
            Response.Redirect("F_02画面2.aspx")
        End If

    End Sub
    ''' <summary>
    ''' Adjustment-only, as 月FK2, with 3 passed to Prs_ParamSet.
    ''' </summary>
    Protected Sub 月FK3_Click(sender As Object, e As EventArgs) Handles 月FK3.Click
        Prs_処理Ctrl()
        Prs_ParamSet("F", 3, 9)
        If 処理2.Checked = True Then
            '前処理
            mae.Open()
            '扶助別係数作成
            mae.TAN前_調("FC_02", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, 1, EdHcd市)
            mae.Close()
            kou.Open()
            kou.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            If gikbn1 = 0 Then
                kou.F_02COPY()
            End If
            kou.F_02更新2(gikbn1)
            kou.Close()
            Response.Redirect("F_02画面2.aspx")
        End If

    End Sub
    ''' <summary>
    ''' Adjustment-only, as 月FK2, with 4 passed to Prs_ParamSet.
    ''' </summary>
    Protected Sub 月FK4_Click(sender As Object, e As EventArgs) Handles 月FK4.Click
        Prs_処理Ctrl()
        Prs_ParamSet("F", 4, 9)
        If 処理2.Checked = True Then
            '前処理
            mae.Open()
            '扶助別係数作成
            mae.TAN前_調("FC_02", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, 1, EdHcd市)
            mae.Close()
            kou.Open()
            kou.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            If gikbn1 = 0 Then
                kou.F_02COPY()
            End If
            kou.F_02更新2(gikbn1)
            kou.Close()
            Response.Redirect("F_02画面2.aspx")
        End If

    End Sub
    ''' <summary>
    ''' Adjusts as 月FK1 does, with 5 passed to Prs_ParamSet, and adds a print option for Ｆ表家族（２）. It
    ''' has no CSV option.
    ''' </summary>
    Protected Sub 月FK5_Click(sender As Object, e As EventArgs) Handles 月FK5.Click
        Prs_処理Ctrl()
        Prs_ParamSet("F", 5, 9)
        If 処理2.Checked = True Then

            '前処理
            mae.Open()
            '扶助別係数作成
            mae.TAN前_調("FC_02", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, 1, EdHcd市)
            mae.Close()
            kou.Open()
            kou.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            If gikbn1 = 0 Then
                kou.F_02COPY()
            End If
            kou.F_02更新2(gikbn1)
            kou.Close()
            Response.Redirect("F_02画面2.aspx")

        End If
        ' Runs only when 処理2 is not checked, because that branch always redirects first.
        If 処理4.Checked = True Then
            PriSelSet(31)
            Window_Open("TPRINT.aspx?P=T2", "Ｆ表家族（２）印刷")
            tan.TTS印(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, Mn.複保F, 1, EdHcd市)
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報", "印刷処理　Ｆ表家族（２）" &
                       If(gikbn1 = 0, "(全体)",
                       If(gikbn1 = 1, "(一般)",
                       If(gikbn1 = 2, "(70一般)",
                       If(gikbn1 = 3, "(70現役)",
                       If(gikbn1 = 4, "(未就学)",
                       If(gikbn1 = 5, "(前高齢)", "")))))) & "", "")
            Prs_状況Set()
        End If

    End Sub

End Class
End Namespace
