' Loads one row of the 別表V年 table, chosen by the session's TCD, HCD, NENDO and 区分 values, and
' shows its numeric columns as comma-grouped text boxes. The user edits the boxes, the page
' recomputes five column totals, and then writes the row back. Page_Load reads the Param_Struct
' and the UpdChk array from Session on every request, and on the first request fills the boxes
' through Data_Set, Sql_Select_Set and Gamen_Set. 登録ボタン_Click runs Gamen_Check, then Data_Update
' and a reload inside one transaction, with the UPDCHK stamp kept in gupdchk guarding the write.
' 戻るボタン_Click either finishes after a save or cancels, which may delete the row, and then
' redirects to a menu.
Imports System.Web.UI.WebControls

Namespace KLTAN13
''' <summary>
''' A new instance serves each request, so the g-prefixed fields start blank every time. Values that
''' must outlive a request come back from Session in Page_Load, and box contents come back through
''' the controls themselves.
''' </summary>
Public Class 別V画面年22
    Inherits System.Web.UI.Page

    ' Used by Gamen_Check in place of the runtime IsNumeric. It accepts exactly the text that
    ' Decimal.Parse reads with the current culture, so every field that passes can be formatted.
    Private Shared Function IsNumeric(ByVal value As String) As Boolean
        Dim d As Decimal
        ' TryParse with no style argument uses NumberStyles.Number, so "1,234", " 7 " and "-5"
        ' pass while "", "abc" and "1e3" fail. An empty box therefore counts as an input error in
        ' Gamen_Check.
        Return Decimal.TryParse(value, d)
    End Function

    ''' <summary>
    ''' Copied from the session parameters in Page_Load. In this file it only appears in the log
    ''' lines written on errors and in the Log_Put calls.
    ''' </summary>
    Dim guserid As String

    ''' <summary>
    ''' gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝﾄﾞ and gikbn1 form the WHERE clause of the select, the
    ''' update and the delete built in this class. They must be filled by Page_Load before any of
    ''' those statements is built.
    ''' </summary>
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    Dim gﾈﾝｹﾞﾂ As Date
    Dim gﾈﾝﾄﾞ As Date
    Dim gdiv As Integer
    ''' <summary>
    ''' Redirect target used by 戻るボタン_Click. When it is empty the page goes to TNMENU.aspx instead.
    ''' </summary>
    Dim gmenu As String
    ''' <summary>
    ''' Drives the row selected (区分), the heading number, which boxes ReadOnlySet locks, and the div
    ''' value used on cancel.
    ''' </summary>
    Dim gikbn1 As Integer
    Dim gikbn2 As Integer
    Dim gikbn3 As Integer
    Dim gskbn1 As String
    Dim gskbn2 As String
    Dim gskbn3 As String

    Dim gchkkey As String
    ''' <summary>
    ''' Nine-slot array shared with Session("UpdChk"). Slot 0 holds a new stamp about to be written
    ''' and slot 1 holds the UPDCHK value last read or written for this row. Only these two slots
    ''' are touched in this class.
    ''' </summary>
    Dim gupdchk() As String = {"", "", "", "", "", "", "", "", ""}


    Dim cm As New ClsCommon
    Dim pm As New ClsCommon.Param_Struct

    ''' <summary>
    ''' Restores shared state on every request. Only on the first request does it configure the
    ''' boxes, load the row and set the initial focus; on postbacks the boxes keep their own state.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Response.Redirect ends the request by default, so the code below only runs when a
        ' Param_Struct is present in Session.
        If Session("Param") Is Nothing Then
            'Session切れならログイン画面に遷移
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If

        ' These copies are refreshed on each request because the page object, and with it every
        ' field, is rebuilt per request.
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

        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") &
                            gﾈﾝｹﾞﾂ.ToString("yyyyMM") &
                            gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") &
                            gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") &
                            gdiv.ToString("d2")

        ' Without this restore a postback would see the blank array from the field initializer.
        ' The UPDATE would then compare UPDCHK with that blank value instead of the stamp read
        ' from the row.
        If Session("UpdChk") IsNot Nothing Then gupdchk = CType(Session("UpdChk"), String())

        ' Setup done once. Properties set here, such as ReadOnly and OnClientClick, are carried
        ' across postbacks by view state.
        If Not IsPostBack Then
            '戻るボタン
            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"

            ' 入力項目のRead制御
            V_1.ReadOnly = True
            V_3.ReadOnly = True
            V_4.ReadOnly = True
            V_5.ReadOnly = True
            V_6.ReadOnly = True

            V_51A.ReadOnly = True
            V_52A.ReadOnly = True
            V_53A.ReadOnly = True
            V_54A.ReadOnly = True
            V_55A.ReadOnly = True

            V_56A.ReadOnly = True
            V_57A.ReadOnly = True
            V_58A.ReadOnly = True
            V_59A.ReadOnly = True
            V_60A.ReadOnly = True

            V_91A.ReadOnly = True
            V_92A.ReadOnly = True
            V_93A.ReadOnly = True
            V_94A.ReadOnly = True
            V_96A.ReadOnly = True

            ' 入力項目にフォーカスが来た時の制御
            V_1.Attributes.Add("onfocus", "this.select();")
            V_3.Attributes.Add("onfocus", "this.select();")
            V_4.Attributes.Add("onfocus", "this.select();")
            V_5.Attributes.Add("onfocus", "this.select();")
            V_6.Attributes.Add("onfocus", "this.select();")

            V_12.Attributes.Add("onfocus", "this.select();")
            V_14.Attributes.Add("onfocus", "this.select();")
            V_15.Attributes.Add("onfocus", "this.select();")
            V_16.Attributes.Add("onfocus", "this.select();")
            V_17.Attributes.Add("onfocus", "this.select();")

            V_23.Attributes.Add("onfocus", "this.select();")
            V_25.Attributes.Add("onfocus", "this.select();")
            V_26.Attributes.Add("onfocus", "this.select();")
            V_27.Attributes.Add("onfocus", "this.select();")
            V_28.Attributes.Add("onfocus", "this.select();")

            V_34.Attributes.Add("onfocus", "this.select();")
            V_36.Attributes.Add("onfocus", "this.select();")
            V_37.Attributes.Add("onfocus", "this.select();")
            V_38.Attributes.Add("onfocus", "this.select();")
            V_39.Attributes.Add("onfocus", "this.select();")

            V_45.Attributes.Add("onfocus", "this.select();")
            V_47.Attributes.Add("onfocus", "this.select();")
            V_48.Attributes.Add("onfocus", "this.select();")
            V_49.Attributes.Add("onfocus", "this.select();")
            V_50.Attributes.Add("onfocus", "this.select();")

            V_61A.Attributes.Add("onfocus", "this.select();")
            V_62A.Attributes.Add("onfocus", "this.select();")
            V_63A.Attributes.Add("onfocus", "this.select();")
            V_64A.Attributes.Add("onfocus", "this.select();")
            V_65A.Attributes.Add("onfocus", "this.select();")

            V_300.Attributes.Add("onfocus", "this.select();")
            V_301.Attributes.Add("onfocus", "this.select();")
            V_302.Attributes.Add("onfocus", "this.select();")
            V_303.Attributes.Add("onfocus", "this.select();")
            V_305.Attributes.Add("onfocus", "this.select();")

            V_56.Attributes.Add("onfocus", "this.select();")
            V_58.Attributes.Add("onfocus", "this.select();")
            V_59.Attributes.Add("onfocus", "this.select();")
            V_60.Attributes.Add("onfocus", "this.select();")
            V_61.Attributes.Add("onfocus", "this.select();")

            V_67.Attributes.Add("onfocus", "this.select();")
            V_69.Attributes.Add("onfocus", "this.select();")
            V_70.Attributes.Add("onfocus", "this.select();")
            V_71.Attributes.Add("onfocus", "this.select();")
            V_72.Attributes.Add("onfocus", "this.select();")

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

            V_89.Attributes.Add("onfocus", "this.select();")
            V_91.Attributes.Add("onfocus", "this.select();")
            V_92.Attributes.Add("onfocus", "this.select();")
            V_93.Attributes.Add("onfocus", "this.select();")
            V_94.Attributes.Add("onfocus", "this.select();")

            V_91A.Attributes.Add("onfocus", "this.select();")
            V_92A.Attributes.Add("onfocus", "this.select();")
            V_93A.Attributes.Add("onfocus", "this.select();")
            V_94A.Attributes.Add("onfocus", "this.select();")
            V_96A.Attributes.Add("onfocus", "this.select();")

            V_901.Attributes.Add("onfocus", "this.select();")
            V_902.Attributes.Add("onfocus", "this.select();")
            V_903.Attributes.Add("onfocus", "this.select();")

            '見出し
            見出し.Text = "給付別表Ｖ表　（" & If(gikbn1 = 0, "1", gikbn1) & "）"
            '和暦
            年度.Text = String.Concat("　", cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")), "年度")
            '区分名
            区分名.Text = cm.区分名表示1(gikbn1)

            'パラメータ TCD のセット
            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            'TCD から TNM
            TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")

            'パラメータ HCD のセット
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            'TCD, HCD から HNM
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text & " And HCD = " & HCD.Text, "")

            ' The Boolean result is ignored here. A failure has already been reported through
            ' JMsgBox, and the boxes keep their markup values.
            Data_Set()

            ' Must run before the focus loop so that the boxes it locks are skipped when choosing
            ' where to put the cursor.
            ReadOnlySet()

            ' Walks only two levels of the control tree (the page's children and their children)
            ' using late binding on Object. Exit For leaves only the inner loop, so the outer loop
            ' keeps going and a later container can call Focus again.
            For Each ct1 As Object In Page.Controls
                For Each ct2 As Object In ct1.Controls
                    ' The comparison is by exact type name, so a class derived from TextBox would
                    ' not match.
                    If ct2.GetType().ToString() = "System.Web.UI.WebControls.TextBox" Then
                        If ct2.Visible = True And ct2.ReadOnly = False Then
                            Call ct2.Focus()
                            Exit For
                        End If
                    End If
                Next
            Next


        End If
    End Sub

    '----------------------------------
    '　DB関連
    '----------------------------------
    Private Function Data_Set() As Boolean
        ' Standalone load used on the first request. It opens and closes its own "kokuho"
        ' connection, while the overload taking a db joins the caller's transaction instead.
        Dim Rd As Odbc.OdbcDataReader = Nothing
        Dim DDL As String = ""    'SQL(DDL)文
        Dim Db As New OdbcDbIf     'OdbcDB操作クラスのインスタンス作成
        Dim blnRtn As Boolean = False

        DDL = Sql_Select_Set()

        Try
            'OdbcDBクラスのオブジェクト作成して接続
            Db.Connect("kokuho")
            Rd = Db.ExecuteSql2(DDL, -1)

            ' Only the first row is used. When no row matches, Gamen_Set is not called, so the
            ' boxes and gupdchk keep their previous contents.
            If Rd.HasRows = True Then
                Rd.Read() '１レコード目を読み込み
                Call Gamen_Set(Rd)
            End If

            blnRtn = True
        Catch ex As Exception
            ' Errors are shown to the user as an alert rather than rethrown, and the method then
            ' returns False.
            Call JMsgBox("Data_Set", ex.Message)
        Finally
            'OdbcDB切断
            Db.Disconnect()
            ' The Finally block runs on success and failure alike, so the connection is closed and
            ' the reader released in both cases.
            If Rd IsNot Nothing Then
                Rd.Dispose() '後処理
            End If
        End Try

        Return blnRtn

    End Function
    ''' <summary>
    ''' Reload used by 登録ボタン_Click after the update, on the caller's open connection and
    ''' transaction. It neither connects nor disconnects, and it rethrows errors so the caller can
    ''' roll back.
    ''' </summary>
    Private Function Data_Set(ByVal db As OdbcDbIf) As Boolean
        Dim Rd As Odbc.OdbcDataReader = Nothing
        Dim DDL As String = ""    'SQL(DDL)文

        Dim blnRtn As Boolean = False
        ' Evaluates to the method's own name, "Data_Set", which becomes the module name in the
        ' error log line.
        Dim strModuleName As String = System.Reflection.MethodBase.GetCurrentMethod().Name

        DDL = Sql_Select_Set()

        Try
            'OdbcDB読込
            Rd = db.ExecuteSql2(DDL, -1)

            If Rd.HasRows = True Then
                Rd.Read() '１レコード目を読み込み
                Call Gamen_Set(Rd)
            End If

            ' Disposed before returning so the reader does not stay open on the shared connection
            ' when the caller commits.
            Rd.Dispose() '後処理

            blnRtn = True
        Catch ex As Exception
            ' The exception may come before the dispose above was reached, so the reader is
            ' released here too.
            If Rd IsNot Nothing Then Rd.Dispose()
            Dim ipadr As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim info As String = Request.Browser.Browser + Request.Browser.Version

            'ログ出力後、エラーページに遷移
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, ipadr, info, guserid, "別V画面年22", strModuleName, ex.Source, ex.Message))

            ' Rethrown after logging so 登録ボタン_Click reaches its rollback branch.
            Throw ex
        End Try

        Return blnRtn

    End Function
    ''' <summary>
    ''' Writes the edited row on the caller's transaction. It first creates a fresh stamp in
    ''' gupdchk(0), then runs the UPDATE, which only matches while the stored UPDCHK still equals
    ''' gupdchk(1).
    ''' </summary>
    Private Function Data_Update(ByVal db As OdbcDbIf) As Boolean
        Dim DDL As String = ""    'SQL(DDL)文

        Dim blnRtn As Boolean = False
        Dim strModuleName As String = System.Reflection.MethodBase.GetCurrentMethod().Name

        Dim ddtStartDatetime As DateTime = DateTime.Now
        'UpdateCheck用  
        gupdchk(0) = ddtStartDatetime.ToString("yyyy/MM/dd HH:mm:ss") & ddtStartDatetime.Millisecond
        gupdchk(0) = gupdchk(0).Substring(0, 20)

        Try
            'SQL文(UPDATE)の取得
            DDL = Sql_Update_Set_01()
            'UPDATE実行
            If db.ExecuteSql5(DDL, -1) = 0 Then Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            'UpdateCheck用  
            gupdchk(1) = gupdchk(0)
            Session("UpdChk") = gupdchk
            blnRtn = True
        Catch ex As Exception
            Dim ipadr As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim info As String = Request.Browser.Browser + Request.Browser.Version

            'ログ出力後、エラーページに遷移
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, ipadr, info, guserid, "別V画面年22", strModuleName, ex.Source, ex.Message))

            ' Logged and rethrown. The caller restores gupdchk from its snapshot and rolls back.
            Throw ex
        End Try

        Return blnRtn

    End Function
    ''' <summary>
    ''' Builds the SELECT for the single row. Every column is aliased with a tb1_ prefix because
    ''' Gamen_Set reads the columns by those alias names.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        Dim strDDL As String = ""

        '別表V（年）
        strDDL = "select "
        strDDL = strDDL & " tb1.TUKI as tb1_TUKI"
        strDDL = strDDL & ",tb1.NENDO as tb1_NENDO"
        strDDL = strDDL & ",tb1.区分 as tb1_区分"
        strDDL = strDDL & ",tb1.TCD as tb1_TCD"
        strDDL = strDDL & ",tb1.HCD as tb1_HCD"

        strDDL = strDDL & ",tb1.V_1 as tb1_V_1"
        strDDL = strDDL & ",tb1.V_3 as tb1_V_3"
        strDDL = strDDL & ",tb1.V_4 as tb1_V_4"
        strDDL = strDDL & ",tb1.V_5 as tb1_V_5"
        strDDL = strDDL & ",tb1.V_6 as tb1_V_6"
        strDDL = strDDL & ",tb1.V_12 as tb1_V_12"
        strDDL = strDDL & ",tb1.V_14 as tb1_V_14"
        strDDL = strDDL & ",tb1.V_15 as tb1_V_15"
        strDDL = strDDL & ",tb1.V_16 as tb1_V_16"
        strDDL = strDDL & ",tb1.V_17 as tb1_V_17"
        strDDL = strDDL & ",tb1.V_23 as tb1_V_23"
        strDDL = strDDL & ",tb1.V_25 as tb1_V_25"
        strDDL = strDDL & ",tb1.V_26 as tb1_V_26"
        strDDL = strDDL & ",tb1.V_27 as tb1_V_27"
        strDDL = strDDL & ",tb1.V_28 as tb1_V_28"
        strDDL = strDDL & ",tb1.V_34 as tb1_V_34"
        strDDL = strDDL & ",tb1.V_36 as tb1_V_36"
        strDDL = strDDL & ",tb1.V_37 as tb1_V_37"
        strDDL = strDDL & ",tb1.V_38 as tb1_V_38"
        strDDL = strDDL & ",tb1.V_39 as tb1_V_39"
        strDDL = strDDL & ",tb1.V_45 as tb1_V_45"
        strDDL = strDDL & ",tb1.V_47 as tb1_V_47"
        strDDL = strDDL & ",tb1.V_48 as tb1_V_48"
        strDDL = strDDL & ",tb1.V_49 as tb1_V_49"
        strDDL = strDDL & ",tb1.V_50 as tb1_V_50"
        strDDL = strDDL & ",tb1.V_56 as tb1_V_56"
        strDDL = strDDL & ",tb1.V_58 as tb1_V_58"
        strDDL = strDDL & ",tb1.V_59 as tb1_V_59"
        strDDL = strDDL & ",tb1.V_60 as tb1_V_60"
        strDDL = strDDL & ",tb1.V_61 as tb1_V_61"
        strDDL = strDDL & ",tb1.V_67 as tb1_V_67"
        strDDL = strDDL & ",tb1.V_69 as tb1_V_69"
        strDDL = strDDL & ",tb1.V_70 as tb1_V_70"
        strDDL = strDDL & ",tb1.V_71 as tb1_V_71"
        strDDL = strDDL & ",tb1.V_72 as tb1_V_72"
        strDDL = strDDL & ",tb1.V_51A as tb1_V_51A"
        strDDL = strDDL & ",tb1.V_52A as tb1_V_52A"
        strDDL = strDDL & ",tb1.V_53A as tb1_V_53A"
        strDDL = strDDL & ",tb1.V_54A as tb1_V_54A"
        strDDL = strDDL & ",tb1.V_55A as tb1_V_55A"
        strDDL = strDDL & ",tb1.V_89 as tb1_V_89"
        strDDL = strDDL & ",tb1.V_91 as tb1_V_91"
        strDDL = strDDL & ",tb1.V_92 as tb1_V_92"
        strDDL = strDDL & ",tb1.V_93 as tb1_V_93"
        strDDL = strDDL & ",tb1.V_94 as tb1_V_94"
        strDDL = strDDL & ",tb1.V_901 as tb1_V_901"
        strDDL = strDDL & ",tb1.V_902 as tb1_V_902"
        strDDL = strDDL & ",tb1.V_903 as tb1_V_903"

        strDDL = strDDL & ",tb1.V_300 as tb1_V_300"
        strDDL = strDDL & ",tb1.V_301 as tb1_V_301"
        strDDL = strDDL & ",tb1.V_302 as tb1_V_302"
        strDDL = strDDL & ",tb1.V_303 as tb1_V_303"
        strDDL = strDDL & ",tb1.V_305 as tb1_V_305"
        strDDL = strDDL & ",tb1.V_60A as tb1_V_60A"
        strDDL = strDDL & ",tb1.V_59A as tb1_V_59A"
        strDDL = strDDL & ",tb1.V_58A as tb1_V_58A"
        strDDL = strDDL & ",tb1.V_57A as tb1_V_57A"
        strDDL = strDDL & ",tb1.V_56A as tb1_V_56A"
        strDDL = strDDL & ",tb1.V_61A as tb1_V_61A"
        strDDL = strDDL & ",tb1.V_62A as tb1_V_62A"
        strDDL = strDDL & ",tb1.V_63A as tb1_V_63A"
        strDDL = strDDL & ",tb1.V_64A as tb1_V_64A"
        strDDL = strDDL & ",tb1.V_65A as tb1_V_65A"
        strDDL = strDDL & ",tb1.V_900 as tb1_V_900"
        strDDL = strDDL & ",tb1.V_91A as tb1_V_91A"
        strDDL = strDDL & ",tb1.V_92A as tb1_V_92A"
        strDDL = strDDL & ",tb1.V_93A as tb1_V_93A"
        strDDL = strDDL & ",tb1.V_94A as tb1_V_94A"
        strDDL = strDDL & ",tb1.V_96A as tb1_V_96A"

        ' UPDCHK is read so Gamen_Set can seed gupdchk(1) with it for the next update.
        strDDL = strDDL & ",tb1.UPDCHK as tb1_UPDCHK"


        strDDL = strDDL & " from 別表V年 as tb1"

        ' The key values are placed into the text directly. gﾈﾝﾄﾞ goes in quoted, using VB's
        ' default Date-to-String conversion. Sql_Update_Set_01 and the delete in 戻るボタン_Click build
        ' the same four conditions, so all three statements address the same row.
        strDDL = strDDL & "  where " _
                        & " " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & " = tb1.TCD and " _
                        & " " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & " = tb1.HCD and  " _
                        & " '" & gﾈﾝﾄﾞ & "' = tb1.NENDO  and " _
                        & " tb1.区分 =  " & gikbn1


        strDDL = strDDL & ";"

        Return strDDL

    End Function
    ''' <summary>
    ''' Copies the reader's current row into the boxes and refreshes the UPDCHK state. It expects
    ''' the reader to be positioned on a row, as Data_Set does with Read.
    ''' </summary>
    Private Function Gamen_Set(ByVal Rd As Odbc.OdbcDataReader) As Boolean

        '----------入力項目----------

        V_1.Text = IIf(Not IsDBNull(Rd("tb1_V_1")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_1")), "0")
        V_3.Text = IIf(Not IsDBNull(Rd("tb1_V_3")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_3")), "0")
        V_4.Text = IIf(Not IsDBNull(Rd("tb1_V_4")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_4")), "0")
        V_5.Text = IIf(Not IsDBNull(Rd("tb1_V_5")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_5")), "0")
        V_6.Text = IIf(Not IsDBNull(Rd("tb1_V_6")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_6")), "0")

        V_12.Text = IIf(Not IsDBNull(Rd("tb1_V_12")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_12")), "0")
        V_14.Text = IIf(Not IsDBNull(Rd("tb1_V_14")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_14")), "0")
        V_15.Text = IIf(Not IsDBNull(Rd("tb1_V_15")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_15")), "0")
        V_16.Text = IIf(Not IsDBNull(Rd("tb1_V_16")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_16")), "0")
        V_17.Text = IIf(Not IsDBNull(Rd("tb1_V_17")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_17")), "0")

        V_23.Text = IIf(Not IsDBNull(Rd("tb1_V_23")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_23")), "0")
        V_25.Text = IIf(Not IsDBNull(Rd("tb1_V_25")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_25")), "0")
        V_26.Text = IIf(Not IsDBNull(Rd("tb1_V_26")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_26")), "0")
        V_27.Text = IIf(Not IsDBNull(Rd("tb1_V_27")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_27")), "0")
        V_28.Text = IIf(Not IsDBNull(Rd("tb1_V_28")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_28")), "0")

        V_34.Text = IIf(Not IsDBNull(Rd("tb1_V_34")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_34")), "0")
        V_36.Text = IIf(Not IsDBNull(Rd("tb1_V_36")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_36")), "0")
        V_37.Text = IIf(Not IsDBNull(Rd("tb1_V_37")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_37")), "0")
        V_38.Text = IIf(Not IsDBNull(Rd("tb1_V_38")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_38")), "0")
        V_39.Text = IIf(Not IsDBNull(Rd("tb1_V_39")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_39")), "0")

        V_45.Text = IIf(Not IsDBNull(Rd("tb1_V_45")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_45")), "0")
        V_47.Text = IIf(Not IsDBNull(Rd("tb1_V_47")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_47")), "0")
        V_48.Text = IIf(Not IsDBNull(Rd("tb1_V_48")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_48")), "0")
        V_49.Text = IIf(Not IsDBNull(Rd("tb1_V_49")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_49")), "0")
        V_50.Text = IIf(Not IsDBNull(Rd("tb1_V_50")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_50")), "0")

        V_61A.Text = IIf(Not IsDBNull(Rd("tb1_V_61A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_61A")), "0")
        V_62A.Text = IIf(Not IsDBNull(Rd("tb1_V_62A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_62A")), "0")
        V_63A.Text = IIf(Not IsDBNull(Rd("tb1_V_63A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_63A")), "0")
        V_64A.Text = IIf(Not IsDBNull(Rd("tb1_V_64A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_64A")), "0")
        V_65A.Text = IIf(Not IsDBNull(Rd("tb1_V_65A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_65A")), "0")

        V_300.Text = IIf(Not IsDBNull(Rd("tb1_V_300")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_300")), "0")
        V_301.Text = IIf(Not IsDBNull(Rd("tb1_V_301")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_301")), "0")
        V_302.Text = IIf(Not IsDBNull(Rd("tb1_V_302")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_302")), "0")
        V_303.Text = IIf(Not IsDBNull(Rd("tb1_V_303")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_303")), "0")
        V_305.Text = IIf(Not IsDBNull(Rd("tb1_V_305")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_305")), "0")

        V_56.Text = IIf(Not IsDBNull(Rd("tb1_V_56")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_56")), "0")
        V_58.Text = IIf(Not IsDBNull(Rd("tb1_V_58")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_58")), "0")
        V_59.Text = IIf(Not IsDBNull(Rd("tb1_V_59")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_59")), "0")
        V_60.Text = IIf(Not IsDBNull(Rd("tb1_V_60")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_60")), "0")
        V_61.Text = IIf(Not IsDBNull(Rd("tb1_V_61")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_61")), "0")

        V_67.Text = IIf(Not IsDBNull(Rd("tb1_V_67")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_67")), "0")
        V_69.Text = IIf(Not IsDBNull(Rd("tb1_V_69")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_69")), "0")
        V_70.Text = IIf(Not IsDBNull(Rd("tb1_V_70")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_70")), "0")
        V_71.Text = IIf(Not IsDBNull(Rd("tb1_V_71")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_71")), "0")
        V_72.Text = IIf(Not IsDBNull(Rd("tb1_V_72")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_72")), "0")

        V_51A.Text = IIf(Not IsDBNull(Rd("tb1_V_51A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_51A")), "0")
        V_52A.Text = IIf(Not IsDBNull(Rd("tb1_V_52A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_52A")), "0")
        V_53A.Text = IIf(Not IsDBNull(Rd("tb1_V_53A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_53A")), "0")
        V_54A.Text = IIf(Not IsDBNull(Rd("tb1_V_54A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_54A")), "0")
        V_55A.Text = IIf(Not IsDBNull(Rd("tb1_V_55A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_55A")), "0")

        V_56A.Text = IIf(Not IsDBNull(Rd("tb1_V_56A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_56A")), "0")
        V_57A.Text = IIf(Not IsDBNull(Rd("tb1_V_57A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_57A")), "0")
        V_58A.Text = IIf(Not IsDBNull(Rd("tb1_V_58A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_58A")), "0")
        V_59A.Text = IIf(Not IsDBNull(Rd("tb1_V_59A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_59A")), "0")
        V_60A.Text = IIf(Not IsDBNull(Rd("tb1_V_60A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_60A")), "0")

        V_89.Text = IIf(Not IsDBNull(Rd("tb1_V_89")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_89")), "0")
        V_91.Text = IIf(Not IsDBNull(Rd("tb1_V_91")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_91")), "0")
        V_92.Text = IIf(Not IsDBNull(Rd("tb1_V_92")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_92")), "0")
        V_93.Text = IIf(Not IsDBNull(Rd("tb1_V_93")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_93")), "0")
        V_94.Text = IIf(Not IsDBNull(Rd("tb1_V_94")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_94")), "0")

        V_91A.Text = IIf(Not IsDBNull(Rd("tb1_V_91A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_91A")), "0")
        V_92A.Text = IIf(Not IsDBNull(Rd("tb1_V_92A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_92A")), "0")
        V_93A.Text = IIf(Not IsDBNull(Rd("tb1_V_93A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_93A")), "0")
        V_94A.Text = IIf(Not IsDBNull(Rd("tb1_V_94A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_94A")), "0")
        V_96A.Text = IIf(Not IsDBNull(Rd("tb1_V_96A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_96A")), "0")

        ' The three free-text columns are shown as stored, and NULL becomes an empty string.
        V_901.Text = IIf(Not IsDBNull(Rd("tb1_V_901")), Rd("tb1_V_901"), "")
        V_902.Text = IIf(Not IsDBNull(Rd("tb1_V_902")), Rd("tb1_V_902"), "")
        V_903.Text = IIf(Not IsDBNull(Rd("tb1_V_903")), Rd("tb1_V_903"), "")

        '----------隠し項目----------
        TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD=" & TCD.Text, "")
        HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD=" & TCD.Text & " And HCD=" & HCD.Text, "")

        ' Slot 0 is cleared because no write is pending. Slot 1 receives the row's UPDCHK, which
        ' the next UPDATE requires to be unchanged. CStr throws on a NULL UPDCHK, and that error
        ' reaches the caller's error handling.
        gupdchk(0) = ""
        gupdchk(1) = CStr(Rd("tb1_UPDCHK"))
        Session("UpdChk") = gupdchk

        Return True

    End Function
    ''' <summary>
    ''' Normalizes and validates every editable numeric box, trims the three text boxes, and
    ''' recomputes the five totals. It returns False, after an alert and focusing the first bad box,
    ''' if any numeric box did not parse.
    ''' </summary>
    Private Function Gamen_Check() As Boolean
        Dim bln入力エラーあり As Boolean = False
        ' Holds the first box that failed, so the cursor goes to the topmost error in check order.
        Dim focusobj As TextBox = Nothing

        ' Narrow conversion turns full-width digits and signs into half-width ones, so input such
        ' as "１２３４" becomes "1234" before parsing.
        V_12.Text = StrConv(V_12.Text, VbStrConv.Narrow)
        ' In a single-line If, every colon-separated statement belongs to the Then part. So
        ' focusobj is set only for the first failing box, while every failing box is reset to "0".
        If Not IsNumeric(V_12.Text) Then
            V_12.Text = CStr(0)
            If Not bln入力エラーあり Then bln入力エラーあり = True : focusobj = V_12
        Else
            ' Re-formats accepted input, rounding to a whole number: "1234" becomes "1,234", and
            ' "12.6" becomes "13". The same pattern repeats for each editable box below.
            V_12.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_12.Text))
        End If
        V_14.Text = StrConv(V_14.Text, VbStrConv.Narrow)
        If Not IsNumeric(V_14.Text) Then
            V_14.Text = CStr(0)
            If Not bln入力エラーあり Then bln入力エラーあり = True : focusobj = V_14
        Else
            V_14.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_14.Text))
        End If
        V_15.Text = StrConv(V_15.Text, VbStrConv.Narrow)
        If Not IsNumeric(V_15.Text) Then
            V_15.Text = CStr(0)
            If Not bln入力エラーあり Then bln入力エラーあり = True : focusobj = V_15
        Else
            V_15.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_15.Text))
        End If
        V_16.Text = StrConv(V_16.Text, VbStrConv.Narrow)
        If Not IsNumeric(V_16.Text) Then
            V_16.Text = CStr(0)
            If Not bln入力エラーあり Then bln入力エラーあり = True : focusobj = V_16
        Else
            V_16.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_16.Text))
        End If
        V_17.Text = StrConv(V_17.Text, VbStrConv.Narrow)
        If Not IsNumeric(V_17.Text) Then
            V_17.Text = CStr(0)
            If Not bln入力エラーあり Then bln入力エラーあり = True : focusobj = V_17
        Else
            V_17.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_17.Text))
        End If

        V_23.Text = StrConv(V_23.Text, VbStrConv.Narrow)
        If Not IsNumeric(V_23.Text) Then
            V_23.Text = CStr(0)
            If Not bln入力エラーあり Then bln入力エラーあり = True : focusobj = V_23
        Else
            V_23.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_23.Text))
        End If
        V_25.Text = StrConv(V_25.Text, VbStrConv.Narrow)
        If Not IsNumeric(V_25.Text) Then
            V_25.Text = CStr(0)
            If Not bln入力エラーあり Then bln入力エラーあり = True : focusobj = V_25
        Else
            V_25.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_25.Text))
        End If
        V_26.Text = StrConv(V_26.Text, VbStrConv.Narrow)
        If Not IsNumeric(V_26.Text) Then
            V_26.Text = CStr(0)
            If Not bln入力エラーあり Then bln入力エラーあり = True : focusobj = V_26
        Else
            V_26.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_26.Text))
        End If
        V_27.Text = StrConv(V_27.Text, VbStrConv.Narrow)
        If Not IsNumeric(V_27.Text) Then
            V_27.Text = CStr(0)
            If Not bln入力エラーあり Then bln入力エラーあり = True : focusobj = V_27
        Else
            V_27.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_27.Text))
        End If
        V_28.Text = StrConv(V_28.Text, VbStrConv.Narrow)
        If Not IsNumeric(V_28.Text) Then
            V_28.Text = CStr(0)
            If Not bln入力エラーあり Then bln入力エラーあり = True : focusobj = V_28
        Else
            V_28.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_28.Text))
        End If

        V_34.Text = StrConv(V_34.Text, VbStrConv.Narrow)
        If Not IsNumeric(V_34.Text) Then
            V_34.Text = CStr(0)
            If Not bln入力エラーあり Then bln入力エラーあり = True : focusobj = V_34
        Else
            V_34.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_34.Text))
        End If
        V_36.Text = StrConv(V_36.Text, VbStrConv.Narrow)
        If Not IsNumeric(V_36.Text) Then
            V_36.Text = CStr(0)
            If Not bln入力エラーあり Then bln入力エラーあり = True : focusobj = V_36
        Else
            V_36.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_36.Text))
        End If
        V_37.Text = StrConv(V_37.Text, VbStrConv.Narrow)
        If Not IsNumeric(V_37.Text) Then
            V_37.Text = CStr(0)
            If Not bln入力エラーあり Then bln入力エラーあり = True : focusobj = V_37
        Else
            V_37.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_37.Text))
        End If
        V_38.Text = StrConv(V_38.Text, VbStrConv.Narrow)
        If Not IsNumeric(V_38.Text) Then
            V_38.Text = CStr(0)
            If Not bln入力エラーあり Then bln入力エラーあり = True : focusobj = V_38
        Else
            V_38.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_38.Text))
        End If
        V_39.Text = StrConv(V_39.Text, VbStrConv.Narrow)
        If Not IsNumeric(V_39.Text) Then
            V_39.Text = CStr(0)
            If Not bln入力エラーあり Then bln入力エラーあり = True : focusobj = V_39
        Else
            V_39.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_39.Text))
        End If

        V_45.Text = StrConv(V_45.Text, VbStrConv.Narrow)
        If Not IsNumeric(V_45.Text) Then
            V_45.Text = CStr(0)
            If Not bln入力エラーあり Then bln入力エラーあり = True : focusobj = V_45
        Else
            V_45.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_45.Text))
        End If
        V_47.Text = StrConv(V_47.Text, VbStrConv.Narrow)
        If Not IsNumeric(V_47.Text) Then
            V_47.Text = CStr(0)
            If Not bln入力エラーあり Then bln入力エラーあり = True : focusobj = V_47
        Else
            V_47.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_47.Text))
        End If
        V_48.Text = StrConv(V_48.Text, VbStrConv.Narrow)
        If Not IsNumeric(V_48.Text) Then
            V_48.Text = CStr(0)
            If Not bln入力エラーあり Then bln入力エラーあり = True : focusobj = V_48
        Else
            V_48.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_48.Text))
        End If
        V_49.Text = StrConv(V_49.Text, VbStrConv.Narrow)
        If Not IsNumeric(V_49.Text) Then
            V_49.Text = CStr(0)
            If Not bln入力エラーあり Then bln入力エラーあり = True : focusobj = V_49
        Else
            V_49.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_49.Text))
        End If
        V_50.Text = StrConv(V_50.Text, VbStrConv.Narrow)
        If Not IsNumeric(V_50.Text) Then
            V_50.Text = CStr(0)
            If Not bln入力エラーあり Then bln入力エラーあり = True : focusobj = V_50
        Else
            V_50.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_50.Text))
        End If

        V_61A.Text = StrConv(V_61A.Text, VbStrConv.Narrow)
        If Not IsNumeric(V_61A.Text) Then
            V_61A.Text = CStr(0)
            If Not bln入力エラーあり Then bln入力エラーあり = True : focusobj = V_61A
        Else
            V_61A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_61A.Text))
        End If
        V_62A.Text = StrConv(V_62A.Text, VbStrConv.Narrow)
        If Not IsNumeric(V_62A.Text) Then
            V_62A.Text = CStr(0)
            If Not bln入力エラーあり Then bln入力エラーあり = True : focusobj = V_62A
        Else
            V_62A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_62A.Text))
        End If
        V_63A.Text = StrConv(V_63A.Text, VbStrConv.Narrow)
        If Not IsNumeric(V_63A.Text) Then
            V_63A.Text = CStr(0)
            If Not bln入力エラーあり Then bln入力エラーあり = True : focusobj = V_63A
        Else
            V_63A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_63A.Text))
        End If
        V_64A.Text = StrConv(V_64A.Text, VbStrConv.Narrow)
        If Not IsNumeric(V_64A.Text) Then
            V_64A.Text = CStr(0)
            If Not bln入力エラーあり Then bln入力エラーあり = True : focusobj = V_64A
        Else
            V_64A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_64A.Text))
        End If
        V_65A.Text = StrConv(V_65A.Text, VbStrConv.Narrow)
        If Not IsNumeric(V_65A.Text) Then
            V_65A.Text = CStr(0)
            If Not bln入力エラーあり Then bln入力エラーあり = True : focusobj = V_65A
        Else
            V_65A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_65A.Text))
        End If

        V_300.Text = StrConv(V_300.Text, VbStrConv.Narrow)
        If Not IsNumeric(V_300.Text) Then
            V_300.Text = CStr(0)
            If Not bln入力エラーあり Then bln入力エラーあり = True : focusobj = V_300
        Else
            V_300.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_300.Text))
        End If
        V_301.Text = StrConv(V_301.Text, VbStrConv.Narrow)
        If Not IsNumeric(V_301.Text) Then
            V_301.Text = CStr(0)
            If Not bln入力エラーあり Then bln入力エラーあり = True : focusobj = V_301
        Else
            V_301.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_301.Text))
        End If
        V_302.Text = StrConv(V_302.Text, VbStrConv.Narrow)
        If Not IsNumeric(V_302.Text) Then
            V_302.Text = CStr(0)
            If Not bln入力エラーあり Then bln入力エラーあり = True : focusobj = V_302
        Else
            V_302.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_302.Text))
        End If
        V_303.Text = StrConv(V_303.Text, VbStrConv.Narrow)
        If Not IsNumeric(V_303.Text) Then
            V_303.Text = CStr(0)
            If Not bln入力エラーあり Then bln入力エラーあり = True : focusobj = V_303
        Else
            V_303.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_303.Text))
        End If
        V_305.Text = StrConv(V_305.Text, VbStrConv.Narrow)
        If Not IsNumeric(V_305.Text) Then
            V_305.Text = CStr(0)
            If Not bln入力エラーあり Then bln入力エラーあり = True : focusobj = V_305
        Else
            V_305.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_305.Text))
        End If

        V_56.Text = StrConv(V_56.Text, VbStrConv.Narrow)
        If Not IsNumeric(V_56.Text) Then
            V_56.Text = CStr(0)
            If Not bln入力エラーあり Then bln入力エラーあり = True : focusobj = V_56
        Else
            V_56.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_56.Text))
        End If
        V_58.Text = StrConv(V_58.Text, VbStrConv.Narrow)
        If Not IsNumeric(V_58.Text) Then
            V_58.Text = CStr(0)
            If Not bln入力エラーあり Then bln入力エラーあり = True : focusobj = V_58
        Else
            V_58.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_58.Text))
        End If
        V_59.Text = StrConv(V_59.Text, VbStrConv.Narrow)
        If Not IsNumeric(V_59.Text) Then
            V_59.Text = CStr(0)
            If Not bln入力エラーあり Then bln入力エラーあり = True : focusobj = V_59
        Else
            V_59.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_59.Text))
        End If
        V_60.Text = StrConv(V_60.Text, VbStrConv.Narrow)
        If Not IsNumeric(V_60.Text) Then
            V_60.Text = CStr(0)
            If Not bln入力エラーあり Then bln入力エラーあり = True : focusobj = V_60
        Else
            V_60.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_60.Text))
        End If
        V_61.Text = StrConv(V_61.Text, VbStrConv.Narrow)
        If Not IsNumeric(V_61.Text) Then
            V_61.Text = CStr(0)
            If Not bln入力エラーあり Then bln入力エラーあり = True : focusobj = V_61
        Else
            V_61.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_61.Text))
        End If

        V_67.Text = StrConv(V_67.Text, VbStrConv.Narrow)
        If Not IsNumeric(V_67.Text) Then
            V_67.Text = CStr(0)
            If Not bln入力エラーあり Then bln入力エラーあり = True : focusobj = V_67
        Else
            V_67.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_67.Text))
        End If
        V_69.Text = StrConv(V_69.Text, VbStrConv.Narrow)
        If Not IsNumeric(V_69.Text) Then
            V_69.Text = CStr(0)
            If Not bln入力エラーあり Then bln入力エラーあり = True : focusobj = V_69
        Else
            V_69.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_69.Text))
        End If
        V_70.Text = StrConv(V_70.Text, VbStrConv.Narrow)
        If Not IsNumeric(V_70.Text) Then
            V_70.Text = CStr(0)
            If Not bln入力エラーあり Then bln入力エラーあり = True : focusobj = V_70
        Else
            V_70.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_70.Text))
        End If
        V_71.Text = StrConv(V_71.Text, VbStrConv.Narrow)
        If Not IsNumeric(V_71.Text) Then
            V_71.Text = CStr(0)
            If Not bln入力エラーあり Then bln入力エラーあり = True : focusobj = V_71
        Else
            V_71.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_71.Text))
        End If
        V_72.Text = StrConv(V_72.Text, VbStrConv.Narrow)
        If Not IsNumeric(V_72.Text) Then
            V_72.Text = CStr(0)
            If Not bln入力エラーあり Then bln入力エラーあり = True : focusobj = V_72
        Else
            V_72.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_72.Text))
        End If

        V_89.Text = StrConv(V_89.Text, VbStrConv.Narrow)
        If Not IsNumeric(V_89.Text) Then
            V_89.Text = CStr(0)
            If Not bln入力エラーあり Then bln入力エラーあり = True : focusobj = V_89
        Else
            V_89.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_89.Text))
        End If
        V_91.Text = StrConv(V_91.Text, VbStrConv.Narrow)
        If Not IsNumeric(V_91.Text) Then
            V_91.Text = CStr(0)
            If Not bln入力エラーあり Then bln入力エラーあり = True : focusobj = V_91
        Else
            V_91.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_91.Text))
        End If
        V_92.Text = StrConv(V_92.Text, VbStrConv.Narrow)
        If Not IsNumeric(V_92.Text) Then
            V_92.Text = CStr(0)
            If Not bln入力エラーあり Then bln入力エラーあり = True : focusobj = V_92
        Else
            V_92.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_92.Text))
        End If
        V_93.Text = StrConv(V_93.Text, VbStrConv.Narrow)
        If Not IsNumeric(V_93.Text) Then
            V_93.Text = CStr(0)
            If Not bln入力エラーあり Then bln入力エラーあり = True : focusobj = V_93
        Else
            V_93.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_93.Text))
        End If
        V_94.Text = StrConv(V_94.Text, VbStrConv.Narrow)
        If Not IsNumeric(V_94.Text) Then
            V_94.Text = CStr(0)
            If Not bln入力エラーあり Then bln入力エラーあり = True : focusobj = V_94
        Else
            V_94.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_94.Text))
        End If

        ' Each text box is passed through cm.StrCut with its own MaxLength before being written.
        V_901.Text = cm.StrCut(V_901.Text, V_901.MaxLength)
        V_902.Text = cm.StrCut(V_902.Text, V_902.MaxLength)
        V_903.Text = cm.StrCut(V_903.Text, V_903.MaxLength)

        ' Each total adds the box in the same position across twelve groups. For example, V_91A
        ' sums the first box of each group: if V_1 is "1,000", V_12 is "2,500" and the rest are
        ' "0", it becomes "3,500". This works because every input was reset to "0" or re-formatted
        ' above, and the read-only boxes hold Gamen_Set text.
        V_91A.Text = String.Format("{0:###,###,###,##0}",
                     Decimal.Parse(V_1.Text) + Decimal.Parse(V_12.Text) + Decimal.Parse(V_23.Text) + Decimal.Parse(V_34.Text) + Decimal.Parse(V_45.Text) _
                    + Decimal.Parse(V_61A.Text) + Decimal.Parse(V_300.Text) + Decimal.Parse(V_56.Text) + Decimal.Parse(V_67.Text) + Decimal.Parse(V_51A.Text) _
                    + Decimal.Parse(V_56A.Text) + Decimal.Parse(V_89.Text))
        ' Same sum using the second box of each group; V_93A, V_94A and V_96A below use the third,
        ' fourth and fifth positions.
        V_92A.Text = String.Format("{0:###,###,###,##0}",
                     Decimal.Parse(V_3.Text) + Decimal.Parse(V_14.Text) + Decimal.Parse(V_25.Text) + Decimal.Parse(V_36.Text) + Decimal.Parse(V_47.Text) _
                    + Decimal.Parse(V_62A.Text) + Decimal.Parse(V_301.Text) + Decimal.Parse(V_58.Text) + Decimal.Parse(V_69.Text) + Decimal.Parse(V_52A.Text) _
                    + Decimal.Parse(V_57A.Text) + Decimal.Parse(V_91.Text))
        V_93A.Text = String.Format("{0:###,###,###,##0}",
                     Decimal.Parse(V_4.Text) + Decimal.Parse(V_15.Text) + Decimal.Parse(V_26.Text) + Decimal.Parse(V_37.Text) + Decimal.Parse(V_48.Text) _
                    + Decimal.Parse(V_63A.Text) + Decimal.Parse(V_302.Text) + Decimal.Parse(V_59.Text) + Decimal.Parse(V_70.Text) + Decimal.Parse(V_53A.Text) _
                    + Decimal.Parse(V_58A.Text) + Decimal.Parse(V_92.Text))
        V_94A.Text = String.Format("{0:###,###,###,##0}",
                     Decimal.Parse(V_5.Text) + Decimal.Parse(V_16.Text) + Decimal.Parse(V_27.Text) + Decimal.Parse(V_38.Text) + Decimal.Parse(V_49.Text) _
                    + Decimal.Parse(V_64A.Text) + Decimal.Parse(V_303.Text) + Decimal.Parse(V_60.Text) + Decimal.Parse(V_71.Text) + Decimal.Parse(V_54A.Text) _
                    + Decimal.Parse(V_59A.Text) + Decimal.Parse(V_93.Text))
        V_96A.Text = String.Format("{0:###,###,###,##0}",
                     Decimal.Parse(V_6.Text) + Decimal.Parse(V_17.Text) + Decimal.Parse(V_28.Text) + Decimal.Parse(V_39.Text) + Decimal.Parse(V_50.Text) _
                    + Decimal.Parse(V_65A.Text) + Decimal.Parse(V_305.Text) + Decimal.Parse(V_61.Text) + Decimal.Parse(V_72.Text) + Decimal.Parse(V_55A.Text) _
                    + Decimal.Parse(V_60A.Text) + Decimal.Parse(V_94.Text))

        '入力エラーあり
        If bln入力エラーあり = True Then
            Call JMsgBox("データチェック", "入力内容を確認して下さい。")
            focusobj.Focus()
            Return False
        End If

        Return True
    End Function
    ''' <summary>
    ''' Builds the UPDATE for the row Sql_Select_Set reads. It relies on Gamen_Check having run
    ''' first, so every box holds parsable text and the totals are current, and on Data_Update
    ''' having put the new stamp in gupdchk(0).
    ''' </summary>
    Private Function Sql_Update_Set_01() As String
        Dim strDDL As String = "UPDATE 別表V年 SET "

        ' V_900 is reset to 0 on every save even though no box shows it.
        strDDL = strDDL & " V_900 = 0"
        ' Decimal.Parse removes the grouping separators and ToString writes plain digits, so
        ' "1,234" is written as 1234.
        strDDL = strDDL & ",V_1 =  " & Decimal.Parse(V_1.Text).ToString
        strDDL = strDDL & ",V_3 =  " & Decimal.Parse(V_3.Text).ToString
        strDDL = strDDL & ",V_4 =  " & Decimal.Parse(V_4.Text).ToString
        strDDL = strDDL & ",V_5 =  " & Decimal.Parse(V_5.Text).ToString
        strDDL = strDDL & ",V_6 =  " & Decimal.Parse(V_6.Text).ToString

        strDDL = strDDL & ",V_12 =  " & Decimal.Parse(V_12.Text).ToString
        strDDL = strDDL & ",V_14 =  " & Decimal.Parse(V_14.Text).ToString
        strDDL = strDDL & ",V_15 =  " & Decimal.Parse(V_15.Text).ToString
        strDDL = strDDL & ",V_16 =  " & Decimal.Parse(V_16.Text).ToString
        strDDL = strDDL & ",V_17 =  " & Decimal.Parse(V_17.Text).ToString
        strDDL = strDDL & ",V_23 =  " & Decimal.Parse(V_23.Text).ToString
        strDDL = strDDL & ",V_25 =  " & Decimal.Parse(V_25.Text).ToString
        strDDL = strDDL & ",V_26 =  " & Decimal.Parse(V_26.Text).ToString
        strDDL = strDDL & ",V_27 =  " & Decimal.Parse(V_27.Text).ToString
        strDDL = strDDL & ",V_28 =  " & Decimal.Parse(V_28.Text).ToString
        strDDL = strDDL & ",V_34 =  " & Decimal.Parse(V_34.Text).ToString
        strDDL = strDDL & ",V_36 =  " & Decimal.Parse(V_36.Text).ToString
        strDDL = strDDL & ",V_37 =  " & Decimal.Parse(V_37.Text).ToString
        strDDL = strDDL & ",V_38 =  " & Decimal.Parse(V_38.Text).ToString
        strDDL = strDDL & ",V_39 =  " & Decimal.Parse(V_39.Text).ToString

        strDDL = strDDL & ",V_45 =  " & Decimal.Parse(V_45.Text).ToString
        strDDL = strDDL & ",V_47 =  " & Decimal.Parse(V_47.Text).ToString
        strDDL = strDDL & ",V_48 =  " & Decimal.Parse(V_48.Text).ToString
        strDDL = strDDL & ",V_49 =  " & Decimal.Parse(V_49.Text).ToString
        strDDL = strDDL & ",V_50 =  " & Decimal.Parse(V_50.Text).ToString
        strDDL = strDDL & ",V_61A =  " & Decimal.Parse(V_61A.Text).ToString
        strDDL = strDDL & ",V_62A =  " & Decimal.Parse(V_62A.Text).ToString
        strDDL = strDDL & ",V_63A =  " & Decimal.Parse(V_63A.Text).ToString
        strDDL = strDDL & ",V_64A =  " & Decimal.Parse(V_64A.Text).ToString
        strDDL = strDDL & ",V_65A =  " & Decimal.Parse(V_65A.Text).ToString

        strDDL = strDDL & ",V_300 =  " & Decimal.Parse(V_300.Text).ToString
        strDDL = strDDL & ",V_301 =  " & Decimal.Parse(V_301.Text).ToString
        strDDL = strDDL & ",V_302 =  " & Decimal.Parse(V_302.Text).ToString
        strDDL = strDDL & ",V_303 =  " & Decimal.Parse(V_303.Text).ToString
        strDDL = strDDL & ",V_305 =  " & Decimal.Parse(V_305.Text).ToString

        strDDL = strDDL & ",V_56 =  " & Decimal.Parse(V_56.Text).ToString
        strDDL = strDDL & ",V_58 =  " & Decimal.Parse(V_58.Text).ToString
        strDDL = strDDL & ",V_59 =  " & Decimal.Parse(V_59.Text).ToString
        strDDL = strDDL & ",V_60 =  " & Decimal.Parse(V_60.Text).ToString
        strDDL = strDDL & ",V_61 =  " & Decimal.Parse(V_61.Text).ToString

        strDDL = strDDL & ",V_67 =  " & Decimal.Parse(V_67.Text).ToString
        strDDL = strDDL & ",V_69 =  " & Decimal.Parse(V_69.Text).ToString
        strDDL = strDDL & ",V_70 =  " & Decimal.Parse(V_70.Text).ToString
        strDDL = strDDL & ",V_71 =  " & Decimal.Parse(V_71.Text).ToString
        strDDL = strDDL & ",V_72 =  " & Decimal.Parse(V_72.Text).ToString

        strDDL = strDDL & ",V_51A =  " & Decimal.Parse(V_51A.Text).ToString
        strDDL = strDDL & ",V_52A =  " & Decimal.Parse(V_52A.Text).ToString
        strDDL = strDDL & ",V_53A =  " & Decimal.Parse(V_53A.Text).ToString
        strDDL = strDDL & ",V_54A =  " & Decimal.Parse(V_54A.Text).ToString
        strDDL = strDDL & ",V_55A =  " & Decimal.Parse(V_55A.Text).ToString

        strDDL = strDDL & ",V_56A =  " & Decimal.Parse(V_56A.Text).ToString
        strDDL = strDDL & ",V_57A =  " & Decimal.Parse(V_57A.Text).ToString
        strDDL = strDDL & ",V_58A =  " & Decimal.Parse(V_58A.Text).ToString
        strDDL = strDDL & ",V_59A =  " & Decimal.Parse(V_59A.Text).ToString
        strDDL = strDDL & ",V_60A =  " & Decimal.Parse(V_60A.Text).ToString

        strDDL = strDDL & ",V_89 =  " & Decimal.Parse(V_89.Text).ToString
        strDDL = strDDL & ",V_91 =  " & Decimal.Parse(V_91.Text).ToString
        strDDL = strDDL & ",V_92 =  " & Decimal.Parse(V_92.Text).ToString
        strDDL = strDDL & ",V_93 =  " & Decimal.Parse(V_93.Text).ToString
        strDDL = strDDL & ",V_94 =  " & Decimal.Parse(V_94.Text).ToString

        ' The totals are stored as computed by Gamen_Check, not re-added here.
        strDDL = strDDL & ",V_91A =  " & Decimal.Parse(V_91A.Text).ToString
        strDDL = strDDL & ",V_92A =  " & Decimal.Parse(V_92A.Text).ToString
        strDDL = strDDL & ",V_93A =  " & Decimal.Parse(V_93A.Text).ToString
        strDDL = strDDL & ",V_94A =  " & Decimal.Parse(V_94A.Text).ToString
        strDDL = strDDL & ",V_96A =  " & Decimal.Parse(V_96A.Text).ToString

        ' The free text is passed through cm.SanitizeSQL and placed between single quotes.
        strDDL = strDDL & ",V_901 = '" & cm.SanitizeSQL(V_901.Text) & "'"
        strDDL = strDDL & ",V_902 = '" & cm.SanitizeSQL(V_902.Text) & "'"
        strDDL = strDDL & ",V_903 = '" & cm.SanitizeSQL(V_903.Text) & "'"

        ' The new stamp is written while the condition below still requires the old one, so a
        ' second save based on a stale read matches no row.
        strDDL = strDDL & ",UPDCHK = '" & gupdchk(0) & "'"
        ' Same key conditions as Sql_Select_Set, so the reload after the update returns the row
        ' just written.
        strDDL = strDDL & "  where " _
                        & " " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & " = TCD and " _
                        & " " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & " = HCD and  " _
                        & " '" & gﾈﾝﾄﾞ & "' = NENDO  and " _
                        & " 区分 =  " & gikbn1

        strDDL = strDDL & " AND UPDCHK = '" & gupdchk(1) & "';"

        Return strDDL

    End Function


    '----------------------------------
    '　処理関連
    '----------------------------------
    Protected Sub 登録ボタン_Click(sender As Object, e As EventArgs) Handles 登録ボタン.Click
        ' The connection is opened inside the Try, and the Finally disconnects it whether the
        ' update succeeds or fails.
        Dim db As New OdbcDbIf
        ' Upper bound 8 gives nine slots, matching gupdchk, so the nine-element copies below fit
        ' both ways.
        Dim old_UpdChk(8) As String
        Dim strModuleName As String = System.Reflection.MethodBase.GetCurrentMethod().Name

        ' Validation runs before any connection is opened; a failure has already shown its own
        ' alert.
        If Not Gamen_Check() Then
            Exit Sub
        Else
            ' Snapshot taken before Data_Update overwrites slot 0 and the reload overwrites slot
            ' 1, so the failure branch can put both back.
            Array.Copy(gupdchk, old_UpdChk, 9)
            Try
                'OdbcDBクラスのオブジェクト作成して接続
                db.Connect("kokuho")
                'トランザクション開始
                db.BeginTransaction()

                ' Update first, then reload on the same transaction. The reload leaves the boxes
                ' and gupdchk(1) holding the newly written stamp for the next save.
                Call Data_Update(db)

                Call Data_Set(db)

                'コミット
                db.CommitTransaction()
                戻るボタン.OnClientClick = ""
                JMsgBox("データ登録", "入力したデータを登録しました。")
                戻るボタン.Focus()

            Catch ex As Exception
                ' Restores the pre-save stamps and clears the pending one in both the field and
                ' Session. The next attempt then compares against the UPDCHK read before this
                ' failed try. After this, the transaction is rolled back.
                Array.Copy(old_UpdChk, gupdchk, 9)
                gupdchk(0) = String.Empty
                Session("UpdChk") = gupdchk

                'ロールバック
                db.RollbackTransaction()

                Dim ipadr As String = System.Web.HttpContext.Current.Request.UserHostAddress
                Dim info As String = Request.Browser.Browser + Request.Browser.Version
                'ログ出力後、エラーページに遷移
                cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, ipadr, info, guserid, "別V画面年22", strModuleName, ex.Source, ex.Message))
                ' The user sees the exception message. For a stamp mismatch, this is the message
                ' raised in Data_Update.
                JMsgBox(strModuleName, ex.Message)
            Finally
                'OdbcDB切断
                db.Disconnect()
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Builds the log title and a div code from gikbn1, then either finishes a saved entry or
    ''' cancels an unsaved one, and finally redirects to gmenu or TNMENU.aspx.
    ''' </summary>
    Protected Sub 戻るボタン_Click(sender As Object, e As EventArgs) Handles 戻るボタン.Click

        Dim menu_mei As String = "入力処理"
        Dim div As Integer = 0
        Dim skey As String = ""

        '処理名
        menu_mei &= "　別表Ｖ表"

        skey = "FLG01"

        '区分
        Select Case gikbn1

            ' gikbn1 values 0 to 5 map to div 30 to 35, each with its own title suffix. Any other
            ' value leaves div at 0 and adds no suffix.
            Case 0
                menu_mei &= "（全体）"
                div = 30
            Case 1
                menu_mei &= "（一般分）"
                div = 31
            Case 2
                menu_mei &= "（70一般）"
                div = 32
            Case 3
                menu_mei &= "（70現役）"
                div = 33
            Case 4
                menu_mei &= "（未就学）"
                div = 34
            Case 5
                menu_mei &= "（前高齢）"
                div = 35

        End Select

        ' OnClientClick is empty only after a successful save in 登録ボタン_Click, so this branch is
        ' the finished-entry path.
        If 戻るボタン.OnClientClick = "" Then
            ' Runs TanClass.TNS画 for the prefecture, insurer and year keys with 0 as the last
            ' argument, then logs with gﾈﾝﾄﾞ in both period slots.
            Dim clsTblCtrl As New TanClass
            'テーブル作成処理
            Call clsTblCtrl.TNS画(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝﾄﾞ, 0)

            'ログ作成
            Call cm.Log_Put(guserid, CStr(gﾈﾝﾄﾞ), CStr(gﾈﾝﾄﾞ), HNM.Text, "地単年報", menu_mei, "")

        Else

            ' Cancel path. The delete uses the same key conditions as the select and update, so it
            ' targets this page's row only.
            Dim db As New OdbcDbIf
            Dim Ddl As String = "Delete From 別表V年 Where NENDO ='" & gﾈﾝﾄﾞ & "'" _
                                & " And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ _
                                & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ _
                                & " And 区分 = " & gikbn1 & ";"

            ' The row is deleted only when cm.Refer2 returns 0 for the FLG01 column of 東単有無表 at
            ' the same NENDO, TCD, HCD and the div chosen above.
            If cm.Refer2("東単有無表", skey, "NENDO ='" & gﾈﾝﾄﾞ & "'" _
                                & " And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ _
                                & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ _
                                & " And DIV = " & div, "") = 0 Then
                'OdbcDBクラスのオブジェクト作成して接続
                Try
                    ' There is no Catch here, so a failed delete still disconnects and disposes,
                    ' but the exception then skips the cancel log and the redirect.
                    db.Connect("kokuho")
                    'SQL(DDL)実行
                    db.ExecuteSql5(Ddl, -1)
                Finally
                    'OdbcDB切断
                    db.Disconnect()

                    'メモリのオブジェクトを破棄
                    db.Dispose()
                End Try
            End If

            'ログ作成
            Call cm.Log_Put(guserid, CStr(gﾈﾝﾄﾞ), CStr(gﾈﾝｹﾞﾂ), HNM.Text, "地単年報", menu_mei & "（キャンセル）", "")

        End If


        ' Both branches above reach this redirect, which ends the request.
        If gmenu = "" Then
            Response.Redirect("TNMENU.aspx")
        Else
            Response.Redirect(gmenu)
        End If

    End Sub

    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")
        '印刷用の小ウィンドウオープン処理 
        Dim key As New Random
        Dim keyvalue As Integer = key.Next(99999)

        ClientScript.RegisterStartupScript(Me.GetType(), _
                    "Key" & keyvalue.ToString("00000"), _
                   "<script type='text/javascript'>window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>")

    End Sub
    ''' <summary>
    ''' Shows pMsg1 and pMsg2 in a browser alert on the next render. Line breaks and both quote
    ''' characters are removed from pMsg2 so it fits inside the single-quoted script literal.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        'メッセージボックス 
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "") '改行文字・シングルコート・ダブルコートをブランクに置換
        ' Registered under the fixed key "Mess1". ClientScriptManager keeps only the first block
        ' registered with a given type and key, so a second call in the same request does not add
        ' a second alert.
        ClientScript.RegisterClientScriptBlock(Me.GetType(), "Mess1", "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>")
    End Sub

    ''' <summary>
    ''' For gikbn1 values 2, 3 and 5, locks the ten boxes V_56 to V_61 and V_67 to V_72 and gives
    ''' them a distinct background color. Locked boxes keep their loaded values, which Gamen_Check
    ''' still re-formats and adds into the totals.
    ''' </summary>
    Private Sub ReadOnlySet()
        '出生後～５年・７０歳未満

        If gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5 Then
            V_56.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_56.ReadOnly = True
            V_58.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_58.ReadOnly = True
            V_59.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_59.ReadOnly = True
            V_60.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_60.ReadOnly = True
            V_61.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_61.ReadOnly = True

            V_67.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_67.ReadOnly = True
            V_69.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_69.ReadOnly = True
            V_70.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_70.ReadOnly = True
            V_71.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_71.ReadOnly = True
            V_72.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_72.ReadOnly = True
        End If

    End Sub
 
End Class
End Namespace
