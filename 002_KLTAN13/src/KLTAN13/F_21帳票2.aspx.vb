' Builds a PDF report from one query and streams it straight to the browser. Page_Load copies the
' search values from the session Param_Struct into the page fields. Sql_Select_Set then turns
' those fields into a single SQL string against FC_02 and its master tables. The result is bound
' to the local report F_21帳票2.rdlc, rendered as PDF and written as the whole response.
' Sql_Select_Set reads the fields, so they must be filled before it is called.
Imports System.Data.Odbc
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Namespace KLTAN13
Public Class F_21帳票2
    Inherits System.Web.UI.Page
    Dim guserid As String                                             'ログインＩＤ
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer                                   '都道府県番号
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer                                       '保険者番号
    Dim gﾈﾝｹﾞﾂ As Date                                                'メイン処理年月
    Dim gﾈﾝﾄﾞ As Date                                                 '年度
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
    ''' Declared with upper bound 8, so it holds nine elements, 0 to 8.
    ''' </summary>
    Dim gupdchk(8) As String
    ''' <summary>
    ''' Converts dates to era strings and gives the category name used in the query's computed
    ''' columns.
    ''' </summary>
    Dim cm As New ClsCommon
    ''' <summary>
    ''' Replaced by the session copy on every load before any field is read.
    ''' </summary>
    Dim pm As New ClsCommon.Param_Struct
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim B_Path As String                                      'パス情報
        Dim C_DbIf As OdbcDbIf                                    'DB接続用変数
        Dim C_DSet As New DataSet("DataSet1")                     'データセット用宣言
        Dim C_DSour As New Microsoft.Reporting.WebForms.ReportDataSource  'データソース変数　
        Dim C_sql As String  'SQL文字列 
        'ｾｯｼｮﾝ情報の継承
        If Session("Param") Is Nothing Then
            ' Without a session Param there is nothing to query, so the user is sent to the login
            ' page in timeout mode.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If
        '画面固有項目
        '入力セクションより受け取った情報
        guserid = pm.guserid
        ' Every page field is refreshed from the session on each request, so Sql_Select_Set always
        ' sees the latest selection.
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ                   '都道府県番号
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ                       '保険者番号
        gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ                                    '処理年月
        gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ                                      '年度
        gdiv = pm.gdiv
        gmenu = pm.gmenu
        gikbn1 = pm.gikbn1
        gikbn2 = pm.gikbn2
        gikbn3 = pm.gikbn3
        gskbn1 = pm.gskbn1
        gskbn2 = pm.gskbn2
        gskbn3 = pm.gskbn3
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") + gﾈﾝｹﾞﾂ.ToString("yyyyMM") + gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") + gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") + gdiv.ToString("d2")
        'ﾚﾎﾟｰﾄレイアウト定義体パス取得
        B_Path = HttpContext.Current.Server.MapPath(Request.ApplicationPath + "/")

        'レポートビューアからSQLまで実行
        C_DbIf = New OdbcDbIf
        ' The SQL is built before connecting, so a formatting error in it never opens a
        ' connection.
        C_sql = Sql_Select_Set()
        Try
            C_DbIf.Connect("kokuho")        '接続コ－ル
            ' Only the first table of the returned DataSet is bound to the report below.
            C_DSet = C_DbIf.ExecuteSql3(C_sql, -1)                  'SQL実行
            'ﾚﾎﾟｰﾄビューワークリア
            ReportViewer1.Reset()
            ' Reset clears any earlier report state, so the path and data source are set fresh;
            ' the rdlc file must sit in the application root mapped above.
            ReportViewer1.LocalReport.ReportPath = B_Path + "F_21帳票2.rdlc"
            'データソースの設定
            C_DSour.Name = "DataSet1"
            C_DSour.Value = C_DSet.Tables(0)
            'ﾚﾎﾟｰﾄビューワーにデータソースを設定  
            ReportViewer1.LocalReport.DataSources.Add(C_DSour)
            'PDF出力
            Dim wBytes As Byte()
            Dim wMimeType As String = Nothing
            Dim wEncoding As String = Nothing
            Dim wExtension As String = Nothing
            Dim wStreamIds As String() = Nothing
            Dim wWarnings As Microsoft.Reporting.WebForms.Warning() = Nothing
            ' Rendering with no device info gives a whole PDF as one byte array; the out
            ' parameters are filled by Render and are not used afterwards.
            wBytes = ReportViewer1.LocalReport.Render("PDF", Nothing, wMimeType, wEncoding, wExtension, wStreamIds, wWarnings)
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(wBytes)
            ' Response.End stops the page by raising ThreadAbortException. The first Catch
            ' swallows it, so a finished download is not shown as an error.
            Response.End()
            C_DSet.Dispose()
            C_DSour = Nothing
        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            ' Any other failure is reported to the user as a browser alert instead of an error
            ' page.
            JMsgBox("Page_Load", ex.Message)
        Finally
            ' Runs on success, on failure and after Response.End, so the "kokuho" connection is
            ' released every time.
            C_DbIf.Disconnect()
        End Try
    End Sub
    ''' <summary>
    ''' Returns one SELECT ending in ";". The FC_02 columns are prefixed tb1_, and the master
    ''' columns are prefixed hm1_, tm1_ and gm1_ to gm3_. Several columns are constants computed
    ''' here in VB and embedded as quoted literals, one copy on every row.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        Dim wsql As String = ""
        wsql = "select "
        wsql += " tb1.TUKI as tb1_TUKI"
        wsql += ",tb1.TCD as tb1_TCD"
        wsql += ",tb1.HCD as tb1_HCD"
        wsql += ",tb1.NENDO as tb1_NENDO"
        wsql += ",tb1.区分 as tb1_区分"
        wsql += ",tb1.FC2_011 as tb1_FC2_011"
        wsql += ",tb1.FC2_012 as tb1_FC2_012"
        wsql += ",tb1.FC2_013 as tb1_FC2_013"
        wsql += ",tb1.FC2_014 as tb1_FC2_014"
        wsql += ",tb1.FC2_015 as tb1_FC2_015"
        wsql += ",tb1.FC2_016 as tb1_FC2_016"
        wsql += ",tb1.FC2_018 as tb1_FC2_018"
        wsql += ",tb1.FC2_020 as tb1_FC2_020"
        wsql += ",tb1.FC2_021 as tb1_FC2_021"
        wsql += ",tb1.FC2_022 as tb1_FC2_022"
        wsql += ",tb1.FC2_023 as tb1_FC2_023"
        wsql += ",tb1.FC2_024 as tb1_FC2_024"
        wsql += ",tb1.FC2_025 as tb1_FC2_025"
        wsql += ",tb1.FC2_026 as tb1_FC2_026"
        wsql += ",tb1.FC2_028 as tb1_FC2_028"
        wsql += ",tb1.FC2_030 as tb1_FC2_030"
        wsql += ",tb1.FC2_031 as tb1_FC2_031"
        wsql += ",tb1.FC2_032 as tb1_FC2_032"
        wsql += ",tb1.FC2_033 as tb1_FC2_033"
        wsql += ",tb1.FC2_034 as tb1_FC2_034"
        wsql += ",tb1.FC2_035 as tb1_FC2_035"
        wsql += ",tb1.FC2_036 as tb1_FC2_036"
        wsql += ",tb1.FC2_038 as tb1_FC2_038"
        wsql += ",tb1.FC2_040 as tb1_FC2_040"
        wsql += ",tb1.FC2_041 as tb1_FC2_041"
        wsql += ",tb1.FC2_042 as tb1_FC2_042"
        wsql += ",tb1.FC2_043 as tb1_FC2_043"
        wsql += ",tb1.FC2_044 as tb1_FC2_044"
        wsql += ",tb1.FC2_045 as tb1_FC2_045"
        wsql += ",tb1.FC2_046 as tb1_FC2_046"
        wsql += ",tb1.FC2_048 as tb1_FC2_048"
        wsql += ",tb1.FC2_050 as tb1_FC2_050"
        wsql += ",tb1.FC2_051 as tb1_FC2_051"
        wsql += ",tb1.FC2_052 as tb1_FC2_052"
        wsql += ",tb1.FC2_053 as tb1_FC2_053"
        wsql += ",tb1.FC2_054 as tb1_FC2_054"
        wsql += ",tb1.FC2_055 as tb1_FC2_055"
        wsql += ",tb1.FC2_056 as tb1_FC2_056"
        wsql += ",tb1.FC2_058 as tb1_FC2_058"
        wsql += ",tb1.FC2_060 as tb1_FC2_060"
        wsql += ",tb1.FC2_061 as tb1_FC2_061"
        wsql += ",tb1.FC2_062 as tb1_FC2_062"
        wsql += ",tb1.FC2_063 as tb1_FC2_063"
        wsql += ",tb1.FC2_064 as tb1_FC2_064"
        wsql += ",tb1.FC2_065 as tb1_FC2_065"
        wsql += ",tb1.FC2_066 as tb1_FC2_066"
        wsql += ",tb1.FC2_068 as tb1_FC2_068"
        wsql += ",tb1.FC2_070 as tb1_FC2_070"
        wsql += ",tb1.FC2_071 as tb1_FC2_071"
        wsql += ",tb1.FC2_072 as tb1_FC2_072"
        wsql += ",tb1.FC2_073 as tb1_FC2_073"
        wsql += ",tb1.FC2_074 as tb1_FC2_074"
        wsql += ",tb1.FC2_075 as tb1_FC2_075"
        wsql += ",tb1.FC2_076 as tb1_FC2_076"
        wsql += ",tb1.FC2_078 as tb1_FC2_078"
        wsql += ",tb1.FC2_080 as tb1_FC2_080"
        wsql += ",tb1.FC2_081 as tb1_FC2_081"
        wsql += ",tb1.FC2_082 as tb1_FC2_082"
        wsql += ",tb1.FC2_083 as tb1_FC2_083"
        wsql += ",tb1.FC2_084 as tb1_FC2_084"
        wsql += ",tb1.FC2_085 as tb1_FC2_085"
        wsql += ",tb1.FC2_086 as tb1_FC2_086"
        wsql += ",tb1.FC2_088 as tb1_FC2_088"
        wsql += ",tb1.FC2_090 as tb1_FC2_090"
        wsql += ",tb1.FC2_091 as tb1_FC2_091"
        wsql += ",tb1.FC2_092 as tb1_FC2_092"
        wsql += ",tb1.FC2_093 as tb1_FC2_093"
        wsql += ",tb1.FC2_094 as tb1_FC2_094"
        wsql += ",tb1.FC2_095 as tb1_FC2_095"
        wsql += ",tb1.FC2_096 as tb1_FC2_096"
        wsql += ",tb1.FC2_098 as tb1_FC2_098"
        wsql += ",tb1.FC2_101 as tb1_FC2_101"
        wsql += ",tb1.FC2_102 as tb1_FC2_102"
        wsql += ",tb1.FC2_103 as tb1_FC2_103"
        wsql += ",tb1.FC2_104 as tb1_FC2_104"
        wsql += ",tb1.FC2_105 as tb1_FC2_105"
        wsql += ",tb1.FC2_106 as tb1_FC2_106"
        wsql += ",tb1.FC2_108 as tb1_FC2_108"
        wsql += ",tb1.DIV as tb1_DIV"
        wsql += ",tb1.FC2_019 as tb1_FC2_019"
        wsql += ",tb1.FC2_029 as tb1_FC2_029"
        wsql += ",tb1.FC2_039 as tb1_FC2_039"
        wsql += ",tb1.FC2_049 as tb1_FC2_049"
        wsql += ",tb1.FC2_059 as tb1_FC2_059"
        wsql += ",tb1.FC2_069 as tb1_FC2_069"
        wsql += ",tb1.FC2_079 as tb1_FC2_079"
        wsql += ",tb1.FC2_089 as tb1_FC2_089"
        wsql += ",tb1.FC2_099 as tb1_FC2_099"
        wsql += ",tb1.FC2_109 as tb1_FC2_109"
        ' The era label for the year value uses GetWareki; the ten labels after it use GetWarekiR
        ' for the same date moved 1 to 5 years forward and back. Spaces are removed from each
        ' label.
        wsql += ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        wsql += ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        wsql += ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        wsql += ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        wsql += ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        wsql += ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"
        wsql += ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        wsql += ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        wsql += ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        wsql += ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        wsql += ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"


        wsql += ", hm1.TNM as hm1_TNM"
        wsql += ", hm1.HNM as hm1_HNM"
        wsql += ", tm1.TNM as tm1_TNM"
        ' Yields a three-digit insurer code, using the old code when it is positive. For example,
        ' oldhcd 45 gives "045", and oldhcd 0 with hcd 7 gives "007".
        wsql += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        wsql += ", gm1.GENGO as gm1_GENGO"
        wsql += ", gm1.SDATE as gm1_SDATE"
        wsql += ", gm2.GENGO as gm2_GENGO"
        wsql += ", gm2.SDATE as gm2_SDATE"
        wsql += ", gm3.GENGO as gm3_GENGO"
        wsql += ", gm3.SDATE as gm3_SDATE"
        ' Before June 2002 the date is two months earlier, and from then on it is three months
        ' earlier. For example, 2002/05/01 gives 2002/03/01 and 2003/04/01 gives 2003/01/01. The
        ' date is placed in the SQL as VB's default string form.
        wsql += ",'" & If(gﾈﾝｹﾞﾂ < CDate("2002/06/01"), DateAdd("m", -2, gﾈﾝｹﾞﾂ), DateAdd("m", -3, gﾈﾝｹﾞﾂ)) & "' as 計算"
        wsql += ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"
        Dim s As Date
        ' VB gives And higher precedence than Or, so the test is (1 to 299) or 0 or 999, which
        ' steps back three months; any other insurer steps back two. For example, insurer 350 with
        ' month 2021/06/01 gives 2021/04/01.
        s = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))

        wsql += ",'" & s & "' as stuki"

        wsql += " from FC_02 as tb1"
        ' Left joins keep the FC_02 row even when no master row matches, leaving those columns
        ' null.
        wsql += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        wsql += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' Each GENGO join picks the era whose SDATE to EDATE range contains the given date,
        ' compared as yyyyMMdd strings. gm1 uses the year value, gm2 the processing month and gm3
        ' the shifted date s.
        wsql += " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        wsql += " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        wsql += " left join GENGO as gm3 on gm3.SDATE <= '" & s.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & s.ToString("yyyyMMdd") & "'"
        ' Numbers are inserted as plain digits, so TCD and HCD are compared numerically.
        wsql += "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & "  "
        wsql += " and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & "  "
        ' TUKI is matched against the processing month in VB's default date-to-string form.
        wsql += " and   tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'  "
        wsql += " and   tb1.区分 =  " & gikbn1.ToString() & " "
        ' Only DIV 1 to 4 are read, in ascending DIV order, so the report receives them in that
        ' order.
        wsql += " and   tb1.DIV between 1 and 4"
        wsql += " ORDER BY  tb1.DIV ASC"
        wsql += ";"
        Return wsql
    End Function
    ''' <summary>
    ''' Both texts are JavaScript-encoded, so quotes or line breaks in an exception message cannot
    ''' break the alert call. The "\n" between them splits the alert into two lines.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim lMsg As String = "<script language=javascript>"
        lMsg = lMsg & "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        lMsg = lMsg & "</script>"
        ' The script is written into the response output as it is at that moment, so the alert
        ' shows when the browser runs it.
        Response.Write(lMsg)
    End Sub
End Class
End Namespace
