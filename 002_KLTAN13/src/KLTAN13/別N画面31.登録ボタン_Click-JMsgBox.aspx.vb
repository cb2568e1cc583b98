Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class 別N画面31
    Inherits System.Web.UI.Page
    '変数格納
    Dim guserid As String
    ''' <summary>
    ''' These values are copied from the session parameter structure in Page_Load on each request,
    ''' so they hold the same values on the first load and on every postback.
    ''' </summary>
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' gﾈﾝｹﾞﾂ is quoted as text in the WHERE clauses of the select, update and delete, using Visual
    ''' Basic's default Date-to-String conversion.
    ''' </summary>
    Dim gﾈﾝｹﾞﾂ As Date
    Dim gﾈﾝﾄﾞ As Date
    Dim gmenu As String
    Dim gikbn1 As Integer

    ''' <summary>
    ''' Each of these fields is bound to the markup text box with the same ID, and Sql_Update_Set_01
    ''' reads them by name.
    ''' </summary>
    Protected WithEvents N_102 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents N_103 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents N_104 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents N_105 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents N_52 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents N_53 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents N_54 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents N_55 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents N_62 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents N_63 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents N_64 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents N_65 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents N_41A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents N_42A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents N_43A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents N_44A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents N_45A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents N_46A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents N_47A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents N_48A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents N_109A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents N_110A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents N_111A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents N_112A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents N_113A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents N_114A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents N_115A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents N_116A As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents N_82 As Global.System.Web.UI.WebControls.TextBox

    ''' <summary>
    ''' Each numeric box is read with Decimal.Parse and written without separators, so "1,234,567"
    ''' becomes 1234567. A box that does not parse throws here, inside Data_Update's Try, so the
    ''' error is logged and 登録ボタン_Click rolls back.
    ''' </summary>
    Private Function Sql_Update_Set_01() As String
        Dim sql As String

        sql = "UPDATE 別表N SET "
        ' N_900 is hidden and N_5 is hidden and read-only, but both are still parsed and written,
        ' so their text must stay numeric.
        sql &= " N_900 =  " & Decimal.Parse(N_900.Text).ToString
        sql &= ",N_2 =  " & Decimal.Parse(N_2.Text).ToString
        sql &= ",N_3 =  " & Decimal.Parse(N_3.Text).ToString
        sql &= ",N_4 =  " & Decimal.Parse(N_4.Text).ToString
        sql &= ",N_5 =  " & Decimal.Parse(N_5.Text).ToString
        sql &= ",N_12 =  " & Decimal.Parse(N_12.Text).ToString
        sql &= ",N_13 =  " & Decimal.Parse(N_13.Text).ToString
        sql &= ",N_14 =  " & Decimal.Parse(N_14.Text).ToString
        sql &= ",N_15 =  " & Decimal.Parse(N_15.Text).ToString
        sql &= ",N_22 =  " & Decimal.Parse(N_22.Text).ToString
        sql &= ",N_23 =  " & Decimal.Parse(N_23.Text).ToString
        sql &= ",N_24 =  " & Decimal.Parse(N_24.Text).ToString
        sql &= ",N_25 =  " & Decimal.Parse(N_25.Text).ToString
        sql &= ",N_32 =  " & Decimal.Parse(N_32.Text).ToString
        sql &= ",N_33 =  " & Decimal.Parse(N_33.Text).ToString
        sql &= ",N_34 =  " & Decimal.Parse(N_34.Text).ToString
        sql &= ",N_35 =  " & Decimal.Parse(N_35.Text).ToString
        sql &= ",N_42 =  " & Decimal.Parse(N_42.Text).ToString
        sql &= ",N_43 =  " & Decimal.Parse(N_43.Text).ToString
        sql &= ",N_44 =  " & Decimal.Parse(N_44.Text).ToString
        sql &= ",N_45 =  " & Decimal.Parse(N_45.Text).ToString
        sql &= ",N_61A =  " & Decimal.Parse(N_61A.Text).ToString
        sql &= ",N_62A =  " & Decimal.Parse(N_62A.Text).ToString
        sql &= ",N_63A =  " & Decimal.Parse(N_63A.Text).ToString
        sql &= ",N_64A =  " & Decimal.Parse(N_64A.Text).ToString
        sql &= ",N_102 =  " & Decimal.Parse(N_102.Text).ToString
        sql &= ",N_103 =  " & Decimal.Parse(N_103.Text).ToString
        sql &= ",N_104 =  " & Decimal.Parse(N_104.Text).ToString
        sql &= ",N_105 =  " & Decimal.Parse(N_105.Text).ToString
        sql &= ",N_52 =  " & Decimal.Parse(N_52.Text).ToString
        sql &= ",N_53 =  " & Decimal.Parse(N_53.Text).ToString
        sql &= ",N_54 =  " & Decimal.Parse(N_54.Text).ToString
        sql &= ",N_55 =  " & Decimal.Parse(N_55.Text).ToString
        sql &= ",N_62 =  " & Decimal.Parse(N_62.Text).ToString
        sql &= ",N_63 =  " & Decimal.Parse(N_63.Text).ToString
        sql &= ",N_64 =  " & Decimal.Parse(N_64.Text).ToString
        sql &= ",N_65 =  " & Decimal.Parse(N_65.Text).ToString
        sql &= ",N_41A =  " & Decimal.Parse(N_41A.Text).ToString
        sql &= ",N_42A =  " & Decimal.Parse(N_42A.Text).ToString
        sql &= ",N_43A =  " & Decimal.Parse(N_43A.Text).ToString
        sql &= ",N_44A =  " & Decimal.Parse(N_44A.Text).ToString
        sql &= ",N_45A =  " & Decimal.Parse(N_45A.Text).ToString
        sql &= ",N_46A =  " & Decimal.Parse(N_46A.Text).ToString
        sql &= ",N_47A =  " & Decimal.Parse(N_47A.Text).ToString
        sql &= ",N_48A =  " & Decimal.Parse(N_48A.Text).ToString
        sql &= ",N_109A =  " & Decimal.Parse(N_109A.Text).ToString
        sql &= ",N_110A =  " & Decimal.Parse(N_110A.Text).ToString
        sql &= ",N_111A =  " & Decimal.Parse(N_111A.Text).ToString
        sql &= ",N_112A =  " & Decimal.Parse(N_112A.Text).ToString
        sql &= ",N_113A =  " & Decimal.Parse(N_113A.Text).ToString
        sql &= ",N_114A =  " & Decimal.Parse(N_114A.Text).ToString
        sql &= ",N_115A =  " & Decimal.Parse(N_115A.Text).ToString
        sql &= ",N_116A =  " & Decimal.Parse(N_116A.Text).ToString
        sql &= ",N_82 =  " & Decimal.Parse(N_82.Text).ToString
        sql &= ",N_83 =  " & Decimal.Parse(N_83.Text).ToString
        sql &= ",N_84 =  " & Decimal.Parse(N_84.Text).ToString
        sql &= ",N_85 =  " & Decimal.Parse(N_85.Text).ToString
        ' N_91A to N_94A are read-only on this screen, so the values they are showing are the ones
        ' written.
        sql &= ",N_91A =  " & Decimal.Parse(N_91A.Text).ToString
        sql &= ",N_92A =  " & Decimal.Parse(N_92A.Text).ToString
        sql &= ",N_93A =  " & Decimal.Parse(N_93A.Text).ToString
        sql &= ",N_94A =  " & Decimal.Parse(N_94A.Text).ToString
        sql &= ",N_111 =  " & Decimal.Parse(N_111.Text).ToString
        sql &= ",N_112 =  " & Decimal.Parse(N_112.Text).ToString
        sql &= ",N_113 =  " & Decimal.Parse(N_113.Text).ToString
        sql &= ",N_114 =  " & Decimal.Parse(N_114.Text).ToString
        sql &= ",N_115 =  " & Decimal.Parse(N_115.Text).ToString
        sql &= ",N_101A =  " & Decimal.Parse(N_101A.Text).ToString
        sql &= ",N_102A =  " & Decimal.Parse(N_102A.Text).ToString
        sql &= ",N_103A =  " & Decimal.Parse(N_103A.Text).ToString
        sql &= ",N_104A =  " & Decimal.Parse(N_104A.Text).ToString
        sql &= ",N_105A =  " & Decimal.Parse(N_105A.Text).ToString
        sql &= ",N_106A =  " & Decimal.Parse(N_106A.Text).ToString
        sql &= ",N_107A =  " & Decimal.Parse(N_107A.Text).ToString

        ' The three free-text columns are written as quoted strings after passing through
        ' cm.SanitizeSQL. The numeric columns are not quoted.
        sql &= ",N_901 = '" & cm.SanitizeSQL(N_901.Text) & "'"
        sql &= ",N_902 = '" & cm.SanitizeSQL(N_902.Text) & "'"
        sql &= ",N_903 = '" & cm.SanitizeSQL(N_903.Text) & "'"
        ' gupdchk(0) is the 20-character stamp that Data_Update builds just before it calls this
        ' function.
        sql &= ",UPDCHK = '" & gupdchk(0) & "'"
        ' These keys match Sql_Select_Set (TCD, HCD, TUKI, 区分 and DIV). The UPDCHK condition that
        ' follows makes the update change nothing if another save replaced gupdchk(1) first.
        sql &= "  where  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " = TCD and " & " " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " = HCD and   " & "'" & gﾈﾝｹﾞﾂ & "'" & " = TUKI  and " & " 区分 =  " & gikbn1 & " And DIV = " & gdiv
        ' ↓↓2016/12/7 排他処理追加↓↓
        sql &= " AND UPDCHK = '" & gupdchk(1) & "';"
        ' ↑↑2016/12/7 排他処理追加↑↑

        Return sql
    End Function

    ''' <summary>
    ''' Nothing is opened or written unless Gamen_Check returns True. After that, the update, 別N更新31
    ''' and the re-read share one connection, and the work is committed only if all three succeed.
    ''' </summary>
    Protected Sub 登録ボタン_Click(sender As Object, e As EventArgs) Handles 登録ボタン.Click
        Dim oDb As New OdbcDbIf

        ' The snapshot has 9 entries, so copying 9 needs gupdchk, including the copy taken from
        ' the session, to hold at least 9.
        Dim PrevUpdChk(8) As String
        Dim Method_Name As String = System.Reflection.MethodBase.GetCurrentMethod.Name
        If Gamen_Check() = True Then
            ' The snapshot is taken before Data_Update changes gupdchk(0), gupdchk(1) and
            ' Session("UpdChk"), so a failure can put them back.
            Array.Copy(gupdchk, PrevUpdChk, 9)
            Try
                oDb.Connect("kokuho")

                oDb.BeginTransaction()

                '２）	新規／全体を押した場合
                '別表Ｎの更新
                Call Data_Update(oDb)

                '空レコード作成
                Dim cKousin = New ClsKousing(oDb)
                ' The object is built on oDb, and it gets the page's year, month, prefecture and
                ' insurer before 別N更新31 runs for category gikbn1.
                cKousin.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
                cKousin.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
                cKousin.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
                cKousin.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
                cKousin.別N更新31(gikbn1)

                ' The row is re-read on the same connection after 別N更新31, so the screen shows what
                ' is stored before the commit.
                Call Data_Set(oDb)

                ' A throw from any earlier step skips this line and goes to the Catch, which rolls
                ' back.
                oDb.CommitTransaction()
                戻るボタン.OnClientClick = ""

                ' An empty OnClientClick was set on the line above. It is kept in view state and
                ' tells 戻るボタン_Click that a save went through.
                JMsgBox("データ登録", "入力したデータを登録しました。")
                戻るボタン.Focus()

            Catch ex As Exception
                ' After the snapshot is restored, gupdchk(1) is again the stamp read before this
                ' attempt, and gupdchk(0) is cleared. A retry therefore compares against the same
                ' stamp.
                Array.Copy(PrevUpdChk, gupdchk, 9)
                gupdchk(0) = String.Empty
                Session("UpdChk") = gupdchk

                ' The rollback also undoes Data_Update when only a later step failed.
                oDb.RollbackTransaction()

                Dim userHostAddress = System.Web.HttpContext.Current.Request.UserHostAddress
                Dim UserAgent = Me.Request.Browser.Browser + Me.Request.Browser.Version
                cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, userHostAddress, UserAgent, guserid, "別N画面31", Method_Name, ex.Source, ex.Message))

                ' Because JMsgBox uses a fixed script key, this message shows only if no other
                ' message was registered earlier in the request.
                JMsgBox(Method_Name, ex.Message)
            Finally
                ' The connection is closed whether the save succeeded or failed.
                oDb.Disconnect()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' lDiv is 20 plus the category, so categories 0 to 5 give 20 to 25. Any other category leaves
    ''' lDiv at 0 and adds no suffix to the log title.
    ''' </summary>
    Protected Sub 戻るボタン_Click(sender As Object, e As EventArgs) Handles 戻るボタン.Click
        Dim sTitle As String
        Dim lDiv As Integer
        Dim sKey As String = ""

        sTitle = "入力処理"
        lDiv = 0

        sTitle = sTitle & "　別表Ｎ表"
        sKey = "FLG03"

        Select Case gikbn1
            Case 0
                sTitle = sTitle & "（全体）"
                lDiv = 20
            Case 1
                sTitle = sTitle & "（一般分）"
                lDiv = 21
            Case 2
                sTitle = sTitle & "（70一般）"
                lDiv = 22
            Case 3
                sTitle = sTitle & "（70現役）"
                lDiv = 23
            Case 4
                sTitle = sTitle & "（未就学）"
                lDiv = 24
            Case 5
                sTitle = sTitle & "（前高齢）"
                lDiv = 25
        End Select

        ' An empty prompt means a save was committed on this screen. Otherwise the user is leaving
        ' without saving.
        If 戻るボタン.OnClientClick = "" Then
            Dim Tan As New TanClass

            ' On the saved path, TTS画 gets the month and a last argument of 0 for every category.
            Call Tan.TTS画(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, 0)
            ' データ修正・参照時のログ保存
            cm.Log_Put(guserid, CStr(gﾈﾝﾄﾞ), CStr(gﾈﾝｹﾞﾂ), HNM.Text, "地単月報", sTitle, "")

        Else
            Dim oDb As New OdbcDbIf
            Dim SQL_Work As String

            ' The delete is keyed on month, prefecture, insurer and category, with DIV fixed at 0.
            SQL_Work = "Delete From 別表N Where TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = 0 And 区分 = " & gikbn1 & ";"

            ' The row is deleted only when 東単有無表 returns 0 in column FLG03 for this month,
            ' prefecture, insurer and lDiv. In any other case only the cancel log is written.
            If cm.Refer2("東単有無表", sKey, "TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & lDiv, "") = 0 Then
                ' There is no Catch. If the delete fails, the error leaves the handler after
                ' cleanup, and the log and redirect are skipped.
                Try
                    oDb.Connect("kokuho")
                    oDb.ExecuteSql5(SQL_Work, -1)
                Finally
                    oDb.Disconnect()
                    oDb.Dispose()
                End Try
            End If

            ' データ修正・参照時のログ保存
            cm.Log_Put(guserid, CStr(gﾈﾝﾄﾞ), CStr(gﾈﾝｹﾞﾂ), HNM.Text, "地単月報", sTitle & "（キャンセル）", "")

        End If

        ' When gmenu is empty, the user is sent to TGMENU.aspx.
        If gmenu = "" Then
            Response.Redirect("TGMENU.aspx")
        Else
            Response.Redirect(gmenu)
        End If
    End Sub

    ''' <summary>
    ''' Each call makes a new Random, and Next(99999) returns 0 to 99998 padded to five digits. This
    ''' keeps the script keys apart so several windows can open in one request, unless two keys
    ''' happen to match.
    ''' </summary>
    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")
        ClientScript.RegisterStartupScript(Me.GetType(), "Key" & New Random().Next(99999).ToString("00000"), _
                                           "<script type='text/javascript'>window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>")
    End Sub

    'JavaScriptを発行し、メッセージボックスをブラウザ上に表示する
    Private Sub JMsgBox(pMsg1 As String, pMsg2 As String)
        ' CR, LF and both kinds of quote are removed from the detail text only, so it cannot close
        ' the JavaScript string. pMsg1 is inserted as it stands.
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        ' Script blocks are registered once per type and key, and "Mess1" is fixed, so only the
        ' first message in a request is shown.
        ClientScript.RegisterClientScriptBlock(Me.GetType(), "Mess1", "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>")
    End Sub

End Class
End Namespace
