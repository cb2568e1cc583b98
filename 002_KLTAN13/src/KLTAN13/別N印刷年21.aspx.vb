' Renders a report as a PDF written straight into the HTTP response. Page_Load needs the parameter
' structure held in session, copies its values into the page fields, and then Sql_Select_Set
' builds one query from those fields over 別表N年, joined to the insurer, prefecture and GENGO
' tables. The result table becomes data source DataSet1 of the report file in the application
' root. That report is rendered to PDF bytes and the response is ended. Any other exception is
' shown to the browser as an alert through JMsgBox.
Imports System.Web
Imports System.Web.UI
Imports Microsoft.Reporting.WebForms
Imports System.Data

Namespace KLTAN13
Partial Public Class 別N印刷年21
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' These fields are filled from the session structure on every load, and Sql_Select_Set reads
    ''' them, so it must run only after that copy.
    ''' </summary>
    Private guserid As String
    Private gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer ''//都道府県番号
    Private gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer ''//保険者番号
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
    Private gchkkey As String
    ''' <summary>
    ''' Nine elements, indexes 0 to 8.
    ''' </summary>
    Private gupdchk(8) As String
    ''' <summary>
    ''' cm supplies the era strings and the 区分名 text that are embedded in the query.
    ''' </summary>
    Dim cm As New ClsCommon
    ''' <summary>
    ''' pm is replaced by the session value as soon as one exists.
    ''' </summary>
    Dim pm As New ClsCommon.Param_Struct

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' With no session parameters the user is sent to the login page with mode=timeout.
        ' Response.Redirect ends the response by default, so the code below does not run for that
        ' request.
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

        ' The key is made of the year of gﾈﾝﾄﾞ, the year and month of gﾈﾝｹﾞﾂ, then zero-padded
        ' numbers of 2, 3 and 2 digits. For example, fiscal year 2020, month 2020-06, prefecture
        ' 5, insurer 12 and div 1 give "20202020060501201".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") _
            & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")


        ' This is the physical path of the application root, so the .rdlc file has to sit in that
        ' folder.
        Dim sPath As String = HttpContext.Current.Server.MapPath(Request.ApplicationPath & "/")

        Dim jj1 As OdbcDbIf = New OdbcDbIf
        Dim Ds As New DataSet("DataSet1")
        Dim Rds As New Microsoft.Reporting.WebForms.ReportDataSource

        Dim sSQL_S As String

        sSQL_S = Sql_Select_Set()


        Try
            jj1.Connect("kokuho")

            Ds = jj1.ExecuteSql3(sSQL_S, -1)

            ' Reset clears any earlier report definition and data sources before the path and the
            ' new source are set.
            ReportViewer1.Reset()
            ReportViewer1.LocalReport.ReportPath = sPath & "別N印刷年21.rdlc"


            ' The name must match the dataset name inside the .rdlc, or the report finds no data.
            ' Only the first table of the result is bound.
            Rds.Name = "DataSet1"
            Rds.Value = Ds.Tables(0)
            ReportViewer1.LocalReport.DataSources.Add(Rds)


            Dim mimeType As String = Nothing
            Dim encoding As String = Nothing
            Dim extension As String = Nothing
            Dim streamids As String() = Nothing
            Dim warnings As Microsoft.Reporting.WebForms.Warning() = Nothing
            ' Passing Nothing as device info keeps the PDF renderer defaults. The other arguments
            ' are outputs that are not read afterward.
            Dim bytes As Byte() = ReportViewer1.LocalReport.Render("PDF", Nothing, mimeType, encoding, extension, streamids, warnings)

            Ds.Dispose()
            Rds = Nothing

            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(bytes)
            ' Response.End raises ThreadAbortException. The first Catch swallows it so that a
            ' successful render is not reported as an error, and Finally still disconnects.
            Response.End()

        Catch ex1 As System.Threading.ThreadAbortException
        Catch ex As Exception
            ' Shows the message as a JavaScript alert in the page output.
            JMsgBox("Page_Load", ex.Message)
        Finally
            jj1.Disconnect()
        End Try

    End Sub

    ''' <summary>
    ''' Every filter value and computed label is concatenated into the SQL text, so the query
    ''' depends entirely on the fields set in Page_Load.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        Dim sSQL_S As String = ""
        Dim ds1 As DateTime
        sSQL_S = "select " _
             & " tb1.TUKI as tb1_TUKI" _
             & ",tb1.N_2 as tb1_N_2" _
             & ",tb1.N_3 as tb1_N_3" _
             & ",tb1.N_4 as tb1_N_4" _
             & ",tb1.N_12 as tb1_N_12" _
             & ",tb1.N_13 as tb1_N_13" _
             & ",tb1.N_14 as tb1_N_14" _
             & ",tb1.N_15 as tb1_N_15" _
             & ",tb1.N_22 as tb1_N_22" _
             & ",tb1.N_23 as tb1_N_23" _
             & ",tb1.N_24 as tb1_N_24" _
             & ",tb1.N_25 as tb1_N_25" _
             & ",tb1.N_32 as tb1_N_32" _
             & ",tb1.N_33 as tb1_N_33" _
             & ",tb1.N_34 as tb1_N_34" _
             & ",tb1.N_35 as tb1_N_35" _
             & ",tb1.N_42 as tb1_N_42" _
             & ",tb1.N_43 as tb1_N_43" _
             & ",tb1.N_44 as tb1_N_44" _
             & ",tb1.N_45 as tb1_N_45" _
             & ",tb1.N_52 as tb1_N_52" _
             & ",tb1.N_53 as tb1_N_53" _
             & ",tb1.N_54 as tb1_N_54" _
             & ",tb1.N_55 as tb1_N_55" _
             & ",tb1.N_62 as tb1_N_62" _
             & ",tb1.N_63 as tb1_N_63" _
             & ",tb1.N_64 as tb1_N_64" _
             & ",tb1.N_65 as tb1_N_65" _
             & ",tb1.N_41A as tb1_N_41A" _
             & ",tb1.N_42A as tb1_N_42A" _
             & ",tb1.N_43A as tb1_N_43A" _
             & ",tb1.N_44A as tb1_N_44A" _
             & ",tb1.N_82 as tb1_N_82" _
             & ",tb1.N_83 as tb1_N_83" _
             & ",tb1.N_84 as tb1_N_84" _
             & ",tb1.N_85 as tb1_N_85" _
             & ",tb1.N_901 as tb1_N_901" _
             & ",tb1.N_902 as tb1_N_902" _
             & ",tb1.N_903 as tb1_N_903" _
             & ",tb1.NENDO as tb1_NENDO" _
             & ",tb1.TCD as tb1_TCD" _
             & ",tb1.HCD as tb1_HCD" _
             & ",tb1.区分 as tb1_区分" _
             & ",tb1.N_102 as tb1_N_102" _
             & ",tb1.N_103 as tb1_N_103" _
             & ",tb1.N_104 as tb1_N_104" _
             & ",tb1.N_105 as tb1_N_105" _
             & ",tb1.N_111 as tb1_N_111" _
             & ",tb1.N_112 as tb1_N_112" _
             & ",tb1.N_113 as tb1_N_113" _
             & ",tb1.N_114 as tb1_N_114" _
             & ",tb1.N_115 as tb1_N_115" _
             & ",tb1.N_91A as tb1_N_91A" _
             & ",tb1.N_92A as tb1_N_92A" _
             & ",tb1.N_93A as tb1_N_93A" _
             & ",tb1.N_94A as tb1_N_94A" _
             & ",tb1.N_45A as tb1_N_45A" _
             & ",tb1.N_46A as tb1_N_46A" _
             & ",tb1.N_47A as tb1_N_47A" _
             & ",tb1.N_48A as tb1_N_48A" _
             & ",tb1.N_101A as tb1_N_101A" _
             & ",tb1.N_102A as tb1_N_102A" _
             & ",tb1.N_103A as tb1_N_103A" _
             & ",tb1.N_104A as tb1_N_104A" _
             & ",tb1.N_105A as tb1_N_105A" _
             & ",tb1.N_106A as tb1_N_106A" _
             & ",tb1.N_107A as tb1_N_107A" _
             & ",tb1.N_61A as tb1_N_61A" _
             & ",tb1.N_62A as tb1_N_62A" _
             & ",tb1.N_63A as tb1_N_63A" _
             & ",tb1.N_64A as tb1_N_64A"

        ' Era labels are computed here and not in the database, with spaces removed. Wareki uses
        ' GetWareki for the year itself, and Wareki1 to Wareki5 and Wareki01 to Wareki05 use
        ' GetWarekiR for one to five years after and before it.
        sSQL_S += ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        sSQL_S += ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        sSQL_S += ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        sSQL_S += ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        sSQL_S += ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        sSQL_S += ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"
        sSQL_S += ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        sSQL_S += ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        sSQL_S += ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        sSQL_S += ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        sSQL_S += ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"
        sSQL_S += ", hm1.TNM as hm1_TNM"
        sSQL_S += ", hm1.HNM as hm1_HNM"
        sSQL_S += ", tm1.TNM as tm1_TNM"
        ' Gives the insurer code as three zero-padded digits, preferring oldhcd when it is
        ' positive. For example, oldhcd 0 and hcd 7 give "007".
        sSQL_S += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        sSQL_S += ", gm1.GENGO as gm1_GENGO"
        sSQL_S += ", gm1.SDATE as gm1_SDATE"
        sSQL_S += ", gm2.GENGO as gm2_GENGO"
        sSQL_S += ", gm2.SDATE as gm2_SDATE"
        sSQL_S += ", gm3.GENGO as gm3_GENGO"
        sSQL_S += ", gm3.SDATE as gm3_SDATE"
        sSQL_S += ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"
        ' VB evaluates And before Or, so the three-month step applies to insurer numbers 1 to 299,
        ' 0 or 999, and every other number steps back two months. For example, insurer 150 with
        ' gﾈﾝｹﾞﾂ 2020-06-01 gives 2020-03-01, while insurer 300 gives 2020-04-01.
        ds1 = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' ds1 is turned into text with the default date conversion, so its format follows the
        ' current culture, unlike the yyyyMMdd form used in the joins.
        sSQL_S += ",'" & ds1 & "' as stuki"
        sSQL_S += " from 別表N年 as tb1"
        sSQL_S += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        sSQL_S += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' Each GENGO join picks the row whose SDATE to EDATE range contains the date, compared as
        ' yyyyMMdd text. These are left joins, so a date that no range covers yields nulls and not
        ' a missing row.
        sSQL_S += " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        sSQL_S += " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        sSQL_S += " left join GENGO as gm3 on gm3.SDATE <= '" & ds1.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & ds1.ToString("yyyyMMdd") & "'"
        ' The rows are limited to one prefecture, one insurer, one fiscal year and one category.
        ' An insurer number outside 1 to 887, such as 0 or 999, therefore returns no rows.
        sSQL_S += "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "  " _
                & " and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "  " _
                & " and   tb1.HCD between 001 and 887  " _
                & " and   tb1.NENDO =  '" & gﾈﾝﾄﾞ & "'  " _
                & " and   tb1.区分 =  " & gikbn1.ToString

        sSQL_S += " ORDER BY tb1.hcd "
        sSQL_S += ";"

        Return sSQL_S

    End Function

    ''' <summary>
    ''' JavaScriptStringEncode escapes quotes and control characters in both texts. The literal \n
    ''' between them becomes a line break inside the alert.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim C2 As String = "<script language=javascript>"
        C2 = C2 & "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        C2 = C2 & "<" & "/script>"

        Response.Write(C2)
    End Sub

End Class
End Namespace
