Namespace KLTAN13
Partial Public Class 別V画面11
    Inherits System.Web.UI.Page


    '変数定義

    '----------------------------------------------------------------------
    'SQL文の生成２
    '　機能：SQL文の生成処理
    '　引数：なし
    '　戻値：SQL文
    '　備考：
    '----------------------------------------------------------------------
    Private Function Sql_Update_Set_01() As String
        'SET文のセット
        Dim sUpdate As String = "UPDATE 別表V SET "
        'V900('(診療月(上2桁)
        sUpdate = sUpdate & " V_900 =  " & Decimal.Parse(診療月.Text).ToString
        ' Every numeric column is built the same way: Decimal.Parse on the text box, then
        ' ToString, written without quotes. A blank or non-numeric box throws FormatException
        ' here, and no SQL string is returned. Each later column starts with a comma, so V_900
        ' must remain the first SET item.
        sUpdate = sUpdate & ",V_1 =  " & Decimal.Parse(V_1.Text).ToString
        sUpdate = sUpdate & ",V_3 =  " & Decimal.Parse(V_3.Text).ToString
        sUpdate = sUpdate & ",V_4 =  " & Decimal.Parse(V_4.Text).ToString
        sUpdate = sUpdate & ",V_5 =  " & Decimal.Parse(V_5.Text).ToString
        sUpdate = sUpdate & ",V_111 =  " & Decimal.Parse(V_111.Text).ToString
        sUpdate = sUpdate & ",V_6 =  " & Decimal.Parse(V_6.Text).ToString
        sUpdate = sUpdate & ",V_12 =  " & Decimal.Parse(V_12.Text).ToString
        sUpdate = sUpdate & ",V_14 =  " & Decimal.Parse(V_14.Text).ToString
        sUpdate = sUpdate & ",V_15 =  " & Decimal.Parse(V_15.Text).ToString
        sUpdate = sUpdate & ",V_16 =  " & Decimal.Parse(V_16.Text).ToString
        sUpdate = sUpdate & ",V_113 =  " & Decimal.Parse(V_113.Text).ToString
        sUpdate = sUpdate & ",V_17 =  " & Decimal.Parse(V_17.Text).ToString
        'V16～V20 非表示項目のため、データセットせず。
        sUpdate = sUpdate & ",V_23 =  " & Decimal.Parse(V_23.Text).ToString
        sUpdate = sUpdate & ",V_25 =  " & Decimal.Parse(V_25.Text).ToString
        sUpdate = sUpdate & ",V_26 =  " & Decimal.Parse(V_26.Text).ToString
        sUpdate = sUpdate & ",V_27 =  " & Decimal.Parse(V_27.Text).ToString
        sUpdate = sUpdate & ",V_115 =  " & Decimal.Parse(V_115.Text).ToString
        sUpdate = sUpdate & ",V_28 =  " & Decimal.Parse(V_28.Text).ToString
        'V29～V31 非表示項目のため、データセットせず。
        sUpdate = sUpdate & ",V_34 =  " & Decimal.Parse(V_34.Text).ToString
        sUpdate = sUpdate & ",V_36 =  " & Decimal.Parse(V_36.Text).ToString
        sUpdate = sUpdate & ",V_37 =  " & Decimal.Parse(V_37.Text).ToString
        sUpdate = sUpdate & ",V_38 =  " & Decimal.Parse(V_38.Text).ToString
        sUpdate = sUpdate & ",V_117 =  " & Decimal.Parse(V_117.Text).ToString
        sUpdate = sUpdate & ",V_39 =  " & Decimal.Parse(V_39.Text).ToString
        sUpdate = sUpdate & ",V_45 =  " & Decimal.Parse(V_45.Text).ToString
        sUpdate = sUpdate & ",V_47 =  " & Decimal.Parse(V_47.Text).ToString
        sUpdate = sUpdate & ",V_48 =  " & Decimal.Parse(V_48.Text).ToString
        sUpdate = sUpdate & ",V_49 =  " & Decimal.Parse(V_49.Text).ToString
        sUpdate = sUpdate & ",V_119 =  " & Decimal.Parse(V_119.Text).ToString
        sUpdate = sUpdate & ",V_50 =  " & Decimal.Parse(V_50.Text).ToString
        'V51～V54 非表示項目のため、データセットせず。
        sUpdate = sUpdate & ",V_300 =  " & Decimal.Parse(V_300.Text).ToString
        sUpdate = sUpdate & ",V_301 =  " & Decimal.Parse(V_301.Text).ToString
        sUpdate = sUpdate & ",V_302 =  " & Decimal.Parse(V_302.Text).ToString
        sUpdate = sUpdate & ",V_303 =  " & Decimal.Parse(V_303.Text).ToString
        sUpdate = sUpdate & ",V_304 =  " & Decimal.Parse(V_304.Text).ToString
        sUpdate = sUpdate & ",V_305 =  " & Decimal.Parse(V_305.Text).ToString
        sUpdate = sUpdate & ",V_56 =  " & Decimal.Parse(V_56.Text).ToString
        sUpdate = sUpdate & ",V_58 =  " & Decimal.Parse(V_58.Text).ToString
        sUpdate = sUpdate & ",V_59 =  " & Decimal.Parse(V_59.Text).ToString
        sUpdate = sUpdate & ",V_60 =  " & Decimal.Parse(V_60.Text).ToString
        sUpdate = sUpdate & ",V_121 =  " & Decimal.Parse(V_121.Text).ToString
        sUpdate = sUpdate & ",V_61 =  " & Decimal.Parse(V_61.Text).ToString
        sUpdate = sUpdate & ",V_67 =  " & Decimal.Parse(V_67.Text).ToString
        sUpdate = sUpdate & ",V_69 =  " & Decimal.Parse(V_69.Text).ToString
        sUpdate = sUpdate & ",V_70 =  " & Decimal.Parse(V_70.Text).ToString
        sUpdate = sUpdate & ",V_71 =  " & Decimal.Parse(V_71.Text).ToString
        sUpdate = sUpdate & ",V_123 =  " & Decimal.Parse(V_123.Text).ToString
        sUpdate = sUpdate & ",V_72 =  " & Decimal.Parse(V_72.Text).ToString
        'V86～V88 非表示項目のため、データセットせず。
        sUpdate = sUpdate & ",V_51A =  " & Decimal.Parse(V_51A.Text).ToString
        sUpdate = sUpdate & ",V_52A =  " & Decimal.Parse(V_52A.Text).ToString
        sUpdate = sUpdate & ",V_53A =  " & Decimal.Parse(V_53A.Text).ToString
        sUpdate = sUpdate & ",V_54A =  " & Decimal.Parse(V_54A.Text).ToString
        sUpdate = sUpdate & ",V_55A =  " & Decimal.Parse(V_55A.Text).ToString
        sUpdate = sUpdate & ",V_56A =  " & Decimal.Parse(V_56A.Text).ToString
        sUpdate = sUpdate & ",V_57A =  " & Decimal.Parse(V_57A.Text).ToString
        sUpdate = sUpdate & ",V_58A =  " & Decimal.Parse(V_58A.Text).ToString
        sUpdate = sUpdate & ",V_59A =  " & Decimal.Parse(V_59A.Text).ToString
        sUpdate = sUpdate & ",V_60A =  " & Decimal.Parse(V_60A.Text).ToString
        sUpdate = sUpdate & ",V_89 =  " & Decimal.Parse(V_89.Text).ToString
        sUpdate = sUpdate & ",V_91 =  " & Decimal.Parse(V_91.Text).ToString
        sUpdate = sUpdate & ",V_92 =  " & Decimal.Parse(V_92.Text).ToString
        sUpdate = sUpdate & ",V_93 =  " & Decimal.Parse(V_93.Text).ToString
        sUpdate = sUpdate & ",V_127 =  " & Decimal.Parse(V_127.Text).ToString
        sUpdate = sUpdate & ",V_94 =  " & Decimal.Parse(V_94.Text).ToString
        sUpdate = sUpdate & ",V_91A =  " & Decimal.Parse(V_91A.Text).ToString
        sUpdate = sUpdate & ",V_92A =  " & Decimal.Parse(V_92A.Text).ToString
        sUpdate = sUpdate & ",V_93A =  " & Decimal.Parse(V_93A.Text).ToString
        sUpdate = sUpdate & ",V_94A =  " & Decimal.Parse(V_94A.Text).ToString
        sUpdate = sUpdate & ",V_95A =  " & Decimal.Parse(V_95A.Text).ToString
        sUpdate = sUpdate & ",V_96A =  " & Decimal.Parse(V_96A.Text).ToString
        ' The three text columns differ from the numeric ones. They are wrapped in single quotes
        ' and passed through cm.SanitizeSQL before being joined in, instead of being parsed as
        ' Decimal.
        sUpdate = sUpdate & ",V_901 = '" & cm.SanitizeSQL(V_901.Text) & "'"
        sUpdate = sUpdate & ",V_902 = '" & cm.SanitizeSQL(V_902.Text) & "'"
        sUpdate = sUpdate & ",V_903 = '" & cm.SanitizeSQL(V_903.Text) & "'"
        '年度内レセプト枚数数（E欄）
        sUpdate = sUpdate & ",V_97A =  " & Decimal.Parse(V_97A.Text).ToString
        '年度内調整判断件数（E欄）
        sUpdate = sUpdate & ",V_98A =  " & Decimal.Parse(V_98A.Text).ToString
        '更新チェックをセット
        sUpdate = sUpdate & ",UPDCHK = '" & gupdchk(0) & "'"
        'WHERE文
        sUpdate = sUpdate & "  where  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " = TCD and  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " = HCD and   '" & gﾈﾝｹﾞﾂ & "' = TUKI  and   '" & gﾈﾝﾄﾞ & "' = NENDO  and  区分 =  " & gikbn1 & " And DIV = " & gdiv
        ' The SET part writes gupdchk(0) into UPDCHK, but the row matches only while its stored
        ' UPDCHK still equals gupdchk(1). If the row's UPDCHK changed after the screen loaded, the
        ' statement matches no row. TCD, HCD, 区分 and DIV are compared unquoted, while TUKI and
        ' NENDO are quoted.
        sUpdate = sUpdate & " AND UPDCHK = '" & gupdchk(1) & "';"
        ' The result is returned by assigning to the function name, so the finished string is the
        ' value the caller gets.
        Sql_Update_Set_01 = sUpdate
    End Function

    '----------------------------------------------------------------------
    '登録ボタンを押下
    '　機能：データベースの更新処理
    '　引数：なし
    '　戻値：なし
    '　備考：
    '----------------------------------------------------------------------
    Protected Sub 登録ボタン_Click(sender As Object, e As System.EventArgs) Handles 登録ボタン.Click
        ' odb is created before the Try so that both the Catch (rollback) and the Finally
        ' (disconnect) can use it.
        Dim odb As New OdbcDbIf
        ' Declaring wupdchk(8) gives nine elements, 0 to 8, which matches the count of 9 that both
        ' Array.Copy calls use.
        Dim wupdchk(8) As String
        ' mn holds this method's name. It is written into the error log and used as the alert
        ' title.
        Dim mn As String = System.Reflection.MethodBase.GetCurrentMethod.Name

        '入力チェック
        If Gamen_Check() = False Then

            '項目チェックエラーの場合（復帰しない）

        Else
            'チェックＯＫの場合（項目チェックＯＫ）

            '２重登録チェック用のデータを取得
            Array.Copy(gupdchk, wupdchk, 9)
            ' gupdchk was copied into wupdchk just above. The Catch uses that copy to put gupdchk
            ' back if anything in the transaction fails.
            Try
                ' One connection and one transaction cover Data_Update, 別V更新11 and Data_Set. They
                ' are committed together or rolled back together.
                odb.Connect("kokuho")
                odb.BeginTransaction()

                'データの更新
                Data_Update(odb)

                ' ClsKousing receives the same odb, so its update runs inside this open
                ' transaction. The four key values must be set before 別V更新11 is called with
                ' gikbn1.
                Dim gClsKousing As New ClsKousing(odb)
                gClsKousing.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
                gClsKousing.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
                gClsKousing.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
                gClsKousing.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
                gClsKousing.別V更新11(gikbn1)

                ' Data_Set runs after both updates and before the commit, on the same connection.
                Data_Set(odb)

                ' The commit is reached only when all three calls above finished without an
                ' exception.
                odb.CommitTransaction()
                '更新処理ＯＫ後の処理
                '20140917
                戻るボタン.OnClientClick = ""

                ' The line above clears 戻るボタン.OnClientClick. 戻るボタン_Click treats that empty value
                ' as proof of a successful save and takes the logging path instead of the cancel
                ' cleanup. JMsgBox only registers an alert script, which the browser shows once
                ' this response loads.
                JMsgBox("データ登録", "入力したデータを登録しました。")
                戻るボタン.Focus()

            Catch ex As Exception
                '２重登録チェックデータを復元
                Array.Copy(wupdchk, gupdchk, 9)
                ' After gupdchk is restored from the snapshot, element 0 is blanked. The array is
                ' then stored back into Session("UpdChk").
                gupdchk(0) = String.Empty
                Session("UpdChk") = gupdchk

                ' The rollback undoes whatever Data_Update, 別V更新11 or Data_Set had already
                ' written.
                odb.RollbackTransaction()

                'エラーログ出力
                Dim ipAddress As String = System.Web.HttpContext.Current.Request.UserHostAddress
                ' The log entry is built from cm.ErrorLogMessageFormat with these fields: client
                ' IP, browser name plus version, user id, screen name, method name, exception
                ' source and exception message.
                Dim brawsInfo As String = Request.Browser.Browser + Request.Browser.Version
                cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, ipAddress, brawsInfo, guserid, "別V画面11", mn, ex.Source, ex.Message))

                ' Exit Sub ends the handler, but the Finally block still runs, so the connection
                ' is closed on the error path too.
                JMsgBox(mn, ex.Message)
                Exit Sub
            Finally
                '例外発生の有無に関わらず実行される
                odb.Disconnect()
            End Try

        End If

    End Sub

    '----------------------------------------------------------------------
    '戻るボタンを押下
    '　機能：
    '　引数：なし
    '　戻値：なし
    '　備考：
    '----------------------------------------------------------------------
    Protected Sub 戻るボタン_Click(sender As Object, e As EventArgs) Handles 戻るボタン.Click
        '20140903
        Dim gyoumu As String = "入力処理"
        ' intDiv selects the DIV value used in the 東単有無表 lookup, and gmn selects which flag column
        ' is read.
        Dim intDiv As Integer = 0
        Dim gmn As String = ""
        ' This is the "previous year" case. The month of gﾈﾝｹﾞﾂ must be 04 or 05, and the first
        ' four characters of gﾈﾝﾄﾞ must differ from those of gﾈﾝｹﾞﾂ. For example, month 05 with
        ' differing leading characters gives FLG01 and （前年）. Month 06 always gives FLG02.
        If (gﾈﾝｹﾞﾂ.ToString("MM") = "04" Or gﾈﾝｹﾞﾂ.ToString("MM") = "05") And Left(gﾈﾝﾄﾞ, 4) <> Left(gﾈﾝｹﾞﾂ, 4) Then
            gyoumu = gyoumu & "　別表Ｖ表（前年）"
            gmn = "FLG01"
        Else
            gyoumu = gyoumu & "　別表Ｖ表"
            gmn = "FLG02"
        End If

        ' gikbn1 values 0 to 5 map to DIV 20 to 25, that is 20 + gikbn1, so 3 gives 23. Any other
        ' value adds no suffix and leaves intDiv at 0.
        Select Case gikbn1
            Case 0
                gyoumu = gyoumu & "（全体）"
                intDiv = 20
            Case 1
                gyoumu = gyoumu & "（一般分）"
                intDiv = 21
            Case 2
                gyoumu = gyoumu & "（70一般）"
                intDiv = 22
            Case 3
                gyoumu = gyoumu & "（70現役）"
                intDiv = 23
            Case 4
                gyoumu = gyoumu & "（未就学）"
                intDiv = 24
            Case 5
                gyoumu = gyoumu & "（前高齢）"
                intDiv = 25
        End Select

        '20140917
        If 戻るボタン.OnClientClick = "" Then
            'TANココからへ
            Dim obj As New TanClass
            ' The empty OnClientClick path runs after a successful registration. It calls TTS画
            ' with the prefecture number, insurer number, month and 0, then writes a change log
            ' entry.
            obj.TTS画(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, 0)
            '更新があった場合のみデータ変更ログ出力
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報", gyoumu, "")
        Else
            'キャンセルの場合
            Dim ODBIF As New OdbcDbIf, strSQL As String
            ' The cancel path builds a delete for the rows with DIV = 0 that match this year,
            ' month, TCD, HCD and 区分. The statement runs only if the check below passes.
            strSQL = "Delete From 別表V Where NENDO ='" & gﾈﾝﾄﾞ & "' And TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = 0 And 区分 = " & gikbn1 & ";"
            ' The delete runs only when cm.Refer2 returns 0. That call reads column gmn of 東単有無表,
            ' filtered by month, TCD, HCD and DIV = intDiv.
            If cm.Refer2("東単有無表", gmn,
                                         "TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & intDiv, "") = 0 Then
                '別表Ｖ表が、１度も更新せずにキャンセルされた場合、別表Vに他帳票で作成されたデータを削除する予防処理
                Try
                    ODBIF.Connect("kokuho")
                    ' Finally both disconnects and disposes ODBIF. There is no Catch, so an error
                    ' from ExecuteSql5 still leaves this handler.
                    ODBIF.ExecuteSql5(strSQL, -1)
                Finally
                    ODBIF.Disconnect()
                    ODBIF.Dispose()
                End Try
            End If
            ' The cancellation is logged whether or not the delete ran.
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報", gyoumu & "（キャンセル）", "")

        End If

        ' The handler returns to gmenu when it is set, and to TGMENU.aspx otherwise.
        If gmenu = "" Then
            Response.Redirect("TGMENU.aspx")
        Else
            Response.Redirect(gmenu)
        End If

    End Sub

    '----------------------------------------------------------------------
    '印刷画面用
    '　機能：
    '　引数：なし
    '　戻値：なし
    '　備考：
    '----------------------------------------------------------------------
    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")
        ' A random suffix gives each call its own script key, because a startup script registered
        ' under an existing type and key is ignored. Next(99999) returns 0 to 99998, so 42 becomes
        ' "Key00042".
        Dim rndMsg As System.Random = New System.Random()
        Dim WinMsg As Integer = rndMsg.Next(99999)
        ' pTitle is passed as the window name to window.open. Opening again with the same name
        ' reuses that existing browser window.
        ClientScript.RegisterStartupScript(Me.GetType(), "Key" + WinMsg.ToString("00000"), "<script type='text/javascript'>window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>")
    End Sub

    '----------------------------------------------------------------------
    'エラーメッセージ画面用
    '　機能：
    '　引数：なし
    '　戻値：なし
    '　備考：
    '----------------------------------------------------------------------
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        ' CR, LF and both quote characters are stripped from pMsg2 so it fits inside the
        ' single-quoted JavaScript literal on one line. For example, "Can't open" followed by CR
        ' LF becomes "Cant open". pMsg1 is not altered.
        pMsg2 = pMsg2.Replace(vbCr, "")
        pMsg2 = pMsg2.Replace(vbLf, "")
        pMsg2 = pMsg2.Replace("'", "")
        pMsg2 = pMsg2.Replace("""", "")

        ' The key "Mess1" is fixed, and only the first script block registered under a given type
        ' and key is emitted. A second JMsgBox call in the same request therefore adds nothing.
        ' The \n is written literally into the script, so the alert shows the title and the
        ' message on separate lines.
        ClientScript.RegisterClientScriptBlock(Me.GetType(), "Mess1", "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>")
    End Sub
End Class

End Namespace
