' Produces a PDF report for the parameters held in session. Page_Load copies the session
' Param_Struct into the page fields. Sql_Select_Set then reads those fields to build one SELECT,
' whose rows are bound to ReportViewer1 as DataSet1, rendered to PDF and written straight to the
' response. The fields must be filled before Sql_Select_Set runs, because the query text is built
' from them. Errors other than the thread abort raised by Response.End are shown through JMsgBox,
' and the ODBC connection is closed once the Try has been entered, whatever the outcome.
Imports Microsoft.Reporting.WebForms

Namespace KLTAN13
Public Class V4帳票03
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' These fields are copies of the Param_Struct members of the same names, taken again on every
    ''' load; Sql_Select_Set reads the fields, not the session.
    ''' </summary>
    Private guserid As String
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
    ''' Helper used by Sql_Select_Set for the GetWarekiR text columns and the 区分名表示2 label.
    ''' </summary>
    Private cm As New ClsCommon  ''2015/11/13
    ''' <summary>
    ''' Replaced in Page_Load by the struct stored in Session("Param").
    ''' </summary>
    Private pm As ClsCommon.Param_Struct = New ClsCommon.Param_Struct '' 2016/07/05
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load


        ''2016/07/05
        If Session("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            ' CType unboxes the stored value; any other type in Session("Param") raises
            ' InvalidCastException.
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
        ' Concatenates the 4-digit year of gﾈﾝﾄﾞ, the year and month of gﾈﾝｹﾞﾂ, and
        ' gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ and gdiv zero-padded to 2, 3 and 2 digits, giving 17
        ' characters; for example 7, 45 and 3 become "07", "045" and "03". A value wider than its
        ' pad, such as 1234 for the 3-digit part, is written in full and lengthens the key.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")


        ''物理パス取得
        Dim RPath As String = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath & "/")
        ''sql作成
        Dim Odbc As New OdbcDbIf
        Dim ds As New DataSet("DataSet1")
        Dim sqlst As String
        Dim rd As New ReportDataSource

        ' The SQL is built before the Try, so an exception inside Sql_Select_Set, including one
        ' from a ClsCommon call, is not reported through JMsgBox.
        sqlst = Sql_Select_Set()

        Try
            ''DB
            Call Odbc.Connect("kokuho")
            ' Only the first table of the returned DataSet is bound to the report.
            ds = Odbc.ExecuteSql3(sqlst, -1)

            ' Reset clears any report definition and data sources already on the viewer, so after
            ' the Add below DataSet1 is its only data source.
            Call ReportViewer1.Reset()
            ReportViewer1.LocalReport.ReportPath = RPath & "V4帳票03.rdlc"

            ' This name must equal the dataset name declared in V4帳票03.rdlc; a report dataset with
            ' no matching source makes rendering fail.
            rd.Name = "DataSet1"
            rd.Value = ds.Tables(0)

            ReportViewer1.LocalReport.DataSources.Add(rd)


            ''PDFに書き出し
            Dim bytes As Byte() = ReportViewer1.LocalReport.Render("PDF")

            ' The PDF bytes already exist, so the DataSet is released before the response is
            ' written.
            ds.Dispose()
            rd = Nothing

            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(bytes)

            ' Response.End stops page processing so no page markup follows the PDF; it raises
            ' ThreadAbortException, which the first Catch swallows.
            Response.End()


        Catch thredEx As System.Threading.ThreadAbortException
            '' 処理なし
        Catch ex As Exception
            ' Any other error becomes a JavaScript alert in the response, with the method name on
            ' the first line and the exception message on the second.
            Call JMsgBox("Page_Load", ex.Message)
        Finally
            ' Runs on success, on the Response.End abort and on errors alike.
            Odbc.Disconnect()
        End Try
    End Sub


    ''' <summary>
    ''' Returns one SELECT statement as text, built entirely from page fields, so it must run after
    ''' Page_Load has copied them from pm. Columns are aliased as tableAlias_column (tb1_VN4_101,
    ''' hm1_TNM, ...), and the report's fields are bound to these names through DataSet1, so a
    ''' renamed alias also needs a change in the .rdlc.
    ''' </summary>
    Private Function Sql_Select_Set() As String

        Dim sqlst As String = ""

        sqlst = "select "
        sqlst = sqlst & " tb1.TUKI as tb1_TUKI"

        sqlst = sqlst & ",tb1.TCD as tb1_TCD"
        sqlst = sqlst & ",tb1.HCD as tb1_HCD"
        sqlst = sqlst & ",tb1.NENDO as tb1_NENDO"
        sqlst = sqlst & ",tb1.DIV as tb1_DIV"

        sqlst = sqlst & ",tb1.区分 as tb1_区分"
        sqlst = sqlst & ",tb1.VN4_101 as tb1_VN4_101"
        sqlst = sqlst & ",tb1.VN4_102 as tb1_VN4_102"
        sqlst = sqlst & ",tb1.VN4_104 as tb1_VN4_104"
        sqlst = sqlst & ",tb1.VN4_105 as tb1_VN4_105"
        sqlst = sqlst & ",tb1.VN4_106 as tb1_VN4_106"
        sqlst = sqlst & ",tb1.VN4_107 as tb1_VN4_107"
        sqlst = sqlst & ",tb1.VN4_108 as tb1_VN4_108"
        sqlst = sqlst & ",tb1.VN4_115 as tb1_VN4_115"
        sqlst = sqlst & ",tb1.VN4_116 as tb1_VN4_116"
        sqlst = sqlst & ",tb1.VN4_118 as tb1_VN4_118"
        sqlst = sqlst & ",tb1.VN4_121 as tb1_VN4_121"
        sqlst = sqlst & ",tb1.VN4_122 as tb1_VN4_122"
        sqlst = sqlst & ",tb1.VN4_123 as tb1_VN4_123"
        sqlst = sqlst & ",tb1.VN4_124 as tb1_VN4_124"
        sqlst = sqlst & ",tb1.VN4_125 as tb1_VN4_125"
        sqlst = sqlst & ",tb1.VN4_126 as tb1_VN4_126"
        sqlst = sqlst & ",tb1.VN4_127 as tb1_VN4_127"
        sqlst = sqlst & ",tb1.VN4_128 as tb1_VN4_128"
        sqlst = sqlst & ",tb1.VN4_130 as tb1_VN4_130"
        sqlst = sqlst & ",tb1.VN4_131 as tb1_VN4_131"
        sqlst = sqlst & ",tb1.VN4_132 as tb1_VN4_132"
        sqlst = sqlst & ",tb1.VN4_133 as tb1_VN4_133"
        sqlst = sqlst & ",tb1.VN4_134 as tb1_VN4_134"
        sqlst = sqlst & ",tb1.VN4_135 as tb1_VN4_135"
        sqlst = sqlst & ",tb1.VN4_136 as tb1_VN4_136"
        sqlst = sqlst & ",tb1.VN4_137 as tb1_VN4_137"
        sqlst = sqlst & ",tb1.VN4_138 as tb1_VN4_138"
        sqlst = sqlst & ",tb1.VN4_140 as tb1_VN4_140"
        sqlst = sqlst & ",tb1.VN4_141 as tb1_VN4_141"
        sqlst = sqlst & ",tb1.VN4_142 as tb1_VN4_142"
        sqlst = sqlst & ",tb1.VN4_143 as tb1_VN4_143"
        sqlst = sqlst & ",tb1.VN4_144 as tb1_VN4_144"
        sqlst = sqlst & ",tb1.VN4_145 as tb1_VN4_145"
        sqlst = sqlst & ",tb1.VN4_146 as tb1_VN4_146"
        sqlst = sqlst & ",tb1.VN4_147 as tb1_VN4_147"
        sqlst = sqlst & ",tb1.VN4_148 as tb1_VN4_148"
        sqlst = sqlst & ",tb1.VN4_150 as tb1_VN4_150"
        sqlst = sqlst & ",tb1.VN4_151 as tb1_VN4_151"
        sqlst = sqlst & ",tb1.VN4_152 as tb1_VN4_152"
        sqlst = sqlst & ",tb1.VN4_153 as tb1_VN4_153"
        sqlst = sqlst & ",tb1.VN4_154 as tb1_VN4_154"
        sqlst = sqlst & ",tb1.VN4_155 as tb1_VN4_155"
        sqlst = sqlst & ",tb1.VN4_156 as tb1_VN4_156"
        sqlst = sqlst & ",tb1.VN4_157 as tb1_VN4_157"
        sqlst = sqlst & ",tb1.VN4_158 as tb1_VN4_158"
        sqlst = sqlst & ",tb1.VN4_160 as tb1_VN4_160"
        sqlst = sqlst & ",tb1.VN4_161 as tb1_VN4_161"
        sqlst = sqlst & ",tb1.VN4_162 as tb1_VN4_162"
        sqlst = sqlst & ",tb1.VN4_163 as tb1_VN4_163"
        sqlst = sqlst & ",tb1.VN4_164 as tb1_VN4_164"
        sqlst = sqlst & ",tb1.VN4_165 as tb1_VN4_165"
        sqlst = sqlst & ",tb1.VN4_166 as tb1_VN4_166"
        sqlst = sqlst & ",tb1.VN4_167 as tb1_VN4_167"
        sqlst = sqlst & ",tb1.VN4_168 as tb1_VN4_168"
        sqlst = sqlst & ",tb1.VN4_170 as tb1_VN4_170"
        sqlst = sqlst & ",tb1.VN4_171 as tb1_VN4_171"
        sqlst = sqlst & ",tb1.VN4_172 as tb1_VN4_172"
        sqlst = sqlst & ",tb1.VN4_173 as tb1_VN4_173"
        sqlst = sqlst & ",tb1.VN4_174 as tb1_VN4_174"
        sqlst = sqlst & ",tb1.VN4_175 as tb1_VN4_175"
        sqlst = sqlst & ",tb1.VN4_176 as tb1_VN4_176"
        sqlst = sqlst & ",tb1.VN4_177 as tb1_VN4_177"
        sqlst = sqlst & ",tb1.VN4_178 as tb1_VN4_178"
        sqlst = sqlst & ",tb1.VN4_180 as tb1_VN4_180"
        sqlst = sqlst & ",tb1.VN4_181 as tb1_VN4_181"
        sqlst = sqlst & ",tb1.VN4_182 as tb1_VN4_182"
        sqlst = sqlst & ",tb1.VN4_183 as tb1_VN4_183"
        sqlst = sqlst & ",tb1.VN4_184 as tb1_VN4_184"
        sqlst = sqlst & ",tb1.VN4_185 as tb1_VN4_185"
        sqlst = sqlst & ",tb1.VN4_186 as tb1_VN4_186"
        sqlst = sqlst & ",tb1.VN4_187 as tb1_VN4_187"
        sqlst = sqlst & ",tb1.VN4_188 as tb1_VN4_188"
        sqlst = sqlst & ",tb1.VN4_190 as tb1_VN4_190"
        sqlst = sqlst & ",tb1.VN4_191 as tb1_VN4_191"
        sqlst = sqlst & ",tb1.VN4_192 as tb1_VN4_192"
        sqlst = sqlst & ",tb1.VN4_193 as tb1_VN4_193"
        sqlst = sqlst & ",tb1.VN4_194 as tb1_VN4_194"
        sqlst = sqlst & ",tb1.VN4_195 as tb1_VN4_195"
        sqlst = sqlst & ",tb1.VN4_196 as tb1_VN4_196"
        sqlst = sqlst & ",tb1.VN4_197 as tb1_VN4_197"
        sqlst = sqlst & ",tb1.VN4_198 as tb1_VN4_198"
        sqlst = sqlst & ",tb1.VN4_200 as tb1_VN4_200"
        sqlst = sqlst & ",tb1.VN4_201 as tb1_VN4_201"
        sqlst = sqlst & ",tb1.VN4_202 as tb1_VN4_202"
        sqlst = sqlst & ",tb1.VN4_203 as tb1_VN4_203"
        sqlst = sqlst & ",tb1.VN4_204 as tb1_VN4_204"
        sqlst = sqlst & ",tb1.VN4_205 as tb1_VN4_205"
        sqlst = sqlst & ",tb1.VN4_206 as tb1_VN4_206"
        sqlst = sqlst & ",tb1.VN4_207 as tb1_VN4_207"
        sqlst = sqlst & ",tb1.VN4_208 as tb1_VN4_208"
        sqlst = sqlst & ",tb1.VN4_210 as tb1_VN4_210"
        sqlst = sqlst & ",tb1.VN4_211 as tb1_VN4_211"
        sqlst = sqlst & ",tb1.VN4_212 as tb1_VN4_212"
        sqlst = sqlst & ",tb1.VN4_213 as tb1_VN4_213"
        sqlst = sqlst & ",tb1.VN4_214 as tb1_VN4_214"
        sqlst = sqlst & ",tb1.VN4_215 as tb1_VN4_215"
        sqlst = sqlst & ",tb1.VN4_216 as tb1_VN4_216"
        sqlst = sqlst & ",tb1.VN4_217 as tb1_VN4_217"
        sqlst = sqlst & ",tb1.VN4_218 as tb1_VN4_218"
        sqlst = sqlst & ",tb1.VN4_221 as tb1_VN4_221"
        sqlst = sqlst & ",tb1.VN4_222 as tb1_VN4_222"
        sqlst = sqlst & ",tb1.VN4_223 as tb1_VN4_223"
        sqlst = sqlst & ",tb1.VN4_224 as tb1_VN4_224"
        sqlst = sqlst & ",tb1.VN4_225 as tb1_VN4_225"
        sqlst = sqlst & ",tb1.VN4_226 as tb1_VN4_226"
        sqlst = sqlst & ",tb1.VN4_227 as tb1_VN4_227"
        sqlst = sqlst & ",tb1.VN4_228 as tb1_VN4_228"
        sqlst = sqlst & ",tb1.VN4_111 as tb1_VN4_111"
        sqlst = sqlst & ",tb2.VN4_632 as tb2_VN4_632"
        sqlst = sqlst & ",tb2.VN4_633 as tb2_VN4_633"
        sqlst = sqlst & ",tb2.VN4_634 as tb2_VN4_634"
        sqlst = sqlst & ",tb2.VN4_635 as tb2_VN4_635"
        sqlst = sqlst & ",tb2.VN4_636 as tb2_VN4_636"
        sqlst = sqlst & ",tb2.VN4_637 as tb2_VN4_637"
        sqlst = sqlst & ",tb2.VN4_638 as tb2_VN4_638"
        sqlst = sqlst & ",tb2.VN4_631 as tb2_VN4_631"
        sqlst = sqlst & ",tb2.VN4_641 as tb2_VN4_641"
        sqlst = sqlst & ",tb2.VN4_642 as tb2_VN4_642"
        sqlst = sqlst & ",tb2.VN4_643 as tb2_VN4_643"
        sqlst = sqlst & ",tb2.VN4_644 as tb2_VN4_644"
        sqlst = sqlst & ",tb2.VN4_645 as tb2_VN4_645"
        sqlst = sqlst & ",tb2.VN4_646 as tb2_VN4_646"
        sqlst = sqlst & ",tb2.VN4_647 as tb2_VN4_647"
        sqlst = sqlst & ",tb2.VN4_648 as tb2_VN4_648"


        ''単なる和暦変換
        sqlst = sqlst & ",'" & cm.GetWarekiR(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        ' Each WarekiN column is the same string literal on every row: gﾈﾝﾄﾞ moved N years forward
        ' (Wareki1 to Wareki5) or, for the 0-prefixed names, N years back, passed through
        ' GetWarekiR with all spaces removed. DateAdd with "yyyy" keeps month and day, except that
        ' 29 February becomes 28 February in a non-leap year.
        sqlst = sqlst & ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        sqlst = sqlst & ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        sqlst = sqlst & ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        sqlst = sqlst & ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        sqlst = sqlst & ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"

        ''単なる和暦変換
        sqlst = sqlst & ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        sqlst = sqlst & ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        sqlst = sqlst & ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        sqlst = sqlst & ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        sqlst = sqlst & ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"

        sqlst = sqlst & ", hm1.TNM as hm1_TNM"
        sqlst = sqlst & ", hm1.HNM as hm1_HNM"
        sqlst = sqlst & ", tm1.TNM as tm1_TNM"
        ' Formats the insurer code as three zero-padded digits and prefers oldhcd when it is
        ' greater than zero: oldhcd 7 gives '007', while an oldhcd of 0 or NULL falls back to hcd.
        ' FM drops the leading blank that to_char reserves for a sign.
        sqlst = sqlst & ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000')" & _
                                " else to_char(hm1.hcd,'FM000') end as hm1_hcd"


        ' gm1, gm2 and gm3 are the GENGO rows whose SDATE to EDATE range contains gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ
        ' and stuki; their columns are NULL when no range matches.
        sqlst = sqlst & ", gm1.GENGO as gm1_GENGO"
        sqlst = sqlst & ", gm1.SDATE as gm1_SDATE"
        sqlst = sqlst & ", gm2.GENGO as gm2_GENGO"
        sqlst = sqlst & ", gm2.SDATE as gm2_SDATE"
        sqlst = sqlst & ", gm3.GENGO as gm3_GENGO"
        sqlst = sqlst & ", gm3.SDATE as gm3_SDATE"
        ' The label is computed in VB from gikbn1 and gﾈﾝｹﾞﾂ and embedded as a literal, so it is
        ' the same on every row.
        sqlst = sqlst & ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"
        ''保険者事務より 20180219 
        Dim stuki As Date = IIf(((gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299) Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999), DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' stuki is three months before gﾈﾝｹﾞﾂ when gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ is 0, 999 or between 1 and 299,
        ' and two months before it otherwise; with gﾈﾝｹﾞﾂ in June, 150 gives March and 300 gives
        ' April. Here the value is inserted with VB's default Date-to-String conversion, unlike
        ' the yyyyMMdd text used in the gm3 join.
        sqlst = sqlst & ",'" & stuki & "' as stuki"
        sqlst = sqlst & " from V04_01 as tb1"
        ' Because this is an inner join, a V04_01 row without a V04_02 row matching on all four
        ' keys is dropped from the report.
        sqlst = sqlst & " inner join V04_02 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.TUKI =  tb2.TUKI and tb1.区分 =  tb2.区分"
        ' The master tables are left-joined, so a missing master row leaves the name columns NULL
        ' instead of removing the report row; a duplicate master row for the same key repeats it.
        sqlst = sqlst & " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        sqlst = sqlst & " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' GENGO is not linked to tb1, so the match depends only on the date. Dates are compared as
        ' yyyyMMdd strings, which sort in date order, and SDATE and EDATE must hold the same text
        ' form for the range test to work. Two overlapping ranges would repeat each report row.
        sqlst = sqlst & " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        sqlst = sqlst & " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        sqlst = sqlst & " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"
        ' Limits the rows to one prefecture code, insurer code, month and division. TUKI is
        ' compared with gﾈﾝｹﾞﾂ as VB converts a Date to a string, and 区分 is compared with gikbn1
        ' only.
        sqlst = sqlst & "  where tb1.TCD  =   " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & "   and   tb1.HCD  =   " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & "   and   tb1.TUKI  =   '" & gﾈﾝｹﾞﾂ & "'  and   tb1.区分 =  " & gikbn1.ToString

        ' The report receives its rows in ascending DIV order.
        sqlst = sqlst & " ORDER BY  tb1.DIV ASC"

        sqlst = sqlst & ";"
        Sql_Select_Set = sqlst


    End Function

    ''' <summary>
    ''' Shows a browser alert by writing an inline script after whatever the response already holds.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim sb As String = ""
        sb = "<script language=javascript>"
        ' JavaScriptStringEncode escapes quotes and backslashes, so a message containing ' cannot
        ' end the string literal; the \n written literally between the two messages becomes a line
        ' break inside the JavaScript string.
        sb = sb & "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        sb = sb & "<" & "/script>"
        Response.Write(sb)
    End Sub


End Class
End Namespace
