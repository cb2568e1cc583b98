' Saves, leaves and locks the input boxes of one 別表V entry page, working through page-level
' g-fields and the Session "UpdChk" entry. The register button opens an ODBC transaction and calls
' Data_Update, ClsKousing.別V更新31 and Data_Set in that order before committing. It then clears the
' back button's OnClientClick. 戻るボタン_Click reads that empty value as the sign that data was saved;
' otherwise, when cm.Refer2 returns 0, it deletes the row keyed with DIV 0. Sql_Update_Set_01
' guards its UPDATE with the gupdchk pair, and ReadOnlySet locks boxes by month, year and gikbn1.
Imports System.Data.Odbc
Imports System.Web
Imports System.Reflection

Namespace KLTAN13
Partial Public Class 別V画面32
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Builds one UPDATE for the 別表V row keyed by TCD, HCD, TUKI, NENDO, 区分 and DIV. Every listed box is
    ''' written, including read-only ones.
    ''' </summary>
    Private Function Sql_Update_Set_01() As String
        Dim strSql As String

        ' Each numeric box goes through Decimal.Parse, which throws on empty or non-numeric text,
        ' so one bad box aborts building the statement. Parsed values are emitted unquoted. The
        ' first column, V_900, takes its value from the 診療月 box rather than from a V_ box.
        strSql = "UPDATE 別表V SET "
        strSql = strSql & " V_900 =  " & Decimal.Parse(診療月.Text).ToString
        strSql = strSql & ",V_1 =  " & Decimal.Parse(V_1.Text).ToString
        strSql = strSql & ",V_3 =  " & Decimal.Parse(V_3.Text).ToString
        strSql = strSql & ",V_4 =  " & Decimal.Parse(V_4.Text).ToString
        strSql = strSql & ",V_5 =  " & Decimal.Parse(V_5.Text).ToString
        strSql = strSql & ",V_6 =  " & Decimal.Parse(V_6.Text).ToString
        strSql = strSql & ",V_12 =  " & Decimal.Parse(V_12.Text).ToString
        strSql = strSql & ",V_14 =  " & Decimal.Parse(V_14.Text).ToString
        strSql = strSql & ",V_15 =  " & Decimal.Parse(V_15.Text).ToString
        strSql = strSql & ",V_16 =  " & Decimal.Parse(V_16.Text).ToString
        strSql = strSql & ",V_17 =  " & Decimal.Parse(V_17.Text).ToString
        strSql = strSql & ",V_23 =  " & Decimal.Parse(V_23.Text).ToString
        strSql = strSql & ",V_25 =  " & Decimal.Parse(V_25.Text).ToString
        strSql = strSql & ",V_26 =  " & Decimal.Parse(V_26.Text).ToString
        strSql = strSql & ",V_27 =  " & Decimal.Parse(V_27.Text).ToString
        strSql = strSql & ",V_28 =  " & Decimal.Parse(V_28.Text).ToString
        strSql = strSql & ",V_34 =  " & Decimal.Parse(V_34.Text).ToString
        strSql = strSql & ",V_36 =  " & Decimal.Parse(V_36.Text).ToString
        strSql = strSql & ",V_37 =  " & Decimal.Parse(V_37.Text).ToString
        strSql = strSql & ",V_38 =  " & Decimal.Parse(V_38.Text).ToString
        strSql = strSql & ",V_39 =  " & Decimal.Parse(V_39.Text).ToString
        strSql = strSql & ",V_45 =  " & Decimal.Parse(V_45.Text).ToString
        strSql = strSql & ",V_47 =  " & Decimal.Parse(V_47.Text).ToString
        strSql = strSql & ",V_48 =  " & Decimal.Parse(V_48.Text).ToString
        strSql = strSql & ",V_49 =  " & Decimal.Parse(V_49.Text).ToString
        strSql = strSql & ",V_50 =  " & Decimal.Parse(V_50.Text).ToString
        strSql = strSql & ",V_61A =  " & Decimal.Parse(V_61A.Text).ToString
        strSql = strSql & ",V_62A =  " & Decimal.Parse(V_62A.Text).ToString
        strSql = strSql & ",V_63A =  " & Decimal.Parse(V_63A.Text).ToString
        strSql = strSql & ",V_64A =  " & Decimal.Parse(V_64A.Text).ToString
        strSql = strSql & ",V_65A =  " & Decimal.Parse(V_65A.Text).ToString
        strSql = strSql & ",V_300 =  " & Decimal.Parse(V_300.Text).ToString
        strSql = strSql & ",V_301 =  " & Decimal.Parse(V_301.Text).ToString
        strSql = strSql & ",V_302 =  " & Decimal.Parse(V_302.Text).ToString
        strSql = strSql & ",V_303 =  " & Decimal.Parse(V_303.Text).ToString
        strSql = strSql & ",V_305 =  " & Decimal.Parse(V_305.Text).ToString
        strSql = strSql & ",V_56 =  " & Decimal.Parse(V_56.Text).ToString
        strSql = strSql & ",V_58 =  " & Decimal.Parse(V_58.Text).ToString
        strSql = strSql & ",V_59 =  " & Decimal.Parse(V_59.Text).ToString
        strSql = strSql & ",V_60 =  " & Decimal.Parse(V_60.Text).ToString

        strSql = strSql & ",V_61 =  " & Decimal.Parse(V_61.Text).ToString
        strSql = strSql & ",V_67 =  " & Decimal.Parse(V_67.Text).ToString
        strSql = strSql & ",V_69 =  " & Decimal.Parse(V_69.Text).ToString
        strSql = strSql & ",V_70 =  " & Decimal.Parse(V_70.Text).ToString
        strSql = strSql & ",V_71 =  " & Decimal.Parse(V_71.Text).ToString
        strSql = strSql & ",V_72 =  " & Decimal.Parse(V_72.Text).ToString

        strSql = strSql & ",V_51A =  " & Decimal.Parse(V_51A.Text).ToString
        strSql = strSql & ",V_52A =  " & Decimal.Parse(V_52A.Text).ToString
        strSql = strSql & ",V_53A =  " & Decimal.Parse(V_53A.Text).ToString
        strSql = strSql & ",V_54A =  " & Decimal.Parse(V_54A.Text).ToString
        strSql = strSql & ",V_55A =  " & Decimal.Parse(V_55A.Text).ToString
        strSql = strSql & ",V_56A =  " & Decimal.Parse(V_56A.Text).ToString
        strSql = strSql & ",V_57A =  " & Decimal.Parse(V_57A.Text).ToString
        strSql = strSql & ",V_58A =  " & Decimal.Parse(V_58A.Text).ToString
        strSql = strSql & ",V_59A =  " & Decimal.Parse(V_59A.Text).ToString
        strSql = strSql & ",V_60A =  " & Decimal.Parse(V_60A.Text).ToString

        strSql = strSql & ",V_121A =  " & Decimal.Parse(V_121A.Text).ToString
        strSql = strSql & ",V_122A =  " & Decimal.Parse(V_122A.Text).ToString
        strSql = strSql & ",V_123A =  " & Decimal.Parse(V_123A.Text).ToString
        strSql = strSql & ",V_124A =  " & Decimal.Parse(V_124A.Text).ToString
        strSql = strSql & ",V_125A =  " & Decimal.Parse(V_125A.Text).ToString
        strSql = strSql & ",V_126A =  " & Decimal.Parse(V_126A.Text).ToString
        strSql = strSql & ",V_127A =  " & Decimal.Parse(V_127A.Text).ToString
        strSql = strSql & ",V_128A =  " & Decimal.Parse(V_128A.Text).ToString
        strSql = strSql & ",V_129A =  " & Decimal.Parse(V_129A.Text).ToString
        strSql = strSql & ",V_130A =  " & Decimal.Parse(V_130A.Text).ToString

        strSql = strSql & ",V_89 =  " & Decimal.Parse(V_89.Text).ToString
        strSql = strSql & ",V_91 =  " & Decimal.Parse(V_91.Text).ToString
        strSql = strSql & ",V_92 =  " & Decimal.Parse(V_92.Text).ToString
        strSql = strSql & ",V_93 =  " & Decimal.Parse(V_93.Text).ToString
        strSql = strSql & ",V_94 =  " & Decimal.Parse(V_94.Text).ToString
        strSql = strSql & ",V_91A =  " & Decimal.Parse(V_91A.Text).ToString
        strSql = strSql & ",V_92A =  " & Decimal.Parse(V_92A.Text).ToString
        strSql = strSql & ",V_93A =  " & Decimal.Parse(V_93A.Text).ToString
        strSql = strSql & ",V_94A =  " & Decimal.Parse(V_94A.Text).ToString
        strSql = strSql & ",V_96A =  " & Decimal.Parse(V_96A.Text).ToString

        ' The three text columns are quoted and passed through cm.SanitizeSQL before being
        ' embedded, unlike the numeric columns, which rely on Decimal.Parse.
        strSql = strSql & ",V_901 = '" & cm.SanitizeSQL(V_901.Text) & "'"
        strSql = strSql & ",V_902 = '" & cm.SanitizeSQL(V_902.Text) & "'"
        strSql = strSql & ",V_903 = '" & cm.SanitizeSQL(V_903.Text) & "'"
        ' Works with the AND at the end of the WHERE clause: the row changes only if its stored
        ' UPDCHK still equals gupdchk(1), and it then takes gupdchk(0). Example: with
        ' gupdchk(1)="A" and gupdchk(0)="B", a row holding "A" ends up holding "B", while a row
        ' holding anything else is untouched and zero rows are updated.
        strSql = strSql & ",UPDCHK = '" & gupdchk(0) & "'"
        ' Each key value sits on the left of its comparison. The prefecture number, insurer
        ' number, 区分 and DIV are emitted unquoted. TUKI and NENDO are quoted from the default
        ' string forms of gﾈﾝｹﾞﾂ and gﾈﾝﾄﾞ.
        strSql = strSql & "  where  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " = TCD and  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " = HCD and  " _
                        & " '" & gﾈﾝｹﾞﾂ & "' = TUKI  and  " _
                        & " '" & gﾈﾝﾄﾞ & "' = NENDO  and  " _
                        & "区分 =  " & gikbn1 & " And DIV = " & gdiv
        strSql = strSql & " AND UPDCHK = '" & gupdchk(1) & "';"

        Return strSql
    End Function
    ''' <summary>
    ''' Runs only when Gamen_Check returns True; otherwise this handler does nothing further. On
    ''' success all work is committed as one unit; on any exception the transaction is rolled back,
    ''' the update token is reset, the error is logged and a message is shown.
    ''' </summary>
    Protected Sub 登録ボタン_Click(sender As Object, e As EventArgs) Handles 登録ボタン.Click
        Dim cn As New OdbcDbIf
        ' Nine slots (indexes 0–8), matching the nine elements copied at both the snapshot and the
        ' restore.
        Dim csavechk(8) As String
        Dim myMethodBase As MethodBase = System.Reflection.MethodBase.GetCurrentMethod()
        If Gamen_Check() Then
            ' Takes a snapshot before the Try so the catch block can put gupdchk back exactly as
            ' it was, whatever the steps inside changed.
            Array.Copy(gupdchk, csavechk, 9)
            Try
                cn.Connect("kokuho")
                cn.BeginTransaction()

                ' Order matters: Data_Update runs first, then the ClsKousing step, then Data_Set.
                ' All three use the same connection, so they share the transaction opened above.
                Data_Update(cn)

                ' ================地単月報更新処理
                Dim cClass As New ClsKousing(cn) With {.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ, .gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ, .gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, .gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ}
                cClass.別V更新31(gikbn1)

                Data_Set(cn)

                cn.CommitTransaction()
                戻るボタン.OnClientClick = ""
                Call JMsgBox("データ登録", "入力したデータを登録しました。")
                戻るボタン.Focus()
            Catch ex As Exception
                ' Restores the snapshot, then blanks gupdchk(0) and stores the array back in
                ' Session "UpdChk", so the session holds this reset state after a failure.
                Array.Copy(csavechk, gupdchk, 9)
                gupdchk(0) = String.Empty
                Session.Item("UpdChk") = gupdchk
                ' Rolls back after the session state is restored, so every change made inside the
                ' Try is discarded.
                cn.RollbackTransaction()
                ' 例外が発生した時の処理
                Dim hostName As String = HttpContext.Current.Request.UserHostAddress
                Dim browser As String = Request.Browser.Browser & Request.Browser.Version
                cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, hostName, browser, guserid, "別V画面32", myMethodBase.Name, ex.Source, ex.Message))

                ' JMsgBox strips quotes and line breaks from ex.Message before placing it in the
                ' alert script.
                Call JMsgBox(myMethodBase.Name, ex.Message)
            Finally
                ' Runs on both success and failure, so the connection is closed whether or not the
                ' commit happened.
                cn.Disconnect()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Builds a trace title, then logs either the saved or the cancelled path and redirects away
    ''' from the page.
    ''' </summary>
    Protected Sub 戻るボタン_Click(sender As Object, e As EventArgs) Handles 戻るボタン.Click
        Dim strTraceTitle As String = "入力処理"
        Dim iDIV As Integer = 0
        Dim sF As String = ""
        ' Example: when the month is 04 or 05 and the first four characters of gﾈﾝﾄﾞ and gﾈﾝｹﾞﾂ
        ' differ, the title gets （前年） and FLG01 is used. In any other case it is FLG02.
        If (gﾈﾝｹﾞﾂ.ToString("MM") = "04" Or gﾈﾝｹﾞﾂ.ToString("MM") = "05") And Left(gﾈﾝﾄﾞ, 4) <> Left(gﾈﾝｹﾞﾂ, 4) Then
            strTraceTitle += "　別表Ｖ表（前年）"
            sF = "FLG01"
        Else
            strTraceTitle += "　別表Ｖ表"
            sF = "FLG02"
        End If
        ' gikbn1 values 0 to 5 map to DIV 20 to 25; for example, 3 gives （70現役） and 23. Any other
        ' value leaves iDIV at 0 and adds no suffix.
        Select Case gikbn1
            Case 0
                strTraceTitle += "（全体）"
                iDIV = 20
            Case 1
                strTraceTitle += "（一般分）"
                iDIV = 21
            Case 2
                strTraceTitle += "（70一般）"
                iDIV = 22
            Case 3
                strTraceTitle += "（70現役）"
                iDIV = 23
            Case 4
                strTraceTitle += "（未就学）"
                iDIV = 24
            Case 5
                strTraceTitle += "（前高齢）"
                iDIV = 25
        End Select
        ' Empty means a registration succeeded on this page. In that case TanClass.TTS画 is called
        ' with 0 and a plain log entry is written.
        If 戻るボタン.OnClientClick = "" Then
            Dim cKousin As New TanClass
            cKousin.TTS画(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, 0)
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報", strTraceTitle, "")
        Else
            ' キャンセルだったので、追加した行を削除する
            Dim cnUpdate As New OdbcDbIf
            ' Targets only the row with DIV 0 for this key and 区分. The statement is built here but
            ' runs only when the check below passes.
            Dim sUpdate As String = "Delete From 別表V Where NENDO ='" & gﾈﾝﾄﾞ & "' And TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ &
                " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = 0 And 区分 = " & gikbn1 & ";"
            ' cm.Refer2 reads column sF of 東単有無表, filtered by month, prefecture, insurer and iDIV.
            ' The delete runs only when it returns 0.
            If cm.Refer2("東単有無表", sF, "TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ &
                " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & iDIV, "") = 0 Then
                Try
                    cnUpdate.Connect("kokuho")
                    cnUpdate.ExecuteSql5(sUpdate, -1)
                Finally
                    cnUpdate.Disconnect()
                    cnUpdate.Dispose()
                End Try
            End If
            ' Written whether or not the delete ran, with （キャンセル） appended to the title.
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報", strTraceTitle & "（キャンセル）", "")
        End If

        ' Goes to gmenu when it is set, and to TGMENU.aspx when it is empty.
        If gmenu = "" Then
            Response.Redirect("TGMENU.aspx")
        Else
            Response.Redirect(gmenu)
        End If

    End Sub
    ''' <summary>
    ''' Opens pName in a new browser window named pTitle, with scrollbars, resizable, at 900 by 750.
    ''' </summary>
    Private Sub Window_Open(pName As String, Optional pTitle As String = "印刷画面")
        Dim r As New Random
        ' RegisterStartupScript ignores a second script with the same type and key, so a random
        ' key lets several calls in one request each register. r.Next(99999) yields 0–99998,
        ' padded to five digits; for example, 42 becomes "Key00042".
        ClientScript.RegisterStartupScript(Me.GetType, "Key" & r.Next(99999).ToString("00000"), "<script type='text/javascript'>window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>")
    End Sub

    Private Sub JMsgBox(pMsg1 As String, pMsg2 As String)
        ' Removing CR, LF, single and double quotes keeps the message from ending the JavaScript
        ' string literal or breaking the script line.
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace(Chr(34), "")

        ' The fixed key "Mess1" means only the first message registered in a request is emitted.
        ' The VB text "\n" becomes a newline inside the JavaScript alert.
        ClientScript.RegisterClientScriptBlock(Me.GetType, "Mess1", "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>")
    End Sub

    ''' <summary>
    ''' Marks boxes read-only with a highlight background depending on the month and year and on
    ''' gikbn1. It only ever sets ReadOnly to True and never clears it.
    ''' </summary>
    Private Sub ReadOnlySet()
        Dim aa As String = gﾈﾝﾄﾞ.ToString("yyyy")
        Dim bb As String = gﾈﾝｹﾞﾂ.ToString("yyyy")
        Dim cc As String = gﾈﾝｹﾞﾂ.ToString("MM")
        Dim dd As Integer = 0, ee As Integer = 0

        ' dd is 1 only for month 05 when both four-digit year strings match.
        If cc = "05" And aa = bb Then
            dd = 1
        Else
            dd = 0
        End If
        ' ee is 1 only for month 05 when the year of gﾈﾝﾄﾞ is earlier. Four-digit strings compare
        ' in numeric order, and dd and ee can never both be 1.
        If cc = "05" And aa < bb Then
            ee = 1
        Else
            ee = 0
        End If
        ' Same-year May block.
        If dd = 1 Then
            V_14.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_14.ReadOnly = True

            V_15.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_15.ReadOnly = True

            V_16.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_16.ReadOnly = True

            V_17.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_17.ReadOnly = True

            V_25.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_25.ReadOnly = True

            V_26.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_26.ReadOnly = True
            ''事務費
            V_27.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_27.ReadOnly = True
            ''保険者納入金
            V_28.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_28.ReadOnly = True

            ''交付金実績
            V_36.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_36.ReadOnly = True

            V_37.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_37.ReadOnly = True
            ''交付金見込み
            V_38.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_38.ReadOnly = True

            V_39.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_39.ReadOnly = True
            ''超限額
            V_47.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_47.ReadOnly = True
            ''事務費
            V_48.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_48.ReadOnly = True
            '保険者納入額
            V_49.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_49.ReadOnly = True
            ''交付金
            V_50.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_50.ReadOnly = True
            ''交付率
            V_62A.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_62A.ReadOnly = True
            ''交付率
            V_63A.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_63A.ReadOnly = True

            V_64A.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_64A.ReadOnly = True

            V_65A.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_65A.ReadOnly = True
            ''療養費給付額（7割）
            V_301.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_301.ReadOnly = True
            ''高額療養費給付（10割現物給付あり）合計

            V_302.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_302.ReadOnly = True
            ''高額療養費給付（10割現物給付あり）家族

            V_303.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_303.ReadOnly = True
            ''高額療養費給付（世帯.多数回該当）

            V_305.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_305.ReadOnly = True

            ''一部負担還付額（現物給付あり）

            V_58.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_58.ReadOnly = True
            ''高額介護合算療養費

            V_59.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_59.ReadOnly = True
            ''特定疾病食事標準負担

            V_60.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_60.ReadOnly = True

            V_61.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_61.ReadOnly = True

            V_69.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_69.ReadOnly = True

            V_70.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_70.ReadOnly = True

            V_71.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_71.ReadOnly = True
            ''保険者納付金

            V_72.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_72.ReadOnly = True

            V_91.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_91.ReadOnly = True
            'V_91 (再掲）うち訪問看護療養費       
            V_92.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_92.ReadOnly = True
            'V_92 高額療養費給付（7割・合計）　　
            V_93.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_93.ReadOnly = True
            'V_93 高額療養費給付（7割・家族）　　
            V_94.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_94.ReadOnly = True
            'V_94 　高額療養費給付（世帯多数回）
        End If
        ' May block for a year of gﾈﾝﾄﾞ earlier than the month's year; it locks a different set of
        ' boxes from the dd block.
        If ee = 1 Then
            ''入院時食事療養費（一般所得者）
            V_12.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_12.ReadOnly = True

            V_23.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_23.ReadOnly = True

            V_34.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_34.ReadOnly = True
            'V_34 高額療養費（年度中の確定額）
            V_45.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_45.ReadOnly = True
            '療養費給付 　自立支援
            V_61A.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_61A.ReadOnly = True
            '(再掲)療養費給付（現物給付あり）
            V_300.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_300.ReadOnly = True
            ''一部負担還付（食事療養標準負担額）

            V_56.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_56.ReadOnly = True
            ''支給額

            V_67.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_67.ReadOnly = True
            ''療養費給付（8割）

            V_89.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_89.ReadOnly = True
        End If
        ' Applies for 区分 2, 3 or 5 regardless of month. It overlaps the dd block (V_58 to V_72)
        ' and the ee block (V_56, V_67), and setting the same box twice changes nothing.
        If gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5 Then
            ''一部負担還付

            V_56.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_56.ReadOnly = True

            V_58.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_58.ReadOnly = True
            ''高額介護合算療養費

            V_59.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_59.ReadOnly = True
            ''特定疾病食事標準負担

            V_60.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_60.ReadOnly = True
            ''療養費給付

            V_61.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_61.ReadOnly = True

            V_67.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_67.ReadOnly = True

            V_69.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_69.ReadOnly = True
            ''支給額
            V_70.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_70.ReadOnly = True
            ''療養費給付
            V_71.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_71.ReadOnly = True

            V_72.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_72.ReadOnly = True

        End If

    End Sub
End Class
End Namespace
