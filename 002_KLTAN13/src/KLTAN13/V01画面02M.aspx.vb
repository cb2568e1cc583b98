' Runs an ASP.NET entry page for one record chosen by year, month, prefecture, insurer and
' division, all read from the session parameter structure. On first load Page_Load lays out the
' form: it fixes read-only boxes, hides columns and rows according to gikbn1 and gdiv, adds
' select-on-focus, and fills the headings and master-table names. It then calls Data_Set, which
' runs Sql_Select_Set and passes the first row to Gamen_Set. Data_Set(db) and Data_Update(db) use
' a connection owned by the caller, and after logging they rethrow any error. Data_Update writes a
' new stamp into gupdchk, runs Sql_Update_Set_01, and saves the array back to the session so the
' next request restores it.
Option Explicit On

Imports System.Data.Odbc
Imports System.Reflection

Namespace KLTAN13
Partial Public Class V01画面02M
    Inherits System.Web.UI.Page


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        'ページロック
        If Session("Param") Is Nothing Then
            ' With no session parameters the user is sent to the login page in timeout mode.
            ' Response.Redirect with one argument ends the response, so pm is never read from a
            ' missing session value.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            ' The copy into page fields runs on every request, postbacks included, so the other
            ' methods always see the current selection.
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If

        guserid = pm.guserid                    'ユーザＩＤ

        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ   '道府県番号
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ       '保険者番号
        gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ
        gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ
        gdiv = pm.gdiv
        gmenu = pm.gmenu

        gikbn1 = pm.gikbn1
        gikbn2 = pm.gikbn2
        gikbn3 = pm.gikbn3

        gskbn1 = pm.gskbn1
        gskbn2 = pm.gskbn2
        gskbn3 = pm.gskbn3

        ' The key joins five fixed-width parts: the fiscal-year year (4 characters), the month as
        ' yyyyMM (6), the prefecture padded to 2 digits, the insurer padded to 3, and the division
        ' padded to 2. For example, prefecture 7, insurer 12 and division 3 end in "07" "012"
        ' "03", giving 17 characters in all.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") + gﾈﾝｹﾞﾂ.ToString("yyyyMM") + gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") + gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") + gdiv.ToString("d2")

        ' gupdchk is only replaced when the session holds an array. Data_Update writes indexes 0
        ' to 2, so by then it must hold at least three elements.
        If Not Session("UpdChk") Is Nothing Then
            gupdchk = CType(Session("UpdChk"), String())
        End If

        ' Layout is done on the first request only. Visibility, ReadOnly, attributes,
        ' OnClientClick and texts are kept in view state across postbacks.
        If IsPostBack = False Then

            ' 戻るボタン
            Me.戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"

            ﾈﾝﾄﾞ.Visible = False
            ﾈﾝｹﾞﾂ.Visible = False
            ' The division box is both read-only and hidden, so gdiv cannot be changed from this
            ' form.
            DIV.ReadOnly = True
            DIV.Visible = False
            区分.Visible = False

            ' These boxes take no typing. Their text is set only by code such as Gamen_Set.
            VN1_127.ReadOnly = True
            VN1_121.ReadOnly = True
            VN1_122.ReadOnly = True
            VN1_123.ReadOnly = True
            VN1_124.ReadOnly = True
            VN1_125.ReadOnly = True
            VN1_126.ReadOnly = True
            VN1_128.ReadOnly = True
            VN1_133.ReadOnly = True
            VN1_143.ReadOnly = True
            VN1_153.ReadOnly = True
            VN1_163.ReadOnly = True
            VN1_173.ReadOnly = True
            VN1_183.ReadOnly = True
            VN1_193.ReadOnly = True
            VN1_203.ReadOnly = True
            VN1_213.ReadOnly = True

            VN1_221.ReadOnly = True
            VN1_222.ReadOnly = True
            VN1_223.ReadOnly = True
            VN1_224.ReadOnly = True
            VN1_225.ReadOnly = True
            VN1_226.ReadOnly = True
            VN1_227.ReadOnly = True
            VN1_228.ReadOnly = True

            '法別区分１０の場合
            If gikbn1 <> 0 Then
                ' A non-zero gikbn1 hides the fourth column (xx4 boxes) of every row from 10
                ' through 22.
                VN1_104.Visible = False
                VN1_124.Visible = False
                VN1_134.Visible = False
                VN1_144.Visible = False
                VN1_154.Visible = False
                VN1_164.Visible = False
                VN1_174.Visible = False
                VN1_184.Visible = False
                VN1_194.Visible = False
                VN1_204.Visible = False
                VN1_214.Visible = False
                VN1_224.Visible = False
            End If

            '義務就学（自己負担あり）の場合

            If gdiv <> 3 And gdiv <> 4 Then
                ' Rows 200 to 218 are shown only for divisions 3 and 4. Boxes 221 to 228 are not
                ' in this list and stay visible for every division.
                VN1_200.Visible = False
                VN1_201.Visible = False
                VN1_202.Visible = False
                VN1_203.Visible = False
                VN1_204.Visible = False
                VN1_205.Visible = False
                VN1_206.Visible = False
                VN1_207.Visible = False
                VN1_208.Visible = False
                VN1_210.Visible = False
                VN1_211.Visible = False
                VN1_212.Visible = False
                VN1_213.Visible = False
                VN1_214.Visible = False
                VN1_215.Visible = False
                VN1_216.Visible = False
                VN1_217.Visible = False
                VN1_218.Visible = False

            End If

            ' Selecting the content on focus makes typed input replace the old value. Boxes hidden
            ' above also get the attribute, but hidden controls are not rendered.
            DIV.Attributes.Add("onfocus", "this.select();")
            VN1_101.Attributes.Add("onfocus", "this.select();")
            VN1_102.Attributes.Add("onfocus", "this.select();")
            VN1_104.Attributes.Add("onfocus", "this.select();")
            VN1_105.Attributes.Add("onfocus", "this.select();")
            VN1_106.Attributes.Add("onfocus", "this.select();")
            VN1_107.Attributes.Add("onfocus", "this.select();")
            VN1_108.Attributes.Add("onfocus", "this.select();")
            VN1_111.Attributes.Add("onfocus", "this.select();")
            VN1_115.Attributes.Add("onfocus", "this.select();")
            VN1_116.Attributes.Add("onfocus", "this.select();")
            VN1_118.Attributes.Add("onfocus", "this.select();")
            VN1_127.Attributes.Add("onfocus", "this.select();")
            VN1_121.Attributes.Add("onfocus", "this.select();")
            VN1_122.Attributes.Add("onfocus", "this.select();")
            VN1_123.Attributes.Add("onfocus", "this.select();")
            VN1_124.Attributes.Add("onfocus", "this.select();")
            VN1_125.Attributes.Add("onfocus", "this.select();")
            VN1_126.Attributes.Add("onfocus", "this.select();")
            VN1_128.Attributes.Add("onfocus", "this.select();")
            VN1_130.Attributes.Add("onfocus", "this.select();")
            VN1_131.Attributes.Add("onfocus", "this.select();")
            VN1_132.Attributes.Add("onfocus", "this.select();")
            VN1_133.Attributes.Add("onfocus", "this.select();")
            VN1_134.Attributes.Add("onfocus", "this.select();")
            VN1_135.Attributes.Add("onfocus", "this.select();")
            VN1_136.Attributes.Add("onfocus", "this.select();")
            VN1_137.Attributes.Add("onfocus", "this.select();")
            VN1_138.Attributes.Add("onfocus", "this.select();")
            VN1_140.Attributes.Add("onfocus", "this.select();")
            VN1_141.Attributes.Add("onfocus", "this.select();")
            VN1_142.Attributes.Add("onfocus", "this.select();")
            VN1_143.Attributes.Add("onfocus", "this.select();")
            VN1_144.Attributes.Add("onfocus", "this.select();")
            VN1_145.Attributes.Add("onfocus", "this.select();")
            VN1_146.Attributes.Add("onfocus", "this.select();")
            VN1_147.Attributes.Add("onfocus", "this.select();")
            VN1_148.Attributes.Add("onfocus", "this.select();")
            VN1_150.Attributes.Add("onfocus", "this.select();")
            VN1_151.Attributes.Add("onfocus", "this.select();")
            VN1_152.Attributes.Add("onfocus", "this.select();")
            VN1_153.Attributes.Add("onfocus", "this.select();")
            VN1_154.Attributes.Add("onfocus", "this.select();")
            VN1_155.Attributes.Add("onfocus", "this.select();")
            VN1_156.Attributes.Add("onfocus", "this.select();")
            VN1_157.Attributes.Add("onfocus", "this.select();")
            VN1_158.Attributes.Add("onfocus", "this.select();")
            VN1_160.Attributes.Add("onfocus", "this.select();")
            VN1_161.Attributes.Add("onfocus", "this.select();")
            VN1_162.Attributes.Add("onfocus", "this.select();")
            VN1_163.Attributes.Add("onfocus", "this.select();")
            VN1_164.Attributes.Add("onfocus", "this.select();")
            VN1_165.Attributes.Add("onfocus", "this.select();")
            VN1_166.Attributes.Add("onfocus", "this.select();")
            VN1_167.Attributes.Add("onfocus", "this.select();")
            VN1_168.Attributes.Add("onfocus", "this.select();")
            VN1_170.Attributes.Add("onfocus", "this.select();")
            VN1_171.Attributes.Add("onfocus", "this.select();")
            VN1_172.Attributes.Add("onfocus", "this.select();")
            VN1_173.Attributes.Add("onfocus", "this.select();")
            VN1_174.Attributes.Add("onfocus", "this.select();")
            VN1_175.Attributes.Add("onfocus", "this.select();")
            VN1_176.Attributes.Add("onfocus", "this.select();")
            VN1_177.Attributes.Add("onfocus", "this.select();")
            VN1_178.Attributes.Add("onfocus", "this.select();")
            VN1_180.Attributes.Add("onfocus", "this.select();")
            VN1_181.Attributes.Add("onfocus", "this.select();")
            VN1_182.Attributes.Add("onfocus", "this.select();")
            VN1_183.Attributes.Add("onfocus", "this.select();")
            VN1_184.Attributes.Add("onfocus", "this.select();")
            VN1_185.Attributes.Add("onfocus", "this.select();")
            VN1_186.Attributes.Add("onfocus", "this.select();")
            VN1_187.Attributes.Add("onfocus", "this.select();")
            VN1_188.Attributes.Add("onfocus", "this.select();")
            VN1_190.Attributes.Add("onfocus", "this.select();")
            VN1_191.Attributes.Add("onfocus", "this.select();")
            VN1_192.Attributes.Add("onfocus", "this.select();")
            VN1_193.Attributes.Add("onfocus", "this.select();")
            VN1_194.Attributes.Add("onfocus", "this.select();")
            VN1_195.Attributes.Add("onfocus", "this.select();")
            VN1_196.Attributes.Add("onfocus", "this.select();")
            VN1_197.Attributes.Add("onfocus", "this.select();")
            VN1_198.Attributes.Add("onfocus", "this.select();")
            VN1_200.Attributes.Add("onfocus", "this.select();")
            VN1_201.Attributes.Add("onfocus", "this.select();")
            VN1_202.Attributes.Add("onfocus", "this.select();")
            VN1_203.Attributes.Add("onfocus", "this.select();")
            VN1_204.Attributes.Add("onfocus", "this.select();")
            VN1_205.Attributes.Add("onfocus", "this.select();")
            VN1_206.Attributes.Add("onfocus", "this.select();")
            VN1_207.Attributes.Add("onfocus", "this.select();")
            VN1_208.Attributes.Add("onfocus", "this.select();")
            VN1_210.Attributes.Add("onfocus", "this.select();")
            VN1_211.Attributes.Add("onfocus", "this.select();")
            VN1_212.Attributes.Add("onfocus", "this.select();")
            VN1_213.Attributes.Add("onfocus", "this.select();")
            VN1_214.Attributes.Add("onfocus", "this.select();")
            VN1_215.Attributes.Add("onfocus", "this.select();")
            VN1_216.Attributes.Add("onfocus", "this.select();")
            VN1_217.Attributes.Add("onfocus", "this.select();")
            VN1_218.Attributes.Add("onfocus", "this.select();")
            VN1_221.Attributes.Add("onfocus", "this.select();")
            VN1_222.Attributes.Add("onfocus", "this.select();")
            VN1_223.Attributes.Add("onfocus", "this.select();")
            VN1_224.Attributes.Add("onfocus", "this.select();")
            VN1_225.Attributes.Add("onfocus", "this.select();")
            VN1_226.Attributes.Add("onfocus", "this.select();")
            VN1_227.Attributes.Add("onfocus", "this.select();")
            VN1_228.Attributes.Add("onfocus", "this.select();")

            '　年月表示
            年月.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) + "年度　：　" + cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) + "年" + gﾈﾝｹﾞﾂ.ToString("M月")

            区分名.Text = cm.区分名表示1(gikbn1)
            区分.Text = ""

            明細表題区分.Text = If(gdiv = 1, "結・精　適用医療（法制番号１０）", If(gdiv = 2, "結・精　適用医療（法制番号２１）", If(gdiv = 3, "義務教育就学児医療(法制番号８８　自己負担あり)", If(gdiv = 4, "義務教育就学児医療(法制番号８８　自己負担なし)", " "))))

            ' The codes are zero-padded as text and pasted into the cm.Refer conditions. For
            ' example, prefecture 7 and insurer 12 give "TCD = 07 And HCD = 012".
            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " + TCD.Text, "")
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " + TCD.Text + " And HCD = " + HCD.Text, "")

            ' Data_Set runs after all layout, so values from the database overwrite the defaults
            ' set above. Its return value is ignored; a failure appears only through JMsgBox.
            Call Data_Set()

            '初期フォーカス設定
            For Each ctl As Object In Page.Controls
                ' The search goes only two levels deep, starting from the page's top-level
                ' controls. The type is matched by its exact full name, so controls derived from
                ' TextBox are skipped. Focus goes to the first visible, editable text box found.
                For Each c As Object In ctl.Controls
                    If c.GetType.ToString = "System.Web.UI.WebControls.TextBox" _
                        AndAlso (c.Visible = True And c.ReadOnly = False) Then
                        c.Focus()
                        Exit For
                    End If
                Next
            Next

        End If

    End Sub

    ''' <summary>
    '''   画面初期表示設定
    ''' <returns>True:成功/False:失敗</returns>
    ''' <remarks></remarks>
    Private Function Data_Set() As Boolean

        ' This overload opens and closes its own "kokuho" connection. It suits the first display,
        ' where no caller connection exists.
        Dim dr As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim db1 As New OdbcDbIf
        Data_Set = False

        '検索ＳＱＬ文の作成
        strSQL = Sql_Select_Set()

        Try
            'Connect
            db1.Connect("kokuho")

            'ExecuteSqlを実行
            dr = db1.ExecuteSql2(strSQL, -1)

            ' Only the first row is used. With no rows the form keeps its defaults and the
            ' function still returns True.
            If dr.HasRows Then
                dr.Read()
                '画面項目に読込んだデータをセット
                Call Gamen_Set(dr)
            End If

            ' True is reached only when the query and Gamen_Set finish without an exception.
            ' Otherwise the Catch shows the message and the result stays False.
            Data_Set = True

        Catch oExcept As Exception
            ' エラーが発生した場合の処理
            JMsgBox("Data_Set", oExcept.Message)
        Finally
            ' Disconnect runs on both success and failure. The reader, if one was created, is
            ' disposed after it.
            db1.Disconnect()
            If Not dr Is Nothing Then
                dr.Dispose()
            End If
        End Try

    End Function

    ''' <summary>
    '''   画面初期表示設定
    ''' <param name="db"></param>
    ''' <returns>True:成功/False:失敗</returns>
    ''' <remarks></remarks>
    Private Function Data_Set(ByVal db As OdbcDbIf) As Boolean

        ' Unlike the overload without arguments, this one never connects or disconnects. The
        ' caller opens db before the call and closes it afterwards.
        Dim dr As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Data_Set = False
        ' The method name is captured here so that the error log line can name where the failure
        ' happened.
        Dim strMETHOD As String = System.Reflection.MethodBase.GetCurrentMethod.Name

        '検索ＳＱＬ文の作成
        strSQL = Sql_Select_Set()

        Try
            'ExecuteSqlを実行
            dr = db.ExecuteSql2(strSQL, -1)

            'データが存在する場合、画面に表示してデータリーダーを閉じる
            If dr.HasRows Then
                dr.Read()
                Gamen_Set(dr)
            End If
            ' The reader is disposed on the success path here and in the Catch on failure, so it
            ' is never left open on db.
            dr.Dispose()

            Data_Set = True

        Catch ex As Exception
            If dr IsNot Nothing Then dr.Dispose()
            ' ログ出力する
            Dim strIPAddress As String
            Dim strBrowser As String
            ' The log line fills cm.ErrorLogMessageFormat with the client address, browser name
            ' plus version, user ID, page name, method, exception source and message.
            strIPAddress = System.Web.HttpContext.Current.Request.UserHostAddress
            strBrowser = Request.Browser.Browser + Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, strIPAddress, strBrowser, guserid, "V01画面02M", strMETHOD, ex.Source, ex.Message))

            ' The exception is rethrown, so a caller never receives False from this overload; the
            ' result is True or an exception.
            Throw ex
        End Try

    End Function

    ''' <summary>
    '''   データベース更新(月)
    ''' <param name="db"></param>
    ''' <returns>True:成功/False:失敗</returns>
    ''' <remarks></remarks>
    Private Function Data_Update(ByVal db As OdbcDbIf) As Boolean

        Dim strSQL As String = ""
        Data_Update = False
        Dim strMETHOD As String = System.Reflection.MethodBase.GetCurrentMethod.Name

        ' 更新チェック用データの作成
        Dim dtUpdChk As DateTime = DateTime.Now
        ' The stamp is "yyyy/MM/dd HH:mm:ss" (19 characters) followed by the unpadded millisecond
        ' count.
        gupdchk(0) = dtUpdChk.ToString("yyyy/MM/dd HH:mm:ss") & dtUpdChk.Millisecond
        ' Cutting to 20 characters keeps the 19-character timestamp and the first millisecond
        ' digit. For example, 457 ms keeps "4" and 57 ms keeps "5".
        gupdchk(0) = gupdchk(0).Substring(0, 20)

        Try
            ''##########################################################################################
            '' UpdKLPARLMテーブル
            ''##########################################################################################
            '検索ＳＱＬ文の作成
            strSQL = Sql_Update_Set_01()

            'ExecuteSqlを実行
            If db.ExecuteSql5(strSQL, -1) = 0 Then
                ' A zero result from ExecuteSql5 is treated as the row having been changed by
                ' another user. The page then stops with a message telling the user to go back to
                ' the menu.
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            End If

            ' 更新チェック用データを設定する
            gupdchk(1) = gupdchk(0)
            ' Slots 1 and 2 are set only after a successful update, so a failed update leaves them
            ' holding the previous stamp.
            gupdchk(2) = gupdchk(0)
            ' Saving the array to the session lets Page_Load restore this stamp into gupdchk on
            ' the next request.
            Session("UpdChk") = gupdchk

            Data_Update = True

        Catch ex As Exception
            ' ログ出力する
            Dim strIPAddress As String
            Dim strBrowser As String
            strIPAddress = System.Web.HttpContext.Current.Request.UserHostAddress
            strBrowser = Request.Browser.Browser + Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, strIPAddress, strBrowser, guserid, "V01画面02M", strMETHOD, ex.Source, ex.Message))

            ' As in Data_Set(db), the error is logged and rethrown, so callers see either True or
            ' an exception.
            Throw ex
        End Try
    End Function

End Class
End Namespace
