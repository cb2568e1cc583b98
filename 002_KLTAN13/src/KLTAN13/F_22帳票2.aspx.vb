' Builds a PDF report for one record set and streams it straight to the browser instead of
' rendering the page. Page_Load copies the Param_Struct kept in Session("Param") into page fields.
' Sql_Select_Set turns those fields into a single SELECT over FC_02 and its lookup tables. The
' result is bound as "DataSet1" to the local report F_22帳票2.rdlc and rendered as PDF. If anything
' fails other than the request-ending abort, JMsgBox writes a JavaScript alert into the response.
Imports System
Imports System.Data
Imports System.Data.Odbc
Imports Microsoft.Reporting.WebForms

Namespace KLTAN13
Public Class F_22帳票2
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Per-request copies of the session Param_Struct, refilled on every load; Sql_Select_Set reads
    ''' them to filter rows and build the computed columns.
    ''' </summary>
    Dim guserid As String
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    Dim gﾈﾝｹﾞﾂ As Date
    Dim gﾈﾝﾄﾞ As Date
    Dim gdiv As Integer
    Dim gmenu As String
    Dim gikbn1, gikbn2, gikbn3 As Integer
    Dim gskbn1, gskbn2, gskbn3 As String
    Dim gchkkey As String
    Dim gupdchk(8) As String
    ''' <summary>
    ''' pm starts as an empty structure but is replaced by the session copy before any field is
    ''' read.
    ''' </summary>
    Dim cm As New ClsCommon
    Dim pm As New ClsCommon.Param_Struct

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Without a session parameter set, the user is sent to login; Redirect ends the request,
        ' so none of the code below runs in that case.
        If Session("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If
        '-----パラメータ------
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
        '---------------------------
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")
        '-------帳票表示--------
        Dim sPath As String
        ' Physical path of the application root, with a trailing slash so the .rdlc file name can
        ' be appended directly.
        sPath = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath & "/")
        Dim MainLM As New OdbcDbIf
        Dim ds As New DataSet("DataSet1")
        Dim reportSource As New Microsoft.Reporting.WebForms.ReportDataSource
        Dim strsql As String
        strsql = Sql_Select_Set()

        Try
            ' Connects MainLM with the key "kokuho"; Finally disconnects it whether the query
            ' succeeds or fails.
            MainLM.Connect("kokuho")
            ds = MainLM.ExecuteSql3(strsql, -1)
            '------------------------------------
            ReportViewer1.Reset()
            ReportViewer1.LocalReport.ReportPath = sPath & "F_22帳票2.rdlc"
            ' The data source name must match the data set name the report definition uses, or the
            ' report finds no data; only the first result table is bound.
            reportSource.Name = "DataSet1"
            reportSource.Value = ds.Tables(0)
            ReportViewer1.LocalReport.DataSources.Add(reportSource)

            ''-------PDF出力的なこと----------------------
            Dim bytes As Byte() = ReportViewer1.LocalReport.Render("PDF", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            ' The rendered PDF bytes replace the page output; Response.End stops the request so no
            ' page markup follows the binary content.
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(bytes)
            Response.End()
            ''-------PDF出力的なこと終り------------------

            ds.Dispose()
            reportSource = Nothing
        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            JMsgBox("Page_Load", ex.Message)
        Finally
            MainLM.Disconnect()
        End Try
    End Sub

    ''' <summary>
    ''' Returns the complete query as a single string, with every parameter and computed value
    ''' concatenated in as a literal, so the report receives them as columns on every row.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        Dim strsql As String = ""
        '------------------------ここから----F_21_02-------------------22帳票初期化-----------------
        strsql = "select "
        strsql &= " tb1.TUKI as tb1_TUKI"
        strsql &= ",tb1.TCD as tb1_TCD"
        strsql &= ",tb1.HCD as tb1_HCD"
        strsql &= ",tb1.NENDO as tb1_NENDO"
        strsql &= ",tb1.区分 as tb1_区分"
        strsql &= ",tb1.FC2_011 as tb1_FC2_011"
        strsql &= ",tb1.FC2_012 as tb1_FC2_012"
        strsql &= ",tb1.FC2_013 as tb1_FC2_013"
        strsql &= ",tb1.FC2_014 as tb1_FC2_014"
        strsql &= ",tb1.FC2_015 as tb1_FC2_015"
        strsql &= ",tb1.FC2_016 as tb1_FC2_016"
        strsql &= ",tb1.FC2_018 as tb1_FC2_018"
        strsql &= ",tb1.FC2_020 as tb1_FC2_020"
        strsql &= ",tb1.FC2_021 as tb1_FC2_021"
        strsql &= ",tb1.FC2_022 as tb1_FC2_022"
        strsql &= ",tb1.FC2_023 as tb1_FC2_023"
        strsql &= ",tb1.FC2_024 as tb1_FC2_024"
        strsql &= ",tb1.FC2_025 as tb1_FC2_025"
        strsql &= ",tb1.FC2_026 as tb1_FC2_026"
        strsql &= ",tb1.FC2_028 as tb1_FC2_028"
        strsql &= ",tb1.FC2_030 as tb1_FC2_030"
        strsql &= ",tb1.FC2_031 as tb1_FC2_031"
        strsql &= ",tb1.FC2_032 as tb1_FC2_032"
        strsql &= ",tb1.FC2_033 as tb1_FC2_033"
        strsql &= ",tb1.FC2_034 as tb1_FC2_034"
        strsql &= ",tb1.FC2_035 as tb1_FC2_035"
        strsql &= ",tb1.FC2_036 as tb1_FC2_036"
        strsql &= ",tb1.FC2_038 as tb1_FC2_038"
        strsql &= ",tb1.FC2_040 as tb1_FC2_040"
        strsql &= ",tb1.FC2_041 as tb1_FC2_041"
        strsql &= ",tb1.FC2_042 as tb1_FC2_042"
        strsql &= ",tb1.FC2_043 as tb1_FC2_043"
        strsql &= ",tb1.FC2_044 as tb1_FC2_044"
        strsql &= ",tb1.FC2_045 as tb1_FC2_045"
        strsql &= ",tb1.FC2_046 as tb1_FC2_046"
        strsql &= ",tb1.FC2_048 as tb1_FC2_048"
        strsql &= ",tb1.FC2_050 as tb1_FC2_050"
        strsql &= ",tb1.FC2_051 as tb1_FC2_051"
        strsql &= ",tb1.FC2_052 as tb1_FC2_052"
        strsql &= ",tb1.FC2_053 as tb1_FC2_053"
        strsql &= ",tb1.FC2_054 as tb1_FC2_054"
        strsql &= ",tb1.FC2_055 as tb1_FC2_055"
        strsql &= ",tb1.FC2_056 as tb1_FC2_056"
        strsql &= ",tb1.FC2_058 as tb1_FC2_058"
        strsql &= ",tb1.FC2_060 as tb1_FC2_060"
        strsql &= ",tb1.FC2_061 as tb1_FC2_061"
        strsql &= ",tb1.FC2_062 as tb1_FC2_062"
        strsql &= ",tb1.FC2_063 as tb1_FC2_063"
        strsql &= ",tb1.FC2_064 as tb1_FC2_064"
        strsql &= ",tb1.FC2_065 as tb1_FC2_065"
        strsql &= ",tb1.FC2_066 as tb1_FC2_066"
        strsql &= ",tb1.FC2_068 as tb1_FC2_068"
        strsql &= ",tb1.FC2_070 as tb1_FC2_070"
        strsql &= ",tb1.FC2_071 as tb1_FC2_071"
        strsql &= ",tb1.FC2_072 as tb1_FC2_072"
        strsql &= ",tb1.FC2_073 as tb1_FC2_073"
        strsql &= ",tb1.FC2_074 as tb1_FC2_074"
        strsql &= ",tb1.FC2_075 as tb1_FC2_075"
        strsql &= ",tb1.FC2_076 as tb1_FC2_076"
        strsql &= ",tb1.FC2_078 as tb1_FC2_078"
        strsql &= ",tb1.FC2_080 as tb1_FC2_080"
        strsql &= ",tb1.FC2_081 as tb1_FC2_081"
        strsql &= ",tb1.FC2_082 as tb1_FC2_082"
        strsql &= ",tb1.FC2_083 as tb1_FC2_083"
        strsql &= ",tb1.FC2_084 as tb1_FC2_084"
        strsql &= ",tb1.FC2_085 as tb1_FC2_085"
        strsql &= ",tb1.FC2_086 as tb1_FC2_086"
        strsql &= ",tb1.FC2_088 as tb1_FC2_088"
        strsql &= ",tb1.FC2_090 as tb1_FC2_090"
        strsql &= ",tb1.FC2_091 as tb1_FC2_091"
        strsql &= ",tb1.FC2_092 as tb1_FC2_092"
        strsql &= ",tb1.FC2_093 as tb1_FC2_093"
        strsql &= ",tb1.FC2_094 as tb1_FC2_094"
        strsql &= ",tb1.FC2_095 as tb1_FC2_095"
        strsql &= ",tb1.FC2_096 as tb1_FC2_096"
        strsql &= ",tb1.FC2_098 as tb1_FC2_098"
        strsql &= ",tb1.FC2_101 as tb1_FC2_101"
        strsql &= ",tb1.FC2_102 as tb1_FC2_102"
        strsql &= ",tb1.FC2_103 as tb1_FC2_103"
        strsql &= ",tb1.FC2_104 as tb1_FC2_104"
        strsql &= ",tb1.FC2_105 as tb1_FC2_105"
        strsql &= ",tb1.FC2_106 as tb1_FC2_106"
        strsql &= ",tb1.FC2_108 as tb1_FC2_108"
        strsql &= ",tb1.DIV as tb1_DIV"
        strsql &= ",tb1.FC2_019 as tb1_FC2_019"
        strsql &= ",tb1.FC2_029 as tb1_FC2_029"
        strsql &= ",tb1.FC2_039 as tb1_FC2_039"
        strsql &= ",tb1.FC2_049 as tb1_FC2_049"
        strsql &= ",tb1.FC2_059 as tb1_FC2_059"
        strsql &= ",tb1.FC2_069 as tb1_FC2_069"
        strsql &= ",tb1.FC2_079 as tb1_FC2_079"
        strsql &= ",tb1.FC2_089 as tb1_FC2_089"
        strsql &= ",tb1.FC2_099 as tb1_FC2_099"
        strsql &= ",tb1.FC2_109 as tb1_FC2_109"
        '---計算後の日付取得
        strsql &= ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        strsql &= ",'" & cm.GetWarekiR(DateAdd(DateInterval.Year, 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        strsql &= ",'" & cm.GetWarekiR(DateAdd(DateInterval.Year, 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        strsql &= ",'" & cm.GetWarekiR(DateAdd(DateInterval.Year, 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        strsql &= ",'" & cm.GetWarekiR(DateAdd(DateInterval.Year, 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        strsql &= ",'" & cm.GetWarekiR(DateAdd(DateInterval.Year, 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"
        strsql &= ",'" & cm.GetWarekiR(DateAdd(DateInterval.Year, -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        strsql &= ",'" & cm.GetWarekiR(DateAdd(DateInterval.Year, -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        strsql &= ",'" & cm.GetWarekiR(DateAdd(DateInterval.Year, -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        strsql &= ",'" & cm.GetWarekiR(DateAdd(DateInterval.Year, -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        strsql &= ",'" & cm.GetWarekiR(DateAdd(DateInterval.Year, -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"
        strsql &= ", hm1.TNM as hm1_TNM"
        strsql &= ", hm1.HNM as hm1_HNM"
        strsql &= ", tm1.TNM as tm1_TNM"
        ' FM000 pads to three digits with no leading blank, e.g. oldhcd 7 gives "007"; when oldhcd
        ' is 0, negative or null the comparison is not true and hcd is formatted instead.
        strsql &= ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        strsql &= ", gm1.GENGO as gm1_GENGO"
        strsql &= ", gm1.SDATE as gm1_SDATE"
        strsql &= ", gm2.GENGO as gm2_GENGO"
        strsql &= ", gm2.SDATE as gm2_SDATE"
        strsql &= ", gm3.GENGO as gm3_GENGO"
        strsql &= ", gm3.SDATE as gm3_SDATE"

        ' 計算 is gﾈﾝｹﾞﾂ moved back two months before the cutoff date in the code and three months
        ' from it on, written with Visual Basic's default Date-to-string conversion.
        strsql &= ",'" & If(gﾈﾝｹﾞﾂ < CDate("2002/06/01"), DateAdd(DateInterval.Month, -2, gﾈﾝｹﾞﾂ), DateAdd(DateInterval.Month, -3, gﾈﾝｹﾞﾂ)) & "' as 計算"
        strsql &= ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"
        Dim stuki As Date
        '↓2017/11/20・本番反映なし
        stuki = If((gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299) Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd(DateInterval.Month, -3, gﾈﾝｹﾞﾂ), DateAdd(DateInterval.Month, -2, gﾈﾝｹﾞﾂ))
        strsql &= ",'" & stuki & "' as stuki"

        ' Left joins keep every FC_02 row even when a master or GENGO row is missing; those
        ' columns then come back null.
        strsql &= " from FC_02 as tb1"
        strsql &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        strsql &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' GENGO rows are matched by comparing yyyyMMdd strings; fixed width makes text order equal
        ' date order. gm1, gm2 and gm3 resolve gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ and stuki, and more than one matching
        ' row would repeat the FC_02 row.
        strsql &= " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        strsql &= " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        strsql &= " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"
        strsql &= "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString
        strsql &= "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString
        ' TUKI is compared with gﾈﾝｹﾞﾂ in the same default Date-to-string form, so the stored text
        ' must use that format to match.
        strsql &= "   and   tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'"
        strsql &= "   and   tb1.区分 =  " & gikbn1.ToString
        ' Only DIV 5 to 8 inclusive are read, in ascending DIV order, which is the row order the
        ' report receives.
        strsql &= "  and   tb1.DIV between 5 and 8"
        strsql &= " ORDER BY  tb1.DIV ASC"
        strsql &= ";"
        '------------------------ここまで----F_21_02-------------------22帳票初期化-----------------
        Return strsql
    End Function

    ''' <summary>
    ''' Shows a browser alert with the method name and the message on separate lines;
    ''' JavaScriptStringEncode escapes quotes and line breaks so each part stays inside the alert's
    ''' string literal.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim sMsg As String
        sMsg = "<script language=javascript>"
        sMsg = sMsg + "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        sMsg = sMsg & "</script>"
        Response.Write(sMsg)
    End Sub

End Class
End Namespace
