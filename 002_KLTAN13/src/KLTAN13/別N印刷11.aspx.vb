' Produces a PDF of the 別表N rows for the prefecture, insurer, month and 区分 held in the session
' parameters. Page_Load copies the session Param_Struct into page fields. Sql_Select_Set turns
' those fields into one SELECT that also carries era labels and a period date as constant columns.
' The result's first table feeds the local report 別N印刷11.rdlc, and the rendered bytes become the
' whole response. Ordinary errors are shown as a browser alert through JMsgBox, and the database
' connection is closed in Finally.
Imports System
Imports System.Threading
Imports System.Web.UI.WebControls.WebControl
Imports System.Data
Imports System.Data.OleDb
Imports Microsoft.Reporting.WebForms

Namespace KLTAN13
Public Class 別N印刷11
    Inherits System.Web.UI.Page

    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents ScriptManager1 As Global.System.Web.UI.ScriptManager
    Protected WithEvents ReportViewer1 As Global.Microsoft.Reporting.WebForms.ReportViewer
    Protected WithEvents ObjectDataSource1 As Global.System.Web.UI.WebControls.ObjectDataSource

    ''' <summary>
    ''' Per-request copies of the session parameters; Sql_Select_Set reads them, so Page_Load must
    ''' fill them before calling it.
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
    Dim gchkkey As String
    Dim gupdchk(8) As String

    Dim cm As New ClsCommon
    ''' <summary>
    ''' Replaced by the session value in Page_Load before any of its fields are read.
    ''' </summary>
    Dim pm As New ClsCommon.Param_Struct

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim SvRptPath As String
        Dim objDb As OdbcDbIf
        Dim sqlstr As String
        Dim klds As DataSet
        Dim rsv As ReportDataSource

        ' A missing Param means the session has expired; Response.Redirect ends the request here,
        ' so the code below runs only with a session value.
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

        ' Example: a fiscal-year date in 2020, month 2021-03, prefecture 5, insurer 12 and div 1
        ' give "2020"+"202103"+"05"+"012"+"01" = "20202021030501201"; d2 and d3 pad to at least
        ' that many digits.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        'レポートのローカルパスを取得
        SvRptPath = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath & "/")

        objDb = New OdbcDbIf

        'レポート用データセット作成
        klds = New DataSet("DataSet1")
        rsv = New Microsoft.Reporting.WebForms.ReportDataSource

        ' The query is built before the Try, so an exception raised while building it skips both
        ' the alert and the Disconnect in Finally.
        sqlstr = Sql_Select_Set()

        Try

            objDb.Connect("kokuho")
            ' The report binds only Tables(0) of the returned DataSet.
            klds = objDb.ExecuteSql3(sqlstr, -1)

            '保険者マスタ印刷
            ReportViewer1.Reset()
            ' Reset drops any earlier report definition and data sources before the path is set;
            ' the .rdlc is looked up in the application's root folder.
            ReportViewer1.LocalReport.ReportPath = SvRptPath & "別N印刷11.rdlc"

            ' This name has to match the dataset name declared in the .rdlc, or the report cannot
            ' find its data.
            rsv.Name = "DataSet1"
            rsv.Value = klds.Tables(0)
            ReportViewer1.LocalReport.DataSources.Add(rsv)

            Dim renderBytes() As Byte
            ' Renders the whole report to PDF in memory; device settings and the returned metadata
            ' are left unused.
            renderBytes = ReportViewer1.LocalReport.Render("PDF", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(renderBytes)
            ' Response.End stops the request by raising ThreadAbortException, which the first
            ' Catch swallows so that a successful print is not reported as an error.
            Response.End()

            klds.Dispose()
            rsv = Nothing

        Catch ex As Threading.ThreadAbortException

        Catch ex As Exception

            ' Any other failure is shown to the user as a JavaScript alert headed by the method
            ' name.
            JMsgBox("Page_Load", ex.Message)

        Finally
            ' Runs on success, on abort and on error alike, so the connection opened by Connect is
            ' released.
            objDb.Disconnect()
        End Try

    End Sub

    Private Function Sql_Select_Set() As String

        Dim sqlstr As String = ""

        Sql_Select_Set = ""

        sqlstr = "select "
        '別表N
        sqlstr += " tb1.TUKI as tb1_TUKI"
        sqlstr += ",tb1.N_2 as tb1_N_2"
        sqlstr += ",tb1.N_3 as tb1_N_3"
        sqlstr += ",tb1.N_4 as tb1_N_4"
        sqlstr += ",tb1.N_5 as tb1_N_5"
        sqlstr += ",tb1.N_12 as tb1_N_12"
        sqlstr += ",tb1.N_13 as tb1_N_13"
        sqlstr += ",tb1.N_14 as tb1_N_14"
        sqlstr += ",tb1.N_15 as tb1_N_15"
        sqlstr += ",tb1.N_22 as tb1_N_22"
        sqlstr += ",tb1.N_23 as tb1_N_23"
        sqlstr += ",tb1.N_24 as tb1_N_24"
        sqlstr += ",tb1.N_25 as tb1_N_25"
        sqlstr += ",tb1.N_32 as tb1_N_32"
        sqlstr += ",tb1.N_33 as tb1_N_33"
        sqlstr += ",tb1.N_34 as tb1_N_34"
        sqlstr += ",tb1.N_35 as tb1_N_35"
        sqlstr += ",tb1.N_42 as tb1_N_42"
        sqlstr += ",tb1.N_43 as tb1_N_43"
        sqlstr += ",tb1.N_44 as tb1_N_44"
        sqlstr += ",tb1.N_45 as tb1_N_45"
        sqlstr += ",tb1.N_52 as tb1_N_52"
        sqlstr += ",tb1.N_53 as tb1_N_53"
        sqlstr += ",tb1.N_54 as tb1_N_54"
        sqlstr += ",tb1.N_55 as tb1_N_55"
        sqlstr += ",tb1.N_62 as tb1_N_62"
        sqlstr += ",tb1.N_63 as tb1_N_63"
        sqlstr += ",tb1.N_64 as tb1_N_64"
        sqlstr += ",tb1.N_65 as tb1_N_65"
        sqlstr += ",tb1.N_41A as tb1_N_41A"
        sqlstr += ",tb1.N_42A as tb1_N_42A"
        sqlstr += ",tb1.N_43A as tb1_N_43A"
        sqlstr += ",tb1.N_44A as tb1_N_44A"
        sqlstr += ",tb1.N_82 as tb1_N_82"
        sqlstr += ",tb1.N_83 as tb1_N_83"
        sqlstr += ",tb1.N_84 as tb1_N_84"
        sqlstr += ",tb1.N_85 as tb1_N_85"
        sqlstr += ",tb1.N_900 as tb1_N_900"
        sqlstr += ",tb1.N_901 as tb1_N_901"
        sqlstr += ",tb1.N_902 as tb1_N_902"
        sqlstr += ",tb1.N_903 as tb1_N_903"
        sqlstr += ",tb1.NENDO as tb1_NENDO"
        sqlstr += ",tb1.TUKI as tb1_TUKI"
        sqlstr += ",tb1.TCD as tb1_TCD"
        sqlstr += ",tb1.HCD as tb1_HCD"
        sqlstr += ",tb1.区分 as tb1_区分"
        sqlstr += ",tb1.N_102 as tb1_N_102"
        sqlstr += ",tb1.N_103 as tb1_N_103"
        sqlstr += ",tb1.N_104 as tb1_N_104"
        sqlstr += ",tb1.N_105 as tb1_N_105"
        sqlstr += ",tb1.N_111 as tb1_N_111"
        sqlstr += ",tb1.N_112 as tb1_N_112"
        sqlstr += ",tb1.N_113 as tb1_N_113"
        sqlstr += ",tb1.N_114 as tb1_N_114"
        sqlstr += ",tb1.N_115 as tb1_N_115"
        'CG5
        sqlstr += ",tb1.N_91A as tb1_N_91A"
        sqlstr += ",tb1.N_92A as tb1_N_92A"
        sqlstr += ",tb1.N_93A as tb1_N_93A"
        sqlstr += ",tb1.N_94A as tb1_N_94A"
        sqlstr += ",tb1.N_45A as tb1_N_45A"
        sqlstr += ",tb1.N_46A as tb1_N_46A"
        sqlstr += ",tb1.N_47A as tb1_N_47A"
        sqlstr += ",tb1.N_48A as tb1_N_48A"
        sqlstr += ",tb1.N_101A as tb1_N_101A"
        sqlstr += ",tb1.N_102A as tb1_N_102A"
        sqlstr += ",tb1.N_103A as tb1_N_103A"
        sqlstr += ",tb1.N_104A as tb1_N_104A"
        sqlstr += ",tb1.N_105A as tb1_N_105A"
        sqlstr += ",tb1.N_106A as tb1_N_106A"
        sqlstr += ",tb1.N_107A as tb1_N_107A"

        ' Era labels are computed here and embedded as string literals, so every returned row
        ' carries the same values. Spaces are stripped, and Wareki1..5 and Wareki01..05 use the
        ' fiscal-year date shifted forward and back by one to five years.
        sqlstr += ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        sqlstr += ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", 1, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki1"
        sqlstr += ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", 2, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki2"
        sqlstr += ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", 3, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki3"
        sqlstr += ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", 4, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki4"
        sqlstr += ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", 5, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki5"
        sqlstr += ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -1, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki01"
        sqlstr += ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -2, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki02"
        sqlstr += ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -3, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki03"
        sqlstr += ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -4, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki04"
        sqlstr += ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -5, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki05"

        '保険者マスタ
        sqlstr += ", hm1.TNM as hm1_TNM"
        sqlstr += ", hm1.HNM as hm1_HNM"
        '都道府県名取得
        sqlstr += ", tm1.TNM as tm1_TNM"
        '保険者番号
        sqlstr += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        '元号取得
        sqlstr += ", gm1.GENGO as gm1_GENGO"
        ' Each GENGO join matches the era whose SDATE..EDATE range contains a date written as
        ' yyyyMMdd text: gm1 uses the fiscal-year date, gm2 the target month and gm3 the period
        ' date dt1. These joins do not reference tb1, and as left joins they leave the era columns
        ' null when no range matches.
        sqlstr += ", gm1.SDATE as gm1_SDATE"
        '元号取得
        sqlstr += ", gm2.GENGO as gm2_GENGO"
        sqlstr += ", gm2.SDATE as gm2_SDATE"
        '元号取得
        sqlstr += ", gm3.GENGO as gm3_GENGO"
        sqlstr += ", gm3.SDATE as gm3_SDATE"

        '区分名取得
        sqlstr += ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"
        '区分年月取得
        Dim dt1 As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' dt1 goes back three months for insurer numbers 1–299, 0 or 999, and two months
        ' otherwise. With month 2021-06-01, insurer 100 gives 2021-03-01 and insurer 300 gives
        ' 2021-04-01. The date is embedded in the current culture's date format.
        sqlstr += ",'" & dt1 & "' as stuki"


        '請求テーブル
        sqlstr += " from 別表N as tb1"
        '保険者テーブル
        sqlstr += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        '都道府県名取得
        sqlstr += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        '元号マスタ
        sqlstr += " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        '元号マスタ
        sqlstr += " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        '元号マスタ
        sqlstr += " left join GENGO as gm3 on gm3.SDATE <= '" & dt1.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & dt1.ToString("yyyyMMdd") & "'"


        '共通
        sqlstr += "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " "
        ' Together, the HCD equality and the 001–887 range mean that an insurer number of 0, of
        ' 999 or above 887 returns no rows and an empty report.
        sqlstr += "  and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " "
        sqlstr += "  and   tb1.HCD between 001 and 887 "
        ' The month is turned into text by VB's implicit Date-to-String conversion, so the match
        ' depends on the current culture's date format agreeing with how TUKI is stored.
        sqlstr += "  and   tb1.TUKI =  " & "'" & gﾈﾝｹﾞﾂ & "'" & " "
        sqlstr += "  and   tb1.区分 =  " & gikbn1.ToString


        sqlstr += " ORDER BY tb1.hcd "
        sqlstr += ";"


        Sql_Select_Set = sqlstr

    End Function

    ''' <summary>
    ''' Writes an alert script into the response. JavaScriptStringEncode escapes quotes and line
    ''' breaks so both messages fit inside the single-quoted literal, and the literal \n puts them
    ''' on separate lines of the alert.
    ''' </summary>
    Private Shadows Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)

        Dim Msg As String

        Msg = "<script language=javascript>"
        Msg = Msg & "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        Msg = Msg & "<" & "/script>"

        Response.Write(Msg)
    End Sub

End Class
End Namespace
