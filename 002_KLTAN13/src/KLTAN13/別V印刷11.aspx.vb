' Streams a PDF built from 別表V rows as the page's whole response. Page_Load copies the session's
' ClsCommon.Param_Struct into page fields. Sql_Select_Set turns those fields into a single select
' statement. The first table of the result is bound to the local report 別V印刷11.rdlc and rendered.
' The session value must exist first; without it the user is sent to the login page with
' mode=timeout, and any error inside the Try is shown as a browser alert through JMsgBox.
Imports System
Imports System.Runtime.Remoting.Contexts
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic

Imports System.Drawing.Image
Imports System.Drawing.Imaging
Imports System.Web.UI.Page
Imports Microsoft.Reporting.WebForms
Imports System.Data.Odbc

Namespace KLTAN13
Public Class 別V印刷11
    Inherits System.Web.UI.Page
    Dim guserid As String       ' ﾕｰｻﾞrｰID
    ''' <summary>
    ''' Filled from the session; it filters tb1.TCD and is written as two digits into gchkkey.
    ''' </summary>
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' Filled from the session; it filters tb1.HCD and also decides how many months stuki goes
    ''' back.
    ''' </summary>
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    Dim gﾈﾝｹﾞﾂ As Date           ' 年月
    ''' <summary>
    ''' Used as the NENDO filter, the gm1 era lookup and the base year for all Wareki columns.
    ''' </summary>
    Dim gﾈﾝﾄﾞ As Date             ' 年度
    Dim gdiv As Integer
    Dim gmenu As String             '  ﾒﾆｭｰ
    Dim gikbn1 As Integer       ' 確定 1:実行 2:更新
    Dim gikbn2 As Integer       '        　1:更新  2:確報
    Dim gikbn3 As Integer       '        　1:更新  2:確報
    Dim gskbn1 As String
    Dim gskbn2 As String
    Dim gskbn3 As String
    Dim gchkkey As String
    Dim gupdchk(8) As String
    ''' <summary>
    ''' Its GetWareki, GetWarekiR and 区分名表示2 results go into the select list as string literals.
    ''' </summary>
    Private cm As New ClsCommon  'クラス"Cls_Common"のインスタンス化
    Dim pm As New ClsCommon.Param_Struct     ' ﾊﾟﾗﾒｰﾀ

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Response.Redirect ends the request by default, so the fields below are not loaded when
        ' the session holds no Param.
        If Session.Item("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = CType(Session.Item("Param"), ClsCommon.Param_Struct)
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
        ' Concatenates fixed-width parts; for gﾈﾝﾄﾞ 2019-04-01, gﾈﾝｹﾞﾂ 2020-03-01, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        ' 13, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ 5 and gdiv 1 it gives "2019" + "202003" + "13" + "005" + "01".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") + gﾈﾝｹﾞﾂ.ToString("yyyyMM") + gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") + gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") + gdiv.ToString("d2")

        Dim sPath As String
        ' Physical path of the application root with a trailing separator; the .rdlc file is
        ' looked up directly in it.
        sPath = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath + "/")

        Dim dba1 As New OdbcDbIf
        Dim ds1 As New DataSet("DataSet1")
        Dim rd1 As New ReportDataSource
        Dim sql1 As String

        sql1 = Sql_Select_Set()

        Try
            dba1.Connect("kokuho")
            '帳簿用データ読込
            ds1 = dba1.ExecuteSql3(sql1, -1)

            ' Reset drops any report definition and data sources left from earlier, so only the
            ' source added below is bound.
            ReportViewer1.Reset()
            ReportViewer1.LocalReport.ReportPath = sPath & "別V印刷11.rdlc"

            ' This name must match the dataset name used inside the .rdlc, or rendering cannot
            ' find its data.
            rd1.Name = "DataSet1"
            rd1.Value = ds1.Tables(0)

            ReportViewer1.LocalReport.DataSources.Add(rd1)

            ' Renders to PDF with no device info; the out values for mime type, encoding,
            ' extension, streams and warnings are discarded.
            Dim PDFBinaryData() As Byte = ReportViewer1.LocalReport.Render("PDF", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(PDFBinaryData)

            '破棄
            ds1.Dispose()
            rd1 = Nothing

            ' Ends the page so no HTML follows the PDF bytes; Response.End raises
            ' ThreadAbortException, which the empty first Catch absorbs so it is not reported as
            ' an error.
            Response.End()

        Catch ex1 As Threading.ThreadAbortException
        Catch ex As Exception
            ' Any other failure, from connecting, querying or rendering, is shown to the user as
            ' an alert.
            JMsgBox("Page_Load", ex.Message)
        Finally
            ' Runs on success, error and the thread abort from Response.End alike, so the
            ' connection does not stay open.
            dba1.Disconnect()
        End Try

    End Sub


    '-------------------------------------------------------------------------------
    '   SQL  select 文の設定    2015/03/14
    '-------------------------------------------------------------------------------
    Private Function Sql_Select_Set() As String
        Dim sSql As String = ""

        ' Columns are aliased with their table prefix so same-named fields, such as TNM from hm1
        ' and tm1, stay distinct for the report.
        sSql = "select "

        sSql += " tb1.TUKI as tb1_TUKI"
        sSql += ",tb1.NENDO as tb1_NENDO"
        sSql += ",tb1.TUKI as tb1_TUKI"
        sSql += ",tb1.TCD as tb1_TCD"
        sSql += ",tb1.HCD as tb1_HCD"
        sSql += ",tb1.V_900 as tb1_V_900"
        sSql += ",tb1.V_901 as tb1_V_901"
        sSql += ",tb1.V_902 as tb1_V_902"
        sSql += ",tb1.V_903 as tb1_V_903"
        sSql += ",tb1.V_1 as tb1_V_1"
        sSql += ",tb1.V_3 as tb1_V_3"
        sSql += ",tb1.V_4 as tb1_V_4"
        sSql += ",tb1.V_5 as tb1_V_5"
        sSql += ",tb1.V_111 as tb1_V_111"
        sSql += ",tb1.V_6 as tb1_V_6"
        sSql += ",tb1.V_12 as tb1_V_12"
        sSql += ",tb1.V_14 as tb1_V_14"
        sSql += ",tb1.V_15 as tb1_V_15"
        sSql += ",tb1.V_16 as tb1_V_16"
        sSql += ",tb1.V_113 as tb1_V_113"
        sSql += ",tb1.V_17 as tb1_V_17"
        sSql += ",tb1.V_23 as tb1_V_23"
        sSql += ",tb1.V_25 as tb1_V_25"
        sSql += ",tb1.V_26 as tb1_V_26"
        sSql += ",tb1.V_27 as tb1_V_27"
        sSql += ",tb1.V_115 as tb1_V_115"
        sSql += ",tb1.V_28 as tb1_V_28"
        sSql += ",tb1.V_34 as tb1_V_34"
        sSql += ",tb1.V_36 as tb1_V_36"
        sSql += ",tb1.V_37 as tb1_V_37"
        sSql += ",tb1.V_38 as tb1_V_38"
        sSql += ",tb1.V_117 as tb1_V_117"
        sSql += ",tb1.V_39 as tb1_V_39"
        sSql += ",tb1.V_45 as tb1_V_45"
        sSql += ",tb1.V_47 as tb1_V_47"
        sSql += ",tb1.V_48 as tb1_V_48"
        sSql += ",tb1.V_49 as tb1_V_49"
        sSql += ",tb1.V_119 as tb1_V_119"
        sSql += ",tb1.V_50 as tb1_V_50"
        sSql += ",tb1.V_56 as tb1_V_56"
        sSql += ",tb1.V_58 as tb1_V_58"
        sSql += ",tb1.V_59 as tb1_V_59"
        sSql += ",tb1.V_60 as tb1_V_60"
        sSql += ",tb1.V_121 as tb1_V_121"
        sSql += ",tb1.V_61 as tb1_V_61"
        sSql += ",tb1.V_67 as tb1_V_67"
        sSql += ",tb1.V_69 as tb1_V_69"
        sSql += ",tb1.V_70 as tb1_V_70"
        sSql += ",tb1.V_71 as tb1_V_71"
        sSql += ",tb1.V_123 as tb1_V_123"
        sSql += ",tb1.V_72 as tb1_V_72"
        sSql += ",tb1.V_51A as tb1_V_51A"
        sSql += ",tb1.V_52A as tb1_V_52A"
        sSql += ",tb1.V_53A as tb1_V_53A"
        sSql += ",tb1.V_54A as tb1_V_54A"
        sSql += ",tb1.V_55A as tb1_V_55A"
        sSql += ",tb1.V_89 as tb1_V_89"
        sSql += ",tb1.V_91 as tb1_V_91"
        sSql += ",tb1.V_92 as tb1_V_92"
        sSql += ",tb1.V_93 as tb1_V_93"
        sSql += ",tb1.V_127 as tb1_V_127"
        sSql += ",tb1.V_94 as tb1_V_94"
        sSql += ",tb1.V_300 as tb1_V_300"
        sSql += ",tb1.V_301 as tb1_V_301"
        sSql += ",tb1.V_302 as tb1_V_302"
        sSql += ",tb1.V_303 as tb1_V_303"
        sSql += ",tb1.V_304 as tb1_V_304"
        sSql += ",tb1.V_305 as tb1_V_305"
        sSql += ",tb1.区分 as tb1_区分"
        sSql += ",tb1.V_91A as tb1_V_91A"
        sSql += ",tb1.V_92A as tb1_V_92A"
        sSql += ",tb1.V_93A as tb1_V_93A"
        sSql += ",tb1.V_94A as tb1_V_94A"
        sSql += ",tb1.V_95A as tb1_V_95A"
        sSql += ",tb1.V_96A as tb1_V_96A"
        sSql += ",tb1.V_97A as tb1_V_97A"
        sSql += ",tb1.V_98A as tb1_V_98A"
        sSql += ",tb1.V_56A as tb1_V_56A"
        sSql += ",tb1.V_57A as tb1_V_57A"
        sSql += ",tb1.V_58A as tb1_V_58A"
        sSql += ",tb1.V_59A as tb1_V_59A"
        sSql += ",tb1.V_60A as tb1_V_60A"

        ' Era-style year labels are computed here and sent as constant columns, with spaces
        ' removed, so every row carries the same captions.
        sSql += ",'" + cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") + "' as Wareki"
        sSql += ",'" + cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki1"
        sSql += ",'" + cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki2"
        sSql += ",'" + cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki3"
        sSql += ",'" + cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki4"
        sSql += ",'" + cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki5"

        ' The Wareki01 to Wareki05 columns mirror Wareki1 to Wareki5, going back one to five years
        ' from gﾈﾝﾄﾞ instead of forward.
        sSql += ",'" + cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki01"
        sSql += ",'" + cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki02"
        sSql += ",'" + cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki03"
        sSql += ",'" + cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki04"
        sSql += ",'" + cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki05"


        sSql += ", hm1.TNM as hm1_TNM"
        sSql += ", hm1.HNM as hm1_HNM"
        sSql += ", tm1.TNM as tm1_TNM"
        '20201130修正
        sSql += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"


        ' Each gm alias is the GENGO row whose date range contains gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ or stuki
        ' respectively; with no match, the left join leaves these columns null.
        sSql += ", gm1.GENGO as gm1_GENGO"
        sSql += ", gm1.SDATE as gm1_SDATE"
        sSql += ", gm2.GENGO as gm2_GENGO"
        sSql += ", gm2.SDATE as gm2_SDATE"
        sSql += ", gm3.GENGO as gm3_GENGO"
        sSql += ", gm3.SDATE as gm3_SDATE"
        ' The category name comes from gikbn1 and gﾈﾝｹﾞﾂ and is also embedded as a literal.
        sSql += ",'" + cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) + "' as 区分名"
        '↓直前月をストアド処理セット　20220830
        Dim stuki As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' stuki is three months before gﾈﾝｹﾞﾂ when gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ is 0, 999 or in 1 to 299 (And
        ' binds tighter than Or), and two months before otherwise. For gﾈﾝｹﾞﾂ 2020-06-01 it is
        ' 2020-03-01 for 150 and 2020-04-01 for 500.
        sSql += ",'" + stuki + "' as stuki"

        sSql += " from 別表V as tb1"
        ' Left joins keep every 別表V row even when no master row matches; the name columns are then
        ' null.
        sSql += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        sSql += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' SDATE and EDATE are compared with yyyyMMdd strings, so this lookup depends on that
        ' fixed-width format ordering like the dates themselves.
        sSql += " left join GENGO as gm1 on gm1.SDATE <= '" + gﾈﾝﾄﾞ.ToString("yyyyMMdd") + "' AND gm1.EDATE >= '" + gﾈﾝﾄﾞ.ToString("yyyyMMdd") + "'"
        sSql += " left join GENGO as gm2 on gm2.SDATE <= '" + gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") + "' AND gm2.EDATE >= '" + gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") + "'"
        sSql += " left join GENGO as gm3 on gm3.SDATE <= '" + stuki.ToString("yyyyMMdd") + "' AND gm3.EDATE >= '" + stuki.ToString("yyyyMMdd") + "'"

        ' HCD must equal the session value and also lie between 1 and 887, so an insurer number
        ' outside that range returns no rows. Only rows whose 区分 equals gikbn1 for the chosen
        ' month and year are read.
        sSql += "  where tb1.TCD =  " + gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() + "   and   tb1.HCD =  " + gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() + "   and   tb1.HCD between 001 and 887   and   tb1.TUKI =  '" + gﾈﾝｹﾞﾂ + "'   and   tb1.NENDO =  '" + gﾈﾝﾄﾞ + "'   and   tb1.区分 =  " + gikbn1.ToString()

        sSql += " ORDER BY tb1.hcd "

        sSql += ";"
        Return sSql
    End Function

    '-------------------------------------------------------------------------------
    '   メッセージ表示処理
    '-------------------------------------------------------------------------------
    Private Sub JMsgBox(pMsg1 As String, pMsg2 As String)
        Dim s As String
        s = "<script language=javascript>"
        ' Both messages go through JavaScriptStringEncode, so quotes or line breaks in an
        ' exception message cannot close the alert string. The \n puts them on separate lines.
        s = s + "alert('" + HttpUtility.JavaScriptStringEncode(pMsg1) + "\n" + HttpUtility.JavaScriptStringEncode(pMsg2) + "');"
        s = s + "<" & "/script>"
        Response.Write(s)
    End Sub
End Class
End Namespace
