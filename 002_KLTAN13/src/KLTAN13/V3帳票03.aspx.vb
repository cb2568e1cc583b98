' Reads the logged-in user's parameters from the session, builds one SQL query over V03_01 for a
' single prefecture, insurer, month and category, runs it over ODBC and sends the first result
' table to a local RDLC report. The report is rendered to PDF and written as the whole response.
' Page_Load drives everything, and Sql_Select_Set reads the g-fields that Page_Load copies from
' the session struct, so those copies must come before the query is built. Failures are shown
' through JMsgBox as a browser alert, and the connection is closed in Finally whatever the
' outcome.
Imports Microsoft.Reporting.WebForms
Namespace KLTAN13
Public Class V3帳票03
    Inherits System.Web.UI.Page
    Dim guserid As String    'ユーザID
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer    '都道府県ｺｰﾄﾞ
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer    '保険者
    Dim gﾈﾝｹﾞﾂ As Date       '年月
    Dim gﾈﾝﾄﾞ As Date      '年度
    Dim gdiv As Integer     '処理区分
    Dim gmenu As String     'メニュー
    Dim gikbn1 As Integer   '日計集計区分
    Dim gikbn2 As Integer   '日計集計区分
    Dim gikbn3 As Integer   '日計集計区分
    Dim gskbn1 As String    'その他帳票計集計区分
    Dim gskbn2 As String    'その他帳票計集計区分
    Dim gskbn3 As String    'その他帳票計集計区分
    ''' <summary>
    ''' Filled in Page_Load by concatenating fiscal year, month, prefecture, insurer and division as
    ''' fixed-width digits.
    ''' </summary>
    Dim gchkkey As String   '排他チェックキー情報
    Dim gupdchk(8) As String    '排他チェック更新年月日

    ''' <summary>
    ''' Supplies the era-year strings and the category name that are embedded in the SQL text.
    ''' </summary>
    Dim cm As New ClsCommon   'Commonクラス
    ''' <summary>
    ''' Starts as an empty struct and is replaced by the session copy in Page_Load before any field
    ''' is read.
    ''' </summary>
    Dim pm As ClsCommon.Param_Struct = New ClsCommon.Param_Struct

    ''' <summary>
    ''' When there is no session, Response.Redirect with only a URL ends the request by aborting the
    ''' thread, so the copies below run only when a Param struct was found.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        '''''''''''''''''''''''
        'ログオン情報セッション情報格納（ここから)
        If Session("Param") Is Nothing Then
            '''''''''''''''''''''''''''''
            'ログインタイムオーバー、強制画面遷移
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            ' CType throws InvalidCastException if the session entry holds some other type.
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If
        guserid = pm.guserid    'ユーザID
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ   '都道府県ｺｰﾄﾞ
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ      '保険者
        gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ      '年月
        gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ       '年度
        gdiv = pm.gdiv        '処理区分
        gmenu = pm.gmenu       'メニュー
        gikbn1 = pm.gikbn1    '日計集計区分
        gikbn2 = pm.gikbn2    '日計集計区分
        gikbn3 = pm.gikbn3    '日計集計区分
        gskbn1 = pm.gskbn1    'その他帳票計集計区分
        gskbn2 = pm.gskbn2    'その他帳票計集計区分
        gskbn3 = pm.gskbn3    'その他帳票計集計区分
        ' Example: fiscal year 2023, month 2023-04, prefecture 13, insurer 5, division 1 give
        ' "2023" & "202304" & "13" & "005" & "01" = "20232023041300501".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")
        'ログオン情報セッション情報格納（ここまで)
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''

        Dim rpath As String

        ' Physical path of the application root with a trailing separator, so the report file is
        ' looked for directly in that folder.
        rpath = HttpContext.Current.Server.MapPath(Request.ApplicationPath + "/")    'ルートパス

        ''OdbcDbIfインスタンス作成
        Dim cl_OdbcDbIf As OdbcDbIf = New OdbcDbIf

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'DataSet作成
        Dim objDataset As New DataSet("DataSet1")
        Dim ds1 As ReportDataSource = New ReportDataSource
        ' The SQL is built before the Try, so an exception while building it escapes the Catch
        ' blocks below.
        Dim strsql As String

        '''''''''''''''''''''''''''''''
        strsql = Sql_Select_Set()
        '''''''''''''''''''''''''''''''

        Try
            cl_OdbcDbIf.Connect("kokuho")
            ' Only Tables(0) of the returned DataSet is handed to the report.
            objDataset = cl_OdbcDbIf.ExecuteSql3(strsql, -1)

            ' Reset clears any earlier report definition and data sources, so the path and source
            ' set next are the only ones in effect.
            ReportViewer1.Reset()
            '''''''''''''''''''''''''''''''''''''''''''
            'RDLC設計場所指定
            ReportViewer1.LocalReport.ReportPath = rpath + "V3帳票03.rdlc"
            '''''''''''''''''''''''''''''''''''''''''''

            'ReportDataSourceインスタンス作成
            With ds1
                ' A local report binds a data source by name, so this must match the dataset name
                ' defined in the RDLC.
                .Name = "DataSet1"
                .Value = objDataset.Tables(0)
            End With

            ReportViewer1.LocalReport.DataSources.Add(ds1)

            ' Only the format is given; device info and the out values (MIME type, encoding,
            ' extension, streams, warnings) are all passed as Nothing and discarded.
            Dim bytesRpt = ReportViewer1.LocalReport.Render(
                            "PDF", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(bytesRpt)
            ' Response.End stops the page by throwing ThreadAbortException; the empty Catch below
            ' keeps that from being reported as an error, and Finally still disconnects.
            Response.End()

            objDataset.Dispose()
            ds1 = Nothing

        Catch thex As System.Threading.ThreadAbortException
        Catch ex As Exception
            ' Any other failure, such as a connection, SQL or rendering error, is written to the
            ' page as an alert headed "Page_Load".
            JMsgBox("Page_Load", ex.Message)
        Finally
            ' Runs after success, after an error and after the abort from Response.End.
            cl_OdbcDbIf.Disconnect()
        End Try

    End Sub

    ' V3保険者テストデータ
    Private Function Sql_Select_Set() As String
        ' Builds one SELECT whose column aliases are the field names the report sees in DataSet1;
        ' all filter values and computed labels are concatenated into the text as literals.
        Dim strsql As String = ""

        strsql = "select "
        strsql &= " tb1.TUKI as tb1_TUKI"
        strsql &= ",tb1.TCD as tb1_TCD"
        strsql &= ",tb1.HCD as tb1_HCD"
        strsql &= ",tb1.NENDO as tb1_NENDO"
        strsql &= ",tb1.DIV as tb1_DIV"
        strsql &= ",tb1.区分 as tb1_区分"
        strsql &= ",tb1.VN3_101 as tb1_VN3_101"
        strsql &= ",tb1.VN3_102 as tb1_VN3_102"
        strsql &= ",tb1.VN3_104 as tb1_VN3_104"
        strsql &= ",tb1.VN3_105 as tb1_VN3_105"
        strsql &= ",tb1.VN3_106 as tb1_VN3_106"
        strsql &= ",tb1.VN3_107 as tb1_VN3_107"
        strsql &= ",tb1.VN3_108 as tb1_VN3_108"
        strsql &= ",tb1.VN3_115 as tb1_VN3_115"
        strsql &= ",tb1.VN3_116 as tb1_VN3_116"
        strsql &= ",tb1.VN3_118 as tb1_VN3_118"
        strsql &= ",tb1.VN3_121 as tb1_VN3_121"
        strsql &= ",tb1.VN3_122 as tb1_VN3_122"
        strsql &= ",tb1.VN3_123 as tb1_VN3_123"
        strsql &= ",tb1.VN3_124 as tb1_VN3_124"
        strsql &= ",tb1.VN3_125 as tb1_VN3_125"
        strsql &= ",tb1.VN3_126 as tb1_VN3_126"
        strsql &= ",tb1.VN3_127 as tb1_VN3_127"
        strsql &= ",tb1.VN3_128 as tb1_VN3_128"
        strsql &= ",tb1.VN3_130 as tb1_VN3_130"
        strsql &= ",tb1.VN3_131 as tb1_VN3_131"
        strsql &= ",tb1.VN3_132 as tb1_VN3_132"
        strsql &= ",tb1.VN3_133 as tb1_VN3_133"
        strsql &= ",tb1.VN3_134 as tb1_VN3_134"
        strsql &= ",tb1.VN3_135 as tb1_VN3_135"
        strsql &= ",tb1.VN3_136 as tb1_VN3_136"
        strsql &= ",tb1.VN3_137 as tb1_VN3_137"
        strsql &= ",tb1.VN3_138 as tb1_VN3_138"
        strsql &= ",tb1.VN3_140 as tb1_VN3_140"
        strsql &= ",tb1.VN3_141 as tb1_VN3_141"
        strsql &= ",tb1.VN3_142 as tb1_VN3_142"
        strsql &= ",tb1.VN3_143 as tb1_VN3_143"
        strsql &= ",tb1.VN3_144 as tb1_VN3_144"
        strsql &= ",tb1.VN3_145 as tb1_VN3_145"
        strsql &= ",tb1.VN3_146 as tb1_VN3_146"
        strsql &= ",tb1.VN3_147 as tb1_VN3_147"
        strsql &= ",tb1.VN3_148 as tb1_VN3_148"
        strsql &= ",tb1.VN3_150 as tb1_VN3_150"
        strsql &= ",tb1.VN3_151 as tb1_VN3_151"
        strsql &= ",tb1.VN3_152 as tb1_VN3_152"
        strsql &= ",tb1.VN3_153 as tb1_VN3_153"
        strsql &= ",tb1.VN3_154 as tb1_VN3_154"
        strsql &= ",tb1.VN3_155 as tb1_VN3_155"
        strsql &= ",tb1.VN3_156 as tb1_VN3_156"
        strsql &= ",tb1.VN3_157 as tb1_VN3_157"
        strsql &= ",tb1.VN3_158 as tb1_VN3_158"
        strsql &= ",tb1.VN3_160 as tb1_VN3_160"
        strsql &= ",tb1.VN3_161 as tb1_VN3_161"
        strsql &= ",tb1.VN3_162 as tb1_VN3_162"
        strsql &= ",tb1.VN3_163 as tb1_VN3_163"
        strsql &= ",tb1.VN3_164 as tb1_VN3_164"
        strsql &= ",tb1.VN3_165 as tb1_VN3_165"
        strsql &= ",tb1.VN3_166 as tb1_VN3_166"
        strsql &= ",tb1.VN3_167 as tb1_VN3_167"
        strsql &= ",tb1.VN3_168 as tb1_VN3_168"
        strsql &= ",tb1.VN3_170 as tb1_VN3_170"
        strsql &= ",tb1.VN3_171 as tb1_VN3_171"
        strsql &= ",tb1.VN3_172 as tb1_VN3_172"
        strsql &= ",tb1.VN3_173 as tb1_VN3_173"
        strsql &= ",tb1.VN3_174 as tb1_VN3_174"
        strsql &= ",tb1.VN3_175 as tb1_VN3_175"
        strsql &= ",tb1.VN3_176 as tb1_VN3_176"
        strsql &= ",tb1.VN3_177 as tb1_VN3_177"
        strsql &= ",tb1.VN3_178 as tb1_VN3_178"
        strsql &= ",tb1.VN3_180 as tb1_VN3_180"
        strsql &= ",tb1.VN3_181 as tb1_VN3_181"
        strsql &= ",tb1.VN3_182 as tb1_VN3_182"
        strsql &= ",tb1.VN3_183 as tb1_VN3_183"
        strsql &= ",tb1.VN3_184 as tb1_VN3_184"
        strsql &= ",tb1.VN3_185 as tb1_VN3_185"
        strsql &= ",tb1.VN3_186 as tb1_VN3_186"
        strsql &= ",tb1.VN3_187 as tb1_VN3_187"
        strsql &= ",tb1.VN3_188 as tb1_VN3_188"
        strsql &= ",tb1.VN3_190 as tb1_VN3_190"
        strsql &= ",tb1.VN3_191 as tb1_VN3_191"
        strsql &= ",tb1.VN3_192 as tb1_VN3_192"
        strsql &= ",tb1.VN3_193 as tb1_VN3_193"
        strsql &= ",tb1.VN3_194 as tb1_VN3_194"
        strsql &= ",tb1.VN3_195 as tb1_VN3_195"
        strsql &= ",tb1.VN3_196 as tb1_VN3_196"
        strsql &= ",tb1.VN3_197 as tb1_VN3_197"
        strsql &= ",tb1.VN3_198 as tb1_VN3_198"
        strsql &= ",tb1.VN3_200 as tb1_VN3_200"
        strsql &= ",tb1.VN3_201 as tb1_VN3_201"
        strsql &= ",tb1.VN3_202 as tb1_VN3_202"
        strsql &= ",tb1.VN3_203 as tb1_VN3_203"
        strsql &= ",tb1.VN3_204 as tb1_VN3_204"
        strsql &= ",tb1.VN3_205 as tb1_VN3_205"
        strsql &= ",tb1.VN3_206 as tb1_VN3_206"
        strsql &= ",tb1.VN3_207 as tb1_VN3_207"
        strsql &= ",tb1.VN3_208 as tb1_VN3_208"
        strsql &= ",tb1.VN3_210 as tb1_VN3_210"
        strsql &= ",tb1.VN3_211 as tb1_VN3_211"
        strsql &= ",tb1.VN3_212 as tb1_VN3_212"
        strsql &= ",tb1.VN3_213 as tb1_VN3_213"
        strsql &= ",tb1.VN3_214 as tb1_VN3_214"
        strsql &= ",tb1.VN3_215 as tb1_VN3_215"
        strsql &= ",tb1.VN3_216 as tb1_VN3_216"
        strsql &= ",tb1.VN3_217 as tb1_VN3_217"
        strsql &= ",tb1.VN3_218 as tb1_VN3_218"
        strsql &= ",tb1.VN3_221 as tb1_VN3_221"
        strsql &= ",tb1.VN3_222 as tb1_VN3_222"
        strsql &= ",tb1.VN3_223 as tb1_VN3_223"
        strsql &= ",tb1.VN3_224 as tb1_VN3_224"
        strsql &= ",tb1.VN3_225 as tb1_VN3_225"
        strsql &= ",tb1.VN3_226 as tb1_VN3_226"
        strsql &= ",tb1.VN3_227 as tb1_VN3_227"
        strsql &= ",tb1.VN3_228 as tb1_VN3_228"
        strsql &= ",tb1.VN3_111 as tb1_VN3_111"
        ' Era-year labels become constant columns on every row: Wareki is for the fiscal year,
        ' Wareki1–Wareki5 for 1 to 5 years later and Wareki01–Wareki05 for 1 to 5 years earlier,
        ' all with spaces stripped.
        strsql &= ",'" & cm.GetWarekiR(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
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

        ' Shows the old insurer code when one is set, zero-padded to three digits. For example,
        ' oldhcd 7 gives '007', while an oldhcd of 0 or NULL fails the test and the current hcd is
        ' used instead.
        strsql &= ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"

        ' gm1, gm2 and gm3 are the GENGO rows whose date range covers the fiscal year date, the
        ' month and stuki.
        strsql &= ", gm1.GENGO as gm1_GENGO"
        strsql &= ", gm1.SDATE as gm1_SDATE"
        strsql &= ", gm2.GENGO as gm2_GENGO"
        strsql &= ", gm2.SDATE as gm2_SDATE"
        strsql &= ", gm3.GENGO as gm3_GENGO"
        strsql &= ", gm3.SDATE as gm3_SDATE"
        ' Category name from gikbn1 and the month, added as a constant column.
        strsql &= ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名" 'パラメーター"& gikbn1 &"で 01：療養の給付、02：訪問看護、03：療養費
        ' VB's And binds tighter than Or, so insurers 1–299, 0 and 999 take three months back and
        ' every other number takes two. Example: month 2023-06-01 gives 2023-03-01 for insurer 150
        ' and 2023-04-01 for insurer 310.
        Dim stuki As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 _
            Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 _
            Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ)) '保険者番号(01～299、0、999）月, 後期高齢者連合会(301～328)月－２
        ' The Date is turned into text by the implicit current-culture conversion, so the
        ' literal's format follows the server culture.
        strsql &= ",'" & stuki & "' as stuki"
        strsql &= " from V03_01 as tb1"
        strsql &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        strsql &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' These GENGO joins do not reference tb1; each one matches on yyyyMMdd string comparison
        ' only. No covering era leaves the columns NULL, and overlapping eras would multiply the
        ' rows.
        strsql &= " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        strsql &= " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        strsql &= " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"

        ' TUKI is compared with the month through the same implicit culture-dependent
        ' Date-to-String conversion as stuki, while TCD, HCD and 区分 are compared as bare numbers.
        strsql &= "  where tb1.TCD  =   " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.HCD  =   " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.TUKI  =   '" & gﾈﾝｹﾞﾂ & "'   and   tb1.区分 =  " & gikbn1.ToString
        ' Report rows arrive in ascending DIV order.
        strsql &= " ORDER BY  tb1.DIV ASC"
        strsql &= ";"

        Return strsql

    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '   アラーメッセージ出力
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        ' Both parts are JavaScript-string-encoded, so quotes or line breaks in an exception
        ' message cannot end the alert literal early; "\n" puts the method name and the message on
        ' separate lines. Response.Write places the script ahead of the page markup when it is
        ' called during Page_Load.
        Dim strScript As String = "<script language=javascript>"
        strScript += "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        strScript += "<" & "/script>"
        Response.Write(strScript)
    End Sub

End Class
End Namespace
