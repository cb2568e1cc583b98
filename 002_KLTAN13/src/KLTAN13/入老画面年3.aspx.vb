' Shows and edits one yearly 入所老人年 row, chosen by prefecture code, insurer code, fiscal year and
' division from the session's Param_Struct. On first load, Page_Load fills the headings and calls
' Data_Set, which runs Sql_Select_Set and copies the row into the text boxes through Gamen_Set.
' The register button runs Gamen_Check to normalise the input and recompute the read-only totals,
' then runs Data_Update and Data_Set again inside one transaction. An UPDCHK token kept in
' Session("UpdChk") acts as an optimistic lock: the UPDATE matches the row only while its token
' still equals the one last read, and it writes a new token. The back button either runs a
' follow-up calculation, when data was registered on this page, or may delete a row; in both cases
' it then redirects to the menu.
Imports System.Data.Odbc
Imports System.Web.UI.WebControls

Namespace KLTAN13
Public Class 入老画面年3
    Inherits System.Web.UI.Page

    ' Used by Gamen_Check in place of the runtime IsNumeric. It accepts exactly the text that
    ' Decimal.Parse reads with the current culture, so every field that passes can be formatted.
    Private Shared Function IsNumeric(ByVal value As String) As Boolean
        ' A blank field fails TryParse, so Gamen_Check resets it to 0 and flags it. Text this page
        ' already formatted with group separators, such as "1,234", passes, because the default
        ' number style accepts thousands separators.
        Dim d As Decimal
        Return Decimal.TryParse(value, d)
    End Function

    '共通クラスのインスタンス作成
    Private cm As New ClsCommon()
    '引き渡しパラメタ構造体の作成
    Private pm As New ClsCommon.Param_Struct

    '2015/06/19 排他制御対応
    Dim gupdchk() As String = {"", "", "", "", "", "", "", "", ""}

    ''' <summary>
    ''' Page_Load reloads these fields from the session parameters on every request, including
    ''' postbacks, so the handlers and SQL builders below can read them directly.
    ''' </summary>
    Private guserid As String
    Private gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Private gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    Private gﾈﾝｹﾞﾂ As Date  'YYYY/MM/DD
    Private gﾈﾝﾄﾞ As Date
    Private gdiv As Integer
    Private gmenu As String
    Private gikbn1 As Integer
    Private gikbn2 As Integer
    Private gikbn3 As Integer
    Private gskbn1 As String
    Private gskbn2 As String
    Private gskbn3 As String

    Private gchkkey As String

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim ctl_ As Object
        Dim ctl__ As Object

        'タイムアウト確認
        If Session("Param") Is Nothing Then
            ' With a single argument, Redirect ends the response, so the cast below never runs
            ' against a missing session entry.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            'Session情報取得
            Me.pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If

        '引数の取得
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

        ' Concatenates the year as four digits, year and month as six digits, then the prefecture,
        ' insurer and division codes zero-padded to 2, 3 and 2 digits; for example, codes 7, 5 and
        ' 3 add "07", "005" and "03".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        '2015/06/19 排他制御対応
        If Session("UpdChk") Is Nothing = False Then
            ' Slot 0 holds the new token being written and slot 1 holds the token last read from
            ' the row. Because the array lives in the session between requests, Data_Update can
            ' compare against the value Gamen_Set stored on an earlier request.
            gupdchk = CType(Session("UpdChk"), String())
        End If

        ' Setup runs only on the first request, and the controls keep these settings across
        ' postbacks through view state. The confirm text on the back button doubles as a flag:
        ' 登録ボタン_Click clears it after a successful save, and 戻るボタン_Click tests whether it is
        ' empty.
        If Not IsPostBack Then
            '2015/06/19 排他制御対応
            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"
            ' These five boxes hold totals that Gamen_Check computes from other fields, so they
            ' are not typed into.
            W5.ReadOnly = True
            W57.ReadOnly = True
            W63.ReadOnly = True
            W28.ReadOnly = True
            W35.ReadOnly = True

            '初期処理
            W1.Attributes.Add("onfocus", "this.select();")
            ' Selecting the whole content on focus lets a typed value replace the shown number
            ' instead of being appended to it.
            W51.Attributes.Add("onfocus", "this.select();")
            W4.Attributes.Add("onfocus", "this.select();")
            W5.Attributes.Add("onfocus", "this.select();")
            W52.Attributes.Add("onfocus", "this.select();")
            W6.Attributes.Add("onfocus", "this.select();")
            W97.Attributes.Add("onfocus", "this.select();")
            W7.Attributes.Add("onfocus", "this.select();")
            W8.Attributes.Add("onfocus", "this.select();")
            W53.Attributes.Add("onfocus", "this.select();")
            W54.Attributes.Add("onfocus", "this.select();")
            W55.Attributes.Add("onfocus", "this.select();")
            W56.Attributes.Add("onfocus", "this.select();")
            W57.Attributes.Add("onfocus", "this.select();")
            W59.Attributes.Add("onfocus", "this.select();")
            W60.Attributes.Add("onfocus", "this.select();")
            W61.Attributes.Add("onfocus", "this.select();")
            W62.Attributes.Add("onfocus", "this.select();")
            W63.Attributes.Add("onfocus", "this.select();")
            W65.Attributes.Add("onfocus", "this.select();")
            W25.Attributes.Add("onfocus", "this.select();")
            W26.Attributes.Add("onfocus", "this.select();")
            W27.Attributes.Add("onfocus", "this.select();")
            W28.Attributes.Add("onfocus", "this.select();")
            W30.Attributes.Add("onfocus", "this.select();")
            W32.Attributes.Add("onfocus", "this.select();")
            W33.Attributes.Add("onfocus", "this.select();")
            W34.Attributes.Add("onfocus", "this.select();")
            W35.Attributes.Add("onfocus", "this.select();")
            W37.Attributes.Add("onfocus", "this.select();")

            ' The three free-text boxes get the same select-on-focus behaviour; Gamen_Check
            ' truncates rather than parses them.
            W901.Attributes.Add("onfocus", "this.select();")
            W902.Attributes.Add("onfocus", "this.select();")
            W903.Attributes.Add("onfocus", "this.select();")

            '年度
            年度.Text = "　" & cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度"

            '都道府県名
            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            ' The two-digit code text is spliced into the condition as written; for code 7 the
            ' condition becomes "TCD = 07".
            TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " + TCD.Text, "")

            '保険者名）
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            ' The insurer name lookup needs both codes, because the condition filters on TCD and
            ' HCD together.
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " + TCD.Text + " And HCD = " + HCD.Text, "")

            'データセット
            Call Data_Set()

            'ページ初期フォーカス
            For Each ctl_ In Me.Page.Controls
                ' Walks only two levels of the control tree and focuses the first visible,
                ' editable TextBox in each container. Exit For leaves only the inner loop, so a
                ' later container can call Focus again. The members are reached through late
                ' binding on Object.
                For Each ctl__ In ctl_.Controls
                    If ctl__.GetType().ToString() = "System.Web.UI.WebControls.TextBox" Then
                        If ctl__.Visible = True And ctl__.ReadOnly = False Then
                            ctl__.Focus()
                            Exit For
                        End If
                    End If
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Read used on first load. It opens and closes its own connection, shows any error as an alert
    ''' instead of throwing, and returns False in that case.
    ''' </summary>
    Private Function Data_Set() As Boolean
        Dim myReader As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim db As OdbcDbIf = New OdbcDbIf
        Data_Set = False

        'データ取得
        strSQL = Sql_Select_Set()

        Try
            db.Connect("kokuho")

            myReader = db.ExecuteSql2(strSQL, -1)


            ' When no row matches, it still returns True; the boxes keep their markup values and
            ' the session token is not refreshed.
            If myReader.HasRows Then
                myReader.Read()
                Call Gamen_Set(myReader)
            End If

            Return True

        Catch ex As Exception
            ' The error stays on the page as an alert, and the Finally block still disconnects and
            ' disposes the reader.
            JMsgBox("Data_Set", ex.Message)
        Finally
            db.Disconnect()
            If Not myReader Is Nothing Then
                myReader.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Overload used after an update. It runs on the caller's connection and transaction, so the
    ''' reread sees the uncommitted UPDATE; on failure it logs the error and rethrows so the caller
    ''' rolls back.
    ''' </summary>
    Private Function Data_Set(db As OdbcDbIf) As Boolean
        Dim myReader As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim fname As String = System.Reflection.MethodBase.GetCurrentMethod.Name

        Data_Set = False

        'データ取得
        strSQL = Sql_Select_Set()

        Try
            myReader = db.ExecuteSql2(strSQL, -1)

            If myReader.HasRows Then
                myReader.Read()
                Call Gamen_Set(myReader)
            End If

            ' Closes the reader before returning, so it is not left open on the connection that
            ' the caller still uses to commit.
            myReader.Dispose()

            Return True

            '例外時の処理
        Catch ex As Exception
            If myReader IsNot Nothing Then myReader.Dispose()
            Dim IpAdd As String = Web.HttpContext.Current.Request.UserHostAddress
            Dim Brow As String = Request.Browser.Browser & Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, IpAdd, Brow, guserid, "入老画面年3", fname, ex.Source, ex.Message))

            ' Rethrowing lets 登録ボタン_Click reach its Catch, where it restores the token array and
            ' rolls back.
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Writes the screen values with an optimistic lock. It makes a new token, updates only if the
    ''' row still carries the token last read, and on success makes the new token the expected one
    ''' for the next save.
    ''' </summary>
    Private Function Data_Update(db As OdbcDbIf) As Boolean
        Dim strSQL As String = ""
        Dim fname As String = System.Reflection.MethodBase.GetCurrentMethod.Name
        Dim dtnow As Date = DateTime.Now

        Data_Update = False

        '2015/06/19 更新データ識別文字列作成
        gupdchk(0) = dtnow.ToString("yyyy/MM/dd HH:mm:ss") & dtnow.Millisecond
        ' The date-time pattern yields 19 characters, and the millisecond digits are appended
        ' after it. Cutting to 20 keeps only the first millisecond digit; for millisecond 457 the
        ' token ends in the seconds followed by "4".
        gupdchk(0) = gupdchk(0).Substring(0, 20)

        'データ更新
        Try
            'データの更新
            strSQL = Sql_Update_Set_01()

            ' Zero affected rows means the row's UPDCHK no longer equals gupdchk(1), or no row
            ' matched; throwing makes the caller roll back and show the message.
            If db.ExecuteSql5(strSQL, -1) = 0 Then
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            End If

            ' Saved to the session right away, so a later save compares against the token just
            ' written even if the reread does not refresh it.
            gupdchk(1) = gupdchk(0)
            Session("UpdChk") = gupdchk

            Return True

            '例外時の処理
        Catch ex As Exception
            Dim IpAdd As String = Web.HttpContext.Current.Request.UserHostAddress
            Dim Brow As String = Request.Browser.Browser & Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, IpAdd, Brow, guserid, "入老画面年3", fname, ex.Source, ex.Message))

            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Builds the single-row SELECT used by both Data_Set overloads. The tb1_ aliases are the
    ''' column names Gamen_Set reads, so a column added here also needs a matching read there.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        'Select文の設定
        Dim strSQL As String = ""
        strSQL = "select "

        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.DIV as tb1_DIV"
        strSQL += ",tb1.W902 as tb1_W902"
        strSQL += ",tb1.W903 as tb1_W903"
        strSQL += ",tb1.W901 as tb1_W901"
        strSQL += ",tb1.W1 as tb1_W1"
        strSQL += ",tb1.W51 as tb1_W51"
        strSQL += ",tb1.W4 as tb1_W4"
        strSQL += ",tb1.W6 as tb1_W6"
        strSQL += ",tb1.W97 as tb1_W97"
        strSQL += ",tb1.W7 as tb1_W7"
        strSQL += ",tb1.W8 as tb1_W8"
        strSQL += ",tb1.W53 as tb1_W53"
        strSQL += ",tb1.W54 as tb1_W54"
        strSQL += ",tb1.W55 as tb1_W55"
        strSQL += ",tb1.W56 as tb1_W56"
        strSQL += ",tb1.W59 as tb1_W59"
        strSQL += ",tb1.W60 as tb1_W60"
        strSQL += ",tb1.W61 as tb1_W61"
        strSQL += ",tb1.W62 as tb1_W62"
        strSQL += ",tb1.W65 as tb1_W65"
        strSQL += ",tb1.W25 as tb1_W25"
        strSQL += ",tb1.W26 as tb1_W26"
        strSQL += ",tb1.W27 as tb1_W27"
        strSQL += ",tb1.W30 as tb1_W30"
        strSQL += ",tb1.W32 as tb1_W32"
        strSQL += ",tb1.W33 as tb1_W33"
        strSQL += ",tb1.W34 as tb1_W34"
        strSQL += ",tb1.W37 as tb1_W37"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.W5 as tb1_W5"
        strSQL += ",tb1.W52 as tb1_W52"
        strSQL += ",tb1.W57 as tb1_W57"
        strSQL += ",tb1.W63 as tb1_W63"
        strSQL += ",tb1.W28 as tb1_W28"
        strSQL += ",tb1.W35 as tb1_W35"
        strSQL += ",tb1.UPDCHK as tb1_UPDCHK"

        strSQL += " from 入所老人年 as tb1"

        '2015/06/22 老人画面は診療年報への登録はNO
        strSQL = strSQL + "  where  " + gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString + " = tb1.TCD " +
                        " and   " + gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString + " = tb1.HCD " +
                        " and   '" + gﾈﾝﾄﾞ + "'= tb1.NENDO " +
                        " and  tb1.HCD between 001 and 887 And tb1.DIV = " & gdiv

        ' The row is filtered by prefecture, insurer, fiscal year and division, and HCD is limited
        ' to 001–887, so an insurer code outside that range finds no row.
        strSQL = strSQL + ";"
        Return strSQL

    End Function

    ''' <summary>
    ''' Copies one reader row into the boxes and records its UPDCHK as the token the next UPDATE
    ''' must match. It expects the reader to be positioned on a row by the caller.
    ''' </summary>
    Private Function Gamen_Set(Rd As OdbcDataReader) As Boolean
        '画面項目へ出力

        W1.Text = IIf(Not IsDBNull(Rd("tb1_W1")), String.Format("{0:###,###,###,##0}", (Rd("tb1_W1"))), "0")
        ' Every numeric box uses the same rule: NULL shows "0", and a value shows with group
        ' separators and no decimals. For example, 1234567 shows "1,234,567" and 0 shows "0"
        ' because of the final 0 placeholder.
        W51.Text = IIf(Not IsDBNull(Rd("tb1_W51")), String.Format("{0:###,###,###,##0}", (Rd("tb1_W51"))), "0")
        W4.Text = IIf(Not IsDBNull(Rd("tb1_W4")), String.Format("{0:###,###,###,##0}", (Rd("tb1_W4"))), "0")
        W5.Text = IIf(Not IsDBNull(Rd("tb1_W5")), String.Format("{0:###,###,###,##0}", (Rd("tb1_W5"))), "0")
        W52.Text = IIf(Not IsDBNull(Rd("tb1_W52")), String.Format("{0:###,###,###,##0}", (Rd("tb1_W52"))), "0")
        W6.Text = IIf(Not IsDBNull(Rd("tb1_W6")), String.Format("{0:###,###,###,##0}", (Rd("tb1_W6"))), "0")
        W97.Text = IIf(Not IsDBNull(Rd("tb1_W97")), String.Format("{0:###,###,###,##0}", (Rd("tb1_W97"))), "0")
        W7.Text = IIf(Not IsDBNull(Rd("tb1_W7")), String.Format("{0:###,###,###,##0}", (Rd("tb1_W7"))), "0")
        W8.Text = IIf(Not IsDBNull(Rd("tb1_W8")), String.Format("{0:###,###,###,##0}", (Rd("tb1_W8"))), "0")
        W53.Text = IIf(Not IsDBNull(Rd("tb1_W53")), String.Format("{0:###,###,###,##0}", (Rd("tb1_W53"))), "0")
        W54.Text = IIf(Not IsDBNull(Rd("tb1_W54")), String.Format("{0:###,###,###,##0}", (Rd("tb1_W54"))), "0")
        W55.Text = IIf(Not IsDBNull(Rd("tb1_W55")), String.Format("{0:###,###,###,##0}", (Rd("tb1_W55"))), "0")
        W56.Text = IIf(Not IsDBNull(Rd("tb1_W56")), String.Format("{0:###,###,###,##0}", (Rd("tb1_W56"))), "0")
        W57.Text = IIf(Not IsDBNull(Rd("tb1_W57")), String.Format("{0:###,###,###,##0}", (Rd("tb1_W57"))), "0")
        W59.Text = IIf(Not IsDBNull(Rd("tb1_W59")), String.Format("{0:###,###,###,##0}", (Rd("tb1_W59"))), "0")
        W60.Text = IIf(Not IsDBNull(Rd("tb1_W60")), String.Format("{0:###,###,###,##0}", (Rd("tb1_W60"))), "0")
        W61.Text = IIf(Not IsDBNull(Rd("tb1_W61")), String.Format("{0:###,###,###,##0}", (Rd("tb1_W61"))), "0")
        W62.Text = IIf(Not IsDBNull(Rd("tb1_W62")), String.Format("{0:###,###,###,##0}", (Rd("tb1_W62"))), "0")
        W63.Text = IIf(Not IsDBNull(Rd("tb1_W63")), String.Format("{0:###,###,###,##0}", (Rd("tb1_W63"))), "0")
        W65.Text = IIf(Not IsDBNull(Rd("tb1_W65")), String.Format("{0:###,###,###,##0}", (Rd("tb1_W65"))), "0")
        W25.Text = IIf(Not IsDBNull(Rd("tb1_W25")), String.Format("{0:###,###,###,##0}", (Rd("tb1_W25"))), "0")
        W26.Text = IIf(Not IsDBNull(Rd("tb1_W26")), String.Format("{0:###,###,###,##0}", (Rd("tb1_W26"))), "0")
        W27.Text = IIf(Not IsDBNull(Rd("tb1_W27")), String.Format("{0:###,###,###,##0}", (Rd("tb1_W27"))), "0")
        W28.Text = IIf(Not IsDBNull(Rd("tb1_W28")), String.Format("{0:###,###,###,##0}", (Rd("tb1_W28"))), "0")
        W30.Text = IIf(Not IsDBNull(Rd("tb1_W30")), String.Format("{0:###,###,###,##0}", (Rd("tb1_W30"))), "0")
        W32.Text = IIf(Not IsDBNull(Rd("tb1_W32")), String.Format("{0:###,###,###,##0}", (Rd("tb1_W32"))), "0")
        W33.Text = IIf(Not IsDBNull(Rd("tb1_W33")), String.Format("{0:###,###,###,##0}", (Rd("tb1_W33"))), "0")
        W34.Text = IIf(Not IsDBNull(Rd("tb1_W34")), String.Format("{0:###,###,###,##0}", (Rd("tb1_W34"))), "0")
        W35.Text = IIf(Not IsDBNull(Rd("tb1_W35")), String.Format("{0:###,###,###,##0}", (Rd("tb1_W35"))), "0")
        W37.Text = IIf(Not IsDBNull(Rd("tb1_W37")), String.Format("{0:###,###,###,##0}", (Rd("tb1_W37"))), "0")

        ' The free-text columns show an empty string when NULL instead of "0".
        W901.Text = IIf(Not IsDBNull(Rd("tb1_W901")), Rd("tb1_W901"), "")
        W902.Text = IIf(Not IsDBNull(Rd("tb1_W902")), Rd("tb1_W902"), "")
        W903.Text = IIf(Not IsDBNull(Rd("tb1_W903")), Rd("tb1_W903"), "")

        ' Repeats the header lookups, using the codes that Page_Load placed in TCD and HCD.
        TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD=" & TCD.Text, "")
        HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD=" & TCD.Text + " And HCD=" & HCD.Text, "")

        '2015/06/19 排他制御対応  更新用ユーザ、日付を保存
        gupdchk(0) = ""
        ' Clearing slot 0 and loading slot 1 from the row sets up the compare value that
        ' Sql_Update_Set_01 puts in its WHERE clause.
        gupdchk(1) = Rd("tb1_UPDCHK")
        Session("UpdChk") = gupdchk

        Return True
    End Function

    ''' <summary>
    ''' Normalises every input box in place and returns False if any numeric field was invalid. Even
    ''' on failure it still rewrites all fields and the derived totals, so the user sees the
    ''' corrected values. Only the first invalid field is remembered for focus.
    ''' </summary>
    Private Function Gamen_Check() As Boolean
        'エラーカーソル設定用変数定義
        Dim errctl As TextBox
        Dim errflg As Boolean = False


        errctl = Nothing
        ' Converting full-width characters to half-width lets input such as "１２３" parse as 123.
        W1.Text = StrConv(W1.Text, vbNarrow)
        If Not IsNumeric(W1.Text) Then
            ' The integer 0 converts implicitly to the text "0", which keeps the later
            ' Decimal.Parse calls for the totals from failing.
            W1.Text = 0
            If Not errflg Then
                errflg = True
                errctl = W1
            End If
        Else
            ' Reformatting rounds to a whole number with separators; "1234.6" becomes "1,235", so
            ' fractions typed here are not stored.
            W1.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(W1.Text)))
        End If
        W51.Text = StrConv(W51.Text, vbNarrow)
        If Not IsNumeric(W51.Text) Then
            W51.Text = 0
            If Not errflg Then
                errflg = True
                errctl = W51
            End If
        Else
            W51.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(W51.Text)))
        End If
        W4.Text = StrConv(W4.Text, vbNarrow)
        If Not IsNumeric(W4.Text) Then
            W4.Text = 0
            If Not errflg Then
                errflg = True
                errctl = W4
            End If
        Else
            W4.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(W4.Text)))
        End If

        W52.Text = StrConv(W52.Text, vbNarrow)
        If Not IsNumeric(W52.Text) Then
            W52.Text = 0
            If Not errflg Then
                errflg = True
                errctl = W52
            End If
        Else
            W52.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(W52.Text)))
        End If
        W6.Text = StrConv(W6.Text, vbNarrow)
        If Not IsNumeric(W6.Text) Then
            W6.Text = 0
            If Not errflg Then
                errflg = True
                errctl = W6
            End If
        Else
            W6.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(W6.Text)))
        End If
        W97.Text = StrConv(W97.Text, vbNarrow)
        If Not IsNumeric(W97.Text) Then
            W97.Text = 0
            If Not errflg Then
                errflg = True
                errctl = W97
            End If
        Else
            W97.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(W97.Text)))
        End If
        W7.Text = StrConv(W7.Text, vbNarrow)
        If Not IsNumeric(W7.Text) Then
            W7.Text = 0
            If Not errflg Then
                errflg = True
                errctl = W7
            End If
        Else
            W7.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(W7.Text)))
        End If
        W8.Text = StrConv(W8.Text, vbNarrow)
        If Not IsNumeric(W8.Text) Then
            W8.Text = 0
            If Not errflg Then
                errflg = True
                errctl = W8
            End If
        Else
            W8.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(W8.Text)))
        End If
        W53.Text = StrConv(W53.Text, vbNarrow)
        If Not IsNumeric(W53.Text) Then
            W53.Text = 0
            If Not errflg Then
                errflg = True
                errctl = W53
            End If
        Else
            W53.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(W53.Text)))
        End If
        W54.Text = StrConv(W54.Text, vbNarrow)
        If Not IsNumeric(W54.Text) Then
            W54.Text = 0
            If Not errflg Then
                errflg = True
                errctl = W54
            End If
        Else
            W54.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(W54.Text)))
        End If
        W55.Text = StrConv(W55.Text, vbNarrow)
        If Not IsNumeric(W55.Text) Then
            W55.Text = 0
            If Not errflg Then
                errflg = True
                errctl = W55
            End If
        Else
            W55.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(W55.Text)))
        End If
        W56.Text = StrConv(W56.Text, vbNarrow)
        If Not IsNumeric(W56.Text) Then
            W56.Text = 0
            If Not errflg Then
                errflg = True
                errctl = W56
            End If
        Else
            W56.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(W56.Text)))
        End If
        W59.Text = StrConv(W59.Text, vbNarrow)
        If Not IsNumeric(W59.Text) Then
            W59.Text = 0
            If Not errflg Then
                errflg = True
                errctl = W59
            End If
        Else
            W59.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(W59.Text)))
        End If
        W60.Text = StrConv(W60.Text, vbNarrow)
        If Not IsNumeric(W60.Text) Then
            W60.Text = 0
            If Not errflg Then
                errflg = True
                errctl = W60
            End If
        Else
            W60.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(W60.Text)))
        End If
        W61.Text = StrConv(W61.Text, vbNarrow)
        If Not IsNumeric(W61.Text) Then
            W61.Text = 0
            If Not errflg Then
                errflg = True
                errctl = W61
            End If
        Else
            W61.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(W61.Text)))
        End If
        W62.Text = StrConv(W62.Text, vbNarrow)
        If Not IsNumeric(W62.Text) Then
            W62.Text = 0
            If Not errflg Then
                errflg = True
                errctl = W62
            End If
        Else
            W62.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(W62.Text)))
        End If
        W65.Text = StrConv(W65.Text, vbNarrow)
        If Not IsNumeric(W65.Text) Then
            W65.Text = 0
            If Not errflg Then
                errflg = True
                errctl = W65
            End If
        Else
            W65.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(W65.Text)))
        End If
        W25.Text = StrConv(W25.Text, vbNarrow)
        If Not IsNumeric(W25.Text) Then
            W25.Text = 0
            If Not errflg Then
                errflg = True
                errctl = W25
            End If
        Else
            W25.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(W25.Text)))
        End If
        W26.Text = StrConv(W26.Text, vbNarrow)
        If Not IsNumeric(W26.Text) Then
            W26.Text = 0
            If Not errflg Then
                errflg = True
                errctl = W26
            End If
        Else
            W26.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(W26.Text)))
        End If
        W27.Text = StrConv(W27.Text, vbNarrow)
        If Not IsNumeric(W27.Text) Then
            W27.Text = 0
            If Not errflg Then
                errflg = True
                errctl = W27
            End If
        Else
            W27.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(W27.Text)))
        End If
        W30.Text = StrConv(W30.Text, vbNarrow)
        If Not IsNumeric(W30.Text) Then
            W30.Text = 0
            If Not errflg Then
                errflg = True
                errctl = W30
            End If
        Else
            W30.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(W30.Text)))
        End If
        W32.Text = StrConv(W32.Text, vbNarrow)
        If Not IsNumeric(W32.Text) Then
            W32.Text = 0
            If Not errflg Then
                errflg = True
                errctl = W32
            End If
        Else
            W32.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(W32.Text)))
        End If
        W33.Text = StrConv(W33.Text, vbNarrow)
        If Not IsNumeric(W33.Text) Then
            W33.Text = 0
            If Not errflg Then
                errflg = True
                errctl = W33
            End If
        Else
            W33.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(W33.Text)))
        End If
        W34.Text = StrConv(W34.Text, vbNarrow)
        If Not IsNumeric(W34.Text) Then
            W34.Text = 0
            If Not errflg Then
                errflg = True
                errctl = W34
            End If
        Else
            W34.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(W34.Text)))
        End If
        W37.Text = StrConv(W37.Text, vbNarrow)
        If Not IsNumeric(W37.Text) Then
            W37.Text = 0
            If Not errflg Then
                errflg = True
                errctl = W37
            End If
        Else
            W37.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(W37.Text)))
        End If

        ' The free-text boxes are only truncated to each box's MaxLength; they are never flagged
        ' as errors.
        W901.Text = cm.StrCut(W901.Text, W901.MaxLength)
        W902.Text = cm.StrCut(W902.Text, W902.MaxLength)
        W903.Text = cm.StrCut(W903.Text, W903.MaxLength)

        'W5 = W51 + W4
        W5.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(W51.Text) + Decimal.Parse(W4.Text)))

        'W57 = W55 - W56 - W59
        W57.Text = String.Format("{0:###,###,###,##0}", (((Decimal.Parse(W55.Text) - (Decimal.Parse(W56.Text))) - (Decimal.Parse(W59.Text)))))

        'W63　＝　W61 - W62 　-  W65
        W63.Text = String.Format("{0:###,###,###,##0}", ((Decimal.Parse(W61.Text) - (Decimal.Parse(W62.Text))) - Decimal.Parse(W65.Text)))

        'W28 = W26 - W27 - W30
        W28.Text = String.Format("{0:###,###,###,##0}", ((Decimal.Parse(W26.Text) - (Decimal.Parse(W27.Text))) - Decimal.Parse(W30.Text)))

        'W35  ＝　W33 - W34　-  W37
        W35.Text = String.Format("{0:###,###,###,##0}", ((Decimal.Parse(W33.Text) - (Decimal.Parse(W34.Text))) - Decimal.Parse(W37.Text)))


        ' By this point every numeric box holds parsable text, so the totals above cannot throw.
        ' For example, W55 "1,000", W56 "300" and W59 "200" give W57 "500".
        If errflg Then
            JMsgBox("データチェック", "入力内容を確認して下さい。")
            ' errctl is set whenever errflg is True, because both are assigned together on the
            ' first invalid field.
            errctl.Focus()
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Builds the UPDATE from the values Gamen_Check has just normalised, including the recomputed
    ''' read-only totals. It must run after that check, because it parses every box with
    ''' Decimal.Parse.
    ''' </summary>
    Private Function Sql_Update_Set_01() As String
        'Update文の設定
        '2015/02/20 追加対象は  (mb=40,年間合計=2,実績=0)
        Dim strSQL As String = "UPDATE 入所老人年 SET "

        ' Decimal.ToString drops the group separators shown on screen, so "1,234" is written as
        ' 1234.
        strSQL = strSQL + " W1 =  " + Decimal.Parse(W1.Text).ToString + ""
        strSQL = strSQL + ",W51 =  " + Decimal.Parse(W51.Text).ToString + ""
        strSQL = strSQL + ",W4 =  " + Decimal.Parse(W4.Text).ToString + ""
        strSQL = strSQL + ",W5 =  " + Decimal.Parse(W5.Text).ToString + ""      'W5 = W51 + W4
        '2015/03/10
        strSQL = strSQL + ",W52 =  " + Decimal.Parse(W52.Text).ToString + ""
        strSQL = strSQL + ",W6 =  " + Decimal.Parse(W6.Text).ToString + ""
        strSQL = strSQL + ",W97 =  " + Decimal.Parse(W97.Text).ToString + ""
        strSQL = strSQL + ",W7 =  " + Decimal.Parse(W7.Text).ToString + ""
        strSQL = strSQL + ",W8 =  " + Decimal.Parse(W8.Text).ToString + ""
        strSQL = strSQL + ",W53 =  " + Decimal.Parse(W53.Text).ToString + ""
        strSQL = strSQL + ",W54 =  " + Decimal.Parse(W54.Text).ToString + ""
        strSQL = strSQL + ",W55 =  " + Decimal.Parse(W55.Text).ToString + ""
        strSQL = strSQL + ",W56 =  " + Decimal.Parse(W56.Text).ToString + ""
        strSQL = strSQL + ",W57 =  " + Decimal.Parse(W57.Text).ToString + ""     'W57 = W55 - W56 - W59
        strSQL = strSQL + ",W59 =  " + Decimal.Parse(W59.Text).ToString + ""

        strSQL = strSQL + ",W60 =  " + Decimal.Parse(W60.Text).ToString + ""
        strSQL = strSQL + ",W61 =  " + Decimal.Parse(W61.Text).ToString + ""
        strSQL = strSQL + ",W62 =  " + Decimal.Parse(W62.Text).ToString + ""
        strSQL = strSQL + ",W63 =  " + Decimal.Parse(W63.Text).ToString + ""     'W63　＝　W61 - W62 　-  W65
        strSQL = strSQL + ",W65 =  " + Decimal.Parse(W65.Text).ToString + ""

        strSQL = strSQL + ",W25 =  " + Decimal.Parse(W25.Text).ToString + ""
        strSQL = strSQL + ",W26 =  " + Decimal.Parse(W26.Text).ToString + ""
        strSQL = strSQL + ",W27 =  " + Decimal.Parse(W27.Text).ToString + ""
        strSQL = strSQL + ",W28 =  " + Decimal.Parse(W28.Text).ToString + ""
        strSQL = strSQL + ",W30 =  " + Decimal.Parse(W30.Text).ToString + ""
        strSQL = strSQL + ",W32 =  " + Decimal.Parse(W32.Text).ToString + ""
        strSQL = strSQL + ",W33 =  " + Decimal.Parse(W33.Text).ToString + ""
        strSQL = strSQL + ",W34 =  " + Decimal.Parse(W34.Text).ToString + ""
        strSQL = strSQL + ",W35 =  " + Decimal.Parse(W35.Text).ToString + ""  'W35  ＝　W33 - W34　-  W37
        strSQL = strSQL + ",W37 =  " + Decimal.Parse(W37.Text).ToString + ""

        ' The text columns go through SanitizeSQL before being placed inside single quotes.
        strSQL = strSQL + ",W901 = '" + cm.SanitizeSQL(W901.Text) + "'"
        strSQL = strSQL + ",W902 = '" + cm.SanitizeSQL(W902.Text) + "'"
        strSQL = strSQL + ",W903 = '" + cm.SanitizeSQL(W903.Text) + "'"

        '2015/06/19 排他制御対応
        strSQL = strSQL + ",UPDCHK = '" + gupdchk(0) + "'"

        '2015/06/22 老人画面は診療年報への登録はNO
        strSQL = strSQL + "  where  " + gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString + " = TCD " +
                                " and   " + gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString + " = HCD " +
                                " and   '" + gﾈﾝﾄﾞ + "'= NENDO " +
                                " and  HCD between 001 and 887"

        '2015/06/19 排他制御対応
        strSQL = strSQL + " AND UPDCHK = '" + gupdchk(1) + "';"

        ' The WHERE clause pairs the key filter with the UPDCHK compare; Data_Update treats a zero
        ' row count as another user's change.
        Return strSQL

    End Function

    ''' <summary>
    ''' Saves the page: it validates, updates and rereads in one transaction, then enables the
    ''' calculation branch of the back button. On any failure the token array is put back as it was
    ''' before the attempt.
    ''' </summary>
    Protected Sub 登録ボタン_Click(sender As Object, e As System.EventArgs) Handles 登録ボタン.Click
        Dim db As New OdbcDbIf
        ' Nine slots to match gupdchk, so Array.Copy can snapshot and restore it whole.
        Dim gupdchko(8) As String
        Dim fname As String = System.Reflection.MethodBase.GetCurrentMethod.Name

        ' Validation failure returns before any connection is opened, leaving the normalised
        ' values on screen with focus on the first bad box.
        If Gamen_Check() = False Then
            Return
        End If

        '2015/06/19 排他制御対応
        Array.Copy(gupdchk, gupdchko, 9)


        Try
            db.Connect("kokuho")
            ' The UPDATE and the reread share this transaction, so a failure in either one undoes
            ' the UPDATE.
            db.BeginTransaction()


            '2015/06/22 老人画面は診療年報への登録はNO

            'データ更新
            Data_Update(db)

            ' The reread refreshes the boxes and sets gupdchk(1) from the row just written,
            ' keeping the screen and the session token aligned with the database.
            Data_Set(db)

            ' After the commit, clearing OnClientClick removes the unsaved-data confirm;
            ' 戻るボタン_Click reads the empty value as proof that a save succeeded.
            db.CommitTransaction()
            戻るボタン.OnClientClick = ""

            JMsgBox("データ登録", "入力したデータを登録しました。")
            戻るボタン.Focus()

        Catch ex As Exception
            '2015/06/19 排他制御対応
            Array.Copy(gupdchko, gupdchk, 9)
            ' Slot 0 is cleared after the restore so that no token from the failed attempt stays
            ' in the session.
            gupdchk(0) = String.Empty   '2015/8/5 追加
            Session("UpdChk") = gupdchk

            ' The rollback runs after the session is restored, so the in-memory token matches the
            ' row the database keeps.
            db.RollbackTransaction()

            Dim IpAdd As String = Web.HttpContext.Current.Request.UserHostAddress
            Dim Brow As String = Request.Browser.Browser & Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, IpAdd, Brow, guserid, "入老画面年3", fname, ex.Source, ex.Message))

            JMsgBox(fname, ex.Message)
        Finally
            db.Disconnect()
        End Try

    End Sub

    ''' <summary>
    ''' Leaves the page. If a save has cleared the confirm text, it runs the follow-up calculation
    ''' and logs; otherwise it may delete a row, logs a cancellation, and in both cases redirects to
    ''' the menu.
    ''' </summary>
    Protected Sub 戻るボタン_Click(sender As Object, e As System.EventArgs) Handles 戻るボタン.Click
        Dim wsMsg As String = "入力処理"
        Dim wsDIV As Integer = 0
        Dim strFlg As String = ""

        wsMsg = wsMsg & "　入所老人"
        strFlg = "FLG04"

        ' gikbn1 selects the suffix for the log message and the DIV used in the 東単有無表 check. A
        ' value outside 0–5 leaves the suffix off and wsDIV at 0.
        Select Case gikbn1
            Case 0
                wsMsg = wsMsg & "（全体）"
                wsDIV = 30
            Case 1
                wsMsg = wsMsg & "（一般分）"
                wsDIV = 31
            Case 2
                wsMsg = wsMsg & "（70一般）"
                wsDIV = 32
            Case 3
                wsMsg = wsMsg & "（70現役）"
                wsDIV = 33
            Case 4
                wsMsg = wsMsg & "（未就学）"
                wsDIV = 34
            Case 5
                wsMsg = wsMsg & "（前高齢）"
                wsDIV = 35
        End Select


        ' An empty OnClientClick persists in view state only after 登録ボタン_Click succeeded during
        ' this page's lifetime.
        If 戻るボタン.OnClientClick = "" Then
            '入外計算処理
            Dim obj As New TanClass
            ' The calculation receives the prefecture, insurer and fiscal year taken from the
            ' session parameters.
            Call obj.TNS画(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝﾄﾞ, 0)
            Call cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝﾄﾞ, HNM.Text, "地単年報", wsMsg, "")
        Else

            Dim db As New OdbcDbIf
            Dim sqlstr As String = ""


            'データ開放
            sqlstr = "Delete From 入所老人年 Where NENDO ='" & gﾈﾝﾄﾞ &
                            "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ &
                            " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ &
                            " And DIV = 1;"
            ' The DELETE runs only when the FLG04 lookup on 東単有無表 for this year, prefecture,
            ' insurer and wsDIV returns 0. It always targets DIV = 1, whatever gdiv is.
            If cm.Refer2("東単有無表", strFlg, "NENDO ='" & gﾈﾝﾄﾞ &
                            "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ &
                            " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ &
                            " And DIV = " & wsDIV, "") = 0 Then
                Try
                    db.Connect("kokuho")
                    ' Runs with no transaction; the Finally block disconnects and disposes whether
                    ' or not the statement fails, and an exception still propagates.
                    db.ExecuteSql5(sqlstr, -1)
                Finally
                    db.Disconnect()
                    db.Dispose()
                End Try
            End If

            ' The log entry marks the leave as a cancellation by appending （キャンセル） to the message.
            Call cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単年報", wsMsg + "（キャンセル）", "")

        End If

        ' An empty gmenu falls back to TNMENU.aspx; otherwise the stored menu path is used as
        ' given.
        If gmenu = "" Then
            Response.Redirect("TNMENU.aspx")
        Else
            Response.Redirect(gmenu)
        End If

    End Sub

    ''' <summary>
    ''' Registers a startup script that opens pName in a new window named pTitle, with scrollbars
    ''' and resizing enabled.
    ''' </summary>
    Private Sub Window_Open(pName As String, Optional pTitle As String = "印刷画面")
        Dim oRnd As New Random()
        ' Next(99999) returns 0 to 99998, padded to five digits, so 42 gives "Key00042". Differing
        ' keys let several windows be registered in one request.
        Dim strKey As String = "Key" & oRnd.Next(99999).ToString("00000")
        ClientScript.RegisterStartupScript(Me.GetType(), strKey, "<script type='text/javascript'>window.open('" + pName + "','" + pTitle + "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>")
    End Sub

    '＊＊＊　別処理　＊＊＊
    Private Sub JMsgBox(pMsg1 As String, pMsg2 As String)
        ' Removes line breaks and both quote characters from the second message, because it is
        ' placed inside a single-quoted JavaScript string.
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        ' The fixed key "Mess1" means only the first alert registered in a request is emitted;
        ' later calls with the same type and key are ignored.
        ClientScript.RegisterClientScriptBlock(Me.GetType, "Mess1", "<script type='text/javascript'>alert('" + pMsg1 + "\n" + pMsg2 + "'); </script>")
    End Sub

End Class
End Namespace
