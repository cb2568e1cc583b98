' Produces three print jobs, each from one SELECT over 別表N that is built as a string and handed to
' PrintExec under a report name. Each method reads the class's shared values gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ,
' gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, gﾈﾝﾄﾞ and gikbn1, so these must be set before any of them is called. Each
' query left-joins 保険者マスタ and 都道府県ﾏｽﾀ, plus three GENGO rows matched by date range. Values
' computed in .NET through cm become constant columns on every row. The three methods differ only
' in which N_ columns they select, whether the shifted-year Wareki columns are included, and the
' report name passed on.
Imports System.Data.OleDb
Imports System.Web.UI
Imports Microsoft.Reporting.WebForms


Namespace KLTAN13
Partial Public Class ClsPrint
Inherits System.Web.UI.Page

    ''' <summary>
    ''' Returns True only when PrintExec reports success for report 別N印刷21. If PrintExec fails or
    ''' the query matches no row, the result depends on PrintExec, and this method simply passes
    ''' that result on.
    ''' </summary>
    Public Function 別N印刷21_Print() As Boolean
        Dim w_return As Boolean = False
        Dim sql As String = ""

        ' The column list matches the one in 別N印刷22_Print except for the N_101A to N_107A block,
        ' so the report layouts can bind to the same aliases.
        sql = "select "
        sql = sql & " tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.N_2 as tb1_N_2"
        sql = sql & ",tb1.N_3 as tb1_N_3"
        sql = sql & ",tb1.N_4 as tb1_N_4"
        sql = sql & ",tb1.N_5 as tb1_N_5"
        sql = sql & ",tb1.N_12 as tb1_N_12"
        sql = sql & ",tb1.N_13 as tb1_N_13"
        sql = sql & ",tb1.N_14 as tb1_N_14"
        sql = sql & ",tb1.N_15 as tb1_N_15"
        sql = sql & ",tb1.N_22 as tb1_N_22"
        sql = sql & ",tb1.N_23 as tb1_N_23"
        sql = sql & ",tb1.N_24 as tb1_N_24"
        sql = sql & ",tb1.N_25 as tb1_N_25"
        sql = sql & ",tb1.N_32 as tb1_N_32"
        sql = sql & ",tb1.N_33 as tb1_N_33"
        sql = sql & ",tb1.N_34 as tb1_N_34"
        sql = sql & ",tb1.N_35 as tb1_N_35"
        sql = sql & ",tb1.N_42 as tb1_N_42"
        sql = sql & ",tb1.N_43 as tb1_N_43"
        sql = sql & ",tb1.N_44 as tb1_N_44"
        sql = sql & ",tb1.N_45 as tb1_N_45"
        sql = sql & ",tb1.N_52 as tb1_N_52"
        sql = sql & ",tb1.N_53 as tb1_N_53"
        sql = sql & ",tb1.N_54 as tb1_N_54"
        sql = sql & ",tb1.N_55 as tb1_N_55"
        sql = sql & ",tb1.N_62 as tb1_N_62"
        sql = sql & ",tb1.N_63 as tb1_N_63"
        sql = sql & ",tb1.N_64 as tb1_N_64"
        sql = sql & ",tb1.N_65 as tb1_N_65"
        sql = sql & ",tb1.N_41A as tb1_N_41A"
        sql = sql & ",tb1.N_42A as tb1_N_42A"
        sql = sql & ",tb1.N_43A as tb1_N_43A"
        sql = sql & ",tb1.N_44A as tb1_N_44A"
        sql = sql & ",tb1.N_82 as tb1_N_82"
        sql = sql & ",tb1.N_83 as tb1_N_83"
        sql = sql & ",tb1.N_84 as tb1_N_84"
        sql = sql & ",tb1.N_85 as tb1_N_85"
        sql = sql & ",tb1.N_900 as tb1_N_900"
        sql = sql & ",tb1.N_901 as tb1_N_901"
        sql = sql & ",tb1.N_902 as tb1_N_902"
        sql = sql & ",tb1.N_903 as tb1_N_903"
        sql = sql & ",tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.区分 as tb1_区分"
        sql = sql & ",tb1.N_102 as tb1_N_102"
        sql = sql & ",tb1.N_103 as tb1_N_103"
        sql = sql & ",tb1.N_104 as tb1_N_104"
        sql = sql & ",tb1.N_105 as tb1_N_105"
        sql = sql & ",tb1.N_111 as tb1_N_111"
        sql = sql & ",tb1.N_112 as tb1_N_112"
        sql = sql & ",tb1.N_113 as tb1_N_113"
        sql = sql & ",tb1.N_114 as tb1_N_114"
        sql = sql & ",tb1.N_115 as tb1_N_115"
        sql = sql & ",tb1.N_91A as tb1_N_91A"
        sql = sql & ",tb1.N_92A as tb1_N_92A"
        sql = sql & ",tb1.N_93A as tb1_N_93A"
        sql = sql & ",tb1.N_94A as tb1_N_94A"
        sql = sql & ",tb1.N_45A as tb1_N_45A"
        sql = sql & ",tb1.N_46A as tb1_N_46A"
        sql = sql & ",tb1.N_47A as tb1_N_47A"
        sql = sql & ",tb1.N_48A as tb1_N_48A"
        ' 別N印刷21 and 別N印刷31 select these seven columns, but 別N印刷22 does not.
        sql = sql & ",tb1.N_101A as tb1_N_101A"
        sql = sql & ",tb1.N_102A as tb1_N_102A"
        sql = sql & ",tb1.N_103A as tb1_N_103A"
        sql = sql & ",tb1.N_104A as tb1_N_104A"
        sql = sql & ",tb1.N_105A as tb1_N_105A"
        sql = sql & ",tb1.N_106A as tb1_N_106A"
        sql = sql & ",tb1.N_107A as tb1_N_107A"
        sql = sql & ",tb1.N_61A as tb1_N_61A"
        sql = sql & ",tb1.N_62A as tb1_N_62A"
        sql = sql & ",tb1.N_63A as tb1_N_63A"
        sql = sql & ",tb1.N_64A as tb1_N_64A"


        ' The era-formatted year of gﾈﾝﾄﾞ is computed by cm, stripped of spaces and embedded as a
        ' quoted literal, so every returned row carries the same value.
        sql = sql & ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        ' DateAdd with "yyyy" shifts gﾈﾝﾄﾞ by whole years, and CStr turns the Date into a string
        ' for GetWarekiR. Wareki1 to Wareki5 therefore cover the five years after gﾈﾝﾄﾞ.
        sql = sql & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", +1, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki1"
        sql = sql & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", +2, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki2"
        sql = sql & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", +3, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki3"
        sql = sql & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", +4, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki4"
        sql = sql & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", +5, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki5"

        ' Wareki01 to Wareki05 mirror the block above for one to five years before gﾈﾝﾄﾞ, in the
        ' same format.
        sql = sql & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -1, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki01"
        sql = sql & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -2, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki02"
        sql = sql & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -3, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki03"
        sql = sql & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -4, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki04"
        sql = sql & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -5, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki05"

        sql = sql & ", hm1.TNM as hm1_TNM"
        sql = sql & ", hm1.HNM as hm1_HNM"
        sql = sql & ", tm1.TNM as tm1_TNM"
        ' Shows the insurer's old code when oldhcd is positive, and the current hcd otherwise.
        ' FM000 pads the value to three digits with no leading blank. For example, oldhcd 0 and
        ' hcd 7 give "007", while oldhcd 12 gives "012".
        sql = sql & ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        ' Each gmN pair gives the era name and start date of the GENGO range that contains gﾈﾝﾄﾞ
        ' (gm1), gﾈﾝｹﾞﾂ (gm2) or hantei_stsuki (gm3).
        sql = sql & ", gm1.GENGO as gm1_GENGO"
        sql = sql & ", gm1.SDATE as gm1_SDATE"
        sql = sql & ", gm2.GENGO as gm2_GENGO"
        sql = sql & ", gm2.SDATE as gm2_SDATE"
        sql = sql & ", gm3.GENGO as gm3_GENGO"
        sql = sql & ", gm3.SDATE as gm3_SDATE"

        ' The category label comes from cm using gikbn1 and gﾈﾝｹﾞﾂ. It is embedded as a constant,
        ' so it is the same on every row.
        sql = sql & ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"
        ' VB And binds tighter than Or, so the test reads as (1 to 299) or 0 or 999. Those codes
        ' step back three months from gﾈﾝｹﾞﾂ, and any other code steps back two. For example, with
        ' a gﾈﾝｹﾞﾂ in June, HCD 150 gives March and HCD 500 gives April. IIf evaluates both
        ' DateAdd calls and returns an Object, which is converted to Date here.
        Dim hantei_stsuki As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' The Date is concatenated with its default string conversion, so the text in stuki
        ' follows the current culture's date format rather than the yyyyMMdd form used in the
        ' joins below.
        sql = sql & ",'" & hantei_stsuki & "' as stuki"


        sql = sql & " from 別表N as tb1"
        ' Left joins keep the 別表N row even when no insurer or prefecture master row matches; the
        ' hm1_ and tm1_ columns are then null.
        sql = sql & " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        sql = sql & " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' Dates are compared as yyyyMMdd strings. This fixed-width form sorts the same way as the
        ' dates themselves, so the range test works only if SDATE and EDATE hold the same
        ' eight-digit format. If no range contains the date, the gm columns are null. If ranges
        ' overlap, the row is repeated for each match.
        sql = sql & " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        sql = sql & " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        sql = sql & " left join GENGO as gm3 on gm3.SDATE <= '" & hantei_stsuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & hantei_stsuki.ToString("yyyyMMdd") & "'"

        ' Rows are limited to one prefecture, one insurer, one month (gﾈﾝｹﾞﾂ as a quoted literal)
        ' and one category. The BETWEEN 1 and 887 test means an insurer code outside that range
        ' returns no rows, even though hantei_stsuki above treats 999 specially. The numbers are
        ' concatenated without quotes, so the global values must convert to plain numeric text.
        sql = sql & "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.HCD between 001 and 887   and   tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'   and   tb1.区分 =  " & gikbn1.ToString

        ' Every row already has the same HCD because of the filter above, so this ordering does
        ' not split rows by insurer.
        sql = sql & " ORDER BY tb1.hcd "
        sql = sql & ";"


        ' PrintExec receives the report name together with the finished SQL. The name presumably
        ' selects the report layout, which binds to the column aliases built above.
        Try
            If PrintExec("別N印刷21", sql) = True Then
                w_return = True
            End If
        Catch ex As Exception
            ' Wraps the exception with the report name prefixed to its message and keeps the
            ' original as the inner exception, so callers still see the underlying cause.
            Throw New Exception("別N印刷21" & ex.Message, ex)
        End Try

        Return w_return

    End Function

    ''' <summary>
    ''' Builds the same query as 別N印刷21_Print without the N_101A to N_107A columns, and prints it as
    ''' report 別N印刷22. It returns True only when PrintExec does.
    ''' </summary>
    Public Function 別N印刷22_Print() As Boolean
        Dim w_return As Boolean = False
        Dim sql As String = ""

        sql = "select "
        sql = sql & " tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.N_2 as tb1_N_2"
        sql = sql & ",tb1.N_3 as tb1_N_3"
        sql = sql & ",tb1.N_4 as tb1_N_4"
        sql = sql & ",tb1.N_5 as tb1_N_5"
        sql = sql & ",tb1.N_12 as tb1_N_12"
        sql = sql & ",tb1.N_13 as tb1_N_13"
        sql = sql & ",tb1.N_14 as tb1_N_14"
        sql = sql & ",tb1.N_15 as tb1_N_15"
        sql = sql & ",tb1.N_22 as tb1_N_22"
        sql = sql & ",tb1.N_23 as tb1_N_23"
        sql = sql & ",tb1.N_24 as tb1_N_24"
        sql = sql & ",tb1.N_25 as tb1_N_25"
        sql = sql & ",tb1.N_32 as tb1_N_32"
        sql = sql & ",tb1.N_33 as tb1_N_33"
        sql = sql & ",tb1.N_34 as tb1_N_34"
        sql = sql & ",tb1.N_35 as tb1_N_35"
        sql = sql & ",tb1.N_42 as tb1_N_42"
        sql = sql & ",tb1.N_43 as tb1_N_43"
        sql = sql & ",tb1.N_44 as tb1_N_44"
        sql = sql & ",tb1.N_45 as tb1_N_45"
        sql = sql & ",tb1.N_52 as tb1_N_52"
        sql = sql & ",tb1.N_53 as tb1_N_53"
        sql = sql & ",tb1.N_54 as tb1_N_54"
        sql = sql & ",tb1.N_55 as tb1_N_55"
        sql = sql & ",tb1.N_62 as tb1_N_62"
        sql = sql & ",tb1.N_63 as tb1_N_63"
        sql = sql & ",tb1.N_64 as tb1_N_64"
        sql = sql & ",tb1.N_65 as tb1_N_65"
        sql = sql & ",tb1.N_41A as tb1_N_41A"
        sql = sql & ",tb1.N_42A as tb1_N_42A"
        sql = sql & ",tb1.N_43A as tb1_N_43A"
        sql = sql & ",tb1.N_44A as tb1_N_44A"
        sql = sql & ",tb1.N_82 as tb1_N_82"
        sql = sql & ",tb1.N_83 as tb1_N_83"
        sql = sql & ",tb1.N_84 as tb1_N_84"
        sql = sql & ",tb1.N_85 as tb1_N_85"
        sql = sql & ",tb1.N_900 as tb1_N_900"
        sql = sql & ",tb1.N_901 as tb1_N_901"
        sql = sql & ",tb1.N_902 as tb1_N_902"
        sql = sql & ",tb1.N_903 as tb1_N_903"
        sql = sql & ",tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.区分 as tb1_区分"
        sql = sql & ",tb1.N_102 as tb1_N_102"
        sql = sql & ",tb1.N_103 as tb1_N_103"
        sql = sql & ",tb1.N_104 as tb1_N_104"
        sql = sql & ",tb1.N_105 as tb1_N_105"
        sql = sql & ",tb1.N_111 as tb1_N_111"
        sql = sql & ",tb1.N_112 as tb1_N_112"
        sql = sql & ",tb1.N_113 as tb1_N_113"
        sql = sql & ",tb1.N_114 as tb1_N_114"
        sql = sql & ",tb1.N_115 as tb1_N_115"
        sql = sql & ",tb1.N_91A as tb1_N_91A"
        sql = sql & ",tb1.N_92A as tb1_N_92A"
        sql = sql & ",tb1.N_93A as tb1_N_93A"
        sql = sql & ",tb1.N_94A as tb1_N_94A"
        sql = sql & ",tb1.N_45A as tb1_N_45A"
        sql = sql & ",tb1.N_46A as tb1_N_46A"
        sql = sql & ",tb1.N_47A as tb1_N_47A"
        ' Unlike 別N印刷21 and 別N印刷31, this query goes straight from N_48A to N_61A.
        sql = sql & ",tb1.N_48A as tb1_N_48A"

        sql = sql & ",tb1.N_61A as tb1_N_61A"
        sql = sql & ",tb1.N_62A as tb1_N_62A"
        sql = sql & ",tb1.N_63A as tb1_N_63A"
        sql = sql & ",tb1.N_64A as tb1_N_64A"

        ' The Wareki columns match those in 別N印刷21: the base year plus five years after and five
        ' years before gﾈﾝﾄﾞ, each with spaces removed.
        sql = sql & ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        sql = sql & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", +1, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki1"
        sql = sql & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", +2, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki2"
        sql = sql & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", +3, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki3"
        sql = sql & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", +4, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki4"
        sql = sql & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", +5, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki5"

        sql = sql & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -1, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki01"
        sql = sql & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -2, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki02"
        sql = sql & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -3, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki03"
        sql = sql & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -4, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki04"
        sql = sql & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -5, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki05"

        sql = sql & ", hm1.TNM as hm1_TNM"
        sql = sql & ", hm1.HNM as hm1_HNM"
        sql = sql & ", tm1.TNM as tm1_TNM"
        sql = sql & ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        sql = sql & ", gm1.GENGO as gm1_GENGO"
        sql = sql & ", gm1.SDATE as gm1_SDATE"
        sql = sql & ", gm2.GENGO as gm2_GENGO"
        sql = sql & ", gm2.SDATE as gm2_SDATE"
        sql = sql & ", gm3.GENGO as gm3_GENGO"
        sql = sql & ", gm3.SDATE as gm3_SDATE"

        sql = sql & ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"
        ' Same rule as in 別N印刷21: insurer codes 1 to 299, 0 and 999 step back three months, and
        ' all others step back two.
        Dim hantei_stsuki As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        sql = sql & ",'" & hantei_stsuki & "' as stuki"


        sql = sql & " from 別表N as tb1"
        sql = sql & " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        sql = sql & " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        sql = sql & " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        sql = sql & " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        sql = sql & " left join GENGO as gm3 on gm3.SDATE <= '" & hantei_stsuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & hantei_stsuki.ToString("yyyyMMdd") & "'"

        ' The filter is identical to 別N印刷21, so both reports see the same rows and differ only in
        ' columns and layout.
        sql = sql & "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.HCD between 001 and 887   and   tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'   and   tb1.区分 =  " & gikbn1.ToString
        sql = sql & " ORDER BY tb1.hcd "
        sql = sql & ";"


        Try
            ' Errors are re-raised with the 別N印刷22 prefix, so the failing report can be told apart
            ' in the message.
            If PrintExec("別N印刷22", sql) = True Then
                w_return = True
            End If
        Catch ex As Exception
            Throw New Exception("別N印刷22" & ex.Message, ex)
        End Try

        Return w_return

    End Function


    ''' <summary>
    ''' Prints report 別N印刷31 over the same rows as 別N印刷21. It adds N_109A to N_116A and carries only
    ''' the base-year Wareki column.
    ''' </summary>
    Public Function 別N印刷31_Print() As Boolean

        Dim w_return As Boolean = False
        Dim sql As String = ""

        sql = "select "
        sql = sql & " tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.N_2 as tb1_N_2"
        sql = sql & ",tb1.N_3 as tb1_N_3"
        sql = sql & ",tb1.N_4 as tb1_N_4"
        sql = sql & ",tb1.N_5 as tb1_N_5"
        sql = sql & ",tb1.N_12 as tb1_N_12"
        sql = sql & ",tb1.N_13 as tb1_N_13"
        sql = sql & ",tb1.N_14 as tb1_N_14"
        sql = sql & ",tb1.N_15 as tb1_N_15"
        sql = sql & ",tb1.N_22 as tb1_N_22"
        sql = sql & ",tb1.N_23 as tb1_N_23"
        sql = sql & ",tb1.N_24 as tb1_N_24"
        sql = sql & ",tb1.N_25 as tb1_N_25"
        sql = sql & ",tb1.N_32 as tb1_N_32"
        sql = sql & ",tb1.N_33 as tb1_N_33"
        sql = sql & ",tb1.N_34 as tb1_N_34"
        sql = sql & ",tb1.N_35 as tb1_N_35"
        sql = sql & ",tb1.N_42 as tb1_N_42"
        sql = sql & ",tb1.N_43 as tb1_N_43"
        sql = sql & ",tb1.N_44 as tb1_N_44"
        sql = sql & ",tb1.N_45 as tb1_N_45"
        sql = sql & ",tb1.N_52 as tb1_N_52"
        sql = sql & ",tb1.N_53 as tb1_N_53"
        sql = sql & ",tb1.N_54 as tb1_N_54"
        sql = sql & ",tb1.N_55 as tb1_N_55"
        sql = sql & ",tb1.N_62 as tb1_N_62"
        sql = sql & ",tb1.N_63 as tb1_N_63"
        sql = sql & ",tb1.N_64 as tb1_N_64"
        sql = sql & ",tb1.N_65 as tb1_N_65"
        sql = sql & ",tb1.N_41A as tb1_N_41A"
        sql = sql & ",tb1.N_42A as tb1_N_42A"
        sql = sql & ",tb1.N_43A as tb1_N_43A"
        sql = sql & ",tb1.N_44A as tb1_N_44A"
        sql = sql & ",tb1.N_82 as tb1_N_82"
        sql = sql & ",tb1.N_83 as tb1_N_83"
        sql = sql & ",tb1.N_84 as tb1_N_84"
        sql = sql & ",tb1.N_85 as tb1_N_85"
        sql = sql & ",tb1.N_900 as tb1_N_900"
        sql = sql & ",tb1.N_901 as tb1_N_901"
        sql = sql & ",tb1.N_902 as tb1_N_902"
        sql = sql & ",tb1.N_903 as tb1_N_903"
        sql = sql & ",tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.区分 as tb1_区分"
        sql = sql & ",tb1.N_102 as tb1_N_102"
        sql = sql & ",tb1.N_103 as tb1_N_103"
        sql = sql & ",tb1.N_104 as tb1_N_104"
        sql = sql & ",tb1.N_105 as tb1_N_105"
        sql = sql & ",tb1.N_111 as tb1_N_111"
        sql = sql & ",tb1.N_112 as tb1_N_112"
        sql = sql & ",tb1.N_113 as tb1_N_113"
        sql = sql & ",tb1.N_114 as tb1_N_114"
        sql = sql & ",tb1.N_115 as tb1_N_115"
        sql = sql & ",tb1.N_91A as tb1_N_91A"
        sql = sql & ",tb1.N_92A as tb1_N_92A"
        sql = sql & ",tb1.N_93A as tb1_N_93A"
        sql = sql & ",tb1.N_94A as tb1_N_94A"
        sql = sql & ",tb1.N_45A as tb1_N_45A"
        sql = sql & ",tb1.N_46A as tb1_N_46A"
        sql = sql & ",tb1.N_47A as tb1_N_47A"
        sql = sql & ",tb1.N_48A as tb1_N_48A"

        ' Here the N_101A to N_107A block sits before N_61A, a different order than in 別N印刷21.
        ' Aliases are what the report reads, so the position in the list does not matter.
        sql = sql & ",tb1.N_101A as tb1_N_101A"
        sql = sql & ",tb1.N_102A as tb1_N_102A"
        sql = sql & ",tb1.N_103A as tb1_N_103A"
        sql = sql & ",tb1.N_104A as tb1_N_104A"
        sql = sql & ",tb1.N_105A as tb1_N_105A"
        sql = sql & ",tb1.N_106A as tb1_N_106A"
        sql = sql & ",tb1.N_107A as tb1_N_107A"

        sql = sql & ",tb1.N_61A as tb1_N_61A"
        sql = sql & ",tb1.N_62A as tb1_N_62A"
        sql = sql & ",tb1.N_63A as tb1_N_63A"
        sql = sql & ",tb1.N_64A as tb1_N_64A"

        ' Only this report selects N_109A to N_116A.
        sql = sql & ",tb1.N_109A as tb1_N_109A"
        sql = sql & ",tb1.N_110A as tb1_N_110A"
        sql = sql & ",tb1.N_111A as tb1_N_111A"
        sql = sql & ",tb1.N_112A as tb1_N_112A"
        sql = sql & ",tb1.N_113A as tb1_N_113A"
        sql = sql & ",tb1.N_114A as tb1_N_114A"
        sql = sql & ",tb1.N_115A as tb1_N_115A"
        sql = sql & ",tb1.N_116A as tb1_N_116A"


        ' Only the base-year era text is produced. There are no Wareki1 to Wareki05 columns, so a
        ' layout expecting them would not find them in this dataset.
        sql = sql & ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"

        sql = sql & ", hm1.TNM as hm1_TNM"
        sql = sql & ", hm1.HNM as hm1_HNM"
        sql = sql & ", tm1.TNM as tm1_TNM"
        sql = sql & ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        sql = sql & ", gm1.GENGO as gm1_GENGO"
        sql = sql & ", gm1.SDATE as gm1_SDATE"
        sql = sql & ", gm2.GENGO as gm2_GENGO"
        sql = sql & ", gm2.SDATE as gm2_SDATE"
        sql = sql & ", gm3.GENGO as gm3_GENGO"
        sql = sql & ", gm3.SDATE as gm3_SDATE"

        sql = sql & ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"
        ' The look-back month is computed the same way as in the other two methods and feeds both
        ' the stuki column and the gm3 join.
        Dim hantei_stsuki As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        sql = sql & ",'" & hantei_stsuki & "' as stuki"


        sql = sql & " from 別表N as tb1"
        sql = sql & " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        sql = sql & " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        sql = sql & " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        sql = sql & " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        sql = sql & " left join GENGO as gm3 on gm3.SDATE <= '" & hantei_stsuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & hantei_stsuki.ToString("yyyyMMdd") & "'"

        ' The filter is unchanged from the other two reports. An insurer code above 887 yields an
        ' empty result here as well.
        sql = sql & "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.HCD between 001 and 887   and   tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'   and   tb1.区分 =  " & gikbn1.ToString

        sql = sql & " ORDER BY tb1.hcd "
        sql = sql & ";"


        Try
            ' The success flag comes solely from PrintExec's return value. An exception from
            ' PrintExec goes to the Catch below, which re-raises it with the 別N印刷31 prefix instead
            ' of returning False.
            If PrintExec("別N印刷31", sql) = True Then
                w_return = True
            End If
        Catch ex As Exception
            Throw New Exception("別N印刷31" & ex.Message, ex)
        End Try

        ' False here means PrintExec returned something other than True. Failures that throw never
        ' reach this line.
        Return w_return


    End Function


End Class
End Namespace
