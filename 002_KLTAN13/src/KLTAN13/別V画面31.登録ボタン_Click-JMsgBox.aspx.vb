Namespace KLTAN13
Partial Public Class 別V画面31
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Builds the UPDATE statement for one 別表V row from the page's boxes. Each amount box goes
    ''' through Decimal.Parse and back to text, so comma-grouped text such as "1,234,567" is written
    ''' as 1234567. Empty or non-numeric text makes Decimal.Parse throw, so no partial statement is
    ''' returned.
    ''' </summary>
    Private Function Sql_Update_Set_01() As String
        Dim sSQLSET01 As String

        sSQLSET01 = "UPDATE 別表V SET "
        ' V_900 is filled from the 診療月 box, not from a box of the same name as the column.
        sSQLSET01 = sSQLSET01 & " V_900 =  " & Decimal.Parse(診療月.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_1 =  " & Decimal.Parse(V_1.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_3 =  " & Decimal.Parse(V_3.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_4 =  " & Decimal.Parse(V_4.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_5 =  " & Decimal.Parse(V_5.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_111 =  " & Decimal.Parse(V_111.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_6 =  " & Decimal.Parse(V_6.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_12 =  " & Decimal.Parse(V_12.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_14 =  " & Decimal.Parse(V_14.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_15 =  " & Decimal.Parse(V_15.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_16 =  " & Decimal.Parse(V_16.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_113 =  " & Decimal.Parse(V_113.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_17 =  " & Decimal.Parse(V_17.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_23 =  " & Decimal.Parse(V_23.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_25 =  " & Decimal.Parse(V_25.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_26 =  " & Decimal.Parse(V_26.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_27 =  " & Decimal.Parse(V_27.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_115 =  " & Decimal.Parse(V_115.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_28 =  " & Decimal.Parse(V_28.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_34 =  " & Decimal.Parse(V_34.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_36 =  " & Decimal.Parse(V_36.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_37 =  " & Decimal.Parse(V_37.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_38 =  " & Decimal.Parse(V_38.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_117 =  " & Decimal.Parse(V_117.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_39 =  " & Decimal.Parse(V_39.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_45 =  " & Decimal.Parse(V_45.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_47 =  " & Decimal.Parse(V_47.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_48 =  " & Decimal.Parse(V_48.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_49 =  " & Decimal.Parse(V_49.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_119 =  " & Decimal.Parse(V_119.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_50 =  " & Decimal.Parse(V_50.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_61A =  " & Decimal.Parse(V_61A.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_62A =  " & Decimal.Parse(V_62A.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_63A =  " & Decimal.Parse(V_63A.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_64A =  " & Decimal.Parse(V_64A.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_118A =  " & Decimal.Parse(V_118A.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_65A =  " & Decimal.Parse(V_65A.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_300 =  " & Decimal.Parse(V_300.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_301 =  " & Decimal.Parse(V_301.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_302 =  " & Decimal.Parse(V_302.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_303 =  " & Decimal.Parse(V_303.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_304 =  " & Decimal.Parse(V_304.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_305 =  " & Decimal.Parse(V_305.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_56 =  " & Decimal.Parse(V_56.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_58 =  " & Decimal.Parse(V_58.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_59 =  " & Decimal.Parse(V_59.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_60 =  " & Decimal.Parse(V_60.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_121 =  " & Decimal.Parse(V_121.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_61 =  " & Decimal.Parse(V_61.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_67 =  " & Decimal.Parse(V_67.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_69 =  " & Decimal.Parse(V_69.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_70 =  " & Decimal.Parse(V_70.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_71 =  " & Decimal.Parse(V_71.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_123 =  " & Decimal.Parse(V_123.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_72 =  " & Decimal.Parse(V_72.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_51A =  " & Decimal.Parse(V_51A.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_52A =  " & Decimal.Parse(V_52A.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_53A =  " & Decimal.Parse(V_53A.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_54A =  " & Decimal.Parse(V_54A.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_55A =  " & Decimal.Parse(V_55A.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_56A =  " & Decimal.Parse(V_56A.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_57A =  " & Decimal.Parse(V_57A.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_58A =  " & Decimal.Parse(V_58A.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_59A =  " & Decimal.Parse(V_59A.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_60A =  " & Decimal.Parse(V_60A.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_121A =  " & Decimal.Parse(V_121A.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_122A =  " & Decimal.Parse(V_122A.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_123A =  " & Decimal.Parse(V_123A.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_124A =  " & Decimal.Parse(V_124A.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_125A =  " & Decimal.Parse(V_125A.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_126A =  " & Decimal.Parse(V_126A.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_127A =  " & Decimal.Parse(V_127A.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_128A =  " & Decimal.Parse(V_128A.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_129A =  " & Decimal.Parse(V_129A.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_130A =  " & Decimal.Parse(V_130A.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_89 =  " & Decimal.Parse(V_89.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_91 =  " & Decimal.Parse(V_91.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_92 =  " & Decimal.Parse(V_92.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_93 =  " & Decimal.Parse(V_93.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_127 =  " & Decimal.Parse(V_127.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_94 =  " & Decimal.Parse(V_94.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_91A =  " & Decimal.Parse(V_91A.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_92A =  " & Decimal.Parse(V_92A.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_93A =  " & Decimal.Parse(V_93A.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_94A =  " & Decimal.Parse(V_94A.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_95A =  " & Decimal.Parse(V_95A.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_96A =  " & Decimal.Parse(V_96A.Text).ToString
        ' Only these three columns are text: they are quoted and passed through cm.SanitizeSQL,
        ' while every other value is an unquoted number.
        sSQLSET01 = sSQLSET01 & ",V_901 = '" & cm.SanitizeSQL(V_901.Text) & "'"
        sSQLSET01 = sSQLSET01 & ",V_902 = '" & cm.SanitizeSQL(V_902.Text) & "'"
        sSQLSET01 = sSQLSET01 & ",V_903 = '" & cm.SanitizeSQL(V_903.Text) & "'"
        sSQLSET01 = sSQLSET01 & ",V_97A =  " & Decimal.Parse(V_97A.Text).ToString
        sSQLSET01 = sSQLSET01 & ",V_98A =  " & Decimal.Parse(V_98A.Text).ToString
        ' UPDCHK is set to gupdchk(0), and the WHERE clause below requires the stored value to
        ' equal gupdchk(1).
        sSQLSET01 = sSQLSET01 & ",UPDCHK = '" & gupdchk(0) & "'"
        ' The row is picked by TCD, HCD, TUKI, NENDO, 区分 and DIV. The month and year values are
        ' quoted, and the codes, 区分 and DIV are inserted as bare numbers.
        sSQLSET01 = sSQLSET01 & "  where  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " = TCD and  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " = HCD and   '" & gﾈﾝｹﾞﾂ & "' = TUKI  and   '" & gﾈﾝﾄﾞ & "' = NENDO  and  区分 =  " & gikbn1 & " And DIV = " & gdiv '101021
        ' If another update has already changed UPDCHK, no row matches, so the statement changes
        ' nothing instead of overwriting that update.
        sSQLSET01 = sSQLSET01 & " AND UPDCHK = '" & gupdchk(1) & "';"

        Return sSQLSET01

    End Function

    ''' <summary>
    ''' Validates the boxes, then runs Data_Update, ClsKousing.別V更新31 and Data_Set in one
    ''' transaction on a single connection. An exception in any of them rolls back all three.
    ''' </summary>
    Protected Sub 登録ボタン_Click(sender As Object, e As EventArgs) Handles 登録ボタン.Click
        Dim cn As New OdbcDbIf
        ' A bound of 8 gives nine elements, matching the count of 9 in both Array.Copy calls, so
        ' gupdchk must hold at least nine entries.
        Dim saveUpdChk(8) As String
        Dim CurrentMethod As String

        '++++++++++++++++++++++
        CurrentMethod = System.Reflection.MethodBase.GetCurrentMethod().Name
        '++++++++++++++++++++++

        If Me.Gamen_Check = False Then
            Exit Sub
        End If

        ' The snapshot is taken before the transaction, so the Catch can put gupdchk back to its
        ' state before this attempt, whatever the calls inside the Try changed.
        Array.Copy(gupdchk, saveUpdChk, 9)

        Try
            cn.Connect("kokuho")

            cn.BeginTransaction()

            Data_Update(cn)

            ' The year, month and both codes are copied from this page, so 別V更新31 works on the
            ' same key as the row just updated.
            Dim cms As New ClsKousing(cn) With {.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ, .gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ, .gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, .gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ}
            cms.別V更新31(gikbn1)
            ' Data_Set uses the same cn as the other steps, so it runs inside the transaction and
            ' is undone with them on failure.
            Data_Set(cn) '101020
            ' After the commit, the back button's OnClientClick is cleared. 戻るボタン_Click later
            ' reads that empty value as a sign that the data was saved.
            cn.CommitTransaction()
            戻るボタン.OnClientClick = "" '101020

            ' The success message is registered only after the commit has succeeded.
            JMsgBox("データ登録", "入力したデータを登録しました。")

            戻るボタン.Focus()
        Catch ex As Exception
            ' Restores the snapshot, clears element 0 and stores the array in Session("UpdChk"),
            ' so the next attempt starts from the state before this one.
            Array.Copy(saveUpdChk, gupdchk, 9)
            gupdchk(0) = String.Empty
            Session("UpdChk") = gupdchk

            ' Rolls back Data_Update, 別V更新31 and Data_Set together.
            cn.RollbackTransaction()

            Dim host As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim browser As String = Me.Request.Browser.Browser & Me.Request.Browser.Version
            ' The log line records the client address, browser name and version, user, screen
            ' name, method, and the exception's source and message.
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, host, browser, guserid, "別V画面31", CurrentMethod, ex.Source, ex.Message))
            ' The exception message is shown as the alert text. JMsgBox removes quotes and line
            ' breaks from it.
            JMsgBox(CurrentMethod, ex.Message)
        Finally
            ' Disconnect runs on both the success and the failure path.
            cn.Disconnect()
        End Try

    End Sub

    ''' <summary>
    ''' Builds a log heading and picks a flag column and DIV code, then logs and redirects. The path
    ''' depends on whether 登録ボタン_Click cleared OnClientClick after a commit.
    ''' </summary>
    Protected Sub 戻るボタン_Click(sender As Object, e As EventArgs) Handles 戻るボタン.Click
        Dim wHD As String = "入力処理"
        Dim wDIV As Integer = 0
        Dim wFLG02 As String = ""
        '地単単位のとき
        If (gﾈﾝｹﾞﾂ.ToString("MM") = "04" Or gﾈﾝｹﾞﾂ.ToString("MM") = "05") And Left(gﾈﾝﾄﾞ, 4) <> Left(gﾈﾝｹﾞﾂ, 4) Then
            ' Taken when the month is 04 or 05 and the first four characters of gﾈﾝﾄﾞ and gﾈﾝｹﾞﾂ
            ' differ. The heading then gets the 前年 suffix, and FLG01 is the column checked.
            wHD = wHD & "　別表Ｖ表（前年）"
            wFLG02 = "FLG01"
        Else
            wHD = wHD & "　別表Ｖ表"
            wFLG02 = "FLG02"
        End If

        ' gikbn1 values 0 to 5 map to DIV 20 to 25, e.g. 3 gives 23. Any other value leaves wDIV
        ' at 0 and adds no suffix to the heading.
        Select Case gikbn1
            Case 0
                wHD = wHD & "（全体）"
                wDIV = 20
            Case 1
                wHD = wHD & "（一般分）"
                wDIV = 21
            Case 2
                wHD = wHD & "（70一般）"
                wDIV = 22
            Case 3
                wHD = wHD & "（70現役）"
                wDIV = 23
            Case 4
                wHD = wHD & "（未就学）"
                wDIV = 24
            Case 5
                wHD = wHD & "（前高齢）"
                wDIV = 25
        End Select

        ' An empty OnClientClick means the data was saved in this page's life, so only TTS画 and
        ' the login log run. Otherwise the exit is logged as a cancel.
        If 戻るボタン.OnClientClick = "" Then
            'クラスのインスタンスの作成
            Dim TTS As New TanClass

            TTS.TTS画(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, 0)
            'ログイン記録書込
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報", wHD, "")
        Else
            Dim cn As OdbcDbIf = New OdbcDbIf
            ' The delete always targets DIV = 0 for this 区分, not the DIV used by the update
            ' statement.
            Dim strDelDecision As String = "Delete From 別表V Where NENDO ='" & gﾈﾝﾄﾞ & "' And TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = 0 And 区分 = " & gikbn1 & ";"
            ''契約等が存在するかチェック(地単)
            If cm.Refer2("東単有無表", wFLG02, "TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & wDIV, "") = 0 Then
                ' The delete runs only when cm.Refer2 returns 0 for the chosen flag column and
                ' wDIV in 東単有無表.
                Try
                    cn.Connect("kokuho")
                    ''別表Ｖ（区分）の削除
                    cn.ExecuteSql5(strDelDecision, -1)
                Finally
                    ' Disconnect and Dispose run even if the delete throws. The exception then
                    ' still leaves this method, so the cancel log and the redirect are skipped.
                    cn.Disconnect()
                    cn.Dispose()
                End Try
            End If

            'ログイン記録書込
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報", wHD & "（キャンセル）", "")
        End If


        ' An empty gmenu sends the user to TGMENU.aspx; otherwise the user returns to the page
        ' stored in gmenu.
        If gmenu = "" Then
            Response.Redirect("TGMENU.aspx")
        Else
            Response.Redirect(gmenu)
        End If

    End Sub

    ''' <summary>
    ''' Opens pName in a 900 by 750 browser window named pTitle, through a script that runs when the
    ''' page loads.
    ''' </summary>
    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")

        Dim str As Integer
        Dim rnd As New Random

        ' Next(99999) returns 0 to 99998, which is padded to five digits, e.g. 42 gives
        ' "Key00042". Several calls in one request then usually get different keys, because a
        ' script registered again under the same type and key is ignored.
        str = rnd.Next(99999)

        ClientScript.RegisterStartupScript(Me.GetType(), "Key" & str.ToString("00000"), "<script type='text/javascript'>window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>")

    End Sub

    ''' <summary>
    ''' ﾒｯｾｰｼﾞ表示関数
    ''' </summary>
    ''' <param name="pMsg1">ﾀｲﾄﾙ</param>
    ''' <param name="pMsg2">ﾒｯｾｰｼﾞ</param>
    ''' <remarks></remarks>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)

        ' Removes CR, LF and both quote marks so the text cannot end the single-quoted JavaScript
        ' string early, e.g. "It's" becomes "Its".
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        ' The key "Mess1" is fixed, so only the first message registered in a request is shown and
        ' later calls in the same request are ignored. The \n in the script puts the title and the
        ' message on separate lines.
        ClientScript.RegisterClientScriptBlock(Me.GetType(), "Mess1", _
                       "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>")

    End Sub


End Class
End Namespace
