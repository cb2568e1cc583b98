' Renders 集N印刷22.rdlc to PDF and writes it as the entire response. Page_Load copies the session
' parameter into fields, calls Sql_Select_Set, binds the first table of the result as DataSet1,
' renders, and ends the response. The query has the same shape as the one in 集N印刷21, except that
' its select list omits the N_101A to N_107A columns. Errors surface through JMsgBox, and
' Disconnect runs in the Finally.
Imports System.Drawing.Printing
Imports System.Data.Odbc
Imports Microsoft.Reporting.WebForms
Imports System.Data

Namespace KLTAN13
Public Class 集N印刷22
    Inherits System.Web.UI.Page

    Private guserid As String

    ''' <summary>
    ''' Set from the session parameter on each load. From this group, Sql_Select_Set reads
    ''' gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, gﾈﾝﾄﾞ, gikbn1, g年月1, g年月2 and g種別.
    ''' </summary>
    Private gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Private gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    Private gﾈﾝｹﾞﾂ As Date
    Private gﾈﾝﾄﾞ As Date
    Private gdiv As Integer
    Private gmenu As String
    Private gikbn1 As Integer
    Private gikbn2 As Integer
    Private gikbn3 As Integer
    Private gskbn1 As String
    Private gskbn2 As String
    Private gskbn3 As String
    Private g年月1 As Date
    Private g年月2 As Date
    Private g種別 As String

    Private gchkkey As String
    Private gupdchk(8) As String
    ''' <summary>
    ''' Provides GetWareki, GetWarekiR and 区分名表示2, whose returned strings are placed directly into
    ''' the select list.
    ''' </summary>
    Private cm As New ClsCommon
    Private pm As New ClsCommon.Param_Struct

    '******************************************************************************
    'クラス名       :集N印刷22
    '
    '処理概要       :集N印刷帳票
    '
    'パラメータ     :なし
    '
    '返り値         :なし
    '******************************************************************************

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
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

        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") + gﾈﾝｹﾞﾂ.ToString("yyyyMM") + _
                  gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") + gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") + gdiv.ToString("d2")

        ' Physical path of the application root, to which the rdlc file name is appended.
        Dim ReportPath As String = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath + "/")
        Dim db1 As New OdbcDbIf
        Dim dsu As New DataSet("DataSet1")
        Dim rd1 As New ReportDataSource
        Dim sql As String

        sql = Sql_Select_Set()

        Try

            db1.Connect("kokuho")

            dsu = db1.ExecuteSql3(sql, -1)

            '　レポート初期化
            ReportViewer1.Reset()

            ' Reset just above clears any report definition and data sources left on the control,
            ' so only the source added below is bound.
            ReportViewer1.LocalReport.ReportPath = ReportPath + "集N印刷22.rdlc"

            rd1.Name = "DataSet1"
            rd1.Value = dsu.Tables(0)

            ReportViewer1.LocalReport.DataSources.Add(rd1)

            'PDF形式でレンダリング
            Dim bytes As Byte() = ReportViewer1.LocalReport.Render("PDF")

            'レスポンスに書き込み
            Response.ContentType = "Application/pdf"
            ' Render("PDF") returns the complete document as a byte array, which becomes the raw
            ' response body.
            Response.BinaryWrite(bytes)

            dsu.Dispose()
            rd1 = Nothing

            'レポート出力
            Response.End()

        Catch ex As System.Threading.ThreadAbortException
            'Response.Redirect終了処理
        Catch ex As Exception

            ' Any other failure, whether from Connect, the query or rendering, writes an alert
            ' script into the response.
            Call JMsgBox("Page_Load", ex.Message)

        Finally
            db1.Disconnect()
        End Try
    End Sub

    Private Function Sql_Select_Set() As String

        Dim sql As String = ""
        sql = "select "
        sql += " tb1.TUKI as tb1_TUKI"
        sql += ",tb1.N_2 as tb1_N_2"
        sql += ",tb1.N_3 as tb1_N_3"
        sql += ",tb1.N_4 as tb1_N_4"
        sql += ",tb1.N_5 as tb1_N_5"
        sql += ",tb1.N_12 as tb1_N_12"
        sql += ",tb1.N_13 as tb1_N_13"
        sql += ",tb1.N_14 as tb1_N_14"
        sql += ",tb1.N_15 as tb1_N_15"
        sql += ",tb1.N_22 as tb1_N_22"
        sql += ",tb1.N_23 as tb1_N_23"
        sql += ",tb1.N_24 as tb1_N_24"
        sql += ",tb1.N_25 as tb1_N_25"
        sql += ",tb1.N_32 as tb1_N_32"
        sql += ",tb1.N_33 as tb1_N_33"
        sql += ",tb1.N_34 as tb1_N_34"
        sql += ",tb1.N_35 as tb1_N_35"
        sql += ",tb1.N_42 as tb1_N_42"
        sql += ",tb1.N_43 as tb1_N_43"
        sql += ",tb1.N_44 as tb1_N_44"
        sql += ",tb1.N_45 as tb1_N_45"
        sql += ",tb1.N_52 as tb1_N_52"
        sql += ",tb1.N_53 as tb1_N_53"
        sql += ",tb1.N_54 as tb1_N_54"
        sql += ",tb1.N_55 as tb1_N_55"
        sql += ",tb1.N_62 as tb1_N_62"
        sql += ",tb1.N_63 as tb1_N_63"
        sql += ",tb1.N_64 as tb1_N_64"
        sql += ",tb1.N_65 as tb1_N_65"
        sql += ",tb1.N_41A as tb1_N_41A"
        sql += ",tb1.N_42A as tb1_N_42A"
        sql += ",tb1.N_43A as tb1_N_43A"
        sql += ",tb1.N_44A as tb1_N_44A"
        sql += ",tb1.N_82 as tb1_N_82"
        sql += ",tb1.N_83 as tb1_N_83"
        sql += ",tb1.N_84 as tb1_N_84"
        sql += ",tb1.N_85 as tb1_N_85"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.区分 as tb1_区分"
        sql += ",tb1.N_102 as tb1_N_102"
        sql += ",tb1.N_103 as tb1_N_103"
        sql += ",tb1.N_104 as tb1_N_104"
        sql += ",tb1.N_105 as tb1_N_105"
        sql += ",tb1.N_111 as tb1_N_111"
        sql += ",tb1.N_112 as tb1_N_112"
        sql += ",tb1.N_113 as tb1_N_113"
        sql += ",tb1.N_114 as tb1_N_114"
        sql += ",tb1.N_115 as tb1_N_115"
        sql += ",tb1.N_91A as tb1_N_91A"
        sql += ",tb1.N_92A as tb1_N_92A"
        sql += ",tb1.N_93A as tb1_N_93A"
        sql += ",tb1.N_94A as tb1_N_94A"
        sql += ",tb1.N_45A as tb1_N_45A"
        sql += ",tb1.N_46A as tb1_N_46A"
        sql += ",tb1.N_47A as tb1_N_47A"
        sql += ",tb1.N_48A as tb1_N_48A"
        sql += ",tb1.N_61A as tb1_N_61A"
        sql += ",tb1.N_62A as tb1_N_62A"
        sql += ",tb1.N_63A as tb1_N_63A"
        sql += ",tb1.N_64A as tb1_N_64A"

        ' The GetWareki text is a constant column, so every returned row carries the same value.
        sql += ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        sql += ",'" & Replace(g種別, "'", "''") & "' as 種別"
        sql += ",'" & cm.GetWarekiR(g年月1).Replace(" ", "") & "年" & g年月1.ToString("M月") & "' as 年月1"
        sql += ",'" & cm.GetWarekiR(g年月2).Replace(" ", "") & "年" & g年月2.ToString("M月") & "' as 年月2"


        sql += ", hm1.TNM as hm1_TNM"
        sql += ", hm1.HNM as hm1_HNM"
        sql += ", tm1.TNM as tm1_TNM"
        sql += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        sql += ", gm1.GENGO as gm1_GENGO"
        sql += ", gm1.SDATE as gm1_SDATE"
        sql += ", gm2.GENGO as gm2_GENGO"
        sql += ", gm2.SDATE as gm2_SDATE"
        sql += ", gm3.GENGO as gm3_GENGO"
        sql += ", gm3.SDATE as gm3_SDATE"

        ' The 区分名表示2 result is placed between quotes unchanged.
        sql += ",'" & cm.区分名表示2(CInt(gikbn1), CDate(gﾈﾝｹﾞﾂ)) & "' as 区分名"

        ' When gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ is 0, 999 or between 1 and 299, stuki is three months before gﾈﾝｹﾞﾂ;
        ' otherwise it is two months before.
        Dim stuki As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, _
                                DateAdd("m", -3, gﾈﾝｹﾞﾂ), _
                                DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' stuki is turned into text by the default Date-to-String conversion, so this column
        ' follows the current culture, unlike the yyyyMMdd form used in the gm3 join.
        sql += ",'" & stuki & "' as stuki"

        sql += " from 別表集N as tb1"
        ' The left joins keep every 別表集N row, and the hm1 and tm1 columns come back null when no
        ' master row matches.
        sql += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        sql += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' gm1, gm2 and gm3 pick the GENGO rows whose span contains gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ and stuki
        ' respectively.
        sql += " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        sql += " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        sql += " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"

        sql += "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString()
        sql += "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString()
        sql += "   and   tb1.区分 =  " & gikbn1.ToString()

        sql += " ORDER BY tb1.hcd "

        sql += ";"

        Return (sql)

    End Function

    ''' <summary>
    ''' Writes an inline script that shows both texts in one alert, on two lines.
    ''' JavaScriptStringEncode escapes quotes and control characters so the texts stay inside the
    ''' literal. The "\n" reaches the browser as a backslash-n escape, which JavaScript turns into a
    ''' line break.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim s As String = "<script language=javascript>"
        s += "alert('" + HttpUtility.JavaScriptStringEncode(pMsg1) + "\n" + HttpUtility.JavaScriptStringEncode(pMsg2) + "');"
        s += "<" & "/script>"
        Response.Write(s)
    End Sub

End Class
End Namespace
