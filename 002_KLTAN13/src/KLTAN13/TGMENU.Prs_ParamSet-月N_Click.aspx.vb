' Handles the monthly-report menu buttons on TGMENU for 別表V, its prior-year variant (VZ) and 別表N.
' Each click handler first calls Prs_処理Ctrl and then Prs_ParamSet. Prs_ParamSet derives the
' year-start string gﾈﾝﾄﾞ from the month in pm.gﾈﾝｹﾞﾂ and takes gikbn1 from the 被保 radio buttons.
' It stores pm in Session("Param") and copies its values into page fields. The handler then runs
' the checked 処理 option (transfer, update, print or CSV extract), all driven by those page fields.
' Transfer and update end in Response.Redirect, which ends the request, so later options in the
' same handler do not run after them.
Namespace KLTAN13
Partial Public Class TGMENU
    Inherits System.Web.UI.Page

    '=========================================================================================
    '       時点パラメータの設定（月報用） 
    '=========================================================================================
    Private Sub Prs_ParamSet(ByVal w様式 As String, ByVal wDIV As Integer, Optional ByVal w被保 As Integer = 9)

        ' Chooses the year for pm.gﾈﾝﾄﾞ from the form code and the month of pm.gﾈﾝｹﾞﾂ. Every
        ' branch yields January 1 of either the leading four characters of pm.gﾈﾝｹﾞﾂ or that
        ' number minus one. A code matching no Case leaves pm.gﾈﾝﾄﾞ unchanged.
        Select Case w様式

            ' Months 01–03 roll back a year and 04–12 keep it, so 2024/02 gives "2024" minus one,
            ' i.e. "2023/01/01", and 2024/04 gives "2024/01/01". The month cases compare two-digit
            ' strings, and the zero padding from "MM" keeps "10" to "12" inside "04" To "12".
            Case "W", "K", ""
                Select Case pm.gﾈﾝｹﾞﾂ.ToString("MM")               '当月
                    Case "01" To "03"
                        pm.gﾈﾝﾄﾞ = (Left(pm.gﾈﾝｹﾞﾂ, 4) - 1) & "/01/01"
                    Case "04" To "12"
                        pm.gﾈﾝﾄﾞ = (Left(pm.gﾈﾝｹﾞﾂ, 4)) & "/01/01"
                End Select
            Case "V"
                Select Case pm.gﾈﾝｹﾞﾂ.ToString("MM")               '当月（全国）
                    Case "01" To "03"
                        pm.gﾈﾝﾄﾞ = (Left(pm.gﾈﾝｹﾞﾂ, 4) - 1) & "/01/01"
                    Case "04"
                        ' And binds tighter than Or, so this reads (処理1 unchecked And 被保1 checked)
                        ' Or (処理1 checked And w被保 = 0). The handlers here pass no w被保, so it stays
                        ' 9 and only the first pair can pick the current year. For example,
                        ' 2023/04 with 処理1 checked gives "2022/01/01".
                        If 処理1.Checked = False And 被保1.Checked = True Or 処理1.Checked = True And w被保 = 0 Then
                            pm.gﾈﾝﾄﾞ = (Left(pm.gﾈﾝｹﾞﾂ, 4)) & "/01/01"
                        Else
                            pm.gﾈﾝﾄﾞ = (Left(pm.gﾈﾝｹﾞﾂ, 4) - 1) & "/01/01"
                        End If
                    Case "05"
                        pm.gﾈﾝﾄﾞ = (Left(pm.gﾈﾝｹﾞﾂ, 4)) & "/01/01"
                    Case "06" To "12"
                        pm.gﾈﾝﾄﾞ = (Left(pm.gﾈﾝｹﾞﾂ, 4)) & "/01/01"
                End Select
            ' VZ and N, used by 月VZ_Click and 月N_Click, fall here and move the boundary to June:
            ' 2023/05 gives "2022/01/01" and 2023/06 gives "2023/01/01".
            Case "C", "F", "N", "U", "VZ"
                Select Case pm.gﾈﾝｹﾞﾂ.ToString("MM")               '当月
                    Case "01" To "05"
                        pm.gﾈﾝﾄﾞ = (Left(pm.gﾈﾝｹﾞﾂ, 4) - 1) & "/01/01"
                    Case "06" To "12"
                        pm.gﾈﾝﾄﾞ = (Left(pm.gﾈﾝｹﾞﾂ, 4)) & "/01/01"
                End Select
            ' WZ and KZ ignore the month and always take the previous year.
            Case "WZ", "KZ"
                pm.gﾈﾝﾄﾞ = (Left(pm.gﾈﾝｹﾞﾂ, 4) - 1) & "/01/01"
        End Select
        ' Maps the checked 被保 button to gikbn1 in a non-numeric order (被保3 gives 5, 被保4 gives 2),
        ' matching the labels in the log text and the CSV codes below. With none checked,
        ' pm.gikbn1 keeps its earlier value.
        If 被保1.Checked Then
            pm.gikbn1 = 0
        ElseIf 被保2.Checked Then
            pm.gikbn1 = 1
        ElseIf 被保3.Checked Then
            pm.gikbn1 = 5
        ElseIf 被保4.Checked Then
            pm.gikbn1 = 2
        ElseIf 被保5.Checked Then
            pm.gikbn1 = 3
        ElseIf 被保6.Checked Then
            pm.gikbn1 = 4
        End If
        ' The menu targets and secondary codes are reset on each call, so values left in pm by an
        ' earlier action do not carry forward.
        pm.gdiv = wDIV
        pm.gmenu = "TGMENU.aspx"
        pm.gmenu1 = ""
        pm.gmenu2 = ""
        pm.gmenu3 = ""
        pm.gikbn2 = 0
        pm.gikbn3 = 0
        pm.gskbn1 = ""
        pm.gskbn2 = ""
        pm.gskbn3 = ""
        ' pm is saved to the session before the copies below, so later requests in the same
        ' session can read it; the page fields assigned next are what the handlers pass to mae,
        ' kou, tan and cm.
        Session("Param") = pm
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

    '=========================================================================================
    '       対象期前年処理(別表V)
    '=========================================================================================
    Protected Sub 月VZ_Click(sender As Object, e As EventArgs) Handles 月VZ.Click

        ' Prs_ParamSet must run before any 処理 branch, because those branches read gﾈﾝﾄﾞ, gikbn1
        ' and the other page fields it assigns.
        Prs_処理Ctrl()
        Prs_ParamSet("VZ", 0)                               '時点パラメータの設定

        'データ転記ボタン
        If 処理1.Checked Then
            Dim DENKI_URL As String
            ' Transfer prepares 別表V data through mae, logs the action and redirects to TTENKI.aspx
            ' with suffix ",1"; 月V uses ",2" and 月N ",3".
            mae.Open()
            mae.TAN前_別月("別表V", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, 1, 887)
            mae.Close()
            DENKI_URL = ""
            DENKI_URL += "TTENKI.aspx?P=T2"
            DENKI_URL += ",1"
            ' The nested If turns gikbn1 into the label appended to the log text; a value outside
            ' 0–5 appends nothing.
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報", "データ転記処理　別表Ｖ表（前年）" & If(gikbn1 = 0, "(全体)", If(gikbn1 = 1, "(一般)", If(gikbn1 = 2, "(70一般)", If(gikbn1 = 3, "(70現役)", If(gikbn1 = 4, "(未就学)", If(gikbn1 = 5, "(前高齢)", "")))))), "")
            Response.Redirect(DENKI_URL)
        End If

        'データ更新ボタン
        If 処理2.Checked Then
            ' Update repeats the same mae preparation as transfer before kou writes the table.
            mae.Open()
            mae.TAN前_別月("別表V", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, 1, 887)
            mae.Close()

            ' kou receives the period, key and gikbn1 values before the update method is chosen.
            kou.Open()
            kou.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            ' Unlike 月V_Click, the newest version here is picked by gﾈﾝﾄﾞ, not gﾈﾝｹﾞﾂ. With VZ's
            ' June boundary, month 2023/05 yields gﾈﾝﾄﾞ "2022/01/01" and falls to 別V更新21, while
            ' 2023/06 yields "2023/01/01" and uses 別V更新31.
            If gﾈﾝﾄﾞ >= "2023/01/01" Then '制度変更R5.1de31
                kou.別V更新31(gikbn1)
            ElseIf gﾈﾝｹﾞﾂ >= "2018/07/01" Then
                kou.別V更新21(gikbn1)
            Else
                kou.別V更新11(gikbn1)
            End If
            kou.Close()
            ' The result page follows the update version: screens ending in 1 when gikbn1 is 0 and
            ' in 2 otherwise. They use the same date tests as the update above, so page and data
            ' stay in step.
            If gikbn1 = 0 Then
                If gﾈﾝﾄﾞ >= "2023/01/01" Then
                    Response.Redirect("別V画面31.aspx")
                ElseIf gﾈﾝｹﾞﾂ >= "2018/07/01" Then
                    Response.Redirect("別V画面21.aspx")
                Else
                    Response.Redirect("別V画面11.aspx")
                End If
            Else
                If gﾈﾝﾄﾞ >= "2023/01/01" Then
                    Response.Redirect("別V画面32.aspx")
                ElseIf gﾈﾝｹﾞﾂ >= "2018/07/01" Then
                    Response.Redirect("別V画面22.aspx")
                Else
                    Response.Redirect("別V画面12.aspx")
                End If
            End If
        End If

        '印刷処理ボタン
        If 処理4.Checked Then
            ' Print passes 1 to PriSelSet here, 2 in 月V and 3 in 月N, then opens the print page in
            ' a window, runs tan.TTS印, logs and calls Prs_状況Set. No redirect follows, so the
            ' request returns to this page.
            PriSelSet(1)
            Window_Open("TPRINT.aspx?P=T2", "別表Ｖ表（前年）印刷")

            tan.TTS印(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, Mn.複保F, 1, 887)
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報", "印刷処理　別表Ｖ表（前年）" & If(gikbn1 = 0, "(全体)", If(gikbn1 = 1, "(一般)", If(gikbn1 = 2, "(70一般)", If(gikbn1 = 3, "(70現役)", If(gikbn1 = 4, "(未就学)", If(gikbn1 = 5, "(前高齢)", "")))))), "")
            Prs_状況Set()
        End If

    End Sub

    '=========================================================================================
    '       別表V
    '=========================================================================================
    Protected Sub 月V_Click(sender As Object, e As EventArgs) Handles 月V.Click
        Prs_処理Ctrl()
        Prs_ParamSet("V", 0)                               '時点パラメータの設定

        'データ転記ボタン
        If 処理1.Checked Then
            Dim DENKI_URL As String
            mae.Open()
            mae.TAN前_別月("別表V", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, 1, 887)
            mae.Close()
            DENKI_URL = ""
            DENKI_URL += "TTENKI.aspx?P=T2"
            DENKI_URL += ",2"
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報", "データ転記処理　別表Ｖ表" & If(gikbn1 = 0, "(全体)", If(gikbn1 = 1, "(一般)", If(gikbn1 = 2, "(70一般)", If(gikbn1 = 3, "(70現役)", If(gikbn1 = 4, "(未就学)", If(gikbn1 = 5, "(前高齢)", "")))))), "")
            Response.Redirect(DENKI_URL)
        End If

        'データ更新ボタン
        If 処理2.Checked Then
            mae.Open()
            mae.TAN前_別月("別表V", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, 1, 887)
            mae.Close()
            kou.Open()
            kou.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            ' For V, version 31 starts at month 2023/05 by gﾈﾝｹﾞﾂ, so 2023/04 goes to 別V更新21.
            If gﾈﾝｹﾞﾂ >= "2023/05/01" Then '制度変更R5.5de31
                kou.別V更新31(gikbn1)
            ElseIf gﾈﾝｹﾞﾂ >= "2018/07/01" Then
                kou.別V更新21(gikbn1)
            Else
                kou.別V更新11(gikbn1)
            End If
            kou.Close()
            If gikbn1 = 0 Then
                If gﾈﾝｹﾞﾂ >= "2023/05/01" Then
                    Response.Redirect("別V画面31.aspx")
                ElseIf gﾈﾝｹﾞﾂ >= "2018/07/01" Then
                    Response.Redirect("別V画面21.aspx")
                Else
                    Response.Redirect("別V画面11.aspx")
                End If
            Else
                If gﾈﾝｹﾞﾂ >= "2023/05/01" Then
                    Response.Redirect("別V画面32.aspx")
                ElseIf gﾈﾝｹﾞﾂ >= "2018/07/01" Then
                    Response.Redirect("別V画面22.aspx")
                Else
                    Response.Redirect("別V画面12.aspx")
                End If
            End If
        End If

        '印刷処理ボタン
        If 処理4.Checked Then
            PriSelSet(2)
            Window_Open("TPRINT.aspx?P=T2", "別表Ｖ表印刷")

            tan.TTS印(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, Mn.複保F, 1, 887)
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報", "印刷処理　別表Ｖ表" & If(gikbn1 = 0, "(全体)", If(gikbn1 = 1, "(一般)", If(gikbn1 = 2, "(70一般)", If(gikbn1 = 3, "(70現役)", If(gikbn1 = 4, "(未就学)", If(gikbn1 = 5, "(前高齢)", "")))))), "")
            Prs_状況Set()
        End If

        'CSV抽出処理
        If 処理5.Checked Then
            ' CSV extraction runs only when CSV_DATECHK returns True. Select Case True runs the
            ' case of the first checked 被保 button. 被保2 has no case, so nothing is set when it is
            ' the one checked.
            If CSV_DATECHK() = True Then
                Select Case True
                    Case 被保1.Checked
                        CSVFILE_NAME_SET(Mn.複保F, "V10", "別表Ｖ表(全体)", "別表V(全体).csv")
                    Case 被保3.Checked
                        CSVFILE_NAME_SET(Mn.複保F, "V50", "別表Ｖ表(前高齢)", "別表V(前期).csv")
                    Case 被保4.Checked
                        CSVFILE_NAME_SET(Mn.複保F, "V20", "別表Ｖ表(70一般)", "別表V(70一).csv")
                    Case 被保5.Checked
                        CSVFILE_NAME_SET(Mn.複保F, "V30", "別表Ｖ表(70現役)", "別表V(70現).csv")
                    Case 被保6.Checked
                        CSVFILE_NAME_SET(Mn.複保F, "V40", "別表Ｖ表(未就学)", "別表V(未就).csv")
                End Select
            End If
        End If

    End Sub

    '=========================================================================================
    '       別表N
    '=========================================================================================
    Protected Sub 月N_Click(sender As Object, e As EventArgs) Handles 月N.Click
        Prs_処理Ctrl()
        ' N takes the June boundary from the C/F/N/U/VZ case of Prs_ParamSet.
        Prs_ParamSet("N", 0)                               '時点パラメータの設定

        'データ転記ボタン
        If 処理1.Checked Then
            Dim DENKI_URL As String
            mae.Open()
            mae.TAN前_別月("別表N", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, 1, 887)
            mae.Close()
            DENKI_URL = ""
            DENKI_URL += "TTENKI.aspx?P=T2"
            DENKI_URL += ",3"
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報", "データ転記処理　別表Ｎ表" & If(gikbn1 = 0, "(全体)", If(gikbn1 = 1, "(一般)", If(gikbn1 = 2, "(70一般)", If(gikbn1 = 3, "(70現役)", If(gikbn1 = 4, "(未就学)", If(gikbn1 = 5, "(前高齢)", "")))))), "")
            Response.Redirect(DENKI_URL)
        End If

        'データ更新ボタン
        If 処理2.Checked Then
            mae.Open()
            mae.TAN前_別月("別表N", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, 1, 887)
            mae.Close()

            kou.Open()
            kou.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            ' For N, version 31 starts at month 2023/06, a month later than in 月V_Click, so
            ' 2023/05 goes to 別N更新21.
            If gﾈﾝｹﾞﾂ >= "2023/06/01" Then '制度変更R5.6de31
                kou.別N更新31(gikbn1)
            ElseIf gﾈﾝｹﾞﾂ >= "2018/07/01" Then
                kou.別N更新21(gikbn1)
            Else
                kou.別N更新11(gikbn1)
            End If
            kou.Close()
            If gikbn1 = 0 Then
                If gﾈﾝｹﾞﾂ >= "2023/06/01" Then
                    Response.Redirect("別N画面31.aspx")
                ElseIf gﾈﾝｹﾞﾂ >= "2018/07/01" Then
                    Response.Redirect("別N画面21.aspx")
                Else
                    Response.Redirect("別N画面11.aspx")
                End If
            Else
                If gﾈﾝｹﾞﾂ >= "2023/06/01" Then
                    Response.Redirect("別N画面32.aspx")
                ElseIf gﾈﾝｹﾞﾂ >= "2018/07/01" Then
                    Response.Redirect("別N画面22.aspx")
                Else
                    Response.Redirect("別N画面12.aspx")
                End If
            End If
        End If

        '印刷処理ボタン
        If 処理4.Checked Then
            PriSelSet(3)
            Window_Open("TPRINT.aspx?P=T2", "別表Ｎ表印刷")

            tan.TTS印(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, Mn.複保F, 1, 887)
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報", "印刷処理　別表Ｎ表" & If(gikbn1 = 0, "(全体)", If(gikbn1 = 1, "(一般)", If(gikbn1 = 2, "(70一般)", If(gikbn1 = 3, "(70現役)", If(gikbn1 = 4, "(未就学)", If(gikbn1 = 5, "(前高齢)", "")))))), "")
            Prs_状況Set()
        End If

        'CSV抽出処理
        If 処理5.Checked Then
            ' Same selection as 月V_Click with N codes; 被保2 again has no case.
            If CSV_DATECHK() = True Then
                Select Case True
                    Case 被保1.Checked
                        CSVFILE_NAME_SET(Mn.複保F, "N10", "別表Ｎ表(全体)", "別表N(全体).csv")
                    Case 被保3.Checked
                        CSVFILE_NAME_SET(Mn.複保F, "N50", "別表Ｎ表(前高齢)", "別表N(前期).csv")
                    Case 被保4.Checked
                        CSVFILE_NAME_SET(Mn.複保F, "N20", "別表Ｎ表(70一般)", "別表N(70一).csv")
                    Case 被保5.Checked
                        CSVFILE_NAME_SET(Mn.複保F, "N30", "別表Ｎ表(70現役)", "別表N(70現).csv")
                    Case 被保6.Checked
                        CSVFILE_NAME_SET(Mn.複保F, "N40", "別表Ｎ表(未就学)", "別表N(未就).csv")
                End Select
            End If
        End If

    End Sub

End Class
End Namespace
