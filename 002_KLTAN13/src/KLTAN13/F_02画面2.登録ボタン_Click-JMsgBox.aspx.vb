Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class F_02画面2
    Inherits System.Web.UI.Page

    '更新用SQL 
    Private Function Sql_Update_Set_01() As String

        ' Builds one UPDATE for the FC_02 row picked by the page keys. Decimal.Parse throws a
        ' FormatException on empty or non-numeric box text, and that exception goes to the caller
        ' with no SQL returned.
        Dim sql As String
        sql = "UPDATE FC_02 SET "
        sql += " FC2_011 =  " & Decimal.Parse(FC2_011.Text).ToString & ""
        sql += ",FC2_012 =  " & Decimal.Parse(FC2_012.Text).ToString & ""
        ' Columns 3, 4, 5, 6, 8 and 9 of each group go through cm.Round(…, 0, 1) before parsing,
        ' while columns 1 and 2 are parsed as typed. The SET order differs from the column
        ' numbers, but SQL does not depend on it.
        sql += ",FC2_013 =  " & Decimal.Parse(cm.Round(FC2_013.Text, 0, 1)).ToString & ""
        sql += ",FC2_019 =  " & Decimal.Parse(cm.Round(FC2_019.Text, 0, 1)).ToString & ""
        sql += ",FC2_018 =  " & Decimal.Parse(cm.Round(FC2_018.Text, 0, 1)).ToString & ""
        sql += ",FC2_014 =  " & Decimal.Parse(cm.Round(FC2_014.Text, 0, 1)).ToString & ""
        sql += ",FC2_015 =  " & Decimal.Parse(cm.Round(FC2_015.Text, 0, 1)).ToString & ""
        sql += ",FC2_016 =  " & Decimal.Parse(cm.Round(FC2_016.Text, 0, 1)).ToString & ""
        ' The 0 column of each group (020, 030 … 090) is text, so it is quoted. Every other column
        ' here is a bare number.
        sql += ",FC2_020 = '" & cm.SanitizeSQL(FC2_020.Text) & "'"
        sql += ",FC2_021 =  " & Decimal.Parse(FC2_021.Text).ToString & ""
        sql += ",FC2_022 =  " & Decimal.Parse(FC2_022.Text).ToString & ""
        sql += ",FC2_023 =  " & Decimal.Parse(cm.Round(FC2_023.Text, 0, 1)).ToString & ""
        sql += ",FC2_029 =  " & Decimal.Parse(cm.Round(FC2_029.Text, 0, 1)).ToString & ""
        sql += ",FC2_028 =  " & Decimal.Parse(cm.Round(FC2_028.Text, 0, 1)).ToString & ""
        sql += ",FC2_024 =  " & Decimal.Parse(cm.Round(FC2_024.Text, 0, 1)).ToString & ""
        sql += ",FC2_025 =  " & Decimal.Parse(cm.Round(FC2_025.Text, 0, 1)).ToString & ""
        sql += ",FC2_026 =  " & Decimal.Parse(cm.Round(FC2_026.Text, 0, 1)).ToString & ""
        sql += ",FC2_030 = '" & cm.SanitizeSQL(FC2_030.Text) & "'"
        sql += ",FC2_031 =  " & Decimal.Parse(FC2_031.Text).ToString & ""
        sql += ",FC2_032 =  " & Decimal.Parse(FC2_032.Text).ToString & ""
        sql += ",FC2_033 =  " & Decimal.Parse(cm.Round(FC2_033.Text, 0, 1)).ToString & ""
        sql += ",FC2_039 =  " & Decimal.Parse(cm.Round(FC2_039.Text, 0, 1)).ToString & ""
        sql += ",FC2_038 =  " & Decimal.Parse(cm.Round(FC2_038.Text, 0, 1)).ToString & ""
        sql += ",FC2_034 =  " & Decimal.Parse(cm.Round(FC2_034.Text, 0, 1)).ToString & ""
        sql += ",FC2_035 =  " & Decimal.Parse(cm.Round(FC2_035.Text, 0, 1)).ToString & ""
        sql += ",FC2_036 =  " & Decimal.Parse(cm.Round(FC2_036.Text, 0, 1)).ToString & ""
        sql += ",FC2_040 = '" & cm.SanitizeSQL(FC2_040.Text) & "'"
        sql += ",FC2_041 =  " & Decimal.Parse(FC2_041.Text).ToString & ""
        sql += ",FC2_042 =  " & Decimal.Parse(FC2_042.Text).ToString & ""
        sql += ",FC2_043 =  " & Decimal.Parse(cm.Round(FC2_043.Text, 0, 1)).ToString & ""
        sql += ",FC2_049 =  " & Decimal.Parse(cm.Round(FC2_049.Text, 0, 1)).ToString & ""
        sql += ",FC2_048 =  " & Decimal.Parse(cm.Round(FC2_048.Text, 0, 1)).ToString & ""
        sql += ",FC2_044 =  " & Decimal.Parse(cm.Round(FC2_044.Text, 0, 1)).ToString & ""
        sql += ",FC2_045 =  " & Decimal.Parse(cm.Round(FC2_045.Text, 0, 1)).ToString & ""
        sql += ",FC2_046 =  " & Decimal.Parse(cm.Round(FC2_046.Text, 0, 1)).ToString & ""
        sql += ",FC2_050 = '" & cm.SanitizeSQL(FC2_050.Text) & "'"
        sql += ",FC2_051 =  " & Decimal.Parse(FC2_051.Text).ToString & ""
        sql += ",FC2_052 =  " & Decimal.Parse(FC2_052.Text).ToString & ""
        sql += ",FC2_053 =  " & Decimal.Parse(cm.Round(FC2_053.Text, 0, 1)).ToString & ""
        sql += ",FC2_059 =  " & Decimal.Parse(cm.Round(FC2_059.Text, 0, 1)).ToString & ""
        sql += ",FC2_058 =  " & Decimal.Parse(cm.Round(FC2_058.Text, 0, 1)).ToString & ""
        sql += ",FC2_054 =  " & Decimal.Parse(cm.Round(FC2_054.Text, 0, 1)).ToString & ""
        sql += ",FC2_055 =  " & Decimal.Parse(cm.Round(FC2_055.Text, 0, 1)).ToString & ""
        sql += ",FC2_056 =  " & Decimal.Parse(cm.Round(FC2_056.Text, 0, 1)).ToString & ""
        sql += ",FC2_060 = '" & cm.SanitizeSQL(FC2_060.Text) & "'"
        sql += ",FC2_061 =  " & Decimal.Parse(FC2_061.Text).ToString & ""
        sql += ",FC2_062 =  " & Decimal.Parse(FC2_062.Text).ToString & ""
        sql += ",FC2_063 =  " & Decimal.Parse(cm.Round(FC2_063.Text, 0, 1)).ToString & ""
        sql += ",FC2_069 =  " & Decimal.Parse(cm.Round(FC2_069.Text, 0, 1)).ToString & ""
        sql += ",FC2_068 =  " & Decimal.Parse(cm.Round(FC2_068.Text, 0, 1)).ToString & ""
        sql += ",FC2_064 =  " & Decimal.Parse(cm.Round(FC2_064.Text, 0, 1)).ToString & ""
        sql += ",FC2_065 =  " & Decimal.Parse(cm.Round(FC2_065.Text, 0, 1)).ToString & ""
        sql += ",FC2_066 =  " & Decimal.Parse(cm.Round(FC2_066.Text, 0, 1)).ToString & ""
        sql += ",FC2_070 = '" & cm.SanitizeSQL(FC2_070.Text) & "'"
        sql += ",FC2_071 =  " & Decimal.Parse(FC2_071.Text).ToString & ""
        sql += ",FC2_072 =  " & Decimal.Parse(FC2_072.Text).ToString & ""
        sql += ",FC2_073 =  " & Decimal.Parse(cm.Round(FC2_073.Text, 0, 1)).ToString & ""
        sql += ",FC2_079 =  " & Decimal.Parse(cm.Round(FC2_079.Text, 0, 1)).ToString & ""
        sql += ",FC2_078 =  " & Decimal.Parse(cm.Round(FC2_078.Text, 0, 1)).ToString & ""
        sql += ",FC2_074 =  " & Decimal.Parse(cm.Round(FC2_074.Text, 0, 1)).ToString & ""
        sql += ",FC2_075 =  " & Decimal.Parse(cm.Round(FC2_075.Text, 0, 1)).ToString & ""
        sql += ",FC2_076 =  " & Decimal.Parse(cm.Round(FC2_076.Text, 0, 1)).ToString & ""
        sql += ",FC2_080 = '" & cm.SanitizeSQL(FC2_080.Text) & "'"
        sql += ",FC2_081 =  " & Decimal.Parse(FC2_081.Text).ToString & ""
        sql += ",FC2_082 =  " & Decimal.Parse(FC2_082.Text).ToString & ""
        sql += ",FC2_083 =  " & Decimal.Parse(cm.Round(FC2_083.Text, 0, 1)).ToString & ""
        sql += ",FC2_089 =  " & Decimal.Parse(cm.Round(FC2_089.Text, 0, 1)).ToString & ""
        sql += ",FC2_088 =  " & Decimal.Parse(cm.Round(FC2_088.Text, 0, 1)).ToString & ""
        sql += ",FC2_084 =  " & Decimal.Parse(cm.Round(FC2_084.Text, 0, 1)).ToString & ""
        sql += ",FC2_085 =  " & Decimal.Parse(cm.Round(FC2_085.Text, 0, 1)).ToString & ""
        sql += ",FC2_086 =  " & Decimal.Parse(cm.Round(FC2_086.Text, 0, 1)).ToString & ""
        sql += ",FC2_090 = '" & cm.SanitizeSQL(FC2_090.Text) & "'"
        sql += ",FC2_091 =  " & Decimal.Parse(FC2_091.Text).ToString & ""
        sql += ",FC2_092 =  " & Decimal.Parse(FC2_092.Text).ToString & ""
        sql += ",FC2_093 =  " & Decimal.Parse(cm.Round(FC2_093.Text, 0, 1)).ToString & ""
        sql += ",FC2_099 =  " & Decimal.Parse(cm.Round(FC2_099.Text, 0, 1)).ToString & ""
        sql += ",FC2_098 =  " & Decimal.Parse(cm.Round(FC2_098.Text, 0, 1)).ToString & ""
        sql += ",FC2_094 =  " & Decimal.Parse(cm.Round(FC2_094.Text, 0, 1)).ToString & ""
        sql += ",FC2_095 =  " & Decimal.Parse(cm.Round(FC2_095.Text, 0, 1)).ToString & ""
        sql += ",FC2_096 =  " & Decimal.Parse(cm.Round(FC2_096.Text, 0, 1)).ToString & ""
        ' The 10x group has the same eight numeric columns as the others but no 110 text column,
        ' so it ends without a quoted value.
        sql += ",FC2_101 =  " & Decimal.Parse(FC2_101.Text).ToString & ""
        sql += ",FC2_102 =  " & Decimal.Parse(FC2_102.Text).ToString & ""
        sql += ",FC2_103 =  " & Decimal.Parse(cm.Round(FC2_103.Text, 0, 1)).ToString & ""
        sql += ",FC2_109 =  " & Decimal.Parse(cm.Round(FC2_109.Text, 0, 1)).ToString & ""
        sql += ",FC2_108 =  " & Decimal.Parse(cm.Round(FC2_108.Text, 0, 1)).ToString & ""
        sql += ",FC2_104 =  " & Decimal.Parse(cm.Round(FC2_104.Text, 0, 1)).ToString & ""
        sql += ",FC2_105 =  " & Decimal.Parse(cm.Round(FC2_105.Text, 0, 1)).ToString & ""
        sql += ",FC2_106 =  " & Decimal.Parse(cm.Round(FC2_106.Text, 0, 1)).ToString & ""
        ' The row's UPDCHK is set to gupdchk(0) while the WHERE below requires it to still equal
        ' gupdchk(1). If UPDCHK has changed since it was read, no row matches and the UPDATE
        ' changes nothing.
        sql += ",UPDCHK = '" & gupdchk(0) & "'"
        ' The row is found by TCD, HCD, TUKI (quoted), 区分 and DIV. The same key columns are used
        ' by the DELETE in 戻るボタン_Click.
        sql += "  where TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "" & " " & " and  HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "" & " " & " and  TUKI =  '" & gﾈﾝｹﾞﾂ & "'" & " " & " and  区分 =  " & gikbn1 & "" & " And DIV = " & gdiv & ""
        sql += " AND UPDCHK = '" & gupdchk(1) & "';"

        Return sql

    End Function

    ''' <summary>
    ''' Handles the register click. Gamen_Check failing ends the click before any database work.
    ''' Otherwise a single transaction runs Data_Update, the ClsKousing steps and Data_Set, then
    ''' commits. Any exception rolls the transaction back, restores the update-check values, logs
    ''' the error and shows an alert. Disconnect runs in every case.
    ''' </summary>
    Protected Sub 登録ボタン_Click(sender As Object, e As EventArgs) Handles 登録ボタン.Click

        Dim cn As New OdbcDbIf
        ' Nine empty slots, matching the nine elements copied from gupdchk just below.
        Dim ary() As String = {String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty}
        ' Gives the current method's name, "登録ボタン_Click", which is used as the log's method field
        ' and as the alert title on failure.
        Dim procName As String = System.Reflection.MethodBase.GetCurrentMethod.Name

        If Gamen_Check() = False Then
            Exit Sub
        End If

        ' Saves gupdchk before any database work so the Catch can put it back. This runs outside
        ' the Try, so if gupdchk has fewer than nine elements the ArgumentException is not caught
        ' here.
        Array.Copy(gupdchk, ary, 9)

        Try

            cn.Connect("kokuho")

            ' Everything up to CommitTransaction shares this transaction, so a failure in any step
            ' before commit rolls all of it back.
            cn.BeginTransaction()

            'データ更新
            Data_Update(cn)

            'データ取得
            Dim dao As New ClsKousing(cn)

            ' The year, month and both codes are copied into the ClsKousing object before any of
            ' its methods run. Its constructor is given the open connection.
            dao.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
            dao.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            dao.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            dao.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ

            ' F_02更新2 runs for every 区分. The three 集 steps run only for 1 to 4, and F_02COPY only
            ' for 1. For example, gikbn1 = 1 runs all five calls, 3 runs four, and 0 or 5 runs
            ' only F_02更新2.
            dao.F_02更新2(gikbn1)

            If gikbn1 = 1 Or gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 4 Then
                dao.F_02集1(gdiv)
                dao.F_02集2(gdiv)
                dao.F_02集3(gdiv)
            End If

            If gikbn1 = 1 Then
                dao.F_02COPY()
            End If

            Data_Set(cn)

            ' OnClientClick is cleared only after a successful commit. 戻るボタン_Click reads the empty
            ' value as a finished registration and skips deleting the row.
            cn.CommitTransaction()
            '前月戻るボタンクリック
            戻るボタン.OnClientClick = ""

            ' The alert's first line is "データ登録" and its second line is the success message.
            JMsgBox("データ登録", "入力したデータを登録しました。")

            戻るボタン.Focus()

        Catch ex As Exception

            ' Puts back the nine values saved before the Try and clears slot 0. The result is
            ' stored in Session("UpdChk") so the next request sees it.
            Array.Copy(ary, gupdchk, 9)
            gupdchk(0) = String.Empty
            Session("UpdChk") = gupdchk
            cn.RollbackTransaction()

            ' The client IP and the browser name plus version are written to the error log
            ' together with the user id, page name, method name and exception details.
            Dim ipadr As String = System.Web.HttpContext.Current.Request.UserHostAddress

            Dim AgentStr As String = Request.Browser.Browser + Request.Browser.Version

            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, ipadr, AgentStr, guserid, "F_02画面2", procName, ex.Source, ex.Message))

            ' Shows the method name and the exception text in the alert. JMsgBox removes quotes
            ' and line breaks from the text first.
            JMsgBox(procName, ex.Message)

        Finally

            ' Runs after either a commit or a rollback, so the connection is closed on both paths.
            cn.Disconnect()

        End Try

    End Sub

    Protected Sub 戻るボタン_Click(sender As Object, e As EventArgs) Handles 戻るボタン.Click

        Dim strTit As String = "入力処理"
        Dim sMode As Integer = 0
        Dim pgID As String = ""

        Select Case gdiv
            Case 1
                strTit += "　Ｆ表（家族）_医科・入院"
                pgID = "FLG27"
            Case 2
                strTit += "　Ｆ表（家族）_医科・入院外"
                pgID = "FLG28"
            Case 3
                strTit += "　Ｆ表（家族）_歯科・入院"
                pgID = "FLG29"
            Case 4
                strTit += "　Ｆ表（家族）_歯科・入院外"
                pgID = "FLG30"
            Case 5
                strTit += "　Ｆ表（家族）_調剤"
                pgID = "FLG31"
            Case 6
                strTit += "　Ｆ表（家族）_訪問看護"
                pgID = "FLG32"
            Case 7
                strTit += "　Ｆ表（家族）_医科・食事療養費"
                pgID = "FLG33"
            Case 8
                strTit += "　Ｆ表（家族）_歯科・食事療養費"
                pgID = "FLG34"
        End Select

        Select Case gikbn1
            Case 0
                strTit += "（全体）"
                sMode = 20
            Case 1
                strTit += "（一般分）"
                sMode = 21
            Case 2
                strTit += "（70一般）"
                sMode = 22
            Case 3
                strTit += "（70現役）"
                sMode = 23
            Case 4
                strTit += "（未就学）"
                sMode = 24
            Case 5
                strTit += "（前高齢）"
                sMode = 25
        End Select

        ' An empty OnClientClick, kept from the postback where registration committed, means the
        ' data was saved. Any other value means the user is leaving without registering.
        If 戻るボタン.OnClientClick = "" Then
            '前月戻るボタンクリック

            Dim dao As New TanClass
            dao.TTS画(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, 0)

            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報", strTit, "")

        Else
            Dim cn As New OdbcDbIf
            Dim strSQL As String

            ' The DELETE uses the same key columns as the UPDATE's WHERE, but without the UPDCHK
            ' condition.
            strSQL = "Delete From FC_02 Where TUKI ='" & gﾈﾝｹﾞﾂ & "'"
            strSQL += " And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & ""
            strSQL += " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & ""
            strSQL += " And DIV = " & gdiv & ""
            strSQL += " And 区分 = " & gikbn1 & ";"

            ' The row is deleted only when cm.Refer2 returns 0 for this pgID and key. Note that
            ' this lookup uses sMode (20–25) for DIV, not gdiv. Any other result keeps the row.
            If cm.Refer2("東単有無表", pgID, "TUKI ='" & gﾈﾝｹﾞﾂ & "'" & " And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & sMode, "") = 0 Then

                ' The connection is opened only on this path. There is no Catch, so a failure
                ' skips the cancel log and the redirect, but Finally still disconnects and
                ' disposes the connection.
                Try
                    cn.Connect("kokuho")

                    cn.ExecuteSql5(strSQL, -1)

                Finally
                    cn.Disconnect()
                    cn.Dispose()
                End Try
            End If

            'データを更新せず終了
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報", strTit & "（キャンセル）", "")

        End If

        ' Returns to the menu saved in the session, or to TGMENU.aspx when none is set.
        If gmenu = "" Then
            Response.Redirect("TGMENU.aspx")
        Else
            Response.Redirect(gmenu)
        End If

    End Sub

#Region "  POPUP SUB"

    ''' <summary>
    ''' Opens a 900x750 window for pName when the page loads in the browser. pTitle is used as the
    ''' window name.
    ''' </summary>
    Private Sub Window_Open(ByVal pName As String,
                            Optional ByVal pTitle As String = "印刷画面")

        Dim r As New Random
        Dim windowScript As String
        windowScript = "<script type='text/javascript'>window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>"
        ' Each call gets a five-digit random key, so separate calls usually register separate
        ' scripts. For example, r.Next returning 42 gives "Key00042". If two calls draw the same
        ' key, only the first script is registered.
        ClientScript.RegisterStartupScript(Me.GetType(), "Key" & r.Next(99999).ToString("00000"), windowScript)

    End Sub

    '--------------------------------------------
    '--- 2行対応　エラーメッセージ用JAVA対応
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)

        ' Removes CR, LF and both quote characters from pMsg2 only, so the text cannot end the
        ' JavaScript string literal early or break it across lines.
        pMsg2 = pMsg2.Replace(vbCr, "")
        pMsg2 = pMsg2.Replace(vbLf, "")
        pMsg2 = pMsg2.Replace("'", "")
        pMsg2 = pMsg2.Replace(Chr(34), "")

        ' The key "Mess1" is fixed. ClientScript registers only the first block for a given type
        ' and key, so a second call in the same request adds no second alert.
        ClientScript.RegisterClientScriptBlock(Me.GetType(), "Mess1", "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>")

    End Sub

#End Region

End Class
End Namespace
