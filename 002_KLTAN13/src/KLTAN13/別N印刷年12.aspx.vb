' Renders a report as a PDF straight into the HTTP response as soon as the page loads. Page_Load
' copies the user's choices from the Param_Struct kept in session, redirecting to the login page
' when it is absent. It then builds a SELECT with Sql_Select_Set, runs it over ODBC on the
' "kokuho" connection, and binds the first result table as "DataSet1" to 別N印刷年12.rdlc in the
' application root. The query reads 別表N年 rows for one TCD, HCD, year and 区分, left-joins the master
' tables and GENGO, and adds label and start-month constant columns. Errors other than the
' end-of-response abort are shown through JMsgBox as a browser alert.
Imports System
Imports System.Threading
Imports System.Web
Imports System.Data
Imports System.Web.UI

Namespace KLTAN13
Partial Public Class 別N印刷年12
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Per-request copies of the session parameters, filled at the top of Page_Load. Sql_Select_Set
    ''' reads gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ and gikbn1, so it must only be called
    ''' after they are assigned.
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

    Private gupdchk(8) As String
    Dim cm As New ClsCommon
    Dim pm As ClsCommon.Param_Struct = New ClsCommon.Param_Struct

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        'ｾｯｼｮﾝ情報を取得する
        If Session("Param") Is Nothing Then
            ' Redirect with its default arguments ends the request here, so the assignments below
            ' run only when a session Param exists.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If

        'パラメータ情報を取得する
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

        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") + gﾈﾝｹﾞﾂ.ToString("yyyyMM") + gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") + gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") + gdiv.ToString("d2")

        '印刷用dataset作成
        Dim dbname As String = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath + "/")
        Dim dbif As New OdbcDbIf
        Dim ds As New DataSet("DataSet1")
        Dim ds1 As New Microsoft.Reporting.WebForms.ReportDataSource '帳票データセット

        Dim strsql As String = Sql_Select_Set()

        ' The Finally block disconnects on success, on the abort raised by Response.End, and on
        ' any other error.
        Try
            '１．データベースに接続
            dbif.Connect("kokuho")

            '２．データベースの内容を読み込む
            ds = dbif.ExecuteSql3(strsql, -1)

            '３．印刷処理
            ReportViewer1.Reset()

            '印刷ファイルの設定
            ReportViewer1.LocalReport.ReportPath = dbname & "別N印刷年12.rdlc"

            'データセット情報取得
            ds1.Name = "DataSet1"
            ' This name must match the dataset name declared inside the rdlc, or the report finds
            ' no data. Only the first table of the result is bound.
            ds1.Value = ds.Tables(0)

            '帳票に出力するデータセットの設定
            ReportViewer1.LocalReport.DataSources.Add(ds1)

            '出力
            Dim pdfContent As Byte()
            ' Response.End raises ThreadAbortException, so nothing else is written after the PDF
            ' bytes. The empty Catch below swallows that exception so a normal finish is not
            ' reported through JMsgBox.
            pdfContent = ReportViewer1.LocalReport.Render("PDF")
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(pdfContent)
            Response.End()

            ds.Dispose()
            ds1 = Nothing

        Catch eth As System.Threading.ThreadAbortException
        Catch ex As Exception
            'エラーメッセージの表示　テストの時だけ使用
            JMsgBox("Page_Load", ex.Message)
        Finally
            '４．データベースの切断
            dbif.Disconnect()
        End Try

    End Sub

    ''' <summary>
    ''' Builds the whole statement as one string, with the filter values and the label texts
    ''' embedded as literals rather than passed as parameters. Each tb1 column is aliased with a
    ''' tb1_ prefix, and the joined columns with their join alias, so the names stay distinct in the
    ''' single result table.
    ''' </summary>
    Private Function Sql_Select_Set() As String

        Dim strsql As String = ""

        'Select部の設定SQL文
        strsql = "select "
        strsql += " tb1.TUKI as tb1_TUKI"
        strsql += ",tb1.N_2 as tb1_N_2"
        strsql += ",tb1.N_3 as tb1_N_3"
        strsql += ",tb1.N_4 as tb1_N_4"
        strsql += ",tb1.N_5 as tb1_N_5"
        strsql += ",tb1.N_12 as tb1_N_12"
        strsql += ",tb1.N_13 as tb1_N_13"
        strsql += ",tb1.N_14 as tb1_N_14"
        strsql += ",tb1.N_15 as tb1_N_15"
        strsql += ",tb1.N_22 as tb1_N_22"
        strsql += ",tb1.N_23 as tb1_N_23"
        strsql += ",tb1.N_24 as tb1_N_24"
        strsql += ",tb1.N_25 as tb1_N_25"
        strsql += ",tb1.N_32 as tb1_N_32"
        strsql += ",tb1.N_33 as tb1_N_33"
        strsql += ",tb1.N_34 as tb1_N_34"
        strsql += ",tb1.N_35 as tb1_N_35"
        strsql += ",tb1.N_42 as tb1_N_42"
        strsql += ",tb1.N_43 as tb1_N_43"
        strsql += ",tb1.N_44 as tb1_N_44"
        strsql += ",tb1.N_45 as tb1_N_45"
        strsql += ",tb1.N_52 as tb1_N_52"
        strsql += ",tb1.N_53 as tb1_N_53"
        strsql += ",tb1.N_54 as tb1_N_54"
        strsql += ",tb1.N_55 as tb1_N_55"
        strsql += ",tb1.N_62 as tb1_N_62"
        strsql += ",tb1.N_63 as tb1_N_63"
        strsql += ",tb1.N_64 as tb1_N_64"
        strsql += ",tb1.N_65 as tb1_N_65"
        strsql += ",tb1.N_41A as tb1_N_41A"
        strsql += ",tb1.N_42A as tb1_N_42A"
        strsql += ",tb1.N_43A as tb1_N_43A"
        strsql += ",tb1.N_44A as tb1_N_44A"
        strsql += ",tb1.N_82 as tb1_N_82"
        strsql += ",tb1.N_83 as tb1_N_83"
        strsql += ",tb1.N_84 as tb1_N_84"
        strsql += ",tb1.N_85 as tb1_N_85"
        strsql += ",tb1.N_901 as tb1_N_901"
        strsql += ",tb1.N_902 as tb1_N_902"
        strsql += ",tb1.N_903 as tb1_N_903"
        strsql += ",tb1.NENDO as tb1_NENDO"
        strsql += ",tb1.TCD as tb1_TCD"
        strsql += ",tb1.HCD as tb1_HCD"
        strsql += ",tb1.区分 as tb1_区分"
        strsql += ",tb1.N_102 as tb1_N_102"
        strsql += ",tb1.N_103 as tb1_N_103"
        strsql += ",tb1.N_104 as tb1_N_104"
        strsql += ",tb1.N_105 as tb1_N_105"
        strsql += ",tb1.N_111 as tb1_N_111"
        strsql += ",tb1.N_112 as tb1_N_112"
        strsql += ",tb1.N_113 as tb1_N_113"
        strsql += ",tb1.N_114 as tb1_N_114"
        strsql += ",tb1.N_115 as tb1_N_115"
        strsql += ",tb1.N_91A as tb1_N_91A"
        strsql += ",tb1.N_92A as tb1_N_92A"
        strsql += ",tb1.N_93A as tb1_N_93A"
        strsql += ",tb1.N_94A as tb1_N_94A"
        strsql += ",tb1.N_45A as tb1_N_45A"
        strsql += ",tb1.N_46A as tb1_N_46A"
        strsql += ",tb1.N_47A as tb1_N_47A"
        strsql += ",tb1.N_48A as tb1_N_48A"
        ' Label texts for the year itself and for one to five years either side. Spaces are
        ' stripped, and each label repeats on every row as a constant column the report can print.
        strsql += ",'" + cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") + "' as Wareki"
        strsql += ",'" + cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki1"
        strsql += ",'" + cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki2"
        strsql += ",'" + cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki3"
        strsql += ",'" + cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki4"
        strsql += ",'" + cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki5"
        strsql += ",'" + cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki01"
        strsql += ",'" + cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki02"
        strsql += ",'" + cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki03"
        strsql += ",'" + cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki04"
        strsql += ",'" + cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki05"
        strsql += ", hm1.TNM as hm1_TNM"
        strsql += ", hm1.HNM as hm1_HNM"
        strsql += ", tm1.TNM as tm1_TNM"
        ' Uses oldhcd when it is positive, otherwise hcd. to_char with FM000 pads to three digits
        ' without a leading blank, so an hcd of 7 becomes "007".
        strsql += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        strsql += ", gm1.GENGO as gm1_GENGO"
        strsql += ", gm1.SDATE as gm1_SDATE"
        strsql += ", gm2.GENGO as gm2_GENGO"
        strsql += ", gm2.SDATE as gm2_SDATE"
        strsql += ", gm3.GENGO as gm3_GENGO"
        strsql += ", gm3.SDATE as gm3_SDATE"

        ' A constant 区分名 column taken from 区分名表示2 for the selected 区分 and month.
        strsql += ",'" + cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) + "' as 区分名"
        Dim stuki As Date
        ' VB's And binds tighter than Or, so the test reads (1 to 299) Or 0 Or 999. For those HCD
        ' values the start month is three months before gﾈﾝｹﾞﾂ; for any other value it is two
        ' months before. With gﾈﾝｹﾞﾂ in June, HCD 150 gives March and HCD 400 gives April.
        stuki = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' The date is turned into text with the current culture's default format, unlike the
        ' yyyyMMdd form used in the joins below.
        strsql += ",'" & stuki & "' as stuki"

        'From部の設定SQL文
        strsql += " from 別表N年 as tb1"
        strsql += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        strsql += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' gm1, gm2 and gm3 pick the GENGO row whose SDATE to EDATE span holds gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ and
        ' stuki respectively. The bounds are compared to yyyyMMdd text, whose order matches date
        ' order. When no row matches, the gm columns come back null.
        strsql += " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        strsql += " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        strsql += " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"

        'Where部の設定SQL文
        strsql += "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "  "
        strsql += " and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "  "
        ' The equality on HCD above still applies, so a gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ outside 1 to 887 makes the
        ' query return no rows.
        strsql += " and   tb1.HCD between 001 and 887  "
        ' gﾈﾝﾄﾞ is concatenated as a Date, so its text follows the server culture's default date
        ' format.
        strsql += " and   tb1.NENDO =  '" & gﾈﾝﾄﾞ & "'  "
        strsql += " and   tb1.区分 =  " & gikbn1.ToString
        'order 
        strsql += " ORDER BY tb1.hcd "

        strsql += ";"

        Return strsql

    End Function

    ''' <summary>
    ''' Both texts pass through JavaScriptStringEncode, so quotes or line breaks in an exception
    ''' message cannot end the alert's string literal early. The "\n" between them becomes a line
    ''' break inside the alert.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim jscript As String
        jscript = "<script language=javascript>"
        jscript += "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        jscript += "<" & "/script>"
        Response.Write(jscript)
    End Sub

End Class
End Namespace
