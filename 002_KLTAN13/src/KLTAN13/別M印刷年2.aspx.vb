' Builds a PDF report for the year from the session's selection and streams it as the whole
' response. Page_Load first copies the session parameter structure into page fields, because
' Sql_Select_Set reads those fields to build its query. It then runs the query over ODBC, binds
' the first result table to the local report 別M印刷年2.rdlc and renders it as PDF. Response.End ends
' the request by raising a ThreadAbortException, which is swallowed on purpose. Any other error
' becomes a browser alert through JMsgBox, and the connection is closed in Finally either way.
Namespace KLTAN13
Public Class 別M印刷年2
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

    ''' <summary>
    ''' Shared helper whose GetWareki and GetWarekiR produce the era labels embedded in the query
    ''' text.
    ''' </summary>
    Dim cm As New ClsCommon
    ''' <summary>
    ''' Starts as an empty structure and is replaced by the session copy in Page_Load before any
    ''' field is read from it.
    ''' </summary>
    Dim pm As ClsCommon.Param_Struct = New ClsCommon.Param_Struct

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' With no session parameters the user is sent to login in timeout mode, and
        ' Response.Redirect(url) ends the response, so the field copies below never run on an
        ' empty structure.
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

        ' Concatenates fixed-width pieces, e.g. fiscal year 2023, month 2024-03, prefecture 5,
        ' insurer 12, division 1 give "2023" & "202403" & "05" & "012" & "01" =
        ' "20232024030501201", 17 characters.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        '******ＰＧパスの取得***************
        Dim pgPath As String
        ' The trailing "/" lets the report file name be appended directly when the report path is
        ' set.
        pgPath = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath & "/")
        '********************************

        Dim objOutDbIf As New OdbcDbIf
        Dim ds1 As New DataSet("DataSet1")
        Dim ds As New Microsoft.Reporting.WebForms.ReportDataSource
        Dim strSql As String

        ' Built before the Try, so an error while composing the SQL is not turned into an alert.
        strSql = Sql_Select_Set()
        Try
            objOutDbIf.Connect("kokuho")
            ds1 = objOutDbIf.ExecuteSql3(strSql, -1)
            ' Reset clears any earlier report definition and data sources before the path and the
            ' single data source are set.
            ReportViewer1.Reset()
            ReportViewer1.LocalReport.ReportPath = pgPath & "別M印刷年2.rdlc"

            ' The name must match the dataset name the report definition refers to, or the report
            ' finds no data.
            ds.Name = "DataSet1"
            ds.Value = ds1.Tables(0)
            ReportViewer1.LocalReport.DataSources.Add(ds)

            Dim contentType As String = Nothing
            Dim encoding As String = Nothing
            Dim extension As String = Nothing
            Dim bytes As Byte()
            Dim warnings As Microsoft.Reporting.WebForms.Warning() = Nothing
            Dim streamids As String() = Nothing

            ' Null device info gives default PDF settings; the out values for content type,
            ' encoding, streams and warnings are not used afterwards.
            bytes = ReportViewer1.LocalReport.Render("PDF", Nothing, contentType, encoding, extension, streamids, warnings)
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(bytes)
            ' Response.End raises ThreadAbortException, so the Dispose and the Nothing assignment
            ' below are not reached on success; the empty Catch keeps that abort from reaching
            ' JMsgBox, and Finally still disconnects.
            Response.End()

            ds1.Dispose()
            ds = Nothing
        Catch ex1 As System.Threading.ThreadAbortException
        Catch ex As Exception
            ' Any other failure, including connect, query or render errors, is reported as an
            ' alert written into the response.
            JMsgBox("Page_Load", ex.Message)
        Finally
            objOutDbIf.Disconnect()
        End Try

    End Sub

    ''' <summary>
    ''' Returns one SELECT statement over 別表M年 for one prefecture, insurer and fiscal year, adding
    ''' literal era labels, master names and era rows looked up by date; it relies on Page_Load
    ''' having filled the g fields.
    ''' </summary>
    Private Function Sql_Select_Set() As String

        'レポートデータセット用

        Dim strRtn As String = ""

        strRtn = "select "
        ' Every table column is aliased with a tb1_ prefix so it cannot clash with the hm1_, tm1_
        ' and gm columns of the same name.
        strRtn = strRtn & " tb1.TUKI as tb1_TUKI"
        strRtn = strRtn & ",tb1.NENDO as tb1_NENDO"
        strRtn = strRtn & ",tb1.TCD as tb1_TCD"
        strRtn = strRtn & ",tb1.HCD as tb1_HCD"
        strRtn = strRtn & ",tb1.M_901 as tb1_M_901"
        strRtn = strRtn & ",tb1.M_902 as tb1_M_902"
        strRtn = strRtn & ",tb1.M_903 as tb1_M_903"
        strRtn = strRtn & ",tb1.M_1 as tb1_M_1"
        strRtn = strRtn & ",tb1.M_2 as tb1_M_2"
        strRtn = strRtn & ",tb1.M_3 as tb1_M_3"
        strRtn = strRtn & ",tb1.M_4 as tb1_M_4"
        strRtn = strRtn & ",tb1.M_5 as tb1_M_5"
        strRtn = strRtn & ",tb1.M_6 as tb1_M_6"
        strRtn = strRtn & ",tb1.M_7 as tb1_M_7"
        strRtn = strRtn & ",tb1.M_8 as tb1_M_8"
        strRtn = strRtn & ",tb1.M_9 as tb1_M_9"
        strRtn = strRtn & ",tb1.M_10 as tb1_M_10"
        strRtn = strRtn & ",tb1.M_11 as tb1_M_11"
        strRtn = strRtn & ",tb1.M_12 as tb1_M_12"
        strRtn = strRtn & ",tb1.M_13 as tb1_M_13"
        strRtn = strRtn & ",tb1.M_14 as tb1_M_14"
        strRtn = strRtn & ",tb1.M_15 as tb1_M_15"
        strRtn = strRtn & ",tb1.M_16 as tb1_M_16"
        strRtn = strRtn & ",tb1.M_17 as tb1_M_17"
        strRtn = strRtn & ",tb1.M_18 as tb1_M_18"
        strRtn = strRtn & ",tb1.M_19 as tb1_M_19"
        strRtn = strRtn & ",tb1.M_20 as tb1_M_20"
        strRtn = strRtn & ",tb1.M_21 as tb1_M_21"
        strRtn = strRtn & ",tb1.M_22 as tb1_M_22"
        strRtn = strRtn & ",tb1.M_23 as tb1_M_23"
        strRtn = strRtn & ",tb1.M_24 as tb1_M_24"
        strRtn = strRtn & ",tb1.M_25 as tb1_M_25"
        strRtn = strRtn & ",tb1.M_26 as tb1_M_26"
        strRtn = strRtn & ",tb1.M_27 as tb1_M_27"
        strRtn = strRtn & ",tb1.M_28 as tb1_M_28"
        strRtn = strRtn & ",tb1.M_29 as tb1_M_29"
        strRtn = strRtn & ",tb1.M_30 as tb1_M_30"
        strRtn = strRtn & ",tb1.M_31 as tb1_M_31"
        strRtn = strRtn & ",tb1.M_32 as tb1_M_32"
        strRtn = strRtn & ",tb1.M_33 as tb1_M_33"
        strRtn = strRtn & ",tb1.M_34 as tb1_M_34"
        strRtn = strRtn & ",tb1.M_35 as tb1_M_35"
        strRtn = strRtn & ",tb1.M_36 as tb1_M_36"
        strRtn = strRtn & ",tb1.M_37 as tb1_M_37"
        strRtn = strRtn & ",tb1.M_38 as tb1_M_38"
        strRtn = strRtn & ",tb1.M_39 as tb1_M_39"
        strRtn = strRtn & ",tb1.M_40 as tb1_M_40"
        ' Columns 46 down to 41 and later 106 down to 101 are listed in descending order; the
        ' aliases keep their names, so only the column position differs.
        strRtn = strRtn & ",tb1.M_46 as tb1_M_46"
        strRtn = strRtn & ",tb1.M_45 as tb1_M_45"
        strRtn = strRtn & ",tb1.M_44 as tb1_M_44"
        strRtn = strRtn & ",tb1.M_43 as tb1_M_43"
        strRtn = strRtn & ",tb1.M_42 as tb1_M_42"
        strRtn = strRtn & ",tb1.M_41 as tb1_M_41"
        strRtn = strRtn & ",tb1.M_61 as tb1_M_61"
        strRtn = strRtn & ",tb1.M_62 as tb1_M_62"
        strRtn = strRtn & ",tb1.M_63 as tb1_M_63"
        strRtn = strRtn & ",tb1.M_64 as tb1_M_64"
        strRtn = strRtn & ",tb1.M_65 as tb1_M_65"
        strRtn = strRtn & ",tb1.M_66 as tb1_M_66"
        strRtn = strRtn & ",tb1.M_67 as tb1_M_67"
        strRtn = strRtn & ",tb1.M_68 as tb1_M_68"
        strRtn = strRtn & ",tb1.M_69 as tb1_M_69"
        strRtn = strRtn & ",tb1.M_70 as tb1_M_70"
        strRtn = strRtn & ",tb1.M_71 as tb1_M_71"
        strRtn = strRtn & ",tb1.M_72 as tb1_M_72"
        strRtn = strRtn & ",tb1.M_73 as tb1_M_73"
        strRtn = strRtn & ",tb1.M_74 as tb1_M_74"
        strRtn = strRtn & ",tb1.M_75 as tb1_M_75"
        strRtn = strRtn & ",tb1.M_76 as tb1_M_76"
        strRtn = strRtn & ",tb1.M_77 as tb1_M_77"
        strRtn = strRtn & ",tb1.M_78 as tb1_M_78"
        strRtn = strRtn & ",tb1.M_79 as tb1_M_79"
        strRtn = strRtn & ",tb1.M_80 as tb1_M_80"
        strRtn = strRtn & ",tb1.M_81 as tb1_M_81"
        strRtn = strRtn & ",tb1.M_82 as tb1_M_82"
        strRtn = strRtn & ",tb1.M_83 as tb1_M_83"
        strRtn = strRtn & ",tb1.M_84 as tb1_M_84"
        strRtn = strRtn & ",tb1.M_85 as tb1_M_85"
        strRtn = strRtn & ",tb1.M_86 as tb1_M_86"
        strRtn = strRtn & ",tb1.M_87 as tb1_M_87"
        strRtn = strRtn & ",tb1.M_88 as tb1_M_88"
        strRtn = strRtn & ",tb1.M_89 as tb1_M_89"
        strRtn = strRtn & ",tb1.M_90 as tb1_M_90"
        strRtn = strRtn & ",tb1.M_91 as tb1_M_91"
        strRtn = strRtn & ",tb1.M_92 as tb1_M_92"
        strRtn = strRtn & ",tb1.M_93 as tb1_M_93"
        strRtn = strRtn & ",tb1.M_94 as tb1_M_94"
        strRtn = strRtn & ",tb1.M_95 as tb1_M_95"
        strRtn = strRtn & ",tb1.M_96 as tb1_M_96"
        strRtn = strRtn & ",tb1.M_97 as tb1_M_97"
        strRtn = strRtn & ",tb1.M_98 as tb1_M_98"
        strRtn = strRtn & ",tb1.M_99 as tb1_M_99"
        strRtn = strRtn & ",tb1.M_100 as tb1_M_100"
        strRtn = strRtn & ",tb1.M_106 as tb1_M_106"
        strRtn = strRtn & ",tb1.M_105 as tb1_M_105"
        strRtn = strRtn & ",tb1.M_104 as tb1_M_104"
        strRtn = strRtn & ",tb1.M_103 as tb1_M_103"
        strRtn = strRtn & ",tb1.M_102 as tb1_M_102"
        strRtn = strRtn & ",tb1.M_101 as tb1_M_101"

        '和暦を求める
        strRtn = strRtn & ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        ' Wareki comes from GetWareki, while the ten others come from GetWarekiR on dates shifted
        ' by whole years; e.g. fiscal date 2023-04-01 gives 2026-04-01 for Wareki3 and 2020-04-01
        ' for Wareki03. All spaces are removed and each label is embedded as a quoted literal.
        strRtn = strRtn & ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        strRtn = strRtn & ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        strRtn = strRtn & ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        strRtn = strRtn & ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        strRtn = strRtn & ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"
        strRtn = strRtn & ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        strRtn = strRtn & ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        strRtn = strRtn & ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        strRtn = strRtn & ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        strRtn = strRtn & ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"

        '保険者ﾏｽﾀ
        strRtn = strRtn & ", hm1.TNM as hm1_TNM"
        strRtn = strRtn & ", hm1.HNM as hm1_HNM"

        '都道府県ﾏｽﾀ
        strRtn = strRtn & ", tm1.TNM as tm1_TNM"

        '9-1を合算時の旧保険者マスタの保険者番号にする
        strRtn = strRtn & ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"

        '年度の元号を求めるため
        strRtn = strRtn & ", gm1.GENGO as gm1_GENGO"
        ' The gm1, gm2 and gm3 era rows are chosen by the date range joins below, so each pair is
        ' null when no GENGO row covers its date.
        strRtn = strRtn & ", gm1.SDATE as gm1_SDATE"

        '年月の元号を求めるため
        strRtn = strRtn & ", gm2.GENGO as gm2_GENGO"
        strRtn = strRtn & ", gm2.SDATE as gm2_SDATE"

        '調定・収入年月の元号を求めるため
        strRtn = strRtn & ", gm3.GENGO as gm3_GENGO"
        strRtn = strRtn & ", gm3.SDATE as gm3_SDATE"

        '調定・収入年月の西暦を求める
        Dim s_date As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or
                                 gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' The date is three months before the year-month for insurer numbers 1 to 299, 0 or 999,
        ' and two months before otherwise; And binds tighter than Or, so e.g. 2024-05 with insurer
        ' 150 gives 2024-02 and with insurer 300 gives 2024-03. It is inserted using the default
        ' Date-to-String conversion.
        strRtn = strRtn & ",'" & s_date & "' as stuki"

        strRtn = strRtn & " from 別表M年 as tb1"
        ' Left joins keep every 別表M年 row; missing master rows only leave the name columns null.
        strRtn = strRtn & " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        strRtn = strRtn & " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        ' Dates are compared as fixed-width yyyyMMdd text, which orders the same as the dates; if
        ' two era rows both cover a date, each matching row duplicates the result row.
        strRtn = strRtn & " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        strRtn = strRtn & " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        strRtn = strRtn & " left join GENGO as gm3 on gm3.SDATE <= '" & s_date.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & s_date.ToString("yyyyMMdd") & "'"

        strRtn = strRtn & "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   "
        strRtn = strRtn & " and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "   "
        ' Together with the equality above, an insurer number outside 1 to 887, such as 0 or 999,
        ' returns no rows, and the report renders without data.
        strRtn = strRtn & " and   tb1.HCD between 001 and 887   "
        ' The fiscal date is quoted through the default Date-to-String conversion, not the
        ' yyyyMMdd format used in the joins.
        strRtn = strRtn & " and   tb1.NENDO =  '" & gﾈﾝﾄﾞ & "'"
        '2022/11/16　↑更新ボタン（共通仕様）にしたため、対象年度横の入力欄（txt年度）も削除し、
        '　　　　　　 gﾈﾝﾄﾞから対象年度を求める事とする

        strRtn = strRtn & " ORDER BY tb1.hcd "
        strRtn = strRtn & ";"

        Return strRtn
    End Function

    ''' <summary>
    ''' Each message is passed through JavaScriptStringEncode so quotes or line breaks in an
    ''' exception text cannot break the alert string; the two parts are joined by an escaped newline
    ''' inside the script.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim msg As String
        msg = "<script language=javascript>"
        msg = msg & "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        msg = msg & "<" & "/script>"
        Response.Write(msg)
    End Sub

End Class
End Namespace
