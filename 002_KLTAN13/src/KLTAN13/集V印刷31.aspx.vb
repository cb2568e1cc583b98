Imports Microsoft.Reporting.WebForms

Namespace KLTAN13
''' <summary>
''' Page that, on load, reads the login parameters from Session, queries 別表集V with its master
''' tables, renders 集V印刷31.rdlc to PDF and writes the PDF bytes as the whole response.
''' </summary>
Public Class 集V印刷31
    Inherits System.Web.UI.Page

    Dim guserid As String               'ログインユーザーID
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer          '都道府県CD
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer           '保険者CD
    Dim gﾈﾝｹﾞﾂ As Date                    '診療年月
    Dim gﾈﾝﾄﾞ As Date                     '年度
    Dim gdiv As Integer                   '拡張区分 1:社保2:国保
    Dim gmenu As String                 '親メニュー
    Dim gikbn1 As Integer
    Dim gikbn2 As Integer
    Dim gikbn3 As Integer
    Dim gskbn1 As String
    Dim gskbn2 As String
    Dim gskbn3 As String
    Dim g年月1 As Date
    Dim g年月2 As Date
    Dim g種別 As String

    Dim gchkkey As String   'キー
    ''' <summary>
    ''' Sized for indices 0 to 8; it is only declared in this class.
    ''' </summary>
    Dim gupdchk(8) As String
    Dim cm As New ClsCommon
    ''' <summary>
    ''' Starts as an empty structure and is replaced on every load by the Session("Param") object.
    ''' </summary>
    Dim pm As New ClsCommon.Param_Struct

    '*********************************************************
    '処理名：ページロード
    '関数名：Page_Load
    '返送値：なし
    '引数　：なし
    '*********************************************************
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' A missing Session("Param") means the login session is gone, so no parameters are
        ' available to build the report.
        If Session("Param") Is Nothing Then
            ' Response.Redirect with only a URL ends the response, so the rest of Page_Load does
            ' not run after the redirect.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = Session("Param")
        End If

        'ﾛｸﾞｲﾝ情報取得
        guserid = pm.guserid
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = CInt(pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)      '都道府県CD
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = CInt(pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)            '保険者CD
        gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ                     '診療年月
        gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ                        '年度
        gdiv = CInt(pm.gdiv)                     '拡張区分 1:社保2:国保
        gmenu = pm.gmenu                        '親メニュー
        gikbn1 = CInt(pm.gikbn1)
        gikbn2 = CInt(pm.gikbn2)
        gikbn3 = CInt(pm.gikbn3)
        gskbn1 = pm.gskbn1
        gskbn2 = pm.gskbn2
        gskbn3 = pm.gskbn3
        ' These conversions run before the Try block, so a value CDate cannot convert raises an
        ' exception that JMsgBox does not report.
        g年月1 = CDate(pm.g年月1)
        g年月2 = CDate(pm.g年月2)
        g種別 = pm.g種別

        ' Concatenates fixed-width parts, e.g. fiscal year 2023, month 2023-04, prefecture 13,
        ' insurer 5, gdiv 2 give "2023" & "202304" & "13" & "005" & "02" = "20232023041300502".
        gchkkey = _
        gﾈﾝﾄﾞ.ToString("yyyy") & _
        gﾈﾝｹﾞﾂ.ToString("yyyyMM") & _
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & _
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & _
        gdiv.ToString("d2")

        ' Resolves the application root to a physical folder; the RDLC file is loaded from that
        ' folder by file name.
        Dim str_path As String = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath & "/")

        'DataBaseに接続
        Dim odbcDB As New OdbcDbIf

        '問い合わせ結果格納
        Dim ds As New DataSet("DataSet1")
        ' Its Name must match the dataset name the RDLC expects, set below as "DataSet1".
        Dim datasource As New ReportDataSource()

        Dim sql As String

        'クエリを作成する
        sql = Sql_Select_Set()
        Try
            odbcDB.Connect("kokuho")
            ' Only the first table of the result set is bound to the report.
            ds = odbcDB.ExecuteSql3(sql, -1)

            ' Reset clears any earlier report definition and data sources, so only the data source
            ' added below is attached.
            ReportViewer1.Reset()
            ReportViewer1.LocalReport.ReportPath = str_path & "集V印刷31.rdlc"

            datasource.Name = "DataSet1"
            datasource.Value = ds.Tables(0)

            ReportViewer1.LocalReport.DataSources.Add(datasource)

            ' Renders the local report server-side to PDF with default device info and no stream
            ' callbacks.
            Dim bytes As Byte() = ReportViewer1.LocalReport.Render("PDF", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(bytes)

            ' Response.End stops page processing by raising ThreadAbortException, which the first
            ' Catch absorbs without showing a message; Finally still runs.
            Response.End()


            '後処理
            ds.Dispose()
            datasource = Nothing

        Catch ex1 As System.Threading.ThreadAbortException
            'Response.End()の補足Catch
        Catch ex As Exception
            ' Any other failure in connect, query or render is shown to the browser as a script
            ' alert instead of the PDF.
            JMsgBox("Page_Load", ex.Message)
        Finally
            ' Runs on success, on the Response.End abort and on errors, so the ODBC connection is
            ' closed in each case.
            odbcDB.Disconnect()
        End Try

    End Sub

    '*********************************************************
    '処理名：帳票作成用クエリ
    '関数名：Sql_Select_Set
    '返送値：SQL文字列
    '引数　：なし
    '*********************************************************
    Private Function Sql_Select_Set() As String

        Dim sql As String
        sql = ""

        sql = "select "

        ' Each column is aliased with a tb1_ prefix; the report fields bind to these aliased
        ' names, so renaming one needs a matching change in the RDLC.
        sql += " tb1.TUKI as tb1_TUKI"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.区分 as tb1_区分"

        sql += ",tb1.V_97A as tb1_V_97A"
        sql += ",tb1.V_98A as tb1_V_98A"
        sql += ",tb1.V_1 as tb1_V_1"
        sql += ",tb1.V_3 as tb1_V_3"
        sql += ",tb1.V_4 as tb1_V_4"
        sql += ",tb1.V_5 as tb1_V_5"
        sql += ",tb1.V_111 as tb1_V_111"
        sql += ",tb1.V_6 as tb1_V_6"

        sql += ",tb1.V_12 as tb1_V_12"
        sql += ",tb1.V_14 as tb1_V_14"
        sql += ",tb1.V_15 as tb1_V_15"
        sql += ",tb1.V_16 as tb1_V_16"
        sql += ",tb1.V_113 as tb1_V_113"
        sql += ",tb1.V_17 as tb1_V_17"

        sql += ",tb1.V_23 as tb1_V_23"
        sql += ",tb1.V_25 as tb1_V_25"
        sql += ",tb1.V_26 as tb1_V_26"
        sql += ",tb1.V_27 as tb1_V_27"
        sql += ",tb1.V_115 as tb1_V_115"
        sql += ",tb1.V_28 as tb1_V_28"

        sql += ",tb1.V_34 as tb1_V_34"
        sql += ",tb1.V_36 as tb1_V_36"
        sql += ",tb1.V_37 as tb1_V_37"
        sql += ",tb1.V_38 as tb1_V_38"
        sql += ",tb1.V_117 as tb1_V_117"
        sql += ",tb1.V_39 as tb1_V_39"

        sql += ",tb1.V_45 as tb1_V_45"
        sql += ",tb1.V_47 as tb1_V_47"
        sql += ",tb1.V_48 as tb1_V_48"
        sql += ",tb1.V_49 as tb1_V_49"
        sql += ",tb1.V_119 as tb1_V_119"
        sql += ",tb1.V_50 as tb1_V_50"

        sql += ",tb1.V_56 as tb1_V_56"
        sql += ",tb1.V_58 as tb1_V_58"
        sql += ",tb1.V_59 as tb1_V_59"
        sql += ",tb1.V_60 as tb1_V_60"
        sql += ",tb1.V_121 as tb1_V_121"
        sql += ",tb1.V_61 as tb1_V_61"

        sql += ",tb1.V_67 as tb1_V_67"
        sql += ",tb1.V_69 as tb1_V_69"
        sql += ",tb1.V_70 as tb1_V_70"
        sql += ",tb1.V_71 as tb1_V_71"
        sql += ",tb1.V_123 as tb1_V_123"
        sql += ",tb1.V_72 as tb1_V_72"

        sql += ",tb1.V_51A as tb1_V_51A"
        sql += ",tb1.V_52A as tb1_V_52A"
        sql += ",tb1.V_53A as tb1_V_53A"
        sql += ",tb1.V_54A as tb1_V_54A"
        sql += ",tb1.V_55A as tb1_V_55A"

        sql += ",tb1.V_89 as tb1_V_89"
        sql += ",tb1.V_91 as tb1_V_91"
        sql += ",tb1.V_92 as tb1_V_92"
        sql += ",tb1.V_93 as tb1_V_93"
        sql += ",tb1.V_127 as tb1_V_127"
        sql += ",tb1.V_94 as tb1_V_94"

        sql += ",tb1.V_300 as tb1_V_300"
        sql += ",tb1.V_301 as tb1_V_301"
        sql += ",tb1.V_302 as tb1_V_302"
        sql += ",tb1.V_303 as tb1_V_303"
        sql += ",tb1.V_304 as tb1_V_304"
        sql += ",tb1.V_305 as tb1_V_305"

        sql += ",tb1.V_91A as tb1_V_91A"
        sql += ",tb1.V_92A as tb1_V_92A"
        sql += ",tb1.V_93A as tb1_V_93A"
        sql += ",tb1.V_94A as tb1_V_94A"
        sql += ",tb1.V_95A as tb1_V_95A"
        sql += ",tb1.V_96A as tb1_V_96A"

        sql += ",tb1.V_56A as tb1_V_56A"
        sql += ",tb1.V_57A as tb1_V_57A"
        sql += ",tb1.V_58A as tb1_V_58A"
        sql += ",tb1.V_59A as tb1_V_59A"
        sql += ",tb1.V_60A as tb1_V_60A"
        sql += ",tb1.V_61A as tb1_V_61A"
        sql += ",tb1.V_62A as tb1_V_62A"
        sql += ",tb1.V_63A as tb1_V_63A"
        sql += ",tb1.V_64A as tb1_V_64A"
        sql += ",tb1.V_118A as tb1_V_118A"
        sql += ",tb1.V_65A as tb1_V_65A"

        sql += ",tb1.V_121A as tb1_V_121A"
        sql += ",tb1.V_122A as tb1_V_122A"
        sql += ",tb1.V_123A as tb1_V_123A"
        sql += ",tb1.V_124A as tb1_V_124A"
        sql += ",tb1.V_125A as tb1_V_125A"
        sql += ",tb1.V_130A as tb1_V_130A"

        sql += ",tb1.V_129A as tb1_V_129A"
        sql += ",tb1.V_128A as tb1_V_128A"
        sql += ",tb1.V_127A as tb1_V_127A"
        sql += ",tb1.V_126A as tb1_V_126A"

        ' Literal columns repeat the same value on every row so the report can print headers from
        ' any row; spaces are stripped from the era text.
        sql += ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        ' Single quotes are doubled so a quote inside 種別 stays part of the SQL string literal.
        sql += ",'" & Replace(g種別, "'", "''") & "' as 種別"
        ' Label is the era year from GetWarekiR plus 年 and the month without padding, e.g. April
        ' gives "4月".
        sql += ",'" & cm.GetWarekiR(g年月1).Replace(" ", "") & "年" & g年月1.ToString("M月") & "' as 年月1"
        sql += ",'" & cm.GetWarekiR(g年月2).Replace(" ", "") & "年" & g年月2.ToString("M月") & "' as 年月2"

        Dim wtuki1 As Date
        Dim wtuki2 As Date
        ' One month before each period, e.g. g年月1 of 2023-04-01 gives 2023-03-01 for the 年月11
        ' label.
        wtuki1 = DateAdd("M", -1, g年月1)
        wtuki2 = DateAdd("M", -1, g年月2)
        sql += ",'" & cm.GetWarekiR(wtuki1).Replace(" ", "") & "年" & wtuki1.ToString("M月") & "' as 年月11"
        sql += ",'" & cm.GetWarekiR(wtuki2).Replace(" ", "") & "年" & wtuki2.ToString("M月") & "' as 年月21"

        sql += ", hm1.TNM as hm1_TNM"
        sql += ", hm1.HNM as hm1_HNM"
        sql += ", tm1.TNM as tm1_TNM"
        ' Shows the old insurer number when oldhcd is positive, otherwise hcd, always zero-padded
        ' to three digits, e.g. 5 becomes "005".
        sql += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"

        ' gm1, gm2 and gm3 are the era rows containing the fiscal year date, the treatment month
        ' and the confirmed month respectively.
        sql += ", gm1.GENGO as gm1_GENGO"
        sql += ", gm1.SDATE as gm1_SDATE"
        sql += ", gm2.GENGO as gm2_GENGO"
        sql += ", gm2.SDATE as gm2_SDATE"
        sql += ", gm3.GENGO as gm3_GENGO"
        sql += ", gm3.SDATE as gm3_SDATE"

        sql += ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"

        '確定月
        Dim wstuki As Date
        ' And binds tighter than Or, so insurer numbers 1 to 299, 0 or 999 go back three months
        ' and all others two, e.g. month 2023-06 gives 2023-03 for insurer 150 but 2023-04 for
        ' insurer 300.
        wstuki = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' The date is written with the default Date.ToString format of the current culture, unlike
        ' the yyyyMMdd strings used in the GENGO joins.
        sql += ",'" & wstuki & "' as stuki"

        ' Left joins keep every 別表集V row even when no master or era row matches; the joined
        ' columns are then null.
        sql += " from 別表集V as tb1"
        sql += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        sql += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        ' An era row matches when the date, formatted yyyyMMdd, falls between SDATE and EDATE,
        ' which relies on those columns comparing as same-format strings.
        sql += " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        sql += " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        sql += " left join GENGO as gm3 on gm3.SDATE <= '" & wstuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & wstuki.ToString("yyyyMMdd") & "'"

        ' Restricts rows to the session's prefecture, insurer and first category; the numeric
        ' values are concatenated directly into the SQL.
        sql += "  where" & _
        " tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "  " & _
        " and  " & _
        " tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "  " & _
        " and  " & _
        " tb1.区分 =  " & gikbn1.ToString

        sql += " ORDER BY tb1.hcd "

        sql += ";"

        Return sql
    End Function

    ''' <summary>
    ''' Writes an alert script into the response; JavaScriptStringEncode escapes quotes and line
    ''' breaks in each message, and the literal \n puts the two messages on separate lines of the
    ''' alert.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim script As String = "<script language=javascript>"
        script += "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        script += "<" & "/script>"
        Response.Write(script)
    End Sub

End Class
End Namespace
