' Shows and saves one row of table 別表N, chosen by the prefecture, insurer, month, 区分 and DIV
' values taken from the session parameter structure. On first display, Page_Load fills the header,
' loads the row through Data_Set, Sql_Select_Set and Gamen_Set, and then locks fields by 区分 in
' ReadOnlySet. On save, 登録ボタン_Click runs Gamen_Check first. Inside one transaction, Data_Update
' then writes the fields through Sql_Update_Set_01, and Data_Set reads the row again. The gupdchk
' array is kept in the session under UpdChk and carries the row's UPDCHK stamp from read to write,
' so an update succeeds only while the stored stamp is unchanged. The back button either keeps
' saved data or, when nothing was saved, may delete the row before it returns to the calling menu.
Namespace KLTAN13
Public Class 別N画面12
    Inherits System.Web.UI.Page

    ' Used by Gamen_Check in place of the runtime IsNumeric. It accepts exactly the text that
    ' Decimal.Parse reads with the current culture, so every field that passes can be formatted.
    Private Shared Function IsNumeric(ByVal value As String) As Boolean
        ' With no style argument, Decimal.TryParse uses NumberStyles.Number. Leading and trailing
        ' spaces, a sign, group separators and one decimal point pass, so "1,234" and " -5 " are
        ' accepted, while "1e3", a currency symbol or an empty string fail.
        Dim d As Decimal
        Return Decimal.TryParse(value, d)
    End Function

    ''' <summary>
    ''' Copied from the session parameters on every request and written into every error log line
    ''' and operation log entry.
    ''' </summary>
    Dim guserid As String               'ユーザーID
    ''' <summary>
    ''' The prefecture code filters the select, update and delete statements and is shown padded to
    ''' two digits.
    ''' </summary>
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer      '都道府県コード
    ''' <summary>
    ''' The insurer code filters the same statements as the prefecture code and is shown padded to
    ''' three digits.
    ''' </summary>
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer          '保険者コード
    ''' <summary>
    ''' Target month. Joining it with &amp; turns the Date into text in the current culture's date
    ''' format, so that text is the TUKI key literal in every SQL statement here. It also drives the
    ''' month labels and N_900.
    ''' </summary>
    Dim gﾈﾝｹﾞﾂ As Date                  '処理対象年月
    ''' <summary>
    ''' Fiscal year, used here for the header texts and the operation log.
    ''' </summary>
    Dim gﾈﾝﾄﾞ As Date                   '処理年度
    ''' <summary>
    ''' DIV value matched by the select and the update; the cancel delete in 戻るボタン_Click uses DIV 0
    ''' whatever this holds.
    ''' </summary>
    Dim gdiv As Integer
    ''' <summary>
    ''' Return target after leaving the page; an empty value sends the user to TGMENU.aspx.
    ''' </summary>
    Dim gmenu As String                 'メニュー画面(呼出元)
    ''' <summary>
    ''' 区分 of the row. It picks the heading, decides which fields ReadOnlySet locks, and selects the
    ''' gKISAI value used in 戻るボタン_Click.
    ''' </summary>
    Dim gikbn1 As Integer
    Dim gikbn2 As Integer
    Dim gikbn3 As Integer
    Dim gskbn1 As String
    Dim gskbn2 As String
    Dim gskbn3 As String
    Dim gchkkey As String               'チェックキー
    ''' <summary>
    ''' Slot 0 holds the new UPDCHK stamp being written and slot 1 the stamp last read from the row.
    ''' The update matches only when slot 1 still equals the stored value. All nine slots are copied
    ''' together when a save is rolled back.
    ''' </summary>
    Dim gupdchk() As String = {"", "", "", "", "", "", "", "", ""}  '更新チェック用

    ''' <summary>
    ''' Helper instance used throughout for header texts, master lookups, logging, length cutting
    ''' and quoting of free text.
    ''' </summary>
    Dim cm As New ClsCommon
    ''' <summary>
    ''' Replaced on each load by the structure stored in Session("Param"); the g-fields above are
    ''' copied out of it.
    ''' </summary>
    Dim pm As ClsCommon.Param_Struct = New ClsCommon.Param_Struct

    ''' <summary>
    ''' Runs on every request, so the g-fields and gupdchk are rebuilt from the session before any
    ''' click handler uses them; only the first, non-postback request does the screen setup.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        'ユーザーID等のデータ取得
        If Session("Param") Is Nothing Then
            ' A missing parameter structure means the session has expired; Response.Redirect ends
            ' the response here, so the copying below is not reached.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If
        guserid = pm.guserid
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
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        ' Restores the stamps stored by Gamen_Set or Data_Update on an earlier request, so a save
        ' postback compares against the UPDCHK value read when the row was shown.
        If (Not Session("UpdChk") Is Nothing) Then
            gupdchk = Session("UpdChk")
        End If

        '初回表示
        If Not IsPostBack Then

            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"
            ﾈﾝﾄﾞ.Visible = False
            ﾈﾝｹﾞﾂ.Visible = False
            ' N_900 and TUKI stay in the page but hidden; N_900 is still parsed into the UPDATE
            ' statement.
            N_900.Visible = False
            TUKI.Visible = False

            ' These four boxes are filled from the row and written back by the UPDATE, but
            ' Gamen_Check does not reformat or validate them.
            N_91A.ReadOnly = True
            N_92A.ReadOnly = True
            N_93A.ReadOnly = True
            N_94A.ReadOnly = True

            'フォーカス設定
            N_2.Attributes.Add("onfocus", "this.select();")
            ' Selecting the whole text on focus lets the user type over a formatted amount such as
            ' 1,234 without first clearing it.
            N_3.Attributes.Add("onfocus", "this.select();")
            N_4.Attributes.Add("onfocus", "this.select();")
            N_5.Attributes.Add("onfocus", "this.select();")
            N_12.Attributes.Add("onfocus", "this.select();")
            N_13.Attributes.Add("onfocus", "this.select();")
            N_14.Attributes.Add("onfocus", "this.select();")
            N_15.Attributes.Add("onfocus", "this.select();")
            N_22.Attributes.Add("onfocus", "this.select();")
            N_23.Attributes.Add("onfocus", "this.select();")
            N_24.Attributes.Add("onfocus", "this.select();")
            N_25.Attributes.Add("onfocus", "this.select();")
            N_32.Attributes.Add("onfocus", "this.select();")
            N_33.Attributes.Add("onfocus", "this.select();")
            N_34.Attributes.Add("onfocus", "this.select();")
            N_35.Attributes.Add("onfocus", "this.select();")
            N_42.Attributes.Add("onfocus", "this.select();")
            N_43.Attributes.Add("onfocus", "this.select();")
            N_44.Attributes.Add("onfocus", "this.select();")
            N_45.Attributes.Add("onfocus", "this.select();")
            N_102.Attributes.Add("onfocus", "this.select();")
            N_103.Attributes.Add("onfocus", "this.select();")
            N_104.Attributes.Add("onfocus", "this.select();")
            N_105.Attributes.Add("onfocus", "this.select();")
            N_52.Attributes.Add("onfocus", "this.select();")
            N_53.Attributes.Add("onfocus", "this.select();")
            N_54.Attributes.Add("onfocus", "this.select();")
            N_55.Attributes.Add("onfocus", "this.select();")
            N_62.Attributes.Add("onfocus", "this.select();")
            N_63.Attributes.Add("onfocus", "this.select();")
            N_64.Attributes.Add("onfocus", "this.select();")
            N_65.Attributes.Add("onfocus", "this.select();")
            N_41A.Attributes.Add("onfocus", "this.select();")
            N_42A.Attributes.Add("onfocus", "this.select();")
            N_43A.Attributes.Add("onfocus", "this.select();")
            N_44A.Attributes.Add("onfocus", "this.select();")
            N_45A.Attributes.Add("onfocus", "this.select();")
            N_46A.Attributes.Add("onfocus", "this.select();")
            N_47A.Attributes.Add("onfocus", "this.select();")
            N_48A.Attributes.Add("onfocus", "this.select();")
            N_82.Attributes.Add("onfocus", "this.select();")
            N_83.Attributes.Add("onfocus", "this.select();")
            N_84.Attributes.Add("onfocus", "this.select();")
            N_85.Attributes.Add("onfocus", "this.select();")
            N_91A.Attributes.Add("onfocus", "this.select();")
            N_92A.Attributes.Add("onfocus", "this.select();")
            N_93A.Attributes.Add("onfocus", "this.select();")
            N_94A.Attributes.Add("onfocus", "this.select();")
            N_111.Attributes.Add("onfocus", "this.select();")
            N_112.Attributes.Add("onfocus", "this.select();")
            N_113.Attributes.Add("onfocus", "this.select();")
            N_114.Attributes.Add("onfocus", "this.select();")
            N_115.Attributes.Add("onfocus", "this.select();")
            N_901.Attributes.Add("onfocus", "this.select();")
            N_902.Attributes.Add("onfocus", "this.select();")
            N_903.Attributes.Add("onfocus", "this.select();")
            WK17.Attributes.Add("onfocus", "this.select();")

            '年月表示
            年月.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) + "年度" & "　：　" & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) + "年" & gﾈﾝｹﾞﾂ.ToString("M月")
            '見出し表示
            見出し.Text = "給付別表Ｎ表（" & If(gikbn1 = 0, "1", gikbn1) & "）"
            '区分名表示
            区分名.Text = cm.区分名表示1(gikbn1)

            ' Codes are padded, so 5 becomes "05" and 7 becomes "007", and the padded text is
            ' placed unquoted into the lookup conditions below.
            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            ' cm.Refer fetches the display names from the prefecture and insurer masters using the
            ' codes just written into TCD and HCD.
            TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " + TCD.Text, "")
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " + TCD.Text + " And HCD = " + HCD.Text, "")

            'データセット（画面にデータを表示させる処理）
            Data_Set()
            '読み取り専用項目設定
            ReadOnlySet()
            'フォーカス設定
            For Each Ctrl In Page.Controls
                ' Looks only at the page's direct children and their children and focuses the
                ' first visible, editable TextBox. ReadOnlySet has to run before this loop so that
                ' locked fields are passed over.
                For Each Ctrl2 In Ctrl.Controls
                    ' The type name must match exactly, so controls derived from TextBox are not
                    ' considered.
                    If Ctrl2.GetType().ToString = "System.Web.UI.WebControls.TextBox" Then
                        If Ctrl2.Visible = True And Ctrl2.ReadOnly = False Then
                            Ctrl2.Focus()
                            Exit For
                        End If
                    End If
                Next
            Next

        End If

    End Sub

    ''' <summary>
    ''' Load path for the first display. It opens its own connection, shows any error in an alert
    ''' and returns False rather than throwing. When no row matches, the controls keep their markup
    ''' values and gupdchk is not refreshed from the database.
    ''' </summary>
    Private Function Data_Set() As Boolean
        Dim OL_Rd As Odbc.OdbcDataReader = Nothing
        Dim Buff As String = ""
        Dim db1 As New OdbcDbIf
        Data_Set = False

        'SQL生成
        Buff = Sql_Select_Set()

        Try
            db1.Connect("kokuho")

            'データリーダー取得
            OL_Rd = db1.ExecuteSql2(Buff, -1)

            ' Only the first matching row is read into the screen.
            If OL_Rd.HasRows = True Then

                OL_Rd.Read()
                '画面セット
                Gamen_Set(OL_Rd)
            End If

            ' Reached on success whether or not a row existed.
            Data_Set = True

            Exit Function

        Catch ex As System.Exception
            ' This overload only shows the error; it neither logs nor rethrows, so the page still
            ' renders.
            JMsgBox("Data_Set", ex.Message)
        Finally
            ' Finally also runs after the Exit Function above, so the connection is closed and the
            ' reader disposed on every path.
            db1.Disconnect()
            If Not OL_Rd Is Nothing Then
                OL_Rd.Dispose()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Transaction-bound overload used after saving. It runs on the caller's connection, leaves
    ''' connecting and disconnecting to 登録ボタン_Click, and logs then rethrows errors so the caller can
    ''' roll back. Reading the row again puts the newly written UPDCHK into gupdchk(1) and the
    ''' session.
    ''' </summary>
    Private Function Data_Set(ByVal db As OdbcDbIf) As Boolean
        Dim OL_Rd As Odbc.OdbcDataReader = Nothing
        Dim Buff As String = ""
        Data_Set = False
        '自分メソッド名取得
        Dim MethodName As String = System.Reflection.MethodBase.GetCurrentMethod().Name

        'SQL生成
        Buff = Sql_Select_Set()

        Try

            'データリーダー取得
            OL_Rd = db.ExecuteSql2(Buff, -1)

            If OL_Rd.HasRows = True Then

                OL_Rd.Read()
                '画面セット
                Gamen_Set(OL_Rd)
            End If
            ' On success the reader is disposed here because this overload has no Finally; the
            ' Catch disposes it on the error path.
            OL_Rd.Dispose()

            Data_Set = True

            Exit Function

        Catch ex As System.Exception
            If OL_Rd IsNot Nothing Then OL_Rd.Dispose()
            Dim ipaddress = Web.HttpContext.Current.Request.UserHostAddress
            Dim browser = Request.Browser.Browser & Request.Browser.Version
            ' The log line is filled from cm.ErrorLogMessageFormat with client address, browser
            ' name and version, user, page name, method name, exception source and message.
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, ipaddress, browser, guserid, "別N画面12", MethodName, ex.Source, ex.Message))
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Writes the screen values under an optimistic check. Slot 0 gets a fresh stamp, and the
    ''' UPDATE sets UPDCHK to it only where UPDCHK still equals slot 1. Zero affected rows means the
    ''' row changed or vanished since it was read, and that becomes an exception so the caller rolls
    ''' back.
    ''' </summary>
    Private Function Data_Update(ByVal db As OdbcDbIf) As Boolean
        Dim Buff As String = ""
        Data_Update = False
        '自分メソッド名取得
        Dim MethodName As String = System.Reflection.MethodBase.GetCurrentMethod().Name

        '更新チェックTBUPDCHKセット
        Dim wkDate = DateTime.Now()
        ' Example: a time of 14:05:09 with 457 ms gives the 19-character date and time text
        ' followed by "457". Cutting to 20 characters keeps the text up to ":09" plus "4".
        ' Milliseconds always add at least one digit, so the cut stays within the string.
        gupdchk(0) = wkDate.ToString("yyyy/MM/dd HH:mm:ss") & CStr(wkDate.Millisecond)
        gupdchk(0) = gupdchk(0).Substring(0, 20)

        Try
            'データ更新
            Buff = Sql_Update_Set_01()

            '更新件数取得
            If db.ExecuteSql5(Buff, -1) = 0 Then
                ' This message reaches the user through the alert in 登録ボタン_Click, after the
                ' transaction has been rolled back.
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            End If

            '更新チェックTBUPDCHKセット
            gupdchk(1) = gupdchk(0)

            Session("UpdChk") = gupdchk     'UpdChk更新
            Data_Update = True

            Exit Function

        Catch ex As Exception
            Dim ipaddress = Web.HttpContext.Current.Request.UserHostAddress
            Dim browser = Request.Browser.Browser & Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, ipaddress, browser, guserid, "別N画面12", MethodName, ex.Source, ex.Message))
            Throw ex
        End Try

    End Function

    '----------------------
    ' 検索ＳＱＬ生成       （select文）
    '----------------------
    Private Function Sql_Select_Set() As String
        ' Builds the read for the row keyed by prefecture, insurer, month, 区分 and DIV. Every
        ' column is aliased with a tb1_ prefix, and Gamen_Set reads by those aliases, so the two
        ' lists must change together.
        Dim wSql As String = ""

        wSql = "select "
        wSql = wSql & " tb1.NENDO as tb1_NENDO"                                 '処理年度
        wSql = wSql & ",tb1.区分 as tb1_区分"
        wSql = wSql & ",tb1.TCD as tb1_TCD"
        wSql = wSql & ",tb1.HCD as tb1_HCD"
        wSql = wSql & ",tb1.N_3 as tb1_N_3"
        wSql = wSql & ",tb1.N_4 as tb1_N_4"
        wSql = wSql & ",tb1.N_5 as tb1_N_5"
        wSql = wSql & ",tb1.N_12 as tb1_N_12"
        wSql = wSql & ",tb1.N_14 as tb1_N_14"
        wSql = wSql & ",tb1.N_15 as tb1_N_15"
        wSql = wSql & ",tb1.N_22 as tb1_N_22"
        wSql = wSql & ",tb1.N_23 as tb1_N_23"
        wSql = wSql & ",tb1.N_25 as tb1_N_25"
        wSql = wSql & ",tb1.N_32 as tb1_N_32"
        wSql = wSql & ",tb1.N_33 as tb1_N_33"
        wSql = wSql & ",tb1.N_34 as tb1_N_34"
        wSql = wSql & ",tb1.N_42 as tb1_N_42"
        wSql = wSql & ",tb1.N_43 as tb1_N_43"
        wSql = wSql & ",tb1.N_44 as tb1_N_44"
        wSql = wSql & ",tb1.N_45 as tb1_N_45"
        wSql = wSql & ",tb1.N_52 as tb1_N_52"
        wSql = wSql & ",tb1.N_53 as tb1_N_53"
        wSql = wSql & ",tb1.N_54 as tb1_N_54"
        wSql = wSql & ",tb1.N_55 as tb1_N_55"
        wSql = wSql & ",tb1.N_63 as tb1_N_63"
        wSql = wSql & ",tb1.N_64 as tb1_N_64"
        wSql = wSql & ",tb1.N_65 as tb1_N_65"
        wSql = wSql & ",tb1.N_41A as tb1_N_41A"
        wSql = wSql & ",tb1.N_43A as tb1_N_43A"
        wSql = wSql & ",tb1.N_44A as tb1_N_44A"
        wSql = wSql & ",tb1.N_82 as tb1_N_82"
        wSql = wSql & ",tb1.N_83 as tb1_N_83"
        wSql = wSql & ",tb1.N_85 as tb1_N_85"
        wSql = wSql & ",tb1.N_13 as tb1_N_13"
        wSql = wSql & ",tb1.N_24 as tb1_N_24"
        wSql = wSql & ",tb1.N_35 as tb1_N_35"
        wSql = wSql & ",tb1.N_62 as tb1_N_62"
        wSql = wSql & ",tb1.N_42A as tb1_N_42A"
        wSql = wSql & ",tb1.N_84 as tb1_N_84"
        wSql = wSql & ",tb1.N_2 as tb1_N_2"
        wSql = wSql & ",tb1.N_102 as tb1_N_102"
        wSql = wSql & ",tb1.N_103 as tb1_N_103"
        wSql = wSql & ",tb1.N_104 as tb1_N_104"
        wSql = wSql & ",tb1.N_105 as tb1_N_105"
        wSql = wSql & ",tb1.N_111 as tb1_N_111"
        wSql = wSql & ",tb1.N_112 as tb1_N_112"
        wSql = wSql & ",tb1.N_113 as tb1_N_113"
        wSql = wSql & ",tb1.N_114 as tb1_N_114"
        wSql = wSql & ",tb1.N_115 as tb1_N_115"
        wSql = wSql & ",tb1.N_901 as tb1_N_901"
        wSql = wSql & ",tb1.N_902 as tb1_N_902"
        wSql = wSql & ",tb1.N_903 as tb1_N_903"
        wSql = wSql & ",tb1.N_45A as tb1_N_45A"
        wSql = wSql & ",tb1.N_46A as tb1_N_46A"
        wSql = wSql & ",tb1.N_47A as tb1_N_47A"
        wSql = wSql & ",tb1.N_48A as tb1_N_48A"
        wSql = wSql & ",tb1.N_900 as tb1_N_900"
        wSql = wSql & ",tb1.N_91A as tb1_N_91A"
        wSql = wSql & ",tb1.N_92A as tb1_N_92A"
        wSql = wSql & ",tb1.N_93A as tb1_N_93A"
        wSql = wSql & ",tb1.N_94A as tb1_N_94A"
        wSql = wSql & ",tb1.UPDCHK as tb1_UPDCHK"

        wSql = wSql & " from 別表N as tb1"
        ' The & operator turns gﾈﾝｹﾞﾂ into culture-formatted date text for the quoted TUKI
        ' literal; the UPDATE and the cancel DELETE build the same literal the same way.
        wSql = wSql & "  where  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & " = tb1.TCD and  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & " = tb1.HCD and   '" & gﾈﾝｹﾞﾂ & "' = tb1.TUKI  and  tb1.区分 =  " & gikbn1 & " And tb1.DIV = " & gdiv
        wSql = wSql & ";"
        Sql_Select_Set = wSql

    End Function

    ''' <summary>
    ''' Fills every control from the reader's current row and records its UPDCHK, so a caller must
    ''' have called Read on a row first. Null numeric columns show as "0" and null text columns as
    ''' empty, so Gamen_Check always finds text to parse.
    ''' </summary>
    Private Function Gamen_Set(ByVal Rd As Odbc.OdbcDataReader) As Boolean

        ' Treatment month: two months before gﾈﾝｹﾞﾂ when it is earlier than the fixed cutoff date,
        ' otherwise three months before. For a September month after the cutoff, DateAdd gives
        ' June, and with yyyy/MM/dd date text, characters 5 and 6 give "06". The IIf result is an
        ' Object, so ToString uses the runtime date format.
        N_900.Text = IIf(gﾈﾝｹﾞﾂ < "2002/06/01", DateAdd("M", -2, gﾈﾝｹﾞﾂ), DateAdd("M", -3, gﾈﾝｹﾞﾂ)).ToString.Substring(5, 2)

        '項目ｾｯﾄ
        N_2.Text = IIf(IsDBNull(Rd("tb1_N_2")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_2")), "0")
        ' The pattern adds group separators and rounds away any fractional part: 1234567 shows as
        ' 1,234,567, and 0 shows as 0 because of the final 0 placeholder.
        N_3.Text = IIf(IsDBNull(Rd("tb1_N_3")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_3")), "0")
        N_4.Text = IIf(IsDBNull(Rd("tb1_N_4")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_4")), "0")
        N_5.Text = IIf(IsDBNull(Rd("tb1_N_5")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_5")), "0")
        N_12.Text = IIf(IsDBNull(Rd("tb1_N_12")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_12")), "0")
        N_13.Text = IIf(IsDBNull(Rd("tb1_N_13")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_13")), "0")
        N_14.Text = IIf(IsDBNull(Rd("tb1_N_14")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_14")), "0")
        N_15.Text = IIf(IsDBNull(Rd("tb1_N_15")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_15")), "0")
        N_22.Text = IIf(IsDBNull(Rd("tb1_N_22")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_22")), "0")
        N_23.Text = IIf(IsDBNull(Rd("tb1_N_23")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_23")), "0")
        N_24.Text = IIf(IsDBNull(Rd("tb1_N_24")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_24")), "0")
        N_25.Text = IIf(IsDBNull(Rd("tb1_N_25")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_25")), "0")
        N_32.Text = IIf(IsDBNull(Rd("tb1_N_32")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_32")), "0")
        N_33.Text = IIf(IsDBNull(Rd("tb1_N_33")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_33")), "0")
        N_34.Text = IIf(IsDBNull(Rd("tb1_N_34")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_34")), "0")
        N_35.Text = IIf(IsDBNull(Rd("tb1_N_35")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_35")), "0")
        N_42.Text = IIf(IsDBNull(Rd("tb1_N_42")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_42")), "0")
        N_43.Text = IIf(IsDBNull(Rd("tb1_N_43")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_43")), "0")
        N_44.Text = IIf(IsDBNull(Rd("tb1_N_44")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_44")), "0")
        N_45.Text = IIf(IsDBNull(Rd("tb1_N_45")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_45")), "0")
        N_102.Text = IIf(IsDBNull(Rd("tb1_N_102")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_102")), "0")
        N_103.Text = IIf(IsDBNull(Rd("tb1_N_103")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_103")), "0")
        N_104.Text = IIf(IsDBNull(Rd("tb1_N_104")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_104")), "0")
        N_105.Text = IIf(IsDBNull(Rd("tb1_N_105")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_105")), "0")
        N_52.Text = IIf(IsDBNull(Rd("tb1_N_52")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_52")), "0")
        N_53.Text = IIf(IsDBNull(Rd("tb1_N_53")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_53")), "0")
        N_54.Text = IIf(IsDBNull(Rd("tb1_N_54")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_54")), "0")
        N_55.Text = IIf(IsDBNull(Rd("tb1_N_55")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_55")), "0")
        N_62.Text = IIf(IsDBNull(Rd("tb1_N_62")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_62")), "0")
        N_63.Text = IIf(IsDBNull(Rd("tb1_N_63")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_63")), "0")
        N_64.Text = IIf(IsDBNull(Rd("tb1_N_64")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_64")), "0")
        N_65.Text = IIf(IsDBNull(Rd("tb1_N_65")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_65")), "0")
        N_41A.Text = IIf(IsDBNull(Rd("tb1_N_41A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_41A")), "0")
        N_42A.Text = IIf(IsDBNull(Rd("tb1_N_42A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_42A")), "0")
        N_43A.Text = IIf(IsDBNull(Rd("tb1_N_43A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_43A")), "0")
        N_44A.Text = IIf(IsDBNull(Rd("tb1_N_44A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_44A")), "0")
        N_45A.Text = IIf(IsDBNull(Rd("tb1_N_45A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_45A")), "0")
        N_46A.Text = IIf(IsDBNull(Rd("tb1_N_46A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_46A")), "0")
        N_47A.Text = IIf(IsDBNull(Rd("tb1_N_47A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_47A")), "0")
        N_48A.Text = IIf(IsDBNull(Rd("tb1_N_48A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_48A")), "0")
        N_82.Text = IIf(IsDBNull(Rd("tb1_N_82")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_82")), "0")
        N_83.Text = IIf(IsDBNull(Rd("tb1_N_83")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_83")), "0")
        N_84.Text = IIf(IsDBNull(Rd("tb1_N_84")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_84")), "0")
        N_85.Text = IIf(IsDBNull(Rd("tb1_N_85")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_85")), "0")
        N_91A.Text = IIf(IsDBNull(Rd("tb1_N_91A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_91A")), "0")
        N_92A.Text = IIf(IsDBNull(Rd("tb1_N_92A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_92A")), "0")
        N_93A.Text = IIf(IsDBNull(Rd("tb1_N_93A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_93A")), "0")
        N_94A.Text = IIf(IsDBNull(Rd("tb1_N_94A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_94A")), "0")
        N_111.Text = IIf(IsDBNull(Rd("tb1_N_111")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_111")), "0")
        N_112.Text = IIf(IsDBNull(Rd("tb1_N_112")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_112")), "0")
        N_113.Text = IIf(IsDBNull(Rd("tb1_N_113")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_113")), "0")
        N_114.Text = IIf(IsDBNull(Rd("tb1_N_114")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_114")), "0")
        N_115.Text = IIf(IsDBNull(Rd("tb1_N_115")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_115")), "0")
        ' The three text columns are copied without formatting; null gives an empty string rather
        ' than 0.
        N_901.Text = IIf(IsDBNull(Rd("tb1_N_901")) = False, Rd("tb1_N_901"), "")
        N_902.Text = IIf(IsDBNull(Rd("tb1_N_902")) = False, Rd("tb1_N_902"), "")
        N_903.Text = IIf(IsDBNull(Rd("tb1_N_903")) = False, Rd("tb1_N_903"), "")

        ﾈﾝﾄﾞ.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度"
        ﾈﾝｹﾞﾂ.Text = cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & Val(gﾈﾝｹﾞﾂ.ToString("MM")) & "月"
        年月.Text = "  " + cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度" & " : " & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & gﾈﾝｹﾞﾂ.ToString("M月") & " (" & Val(N_900.Text) & "月診療分)"
        TUKI.Text = gﾈﾝｹﾞﾂ

        '更新チェック用項目にデータセット
        gupdchk(0) = ""
        ' Slot 0 is cleared and slot 1 takes the row's UPDCHK; storing the array in the session is
        ' what lets a later save postback see this stamp.
        gupdchk(1) = Rd("tb1_UPDCHK")
        Session("UpdChk") = gupdchk

        Return True

    End Function

    ''' <summary>
    ''' Normalizes and validates the amount boxes and returns False on the first sign of bad input.
    ''' Full-width characters are narrowed, for example "１２３４" to "1234". A parseable value is
    ''' rewritten with group separators, and an unparseable or empty one is replaced by 0. Every
    ''' field is processed even after a failure, while retc and Obj remember only the first bad
    ''' field so that focus goes there.
    ''' </summary>
    Private Function Gamen_Check() As Boolean
        Dim retc As Boolean = False
        Dim Obj As System.Web.UI.WebControls.TextBox = Nothing

        'チェックエラーでフォーカスセット
        Gamen_Check = True

        ' Example: "1234.4" passes and becomes "1,234"; "abc" and "" fail, the box becomes "0",
        ' and the save stops.
        N_2.Text = StrConv(N_2.Text, vbNarrow)
        If IsNumeric(N_2.Text) = False Then
            ' Assigning the integer 0 stores the text "0", which Sql_Update_Set_01 can parse on a
            ' later save.
            N_2.Text = 0
            ' Only the first failing field, in the order the checks run, is kept for focusing.
            If retc = False Then
                retc = True
                Obj = N_2
            End If
        Else
            N_2.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_2.Text))
        End If
        N_3.Text = StrConv(N_3.Text, vbNarrow)
        If IsNumeric(N_3.Text) = False Then
            N_3.Text = 0
            If retc = False Then
                retc = True
                Obj = N_3
            End If
        Else
            N_3.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_3.Text))
        End If
        N_4.Text = StrConv(N_4.Text, vbNarrow)
        If IsNumeric(N_4.Text) = False Then
            N_4.Text = 0
            If retc = False Then
                retc = True
                Obj = N_4
            End If
        Else
            N_4.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_4.Text))
        End If
        N_5.Text = StrConv(N_5.Text, vbNarrow)
        If IsNumeric(N_5.Text) = False Then
            N_5.Text = 0
            If retc = False Then
                retc = True
                Obj = N_5
            End If
        Else
            N_5.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_5.Text))
        End If
        N_12.Text = StrConv(N_12.Text, vbNarrow)
        If IsNumeric(N_12.Text) = False Then
            N_12.Text = 0
            If retc = False Then
                retc = True
                Obj = N_12
            End If
        Else
            N_12.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_12.Text))
        End If
        N_13.Text = StrConv(N_13.Text, vbNarrow)
        If IsNumeric(N_13.Text) = False Then
            N_13.Text = 0
            If retc = False Then
                retc = True
                Obj = N_13
            End If
        Else
            N_13.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_13.Text))
        End If
        N_14.Text = StrConv(N_14.Text, vbNarrow)
        If IsNumeric(N_14.Text) = False Then
            N_14.Text = 0
            If retc = False Then
                retc = True
                Obj = N_14
            End If
        Else
            N_14.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_14.Text))
        End If
        N_15.Text = StrConv(N_15.Text, vbNarrow)
        If IsNumeric(N_15.Text) = False Then
            N_15.Text = 0
            If retc = False Then
                retc = True
                Obj = N_15
            End If
        Else
            N_15.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_15.Text))
        End If
        N_22.Text = StrConv(N_22.Text, vbNarrow)
        If IsNumeric(N_22.Text) = False Then
            N_22.Text = 0
            If retc = False Then
                retc = True
                Obj = N_22
            End If
        Else
            N_22.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_22.Text))
        End If
        N_23.Text = StrConv(N_23.Text, vbNarrow)
        If IsNumeric(N_23.Text) = False Then
            N_23.Text = 0
            If retc = False Then
                retc = True
                Obj = N_23
            End If
        Else
            N_23.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_23.Text))
        End If
        N_24.Text = StrConv(N_24.Text, vbNarrow)
        If IsNumeric(N_24.Text) = False Then
            N_24.Text = 0
            If retc = False Then
                retc = True
                Obj = N_24
            End If
        Else
            N_24.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_24.Text))
        End If
        N_25.Text = StrConv(N_25.Text, vbNarrow)
        If IsNumeric(N_25.Text) = False Then
            N_25.Text = 0
            If retc = False Then
                retc = True
                Obj = N_25
            End If
        Else
            N_25.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_25.Text))
        End If
        N_32.Text = StrConv(N_32.Text, vbNarrow)
        If IsNumeric(N_32.Text) = False Then
            N_32.Text = 0
            If retc = False Then
                retc = True
                Obj = N_32
            End If
        Else
            N_32.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_32.Text))
        End If
        N_33.Text = StrConv(N_33.Text, vbNarrow)
        If IsNumeric(N_33.Text) = False Then
            N_33.Text = 0
            If retc = False Then
                retc = True
                Obj = N_33
            End If
        Else
            N_33.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_33.Text))
        End If
        N_34.Text = StrConv(N_34.Text, vbNarrow)
        If IsNumeric(N_34.Text) = False Then
            N_34.Text = 0
            If retc = False Then
                retc = True
                Obj = N_34
            End If
        Else
            N_34.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_34.Text))
        End If
        N_35.Text = StrConv(N_35.Text, vbNarrow)
        If IsNumeric(N_35.Text) = False Then
            N_35.Text = 0
            If retc = False Then
                retc = True
                Obj = N_35
            End If
        Else
            N_35.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_35.Text))
        End If
        N_42.Text = StrConv(N_42.Text, vbNarrow)
        If IsNumeric(N_42.Text) = False Then
            N_42.Text = 0
            If retc = False Then
                retc = True
                Obj = N_42
            End If
        Else
            N_42.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_42.Text))
        End If
        N_43.Text = StrConv(N_43.Text, vbNarrow)
        If IsNumeric(N_43.Text) = False Then
            N_43.Text = 0
            If retc = False Then
                retc = True
                Obj = N_43
            End If
        Else
            N_43.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_43.Text))
        End If
        N_44.Text = StrConv(N_44.Text, vbNarrow)
        If IsNumeric(N_44.Text) = False Then
            N_44.Text = 0
            If retc = False Then
                retc = True
                Obj = N_44
            End If
        Else
            N_44.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_44.Text))
        End If
        N_45.Text = StrConv(N_45.Text, vbNarrow)
        If IsNumeric(N_45.Text) = False Then
            N_45.Text = 0
            If retc = False Then
                retc = True
                Obj = N_45
            End If
        Else
            N_45.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_45.Text))
        End If
        N_102.Text = StrConv(N_102.Text, vbNarrow)
        If IsNumeric(N_102.Text) = False Then
            N_102.Text = 0
            If retc = False Then
                retc = True
                Obj = N_102
            End If
        Else
            N_102.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_102.Text))
        End If
        N_103.Text = StrConv(N_103.Text, vbNarrow)
        If IsNumeric(N_103.Text) = False Then
            N_103.Text = 0
            If retc = False Then
                retc = True
                Obj = N_103
            End If
        Else
            N_103.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_103.Text))
        End If
        N_104.Text = StrConv(N_104.Text, vbNarrow)
        If IsNumeric(N_104.Text) = False Then
            N_104.Text = 0
            If retc = False Then
                retc = True
                Obj = N_104
            End If
        Else
            N_104.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_104.Text))
        End If
        N_105.Text = StrConv(N_105.Text, vbNarrow)
        If IsNumeric(N_105.Text) = False Then
            N_105.Text = 0
            If retc = False Then
                retc = True
                Obj = N_105
            End If
        Else
            N_105.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_105.Text))
        End If
        N_52.Text = StrConv(N_52.Text, vbNarrow)
        If IsNumeric(N_52.Text) = False Then
            N_52.Text = 0
            If retc = False Then
                retc = True
                Obj = N_52
            End If
        Else
            N_52.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_52.Text))
        End If
        N_53.Text = StrConv(N_53.Text, vbNarrow)
        If IsNumeric(N_53.Text) = False Then
            N_53.Text = 0
            If retc = False Then
                retc = True
                Obj = N_53
            End If
        Else
            N_53.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_53.Text))
        End If
        N_54.Text = StrConv(N_54.Text, vbNarrow)
        If IsNumeric(N_54.Text) = False Then
            N_54.Text = 0
            If retc = False Then
                retc = True
                Obj = N_54
            End If
        Else
            N_54.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_54.Text))
        End If
        N_55.Text = StrConv(N_55.Text, vbNarrow)
        If IsNumeric(N_55.Text) = False Then
            N_55.Text = 0
            If retc = False Then
                retc = True
                Obj = N_55
            End If
        Else
            N_55.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_55.Text))
        End If
        N_62.Text = StrConv(N_62.Text, vbNarrow)
        If IsNumeric(N_62.Text) = False Then
            N_62.Text = 0
            If retc = False Then
                retc = True
                Obj = N_62
            End If
        Else
            N_62.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_62.Text))
        End If
        N_63.Text = StrConv(N_63.Text, vbNarrow)
        If IsNumeric(N_63.Text) = False Then
            N_63.Text = 0
            If retc = False Then
                retc = True
                Obj = N_63
            End If
        Else
            N_63.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_63.Text))
        End If
        N_64.Text = StrConv(N_64.Text, vbNarrow)
        If IsNumeric(N_64.Text) = False Then
            N_64.Text = 0
            If retc = False Then
                retc = True
                Obj = N_64
            End If
        Else
            N_64.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_64.Text))
        End If
        N_65.Text = StrConv(N_65.Text, vbNarrow)
        If IsNumeric(N_65.Text) = False Then
            N_65.Text = 0
            If retc = False Then
                retc = True
                Obj = N_65
            End If
        Else
            N_65.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_65.Text))
        End If
        N_41A.Text = StrConv(N_41A.Text, vbNarrow)
        If IsNumeric(N_41A.Text) = False Then
            N_41A.Text = 0
            If retc = False Then
                retc = True
                Obj = N_41A
            End If
        Else
            N_41A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_41A.Text))
        End If
        N_42A.Text = StrConv(N_42A.Text, vbNarrow)
        If IsNumeric(N_42A.Text) = False Then
            N_42A.Text = 0
            If retc = False Then
                retc = True
                Obj = N_42A
            End If
        Else
            N_42A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_42A.Text))
        End If
        N_43A.Text = StrConv(N_43A.Text, vbNarrow)
        If IsNumeric(N_43A.Text) = False Then
            N_43A.Text = 0
            If retc = False Then
                retc = True
                Obj = N_43A
            End If
        Else
            N_43A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_43A.Text))
        End If
        N_44A.Text = StrConv(N_44A.Text, vbNarrow)
        If IsNumeric(N_44A.Text) = False Then
            N_44A.Text = 0
            If retc = False Then
                retc = True
                Obj = N_44A
            End If
        Else
            N_44A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_44A.Text))
        End If
        N_45A.Text = StrConv(N_45A.Text, vbNarrow)
        If IsNumeric(N_45A.Text) = False Then
            N_45A.Text = 0
            If retc = False Then
                retc = True
                Obj = N_45A
            End If
        Else
            N_45A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_45A.Text))
        End If
        N_46A.Text = StrConv(N_46A.Text, vbNarrow)
        If IsNumeric(N_46A.Text) = False Then
            N_46A.Text = 0
            If retc = False Then
                retc = True
                Obj = N_46A
            End If
        Else
            N_46A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_46A.Text))
        End If
        N_47A.Text = StrConv(N_47A.Text, vbNarrow)
        If IsNumeric(N_47A.Text) = False Then
            N_47A.Text = 0
            If retc = False Then
                retc = True
                Obj = N_47A
            End If
        Else
            N_47A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_47A.Text))
        End If
        N_48A.Text = StrConv(N_48A.Text, vbNarrow)
        If IsNumeric(N_48A.Text) = False Then
            N_48A.Text = 0
            If retc = False Then
                retc = True
                Obj = N_48A
            End If
        Else
            N_48A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_48A.Text))
        End If
        N_82.Text = StrConv(N_82.Text, vbNarrow)
        If IsNumeric(N_82.Text) = False Then
            N_82.Text = 0
            If retc = False Then
                retc = True
                Obj = N_82
            End If
        Else
            N_82.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_82.Text))
        End If
        N_83.Text = StrConv(N_83.Text, vbNarrow)
        If IsNumeric(N_83.Text) = False Then
            N_83.Text = 0
            If retc = False Then
                retc = True
                Obj = N_83
            End If
        Else
            N_83.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_83.Text))
        End If
        N_84.Text = StrConv(N_84.Text, vbNarrow)
        If IsNumeric(N_84.Text) = False Then
            N_84.Text = 0
            If retc = False Then
                retc = True
                Obj = N_84
            End If
        Else
            N_84.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_84.Text))
        End If
        N_85.Text = StrConv(N_85.Text, vbNarrow)
        If IsNumeric(N_85.Text) = False Then
            N_85.Text = 0
            If retc = False Then
                retc = True
                Obj = N_85
            End If
        Else
            N_85.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_85.Text))
        End If
        N_111.Text = StrConv(N_111.Text, vbNarrow)
        If IsNumeric(N_111.Text) = False Then
            N_111.Text = 0
            If retc = False Then
                retc = True
                Obj = N_111
            End If
        Else
            N_111.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_111.Text))
        End If
        N_112.Text = StrConv(N_112.Text, vbNarrow)
        If IsNumeric(N_112.Text) = False Then
            N_112.Text = 0
            If retc = False Then
                retc = True
                Obj = N_112
            End If
        Else
            N_112.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_112.Text))
        End If
        N_113.Text = StrConv(N_113.Text, vbNarrow)
        If IsNumeric(N_113.Text) = False Then
            N_113.Text = 0
            If retc = False Then
                retc = True
                Obj = N_113
            End If
        Else
            N_113.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_113.Text))
        End If
        N_114.Text = StrConv(N_114.Text, vbNarrow)
        If IsNumeric(N_114.Text) = False Then
            N_114.Text = 0
            If retc = False Then
                retc = True
                Obj = N_114
            End If
        Else
            N_114.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_114.Text))
        End If
        N_115.Text = StrConv(N_115.Text, vbNarrow)
        If IsNumeric(N_115.Text) = False Then
            N_115.Text = 0
            If retc = False Then
                retc = True
                Obj = N_115
            End If
        Else
            N_115.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_115.Text))
        End If
        ' The free-text fields are not numeric; they are cut to each box's MaxLength before being
        ' quoted into the UPDATE.
        N_901.Text = cm.StrCut(N_901.Text, N_901.MaxLength)
        N_902.Text = cm.StrCut(N_902.Text, N_902.MaxLength)
        N_903.Text = cm.StrCut(N_903.Text, N_903.MaxLength)

        ' The reformatted and zeroed values stay in the boxes, so the user sees the corrections
        ' together with the alert.
        If retc = True Then
            JMsgBox("データチェック", "入力内容を確認して下さい。")
            Obj.Focus()
            Gamen_Check = False
        End If

    End Function

    ''' <summary>
    ''' Builds the UPDATE from the text now in the controls, so Gamen_Check must have run for
    ''' Decimal.Parse to succeed. Decimal.Parse accepts the group separators Gamen_Check added, and
    ''' ToString writes the plain number back, so "1,234" appears as 1234 in the SQL.
    ''' </summary>
    Private Function Sql_Update_Set_01() As String
        Dim wSql As String = "UPDATE 別表N SET "
        wSql = wSql & " N_900 =  " & Decimal.Parse(N_900.Text).ToString
        wSql = wSql & ",N_2 =  " & Decimal.Parse(N_2.Text).ToString
        wSql = wSql & ",N_3 =  " & Decimal.Parse(N_3.Text).ToString
        wSql = wSql & ",N_4 =  " & Decimal.Parse(N_4.Text).ToString
        wSql = wSql & ",N_5 =  " & Decimal.Parse(N_5.Text).ToString
        wSql = wSql & ",N_12 =  " & Decimal.Parse(N_12.Text).ToString
        wSql = wSql & ",N_13 =  " & Decimal.Parse(N_13.Text).ToString
        wSql = wSql & ",N_14 =  " & Decimal.Parse(N_14.Text).ToString
        wSql = wSql & ",N_15 =  " & Decimal.Parse(N_15.Text).ToString
        wSql = wSql & ",N_22 =  " & Decimal.Parse(N_22.Text).ToString
        wSql = wSql & ",N_23 =  " & Decimal.Parse(N_23.Text).ToString
        wSql = wSql & ",N_24 =  " & Decimal.Parse(N_24.Text).ToString
        wSql = wSql & ",N_25 =  " & Decimal.Parse(N_25.Text).ToString
        wSql = wSql & ",N_32 =  " & Decimal.Parse(N_32.Text).ToString
        wSql = wSql & ",N_33 =  " & Decimal.Parse(N_33.Text).ToString
        wSql = wSql & ",N_34 =  " & Decimal.Parse(N_34.Text).ToString
        wSql = wSql & ",N_35 =  " & Decimal.Parse(N_35.Text).ToString
        wSql = wSql & ",N_42 =  " & Decimal.Parse(N_42.Text).ToString
        wSql = wSql & ",N_43 =  " & Decimal.Parse(N_43.Text).ToString
        wSql = wSql & ",N_44 =  " & Decimal.Parse(N_44.Text).ToString
        wSql = wSql & ",N_45 =  " & Decimal.Parse(N_45.Text).ToString
        wSql = wSql & ",N_102 =  " & Decimal.Parse(N_102.Text).ToString
        wSql = wSql & ",N_103 =  " & Decimal.Parse(N_103.Text).ToString
        wSql = wSql & ",N_104 =  " & Decimal.Parse(N_104.Text).ToString
        wSql = wSql & ",N_105 =  " & Decimal.Parse(N_105.Text).ToString
        wSql = wSql & ",N_52 =  " & Decimal.Parse(N_52.Text).ToString
        wSql = wSql & ",N_53 =  " & Decimal.Parse(N_53.Text).ToString
        wSql = wSql & ",N_54 =  " & Decimal.Parse(N_54.Text).ToString
        wSql = wSql & ",N_55 =  " & Decimal.Parse(N_55.Text).ToString
        wSql = wSql & ",N_62 =  " & Decimal.Parse(N_62.Text).ToString
        wSql = wSql & ",N_63 =  " & Decimal.Parse(N_63.Text).ToString
        wSql = wSql & ",N_64 =  " & Decimal.Parse(N_64.Text).ToString
        wSql = wSql & ",N_65 =  " & Decimal.Parse(N_65.Text).ToString
        wSql = wSql & ",N_41A =  " & Decimal.Parse(N_41A.Text).ToString
        wSql = wSql & ",N_42A =  " & Decimal.Parse(N_42A.Text).ToString
        wSql = wSql & ",N_43A =  " & Decimal.Parse(N_43A.Text).ToString
        wSql = wSql & ",N_44A =  " & Decimal.Parse(N_44A.Text).ToString
        wSql = wSql & ",N_45A =  " & Decimal.Parse(N_45A.Text).ToString
        wSql = wSql & ",N_46A =  " & Decimal.Parse(N_46A.Text).ToString
        wSql = wSql & ",N_47A =  " & Decimal.Parse(N_47A.Text).ToString
        wSql = wSql & ",N_48A =  " & Decimal.Parse(N_48A.Text).ToString
        wSql = wSql & ",N_82 =  " & Decimal.Parse(N_82.Text).ToString
        wSql = wSql & ",N_83 =  " & Decimal.Parse(N_83.Text).ToString
        wSql = wSql & ",N_84 =  " & Decimal.Parse(N_84.Text).ToString
        wSql = wSql & ",N_85 =  " & Decimal.Parse(N_85.Text).ToString
        wSql = wSql & ",N_91A =  " & Decimal.Parse(N_91A.Text).ToString
        wSql = wSql & ",N_92A =  " & Decimal.Parse(N_92A.Text).ToString
        wSql = wSql & ",N_93A =  " & Decimal.Parse(N_93A.Text).ToString
        wSql = wSql & ",N_94A =  " & Decimal.Parse(N_94A.Text).ToString
        wSql = wSql & ",N_111 =  " & Decimal.Parse(N_111.Text).ToString
        wSql = wSql & ",N_112 =  " & Decimal.Parse(N_112.Text).ToString
        wSql = wSql & ",N_113 =  " & Decimal.Parse(N_113.Text).ToString
        wSql = wSql & ",N_114 =  " & Decimal.Parse(N_114.Text).ToString
        wSql = wSql & ",N_115 =  " & Decimal.Parse(N_115.Text).ToString
        ' The free-text values go through cm.SanitizeSQL before being placed inside single quotes.
        wSql = wSql & ",N_901 = '" & cm.SanitizeSQL(N_901.Text) & "'"
        wSql = wSql & ",N_902 = '" & cm.SanitizeSQL(N_902.Text) & "'"
        wSql = wSql & ",N_903 = '" & cm.SanitizeSQL(N_903.Text) & "'"
        ' Writes the new stamp prepared in Data_Update's slot 0.
        wSql = wSql & ",UPDCHK = '" & gupdchk(0) & "'"
        wSql = wSql & "  where  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & " = TCD and  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & " = HCD and   '" & gﾈﾝｹﾞﾂ & "' = TUKI  and  区分 =  " & gikbn1 & " And DIV = " & gdiv
        ' The stamp condition makes this an optimistic lock: no row matches if UPDCHK changed
        ' since slot 1 was read.
        wSql = wSql & " AND UPDCHK = '" & gupdchk(1) & "';"
        Return wSql

    End Function

    ''' <summary>
    ''' Save flow: validate, keep a copy of the stamps, then update and read the row again in one
    ''' transaction. On success the back button's confirm is removed. On failure the copy is
    ''' restored, so a retry compares against the stamp from before this attempt.
    ''' </summary>
    Protected Sub 登録ボタン_Click(sender As Object, e As EventArgs) Handles 登録ボタン.Click
        Dim db1 As New OdbcDbIf
        ' Nine slots, matching gupdchk's length, for the copy taken before updating.
        Dim SaveUpdChk(8) As String
        '自分メソッド名取得
        Dim MethodName As String = System.Reflection.MethodBase.GetCurrentMethod().Name

        'チェック
        If Gamen_Check() = False Then
            ' A validation failure does no database work; Gamen_Check has already registered its
            ' alert.
            Exit Sub
        End If

        'データの更新
        Array.Copy(gupdchk, SaveUpdChk, 9)

        ' SaveUpdChk now holds the stamps as they were before Data_Update overwrites slots 0 and
        ' 1.
        Try
            db1.Connect("kokuho")
            db1.BeginTransaction()          'トランザクション開始

            ' Return values are ignored; both methods report failure by throwing, which lands in
            ' the Catch below.
            Data_Update(db1)
            Data_Set(db1)
            ' Committing after Data_Set means the screen and the session already hold the stamp
            ' being committed.
            db1.CommitTransaction()         'トランザクション終了
            戻るボタン.OnClientClick = ""

            ' JMsgBox registers under a fixed script key, so the first message registered in a
            ' request is the one the browser shows.
            JMsgBox("データ登録", "入力したデータを登録しました。")
            'フォーカス設定
            戻るボタン.Focus()

        Catch ex As Exception
            ' Restored slot 1 still matches the database after the rollback; slot 0 is blanked
            ' because its stamp was never committed.
            Array.Copy(SaveUpdChk, gupdchk, 9)
            gupdchk(0) = String.Empty
            Session("UpdChk") = gupdchk
            db1.RollbackTransaction()       'ロールバック

            Dim ipaddress = Web.HttpContext.Current.Request.UserHostAddress
            Dim browser = Request.Browser.Browser & Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, ipaddress, browser, guserid, "別N画面12", MethodName, ex.Source, ex.Message))
            JMsgBox(MethodName, ex.Message)
            Exit Sub
        Finally
            ' Disconnect runs after either commit or rollback, including when the Catch leaves the
            ' sub.
            db1.Disconnect()
        End Try

    End Sub

    ''' <summary>
    ''' Leaves the page. An empty OnClientClick means a save succeeded while this page was open,
    ''' because 登録ボタン_Click clears it and the button keeps the value through view state; otherwise
    ''' leaving counts as a cancel.
    ''' </summary>
    Protected Sub 戻るボタン_Click(sender As Object, e As EventArgs) Handles 戻るボタン.Click
        Dim msg As String = "入力処理"     '20120725
        Dim gKISAI As Integer = 0
        Dim sKBN As String = ""

        msg = msg & "　別表Ｎ表"
        ' sKBN names the 東単有無表 column checked before deleting on cancel.
        sKBN = "FLG03"

        ' Each 区分 from 0 to 5 adds its label and maps to gKISAI = 20 + 区分, so 3 gives 23. Any
        ' other value leaves gKISAI at 0 and the message without a suffix.
        Select Case gikbn1
            Case 0
                msg = msg & "（全体）"     '20120725
                gKISAI = 20
            Case 1
                msg = msg & "（一般分）"     '20120725
                gKISAI = 21
            Case 2
                msg = msg & "（70一般）"     '20120725
                gKISAI = 22
            Case 3
                msg = msg & "（70現役）"     '20120725
                gKISAI = 23
            Case 4
                msg = msg & "（未就学）"     '20120725
                gKISAI = 24
            Case 5
                msg = msg & "（前高齢）"     '20120725
                gKISAI = 25
        End Select
        If 戻るボタン.OnClientClick = "" Then
            Dim tan As New TanClass
            ' The last argument is 1 only for 区分 4, otherwise 0.
            tan.TTS画(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, If(gikbn1 = 4, 1, 0))
            'ログ出力
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報", msg, "")
        Else
            Dim db1 As New OdbcDbIf
            ' On cancel this row is deleted with DIV fixed at 0, not gdiv.
            Dim sql As String = "Delete From 別表N Where TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = 0 And 区分 = " & gikbn1 & ";"
            ' The delete runs only when the FLG03 lookup in 東単有無表 for this month, prefecture,
            ' insurer and DIV gKISAI returns 0.
            If cm.Refer2("東単有無表", sKBN, "TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & gKISAI, "") = 0 Then
                Try
                    db1.Connect("kokuho")
                    db1.ExecuteSql5(sql, -1)
                Finally
                    ' Disconnect and Dispose run even if the delete throws; the exception itself
                    ' is not caught here.
                    db1.Disconnect()
                    db1.Dispose()
                End Try
            End If
            'ログ出力
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報", msg & "（キャンセル）", "")
        End If
        ' Response.Redirect ends the response, so nothing after it runs.
        If gmenu = "" Then
            Response.Redirect("TGMENU.aspx")
        Else
            Response.Redirect(gmenu)
        End If

    End Sub

    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")
        Dim scriptKey As Integer = New System.Random().Next(99999)
        ClientScript.RegisterStartupScript(Me.GetType(), "Key" & scriptKey.ToString("00000"), "<script type='text/javascript'>window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>")
    End Sub

    ''' <summary>
    ''' Shows an alert on the next render. pMsg2 loses CR, LF and both quote characters so it fits
    ''' inside the single-quoted JavaScript string, while pMsg1 is inserted unchanged. The two parts
    ''' are joined by a \n escape, so the alert shows them on two lines, and the fixed key Mess1
    ''' makes later calls in the same request add nothing.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        '改行文字の削除（\r and\nをCrLfコード(vbCrLf)より前に追加するとエラーになるため）
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        'ｽｸﾘﾌﾟﾄに渡すﾒｯｾｰｼﾞはｼﾝｸﾞﾙｸｵｰﾃｰｼｮﾝにしないとエラーになり、javaで改行する時は\n
        ClientScript.RegisterClientScriptBlock(Me.GetType(), "Mess1", "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>")
        Exit Sub
    End Sub

    ''' <summary>
    ''' Locks fields by 区分 and gives them one fixed background color. 区分 2, 3, 4 and 5 lock N_2 to
    ''' N_5 and N_41A to N_48A, while 2, 3 and 5 also lock N_52 to N_55 and N_62 to N_65. So 区分 4
    ''' keeps those last eight editable, and 0 and 1 lock nothing. Locked boxes still pass through
    ''' Gamen_Check and are written back by the UPDATE.
    ''' </summary>
    Private Sub ReadOnlySet()
        If gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 4 Or gikbn1 = 5 Then
            N_2.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_2.ReadOnly = True
            N_3.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_3.ReadOnly = True
            N_4.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_4.ReadOnly = True
            N_5.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_5.ReadOnly = True
            N_41A.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_41A.ReadOnly = True
            N_42A.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_42A.ReadOnly = True
            N_43A.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_43A.ReadOnly = True
            N_44A.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_44A.ReadOnly = True
            N_45A.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_45A.ReadOnly = True
            N_46A.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_46A.ReadOnly = True
            N_47A.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_47A.ReadOnly = True
            N_48A.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_48A.ReadOnly = True
        End If
        ' 区分 4 is left out here, so its N_52 to N_65 boxes stay editable.
        If gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5 Then
            N_52.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_52.ReadOnly = True
            N_53.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_53.ReadOnly = True
            N_54.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_54.ReadOnly = True
            N_55.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_55.ReadOnly = True
            N_62.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_62.ReadOnly = True
            N_63.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_63.ReadOnly = True
            N_64.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_64.ReadOnly = True
            N_65.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_65.ReadOnly = True
        End If
    End Sub
End Class
End Namespace
