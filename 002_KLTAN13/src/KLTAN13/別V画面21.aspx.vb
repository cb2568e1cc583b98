Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class 別V画面21
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' 初期処理：セッションの処理条件を取り込み、初回表示で別表Ｖの行を画面にセットする
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' セッション チェック
        If Session("Param") Is Nothing Then
            ' The one-argument Redirect ends the current response, so without a session the
            ' copying of parameters below is not reached.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            ' Every value the page uses for its query and keys comes from this session structure,
            ' so it has to be read before the field copies that follow.
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If

        ' These page fields feed the positional parameter array in both Data_Set overloads and the
        ' code-and-name lookups on first display.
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
        ' The key is built from fixed-width pieces: the fiscal year as four digits, the month as
        ' six digits, then zero-padded codes. For example, TCD 5, HCD 12 and div 1 add "05", "012"
        ' and "01".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")
        ' gupdchk stays unset when the session has no UpdChk entry. Data_Update writes elements 0
        ' and 1, so it needs an array of at least two elements from here.
        If Not Session("UpdChk") Is Nothing Then
            gupdchk = DirectCast(Session("UpdChk"), String())
        End If

        ' All of the setup below runs on first display only. On postbacks the controls keep their
        ' values and attributes through the page's state.
        If Not IsPostBack Then
            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"

            ﾈﾝﾄﾞ.Visible = False
            ﾈﾝｹﾞﾂ.Visible = False
            診療月.Visible = False
            ' These four labels stay hidden. 診療月 is still filled below because its text is reused
            ' inside 年月.
            TUKI.Visible = False

            ' These six totals get data but cannot be typed into. Because the focus loop skips
            ' read-only boxes, none of them can receive initial focus.
            V_91A.ReadOnly = True
            V_92A.ReadOnly = True
            V_93A.ReadOnly = True
            V_94A.ReadOnly = True
            V_95A.ReadOnly = True
            V_96A.ReadOnly = True

            項目101.Attributes.Add("onfocus", "this.select();")
            ' Selecting the whole content on focus lets a typed value replace the old one. Each
            ' block starts with a 項目 box and then covers the same V_ columns, in the same order,
            ' as one group of the select list.
            V_1.Attributes.Add("onfocus", "this.select();")
            V_3.Attributes.Add("onfocus", "this.select();")
            V_4.Attributes.Add("onfocus", "this.select();")
            V_5.Attributes.Add("onfocus", "this.select();")
            V_111.Attributes.Add("onfocus", "this.select();")
            V_6.Attributes.Add("onfocus", "this.select();")

            項目102.Attributes.Add("onfocus", "this.select();")
            ' This block follows the same pattern for the 12–17 and 113 group.
            V_12.Attributes.Add("onfocus", "this.select();")
            V_14.Attributes.Add("onfocus", "this.select();")
            V_15.Attributes.Add("onfocus", "this.select();")
            V_16.Attributes.Add("onfocus", "this.select();")
            V_113.Attributes.Add("onfocus", "this.select();")
            V_17.Attributes.Add("onfocus", "this.select();")

            項目103.Attributes.Add("onfocus", "this.select();")
            V_23.Attributes.Add("onfocus", "this.select();")
            V_25.Attributes.Add("onfocus", "this.select();")
            V_26.Attributes.Add("onfocus", "this.select();")
            V_27.Attributes.Add("onfocus", "this.select();")
            V_115.Attributes.Add("onfocus", "this.select();")
            V_28.Attributes.Add("onfocus", "this.select();")

            項目104.Attributes.Add("onfocus", "this.select();")
            V_34.Attributes.Add("onfocus", "this.select();")
            V_36.Attributes.Add("onfocus", "this.select();")
            V_37.Attributes.Add("onfocus", "this.select();")
            V_38.Attributes.Add("onfocus", "this.select();")
            V_117.Attributes.Add("onfocus", "this.select();")
            V_39.Attributes.Add("onfocus", "this.select();")

            項目105.Attributes.Add("onfocus", "this.select();")
            V_45.Attributes.Add("onfocus", "this.select();")
            V_47.Attributes.Add("onfocus", "this.select();")
            V_48.Attributes.Add("onfocus", "this.select();")
            V_49.Attributes.Add("onfocus", "this.select();")
            V_119.Attributes.Add("onfocus", "this.select();")
            V_50.Attributes.Add("onfocus", "this.select();")

            項目118A.Attributes.Add("onfocus", "this.select();")
            ' The A-suffixed group is set up the same way as the numbered groups.
            V_61A.Attributes.Add("onfocus", "this.select();")
            V_62A.Attributes.Add("onfocus", "this.select();")
            V_63A.Attributes.Add("onfocus", "this.select();")
            V_64A.Attributes.Add("onfocus", "this.select();")
            V_118A.Attributes.Add("onfocus", "this.select();")
            V_65A.Attributes.Add("onfocus", "this.select();")

            項目106.Attributes.Add("onfocus", "this.select();")
            ' The 300–305 columns get the select-on-focus handler like the other rows.
            V_300.Attributes.Add("onfocus", "this.select();")
            V_301.Attributes.Add("onfocus", "this.select();")
            V_302.Attributes.Add("onfocus", "this.select();")
            V_303.Attributes.Add("onfocus", "this.select();")
            V_304.Attributes.Add("onfocus", "this.select();")
            V_305.Attributes.Add("onfocus", "this.select();")

            項目107.Attributes.Add("onfocus", "this.select();")
            V_56.Attributes.Add("onfocus", "this.select();")
            V_58.Attributes.Add("onfocus", "this.select();")
            V_59.Attributes.Add("onfocus", "this.select();")
            V_60.Attributes.Add("onfocus", "this.select();")
            V_121.Attributes.Add("onfocus", "this.select();")
            V_61.Attributes.Add("onfocus", "this.select();")

            項目108.Attributes.Add("onfocus", "this.select();")
            V_67.Attributes.Add("onfocus", "this.select();")
            V_69.Attributes.Add("onfocus", "this.select();")
            V_70.Attributes.Add("onfocus", "this.select();")
            V_71.Attributes.Add("onfocus", "this.select();")
            V_123.Attributes.Add("onfocus", "this.select();")
            V_72.Attributes.Add("onfocus", "this.select();")
            ' The ten boxes from V_51A to V_60A sit under 項目108 with no 項目 box of their own.
            V_51A.Attributes.Add("onfocus", "this.select();")
            V_52A.Attributes.Add("onfocus", "this.select();")
            V_53A.Attributes.Add("onfocus", "this.select();")
            V_54A.Attributes.Add("onfocus", "this.select();")
            V_55A.Attributes.Add("onfocus", "this.select();")
            V_56A.Attributes.Add("onfocus", "this.select();")
            V_57A.Attributes.Add("onfocus", "this.select();")
            V_58A.Attributes.Add("onfocus", "this.select();")
            V_59A.Attributes.Add("onfocus", "this.select();")
            V_60A.Attributes.Add("onfocus", "this.select();")

            項目110.Attributes.Add("onfocus", "this.select();")
            V_89.Attributes.Add("onfocus", "this.select();")
            V_91.Attributes.Add("onfocus", "this.select();")
            V_92.Attributes.Add("onfocus", "this.select();")
            V_93.Attributes.Add("onfocus", "this.select();")
            V_127.Attributes.Add("onfocus", "this.select();")
            V_94.Attributes.Add("onfocus", "this.select();")

            項目95.Attributes.Add("onfocus", "this.select();")
            項目96.Attributes.Add("onfocus", "this.select();")
            ' These boxes were made read-only above, but a focus handler is still attached.
            ' Read-only text boxes can take focus and have their text selected.
            V_91A.Attributes.Add("onfocus", "this.select();")
            V_92A.Attributes.Add("onfocus", "this.select();")
            V_93A.Attributes.Add("onfocus", "this.select();")
            V_94A.Attributes.Add("onfocus", "this.select();")
            V_95A.Attributes.Add("onfocus", "this.select();")
            V_96A.Attributes.Add("onfocus", "this.select();")

            ' V_901 through V_903 and V_97A/V_98A have no read-only setting here, so they stay
            ' editable unless ReadOnlySet changes them.
            V_901.Attributes.Add("onfocus", "this.select();")
            項目97.Attributes.Add("onfocus", "this.select();")
            項目98.Attributes.Add("onfocus", "this.select();")

            V_902.Attributes.Add("onfocus", "this.select();")
            V_903.Attributes.Add("onfocus", "this.select();")

            V_97A.Attributes.Add("onfocus", "this.select();")
            V_98A.Attributes.Add("onfocus", "this.select();")
            ' WK17 gets the focus handler too, although it is not one of the selected columns.
            WK17.Attributes.Add("onfocus", "this.select();")

            診療月.Text = gﾈﾝｹﾞﾂ.AddMonths(-3).ToString("M月") & "診療分"
            年月.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度　：　" & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & gﾈﾝｹﾞﾂ.ToString("M月") & "（" & 診療月.Text & "）"
            区分名.Text = cm.区分名表示1(gikbn1)

            'コード入力
            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            ' The lookup condition uses the zero-padded code text. For example, code 5 becomes
            ' "TCD = 05", so it has to run after TCD.Text is set.
            TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            ' The insurer name is found by both the prefecture and the insurer code, in a
            ' condition such as "TCD = 05 And HCD = 012".
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text & " And HCD = " & HCD.Text, "")

            'データセット
            Data_Set()
            '画面項目制御
            ReadOnlySet()
            'フォーカス設定
            For Each ctl In Page.Controls
                ' Only the direct children of each top-level page control are examined, so text
                ' boxes nested deeper are not candidates for focus.
                For Each ctl2 In ctl.Controls
                    ' The type test comes first with AndAlso. Visible and ReadOnly are then read
                    ' late-bound only on TextBox instances, which have a ReadOnly property.
                    If ctl2.GetType().ToString() = "System.Web.UI.WebControls.TextBox" AndAlso _
                    (ctl2.Visible = True And _
                    ctl2.ReadOnly = False) Then
                        ' Data_Set and ReadOnlySet run before this loop, so the read-only state
                        ' checked here already reflects the loaded data.
                        ctl2.Focus()
                        ' This leaves only the inner loop. The outer loop then goes on to the next
                        ' top-level control.
                        Exit For
                    End If
                Next
            Next
        End If

    End Sub

    ''' <summary>
    ''' 画面データセット
    ''' </summary>
    Private Function Data_Set() As Boolean
        ' The function result is False until the query completes. Finding no row still counts as
        ' success.
        Dim dr As OdbcDataReader = Nothing
        Dim SQLstr As String = ""
        Dim db As New OdbcDbIf
        Data_Set = False

        '       検索項目設定
        SQLstr = Sql_Select_Set()

        Try
            ' This overload opens and closes its own connection, unlike the overload that takes a
            ' caller's db.
            db.Connect("kokuho")
            '      実行
            dr = db.ExecuteSql2(SQLstr, New Object() {gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, gﾈﾝﾄﾞ, gikbn1, gdiv})

            '      データセット
            If dr.HasRows Then
                ' Only the first matching row is read. When nothing matches, Gamen_Set is not
                ' called and the screen controls keep their current contents.
                dr.Read()
                Gamen_Set(dr)
            End If

            ' This is reached only when the connect and execute steps did not throw.
            Data_Set = True

        Catch ex As Exception
            ' The error is passed to JMsgBox with the function name instead of being rethrown, so
            ' the caller only sees a False result.
            JMsgBox("Data_Set", ex.Message)
        Finally
            ' Finally disposes the reader and disconnects on both the success and the error path.
            ' The reader may still be Nothing if the failure happened before execution.
            If Not dr Is Nothing Then
                dr.Dispose()
            End If
            db.Disconnect()
        End Try
    End Function

    ''' <summary>
    ''' 画面データセット（トランザクション内）
    ''' </summary>
    Private Function Data_Set(ByVal db As OdbcDbIf) As Boolean
        ' This overload uses the caller's open db and never connects or disconnects. The caller
        ' owns the connection and any transaction around it.
        Dim dr As OdbcDataReader = Nothing
        Dim SQLstr As String = ""
        Data_Set = False
        ' The method name is captured for the error log entry written in the Catch block.
        Dim strFunctionName As String = System.Reflection.MethodBase.GetCurrentMethod().Name

        '       検索項目設定
        SQLstr = Sql_Select_Set()

        Try
            '      実行
            dr = db.ExecuteSql2(SQLstr, New Object() {gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, gﾈﾝﾄﾞ, gikbn1, gdiv})

            '      データセット
            If dr.HasRows Then
                ' This follows the same first-row-only rule as the self-connecting overload.
                dr.Read()
                Gamen_Set(dr)
            End If
            ' There is no Finally here, so the reader is disposed explicitly on success and again
            ' in Catch on failure.
            dr.Dispose()
            Data_Set = True

        Catch ex As Exception
            If dr IsNot Nothing Then dr.Dispose()
            ' The log entry records the client address, the browser name and version, the user,
            ' the page name and the function that failed.
            Dim ipAddress As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim browserName As String = Request.Browser.Browser + Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, ipAddress, browserName, guserid, "別V画面21", strFunctionName, ex.Source, ex.Message))
            ' The exception is rethrown, so the caller holding db decides what happens to its
            ' transaction.
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' データ更新（排他制御）
    ''' </summary>
    Private Function Data_Update(ByVal db As OdbcDbIf) As Boolean
        ' Data_Update runs inside the caller's db and relies on the caller for commit or rollback.
        Dim strSql As String = ""
        Data_Update = False
        Dim strFunctionName As String = System.Reflection.MethodBase.GetCurrentMethod().Name

        ' The stamp is the 19-character "yyyy/MM/dd HH:mm:ss" text with unpadded milliseconds
        ' appended, then cut to 20 characters.
        Dim Nowtime As DateTime = Date.Now()
        gupdchk(0) = (Nowtime.ToString("yyyy/MM/dd HH:mm:ss") & Nowtime.Millisecond)
        ' Milliseconds always add at least one digit, so Substring never runs short. For example,
        ' ms 7 keeps "7" and ms 345 keeps only "3".
        gupdchk(0) = gupdchk(0).Substring(0, 20)

        Try
            strSql = Sql_Update_Set_01()
            ' A result of 0 from the update is taken to mean that another user already processed
            ' the row. Raising an exception sends control to the Catch block, which logs and
            ' rethrows.
            If db.ExecuteSql5(strSql, -1) = 0 Then
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            End If
            ' Only after the update is accepted does element 1 take the new stamp and the array go
            ' back into the session. Element 0 is already overwritten before the attempt.
            gupdchk(1) = gupdchk(0)
            Session("UpdChk") = gupdchk
            Data_Update = True
        Catch ex As Exception
            Dim ipAddress As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim browserName As String = Request.Browser.Browser + Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, ipAddress, browserName, guserid, "別V画面21", strFunctionName, ex.Source, ex.Message))
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Select文（? の値は TCD, HCD, TUKI, NENDO, 区分, DIV の順）
    ''' </summary>
    Private Function Sql_Select_Set() As String
        ' The query is built from fixed text only. Its six values are passed separately as
        ' positional parameters by the callers.
        Dim strSQL As String = ""

        'SQL文作成
        strSQL = "select "
        ' Each column gets a tb1_ prefix in its alias. The key columns come first, then the V_
        ' values in screen-group order.
        strSQL &= " tb1.TUKI as tb1_TUKI"
        strSQL &= ",tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.区分 as tb1_区分"
        strSQL &= ",tb1.V_1 as tb1_V_1"
        strSQL &= ",tb1.V_3 as tb1_V_3"
        strSQL &= ",tb1.V_4 as tb1_V_4"
        strSQL &= ",tb1.V_5 as tb1_V_5"
        strSQL &= ",tb1.V_111 as tb1_V_111"
        strSQL &= ",tb1.V_6 as tb1_V_6"
        strSQL &= ",tb1.V_12 as tb1_V_12"
        strSQL &= ",tb1.V_14 as tb1_V_14"
        strSQL &= ",tb1.V_15 as tb1_V_15"
        strSQL &= ",tb1.V_16 as tb1_V_16"
        strSQL &= ",tb1.V_113 as tb1_V_113"
        strSQL &= ",tb1.V_17 as tb1_V_17"
        strSQL &= ",tb1.V_23 as tb1_V_23"
        strSQL &= ",tb1.V_25 as tb1_V_25"
        strSQL &= ",tb1.V_26 as tb1_V_26"
        strSQL &= ",tb1.V_27 as tb1_V_27"
        strSQL &= ",tb1.V_115 as tb1_V_115"
        strSQL &= ",tb1.V_28 as tb1_V_28"
        strSQL &= ",tb1.V_34 as tb1_V_34"
        strSQL &= ",tb1.V_36 as tb1_V_36"
        strSQL &= ",tb1.V_37 as tb1_V_37"
        strSQL &= ",tb1.V_38 as tb1_V_38"
        strSQL &= ",tb1.V_117 as tb1_V_117"
        strSQL &= ",tb1.V_39 as tb1_V_39"
        strSQL &= ",tb1.V_45 as tb1_V_45"
        strSQL &= ",tb1.V_47 as tb1_V_47"
        strSQL &= ",tb1.V_48 as tb1_V_48"
        strSQL &= ",tb1.V_49 as tb1_V_49"
        strSQL &= ",tb1.V_119 as tb1_V_119"
        strSQL &= ",tb1.V_50 as tb1_V_50"
        strSQL &= ",tb1.V_61A as tb1_V_61A"
        strSQL &= ",tb1.V_62A as tb1_V_62A"
        strSQL &= ",tb1.V_63A as tb1_V_63A"
        strSQL &= ",tb1.V_64A as tb1_V_64A"
        strSQL &= ",tb1.V_118A as tb1_V_118A"
        strSQL &= ",tb1.V_65A as tb1_V_65A"
        strSQL &= ",tb1.V_300 as tb1_V_300"
        strSQL &= ",tb1.V_301 as tb1_V_301"
        strSQL &= ",tb1.V_302 as tb1_V_302"
        strSQL &= ",tb1.V_303 as tb1_V_303"
        strSQL &= ",tb1.V_304 as tb1_V_304"
        strSQL &= ",tb1.V_305 as tb1_V_305"
        strSQL &= ",tb1.V_56 as tb1_V_56"
        strSQL &= ",tb1.V_58 as tb1_V_58"
        strSQL &= ",tb1.V_59 as tb1_V_59"
        strSQL &= ",tb1.V_60 as tb1_V_60"
        strSQL &= ",tb1.V_121 as tb1_V_121"
        strSQL &= ",tb1.V_61 as tb1_V_61"
        strSQL &= ",tb1.V_67 as tb1_V_67"
        strSQL &= ",tb1.V_69 as tb1_V_69"
        strSQL &= ",tb1.V_70 as tb1_V_70"
        strSQL &= ",tb1.V_71 as tb1_V_71"
        strSQL &= ",tb1.V_123 as tb1_V_123"
        strSQL &= ",tb1.V_72 as tb1_V_72"
        strSQL &= ",tb1.V_51A as tb1_V_51A"
        strSQL &= ",tb1.V_52A as tb1_V_52A"
        strSQL &= ",tb1.V_53A as tb1_V_53A"
        strSQL &= ",tb1.V_54A as tb1_V_54A"
        strSQL &= ",tb1.V_55A as tb1_V_55A"
        strSQL &= ",tb1.V_56A as tb1_V_56A"
        strSQL &= ",tb1.V_57A as tb1_V_57A"
        strSQL &= ",tb1.V_58A as tb1_V_58A"
        strSQL &= ",tb1.V_59A as tb1_V_59A"
        strSQL &= ",tb1.V_60A as tb1_V_60A"
        strSQL &= ",tb1.V_89 as tb1_V_89"
        strSQL &= ",tb1.V_91 as tb1_V_91"
        strSQL &= ",tb1.V_92 as tb1_V_92"
        strSQL &= ",tb1.V_93 as tb1_V_93"
        strSQL &= ",tb1.V_127 as tb1_V_127"
        strSQL &= ",tb1.V_94 as tb1_V_94"
        strSQL &= ",tb1.V_91A as tb1_V_91A"
        strSQL &= ",tb1.V_92A as tb1_V_92A"
        strSQL &= ",tb1.V_93A as tb1_V_93A"
        strSQL &= ",tb1.V_94A as tb1_V_94A"
        strSQL &= ",tb1.V_95A as tb1_V_95A"
        strSQL &= ",tb1.V_96A as tb1_V_96A"
        strSQL &= ",tb1.V_901 as tb1_V_901"
        strSQL &= ",tb1.V_902 as tb1_V_902"
        strSQL &= ",tb1.V_903 as tb1_V_903"
        strSQL &= ",tb1.V_97A as tb1_V_97A"
        strSQL &= ",tb1.V_98A as tb1_V_98A"
        ' UPDCHK is read along with the data and holds the same kind of stamp that Data_Update
        ' writes.
        strSQL &= ",tb1.UPDCHK as tb1_UPDCHK"

        'FROM
        strSQL &= " from 別表V as tb1"
        'WHERE
        strSQL &= "  where  ? = tb1.TCD and  ? = tb1.HCD and   ? = tb1.TUKI  and   ? = tb1.NENDO  and  tb1.区分 =  ? And tb1.DIV = ?"

        ' The statement ends with a semicolon before it is returned to ExecuteSql2.
        strSQL &= ";"
        Return strSQL
    End Function

End Class
End Namespace
