' Produces a PDF report for one prefecture, insurer and 区分 from table 別表集N and sends it as the
' whole HTTP response. Page_Load copies the search values from the Param_Struct kept in session
' into page fields. Sql_Select_Set reads those fields to build one SELECT text with the display
' literals written into it, so the fields must be set before it is called. The first result table
' is bound to 集N印刷11.rdlc, rendered and written out. Failures other than the thread abort from
' ending the response are shown through JMsgBox as a browser alert.
Imports KLTAN13.ClsCommon
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Microsoft.Reporting.WebForms


Namespace KLTAN13
Public Class 集N印刷11
    Inherits System.Web.UI.Page

    Dim guserid As String                   'ﾕｰｻﾞｰID
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer          '都道府県番号
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer            '保険者番号
    Dim gﾈﾝｹﾞﾂ As Date                      '年月
    Dim gﾈﾝﾄﾞ As Date                      '年度
    Dim gdiv As Integer                     '医療・後期 0:医療 1:後期 2:介護
    Dim gmenu As String                     '参照画面番号
    Dim gikbn1 As Integer                   '入外計1
    Dim gikbn2 As Integer                   '入外計2
    Dim gikbn3 As Integer                   '入外計3
    Dim gskbn1 As String                    'システム区分1
    Dim gskbn2 As String                    'システム区分2
    Dim gskbn3 As String                    'システム区分3
    Dim g年月1 As Date                      '年月１
    Dim g年月2 As Date                      '年月2
    Dim g種別 As String                     'チェックマーク種別   
    Dim gchkkey As String                   'チェックキー 891
    Dim gupdchk(8) As String
    Dim cm As New ClsCommon                 '共通クラス
    ''' <summary>
    ''' Starts as an empty structure and is replaced by the session copy in Page_Load; every search
    ''' value the page uses is read from it.
    ''' </summary>
    Dim pm As Param_Struct = New Param_Struct ''パラメータ受け渡し用構造体定数

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        'タイムアウト時のログインページへのリダイレクト
        If Session("Param") Is Nothing Then
            ' Response.Redirect with one argument ends the response by raising a thread abort, so
            ' on a timed-out session the code below never runs with the empty pm.
            Response.Redirect("../KLKYO/login.aspx" & "?mode=timeout")
        Else
            pm = CType(Session("Param"), Param_Struct)
        End If

        guserid = pm.guserid                            'ﾕｰｻﾞｰID
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ          '都道府県番号  
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ            '保険者番号
        gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ                              '年月
        gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ                                '年度
        gdiv = pm.gdiv                                  '医療・後期 0:医療 1:後期 2:介護
        gmenu = pm.gmenu                                '参照画面番号
        gikbn1 = pm.gikbn1                              '入外計1
        gikbn2 = pm.gikbn2                              '入外計2
        gikbn3 = pm.gikbn3                              '入外計3
        gskbn1 = pm.gskbn1                              'システム区分1
        gskbn2 = pm.gskbn2                              'システム区分2
        gskbn3 = pm.gskbn3                              'システム区分3
        g年月1 = pm.g年月1
        g年月2 = pm.g年月2
        g種別 = pm.g種別
        ' Year of 年度, 年月 as yyyyMM, then prefecture, insurer and gdiv zero-padded to 2, 3 and 2
        ' digits; e.g. 年度 2023-04-01, 年月 2023-06, prefecture 13, insurer 5, gdiv 1 give
        ' 20232023061300501.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        ' Physical folder of the application root; the .rdlc file is looked up directly under it.
        Dim strMapPath As String = HttpContext.Current.Server.MapPath(Request.ApplicationPath + "/")
        Dim dbW As New OdbcDbIf
        Dim Ds As New DataSet("DataSet1")
        Dim ReportDataSource1 As New ReportDataSource

        ' The SQL text is built before the connection opens and depends only on the fields set
        ' above.
        Dim sql = Sql_Select_Set()

        Try
            dbW.Connect("kokuho")
            Ds = dbW.ExecuteSql3(sql, -1)

            'レポートの指定
            ReportViewer1.Reset()
            ' With the earlier definition and data sources cleared by Reset, the report file is
            ' taken from the application root.
            ReportViewer1.LocalReport.ReportPath = strMapPath & "集N印刷11.rdlc"

            ' The name must match the dataset name declared in the .rdlc; only the first table of
            ' the result is bound.
            ReportDataSource1.Name = "DataSet1"
            ReportDataSource1.Value = Ds.Tables(0)
            ReportViewer1.LocalReport.DataSources.Add(ReportDataSource1)
            ' Rendered in memory with default device settings; the returned bytes are the complete
            ' PDF file.
            Dim bytes As Byte() = ReportViewer1.LocalReport.Render("PDF", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            'PDFとしてレスポンスに書き込む
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(bytes)
            ' Response.End raises ThreadAbortException, which the empty handler below absorbs so a
            ' normal finish is not reported as an error.
            Response.End()

            Ds.Dispose()
            ReportDataSource1 = Nothing

        Catch ex1 As Threading.ThreadAbortException
        Catch ex As Exception
            ' Any other failure, such as in the query or in rendering, is written to the response
            ' as a script alert.
            JMsgBox("Page_Load", ex.Message)
        Finally
            ' Also runs on the success path, since that path leaves through the abort raised by
            ' Response.End.
            dbW.Disconnect()
        End Try
    End Sub

    ''' <summary>
    ''' Returns one SELECT statement; field values are written into the text as literals instead of
    ''' being passed as parameters.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        Dim SqlCs As String = ""
        'SQL発行////////////
        SqlCs = "select "
        SqlCs += " tb1.TUKI as tb1_TUKI"
        SqlCs += ",tb1.N_2 as tb1_N_2"
        SqlCs += ",tb1.N_3 as tb1_N_3"
        SqlCs += ",tb1.N_4 as tb1_N_4"
        SqlCs += ",tb1.N_5 as tb1_N_5"
        SqlCs += ",tb1.N_12 as tb1_N_12"
        SqlCs += ",tb1.N_13 as tb1_N_13"
        SqlCs += ",tb1.N_14 as tb1_N_14"
        SqlCs += ",tb1.N_15 as tb1_N_15"
        SqlCs += ",tb1.N_22 as tb1_N_22"
        SqlCs += ",tb1.N_23 as tb1_N_23"
        SqlCs += ",tb1.N_24 as tb1_N_24"
        SqlCs += ",tb1.N_25 as tb1_N_25"
        SqlCs += ",tb1.N_32 as tb1_N_32"
        SqlCs += ",tb1.N_33 as tb1_N_33"
        SqlCs += ",tb1.N_34 as tb1_N_34"
        SqlCs += ",tb1.N_35 as tb1_N_35"
        SqlCs += ",tb1.N_42 as tb1_N_42"
        SqlCs += ",tb1.N_43 as tb1_N_43"
        SqlCs += ",tb1.N_44 as tb1_N_44"
        SqlCs += ",tb1.N_45 as tb1_N_45"
        SqlCs += ",tb1.N_52 as tb1_N_52"
        SqlCs += ",tb1.N_53 as tb1_N_53"
        SqlCs += ",tb1.N_54 as tb1_N_54"
        SqlCs += ",tb1.N_55 as tb1_N_55"
        SqlCs += ",tb1.N_62 as tb1_N_62"
        SqlCs += ",tb1.N_63 as tb1_N_63"
        SqlCs += ",tb1.N_64 as tb1_N_64"
        SqlCs += ",tb1.N_65 as tb1_N_65"
        SqlCs += ",tb1.N_41A as tb1_N_41A"
        SqlCs += ",tb1.N_42A as tb1_N_42A"
        SqlCs += ",tb1.N_43A as tb1_N_43A"
        SqlCs += ",tb1.N_44A as tb1_N_44A"
        SqlCs += ",tb1.N_82 as tb1_N_82"
        SqlCs += ",tb1.N_83 as tb1_N_83"
        SqlCs += ",tb1.N_84 as tb1_N_84"
        SqlCs += ",tb1.N_85 as tb1_N_85"
        SqlCs += ",tb1.TCD as tb1_TCD"
        SqlCs += ",tb1.HCD as tb1_HCD"
        SqlCs += ",tb1.区分 as tb1_区分"
        SqlCs += ",tb1.N_102 as tb1_N_102"
        SqlCs += ",tb1.N_103 as tb1_N_103"
        SqlCs += ",tb1.N_104 as tb1_N_104"
        SqlCs += ",tb1.N_105 as tb1_N_105"
        SqlCs += ",tb1.N_111 as tb1_N_111"
        SqlCs += ",tb1.N_112 as tb1_N_112"
        SqlCs += ",tb1.N_113 as tb1_N_113"
        SqlCs += ",tb1.N_114 as tb1_N_114"
        SqlCs += ",tb1.N_115 as tb1_N_115"
        SqlCs += ",tb1.N_91A as tb1_N_91A"
        SqlCs += ",tb1.N_92A as tb1_N_92A"
        SqlCs += ",tb1.N_93A as tb1_N_93A"
        SqlCs += ",tb1.N_94A as tb1_N_94A"
        SqlCs += ",tb1.N_45A as tb1_N_45A"
        SqlCs += ",tb1.N_46A as tb1_N_46A"
        SqlCs += ",tb1.N_47A as tb1_N_47A"
        SqlCs += ",tb1.N_48A as tb1_N_48A"
        SqlCs += ",tb1.N_101A as tb1_N_101A"  '計/上
        SqlCs += ",tb1.N_102A as tb1_N_102A"  '計/上
        SqlCs += ",tb1.N_103A as tb1_N_103A"  '計/上
        SqlCs += ",tb1.N_104A as tb1_N_104A"  '計/上
        SqlCs += ",tb1.N_105A as tb1_N_105A"  '計/上
        SqlCs += ",tb1.N_106A as tb1_N_106A"  '計/上
        SqlCs += ",tb1.N_107A as tb1_N_107A"  '計/上
        ' Era name of 年度 from ClsCommon with spaces removed, returned as a constant column so
        ' every row carries it.
        SqlCs += ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        ' Single quotes are doubled so the text stays one SQL string literal, e.g. A'B becomes
        ' 'A''B'.
        SqlCs += ",'" & Replace(g種別, "'", "''") & "' as 種別"

        ' Era year text, then 年 and the unpadded month, e.g. a date in April ends in 年4月.
        SqlCs += ",'" & cm.GetWarekiR(g年月1).Replace(" ", "") & "年" & g年月1.ToString("M月") & "' as 年月1"
        SqlCs += ",'" & cm.GetWarekiR(g年月2).Replace(" ", "") & "年" & g年月2.ToString("M月") & "' as 年月2"

        SqlCs += ", hm1.TNM as hm1_TNM"
        SqlCs += ", hm1.HNM as hm1_HNM"
        SqlCs += ", tm1.TNM as tm1_TNM"
        ' Uses the old insurer code when it is above zero, else the current one, as three digits
        ' with no leading blank, e.g. 7 becomes 007.
        SqlCs += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        SqlCs += ", gm1.GENGO as gm1_GENGO"
        SqlCs += ", gm1.SDATE as gm1_SDATE"
        SqlCs += ", gm2.GENGO as gm2_GENGO"
        SqlCs += ", gm2.SDATE as gm2_SDATE"
        SqlCs += ", gm3.GENGO as gm3_GENGO"
        SqlCs += ", gm3.SDATE as gm3_SDATE"


        SqlCs += ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"

        '管轄ヒットの場合。
        Dim 作成月 As Date = CDate(IIf((gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299) Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ)))
        ' 作成月 is 年月 moved back three months for insurer numbers 0, 1 to 299 and 999, and two
        ' months otherwise; e.g. 年月 2024-06-01 gives 2024-03-01 for insurer 150 but 2024-04-01 for
        ' 300. The Date is turned into text with the current culture's default format, not
        ' yyyyMMdd.
        SqlCs += ",'" & 作成月 & "' as stuki"

        ' Left joins keep every 別表集N row even when a master row is missing; those columns then
        ' come back null.
        SqlCs += " from 別表集N as tb1"
        SqlCs += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        SqlCs += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' The three GENGO joins are not tied to tb1: each picks the era whose SDATE to EDATE range
        ' holds 年度, 年月 or 作成月, given as yyyyMMdd text, so gm3 gives the era of stuki.
        SqlCs += " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        SqlCs += " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        SqlCs += " left join GENGO as gm3 on gm3.SDATE <= '" & 作成月.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & 作成月.ToString("yyyyMMdd") & "'"

            ' The integers are written unquoted; only rows of the chosen prefecture, insurer and
            ' gikbn1 come back, so the result can be empty.
            SqlCs += "  where " &
                    "tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "  " &
                    " and  " & "tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "  " &
                    " and  " & "tb1.区分 =  " & gikbn1.ToString

            SqlCs += " ORDER BY tb1.hcd "
            SqlCs += ";"


        Return SqlCs
    End Function

    ''' <summary>
    ''' Both parts go through JavaScriptStringEncode so quotes or line breaks in an exception
    ''' message can't end the JS string; the \n between them is a JS escape, giving two lines in the
    ''' alert.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim sb As String = "<script language=javascript>"
        sb &= "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        sb &= "</script>"
        Response.Write(sb)
    End Sub
End Class
End Namespace
