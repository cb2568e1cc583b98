' Builds a single PDF from the selection stored in session and sends it in place of the page.
' Page_Load copies the fields of the session's Param structure into page fields, and
' Sql_Select_Set reads those fields to build one SELECT over 別表N with left joins to the insurer,
' prefecture and GENGO masters. The rows from the "kokuho" connection feed 別N印刷31.rdlc as source
' "DataSet1", and the rendered bytes are written to the response. Errors other than the abort
' raised by Response.End are shown through JMsgBox as a browser alert.
Imports KLTAN13.ClsCommon
Namespace KLTAN13
Public Class 別N印刷31
    Inherits System.Web.UI.Page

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

    Dim cm As New ClsCommon
    Public pm As ClsCommon.Param_Struct = Nothing
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        'Session情報取得
        If Session("Param") Is Nothing Then
            'ﾀｰｹﾞｯﾄﾍﾟｰｼﾞへのﾘﾀｰﾝﾊﾟｽ設定とｱｸｾｽ方法指定（Transfer=サーバー内転送、Redirect=クライアント再接続）
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If
        ' Reached only when Session("Param") exists, because Response.Redirect with one argument
        ' ends the request by aborting the thread, and nothing here catches that.
        guserid = pm.guserid             'ﾕｰｻﾞｰID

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
        ' Fixed-width key made of a four-digit fiscal year, a six-digit year-month, then TCD
        ' padded to 2, HCD to 3 and gdiv to 2 digits; e.g. TCD 13, HCD 5 and gdiv 1 add "13005"
        ' and "01", giving 17 characters in all.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        'ﾚﾎﾟｰﾄ関連の定義など
        Dim sPath As String = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath & "/")

        Dim dbif As New OdbcDbIf
        Dim ds As New DataSet("DataSet1")
        Dim rds As New Microsoft.Reporting.WebForms.ReportDataSource

        Dim sSelectSql As String = Nothing
        'ﾚﾎﾟｰﾄ情報取得
        sSelectSql = Sql_Select_Set()

        Try
            'DB接続
            dbif.Connect("kokuho")
            ds = dbif.ExecuteSql3(sSelectSql, -1)

            ' Reset clears any earlier report definition and data sources, so only the one source
            ' added below is attached.
            ReportViewer1.Reset()
            ReportViewer1.LocalReport.ReportPath = sPath & "別N印刷31.rdlc"

            rds.Name = "DataSet1"
            rds.Value = ds.Tables(0)

            ReportViewer1.LocalReport.DataSources.Add(rds)

            Dim bytes = ReportViewer1.LocalReport.Render("PDF", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

            Response.ContentType = "Application/pdf"

            Response.BinaryWrite(bytes)
            ' Response.End stops the request by throwing ThreadAbortException, so the two lines
            ' after it are not reached; control passes to the empty catch below and then to
            ' Finally.
            Response.End()

            ds.Dispose()
            rds = Nothing

        Catch thex As System.Threading.ThreadAbortException

        Catch ex As Exception
            'ｴﾗｰ時のﾒｯｾｰｼﾞ処理
            JMsgBox("Page_Load", ex.Message)

        Finally
            ' Runs on success, on error and on the Response.End abort, so Disconnect is called on
            ' every path through the Try.
            dbif.Disconnect()
        End Try

    End Sub

    ''' <summary>
    ''' Builds the query by string concatenation: each tb1 column gets a "tb1_" alias, page-computed
    ''' values become quoted constant columns, and the session codes go straight into the join and
    ''' where text.
    ''' </summary>
    Private Function Sql_Select_Set() As String

        Dim sSQL As String = ""

        sSQL = "select "

        'ﾚﾎﾟｰﾄ出力情報
        sSQL += " tb1.TUKI as tb1_TUKI"
        sSQL += ",tb1.N_2 as tb1_N_2"
        sSQL += ",tb1.N_3 as tb1_N_3"
        sSQL += ",tb1.N_4 as tb1_N_4"
        sSQL += ",tb1.N_5 as tb1_N_5"
        sSQL += ",tb1.N_12 as tb1_N_12"
        sSQL += ",tb1.N_13 as tb1_N_13"
        sSQL += ",tb1.N_14 as tb1_N_14"
        sSQL += ",tb1.N_15 as tb1_N_15"
        sSQL += ",tb1.N_22 as tb1_N_22"
        sSQL += ",tb1.N_23 as tb1_N_23"
        sSQL += ",tb1.N_24 as tb1_N_24"
        sSQL += ",tb1.N_25 as tb1_N_25"
        sSQL += ",tb1.N_32 as tb1_N_32"
        sSQL += ",tb1.N_33 as tb1_N_33"
        sSQL += ",tb1.N_34 as tb1_N_34"
        sSQL += ",tb1.N_35 as tb1_N_35"
        sSQL += ",tb1.N_42 as tb1_N_42"
        sSQL += ",tb1.N_43 as tb1_N_43"
        sSQL += ",tb1.N_44 as tb1_N_44"
        sSQL += ",tb1.N_45 as tb1_N_45"
        sSQL += ",tb1.N_52 as tb1_N_52"
        sSQL += ",tb1.N_53 as tb1_N_53"
        sSQL += ",tb1.N_54 as tb1_N_54"
        sSQL += ",tb1.N_55 as tb1_N_55"
        sSQL += ",tb1.N_62 as tb1_N_62"
        sSQL += ",tb1.N_63 as tb1_N_63"
        sSQL += ",tb1.N_64 as tb1_N_64"
        sSQL += ",tb1.N_65 as tb1_N_65"
        sSQL += ",tb1.N_41A as tb1_N_41A"
        sSQL += ",tb1.N_42A as tb1_N_42A"
        sSQL += ",tb1.N_43A as tb1_N_43A"
        sSQL += ",tb1.N_44A as tb1_N_44A"
        sSQL += ",tb1.N_82 as tb1_N_82"
        sSQL += ",tb1.N_83 as tb1_N_83"
        sSQL += ",tb1.N_84 as tb1_N_84"
        sSQL += ",tb1.N_85 as tb1_N_85"
        sSQL += ",tb1.N_900 as tb1_N_900"
        sSQL += ",tb1.N_901 as tb1_N_901"
        sSQL += ",tb1.N_902 as tb1_N_902"
        sSQL += ",tb1.N_903 as tb1_N_903"
        sSQL += ",tb1.NENDO as tb1_NENDO"
        sSQL += ",tb1.TUKI as tb1_TUKI"
        sSQL += ",tb1.TCD as tb1_TCD"
        sSQL += ",tb1.HCD as tb1_HCD"
        sSQL += ",tb1.区分 as tb1_区分"
        sSQL += ",tb1.N_102 as tb1_N_102"
        sSQL += ",tb1.N_103 as tb1_N_103"
        sSQL += ",tb1.N_104 as tb1_N_104"
        sSQL += ",tb1.N_105 as tb1_N_105"
        sSQL += ",tb1.N_111 as tb1_N_111"
        sSQL += ",tb1.N_112 as tb1_N_112"
        sSQL += ",tb1.N_113 as tb1_N_113"
        sSQL += ",tb1.N_114 as tb1_N_114"
        sSQL += ",tb1.N_115 as tb1_N_115"
        sSQL += ",tb1.N_91A as tb1_N_91A"
        sSQL += ",tb1.N_92A as tb1_N_92A"
        sSQL += ",tb1.N_93A as tb1_N_93A"
        sSQL += ",tb1.N_94A as tb1_N_94A"
        sSQL += ",tb1.N_45A as tb1_N_45A"
        sSQL += ",tb1.N_46A as tb1_N_46A"
        sSQL += ",tb1.N_47A as tb1_N_47A"
        sSQL += ",tb1.N_48A as tb1_N_48A"
        sSQL += ",tb1.N_101A as tb1_N_101A"
        sSQL += ",tb1.N_102A as tb1_N_102A"
        sSQL += ",tb1.N_103A as tb1_N_103A"
        sSQL += ",tb1.N_104A as tb1_N_104A"
        sSQL += ",tb1.N_105A as tb1_N_105A"
        sSQL += ",tb1.N_106A as tb1_N_106A"
        sSQL += ",tb1.N_107A as tb1_N_107A"
        sSQL += ",tb1.N_61A as tb1_N_61A"
        sSQL += ",tb1.N_62A as tb1_N_62A"
        sSQL += ",tb1.N_63A as tb1_N_63A"
        sSQL += ",tb1.N_64A as tb1_N_64A"
        sSQL += ",tb1.N_109A as tb1_N_109A"
        sSQL += ",tb1.N_110A as tb1_N_110A"
        sSQL += ",tb1.N_111A as tb1_N_111A"
        sSQL += ",tb1.N_112A as tb1_N_112A"
        sSQL += ",tb1.N_113A as tb1_N_113A"
        sSQL += ",tb1.N_114A as tb1_N_114A"
        sSQL += ",tb1.N_115A as tb1_N_115A"
        sSQL += ",tb1.N_116A as tb1_N_116A"

        Dim sWareki As String = cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "")
        sSQL += ",'" & sWareki & "' as Wareki"
        sSQL += ", hm1.TNM as hm1_TNM"
        sSQL += ", hm1.HNM as hm1_HNM"
        sSQL += ", tm1.TNM as tm1_TNM"
        ' Uses the old insurer code when it is positive, otherwise the current one, padded to
        ' three digits by FM000; e.g. oldhcd 0 with hcd 7 gives "007". With no matching hm1 row
        ' the result is null.
        sSQL += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        sSQL += ", gm1.GENGO as gm1_GENGO"
        sSQL += ", gm1.SDATE as gm1_SDATE"
        sSQL += ", gm2.GENGO as gm2_GENGO"
        sSQL += ", gm2.SDATE as gm2_SDATE"
        sSQL += ", gm3.GENGO as gm3_GENGO"
        sSQL += ", gm3.SDATE as gm3_SDATE"
        sSQL += ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"
        ' And binds tighter than Or, so codes 1 to 299, 0 and 999 step back three months from
        ' gﾈﾝｹﾞﾂ and every other code steps back two; e.g. HCD 150 goes back three months and HCD
        ' 500 goes back two.
        Dim stuki As Date = CDate(IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ)))
        sSQL += ",'" & stuki & "' as stuki"

        sSQL += " from 別表N as tb1"
        sSQL += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        sSQL += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' Each GENGO join keeps the era rows whose SDATE to EDATE range holds the date, compared
        ' as yyyyMMdd text: gm1 for the fiscal year, gm2 for the target month and gm3 for stuki.
        sSQL += " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        sSQL += " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        sSQL += " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"

        sSQL += "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString()
        sSQL += "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString()
        ' Together with the equality above, rows come back only for insurer codes 1 to 887, so
        ' codes 0 and 999 give an empty table.
        sSQL += "   and   tb1.HCD between 001 and 887"
        sSQL += "   and   tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'"
        sSQL += "   and   tb1.区分 =  " & gikbn1.ToString()
        sSQL += " ORDER BY tb1.hcd "
        sSQL += ";"

        Return sSQL
    End Function

    ''' <summary>
    ''' Emits an inline script that alerts the two texts on separate lines. JavaScriptStringEncode
    ''' keeps quotes or line breaks in an exception message from ending the string literal. Because
    ''' the script is written during Load, it comes ahead of the page's own markup.
    ''' </summary>
    Private Sub JMsgBox(pMsg1 As String, pMsg2 As String)

        Dim sMsg As String
        sMsg = "<script language=javascript>"
        sMsg = sMsg & "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        sMsg = sMsg & "<" & "/script>"

        Response.Write(sMsg)

    End Sub

End Class
End Namespace
