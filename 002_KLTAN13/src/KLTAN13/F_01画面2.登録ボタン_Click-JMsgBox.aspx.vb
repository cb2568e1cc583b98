' Saves the figures typed into this page into one FC_01 row and handles leaving the page. The
' register click first checks the screen and saves a copy of the update-check keys. It then runs
' the update work and follow-up steps in one ODBC transaction, and after commit it clears the
' return button's client script. The return click reads that script: if it is empty it records the
' save, otherwise it may delete the row and records a cancel, then redirects to the menu. Both
' handlers key everything on the page-level values gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, gikbn1
' and gdiv, and on the gupdchk array kept in session.
Namespace KLTAN13
Partial Public Class F_01画面2
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Builds the UPDATE text one column at a time from the textboxes. Decimal.Parse throws on
    ''' empty or non-numeric text, so one bad box means no statement is returned.
    ''' </summary>
    Private Function Sql_Update_Set_01() As String
        '***** 新しい内容を設定する部分を作る (受診者数・給付状況）

        Dim SQLa As String = "UPDATE FC_01 SET "

        '                    '***** (前期高齢分）
        SQLa = SQLa & " FC1_011 =  " & Decimal.Parse(FC1_011.Text).ToString
        SQLa = SQLa & ",FC1_012 =  " & Decimal.Parse(FC1_012.Text).ToString
        ' Within each group of ten, columns ending in 1 and 2 are parsed as typed. Columns ending
        ' in 3, 9, 8, 4, 5 and 6 first pass through cm.Round with 0 and 1.
        SQLa = SQLa & ",FC1_013 =  " & Decimal.Parse(cm.Round(FC1_013.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_019 =  " & Decimal.Parse(cm.Round(FC1_019.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_018 =  " & Decimal.Parse(cm.Round(FC1_018.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_014 =  " & Decimal.Parse(cm.Round(FC1_014.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_015 =  " & Decimal.Parse(cm.Round(FC1_015.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_016 =  " & Decimal.Parse(cm.Round(FC1_016.Text, 0, 1)).ToString
        ' The column ending in 0 is the only text column in a group, so it is the only value put
        ' in single quotes, after cm.SanitizeSQL; numeric values go in bare.
        SQLa = SQLa & ",FC1_020 = '" & cm.SanitizeSQL(FC1_020.Text) & "'"

        SQLa = SQLa & ",FC1_021 =  " & Decimal.Parse(FC1_021.Text).ToString
        SQLa = SQLa & ",FC1_022 =  " & Decimal.Parse(FC1_022.Text).ToString
        SQLa = SQLa & ",FC1_023 =  " & Decimal.Parse(cm.Round(FC1_023.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_029 =  " & Decimal.Parse(cm.Round(FC1_029.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_028 =  " & Decimal.Parse(cm.Round(FC1_028.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_024 =  " & Decimal.Parse(cm.Round(FC1_024.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_025 =  " & Decimal.Parse(cm.Round(FC1_025.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_026 =  " & Decimal.Parse(cm.Round(FC1_026.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_030 = '" & cm.SanitizeSQL(FC1_030.Text) & "'"

        SQLa = SQLa & ",FC1_031 =  " & Decimal.Parse(FC1_031.Text).ToString
        SQLa = SQLa & ",FC1_032 =  " & Decimal.Parse(FC1_032.Text).ToString
        SQLa = SQLa & ",FC1_033 =  " & Decimal.Parse(cm.Round(FC1_033.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_039 =  " & Decimal.Parse(cm.Round(FC1_039.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_038 =  " & Decimal.Parse(cm.Round(FC1_038.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_034 =  " & Decimal.Parse(cm.Round(FC1_034.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_035 =  " & Decimal.Parse(cm.Round(FC1_035.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_036 =  " & Decimal.Parse(cm.Round(FC1_036.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_040 = '" & cm.SanitizeSQL(FC1_040.Text) & "'"

        SQLa = SQLa & ",FC1_041 =  " & Decimal.Parse(FC1_041.Text).ToString
        SQLa = SQLa & ",FC1_042 =  " & Decimal.Parse(FC1_042.Text).ToString
        SQLa = SQLa & ",FC1_043 =  " & Decimal.Parse(cm.Round(FC1_043.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_049 =  " & Decimal.Parse(cm.Round(FC1_049.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_048 =  " & Decimal.Parse(cm.Round(FC1_048.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_044 =  " & Decimal.Parse(cm.Round(FC1_044.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_045 =  " & Decimal.Parse(cm.Round(FC1_045.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_046 =  " & Decimal.Parse(cm.Round(FC1_046.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_050 = '" & cm.SanitizeSQL(FC1_050.Text) & "'"
        SQLa = SQLa & ",FC1_051 =  " & Decimal.Parse(FC1_051.Text).ToString
        SQLa = SQLa & ",FC1_052 =  " & Decimal.Parse(FC1_052.Text).ToString
        SQLa = SQLa & ",FC1_053 =  " & Decimal.Parse(cm.Round(FC1_053.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_059 =  " & Decimal.Parse(cm.Round(FC1_059.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_058 =  " & Decimal.Parse(cm.Round(FC1_058.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_054 =  " & Decimal.Parse(cm.Round(FC1_054.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_055 =  " & Decimal.Parse(cm.Round(FC1_055.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_056 =  " & Decimal.Parse(cm.Round(FC1_056.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_060 = '" & cm.SanitizeSQL(FC1_060.Text) & "'"

        SQLa = SQLa & ",FC1_061 =  " & Decimal.Parse(FC1_061.Text).ToString
        SQLa = SQLa & ",FC1_062 =  " & Decimal.Parse(FC1_062.Text).ToString
        SQLa = SQLa & ",FC1_063 =  " & Decimal.Parse(cm.Round(FC1_063.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_069 =  " & Decimal.Parse(cm.Round(FC1_069.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_068 =  " & Decimal.Parse(cm.Round(FC1_068.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_064 =  " & Decimal.Parse(cm.Round(FC1_064.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_065 =  " & Decimal.Parse(cm.Round(FC1_065.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_066 =  " & Decimal.Parse(cm.Round(FC1_066.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_070 = '" & cm.SanitizeSQL(FC1_070.Text) & "'"

        SQLa = SQLa & ",FC1_071 =  " & Decimal.Parse(FC1_071.Text).ToString
        SQLa = SQLa & ",FC1_072 =  " & Decimal.Parse(FC1_072.Text).ToString
        SQLa = SQLa & ",FC1_073 =  " & Decimal.Parse(cm.Round(FC1_073.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_079 =  " & Decimal.Parse(cm.Round(FC1_079.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_078 =  " & Decimal.Parse(cm.Round(FC1_078.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_074 =  " & Decimal.Parse(cm.Round(FC1_074.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_075 =  " & Decimal.Parse(cm.Round(FC1_075.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_076 =  " & Decimal.Parse(cm.Round(FC1_076.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_080 = '" & cm.SanitizeSQL(FC1_080.Text) & "'"

        SQLa = SQLa & ",FC1_081 =  " & Decimal.Parse(FC1_081.Text).ToString
        SQLa = SQLa & ",FC1_082 =  " & Decimal.Parse(FC1_082.Text).ToString
        SQLa = SQLa & ",FC1_083 =  " & Decimal.Parse(cm.Round(FC1_083.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_089 =  " & Decimal.Parse(cm.Round(FC1_089.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_088 =  " & Decimal.Parse(cm.Round(FC1_088.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_084 =  " & Decimal.Parse(cm.Round(FC1_084.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_085 =  " & Decimal.Parse(cm.Round(FC1_085.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_086 =  " & Decimal.Parse(cm.Round(FC1_086.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_090 = '" & cm.SanitizeSQL(FC1_090.Text) & "'"

        ' The last two groups stop at column 6 and set no text column, so there is no FC1_100 or
        ' FC1_110.
        SQLa = SQLa & ",FC1_091 =  " & Decimal.Parse(FC1_091.Text).ToString
        SQLa = SQLa & ",FC1_092 =  " & Decimal.Parse(FC1_092.Text).ToString
        SQLa = SQLa & ",FC1_093 =  " & Decimal.Parse(cm.Round(FC1_093.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_099 =  " & Decimal.Parse(cm.Round(FC1_099.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_098 =  " & Decimal.Parse(cm.Round(FC1_098.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_094 =  " & Decimal.Parse(cm.Round(FC1_094.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_095 =  " & Decimal.Parse(cm.Round(FC1_095.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_096 =  " & Decimal.Parse(cm.Round(FC1_096.Text, 0, 1)).ToString

        SQLa = SQLa & ",FC1_101 =  " & Decimal.Parse(FC1_101.Text).ToString
        SQLa = SQLa & ",FC1_102 =  " & Decimal.Parse(FC1_102.Text).ToString
        SQLa = SQLa & ",FC1_103 =  " & Decimal.Parse(cm.Round(FC1_103.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_109 =  " & Decimal.Parse(cm.Round(FC1_109.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_108 =  " & Decimal.Parse(cm.Round(FC1_108.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_104 =  " & Decimal.Parse(cm.Round(FC1_104.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_105 =  " & Decimal.Parse(cm.Round(FC1_105.Text, 0, 1)).ToString
        SQLa = SQLa & ",FC1_106 =  " & Decimal.Parse(cm.Round(FC1_106.Text, 0, 1)).ToString

        ' UPDCHK is set to the new key gupdchk(0), while the WHERE below requires the stored value
        ' to still equal gupdchk(1). If the row's key has changed since it was read, the statement
        ' matches no row.
        SQLa = SQLa & ",UPDCHK = '" & gupdchk(0) & "'"

        ' TCD, HCD, 区分 and DIV are written as bare numbers and TUKI as a quoted string. For
        ' example, gikbn1 = 2 and gdiv = 5 end this part with "区分 = 2 And DIV = 5".
        SQLa = SQLa & "  where TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "  and  HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "  and  TUKI =  '" & gﾈﾝｹﾞﾂ & "'  and  区分 =  " & gikbn1 & " And DIV = " & gdiv
        SQLa = SQLa & " AND UPDCHK = '" & gupdchk(1) & "';"

        ' The returned text already ends with a semicolon.
        Return SQLa
    End Function

    Protected Sub 登録ボタン_Click(sender As Object, e As EventArgs) Handles 登録ボタン.Click
        Dim cn = New OdbcDbIf
        ' An upper bound of 8 gives nine elements, matching the nine copied from gupdchk below.
        ' That copy lets the catch block put the keys back after a failure.
        Dim hold_updchk(8) As String
        ' 現在実行中のメソッド名
        Dim Method As String
        ' The method name becomes the processing name in the error log and the title of the error
        ' alert.
        Method = System.Reflection.MethodBase.GetCurrentMethod().Name   ' 現在実行中のメソッド名

        '=== 画面データチェック ====================================================
        If Gamen_Check() = False Then Exit Sub
        '=== 画面データチェック ====================================================

        Array.Copy(gupdchk, hold_updchk, 9)

        Try

            '***** データベースに接続
            cn.Connect("kokuho")
            ' Everything from Data_Update through Data_Set runs in this one transaction. It is
            ' committed only if every step returns without throwing.
            cn.BeginTransaction()

            ' Updateする 
            Data_Update(cn)
            ' ClsKousing is given the same connection, so its work runs inside the open
            ' transaction. The four key values are copied onto it before F_01更新2 is called.
            Dim KS As New ClsKousing(cn)


            KS.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
            KS.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            KS.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            KS.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            KS.F_01更新2(gikbn1)
            ' The three F_01集 steps run only for categories 1 to 3, and F_01COPY runs only for 1.
            ' Categories 0, 4 and 5 get F_01更新2 alone.
            If gikbn1 = 1 Or gikbn1 = 2 Or gikbn1 = 3 Then
                KS.F_01集1(gdiv)
                KS.F_01集2(gdiv)
                KS.F_01集3(gdiv)
            End If
            If gikbn1 = 1 Then
                KS.F_01COPY()
            End If

            Data_Set(cn)
            ' The return button's client script is cleared only after commit. 戻るボタン_Click treats
            ' an empty OnClientClick as saved and then takes the no-delete path.
            cn.CommitTransaction()
            戻るボタン.OnClientClick = ""
            'メッセージ表示
            JMsgBox("データ登録", "入力したデータを登録しました。")
            戻るボタン.Focus()

        Catch ex As Exception
            ' 更新キー復元
            Array.Copy(hold_updchk, gupdchk, 9)
            ' The saved keys are copied back, but the first key is blanked. The whole array is
            ' then stored in Session("UpdChk") so the next postback reads this state.
            gupdchk(0) = String.Empty
            '更新キー再設定
            Session("UpdChk") = gupdchk
            ' ロールバック
            cn.RollbackTransaction()
            'エラーデータ記録
            Dim sHostAddress As String = System.Web.HttpContext.Current.Request.UserHostAddress
            ' Browser name and version are joined with no separator, so "Chrome" and "120.0" are
            ' logged as "Chrome120.0".
            Dim sBrowser As String = Request.Browser.Browser + Request.Browser.Version
            '<引数> 1:IPアドレス 2:ブラウザ 3:ユーザーID 4:画面名 5:処理名 6:エラー発生元 7:エラーメッセージ
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, sHostAddress, sBrowser, guserid, "F_01画面2", Method, ex.Source, ex.Message))
            ' ｴﾗｰﾒｯｾｰｼﾞ
            JMsgBox(Method, ex.Message)

        Finally
            ' The connection is closed on both the success path and the failure path.
            cn.Disconnect()
        End Try

    End Sub
    '****************************************
    '***** 戻るボタン処理              *****
    '****************************************
    Protected Sub 戻るボタン_Click(sender As Object, e As EventArgs) Handles 戻るボタン.Click
        ' pgid ends up as the page name sent to Log_Put. pflg and pdiv pick the flag column and
        ' row read from 東単有無表.
        Dim pgid As String
        Dim pdiv As Integer
        Dim pflg As String

        pgid = "入力処理"
        pdiv = 0
        pflg = ""

        ' gdiv 1 to 8 maps to flag columns FLG19 to FLG26, which is gdiv plus 18; for example,
        ' gdiv 3 gives FLG21. Any other value leaves pflg empty.
        Select Case gdiv
            Case 1
                pgid = pgid & "　Ｆ表（本人）_医科・入院"
                pflg = "FLG19"
            Case 2
                pgid = pgid & "　Ｆ表（本人）_医科・入院外"
                pflg = "FLG20"
            Case 3
                pgid = pgid & "　Ｆ表（本人）_歯科・入院"
                pflg = "FLG21"
            Case 4
                pgid = pgid & "　Ｆ表（本人）_歯科・入院外"
                pflg = "FLG22"
            Case 5
                pgid = pgid & "　Ｆ表（本人）_調剤"
                pflg = "FLG23"
            Case 6
                pgid = pgid & "　Ｆ表（本人）_訪問看護"
                pflg = "FLG24"
            Case 7
                pgid = pgid & "　Ｆ表（本人）_医科・食事療養費"
                pflg = "FLG25"
            Case 8
                pgid = pgid & "　Ｆ表（本人）_歯科・食事療養費"
                pflg = "FLG26"
        End Select
        ' gikbn1 0 to 5 maps to pdiv 20 to 25, which is gikbn1 plus 20. Any other value leaves
        ' pdiv at 0 and adds no suffix to pgid.
        Select Case gikbn1
            Case 0
                pgid = pgid & "（全体）"
                pdiv = 20
            Case 1
                pgid = pgid & "（一般分）"
                pdiv = 21
            Case 2
                pgid = pgid & "（70一般）"
                pdiv = 22
            Case 3
                pgid = pgid & "（70現役）"
                pdiv = 23
            Case 4
                pgid = pgid & "（未就学）"
                pdiv = 24
            Case 5
                pgid = pgid & "（前高齢）"
                pdiv = 25
        End Select


        ' An empty script means the register click committed in this page's life. In that case
        ' TTS画 is called with the row key and 0, and a plain history entry is written.
        If 戻るボタン.OnClientClick = "" Then
            Dim ST As New TanClass

            ST.TTS画(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, 0)
            '↓  修正履歴のデータ登録
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報", pgid, "")

        Else

            Dim Cn = New OdbcDbIf

            ' The delete uses the same row key as the update, but without the UPDCHK condition.
            Dim Sqlstr As String: Sqlstr = "Delete From FC_01 Where TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & gdiv & " And 区分 = " & gikbn1 & ";"
            '東単有無表の確認
            Dim sFLGVal As Decimal = cm.Refer2("東単有無表", pflg, "TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & pdiv, "")

            ' The row is deleted only when the flag read from 東単有無表 is 0. For example, gdiv 2 with
            ' gikbn1 1 reads FLG20 from the row with DIV = 21.
            If sFLGVal = 0 Then        '偶数・・・世帯ページなし

                Try
                    ' This uses its own connection with no transaction. An exception in the delete
                    ' reaches the caller after Finally, skipping the cancel log and the redirect.
                    Cn.Connect("kokuho")
                    Cn.ExecuteSql5(Sqlstr, -1)
                Finally
                    Cn.Disconnect()
                    Cn.Dispose()
                End Try
            End If

            '↓  修正履歴のデータ登録
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報", pgid & "（キャンセル）", "")

        End If

        ' When no return page was stored in gmenu, the user goes to TGMENU.aspx.
        If gmenu = "" Then
            Response.Redirect("TGMENU.aspx")
        Else
            Response.Redirect(gmenu)
        End If


    End Sub
    Private Sub Window_Open(pName As String, Optional pTitle As String = "印刷画面")
        Dim rndObj As New System.Random()
        ' Next(99999) gives 0 to 99998, formatted to five digits, so 42 becomes "Key00042". Each
        ' call gets its own script key unless two random values collide.
        Dim key As Integer = rndObj.Next(99999)
        ClientScript.RegisterStartupScript(Me.GetType(), "Key" & key.ToString("00000"), "<script type='text/javascript'>window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>")

    End Sub
    '***** メッセージボックス(Java_Script) JMsgBox("タイトル","メッセージ")
    Private Sub JMsgBox(pMsg1 As String, pMsg2 As String)
        ' Carriage returns, line feeds and both kinds of quote are removed from the message so it
        ' cannot end the single-quoted JavaScript string early.
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        ' The script key is fixed as "Mess1". Since ClientScript registers a given type and key
        ' only once per page, only the first JMsgBox in a request produces an alert.
        ClientScript.RegisterClientScriptBlock(Me.GetType, "Mess1", "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>")
    End Sub
End Class
End Namespace
