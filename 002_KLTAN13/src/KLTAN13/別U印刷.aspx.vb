' Reads the print parameters saved in the session, builds one SELECT over 別表U, runs it through an
' ODBC connection, and sends the rows back as a PDF rendered from the local report 別U印刷.rdlc. The
' query joins the insurer master, the prefecture master and three GENGO lookups. Page_Load copies
' the session fields into the page fields first, because Sql_Select_Set reads those fields while
' composing the SQL. Errors other than the thread abort are shown through JMsgBox as a browser
' alert. The connection is closed in Finally on every path through the Try block.
Imports KLTAN13.ClsCommon
Imports Microsoft.Reporting.WebForms
Imports System.Web
Imports System.Data
Namespace KLTAN13
Public Class 別U印刷
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Request-scoped copies of the session parameters, filled at the start of Page_Load and read
    ''' later by Sql_Select_Set.
    ''' </summary>
    Dim guserid As String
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
    Private gchkkey As String
    Dim gupdchk(8) As String
    ''' <summary>
    ''' Shared helper instance, used here for the era-name (Wareki) conversions in the query.
    ''' </summary>
    Dim cm As New ClsCommon
    Dim Pm As New ClsCommon.Param_Struct

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Without a Param object the user is sent to the login page in timeout mode;
        ' Response.Redirect(url) ends the request, so nothing below runs in that case.
        If Session("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            Pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If
        guserid = Pm.guserid
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = Pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = Pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        gﾈﾝｹﾞﾂ = Pm.gﾈﾝｹﾞﾂ
        gﾈﾝﾄﾞ = Pm.gﾈﾝﾄﾞ
        gdiv = Pm.gdiv
        gmenu = Pm.gmenu
        gikbn1 = Pm.gikbn1
        gikbn2 = Pm.gikbn2
        gikbn3 = Pm.gikbn3
        gskbn1 = Pm.gskbn1
        gskbn2 = Pm.gskbn2
        gskbn3 = Pm.gskbn3
        ' Concatenates fixed-width parts, for example year 2020, month 2020-04, prefecture 13,
        ' insurer 5 and div 1 give "2020"+"202004"+"13"+"005"+"01" = "20202020041300501".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        ' Physical folder of the application root, so the .rdlc file is resolved next to the
        ' application rather than relative to this page.
        Dim ppath As String = HttpContext.Current.Server.MapPath(Request.ApplicationPath & "/")
        Dim dbif As New OdbcDbIf
        Dim ds As New DataSet("DataSet1")
        Dim rds As New ReportDataSource
        Dim sqlstr As String

        ' The SQL is built outside the Try, so an exception while composing it is not caught by
        ' the handlers below.
        sqlstr = Sql_Select_Set()

        Try
            dbif.Connect("kokuho")        ' ODBCオープン
            ds = dbif.ExecuteSql3(sqlstr)                       ' SELECT実行

            ' Reset clears any earlier report definition and data sources before the path and the
            ' single data source are set.
            ReportViewer1.Reset()                               ' レポート初期化
            ReportViewer1.LocalReport.ReportPath = ppath & "別U印刷.rdlc"       ' ファイルパスの設定
            ' The data source name has to match the dataset name declared in the .rdlc, or the
            ' report finds no data.
            rds.Name = "DataSet1"
            rds.Value = ds.Tables(0)
            ReportViewer1.LocalReport.DataSources.Add(rds)      ' レポートソースに追加
            Dim result As Byte() ' レポートのバイナリデータを返す変数宣言
            ' The whole report is rendered to a byte array in memory and then written to the
            ' response as the PDF body.
            result = ReportViewer1.LocalReport.Render("PDF")    'PDF形式で取得
            Response.ContentType = "Application/pdf"            'PDFで出力する場合
            Response.BinaryWrite(result)
            ' Response.End raises ThreadAbortException; the empty handler below absorbs it so a
            ' normal finish is not reported as an error, and Finally still disconnects.
            Response.End() 'Procedureの実行終了

            ds.Dispose()
            rds = Nothing
        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            ' Any other failure is shown as an alert with the method name and the exception
            ' message.
            JMsgBox("Page_Load", ex.Message)
        Finally
            dbif.Disconnect()                                   ' ODBCクローズ
        End Try
    End Sub

    ''' <summary>
    ''' Returns the complete SELECT text; every parameter value is placed into the string as a
    ''' literal rather than passed as a parameter.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        Dim sqlstr As String = ""


        sqlstr = "select "
        sqlstr = sqlstr & " tb1.TUKI as tb1_TUKI"
        sqlstr = sqlstr & ",tb1.U_21 as tb1_U_21"
        sqlstr = sqlstr & ",tb1.U_26 as tb1_U_26"
        sqlstr = sqlstr & ",tb1.U_27 as tb1_U_27"
        sqlstr = sqlstr & ",tb1.U_28 as tb1_U_28"
        sqlstr = sqlstr & ",tb1.U_29 as tb1_U_29"
        sqlstr = sqlstr & ",tb1.U_30 as tb1_U_30"
        sqlstr = sqlstr & ",tb1.U_31 as tb1_U_31"
        sqlstr = sqlstr & ",tb1.U_32 as tb1_U_32"
        sqlstr = sqlstr & ",tb1.U_33 as tb1_U_33"
        sqlstr = sqlstr & ",tb1.U_34 as tb1_U_34"
        sqlstr = sqlstr & ",tb1.U_35 as tb1_U_35"
        sqlstr = sqlstr & ",tb1.U_36 as tb1_U_36"
        sqlstr = sqlstr & ",tb1.U_37 as tb1_U_37"
        sqlstr = sqlstr & ",tb1.U_38 as tb1_U_38"
        sqlstr = sqlstr & ",tb1.U_39 as tb1_U_39"
        sqlstr = sqlstr & ",tb1.U_40 as tb1_U_40"
        sqlstr = sqlstr & ",tb1.U_41 as tb1_U_41"
        sqlstr = sqlstr & ",tb1.U_42 as tb1_U_42"
        sqlstr = sqlstr & ",tb1.U_43 as tb1_U_43"
        sqlstr = sqlstr & ",tb1.U_48 as tb1_U_48"
        sqlstr = sqlstr & ",tb1.U_49 as tb1_U_49"
        sqlstr = sqlstr & ",tb1.U_50 as tb1_U_50"
        sqlstr = sqlstr & ",tb1.U_51 as tb1_U_51"
        sqlstr = sqlstr & ",tb1.U_55 as tb1_U_55"
        sqlstr = sqlstr & ",tb1.U_56 as tb1_U_56"
        sqlstr = sqlstr & ",tb1.U_60 as tb1_U_60"
        sqlstr = sqlstr & ",tb1.U_61 as tb1_U_61"
        sqlstr = sqlstr & ",tb1.U_66 as tb1_U_66"
        sqlstr = sqlstr & ",tb1.U_75 as tb1_U_75"
        sqlstr = sqlstr & ",tb1.U_91 as tb1_U_91"
        sqlstr = sqlstr & ",tb1.U_900 as tb1_U_900"
        sqlstr = sqlstr & ",tb1.U_901 as tb1_U_901"
        sqlstr = sqlstr & ",tb1.U_902 as tb1_U_902"
        sqlstr = sqlstr & ",tb1.U_903 as tb1_U_903"
        sqlstr = sqlstr & ",tb1.NENDO as tb1_NENDO"
        sqlstr = sqlstr & ",tb1.TUKI as tb1_TUKI"
        sqlstr = sqlstr & ",tb1.TCD as tb1_TCD"
        sqlstr = sqlstr & ",tb1.HCD as tb1_HCD"
        sqlstr = sqlstr & ",tb1.U_44 as tb1_U_44"
        sqlstr = sqlstr & ",tb1.U_45 as tb1_U_45"
        sqlstr = sqlstr & ",tb1.U_46 as tb1_U_46"
        sqlstr = sqlstr & ",tb1.U_47 as tb1_U_47"
        sqlstr = sqlstr & ",tb1.U_1 as tb1_U_1"
        sqlstr = sqlstr & ",tb1.U_2 as tb1_U_2"
        sqlstr = sqlstr & ",tb1.U_3 as tb1_U_3"
        sqlstr = sqlstr & ",tb1.U_4 as tb1_U_4"
        sqlstr = sqlstr & ",tb1.U_5 as tb1_U_5"
        sqlstr = sqlstr & ",tb1.U_92 as tb1_U_92"
        sqlstr = sqlstr & ",tb1.U_93 as tb1_U_93"
        sqlstr = sqlstr & ",tb1.U_94 as tb1_U_94"
        sqlstr = sqlstr & ",tb1.U_95 as tb1_U_95"
        sqlstr = sqlstr & ",tb1.U_71 as tb1_U_71"
        sqlstr = sqlstr & ",tb1.U_72 as tb1_U_72"
        sqlstr = sqlstr & ",tb1.U_73 as tb1_U_73"
        sqlstr = sqlstr & ",tb1.U_74 as tb1_U_74"
        ' Era-formatted labels for the fiscal year and for one to five years on either side, with
        ' spaces stripped, returned as constant columns so the report can print them as headings.
        sqlstr = sqlstr & ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"                                          ' 指定元号
        sqlstr = sqlstr & ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"                    ' 指定元号+1
        sqlstr = sqlstr & ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"                    ' 指定元号+2
        sqlstr = sqlstr & ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"                    ' 指定元号+3
        sqlstr = sqlstr & ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"                    ' 指定元号+4
        sqlstr = sqlstr & ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"                    ' 指定元号+5
        sqlstr = sqlstr & ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"                  ' 指定元号-1
        sqlstr = sqlstr & ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"                  ' 指定元号-2
        sqlstr = sqlstr & ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"                  ' 指定元号-3
        sqlstr = sqlstr & ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"                  ' 指定元号-4
        sqlstr = sqlstr & ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"                  ' 指定元号-5
        sqlstr = sqlstr & ", hm1.TNM as hm1_TNM"
        sqlstr = sqlstr & ", hm1.HNM as hm1_HNM"
        sqlstr = sqlstr & ", tm1.TNM as tm1_TNM"
        ' Prints the insurer code as three zero-padded digits, preferring oldhcd when it is
        ' positive; for example oldhcd 0 and hcd 7 give "007".
        sqlstr = sqlstr & ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        sqlstr = sqlstr & ", gm1.GENGO as gm1_GENGO"
        sqlstr = sqlstr & ", gm1.SDATE as gm1_SDATE"
        sqlstr = sqlstr & ", gm2.GENGO as gm2_GENGO"
        sqlstr = sqlstr & ", gm2.SDATE as gm2_SDATE"
        sqlstr = sqlstr & ", gm3.GENGO as gm3_GENGO"
        sqlstr = sqlstr & ", gm3.SDATE as gm3_SDATE"
        ' And binds tighter than Or, so the insurer numbers 0, 1–299 and 999 go back three months
        ' and all others go back two; for example with gﾈﾝｹﾞﾂ 2020-06-01, insurer 150 gives
        ' 2020-03-01 and insurer 300 gives 2020-04-01.
        Dim sTuki = CType(IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ)), Date) ' 表用迄月
        ' The date is turned into text by the default Date-to-String conversion, so its format
        ' follows the current culture.
        sqlstr = sqlstr & ",'" & sTuki & "' as stuki"                                                                                                                                      ' 表用迄月
        sqlstr = sqlstr & " from 別表U as tb1"
        sqlstr = sqlstr & " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        sqlstr = sqlstr & " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' Each GENGO join picks the era row whose SDATE–EDATE range contains the given date,
        ' compared as yyyyMMdd strings: gm1 for the fiscal year, gm2 for the target month and gm3
        ' for sTuki.
        sqlstr = sqlstr & " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        sqlstr = sqlstr & " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        sqlstr = sqlstr & " left join GENGO as gm3 on gm3.SDATE <= '" & sTuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & sTuki.ToString("yyyyMMdd") & "'"

        ' Filters on one month, prefecture and insurer; because of the between 001 and 887
        ' condition, an insurer number outside that range returns no rows.
        sqlstr = sqlstr & "  where tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'" _
            & "   and   tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString _
            & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString _
            & "  and   tb1.HCD between 001 and 887"
        sqlstr = sqlstr & " ORDER BY tb1.hcd "
        sqlstr = sqlstr & ";"

        Return sqlstr

    End Function


    '----------------------------------------------------------------
    ' NAME  :JMsgBox(Sub)                                       
    ' ARGU  : pMsg1		(I) ﾒｯｾｰｼﾞ本文                    
    '         pMsg2		(I) ﾒｯｾｰｼﾞ本文                    
    '----------------------------------------------------------------
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        ' Escapes both parts with JavaScriptStringEncode so quotes or line breaks in a message
        ' cannot end the alert literal, and joins them with a \n escape so they show on two lines.
        Dim strScript As String = "<script language=javascript>"
        strScript += "alert('" + HttpUtility.JavaScriptStringEncode(pMsg1) + "\n" + HttpUtility.JavaScriptStringEncode(pMsg2) + "');"
        strScript += "</script>"
        ' The script goes straight into the response output, so it only shows up if the page
        ' output is still being sent as HTML.
        Response.Write(strScript)
    End Sub

End Class
End Namespace
