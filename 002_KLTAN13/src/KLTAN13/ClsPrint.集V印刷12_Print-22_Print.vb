' Builds and runs three print jobs over the 集計V table 別表集V, one for each of the report names
' 集V印刷12, 集V印刷21 and 集V印刷22. Each method puts together one SELECT string from class members (cm,
' gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, g年月1, g年月2, g種別, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gikbn1), so those members must
' already hold the selection before a method is called. The query keeps one prefecture, insurer
' and 区分, and adds insurer and prefecture names, three GENGO era rows and preformatted
' Japanese-era labels as constant columns. It then hands the text and the report name to
' PrintExec. The three methods differ only in which tb1 V_ columns they select and in the report
' name they pass.
Imports System.Data.OleDb
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Data.Odbc

Imports Microsoft.Reporting.WebForms
Imports System.Drawing.Printing

Namespace KLTAN13
Partial Public Class ClsPrint
    Inherits System.Web.UI.Page

#Region "集計V"
    '***********************************************************************************
    '*　機能：印刷処理SELECT文発行、帳票作成　　　　　　　　　　　　　　　　　　　　　　    *
    '*　引数：なし　　　　　　　　　　　　　　　　　　　　　　　　                      *
    '*　戻値：True 正常終了　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　*
    '*　備考：集計Ｖ（12.優先医療公費併用者）　　　                 　　　*
    '***********************************************************************************
    Public Function 集V印刷12_Print() As Boolean
        ' Stays False unless PrintExec returns True. An exception from PrintExec is rethrown
        ' rather than turned into False.
        Dim Rtn As Boolean = False
        'SQL文
        Dim strsql As String = ""
        'SQL文
        strsql = "select "
        ' Each tb1 column gets a tb1_ prefix, and the joined tables use hm1_, tm1_ and gm1_ to
        ' gm3_. This keeps result column names distinct even though 保険者マスタ and 都道府県ﾏｽﾀ both have a
        ' TNM column.
        strsql += " tb1.TUKI as tb1_TUKI"
        strsql += ",tb1.TCD as tb1_TCD"
        strsql += ",tb1.HCD as tb1_HCD"
        strsql += ",tb1.V_1 as tb1_V_1"
        strsql += ",tb1.V_3 as tb1_V_3"
        strsql += ",tb1.V_4 as tb1_V_4"
        strsql += ",tb1.V_5 as tb1_V_5"
        strsql += ",tb1.V_6 as tb1_V_6"
        strsql += ",tb1.V_12 as tb1_V_12"
        strsql += ",tb1.V_14 as tb1_V_14"
        strsql += ",tb1.V_15 as tb1_V_15"
        strsql += ",tb1.V_16 as tb1_V_16"
        strsql += ",tb1.V_17 as tb1_V_17"
        strsql += ",tb1.V_23 as tb1_V_23"
        strsql += ",tb1.V_25 as tb1_V_25"
        strsql += ",tb1.V_26 as tb1_V_26"
        strsql += ",tb1.V_27 as tb1_V_27"
        strsql += ",tb1.V_28 as tb1_V_28"
        strsql += ",tb1.V_34 as tb1_V_34"
        strsql += ",tb1.V_36 as tb1_V_36"
        strsql += ",tb1.V_37 as tb1_V_37"
        strsql += ",tb1.V_38 as tb1_V_38"
        strsql += ",tb1.V_39 as tb1_V_39"
        strsql += ",tb1.V_45 as tb1_V_45"
        strsql += ",tb1.V_47 as tb1_V_47"
        strsql += ",tb1.V_48 as tb1_V_48"
        strsql += ",tb1.V_49 as tb1_V_49"
        strsql += ",tb1.V_50 as tb1_V_50"
        strsql += ",tb1.V_56 as tb1_V_56"
        strsql += ",tb1.V_58 as tb1_V_58"
        strsql += ",tb1.V_59 as tb1_V_59"
        strsql += ",tb1.V_60 as tb1_V_60"
        strsql += ",tb1.V_61 as tb1_V_61"
        strsql += ",tb1.V_67 as tb1_V_67"
        strsql += ",tb1.V_69 as tb1_V_69"
        strsql += ",tb1.V_70 as tb1_V_70"
        strsql += ",tb1.V_71 as tb1_V_71"
        strsql += ",tb1.V_72 as tb1_V_72"
        ' The A-suffixed columns here are V_51A to V_55A, V_91A to V_94A, V_96A and V_56A to
        ' V_60A. 集V印刷22 adds V_61A to V_65A, and 集V印刷21 adds more.
        strsql += ",tb1.V_51A as tb1_V_51A"
        strsql += ",tb1.V_52A as tb1_V_52A"
        strsql += ",tb1.V_53A as tb1_V_53A"
        strsql += ",tb1.V_54A as tb1_V_54A"
        strsql += ",tb1.V_55A as tb1_V_55A"
        strsql += ",tb1.V_89 as tb1_V_89"
        strsql += ",tb1.V_91 as tb1_V_91"
        strsql += ",tb1.V_92 as tb1_V_92"
        strsql += ",tb1.V_93 as tb1_V_93"
        strsql += ",tb1.V_94 as tb1_V_94"
        strsql += ",tb1.V_300 as tb1_V_300"
        strsql += ",tb1.V_301 as tb1_V_301"
        strsql += ",tb1.V_302 as tb1_V_302"
        strsql += ",tb1.V_303 as tb1_V_303"
        strsql += ",tb1.V_305 as tb1_V_305"
        strsql += ",tb1.区分 as tb1_区分"
        strsql += ",tb1.V_91A as tb1_V_91A"
        strsql += ",tb1.V_92A as tb1_V_92A"
        strsql += ",tb1.V_93A as tb1_V_93A"
        strsql += ",tb1.V_94A as tb1_V_94A"
        strsql += ",tb1.V_96A as tb1_V_96A"
        strsql += ",tb1.V_56A as tb1_V_56A"
        strsql += ",tb1.V_57A as tb1_V_57A"
        strsql += ",tb1.V_58A as tb1_V_58A"
        strsql += ",tb1.V_59A as tb1_V_59A"
        strsql += ",tb1.V_60A as tb1_V_60A"
        ' The era text for the year is computed in .NET and embedded as a quoted literal column.
        ' Spaces returned by GetWareki are removed so the label has none.
        strsql += ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        ' Single quotes inside g種別 are doubled so the value stays one SQL string literal; for
        ' example O'X becomes O''X.
        strsql += ",'" & Replace(g種別, "'", "''") & "' as 種別"
        ' The label is the era year from GetWarekiR, then 年, then the month without a leading zero
        ' from the M月 format, so a March date ends in 年3月.
        strsql += ",'" & cm.GetWarekiR(g年月1).Replace(" ", "") & "年" & g年月1.ToString("M月") & "' as 年月1"
        strsql += ",'" & cm.GetWarekiR(g年月2).Replace(" ", "") & "年" & g年月2.ToString("M月") & "' as 年月2"
        ' These dates are one month before each period and feed the 年月11 and 年月21 labels. A
        ' January value moves to December of the prior year, which is why GetWarekiR is called
        ' with the shifted date rather than the original year.
        Dim KltanDate1 As Date = DateAdd("M", -1, g年月1)
        Dim KltanDate2 As Date = DateAdd("M", -1, g年月2)

        ' The previous-month labels use the same era-year and month layout as 年月1 and 年月2.
        strsql += ",'" & cm.GetWarekiR(KltanDate1).Replace(" ", "") & "年" & KltanDate1.ToString("M月") & "' as 年月11"
        strsql += ",'" & cm.GetWarekiR(KltanDate2).Replace(" ", "") & "年" & KltanDate2.ToString("M月") & "' as 年月21"

        ' hm1 and tm1 are left joins, so a tb1 row with no matching master row still appears, with
        ' these name columns null.
        strsql += ", hm1.TNM as hm1_TNM"
        strsql += ", hm1.HNM as hm1_HNM"
        strsql += ", tm1.TNM as tm1_TNM"
        ' Shows the insurer number as three zero-padded digits and prefers oldhcd when it is
        ' positive. For example, oldhcd 12 gives '012', and oldhcd 0 with hcd 7 gives '007'. FM
        ' stops to_char from adding a leading blank for the sign.
        strsql += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"

        ' gm1, gm2 and gm3 are the GENGO rows whose SDATE to EDATE range covers gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ and
        ' stuki. Each one's era name and start date come through as separate columns.
        strsql += ", gm1.GENGO as gm1_GENGO"
        strsql += ", gm1.SDATE as gm1_SDATE"
        strsql += ", gm2.GENGO as gm2_GENGO"
        strsql += ", gm2.SDATE as gm2_SDATE"
        strsql += ", gm3.GENGO as gm3_GENGO"
        strsql += ", gm3.SDATE as gm3_SDATE"

        ' The display name for 区分 gikbn1 at month gﾈﾝｹﾞﾂ is computed by cm.区分名表示2 and embedded as
        ' a literal column.
        strsql += ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"
        ' The start month is three months before gﾈﾝｹﾞﾂ when the insurer number is 0, 999 or
        ' between 1 and 299, and two months before otherwise. And binds tighter than Or, so the
        ' test reads (1 to 299) Or 0 Or 999. With gﾈﾝｹﾞﾂ in May, insurer 150 gives February and
        ' insurer 300 gives March. IIf evaluates both DateAdd calls before it picks one.
        Dim stuki As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' stuki goes in with the default Date-to-String conversion for the current culture, time
        ' included. This differs from the yyyyMMdd form used for the gm3 join.
        strsql += ",'" & stuki & "' as stuki"


        ' Only tb1 limits which rows come back, because every join is a left join.
        strsql += " from 別表集V as tb1"
        ' An insurer matches only when both TCD and HCD agree with the tb1 row.
        strsql += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        strsql += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' Dates are compared as yyyyMMdd strings, which sort in the same order as the dates, so
        ' SDATE and EDATE must be stored in that form. These joins do not refer to tb1. Each tb1
        ' row is paired with every GENGO row whose range matches, and gets nulls when none does.
        strsql += " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        strsql += " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        strsql += " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"

        ' The three filter values go in without quotes, so the comparisons are numeric. The result
        ' holds rows for one prefecture, one insurer and one 区分 only.
        strsql += "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & "   and   tb1.区分 =  " & gikbn1.ToString()
        strsql += " ORDER BY tb1.hcd "
        strsql += ";"

        '印刷SELECT文発行
        Try
            ' PrintExec receives the report name and the finished SQL, and only a True result
            ' makes this method return True.
            If PrintExec("集V印刷12", strsql) = True Then
                Rtn = True
            End If
        Catch ex As Exception
            ' The report name is put before the message and the original exception is kept as
            ' InnerException, so a caller can tell which of the three reports failed.
            Throw New Exception("集V印刷12" & ex.Message, ex)
        End Try
        Return Rtn
    End Function
    '***********************************************************************************
    '*　機能：印刷処理SELECT文発行、帳票作成　　　　　　　　　　　　　　　　　　　　　　    *
    '*　引数：なし　　　　　　　　　　　　　　　　　　　　　　　　                      *
    '*　戻値：True 正常終了　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　*
    '*　備考：集計Ｖ（21.一般診療分）　　　                 　　　*
    '***********************************************************************************
    Public Function 集V印刷21_Print() As Boolean
        ' Follows the same steps as 集V印刷12_Print; only the column list and the report name passed
        ' to PrintExec differ.
        Dim Rtn As Boolean = False
        'SQL文
        Dim strsql As String = ""
        'SQL文
        strsql = "select "
        strsql += " tb1.TUKI as tb1_TUKI"
        strsql += ",tb1.TCD as tb1_TCD"
        strsql += ",tb1.HCD as tb1_HCD"
        strsql += ",tb1.V_1 as tb1_V_1"
        strsql += ",tb1.V_3 as tb1_V_3"
        strsql += ",tb1.V_4 as tb1_V_4"
        strsql += ",tb1.V_5 as tb1_V_5"
        ' Compared with 集V印刷12_Print, this method adds V_111, V_113, V_115, V_117, V_119, V_121,
        ' V_123 and V_127 among the shared columns. It also adds V_304 and the A-columns V_95A,
        ' V_97A, V_98A, V_61A to V_65A and V_118A.
        strsql += ",tb1.V_111 as tb1_V_111"
        strsql += ",tb1.V_6 as tb1_V_6"
        strsql += ",tb1.V_12 as tb1_V_12"
        strsql += ",tb1.V_14 as tb1_V_14"
        strsql += ",tb1.V_15 as tb1_V_15"
        strsql += ",tb1.V_16 as tb1_V_16"
        strsql += ",tb1.V_113 as tb1_V_113"
        strsql += ",tb1.V_17 as tb1_V_17"
        strsql += ",tb1.V_23 as tb1_V_23"
        strsql += ",tb1.V_25 as tb1_V_25"
        strsql += ",tb1.V_26 as tb1_V_26"
        strsql += ",tb1.V_27 as tb1_V_27"
        strsql += ",tb1.V_115 as tb1_V_115"
        strsql += ",tb1.V_28 as tb1_V_28"
        strsql += ",tb1.V_34 as tb1_V_34"
        strsql += ",tb1.V_36 as tb1_V_36"
        strsql += ",tb1.V_37 as tb1_V_37"
        strsql += ",tb1.V_38 as tb1_V_38"
        strsql += ",tb1.V_117 as tb1_V_117"
        strsql += ",tb1.V_39 as tb1_V_39"
        strsql += ",tb1.V_45 as tb1_V_45"
        strsql += ",tb1.V_47 as tb1_V_47"
        strsql += ",tb1.V_48 as tb1_V_48"
        strsql += ",tb1.V_49 as tb1_V_49"
        strsql += ",tb1.V_119 as tb1_V_119"
        strsql += ",tb1.V_50 as tb1_V_50"
        strsql += ",tb1.V_56 as tb1_V_56"
        strsql += ",tb1.V_58 as tb1_V_58"
        strsql += ",tb1.V_59 as tb1_V_59"
        strsql += ",tb1.V_60 as tb1_V_60"
        strsql += ",tb1.V_121 as tb1_V_121"
        strsql += ",tb1.V_61 as tb1_V_61"
        strsql += ",tb1.V_67 as tb1_V_67"
        strsql += ",tb1.V_69 as tb1_V_69"
        strsql += ",tb1.V_70 as tb1_V_70"
        strsql += ",tb1.V_71 as tb1_V_71"
        strsql += ",tb1.V_123 as tb1_V_123"
        strsql += ",tb1.V_72 as tb1_V_72"
        strsql += ",tb1.V_51A as tb1_V_51A"
        strsql += ",tb1.V_52A as tb1_V_52A"
        strsql += ",tb1.V_53A as tb1_V_53A"
        strsql += ",tb1.V_54A as tb1_V_54A"
        strsql += ",tb1.V_55A as tb1_V_55A"
        strsql += ",tb1.V_89 as tb1_V_89"
        strsql += ",tb1.V_91 as tb1_V_91"
        strsql += ",tb1.V_92 as tb1_V_92"
        strsql += ",tb1.V_93 as tb1_V_93"
        strsql += ",tb1.V_127 as tb1_V_127"
        strsql += ",tb1.V_94 as tb1_V_94"
        strsql += ",tb1.V_300 as tb1_V_300"
        strsql += ",tb1.V_301 as tb1_V_301"
        strsql += ",tb1.V_302 as tb1_V_302"
        strsql += ",tb1.V_303 as tb1_V_303"
        strsql += ",tb1.V_304 as tb1_V_304"
        strsql += ",tb1.V_305 as tb1_V_305"
        strsql += ",tb1.区分 as tb1_区分"
        strsql += ",tb1.V_91A as tb1_V_91A"
        strsql += ",tb1.V_92A as tb1_V_92A"
        strsql += ",tb1.V_93A as tb1_V_93A"
        strsql += ",tb1.V_94A as tb1_V_94A"
        strsql += ",tb1.V_95A as tb1_V_95A"
        strsql += ",tb1.V_96A as tb1_V_96A"
        strsql += ",tb1.V_97A as tb1_V_97A"
        strsql += ",tb1.V_98A as tb1_V_98A"
        strsql += ",tb1.V_56A as tb1_V_56A"
        strsql += ",tb1.V_57A as tb1_V_57A"
        strsql += ",tb1.V_58A as tb1_V_58A"
        strsql += ",tb1.V_59A as tb1_V_59A"
        strsql += ",tb1.V_60A as tb1_V_60A"
        strsql += ",tb1.V_61A as tb1_V_61A"
        strsql += ",tb1.V_62A as tb1_V_62A"
        strsql += ",tb1.V_63A as tb1_V_63A"
        strsql += ",tb1.V_64A as tb1_V_64A"
        strsql += ",tb1.V_118A as tb1_V_118A"
        strsql += ",tb1.V_65A as tb1_V_65A"
        ' From here through the ORDER BY, the text matches the other two methods. A change to
        ' labels, joins or filters must be made in all three methods, or the reports will compute
        ' these values differently.
        strsql += ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        strsql += ",'" & Replace(g種別, "'", "''") & "' as 種別"
        strsql += ",'" & cm.GetWarekiR(g年月1).Replace(" ", "") & "年" & g年月1.ToString("M月") & "' as 年月1"
        strsql += ",'" & cm.GetWarekiR(g年月2).Replace(" ", "") & "年" & g年月2.ToString("M月") & "' as 年月2"
        Dim KltanDate1 As Date = DateAdd("M", -1, g年月1)
        Dim KltanDate2 As Date = DateAdd("M", -1, g年月2)

        strsql += ",'" & cm.GetWarekiR(KltanDate1).Replace(" ", "") & "年" & KltanDate1.ToString("M月") & "' as 年月11"
        strsql += ",'" & cm.GetWarekiR(KltanDate2).Replace(" ", "") & "年" & KltanDate2.ToString("M月") & "' as 年月21"

        strsql += ", hm1.TNM as hm1_TNM"
        strsql += ", hm1.HNM as hm1_HNM"
        strsql += ", tm1.TNM as tm1_TNM"
        strsql += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"

        strsql += ", gm1.GENGO as gm1_GENGO"
        strsql += ", gm1.SDATE as gm1_SDATE"
        strsql += ", gm2.GENGO as gm2_GENGO"
        strsql += ", gm2.SDATE as gm2_SDATE"
        strsql += ", gm3.GENGO as gm3_GENGO"
        strsql += ", gm3.SDATE as gm3_SDATE"

        strsql += ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"
        ' Uses the same start-month rule: three months back for insurer 0, 999 or 1 to 299, and
        ' two months back otherwise.
        Dim stuki As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        strsql += ",'" & stuki & "' as stuki"

        strsql += " from 別表集V as tb1"
        strsql += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        strsql += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        strsql += " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        strsql += " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        strsql += " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"

        strsql += "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & "   and   tb1.区分 =  " & gikbn1.ToString()
        strsql += " ORDER BY tb1.hcd "
        strsql += ";"

        '印刷SELECT文発行
        Try
            ' The name 集V印刷21 goes to PrintExec with the SQL, and also prefixes any rethrown error
            ' below.
            If PrintExec("集V印刷21", strsql) = True Then
                Rtn = True
            End If
        Catch ex As Exception
            Throw New Exception("集V印刷21" & ex.Message, ex)
        End Try
        Return Rtn
    End Function
    '***********************************************************************************
    '*　機能：印刷処理SELECT文発行、帳票作成　　　　　　　　　　　　　　　　　　　　　　    *
    '*　引数：なし　　　　　　　　　　　　　　　　　　　　　　　　                      *
    '*　戻値：True 正常終了　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　*
    '*　備考：集計Ｖ（22.優先医療分）　　　                 　　　*
    '***********************************************************************************
    Public Function 集V印刷22_Print() As Boolean
        ' Same as 集V印刷12_Print, except that it also selects V_61A to V_65A and passes 集V印刷22.
        Dim Rtn As Boolean = False
        'SQL文
        Dim strsql As String = ""
        'SQL文
        strsql = "select "
        strsql += " tb1.TUKI as tb1_TUKI"
        strsql += ",tb1.TCD as tb1_TCD"
        strsql += ",tb1.HCD as tb1_HCD"
        strsql += ",tb1.V_1 as tb1_V_1"
        strsql += ",tb1.V_3 as tb1_V_3"
        strsql += ",tb1.V_4 as tb1_V_4"
        strsql += ",tb1.V_5 as tb1_V_5"
        strsql += ",tb1.V_6 as tb1_V_6"
        strsql += ",tb1.V_12 as tb1_V_12"
        strsql += ",tb1.V_14 as tb1_V_14"
        strsql += ",tb1.V_15 as tb1_V_15"
        strsql += ",tb1.V_16 as tb1_V_16"
        strsql += ",tb1.V_17 as tb1_V_17"
        strsql += ",tb1.V_23 as tb1_V_23"
        strsql += ",tb1.V_25 as tb1_V_25"
        strsql += ",tb1.V_26 as tb1_V_26"
        strsql += ",tb1.V_27 as tb1_V_27"
        strsql += ",tb1.V_28 as tb1_V_28"
        strsql += ",tb1.V_34 as tb1_V_34"
        strsql += ",tb1.V_36 as tb1_V_36"
        strsql += ",tb1.V_37 as tb1_V_37"
        strsql += ",tb1.V_38 as tb1_V_38"
        strsql += ",tb1.V_39 as tb1_V_39"
        strsql += ",tb1.V_45 as tb1_V_45"
        strsql += ",tb1.V_47 as tb1_V_47"
        strsql += ",tb1.V_48 as tb1_V_48"
        strsql += ",tb1.V_49 as tb1_V_49"
        strsql += ",tb1.V_50 as tb1_V_50"
        strsql += ",tb1.V_56 as tb1_V_56"
        strsql += ",tb1.V_58 as tb1_V_58"
        strsql += ",tb1.V_59 as tb1_V_59"
        strsql += ",tb1.V_60 as tb1_V_60"
        strsql += ",tb1.V_61 as tb1_V_61"
        strsql += ",tb1.V_67 as tb1_V_67"
        strsql += ",tb1.V_69 as tb1_V_69"
        strsql += ",tb1.V_70 as tb1_V_70"
        strsql += ",tb1.V_71 as tb1_V_71"
        strsql += ",tb1.V_72 as tb1_V_72"
        strsql += ",tb1.V_51A as tb1_V_51A"
        strsql += ",tb1.V_52A as tb1_V_52A"
        strsql += ",tb1.V_53A as tb1_V_53A"
        strsql += ",tb1.V_54A as tb1_V_54A"
        strsql += ",tb1.V_55A as tb1_V_55A"
        strsql += ",tb1.V_89 as tb1_V_89"
        strsql += ",tb1.V_91 as tb1_V_91"
        strsql += ",tb1.V_92 as tb1_V_92"
        strsql += ",tb1.V_93 as tb1_V_93"
        strsql += ",tb1.V_94 as tb1_V_94"
        strsql += ",tb1.V_300 as tb1_V_300"
        strsql += ",tb1.V_301 as tb1_V_301"
        strsql += ",tb1.V_302 as tb1_V_302"
        strsql += ",tb1.V_303 as tb1_V_303"
        strsql += ",tb1.V_305 as tb1_V_305"
        strsql += ",tb1.区分 as tb1_区分"
        strsql += ",tb1.V_91A as tb1_V_91A"
        strsql += ",tb1.V_92A as tb1_V_92A"
        strsql += ",tb1.V_93A as tb1_V_93A"
        strsql += ",tb1.V_94A as tb1_V_94A"
        strsql += ",tb1.V_96A as tb1_V_96A"
        strsql += ",tb1.V_56A as tb1_V_56A"
        strsql += ",tb1.V_57A as tb1_V_57A"
        strsql += ",tb1.V_58A as tb1_V_58A"
        strsql += ",tb1.V_59A as tb1_V_59A"
        strsql += ",tb1.V_60A as tb1_V_60A"
        ' These five columns are the only ones this method selects beyond 集V印刷12_Print.
        strsql += ",tb1.V_61A as tb1_V_61A"
        strsql += ",tb1.V_62A as tb1_V_62A"
        strsql += ",tb1.V_63A as tb1_V_63A"
        strsql += ",tb1.V_64A as tb1_V_64A"
        strsql += ",tb1.V_65A as tb1_V_65A"
        strsql += ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        strsql += ",'" & Replace(g種別, "'", "''") & "' as 種別"
        strsql += ",'" & cm.GetWarekiR(g年月1).Replace(" ", "") & "年" & g年月1.ToString("M月") & "' as 年月1"
        strsql += ",'" & cm.GetWarekiR(g年月2).Replace(" ", "") & "年" & g年月2.ToString("M月") & "' as 年月2"
        Dim KltanDate1 As Date = DateAdd("M", -1, g年月1)
        Dim KltanDate2 As Date = DateAdd("M", -1, g年月2)

        strsql += ",'" & cm.GetWarekiR(KltanDate1).Replace(" ", "") & "年" & KltanDate1.ToString("M月") & "' as 年月11"
        strsql += ",'" & cm.GetWarekiR(KltanDate2).Replace(" ", "") & "年" & KltanDate2.ToString("M月") & "' as 年月21"

        strsql += ", hm1.TNM as hm1_TNM"
        strsql += ", hm1.HNM as hm1_HNM"
        strsql += ", tm1.TNM as tm1_TNM"
        strsql += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"

        strsql += ", gm1.GENGO as gm1_GENGO"
        strsql += ", gm1.SDATE as gm1_SDATE"
        strsql += ", gm2.GENGO as gm2_GENGO"
        strsql += ", gm2.SDATE as gm2_SDATE"
        strsql += ", gm3.GENGO as gm3_GENGO"
        strsql += ", gm3.SDATE as gm3_SDATE"

        strsql += ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"
        ' An insurer number of 999 takes the three-month branch, while 300 to 998 take the
        ' two-month branch.
        Dim stuki As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        strsql += ",'" & stuki & "' as stuki"

        strsql += " from 別表集V as tb1"
        strsql += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        strsql += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        strsql += " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        strsql += " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        strsql += " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"

        ' If no tb1 row matches all three values the query returns no rows, and this method's
        ' result then depends on what PrintExec returns.
        strsql += "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & "   and   tb1.区分 =  " & gikbn1.ToString()
        strsql += " ORDER BY tb1.hcd "
        strsql += ";"

        '印刷SELECT文発行
        Try
            If PrintExec("集V印刷22", strsql) = True Then
                Rtn = True
            End If
        Catch ex As Exception
            ' Wraps any failure with the 集V印刷22 prefix and keeps the original as InnerException.
            Throw New Exception("集V印刷22" & ex.Message, ex)
        End Try
        Return Rtn
    End Function

#End Region
End Class
End Namespace
