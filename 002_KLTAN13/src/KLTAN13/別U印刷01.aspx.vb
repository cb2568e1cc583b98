' Renders one 別表U record as a PDF report and sends it as the page response. Page_Load first copies
' the session's Param_Struct into page fields, then calls Sql_Select_Set to build one SELECT from
' those fields. It runs that query over ODBC, binds the first result table to 別U印刷01.rdlc and
' writes the rendered bytes out. Errors other than a thread abort become a browser alert via
' JMsgBox, and the connection is always closed in Finally.
Imports System.Math
Imports System.Data.Odbc
Imports System.Threading
Imports Microsoft.VisualBasic

Imports iTextSharp.text
Imports iTextSharp.text.pdf

Namespace KLTAN13
Public Class 別U印刷01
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

    Private cm As New ClsCommon
    Private pm As New ClsCommon.Param_Struct

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim gsPath As String

        Dim db_DAL As OdbcDbIf
        Dim ds As DataSet
        Dim rds As Microsoft.Reporting.WebForms.ReportDataSource

        Dim strSQL As String


        ' Without session parameters the user is sent to the login page; Response.Redirect(url)
        ' ends the response, so nothing below runs.
        If Session("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            Me.pm = CType(Session("Param"), ClsCommon.Param_Struct)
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

        ' Key layout is the year of gﾈﾝﾄﾞ, the year and month of gﾈﾝｹﾞﾂ, a two-digit prefecture, a
        ' three-digit insurer and a two-digit gdiv; for example 2020, 2021-03, 1, 5 and 0 give
        ' "20202021030100500".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") + gﾈﾝｹﾞﾂ.ToString("yyyyMM") + gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") + gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") + gdiv.ToString("d2")
        'レポートファイルのパス
        gsPath = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath & "/")


        db_DAL = New OdbcDbIf
        ds = New DataSet("DataSet1")
        rds = New Microsoft.Reporting.WebForms.ReportDataSource

        'SQL分の作成
        strSQL = Sql_Select_Set()

        Try
            '実行時のコード
            db_DAL.Connect("kokuho")
            ' The query result replaces the empty DataSet created above.
            ds = db_DAL.ExecuteSql3(strSQL)

            ReportViewer1.Reset()
            'データファイル名
            ReportViewer1.LocalReport.ReportPath = gsPath + "別U印刷01.rdlc"

            'データソースの作成
            rds.Name = "DataSet1"
            ' Only the first result table is bound, and the name DataSet1 must match the data set
            ' that the .rdlc file expects.
            rds.Value = ds.Tables(0)
            ReportViewer1.LocalReport.DataSources.Add(rds)

            'PDFの場合
            Dim bytes As Byte() = ReportViewer1.LocalReport.Render("PDF")

            'WEBページとして表示
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(bytes)

            ' Response.End throws ThreadAbortException, so the two cleanup lines after it are
            ' skipped; the empty catch below swallows that abort.
            Response.End()

            ds.Dispose()
            rds = Nothing

        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            ' The alert script is appended to whatever was already written to the response.
            Call JMsgBox("Page_Load", ex.Message)
        Finally
            ' Runs on success, on error and after the abort raised by Response.End.
            db_DAL.Disconnect()
        End Try

    End Sub

    ''' <summary>
    ''' Builds the whole statement by concatenating the page fields and strings from ClsCommon into
    ''' the SQL text. Every constant column it adds has the same value on each row.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        Dim sql As String = ""

        '（直近の）該当年月データ
        sql = "select "
        sql += " tb1.TUKI as tb1_TUKI"
        sql += ",tb1.U_21 as tb1_U_21"
        sql += ",tb1.U_26 as tb1_U_26"
        sql += ",tb1.U_27 as tb1_U_27"
        sql += ",tb1.U_28 as tb1_U_28"
        sql += ",tb1.U_29 as tb1_U_29"
        sql += ",tb1.U_30 as tb1_U_30"
        sql += ",tb1.U_31 as tb1_U_31"
        sql += ",tb1.U_32 as tb1_U_32"
        sql += ",tb1.U_33 as tb1_U_33"
        sql += ",tb1.U_34 as tb1_U_34"
        sql += ",tb1.U_35 as tb1_U_35"
        sql += ",tb1.U_36 as tb1_U_36"
        sql += ",tb1.U_37 as tb1_U_37"
        sql += ",tb1.U_38 as tb1_U_38"
        sql += ",tb1.U_39 as tb1_U_39"
        sql += ",tb1.U_40 as tb1_U_40"
        sql += ",tb1.U_41 as tb1_U_41"
        sql += ",tb1.U_42 as tb1_U_42"
        sql += ",tb1.U_43 as tb1_U_43"
        sql += ",tb1.U_48 as tb1_U_48"
        sql += ",tb1.U_49 as tb1_U_49"
        sql += ",tb1.U_50 as tb1_U_50"
        sql += ",tb1.U_51 as tb1_U_51"
        sql += ",tb1.U_55 as tb1_U_55"
        sql += ",tb1.U_56 as tb1_U_56"
        sql += ",tb1.U_60 as tb1_U_60"
        sql += ",tb1.U_61 as tb1_U_61"
        sql += ",tb1.U_66 as tb1_U_66"
        sql += ",tb1.U_75 as tb1_U_75"
        sql += ",tb1.U_91 as tb1_U_91"
        sql += ",tb1.U_900 as tb1_U_900"
        sql += ",tb1.U_901 as tb1_U_901"
        sql += ",tb1.U_902 as tb1_U_902"
        sql += ",tb1.U_903 as tb1_U_903"
        '（追加）
        sql += ",tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TUKI as tb1_TUKI"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.U_44 as tb1_U_44"
        sql += ",tb1.U_45 as tb1_U_45"
        sql += ",tb1.U_46 as tb1_U_46"
        sql += ",tb1.U_47 as tb1_U_47"
        sql += ",tb1.U_1 as tb1_U_1"
        sql += ",tb1.U_2 as tb1_U_2"
        sql += ",tb1.U_3 as tb1_U_3"
        sql += ",tb1.U_4 as tb1_U_4"
        sql += ",tb1.U_5 as tb1_U_5"

        sql += ",tb1.U_92 as tb1_U_92"
        sql += ",tb1.U_93 as tb1_U_93"
        sql += ",tb1.U_94 as tb1_U_94"
        sql += ",tb1.U_95 as tb1_U_95"
        sql += ",tb1.U_71 as tb1_U_71"
        sql += ",tb1.U_72 as tb1_U_72"
        sql += ",tb1.U_73 as tb1_U_73"
        sql += ",tb1.U_74 as tb1_U_74"

        sql += ",tb1.U_81 as tb1_U_81"
        sql += ",tb1.U_82 as tb1_U_82"
        sql += ",tb1.U_83 as tb1_U_83"
        sql += ",tb1.U_84 as tb1_U_84"
        sql += ",tb1.U_85 as tb1_U_85"

        '和暦
        sql += ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        ' Wareki1 to Wareki5 hold the GetWarekiR strings for gﾈﾝﾄﾞ plus one to five years, and
        ' Wareki01 to Wareki05 hold them for minus one to five years. Spaces are stripped from
        ' each, and only Wareki uses GetWareki.
        sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"

        sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"

        sql += ", hm1.TNM as hm1_TNM" '都道府県名
        sql += ", hm1.HNM as hm1_HNM" '保険者名
        sql += ", tm1.TNM as tm1_TNM" '都道府県名
        ' Prefers oldhcd when it is positive; to_char with 'FM000' zero-pads to three digits
        ' without a sign space, so hcd 7 with oldhcd 0 gives "007".
        sql += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd" '保険者番号

        sql += ", gm1.GENGO as gm1_GENGO" '現在の元号
        sql += ", gm1.SDATE as gm1_SDATE" '開始日

        sql += ", gm2.GENGO as gm2_GENGO" '現在の元号
        sql += ", gm2.SDATE as gm2_SDATE" '開始日

        sql += ", gm3.GENGO as gm3_GENGO" '提出期日の元号
        sql += ", gm3.SDATE as gm3_SDATE" '開始日

        '提出期日
        Dim stuki As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' The date is embedded through VB's default Date-to-String conversion, so its text follows
        ' the current culture.
        sql += ",'" & stuki & "' as stuki"


        sql += " from 別表U as tb1"
        '都道府県名
        sql += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        sql += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' Each GENGO join picks the rows whose SDATE..EDATE range contains a date written as
        ' yyyyMMdd text, where string order equals date order. gm1 uses gﾈﾝﾄﾞ, gm2 uses gﾈﾝｹﾞﾂ and
        ' gm3 uses the submission date.
        sql += " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        sql += " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        sql += " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"


        ' TUKI is compared with the default string form of gﾈﾝｹﾞﾂ, while TCD and HCD are compared
        ' as bare numbers.
        sql += "  where tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "' "
        sql += "  and   tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & " "
        sql += "  and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString()

        ' The literals are numeric, so together with the HCD filter above only insurer numbers 1
        ' to 887 can return rows.
        sql += "  and   tb1.HCD between 001 and 887"

        sql += " ORDER BY tb1.hcd "
        sql += ";"

        Return sql
    End Function

    ''' <summary>
    ''' Both message parts are JavaScript-string-encoded, so quotes or line breaks in an exception
    ''' message stay inside the alert literal; the \n between them is the JavaScript newline escape.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim msg As String
        msg = "<script language=javascript>"
        msg += "alert('" + System.Web.HttpUtility.JavaScriptStringEncode(pMsg1) + "\n" + System.Web.HttpUtility.JavaScriptStringEncode(pMsg2) + "');"
        msg += "<" & "/script>"
        Response.Write(msg)
    End Sub

End Class
End Namespace
