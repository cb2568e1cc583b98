' Saves the figures typed on this screen into table CC_01 over ODBC, then closes the screen. The
' register button checks the screen and saves a snapshot of gupdchk. It then runs Data_Update, the
' ClsKousing recalculations and Data_Set on one connection inside one transaction. On failure it
' restores that snapshot into the session, rolls back, logs and shows an alert. The back button
' builds a log label from gdiv and gikbn1, then redirects to a menu. It reads 戻るボタン.OnClientClick,
' which the register handler clears after a commit, to choose between calling TanC.TTS画 and
' deleting the entered CC_01 row.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class C_01画面2
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' データ更新用SET句
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Sql_Update_Set_01() As String
        ' Despite its summary, returns a complete UPDATE statement with WHERE clause and closing
        ' semicolon, ready to execute.
        Dim SQL As String = Nothing
        SQL = "UPDATE " &
                "CC_01 SET "

        ' Columns come in groups of ten. In each group, x1 and x2 are parsed as entered, x3, x9,
        ' x8, x4, x5 and x6 pass through cm.Round(value, 0, 1) first, and x0 is quoted text.
        ' Decimal.Parse accepts group separators and keeps scale, so "1,234" becomes 1234 and
        ' "12.50" stays 12.50. Any blank or non-numeric box makes CDec or Decimal.Parse throw, so
        ' no SQL is returned.
        SQL = SQL & " CC_011 =  " & Decimal.Parse(CC_011.Text).ToString
        SQL = SQL & ",CC_012 =  " & Decimal.Parse(CC_012.Text).ToString
        ' The value from cm.Round is parsed again with Decimal.Parse before being written as plain
        ' digits into the SQL text.
        SQL = SQL & ",CC_013 =  " & Decimal.Parse(cm.Round(CDec(CC_013.Text), 0, 1)).ToString
        SQL = SQL & ",CC_019 =  " & Decimal.Parse(cm.Round(CDec(CC_019.Text), 0, 1)).ToString
        SQL = SQL & ",CC_018 =  " & Decimal.Parse(cm.Round(CDec(CC_018.Text), 0, 1)).ToString
        SQL = SQL & ",CC_014 =  " & Decimal.Parse(cm.Round(CDec(CC_014.Text), 0, 1)).ToString
        SQL = SQL & ",CC_015 =  " & Decimal.Parse(cm.Round(CDec(CC_015.Text), 0, 1)).ToString
        SQL = SQL & ",CC_016 =  " & Decimal.Parse(cm.Round(CDec(CC_016.Text), 0, 1)).ToString
        ' Text columns go through cm.SanitizeSQL and are wrapped in single quotes, unlike the
        ' numeric columns.
        SQL = SQL & ",CC_020 = '" & cm.SanitizeSQL(CC_020.Text) & "'"
        SQL = SQL & ",CC_021 =  " & Decimal.Parse(CC_021.Text).ToString
        SQL = SQL & ",CC_022 =  " & Decimal.Parse(CC_022.Text).ToString
        SQL = SQL & ",CC_023 =  " & Decimal.Parse(cm.Round(CDec(CC_023.Text), 0, 1)).ToString
        SQL = SQL & ",CC_029 =  " & Decimal.Parse(cm.Round(CDec(CC_029.Text), 0, 1)).ToString
        SQL = SQL & ",CC_028 =  " & Decimal.Parse(cm.Round(CDec(CC_028.Text), 0, 1)).ToString
        SQL = SQL & ",CC_024 =  " & Decimal.Parse(cm.Round(CDec(CC_024.Text), 0, 1)).ToString
        SQL = SQL & ",CC_025 =  " & Decimal.Parse(cm.Round(CDec(CC_025.Text), 0, 1)).ToString
        SQL = SQL & ",CC_026 =  " & Decimal.Parse(cm.Round(CDec(CC_026.Text), 0, 1)).ToString
        SQL = SQL & ",CC_030 = '" & cm.SanitizeSQL(CC_030.Text) & "'"
        SQL = SQL & ",CC_031 =  " & Decimal.Parse(CC_031.Text).ToString
        SQL = SQL & ",CC_032 =  " & Decimal.Parse(CC_032.Text).ToString
        SQL = SQL & ",CC_033 =  " & Decimal.Parse(cm.Round(CDec(CC_033.Text), 0, 1)).ToString
        SQL = SQL & ",CC_039 =  " & Decimal.Parse(cm.Round(CDec(CC_039.Text), 0, 1)).ToString
        SQL = SQL & ",CC_038 =  " & Decimal.Parse(cm.Round(CDec(CC_038.Text), 0, 1)).ToString
        SQL = SQL & ",CC_034 =  " & Decimal.Parse(cm.Round(CDec(CC_034.Text), 0, 1)).ToString
        SQL = SQL & ",CC_035 =  " & Decimal.Parse(cm.Round(CDec(CC_035.Text), 0, 1)).ToString
        SQL = SQL & ",CC_036 =  " & Decimal.Parse(cm.Round(CDec(CC_036.Text), 0, 1)).ToString
        SQL = SQL & ",CC_040 = '" & cm.SanitizeSQL(CC_040.Text) & "'"
        SQL = SQL & ",CC_041 =  " & Decimal.Parse(CC_041.Text).ToString
        SQL = SQL & ",CC_042 =  " & Decimal.Parse(CC_042.Text).ToString
        SQL = SQL & ",CC_043 =  " & Decimal.Parse(cm.Round(CDec(CC_043.Text), 0, 1)).ToString
        SQL = SQL & ",CC_049 =  " & Decimal.Parse(cm.Round(CDec(CC_049.Text), 0, 1)).ToString
        SQL = SQL & ",CC_048 =  " & Decimal.Parse(cm.Round(CDec(CC_048.Text), 0, 1)).ToString
        SQL = SQL & ",CC_044 =  " & Decimal.Parse(cm.Round(CDec(CC_044.Text), 0, 1)).ToString
        SQL = SQL & ",CC_045 =  " & Decimal.Parse(cm.Round(CDec(CC_045.Text), 0, 1)).ToString
        SQL = SQL & ",CC_046 =  " & Decimal.Parse(cm.Round(CDec(CC_046.Text), 0, 1)).ToString
        SQL = SQL & ",CC_050 = '" & cm.SanitizeSQL(CC_050.Text) & "'"
        SQL = SQL & ",CC_051 =  " & Decimal.Parse(CC_051.Text).ToString
        SQL = SQL & ",CC_052 =  " & Decimal.Parse(CC_052.Text).ToString
        SQL = SQL & ",CC_053 =  " & Decimal.Parse(cm.Round(CDec(CC_053.Text), 0, 1)).ToString
        SQL = SQL & ",CC_059 =  " & Decimal.Parse(cm.Round(CDec(CC_059.Text), 0, 1)).ToString
        SQL = SQL & ",CC_058 =  " & Decimal.Parse(cm.Round(CDec(CC_058.Text), 0, 1)).ToString
        SQL = SQL & ",CC_054 =  " & Decimal.Parse(cm.Round(CDec(CC_054.Text), 0, 1)).ToString
        SQL = SQL & ",CC_055 =  " & Decimal.Parse(cm.Round(CDec(CC_055.Text), 0, 1)).ToString
        SQL = SQL & ",CC_056 =  " & Decimal.Parse(cm.Round(CDec(CC_056.Text), 0, 1)).ToString
        SQL = SQL & ",CC_060 = '" & cm.SanitizeSQL(CC_060.Text) & "'"
        SQL = SQL & ",CC_061 =  " & Decimal.Parse(CC_061.Text).ToString
        SQL = SQL & ",CC_062 =  " & Decimal.Parse(CC_062.Text).ToString
        SQL = SQL & ",CC_063 =  " & Decimal.Parse(cm.Round(CDec(CC_063.Text), 0, 1)).ToString
        SQL = SQL & ",CC_069 =  " & Decimal.Parse(cm.Round(CDec(CC_069.Text), 0, 1)).ToString
        SQL = SQL & ",CC_068 =  " & Decimal.Parse(cm.Round(CDec(CC_068.Text), 0, 1)).ToString
        SQL = SQL & ",CC_064 =  " & Decimal.Parse(cm.Round(CDec(CC_064.Text), 0, 1)).ToString
        SQL = SQL & ",CC_065 =  " & Decimal.Parse(cm.Round(CDec(CC_065.Text), 0, 1)).ToString
        SQL = SQL & ",CC_066 =  " & Decimal.Parse(cm.Round(CDec(CC_066.Text), 0, 1)).ToString
        SQL = SQL & ",CC_070 = '" & cm.SanitizeSQL(CC_070.Text) & "'"
        SQL = SQL & ",CC_071 =  " & Decimal.Parse(CC_071.Text).ToString
        SQL = SQL & ",CC_072 =  " & Decimal.Parse(CC_072.Text).ToString
        SQL = SQL & ",CC_073 =  " & Decimal.Parse(cm.Round(CDec(CC_073.Text), 0, 1)).ToString
        SQL = SQL & ",CC_079 =  " & Decimal.Parse(cm.Round(CDec(CC_079.Text), 0, 1)).ToString
        SQL = SQL & ",CC_078 =  " & Decimal.Parse(cm.Round(CDec(CC_078.Text), 0, 1)).ToString
        SQL = SQL & ",CC_074 =  " & Decimal.Parse(cm.Round(CDec(CC_074.Text), 0, 1)).ToString
        SQL = SQL & ",CC_075 =  " & Decimal.Parse(cm.Round(CDec(CC_075.Text), 0, 1)).ToString
        SQL = SQL & ",CC_076 =  " & Decimal.Parse(cm.Round(CDec(CC_076.Text), 0, 1)).ToString
        SQL = SQL & ",CC_080 = '" & cm.SanitizeSQL(CC_080.Text) & "'"
        SQL = SQL & ",CC_081 =  " & Decimal.Parse(CC_081.Text).ToString
        SQL = SQL & ",CC_082 =  " & Decimal.Parse(CC_082.Text).ToString
        SQL = SQL & ",CC_083 =  " & Decimal.Parse(cm.Round(CDec(CC_083.Text), 0, 1)).ToString
        SQL = SQL & ",CC_089 =  " & Decimal.Parse(cm.Round(CDec(CC_089.Text), 0, 1)).ToString
        SQL = SQL & ",CC_088 =  " & Decimal.Parse(cm.Round(CDec(CC_088.Text), 0, 1)).ToString
        SQL = SQL & ",CC_084 =  " & Decimal.Parse(cm.Round(CDec(CC_084.Text), 0, 1)).ToString
        SQL = SQL & ",CC_085 =  " & Decimal.Parse(cm.Round(CDec(CC_085.Text), 0, 1)).ToString
        SQL = SQL & ",CC_086 =  " & Decimal.Parse(cm.Round(CDec(CC_086.Text), 0, 1)).ToString
        SQL = SQL & ",CC_090 = '" & cm.SanitizeSQL(CC_090.Text) & "'"
        SQL = SQL & ",CC_091 =  " & Decimal.Parse(CC_091.Text).ToString
        SQL = SQL & ",CC_092 =  " & Decimal.Parse(CC_092.Text).ToString
        SQL = SQL & ",CC_093 =  " & Decimal.Parse(cm.Round(CDec(CC_093.Text), 0, 1)).ToString
        SQL = SQL & ",CC_099 =  " & Decimal.Parse(cm.Round(CDec(CC_099.Text), 0, 1)).ToString
        SQL = SQL & ",CC_098 =  " & Decimal.Parse(cm.Round(CDec(CC_098.Text), 0, 1)).ToString
        SQL = SQL & ",CC_094 =  " & Decimal.Parse(cm.Round(CDec(CC_094.Text), 0, 1)).ToString
        SQL = SQL & ",CC_095 =  " & Decimal.Parse(cm.Round(CDec(CC_095.Text), 0, 1)).ToString
        SQL = SQL & ",CC_096 =  " & Decimal.Parse(cm.Round(CDec(CC_096.Text), 0, 1)).ToString
        ' The CC_101 to CC_109 group has no x0 text column, so the statement moves straight on to
        ' UPDCHK.
        SQL = SQL & ",CC_101 =  " & Decimal.Parse(CC_101.Text).ToString
        SQL = SQL & ",CC_102 =  " & Decimal.Parse(CC_102.Text).ToString
        SQL = SQL & ",CC_103 =  " & Decimal.Parse(cm.Round(CDec(CC_103.Text), 0, 1)).ToString
        SQL = SQL & ",CC_109 =  " & Decimal.Parse(cm.Round(CDec(CC_109.Text), 0, 1)).ToString
        SQL = SQL & ",CC_108 =  " & Decimal.Parse(cm.Round(CDec(CC_108.Text), 0, 1)).ToString
        SQL = SQL & ",CC_104 =  " & Decimal.Parse(cm.Round(CDec(CC_104.Text), 0, 1)).ToString
        SQL = SQL & ",CC_105 =  " & Decimal.Parse(cm.Round(CDec(CC_105.Text), 0, 1)).ToString
        SQL = SQL & ",CC_106 =  " & Decimal.Parse(cm.Round(CDec(CC_106.Text), 0, 1)).ToString
        ' UPDCHK receives gupdchk(0), while the WHERE clause below requires the stored UPDCHK to
        ' equal gupdchk(1). If another save has already changed the stored value, the statement
        ' matches no row.
        SQL = SQL & ",UPDCHK = '" & gupdchk(0) & "'"

        ' Row key: TCD, HCD, 区分 and DIV are inserted unquoted as numbers, while TUKI is quoted as
        ' text.
        SQL = SQL & "  where TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString
        SQL = SQL & "  and  HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString
        SQL = SQL & "  and  TUKI =  '" & gﾈﾝｹﾞﾂ & "'"
        SQL = SQL & "  and  区分 =  " & gikbn1 & " And DIV = " & gdiv
        SQL = SQL & " AND UPDCHK = '" & gupdchk(1) & "';"
        Return SQL
    End Function

    ''' <summary>
    ''' 登録ボタンクリック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub 登録ボタン_Click(sender As Object, e As EventArgs) Handles 登録ボタン.Click

        ' Each click opens its own connection. updchk has nine slots, matching the count of nine
        ' used by both Array.Copy calls, so gupdchk must hold at least nine elements.
        Dim Cn As New OdbcDbIf
        Dim updchk(8) As String
        ' The method name serves as both the alert title and the method field of the error log.
        Dim pSTR As String = Reflection.MethodBase.GetCurrentMethod.Name

        '画面チェック
        If Gamen_Check() = False Then Exit Sub

        '更新チェック退避
        Array.Copy(gupdchk, updchk, 9)

        ' Everything up to CommitTransaction shares Cn and its transaction, so a failure in any
        ' step undoes every earlier write.
        Try
            Cn.Connect("kokuho")
            Cn.BeginTransaction()

            ' Data_Update receives the open connection, so its changes are part of this
            ' transaction.
            Call Data_Update(Cn)

            ' ClsKousing works on the same connection and is given the same year, month and number
            ' keys as the page. This keeps its recalculations on the row just saved and inside the
            ' transaction.
            Dim w_obj As New ClsKousing(Cn)
            w_obj.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
            w_obj.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            w_obj.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            w_obj.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            ' C_01更新2(総計10,食事療養費8)
            w_obj.C_01更新2(gikbn1)
            ' Only gikbn1 values 1 to 4 run the three summary steps for gdiv. For example, with
            ' gikbn1 = 5 only C_01更新2 runs, and C_01COPY runs only when gikbn1 = 1.
            If gikbn1 = 1 Or gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 4 Then
                'C_01集計表
                w_obj.C_01集1(gdiv) '対象者数
                'C_01集計表
                w_obj.C_01集2(gdiv) '食事回数・標準負担額
                'C_01集計表
                w_obj.C_01集3(gdiv) '療養の給付等
            End If
            '総計の時はコピーもする
            If gikbn1 = 1 Then w_obj.C_01COPY()

            ' Data_Set runs before the commit on the same connection, so it sees this
            ' transaction's uncommitted changes.
            Call Data_Set(Cn)

            ' After the commit, OnClientClick on the back button is cleared, and 戻るボタン_Click
            ' treats that empty value as a completed save.
            Cn.CommitTransaction()
            戻るボタン.OnClientClick = ""
            ' The alert is only registered as a client script here and shows when the page comes
            ' back to the browser.
            JMsgBox("データ登録", "入力したデータを登録しました。")

            Me.戻るボタン.Focus()
        Catch ex As Exception
            '更新失敗の場合は更新チェックを元に戻す
            Array.Copy(updchk, gupdchk, 9)
            ' gupdchk gets the values saved before the attempt, except that slot 0 is blanked. The
            ' array is then written back to Session("UpdChk").
            gupdchk(0) = String.Empty
            Session("UpdChk") = gupdchk

            ' Rolls back Data_Update and every ClsKousing write made through Cn.
            Cn.RollbackTransaction()
            ' The error log records the client address, the browser name and version, guserid, the
            ' screen name, the method name and the exception's source and message, formatted with
            ' cm.ErrorLogMessageFormat.
            Dim ipAdd As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim brws As String = Request.Browser.Browser & Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, ipAdd, brws, guserid, "C_01画面2", pSTR, ex.Source, ex.Message))
            ' JMsgBox strips line breaks and quotes from ex.Message before embedding it in the
            ' alert.
            JMsgBox(pSTR, ex.Message)
        Finally
            ' Runs on both success and failure, including when Connect itself threw and the catch
            ' block tried to roll back.
            Cn.Disconnect()
        End Try


    End Sub

    ''' <summary>
    ''' 戻るボタンがクリックされました
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub 戻るボタン_Click(sender As Object, e As EventArgs) Handles 戻るボタン.Click
        Dim LOG_SYORI As String = "入力処理"
        Dim LOG_DIV As Integer = 0
        Dim STR_DIV As String = ""

        Select Case gdiv
            Case 1
                LOG_SYORI += "　Ｃ表_医科・入院"
                STR_DIV = "FLG11"
            Case 2
                LOG_SYORI += "　Ｃ表_医科・入院外"
                STR_DIV = "FLG12"
            Case 3
                LOG_SYORI += "　Ｃ表_歯科・入院"
                STR_DIV = "FLG13"
            Case 4
                LOG_SYORI += "　Ｃ表_歯科・入院外"
                STR_DIV = "FLG14"
            Case 5
                LOG_SYORI += "　Ｃ表_調剤"
                STR_DIV = "FLG15"
            Case 6
                LOG_SYORI += "　Ｃ表_訪問看護"
                STR_DIV = "FLG16"
            Case 7
                LOG_SYORI += "　Ｃ表_医科・食事療養費"
                STR_DIV = "FLG17"
            Case 8
                LOG_SYORI += "　Ｃ表_歯科・食事療養費"
                STR_DIV = "FLG18"
        End Select
        ' LOG_DIV is also used as the DIV value in the 東単有無表 lookup below, not only for logging.
        Select Case gikbn1
            Case 0
                LOG_SYORI += "（全体）"
                LOG_DIV = 20
            Case 1
                LOG_SYORI += "（一般分）"
                LOG_DIV = 21
            Case 2
                LOG_SYORI += "（70一般）"
                LOG_DIV = 22
            Case 3
                LOG_SYORI += "（70現役）"
                LOG_DIV = 23
            Case 4
                LOG_SYORI += "（未就学）"
                LOG_DIV = 24
            Case 5
                LOG_SYORI += "（前高齢）"
                LOG_DIV = 25
        End Select
        ' An empty value means the register handler committed in this page's lifetime, so the
        ' entered data is kept and logged as a normal entry.
        If 戻るボタン.OnClientClick = "" Then
            Dim TanC As New TanClass
            ' Passes the TCD, HCD and month keys with a final argument of 0.
            Call TanC.TTS画(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, 0)
            Call cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, Me.HNM.Text, "地単月報", LOG_SYORI, "")
        Else
            ' Cancel path: the row for these keys may be removed before leaving.
            Dim Cn As New OdbcDbIf
            Dim DelSQL As String
            ' Uses the same key columns as the UPDATE but no UPDCHK condition, so it removes the
            ' row whatever its UPDCHK value.
            DelSQL = "Delete From " &
                            "CC_01 " &
                        "Where " &
                            "TUKI ='" & gﾈﾝｹﾞﾂ & "' And " &
                            "TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And " &
                            "HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And " &
                            "DIV = " & gdiv & " And " &
                            "区分 = " & gikbn1 & ";"

            ' Reads column STR_DIV of 東単有無表 for this month, TCD, HCD and DIV = LOG_DIV, and
            ' deletes only when cm.Refer2 returns 0.
            If cm.Refer2("東単有無表", STR_DIV, "TUKI ='" & gﾈﾝｹﾞﾂ & "' And " &
                            "TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And " &
                            "HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And " &
                            "DIV = " & LOG_DIV, "") = 0 Then
                ' There is no Catch, so a failed delete still disconnects, but the exception then
                ' leaves the handler before the log entry and redirect.
                Try
                    Cn.Connect("kokuho")
                    Cn.ExecuteSql5(DelSQL)
                Finally
                    Cn.Disconnect()
                    Cn.Dispose()
                End Try
            End If
            ' Logged with "（キャンセル）" appended, whether or not the delete ran.
            Call cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, Me.HNM.Text, "地単月報", LOG_SYORI & "（キャンセル）", "")
        End If
        ' An empty gmenu falls back to TGMENU.aspx. Response.Redirect ends the current response by
        ' default.
        If gmenu = "" Then
            Response.Redirect("TGMENU.aspx")
        Else
            Response.Redirect(gmenu)
        End If
    End Sub

    ''' <summary>
    ''' 印刷画面を表示します
    ''' </summary>
    ''' <param name="pName">印刷画面Aspx名称</param>
    ''' <param name="pTitle">タブタイトル(省略可)</param>
    ''' <remarks></remarks>
    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")

        ' Next(99999) returns 0 to 99998, formatted to five digits. For example, 42 gives the key
        ' "Key00042", so several windows can be registered in one response unless two draws
        ' collide.
        Dim randomi As New Random()
        Dim skey As Integer
        skey = randomi.Next(99999)

        ' pName and pTitle are placed inside single-quoted JavaScript strings. The window opens at
        ' the top-left corner, 900 by 750, scrollable and resizable.
        ClientScript.RegisterStartupScript(Me.GetType(), "Key" & skey.ToString("00000"), "<script type='text/javascript'>window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>")
    End Sub

    ''' <summary>
    ''' メッセージボックスを表示し、OKされても処理を続行します
    ''' </summary>
    ''' <param name="pMsg1">タイトル</param>
    ''' <param name="pMsg2">メッセージ</param>
    ''' <remarks></remarks>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        ' Removes CR, LF, single quotes and double quotes so the message stays inside the
        ' JavaScript string literal, for example "can't\r\nsave" becomes "cantsave". pMsg1 is not
        ' filtered.
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        ' The fixed key "Mess1" means a second call in the same request is ignored for this page
        ' type. The "\n" becomes a line break between title and message in the alert.
        ClientScript.RegisterClientScriptBlock(Me.GetType(), "Mess1", "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>")
    End Sub

End Class
End Namespace
