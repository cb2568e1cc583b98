' Renders a single-insurer report as a PDF that becomes the whole HTTP response. Page_Load
' restores the caller's selections from the session into page fields, and Sql_Select_Set reads
' those fields to build one SELECT statement. The statement joins two view tables with the
' insurer, prefecture and era masters. Its first result table is bound to the local report
' definition, and the rendered bytes are written out. Any other exception becomes a browser alert
' through JMsgBox, and Disconnect sits in the Finally block so the ODBC connection is released
' after success and failure alike.
Namespace KLTAN13
Public Class V4帳票02
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Copies of the session parameters, refilled on each load, so they only hold values for the
    ''' current request. Sql_Select_Set depends on them having been set before it is called.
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
    ''' cm supplies the era-label and category-name helpers used while building the query. pm is
    ''' overwritten by the session value before any field is read from it.
    ''' </summary>
    Dim cm As New ClsCommon  '共通クラス
    Dim pm As New ClsCommon.Param_Struct  '引き渡しパラメタ

    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        Dim appPath As String
        Dim Oracle As OdbcDbIf
        Dim Ds As DataSet
        Dim rds As Microsoft.Reporting.WebForms.ReportDataSource
        Dim strSQL As String

        'Session情報の取得
        If Session("Param") Is Nothing Then
            ''処理が何もないので、とりあえずタイムアウトだけはじく
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            ' The session entry must hold a Param_Struct, or this conversion throws before any
            ' field is copied.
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
        ' Concatenates fixed-width parts. For example, fiscal year 2020, month 2021-03, prefecture
        ' 13, insurer 5 and div 1 give "2020" & "202103" & "13" & "005" & "01" =
        ' "20202021031300501".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        ' Physical folder of the application root, where the .rdlc file is looked up.
        appPath = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath & "/")
        Oracle = New OdbcDbIf
        Ds = New DataSet("DataSet1")

        rds = New Microsoft.Reporting.WebForms.ReportDataSource

        strSQL = Sql_Select_Set()

        Try
            Oracle.Connect("kokuho")
            ' The returned DataSet replaces the empty one created above, and only its first table
            ' is used by the report.
            Ds = Oracle.ExecuteSql3(strSQL, -1)
            '-------------------------------------------------
            'V4帳票02
            '-------------------------------------------------
            ReportViewer1.Reset()

            ReportViewer1.LocalReport.ReportPath = appPath & "V4帳票02.rdlc"

            ' The data source name must match the dataset name declared inside the .rdlc, or
            ' LocalReport cannot find the data and rendering fails.
            rds.Name = "DataSet1"
            rds.Value = Ds.Tables(0)
            ReportViewer1.LocalReport.DataSources.Add(rds)

            Dim mimeType As String = Nothing
            Dim encoding As String = Nothing
            Dim extension As String = Nothing
            Dim streamids As String() = Nothing
            Dim warnings As Microsoft.Reporting.WebForms.Warning() = Nothing
            ' Renders the entire report in memory as PDF bytes. The encoding, extension, stream
            ' and warning outputs are requested but not inspected.
            Dim bytes As Byte() = ReportViewer1.LocalReport.Render("PDF", Nothing, mimeType, encoding, extension, streamids, warnings)

            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(bytes)
            ' Ending the response keeps the page's own markup from being appended after the PDF
            ' bytes. It raises ThreadAbortException, which the first Catch absorbs.
            Response.End()

            Ds.Dispose()
            rds = Nothing

            '-------------------------------------------------
        Catch afe As System.Threading.ThreadAbortException
            'Response.End()で発生するので、それをcatchしてスルー　
        Catch ex As Exception
            ' Reports the failure to the browser as a script alert instead of letting the
            ' exception propagate to the error page.
            JMsgBox("Page_Load", ex.Message)
        Finally
            ' Runs after the thread abort from Response.End as well, so the connection is closed
            ' on both the normal and the error path.
            Oracle.Disconnect()
        End Try


    End Sub


    ''' <summary>
    ''' Builds the full SQL text by string concatenation from the page fields. Nothing is passed as
    ''' a parameter, so every value's string form appears directly in the statement.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        Dim strSQL = ""

        strSQL = "select "
        ' Each column is aliased with its table prefix so that same-named columns from tb1, tb2
        ' and the masters stay distinct. The report refers to these alias names.
        strSQL += " tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.DIV as tb1_DIV"
        strSQL += ",tb1.区分 as tb1_区分"
        strSQL += ",tb1.VN4_101 as tb1_VN4_101"
        strSQL += ",tb1.VN4_102 as tb1_VN4_102"
        strSQL += ",tb1.VN4_104 as tb1_VN4_104"
        strSQL += ",tb1.VN4_105 as tb1_VN4_105"
        strSQL += ",tb1.VN4_106 as tb1_VN4_106"
        strSQL += ",tb1.VN4_107 as tb1_VN4_107"
        strSQL += ",tb1.VN4_108 as tb1_VN4_108"
        strSQL += ",tb1.VN4_115 as tb1_VN4_115"
        strSQL += ",tb1.VN4_116 as tb1_VN4_116"
        strSQL += ",tb1.VN4_118 as tb1_VN4_118"
        strSQL += ",tb1.VN4_121 as tb1_VN4_121"
        strSQL += ",tb1.VN4_122 as tb1_VN4_122"
        strSQL += ",tb1.VN4_123 as tb1_VN4_123"
        strSQL += ",tb1.VN4_124 as tb1_VN4_124"
        strSQL += ",tb1.VN4_125 as tb1_VN4_125"
        strSQL += ",tb1.VN4_126 as tb1_VN4_126"
        strSQL += ",tb1.VN4_127 as tb1_VN4_127"
        strSQL += ",tb1.VN4_128 as tb1_VN4_128"
        strSQL += ",tb1.VN4_130 as tb1_VN4_130"
        strSQL += ",tb1.VN4_131 as tb1_VN4_131"
        strSQL += ",tb1.VN4_132 as tb1_VN4_132"
        strSQL += ",tb1.VN4_133 as tb1_VN4_133"
        strSQL += ",tb1.VN4_134 as tb1_VN4_134"
        strSQL += ",tb1.VN4_135 as tb1_VN4_135"
        strSQL += ",tb1.VN4_136 as tb1_VN4_136"
        strSQL += ",tb1.VN4_137 as tb1_VN4_137"
        strSQL += ",tb1.VN4_138 as tb1_VN4_138"
        strSQL += ",tb1.VN4_140 as tb1_VN4_140"
        strSQL += ",tb1.VN4_141 as tb1_VN4_141"
        strSQL += ",tb1.VN4_142 as tb1_VN4_142"
        strSQL += ",tb1.VN4_143 as tb1_VN4_143"
        strSQL += ",tb1.VN4_144 as tb1_VN4_144"
        strSQL += ",tb1.VN4_145 as tb1_VN4_145"
        strSQL += ",tb1.VN4_146 as tb1_VN4_146"
        strSQL += ",tb1.VN4_147 as tb1_VN4_147"
        strSQL += ",tb1.VN4_148 as tb1_VN4_148"
        strSQL += ",tb1.VN4_150 as tb1_VN4_150"
        strSQL += ",tb1.VN4_151 as tb1_VN4_151"
        strSQL += ",tb1.VN4_152 as tb1_VN4_152"
        strSQL += ",tb1.VN4_153 as tb1_VN4_153"
        strSQL += ",tb1.VN4_154 as tb1_VN4_154"
        strSQL += ",tb1.VN4_155 as tb1_VN4_155"
        strSQL += ",tb1.VN4_156 as tb1_VN4_156"
        strSQL += ",tb1.VN4_157 as tb1_VN4_157"
        strSQL += ",tb1.VN4_158 as tb1_VN4_158"
        strSQL += ",tb1.VN4_160 as tb1_VN4_160"
        strSQL += ",tb1.VN4_161 as tb1_VN4_161"
        strSQL += ",tb1.VN4_162 as tb1_VN4_162"
        strSQL += ",tb1.VN4_163 as tb1_VN4_163"
        strSQL += ",tb1.VN4_164 as tb1_VN4_164"
        strSQL += ",tb1.VN4_165 as tb1_VN4_165"
        strSQL += ",tb1.VN4_166 as tb1_VN4_166"
        strSQL += ",tb1.VN4_167 as tb1_VN4_167"
        strSQL += ",tb1.VN4_168 as tb1_VN4_168"
        strSQL += ",tb1.VN4_170 as tb1_VN4_170"
        strSQL += ",tb1.VN4_171 as tb1_VN4_171"
        strSQL += ",tb1.VN4_172 as tb1_VN4_172"
        strSQL += ",tb1.VN4_173 as tb1_VN4_173"
        strSQL += ",tb1.VN4_174 as tb1_VN4_174"
        strSQL += ",tb1.VN4_175 as tb1_VN4_175"
        strSQL += ",tb1.VN4_176 as tb1_VN4_176"
        strSQL += ",tb1.VN4_177 as tb1_VN4_177"
        strSQL += ",tb1.VN4_178 as tb1_VN4_178"
        strSQL += ",tb1.VN4_180 as tb1_VN4_180"
        strSQL += ",tb1.VN4_181 as tb1_VN4_181"
        strSQL += ",tb1.VN4_182 as tb1_VN4_182"
        strSQL += ",tb1.VN4_183 as tb1_VN4_183"
        strSQL += ",tb1.VN4_184 as tb1_VN4_184"
        strSQL += ",tb1.VN4_185 as tb1_VN4_185"
        strSQL += ",tb1.VN4_186 as tb1_VN4_186"
        strSQL += ",tb1.VN4_187 as tb1_VN4_187"
        strSQL += ",tb1.VN4_188 as tb1_VN4_188"
        strSQL += ",tb1.VN4_190 as tb1_VN4_190"
        strSQL += ",tb1.VN4_191 as tb1_VN4_191"
        strSQL += ",tb1.VN4_192 as tb1_VN4_192"
        strSQL += ",tb1.VN4_193 as tb1_VN4_193"
        strSQL += ",tb1.VN4_194 as tb1_VN4_194"
        strSQL += ",tb1.VN4_195 as tb1_VN4_195"
        strSQL += ",tb1.VN4_196 as tb1_VN4_196"
        strSQL += ",tb1.VN4_197 as tb1_VN4_197"
        strSQL += ",tb1.VN4_198 as tb1_VN4_198"
        strSQL += ",tb1.VN4_200 as tb1_VN4_200"
        strSQL += ",tb1.VN4_201 as tb1_VN4_201"
        strSQL += ",tb1.VN4_202 as tb1_VN4_202"
        strSQL += ",tb1.VN4_203 as tb1_VN4_203"
        strSQL += ",tb1.VN4_204 as tb1_VN4_204"
        strSQL += ",tb1.VN4_205 as tb1_VN4_205"
        strSQL += ",tb1.VN4_206 as tb1_VN4_206"
        strSQL += ",tb1.VN4_207 as tb1_VN4_207"
        strSQL += ",tb1.VN4_208 as tb1_VN4_208"
        strSQL += ",tb1.VN4_210 as tb1_VN4_210"
        strSQL += ",tb1.VN4_211 as tb1_VN4_211"
        strSQL += ",tb1.VN4_212 as tb1_VN4_212"
        strSQL += ",tb1.VN4_213 as tb1_VN4_213"
        strSQL += ",tb1.VN4_214 as tb1_VN4_214"
        strSQL += ",tb1.VN4_215 as tb1_VN4_215"
        strSQL += ",tb1.VN4_216 as tb1_VN4_216"
        strSQL += ",tb1.VN4_217 as tb1_VN4_217"
        strSQL += ",tb1.VN4_218 as tb1_VN4_218"
        strSQL += ",tb1.VN4_221 as tb1_VN4_221"
        strSQL += ",tb1.VN4_222 as tb1_VN4_222"
        strSQL += ",tb1.VN4_223 as tb1_VN4_223"
        strSQL += ",tb1.VN4_224 as tb1_VN4_224"
        strSQL += ",tb1.VN4_225 as tb1_VN4_225"
        strSQL += ",tb1.VN4_226 as tb1_VN4_226"
        strSQL += ",tb1.VN4_227 as tb1_VN4_227"
        strSQL += ",tb1.VN4_228 as tb1_VN4_228"
        strSQL += ",tb1.VN4_111 as tb1_VN4_111"
        strSQL += ",tb2.VN4_632 as tb2_VN4_632"
        strSQL += ",tb2.VN4_633 as tb2_VN4_633"
        strSQL += ",tb2.VN4_634 as tb2_VN4_634"
        strSQL += ",tb2.VN4_635 as tb2_VN4_635"
        strSQL += ",tb2.VN4_636 as tb2_VN4_636"
        strSQL += ",tb2.VN4_637 as tb2_VN4_637"
        strSQL += ",tb2.VN4_638 as tb2_VN4_638"
        strSQL += ",tb2.VN4_631 as tb2_VN4_631"
        strSQL += ",tb2.VN4_641 as tb2_VN4_641"
        strSQL += ",tb2.VN4_642 as tb2_VN4_642"
        strSQL += ",tb2.VN4_643 as tb2_VN4_643"
        strSQL += ",tb2.VN4_644 as tb2_VN4_644"
        strSQL += ",tb2.VN4_645 as tb2_VN4_645"
        strSQL += ",tb2.VN4_646 as tb2_VN4_646"
        strSQL += ",tb2.VN4_647 as tb2_VN4_647"
        strSQL += ",tb2.VN4_648 as tb2_VN4_648"
        ' Adds era-formatted labels for the fiscal year and for one to five years after and before
        ' it, with spaces stripped. They are literal constants, so every row carries the same
        ' values.
        strSQL &= ",'" & cm.GetWarekiR(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        strSQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        strSQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        strSQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        strSQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        strSQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"

        strSQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        strSQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        strSQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        strSQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        strSQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"

        strSQL += ", hm1.TNM as hm1_TNM"
        strSQL += ", hm1.HNM as hm1_HNM"
        strSQL += ", tm1.TNM as tm1_TNM"
        ' Shows the old insurer number when it is positive, otherwise the current one, as three
        ' zero-padded digits; for example, oldhcd 7 gives '007'. With no matching master row, both
        ' are null and the column is null.
        strSQL += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        strSQL += ", gm1.GENGO as gm1_GENGO"
        strSQL += ", gm1.SDATE as gm1_SDATE"
        strSQL += ", gm2.GENGO as gm2_GENGO"
        strSQL += ", gm2.SDATE as gm2_SDATE"
        strSQL += ", gm3.GENGO as gm3_GENGO"
        strSQL += ", gm3.SDATE as gm3_SDATE"
        ' Category label for gikbn1 as of the selected month, embedded as a constant column.
        strSQL &= ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"
        Dim sYMD As Date  '貸付開始年月と診療年月の関係の判定
        ' And binds tighter than Or, so the test reads as insurer 1–299, or 0, or 999. Those
        ' insurers use the month minus 3 and all others the month minus 2. For example, with month
        ' 2021-04-01, insurer 150 gives 2021-01-01 and insurer 400 gives 2021-02-01. IIf evaluates
        ' both DateAdd calls before choosing.
        sYMD = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' The date is inserted through the default Date-to-String conversion, so the text the
        ' report receives follows the current culture's date format.
        strSQL &= ",'" & sYMD & "' as stuki"


        ' The inner join keeps only rows present in both views for the same prefecture, insurer,
        ' month and category. The left joins keep those rows even when a master or era entry is
        ' missing.
        strSQL &= " from V04_01 as tb1"
        strSQL &= " inner join V04_02 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.TUKI =  tb2.TUKI and tb1.区分 =  tb2.区分"
        strSQL &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        strSQL &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' Picks the era row whose SDATE–EDATE range contains the date. Dates are compared as
        ' fixed-width yyyyMMdd strings, which sort in date order.
        strSQL &= " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        strSQL &= " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        strSQL &= " left join GENGO as gm3 on gm3.SDATE <= '" & sYMD.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & sYMD.ToString("yyyyMMdd") & "'"

        ' Limits the result to the selected prefecture, insurer, month and category. The month
        ' literal uses the default Date-to-String conversion rather than an explicit format.
        strSQL &= "  where tb1.TCD  =   " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   and   " & "tb1.HCD  =   " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "   and   " & "tb1.TUKI  =   " & "'" & gﾈﾝｹﾞﾂ & "'" _
            & "  and   tb1.区分 =  " & gikbn1.ToString
        ' Orders rows by DIV so the report lists them in that order.
        strSQL &= " ORDER BY  tb1.DIV ASC"

        strSQL &= ";"

        Sql_Select_Set = strSQL

    End Function

    ''' <summary>
    ''' Writes a script block that shows both texts in an alert, separated by a JavaScript newline
    ''' escape. JavaScriptStringEncode escapes quotes and line breaks so the messages cannot end the
    ''' string literal early.
    ''' </summary>
    Private Sub JMsgBox(pMsg1 As String, pMsg2 As String)

        Dim sbHtml As String = "<script language=javascript>"
        sbHtml &= "alert('" & System.Web.HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & System.Web.HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        sbHtml &= "</script>"
        Me.Response.Write(sbHtml)

    End Sub

End Class
End Namespace
