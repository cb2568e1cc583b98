' Saves and leaves the input page for one 別表V row. 登録ボタン_Click first checks the screen. In one
' transaction it then runs Data_Update, the 別V更新21 recalculation and Data_Set. If any of them
' fails, it restores gupdchk and rolls back. Sql_Update_Set_01 writes the new UPDCHK stamp only
' where the row still carries the stamp in gupdchk(1). 戻るボタン_Click reads the OnClientClick that a
' successful save clears: it either clears the session or deletes the work row. It then redirects
' to the menu.
Namespace KLTAN13
Partial Public Class 別V画面21
    Inherits System.Web.UI.Page

#Region "SQLDB処理"

    '------------------
    '別表 SQL UPDATE SET文
    '------------------
    Private Function Sql_Update_Set_01() As String
        ' Each numeric box goes through Decimal.Parse and back to text, so "0012" is written as
        ' 12. Empty or non-numeric text throws FormatException, and no statement is returned.
        Dim sqlSt As String = ""
        sqlSt = "UPDATE 別表V SET "
        sqlSt &= " V_900 =  " & Decimal.Parse(診療月.Text()).ToString
        sqlSt &= ",V_1 =  " & Decimal.Parse(V_1.Text()).ToString
        sqlSt &= ",V_3 =  " & Decimal.Parse(V_3.Text()).ToString
        sqlSt &= ",V_4 =  " & Decimal.Parse(V_4.Text()).ToString
        sqlSt &= ",V_5 =  " & Decimal.Parse(V_5.Text()).ToString
        sqlSt &= ",V_111 =  " & Decimal.Parse(V_111.Text()).ToString
        sqlSt &= ",V_6 =  " & Decimal.Parse(V_6.Text()).ToString
        sqlSt &= ",V_12 =  " & Decimal.Parse(V_12.Text()).ToString
        sqlSt &= ",V_14 =  " & Decimal.Parse(V_14.Text()).ToString
        sqlSt &= ",V_15 =  " & Decimal.Parse(V_15.Text()).ToString
        sqlSt &= ",V_16 =  " & Decimal.Parse(V_16.Text()).ToString
        sqlSt &= ",V_113 =  " & Decimal.Parse(V_113.Text()).ToString
        sqlSt &= ",V_17 =  " & Decimal.Parse(V_17.Text()).ToString
        sqlSt &= ",V_23 =  " & Decimal.Parse(V_23.Text()).ToString
        sqlSt &= ",V_25 =  " & Decimal.Parse(V_25.Text()).ToString
        sqlSt &= ",V_26 =  " & Decimal.Parse(V_26.Text()).ToString
        sqlSt &= ",V_27 =  " & Decimal.Parse(V_27.Text()).ToString
        sqlSt &= ",V_115 =  " & Decimal.Parse(V_115.Text()).ToString
        sqlSt &= ",V_28 =  " & Decimal.Parse(V_28.Text()).ToString
        sqlSt &= ",V_34 =  " & Decimal.Parse(V_34.Text()).ToString
        sqlSt &= ",V_36 =  " & Decimal.Parse(V_36.Text()).ToString
        sqlSt &= ",V_37 =  " & Decimal.Parse(V_37.Text()).ToString
        sqlSt &= ",V_38 =  " & Decimal.Parse(V_38.Text()).ToString
        sqlSt &= ",V_117 =  " & Decimal.Parse(V_117.Text()).ToString
        sqlSt &= ",V_39 =  " & Decimal.Parse(V_39.Text()).ToString
        sqlSt &= ",V_45 =  " & Decimal.Parse(V_45.Text()).ToString
        sqlSt &= ",V_47 =  " & Decimal.Parse(V_47.Text()).ToString
        sqlSt &= ",V_48 =  " & Decimal.Parse(V_48.Text()).ToString
        sqlSt &= ",V_49 =  " & Decimal.Parse(V_49.Text()).ToString
        sqlSt &= ",V_119 =  " & Decimal.Parse(V_119.Text()).ToString
        sqlSt &= ",V_50 =  " & Decimal.Parse(V_50.Text()).ToString
        sqlSt &= ",V_61A =  " & Decimal.Parse(V_61A.Text()).ToString
        sqlSt &= ",V_62A =  " & Decimal.Parse(V_62A.Text()).ToString
        sqlSt &= ",V_63A =  " & Decimal.Parse(V_63A.Text()).ToString
        sqlSt &= ",V_64A =  " & Decimal.Parse(V_64A.Text()).ToString
        sqlSt &= ",V_118A =  " & Decimal.Parse(V_118A.Text()).ToString
        sqlSt &= ",V_65A =  " & Decimal.Parse(V_65A.Text()).ToString
        sqlSt &= ",V_300 =  " & Decimal.Parse(V_300.Text()).ToString
        sqlSt &= ",V_301 =  " & Decimal.Parse(V_301.Text()).ToString
        sqlSt &= ",V_302 =  " & Decimal.Parse(V_302.Text()).ToString
        sqlSt &= ",V_303 =  " & Decimal.Parse(V_303.Text()).ToString
        sqlSt &= ",V_304 =  " & Decimal.Parse(V_304.Text()).ToString
        sqlSt &= ",V_305 =  " & Decimal.Parse(V_305.Text()).ToString
        sqlSt &= ",V_56 =  " & Decimal.Parse(V_56.Text()).ToString
        sqlSt &= ",V_58 =  " & Decimal.Parse(V_58.Text()).ToString
        sqlSt &= ",V_59 =  " & Decimal.Parse(V_59.Text()).ToString
        sqlSt &= ",V_60 =  " & Decimal.Parse(V_60.Text()).ToString
        sqlSt &= ",V_121 =  " & Decimal.Parse(V_121.Text()).ToString
        sqlSt &= ",V_61 =  " & Decimal.Parse(V_61.Text()).ToString
        sqlSt &= ",V_67 =  " & Decimal.Parse(V_67.Text()).ToString
        sqlSt &= ",V_69 =  " & Decimal.Parse(V_69.Text()).ToString
        sqlSt &= ",V_70 =  " & Decimal.Parse(V_70.Text()).ToString
        sqlSt &= ",V_71 =  " & Decimal.Parse(V_71.Text()).ToString
        sqlSt &= ",V_123 =  " & Decimal.Parse(V_123.Text()).ToString
        sqlSt &= ",V_72 =  " & Decimal.Parse(V_72.Text()).ToString
        sqlSt &= ",V_51A =  " & Decimal.Parse(V_51A.Text()).ToString
        sqlSt &= ",V_52A =  " & Decimal.Parse(V_52A.Text()).ToString
        sqlSt &= ",V_53A =  " & Decimal.Parse(V_53A.Text()).ToString
        sqlSt &= ",V_54A =  " & Decimal.Parse(V_54A.Text()).ToString
        sqlSt &= ",V_55A =  " & Decimal.Parse(V_55A.Text()).ToString
        sqlSt &= ",V_56A =  " & Decimal.Parse(V_56A.Text()).ToString
        sqlSt &= ",V_57A =  " & Decimal.Parse(V_57A.Text()).ToString
        sqlSt &= ",V_58A =  " & Decimal.Parse(V_58A.Text()).ToString
        sqlSt &= ",V_59A =  " & Decimal.Parse(V_59A.Text()).ToString
        sqlSt &= ",V_60A =  " & Decimal.Parse(V_60A.Text()).ToString
        sqlSt &= ",V_89 =  " & Decimal.Parse(V_89.Text()).ToString
        sqlSt &= ",V_91 =  " & Decimal.Parse(V_91.Text()).ToString
        sqlSt &= ",V_92 =  " & Decimal.Parse(V_92.Text()).ToString
        sqlSt &= ",V_93 =  " & Decimal.Parse(V_93.Text()).ToString
        sqlSt &= ",V_127 =  " & Decimal.Parse(V_127.Text()).ToString
        sqlSt &= ",V_94 =  " & Decimal.Parse(V_94.Text()).ToString
        sqlSt &= ",V_91A =  " & Decimal.Parse(V_91A.Text()).ToString
        sqlSt &= ",V_92A =  " & Decimal.Parse(V_92A.Text()).ToString
        sqlSt &= ",V_93A =  " & Decimal.Parse(V_93A.Text()).ToString
        sqlSt &= ",V_94A =  " & Decimal.Parse(V_94A.Text()).ToString
        sqlSt &= ",V_95A =  " & Decimal.Parse(V_95A.Text()).ToString
        sqlSt &= ",V_96A =  " & Decimal.Parse(V_96A.Text()).ToString
        ' The three text fields go through cm.SanitizeSQL and are wrapped in single quotes. All
        ' the other fields are written as bare numbers.
        sqlSt &= ",V_901 = '" & cm.SanitizeSQL(V_901.Text) & "'"
        sqlSt &= ",V_902 = '" & cm.SanitizeSQL(V_902.Text) & "'"
        sqlSt &= ",V_903 = '" & cm.SanitizeSQL(V_903.Text) & "'"
        sqlSt &= ",V_97A =  " & Decimal.Parse(V_97A.Text()).ToString
        sqlSt &= ",V_98A =  " & Decimal.Parse(V_98A.Text()).ToString
        ' gupdchk(0) is the stamp this save writes. The where clause below requires gupdchk(1), so
        ' the row is not matched if its UPDCHK no longer equals gupdchk(1).
        sqlSt &= ",UPDCHK = '" & gupdchk(0) & "'"

        ' The date literals are the Date values' default string form. The row is matched on TCD,
        ' HCD, TUKI, NENDO, 区分 and DIV, as in the select.
        sqlSt &= "  where  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " = TCD and  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " = HCD and   '" & gﾈﾝｹﾞﾂ & "' = TUKI  and   '" & gﾈﾝﾄﾞ & "' = NENDO  and  区分 =  " & gikbn1 & " And DIV = " & gdiv
        sqlSt &= " AND UPDCHK = '" & gupdchk(1) & "';"
        Return sqlSt
    End Function

    Protected Sub 登録ボタン_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 登録ボタン.Click

        Dim cn As New OdbcDbIf
        ' Declaring oldupdchk(8) gives nine elements, matching the count of 9 in both Array.Copy
        ' calls. gupdchk needs at least nine elements, or Array.Copy throws ArgumentException.
        Dim oldupdchk(8) As String
        Dim ePAGE As String = System.Reflection.MethodBase.GetCurrentMethod().Name

        ' When Gamen_Check returns False, nothing is saved and no message is shown here.
        If Gamen_Check() = True Then
            ' This snapshot is what the Catch block puts back if any step of the save fails.
            Array.Copy(gupdchk, oldupdchk, 9)
            Try
                cn.Connect("kokuho")
                ' Data_Update, 別V更新21 and Data_Set share this transaction, so one commit or one
                ' rollback covers all three.
                cn.BeginTransaction()
                Data_Update(cn)
                ' ClsKousing is built on the same connection so its update joins the open
                ' transaction. The four key values must be copied in before 別V更新21 is called with
                ' gikbn1.
                Dim cs6 As New ClsKousing(cn)
                cs6.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
                cs6.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
                cs6.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
                cs6.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
                cs6.別V更新21(gikbn1) '2018.07.02 EDIT(BのA,BのBを再計算する)
                ' Data_Set runs after the recalculation and before the commit, on the same
                ' connection.
                Data_Set(cn)
                cn.CommitTransaction()
                戻るボタン.OnClientClick = ""
                JMsgBox("データ登録", "入力したデータを登録しました。")
                戻るボタン.Focus()
                Exit Sub
            Catch ex As Exception
                ' gupdchk is restored from the snapshot, then element 0 is blanked. The result is
                ' stored in Session("UpdChk"), so the session holds the pre-save stamps.
                Array.Copy(oldupdchk, gupdchk, 9)
                gupdchk(0) = String.Empty
                Session("UpdChk") = gupdchk
                cn.RollbackTransaction()
                Dim ErrIP As String = HttpContext.Current.Request.UserHostAddress
                Dim ErrBr As String = Request.Browser.Browser & Request.Browser.Version
                ' The log line records the client IP, browser name and version, user, page, method
                ' name, exception source and message.
                cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, ErrIP, ErrBr, guserid, "別V画面21", ePAGE, ex.Source, ex.Message))
                ' The method name is the alert title. JMsgBox strips quotes and line breaks from
                ' the exception message.
                JMsgBox(ePAGE, ex.Message)
            Finally
                ' Disconnect runs after both the commit path and the rollback path.
                cn.Disconnect()
            End Try
        End If
    End Sub

#End Region

    Protected Sub 戻るボタン_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 戻るボタン.Click
        Dim strKindAll As String = "入力処理"
        Dim keydiv As Integer = 0
        Dim FLG As String = ""
        ' The "(前年)" label and FLG01 are chosen only when the month is 04 or 05 and the first four
        ' characters of gﾈﾝﾄﾞ and gﾈﾝｹﾞﾂ differ. Every other month gets FLG02.
        If (gﾈﾝｹﾞﾂ.ToString("MM") = "04" Or gﾈﾝｹﾞﾂ.ToString("MM") = "05") And Left(gﾈﾝﾄﾞ, 4) <> Left(gﾈﾝｹﾞﾂ, 4) Then
            strKindAll = strKindAll & "　別表Ｖ表（前年）"
            FLG = "FLG01"
        Else
            strKindAll = strKindAll & "　別表Ｖ表"
            FLG = "FLG02"
        End If
        ' Each handled gikbn1 picks keydiv = 20 + gikbn1, so 3 gives 23. Any other value leaves
        ' keydiv at 0 and adds no suffix.
        Select Case gikbn1
            Case 0
                strKindAll = strKindAll & "（全体）"
                keydiv = 20
            Case 1
                strKindAll = strKindAll & "（一般分）"
                keydiv = 21
            Case 2
                strKindAll = strKindAll & "（70一般）"
                keydiv = 22
            Case 3
                strKindAll = strKindAll & "（70現役）"
                keydiv = 23
            Case 4
                strKindAll = strKindAll & "（未就学）"
                keydiv = 24
            Case 5
                strKindAll = strKindAll & "（前高齢）"
                keydiv = 25
        End Select
        If 戻るボタン.OnClientClick = "" Then
            'セッションのクリア
            Dim clear As New TanClass
            ' This branch is reached only after a successful save, so only the session is cleared
            ' and no row is deleted.
            clear.TTS画(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, 0)
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text(), "地単月報", strKindAll, "")
        Else
            'キャンセルの場合もあるのでワークを消す！！
            Dim cn As New OdbcDbIf
            ' The delete targets the DIV 0 row for the same year, month, TCD, HCD and 区分 as this
            ' screen.
            Dim cmd As String = "Delete From 別表V Where NENDO ='" & gﾈﾝﾄﾞ & "' And TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & 0 & " And 区分 = " & gikbn1 & ";"
            Dim lCnt As Decimal
            ' Refer2 reads the FLG column of 東単有無表 for the row keyed by month, TCD, HCD and
            ' keydiv.
            lCnt = cm.Refer2("東単有無表", FLG, "TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & keydiv, "")
            'レコードがないときはDeleteしない
            'レコードがなかった場合に同じ帳票で保険者が違うケースにて一つ目は空のまま保存でき二つめは保存できない現象が発生する為
            If lCnt = 0 Then
                Try
                    cn.Connect("kokuho")
                    cn.ExecuteSql5(cmd, -1)
                Finally
                    cn.Disconnect()
                    ' The connection is disconnected and disposed even if the delete throws. The
                    ' exception then still propagates, and the redirect is skipped.
                    cn.Dispose()
                End Try
            End If
            ' The cancel log entry is written whether or not the delete ran.
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text(), "地単月報", strKindAll & "（キャンセル）", "")
        End If
        ' An empty gmenu falls back to TGMENU.aspx. Response.Redirect ends the current response.
        If gmenu = "" Then
            Response.Redirect("TGMENU.aspx")
        Else
            Response.Redirect(gmenu)
        End If
    End Sub

    ''' <summary>
    ''' pName and pTitle go straight into the window.open call as its URL and window name.
    ''' </summary>
    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")
        Dim r As New Random
        Dim keystr As Integer
        ' r.Next(99999) returns 0 to 99998, formatted to five digits, so 42 becomes the key
        ' "Key00042". Two calls in one request are dropped only if they draw the same number.
        keystr = r.Next(99999)
        ClientScript.RegisterStartupScript(Me.GetType, "Key" + keystr.ToString("00000"), "<script type='text/javascript'>" + "window.open('" + pName + "','" + pTitle + "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750'" + ")</script>")
    End Sub

    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        ' Removing CR, LF and both quote characters stops pMsg2 from ending the JavaScript string.
        ' pMsg1 is inserted as given.
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        ' The key "Mess1" is fixed, so ClientScript ignores any later JMsgBox call in the same
        ' request and only the first alert is shown.
        ClientScript.RegisterClientScriptBlock(Me.GetType, "Mess1", "<script type='text/javascript'>" + "alert('" + pMsg1 + "\n" + pMsg2 + "'); </script>")
    End Sub
End Class
End Namespace
