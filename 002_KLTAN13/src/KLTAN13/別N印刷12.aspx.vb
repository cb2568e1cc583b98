' Renders one report as a PDF and streams it back in place of an HTML page. On load the page reads
' the session parameter block, copies its values into page fields and builds a SELECT over 別表N
' joined to the insurer, prefecture and era masters. It fetches the rows through OdbcDbIf, binds
' the first result table to ReportViewer1's local RDLC report, renders it as PDF and writes the
' bytes to the response. Sql_Select_Set reads the fields that Page_Load fills, so it must run
' after they are assigned. Errors other than the end of the response are shown through JMsgBox as
' a browser alert.
Imports System
Imports System.Data
Imports System.Data.Odbc   'ODBC
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Microsoft.Reporting.WebForms

Namespace KLTAN13
Public Class 別N印刷12
    Inherits System.Web.UI.Page
    Dim guserid As String                          'ﾕｰｻﾞｰID
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' Insurer number: it picks the two- or three-month offset for stuki in Sql_Select_Set and
    ''' filters tb1.HCD.
    ''' </summary>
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
    ''' Supplies the era-name conversions and the category label that are written into the SQL as
    ''' literal columns.
    ''' </summary>
    Dim cm As ClsCommon = New ClsCommon
    ''' <summary>
    ''' Replaced by the session copy in Page_Load; the new instance here is only a default.
    ''' </summary>
    Dim pm As ClsCommon.Param_Struct = New ClsCommon.Param_Struct

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' With no session parameters the user is sent to the login page in timeout mode.
        ' Response.Redirect ends the request, so the reads from pm below do not run.
        If Session("Param") Is Nothing Then
            ' 例外発生時の処理　タイムアウト
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            ' セッション情報を取得
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If

        ' パラメータリスト
        '---------------------------------------------------------------------------------------------
        ' 共通コントロール（頭）
        '---------------------------------------------------------------------------------------------
        ' ユーザＩＤ
        guserid = pm.guserid

        '----------------------------------------------------------------------------------------------
        ' 共通コントロール（尻）
        '----------------------------------------------------------------------------------------------
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        ' These values only filter and label the report; nothing in the page writes them back.
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        ' 月
        gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ
        gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ
        ' 検索区分
        gdiv = pm.gdiv
        ' メニュー
        gmenu = pm.gmenu
        ' 条件区分1
        gikbn1 = pm.gikbn1
        ' 条件区分2
        gikbn2 = pm.gikbn2
        ' 条件区分3
        gikbn3 = pm.gikbn3
        ' 識別区分1
        gskbn1 = pm.gskbn1
        ' 識別区分2
        gskbn2 = pm.gskbn2
        ' 識別区分3
        gskbn3 = pm.gskbn3

        '----------------------------------------------------------------------------------------------
        ' チェックリスト用
        ' 共通チェックキー
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        '帳票格納パス
        Dim strPath As String = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath & "/")

        ' ---------------------- 
        '  ODBCオブジェクト生成
        ' ----------------------
        Dim dbKokuho As New OdbcDbIf
        ' This instance is replaced by the result of ExecuteSql3 below.
        Dim ds As New DataSet("DataSet1")
        Dim MyDataSource As New Microsoft.Reporting.WebForms.ReportDataSource

        ' The SQL text is built before the connection opens, and it embeds every parameter as a
        ' literal.
        Dim sqlstr As String = Sql_Select_Set()                               'SQL文（KOKUHO.接続）

        Try
            ' The connection is opened inside Try so that Finally can always call Disconnect.
            dbKokuho.Connect("kokuho")     'KOKUHO.DBへ接続
            ds = dbKokuho.ExecuteSql3(sqlstr, -1)                                     'レポートデータ取得

            ' Reset clears any earlier report definition and data sources, so the Add below leaves
            ' a single source.
            ReportViewer1.Reset()
            ReportViewer1.LocalReport.ReportPath = strPath & "別N印刷12.rdlc"

            ' The name must match the dataset name declared in the RDLC file, or the report finds
            ' no data.
            MyDataSource.Name = "DataSet1"                                        'RDLCファイルのデータセット名を設定
            ' Only the first table of the result set is bound. An empty table still renders a PDF
            ' with no detail rows.
            MyDataSource.Value = ds.Tables(0)

            Me.ReportViewer1.LocalReport.DataSources.Add(MyDataSource)

            ' Render returns the whole document as one byte array, which is written out unchanged
            ' under the PDF content type.
            Dim bytes As Byte() = Me.ReportViewer1.LocalReport.Render("PDF")
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(bytes)
            ' Response.End stops the page by raising ThreadAbortException. The first Catch below
            ' absorbs it so a normal finish is not reported as an error.
            Response.End()

            ' ------------------- 
            '  オブジェクト破棄
            ' -------------------
            ds.Dispose()
            MyDataSource = Nothing

        Catch ex1 As System.Threading.ThreadAbortException
        Catch ex As Exception
            ' Any other failure, in the query or in rendering, becomes an alert that shows this
            ' method name and the exception message.
            Call JMsgBox("Page_Load", ex.Message)
        Finally
            ' Runs on success, on the response abort and on failure alike, so the connection is
            ' released in each case.
            dbKokuho.Disconnect()
        End Try

    End Sub

    ''' <summary>
    ''' Builds the report query by string concatenation. Literal columns carry era labels, the
    ''' category name and the claim month, so every row holds the same header values for the RDLC.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        '********************************************************************************************************
        '** Sql_Select_Set：レポート用データ取得ＳＱＬ設定
        '********************************************************************************************************
        Sql_Select_Set = ""
        ' *----------------------------------------------------------------------
        Sql_Select_Set = "select "
        Sql_Select_Set = Sql_Select_Set & " tb1.TUKI as tb1_TUKI"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_2 as tb1_N_2"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_3 as tb1_N_3"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_4 as tb1_N_4"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_5 as tb1_N_5"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_12 as tb1_N_12"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_13 as tb1_N_13"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_14 as tb1_N_14"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_15 as tb1_N_15"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_22 as tb1_N_22"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_23 as tb1_N_23"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_24 as tb1_N_24"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_25 as tb1_N_25"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_32 as tb1_N_32"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_33 as tb1_N_33"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_34 as tb1_N_34"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_35 as tb1_N_35"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_42 as tb1_N_42"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_43 as tb1_N_43"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_44 as tb1_N_44"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_45 as tb1_N_45"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_52 as tb1_N_52"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_53 as tb1_N_53"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_54 as tb1_N_54"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_55 as tb1_N_55"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_62 as tb1_N_62"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_63 as tb1_N_63"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_64 as tb1_N_64"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_65 as tb1_N_65"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_41A as tb1_N_41A"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_42A as tb1_N_42A"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_43A as tb1_N_43A"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_44A as tb1_N_44A"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_82 as tb1_N_82"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_83 as tb1_N_83"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_84 as tb1_N_84"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_85 as tb1_N_85"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_900 as tb1_N_900"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_901 as tb1_N_901"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_902 as tb1_N_902"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_903 as tb1_N_903"
        Sql_Select_Set = Sql_Select_Set & ",tb1.NENDO as tb1_NENDO"
        Sql_Select_Set = Sql_Select_Set & ",tb1.TUKI as tb1_TUKI"
        Sql_Select_Set = Sql_Select_Set & ",tb1.TCD as tb1_TCD"
        Sql_Select_Set = Sql_Select_Set & ",tb1.HCD as tb1_HCD"
        Sql_Select_Set = Sql_Select_Set & ",tb1.区分 as tb1_区分"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_102 as tb1_N_102"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_103 as tb1_N_103"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_104 as tb1_N_104"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_105 as tb1_N_105"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_111 as tb1_N_111"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_112 as tb1_N_112"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_113 as tb1_N_113"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_114 as tb1_N_114"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_115 as tb1_N_115"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_91A as tb1_N_91A"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_92A as tb1_N_92A"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_93A as tb1_N_93A"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_94A as tb1_N_94A"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_45A as tb1_N_45A"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_46A as tb1_N_46A"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_47A as tb1_N_47A"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_48A as tb1_N_48A"

        ' The fiscal year goes through GetWareki, and the offsets of +1 to +5 years (Wareki1 to
        ' Wareki5) and -1 to -5 years (Wareki01 to Wareki05) go through GetWarekiR. Spaces are
        ' stripped from each before it is quoted as a string literal.
        Sql_Select_Set = Sql_Select_Set & ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki" ' P処理年月を和暦へ(0)
        Sql_Select_Set = Sql_Select_Set & ",'" & cm.GetWarekiR(DateAdd(DateInterval.Year, 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1" ' P処理年月を和暦へ(+1)
        Sql_Select_Set = Sql_Select_Set & ",'" & cm.GetWarekiR(DateAdd(DateInterval.Year, 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2" ' P処理年月を和暦へ(+2)
        Sql_Select_Set = Sql_Select_Set & ",'" & cm.GetWarekiR(DateAdd(DateInterval.Year, 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3" ' P処理年月を和暦へ(+3)
        Sql_Select_Set = Sql_Select_Set & ",'" & cm.GetWarekiR(DateAdd(DateInterval.Year, 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4" ' P処理年月を和暦へ(+4)
        Sql_Select_Set = Sql_Select_Set & ",'" & cm.GetWarekiR(DateAdd(DateInterval.Year, 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5" ' P処理年月を和暦へ(+5)
        Sql_Select_Set = Sql_Select_Set & ",'" & cm.GetWarekiR(DateAdd(DateInterval.Year, -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01" ' P処理年月を和暦へ(-1)
        Sql_Select_Set = Sql_Select_Set & ",'" & cm.GetWarekiR(DateAdd(DateInterval.Year, -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02" ' P処理年月を和暦へ(-2)
        Sql_Select_Set = Sql_Select_Set & ",'" & cm.GetWarekiR(DateAdd(DateInterval.Year, -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03" ' P処理年月を和暦へ(-3)
        Sql_Select_Set = Sql_Select_Set & ",'" & cm.GetWarekiR(DateAdd(DateInterval.Year, -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04" ' P処理年月を和暦へ(-4)
        Sql_Select_Set = Sql_Select_Set & ",'" & cm.GetWarekiR(DateAdd(DateInterval.Year, -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05" ' P処理年月を和暦へ(-5)

        ' The master columns come from left joins, so they are null when tb1 has no matching
        ' master row.
        Sql_Select_Set = Sql_Select_Set & ", hm1.TNM as hm1_TNM"                                         '都道府県名

        Sql_Select_Set = Sql_Select_Set & ", hm1.HNM as hm1_HNM"                                     '保険者名
        Sql_Select_Set = Sql_Select_Set & ", tm1.TNM as tm1_TNM"
        ' Prefers the old insurer code when it is positive. For example, oldhcd 12 gives '012',
        ' and oldhcd 0 with hcd 5 gives '005'.
        Sql_Select_Set = Sql_Select_Set & ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"                                     '保険者Ｃ

        ' The gm1, gm2 and gm3 pairs give the era name and start date that cover the fiscal year,
        ' the target month and stuki.
        Sql_Select_Set = Sql_Select_Set & ", gm1.GENGO as gm1_GENGO"                                     '元号名
        Sql_Select_Set = Sql_Select_Set & ", gm1.SDATE as gm1_SDATE"                                     '開始年月日
        Sql_Select_Set = Sql_Select_Set & ", gm2.GENGO as gm2_GENGO"                                     '元号名
        Sql_Select_Set = Sql_Select_Set & ", gm2.SDATE as gm2_SDATE"                                     '開始年月日
        Sql_Select_Set = Sql_Select_Set & ", gm3.GENGO as gm3_GENGO"                                     '元号名
        Sql_Select_Set = Sql_Select_Set & ", gm3.SDATE as gm3_SDATE"                                     '開始年月日

        '2021/05/31 区分名の表示期間を変更対応（令和3年8月分まで表示） ------------------ STR
        '取得区分名
        Sql_Select_Set = Sql_Select_Set & ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"
        '2021/05/31 ------------------------------------------------------------------------ END

        'P保険者の支払/支出年月日格納用(3:31/2:29)
        Dim wSDATE As DateTime
        ' Insurer numbers 0, 1 to 299 and 999 step back three months from the target month, and
        ' all others step back two. For example, a June target month gives March for insurer 150
        ' and April for insurer 300. IIf returns Object, which is converted to DateTime here.
        wSDATE = IIf((gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299) Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, _
                     DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' The date is turned into text by its default culture-dependent conversion, not by a fixed
        ' format.
        Sql_Select_Set = Sql_Select_Set & ",'" & wSDATE & "' as stuki"                                       '請求月

        ' Left joins keep every 別表N row even when no master row matches.
        Sql_Select_Set = Sql_Select_Set & " from 別表N as tb1"
        Sql_Select_Set = Sql_Select_Set & " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        Sql_Select_Set = Sql_Select_Set & " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        ' Each GENGO join matches the era whose SDATE to EDATE range contains the date as a
        ' yyyyMMdd string. If no era covers the date, its columns are null. If two ranges overlap,
        ' the rows are duplicated.
        Sql_Select_Set = Sql_Select_Set & " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'" & _
                         " AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        Sql_Select_Set = Sql_Select_Set & " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'" & _
                        " AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        Sql_Select_Set = Sql_Select_Set & " left join GENGO as gm3 on gm3.SDATE <= '" & wSDATE.ToString("yyyyMMdd") & "'" & _
                       " AND gm3.EDATE >= '" & wSDATE.ToString("yyyyMMdd") & "'"

        ' Both the prefecture and the insurer must match exactly, and the insurer must also lie
        ' between 1 and 887. Insurer 999 or 0 therefore matches no rows, and the report renders
        ' empty.
        Sql_Select_Set = Sql_Select_Set & "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString
        Sql_Select_Set = Sql_Select_Set & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString
        Sql_Select_Set = Sql_Select_Set & "   and   tb1.HCD between 001 and 887"                   '総括表６３ 20191009

        ' The month is compared through the default string form of gﾈﾝｹﾞﾂ, so the column's text
        ' must use that same form.
        Sql_Select_Set = Sql_Select_Set & "   and   tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'"

        '--------20101220 ins ------
        Sql_Select_Set = Sql_Select_Set & "   and   tb1.区分 =  " & gikbn1.ToString

        ' Sorted by insurer code, although the exact HCD filter leaves a single insurer.
        Sql_Select_Set = Sql_Select_Set & " ORDER BY tb1.hcd "
        Sql_Select_Set = Sql_Select_Set & ";"

        ' The built statement is returned with a trailing semicolon, ready to pass to ExecuteSql3.
        Return Sql_Select_Set
    End Function

    ''' <summary>
    ''' Writes an inline script that raises a browser alert, with pMsg1 and pMsg2 on separate lines.
    ''' Both are JavaScript-encoded so quotes or line breaks in an exception message cannot end the
    ''' string literal early.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        '********************************************************************************************************
        '** JMsgBox：
        '********************************************************************************************************
        Dim sMsg As String = "<script language=javascript>"
        sMsg = sMsg & ("alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');")
        sMsg = sMsg & "</script>"
        Response.Write(sMsg)
    End Sub

End Class
End Namespace
