' Code-behind for a single-record entry page. On first load it checks the session, copies the
' parameter structure into page-level values, and sets which fields are read-only or hidden. It
' then shows the year, category title and prefecture/insurer names, loads the record through
' Data_Set and puts focus on the first editable text box. Data_Set has two forms: one opens and
' closes its own "kokuho" connection and reports errors with JMsgBox, and the other uses a
' connection the caller owns, logs the error and rethrows. Data_Update writes a new stamp into
' gupdchk and runs the update; only on success does it copy the stamp to gupdchk(1) and store the
' array back in Session("UpdChk").
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class V03画面03
    Inherits System.Web.UI.Page

#Region "        Page_Load"
    ''' <summary>
    ''' 初期表示処理
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベントソース情報</param>
    ''' <remarks></remarks>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Without Session("Param") the user is sent to the login page in timeout mode. The
        ' one-argument Response.Redirect ends the response, so the copies below are not reached
        ' with an empty pm.
        If Session("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            ' Every page-level value assigned below comes from this structure, and it is re-read
            ' on each postback as well as on the first load.
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If

        guserid = pm.guserid                    'ユーザＩＤ
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ          '都道府県番号
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ          '保険者番号
        gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ                      '対象年月
        gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ                        '年度
        gdiv = pm.gdiv
        gmenu = pm.gmenu                        '「出力対象」「操作対象」「検索対象」
        gikbn1 = pm.gikbn1                      '入力情報区分
        gikbn2 = pm.gikbn2
        gikbn3 = pm.gikbn3
        gskbn1 = pm.gskbn1                      '招集情報区分
        gskbn2 = pm.gskbn2
        gskbn3 = pm.gskbn3
        ' Builds a fixed-width key from year, month, prefecture, insurer and division. For
        ' example, a year value in 2023, month 202305, prefecture 13, insurer 5 and gdiv 1 give
        ' "2023" & "202305" & "13" & "005" & "01" = "20232023051300501", which is 17 characters.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")
        ' The update-check array survives between requests only through the session. Data_Update
        ' writes elements 0 and 1, so the array must already exist with at least two elements
        ' before an update runs.
        If Not (Session("UpdChk") Is Nothing) Then
            gupdchk = CType(Session("UpdChk"), String())
        End If

        ' Layout, labels and the initial data load happen only on the first request. On postbacks
        ' the user's edits in the text boxes are kept rather than overwritten by Data_Set.
        If Not IsPostBack Then

            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"

            ﾈﾝﾄﾞ.Visible = False
            ﾈﾝｹﾞﾂ.Visible = False
            明細表題区分１.Visible = False
            ' DIV is both read-only and hidden, yet it still receives the onfocus handler further
            ' down.
            DIV.ReadOnly = True
            DIV.Visible = False
            明細表題区分２.Visible = False
            ' These fields are shown but cannot be typed into: VN3_121–128, every tenth field from
            ' 133 to 213, and VN3_221–228. Because they are read-only, the focus search at the end
            ' skips them.
            VN3_121.ReadOnly = True
            VN3_122.ReadOnly = True
            VN3_123.ReadOnly = True
            VN3_124.ReadOnly = True
            VN3_125.ReadOnly = True
            VN3_126.ReadOnly = True
            VN3_127.ReadOnly = True
            VN3_128.ReadOnly = True
            VN3_133.ReadOnly = True
            VN3_143.ReadOnly = True
            VN3_153.ReadOnly = True
            VN3_163.ReadOnly = True
            VN3_173.ReadOnly = True
            VN3_183.ReadOnly = True
            VN3_193.ReadOnly = True
            VN3_203.ReadOnly = True
            VN3_213.ReadOnly = True

            VN3_221.ReadOnly = True
            VN3_222.ReadOnly = True
            VN3_223.ReadOnly = True
            VN3_224.ReadOnly = True
            VN3_225.ReadOnly = True
            VN3_226.ReadOnly = True
            VN3_227.ReadOnly = True
            VN3_228.ReadOnly = True

            ' For any input category other than 0, the fourth-column fields are hidden: 104, 124
            ' and every tenth field from 134 to 214, plus 224. Hidden boxes also drop out of the
            ' focus search.
            If gikbn1 <> 0 Then
                VN3_104.Visible = False
                VN3_124.Visible = False
                VN3_134.Visible = False
                VN3_144.Visible = False
                VN3_154.Visible = False
                VN3_164.Visible = False
                VN3_174.Visible = False
                VN3_184.Visible = False
                VN3_194.Visible = False
                VN3_204.Visible = False
                VN3_214.Visible = False

                VN3_224.Visible = False
            End If

            ' On focus the browser selects the whole value, so typing replaces the existing
            ' contents instead of appending to them.
            DIV.Attributes.Add("onfocus", "this.select();")
            VN3_101.Attributes.Add("onfocus", "this.select();")
            VN3_102.Attributes.Add("onfocus", "this.select();")
            VN3_104.Attributes.Add("onfocus", "this.select();")
            VN3_105.Attributes.Add("onfocus", "this.select();")
            VN3_106.Attributes.Add("onfocus", "this.select();")
            VN3_107.Attributes.Add("onfocus", "this.select();")
            VN3_108.Attributes.Add("onfocus", "this.select();")
            VN3_111.Attributes.Add("onfocus", "this.select();")
            VN3_115.Attributes.Add("onfocus", "this.select();")
            VN3_116.Attributes.Add("onfocus", "this.select();")
            VN3_118.Attributes.Add("onfocus", "this.select();")
            VN3_121.Attributes.Add("onfocus", "this.select();")
            VN3_122.Attributes.Add("onfocus", "this.select();")
            VN3_123.Attributes.Add("onfocus", "this.select();")
            VN3_124.Attributes.Add("onfocus", "this.select();")
            VN3_125.Attributes.Add("onfocus", "this.select();")
            VN3_126.Attributes.Add("onfocus", "this.select();")
            VN3_127.Attributes.Add("onfocus", "this.select();")
            VN3_128.Attributes.Add("onfocus", "this.select();")
            VN3_130.Attributes.Add("onfocus", "this.select();")
            VN3_131.Attributes.Add("onfocus", "this.select();")
            VN3_132.Attributes.Add("onfocus", "this.select();")
            VN3_133.Attributes.Add("onfocus", "this.select();")
            VN3_134.Attributes.Add("onfocus", "this.select();")
            VN3_135.Attributes.Add("onfocus", "this.select();")
            VN3_136.Attributes.Add("onfocus", "this.select();")
            VN3_137.Attributes.Add("onfocus", "this.select();")
            VN3_138.Attributes.Add("onfocus", "this.select();")
            VN3_140.Attributes.Add("onfocus", "this.select();")
            VN3_141.Attributes.Add("onfocus", "this.select();")
            VN3_142.Attributes.Add("onfocus", "this.select();")
            VN3_143.Attributes.Add("onfocus", "this.select();")
            VN3_144.Attributes.Add("onfocus", "this.select();")
            VN3_145.Attributes.Add("onfocus", "this.select();")
            VN3_146.Attributes.Add("onfocus", "this.select();")
            VN3_147.Attributes.Add("onfocus", "this.select();")
            VN3_148.Attributes.Add("onfocus", "this.select();")
            VN3_150.Attributes.Add("onfocus", "this.select();")
            VN3_151.Attributes.Add("onfocus", "this.select();")
            VN3_152.Attributes.Add("onfocus", "this.select();")
            VN3_153.Attributes.Add("onfocus", "this.select();")
            VN3_154.Attributes.Add("onfocus", "this.select();")
            VN3_155.Attributes.Add("onfocus", "this.select();")
            VN3_156.Attributes.Add("onfocus", "this.select();")
            VN3_157.Attributes.Add("onfocus", "this.select();")
            VN3_158.Attributes.Add("onfocus", "this.select();")
            VN3_160.Attributes.Add("onfocus", "this.select();")
            VN3_161.Attributes.Add("onfocus", "this.select();")
            VN3_162.Attributes.Add("onfocus", "this.select();")
            VN3_163.Attributes.Add("onfocus", "this.select();")
            VN3_164.Attributes.Add("onfocus", "this.select();")
            VN3_165.Attributes.Add("onfocus", "this.select();")
            VN3_166.Attributes.Add("onfocus", "this.select();")
            VN3_167.Attributes.Add("onfocus", "this.select();")
            VN3_168.Attributes.Add("onfocus", "this.select();")
            VN3_170.Attributes.Add("onfocus", "this.select();")
            VN3_171.Attributes.Add("onfocus", "this.select();")
            VN3_172.Attributes.Add("onfocus", "this.select();")
            VN3_173.Attributes.Add("onfocus", "this.select();")
            VN3_174.Attributes.Add("onfocus", "this.select();")
            VN3_175.Attributes.Add("onfocus", "this.select();")
            VN3_176.Attributes.Add("onfocus", "this.select();")
            VN3_177.Attributes.Add("onfocus", "this.select();")
            VN3_178.Attributes.Add("onfocus", "this.select();")
            VN3_180.Attributes.Add("onfocus", "this.select();")
            VN3_181.Attributes.Add("onfocus", "this.select();")
            VN3_182.Attributes.Add("onfocus", "this.select();")
            VN3_183.Attributes.Add("onfocus", "this.select();")
            VN3_184.Attributes.Add("onfocus", "this.select();")
            VN3_185.Attributes.Add("onfocus", "this.select();")
            VN3_186.Attributes.Add("onfocus", "this.select();")
            VN3_187.Attributes.Add("onfocus", "this.select();")
            VN3_188.Attributes.Add("onfocus", "this.select();")
            VN3_190.Attributes.Add("onfocus", "this.select();")
            VN3_191.Attributes.Add("onfocus", "this.select();")
            VN3_192.Attributes.Add("onfocus", "this.select();")
            VN3_193.Attributes.Add("onfocus", "this.select();")
            VN3_194.Attributes.Add("onfocus", "this.select();")
            VN3_195.Attributes.Add("onfocus", "this.select();")
            VN3_196.Attributes.Add("onfocus", "this.select();")
            VN3_197.Attributes.Add("onfocus", "this.select();")
            VN3_198.Attributes.Add("onfocus", "this.select();")
            VN3_200.Attributes.Add("onfocus", "this.select();")
            VN3_201.Attributes.Add("onfocus", "this.select();")
            VN3_202.Attributes.Add("onfocus", "this.select();")
            VN3_203.Attributes.Add("onfocus", "this.select();")
            VN3_204.Attributes.Add("onfocus", "this.select();")
            VN3_205.Attributes.Add("onfocus", "this.select();")
            VN3_206.Attributes.Add("onfocus", "this.select();")
            VN3_207.Attributes.Add("onfocus", "this.select();")
            VN3_208.Attributes.Add("onfocus", "this.select();")
            VN3_210.Attributes.Add("onfocus", "this.select();")
            VN3_211.Attributes.Add("onfocus", "this.select();")
            VN3_212.Attributes.Add("onfocus", "this.select();")
            VN3_213.Attributes.Add("onfocus", "this.select();")
            VN3_214.Attributes.Add("onfocus", "this.select();")
            VN3_215.Attributes.Add("onfocus", "this.select();")
            VN3_216.Attributes.Add("onfocus", "this.select();")
            VN3_217.Attributes.Add("onfocus", "this.select();")
            VN3_218.Attributes.Add("onfocus", "this.select();")

            VN3_221.Attributes.Add("onfocus", "this.select();")
            VN3_222.Attributes.Add("onfocus", "this.select();")
            VN3_223.Attributes.Add("onfocus", "this.select();")
            VN3_224.Attributes.Add("onfocus", "this.select();")
            VN3_225.Attributes.Add("onfocus", "this.select();")
            VN3_226.Attributes.Add("onfocus", "this.select();")
            VN3_227.Attributes.Add("onfocus", "this.select();")
            VN3_228.Attributes.Add("onfocus", "this.select();")

            '-- 年月 --
            年月.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度　：　" & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & gﾈﾝｹﾞﾂ.ToString("M月")
            明細表題区分１.Text = If(gdiv = 1, "ひとり親家庭等医療（法制番号８１）", If(gdiv = 2, "大気汚染関連疾病（法制番号８２　自己負担なし）", If(gdiv = 3, "大気汚染関連疾病（法制番号８２　自己負担あり）", If(gdiv = 4, "Ｃ型ウイルス肝炎（法制番号８６）", " "))))
            明細表題区分２.Text = If(gdiv = 4, "（法制番号８５：Ｂ型・Ｃ型ウイルス肝炎経過措置含む）", " ")
            明細表題区分.Text = 明細表題区分１.Text.Substring(0, 明細表題区分１.Text.Length) & 明細表題区分２.Text

            区分名.Text = cm.区分名表示1(gikbn1)

            'ｺｰﾄﾞ表示
            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            ' The name lookups use the zero-padded code text as the filter. For example,
            ' prefecture 5 gives "TCD = 05", and insurer 7 adds " And HCD = 007".
            TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text & " And HCD = " & HCD.Text, "")

            'データセット
            Call Data_Set()

            Dim ctrl As Object
            Dim ctl As Object
            ' Walks only two levels of the control tree: the page's direct children and their
            ' children. Text boxes nested deeper are not examined.
            For Each ctrl In Me.Page.Controls
                For Each ctl In ctrl.Controls
                    Select Case ctl.GetType.ToString
                        Case "System.Web.UI.WebControls.TextBox"
                            ' And does not short-circuit, so both Visible and ReadOnly are read.
                            ' The late-bound ReadOnly access is reached only for TextBox
                            ' instances. Exit For stops the inner loop at the first match within
                            ' the current top-level control.
                            If ctl.Visible = True And ctl.ReadOnly = False Then
                                ctl.Focus()
                                Exit For
                            End If
                    End Select
                Next
            Next
        End If
    End Sub
#End Region

#Region "        Data_Set"
    ''' <summary>
    ''' 画面項目へのデータセット処理（単票）
    ''' </summary>
    ''' <returns>調査済フラグ(true:調査済,false:未調査)</returns>
    ''' <remarks></remarks>
    Private Function Data_Set() As Boolean

        Dim dbReader As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        ' This overload creates and owns its own connection object and always disconnects it in
        ' Finally.
        Dim Db_con As OdbcDbIf = New OdbcDbIf
        Dim rtnVal As Boolean = False

        '   SQL生成
        strSQL = Sql_Select_Set()

        ' The return value does not mean a row was found. It is True whenever the SELECT ran
        ' without an exception, including when there were no rows.
        Try
            '   DBオープン（保険者台帳DB）
            Db_con.Connect("kokuho")

            '   SELECT実行
            dbReader = Db_con.ExecuteSql2(strSQL, -1)
            '   取得データセット
            If dbReader.HasRows = True Then
                ' Only the first row is read. Gamen_Set fills the screen fields from the reader's
                ' current position, so Read must come before it.
                dbReader.Read()
                Call Gamen_Set(dbReader)
            End If

            rtnVal = True
        Catch ex As System.Exception
            ' Errors are shown to the user and swallowed here, so the caller sees only a False
            ' result, not an exception.
            JMsgBox("Data_Set", ex.Message)
        Finally
            '   DBクローズ
            Db_con.Disconnect()
            '   データリーダー破棄
            If Not dbReader Is Nothing Then
                ' The reader is disposed after Disconnect, and only if ExecuteSql2 got as far as
                ' returning one.
                dbReader.Dispose()
            End If
        End Try

        Return rtnVal

    End Function
#End Region

#Region "        Data_Set"
    ''' <summary>
    ''' 画面項目へのデータセット処理（単票）
    ''' </summary>
    ''' <returns>調査済フラグ(true:調査済,false:未調査)</returns>
    ''' <remarks></remarks>
    Private Function Data_Set(ByVal db As OdbcDbIf) As Boolean

        ' This overload neither connects nor disconnects. The caller opens db before the call and
        ' closes it afterwards, so several steps can share one connection.
        Dim dbReader As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim rtnVal As Boolean = False
        ' Reflection yields "Data_Set", which is written into the error log line to identify where
        ' the failure happened.
        Dim method As String = System.Reflection.MethodBase.GetCurrentMethod().Name

        '   SQL生成
        strSQL = Sql_Select_Set()

        Try
            '   SELECT実行
            dbReader = db.ExecuteSql2(strSQL, -1)
            '   取得データセット
            If dbReader.HasRows = True Then
                ' As in the other overload, only the first row is loaded, and an empty result
                ' still returns True.
                dbReader.Read()
                Call Gamen_Set(dbReader)
            End If
            '   データリーダー破棄
            dbReader.Dispose()

            rtnVal = True
        Catch ex As System.Exception
            ' The reader is disposed here and after a successful read, because this overload has
            ' no Finally block.
            If dbReader IsNot Nothing Then dbReader.Dispose()
            ' 例外が発生した時の処理
            Dim callMoto As String = System.Web.HttpContext.Current.Request.UserHostAddress       '呼元
            Dim browser As String = Request.Browser.Browser & Request.Browser.Version             'ブラウザー
            ' The log line records the client address, browser name and version, user id, page
            ' name, method name, and the exception source and message.
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, callMoto, browser, guserid, "V03画面03", method, ex.Source, ex.Message))
            Throw ex
        End Try

        ' Returns only on success; every failure leaves through the rethrow instead of returning
        ' False.
        Return rtnVal

    End Function
#End Region

#Region "        Data_Update"
    '**********************************************************************
    '処 理 名：データ更新処理
    '　 　 　：
    '関 数 名：Data_Update
    '引    数：
    '戻 り 値：True  ：データ更新完了
    '　　　　：False ：データ更新失敗
    '処理説明：
    '　更新処理を行う
    '**********************************************************************
    Private Function Data_Update(ByVal db As OdbcDbIf) As Boolean

        Dim strSQL As String = ""
        Dim rtnVal As Boolean = False
        Dim method As String = System.Reflection.MethodBase.GetCurrentMethod().Name
        ' The current time is read once, so the date part and the millisecond part of the stamp
        ' come from the same instant.
        Dim nowTime As Date = Date.Now

        ' The stamp is "yyyy/MM/dd HH:mm:ss" (19 characters) followed by the millisecond with no
        ' padding. Cutting it to 20 keeps only the first digit of the millisecond. For example,
        ' ":56" followed by 456 becomes ":564" once the last two characters are dropped, and a
        ' millisecond of 7 gives exactly 20 characters.
        gupdchk(0) = nowTime.ToString("yyyy/MM/dd HH:mm:ss") & nowTime.Millisecond
        gupdchk(0) = gupdchk(0).Substring(0, 20)

        Try
            ' The new stamp is placed in gupdchk(0) before the UPDATE text is built by
            ' Sql_Update_Set_01.
            strSQL = Sql_Update_Set_01()

            ' A zero result from ExecuteSql5 is treated as the record having been changed by
            ' someone else. The thrown message tells the user to go back to the menu.
            If db.ExecuteSql5(strSQL, -1) = 0 Then
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            End If

            ' Only after a successful update does the new stamp become gupdchk(1) and the array go
            ' back into the session. The next request's Page_Load then restores this updated pair.
            gupdchk(1) = gupdchk(0)
            Session("UpdChk") = gupdchk

            rtnVal = True
        Catch ex As System.Exception
            ' 例外が発生した時の処理
            Dim callMoto As String = System.Web.HttpContext.Current.Request.UserHostAddress   '呼元
            Dim browser As String = Request.Browser.Browser & Request.Browser.Version         'ブラウザー
            ' Uses the same log format as Data_Set, with this method's name, then rethrows so the
            ' caller can handle the failure, for example by rolling back.
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, callMoto, browser, guserid, "V03画面03", method, ex.Source, ex.Message))

            Throw ex

        End Try

        ' Reached only when the update affected a row, so the function never actually returns
        ' False.
        Return rtnVal
    End Function
#End Region

End Class
End Namespace
