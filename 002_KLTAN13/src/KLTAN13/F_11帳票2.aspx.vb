' Builds a PDF report for one selection stored in the session and sends it to the browser in place
' of the page. Page_Load copies the session Param_Struct into the page fields. Sql_Select_Set then
' reads those fields to build one SELECT over FC_01, joined to its master and GENGO tables.
' Page_Load runs that query through OdbcDbIf, binds the first result table to the local report
' F_11帳票2.rdlc and writes the rendered bytes as the response. The fields must be filled before
' Sql_Select_Set is called, because the query text is built from them. Errors are shown through
' JMsgBox as a browser alert.
Imports Microsoft.Reporting.WebForms

Namespace KLTAN13
Public Class F_11帳票2
    Inherits System.Web.UI.Page

    Dim guserid As String

    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer             '都道府県コード
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer                '保健者コード

    Private gﾈﾝｹﾞﾂ As Date
    Private gﾈﾝﾄﾞ As Date
    Private gdiv As Integer
    Private gmenu As String                   'メニュー表示キー

    Private gikbn1 As Integer                 '異動1
    Private gikbn2 As Integer                 '異動2
    Private gikbn3 As Integer                 '異動3

    Private gskbn1 As String                 '集計区分1
    Private gskbn2 As String                 '集計区分2
    Private gskbn3 As String                 '集計区分3

    Dim gchkkey As String                       'キー
    Dim gupdchk(8) As String                 '更新チェック用
    Dim cm As New ClsCommon
    ''' <summary>
    ''' Stays Nothing until Page_Load reads it from the session, and every g field in this class is
    ''' copied from it.
    ''' </summary>
    Dim pm As ClsCommon.Param_Struct = Nothing
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Response.Redirect with a single argument ends the response, so the copying below runs
        ' only when the session still holds Param.
        If Session.Item("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = CType(Session.Item("Param"), ClsCommon.Param_Struct)
        End If

        guserid = pm.guserid

        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ             '都道府県コード
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ                '保健者コード

        gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ
        gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ
        gdiv = pm.gdiv
        gmenu = pm.gmenu                        'メニュー表示キー

        gikbn1 = pm.gikbn1                      '異動1
        gikbn2 = pm.gikbn2                      '異動2
        gikbn3 = pm.gikbn3                      '異動3

        gskbn1 = pm.gskbn1                      '集計区分1
        gskbn2 = pm.gskbn2                      '集計区分2
        gskbn3 = pm.gskbn3                      '集計区分3

        ' Joins fixed-width parts: the four-digit year of gﾈﾝﾄﾞ, the year and month of gﾈﾝｹﾞﾂ,
        ' then gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ and gdiv zero-padded to 2, 3 and 2 digits. For codes
        ' 5, 7 and 1 the tail is "0500701". A code wider than its padding is written in full,
        ' which makes the key longer.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        Dim web_pass As String
        ' Physical folder of the application root, used to locate the .rdlc file beside the pages.
        web_pass = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath + "/")

        Dim con1 As New OdbcDbIf

        Dim ds As New DataSet("DataSet1")
        Dim ds1 As New ReportDataSource()

        Dim sql1 As String
        sql1 = Sql_Select_Set()

        Try
            con1.Connect("kokuho")

            ' Only the first table of the returned DataSet is bound to the report.
            ds = con1.ExecuteSql3(sql1, -1)

            ' Reset clears any earlier report definition and data sources before the path and the
            ' single source are set.
            ReportViewer1.Reset()
            ReportViewer1.LocalReport.ReportPath = web_pass & "F_11帳票2.rdlc"

            ' A local report looks up its data source by name, so this must equal the dataset name
            ' defined inside F_11帳票2.rdlc.
            ds1.Name = "DataSet1"
            ds1.Value = ds.Tables(0)

            ReportViewer1.LocalReport.DataSources.Add(ds1)

            Dim mimeType As String = Nothing
            Dim encoding As String = Nothing
            Dim extension As String = Nothing
            Dim streamids As String() = Nothing
            Dim warnings As Warning() = Nothing
            ' Renders the whole report to PDF with default device settings; the output parameters
            ' are filled by Render and are not used afterwards.
            Dim bytes() As Byte = ReportViewer1.LocalReport.Render("PDF", Nothing, mimeType, encoding, extension, streamids, warnings)

            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(bytes)
            ' Response.End raises ThreadAbortException, which the empty Catch below takes so that
            ' a normal finish is not reported as an error.
            Response.End()


            ds.Dispose()

            ds1 = Nothing

        Catch ex As Threading.ThreadAbortException
        Catch exp As Exception
            ' Any other failure, such as a query or rendering error, reaches the browser as an
            ' alert naming Page_Load.
            JMsgBox("Page_Load", exp.Message)

        Finally
            ' Runs on success, error and the abort raised by Response.End alike, so the connection
            ' is closed on every path.
            con1.Disconnect()
        End Try

    End Sub

    ''' <summary>
    ''' 帳票出力用データセット
    ''' </summary>
    Private Function Sql_Select_Set() As String

        'SELECT 文の設定
        Dim sql As String = ""

        ' Every selection value from the page fields is written into the text as a literal, so
        ' Page_Load must set the fields before this is called. The FC_01 columns are aliased with
        ' a tb1_ prefix, matching the field names the report reads.
        sql = "select "
        sql += " tb1.TUKI as tb1_TUKI"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.NENDO as tb1_NENDO"
        sql += ",tb1.区分 as tb1_区分"
        sql += ",tb1.FC1_011 as tb1_FC1_011"
        sql += ",tb1.FC1_012 as tb1_FC1_012"
        sql += ",tb1.FC1_013 as tb1_FC1_013"
        sql += ",tb1.FC1_014 as tb1_FC1_014"
        sql += ",tb1.FC1_015 as tb1_FC1_015"
        sql += ",tb1.FC1_016 as tb1_FC1_016"
        sql += ",tb1.FC1_018 as tb1_FC1_018"
        sql += ",tb1.FC1_020 as tb1_FC1_020"
        sql += ",tb1.FC1_021 as tb1_FC1_021"
        sql += ",tb1.FC1_022 as tb1_FC1_022"
        sql += ",tb1.FC1_023 as tb1_FC1_023"
        sql += ",tb1.FC1_024 as tb1_FC1_024"
        sql += ",tb1.FC1_025 as tb1_FC1_025"
        sql += ",tb1.FC1_026 as tb1_FC1_026"
        sql += ",tb1.FC1_028 as tb1_FC1_028"
        sql += ",tb1.FC1_030 as tb1_FC1_030"
        sql += ",tb1.FC1_031 as tb1_FC1_031"
        sql += ",tb1.FC1_032 as tb1_FC1_032"
        sql += ",tb1.FC1_033 as tb1_FC1_033"
        sql += ",tb1.FC1_034 as tb1_FC1_034"
        sql += ",tb1.FC1_035 as tb1_FC1_035"
        sql += ",tb1.FC1_036 as tb1_FC1_036"
        sql += ",tb1.FC1_038 as tb1_FC1_038"
        sql += ",tb1.FC1_040 as tb1_FC1_040"
        sql += ",tb1.FC1_041 as tb1_FC1_041"
        sql += ",tb1.FC1_042 as tb1_FC1_042"
        sql += ",tb1.FC1_043 as tb1_FC1_043"
        sql += ",tb1.FC1_044 as tb1_FC1_044"
        sql += ",tb1.FC1_045 as tb1_FC1_045"
        sql += ",tb1.FC1_046 as tb1_FC1_046"
        sql += ",tb1.FC1_048 as tb1_FC1_048"
        sql += ",tb1.FC1_050 as tb1_FC1_050"
        sql += ",tb1.FC1_051 as tb1_FC1_051"
        sql += ",tb1.FC1_052 as tb1_FC1_052"
        sql += ",tb1.FC1_053 as tb1_FC1_053"
        sql += ",tb1.FC1_054 as tb1_FC1_054"
        sql += ",tb1.FC1_055 as tb1_FC1_055"
        sql += ",tb1.FC1_056 as tb1_FC1_056"
        sql += ",tb1.FC1_058 as tb1_FC1_058"
        sql += ",tb1.FC1_060 as tb1_FC1_060"
        sql += ",tb1.FC1_061 as tb1_FC1_061"
        sql += ",tb1.FC1_062 as tb1_FC1_062"
        sql += ",tb1.FC1_063 as tb1_FC1_063"
        sql += ",tb1.FC1_064 as tb1_FC1_064"
        sql += ",tb1.FC1_065 as tb1_FC1_065"
        sql += ",tb1.FC1_066 as tb1_FC1_066"
        sql += ",tb1.FC1_068 as tb1_FC1_068"
        sql += ",tb1.FC1_070 as tb1_FC1_070"
        sql += ",tb1.FC1_071 as tb1_FC1_071"
        sql += ",tb1.FC1_072 as tb1_FC1_072"
        sql += ",tb1.FC1_073 as tb1_FC1_073"
        sql += ",tb1.FC1_074 as tb1_FC1_074"
        sql += ",tb1.FC1_075 as tb1_FC1_075"
        sql += ",tb1.FC1_076 as tb1_FC1_076"
        sql += ",tb1.FC1_078 as tb1_FC1_078"
        sql += ",tb1.FC1_080 as tb1_FC1_080"
        sql += ",tb1.FC1_081 as tb1_FC1_081"
        sql += ",tb1.FC1_082 as tb1_FC1_082"
        sql += ",tb1.FC1_083 as tb1_FC1_083"
        sql += ",tb1.FC1_084 as tb1_FC1_084"
        sql += ",tb1.FC1_085 as tb1_FC1_085"
        sql += ",tb1.FC1_086 as tb1_FC1_086"
        sql += ",tb1.FC1_088 as tb1_FC1_088"
        sql += ",tb1.FC1_090 as tb1_FC1_090"
        sql += ",tb1.FC1_091 as tb1_FC1_091"
        sql += ",tb1.FC1_092 as tb1_FC1_092"
        sql += ",tb1.FC1_093 as tb1_FC1_093"
        sql += ",tb1.FC1_094 as tb1_FC1_094"
        sql += ",tb1.FC1_095 as tb1_FC1_095"
        sql += ",tb1.FC1_096 as tb1_FC1_096"
        sql += ",tb1.FC1_098 as tb1_FC1_098"
        sql += ",tb1.FC1_101 as tb1_FC1_101"
        sql += ",tb1.FC1_102 as tb1_FC1_102"
        sql += ",tb1.FC1_103 as tb1_FC1_103"
        sql += ",tb1.FC1_104 as tb1_FC1_104"
        sql += ",tb1.FC1_105 as tb1_FC1_105"
        sql += ",tb1.FC1_106 as tb1_FC1_106"
        sql += ",tb1.FC1_108 as tb1_FC1_108"
        sql += ",tb1.DIV as tb1_DIV"
        sql += ",tb1.FC1_019 as tb1_FC1_019"
        sql += ",tb1.FC1_029 as tb1_FC1_029"
        sql += ",tb1.FC1_039 as tb1_FC1_039"
        sql += ",tb1.FC1_049 as tb1_FC1_049"
        sql += ",tb1.FC1_059 as tb1_FC1_059"
        sql += ",tb1.FC1_069 as tb1_FC1_069"
        sql += ",tb1.FC1_079 as tb1_FC1_079"
        sql += ",tb1.FC1_089 as tb1_FC1_089"
        sql += ",tb1.FC1_099 as tb1_FC1_099"
        sql += ",tb1.FC1_109 as tb1_FC1_109"
        ' Each label is computed here on the server from gﾈﾝﾄﾞ and stripped of spaces. Wareki uses
        ' GetWareki, while Wareki1 to Wareki5 use GetWarekiR on the dates one to five years later.
        sql += ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"

        ' Same as above, but for the dates one to five years before gﾈﾝﾄﾞ.
        sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"

        sql += ", hm1.TNM as hm1_TNM"
        sql += ", hm1.HNM as hm1_HNM"
        sql += ", tm1.TNM as tm1_TNM"
        ' Prefers oldhcd when it is above zero, otherwise hcd, padded to three digits. For
        ' example, oldhcd 0 with hcd 7 gives "007", and oldhcd 12 gives "012".
        sql += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        sql += ", gm1.GENGO as gm1_GENGO"
        sql += ", gm1.SDATE as gm1_SDATE"
        sql += ", gm2.GENGO as gm2_GENGO"
        sql += ", gm2.SDATE as gm2_SDATE"
        sql += ", gm3.GENGO as gm3_GENGO"
        sql += ", gm3.SDATE as gm3_SDATE"


        ' Dates before the cutoff in the code are moved back two months and later ones three
        ' months. The result is concatenated through the Date's default string conversion.
        sql += ",'" & If(gﾈﾝｹﾞﾂ < CDate("2002/06/01"), DateAdd("m", -2, gﾈﾝｹﾞﾂ), DateAdd("m", -3, gﾈﾝｹﾞﾂ)) & "' as 計算"

        sql += ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"

        ' And binds tighter than Or, so three months back applies to codes 1 to 299, 0 or 999, and
        ' two months back to every other code. For example, 150 moves back three months and 300
        ' moves back two.
        Dim stuki As Date = CDate(IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ)))
        sql += ",'" & stuki & "' as stuki"

        sql += " from FC_01 as tb1"
        sql += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        sql += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' Each GENGO join picks the rows whose SDATE to EDATE range holds the given date as
        ' yyyyMMdd text. A fixed-width yyyyMMdd string compares in date order. With no match the
        ' gm columns are null, and overlapping ranges would repeat the FC_01 rows.
        sql += " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        sql += " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        sql += " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"

        ' Filters FC_01 to one prefecture, insurer, month and 区分, and keeps only DIV 1 to 4,
        ' ordered by DIV for the report.
        sql += "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'   and   tb1.区分 =  " & gikbn1.ToString & "  and   tb1.DIV between 1 and 4"
        sql += " ORDER BY  tb1.DIV ASC"

        sql += ";"

        Return sql

    End Function

    ''' <summary>
    ''' Writes a script tag straight into the response, so the alert is emitted ahead of any page
    ''' markup that follows.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim msg1 As String
        msg1 = "<script language=javascript>"
        ' Both texts are JavaScript-encoded before being placed inside the quoted alert string,
        ' and the \n escape puts them on separate lines.
        msg1 = msg1 & "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        msg1 = msg1 & "<" & "/script>"

        Response.Write(msg1)

    End Sub

End Class
End Namespace
