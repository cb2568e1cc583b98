' Builds and runs three report queries. Each one assembles a single SELECT statement as a string
' from shared page state (gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, g年月1, g年月2, g種別, gikbn1, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
' and passes it, with a report name, to PrintExec. The first two functions read 別表集V, the second
' selecting a narrower column set, and the third reads 別表集N. Every row is left-joined to 保険者マスタ,
' 都道府県ﾏｽﾀ and three GENGO lookups, and constant columns carry period labels that are formatted in
' VB before the query runs. Nothing here assigns those globals, so they must be set before any of
' these functions is called; Option Strict Off is what lets the Object returned by IIf go straight
' into a Date.
Option Explicit On
Option Strict Off

Imports KLTAN13.Common
Imports System.Web.UI
Imports System.Linq
Imports System.Drawing
Imports iTextSharp.text.pdf
Imports iTextSharp.text

Namespace KLTAN13
Partial Public Class ClsPrint
    Inherits System.Web.UI.Page

#Region "集団様式２印刷"
    ''' <summary>
    ''' Returns True only when PrintExec reports success for report 集V印刷31. The result is preset to
    ''' False, so a False from PrintExec gives False, while exceptions propagate wrapped.
    ''' </summary>
    Public Function 集V印刷31_Print() As Boolean
        集V印刷31_Print = False
        Dim strSQL As String = ""

        ' Every source column is aliased with a tb1_ prefix and the joined and constant columns
        ' get their own aliases, so the result set's column names come from these aliases and not
        ' from the raw table columns.
        strSQL = "select "
        strSQL &= " tb1.TUKI as tb1_TUKI"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.区分 as tb1_区分"

        strSQL &= ",tb1.V_97A as tb1_V_97A"         'ADD 2019/06/14
        strSQL &= ",tb1.V_98A as tb1_V_98A"         'ADD 2019/06/14

        strSQL &= ",tb1.V_1 as tb1_V_1"
        strSQL &= ",tb1.V_3 as tb1_V_3"
        strSQL &= ",tb1.V_4 as tb1_V_4"
        strSQL &= ",tb1.V_5 as tb1_V_5"
        strSQL &= ",tb1.V_111 as tb1_V_111"
        strSQL &= ",tb1.V_6 as tb1_V_6"
        strSQL &= ",tb1.V_12 as tb1_V_12"
        strSQL &= ",tb1.V_14 as tb1_V_14"

        strSQL &= ",tb1.V_15 as tb1_V_15"          'ADD 2019/06/10
        strSQL &= ",tb1.V_16 as tb1_V_16"          'ADD 2019/06/10
        strSQL &= ",tb1.V_113 as tb1_V_113"          'ADD 2019/06/10
        strSQL &= ",tb1.V_17 as tb1_V_17"          'ADD 2019/06/10

        strSQL &= ",tb1.V_23 as tb1_V_23"
        strSQL &= ",tb1.V_25 as tb1_V_25"
        strSQL &= ",tb1.V_26 as tb1_V_26"
        strSQL &= ",tb1.V_27 as tb1_V_27"
        strSQL &= ",tb1.V_115 as tb1_V_115"
        strSQL &= ",tb1.V_28 as tb1_V_28"
        strSQL &= ",tb1.V_34 as tb1_V_34"
        strSQL &= ",tb1.V_36 as tb1_V_36"

        strSQL &= ",tb1.V_37 as tb1_V_37"          'ADD 2019/06/10
        strSQL &= ",tb1.V_38 as tb1_V_38"          'ADD 2019/06/10
        strSQL &= ",tb1.V_117 as tb1_V_117"          'ADD 2019/06/10
        strSQL &= ",tb1.V_39 as tb1_V_39"          'ADD 2019/06/10

        strSQL &= ",tb1.V_45 as tb1_V_45"
        strSQL &= ",tb1.V_47 as tb1_V_47"
        strSQL &= ",tb1.V_48 as tb1_V_48"
        strSQL &= ",tb1.V_49 as tb1_V_49"
        strSQL &= ",tb1.V_119 as tb1_V_119"
        strSQL &= ",tb1.V_50 as tb1_V_50"
        strSQL &= ",tb1.V_56 as tb1_V_56"
        strSQL &= ",tb1.V_58 as tb1_V_58"

        strSQL &= ",tb1.V_59 as tb1_V_59"          'ADD 2019/06/10
        strSQL &= ",tb1.V_60 as tb1_V_60"          'ADD 2019/06/10
        strSQL &= ",tb1.V_121 as tb1_V_121"          'ADD 2019/06/10
        strSQL &= ",tb1.V_61 as tb1_V_61"          'ADD 2019/06/10

        strSQL &= ",tb1.V_67 as tb1_V_67"
        strSQL &= ",tb1.V_69 as tb1_V_69"
        strSQL &= ",tb1.V_70 as tb1_V_70"
        strSQL &= ",tb1.V_71 as tb1_V_71"
        strSQL &= ",tb1.V_123 as tb1_V_123"
        strSQL &= ",tb1.V_72 as tb1_V_72"

        strSQL &= ",tb1.V_51A as tb1_V_51A"
        strSQL &= ",tb1.V_52A as tb1_V_52A"
        strSQL &= ",tb1.V_53A as tb1_V_53A"
        strSQL &= ",tb1.V_54A as tb1_V_54A"
        strSQL &= ",tb1.V_55A as tb1_V_55A"
        strSQL &= ",tb1.V_89 as tb1_V_89"
        strSQL &= ",tb1.V_91 as tb1_V_91"
        strSQL &= ",tb1.V_92 as tb1_V_92"
        strSQL &= ",tb1.V_93 as tb1_V_93"

        strSQL &= ",tb1.V_127 as tb1_V_127"           'ADD 2019/06/10
        strSQL &= ",tb1.V_94 as tb1_V_94"           'ADD 2019/06/10

        strSQL &= ",tb1.V_300 as tb1_V_300"
        strSQL &= ",tb1.V_301 as tb1_V_301"
        strSQL &= ",tb1.V_302 as tb1_V_302"
        strSQL &= ",tb1.V_303 as tb1_V_303"
        strSQL &= ",tb1.V_304 as tb1_V_304"
        strSQL &= ",tb1.V_305 as tb1_V_305"

        strSQL &= ",tb1.V_91A as tb1_V_91A"
        strSQL &= ",tb1.V_92A as tb1_V_92A"
        strSQL &= ",tb1.V_93A as tb1_V_93A"
        strSQL &= ",tb1.V_94A as tb1_V_94A"
        strSQL &= ",tb1.V_95A as tb1_V_95A"
        strSQL &= ",tb1.V_96A as tb1_V_96A"
        strSQL &= ",tb1.V_56A as tb1_V_56A"
        strSQL &= ",tb1.V_57A as tb1_V_57A"
        strSQL &= ",tb1.V_58A as tb1_V_58A"
        strSQL &= ",tb1.V_59A as tb1_V_59A"
        strSQL &= ",tb1.V_60A as tb1_V_60A"
        strSQL &= ",tb1.V_61A as tb1_V_61A"
        strSQL &= ",tb1.V_62A as tb1_V_62A"
        strSQL &= ",tb1.V_63A as tb1_V_63A"
        strSQL &= ",tb1.V_64A as tb1_V_64A"
        strSQL &= ",tb1.V_118A as tb1_V_118A"
        strSQL &= ",tb1.V_65A as tb1_V_65A"
        strSQL &= ",tb1.V_121A as tb1_V_121A"
        strSQL &= ",tb1.V_122A as tb1_V_122A"
        strSQL &= ",tb1.V_123A as tb1_V_123A"
        strSQL &= ",tb1.V_124A as tb1_V_124A"
        strSQL &= ",tb1.V_125A as tb1_V_125A"
        strSQL &= ",tb1.V_130A as tb1_V_130A"
        strSQL &= ",tb1.V_129A as tb1_V_129A"
        strSQL &= ",tb1.V_128A as tb1_V_128A"
        strSQL &= ",tb1.V_127A as tb1_V_127A"           '追加 2016/11/21
        strSQL &= ",tb1.V_126A as tb1_V_126A"           '追加 2016/11/21

        strSQL &= ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        ' Single quotes in g種別 are doubled so the text stays inside one SQL string literal; for
        ' example A'B is written as A''B and the query returns A'B as 種別.
        strSQL &= ",'" & Replace(g種別, "'", "''") & "' as 種別"
        ' The label joins the GetWarekiR year text with spaces removed, the character 年, and the
        ' month number from the "M月" format, which has no leading zero, so month 3 yields …年3月.
        strSQL &= ",'" & cm.GetWarekiR(g年月1).Replace(" ", "") & "年" & g年月1.ToString("M月") & "' as 年月1"
        strSQL &= ",'" & cm.GetWarekiR(g年月2).Replace(" ", "") & "年" & g年月2.ToString("M月") & "' as 年月2"

        ' 年月11 and 年月21 label the month before each period boundary. DateAdd steps back one
        ' calendar month, so month 1 becomes month 12 and GetWarekiR receives the earlier year; a
        ' day 31 start is clamped to the last day of the previous month, which the month-only
        ' label hides.
        Dim 年月1 As Date = DateAdd("M", -1, g年月1)
        Dim 年月2 As Date = DateAdd("M", -1, g年月2)
        strSQL &= ",'" & cm.GetWarekiR(年月1).Replace(" ", "") & "年" & 年月1.ToString("M月") & "' as 年月11"
        strSQL &= ",'" & cm.GetWarekiR(年月2).Replace(" ", "") & "年" & 年月2.ToString("M月") & "' as 年月21"

        strSQL &= ", hm1.TNM as hm1_TNM"
        strSQL &= ", hm1.HNM as hm1_HNM"
        strSQL &= ", tm1.TNM as tm1_TNM"
        ' Shows oldhcd when it is positive and the current hcd otherwise, zero-padded to three
        ' digits with no leading blank because of FM; oldhcd 0 and hcd 7 give 007. When the left
        ' join finds no 保険者マスタ row, both values are null and so is the result.
        strSQL &= ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        strSQL &= ", gm1.GENGO as gm1_GENGO"
        strSQL &= ", gm1.SDATE as gm1_SDATE"
        strSQL &= ", gm2.GENGO as gm2_GENGO"
        strSQL &= ", gm2.SDATE as gm2_SDATE"
        strSQL &= ", gm3.GENGO as gm3_GENGO"
        strSQL &= ", gm3.SDATE as gm3_SDATE"

        ' The 区分名 label is computed in VB from gikbn1 and gﾈﾝｹﾞﾂ and embedded as a constant, so
        ' every returned row carries the same value.
        strSQL &= ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"
        ' And binds tighter than Or, so the test reads (1 to 299) or 0 or 999. Those codes step
        ' gﾈﾝｹﾞﾂ back three months and every other code steps back two. For a gﾈﾝｹﾞﾂ in month 6,
        ' code 150 gives month 3 and code 300 gives month 4. IIf evaluates both DateAdd calls
        ' before choosing.
        Dim stuki As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' stuki is embedded through the default Date-to-String conversion, so this column's text
        ' follows the current culture's date format. The gm3 join below uses the yyyyMMdd form of
        ' the same date.
        strSQL &= ",'" & stuki & "' as stuki"

        strSQL &= " from 別表集V as tb1"

        ' Left joins keep each 別表集V row even when no master row matches; the master columns then
        ' come back null.
        strSQL &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        strSQL &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' The three GENGO joins are not tied to tb1. Each one takes every GENGO row whose
        ' SDATE–EDATE range covers its date (gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, stuki), written as an eight-digit
        ' yyyyMMdd literal. One covering row per date keeps one output row per tb1 row;
        ' overlapping ranges would multiply rows, and no match leaves that gm pair null.
        strSQL &= " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        strSQL &= " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        strSQL &= " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"

        ' The three filter values are concatenated unquoted via ToString, so each must render as a
        ' plain number for the statement to parse; only rows matching all three are read.
        strSQL &= "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.区分 =  " & gikbn1.ToString
        strSQL &= " ORDER BY tb1.hcd "
        strSQL &= ";"

        Try
            ' The report name and the finished statement both go to PrintExec, and its Boolean
            ' result alone decides this function's return value.
            If PrintExec("集V印刷31", strSQL) Then
                集V印刷31_Print = True
            End If
        Catch ex As Exception
            ' The report name is prefixed to the message with no separator, and the original
            ' exception is kept as InnerException. Failures while building the string above, such
            ' as in the cm calls, happen outside the Try and surface unwrapped.
            Throw New Exception("集V印刷31" & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Follows the same flow as 集V印刷31_Print, with the same table, joins, filter and labels, but
    ''' passes the name 集V印刷32 to PrintExec and selects fewer columns.
    ''' </summary>
    Public Function 集V印刷32_Print() As Boolean
        集V印刷32_Print = False
        Dim strSQL As String = ""

        strSQL = "select "
        strSQL &= " tb1.TUKI as tb1_TUKI"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.区分 as tb1_区分"

        ' Compared with 集V印刷31_Print, this list lacks V_97A, V_98A, V_111, V_113, V_115, V_117,
        ' V_119, V_121, V_123, V_127, V_304, V_95A and V_118A; every other tb1 column and alias
        ' matches.
        strSQL &= ",tb1.V_1 as tb1_V_1"
        strSQL &= ",tb1.V_3 as tb1_V_3"
        strSQL &= ",tb1.V_4 as tb1_V_4"
        strSQL &= ",tb1.V_5 as tb1_V_5"
        strSQL &= ",tb1.V_6 as tb1_V_6"
        strSQL &= ",tb1.V_12 as tb1_V_12"
        strSQL &= ",tb1.V_14 as tb1_V_14"

        strSQL &= ",tb1.V_15 as tb1_V_15"          'ADD 2019/06/10
        strSQL &= ",tb1.V_16 as tb1_V_16"          'ADD 2019/06/10
        strSQL &= ",tb1.V_17 as tb1_V_17"          'ADD 2019/06/10

        strSQL &= ",tb1.V_23 as tb1_V_23"
        strSQL &= ",tb1.V_25 as tb1_V_25"
        strSQL &= ",tb1.V_26 as tb1_V_26"
        strSQL &= ",tb1.V_27 as tb1_V_27"
        strSQL &= ",tb1.V_28 as tb1_V_28"
        strSQL &= ",tb1.V_34 as tb1_V_34"
        strSQL &= ",tb1.V_36 as tb1_V_36"

        strSQL &= ",tb1.V_37 as tb1_V_37"          'ADD 2019/06/10
        strSQL &= ",tb1.V_38 as tb1_V_38"          'ADD 2019/06/10
        strSQL &= ",tb1.V_39 as tb1_V_39"          'ADD 2019/06/10

        strSQL &= ",tb1.V_45 as tb1_V_45"
        strSQL &= ",tb1.V_47 as tb1_V_47"
        strSQL &= ",tb1.V_48 as tb1_V_48"
        strSQL &= ",tb1.V_49 as tb1_V_49"
        strSQL &= ",tb1.V_50 as tb1_V_50"
        strSQL &= ",tb1.V_56 as tb1_V_56"
        strSQL &= ",tb1.V_58 as tb1_V_58"

        strSQL &= ",tb1.V_59 as tb1_V_59"          'ADD 2019/06/10
        strSQL &= ",tb1.V_60 as tb1_V_60"          'ADD 2019/06/10
        strSQL &= ",tb1.V_61 as tb1_V_61"          'ADD 2019/06/10

        strSQL &= ",tb1.V_67 as tb1_V_67"
        strSQL &= ",tb1.V_69 as tb1_V_69"
        strSQL &= ",tb1.V_70 as tb1_V_70"
        strSQL &= ",tb1.V_71 as tb1_V_71"
        strSQL &= ",tb1.V_72 as tb1_V_72"
        strSQL &= ",tb1.V_51A as tb1_V_51A"
        strSQL &= ",tb1.V_52A as tb1_V_52A"
        strSQL &= ",tb1.V_53A as tb1_V_53A"
        strSQL &= ",tb1.V_54A as tb1_V_54A"
        strSQL &= ",tb1.V_55A as tb1_V_55A"
        strSQL &= ",tb1.V_89 as tb1_V_89"
        strSQL &= ",tb1.V_91 as tb1_V_91"
        strSQL &= ",tb1.V_92 as tb1_V_92"
        strSQL &= ",tb1.V_93 as tb1_V_93"
        strSQL &= ",tb1.V_94 as tb1_V_94"

        strSQL &= ",tb1.V_300 as tb1_V_300"
        strSQL &= ",tb1.V_301 as tb1_V_301"
        strSQL &= ",tb1.V_302 as tb1_V_302"
        strSQL &= ",tb1.V_303 as tb1_V_303"
        strSQL &= ",tb1.V_305 as tb1_V_305"

        strSQL &= ",tb1.V_91A as tb1_V_91A"
        strSQL &= ",tb1.V_92A as tb1_V_92A"
        strSQL &= ",tb1.V_93A as tb1_V_93A"
        strSQL &= ",tb1.V_94A as tb1_V_94A"
        strSQL &= ",tb1.V_96A as tb1_V_96A"
        strSQL &= ",tb1.V_56A as tb1_V_56A"
        strSQL &= ",tb1.V_57A as tb1_V_57A"
        strSQL &= ",tb1.V_58A as tb1_V_58A"
        strSQL &= ",tb1.V_59A as tb1_V_59A"
        strSQL &= ",tb1.V_60A as tb1_V_60A"
        strSQL &= ",tb1.V_61A as tb1_V_61A"
        strSQL &= ",tb1.V_62A as tb1_V_62A"
        strSQL &= ",tb1.V_63A as tb1_V_63A"
        strSQL &= ",tb1.V_64A as tb1_V_64A"
        strSQL &= ",tb1.V_65A as tb1_V_65A"
        strSQL &= ",tb1.V_121A as tb1_V_121A"
        strSQL &= ",tb1.V_122A as tb1_V_122A"
        strSQL &= ",tb1.V_123A as tb1_V_123A"
        strSQL &= ",tb1.V_124A as tb1_V_124A"
        strSQL &= ",tb1.V_125A as tb1_V_125A"
        strSQL &= ",tb1.V_130A as tb1_V_130A"
        strSQL &= ",tb1.V_129A as tb1_V_129A"
        strSQL &= ",tb1.V_128A as tb1_V_128A"
        strSQL &= ",tb1.V_127A as tb1_V_127A"      'ADD 2019/06/10
        strSQL &= ",tb1.V_126A as tb1_V_126A"           '追加 2016/11/21

        ' The constant label columns from here on are built exactly as in 集V印刷31_Print, including
        ' the quote doubling for g種別.
        strSQL &= ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        strSQL &= ",'" & Replace(g種別, "'", "''") & "' as 種別"
        strSQL &= ",'" & cm.GetWarekiR(g年月1).Replace(" ", "") & "年" & g年月1.ToString("M月") & "' as 年月1"
        strSQL &= ",'" & cm.GetWarekiR(g年月2).Replace(" ", "") & "年" & g年月2.ToString("M月") & "' as 年月2"

        Dim 年月1 As Date = DateAdd("M", -1, g年月1)
        Dim 年月2 As Date = DateAdd("M", -1, g年月2)
        strSQL &= ",'" & cm.GetWarekiR(年月1).Replace(" ", "") & "年" & 年月1.ToString("M月") & "' as 年月11"
        strSQL &= ",'" & cm.GetWarekiR(年月2).Replace(" ", "") & "年" & 年月2.ToString("M月") & "' as 年月21"

        strSQL &= ", hm1.TNM as hm1_TNM"
        strSQL &= ", hm1.HNM as hm1_HNM"
        strSQL &= ", tm1.TNM as tm1_TNM"
        strSQL &= ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        strSQL &= ", gm1.GENGO as gm1_GENGO"
        strSQL &= ", gm1.SDATE as gm1_SDATE"
        strSQL &= ", gm2.GENGO as gm2_GENGO"
        strSQL &= ", gm2.SDATE as gm2_SDATE"
        strSQL &= ", gm3.GENGO as gm3_GENGO"
        strSQL &= ", gm3.SDATE as gm3_SDATE"

        strSQL &= ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"
        ' Same period rule as before: codes 1 to 299, 0 and 999 go back three months from gﾈﾝｹﾞﾂ,
        ' and all others go back two.
        Dim stuki As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        strSQL &= ",'" & stuki & "' as stuki"

        strSQL &= " from 別表集V as tb1"

        strSQL &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        strSQL &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        strSQL &= " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        strSQL &= " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        strSQL &= " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"

        strSQL &= "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.区分 =  " & gikbn1.ToString
        strSQL &= " ORDER BY tb1.hcd "
        strSQL &= ";"

        Try
            ' True is returned only when PrintExec succeeds for 集V印刷32.
            If PrintExec("集V印刷32", strSQL) Then
                集V印刷32_Print = True
            End If
        Catch ex As Exception
            ' Wraps the failure with the 集V印刷32 prefix and keeps the original as InnerException.
            Throw New Exception("集V印刷32" & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Reads 別表集N instead of 別表集V and selects N_ columns. Otherwise it follows the same steps:
    ''' constant labels, master and GENGO joins, the same three-part filter, and a PrintExec call
    ''' under the name 集N印刷11.
    ''' </summary>
    Public Function 集N印刷11_Print() As Boolean
        集N印刷11_Print = False
        Dim strSQL As String = ""

        strSQL = "select "
        strSQL &= " tb1.TUKI as tb1_TUKI"
        strSQL &= ",tb1.N_2 as tb1_N_2"
        strSQL &= ",tb1.N_3 as tb1_N_3"
        strSQL &= ",tb1.N_4 as tb1_N_4"
        strSQL &= ",tb1.N_5 as tb1_N_5"
        strSQL &= ",tb1.N_12 as tb1_N_12"
        strSQL &= ",tb1.N_13 as tb1_N_13"
        strSQL &= ",tb1.N_14 as tb1_N_14"
        strSQL &= ",tb1.N_15 as tb1_N_15"
        strSQL &= ",tb1.N_22 as tb1_N_22"
        strSQL &= ",tb1.N_23 as tb1_N_23"
        strSQL &= ",tb1.N_24 as tb1_N_24"
        strSQL &= ",tb1.N_25 as tb1_N_25"
        strSQL &= ",tb1.N_32 as tb1_N_32"
        strSQL &= ",tb1.N_33 as tb1_N_33"
        strSQL &= ",tb1.N_34 as tb1_N_34"
        strSQL &= ",tb1.N_35 as tb1_N_35"
        strSQL &= ",tb1.N_42 as tb1_N_42"
        strSQL &= ",tb1.N_43 as tb1_N_43"
        strSQL &= ",tb1.N_44 as tb1_N_44"
        strSQL &= ",tb1.N_45 as tb1_N_45"
        strSQL &= ",tb1.N_52 as tb1_N_52"
        strSQL &= ",tb1.N_53 as tb1_N_53"
        strSQL &= ",tb1.N_54 as tb1_N_54"
        strSQL &= ",tb1.N_55 as tb1_N_55"
        strSQL &= ",tb1.N_62 as tb1_N_62"
        strSQL &= ",tb1.N_63 as tb1_N_63"
        strSQL &= ",tb1.N_64 as tb1_N_64"
        strSQL &= ",tb1.N_65 as tb1_N_65"
        strSQL &= ",tb1.N_41A as tb1_N_41A"
        strSQL &= ",tb1.N_42A as tb1_N_42A"
        strSQL &= ",tb1.N_43A as tb1_N_43A"
        strSQL &= ",tb1.N_44A as tb1_N_44A"
        strSQL &= ",tb1.N_82 as tb1_N_82"
        strSQL &= ",tb1.N_83 as tb1_N_83"
        strSQL &= ",tb1.N_84 as tb1_N_84"
        strSQL &= ",tb1.N_85 as tb1_N_85"
        ' TCD, HCD and 区分 sit in the middle of this list instead of first; because every column is
        ' aliased, their position does not change the names in the result set.
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.区分 as tb1_区分"
        strSQL &= ",tb1.N_102 as tb1_N_102"
        strSQL &= ",tb1.N_103 as tb1_N_103"
        strSQL &= ",tb1.N_104 as tb1_N_104"
        strSQL &= ",tb1.N_105 as tb1_N_105"
        strSQL &= ",tb1.N_111 as tb1_N_111"
        strSQL &= ",tb1.N_112 as tb1_N_112"
        strSQL &= ",tb1.N_113 as tb1_N_113"
        strSQL &= ",tb1.N_114 as tb1_N_114"
        strSQL &= ",tb1.N_115 as tb1_N_115"
        strSQL &= ",tb1.N_91A as tb1_N_91A"
        strSQL &= ",tb1.N_92A as tb1_N_92A"
        strSQL &= ",tb1.N_93A as tb1_N_93A"
        strSQL &= ",tb1.N_94A as tb1_N_94A"
        strSQL &= ",tb1.N_45A as tb1_N_45A"
        strSQL &= ",tb1.N_46A as tb1_N_46A"
        strSQL &= ",tb1.N_47A as tb1_N_47A"
        strSQL &= ",tb1.N_48A as tb1_N_48A"
        strSQL &= ",tb1.N_101A as tb1_N_101A"
        strSQL &= ",tb1.N_102A as tb1_N_102A"
        strSQL &= ",tb1.N_103A as tb1_N_103A"
        strSQL &= ",tb1.N_104A as tb1_N_104A"
        strSQL &= ",tb1.N_105A as tb1_N_105A"
        strSQL &= ",tb1.N_106A as tb1_N_106A"
        strSQL &= ",tb1.N_107A as tb1_N_107A"
        ' Unlike both 集V queries, this one builds no 年月11 or 年月21 columns; only the 年月1 and 年月2
        ' labels are produced.
        strSQL &= ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        strSQL &= ",'" & Replace(g種別, "'", "''") & "' as 種別"
        strSQL &= ",'" & cm.GetWarekiR(g年月1).Replace(" ", "") & "年" & g年月1.ToString("M月") & "' as 年月1"
        strSQL &= ",'" & cm.GetWarekiR(g年月2).Replace(" ", "") & "年" & g年月2.ToString("M月") & "' as 年月2"
        strSQL &= ", hm1.TNM as hm1_TNM"
        strSQL &= ", hm1.HNM as hm1_HNM"
        strSQL &= ", tm1.TNM as tm1_TNM"
        strSQL &= ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        strSQL &= ", gm1.GENGO as gm1_GENGO"
        strSQL &= ", gm1.SDATE as gm1_SDATE"
        strSQL &= ", gm2.GENGO as gm2_GENGO"
        strSQL &= ", gm2.SDATE as gm2_SDATE"
        strSQL &= ", gm3.GENGO as gm3_GENGO"
        strSQL &= ", gm3.SDATE as gm3_SDATE"

        strSQL &= ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"
        ' Same three-month versus two-month choice for stuki, driven by gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, which also
        ' selects the gm3 era row below.
        Dim stuki As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        strSQL &= ",'" & stuki & "' as stuki"

        ' The joins and filter after this point reference tb1 only by TCD, HCD and 区分, so they are
        ' unchanged from the 別表集V queries.
        strSQL &= " from 別表集N as tb1"

        strSQL &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        strSQL &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        strSQL &= " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        strSQL &= " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        strSQL &= " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"

        strSQL &= "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.区分 =  " & gikbn1.ToString
        strSQL &= " ORDER BY tb1.hcd "
        strSQL &= ";"

        Try
            ' PrintExec receives the name 集N印刷11 with this statement, and its result becomes the
            ' return value.
            If PrintExec("集N印刷11", strSQL) Then
                集N印刷11_Print = True
            End If
        Catch ex As Exception
            ' Wraps the failure with the 集N印刷11 prefix and keeps the original exception as
            ' InnerException.
            Throw New Exception("集N印刷11" & ex.Message, ex)
        End Try
    End Function

#End Region

End Class
End Namespace
