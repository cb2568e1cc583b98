' Builds one SELECT statement per report variant over the 別表V table and passes it, with the report
' name, to PrintExec, which performs the output. Each function returns True only when PrintExec
' reports success. Both functions read the same shared selection values (gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ,
' gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gikbn1) and the helper cm, so these must be set before either is
' called. Those values, and era strings computed in VB, are written directly into the SQL text.
' The two queries share their joins, filter and computed columns and differ only in which 別表V
' columns they select, with 21 taking a wider set.
Imports System
Imports System.Data.OleDb
Imports System.Linq
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Security.Cryptography
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports Microsoft.Reporting.WebForms
Imports System.Data.SqlClient

Namespace KLTAN13
Partial Public Class ClsPrint
    Inherits System.Web.UI.Page

    '***********************************************************************
    '*  機能    : 別表V印刷12
    '***********************************************************************
    Public Function 別V印刷12_Print() As Boolean

        別V印刷12_Print = False

        ' The statement is built up by appending fragments, so each fragment after the first must
        ' begin with a comma or a leading space to keep the SQL well formed.
        Dim SQLcmd As String = ""

        SQLcmd = "select "

        ' Every 別表V column comes back under a tb1_ alias, so it cannot collide with same-named
        ' columns of the joined tables, such as TCD and HCD in hm1 or TNM in tm1.
        SQLcmd += " tb1.TUKI as tb1_TUKI"
        SQLcmd += ",tb1.NENDO as tb1_NENDO"
        SQLcmd += ",tb1.TUKI as tb1_TUKI"
        SQLcmd += ",tb1.TCD as tb1_TCD"
        SQLcmd += ",tb1.HCD as tb1_HCD"
        SQLcmd += ",tb1.V_900 as tb1_V_900"
        SQLcmd += ",tb1.V_901 as tb1_V_901"
        SQLcmd += ",tb1.V_902 as tb1_V_902"
        SQLcmd += ",tb1.V_903 as tb1_V_903"
        SQLcmd += ",tb1.V_1 as tb1_V_1"
        SQLcmd += ",tb1.V_3 as tb1_V_3"
        SQLcmd += ",tb1.V_4 as tb1_V_4"
        SQLcmd += ",tb1.V_5 as tb1_V_5"
        SQLcmd += ",tb1.V_6 as tb1_V_6"
        SQLcmd += ",tb1.V_12 as tb1_V_12"
        SQLcmd += ",tb1.V_14 as tb1_V_14"
        SQLcmd += ",tb1.V_15 as tb1_V_15"
        SQLcmd += ",tb1.V_16 as tb1_V_16"
        SQLcmd += ",tb1.V_17 as tb1_V_17"
        SQLcmd += ",tb1.V_23 as tb1_V_23"
        SQLcmd += ",tb1.V_25 as tb1_V_25"
        SQLcmd += ",tb1.V_26 as tb1_V_26"
        SQLcmd += ",tb1.V_27 as tb1_V_27"
        SQLcmd += ",tb1.V_28 as tb1_V_28"
        SQLcmd += ",tb1.V_34 as tb1_V_34"
        SQLcmd += ",tb1.V_36 as tb1_V_36"
        SQLcmd += ",tb1.V_37 as tb1_V_37"
        SQLcmd += ",tb1.V_38 as tb1_V_38"
        SQLcmd += ",tb1.V_39 as tb1_V_39"
        SQLcmd += ",tb1.V_45 as tb1_V_45"
        SQLcmd += ",tb1.V_47 as tb1_V_47"
        SQLcmd += ",tb1.V_48 as tb1_V_48"
        SQLcmd += ",tb1.V_49 as tb1_V_49"
        SQLcmd += ",tb1.V_50 as tb1_V_50"
        SQLcmd += ",tb1.V_56 as tb1_V_56"
        SQLcmd += ",tb1.V_58 as tb1_V_58"
        SQLcmd += ",tb1.V_59 as tb1_V_59"
        SQLcmd += ",tb1.V_60 as tb1_V_60"
        SQLcmd += ",tb1.V_61 as tb1_V_61"
        SQLcmd += ",tb1.V_67 as tb1_V_67"
        SQLcmd += ",tb1.V_69 as tb1_V_69"
        SQLcmd += ",tb1.V_70 as tb1_V_70"
        SQLcmd += ",tb1.V_71 as tb1_V_71"
        SQLcmd += ",tb1.V_72 as tb1_V_72"
        SQLcmd += ",tb1.V_51A as tb1_V_51A"
        SQLcmd += ",tb1.V_52A as tb1_V_52A"
        SQLcmd += ",tb1.V_53A as tb1_V_53A"
        SQLcmd += ",tb1.V_54A as tb1_V_54A"
        SQLcmd += ",tb1.V_55A as tb1_V_55A"
        SQLcmd += ",tb1.V_89 as tb1_V_89"
        SQLcmd += ",tb1.V_91 as tb1_V_91"
        SQLcmd += ",tb1.V_92 as tb1_V_92"
        SQLcmd += ",tb1.V_93 as tb1_V_93"
        SQLcmd += ",tb1.V_94 as tb1_V_94"
        SQLcmd += ",tb1.V_300 as tb1_V_300"
        SQLcmd += ",tb1.V_301 as tb1_V_301"
        SQLcmd += ",tb1.V_302 as tb1_V_302"
        SQLcmd += ",tb1.V_303 as tb1_V_303"
        SQLcmd += ",tb1.V_305 as tb1_V_305"
        SQLcmd += ",tb1.区分 as tb1_区分"
        SQLcmd += ",tb1.V_91A as tb1_V_91A"
        SQLcmd += ",tb1.V_92A as tb1_V_92A"
        SQLcmd += ",tb1.V_93A as tb1_V_93A"
        SQLcmd += ",tb1.V_94A as tb1_V_94A"
        SQLcmd += ",tb1.V_96A as tb1_V_96A"
        SQLcmd += ",tb1.V_56A as tb1_V_56A"
        SQLcmd += ",tb1.V_57A as tb1_V_57A"
        SQLcmd += ",tb1.V_58A as tb1_V_58A"
        SQLcmd += ",tb1.V_59A as tb1_V_59A"
        SQLcmd += ",tb1.V_60A as tb1_V_60A"
        ' Era-year labels are produced in VB by cm, not by the database, and are embedded as
        ' quoted literals with all spaces stripped; every result row therefore carries identical
        ' values in these columns.
        SQLcmd += ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        ' Wareki1 to Wareki5 and Wareki01 to Wareki05 are the labels for gﾈﾝﾄﾞ shifted by +1..+5
        ' and -1..-5 years; for example, if gﾈﾝﾄﾞ is 2020-04-01, Wareki3 is built from 2023-04-01
        ' and Wareki02 from 2018-04-01.
        SQLcmd += ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        SQLcmd += ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        SQLcmd += ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        SQLcmd += ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        SQLcmd += ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"
        SQLcmd += ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        SQLcmd += ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        SQLcmd += ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        SQLcmd += ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        SQLcmd += ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"
        ' hm1 and tm1 come from left joins, so these names are NULL when the matching master row
        ' is missing rather than the 別表V row being dropped.
        SQLcmd += ", hm1.TNM as hm1_TNM"
        SQLcmd += ", hm1.HNM as hm1_HNM"
        SQLcmd += ", tm1.TNM as tm1_TNM"
        ' Formats the insurer code as at least three digits, preferring oldhcd when it is
        ' positive; oldhcd 7 gives "007", while oldhcd 0 or NULL falls back to hcd, so hcd 45
        ' gives "045".
        SQLcmd += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        ' gm1, gm2 and gm3 give the era name and its start date for three reference dates: gﾈﾝﾄﾞ,
        ' gﾈﾝｹﾞﾂ and stuki respectively.
        SQLcmd += ", gm1.GENGO as gm1_GENGO"
        SQLcmd += ", gm1.SDATE as gm1_SDATE"
        SQLcmd += ", gm2.GENGO as gm2_GENGO"
        SQLcmd += ", gm2.SDATE as gm2_SDATE"
        SQLcmd += ", gm3.GENGO as gm3_GENGO"
        SQLcmd += ", gm3.SDATE as gm3_SDATE"
        ' The category name is computed by cm from gikbn1 and gﾈﾝｹﾞﾂ and embedded as a literal,
        ' like the era labels.
        SQLcmd += ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"
        ' VB's And binds tighter than Or, so the test reads (1..299) or 0 or 999; those codes go
        ' back three months and every other code goes back two. Example: gﾈﾝｹﾞﾂ 2023-06-01 with
        ' code 150 gives 2023-03-01, and with code 300 gives 2023-04-01. IIf evaluates both
        ' DateAdd calls before choosing.
        Dim stuki As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' stuki is written with the default Date-to-String conversion, whereas the gm3 join below
        ' formats the same date as yyyyMMdd.
        SQLcmd += ",'" & stuki & "' as stuki"

        SQLcmd += " from 別表V as tb1"
        ' A left join is used so that a 別表V row still prints when no insurer master row matches on
        ' both TCD and HCD.
        SQLcmd += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        SQLcmd += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' The GENGO joins have no link to tb1; each picks the era row whose SDATE..EDATE range
        ' contains the given date. The range test compares yyyyMMdd strings, which sort in date
        ' order, and the gm columns are NULL when no era row covers the date.
        SQLcmd += " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        SQLcmd += " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        SQLcmd += " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"
        ' The filter narrows 別表V to one prefecture, one insurer, one month, one fiscal year and
        ' one category. The fixed range test means an insurer number outside 1..887, such as 0 or
        ' 999, selects no rows even though stuki handles those codes. TUKI and NENDO are compared
        ' against the Date values converted to text by &.
        SQLcmd += "  where " & _
        "tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   and   " & _
        "tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "   and   " & _
        "tb1.HCD between 001 and 887   and   " & _
        "tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'   and   " & _
        "tb1.NENDO =  '" & gﾈﾝﾄﾞ & "'   and   " & _
        "tb1.区分 =  " & gikbn1.ToString

        ' The statement is terminated with a semicolon before it is handed to PrintExec.
        SQLcmd += " ORDER BY tb1.hcd "
        SQLcmd += ";"

        ' The name passed to PrintExec identifies the report layout. If PrintExec returns False,
        ' the function result stays at the False set at entry.
        Try
            '印刷処理(呼出)（印刷処理名，ＳＱＬ文）
            If PrintExec("別V印刷12", SQLcmd) = True Then
                '帳票出力
                別V印刷12_Print = True

            End If

        Catch ex As Exception
            ' Rethrows with the report name prefixed directly to the original message, with no
            ' separator. The original exception is kept as InnerException so its stack trace
            ' survives.
            Throw New Exception("別V印刷12" & ex.Message, ex)
        Finally

        End Try

    End Function


    '***********************************************************************
    '*  機能    : 別表V印刷21
    '***********************************************************************
    Public Function 別V印刷21_Print() As Boolean

        別V印刷21_Print = False

        ' Built the same way as 別V印刷12_Print; only the selected 別表V columns differ, so changes to
        ' joins, filter or computed columns need to be made in both functions.
        Dim SQLcmd As String = ""

        SQLcmd = "select "

        SQLcmd += " tb1.TUKI as tb1_TUKI"
        SQLcmd += ",tb1.NENDO as tb1_NENDO"
        SQLcmd += ",tb1.TUKI as tb1_TUKI"
        SQLcmd += ",tb1.TCD as tb1_TCD"
        SQLcmd += ",tb1.HCD as tb1_HCD"
        SQLcmd += ",tb1.V_900 as tb1_V_900"
        SQLcmd += ",tb1.V_901 as tb1_V_901"
        SQLcmd += ",tb1.V_902 as tb1_V_902"
        SQLcmd += ",tb1.V_903 as tb1_V_903"
        SQLcmd += ",tb1.V_1 as tb1_V_1"
        SQLcmd += ",tb1.V_3 as tb1_V_3"
        SQLcmd += ",tb1.V_4 as tb1_V_4"
        SQLcmd += ",tb1.V_5 as tb1_V_5"
        ' Compared with the 12 variant, this list adds V_111, V_113, V_115, V_117, V_119, V_121,
        ' V_123 and V_127, each placed next to the columns it accompanies.
        SQLcmd += ",tb1.V_111 as tb1_V_111"
        SQLcmd += ",tb1.V_6 as tb1_V_6"
        SQLcmd += ",tb1.V_12 as tb1_V_12"
        SQLcmd += ",tb1.V_14 as tb1_V_14"
        SQLcmd += ",tb1.V_15 as tb1_V_15"
        SQLcmd += ",tb1.V_16 as tb1_V_16"
        SQLcmd += ",tb1.V_113 as tb1_V_113"
        SQLcmd += ",tb1.V_17 as tb1_V_17"
        SQLcmd += ",tb1.V_23 as tb1_V_23"
        SQLcmd += ",tb1.V_25 as tb1_V_25"
        SQLcmd += ",tb1.V_26 as tb1_V_26"
        SQLcmd += ",tb1.V_27 as tb1_V_27"
        SQLcmd += ",tb1.V_115 as tb1_V_115"
        SQLcmd += ",tb1.V_28 as tb1_V_28"
        SQLcmd += ",tb1.V_34 as tb1_V_34"
        SQLcmd += ",tb1.V_36 as tb1_V_36"
        SQLcmd += ",tb1.V_37 as tb1_V_37"
        SQLcmd += ",tb1.V_38 as tb1_V_38"
        SQLcmd += ",tb1.V_117 as tb1_V_117"
        SQLcmd += ",tb1.V_39 as tb1_V_39"
        SQLcmd += ",tb1.V_45 as tb1_V_45"
        SQLcmd += ",tb1.V_47 as tb1_V_47"
        SQLcmd += ",tb1.V_48 as tb1_V_48"
        SQLcmd += ",tb1.V_49 as tb1_V_49"
        SQLcmd += ",tb1.V_119 as tb1_V_119"
        SQLcmd += ",tb1.V_50 as tb1_V_50"
        SQLcmd += ",tb1.V_56 as tb1_V_56"
        SQLcmd += ",tb1.V_58 as tb1_V_58"
        SQLcmd += ",tb1.V_59 as tb1_V_59"
        SQLcmd += ",tb1.V_60 as tb1_V_60"
        SQLcmd += ",tb1.V_121 as tb1_V_121"
        SQLcmd += ",tb1.V_61 as tb1_V_61"
        SQLcmd += ",tb1.V_67 as tb1_V_67"
        SQLcmd += ",tb1.V_69 as tb1_V_69"
        SQLcmd += ",tb1.V_70 as tb1_V_70"
        SQLcmd += ",tb1.V_71 as tb1_V_71"
        SQLcmd += ",tb1.V_123 as tb1_V_123"
        SQLcmd += ",tb1.V_72 as tb1_V_72"
        SQLcmd += ",tb1.V_51A as tb1_V_51A"
        SQLcmd += ",tb1.V_52A as tb1_V_52A"
        SQLcmd += ",tb1.V_53A as tb1_V_53A"
        SQLcmd += ",tb1.V_54A as tb1_V_54A"
        SQLcmd += ",tb1.V_55A as tb1_V_55A"
        SQLcmd += ",tb1.V_89 as tb1_V_89"
        SQLcmd += ",tb1.V_91 as tb1_V_91"
        SQLcmd += ",tb1.V_92 as tb1_V_92"
        SQLcmd += ",tb1.V_93 as tb1_V_93"
        SQLcmd += ",tb1.V_127 as tb1_V_127"
        SQLcmd += ",tb1.V_94 as tb1_V_94"
        SQLcmd += ",tb1.V_300 as tb1_V_300"
        SQLcmd += ",tb1.V_301 as tb1_V_301"
        SQLcmd += ",tb1.V_302 as tb1_V_302"
        SQLcmd += ",tb1.V_303 as tb1_V_303"
        ' V_304 is selected here but not in the 12 variant.
        SQLcmd += ",tb1.V_304 as tb1_V_304"
        SQLcmd += ",tb1.V_305 as tb1_V_305"
        SQLcmd += ",tb1.区分 as tb1_区分"
        SQLcmd += ",tb1.V_91A as tb1_V_91A"
        SQLcmd += ",tb1.V_92A as tb1_V_92A"
        SQLcmd += ",tb1.V_93A as tb1_V_93A"
        SQLcmd += ",tb1.V_94A as tb1_V_94A"
        ' The A-suffixed block is wider than in the 12 variant: V_95A, V_97A, V_98A and V_61A
        ' through V_65A plus V_118A are additional.
        SQLcmd += ",tb1.V_95A as tb1_V_95A"
        SQLcmd += ",tb1.V_96A as tb1_V_96A"
        SQLcmd += ",tb1.V_97A as tb1_V_97A"
        SQLcmd += ",tb1.V_98A as tb1_V_98A"
        SQLcmd += ",tb1.V_56A as tb1_V_56A"
        SQLcmd += ",tb1.V_57A as tb1_V_57A"
        SQLcmd += ",tb1.V_58A as tb1_V_58A"
        SQLcmd += ",tb1.V_59A as tb1_V_59A"
        SQLcmd += ",tb1.V_60A as tb1_V_60A"
        SQLcmd += ",tb1.V_61A as tb1_V_61A"
        SQLcmd += ",tb1.V_62A as tb1_V_62A"
        SQLcmd += ",tb1.V_63A as tb1_V_63A"
        SQLcmd += ",tb1.V_64A as tb1_V_64A"
        SQLcmd += ",tb1.V_118A as tb1_V_118A"
        SQLcmd += ",tb1.V_65A as tb1_V_65A"
        ' The era labels use the same offsets from gﾈﾝﾄﾞ as in 別V印刷12_Print: Wareki from
        ' GetWareki, and the shifted years from GetWarekiR.
        SQLcmd += ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        SQLcmd += ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        SQLcmd += ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        SQLcmd += ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        SQLcmd += ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        SQLcmd += ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"
        SQLcmd += ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        SQLcmd += ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        SQLcmd += ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        SQLcmd += ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        SQLcmd += ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"
        SQLcmd += ", hm1.TNM as hm1_TNM"
        SQLcmd += ", hm1.HNM as hm1_HNM"
        SQLcmd += ", tm1.TNM as tm1_TNM"
        ' The same three-digit code rule applies: a positive oldhcd wins, otherwise hcd is used.
        SQLcmd += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        SQLcmd += ", gm1.GENGO as gm1_GENGO"
        SQLcmd += ", gm1.SDATE as gm1_SDATE"
        SQLcmd += ", gm2.GENGO as gm2_GENGO"
        SQLcmd += ", gm2.SDATE as gm2_SDATE"
        SQLcmd += ", gm3.GENGO as gm3_GENGO"
        SQLcmd += ", gm3.SDATE as gm3_SDATE"
        SQLcmd += ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"
        ' Uses the same insurer-code rule for stuki as in the 12 variant: a three-month step back
        ' for 1..299, 0 or 999, and two months otherwise.
        Dim stuki As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        SQLcmd += ",'" & stuki & "' as stuki"

        SQLcmd += " from 別表V as tb1"
        SQLcmd += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        SQLcmd += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        SQLcmd += " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        SQLcmd += " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        SQLcmd += " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"
        ' Uses the same single-insurer, single-month filter as 別V印刷12_Print, including the fixed
        ' 1..887 range on HCD.
        SQLcmd += "  where " & _
        "tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   and   " & _
        "tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "   and   " & _
        "tb1.HCD between 001 and 887   and   " & _
        "tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'   and   " & _
        "tb1.NENDO =  '" & gﾈﾝﾄﾞ & "'   and   " & _
        "tb1.区分 =  " & gikbn1.ToString

        SQLcmd += " ORDER BY tb1.hcd "
        SQLcmd += ";"

        ' PrintExec receives the report name 別V印刷21, which selects this variant's layout. The
        ' function returns True only on its success.
        Try
            '印刷処理(呼出)（印刷処理名，ＳＱＬ文）
            If PrintExec("別V印刷21", SQLcmd) = True Then
                '帳票出力
                別V印刷21_Print = True

            End If

        Catch ex As Exception
            ' Wraps any failure with the 別V印刷21 prefix and keeps the original exception as
            ' InnerException, so callers can tell which report variant failed.
            Throw New Exception("別V印刷21" & ex.Message, ex)
        Finally

        End Try

    End Function
End Class
End Namespace
