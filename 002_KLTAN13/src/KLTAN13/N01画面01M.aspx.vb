' Code-behind for a data-entry page that loads one monthly record from table N01_01, joined with
' N01_05, for the prefecture, insurer, month, category and division held in the session. It shows
' the record's numeric and text columns in text boxes and writes edited values back. Page_Load
' copies the session parameters into fields on every request and, on first display only, sets up
' the controls and calls Data_Set, which builds its query with Sql_Select_Set and fills the boxes
' through Gamen_Set. The register button runs Gamen_Check, then, inside one transaction,
' Data_Update (built by Sql_Update_Set_01), a ClsKousin step and a reload through Data_Set before
' committing. UPDCHK stamps kept in Session("UpdChk") make the UPDATE match only a row that is
' unchanged since it was read. The back button either logs the exit after a save or, when nothing
' was saved, may delete the month's rows before returning to a menu.
Option Strict Off
Imports System.Data.Odbc
Imports System.Reflection

Namespace KLTAN13
''' <summary>
''' Page class whose fields are rebuilt on every request: Page_Load fills them from the session
''' before any button handler runs, so the handlers can rely on them.
''' </summary>
Public Class N01画面01M
    Inherits System.Web.UI.Page

    ' Used by Gamen_Check in place of the runtime IsNumeric. It accepts exactly the text that
    ' Decimal.Parse reads with the current culture, so every field that passes can be formatted.
    Private Shared Function IsNumeric(ByVal value As String) As Boolean
        Dim d As Decimal
        ' With no NumberStyles argument, TryParse uses the Number style, so leading or trailing
        ' sign, spaces, one decimal point and thousands commas are accepted, while currency
        ' symbols and exponents are not. For example "1,234" and "-5" pass, and "", "1e3" and "¥5"
        ' fail. Decimal.Parse in Gamen_Check and Sql_Update_Set_01 uses the same style, so text
        ' that passes here parses there too.
        Return Decimal.TryParse(value, d)
    End Function

    ''' <summary>
    ''' Operator code, copied from the session parameters and written into each error-log line and
    ''' the screen log.
    ''' </summary>
    Dim guserid As String
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    Dim gﾈﾝｹﾞﾂ As Date
    Dim gﾈﾝﾄﾞ As Date
    ''' <summary>
    ''' Division number (1 to 4 in the shown branches) that picks the title text in Page_Load, the
    ''' FLG column and the log label in 戻るボタン_Click, and the DIV filter in every SQL statement.
    ''' </summary>
    Dim gdiv As Integer
    ''' <summary>
    ''' Return address for the back button; an empty value sends the user to TKMENU.aspx instead.
    ''' </summary>
    Dim gmenu As String
    Dim gikbn1 As Integer                'gikbn（0:一般 1:退職 2:未就）
    Dim gikbn2 As Integer                'gikbn（0:一般 1:退職 2:未就）
    Dim gikbn3 As Integer                'gikbn（0:一般 1:退職 2:未就）
    Dim gskbn1 As String                '削除用保険者数
    Dim gskbn2 As String                '削除用保険者数
    Dim gskbn3 As String                '削除用保険者数
    Dim gchkkey As String
    ''' <summary>
    ''' Nine update-stamp slots shared through Session("UpdChk"). Slot 0 holds the new stamp written
    ''' by an UPDATE, slot 1 the UPDCHK last read from N01_01 (used in the UPDATE's WHERE), and slot
    ''' 2 the UPDCHK last read from N01_05. The other slots are carried along but not touched here.
    ''' </summary>
    Dim gupdchk() As String = {"", "", "", "", "", "", "", "", ""}            'updchk1（更新日時管理用）

    ''' <summary>
    ''' Shared helper instance for lookups, Japanese-era dates, string cutting, SQL escaping and
    ''' logging.
    ''' </summary>
    Dim cm As New ClsCommon
    ''' <summary>
    ''' Parameter structure restored from Session("Param") in Page_Load; it carries every key that
    ''' selects the record.
    ''' </summary>
    Dim pm As New ClsCommon.Param_Struct

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load


        ' A missing parameter object means the session has expired, so the user is sent to the
        ' login page with mode=timeout; Response.Redirect ends the current request there.
        If Session("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            ' CType unboxes the structure stored in the session, so pm is a local copy of it.
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If

        '操作者コードをﾊﾟﾗﾒｰﾀから取得
        guserid = pm.guserid
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ                               '都道府県コード
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ                                 '市町村コード
        gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ                                     '1999/12/01
        gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ                                     '1999/12/01
        gdiv = pm.gdiv
        gmenu = pm.gmenu
        gikbn1 = pm.gikbn1                                     'gikbn（0:一般 1:退職 2:未就）
        gikbn2 = pm.gikbn2                                     'gikbn（0:一般 1:退職 2:未就）
        gikbn3 = pm.gikbn3                                     'gikbn（0:一般 1:退職 2:未就）
        gskbn1 = pm.gskbn1                                     '削除区分
        gskbn2 = pm.gskbn2                                     '削除区分
        gskbn3 = pm.gskbn3                                     '削除区分
        ' Key built from fixed-width parts: the fiscal year as four digits, the month as yyyyMM,
        ' the prefecture padded to two digits, the insurer to three and the division to two. For
        ' example prefecture 5, insurer 12 and division 1 contribute "05", "012" and "01".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        '更新日時データを取り出し
        If Not Session("UpdChk") Is Nothing Then
            ' A postback starts with a fresh, blank array, so the stamps saved during the previous
            ' request must be reloaded here. Without them, Sql_Update_Set_01 would compare UPDCHK
            ' with an empty string and the save would report a conflict.
            gupdchk = CType(Session("UpdChk"), String())
        End If

        '初期処理（初回表示時のみ）
        If Not IsPostBack Then

            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"
            ﾈﾝﾄﾞ.Visible = False
            ﾈﾝｹﾞﾂ.Visible = False
            ' DIV is hidden and locked, so its value can only come from the server.
            DIV.ReadOnly = True
            DIV.Visible = False
            区分.Visible = False
            ' These boxes display stored values only. Gamen_Check does not validate them, but
            ' Sql_Update_Set_01 still parses their text and writes it back, so they must keep the
            ' number that Gamen_Set formatted.
            NN1_103.ReadOnly = True
            NN1_113.ReadOnly = True
            NN1_123.ReadOnly = True
            NN1_133.ReadOnly = True
            NN1_143.ReadOnly = True
            NN1_153.ReadOnly = True
            NN1_163.ReadOnly = True
            NN1_173.ReadOnly = True
            NN1_183.ReadOnly = True
            NN1_191.ReadOnly = True
            NN1_192.ReadOnly = True
            NN1_193.ReadOnly = True
            NN1_194.ReadOnly = True
            NN1_195.ReadOnly = True

            ' Selecting the whole content on focus lets the user overtype a value rather than
            ' append to it.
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


            '初期データ設定
            年月.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度　：　" & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & gﾈﾝｹﾞﾂ.ToString("M月")
            明細表題区分１.Text = If(gdiv = 1, "結・精　適用医療（法制番号１０）", If(gdiv = 2, "結・精　適用医療（法制番号２１）", If(gdiv = 3, "義務教育就学児医療(法制番号８８　自己負担あり)", If(gdiv = 4, "義務教育就学児医療(法制番号８８　自己負担なし)", " "))))
            区分名.Text = cm.区分名表示1(gikbn1)
            区分.Text = ""

            ' TCD is padded to two digits (5 becomes "05"); the padded text is used both for
            ' display and in the master-table lookup condition.
            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            ' Looks up the prefecture name by code through the shared helper; the last argument is
            ' passed through unchanged to cm.Refer.
            TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
            ' HCD is padded to three digits (7 becomes "007"). HNM is later written into the
            ' screen log by the back button, so it must be filled on first display.
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            ' Insurer name lookup keyed on both prefecture and insurer code.
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text & " And HCD = " & HCD.Text, "")

            'データの表示
            Call Data_Set()

            ' Looks for an editable text box to focus: ctl1 and ctl2 are Object, and Option Strict
            ' Off lets Controls and ReadOnly be reached by late binding. The AndAlso makes sure
            ' ReadOnly is read only after the type test has passed.
            For Each ctl1 In Page.Controls
                For Each ctl2 In ctl1.Controls
                    If ctl2.GetType().ToString = "System.Web.UI.WebControls.TextBox" AndAlso (ctl2.Visible = True And ctl2.ReadOnly = False) Then
                        ' Focus on the first visible, writable TextBox found among a top-level
                        ' control's children.
                        ctl2.Focus()
                        ' Exit For leaves only the inner loop; the outer loop still moves on to
                        ' the next top-level control.
                        Exit For
                    End If
                Next
            Next

        End If

    End Sub

    '**********************************************************************************
    '　Data_Set();データディスプレイセット処理
    '**********************************************************************************
    Private Function Data_Set() As Boolean

        ' Stand-alone variant for first display: it opens and closes its own "kokuho" connection,
        ' with no transaction. On any error it shows an alert and returns False, and it returns
        ' True even when no row matched.
        Dim Rs As OdbcDataReader = Nothing
        Dim SqlStr As String = ""
        ' Local connection object; the Finally block below always disconnects it, whether the read
        ' succeeds or fails.
        Dim db As New OdbcDbIf
        Dim res As Boolean = False

        'SELECT文の設定
        SqlStr = Sql_Select_Set()

        ' Exceptions stop here and are not passed on to Page_Load.
        Try

            'データベースのオープン
            db.Connect("kokuho")

            'SELECT文の発行（結果をラベルに表示）
            Rs = db.ExecuteSql2(SqlStr, -1)

            ' The inner join returns a row only when both N01_01 and N01_05 hold the key. With no
            ' row, the boxes stay blank and the session stamps are left as they were.
            If Rs.HasRows Then
                Rs.Read()
                '画面にデータを設定
                Call Gamen_Set(Rs)
            End If
            ' True means the query ran, not that a record was found.
            res = True

        Catch oExcept As Exception
            ' The error text is shown in a browser alert through JMsgBox.
            JMsgBox("Data_Set", oExcept.Message)
            ' Leaving here returns the default False; the Finally block still runs first.
            Exit Function

        Finally
            ' Disconnect comes before the reader is disposed; both steps run on success and on
            ' failure.
            db.Disconnect()
            If Not Rs Is Nothing Then
                ' The reader is disposed only if ExecuteSql2 got as far as returning one.
                Rs.Dispose()
            End If
        End Try

        Return res

    End Function


    '**********************************************************************************
    '　Data_Set();データディスプレイセット処理
    '**********************************************************************************
    Private Function Data_Set(ByVal db As OdbcDbIf) As Boolean

        ' Variant used inside the register transaction. It reads on the caller's open connection,
        ' so the reload sees the rows the same transaction just changed. It never connects or
        ' disconnects, and any error is logged and passed up so that the caller rolls back.
        Dim Rs As OdbcDataReader = Nothing
        Dim SqlStr As String = ""
        Dim res As Boolean = False
        ' Method name taken by reflection for the error-log line.
        Dim MethodName As String = MethodBase.GetCurrentMethod().Name

        'SELECT文の設定
        SqlStr = Sql_Select_Set()

        Try

            'SELECT文の発行（結果をラベルに表示）
            Rs = db.ExecuteSql2(SqlStr, -1)

            ' As in the stand-alone variant, no joined row leaves the screen and the stamps
            ' untouched.
            If Rs.HasRows Then
                Rs.Read()
                '画面にデータを設定
                Call Gamen_Set(Rs)
            End If

            ' The reader is closed before returning so it does not stay open on the shared
            ' connection that the commit then uses.
            Rs.Dispose()
            res = True

        Catch ex As Exception
            ' On failure the reader is disposed here, because this variant has no Finally block.
            If Rs IsNot Nothing Then Rs.Dispose()
            '下位に例外をスロー
            Dim UserHostAddress As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim Browser_Version = Request.Browser.Browser + Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, UserHostAddress, Browser_Version, guserid, "N01画面01M", MethodName, ex.Source, ex.Message))
            ' Rethrowing lets 登録ボタン_Click roll back and show the message.
            Throw ex
        End Try

        Return res

    End Function

    '**********************************************************************************
    '　Data_Update();データベースアップデート処理
    '**********************************************************************************
    Private Function Data_Update(ByVal db As OdbcDbIf) As Boolean

        ' Runs the guarded UPDATE inside the caller's transaction. On success it moves the new
        ' stamp into the session slots; on any failure it logs the error and rethrows.
        Dim SqlStr As String = ""

        Dim res As Boolean = False
        Dim MethodName As String = MethodBase.GetCurrentMethod().Name

        ' The new stamp must be set before Sql_Update_Set_01 runs, because that builder writes
        ' slot 0 into UPDCHK.
        Dim DT As DateTime = DateTime.Now
        ' The date-time pattern yields 19 characters with single-character separators, and the
        ' millisecond count (1 to 3 digits, unpadded) is appended. For 457 ms the text ends in
        ' "457", and keeping 20 characters leaves "4"; for 7 ms it leaves "7". The 20th character
        ' is therefore the first digit of the millisecond count.
        gupdchk(0) = DT.ToString("yyyy/MM/dd HH:mm:ss") & DT.Millisecond
        ' Cutting to exactly 20 characters gives the stamp the same length for every millisecond
        ' value from 0 to 999.
        gupdchk(0) = gupdchk(0).Substring(0, 20)

        Try
            'チェックOKならアップデート用のSQL文文字列を取得
            SqlStr = Sql_Update_Set_01()


            'SQL文の実行
            If db.ExecuteSql5(SqlStr, -1) = 0 Then
                ' The thrown message reaches the user through 登録ボタン_Click's alert; the transaction
                ' is rolled back there.
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            End If

            ' After a successful UPDATE, N01_01's stored stamp equals slot 0, so slot 1 must
            ' follow or the next save would fail its WHERE.
            gupdchk(1) = gupdchk(0)  'N01_01
            ' Slot 2 is set the same way. The Data_Set reload later in the same click overwrites
            ' slots 1 and 2 with the values actually stored.
            gupdchk(2) = gupdchk(0)  'N01_05
            '更新日時データを保存
            Session("UpdChk") = gupdchk

            ' True is reached only after ExecuteSql5 reports a nonzero result.
            res = True

        Catch ex As Exception
            '下位に例外をスロー
            Dim UserHostAddress As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim Browser_Version = Request.Browser.Browser + Request.Browser.Version
            ' Logged here, then rethrown so the click handler's rollback and restore of the stamps
            ' run.
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, UserHostAddress, Browser_Version, guserid, "N01画面01M", MethodName, ex.Source, ex.Message))
            ' Exceptions raised after the session write above leave the new stamps in the session;
            ' the caller's catch puts the backed-up copy back.
            Throw ex
        End Try

        ' The result is returned through the function name.
        Data_Update = res

    End Function

    '**********************************************************************************
    '　Sql_Select_Set();データ読込用SELECT文字列の設定
    '**********************************************************************************
    Private Function Sql_Select_Set() As String

        ' Builds the read query by concatenating the session keys into the text. Every column gets
        ' a tb1_ or tb2_ prefix because both tables have an UPDCHK column, and Gamen_Set reads the
        ' fields by these aliases.
        Dim SqlStr As String = ""

        ' Any column added here needs a matching read in Gamen_Set and a matching assignment in
        ' Sql_Update_Set_01.
        SqlStr = "select "
        SqlStr &= " tb1.NENDO as tb1_NENDO"
        SqlStr &= ",tb1.DIV as tb1_DIV"
        SqlStr &= ",tb1.区分 as tb1_区分"
        SqlStr &= ",tb1.TCD as tb1_TCD"
        SqlStr &= ",tb1.HCD as tb1_HCD"
        SqlStr &= ",tb1.NN1_101 as tb1_NN1_101"
        SqlStr &= ",tb1.NN1_102 as tb1_NN1_102"
        SqlStr &= ",tb1.NN1_104 as tb1_NN1_104"
        SqlStr &= ",tb1.NN1_105 as tb1_NN1_105"
        SqlStr &= ",tb1.NN1_111 as tb1_NN1_111"
        SqlStr &= ",tb1.NN1_112 as tb1_NN1_112"
        SqlStr &= ",tb1.NN1_114 as tb1_NN1_114"
        SqlStr &= ",tb1.NN1_115 as tb1_NN1_115"
        SqlStr &= ",tb1.NN1_121 as tb1_NN1_121"
        SqlStr &= ",tb1.NN1_122 as tb1_NN1_122"
        SqlStr &= ",tb1.NN1_124 as tb1_NN1_124"
        SqlStr &= ",tb1.NN1_125 as tb1_NN1_125"
        SqlStr &= ",tb1.NN1_131 as tb1_NN1_131"
        SqlStr &= ",tb1.NN1_132 as tb1_NN1_132"
        SqlStr &= ",tb1.NN1_134 as tb1_NN1_134"
        SqlStr &= ",tb1.NN1_135 as tb1_NN1_135"
        SqlStr &= ",tb1.NN1_141 as tb1_NN1_141"
        SqlStr &= ",tb1.NN1_142 as tb1_NN1_142"
        SqlStr &= ",tb1.NN1_144 as tb1_NN1_144"
        SqlStr &= ",tb1.NN1_145 as tb1_NN1_145"
        SqlStr &= ",tb1.NN1_151 as tb1_NN1_151"
        SqlStr &= ",tb1.NN1_152 as tb1_NN1_152"
        SqlStr &= ",tb1.NN1_154 as tb1_NN1_154"
        SqlStr &= ",tb1.NN1_155 as tb1_NN1_155"
        SqlStr &= ",tb1.NN1_161 as tb1_NN1_161"
        SqlStr &= ",tb1.NN1_162 as tb1_NN1_162"
        SqlStr &= ",tb1.NN1_164 as tb1_NN1_164"
        SqlStr &= ",tb1.NN1_165 as tb1_NN1_165"
        SqlStr &= ",tb1.NN1_171 as tb1_NN1_171"
        SqlStr &= ",tb1.NN1_172 as tb1_NN1_172"
        SqlStr &= ",tb1.NN1_174 as tb1_NN1_174"
        SqlStr &= ",tb1.NN1_175 as tb1_NN1_175"
        SqlStr &= ",tb1.NN1_181 as tb1_NN1_181"
        SqlStr &= ",tb1.NN1_182 as tb1_NN1_182"
        SqlStr &= ",tb1.NN1_184 as tb1_NN1_184"
        SqlStr &= ",tb1.NN1_185 as tb1_NN1_185"
        SqlStr &= ",tb1.NN1_120 as tb1_NN1_120"
        SqlStr &= ",tb1.NN1_130 as tb1_NN1_130"
        SqlStr &= ",tb1.NN1_140 as tb1_NN1_140"
        SqlStr &= ",tb1.NN1_150 as tb1_NN1_150"
        SqlStr &= ",tb1.NN1_160 as tb1_NN1_160"
        SqlStr &= ",tb1.NN1_170 as tb1_NN1_170"
        SqlStr &= ",tb1.NN1_180 as tb1_NN1_180"
        SqlStr &= ",tb1.NN1_110 as tb1_NN1_110"
        SqlStr &= ",tb1.NN1_103 as tb1_NN1_103"
        SqlStr &= ",tb1.NN1_113 as tb1_NN1_113"
        SqlStr &= ",tb1.NN1_123 as tb1_NN1_123"
        SqlStr &= ",tb1.NN1_133 as tb1_NN1_133"
        SqlStr &= ",tb1.NN1_143 as tb1_NN1_143"
        SqlStr &= ",tb1.NN1_153 as tb1_NN1_153"
        SqlStr &= ",tb1.NN1_163 as tb1_NN1_163"
        SqlStr &= ",tb1.NN1_173 as tb1_NN1_173"
        SqlStr &= ",tb1.NN1_183 as tb1_NN1_183"
        SqlStr &= ",tb1.NN1_191 as tb1_NN1_191"
        SqlStr &= ",tb1.NN1_192 as tb1_NN1_192"
        SqlStr &= ",tb1.NN1_193 as tb1_NN1_193"
        SqlStr &= ",tb1.NN1_194 as tb1_NN1_194"
        SqlStr &= ",tb1.NN1_195 as tb1_NN1_195"
        ' Stamp of the N01_01 row, later sent back in the UPDATE's WHERE clause.
        SqlStr &= ",tb1.UPDCHK as tb1_UPDCHK"
        ' Stamp of the joined N01_05 row, kept in slot 2.
        SqlStr &= ",tb2.UPDCHK as tb2_UPDCHK"
        SqlStr &= " from N01_01 as tb1"

        ' N01_05 is joined on TCD, HCD, TUKI and 区分 but not on DIV, so the N01_05 row is matched
        ' without regard to division.
        SqlStr &= " inner join N01_05 as tb2 on" _
        & " tb1.TCD =  tb2.TCD" _
        & " and " _
        & "tb1.HCD =  tb2.HCD" _
        & " and " _
        & "tb1.TUKI =  tb2.TUKI" _
        & " and " _
        & "tb1.区分 =  tb2.区分"


        ' Prefecture, insurer, category and division are written as bare numbers; the month Date
        ' is turned into text by the string concatenation and quoted. Sql_Update_Set_01 builds its
        ' filter the same way, so both statements address the same row.
        SqlStr &= "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "  " _
        & " and " _
        & "  tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "  " _
        & " and " _
        & "  tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "' " _
        & " and " _
        & "  tb1.区分 =  " & gikbn1 _
        & " And tb1.DIV = " & gdiv
        ' The statement ends with a semicolon and goes to ExecuteSql2 as one string.
        SqlStr &= ";"

        Return SqlStr

    End Function

    '**********************************************************************************
    '　Gamen_Set();画面の入力項目の表示処理
    '**********************************************************************************
    Private Function Gamen_Set(ByVal Rd As OdbcDataReader) As Boolean

        ' Fills the boxes from the current reader row. Numeric columns are shown with thousands
        ' grouping, and NULL appears as "0", so that Gamen_Check and the UPDATE can parse every
        ' box. For example 1234567 becomes "1,234,567" and 0 becomes "0".
        NN1_101.Text = IIf(Not IsDBNull(Rd("tb1_NN1_101")), String.Format("{0:###,###,##0}", Rd("tb1_NN1_101")), "0")
        NN1_102.Text = IIf(Not IsDBNull(Rd("tb1_NN1_102")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_102")), "0")
        NN1_103.Text = IIf(Not IsDBNull(Rd("tb1_NN1_103")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_103")), "0")
        NN1_104.Text = IIf(Not IsDBNull(Rd("tb1_NN1_104")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_104")), "0")
        NN1_105.Text = IIf(Not IsDBNull(Rd("tb1_NN1_105")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_105")), "0")

        ' NN1_110 and the other NN1_1x0 fields are free-text columns: NULL shows as an empty
        ' string, and the value goes in without formatting.
        NN1_110.Text = IIf(Not IsDBNull(Rd("tb1_NN1_110")), Rd("tb1_NN1_110"), "")
        NN1_111.Text = IIf(Not IsDBNull(Rd("tb1_NN1_111")), String.Format("{0:###,###,##0}", Rd("tb1_NN1_111")), "0")
        NN1_112.Text = IIf(Not IsDBNull(Rd("tb1_NN1_112")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_112")), "0")
        NN1_113.Text = IIf(Not IsDBNull(Rd("tb1_NN1_113")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_113")), "0")
        NN1_114.Text = IIf(Not IsDBNull(Rd("tb1_NN1_114")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_114")), "0")
        NN1_115.Text = IIf(Not IsDBNull(Rd("tb1_NN1_115")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_115")), "0")

        NN1_120.Text = IIf(Not IsDBNull(Rd("tb1_NN1_120")), Rd("tb1_NN1_120"), "")
        NN1_121.Text = IIf(Not IsDBNull(Rd("tb1_NN1_121")), String.Format("{0:###,###,##0}", Rd("tb1_NN1_121")), "0")
        NN1_122.Text = IIf(Not IsDBNull(Rd("tb1_NN1_122")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_122")), "0")
        NN1_123.Text = IIf(Not IsDBNull(Rd("tb1_NN1_123")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_123")), "0")
        NN1_124.Text = IIf(Not IsDBNull(Rd("tb1_NN1_124")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_124")), "0")
        NN1_125.Text = IIf(Not IsDBNull(Rd("tb1_NN1_125")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_125")), "0")

        NN1_130.Text = IIf(Not IsDBNull(Rd("tb1_NN1_130")), Rd("tb1_NN1_130"), "")
        NN1_131.Text = IIf(Not IsDBNull(Rd("tb1_NN1_131")), String.Format("{0:###,###,##0}", Rd("tb1_NN1_131")), "0")
        NN1_132.Text = IIf(Not IsDBNull(Rd("tb1_NN1_132")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_132")), "0")
        NN1_133.Text = IIf(Not IsDBNull(Rd("tb1_NN1_133")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_133")), "0")
        NN1_134.Text = IIf(Not IsDBNull(Rd("tb1_NN1_134")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_134")), "0")
        NN1_135.Text = IIf(Not IsDBNull(Rd("tb1_NN1_135")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_135")), "0")

        NN1_140.Text = IIf(Not IsDBNull(Rd("tb1_NN1_140")), Rd("tb1_NN1_140"), "")
        NN1_141.Text = IIf(Not IsDBNull(Rd("tb1_NN1_141")), String.Format("{0:###,###,##0}", Rd("tb1_NN1_141")), "0")
        NN1_142.Text = IIf(Not IsDBNull(Rd("tb1_NN1_142")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_142")), "0")
        NN1_143.Text = IIf(Not IsDBNull(Rd("tb1_NN1_143")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_143")), "0")
        NN1_144.Text = IIf(Not IsDBNull(Rd("tb1_NN1_144")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_144")), "0")
        NN1_145.Text = IIf(Not IsDBNull(Rd("tb1_NN1_145")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_145")), "0")

        NN1_150.Text = IIf(Not IsDBNull(Rd("tb1_NN1_150")), Rd("tb1_NN1_150"), "")
        NN1_151.Text = IIf(Not IsDBNull(Rd("tb1_NN1_151")), String.Format("{0:###,###,##0}", Rd("tb1_NN1_151")), "0")
        NN1_152.Text = IIf(Not IsDBNull(Rd("tb1_NN1_152")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_152")), "0")
        NN1_153.Text = IIf(Not IsDBNull(Rd("tb1_NN1_153")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_153")), "0")
        NN1_154.Text = IIf(Not IsDBNull(Rd("tb1_NN1_154")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_154")), "0")
        NN1_155.Text = IIf(Not IsDBNull(Rd("tb1_NN1_155")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_155")), "0")

        NN1_160.Text = IIf(Not IsDBNull(Rd("tb1_NN1_160")), Rd("tb1_NN1_160"), "")
        NN1_161.Text = IIf(Not IsDBNull(Rd("tb1_NN1_161")), String.Format("{0:###,###,##0}", Rd("tb1_NN1_161")), "0")
        NN1_162.Text = IIf(Not IsDBNull(Rd("tb1_NN1_162")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_162")), "0")
        NN1_163.Text = IIf(Not IsDBNull(Rd("tb1_NN1_163")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_163")), "0")
        NN1_164.Text = IIf(Not IsDBNull(Rd("tb1_NN1_164")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_164")), "0")
        NN1_165.Text = IIf(Not IsDBNull(Rd("tb1_NN1_165")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_165")), "0")

        NN1_170.Text = IIf(Not IsDBNull(Rd("tb1_NN1_170")), Rd("tb1_NN1_170"), "")
        NN1_171.Text = IIf(Not IsDBNull(Rd("tb1_NN1_171")), String.Format("{0:###,###,##0}", Rd("tb1_NN1_171")), "0")
        NN1_172.Text = IIf(Not IsDBNull(Rd("tb1_NN1_172")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_172")), "0")
        NN1_173.Text = IIf(Not IsDBNull(Rd("tb1_NN1_173")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_173")), "0")
        NN1_174.Text = IIf(Not IsDBNull(Rd("tb1_NN1_174")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_174")), "0")
        NN1_175.Text = IIf(Not IsDBNull(Rd("tb1_NN1_175")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_175")), "0")
        ' NN1_185 is filled alongside the 170 group, and Gamen_Check also validates it before the
        ' 180 group.
        NN1_185.Text = IIf(Not IsDBNull(Rd("tb1_NN1_185")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_185")), "0")

        NN1_180.Text = IIf(Not IsDBNull(Rd("tb1_NN1_180")), Rd("tb1_NN1_180"), "")
        NN1_181.Text = IIf(Not IsDBNull(Rd("tb1_NN1_181")), String.Format("{0:###,###,##0}", Rd("tb1_NN1_181")), "0")
        NN1_182.Text = IIf(Not IsDBNull(Rd("tb1_NN1_182")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_182")), "0")
        NN1_183.Text = IIf(Not IsDBNull(Rd("tb1_NN1_183")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_183")), "0")
        NN1_184.Text = IIf(Not IsDBNull(Rd("tb1_NN1_184")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_184")), "0")

        ' The 191 to 195 totals are read-only on screen, but Sql_Update_Set_01 still writes them
        ' back.
        NN1_191.Text = IIf(Not IsDBNull(Rd("tb1_NN1_191")), String.Format("{0:###,###,##0}", Rd("tb1_NN1_191")), "0")
        NN1_192.Text = IIf(Not IsDBNull(Rd("tb1_NN1_192")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_192")), "0")
        NN1_193.Text = IIf(Not IsDBNull(Rd("tb1_NN1_193")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_193")), "0")
        NN1_194.Text = IIf(Not IsDBNull(Rd("tb1_NN1_194")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_194")), "0")
        NN1_195.Text = IIf(Not IsDBNull(Rd("tb1_NN1_195")), String.Format("{0:###,###,###,##0}", Rd("tb1_NN1_195")), "0")

        ﾈﾝﾄﾞ.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度"
        ﾈﾝｹﾞﾂ.Text = cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & Val(gﾈﾝｹﾞﾂ.ToString("MM")) & "月"
        年月.Text = "  " & cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度" & " : " & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & Val(gﾈﾝｹﾞﾂ.ToString("MM")) & "月"
        ' Slot 0 is cleared because a new stamp is made only by Data_Update.
        gupdchk(0) = ""  '使わない
        ' The stored stamps are copied into slots 1 and 2 so that the next UPDATE can check that
        ' the row has not changed.
        gupdchk(1) = Rd("tb1_UPDCHK")
        gupdchk(2) = Rd("tb2_UPDCHK")

        '更新日時データを保存
        Session("UpdChk") = gupdchk

        ' Always True; the callers do not act on the value.
        Return True

    End Function

    '**********************************************************************************
    '　Gamen_Check();入力データチェック処理
    '**********************************************************************************
    Private Function Gamen_Check() As Boolean

        ' The function name is set to False first; the explicit Return statements below decide the
        ' final result.
        Gamen_Check = False

        ' res is set to True when an error is found; it stays False while every field is valid.
        Dim res As Boolean = False
        ' Remembers only the first failing box in check order, so that box gets the focus.
        Dim ErrFocus As TextBox = Nothing

#Region "データチェック"


        ' Each numeric box is handled the same way. StrConv Narrow turns full-width digits and
        ' commas into half-width, so "１，２３４" becomes "1,234". Text that parses is reformatted with
        ' grouping; anything else, including an empty box, is reset to 0 and counted as an error.
        ' Checking goes on after a failure, so every bad box is reset in one pass.
        NN1_101.Text = StrConv(NN1_101.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_101.Text) = False Then
            ' Option Strict Off lets the integer 0 be assigned to Text, which then shows "0".
            NN1_101.Text = 0
            ' Only the first failure sets ErrFocus; later failures keep it unchanged.
            If res = False Then
                res = True
                ErrFocus = NN1_101
            End If
        Else
            ' For example "1234" becomes "1,234" and "-50" becomes "-50"; with no decimal places
            ' in the pattern, a fraction is not kept in the text.
            NN1_101.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN1_101.Text))
        End If

        NN1_102.Text = StrConv(NN1_102.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_102.Text) = False Then
            NN1_102.Text = 0
            If res = False Then
                res = True
                ErrFocus = NN1_102
            End If
        Else
            NN1_102.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_102.Text))
        End If
        NN1_104.Text = StrConv(NN1_104.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_104.Text) = False Then
            NN1_104.Text = 0
            If res = False Then
                res = True
                ErrFocus = NN1_104
            End If
        Else
            NN1_104.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_104.Text))
        End If
        NN1_105.Text = StrConv(NN1_105.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_105.Text) = False Then
            NN1_105.Text = 0
            If res = False Then
                res = True
                ErrFocus = NN1_105
            End If
        Else
            NN1_105.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_105.Text))
        End If


        ' Free-text boxes are not checked; they are only cut to the control's MaxLength by
        ' cm.StrCut before being quoted into the UPDATE.
        NN1_110.Text = cm.StrCut(NN1_110.Text, NN1_110.MaxLength)

        NN1_111.Text = StrConv(NN1_111.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_111.Text) = False Then
            NN1_111.Text = 0
            If res = False Then
                res = True
                ErrFocus = NN1_111
            End If
        Else
            NN1_111.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN1_111.Text))
        End If

        NN1_112.Text = StrConv(NN1_112.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_112.Text) = False Then
            NN1_112.Text = 0
            If res = False Then
                res = True
                ErrFocus = NN1_112
            End If
        Else
            NN1_112.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_112.Text))
        End If
        NN1_114.Text = StrConv(NN1_114.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_114.Text) = False Then
            NN1_114.Text = 0
            If res = False Then
                res = True
                ErrFocus = NN1_114
            End If
        Else
            NN1_114.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_114.Text))
        End If
        NN1_115.Text = StrConv(NN1_115.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_115.Text) = False Then
            NN1_115.Text = 0
            If res = False Then
                res = True
                ErrFocus = NN1_115
            End If
        Else
            NN1_115.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_115.Text))
        End If


        NN1_120.Text = cm.StrCut(NN1_120.Text, NN1_120.MaxLength)

        NN1_121.Text = StrConv(NN1_121.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_121.Text) = False Then
            NN1_121.Text = 0
            If res = False Then
                res = True
                ErrFocus = NN1_121
            End If
        Else
            NN1_121.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN1_121.Text))
        End If

        NN1_122.Text = StrConv(NN1_122.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_122.Text) = False Then
            NN1_122.Text = 0
            If res = False Then
                res = True
                ErrFocus = NN1_122
            End If
        Else
            NN1_122.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_122.Text))
        End If
        NN1_124.Text = StrConv(NN1_124.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_124.Text) = False Then
            NN1_124.Text = 0
            If res = False Then
                res = True
                ErrFocus = NN1_124
            End If
        Else
            NN1_124.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_124.Text))
        End If
        NN1_125.Text = StrConv(NN1_125.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_125.Text) = False Then
            NN1_125.Text = 0
            If res = False Then
                res = True
                ErrFocus = NN1_125
            End If
        Else
            NN1_125.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_125.Text))
        End If

        NN1_130.Text = cm.StrCut(NN1_130.Text, NN1_130.MaxLength)

        NN1_131.Text = StrConv(NN1_131.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_131.Text) = False Then
            NN1_131.Text = 0
            If res = False Then
                res = True
                ErrFocus = NN1_131
            End If
        Else
            NN1_131.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN1_131.Text))
        End If

        NN1_132.Text = StrConv(NN1_132.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_132.Text) = False Then
            NN1_132.Text = 0
            If res = False Then
                res = True
                ErrFocus = NN1_132
            End If
        Else
            NN1_132.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_132.Text))
        End If
        NN1_134.Text = StrConv(NN1_134.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_134.Text) = False Then
            NN1_134.Text = 0
            If res = False Then
                res = True
                ErrFocus = NN1_134
            End If
        Else
            NN1_134.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_134.Text))
        End If
        NN1_135.Text = StrConv(NN1_135.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_135.Text) = False Then
            NN1_135.Text = 0
            If res = False Then
                res = True
                ErrFocus = NN1_135
            End If
        Else
            NN1_135.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_135.Text))
        End If

        NN1_140.Text = cm.StrCut(NN1_140.Text, NN1_140.MaxLength)

        NN1_141.Text = StrConv(NN1_141.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_141.Text) = False Then
            NN1_141.Text = 0
            If res = False Then
                res = True
                ErrFocus = NN1_141
            End If
        Else
            NN1_141.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN1_141.Text))
        End If

        NN1_142.Text = StrConv(NN1_142.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_142.Text) = False Then
            NN1_142.Text = 0
            If res = False Then
                res = True
                ErrFocus = NN1_142
            End If
        Else
            NN1_142.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_142.Text))
        End If
        NN1_144.Text = StrConv(NN1_144.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_144.Text) = False Then
            NN1_144.Text = 0
            If res = False Then
                res = True
                ErrFocus = NN1_144
            End If
        Else
            NN1_144.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_144.Text))
        End If
        NN1_145.Text = StrConv(NN1_145.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_145.Text) = False Then
            NN1_145.Text = 0
            If res = False Then
                res = True
                ErrFocus = NN1_145
            End If
        Else
            NN1_145.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_145.Text))
        End If


        NN1_150.Text = cm.StrCut(NN1_150.Text, NN1_150.MaxLength)

        NN1_151.Text = StrConv(NN1_151.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_151.Text) = False Then
            NN1_151.Text = 0
            If res = False Then
                res = True
                ErrFocus = NN1_151
            End If
        Else
            NN1_151.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN1_151.Text))
        End If

        NN1_152.Text = StrConv(NN1_152.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_152.Text) = False Then
            NN1_152.Text = 0
            If res = False Then
                res = True
                ErrFocus = NN1_152
            End If
        Else
            NN1_152.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_152.Text))
        End If
        NN1_154.Text = StrConv(NN1_154.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_154.Text) = False Then
            NN1_154.Text = 0
            If res = False Then
                res = True
                ErrFocus = NN1_154
            End If
        Else
            NN1_154.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_154.Text))
        End If
        NN1_155.Text = StrConv(NN1_155.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_155.Text) = False Then
            NN1_155.Text = 0
            If res = False Then
                res = True
                ErrFocus = NN1_155
            End If
        Else
            NN1_155.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_155.Text))
        End If


        NN1_160.Text = cm.StrCut(NN1_160.Text, NN1_160.MaxLength)

        NN1_161.Text = StrConv(NN1_161.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_161.Text) = False Then
            NN1_161.Text = 0
            If res = False Then
                res = True
                ErrFocus = NN1_161
            End If
        Else
            NN1_161.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN1_161.Text))
        End If

        NN1_162.Text = StrConv(NN1_162.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_162.Text) = False Then
            NN1_162.Text = 0
            If res = False Then
                res = True
                ErrFocus = NN1_162
            End If
        Else
            NN1_162.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_162.Text))
        End If
        NN1_164.Text = StrConv(NN1_164.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_164.Text) = False Then
            NN1_164.Text = 0
            If res = False Then
                res = True
                ErrFocus = NN1_164
            End If
        Else
            NN1_164.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_164.Text))
        End If
        NN1_165.Text = StrConv(NN1_165.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_165.Text) = False Then
            NN1_165.Text = 0
            If res = False Then
                res = True
                ErrFocus = NN1_165
            End If
        Else
            NN1_165.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_165.Text))
        End If

        NN1_170.Text = cm.StrCut(NN1_170.Text, NN1_170.MaxLength)

        NN1_171.Text = StrConv(NN1_171.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_171.Text) = False Then
            NN1_171.Text = 0
            If res = False Then
                res = True
                ErrFocus = NN1_171
            End If
        Else
            NN1_171.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN1_171.Text))
        End If

        NN1_172.Text = StrConv(NN1_172.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_172.Text) = False Then
            NN1_172.Text = 0
            If res = False Then
                res = True
                ErrFocus = NN1_172
            End If
        Else
            NN1_172.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_172.Text))
        End If
        NN1_174.Text = StrConv(NN1_174.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_174.Text) = False Then
            NN1_174.Text = 0
            If res = False Then
                res = True
                ErrFocus = NN1_174
            End If
        Else
            NN1_174.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_174.Text))
        End If
        NN1_175.Text = StrConv(NN1_175.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_175.Text) = False Then
            NN1_175.Text = 0
            If res = False Then
                res = True
                ErrFocus = NN1_175
            End If
        Else
            NN1_175.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_175.Text))
        End If

        ' Validated between the 175 and 180 groups, which is the order that decides which box gets
        ' focus when several fail.
        NN1_185.Text = StrConv(NN1_185.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_185.Text) = False Then
            NN1_185.Text = 0
            If res = False Then
                res = True
                ErrFocus = NN1_185
            End If
        Else
            NN1_185.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_185.Text))
        End If

        NN1_180.Text = cm.StrCut(NN1_180.Text, NN1_180.MaxLength)

        NN1_181.Text = StrConv(NN1_181.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_181.Text) = False Then
            NN1_181.Text = 0
            If res = False Then
                res = True
                ErrFocus = NN1_181
            End If
        Else
            NN1_181.Text = String.Format("{0:###,###,##0}", Decimal.Parse(NN1_181.Text))
        End If

        NN1_182.Text = StrConv(NN1_182.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_182.Text) = False Then
            NN1_182.Text = 0
            If res = False Then
                res = True
                ErrFocus = NN1_182
            End If
        Else
            NN1_182.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_182.Text))
        End If
        NN1_184.Text = StrConv(NN1_184.Text, VbStrConv.Narrow)
        If IsNumeric(NN1_184.Text) = False Then
            NN1_184.Text = 0
            If res = False Then
                res = True
                ErrFocus = NN1_184
            End If
        Else
            NN1_184.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(NN1_184.Text))
        End If

#End Region

        ' One alert for all failures, and the focus goes to the first bad box; the caller skips
        ' the database work when this returns False.
        If res = True Then
            JMsgBox("データチェック", "入力内容を確認して下さい。")
            ErrFocus.Focus()
            Return False
        End If

        ' True means every checked numeric box now holds grouped text that Decimal.Parse accepts.
        Return True

    End Function

    '**********************************************************************************
    '　Sql_Update_Set_01();データ更新用UPDATE文字列の設定
    '**********************************************************************************
    Private Function Sql_Update_Set_01() As String

        ' Builds the UPDATE for N01_01 from the box texts. Grouped numbers are parsed and
        ' re-emitted without separators, so "1,234" is written as 1234. Text boxes go through
        ' cm.SanitizeSQL and are quoted.
        Dim SqlStr As String = ""

        SqlStr = "UPDATE N01_01 SET "

        ' Decimal.Parse accepts the thousands commas that Gamen_Set and Gamen_Check added, and
        ' ToString writes the plain value back into the SQL.
        SqlStr &= " NN1_101 =  " & Decimal.Parse(NN1_101.Text).ToString & ""
        SqlStr &= ",NN1_102 =  " & Decimal.Parse(NN1_102.Text).ToString & ""
        ' NN1_103 and the other read-only boxes are parsed too, so they need numeric text.
        ' Gamen_Set supplies it when a row was loaded.
        SqlStr &= ",NN1_103 =  " & Decimal.Parse(NN1_103.Text).ToString & ""
        SqlStr &= ",NN1_104 =  " & Decimal.Parse(NN1_104.Text).ToString & ""
        SqlStr &= ",NN1_105 =  " & Decimal.Parse(NN1_105.Text).ToString & ""

        ' Free text is passed through cm.SanitizeSQL and quoted with single quotes.
        SqlStr &= ",NN1_110 = '" & cm.SanitizeSQL(NN1_110.Text) & "'"
        SqlStr &= ",NN1_111 =  " & Decimal.Parse(NN1_111.Text).ToString & ""
        SqlStr &= ",NN1_112 =  " & Decimal.Parse(NN1_112.Text).ToString & ""
        SqlStr &= ",NN1_113 =  " & Decimal.Parse(NN1_113.Text).ToString & ""
        SqlStr &= ",NN1_114 =  " & Decimal.Parse(NN1_114.Text).ToString & ""
        SqlStr &= ",NN1_115 =  " & Decimal.Parse(NN1_115.Text).ToString & ""

        SqlStr &= ",NN1_120 = '" & cm.SanitizeSQL(NN1_120.Text) & "'"
        SqlStr &= ",NN1_121 =  " & Decimal.Parse(NN1_121.Text).ToString & ""
        SqlStr &= ",NN1_122 =  " & Decimal.Parse(NN1_122.Text).ToString & ""
        SqlStr &= ",NN1_123 =  " & Decimal.Parse(NN1_123.Text).ToString & ""
        SqlStr &= ",NN1_124 =  " & Decimal.Parse(NN1_124.Text).ToString & ""
        SqlStr &= ",NN1_125 =  " & Decimal.Parse(NN1_125.Text).ToString & ""

        SqlStr &= ",NN1_130 = '" & cm.SanitizeSQL(NN1_130.Text) & "'"
        SqlStr &= ",NN1_131 =  " & Decimal.Parse(NN1_131.Text).ToString & ""
        SqlStr &= ",NN1_132 =  " & Decimal.Parse(NN1_132.Text).ToString & ""
        SqlStr &= ",NN1_133 =  " & Decimal.Parse(NN1_133.Text).ToString & ""
        SqlStr &= ",NN1_134 =  " & Decimal.Parse(NN1_134.Text).ToString & ""
        SqlStr &= ",NN1_135 =  " & Decimal.Parse(NN1_135.Text).ToString & ""

        SqlStr &= ",NN1_140 = '" & cm.SanitizeSQL(NN1_140.Text) & "'"
        SqlStr &= ",NN1_141 =  " & Decimal.Parse(NN1_141.Text).ToString & ""
        SqlStr &= ",NN1_142 =  " & Decimal.Parse(NN1_142.Text).ToString & ""
        SqlStr &= ",NN1_143 =  " & Decimal.Parse(NN1_143.Text).ToString & ""
        SqlStr &= ",NN1_144 =  " & Decimal.Parse(NN1_144.Text).ToString & ""
        SqlStr &= ",NN1_145 =  " & Decimal.Parse(NN1_145.Text).ToString & ""

        SqlStr &= ",NN1_150 = '" & cm.SanitizeSQL(NN1_150.Text) & "'"
        SqlStr &= ",NN1_151 =  " & Decimal.Parse(NN1_151.Text).ToString & ""
        SqlStr &= ",NN1_152 =  " & Decimal.Parse(NN1_152.Text).ToString & ""
        SqlStr &= ",NN1_153 =  " & Decimal.Parse(NN1_153.Text).ToString & ""
        SqlStr &= ",NN1_154 =  " & Decimal.Parse(NN1_154.Text).ToString & ""
        SqlStr &= ",NN1_155 =  " & Decimal.Parse(NN1_155.Text).ToString & ""

        SqlStr &= ",NN1_160 = '" & cm.SanitizeSQL(NN1_160.Text) & "'"
        SqlStr &= ",NN1_161 =  " & Decimal.Parse(NN1_161.Text).ToString & ""
        SqlStr &= ",NN1_162 =  " & Decimal.Parse(NN1_162.Text).ToString & ""
        SqlStr &= ",NN1_163 =  " & Decimal.Parse(NN1_163.Text).ToString & ""
        SqlStr &= ",NN1_164 =  " & Decimal.Parse(NN1_164.Text).ToString & ""
        SqlStr &= ",NN1_165 =  " & Decimal.Parse(NN1_165.Text).ToString & ""

        SqlStr &= ",NN1_170 = '" & cm.SanitizeSQL(NN1_170.Text) & "'"
        SqlStr &= ",NN1_171 =  " & Decimal.Parse(NN1_171.Text).ToString & ""
        SqlStr &= ",NN1_172 =  " & Decimal.Parse(NN1_172.Text).ToString & ""
        SqlStr &= ",NN1_173 =  " & Decimal.Parse(NN1_173.Text).ToString & ""
        SqlStr &= ",NN1_174 =  " & Decimal.Parse(NN1_174.Text).ToString & ""
        SqlStr &= ",NN1_175 =  " & Decimal.Parse(NN1_175.Text).ToString & ""

        SqlStr &= ",NN1_185 =  " & Decimal.Parse(NN1_185.Text).ToString & ""
        SqlStr &= ",NN1_180 = '" & cm.SanitizeSQL(NN1_180.Text) & "'"
        SqlStr &= ",NN1_181 =  " & Decimal.Parse(NN1_181.Text).ToString & ""
        SqlStr &= ",NN1_182 =  " & Decimal.Parse(NN1_182.Text).ToString & ""
        SqlStr &= ",NN1_183 =  " & Decimal.Parse(NN1_183.Text).ToString & ""
        SqlStr &= ",NN1_184 =  " & Decimal.Parse(NN1_184.Text).ToString & ""

        SqlStr &= ",NN1_191 =  " & Decimal.Parse(NN1_191.Text).ToString & ""
        SqlStr &= ",NN1_192 =  " & Decimal.Parse(NN1_192.Text).ToString & ""
        SqlStr &= ",NN1_193 =  " & Decimal.Parse(NN1_193.Text).ToString & ""
        SqlStr &= ",NN1_194 =  " & Decimal.Parse(NN1_194.Text).ToString & ""
        SqlStr &= ",NN1_195 =  " & Decimal.Parse(NN1_195.Text).ToString & ""


        ' The row receives the new stamp from slot 0, which Data_Update set just before calling
        ' this builder.
        SqlStr &= ",UPDCHK = '" & gupdchk(0) & "'"

        ' The key filter matches the one used in Sql_Select_Set, including the month turned into
        ' quoted text.
        SqlStr &= "  where TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "  " _
                & " and " _
                & "  HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "  " _
                & " and " _
                & "  TUKI =  '" & gﾈﾝｹﾞﾂ & "' " _
                & " and " _
                & "  区分 =  " & gikbn1 & " " _
                & " and " _
                & "  DIV =  " & gdiv


        ' Optimistic lock: the row is updated only if its UPDCHK still equals the value read
        ' earlier. Otherwise no row matches, and Data_Update reports the conflict.
        SqlStr &= " AND UPDCHK = '" & gupdchk(1) & "';"

        ' The result is returned through the function name, as in Data_Update.
        Sql_Update_Set_01 = SqlStr

    End Function

    ''' <summary>
    ''' Register button: validates the input, then runs the update, the ClsKousin step and a reload
    ''' on one connection inside one transaction. It commits only if every step succeeds; otherwise
    ''' it rolls back and restores the session stamps.
    ''' </summary>
    Protected Sub 登録ボタン_Click(sender As Object, e As EventArgs) Handles 登録ボタン.Click

        ' One connection is shared by every step so that all of them join the same transaction.
        Dim db As New OdbcDbIf

        ' Backup of the nine stamp slots, sized to match gupdchk.
        Dim tmpupdchk(8) As String

        Dim MethodName As String = MethodBase.GetCurrentMethod().Name

        ' Gamen_Check shows its own alert, so a False result here ends the click silently.
        Dim res As Boolean = True
        '入力データチェック処理
        res = Gamen_Check()

        If res = True Then

            ' Data_Update writes new stamps into the session before later steps can still fail, so
            ' a copy is kept for restoring on rollback.
            Array.Copy(gupdchk, tmpupdchk, 9)
            ' Every database step below sits in this Try, so any exception rolls back all of them
            ' together.
            Try

                'データベースのオープン
                db.Connect("kokuho")

                'ﾄﾗﾝｻﾞｸｼｮﾝの開始
                db.BeginTransaction()

                'データの更新処理
                Dim bRet As Boolean
                ' Data_Update throws on a stamp conflict, so its return value is not needed to
                ' detect failure.
                bRet = Data_Update(db)

                ' ClsKousin receives the open connection, so its updates run inside the same
                ' transaction; its keys are copied from this page's fields.
                Dim kokuholist As New ClsKousin(db)
                kokuholist.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
                kokuholist.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
                kokuholist.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
                kokuholist.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
                kokuholist.gdiv = gdiv

                kokuholist.gikbn1 = gikbn1

                ' Category 1 is passed as an argument as well as being set on the object above.
                bRet = kokuholist.N1更新3(gikbn1)

                '入力データの取得と表示
                bRet = Data_Set(db)

                'ｺﾐｯﾄ
                db.CommitTransaction()
                '戻る機能の解除
                戻るボタン.OnClientClick = ""

                ' The alert is shown only after the commit has succeeded.
                JMsgBox("データ登録", "入力したデータを登録しました。")
                戻るボタン.Focus()

            Catch ex As Exception
                ' After a rollback the database still holds the old UPDCHK. Restoring the
                ' backed-up stamps, and clearing the new stamp in slot 0, keeps the next attempt's
                ' WHERE matching that row.
                Array.Copy(tmpupdchk, gupdchk, 9)
                gupdchk(0) = String.Empty
                ' The restored stamps are saved to the session so the following postback loads
                ' them.
                Session("UpdChk") = gupdchk
                ' Rollback comes after the stamps are restored; the error is then logged and
                ' shown, and Finally disconnects.
                db.RollbackTransaction()
                Dim UserHostAddress As String = System.Web.HttpContext.Current.Request.UserHostAddress
                Dim Browser_Version = Request.Browser.Browser + Request.Browser.Version
                cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, UserHostAddress, Browser_Version, guserid, "N01画面01M", MethodName, ex.Source, ex.Message))
                JMsgBox(MethodName, ex.Message)
            Finally
                db.Disconnect()
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Back button. It builds a log label, an FLG column name and a DIV code for the lookup from
    ''' the division and category, records the exit, possibly deletes the unsaved rows, and then
    ''' redirects.
    ''' </summary>
    Protected Sub 戻るボタン_Click(sender As Object, e As EventArgs) Handles 戻るボタン.Click

        Dim mcd As String = "入力処理"
        Dim okbn As Integer = 0
        Dim FLG As String = ""

        ' Division 1 to 4 maps to FLG14 to FLG17; any other division leaves FLG empty and adds
        ' nothing to the label.
        Select Case gdiv
            Case 1
                mcd += "　Ｎ表10"
                FLG = "FLG14"
            Case 2
                mcd += "　Ｎ表21"
                FLG = "FLG15"
            Case 3
                mcd += "　Ｎ表88負あり"
                FLG = "FLG16"
            Case 4
                mcd += "　Ｎ表88負なし"
                FLG = "FLG17"
            Case Else
        End Select

        ' Category 0 and categories 2 to 5 map to okbn 10 and 12 to 15; category 1 or any other
        ' value leaves okbn at 0 and adds nothing to the label.
        Select Case gikbn1
            Case 0
                mcd += "（全体）"
                okbn = 10
            Case 2
                mcd += "（70一般）"
                okbn = 12
            Case 3
                mcd += "（70現役）"
                okbn = 13
            Case 4
                mcd += "（未就学）"
                okbn = 14
            Case 5
                mcd += "（前高齢）"
                okbn = 15
            Case Else

        End Select

        ' 登録ボタン_Click clears OnClientClick after a commit, and the property stays empty on later
        ' postbacks. An empty value here therefore means the data was saved during this visit. A
        ' non-empty value means the client confirm dialog was accepted without saving.
        If 戻るボタン.OnClientClick = "" Then
            'データセット
            Dim tu As New TanClass
            ' After a save, TanClass.TKS画 runs with the prefecture, insurer, month and 0 before
            ' the exit is logged.
            tu.TKS画(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, 0)

            ' Normal exit is logged with the insurer name shown on screen and the division and
            ' category label.
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報基礎", mcd, "")
        Else

            Dim db As New OdbcDbIf

            ' Two DELETE statements, for N01_01 and N01_05, are joined into one string that uses
            ' the same key as the page's other queries, and both run in a single ExecuteSql5 call.
            Dim SQLtext As String = "Delete From N01_01 Where TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & gdiv & " And 区分 = " & gikbn1 & ";"
            SQLtext += "Delete From N01_05 Where TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & gdiv & " And 区分 = " & gikbn1 & ";"

            ' Reads the division's FLG column of 東単有無表 for this month, prefecture and insurer,
            ' with okbn as the DIV value. Rows are deleted only when that value is 0.
            Dim nenedo As Decimal = cm.Refer2("東単有無表", FLG, "TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & okbn, "")
            ' A nonzero flag keeps the rows even though the user leaves without saving.
            If nenedo = 0 Then

                ' No transaction and no Catch here: a failed delete propagates out of the handler,
                ' but Finally still disconnects and disposes the connection.
                Try
                    db.Connect("kokuho")
                    db.ExecuteSql5(SQLtext, -1)
                Finally
                    db.Disconnect()
                    db.Dispose()
                End Try

            End If

            ' The cancelled exit is logged with "（キャンセル）" added, whether or not rows were deleted.
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報基礎", mcd & "（キャンセル）", "")


        End If

        ' The menu address comes from the session parameters, with TKMENU.aspx used when it is
        ' empty.
        If gmenu = "" Then
            Response.Redirect("TKMENU.aspx")
        Else
            Response.Redirect(gmenu)
        End If


    End Sub

    ''' <summary>
    ''' Registers a start-up script that opens pName in a new window titled pTitle with fixed size
    ''' and scrollbars. pName and pTitle are inserted into the script as they are.
    ''' </summary>
    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")

        'ウインドウオープンスクリプトの登録
        Dim rndm As New Random
        ' Next(99999) returns 0 to 99998. Formatted to five digits, it gives each registration its
        ' own script key, since a key that is already registered for this page type is not added
        ' again.
        Dim ran As Integer = rndm.Next(99999)
        ' Single quotes around the URL and title mean neither argument can itself contain a single
        ' quote without breaking the script.
        Dim popupScript = "<script type='text/javascript'>" _
           & "window.open('" & pName & "','" & pTitle _
           & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>"

        ' Javascript の実行
        ClientScript.RegisterStartupScript(Me.GetType(), "Key" & ran.ToString("00000"), popupScript)

    End Sub

    ''' <summary>
    ''' Shows a browser alert after the page loads, with pMsg1 as the heading line and pMsg2 below
    ''' it. Every call uses the key "Mess1", so only the first call in a request registers a script
    ''' block and later calls in the same request are ignored.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)

        ' CR, LF and both quote characters are removed from pMsg2 so that the text cannot end the
        ' JavaScript string literal or split the line.
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        ' The "\n" is a JavaScript escape inside the literal, so the alert shows the heading and
        ' the message on two lines.
        ClientScript.RegisterClientScriptBlock(Me.GetType(), "Mess1", "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>")

    End Sub

End Class
End Namespace
