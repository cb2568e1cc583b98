Imports System.Data.Odbc
Imports System.Reflection
Imports System.Web
Imports System.Web.UI
Imports iTextSharp.text.pdf
Namespace KLTAN13
Partial Public Class TKMENU
    Inherits System.Web.UI.Page

#Region "構造体定義"


#End Region

    '処理・参照
    Protected Sub 一括処理_Click(sender As Object, e As EventArgs) Handles 一括処理.Click
        ' ret is never changed below, so the check page is always reached as TCHECK.aspx?P=T1,0.
        Dim ret As Integer

        ret = 0
        If (処理2.Checked) Then
            ' Mode 2 may update only after the status record has reached step 2. Prs_状況Set sets
            ' g状況f(2) to 1 only when 更新f or 完了f is 1. The message names the No.4 item from
            ' 2023/06, the same month the N89 pair appears.
            If g状況f(2) = 0 Then
                If gﾈﾝｹﾞﾂ >= "2023/06/01" Then
                    JMsgBox("入力処理が終了していません！", "未就学児分の「【No.4】高校生等医療（法番89：負担なし）」の入力処理を行って下さい。")
                Else
                    JMsgBox("入力処理が終了していません！", "未就学児分の「【No.4】乳幼児医療（法番88）」の入力処理を行って下さい。")
                End If
                Exit Sub
            End If
        End If
        Prs_処理Ctrl()
        If (処理2.Checked) Then
            Dim URL As String
            URL = ""
            URL = URL & "TCHECK.aspx?P=T1"
            URL = URL & "," & ret.ToString
            ' The log entry is written before the redirect because Response.Redirect with one
            ' argument ends the response, so nothing after it, including the mode 3 block, runs
            ' for mode 2.
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報基礎", "更新処理（一括）", "")
            Response.Redirect(URL)
        End If
        If (処理3.Checked) Then
            ' Prs_ParamSet refreshes gikbn1 from the insured radio buttons. The log labels below
            ' then map 0, 2, 3, 4 and 5 to their names, and any other value to an empty label.
            Prs_ParamSet(0) '印刷パラメーター取得
            If SelStatus() Then
                PriSelSet(999)
                cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報基礎", "印刷処理（選択）" & If(gikbn1 = 0, "(全体)", If(gikbn1 = 2, "(70一般)", If(gikbn1 = 3, "(70現役)", If(gikbn1 = 4, "(未就学)", If(gikbn1 = 5, "(前高齢)", ""))))), "")
            Else
                PriSelSet(0) '指定がない場合０を複数枚にのばす
                cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報基礎", "印刷処理（一括）" & If(gikbn1 = 0, "(全体)", If(gikbn1 = 2, "(70一般)", If(gikbn1 = 3, "(70現役)", If(gikbn1 = 4, "(未就学)", If(gikbn1 = 5, "(前高齢)", ""))))), "")
            End If

            ' The print window opens in the browser only after this response is rendered. The
            ' server therefore records the print with TKS印 and reloads the status display first.
            Window_Open("TPRINT.aspx?P=T1", "一括印刷")

            tan.TKS印(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, Mn.複保F, 1, 887) '状態更新
            Prs_状況Set()
    End If
    End Sub
    '終了ボタン
    Protected Sub 終了_Click(sender As Object, e As EventArgs) Handles 終了.Click
        'MENUCTR画面へ移動
        Response.Redirect("TMENU.aspx", False)
        ' With False the redirect does not end the response, so Exit Sub is what stops any further
        ' code in this handler.
        Exit Sub
    End Sub

    ''' <summary>
    ''' pName is placed in a single-quoted script string, and pTitle becomes the name of the new
    ''' window.
    ''' </summary>
    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")
        ScriptManager.RegisterStartupScript(Me, Me.GetType, "", _
                    "window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750');", True)
    End Sub

    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        ' CR, LF and both quote kinds are removed from the second line so it cannot break the
        ' single-quoted alert literal. The \n between the two parts is read by the browser as a
        ' line break.
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        ' pMsg1 doubles as the script key, so alerts with different titles are registered
        ' separately.
        ScriptManager.RegisterStartupScript(Me, Me.GetType, pMsg1, _
            "alert('" & pMsg1 & "\n" & pMsg2 & "');", True)
    End Sub

    Private Function SetNengetsuFromNengetsuList() As Boolean
        SetNengetsuFromNengetsuList = False
        Dim bak As Date
        bak = gﾈﾝｹﾞﾂ
        Dim tmp As Date
        ' Joins the first four characters of the year value, the month value and day 01, e.g.
        ' "2024/3/01", and converts the result to a Date.
        tmp = NenGetsuY.Items(NenGetsuY.SelectedIndex).Value.Substring(0, 4) & "/" & NenGetsuM.Items(NenGetsuM.SelectedIndex).Value & "/01"
        Try
            ' The global and the session copy are written only when the chosen month differs, and
            ' the function still returns True when it is unchanged.
            If Not gﾈﾝｹﾞﾂ.Equals(tmp) Then
                gﾈﾝｹﾞﾂ = tmp

                pm.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
                Session.Item("Param") = pm

            End If
            SetNengetsuFromNengetsuList = True
        Catch ex As Exception
            ' On failure the previous month is restored, and the client address, browser, session,
            ' user and error are logged.
            gﾈﾝｹﾞﾂ = bak
            Dim sIP As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim sBrowser As String = Request.Browser.Browser & Request.Browser.Version
            Dim cUserid As String = guserid
            If cUserid = "" Then
                If Session.Item("USERID") IsNot Nothing Then
                    cUserid = Session.Item("USERID")
                End If
            End If
            Dim sMessage As String = String.Format("USERIP={0} BROWSER={1} SSID={2} USER={3} {4}  {5}:{6}:{7}", sIP, sBrowser, Session.SessionID, cUserid, MethodBase.GetCurrentMethod().Name, ex.Source, ex.TargetSite.ToString(), ex.Message)
            cm.LogWrite(sMessage)
        End Try
        SetNengetsuFromNengetsuList = SetNengetsuFromNengetsuList
    End Function

    Private Function CSV_DATECHK() As Boolean
        CSV_DATECHK = False
        ' Months are typed as year/month, so /01 is appended, e.g. "2024/04" becomes 2024/04/01.
        If IsDate(開始月.Text & "/01") Then
            csvDate1 = 開始月.Text & "/01"
        Else
            Call JMsgBox("エラー", "開始年月に誤りがあります。")
            Exit Function
        End If
        If IsDate(終了月.Text & "/01") Then
            csvDate2 = 終了月.Text & "/01"
        Else
            Call JMsgBox("エラー", "終了年月に誤りがあります。")
            Exit Function
        End If
        ' Equal start and end months pass, so a single month is a valid range.
        If csvDate1 > csvDate2 Then
            Call JMsgBox("エラー", "年月の範囲に誤りがあります！")
            Exit Function
        End If
        CSV_DATECHK = True
    End Function

    ''' <summary>
    ''' Fills the hidden fields that the client reads for CSV output. Setting 処理 to 出力処理 makes the
    ''' next Button3_Click run CSV出力処理.
    ''' </summary>
    Private Function CSVFILE_NAME_SET(ByVal 複数様式 As String, ByVal SET表識別 As String, ByVal 様式名 As String, ByVal ファイル名 As String) As Boolean
        Dim dbAccess As New OdbcDbIf()

        Dim retBool As Boolean = False
        Dim Csvfname As String = ""
        Dim newName As String = ""
        CSVFILE_NAME_SET = False

        'ユーザID、メニューID
        userid.Value = guserid
        menu.Value = gmenu
        '   年度、月
        年度_SV.Value = gﾈﾝﾄﾞ.ToString("yyyy/MM/dd")
        TCD_SV.Value = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        HCD_SV.Value = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        HNM_SV.Value = cm.Refer("保険者マスタ", "HNM", "TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " AND HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, "") '保険者
        TUKI1_SV.Value = csvDate1.ToString("yyyy/MM/dd")  '処理月
        TUKI2_SV.Value = csvDate2.ToString("yyyy/MM/dd")  '処理月



        Try
            retBool = True
            newName = 様式名
            Csvfname = ファイル名

            様式.Value = SET表識別

            CSV.Value = Csvfname
            様式名称.Value = newName
            '処理区分
            処理.Value = "出力処理"

        Catch ex As Exception
            ' MSG_KBN "1" passes the error message to the client.
            MSG_STR.Value = ex.Message
            MSG_KBN.Value = "1"

            Return False
        Finally
        End Try

        Return retBool
    End Function

    ''' <summary>
    ''' Only year 2019 is adjusted: a month above 4 under a 平成 entry, or a month up to 4 under a 令和
    ''' entry, moves the year selection one entry down.
    ''' </summary>
    Private Sub Gengou_Sel()
        If NenGetsuY.Items(NenGetsuY.SelectedIndex).Value.Substring(0, 4) = "2019" Then
            If NenGetsuM.Items(NenGetsuM.SelectedIndex).Value > 4 Then
                If NenGetsuY.Items(NenGetsuY.SelectedIndex).Text.IndexOf("平成") >= 0 Then
                    NenGetsuY.SelectedIndex = NenGetsuY.SelectedIndex + 1
                End If
            Else
                If NenGetsuY.Items(NenGetsuY.SelectedIndex).Text.IndexOf("令和") >= 0 Then
                    NenGetsuY.SelectedIndex = NenGetsuY.SelectedIndex + 1
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' プルダウンクリック
    ''' </summary>
    Protected Sub NenGetsuM_SelectedIndexChanged(sender As Object, e As EventArgs) Handles NenGetsuM.SelectedIndexChanged
        Call Gengou_Sel()
    End Sub

    Protected Sub NenGetsuY_SelectedIndexChanged(sender As Object, e As EventArgs) Handles NenGetsuY.SelectedIndexChanged
        Call Gengou_Sel()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' 処理 is cleared on every branch, so a repeated postback does not repeat the download or
        ' the output.
        If 処理.Value = "ダウンロード" Then
            Dim Csv_Name As String
            Dim Save_Path As String
            Dim res As HttpResponse

            処理.Value = ""
            ' Name and path are read before their hidden fields are cleared.
            Csv_Name = DWNAME.Value
            Save_Path = DWPATH.Value

            Try
                DWNAME.Value = ""
                DWPATH.Value = ""

                res = HttpContext.Current.Response
                res.Clear()
                res.Buffer = True
                res.ContentType = "application/octet-stream"
                res.ContentEncoding = System.Text.Encoding.GetEncoding("shift_jis")
                ' The file name is URL-encoded so that Japanese names survive the header.
                res.AddHeader("content-disposition", "attachment; filename=" + HttpUtility.UrlEncode(Csv_Name))
                ' The path is resolved by cm.FolderFile under WorkPath.
                res.TransmitFile(cm.FolderFile("WorkPath", Save_Path))
                res.Flush()
                ' SuppressContent keeps the page markup from being appended after the file.
                res.SuppressContent = True

            Catch ex As Exception
                ' Clearing the body and the headers drops the attachment header, so the error
                ' alert renders as a normal page.
                HttpContext.Current.Response.Clear()
                HttpContext.Current.Response.ClearHeaders()
                cm.LogWrite(String.Format("USER={0} {1}  {2}:{3}", guserid, MethodBase.GetCurrentMethod().Name, ex.Source, ex.Message))
                Call JMsgBox("エラー", "ファイルのダウンロードに失敗しました。")
            End Try
        ElseIf (処理.Value = "出力処理") Then
            処理.Value = ""
            ' 様式名称 was set earlier by CSVFILE_NAME_SET.
            CSV出力処理(Mn.複保F, 様式名称.Value)
            実行中.Hide()
        Else
            処理.Value = ""
        End If
    End Sub

End Class
End Namespace
