' Saves and cancels edits to one row of 別表M年, keyed by prefecture code, insurer code, fiscal year
' and 区分 (gikbn1). The save button validates the screen and snapshots gupdchk. It then runs
' Data_Update and Data_Set in one transaction, and on commit clears 戻るボタン.OnClientClick to mark
' that a save has succeeded. The back button reads that mark: after a save it calls TanClass and
' logs. Otherwise it may delete the row and logs a cancel. In both cases it then redirects.
' Sql_Update_Set_01 builds the UPDATE text, and JMsgBox and Window_Open emit client-side script.
Imports KLTAN13.Constants
Imports System.Math
Imports System.Reflection.MethodBase

Namespace KLTAN13
Partial Public Class 別M画面年2
    Inherits System.Web.UI.Page

    ' ***********************************************************************************
    '　処理概要   :   個別データ更新用ＳＱＬ生成
    '　関 数 名   :   Sql_Update_Set_XX
    '　戻 ﾟ 値   :   ＳＱＬ
    '　Ｐ Ａ Ｒ   :   なし
    '
    ' ***********************************************************************************
    Private Function Sql_Update_Set_01() As String

        ' Builds one UPDATE statement from the page's text boxes. Each numeric box goes through
        ' Decimal.Parse with the current culture, so empty or non-numeric text throws
        ' FormatException before any SQL is returned. A parsed value keeps its scale, so
        ' "1,234.50" becomes 1234.50 in the statement.
        Dim sql As String

        ' ２）更新用ＳＱＬ文を作成
        sql = "UPDATE 別表M年 SET "
        ' Ｍコード
        sql = sql & " M_1 =  " & Decimal.Parse(M_1.Text).ToString
        sql = sql & ",M_2 =  " & Decimal.Parse(M_2.Text).ToString
        sql = sql & ",M_3 =  " & Decimal.Parse(M_3.Text).ToString
        sql = sql & ",M_4 =  " & Decimal.Parse(M_4.Text).ToString
        sql = sql & ",M_5 =  " & Decimal.Parse(M_5.Text).ToString
        sql = sql & ",M_6 =  " & Decimal.Parse(M_6.Text).ToString
        sql = sql & ",M_7 =  " & Decimal.Parse(M_7.Text).ToString
        sql = sql & ",M_8 =  " & Decimal.Parse(M_8.Text).ToString
        sql = sql & ",M_9 =  " & Decimal.Parse(M_9.Text).ToString
        sql = sql & ",M_10 =  " & Decimal.Parse(M_10.Text).ToString
        sql = sql & ",M_11 =  " & Decimal.Parse(M_11.Text).ToString
        sql = sql & ",M_12 =  " & Decimal.Parse(M_12.Text).ToString
        sql = sql & ",M_13 =  " & Decimal.Parse(M_13.Text).ToString
        sql = sql & ",M_14 =  " & Decimal.Parse(M_14.Text).ToString
        sql = sql & ",M_15 =  " & Decimal.Parse(M_15.Text).ToString
        sql = sql & ",M_16 =  " & Decimal.Parse(M_16.Text).ToString
        sql = sql & ",M_17 =  " & Decimal.Parse(M_17.Text).ToString
        sql = sql & ",M_18 =  " & Decimal.Parse(M_18.Text).ToString
        sql = sql & ",M_19 =  " & Decimal.Parse(M_19.Text).ToString
        sql = sql & ",M_20 =  " & Decimal.Parse(M_20.Text).ToString
        sql = sql & ",M_21 =  " & Decimal.Parse(M_21.Text).ToString
        sql = sql & ",M_22 =  " & Decimal.Parse(M_22.Text).ToString
        sql = sql & ",M_23 =  " & Decimal.Parse(M_23.Text).ToString
        sql = sql & ",M_24 =  " & Decimal.Parse(M_24.Text).ToString
        sql = sql & ",M_25 =  " & Decimal.Parse(M_25.Text).ToString
        sql = sql & ",M_26 =  " & Decimal.Parse(M_26.Text).ToString
        sql = sql & ",M_27 =  " & Decimal.Parse(M_27.Text).ToString
        sql = sql & ",M_28 =  " & Decimal.Parse(M_28.Text).ToString
        sql = sql & ",M_29 =  " & Decimal.Parse(M_29.Text).ToString
        sql = sql & ",M_30 =  " & Decimal.Parse(M_30.Text).ToString
        sql = sql & ",M_31 =  " & Decimal.Parse(M_31.Text).ToString
        sql = sql & ",M_32 =  " & Decimal.Parse(M_32.Text).ToString
        sql = sql & ",M_33 =  " & Decimal.Parse(M_33.Text).ToString
        sql = sql & ",M_34 =  " & Decimal.Parse(M_34.Text).ToString
        sql = sql & ",M_35 =  " & Decimal.Parse(M_35.Text).ToString
        sql = sql & ",M_36 =  " & Decimal.Parse(M_36.Text).ToString
        sql = sql & ",M_37 =  " & Decimal.Parse(M_37.Text).ToString
        sql = sql & ",M_38 =  " & Decimal.Parse(M_38.Text).ToString
        sql = sql & ",M_39 =  " & Decimal.Parse(M_39.Text).ToString
        sql = sql & ",M_40 =  " & Decimal.Parse(M_40.Text).ToString
        sql = sql & ",M_41 =  " & Decimal.Parse(M_41.Text).ToString
        sql = sql & ",M_42 =  " & Decimal.Parse(M_42.Text).ToString
        sql = sql & ",M_43 =  " & Decimal.Parse(M_43.Text).ToString
        sql = sql & ",M_44 =  " & Decimal.Parse(M_44.Text).ToString
        sql = sql & ",M_45 =  " & Decimal.Parse(M_45.Text).ToString
        sql = sql & ",M_46 =  " & Decimal.Parse(M_46.Text).ToString
        ' The column list skips from M_46 to M_61, so columns M_47 to M_60 keep their stored
        ' values after this statement.
        sql = sql & ",M_61 =  " & Decimal.Parse(M_61.Text).ToString
        sql = sql & ",M_62 =  " & Decimal.Parse(M_62.Text).ToString
        sql = sql & ",M_63 =  " & Decimal.Parse(M_63.Text).ToString
        sql = sql & ",M_64 =  " & Decimal.Parse(M_64.Text).ToString
        sql = sql & ",M_65 =  " & Decimal.Parse(M_65.Text).ToString
        sql = sql & ",M_66 =  " & Decimal.Parse(M_66.Text).ToString
        sql = sql & ",M_67 =  " & Decimal.Parse(M_67.Text).ToString
        sql = sql & ",M_68 =  " & Decimal.Parse(M_68.Text).ToString
        sql = sql & ",M_69 =  " & Decimal.Parse(M_69.Text).ToString
        sql = sql & ",M_70 =  " & Decimal.Parse(M_70.Text).ToString
        sql = sql & ",M_71 =  " & Decimal.Parse(M_71.Text).ToString
        sql = sql & ",M_72 =  " & Decimal.Parse(M_72.Text).ToString
        sql = sql & ",M_73 =  " & Decimal.Parse(M_73.Text).ToString
        sql = sql & ",M_74 =  " & Decimal.Parse(M_74.Text).ToString
        sql = sql & ",M_75 =  " & Decimal.Parse(M_75.Text).ToString
        sql = sql & ",M_76 =  " & Decimal.Parse(M_76.Text).ToString
        sql = sql & ",M_77 =  " & Decimal.Parse(M_77.Text).ToString
        sql = sql & ",M_78 =  " & Decimal.Parse(M_78.Text).ToString
        sql = sql & ",M_79 =  " & Decimal.Parse(M_79.Text).ToString
        sql = sql & ",M_80 =  " & Decimal.Parse(M_80.Text).ToString
        sql = sql & ",M_81 =  " & Decimal.Parse(M_81.Text).ToString
        sql = sql & ",M_82 =  " & Decimal.Parse(M_82.Text).ToString
        sql = sql & ",M_83 =  " & Decimal.Parse(M_83.Text).ToString
        sql = sql & ",M_84 =  " & Decimal.Parse(M_84.Text).ToString
        sql = sql & ",M_85 =  " & Decimal.Parse(M_85.Text).ToString
        sql = sql & ",M_86 =  " & Decimal.Parse(M_86.Text).ToString
        sql = sql & ",M_87 =  " & Decimal.Parse(M_87.Text).ToString
        sql = sql & ",M_88 =  " & Decimal.Parse(M_88.Text).ToString
        sql = sql & ",M_89 =  " & Decimal.Parse(M_89.Text).ToString
        sql = sql & ",M_90 =  " & Decimal.Parse(M_90.Text).ToString
        sql = sql & ",M_91 =  " & Decimal.Parse(M_91.Text).ToString
        sql = sql & ",M_92 =  " & Decimal.Parse(M_92.Text).ToString
        sql = sql & ",M_93 =  " & Decimal.Parse(M_93.Text).ToString
        sql = sql & ",M_94 =  " & Decimal.Parse(M_94.Text).ToString
        sql = sql & ",M_95 =  " & Decimal.Parse(M_95.Text).ToString
        sql = sql & ",M_96 =  " & Decimal.Parse(M_96.Text).ToString
        sql = sql & ",M_97 =  " & Decimal.Parse(M_97.Text).ToString
        sql = sql & ",M_98 =  " & Decimal.Parse(M_98.Text).ToString
        sql = sql & ",M_99 =  " & Decimal.Parse(M_99.Text).ToString
        sql = sql & ",M_100 =  " & Decimal.Parse(M_100.Text).ToString
        sql = sql & ",M_101 =  " & Decimal.Parse(M_101.Text).ToString
        sql = sql & ",M_102 =  " & Decimal.Parse(M_102.Text).ToString
        sql = sql & ",M_103 =  " & Decimal.Parse(M_103.Text).ToString
        sql = sql & ",M_104 =  " & Decimal.Parse(M_104.Text).ToString
        sql = sql & ",M_105 =  " & Decimal.Parse(M_105.Text).ToString
        sql = sql & ",M_106 =  " & Decimal.Parse(M_106.Text).ToString

        ' The three M_90x columns are written as quoted text, not as parsed numbers, so they
        ' accept any input.
        sql = sql & ",M_901 = '" & cm.SanitizeSQL(M_901.Text) & "'"
        sql = sql & ",M_902 = '" & cm.SanitizeSQL(M_902.Text) & "'"
        sql = sql & ",M_903 = '" & cm.SanitizeSQL(M_903.Text) & "'"

        ' 更新チェック用データ
        sql = sql & ",UPDCHK = '" & gupdchk(0) & "'"

        ' The row is matched on prefecture, insurer, year and section, and also on UPDCHK still equalling
        ' gupdchk(1). If another session has saved since this page read the row, the stored UPDCHK
        ' differs and this statement changes nothing.
        sql = sql & "  where  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " = TCD and  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " = HCD and   '" & gﾈﾝﾄﾞ & "'= NENDO"
        ' 区分 is compared unquoted, so gikbn1 is embedded as a bare number.
        sql = sql & " AND 区分 = " & gikbn1
        sql = sql & " AND UPDCHK = '" & gupdchk(1) & "';"

        ' Only the text is returned; executing it is left to the caller.
        Return sql

    End Function

    '***************************************************************************
    '　処 理 名   :   登録押下処理
    '　関 数 名   :   登録ボタン_Click
    '　処理説明   :   入力データを更新し、画面のデータを再セットする。
    '　補    足   :   なし
    '***************************************************************************
    Protected Sub 登録ボタン_Click(sender As Object, e As EventArgs) Handles 登録ボタン.Click

        Dim odbc As New OdbcDbIf        'データベース操作
        ' Declared with upper bound 8, so it has nine slots, matching the nine elements copied
        ' below; a shorter gupdchk makes Array.Copy throw.
        Dim temp_updchk(8) As String    '更新チェック用テンポラリ
        Dim sFUNCTION_NAME As String = GetCurrentMethod.Name  'エラー時の処理名取得

        ' 画面チェック（登録）
        If Gamen_Check() = False Then Exit Sub

        ' Snapshot of gupdchk taken before any database work, so the catch block can put the
        ' values back if the update fails.
        Array.Copy(gupdchk, temp_updchk, 9)

        Try

            ' Connecting inside the Try means the Finally block still calls Disconnect when the
            ' connection itself fails.
            odbc.Connect("kokuho")
            ' トランザクション開始
            odbc.BeginTransaction()

            '個別データの更新

            Data_Update(odbc)

            'データの再セット(支部一覧)
            Data_Set(odbc)
            ' メッセージ出力
            odbc.CommitTransaction()
            'ポップアップ完了処理(完了フラグ）
            戻るボタン.OnClientClick = ""
            ' Runs only after CommitTransaction, so the success message never appears for a
            ' rolled-back save.
            JMsgBox("データ登録", "入力したデータを登録しました。")

            戻るボタン.Focus()

        Catch ex As Exception

            ' Restores the pre-save values, then blanks gupdchk(0) and writes the array back to
            ' Session "UpdChk", so the next attempt starts from that state.
            Array.Copy(temp_updchk, gupdchk, 9)
            gupdchk(0) = String.Empty
            Session.Item("UpdChk") = gupdchk

            ' Undoes both Data_Update and Data_Set, since both ran inside the one transaction.
            odbc.RollbackTransaction()

            ' エラーログ出力
            Dim userHostAddr As String
            Dim broseInfo As String
            ' UserHostAddress：リクエスト送信元のホストのIPアドレス
            userHostAddr = System.Web.HttpContext.Current.Request.UserHostAddress
            ' Browser：ブラウザの種類
            broseInfo = Request.Browser.Browser + Request.Browser.Version
            ' The log entry combines the client address, the browser name with its version, the
            ' user, the page name, this method's name, and the exception's source and message.
            Call cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, userHostAddr, broseInfo, guserid, "別M画面年2", sFUNCTION_NAME, ex.Source, ex.Message))
            JMsgBox(sFUNCTION_NAME, ex.Message)

        Finally
            ' Runs on success and failure alike, closing the connection opened above.
            odbc.Disconnect()

        End Try

    End Sub

    ''' <summary>
    ''' Builds a log label and a menu number from gikbn1, then runs either the post-save path or the
    ''' cancel path, and finally redirects.
    ''' </summary>
    Protected Sub 戻るボタン_Click(sender As Object, e As EventArgs) Handles 戻るボタン.Click

        Dim strLog As String
        Dim menuNo As Integer = 0       '呼び出し元メニュー
        Dim codeDIV As String = ""      '2017/03/14 326

        strLog = "入力処理"

        strLog = strLog + "　" + "別表Ｍ表"
        codeDIV = "FLG05"               '2017/03/14 326 add
        Select Case gikbn1
            Case 0
                strLog += "（全体）"
                menuNo = 30

            Case 1
                strLog += "（一般分）"
                menuNo = 31

            Case 2
                strLog += "（70一般）"
                menuNo = 32

            Case 3
                strLog += "（70現役）"
                menuNo = 33

            Case 4
                strLog += "（未就学）"
                menuNo = 34
            Case 5
                strLog = strLog + "（前高齢）"  '2017/03/14 326 add
                menuNo = 35                     '2017/03/14 326 add
        End Select

        ' An empty OnClientClick means a save committed on this page, since 登録ボタン_Click clears it
        ' after committing. Only then is the lock table updated; otherwise the cancel path below
        ' runs.
        If 戻るボタン.OnClientClick = "" Then
            ' ロック対象テーブル更新

            Dim tan As New TanClass
            ' Reached only when a save on this page committed, because only the save path clears
            ' OnClientClick.
            Call tan.TNS画(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝﾄﾞ, 0)
            ' This call passes gﾈﾝﾄﾞ in both year positions, while the cancel log below passes
            ' gﾈﾝﾄﾞ and then gﾈﾝｹﾞﾂ.
            Call cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝﾄﾞ, HNM.Text, "地単年報", strLog, "")

        Else

            Dim odbc As New OdbcDbIf
            Dim sqlcmd As String

            '新規の場合は保持しているデータを削除（登録後にキャンセルした場合を除く）
            sqlcmd = "Delete From 別表M年 Where NENDO ='" & gﾈﾝﾄﾞ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And 区分 = " & gikbn1 & ";"

            ' The delete runs only when cm.Refer2 on 東単有無表, with codeDIV and a condition on year,
            ' TCD, HCD and DIV = menuNo, returns 0. The DIV value depends on the gikbn1 mapping
            ' above.
            If cm.Refer2("東単有無表", codeDIV, "NENDO ='" & gﾈﾝﾄﾞ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & menuNo, "") = 0 Then

                ' There is no Catch here, so a failed delete still disconnects and disposes the
                ' connection, but the exception then skips the cancel log and the redirect.
                Try
                    odbc.Connect("kokuho")
                    odbc.ExecuteSql5(sqlcmd, -1)
                Finally
                    odbc.Disconnect()
                    odbc.Dispose()
                End Try
            End If

            ' ログファイル出力
            Call cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単年報", strLog & "（キャンセル）", "")

        End If

        ' 遷移元にて分岐
        If gmenu = "" Then
            'メニューへ
            Response.Redirect("TNMENU.aspx")
        Else
            ' gmenu holds a return URL; an empty value falls back to TNMENU.aspx.
            ' Response.Redirect with one argument ends the current response.
            Response.Redirect(gmenu)
        End If

    End Sub

    ''' <summary>
    ''' Opens a sub-window with pName as the URL and pTitle as the window name. A random key from 0
    ''' to 99998, formatted to five digits, lets several calls in one request register separate
    ''' scripts. If two keys collide, only the first script is kept.
    ''' </summary>
    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")
        'サブウィンドウを開く

        Dim r As New Random()
        Dim key As Integer = r.Next(99999)
        ClientScript.RegisterStartupScript(Me.GetType, "Key" + key.ToString("00000"), "<script type='text/javascript'>window.open('" + pName + "','" + pTitle + "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>")

    End Sub

    ''' <summary>
    ''' Shows a browser alert with pMsg1 on the first line and the cleaned pMsg2 on the second. The
    ''' "\n" is passed to JavaScript as a literal backslash-n, which the alert shows as a line
    ''' break.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)

        'メッセージボックス
        '改行・シングルクォーテーション・ダブルクォーテーションは取り除く
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")

        ' The fixed key "Mess1" means only the first JMsgBox call in a request is rendered; later
        ' calls with the same key are ignored. pMsg1 is inserted without removing quotes or line
        ' breaks.
        ClientScript.RegisterClientScriptBlock(Me.GetType, "Mess1", "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>")

    End Sub

End Class
End Namespace
