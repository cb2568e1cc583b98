' Loads one row of the 別表V table and shows it for editing, keyed by prefecture, insurer, month,
' fiscal year, category and division, all taken from the session parameter object. Page_Load
' copies those values into page fields on every request. On the first request only, it locks and
' prepares the text boxes, fills the title labels, loads the row through the connection-owning
' Data_Set, then moves focus. The other Data_Set overload and Data_Update run on a connection the
' caller passes in; they log and rethrow errors instead of showing them. Data_Update stamps a new
' check value into gupdchk and stores it in the session only after the update changes at least one
' row.
Option Strict Off
Option Explicit On

Imports KLTAN13.Constants
Imports System.Reflection
Imports System.Web
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class 別V画面32
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' ページロード
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        'セッションチェック
        If Session("Param") Is Nothing Then
            ' The one-argument Redirect ends the response, so the code below never runs with pm
            ' unset.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            ' Option Strict Off lets the untyped session object be assigned here and read through
            ' late binding below.
            pm = Session("Param")
        End If

        ' A new page instance is built for every request, so these fields are copied from the
        ' session object on postbacks as well.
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
        ' Joins fixed-width parts into one key, e.g. fiscal year 2023, month 2024-01, prefecture
        ' 5, insurer 12, division 1 give "2023"+"202401"+"05"+"012"+"01" = "20232024010501201" (17
        ' characters). The d2/d3 formats require integer-typed codes.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        ' The check array lives in the session between requests; when no entry exists yet, gupdchk
        ' keeps the value the field already holds.
        If Session("UpdChk") IsNot Nothing Then
            gupdchk = Session("UpdChk")
        End If

        ' Setup done only once; ReadOnly, added attributes and label texts are kept in view state
        ' across postbacks.
        If IsPostBack = False Then

            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"

            ﾈﾝﾄﾞ.Visible = False
            ﾈﾝｹﾞﾂ.Visible = False
            診療月.Visible = False
            TUKI.Visible = False

            ' These boxes are made non-editable but still take the select-on-focus attribute added
            ' below; ReadOnlySet may change more states later.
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
            V_121A.ReadOnly = True
            V_122A.ReadOnly = True
            V_123A.ReadOnly = True
            V_124A.ReadOnly = True
            V_125A.ReadOnly = True
            V_126A.ReadOnly = True
            V_127A.ReadOnly = True
            V_128A.ReadOnly = True
            V_129A.ReadOnly = True
            V_130A.ReadOnly = True
            V_91A.ReadOnly = True
            V_92A.ReadOnly = True
            V_93A.ReadOnly = True
            V_94A.ReadOnly = True
            V_96A.ReadOnly = True

            'テキストボックス選択時、内容全選択
            V_1.Attributes.Add("onfocus", "this.select();")
            ' Selecting the whole value on focus lets typing replace it. The list includes the
            ' read-only boxes set above.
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
            V_121A.Attributes.Add("onfocus", "this.select();")
            V_122A.Attributes.Add("onfocus", "this.select();")
            V_123A.Attributes.Add("onfocus", "this.select();")
            V_124A.Attributes.Add("onfocus", "this.select();")
            V_125A.Attributes.Add("onfocus", "this.select();")
            V_126A.Attributes.Add("onfocus", "this.select();")
            V_127A.Attributes.Add("onfocus", "this.select();")
            V_128A.Attributes.Add("onfocus", "this.select();")
            V_129A.Attributes.Add("onfocus", "this.select();")
            V_130A.Attributes.Add("onfocus", "this.select();")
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
            WK17.Attributes.Add("onfocus", "this.select();")

            'タイトル年月
            診療月.Text = gﾈﾝｹﾞﾂ.AddMonths(-3).ToString("M月") & "診療分"
            年月.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度　：　" & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & gﾈﾝｹﾞﾂ.ToString("M月") & "（" & 診療月.Text & "）"

            ' 見出し
            見出し.Text = "給付別表Ｖ表　（" & If(gikbn1 = 0, "1", gikbn1) & "）"
            ' 区分名
            区分名.Text = Me.cm.区分名表示1(gikbn1)
            ' 都道府県
            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            ' Looks up the prefecture name with the condition text "TCD = 05" for prefecture 5,
            ' using the zero-padded code just written to TCD.
            TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
            ' 保険者
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            ' The insurer name lookup needs both codes, because the condition joins prefecture and
            ' insurer with And.
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text & " And HCD = " & HCD.Text, "")

            ' データをセットする
            Call Data_Set()

            ' Runs after the data is loaded and before the focus search, so the search below sees
            ' the final ReadOnly states.
            ReadOnlySet()

            ' フォーカス
            Dim obj As Object
            ' The search covers only the page's direct child controls and their children; text
            ' boxes nested deeper are not reached.
            Dim ob As Object
            For Each obj In Page.Controls
                For Each ob In obj.Controls
                    ' The type is compared by its full name, so only exact TextBox instances
                    ' match, not subclasses.
                    If ob.GetType.ToString = "System.Web.UI.WebControls.TextBox" Then
                        If ob.Visible = True And ob.ReadOnly = False Then
                            ob.Focus()
                            ' Exit For leaves only the inner loop, so each container's first
                            ' visible, editable TextBox gets a Focus call.
                            Exit For
                        End If
                    End If
                Next
            Next

        End If

    End Sub

    ''' <summary>
    ''' データセット
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Data_Set() As Boolean

        ' This overload owns its connection: it connects, reads and disconnects by itself.
        Dim dr As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim db1 As New OdbcDbIf
        Data_Set = False

        ' The SQL is built before the Try, from the page fields filled in Page_Load.
        strSQL = Sql_Select_Set()

        Try
            ' The "kokuho" string is passed to Connect to pick the database the row is read from.
            db1.Connect("kokuho")
            dr = db1.ExecuteSql2(strSQL, -1)

            ' Only the first row is read. With no row, the controls keep their markup values and
            ' the function still returns True.
            If dr.HasRows Then
                dr.Read()
                Gamen_Set(dr)
            End If

            Data_Set = True
        Catch ex As Exception
            ' The error is only shown, and the function returns False; Page_Load does not check
            ' the return value.
            JMsgBox("Data_Set", ex.Message)
        Finally
            ' Disconnect runs in Finally, so it runs even when Connect or the query fails.
            db1.Disconnect()
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

    End Function

    ''' <summary>
    ''' データセット
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Data_Set(ByVal db As OdbcDbIf) As Boolean

        ' This overload uses the caller's open connection and neither connects nor disconnects, so
        ' it can share a connection with Data_Update.
        Dim dr As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Data_Set = False
        ' Reflection gives the text "Data_Set" for the log entry.
        Dim methodName As String = System.Reflection.MethodBase.GetCurrentMethod().Name

        strSQL = Sql_Select_Set()

        Try
            dr = db.ExecuteSql2(strSQL, -1)

            If dr.HasRows Then
                dr.Read()
                Gamen_Set(dr)
            End If

            Data_Set = True
        Catch ex As Exception
            ' The log line records client address, browser name and version, user id, screen name,
            ' method, source and message.
            Dim userHostAddress = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim browserVersion = Request.Browser.Browser & Request.Browser.Version
            Call cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, userHostAddress, browserVersion, guserid, "別V画面32", methodName, ex.Source, ex.Message))
            ' After logging, the exception goes back to the caller, so this path never returns
            ' False.
            Throw ex
        Finally
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' データ更新
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Data_Update(ByVal db As OdbcDbIf) As Boolean

        ' The caller must already hold an open connection; nothing here opens or closes it.
        Dim strSQL As String = ""
        Data_Update = False
        Dim methodName As String = System.Reflection.MethodBase.GetCurrentMethod().Name
        Dim nowDate = DateTime.Now
        ' Builds the new check value: the 19-character "yyyy/MM/dd HH:mm:ss" text plus the
        ' unpadded millisecond count, e.g. 45 gives "…:ss45".
        gupdchk(0) = nowDate.ToString("yyyy/MM/dd HH:mm:ss") & nowDate.Millisecond
        ' Cutting to 20 characters keeps one digit after the seconds, the first digit of the
        ' unpadded count ("4" for 45, "7" for 7). gupdchk needs at least two elements.
        gupdchk(0) = gupdchk(0).Substring(0, 20)

        Try
            ' gupdchk(0) is set before the statement is built, so the statement can use the new
            ' value.
            strSQL = Sql_Update_Set_01()
            ' Zero affected rows is treated as a conflict with another user's change and raised as
            ' an error with that message.
            If db.ExecuteSql5(strSQL, -1) = 0 Then
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            End If

            ' Only after a successful update does the stored pair take the new stamp; Page_Load
            ' reads this session entry again on the next request.
            gupdchk(1) = gupdchk(0)
            Session("UpdChk") = gupdchk

            Data_Update = True
        Catch ex As Exception
            Dim userHostAddress = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim browserVersion = Request.Browser.Browser & Request.Browser.Version
            Call cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, userHostAddress, browserVersion, guserid, "別V画面32", methodName, ex.Source, ex.Message))
            ' Errors are logged and rethrown so the caller decides what follows; the session entry
            ' is left unchanged.
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 抽出SQL
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Sql_Select_Set() As String

        ' Returns one SELECT text for the single 別表V row matching the current session keys.
        Dim strSQL As String = ""

        strSQL = "select "

        '別表Ｖ
        strSQL = strSQL & " tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.区分 as tb1_区分"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.V_1 as tb1_V_1"
        strSQL = strSQL & ",tb1.V_3 as tb1_V_3"
        strSQL = strSQL & ",tb1.V_4 as tb1_V_4"
        strSQL = strSQL & ",tb1.V_5 as tb1_V_5"
        strSQL = strSQL & ",tb1.V_6 as tb1_V_6"
        strSQL = strSQL & ",tb1.V_12 as tb1_V_12"
        strSQL = strSQL & ",tb1.V_14 as tb1_V_14"
        strSQL = strSQL & ",tb1.V_15 as tb1_V_15"
        strSQL = strSQL & ",tb1.V_16 as tb1_V_16"
        strSQL = strSQL & ",tb1.V_17 as tb1_V_17"
        strSQL = strSQL & ",tb1.V_23 as tb1_V_23"
        strSQL = strSQL & ",tb1.V_25 as tb1_V_25"
        strSQL = strSQL & ",tb1.V_26 as tb1_V_26"
        strSQL = strSQL & ",tb1.V_27 as tb1_V_27"
        strSQL = strSQL & ",tb1.V_28 as tb1_V_28"
        strSQL = strSQL & ",tb1.V_34 as tb1_V_34"
        strSQL = strSQL & ",tb1.V_36 as tb1_V_36"
        strSQL = strSQL & ",tb1.V_37 as tb1_V_37"
        strSQL = strSQL & ",tb1.V_38 as tb1_V_38"
        strSQL = strSQL & ",tb1.V_39 as tb1_V_39"
        strSQL = strSQL & ",tb1.V_45 as tb1_V_45"
        strSQL = strSQL & ",tb1.V_47 as tb1_V_47"
        strSQL = strSQL & ",tb1.V_48 as tb1_V_48"
        strSQL = strSQL & ",tb1.V_49 as tb1_V_49"
        strSQL = strSQL & ",tb1.V_50 as tb1_V_50"
        strSQL = strSQL & ",tb1.V_56 as tb1_V_56"
        strSQL = strSQL & ",tb1.V_58 as tb1_V_58"
        strSQL = strSQL & ",tb1.V_59 as tb1_V_59"
        strSQL = strSQL & ",tb1.V_60 as tb1_V_60"
        strSQL = strSQL & ",tb1.V_61 as tb1_V_61"
        strSQL = strSQL & ",tb1.V_67 as tb1_V_67"
        strSQL = strSQL & ",tb1.V_69 as tb1_V_69"
        strSQL = strSQL & ",tb1.V_70 as tb1_V_70"
        strSQL = strSQL & ",tb1.V_71 as tb1_V_71"
        strSQL = strSQL & ",tb1.V_72 as tb1_V_72"
        strSQL = strSQL & ",tb1.V_51A as tb1_V_51A"
        strSQL = strSQL & ",tb1.V_52A as tb1_V_52A"
        strSQL = strSQL & ",tb1.V_53A as tb1_V_53A"
        strSQL = strSQL & ",tb1.V_54A as tb1_V_54A"
        strSQL = strSQL & ",tb1.V_55A as tb1_V_55A"
        strSQL = strSQL & ",tb1.V_89 as tb1_V_89"
        strSQL = strSQL & ",tb1.V_91 as tb1_V_91"
        strSQL = strSQL & ",tb1.V_92 as tb1_V_92"
        strSQL = strSQL & ",tb1.V_93 as tb1_V_93"
        strSQL = strSQL & ",tb1.V_94 as tb1_V_94"
        strSQL = strSQL & ",tb1.V_901 as tb1_V_901"
        strSQL = strSQL & ",tb1.V_902 as tb1_V_902"
        strSQL = strSQL & ",tb1.V_903 as tb1_V_903"
        strSQL = strSQL & ",tb1.V_300 as tb1_V_300"
        strSQL = strSQL & ",tb1.V_301 as tb1_V_301"
        strSQL = strSQL & ",tb1.V_302 as tb1_V_302"
        strSQL = strSQL & ",tb1.V_303 as tb1_V_303"
        strSQL = strSQL & ",tb1.V_305 as tb1_V_305"
        strSQL = strSQL & ",tb1.V_56A as tb1_V_56A"
        strSQL = strSQL & ",tb1.V_57A as tb1_V_57A"
        strSQL = strSQL & ",tb1.V_58A as tb1_V_58A"
        strSQL = strSQL & ",tb1.V_59A as tb1_V_59A"
        strSQL = strSQL & ",tb1.V_60A as tb1_V_60A"
        strSQL = strSQL & ",tb1.V_61A as tb1_V_61A"
        strSQL = strSQL & ",tb1.V_62A as tb1_V_62A"
        strSQL = strSQL & ",tb1.V_63A as tb1_V_63A"
        strSQL = strSQL & ",tb1.V_64A as tb1_V_64A"
        strSQL = strSQL & ",tb1.V_65A as tb1_V_65A"
        strSQL = strSQL & ",tb1.V_900 as tb1_V_900"
        strSQL = strSQL & ",tb1.V_91A as tb1_V_91A"
        strSQL = strSQL & ",tb1.V_92A as tb1_V_92A"
        strSQL = strSQL & ",tb1.V_93A as tb1_V_93A"
        strSQL = strSQL & ",tb1.V_94A as tb1_V_94A"
        strSQL = strSQL & ",tb1.V_96A as tb1_V_96A"
        strSQL = strSQL & ",tb1.V_121A as tb1_V_121A"
        strSQL = strSQL & ",tb1.V_122A as tb1_V_122A"
        strSQL = strSQL & ",tb1.V_123A as tb1_V_123A"
        strSQL = strSQL & ",tb1.V_124A as tb1_V_124A"
        strSQL = strSQL & ",tb1.V_125A as tb1_V_125A"
        strSQL = strSQL & ",tb1.V_126A as tb1_V_126A"
        strSQL = strSQL & ",tb1.V_127A as tb1_V_127A"
        strSQL = strSQL & ",tb1.V_128A as tb1_V_128A"
        strSQL = strSQL & ",tb1.V_129A as tb1_V_129A"
        strSQL = strSQL & ",tb1.V_130A as tb1_V_130A"
        ' UPDCHK is read with the row so the stored check value reaches the page together with the
        ' data.
        strSQL = strSQL & ",tb1.UPDCHK as tb1_UPDCHK"

        ' Only the one table is read; no joins.
        strSQL = strSQL & " from 別表V as tb1"


        '年月
        strSQL = strSQL & "  where  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " = tb1.TCD and  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " = tb1.HCD and   '" & gﾈﾝｹﾞﾂ & "' = tb1.TUKI  and   '" & gﾈﾝﾄﾞ & "' = tb1.NENDO  and  tb1.区分 =  " & gikbn1 & " And tb1.DIV = " & gdiv
        ' The statement ends with a semicolon before it is passed to ExecuteSql2.
        strSQL = strSQL & ";"

        Sql_Select_Set = strSQL

    End Function


End Class
End Namespace
