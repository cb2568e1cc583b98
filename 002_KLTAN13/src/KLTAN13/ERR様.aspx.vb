' Shows, for the prefecture and insurer codes held in the session parameter struct, which forms
' have rows in the ERR table, with one screen row per KBN/様式 group and a ×, △ or ○ mark for each.
' Page_Load copies the session fields into page fields and, on first load only, fills the heading
' and names, locks and greys all 63 rows, then calls Data_Set, which builds the query with
' Sql_Select_Set and fills the rows with Gamen_Set. The detail button and the two all-error
' buttons write filter values back into the same struct in Session and open TPRINT.aspx?P=ERR2 in
' a new browser window. The end button picks the return menu from the 印刷F flag in 東単状況F.
Imports KLTAN13.modString

Namespace KLTAN13
Public Class ERR様
    Inherits System.Web.UI.Page

    Dim guserid As String
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    Dim gﾈﾝｹﾞﾂ As Date
    Dim gﾈﾝﾄﾞ As Date
    Dim gdiv As Integer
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
    Dim gopt1 As String
    Dim gchkkey As String
    Dim gupdchk(8) As String

    Private cm As New ClsCommon
    ''' <summary>
    ''' The click handlers change this copy and store it back in Session("Param"), which is how the
    ''' print page receives its filters.
    ''' </summary>
    Dim pm As New ClsCommon.Param_Struct

    ''' /// <summary>
    ''' /// ページロード
    ''' /// </summary>
    ''' /// <param name="sender"></param>
    ''' /// <param name="e"></param>
    ''' /// <remarks></remarks>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim ix As Integer

        ' Response.Redirect with its default arguments ends the response, so the field copying
        ' below does not run for an expired session.
        If Session("Param") Is Nothing Then

            Response.Redirect("../KLKYO/login.aspx?mode=timeout")

        Else

            pm = CType(Session("Param"), ClsCommon.Param_Struct)

        End If

        guserid = pm.guserid
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ
        gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ
        gdiv = pm.gdiv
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
        gopt1 = pm.gopt1

        'ボタン制御

        If Not IsPostBack Then

            ' A gskbn1 of "G" selects the monthly wording from gﾈﾝｹﾞﾂ, and any other value selects
            ' the annual wording from gﾈﾝﾄﾞ. The click handlers and 終了_Click use the same switch.
            If gskbn1 = "G" Then
                見出し.Text = cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & Format(gﾈﾝｹﾞﾂ, "M月") & "　月報チェック結果（様式別エラー有無）"
            Else
                見出し.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度　年報チェック結果（様式別エラー有無）"
            End If
            ' Codes are zero-padded, so 5 becomes "05" and 7 becomes "007". The padded text is
            ' then used as a numeric literal in the Refer conditions.
            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text & " And HCD = " & HCD.Text, "")

            ' Each row is a set of controls named with a two-digit suffix, 01 to 63. If a control
            ' is missing, FindControl gives Nothing and setting its property throws.
            For ix = 1 To 63
                CType(Page.FindControl("KBN" & ix.ToString("00")), TextBox).ReadOnly = True
                CType(Page.FindControl("KBN" & ix.ToString("00")), TextBox).Visible = False
                CType(Page.FindControl("様式" & ix.ToString("00")), TextBox).ReadOnly = True
                CType(Page.FindControl("正誤" & ix.ToString("00")), TextBox).ReadOnly = True
                CType(Page.FindControl("詳細" & ix.ToString("00")), Button).Enabled = False
                CType(Page.FindControl("詳細" & ix.ToString("00")), Button).ForeColor = System.Drawing.Color.Gray

            Next

            ' Rows are filled only on the first request, and postbacks keep them through view
            ' state.
            Data_Set()

        End If

    End Sub

    ''' <summary>
    ''' Gamen_Set is called only when the reader has rows. A failure is shown as a browser alert,
    ''' and Finally always disconnects and disposes the reader. The function returns True in every
    ''' case.
    ''' </summary>
    Private Function Data_Set() As Boolean

        Dim Rd As Odbc.OdbcDataReader = Nothing
        Dim Sqlstr As String = ""
        Dim odbclib As New OdbcDbIf

        Sqlstr = Sql_Select_Set()

        Try
            ' DBへ接続
            odbclib.Connect("kokuho")
            Rd = odbclib.ExecuteSql2(Sqlstr, -1)

            If Rd.HasRows = True Then
                '画面編集
                Call Gamen_Set(Rd)

            End If
        Catch ex As Exception
            JMsgBox("Data_Set", ex.Message)
        Finally
            odbclib.Disconnect()
            If Not Rd Is Nothing Then
                Rd.Dispose()
            End If
        End Try

        Return True
    End Function

    ''' <summary>
    ''' With TCD 13 and HCD 5 this returns "Select KBN,様式 From ERR Where TCD = 13   And HCD = 5
    ''' Group By KBN,様式 Order By KBN;". A KBN that has two 様式 values gives two rows.
    ''' </summary>
    Private Function Sql_Select_Set() As String


        Dim Sqlstr As String = ""

        Sqlstr = "Select"
        Sqlstr = Sqlstr & " KBN"
        Sqlstr = Sqlstr & ",様式"

        Sqlstr = Sqlstr & " From ERR"

        Sqlstr = Sqlstr & " Where TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        Sqlstr = Sqlstr & "   And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ

        Sqlstr = Sqlstr & " Group By KBN,様式"
        Sqlstr = Sqlstr & " Order By KBN"
        Sqlstr = Sqlstr & ";"

        Return Sqlstr

    End Function

    ''' /// <summary>
    ''' /// 画面に取得したデータをセットする
    ''' /// </summary>
    ''' /// <param name="Rd"></param>
    ''' /// <returns></returns>
    ''' /// <remarks></remarks>
    Private Function Gamen_Set(ByVal Rd As Odbc.OdbcDataReader) As Boolean

        Dim ix As Integer
        Dim wKey As String

        ' The reset repeats the first-load state so that rows without data stay disabled and grey.
        For ix = 1 To 63
            CType(Page.FindControl("KBN" & ix.ToString("00")), TextBox).ReadOnly = True
            CType(Page.FindControl("KBN" & ix.ToString("00")), TextBox).Visible = False
            CType(Page.FindControl("様式" & ix.ToString("00")), TextBox).ReadOnly = True
            CType(Page.FindControl("正誤" & ix.ToString("00")), TextBox).ReadOnly = True
            CType(Page.FindControl("詳細" & ix.ToString("00")), Button).Enabled = False
            CType(Page.FindControl("詳細" & ix.ToString("00")), Button).ForeColor = System.Drawing.Color.Gray

        Next

        ix = 0

        ' Rows fill from 01 upward in KBN order. A 64th row would look up KBN64 and throw, and
        ' Data_Set would report that as an alert.
        Do Until Rd.Read = False

            ix = ix + 1
            CType(Page.FindControl("KBN" & ix.ToString("00")), TextBox).Text = Rd("KBN")
            CType(Page.FindControl("様式" & ix.ToString("00")), TextBox).Text = Rd("様式")

            CType(Page.FindControl("詳細" & ix.ToString("00")), Button).Enabled = True
            CType(Page.FindControl("詳細" & ix.ToString("00")), Button).ForeColor = System.Drawing.Color.Black

            ' The hidden KBN text box keeps the code that 詳細_Click later reads back for this row.
            wKey = "TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And KBN=" & Rd("KBN")

            ' The mark follows a precedence: × if any ERR row for this KBN has ×, otherwise △ if
            ' any has △, otherwise ○.
            If cm.Exist(1, "×", "ERR", "正誤", wKey) = True Then

                CType(Page.FindControl("正誤" & ix.ToString("00")), TextBox).Text = "×"

            ElseIf cm.Exist(1, "△", "ERR", "正誤", wKey) = True Then

                CType(Page.FindControl("正誤" & ix.ToString("00")), TextBox).Text = "△"

            Else

                CType(Page.FindControl("正誤" & ix.ToString("00")), TextBox).Text = "○"
            End If


        Loop

        Return True

    End Function

    Private Sub 詳細_Click(sender As Object, e As EventArgs) Handles 詳細01.Click, 詳細02.Click, 詳細03.Click, 詳細04.Click, 詳細05.Click, 詳細06.Click, 詳細07.Click, 詳細08.Click, 詳細09.Click, 詳細10.Click, 詳細11.Click, 詳細12.Click, 詳細13.Click, 詳細14.Click, 詳細15.Click, 詳細16.Click, 詳細17.Click, 詳細18.Click, 詳細19.Click, 詳細20.Click, 詳細21.Click, 詳細22.Click, 詳細23.Click, 詳細24.Click, 詳細25.Click, 詳細26.Click, 詳細27.Click, 詳細28.Click, 詳細29.Click, 詳細30.Click, 詳細31.Click, 詳細32.Click, 詳細33.Click, 詳細34.Click, 詳細35.Click, 詳細36.Click, 詳細37.Click, 詳細38.Click, 詳細39.Click, 詳細40.Click, 詳細41.Click, 詳細42.Click, 詳細43.Click, 詳細44.Click, 詳細45.Click, 詳細46.Click, 詳細47.Click, 詳細48.Click, 詳細49.Click, 詳細50.Click, 詳細51.Click, 詳細52.Click, 詳細53.Click, 詳細54.Click, 詳細55.Click, 詳細56.Click, 詳細57.Click, 詳細58.Click, 詳細59.Click, 詳細60.Click, 詳細61.Click, 詳細62.Click, 詳細63.Click

        ' The row index comes from the last two characters of the button ID, so 詳細07 gives 7,
        ' which reads KBN07.
        Dim ix As Integer = CInt(Right((TryCast(sender, Button)).ID, 2))

        ' 1 stands for the monthly check and 2 for the annual one, matching the heading choice
        ' made at load.
        If gskbn1 = "G" Then
            pm.gikbn1 = 1
        Else
            pm.gikbn1 = 2
        End If

        pm.gskbn1 = gskbn1
        ' This limits the print to the clicked row's KBN, while an empty gskbn3 applies no mark
        ' filter.
        pm.gikbn2 = CInt(CType(Page.FindControl("KBN" & ix.ToString("00")), TextBox).Text)
        pm.gskbn3 = ""
        pm.gikbn3 = 0
        Session("Param") = pm
        Window_Open("TPRINT.aspx?P=ERR2", "エラー印刷")

    End Sub

    ''' /// <summary>
    ''' /// 終了ボタンを押された時の処理
    ''' /// </summary>
    ''' /// <param name="sender"></param>
    ''' /// <param name="e"></param>
    ''' /// <remarks></remarks>
    Protected Sub 終了_Click(sender As Object, e As EventArgs) Handles 終了.Click

        Dim wKey As String

        ' The status row is keyed by month with DIV 2, or by year with DIV 3.
        If gskbn1 = "G" Then
            wKey = "TUKI = '" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = 2"
        Else
            wKey = "NENDO = '" & gﾈﾝﾄﾞ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = 3"
        End If
        ' When 印刷F is 1 the page returns to gmenu, and for any other value it goes to gmenu3.
        If cm.Refer2("東単状況F", "印刷F", wKey, "") = 1 Then
            Response.Redirect(gmenu)
        Else
            Response.Redirect(gmenu3)
        End If


    End Sub

    ''' <summary>
    ''' This prints all KBNs (gikbn2 = 0) with no mark filter.
    ''' </summary>
    Protected Sub 全エラー1_Click(sender As Object, e As EventArgs) Handles 全エラー1.Click
        If gskbn1 = "G" Then
            pm.gikbn1 = 1
        Else
            pm.gikbn1 = 2
        End If

        pm.gskbn1 = gskbn1
        pm.gikbn2 = 0
        pm.gikbn3 = 0
        pm.gskbn3 = ""
        Session("Param") = pm
        Window_Open("TPRINT.aspx?P=ERR2", "エラー印刷")
    End Sub

    ''' <summary>
    ''' This differs from 全エラー1_Click only in setting gskbn3 to "×", which limits the print to error
    ''' marks.
    ''' </summary>
    Protected Sub 全エラー2_Click(sender As Object, e As EventArgs) Handles 全エラー2.Click
        If gskbn1 = "G" Then
            pm.gikbn1 = 1
        Else
            pm.gikbn1 = 2
        End If

        pm.gskbn1 = gskbn1
        pm.gikbn2 = 0
        pm.gikbn3 = 0
        pm.gskbn3 = "×"
        Session("Param") = pm
        Window_Open("TPRINT.aspx?P=ERR2", "エラー印刷")
    End Sub

    ''' <summary>
    ''' The window is opened by a startup script at 900×750. Browsers reuse an open window that has
    ''' the same pTitle name.
    ''' </summary>
    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")
        Dim msg As String

        msg = "window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750');"
        ScriptManager.RegisterStartupScript(Me, Me.GetType, "", msg, True)
    End Sub

    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim msg As String
        ' CR, LF and both quote characters are removed so the message cannot break the JavaScript
        ' string literal. pMsg1 is inserted unchanged.
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        msg = "alert('" & pMsg1 & "\n" & pMsg2 & "');"
        ' pMsg1 also serves as the script key, so one alert is registered per caller name.
        ScriptManager.RegisterStartupScript(Me, Me.GetType, pMsg1, msg, True)
    End Sub


End Class
End Namespace
