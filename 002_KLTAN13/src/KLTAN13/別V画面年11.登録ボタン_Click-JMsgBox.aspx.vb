Imports System.Web.UI.WebControls

Namespace KLTAN13
Partial Public Class 別V画面年11
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Page_Load refills these fields from Session("Param") on every request, postbacks included,
    ''' and Load runs before the button click handlers, so the handlers below always see the current
    ''' session values.
    ''' </summary>
    Dim guserid As String
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' gﾈﾝｹﾞﾂ goes only into the cancel log entry below, while gﾈﾝﾄﾞ goes into the SQL text, the
    ''' log calls and TNS画.
    ''' </summary>
    Dim gﾈﾝｹﾞﾂ As DateTime
    Dim gﾈﾝﾄﾞ As DateTime
    ''' <summary>
    ''' Holds the page to return to. When it is empty, 戻るボタン_Click falls back to TNMENU.aspx.
    ''' </summary>
    Dim gmenu As String
    ''' <summary>
    ''' gikbn1 fills the 区分 condition in the UPDATE and DELETE statements and chooses the title
    ''' suffix and DIV number in 戻るボタン_Click.
    ''' </summary>
    Dim gikbn1 As Integer

    ''' <summary>
    ''' Declarations are split across the partial class files, so V_60A and the other boxes used in
    ''' the UPDATE are declared elsewhere in the class.
    ''' </summary>
    Protected WithEvents V_1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_3 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_4 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_5 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_111 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_6 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_12 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_14 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_15 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_16 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_113 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_17 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_23 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_25 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_26 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_27 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_115 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_28 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_34 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_36 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_37 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_38 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_117 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_39 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_45 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_47 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_48 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_49 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_119 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_50 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_300 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_301 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_302 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_303 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_304 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_305 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_56 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_58 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_59 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_60 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_121 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_61 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_67 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_69 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_70 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_71 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_123 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_72 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_51A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_52A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_53A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_54A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_55A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_56A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_57A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_58A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents V_59A As Global.System.Web.UI.WebControls.TextBox


    ''' <summary>
    ''' Builds the full UPDATE text for one 別表V年 row. Every box's current Text becomes a literal in
    ''' the SET list, and the WHERE clause picks the row by prefecture, insurer, year, 区分 and the
    ''' UPDCHK value held for this page. V_900 is always reset to 0.
    ''' </summary>
    Private Function Sql_Update_Set_01() As String

        ' The function name serves as the accumulator. This first assignment starts the text and
        ' every later line appends to it.
        Sql_Update_Set_01 = "UPDATE 別表V年 SET "
        '
        Sql_Update_Set_01 &= " V_900 = 0"
        ' Decimal.Parse uses the current culture and throws on a blank or non-numeric box, so a
        ' single bad box stops the statement from being built. For example, "1,200" parses to 1200
        ' and is written as 1200.
        Sql_Update_Set_01 &= ",V_1 =  " + Decimal.Parse(V_1.Text).ToString
        Sql_Update_Set_01 &= ",V_3 =  " + Decimal.Parse(V_3.Text).ToString
        Sql_Update_Set_01 &= ",V_4 =  " + Decimal.Parse(V_4.Text).ToString
        Sql_Update_Set_01 &= ",V_5 =  " + Decimal.Parse(V_5.Text).ToString
        Sql_Update_Set_01 &= ",V_111 =  " + Decimal.Parse(V_111.Text).ToString
        Sql_Update_Set_01 &= ",V_6 =  " + Decimal.Parse(V_6.Text).ToString
        Sql_Update_Set_01 &= ",V_12 =  " + Decimal.Parse(V_12.Text).ToString
        Sql_Update_Set_01 &= ",V_14 =  " + Decimal.Parse(V_14.Text).ToString
        Sql_Update_Set_01 &= ",V_15 =  " + Decimal.Parse(V_15.Text).ToString
        Sql_Update_Set_01 &= ",V_16 =  " + Decimal.Parse(V_16.Text).ToString
        Sql_Update_Set_01 &= ",V_113 =  " + Decimal.Parse(V_113.Text).ToString
        Sql_Update_Set_01 &= ",V_17 =  " + Decimal.Parse(V_17.Text).ToString
        Sql_Update_Set_01 &= ",V_23 =  " + Decimal.Parse(V_23.Text).ToString
        Sql_Update_Set_01 &= ",V_25 =  " + Decimal.Parse(V_25.Text).ToString
        Sql_Update_Set_01 &= ",V_26 =  " + Decimal.Parse(V_26.Text).ToString
        Sql_Update_Set_01 &= ",V_27 =  " + Decimal.Parse(V_27.Text).ToString
        Sql_Update_Set_01 &= ",V_115 =  " + Decimal.Parse(V_115.Text).ToString
        Sql_Update_Set_01 &= ",V_28 =  " + Decimal.Parse(V_28.Text).ToString
        Sql_Update_Set_01 &= ",V_34 =  " + Decimal.Parse(V_34.Text).ToString
        Sql_Update_Set_01 &= ",V_36 =  " + Decimal.Parse(V_36.Text).ToString
        Sql_Update_Set_01 &= ",V_37 =  " + Decimal.Parse(V_37.Text).ToString
        Sql_Update_Set_01 &= ",V_38 =  " + Decimal.Parse(V_38.Text).ToString
        Sql_Update_Set_01 &= ",V_117 =  " + Decimal.Parse(V_117.Text).ToString
        Sql_Update_Set_01 &= ",V_39 =  " + Decimal.Parse(V_39.Text).ToString
        Sql_Update_Set_01 &= ",V_45 =  " + Decimal.Parse(V_45.Text).ToString
        Sql_Update_Set_01 &= ",V_47 =  " + Decimal.Parse(V_47.Text).ToString
        Sql_Update_Set_01 &= ",V_48 =  " + Decimal.Parse(V_48.Text).ToString
        Sql_Update_Set_01 &= ",V_49 =  " + Decimal.Parse(V_49.Text).ToString
        Sql_Update_Set_01 &= ",V_119 =  " + Decimal.Parse(V_119.Text).ToString
        Sql_Update_Set_01 &= ",V_50 =  " + Decimal.Parse(V_50.Text).ToString
        Sql_Update_Set_01 &= ",V_300 =  " + Decimal.Parse(V_300.Text).ToString
        Sql_Update_Set_01 &= ",V_301 =  " + Decimal.Parse(V_301.Text).ToString
        Sql_Update_Set_01 &= ",V_302 =  " + Decimal.Parse(V_302.Text).ToString
        Sql_Update_Set_01 &= ",V_303 =  " + Decimal.Parse(V_303.Text).ToString
        Sql_Update_Set_01 &= ",V_304 =  " + Decimal.Parse(V_304.Text).ToString
        Sql_Update_Set_01 &= ",V_305 =  " + Decimal.Parse(V_305.Text).ToString
        Sql_Update_Set_01 &= ",V_56 =  " + Decimal.Parse(V_56.Text).ToString
        Sql_Update_Set_01 &= ",V_58 =  " + Decimal.Parse(V_58.Text).ToString
        Sql_Update_Set_01 &= ",V_59 =  " + Decimal.Parse(V_59.Text).ToString
        Sql_Update_Set_01 &= ",V_60 =  " + Decimal.Parse(V_60.Text).ToString
        Sql_Update_Set_01 &= ",V_121 =  " + Decimal.Parse(V_121.Text).ToString
        Sql_Update_Set_01 &= ",V_61 =  " + Decimal.Parse(V_61.Text).ToString
        Sql_Update_Set_01 &= ",V_67 =  " + Decimal.Parse(V_67.Text).ToString
        Sql_Update_Set_01 &= ",V_69 =  " + Decimal.Parse(V_69.Text).ToString
        Sql_Update_Set_01 &= ",V_70 =  " + Decimal.Parse(V_70.Text).ToString
        Sql_Update_Set_01 &= ",V_71 =  " + Decimal.Parse(V_71.Text).ToString
        Sql_Update_Set_01 &= ",V_123 =  " + Decimal.Parse(V_123.Text).ToString
        Sql_Update_Set_01 &= ",V_72 =  " + Decimal.Parse(V_72.Text).ToString
        Sql_Update_Set_01 &= ",V_51A =  " + Decimal.Parse(V_51A.Text).ToString
        Sql_Update_Set_01 &= ",V_52A =  " + Decimal.Parse(V_52A.Text).ToString
        Sql_Update_Set_01 &= ",V_53A =  " + Decimal.Parse(V_53A.Text).ToString
        Sql_Update_Set_01 &= ",V_54A =  " + Decimal.Parse(V_54A.Text).ToString
        Sql_Update_Set_01 &= ",V_55A =  " + Decimal.Parse(V_55A.Text).ToString
        Sql_Update_Set_01 &= ",V_56A =  " + Decimal.Parse(V_56A.Text).ToString
        Sql_Update_Set_01 &= ",V_57A =  " + Decimal.Parse(V_57A.Text).ToString
        Sql_Update_Set_01 &= ",V_58A =  " + Decimal.Parse(V_58A.Text).ToString
        Sql_Update_Set_01 &= ",V_59A =  " + Decimal.Parse(V_59A.Text).ToString
        Sql_Update_Set_01 &= ",V_60A =  " + Decimal.Parse(V_60A.Text).ToString
        Sql_Update_Set_01 &= ",V_89 =  " + Decimal.Parse(V_89.Text).ToString
        Sql_Update_Set_01 &= ",V_91 =  " + Decimal.Parse(V_91.Text).ToString
        Sql_Update_Set_01 &= ",V_92 =  " + Decimal.Parse(V_92.Text).ToString
        Sql_Update_Set_01 &= ",V_93 =  " + Decimal.Parse(V_93.Text).ToString
        Sql_Update_Set_01 &= ",V_127 =  " + Decimal.Parse(V_127.Text).ToString
        Sql_Update_Set_01 &= ",V_94 =  " + Decimal.Parse(V_94.Text).ToString
        ' V_91A to V_96A are read-only, so their Text is the value the server last set, not
        ' anything posted from the browser.
        Sql_Update_Set_01 &= ",V_91A =  " + Decimal.Parse(V_91A.Text).ToString
        Sql_Update_Set_01 &= ",V_92A =  " + Decimal.Parse(V_92A.Text).ToString
        Sql_Update_Set_01 &= ",V_93A =  " + Decimal.Parse(V_93A.Text).ToString
        Sql_Update_Set_01 &= ",V_94A =  " + Decimal.Parse(V_94A.Text).ToString
        Sql_Update_Set_01 &= ",V_95A =  " + Decimal.Parse(V_95A.Text).ToString
        Sql_Update_Set_01 &= ",V_96A =  " + Decimal.Parse(V_96A.Text).ToString
        ' The three text columns are passed through cm.SanitizeSQL and wrapped in single quotes,
        ' unlike the numeric columns, which are written unquoted.
        Sql_Update_Set_01 &= ",V_901 = '" + cm.SanitizeSQL(V_901.Text) + "'"
        Sql_Update_Set_01 &= ",V_902 = '" + cm.SanitizeSQL(V_902.Text) + "'"
        Sql_Update_Set_01 &= ",V_903 = '" + cm.SanitizeSQL(V_903.Text) + "'"
        Sql_Update_Set_01 &= ",V_97A =  " + Decimal.Parse(V_97A.Text).ToString
        Sql_Update_Set_01 &= ",V_98A =  " + Decimal.Parse(V_98A.Text).ToString
        '
        Sql_Update_Set_01 &= ",UPDCHK = '" & gupdchk(0) & "'"
        '
        Sql_Update_Set_01 &= "  where " & " " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " = TCD and " & " " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " = HCD and   '" & gﾈﾝﾄﾞ & "' = NENDO  and  区分 =  " & gikbn1
        ' The row must still hold the UPDCHK value this page loaded, gupdchk(1). The SET list
        ' above writes gupdchk(0) into the same column. If another save has changed UPDCHK in the
        ' meantime, the statement matches no row.
        Sql_Update_Set_01 &= " AND UPDCHK = '" & gupdchk(1) & "';"
        '
        Return Sql_Update_Set_01
    End Function

    ''' <summary>
    ''' Validates the input, then updates and reloads the data inside one transaction. On success it
    ''' also turns 戻るボタン into the registered exit. On failure it rolls back, restores the
    ''' update-check values and reports the error.
    ''' </summary>
    Protected Sub 登録ボタン_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 登録ボタン.Click

        Dim dbAccess As New OdbcDbIf
        ' Declared with an upper bound of 8, so it holds 9 elements, indexes 0 to 8.
        Dim sUpdchk(8) As String
        Dim sMethod As String

        ' The method name becomes both the alert title and the method field of the error log
        ' entry.
        sMethod = System.Reflection.MethodBase.GetCurrentMethod.Name       '現在のメソッド名を取得
        ' When the input check fails, the handler returns before opening any connection.
        If Gamen_Check() = False Then
            Exit Sub
        End If

        ' Runs outside the Try, so gupdchk must already hold at least 9 elements. The snapshot
        ' lets the Catch block put the values back as they were before the update.
        System.Array.Copy(gupdchk, sUpdchk, 9)

        Try
            ' Connect sits inside the Try, so the Finally Disconnect runs even when the connection
            ' itself fails.
            dbAccess.Connect("kokuho")
            dbAccess.BeginTransaction()

            ' Data_Update and Data_Set share one connection and transaction, so the reload reads
            ' the row as it stands after the update.
            Data_Update(dbAccess)

            '入力結果再表示
            Data_Set(dbAccess)

            ' Commit happens only after both steps succeed. A failure in Data_Set therefore rolls
            ' back the update as well. The next line then clears OnClientClick, and that empty
            ' value is what 戻るボタン_Click checks to pick its registered path.
            dbAccess.CommitTransaction()
            戻るボタン.OnClientClick = "" '再表示後以降戻るボタンを有効に

            'データを更新しました。
            JMsgBox("データ登録", "入力したデータを登録しました。")
            戻るボタン.Focus()

        Catch ex As Exception

            ' Restores the pre-update values, then blanks element 0 and stores the array in the
            ' session. Page_Load reads Session("UpdChk") on every request, so the next attempt
            ' uses these values.
            Array.Copy(sUpdchk, gupdchk, 9)
            gupdchk(0) = String.Empty
            Session("UpdChk") = gupdchk

            dbAccess.RollbackTransaction()
            ' The log entry records the client address, browser name and version, user, page,
            ' method and exception details, formatted by cm.ErrorLogMessageFormat.
            Dim sIp As String = Web.HttpContext.Current.Request.UserHostAddress
            Dim sBrowser As String = Request.Browser.Browser + Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, sIp, sBrowser, guserid, "別V画面年11", sMethod, ex.Source, ex.Message))
            Call JMsgBox(sMethod, ex.Message)
        Finally
            ' The connection is closed on both the success and the failure path.
            dbAccess.Disconnect()
        End Try


    End Sub

    ''' <summary>
    ''' Leaves the input screen. After a registration it writes a log entry and calls TNS画.
    ''' Otherwise it treats the exit as a cancel, which may delete the row and is logged with a
    ''' cancel suffix. Both paths end with a redirect.
    ''' </summary>
    Protected Sub 戻るボタン_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 戻るボタン.Click
        Dim sTitle As String
        Dim iramen As Integer
        Dim sColumn As String = ""

        '戻るボタン処理
        sTitle = "入力処理"
        iramen = 0
        sTitle &= "　別表Ｖ表"
        sColumn = "FLG01"

        Select Case gikbn1
            Case 0
                sTitle &= "（全体）"
                iramen = 30
            Case 1
                sTitle &= "（一般分）"
                iramen = 31
            Case 2
                sTitle &= "（70一般）"
                iramen = 32
            Case 3
                sTitle &= "（70現役）"
                iramen = 33
            Case 4
                sTitle &= "（未就学）"
                iramen = 34
            Case 5
                sTitle &= "（前高齢）"
                iramen = 35
        End Select

        ' OnClientClick is empty only after a successful registration has cleared it. The value is
        ' kept in view state, so it survives later postbacks. On first load it holds the confirm
        ' script.
        If 戻るボタン.OnClientClick = "" Then
            Dim htn As New TanClass
            htn.TNS画(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝﾄﾞ, 0)
            Call cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝﾄﾞ, HNM.Text, "地単年報", sTitle, "")

        Else        'キャンセル処理
            Dim dbAccess = New OdbcDbIf
            ' Uses the same year, prefecture, insurer and 区分 keys as the UPDATE, but without the
            ' UPDCHK check, so it removes the row whatever its UPDCHK value.
            Dim sSQL = "Delete From 別表V年" & " Where NENDO =" & "'" & gﾈﾝﾄﾞ & "'" & " And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And 区分 = " & gikbn1 & ";"
            Dim Ret = cm.Refer2("東単有無表", sColumn, "NENDO =" & "'" & gﾈﾝﾄﾞ & "'" & " And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & iramen, "")
            ' The row is deleted only when the FLG01 lookup for this year, prefecture, insurer and
            ' DIV returns 0. Any other value keeps the row.
            If Ret = 0 Then

                ' There is no Catch here. An error from Connect or ExecuteSql5 closes the
                ' connection and then propagates, so the log entry and the redirect below do not
                ' run.
                Try
                    dbAccess.Connect("kokuho")
                    dbAccess.ExecuteSql5(sSQL, -1)
                Finally
                    dbAccess.Disconnect()
                    dbAccess.Dispose()
                End Try

            End If
            Call cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単年報", sTitle & "（キャンセル）", "")
        End If

        ' Response.Redirect with one argument ends the request, so nothing after these lines runs.
        If gmenu = "" Then
            Response.Redirect("TNMENU.aspx")
        Else
            Response.Redirect(gmenu)
        End If


    End Sub


    ''' <summary>
    ''' Queues a startup script that opens pName in a 900 by 750 window named pTitle.
    ''' </summary>
    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")
        Dim iRtn As Integer
        Dim iRnd As New System.Random
        ' Random.Next(99999) returns 0 to 99998, which is formatted to five digits. This gives
        ' each call in a request its own script key, because a second registration with a
        ' duplicate key would be ignored.
        iRtn = iRnd.Next(99999)

        ClientScript.RegisterStartupScript(Me.GetType, "Key" & iRtn.ToString("00000"), _
            "<script type='text/javascript'>window.open('" & pName & "','" & pTitle & _
            "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>")
    End Sub

    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)

        ' Removes CR, LF and both quote characters so the text cannot end the single-quoted
        ' JavaScript string. For example, "can't save" becomes "cant save". pMsg1 is inserted
        ' unchanged.
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        ' The fixed key "Mess1" means only the first JMsgBox call in a request produces an alert.
        ClientScript.RegisterClientScriptBlock(Me.GetType, "Mess1", "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>")

    End Sub

End Class
End Namespace
