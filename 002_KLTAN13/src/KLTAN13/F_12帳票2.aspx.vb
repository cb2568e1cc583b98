' Builds a single SQL query over FC_01 and related master tables for one prefecture, insurer,
' month and category. It runs the query over ODBC and renders the rows through a local RDLC report
' into a PDF, which is written straight into the HTTP response. Page_Load drives the whole flow.
' It first copies the session parameters into page fields, and Sql_Select_Set reads those fields,
' so they must be filled before the SQL is built. Failures other than the thread abort from ending
' the response are shown to the user as a browser alert through JMsgBox.
Imports System.Math
Imports KLTAN13.CLASS_KOKUHO
Imports KoyoIf
Imports System.Net.Mail
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Namespace KLTAN13
Public Class F_12帳票2
    Inherits System.Web.UI.Page

    Dim guserid, gmenu As String
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    Dim gﾈﾝｹﾞﾂ, gﾈﾝﾄﾞ As Date
    Dim gdiv As Integer
    Dim gikbn1, gikbn2, gikbn3, ggdiv As Integer
    Dim gskbn1, gskbn2, gskbn3 As String
    Dim gchkkey As String
    Dim gupdchk(8) As String
    Dim cm As New ClsCommon
    Dim pm As New ClsCommon.Param_Struct

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Without a session parameter block the user is sent to the login page in timeout mode;
        ' Response.Redirect ends the response, so nothing below runs.
        If Session("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = Session("Param")
        End If
        guserid = pm.guserid
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ
        gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ
        gdiv = pm.gdiv
        gmenu = pm.gmenu
        gikbn1 = pm.gikbn1 : gikbn2 = pm.gikbn2 : gikbn3 = pm.gikbn3
        gskbn1 = pm.gskbn1 : gskbn2 = pm.gskbn2 : gskbn3 = pm.gskbn3
        ' Concatenated key from year, month, prefecture, insurer and division, for example fiscal
        ' 2020, month 2020/07, prefecture 5, insurer 12 and div 3 give "20202020070501203".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        Dim root As String
        Dim oDbIf As OdbcDbIf
        ' Physical path of the application root, where the F_12帳票2.rdlc file is expected to sit.
        root = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath & "/")
        oDbIf = New OdbcDbIf
        Dim ds As New DataSet("DataSet1")
        Dim rds As New Microsoft.Reporting.WebForms.ReportDataSource
        Dim sql As String
        sql = Sql_Select_Set()

        Try
            oDbIf.Connect("kokuho")
            ds = oDbIf.ExecuteSql3(sql, -1)
            ' Reset drops any report definition and data sources from an earlier render, so the
            ' Add below leaves exactly one data source.
            ReportViewer1.Reset()
            ReportViewer1.LocalReport.ReportPath = root + "F_12帳票2.rdlc"
            ' This name must match the dataset name defined inside the RDLC, or the report finds
            ' no data.
            rds.Name = "DataSet1"
            rds.Value = ds.Tables(0)
            ReportViewer1.LocalReport.DataSources.Add(rds)
            ' Renders the whole report to PDF bytes in memory with default device info, before
            ' anything is written to the response.
            Dim bytes As Byte() = ReportViewer1.LocalReport.Render("PDF", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(bytes)
            ' Response.End raises ThreadAbortException, so the two lines after it do not run; the
            ' empty catch below keeps that from being reported as an error, and Finally still
            ' disconnects.
            Response.End()
            ds.Dispose()
            rds = Nothing
        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            JMsgBox("Page_Load", ex.Message)
        Finally
            oDbIf.Disconnect()
        End Try
    End Sub

    ''' <summary>
    ''' Returns the full SELECT text: FC_01 columns, literal values computed here in VB, joined
    ''' master and era columns, and the filter built from the page fields.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        Dim strsql As String = ""
        strsql = "select "
        ' Every column gets a tb1_ alias, and the report binds its fields to these column names,
        ' so renaming an alias breaks the matching report field.
        strsql &= " tb1.TUKI as tb1_TUKI"
        strsql &= ",tb1.TCD as tb1_TCD"
        strsql &= ",tb1.HCD as tb1_HCD"
        strsql &= ",tb1.NENDO as tb1_NENDO"
        strsql &= ",tb1.区分 as tb1_区分"
        strsql &= ",tb1.FC1_011 as tb1_FC1_011"
        strsql &= ",tb1.FC1_012 as tb1_FC1_012"
        strsql &= ",tb1.FC1_013 as tb1_FC1_013"
        strsql &= ",tb1.FC1_014 as tb1_FC1_014"
        strsql &= ",tb1.FC1_015 as tb1_FC1_015"
        strsql &= ",tb1.FC1_016 as tb1_FC1_016"
        strsql &= ",tb1.FC1_018 as tb1_FC1_018"
        strsql &= ",tb1.FC1_020 as tb1_FC1_020"
        strsql &= ",tb1.FC1_021 as tb1_FC1_021"
        strsql &= ",tb1.FC1_022 as tb1_FC1_022"
        strsql &= ",tb1.FC1_023 as tb1_FC1_023"
        strsql &= ",tb1.FC1_024 as tb1_FC1_024"
        strsql &= ",tb1.FC1_025 as tb1_FC1_025"
        strsql &= ",tb1.FC1_026 as tb1_FC1_026"
        strsql &= ",tb1.FC1_028 as tb1_FC1_028"
        strsql &= ",tb1.FC1_030 as tb1_FC1_030"
        strsql &= ",tb1.FC1_031 as tb1_FC1_031"
        strsql &= ",tb1.FC1_032 as tb1_FC1_032"
        strsql &= ",tb1.FC1_033 as tb1_FC1_033"
        strsql &= ",tb1.FC1_034 as tb1_FC1_034"
        strsql &= ",tb1.FC1_035 as tb1_FC1_035"
        strsql &= ",tb1.FC1_036 as tb1_FC1_036"
        strsql &= ",tb1.FC1_038 as tb1_FC1_038"
        strsql &= ",tb1.FC1_040 as tb1_FC1_040"
        strsql &= ",tb1.FC1_041 as tb1_FC1_041"
        strsql &= ",tb1.FC1_042 as tb1_FC1_042"
        strsql &= ",tb1.FC1_043 as tb1_FC1_043"
        strsql &= ",tb1.FC1_044 as tb1_FC1_044"
        strsql &= ",tb1.FC1_045 as tb1_FC1_045"
        strsql &= ",tb1.FC1_046 as tb1_FC1_046"
        strsql &= ",tb1.FC1_048 as tb1_FC1_048"
        strsql &= ",tb1.FC1_050 as tb1_FC1_050"
        strsql &= ",tb1.FC1_051 as tb1_FC1_051"
        strsql &= ",tb1.FC1_052 as tb1_FC1_052"
        strsql &= ",tb1.FC1_053 as tb1_FC1_053"
        strsql &= ",tb1.FC1_054 as tb1_FC1_054"
        strsql &= ",tb1.FC1_055 as tb1_FC1_055"
        strsql &= ",tb1.FC1_056 as tb1_FC1_056"
        strsql &= ",tb1.FC1_058 as tb1_FC1_058"
        strsql &= ",tb1.FC1_060 as tb1_FC1_060"
        strsql &= ",tb1.FC1_061 as tb1_FC1_061"
        strsql &= ",tb1.FC1_062 as tb1_FC1_062"
        strsql &= ",tb1.FC1_063 as tb1_FC1_063"
        strsql &= ",tb1.FC1_064 as tb1_FC1_064"
        strsql &= ",tb1.FC1_065 as tb1_FC1_065"
        strsql &= ",tb1.FC1_066 as tb1_FC1_066"
        strsql &= ",tb1.FC1_068 as tb1_FC1_068"
        strsql &= ",tb1.FC1_070 as tb1_FC1_070"
        strsql &= ",tb1.FC1_071 as tb1_FC1_071"
        strsql &= ",tb1.FC1_072 as tb1_FC1_072"
        strsql &= ",tb1.FC1_073 as tb1_FC1_073"
        strsql &= ",tb1.FC1_074 as tb1_FC1_074"
        strsql &= ",tb1.FC1_075 as tb1_FC1_075"
        strsql &= ",tb1.FC1_076 as tb1_FC1_076"
        strsql &= ",tb1.FC1_078 as tb1_FC1_078"
        strsql &= ",tb1.FC1_080 as tb1_FC1_080"
        strsql &= ",tb1.FC1_081 as tb1_FC1_081"
        strsql &= ",tb1.FC1_082 as tb1_FC1_082"
        strsql &= ",tb1.FC1_083 as tb1_FC1_083"
        strsql &= ",tb1.FC1_084 as tb1_FC1_084"
        strsql &= ",tb1.FC1_085 as tb1_FC1_085"
        strsql &= ",tb1.FC1_086 as tb1_FC1_086"
        strsql &= ",tb1.FC1_088 as tb1_FC1_088"
        strsql &= ",tb1.FC1_090 as tb1_FC1_090"
        strsql &= ",tb1.FC1_091 as tb1_FC1_091"
        strsql &= ",tb1.FC1_092 as tb1_FC1_092"
        strsql &= ",tb1.FC1_093 as tb1_FC1_093"
        strsql &= ",tb1.FC1_094 as tb1_FC1_094"
        strsql &= ",tb1.FC1_095 as tb1_FC1_095"
        strsql &= ",tb1.FC1_096 as tb1_FC1_096"
        strsql &= ",tb1.FC1_098 as tb1_FC1_098"
        strsql &= ",tb1.FC1_101 as tb1_FC1_101"
        strsql &= ",tb1.FC1_102 as tb1_FC1_102"
        strsql &= ",tb1.FC1_103 as tb1_FC1_103"
        strsql &= ",tb1.FC1_104 as tb1_FC1_104"
        strsql &= ",tb1.FC1_105 as tb1_FC1_105"
        strsql &= ",tb1.FC1_106 as tb1_FC1_106"
        strsql &= ",tb1.FC1_108 as tb1_FC1_108"
        strsql &= ",tb1.DIV as tb1_DIV"
        strsql &= ",tb1.FC1_019 as tb1_FC1_019"
        strsql &= ",tb1.FC1_029 as tb1_FC1_029"
        strsql &= ",tb1.FC1_039 as tb1_FC1_039"
        strsql &= ",tb1.FC1_049 as tb1_FC1_049"
        strsql &= ",tb1.FC1_059 as tb1_FC1_059"
        strsql &= ",tb1.FC1_069 as tb1_FC1_069"
        strsql &= ",tb1.FC1_079 as tb1_FC1_079"
        strsql &= ",tb1.FC1_089 as tb1_FC1_089"
        strsql &= ",tb1.FC1_099 as tb1_FC1_099"
        strsql &= ",tb1.FC1_109 as tb1_FC1_109"





        ' Era-formatted year labels with spaces removed are embedded as string literals, so every
        ' returned row carries the same values: Wareki is the fiscal year, and Wareki1 to Wareki5
        ' and Wareki01 to Wareki05 are one to five years after and before it.
        strsql &= ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        strsql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        strsql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        strsql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        strsql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        strsql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"
        strsql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        strsql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        strsql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        strsql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        strsql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"
        strsql &= ", hm1.TNM as hm1_TNM"
        strsql &= ", hm1.HNM as hm1_HNM"
        strsql &= ", tm1.TNM as tm1_TNM"
        ' Shows the old insurer code when it is positive and the current code otherwise,
        ' zero-padded to three digits, for example oldhcd 0 and hcd 7 give "007".
        strsql &= ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        ' gm1, gm2 and gm3 are the era rows covering the fiscal year, the target month and the tgs
        ' date, respectively.
        strsql &= ", gm1.GENGO as gm1_GENGO"
        strsql &= ", gm1.SDATE as gm1_SDATE"
        strsql &= ", gm2.GENGO as gm2_GENGO"
        strsql &= ", gm2.SDATE as gm2_SDATE"
        strsql &= ", gm3.GENGO as gm3_GENGO"
        strsql &= ", gm3.SDATE as gm3_SDATE"

        ' For target months before 2002/06/01 the base month is two months back, otherwise three,
        ' for example 2002/05/01 gives 2002/03/01 and 2020/07/01 gives 2020/04/01; the Date is
        ' written into the SQL in the current culture's date format.
        strsql &= ",'" & If(gﾈﾝｹﾞﾂ < "2002/06/01", DateAdd("m", -2, gﾈﾝｹﾞﾂ), DateAdd("m", -3, gﾈﾝｹﾞﾂ)) & "' as 計算"

        '区分名２種 2019/12/20

        strsql &= ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"
        ' And binds tighter than Or, so insurer numbers 1 to 299, 0 or 999 go three months back
        ' and any other number goes two, for example insurer 300 with month 2020/07/01 gives
        ' 2020/05/01.
        Dim tgs As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        strsql &= ",'" & tgs & "' as stuki"

        strsql &= " from FC_01 as tb1"
        strsql &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        strsql &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' Era lookups compare yyyyMMdd strings against SDATE and EDATE; as left joins, they still
        ' return the FC_01 row with null era columns when no era range matches.
        strsql &= " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        strsql &= " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        strsql &= " left join GENGO as gm3 on gm3.SDATE <= '" & tgs.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & tgs.ToString("yyyyMMdd") & "'"

        ' Restricts rows to the chosen prefecture, insurer, month and category, and to DIV values
        ' 5 through 8 inclusive.
        strsql &= "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "  " & " and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "  " & " and   tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'  " & " and   tb1.区分 =  " & gikbn1.ToString & " " & " and   tb1.DIV between 5 and 8"
        ' Ascending DIV order fixes the order in which the report receives the rows.
        strsql &= " ORDER BY  tb1.DIV ASC"
        strsql &= ";"


        Return strsql
    End Function

    ''' <summary>
    ''' Writes an inline alert script into the response; JavaScriptStringEncode escapes quotes and
    ''' control characters so each message stays inside the JavaScript string, and the literal \n
    ''' puts the two parts on separate lines.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim msg As String
        msg = "<script language=javascript>"
        msg = msg & "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        msg = msg & "<" & "/script>"
        Response.Write(msg)
    End Sub

End Class
End Namespace
