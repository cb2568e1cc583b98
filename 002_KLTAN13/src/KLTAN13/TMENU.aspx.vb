Imports System.Threading
Imports System.Web.UI

Namespace KLTAN13
''' <summary>
''' Main menu page. On each load it builds a ClsCommon.Param_Struct from the comma-separated
''' "klparam" cookie when one is present, stores it in Session("Param") with a database name in
''' Session("DSN"), and then reloads its fields from that session value. If no parameters can be
''' found, it logs the visit and redirects to the login page with mode=timeout. On first display it
''' fills the year, month and two code/name labels. The buttons redirect to sub-menus, and the exit
''' button writes the saved cookie string back before returning to the outer menu.
''' </summary>
Public Class TMENU
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' These fields mirror Param_Struct and are refilled from Session("Param") on every load, so
    ''' button handlers that run after Page_Load see the session values.
    ''' </summary>
    Private guserid As String
    Private gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Private gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    Private gﾈﾝｹﾞﾂ As Date
    Private gﾈﾝﾄﾞ As Date
    Private gdiv As Integer
    Private gklpara As String = ""
    Private gken As String = ""
    Private ggap As String = ""
    Private gmenu As String
    Private gmenu1 As String
    Private gmenu2 As String
    Private gmenu3 As String
    Private gikbn1 As Integer
    Private gikbn2 As Integer
    Private gikbn3 As Integer
    Private gskbn1 As String
    Private gskbn2 As String
    Private gskbn3 As String
    Private gchkkey As String
    Private gupdchk(8) As String

    ''' <summary>
    ''' Used for log writing, calendar-era conversion and single-value lookups.
    ''' </summary>
    Dim cm As New ClsCommon

    Dim pm As New ClsCommon.Param_Struct

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Try
            If Not Request.Cookies.Item("klparam") Is Nothing Then
                Dim sparam As String = Request.Cookies.Item("klparam").Value
                Dim nparam() As String = sparam.Split(",")
                ' A cookie with fewer than nine fields is ignored, and the page then falls back to
                ' whatever Session("Param") already holds.
                If nparam.Length >= 9 Then
                    Dim dbno As Integer = 0
                    If nparam(0) <> Nothing Then
                        guserid = nparam(0)
                        ' Implicit conversions from the cookie text to Integer or Date throw on
                        ' unparseable text, and the general Catch below reports the error.
                        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = nparam(1)
                        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = nparam(2)
                        gﾈﾝｹﾞﾂ = nparam(3)
                        gﾈﾝﾄﾞ = nparam(4)
                        gdiv = nparam(5)
                        gken = nparam(6)
                        ggap = nparam(7)
                        dbno = nparam(8)
                    End If
                    pm.gklpara = sparam
                    pm.guserid = guserid
                    pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
                    pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
                    pm.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
                    ' The year-start date is derived from the month. Months 01–05 use January 1 of
                    ' the previous year, and months 06–12 use January 1 of the same year. For
                    ' example, month 03 in year Y gives Y-1/01/01. Left(gﾈﾝｹﾞﾂ, 4) takes the first
                    ' four characters of the date's culture-formatted string, so it assumes the
                    ' year comes first.
                    Select Case gﾈﾝｹﾞﾂ.ToString("MM")
                        Case "01" To "05"
                            pm.gﾈﾝﾄﾞ = Left(gﾈﾝｹﾞﾂ, 4) - 1 & "/01/01"
                        Case "06" To "12"
                            pm.gﾈﾝﾄﾞ = Left(gﾈﾝｹﾞﾂ, 4) & "/01/01"
                    End Select
                    pm.gdiv = gdiv
                    ' These menu fields have not been assigned yet at this point, so the stored
                    ' struct carries Nothing for them.
                    pm.gmenu = gmenu
                    pm.gmenu1 = gmenu1
                    pm.gmenu2 = gmenu2
                    pm.gmenu3 = gmenu3
                    pm.gken = gken
                    pm.ggap = ggap
                    pm.gikbn1 = 0
                    pm.gikbn2 = 0
                    pm.gikbn3 = 0
                    pm.gskbn1 = ""
                    pm.gskbn2 = ""
                    pm.gskbn3 = ""
                    Session("Param") = pm

                    ' The number is zero-padded to three digits, so 7 becomes "kl007".
                    Session("DSN") = "kl" & dbno.ToString("d3")

                End If
            End If


            If Session.Item("Param") Is Nothing Then
                Dim userip As String = System.Web.HttpContext.Current.Request.UserHostAddress
                Dim browser As String = Request.Browser.Browser & Request.Browser.Version
                Dim userid As String = guserid
                If Session.Item("USERID") IsNot Nothing Then userid = Session.Item("USERID")
                Dim wrt As String = "USERIP=" & userip & " BROWSER=" & browser & " SSID=" & Session.SessionID & " USER=" & userid
                cm.LogWrite(wrt & " TMENU_timeout")
                ' This Response.Redirect ends the request by raising ThreadAbortException, which
                ' the empty Catch below swallows so it is not logged as an error.
                Response.Redirect("../KLKYO/login.aspx?mode=timeout")
            Else
                pm = Session.Item("Param")
            End If

            gklpara = pm.gklpara
            guserid = pm.guserid
            gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ
            gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ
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

            ' Labels are filled only on the first request, and postbacks keep them through view
            ' state.
            If IsPostBack = False Then
                NENDO.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) + "年度"
                TUKI.Text = cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) + "年" & gﾈﾝｹﾞﾂ.ToString("M月")
                ' Codes are zero-padded, so 5 becomes "05" and 12 becomes "012". The padded text
                ' is also placed into the lookup filters below.
                TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
                TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
                HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
                HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text & " And HCD = " & HCD.Text, "")
            End If

        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            ' Falls back to the session user id when the parameters never supplied one.
            Dim userip As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim browser As String = Request.Browser.Browser & Request.Browser.Version
            Dim userid As String = guserid
            If userid = "" Then
                If Session.Item("USERID") IsNot Nothing Then userid = Session.Item("USERID")
            End If
            cm.LogWrite("USERIP=" & userip & " BROWSER=" & browser & " USER=" & userid & " TMENU_Page_Load  " & ex.Source & ":" & ex.Message)
            ' Also shows the error to the user as a browser alert.
            JMsgBox("TMENU_Page_Load", ex.Message)
        End Try

    End Sub

    Protected Sub 基礎_Click(sender As Object, e As EventArgs) Handles 基礎.Click

        Response.Redirect("TKMENU.aspx")

    End Sub

    Protected Sub 月報_Click(sender As Object, e As EventArgs) Handles 月報.Click

        Response.Redirect("TGMENU.aspx")

    End Sub

    Protected Sub 集計_Click(sender As Object, e As EventArgs) Handles 集計.Click

        Response.Redirect("TSMENU.aspx")

    End Sub

    Protected Sub 更新_Click(sender As Object, e As EventArgs) Handles 更新.Click

        Response.Redirect("TDMENU.aspx")

    End Sub

    Protected Sub 年報_Click(sender As Object, e As EventArgs) Handles 年報.Click
        Response.Redirect("TNMENU.aspx")
    End Sub

    Protected Sub 補助_Click(sender As Object, e As EventArgs) Handles 補助.Click
        Response.Redirect("THMENU.aspx")
    End Sub

    Protected Sub 終了_Click(sender As Object, e As EventArgs) Handles 終了.Click
        ' Restores the original cookie string with a one-day expiry so the outer menu can rebuild
        ' its parameters. Passing False to Redirect lets the request finish without a thread
        ' abort.
        Response.Cookies("klparam").Value = gklpara
        Response.Cookies("klparam").Expires = DateTime.Now.AddDays(1)
        Response.Redirect("../KLKYO/KLMENU.aspx", False)
    End Sub


#Region "サブ"

    Private Sub Window_Open(ByVal pName As String, Optional pTitle As String = "印刷画面")

        ' Opens a fixed-size, scrollable, resizable popup through a startup script registered with
        ' an empty key.
        ScriptManager.RegisterStartupScript(Page, Page.GetType, "", "window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750');", True)

    End Sub

    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)

        ' Line breaks and both quote characters are removed so the text cannot close the
        ' single-quoted JavaScript string.
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        ' pMsg1 is both the script key and the alert's first line, so only one alert per title is
        ' registered on a response.
        ScriptManager.RegisterStartupScript(Page, Page.GetType, pMsg1, "alert('" & pMsg1 & "\n" & pMsg2 & "');", True)

    End Sub


#End Region

End Class
End Namespace
