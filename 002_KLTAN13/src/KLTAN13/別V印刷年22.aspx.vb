' Builds one SQL query from the session's selection values, renders its result through a local
' report and sends the output to the browser as a PDF. Page_Load copies the session Param_Struct
' into page fields. It then calls Sql_Select_Set, which reads those fields, so the copy must
' happen first. The first result table is bound to ReportViewer1 as DataSet1 and rendered. Errors
' are shown as a browser alert by JMsgBox.
Imports KLTAN13.OdbcDataAccess
Imports KLTAN13.ExcelAccess
Imports System.Data.Odbc
Imports Microsoft.Reporting.WebForms

Namespace KLTAN13
Public Class 別V印刷年22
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
    ''' <summary>
    ''' Set in Page_Load to the 4-digit year of gﾈﾝﾄﾞ, the yyyyMM of gﾈﾝｹﾞﾂ, the prefecture number
    ''' padded to 2, the insurer number padded to 3 and gdiv padded to 2. For example 2022, 2023-03,
    ''' 13, 5 and 1 give "20222023031300501".
    ''' </summary>
    Dim gchkkey As String
    Dim gupdchk(8) As String
    ''' <summary>
    ''' Supplies the GetWareki, GetWarekiR and 区分名表示2 strings that Sql_Select_Set embeds as literal
    ''' columns.
    ''' </summary>
    Dim cm As New ClsCommon
    Dim pm As ClsCommon.Param_Struct = New ClsCommon.Param_Struct

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        '呼び元から値が無い時はタイムアウト

        If Session("Param") Is Nothing Then
            ' Redirect ends the response here, so nothing below runs when the session holds no
            ' Param_Struct.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            'セッションの時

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


        '      tb1.TCD and  tb1.HCD and   tb1.NENDO and   tb1.区分 == key
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        ' The physical application root, where the .rdlc report definition is looked up.
        Dim impPath As String = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath + "/")

        Dim db_handle As New OdbcDbIf

        Dim myDs As New System.Data.DataSet("DataSet1")
        Dim myReportDs As New ReportDataSource()

        ' The SQL text is built before connecting, from the fields copied above.
        Dim strSQL As String = Sql_Select_Set()

        Try
            db_handle.Connect("kokuho")
            myDs = db_handle.ExecuteSql3(strSQL, -1)
            ' Reset drops any earlier report path and data sources, so the single source added
            ' below is the only one.
            ReportViewer1.Reset()
            ReportViewer1.LocalReport.ReportPath = impPath & "別V印刷年22.rdlc"
            ' This name must match the dataset name declared in the .rdlc, or the report finds no
            ' data.
            myReportDs.Name = "DataSet1"
            myReportDs.Value = myDs.Tables(0)
            ReportViewer1.LocalReport.DataSources.Add(myReportDs)

            ' With null device info and out parameters, the whole document is returned as one byte
            ' array.
            Dim bytes() As Byte = ReportViewer1.LocalReport.Render(
                "PDF", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(bytes)
            ' Response.End throws ThreadAbortException. The two lines after it are not reached,
            ' the first Catch swallows the exception, and the Finally still disconnects.
            Response.End()

            myDs.Dispose()
            myReportDs = Nothing


        Catch ex As System.Threading.ThreadAbortException
            'Response.End()で発生するエラーは無視
        Catch ex As Exception

            JMsgBox("Page_Load", ex.Message)
            Exit Sub

        Finally
            ' Runs on success as well, because Finally executes after the ThreadAbortException
            ' raised by Response.End.
            db_handle.Disconnect()
        End Try

    End Sub

    ''' <summary>
    ''' Every filter value is concatenated into the text as a literal rather than passed as a
    ''' parameter, so the result depends on the current page field values.
    ''' </summary>
    Private Function Sql_Select_Set() As String

        Dim WS_SQL As String = ""

        WS_SQL = "select "
        WS_SQL += " tb1.TUKI as tb1_TUKI"
        WS_SQL += ",tb1.TCD as tb1_TCD"
        WS_SQL += ",tb1.HCD as tb1_HCD"
        WS_SQL += ",tb1.V_901 as tb1_V_901"
        WS_SQL += ",tb1.V_902 as tb1_V_902"
        WS_SQL += ",tb1.V_903 as tb1_V_903"
        WS_SQL += ",tb1.V_1 as tb1_V_1"
        WS_SQL += ",tb1.V_3 as tb1_V_3"
        WS_SQL += ",tb1.V_4 as tb1_V_4"
        WS_SQL += ",tb1.V_5 as tb1_V_5"
        WS_SQL += ",tb1.V_6 as tb1_V_6"
        WS_SQL += ",tb1.V_12 as tb1_V_12"
        WS_SQL += ",tb1.V_14 as tb1_V_14"
        WS_SQL += ",tb1.V_15 as tb1_V_15"
        WS_SQL += ",tb1.V_16 as tb1_V_16"
        WS_SQL += ",tb1.V_17 as tb1_V_17"
        WS_SQL += ",tb1.V_23 as tb1_V_23"
        WS_SQL += ",tb1.V_25 as tb1_V_25"
        WS_SQL += ",tb1.V_26 as tb1_V_26"
        WS_SQL += ",tb1.V_27 as tb1_V_27"
        WS_SQL += ",tb1.V_28 as tb1_V_28"
        WS_SQL += ",tb1.V_34 as tb1_V_34"
        WS_SQL += ",tb1.V_36 as tb1_V_36"
        WS_SQL += ",tb1.V_37 as tb1_V_37"
        WS_SQL += ",tb1.V_38 as tb1_V_38"
        WS_SQL += ",tb1.V_39 as tb1_V_39"
        WS_SQL += ",tb1.V_45 as tb1_V_45"
        WS_SQL += ",tb1.V_47 as tb1_V_47"
        WS_SQL += ",tb1.V_48 as tb1_V_48"
        WS_SQL += ",tb1.V_49 as tb1_V_49"
        WS_SQL += ",tb1.V_50 as tb1_V_50"
        WS_SQL += ",tb1.V_56 as tb1_V_56"
        WS_SQL += ",tb1.V_58 as tb1_V_58"
        WS_SQL += ",tb1.V_59 as tb1_V_59"
        WS_SQL += ",tb1.V_60 as tb1_V_60"
        WS_SQL += ",tb1.V_61 as tb1_V_61"
        WS_SQL += ",tb1.V_67 as tb1_V_67"
        WS_SQL += ",tb1.V_69 as tb1_V_69"
        WS_SQL += ",tb1.V_70 as tb1_V_70"
        WS_SQL += ",tb1.V_71 as tb1_V_71"
        WS_SQL += ",tb1.V_72 as tb1_V_72"
        WS_SQL += ",tb1.V_51A as tb1_V_51A"
        WS_SQL += ",tb1.V_52A as tb1_V_52A"
        WS_SQL += ",tb1.V_53A as tb1_V_53A"
        WS_SQL += ",tb1.V_54A as tb1_V_54A"
        WS_SQL += ",tb1.V_55A as tb1_V_55A"
        WS_SQL += ",tb1.V_89 as tb1_V_89"
        WS_SQL += ",tb1.V_91 as tb1_V_91"
        WS_SQL += ",tb1.V_92 as tb1_V_92"
        WS_SQL += ",tb1.V_93 as tb1_V_93"
        WS_SQL += ",tb1.V_94 as tb1_V_94"
        WS_SQL += ",tb1.V_300 as tb1_V_300"
        WS_SQL += ",tb1.V_301 as tb1_V_301"
        WS_SQL += ",tb1.V_302 as tb1_V_302"
        WS_SQL += ",tb1.V_303 as tb1_V_303"
        WS_SQL += ",tb1.V_305 as tb1_V_305"
        WS_SQL += ",tb1.区分 as tb1_区分"
        WS_SQL += ",tb1.V_91A as tb1_V_91A"
        WS_SQL += ",tb1.V_92A as tb1_V_92A"
        WS_SQL += ",tb1.V_93A as tb1_V_93A"
        WS_SQL += ",tb1.V_94A as tb1_V_94A"
        WS_SQL += ",tb1.V_96A as tb1_V_96A"
        WS_SQL += ",tb1.V_56A as tb1_V_56A"
        WS_SQL += ",tb1.V_57A as tb1_V_57A"
        WS_SQL += ",tb1.V_58A as tb1_V_58A"
        WS_SQL += ",tb1.V_59A as tb1_V_59A"
        WS_SQL += ",tb1.V_60A as tb1_V_60A"
        WS_SQL += ",tb1.NENDO as tb1_NENDO"
        WS_SQL += ",tb1.V_61A as tb1_V_61A"
        WS_SQL += ",tb1.V_62A as tb1_V_62A"
        WS_SQL += ",tb1.V_63A as tb1_V_63A"
        WS_SQL += ",tb1.V_64A as tb1_V_64A"
        WS_SQL += ",tb1.V_65A as tb1_V_65A"

        ' Labels for gﾈﾝﾄﾞ and for five years after and before it are computed in .NET with spaces
        ' stripped. Each row carries the same eleven constant values.
        WS_SQL += ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        WS_SQL += ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        WS_SQL += ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        WS_SQL += ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        WS_SQL += ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        WS_SQL += ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"
        WS_SQL += ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        WS_SQL += ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        WS_SQL += ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        WS_SQL += ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        WS_SQL += ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"

        WS_SQL += ", hm1.TNM as hm1_TNM"
        WS_SQL += ", hm1.HNM as hm1_HNM"
        WS_SQL += ", tm1.TNM as tm1_TNM"
        ' Shows oldhcd when it is positive, otherwise hcd, zero-padded to three digits. For
        ' example, hcd 5 with no old code gives '005', and oldhcd 12 gives '012'.
        WS_SQL += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        ' gm1, gm2 and gm3 are GENGO rows whose SDATE to EDATE range covers gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ and
        ' WW_STUKI, compared as yyyyMMdd strings.
        WS_SQL += ", gm1.GENGO as gm1_GENGO"
        WS_SQL += ", gm1.SDATE as gm1_SDATE"
        WS_SQL += ", gm2.GENGO as gm2_GENGO"
        WS_SQL += ", gm2.SDATE as gm2_SDATE"
        WS_SQL += ", gm3.GENGO as gm3_GENGO"
        WS_SQL += ", gm3.SDATE as gm3_SDATE"

        WS_SQL += ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"

        '当年度4月以外はその前期の決算期をセットする
        '   基金または保健者3ケタ以内
        Dim WW_STUKI As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999,
        DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' And binds tighter than Or, so insurer numbers 1 to 299, 0 and 999 take three months
        ' before gﾈﾝｹﾞﾂ, and others take two. For example, 2023-06-01 with insurer 5 gives
        ' 2023-03-01, and with insurer 300 gives 2023-04-01. The date is inserted in its default
        ' culture string form.
        WS_SQL += ",'" & WW_STUKI & "' as stuki"

        WS_SQL += " from 別表V年 as tb1"
        WS_SQL += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        WS_SQL += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' These joins do not reference tb1. Each one attaches the era row matching a fixed date to
        ' every result row.
        WS_SQL += " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        WS_SQL += " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        WS_SQL += " left join GENGO as gm3 on gm3.SDATE <= '" & WW_STUKI.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & WW_STUKI.ToString("yyyyMMdd") & "'"
        WS_SQL += "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "  "
        WS_SQL += " and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "  "
        ' Combined with the HCD equality above, an insurer number outside 1 to 887, such as 0 or
        ' 999, returns no rows.
        WS_SQL += " and   tb1.HCD between 001 and 887  "
        ' NENDO is compared with gﾈﾝﾄﾞ in its default Date-to-String form, not a fixed format.
        WS_SQL += " and   tb1.NENDO =  '" & gﾈﾝﾄﾞ & "'  "
        WS_SQL += " and   tb1.区分 =  " & gikbn1.ToString & ""
        WS_SQL += " ORDER BY tb1.hcd "
        WS_SQL += ";"

        Return WS_SQL

    End Function

    ''' <summary>
    ''' Both parts are JavaScript-string-encoded, so quotes or line breaks in an exception message
    ''' cannot end the alert literal early. They are joined by an escaped newline.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim msg As String = "<script language=javascript>"
        msg &= "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        msg &= "<" & "/script>"

        Response.Write(msg)

    End Sub
End Class
End Namespace
