Imports System.Data
Imports System.Data.Odbc

Namespace KLTAN13
''' <summary>
''' Entry page for one month's 別表N row. The row is selected by prefecture, insurer, month, category
''' (gikbn1) and DIV, all taken from the session Param.
''' </summary>
Public Class 別N画面11
    Inherits System.Web.UI.Page

    ' Used by Gamen_Check in place of the runtime IsNumeric. It accepts exactly the text that
    ' Decimal.Parse reads with the current culture, so every field that passes can be formatted.
    Private Shared Function IsNumeric(ByVal value As String) As Boolean
        ' Decimal.TryParse here uses the current culture and the default number style. So "1,234",
        ' " 12 " and "-500" pass, while an empty box, Nothing, "1e3" or text with a currency sign
        ' fail. Text that Gamen_Set wrote back with thousands separators therefore passes again on
        ' the next save without being retyped.
        Dim d As Decimal
        ' The parsed value in d is discarded. Gamen_Check parses the text a second time with
        ' Decimal.Parse when it reformats, and that second parse succeeds for any text that passed
        ' here.
        Return Decimal.TryParse(value, d)
    End Function

    '
    '変数定義
    '
    Dim guserid As String
    ''' <summary>
    ''' Copied from the session on every request, because a new page instance starts with none of
    ''' them.
    ''' </summary>
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' Like gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ above, this number goes into the SELECT, UPDATE and DELETE conditions as
    ''' a plain integer literal, and into the HCD label padded to three digits.
    ''' </summary>
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' This Date is the row's month. Its string form is compared with TUKI, it drives the N_900
    ''' month shown in 年月, and it is written into TUKI.Text.
    ''' </summary>
    Dim gﾈﾝｹﾞﾂ As Date
    ''' <summary>
    ''' Only its year and its Wareki rendering are used, in the check key and the heading labels. It
    ''' takes no part in selecting the row.
    ''' </summary>
    Dim gﾈﾝﾄﾞ As Date
    ''' <summary>
    ''' gdiv picks the row in the SELECT and the UPDATE. The cancel path in 戻るボタン_Click deletes with
    ''' a fixed DIV of 0 instead.
    ''' </summary>
    Dim gdiv As Integer
    ''' <summary>
    ''' The page 戻るボタン_Click redirects to. Empty text sends the browser to TGMENU.aspx instead.
    ''' </summary>
    Dim gmenu As String
    ''' <summary>
    ''' gikbn1 is the 区分 value in every statement on this page. It also chooses the heading number,
    ''' the category name, the log text and the flag row DIV in 戻るボタン_Click.
    ''' </summary>
    Dim gikbn1 As Integer
    Dim gikbn2 As Integer
    Dim gikbn3 As Integer
    Dim gskbn1 As String
    Dim gskbn2 As String
    Dim gskbn3 As String
    Dim gchkkey As String
    ''' <summary>
    ''' Nine slots, of which this page writes only 0 (new token) and 1 (token expected in the
    ''' table). The 9 in the Array.Copy calls depends on this length.
    ''' </summary>
    Dim gupdchk() As String = {"", "", "", "", "", "", "", "", ""}
    ''' <summary>
    ''' Helper used for the Wareki text, master lookups, the flag lookup, text cutting, SQL quoting
    ''' and both logs. A new instance comes with each page instance.
    ''' </summary>
    Dim cm As New ClsCommon
    ''' <summary>
    ''' Page_Load replaces this with the value in Session("Param"), so its initial value is never
    ''' read by the other methods.
    ''' </summary>
    Dim pm As New ClsCommon.Param_Struct
    ''' <summary>
    ''' ロード時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' 共通項目取得
        If Session("Param") Is Nothing Then
            ' Response.Redirect ends the response here, so the lines below never run with an empty
            ' pm.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            ' If the session holds an object of another type, CType throws and the request fails
            ' before any field is copied.
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If
        '
        guserid = pm.guserid
        ' The other methods read only these copies, never pm, so each value must be copied here on
        ' every request before use.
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
        ' Fixed-width key, so TCD 13, HCD 5 and DIV 0 end in "1300500". In total it is 4+6+2+3+2 =
        ' 17 characters.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & _
                    gﾈﾝｹﾞﾂ.ToString("yyyyMM") & _
                    gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & _
                    gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & _
                    gdiv.ToString("d2")
        '
        If Not Session("UpdChk") Is Nothing Then
            ' Page fields are rebuilt on each request; the session carries the token slots from
            ' the load to the save postback.
            gupdchk = Session("UpdChk")
        End If
        '
        If Not IsPostBack Then
            '                       
            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"
            ﾈﾝﾄﾞ.Visible = False
            ﾈﾝｹﾞﾂ.Visible = False
            ' Hidden labels still keep their text in view state, and N_900 feeds the update.
            N_900.Visible = False
            ' Gamen_Set later fills TUKI with the month's string form, but the user never sees it.
            TUKI.Visible = False
            '
            N_5.ReadOnly = True
            ' N_5 is both read-only and hidden, so it is not rendered. It keeps the text Gamen_Set
            ' loaded through view state, and Sql_Update_Set_01 writes that text back unchanged.
            N_5.Visible = False
            ' A read-only TextBox is still rendered, but ASP.NET ignores its posted text. N_91A to
            ' N_94A therefore keep the loaded values and are written back as they were. They are
            ' also left out of Gamen_Check.
            N_91A.ReadOnly = True
            N_92A.ReadOnly = True
            N_93A.ReadOnly = True
            N_94A.ReadOnly = True
            '
            N_2.Attributes.Add("onfocus", "this.select();")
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
            N_101A.Attributes.Add("onfocus", "this.select();")
            N_102A.Attributes.Add("onfocus", "this.select();")
            N_103A.Attributes.Add("onfocus", "this.select();")
            N_104A.Attributes.Add("onfocus", "this.select();")
            N_105A.Attributes.Add("onfocus", "this.select();")
            N_106A.Attributes.Add("onfocus", "this.select();")
            N_107A.Attributes.Add("onfocus", "this.select();")
            N_901.Attributes.Add("onfocus", "this.select();")
            N_902.Attributes.Add("onfocus", "this.select();")
            N_903.Attributes.Add("onfocus", "this.select();")
            WK17.Attributes.Add("onfocus", "this.select();")
            '
            年月.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度　：　" & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & gﾈﾝｹﾞﾂ.ToString("M月")
            見出し.Text = "給付別表Ｎ表（" & If(gikbn1 = 0, "1", gikbn1) & "）"
            区分名.Text = cm.区分名表示1(gikbn1)
            ' Two digits with a leading zero, so 5 becomes "05". The lookup condition compares it
            ' as a number.
            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            ' cm.Refer receives the table, the column to return, a condition built from the label
            ' just set, and an empty last argument. TNM shows the result, and view state keeps it
            ' on later postbacks.
            TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            ' 戻るボタン_Click reads HNM.Text again as the insurer name in its log entry, so this label
            ' must be filled on the first request.
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text & " And HCD = " & HCD.Text, "")
            ' The overload without a connection is used here, and its Boolean result is ignored.
            ' When no row matches, the boxes keep their markup values and this call puts no UPDCHK
            ' token into the session.
            Data_Set()
            '
            '先頭ﾌｫｰｶｽ設定
            For Each cs In Page.Controls
                For Each c In cs.Controls
                    ' The exact type name is compared, so a class derived from TextBox does not
                    ' match.
                    If c.GetType.ToString = "System.Web.UI.WebControls.TextBox" Then
                        ' This test skips the read-only N_91A to N_94A and the hidden N_5.
                        If c.Visible = True And c.ReadOnly = False Then
                            c.Focus()
                            ' Exit For leaves only the inner loop, and the outer loop goes on with
                            ' the next top-level control.
                            Exit For
                        End If
                    End If
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' 給付マスタデータセット前処理
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Data_Set() As Boolean
        ' Used for the first display. It opens its own connection, shows errors as an alert and
        ' returns False instead of throwing.
        Dim rs As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim db As OdbcDbIf = New OdbcDbIf
        ' 戻り値 becomes True only when the query and Gamen_Set finish without an exception, whether
        ' or not a row was found.
        Dim 戻り値 As Boolean = False
        'SQL生成
        strSQL = Sql_Select_Set()
        Try
            ' "kokuho" is the connection name given to OdbcDbIf, and 登録ボタン_Click opens the same
            ' one for the save.
            db.Connect("kokuho")
            ' Gamen_Set copies every needed value into the controls and the session while the
            ' reader is open. Nothing reads from it after Disconnect in Finally.
            rs = db.ExecuteSql2(strSQL, -1)
            'データがある場合は、フィールドにセット
            If rs.HasRows Then
                ' Only the first matching row is used. With no row, the boxes, N_900 and the
                ' session token are left as they were.
                rs.Read()
                Gamen_Set(rs)
            End If
            戻り値 = True
        Catch ex As Exception
            ' The failure is shown as a browser alert titled "Data_Set" and is not logged, unlike
            ' in the overload that takes a connection.
            JMsgBox("Data_Set", ex.Message)
        Finally
            db.Disconnect()
            ' rs is still Nothing when Connect or ExecuteSql2 throws, and this check skips Dispose
            ' in that case.
            If Not rs Is Nothing Then
                rs.Dispose()
            End If
        End Try
        Return 戻り値
    End Function
    ''' <summary>
    ''' データ取得処理
    ''' </summary>
    ''' <param name="db">コネクション</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Data_Set(ByVal db As OdbcDbIf) As Boolean
        ' Used inside the save transaction on the caller's connection. Errors are logged and
        ' rethrown so 登録ボタン_Click can roll back.
        Dim rs As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim 戻り値 As Boolean = False
        ' The current method's name goes into the error log.
        Dim strMODULE As String = System.Reflection.MethodBase.GetCurrentMethod.Name
        'SQL生成
        strSQL = Sql_Select_Set()
        Try
            '別表Nよりデータ取得
            rs = db.ExecuteSql2(strSQL, -1)
            'データがある場合は、フィールドにセット
            If rs.HasRows Then
                ' Reading inside the transaction sees the UPDATE this request has just made.
                ' Gamen_Set therefore receives the new UPDCHK, which equals slot 0.
                rs.Read()
                Gamen_Set(rs)
            End If
            ' The reader is disposed here on success and in the Catch on failure, so it is not
            ' left open when control returns to 登録ボタン_Click.
            rs.Dispose()
            戻り値 = True
        Catch ex As Exception
            If rs IsNot Nothing Then rs.Dispose()
            ' Client address and browser are logged with the user and page so the failing request
            ' can be traced.
            Dim myHOSTNAME As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim myHOSTBRO As String = Request.Browser.Browser & Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, myHOSTNAME, myHOSTBRO, guserid, "別N画面11", strMODULE, ex.Source, ex.Message))
            ' The exception goes on to 登録ボタン_Click, which restores the token slots and rolls back.
            ' This method shows no alert itself.
            Throw ex
        End Try
        ' 登録ボタン_Click does not read this value. Success is signalled only by the absence of an
        ' exception.
        Return 戻り値
    End Function
    ''' <summary>
    ''' 別表N更新処理
    ''' </summary>
    ''' <param name="db">コネクション</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Data_Update(ByVal db As OdbcDbIf) As Boolean
        Dim strSQL As String = ""
        Dim 戻り値 As Boolean = False
        Dim strMODULE As String = System.Reflection.MethodBase.GetCurrentMethod.Name
        ' Holds the affected-row count returned by ExecuteSql5, which is compared with zero below.
        Dim updno As Long
        '排他制御
        Dim wrk As DateTime = DateTime.Now
        ' Slot 0 holds the token this save will write to UPDCHK. Slot 1 holds the token read when
        ' the row was shown. Sql_Update_Set_01 reads both slots, so this must run before it.
        gupdchk(0) = wrk.ToString("yyyy/MM/dd HH:mm:ss") & wrk.Millisecond
        ' The stamp "yyyy/MM/dd HH:mm:ss" is 19 characters, and the millisecond is appended
        ' without padding. Cutting to 20 therefore keeps only its first digit, so 345 ms and 3 ms
        ' both end in "3". The cut cannot fail, because at least one digit is always appended.
        gupdchk(0) = gupdchk(0).Substring(0, 20)
        Try
            ' The statement is built after slot 0 is set, so the new token is already in the SET
            ' clause, while slot 1 still holds the token loaded by Gamen_Set.
            strSQL = Sql_Update_Set_01()
            updno = db.ExecuteSql5(strSQL, -1) '別表N更新
            ' Zero rows means UPDCHK in the table no longer equals slot 1, so another save has
            ' changed the row since it was read. Throwing here makes the caller roll back.
            If updno = 0 Then
                ' 登録ボタン_Click shows this message through JMsgBox. A row that does not exist also
                ' gives zero, and no statement on this page inserts a row, so only an existing row
                ' can be saved.
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            End If
            '排他制御
            gupdchk(1) = gupdchk(0)
            Session("UpdChk") = gupdchk
            戻り値 = True
        Catch ex As Exception
            Dim myHOSTNAME As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim myHOSTBRO As String = Request.Browser.Browser & Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, myHOSTNAME, myHOSTBRO, guserid, "別N画面11", strMODULE, ex.Source, ex.Message))
            ' Both a conflict and any database error are logged here, then logged again by the
            ' Catch in 登録ボタン_Click.
            Throw ex
        End Try
        Return 戻り値
    End Function
    ''' <summary>
    ''' SELECT文生成
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Sql_Select_Set() As String
        ' Every column Gamen_Set reads must be aliased here as tb1_ plus the column name, or the
        ' reader lookup fails.
        Dim strSQL As String = ""
        '
        strSQL = "select "
        ' Gamen_Set reads the columns by alias, so their order here does not matter. A new amount
        ' box needs a line here and a matching Rd("tb1_...") read.
        strSQL += " tb1.NENDO as tb1_NENDO"               '年度                         保険者マスタ
        strSQL += ",tb1.区分 as tb1_区分"                 '区分
        strSQL += ",tb1.TCD as tb1_TCD"                   '都道府県
        strSQL += ",tb1.HCD as tb1_HCD"                   '保険者
        strSQL += ",tb1.N_3 as tb1_N_3"                 '保険
        strSQL += ",tb1.N_4 as tb1_N_4"                 '後期
        strSQL += ",tb1.N_12 as tb1_N_12"               '突合
        strSQL += ",tb1.N_14 as tb1_N_14"               '現年分
        strSQL += ",tb1.N_15 as tb1_N_15"               '小計
        strSQL += ",tb1.N_22 as tb1_N_22"               '介護
        strSQL += ",tb1.N_23 as tb1_N_23"               '国保分
        strSQL += ",tb1.N_25 as tb1_N_25"               '小計
        strSQL += ",tb1.N_32 as tb1_N_32"               '介護
        strSQL += ",tb1.N_33 as tb1_N_33"               '国保分
        strSQL += ",tb1.N_34 as tb1_N_34"               '保険者
        strSQL += ",tb1.N_42 as tb1_N_42"               '計画分　一般
        strSQL += ",tb1.N_43 as tb1_N_43"               '事後処理　一般
        strSQL += ",tb1.N_44 as tb1_N_44"               '計画分　退職
        strSQL += ",tb1.N_45 as tb1_N_45"               '事後処理　退職
        strSQL += ",tb1.N_52 as tb1_N_52"               '合計　計画分
        strSQL += ",tb1.N_53 as tb1_N_53"               '事後処理
        strSQL += ",tb1.N_54 as tb1_N_54"               'p稼働額
        strSQL += ",tb1.N_55 as tb1_N_55"               ' 実支出額

        strSQL += ",tb1.N_63 as tb1_N_63"               '一般　事後処理
        strSQL += ",tb1.N_64 as tb1_N_64"               '退職　計画分
        strSQL += ",tb1.N_65 as tb1_N_65"               '退職　事後処理
        strSQL += ",tb1.N_41A as tb1_N_41A"               '高額医療
        strSQL += ",tb1.N_43A as tb1_N_43A"               '一般　事後処理
        strSQL += ",tb1.N_44A as tb1_N_44A"               '退職　計画分
        strSQL += ",tb1.N_82 as tb1_N_82"               '療養給付費
        strSQL += ",tb1.N_83 as tb1_N_83"               '入院時食事
        strSQL += ",tb1.N_85 as tb1_N_85"               '看護
        strSQL += ",tb1.N_13 as tb1_N_13"               '後期高齢者　医療給付費分　事後
        strSQL += ",tb1.N_24 as tb1_N_24"               '診療報酬
        strSQL += ",tb1.N_35 as tb1_N_35"               '小計
        strSQL += ",tb1.N_62 as tb1_N_62"               '診療報酬　
        strSQL += ",tb1.N_42A as tb1_N_42A"               '課
        strSQL += ",tb1.N_84 as tb1_N_84"               '訪問
        strSQL += ",tb1.N_2 as tb1_N_2"               '保険
        strSQL += ",tb1.N_102 as tb1_N_102"               '高額療養費　基金拠出　計画分
        strSQL += ",tb1.N_103 as tb1_N_103"               '高額療養費　基金拠出　事後処理
        strSQL += ",tb1.N_104 as tb1_N_104"               '出産育児一時金　計画分
        strSQL += ",tb1.N_105 as tb1_N_105"               '出産育児一時金　事後処理

        strSQL += ",tb1.N_111 as tb1_N_111"               '出産費（保険給付）　計画分
        strSQL += ",tb1.N_112 as tb1_N_112"               '出産費（保険給付）　事後処理
        strSQL += ",tb1.N_113 as tb1_N_113"               '特定健康診査　計画分
        strSQL += ",tb1.N_114 as tb1_N_114"               '特定健康診査　事後処理
        strSQL += ",tb1.N_115 as tb1_N_115"               '特定保健指導　事後処理

        strSQL += ",tb1.N_901 as tb1_N_901"             '理由１
        strSQL += ",tb1.N_902 as tb1_N_902"             '理由２
        strSQL += ",tb1.N_903 as tb1_N_903"             '理由３
        strSQL += ",tb1.N_45A as tb1_N_45A"
        strSQL += ",tb1.N_46A as tb1_N_46A"
        strSQL += ",tb1.N_47A as tb1_N_47A"
        strSQL += ",tb1.N_48A as tb1_N_48A"
        strSQL += ",tb1.N_103A as tb1_N_103A"    '	療養費及び家族療養費（柔整）	
        strSQL += ",tb1.N_104A as tb1_N_104A"    '	訪問看護療養費（公費）	
        strSQL += ",tb1.N_105A as tb1_N_105A"    '	療養費及び家族療養費（治療用装具等）	
        strSQL += ",tb1.N_106A as tb1_N_106A"    '	助産費（保険給付）	
        strSQL += ",tb1.N_107A as tb1_N_107A"    '	移送費	
        strSQL += ",tb1.N_102A as tb1_N_102A"    '	訪問看護療養費（老人分）	
        strSQL += ",tb1.N_101A as tb1_N_101A"    '	訪問看護療養費	
        ' N_900 is fetched, but Gamen_Set computes the displayed N_900 from the month, and the
        ' UPDATE writes that computed value.
        strSQL += ",tb1.N_900 as tb1_N_900"          '計上月
        strSQL += ",tb1.N_5 as tb1_N_5"
        strSQL += ",tb1.N_91A as tb1_N_91A"        ' 加入者負担分（Ｄ表）　一般
        strSQL += ",tb1.N_92A as tb1_N_92A"        ' 計画分　退職
        strSQL += ",tb1.N_93A as tb1_N_93A"        ' 後期高齢　医療給付費　計画分
        strSQL += ",tb1.N_94A as tb1_N_94A"        ' 後期高齢　医療給付費　事後処理
        ' Gamen_Set puts this token into gupdchk(1), and it becomes the value the UPDATE's WHERE
        ' requires.
        strSQL += ",tb1.UPDCHK as tb1_UPDCHK"                  '排他用キー
        strSQL += " from 別表N as tb1"
        ' The month enters the query as the Date's string form, which follows the server culture.
        ' The update and the delete build it the same way, so all three must stay consistent.
        strSQL += "  where  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " = tb1.TCD" _
                & " and  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " = tb1.HCD" _
                & " and   '" & gﾈﾝｹﾞﾂ & "' = tb1.TUKI  and  tb1.区分 =  " & gikbn1 _
                & " And tb1.DIV = " & gdiv
        ' The statement ends with a semicolon, like the UPDATE and the DELETE, and goes to
        ' ExecuteSql2 as one string.
        strSQL += ";"
        Sql_Select_Set = strSQL
    End Function
    ''' <summary>
    ''' データセット
    ''' </summary>
    ''' <param name="Rd"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Gamen_Set(ByVal Rd As OdbcDataReader) As Boolean
        '
        N_900.Text = IIf(gﾈﾝｹﾞﾂ < "2002/06/01", DateAdd("M", -2, gﾈﾝｹﾞﾂ), DateAdd("M", -3, gﾈﾝｹﾞﾂ)).ToString.Substring(5, 2)
        ' NULL columns show as "0". The pattern prints separators and always at least one digit,
        ' so 1234567 gives "1,234,567" and 0 gives "0".
        N_2.Text = IIf(Not IsDBNull(Rd("tb1_N_2")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_2")), "0")
        ' Above, N_900 takes the month of a date two months before gﾈﾝｹﾞﾂ when gﾈﾝｹﾞﾂ is before
        ' 2002/06/01, and three months before otherwise. For example, 2010/04/01 becomes
        ' 2010/01/01, and with a culture whose date text starts "yyyy/MM", Substring(5, 2) gives
        ' "01". The string literal is converted to a Date for the comparison, and the extracted
        ' month depends on the culture's date layout.
        N_3.Text = IIf(Not IsDBNull(Rd("tb1_N_3")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_3")), "0")
        ' IIf evaluates both branches, so String.Format runs even on a DBNull value. That yields
        ' empty text, which is discarded in favour of "0".
        N_4.Text = IIf(Not IsDBNull(Rd("tb1_N_4")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_4")), "0")
        ' N_5 is filled like the other amounts even though it is hidden. The UPDATE stores this
        ' loaded text for N_5.
        N_5.Text = IIf(Not IsDBNull(Rd("tb1_N_5")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_5")), "0")
        N_12.Text = IIf(Not IsDBNull(Rd("tb1_N_12")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_12")), "0")
        N_13.Text = IIf(Not IsDBNull(Rd("tb1_N_13")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_13")), "0")
        N_14.Text = IIf(Not IsDBNull(Rd("tb1_N_14")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_14")), "0")
        N_15.Text = IIf(Not IsDBNull(Rd("tb1_N_15")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_15")), "0")
        ' Negative amounts keep their sign through the pattern. So -1234 shows as "-1,234", and
        ' Decimal.Parse in Sql_Update_Set_01 reads it back as -1234.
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
        ' Digits beyond the pattern's twelve are still printed with grouping, so 1234567890123
        ' shows as "1,234,567,890,123".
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
        ' The read-only N_91A to N_94A get their text only here. It survives postbacks through
        ' view state and goes straight into the UPDATE.
        N_91A.Text = IIf(Not IsDBNull(Rd("tb1_N_91A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_91A")), "0")
        N_92A.Text = IIf(Not IsDBNull(Rd("tb1_N_92A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_92A")), "0")
        N_93A.Text = IIf(Not IsDBNull(Rd("tb1_N_93A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_93A")), "0")
        N_94A.Text = IIf(Not IsDBNull(Rd("tb1_N_94A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_94A")), "0")
        N_111.Text = IIf(Not IsDBNull(Rd("tb1_N_111")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_111")), "0")
        N_112.Text = IIf(Not IsDBNull(Rd("tb1_N_112")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_112")), "0")
        N_113.Text = IIf(Not IsDBNull(Rd("tb1_N_113")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_113")), "0")
        N_114.Text = IIf(Not IsDBNull(Rd("tb1_N_114")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_114")), "0")
        N_115.Text = IIf(Not IsDBNull(Rd("tb1_N_115")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_115")), "0")

        ' A fractional stored value is rounded for display, so 12.5 shows as "13". The next save
        ' parses the displayed "13" and stores 13.
        N_101A.Text = IIf(Not IsDBNull(Rd("tb1_N_101A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_101A")), "0")
        N_102A.Text = IIf(Not IsDBNull(Rd("tb1_N_102A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_102A")), "0")
        N_103A.Text = IIf(Not IsDBNull(Rd("tb1_N_103A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_103A")), "0")
        N_104A.Text = IIf(Not IsDBNull(Rd("tb1_N_104A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_104A")), "0")
        N_105A.Text = IIf(Not IsDBNull(Rd("tb1_N_105A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_105A")), "0")
        N_106A.Text = IIf(Not IsDBNull(Rd("tb1_N_106A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_106A")), "0")
        N_107A.Text = IIf(Not IsDBNull(Rd("tb1_N_107A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_107A")), "0")


        ' NULL reasons show as empty text.
        N_901.Text = IIf(Not IsDBNull(Rd("tb1_N_901")), Rd("tb1_N_901"), "")
        N_902.Text = IIf(Not IsDBNull(Rd("tb1_N_902")), Rd("tb1_N_902"), "")
        N_903.Text = IIf(Not IsDBNull(Rd("tb1_N_903")), Rd("tb1_N_903"), "")

        ﾈﾝﾄﾞ.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度"
        ﾈﾝｹﾞﾂ.Text = cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & Val(gﾈﾝｹﾞﾂ.ToString("MM")) & "月"
        年月.Text = "  " & cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度 : " & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & gﾈﾝｹﾞﾂ.ToString("M月") & " (" & Val(N_900.Text) & "月診療分)"
        ' This uses the same Date-to-string conversion as the SQL conditions, so the label holds
        ' the exact text the row was matched on.
        TUKI.Text = gﾈﾝｹﾞﾂ
        '排他用キーをセッションに保存
        gupdchk(0) = ""
        ' This is where slot 1 gets the token the next update must match. Slot 0 stays cleared
        ' until a save builds a new one.
        gupdchk(1) = Rd("tb1_UPDCHK")
        ' Both slots are set before the array goes into the session, so a later request reads them
        ' as a pair.
        Session("UpdChk") = gupdchk
        ' The result is always True, and both Data_Set overloads ignore it.
        Gamen_Set = True
    End Function
    ''' <summary>
    ''' 入力チェック
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Gamen_Check() As Boolean
        ' Err_Flg and Err_Tbox are set together, so whenever Err_Flg is True at the end, Err_Tbox
        ' refers to a box.
        Dim Err_Flg As Boolean = False
        Dim Err_Tbox As TextBox = Nothing
        '数字チェック
        N_2.Text = StrConv(N_2.Text, VbStrConv.Narrow)
        ' A bad entry is reset to 0, and only the first bad box is kept for focus. Checking
        ' continues, so every box is normalised in one pass.
        If Not IsNumeric(N_2.Text) Then
            ' Assigning the Integer 0 to Text stores the string "0". The user sees 0 in place of
            ' the bad entry, and a later click submits that 0 unless the user changes it.
            N_2.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_2
            End If
        Else
            ' Reformatting with separators also rounds any fraction to a whole number, so 1234.5
            ' shows as "1,235". That text is what Sql_Update_Set_01 parses and stores.
            N_2.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_2.Text)))
        End If
        '
        N_3.Text = StrConv(N_3.Text, VbStrConv.Narrow)
        ' Each later block repeats the N_2 pattern: narrow the characters, test, then either zero
        ' and flag, or reformat. A new amount box needs its own block here, as well as lines in
        ' Gamen_Set and Sql_Update_Set_01.
        If Not IsNumeric(N_3.Text) Then
            N_3.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_3
            End If
        Else
            N_3.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_3.Text)))
        End If
        '
        N_4.Text = StrConv(N_4.Text, VbStrConv.Narrow)
        ' Example: full-width "１２３４" is narrowed to "1234", passes the test and is shown as
        ' "1,234". "abc" becomes "0" and flags this box if no earlier box was flagged.
        If Not IsNumeric(N_4.Text) Then
            N_4.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_4
            End If
        Else
            N_4.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_4.Text)))
        End If
        '
        N_12.Text = StrConv(N_12.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_12.Text) Then
            N_12.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_12
            End If
        Else
            N_12.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_12.Text)))
        End If
        '
        N_13.Text = StrConv(N_13.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_13.Text) Then
            N_13.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_13
            End If
        Else
            N_13.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_13.Text)))
        End If
        '
        N_14.Text = StrConv(N_14.Text, VbStrConv.Narrow)
        ' An emptied box fails the test, comes back as "0" and blocks this save. The next click
        ' then submits the 0.
        If Not IsNumeric(N_14.Text) Then
            N_14.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_14
            End If
        Else
            N_14.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_14.Text)))
        End If
        '
        N_15.Text = StrConv(N_15.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_15.Text) Then
            N_15.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_15
            End If
        Else
            N_15.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_15.Text)))
        End If
        '
        N_22.Text = StrConv(N_22.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_22.Text) Then
            N_22.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_22
            End If
        Else
            N_22.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_22.Text)))
        End If
        '
        N_23.Text = StrConv(N_23.Text, VbStrConv.Narrow)
        ' Surrounding spaces and a leading minus pass the test, so " -12 " is reformatted to
        ' "-12".
        If Not IsNumeric(N_23.Text) Then
            N_23.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_23
            End If
        Else
            N_23.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_23.Text)))
        End If
        '
        N_24.Text = StrConv(N_24.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_24.Text) Then
            N_24.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_24
            End If
        Else
            N_24.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_24.Text)))
        End If
        '
        N_25.Text = StrConv(N_25.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_25.Text) Then
            N_25.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_25
            End If
        Else
            N_25.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_25.Text)))
        End If
        '
        N_32.Text = StrConv(N_32.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_32.Text) Then
            N_32.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_32
            End If
        Else
            N_32.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_32.Text)))
        End If
        '
        N_33.Text = StrConv(N_33.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_33.Text) Then
            N_33.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_33
            End If
        Else
            N_33.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_33.Text)))
        End If
        '
        N_34.Text = StrConv(N_34.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_34.Text) Then
            N_34.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_34
            End If
        Else
            N_34.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_34.Text)))
        End If
        '
        N_35.Text = StrConv(N_35.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_35.Text) Then
            N_35.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_35
            End If
        Else
            N_35.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_35.Text)))
        End If
        '
        N_42.Text = StrConv(N_42.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_42.Text) Then
            N_42.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_42
            End If
        Else
            N_42.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_42.Text)))
        End If
        '
        N_43.Text = StrConv(N_43.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_43.Text) Then
            N_43.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_43
            End If
        Else
            N_43.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_43.Text)))
        End If
        '
        N_44.Text = StrConv(N_44.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_44.Text) Then
            N_44.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_44
            End If
        Else
            N_44.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_44.Text)))
        End If
        '
        N_45.Text = StrConv(N_45.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_45.Text) Then
            N_45.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_45
            End If
        Else
            N_45.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_45.Text)))
        End If
        '
        N_102.Text = StrConv(N_102.Text, VbStrConv.Narrow)
        ' The checks run in this listed order, not in numeric order. N_102 to N_105 come before
        ' N_52, so if N_102 and N_52 are both bad, focus goes to N_102.
        If Not IsNumeric(N_102.Text) Then
            N_102.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_102
            End If
        Else
            N_102.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_102.Text)))
        End If
        '
        N_103.Text = StrConv(N_103.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_103.Text) Then
            N_103.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_103
            End If
        Else
            N_103.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_103.Text)))
        End If
        '
        N_104.Text = StrConv(N_104.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_104.Text) Then
            N_104.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_104
            End If
        Else
            N_104.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_104.Text)))
        End If
        '
        N_105.Text = StrConv(N_105.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_105.Text) Then
            N_105.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_105
            End If
        Else
            N_105.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_105.Text)))
        End If
        '
        N_52.Text = StrConv(N_52.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_52.Text) Then
            N_52.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_52
            End If
        Else
            N_52.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_52.Text)))
        End If
        '
        N_53.Text = StrConv(N_53.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_53.Text) Then
            N_53.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_53
            End If
        Else
            N_53.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_53.Text)))
        End If
        '
        N_54.Text = StrConv(N_54.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_54.Text) Then
            N_54.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_54
            End If
        Else
            N_54.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_54.Text)))
        End If
        '
        N_55.Text = StrConv(N_55.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_55.Text) Then
            N_55.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_55
            End If
        Else
            N_55.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_55.Text)))
        End If
        '
        N_62.Text = StrConv(N_62.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_62.Text) Then
            N_62.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_62
            End If
        Else
            N_62.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_62.Text)))
        End If
        '
        N_63.Text = StrConv(N_63.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_63.Text) Then
            N_63.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_63
            End If
        Else
            N_63.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_63.Text)))
        End If
        '
        N_64.Text = StrConv(N_64.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_64.Text) Then
            N_64.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_64
            End If
        Else
            N_64.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_64.Text)))
        End If
        '
        N_65.Text = StrConv(N_65.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_65.Text) Then
            N_65.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_65
            End If
        Else
            N_65.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_65.Text)))
        End If
        '
        N_41A.Text = StrConv(N_41A.Text, VbStrConv.Narrow)
        ' The A-suffixed boxes N_41A to N_48A follow. N_91A to N_94A are absent because they are
        ' read-only.
        If Not IsNumeric(N_41A.Text) Then
            N_41A.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_41A
            End If
        Else
            N_41A.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_41A.Text)))
        End If
        '
        N_42A.Text = StrConv(N_42A.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_42A.Text) Then
            N_42A.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_42A
            End If
        Else
            N_42A.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_42A.Text)))
        End If
        '
        N_43A.Text = StrConv(N_43A.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_43A.Text) Then
            N_43A.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_43A
            End If
        Else
            N_43A.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_43A.Text)))
        End If
        '
        N_44A.Text = StrConv(N_44A.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_44A.Text) Then
            N_44A.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_44A
            End If
        Else
            N_44A.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_44A.Text)))
        End If
        '
        N_45A.Text = StrConv(N_45A.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_45A.Text) Then
            N_45A.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_45A
            End If
        Else
            N_45A.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_45A.Text)))
        End If
        '
        N_46A.Text = StrConv(N_46A.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_46A.Text) Then
            N_46A.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_46A
            End If
        Else
            N_46A.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_46A.Text)))
        End If
        '
        N_47A.Text = StrConv(N_47A.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_47A.Text) Then
            N_47A.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_47A
            End If
        Else
            N_47A.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_47A.Text)))
        End If
        '
        N_48A.Text = StrConv(N_48A.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_48A.Text) Then
            N_48A.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_48A
            End If
        Else
            N_48A.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_48A.Text)))
        End If
        '
        N_82.Text = StrConv(N_82.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_82.Text) Then
            N_82.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_82
            End If
        Else
            N_82.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_82.Text)))
        End If
        '
        N_83.Text = StrConv(N_83.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_83.Text) Then
            N_83.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_83
            End If
        Else
            N_83.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_83.Text)))
        End If
        '
        N_84.Text = StrConv(N_84.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_84.Text) Then
            N_84.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_84
            End If
        Else
            N_84.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_84.Text)))
        End If
        '
        N_85.Text = StrConv(N_85.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_85.Text) Then
            N_85.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_85
            End If
        Else
            N_85.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_85.Text)))
        End If
        '
        N_111.Text = StrConv(N_111.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_111.Text) Then
            N_111.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_111
            End If
        Else
            N_111.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_111.Text)))
        End If
        '
        N_112.Text = StrConv(N_112.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_112.Text) Then
            N_112.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_112
            End If
        Else
            N_112.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_112.Text)))
        End If
        '
        N_113.Text = StrConv(N_113.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_113.Text) Then
            N_113.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_113
            End If
        Else
            N_113.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_113.Text)))
        End If
        '
        N_114.Text = StrConv(N_114.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_114.Text) Then
            N_114.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_114
            End If
        Else
            N_114.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_114.Text)))
        End If
        '
        N_115.Text = StrConv(N_115.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_115.Text) Then
            N_115.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_115
            End If
        Else
            N_115.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_115.Text)))
        End If
        '
        N_101A.Text = StrConv(N_101A.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_101A.Text) Then
            N_101A.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_101A
            End If
        Else
            N_101A.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_101A.Text)))
        End If
        '
        N_102A.Text = StrConv(N_102A.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_102A.Text) Then
            N_102A.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_102A
            End If
        Else
            N_102A.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_102A.Text)))
        End If
        '
        N_103A.Text = StrConv(N_103A.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_103A.Text) Then
            N_103A.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_103A
            End If
        Else
            N_103A.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_103A.Text)))
        End If
        '
        N_104A.Text = StrConv(N_104A.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_104A.Text) Then
            N_104A.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_104A
            End If
        Else
            N_104A.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_104A.Text)))
        End If
        '
        N_105A.Text = StrConv(N_105A.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_105A.Text) Then
            N_105A.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_105A
            End If
        Else
            N_105A.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_105A.Text)))
        End If
        '
        N_106A.Text = StrConv(N_106A.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_106A.Text) Then
            N_106A.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_106A
            End If
        Else
            N_106A.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_106A.Text)))
        End If
        '
        N_107A.Text = StrConv(N_107A.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_107A.Text) Then
            N_107A.Text = 0
            If Err_Flg = False Then
                Err_Flg = True
                Err_Tbox = N_107A
            End If
        Else
            N_107A.Text = String.Format("{0:###,###,###,##0}", (Decimal.Parse(N_107A.Text)))
        End If
        '
        N_901.Text = cm.StrCut(N_901.Text, N_901.MaxLength)
        N_902.Text = cm.StrCut(N_902.Text, N_902.MaxLength)
        N_903.Text = cm.StrCut(N_903.Text, N_903.MaxLength)


        ' One message covers all bad entries, and focus goes to the first one in check order.
        If Err_Flg = True Then
            ' Returning False makes 登録ボタン_Click skip the save, so the reformatted and zeroed boxes
            ' are only redisplayed.
            JMsgBox("データチェック", "入力内容を確認して下さい。")
            Err_Tbox.Focus()
            Gamen_Check = False
        Else
            ' True also means every checked box now holds whole-number text with separators, which
            ' Decimal.Parse accepts.
            Gamen_Check = True
        End If
    End Function
    ''' <summary>
    ''' UPDATE文生成
    ''' </summary>
    ''' <returns>更新用SQL</returns>
    ''' <remarks></remarks>
    Private Function Sql_Update_Set_01() As String
        Dim strSQL As String = ""
        '
        strSQL = "UPDATE 別表N SET "
        ' N_900 is a hidden label, so this value is the one Gamen_Set put there and view state
        ' carried back, not user input.
        strSQL += " N_900 =  " & Decimal.Parse(N_900.Text).ToString
        ' Decimal.Parse reads the separator text left by Gamen_Check, so "1,235" becomes 1235 and
        ' is inserted as the bare literal 1235. A negative amount goes in as, for example, -1235.
        strSQL += ",N_2 =  " & Decimal.Parse(N_2.Text).ToString
        strSQL += ",N_3 =  " & Decimal.Parse(N_3.Text).ToString
        strSQL += ",N_4 =  " & Decimal.Parse(N_4.Text).ToString
        ' N_5 never passes through Gamen_Check, so this parse works on the text Gamen_Set loaded.
        ' A FormatException here reaches the Catch in 登録ボタン_Click and is rolled back like any
        ' other failure.
        strSQL += ",N_5 =  " & Decimal.Parse(N_5.Text).ToString
        strSQL += ",N_12 =  " & Decimal.Parse(N_12.Text).ToString
        strSQL += ",N_13 =  " & Decimal.Parse(N_13.Text).ToString
        strSQL += ",N_14 =  " & Decimal.Parse(N_14.Text).ToString
        strSQL += ",N_15 =  " & Decimal.Parse(N_15.Text).ToString
        strSQL += ",N_22 =  " & Decimal.Parse(N_22.Text).ToString
        strSQL += ",N_23 =  " & Decimal.Parse(N_23.Text).ToString
        strSQL += ",N_24 =  " & Decimal.Parse(N_24.Text).ToString
        strSQL += ",N_25 =  " & Decimal.Parse(N_25.Text).ToString
        strSQL += ",N_32 =  " & Decimal.Parse(N_32.Text).ToString
        strSQL += ",N_33 =  " & Decimal.Parse(N_33.Text).ToString
        strSQL += ",N_34 =  " & Decimal.Parse(N_34.Text).ToString
        strSQL += ",N_35 =  " & Decimal.Parse(N_35.Text).ToString
        strSQL += ",N_42 =  " & Decimal.Parse(N_42.Text).ToString
        strSQL += ",N_43 =  " & Decimal.Parse(N_43.Text).ToString
        strSQL += ",N_44 =  " & Decimal.Parse(N_44.Text).ToString
        strSQL += ",N_45 =  " & Decimal.Parse(N_45.Text).ToString
        strSQL += ",N_102 =  " & Decimal.Parse(N_102.Text).ToString
        strSQL += ",N_103 =  " & Decimal.Parse(N_103.Text).ToString
        strSQL += ",N_104 =  " & Decimal.Parse(N_104.Text).ToString
        strSQL += ",N_105 =  " & Decimal.Parse(N_105.Text).ToString
        strSQL += ",N_52 =  " & Decimal.Parse(N_52.Text).ToString
        strSQL += ",N_53 =  " & Decimal.Parse(N_53.Text).ToString
        strSQL += ",N_54 =  " & Decimal.Parse(N_54.Text).ToString
        strSQL += ",N_55 =  " & Decimal.Parse(N_55.Text).ToString
        strSQL += ",N_62 =  " & Decimal.Parse(N_62.Text).ToString
        strSQL += ",N_63 =  " & Decimal.Parse(N_63.Text).ToString
        strSQL += ",N_64 =  " & Decimal.Parse(N_64.Text).ToString
        strSQL += ",N_65 =  " & Decimal.Parse(N_65.Text).ToString
        strSQL += ",N_41A =  " & Decimal.Parse(N_41A.Text).ToString
        strSQL += ",N_42A =  " & Decimal.Parse(N_42A.Text).ToString
        strSQL += ",N_43A =  " & Decimal.Parse(N_43A.Text).ToString
        strSQL += ",N_44A =  " & Decimal.Parse(N_44A.Text).ToString
        strSQL += ",N_45A =  " & Decimal.Parse(N_45A.Text).ToString
        strSQL += ",N_46A =  " & Decimal.Parse(N_46A.Text).ToString
        strSQL += ",N_47A =  " & Decimal.Parse(N_47A.Text).ToString
        strSQL += ",N_48A =  " & Decimal.Parse(N_48A.Text).ToString
        strSQL += ",N_82 =  " & Decimal.Parse(N_82.Text).ToString
        strSQL += ",N_83 =  " & Decimal.Parse(N_83.Text).ToString
        strSQL += ",N_84 =  " & Decimal.Parse(N_84.Text).ToString
        strSQL += ",N_85 =  " & Decimal.Parse(N_85.Text).ToString
        ' The same holds for N_91A to N_94A: they are read-only, unchecked, and written back with
        ' the value loaded on the first request.
        strSQL += ",N_91A =  " & Decimal.Parse(N_91A.Text).ToString
        strSQL += ",N_92A =  " & Decimal.Parse(N_92A.Text).ToString
        strSQL += ",N_93A =  " & Decimal.Parse(N_93A.Text).ToString
        strSQL += ",N_94A =  " & Decimal.Parse(N_94A.Text).ToString
        strSQL += ",N_111 =  " & Decimal.Parse(N_111.Text).ToString
        strSQL += ",N_112 =  " & Decimal.Parse(N_112.Text).ToString
        strSQL += ",N_113 =  " & Decimal.Parse(N_113.Text).ToString
        strSQL += ",N_114 =  " & Decimal.Parse(N_114.Text).ToString
        strSQL += ",N_115 =  " & Decimal.Parse(N_115.Text).ToString

        strSQL += ",N_101A =  " & Decimal.Parse(N_101A.Text).ToString
        strSQL += ",N_102A =  " & Decimal.Parse(N_102A.Text).ToString
        strSQL += ",N_103A =  " & Decimal.Parse(N_103A.Text).ToString
        strSQL += ",N_104A =  " & Decimal.Parse(N_104A.Text).ToString
        strSQL += ",N_105A =  " & Decimal.Parse(N_105A.Text).ToString
        strSQL += ",N_106A =  " & Decimal.Parse(N_106A.Text).ToString
        strSQL += ",N_107A =  " & Decimal.Parse(N_107A.Text).ToString


        ' Reasons pass through cm.SanitizeSQL and are quoted. The amounts are numbers produced by
        ' Decimal.Parse.
        strSQL += ",N_901 = '" & cm.SanitizeSQL(N_901.Text) & "'"
        strSQL += ",N_902 = '" & cm.SanitizeSQL(N_902.Text) & "'"
        strSQL += ",N_903 = '" & cm.SanitizeSQL(N_903.Text) & "'"
        ' The row receives the new token while the WHERE below demands the old one; this pair is
        ' the whole conflict check.
        strSQL += ",UPDCHK = '" & gupdchk(0) & "'"
        ' These key conditions match the WHERE in Sql_Select_Set, including gdiv and gikbn1, so
        ' the UPDATE targets the row that was displayed.
        strSQL += "  where  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " = TCD and  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " = HCD and   '" & gﾈﾝｹﾞﾂ & "' = TUKI  and  区分 =  " & gikbn1 & " And DIV = " & gdiv
        ' gupdchk(1) is the token Gamen_Set read. With the SET above, each successful save changes
        ' the token, so a second save from a page that read the old token matches no row.
        strSQL += " AND UPDCHK = '" & gupdchk(1) & "';"
        Sql_Update_Set_01 = strSQL
    End Function
    ''' <summary>
    ''' 登録ボタン処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub 登録ボタン_Click(sender As Object, e As EventArgs) Handles 登録ボタン.Click
        'DBインスタンス作成、オープン
        Dim db As OdbcDbIf = New OdbcDbIf
        ' Nine elements, indexes 0 to 8, the same length as gupdchk.
        Dim saveupdchk(8) As String
        ' The method name, "登録ボタン_Click", goes into the log line and becomes the alert title on
        ' failure.
        Dim strMODULE As String = System.Reflection.MethodBase.GetCurrentMethod.Name
        '入力チェック    
        If Gamen_Check() = False Then
            ' When input is rejected, no connection is opened.
            GoTo Update_Exit
        End If
        ' Snapshot of the token slots before anything changes. The length of 9 matches both
        ' gupdchk and saveupdchk.
        Array.Copy(gupdchk, saveupdchk, 9)
        Try
            ' Connect is inside the Try, so a failed connection also restores the token slots and
            ' is logged and shown.
            db.Connect("kokuho")
            ' The update, the reload and the commit share one transaction, so a conflict or a
            ' reload failure leaves the table unchanged.
            db.BeginTransaction()
            ' Data_Update's Boolean result is not checked. Failure arrives only as an exception.
            Data_Update(db)
            ' Reloading on the same connection inside the transaction shows the stored values.
            ' Through Gamen_Set it also puts the new UPDCHK into slot 1 and the session.
            Data_Set(db)
            ' The commit runs only after both the update and the reload succeed. At that point the
            ' session already holds the new token, which matches the committed row.
            db.CommitTransaction()
            戻るボタン.OnClientClick = ""
            JMsgBox("データ登録", "入力したデータを登録しました。")
            戻るボタン.Focus()
        Catch ex As Exception
            ' The transaction is rolled back, so the session must return to the token read before
            ' the attempt. Otherwise the next save would expect a token the table never kept. Slot
            ' 0 is cleared because no new token was stored.
            Array.Copy(saveupdchk, gupdchk, 9)
            gupdchk(0) = String.Empty
            Session("UpdChk") = gupdchk
            ' The rollback undoes the UPDATE when the failure came after it, such as in the
            ' reload.
            db.RollbackTransaction()
            Dim myHOSTNAME As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim myHOSTBRO As String = Request.Browser.Browser & Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, myHOSTNAME, myHOSTBRO, guserid, "別N画面11", strMODULE, ex.Source, ex.Message))
            ' The user sees ex.Message, for example the conflict text from Data_Update, with the
            ' method name as the alert's first line.
            JMsgBox(strMODULE, ex.Message)
        Finally
            ' Runs on success and failure alike.
            db.Disconnect()
        End Try
' The jump target for rejected input. Nothing runs after it.
Update_Exit:
    End Sub
    ''' <summary>
    ''' 戻るボタン処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub 戻るボタン_Click(sender As Object, e As EventArgs) Handles 戻るボタン.Click
        ' The log text is built from this prefix, the table label added below and a category
        ' suffix.
        Dim strLOGMSG As String = "入力処理"
        Dim rstat As Integer = 0
        Dim cTableName As String = ""
        strLOGMSG += "　別表Ｎ表"
        ' FLG03 is the column name passed to cm.Refer2 below, not a value.
        cTableName = "FLG03"
        '区分判断
        Select Case gikbn1
            Case 0
                strLOGMSG += "（全体）"
                rstat = 20
            Case 1
                strLOGMSG += "（一般分）"
                rstat = 21
            Case 2
                strLOGMSG += "（70一般）"
                rstat = 22
            Case 3
                strLOGMSG += "（70現役）"
                rstat = 23
            Case 4
                strLOGMSG += "（未就学）"
                rstat = 24
            Case 5
                strLOGMSG += "（前高齢）"
                rstat = 25
        End Select
        'ログ書き込み
        If 戻るボタン.OnClientClick = "" Then
            ' A TanClass instance is created only on the saved path.
            Dim samary As New TanClass
            ' Runs only after a save on this page, before the entry is logged.
            Call samary.TTS画(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, 0)
            ' HNM.Text comes from view state, so the log gets the insurer name set on the first
            ' request.
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報", strLOGMSG, "")
        Else
            Dim db As OdbcDbIf = New OdbcDbIf
            Dim sql As String
            ' Only the DIV 0 row of the current category is removed.
            sql = "Delete From 別表N Where TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = 0 And 区分 = " & gikbn1 & ";"
            ' The row is deleted only when cm.Refer2 returns 0 for column FLG03 of 東単有無表 for this
            ' month, prefecture, insurer and DIV rstat. The cancel is logged either way.
            If cm.Refer2("東単有無表", cTableName, "TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & rstat, "") = 0 Then
                ' There is no Catch. A failed connect or delete still disconnects and disposes,
                ' but the exception then leaves the handler, so the cancel is not logged and no
                ' redirect happens.
                Try
                    db.Connect("kokuho")
                    ' The affected-row count is ignored. If no row matched, nothing is deleted and
                    ' no error is raised.
                    db.ExecuteSql5(sql, -1)
                Finally
                    db.Disconnect()
                    db.Dispose()
                End Try

            End If
            ' The suffix "（キャンセル）" separates these entries from the log line of the saved path.
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報", strLOGMSG & "（キャンセル）", "")
        End If
        '
        If gmenu = "" Then
            ' Response.Redirect ends the response, so nothing after the If runs.
            Response.Redirect("TGMENU.aspx")
        Else
            ' gmenu is used as given, so a relative value resolves against this page's folder.
            Response.Redirect(gmenu)
        End If
    End Sub
    ''' <summary>
    ''' Registers a script that, once the page loads, opens pName in a new window named by pTitle
    ''' with a fixed size and position.
    ''' </summary>
    Private Sub Window_Open(pName As String, Optional pTitle As String = "印刷画面")
        Dim url As String = pName
        ' Each call creates a new Random, seeded from the system clock.
        Dim rnd As Random = New Random()
        ' Next(99999) gives 0 to 99998, padded to five digits. Several windows opened in one
        ' response get distinct keys unless two draws collide.
        Dim key As Integer = rnd.Next(99999)
        ' RegisterStartupScript emits the script near the end of the form, so window.open runs
        ' after the page's controls exist. A second registration with the same type and key is
        ' ignored.
        ClientScript.RegisterStartupScript(Me.GetType(), "Key" + key.ToString("00000"), "<script type='text/javascript'>window.open('" + url + "','" + pTitle + "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>")
    End Sub
    ''' <summary>
    ''' クライアント側でMessageBox表示（文言１、文言２）
    ''' </summary>
    ''' <param name="pMsg1"></param>
    ''' <param name="pMsg2"></param>
    ''' <remarks></remarks>
    Private Sub JMsgBox(pMsg1 As String, pMsg2 As String)
        ' pMsg1 becomes the first line of the alert and the cleaned pMsg2 the second, joined by
        ' the JavaScript "\n" escape. For example, a message "a'b" followed by a line break and
        ' "c" is shown as "abc".
        Dim strMsg As String
        ' CR, LF and both quote marks are dropped so the message cannot end the JavaScript string
        ' early. The "\n" in the script gives the line break in the alert.
        strMsg = pMsg2.Replace(Chr(13), "").Replace(Chr(10), "").Replace("'", "").Replace(Chr(34), "")
        ' The key "Mess1" is fixed, so only the first message registered in one response is shown.
        ClientScript.RegisterClientScriptBlock(Me.GetType(), "Mess1", "<script type='text/javascript'>alert('" & pMsg1 & "\n" & strMsg & "'); </script>")
    End Sub
End Class
End Namespace
