' Builds a PDF report from one database query and sends it straight to the browser. Page_Load
' copies the session parameter block into the page fields, and only then calls Sql_Select_Set,
' because the SQL text is built from those fields. The query runs on the "kokuho" ODBC connection,
' and its first table is bound to the local RDLC report as "DataSet1". The rendered PDF bytes are
' written to the response, and errors are shown as a browser alert through JMsgBox.
Imports KLTAN13.KLCastDBDataSetTableAdapters
Imports System.Web.UI
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports Microsoft.Reporting.WebForms


Namespace KLTAN13
Public Class 集V印刷12
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' These fields are filled from the session Param_Struct on each load, so they hold values only
    ''' after Page_Load has run.
    ''' </summary>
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
    Dim g年月1 As Date
    Dim g年月2 As Date
    Dim g種別 As String

    Dim gchkkey As String
    Dim gupdchk(8) As String


    ''' <summary>
    ''' Shared helper used for era-style date text and for the category name placed into the query.
    ''' </summary>
    Dim cm As New ClsCommon
    Dim pm As New ClsCommon.Param_Struct

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Redirect with a single argument ends the response, so nothing after this runs when the
        ' session has expired.
        If Session("Param") Is Nothing Then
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

        g年月1 = pm.g年月1
        g年月2 = pm.g年月2
        g種別 = pm.g種別

        ' Builds a fixed-width key of 4 + 6 + 2 + 3 + 2 = 17 characters. For example, prefecture
        ' 13 gives "13", insurer 5 gives "005" and gdiv 1 gives "01".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") + gﾈﾝｹﾞﾂ.ToString("yyyyMM") + gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") + gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") + gdiv.ToString("d2")

        Dim newPath As String = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath & "/")

        Dim wodb As New OdbcDbIf
        Dim wds As New DataSet("DataSet1")

        Dim wrds As New ReportDataSource

        'SQL文の生成
        Dim strsql As String = Sql_Select_Set()

        Try
            wodb.Connect("kokuho")
            wds = wodb.ExecuteSql3(strsql, -1)

            ' Reset clears any earlier report definition and data sources, so the data source
            ' added below is the only one.
            ReportViewer1.Reset()

            ReportViewer1.LocalReport.ReportPath = (newPath & "集V印刷12.rdlc")

            ' This name has to match the dataset name declared inside 集V印刷12.rdlc, or the report
            ' finds no data.
            wrds.Name = "DataSet1"
            wrds.Value = wds.Tables(0)
            ReportViewer1.LocalReport.DataSources.Add(wrds)

            Dim bytes As Byte() = ReportViewer1.LocalReport.Render("PDF")
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(bytes)
            ' Response.End raises ThreadAbortException, and the first Catch below handles it
            ' without any action. The Finally block still closes the connection.
            Response.End()

            wds.Dispose()
            wrds = Nothing
        Catch ex As System.Threading.ThreadAbortException
            'なにもしない
        Catch ex As Exception
            ' Any other failure is reported to the user as a script alert built from the exception
            ' message.
            JMsgBox("Page_Load", ex.Message)
        Finally
            wodb.Disconnect()
        End Try
    End Sub


    'SQL文の生成
    Private Function Sql_Select_Set() As String
        Dim mySql As String = ""

        ' Each 別表集V column is given a tb1_ prefix. Literal columns are then added after them, so
        ' every row carries the same heading text for the report.
        mySql = "select "
        mySql &= " tb1.TUKI as tb1_TUKI"
        mySql &= ",tb1.TCD as tb1_TCD"
        mySql &= ",tb1.HCD as tb1_HCD"
        mySql &= ",tb1.V_1 as tb1_V_1"
        mySql &= ",tb1.V_3 as tb1_V_3"
        mySql &= ",tb1.V_4 as tb1_V_4"
        mySql &= ",tb1.V_5 as tb1_V_5"
        mySql &= ",tb1.V_6 as tb1_V_6"
        mySql &= ",tb1.V_12 as tb1_V_12"
        mySql &= ",tb1.V_14 as tb1_V_14"
        mySql &= ",tb1.V_15 as tb1_V_15"
        mySql &= ",tb1.V_16 as tb1_V_16"
        mySql &= ",tb1.V_17 as tb1_V_17"
        mySql &= ",tb1.V_23 as tb1_V_23"
        mySql &= ",tb1.V_25 as tb1_V_25"
        mySql &= ",tb1.V_26 as tb1_V_26"
        mySql &= ",tb1.V_27 as tb1_V_27"
        mySql &= ",tb1.V_28 as tb1_V_28"
        mySql &= ",tb1.V_34 as tb1_V_34"
        mySql &= ",tb1.V_36 as tb1_V_36"
        mySql &= ",tb1.V_37 as tb1_V_37"
        mySql &= ",tb1.V_38 as tb1_V_38"
        mySql &= ",tb1.V_39 as tb1_V_39"
        mySql &= ",tb1.V_45 as tb1_V_45"
        mySql &= ",tb1.V_47 as tb1_V_47"
        mySql &= ",tb1.V_48 as tb1_V_48"
        mySql &= ",tb1.V_49 as tb1_V_49"
        mySql &= ",tb1.V_50 as tb1_V_50"
        mySql &= ",tb1.V_56 as tb1_V_56"
        mySql &= ",tb1.V_58 as tb1_V_58"
        mySql &= ",tb1.V_59 as tb1_V_59"
        mySql &= ",tb1.V_60 as tb1_V_60"
        mySql &= ",tb1.V_61 as tb1_V_61"
        mySql &= ",tb1.V_67 as tb1_V_67"
        mySql &= ",tb1.V_69 as tb1_V_69"
        mySql &= ",tb1.V_70 as tb1_V_70"
        mySql &= ",tb1.V_71 as tb1_V_71"
        mySql &= ",tb1.V_72 as tb1_V_72"
        mySql &= ",tb1.V_51A as tb1_V_51A"
        mySql &= ",tb1.V_52A as tb1_V_52A"
        mySql &= ",tb1.V_53A as tb1_V_53A"
        mySql &= ",tb1.V_54A as tb1_V_54A"
        mySql &= ",tb1.V_55A as tb1_V_55A"
        mySql &= ",tb1.V_89 as tb1_V_89"
        mySql &= ",tb1.V_91 as tb1_V_91"
        mySql &= ",tb1.V_92 as tb1_V_92"
        mySql &= ",tb1.V_93 as tb1_V_93"
        mySql &= ",tb1.V_94 as tb1_V_94"
        mySql &= ",tb1.V_300 as tb1_V_300"
        mySql &= ",tb1.V_301 as tb1_V_301"
        mySql &= ",tb1.V_302 as tb1_V_302"
        mySql &= ",tb1.V_303 as tb1_V_303"
        mySql &= ",tb1.V_305 as tb1_V_305"
        mySql &= ",tb1.区分 as tb1_区分"
        mySql &= ",tb1.V_91A as tb1_V_91A"
        mySql &= ",tb1.V_92A as tb1_V_92A"
        mySql &= ",tb1.V_93A as tb1_V_93A"
        mySql &= ",tb1.V_94A as tb1_V_94A"
        mySql &= ",tb1.V_96A as tb1_V_96A"
        mySql &= ",tb1.V_56A as tb1_V_56A"
        mySql &= ",tb1.V_57A as tb1_V_57A"
        mySql &= ",tb1.V_58A as tb1_V_58A"
        mySql &= ",tb1.V_59A as tb1_V_59A"
        mySql &= ",tb1.V_60A as tb1_V_60A"


        ' The era-formatted fiscal year has its spaces removed and is embedded as a quoted SQL
        ' literal.
        mySql &= ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"

        ' Single quotes in g種別 are doubled so the text cannot close the SQL string literal early.
        mySql &= ",'" & Replace(g種別, "'", "''") & "' as 種別"
        mySql &= ",'" & cm.GetWarekiR(g年月1).Replace(" ", "") & "年" & g年月1.ToString("M月") & "' as 年月1"
        mySql &= ",'" & cm.GetWarekiR(g年月2).Replace(" ", "") & "年" & g年月2.ToString("M月") & "' as 年月2"

        Dim g年月11 As Date
        Dim g年月21 As Date
        ' These are the months just before each selected month. For example, if g年月1 falls in
        ' April, then 年月11 falls in March.
        g年月11 = DateAdd("M", -1, g年月1)
        g年月21 = DateAdd("M", -1, g年月2)
        mySql &= ",'" & cm.GetWarekiR(g年月11).Replace(" ", "") & "年" & g年月11.ToString("M月") & "' as 年月11"
        mySql &= ",'" & cm.GetWarekiR(g年月21).Replace(" ", "") & "年" & g年月21.ToString("M月") & "' as 年月21"


        mySql &= ", hm1.TNM as hm1_TNM"
        mySql &= ", hm1.HNM as hm1_HNM"
        mySql &= ", tm1.TNM as tm1_TNM"
        ' A positive oldhcd takes precedence over hcd, and both are zero-padded to three digits,
        ' so 7 becomes "007".
        mySql &= ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"

        mySql &= ", gm1.GENGO as gm1_GENGO"
        mySql &= ", gm1.SDATE as gm1_SDATE"
        mySql &= ", gm2.GENGO as gm2_GENGO"
        mySql &= ", gm2.SDATE as gm2_SDATE"
        mySql &= ", gm3.GENGO as gm3_GENGO"
        mySql &= ", gm3.SDATE as gm3_SDATE"


        mySql &= ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"

        Dim stuki As Date
        ' In VB, And binds tighter than Or. So insurer numbers 0, 1 to 299 and 999 take three
        ' months before gﾈﾝｹﾞﾂ, and every other number takes two. For example, 150 gives minus 3
        ' and 300 gives minus 2.
        stuki = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' The date is turned into text by the default culture-dependent conversion, not by a fixed
        ' format.
        mySql &= ",'" & stuki & "' as stuki"

        mySql &= " from 別表集V as tb1"
        mySql &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        mySql &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        ' Each GENGO join picks the era row whose SDATE to EDATE range contains the date. The
        ' comparison is done as yyyyMMdd text, which sorts in the same order as the dates.
        mySql &= " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        mySql &= " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        mySql &= " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"

        ' The integers are placed directly into the SQL. Rows are limited to the session's
        ' prefecture, insurer and category gikbn1.
        mySql &= "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.区分 =  " & gikbn1.ToString

        mySql &= " ORDER BY tb1.hcd "

        mySql &= ";"

        Sql_Select_Set = mySql

    End Function

    '------------------------------------------------------------------------------
    '   Procedure   :   JMsgBox
    '   Note        :   Webメッセージボックス表示
    '   Argument    :   pMsg1   ...  Message1
    '               :   pMsg2   ...  Message2
    '------------------------------------------------------------------------------
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim wMessage As String

        wMessage = "<script language=javascript>"
        ' Both messages are JavaScript-escaped, so quotes in the exception text cannot break the
        ' alert call. The \n stays inside the JS string and gives a line break in the alert.
        wMessage = wMessage & "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        wMessage = wMessage & "</script>"

        Response.Write(wMessage)
    End Sub

End Class
End Namespace
