' Builds a yearly report as a PDF and writes it straight into the HTTP response. Page_Load copies
' the session's Param_Struct into page fields, and Sql_Select_Set then builds a SELECT from those
' fields, so it must run only after they are filled. The query runs on the ODBC source "kokuho",
' its first result table is bound to the local RDLC report, and the rendered bytes are sent as the
' response. Failures are shown as a browser alert by JMsgBox, and the connection is closed in
' Finally.
Imports Microsoft.VisualBasic.DateAndTime

Namespace KLTAN13
Public Class 入老印刷年3
    Inherits System.Web.UI.Page

    '変数
    Dim guserid As String 'ログインしたオペレータID
    ''' <summary>
    ''' These fields are copies of the session parameters and are refilled on every load. gﾈﾝﾄﾞ and
    ''' gﾈﾝｹﾞﾂ are dates; their years and months drive the filters and joins.
    ''' </summary>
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
    Dim gchkkey As String 'キー
    Dim gupdchk(8) As String 'チェックキー比較用
    Dim cm As New ClsCommon  'ローカル共通クラス
    Dim pm As New ClsCommon.Param_Struct

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Session("Param") Is Nothing Then
            ' With no session parameters the user goes to the login page with a timeout flag.
            ' Redirect ends the response here, so pm is never read unset.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout") 'timeout
        Else
            ' The session entry must hold a Param_Struct, or this cast throws before any field is
            ' set.
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If

        '事業所情報取得()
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

        ' The key is a fixed-width concatenation. For example, fiscal year 2020, month 2021-03,
        ' prefecture 13, insurer 5 and div 1 give "2020" & "202103" & "13" & "005" & "01" =
        ' "20202021031300501".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")


        ' The .rdlc file is looked up in the application's root folder on disk.
        Dim ReportPath As String = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath + "/")

        Dim dba As New OdbcDbIf

        Dim ds As New DataSet("DataSet1")
        Dim rds As New Microsoft.Reporting.WebForms.ReportDataSource
        Dim sql As String

        sql = Sql_Select_Set()

        Try
            Call dba.Connect("kokuho")

            ds = dba.ExecuteSql3(sql, -1)

            With ReportViewer1
                ' Reset clears any earlier report definition and data sources, so the source added
                ' below is the only one bound.
                .Reset()

                .LocalReport.ReportPath = ReportPath & "入老印刷年3.rdlc"

                ' This name must match the dataset name used inside the .rdlc, or the report finds
                ' no data.
                rds.Name = "DataSet1"
                rds.Value = ds.Tables(0)

                .LocalReport.DataSources.Add(rds)

                'PDF出力
                Dim mimeType As String = Nothing
                Dim encoding As String = Nothing
                Dim extension As String = Nothing
                Dim streamIds As String() = Nothing
                Dim warnings As Microsoft.Reporting.WebForms.Warning() = Nothing
                ' Rendering to "PDF" with no device info returns the whole file as one byte array.
                ' The other arguments only receive metadata.
                Dim bytes As Byte() = CType(.LocalReport.Render("PDF", Nothing, mimeType, encoding, extension, streamIds, warnings), Byte())

                Response.ContentType = "Application/pdf"
                Response.BinaryWrite(bytes)

                ' Response.End stops the page by raising ThreadAbortException. The first Catch
                ' takes it so that it is not reported as an error.
                Response.End()

                '終了Ｃｌｅａｒ
                ds.Dispose()
                rds = Nothing
            End With
        Catch ex1 As System.Threading.ThreadAbortException
            ' .End()によってスローされるため、例外処理できない

        Catch ex As Exception
            ' Any other failure becomes a client alert. Finally still disconnects.
            JMsgBox("Page_Load", ex.Message)
        Finally
            Call dba.Disconnect()
        End Try

    End Sub

    Private Function Sql_Select_Set() As String
        Dim strsql As String = ""

        ' Every column is aliased with its table prefix, so report fields from different tables
        ' keep distinct names.
        strsql = "select "

        strsql = strsql & " tb1.TUKI as tb1_TUKI"
        strsql = strsql & ",tb1.W901 as tb1_W901"
        strsql = strsql & ",tb1.W902 as tb1_W902"
        strsql = strsql & ",tb1.W903 as tb1_W903"
        strsql = strsql & ",tb1.NENDO as tb1_NENDO"
        strsql = strsql & ",tb1.TCD as tb1_TCD"
        strsql = strsql & ",tb1.HCD as tb1_HCD"
        strsql = strsql & ",tb1.W1 as tb1_W1"
        strsql = strsql & ",tb1.W51 as tb1_W51"
        strsql = strsql & ",tb1.W4 as tb1_W4"
        strsql = strsql & ",tb1.W5 as tb1_W5"
        strsql = strsql & ",tb1.W52 as tb1_W52"
        strsql = strsql & ",tb1.W6 as tb1_W6"
        strsql = strsql & ",tb1.W97 as tb1_W97"
        strsql = strsql & ",tb1.W7 as tb1_W7"
        strsql = strsql & ",tb1.W8 as tb1_W8"
        strsql = strsql & ",tb1.W53 as tb1_W53"
        strsql = strsql & ",tb1.W54 as tb1_W54"
        strsql = strsql & ",tb1.W55 as tb1_W55"
        strsql = strsql & ",tb1.W56 as tb1_W56"
        strsql = strsql & ",tb1.W57 as tb1_W57"
        strsql = strsql & ",tb1.W59 as tb1_W59"
        strsql = strsql & ",tb1.W60 as tb1_W60"
        strsql = strsql & ",tb1.W61 as tb1_W61"
        strsql = strsql & ",tb1.W62 as tb1_W62"
        strsql = strsql & ",tb1.W63 as tb1_W63"
        strsql = strsql & ",tb1.W65 as tb1_W65"
        strsql = strsql & ",tb1.W25 as tb1_W25"
        strsql = strsql & ",tb1.W26 as tb1_W26"
        strsql = strsql & ",tb1.W27 as tb1_W27"
        strsql = strsql & ",tb1.W28 as tb1_W28"
        strsql = strsql & ",tb1.W30 as tb1_W30"
        strsql = strsql & ",tb1.W32 as tb1_W32"
        strsql = strsql & ",tb1.W33 as tb1_W33"
        strsql = strsql & ",tb1.W34 as tb1_W34"
        strsql = strsql & ",tb1.W35 as tb1_W35"
        strsql = strsql & ",tb1.W37 as tb1_W37"

        '和暦
        strsql = strsql & ",'" & cm.GetWareki(CStr(gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki" '年度
        ' The common class gives strings for the fiscal year and for years offset by +1..+5 and
        ' -1..-5. Spaces are stripped, and each string is embedded as a literal column, so every
        ' row carries the same labels.
        strsql = strsql & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", 1, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki1" '年度+1
        strsql = strsql & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", 2, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki2" '年度+2
        strsql = strsql & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", 3, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki3" '年度+3
        strsql = strsql & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", 4, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki4" '年度+4
        strsql = strsql & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", 5, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki5" '年度+5

        strsql = strsql & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -1, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki01" '年度-1
        strsql = strsql & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -2, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki02" '年度-2
        strsql = strsql & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -3, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki03" '年度-3
        strsql = strsql & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -4, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki04" '年度-4
        strsql = strsql & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -5, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki05" '年度-5

        '保険者
        strsql = strsql & ", hm1.TNM as hm1_TNM"
        strsql = strsql & ", hm1.HNM as hm1_HNM"
        '都道府県
        strsql = strsql & ", tm1.TNM as tm1_TNM"


        ' A positive oldhcd takes precedence over hcd, padded to three digits. For example, oldhcd
        ' 0 and hcd 7 give "007".
        strsql = strsql & ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"

        '元号
        strsql = strsql & ", gm1.GENGO as gm1_GENGO"
        ' Each GENGO join picks the row whose SDATE..EDATE range contains a given date: the
        ' fiscal-year date for gm1, the month for gm2 and stuki for gm3. The dates are compared as
        ' yyyyMMdd strings.
        strsql = strsql & ", gm1.SDATE as gm1_SDATE"
        strsql = strsql & ", gm2.GENGO as gm2_GENGO"
        strsql = strsql & ", gm2.SDATE as gm2_SDATE"
        strsql = strsql & ", gm3.GENGO as gm3_GENGO"
        strsql = strsql & ", gm3.SDATE as gm3_SDATE"

        '末月
        Dim stuki As Date
        ' And binds tighter than Or, so the test is (1..299) or 0 or 999. Those insurers go back
        ' three months and all others go back two. For example, a month of 2021-05-01 gives
        ' 2021-02-01 for insurer 100 and 2021-03-01 for insurer 300.
        stuki = CDate(IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ)))
        strsql = strsql & ",'" & CStr(stuki) & "' as stuki"

        strsql = strsql & " from 入所老人年 as tb1"
        strsql = strsql & " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        strsql = strsql & " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        strsql = strsql & " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        strsql = strsql & " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        strsql = strsql & " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"


        ' Prefecture, insurer and fiscal year are inlined as literals, with the year compared in
        ' its CStr form against NENDO. The HCD equality plus the 001–887 range means an insurer
        ' number outside that range gives an empty table.
        strsql = strsql & "  where  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " = tb1.TCD " & _
                                  "  and    " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " = tb1.HCD " & _
                                  "  and    '" & CStr(gﾈﾝﾄﾞ) & "'= tb1.NENDO" & _
                                  "   and   tb1.HCD between 001 and 887"

        strsql = strsql & " ORDER BY tb1.hcd "
        strsql = strsql & ";"

        Return strsql
    End Function

    ''' <param name="pMsg1">メッセージ</param>
    ''' <param name="pMsg2">メッセージ</param>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim msg As String

        ' The script block shows both messages on two lines of one alert. JavaScriptStringEncode
        ' escapes quotes and line breaks so the message text stays inside the string literal.
        msg = "<script language=javascript>"
        msg += "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        msg += "<" & "/script>"

        Response.Write(msg)
    End Sub

End Class
End Namespace
