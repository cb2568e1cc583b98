' Builds and submits two annual print jobs over the 別表V年 table, one row set per prefecture,
' insurer, fiscal year and category. Each method builds one SQL string column by column and adds
' era-formatted year labels and a category name as literal columns. It joins the insurer,
' prefecture and three GENGO era lookups, then passes the text to PrintExec under a fixed report
' name. Both methods read the shared page fields gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ and
' gikbn1 and the cm helper, so these must be set before either is called. The two queries share
' their joins, filters and ordering, and 別V印刷年12 selects a narrower column list.
Imports KLTAN13.StaticClass
Imports System.Drawing.Printing

Namespace KLTAN13
Partial Public Class ClsPrint
    Inherits System.Web.UI.Page


#Region "別表V"

    ''' <summary>
    ''' Returns True only when PrintExec reports success, and False when PrintExec returns False.
    ''' Every column is aliased with its source prefix (tb1_, hm1_, tm1_, gm1_ and so on), and those
    ''' aliases are the column names the query hands back through PrintExec, so renaming one changes
    ''' what the report receives.
    ''' </summary>
    Public Function 別V印刷年11_Print() As Boolean
        Dim bln As Boolean = False

        Dim Cmd As String = ""

        '別表V
        Cmd = "select "
        Cmd &= " tb1.TUKI as tb1_TUKI"
        Cmd &= ",tb1.TCD as tb1_TCD"
        Cmd &= ",tb1.HCD as tb1_HCD"

        Cmd &= ",tb1.V_901 as tb1_V_901"
        Cmd &= ",tb1.V_902 as tb1_V_902"
        Cmd &= ",tb1.V_903 as tb1_V_903"

        Cmd &= ",tb1.V_1 as tb1_V_1"
        Cmd &= ",tb1.V_3 as tb1_V_3"
        Cmd &= ",tb1.V_4 as tb1_V_4"
        Cmd &= ",tb1.V_5 as tb1_V_5"
        ' V_111 and the other 1xx columns that close each group (V_113 through V_127) appear only
        ' in this query. So do V_304, V_95A, V_97A and V_98A; 別V印刷年12 omits all of them.
        Cmd &= ",tb1.V_111 as tb1_V_111"

        Cmd &= ",tb1.V_6 as tb1_V_6"
        Cmd &= ",tb1.V_12 as tb1_V_12"
        Cmd &= ",tb1.V_14 as tb1_V_14"
        Cmd &= ",tb1.V_15 as tb1_V_15"
        Cmd &= ",tb1.V_16 as tb1_V_16"
        Cmd &= ",tb1.V_113 as tb1_V_113"

        Cmd &= ",tb1.V_17 as tb1_V_17"
        Cmd &= ",tb1.V_23 as tb1_V_23"
        Cmd &= ",tb1.V_25 as tb1_V_25"
        Cmd &= ",tb1.V_26 as tb1_V_26"
        Cmd &= ",tb1.V_27 as tb1_V_27"
        Cmd &= ",tb1.V_115 as tb1_V_115"

        Cmd &= ",tb1.V_28 as tb1_V_28"
        Cmd &= ",tb1.V_34 as tb1_V_34"
        Cmd &= ",tb1.V_36 as tb1_V_36"
        Cmd &= ",tb1.V_37 as tb1_V_37"
        Cmd &= ",tb1.V_38 as tb1_V_38"
        Cmd &= ",tb1.V_117 as tb1_V_117"

        Cmd &= ",tb1.V_39 as tb1_V_39"
        Cmd &= ",tb1.V_45 as tb1_V_45"
        Cmd &= ",tb1.V_47 as tb1_V_47"
        Cmd &= ",tb1.V_48 as tb1_V_48"
        Cmd &= ",tb1.V_49 as tb1_V_49"
        Cmd &= ",tb1.V_119 as tb1_V_119"

        Cmd &= ",tb1.V_50 as tb1_V_50"
        Cmd &= ",tb1.V_56 as tb1_V_56"
        Cmd &= ",tb1.V_58 as tb1_V_58"
        Cmd &= ",tb1.V_59 as tb1_V_59"
        Cmd &= ",tb1.V_60 as tb1_V_60"
        Cmd &= ",tb1.V_121 as tb1_V_121"

        Cmd &= ",tb1.V_61 as tb1_V_61"
        Cmd &= ",tb1.V_67 as tb1_V_67"
        Cmd &= ",tb1.V_69 as tb1_V_69"
        Cmd &= ",tb1.V_70 as tb1_V_70"
        Cmd &= ",tb1.V_71 as tb1_V_71"
        Cmd &= ",tb1.V_123 as tb1_V_123"

        Cmd &= ",tb1.V_72 as tb1_V_72"

        Cmd &= ",tb1.V_51A as tb1_V_51A"
        Cmd &= ",tb1.V_52A as tb1_V_52A"
        Cmd &= ",tb1.V_53A as tb1_V_53A"
        Cmd &= ",tb1.V_54A as tb1_V_54A"
        Cmd &= ",tb1.V_55A as tb1_V_55A"

        Cmd &= ",tb1.V_89 as tb1_V_89"
        Cmd &= ",tb1.V_91 as tb1_V_91"
        Cmd &= ",tb1.V_92 as tb1_V_92"
        Cmd &= ",tb1.V_93 as tb1_V_93"
        Cmd &= ",tb1.V_127 as tb1_V_127"

        Cmd &= ",tb1.V_94 as tb1_V_94"

        Cmd &= ",tb1.V_300 as tb1_V_300"
        Cmd &= ",tb1.V_301 as tb1_V_301"
        Cmd &= ",tb1.V_302 as tb1_V_302"
        Cmd &= ",tb1.V_303 as tb1_V_303"
        Cmd &= ",tb1.V_304 as tb1_V_304"
        Cmd &= ",tb1.V_305 as tb1_V_305"
        Cmd &= ",tb1.区分 as tb1_区分"

        Cmd &= ",tb1.V_91A as tb1_V_91A"
        Cmd &= ",tb1.V_92A as tb1_V_92A"
        Cmd &= ",tb1.V_93A as tb1_V_93A"
        Cmd &= ",tb1.V_94A as tb1_V_94A"
        Cmd &= ",tb1.V_95A as tb1_V_95A"
        Cmd &= ",tb1.V_96A as tb1_V_96A"
        Cmd &= ",tb1.V_97A as tb1_V_97A"
        Cmd &= ",tb1.V_98A as tb1_V_98A"

        Cmd &= ",tb1.V_56A as tb1_V_56A"
        Cmd &= ",tb1.V_57A as tb1_V_57A"
        Cmd &= ",tb1.V_58A as tb1_V_58A"
        Cmd &= ",tb1.V_59A as tb1_V_59A"
        Cmd &= ",tb1.V_60A as tb1_V_60A"

        Cmd &= ",tb1.NENDO as tb1_NENDO"
        'ここにﾌﾟﾘﾝﾄ時用の変数を12個定義する
        Cmd &= ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"  'P1、P2 年月日
        ' Only the base-year label uses GetWareki, while the ten offset labels use GetWarekiR.
        ' Spaces are stripped and each result is quoted as a string literal, so it arrives as a
        ' constant column repeated on every row.
        Cmd &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"  'P1、P2 年月日
        Cmd &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"  'P1、P2 年月日
        Cmd &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"  'P1、P2 年月日
        Cmd &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"  'P1、P2 年月日
        Cmd &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"  'P1、P2 年月日
        ' Negative offsets give the earlier years. DateAdd with "yyyy" shifts the calendar year
        ' and keeps month and day, so for gﾈﾝﾄﾞ in year N, Wareki03 is built from year N-3 and
        ' Wareki3 from N+3.
        Cmd &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"  'P1、P2 年月日
        Cmd &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"  'P1、P2 年月日
        Cmd &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"  'P1、P2 年月日
        Cmd &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"  'P1、P2 年月日
        Cmd &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"  'P1、P2 年月日
        Cmd &= ", hm1.TNM as hm1_TNM"
        Cmd &= ", hm1.HNM as hm1_HNM"
        Cmd &= ", tm1.TNM as tm1_TNM"
        ' Shows the insurer's old code when it is greater than zero, otherwise the current code,
        ' as three digits with FM suppressing sign padding. For example, oldhcd 7 gives 007, and
        ' oldhcd 0 with hcd 42 gives 042. A null oldhcd makes the comparison unknown, so it falls
        ' to hcd.
        Cmd &= ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        ' gm1, gm2 and gm3 hold the era covering the fiscal year, the year-month and the start
        ' month _stuki. When no GENGO row covers a date, the left join leaves that pair of columns
        ' null.
        Cmd &= ", gm1.GENGO as gm1_GENGO"
        Cmd &= ", gm1.SDATE as gm1_SDATE"
        Cmd &= ", gm2.GENGO as gm2_GENGO"
        Cmd &= ", gm2.SDATE as gm2_SDATE"
        Cmd &= ", gm3.GENGO as gm3_GENGO"
        Cmd &= ", gm3.SDATE as gm3_SDATE"
        'P1
        Cmd &= ",'" & Me.cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"
        ' Start month: insurer numbers 1 to 299, 0 and 999 step back three months from gﾈﾝｹﾞﾂ, and
        ' any other number steps back two. VB's And binds tighter than Or, so the test reads (1 to
        ' 299) Or 0 Or 999; insurer 150 steps back three months and insurer 500 steps back two.
        ' IIf evaluates both DateAdd calls before choosing, and its Object result is converted to
        ' Date on assignment.
        Dim _stuki As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' The Date goes through the default string conversion, so this literal follows the current
        ' culture's date format, unlike the yyyyMMdd text used in the era joins.
        Cmd &= ",'" & _stuki & "' as stuki"  'P1、P2 年月日

        ' The left joins keep every matching 別表V年 row even when no insurer, prefecture or era row
        ' is found; those columns then come back null.
        Cmd &= " from 別表V年 as tb1"
        Cmd &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        Cmd &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' The era is matched by range. Dates are written as yyyyMMdd, which sorts in date order,
        ' so the string comparisons pick the era whose SDATE–EDATE span contains the date,
        ' provided those columns hold the same format. If two GENGO rows cover one date, each tb1
        ' row repeats once per match.
        Cmd &= " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        Cmd &= " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        Cmd &= " left join GENGO as gm3 on gm3.SDATE <= '" & _stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & _stuki.ToString("yyyyMMdd") & "'"
        Cmd &= "  where tb1.TCD = " & " " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " "
        Cmd &= "  and   tb1.HCD = " & " " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " "
        ' Both this range and the equality above must hold, so rows come back only when
        ' gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ is between 1 and 887. The leading zeros are plain numeric literals.
        Cmd &= "  and   tb1.HCD between 001 and 887 "
        ' gﾈﾝﾄﾞ is quoted using its default Date-to-string form, so NENDO must be stored in that
        ' same text form for rows to match.
        Cmd &= "  and   tb1.NENDO = " & " '" & gﾈﾝﾄﾞ & "' "
        Cmd &= "  and   tb1.区分 = " & " " & gikbn1.ToString

        Cmd &= " ORDER BY tb1.hcd "
        Cmd &= ";"

        Try
            ' The first argument names the report for PrintExec and is repeated in the error
            ' message below, so both must change together if the report is renamed.
            If PrintExec("別V印刷年11", Cmd) Then
                bln = True
            End If
        Catch ex As Exception
            ' Puts the report name directly before the original message with no separator, and
            ' keeps the caught exception as InnerException.
            Throw New Exception("別V印刷年11" & ex.Message, ex)
        End Try
        Return bln
    End Function
    ''' <summary>
    ''' Uses the same flow as 別V印刷年11, with the same joins, filters, era labels and start-month
    ''' rule. Only the select list is narrower and the report name differs, so a change to the
    ''' shared parts must be made in both methods.
    ''' </summary>
    Public Function 別V印刷年12_Print() As Boolean
        Dim bln As Boolean = False

        Dim Cmd As String = ""
        '別表V
        Cmd = "select "
        Cmd &= " tb1.TUKI as tb1_TUKI"
        Cmd &= ",tb1.TCD as tb1_TCD"
        Cmd &= ",tb1.HCD as tb1_HCD"

        Cmd &= ",tb1.V_901 as tb1_V_901"
        Cmd &= ",tb1.V_902 as tb1_V_902"
        Cmd &= ",tb1.V_903 as tb1_V_903"

        Cmd &= ",tb1.V_1 as tb1_V_1"
        Cmd &= ",tb1.V_3 as tb1_V_3"
        Cmd &= ",tb1.V_4 as tb1_V_4"
        Cmd &= ",tb1.V_5 as tb1_V_5"

        Cmd &= ",tb1.V_6 as tb1_V_6"
        Cmd &= ",tb1.V_12 as tb1_V_12"
        Cmd &= ",tb1.V_14 as tb1_V_14"
        Cmd &= ",tb1.V_15 as tb1_V_15"
        Cmd &= ",tb1.V_16 as tb1_V_16"

        Cmd &= ",tb1.V_17 as tb1_V_17"
        Cmd &= ",tb1.V_23 as tb1_V_23"
        Cmd &= ",tb1.V_25 as tb1_V_25"
        Cmd &= ",tb1.V_26 as tb1_V_26"
        Cmd &= ",tb1.V_27 as tb1_V_27"

        Cmd &= ",tb1.V_28 as tb1_V_28"
        Cmd &= ",tb1.V_34 as tb1_V_34"
        Cmd &= ",tb1.V_36 as tb1_V_36"
        Cmd &= ",tb1.V_37 as tb1_V_37"
        Cmd &= ",tb1.V_38 as tb1_V_38"

        Cmd &= ",tb1.V_39 as tb1_V_39"
        Cmd &= ",tb1.V_45 as tb1_V_45"
        Cmd &= ",tb1.V_47 as tb1_V_47"
        Cmd &= ",tb1.V_48 as tb1_V_48"
        Cmd &= ",tb1.V_49 as tb1_V_49"

        Cmd &= ",tb1.V_50 as tb1_V_50"
        Cmd &= ",tb1.V_56 as tb1_V_56"
        Cmd &= ",tb1.V_58 as tb1_V_58"
        Cmd &= ",tb1.V_59 as tb1_V_59"
        Cmd &= ",tb1.V_60 as tb1_V_60"

        Cmd &= ",tb1.V_61 as tb1_V_61"
        Cmd &= ",tb1.V_67 as tb1_V_67"
        Cmd &= ",tb1.V_69 as tb1_V_69"
        Cmd &= ",tb1.V_70 as tb1_V_70"
        Cmd &= ",tb1.V_71 as tb1_V_71"


        Cmd &= ",tb1.V_72 as tb1_V_72"

        Cmd &= ",tb1.V_51A as tb1_V_51A"
        Cmd &= ",tb1.V_52A as tb1_V_52A"
        Cmd &= ",tb1.V_53A as tb1_V_53A"
        Cmd &= ",tb1.V_54A as tb1_V_54A"
        Cmd &= ",tb1.V_55A as tb1_V_55A"

        Cmd &= ",tb1.V_89 as tb1_V_89"
        Cmd &= ",tb1.V_91 as tb1_V_91"
        Cmd &= ",tb1.V_92 as tb1_V_92"
        Cmd &= ",tb1.V_93 as tb1_V_93"

        Cmd &= ",tb1.V_94 as tb1_V_94"

        Cmd &= ",tb1.V_300 as tb1_V_300"
        Cmd &= ",tb1.V_301 as tb1_V_301"
        Cmd &= ",tb1.V_302 as tb1_V_302"
        Cmd &= ",tb1.V_303 as tb1_V_303"
        ' V_304 is not selected here, so after V_303 the next column is V_305.
        Cmd &= ",tb1.V_305 as tb1_V_305"
        Cmd &= ",tb1.区分 as tb1_区分"


        Cmd &= ",tb1.V_91A as tb1_V_91A"
        Cmd &= ",tb1.V_92A as tb1_V_92A"
        Cmd &= ",tb1.V_93A as tb1_V_93A"
        Cmd &= ",tb1.V_94A as tb1_V_94A"
        ' Of the A-suffixed 9x columns, only V_91A to V_94A and V_96A are selected in this method.
        Cmd &= ",tb1.V_96A as tb1_V_96A"

        Cmd &= ",tb1.V_56A as tb1_V_56A"
        Cmd &= ",tb1.V_57A as tb1_V_57A"
        Cmd &= ",tb1.V_58A as tb1_V_58A"
        Cmd &= ",tb1.V_59A as tb1_V_59A"
        Cmd &= ",tb1.V_60A as tb1_V_60A"

        Cmd &= ",tb1.NENDO as tb1_NENDO"
        'ここにﾌﾟﾘﾝﾄ時用の変数を12個定義する
        Cmd &= ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"  'P1、P2 年月日
        Cmd &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"  'P1、P2 年月日
        Cmd &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"  'P1、P2 年月日
        Cmd &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"  'P1、P2 年月日
        Cmd &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"  'P1、P2 年月日
        Cmd &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"  'P1、P2 年月日
        Cmd &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"  'P1、P2 年月日
        Cmd &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"  'P1、P2 年月日
        Cmd &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"  'P1、P2 年月日
        Cmd &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"  'P1、P2 年月日
        Cmd &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"  'P1、P2 年月日
        Cmd &= ", hm1.TNM as hm1_TNM"
        Cmd &= ", hm1.HNM as hm1_HNM"
        Cmd &= ", tm1.TNM as tm1_TNM"
        Cmd &= ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        Cmd &= ", gm1.GENGO as gm1_GENGO"
        Cmd &= ", gm1.SDATE as gm1_SDATE"
        Cmd &= ", gm2.GENGO as gm2_GENGO"
        Cmd &= ", gm2.SDATE as gm2_SDATE"
        Cmd &= ", gm3.GENGO as gm3_GENGO"
        Cmd &= ", gm3.SDATE as gm3_SDATE"
        'P1
        Cmd &= ",'" & Me.cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"
        ' Same start-month rule as in 別V印刷年11: three months back for insurer numbers 1 to 299, 0
        ' or 999, and two months back otherwise. Both copies must be kept identical.
        Dim _stuki As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        Cmd &= ",'" & _stuki & "' as stuki"  'P1、P2 年月日

        Cmd &= " from 別表V年 as tb1"
        Cmd &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        Cmd &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        Cmd &= " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        Cmd &= " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        Cmd &= " left join GENGO as gm3 on gm3.SDATE <= '" & _stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & _stuki.ToString("yyyyMMdd") & "'"
        Cmd &= "  where tb1.TCD = " & " " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " "
        Cmd &= "  and   tb1.HCD = " & " " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " "
        Cmd &= "  and   tb1.HCD between 001 and 887 "
        Cmd &= "  and   tb1.NENDO = " & " '" & gﾈﾝﾄﾞ & "' "
        Cmd &= "  and   tb1.区分 = " & " " & gikbn1.ToString

        Cmd &= " ORDER BY tb1.hcd "
        Cmd &= ";"

        Try
            ' Success depends only on PrintExec's result under the 別V印刷年12 name, and any exception
            ' is rethrown with that name prefixed.
            If PrintExec("別V印刷年12", Cmd) Then
                bln = True
            End If
        Catch ex As Exception
            Throw New Exception("別V印刷年12" & ex.Message, ex)
        End Try

        Return bln
    End Function
#End Region

End Class
End Namespace
