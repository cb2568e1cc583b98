' Code-behind for an ASP.NET data-entry page that loads one row of the 別表U table, shows its
' amounts as comma-grouped text and writes the edits back. The row is chosen by the session's
' month, TCD, HCD and DIV key. Page_Load copies the session parameter structure into fields, and
' on first display it calls Data_Set, which builds the SELECT in Sql_Select_Set and fills the
' controls in Gamen_Set. On 登録ボタン, Gamen_Check normalises and validates the amounts; then one
' transaction runs the UPDATE from Sql_Update_Set_01, ClsKousing.別U更新02 and a reread, and commits
' only when all three succeed. The gupdchk array is kept in Session between postbacks and carries
' the UPDCHK stamp that the UPDATE's WHERE clause must match. 戻るボタン writes an access log, may
' delete a row when nothing was registered, and redirects to the calling menu.
Imports System.Data.Odbc
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace KLTAN13
''' <summary>
''' Every request builds a new instance, so none of the fields below keep their values between
''' requests; Page_Load refills them from Session("Param") and Session("UpdChk").
''' </summary>
Public Class 別U画面02
    Inherits System.Web.UI.Page

    ' Used by Gamen_Check in place of the runtime IsNumeric. It accepts exactly the text that
    ' Decimal.Parse reads with the current culture, so every field that passes can be formatted.
    Private Shared Function IsNumeric(ByVal value As String) As Boolean
        Dim d As Decimal
        ' Decimal.TryParse(String) uses NumberStyles.Number, so surrounding whitespace, a sign, a
        ' decimal point and group separators are accepted: "1,234" and "-5" pass, while an empty
        ' box, "1e3" or a currency symbol fail.
        Return Decimal.TryParse(value, d)
    End Function

    ''' <summary>
    ''' Login ID copied from the session parameters and written into every error log entry and the
    ''' access log.
    ''' </summary>
    Dim guserid As String                           'ユーザーＩＤ
    ''' <summary>
    ''' Numeric key that, together with gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ and gdiv, selects the 別表U row;
    ''' Page_Load also shows it zero-padded in TCD.
    ''' </summary>
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer                    '東
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer                      '保険者
    ''' <summary>
    ''' Month key; it is concatenated into every SQL statement as text and compared with TUKI, and
    ''' Gamen_Set derives U_900 from it.
    ''' </summary>
    Dim gﾈﾝｹﾞﾂ As Date                              '年月
    ''' <summary>
    ''' Used for display, passed to ClsKousing and written to the access log; it is not part of the
    ''' SELECT or UPDATE key.
    ''' </summary>
    Dim gﾈﾝﾄﾞ As Date                               '年度
    ''' <summary>
    ''' Compared with DIV in the SELECT and the UPDATE; the cancel delete in 戻るボタン_Click does not
    ''' use it.
    ''' </summary>
    Dim gdiv As Integer                             '0:電算 1:手入力
    ''' <summary>
    ''' Target of the final redirect in 戻るボタン_Click; an empty value sends the user to TGMENU.aspx
    ''' instead.
    ''' </summary>
    Dim gmenu As String                             '呼出し元
    ''' <summary>
    ''' Decides the log label and the WDIV value in 戻るボタン_Click, and is the 区分 value of the cancel
    ''' delete there.
    ''' </summary>
    Dim gikbn1 As Integer                           '医科分１
    Dim gikbn2 As Integer                           '    分２
    Dim gikbn3 As Integer                           '    分３
    Dim gskbn1 As String                            '小計分１
    Dim gskbn2 As String                            '    分２
    Dim gskbn3 As String                            '    分３

    Dim gchkkey As String                           'KEY項目(チェック用)
    ''' <summary>
    ''' Nine slots, of which only index 0 and index 1 are read or written in this class. Index 0
    ''' holds the new UPDCHK stamp of a pending write and is empty when none is pending. Index 1
    ''' holds the stamp last read or written, which the UPDATE's WHERE clause requires. The whole
    ''' array is saved to and restored from Session("UpdChk").
    ''' </summary>
    Dim gupdchk() As String = {"", "", "", "", "", "", "", "", ""}       '更新チェック用
    Dim cm As New ClsCommon                         '共通クラス
    Dim pm As New ClsCommon.Param_Struct            'パラメータクラス

    ''' <summary>
    ''' Runs on every request, first display and postback alike, and before the button click
    ''' handlers, so the fields those handlers use are already filled when they run.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Without the parameter structure the key cannot be built, so the user is sent to the
        ' login page; Response.Redirect ends the request, so the copies below do not run in that
        ' case.
        If Session("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If

        ' These copies are made on postbacks too, because page fields set on an earlier request
        ' are gone.
        guserid = pm.guserid                            'ログインＩＤ
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ        '東
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ            '保険者
        gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ                             '月
        gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ                               '年度
        gdiv = pm.gdiv                                  '0:電算 1:手入力
        gmenu = pm.gmenu                                '呼出し元
        gikbn1 = pm.gikbn1
        gikbn2 = pm.gikbn2
        gikbn3 = pm.gikbn3
        gskbn1 = pm.gskbn1
        gskbn2 = pm.gskbn2
        gskbn3 = pm.gskbn3

        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") + gﾈﾝｹﾞﾂ.ToString("yyyyMM") + gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") + gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") + gdiv.ToString("d2") 'キー

        ' Restores the stamp array that Gamen_Set or Data_Update saved on an earlier request. On
        ' the very first request it is still the blank initial array until Data_Set fills it.
        If Session("UpdChk") IsNot Nothing Then
            gupdchk = Session("UpdChk")
        End If

        ' Control setup and loading happen only on first display. On postbacks the text boxes keep
        ' the values the user posted, and Gamen_Check then reads those values.
        If Not IsPostBack Then
            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"
            ﾈﾝﾄﾞ.Visible = False
            ﾈﾝｹﾞﾂ.Visible = False
            ' U_900 stays hidden, but its text is the two-digit month that Gamen_Set writes and
            ' Sql_Update_Set_01 parses and saves.
            U_900.Visible = False
            ' U_91 to U_95 are read-only and Gamen_Check does not touch them, yet
            ' Sql_Update_Set_01 parses their text, so they must keep the comma-grouped numbers
            ' Gamen_Set put there.
            U_91.ReadOnly = True
            U_92.ReadOnly = True
            U_93.ReadOnly = True
            U_94.ReadOnly = True
            U_95.ReadOnly = True

            ' Selecting the whole text on focus lets an amount be overwritten in one step; the
            ' same attribute is added to each input field below.
            U_1.Attributes.Add("onfocus", "this.select();")
            U_2.Attributes.Add("onfocus", "this.select();")
            U_3.Attributes.Add("onfocus", "this.select();")
            U_4.Attributes.Add("onfocus", "this.select();")
            U_5.Attributes.Add("onfocus", "this.select();")

            U_21.Attributes.Add("onfocus", "this.select();")
            U_26.Attributes.Add("onfocus", "this.select();")
            U_27.Attributes.Add("onfocus", "this.select();")
            U_28.Attributes.Add("onfocus", "this.select();")
            U_29.Attributes.Add("onfocus", "this.select();")
            U_30.Attributes.Add("onfocus", "this.select();")
            U_31.Attributes.Add("onfocus", "this.select();")
            U_32.Attributes.Add("onfocus", "this.select();")
            U_33.Attributes.Add("onfocus", "this.select();")
            U_34.Attributes.Add("onfocus", "this.select();")
            U_35.Attributes.Add("onfocus", "this.select();")
            U_36.Attributes.Add("onfocus", "this.select();")
            U_37.Attributes.Add("onfocus", "this.select();")
            U_38.Attributes.Add("onfocus", "this.select();")
            U_39.Attributes.Add("onfocus", "this.select();")
            U_40.Attributes.Add("onfocus", "this.select();")
            U_41.Attributes.Add("onfocus", "this.select();")
            U_42.Attributes.Add("onfocus", "this.select();")
            U_43.Attributes.Add("onfocus", "this.select();")
            U_44.Attributes.Add("onfocus", "this.select();")
            U_45.Attributes.Add("onfocus", "this.select();")

            U_81.Attributes.Add("onfocus", "this.select();")
            U_82.Attributes.Add("onfocus", "this.select();")
            U_83.Attributes.Add("onfocus", "this.select();")
            U_84.Attributes.Add("onfocus", "this.select();")
            U_85.Attributes.Add("onfocus", "this.select();")

            U_46.Attributes.Add("onfocus", "this.select();")
            U_47.Attributes.Add("onfocus", "this.select();")
            U_48.Attributes.Add("onfocus", "this.select();")
            U_49.Attributes.Add("onfocus", "this.select();")
            U_50.Attributes.Add("onfocus", "this.select();")
            U_51.Attributes.Add("onfocus", "this.select();")
            U_55.Attributes.Add("onfocus", "this.select();")
            U_56.Attributes.Add("onfocus", "this.select();")
            U_60.Attributes.Add("onfocus", "this.select();")
            U_61.Attributes.Add("onfocus", "this.select();")
            U_66.Attributes.Add("onfocus", "this.select();")

            U_96.Attributes.Add("onfocus", "this.select();")
            U_111.Attributes.Add("onfocus", "this.select();")
            U_71.Attributes.Add("onfocus", "this.select();")
            U_72.Attributes.Add("onfocus", "this.select();")
            U_73.Attributes.Add("onfocus", "this.select();")
            U_74.Attributes.Add("onfocus", "this.select();")
            U_75.Attributes.Add("onfocus", "this.select();")

            U_91.Attributes.Add("onfocus", "this.select();")
            U_92.Attributes.Add("onfocus", "this.select();")
            U_93.Attributes.Add("onfocus", "this.select();")
            U_94.Attributes.Add("onfocus", "this.select();")
            U_95.Attributes.Add("onfocus", "this.select();")

            U_901.Attributes.Add("onfocus", "this.select();")
            U_902.Attributes.Add("onfocus", "this.select();")
            U_903.Attributes.Add("onfocus", "this.select();")

            WK1.Attributes.Add("onfocus", "this.select();")

            年月.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度　：　" & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & gﾈﾝｹﾞﾂ.ToString("M月")

            ' 見出し作成 
            見出し.Text = "給付別表Ｕ表"

            ' TCD and HCD are zero-padded to two and three digits (5 becomes "05", 12 becomes
            ' "012"), and the same text goes into the filter strings passed to ClsCommon.Refer for
            ' the name lookups.
            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " + TCD.Text, "")
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " + TCD.Text + " And HCD = " + HCD.Text, "")

            ' The Boolean result is ignored here; when the load fails, Data_Set has already queued
            ' an alert.
            Call Data_Set()

            ' Walks only the page's top-level controls and their direct children. Focus is called
            ' on a visible, editable TextBox, and Exit For leaves only the inner loop. Visible and
            ' ReadOnly are read late-bound through Object, and the type-name test runs first, so
            ' ReadOnly is read only from a TextBox.
            For Each ctl As Object In Me.Page.Controls
                For Each childctl As Object In ctl.Controls

                    If childctl.GetType().ToString = "System.Web.UI.WebControls.TextBox" Then
                        If childctl.Visible = True And childctl.ReadOnly = False Then
                            childctl.Focus()
                            Exit For
                        End If
                    End If
                Next
            Next

        End If

    End Sub

    ''' <summary>
    ''' Loads the row for first display on its own connection. It builds the SELECT, passes the
    ''' first row, if any, to Gamen_Set, and disconnects in Finally. It returns True whenever the
    ''' query ran, with or without a row; with no row, Gamen_Set is not called, the controls are
    ''' left as they were and gupdchk is not refreshed.
    ''' </summary>
    Private Function Data_Set() As Boolean
        Dim rs As OdbcDataReader = Nothing
        Dim sSql As String = ""
        Dim db As OdbcDbIf = New OdbcDbIf
        Data_Set = False
        sSql = Sql_Select_Set() '給付費等請求書
        Try
            db.Connect("kokuho")                     'DB接続
            rs = db.ExecuteSql2(sSql, -1)

            ' Only the first row is read; the key columns in the WHERE clause are expected to pick
            ' a single row.
            If rs.HasRows Then                           'データあり
                rs.Read()
                Call Gamen_Set(rs)                      '画面セット２
            End If
            Data_Set = True
        Catch ex As System.Exception
            ' Errors are not rethrown here: the message is queued as a browser alert and the
            ' function returns False.
            JMsgBox("Data_Set", ex.Message)
        Finally
            db.Disconnect()
            ' rs is still Nothing when Connect or ExecuteSql2 threw, hence the check before
            ' Dispose.
            If rs IsNot Nothing Then
                rs.Dispose()                            'オブジェクト破棄
            End If
        End Try

    End Function

    ''' <summary>
    ''' The same read as the other overload, but on the caller's connection and transaction, so
    ''' 登録ボタン_Click can reread the row after ClsKousing has run and before the commit. It neither
    ''' connects nor disconnects. On error it logs the client address, browser, user, page name and
    ''' method name, then rethrows so that the caller rolls back.
    ''' </summary>
    Private Function Data_Set(ByVal db As OdbcDbIf) As Boolean
        Dim rs As OdbcDataReader = Nothing
        Dim sSql As String = ""

        ' The method name goes into the error log so the entry shows where the failure happened.
        Dim lcl As String = System.Reflection.MethodInfo.GetCurrentMethod.Name

        Data_Set = False
        sSql = Sql_Select_Set()
        Try
            rs = db.ExecuteSql2(sSql, -1)

            If rs.HasRows Then                           'データあり 
                rs.Read()
                Call Gamen_Set(rs)
            End If

            Data_Set = True

        Catch ex As System.Exception
            Dim ip As String = Web.HttpContext.Current.Request.UserHostAddress   ''ユーザーのIPアドレスを取得
            Dim br As String = Request.Browser.Browser & Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, ip, br, guserid, "別U画面02", lcl, ex.Source, ex.Message))
            Throw ex
        Finally
            ' Only the reader is released here; the connection belongs to the caller.
            If rs IsNot Nothing Then
                rs.Dispose()                            'オブジェクト破棄
            End If
        End Try
        Return Data_Set
    End Function


    ''' <summary>
    ''' Writes the screen values under an optimistic check. gupdchk(0) gets a fresh stamp that the
    ''' UPDATE stores in UPDCHK, and the WHERE clause only matches while UPDCHK still equals
    ''' gupdchk(1), the stamp this session last saw. It works on the caller's connection and
    ''' transaction and never commits.
    ''' </summary>
    Private Function Data_Update(ByVal db As OdbcDbIf) As Boolean
        Dim sSql As String = ""
        Dim lcl As String = System.Reflection.MethodInfo.GetCurrentMethod.Name

        Data_Update = False

        '更新日時比較
        Dim cD As Date = Date.Now()
        ' The stamp is the local time to the second with the millisecond count appended, then cut
        ' to 20 characters, so only the first millisecond digit is kept: a time of 12:34:56 with
        ' 457 ms yields a stamp ending "12:34:564".
        gupdchk(0) = cD.ToString("yyyy/MM/dd HH:mm:ss") & cD.Millisecond
        gupdchk(0) = gupdchk(0).Substring(0, 20)

        Try

            sSql = Sql_Update_Set_01()
            ' The code treats a zero result as no row matched: either the key found nothing or
            ' UPDCHK no longer equals gupdchk(1). The exception makes 登録ボタン_Click roll back and
            ' show this message.
            If db.ExecuteSql5(sSql, -1) = 0 Then
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            End If
            ' After a successful write, the new stamp becomes the expected one, so a second
            ' registration from the same screen matches the row just written.
            gupdchk(1) = gupdchk(0)
            Session("UpdChk") = gupdchk

            Data_Update = True

        Catch ex As System.Exception
            Dim ip As String = Web.HttpContext.Current.Request.UserHostAddress   ''ユーザーのIPアドレスを取得
            Dim br As String = Request.Browser.Browser & Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, ip, br, guserid, "別U画面02", lcl, ex.Source, ex.Message))
            ' Rethrowing after logging lets the transaction owner in 登録ボタン_Click roll back.
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Builds the SELECT for one 別表U row keyed by TUKI, TCD, HCD and DIV. Every column gets a tb1_
    ''' alias, and Gamen_Set reads the reader by those alias names. A new field therefore needs an
    ''' alias here, a line in Gamen_Set, a check in Gamen_Check and a SET in Sql_Update_Set_01.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        Dim sSql As String = ""

        sSql = "select "
        sSql &= " tb1.TUKI as tb1_TUKI"
        sSql &= ",tb1.NENDO as tb1_NENDO"
        sSql &= ",tb1.TCD as tb1_TCD"
        sSql &= ",tb1.HCD as tb1_HCD"
        sSql &= ",tb1.U_26 as tb1_U_26"
        sSql &= ",tb1.U_27 as tb1_U_27"
        sSql &= ",tb1.U_29 as tb1_U_29"
        sSql &= ",tb1.U_30 as tb1_U_30"
        sSql &= ",tb1.U_31 as tb1_U_31"
        sSql &= ",tb1.U_32 as tb1_U_32"
        sSql &= ",tb1.U_34 as tb1_U_34"
        sSql &= ",tb1.U_35 as tb1_U_35"
        sSql &= ",tb1.U_36 as tb1_U_36"
        sSql &= ",tb1.U_37 as tb1_U_37"
        sSql &= ",tb1.U_39 as tb1_U_39"
        sSql &= ",tb1.U_40 as tb1_U_40"
        sSql &= ",tb1.U_41 as tb1_U_41"
        sSql &= ",tb1.U_42 as tb1_U_42"
        sSql &= ",tb1.U_47 as tb1_U_47"
        sSql &= ",tb1.U_48 as tb1_U_48"
        sSql &= ",tb1.U_49 as tb1_U_49"
        sSql &= ",tb1.U_50 as tb1_U_50"
        sSql &= ",tb1.U_55 as tb1_U_55"
        sSql &= ",tb1.U_56 as tb1_U_56"
        sSql &= ",tb1.U_60 as tb1_U_60"
        sSql &= ",tb1.U_61 as tb1_U_61"
        sSql &= ",tb1.U_71 as tb1_U_71"
        sSql &= ",tb1.U_72 as tb1_U_72"
        sSql &= ",tb1.U_28 as tb1_U_28"
        sSql &= ",tb1.U_33 as tb1_U_33"
        sSql &= ",tb1.U_38 as tb1_U_38"
        sSql &= ",tb1.U_51 as tb1_U_51"
        sSql &= ",tb1.U_66 as tb1_U_66"
        sSql &= ",tb1.U_21 as tb1_U_21"
        sSql &= ",tb1.U_43 as tb1_U_43"
        sSql &= ",tb1.U_44 as tb1_U_44"
        sSql &= ",tb1.U_45 as tb1_U_45"
        sSql &= ",tb1.U_46 as tb1_U_46"
        sSql &= ",tb1.U_1 as tb1_U_1"
        sSql &= ",tb1.U_2 as tb1_U_2"
        sSql &= ",tb1.U_3 as tb1_U_3"
        sSql &= ",tb1.U_4 as tb1_U_4"
        sSql &= ",tb1.U_5 as tb1_U_5"
        sSql &= ",tb1.U_901 as tb1_U_901"
        sSql &= ",tb1.U_902 as tb1_U_902"
        sSql &= ",tb1.U_903 as tb1_U_903"
        sSql &= ",tb1.U_73 as tb1_U_73"
        sSql &= ",tb1.U_74 as tb1_U_74"
        sSql &= ",tb1.U_75 as tb1_U_75"
        sSql &= ",tb1.U_81 as tb1_U_81"
        sSql &= ",tb1.U_82 as tb1_U_82"
        sSql &= ",tb1.U_83 as tb1_U_83"
        sSql &= ",tb1.U_84 as tb1_U_84"
        sSql &= ",tb1.U_85 as tb1_U_85"
        sSql &= ",tb1.U_900 as tb1_U_900"
        sSql &= ",tb1.U_91 as tb1_U_91"
        sSql &= ",tb1.U_92 as tb1_U_92"
        sSql &= ",tb1.U_93 as tb1_U_93"
        sSql &= ",tb1.U_94 as tb1_U_94"
        sSql &= ",tb1.U_95 as tb1_U_95"
        sSql &= ",tb1.U_96 as tb1_U_96"
        sSql &= ",tb1.U_111 as tb1_U_111"
        sSql &= ",tb1.UPDCHK as tb1_UPDCHK"

        sSql &= " from 別表U as tb1"

        ' gﾈﾝｹﾞﾂ is a Date, so & turns it into text using the current culture's default date
        ' format before it is quoted and compared with TUKI. Sql_Update_Set_01 and the delete in
        ' 戻るボタン_Click build the same text in the same way.
        sSql &= "  where  '" & gﾈﾝｹﾞﾂ & "' = tb1.TUKI "
        sSql &= " and   " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " = tb1.TCD "
        ' The DIV filter uses gdiv, so the same TUKI, TCD and HCD with a different DIV is a
        ' separate row.
        sSql &= " and   " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "= tb1.HCD And tb1.DIV = " & gdiv

        sSql &= ";"

        Sql_Select_Set = sSql

    End Function
    ''' <summary>
    ''' Copies the reader's current row into the controls and records its UPDCHK value; Rd must
    ''' already be positioned on a row by Read. Amount columns become comma-grouped whole numbers,
    ''' and NULL amounts show as "0" so they pass Gamen_Check unchanged. NULL text columns show as
    ''' empty.
    ''' </summary>
    Private Function Gamen_Set(ByVal Rd As OdbcDataReader) As Boolean

        ' U_900 gets the month two months before gﾈﾝｹﾞﾂ. DateAdd moves back two months, and
        ' characters 5 and 6 of the result's default text are taken, which under a yyyy/MM/dd
        ' format are the month digits. A June month gives "04", and a January month gives "11".
        U_900.Text = DateAdd("M", -2, gﾈﾝｹﾞﾂ).ToString.Substring(5, 2)
        ' The format "###,###,###,##0" groups thousands and prints no decimals, rounding any
        ' fraction: 1234567 shows as "1,234,567" and 0 as "0".
        U_1.Text = IIf(Not IsDBNull(Rd("tb1_U_1")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_1")), "0")
        U_2.Text = IIf(Not IsDBNull(Rd("tb1_U_2")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_2")), "0")
        U_3.Text = IIf(Not IsDBNull(Rd("tb1_U_3")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_3")), "0")
        U_4.Text = IIf(Not IsDBNull(Rd("tb1_U_4")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_4")), "0")
        U_5.Text = IIf(Not IsDBNull(Rd("tb1_U_5")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_5")), "0")
        U_21.Text = IIf(Not IsDBNull(Rd("tb1_U_21")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_21")), "0")
        U_26.Text = IIf(Not IsDBNull(Rd("tb1_U_26")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_26")), "0")
        U_27.Text = IIf(Not IsDBNull(Rd("tb1_U_27")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_27")), "0")
        U_28.Text = IIf(Not IsDBNull(Rd("tb1_U_28")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_28")), "0")
        U_29.Text = IIf(Not IsDBNull(Rd("tb1_U_29")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_29")), "0")
        U_30.Text = IIf(Not IsDBNull(Rd("tb1_U_30")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_30")), "0")
        U_31.Text = IIf(Not IsDBNull(Rd("tb1_U_31")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_31")), "0")
        U_32.Text = IIf(Not IsDBNull(Rd("tb1_U_32")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_32")), "0")
        U_33.Text = IIf(Not IsDBNull(Rd("tb1_U_33")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_33")), "0")
        U_34.Text = IIf(Not IsDBNull(Rd("tb1_U_34")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_34")), "0")
        U_35.Text = IIf(Not IsDBNull(Rd("tb1_U_35")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_35")), "0")
        U_36.Text = IIf(Not IsDBNull(Rd("tb1_U_36")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_36")), "0")
        U_37.Text = IIf(Not IsDBNull(Rd("tb1_U_37")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_37")), "0")
        U_38.Text = IIf(Not IsDBNull(Rd("tb1_U_38")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_38")), "0")
        U_39.Text = IIf(Not IsDBNull(Rd("tb1_U_39")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_39")), "0")
        U_40.Text = IIf(Not IsDBNull(Rd("tb1_U_40")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_40")), "0")
        U_41.Text = IIf(Not IsDBNull(Rd("tb1_U_41")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_41")), "0")
        U_42.Text = IIf(Not IsDBNull(Rd("tb1_U_42")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_42")), "0")
        U_43.Text = IIf(Not IsDBNull(Rd("tb1_U_43")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_43")), "0")
        U_44.Text = IIf(Not IsDBNull(Rd("tb1_U_44")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_44")), "0")
        U_45.Text = IIf(Not IsDBNull(Rd("tb1_U_45")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_45")), "0")
        U_81.Text = IIf(Not IsDBNull(Rd("tb1_U_81")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_81")), "0")
        U_82.Text = IIf(Not IsDBNull(Rd("tb1_U_82")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_82")), "0")
        U_83.Text = IIf(Not IsDBNull(Rd("tb1_U_83")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_83")), "0")
        U_84.Text = IIf(Not IsDBNull(Rd("tb1_U_84")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_84")), "0")
        U_85.Text = IIf(Not IsDBNull(Rd("tb1_U_85")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_85")), "0")
        U_46.Text = IIf(Not IsDBNull(Rd("tb1_U_46")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_46")), "0")
        U_47.Text = IIf(Not IsDBNull(Rd("tb1_U_47")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_47")), "0")
        U_48.Text = IIf(Not IsDBNull(Rd("tb1_U_48")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_48")), "0")
        U_49.Text = IIf(Not IsDBNull(Rd("tb1_U_49")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_49")), "0")
        U_50.Text = IIf(Not IsDBNull(Rd("tb1_U_50")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_50")), "0")
        U_51.Text = IIf(Not IsDBNull(Rd("tb1_U_51")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_51")), "0")
        U_55.Text = IIf(Not IsDBNull(Rd("tb1_U_55")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_55")), "0")
        U_56.Text = IIf(Not IsDBNull(Rd("tb1_U_56")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_56")), "0")
        U_60.Text = IIf(Not IsDBNull(Rd("tb1_U_60")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_60")), "0")
        U_61.Text = IIf(Not IsDBNull(Rd("tb1_U_61")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_61")), "0")
        U_66.Text = IIf(Not IsDBNull(Rd("tb1_U_66")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_66")), "0")
        U_96.Text = IIf(Not IsDBNull(Rd("tb1_U_96")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_96")), "0")
        U_111.Text = IIf(Not IsDBNull(Rd("tb1_U_111")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_111")), "0")
        U_71.Text = IIf(Not IsDBNull(Rd("tb1_U_71")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_71")), "0")
        U_72.Text = IIf(Not IsDBNull(Rd("tb1_U_72")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_72")), "0")
        U_73.Text = IIf(Not IsDBNull(Rd("tb1_U_73")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_73")), "0")
        U_74.Text = IIf(Not IsDBNull(Rd("tb1_U_74")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_74")), "0")
        U_75.Text = IIf(Not IsDBNull(Rd("tb1_U_75")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_75")), "0")
        U_91.Text = IIf(Not IsDBNull(Rd("tb1_U_91")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_91")), "0")
        U_92.Text = IIf(Not IsDBNull(Rd("tb1_U_92")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_92")), "0")
        U_93.Text = IIf(Not IsDBNull(Rd("tb1_U_93")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_93")), "0")
        U_94.Text = IIf(Not IsDBNull(Rd("tb1_U_94")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_94")), "0")
        U_95.Text = IIf(Not IsDBNull(Rd("tb1_U_95")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_95")), "0")
        ' The three text columns are copied as stored, with no number formatting.
        U_901.Text = IIf(Not IsDBNull(Rd("tb1_U_901")), Rd("tb1_U_901"), "")
        U_902.Text = IIf(Not IsDBNull(Rd("tb1_U_902")), Rd("tb1_U_902"), "")
        U_903.Text = IIf(Not IsDBNull(Rd("tb1_U_903")), Rd("tb1_U_903"), "")

        ﾈﾝﾄﾞ.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度"
        年月.Text = "  " & cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度 : " & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & gﾈﾝｹﾞﾂ.ToString("M月") & " (" & Val(U_900.Text) & "月支給決定分)"

        ' Index 0 is cleared because no write is pending. Index 1 takes the stored UPDCHK, the
        ' value Sql_Update_Set_01 must find for the update to succeed. Saving the array to Session
        ' keeps both for the next postback.
        gupdchk(0) = ""
        gupdchk(1) = Rd("tb1_UPDCHK")
        Session("UpdChk") = gupdchk

        Return True

    End Function

    ''' <summary>
    ''' Normalises and validates every input amount in a fixed order, then shortens the three text
    ''' fields. Each amount is converted from full-width to half-width characters and tested with
    ''' the class's IsNumeric. It is then either reformatted as a comma-grouped whole number or
    ''' replaced by "0". All fields are processed even after a failure, and only the first failing
    ''' field in this order gets focus. Returns False after queuing a single alert when any field
    ''' failed.
    ''' </summary>
    Private Function Gamen_Check() As Boolean
        ' Holds the first failing text box, so focus lands on the earliest error in check order,
        ' not the last.
        Dim errposition As TextBox = Nothing  'エラー個所退避処理用

        Dim errflg As Boolean = False

        ' StrConv with Narrow turns full-width digits, commas and signs into half-width ones, so
        ' "１２３４" becomes "1234" before the numeric test.
        U_1.Text = StrConv(U_1.Text, VbStrConv.Narrow, 0)
        If IsNumeric(U_1.Text) = False Then
            ' A rejected value is overwritten with 0, so after the alert the field shows "0" and
            ' the original input is no longer on the screen.
            U_1.Text = 0
            ' Only the first failure is recorded; later failing fields are still reset to 0 but do
            ' not take focus.
            If errflg = False Then
                errflg = True
                errposition = U_1
            End If
        Else
            ' Reformatting makes the shown text the value that will be saved: "1234.6" becomes
            ' "1,235", and Sql_Update_Set_01 later parses that text back to 1235.
            U_1.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_1.Text))
        End If

        U_2.Text = StrConv(U_2.Text, VbStrConv.Narrow, 0)
        If IsNumeric(U_2.Text) = False Then
            U_2.Text = 0
            If errflg = False Then
                errflg = True
                errposition = U_2
            End If
        Else
            U_2.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_2.Text))
        End If

        U_3.Text = StrConv(U_3.Text, VbStrConv.Narrow, 0)
        If IsNumeric(U_3.Text) = False Then
            U_3.Text = 0
            If errflg = False Then
                errflg = True
                errposition = U_3
            End If
        Else
            U_3.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_3.Text))
        End If

        U_4.Text = StrConv(U_4.Text, VbStrConv.Narrow, 0)
        If IsNumeric(U_4.Text) = False Then
            U_4.Text = 0
            If errflg = False Then
                errflg = True
                errposition = U_4
            End If
        Else
            U_4.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_4.Text))
        End If

        U_5.Text = StrConv(U_5.Text, VbStrConv.Narrow, 0)
        If IsNumeric(U_5.Text) = False Then
            U_5.Text = 0
            If errflg = False Then
                errflg = True
                errposition = U_5
            End If
        Else
            U_5.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_5.Text))
        End If

        U_21.Text = StrConv(U_21.Text, VbStrConv.Narrow, 0)
        If IsNumeric(U_21.Text) = False Then
            U_21.Text = 0
            If errflg = False Then
                errflg = True
                errposition = U_21
            End If
        Else
            U_21.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_21.Text))
        End If

        U_26.Text = StrConv(U_26.Text, VbStrConv.Narrow, 0)
        If IsNumeric(U_26.Text) = False Then
            U_26.Text = 0
            If errflg = False Then
                errflg = True
                errposition = U_26
            End If
        Else
            U_26.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_26.Text))
        End If

        U_27.Text = StrConv(U_27.Text, VbStrConv.Narrow, 0)
        If IsNumeric(U_27.Text) = False Then
            U_27.Text = 0
            If errflg = False Then
                errflg = True
                errposition = U_27
            End If
        Else
            U_27.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_27.Text))
        End If

        U_28.Text = StrConv(U_28.Text, VbStrConv.Narrow, 0)
        If IsNumeric(U_28.Text) = False Then
            U_28.Text = 0
            If errflg = False Then
                errflg = True
                errposition = U_28
            End If
        Else
            U_28.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_28.Text))
        End If

        U_29.Text = StrConv(U_29.Text, VbStrConv.Narrow, 0)
        If IsNumeric(U_29.Text) = False Then
            U_29.Text = 0
            If errflg = False Then
                errflg = True
                errposition = U_29
            End If
        Else
            U_29.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_29.Text))
        End If

        U_30.Text = StrConv(U_30.Text, VbStrConv.Narrow, 0)
        If IsNumeric(U_30.Text) = False Then
            U_30.Text = 0
            If errflg = False Then
                errflg = True
                errposition = U_30
            End If
        Else
            U_30.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_30.Text))
        End If

        U_31.Text = StrConv(U_31.Text, VbStrConv.Narrow, 0)
        If IsNumeric(U_31.Text) = False Then
            U_31.Text = 0
            If errflg = False Then
                errflg = True
                errposition = U_31
            End If
        Else
            U_31.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_31.Text))
        End If

        U_32.Text = StrConv(U_32.Text, VbStrConv.Narrow, 0)
        If IsNumeric(U_32.Text) = False Then
            U_32.Text = 0
            If errflg = False Then
                errflg = True
                errposition = U_32
            End If
        Else
            U_32.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_32.Text))
        End If

        U_33.Text = StrConv(U_33.Text, VbStrConv.Narrow, 0)
        If IsNumeric(U_33.Text) = False Then
            U_33.Text = 0
            If errflg = False Then
                errflg = True
                errposition = U_33
            End If
        Else
            U_33.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_33.Text))
        End If

        U_34.Text = StrConv(U_34.Text, VbStrConv.Narrow, 0)
        If IsNumeric(U_34.Text) = False Then
            U_34.Text = 0
            If errflg = False Then
                errflg = True
                errposition = U_34
            End If
        Else
            U_34.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_34.Text))
        End If

        U_35.Text = StrConv(U_35.Text, VbStrConv.Narrow, 0)
        If IsNumeric(U_35.Text) = False Then
            U_35.Text = 0
            If errflg = False Then
                errflg = True
                errposition = U_35
            End If
        Else
            U_35.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_35.Text))
        End If

        U_36.Text = StrConv(U_36.Text, VbStrConv.Narrow, 0)
        If IsNumeric(U_36.Text) = False Then
            U_36.Text = 0
            If errflg = False Then
                errflg = True
                errposition = U_36
            End If
        Else
            U_36.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_36.Text))
        End If

        U_37.Text = StrConv(U_37.Text, VbStrConv.Narrow, 0)
        If IsNumeric(U_37.Text) = False Then
            U_37.Text = 0
            If errflg = False Then
                errflg = True
                errposition = U_37
            End If
        Else
            U_37.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_37.Text))
        End If

        U_38.Text = StrConv(U_38.Text, VbStrConv.Narrow, 0)
        If IsNumeric(U_38.Text) = False Then
            U_38.Text = 0
            If errflg = False Then
                errflg = True
                errposition = U_38
            End If
        Else
            U_38.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_38.Text))
        End If

        U_39.Text = StrConv(U_39.Text, VbStrConv.Narrow, 0)
        If IsNumeric(U_39.Text) = False Then
            U_39.Text = 0
            If errflg = False Then
                errflg = True
                errposition = U_39
            End If
        Else
            U_39.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_39.Text))
        End If

        U_40.Text = StrConv(U_40.Text, VbStrConv.Narrow, 0)
        If IsNumeric(U_40.Text) = False Then
            U_40.Text = 0
            If errflg = False Then
                errflg = True
                errposition = U_40
            End If
        Else
            U_40.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_40.Text))
        End If

        U_41.Text = StrConv(U_41.Text, VbStrConv.Narrow, 0)
        If IsNumeric(U_41.Text) = False Then
            U_41.Text = 0
            If errflg = False Then
                errflg = True
                errposition = U_41
            End If
        Else
            U_41.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_41.Text))
        End If

        U_42.Text = StrConv(U_42.Text, VbStrConv.Narrow, 0)
        If IsNumeric(U_42.Text) = False Then
            U_42.Text = 0
            If errflg = False Then
                errflg = True
                errposition = U_42
            End If
        Else
            U_42.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_42.Text))
        End If

        U_43.Text = StrConv(U_43.Text, VbStrConv.Narrow, 0)
        If IsNumeric(U_43.Text) = False Then
            U_43.Text = 0
            If errflg = False Then
                errflg = True
                errposition = U_43
            End If
        Else
            U_43.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_43.Text))
        End If

        U_44.Text = StrConv(U_44.Text, VbStrConv.Narrow, 0)
        If IsNumeric(U_44.Text) = False Then
            U_44.Text = 0
            If errflg = False Then
                errflg = True
                errposition = U_44
            End If
        Else
            U_44.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_44.Text))
        End If

        U_45.Text = StrConv(U_45.Text, VbStrConv.Narrow, 0)
        If IsNumeric(U_45.Text) = False Then
            U_45.Text = 0
            If errflg = False Then
                errflg = True
                errposition = U_45
            End If
        Else
            U_45.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_45.Text))
        End If

        ' U_81 to U_85 are checked between U_45 and U_46, as in the Page_Load setup, and this
        ' order also decides which failing field gets focus.
        U_81.Text = StrConv(U_81.Text, VbStrConv.Narrow, 0)
        If IsNumeric(U_81.Text) = False Then
            U_81.Text = 0
            If errflg = False Then
                errflg = True
                errposition = U_81
            End If
        Else
            U_81.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_81.Text))
        End If

        U_82.Text = StrConv(U_82.Text, VbStrConv.Narrow, 0)
        If IsNumeric(U_82.Text) = False Then
            U_82.Text = 0
            If errflg = False Then
                errflg = True
                errposition = U_82
            End If
        Else
            U_82.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_82.Text))
        End If

        U_83.Text = StrConv(U_83.Text, VbStrConv.Narrow, 0)
        If IsNumeric(U_83.Text) = False Then
            U_83.Text = 0
            If errflg = False Then
                errflg = True
                errposition = U_83
            End If
        Else
            U_83.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_83.Text))
        End If

        U_84.Text = StrConv(U_84.Text, VbStrConv.Narrow, 0)
        If IsNumeric(U_84.Text) = False Then
            U_84.Text = 0
            If errflg = False Then
                errflg = True
                errposition = U_84
            End If
        Else
            U_84.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_84.Text))
        End If

        U_85.Text = StrConv(U_85.Text, VbStrConv.Narrow, 0)
        If IsNumeric(U_85.Text) = False Then
            U_85.Text = 0
            If errflg = False Then
                errflg = True
                errposition = U_85
            End If
        Else
            U_85.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_85.Text))
        End If

        U_46.Text = StrConv(U_46.Text, VbStrConv.Narrow, 0)
        If IsNumeric(U_46.Text) = False Then
            U_46.Text = 0
            If errflg = False Then
                errflg = True
                errposition = U_46
            End If
        Else
            U_46.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_46.Text))
        End If

        U_47.Text = StrConv(U_47.Text, VbStrConv.Narrow, 0)
        If IsNumeric(U_47.Text) = False Then
            U_47.Text = 0
            If errflg = False Then
                errflg = True
                errposition = U_47
            End If
        Else
            U_47.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_47.Text))
        End If

        U_48.Text = StrConv(U_48.Text, VbStrConv.Narrow, 0)
        If IsNumeric(U_48.Text) = False Then
            U_48.Text = 0
            If errflg = False Then
                errflg = True
                errposition = U_48
            End If
        Else
            U_48.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_48.Text))
        End If

        U_49.Text = StrConv(U_49.Text, VbStrConv.Narrow, 0)
        If IsNumeric(U_49.Text) = False Then
            U_49.Text = 0
            If errflg = False Then
                errflg = True
                errposition = U_49
            End If
        Else
            U_49.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_49.Text))
        End If

        U_50.Text = StrConv(U_50.Text, VbStrConv.Narrow, 0)
        If IsNumeric(U_50.Text) = False Then
            U_50.Text = 0
            If errflg = False Then
                errflg = True
                errposition = U_50
            End If
        Else
            U_50.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_50.Text))
        End If

        U_51.Text = StrConv(U_51.Text, VbStrConv.Narrow, 0)
        If IsNumeric(U_51.Text) = False Then
            U_51.Text = 0
            If errflg = False Then
                errflg = True
                errposition = U_51
            End If
        Else
            U_51.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_51.Text))
        End If

        U_55.Text = StrConv(U_55.Text, VbStrConv.Narrow, 0)
        If IsNumeric(U_55.Text) = False Then
            U_55.Text = 0
            If errflg = False Then
                errflg = True
                errposition = U_55
            End If
        Else
            U_55.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_55.Text))
        End If

        U_56.Text = StrConv(U_56.Text, VbStrConv.Narrow, 0)
        If IsNumeric(U_56.Text) = False Then
            U_56.Text = 0
            If errflg = False Then
                errflg = True
                errposition = U_56
            End If
        Else
            U_56.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_56.Text))
        End If

        U_60.Text = StrConv(U_60.Text, VbStrConv.Narrow, 0)
        If IsNumeric(U_60.Text) = False Then
            U_60.Text = 0
            If errflg = False Then
                errflg = True
                errposition = U_60
            End If
        Else
            U_60.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_60.Text))
        End If

        U_61.Text = StrConv(U_61.Text, VbStrConv.Narrow, 0)
        If IsNumeric(U_61.Text) = False Then
            U_61.Text = 0
            If errflg = False Then
                errflg = True
                errposition = U_61
            End If
        Else
            U_61.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_61.Text))
        End If

        U_66.Text = StrConv(U_66.Text, VbStrConv.Narrow, 0)
        If IsNumeric(U_66.Text) = False Then
            U_66.Text = 0
            If errflg = False Then
                errflg = True
                errposition = U_66
            End If
        Else
            U_66.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_66.Text))
        End If

        U_96.Text = StrConv(U_96.Text, VbStrConv.Narrow, 0)
        If IsNumeric(U_96.Text) = False Then
            U_96.Text = 0
            If errflg = False Then
                errflg = True
                errposition = U_96
            End If
        Else
            U_96.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_96.Text))
        End If

        U_111.Text = StrConv(U_111.Text, VbStrConv.Narrow, 0)
        If IsNumeric(U_111.Text) = False Then
            U_111.Text = 0
            If errflg = False Then
                errflg = True
                errposition = U_111
            End If
        Else
            U_111.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_111.Text))
        End If

        U_71.Text = StrConv(U_71.Text, VbStrConv.Narrow, 0)
        If IsNumeric(U_71.Text) = False Then
            U_71.Text = 0
            If errflg = False Then
                errflg = True
                errposition = U_71
            End If
        Else
            U_71.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_71.Text))
        End If

        U_72.Text = StrConv(U_72.Text, VbStrConv.Narrow, 0)
        If IsNumeric(U_72.Text) = False Then
            U_72.Text = 0
            If errflg = False Then
                errflg = True
                errposition = U_72
            End If
        Else
            U_72.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_72.Text))
        End If

        U_73.Text = StrConv(U_73.Text, VbStrConv.Narrow, 0)
        If IsNumeric(U_73.Text) = False Then
            U_73.Text = 0
            If errflg = False Then
                errflg = True
                errposition = U_73
            End If
        Else
            U_73.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_73.Text))
        End If

        U_74.Text = StrConv(U_74.Text, VbStrConv.Narrow, 0)
        If IsNumeric(U_74.Text) = False Then
            U_74.Text = 0
            If errflg = False Then
                errflg = True
                errposition = U_74
            End If
        Else
            U_74.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_74.Text))
        End If

        U_75.Text = StrConv(U_75.Text, VbStrConv.Narrow, 0)
        If IsNumeric(U_75.Text) = False Then
            U_75.Text = 0
            If errflg = False Then
                errflg = True
                errposition = U_75
            End If
        Else
            U_75.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_75.Text))
        End If

        ' The free-text fields are not validated; each one is passed with its own MaxLength to
        ' ClsCommon.StrCut, and the result replaces the text before saving.
        U_901.Text = cm.StrCut(U_901.Text, U_901.MaxLength)
        U_902.Text = cm.StrCut(U_902.Text, U_902.MaxLength)
        U_903.Text = cm.StrCut(U_903.Text, U_903.MaxLength)

        'エラーが複数存在する場合、メッセージは１つで項目については１番上の項目にカーソルをセット
        If errflg = True Then
            ' Only one alert is queued however many fields failed. JMsgBox uses a fixed script
            ' key, so only one alert can be registered per request anyway.
            Call JMsgBox("データチェック", "入力内容を確認して下さい。")
            ' errposition is set whenever errflg is True, because both are assigned together at
            ' the first failure.
            errposition.Focus()

            Gamen_Check = False
        Else
            Gamen_Check = True
        End If

    End Function

    ''' <summary>
    ''' Builds the UPDATE for the same key as Sql_Select_Set, plus the UPDCHK guard. Each amount is
    ''' Decimal.Parse of the control text, written with ToString and no grouping, so "1,234" is
    ''' stored as 1234. This relies on Gamen_Check having just normalised the input fields, and on
    ''' Gamen_Set's text for U_900 and U_91 to U_95.
    ''' </summary>
    Private Function Sql_Update_Set_01() As String     'SQLパラメーター
        Dim sSql As String = ""                         'sql

        sSql = "UPDATE 別表U SET "
        ' The two-digit month text parses as a plain number, so "04" is stored as 4.
        sSql &= " U_900 =  " & Decimal.Parse(U_900.Text).ToString
        sSql &= ",U_1 =  " & Decimal.Parse(U_1.Text).ToString
        sSql &= ",U_2 =  " & Decimal.Parse(U_2.Text).ToString
        sSql &= ",U_3 =  " & Decimal.Parse(U_3.Text).ToString
        sSql &= ",U_4 =  " & Decimal.Parse(U_4.Text).ToString
        sSql &= ",U_5 =  " & Decimal.Parse(U_5.Text).ToString
        sSql &= ",U_21 =  " & Decimal.Parse(U_21.Text).ToString
        sSql &= ",U_26 =  " & Decimal.Parse(U_26.Text).ToString
        sSql &= ",U_27 =  " & Decimal.Parse(U_27.Text).ToString
        sSql &= ",U_28 =  " & Decimal.Parse(U_28.Text).ToString
        sSql &= ",U_29 =  " & Decimal.Parse(U_29.Text).ToString
        sSql &= ",U_30 =  " & Decimal.Parse(U_30.Text).ToString
        sSql &= ",U_31 =  " & Decimal.Parse(U_31.Text).ToString
        sSql &= ",U_32 =  " & Decimal.Parse(U_32.Text).ToString
        sSql &= ",U_33 =  " & Decimal.Parse(U_33.Text).ToString
        sSql &= ",U_34 =  " & Decimal.Parse(U_34.Text).ToString
        sSql &= ",U_35 =  " & Decimal.Parse(U_35.Text).ToString
        sSql &= ",U_36 =  " & Decimal.Parse(U_36.Text).ToString
        sSql &= ",U_37 =  " & Decimal.Parse(U_37.Text).ToString
        sSql &= ",U_38 =  " & Decimal.Parse(U_38.Text).ToString
        sSql &= ",U_39 =  " & Decimal.Parse(U_39.Text).ToString
        sSql &= ",U_40 =  " & Decimal.Parse(U_40.Text).ToString
        sSql &= ",U_41 =  " & Decimal.Parse(U_41.Text).ToString
        sSql &= ",U_42 =  " & Decimal.Parse(U_42.Text).ToString
        sSql &= ",U_43 =  " & Decimal.Parse(U_43.Text).ToString
        sSql &= ",U_44 =  " & Decimal.Parse(U_44.Text).ToString
        sSql &= ",U_45 =  " & Decimal.Parse(U_45.Text).ToString
        sSql &= ",U_81 =  " & Decimal.Parse(U_81.Text).ToString
        sSql &= ",U_82 =  " & Decimal.Parse(U_82.Text).ToString
        sSql &= ",U_83 =  " & Decimal.Parse(U_83.Text).ToString
        sSql &= ",U_84 =  " & Decimal.Parse(U_84.Text).ToString
        sSql &= ",U_85 =  " & Decimal.Parse(U_85.Text).ToString
        sSql &= ",U_46 =  " & Decimal.Parse(U_46.Text).ToString
        sSql &= ",U_47 =  " & Decimal.Parse(U_47.Text).ToString
        sSql &= ",U_48 =  " & Decimal.Parse(U_48.Text).ToString
        sSql &= ",U_49 =  " & Decimal.Parse(U_49.Text).ToString
        sSql &= ",U_50 =  " & Decimal.Parse(U_50.Text).ToString
        sSql &= ",U_51 =  " & Decimal.Parse(U_51.Text).ToString
        sSql &= ",U_55 =  " & Decimal.Parse(U_55.Text).ToString
        sSql &= ",U_56 =  " & Decimal.Parse(U_56.Text).ToString
        sSql &= ",U_60 =  " & Decimal.Parse(U_60.Text).ToString
        sSql &= ",U_61 =  " & Decimal.Parse(U_61.Text).ToString
        sSql &= ",U_66 =  " & Decimal.Parse(U_66.Text).ToString
        sSql &= ",U_96 =  " & Decimal.Parse(U_96.Text).ToString
        sSql &= ",U_111 =  " & Decimal.Parse(U_111.Text).ToString
        sSql &= ",U_71 =  " & Decimal.Parse(U_71.Text).ToString
        sSql &= ",U_72 =  " & Decimal.Parse(U_72.Text).ToString
        sSql &= ",U_73 =  " & Decimal.Parse(U_73.Text).ToString
        sSql &= ",U_74 =  " & Decimal.Parse(U_74.Text).ToString
        sSql &= ",U_75 =  " & Decimal.Parse(U_75.Text).ToString
        sSql &= ",U_91 =  " & Decimal.Parse(U_91.Text).ToString
        sSql &= ",U_92 =  " & Decimal.Parse(U_92.Text).ToString
        sSql &= ",U_93 =  " & Decimal.Parse(U_93.Text).ToString
        sSql &= ",U_94 =  " & Decimal.Parse(U_94.Text).ToString
        sSql &= ",U_95 =  " & Decimal.Parse(U_95.Text).ToString
        ' Text fields are quoted after passing through ClsCommon.SanitizeSQL, unlike the amounts,
        ' which are inserted as parsed numbers.
        sSql &= ",U_901 = '" & cm.SanitizeSQL(U_901.Text) & "'"
        sSql &= ",U_902 = '" & cm.SanitizeSQL(U_902.Text) & "'"
        sSql &= ",U_903 = '" & cm.SanitizeSQL(U_903.Text) & "'"
        ' The SET writes the new stamp from gupdchk(0), while the WHERE below requires the old one
        ' from gupdchk(1); Data_Update must fill gupdchk(0) before this string is built.
        sSql &= ",UPDCHK = '" & gupdchk(0) & "'"

        sSql &= "  where  '" & gﾈﾝｹﾞﾂ & "' = TUKI "
        sSql &= " and   " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " = TCD "
        sSql &= " and   " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "= HCD And DIV = " & gdiv
        ' This condition is what makes a concurrent change visible: if another session rewrote
        ' UPDCHK, no row matches and Data_Update throws.
        sSql &= " AND UPDCHK = '" & gupdchk(1) & "'"

        sSql &= ";"

        Sql_Update_Set_01 = sSql

    End Function

    ''' <summary>
    ''' Saves the screen. Validation runs first, then a single transaction covers the UPDATE,
    ''' ClsKousing.別U更新02 and a reread, in that order, and it is committed only after all three
    ''' succeed.
    ''' </summary>
    Protected Sub 登録ボタン_Click(sender As Object, e As EventArgs) Handles 登録ボタン.Click
        Dim db As OdbcDbIf = New OdbcDbIf
        ' bakupdchk(8) declares nine elements, the same length as gupdchk, so the Array.Copy calls
        ' with a count of 9 copy the whole array each way.
        Dim bakupdchk(8) As String

        Dim lcl As String = System.Reflection.MethodInfo.GetCurrentMethod.Name

        '入力チェック
        If Gamen_Check() = False Then
            ' Nothing is written when validation fails; Gamen_Check has already queued the alert
            ' and set focus.
            Exit Sub
        End If

        ' The stamp array is backed up before any write, because Data_Update changes gupdchk(1)
        ' and Session even though a later step may still fail and roll the row back.
        Array.Copy(gupdchk, bakupdchk, 9)

        Try
            ' Connect and BeginTransaction sit inside Try, so a failure in either is logged and
            ' shown like any other error, and Finally still disconnects.
            db.Connect("kokuho")
            db.BeginTransaction()

            ' Data_Update throws on a stamp mismatch, so the next line is reached only when the
            ' row was updated inside the open transaction.
            Call Data_Update(db)

            '合計処理呼び出し
            Dim kou As New ClsKousing(db)
            ' ClsKousing is constructed with the same db object that holds the open transaction,
            ' and it receives the same year, month and code keys as this page.
            kou.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
            kou.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            kou.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            kou.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            kou.別U更新02()

            ' The row is reread on the same connection before the commit, so the controls and
            ' gupdchk(1) show the row as it stands after 別U更新02, including its current UPDCHK.
            Call Data_Set(db)
            ' After the commit, the confirm prompt is removed from 戻るボタン, and 戻るボタン_Click treats
            ' that empty OnClientClick as the sign that a registration succeeded on this page.
            db.CommitTransaction()
            戻るボタン.OnClientClick = ""
            Call JMsgBox("データ登録", "入力したデータを登録しました。")
            戻るボタン.Focus()
        Catch ex As Exception
            ' Restores the stamps from before the transaction, which match the row again after the
            ' rollback. It also clears the pending stamp, so a retry starts from the stored
            ' UPDCHK.
            Array.Copy(bakupdchk, gupdchk, 9)
            gupdchk(0) = String.Empty
            Session("UpdChk") = gupdchk
            ' Rolling back undoes the UPDATE and whatever was done through db after it in this
            ' transaction.
            db.RollbackTransaction()
            Dim ip As String = Web.HttpContext.Current.Request.UserHostAddress   ''ユーザーのIPアドレスを取得
            Dim br As String = Request.Browser.Browser & Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, ip, br, guserid, "別U画面02", lcl, ex.Source, ex.Message))
            Call JMsgBox(lcl, ex.Message)
        Finally
            ' The connection is closed on both paths; the rolled-back or committed transaction is
            ' already finished at this point.
            db.Disconnect()
        End Try

    End Sub

    ''' <summary>
    ''' Leaves the screen. It builds an access-log text from gikbn1, takes one of two paths
    ''' depending on whether a registration succeeded on this page, and finally redirects to gmenu
    ''' or to TGMENU.aspx.
    ''' </summary>
    Protected Sub 戻るボタン_Click(sender As Object, e As EventArgs) Handles 戻るボタン.Click

        Dim LogStr As String = "入力処理"
        Dim WDIV As Integer = 0
        Dim pTable As String = ""

        LogStr += "　別表Ｕ表"
        pTable = "FLG04"

        ' gikbn1 values 0 to 5 add a label and pick WDIV 20 to 25, so 3 gives WDIV 23. Any other
        ' value leaves WDIV at 0 and adds no label.
        Select Case gikbn1
            Case 0
                LogStr += "（全体）"
                WDIV = 20
            Case 1
                LogStr += "（一般分）"
                WDIV = 21
            Case 2
                LogStr += "（70一般）"
                WDIV = 22
            Case 3
                LogStr += "（70現役）"
                WDIV = 23
            Case 4
                LogStr += "（未就学）"
                WDIV = 24
            Case 5
                LogStr += "（前高齢）"
                WDIV = 25
        End Select

        ' OnClientClick is kept in view state, so the empty value set by 登録ボタン_Click on an earlier
        ' postback is still seen here.
        If 戻るボタン.OnClientClick = "" Then
            ' Path after a successful registration: TanClass.TTS画 is called with the key values
            ' and a final 0, then the normal access log is written.
            Dim wCls As New TanClass()
            'テーブルのアクセス日付を現在の日付とする
            Call wCls.TTS画(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, 0)

            'アクセスログ
            Call cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報", LogStr, "")

        Else
            ' Path without a registration on this page: the client-side confirm was accepted, so
            ' the user chose to leave without saving.
            Dim db As OdbcDbIf = New OdbcDbIf
            ' The delete matches TUKI, TCD and HCD like the SELECT, but with DIV fixed at 0 and 区分
            ' equal to gikbn1.
            Dim sSql As String = "Delete From 別表U Where TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = 0 And 区分 = " & gikbn1 & ";"

            ' The row is deleted only when ClsCommon.Refer2 on 東単有無表 returns 0 for the FLG04
            ' column of the row whose DIV is WDIV; any other result keeps the row.
            If cm.Refer2("東単有無表", pTable, "TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & WDIV, "") = 0 Then
                Try
                    db.Connect("kokuho")
                    ' The number of deleted rows is ignored; deleting nothing is not treated as an
                    ' error.
                    db.ExecuteSql5(sSql, -1)                         'DB更新処理
                Finally
                    ' Finally disconnects and disposes even when the delete throws. There is no
                    ' Catch, so such an error leaves the handler before the log and the redirect.
                    db.Disconnect()
                    db.Dispose()
                End Try
            End If

            'アクセスログ
            Call cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報", LogStr & "（キャンセル）", "")

        End If

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ''メニュー画面へ
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''
        If gmenu = "" Then
            ' Response.Redirect ends the response; Exit Sub additionally keeps the redirect to
            ' gmenu below from running when gmenu is empty.
            Response.Redirect("TGMENU.aspx")
            Exit Sub
        End If
        Response.Redirect(gmenu)

    End Sub

#Region "共通関数"
    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")

        Dim sScript As String
        Dim sStartupScriptKey As Integer
        Dim gRandomClass As New Random
        sStartupScriptKey = gRandomClass.Next(99999)
        sScript = "<script type='text/javascript'>" _
                & "window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')" _
                & "</script>"
        Me.ClientScript.RegisterStartupScript(Me.GetType, "Key" & sStartupScriptKey.ToString("00000"), sScript)

    End Sub

    ''' <summary>
    ''' Queues a JavaScript alert that shows pMsg1 and pMsg2 on two lines. The script is written
    ''' into the page when it renders, so the alert appears after the postback returns.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)

        ' Removing CR, LF and both quote characters keeps pMsg2 inside the single-quoted
        ' JavaScript literal; pMsg1 is inserted as given.
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")

        Dim sScript As String
        sScript = "<script type='text/javascript'>" _
                & "alert('" & pMsg1 & "\n" & pMsg2 & "'); " _
                & "</script>"
        ' With the fixed key "Mess1", only the first block registered in a request is kept, and a
        ' later JMsgBox call in the same request adds nothing.
        Me.ClientScript.RegisterClientScriptBlock(Me.GetType, "Mess1", sScript)

    End Sub

#End Region


End Class
End Namespace
