' Edits one row of 別表N年, picked by TCD, HCD, NENDO and 区分 values that Page_Load copies on every
' request from the Param_Struct stored under the session key "Param". The first request fills the
' boxes through Data_Set, Sql_Select_Set and Gamen_Set, then ReadOnlySet locks fields according to
' gikbn1. The register button runs Gamen_Check to normalise input and rebuild the four totals,
' then runs Data_Update and the Data_Set overload inside one transaction. The UPDCHK column
' detects concurrent saves; its expected and new values travel between requests in gupdchk and the
' session key "UpdChk".
Option Explicit On

Imports System.Web.UI
Imports System.Web.UI.WebControls
Namespace KLTAN13
''' <summary>
''' A new instance serves each request, so every field below is rebuilt in Page_Load. Only the
''' session and the controls' view state carry values from one postback to the next.
''' </summary>
Public Class 別N画面年12
    Inherits System.Web.UI.Page

    ' Used by Gamen_Check in place of the runtime IsNumeric. It accepts exactly the text that
    ' Decimal.Parse reads with the current culture, so every field that passes can be formatted.
    Private Shared Function IsNumeric(ByVal value As String) As Boolean
        Dim d As Decimal
        ' With only a string argument, TryParse uses NumberStyles.Number, so group separators, a
        ' leading or trailing sign and surrounding blanks are accepted. For example "1,234" and
        ' "-5" pass, while "" and "12a" fail.
        Return Decimal.TryParse(value, d)
    End Function

    ''' <summary>
    ''' These are copies of the session parameters, refilled from pm on every request. The SQL
    ''' builders, the log calls and the back button read these copies rather than pm.
    ''' </summary>
    Dim guserid As String
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    Dim gﾈﾝｹﾞﾂ As Date
    Dim gﾈﾝﾄﾞ As Date
    Dim gdiv As Integer
    Dim gmenu As String
    Dim gikbn1 As Integer       '区分（０：全体　１：一般・退職　２：７０歳以上　３：７０歳以上現役
    Dim gikbn2 As Integer
    Dim gikbn3 As Integer
    Dim gskbn1 As String
    Dim gskbn2 As String
    Dim gskbn3 As String

    Dim gchkkey As String

    ''' <summary>
    ''' These are optimistic-lock values for the UPDCHK column. Slot 0 holds the value the next save
    ''' will write, and slot 1 holds the value the row is expected to hold now. This page reads and
    ''' writes only those two of the nine slots. Page_Load replaces the array from the session when
    ''' one is stored there, so this initializer matters only on a request that finds none.
    ''' </summary>
    Dim gupdchk() As String = {"", "", "", "", "", "", "", "", ""}    'UPDブッキングデータ保持

    '↓共通処理クラス
    Dim cm As New ClsCommon

    '↓パラメータ構造体
    Dim pm As ClsCommon.Param_Struct = Nothing

    ''' <summary>
    ''' Runs on every request. It first restores the parameters and the lock array, and only on the
    ''' first request does it fill and prepare the controls. Postbacks continue to the button
    ''' handlers, which rely on these fields having been set here.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        'パラメータのセッション情報チェック
        If Session.Item("Param") Is Nothing Then
            '終了メッセージ表示
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            ' This is reached only when the session holds the parameters. The one-argument
            ' Response.Redirect above ends the response, so the copies below do not run for a
            ' timed-out session.
            pm = DirectCast(Session.Item("Param"), ClsCommon.Param_Struct)
        End If

        'パラメータ設定
        guserid = pm.guserid             '// ユーザＩＤ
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
        ' The check key is 17 characters when each part fits its padding: the four-digit year of
        ' gﾈﾝﾄﾞ, six digits of gﾈﾝｹﾞﾂ, then gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ and gdiv zero-padded to
        ' 2, 3 and 2 digits. With 7, 5 and 3 the tail is "0700503". Padding never truncates, so a
        ' value of 100 in a two-digit part makes the key longer.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        '更新チェック用チェック情報（シーケンス）取得
        If Not Session.Item("UpdChk") Is Nothing Then
            ' Picks up the lock values left by the previous request, which Gamen_Set, Data_Update
            ' or the register handler's error path stored. This keeps slot 1 at the UPDCHK value
            ' the screen was last loaded or saved with.
            gupdchk = CType(Session.Item("UpdChk"), String())
        End If

        ' Setup for the first request only. On postbacks the texts, labels, ReadOnly flags and
        ' added attributes come back from view state. Reloading here would overwrite the user's
        ' input before 登録ボタン_Click reads it.
        If IsPostBack = False Then
            ' Until a save succeeds, the back button asks for confirmation on the client.
            ' 戻るボタン_Click treats a non-empty OnClientClick as "nothing saved" and may then delete
            ' the row.
            [戻るボタン].OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"

            ' The four total boxes are filled by Gamen_Set and recomputed by Gamen_Check. ASP.NET
            ' does not load posted text into a ReadOnly TextBox, so the browser cannot change
            ' these values.
            N_91A.ReadOnly = True
            N_92A.ReadOnly = True
            N_93A.ReadOnly = True
            N_94A.ReadOnly = True

            'フォーカス設定
            N_2.Attributes.Add("onfocus", "this.select();")
            ' Selecting the whole content on focus lets a typed number replace the old one, such
            ' as the "0" that Gamen_Set shows for a null column.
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
            ' The three free-text boxes get the same select-on-focus behaviour. Gamen_Check
            ' shortens them to their MaxLength instead of parsing them.
            N_901.Attributes.Add("onfocus", "this.select();")
            N_902.Attributes.Add("onfocus", "this.select();")
            N_903.Attributes.Add("onfocus", "this.select();")

            '画面見出し
            見出し.Text = "給付別表Ｎ表（" & If(gikbn1 = 0, "1", gikbn1) & "）"

            '年度
            年度.Text = "　" & cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度"

            '給付区分
            区分名.Text = cm.区分名表示1(gikbn1)

            '都道府県コード
            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")

            '都道府県名
            TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")

            '保険者コード
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")

            '保険者名
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text & " And HCD = " & HCD.Text, "")

            'データセット（1レコードのみ）
            Data_Set()

            '読み取り専用項目の設定
            ReadOnlySet()

            '入力可能な最初のテキストにフォーカスを設定する
            For Each c As Object In Page.Controls
                ' Only two levels are walked: the page's own controls and their direct children. A
                ' text box nested deeper, for example inside a panel within the form, is never
                ' considered. Visible and ReadOnly are read through late binding on Object.
                For Each d As Object In c.Controls
                    ' The full type name must match exactly, so a class derived from TextBox is
                    ' skipped. ReadOnlySet has already run at this point, so boxes it locked are
                    ' passed over.
                    If d.GetType().ToString = "System.Web.UI.WebControls.TextBox" AndAlso (d.Visible = True And d.ReadOnly = False) Then
                        d.Focus()
                        ' Exit For leaves only the inner loop. The outer loop then goes on to the
                        ' next top-level control and checks its children the same way.
                        Exit For
                    End If
                Next
            Next

            Return
        End If

    End Sub

    ''' <summary>データセット処理</summary>
    ''' <remarks></remarks>
    Private Function Data_Set() As Boolean
        ' This version opens and closes its own connection and is used for the first load. The
        ' overload that takes an OdbcDbIf runs inside the register transaction instead.
        Dim Rd As Odbc.OdbcDataReader = Nothing
        Dim SQLcmd As String = ""
        Dim db As OdbcDbIf = New OdbcDbIf
        ' Returns False only when an exception is caught. A query that finds no row still returns
        ' True and leaves the boxes with their markup defaults.
        Data_Set = False
        SQLcmd = Sql_Select_Set()

        Try

            'ＤＢオープン（データセット用コネクションオープン）
            db.Connect("kokuho")
            'クエリー実行
            Rd = db.ExecuteSql2(SQLcmd, -1)
            'データが存在したら画面にセット
            If Rd.HasRows = True Then
                'データが１件の場合
                Rd.Read()
                '画面にセット
                Gamen_Set(Rd)
            End If
            Data_Set = True

        Catch ex As Exception
            ' The error is shown in a browser alert and not rethrown. Page_Load therefore goes on
            ' to ReadOnlySet and the focus search even after a failed read.
            JMsgBox("Data_Set", ex.Message)
        Finally
            ' The Finally closes the connection and then disposes any reader that was opened,
            ' whether or not the read succeeded.
            db.Disconnect()
            If Not Rd Is Nothing Then
                Rd.Dispose()
            End If
        End Try

    End Function

    ''' <summary>データセット処理</summary>
    ''' <remarks></remarks>
    Private Function Data_Set(db As OdbcDbIf) As Boolean
        ' This variant runs on the caller's connection and transaction and neither opens nor
        ' closes them. It reports failure by logging and rethrowing, not by returning False, so
        ' the register handler's Catch can roll back.
        Dim Rd As Odbc.OdbcDataReader = Nothing
        Dim SQLcmd As String = ""
        Data_Set = False
        ' The method name becomes the location field of the error log line.
        Dim msg As String = System.Reflection.MethodInfo.GetCurrentMethod.Name
        SQLcmd = Sql_Select_Set()

        Try
            'クエリー実行
            Rd = db.ExecuteSql2(SQLcmd, -1)
            'データが存在したら画面にセット
            If Rd.HasRows = True Then
                'データが１件の場合
                Rd.Read()
                '画面にセット
                Gamen_Set(Rd)
            End If

            ' The reader is disposed before returning, so no open reader remains on the caller's
            ' connection when the caller commits.
            Rd.Dispose()

            Data_Set = True

        Catch ex As Exception
            ' There is no Finally here, so the reader is disposed in the Catch on the error path.
            If Rd IsNot Nothing Then Rd.Dispose()
            Dim ipaddr As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim browser As String = Me.Request.Browser.Browser + Me.Request.Browser.Version
            ' The log line holds the client address, the browser name and version, the user, the
            ' page name, the method, and the exception's source and message, in the layout given
            ' by cm.ErrorLogMessageFormat.
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, ipaddr, browser, guserid, "別N画面年12", msg, ex.Source, ex.Message))
            Throw ex
        End Try

    End Function

    ''' <summary>送付データ更新処理</summary>
    ''' <remarks></remarks>
    Private Function Data_Update(ByVal db As OdbcDbIf) As Boolean
        ' Writes the screen values to the row with one UPDATE guarded by UPDCHK. It depends on
        ' Gamen_Check having run in the same request, because Sql_Update_Set_01 parses every
        ' numeric box with Decimal.Parse.
        Dim SQLcmd As String = ""
        Data_Update = False
        Dim msg As String = System.Reflection.MethodInfo.GetCurrentMethod.Name
        Dim dt As Date = Date.Now

        '更新モード
        gupdchk(0) = dt.ToString("yyyy/MM/dd HH:mm:ss") & dt.Millisecond   '// 今回チェック情報
        ' With one-character separators the timestamp is 19 characters, and Millisecond adds 1 to
        ' 3 digits. Keeping 20 characters leaves the timestamp plus the first millisecond digit:
        ' 457 ms adds "4" and 7 ms adds "7".
        gupdchk(0) = gupdchk(0).Substring(0, 20)

        Try
            ' The statement is built inside the Try, so a parse error while building it is logged
            ' and rethrown like a database error.
            SQLcmd = Sql_Update_Set_01()

            ' A zero count from ExecuteSql5 is treated as "no row matched". That happens when
            ' UPDCHK no longer equals gupdchk(1) or the key row is gone. The message of the
            ' exception thrown here reaches the user through the register handler.
            If db.ExecuteSql5(SQLcmd, -1) = 0 Then
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            Else
                ' The session is written before the commit. If a later step fails, the register
                ' handler puts the earlier snapshot back into the session.
                gupdchk(1) = gupdchk(0)     '更新成功した場合、UPDチェックのKEY情報を更新する。⇒連続更新を可能にする為
                Session("UpdChk") = gupdchk '更新チェック用チェック情報（シーケンス）設定
            End If

            Data_Update = True

        Catch ex As Exception
            Dim ipaddr As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim browser As String = Me.Request.Browser.Browser + Me.Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, ipaddr, browser, guserid, "別N画面年12", msg, ex.Source, ex.Message))
            Throw ex
        End Try

    End Function

    ''' <summary>SELECT文の編集(データセット用)</summary>
    ''' <remarks></remarks>
    Private Function Sql_Select_Set() As String
        ' Every column gets a tb1_ alias, and Gamen_Set reads the reader by exactly these aliases.
        ' A column renamed here must also be renamed there.
        Dim SQLStr As String = ""

        'SQL文の編集
        SQLStr = "select "
        SQLStr += " tb1.NENDO as tb1_NENDO"
        SQLStr += ",tb1.区分 as tb1_区分"
        SQLStr += ",tb1.TCD as tb1_TCD"
        SQLStr += ",tb1.HCD as tb1_HCD"
        SQLStr += ",tb1.N_3 as tb1_N_3"
        SQLStr += ",tb1.N_4 as tb1_N_4"
        SQLStr += ",tb1.N_5 as tb1_N_5"
        SQLStr += ",tb1.N_12 as tb1_N_12"
        SQLStr += ",tb1.N_14 as tb1_N_14"
        SQLStr += ",tb1.N_15 as tb1_N_15"
        SQLStr += ",tb1.N_22 as tb1_N_22"
        SQLStr += ",tb1.N_23 as tb1_N_23"
        SQLStr += ",tb1.N_25 as tb1_N_25"
        SQLStr += ",tb1.N_32 as tb1_N_32"
        SQLStr += ",tb1.N_33 as tb1_N_33"
        SQLStr += ",tb1.N_34 as tb1_N_34"
        SQLStr += ",tb1.N_42 as tb1_N_42"
        SQLStr += ",tb1.N_43 as tb1_N_43"
        SQLStr += ",tb1.N_44 as tb1_N_44"
        SQLStr += ",tb1.N_45 as tb1_N_45"
        SQLStr += ",tb1.N_52 as tb1_N_52"
        SQLStr += ",tb1.N_53 as tb1_N_53"
        SQLStr += ",tb1.N_54 as tb1_N_54"
        SQLStr += ",tb1.N_55 as tb1_N_55"
        SQLStr += ",tb1.N_63 as tb1_N_63"
        SQLStr += ",tb1.N_64 as tb1_N_64"
        SQLStr += ",tb1.N_65 as tb1_N_65"
        SQLStr += ",tb1.N_41A as tb1_N_41A"
        SQLStr += ",tb1.N_43A as tb1_N_43A"
        SQLStr += ",tb1.N_44A as tb1_N_44A"
        SQLStr += ",tb1.N_82 as tb1_N_82"
        SQLStr += ",tb1.N_83 as tb1_N_83"
        SQLStr += ",tb1.N_85 as tb1_N_85"
        SQLStr += ",tb1.N_13 as tb1_N_13"
        SQLStr += ",tb1.N_24 as tb1_N_24"
        SQLStr += ",tb1.N_35 as tb1_N_35"
        SQLStr += ",tb1.N_62 as tb1_N_62"
        SQLStr += ",tb1.N_42A as tb1_N_42A"
        SQLStr += ",tb1.N_84 as tb1_N_84"
        SQLStr += ",tb1.N_2 as tb1_N_2"
        SQLStr += ",tb1.N_102 as tb1_N_102"
        SQLStr += ",tb1.N_103 as tb1_N_103"
        SQLStr += ",tb1.N_104 as tb1_N_104"
        SQLStr += ",tb1.N_105 as tb1_N_105"
        SQLStr += ",tb1.N_111 as tb1_N_111"
        SQLStr += ",tb1.N_112 as tb1_N_112"
        SQLStr += ",tb1.N_113 as tb1_N_113"
        SQLStr += ",tb1.N_114 as tb1_N_114"
        SQLStr += ",tb1.N_115 as tb1_N_115"
        SQLStr += ",tb1.N_901 as tb1_N_901"
        SQLStr += ",tb1.N_902 as tb1_N_902"
        SQLStr += ",tb1.N_903 as tb1_N_903"
        SQLStr += ",tb1.N_45A as tb1_N_45A"
        SQLStr += ",tb1.N_46A as tb1_N_46A"
        SQLStr += ",tb1.N_47A as tb1_N_47A"
        SQLStr += ",tb1.N_48A as tb1_N_48A"
        SQLStr += ",tb1.N_91A as tb1_N_91A"
        SQLStr += ",tb1.N_92A as tb1_N_92A"
        SQLStr += ",tb1.N_93A as tb1_N_93A"
        SQLStr += ",tb1.N_94A as tb1_N_94A"
        ' UPDCHK is selected so Gamen_Set can keep the row's current lock value in gupdchk(1).
        SQLStr += ",tb1.UPDCHK as tb1_UPDCHK"

        SQLStr += " from 別表N年 as tb1"
        ' The row is matched on TCD, HCD, NENDO and 区分 (from gikbn1). gﾈﾝﾄﾞ is inserted inside
        ' quotes through VB's default Date-to-String conversion, so the NENDO match depends on
        ' that text form. The UPDATE and the back button's DELETE build the same text.
        SQLStr += "  where " & " " _
                & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & " = tb1.TCD and " _
                & " " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & " = tb1.HCD and  " _
                & " '" & gﾈﾝﾄﾞ & "' = tb1.NENDO " _
                & " and " _
                & " tb1.区分 = " & " " & gikbn1

        SQLStr += ";"

        Sql_Select_Set = SQLStr

    End Function

    ''' <summary>
    ''' 画面にコントロールにデータをセット
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Gamen_Set(Rd As Odbc.OdbcDataReader) As Boolean
        ' Each numeric column becomes grouped whole-number text: 1234567 shows as "1,234,567" and
        ' 12.4 as "12". A null column shows as "0". IIf evaluates both branches, so the format
        ' call also runs for nulls, and its result is then discarded.
        N_2.Text = IIf(Not IsDBNull(Rd("tb1_N_2")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_2")), "0")
        N_3.Text = IIf(Not IsDBNull(Rd("tb1_N_3")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_3")), "0")
        N_4.Text = IIf(Not IsDBNull(Rd("tb1_N_4")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_4")), "0")
        N_5.Text = IIf(Not IsDBNull(Rd("tb1_N_5")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_5")), "0")
        N_12.Text = IIf(Not IsDBNull(Rd("tb1_N_12")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_12")), "0")
        N_13.Text = IIf(Not IsDBNull(Rd("tb1_N_13")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_13")), "0")
        N_14.Text = IIf(Not IsDBNull(Rd("tb1_N_14")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_14")), "0")
        N_15.Text = IIf(Not IsDBNull(Rd("tb1_N_15")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_15")), "0")
        N_22.Text = IIf(Not IsDBNull(Rd("tb1_N_22")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_22")), "0")
        N_23.Text = IIf(Not IsDBNull(Rd("tb1_N_23")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_23")), "0")
        N_24.Text = IIf(Not IsDBNull(Rd("tb1_N_24")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_24")), "0")
        N_25.Text = IIf(Not IsDBNull(Rd("tb1_N_25")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_25")), "0")
        N_32.Text = IIf(Not IsDBNull(Rd("tb1_N_32")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_32")), "0")
        N_33.Text = IIf(Not IsDBNull(Rd("tb1_N_33")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_33")), "0")
        N_34.Text = IIf(Not IsDBNull(Rd("tb1_N_34")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_34")), "0")
        N_35.Text = IIf(Not IsDBNull(Rd("tb1_N_35")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_35")), "0")
        N_42.Text = IIf(Not IsDBNull(Rd("tb1_N_42")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_42")), "0")
        N_43.Text = IIf(Not IsDBNull(Rd("tb1_N_43")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_43")), "0")
        N_44.Text = IIf(Not IsDBNull(Rd("tb1_N_44")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_44")), "0")
        N_45.Text = IIf(Not IsDBNull(Rd("tb1_N_45")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_45")), "0")
        N_102.Text = IIf(Not IsDBNull(Rd("tb1_N_102")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_102")), "0")
        N_103.Text = IIf(Not IsDBNull(Rd("tb1_N_103")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_103")), "0")
        N_104.Text = IIf(Not IsDBNull(Rd("tb1_N_104")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_104")), "0")
        N_105.Text = IIf(Not IsDBNull(Rd("tb1_N_105")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_105")), "0")
        N_52.Text = IIf(Not IsDBNull(Rd("tb1_N_52")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_52")), "0")
        N_53.Text = IIf(Not IsDBNull(Rd("tb1_N_53")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_53")), "0")
        N_54.Text = IIf(Not IsDBNull(Rd("tb1_N_54")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_54")), "0")
        N_55.Text = IIf(Not IsDBNull(Rd("tb1_N_55")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_55")), "0")
        N_62.Text = IIf(Not IsDBNull(Rd("tb1_N_62")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_62")), "0")
        N_63.Text = IIf(Not IsDBNull(Rd("tb1_N_63")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_63")), "0")
        N_64.Text = IIf(Not IsDBNull(Rd("tb1_N_64")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_64")), "0")
        N_65.Text = IIf(Not IsDBNull(Rd("tb1_N_65")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_65")), "0")
        N_41A.Text = IIf(Not IsDBNull(Rd("tb1_N_41A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_41A")), "0")
        N_42A.Text = IIf(Not IsDBNull(Rd("tb1_N_42A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_42A")), "0")
        N_43A.Text = IIf(Not IsDBNull(Rd("tb1_N_43A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_43A")), "0")
        N_44A.Text = IIf(Not IsDBNull(Rd("tb1_N_44A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_44A")), "0")
        N_45A.Text = IIf(Not IsDBNull(Rd("tb1_N_45A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_45A")), "0")
        N_46A.Text = IIf(Not IsDBNull(Rd("tb1_N_46A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_46A")), "0")
        N_47A.Text = IIf(Not IsDBNull(Rd("tb1_N_47A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_47A")), "0")
        N_48A.Text = IIf(Not IsDBNull(Rd("tb1_N_48A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_48A")), "0")
        N_82.Text = IIf(Not IsDBNull(Rd("tb1_N_82")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_82")), "0")
        N_83.Text = IIf(Not IsDBNull(Rd("tb1_N_83")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_83")), "0")
        N_84.Text = IIf(Not IsDBNull(Rd("tb1_N_84")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_84")), "0")
        N_85.Text = IIf(Not IsDBNull(Rd("tb1_N_85")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_85")), "0")
        N_91A.Text = IIf(Not IsDBNull(Rd("tb1_N_91A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_91A")), "0")
        N_92A.Text = IIf(Not IsDBNull(Rd("tb1_N_92A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_92A")), "0")
        N_93A.Text = IIf(Not IsDBNull(Rd("tb1_N_93A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_93A")), "0")
        N_94A.Text = IIf(Not IsDBNull(Rd("tb1_N_94A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_94A")), "0")
        N_111.Text = IIf(Not IsDBNull(Rd("tb1_N_111")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_111")), "0")
        N_112.Text = IIf(Not IsDBNull(Rd("tb1_N_112")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_112")), "0")
        N_113.Text = IIf(Not IsDBNull(Rd("tb1_N_113")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_113")), "0")
        N_114.Text = IIf(Not IsDBNull(Rd("tb1_N_114")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_114")), "0")
        N_115.Text = IIf(Not IsDBNull(Rd("tb1_N_115")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_115")), "0")
        ' The free-text columns are copied unchanged, and a null column shows as an empty box.
        N_901.Text = IIf(Not IsDBNull(Rd("tb1_N_901")), Rd("tb1_N_901"), "")
        N_902.Text = IIf(Not IsDBNull(Rd("tb1_N_902")), Rd("tb1_N_902"), "")
        N_903.Text = IIf(Not IsDBNull(Rd("tb1_N_903")), Rd("tb1_N_903"), "")

        '都道府県名
        TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD=" & TCD.Text, "")

        '保険者名
        HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD=" & TCD.Text & " And HCD=" & HCD.Text, "")

        'UPDブッキングデータに退避
        gupdchk(0) = ""
        ' Slot 0 is cleared and slot 1 takes the row's current UPDCHK, so the next Data_Update
        ' expects exactly this version. When the register handler calls this, it reads back the
        ' value Data_Update has just written.
        gupdchk(1) = CStr(Rd("tb1_UPDCHK"))

        '更新チェック用チェック情報（シーケンス）設定
        Session("UpdChk") = gupdchk

        Gamen_Set = True

    End Function

    ''' <summary>画面チェック</summary>
    ''' <remarks></remarks>
    Private Function Gamen_Check() As Boolean
        ' Every numeric input box goes through the same steps: narrow the characters, test them,
        ' then reformat. Every box is processed even after an error, so the totals at the end can
        ' always be parsed.
        Dim ErrFlg As Boolean = False
        ' Boxes are tested in the order written here, starting with N_2, so the first failing box
        ' in that order gets the focus.
        Dim ErrInput As TextBox = Nothing 'エラー発生時に初回のみフォーカスをセットするため
        ' Example: full-width "１，２３４" becomes "1,234" after StrConv, passes IsNumeric, and is
        ' written back as "1,234". "12a" fails and is replaced by 0.
        N_2.Text = StrConv(N_2.Text, VbStrConv.Narrow) '全角を半角に
        If Not IsNumeric(N_2.Text) Then
            ' Assigning the Integer 0 stores the text "0", so the box still parses for the totals
            ' below even though the check has failed.
            N_2.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                ErrInput = N_2
            End If
        Else
            ' Reformatting rounds any fraction to a whole number using the current culture's
            ' grouping, so "1234.4" becomes "1,234". This grouped text is what the totals and
            ' Sql_Update_Set_01 parse later, and Decimal.Parse accepts the separators.
            N_2.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_2.Text))
        End If
        N_3.Text = StrConv(N_3.Text, VbStrConv.Narrow) '全角を半角に
        If Not IsNumeric(N_3.Text) Then
            N_3.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                ErrInput = N_3
            End If
        Else
            N_3.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_3.Text))
        End If
        N_4.Text = StrConv(N_4.Text, VbStrConv.Narrow) '全角を半角に
        If Not IsNumeric(N_4.Text) Then
            N_4.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                ErrInput = N_4
            End If
        Else
            N_4.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_4.Text))
        End If
        N_5.Text = StrConv(N_5.Text, VbStrConv.Narrow) '全角を半角に
        If Not IsNumeric(N_5.Text) Then
            N_5.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                ErrInput = N_5
            End If
        Else
            N_5.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_5.Text))
        End If


        N_12.Text = StrConv(N_12.Text, VbStrConv.Narrow) '全角を半角に
        If Not IsNumeric(N_12.Text) Then
            N_12.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                ErrInput = N_12
            End If
        Else
            N_12.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_12.Text))
        End If
        N_13.Text = StrConv(N_13.Text, VbStrConv.Narrow) '全角を半角に
        If Not IsNumeric(N_13.Text) Then
            N_13.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                ErrInput = N_13
            End If
        Else
            N_13.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_13.Text))
        End If
        N_14.Text = StrConv(N_14.Text, VbStrConv.Narrow) '全角を半角に
        If Not IsNumeric(N_14.Text) Then
            N_14.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                ErrInput = N_14
            End If
        Else
            N_14.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_14.Text))
        End If
        N_15.Text = StrConv(N_15.Text, VbStrConv.Narrow) '全角を半角に
        If Not IsNumeric(N_15.Text) Then
            N_15.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                ErrInput = N_15
            End If
        Else
            N_15.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_15.Text))
        End If

        N_22.Text = StrConv(N_22.Text, VbStrConv.Narrow) '全角を半角に
        If Not IsNumeric(N_22.Text) Then
            N_22.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                ErrInput = N_22
            End If
        Else
            N_22.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_22.Text))
        End If
        N_23.Text = StrConv(N_23.Text, VbStrConv.Narrow) '全角を半角に
        If Not IsNumeric(N_23.Text) Then
            N_23.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                ErrInput = N_23
            End If
        Else
            N_23.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_23.Text))
        End If
        N_24.Text = StrConv(N_24.Text, VbStrConv.Narrow) '全角を半角に
        If Not IsNumeric(N_24.Text) Then
            N_24.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                ErrInput = N_24
            End If
        Else
            N_24.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_24.Text))
        End If
        N_25.Text = StrConv(N_25.Text, VbStrConv.Narrow) '全角を半角に
        If Not IsNumeric(N_25.Text) Then
            N_25.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                ErrInput = N_25
            End If
        Else
            N_25.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_25.Text))
        End If

        N_32.Text = StrConv(N_32.Text, VbStrConv.Narrow) '全角を半角に
        If Not IsNumeric(N_32.Text) Then
            N_32.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                ErrInput = N_32
            End If
        Else
            N_32.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_32.Text))
        End If
        N_33.Text = StrConv(N_33.Text, VbStrConv.Narrow) '全角を半角に
        If Not IsNumeric(N_33.Text) Then
            N_33.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                ErrInput = N_33
            End If
        Else
            N_33.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_33.Text))
        End If
        N_34.Text = StrConv(N_34.Text, VbStrConv.Narrow) '全角を半角に
        If Not IsNumeric(N_34.Text) Then
            N_34.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                ErrInput = N_34
            End If
        Else
            N_34.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_34.Text))
        End If
        N_35.Text = StrConv(N_35.Text, VbStrConv.Narrow) '全角を半角に
        If Not IsNumeric(N_35.Text) Then
            N_35.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                ErrInput = N_35
            End If
        Else
            N_35.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_35.Text))
        End If

        N_42.Text = StrConv(N_42.Text, VbStrConv.Narrow) '全角を半角に
        If Not IsNumeric(N_42.Text) Then
            N_42.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                ErrInput = N_42
            End If
        Else
            N_42.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_42.Text))
        End If
        N_43.Text = StrConv(N_43.Text, VbStrConv.Narrow) '全角を半角に
        If Not IsNumeric(N_43.Text) Then
            N_43.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                ErrInput = N_43
            End If
        Else
            N_43.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_43.Text))
        End If
        N_44.Text = StrConv(N_44.Text, VbStrConv.Narrow) '全角を半角に
        If Not IsNumeric(N_44.Text) Then
            N_44.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                ErrInput = N_44
            End If
        Else
            N_44.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_44.Text))
        End If
        N_45.Text = StrConv(N_45.Text, VbStrConv.Narrow) '全角を半角に
        If Not IsNumeric(N_45.Text) Then
            N_45.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                ErrInput = N_45
            End If
        Else
            N_45.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_45.Text))
        End If

        N_102.Text = StrConv(N_102.Text, VbStrConv.Narrow) '全角を半角に
        If Not IsNumeric(N_102.Text) Then
            N_102.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                ErrInput = N_102
            End If
        Else
            N_102.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_102.Text))
        End If
        N_103.Text = StrConv(N_103.Text, VbStrConv.Narrow) '全角を半角に
        If Not IsNumeric(N_103.Text) Then
            N_103.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                ErrInput = N_103
            End If
        Else
            N_103.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_103.Text))
        End If
        N_104.Text = StrConv(N_104.Text, VbStrConv.Narrow) '全角を半角に
        If Not IsNumeric(N_104.Text) Then
            N_104.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                ErrInput = N_104
            End If
        Else
            N_104.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_104.Text))
        End If
        N_105.Text = StrConv(N_105.Text, VbStrConv.Narrow) '全角を半角に
        If Not IsNumeric(N_105.Text) Then
            N_105.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                ErrInput = N_105
            End If
        Else
            N_105.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_105.Text))
        End If

        ' N_52 through N_65 are locked by ReadOnlySet for gikbn1 2, 3 and 5. They still pass
        ' through this check and into the totals and the UPDATE, using the text loaded by
        ' Gamen_Set.
        N_52.Text = StrConv(N_52.Text, VbStrConv.Narrow) '全角を半角に
        If Not IsNumeric(N_52.Text) Then
            N_52.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                ErrInput = N_52
            End If
        Else
            N_52.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_52.Text))
        End If
        N_53.Text = StrConv(N_53.Text, VbStrConv.Narrow) '全角を半角に
        If Not IsNumeric(N_53.Text) Then
            N_53.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                ErrInput = N_53
            End If
        Else
            N_53.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_53.Text))
        End If
        N_54.Text = StrConv(N_54.Text, VbStrConv.Narrow) '全角を半角に
        If Not IsNumeric(N_54.Text) Then
            N_54.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                ErrInput = N_54
            End If
        Else
            N_54.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_54.Text))
        End If
        N_55.Text = StrConv(N_55.Text, VbStrConv.Narrow) '全角を半角に
        If Not IsNumeric(N_55.Text) Then
            N_55.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                ErrInput = N_55
            End If
        Else
            N_55.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_55.Text))
        End If

        N_62.Text = StrConv(N_62.Text, VbStrConv.Narrow) '全角を半角に
        If Not IsNumeric(N_62.Text) Then
            N_62.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                ErrInput = N_62
            End If
        Else
            N_62.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_62.Text))
        End If
        N_63.Text = StrConv(N_63.Text, VbStrConv.Narrow) '全角を半角に
        If Not IsNumeric(N_63.Text) Then
            N_63.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                ErrInput = N_63
            End If
        Else
            N_63.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_63.Text))
        End If
        N_64.Text = StrConv(N_64.Text, VbStrConv.Narrow) '全角を半角に
        If Not IsNumeric(N_64.Text) Then
            N_64.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                ErrInput = N_64
            End If
        Else
            N_64.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_64.Text))
        End If
        N_65.Text = StrConv(N_65.Text, VbStrConv.Narrow) '全角を半角に
        If Not IsNumeric(N_65.Text) Then
            N_65.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                ErrInput = N_65
            End If
        Else
            N_65.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_65.Text))
        End If


        ' N_41A through N_48A may also be locked. A locked box keeps the grouped text from
        ' Gamen_Set or an earlier check, so it passes here.
        N_41A.Text = StrConv(N_41A.Text, VbStrConv.Narrow) '全角を半角に
        If Not IsNumeric(N_41A.Text) Then
            N_41A.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                ErrInput = N_41A
            End If
        Else
            N_41A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_41A.Text))
        End If
        N_42A.Text = StrConv(N_42A.Text, VbStrConv.Narrow) '全角を半角に
        If Not IsNumeric(N_42A.Text) Then
            N_42A.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                ErrInput = N_42A
            End If
        Else
            N_42A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_42A.Text))
        End If
        N_43A.Text = StrConv(N_43A.Text, VbStrConv.Narrow) '全角を半角に
        If Not IsNumeric(N_43A.Text) Then
            N_43A.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                ErrInput = N_43A
            End If
        Else
            N_43A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_43A.Text))
        End If
        N_44A.Text = StrConv(N_44A.Text, VbStrConv.Narrow) '全角を半角に
        If Not IsNumeric(N_44A.Text) Then
            N_44A.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                ErrInput = N_44A
            End If
        Else
            N_44A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_44A.Text))
        End If
        N_45A.Text = StrConv(N_45A.Text, VbStrConv.Narrow) '全角を半角に
        If Not IsNumeric(N_45A.Text) Then
            N_45A.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                ErrInput = N_45A
            End If
        Else
            N_45A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_45A.Text))
        End If
        N_46A.Text = StrConv(N_46A.Text, VbStrConv.Narrow) '全角を半角に
        If Not IsNumeric(N_46A.Text) Then
            N_46A.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                ErrInput = N_46A
            End If
        Else
            N_46A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_46A.Text))
        End If
        N_47A.Text = StrConv(N_47A.Text, VbStrConv.Narrow) '全角を半角に
        If Not IsNumeric(N_47A.Text) Then
            N_47A.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                ErrInput = N_47A
            End If
        Else
            N_47A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_47A.Text))
        End If
        N_48A.Text = StrConv(N_48A.Text, VbStrConv.Narrow) '全角を半角に
        If Not IsNumeric(N_48A.Text) Then
            N_48A.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                ErrInput = N_48A
            End If
        Else
            N_48A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_48A.Text))
        End If

        N_82.Text = StrConv(N_82.Text, VbStrConv.Narrow) '全角を半角に
        If Not IsNumeric(N_82.Text) Then
            N_82.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                ErrInput = N_82
            End If
        Else
            N_82.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_82.Text))
        End If
        N_83.Text = StrConv(N_83.Text, VbStrConv.Narrow) '全角を半角に
        If Not IsNumeric(N_83.Text) Then
            N_83.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                ErrInput = N_83
            End If
        Else
            N_83.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_83.Text))
        End If
        N_84.Text = StrConv(N_84.Text, VbStrConv.Narrow) '全角を半角に
        If Not IsNumeric(N_84.Text) Then
            N_84.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                ErrInput = N_84
            End If
        Else
            N_84.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_84.Text))
        End If
        N_85.Text = StrConv(N_85.Text, VbStrConv.Narrow) '全角を半角に
        If Not IsNumeric(N_85.Text) Then
            N_85.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                ErrInput = N_85
            End If
        Else
            N_85.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_85.Text))
        End If

        ' N_111 to N_115 are validated and saved but are not part of the four totals below.
        N_111.Text = StrConv(N_111.Text, VbStrConv.Narrow) '全角を半角に
        If Not IsNumeric(N_111.Text) Then
            N_111.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                ErrInput = N_111
            End If
        Else
            N_111.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_111.Text))
        End If
        N_112.Text = StrConv(N_112.Text, VbStrConv.Narrow) '全角を半角に
        If Not IsNumeric(N_112.Text) Then
            N_112.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                ErrInput = N_112
            End If
        Else
            N_112.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_112.Text))
        End If
        N_113.Text = StrConv(N_113.Text, VbStrConv.Narrow) '全角を半角に
        If Not IsNumeric(N_113.Text) Then
            N_113.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                ErrInput = N_113
            End If
        Else
            N_113.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_113.Text))
        End If
        N_114.Text = StrConv(N_114.Text, VbStrConv.Narrow) '全角を半角に
        If Not IsNumeric(N_114.Text) Then
            N_114.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                ErrInput = N_114
            End If
        Else
            N_114.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_114.Text))
        End If
        N_115.Text = StrConv(N_115.Text, VbStrConv.Narrow) '全角を半角に
        If Not IsNumeric(N_115.Text) Then
            N_115.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                ErrInput = N_115
            End If
        Else
            N_115.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_115.Text))
        End If

        ' The free-text boxes are cut to their MaxLength by cm.StrCut rather than rejected, and
        ' their content is not otherwise checked.
        N_901.Text = cm.StrCut(N_901.Text, N_901.MaxLength)
        N_902.Text = cm.StrCut(N_902.Text, N_902.MaxLength)
        N_903.Text = cm.StrCut(N_903.Text, N_903.MaxLength)


        ' Each total adds the same position from eleven rows; for N_91A these are N_2, 12, 22, 32,
        ' 42, 102, 52, 62, 41A, 45A and 82. With N_2 "1,000", N_12 "250" and the rest "0", N_91A
        ' becomes "1,250". Invalid boxes were already reset to "0", so the totals are refreshed
        ' even when the check fails.
        N_91A.Text = String.Format("{0:###,###,###,##0}", _
                                     Decimal.Parse(N_2.Text) + _
                                     Decimal.Parse(N_12.Text) + _
                                     Decimal.Parse(N_22.Text) + _
                                     Decimal.Parse(N_32.Text) + _
                                     Decimal.Parse(N_42.Text) + _
                                     Decimal.Parse(N_102.Text) + _
                                     Decimal.Parse(N_52.Text) + _
                                     Decimal.Parse(N_62.Text) + _
                                     Decimal.Parse(N_41A.Text) + _
                                     Decimal.Parse(N_45A.Text) + _
                                     Decimal.Parse(N_82.Text))
        ' This is the same sum for the next position, ending with N_42A, N_46A and N_83.
        N_92A.Text = String.Format("{0:###,###,###,##0}", _
                                     Decimal.Parse(N_3.Text) + _
                                     Decimal.Parse(N_13.Text) + _
                                     Decimal.Parse(N_23.Text) + _
                                     Decimal.Parse(N_33.Text) + _
                                     Decimal.Parse(N_43.Text) + _
                                     Decimal.Parse(N_103.Text) + _
                                     Decimal.Parse(N_53.Text) + _
                                     Decimal.Parse(N_63.Text) + _
                                     Decimal.Parse(N_42A.Text) + _
                                     Decimal.Parse(N_46A.Text) + _
                                     Decimal.Parse(N_83.Text))
        ' This is the third position, ending with N_43A, N_47A and N_84.
        N_93A.Text = String.Format("{0:###,###,###,##0}", _
                                     Decimal.Parse(N_4.Text) + _
                                     Decimal.Parse(N_14.Text) + _
                                     Decimal.Parse(N_24.Text) + _
                                     Decimal.Parse(N_34.Text) + _
                                     Decimal.Parse(N_44.Text) + _
                                     Decimal.Parse(N_104.Text) + _
                                     Decimal.Parse(N_54.Text) + _
                                     Decimal.Parse(N_64.Text) + _
                                     Decimal.Parse(N_43A.Text) + _
                                     Decimal.Parse(N_47A.Text) + _
                                     Decimal.Parse(N_84.Text))
        ' This is the fourth position, ending with N_44A, N_48A and N_85.
        N_94A.Text = String.Format("{0:###,###,###,##0}", _
                                     Decimal.Parse(N_5.Text) + _
                                     Decimal.Parse(N_15.Text) + _
                                     Decimal.Parse(N_25.Text) + _
                                     Decimal.Parse(N_35.Text) + _
                                     Decimal.Parse(N_45.Text) + _
                                     Decimal.Parse(N_105.Text) + _
                                     Decimal.Parse(N_55.Text) + _
                                     Decimal.Parse(N_65.Text) + _
                                     Decimal.Parse(N_44A.Text) + _
                                     Decimal.Parse(N_48A.Text) + _
                                     Decimal.Parse(N_85.Text))

        ' The error branch runs only after every box has been normalised and the totals rebuilt.
        ' The user sees the "0" replacements and the new totals, and the caller skips all database
        ' work.
        If ErrFlg = True Then
            JMsgBox("データチェック", "入力内容を確認して下さい。")
            ' ErrFlg and ErrInput are set together, so ErrInput is not Nothing here.
            ErrInput.Focus()
            Gamen_Check = False
            Exit Function
        End If

        Gamen_Check = True

    End Function

    ''' <summary>
    ''' UPDATE文の編集
    ''' </summary>
    ''' <remarks></remarks>
    Private Function Sql_Update_Set_01() As String
        ' Each numeric column is written through Decimal.Parse(...).ToString, which drops the
        ' grouping: "1,234" goes into the SQL as 1234. This must follow Gamen_Check in the same
        ' request, because unchecked text would make Decimal.Parse throw.
        Dim SQLStr As String = ""

        'SQL文の編集
        SQLStr = "UPDATE 別表N年 SET "
        SQLStr += " N_2 = " & " " & Decimal.Parse(N_2.Text).ToString
        SQLStr += ",N_3 = " & " " & Decimal.Parse(N_3.Text).ToString
        SQLStr += ",N_4 = " & " " & Decimal.Parse(N_4.Text).ToString
        SQLStr += ",N_5 = " & " " & Decimal.Parse(N_5.Text).ToString
        SQLStr += ",N_12 = " & " " & Decimal.Parse(N_12.Text).ToString
        SQLStr += ",N_13 = " & " " & Decimal.Parse(N_13.Text).ToString
        SQLStr += ",N_14 = " & " " & Decimal.Parse(N_14.Text).ToString
        SQLStr += ",N_15 = " & " " & Decimal.Parse(N_15.Text).ToString
        SQLStr += ",N_22 = " & " " & Decimal.Parse(N_22.Text).ToString
        SQLStr += ",N_23 = " & " " & Decimal.Parse(N_23.Text).ToString
        SQLStr += ",N_24 = " & " " & Decimal.Parse(N_24.Text).ToString
        SQLStr += ",N_25 = " & " " & Decimal.Parse(N_25.Text).ToString
        SQLStr += ",N_32 = " & " " & Decimal.Parse(N_32.Text).ToString
        SQLStr += ",N_33 = " & " " & Decimal.Parse(N_33.Text).ToString
        SQLStr += ",N_34 = " & " " & Decimal.Parse(N_34.Text).ToString
        SQLStr += ",N_35 = " & " " & Decimal.Parse(N_35.Text).ToString
        SQLStr += ",N_42 = " & " " & Decimal.Parse(N_42.Text).ToString
        SQLStr += ",N_43 = " & " " & Decimal.Parse(N_43.Text).ToString
        SQLStr += ",N_44 = " & " " & Decimal.Parse(N_44.Text).ToString
        SQLStr += ",N_45 = " & " " & Decimal.Parse(N_45.Text).ToString
        SQLStr += ",N_102 = " & " " & Decimal.Parse(N_102.Text).ToString
        SQLStr += ",N_103 = " & " " & Decimal.Parse(N_103.Text).ToString
        SQLStr += ",N_104 = " & " " & Decimal.Parse(N_104.Text).ToString
        SQLStr += ",N_105 = " & " " & Decimal.Parse(N_105.Text).ToString
        SQLStr += ",N_52 = " & " " & Decimal.Parse(N_52.Text).ToString
        SQLStr += ",N_53 = " & " " & Decimal.Parse(N_53.Text).ToString
        SQLStr += ",N_54 = " & " " & Decimal.Parse(N_54.Text).ToString
        SQLStr += ",N_55 = " & " " & Decimal.Parse(N_55.Text).ToString
        SQLStr += ",N_62 = " & " " & Decimal.Parse(N_62.Text).ToString
        SQLStr += ",N_63 = " & " " & Decimal.Parse(N_63.Text).ToString
        SQLStr += ",N_64 = " & " " & Decimal.Parse(N_64.Text).ToString
        SQLStr += ",N_65 = " & " " & Decimal.Parse(N_65.Text).ToString
        SQLStr += ",N_41A = " & " " & Decimal.Parse(N_41A.Text).ToString
        SQLStr += ",N_42A = " & " " & Decimal.Parse(N_42A.Text).ToString
        SQLStr += ",N_43A = " & " " & Decimal.Parse(N_43A.Text).ToString
        SQLStr += ",N_44A = " & " " & Decimal.Parse(N_44A.Text).ToString
        SQLStr += ",N_45A = " & " " & Decimal.Parse(N_45A.Text).ToString
        SQLStr += ",N_46A = " & " " & Decimal.Parse(N_46A.Text).ToString
        SQLStr += ",N_47A = " & " " & Decimal.Parse(N_47A.Text).ToString
        SQLStr += ",N_48A = " & " " & Decimal.Parse(N_48A.Text).ToString
        SQLStr += ",N_82 = " & " " & Decimal.Parse(N_82.Text).ToString
        SQLStr += ",N_83 = " & " " & Decimal.Parse(N_83.Text).ToString
        SQLStr += ",N_84 = " & " " & Decimal.Parse(N_84.Text).ToString
        SQLStr += ",N_85 = " & " " & Decimal.Parse(N_85.Text).ToString
        ' The totals are taken from the read-only boxes that Gamen_Check has just recomputed.
        SQLStr += ",N_91A = " & " " & Decimal.Parse(N_91A.Text).ToString
        SQLStr += ",N_92A = " & " " & Decimal.Parse(N_92A.Text).ToString
        SQLStr += ",N_93A = " & " " & Decimal.Parse(N_93A.Text).ToString
        SQLStr += ",N_94A = " & " " & Decimal.Parse(N_94A.Text).ToString
        SQLStr += ",N_111 = " & " " & Decimal.Parse(N_111.Text).ToString
        SQLStr += ",N_112 = " & " " & Decimal.Parse(N_112.Text).ToString
        SQLStr += ",N_113 = " & " " & Decimal.Parse(N_113.Text).ToString
        SQLStr += ",N_114 = " & " " & Decimal.Parse(N_114.Text).ToString
        SQLStr += ",N_115 = " & " " & Decimal.Parse(N_115.Text).ToString
        ' The text columns pass through cm.SanitizeSQL and are wrapped in single quotes.
        SQLStr += ",N_901 = '" & (cm.SanitizeSQL(N_901.Text)) & "'"
        SQLStr += ",N_902 = '" & (cm.SanitizeSQL(N_902.Text)) & "'"
        SQLStr += ",N_903 = '" & (cm.SanitizeSQL(N_903.Text)) & "'"
        ' The row receives the new lock value from gupdchk(0), which Data_Update sets just before
        ' it builds this statement.
        SQLStr += ",UPDCHK = '" & gupdchk(0) & "'"

        ' This uses the same key as Sql_Select_Set, without the tb1 alias.
        SQLStr += "  where " & " " _
                & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & " = TCD and " _
                & " " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & " = HCD and  " _
                & " '" & gﾈﾝﾄﾞ & "' = NENDO " _
                & " and " _
                & " 区分 = " & " " & gikbn1

        ' This UPDCHK condition makes the statement match no row if the row was changed after it
        ' was loaded. Data_Update turns that zero count into the "another user" error.
        SQLStr += " AND UPDCHK = '" & gupdchk(1) & "';"

        Sql_Update_Set_01 = SQLStr

    End Function


    ''' <summary>
    ''' 給付別表Ｎ表データの年度更新を行う
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub 登録ボタン_Click(sender As Object, e As EventArgs) Handles 登録ボタン.Click
        ' The save proceeds in order: validate, then one transaction that updates the row and
        ' reads it back, commit, and finally mark the page as saved.
        Dim db As OdbcDbIf = New OdbcDbIf
        ' It has nine slots to match gupdchk. The copy lets a failed save restore the lock values
        ' from before Data_Update changed them.
        Dim updChkWk(8) As String 'チェック後、更新失敗からのロールバック用
        Dim msg As String = System.Reflection.MethodInfo.GetCurrentMethod.Name

        ' When Gamen_Check fails, the database is not touched. The user sees only its alert and
        ' the corrected values.
        If (Gamen_Check()) Then
            'ワークエリアに記憶
            Array.Copy(gupdchk, updChkWk, 9)

            Try
                db.Connect("kokuho")
                ' Data_Update and the Data_Set overload share this transaction, so the re-read
                ' sees the new values. A failure in either one undoes both through the rollback
                ' below.
                db.BeginTransaction() 'トランザクション開始

                '送付先データ更新処理
                Data_Update(db)

                'データセット（1レコードのみ）
                Data_Set(db)


                ' The commit comes after Data_Set has already refreshed the controls and the
                ' session. If the commit throws, the Catch restores the lock snapshot.
                db.CommitTransaction()
                ' An empty OnClientClick is the "saved" marker that 戻るボタン_Click checks.
                ' Button.OnClientClick is kept in view state, so it carries to later postbacks. It
                ' is cleared only after the commit succeeds.
                [戻るボタン].OnClientClick = ""
                JMsgBox("データ登録", "入力したデータを登録しました。")

                [戻るボタン].Focus()

            Catch ex As Exception
                'スナップショットに戻す
                Array.Copy(updChkWk, gupdchk, 9)

                'UPDブッキングデータに退避(更新エラー)
                gupdchk(0) = String.Empty
                ' Slot 0 is emptied, and slot 1 is back at its value from before the save, so the
                ' next attempt checks against that same version again.
                Session("UpdChk") = gupdchk

                ' Undoes the UPDATE. The connection is then closed in the Finally, whether or not
                ' the rollback itself succeeds.
                db.RollbackTransaction()
                Dim ipaddr As String = System.Web.HttpContext.Current.Request.UserHostAddress
                Dim browser As String = Me.Request.Browser.Browser + Me.Request.Browser.Version
                cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, ipaddr, browser, guserid, "別N画面年12", msg, ex.Source, ex.Message))
                ' The exception message, such as the conflict text from Data_Update, is shown with
                ' the method name as the first line of the alert.
                JMsgBox(msg, ex.Message)

            Finally
                db.Disconnect()
            End Try

        Else
            Return
        End If

    End Sub

    ''' <summary>
    ''' 新規入力モード中止
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub 戻るボタン_Click(sender As Object, e As EventArgs) Handles 戻るボタン.Click

        ' Builds a log label and a div code from gikbn1. It then either hands off after a save or
        ' cleans up after a cancel, and redirects in both cases.
        Dim ShoriName As String
        Dim div As Integer = 0
        Dim fpath As String = ""

        ShoriName = "入力処理"
        ShoriName += "　別表Ｎ表"
        fpath = "FLG02"

        ' gikbn1 values 0 to 5 map to div 30 to 35 and a label suffix. Any other value leaves div
        ' at 0 and the label without a suffix. Example: gikbn1 = 2 gives the suffix "（70一般）" and
        ' div 32.
        Select Case gikbn1
            Case 0
                ShoriName += "（全体）"
                div = 30
            Case 1
                ShoriName += "（一般分）"
                div = 31
            Case 2
                ShoriName += "（70一般）"
                div = 32
            Case 3
                ShoriName += "（70現役）"
                div = 33
            Case 4
                ShoriName += "（未就学）"
                div = 34
            Case 5
                ShoriName += "（前高齢）"
                div = 35
        End Select

        ' An empty OnClientClick means a save committed on this page. Otherwise the postback
        ' happened only after the user accepted the client confirm, so nothing was saved.
        If [戻るボタン].OnClientClick = "" Then
            Dim tan As New TanClass
            ' The last argument is 1 only when gikbn1 = 4, and 0 otherwise.
            tan.TNS画(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝﾄﾞ, If(gikbn1 = 4, 1, 0))

            ' This branch passes gﾈﾝﾄﾞ for both date arguments of Log_Put. The cancel branch
            ' passes gﾈﾝﾄﾞ and gﾈﾝｹﾞﾂ.
            Call cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝﾄﾞ, HNM.Text, "地単年報", ShoriName, "")
        Else
            Dim db As OdbcDbIf = New OdbcDbIf
            ' The DELETE uses the same key as the SELECT and UPDATE: the NENDO text from gﾈﾝﾄﾞ,
            ' TCD, HCD and 区分.
            Dim SQLcmd = "Delete From 別表N年 Where NENDO ='" & gﾈﾝﾄﾞ & "'" & _
                                        " And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & _
                                        " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & _
                                        " And 区分 = " & gikbn1 & ";"
            ' The row is deleted only when cm.Refer2 returns 0 for column FLG02 of 東単有無表 at this
            ' key and div. Any other result keeps the row.
            If cm.Refer2("東単有無表", fpath, "NENDO ='" & gﾈﾝﾄﾞ & "'" & _
                                        " And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & _
                                        " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & _
                                        " And DIV = " & div, "") = 0 Then
                'テーブルのみの中止ならtanのみでOK
                Try
                    ' This runs outside any transaction and has no Catch. A database error here
                    ' leaves the handler, and the redirect below is not reached.
                    db.Connect("kokuho")
                    db.ExecuteSql5(SQLcmd, -1)
                Finally
                    db.Disconnect()
                    db.Dispose()
                End Try
            End If

            Call cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単年報", ShoriName & "（キャンセル）", "")

        End If

        ' An empty gmenu sends the user to TNMENU.aspx. Otherwise gmenu is used as the target
        ' address.
        If gmenu = "" Then
            Response.Redirect("TNMENU.aspx")
        Else
            Response.Redirect(gmenu)
        End If


    End Sub

    ''' <summary>
    ''' Registers a startup script that opens pName in a window named pTitle. The key gets a random
    ''' five-digit suffix from 0 to 99998, so several calls in one request register separate scripts
    ''' unless two draws are equal.
    ''' </summary>
    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")

        Dim gRand As New Random
        Dim WinKey As Integer = gRand.Next(99999)

        ClientScript.RegisterStartupScript(Me.GetType(), "Key" & WinKey.ToString("00000"), _
            "<script type='text/javascript'>window.open('" & pName & "','" & pTitle & _
            "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>")

    End Sub
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)

        ' CR, LF and both quote characters are removed from the second text so it stays inside the
        ' single-quoted JavaScript string. pMsg1 is inserted as given.
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace(Chr(34), "")

        ' The key "Mess1" is fixed, and ClientScript keeps only the first block registered under a
        ' given type and key. A second call in the same request therefore shows nothing. "\n" is a
        ' JavaScript escape that puts the two texts on separate lines.
        ClientScript.RegisterClientScriptBlock(Me.GetType(), "Mess1", "<script type='text/javascript'>alert('" & _
                                   pMsg1 & "\n" & pMsg2 & "'); </script>")

    End Sub
    ''' <summary> 
    ''' 読み取り専用項目の設定
    ''' </summary>
    ''' <remarks>区分に応じて読み取り専用とグレーアウトする領域の設定</remarks>
    Private Sub ReadOnlySet()
        ' gikbn1 of 2, 3, 4 or 5 locks N_2 to N_5 and N_41A to N_48A, while 0 and 1 leave every
        ' input box editable. Locking sets ReadOnly plus a fixed background colour, and both
        ' persist through view state.
        If gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 4 Or gikbn1 = 5 Then

            N_2.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_2.ReadOnly = True
            N_3.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_3.ReadOnly = True
            N_4.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_4.ReadOnly = True
            N_5.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_5.ReadOnly = True

            N_41A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_41A.ReadOnly = True
            N_42A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_42A.ReadOnly = True
            N_43A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_43A.ReadOnly = True
            N_44A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_44A.ReadOnly = True

            N_45A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_45A.ReadOnly = True
            N_46A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_46A.ReadOnly = True
            N_47A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_47A.ReadOnly = True
            N_48A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_48A.ReadOnly = True
        End If
        ' N_52 to N_55 and N_62 to N_65 are locked for 2, 3 and 5 but not for 4. With gikbn1 = 4
        ' these eight boxes stay editable while the group above is locked.
        If gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5 Then

            N_52.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_52.ReadOnly = True
            N_53.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_53.ReadOnly = True
            N_54.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_54.ReadOnly = True
            N_55.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_55.ReadOnly = True

            N_62.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_62.ReadOnly = True
            N_63.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_63.ReadOnly = True
            N_64.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_64.ReadOnly = True
            N_65.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_65.ReadOnly = True
        End If
    End Sub

End Class
End Namespace
