' Shows one N02_01 row, chosen by the TCD, HCD, TUKI, 区分 and DIV values carried in the session
' Param, as text boxes, and saves the user's edits back to it. On the first request Page_Load
' fills the labels and calls Data_Set, which runs Sql_Select_Set and hands the reader to
' Gamen_Set. Gamen_Set formats the values and stores the row's UPDCHK stamp in gupdchk, and
' Session("UpdChk") carries that stamp to later postbacks. 登録ボタン_Click runs Gamen_Check, then in
' one transaction runs Data_Update, ClsKousin.N2更新2 and a reload through Data_Set(db); the UPDATE
' only matches while UPDCHK still holds the stamp that was read. 戻るボタン_Click either logs a saved
' entry or, when nothing was saved, may delete the row, and then redirects to the menu.
Option Explicit On
Imports System.Web.UI.WebControls
Imports System.Web
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Namespace KLTAN13
Partial Public Class N02画面01
    Inherits System.Web.UI.Page

    ' Used by Gamen_Check in place of the runtime IsNumeric. It accepts exactly the text that
    ' Decimal.Parse reads with the current culture, so every field that passes can be formatted.
    Private Shared Function IsNumeric(ByVal value As String) As Boolean
        Dim d As Decimal
        ' Decimal.TryParse with no style argument uses NumberStyles.Number, so "1,234", " 12 " and
        ' "-5" pass, while "" and "1e3" fail; Gamen_Check puts "0" into a field that fails and
        ' marks it as an error.
        Return Decimal.TryParse(value, d)
    End Function

    '共通宣言
    Private guserid As String            'ユーザーID
    ''' <summary>
    ''' These fields, with gikbn1 below, are copied from the session Param on every request and form
    ''' the row key used by the select, update and delete statements: gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ is TCD,
    ''' gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ is HCD, gﾈﾝｹﾞﾂ is TUKI and gdiv is DIV. gﾈﾝﾄﾞ is not part of the key, but it
    ''' feeds the labels, the logs and ClsKousin.
    ''' </summary>
    Private gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Private gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    Private gﾈﾝｹﾞﾂ As Date
    Private gﾈﾝﾄﾞ As Date
    Private gdiv As Integer
    ''' <summary>
    ''' Redirect target for 戻るボタン_Click; when it is empty the page goes to TKMENU.aspx instead.
    ''' </summary>
    Private gmenu As String
    ''' <summary>
    ''' gikbn1 is the 区分 value in every WHERE clause, and it also picks the menu number that
    ''' 戻るボタン_Click uses as DIV in the 東単有無表 lookup.
    ''' </summary>
    Private gikbn1 As Integer
    Private gikbn2 As Integer
    Private gikbn3 As Integer
    Private gskbn1 As String
    Private gskbn2 As String
    Private gskbn3 As String
    Private gchkkey As String
    ''' <summary>
    ''' Nine slots that are replaced by Session("UpdChk") whenever that session value exists. Slot 0
    ''' holds the new stamp while an update is being written; slot 1 holds the stamp last read from
    ''' UPDCHK, and the UPDATE must match it. 登録ボタン_Click backs up and restores exactly nine
    ''' entries, so the length must stay nine.
    ''' </summary>
    Private gupdchk() As String = {"", "", "", "", "", "", "", "", ""}
    Private cm As New ClsCommon
    ''' <summary>
    ''' Overwritten in Page_Load by the object stored in Session("Param"); the initial instance is
    ''' only used if that assignment is skipped.
    ''' </summary>
    Private pm As New ClsCommon.Param_Struct

    ''' <summary>
    ''' ASP.NET raises Load before any button Click handler, so on every postback the key fields and
    ''' gupdchk are restored here before 登録ボタン_Click or 戻るボタン_Click reads them.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'セッションなしはタイムアウト
        If Session("Param") Is Nothing Then
            ' Response.Redirect with only a URL ends the response, so nothing below runs for a
            ' request without a session Param.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If

        'パラメータ
        guserid = pm.guserid              'ユーザーID
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ   '←月報の時、西暦年によるﾃﾞｰﾀがﾐｽ分類されていると件数が会わない
        gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ         '←月報の時、西暦年によるﾃﾞｰﾀがﾐｽ分類されていると件数が会わない
        gdiv = pm.gdiv           '←元号の年度による検索
        gmenu = pm.gmenu            'メニュー
        gikbn1 = pm.gikbn1           '１：年度一覧、２：月報、５：社会福祉
        gikbn2 = pm.gikbn2            '<><>２：旧法速報，３：新法速報，４：退職速報 '<><>
        gikbn3 = pm.gikbn3           '１：1－1', ２：1－2', ３：1－3, ４：2－1', ５：2－2'
        gskbn1 = pm.gskbn1
        gskbn2 = pm.gskbn2
        gskbn3 = pm.gskbn3
        ' The key is the four-digit year of gﾈﾝﾄﾞ, six digits of gﾈﾝｹﾞﾂ year and month, TCD in two
        ' digits, HCD in three and gdiv in two. For example, TCD 5, HCD 12 and gdiv 1 add "05",
        ' "012" and "01", which gives 17 characters in all.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")
        '<><>2012/6 バイナリー検索による共同処理
        If Not Session("UpdChk") Is Nothing Then
            ' Without this step a postback would start with empty stamps, and the UPDATE in
            ' Sql_Update_Set_01 would look for UPDCHK = '' and match no row.
            gupdchk = CType(Session("UpdChk"), String())
        End If

        ' Control settings and text persist in view state, so the setup and the data load below
        ' run only on the first request. On a postback the user's typed values are therefore not
        ' overwritten before the click handler runs, and the confirm prompt attached to 戻るボタン
        ' stays in place until a save clears it.
        If Not IsPostBack Then

            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"

            'ﾊﾟﾗﾒｰﾀ
            ﾈﾝﾄﾞ.Visible = False
            ﾈﾝｹﾞﾂ.Visible = False

            ' DIV is a hidden, locked box. The "3" column of each group and NN2_191 to NN2_195 are
            ' made read-only. ASP.NET ignores posted text for read-only TextBoxes, so these boxes
            ' keep what Gamen_Set wrote. Gamen_Check skips them, but Sql_Update_Set_01 still
            ' parses them and writes them back.
            DIV.ReadOnly = True
            DIV.Visible = False
            NN2_103.ReadOnly = True
            NN2_113.ReadOnly = True
            NN2_123.ReadOnly = True
            NN2_133.ReadOnly = True
            NN2_143.ReadOnly = True
            NN2_153.ReadOnly = True
            NN2_163.ReadOnly = True
            NN2_173.ReadOnly = True
            NN2_183.ReadOnly = True
            NN2_191.ReadOnly = True
            NN2_192.ReadOnly = True
            NN2_193.ReadOnly = True
            NN2_194.ReadOnly = True
            NN2_195.ReadOnly = True
            'フォーカス
            DIV.Attributes.Add("onfocus", "this.select();")
            ' Selecting the whole text on focus lets a typed number replace the formatted value
            ' instead of being inserted into it.
            NN2_101.Attributes.Add("onfocus", "this.select();")
            NN2_102.Attributes.Add("onfocus", "this.select();")
            NN2_103.Attributes.Add("onfocus", "this.select();")
            NN2_104.Attributes.Add("onfocus", "this.select();")
            NN2_105.Attributes.Add("onfocus", "this.select();")
            NN2_110.Attributes.Add("onfocus", "this.select();")
            NN2_111.Attributes.Add("onfocus", "this.select();")
            NN2_112.Attributes.Add("onfocus", "this.select();")
            NN2_113.Attributes.Add("onfocus", "this.select();")
            NN2_114.Attributes.Add("onfocus", "this.select();")
            NN2_115.Attributes.Add("onfocus", "this.select();")
            NN2_120.Attributes.Add("onfocus", "this.select();")
            NN2_121.Attributes.Add("onfocus", "this.select();")
            NN2_122.Attributes.Add("onfocus", "this.select();")
            NN2_123.Attributes.Add("onfocus", "this.select();")
            NN2_124.Attributes.Add("onfocus", "this.select();")
            NN2_125.Attributes.Add("onfocus", "this.select();")
            NN2_130.Attributes.Add("onfocus", "this.select();")
            NN2_131.Attributes.Add("onfocus", "this.select();")
            NN2_132.Attributes.Add("onfocus", "this.select();")
            NN2_133.Attributes.Add("onfocus", "this.select();")
            NN2_134.Attributes.Add("onfocus", "this.select();")
            NN2_135.Attributes.Add("onfocus", "this.select();")
            NN2_140.Attributes.Add("onfocus", "this.select();")
            NN2_141.Attributes.Add("onfocus", "this.select();")
            NN2_142.Attributes.Add("onfocus", "this.select();")
            NN2_143.Attributes.Add("onfocus", "this.select();")
            NN2_144.Attributes.Add("onfocus", "this.select();")
            NN2_145.Attributes.Add("onfocus", "this.select();")
            NN2_150.Attributes.Add("onfocus", "this.select();")
            NN2_151.Attributes.Add("onfocus", "this.select();")
            NN2_152.Attributes.Add("onfocus", "this.select();")
            NN2_153.Attributes.Add("onfocus", "this.select();")
            NN2_154.Attributes.Add("onfocus", "this.select();")
            NN2_155.Attributes.Add("onfocus", "this.select();")
            NN2_160.Attributes.Add("onfocus", "this.select();")
            NN2_161.Attributes.Add("onfocus", "this.select();")
            NN2_162.Attributes.Add("onfocus", "this.select();")
            NN2_163.Attributes.Add("onfocus", "this.select();")
            NN2_164.Attributes.Add("onfocus", "this.select();")
            NN2_165.Attributes.Add("onfocus", "this.select();")
            NN2_170.Attributes.Add("onfocus", "this.select();")
            NN2_171.Attributes.Add("onfocus", "this.select();")
            NN2_172.Attributes.Add("onfocus", "this.select();")
            NN2_173.Attributes.Add("onfocus", "this.select();")
            NN2_174.Attributes.Add("onfocus", "this.select();")
            NN2_175.Attributes.Add("onfocus", "this.select();")
            NN2_180.Attributes.Add("onfocus", "this.select();")
            NN2_181.Attributes.Add("onfocus", "this.select();")
            NN2_182.Attributes.Add("onfocus", "this.select();")
            NN2_183.Attributes.Add("onfocus", "this.select();")
            NN2_184.Attributes.Add("onfocus", "this.select();")
            NN2_185.Attributes.Add("onfocus", "this.select();")
            NN2_191.Attributes.Add("onfocus", "this.select();")
            NN2_192.Attributes.Add("onfocus", "this.select();")
            NN2_193.Attributes.Add("onfocus", "this.select();")
            NN2_194.Attributes.Add("onfocus", "this.select();")
            NN2_195.Attributes.Add("onfocus", "this.select();")
            '年月表示
            年月.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度　：　" & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & gﾈﾝｹﾞﾂ.ToString("M月")

            '<><>2012/1改正対応 ##$↓
            '明細表題区分１表示（※表示箇所は「パラメータ」ですが表示項目がわかりづらいので修正しました）
            明細表題区分１.Text = If(gdiv = 1, "老人医療　（法制番号４１）　　　　",
                                 If(gdiv = 2, "特殊疾病　（法制番号５１・８３）　",
                                 If(gdiv = 3, "心障医療　（法制番号８０）　　　　",
                                 If(gdiv = 4, "ひとり親家庭等医療（法制番号８１）", " "))))
            区分名.Text = cm.区分名表示1(gikbn1)
            '<><>2012/1改正対応 ##$↑

            '都道府県　＆　保険者
            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            ' The master lookups use the zero-padded text just written to TCD and HCD, so
            ' prefecture 5 appears as "TCD = 05". HNM.Text is read again later by the log call in
            ' 戻るボタン_Click.
            TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text & " And HCD = " & HCD.Text, "")

            'データセット
            Data_Set()

            'フォーカス制御 初項目にフォーカス当てる
            For Each tCtrl As Object In Me.Page.Controls
                ' The search covers only the children of each top-level page control. Exit For
                ' leaves only the inner loop, so the outer loop goes on to the next top-level
                ' control. The type name must equal the TextBox name exactly, so classes derived
                ' from TextBox are not picked. AndAlso keeps the late-bound Visible and ReadOnly
                ' lookups from running on controls that are not TextBoxes.
                For Each tChildCtrl As Object In tCtrl.Controls
                    If tChildCtrl.GetType().ToString() = "System.Web.UI.WebControls.TextBox" AndAlso (tChildCtrl.Visible = True And tChildCtrl.ReadOnly = False) Then
                        tChildCtrl.Focus()
                        Exit For
                    End If
                Next
            Next

        End If
    End Sub

    ''' <summary>
    ''' Used on the first load. It opens its own "kokuho" connection, so nothing it reads takes part
    ''' in a transaction. It returns False after showing an alert when anything throws, but
    ''' Page_Load does not look at the result.
    ''' </summary>
    Private Function Data_Set() As Boolean
        Dim rs As Odbc.OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim db As New OdbcDbIf
        Data_Set = False
        strSQL = Sql_Select_Set()
        Try
            db.Connect("kokuho")
            rs = db.ExecuteSql2(strSQL, -1)
            ' Only the first row is read. When the key matches no row, Gamen_Set is not called, so
            ' the boxes keep their markup values, 年月 keeps the Page_Load text, and gupdchk keeps
            ' whatever Session("UpdChk") held.
            If rs.HasRows = True Then
                rs.Read()
                Gamen_Set(rs)
            End If
            Data_Set = True
            ' Exit Function inside Try still runs the Finally block, so the connection is released
            ' and the reader disposed on both the success path and the error path.
            Exit Function
        Catch ex As Exception
            JMsgBox("Data_Set", ex.Message)
        Finally
            db.Disconnect()
            If Not rs Is Nothing Then
                rs.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Overload for use inside 登録ボタン_Click's transaction. It runs on the OdbcDbIf object passed in
    ''' and does not disconnect it, so the caller stays in charge of commit, rollback and
    ''' Disconnect.
    ''' </summary>
    Private Function Data_Set(ByVal db As OdbcDbIf) As Boolean
        Dim rs As Odbc.OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Data_Set = False
        Dim Cr_FNC As String = System.Reflection.MethodBase.GetCurrentMethod().Name

        strSQL = Sql_Select_Set()
        Try
            rs = db.ExecuteSql2(strSQL, -1)
            If rs.HasRows = True Then
                rs.Read()
                Gamen_Set(rs)
            End If
            ' This overload has no Finally block, so the reader is disposed here on success and in
            ' the Catch block on failure.
            rs.Dispose()
            Data_Set = True
            Exit Function
        Catch ex As Exception
            If rs IsNot Nothing Then rs.Dispose()
            ' Log record fields: client address, browser name and version, user, page, method
            ' name, exception source and message, placed into cm.ErrorLogMessageFormat in that
            ' order.
            Dim errLNo As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim errBID As String = Request.Browser.Browser + Request.Browser.Version
            'ログ書き込み
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat,
                errLNo,
                errBID,
                guserid,
                "N02画面01",
                Cr_FNC,
                ex.Source,
                ex.Message))
            ' The exception is rethrown after logging instead of being shown, so 登録ボタン_Click's
            ' Catch block rolls the transaction back and shows the alert.
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Writes the edited values with an optimistic check. It first builds a new stamp in slot 0,
    ''' then Sql_Update_Set_01 sets UPDCHK to that stamp only where UPDCHK still equals slot 1. Any
    ''' failure is logged and rethrown to the caller.
    ''' </summary>
    Private Function Data_Update(ByVal db As OdbcDbIf) As Boolean
        Dim strSQL As String = ""
        Data_Update = False
        '<><>2012/6 バイナリー検索による共同処理 
        Dim Cr_FNC As String = System.Reflection.MethodBase.GetCurrentMethod().Name
        Dim wUpdDate As Date = Date.Now
        ' The stamp is 19 characters of "yyyy/MM/dd HH:mm:ss" followed by the millisecond count
        ' with no padding; cutting it to 20 keeps just the first digit of that count. A
        ' millisecond of 457 adds "4" and a millisecond of 7 adds "7", so the string is always at
        ' least 20 long.
        gupdchk(0) = wUpdDate.ToString("yyyy/MM/dd HH:mm:ss") & CType(wUpdDate.Millisecond, String)
        gupdchk(0) = gupdchk(0).Substring(0, 20)
        '<><>2012/6 バイナリー検索による共同処理 
        Try
            strSQL = Sql_Update_Set_01()
            ' A result of 0 from ExecuteSql5 is turned into this exception: no row still carried
            ' the stamp read earlier, so another save has changed UPDCHK since this page loaded
            ' it.
            If db.ExecuteSql5(strSQL, -1) = 0 Then
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            End If
            ' After a successful write, slot 1 becomes the stamp just written and the session copy
            ' is refreshed. The Data_Set(db) reload that follows in 登録ボタン_Click sets slot 1 again
            ' from the database.
            gupdchk(1) = gupdchk(0)
            Session("UpdChk") = gupdchk
            Data_Update = True
            Exit Function
        Catch ex As Exception
            Dim errLNo As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim errBID As String = Request.Browser.Browser + Request.Browser.Version
            'ログ書き込み
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat,
                errLNo,
                errBID,
                guserid,
                "N02画面01",
                Cr_FNC,
                ex.Source,
                ex.Message))
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns a SELECT for the single N02_01 row of this key. Each column is aliased with a "tb1_"
    ''' prefix, and Gamen_Set reads the columns by those alias names, so a column added here must
    ''' use the same alias there. The key values are concatenated directly into the SQL text.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        Dim strSQL As String = ""
        strSQL = "select "
        strSQL = strSQL & " tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.DIV as tb1_DIV"
        strSQL = strSQL & ",tb1.区分 as tb1_区分"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.NN2_101 as tb1_NN2_101"
        strSQL = strSQL & ",tb1.NN2_102 as tb1_NN2_102"
        strSQL = strSQL & ",tb1.NN2_104 as tb1_NN2_104"
        strSQL = strSQL & ",tb1.NN2_105 as tb1_NN2_105"
        strSQL = strSQL & ",tb1.NN2_111 as tb1_NN2_111"
        strSQL = strSQL & ",tb1.NN2_112 as tb1_NN2_112"
        strSQL = strSQL & ",tb1.NN2_114 as tb1_NN2_114"
        strSQL = strSQL & ",tb1.NN2_115 as tb1_NN2_115"
        strSQL = strSQL & ",tb1.NN2_121 as tb1_NN2_121"
        strSQL = strSQL & ",tb1.NN2_122 as tb1_NN2_122"
        strSQL = strSQL & ",tb1.NN2_124 as tb1_NN2_124"
        strSQL = strSQL & ",tb1.NN2_125 as tb1_NN2_125"
        strSQL = strSQL & ",tb1.NN2_131 as tb1_NN2_131"
        strSQL = strSQL & ",tb1.NN2_132 as tb1_NN2_132"
        strSQL = strSQL & ",tb1.NN2_134 as tb1_NN2_134"
        strSQL = strSQL & ",tb1.NN2_135 as tb1_NN2_135"
        strSQL = strSQL & ",tb1.NN2_141 as tb1_NN2_141"
        strSQL = strSQL & ",tb1.NN2_142 as tb1_NN2_142"
        strSQL = strSQL & ",tb1.NN2_144 as tb1_NN2_144"
        strSQL = strSQL & ",tb1.NN2_145 as tb1_NN2_145"
        strSQL = strSQL & ",tb1.NN2_151 as tb1_NN2_151"
        strSQL = strSQL & ",tb1.NN2_152 as tb1_NN2_152"
        strSQL = strSQL & ",tb1.NN2_154 as tb1_NN2_154"
        strSQL = strSQL & ",tb1.NN2_155 as tb1_NN2_155"
        strSQL = strSQL & ",tb1.NN2_161 as tb1_NN2_161"
        strSQL = strSQL & ",tb1.NN2_162 as tb1_NN2_162"
        strSQL = strSQL & ",tb1.NN2_164 as tb1_NN2_164"
        strSQL = strSQL & ",tb1.NN2_165 as tb1_NN2_165"
        strSQL = strSQL & ",tb1.NN2_171 as tb1_NN2_171"
        strSQL = strSQL & ",tb1.NN2_172 as tb1_NN2_172"
        strSQL = strSQL & ",tb1.NN2_174 as tb1_NN2_174"
        strSQL = strSQL & ",tb1.NN2_175 as tb1_NN2_175"
        strSQL = strSQL & ",tb1.NN2_181 as tb1_NN2_181"
        strSQL = strSQL & ",tb1.NN2_182 as tb1_NN2_182"
        strSQL = strSQL & ",tb1.NN2_184 as tb1_NN2_184"
        strSQL = strSQL & ",tb1.NN2_185 as tb1_NN2_185"
        strSQL = strSQL & ",tb1.NN2_120 as tb1_NN2_120"
        strSQL = strSQL & ",tb1.NN2_130 as tb1_NN2_130"
        strSQL = strSQL & ",tb1.NN2_140 as tb1_NN2_140"
        strSQL = strSQL & ",tb1.NN2_150 as tb1_NN2_150"
        strSQL = strSQL & ",tb1.NN2_160 as tb1_NN2_160"
        strSQL = strSQL & ",tb1.NN2_170 as tb1_NN2_170"
        strSQL = strSQL & ",tb1.NN2_180 as tb1_NN2_180"
        strSQL = strSQL & ",tb1.NN2_110 as tb1_NN2_110"
        strSQL = strSQL & ",tb1.NN2_103 as tb1_NN2_103"
        strSQL = strSQL & ",tb1.NN2_113 as tb1_NN2_113"
        strSQL = strSQL & ",tb1.NN2_123 as tb1_NN2_123"
        strSQL = strSQL & ",tb1.NN2_133 as tb1_NN2_133"
        strSQL = strSQL & ",tb1.NN2_143 as tb1_NN2_143"
        strSQL = strSQL & ",tb1.NN2_153 as tb1_NN2_153"
        strSQL = strSQL & ",tb1.NN2_163 as tb1_NN2_163"
        strSQL = strSQL & ",tb1.NN2_173 as tb1_NN2_173"
        strSQL = strSQL & ",tb1.NN2_183 as tb1_NN2_183"
        strSQL = strSQL & ",tb1.NN2_191 as tb1_NN2_191"
        strSQL = strSQL & ",tb1.NN2_192 as tb1_NN2_192"
        strSQL = strSQL & ",tb1.NN2_193 as tb1_NN2_193"
        strSQL = strSQL & ",tb1.NN2_194 as tb1_NN2_194"
        strSQL = strSQL & ",tb1.NN2_195 as tb1_NN2_195"
        strSQL = strSQL & ",tb1.UPDCHK as tb1_UPDCHK"
        strSQL = strSQL & " from N02_01 as tb1"
        strSQL = strSQL & "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString
        strSQL = strSQL & "  and  tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString
        ' TUKI is compared with gﾈﾝｹﾞﾂ put into text by VB's default Date-to-String conversion.
        ' The UPDATE and DELETE statements in this class use the same conversion, so all three
        ' address the same row.
        strSQL = strSQL & "  and  tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'"
        strSQL = strSQL & "  and  tb1.区分 =  " & gikbn1
        strSQL = strSQL & " And tb1.DIV = " & gdiv
        strSQL = strSQL & ";"
        Sql_Select_Set = strSQL
    End Function

    ''' <summary>
    ''' Copies the reader's current row into the text boxes. Numeric NULLs show as "0" and text
    ''' NULLs as "". It then records the row's UPDCHK stamp for the next save. The return value is
    ''' always True.
    ''' </summary>
    Private Function Gamen_Set(ByVal Rd As Odbc.OdbcDataReader) As Boolean
        ' The grouping pattern puts commas every three digits and prints zero as "0", so 1234567
        ' is shown as "1,234,567" and 0 as "0".
        NN2_101.Text = IIf(IsDBNull(Rd("tb1_NN2_101")) = False, String.Format("{0:###,###,##0}", Rd("tb1_NN2_101")), "0")
        NN2_102.Text = IIf(IsDBNull(Rd("tb1_NN2_102")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN2_102")), "0")
        NN2_103.Text = IIf(IsDBNull(Rd("tb1_NN2_103")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN2_103")), "0")
        NN2_104.Text = IIf(IsDBNull(Rd("tb1_NN2_104")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN2_104")), "0")
        NN2_105.Text = IIf(IsDBNull(Rd("tb1_NN2_105")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN2_105")), "0")
        ' The x10 columns (110, 120 … 180) are free text and are shown unformatted; a NULL becomes
        ' an empty box instead of "0".
        NN2_110.Text = IIf(IsDBNull(Rd("tb1_NN2_110")) = False, Rd("tb1_NN2_110"), "")
        NN2_111.Text = IIf(IsDBNull(Rd("tb1_NN2_111")) = False, String.Format("{0:###,###,##0}", Rd("tb1_NN2_111")), "0")
        NN2_112.Text = IIf(IsDBNull(Rd("tb1_NN2_112")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN2_112")), "0")
        NN2_113.Text = IIf(IsDBNull(Rd("tb1_NN2_113")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN2_113")), "0")
        NN2_114.Text = IIf(IsDBNull(Rd("tb1_NN2_114")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN2_114")), "0")
        NN2_115.Text = IIf(IsDBNull(Rd("tb1_NN2_115")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN2_115")), "0")
        NN2_120.Text = IIf(IsDBNull(Rd("tb1_NN2_120")) = False, Rd("tb1_NN2_120"), "")
        NN2_121.Text = IIf(IsDBNull(Rd("tb1_NN2_121")) = False, String.Format("{0:###,###,##0}", Rd("tb1_NN2_121")), "0")
        NN2_122.Text = IIf(IsDBNull(Rd("tb1_NN2_122")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN2_122")), "0")
        NN2_123.Text = IIf(IsDBNull(Rd("tb1_NN2_123")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN2_123")), "0")
        NN2_124.Text = IIf(IsDBNull(Rd("tb1_NN2_124")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN2_124")), "0")
        NN2_125.Text = IIf(IsDBNull(Rd("tb1_NN2_125")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN2_125")), "0")
        NN2_130.Text = IIf(IsDBNull(Rd("tb1_NN2_130")) = False, Rd("tb1_NN2_130"), "")
        NN2_131.Text = IIf(IsDBNull(Rd("tb1_NN2_131")) = False, String.Format("{0:###,###,##0}", Rd("tb1_NN2_131")), "0")
        NN2_132.Text = IIf(IsDBNull(Rd("tb1_NN2_132")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN2_132")), "0")
        NN2_133.Text = IIf(IsDBNull(Rd("tb1_NN2_133")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN2_133")), "0")
        NN2_134.Text = IIf(IsDBNull(Rd("tb1_NN2_134")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN2_134")), "0")
        NN2_135.Text = IIf(IsDBNull(Rd("tb1_NN2_135")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN2_135")), "0")
        NN2_140.Text = IIf(IsDBNull(Rd("tb1_NN2_140")) = False, Rd("tb1_NN2_140"), "")
        NN2_141.Text = IIf(IsDBNull(Rd("tb1_NN2_141")) = False, String.Format("{0:###,###,##0}", Rd("tb1_NN2_141")), "0")
        NN2_142.Text = IIf(IsDBNull(Rd("tb1_NN2_142")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN2_142")), "0")
        NN2_143.Text = IIf(IsDBNull(Rd("tb1_NN2_143")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN2_143")), "0")
        NN2_144.Text = IIf(IsDBNull(Rd("tb1_NN2_144")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN2_144")), "0")
        NN2_145.Text = IIf(IsDBNull(Rd("tb1_NN2_145")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN2_145")), "0")
        NN2_150.Text = IIf(IsDBNull(Rd("tb1_NN2_150")) = False, Rd("tb1_NN2_150"), "")
        NN2_151.Text = IIf(IsDBNull(Rd("tb1_NN2_151")) = False, String.Format("{0:###,###,##0}", Rd("tb1_NN2_151")), "0")
        NN2_152.Text = IIf(IsDBNull(Rd("tb1_NN2_152")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN2_152")), "0")
        NN2_153.Text = IIf(IsDBNull(Rd("tb1_NN2_153")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN2_153")), "0")
        NN2_154.Text = IIf(IsDBNull(Rd("tb1_NN2_154")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN2_154")), "0")
        NN2_155.Text = IIf(IsDBNull(Rd("tb1_NN2_155")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN2_155")), "0")
        NN2_160.Text = IIf(IsDBNull(Rd("tb1_NN2_160")) = False, Rd("tb1_NN2_160"), "")
        NN2_161.Text = IIf(IsDBNull(Rd("tb1_NN2_161")) = False, String.Format("{0:###,###,##0}", Rd("tb1_NN2_161")), "0")
        NN2_162.Text = IIf(IsDBNull(Rd("tb1_NN2_162")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN2_162")), "0")
        NN2_163.Text = IIf(IsDBNull(Rd("tb1_NN2_163")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN2_163")), "0")
        NN2_164.Text = IIf(IsDBNull(Rd("tb1_NN2_164")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN2_164")), "0")
        NN2_165.Text = IIf(IsDBNull(Rd("tb1_NN2_165")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN2_165")), "0")
        NN2_170.Text = IIf(IsDBNull(Rd("tb1_NN2_170")) = False, Rd("tb1_NN2_170"), "")
        NN2_171.Text = IIf(IsDBNull(Rd("tb1_NN2_171")) = False, String.Format("{0:###,###,##0}", Rd("tb1_NN2_171")), "0")
        NN2_172.Text = IIf(IsDBNull(Rd("tb1_NN2_172")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN2_172")), "0")
        NN2_173.Text = IIf(IsDBNull(Rd("tb1_NN2_173")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN2_173")), "0")
        NN2_174.Text = IIf(IsDBNull(Rd("tb1_NN2_174")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN2_174")), "0")
        NN2_175.Text = IIf(IsDBNull(Rd("tb1_NN2_175")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN2_175")), "0")
        NN2_180.Text = IIf(IsDBNull(Rd("tb1_NN2_180")) = False, Rd("tb1_NN2_180"), "")
        NN2_181.Text = IIf(IsDBNull(Rd("tb1_NN2_181")) = False, String.Format("{0:###,###,##0}", Rd("tb1_NN2_181")), "0")
        NN2_182.Text = IIf(IsDBNull(Rd("tb1_NN2_182")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN2_182")), "0")
        NN2_183.Text = IIf(IsDBNull(Rd("tb1_NN2_183")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN2_183")), "0")
        NN2_184.Text = IIf(IsDBNull(Rd("tb1_NN2_184")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN2_184")), "0")
        NN2_185.Text = IIf(IsDBNull(Rd("tb1_NN2_185")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN2_185")), "0")
        NN2_191.Text = IIf(IsDBNull(Rd("tb1_NN2_191")) = False, String.Format("{0:###,###,##0}", Rd("tb1_NN2_191")), "0")
        NN2_192.Text = IIf(IsDBNull(Rd("tb1_NN2_192")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN2_192")), "0")
        NN2_193.Text = IIf(IsDBNull(Rd("tb1_NN2_193")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN2_193")), "0")
        NN2_194.Text = IIf(IsDBNull(Rd("tb1_NN2_194")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN2_194")), "0")
        NN2_195.Text = IIf(IsDBNull(Rd("tb1_NN2_195")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_NN2_195")), "0")
        'パラメータ
        ﾈﾝﾄﾞ.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度"
        ﾈﾝｹﾞﾂ.Text = cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & Val(gﾈﾝｹﾞﾂ.ToString("MM")) & "月"
        'ラベル
        年月.Text = "  " & cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度 : " & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & Val(gﾈﾝｹﾞﾂ.ToString("MM")) & "月"
        '排他
        gupdchk(0) = ""
        gupdchk(1) = CType(Rd("tb1_UPDCHK"), String)
        Session("UpdChk") = gupdchk

        Return True
    End Function

    ''' <summary>
    ''' Validates and normalises every editable numeric box in screen order, and passes the text
    ''' boxes through cm.StrCut with their MaxLength. A field that does not parse is set to "0" and
    ''' only the first such field is remembered for focus. Sql_Update_Set_01 relies on this having
    ''' run, since it calls Decimal.Parse on each box.
    ''' </summary>
    Private Function Gamen_Check() As Boolean
        Dim wError As Boolean = False
        Dim ctrlError As TextBox = Nothing
        ' StrConv with vbNarrow turns full-width input into half-width, so "１，２３４" becomes "1,234"
        ' before the numeric test.
        NN2_101.Text = StrConv(NN2_101.Text, vbNarrow)
        If Not IsNumeric(NN2_101.Text) Then
            ' The integer 0 is converted to the text "0". The later fields are still checked, so
            ' every bad field is reset, not just the first one.
            NN2_101.Text = 0
            If wError = False Then
                wError = True
                ctrlError = NN2_101
            End If
        Else
            ' Re-formatting normalises the input: "1234567" becomes "1,234,567". The pattern has
            ' no decimal places, so a fractional entry such as "12.4" is rounded to a whole number
            ' ("12") and saved that way.
            NN2_101.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN2_101.Text))
        End If
        NN2_102.Text = StrConv(NN2_102.Text, vbNarrow)
        If Not IsNumeric(NN2_102.Text) Then
            NN2_102.Text = 0
            If wError = False Then
                wError = True
                ctrlError = NN2_102
            End If
        Else
            ' This pattern has more placeholders than the one for NN2_101, but both group every
            ' three digits, so the two give the same text for the same value.
            NN2_102.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN2_102.Text))
        End If
        NN2_104.Text = StrConv(NN2_104.Text, vbNarrow)
        If Not IsNumeric(NN2_104.Text) Then
            NN2_104.Text = 0
            If wError = False Then
                wError = True
                ctrlError = NN2_104
            End If
        Else
            NN2_104.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN2_104.Text))
        End If
        NN2_105.Text = StrConv(NN2_105.Text, vbNarrow)
        If Not IsNumeric(NN2_105.Text) Then
            NN2_105.Text = 0
            If wError = False Then
                wError = True
                ctrlError = NN2_105
            End If
        Else
            NN2_105.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN2_105.Text))
        End If
        ' The x10 text columns are not checked as numbers. The result of cm.StrCut with the box's
        ' MaxLength is what Sql_Update_Set_01 later quotes.
        NN2_110.Text = cm.StrCut(NN2_110.Text, NN2_110.MaxLength)
        NN2_111.Text = StrConv(NN2_111.Text, vbNarrow)
        If Not IsNumeric(NN2_111.Text) Then
            NN2_111.Text = 0
            If wError = False Then
                wError = True
                ctrlError = NN2_111
            End If
        Else
            NN2_111.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN2_111.Text))
        End If
        NN2_112.Text = StrConv(NN2_112.Text, vbNarrow)
        If Not IsNumeric(NN2_112.Text) Then
            NN2_112.Text = 0
            If wError = False Then
                wError = True
                ctrlError = NN2_112
            End If
        Else
            NN2_112.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN2_112.Text))
        End If
        NN2_114.Text = StrConv(NN2_114.Text, vbNarrow)
        If Not IsNumeric(NN2_114.Text) Then
            NN2_114.Text = 0
            If wError = False Then
                wError = True
                ctrlError = NN2_114
            End If
        Else
            NN2_114.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN2_114.Text))
        End If
        NN2_115.Text = StrConv(NN2_115.Text, vbNarrow)
        If Not IsNumeric(NN2_115.Text) Then
            NN2_115.Text = 0
            If wError = False Then
                wError = True
                ctrlError = NN2_115
            End If
        Else
            NN2_115.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN2_115.Text))
        End If
        NN2_120.Text = cm.StrCut(NN2_120.Text, NN2_120.MaxLength)
        NN2_121.Text = StrConv(NN2_121.Text, vbNarrow)
        If Not IsNumeric(NN2_121.Text) Then
            NN2_121.Text = 0
            If wError = False Then
                wError = True
                ctrlError = NN2_121
            End If
        Else
            NN2_121.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN2_121.Text))
        End If
        NN2_122.Text = StrConv(NN2_122.Text, vbNarrow)
        If Not IsNumeric(NN2_122.Text) Then
            NN2_122.Text = 0
            If wError = False Then
                wError = True
                ctrlError = NN2_122
            End If
        Else
            NN2_122.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN2_122.Text))
        End If
        NN2_124.Text = StrConv(NN2_124.Text, vbNarrow)
        If Not IsNumeric(NN2_124.Text) Then
            NN2_124.Text = 0
            If wError = False Then
                wError = True
                ctrlError = NN2_124
            End If
        Else
            NN2_124.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN2_124.Text))
        End If
        NN2_125.Text = StrConv(NN2_125.Text, vbNarrow)
        If Not IsNumeric(NN2_125.Text) Then
            NN2_125.Text = 0
            If wError = False Then
                wError = True
                ctrlError = NN2_125
            End If
        Else
            NN2_125.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN2_125.Text))
        End If
        NN2_130.Text = cm.StrCut(NN2_130.Text, NN2_130.MaxLength)
        NN2_131.Text = StrConv(NN2_131.Text, vbNarrow)
        If Not IsNumeric(NN2_131.Text) Then
            NN2_131.Text = 0
            If wError = False Then
                wError = True
                ctrlError = NN2_131
            End If
        Else
            NN2_131.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN2_131.Text))
        End If
        NN2_132.Text = StrConv(NN2_132.Text, vbNarrow)
        If Not IsNumeric(NN2_132.Text) Then
            NN2_132.Text = 0
            If wError = False Then
                wError = True
                ctrlError = NN2_132
            End If
        Else
            NN2_132.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN2_132.Text))
        End If
        NN2_134.Text = StrConv(NN2_134.Text, vbNarrow)
        If Not IsNumeric(NN2_134.Text) Then
            NN2_134.Text = 0
            If wError = False Then
                wError = True
                ctrlError = NN2_134
            End If
        Else
            NN2_134.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN2_134.Text))
        End If
        NN2_135.Text = StrConv(NN2_135.Text, vbNarrow)
        If Not IsNumeric(NN2_135.Text) Then
            NN2_135.Text = 0
            If wError = False Then
                wError = True
                ctrlError = NN2_135
            End If
        Else
            NN2_135.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN2_135.Text))
        End If
        NN2_140.Text = cm.StrCut(NN2_140.Text, NN2_140.MaxLength)
        NN2_141.Text = StrConv(NN2_141.Text, vbNarrow)
        If Not IsNumeric(NN2_141.Text) Then
            NN2_141.Text = 0
            If wError = False Then
                wError = True
                ctrlError = NN2_141
            End If
        Else
            NN2_141.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN2_141.Text))
        End If
        NN2_142.Text = StrConv(NN2_142.Text, vbNarrow)
        If Not IsNumeric(NN2_142.Text) Then
            NN2_142.Text = 0
            If wError = False Then
                wError = True
                ctrlError = NN2_142
            End If
        Else
            NN2_142.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN2_142.Text))
        End If
        NN2_144.Text = StrConv(NN2_144.Text, vbNarrow)
        If Not IsNumeric(NN2_144.Text) Then
            NN2_144.Text = 0
            If wError = False Then
                wError = True
                ctrlError = NN2_144
            End If
        Else
            NN2_144.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN2_144.Text))
        End If
        NN2_145.Text = StrConv(NN2_145.Text, vbNarrow)
        If Not IsNumeric(NN2_145.Text) Then
            NN2_145.Text = 0
            If wError = False Then
                wError = True
                ctrlError = NN2_145
            End If
        Else
            NN2_145.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN2_145.Text))
        End If
        NN2_150.Text = cm.StrCut(NN2_150.Text, NN2_150.MaxLength)
        NN2_151.Text = StrConv(NN2_151.Text, vbNarrow)
        If Not IsNumeric(NN2_151.Text) Then
            NN2_151.Text = 0
            If wError = False Then
                wError = True
                ctrlError = NN2_151
            End If
        Else
            NN2_151.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN2_151.Text))
        End If
        NN2_152.Text = StrConv(NN2_152.Text, vbNarrow)
        If Not IsNumeric(NN2_152.Text) Then
            NN2_152.Text = 0
            If wError = False Then
                wError = True
                ctrlError = NN2_152
            End If
        Else
            NN2_152.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN2_152.Text))
        End If
        NN2_154.Text = StrConv(NN2_154.Text, vbNarrow)
        If Not IsNumeric(NN2_154.Text) Then
            NN2_154.Text = 0
            If wError = False Then
                wError = True
                ctrlError = NN2_154
            End If
        Else
            NN2_154.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN2_154.Text))
        End If
        NN2_155.Text = StrConv(NN2_155.Text, vbNarrow)
        If Not IsNumeric(NN2_155.Text) Then
            NN2_155.Text = 0
            If wError = False Then
                wError = True
                ctrlError = NN2_155
            End If
        Else
            NN2_155.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN2_155.Text))
        End If
        NN2_160.Text = cm.StrCut(NN2_160.Text, NN2_160.MaxLength)
        NN2_161.Text = StrConv(NN2_161.Text, vbNarrow)
        If Not IsNumeric(NN2_161.Text) Then
            NN2_161.Text = 0
            If wError = False Then
                wError = True
                ctrlError = NN2_161
            End If
        Else
            NN2_161.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN2_161.Text))
        End If
        NN2_162.Text = StrConv(NN2_162.Text, vbNarrow)
        If Not IsNumeric(NN2_162.Text) Then
            NN2_162.Text = 0
            If wError = False Then
                wError = True
                ctrlError = NN2_162
            End If
        Else
            NN2_162.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN2_162.Text))
        End If
        NN2_164.Text = StrConv(NN2_164.Text, vbNarrow)
        If Not IsNumeric(NN2_164.Text) Then
            NN2_164.Text = 0
            If wError = False Then
                wError = True
                ctrlError = NN2_164
            End If
        Else
            NN2_164.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN2_164.Text))
        End If
        NN2_165.Text = StrConv(NN2_165.Text, vbNarrow)
        If Not IsNumeric(NN2_165.Text) Then
            NN2_165.Text = 0
            If wError = False Then
                wError = True
                ctrlError = NN2_165
            End If
        Else
            NN2_165.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN2_165.Text))
        End If
        NN2_170.Text = cm.StrCut(NN2_170.Text, NN2_170.MaxLength)
        NN2_171.Text = StrConv(NN2_171.Text, vbNarrow)
        If Not IsNumeric(NN2_171.Text) Then
            NN2_171.Text = 0
            If wError = False Then
                wError = True
                ctrlError = NN2_171
            End If
        Else
            NN2_171.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN2_171.Text))
        End If
        NN2_172.Text = StrConv(NN2_172.Text, vbNarrow)
        If Not IsNumeric(NN2_172.Text) Then
            NN2_172.Text = 0
            If wError = False Then
                wError = True
                ctrlError = NN2_172
            End If
        Else
            NN2_172.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN2_172.Text))
        End If
        NN2_174.Text = StrConv(NN2_174.Text, vbNarrow)
        If Not IsNumeric(NN2_174.Text) Then
            NN2_174.Text = 0
            If wError = False Then
                wError = True
                ctrlError = NN2_174
            End If
        Else
            NN2_174.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN2_174.Text))
        End If
        NN2_175.Text = StrConv(NN2_175.Text, vbNarrow)
        If Not IsNumeric(NN2_175.Text) Then
            NN2_175.Text = 0
            If wError = False Then
                wError = True
                ctrlError = NN2_175
            End If
        Else
            NN2_175.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN2_175.Text))
        End If
        NN2_180.Text = cm.StrCut(NN2_180.Text, NN2_180.MaxLength)
        NN2_181.Text = StrConv(NN2_181.Text, vbNarrow)
        If Not IsNumeric(NN2_181.Text) Then
            NN2_181.Text = 0
            If wError = False Then
                wError = True
                ctrlError = NN2_181
            End If
        Else
            NN2_181.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN2_181.Text))
        End If
        NN2_182.Text = StrConv(NN2_182.Text, vbNarrow)
        If Not IsNumeric(NN2_182.Text) Then
            NN2_182.Text = 0
            If wError = False Then
                wError = True
                ctrlError = NN2_182
            End If
        Else
            NN2_182.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN2_182.Text))
        End If
        NN2_184.Text = StrConv(NN2_184.Text, vbNarrow)
        If Not IsNumeric(NN2_184.Text) Then
            NN2_184.Text = 0
            If wError = False Then
                wError = True
                ctrlError = NN2_184
            End If
        Else
            NN2_184.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN2_184.Text))
        End If
        NN2_185.Text = StrConv(NN2_185.Text, vbNarrow)
        If Not IsNumeric(NN2_185.Text) Then
            NN2_185.Text = 0
            If wError = False Then
                wError = True
                ctrlError = NN2_185
            End If
        Else
            NN2_185.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN2_185.Text))
        End If

        ' When any field failed, one alert is shown and focus moves to the first failed box;
        ' nothing is saved. The failed boxes now hold "0", so pressing register again without
        ' editing passes the check and saves 0 for them.
        If wError = True Then
            JMsgBox("データチェック", "入力内容を確認して下さい。")
            ctrlError.Focus()
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Returns an UPDATE that writes every box, the read-only ones included, for the same key as
    ''' Sql_Select_Set. It sets UPDCHK to slot 0 and matches only while UPDCHK equals slot 1. If the
    ''' user edits nothing, the statement still writes the same values and a new stamp.
    ''' </summary>
    Private Function Sql_Update_Set_01() As String
        Dim strSQL As String = ""
        strSQL = "UPDATE N02_01 SET "
        ' Decimal.Parse accepts the comma-grouped screen text and ToString writes plain digits, so
        ' "1,234,567" goes into the SQL as 1234567. The read-only boxes parse because they hold
        ' text that Gamen_Set formatted.
        strSQL = strSQL & " NN2_101 =  " & Decimal.Parse(NN2_101.Text).ToString
        strSQL = strSQL & ",NN2_102 =  " & Decimal.Parse(NN2_102.Text).ToString
        strSQL = strSQL & ",NN2_103 =  " & Decimal.Parse(NN2_103.Text).ToString
        strSQL = strSQL & ",NN2_104 =  " & Decimal.Parse(NN2_104.Text).ToString
        strSQL = strSQL & ",NN2_105 =  " & Decimal.Parse(NN2_105.Text).ToString
        ' Text columns are wrapped in single quotes after cm.SanitizeSQL; the numeric ones go in
        ' unquoted.
        strSQL = strSQL & ",NN2_110 = '" & cm.SanitizeSQL(NN2_110.Text) & "'"
        strSQL = strSQL & ",NN2_111 =  " & Decimal.Parse(NN2_111.Text).ToString
        strSQL = strSQL & ",NN2_112 =  " & Decimal.Parse(NN2_112.Text).ToString
        strSQL = strSQL & ",NN2_113 =  " & Decimal.Parse(NN2_113.Text).ToString
        strSQL = strSQL & ",NN2_114 =  " & Decimal.Parse(NN2_114.Text).ToString
        strSQL = strSQL & ",NN2_115 =  " & Decimal.Parse(NN2_115.Text).ToString
        strSQL = strSQL & ",NN2_120 = '" & cm.SanitizeSQL(NN2_120.Text) & "'"
        strSQL = strSQL & ",NN2_121 =  " & Decimal.Parse(NN2_121.Text).ToString
        strSQL = strSQL & ",NN2_122 =  " & Decimal.Parse(NN2_122.Text).ToString
        strSQL = strSQL & ",NN2_123 =  " & Decimal.Parse(NN2_123.Text).ToString
        strSQL = strSQL & ",NN2_124 =  " & Decimal.Parse(NN2_124.Text).ToString
        strSQL = strSQL & ",NN2_125 =  " & Decimal.Parse(NN2_125.Text).ToString
        strSQL = strSQL & ",NN2_130 = '" & cm.SanitizeSQL(NN2_130.Text) & "'"
        strSQL = strSQL & ",NN2_131 =  " & Decimal.Parse(NN2_131.Text).ToString
        strSQL = strSQL & ",NN2_132 =  " & Decimal.Parse(NN2_132.Text).ToString
        strSQL = strSQL & ",NN2_133 =  " & Decimal.Parse(NN2_133.Text).ToString
        strSQL = strSQL & ",NN2_134 =  " & Decimal.Parse(NN2_134.Text).ToString
        strSQL = strSQL & ",NN2_135 =  " & Decimal.Parse(NN2_135.Text).ToString
        strSQL = strSQL & ",NN2_140 = '" & cm.SanitizeSQL(NN2_140.Text) & "'"
        strSQL = strSQL & ",NN2_141 =  " & Decimal.Parse(NN2_141.Text).ToString
        strSQL = strSQL & ",NN2_142 =  " & Decimal.Parse(NN2_142.Text).ToString
        strSQL = strSQL & ",NN2_143 =  " & Decimal.Parse(NN2_143.Text).ToString
        strSQL = strSQL & ",NN2_144 =  " & Decimal.Parse(NN2_144.Text).ToString
        strSQL = strSQL & ",NN2_145 =  " & Decimal.Parse(NN2_145.Text).ToString
        strSQL = strSQL & ",NN2_150 = '" & cm.SanitizeSQL(NN2_150.Text) & "'"
        strSQL = strSQL & ",NN2_151 =  " & Decimal.Parse(NN2_151.Text).ToString
        strSQL = strSQL & ",NN2_152 =  " & Decimal.Parse(NN2_152.Text).ToString
        strSQL = strSQL & ",NN2_153 =  " & Decimal.Parse(NN2_153.Text).ToString
        strSQL = strSQL & ",NN2_154 =  " & Decimal.Parse(NN2_154.Text).ToString
        strSQL = strSQL & ",NN2_155 =  " & Decimal.Parse(NN2_155.Text).ToString
        strSQL = strSQL & ",NN2_160 = '" & cm.SanitizeSQL(NN2_160.Text) & "'"
        strSQL = strSQL & ",NN2_161 =  " & Decimal.Parse(NN2_161.Text).ToString
        strSQL = strSQL & ",NN2_162 =  " & Decimal.Parse(NN2_162.Text).ToString
        '<><>2012/4 ##$ 対応です
        strSQL = strSQL & ",NN2_163 =  " & Decimal.Parse(NN2_163.Text).ToString
        '<><>2012/4 ##$ 対応です
        strSQL = strSQL & ",NN2_164 =  " & Decimal.Parse(NN2_164.Text).ToString
        strSQL = strSQL & ",NN2_165 =  " & Decimal.Parse(NN2_165.Text).ToString
        strSQL = strSQL & ",NN2_170 = '" & cm.SanitizeSQL(NN2_170.Text) & "'"
        strSQL = strSQL & ",NN2_171 =  " & Decimal.Parse(NN2_171.Text).ToString
        strSQL = strSQL & ",NN2_172 =  " & Decimal.Parse(NN2_172.Text).ToString
        '<><>2012/4 ##$ 対応です
        strSQL = strSQL & ",NN2_173 =  " & Decimal.Parse(NN2_173.Text).ToString
        '<><>2012/4 ##$ 対応です
        strSQL = strSQL & ",NN2_174 =  " & Decimal.Parse(NN2_174.Text).ToString
        strSQL = strSQL & ",NN2_175 =  " & Decimal.Parse(NN2_175.Text).ToString
        strSQL = strSQL & ",NN2_180 = '" & cm.SanitizeSQL(NN2_180.Text) & "'"
        strSQL = strSQL & ",NN2_181 =  " & Decimal.Parse(NN2_181.Text).ToString
        strSQL = strSQL & ",NN2_182 =  " & Decimal.Parse(NN2_182.Text).ToString
        '<><>2012/4 ##$ 対応です
        strSQL = strSQL & ",NN2_183 =  " & Decimal.Parse(NN2_183.Text).ToString
        '<><>2012/4 ##$ 対応です
        strSQL = strSQL & ",NN2_184 =  " & Decimal.Parse(NN2_184.Text).ToString
        strSQL = strSQL & ",NN2_185 =  " & Decimal.Parse(NN2_185.Text).ToString
        strSQL = strSQL & ",NN2_191 =  " & Decimal.Parse(NN2_191.Text).ToString
        strSQL = strSQL & ",NN2_192 =  " & Decimal.Parse(NN2_192.Text).ToString
        strSQL = strSQL & ",NN2_193 =  " & Decimal.Parse(NN2_193.Text).ToString
        strSQL = strSQL & ",NN2_194 =  " & Decimal.Parse(NN2_194.Text).ToString
        strSQL = strSQL & ",NN2_195 =  " & Decimal.Parse(NN2_195.Text).ToString
        '<><>2012/6 バイナリー検索による共同処理 
        strSQL = strSQL & ",UPDCHK = '" & gupdchk(0) & "'"
        strSQL = strSQL & "  where TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString
        strSQL = strSQL & "   and   HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString
        strSQL = strSQL & "   and   TUKI =  '" & gﾈﾝｹﾞﾂ & "'"
        strSQL = strSQL & "  and   区分 =  " & gikbn1
        strSQL = strSQL & "  and   DIV =  " & gdiv
        ' Optimistic concurrency: if two pages read the row with stamp A and the first one saves
        ' stamp B, the second page's "UPDCHK = 'A'" matches no row, and Data_Update raises the
        ' "他のユーザ" error.
        strSQL = strSQL & " AND UPDCHK = '" & gupdchk(1) & "'"
        '<><>2012/6 バイナリー検索による共同処理 
        strSQL = strSQL & ";"
        Sql_Update_Set_01 = strSQL
    End Function

    ''' <summary>
    ''' Saves the screen only when Gamen_Check passes. Every step between BeginTransaction and
    ''' CommitTransaction shares one connection and one transaction, so a failure in any step rolls
    ''' back the UPDATE as well.
    ''' </summary>
    Protected Sub 登録ボタン_Click(sender As Object, e As EventArgs) Handles 登録ボタン.Click
        Dim db As New OdbcDbIf
        ' Dimension 8 gives nine elements, matching gupdchk, for the backup copied in below.
        Dim set_updchk(8) As String
        Dim Cr_FNC As String = System.Reflection.MethodBase.GetCurrentMethod().Name
        If Gamen_Check() Then
            ' Data_Update and Gamen_Set change gupdchk and the session copy, so this snapshot is
            ' what the Catch block restores if anything fails.
            Array.Copy(gupdchk, set_updchk, 9)
            Try


                '追加共通処理
                db.Connect("kokuho")
                ' Order matters. Data_Update runs first, so a stale stamp aborts the save before
                ' ClsKousin runs. The reload comes last, so the boxes and slot 1 show the row as
                ' it stands after N2更新2, still inside the transaction.
                db.BeginTransaction()
                '更新処理
                Data_Update(db)

                '転送先クラス
                Dim kscls As New ClsKousin(db)
                ' The key values are copied onto the ClsKousin instance, which was built with the
                ' same OdbcDbIf object, before N2更新2 is called with gikbn1.
                kscls.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
                kscls.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
                kscls.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
                kscls.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
                kscls.gdiv = gdiv
                kscls.gikbn1 = gikbn1
                '転送処理
                kscls.N2更新2(gikbn1)
                'データ再セット
                Data_Set(db)

                ' Right after the commit, 戻るボタン's confirm prompt is removed. Because OnClientClick
                ' persists in view state, 戻るボタン_Click later reads the empty value as proof that a
                ' save succeeded on this page.
                db.CommitTransaction()
                '<><>2011/10 更新ロジック改定
                戻るボタン.OnClientClick = ""
                JMsgBox("データ登録", "入力したデータを登録しました。")
                戻るボタン.Focus()
            Catch ex As Exception
                ' The restore undoes the slot 1 and session changes made by Data_Update or
                ' Gamen_Set. Slot 0 is cleared so no half-written stamp is kept, and the restored
                ' array is put back into the session.
                Array.Copy(set_updchk, gupdchk, 9)
                gupdchk(0) = String.Empty
                Session("UpdChk") = gupdchk
                ' Rolling back discards the UPDATE and any changes made by N2更新2 together.
                db.RollbackTransaction()
                Dim errLNo As String = System.Web.HttpContext.Current.Request.UserHostAddress
                Dim errBID As String = Request.Browser.Browser + Request.Browser.Version
                'ログ書き込み
                cm.LogWrite(String.Format(cm.ErrorLogMessageFormat,
                    errLNo,
                    errBID,
                    guserid,
                    "N02画面01",
                    Cr_FNC,
                    ex.Source,
                    ex.Message))
                ' The user sees the raw exception message in the alert, including the "他のユーザ" text
                ' when the stamp check failed.
                JMsgBox(Cr_FNC, ex.Message)
            Finally
                db.Disconnect()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Builds a label for the log from gdiv and gikbn1. If a save succeeded on this page, it calls
    ''' TanClass.TKS画 and logs the entry. Otherwise it may delete the row, logs a cancel, and then
    ''' redirects to the menu.
    ''' </summary>
    Protected Sub 戻るボタン_Click(sender As Object, e As EventArgs) Handles 戻るボタン.Click
        Dim wMSG As String = "入力処理"
        Dim wMenu As Integer = 0
        Dim wTabName As String = ""
        Select Case gdiv
            Case 1
                wMSG = wMSG & "　Ｎ表41"
                wTabName = "FLG18"
            Case 2
                wMSG = wMSG & "　Ｎ表51"
                wTabName = "FLG19"
            Case 3
                wMSG = wMSG & "　Ｎ表80"
                wTabName = "FLG20"
            Case 4
                wMSG = wMSG & "　Ｎ表81"
                wTabName = "FLG21"
        End Select
        ' gikbn1 values other than 0, 2, 3, 4 and 5 (for example 1) add no suffix and leave wMenu
        ' at 0.
        Select Case gikbn1
            Case 0
                wMSG = wMSG & "（全体）"
                wMenu = 10
            Case 2
                wMSG = wMSG & "（70一般）"
                wMenu = 12
            Case 3
                wMSG = wMSG & "（70現役）"
                wMenu = 13
            Case 4
                wMSG = wMSG & "（未就学）"
                wMenu = 14
            Case 5
                wMSG = wMSG & "（前高齢）"
                wMenu = 15
        End Select
        ' An empty OnClientClick is set only by a successful 登録ボタン_Click on this page, so this
        ' branch is the "saved" path.
        If 戻るボタン.OnClientClick = "" Then
            Dim tks As New TanClass
            tks.TKS画(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, 0)
            'ログ情報
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報基礎", wMSG, "")

        Else
            Dim db As New OdbcDbIf
            ' Uses the same TUKI, TCD, HCD, DIV and 区分 key as the select and update statements, so
            ' exactly the row shown on this screen is targeted.
            Dim sSQL_Del_1 As String = "Delete From N02_01 Where TUKI ='" & gﾈﾝｹﾞﾂ & "'" &
                                    " And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ &
                                    " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ &
                                    " And DIV = " & gdiv &
                                    " And 区分 = " & gikbn1 & ";"
            ' The delete runs only when cm.Refer2 returns 0 for the FLG column chosen from gdiv,
            ' with the menu number from gikbn1 used as DIV.
            If cm.Refer2("東単有無表", wTabName, "TUKI ='" & gﾈﾝｹﾞﾂ & "'" &
                        " And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ &
                        " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ &
                        " And DIV = " & wMenu, "") = 0 Then
                ' There is no Catch here. The connection is released, but a failed delete escapes
                ' the handler, so the cancel log and the redirect below are skipped.
                Try
                    db.Connect("kokuho")
                    db.ExecuteSql5(sSQL_Del_1, -1)
                Finally
                    db.Disconnect()
                    db.Dispose()
                End Try
            End If
            'ログ情報
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報基礎", wMSG & "（キャンセル）", "")
        End If

        ' Response.Redirect ends the response, so this is the last thing the handler does on
        ' either path.
        If gmenu = "" Then
            Response.Redirect("TKMENU.aspx")
        Else
            Response.Redirect(gmenu)
        End If
    End Sub

    ''' <summary>
    ''' Registers a startup script that opens pName in a new window titled pTitle, at a fixed size
    ''' with scrollbars.
    ''' </summary>
    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")
        ' Each call uses a random key of five digits, so several scripts registered in one
        ' response are not dropped as duplicates, unless two random keys happen to match.
        Dim Key As New Random

        '印刷画面
        ClientScript.RegisterStartupScript(Me.GetType(), "Key" & Key.Next(99999).ToString("00000"), "<script type='text/javascript'>window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>")
    End Sub

    ''' <summary>
    ''' Shows an alert on the client: pMsg1 as a heading, then a line break, then pMsg2.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        ' Line breaks and both quote characters are removed from pMsg2 so that an exception
        ' message cannot end the JavaScript string literal early. pMsg1 is passed through
        ' unchanged.
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace(Chr(34), "")
        ' The key "Mess1" is fixed, and ClientScript ignores a second block with the same type and
        ' key. So when JMsgBox is called more than once in one request, only the first message is
        ' shown.
        ClientScript.RegisterClientScriptBlock(Me.GetType(), "Mess1", "<script type='text/javascript'>alert('" + pMsg1 + "\n" + pMsg2 + "'); </script>")
    End Sub
End Class
End Namespace
