' Shows and edits one year's row of the 別表U年 table for the prefecture, insurer and year held in
' the session's Param structure. Page_Load copies those keys into page fields and restores the
' update-check stamps from the session. On the first request it fills the textboxes through
' Data_Set, Sql_Select_Set and Gamen_Set. The register button runs Gamen_Check, which normalises
' every amount and recomputes the totals U_91 to U_95, then in one transaction runs Data_Update,
' an UPDATE guarded by the UPDCHK stamp, and rereads the row with Data_Set(db). The back button
' either logs a saved exit or deletes the row on cancel when the matching 東単有無表 flag is zero, then
' redirects to the menu.
Imports System.Data.Odbc

Namespace KLTAN13
''' <summary>
''' A new instance is built for every request, so every field below is lost between postbacks unless
''' Page_Load reloads it from the session or the controls keep it in view state.
''' </summary>
Public Class 別U画面年01
    Inherits System.Web.UI.Page

    ' Used by Gamen_Check in place of the runtime IsNumeric. It accepts exactly the text that
    ' Decimal.Parse reads with the current culture, so every field that passes can be formatted.
    Private Shared Function IsNumeric(ByVal value As String) As Boolean
        Dim d As Decimal
        ' The one-argument Decimal.TryParse uses NumberStyles.Number, so a sign, a decimal point,
        ' group separators and surrounding spaces are accepted. For example "1,234" and " -5 "
        ' pass, while "" and "12円" fail, which makes a blank field count as invalid.
        Return Decimal.TryParse(value, d)
    End Function

    ''' <summary>
    ''' Login user id taken from the session; it is written into every error log line and every
    ''' Log_Put entry.
    ''' </summary>
    Dim guserid As String
    ''' <summary>
    ''' Prefecture number, concatenated unquoted into every WHERE clause and shown two-digit padded
    ''' in TCD, so 1 appears as "01".
    ''' </summary>
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' Insurer number, concatenated unquoted into the WHERE clauses and shown three-digit padded in
    ''' HCD, so 5 appears as "005".
    ''' </summary>
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' Year-month date; in the code shown it is used only in gchkkey and in the cancel log entry.
    ''' </summary>
    Dim gﾈﾝｹﾞﾂ As Date
    ''' <summary>
    ''' Fiscal-year date that keys the row. In SQL it is inserted as quoted text through VB's
    ''' implicit Date-to-String conversion, so the literal follows the server's current culture.
    ''' </summary>
    Dim gﾈﾝﾄﾞ As Date
    Dim gdiv As Integer
    Dim gmenu As String
    ''' <summary>
    ''' Category number that picks the title suffix and DIV value in the back button and fills the
    ''' 区分 condition of the cancel delete.
    ''' </summary>
    Dim gikbn1 As Integer
    Dim gikbn2 As Integer
    Dim gikbn3 As Integer
    Dim gskbn1 As String
    Dim gskbn2 As String
    Dim gskbn3 As String
    ''' <summary>
    ''' Composite key text, for example year 2023, year-month 2023-05, prefecture 13, insurer 5 and
    ''' gdiv 1 give "2023" &amp; "202305" &amp; "13" &amp; "005" &amp; "01" = "20232023051300501".
    ''' </summary>
    Dim gchkkey As String
    ''' <summary>
    ''' Update-check slots shared with Session("UpdChk"). Slot 1 holds the UPDCHK stamp last read
    ''' from or written to the row, and slot 0 holds the new stamp being written. Only these two
    ''' slots are read or written here, though nine are copied when saving and restoring.
    ''' </summary>
    Dim gupdchk() As String = {"", "", "", "", "", "", "", "", ""}
    ''' <summary>
    ''' Shared helper that provides the era-year text, master lookups, SQL escaping, string cutting
    ''' and log writing.
    ''' </summary>
    Private cm As New ClsCommon
    ''' <summary>
    ''' Session parameter structure. It stays Nothing until Page_Load finds Session("Param").
    ''' </summary>
    Private pm As ClsCommon.Param_Struct = Nothing

    ''******************************************************************************
    ''　機能：      ページロード
    ''******************************************************************************
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' セッションなし（ログインページへ）
        If Session("Param") Is Nothing Then
            ' Response.Redirect with one argument ends the response, so the field copies below do
            ' not run when the session is gone.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If
        '表示テキスト設定

        guserid = pm.guserid
        ' The keys are copied on every request, including postbacks, because the click handlers
        ' build their SQL from these fields.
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
        '更新キーの作成
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        ' Reloading the stamps on each postback lets the UPDATE's WHERE clause compare against the
        ' UPDCHK value that Gamen_Set or the last successful save stored.
        If Session("UpdChk") IsNot Nothing Then
            gupdchk = Session("UpdChk")
        End If

        ' The setup below runs only on the first request; on postbacks the control texts and
        ' OnClientClick come back from view state and posted data.
        If Not IsPostBack Then

            '初期表示
            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"
            ﾈﾝﾄﾞ.Visible = False
            ﾈﾝｹﾞﾂ.Visible = False

            ' The five total fields are never typed into; Gamen_Check overwrites them from the
            ' detail amounts on every save.
            U_91.ReadOnly = True
            U_92.ReadOnly = True
            U_93.ReadOnly = True
            U_94.ReadOnly = True
            U_95.ReadOnly = True


            ' Selecting the whole text on focus lets the user overwrite a formatted amount such as
            ' "1,234" in one step.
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

            ' The U_81 to U_85 group sits inside the total columns, each one added to the matching
            ' total from U_91 to U_95.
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


            ' The three free-text fields get the same select-on-focus behaviour as the amounts.
            U_901.Attributes.Add("onfocus", "this.select();")
            U_902.Attributes.Add("onfocus", "this.select();")
            U_903.Attributes.Add("onfocus", "this.select();")

            見出し.Text = "給付別表Ｕ表"

            年度.Text = "　" & cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度"
            ' TCD and HCD are filled before the master lookups because the lookup conditions are
            ' built from these texts.
            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            ' Refer reads the TNM column of the prefecture master for this TCD; the last argument
            ' is passed as an empty string.
            TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            ' The insurer name needs both TCD and HCD, because the insurer master is looked up by
            ' the pair.
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text & " And HCD = " & HCD.Text, "")

            'データセット
            Call Data_Set()


            ' Scans two levels of controls (the page's children and their children) for a visible,
            ' editable TextBox to give initial focus. Exit For ends only the inner loop, so the
            ' outer loop still goes through the remaining top-level controls.
            For Each ctl In Page.Controls

                For Each ctl2 In ctl.Controls

                    ' The type is compared by its full name, so subclasses of TextBox are not
                    ' matched.
                    If ctl2.GetType().ToString() = "System.Web.UI.WebControls.TextBox" _
                        AndAlso (ctl2.Visible = True And ctl2.ReadOnly = False) Then
                        ' Focus only marks the control; the page emits the focus script when it
                        ' renders.
                        ctl2.Focus()
                        Exit For
                    End If

                Next
            Next
        End If

    End Sub

    ''******************************************************************************
    ''　機能：       データセット
    ''******************************************************************************
    Private Function Data_Set() As Boolean
        ' Data_Set without an argument owns its connection: it opens it, reads one row and always
        ' closes it in Finally.
        Dim rd As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim db As New OdbcDbIf
        Dim rc As Boolean = False

        '画面項目に設定
        strSQL = Sql_Select_Set()

        Try
            ' "kokuho" names the connection that both Data_Set overloads, the update and the
            ' cancel delete use.
            db.Connect("kokuho")
            'SELECT実行
            rd = db.ExecuteSql2(strSQL, -1)

            ' When no row matches, the controls keep their markup defaults and the stamps are not
            ' refreshed, but the method still returns True.
            If rd.HasRows = True Then
                rd.Read()
                ' Only the first row is used; the WHERE clause matches one prefecture, insurer and
                ' year.
                Call Gamen_Set(rd)
            End If

            ' rc turns True only when the query and Gamen_Set both finished without an exception.
            rc = True
        Catch ex As Exception
            ' On failure the error is shown as a browser alert through JMsgBox and the method
            ' returns False instead of rethrowing.
            JMsgBox("Data_Set", ex.Message)
        Finally
            ' The connection is released whether or not the read succeeded.
            db.Disconnect()
            If rd IsNot Nothing Then
                rd.Dispose()
            End If
        End Try

        Return rc
    End Function

    ''******************************************************************************
    ''　機能：       データセット（トランザクション用）
    ''******************************************************************************
    Private Function Data_Set(ByVal db As OdbcDbIf) As Boolean
        ' The transaction overload runs on the caller's open connection and neither connects nor
        ' disconnects, so the read sees the caller's uncommitted update.
        Dim rd As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim rc As Boolean = False
        ' The running method's name is captured for the error log line.
        Dim sMsg As String = Reflection.MethodBase.GetCurrentMethod.Name

        '画面項目に設定
        strSQL = Sql_Select_Set()

        Try

            'SELECT実行
            rd = db.ExecuteSql2(strSQL, -1)

            ' The same no-row rule applies as in the other overload: the controls are left
            ' unchanged and the result is still True.
            If rd.HasRows = True Then
                rd.Read()
                Call Gamen_Set(rd)
            End If

            ' Reached only when the read and the screen fill both succeed.
            rc = True
        Catch ex As Exception
            ' ログ出力
            Dim userIp As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim userBrowser As String = Request.Browser.Browser & Request.Browser.Version
            ' The error is logged with client IP, browser, user, page and method, then rethrown so
            ' 登録ボタン_Click rolls back.
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, userIp, userBrowser, guserid, "別U画面年01", sMsg, ex.Source, ex.Message))
            Throw ex
        Finally
            ' Only the reader is disposed here; the connection belongs to the caller.
            If rd IsNot Nothing Then
                rd.Dispose()
            End If
        End Try

        ' Returns True only after a clean read; failures leave by the rethrow instead.
        Return rc
    End Function


    ''******************************************************************************
    ''　機能：       データ更新
    ''******************************************************************************
    Private Function Data_Update(ByVal db As OdbcDbIf) As Boolean

        ' Data_Update needs an open connection inside a transaction, since it neither commits nor
        ' rolls back itself.
        Dim strSQL As String = ""
        Dim Rc As Boolean = False
        ' The method name is taken for the error log entry.
        Dim sMsg As String = Reflection.MethodBase.GetCurrentMethod.Name

        '更新チェック用項目設定
        Dim dtNow As DateTime = DateTime.Now '現在日時を取得する
        ' The stamp is the 19-character date-time plus the millisecond count without padding. For
        ' example ms 7 gives "2024/01/02 03:04:057" (20 characters) and ms 123 gives "2024/01/02
        ' 03:04:05123", cut to "2024/01/02 03:04:051". The millisecond adds at least one digit, so
        ' Substring(0, 20) always has enough characters.
        gupdchk(0) = dtNow.ToString("yyyy/MM/dd HH:mm:ss") & dtNow.Millisecond
        ' The stamp is cut to a fixed 20 characters, the length written to UPDCHK.
        gupdchk(0) = gupdchk(0).Substring(0, 20)

        ' The UPDATE text takes the current control values, gupdchk(0) as the new stamp and
        ' gupdchk(1) as the stamp that must still be in the row.
        Try

            strSQL = Sql_Update_Set_01()
            ' A count of zero means no row matched the keys and the old UPDCHK together, so the
            ' row was changed or removed since it was read; throwing makes the caller roll back.
            If db.ExecuteSql5(strSQL, -1) = 0 Then
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            End If


            ' After a successful UPDATE the new stamp becomes the expected one, so a second save
            ' from this page matches the row it just wrote.
            gupdchk(1) = gupdchk(0)
            ' The stamps go back into the session so the next postback's Page_Load loads them.
            Session("UpdChk") = gupdchk
            ' Rc is set only after the UPDATE matched a row.
            Rc = True

        Catch ex As Exception
            ' ログ出力
            Dim userIp As String = System.Web.HttpContext.Current.Request.UserHostAddress
            ' The same log format as the other handlers is used, followed by a rethrow to the
            ' transaction owner.
            Dim userBrowser As String = Request.Browser.Browser & Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, userIp, userBrowser, guserid, "別U画面年01", sMsg, ex.Source, ex.Message))
            Throw ex
        End Try

        ' Returns True after a matched UPDATE; any failure leaves by the rethrow instead.
        Return Rc
    End Function


    ''******************************************************************************
    ''　機能：       SQL(SELECT) SET
    ''******************************************************************************
    Private Function Sql_Select_Set() As String
        'select
        Dim strSQL As String = ""
        ' Each column is given a "tb1_" alias, and Gamen_Set reads the row only through those
        ' aliases, so adding a column needs a matching alias here.
        strSQL = "select "
        strSQL += " tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        ' The select order does not matter, since Gamen_Set reads by alias and not by position.
        strSQL += ",tb1.U_26 as tb1_U_26"
        strSQL += ",tb1.U_27 as tb1_U_27"
        strSQL += ",tb1.U_29 as tb1_U_29"
        strSQL += ",tb1.U_30 as tb1_U_30"
        strSQL += ",tb1.U_31 as tb1_U_31"
        strSQL += ",tb1.U_32 as tb1_U_32"
        strSQL += ",tb1.U_34 as tb1_U_34"
        strSQL += ",tb1.U_35 as tb1_U_35"
        strSQL += ",tb1.U_36 as tb1_U_36"
        strSQL += ",tb1.U_37 as tb1_U_37"
        strSQL += ",tb1.U_39 as tb1_U_39"
        strSQL += ",tb1.U_40 as tb1_U_40"
        strSQL += ",tb1.U_41 as tb1_U_41"
        strSQL += ",tb1.U_42 as tb1_U_42"
        strSQL += ",tb1.U_47 as tb1_U_47"
        strSQL += ",tb1.U_48 as tb1_U_48"
        strSQL += ",tb1.U_49 as tb1_U_49"
        strSQL += ",tb1.U_50 as tb1_U_50"
        strSQL += ",tb1.U_55 as tb1_U_55"
        strSQL += ",tb1.U_56 as tb1_U_56"
        strSQL += ",tb1.U_60 as tb1_U_60"
        strSQL += ",tb1.U_61 as tb1_U_61"
        strSQL += ",tb1.U_71 as tb1_U_71"
        strSQL += ",tb1.U_72 as tb1_U_72"
        strSQL += ",tb1.U_28 as tb1_U_28"
        strSQL += ",tb1.U_33 as tb1_U_33"
        strSQL += ",tb1.U_38 as tb1_U_38"
        strSQL += ",tb1.U_51 as tb1_U_51"
        strSQL += ",tb1.U_66 as tb1_U_66"
        strSQL += ",tb1.U_21 as tb1_U_21"
        strSQL += ",tb1.U_43 as tb1_U_43"
        strSQL += ",tb1.U_44 as tb1_U_44"
        strSQL += ",tb1.U_45 as tb1_U_45"
        strSQL += ",tb1.U_46 as tb1_U_46"
        strSQL += ",tb1.U_1 as tb1_U_1"
        strSQL += ",tb1.U_2 as tb1_U_2"
        strSQL += ",tb1.U_3 as tb1_U_3"
        strSQL += ",tb1.U_4 as tb1_U_4"
        strSQL += ",tb1.U_5 as tb1_U_5"
        strSQL += ",tb1.U_901 as tb1_U_901"
        strSQL += ",tb1.U_902 as tb1_U_902"
        strSQL += ",tb1.U_903 as tb1_U_903"
        strSQL += ",tb1.U_73 as tb1_U_73"
        strSQL += ",tb1.U_74 as tb1_U_74"
        strSQL += ",tb1.U_75 as tb1_U_75"

        ' Group U_81 to U_85 feeds the five totals.
        strSQL += ",tb1.U_81 as tb1_U_81"
        strSQL += ",tb1.U_82 as tb1_U_82"
        strSQL += ",tb1.U_83 as tb1_U_83"
        strSQL += ",tb1.U_84 as tb1_U_84"
        strSQL += ",tb1.U_85 as tb1_U_85"

        ' The stored totals are read back as well, so the screen shows what was last saved even
        ' before Gamen_Check recomputes them.
        strSQL += ",tb1.U_91 as tb1_U_91"
        strSQL += ",tb1.U_92 as tb1_U_92"
        strSQL += ",tb1.U_93 as tb1_U_93"
        strSQL += ",tb1.U_94 as tb1_U_94"
        strSQL += ",tb1.U_95 as tb1_U_95"
        ' UPDCHK is the concurrency stamp that Gamen_Set copies into gupdchk(1).
        strSQL += ",tb1.UPDCHK as tb1_UPDCHK"


        ' FROM
        strSQL += " from 別表U年 as tb1"

        ' WHERE
        strSQL += "  where  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " = tb1.TCD and " _
                     & " " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " = tb1.HCD and  " _
                     & " '" & gﾈﾝﾄﾞ & "'= tb1.NENDO"
        ' The row is picked by numeric TCD and HCD and by NENDO compared with the fiscal-year date
        ' rendered as quoted text.
        strSQL += ";"

        ' The finished SELECT goes to ExecuteSql2 in either Data_Set overload.
        Return strSQL
    End Function

    ''******************************************************************************
    ''　機能：       画面に表示
    ''******************************************************************************
    Private Function Gamen_Set(ByVal Rd As OdbcDataReader) As Boolean
        ' A NULL column shows as "0"; other values get group separators, for example 1234567 shows
        ' "1,234,567" and 0 shows "0" because of the final "0" in the pattern.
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
        ' The same NULL-to-"0" and grouping rule is used for the U_81 group.
        U_81.Text = IIf(Not IsDBNull(Rd("tb1_U_81")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_81")), "0")
        U_82.Text = IIf(Not IsDBNull(Rd("tb1_U_82")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_82")), "0")
        U_83.Text = IIf(Not IsDBNull(Rd("tb1_U_83")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_83")), "0")
        U_84.Text = IIf(Not IsDBNull(Rd("tb1_U_84")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_84")), "0")
        U_85.Text = IIf(Not IsDBNull(Rd("tb1_U_85")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_85")), "0")
        ' Fields U_46 to U_75 follow the same display rule.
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
        U_71.Text = IIf(Not IsDBNull(Rd("tb1_U_71")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_71")), "0")
        U_72.Text = IIf(Not IsDBNull(Rd("tb1_U_72")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_72")), "0")
        U_73.Text = IIf(Not IsDBNull(Rd("tb1_U_73")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_73")), "0")
        U_74.Text = IIf(Not IsDBNull(Rd("tb1_U_74")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_74")), "0")
        U_75.Text = IIf(Not IsDBNull(Rd("tb1_U_75")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_75")), "0")

        ' The totals are displayed as stored; they are only recomputed when Gamen_Check runs.
        U_91.Text = IIf(Not IsDBNull(Rd("tb1_U_91")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_91")), "0")
        U_92.Text = IIf(Not IsDBNull(Rd("tb1_U_92")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_92")), "0")
        U_93.Text = IIf(Not IsDBNull(Rd("tb1_U_93")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_93")), "0")
        U_94.Text = IIf(Not IsDBNull(Rd("tb1_U_94")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_94")), "0")
        U_95.Text = IIf(Not IsDBNull(Rd("tb1_U_95")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_95")), "0")

        ' The free-text columns show an empty string for NULL and are otherwise assigned
        ' unformatted.
        U_901.Text = IIf(Not IsDBNull(Rd("tb1_U_901")), Rd("tb1_U_901"), "")
        U_902.Text = IIf(Not IsDBNull(Rd("tb1_U_902")), Rd("tb1_U_902"), "")
        U_903.Text = IIf(Not IsDBNull(Rd("tb1_U_903")), Rd("tb1_U_903"), "")

        ' 年度指定の日付を取得
        ﾈﾝﾄﾞ.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度"
        ' The names are looked up again because Gamen_Set also runs after a save through
        ' Data_Set(db).
        TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD=" & TCD.Text, "")
        HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD=" & TCD.Text & " And HCD=" & HCD.Text, "")

        '更新用チェックデータ再設定
        gupdchk(0) = ""
        ' The stamp read from the row becomes the value the next UPDATE must match.
        gupdchk(1) = Rd("tb1_UPDCHK")
        ' Session storage lets the stamp survive until the register postback.
        Session("UpdChk") = gupdchk

        ' Always True; failures surface as exceptions to the Data_Set caller.
        Return True
    End Function


    ''******************************************************************************
    ''　機能：      入力チェック処理
    ''******************************************************************************
    Private Function Gamen_Check() As Boolean

        ' Gamen_Check normalises every amount in place, so even when it returns False the screen
        ' shows the cleaned values and the invalid fields set to 0.
        Dim rc As Boolean = False
        ' errFlg records whether any field failed, and errControl keeps only the first failing
        ' field for focus.
        Dim errFlg As Boolean = False
        Dim errControl As TextBox = Nothing


        ' vbNarrow turns full-width characters into half-width ones, so "１２３" becomes "123" before
        ' the numeric test.
        U_1.Text = StrConv(U_1.Text, vbNarrow)
        ' The class's own IsNumeric is used here, so only text that Decimal.Parse will also accept
        ' reaches the Else branch.
        If Not IsNumeric(U_1.Text) Then
            ' An invalid amount is replaced with 0 (the Integer converts to "0") so that the
            ' totals below can still be parsed.
            U_1.Text = 0
            ' Only the first invalid field in check order is remembered for focus.
            If Not errFlg Then
                errFlg = True
                errControl = U_1
            End If
        Else
            ' Reformatting rounds away any fraction, for example "1234.6" becomes "1,235", and
            ' Sql_Update_Set_01 later stores 1235.
            U_1.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_1.Text))
        End If
        U_2.Text = StrConv(U_2.Text, vbNarrow)
        If Not IsNumeric(U_2.Text) Then
            U_2.Text = 0
            If Not errFlg Then
                errFlg = True
                errControl = U_2
            End If
        Else
            U_2.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_2.Text))
        End If
        U_3.Text = StrConv(U_3.Text, vbNarrow)
        If Not IsNumeric(U_3.Text) Then
            U_3.Text = 0
            If Not errFlg Then
                errFlg = True
                errControl = U_3
            End If
        Else
            U_3.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_3.Text))
        End If
        U_4.Text = StrConv(U_4.Text, vbNarrow)
        If Not IsNumeric(U_4.Text) Then
            U_4.Text = 0
            If Not errFlg Then
                errFlg = True
                errControl = U_4
            End If
        Else
            U_4.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_4.Text))
        End If
        U_5.Text = StrConv(U_5.Text, vbNarrow)
        If Not IsNumeric(U_5.Text) Then
            U_5.Text = 0
            If Not errFlg Then
                errFlg = True
                errControl = U_5
            End If
        Else
            U_5.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_5.Text))
        End If
        ' Fields U_21 through U_45 are checked in the same normalise, validate and reformat
        ' sequence.
        U_21.Text = StrConv(U_21.Text, vbNarrow)
        If Not IsNumeric(U_21.Text) Then
            U_21.Text = 0
            If Not errFlg Then
                errFlg = True
                errControl = U_21
            End If
        Else
            U_21.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_21.Text))
        End If
        U_26.Text = StrConv(U_26.Text, vbNarrow)
        If Not IsNumeric(U_26.Text) Then
            U_26.Text = 0
            If Not errFlg Then
                errFlg = True
                errControl = U_26
            End If
        Else
            U_26.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_26.Text))
        End If
        U_27.Text = StrConv(U_27.Text, vbNarrow)
        If Not IsNumeric(U_27.Text) Then
            U_27.Text = 0
            If Not errFlg Then
                errFlg = True
                errControl = U_27
            End If
        Else
            U_27.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_27.Text))
        End If
        U_28.Text = StrConv(U_28.Text, vbNarrow)
        If Not IsNumeric(U_28.Text) Then
            U_28.Text = 0
            If Not errFlg Then
                errFlg = True
                errControl = U_28
            End If
        Else
            U_28.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_28.Text))
        End If
        U_29.Text = StrConv(U_29.Text, vbNarrow)
        If Not IsNumeric(U_29.Text) Then
            U_29.Text = 0
            If Not errFlg Then
                errFlg = True
                errControl = U_29
            End If
        Else
            U_29.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_29.Text))
        End If
        U_30.Text = StrConv(U_30.Text, vbNarrow)
        If Not IsNumeric(U_30.Text) Then
            U_30.Text = 0
            If Not errFlg Then
                errFlg = True
                errControl = U_30
            End If
        Else
            U_30.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_30.Text))
        End If
        U_31.Text = StrConv(U_31.Text, vbNarrow)
        If Not IsNumeric(U_31.Text) Then
            U_31.Text = 0
            If Not errFlg Then
                errFlg = True
                errControl = U_31
            End If
        Else
            U_31.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_31.Text))
        End If
        U_32.Text = StrConv(U_32.Text, vbNarrow)
        If Not IsNumeric(U_32.Text) Then
            U_32.Text = 0
            If Not errFlg Then
                errFlg = True
                errControl = U_32
            End If
        Else
            U_32.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_32.Text))
        End If
        U_33.Text = StrConv(U_33.Text, vbNarrow)
        If Not IsNumeric(U_33.Text) Then
            U_33.Text = 0
            If Not errFlg Then
                errFlg = True
                errControl = U_33
            End If
        Else
            U_33.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_33.Text))
        End If
        U_34.Text = StrConv(U_34.Text, vbNarrow)
        If Not IsNumeric(U_34.Text) Then
            U_34.Text = 0
            If Not errFlg Then
                errFlg = True
                errControl = U_34
            End If
        Else
            U_34.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_34.Text))
        End If
        U_35.Text = StrConv(U_35.Text, vbNarrow)
        If Not IsNumeric(U_35.Text) Then
            U_35.Text = 0
            If Not errFlg Then
                errFlg = True
                errControl = U_35
            End If
        Else
            U_35.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_35.Text))
        End If
        U_36.Text = StrConv(U_36.Text, vbNarrow)
        If Not IsNumeric(U_36.Text) Then
            U_36.Text = 0
            If Not errFlg Then
                errFlg = True
                errControl = U_36
            End If
        Else
            U_36.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_36.Text))
        End If
        U_37.Text = StrConv(U_37.Text, vbNarrow)
        If Not IsNumeric(U_37.Text) Then
            U_37.Text = 0
            If Not errFlg Then
                errFlg = True
                errControl = U_37
            End If
        Else
            U_37.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_37.Text))
        End If
        U_38.Text = StrConv(U_38.Text, vbNarrow)
        If Not IsNumeric(U_38.Text) Then
            U_38.Text = 0
            If Not errFlg Then
                errFlg = True
                errControl = U_38
            End If
        Else
            U_38.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_38.Text))
        End If
        U_39.Text = StrConv(U_39.Text, vbNarrow)
        If Not IsNumeric(U_39.Text) Then
            U_39.Text = 0
            If Not errFlg Then
                errFlg = True
                errControl = U_39
            End If
        Else
            U_39.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_39.Text))
        End If
        U_40.Text = StrConv(U_40.Text, vbNarrow)
        If Not IsNumeric(U_40.Text) Then
            U_40.Text = 0
            If Not errFlg Then
                errFlg = True
                errControl = U_40
            End If
        Else
            U_40.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_40.Text))
        End If
        U_41.Text = StrConv(U_41.Text, vbNarrow)
        If Not IsNumeric(U_41.Text) Then
            U_41.Text = 0
            If Not errFlg Then
                errFlg = True
                errControl = U_41
            End If
        Else
            U_41.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_41.Text))
        End If
        U_42.Text = StrConv(U_42.Text, vbNarrow)
        If Not IsNumeric(U_42.Text) Then
            U_42.Text = 0
            If Not errFlg Then
                errFlg = True
                errControl = U_42
            End If
        Else
            U_42.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_42.Text))
        End If
        U_43.Text = StrConv(U_43.Text, vbNarrow)
        If Not IsNumeric(U_43.Text) Then
            U_43.Text = 0
            If Not errFlg Then
                errFlg = True
                errControl = U_43
            End If
        Else
            U_43.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_43.Text))
        End If
        U_44.Text = StrConv(U_44.Text, vbNarrow)
        If Not IsNumeric(U_44.Text) Then
            U_44.Text = 0
            If Not errFlg Then
                errFlg = True
                errControl = U_44
            End If
        Else
            U_44.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_44.Text))
        End If
        U_45.Text = StrConv(U_45.Text, vbNarrow)
        If Not IsNumeric(U_45.Text) Then
            U_45.Text = 0
            If Not errFlg Then
                errFlg = True
                errControl = U_45
            End If
        Else
            U_45.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_45.Text))
        End If

        ' The U_81 group is checked between U_45 and U_46, which sets which field gets focus when
        ' several are invalid.
        U_81.Text = StrConv(U_81.Text, vbNarrow)
        If Not IsNumeric(U_81.Text) Then
            U_81.Text = 0
            If Not errFlg Then
                errFlg = True
                errControl = U_81
            End If
        Else
            U_81.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_81.Text))
        End If
        U_82.Text = StrConv(U_82.Text, vbNarrow)
        If Not IsNumeric(U_82.Text) Then
            U_82.Text = 0
            If Not errFlg Then
                errFlg = True
                errControl = U_82
            End If
        Else
            U_82.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_82.Text))
        End If
        U_83.Text = StrConv(U_83.Text, vbNarrow)
        If Not IsNumeric(U_83.Text) Then
            U_83.Text = 0
            If Not errFlg Then
                errFlg = True
                errControl = U_83
            End If
        Else
            U_83.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_83.Text))
        End If
        U_84.Text = StrConv(U_84.Text, vbNarrow)
        If Not IsNumeric(U_84.Text) Then
            U_84.Text = 0
            If Not errFlg Then
                errFlg = True
                errControl = U_84
            End If
        Else
            U_84.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_84.Text))
        End If
        U_85.Text = StrConv(U_85.Text, vbNarrow)
        If Not IsNumeric(U_85.Text) Then
            U_85.Text = 0
            If Not errFlg Then
                errFlg = True
                errControl = U_85
            End If
        Else
            U_85.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_85.Text))
        End If

        ' The remaining fields U_46 to U_75 follow; after this every amount text parses as a
        ' Decimal.
        U_46.Text = StrConv(U_46.Text, vbNarrow)
        If Not IsNumeric(U_46.Text) Then
            U_46.Text = 0
            If Not errFlg Then
                errFlg = True
                errControl = U_46
            End If
        Else
            U_46.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_46.Text))
        End If
        U_47.Text = StrConv(U_47.Text, vbNarrow)
        If Not IsNumeric(U_47.Text) Then
            U_47.Text = 0
            If Not errFlg Then
                errFlg = True
                errControl = U_47
            End If
        Else
            U_47.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_47.Text))
        End If
        U_48.Text = StrConv(U_48.Text, vbNarrow)
        If Not IsNumeric(U_48.Text) Then
            U_48.Text = 0
            If Not errFlg Then
                errFlg = True
                errControl = U_48
            End If
        Else
            U_48.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_48.Text))
        End If
        U_49.Text = StrConv(U_49.Text, vbNarrow)
        If Not IsNumeric(U_49.Text) Then
            U_49.Text = 0
            If Not errFlg Then
                errFlg = True
                errControl = U_49
            End If
        Else
            U_49.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_49.Text))
        End If
        U_50.Text = StrConv(U_50.Text, vbNarrow)
        If Not IsNumeric(U_50.Text) Then
            U_50.Text = 0
            If Not errFlg Then
                errFlg = True
                errControl = U_50
            End If
        Else
            U_50.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_50.Text))
        End If
        U_51.Text = StrConv(U_51.Text, vbNarrow)
        If Not IsNumeric(U_51.Text) Then
            U_51.Text = 0
            If Not errFlg Then
                errFlg = True
                errControl = U_51
            End If
        Else
            U_51.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_51.Text))
        End If
        U_55.Text = StrConv(U_55.Text, vbNarrow)
        If Not IsNumeric(U_55.Text) Then
            U_55.Text = 0
            If Not errFlg Then
                errFlg = True
                errControl = U_55
            End If
        Else
            U_55.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_55.Text))
        End If
        U_56.Text = StrConv(U_56.Text, vbNarrow)
        If Not IsNumeric(U_56.Text) Then
            U_56.Text = 0
            If Not errFlg Then
                errFlg = True
                errControl = U_56
            End If
        Else
            U_56.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_56.Text))
        End If
        U_60.Text = StrConv(U_60.Text, vbNarrow)
        If Not IsNumeric(U_60.Text) Then
            U_60.Text = 0
            If Not errFlg Then
                errFlg = True
                errControl = U_60
            End If
        Else
            U_60.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_60.Text))
        End If
        U_61.Text = StrConv(U_61.Text, vbNarrow)
        If Not IsNumeric(U_61.Text) Then
            U_61.Text = 0
            If Not errFlg Then
                errFlg = True
                errControl = U_61
            End If
        Else
            U_61.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_61.Text))
        End If
        U_66.Text = StrConv(U_66.Text, vbNarrow)
        If Not IsNumeric(U_66.Text) Then
            U_66.Text = 0
            If Not errFlg Then
                errFlg = True
                errControl = U_66
            End If
        Else
            U_66.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_66.Text))
        End If
        U_71.Text = StrConv(U_71.Text, vbNarrow)
        If Not IsNumeric(U_71.Text) Then
            U_71.Text = 0
            If Not errFlg Then
                errFlg = True
                errControl = U_71
            End If
        Else
            U_71.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_71.Text))
        End If
        U_72.Text = StrConv(U_72.Text, vbNarrow)
        If Not IsNumeric(U_72.Text) Then
            U_72.Text = 0
            If Not errFlg Then
                errFlg = True
                errControl = U_72
            End If
        Else
            U_72.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_72.Text))
        End If
        U_73.Text = StrConv(U_73.Text, vbNarrow)
        If Not IsNumeric(U_73.Text) Then
            U_73.Text = 0
            If Not errFlg Then
                errFlg = True
                errControl = U_73
            End If
        Else
            U_73.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_73.Text))
        End If
        U_74.Text = StrConv(U_74.Text, vbNarrow)
        If Not IsNumeric(U_74.Text) Then
            U_74.Text = 0
            If Not errFlg Then
                errFlg = True
                errControl = U_74
            End If
        Else
            U_74.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_74.Text))
        End If
        U_75.Text = StrConv(U_75.Text, vbNarrow)
        If Not IsNumeric(U_75.Text) Then
            U_75.Text = 0
            If Not errFlg Then
                errFlg = True
                errControl = U_75
            End If
        Else
            U_75.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_75.Text))
        End If

        ' The free-text fields are not validated, only cut to each TextBox's MaxLength through
        ' StrCut.
        U_901.Text = cm.StrCut(U_901.Text, U_901.MaxLength)
        U_902.Text = cm.StrCut(U_902.Text, U_902.MaxLength)
        U_903.Text = cm.StrCut(U_903.Text, U_903.MaxLength)

        ' Total U_91 is the sum of 12 fields: U_21, 26, 31, 36, 41, 81, 46, 51, 56, 61, 66 and 71.
        ' For example 1,000 in U_21, 250 in U_81 and zeros elsewhere give "1,250". U_1 to U_5 are
        ' not part of any total.
        U_91.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(U_21.Text) + Decimal.Parse(U_26.Text) + Decimal.Parse(U_31.Text) + Decimal.Parse(U_36.Text) + Decimal.Parse(U_41.Text) + Decimal.Parse(U_81.Text) + Decimal.Parse(U_46.Text) + Decimal.Parse(U_51.Text) + Decimal.Parse(U_56.Text) + Decimal.Parse(U_61.Text) + Decimal.Parse(U_66.Text) + Decimal.Parse(U_71.Text)))
        ' U_92, U_93 and U_94 each add seven fields from matching positions in the same groups,
        ' one column over from U_91.
        U_92.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(U_27.Text) + Decimal.Parse(U_32.Text) + Decimal.Parse(U_37.Text) + Decimal.Parse(U_42.Text) + Decimal.Parse(U_82.Text) + Decimal.Parse(U_47.Text) + Decimal.Parse(U_72.Text)))
        U_93.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(U_28.Text) + Decimal.Parse(U_33.Text) + Decimal.Parse(U_38.Text) + Decimal.Parse(U_43.Text) + Decimal.Parse(U_83.Text) + Decimal.Parse(U_48.Text) + Decimal.Parse(U_73.Text)))
        U_94.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(U_29.Text) + Decimal.Parse(U_34.Text) + Decimal.Parse(U_39.Text) + Decimal.Parse(U_44.Text) + Decimal.Parse(U_84.Text) + Decimal.Parse(U_49.Text) + Decimal.Parse(U_74.Text)))
        ' U_95 adds nine fields: U_30, 35, 40, 45, 85, 50, 55, 60 and 75.
        U_95.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(U_30.Text) + Decimal.Parse(U_35.Text) + Decimal.Parse(U_40.Text) + Decimal.Parse(U_45.Text) + Decimal.Parse(U_85.Text) + Decimal.Parse(U_50.Text) + Decimal.Parse(U_55.Text) + Decimal.Parse(U_60.Text) + Decimal.Parse(U_75.Text)))

        '値が不正の場合
        If errFlg Then
            ' A single alert covers all invalid fields, and focus goes to the first one.
            JMsgBox("データチェック", "入力内容を確認して下さい。")
            errControl.Focus()
            ' False stops 登録ボタン_Click before any database work.
            rc = False
        Else
            rc = True
        End If

        ' True means every amount was valid, so the UPDATE can parse each one.
        Return rc
    End Function

    ''******************************************************************************
    ''　機能：       SQL(UPDATE) SET 
    ''******************************************************************************
    Private Function Sql_Update_Set_01() As String
        ' Built only after Gamen_Check has passed, so every amount text parses, for example
        ' "1,234" to 1234.
        Dim strSQL As String = "UPDATE 別表U年 SET "

        ' Decimal.ToString() drops the group separators, giving a bare numeric literal in the SQL
        ' text.
        strSQL += " U_1 =  " & Decimal.Parse(U_1.Text).ToString()
        strSQL += ",U_2 =  " & Decimal.Parse(U_2.Text).ToString()
        strSQL += ",U_3 =  " & Decimal.Parse(U_3.Text).ToString()
        strSQL += ",U_4 =  " & Decimal.Parse(U_4.Text).ToString()
        strSQL += ",U_5 =  " & Decimal.Parse(U_5.Text).ToString()
        strSQL += ",U_21 =  " & Decimal.Parse(U_21.Text).ToString()
        strSQL += ",U_26 =  " & Decimal.Parse(U_26.Text).ToString()
        strSQL += ",U_27 =  " & Decimal.Parse(U_27.Text).ToString()
        strSQL += ",U_28 =  " & Decimal.Parse(U_28.Text).ToString()
        strSQL += ",U_29 =  " & Decimal.Parse(U_29.Text).ToString()
        strSQL += ",U_30 =  " & Decimal.Parse(U_30.Text).ToString()
        strSQL += ",U_31 =  " & Decimal.Parse(U_31.Text).ToString()
        strSQL += ",U_32 =  " & Decimal.Parse(U_32.Text).ToString()
        strSQL += ",U_33 =  " & Decimal.Parse(U_33.Text).ToString()
        strSQL += ",U_34 =  " & Decimal.Parse(U_34.Text).ToString()
        strSQL += ",U_35 =  " & Decimal.Parse(U_35.Text).ToString()
        strSQL += ",U_36 =  " & Decimal.Parse(U_36.Text).ToString()
        strSQL += ",U_37 =  " & Decimal.Parse(U_37.Text).ToString()
        strSQL += ",U_38 =  " & Decimal.Parse(U_38.Text).ToString()
        strSQL += ",U_39 =  " & Decimal.Parse(U_39.Text).ToString()
        strSQL += ",U_40 =  " & Decimal.Parse(U_40.Text).ToString()
        strSQL += ",U_41 =  " & Decimal.Parse(U_41.Text).ToString()
        strSQL += ",U_42 =  " & Decimal.Parse(U_42.Text).ToString()
        strSQL += ",U_43 =  " & Decimal.Parse(U_43.Text).ToString()
        strSQL += ",U_44 =  " & Decimal.Parse(U_44.Text).ToString()
        strSQL += ",U_45 =  " & Decimal.Parse(U_45.Text).ToString()

        ' The U_81 group is written between U_45 and U_46, matching the screen order.
        strSQL += ",U_81 =  " & Decimal.Parse(U_81.Text).ToString()
        strSQL += ",U_82 =  " & Decimal.Parse(U_82.Text).ToString()
        strSQL += ",U_83 =  " & Decimal.Parse(U_83.Text).ToString()
        strSQL += ",U_84 =  " & Decimal.Parse(U_84.Text).ToString()
        strSQL += ",U_85 =  " & Decimal.Parse(U_85.Text).ToString()


        strSQL += ",U_46 =  " & Decimal.Parse(U_46.Text).ToString()
        strSQL += ",U_47 =  " & Decimal.Parse(U_47.Text).ToString()
        strSQL += ",U_48 =  " & Decimal.Parse(U_48.Text).ToString()
        strSQL += ",U_49 =  " & Decimal.Parse(U_49.Text).ToString()
        strSQL += ",U_50 =  " & Decimal.Parse(U_50.Text).ToString()
        strSQL += ",U_51 =  " & Decimal.Parse(U_51.Text).ToString()
        strSQL += ",U_55 =  " & Decimal.Parse(U_55.Text).ToString()
        strSQL += ",U_56 =  " & Decimal.Parse(U_56.Text).ToString()
        strSQL += ",U_60 =  " & Decimal.Parse(U_60.Text).ToString()
        strSQL += ",U_61 =  " & Decimal.Parse(U_61.Text).ToString()
        strSQL += ",U_66 =  " & Decimal.Parse(U_66.Text).ToString()
        strSQL += ",U_71 =  " & Decimal.Parse(U_71.Text).ToString()
        strSQL += ",U_72 =  " & Decimal.Parse(U_72.Text).ToString()
        strSQL += ",U_73 =  " & Decimal.Parse(U_73.Text).ToString()
        strSQL += ",U_74 =  " & Decimal.Parse(U_74.Text).ToString()
        strSQL += ",U_75 =  " & Decimal.Parse(U_75.Text).ToString()

        ' The totals just recomputed by Gamen_Check are stored along with the detail fields.
        strSQL += ",U_91 =  " & Decimal.Parse(U_91.Text).ToString()
        strSQL += ",U_92 =  " & Decimal.Parse(U_92.Text).ToString()
        strSQL += ",U_93 =  " & Decimal.Parse(U_93.Text).ToString()
        strSQL += ",U_94 =  " & Decimal.Parse(U_94.Text).ToString()
        strSQL += ",U_95 =  " & Decimal.Parse(U_95.Text).ToString()

        ' The free texts are passed through SanitizeSQL and then wrapped in single quotes.
        strSQL += ",U_901 = '" & cm.SanitizeSQL(U_901.Text) & "'"
        strSQL += ",U_902 = '" & cm.SanitizeSQL(U_902.Text) & "'"
        strSQL += ",U_903 = '" & cm.SanitizeSQL(U_903.Text) & "'"

        '更新チェック
        strSQL += ",UPDCHK = '" & gupdchk(0) & "'"


        ' WHERE
        strSQL += "  where  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " = TCD and " _
                     & " " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " = HCD and  " _
                     & " '" & gﾈﾝﾄﾞ & "'= NENDO"
        ' 更新チェック
        strSQL += " AND UPDCHK = '" & gupdchk(1) & "';"

        ' Returns the whole UPDATE for ExecuteSql5.
        Return strSQL
    End Function


    ''******************************************************************************
    ''　機能：      登録ボタンクリック
    ''******************************************************************************
    Protected Sub 登録ボタン_Click(sender As Object, e As EventArgs) Handles 登録ボタン.Click

        ' The connection is opened inside the Try, and Finally always disconnects it.
        Dim db As New OdbcDbIf
        ' An upper bound of 8 gives nine elements, matching gupdchk.
        Dim wkupdchk(8) As String
        Dim sender_name As String = Reflection.MethodBase.GetCurrentMethod.Name

        '入力チェック
        If Gamen_Check() = False Then
            ' Nothing is written and the stamps stay unchanged when validation fails.
            Exit Sub
        End If

        ' The stamps are copied before Data_Update changes them, so a failed save can restore the
        ' value that still matches the row.
        Array.Copy(gupdchk, wkupdchk, 9)
        Try
            ' The back-button confirm is cleared right after the commit, marking the page as saved.
            db.Connect("kokuho")
            'トランザクション開始
            db.BeginTransaction()

            'データ更新
            Data_Update(db)

            'トランザクション内（更新後データセット）
            Data_Set(db)

            'コミット
            db.CommitTransaction()
            戻るボタン.OnClientClick = ""

            ' The confirmation is shown only after the commit succeeds.
            JMsgBox("データ登録", "入力したデータを登録しました。")
            戻るボタン.Focus()

        Catch ex As Exception
            ' Restoring the snapshot makes gupdchk(1) the stamp still in the row after the
            ' rollback, so the user can retry.
            Call Array.Copy(wkupdchk, gupdchk, 9)
            ' Slot 0 is cleared so that no half-written stamp is kept.
            gupdchk(0) = String.Empty
            ' The restored stamps are saved so the next postback sees them.
            Session("UpdChk") = gupdchk

            'ロールバック
            db.RollbackTransaction()
            ' ログ出力
            Dim userIp As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim userBrowser As String = Request.Browser.Browser & Request.Browser.Version
            ' The logged method name is the handler's own.
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, userIp, userBrowser, guserid, "別U画面年01", sender_name, ex.Source, ex.Message))
            ' JMsgBox strips quotes and line breaks from the message so it fits in the alert
            ' string.
            JMsgBox(sender_name, ex.Message)

        Finally
            ' The connection is closed on both success and failure.
            db.Disconnect()

        End Try
    End Sub


    ''******************************************************************************
    ''　機能：      戻るボタンクリック
    ''******************************************************************************
    Protected Sub 戻るボタン_Click(sender As Object, e As EventArgs) Handles 戻るボタン.Click

        ' Title builds the text for Log_Put.
        Dim Title As String = "入力処理"
        ' div selects which 東単有無表 record is checked on cancel.
        Dim div As Integer = 0
        Dim flgNAME As String = ""

        Title = Title & "　別表Ｕ表"
        ' FLG03 is the 東単有無表 column read on cancel.
        flgNAME = "FLG03"
        ' gikbn1 values 0 to 5 map to div 30 to 35 with a title suffix; any other value leaves div
        ' 0 and no suffix.
        Select Case gikbn1
            Case 0
                Title = Title & "（全体）"
                div = 30

            Case 1
                Title = Title & "（一般分）"
                div = 31

            Case 2
                Title = Title & "（70一般）"
                div = 32

            Case 3
                Title = Title & "（70現役）"
                div = 33

            Case 4
                Title = Title & "（未就学）"
                div = 34

            Case 5
                Title = Title & "（前高齢）"
                div = 35

        End Select

        ' OnClientClick is empty only after a successful save during this page visit, since the
        ' handler clears it and view state keeps it across postbacks.
        If 戻るボタン.OnClientClick = "" Then
            ' After a save, TNS画 is called with the prefecture, insurer, year and 0, and the exit
            ' is logged under the fiscal year.
            Dim ck As New TanClass
            ck.TNS画(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝﾄﾞ, 0)

            'log出力
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝﾄﾞ, HNM.Text, "地単年報", Title, "")
        Else
            '対象県保検が無い場合、東単有無表（データ存在確認）更新
            Dim db As New OdbcDbIf
            ' The delete matches the year, prefecture, insurer and the 区分 column equal to gikbn1.
            Dim strSQL As String = "Delete From 別表U年 Where NENDO ='" & gﾈﾝﾄﾞ & "'" _
                    & " And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ _
                    & " And 区分 = " & gikbn1 & ";"
            ' The delete runs only when the FLG03 value for this year, prefecture, insurer and div
            ' is 0.
            If cm.Refer2("東単有無表", flgNAME, "NENDO ='" & gﾈﾝﾄﾞ & "'" _
                & " And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ _
                & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ _
                & " And DIV = " & div, "") = 0 Then
                Try
                    ' This delete runs on its own connection, outside any transaction.
                    db.Connect("kokuho")
                    db.ExecuteSql5(strSQL, -1)
                Finally
                    ' The connection is closed and disposed even when the delete throws.
                    db.Disconnect()
                    db.Dispose()
                End Try
            End If
            'log出力
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単年報", Title & "（キャンセル）", "")
        End If

        ' An empty menu path falls back to TNMENU.aspx.
        If gmenu = "" Then
            Response.Redirect("TNMENU.aspx")
        Else
            Response.Redirect(gmenu)
        End If

    End Sub


    ''******************************************************************************
    ''　機能：      別ウインドウ表示
    ''******************************************************************************
    Private Sub Window_Open(ByVal pName As String, Optional pTitle As String = "印刷画面")
        ' A random number from 0 to 99998, padded to five digits, keys the script, so that several
        ' opens in one request register under different names.
        Dim key As New System.Random

        ' 別ウィンドウで指定されたaspxを開く
        ClientScript.RegisterStartupScript(Me.GetType, "Key" & key.Next(99999).ToString("00000"),
         "<script type='text/javascript'>window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>")
    End Sub

    ''******************************************************************************
    ''　機能：      メッセージ表示
    ''******************************************************************************
    Private Sub JMsgBox(pMsg1 As String, pMsg2 As String)

        ' Line breaks and both kinds of quotes are removed from the body so it cannot end the
        ' single-quoted alert literal; pMsg1 is inserted as given.
        pMsg2 = pMsg2.Replace(vbCr, "")
        pMsg2 = pMsg2.Replace(vbLf, "")
        pMsg2 = pMsg2.Replace("'", "")
        pMsg2 = pMsg2.Replace("""", "")

        ' The block is registered under the fixed key "Mess1", so within one request only the
        ' first JMsgBox call is rendered and later ones are ignored.
        ClientScript.RegisterClientScriptBlock(Me.GetType, "Mess1", "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>")

    End Sub


End Class
End Namespace
