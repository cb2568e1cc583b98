' Code-behind for an ASP.NET entry page that shows and saves one month's figures for a prefecture,
' insurer, 区分 and DIV, stored across two tables, N04_01 and N04_05, joined on TCD, HCD, TUKI and
' 区分. Page_Load copies the selection from the Param session object, and on the first request it
' sets up the boxes, fills the headings and calls Data_Set, which runs Sql_Select_Set and hands
' the row to Gamen_Set. Saving goes through 登録ボタン_Click: Gamen_Check normalises the input, then
' one transaction runs Data_Update on both tables, ClsKousin.N4更新3, and Data_Set(db) to reload the
' row before commit. The gupdchk array, shared through Session("UpdChk"), carries the UPDCHK
' stamps read from each table, so each UPDATE matches a row only while its stored stamp is
' unchanged. 戻るボタン_Click leaves the page, either finishing through TanClass or, when nothing was
' saved, deleting the rows subject to a flag check.
Option Explicit On

Imports System.Data.Odbc
Imports System.Web
Imports System.Reflection
Namespace KLTAN13
''' <summary>
''' The fields below live only for one request, so Page_Load refills every one of them from the
''' session on each request, postbacks included, before any button handler reads them.
''' </summary>
Public Class N04画面01
    Inherits System.Web.UI.Page

    ' Used by Gamen_Check in place of the runtime IsNumeric. It accepts exactly the text that
    ' Decimal.Parse reads with the current culture, so every field that passes can be formatted.
    Private Shared Function IsNumeric(ByVal value As String) As Boolean
        Dim d As Decimal
        ' Decimal.TryParse(String) uses NumberStyles.Number, so surrounding spaces, a leading
        ' sign, one decimal point and group separators such as "1,234" pass, while an empty box or
        ' "1e3" fails and is treated as an input error.
        Return Decimal.TryParse(value, d)
    End Function

    Private guserid As String                                                       'ユーザーＩＤ
    Private gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer                                                '都道府県番号
    Private gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer                                                   '保険者番号
    Private gﾈﾝｹﾞﾂ As Date                                                           '提供年月（有効）
    Private gﾈﾝﾄﾞ As Date                                                           '提供年度（有効）
    ''' <summary>
    ''' Picks one of three detail types: 1, 2 and 3 choose the heading text, the FLG column checked
    ''' in 東単有無表 and the title in 戻るボタン_Click, and the value is part of every WHERE clause on
    ''' N04_01.
    ''' </summary>
    Private gdiv As Integer
    Private gmenu As String                                                         'メニュー
    ''' <summary>
    ''' 区分 of the rows this page reads, updates and may delete; it also selects the title suffix and
    ''' the 東単有無表 DIV value when leaving the page.
    ''' </summary>
    Private gikbn1 As Integer
    Private gikbn2 As Integer
    Private gikbn3 As Integer
    Private gskbn1 As String
    Private gskbn2 As String
    Private gskbn3 As String
    Private gchkkey As String
    ''' <summary>
    ''' Index 0 holds the new stamp written by the current save, index 1 the UPDCHK last read from
    ''' N04_01 and index 2 the one from N04_05; the remaining slots are carried along untouched when
    ''' the array is copied.
    ''' </summary>
    Private gupdchk() As String = {"", "", "", "", "", "", "", "", ""}              'updchk
    ''' <summary>
    ''' Shared helper instance supplying GetWareki, Refer, Refer2, StrCut, SanitizeSQL, LogWrite and
    ''' Log_Put to every method of the page.
    ''' </summary>
    Dim cm As New ClsCommon
    Dim pm As New ClsCommon.Param_Struct                                            '共通クラス用パラメータクラス

    ''' <summary>
    ''' Page Load fires before the Click handlers of a postback, which is why the selection fields
    ''' are copied here on every request and not only on the first one.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'セッション情報の取得
        If Session("Param") Is Nothing Then
            ' Without the Param session object no selection is known; Response.Redirect with one
            ' argument ends the response, so the assignments below do not run with an empty pm.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If

        'パラメータの取得
        guserid = pm.guserid                                                        'ユーザーＩＤ
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ                                        '都道府県番号
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ                                           '保険者番号
        gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ                                                   '提供年月（有効）
        gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ                                                    '提供年度（有効）
        gdiv = pm.gdiv
        gmenu = pm.gmenu                                                        'メニュー
        gikbn1 = pm.gikbn1
        gikbn2 = pm.gikbn2
        gikbn3 = pm.gikbn3
        gskbn1 = pm.gskbn1
        gskbn2 = pm.gskbn2
        gskbn3 = pm.gskbn3
        ' Builds a fixed-width key from the year, the year-month, the prefecture padded to two
        ' digits, the insurer to three and gdiv to two; for example prefecture 13, insurer 5 and
        ' gdiv 1 end the key with "1300501", 17 characters in all.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")
        ' A stamp array already in the session replaces the empty default, so stamps read on the
        ' first request survive into the postback that saves.
        If Not Session("UpdChk") Is Nothing Then gupdchk = CType(Session("UpdChk"), String())

        ' Everything in this block runs once; the control settings are kept in ViewState, so
        ' postbacks keep the read-only flags, focus scripts and headings without redoing the
        ' lookups.
        If Not IsPostBack Then
            '確認メッセージ
            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"

            ﾈﾝﾄﾞ.Visible = False                                                                 '非表示
            ﾈﾝｹﾞﾂ.Visible = False
            ' The DIV box is both read-only and hidden, so gdiv comes only from the session, never
            ' from posted input.
            DIV.ReadOnly = True
            DIV.Visible = False
            区分.Visible = False

            ' These boxes are display-only: Gamen_Check skips them, and since ASP.NET ignores
            ' posted values for read-only TextBoxes, their text stays what Gamen_Set wrote, which
            ' Sql_Update_Set_01 later parses back into numbers.
            NN4_103.ReadOnly = True
            NN4_113.ReadOnly = True
            NN4_123.ReadOnly = True
            NN4_133.ReadOnly = True
            NN4_143.ReadOnly = True
            NN4_153.ReadOnly = True
            NN4_163.ReadOnly = True
            NN4_173.ReadOnly = True
            NN4_183.ReadOnly = True

            NN4_191.ReadOnly = True
            NN4_192.ReadOnly = True
            NN4_193.ReadOnly = True
            NN4_194.ReadOnly = True
            NN4_195.ReadOnly = True

            ' All N04_05 boxes are read-only, so Sql_Update_Set_02 writes back exactly the values
            ' that Gamen_Set loaded.
            NN4_501.ReadOnly = True
            NN4_502.ReadOnly = True
            NN4_503.ReadOnly = True
            NN4_504.ReadOnly = True
            NN4_505.ReadOnly = True

            NN4_601.ReadOnly = True
            NN4_602.ReadOnly = True
            NN4_603.ReadOnly = True
            NN4_604.ReadOnly = True
            NN4_605.ReadOnly = True

            '全テキストボックスで全選択
            DIV.Attributes.Add("onfocus", "this.select();")
            NN4_101.Attributes.Add("onfocus", "this.select();")
            NN4_102.Attributes.Add("onfocus", "this.select();")
            NN4_103.Attributes.Add("onfocus", "this.select();")
            NN4_104.Attributes.Add("onfocus", "this.select();")
            NN4_105.Attributes.Add("onfocus", "this.select();")
            NN4_110.Attributes.Add("onfocus", "this.select();")
            NN4_111.Attributes.Add("onfocus", "this.select();")
            NN4_112.Attributes.Add("onfocus", "this.select();")
            NN4_113.Attributes.Add("onfocus", "this.select();")
            NN4_114.Attributes.Add("onfocus", "this.select();")
            NN4_115.Attributes.Add("onfocus", "this.select();")
            NN4_120.Attributes.Add("onfocus", "this.select();")
            NN4_121.Attributes.Add("onfocus", "this.select();")
            NN4_122.Attributes.Add("onfocus", "this.select();")
            NN4_123.Attributes.Add("onfocus", "this.select();")
            NN4_124.Attributes.Add("onfocus", "this.select();")
            NN4_125.Attributes.Add("onfocus", "this.select();")
            NN4_130.Attributes.Add("onfocus", "this.select();")
            NN4_131.Attributes.Add("onfocus", "this.select();")
            NN4_132.Attributes.Add("onfocus", "this.select();")
            NN4_133.Attributes.Add("onfocus", "this.select();")
            NN4_134.Attributes.Add("onfocus", "this.select();")
            NN4_135.Attributes.Add("onfocus", "this.select();")
            NN4_140.Attributes.Add("onfocus", "this.select();")
            NN4_141.Attributes.Add("onfocus", "this.select();")
            NN4_142.Attributes.Add("onfocus", "this.select();")
            NN4_143.Attributes.Add("onfocus", "this.select();")
            NN4_144.Attributes.Add("onfocus", "this.select();")
            NN4_145.Attributes.Add("onfocus", "this.select();")
            NN4_150.Attributes.Add("onfocus", "this.select();")
            NN4_151.Attributes.Add("onfocus", "this.select();")
            NN4_152.Attributes.Add("onfocus", "this.select();")
            NN4_153.Attributes.Add("onfocus", "this.select();")
            NN4_154.Attributes.Add("onfocus", "this.select();")
            NN4_155.Attributes.Add("onfocus", "this.select();")
            NN4_160.Attributes.Add("onfocus", "this.select();")
            NN4_161.Attributes.Add("onfocus", "this.select();")
            NN4_162.Attributes.Add("onfocus", "this.select();")
            NN4_163.Attributes.Add("onfocus", "this.select();")
            NN4_164.Attributes.Add("onfocus", "this.select();")
            NN4_165.Attributes.Add("onfocus", "this.select();")
            NN4_170.Attributes.Add("onfocus", "this.select();")
            NN4_171.Attributes.Add("onfocus", "this.select();")
            NN4_172.Attributes.Add("onfocus", "this.select();")
            NN4_173.Attributes.Add("onfocus", "this.select();")
            NN4_174.Attributes.Add("onfocus", "this.select();")
            NN4_175.Attributes.Add("onfocus", "this.select();")
            NN4_180.Attributes.Add("onfocus", "this.select();")
            NN4_181.Attributes.Add("onfocus", "this.select();")
            NN4_182.Attributes.Add("onfocus", "this.select();")
            NN4_183.Attributes.Add("onfocus", "this.select();")
            NN4_184.Attributes.Add("onfocus", "this.select();")
            NN4_185.Attributes.Add("onfocus", "this.select();")
            NN4_191.Attributes.Add("onfocus", "this.select();")
            NN4_192.Attributes.Add("onfocus", "this.select();")
            NN4_193.Attributes.Add("onfocus", "this.select();")
            NN4_194.Attributes.Add("onfocus", "this.select();")
            NN4_195.Attributes.Add("onfocus", "this.select();")
            NN4_501.Attributes.Add("onfocus", "this.select();")
            NN4_502.Attributes.Add("onfocus", "this.select();")
            NN4_503.Attributes.Add("onfocus", "this.select();")
            NN4_504.Attributes.Add("onfocus", "this.select();")
            NN4_505.Attributes.Add("onfocus", "this.select();")
            NN4_601.Attributes.Add("onfocus", "this.select();")
            NN4_602.Attributes.Add("onfocus", "this.select();")
            NN4_603.Attributes.Add("onfocus", "this.select();")
            NN4_604.Attributes.Add("onfocus", "this.select();")
            NN4_605.Attributes.Add("onfocus", "this.select();")

            年月.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度　：　" & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & gﾈﾝｹﾞﾂ.ToString("M月")
            明細表題区分１.Text = If(gdiv = 1, "乳幼児医療（都補助及び区市町村単独）（法制番号８８）", If(gdiv = 2, "高校生等医療（法制番号８９　自己負担あり）", If(gdiv = 3, "高校生等医療（法制番号８９　自己負担なし）", " ")))
            区分名.Text = cm.区分名表示1(gikbn1)
            区分.Text = ""
            ' Zero-padded to two digits, so prefecture 1 shows as "01"; the same text is then
            ' placed unquoted into the master lookup condition, where it reads as a number.
            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
            ' Padded to three digits, so insurer 5 shows as "005"; the lookup condition uses both
            ' TCD and this HCD text.
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text & " And HCD = " & HCD.Text, "")
            ' Loads the stored figures after the headings are set; its Boolean result is ignored
            ' because Data_Set already shows its own message on failure.
            Call Data_Set()

            ' Walks the page's controls and their direct children only, looking for a visible,
            ' editable TextBox to receive the initial focus; boxes nested deeper are never
            ' reached.
            For Each ctl1 In Page.Controls
                For Each ctl In ctl1.Controls
                    ' The match is on the exact type name, so a control of a class derived from
                    ' TextBox does not qualify.
                    If ctl.GetType().ToString = "System.Web.UI.WebControls.TextBox" Then
                        If ctl.Visible = True And ctl.ReadOnly = False Then
                            ctl.Focus()
                            Exit For
                        End If
                    End If
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Standalone read used on the first request: it opens and closes its own connection, and
    ''' returns True even when no row matches, leaving the boxes at their markup values and gupdchk
    ''' as it was.
    ''' </summary>
    Private Function Data_Set() As Boolean
        Dim Rs As OdbcDataReader = Nothing
        Dim cnt As Integer = 0
        Dim strsql As String = ""
        Dim DB As New OdbcDbIf

        Data_Set = False

        strsql = Sql_Select_Set()

        Try
            DB.Connect("kokuho")
            ' Only the first row of the join is used; the WHERE clause fixes TCD, HCD, TUKI, 区分
            ' and DIV, so more rows would only come from duplicate keys.
            Rs = DB.ExecuteSql2(strsql, -1)

            If Rs.HasRows Then
                Rs.Read()
                Call Gamen_Set(Rs)
            End If

            Data_Set = True

        Catch exp As Exception
            ' Errors are shown to the user instead of being thrown, so the first page load
            ' completes with empty boxes and a False result.
            JMsgBox("Data_Set", exp.Message)
        Finally
            ' The Finally block disconnects whether the read succeeded or failed, and disposes the
            ' reader only when ExecuteSql2 got far enough to return one.
            DB.Disconnect()
            If Not Rs Is Nothing Then
                Rs.Dispose()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Transactional variant used by 登録ボタン_Click: it runs on the caller's open connection and
    ''' leaves it open, and on failure logs and rethrows so the caller rolls the whole save back.
    ''' </summary>
    Private Function Data_Set(ByVal db As OdbcDbIf) As Boolean
        ''オーバーロード版
        Dim Rs As OdbcDataReader = Nothing
        Dim cnt As Integer = 0
        Dim strsql As String = ""
        Dim ErrMessage As String = ""
        Data_Set = False

        ' The method name goes into the error log line so failures can be told apart from those of
        ' Data_Update and the Click handler.
        ErrMessage = MethodBase.GetCurrentMethod().Name                             'メソッド名称

        strsql = Sql_Select_Set()

        Try
            Rs = db.ExecuteSql2(strsql, -1)
            If Rs.HasRows Then
                Rs.Read()
                Call Gamen_Set(Rs)
            End If

            ' The reader is disposed before returning so the caller's connection is free for the
            ' commit that follows.
            Rs.Dispose()
            Data_Set = True

        Catch exp As Exception
            If Rs IsNot Nothing Then Rs.Dispose()
            Dim System_err As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim UserInfo As String = Request.Browser.Browser & HttpContext.Current.Request.Browser.Version

            ' Logs the client address, browser name and version, user, page name, method, and the
            ' exception source and message through the shared format.
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, System_err, UserInfo, guserid, "N04画面01", ErrMessage, exp.Source, exp.Message))
            Throw exp
        End Try
    End Function

    ''' <summary>
    ''' Writes both tables under optimistic locking: it stamps gupdchk(0), runs the two UPDATEs that
    ''' only match rows still holding the stamps read earlier, and throws when either matches
    ''' nothing, leaving rollback to the caller.
    ''' </summary>
    Private Function Data_Update(ByVal db As OdbcDbIf) As Boolean
        ''オーバーロード版
        Dim strsql As String = ""
        Dim ErrMessage As String = ""
        Dim wDate As DateTime
        Data_Update = False

        ErrMessage = MethodBase.GetCurrentMethod().Name                             'メソッド名称

        wDate = DateTime.Now
        ' The 19-character "yyyy/MM/dd HH:mm:ss" text gets the unpadded millisecond appended, and
        ' the cut to 20 characters keeps its first digit: a millisecond of 457 leaves "…:ss4", and
        ' one of 7 leaves "…:ss7".
        gupdchk(0) = wDate.ToString("yyyy/MM/dd HH:mm:ss") & wDate.Millisecond
        gupdchk(0) = gupdchk(0).Substring(0, 20)

        Try
            strsql = Sql_Update_Set_01()
            ' A zero result means no N04_01 row still had the UPDCHK read by this user, so the
            ' save stops with a message to go back to the menu instead of overwriting the other
            ' change.
            If (db.ExecuteSql5(strsql, -1) = 0) Then Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")

            strsql = Sql_Update_Set_02()
            ' Same check for N04_05; if it fails after the first UPDATE succeeded, the exception
            ' lets 登録ボタン_Click roll the first one back too.
            If (db.ExecuteSql5(strsql, -1) = 0) Then Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")

            ' Both tables now carry gupdchk(0), so indices 1 and 2 take that value and the session
            ' copy is refreshed to match the rows as written.
            gupdchk(1) = gupdchk(0)                                                 'セッション情報を更新
            gupdchk(2) = gupdchk(0)
            Session("UpdChk") = gupdchk
            Data_Update = True

        Catch exp As Exception
            Dim System_err As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim UserInfo As String = Request.Browser.Browser & HttpContext.Current.Request.Browser.Version

            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, System_err, UserInfo, guserid, "N04画面01", ErrMessage, exp.Source, exp.Message))
            Throw exp
        End Try
    End Function

    ''' <summary>
    ''' Builds a query that returns one joined row holding every N04_01 figure and text column, the
    ''' ten N04_05 figures and both UPDCHK stamps, aliased with tb1_ or tb2_ prefixes that Gamen_Set
    ''' reads by name.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        Dim strsql As String = ""
        strsql = "select "
        '基本部
        strsql += " tb1.NENDO as tb1_NENDO"                                         '提供年度
        strsql += ",tb1.DIV as tb1_DIV"
        strsql += ",tb1.区分 as tb1_区分"                                           '区分
        strsql += ",tb1.TCD as tb1_TCD"
        strsql += ",tb1.HCD as tb1_HCD"
        strsql += ",tb1.NN4_101 as tb1_NN4_101"
        strsql += ",tb1.NN4_102 as tb1_NN4_102"
        strsql += ",tb1.NN4_104 as tb1_NN4_104"
        strsql += ",tb1.NN4_105 as tb1_NN4_105"
        strsql += ",tb1.NN4_111 as tb1_NN4_111"
        strsql += ",tb1.NN4_112 as tb1_NN4_112"
        strsql += ",tb1.NN4_114 as tb1_NN4_114"
        strsql += ",tb1.NN4_115 as tb1_NN4_115"
        strsql += ",tb1.NN4_121 as tb1_NN4_121"
        strsql += ",tb1.NN4_122 as tb1_NN4_122"
        strsql += ",tb1.NN4_124 as tb1_NN4_124"
        strsql += ",tb1.NN4_125 as tb1_NN4_125"
        strsql += ",tb1.NN4_131 as tb1_NN4_131"
        strsql += ",tb1.NN4_132 as tb1_NN4_132"
        strsql += ",tb1.NN4_134 as tb1_NN4_134"
        strsql += ",tb1.NN4_135 as tb1_NN4_135"
        strsql += ",tb1.NN4_141 as tb1_NN4_141"
        strsql += ",tb1.NN4_142 as tb1_NN4_142"
        strsql += ",tb1.NN4_144 as tb1_NN4_144"
        strsql += ",tb1.NN4_145 as tb1_NN4_145"
        strsql += ",tb1.NN4_151 as tb1_NN4_151"
        strsql += ",tb1.NN4_152 as tb1_NN4_152"
        strsql += ",tb1.NN4_154 as tb1_NN4_154"
        strsql += ",tb1.NN4_155 as tb1_NN4_155"
        strsql += ",tb1.NN4_161 as tb1_NN4_161"
        strsql += ",tb1.NN4_162 as tb1_NN4_162"
        strsql += ",tb1.NN4_164 as tb1_NN4_164"
        strsql += ",tb1.NN4_165 as tb1_NN4_165"
        strsql += ",tb1.NN4_171 as tb1_NN4_171"
        strsql += ",tb1.NN4_172 as tb1_NN4_172"
        strsql += ",tb1.NN4_174 as tb1_NN4_174"
        strsql += ",tb1.NN4_175 as tb1_NN4_175"
        strsql += ",tb1.NN4_181 as tb1_NN4_181"
        strsql += ",tb1.NN4_182 as tb1_NN4_182"
        strsql += ",tb1.NN4_184 as tb1_NN4_184"
        strsql += ",tb1.NN4_185 as tb1_NN4_185"
        strsql += ",tb1.NN4_120 as tb1_NN4_120"
        strsql += ",tb1.NN4_130 as tb1_NN4_130"
        strsql += ",tb1.NN4_140 as tb1_NN4_140"
        strsql += ",tb1.NN4_150 as tb1_NN4_150"
        strsql += ",tb1.NN4_160 as tb1_NN4_160"
        strsql += ",tb1.NN4_170 as tb1_NN4_170"
        strsql += ",tb1.NN4_180 as tb1_NN4_180"
        strsql += ",tb1.NN4_110 as tb1_NN4_110"
        strsql += ",tb1.NN4_103 as tb1_NN4_103"
        strsql += ",tb1.NN4_113 as tb1_NN4_113"
        strsql += ",tb1.NN4_123 as tb1_NN4_123"
        strsql += ",tb1.NN4_133 as tb1_NN4_133"
        strsql += ",tb1.NN4_143 as tb1_NN4_143"
        strsql += ",tb1.NN4_153 as tb1_NN4_153"
        strsql += ",tb1.NN4_163 as tb1_NN4_163"
        strsql += ",tb1.NN4_173 as tb1_NN4_173"
        strsql += ",tb1.NN4_183 as tb1_NN4_183"
        strsql += ",tb1.NN4_191 as tb1_NN4_191"
        strsql += ",tb1.NN4_192 as tb1_NN4_192"
        strsql += ",tb1.NN4_193 as tb1_NN4_193"
        strsql += ",tb1.NN4_194 as tb1_NN4_194"
        strsql += ",tb1.NN4_195 as tb1_NN4_195"
        strsql += ",tb2.NN4_501 as tb2_NN4_501"
        strsql += ",tb2.NN4_502 as tb2_NN4_502"
        strsql += ",tb2.NN4_503 as tb2_NN4_503"
        strsql += ",tb2.NN4_504 as tb2_NN4_504"
        strsql += ",tb2.NN4_505 as tb2_NN4_505"
        strsql += ",tb2.NN4_601 as tb2_NN4_601"
        strsql += ",tb2.NN4_602 as tb2_NN4_602"
        strsql += ",tb2.NN4_603 as tb2_NN4_603"
        strsql += ",tb2.NN4_604 as tb2_NN4_604"
        strsql += ",tb2.NN4_605 as tb2_NN4_605"
        strsql += ",tb1.UPDCHK as tb1_UPDCHK"
        strsql += ",tb2.UPDCHK as tb2_UPDCHK"
        strsql += " from N04_01 as tb1"
        ' An inner join, so a month with a row in only one of the two tables returns nothing and
        ' the screen stays unfilled.
        strsql += " inner join N04_05 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.TUKI =  tb2.TUKI and tb1.区分 =  tb2.区分"
        strsql += " "
        ' Values are concatenated into the text; the Date gﾈﾝｹﾞﾂ is turned into a string by Visual
        ' Basic's default Date conversion before being quoted, so the TUKI literal follows that
        ' conversion, not a fixed pattern.
        strsql += " where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & "  " _
                & " and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & "  " _
                & " and   tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "' " _
                & " and   tb1.区分 =  " & gikbn1 & " And tb1.DIV = " & gdiv
        ' The trailing semicolon ends the single statement handed to ExecuteSql2.
        strsql = strsql & ";"

        Return strsql
    End Function

    ''' <summary>
    ''' Copies one joined row into the page and records its UPDCHK stamps for the next save; a NULL
    ''' figure shows as "0" and a NULL text column as an empty box.
    ''' </summary>
    Private Function Gamen_Set(Rd As OdbcDataReader) As Boolean
        ' Figures are shown with group separators and no decimals, so 1234567 appears as
        ' "1,234,567" and 0 as "0"; IIf evaluates both branches, but formatting DBNull yields an
        ' empty string, so nothing fails.
        NN4_101.Text = IIf(Not IsDBNull(Rd("tb1_NN4_101")), String.Format("{0:###,###,##0}", Rd("tb1_NN4_101")), "0")
        NN4_102.Text = IIf(Not IsDBNull(Rd("tb1_NN4_102")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN4_102")), "0")
        NN4_103.Text = IIf(Not IsDBNull(Rd("tb1_NN4_103")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN4_103")), "0")
        NN4_104.Text = IIf(Not IsDBNull(Rd("tb1_NN4_104")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN4_104")), "0")
        NN4_105.Text = IIf(Not IsDBNull(Rd("tb1_NN4_105")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN4_105")), "0")
        ' Text columns (the x10 numbers) are copied as they are, with no number formatting.
        NN4_110.Text = IIf(Not IsDBNull(Rd("tb1_NN4_110")), Rd("tb1_NN4_110"), "")
        NN4_111.Text = IIf(Not IsDBNull(Rd("tb1_NN4_111")), String.Format("{0:###,###,##0}", Rd("tb1_NN4_111")), "0")
        NN4_112.Text = IIf(Not IsDBNull(Rd("tb1_NN4_112")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN4_112")), "0")
        NN4_113.Text = IIf(Not IsDBNull(Rd("tb1_NN4_113")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN4_113")), "0")
        NN4_114.Text = IIf(Not IsDBNull(Rd("tb1_NN4_114")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN4_114")), "0")
        NN4_115.Text = IIf(Not IsDBNull(Rd("tb1_NN4_115")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN4_115")), "0")
        NN4_120.Text = IIf(Not IsDBNull(Rd("tb1_NN4_120")), Rd("tb1_NN4_120"), "")
        NN4_121.Text = IIf(Not IsDBNull(Rd("tb1_NN4_121")), String.Format("{0:###,###,##0}", Rd("tb1_NN4_121")), "0")
        NN4_122.Text = IIf(Not IsDBNull(Rd("tb1_NN4_122")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN4_122")), "0")
        NN4_123.Text = IIf(Not IsDBNull(Rd("tb1_NN4_123")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN4_123")), "0")
        NN4_124.Text = IIf(Not IsDBNull(Rd("tb1_NN4_124")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN4_124")), "0")
        NN4_125.Text = IIf(Not IsDBNull(Rd("tb1_NN4_125")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN4_125")), "0")
        NN4_130.Text = IIf(Not IsDBNull(Rd("tb1_NN4_130")), Rd("tb1_NN4_130"), "")
        NN4_131.Text = IIf(Not IsDBNull(Rd("tb1_NN4_131")), String.Format("{0:###,###,##0}", Rd("tb1_NN4_131")), "0")
        NN4_132.Text = IIf(Not IsDBNull(Rd("tb1_NN4_132")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN4_132")), "0")
        NN4_133.Text = IIf(Not IsDBNull(Rd("tb1_NN4_133")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN4_133")), "0")
        NN4_134.Text = IIf(Not IsDBNull(Rd("tb1_NN4_134")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN4_134")), "0")
        NN4_135.Text = IIf(Not IsDBNull(Rd("tb1_NN4_135")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN4_135")), "0")
        NN4_140.Text = IIf(Not IsDBNull(Rd("tb1_NN4_140")), Rd("tb1_NN4_140"), "")
        NN4_141.Text = IIf(Not IsDBNull(Rd("tb1_NN4_141")), String.Format("{0:###,###,##0}", Rd("tb1_NN4_141")), "0")
        NN4_142.Text = IIf(Not IsDBNull(Rd("tb1_NN4_142")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN4_142")), "0")
        NN4_143.Text = IIf(Not IsDBNull(Rd("tb1_NN4_143")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN4_143")), "0")
        NN4_144.Text = IIf(Not IsDBNull(Rd("tb1_NN4_144")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN4_144")), "0")
        NN4_145.Text = IIf(Not IsDBNull(Rd("tb1_NN4_145")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN4_145")), "0")
        NN4_150.Text = IIf(Not IsDBNull(Rd("tb1_NN4_150")), Rd("tb1_NN4_150"), "")
        NN4_151.Text = IIf(Not IsDBNull(Rd("tb1_NN4_151")), String.Format("{0:###,###,##0}", Rd("tb1_NN4_151")), "0")
        NN4_152.Text = IIf(Not IsDBNull(Rd("tb1_NN4_152")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN4_152")), "0")
        NN4_153.Text = IIf(Not IsDBNull(Rd("tb1_NN4_153")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN4_153")), "0")
        NN4_154.Text = IIf(Not IsDBNull(Rd("tb1_NN4_154")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN4_154")), "0")
        NN4_155.Text = IIf(Not IsDBNull(Rd("tb1_NN4_155")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN4_155")), "0")
        NN4_160.Text = IIf(Not IsDBNull(Rd("tb1_NN4_160")), Rd("tb1_NN4_160"), "")
        NN4_161.Text = IIf(Not IsDBNull(Rd("tb1_NN4_161")), String.Format("{0:###,###,##0}", Rd("tb1_NN4_161")), "0")
        NN4_162.Text = IIf(Not IsDBNull(Rd("tb1_NN4_162")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN4_162")), "0")
        NN4_163.Text = IIf(Not IsDBNull(Rd("tb1_NN4_163")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN4_163")), "0")
        NN4_164.Text = IIf(Not IsDBNull(Rd("tb1_NN4_164")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN4_164")), "0")
        NN4_165.Text = IIf(Not IsDBNull(Rd("tb1_NN4_165")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN4_165")), "0")
        NN4_170.Text = IIf(Not IsDBNull(Rd("tb1_NN4_170")), Rd("tb1_NN4_170"), "")
        NN4_171.Text = IIf(Not IsDBNull(Rd("tb1_NN4_171")), String.Format("{0:###,###,##0}", Rd("tb1_NN4_171")), "0")
        NN4_172.Text = IIf(Not IsDBNull(Rd("tb1_NN4_172")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN4_172")), "0")
        NN4_173.Text = IIf(Not IsDBNull(Rd("tb1_NN4_173")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN4_173")), "0")
        NN4_174.Text = IIf(Not IsDBNull(Rd("tb1_NN4_174")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN4_174")), "0")
        NN4_175.Text = IIf(Not IsDBNull(Rd("tb1_NN4_175")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN4_175")), "0")
        NN4_180.Text = IIf(Not IsDBNull(Rd("tb1_NN4_180")), Rd("tb1_NN4_180"), "")
        NN4_181.Text = IIf(Not IsDBNull(Rd("tb1_NN4_181")), String.Format("{0:###,###,##0}", Rd("tb1_NN4_181")), "0")
        NN4_182.Text = IIf(Not IsDBNull(Rd("tb1_NN4_182")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN4_182")), "0")
        NN4_183.Text = IIf(Not IsDBNull(Rd("tb1_NN4_183")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN4_183")), "0")
        NN4_184.Text = IIf(Not IsDBNull(Rd("tb1_NN4_184")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN4_184")), "0")
        NN4_185.Text = IIf(Not IsDBNull(Rd("tb1_NN4_185")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN4_185")), "0")

        NN4_191.Text = IIf(Not IsDBNull(Rd("tb1_NN4_191")), String.Format("{0:###,###,##0}", Rd("tb1_NN4_191")), "0")
        NN4_192.Text = IIf(Not IsDBNull(Rd("tb1_NN4_192")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN4_192")), "0")
        NN4_193.Text = IIf(Not IsDBNull(Rd("tb1_NN4_193")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN4_193")), "0")
        NN4_194.Text = IIf(Not IsDBNull(Rd("tb1_NN4_194")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN4_194")), "0")
        NN4_195.Text = IIf(Not IsDBNull(Rd("tb1_NN4_195")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN4_195")), "0")

        NN4_501.Text = IIf(Not IsDBNull(Rd("tb2_NN4_501")), String.Format("{0:###,###,##0}", Rd("tb2_NN4_501")), "0")
        NN4_502.Text = IIf(Not IsDBNull(Rd("tb2_NN4_502")), String.Format("{0:###,###,###,##0}", Rd("tb2_NN4_502")), "0")
        NN4_503.Text = IIf(Not IsDBNull(Rd("tb2_NN4_503")), String.Format("{0:###,###,###,##0}", Rd("tb2_NN4_503")), "0")
        NN4_504.Text = IIf(Not IsDBNull(Rd("tb2_NN4_504")), String.Format("{0:###,###,###,##0}", Rd("tb2_NN4_504")), "0")
        NN4_505.Text = IIf(Not IsDBNull(Rd("tb2_NN4_505")), String.Format("{0:###,###,###,##0}", Rd("tb2_NN4_505")), "0")

        NN4_601.Text = IIf(Not IsDBNull(Rd("tb2_NN4_601")), String.Format("{0:###,###,##0}", Rd("tb2_NN4_601")), "0")
        NN4_602.Text = IIf(Not IsDBNull(Rd("tb2_NN4_602")), String.Format("{0:###,###,###,##0}", Rd("tb2_NN4_602")), "0")
        NN4_603.Text = IIf(Not IsDBNull(Rd("tb2_NN4_603")), String.Format("{0:###,###,###,##0}", Rd("tb2_NN4_603")), "0")
        NN4_604.Text = IIf(Not IsDBNull(Rd("tb2_NN4_604")), String.Format("{0:###,###,###,##0}", Rd("tb2_NN4_604")), "0")
        NN4_605.Text = IIf(Not IsDBNull(Rd("tb2_NN4_605")), String.Format("{0:###,###,###,##0}", Rd("tb2_NN4_605")), "0")

        ﾈﾝﾄﾞ.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度"
        ﾈﾝｹﾞﾂ.Text = cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & Val(gﾈﾝｹﾞﾂ.ToString("MM")) & "月"
        年月.Text = "  " & cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度 : " & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & Val(gﾈﾝｹﾞﾂ.ToString("MM")) & "月"

        ' Index 0 is cleared because no save is in progress; indices 1 and 2 take the stamps just
        ' read, and the session copy is what the next request restores in Page_Load.
        gupdchk(0) = ""
        gupdchk(1) = Rd("tb1_UPDCHK")
        gupdchk(2) = Rd("tb2_UPDCHK")
        Session("UpdChk") = gupdchk
        Return True
    End Function

    ''' <summary>
    ''' Normalises every editable box in place and reports whether all numeric ones were valid;
    ''' invalid boxes are reset to "0", the first one found gets the focus, and one message covers
    ''' them all.
    ''' </summary>
    Private Function Gamen_Check() As Boolean
        Dim wTextBox As TextBox = Nothing       '対象テキストボックス
        Dim wErr_flg As Boolean = False         'エラーフラグ

        Gamen_Check = False

        ' Converts full-width characters to half-width first, so input such as "１，２３４" becomes
        ' "1,234" before it is parsed.
        NN4_101.Text = StrConv((NN4_101.Text), VbStrConv.Narrow, 0)
        If IsNumeric(NN4_101.Text) = False Then
            ' The Integer 0 becomes the text "0", so a later Decimal.Parse of this box cannot fail
            ' even though the save has already been refused.
            NN4_101.Text = 0
            If wErr_flg = False Then
                wErr_flg = True
                wTextBox = NN4_101
            End If
        Else
            ' Reformats valid input to the display pattern, so "1234.4" becomes "1,234" and
            ' "-1234" becomes "-1,234"; any fraction is rounded away and never reaches the
            ' database.
            NN4_101.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN4_101.Text))
        End If
        NN4_102.Text = StrConv((NN4_102.Text), VbStrConv.Narrow, 0)
        If IsNumeric(NN4_102.Text) = False Then
            NN4_102.Text = 0
            If wErr_flg = False Then
                wErr_flg = True
                wTextBox = NN4_102
            End If
        Else
            NN4_102.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN4_102.Text))
        End If
        NN4_104.Text = StrConv((NN4_104.Text), VbStrConv.Narrow, 0)
        If IsNumeric(NN4_104.Text) = False Then
            NN4_104.Text = 0
            If wErr_flg = False Then
                wErr_flg = True
                wTextBox = NN4_104
            End If
        Else
            NN4_104.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN4_104.Text))
        End If
        NN4_105.Text = StrConv((NN4_105.Text), VbStrConv.Narrow, 0)
        If IsNumeric(NN4_105.Text) = False Then
            NN4_105.Text = 0
            If wErr_flg = False Then
                wErr_flg = True
                wTextBox = NN4_105
            End If
        Else
            NN4_105.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN4_105.Text))
        End If
        ' Text boxes are not validated, only passed through cm.StrCut together with the box's
        ' MaxLength before saving.
        NN4_110.Text = cm.StrCut(NN4_110.Text, NN4_110.MaxLength())
        NN4_111.Text = StrConv((NN4_111.Text), VbStrConv.Narrow, 0)
        If IsNumeric(NN4_111.Text) = False Then
            NN4_111.Text = 0
            If wErr_flg = False Then
                wErr_flg = True
                wTextBox = NN4_111
            End If
        Else
            NN4_111.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN4_111.Text))
        End If
        NN4_112.Text = StrConv((NN4_112.Text), VbStrConv.Narrow, 0)
        If IsNumeric(NN4_112.Text) = False Then
            NN4_112.Text = 0
            If wErr_flg = False Then
                wErr_flg = True
                wTextBox = NN4_112
            End If
        Else
            NN4_112.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN4_112.Text))
        End If
        NN4_114.Text = StrConv((NN4_114.Text), VbStrConv.Narrow, 0)
        If IsNumeric(NN4_114.Text) = False Then
            NN4_114.Text = 0
            If wErr_flg = False Then
                wErr_flg = True
                wTextBox = NN4_114
            End If
        Else
            NN4_114.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN4_114.Text))
        End If
        NN4_115.Text = StrConv((NN4_115.Text), VbStrConv.Narrow, 0)
        If IsNumeric(NN4_115.Text) = False Then
            NN4_115.Text = 0
            If wErr_flg = False Then
                wErr_flg = True
                wTextBox = NN4_115
            End If
        Else
            NN4_115.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN4_115.Text))
        End If
        NN4_120.Text = cm.StrCut(NN4_120.Text, NN4_120.MaxLength())
        NN4_121.Text = StrConv((NN4_121.Text), VbStrConv.Narrow, 0)
        If IsNumeric(NN4_121.Text) = False Then
            NN4_121.Text = 0
            If wErr_flg = False Then
                wErr_flg = True
                wTextBox = NN4_121
            End If
        Else
            NN4_121.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN4_121.Text))
        End If
        NN4_122.Text = StrConv((NN4_122.Text), VbStrConv.Narrow, 0)
        If IsNumeric(NN4_122.Text) = False Then
            NN4_122.Text = 0
            If wErr_flg = False Then
                wErr_flg = True
                wTextBox = NN4_122
            End If
        Else
            NN4_122.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN4_122.Text))
        End If
        NN4_124.Text = StrConv((NN4_124.Text), VbStrConv.Narrow, 0)
        If IsNumeric(NN4_124.Text) = False Then
            NN4_124.Text = 0
            If wErr_flg = False Then
                wErr_flg = True
                wTextBox = NN4_124
            End If
        Else
            NN4_124.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN4_124.Text))
        End If
        NN4_125.Text = StrConv((NN4_125.Text), VbStrConv.Narrow, 0)
        If IsNumeric(NN4_125.Text) = False Then
            NN4_125.Text = 0
            If wErr_flg = False Then
                wErr_flg = True
                wTextBox = NN4_125
            End If
        Else
            NN4_125.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN4_125.Text))
        End If
        NN4_130.Text = cm.StrCut(NN4_130.Text, NN4_130.MaxLength())
        NN4_131.Text = StrConv((NN4_131.Text), VbStrConv.Narrow, 0)
        If IsNumeric(NN4_131.Text) = False Then
            NN4_131.Text = 0
            If wErr_flg = False Then
                wErr_flg = True
                wTextBox = NN4_131
            End If
        Else
            NN4_131.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN4_131.Text))
        End If
        NN4_132.Text = StrConv((NN4_132.Text), VbStrConv.Narrow, 0)
        If IsNumeric(NN4_132.Text) = False Then
            NN4_132.Text = 0
            If wErr_flg = False Then
                wErr_flg = True
                wTextBox = NN4_132
            End If
        Else
            NN4_132.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN4_132.Text))
        End If
        NN4_134.Text = StrConv((NN4_134.Text), VbStrConv.Narrow, 0)
        If IsNumeric(NN4_134.Text) = False Then
            NN4_134.Text = 0
            If wErr_flg = False Then
                wErr_flg = True
                wTextBox = NN4_134
            End If
        Else
            NN4_134.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN4_134.Text))
        End If
        NN4_135.Text = StrConv((NN4_135.Text), VbStrConv.Narrow, 0)
        If IsNumeric(NN4_135.Text) = False Then
            NN4_135.Text = 0
            If wErr_flg = False Then
                wErr_flg = True
                wTextBox = NN4_135
            End If
        Else
            NN4_135.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN4_135.Text))
        End If
        NN4_140.Text = cm.StrCut(NN4_140.Text, NN4_140.MaxLength())
        NN4_141.Text = StrConv((NN4_141.Text), VbStrConv.Narrow, 0)
        If IsNumeric(NN4_141.Text) = False Then
            NN4_141.Text = 0
            If wErr_flg = False Then
                wErr_flg = True
                wTextBox = NN4_141
            End If
        Else
            NN4_141.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN4_141.Text))
        End If
        NN4_142.Text = StrConv((NN4_142.Text), VbStrConv.Narrow, 0)
        If IsNumeric(NN4_142.Text) = False Then
            NN4_142.Text = 0
            If wErr_flg = False Then
                wErr_flg = True
                wTextBox = NN4_142
            End If
        Else
            NN4_142.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN4_142.Text))
        End If
        NN4_144.Text = StrConv((NN4_144.Text), VbStrConv.Narrow, 0)
        If IsNumeric(NN4_144.Text) = False Then
            NN4_144.Text = 0
            If wErr_flg = False Then
                wErr_flg = True
                wTextBox = NN4_144
            End If
        Else
            NN4_144.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN4_144.Text))
        End If
        NN4_145.Text = StrConv((NN4_145.Text), VbStrConv.Narrow, 0)
        If IsNumeric(NN4_145.Text) = False Then
            NN4_145.Text = 0
            If wErr_flg = False Then
                wErr_flg = True
                wTextBox = NN4_145
            End If
        Else
            NN4_145.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN4_145.Text))
        End If
        NN4_150.Text = cm.StrCut(NN4_150.Text, NN4_150.MaxLength())
        NN4_151.Text = StrConv((NN4_151.Text), VbStrConv.Narrow, 0)
        If IsNumeric(NN4_151.Text) = False Then
            NN4_151.Text = 0
            If wErr_flg = False Then
                wErr_flg = True
                wTextBox = NN4_151
            End If
        Else
            NN4_151.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN4_151.Text))
        End If
        NN4_152.Text = StrConv((NN4_152.Text), VbStrConv.Narrow, 0)
        If IsNumeric(NN4_152.Text) = False Then
            NN4_152.Text = 0
            If wErr_flg = False Then
                wErr_flg = True
                wTextBox = NN4_152
            End If
        Else
            NN4_152.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN4_152.Text))
        End If
        NN4_154.Text = StrConv((NN4_154.Text), VbStrConv.Narrow, 0)
        If IsNumeric(NN4_154.Text) = False Then
            NN4_154.Text = 0
            If wErr_flg = False Then
                wErr_flg = True
                wTextBox = NN4_154
            End If
        Else
            NN4_154.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN4_154.Text))
        End If
        NN4_155.Text = StrConv((NN4_155.Text), VbStrConv.Narrow, 0)
        If IsNumeric(NN4_155.Text) = False Then
            NN4_155.Text = 0
            If wErr_flg = False Then
                wErr_flg = True
                wTextBox = NN4_155
            End If
        Else
            NN4_155.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN4_155.Text))
        End If
        NN4_160.Text = cm.StrCut(NN4_160.Text, NN4_160.MaxLength())
        NN4_161.Text = StrConv((NN4_161.Text), VbStrConv.Narrow, 0)
        If IsNumeric(NN4_161.Text) = False Then
            NN4_161.Text = 0
            If wErr_flg = False Then
                wErr_flg = True
                wTextBox = NN4_161
            End If
        Else
            NN4_161.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN4_161.Text))
        End If
        NN4_162.Text = StrConv((NN4_162.Text), VbStrConv.Narrow, 0)
        If IsNumeric(NN4_162.Text) = False Then
            NN4_162.Text = 0
            If wErr_flg = False Then
                wErr_flg = True
                wTextBox = NN4_162
            End If
        Else
            NN4_162.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN4_162.Text))
        End If
        NN4_164.Text = StrConv((NN4_164.Text), VbStrConv.Narrow, 0)
        If IsNumeric(NN4_164.Text) = False Then
            NN4_164.Text = 0
            If wErr_flg = False Then
                wErr_flg = True
                wTextBox = NN4_164
            End If
        Else
            NN4_164.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN4_164.Text))
        End If
        NN4_165.Text = StrConv((NN4_165.Text), VbStrConv.Narrow, 0)
        If IsNumeric(NN4_165.Text) = False Then
            NN4_165.Text = 0
            If wErr_flg = False Then
                wErr_flg = True
                wTextBox = NN4_165
            End If
        Else
            NN4_165.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN4_165.Text))
        End If
        NN4_170.Text = cm.StrCut(NN4_170.Text, NN4_170.MaxLength())
        NN4_171.Text = StrConv((NN4_171.Text), VbStrConv.Narrow, 0)
        If IsNumeric(NN4_171.Text) = False Then
            NN4_171.Text = 0
            If wErr_flg = False Then
                wErr_flg = True
                wTextBox = NN4_171
            End If
        Else
            NN4_171.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN4_171.Text))
        End If
        NN4_172.Text = StrConv((NN4_172.Text), VbStrConv.Narrow, 0)
        If IsNumeric(NN4_172.Text) = False Then
            NN4_172.Text = 0
            If wErr_flg = False Then
                wErr_flg = True
                wTextBox = NN4_172
            End If
        Else
            NN4_172.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN4_172.Text))
        End If
        NN4_174.Text = StrConv((NN4_174.Text), VbStrConv.Narrow, 0)
        If IsNumeric(NN4_174.Text) = False Then
            NN4_174.Text = 0
            If wErr_flg = False Then
                wErr_flg = True
                wTextBox = NN4_174
            End If
        Else
            NN4_174.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN4_174.Text))
        End If
        NN4_175.Text = StrConv((NN4_175.Text), VbStrConv.Narrow, 0)
        If IsNumeric(NN4_175.Text) = False Then
            NN4_175.Text = 0
            If wErr_flg = False Then
                wErr_flg = True
                wTextBox = NN4_175
            End If
        Else
            NN4_175.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN4_175.Text))
        End If
        NN4_180.Text = cm.StrCut(NN4_180.Text, NN4_180.MaxLength())
        NN4_181.Text = StrConv((NN4_181.Text), VbStrConv.Narrow, 0)
        If IsNumeric(NN4_181.Text) = False Then
            NN4_181.Text = 0
            If wErr_flg = False Then
                wErr_flg = True
                wTextBox = NN4_181
            End If
        Else
            NN4_181.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN4_181.Text))
        End If
        NN4_182.Text = StrConv((NN4_182.Text), VbStrConv.Narrow, 0)
        If IsNumeric(NN4_182.Text) = False Then
            NN4_182.Text = 0
            If wErr_flg = False Then
                wErr_flg = True
                wTextBox = NN4_182
            End If
        Else
            NN4_182.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN4_182.Text))
        End If
        NN4_184.Text = StrConv((NN4_184.Text), VbStrConv.Narrow, 0)
        If IsNumeric(NN4_184.Text) = False Then
            NN4_184.Text = 0
            If wErr_flg = False Then
                wErr_flg = True
                wTextBox = NN4_184
            End If
        Else
            NN4_184.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN4_184.Text))
        End If
        NN4_185.Text = StrConv((NN4_185.Text), VbStrConv.Narrow, 0)
        If IsNumeric(NN4_185.Text) = False Then
            NN4_185.Text = 0
            If wErr_flg = False Then
                wErr_flg = True
                wTextBox = NN4_185
            End If
        Else
            NN4_185.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN4_185.Text))
        End If

        ' wTextBox is set exactly when wErr_flg is, so the Focus call below always has a box to
        ' act on.
        If wErr_flg = True Then
            JMsgBox("データチェック", "入力内容を確認して下さい。")
            wTextBox.Focus()
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Builds the N04_01 UPDATE from the current box text; Gamen_Check must run first so every
    ''' editable figure parses, and the read-only ones hold Gamen_Set's formatted values.
    ''' </summary>
    Private Function Sql_Update_Set_01() As String
        Dim strsql As String = ""

        strsql = "UPDATE N04_01 SET "
        ' Decimal.Parse accepts the group separators added for display, so "1,234" goes into the
        ' SQL as 1234.
        strsql += " NN4_101 =  " & Decimal.Parse(NN4_101.Text).ToString()
        strsql += ",NN4_102 =  " & Decimal.Parse(NN4_102.Text).ToString()
        strsql += ",NN4_103 =  " & Decimal.Parse(NN4_103.Text).ToString()
        strsql += ",NN4_104 =  " & Decimal.Parse(NN4_104.Text).ToString()
        strsql += ",NN4_105 =  " & Decimal.Parse(NN4_105.Text).ToString()
        ' Text columns are quoted and passed through cm.SanitizeSQL; the figures need no quoting
        ' because Decimal.ToString yields only a sign, digits and a decimal separator.
        strsql += ",NN4_110 = '" & cm.SanitizeSQL(NN4_110.Text) & "'"
        strsql += ",NN4_111 =  " & Decimal.Parse(NN4_111.Text).ToString()
        strsql += ",NN4_112 =  " & Decimal.Parse(NN4_112.Text).ToString()
        strsql += ",NN4_113 =  " & Decimal.Parse(NN4_113.Text).ToString()
        strsql += ",NN4_114 =  " & Decimal.Parse(NN4_114.Text).ToString()
        strsql += ",NN4_115 =  " & Decimal.Parse(NN4_115.Text).ToString()
        strsql += ",NN4_120 = '" & cm.SanitizeSQL(NN4_120.Text) & "'"
        strsql += ",NN4_121 =  " & Decimal.Parse(NN4_121.Text).ToString()
        strsql += ",NN4_122 =  " & Decimal.Parse(NN4_122.Text).ToString()
        strsql += ",NN4_123 =  " & Decimal.Parse(NN4_123.Text).ToString()
        strsql += ",NN4_124 =  " & Decimal.Parse(NN4_124.Text).ToString()
        strsql += ",NN4_125 =  " & Decimal.Parse(NN4_125.Text).ToString()
        strsql += ",NN4_130 = '" & cm.SanitizeSQL(NN4_130.Text) & "'"
        strsql += ",NN4_131 =  " & Decimal.Parse(NN4_131.Text).ToString()
        strsql += ",NN4_132 =  " & Decimal.Parse(NN4_132.Text).ToString()
        strsql += ",NN4_133 =  " & Decimal.Parse(NN4_133.Text).ToString()
        strsql += ",NN4_134 =  " & Decimal.Parse(NN4_134.Text).ToString()
        strsql += ",NN4_135 =  " & Decimal.Parse(NN4_135.Text).ToString()
        strsql += ",NN4_140 = '" & cm.SanitizeSQL(NN4_140.Text) & "'"
        strsql += ",NN4_141 =  " & Decimal.Parse(NN4_141.Text).ToString()
        strsql += ",NN4_142 =  " & Decimal.Parse(NN4_142.Text).ToString()
        strsql += ",NN4_143 =  " & Decimal.Parse(NN4_143.Text).ToString()
        strsql += ",NN4_144 =  " & Decimal.Parse(NN4_144.Text).ToString()
        strsql += ",NN4_145 =  " & Decimal.Parse(NN4_145.Text).ToString()
        strsql += ",NN4_150 = '" & cm.SanitizeSQL(NN4_150.Text) & "'"
        strsql += ",NN4_151 =  " & Decimal.Parse(NN4_151.Text).ToString()
        strsql += ",NN4_152 =  " & Decimal.Parse(NN4_152.Text).ToString()
        strsql += ",NN4_153 =  " & Decimal.Parse(NN4_153.Text).ToString()
        strsql += ",NN4_154 =  " & Decimal.Parse(NN4_154.Text).ToString()
        strsql += ",NN4_155 =  " & Decimal.Parse(NN4_155.Text).ToString()
        strsql += ",NN4_160 = '" & cm.SanitizeSQL(NN4_160.Text) & "'"
        strsql += ",NN4_161 =  " & Decimal.Parse(NN4_161.Text).ToString()
        strsql += ",NN4_162 =  " & Decimal.Parse(NN4_162.Text).ToString()
        strsql += ",NN4_163 =  " & Decimal.Parse(NN4_163.Text).ToString()
        strsql += ",NN4_164 =  " & Decimal.Parse(NN4_164.Text).ToString()
        strsql += ",NN4_165 =  " & Decimal.Parse(NN4_165.Text).ToString()
        strsql += ",NN4_170 = '" & cm.SanitizeSQL(NN4_170.Text) & "'"
        strsql += ",NN4_171 =  " & Decimal.Parse(NN4_171.Text).ToString()
        strsql += ",NN4_172 =  " & Decimal.Parse(NN4_172.Text).ToString()
        strsql += ",NN4_173 =  " & Decimal.Parse(NN4_173.Text).ToString()
        strsql += ",NN4_174 =  " & Decimal.Parse(NN4_174.Text).ToString()
        strsql += ",NN4_175 =  " & Decimal.Parse(NN4_175.Text).ToString()
        strsql += ",NN4_180 = '" & cm.SanitizeSQL(NN4_180.Text) & "'"
        strsql += ",NN4_181 =  " & Decimal.Parse(NN4_181.Text).ToString()
        strsql += ",NN4_182 =  " & Decimal.Parse(NN4_182.Text).ToString()
        strsql += ",NN4_183 =  " & Decimal.Parse(NN4_183.Text).ToString()
        strsql += ",NN4_184 =  " & Decimal.Parse(NN4_184.Text).ToString()
        strsql += ",NN4_185 =  " & Decimal.Parse(NN4_185.Text).ToString()
        strsql += ",NN4_191 =  " & Decimal.Parse(NN4_191.Text).ToString()
        strsql += ",NN4_192 =  " & Decimal.Parse(NN4_192.Text).ToString()
        strsql += ",NN4_193 =  " & Decimal.Parse(NN4_193.Text).ToString()
        strsql += ",NN4_194 =  " & Decimal.Parse(NN4_194.Text).ToString()
        strsql += ",NN4_195 =  " & Decimal.Parse(NN4_195.Text).ToString()
        ' The row receives the new stamp from Data_Update, so later readers see a value different
        ' from the one they hold.
        strsql += ",UPDCHK = '" & gupdchk(0) & "'"
        strsql += " "
        strsql += " where TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & "  " _
                & " and   HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & "  " _
                & " and   TUKI =  '" & gﾈﾝｹﾞﾂ & "' " _
                & " and   区分 =  " & gikbn1 & " " _
                & " and   DIV =  " & gdiv
        ' Optimistic lock: the row matches only if its UPDCHK still equals the value read into
        ' gupdchk(1), so a change saved elsewhere in the meantime makes the update hit zero rows.
        strsql += " AND UPDCHK = '" & gupdchk(1) & "'"
        strsql = strsql & ";"
        Return strsql
    End Function

    ''' <summary>
    ''' Builds the N04_05 UPDATE from the ten read-only figures, stamping the row with gupdchk(0)
    ''' under the same optimistic condition using gupdchk(2).
    ''' </summary>
    Private Function Sql_Update_Set_02() As String
        Dim strsql As String = ""

        strsql = "UPDATE N04_05 SET "
        strsql += " NN4_501 =  " & Decimal.Parse(NN4_501.Text).ToString()
        strsql += ",NN4_502 =  " & Decimal.Parse(NN4_502.Text).ToString()
        strsql += ",NN4_503 =  " & Decimal.Parse(NN4_503.Text).ToString()
        strsql += ",NN4_504 =  " & Decimal.Parse(NN4_504.Text).ToString()
        strsql += ",NN4_505 =  " & Decimal.Parse(NN4_505.Text).ToString()
        strsql += ",NN4_601 =  " & Decimal.Parse(NN4_601.Text).ToString()
        strsql += ",NN4_602 =  " & Decimal.Parse(NN4_602.Text).ToString()
        strsql += ",NN4_603 =  " & Decimal.Parse(NN4_603.Text).ToString()
        strsql += ",NN4_604 =  " & Decimal.Parse(NN4_604.Text).ToString()
        strsql += ",NN4_605 =  " & Decimal.Parse(NN4_605.Text).ToString()

        strsql += ",UPDCHK = '" & gupdchk(0) & "'"
        strsql += " "
        ' N04_05 is matched on TCD, HCD, TUKI and 区分 only, the same four columns as the join in
        ' Sql_Select_Set.
        strsql += " where TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & "  " _
                & " and   HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & "  " _
                & " and   TUKI =  '" & gﾈﾝｹﾞﾂ & "' " _
                & " and   区分 =  " & gikbn1
        strsql += " AND UPDCHK = '" & gupdchk(2) & "'"
        strsql = strsql & ";"
        Return strsql
    End Function

    ''' <summary>
    ''' Save path: validate, then write both tables, run N4更新3 and reload the row within one
    ''' transaction; on any exception the stamps are restored so the user can retry against the
    ''' stamps read before the attempt.
    ''' </summary>
    Protected Sub 登録ボタン_Click(sender As Object, e As EventArgs) Handles 登録ボタン.Click
        Dim DB As New OdbcDbIf
        Dim wGupdchk(8) As String
        Dim ErrMessage As String = ""
        ErrMessage = MethodBase.GetCurrentMethod().Name                             'メソッド名称

        ' Invalid input stops here, before any connection is opened; Gamen_Check has already shown
        ' the message and moved the focus.
        If Gamen_Check() = False Then
            Exit Sub
        End If

        ' Keeps the nine stamp slots as read, because Data_Update overwrites indices 0 to 2 before
        ' it knows whether both UPDATEs will succeed.
        Array.Copy(gupdchk, wGupdchk, 9)                                            '更新キー情報を退避
        Try
            '処理開始宣言
            DB.Connect("kokuho")
            ' Data_Update, N4更新3 and Data_Set(DB) all run on this connection, so they either
            ' commit together or are rolled back together.
            DB.BeginTransaction()

            ' The Boolean result is not checked; every failure inside Data_Update arrives here as
            ' an exception.
            Data_Update(DB)                                                         'データ更新

            ' ClsKousin receives the same connection and the full selection; N4更新3 is called with
            ' 区分 after both UPDATEs so it runs against the rows just written.
            With New ClsKousin(DB)
                .gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
                .gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
                .gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
                .gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
                .gdiv = gdiv
                .gikbn1 = gikbn1
                .N4更新3(gikbn1)
            End With
            ' Reloads inside the transaction so the boxes and gupdchk show the row as it will be
            ' committed after N4更新3 has run.
            Call Data_Set(DB)
            '処理終了宣言
            DB.CommitTransaction()
            '確認メッセージ
            戻るボタン.OnClientClick = ""
            JMsgBox("データ登録", "入力したデータを登録しました。")
            戻るボタン.Focus()

        Catch ex As Exception
            ' Restores the stamps read before the attempt and clears index 0, so a retry compares
            ' against the stamps the rolled-back rows still carry.
            Array.Copy(wGupdchk, gupdchk, 9)
            gupdchk(0) = String.Empty
            Session("UpdChk") = gupdchk
            ' Rollback comes after the session fix so the stamps are restored even though the
            ' transaction state is being discarded.
            DB.RollbackTransaction()

            Dim System_err As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim UserInfo As String = Request.Browser.Browser & HttpContext.Current.Request.Browser.Version

            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, System_err, UserInfo, guserid, "N04画面01", ErrMessage, ex.Source, ex.Message))
            ' The user sees the exception message; a concurrency failure from Data_Update
            ' therefore shows its own text about another user.
            JMsgBox(ErrMessage, ex.Message)

        Finally                                                                     'DB接続解除
            DB.Disconnect()
        End Try
    End Sub

    ''' <summary>
    ''' Leaving the page either completes the month through TanClass, when a save happened here, or
    ''' cancels by deleting the month's rows, when 東単有無表 has no flag set, and then logs and
    ''' redirects to the menu.
    ''' </summary>
    Protected Sub 戻るボタン_Click(sender As Object, e As EventArgs) Handles 戻るボタン.Click
        Dim wTitle As String = "入力処理"
        Dim wNenkan As Integer = 0      '年間
        Dim wFld As String = ""
        ' gdiv chooses the title suffix and the 東単有無表 column to test; for example gdiv 2 checks
        ' FLG29.
        Select Case gdiv
            Case 1
                wTitle += "　Ｎ表88"
                wFld = "FLG26"
            Case 2
                wTitle += "　Ｎ表89負あり"
                wFld = "FLG29"
            Case 3
                wTitle += "　Ｎ表89負なし"
                wFld = "FLG30"
        End Select
        ' gikbn1 maps to the DIV value used in 東単有無表 by adding 10, so 区分 3 looks up DIV 13; values
        ' not listed leave wNenkan at 0.
        Select Case gikbn1
            Case 0
                wTitle += "（全体）"
                wNenkan = 10

            Case 2
                wTitle += "（70一般）"
                wNenkan = 12
            Case 3
                wTitle += "（70現役）"
                wNenkan = 13
            Case 4
                wTitle += "（未就学）"
                wNenkan = 14
            Case 5
                wTitle += "（前高齢）"
                wNenkan = 15

        End Select

        ' An empty OnClientClick exists only after a successful save in this page's lifetime,
        ' because 登録ボタン_Click is the sole code that clears it.
        If 戻るボタン.OnClientClick = "" Then                                             '確認メッセージ無の場合
            Dim tanC As New TanClass
            ' From the fixed cutoff date on, the last TKS画 argument is 1 only when 区分 is 4 and
            ' gdiv is 3; before it, 区分 4 alone gives 1 and everything else 0.
            If gﾈﾝｹﾞﾂ >= CDate("2023/06/01") Then
                tanC.TKS画(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, If(gikbn1 = 4 And gdiv = 3, 1, 0))
            Else
                tanC.TKS画(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, If(gikbn1 = 4, 1, 0))
            End If

            ' Records the completed entry with the insurer name and the title assembled above.
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報基礎", wTitle, "")
        Else
            Dim DB As New OdbcDbIf
            ' Two DELETE statements in one text remove the unsaved month's rows from both tables
            ' with the same key columns.
            Dim strsql As String = "Delete From N04_01 " _
                & "Where TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & gdiv & " And 区分 = " & gikbn1 & ";"
            strsql += "Delete From N04_05 " _
                & "Where TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & gdiv & " And 区分 = " & gikbn1 & ";"
            ' Deletion happens only when the selected FLG column of the matching 東単有無表 row reads
            ' 0; otherwise the rows are left in place and only the cancellation is logged.
            If cm.Refer2("東単有無表", wFld, "TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & wNenkan, "") = 0 Then
                ' No Catch here: a database error propagates out of the handler after the
                ' connection is closed, and the redirect below is not reached.
                Try
                    DB.Connect("kokuho")
                    DB.ExecuteSql5(strsql, -1)
                Finally
                    DB.Disconnect()
                    DB.Dispose()
                End Try
            End If
            ' The cancellation is logged whether or not the rows were deleted.
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報基礎", wTitle & "（キャンセル）", "")
        End If
        ' An empty gmenu from the session falls back to TKMENU.aspx; otherwise the stored menu
        ' address is used as it is.
        If gmenu = "" Then
            Response.Redirect("TKMENU.aspx")
        Else
            Response.Redirect(gmenu)
        End If
    End Sub

    ''' <summary>
    ''' Registers a startup script that opens pName in a new window named pTitle with fixed size and
    ''' scroll settings.
    ''' </summary>
    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")
        Dim wStartup As String
        Dim rnd As New Random()

        wStartup = "<script type='text/javascript'>" _
                    & "window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')" _
                    & "</script>"
        ' A random five-digit suffix such as "Key00042" (from rnd.Next(99999), 0 to 99998) lets
        ' several windows be registered in one request, since a duplicate type and key pair would
        ' be ignored.
        ClientScript.RegisterStartupScript(Me.GetType(), "Key" & rnd.Next(99999).ToString("00000"), wStartup)
    End Sub

    ''' <summary>
    ''' Shows an alert with pMsg1 as the first line and pMsg2 as the second, by emitting a script
    ''' block into the response.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim wStartup As String

        ' Line breaks and both quote characters are removed from the second message so it cannot
        ' end the JavaScript string literal; pMsg1 is inserted unchanged.
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        wStartup = "<script type='text/javascript'>" _
                    & "alert('" & pMsg1 & "\n" & pMsg2 & "'); " _
                    & "</script>"
        ' The key is fixed, and ClientScript ignores a second block with the same type and key, so
        ' only the first message registered in a request is ever shown.
        ClientScript.RegisterClientScriptBlock(Me.GetType(), "Mess1", wStartup)
    End Sub
End Class
End Namespace
