' Turns one month's CC_01 data into a PDF report and sends it straight back to the browser.
' Page_Load reads the parameter structure from session and copies it into the page fields. It then
' asks Sql_Select_Set for the query, runs it on the "kokuho" connection, binds the first result
' table to C_01帳票2.rdlc and writes the rendered bytes to the response. Sql_Select_Set reads those
' page fields, so it must only be called after Page_Load has filled them. Errors other than the
' thread abort are shown as a browser alert through JMsgBox, and the Finally block disconnects
' whether or not the query and render succeed.
Namespace KLTAN13
Public Class C_01帳票2
    Inherits System.Web.UI.Page

    Dim guserid As String
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    Dim gﾈﾝｹﾞﾂ As Date
    Dim gﾈﾝﾄﾞ As Date

    Dim gdiv As Integer
    Dim gmenu As String
    Dim gikbn1 As Integer
    Dim gikbn2 As Integer
    Dim gikbn3 As Integer
    Dim gskbn1 As String
    Dim gskbn2 As String
    Dim gskbn3 As String
    Dim gchkkey As String
    Dim gupdchk(8) As String
    ''' <summary>
    ''' Supplies the era-name text and the division-name text that Sql_Select_Set embeds in the
    ''' query.
    ''' </summary>
    Dim cm As New ClsCommon
    Dim pm As New ClsCommon.Param_Struct
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim strRptPath As String
        Dim odb As OdbcDbIf
        Dim ds As DataSet
        Dim rds As Microsoft.Reporting.WebForms.ReportDataSource
        Dim mySQL As String

        '******************************************************************************************************
        ' パラメータの取得      
        '******************************************************************************************************
        If Session("Param") Is Nothing Then
            ' Response.Redirect with only a URL ends the response by throwing
            ' ThreadAbortException, so nothing below runs when the session has no parameters.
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
        ' Concatenates the fiscal year (yyyy), the month (yyyyMM), the prefecture number (2
        ' digits), the insurer number (3 digits) and the division (2 digits). For example, year
        ' 2020, month 2020-06, prefecture 13, insurer 5 and division 1 give "20202020061300501".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        '******************************************************************************************************
        'データ作成
        '******************************************************************************************************

        'レポートファイルのパス取得
        strRptPath = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath + "/")

        'インスタンスの作成
        odb = New OdbcDbIf
        ' This DataSet is replaced by the one ExecuteSql3 returns, and only that set's first table
        ' is bound to the report.
        ds = New DataSet("DataSet1")
        rds = New Microsoft.Reporting.WebForms.ReportDataSource

        '=================================================================================
        '延長療養費申請書
        '=================================================================================
        'SQL文作成
        mySQL = Sql_Select_Set()
        Try
            'DB接続
            odb.Connect("kokuho")

            ds = odb.ExecuteSql3(mySQL, -1)

            ' Reset clears any earlier report definition and data sources, so the data source
            ' added below is the only one the report sees.
            ReportViewer1.Reset()
            ReportViewer1.LocalReport.ReportPath = strRptPath & "C_01帳票2.rdlc"
            ' The data source name has to match the dataset name the report definition refers to,
            ' or the report cannot find its rows.
            rds.Name = "DataSet1"
            rds.Value = ds.Tables(0)
            ReportViewer1.LocalReport.DataSources.Add(rds)

            'PDF出力してブラウザへ返す
            Dim baData As Byte() = ReportViewer1.LocalReport.Render("PDF", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Me.Response.ContentType = "Application/pdf"
            Me.Response.BinaryWrite(baData)
            ' Response.End throws ThreadAbortException, so the two cleanup lines below are not
            ' reached; the exception goes to the first Catch, and the Finally block still
            ' disconnects.
            Response.End()

            'メモリを開放する
            ds.Dispose()
            rds = Nothing

        Catch taex As Threading.ThreadAbortException
            '吸収
        Catch ex As Exception
            ' The alert script is written into the same response, after anything already written
            ' to it.
            JMsgBox("Page_Load", ex.Message)
        Finally
            '切断
            odb.Disconnect()
        End Try

    End Sub

    ''' <summary>
    ''' Builds a single SELECT that returns the CC_01 columns plus constant columns computed here in
    ''' VB, so every row carries the era texts, the calculation month and the division name.
    ''' </summary>
    Private Function Sql_Select_Set() As String

        Dim strSql As String = ""

        strSql = "select "
        strSql = strSql & " tb1.TUKI as tb1_TUKI"
        strSql = strSql & ",tb1.TCD as tb1_TCD"
        strSql = strSql & ",tb1.HCD as tb1_HCD"
        strSql = strSql & ",tb1.NENDO as tb1_NENDO"
        strSql = strSql & ",tb1.区分 as tb1_区分"
        strSql = strSql & ",tb1.CC_011 as tb1_CC_011"
        strSql = strSql & ",tb1.CC_012 as tb1_CC_012"
        strSql = strSql & ",tb1.CC_013 as tb1_CC_013"
        strSql = strSql & ",tb1.CC_014 as tb1_CC_014"
        strSql = strSql & ",tb1.CC_015 as tb1_CC_015"
        strSql = strSql & ",tb1.CC_016 as tb1_CC_016"
        strSql = strSql & ",tb1.CC_018 as tb1_CC_018"
        strSql = strSql & ",tb1.CC_020 as tb1_CC_020"
        strSql = strSql & ",tb1.CC_021 as tb1_CC_021"
        strSql = strSql & ",tb1.CC_022 as tb1_CC_022"
        strSql = strSql & ",tb1.CC_023 as tb1_CC_023"
        strSql = strSql & ",tb1.CC_024 as tb1_CC_024"
        strSql = strSql & ",tb1.CC_025 as tb1_CC_025"
        strSql = strSql & ",tb1.CC_026 as tb1_CC_026"
        strSql = strSql & ",tb1.CC_028 as tb1_CC_028"
        strSql = strSql & ",tb1.CC_030 as tb1_CC_030"
        strSql = strSql & ",tb1.CC_031 as tb1_CC_031"
        strSql = strSql & ",tb1.CC_032 as tb1_CC_032"
        strSql = strSql & ",tb1.CC_033 as tb1_CC_033"
        strSql = strSql & ",tb1.CC_034 as tb1_CC_034"
        strSql = strSql & ",tb1.CC_035 as tb1_CC_035"
        strSql = strSql & ",tb1.CC_036 as tb1_CC_036"
        strSql = strSql & ",tb1.CC_038 as tb1_CC_038"
        strSql = strSql & ",tb1.CC_040 as tb1_CC_040"
        strSql = strSql & ",tb1.CC_041 as tb1_CC_041"
        strSql = strSql & ",tb1.CC_042 as tb1_CC_042"
        strSql = strSql & ",tb1.CC_043 as tb1_CC_043"
        strSql = strSql & ",tb1.CC_044 as tb1_CC_044"
        strSql = strSql & ",tb1.CC_045 as tb1_CC_045"
        strSql = strSql & ",tb1.CC_046 as tb1_CC_046"
        strSql = strSql & ",tb1.CC_048 as tb1_CC_048"
        strSql = strSql & ",tb1.CC_050 as tb1_CC_050"
        strSql = strSql & ",tb1.CC_051 as tb1_CC_051"
        strSql = strSql & ",tb1.CC_052 as tb1_CC_052"
        strSql = strSql & ",tb1.CC_053 as tb1_CC_053"
        strSql = strSql & ",tb1.CC_054 as tb1_CC_054"
        strSql = strSql & ",tb1.CC_055 as tb1_CC_055"
        strSql = strSql & ",tb1.CC_056 as tb1_CC_056"
        strSql = strSql & ",tb1.CC_058 as tb1_CC_058"
        strSql = strSql & ",tb1.CC_060 as tb1_CC_060"
        strSql = strSql & ",tb1.CC_061 as tb1_CC_061"
        strSql = strSql & ",tb1.CC_062 as tb1_CC_062"
        strSql = strSql & ",tb1.CC_063 as tb1_CC_063"
        strSql = strSql & ",tb1.CC_064 as tb1_CC_064"
        strSql = strSql & ",tb1.CC_065 as tb1_CC_065"
        strSql = strSql & ",tb1.CC_066 as tb1_CC_066"
        strSql = strSql & ",tb1.CC_068 as tb1_CC_068"
        strSql = strSql & ",tb1.CC_070 as tb1_CC_070"
        strSql = strSql & ",tb1.CC_071 as tb1_CC_071"
        strSql = strSql & ",tb1.CC_072 as tb1_CC_072"
        strSql = strSql & ",tb1.CC_073 as tb1_CC_073"
        strSql = strSql & ",tb1.CC_074 as tb1_CC_074"
        strSql = strSql & ",tb1.CC_075 as tb1_CC_075"
        strSql = strSql & ",tb1.CC_076 as tb1_CC_076"
        strSql = strSql & ",tb1.CC_078 as tb1_CC_078"
        strSql = strSql & ",tb1.CC_080 as tb1_CC_080"
        strSql = strSql & ",tb1.CC_081 as tb1_CC_081"
        strSql = strSql & ",tb1.CC_082 as tb1_CC_082"
        strSql = strSql & ",tb1.CC_083 as tb1_CC_083"
        strSql = strSql & ",tb1.CC_084 as tb1_CC_084"
        strSql = strSql & ",tb1.CC_085 as tb1_CC_085"
        strSql = strSql & ",tb1.CC_086 as tb1_CC_086"
        strSql = strSql & ",tb1.CC_088 as tb1_CC_088"
        strSql = strSql & ",tb1.CC_090 as tb1_CC_090"
        strSql = strSql & ",tb1.CC_091 as tb1_CC_091"
        strSql = strSql & ",tb1.CC_092 as tb1_CC_092"
        strSql = strSql & ",tb1.CC_093 as tb1_CC_093"
        strSql = strSql & ",tb1.CC_094 as tb1_CC_094"
        strSql = strSql & ",tb1.CC_095 as tb1_CC_095"
        strSql = strSql & ",tb1.CC_096 as tb1_CC_096"
        strSql = strSql & ",tb1.CC_098 as tb1_CC_098"
        strSql = strSql & ",tb1.CC_101 as tb1_CC_101"
        strSql = strSql & ",tb1.CC_102 as tb1_CC_102"
        strSql = strSql & ",tb1.CC_103 as tb1_CC_103"
        strSql = strSql & ",tb1.CC_104 as tb1_CC_104"
        strSql = strSql & ",tb1.CC_105 as tb1_CC_105"
        strSql = strSql & ",tb1.CC_106 as tb1_CC_106"
        strSql = strSql & ",tb1.CC_108 as tb1_CC_108"
        strSql = strSql & ",tb1.DIV as tb1_DIV"
        strSql = strSql & ",tb1.CC_109 as tb1_CC_109"
        strSql = strSql & ",tb1.CC_099 as tb1_CC_099"
        strSql = strSql & ",tb1.CC_089 as tb1_CC_089"
        strSql = strSql & ",tb1.CC_069 as tb1_CC_069"
        strSql = strSql & ",tb1.CC_079 as tb1_CC_079"
        strSql = strSql & ",tb1.CC_059 as tb1_CC_059"
        strSql = strSql & ",tb1.CC_049 as tb1_CC_049"
        strSql = strSql & ",tb1.CC_039 as tb1_CC_039"
        strSql = strSql & ",tb1.CC_029 as tb1_CC_029"
        strSql = strSql & ",tb1.CC_019 as tb1_CC_019"
        ' Wareki is the era text for the fiscal year with spaces removed. Wareki1–5 and
        ' Wareki01–05 use GetWarekiR on dates one to five years later and earlier; for fiscal year
        ' 2020-04-01, Wareki3 comes from 2023-04-01 and Wareki02 from 2018-04-01.
        strSql = strSql & ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        strSql = strSql & ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        strSql = strSql & ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        strSql = strSql & ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        strSql = strSql & ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        strSql = strSql & ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"
        strSql = strSql & ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        strSql = strSql & ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        strSql = strSql & ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        strSql = strSql & ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        strSql = strSql & ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"
        strSql = strSql & ", hm1.TNM as hm1_TNM"
        strSql = strSql & ", hm1.HNM as hm1_HNM"
        strSql = strSql & ", tm1.TNM as tm1_TNM"
        ' Returns the insurer code as three-digit text, preferring oldhcd when it is above zero;
        ' for example, oldhcd 0 and hcd 7 give "007", and oldhcd 12 gives "012".
        strSql = strSql & ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        strSql = strSql & ", gm1.GENGO as gm1_GENGO"
        strSql = strSql & ", gm1.SDATE as gm1_SDATE"
        strSql = strSql & ", gm2.GENGO as gm2_GENGO"
        strSql = strSql & ", gm2.SDATE as gm2_SDATE"
        strSql = strSql & ", gm3.GENGO as gm3_GENGO"
        strSql = strSql & ", gm3.SDATE as gm3_SDATE"

        ' The string "2002/06/01" is converted to a Date for the comparison. Months before June
        ' 2002 go back two months and later months go back three, so 2002-05-01 and 2002-06-01
        ' both give 2002-03-01. The resulting Date is embedded as text in the current culture's
        ' format.
        strSql = strSql & ",'" & If(gﾈﾝｹﾞﾂ < "2002/06/01", DateAdd("m", -2, gﾈﾝｹﾞﾂ), DateAdd("m", -3, gﾈﾝｹﾞﾂ)) & "' as 計算"
        strSql = strSql & ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"

        ' And binds tighter than Or, so insurers 1–299, 0 or 999 go back three months and all
        ' others go back two; for example, insurer 350 with month 2021-08-01 gives 2021-06-01. IIf
        ' evaluates both branches and returns Object, which is converted to Date here.
        Dim stuki As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        strSql = strSql & ",'" & stuki & "' as stuki"

        strSql = strSql & " from CC_01 as tb1"
        strSql = strSql & " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        strSql = strSql & " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' Each GENGO alias picks the era rows whose SDATE–EDATE range contains a date: gm1 for the
        ' fiscal year, gm2 for the month and gm3 for stuki. The comparison is on yyyyMMdd text, so
        ' the table columns must hold that same 8-digit form. With no match the era columns come
        ' back null, and with several matches the rows are multiplied.
        strSql = strSql & " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        strSql = strSql & " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        strSql = strSql & " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"

        ' Limits the rows to one prefecture, one insurer, one month, the division in gikbn1 and
        ' DIV 1 through 4, and orders them by division and then DIV for the report.
        strSql = strSql & "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString()
        strSql = strSql & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString()
        ' gﾈﾝｹﾞﾂ is converted to a string implicitly, so TUKI must match the current culture's
        ' date text.
        strSql = strSql & "   and   tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'"
        strSql = strSql & "   and   tb1.区分 =  " & gikbn1.ToString()
        strSql = strSql & "  and   tb1.DIV between 1 and 4"

        strSql = strSql & " ORDER BY  tb1.区分 ASC,tb1.DIV ASC"

        strSql = strSql & ";"

        Return strSql

    End Function

    ''' <summary>
    ''' Writes an inline script that alerts two lines. JavaScriptStringEncode escapes quotes and
    ''' line breaks, so the messages cannot end the string literal.
    ''' </summary>
    Private Sub JMsgBox(pMsg1 As String, pMsg2 As String)

        Dim retStr As String

        retStr = "<script language=javascript>"
        retStr = retStr & "alert('" & System.Web.HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & System.Web.HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        retStr = retStr & "</" & "script>"

        Response.Write(retStr)

    End Sub

End Class
End Namespace
