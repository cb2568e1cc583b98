' Builds a PDF from the 別表U rows matching one gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ and gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, and sends
' it as the whole page response. Page_Load copies the selection from the Param_Struct in
' Session("Param") into page fields. It then gets the query text from Sql_Select_Set, runs it
' through OdbcDbIf and binds the first result table to the local report 別U印刷02.rdlc.
' Sql_Select_Set reads those page fields, so they must be filled before it is called. Failures
' other than the abort raised by ending the response reach the browser as an alert written by
' JMsgBox.
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Text
Imports System.Web.UI.WebControls
Imports System.Data
Imports System.Data.OleDb
Imports Microsoft.VisualBasic
Imports Microsoft.Reporting.WebForms

Namespace KLTAN13
Public Class 別U印刷02
    Inherits System.Web.UI.Page

    '共通クラス
    Dim cm As ClsCommon = New ClsCommon
    ''' <summary>
    ''' Filled from Session("Param") on each load; when that value is missing, the redirect below
    ''' ends the request before any field is read from it.
    ''' </summary>
    Dim pm As ClsCommon.Param_Struct = Nothing

    'パラメータ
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

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Without a session selection the user goes to the login page in timeout mode; Redirect
        ' with only a URL ends the response, so nothing below runs in that case.
        If IsNothing(Session("Param")) Then

            Response.Redirect("../KLKYO/login.aspx?mode=timeout")

        Else

            pm = Session("Param")

        End If

        ' These copies are what Sql_Select_Set reads, so the query reflects the selection stored
        ' in session for this request.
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
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & _
                  gﾈﾝｹﾞﾂ.ToString("yyyyMM") & _
                  gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & _
                  gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & _
                  gdiv.ToString("d2")

        '帳票の定義
        Dim ShopDir As String = HttpContext.Current.Server.MapPath(Request.ApplicationPath & "/")

        'データベースクラスの宣言
        Dim dbIf As OdbcDbIf = New OdbcDbIf
        Dim ds As DataSet = New DataSet("DataSet1")
        Dim srds As ReportDataSource = New ReportDataSource
        Dim strSql As String

        strSql = Sql_Select_Set()

        Try

            'データベース接続
            dbIf.Connect("kokuho")

            'データ取得
            ds = dbIf.ExecuteSql3(strSql, -1)

            ' Reset drops any earlier report definition and data sources, so only the path and the
            ' single source set next are used.
            ReportViewer1.Reset()

            ReportViewer1.LocalReport.ReportPath = ShopDir & "別U印刷02.rdlc"

            srds.Name = "DataSet1"              '定義してあるデータ名を指定
            ' Only the first result table is bound; its column names are the aliases chosen in
            ' Sql_Select_Set, so renaming an alias changes the field name the report receives.
            srds.Value = ds.Tables(0)
            ReportViewer1.LocalReport.DataSources.Add(srds)

            '帳票の出力
            Dim contentBytes As Byte()

            Dim mimeType As String = Nothing
            Dim encoding As String = Nothing
            Dim extension As String = Nothing
            Dim warnings() As Warning = Nothing
            Dim streams() As String = Nothing

            ' Renders every page as PDF bytes with no device settings; the ByRef arguments receive
            ' the output's mime type, encoding, extension, stream names and warnings.
            contentBytes = ReportViewer1.LocalReport.Render("PDF", Nothing, mimeType, encoding, extension, streams, warnings)

            Response.ContentType = "Application/pdf"

            Response.BinaryWrite(contentBytes)
            ' Response.End stops the request by raising ThreadAbortException; the empty Catch
            ' below keeps that normal end from being reported as an error, and the Finally still
            ' disconnects.
            Response.End()

            ds.Dispose()                             'リソースの開放
            srds = Nothing
        Catch ex As Threading.ThreadAbortException

        Catch ex As Exception
            ' Connection, query and render failures are reported as an alert script written into
            ' the response instead of a PDF.
            JMsgBox("Page_Load", ex.Message)
        Finally
            'データベース切断
            dbIf.Disconnect()
        End Try

    End Sub

    ''' <summary>
    ''' Returns the SELECT text with the selection values written in as literals; Wareki is
    ''' cm.GetWareki of gﾈﾝﾄﾞ with spaces removed, repeated as a constant on every row.
    ''' </summary>
    Private Function Sql_Select_Set() As String

        'DataSet SQL文生成

        Dim sSql As String = ""
        sSql = "select "
        sSql = sSql & " tb1.TUKI as tb1_TUKI"

        sSql = sSql & ",tb1.U_21 as tb1_U_21"
        sSql = sSql & ",tb1.U_26 as tb1_U_26"
        sSql = sSql & ",tb1.U_27 as tb1_U_27"
        sSql = sSql & ",tb1.U_28 as tb1_U_28"
        sSql = sSql & ",tb1.U_29 as tb1_U_29"
        sSql = sSql & ",tb1.U_30 as tb1_U_30"
        sSql = sSql & ",tb1.U_31 as tb1_U_31"
        sSql = sSql & ",tb1.U_32 as tb1_U_32"
        sSql = sSql & ",tb1.U_33 as tb1_U_33"
        sSql = sSql & ",tb1.U_34 as tb1_U_34"
        sSql = sSql & ",tb1.U_35 as tb1_U_35"
        sSql = sSql & ",tb1.U_36 as tb1_U_36"
        sSql = sSql & ",tb1.U_37 as tb1_U_37"
        sSql = sSql & ",tb1.U_38 as tb1_U_38"
        sSql = sSql & ",tb1.U_39 as tb1_U_39"
        sSql = sSql & ",tb1.U_40 as tb1_U_40"
        sSql = sSql & ",tb1.U_41 as tb1_U_41"
        sSql = sSql & ",tb1.U_42 as tb1_U_42"
        sSql = sSql & ",tb1.U_43 as tb1_U_43"
        sSql = sSql & ",tb1.U_48 as tb1_U_48"
        sSql = sSql & ",tb1.U_49 as tb1_U_49"
        sSql = sSql & ",tb1.U_50 as tb1_U_50"
        sSql = sSql & ",tb1.U_51 as tb1_U_51"
        sSql = sSql & ",tb1.U_55 as tb1_U_55"
        sSql = sSql & ",tb1.U_56 as tb1_U_56"
        sSql = sSql & ",tb1.U_60 as tb1_U_60"
        sSql = sSql & ",tb1.U_61 as tb1_U_61"
        sSql = sSql & ",tb1.U_66 as tb1_U_66"
        sSql = sSql & ",tb1.U_75 as tb1_U_75"
        sSql = sSql & ",tb1.U_91 as tb1_U_91"
        sSql = sSql & ",tb1.U_900 as tb1_U_900"
        sSql = sSql & ",tb1.U_901 as tb1_U_901"
        sSql = sSql & ",tb1.U_902 as tb1_U_902"
        sSql = sSql & ",tb1.U_903 as tb1_U_903"

        sSql = sSql & ",tb1.NENDO as tb1_NENDO"
        sSql = sSql & ",tb1.TUKI as tb1_TUKI"
        sSql = sSql & ",tb1.TCD as tb1_TCD"
        sSql = sSql & ",tb1.HCD as tb1_HCD"
        sSql = sSql & ",tb1.U_44 as tb1_U_44"
        sSql = sSql & ",tb1.U_45 as tb1_U_45"
        sSql = sSql & ",tb1.U_46 as tb1_U_46"
        sSql = sSql & ",tb1.U_47 as tb1_U_47"

        sSql = sSql & ",tb1.U_1 as tb1_U_1"
        sSql = sSql & ",tb1.U_2 as tb1_U_2"
        sSql = sSql & ",tb1.U_3 as tb1_U_3"
        sSql = sSql & ",tb1.U_4 as tb1_U_4"
        sSql = sSql & ",tb1.U_5 as tb1_U_5"
        sSql = sSql & ",tb1.U_92 as tb1_U_92"
        sSql = sSql & ",tb1.U_93 as tb1_U_93"
        sSql = sSql & ",tb1.U_94 as tb1_U_94"
        sSql = sSql & ",tb1.U_95 as tb1_U_95"
        sSql = sSql & ",tb1.U_71 as tb1_U_71"
        sSql = sSql & ",tb1.U_72 as tb1_U_72"
        sSql = sSql & ",tb1.U_73 as tb1_U_73"
        sSql = sSql & ",tb1.U_74 as tb1_U_74"


        sSql = sSql & ",tb1.U_81 as tb1_U_81"
        sSql = sSql & ",tb1.U_82 as tb1_U_82"
        sSql = sSql & ",tb1.U_83 as tb1_U_83"
        sSql = sSql & ",tb1.U_84 as tb1_U_84"
        sSql = sSql & ",tb1.U_85 as tb1_U_85"
        sSql = sSql & ",tb1.U_96 as tb1_U_96"
        sSql = sSql & ",tb1.U_111 as tb1_U_111"

        '和暦
        sSql = sSql & ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        sSql = sSql & ", hm1.TNM as hm1_TNM"
        sSql = sSql & ", hm1.HNM as hm1_HNM"
        sSql = sSql & ", tm1.TNM as tm1_TNM"

        ' Shows oldhcd when it is above zero, else hcd, as three digits: oldhcd 12 gives '012',
        ' oldhcd 0 with hcd 7 gives '007'; a NULL oldhcd fails the test and also falls back to
        ' hcd.
        sSql = sSql & ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"

        sSql = sSql & ", gm1.GENGO as gm1_GENGO"
        sSql = sSql & ", gm1.SDATE as gm1_SDATE"
        sSql = sSql & ", gm2.GENGO as gm2_GENGO"
        sSql = sSql & ", gm2.SDATE as gm2_SDATE"
        sSql = sSql & ", gm3.GENGO as gm3_GENGO"
        sSql = sSql & ", gm3.SDATE as gm3_SDATE"

        '2ヶ月遅れ処理
        Dim stuki As Date
        ' And binds tighter than Or, so gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ 1 to 299, 0 or 999 takes three months off
        ' gﾈﾝｹﾞﾂ and any other value two: with gﾈﾝｹﾞﾂ in May, 5 gives February and 300 gives
        ' March.
        stuki = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, _
        DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' Concatenating the Date uses the current culture's default date text, not the yyyyMMdd
        ' form the GENGO joins use.
        sSql = sSql & ",'" & stuki & "' as stuki"

        sSql = sSql & " from 別表U as tb1"

        sSql = sSql & " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        sSql = sSql & " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        ' The GENGO joins compare yyyyMMdd text, which sorts like the dates because the width is
        ' fixed; they do not refer to tb1, so an uncovered date gives NULL columns and a date
        ' covered by several rows repeats each result row per match.
        sSql = sSql & " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") _
        & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        sSql = sSql & " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") _
        & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        sSql = sSql & " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") _
        & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"

        ' Restricts to one TUKI, TCD and HCD, with TUKI compared against gﾈﾝｹﾞﾂ as current-culture
        ' text; the HCD range also applies, so a gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ of 0, 999 or anything outside 1 to
        ' 887 returns no rows.
        sSql = sSql & "  where tb1.TUKI = " & " " & "'" & gﾈﾝｹﾞﾂ & "'" & "  " & " and  " & " tb1.TCD = " & " " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "  " & " and  " & " tb1.HCD = " & " " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " " & " and  " & " tb1.HCD between 001 and 887"

        sSql = sSql & " ORDER BY tb1.hcd "
        sSql = sSql & ";"

        Sql_Select_Set = sSql

    End Function
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)

        Dim strSc As String = "<script language=javascript>"
        ' JavaScriptStringEncode escapes quotes and backslashes so a message cannot close the
        ' string literal early; the \n is two plain characters in VB and becomes a line break
        ' inside the JavaScript string.
        strSc = strSc & "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        strSc = strSc & "</" & "script>"
        Response.Write(strSc)

    End Sub

End Class
End Namespace
