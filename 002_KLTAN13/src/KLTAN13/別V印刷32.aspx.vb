' Builds a PDF report on page load from the session's selection parameters. Page_Load copies the
' session values into the page fields, and Sql_Select_Set reads those fields to build one SELECT
' over 別表V joined to the master tables. The query runs over ODBC, its first table feeds the RDLC
' local report, and the rendered PDF bytes are written straight to the response. Any error other
' than the thread abort raised by Response.End is shown as a script alert through JMsgBox, and the
' connection is closed in Finally.
Option Explicit On
Imports System.Data.Odbc
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports Microsoft.Reporting.WebForms

Namespace KLTAN13
Public Class 別V印刷32
    Inherits System.Web.UI.Page
    Dim guserid As String
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer                              '都道府県
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer                                  '保険者
    Dim gﾈﾝｹﾞﾂ As Date                                      '年月
    Dim gﾈﾝﾄﾞ As Date                                          '年度

    ''' <summary>
    ''' These values are copied from the session struct on each load; gikbn1 drives the category
    ''' filter and category name in the query, and gdiv goes into gchkkey.
    ''' </summary>
    Dim gdiv As Integer
    Dim gmenu As String
    Dim gikbn1 As Integer
    Dim gikbn2 As Integer
    Dim gikbn3 As Integer
    Dim gskbn1 As String
    Dim gskbn2 As String
    Dim gskbn3 As String
    Dim gchkkey As String
    ''' <summary>
    ''' VB array bounds are inclusive, so this holds nine elements, indexes 0 to 8.
    ''' </summary>
    Dim gupdchk(8) As String
    ''' <summary>
    ''' cm supplies the era text and category name embedded as constant columns in the query.
    ''' </summary>
    Dim cm As New ClsCommon
    Dim pm As New ClsCommon.Param_Struct
    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load

        'タイムアウトチェック
        If Session("Param") Is Nothing Then
            ' The one-argument Redirect ends the response, so none of the lines below run without
            ' a session.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If

        guserid = pm.guserid
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ      '都道府県
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ            '保険者
        gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ                          '年月
        gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ                              '年度

        gdiv = pm.gdiv
        gmenu = pm.gmenu
        gikbn1 = pm.gikbn1
        gikbn2 = pm.gikbn2
        gikbn3 = pm.gikbn3
        gskbn1 = pm.gskbn1
        gskbn2 = pm.gskbn2
        gskbn3 = pm.gskbn3

        ' Concatenates fixed-width parts: fiscal year 2023, year-month 202304, prefecture 1,
        ' insurer 5 and div 3 give "2023"+"202304"+"01"+"005"+"03" = "20232023040100503".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") + gﾈﾝｹﾞﾂ.ToString("yyyyMM") + gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") + gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") + gdiv.ToString("d2")

        'アプリケーションのパス取得
        Dim spath As String = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath + "/")

        ' Odb.Dbオブジェトを定義
        Dim dbm As New OdbcDbIf
        ' データセットオブジェクトを定義
        Dim dst As New System.Data.DataSet("DataSet1")
        ' データソースオブジェクトを定義
        Dim ds As New Microsoft.Reporting.WebForms.ReportDataSource

        Dim strsql As String
        ' The SQL is built before the Try, so an exception while building it is not routed to
        ' JMsgBox.
        strsql = Sql_Select_Set()

        Try
            'データベースへ接続
            dbm.Connect("kokuho")

            ' データセット取得
            dst = dbm.ExecuteSql3(strsql, -1)

            ' Reset clears any earlier report definition and data sources, so the source added
            ' below is the only one bound.
            ReportViewer1.Reset()
            ReportViewer1.LocalReport.ReportPath = spath & "別V印刷32.rdlc"
            ' The data source name must match the dataset name that the RDLC report expects.
            ds.Name = "DataSet1"
            ds.Value = dst.Tables(0)
            ReportViewer1.LocalReport.DataSources.Add(ds)

            Dim mimeType As String = Nothing
            Dim encoding As String = Nothing
            Dim extension As String = Nothing
            Dim streams As String() = Nothing
            Dim warnings As Warning() = Nothing
            ' A null device info uses the renderer defaults. The out parameters are filled but not
            ' used, and the content type is set by hand below.
            Dim bytes As Byte() = ReportViewer1.LocalReport.Render("PDF", Nothing, mimeType, encoding, extension, streams, warnings)
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(bytes)

            dst.Dispose()
            ds = Nothing

            ' Response.End raises ThreadAbortException, which the first Catch swallows so a normal
            ' finish never shows an alert.
            Response.End()

        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            JMsgBox("Page_Load", ex.Message)
        Finally
            ' Runs on success, on error and on the abort from Response.End alike.
            dbm.Disconnect()
        End Try

    End Sub

#Region " SQL文作成 "
    ''' <summary>
    ''' SQL文作成
    ''' </summary>
    Private Function Sql_Select_Set() As String

        ' Every value is concatenated into the text rather than passed as a parameter. The result
        ' yields one row per 別表V record matching prefecture, insurer, month, fiscal year and
        ' category, ordered by insurer code.
        Dim wstr As String = ""

        wstr = "select "
        wstr += " tb1.TUKI as tb1_TUKI"
        wstr += ",tb1.NENDO as tb1_NENDO"
        wstr += ",tb1.TUKI as tb1_TUKI"
        wstr += ",tb1.TCD as tb1_TCD"
        wstr += ",tb1.HCD as tb1_HCD"
        wstr += ",tb1.V_900 as tb1_V_900"
        wstr += ",tb1.V_901 as tb1_V_901"
        wstr += ",tb1.V_902 as tb1_V_902"
        wstr += ",tb1.V_903 as tb1_V_903"
        wstr += ",tb1.V_1 as tb1_V_1"
        wstr += ",tb1.V_3 as tb1_V_3"
        wstr += ",tb1.V_4 as tb1_V_4"
        wstr += ",tb1.V_5 as tb1_V_5"
        wstr += ",tb1.V_6 as tb1_V_6"
        wstr += ",tb1.V_12 as tb1_V_12"
        wstr += ",tb1.V_14 as tb1_V_14"
        wstr += ",tb1.V_15 as tb1_V_15"
        wstr += ",tb1.V_16 as tb1_V_16"
        wstr += ",tb1.V_17 as tb1_V_17"
        wstr += ",tb1.V_23 as tb1_V_23"
        wstr += ",tb1.V_25 as tb1_V_25"
        wstr += ",tb1.V_26 as tb1_V_26"
        wstr += ",tb1.V_27 as tb1_V_27"
        wstr += ",tb1.V_28 as tb1_V_28"
        wstr += ",tb1.V_34 as tb1_V_34"
        wstr += ",tb1.V_36 as tb1_V_36"
        wstr += ",tb1.V_37 as tb1_V_37"
        wstr += ",tb1.V_38 as tb1_V_38"
        wstr += ",tb1.V_39 as tb1_V_39"
        wstr += ",tb1.V_45 as tb1_V_45"
        wstr += ",tb1.V_47 as tb1_V_47"
        wstr += ",tb1.V_48 as tb1_V_48"
        wstr += ",tb1.V_49 as tb1_V_49"
        wstr += ",tb1.V_50 as tb1_V_50"
        wstr += ",tb1.V_56 as tb1_V_56"
        wstr += ",tb1.V_58 as tb1_V_58"
        wstr += ",tb1.V_59 as tb1_V_59"
        wstr += ",tb1.V_60 as tb1_V_60"
        wstr += ",tb1.V_61 as tb1_V_61"
        wstr += ",tb1.V_67 as tb1_V_67"
        wstr += ",tb1.V_69 as tb1_V_69"
        wstr += ",tb1.V_70 as tb1_V_70"
        wstr += ",tb1.V_71 as tb1_V_71"
        wstr += ",tb1.V_72 as tb1_V_72"
        wstr += ",tb1.V_51A as tb1_V_51A"
        wstr += ",tb1.V_52A as tb1_V_52A"
        wstr += ",tb1.V_53A as tb1_V_53A"
        wstr += ",tb1.V_54A as tb1_V_54A"
        wstr += ",tb1.V_55A as tb1_V_55A"
        wstr += ",tb1.V_89 as tb1_V_89"
        wstr += ",tb1.V_91 as tb1_V_91"
        wstr += ",tb1.V_92 as tb1_V_92"
        wstr += ",tb1.V_93 as tb1_V_93"
        wstr += ",tb1.V_94 as tb1_V_94"
        wstr += ",tb1.V_300 as tb1_V_300"
        wstr += ",tb1.V_301 as tb1_V_301"
        wstr += ",tb1.V_302 as tb1_V_302"
        wstr += ",tb1.V_303 as tb1_V_303"
        wstr += ",tb1.V_305 as tb1_V_305"
        wstr += ",tb1.区分 as tb1_区分"
        wstr += ",tb1.V_91A as tb1_V_91A"
        wstr += ",tb1.V_92A as tb1_V_92A"
        wstr += ",tb1.V_93A as tb1_V_93A"
        wstr += ",tb1.V_94A as tb1_V_94A"
        wstr += ",tb1.V_96A as tb1_V_96A"

        wstr += ",tb1.V_56A as tb1_V_56A"
        wstr += ",tb1.V_57A as tb1_V_57A"
        wstr += ",tb1.V_58A as tb1_V_58A"
        wstr += ",tb1.V_59A as tb1_V_59A"
        wstr += ",tb1.V_60A as tb1_V_60A"
        wstr += ",tb1.V_61A as tb1_V_61A"
        wstr += ",tb1.V_62A as tb1_V_62A"
        wstr += ",tb1.V_63A as tb1_V_63A"
        wstr += ",tb1.V_64A as tb1_V_64A"
        wstr += ",tb1.V_65A as tb1_V_65A"

        wstr += ",tb1.V_121A as tb1_V_121A"
        wstr += ",tb1.V_122A as tb1_V_122A"
        wstr += ",tb1.V_123A as tb1_V_123A"
        wstr += ",tb1.V_124A as tb1_V_124A"
        wstr += ",tb1.V_125A as tb1_V_125A"
        wstr += ",tb1.V_130A as tb1_V_130A"
        wstr += ",tb1.V_129A as tb1_V_129A"
        wstr += ",tb1.V_128A as tb1_V_128A"
        wstr += ",tb1.V_127A as tb1_V_127A"
        wstr += ",tb1.V_126A as tb1_V_126A"

        ' The value returned by GetWareki for the fiscal-year date, with spaces removed, becomes
        ' the same literal on every row.
        wstr += ",'" & cm.GetWareki(CStr(gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki"

        wstr += ", hm1.TNM as hm1_TNM"
        wstr += ", hm1.HNM as hm1_HNM"
        wstr += ", tm1.TNM as tm1_TNM"
        ' Prefers the old insurer code when it is positive and pads to three digits: oldhcd 12
        ' gives "012", while oldhcd 0 with hcd 7 gives "007".
        wstr += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"

        ' The three GENGO joins pick the row whose SDATE..EDATE range contains the fiscal-year
        ' date, the year-month and stuki respectively.
        wstr += ", gm1.GENGO as gm1_GENGO"
        wstr += ", gm1.SDATE as gm1_SDATE"
        wstr += ", gm2.GENGO as gm2_GENGO"
        wstr += ", gm2.SDATE as gm2_SDATE"
        wstr += ", gm3.GENGO as gm3_GENGO"
        wstr += ", gm3.SDATE as gm3_SDATE"

        wstr += ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"

        ' And binds tighter than Or, so insurers 1–299, 0 or 999 step back three months and all
        ' others two. For example, 2023-06-01 with insurer 150 gives 2023-03-01, and with insurer
        ' 400 gives 2023-04-01.
        Dim stuki As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' Uses the default Date-to-String conversion, unlike the yyyyMMdd text used in the joins
        ' below.
        wstr += ",'" & stuki & "' as stuki"

        wstr += " from 別表V as tb1"

        wstr += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        wstr += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        ' Dates are compared as yyyyMMdd text against SDATE and EDATE.
        wstr += " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        wstr += " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        wstr += " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"

        ' Numeric keys are inlined without quotes.
        wstr += "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "  "

        wstr += " and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "  "

        ' Together with the HCD equality above, only insurer numbers 1–887 can return rows; any
        ' other number yields an empty table and a report with no detail rows.
        wstr += " and   tb1.HCD between 001 and 887  "
        ' TUKI and NENDO are compared with quoted dates produced by the default Date-to-String
        ' conversion.
        wstr += " and   tb1.TUKI =  " & "'" & gﾈﾝｹﾞﾂ & "'  "
        wstr += " and   tb1.NENDO =  " & "'" & gﾈﾝﾄﾞ & "'  "
        ' Filters on the same gikbn1 that produced the 区分名 column.
        wstr += " and   tb1.区分 =  " & gikbn1.ToString
        wstr += " ORDER BY tb1.hcd "
        wstr += ";"

        Return wstr

    End Function

#End Region

    ''' <summary>
    ''' メッセージ出力
    ''' </summary>
    Private Sub JMsgBox(pMsg1 As String, pMsg2 As String)
        ' Writes straight into the response, so the script appears ahead of the page markup.
        Dim wMsg As String

        wMsg = "<script language=javascript>"

        ' JavaScriptStringEncode escapes quotes and line breaks, so an exception message cannot
        ' end the alert string early. The \n is a JavaScript escape that splits the two parts onto
        ' separate lines.
        wMsg = wMsg & "alert('" & System.Web.HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & System.Web.HttpUtility.JavaScriptStringEncode(pMsg2) & "');"

        wMsg = wMsg & "</script>"

        Response.Write(wMsg)

    End Sub

End Class
End Namespace
