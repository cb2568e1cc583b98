' Builds a PDF from the rows of 別表集U for one prefecture and insurer, and sends it as the whole
' response. Page_Load reads the selection held in Session("Param") into page fields and calls
' Sql_Select_Set, which turns those fields into one SELECT with era labels and master-table names
' joined in. The first result table feeds the local report 集U印刷02.rdlc in ReportViewer1, and the
' rendered bytes are written out before Response.End stops the request. Other errors reach the
' user through JMsgBox as a script alert.
Imports Microsoft.Reporting.WebForms

Namespace KLTAN13
Public Class 集U印刷02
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
    Private gupdchk() As String = New String(8) {}

    Dim cm As New ClsCommon
    ''' <summary>
    ''' Replaced in Page_Load by the structure held in Session("Param"), so the fields above and the
    ''' query all take their values from the session.
    ''' </summary>
    Dim pm As New ClsCommon.Param_Struct


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Session("Param") Is Nothing Then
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

        ' The key joins the four-digit year of gﾈﾝﾄﾞ, yyyyMM of gﾈﾝｹﾞﾂ, a two-digit prefecture, a
        ' three-digit insurer and a two-digit gdiv. For example, prefecture 5, insurer 12 and gdiv
        ' 1 end the key with 0501201.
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
            ' The Finally block disconnects whether the query, the render or the write succeeds,
            ' fails or is aborted.
            odf.Connect("kokuho")
            ds = odf.ExecuteSql3(sSql, -1)

            ReportViewer1.Reset()
            ReportViewer1.LocalReport.ReportPath = sMapPath + "集U印刷02.rdlc"
            ' This name must match the data set name declared in the .rdlc, or the report cannot
            ' bind its fields. Only the first table of the result is passed.
            rd.Name = "DataSet1"
            rd.Value = ds.Tables(0)
            ReportViewer1.LocalReport.DataSources.Add(rd)

            Dim renderedBytes As Byte()
            renderedBytes = ReportViewer1.LocalReport.Render("PDF")

            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(renderedBytes)
            ' Response.End raises ThreadAbortException to stop the request. The first Catch
            ' absorbs it, so no error alert is appended after the PDF bytes.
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
    ''' Only the TCD and HCD conditions limit the rows. Every other added column is a constant
    ''' string built here and repeated on each row, and the rows are ordered by hcd.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        Dim strSQL As String = ""

        strSQL = "select "
        strSQL = strSQL & " tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.U_21 as tb1_U_21"
        strSQL = strSQL & ",tb1.U_26 as tb1_U_26"
        strSQL = strSQL & ",tb1.U_27 as tb1_U_27"
        strSQL = strSQL & ",tb1.U_28 as tb1_U_28"
        strSQL = strSQL & ",tb1.U_29 as tb1_U_29"
        strSQL = strSQL & ",tb1.U_30 as tb1_U_30"
        strSQL = strSQL & ",tb1.U_31 as tb1_U_31"
        strSQL = strSQL & ",tb1.U_32 as tb1_U_32"
        strSQL = strSQL & ",tb1.U_33 as tb1_U_33"
        strSQL = strSQL & ",tb1.U_34 as tb1_U_34"
        strSQL = strSQL & ",tb1.U_35 as tb1_U_35"
        strSQL = strSQL & ",tb1.U_36 as tb1_U_36"
        strSQL = strSQL & ",tb1.U_37 as tb1_U_37"
        strSQL = strSQL & ",tb1.U_38 as tb1_U_38"
        strSQL = strSQL & ",tb1.U_39 as tb1_U_39"
        strSQL = strSQL & ",tb1.U_40 as tb1_U_40"
        strSQL = strSQL & ",tb1.U_41 as tb1_U_41"
        strSQL = strSQL & ",tb1.U_42 as tb1_U_42"
        strSQL = strSQL & ",tb1.U_43 as tb1_U_43"
        strSQL = strSQL & ",tb1.U_48 as tb1_U_48"
        strSQL = strSQL & ",tb1.U_49 as tb1_U_49"
        strSQL = strSQL & ",tb1.U_50 as tb1_U_50"
        strSQL = strSQL & ",tb1.U_51 as tb1_U_51"
        strSQL = strSQL & ",tb1.U_55 as tb1_U_55"
        strSQL = strSQL & ",tb1.U_56 as tb1_U_56"
        strSQL = strSQL & ",tb1.U_60 as tb1_U_60"
        strSQL = strSQL & ",tb1.U_61 as tb1_U_61"
        strSQL = strSQL & ",tb1.U_66 as tb1_U_66"
        strSQL = strSQL & ",tb1.U_75 as tb1_U_75"
        strSQL = strSQL & ",tb1.U_91 as tb1_U_91"
        strSQL = strSQL & ",tb1.U_44 as tb1_U_44"
        strSQL = strSQL & ",tb1.U_45 as tb1_U_45"
        strSQL = strSQL & ",tb1.U_46 as tb1_U_46"
        strSQL = strSQL & ",tb1.U_47 as tb1_U_47"
        strSQL = strSQL & ",tb1.U_1 as tb1_U_1"
        strSQL = strSQL & ",tb1.U_2 as tb1_U_2"
        strSQL = strSQL & ",tb1.U_3 as tb1_U_3"
        strSQL = strSQL & ",tb1.U_4 as tb1_U_4"
        strSQL = strSQL & ",tb1.U_5 as tb1_U_5"
        strSQL = strSQL & ",tb1.U_92 as tb1_U_92"
        strSQL = strSQL & ",tb1.U_93 as tb1_U_93"
        strSQL = strSQL & ",tb1.U_94 as tb1_U_94"
        strSQL = strSQL & ",tb1.U_95 as tb1_U_95"
        strSQL = strSQL & ",tb1.U_71 as tb1_U_71"
        strSQL = strSQL & ",tb1.U_72 as tb1_U_72"
        strSQL = strSQL & ",tb1.U_73 as tb1_U_73"
        strSQL = strSQL & ",tb1.U_74 as tb1_U_74"
        strSQL = strSQL & ",tb1.U_81 as tb1_U_81"
        strSQL = strSQL & ",tb1.U_82 as tb1_U_82"
        strSQL = strSQL & ",tb1.U_83 as tb1_U_83"
        strSQL = strSQL & ",tb1.U_84 as tb1_U_84"
        strSQL = strSQL & ",tb1.U_85 as tb1_U_85"
        strSQL = strSQL & ",tb1.U_96 as tb1_U_96"
        strSQL = strSQL & ",tb1.U_111 as tb1_U_111"


        strSQL = strSQL & ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"

        ' Doubling each single quote keeps g種別 inside one SQL string literal.
        strSQL = strSQL & ",'" & Replace(g種別, "'", "''") & "' as 種別"

        ' The label is the era year from cm.GetWarekiR with its spaces removed, then 年, then the
        ' month without a leading zero. For example, month 4 gives 4月.
        strSQL = strSQL & ",'" & cm.GetWarekiR(g年月1).Replace(" ", "") & "年" & g年月1.ToString("M月") & "' as 年月1"
        strSQL = strSQL & ",'" & cm.GetWarekiR(g年月2).Replace(" ", "") & "年" & g年月2.ToString("M月") & "' as 年月2"

        strSQL = strSQL & ", hm1.TNM as hm1_TNM"
        strSQL = strSQL & ", hm1.HNM as hm1_HNM"
        strSQL = strSQL & ", tm1.TNM as tm1_TNM"
        ' The insurer's old code is used when it is positive, otherwise the current one. FM000
        ' pads to three digits without to_char's leading blank, so 7 becomes 007.
        strSQL = strSQL & ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        strSQL = strSQL & ", gm1.GENGO as gm1_GENGO"
        strSQL = strSQL & ", gm1.SDATE as gm1_SDATE"
        strSQL = strSQL & ", gm2.GENGO as gm2_GENGO"
        strSQL = strSQL & ", gm2.SDATE as gm2_SDATE"
        strSQL = strSQL & ", gm3.GENGO as gm3_GENGO"
        strSQL = strSQL & ", gm3.SDATE as gm3_SDATE"

        'データの年月を求める
        Dim work_date As Date
        ' VB's And binds tighter than Or, so the test reads (1 to 299) or 0 or 999. An insurer of
        ' 150 gets three months before gﾈﾝｹﾞﾂ, while 300 gets two months before. IIf evaluates
        ' both DateAdd calls and returns Object, which is converted back to Date.
        work_date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))

        strSQL = strSQL & ",'" & work_date & "' as stuki"

        strSQL = strSQL & " from 別表集U as tb1"

        strSQL = strSQL & " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        strSQL = strSQL & " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        ' Each GENGO join picks the row whose SDATE to EDATE range contains the date. The date is
        ' written as eight-digit yyyyMMdd text, which sorts the same way as the date itself. If no
        ' range matches, the gm1 columns are null.
        strSQL = strSQL & " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        strSQL = strSQL & " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        strSQL = strSQL & " left join GENGO as gm3 on gm3.SDATE <= '" & work_date.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & work_date.ToString("yyyyMMdd") & "'"

        strSQL = strSQL & "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString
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
        ' JavaScriptStringEncode escapes quotes, backslashes and line breaks, so each message
        ' stays inside the alert string. The "\n" between them is two literal characters in VB,
        ' and JavaScript reads them as a line break.
        sScript += "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        sScript += "<" & "/script>"

        Response.Write(sScript)
    End Sub

End Class
End Namespace
