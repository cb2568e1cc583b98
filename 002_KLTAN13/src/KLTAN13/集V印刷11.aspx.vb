' Builds a PDF from the rows of 別表集V for one prefecture, insurer and 区分, and returns it as the
' entire response. Page_Load copies the selection stored in Session("Param") into page fields and
' gets the query text from Sql_Select_Set. That SELECT adds era-formatted month labels, including
' the months just before g年月1 and g年月2, a 区分 name, and joined master and GENGO columns.
' ReportViewer1 renders 集V印刷11.rdlc over the first result table. The bytes are written out, and
' Response.End ends the request, while any other exception becomes a script alert from JMsgBox.
Imports Microsoft.Reporting.WebForms

Namespace KLTAN13
Public Class 集V印刷11
    Inherits System.Web.UI.Page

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
    Private g年月1 As Date
    Private g年月2 As Date

    Private g種別 As String

    Private gchkkey As String
    ''' <summary>
    ''' New String(8) {} holds nine slots, indices 0 through 8, because a VB array size gives the
    ''' upper index.
    ''' </summary>
    Private gupdchk() As String = New String(8) {}

    Dim cm As New ClsCommon
    Dim pm As New ClsCommon.Param_Struct


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Session("Param") Is Nothing Then
            ' With no Param in the session there are no selection values, so the browser is sent
            ' to login with a timeout flag.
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
        g年月1 = pm.g年月1
        g年月2 = pm.g年月2
        g種別 = pm.g種別

        ' The key is year, year-month, then zero-padded prefecture (2 digits), insurer (3) and
        ' gdiv (2). For example, insurer 5 is written as 005.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")


        '呼び元によるデータセット
        Dim sMapPath As String
        Dim sSql As String
        sMapPath = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath + "/")

        Dim odf As New OdbcDbIf          'DataBase接続クラス
        Dim ds As New DataSet("DataSet1") 'データセットの取得
        Dim rd As New ReportDataSource

        sSql = Sql_Select_Set()

        Try
            odf.Connect("kokuho")
            ds = odf.ExecuteSql3(sSql, -1)

            ReportViewer1.Reset()
            ReportViewer1.LocalReport.ReportPath = sMapPath + "集V印刷11.rdlc"
            rd.Name = "DataSet1"
            rd.Value = ds.Tables(0)
            ReportViewer1.LocalReport.DataSources.Add(rd)

            Dim renderedBytes As Byte()
            renderedBytes = ReportViewer1.LocalReport.Render("PDF")

            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(renderedBytes)
            ' The ThreadAbortException raised here is caught and ignored below, and the Finally
            ' block still closes the connection.
            Response.End()

            ds.Dispose()
            rd = Nothing

        Catch ex As System.Threading.ThreadAbortException
            'Response.End による中断は無視する

        Catch ex As Exception
            JMsgBox("Page_Load", ex.Message)
            Exit Try
        Finally
            odf.Disconnect()
        End Try

    End Sub

    ''' <summary>
    ''' The SELECT holds the 別表集V columns, constant label strings, and master-table and era columns.
    ''' It is limited to rows whose TCD, HCD and 区分 equal the page's prefecture, insurer and gikbn1.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        Dim strSQL As String = ""

        strSQL = "select "
        ' Each tb1_ alias becomes a column name in the result table, and that column name is the
        ' field the report binds to.
        strSQL = strSQL & " tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.V_1 as tb1_V_1"
        strSQL = strSQL & ",tb1.V_3 as tb1_V_3"
        strSQL = strSQL & ",tb1.V_4 as tb1_V_4"
        strSQL = strSQL & ",tb1.V_5 as tb1_V_5"
        strSQL = strSQL & ",tb1.V_111 as tb1_V_111"
        strSQL = strSQL & ",tb1.V_6 as tb1_V_6"
        strSQL = strSQL & ",tb1.V_12 as tb1_V_12"
        strSQL = strSQL & ",tb1.V_14 as tb1_V_14"
        strSQL = strSQL & ",tb1.V_15 as tb1_V_15"
        strSQL = strSQL & ",tb1.V_16 as tb1_V_16"
        strSQL = strSQL & ",tb1.V_113 as tb1_V_113"
        strSQL = strSQL & ",tb1.V_17 as tb1_V_17"
        strSQL = strSQL & ",tb1.V_23 as tb1_V_23"
        strSQL = strSQL & ",tb1.V_25 as tb1_V_25"
        strSQL = strSQL & ",tb1.V_26 as tb1_V_26"
        strSQL = strSQL & ",tb1.V_27 as tb1_V_27"
        strSQL = strSQL & ",tb1.V_115 as tb1_V_115"
        strSQL = strSQL & ",tb1.V_28 as tb1_V_28"
        strSQL = strSQL & ",tb1.V_34 as tb1_V_34"
        strSQL = strSQL & ",tb1.V_36 as tb1_V_36"
        strSQL = strSQL & ",tb1.V_37 as tb1_V_37"
        strSQL = strSQL & ",tb1.V_38 as tb1_V_38"
        strSQL = strSQL & ",tb1.V_117 as tb1_V_117"
        strSQL = strSQL & ",tb1.V_39 as tb1_V_39"
        strSQL = strSQL & ",tb1.V_45 as tb1_V_45"
        strSQL = strSQL & ",tb1.V_47 as tb1_V_47"
        strSQL = strSQL & ",tb1.V_48 as tb1_V_48"
        strSQL = strSQL & ",tb1.V_49 as tb1_V_49"
        strSQL = strSQL & ",tb1.V_119 as tb1_V_119"
        strSQL = strSQL & ",tb1.V_50 as tb1_V_50"
        strSQL = strSQL & ",tb1.V_56 as tb1_V_56"
        strSQL = strSQL & ",tb1.V_58 as tb1_V_58"
        strSQL = strSQL & ",tb1.V_59 as tb1_V_59"
        strSQL = strSQL & ",tb1.V_60 as tb1_V_60"
        strSQL = strSQL & ",tb1.V_121 as tb1_V_121"
        strSQL = strSQL & ",tb1.V_61 as tb1_V_61"
        strSQL = strSQL & ",tb1.V_67 as tb1_V_67"
        strSQL = strSQL & ",tb1.V_69 as tb1_V_69"
        strSQL = strSQL & ",tb1.V_70 as tb1_V_70"
        strSQL = strSQL & ",tb1.V_71 as tb1_V_71"
        strSQL = strSQL & ",tb1.V_123 as tb1_V_123"
        strSQL = strSQL & ",tb1.V_72 as tb1_V_72"
        strSQL = strSQL & ",tb1.V_51A as tb1_V_51A"
        strSQL = strSQL & ",tb1.V_52A as tb1_V_52A"
        strSQL = strSQL & ",tb1.V_53A as tb1_V_53A"
        strSQL = strSQL & ",tb1.V_54A as tb1_V_54A"
        strSQL = strSQL & ",tb1.V_55A as tb1_V_55A"
        strSQL = strSQL & ",tb1.V_89 as tb1_V_89"
        strSQL = strSQL & ",tb1.V_91 as tb1_V_91"
        strSQL = strSQL & ",tb1.V_92 as tb1_V_92"
        strSQL = strSQL & ",tb1.V_93 as tb1_V_93"
        strSQL = strSQL & ",tb1.V_127 as tb1_V_127"
        strSQL = strSQL & ",tb1.V_94 as tb1_V_94"
        strSQL = strSQL & ",tb1.V_300 as tb1_V_300"
        strSQL = strSQL & ",tb1.V_301 as tb1_V_301"
        strSQL = strSQL & ",tb1.V_302 as tb1_V_302"
        strSQL = strSQL & ",tb1.V_303 as tb1_V_303"
        strSQL = strSQL & ",tb1.V_304 as tb1_V_304"
        strSQL = strSQL & ",tb1.V_305 as tb1_V_305"
        strSQL = strSQL & ",tb1.区分 as tb1_区分"
        strSQL = strSQL & ",tb1.V_91A as tb1_V_91A"
        strSQL = strSQL & ",tb1.V_92A as tb1_V_92A"
        strSQL = strSQL & ",tb1.V_93A as tb1_V_93A"
        strSQL = strSQL & ",tb1.V_94A as tb1_V_94A"
        strSQL = strSQL & ",tb1.V_95A as tb1_V_95A"
        strSQL = strSQL & ",tb1.V_96A as tb1_V_96A"
        strSQL = strSQL & ",tb1.V_97A as tb1_V_97A"
        strSQL = strSQL & ",tb1.V_98A as tb1_V_98A"
        strSQL = strSQL & ",tb1.V_56A as tb1_V_56A"
        strSQL = strSQL & ",tb1.V_57A as tb1_V_57A"
        strSQL = strSQL & ",tb1.V_58A as tb1_V_58A"
        strSQL = strSQL & ",tb1.V_59A as tb1_V_59A"
        strSQL = strSQL & ",tb1.V_60A as tb1_V_60A"


        strSQL = strSQL & ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"

        ' Single quotes are doubled so g種別 cannot end the literal early.
        strSQL = strSQL & ",'" & Replace(g種別, "'", "''") & "' as 種別"

        ' Era year text, with spaces stripped, plus 年 and the month without zero padding, such as
        ' 11月.
        strSQL = strSQL & ",'" & cm.GetWarekiR(g年月1).Replace(" ", "") & "年" & g年月1.ToString("M月") & "' as 年月1"
        strSQL = strSQL & ",'" & cm.GetWarekiR(g年月2).Replace(" ", "") & "年" & g年月2.ToString("M月") & "' as 年月2"

        Dim year_date11 As Date
        Dim year_date21 As Date

        ' DateAdd with "M" steps back one calendar month, so a g年月1 in January gives December of
        ' the previous year. That earlier month is labelled below as 年月11, and g年月2's earlier
        ' month as 年月21.
        year_date11 = DateAdd("M", -1, g年月1)
        year_date21 = DateAdd("M", -1, g年月2)

        strSQL = strSQL & ",'" & cm.GetWarekiR(year_date11).Replace(" ", "") & "年" & year_date11.ToString("M月") & "' as 年月11"
        strSQL = strSQL & ",'" & cm.GetWarekiR(year_date21).Replace(" ", "") & "年" & year_date21.ToString("M月") & "' as 年月21"

        strSQL = strSQL & ", hm1.TNM as hm1_TNM"
        strSQL = strSQL & ", hm1.HNM as hm1_HNM"
        strSQL = strSQL & ", tm1.TNM as tm1_TNM"
        ' The old insurer code wins when it is above zero. Either code is padded to three digits,
        ' for example 42 becomes 042.
        strSQL = strSQL & ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        strSQL = strSQL & ", gm1.GENGO as gm1_GENGO"
        strSQL = strSQL & ", gm1.SDATE as gm1_SDATE"
        strSQL = strSQL & ", gm2.GENGO as gm2_GENGO"
        strSQL = strSQL & ", gm2.SDATE as gm2_SDATE"
        strSQL = strSQL & ", gm3.GENGO as gm3_GENGO"
        strSQL = strSQL & ", gm3.SDATE as gm3_SDATE"

        ' The 区分 name from cm.区分名表示2 for gikbn1 at gﾈﾝｹﾞﾂ is placed as a constant column. It is
        ' the same value that filters tb1.区分 below.
        strSQL = strSQL & ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"

        'データの年月を求める
        Dim work_date As Date
        ' Because And precedes Or, insurers 1 to 299, 0 and 999 get the month three back from
        ' gﾈﾝｹﾞﾂ, and all others get two back. IIf computes both dates before choosing one.
        work_date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))

        ' This date is written in the current culture's default Date format, not the yyyyMMdd form
        ' used for the GENGO joins.
        strSQL = strSQL & ",'" & work_date & "' as stuki"

        strSQL = strSQL & " from 別表集V as tb1"

        strSQL = strSQL & " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        strSQL = strSQL & " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        ' gm1, gm2 and gm3 find the era row covering gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ and work_date by comparing
        ' eight-digit text, which orders the same as the dates. A date with no covering row leaves
        ' that alias's columns null.
        strSQL = strSQL & " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        strSQL = strSQL & " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        strSQL = strSQL & " left join GENGO as gm3 on gm3.SDATE <= '" & work_date.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & work_date.ToString("yyyyMMdd") & "'"

        ' All three filter values are Integers, so they are written as bare digits without quotes.
        strSQL = strSQL & "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.区分 =  " & gikbn1.ToString

        strSQL = strSQL & " ORDER BY tb1.hcd "
        strSQL = strSQL & ";"

        Return strSQL

    End Function
    ''' <summary>メッセージボックス表示</summary>
    ''' <param name="pMsg1">処理名</param>
    ''' <param name="pMsg2">メッセージ</param>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim sScript As String
        sScript = "<script language=javascript>"
        ' Both messages are encoded for a JavaScript string. The VB text "\n" passes through
        ' unchanged, and the browser shows it as a line break between the process name and the
        ' message.
        sScript += "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        sScript += "<" & "/script>"

        Response.Write(sScript)
    End Sub

End Class
End Namespace
