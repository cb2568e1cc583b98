' Builds and runs three report queries over table 別表V, each for a single TCD, HCD, month, year and
' 区分 read from class-level fields that must be set before the call. Each method concatenates a
' SELECT of its tb1 columns, constant columns computed in VB (Wareki text, 区分名 and a stuki date),
' joined master names and GENGO rows. It then hands the SQL and a report name to PrintExec. The
' methods differ only in which tb1 columns they select, whether offset-year Wareki columns are
' added, and the report name passed on. Each returns True only when PrintExec does, and rethrows
' failures with the report name prefixed.
Namespace KLTAN13
Partial Public Class ClsPrint
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Report 別V印刷22 selects the base tb1 column set plus eleven Wareki columns covering gﾈﾝﾄﾞ and
    ''' five years either side. It reads gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ and gikbn1, so
    ''' those must already hold the wanted selection when it is called.
    ''' </summary>
    Public Function 別V印刷22_Print() As Boolean
        Dim rtn As Boolean = False
        Dim SQLtext As String = ""

        'SQL文の設定
        SQLtext = "select "
        ' Each tb1 column is aliased tb1_<column>, matching the hm1_, tm1_ and gmN_ prefixes
        ' below, so same-named columns from different tables (TNM in both hm1 and tm1) stay
        ' distinct in the result.
        SQLtext &= " tb1.TUKI as tb1_TUKI"
        SQLtext &= ",tb1.NENDO as tb1_NENDO"
        SQLtext &= ",tb1.TUKI as tb1_TUKI"
        SQLtext &= ",tb1.TCD as tb1_TCD"
        SQLtext &= ",tb1.HCD as tb1_HCD"
        SQLtext &= ",tb1.V_900 as tb1_V_900"
        SQLtext &= ",tb1.V_901 as tb1_V_901"
        SQLtext &= ",tb1.V_902 as tb1_V_902"
        SQLtext &= ",tb1.V_903 as tb1_V_903"
        SQLtext &= ",tb1.V_1 as tb1_V_1"
        SQLtext &= ",tb1.V_3 as tb1_V_3"
        SQLtext &= ",tb1.V_4 as tb1_V_4"
        SQLtext &= ",tb1.V_5 as tb1_V_5"
        SQLtext &= ",tb1.V_6 as tb1_V_6"
        SQLtext &= ",tb1.V_12 as tb1_V_12"
        SQLtext &= ",tb1.V_14 as tb1_V_14"
        SQLtext &= ",tb1.V_15 as tb1_V_15"
        SQLtext &= ",tb1.V_16 as tb1_V_16"
        SQLtext &= ",tb1.V_17 as tb1_V_17"
        SQLtext &= ",tb1.V_23 as tb1_V_23"
        SQLtext &= ",tb1.V_25 as tb1_V_25"
        SQLtext &= ",tb1.V_26 as tb1_V_26"
        SQLtext &= ",tb1.V_27 as tb1_V_27"
        SQLtext &= ",tb1.V_28 as tb1_V_28"
        SQLtext &= ",tb1.V_34 as tb1_V_34"
        SQLtext &= ",tb1.V_36 as tb1_V_36"
        SQLtext &= ",tb1.V_37 as tb1_V_37"
        SQLtext &= ",tb1.V_38 as tb1_V_38"
        SQLtext &= ",tb1.V_39 as tb1_V_39"
        SQLtext &= ",tb1.V_45 as tb1_V_45"
        SQLtext &= ",tb1.V_47 as tb1_V_47"
        SQLtext &= ",tb1.V_48 as tb1_V_48"
        SQLtext &= ",tb1.V_49 as tb1_V_49"
        SQLtext &= ",tb1.V_50 as tb1_V_50"
        SQLtext &= ",tb1.V_56 as tb1_V_56"
        SQLtext &= ",tb1.V_58 as tb1_V_58"
        SQLtext &= ",tb1.V_59 as tb1_V_59"
        SQLtext &= ",tb1.V_60 as tb1_V_60"
        SQLtext &= ",tb1.V_61 as tb1_V_61"
        SQLtext &= ",tb1.V_67 as tb1_V_67"
        SQLtext &= ",tb1.V_69 as tb1_V_69"
        SQLtext &= ",tb1.V_70 as tb1_V_70"
        SQLtext &= ",tb1.V_71 as tb1_V_71"
        SQLtext &= ",tb1.V_72 as tb1_V_72"
        SQLtext &= ",tb1.V_51A as tb1_V_51A"
        SQLtext &= ",tb1.V_52A as tb1_V_52A"
        SQLtext &= ",tb1.V_53A as tb1_V_53A"
        SQLtext &= ",tb1.V_54A as tb1_V_54A"
        SQLtext &= ",tb1.V_55A as tb1_V_55A"
        SQLtext &= ",tb1.V_89 as tb1_V_89"
        SQLtext &= ",tb1.V_91 as tb1_V_91"
        SQLtext &= ",tb1.V_92 as tb1_V_92"
        SQLtext &= ",tb1.V_93 as tb1_V_93"
        SQLtext &= ",tb1.V_94 as tb1_V_94"
        SQLtext &= ",tb1.V_300 as tb1_V_300"
        SQLtext &= ",tb1.V_301 as tb1_V_301"
        SQLtext &= ",tb1.V_302 as tb1_V_302"
        SQLtext &= ",tb1.V_303 as tb1_V_303"
        SQLtext &= ",tb1.V_305 as tb1_V_305"
        SQLtext &= ",tb1.区分 as tb1_区分"
        SQLtext &= ",tb1.V_91A as tb1_V_91A"
        SQLtext &= ",tb1.V_92A as tb1_V_92A"
        SQLtext &= ",tb1.V_93A as tb1_V_93A"
        SQLtext &= ",tb1.V_94A as tb1_V_94A"
        SQLtext &= ",tb1.V_96A as tb1_V_96A"
        SQLtext &= ",tb1.V_56A as tb1_V_56A"
        SQLtext &= ",tb1.V_57A as tb1_V_57A"
        SQLtext &= ",tb1.V_58A as tb1_V_58A"
        SQLtext &= ",tb1.V_59A as tb1_V_59A"
        SQLtext &= ",tb1.V_60A as tb1_V_60A"
        SQLtext &= ",tb1.V_61A as tb1_V_61A"
        SQLtext &= ",tb1.V_62A as tb1_V_62A"
        SQLtext &= ",tb1.V_63A as tb1_V_63A"
        SQLtext &= ",tb1.V_64A as tb1_V_64A"
        SQLtext &= ",tb1.V_65A as tb1_V_65A"

        ' Year-dependent text is computed in VB, stripped of every space and embedded as a quoted
        ' literal, so the same value repeats on every returned row. The base year uses GetWareki;
        ' the offset years use GetWarekiR.
        SQLtext &= ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        ' DateAdd with "yyyy" shifts gﾈﾝﾄﾞ by whole years, so Wareki1 to Wareki5 are built from
        ' one to five years later and Wareki01 to Wareki05 from one to five years earlier. For
        ' example, Wareki02 comes from gﾈﾝﾄﾞ minus two years.
        SQLtext &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        SQLtext &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        SQLtext &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        SQLtext &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        SQLtext &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"
        SQLtext &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        SQLtext &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        SQLtext &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        SQLtext &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        SQLtext &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"

        SQLtext &= ", hm1.TNM as hm1_TNM"
        SQLtext &= ", hm1.HNM as hm1_HNM"
        SQLtext &= ", tm1.TNM as tm1_TNM"
        ' hm1_hcd prefers oldhcd when it is positive and otherwise uses hcd, rendered as three
        ' zero-padded digits with FM suppressing the sign space. An oldhcd of 12 gives '012'; an
        ' oldhcd of 0 or null with hcd 5 gives '005'. With no matching hm1 row both are null, and
        ' so is hm1_hcd.
        SQLtext &= ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        ' gm1, gm2 and gm3 are the GENGO rows whose period covers gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ and stuki
        ' respectively, as set by the joins below.
        SQLtext &= ", gm1.GENGO as gm1_GENGO"
        SQLtext &= ", gm1.SDATE as gm1_SDATE"
        SQLtext &= ", gm2.GENGO as gm2_GENGO"
        SQLtext &= ", gm2.SDATE as gm2_SDATE"
        SQLtext &= ", gm3.GENGO as gm3_GENGO"
        SQLtext &= ", gm3.SDATE as gm3_SDATE"

        ' The 区分 name is resolved in VB from gikbn1 and gﾈﾝｹﾞﾂ and embedded as a constant column
        ' rather than joined from a table.
        SQLtext &= ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"

        ' VB's And binds tighter than Or, so the first branch applies when gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ is in
        ' 1..299, is 0 or is 999; stuki is then gﾈﾝｹﾞﾂ minus three months, otherwise minus two.
        ' For a gﾈﾝｹﾞﾂ in month 5, number 150 gives month 2 and number 300 gives month 3. IIf
        ' evaluates both DateAdd calls before choosing.
        Dim stuki As DateTime = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' stuki enters the select list through VB's implicit DateTime-to-String conversion, so its
        ' text follows the current culture, unlike the yyyyMMdd form it takes in the gm3 join.
        SQLtext &= ",'" & stuki & "' as stuki"

        SQLtext &= " from 別表V as tb1"
        ' Left joins keep every filtered 別表V row even when no 保険者マスタ or 都道府県ﾏｽﾀ row matches; the
        ' name columns then come back null. hm1 matches on both TCD and HCD, while tm1 matches on
        ' TCD alone.
        SQLtext &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        SQLtext &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        ' No GENGO join is linked to tb1. Each one attaches the rows whose SDATE..EDATE range,
        ' inclusive at both ends, contains the given date, written as an 8-digit yyyyMMdd literal
        ' whose text order follows date order. If no row covers the date, the gmN columns are
        ' null; if two rows cover it, each result row repeats once per match.
        SQLtext &= " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        SQLtext &= " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        SQLtext &= " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"

        ' Restricts the result to one TCD, HCD, month, year and 区分. Numbers are inserted bare, and
        ' gﾈﾝｹﾞﾂ and gﾈﾝﾄﾞ are quoted through implicit conversion. Because HCD must also lie
        ' between 1 and 887 (001 is simply the number 1), a gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ outside that range
        ' returns no rows.
        SQLtext &= "  where tb1.TCD = " & " " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & " " & "  and " & "  tb1.HCD = " & " " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & " " & "  and " & "  tb1.HCD between 001 and 887 " & "  and " & "  tb1.TUKI = " & " " & "'" & gﾈﾝｹﾞﾂ & "'" & " " & "  and " & "  tb1.NENDO = " & " " & "'" & gﾈﾝﾄﾞ & "'" & " " & "  and " & "  tb1.区分 = " & " " & gikbn1.ToString()
        SQLtext &= " ORDER BY tb1.hcd "
        SQLtext &= ";"

        Try
            ' rtn stays False unless PrintExec returns True for this report name and SQL. An
            ' exception does not produce False; it is rethrown below.
            If PrintExec("別V印刷22", SQLtext) Then
                rtn = True
            End If
        Catch ex As Exception
            ' The report name is prefixed straight onto the message with no separator, and the
            ' original exception is kept as InnerException so its type and stack trace survive.
            Throw New Exception("別V印刷22" + ex.Message, ex)
        End Try

        Return rtn
    End Function

    ''' <summary>
    ''' Report 別V印刷31 uses the same filters, joins, stuki and 区分名 as 別V印刷22 but only the base-year
    ''' Wareki. Its wider tb1 list adds V_111 to V_127 at odd numbers, V_304, V_95A, V_97A, V_98A,
    ''' V_118A and V_121A to V_130A.
    ''' </summary>
    Public Function 別V印刷31_Print() As Boolean
        Dim rtn As Boolean = False
        Dim SQLtext As String = ""

        'SQL文の設定
        SQLtext = "select "
        SQLtext &= " tb1.TUKI as tb1_TUKI"
        SQLtext &= ",tb1.NENDO as tb1_NENDO"
        SQLtext &= ",tb1.TUKI as tb1_TUKI"
        SQLtext &= ",tb1.TCD as tb1_TCD"
        SQLtext &= ",tb1.HCD as tb1_HCD"
        SQLtext &= ",tb1.V_900 as tb1_V_900"
        SQLtext &= ",tb1.V_901 as tb1_V_901"
        SQLtext &= ",tb1.V_902 as tb1_V_902"
        SQLtext &= ",tb1.V_903 as tb1_V_903"
        SQLtext &= ",tb1.V_1 as tb1_V_1"
        SQLtext &= ",tb1.V_3 as tb1_V_3"
        SQLtext &= ",tb1.V_4 as tb1_V_4"
        SQLtext &= ",tb1.V_5 as tb1_V_5"
        ' The extra columns are interleaved (V_111 sits between V_5 and V_6), so result positions
        ' differ from 別V印刷22 even for shared fields; only the aliases stay the same.
        SQLtext &= ",tb1.V_111 as tb1_V_111"
        SQLtext &= ",tb1.V_6 as tb1_V_6"
        SQLtext &= ",tb1.V_12 as tb1_V_12"
        SQLtext &= ",tb1.V_14 as tb1_V_14"
        SQLtext &= ",tb1.V_15 as tb1_V_15"
        SQLtext &= ",tb1.V_16 as tb1_V_16"
        SQLtext &= ",tb1.V_113 as tb1_V_113"
        SQLtext &= ",tb1.V_17 as tb1_V_17"
        SQLtext &= ",tb1.V_23 as tb1_V_23"
        SQLtext &= ",tb1.V_25 as tb1_V_25"
        SQLtext &= ",tb1.V_26 as tb1_V_26"
        SQLtext &= ",tb1.V_27 as tb1_V_27"
        SQLtext &= ",tb1.V_115 as tb1_V_115"
        SQLtext &= ",tb1.V_28 as tb1_V_28"
        SQLtext &= ",tb1.V_34 as tb1_V_34"
        SQLtext &= ",tb1.V_36 as tb1_V_36"
        SQLtext &= ",tb1.V_37 as tb1_V_37"
        SQLtext &= ",tb1.V_38 as tb1_V_38"
        SQLtext &= ",tb1.V_117 as tb1_V_117"
        SQLtext &= ",tb1.V_39 as tb1_V_39"
        SQLtext &= ",tb1.V_45 as tb1_V_45"
        SQLtext &= ",tb1.V_47 as tb1_V_47"
        SQLtext &= ",tb1.V_48 as tb1_V_48"
        SQLtext &= ",tb1.V_49 as tb1_V_49"
        SQLtext &= ",tb1.V_119 as tb1_V_119"
        SQLtext &= ",tb1.V_50 as tb1_V_50"
        SQLtext &= ",tb1.V_56 as tb1_V_56"
        SQLtext &= ",tb1.V_58 as tb1_V_58"
        SQLtext &= ",tb1.V_59 as tb1_V_59"
        SQLtext &= ",tb1.V_60 as tb1_V_60"
        SQLtext &= ",tb1.V_121 as tb1_V_121"
        SQLtext &= ",tb1.V_61 as tb1_V_61"
        SQLtext &= ",tb1.V_67 as tb1_V_67"
        SQLtext &= ",tb1.V_69 as tb1_V_69"
        SQLtext &= ",tb1.V_70 as tb1_V_70"
        SQLtext &= ",tb1.V_71 as tb1_V_71"
        SQLtext &= ",tb1.V_123 as tb1_V_123"
        SQLtext &= ",tb1.V_72 as tb1_V_72"
        SQLtext &= ",tb1.V_51A as tb1_V_51A"
        SQLtext &= ",tb1.V_52A as tb1_V_52A"
        SQLtext &= ",tb1.V_53A as tb1_V_53A"
        SQLtext &= ",tb1.V_54A as tb1_V_54A"
        SQLtext &= ",tb1.V_55A as tb1_V_55A"
        SQLtext &= ",tb1.V_89 as tb1_V_89"
        SQLtext &= ",tb1.V_91 as tb1_V_91"
        SQLtext &= ",tb1.V_92 as tb1_V_92"
        SQLtext &= ",tb1.V_93 as tb1_V_93"
        SQLtext &= ",tb1.V_127 as tb1_V_127"
        SQLtext &= ",tb1.V_94 as tb1_V_94"
        SQLtext &= ",tb1.V_300 as tb1_V_300"
        SQLtext &= ",tb1.V_301 as tb1_V_301"
        SQLtext &= ",tb1.V_302 as tb1_V_302"
        SQLtext &= ",tb1.V_303 as tb1_V_303"
        SQLtext &= ",tb1.V_304 as tb1_V_304"
        SQLtext &= ",tb1.V_305 as tb1_V_305"
        SQLtext &= ",tb1.区分 as tb1_区分"
        SQLtext &= ",tb1.V_91A as tb1_V_91A"
        SQLtext &= ",tb1.V_92A as tb1_V_92A"
        SQLtext &= ",tb1.V_93A as tb1_V_93A"
        SQLtext &= ",tb1.V_94A as tb1_V_94A"
        SQLtext &= ",tb1.V_95A as tb1_V_95A"
        SQLtext &= ",tb1.V_96A as tb1_V_96A"
        SQLtext &= ",tb1.V_97A as tb1_V_97A"
        SQLtext &= ",tb1.V_98A as tb1_V_98A"
        SQLtext &= ",tb1.V_56A as tb1_V_56A"
        SQLtext &= ",tb1.V_57A as tb1_V_57A"
        SQLtext &= ",tb1.V_58A as tb1_V_58A"
        SQLtext &= ",tb1.V_59A as tb1_V_59A"
        SQLtext &= ",tb1.V_60A as tb1_V_60A"
        SQLtext &= ",tb1.V_61A as tb1_V_61A"
        SQLtext &= ",tb1.V_62A as tb1_V_62A"
        SQLtext &= ",tb1.V_63A as tb1_V_63A"
        SQLtext &= ",tb1.V_64A as tb1_V_64A"
        SQLtext &= ",tb1.V_118A as tb1_V_118A"
        SQLtext &= ",tb1.V_65A as tb1_V_65A"
        SQLtext &= ",tb1.V_121A as tb1_V_121A"
        SQLtext &= ",tb1.V_122A as tb1_V_122A"
        SQLtext &= ",tb1.V_123A as tb1_V_123A"
        SQLtext &= ",tb1.V_124A as tb1_V_124A"
        SQLtext &= ",tb1.V_125A as tb1_V_125A"
        ' V_130A down to V_126A are listed in descending order. Their aliases keep each name, so
        ' only column position is affected.
        SQLtext &= ",tb1.V_130A as tb1_V_130A"
        SQLtext &= ",tb1.V_129A as tb1_V_129A"
        SQLtext &= ",tb1.V_128A as tb1_V_128A"
        SQLtext &= ",tb1.V_127A as tb1_V_127A"
        SQLtext &= ",tb1.V_126A as tb1_V_126A"

        ' Only the base-year Wareki is produced here; the offset-year columns that 別V印刷22 builds
        ' are absent from this result.
        SQLtext &= ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"

        SQLtext &= ", hm1.TNM as hm1_TNM"
        SQLtext &= ", hm1.HNM as hm1_HNM"
        SQLtext &= ", tm1.TNM as tm1_TNM"
        SQLtext &= ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        SQLtext &= ", gm1.GENGO as gm1_GENGO"
        SQLtext &= ", gm1.SDATE as gm1_SDATE"
        SQLtext &= ", gm2.GENGO as gm2_GENGO"
        SQLtext &= ", gm2.SDATE as gm2_SDATE"
        SQLtext &= ", gm3.GENGO as gm3_GENGO"
        SQLtext &= ", gm3.SDATE as gm3_SDATE"

        SQLtext &= ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"

        ' Same stuki rule as 別V印刷22: three months back for 0, 1..299 or 999, and two months back
        ' otherwise.
        Dim stuki As DateTime = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        SQLtext &= ",'" & stuki & "' as stuki"

        SQLtext &= " from 別表V as tb1"
        SQLtext &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        SQLtext &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        SQLtext &= " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        SQLtext &= " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        SQLtext &= " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"

        ' Same single-key filter as 別V印刷22, so this report returns the same rows and differs only
        ' in columns.
        SQLtext &= "  where tb1.TCD = " & " " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & " " & "  and " & "  tb1.HCD = " & " " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & " " & "  and " & "  tb1.HCD between 001 and 887 " & "  and " & "  tb1.TUKI = " & " " & "'" & gﾈﾝｹﾞﾂ & "'" & " " & "  and " & "  tb1.NENDO = " & " " & "'" & gﾈﾝﾄﾞ & "'" & " " & "  and " & "  tb1.区分 = " & " " & gikbn1.ToString()
        SQLtext &= " ORDER BY tb1.hcd "
        SQLtext &= ";"

        Try
            ' The name 別V印刷31 goes both to PrintExec and into the prefix of any rethrown message.
            If PrintExec("別V印刷31", SQLtext) Then
                rtn = True
            End If
        Catch ex As Exception
            ' As in 別V印刷22, the wrapped exception keeps the original as InnerException.
            Throw New Exception("別V印刷31" + ex.Message, ex)
        End Try

        Return rtn
    End Function

    ''' <summary>
    ''' Report 別V印刷32 takes the 別V印刷22 column list without the offset-year Wareki columns and adds
    ''' V_121A to V_130A; its rows, joins and constant columns match the other two reports.
    ''' </summary>
    Public Function 別V印刷32_Print() As Boolean
        Dim rtn As Boolean = False
        Dim SQLtext As String = ""

        'SQL文の設定
        SQLtext = "select "
        SQLtext &= " tb1.TUKI as tb1_TUKI"
        SQLtext &= ",tb1.NENDO as tb1_NENDO"
        SQLtext &= ",tb1.TUKI as tb1_TUKI"
        SQLtext &= ",tb1.TCD as tb1_TCD"
        SQLtext &= ",tb1.HCD as tb1_HCD"
        SQLtext &= ",tb1.V_900 as tb1_V_900"
        SQLtext &= ",tb1.V_901 as tb1_V_901"
        SQLtext &= ",tb1.V_902 as tb1_V_902"
        SQLtext &= ",tb1.V_903 as tb1_V_903"
        SQLtext &= ",tb1.V_1 as tb1_V_1"
        SQLtext &= ",tb1.V_3 as tb1_V_3"
        SQLtext &= ",tb1.V_4 as tb1_V_4"
        SQLtext &= ",tb1.V_5 as tb1_V_5"
        SQLtext &= ",tb1.V_6 as tb1_V_6"
        SQLtext &= ",tb1.V_12 as tb1_V_12"
        SQLtext &= ",tb1.V_14 as tb1_V_14"
        SQLtext &= ",tb1.V_15 as tb1_V_15"
        SQLtext &= ",tb1.V_16 as tb1_V_16"
        SQLtext &= ",tb1.V_17 as tb1_V_17"
        SQLtext &= ",tb1.V_23 as tb1_V_23"
        SQLtext &= ",tb1.V_25 as tb1_V_25"
        SQLtext &= ",tb1.V_26 as tb1_V_26"
        SQLtext &= ",tb1.V_27 as tb1_V_27"
        SQLtext &= ",tb1.V_28 as tb1_V_28"
        SQLtext &= ",tb1.V_34 as tb1_V_34"
        SQLtext &= ",tb1.V_36 as tb1_V_36"
        SQLtext &= ",tb1.V_37 as tb1_V_37"
        SQLtext &= ",tb1.V_38 as tb1_V_38"
        SQLtext &= ",tb1.V_39 as tb1_V_39"
        SQLtext &= ",tb1.V_45 as tb1_V_45"
        SQLtext &= ",tb1.V_47 as tb1_V_47"
        SQLtext &= ",tb1.V_48 as tb1_V_48"
        SQLtext &= ",tb1.V_49 as tb1_V_49"
        SQLtext &= ",tb1.V_50 as tb1_V_50"
        SQLtext &= ",tb1.V_56 as tb1_V_56"
        SQLtext &= ",tb1.V_58 as tb1_V_58"
        SQLtext &= ",tb1.V_59 as tb1_V_59"
        SQLtext &= ",tb1.V_60 as tb1_V_60"
        SQLtext &= ",tb1.V_61 as tb1_V_61"
        SQLtext &= ",tb1.V_67 as tb1_V_67"
        SQLtext &= ",tb1.V_69 as tb1_V_69"
        SQLtext &= ",tb1.V_70 as tb1_V_70"
        SQLtext &= ",tb1.V_71 as tb1_V_71"
        SQLtext &= ",tb1.V_72 as tb1_V_72"
        SQLtext &= ",tb1.V_51A as tb1_V_51A"
        SQLtext &= ",tb1.V_52A as tb1_V_52A"
        SQLtext &= ",tb1.V_53A as tb1_V_53A"
        SQLtext &= ",tb1.V_54A as tb1_V_54A"
        SQLtext &= ",tb1.V_55A as tb1_V_55A"
        SQLtext &= ",tb1.V_89 as tb1_V_89"
        SQLtext &= ",tb1.V_91 as tb1_V_91"
        SQLtext &= ",tb1.V_92 as tb1_V_92"
        SQLtext &= ",tb1.V_93 as tb1_V_93"
        SQLtext &= ",tb1.V_94 as tb1_V_94"
        SQLtext &= ",tb1.V_300 as tb1_V_300"
        SQLtext &= ",tb1.V_301 as tb1_V_301"
        SQLtext &= ",tb1.V_302 as tb1_V_302"
        SQLtext &= ",tb1.V_303 as tb1_V_303"
        SQLtext &= ",tb1.V_305 as tb1_V_305"
        SQLtext &= ",tb1.区分 as tb1_区分"
        SQLtext &= ",tb1.V_91A as tb1_V_91A"
        SQLtext &= ",tb1.V_92A as tb1_V_92A"
        SQLtext &= ",tb1.V_93A as tb1_V_93A"
        SQLtext &= ",tb1.V_94A as tb1_V_94A"
        SQLtext &= ",tb1.V_96A as tb1_V_96A"
        SQLtext &= ",tb1.V_56A as tb1_V_56A"
        SQLtext &= ",tb1.V_57A as tb1_V_57A"
        SQLtext &= ",tb1.V_58A as tb1_V_58A"
        SQLtext &= ",tb1.V_59A as tb1_V_59A"
        SQLtext &= ",tb1.V_60A as tb1_V_60A"
        SQLtext &= ",tb1.V_61A as tb1_V_61A"
        SQLtext &= ",tb1.V_62A as tb1_V_62A"
        SQLtext &= ",tb1.V_63A as tb1_V_63A"
        SQLtext &= ",tb1.V_64A as tb1_V_64A"
        SQLtext &= ",tb1.V_65A as tb1_V_65A"
        ' This block, again descending from V_130A, plus the dropped Wareki offsets, is all that
        ' separates this report's columns from 別V印刷22's.
        SQLtext &= ",tb1.V_121A as tb1_V_121A"
        SQLtext &= ",tb1.V_122A as tb1_V_122A"
        SQLtext &= ",tb1.V_123A as tb1_V_123A"
        SQLtext &= ",tb1.V_124A as tb1_V_124A"
        SQLtext &= ",tb1.V_125A as tb1_V_125A"
        SQLtext &= ",tb1.V_130A as tb1_V_130A"
        SQLtext &= ",tb1.V_129A as tb1_V_129A"
        SQLtext &= ",tb1.V_128A as tb1_V_128A"
        SQLtext &= ",tb1.V_127A as tb1_V_127A"
        SQLtext &= ",tb1.V_126A as tb1_V_126A"

        ' Only the base-year Wareki is built, through GetWareki with spaces removed, so GetWarekiR
        ' is not called in this report.
        SQLtext &= ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"

        SQLtext &= ", hm1.TNM as hm1_TNM"
        SQLtext &= ", hm1.HNM as hm1_HNM"
        SQLtext &= ", tm1.TNM as tm1_TNM"
        SQLtext &= ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        SQLtext &= ", gm1.GENGO as gm1_GENGO"
        SQLtext &= ", gm1.SDATE as gm1_SDATE"
        SQLtext &= ", gm2.GENGO as gm2_GENGO"
        SQLtext &= ", gm2.SDATE as gm2_SDATE"
        SQLtext &= ", gm3.GENGO as gm3_GENGO"
        SQLtext &= ", gm3.SDATE as gm3_SDATE"

        SQLtext &= ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"

        ' Same stuki rule: three months before gﾈﾝｹﾞﾂ for 0, 1..299 or 999, and two months before
        ' otherwise.
        Dim stuki As DateTime = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        SQLtext &= ",'" & stuki & "' as stuki"

        SQLtext &= " from 別表V as tb1"
        SQLtext &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        SQLtext &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        SQLtext &= " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        SQLtext &= " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        ' gm3 is looked up from stuki in yyyyMMdd form, so it can differ from gm2 when the shifted
        ' month falls in another GENGO period.
        SQLtext &= " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"

        ' Same single-key filter as the other reports, including the 1..887 range on HCD.
        SQLtext &= "  where tb1.TCD = " & " " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & " " & "  and " & "  tb1.HCD = " & " " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & " " & "  and " & "  tb1.HCD between 001 and 887 " & "  and " & "  tb1.TUKI = " & " " & "'" & gﾈﾝｹﾞﾂ & "'" & " " & "  and " & "  tb1.NENDO = " & " " & "'" & gﾈﾝﾄﾞ & "'" & " " & "  and " & "  tb1.区分 = " & " " & gikbn1.ToString()
        SQLtext &= " ORDER BY tb1.hcd "
        SQLtext &= ";"

        Try
            ' The name 別V印刷32 goes to PrintExec and prefixes any rethrown message.
            If PrintExec("別V印刷32", SQLtext) Then
                rtn = True
            End If
        Catch ex As Exception
            Throw New Exception("別V印刷32" + ex.Message, ex)
        End Try

        ' Returns True only when PrintExec reported success; failures surface as the wrapped
        ' exception instead.
        Return rtn
    End Function

End Class
End Namespace
