' Renders a report as a PDF directly into the HTTP response. Page_Load copies the selection values
' from the session's Param_Struct into page fields. Sql_Select_Set turns those fields into one
' SELECT statement, and the resulting table is bound to a local ReportViewer report, rendered and
' written out. The fields are the only state the two methods share, so Page_Load must copy them
' before Sql_Select_Set is called. A missing session sends the browser to the login page, and
' other failures inside the Try are shown through JMsgBox as a JavaScript alert.
Imports Microsoft.Reporting.WebForms
Imports System.Data
Imports System.Data.Odbc
Namespace KLTAN13
Public Class V1帳票02
    Inherits System.Web.UI.Page

    Dim guserid As String
    ''' <summary>
    ''' Copied from the session parameters on every request. In the generated SQL gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
    ''' filters tb1.TCD and gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ filters tb1.HCD; gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ also decides how far back 処理月
    ''' reaches.
    ''' </summary>
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' gﾈﾝｹﾞﾂ selects the tb1.TUKI rows and anchors 処理月 and the gm2 era lookup, while gﾈﾝﾄﾞ is the
    ''' base year for the Wareki columns and the gm1 era lookup.
    ''' </summary>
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

    '共有クラスの宣言
    Dim cm As New ClsCommon

    ''' <summary>
    ''' Starts as an empty Param_Struct and is replaced in Page_Load by the instance stored in
    ''' Session("Param"); the fields above are read from it once per request.
    ''' </summary>
    Dim pm As ClsCommon.Param_Struct = New ClsCommon.Param_Struct

    ''' <summary>
    ''' Handles the whole request in one pass: read parameters, build SQL, query, render the PDF,
    ''' write the bytes and end the response. ASP.NET creates a new page instance for each request,
    ''' so the fields are filled here every time and nothing carries over between requests.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        'パラメータ取得
        If Session("Param") Is Nothing Then
            ' The single-argument Redirect ends the response by throwing ThreadAbortException, so
            ' the field copies below never run for a timed-out session. This happens outside the
            ' Try, so none of its handlers see it.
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

        ' Concatenated key. For example, gﾈﾝﾄﾞ in 2020, gﾈﾝｹﾞﾂ in March 2021, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ 5,
        ' gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ 12 and gdiv 1 give "2020" & "202103" & "05" & "012" & "01" =
        ' "20202021030501201". The d2 and d3 formats only pad, so a value wider than its pad, such
        ' as 1234 under d3, lengthens the key rather than being cut.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")


        ' Physical folder of the application root; the .rdlc report definition is looked up
        ' directly inside it.
        Dim serverPath As String = HttpContext.Current.Server.MapPath(Request.ApplicationPath + "/")
        Dim OdbcDB As OdbcDbIf = New OdbcDbIf
        Dim dstbl As DataSet = New DataSet("DataSet1")
        ' Its Name is set below to "DataSet1"; ReportViewer binds a data source to the report's
        ' dataset of the same name, so both names must stay in step.
        Dim ReportDataSource As Microsoft.Reporting.WebForms.ReportDataSource = New ReportDataSource()
        Dim ddw As String
        ' The SQL is built before the Try. An exception raised while building it, for example from
        ' one of the helper calls, is therefore not turned into an alert, and no Finally runs for
        ' it.
        ddw = Sql_Select_Set()

        Try

            ' The connection is opened inside the Try so that the Finally disconnects it whether
            ' the query succeeds, throws, or Response.End aborts the thread.
            OdbcDB.Connect("kokuho")


            ' The returned DataSet replaces the empty one created above; only Tables(0), the
            ' single result of the SELECT, is passed to the report.
            dstbl = OdbcDB.ExecuteSql3(ddw, -1)

            ' Reset returns the control to its initial state, so the one data source added below
            ' is the only one the report sees.
            ReportViewer1.Reset()
            ' The file must sit in the application root under exactly this name. Any field names
            ' inside it have to match the column aliases produced by Sql_Select_Set.
            ReportViewer1.LocalReport.ReportPath = serverPath & "V1帳票02.rdlc"
            ReportDataSource.Name = "DataSet1"
            ' An empty result still gives a valid table, so when no rows match, the report renders
            ' with no data rather than failing at this point.
            ReportDataSource.Value = dstbl.Tables(0)
            ReportViewer1.LocalReport.DataSources.Add(ReportDataSource)

            ' Variables
            Dim Bytes As Byte() = ReportViewer1.LocalReport.Render(format:="PDF", deviceInfo:=Nothing, mimeType:=Nothing, encoding:=Nothing, fileNameExtension:=Nothing, streams:=Nothing, warnings:=Nothing)

            ' Now that you have all the bytes representing the PDF report, buffer it and send it to the client.
            Response.ContentType = "Application/pdf"
            ' Dispose runs only on this path. An exception earlier in the Try skips it and goes
            ' straight to JMsgBox; Disconnect runs in the Finally.
            Response.BinaryWrite(Bytes)
            dstbl.Dispose()
            ReportDataSource = Nothing
            ' End flushes the PDF and stops the request by throwing ThreadAbortException. The
            ' handler below receives it first, and the Finally then disconnects.
            Response.End()

        Catch exTh As System.Threading.ThreadAbortException
            'Response.End()がスローする例外を補足することで、エラーを抑える


        Catch ex As Exception
            ' Any other exception from the Try, whether connecting, querying, loading the report
            ' or rendering it, is written out as a browser alert labelled with the method name.
            JMsgBox("Page_Load", ex.Message)

        Finally
            OdbcDB.Disconnect()
        End Try
    End Sub
    ''' <summary>
    ''' Builds the complete SELECT as one string from the page fields, so it must run after
    ''' Page_Load has copied them. Every source column gets an alias prefixed with its table alias.
    ''' tb1, tb3 and tb4 all read the same view and share column names, so the prefix keeps each
    ''' value under a distinct name in the result table.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        Dim Socmd As String = ""

        'select 
        Socmd = "select "
        'TB1
        Socmd = Socmd & " tb1.TUKI as tb1_TUKI"
        ' tb1's key columns come first and reach the report as tb1_TUKI, tb1_TCD and so on. tb1
        ' selects no columns from the VN1_200 to VN1_218 group, so a report reference to
        ' tb1_VN1_200 would find no such field.
        Socmd = Socmd & ",tb1.TCD as tb1_TCD"
        Socmd = Socmd & ",tb1.HCD as tb1_HCD"
        Socmd = Socmd & ",tb1.NENDO as tb1_NENDO"
        Socmd = Socmd & ",tb1.DIV as tb1_DIV"
        Socmd = Socmd & ",tb1.区分 as tb1_区分"
        Socmd = Socmd & ",tb1.VN1_101 as tb1_VN1_101"
        Socmd = Socmd & ",tb1.VN1_102 as tb1_VN1_102"
        Socmd = Socmd & ",tb1.VN1_104 as tb1_VN1_104"
        Socmd = Socmd & ",tb1.VN1_105 as tb1_VN1_105"
        Socmd = Socmd & ",tb1.VN1_106 as tb1_VN1_106"
        Socmd = Socmd & ",tb1.VN1_107 as tb1_VN1_107"
        Socmd = Socmd & ",tb1.VN1_108 as tb1_VN1_108"
        Socmd = Socmd & ",tb1.VN1_121 as tb1_VN1_121"
        Socmd = Socmd & ",tb1.VN1_122 as tb1_VN1_122"
        Socmd = Socmd & ",tb1.VN1_123 as tb1_VN1_123"
        Socmd = Socmd & ",tb1.VN1_124 as tb1_VN1_124"
        Socmd = Socmd & ",tb1.VN1_125 as tb1_VN1_125"
        Socmd = Socmd & ",tb1.VN1_126 as tb1_VN1_126"
        Socmd = Socmd & ",tb1.VN1_127 as tb1_VN1_127"
        Socmd = Socmd & ",tb1.VN1_128 as tb1_VN1_128"
        Socmd = Socmd & ",tb1.VN1_130 as tb1_VN1_130"
        Socmd = Socmd & ",tb1.VN1_131 as tb1_VN1_131"
        Socmd = Socmd & ",tb1.VN1_132 as tb1_VN1_132"
        Socmd = Socmd & ",tb1.VN1_133 as tb1_VN1_133"
        Socmd = Socmd & ",tb1.VN1_134 as tb1_VN1_134"
        Socmd = Socmd & ",tb1.VN1_135 as tb1_VN1_135"
        Socmd = Socmd & ",tb1.VN1_136 as tb1_VN1_136"
        Socmd = Socmd & ",tb1.VN1_137 as tb1_VN1_137"
        Socmd = Socmd & ",tb1.VN1_138 as tb1_VN1_138"
        Socmd = Socmd & ",tb1.VN1_140 as tb1_VN1_140"
        Socmd = Socmd & ",tb1.VN1_141 as tb1_VN1_141"
        Socmd = Socmd & ",tb1.VN1_142 as tb1_VN1_142"
        Socmd = Socmd & ",tb1.VN1_143 as tb1_VN1_143"
        Socmd = Socmd & ",tb1.VN1_144 as tb1_VN1_144"
        Socmd = Socmd & ",tb1.VN1_145 as tb1_VN1_145"
        Socmd = Socmd & ",tb1.VN1_146 as tb1_VN1_146"
        Socmd = Socmd & ",tb1.VN1_147 as tb1_VN1_147"
        Socmd = Socmd & ",tb1.VN1_148 as tb1_VN1_148"

        Socmd = Socmd & ",tb1.VN1_115 as tb1_VN1_115"
        Socmd = Socmd & ",tb1.VN1_116 as tb1_VN1_116"
        Socmd = Socmd & ",tb1.VN1_118 as tb1_VN1_118"
        Socmd = Socmd & ",tb1.VN1_150 as tb1_VN1_150"
        Socmd = Socmd & ",tb1.VN1_151 as tb1_VN1_151"
        Socmd = Socmd & ",tb1.VN1_152 as tb1_VN1_152"
        Socmd = Socmd & ",tb1.VN1_153 as tb1_VN1_153"
        Socmd = Socmd & ",tb1.VN1_154 as tb1_VN1_154"
        Socmd = Socmd & ",tb1.VN1_155 as tb1_VN1_155"
        Socmd = Socmd & ",tb1.VN1_156 as tb1_VN1_156"
        Socmd = Socmd & ",tb1.VN1_157 as tb1_VN1_157"
        Socmd = Socmd & ",tb1.VN1_158 as tb1_VN1_158"

        Socmd = Socmd & ",tb1.VN1_221 as tb1_VN1_221"
        Socmd = Socmd & ",tb1.VN1_222 as tb1_VN1_222"
        Socmd = Socmd & ",tb1.VN1_223 as tb1_VN1_223"
        Socmd = Socmd & ",tb1.VN1_224 as tb1_VN1_224"
        Socmd = Socmd & ",tb1.VN1_225 as tb1_VN1_225"
        Socmd = Socmd & ",tb1.VN1_226 as tb1_VN1_226"
        Socmd = Socmd & ",tb1.VN1_227 as tb1_VN1_227"
        Socmd = Socmd & ",tb1.VN1_228 as tb1_VN1_228"

        Socmd = Socmd & ",tb1.VN1_111 as tb1_VN1_111"
        Socmd = Socmd & ",tb1.VN1_161 as tb1_VN1_161"
        Socmd = Socmd & ",tb1.VN1_171 as tb1_VN1_171"
        Socmd = Socmd & ",tb1.VN1_181 as tb1_VN1_181"
        Socmd = Socmd & ",tb1.VN1_191 as tb1_VN1_191"

        Socmd = Socmd & ",tb1.VN1_160 as tb1_VN1_160"
        Socmd = Socmd & ",tb1.VN1_162 as tb1_VN1_162"
        Socmd = Socmd & ",tb1.VN1_163 as tb1_VN1_163"
        Socmd = Socmd & ",tb1.VN1_164 as tb1_VN1_164"
        Socmd = Socmd & ",tb1.VN1_165 as tb1_VN1_165"
        Socmd = Socmd & ",tb1.VN1_166 as tb1_VN1_166"
        Socmd = Socmd & ",tb1.VN1_167 as tb1_VN1_167"
        Socmd = Socmd & ",tb1.VN1_168 as tb1_VN1_168"
        Socmd = Socmd & ",tb1.VN1_170 as tb1_VN1_170"
        Socmd = Socmd & ",tb1.VN1_172 as tb1_VN1_172"
        Socmd = Socmd & ",tb1.VN1_173 as tb1_VN1_173"
        Socmd = Socmd & ",tb1.VN1_174 as tb1_VN1_174"
        Socmd = Socmd & ",tb1.VN1_175 as tb1_VN1_175"
        Socmd = Socmd & ",tb1.VN1_176 as tb1_VN1_176"
        Socmd = Socmd & ",tb1.VN1_177 as tb1_VN1_177"
        Socmd = Socmd & ",tb1.VN1_178 as tb1_VN1_178"
        Socmd = Socmd & ",tb1.VN1_180 as tb1_VN1_180"
        Socmd = Socmd & ",tb1.VN1_182 as tb1_VN1_182"
        Socmd = Socmd & ",tb1.VN1_183 as tb1_VN1_183"
        Socmd = Socmd & ",tb1.VN1_184 as tb1_VN1_184"
        Socmd = Socmd & ",tb1.VN1_185 as tb1_VN1_185"
        Socmd = Socmd & ",tb1.VN1_186 as tb1_VN1_186"
        Socmd = Socmd & ",tb1.VN1_187 as tb1_VN1_187"
        Socmd = Socmd & ",tb1.VN1_188 as tb1_VN1_188"
        Socmd = Socmd & ",tb1.VN1_190 as tb1_VN1_190"

        Socmd = Socmd & ",tb1.VN1_192 as tb1_VN1_192"
        Socmd = Socmd & ",tb1.VN1_193 as tb1_VN1_193"
        Socmd = Socmd & ",tb1.VN1_194 as tb1_VN1_194"
        Socmd = Socmd & ",tb1.VN1_195 as tb1_VN1_195"
        Socmd = Socmd & ",tb1.VN1_196 as tb1_VN1_196"
        Socmd = Socmd & ",tb1.VN1_197 as tb1_VN1_197"
        Socmd = Socmd & ",tb1.VN1_198 as tb1_VN1_198"

        'TB2
        Socmd = Socmd & ",tb2.VN1_501 as tb2_VN1_501"
        ' tb2 comes from the other view, V01_05, and contributes only the eight columns VN1_501 to
        ' VN1_508.
        Socmd = Socmd & ",tb2.VN1_502 as tb2_VN1_502"
        Socmd = Socmd & ",tb2.VN1_503 as tb2_VN1_503"
        Socmd = Socmd & ",tb2.VN1_504 as tb2_VN1_504"
        Socmd = Socmd & ",tb2.VN1_505 as tb2_VN1_505"
        Socmd = Socmd & ",tb2.VN1_506 as tb2_VN1_506"
        Socmd = Socmd & ",tb2.VN1_507 as tb2_VN1_507"
        Socmd = Socmd & ",tb2.VN1_508 as tb2_VN1_508"

        'TB3
        Socmd = Socmd & ",tb3.VN1_101 as tb3_VN1_101"
        ' tb3 stands for the DIV 3 row of the same key. Its list covers every VN1 column taken
        ' from tb1, plus the VN1_200 to VN1_218 group.
        Socmd = Socmd & ",tb3.VN1_102 as tb3_VN1_102"
        Socmd = Socmd & ",tb3.VN1_104 as tb3_VN1_104"
        Socmd = Socmd & ",tb3.VN1_105 as tb3_VN1_105"
        Socmd = Socmd & ",tb3.VN1_106 as tb3_VN1_106"
        Socmd = Socmd & ",tb3.VN1_107 as tb3_VN1_107"
        Socmd = Socmd & ",tb3.VN1_108 as tb3_VN1_108"

        Socmd = Socmd & ",tb3.VN1_115 as tb3_VN1_115"
        Socmd = Socmd & ",tb3.VN1_116 as tb3_VN1_116"
        Socmd = Socmd & ",tb3.VN1_118 as tb3_VN1_118"
        Socmd = Socmd & ",tb3.VN1_121 as tb3_VN1_121"
        Socmd = Socmd & ",tb3.VN1_122 as tb3_VN1_122"
        Socmd = Socmd & ",tb3.VN1_123 as tb3_VN1_123"
        Socmd = Socmd & ",tb3.VN1_124 as tb3_VN1_124"
        Socmd = Socmd & ",tb3.VN1_125 as tb3_VN1_125"
        Socmd = Socmd & ",tb3.VN1_126 as tb3_VN1_126"
        Socmd = Socmd & ",tb3.VN1_127 as tb3_VN1_127"
        Socmd = Socmd & ",tb3.VN1_128 as tb3_VN1_128"
        Socmd = Socmd & ",tb3.VN1_130 as tb3_VN1_130"
        Socmd = Socmd & ",tb3.VN1_131 as tb3_VN1_131"
        Socmd = Socmd & ",tb3.VN1_132 as tb3_VN1_132"
        Socmd = Socmd & ",tb3.VN1_133 as tb3_VN1_133"
        Socmd = Socmd & ",tb3.VN1_134 as tb3_VN1_134"
        Socmd = Socmd & ",tb3.VN1_135 as tb3_VN1_135"
        Socmd = Socmd & ",tb3.VN1_136 as tb3_VN1_136"
        Socmd = Socmd & ",tb3.VN1_137 as tb3_VN1_137"
        Socmd = Socmd & ",tb3.VN1_138 as tb3_VN1_138"
        Socmd = Socmd & ",tb3.VN1_140 as tb3_VN1_140"
        Socmd = Socmd & ",tb3.VN1_141 as tb3_VN1_141"
        Socmd = Socmd & ",tb3.VN1_142 as tb3_VN1_142"
        Socmd = Socmd & ",tb3.VN1_143 as tb3_VN1_143"
        Socmd = Socmd & ",tb3.VN1_144 as tb3_VN1_144"
        Socmd = Socmd & ",tb3.VN1_145 as tb3_VN1_145"
        Socmd = Socmd & ",tb3.VN1_146 as tb3_VN1_146"
        Socmd = Socmd & ",tb3.VN1_147 as tb3_VN1_147"
        Socmd = Socmd & ",tb3.VN1_148 as tb3_VN1_148"

        Socmd = Socmd & ",tb3.VN1_150 as tb3_VN1_150"
        Socmd = Socmd & ",tb3.VN1_151 as tb3_VN1_151"
        Socmd = Socmd & ",tb3.VN1_152 as tb3_VN1_152"
        Socmd = Socmd & ",tb3.VN1_153 as tb3_VN1_153"
        Socmd = Socmd & ",tb3.VN1_154 as tb3_VN1_154"
        Socmd = Socmd & ",tb3.VN1_155 as tb3_VN1_155"
        Socmd = Socmd & ",tb3.VN1_156 as tb3_VN1_156"
        Socmd = Socmd & ",tb3.VN1_157 as tb3_VN1_157"
        Socmd = Socmd & ",tb3.VN1_158 as tb3_VN1_158"

        Socmd = Socmd & ",tb3.VN1_160 as tb3_VN1_160"
        Socmd = Socmd & ",tb3.VN1_161 as tb3_VN1_161"
        Socmd = Socmd & ",tb3.VN1_162 as tb3_VN1_162"
        Socmd = Socmd & ",tb3.VN1_163 as tb3_VN1_163"
        Socmd = Socmd & ",tb3.VN1_164 as tb3_VN1_164"
        Socmd = Socmd & ",tb3.VN1_165 as tb3_VN1_165"
        Socmd = Socmd & ",tb3.VN1_166 as tb3_VN1_166"
        Socmd = Socmd & ",tb3.VN1_167 as tb3_VN1_167"
        Socmd = Socmd & ",tb3.VN1_168 as tb3_VN1_168"
        Socmd = Socmd & ",tb3.VN1_170 as tb3_VN1_170"
        Socmd = Socmd & ",tb3.VN1_171 as tb3_VN1_171"
        Socmd = Socmd & ",tb3.VN1_172 as tb3_VN1_172"
        Socmd = Socmd & ",tb3.VN1_173 as tb3_VN1_173"
        Socmd = Socmd & ",tb3.VN1_174 as tb3_VN1_174"
        Socmd = Socmd & ",tb3.VN1_175 as tb3_VN1_175"
        Socmd = Socmd & ",tb3.VN1_176 as tb3_VN1_176"
        Socmd = Socmd & ",tb3.VN1_177 as tb3_VN1_177"
        Socmd = Socmd & ",tb3.VN1_178 as tb3_VN1_178"
        Socmd = Socmd & ",tb3.VN1_180 as tb3_VN1_180"
        Socmd = Socmd & ",tb3.VN1_181 as tb3_VN1_181"
        Socmd = Socmd & ",tb3.VN1_182 as tb3_VN1_182"
        Socmd = Socmd & ",tb3.VN1_183 as tb3_VN1_183"
        Socmd = Socmd & ",tb3.VN1_184 as tb3_VN1_184"
        Socmd = Socmd & ",tb3.VN1_185 as tb3_VN1_185"
        Socmd = Socmd & ",tb3.VN1_186 as tb3_VN1_186"
        Socmd = Socmd & ",tb3.VN1_187 as tb3_VN1_187"
        Socmd = Socmd & ",tb3.VN1_188 as tb3_VN1_188"
        Socmd = Socmd & ",tb3.VN1_190 as tb3_VN1_190"
        Socmd = Socmd & ",tb3.VN1_191 as tb3_VN1_191"
        Socmd = Socmd & ",tb3.VN1_192 as tb3_VN1_192"
        Socmd = Socmd & ",tb3.VN1_193 as tb3_VN1_193"
        Socmd = Socmd & ",tb3.VN1_194 as tb3_VN1_194"
        Socmd = Socmd & ",tb3.VN1_195 as tb3_VN1_195"
        Socmd = Socmd & ",tb3.VN1_196 as tb3_VN1_196"
        Socmd = Socmd & ",tb3.VN1_197 as tb3_VN1_197"
        Socmd = Socmd & ",tb3.VN1_198 as tb3_VN1_198"

        Socmd = Socmd & ",tb3.VN1_200 as tb3_VN1_200"
        Socmd = Socmd & ",tb3.VN1_201 as tb3_VN1_201"
        Socmd = Socmd & ",tb3.VN1_202 as tb3_VN1_202"
        Socmd = Socmd & ",tb3.VN1_203 as tb3_VN1_203"
        Socmd = Socmd & ",tb3.VN1_204 as tb3_VN1_204"
        Socmd = Socmd & ",tb3.VN1_205 as tb3_VN1_205"
        Socmd = Socmd & ",tb3.VN1_206 as tb3_VN1_206"
        Socmd = Socmd & ",tb3.VN1_207 as tb3_VN1_207"
        Socmd = Socmd & ",tb3.VN1_208 as tb3_VN1_208"
        Socmd = Socmd & ",tb3.VN1_210 as tb3_VN1_210"
        Socmd = Socmd & ",tb3.VN1_211 as tb3_VN1_211"
        Socmd = Socmd & ",tb3.VN1_212 as tb3_VN1_212"
        Socmd = Socmd & ",tb3.VN1_213 as tb3_VN1_213"
        Socmd = Socmd & ",tb3.VN1_214 as tb3_VN1_214"
        Socmd = Socmd & ",tb3.VN1_215 as tb3_VN1_215"
        Socmd = Socmd & ",tb3.VN1_216 as tb3_VN1_216"
        Socmd = Socmd & ",tb3.VN1_217 as tb3_VN1_217"
        Socmd = Socmd & ",tb3.VN1_218 as tb3_VN1_218"

        Socmd = Socmd & ",tb3.VN1_221 as tb3_VN1_221"
        Socmd = Socmd & ",tb3.VN1_222 as tb3_VN1_222"
        Socmd = Socmd & ",tb3.VN1_223 as tb3_VN1_223"
        Socmd = Socmd & ",tb3.VN1_224 as tb3_VN1_224"
        Socmd = Socmd & ",tb3.VN1_225 as tb3_VN1_225"
        Socmd = Socmd & ",tb3.VN1_226 as tb3_VN1_226"
        Socmd = Socmd & ",tb3.VN1_227 as tb3_VN1_227"
        Socmd = Socmd & ",tb3.VN1_228 as tb3_VN1_228"
        Socmd = Socmd & ",tb3.VN1_111 as tb3_VN1_111"
        'TB4
        Socmd = Socmd & ",tb4.VN1_101 as tb4_VN1_101"
        ' tb4 stands for the DIV 4 row and selects exactly the same columns as tb3, differing only
        ' in the prefix.
        Socmd = Socmd & ",tb4.VN1_102 as tb4_VN1_102"
        Socmd = Socmd & ",tb4.VN1_104 as tb4_VN1_104"
        Socmd = Socmd & ",tb4.VN1_105 as tb4_VN1_105"
        Socmd = Socmd & ",tb4.VN1_106 as tb4_VN1_106"
        Socmd = Socmd & ",tb4.VN1_107 as tb4_VN1_107"
        Socmd = Socmd & ",tb4.VN1_108 as tb4_VN1_108"

        Socmd = Socmd & ",tb4.VN1_115 as tb4_VN1_115"
        Socmd = Socmd & ",tb4.VN1_116 as tb4_VN1_116"
        Socmd = Socmd & ",tb4.VN1_118 as tb4_VN1_118"
        Socmd = Socmd & ",tb4.VN1_121 as tb4_VN1_121"
        Socmd = Socmd & ",tb4.VN1_122 as tb4_VN1_122"
        Socmd = Socmd & ",tb4.VN1_123 as tb4_VN1_123"
        Socmd = Socmd & ",tb4.VN1_124 as tb4_VN1_124"
        Socmd = Socmd & ",tb4.VN1_125 as tb4_VN1_125"
        Socmd = Socmd & ",tb4.VN1_126 as tb4_VN1_126"
        Socmd = Socmd & ",tb4.VN1_127 as tb4_VN1_127"
        Socmd = Socmd & ",tb4.VN1_128 as tb4_VN1_128"
        Socmd = Socmd & ",tb4.VN1_130 as tb4_VN1_130"
        Socmd = Socmd & ",tb4.VN1_131 as tb4_VN1_131"
        Socmd = Socmd & ",tb4.VN1_132 as tb4_VN1_132"
        Socmd = Socmd & ",tb4.VN1_133 as tb4_VN1_133"
        Socmd = Socmd & ",tb4.VN1_134 as tb4_VN1_134"
        Socmd = Socmd & ",tb4.VN1_135 as tb4_VN1_135"
        Socmd = Socmd & ",tb4.VN1_136 as tb4_VN1_136"
        Socmd = Socmd & ",tb4.VN1_137 as tb4_VN1_137"
        Socmd = Socmd & ",tb4.VN1_138 as tb4_VN1_138"
        Socmd = Socmd & ",tb4.VN1_140 as tb4_VN1_140"
        Socmd = Socmd & ",tb4.VN1_141 as tb4_VN1_141"
        Socmd = Socmd & ",tb4.VN1_142 as tb4_VN1_142"
        Socmd = Socmd & ",tb4.VN1_143 as tb4_VN1_143"
        Socmd = Socmd & ",tb4.VN1_144 as tb4_VN1_144"
        Socmd = Socmd & ",tb4.VN1_145 as tb4_VN1_145"
        Socmd = Socmd & ",tb4.VN1_146 as tb4_VN1_146"
        Socmd = Socmd & ",tb4.VN1_147 as tb4_VN1_147"
        Socmd = Socmd & ",tb4.VN1_148 as tb4_VN1_148"

        Socmd = Socmd & ",tb4.VN1_150 as tb4_VN1_150"
        Socmd = Socmd & ",tb4.VN1_151 as tb4_VN1_151"
        Socmd = Socmd & ",tb4.VN1_152 as tb4_VN1_152"
        Socmd = Socmd & ",tb4.VN1_153 as tb4_VN1_153"
        Socmd = Socmd & ",tb4.VN1_154 as tb4_VN1_154"
        Socmd = Socmd & ",tb4.VN1_155 as tb4_VN1_155"
        Socmd = Socmd & ",tb4.VN1_156 as tb4_VN1_156"
        Socmd = Socmd & ",tb4.VN1_157 as tb4_VN1_157"
        Socmd = Socmd & ",tb4.VN1_158 as tb4_VN1_158"

        Socmd = Socmd & ",tb4.VN1_160 as tb4_VN1_160"
        Socmd = Socmd & ",tb4.VN1_161 as tb4_VN1_161"
        Socmd = Socmd & ",tb4.VN1_162 as tb4_VN1_162"
        Socmd = Socmd & ",tb4.VN1_163 as tb4_VN1_163"
        Socmd = Socmd & ",tb4.VN1_164 as tb4_VN1_164"
        Socmd = Socmd & ",tb4.VN1_165 as tb4_VN1_165"
        Socmd = Socmd & ",tb4.VN1_166 as tb4_VN1_166"
        Socmd = Socmd & ",tb4.VN1_167 as tb4_VN1_167"
        Socmd = Socmd & ",tb4.VN1_168 as tb4_VN1_168"
        Socmd = Socmd & ",tb4.VN1_170 as tb4_VN1_170"
        Socmd = Socmd & ",tb4.VN1_171 as tb4_VN1_171"
        Socmd = Socmd & ",tb4.VN1_172 as tb4_VN1_172"
        Socmd = Socmd & ",tb4.VN1_173 as tb4_VN1_173"
        Socmd = Socmd & ",tb4.VN1_174 as tb4_VN1_174"
        Socmd = Socmd & ",tb4.VN1_175 as tb4_VN1_175"
        Socmd = Socmd & ",tb4.VN1_176 as tb4_VN1_176"
        Socmd = Socmd & ",tb4.VN1_177 as tb4_VN1_177"
        Socmd = Socmd & ",tb4.VN1_178 as tb4_VN1_178"
        Socmd = Socmd & ",tb4.VN1_180 as tb4_VN1_180"
        Socmd = Socmd & ",tb4.VN1_181 as tb4_VN1_181"
        Socmd = Socmd & ",tb4.VN1_182 as tb4_VN1_182"
        Socmd = Socmd & ",tb4.VN1_183 as tb4_VN1_183"
        Socmd = Socmd & ",tb4.VN1_184 as tb4_VN1_184"
        Socmd = Socmd & ",tb4.VN1_185 as tb4_VN1_185"
        Socmd = Socmd & ",tb4.VN1_186 as tb4_VN1_186"
        Socmd = Socmd & ",tb4.VN1_187 as tb4_VN1_187"
        Socmd = Socmd & ",tb4.VN1_188 as tb4_VN1_188"
        Socmd = Socmd & ",tb4.VN1_190 as tb4_VN1_190"
        Socmd = Socmd & ",tb4.VN1_191 as tb4_VN1_191"
        Socmd = Socmd & ",tb4.VN1_192 as tb4_VN1_192"
        Socmd = Socmd & ",tb4.VN1_193 as tb4_VN1_193"
        Socmd = Socmd & ",tb4.VN1_194 as tb4_VN1_194"
        Socmd = Socmd & ",tb4.VN1_195 as tb4_VN1_195"
        Socmd = Socmd & ",tb4.VN1_196 as tb4_VN1_196"
        Socmd = Socmd & ",tb4.VN1_197 as tb4_VN1_197"
        Socmd = Socmd & ",tb4.VN1_198 as tb4_VN1_198"

        Socmd = Socmd & ",tb4.VN1_200 as tb4_VN1_200"
        Socmd = Socmd & ",tb4.VN1_201 as tb4_VN1_201"
        Socmd = Socmd & ",tb4.VN1_202 as tb4_VN1_202"
        Socmd = Socmd & ",tb4.VN1_203 as tb4_VN1_203"
        Socmd = Socmd & ",tb4.VN1_204 as tb4_VN1_204"
        Socmd = Socmd & ",tb4.VN1_205 as tb4_VN1_205"
        Socmd = Socmd & ",tb4.VN1_206 as tb4_VN1_206"
        Socmd = Socmd & ",tb4.VN1_207 as tb4_VN1_207"
        Socmd = Socmd & ",tb4.VN1_208 as tb4_VN1_208"
        Socmd = Socmd & ",tb4.VN1_210 as tb4_VN1_210"
        Socmd = Socmd & ",tb4.VN1_211 as tb4_VN1_211"
        Socmd = Socmd & ",tb4.VN1_212 as tb4_VN1_212"
        Socmd = Socmd & ",tb4.VN1_213 as tb4_VN1_213"
        Socmd = Socmd & ",tb4.VN1_214 as tb4_VN1_214"
        Socmd = Socmd & ",tb4.VN1_215 as tb4_VN1_215"
        Socmd = Socmd & ",tb4.VN1_216 as tb4_VN1_216"
        Socmd = Socmd & ",tb4.VN1_217 as tb4_VN1_217"
        Socmd = Socmd & ",tb4.VN1_218 as tb4_VN1_218"

        Socmd = Socmd & ",tb4.VN1_221 as tb4_VN1_221"
        Socmd = Socmd & ",tb4.VN1_222 as tb4_VN1_222"
        Socmd = Socmd & ",tb4.VN1_223 as tb4_VN1_223"
        Socmd = Socmd & ",tb4.VN1_224 as tb4_VN1_224"
        Socmd = Socmd & ",tb4.VN1_225 as tb4_VN1_225"
        Socmd = Socmd & ",tb4.VN1_226 as tb4_VN1_226"
        Socmd = Socmd & ",tb4.VN1_227 as tb4_VN1_227"
        Socmd = Socmd & ",tb4.VN1_228 as tb4_VN1_228"
        Socmd = Socmd & ",tb4.VN1_111 as tb4_VN1_111"

        '和暦への置き換え(YYYY年→和暦年への置き換え)
        Socmd = Socmd & ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        ' The Wareki values are computed in Visual Basic, not in SQL, and inserted as quoted
        ' literals, so every returned row carries the same text. Wareki1 to Wareki5 and Wareki01
        ' to Wareki05 come from the dates one to five years after and before gﾈﾝﾄﾞ. For gﾈﾝﾄﾞ in
        ' 2020, Wareki3 is built from 2023 and Wareki02 from 2018. Spaces are removed from each
        ' value.
        Socmd = Socmd & ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        Socmd = Socmd & ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        Socmd = Socmd & ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        Socmd = Socmd & ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        Socmd = Socmd & ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"
        Socmd = Socmd & ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        Socmd = Socmd & ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        Socmd = Socmd & ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        Socmd = Socmd & ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        Socmd = Socmd & ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"

        'hm1.hcd
        Socmd = Socmd & ", hm1.TNM as hm1_TNM"
        ' Master names come from left joins, so a missing 保険者マスタ or 都道府県ﾏｽﾀ row yields nulls
        ' instead of dropping the report row. The hm1_hcd expression that follows prints oldhcd
        ' when it is greater than zero, and hcd otherwise, as three digits via 'FM000'. oldhcd 0
        ' or null with hcd 7 gives "007", and oldhcd 45 gives "045".
        Socmd = Socmd & ", hm1.HNM as hm1_HNM"
        Socmd = Socmd & ", tm1.TNM as tm1_TNM"
        'hm1.hcd
        Socmd = Socmd & ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"

        ' Era name and start date for three dates: gm1 for gﾈﾝﾄﾞ, gm2 for gﾈﾝｹﾞﾂ and gm3 for 処理月,
        ' matched by the range joins further down.
        Socmd = Socmd & ", gm1.GENGO as gm1_GENGO"
        Socmd = Socmd & ", gm1.SDATE as gm1_SDATE"
        Socmd = Socmd & ", gm2.GENGO as gm2_GENGO"
        Socmd = Socmd & ", gm2.SDATE as gm2_SDATE"
        Socmd = Socmd & ", gm3.GENGO as gm3_GENGO"
        Socmd = Socmd & ", gm3.SDATE as gm3_SDATE"

        '対象年月表示
        Socmd = Socmd & ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"

        ' 処理月 goes back three months when gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ is 0, 999 or between 1 and 299, and two
        ' months for any other value. And binds tighter than Or, so the test reads (1 to 299) Or 0
        ' Or 999. With gﾈﾝｹﾞﾂ of 2021-03-01, a value of 150 gives 2020-12-01 and 300 gives
        ' 2021-01-01. IIf evaluates both DateAdd calls and returns Object, which is converted back
        ' to Date on assignment.
        Dim 処理月 As Date
        処理月 = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or _
                           gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), _
                           DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' Visual Basic's implicit conversion turns the Date into text, so this literal follows the
        ' server's culture settings rather than a fixed format. The tb1.TUKI filter below is built
        ' the same way.
        Socmd = Socmd & ",'" & 処理月 & "' as stuki"

        'from
        Socmd = Socmd & " from V01_01 as tb1"
        ' These are inner joins. A tb1 row is kept only when V01_05 and the DIV 3 and DIV 4 rows
        ' of V01_01 all exist for the same TCD, HCD, TUKI and 区分; if any one is missing, the query
        ' returns no rows. Several matching tb2 rows would multiply the output rows.
        Socmd = Socmd & " inner join V01_05 as tb2 on tb1.TCD =  tb2.TCD"
        Socmd = Socmd & " and tb1.HCD =  tb2.HCD and tb1.TUKI =  tb2.TUKI"
        Socmd = Socmd & " and tb1.区分 =  tb2.区分"
        ' tb3 and tb4 are self-joins of V01_01. Which DIV each stands for is fixed only in the
        ' WHERE clause, not in these ON conditions.
        Socmd = Socmd & " inner join V01_01 as tb3 on tb1.TCD =  tb3.TCD"
        Socmd = Socmd & " and tb1.HCD =  tb3.HCD and tb1.TUKI =  tb3.TUKI"
        Socmd = Socmd & " and tb1.区分 =  tb3.区分"
        Socmd = Socmd & " inner join V01_01 as tb4 on tb1.TCD =  tb4.TCD"
        Socmd = Socmd & " and tb1.HCD =  tb4.HCD and tb1.TUKI =  tb4.TUKI"
        Socmd = Socmd & " and tb1.区分 =  tb4.区分"

        Socmd = Socmd & " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD"
        Socmd = Socmd & " and  hm1.HCD = tb1.HCD"
        'tm1
        Socmd = Socmd & " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"


        '現在の元号を取り出す。
        Socmd = Socmd & " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        ' The era ranges are matched by comparing yyyyMMdd strings with SDATE and EDATE, and that
        ' text order follows date order only while those columns hold the same eight-digit form. A
        ' date outside every range leaves the era columns null, and overlapping ranges would
        ' duplicate rows.
        Socmd = Socmd & " AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        '現在の元号を取り出す。
        Socmd = Socmd & " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        Socmd = Socmd & " AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        '現在の元号を取り出す。
        Socmd = Socmd & " left join GENGO as gm3 on gm3.SDATE <= '" & 処理月.ToString("yyyyMMdd") & "'"
        Socmd = Socmd & " AND gm3.EDATE >= '" & 処理月.ToString("yyyyMMdd") & "'"

        ' TCD, HCD and 区分 are written as unquoted numbers, while TUKI is compared with a quoted
        ' date string.
        Socmd = Socmd & "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "  "
        Socmd = Socmd & " and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "  "
        Socmd = Socmd & " and   tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "' "
        Socmd = Socmd & " and   tb1.区分 =  " & gikbn1.ToString & " "
        ' tb1 supplies the DIV 1 and DIV 2 rows, and each is paired with the same DIV 3 row (tb3)
        ' and DIV 4 row (tb4). DIV 3 and 4 therefore reach the report as prefixed columns, not as
        ' rows of their own.
        Socmd = Socmd & " and   tb1.DIV between 1 and 2  "

        Socmd = Socmd & " and   tb1.TCD = tb3.TCD  "
        Socmd = Socmd & " and   tb1.HCD = tb3.HCD  "
        Socmd = Socmd & " and   tb1.TUKI = tb3.TUKI  "
        Socmd = Socmd & " and   tb1.区分 = tb3.区分  "
        Socmd = Socmd & " and   tb3.DIV = 3  "

        Socmd = Socmd & " and   tb1.TCD = tb4.TCD  "
        Socmd = Socmd & " and   tb1.HCD = tb4.HCD  "
        Socmd = Socmd & " and   tb1.TUKI = tb4.TUKI  "
        Socmd = Socmd & " and   tb1.区分 = tb4.区分  "
        Socmd = Socmd & " and   tb4.DIV = 4"

        ' Ascending DIV puts the DIV 1 row ahead of the DIV 2 row in the table the report reads.
        Socmd = Socmd & " ORDER BY  tb1.DIV ASC"
        Socmd = Socmd & ";"

        Return Socmd
    End Function
    ''' <summary>
    ''' Reports an error by writing a script block into the response; the only caller passes the
    ''' method name as pMsg1 and the exception message as pMsg2.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim Omsg As String = "<script language=javascript>"
        ' JavaScriptStringEncode escapes quotes, backslashes and line breaks, so each message
        ' stays inside the single-quoted alert string. The \n between the two parts is a literal
        ' backslash-n in Visual Basic, which JavaScript reads as a line break.
        Omsg = Omsg & "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        Omsg = Omsg & "</script>"
        ' Written directly to the output during Page_Load, so the script ends up ahead of the
        ' markup the page renders afterwards.
        Response.Write(Omsg)
    End Sub
End Class
End Namespace
