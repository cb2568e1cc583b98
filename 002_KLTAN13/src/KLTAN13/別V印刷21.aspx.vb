' Renders the 別表V report for one prefecture, insurer, month and fiscal year as a PDF and streams
' it back as the page response. Page_Load copies its inputs from the Param_Struct held in session
' into page fields, then calls Sql_Select_Set, which reads those fields to build one SELECT over
' 別表V with master and era joins. The first table of the query result feeds the local report
' 別V印刷21.rdlc as data source DataSet1 and is rendered to PDF bytes. Errors other than the thread
' abort raised by ending the response are shown through JMsgBox as a browser alert, and the ODBC
' connection is closed in the Finally once the Try is entered.
Option Explicit On

Imports System.Data.Odbc
Imports Microsoft.Reporting.WebForms

Namespace KLTAN13
Public Class 別V印刷21
    Inherits System.Web.UI.Page

    '共通情報
    Dim guserid As String                               'ユーザID(画面ログインID)
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer                        'HED ﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer                          'HED 保険者番号
    Dim gﾈﾝｹﾞﾂ As Date                                  '入力年月
    Dim gﾈﾝﾄﾞ As Date                                   'HED 年度
    Dim gdiv As Integer                                 '処理区分 1=単月 , 2=累計
    Dim gmenu As String                                 'グレープカレントメニュー

    Dim gikbn1 As Integer                               '表示区分(月報)
    Dim gikbn2 As Integer                               '表示区分(単月)
    Dim gikbn3 As Integer                               '表示区分(累計)
    Dim gskbn1 As String                                '請求区分(月報)
    Dim gskbn2 As String                                '請求区分(単月)
    Dim gskbn3 As String                                '請求区分(累計)

    ''' <summary>
    ''' Composite key built in Page_Load from fiscal year, month, prefecture, insurer and division;
    ''' see the worked example there.
    ''' </summary>
    Dim gchkkey As String
    ''' <summary>
    ''' Array of nine elements, indexes 0 to 8.
    ''' </summary>
    Dim gupdchk(8) As String                            'チェック対応キー情報:事業所管内,月,累計

    Dim cm As New ClsCommon                             '00共通関数
    ''' <summary>
    ''' Filled from Session("Param") on each load; every g-field above is copied from it.
    ''' </summary>
    Dim pm As ClsCommon.Param_Struct                    '引継ぎパラメータの受入用

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'セッションのチェック
        If Session("Param") Is Nothing Then                    'ログインTOPへ
            ' Response.Redirect with its default end-of-response behaviour stops the request here,
            ' so the copies below run only when Param exists in session.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = CType(Session("Param"), ClsCommon.Param_Struct)       '引継ぎパラメータの受入
        End If

        '　項目へのセット　
        guserid = pm.guserid
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ                       'ﾌﾞﾗｸｴﾘｱ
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
        ' Fixed-width parts concatenated without separators, e.g. fiscal year 2023-04-01, month
        ' 2024-03-01, prefecture 13, insurer 5, division 1 give "2023" & "202403" & "13" & "005" &
        ' "01" = "20232024031300501".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        Dim spath As String
        ' Maps the application root (with trailing slash), so the .rdlc file must sit in the
        ' application's root folder.
        spath = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath + "/")

        Dim cCom As New OdbcDbIf          'でーた
        Dim ds1 As New DataSet("DataSet1")
        Dim ds2 As New ReportDataSource         'レポート用データソース

        Dim strSQL As String
        ' The SQL reads the fields assigned above, so it must be built after they are set.
        strSQL = Sql_Select_Set()

        Try
            cCom.Connect("kokuho")
            ds1 = cCom.ExecuteSql3(strSQL, -1)

            'ビューワの状態をリセット
            ReportViewer1.Reset()
            'ビューワにレポートパスをセット
            ReportViewer1.LocalReport.ReportPath = spath & "別V印刷21.rdlc"
            'レポート使用のデータソースを準備
            ds2.Name = "DataSet1"                           '読み込み先（DataSet）
            ' Only the first table of the result is used, and the name DataSet1 must match the
            ' dataset name declared inside the .rdlc.
            ds2.Value = ds1.Tables(0)                       '読み込み元（DataTable）
            'レポートとデータソースの関連
            ReportViewer1.LocalReport.DataSources.Add(ds2)

            ' Renders with default device info; the output parameters for MIME type, encoding,
            ' extension, streams and warnings are discarded.
            Dim bytes As Byte() = ReportViewer1.LocalReport.Render("PDF", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(bytes)
            ' Response.End ends the request by raising ThreadAbortException, which the first Catch
            ' swallows so it is not reported as an error; the Finally still disconnects.
            Response.End()

            ds1.Dispose()
            ds2 = Nothing
        Catch ex As System.Threading.ThreadAbortException
            '何もしない
        Catch ex As Exception
            ' The alert is written into the response instead of a PDF.
            Call JMsgBox("Page_Load", ex.Message)
            Exit Sub
        Finally
            cCom.Disconnect()
        End Try
    End Sub

    '印刷用ＳＱＬ (PG-ID:xxxxx)
    Private Function Sql_Select_Set() As String

        ' Builds one SELECT by plain string concatenation; every value taken from page fields is
        ' embedded as a literal rather than passed as a parameter.
        Dim txtMsg As String = ""        'SQL 編集用ワーク

        txtMsg = ""
        txtMsg += "select "

        'ヘッダー項目
        txtMsg += " tb1.TUKI as tb1_TUKI"
        txtMsg += ",tb1.NENDO as tb1_NENDO"
        txtMsg += ",tb1.TUKI as tb1_TUKI"
        txtMsg += ",tb1.TCD as tb1_TCD"
        txtMsg += ",tb1.HCD as tb1_HCD"

        'マスタ関連
        '別紙Ⅴ項目
        txtMsg += ",tb1.V_900 as tb1_V_900"
        txtMsg += ",tb1.V_901 as tb1_V_901"
        txtMsg += ",tb1.V_902 as tb1_V_902"
        txtMsg += ",tb1.V_903 as tb1_V_903"
        txtMsg += ",tb1.V_1 as tb1_V_1" '41a
        txtMsg += ",tb1.V_3 as tb1_V_3" '42a
        txtMsg += ",tb1.V_4 as tb1_V_4" '43a
        txtMsg += ",tb1.V_5 as tb1_V_5" '44a
        txtMsg += ",tb1.V_111 as tb1_V_111" '45a 'CHANGE 2023/03/16  不具合(1184)
        txtMsg += ",tb1.V_6 as tb1_V_6" '46a 'CHANGE 2023/03/16  不具合(1184)
        txtMsg += ",tb1.V_12 as tb1_V_12"
        txtMsg += ",tb1.V_14 as tb1_V_14"
        txtMsg += ",tb1.V_15 as tb1_V_15"
        txtMsg += ",tb1.V_16 as tb1_V_16"
        txtMsg += ",tb1.V_113 as tb1_V_113"
        txtMsg += ",tb1.V_17 as tb1_V_17"
        txtMsg += ",tb1.V_23 as tb1_V_23"
        txtMsg += ",tb1.V_25 as tb1_V_25"
        txtMsg += ",tb1.V_26 as tb1_V_26"
        txtMsg += ",tb1.V_27 as tb1_V_27"
        txtMsg += ",tb1.V_115 as tb1_V_115"
        txtMsg += ",tb1.V_28 as tb1_V_28"
        txtMsg += ",tb1.V_34 as tb1_V_34"
        txtMsg += ",tb1.V_36 as tb1_V_36"
        txtMsg += ",tb1.V_37 as tb1_V_37"
        txtMsg += ",tb1.V_38 as tb1_V_38"
        txtMsg += ",tb1.V_117 as tb1_V_117"
        txtMsg += ",tb1.V_39 as tb1_V_39"
        txtMsg += ",tb1.V_45 as tb1_V_45"
        txtMsg += ",tb1.V_47 as tb1_V_47"
        txtMsg += ",tb1.V_48 as tb1_V_48"
        txtMsg += ",tb1.V_49 as tb1_V_49"
        txtMsg += ",tb1.V_119 as tb1_V_119"
        txtMsg += ",tb1.V_50 as tb1_V_50"
        txtMsg += ",tb1.V_56 as tb1_V_56"
        txtMsg += ",tb1.V_58 as tb1_V_58"
        txtMsg += ",tb1.V_59 as tb1_V_59"
        txtMsg += ",tb1.V_60 as tb1_V_60"
        txtMsg += ",tb1.V_121 as tb1_V_121"
        txtMsg += ",tb1.V_61 as tb1_V_61"
        txtMsg += ",tb1.V_67 as tb1_V_67"
        txtMsg += ",tb1.V_69 as tb1_V_69"
        txtMsg += ",tb1.V_70 as tb1_V_70"
        txtMsg += ",tb1.V_71 as tb1_V_71"
        txtMsg += ",tb1.V_123 as tb1_V_123"
        txtMsg += ",tb1.V_72 as tb1_V_72"
        txtMsg += ",tb1.V_51A as tb1_V_51A"
        txtMsg += ",tb1.V_52A as tb1_V_52A"
        txtMsg += ",tb1.V_53A as tb1_V_53A"
        txtMsg += ",tb1.V_54A as tb1_V_54A"
        txtMsg += ",tb1.V_55A as tb1_V_55A"
        txtMsg += ",tb1.V_89 as tb1_V_89"
        txtMsg += ",tb1.V_91 as tb1_V_91"
        txtMsg += ",tb1.V_92 as tb1_V_92"
        txtMsg += ",tb1.V_93 as tb1_V_93"
        txtMsg += ",tb1.V_127 as tb1_V_127"
        txtMsg += ",tb1.V_94 as tb1_V_94"
        txtMsg += ",tb1.V_300 as tb1_V_300"
        txtMsg += ",tb1.V_301 as tb1_V_301"
        txtMsg += ",tb1.V_302 as tb1_V_302"
        txtMsg += ",tb1.V_303 as tb1_V_303"
        txtMsg += ",tb1.V_304 as tb1_V_304"
        txtMsg += ",tb1.V_305 as tb1_V_305"
        txtMsg += ",tb1.区分 as tb1_区分"

        '45a
        txtMsg += ",tb1.V_91A as tb1_V_91A"
        txtMsg += ",tb1.V_92A as tb1_V_92A"
        txtMsg += ",tb1.V_93A as tb1_V_93A"
        txtMsg += ",tb1.V_94A as tb1_V_94A"
        txtMsg += ",tb1.V_95A as tb1_V_95A"
        txtMsg += ",tb1.V_96A as tb1_V_96A"
        txtMsg += ",tb1.V_97A as tb1_V_97A"
        txtMsg += ",tb1.V_98A as tb1_V_98A"
        '46a 2018.4.22
        txtMsg += ",tb1.V_56A as tb1_V_56A"
        txtMsg += ",tb1.V_57A as tb1_V_57A"
        txtMsg += ",tb1.V_58A as tb1_V_58A"
        txtMsg += ",tb1.V_59A as tb1_V_59A"
        txtMsg += ",tb1.V_60A as tb1_V_60A"
        txtMsg += ",tb1.V_61A as tb1_V_61A"
        txtMsg += ",tb1.V_62A as tb1_V_62A"
        txtMsg += ",tb1.V_63A as tb1_V_63A"
        txtMsg += ",tb1.V_64A as tb1_V_64A"
        '2020/12/09 変更 交付税補正上乗せ特例１３－１ 地方公共団体又は保険者若しくは一部事務組合等に配分された補助金等
        txtMsg += ",tb1.V_118A as tb1_V_118A"
        txtMsg += ",tb1.V_65A as tb1_V_65A"

        '和暦
        txtMsg += ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        txtMsg += ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        txtMsg += ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        txtMsg += ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        txtMsg += ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        txtMsg += ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"
        txtMsg += ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        txtMsg += ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        txtMsg += ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        txtMsg += ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        txtMsg += ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"

        txtMsg += ", hm1.TNM as hm1_TNM"
        txtMsg += ", hm1.HNM as hm1_HNM"
        txtMsg += ", tm1.TNM as tm1_TNM"
        ' Prints the old insurer code when one is set (greater than 0), otherwise the current one,
        ' zero-padded to three digits, e.g. 7 becomes "007".
        txtMsg += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"

        '元号マスタ関連
        txtMsg += ", gm1.GENGO as gm1_GENGO"
        txtMsg += ", gm1.SDATE as gm1_SDATE"
        txtMsg += ", gm2.GENGO as gm2_GENGO"
        txtMsg += ", gm2.SDATE as gm2_SDATE"
        txtMsg += ", gm3.GENGO as gm3_GENGO"
        txtMsg += ", gm3.SDATE as gm3_SDATE"
        'ヘッダ項目
        txtMsg += ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"

        ' VB's And binds tighter than Or, so the test is (1 to 299) or 0 or 999; those insurers
        ' get three months before the input month, others two, e.g. month 2024-06-01 gives
        ' 2024-03-01 for insurer 100 and 2024-04-01 for insurer 300.
        Dim dateU As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' The Date is turned into text by VB's default Date-to-String conversion.
        txtMsg += ",'" & dateU & "' as stuki"

        'ワークから表示データーの取得

        '別表５のデータが存在する条件であること
        '保険者テーブル,都道府県テーブルは必須条件なし
        '2020/12/09
        txtMsg += " from 別表V as tb1"
        ' Left joins keep every matching 別表V row even when no insurer or prefecture master row
        ' exists; the names then come back empty.
        txtMsg += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        txtMsg += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        '元号マスタ関連
        txtMsg += " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        txtMsg += " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        txtMsg += " left join GENGO as gm3 on gm3.SDATE <= '" & dateU.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & dateU.ToString("yyyyMMdd") & "'"

        ' Rows are limited to one prefecture and one insurer, insurer codes 1 to 887 only, the
        ' given month and fiscal year, and 区分 equal to gikbn1; TUKI and NENDO are compared against
        ' the default string form of the Date fields.
        txtMsg += "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & _
                                "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & _
                                "   and   tb1.HCD between 001 and 887" & _
                                "   and   tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'" & _
                                "   and   tb1.NENDO =  '" & gﾈﾝﾄﾞ & "'" & _
                                "   and   tb1.区分 =  " & gikbn1.ToString           '請求区分

        ' Ordering by insurer code; with both codes fixed above, all returned rows share one
        ' insurer.
        txtMsg += " ORDER BY tb1.hcd "
        txtMsg += ";"

        Sql_Select_Set = txtMsg
    End Function

    ''' <summary>
    ''' Reports an error to the browser as a JavaScript alert showing the caller's name and the
    ''' message on two lines.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim Msg As String

        Msg = "<script language=javascript>"
        ' JavaScriptStringEncode escapes quotes and line breaks so the message cannot close the
        ' alert string early.
        Msg += "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        Msg += "</script>"

        Response.Write(Msg)

    End Sub

End Class
End Namespace
