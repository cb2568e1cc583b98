Imports System.Text
Imports System.Web
Imports System.Web.UI

Namespace KLTAN13
Partial Public Class TGMENU
    Inherits System.Web.UI.Page

    Private Const EdHcd市 As Integer = 299

    ''' <summary>
    ''' Prs_処理Ctrl runs first, so the radio and checkbox state is saved to Session even when 処理2 is
    ''' unchecked and nothing else happens. 月FK7 and 月FK8 repeat these steps and differ only in the
    ''' second Prs_ParamSet argument (7 and 8).
    ''' </summary>
    Protected Sub 月FK6_Click(sender As Object, e As EventArgs) Handles 月FK6.Click
        Prs_処理Ctrl()
        Prs_ParamSet("F", 6, 9)
        If 処理2.Checked Then
            ' mae is closed before kou is opened, so the two are never open together here.
            mae.Open()
            mae.TAN前_調("FC_02", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv, gikbn1, Mn.複保F, 1, EdHcd市)
            mae.Close()
            kou.Open()
            ' kou gets its own copies of the year, month, prefecture, insurer, division and kbn
            ' values before F_02COPY and F_02更新2 run on it.
            kou.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.gdiv = gdiv
            kou.gikbn1 = gikbn1
            ' F_02COPY runs only when gikbn1 is 0; every gikbn1 then goes through F_02更新2 with
            ' that value.
            If gikbn1 = 0 Then
                kou.F_02COPY()
            End If
            kou.F_02更新2(gikbn1)
            kou.Close()
            ' Response.Redirect with no second argument ends the request, so kou is closed before
            ' it.
            Response.Redirect("F_02画面2.aspx")
        End If
    End Sub
    Protected Sub 月FK7_Click(sender As Object, e As EventArgs) Handles 月FK7.Click
        Prs_処理Ctrl()
        Prs_ParamSet("F", 7, 9)

        If 処理2.Checked Then
            mae.Open()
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
    Protected Sub 月FK8_Click(sender As Object, e As EventArgs) Handles 月FK8.Click
        Prs_処理Ctrl()
        Prs_ParamSet("F", 8, 9)

        If 処理2.Checked Then
            mae.Open()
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
    Protected Sub ヘルプ_Click(sender As Object, e As EventArgs) Handles ヘルプ.Click
        Window_Open("PDF/HELP_TOKYO2.pdf", "ヘルプ")
    End Sub
    Protected Sub データ入出力_Click(sender As Object, e As EventArgs) Handles データ入出力.Click
        ' This page is recorded as gmenu and gmenu1 to gmenu3 are cleared; pm goes back into
        ' Session so FDGTMENU3.aspx sees these values.
        pm.gmenu = "TGMENU.aspx"
        pm.gmenu1 = ""
        pm.gmenu2 = ""
        pm.gmenu3 = ""
        Session("Param") = pm

        Response.Redirect("FDGTMENU3.aspx")

    End Sub


    Protected Sub 月報チェック_Click(sender As Object, e As EventArgs) Handles 月報チェック.Click
        ' d stays 0, so the target is always TCHECK.aspx?P=T4,0.
        Dim d As Integer = 0
        Prs_処理Ctrl()
        Prs_ParamSet("", 0, 9)
        Dim targetUrl As String = ""
        targetUrl += "TCHECK.aspx?P=T4"
        targetUrl += "," & d.ToString

        ' The log entry is written before the redirect, since nothing after Response.Redirect
        ' runs.
        cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報", "月報チェック", "")

        Response.Redirect(targetUrl)
    End Sub

    Protected Sub 一括処理_Click(sender As Object, e As EventArgs) Handles 一括処理.Click
        Dim d As Integer = 0
        '状況確認
        If 処理3.Checked = True AndAlso g状況f(2) = 0 Then
            JMsgBox("入力処理が終了していません！", "未就学児分の「別表Ｎ」の入力処理を行って下さい。")
            Exit Sub
        End If

        Prs_処理Ctrl()
        If 処理1.Checked = True Then
            Dim i As Integer
            mae.Open()
            '前提処理
            For i = 0 To 5
                If i = 1 Then Continue For
                ' And binds tighter than Or, so the extra VZ step runs for i = 0 when the month is
                ' 04 and for every visited i when the month is 05.
                If i = 0 And gﾈﾝｹﾞﾂ.ToString("MM") = "04" Or gﾈﾝｹﾞﾂ.ToString("MM") = "05" Then
                    Prs_ParamSet("VZ", 0, i)
                    mae.TAN前_別月("別表V", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0, i, 0, 1, 887)
                End If
                Prs_ParamSet("V", 0, i)
                mae.TAN前_別月("別表V", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0, i, 0, 1, 887)
                Prs_ParamSet("N", 0, 9)
                mae.TAN前_別月("別表N", gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, 0, i, 0, 1, 887)
            Next
            mae.Close()
            'データ転記
            Dim targetUrl As String = ""
            ' The redirect ends the request, so the 処理3 and 処理4 blocks below are not reached.
            targetUrl += "TTENKI.aspx?P=T2"
            targetUrl += ",9"

            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報", "データ転記処理（一括）", "")

            Response.Redirect(targetUrl)
        End If
        If 処理3.Checked = True Then
            Prs_ParamSet("", 0, 9)
            Dim targetUrl As String = ""
            targetUrl += "TCHECK.aspx?P=T2"
            targetUrl += "," & d.ToString

            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報", "チェック処理（一括）", "")

            Response.Redirect(targetUrl)
        End If
        If 処理4.Checked = True Then

            Prs_ParamSet("", 0, 9)
            ' With any SEL box ticked, PriSelSet gets 999 and the log says 選択; otherwise it gets 0
            ' and the log says 一括. gikbn1 0 to 5 add a group label, e.g. 3 gives (70現役); other
            ' values add nothing.
            If SelStatus() = True Then
                Call PriSelSet(999)
                cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報", "印刷処理（選択）" + If(gikbn1 = 0, "(全体)", If(gikbn1 = 1, "(一般)", If(gikbn1 = 2, "(70一般)", If(gikbn1 = 3, "(70現役)", _
                                                                                                                                                             If(gikbn1 = 4, "(未就学)", If(gikbn1 = 5, "(前高齢)", "")))))), "")
            Else
                Call PriSelSet(0)
                cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報", "印刷処理（一括）" + If(gikbn1 = 0, "(全体)", If(gikbn1 = 1, "(一般)", If(gikbn1 = 2, "(70一般)", If(gikbn1 = 3, "(70現役)", _
                                                                                                                                                             If(gikbn1 = 4, "(未就学)", If(gikbn1 = 5, "(前高齢)", "")))))), "")

            End If
            ' Window_Open only registers a startup script, so the print window opens in the
            ' browser after this response, after TTS印 has already run.
            Window_Open("TPRINT.aspx?P=T2", "一括印刷")
            tan.TTS印(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, Mn.複保F, 1, 887)


            Call Prs_状況Set()


        End If


    End Sub

    Protected Sub 終了_Click(sender As Object, e As EventArgs) Handles 終了.Click
        ' False lets the page life cycle finish instead of ending the request at once.
        Response.Redirect("TMENU.aspx", False)

    End Sub

    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")
        ' pTitle becomes the window name, so a second call with the same title reuses that window.
        ' Every call registers under the empty key with this page type, so only the first such
        ' script in a request is emitted.
        ScriptManager.RegisterStartupScript(Me, Me.GetType(), "", String.Format("window.open('{0}','{1}','{2}');", pName, pTitle, "scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750"), True)
    End Sub

    Private Sub JMsgBox(pMsg1 As String, pMsg2 As String)
        ' Removing CR, LF and both quote kinds keeps pMsg2 from ending the JavaScript string
        ' literal or splitting it over lines. pMsg1 is also the script key, so one alert per
        ' distinct title is emitted per request.
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        ScriptManager.RegisterStartupScript(Me, Me.GetType(), pMsg1, "alert('" & pMsg1 & "\n" & pMsg2 & "');", True)
    End Sub
    Private Function SetNengetsuFromNengetsuList() As Boolean
        SetNengetsuFromNengetsuList = False
        Dim currentDtYM As Date = gﾈﾝｹﾞﾂ
        Dim newDtYM As Date
        ' The year is the first four characters of the year item's Value and the month is the
        ' month item's Value, e.g. 2024 and 7 give 2024/7/01. This runs before the Try, so a
        ' conversion failure reaches the caller instead of returning False.
        newDtYM = CDate(NenGetsuY.Items(NenGetsuY.SelectedIndex).Value.Substring(0, 4) & "/" & NenGetsuM.Items(NenGetsuM.SelectedIndex).Value & "/01")
        Try
            ' Session is rewritten only when the month actually changes.
            If Not gﾈﾝｹﾞﾂ.Equals(newDtYM) Then
                gﾈﾝｹﾞﾂ = newDtYM
                pm.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
                Session("Param") = pm
            End If
            SetNengetsuFromNengetsuList = True
        Catch ex As Exception
            gﾈﾝｹﾞﾂ = currentDtYM
            Dim nowIP As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim nowBrowser As String = Request.Browser.Browser + Request.Browser.Version
            Dim userid As String = Me.guserid
            If userid = "" AndAlso Session("USERID") IsNot Nothing Then
                userid = Session("USERID")
            End If
            Dim errMessage As String = String.Format("USERIP={0} BROWSER={1} SSID={2} USER={3} {4}  {5}:{6}:{7}",
                                                     nowIP, nowBrowser, Session.SessionID, userid, System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Source, ex.TargetSite.ToString, ex.Message)
            cm.LogWrite(errMessage)
        End Try

    End Function

    Private Function CSV_DATECHK() As Boolean
        CSV_DATECHK = False
        ' /01 is appended to the yyyy/MM text to form a date. Each failed check shows an alert and
        ' returns False at once, so later fields are not checked.
        If IsDate(開始月.Text + "/01") Then
            csvDate1 = 開始月.Text + "/01"
        Else
            JMsgBox("エラー", "開始年月に誤りがあります。")
            Exit Function
        End If


        If IsDate(終了月.Text + "/01") Then
            csvDate2 = 終了月.Text + "/01"
        Else
            JMsgBox("エラー", "終了年月に誤りがあります。")
            Exit Function
        End If

        ' A start after the end fails, e.g. 2024/05 to 2024/04; equal months pass as a one-month
        ' range.
        If csvDate1 > csvDate2 Then
            JMsgBox("エラー", "年月の範囲に誤りがあります！")
            Exit Function
        End If
        CSV_DATECHK = True

    End Function
    Private Function CSVFILE_NAME_SET(複数様式 As String, SET表識別 As String, 様式名 As String, ファイル名 As String) As Boolean

        Dim ODBC As New OdbcDbIf

        Dim ret As Boolean = False
        Dim filename As String = ""
        Dim rname As String = ""


        CSVFILE_NAME_SET = False

        ' csvDate1 and csvDate2 are read here, so they hold whatever CSV_DATECHK last stored.
        userid.Value = guserid
        menu.Value = gmenu
        年度_SV.Value = gﾈﾝﾄﾞ.ToString("yyyy/MM/dd")
        TCD_SV.Value = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        HCD_SV.Value = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        HNM_SV.Value = cm.Refer("保険者マスタ", "HNM", "TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " AND HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, "")
        TUKI1_SV.Value = csvDate1.ToString("yyyy/MM/dd")
        TUKI2_SV.Value = csvDate2.ToString("yyyy/MM/dd")

        Try
            ' 処理 becomes 出力処理, the value Button3_Click looks for before calling CSV出力処理.
            ret = True
            rname = 様式名
            filename = ファイル名
            様式.Value = SET表識別
            CSV.Value = filename
            様式名称.Value = rname
            処理.Value = "出力処理"
            CSVFILE_NAME_SET = True
        Catch ex As Exception
            MSG_STR.Value = ex.Message
            MSG_KBN.Value = "1"
            Return False
        Finally
        End Try

    End Function

    Private Sub Gengou_Sel()
        ' Only a year Value starting 2019 is adjusted. A month above 4 with a 平成 entry selected,
        ' or a month of 4 or less with a 令和 entry selected, moves the selection one entry down the
        ' list.
        If NenGetsuY.Items(NenGetsuY.SelectedIndex).Value.Substring(0, 4) = "2019" Then
            If NenGetsuM.Items(NenGetsuM.SelectedIndex).Value > 4 Then
                If NenGetsuY.Items(NenGetsuY.SelectedIndex).Text.IndexOf("平成") >= 0 Then
                    NenGetsuY.SelectedIndex += 1
                End If
            Else
                If NenGetsuY.Items(NenGetsuY.SelectedIndex).Text.IndexOf("令和") >= 0 Then
                    NenGetsuY.SelectedIndex += 1
                End If
            End If
        End If
    End Sub

    Protected Sub NenGetsuM_SelectedIndexChanged(sender As Object, e As EventArgs) Handles NenGetsuM.SelectedIndexChanged
        Gengou_Sel()
    End Sub

    Protected Sub NenGetsuY_SelectedIndexChanged(sender As Object, e As EventArgs) Handles NenGetsuY.SelectedIndexChanged
        Gengou_Sel()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' The hidden 処理 field carries a two-step hand-off: 出力処理 starts CSV output, and ダウンロード
        ' sends the prepared file.
        If 処理.Value = "ダウンロード" Then

            処理.Value = ""
            ' The name and path are read, then the hidden fields are cleared, so a later postback
            ' does not send the same file again.
            Dim fnl As String = DWNAME.Value
            Dim fpl As String = DWPATH.Value
            Try
                DWNAME.Value = ""
                DWPATH.Value = ""
                With HttpContext.Current.Response
                    .Clear()
                    .Buffer = True
                    .ContentType = "application/octet-stream"
                    .ContentEncoding = Encoding.GetEncoding("shift_jis")
                    ' The file name is URL-encoded for the header, and cm.FolderFile resolves the
                    ' path under WorkPath.
                    .AddHeader("content-disposition", "attachment; filename=" + System.Web.HttpUtility.UrlEncode(fnl))
                    .TransmitFile(cm.FolderFile("WorkPath", fpl))
                    .Flush()
                    ' SuppressContent keeps page markup from being appended after the file bytes.
                    .SuppressContent = True
                End With
            Catch ex As Exception
                HttpContext.Current.Response.ClearHeaders()
                JMsgBox("エラー", ex.Message)
            End Try
        End If
        ' 処理 was cleared at the start of the download branch, so a download never falls through
        ' into CSV output.
        If 処理.Value = "出力処理" Then
            処理.Value = ""
            Call CSV出力処理(Mn.複保F, 様式名称.Value)
            実行中.Hide()
            ' Exit Sub skips the final clear, keeping whatever 処理 value CSV出力処理 leaves for the
            ' next postback.
            Exit Sub
        End If
        処理.Value = ""
    End Sub
End Class
End Namespace
