' Builds a PDF from session parameters and streams it as the whole response. Page_Load takes the
' Param_Struct stored in session and copies its fields onto the page. Sql_Select_Set then turns
' those fields into one SELECT string, so it must run after the copies. The query runs over the
' "kokuho" ODBC connection, and its first table is bound to N4帳票01.rdlc and rendered. Failures
' other than the abort raised by Response.End appear as a browser alert from JMsgBox, and Finally
' disconnects on every path.
Namespace KLTAN13
Public Class N4帳票01
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' A new page instance serves each request, so these fields are refilled from the session Param
    ''' every time.
    ''' </summary>
    Dim guserid As String                        'ﾕｰｻﾞｰID
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer              '都道府県番号
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer                  '保険者番号
    Dim gﾈﾝｹﾞﾂ As Date                           '年月(西暦)
    Dim gﾈﾝﾄﾞ As Date                          '年度(西暦)
    Dim gdiv As Integer                         '分離（0:合算 1:事業分）
    Dim gmenu As String                         '起動メニュー

    Dim gikbn1 As Integer                       '保険者一覧のパラメータ 1
    Dim gikbn2 As Integer                       '保険者一覧のパラメータ 2
    Dim gikbn3 As Integer                       '保険者一覧のパラメータ 3
    Dim gskbn1 As String                        '処理区分 1
    Dim gskbn2 As String                        '処理区分 2
    Dim gskbn3 As String                        '処理区分 3

    Dim gchkkey As String
    Dim gupdchk(8) As String

    ''' <summary>
    ''' cm supplies the converted year texts and the 区分 name spliced into the query. pm is replaced
    ''' by the session value on load.
    ''' </summary>
    Dim cm As New ClsCommon
    Dim pm As ClsCommon.Param_Struct = New ClsCommon.Param_Struct           '引数

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Session("Param") Is Nothing Then
            ' The one-argument Redirect ends the request here, so the field copies below run only
            ' when a Param exists.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = CType(Session("Param"), ClsCommon.Param_Struct)       '引数受渡し
        End If
        guserid = pm.guserid
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ
        gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ
        gdiv = pm.gdiv                          '分離（0:合算 1:事業分）
        gmenu = pm.gmenu

        gikbn1 = pm.gikbn1
        gikbn2 = pm.gikbn2
        gikbn3 = pm.gikbn3
        gskbn1 = pm.gskbn1
        gskbn2 = pm.gskbn2
        gskbn3 = pm.gskbn3
        ' Concatenates year, year-month, prefecture, insurer and gdiv. For example, prefecture 7
        ' gives "07", insurer 12 gives "012" and gdiv 1 gives "01", for 4+6+2+3+2 = 17 characters.
        ' A value wider than its format, such as insurer 1234, lengthens the key.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") +
                     gﾈﾝｹﾞﾂ.ToString("yyyyMM") +
                     gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") + gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") +
                     gdiv.ToString("d2")


        ' Physical application root with a trailing separator, so the report file name can be
        ' appended directly.
        Dim ReportPath As String = System.Web.HttpContext.Current.Server.MapPath(
                                       Request.ApplicationPath & "/")
        Dim ODBC As New OdbcDbIf
        Dim dsDATA As New DataSet("DataSet1")

        Dim rdsDATA As New Microsoft.Reporting.WebForms.ReportDataSource
        Dim strSQL As String

        strSQL = Sql_Select_Set()

        Try
            ODBC.Connect("kokuho")
            dsDATA = ODBC.ExecuteSql3(strSQL, -1)

            ' Clears any earlier report definition and data sources before the path is set.
            ReportViewer1.Reset()
            ReportViewer1.LocalReport.ReportPath = ReportPath & "N4帳票01.rdlc"

            ' The data source name must match the dataset name the .rdlc expects, or rendering
            ' finds no data.
            rdsDATA.Name = "DataSet1"
            rdsDATA.Value = dsDATA.Tables(0)
            ReportViewer1.LocalReport.DataSources.Add(rdsDATA)

            Dim bytesPDF As Byte() =
                    ReportViewer1.LocalReport.Render(
                    "PDF", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(bytesPDF)
            ' Response.End raises ThreadAbortException, which the first Catch swallows so it is
            ' not shown as an error. Finally still disconnects.
            Response.End()

            dsDATA.Dispose()
            rdsDATA = Nothing

        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            ' The alert script is written into the response, and the page then continues its
            ' normal rendering.
            JMsgBox("Page_Load", ex.Message)
        Finally
            ODBC.Disconnect()
        End Try

    End Sub
    ''' <summary>
    ''' Builds one SELECT that inner-joins N04_01 (tb1) to N04_05 (tb2), then left-joins the insurer
    ''' and prefecture masters and GENGO three times. Page field values are spliced in as literals
    ''' rather than parameters. The fixed text columns give each row the same header values for the
    ''' report.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        Dim strSQL As String = ""

        strSQL = "select "

        strSQL += " tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.DIV as tb1_DIV"
        strSQL += ",tb1.区分 as tb1_区分"

        strSQL += ",tb1.NN4_101 as tb1_NN4_101"
        strSQL += ",tb1.NN4_102 as tb1_NN4_102"
        strSQL += ",tb1.NN4_103 as tb1_NN4_103"
        strSQL += ",tb1.NN4_104 as tb1_NN4_104"
        strSQL += ",tb1.NN4_105 as tb1_NN4_105"
        strSQL += ",tb1.NN4_110 as tb1_NN4_110"
        strSQL += ",tb1.NN4_111 as tb1_NN4_111"
        strSQL += ",tb1.NN4_112 as tb1_NN4_112"
        strSQL += ",tb1.NN4_113 as tb1_NN4_113"
        strSQL += ",tb1.NN4_114 as tb1_NN4_114"
        strSQL += ",tb1.NN4_115 as tb1_NN4_115"
        strSQL += ",tb1.NN4_120 as tb1_NN4_120"
        strSQL += ",tb1.NN4_121 as tb1_NN4_121"
        strSQL += ",tb1.NN4_122 as tb1_NN4_122"
        strSQL += ",tb1.NN4_123 as tb1_NN4_123"
        strSQL += ",tb1.NN4_124 as tb1_NN4_124"
        strSQL += ",tb1.NN4_125 as tb1_NN4_125"

        strSQL += ",tb1.NN4_130 as tb1_NN4_130"
        strSQL += ",tb1.NN4_131 as tb1_NN4_131"
        strSQL += ",tb1.NN4_132 as tb1_NN4_132"
        strSQL += ",tb1.NN4_133 as tb1_NN4_133"
        strSQL += ",tb1.NN4_134 as tb1_NN4_134"
        strSQL += ",tb1.NN4_135 as tb1_NN4_135"

        strSQL += ",tb1.NN4_140 as tb1_NN4_140"
        strSQL += ",tb1.NN4_141 as tb1_NN4_141"
        strSQL += ",tb1.NN4_142 as tb1_NN4_142"
        strSQL += ",tb1.NN4_143 as tb1_NN4_143"
        strSQL += ",tb1.NN4_144 as tb1_NN4_144"
        strSQL += ",tb1.NN4_145 as tb1_NN4_145"

        strSQL += ",tb1.NN4_150 as tb1_NN4_150"
        strSQL += ",tb1.NN4_151 as tb1_NN4_151"
        strSQL += ",tb1.NN4_152 as tb1_NN4_152"
        strSQL += ",tb1.NN4_153 as tb1_NN4_153"
        strSQL += ",tb1.NN4_154 as tb1_NN4_154"
        strSQL += ",tb1.NN4_155 as tb1_NN4_155"

        strSQL += ",tb1.NN4_160 as tb1_NN4_160"
        strSQL += ",tb1.NN4_161 as tb1_NN4_161"
        strSQL += ",tb1.NN4_162 as tb1_NN4_162"
        strSQL += ",tb1.NN4_163 as tb1_NN4_163"
        strSQL += ",tb1.NN4_164 as tb1_NN4_164"
        strSQL += ",tb1.NN4_165 as tb1_NN4_165"

        strSQL += ",tb1.NN4_170 as tb1_NN4_170"
        strSQL += ",tb1.NN4_171 as tb1_NN4_171"
        strSQL += ",tb1.NN4_172 as tb1_NN4_172"
        strSQL += ",tb1.NN4_173 as tb1_NN4_173"
        strSQL += ",tb1.NN4_174 as tb1_NN4_174"
        strSQL += ",tb1.NN4_175 as tb1_NN4_175"

        strSQL += ",tb1.NN4_180 as tb1_NN4_180"
        strSQL += ",tb1.NN4_181 as tb1_NN4_181"
        strSQL += ",tb1.NN4_182 as tb1_NN4_182"
        strSQL += ",tb1.NN4_183 as tb1_NN4_183"
        strSQL += ",tb1.NN4_184 as tb1_NN4_184"
        strSQL += ",tb1.NN4_185 as tb1_NN4_185"

        strSQL += ",tb1.NN4_191 as tb1_NN4_191"
        strSQL += ",tb1.NN4_192 as tb1_NN4_192"
        strSQL += ",tb1.NN4_193 as tb1_NN4_193"
        strSQL += ",tb1.NN4_194 as tb1_NN4_194"
        strSQL += ",tb1.NN4_195 as tb1_NN4_195"

        strSQL += ",tb2.NN4_501 as tb2_NN4_501"
        strSQL += ",tb2.NN4_502 as tb2_NN4_502"
        strSQL += ",tb2.NN4_503 as tb2_NN4_503"
        strSQL += ",tb2.NN4_504 as tb2_NN4_504"
        strSQL += ",tb2.NN4_505 as tb2_NN4_505"
        strSQL += ",tb2.NN4_601 as tb2_NN4_601"
        strSQL += ",tb2.NN4_602 as tb2_NN4_602"
        strSQL += ",tb2.NN4_603 as tb2_NN4_603"
        strSQL += ",tb2.NN4_604 as tb2_NN4_604"
        strSQL += ",tb2.NN4_605 as tb2_NN4_605"

        ' Eleven constant columns hold GetWarekiR text for gﾈﾝﾄﾞ shifted by 0, +1..+5 and -1..-5
        ' years, with spaces stripped.
        strSQL += ",'" & cm.GetWarekiR(CStr(gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki"
        strSQL += ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", 1, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki1"
        strSQL += ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", 2, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki2"
        strSQL += ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", 3, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki3"
        strSQL += ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", 4, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki4"
        strSQL += ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", 5, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki5"
        strSQL += ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -1, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki01"
        strSQL += ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -2, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki02"
        strSQL += ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -3, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki03"
        strSQL += ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -4, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki04"
        strSQL += ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -5, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki05"


        strSQL += ", hm1.TNM as hm1_TNM"
        strSQL += ", hm1.HNM as hm1_HNM"
        strSQL += ", tm1.TNM as tm1_TNM"
        ' Uses oldhcd when it is positive, otherwise hcd, padded by FM000 to three digits: oldhcd
        ' 0 with hcd 5 gives '005'. When the left join finds no insurer row, the result is null.
        strSQL += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"

        strSQL += ", gm1.GENGO as gm1_GENGO"
        strSQL += ", gm1.SDATE as gm1_SDATE"

        strSQL += ", gm2.GENGO as gm2_GENGO"
        strSQL += ", gm2.SDATE as gm2_SDATE"

        strSQL += ", gm3.GENGO as gm3_GENGO"
        strSQL += ", gm3.SDATE as gm3_SDATE"
        strSQL += ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"
        ' And binds tighter than Or, so insurers 1..299, 0 and 999 go back three months from
        ' gﾈﾝｹﾞﾂ and all others go back two. For example, insurer 150 with month May gives
        ' February, and insurer 300 gives March.
        Dim stuki As Date = CDate(IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ)))
        ' CStr formats the date with the server's current culture, so this text depends on that
        ' setting.
        strSQL += ",'" & CStr(stuki) & "' as stuki"

        strSQL += " from N04_01 as tb1"

        ' Being an inner join, tb1 rows without a tb2 row matching all four keys are dropped.
        strSQL += " inner join N04_05 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.TUKI =  tb2.TUKI and tb1.区分 =  tb2.区分"

        strSQL += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        strSQL += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        ' Each GENGO join picks rows whose SDATE..EDATE range contains gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ or stuki.
        ' These are compared as yyyyMMdd strings, which sort chronologically. No match yields
        ' nulls, and overlapping ranges multiply rows.
        strSQL += " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        strSQL += " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        strSQL += " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"


        ' Limits rows to one prefecture, insurer, month and 区分. The numbers are unquoted, while
        ' TUKI is quoted and formatted by the current culture through CStr.
        strSQL += "  where tb1.TCD  =   " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() &
                  "   and   tb1.HCD  =   " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() &
                  "   and   tb1.TUKI  =   '" & CStr(gﾈﾝｹﾞﾂ) & "'" &
                  "  and   tb1.区分 =  " & gikbn1.ToString()

        ' Rows reach the report ordered by DIV.
        strSQL += " ORDER BY  tb1.DIV ASC"

        strSQL += ";"

        Return strSQL

    End Function
    ''' <summary>
    ''' JavaScriptStringEncode keeps quotes and line breaks in either message from ending the alert
    ''' literal. The "\n" between them is a script escape that splits the alert into two lines.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim msg As String
        msg = "<script language=javascript>"
        msg += "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        msg += "<" & "/script>"
        Response.Write(msg)
    End Sub



End Class
End Namespace
