Imports System.Data.Odbc
Imports System.Web.UI


Namespace KLTAN13
Partial Public Class 別V画面年21
    Inherits System.Web.UI.Page

#Region "Sql_Update_Set_01"
    ''' <summary>
    ''' Sql_Update_Set_01
    ''' </summary>
    Private Function Sql_Update_Set_01() As String
        ' Builds the whole UPDATE as one SQL text. Each numeric box is run through Decimal.Parse
        ' and then ToString, so a displayed "1,234" goes into the SQL as 1234. A blank or
        ' non-numeric box throws FormatException here, and the exception reaches the caller before
        ' anything runs.
        Sql_Update_Set_01 = "UPDATE 別表V年 SET "
        ' V_900 has no box behind it and is written as 0 on every save.
        Sql_Update_Set_01 += " V_900 = 0"
        Sql_Update_Set_01 += ",V_1 =  " & Decimal.Parse(V_1.Text).ToString
        Sql_Update_Set_01 += ",V_3 =  " & Decimal.Parse(V_3.Text).ToString
        Sql_Update_Set_01 += ",V_4 =  " & Decimal.Parse(V_4.Text).ToString
        Sql_Update_Set_01 += ",V_5 =  " & Decimal.Parse(V_5.Text).ToString
        Sql_Update_Set_01 += ",V_111 =  " & Decimal.Parse(V_111.Text).ToString
        Sql_Update_Set_01 += ",V_6 =  " & Decimal.Parse(V_6.Text).ToString
        Sql_Update_Set_01 += ",V_12 =  " & Decimal.Parse(V_12.Text).ToString
        Sql_Update_Set_01 += ",V_14 =  " & Decimal.Parse(V_14.Text).ToString
        Sql_Update_Set_01 += ",V_15 =  " & Decimal.Parse(V_15.Text).ToString
        Sql_Update_Set_01 += ",V_16 =  " & Decimal.Parse(V_16.Text).ToString
        Sql_Update_Set_01 += ",V_113 =  " & Decimal.Parse(V_113.Text).ToString
        Sql_Update_Set_01 += ",V_17 =  " & Decimal.Parse(V_17.Text).ToString
        Sql_Update_Set_01 += ",V_23 =  " & Decimal.Parse(V_23.Text).ToString
        Sql_Update_Set_01 += ",V_25 =  " & Decimal.Parse(V_25.Text).ToString
        Sql_Update_Set_01 += ",V_26 =  " & Decimal.Parse(V_26.Text).ToString
        Sql_Update_Set_01 += ",V_27 =  " & Decimal.Parse(V_27.Text).ToString
        Sql_Update_Set_01 += ",V_115 =  " & Decimal.Parse(V_115.Text).ToString
        Sql_Update_Set_01 += ",V_28 =  " & Decimal.Parse(V_28.Text).ToString
        Sql_Update_Set_01 += ",V_34 =  " & Decimal.Parse(V_34.Text).ToString
        Sql_Update_Set_01 += ",V_36 =  " & Decimal.Parse(V_36.Text).ToString
        Sql_Update_Set_01 += ",V_37 =  " & Decimal.Parse(V_37.Text).ToString
        Sql_Update_Set_01 += ",V_38 =  " & Decimal.Parse(V_38.Text).ToString
        Sql_Update_Set_01 += ",V_117 =  " & Decimal.Parse(V_117.Text).ToString
        Sql_Update_Set_01 += ",V_39 =  " & Decimal.Parse(V_39.Text).ToString
        Sql_Update_Set_01 += ",V_45 =  " & Decimal.Parse(V_45.Text).ToString
        Sql_Update_Set_01 += ",V_47 =  " & Decimal.Parse(V_47.Text).ToString
        Sql_Update_Set_01 += ",V_48 =  " & Decimal.Parse(V_48.Text).ToString
        Sql_Update_Set_01 += ",V_49 =  " & Decimal.Parse(V_49.Text).ToString
        Sql_Update_Set_01 += ",V_119 =  " & Decimal.Parse(V_119.Text).ToString
        Sql_Update_Set_01 += ",V_50 =  " & Decimal.Parse(V_50.Text).ToString
        Sql_Update_Set_01 += ",V_61A =  " & Decimal.Parse(V_61A.Text).ToString
        Sql_Update_Set_01 += ",V_62A =  " & Decimal.Parse(V_62A.Text).ToString
        Sql_Update_Set_01 += ",V_63A =  " & Decimal.Parse(V_63A.Text).ToString
        Sql_Update_Set_01 += ",V_64A =  " & Decimal.Parse(V_64A.Text).ToString
        Sql_Update_Set_01 += ",V_118A =  " & Decimal.Parse(V_118A.Text).ToString
        Sql_Update_Set_01 += ",V_65A =  " & Decimal.Parse(V_65A.Text).ToString
        Sql_Update_Set_01 += ",V_300 =  " & Decimal.Parse(V_300.Text).ToString
        Sql_Update_Set_01 += ",V_301 =  " & Decimal.Parse(V_301.Text).ToString
        Sql_Update_Set_01 += ",V_302 =  " & Decimal.Parse(V_302.Text).ToString
        Sql_Update_Set_01 += ",V_303 =  " & Decimal.Parse(V_303.Text).ToString
        Sql_Update_Set_01 += ",V_304 =  " & Decimal.Parse(V_304.Text).ToString
        Sql_Update_Set_01 += ",V_305 =  " & Decimal.Parse(V_305.Text).ToString
        Sql_Update_Set_01 += ",V_56 =  " & Decimal.Parse(V_56.Text).ToString
        Sql_Update_Set_01 += ",V_58 =  " & Decimal.Parse(V_58.Text).ToString
        Sql_Update_Set_01 += ",V_59 =  " & Decimal.Parse(V_59.Text).ToString
        Sql_Update_Set_01 += ",V_60 =  " & Decimal.Parse(V_60.Text).ToString
        Sql_Update_Set_01 += ",V_121 =  " & Decimal.Parse(V_121.Text).ToString
        Sql_Update_Set_01 += ",V_61 =  " & Decimal.Parse(V_61.Text).ToString
        Sql_Update_Set_01 += ",V_67 =  " & Decimal.Parse(V_67.Text).ToString
        Sql_Update_Set_01 += ",V_69 =  " & Decimal.Parse(V_69.Text).ToString
        Sql_Update_Set_01 += ",V_70 =  " & Decimal.Parse(V_70.Text).ToString
        Sql_Update_Set_01 += ",V_71 =  " & Decimal.Parse(V_71.Text).ToString
        Sql_Update_Set_01 += ",V_123 =  " & Decimal.Parse(V_123.Text).ToString
        Sql_Update_Set_01 += ",V_72 =  " & Decimal.Parse(V_72.Text).ToString
        Sql_Update_Set_01 += ",V_51A =  " & Decimal.Parse(V_51A.Text).ToString
        Sql_Update_Set_01 += ",V_52A =  " & Decimal.Parse(V_52A.Text).ToString
        Sql_Update_Set_01 += ",V_53A =  " & Decimal.Parse(V_53A.Text).ToString
        Sql_Update_Set_01 += ",V_54A =  " & Decimal.Parse(V_54A.Text).ToString
        Sql_Update_Set_01 += ",V_55A =  " & Decimal.Parse(V_55A.Text).ToString
        Sql_Update_Set_01 += ",V_56A =  " & Decimal.Parse(V_56A.Text).ToString
        Sql_Update_Set_01 += ",V_57A =  " & Decimal.Parse(V_57A.Text).ToString
        Sql_Update_Set_01 += ",V_58A =  " & Decimal.Parse(V_58A.Text).ToString
        Sql_Update_Set_01 += ",V_59A =  " & Decimal.Parse(V_59A.Text).ToString
        Sql_Update_Set_01 += ",V_60A =  " & Decimal.Parse(V_60A.Text).ToString
        Sql_Update_Set_01 += ",V_89 =  " & Decimal.Parse(V_89.Text).ToString
        Sql_Update_Set_01 += ",V_91 =  " & Decimal.Parse(V_91.Text).ToString
        Sql_Update_Set_01 += ",V_92 =  " & Decimal.Parse(V_92.Text).ToString
        Sql_Update_Set_01 += ",V_93 =  " & Decimal.Parse(V_93.Text).ToString
        Sql_Update_Set_01 += ",V_127 =  " & Decimal.Parse(V_127.Text).ToString
        Sql_Update_Set_01 += ",V_94 =  " & Decimal.Parse(V_94.Text).ToString
        Sql_Update_Set_01 += ",V_91A =  " & Decimal.Parse(V_91A.Text).ToString
        Sql_Update_Set_01 += ",V_92A =  " & Decimal.Parse(V_92A.Text).ToString
        Sql_Update_Set_01 += ",V_93A =  " & Decimal.Parse(V_93A.Text).ToString
        Sql_Update_Set_01 += ",V_94A =  " & Decimal.Parse(V_94A.Text).ToString
        Sql_Update_Set_01 += ",V_95A =  " & Decimal.Parse(V_95A.Text).ToString
        Sql_Update_Set_01 += ",V_96A =  " & Decimal.Parse(V_96A.Text).ToString
        ' The three text columns are quoted literals passed through cm.SanitizeSQL. The amount
        ' columns go in unquoted.
        Sql_Update_Set_01 += ",V_901 = '" & cm.SanitizeSQL(V_901.Text) & "'"
        Sql_Update_Set_01 += ",V_902 = '" & cm.SanitizeSQL(V_902.Text) & "'"
        Sql_Update_Set_01 += ",V_903 = '" & cm.SanitizeSQL(V_903.Text) & "'"
        Sql_Update_Set_01 += ",V_97A =  " & Decimal.Parse(V_97A.Text).ToString
        Sql_Update_Set_01 += ",V_98A =  " & Decimal.Parse(V_98A.Text).ToString
        ' The new stamp in gupdchk(0) replaces UPDCHK in the same statement that checks the old
        ' one.
        Sql_Update_Set_01 += ",UPDCHK = '" & gupdchk(0) & "'"
        ' The row key is TCD, HCD, NENDO and 区分. gﾈﾝﾄﾞ is quoted using its default string
        ' conversion, so 戻るボタン_Click's DELETE, built the same way, addresses the same row.
        Sql_Update_Set_01 += "  where  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " = TCD and  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " = HCD and   '" & gﾈﾝﾄﾞ & "' = NENDO  and  区分 =  " & gikbn1
        ' The UPDATE matches the row only while UPDCHK still equals gupdchk(1). If another save
        ' has changed the stamp in between, no row is affected.
        Sql_Update_Set_01 += " AND UPDCHK = '" & gupdchk(1) & "';"
    End Function
#End Region

    ''' <summary>
    ''' Save handler. Gamen_Check must pass first. Data_Update and Data_Set then run on one
    ''' connection inside one transaction, and the commit comes only after both return.
    ''' </summary>
    Protected Sub 登録ボタン_Click(sender As Object, e As EventArgs) Handles 登録ボタン.Click
        Dim objdb As OdbcDbIf = New OdbcDbIf
        ' New String(8) has nine slots, 0 to 8, which matches the nine elements copied in both
        ' directions.
        Dim updchk As String() = New String(8) {}
        Dim methodNm As String = System.Reflection.MethodBase.GetCurrentMethod.Name

        If Gamen_Check() = True Then
            ' The stamps are copied before Data_Update changes them, so a failure can put them
            ' back.
            Array.Copy(gupdchk, updchk, 9)

            Try
                objdb.Connect("kokuho")
                objdb.BeginTransaction()
                Data_Update(objdb)
                Data_Set(objdb)
                ' Both the write and the reload must succeed before the commit. An exception from
                ' either skips it and lands in the Catch.
                objdb.CommitTransaction()
                ' Emptying OnClientClick removes the leave-without-saving confirm. 戻るボタン_Click
                ' also reads the empty value as proof that a save succeeded.
                Me.戻るボタン.OnClientClick = ""
                JMsgBox("データ登録", "入力したデータを登録しました。")
                Me.戻るボタン.Focus()
            Catch ex As Exception

                ' The old stamps come back and the pending one is cleared. The session copy is
                ' then overwritten, so the next postback compares against the row as it was before
                ' this attempt.
                Array.Copy(updchk, gupdchk, 9)
                '登録エラーの可能性がある為 UpdChk の値をクリアする。
                gupdchk(0) = String.Empty
                Session("UpdChk") = gupdchk
                ' The rollback runs after the session has been restored, so the stamps and the
                ' database agree again.
                Call objdb.RollbackTransaction()

                Dim ipaddress As String = System.Web.HttpContext.Current.Request.UserHostAddress
                Dim browser As String = Request.Browser.Browser + Request.Browser.Version
                ' The log line records the client address, the browser name and version, the user,
                ' the screen name, the method, and the exception source and message.
                cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, ipaddress, browser, guserid, "別V画面年21", methodNm, ex.Source, ex.Message))

                ' ex.Message goes through JMsgBox, which strips line breaks and quotes from it.
                Call JMsgBox(methodNm, ex.Message)
            Finally
                ' The disconnect runs whether the save committed or rolled back.
                Call objdb.Disconnect()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Leaving the screen. After a save it rebuilds the table through TNS画 and logs the action.
    ''' Otherwise it may delete the row and logs a cancel. In both cases it then redirects to the
    ''' menu.
    ''' </summary>
    Protected Sub 戻るボタン_Click(sender As Object, e As EventArgs) Handles 戻るボタン.Click
        Dim pmsg As String = "入力処理"
        Dim div As Integer = 0

        pmsg &= "　別表Ｖ表"
        Dim keyFLG As String = "FLG01"

        ' gikbn1 values 0 to 5 choose a label suffix and a DIV of 30 to 35. For example, 3 gives
        ' "（70現役）" and div 33. Any other value adds no suffix and keeps div at 0.
        Select Case gikbn1
            Case 0
                pmsg &= "（全体）"
                div = 30
            Case 1
                pmsg &= "（一般分）"
                div = 31
            Case 2
                pmsg &= "（70一般）"
                div = 32
            Case 3
                pmsg &= "（70現役）"
                div = 33
            Case 4
                pmsg &= "（未就学）"
                div = 34
            Case 5
                pmsg &= "（前高齢）"
                div = 35
        End Select

        ' 登録ボタン_Click empties OnClientClick after a commit, so a non-empty value means nothing was
        ' saved and leaving counts as a cancel.
        If Me.戻るボタン.OnClientClick = "" Then

            Dim idb As New TanClass
            ' TNS画 is called with the same prefecture, insurer and year, plus a final argument of
            ' 0.
            idb.TNS画(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝﾄﾞ, 0)
            Call cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝﾄﾞ, Me.HNM.Text, "地単年報", pmsg, "")
        Else

            Dim objdb As OdbcDbIf = New OdbcDbIf
            ' This DELETE uses the same four key parts as the UPDATE, so it removes exactly the
            ' row this screen edits.
            Dim sql As String = "Delete From 別表V年 Where NENDO ='" & gﾈﾝﾄﾞ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And 区分 = " & gikbn1 & ";"

            ' The row is deleted only when Refer2 returns 0 for column FLG01 of the 東単有無表 row with
            ' this year, prefecture, insurer and DIV. Any other result keeps the row.
            If cm.Refer2("東単有無表", keyFLG, "NENDO ='" & gﾈﾝﾄﾞ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & div, "") = 0 Then
                Try
                    objdb.Connect("kokuho")
                    ' The delete runs on its own connection, with no transaction around it.
                    objdb.ExecuteSql5(sql, -1)
                Finally
                    objdb.Disconnect()
                    objdb.Dispose()
                End Try
            End If

            Call cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, Me.HNM.Text, "地単年報", pmsg & "（キャンセル）", "")
        End If

        ' An empty gmenu falls back to TNMENU.aspx.
        If gmenu = "" Then
            ' Response.Redirect with one argument ends the response, so nothing after it runs.
            Response.Redirect("TNMENU.aspx")
        Else
            Response.Redirect(gmenu)
        End If
    End Sub

    ''' <summary>
    ''' Opens a 900 by 750 pop-up through a startup script. pName and pTitle are inserted into the
    ''' script as they are, so they must not contain single quotes.
    ''' </summary>
    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")
        Dim rm As System.Random = New System.Random
        ' Next(99999) returns 0 to 99998. Formatting with "00000" turns 42 into the key
        ' "Key00042", so two calls in one request almost always register under different keys.
        Dim myKey As Integer = rm.Next(99999)
        ClientScript.RegisterStartupScript(Me.GetType(), "Key" & myKey.ToString("00000"), "<script type='text/javascript'>window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>")
    End Sub
    ''' <summary>
    ''' Shows a browser alert with pMsg1 as the title line and pMsg2 below it.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        ' アラートメッセージに"'"や改行コードがあるとエラーになる為
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")

        ' The key "Mess1" is fixed, so only the first message registered in a request is rendered.
        ' pMsg1 is not cleaned. The VB text "\n" reaches JavaScript as an escape, which splits the
        ' alert into two lines.
        ClientScript.RegisterClientScriptBlock(Me.GetType(), "Mess1", "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>")
    End Sub
End Class
End Namespace
