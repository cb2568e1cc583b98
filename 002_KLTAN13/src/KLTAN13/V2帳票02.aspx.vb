' Builds one report as a PDF for the session's prefecture, insurer, month and category, and sends
' it as the whole HTTP response. Page_Load copies the session parameters into fields,
' Sql_Select_Set turns those fields into a single SQL string, and the rows it returns feed the
' local report V2帳票02.rdlc. Sql_Select_Set reads the fields, so it must run after they are filled.
' Errors other than the thread abort from ending the response are shown through JMsgBox as a
' browser alert.
Imports Microsoft.Reporting.WebForms
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Math


Namespace KLTAN13
Public Class V2帳票02
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Per-request copies of the session parameter block, filled in Page_Load and read by
    ''' Sql_Select_Set.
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
    ''' <summary>
    ''' Supplies the era-year labels and the category name that Sql_Select_Set embeds as literal
    ''' columns.
    ''' </summary>
    Dim cm As New ClsCommon
    Private pm As ClsCommon.Param_Struct = New ClsCommon.Param_Struct


    ''' <summary>
    ''' Runs the whole report pipeline on every load: session check, query, report binding, PDF
    ''' render and response output.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        '-- セッションタイムアウト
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
        ' Concatenates fixed-width parts: fiscal year as yyyy, month as yyyyMM, prefecture as two
        ' digits, insurer as three, div as two. For example 2020, 2020-06, 13, 5 and 1 give
        ' "20202020061300501".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        ' Physical path of the application root folder, from which the .rdlc definition is loaded.
        Dim strPhysicalPath As String = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath + "/")
        Dim objDb As New OdbcDbIf
        Dim ds As New DataSet("DataSet1")

        Dim rds As Microsoft.Reporting.WebForms.ReportDataSource = New Microsoft.Reporting.WebForms.ReportDataSource
        Dim strSql As String
        ' The SQL is built before the connection opens, and every filter value comes from the
        ' fields set above.
        strSql = Sql_Select_Set()

        Try

            objDb.Connect("kokuho")

            ds = objDb.ExecuteSql3(strSql, -1)

            ' Reset clears any earlier definition and data sources before the new path and data
            ' source are attached.
            ReportViewer1.Reset()
            ReportViewer1.LocalReport.ReportPath = strPhysicalPath & "V2帳票02.rdlc"
            ' The data source name has to match the dataset name the report definition expects.
            rds.Name = "DataSet1"
            rds.Value = ds.Tables(0)
            ReportViewer1.LocalReport.DataSources.Add(rds)

            Dim bytViewer As Byte()
            Dim mimeType As String = Nothing
            Dim encoding As String = Nothing
            Dim extension As String = Nothing
            Dim streamIds As String() = Nothing
            Dim warnings As Warning() = Nothing
            ' Renders the whole report to PDF in memory; the out parameters are required by the
            ' signature but are not used afterwards.
            bytViewer = ReportViewer1.LocalReport.Render("PDF", Nothing, mimeType, encoding, extension, streamIds, warnings)

            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(bytViewer)
            ' Response.End stops the request by raising ThreadAbortException, which the empty
            ' Catch below swallows so it is not shown as an error.
            Response.End()

            ds.Dispose()
            rds = Nothing

        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            ' Any other failure is reported to the browser as an alert headed by the method name.
            Me.JMsgBox("Page_Load", ex.Message)
        Finally
            ' Runs on success, on error and on the abort raised by Response.End, so the connection
            ' is always closed.
            objDb.Disconnect()
        End Try
    End Sub

    ''' <summary>
    ''' Returns one SELECT over V02_01 for the current prefecture, insurer, month and category, one
    ''' row per DIV in ascending order, with era labels and display names added as extra columns.
    ''' </summary>
    Private Function Sql_Select_Set() As String

        Dim wrk As String = ""


        wrk = "select "
        wrk += " tb1.TUKI as tb1_TUKI"
        wrk += ",tb1.TCD as tb1_TCD"
        wrk += ",tb1.HCD as tb1_HCD"
        wrk += ",tb1.NENDO as tb1_NENDO"
        wrk += ",tb1.DIV as tb1_DIV"
        wrk += ",tb1.区分 as tb1_区分"
        wrk += ",tb1.VN2_101 as tb1_VN2_101"
        wrk += ",tb1.VN2_102 as tb1_VN2_102"
        wrk += ",tb1.VN2_104 as tb1_VN2_104"
        wrk += ",tb1.VN2_105 as tb1_VN2_105"
        wrk += ",tb1.VN2_106 as tb1_VN2_106"
        wrk += ",tb1.VN2_107 as tb1_VN2_107"
        wrk += ",tb1.VN2_108 as tb1_VN2_108"
        wrk += ",tb1.VN2_115 as tb1_VN2_115"
        wrk += ",tb1.VN2_116 as tb1_VN2_116"
        wrk += ",tb1.VN2_118 as tb1_VN2_118"
        wrk += ",tb1.VN2_121 as tb1_VN2_121"
        wrk += ",tb1.VN2_122 as tb1_VN2_122"
        wrk += ",tb1.VN2_123 as tb1_VN2_123"
        wrk += ",tb1.VN2_124 as tb1_VN2_124"
        wrk += ",tb1.VN2_125 as tb1_VN2_125"
        wrk += ",tb1.VN2_126 as tb1_VN2_126"
        wrk += ",tb1.VN2_127 as tb1_VN2_127"
        wrk += ",tb1.VN2_128 as tb1_VN2_128"
        wrk += ",tb1.VN2_130 as tb1_VN2_130"
        wrk += ",tb1.VN2_131 as tb1_VN2_131"
        wrk += ",tb1.VN2_132 as tb1_VN2_132"
        wrk += ",tb1.VN2_133 as tb1_VN2_133"
        wrk += ",tb1.VN2_134 as tb1_VN2_134"
        wrk += ",tb1.VN2_135 as tb1_VN2_135"
        wrk += ",tb1.VN2_136 as tb1_VN2_136"
        wrk += ",tb1.VN2_137 as tb1_VN2_137"
        wrk += ",tb1.VN2_138 as tb1_VN2_138"
        wrk += ",tb1.VN2_140 as tb1_VN2_140"
        wrk += ",tb1.VN2_141 as tb1_VN2_141"
        wrk += ",tb1.VN2_142 as tb1_VN2_142"
        wrk += ",tb1.VN2_143 as tb1_VN2_143"
        wrk += ",tb1.VN2_144 as tb1_VN2_144"
        wrk += ",tb1.VN2_145 as tb1_VN2_145"
        wrk += ",tb1.VN2_146 as tb1_VN2_146"
        wrk += ",tb1.VN2_147 as tb1_VN2_147"
        wrk += ",tb1.VN2_148 as tb1_VN2_148"
        wrk += ",tb1.VN2_150 as tb1_VN2_150"
        wrk += ",tb1.VN2_151 as tb1_VN2_151"
        wrk += ",tb1.VN2_152 as tb1_VN2_152"
        wrk += ",tb1.VN2_153 as tb1_VN2_153"
        wrk += ",tb1.VN2_154 as tb1_VN2_154"
        wrk += ",tb1.VN2_155 as tb1_VN2_155"
        wrk += ",tb1.VN2_156 as tb1_VN2_156"
        wrk += ",tb1.VN2_157 as tb1_VN2_157"
        wrk += ",tb1.VN2_158 as tb1_VN2_158"
        wrk += ",tb1.VN2_160 as tb1_VN2_160"
        wrk += ",tb1.VN2_161 as tb1_VN2_161"
        wrk += ",tb1.VN2_162 as tb1_VN2_162"
        wrk += ",tb1.VN2_163 as tb1_VN2_163"
        wrk += ",tb1.VN2_164 as tb1_VN2_164"
        wrk += ",tb1.VN2_165 as tb1_VN2_165"
        wrk += ",tb1.VN2_166 as tb1_VN2_166"
        wrk += ",tb1.VN2_167 as tb1_VN2_167"
        wrk += ",tb1.VN2_168 as tb1_VN2_168"
        wrk += ",tb1.VN2_170 as tb1_VN2_170"
        wrk += ",tb1.VN2_171 as tb1_VN2_171"
        wrk += ",tb1.VN2_172 as tb1_VN2_172"
        wrk += ",tb1.VN2_173 as tb1_VN2_173"
        wrk += ",tb1.VN2_174 as tb1_VN2_174"
        wrk += ",tb1.VN2_175 as tb1_VN2_175"
        wrk += ",tb1.VN2_176 as tb1_VN2_176"
        wrk += ",tb1.VN2_177 as tb1_VN2_177"
        wrk += ",tb1.VN2_178 as tb1_VN2_178"
        wrk += ",tb1.VN2_180 as tb1_VN2_180"
        wrk += ",tb1.VN2_181 as tb1_VN2_181"
        wrk += ",tb1.VN2_182 as tb1_VN2_182"
        wrk += ",tb1.VN2_183 as tb1_VN2_183"
        wrk += ",tb1.VN2_184 as tb1_VN2_184"
        wrk += ",tb1.VN2_185 as tb1_VN2_185"
        wrk += ",tb1.VN2_186 as tb1_VN2_186"
        wrk += ",tb1.VN2_187 as tb1_VN2_187"
        wrk += ",tb1.VN2_188 as tb1_VN2_188"
        wrk += ",tb1.VN2_190 as tb1_VN2_190"
        wrk += ",tb1.VN2_191 as tb1_VN2_191"
        wrk += ",tb1.VN2_192 as tb1_VN2_192"
        wrk += ",tb1.VN2_193 as tb1_VN2_193"
        wrk += ",tb1.VN2_194 as tb1_VN2_194"
        wrk += ",tb1.VN2_195 as tb1_VN2_195"
        wrk += ",tb1.VN2_196 as tb1_VN2_196"
        wrk += ",tb1.VN2_197 as tb1_VN2_197"
        wrk += ",tb1.VN2_198 as tb1_VN2_198"
        wrk += ",tb1.VN2_200 as tb1_VN2_200"
        wrk += ",tb1.VN2_201 as tb1_VN2_201"
        wrk += ",tb1.VN2_202 as tb1_VN2_202"
        wrk += ",tb1.VN2_203 as tb1_VN2_203"
        wrk += ",tb1.VN2_204 as tb1_VN2_204"
        wrk += ",tb1.VN2_205 as tb1_VN2_205"
        wrk += ",tb1.VN2_206 as tb1_VN2_206"
        wrk += ",tb1.VN2_207 as tb1_VN2_207"
        wrk += ",tb1.VN2_208 as tb1_VN2_208"
        wrk += ",tb1.VN2_210 as tb1_VN2_210"
        wrk += ",tb1.VN2_211 as tb1_VN2_211"
        wrk += ",tb1.VN2_212 as tb1_VN2_212"
        wrk += ",tb1.VN2_213 as tb1_VN2_213"
        wrk += ",tb1.VN2_214 as tb1_VN2_214"
        wrk += ",tb1.VN2_215 as tb1_VN2_215"
        wrk += ",tb1.VN2_216 as tb1_VN2_216"
        wrk += ",tb1.VN2_217 as tb1_VN2_217"
        wrk += ",tb1.VN2_218 as tb1_VN2_218"
        wrk += ",tb1.VN2_221 as tb1_VN2_221"
        wrk += ",tb1.VN2_222 as tb1_VN2_222"
        wrk += ",tb1.VN2_223 as tb1_VN2_223"
        wrk += ",tb1.VN2_224 as tb1_VN2_224"
        wrk += ",tb1.VN2_225 as tb1_VN2_225"
        wrk += ",tb1.VN2_226 as tb1_VN2_226"
        wrk += ",tb1.VN2_227 as tb1_VN2_227"
        wrk += ",tb1.VN2_228 as tb1_VN2_228"
        wrk += ",tb1.VN2_111 as tb1_VN2_111"

        ' Era-year label for the fiscal year with spaces removed; the next ten columns do the same
        ' for one to five years after and before it.
        wrk += ",'" + cm.GetWarekiR(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        wrk += ",'" + cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        wrk += ",'" + cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        wrk += ",'" + cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        wrk += ",'" + cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        wrk += ",'" + cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"

        wrk += ",'" + cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        wrk += ",'" + cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        wrk += ",'" + cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        wrk += ",'" + cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        wrk += ",'" + cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"


        wrk += ", hm1.TNM as hm1_TNM"
        wrk += ", hm1.HNM as hm1_HNM"
        wrk += ", tm1.TNM as tm1_TNM"
        ' Prefers the old insurer code when it is positive, otherwise the current one, padded to
        ' three digits; 7 becomes "007".
        wrk += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        wrk += ", gm1.GENGO as gm1_GENGO"
        wrk += ", gm1.SDATE as gm1_SDATE"
        wrk += ", gm2.GENGO as gm2_GENGO"
        wrk += ", gm2.SDATE as gm2_SDATE"
        wrk += ", gm3.GENGO as gm3_GENGO"
        wrk += ", gm3.SDATE as gm3_SDATE"
        ' Category name for gikbn1 as of the report month, added as a literal column.
        wrk += ",'" + cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) + "' as 区分名"
        ' And binds tighter than Or, so insurers 1–299, 0 and 999 go back three months and all
        ' others two. With month 2020-06-01, insurer 150 gives 2020-03-01 and insurer 300 gives
        ' 2020-04-01.
        Dim stuki As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' Inserted with the Date's default string conversion, not a fixed format.
        wrk += ",'" & stuki & "' as stuki"


        wrk += " from V02_01 as tb1"
        ' Left joins keep the V02_01 row even when no master or era row matches; the name columns
        ' are then null.
        wrk += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        wrk += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' Each GENGO join picks the era whose SDATE–EDATE range contains the date: fiscal year for
        ' gm1, month for gm2 and stuki for gm3. The dates are compared as yyyyMMdd strings.
        wrk += " left join GENGO as gm1 on gm1.SDATE <= '" + gﾈﾝﾄﾞ.ToString("yyyyMMdd") + "' AND gm1.EDATE >= '" + gﾈﾝﾄﾞ.ToString("yyyyMMdd") + "'"
        wrk += " left join GENGO as gm2 on gm2.SDATE <= '" + gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") + "' AND gm2.EDATE >= '" + gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") + "'"
        wrk += " left join GENGO as gm3 on gm3.SDATE <= '" + stuki.ToString("yyyyMMdd") + "' AND gm3.EDATE >= '" + stuki.ToString("yyyyMMdd") + "'"


        wrk += "  where tb1.TCD  =   " + gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString()
        wrk += "   and   tb1.HCD  =   " + gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString()
        ' The month is compared using the Date's default string form, unlike the yyyyMMdd strings
        ' used in the era joins.
        wrk += "   and   tb1.TUKI  =   '" & gﾈﾝｹﾞﾂ & "'"
        wrk += "   and   tb1.区分 =  " + gikbn1.ToString()

        wrk += " ORDER BY  tb1.DIV ASC"

        wrk += ";"
        Return wrk

    End Function


    ''' <summary>
    ''' Writes an inline script into the response that shows the two texts in a single alert.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)

        Dim s As String = "<script language=javascript>"
        ' Both parts are escaped for a JavaScript string literal and separated by a \n newline
        ' inside the alert text.
        s = s & "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        s += "</script>"

        Response.Write(s)

    End Sub
End Class
End Namespace
