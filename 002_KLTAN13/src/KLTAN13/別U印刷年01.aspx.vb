' Builds a yearly PDF report from the table 別表U年 and sends it as the whole response. Page_Load
' copies the session parameter struct into the page fields. Sql_Select_Set then builds its query
' text from those fields, so the fields must be filled before it is called. The query runs on the
' "kokuho" ODBC connection, and its first table is bound to ReportViewer1 as "DataSet1" and
' rendered to PDF. Failures are shown in the browser through JMsgBox.
Imports System.Data.Odbc
Imports Microsoft.Reporting.WebForms
Imports System.Web
Imports System.Threading

Namespace KLTAN13
Public Class 別U印刷年01
    Inherits System.Web.UI.Page

    Dim guserid As String                                                       'セッションＩＤ
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer                                                 '都道府県番号
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer                                                  '保険者番号
    Dim gﾈﾝｹﾞﾂ As DateTime                                                      '処理年月
    Dim gﾈﾝﾄﾞ As DateTime                                                       '処理年度
    Dim gdiv As Integer                                                         '処理区分
    Dim gmenu As String
    Dim gikbn1 As Integer
    Dim gikbn2 As Integer
    Dim gikbn3 As Integer
    Dim gskbn1 As String
    Dim gskbn2 As String
    Dim gskbn3 As String
    Dim gchkkey As String
    Dim gupdchk(8) As String

    Dim cm As New ClsCommon     'CLS共通処理

    Dim pm As ClsCommon.Param_Struct    'パラメータ

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        'セッションTimeOutの場合、ログインへ
        'パラメータ取得
        If Session("Param") Is Nothing Then
            ' Redirect with only a URL ends the response by raising ThreadAbortException, so a
            ' timed-out session never reaches the field copies below.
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
        ' Fixed-width key built from year, month, prefecture, insurer and division. For example,
        ' NENDO 2023, month 2023-05, TCD 13, HCD 5 and div 1 give "2023" & "202305" & "13" & "005"
        ' & "01". Values wider than the pad width are not cut.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")
        ' Physical path of the application root with a trailing slash; the .rdlc file must sit
        ' there.
        Dim reportPath As String = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath & "/")

        Dim rv As OdbcDbIf = New OdbcDbIf()
        Dim ds As DataSet = New DataSet("DataSet1")
        Dim rds As ReportDataSource = New ReportDataSource()

        Dim sql As String = Sql_Select_Set()

        Try
            ' The connection is opened before the query runs, and the Finally block closes it on
            ' every exit path.
            rv.Connect("kokuho")

            ds = rv.ExecuteSql3(sql, -1)

            ' Reset clears any earlier report definition and data sources before the new path and
            ' source are set.
            ReportViewer1.Reset()
            ReportViewer1.LocalReport.ReportPath = reportPath & "別U印刷年01.rdlc"

            ' This name must match the dataset name used inside the .rdlc file, or the report has
            ' no data.
            rds.Name = "DataSet1"
            rds.Value = ds.Tables(0)

            ReportViewer1.LocalReport.DataSources.Add(rds)

            ' Produces the complete PDF document in memory; the Nothing arguments keep the default
            ' device settings.
            Dim bytes As Byte() = ReportViewer1.LocalReport.Render("PDF", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(bytes)
            ' Response.End raises ThreadAbortException, which the first Catch swallows so a normal
            ' finish is not shown as an error. The two statements after it are not reached, but
            ' Finally still disconnects.
            Response.End()

            ds.Dispose()
            rds = Nothing
        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            ' Any other error is written into the response as a script alert showing the method
            ' name and the message.
            JMsgBox("Page_Load", ex.Message)
            Exit Sub
        Finally
            rv.Disconnect()
        End Try
    End Sub
    ''' <summary>
    ''' Returns one SELECT with the session values written directly into the text as literals. Each
    ''' row also carries the era labels and the month value that the report prints.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        Dim wksql As String = ""

        wksql = "select "
        wksql = wksql & " tb1.TUKI as tb1_TUKI"
        wksql = wksql & ",tb1.U_21 as tb1_U_21"
        wksql = wksql & ",tb1.U_26 as tb1_U_26"
        wksql = wksql & ",tb1.U_27 as tb1_U_27"
        wksql = wksql & ",tb1.U_28 as tb1_U_28"
        wksql = wksql & ",tb1.U_29 as tb1_U_29"
        wksql = wksql & ",tb1.U_30 as tb1_U_30"
        wksql = wksql & ",tb1.U_31 as tb1_U_31"
        wksql = wksql & ",tb1.U_32 as tb1_U_32"
        wksql = wksql & ",tb1.U_33 as tb1_U_33"
        wksql = wksql & ",tb1.U_34 as tb1_U_34"
        wksql = wksql & ",tb1.U_35 as tb1_U_35"
        wksql = wksql & ",tb1.U_36 as tb1_U_36"
        wksql = wksql & ",tb1.U_37 as tb1_U_37"
        wksql = wksql & ",tb1.U_38 as tb1_U_38"
        wksql = wksql & ",tb1.U_39 as tb1_U_39"
        wksql = wksql & ",tb1.U_40 as tb1_U_40"
        wksql = wksql & ",tb1.U_41 as tb1_U_41"
        wksql = wksql & ",tb1.U_42 as tb1_U_42"
        wksql = wksql & ",tb1.U_43 as tb1_U_43"
        wksql = wksql & ",tb1.U_48 as tb1_U_48"
        wksql = wksql & ",tb1.U_49 as tb1_U_49"
        wksql = wksql & ",tb1.U_50 as tb1_U_50"
        wksql = wksql & ",tb1.U_51 as tb1_U_51"
        wksql = wksql & ",tb1.U_55 as tb1_U_55"
        wksql = wksql & ",tb1.U_56 as tb1_U_56"
        wksql = wksql & ",tb1.U_60 as tb1_U_60"
        wksql = wksql & ",tb1.U_61 as tb1_U_61"
        wksql = wksql & ",tb1.U_66 as tb1_U_66"
        wksql = wksql & ",tb1.U_75 as tb1_U_75"
        wksql = wksql & ",tb1.U_91 as tb1_U_91"
        wksql = wksql & ",tb1.U_901 as tb1_U_901"
        wksql = wksql & ",tb1.U_902 as tb1_U_902"
        wksql = wksql & ",tb1.U_903 as tb1_U_903"
        wksql = wksql & ",tb1.NENDO as tb1_NENDO"
        wksql = wksql & ",tb1.TCD as tb1_TCD"
        wksql = wksql & ",tb1.HCD as tb1_HCD"
        wksql = wksql & ",tb1.U_44 as tb1_U_44"
        wksql = wksql & ",tb1.U_45 as tb1_U_45"
        wksql = wksql & ",tb1.U_46 as tb1_U_46"
        wksql = wksql & ",tb1.U_47 as tb1_U_47"
        wksql = wksql & ",tb1.U_1 as tb1_U_1"
        wksql = wksql & ",tb1.U_2 as tb1_U_2"
        wksql = wksql & ",tb1.U_3 as tb1_U_3"
        wksql = wksql & ",tb1.U_4 as tb1_U_4"
        wksql = wksql & ",tb1.U_5 as tb1_U_5"
        wksql = wksql & ",tb1.U_92 as tb1_U_92"
        wksql = wksql & ",tb1.U_93 as tb1_U_93"
        wksql = wksql & ",tb1.U_94 as tb1_U_94"
        wksql = wksql & ",tb1.U_95 as tb1_U_95"
        wksql = wksql & ",tb1.U_71 as tb1_U_71"
        wksql = wksql & ",tb1.U_72 as tb1_U_72"
        wksql = wksql & ",tb1.U_73 as tb1_U_73"
        wksql = wksql & ",tb1.U_74 as tb1_U_74"
        wksql = wksql & ",tb1.U_81 as tb1_U_81"
        wksql = wksql & ",tb1.U_82 as tb1_U_82"
        wksql = wksql & ",tb1.U_83 as tb1_U_83"
        wksql = wksql & ",tb1.U_84 as tb1_U_84"
        wksql = wksql & ",tb1.U_85 as tb1_U_85"
        ' Era text for the fiscal year itself, plus GetWarekiR text for years +1 to +5 (Wareki1 to
        ' Wareki5) and -1 to -5 (Wareki01 to Wareki05). Spaces are removed and each value becomes
        ' a constant column.
        wksql = wksql & ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        wksql = wksql & ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        wksql = wksql & ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        wksql = wksql & ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        wksql = wksql & ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        wksql = wksql & ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"
        wksql = wksql & ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        wksql = wksql & ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        wksql = wksql & ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        wksql = wksql & ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        wksql = wksql & ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"
        wksql += ", hm1.TNM as hm1_TNM"
        wksql += ", hm1.HNM as hm1_HNM"
        wksql += ", tm1.TNM as tm1_TNM"
        ' Shows the old insurer code when it is positive, otherwise the current code, as three
        ' digits. For example, oldhcd 0 with hcd 7 gives '007', and oldhcd 12 gives '012'.
        wksql += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        ' gm1, gm2 and gm3 are the era rows covering the fiscal year date, the processing month
        ' and wy.
        wksql += ", gm1.GENGO as gm1_GENGO"
        wksql += ", gm1.SDATE as gm1_SDATE"
        wksql += ", gm2.GENGO as gm2_GENGO"
        wksql += ", gm2.SDATE as gm2_SDATE"
        wksql += ", gm3.GENGO as gm3_GENGO"
        wksql += ", gm3.SDATE as gm3_SDATE"
        ' And binds tighter than Or, so insurers 1 to 299, 0 and 999 use three months back and all
        ' others use two. For example, month 2023-05-01 gives 2023-02-01 for HCD 150 and
        ' 2023-03-01 for HCD 500.
        Dim wy As DateTime = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999,
                            DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' Concatenation turns the date into text in the current culture's format.
        wksql &= ",'" & CDate(wy) & "' as stuki"
        wksql &= " from 別表U年 as tb1"
        wksql &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and " &
                    " hm1.HCD = tb1.HCD"
        wksql &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' Each GENGO join keeps the era whose SDATE to EDATE range covers the date, compared as
        ' yyyyMMdd strings.
        wksql &= " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        wksql &= " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        wksql &= " left join GENGO as gm3 on gm3.SDATE <= '" & wy.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & wy.ToString("yyyyMMdd") & "'"
        ' HCD must equal the session insurer and also lie between 1 and 887. So an insurer of 0 or
        ' 999 returns no rows, even though wy gives them their own case. The NENDO literal is the
        ' DateTime turned into text in the current culture.
        wksql &= "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & "" &
                                "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & "" &
                                "   and   tb1.HCD between 001 and 887" &
                                "   and   tb1.NENDO =  '" & gﾈﾝﾄﾞ & "'"

        wksql &= " ORDER BY tb1.hcd "
        wksql += ";"

        Return wksql
    End Function
    ''' <summary>
    ''' Writes an inline alert script; both texts are JavaScript-escaped and joined by a \n escape,
    ''' so quotes in an exception message cannot break the script.
    ''' </summary>
    Private Sub JMsgBox(pMsg1 As String, pMsg2 As String)
        Dim msg As String = "<script language=javascript>"
        msg += "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        msg += "<" & "/script>"
        Response.Write(msg)
    End Sub
End Class
End Namespace
