' Handles the Ｖ表 menu buttons of TKMENU, each of which runs the steps picked by the 処理 options for
' one Ｖ表 number and one Prs_ParamSet argument. Every handler first calls Prs_処理Ctrl and then
' Prs_ParamSet, before any of the g-prefixed values are read. With 処理1 checked, mae runs one or
' two TAN前_下 passes and is closed. kou then receives the same values, runs the matching V*更新02
' update and is closed, before the browser is redirected to that table's entry page. Only 様V10,
' 様V41, 様V81 and 様V87 also handle 処理3 printing and 処理4 CSV export, and both of those stay on this
' page.
Imports KLTAN13.ClsCommon
Imports KLTAN13.Constant
Imports KLTAN13.Tekitou
Imports Microsoft.AspNet.Identity
Imports Microsoft.AspNet.Identity.Owin
Imports Microsoft.Owin.Security
Imports System.Data.OleDb
Imports System.Web.UI.WebControls.DataGridColumn

Namespace KLTAN13
Partial Public Class TKMENU
    Inherits System.Web.UI.Page

#Region "Ｖ表"
    ''' <summary>
    ''' Ｖ表No.1 with Prs_ParamSet(1), and the only Ｖ表No.1 handler that also prints and exports CSV.
    ''' The steps are tested in the order 処理1, 処理3, 処理4, but a 処理1 run ends the request at its
    ''' redirect, so the later steps only run when 処理1 is unchecked.
    ''' </summary>
    Protected Sub 様V10_Click(sender As Object, e As EventArgs) Handles 様V10.Click

        ' Runs before the parameters are set, on every click, whichever 処理 option is chosen.
        Prs_処理Ctrl()

        '呼び出し先で使用する引数をセット
        Prs_ParamSet(1)

        If 処理1.Checked = True Then '前処理選択時

            ' mae is opened once and closed after both passes, so the two TAN前_下 calls share one
            ' Open/Close pair.
            mae.Open()

            ' The trailing Mn.複保F, 1, 887 arguments are the same for every TAN前_下 call in this
            ' file.
            mae.TAN前_下("V01_01", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, 1, 887)
            ' The fixed 5 replaces gdiv only for this V01_05 pass; kou below still receives the
            ' original gdiv.
            mae.TAN前_下("V01_05", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 5, gikbn1, Mn.複保F, 1, 887)
            ' mae is closed before kou is opened, so in these handlers the two are never open at
            ' the same time.
            mae.Close()

            kou.Open()
            ' kou gets its own copies of the page values before the update. gﾈﾝﾄﾞ is not handed
            ' over, only the month, the two codes, gdiv and gikbn1.
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            ' gikbn1 is both assigned to kou above and passed here as the argument.
            kou.V1更新02(gikbn1)
            kou.Close()

            ' Redirect with a single argument ends the current response, so 処理3 and 処理4 below do
            ' not run in the same click when 処理1 is checked.
            Response.Redirect("V01画面02.aspx") '遷移元のURL
        End If

        If 処理3.Checked = True Then
            ' Print selection 1 is set before the print window is requested; the Ｖ表No.2, 3 and 4
            ' handlers pass 5, 8 and 12 here.
            Call PriSelSet(1)

            ' The window is requested before TKS印 runs and the log line is written, and the page
            ' then carries on instead of redirecting.
            Call Window_Open("TPRINT.aspx?P=T1", "Ｖ表No.1印刷")
            tan.TKS印(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, Mn.複保F, 1, 887)
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報基礎", "印刷処理　Ｖ表No.1" & If(gikbn1 = 0, "(全体)", If(gikbn1 = 2, "(70一般)", If(gikbn1 = 3, "(70現役)", If(gikbn1 = 4, "(未就学)", If(gikbn1 = 5, "(前高齢)", ""))))), "")
            ' Status is refreshed last, after the print call and the log entry.
            Call Prs_状況Set()

        End If
        If 処理4.Checked = True Then
            ' CSV output only goes ahead when CSV_DATECHK returns True; otherwise no file name is
            ' set here.
            If CSV_DATECHK() = True Then

                ' Select Case True takes the first checked 被保 option in the order 1 to 5, and if
                ' none is checked no CSV call is made. The code's first digit follows the option
                ' (1 全体, 5 前高齢, 2 70一般, 3 70現役, 4 未就学) and its second digit the Ｖ表 number, so 被保3
                ' on Ｖ表No.1 gives V21.
                Select Case True

                    Case 被保1.Checked
                        CSVFILE_NAME_SET(Mn.複保F, "V11", "Ｖ表No.1(全体)", "下表V1(全体).csv")

                    Case 被保2.Checked
                        CSVFILE_NAME_SET(Mn.複保F, "V51", "Ｖ表No.1(前高齢)", "下表V1(前期).csv")

                    Case 被保3.Checked
                        CSVFILE_NAME_SET(Mn.複保F, "V21", "Ｖ表No.1(70一般)", "下表V1(70一).csv")

                    Case 被保4.Checked
                        CSVFILE_NAME_SET(Mn.複保F, "V31", "Ｖ表No.1(70現役)", "下表V1(70現).csv")

                    Case 被保5.Checked
                        CSVFILE_NAME_SET(Mn.複保F, "V41", "Ｖ表No.1(未就学)", "下表V1(未就).csv")

                End Select
            End If

        End If
    End Sub
    ''' <summary>
    ''' Ｖ表No.1 with Prs_ParamSet(2). Only the 処理1 path exists here, so checking 処理3 or 処理4 does
    ''' nothing on this button.
    ''' </summary>
    Protected Sub 様V21_Click(sender As Object, e As EventArgs) Handles 様V21.Click

        Prs_処理Ctrl()

        '呼び出し先で使用する引数をセット
        Prs_ParamSet(2)

        If 処理1.Checked = True Then '前処理選択時

            mae.Open()

            mae.TAN前_下("V01_01", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, 1, 887)
            mae.TAN前_下("V01_05", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 5, gikbn1, Mn.複保F, 1, 887)
            mae.Close()

            kou.Open()
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            kou.V1更新02(gikbn1)
            kou.Close()

            Response.Redirect("V01画面02.aspx") '遷移元のURL
        End If

    End Sub

    ''' <summary>
    ''' Ｖ表No.1 with Prs_ParamSet(3). It makes the same two TAN前_下 passes and the same V1更新02 call as
    ''' 様V10, but redirects to V01画面02M.aspx.
    ''' </summary>
    Protected Sub 様V88A_Click(sender As Object, e As EventArgs) Handles 様V88A.Click

        Prs_処理Ctrl()

        '呼び出し先で使用する引数をセット
        Prs_ParamSet(3)

        If 処理1.Checked = True Then '前処理選択時

            mae.Open()

            mae.TAN前_下("V01_01", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, 1, 887)
            mae.TAN前_下("V01_05", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 5, gikbn1, Mn.複保F, 1, 887)
            mae.Close()

            kou.Open()
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            kou.V1更新02(gikbn1)
            kou.Close()

            Response.Redirect("V01画面02M.aspx") '遷移元のURL
        End If
    End Sub
    ''' <summary>
    ''' Ｖ表No.1 with Prs_ParamSet(4); it is identical to 様V88A apart from that argument.
    ''' </summary>
    Protected Sub 様V88N_Click(sender As Object, e As EventArgs) Handles 様V88N.Click

        Prs_処理Ctrl()

        '呼び出し先で使用する引数をセット
        Prs_ParamSet(4)

        If 処理1.Checked = True Then '前処理選択時

            mae.Open()

            mae.TAN前_下("V01_01", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, 1, 887)
            mae.TAN前_下("V01_05", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 5, gikbn1, Mn.複保F, 1, 887)
            mae.Close()

            kou.Open()
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            kou.V1更新02(gikbn1)
            kou.Close()

            Response.Redirect("V01画面02M.aspx") '遷移元のURL
        End If
    End Sub
    ''' <summary>
    ''' Ｖ表No.2 with Prs_ParamSet(1), and the only Ｖ表No.2 handler with print and CSV steps.
    ''' </summary>
    Protected Sub 様V41_Click(sender As Object, e As EventArgs) Handles 様V41.Click

        Prs_処理Ctrl()

        '呼び出し先で使用する引数をセット
        Prs_ParamSet(1)

        If 処理1.Checked = True Then '前処理選択時

            mae.Open()

            ' Only one pass is made for Ｖ表No.2, where Ｖ表No.1 and No.4 make two.
            mae.TAN前_下("V02_01", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, 1, 887)
            mae.Close()

            kou.Open()
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            kou.V2更新02(gikbn1)
            kou.Close()

            Response.Redirect("V02画面02.aspx") '遷移元のURL
        End If

        If 処理3.Checked = True Then

            ' Selection 5 is used here. The rest of the print flow matches 様V10 except for the
            ' window title and the log text.
            Call PriSelSet(5)

            Call Window_Open("TPRINT.aspx?P=T1", "Ｖ表No.2印刷")
            tan.TKS印(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, Mn.複保F, 1, 887)
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報基礎", "印刷処理　Ｖ表No.2" & If(gikbn1 = 0, "(全体)", If(gikbn1 = 2, "(70一般)", If(gikbn1 = 3, "(70現役)", If(gikbn1 = 4, "(未就学)", If(gikbn1 = 5, "(前高齢)", ""))))), "")
            Call Prs_状況Set()

        End If

        If 処理4.Checked = True Then

            If CSV_DATECHK() = True Then

                ' Same first-checked rule as in 様V10, with codes ending in 2 for Ｖ表No.2. For
                ' example, 被保2 gives V52 and 下表V2(前期).csv.
                Select Case True

                    Case 被保1.Checked
                        CSVFILE_NAME_SET(Mn.複保F, "V12", "Ｖ表No.2(全体)", "下表V2(全体).csv")

                    Case 被保2.Checked
                        CSVFILE_NAME_SET(Mn.複保F, "V52", "Ｖ表No.2(前高齢)", "下表V2(前期).csv")

                    Case 被保3.Checked
                        CSVFILE_NAME_SET(Mn.複保F, "V22", "Ｖ表No.2(70一般)", "下表V2(70一).csv")

                    Case 被保4.Checked
                        CSVFILE_NAME_SET(Mn.複保F, "V32", "Ｖ表No.2(70現役)", "下表V2(70現).csv")

                    Case 被保5.Checked
                        CSVFILE_NAME_SET(Mn.複保F, "V42", "Ｖ表No.2(未就学)", "下表V2(未就).csv")

                End Select
            End If

        End If

    End Sub

    ''' <summary>
    ''' Ｖ表No.2 with Prs_ParamSet(2); it has only the 処理1 path and ends on V02画面02.aspx.
    ''' </summary>
    Protected Sub 様V51_Click(sender As Object, e As EventArgs) Handles 様V51.Click

        Prs_処理Ctrl()

        '呼び出し先で使用する引数をセット
        Prs_ParamSet(2)

        If 処理1.Checked = True Then '前処理選択時

            mae.Open()

            mae.TAN前_下("V02_01", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, 1, 887)
            mae.Close()

            kou.Open()
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            kou.V2更新02(gikbn1)
            kou.Close()

            Response.Redirect("V02画面02.aspx") '遷移元のURL
        End If

    End Sub

    ''' <summary>
    ''' Ｖ表No.2 with Prs_ParamSet(3). Unlike the Ｖ表No.1 handlers for arguments 3 and 4, it redirects
    ''' to the same page as arguments 1 and 2.
    ''' </summary>
    Protected Sub 様V80_Click(sender As Object, e As EventArgs) Handles 様V80.Click

        Prs_処理Ctrl()

        '呼び出し先で使用する引数をセット
        Prs_ParamSet(3)

        If 処理1.Checked = True Then '前処理選択時

            mae.Open()

            mae.TAN前_下("V02_01", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, 1, 887)
            mae.Close()

            kou.Open()
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            kou.V2更新02(gikbn1)
            kou.Close()

            Response.Redirect("V02画面02.aspx") '遷移元のURL
        End If

    End Sub

    ''' <summary>
    ''' Ｖ表No.3 with Prs_ParamSet(1), and the only Ｖ表No.3 handler with print and CSV steps. After
    ''' V3更新02, the entry page it redirects to depends on gﾈﾝｹﾞﾂ.
    ''' </summary>
    Protected Sub 様V81_Click(sender As Object, e As EventArgs) Handles 様V81.Click

        Prs_処理Ctrl()

        '呼び出し先で使用する引数をセット
        Prs_ParamSet(1)

        If 処理1.Checked = True Then '前処理選択時

            mae.Open()

            mae.TAN前_下("V03_01", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, 1, 887)
            mae.Close()

            kou.Open()
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            kou.V3更新02(gikbn1)
            kou.Close()

            '2018年10月 更新
            '手数料、事務取扱負担金の追加 

            If gﾈﾝｹﾞﾂ >= "2018/07/01" Then
                ' gﾈﾝｹﾞﾂ values at or after the threshold in the condition go to V03画面03.aspx and
                ' earlier ones to V03画面02.aspx. The other three Ｖ表No.3 handlers make the same
                ' split.
                Response.Redirect("V03画面03.aspx") '遷移元のURL

            Else
                Response.Redirect("V03画面02.aspx") '遷移元のURL

            End If

        End If

        If 処理3.Checked = True Then

            ' Selection 8 is used for Ｖ表No.3.
            Call PriSelSet(8)

            Call Window_Open("TPRINT.aspx?P=T1", "Ｖ表No.3印刷")
            tan.TKS印(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, Mn.複保F, 1, 887)
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報基礎", "印刷処理　Ｖ表No.3" & If(gikbn1 = 0, "(全体)", If(gikbn1 = 2, "(70一般)", If(gikbn1 = 3, "(70現役)", If(gikbn1 = 4, "(未就学)", If(gikbn1 = 5, "(前高齢)", ""))))), "")
            Call Prs_状況Set()

        End If

        If 処理4.Checked = True Then

            If CSV_DATECHK() = True Then

                ' Codes end in 3 for Ｖ表No.3. For example, 被保5 gives V43 and 下表V3(未就).csv.
                Select Case True

                    Case 被保1.Checked
                        CSVFILE_NAME_SET(Mn.複保F, "V13", "Ｖ表No.3(全体)", "下表V3(全体).csv")

                    Case 被保2.Checked
                        CSVFILE_NAME_SET(Mn.複保F, "V53", "Ｖ表No.3(前高齢)", "下表V3(前期).csv")

                    Case 被保3.Checked
                        CSVFILE_NAME_SET(Mn.複保F, "V23", "Ｖ表No.3(70一般)", "下表V3(70一).csv")

                    Case 被保4.Checked
                        CSVFILE_NAME_SET(Mn.複保F, "V33", "Ｖ表No.3(70現役)", "下表V3(70現).csv")

                    Case 被保5.Checked
                        CSVFILE_NAME_SET(Mn.複保F, "V43", "Ｖ表No.3(未就学)", "下表V3(未就).csv")

                End Select
            End If
        End If

    End Sub

    ''' <summary>
    ''' Ｖ表No.3 with Prs_ParamSet(2); it has only the 処理1 path and splits the redirect on gﾈﾝｹﾞﾂ as
    ''' 様V81 does.
    ''' </summary>
    Protected Sub 様V82N_Click(sender As Object, e As EventArgs) Handles 様V82N.Click

        Prs_処理Ctrl()

        '呼び出し先で使用する引数をセット
        Prs_ParamSet(2)

        If 処理1.Checked = True Then '前処理選択時

            mae.Open()

            mae.TAN前_下("V03_01", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, 1, 887)
            mae.Close()

            kou.Open()
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            kou.V3更新02(gikbn1)
            kou.Close()

            If gﾈﾝｹﾞﾂ >= "2018/07/01" Then
                Response.Redirect("V03画面03.aspx") '遷移元のURL
            Else
                Response.Redirect("V03画面02.aspx") '遷移元のURL
            End If
        End If

    End Sub
    ''' <summary>
    ''' Ｖ表No.3 with Prs_ParamSet(3); the body matches 様V82N apart from that argument.
    ''' </summary>
    Protected Sub 様V82A_Click(sender As Object, e As EventArgs) Handles 様V82A.Click

        Prs_処理Ctrl()

        '呼び出し先で使用する引数をセット
        Prs_ParamSet(3)

        If 処理1.Checked = True Then '前処理選択時

            mae.Open()

            mae.TAN前_下("V03_01", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, 1, 887)
            mae.Close()

            kou.Open()
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            kou.V3更新02(gikbn1)
            kou.Close()

            If gﾈﾝｹﾞﾂ >= "2018/07/01" Then
                Response.Redirect("V03画面03.aspx") '遷移元のURL
            Else
                Response.Redirect("V03画面02.aspx") '遷移元のURL

            End If

        End If

    End Sub

    ''' <summary>
    ''' Ｖ表No.3 with Prs_ParamSet(4); again only that argument differs from the other Ｖ表No.3
    ''' handlers' 処理1 path.
    ''' </summary>
    Protected Sub 様V86_Click(sender As Object, e As EventArgs) Handles 様V86.Click

        Prs_処理Ctrl()

        '呼び出し先で使用する引数をセット
        Prs_ParamSet(4)

        If 処理1.Checked = True Then '前処理選択時

            mae.Open()

            mae.TAN前_下("V03_01", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, 1, 887)
            mae.Close()

            kou.Open()
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            kou.V3更新02(gikbn1)
            kou.Close()

            If gﾈﾝｹﾞﾂ >= "2018/07/01" Then
                Response.Redirect("V03画面03.aspx") '遷移元のURL
            Else
                Response.Redirect("V03画面02.aspx") '遷移元のURL
            End If
        End If

    End Sub

    ''' <summary>
    ''' Ｖ表No.4 with Prs_ParamSet(1), including print and CSV steps. Its 処理1 path makes two TAN前_下
    ''' passes before V4更新02.
    ''' </summary>
    Protected Sub 様V87_Click(sender As Object, e As EventArgs) Handles 様V87.Click

        Prs_処理Ctrl()

        '呼び出し先で使用する引数をセット
        Prs_ParamSet(1)

        If 処理1.Checked = True Then '前処理選択時

            mae.Open()

            mae.TAN前_下("V04_01", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, 1, 887)
            ' The V04_02 pass passes a fixed 3 where the first pass passes gdiv, while kou below
            ' still receives the unchanged gdiv.
            mae.TAN前_下("V04_02", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 3, gikbn1, Mn.複保F, 1, 887)
            mae.Close()

            kou.Open()
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            kou.V4更新02(gikbn1)
            kou.Close()


            Response.Redirect("V04画面02.aspx") '遷移元のURL

        End If

        If 処理3.Checked = True Then
            ' Selection 12 is used for Ｖ表No.4.
            Call PriSelSet(12)

            Call Window_Open("TPRINT.aspx?P=T1", "Ｖ表No.4印刷")
            tan.TKS印(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, Mn.複保F, 1, 887)
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報基礎", "印刷処理　Ｖ表No.4" & If(gikbn1 = 0, "(全体)", If(gikbn1 = 2, "(70一般)", If(gikbn1 = 3, "(70現役)", If(gikbn1 = 4, "(未就学)", If(gikbn1 = 5, "(前高齢)", ""))))), "")
            Call Prs_状況Set()

        End If
        If 処理4.Checked = True Then

            If CSV_DATECHK() = True Then
                ' Codes end in 4 for Ｖ表No.4. For example, 被保1 gives V14 and 下表V4(全体).csv.
                Select Case True

                    Case 被保1.Checked
                        CSVFILE_NAME_SET(Mn.複保F, "V14", "Ｖ表No.4(全体)", "下表V4(全体).csv")

                    Case 被保2.Checked
                        CSVFILE_NAME_SET(Mn.複保F, "V54", "Ｖ表No.4(前高齢)", "下表V4(前期).csv")

                    Case 被保3.Checked
                        CSVFILE_NAME_SET(Mn.複保F, "V24", "Ｖ表No.4(70一般)", "下表V4(70一).csv")

                    Case 被保4.Checked
                        CSVFILE_NAME_SET(Mn.複保F, "V34", "Ｖ表No.4(70現役)", "下表V4(70現).csv")

                    Case 被保5.Checked
                        CSVFILE_NAME_SET(Mn.複保F, "V44", "Ｖ表No.4(未就学)", "下表V4(未就).csv")

                End Select
            End If
        End If

    End Sub

    ''' <summary>
    ''' Ｖ表No.4 with Prs_ParamSet(2); it has only the 処理1 path and shares V04画面02.aspx with every
    ''' Ｖ表No.4 handler.
    ''' </summary>
    Protected Sub 様V88_Click(sender As Object, e As EventArgs) Handles 様V88.Click

        Prs_処理Ctrl()

        '呼び出し先で使用する引数をセット
        Prs_ParamSet(2)

        If 処理1.Checked = True Then '前処理選択時

            mae.Open()

            mae.TAN前_下("V04_01", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, 1, 887)
            mae.TAN前_下("V04_02", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 3, gikbn1, Mn.複保F, 1, 887)
            mae.Close()

            kou.Open()
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            kou.V4更新02(gikbn1)
            kou.Close()

            Response.Redirect("V04画面02.aspx") '遷移元のURL
        End If

    End Sub

    ''' <summary>
    ''' Ｖ表No.4 with Prs_ParamSet(3); it is identical to 様V88 apart from that argument.
    ''' </summary>
    Protected Sub 様V89A_Click(sender As Object, e As EventArgs) Handles 様V89A.Click

        Prs_処理Ctrl()

        '呼び出し先で使用する引数をセット
        Prs_ParamSet(3)

        If 処理1.Checked = True Then '前処理選択時

            mae.Open()

            mae.TAN前_下("V04_01", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, 1, 887)
            mae.TAN前_下("V04_02", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 3, gikbn1, Mn.複保F, 1, 887)
            mae.Close()

            kou.Open()
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            kou.V4更新02(gikbn1)
            kou.Close()

            Response.Redirect("V04画面02.aspx") '遷移元のURL
        End If

    End Sub

    ''' <summary>
    ''' Ｖ表No.4 with Prs_ParamSet(4); it makes the same two passes and the same redirect as the other
    ''' Ｖ表No.4 handlers.
    ''' </summary>
    Protected Sub 様V89N_Click(sender As Object, e As EventArgs) Handles 様V89N.Click

        Prs_処理Ctrl()

        '呼び出し先で使用する引数をセット
        Prs_ParamSet(4)

        If 処理1.Checked = True Then '前処理選択時

            mae.Open()

            mae.TAN前_下("V04_01", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, 1, 887)
            mae.TAN前_下("V04_02", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 3, gikbn1, Mn.複保F, 1, 887)
            mae.Close()

            kou.Open()
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            kou.V4更新02(gikbn1)
            kou.Close()

            ' As in every 処理1 path in this file, the redirect ends the request, so nothing after
            ' it runs for this click.
            Response.Redirect("V04画面02.aspx") '遷移元のURL
        End If

    End Sub
#End Region

End Class
End Namespace
