Imports System.Data.Odbc
Imports System.Web.UI.WebControls
Namespace KLTAN13
Partial Public Class N01画面01
    Inherits System.Web.UI.Page

    ' Used by Gamen_Check in place of the runtime IsNumeric. It accepts exactly the text that
    ' Decimal.Parse reads with the current culture, so every field that passes can be formatted.
    Private Shared Function IsNumeric(ByVal value As String) As Boolean
        Dim d As Decimal
        ' Decimal.TryParse with no style argument uses NumberStyles.Number. That allows
        ' surrounding spaces, a leading or trailing sign, one decimal point and group separators,
        ' but no currency symbol or exponent. So "-12" and " 1,000 " pass, while an empty string,
        ' "1e3" and any value beyond the Decimal range return False.
        Return Decimal.TryParse(value, d)
    End Function

    ''' <summary>
    ''' Used only to name the user in the error log lines and in the Log_Put calls made by
    ''' 戻るボタン_Click.
    ''' </summary>
    Private guserid As String    'ユーザーID
    ''' <summary>
    ''' Goes unpadded into the TCD condition of every SQL statement here, and padded to two digits
    ''' for the display box and the master lookups.
    ''' </summary>
    Private gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer           '1=北海道
    Private gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer               '1=国保
    ''' <summary>
    ''' Put into every SQL statement as TUKI by string concatenation, so its text takes the current
    ''' culture's default date-time form. The database must read that form as the stored month.
    ''' </summary>
    Private gﾈﾝｹﾞﾂ As Date                         '処理年月
    ''' <summary>
    ''' Only its year and its wareki text are used on this screen. It is also handed to ClsKousin
    ''' and Log_Put.
    ''' </summary>
    Private gﾈﾝﾄﾞ As Date                         '現在年度
    ''' <summary>
    ''' Chooses the table title in Page_Load, the DIV filter on N01_01, and the flag column and menu
    ''' label in 戻るボタン_Click. Only 1 to 4 have a title and a flag column.
    ''' </summary>
    Private gdiv As Integer                   '(1=通常
    Private gmenu As String          '呼び出しメニュー
    ''' <summary>
    ''' Compared with the 区分 column of both tables, and turned into kbnDiv and a label suffix when
    ''' the user leaves the screen.
    ''' </summary>
    Private gikbn1 As Integer          '1:一般+退職
    Private gikbn2 As Integer          '1:一般+退職
    Private gikbn3 As Integer          '1:退職
    Private gskbn1 As String          '62～69
    Private gskbn2 As String          '62～69
    Private gskbn3 As String          '62～69
    Private gchkkey As String  ' 画面キー
    ''' <summary>
    ''' Element 0 holds the stamp being written by the current save. Elements 1 and 2 hold the
    ''' UPDCHK values last read from N01_01 and N01_05. The array is kept in Session("UpdChk")
    ''' because page fields do not survive a postback.
    ''' </summary>
    Private gupdchk() As String = {"", "", "", "", "", "", "", "", ""}
    ''' <summary>
    ''' One helper instance per page object. It supplies the wareki text, master lookups, SQL text
    ''' escaping, string cutting and log writing.
    ''' </summary>
    Private cm As New ClsCommon           '共通クラス
    ''' <summary>
    ''' Replaced on every request by the structure kept in Session("Param"). The default value here
    ''' lives only until Page_Load runs.
    ''' </summary>
    Private pm As New ClsCommon.Param_Struct     'パラメータ渡し用構造体

    ''' <summary>
    ''' In the page life cycle, Load runs before button click handlers. The fields filled here are
    ''' therefore the ones that 登録ボタン_Click and 戻るボタン_Click see on a postback.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'ﾛｸﾞｲﾝ情報の確認（ｾｯｼｮﾝ情報が存在しない場合は、ﾛｸﾞｲﾝ画面に戻る）
        If Session("Param") Is Nothing Then
            ' Response.Redirect ends the request here, so nothing below runs without a session.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            ' DirectCast needs the session value to be exactly this structure type; any other
            ' value throws InvalidCastException here.
            pm = DirectCast(Session("Param"), ClsCommon.Param_Struct)
        End If
        'ｾｯｼｮﾝ情報からﾊﾟﾗﾒｰﾀの切り出し
        guserid = pm.guserid
        ' Page_Load reassigns all of these from pm on every request, postbacks included. A change
        ' made to one of them while handling a postback therefore never carries into the next
        ' request.
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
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
        ' The key joins fixed-width parts: a four-digit year, a six-digit year and month, then
        ' prefecture, insurer and DIV padded to 2, 3 and 2 digits. Prefecture 1, insurer 5 and DIV
        ' 1 add "01", "005" and "01", so the key is 17 characters as long as each code fits its
        ' width.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")
        ' Without this, the update WHERE clauses would compare against empty strings and match no
        ' row.
        If Not Session("UpdChk") Is Nothing Then
            ' A session value of any type other than a String array makes DirectCast throw. When
            ' the session holds nothing, the nine empty strings from the field initializer stay in
            ' place.
            gupdchk = DirectCast(Session("UpdChk"), String())
        End If
        ' Everything in this block runs only on the first request. On a postback the text boxes
        ' keep the values the user posted, and Gamen_Check and the update builders then read those
        ' values.
        If Not IsPostBack Then

            '編集項目の使用可・不可
            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"
            ﾈﾝﾄﾞ.Visible = False
            ﾈﾝｹﾞﾂ.Visible = False
            ' DIV is also hidden below. A control with Visible set to False is not rendered at
            ' all, so the browser never receives it.
            DIV.ReadOnly = True
            DIV.Visible = False
            区分.Visible = False
            ' Read-only boxes are not checked in Gamen_Check. ASP.NET ignores posted values for
            ' read-only text boxes, so the update writes these columns back exactly as last
            ' loaded.
            NN1_103.ReadOnly = True
            NN1_113.ReadOnly = True
            NN1_123.ReadOnly = True
            NN1_133.ReadOnly = True
            NN1_143.ReadOnly = True
            NN1_153.ReadOnly = True
            NN1_163.ReadOnly = True
            NN1_173.ReadOnly = True
            NN1_183.ReadOnly = True
            ' These boxes and NN1_501 to NN1_505 skip Gamen_Check, yet Sql_Update_Set_01 and
            ' Sql_Update_Set_02 pass their text straight to Decimal.Parse. Their text must
            ' therefore stay in the numeric form Gamen_Set writes, or a save fails with a format
            ' error.
            NN1_191.ReadOnly = True
            NN1_192.ReadOnly = True
            NN1_193.ReadOnly = True
            NN1_194.ReadOnly = True
            NN1_195.ReadOnly = True
            NN1_501.ReadOnly = True
            NN1_502.ReadOnly = True
            NN1_503.ReadOnly = True
            NN1_504.ReadOnly = True
            NN1_505.ReadOnly = True
            ' Selecting the whole content on focus lets a typed number replace the old value
            ' instead of being added to it.
            DIV.Attributes.Add("onfocus", "this.select();")
            NN1_101.Attributes.Add("onfocus", "this.select();")
            NN1_102.Attributes.Add("onfocus", "this.select();")
            NN1_103.Attributes.Add("onfocus", "this.select();")
            NN1_104.Attributes.Add("onfocus", "this.select();")
            NN1_105.Attributes.Add("onfocus", "this.select();")
            NN1_110.Attributes.Add("onfocus", "this.select();")
            NN1_111.Attributes.Add("onfocus", "this.select();")
            NN1_112.Attributes.Add("onfocus", "this.select();")
            NN1_113.Attributes.Add("onfocus", "this.select();")
            NN1_114.Attributes.Add("onfocus", "this.select();")
            NN1_115.Attributes.Add("onfocus", "this.select();")
            NN1_120.Attributes.Add("onfocus", "this.select();")
            NN1_121.Attributes.Add("onfocus", "this.select();")
            NN1_122.Attributes.Add("onfocus", "this.select();")
            NN1_123.Attributes.Add("onfocus", "this.select();")
            NN1_124.Attributes.Add("onfocus", "this.select();")
            NN1_125.Attributes.Add("onfocus", "this.select();")
            NN1_130.Attributes.Add("onfocus", "this.select();")
            NN1_131.Attributes.Add("onfocus", "this.select();")
            NN1_132.Attributes.Add("onfocus", "this.select();")
            NN1_133.Attributes.Add("onfocus", "this.select();")
            NN1_134.Attributes.Add("onfocus", "this.select();")
            NN1_135.Attributes.Add("onfocus", "this.select();")
            NN1_140.Attributes.Add("onfocus", "this.select();")
            NN1_141.Attributes.Add("onfocus", "this.select();")
            NN1_142.Attributes.Add("onfocus", "this.select();")
            NN1_143.Attributes.Add("onfocus", "this.select();")
            NN1_144.Attributes.Add("onfocus", "this.select();")
            NN1_145.Attributes.Add("onfocus", "this.select();")
            NN1_150.Attributes.Add("onfocus", "this.select();")
            NN1_151.Attributes.Add("onfocus", "this.select();")
            NN1_152.Attributes.Add("onfocus", "this.select();")
            NN1_153.Attributes.Add("onfocus", "this.select();")
            NN1_154.Attributes.Add("onfocus", "this.select();")
            NN1_155.Attributes.Add("onfocus", "this.select();")
            NN1_160.Attributes.Add("onfocus", "this.select();")
            NN1_161.Attributes.Add("onfocus", "this.select();")
            NN1_162.Attributes.Add("onfocus", "this.select();")
            NN1_163.Attributes.Add("onfocus", "this.select();")
            NN1_164.Attributes.Add("onfocus", "this.select();")
            NN1_165.Attributes.Add("onfocus", "this.select();")
            NN1_170.Attributes.Add("onfocus", "this.select();")
            NN1_171.Attributes.Add("onfocus", "this.select();")
            NN1_172.Attributes.Add("onfocus", "this.select();")
            NN1_173.Attributes.Add("onfocus", "this.select();")
            NN1_174.Attributes.Add("onfocus", "this.select();")
            NN1_175.Attributes.Add("onfocus", "this.select();")
            NN1_185.Attributes.Add("onfocus", "this.select();")
            NN1_180.Attributes.Add("onfocus", "this.select();")
            NN1_181.Attributes.Add("onfocus", "this.select();")
            NN1_182.Attributes.Add("onfocus", "this.select();")
            NN1_183.Attributes.Add("onfocus", "this.select();")
            NN1_184.Attributes.Add("onfocus", "this.select();")
            NN1_191.Attributes.Add("onfocus", "this.select();")
            NN1_192.Attributes.Add("onfocus", "this.select();")
            NN1_193.Attributes.Add("onfocus", "this.select();")
            NN1_194.Attributes.Add("onfocus", "this.select();")
            NN1_195.Attributes.Add("onfocus", "this.select();")
            NN1_501.Attributes.Add("onfocus", "this.select();")
            NN1_502.Attributes.Add("onfocus", "this.select();")
            NN1_503.Attributes.Add("onfocus", "this.select();")
            NN1_504.Attributes.Add("onfocus", "this.select();")
            NN1_505.Attributes.Add("onfocus", "this.select();")

            年月.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度　：　" & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & gﾈﾝｹﾞﾂ.ToString("M月")
            明細表題区分１.Text = If(gdiv = 1, "結・精　適用医療（法制番号１０）", If(gdiv = 2, "結・精　適用医療（法制番号２１）", If(gdiv = 3, "義務教育就学児医療(法制番号８８　自己負担あり)", If(gdiv = 4, "義務教育就学児医療(法制番号８８　自己負担なし)", " "))))
            区分名.Text = cm.区分名表示1(gikbn1)
            区分.Text = ""
            ' Prefecture 1 shows as "01" and insurer 5 as "005". These texts are also used in the
            ' master lookups that follow.
            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            ' TCD.Text goes into the condition unquoted, so the database reads "01" as the number
            ' 1, which matches TCD 1.
            TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            ' For prefecture 1 and insurer 5, the condition reads "TCD = 01 And HCD = 005".
            ' HNM.Text is later passed to Log_Put in 戻るボタン_Click.
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text & " And HCD = " & HCD.Text, "")

            ' Runs on first load only, so the user's edits in the boxes survive postbacks. It also
            ' puts the UPDCHK stamps into session.
            Data_Set()

            '入力エリアへのフォーカス設定
            For Each c As Object In Page.Controls
                ' The search covers only the page's direct children and their own children, so a
                ' text box nested one level deeper is never chosen. c and d are declared as
                ' Object, so Visible, ReadOnly and Focus are bound late, at run time.
                For Each d As Object In c.Controls
                    ' The type name must match exactly, so a control derived from TextBox is
                    ' skipped. Exit For below leaves only this inner loop, and the outer loop
                    ' still goes on to the next container.
                    If d.GetType().ToString() = "System.Web.UI.WebControls.TextBox" Then
                        If d.Visible = True And d.ReadOnly = False Then
                            d.Focus()
                            Exit For
                        End If
                    End If
                Next
            Next
        End If

    End Sub

    '==========================================
    '機能：表示するレコードを読み込み処理
    '引数：なし
    '戻値：True  - 正常終了
    '==========================================
    Private Function Data_Set() As Boolean
        Dim Rs As OdbcDataReader = Nothing
        Dim Sql As String = ""
        ' A separate connection used only for the first display. A save uses its own connection in
        ' 登録ボタン_Click and reads the data back through Data_Set(db) instead.
        Dim Db As New OdbcDbIf
        Dim flg As Boolean = False          '処理フラグ
        'ＳＱＬ文の編集（テーブルリード）
        Sql = Sql_Select_Set()
        Try
            ' Connect is inside Try, so a failed connection is shown through JMsgBox, and Finally
            ' still calls Disconnect.
            Db.Connect("kokuho")
            '画面の入力項目に情報を表示（データ有りの場合）
            Rs = Db.ExecuteSql2(Sql, -1)
            ' With no row, the boxes keep their markup values and the session stamps are not
            ' refreshed. A later save then finds no row with the expected UPDCHK and reports
            ' another user's edit.
            If Rs.HasRows Then                                                          'データ有り
                ' Only the first row of the join is read. Any further rows with the same keys are
                ' ignored, and their UPDCHK values never reach the session.
                Rs.Read()
                Call Gamen_Set(Rs)
            End If
            ' True is returned even when no row was found; only an exception leaves flg False.
            flg = True
        Catch ex As Exception
            ' The error is only shown. Page_Load does not check the False return.
            JMsgBox("Data_Set", ex.Message)
        Finally
            '接続の切断
            Db.Disconnect()
            ' Rs is still Nothing if Connect or ExecuteSql2 threw, which is why it is tested
            ' before Dispose.
            If Not Rs Is Nothing Then
                Rs.Dispose()
            End If
        End Try
        Return flg
    End Function
    ''' <summary>
    ''' Variant used inside the save transaction. It runs on the caller's open connection and leaves
    ''' it open.
    ''' </summary>
    Private Function Data_Set(ByVal db As OdbcDbIf) As Boolean
        '****************************************************************************************
        '* 処理概要   :   表示データをテーブルから読み込み、画面情報として表示
        '* 返  値     :   正常終了：true
        '* 備  考     :   ｺｰﾙ元 – 登録ボタン_Click
        '****************************************************************************************
        Dim dr As OdbcDataReader = Nothing
        Dim Sql As String = ""
        Dim flg As Boolean = False          '処理フラグ
        ' Holds "Data_Set", the name of the running method, so the error log line shows which step
        ' failed.
        Dim msg_id As String = System.Reflection.MethodBase.GetCurrentMethod().Name

        'ＳＱＬ文の編集（テーブルリード）
        Sql = Sql_Select_Set()

        Try
            '画面の入力項目に情報を表示（データ有りの場合）
            dr = db.ExecuteSql2(Sql, -1)
            ' With no row, the boxes keep the values the user posted, and the stamps in session
            ' stay as they were.
            If dr.HasRows Then                                                          'データ有り
                dr.Read()
                Call Gamen_Set(dr)
            End If
            '後処理
            dr.Dispose()
            ' Reached only after the reader has been read and disposed without error.
            flg = True
        Catch ex As Exception
            ' There is no Finally block, so the reader is disposed here as well. It is therefore
            ' closed on both paths before the exception leaves.
            If dr IsNot Nothing Then dr.Dispose()
            ' The client address as the server sees it. It is written to the log together with the
            ' browser description, the user, the screen name and the method name.
            Dim Host As String = System.Web.HttpContext.Current.Request.UserHostAddress() 'ホスト名（ＩＰアドレス）
            Dim Brow As String = Request.Browser.Browser & Request.Browser.Version 'ブラウザの種類とバージョン
            ' The layout of the log line comes from cm.ErrorLogMessageFormat, and the seven
            ' arguments must match the placeholders it holds.
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, Host, Brow, guserid, "N01画面01",
                                            msg_id, ex.Source, ex.Message))
            ' Rethrown so 登録ボタン_Click rolls back and reports the error.
            Throw ex
        End Try
        Return flg

    End Function

    '==========================================
    '機能：テーブルを更新（確認有り）
    '引数：db - データベース用オブジェクト
    '戻値：True  - 正常処理
    '==========================================
    Private Function Data_Update(ByVal db As OdbcDbIf) As Boolean
        '****************************************************************************************
        '* 処理概要   :   更新を行う
        '* 返  値     :   True-正常終了
        '****************************************************************************************
        Dim Sql As String = ""
        ' Set to True only after both updates succeed; any failure leaves through the Catch
        ' instead.
        Dim updflg As Boolean = False
        ' Holds "Data_Update" for the error log line.
        Dim msg_id As String = System.Reflection.MethodBase.GetCurrentMethod().Name

        ''MODE=UPDATEシーケンスチェック（他ユーザがUpdateした場合はエラーとする）
        Dim tim As DateTime = Date.Now
        ' The stamp is "yyyy/MM/dd HH:mm:ss" (19 characters) plus the unpadded millisecond count,
        ' then cut to 20 characters. Only the first digit of the milliseconds survives: 456 ms
        ' ends in "4" and 7 ms ends in "7". The cut never fails, because the string is always at
        ' least 20 characters long.
        gupdchk(0) = tim.ToString("yyyy/MM/dd HH:mm:ss") & tim.Millisecond
        gupdchk(0) = gupdchk(0).Substring(0, 20)
        ' The stamp is set before Try, so gupdchk(0) already holds the value that both UPDATE
        ' statements write.
        Try
            '更新データの作成（「N01_01基礎データ」)
            Sql = Sql_Update_Set_01()
            ' Zero rows means no row still carries the stamp read at load time, so another session
            ' has saved since. Throwing here makes 登録ボタン_Click roll back.
            If db.ExecuteSql5(Sql, -1) = 0 Then
                ' The text reaches the user through 登録ボタン_Click, which shows ex.Message in JMsgBox
                ' after the rollback.
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            End If
            '更新データの作成（「N01_05」)
            Sql = Sql_Update_Set_02()
            ' If this check fails after N01_01 was already updated, only the caller's rollback
            ' undoes that first update. This method must therefore run inside the caller's
            ' transaction.
            If db.ExecuteSql5(Sql, -1) = 0 Then
                ' A missing N01_05 row also gives a count of zero, so it is reported with the same
                ' message as a stamp mismatch.
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            End If

            ' Both expected stamps now equal the one just written, and the session copy is
            ' refreshed, so a second save from this screen matches the updated rows.
            gupdchk(1) = gupdchk(0)
            ' Session("UpdChk") is written here, before the caller commits. If a later step of the
            ' save fails, 登録ボタン_Click puts the saved copy back.
            gupdchk(2) = gupdchk(0)
            Session("UpdChk") = gupdchk
            updflg = True
        Catch ex As Exception
            Dim Host As String = System.Web.HttpContext.Current.Request.UserHostAddress() 'ホスト名（ＩＰアドレス）
            Dim Brow As String = Request.Browser.Browser & Request.Browser.Version 'ブラウザの種類とバージョン
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, Host, Brow, guserid, "N01画面01",
                                            msg_id, ex.Source, ex.Message))
            ' Rethrown so the caller's rollback also undoes the N01_01 update if the N01_05 update
            ' failed.
            Throw ex
        End Try

        ' The function either returns True or throws; it never returns False.
        Return updflg

    End Function

    '==========================================
    '機能：データテーブルのSELECT文生成
    '引数：なし
    '戻値：SQL文
    '==========================================
    Private Function Sql_Select_Set() As String

        Dim Sql As String = ""                                                      'SQL文格納変数

        'ＳＱＬ文の作成
        Sql = "select "
        ' Every column gets a tb1_ or tb2_ prefix. UPDCHK exists in both tables, and the prefix
        ' lets Gamen_Set read it twice by name.
        Sql += " tb1.NENDO as tb1_NENDO"
        Sql += ",tb1.DIV as tb1_DIV"
        Sql += ",tb1.区分 as tb1_区分"
        Sql += ",tb1.TCD as tb1_TCD"
        Sql += ",tb1.HCD as tb1_HCD"
        Sql += ",tb1.NN1_101 as tb1_NN1_101"
        Sql += ",tb1.NN1_102 as tb1_NN1_102"
        Sql += ",tb1.NN1_104 as tb1_NN1_104"
        Sql += ",tb1.NN1_105 as tb1_NN1_105"
        Sql += ",tb1.NN1_111 as tb1_NN1_111"
        Sql += ",tb1.NN1_112 as tb1_NN1_112"
        Sql += ",tb1.NN1_114 as tb1_NN1_114"
        Sql += ",tb1.NN1_115 as tb1_NN1_115"
        Sql += ",tb1.NN1_121 as tb1_NN1_121"
        Sql += ",tb1.NN1_122 as tb1_NN1_122"
        Sql += ",tb1.NN1_124 as tb1_NN1_124"
        Sql += ",tb1.NN1_125 as tb1_NN1_125"
        Sql += ",tb1.NN1_131 as tb1_NN1_131"
        Sql += ",tb1.NN1_132 as tb1_NN1_132"
        Sql += ",tb1.NN1_134 as tb1_NN1_134"
        Sql += ",tb1.NN1_135 as tb1_NN1_135"
        Sql += ",tb1.NN1_141 as tb1_NN1_141"
        Sql += ",tb1.NN1_142 as tb1_NN1_142"
        Sql += ",tb1.NN1_144 as tb1_NN1_144"
        Sql += ",tb1.NN1_145 as tb1_NN1_145"
        Sql += ",tb1.NN1_151 as tb1_NN1_151"
        Sql += ",tb1.NN1_152 as tb1_NN1_152"
        Sql += ",tb1.NN1_154 as tb1_NN1_154"
        Sql += ",tb1.NN1_155 as tb1_NN1_155"
        Sql += ",tb1.NN1_161 as tb1_NN1_161"
        Sql += ",tb1.NN1_162 as tb1_NN1_162"
        Sql += ",tb1.NN1_164 as tb1_NN1_164"
        Sql += ",tb1.NN1_165 as tb1_NN1_165"
        Sql += ",tb1.NN1_171 as tb1_NN1_171"
        Sql += ",tb1.NN1_172 as tb1_NN1_172"
        Sql += ",tb1.NN1_174 as tb1_NN1_174"
        Sql += ",tb1.NN1_175 as tb1_NN1_175"
        Sql += ",tb1.NN1_181 as tb1_NN1_181"
        Sql += ",tb1.NN1_182 as tb1_NN1_182"
        Sql += ",tb1.NN1_184 as tb1_NN1_184"
        Sql += ",tb1.NN1_185 as tb1_NN1_185"
        Sql += ",tb1.NN1_120 as tb1_NN1_120"
        Sql += ",tb1.NN1_130 as tb1_NN1_130"
        Sql += ",tb1.NN1_140 as tb1_NN1_140"
        Sql += ",tb1.NN1_150 as tb1_NN1_150"
        Sql += ",tb1.NN1_160 as tb1_NN1_160"
        Sql += ",tb1.NN1_170 as tb1_NN1_170"
        Sql += ",tb1.NN1_180 as tb1_NN1_180"
        Sql += ",tb1.NN1_110 as tb1_NN1_110"
        Sql += ",tb1.NN1_103 as tb1_NN1_103"
        Sql += ",tb1.NN1_113 as tb1_NN1_113"
        Sql += ",tb1.NN1_123 as tb1_NN1_123"
        Sql += ",tb1.NN1_133 as tb1_NN1_133"
        Sql += ",tb1.NN1_143 as tb1_NN1_143"
        Sql += ",tb1.NN1_153 as tb1_NN1_153"
        Sql += ",tb1.NN1_163 as tb1_NN1_163"
        Sql += ",tb1.NN1_173 as tb1_NN1_173"
        Sql += ",tb1.NN1_183 as tb1_NN1_183"
        Sql += ",tb1.NN1_191 as tb1_NN1_191"
        Sql += ",tb1.NN1_192 as tb1_NN1_192"
        Sql += ",tb1.NN1_193 as tb1_NN1_193"
        Sql += ",tb1.NN1_194 as tb1_NN1_194"
        Sql += ",tb1.NN1_195 as tb1_NN1_195"
        Sql += ",tb2.NN1_501 as tb2_NN1_501"
        Sql += ",tb2.NN1_502 as tb2_NN1_502"
        Sql += ",tb2.NN1_503 as tb2_NN1_503"
        Sql += ",tb2.NN1_504 as tb2_NN1_504"
        Sql += ",tb2.NN1_505 as tb2_NN1_505"
        ' The two stamps read here become gupdchk(1) and gupdchk(2), the values that the update
        ' guards compare against.
        Sql += ",tb1.UPDCHK as tb1_UPDCHK"
        Sql += ",tb2.UPDCHK as tb2_UPDCHK"
        Sql += " from N01_01 as tb1"
        ' Inner join: data appears only when matching rows exist in both N01_01 and N01_05. N01_05
        ' is matched on TCD, HCD, TUKI and 区分.
        Sql += " inner join N01_05 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.TUKI =  tb2.TUKI and tb1.区分 =  tb2.区分"
        ' Codes are written unpadded and unquoted, and TUKI is quoted in the default date format.
        ' The DIV condition applies to N01_01 only, so N01_05 is filtered just through the join.
        Sql += "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & "  " &
                " and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & "  " &
                " and   tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "' " &
                " and   tb1.区分 =  " & gikbn1 &
                " And tb1.DIV = " & gdiv
        ' Each generated statement ends with a semicolon, as the update statements do.
        Sql += ";"
        Return Sql

    End Function

    '==========================================
    '機能：データを画面にセット
    '引数：ページデータ
    '戻値：なし
    '==========================================
    Private Function Gamen_Set(ByVal Rd As OdbcDataReader) As Boolean
        '
        '****************************************************************************************
        '* 処理概要   :   テーブルから取得した情報を、画面項目に移し変える
        '* パラメータ :   Rd     -   共通の値を取得しているレコード
        '* 返　り　値 :   True - 正常終了
        '* 備      考 :   なし
        '****************************************************************************************
        NN1_101.Text = IIf(IsDBNull(Rd("tb1_NN1_101")) = False, String.Format("{0:###,###,##0}", Rd("tb1_NN1_101")), "0")
        ' A null numeric column shows as "0". The leading # signs do not cap the length, so
        ' 1234567890123 still shows in full as "1,234,567,890,123".
        NN1_102.Text = IIf(IsDBNull(Rd("tb1_NN1_102")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_102")), "0")
        ' IIf evaluates both branches, so String.Format also runs when the value is DBNull. DBNull
        ' formats as an empty string and does not throw, and IIf then picks "0".
        NN1_103.Text = IIf(IsDBNull(Rd("tb1_NN1_103")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_103")), "0")
        NN1_104.Text = IIf(IsDBNull(Rd("tb1_NN1_104")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_104")), "0")
        NN1_105.Text = IIf(IsDBNull(Rd("tb1_NN1_105")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_105")), "0")
        ' A null text column (NN1_110, NN1_120 through NN1_180) shows as an empty box, not "0".
        NN1_110.Text = IIf(IsDBNull(Rd("tb1_NN1_110")) = False, Rd("tb1_NN1_110"), "")
        ' The shorter pattern, used on the first box of each row, gives the same text as the
        ' longer one: 1234567 shows as "1,234,567" with either.
        NN1_111.Text = IIf(IsDBNull(Rd("tb1_NN1_111")) = False, String.Format("{0:###,###,##0}", Rd("tb1_NN1_111")), "0")
        ' A stored fraction is shown rounded to a whole number. Read-only boxes are written back
        ' from their text, so saving stores that rounded figure.
        NN1_112.Text = IIf(IsDBNull(Rd("tb1_NN1_112")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_112")), "0")
        NN1_113.Text = IIf(IsDBNull(Rd("tb1_NN1_113")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_113")), "0")
        NN1_114.Text = IIf(IsDBNull(Rd("tb1_NN1_114")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_114")), "0")
        NN1_115.Text = IIf(IsDBNull(Rd("tb1_NN1_115")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_115")), "0")
        NN1_120.Text = IIf(IsDBNull(Rd("tb1_NN1_120")) = False, Rd("tb1_NN1_120"), "")
        NN1_121.Text = IIf(IsDBNull(Rd("tb1_NN1_121")) = False, String.Format("{0:###,###,##0}", Rd("tb1_NN1_121")), "0")
        NN1_122.Text = IIf(IsDBNull(Rd("tb1_NN1_122")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_122")), "0")
        NN1_123.Text = IIf(IsDBNull(Rd("tb1_NN1_123")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_123")), "0")
        NN1_124.Text = IIf(IsDBNull(Rd("tb1_NN1_124")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_124")), "0")
        NN1_125.Text = IIf(IsDBNull(Rd("tb1_NN1_125")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_125")), "0")
        NN1_130.Text = IIf(IsDBNull(Rd("tb1_NN1_130")) = False, Rd("tb1_NN1_130"), "")
        NN1_131.Text = IIf(IsDBNull(Rd("tb1_NN1_131")) = False, String.Format("{0:###,###,##0}", Rd("tb1_NN1_131")), "0")
        NN1_132.Text = IIf(IsDBNull(Rd("tb1_NN1_132")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_132")), "0")
        NN1_133.Text = IIf(IsDBNull(Rd("tb1_NN1_133")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_133")), "0")
        NN1_134.Text = IIf(IsDBNull(Rd("tb1_NN1_134")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_134")), "0")
        NN1_135.Text = IIf(IsDBNull(Rd("tb1_NN1_135")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_135")), "0")
        NN1_140.Text = IIf(IsDBNull(Rd("tb1_NN1_140")) = False, Rd("tb1_NN1_140"), "")
        NN1_141.Text = IIf(IsDBNull(Rd("tb1_NN1_141")) = False, String.Format("{0:###,###,##0}", Rd("tb1_NN1_141")), "0")
        NN1_142.Text = IIf(IsDBNull(Rd("tb1_NN1_142")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_142")), "0")
        NN1_143.Text = IIf(IsDBNull(Rd("tb1_NN1_143")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_143")), "0")
        NN1_144.Text = IIf(IsDBNull(Rd("tb1_NN1_144")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_144")), "0")
        NN1_145.Text = IIf(IsDBNull(Rd("tb1_NN1_145")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_145")), "0")
        NN1_150.Text = IIf(IsDBNull(Rd("tb1_NN1_150")) = False, Rd("tb1_NN1_150"), "")
        NN1_151.Text = IIf(IsDBNull(Rd("tb1_NN1_151")) = False, String.Format("{0:###,###,##0}", Rd("tb1_NN1_151")), "0")
        NN1_152.Text = IIf(IsDBNull(Rd("tb1_NN1_152")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_152")), "0")
        NN1_153.Text = IIf(IsDBNull(Rd("tb1_NN1_153")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_153")), "0")
        NN1_154.Text = IIf(IsDBNull(Rd("tb1_NN1_154")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_154")), "0")
        NN1_155.Text = IIf(IsDBNull(Rd("tb1_NN1_155")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_155")), "0")
        NN1_160.Text = IIf(IsDBNull(Rd("tb1_NN1_160")) = False, Rd("tb1_NN1_160"), "")
        NN1_161.Text = IIf(IsDBNull(Rd("tb1_NN1_161")) = False, String.Format("{0:###,###,##0}", Rd("tb1_NN1_161")), "0")
        NN1_162.Text = IIf(IsDBNull(Rd("tb1_NN1_162")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_162")), "0")
        NN1_163.Text = IIf(IsDBNull(Rd("tb1_NN1_163")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_163")), "0")
        NN1_164.Text = IIf(IsDBNull(Rd("tb1_NN1_164")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_164")), "0")
        NN1_165.Text = IIf(IsDBNull(Rd("tb1_NN1_165")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_165")), "0")
        NN1_170.Text = IIf(IsDBNull(Rd("tb1_NN1_170")) = False, Rd("tb1_NN1_170"), "")
        NN1_171.Text = IIf(IsDBNull(Rd("tb1_NN1_171")) = False, String.Format("{0:###,###,##0}", Rd("tb1_NN1_171")), "0")
        NN1_172.Text = IIf(IsDBNull(Rd("tb1_NN1_172")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_172")), "0")
        NN1_173.Text = IIf(IsDBNull(Rd("tb1_NN1_173")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_173")), "0")
        NN1_174.Text = IIf(IsDBNull(Rd("tb1_NN1_174")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_174")), "0")
        NN1_175.Text = IIf(IsDBNull(Rd("tb1_NN1_175")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_175")), "0")
        NN1_185.Text = IIf(IsDBNull(Rd("tb1_NN1_185")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_185")), "0")
        NN1_180.Text = IIf(IsDBNull(Rd("tb1_NN1_180")) = False, Rd("tb1_NN1_180"), "")
        NN1_181.Text = IIf(IsDBNull(Rd("tb1_NN1_181")) = False, String.Format("{0:###,###,##0}", Rd("tb1_NN1_181")), "0")
        NN1_182.Text = IIf(IsDBNull(Rd("tb1_NN1_182")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_182")), "0")
        NN1_183.Text = IIf(IsDBNull(Rd("tb1_NN1_183")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_183")), "0")
        NN1_184.Text = IIf(IsDBNull(Rd("tb1_NN1_184")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_184")), "0")
        ' NN1_191 to NN1_195 and the N01_05 values NN1_501 to NN1_505 fill read-only boxes, so
        ' only this method changes their text.
        NN1_191.Text = IIf(IsDBNull(Rd("tb1_NN1_191")) = False, String.Format("{0:###,###,##0}", Rd("tb1_NN1_191")), "0")
        NN1_192.Text = IIf(IsDBNull(Rd("tb1_NN1_192")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_192")), "0")
        NN1_193.Text = IIf(IsDBNull(Rd("tb1_NN1_193")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_193")), "0")
        NN1_194.Text = IIf(IsDBNull(Rd("tb1_NN1_194")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_194")), "0")
        NN1_195.Text = IIf(IsDBNull(Rd("tb1_NN1_195")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_195")), "0")
        NN1_501.Text = IIf(IsDBNull(Rd("tb2_NN1_501")) = False, String.Format("{0:###,###,##0}", Rd("tb2_NN1_501")), "0")
        NN1_502.Text = IIf(IsDBNull(Rd("tb2_NN1_502")) = False, String.Format("{0:###,###,###,##0}", Rd("tb2_NN1_502")), "0")
        NN1_503.Text = IIf(IsDBNull(Rd("tb2_NN1_503")) = False, String.Format("{0:###,###,###,##0}", Rd("tb2_NN1_503")), "0")
        NN1_504.Text = IIf(IsDBNull(Rd("tb2_NN1_504")) = False, String.Format("{0:###,###,###,##0}", Rd("tb2_NN1_504")), "0")
        NN1_505.Text = IIf(IsDBNull(Rd("tb2_NN1_505")) = False, String.Format("{0:###,###,###,##0}", Rd("tb2_NN1_505")), "0")

        ﾈﾝﾄﾞ.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度"
        ﾈﾝｹﾞﾂ.Text = cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & Val(gﾈﾝｹﾞﾂ.ToString("MM")) & "月"
        年月.Text = "  " & cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度" & " : " & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & Val(gﾈﾝｹﾞﾂ.ToString("MM")) & "月"
        gupdchk(0) = ""
        ' These become the expected UPDCHK values for the next update. Element 0 is cleared
        ' because no save is in progress.
        gupdchk(1) = Rd("tb1_UPDCHK")
        ' Neither UPDCHK column may be null. A DBNull cannot be converted to the String element,
        ' so the assignment throws, and Data_Set reports the error.
        gupdchk(2) = Rd("tb2_UPDCHK")
        Session("UpdChk") = gupdchk
        ' Always True; a missing column name or a failed conversion above throws instead.
        Return True
    End Function

    '==========================================
    '機能：入力データチェック
    '引数：なし
    '戻値：False - エラー
    '==========================================
    Private Function Gamen_Check() As Boolean
        ' Normalizes every editable box in place and returns False if any numeric box did not hold
        ' a number.
        Dim flg As Boolean = False
        ' Remembers the first numeric box that failed, in check order: NN1_101, 102, 104, 105, 111
        ' and so on. That is not always the order on screen.
        Dim fcs As TextBox = Nothing

        '数字項目の使用可能文字は「0～9」
        NN1_101.Text = StrConv(NN1_101.Text, VbStrConv.Narrow)
        ' IsNumeric fails on an empty box, so a cleared box is reset to 0 and reported as an error
        ' rather than saved as zero.
        If IsNumeric(NN1_101.Text) = False Then
            ' The Integer 0 becomes the text "0" by implicit conversion.
            NN1_101.Text = 0
            ' Only the first invalid box gets focus. Later invalid boxes are still reset to 0.
            If flg = False Then
                flg = True
                fcs = NN1_101
            End If
        Else
            ' Reformatting rounds to a whole number, away from zero, and adds separators. For
            ' example, "１２３４．５" is narrowed to "1234.5" and becomes "1,235"; the rounded value is
            ' what gets stored.
            NN1_101.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN1_101.Text))
        End If
        ' Each numeric box below goes through the same steps as NN1_101: narrow, check, then
        ' either reset or reformat. Both format patterns produce the same text.
        NN1_102.Text = StrConv(NN1_102.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_102.Text) = False Then
            NN1_102.Text = 0
            If flg = False Then
                flg = True
                fcs = NN1_102
            End If
        Else
            NN1_102.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_102.Text))
        End If
        NN1_104.Text = StrConv(NN1_104.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_104.Text) = False Then
            NN1_104.Text = 0
            If flg = False Then
                flg = True
                fcs = NN1_104
            End If
        Else
            NN1_104.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_104.Text))
        End If
        NN1_105.Text = StrConv(NN1_105.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_105.Text) = False Then
            NN1_105.Text = 0
            If flg = False Then
                flg = True
                fcs = NN1_105
            End If
        Else
            NN1_105.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_105.Text))
        End If


        ' Text columns are cut to the box's MaxLength here, because a posted value is not bound by
        ' the browser-side limit.
        NN1_110.Text = cm.StrCut(NN1_110.Text, NN1_110.MaxLength)
        NN1_111.Text = StrConv(NN1_111.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_111.Text) = False Then
            NN1_111.Text = 0
            If flg = False Then
                flg = True
                fcs = NN1_111
            End If
        Else
            NN1_111.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN1_111.Text))
        End If
        NN1_112.Text = StrConv(NN1_112.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_112.Text) = False Then
            NN1_112.Text = 0
            If flg = False Then
                flg = True
                fcs = NN1_112
            End If
        Else
            NN1_112.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_112.Text))
        End If
        ' Group separators are accepted anywhere in the integer part, so "1,2,3" passes and is
        ' reformatted as "123". A leading minus also passes, so "-5" is kept as -5.
        NN1_114.Text = StrConv(NN1_114.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_114.Text) = False Then
            NN1_114.Text = 0
            If flg = False Then
                flg = True
                fcs = NN1_114
            End If
        Else
            NN1_114.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_114.Text))
        End If
        NN1_115.Text = StrConv(NN1_115.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_115.Text) = False Then
            NN1_115.Text = 0
            If flg = False Then
                flg = True
                fcs = NN1_115
            End If
        Else
            NN1_115.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_115.Text))
        End If
        ' Each text column is cut the same way as NN1_110. Text columns never set the error flag.
        NN1_120.Text = cm.StrCut(NN1_120.Text, NN1_120.MaxLength)
        NN1_121.Text = StrConv(NN1_121.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_121.Text) = False Then
            NN1_121.Text = 0
            If flg = False Then
                flg = True
                fcs = NN1_121
            End If
        Else
            NN1_121.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN1_121.Text))
        End If
        NN1_122.Text = StrConv(NN1_122.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_122.Text) = False Then
            NN1_122.Text = 0
            If flg = False Then
                flg = True
                fcs = NN1_122
            End If
        Else
            NN1_122.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_122.Text))
        End If
        NN1_124.Text = StrConv(NN1_124.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_124.Text) = False Then
            NN1_124.Text = 0
            If flg = False Then
                flg = True
                fcs = NN1_124
            End If
        Else
            NN1_124.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_124.Text))
        End If
        NN1_125.Text = StrConv(NN1_125.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_125.Text) = False Then
            NN1_125.Text = 0
            If flg = False Then
                flg = True
                fcs = NN1_125
            End If
        Else
            NN1_125.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_125.Text))
        End If
        NN1_130.Text = cm.StrCut(NN1_130.Text, NN1_130.MaxLength)
        NN1_131.Text = StrConv(NN1_131.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_131.Text) = False Then
            NN1_131.Text = 0
            If flg = False Then
                flg = True
                fcs = NN1_131
            End If
        Else
            NN1_131.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN1_131.Text))
        End If
        NN1_132.Text = StrConv(NN1_132.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_132.Text) = False Then
            NN1_132.Text = 0
            If flg = False Then
                flg = True
                fcs = NN1_132
            End If
        Else
            NN1_132.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_132.Text))
        End If
        NN1_134.Text = StrConv(NN1_134.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_134.Text) = False Then
            NN1_134.Text = 0
            If flg = False Then
                flg = True
                fcs = NN1_134
            End If
        Else
            NN1_134.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_134.Text))
        End If
        NN1_135.Text = StrConv(NN1_135.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_135.Text) = False Then
            NN1_135.Text = 0
            If flg = False Then
                flg = True
                fcs = NN1_135
            End If
        Else
            NN1_135.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_135.Text))
        End If
        NN1_140.Text = cm.StrCut(NN1_140.Text, NN1_140.MaxLength)
        NN1_141.Text = StrConv(NN1_141.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_141.Text) = False Then
            NN1_141.Text = 0
            If flg = False Then
                flg = True
                fcs = NN1_141
            End If
        Else
            NN1_141.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN1_141.Text))
        End If
        NN1_142.Text = StrConv(NN1_142.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_142.Text) = False Then
            NN1_142.Text = 0
            If flg = False Then
                flg = True
                fcs = NN1_142
            End If
        Else
            NN1_142.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_142.Text))
        End If
        NN1_144.Text = StrConv(NN1_144.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_144.Text) = False Then
            NN1_144.Text = 0
            If flg = False Then
                flg = True
                fcs = NN1_144
            End If
        Else
            NN1_144.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_144.Text))
        End If
        NN1_145.Text = StrConv(NN1_145.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_145.Text) = False Then
            NN1_145.Text = 0
            If flg = False Then
                flg = True
                fcs = NN1_145
            End If
        Else
            NN1_145.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_145.Text))
        End If
        NN1_150.Text = cm.StrCut(NN1_150.Text, NN1_150.MaxLength)
        NN1_151.Text = StrConv(NN1_151.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_151.Text) = False Then
            NN1_151.Text = 0
            If flg = False Then
                flg = True
                fcs = NN1_151
            End If
        Else
            NN1_151.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN1_151.Text))
        End If
        NN1_152.Text = StrConv(NN1_152.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_152.Text) = False Then
            NN1_152.Text = 0
            If flg = False Then
                flg = True
                fcs = NN1_152
            End If
        Else
            NN1_152.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_152.Text))
        End If
        NN1_154.Text = StrConv(NN1_154.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_154.Text) = False Then
            NN1_154.Text = 0
            If flg = False Then
                flg = True
                fcs = NN1_154
            End If
        Else
            NN1_154.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_154.Text))
        End If
        NN1_155.Text = StrConv(NN1_155.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_155.Text) = False Then
            NN1_155.Text = 0
            If flg = False Then
                flg = True
                fcs = NN1_155
            End If
        Else
            NN1_155.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_155.Text))
        End If
        NN1_160.Text = cm.StrCut(NN1_160.Text, NN1_160.MaxLength)
        NN1_161.Text = StrConv(NN1_161.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_161.Text) = False Then
            NN1_161.Text = 0
            If flg = False Then
                flg = True
                fcs = NN1_161
            End If
        Else
            NN1_161.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN1_161.Text))
        End If
        NN1_162.Text = StrConv(NN1_162.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_162.Text) = False Then
            NN1_162.Text = 0
            If flg = False Then
                flg = True
                fcs = NN1_162
            End If
        Else
            NN1_162.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_162.Text))
        End If
        NN1_164.Text = StrConv(NN1_164.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_164.Text) = False Then
            NN1_164.Text = 0
            If flg = False Then
                flg = True
                fcs = NN1_164
            End If
        Else
            NN1_164.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_164.Text))
        End If
        NN1_165.Text = StrConv(NN1_165.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_165.Text) = False Then
            NN1_165.Text = 0
            If flg = False Then
                flg = True
                fcs = NN1_165
            End If
        Else
            NN1_165.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_165.Text))
        End If
        NN1_170.Text = cm.StrCut(NN1_170.Text, NN1_170.MaxLength)
        NN1_171.Text = StrConv(NN1_171.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_171.Text) = False Then
            NN1_171.Text = 0
            If flg = False Then
                flg = True
                fcs = NN1_171
            End If
        Else
            NN1_171.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN1_171.Text))
        End If
        NN1_172.Text = StrConv(NN1_172.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_172.Text) = False Then
            NN1_172.Text = 0
            If flg = False Then
                flg = True
                fcs = NN1_172
            End If
        Else
            NN1_172.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_172.Text))
        End If
        NN1_174.Text = StrConv(NN1_174.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_174.Text) = False Then
            NN1_174.Text = 0
            If flg = False Then
                flg = True
                fcs = NN1_174
            End If
        Else
            NN1_174.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_174.Text))
        End If
        NN1_175.Text = StrConv(NN1_175.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_175.Text) = False Then
            NN1_175.Text = 0
            If flg = False Then
                flg = True
                fcs = NN1_175
            End If
        Else
            NN1_175.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_175.Text))
        End If
        ' NN1_185 is checked here, after NN1_175. When several boxes fail, it therefore comes
        ' before NN1_181 in focus order.
        NN1_185.Text = StrConv(NN1_185.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_185.Text) = False Then
            NN1_185.Text = 0
            If flg = False Then
                flg = True
                fcs = NN1_185
            End If
        Else
            NN1_185.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_185.Text))
        End If
        NN1_180.Text = cm.StrCut(NN1_180.Text, NN1_180.MaxLength)
        NN1_181.Text = StrConv(NN1_181.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_181.Text) = False Then
            NN1_181.Text = 0
            If flg = False Then
                flg = True
                fcs = NN1_181
            End If
        Else
            NN1_181.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN1_181.Text))
        End If
        NN1_182.Text = StrConv(NN1_182.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_182.Text) = False Then
            NN1_182.Text = 0
            If flg = False Then
                flg = True
                fcs = NN1_182
            End If
        Else
            NN1_182.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_182.Text))
        End If
        NN1_184.Text = StrConv(NN1_184.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_184.Text) = False Then
            NN1_184.Text = 0
            If flg = False Then
                flg = True
                fcs = NN1_184
            End If
        Else
            NN1_184.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_184.Text))
        End If

        ' Every box has already been normalized, so when this message appears all bad entries show
        ' as 0.
        If flg = True Then
            ' The dialog is only registered here. It appears when the page returns to the browser,
            ' with every bad box already showing 0.
            JMsgBox("データチェック", "入力内容を確認して下さい。")
            ' fcs is always set when flg is True, because both are set together on the first
            ' failure.
            fcs.Focus()
            ' False makes 登録ボタン_Click skip the save entirely, so no connection is opened.
            Return False
        Else
            Return True
        End If

    End Function

    '==========================================
    '機能：テーブルを更新するSQL文の設定
    '引数：なし
    '戻値：SQL文
    '==========================================
    Private Function Sql_Update_Set_01() As String

        ' Writes every numeric column shown, including the read-only ones, plus the new UPDCHK
        ' stamp.
        Dim Sql As String = "UPDATE N01_01 SET "                         'SQL文格納変数

        ' Decimal.Parse accepts the thousands separators added by Gamen_Check and Gamen_Set, so
        ' "1,235" is written as 1235.
        Sql += " NN1_101 =  " & Decimal.Parse(NN1_101.Text).ToString
        ' After Gamen_Check or Gamen_Set, every box holds a whole number. ToString therefore gives
        ' digits with an optional minus sign and no decimal or group separator, whatever the
        ' culture.
        Sql += ",NN1_102 =  " & Decimal.Parse(NN1_102.Text).ToString
        ' NN1_103 is read-only and unchecked, so the value written is whatever Gamen_Set last put
        ' in the box.
        Sql += ",NN1_103 =  " & Decimal.Parse(NN1_103.Text).ToString
        Sql += ",NN1_104 =  " & Decimal.Parse(NN1_104.Text).ToString
        Sql += ",NN1_105 =  " & Decimal.Parse(NN1_105.Text).ToString
        ' Text columns are the only quoted values. Numbers go in unquoted after parsing.
        Sql += ",NN1_110 = '" & cm.SanitizeSQL(NN1_110.Text) & "'"
        Sql += ",NN1_111 =  " & Decimal.Parse(NN1_111.Text).ToString
        Sql += ",NN1_112 =  " & Decimal.Parse(NN1_112.Text).ToString
        Sql += ",NN1_113 =  " & Decimal.Parse(NN1_113.Text).ToString
        Sql += ",NN1_114 =  " & Decimal.Parse(NN1_114.Text).ToString
        Sql += ",NN1_115 =  " & Decimal.Parse(NN1_115.Text).ToString
        Sql += ",NN1_120 = '" & cm.SanitizeSQL(NN1_120.Text) & "'"
        Sql += ",NN1_121 =  " & Decimal.Parse(NN1_121.Text).ToString
        Sql += ",NN1_122 =  " & Decimal.Parse(NN1_122.Text).ToString
        Sql += ",NN1_123 =  " & Decimal.Parse(NN1_123.Text).ToString
        Sql += ",NN1_124 =  " & Decimal.Parse(NN1_124.Text).ToString
        Sql += ",NN1_125 =  " & Decimal.Parse(NN1_125.Text).ToString
        Sql += ",NN1_130 = '" & cm.SanitizeSQL(NN1_130.Text) & "'"
        Sql += ",NN1_131 =  " & Decimal.Parse(NN1_131.Text).ToString
        Sql += ",NN1_132 =  " & Decimal.Parse(NN1_132.Text).ToString
        Sql += ",NN1_133 =  " & Decimal.Parse(NN1_133.Text).ToString
        Sql += ",NN1_134 =  " & Decimal.Parse(NN1_134.Text).ToString
        Sql += ",NN1_135 =  " & Decimal.Parse(NN1_135.Text).ToString
        Sql += ",NN1_140 = '" & cm.SanitizeSQL(NN1_140.Text) & "'"
        Sql += ",NN1_141 =  " & Decimal.Parse(NN1_141.Text).ToString
        Sql += ",NN1_142 =  " & Decimal.Parse(NN1_142.Text).ToString
        Sql += ",NN1_143 =  " & Decimal.Parse(NN1_143.Text).ToString
        Sql += ",NN1_144 =  " & Decimal.Parse(NN1_144.Text).ToString
        Sql += ",NN1_145 =  " & Decimal.Parse(NN1_145.Text).ToString
        Sql += ",NN1_150 = '" & cm.SanitizeSQL(NN1_150.Text) & "'"
        Sql += ",NN1_151 =  " & Decimal.Parse(NN1_151.Text).ToString
        Sql += ",NN1_152 =  " & Decimal.Parse(NN1_152.Text).ToString
        Sql += ",NN1_153 =  " & Decimal.Parse(NN1_153.Text).ToString
        Sql += ",NN1_154 =  " & Decimal.Parse(NN1_154.Text).ToString
        Sql += ",NN1_155 =  " & Decimal.Parse(NN1_155.Text).ToString
        Sql += ",NN1_160 = '" & cm.SanitizeSQL(NN1_160.Text) & "'"
        Sql += ",NN1_161 =  " & Decimal.Parse(NN1_161.Text).ToString
        Sql += ",NN1_162 =  " & Decimal.Parse(NN1_162.Text).ToString
        Sql += ",NN1_163 =  " & Decimal.Parse(NN1_163.Text).ToString
        Sql += ",NN1_164 =  " & Decimal.Parse(NN1_164.Text).ToString
        Sql += ",NN1_165 =  " & Decimal.Parse(NN1_165.Text).ToString
        Sql += ",NN1_170 = '" & cm.SanitizeSQL(NN1_170.Text) & "'"
        Sql += ",NN1_171 =  " & Decimal.Parse(NN1_171.Text).ToString
        Sql += ",NN1_172 =  " & Decimal.Parse(NN1_172.Text).ToString
        Sql += ",NN1_173 =  " & Decimal.Parse(NN1_173.Text).ToString
        Sql += ",NN1_174 =  " & Decimal.Parse(NN1_174.Text).ToString
        Sql += ",NN1_175 =  " & Decimal.Parse(NN1_175.Text).ToString
        Sql += ",NN1_185 =  " & Decimal.Parse(NN1_185.Text).ToString
        Sql += ",NN1_180 = '" & cm.SanitizeSQL(NN1_180.Text) & "'"
        Sql += ",NN1_181 =  " & Decimal.Parse(NN1_181.Text).ToString
        Sql += ",NN1_182 =  " & Decimal.Parse(NN1_182.Text).ToString
        Sql += ",NN1_183 =  " & Decimal.Parse(NN1_183.Text).ToString
        Sql += ",NN1_184 =  " & Decimal.Parse(NN1_184.Text).ToString
        Sql += ",NN1_191 =  " & Decimal.Parse(NN1_191.Text).ToString
        Sql += ",NN1_192 =  " & Decimal.Parse(NN1_192.Text).ToString
        Sql += ",NN1_193 =  " & Decimal.Parse(NN1_193.Text).ToString
        Sql += ",NN1_194 =  " & Decimal.Parse(NN1_194.Text).ToString
        Sql += ",NN1_195 =  " & Decimal.Parse(NN1_195.Text).ToString
        ' All the columns above and this stamp change together in one statement, so a row never
        ' holds new values with an old stamp.
        Sql += ",UPDCHK = '" & gupdchk(0) & "'"

        ' The key matches the WHERE clause of Sql_Select_Set, including DIV, so the row updated is
        ' the one on screen.
        Sql += "  where TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString &
                "   and   HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString &
                "   and   TUKI =  '" & gﾈﾝｹﾞﾂ & "' " &
                " and   区分 =  " & gikbn1 &
                "  and   DIV =  " & gdiv
        ' Concurrency guard. The row changes only if UPDCHK still holds the value read when the
        ' screen loaded (gupdchk(1)). SET writes the new stamp from gupdchk(0).
        Sql += " AND UPDCHK = '" & gupdchk(1) & "';"
        Return Sql

    End Function

    ''' <summary>
    ''' Builds the matching update for N01_05: the five read-only totals written back as displayed,
    ''' plus the new stamp.
    ''' </summary>
    Private Function Sql_Update_Set_02() As String

        Dim Sql As String = "UPDATE N01_05 SET "                         'SQL文格納変数

        ' These five values come only from Gamen_Set, because their boxes are read-only and skip
        ' Gamen_Check.
        Sql += " NN1_501 =  " & Decimal.Parse(NN1_501.Text).ToString
        Sql += ",NN1_502 =  " & Decimal.Parse(NN1_502.Text).ToString
        Sql += ",NN1_503 =  " & Decimal.Parse(NN1_503.Text).ToString
        Sql += ",NN1_504 =  " & Decimal.Parse(NN1_504.Text).ToString
        Sql += ",NN1_505 =  " & Decimal.Parse(NN1_505.Text).ToString
        Sql += ",UPDCHK = '" & gupdchk(0) & "'"
        ' No DIV condition here, matching the join in Sql_Select_Set, which links N01_05 without
        ' DIV.
        Sql += "  where TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString &
                "   and   HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString &
                "   and   TUKI =  '" & gﾈﾝｹﾞﾂ & "' " &
                " and   区分 =  " & gikbn1
        ' The same guard for N01_05, compared against the stamp read from that table, gupdchk(2).
        Sql += " AND UPDCHK = '" & gupdchk(2) & "';"
        Return Sql

    End Function

    '==========================================
    'OPTION処理：データ作成ボタンクリック処理
    '==========================================
    Protected Sub 登録ボタン_Click(sender As Object, e As EventArgs) Handles 登録ボタン.Click
        ' Opened only when Gamen_Check passes, and disconnected in Finally on both success and
        ' failure.
        Dim Db As New OdbcDbIf                          'データベース用オブジェクト
        ' Nine elements, the same as gupdchk, so the copy and the restore are whole-array.
        Dim para(8) As String
        ' Holds "登録ボタン_Click", used in the log line and as the message title on failure.
        Dim msg_id As String = System.Reflection.MethodBase.GetCurrentMethod().Name


        '******************　国保連転送用データチェック/作成処理　******************
        '入力内容が正しい事をチェック
        If Gamen_Check() = True Then

            '制御情報更新用にチェック用シーケンスをSAVE
            Array.Copy(gupdchk, para, 9)
            Try
                ' One connection and one transaction cover both updates, the recalculation and the
                ' re-read.
                Db.Connect("kokuho")
                ' The updates of N01_01 and N01_05, N1更新3 and the re-read all run inside this one
                ' transaction. A failure in any step leaves both tables as they were.
                Db.BeginTransaction()
                '入力画面に表示している内容で国保連データファイル送信用ワークテーブルを更新
                Call Data_Update(Db)

                '入力画面表示内容を更新後のものに更新
                Dim ks As New ClsKousin(Db)
                ' ClsKousin gets the same key fields as this page, and the open connection through
                ' its constructor.
                ks.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
                ks.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
                ks.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
                ks.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
                ' gdiv and gikbn1 select the same DIV and 区分 as the rows just updated.
                ks.gdiv = gdiv
                ks.gikbn1 = gikbn1
                ' Given the open connection, and called after both tables are updated and before
                ' commit.
                ks.N1更新3(gikbn1)
                ' Re-reads both rows on the same connection before commit, so the display and the
                ' session stamps match what is about to be committed. An error here rolls back the
                ' whole save.
                Data_Set(Db)
                ' After the commit, the session stamps written by Data_Set(Db) match the committed
                ' rows, so a second save from this screen passes the guards.
                Db.CommitTransaction()
                戻るボタン.OnClientClick = ""         'check
                ' Clearing OnClientClick just above removes the unsaved-data confirm. The button
                ' keeps that empty value on later postbacks, and 戻るボタン_Click reads it to choose
                ' the saved path.
                JMsgBox("データ登録", "入力したデータを登録しました。")
                戻るボタン.Focus()

            Catch ex As Exception
                ' Puts back the stamps that Data_Update overwrote in elements 1 and 2, and drops
                ' the unused new stamp in element 0.
                Array.Copy(para, gupdchk, 9)
                gupdchk(0) = String.Empty
                ' The restored stamps go back to the session, so the next attempt is compared
                ' against the values read when the screen loaded.
                Session("UpdChk") = gupdchk
                ' The rollback runs after the session is restored. If the rollback itself throws,
                ' the exception leaves the handler once Finally has disconnected, and nothing is
                ' logged.
                Db.RollbackTransaction()
                ' The same logging as in Data_Update, so a failure inside that method is written
                ' to the log twice: once there and once here.
                Dim Host As String = System.Web.HttpContext.Current.Request.UserHostAddress() 'ホスト名（ＩＰアドレス）
                Dim Brow As String = Request.Browser.Browser & Request.Browser.Version 'ブラウザの種類とバージョン
                cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, Host, Brow, guserid, "N01画面01",
                                                msg_id, ex.Source, ex.Message))
                ' msg_id is the dialog title, so the user sees "登録ボタン_Click" above the error text.
                JMsgBox(msg_id, ex.Message)
            Finally
                ' Runs after both success and failure.
                Db.Disconnect()
            End Try
        End If

    End Sub

    '==========================================
    'OPTION処理：戻るボタン処理
    '==========================================
    Protected Sub 戻るボタン_Click(sender As Object, e As EventArgs) Handles 戻るボタン.Click

        'データの書込み処理（条件設定）
        Dim itm As String = "入力処理"                                                'メニューファイルに書込むデータのアイテム
        Dim kbnDiv As Integer = 0
        Dim sc As String = ""                                                       'SQL格納変数
        ' sc names this screen's flag column in 東単有無表. For a DIV other than 1 to 4, itm and sc
        ' keep their defaults.
        Select Case gdiv
            Case 1
                itm += "　Ｎ表10"
                sc = "FLG14"
            Case 2
                itm += "　Ｎ表21"
                sc = "FLG15"
            Case 3
                itm += "　Ｎ表88負あり"
                sc = "FLG16"
            Case 4
                itm += "　Ｎ表88負なし"
                sc = "FLG17"
        End Select

        ' kbnDiv is 10 plus 区分 for 0, 2, 3, 4 and 5 (for example, 3 gives 13). Any other 区分 leaves
        ' it at 0.
        Select Case gikbn1
            Case 0
                itm += "（全体）"
                kbnDiv = 10
            Case 2
                itm += "（70一般）"
                kbnDiv = 12
            Case 3
                itm += "（70現役）"
                kbnDiv = 13
            Case 4
                itm += "（未就学）"
                kbnDiv = 14
            Case 5
                itm += "（前高齢）"
                kbnDiv = 15
        End Select
        'check未チェックなら初期状態に戻す・・print
        If 戻るボタン.OnClientClick = "" Then
            ' This branch runs only after a save in this page's life, once 登録ボタン_Click has cleared
            ' OnClientClick. Before any save, the confirm text set on first load is still there,
            ' and the Else branch runs.
            Dim obj As New TanClass

            'データのクリア（データベース更新）
            Call obj.TKS画(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, 0)

            '処理状況ファイルへの書込み処理（制御データ作成）
            Call cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報基礎", itm, "")
        Else
            ' Cancel path, taken when nothing has been saved from this page.
            Dim Db As New OdbcDbIf                          'データベース用オブジェクト
            Dim dsql As String
            ' Both deletes are sent in one call, separated by semicolons, on a connection of their
            ' own outside any transaction.
            dsql = "Delete From N01_01 Where TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & gdiv & " And 区分 = " & gikbn1 & ";"
            ' Both statements use every key, DIV included, so the N01_05 delete has a DIV
            ' condition that its update in Sql_Update_Set_02 does not use.
            dsql = dsql & "Delete From N01_05 Where TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & gdiv & " And 区分 = " & gikbn1 & ";"
            ' This month's rows are deleted only when this screen's flag column in 東単有無表 is 0. The
            ' row there is found through kbnDiv, not through 区分.
            If cm.Refer2("東単有無表", sc, "TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & kbnDiv, "") = 0 Then
                ' There is no Catch. A failed delete leaves the handler once the connection is
                ' closed, so the log line and the redirect below do not run.
                Try
                    Db.Connect("kokuho")        '接続
                    Db.ExecuteSql5(dsql, -1)
                Finally
                    ' The connection is closed and disposed even when the delete fails.
                    Db.Disconnect()
                    Db.Dispose()
                End Try
            End If
            'データのクリア（データベース更新）
            '処理状況ファイルへの書込み処理（制御データ作成）
            Call cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報基礎", itm + "（キャンセル）", "")
        End If
        '呼び出しメニューが無い場合：メニューへ戻る
        If gmenu = "" Then
            ' Falls back to the menu when no calling menu was passed.
            Response.Redirect("TKMENU.aspx")
        Else
            ' Response.Redirect ends the request, so nothing after it runs; gmenu is used exactly
            ' as given.
            Response.Redirect(gmenu)
        End If

    End Sub

    '==========================================
    '機能：別ウィンドウオープン処理
    '引数：pName     -   表示するアプリケーション名
    '戻値：なし
    '==========================================
    Private Sub Window_Open(ByVal pName As String, Optional pTitle As String = "印刷画面")
        ' A new Random is made on each call, so two calls in the same request can draw the same
        ' number.
        Dim r As New System.Random
        ' Next(99999) returns 0 to 99998, padded to five digits, so 42 becomes "00042". A repeated
        ' key registers only once, so a different random key lets several windows be registered in
        ' one request.
        Dim key As String = r.Next(99999).ToString("00000")
        ' pTitle becomes window.open's second argument, the target window name, so calls with the
        ' same title reuse one browser window.
        ClientScript.RegisterStartupScript(Me.GetType(), "Key" & key, "<script type='text/javascript'>window.open('" & _
                pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>")
    End Sub

    '==========================================
    '機能：メッセージBOX表示
    '引数：pMsg1     -   表示するメッセージ（タイトル）
    '               -   pMsg2     -   表示するメッセージ（詳細）
    '戻値：なし
    '==========================================
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        ' Quotes and line breaks are removed so the message cannot end the JavaScript string
        ' early. pMsg1 is inserted unchanged and must contain neither.
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        ' A fixed key registers only one script block per request. If JMsgBox is called twice in
        ' one request, only the first message appears.
        ClientScript.RegisterClientScriptBlock(Me.GetType, "Mess1", "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>")
    End Sub

End Class
End Namespace
