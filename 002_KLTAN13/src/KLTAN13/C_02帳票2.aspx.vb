' Two pages that turn the session's parameters into one SQL query, run it, and send the result
' back as a PDF report. Each Page_Load first copies the session's ClsCommon.Param_Struct into
' per-request fields. Sql_Select_Set then reads those fields to build the SQL text, so it must run
' after the copy. Page_Load runs the query on the "kokuho" connection through OdbcDbIf and binds
' the first result table to a local RDLC report as "DataSet1". It renders the report to PDF and
' writes the bytes as the response, while JMsgBox turns any other failure into a browser alert.
Imports Microsoft.Reporting.WebForms
Imports System.Data
Imports System.Data.SqlClient

Namespace KLTAN13
''' <summary>
''' Renders C_02帳票2.rdlc from the CC_01 rows whose DIV is from 5 to 8 for the current prefecture,
''' insurer, month and 区分.
''' </summary>
Public Class C_02帳票2
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Per-request copies of the session parameters, filled by Page_Load before Sql_Select_Set
    ''' reads them; nothing carries over between requests.
    ''' </summary>
    Dim guserid As String

    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer  '客体コード
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer  '個別保険者
    Dim gﾈﾝｹﾞﾂ As Date  '処理年月
    Dim gﾈﾝﾄﾞ As Date  '年度
    Dim gdiv As Integer   'DIV
    Dim gmenu As String
    Dim gikbn1 As Integer  '集約区分
    Dim gikbn2 As Integer  '入外区分
    Dim gikbn3 As Integer  '医険区分
    Dim gskbn1 As String  '出力形式
    Dim gskbn2 As String  '診療報酬改定年度
    Dim gskbn3 As String  '正誤区分
    Dim gchkkey As String   'DB更新キー


    Dim gupdchk(8) As String   '更新可チェック用


    ''' <summary>
    ''' Supplies the era-name strings and the 区分名 text that Sql_Select_Set places into the query as
    ''' literal columns.
    ''' </summary>
    Dim cm As New ClsCommon
    Dim pm As New ClsCommon.Param_Struct  '共通パラメータ　2021/3/31

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        '2021/3/31　未処理
        If Session("Param") Is Nothing Then
            ' Response.Redirect with one argument also ends the request, so without a session
            ' nothing below runs.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = CType(Session("Param"), ClsCommon.Param_Struct)    '共通パラメータ　2021/3/31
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

        ' The key is a 4-digit year, a 6-digit year-month, then zero-padded codes; for example,
        ' TCD 13, HCD 5 and DIV 2 add "13", "005" and "02". A code wider than its pad is kept in
        ' full, so the key length then grows.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") + gﾈﾝｹﾞﾂ.ToString("yyyyMM") + gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") + gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") + gdiv.ToString("d2")

        'レポートの表示==============================================================================
        Dim Nksofu As String   'パス名称　2021/3/30
        ' The path to the application root ends in a separator, so the report file name can simply
        ' be appended to it.
        Nksofu = HttpContext.Current.Server.MapPath(Request.ApplicationPath + "/")   '2021/3/30

        Dim cn As New OdbcDbIf '2021/3/31
        Dim ds As New DataSet("DataSet1")
        Dim prj_Table As New ReportDataSource

        Dim sql As String
        ' The SQL text depends on every field set above, so it has to be built after the session
        ' copy.
        sql = Sql_Select_Set()
        Try
            cn.Connect("kokuho") '2021/3/31
            ds = cn.ExecuteSql3(sql, -1) '2021/3/31

            ' Reset clears any earlier report definition and data sources, so the source added
            ' below is the only one the report sees.
            ReportViewer1.Reset()
            ReportViewer1.LocalReport.ReportPath = Nksofu + "C_02帳票2.rdlc"
            ' This name has to match the dataset name that the RDLC file's fields refer to, or
            ' rendering fails.
            prj_Table.Name = "DataSet1"
            ' Only the first result table is used; a query with no matching rows still renders,
            ' just without detail rows.
            prj_Table.Value = ds.Tables(0)

            ReportViewer1.LocalReport.DataSources.Add(prj_Table)

            '===	PDF作成	===	( End )
            '===	Response	===	( Start )
            Dim bytes As Byte() = ReportViewer1.LocalReport.Render("PDF")
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(bytes)
            ' Response.End stops the request by raising ThreadAbortException, which the first
            ' Catch takes, so a successful render never reaches JMsgBox.
            Response.End()

            '2021/3/31
            ds.Dispose()
            prj_Table = Nothing

        Catch ex As System.Threading.ThreadAbortException
            'なにもしない？
        Catch ex As Exception
            ' Any other failure, such as a connection error, a SQL error or a missing report file,
            ' is written into the page as a script alert.
            JMsgBox("Page_Load", ex.Message)
        Finally
            ' Runs on every path, including the abort raised by Response.End.
            cn.Disconnect()
        End Try

    End Sub
    ''' <summary>
    ''' Builds the CC_01 query: the table's columns aliased with a tb1_ prefix, joined names from
    ''' the insurer and prefecture masters, three GENGO lookups, and computed values embedded as
    ''' quoted literals. The report reads its fields by these alias names, so renaming an alias
    ''' breaks the matching report field.
    ''' </summary>
    Private Function Sql_Select_Set() As String

        Dim strSQL As String

        strSQL = ""
        strSQL = "select "


        strSQL = strSQL & " tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.区分 as tb1_区分"
        strSQL = strSQL & ",tb1.CC_011 as tb1_CC_011"
        strSQL = strSQL & ",tb1.CC_012 as tb1_CC_012"
        strSQL = strSQL & ",tb1.CC_013 as tb1_CC_013"
        strSQL = strSQL & ",tb1.CC_014 as tb1_CC_014"
        strSQL = strSQL & ",tb1.CC_015 as tb1_CC_015"
        strSQL = strSQL & ",tb1.CC_016 as tb1_CC_016"
        strSQL = strSQL & ",tb1.CC_018 as tb1_CC_018"
        strSQL = strSQL & ",tb1.CC_020 as tb1_CC_020"
        strSQL = strSQL & ",tb1.CC_021 as tb1_CC_021"
        strSQL = strSQL & ",tb1.CC_022 as tb1_CC_022"
        strSQL = strSQL & ",tb1.CC_023 as tb1_CC_023"
        strSQL = strSQL & ",tb1.CC_024 as tb1_CC_024"
        strSQL = strSQL & ",tb1.CC_025 as tb1_CC_025"
        strSQL = strSQL & ",tb1.CC_026 as tb1_CC_026"
        strSQL = strSQL & ",tb1.CC_028 as tb1_CC_028"
        strSQL = strSQL & ",tb1.CC_030 as tb1_CC_030"
        strSQL = strSQL & ",tb1.CC_031 as tb1_CC_031"
        strSQL = strSQL & ",tb1.CC_032 as tb1_CC_032"
        strSQL = strSQL & ",tb1.CC_033 as tb1_CC_033"
        strSQL = strSQL & ",tb1.CC_034 as tb1_CC_034"
        strSQL = strSQL & ",tb1.CC_035 as tb1_CC_035"
        strSQL = strSQL & ",tb1.CC_036 as tb1_CC_036"
        strSQL = strSQL & ",tb1.CC_038 as tb1_CC_038"
        strSQL = strSQL & ",tb1.CC_040 as tb1_CC_040"
        strSQL = strSQL & ",tb1.CC_041 as tb1_CC_041"
        strSQL = strSQL & ",tb1.CC_042 as tb1_CC_042"
        strSQL = strSQL & ",tb1.CC_043 as tb1_CC_043"
        strSQL = strSQL & ",tb1.CC_044 as tb1_CC_044"
        strSQL = strSQL & ",tb1.CC_045 as tb1_CC_045"
        strSQL = strSQL & ",tb1.CC_046 as tb1_CC_046"
        strSQL = strSQL & ",tb1.CC_048 as tb1_CC_048"
        strSQL = strSQL & ",tb1.CC_050 as tb1_CC_050"
        strSQL = strSQL & ",tb1.CC_051 as tb1_CC_051"
        strSQL = strSQL & ",tb1.CC_052 as tb1_CC_052"
        strSQL = strSQL & ",tb1.CC_053 as tb1_CC_053"
        strSQL = strSQL & ",tb1.CC_054 as tb1_CC_054"
        strSQL = strSQL & ",tb1.CC_055 as tb1_CC_055"
        strSQL = strSQL & ",tb1.CC_056 as tb1_CC_056"
        strSQL = strSQL & ",tb1.CC_058 as tb1_CC_058"
        strSQL = strSQL & ",tb1.CC_060 as tb1_CC_060"
        strSQL = strSQL & ",tb1.CC_061 as tb1_CC_061"
        strSQL = strSQL & ",tb1.CC_062 as tb1_CC_062"
        strSQL = strSQL & ",tb1.CC_063 as tb1_CC_063"
        strSQL = strSQL & ",tb1.CC_064 as tb1_CC_064"
        strSQL = strSQL & ",tb1.CC_065 as tb1_CC_065"
        strSQL = strSQL & ",tb1.CC_066 as tb1_CC_066"
        strSQL = strSQL & ",tb1.CC_068 as tb1_CC_068"
        strSQL = strSQL & ",tb1.CC_070 as tb1_CC_070"
        strSQL = strSQL & ",tb1.CC_071 as tb1_CC_071"
        strSQL = strSQL & ",tb1.CC_072 as tb1_CC_072"
        strSQL = strSQL & ",tb1.CC_073 as tb1_CC_073"
        strSQL = strSQL & ",tb1.CC_074 as tb1_CC_074"
        strSQL = strSQL & ",tb1.CC_075 as tb1_CC_075"
        strSQL = strSQL & ",tb1.CC_076 as tb1_CC_076"
        strSQL = strSQL & ",tb1.CC_078 as tb1_CC_078"
        strSQL = strSQL & ",tb1.CC_080 as tb1_CC_080"
        strSQL = strSQL & ",tb1.CC_081 as tb1_CC_081"
        strSQL = strSQL & ",tb1.CC_082 as tb1_CC_082"
        strSQL = strSQL & ",tb1.CC_083 as tb1_CC_083"
        strSQL = strSQL & ",tb1.CC_084 as tb1_CC_084"
        strSQL = strSQL & ",tb1.CC_085 as tb1_CC_085"
        strSQL = strSQL & ",tb1.CC_086 as tb1_CC_086"
        strSQL = strSQL & ",tb1.CC_088 as tb1_CC_088"
        strSQL = strSQL & ",tb1.CC_090 as tb1_CC_090"
        strSQL = strSQL & ",tb1.CC_091 as tb1_CC_091"
        strSQL = strSQL & ",tb1.CC_092 as tb1_CC_092"
        strSQL = strSQL & ",tb1.CC_093 as tb1_CC_093"
        strSQL = strSQL & ",tb1.CC_094 as tb1_CC_094"
        strSQL = strSQL & ",tb1.CC_095 as tb1_CC_095"
        strSQL = strSQL & ",tb1.CC_096 as tb1_CC_096"
        strSQL = strSQL & ",tb1.CC_098 as tb1_CC_098"
        strSQL = strSQL & ",tb1.CC_101 as tb1_CC_101"
        strSQL = strSQL & ",tb1.CC_102 as tb1_CC_102"
        strSQL = strSQL & ",tb1.CC_103 as tb1_CC_103"
        strSQL = strSQL & ",tb1.CC_104 as tb1_CC_104"
        strSQL = strSQL & ",tb1.CC_105 as tb1_CC_105"
        strSQL = strSQL & ",tb1.CC_106 as tb1_CC_106"
        strSQL = strSQL & ",tb1.CC_108 as tb1_CC_108"
        strSQL = strSQL & ",tb1.DIV as tb1_DIV"
        strSQL = strSQL & ",tb1.CC_019 as tb1_CC_019" 'add 2017/02/13
        strSQL = strSQL & ",tb1.CC_029 as tb1_CC_029" 'add 2017/02/13
        strSQL = strSQL & ",tb1.CC_039 as tb1_CC_039" 'add 2017/02/13
        strSQL = strSQL & ",tb1.CC_049 as tb1_CC_049" 'add 2017/02/13
        strSQL = strSQL & ",tb1.CC_059 as tb1_CC_059" 'add 2017/02/13 
        strSQL = strSQL & ",tb1.CC_069 as tb1_CC_069" 'add 2017/02/13
        strSQL = strSQL & ",tb1.CC_079 as tb1_CC_079" 'add 2017/02/13 
        strSQL = strSQL & ",tb1.CC_089 as tb1_CC_089" 'add 2017/02/13
        strSQL = strSQL & ",tb1.CC_099 as tb1_CC_099" 'add 2017/02/13
        strSQL = strSQL & ",tb1.CC_109 as tb1_CC_109" 'add 2017/02/13

        ' Era text for gﾈﾝﾄﾞ with every space removed; the lines below use GetWarekiR on gﾈﾝﾄﾞ
        ' shifted by +1 to +5 and −1 to −5 years through DateAdd("yyyy").
        strSQL = strSQL & ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        strSQL = strSQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"
        strSQL = strSQL & ", hm1.TNM as hm1_TNM"
        strSQL = strSQL & ", hm1.HNM as hm1_HNM"
        strSQL = strSQL & ", tm1.TNM as tm1_TNM"
        ' Uses the old insurer code when it is positive and otherwise the current one, formatted
        ' to three digits. For example, a code of 7 becomes "007". A zero or NULL oldhcd fails the
        ' > 0 test, so the current code is used.
        strSQL = strSQL & ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"

        strSQL = strSQL & ", gm1.GENGO as gm1_GENGO"
        strSQL = strSQL & ", gm1.SDATE as gm1_SDATE"
        strSQL = strSQL & ", gm2.GENGO as gm2_GENGO"
        strSQL = strSQL & ", gm2.SDATE as gm2_SDATE"
        strSQL = strSQL & ", gm3.GENGO as gm3_GENGO"
        strSQL = strSQL & ", gm3.SDATE as gm3_SDATE"

        ' Months before the cutoff date in the code step back 2 months, later ones step back 3.
        ' The resulting Date is written with VB's default date-to-string conversion, so its text
        ' follows the server culture.
        strSQL = strSQL & ",'" & If(gﾈﾝｹﾞﾂ < CDate("2002/06/01"), DateAdd("m", -2, gﾈﾝｹﾞﾂ), DateAdd("m", -3, gﾈﾝｹﾞﾂ)) & "' as 計算"
        strSQL = strSQL & ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"
        Dim sstuki As Date
        ' In VB, And binds tighter than Or, so this reads as (1 to 299) or 0 or 999 → three months
        ' back, anything else → two. For example, HCD 150 or 999 gives gﾈﾝｹﾞﾂ minus 3 months,
        ' while HCD 300 or 888 gives minus 2. The same sstuki feeds both the stuki column and the
        ' gm3 join.
        sstuki = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        strSQL = strSQL & ",'" & sstuki & "' as stuki"

        strSQL = strSQL & " from CC_01 as tb1"
        strSQL = strSQL & " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        strSQL = strSQL & " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' Picks the GENGO row whose SDATE to EDATE range holds the date. It is compared as
        ' yyyyMMdd text, where string order equals date order. With no match, the left join leaves
        ' the gm1 columns NULL.
        strSQL = strSQL & " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        strSQL = strSQL & " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        strSQL = strSQL & " left join GENGO as gm3 on gm3.SDATE <= '" & sstuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & sstuki.ToString("yyyyMMdd") & "'"
        ' Narrows to the session's prefecture, insurer, month and 区分. The month is compared
        ' against the default string form of gﾈﾝｹﾞﾂ. DIV is limited to the fixed range 5 to 8 and
        ' not to gdiv.
        strSQL = strSQL & "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & "   and   tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'   and   tb1.区分 =  " & gikbn1.ToString() & "  and   tb1.DIV between 5 and 8"
        ' Sorting by 区分 and then DIV hands the report its rows in DIV order 5, 6, 7, 8.
        strSQL = strSQL & " ORDER BY  tb1.区分 ASC,tb1.DIV ASC"
        strSQL = strSQL & ";"

        Return strSQL

    End Function
    ''' <summary>
    ''' JavaScriptStringEncode escapes quotes and backslashes, so a message cannot close the alert's
    ''' string. The "\n" is a literal backslash-n in VB, which JavaScript reads as a line break
    ''' between the two parts.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)

        Dim hstr As String

        hstr = "<script language=javascript>"
        hstr = hstr & "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        hstr = hstr & "</script>"

        Response.Write(hstr)

    End Sub


End Class


'=================================================================================================================

Public Class ERR印2
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' ReportViewer1 is the viewer that Page_Load fills and renders to PDF.
    ''' </summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents ScriptManager1 As Global.System.Web.UI.ScriptManager
    Protected WithEvents ReportViewer1 As Global.Microsoft.Reporting.WebForms.ReportViewer
    Protected WithEvents ObjectDataSource1 As Global.System.Web.UI.WebControls.ObjectDataSource

    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer  '客体コード
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer  '個別保険者
    Dim gﾈﾝｹﾞﾂ As Date  '処理年月
    Dim gﾈﾝﾄﾞ As Date  '年度
    Dim gdiv As Integer   'DIV
    Dim gikbn1 As Integer  '集約区分
    Dim gikbn2 As Integer  '入外区分
    Dim gikbn3 As Integer  '医険区分
    Dim gskbn1 As String  '出力形式
    Dim gskbn2 As String  '診療報酬改定年度
    Dim gskbn3 As String  '正誤区分
    Dim gchkkey As String   'DB更新キー

    Dim gupdchk(8) As String   '更新可チェック用

    Dim cm As New ClsCommon
    Dim pm As New ClsCommon.Param_Struct  '共通パラメータ　2021/3/31

    ''' <summary>
    ''' Same flow as the other page's load, but it renders GNERR印2.rdlc from the ERR rows that
    ''' Sql_Select_Set selects.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        '2021/3/31　未処理
        If Session("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = CType(Session("Param"), ClsCommon.Param_Struct)    '共通パラメータ　2021/3/31
        End If
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ
        gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ
        gdiv = pm.gdiv
        gikbn1 = pm.gikbn1
        gikbn2 = pm.gikbn2
        gikbn3 = pm.gikbn3
        gskbn1 = pm.gskbn1
        gskbn2 = pm.gskbn2
        gskbn3 = pm.gskbn3

        ' The same key layout as the other page: year, year-month, then zero-padded TCD, HCD and
        ' DIV.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") + gﾈﾝｹﾞﾂ.ToString("yyyyMM") + gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") + gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") + gdiv.ToString("d2")

        'レポートの表示==============================================================================
        Dim Nksofu As String   'パス名称　2021/3/30
        Nksofu = HttpContext.Current.Server.MapPath(Request.ApplicationPath + "/")   '2021/3/30

        Dim cn As New OdbcDbIf '2021/3/31
        Dim ds As New DataSet("DataSet1")
        Dim prj_Table As New ReportDataSource

        Dim sql As String
        sql = Sql_Select_Set()
        Try
            cn.Connect("kokuho") '2021/3/31
            ds = cn.ExecuteSql3(sql, -1) '2021/3/31

            ReportViewer1.Reset()
            ' This report file must define a dataset named "DataSet1" whose fields match the
            ' aliases built in Sql_Select_Set.
            ReportViewer1.LocalReport.ReportPath = Nksofu + "GNERR印2.rdlc"
            prj_Table.Name = "DataSet1"
            prj_Table.Value = ds.Tables(0)

            ReportViewer1.LocalReport.DataSources.Add(prj_Table)

            '===	PDF作成	===	( End )
            '===	Response	===	( Start )
            Dim bytes As Byte() = ReportViewer1.LocalReport.Render("PDF")
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(bytes)
            ' As in the other page, the abort raised here is taken by the ThreadAbortException
            ' catch, and the connection is still closed in Finally.
            Response.End()

            '2021/3/31
            ds.Dispose()
            prj_Table = Nothing

        Catch ex As System.Threading.ThreadAbortException
            'なにもしない？
        Catch ex As Exception
            JMsgBox("Page_Load", ex.Message)
        Finally
            cn.Disconnect()
        End Try

    End Sub

    ''' <summary>
    ''' Builds the ERR query. For insurer codes other than 0, 888 and 999, a row is kept only when
    ''' its matching 東単状況F status has ﾁｪｯｸF = 1. KBN and 正誤 filters are added only when their
    ''' parameters are set.
    ''' </summary>
    Private Function Sql_Select_Set() As String

        Dim strSQL As String

        strSQL = ""
        strSQL = "select "
        strSQL = strSQL & " tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.ERRCD as tb1_ERRCD"
        strSQL = strSQL & ",tb1.様式 as tb1_様式"
        strSQL = strSQL & ",tb1.ﾁｪｯｸ内容 as tb1_ﾁｪｯｸ内容"
        strSQL = strSQL & ",tb1.左辺 as tb1_左辺"
        strSQL = strSQL & ",tb1.右辺 as tb1_右辺"
        strSQL = strSQL & ",tb1.正誤 as tb1_正誤"
        ' gikbn1 goes in as a constant column, so every row carries the same tb1_GNKBN value.
        strSQL = strSQL & "," & gikbn1.ToString() & " as tb1_GNKBN"

        strSQL = strSQL & ", hm1.TNM as hm1_TNM"
        strSQL = strSQL & ", hm1.HNM as hm1_HNM"
        strSQL = strSQL & ", tm1.TNM as tm1_TNM"
        strSQL = strSQL & ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        strSQL = strSQL & ", gm1.GENGO as gm1_GENGO"
        strSQL = strSQL & ", gm1.SDATE as gm1_SDATE"
        strSQL = strSQL & ", gm2.GENGO as gm2_GENGO"
        strSQL = strSQL & ", gm2.SDATE as gm2_SDATE"

        strSQL = strSQL & " from ERR as tb1"
        strSQL = strSQL & " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        strSQL = strSQL & " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        strSQL = strSQL & " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        strSQL = strSQL & " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"

        '-----点検完了チェック追加2016/12/02-----
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 888 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999 Then

            ' For insurer codes 0, 888 and 999, only prefecture and insurer are checked, with no
            ' status condition.
            strSQL = strSQL & "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & "  And  tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString()

        Else

            ' gikbn1 is pasted in as a number, so the SQL itself decides which branch applies.
            ' With 1, the status row matched by TUKI with DIV 2 must have ﾁｪｯｸF = 1. With 2, the
            ' row matched by NENDO with DIV 3 must. Any other value matches neither branch and
            ' returns no rows, and a missing status row gives NULL, which also drops the row.
            strSQL = strSQL & "  where (( " & gikbn1.ToString() & " = 1 and (select ﾁｪｯｸF from 東単状況F where TUKI = tb1.TUKI and TCD = tb1.TCD and HCD = tb1.HCD and  DIV = 2) = 1)  or  (" & gikbn1.ToString() & " = 2  And (Select ﾁｪｯｸF from 東単状況F where  NENDO = tb1.NENDO  And  TCD = tb1.TCD  And  HCD = tb1.HCD  And  DIV =  3)  = 1))  And  tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & "  And  tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString()

        End If
        '--------------------------------------
        If gikbn2 <> 0 Then
            ' Zero means no KBN filter.
            strSQL = strSQL & "  And  tb1.KBN =  " & gikbn2.ToString()
        End If
        If gskbn3 <> "" Then
            ' Single quotes are doubled so the value stays inside the SQL literal. A Nothing
            ' gskbn3 equals "" in VB, so the filter is skipped.
            strSQL = strSQL & "  And  tb1.正誤 =  '" & gskbn3.Replace("'", "''") & "'"
        End If

        ' Orders the error rows by prefecture, insurer, KBN and error code for the report.
        strSQL = strSQL & "  order by tb1.tcd,tb1.hcd,tb1.kbn,tb1.errcd"

        strSQL = strSQL & ";"

        Return strSQL

    End Function
    ''' <summary>
    ''' Same alert helper as the other page; both parts are encoded separately and joined by a
    ''' JavaScript line break.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)

        Dim hstr As String

        hstr = "<script language=javascript>"
        hstr = hstr & "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        hstr = hstr & "</script>"

        Response.Write(hstr)

    End Sub


End Class


End Namespace
