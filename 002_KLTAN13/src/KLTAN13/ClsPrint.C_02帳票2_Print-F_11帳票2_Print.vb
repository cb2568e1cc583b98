' Builds and runs two report queries that share one shape. Each selects one table's numbered
' columns, adds literal columns for era-formatted years and derived months, and joins the insurer,
' prefecture and era lookup tables. It then hands the SQL text to PrintExec under a report name.
' Both methods read the same page-level fields (gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ,
' gikbn1), so those must be set before either is called. They differ only in source table, column
' prefix, DIV range and sort, and each rethrows failures with its report name prefixed.
Imports KLTAN13.Const_MM
Imports System.Drawing.Printing
Imports System.Web.UI
Imports System.Web
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System
Imports KLTAN13.Const_MM.Consts_ここまで

Imports iTextSharp.text
Imports iTextSharp.text.pdf
Namespace KLTAN13
Partial Public Class ClsPrint : Inherits System.Web.UI.Page

    ''' <summary>
    ''' Selects CC_01 rows for the current prefecture, insurer, month and category with DIV 5
    ''' through 8, and prints them as the C_02帳票2 report; returns True only when PrintExec reports
    ''' success.
    ''' </summary>
    Public Function C_02帳票2_Print() As Boolean
        ' Stays False unless PrintExec returns True, so a False from PrintExec is returned as is
        ' rather than raised.
        Dim e As Boolean = False
        Dim s As String = ""
        s = "select "
        ' The tb1_ prefix keeps table columns apart from joined columns that share names, such as
        ' hm1.TNM and tm1.TNM or hm1.hcd.
        s &= " tb1.TUKI as tb1_TUKI"
        s &= ",tb1.TCD as tb1_TCD"
        s &= ",tb1.HCD as tb1_HCD"
        s &= ",tb1.NENDO as tb1_NENDO"
        s &= ",tb1.区分 as tb1_区分"
        s &= ",tb1.CC_011 as tb1_CC_011"
        s &= ",tb1.CC_012 as tb1_CC_012"
        s &= ",tb1.CC_013 as tb1_CC_013"
        s &= ",tb1.CC_014 as tb1_CC_014"
        s &= ",tb1.CC_015 as tb1_CC_015"
        s &= ",tb1.CC_016 as tb1_CC_016"
        s &= ",tb1.CC_018 as tb1_CC_018"
        s &= ",tb1.CC_020 as tb1_CC_020"
        s &= ",tb1.CC_021 as tb1_CC_021"
        s &= ",tb1.CC_022 as tb1_CC_022"
        s &= ",tb1.CC_023 as tb1_CC_023"
        s &= ",tb1.CC_024 as tb1_CC_024"
        s &= ",tb1.CC_025 as tb1_CC_025"
        s &= ",tb1.CC_026 as tb1_CC_026"
        s &= ",tb1.CC_028 as tb1_CC_028"
        s &= ",tb1.CC_030 as tb1_CC_030"
        s &= ",tb1.CC_031 as tb1_CC_031"
        s &= ",tb1.CC_032 as tb1_CC_032"
        s &= ",tb1.CC_033 as tb1_CC_033"
        s &= ",tb1.CC_034 as tb1_CC_034"
        s &= ",tb1.CC_035 as tb1_CC_035"
        s &= ",tb1.CC_036 as tb1_CC_036"
        s &= ",tb1.CC_038 as tb1_CC_038"
        s &= ",tb1.CC_040 as tb1_CC_040"
        s &= ",tb1.CC_041 as tb1_CC_041"
        s &= ",tb1.CC_042 as tb1_CC_042"
        s &= ",tb1.CC_043 as tb1_CC_043"
        s &= ",tb1.CC_044 as tb1_CC_044"
        s &= ",tb1.CC_045 as tb1_CC_045"
        s &= ",tb1.CC_046 as tb1_CC_046"
        s &= ",tb1.CC_048 as tb1_CC_048"
        s &= ",tb1.CC_050 as tb1_CC_050"
        s &= ",tb1.CC_051 as tb1_CC_051"
        s &= ",tb1.CC_052 as tb1_CC_052"
        s &= ",tb1.CC_053 as tb1_CC_053"
        s &= ",tb1.CC_054 as tb1_CC_054"
        s &= ",tb1.CC_055 as tb1_CC_055"
        s &= ",tb1.CC_056 as tb1_CC_056"
        s &= ",tb1.CC_058 as tb1_CC_058"
        s &= ",tb1.CC_060 as tb1_CC_060"
        s &= ",tb1.CC_061 as tb1_CC_061"
        s &= ",tb1.CC_062 as tb1_CC_062"
        s &= ",tb1.CC_063 as tb1_CC_063"
        s &= ",tb1.CC_064 as tb1_CC_064"
        s &= ",tb1.CC_065 as tb1_CC_065"
        s &= ",tb1.CC_066 as tb1_CC_066"
        s &= ",tb1.CC_068 as tb1_CC_068"
        s &= ",tb1.CC_070 as tb1_CC_070"
        s &= ",tb1.CC_071 as tb1_CC_071"
        s &= ",tb1.CC_072 as tb1_CC_072"
        s &= ",tb1.CC_073 as tb1_CC_073"
        s &= ",tb1.CC_074 as tb1_CC_074"
        s &= ",tb1.CC_075 as tb1_CC_075"
        s &= ",tb1.CC_076 as tb1_CC_076"
        s &= ",tb1.CC_078 as tb1_CC_078"
        s &= ",tb1.CC_080 as tb1_CC_080"
        s &= ",tb1.CC_081 as tb1_CC_081"
        s &= ",tb1.CC_082 as tb1_CC_082"
        s &= ",tb1.CC_083 as tb1_CC_083"
        s &= ",tb1.CC_084 as tb1_CC_084"
        s &= ",tb1.CC_085 as tb1_CC_085"
        s &= ",tb1.CC_086 as tb1_CC_086"
        s &= ",tb1.CC_088 as tb1_CC_088"
        s &= ",tb1.CC_090 as tb1_CC_090"
        s &= ",tb1.CC_091 as tb1_CC_091"
        s &= ",tb1.CC_092 as tb1_CC_092"
        s &= ",tb1.CC_093 as tb1_CC_093"
        s &= ",tb1.CC_094 as tb1_CC_094"
        s &= ",tb1.CC_095 as tb1_CC_095"
        s &= ",tb1.CC_096 as tb1_CC_096"
        s &= ",tb1.CC_098 as tb1_CC_098"
        s &= ",tb1.CC_101 as tb1_CC_101"
        s &= ",tb1.CC_102 as tb1_CC_102"
        s &= ",tb1.CC_103 as tb1_CC_103"
        s &= ",tb1.CC_104 as tb1_CC_104"
        s &= ",tb1.CC_105 as tb1_CC_105"
        s &= ",tb1.CC_106 as tb1_CC_106"
        s &= ",tb1.CC_108 as tb1_CC_108"
        s &= ",tb1.DIV as tb1_DIV"
        ' Columns ending in 9 are listed after DIV rather than in numeric sequence, and the
        ' numbering has no column ending in 7.
        s &= ",tb1.CC_019 as tb1_CC_019"
        s &= ",tb1.CC_029 as tb1_CC_029"
        s &= ",tb1.CC_039 as tb1_CC_039"
        s &= ",tb1.CC_049 as tb1_CC_049"
        s &= ",tb1.CC_059 as tb1_CC_059"
        s &= ",tb1.CC_069 as tb1_CC_069"
        s &= ",tb1.CC_079 as tb1_CC_079"
        s &= ",tb1.CC_089 as tb1_CC_089"
        s &= ",tb1.CC_099 as tb1_CC_099"
        s &= ",tb1.CC_109 as tb1_CC_109"
        ' Year labels are computed in VB, not SQL, and inlined as quoted literals, so every row
        ' carries the same value; spaces are stripped from each, and only this base column uses
        ' GetWareki while the offset columns use GetWarekiR.
        s = s & ",'" & cm.GetWareki(CStr(gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki"
        ' Offsets run +1 to +5 years (Wareki1 to Wareki5) and -1 to -5 (Wareki01 to Wareki05) from
        ' gﾈﾝﾄﾞ; DateAdd keeps month and day, so 2020/04/01 gives 2021/04/01 for Wareki1 and
        ' 2019/04/01 for Wareki01.
        s = s & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", 1, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki1"
        s = s & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", 2, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki2"
        s = s & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", 3, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki3"
        s = s & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", 4, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki4"
        s = s & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", 5, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki5"
        s = s & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -1, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki01"
        s = s & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -2, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki02"
        s = s & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -3, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki03"
        s = s & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -4, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki04"
        s = s & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -5, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki05"
        s &= ", hm1.TNM as hm1_TNM"
        s &= ", hm1.HNM as hm1_HNM"
        s &= ", tm1.TNM as tm1_TNM"
        ' Shows the insurer code as three zero-padded digits, preferring oldhcd when it is
        ' positive: oldhcd 7 gives "007", while oldhcd 0 or null makes the condition false and hcd
        ' is used instead.
        s &= ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        ' gm1, gm2 and gm3 supply the era name and start date for gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ and t
        ' respectively.
        s &= ", gm1.GENGO as gm1_GENGO"
        s &= ", gm1.SDATE as gm1_SDATE"
        s &= ", gm2.GENGO as gm2_GENGO"
        s &= ", gm2.SDATE as gm2_SDATE"
        s &= ", gm3.GENGO as gm3_GENGO"
        s &= ", gm3.SDATE as gm3_SDATE"
        ' Steps back two months when gﾈﾝｹﾞﾂ is before 2002/06/01 and three months from then on, so
        ' both 2002/05/01 and 2002/06/01 yield 2002/03/01; CStr makes the text follow the current
        ' culture's date format.
        s = s & ",'" & CStr(If(gﾈﾝｹﾞﾂ < CDate("2002/06/01"), DateAdd("m", -2, gﾈﾝｹﾞﾂ), DateAdd("m", -3, gﾈﾝｹﾞﾂ))) & "' as 計算"
        ' The category label comes from cm.区分名表示2 for gikbn1 at gﾈﾝｹﾞﾂ and is inlined as a literal
        ' like the year labels.
        s = s & ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"
        ' VB's And binds tighter than Or, so the test reads (1 to 299) or 0 or 999; those insurers
        ' go three months back and all others two, e.g. gﾈﾝｹﾞﾂ 2020/05/01 gives 2020/02/01 for
        ' insurer 150 and 2020/03/01 for 300. IIf evaluates both DateAdd calls before choosing.
        Dim t As Date = CDate(IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ)))
        ' The same t feeds both the stuki column and the gm3 join, so the shown month and its era
        ' always agree.
        s = s & ",'" & CStr(t) & "' as stuki"
        s &= " from CC_01 as tb1"
        ' Left joins keep each tb1 row when no master row matches, leaving those columns null; a
        ' key matching several rows repeats the tb1 row once per match.
        s &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        s &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' Dates are compared as yyyyMMdd text, which sorts in date order, so a GENGO row matches
        ' when its inclusive SDATE to EDATE range covers gﾈﾝﾄﾞ, provided those columns hold the
        ' same eight-digit form.
        s = s & " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        s = s & " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        s = s & " left join GENGO as gm3 on gm3.SDATE <= '" & t.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & t.ToString("yyyyMMdd") & "'"
        ' Numeric keys are inlined unquoted, while TUKI is compared with the quoted CStr text of
        ' gﾈﾝｹﾞﾂ, so rows match only when TUKI holds the date in exactly that text form.
        s = s & "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & "   and   tb1.TUKI =  '" & CStr(gﾈﾝｹﾞﾂ) & "'   and   tb1.区分 =  " & gikbn1.ToString() & "  and   tb1.DIV between 5 and 8"
        ' 区分 is already fixed by the WHERE clause, so rows effectively come out in DIV order.
        s &= " ORDER BY  tb1.区分 ASC,tb1.DIV ASC"
        s &= ";"
        ' Any exception raised while building the result or printing is caught here and wrapped.
        Try
            If PrintExec("C_02帳票2", s) Then
                e = True
            End If
        Catch x As Exception
            ' The new message is the report name followed directly by the original message with no
            ' separator, and the original exception is kept as the inner exception.
            Throw New Exception("C_02帳票2" & x.Message, x)
        End Try
        Return e
    End Function

    ''' <summary>
    ''' Runs the same query shape as C_02帳票2 but over FC_01 and FC1_ columns, restricted to DIV 1
    ''' through 4, and prints it as F_11帳票2. Year labels, derived months, joins and key filters are
    ''' built identically, so keep the two methods in step when changing either.
    ''' </summary>
    Public Function F_11帳票2_Print() As Boolean
        Dim e As Boolean = False
        Dim s As String = ""
        s = "select "
        s &= " tb1.TUKI as tb1_TUKI"
        s &= ",tb1.TCD as tb1_TCD"
        s &= ",tb1.HCD as tb1_HCD"
        s &= ",tb1.NENDO as tb1_NENDO"
        s &= ",tb1.区分 as tb1_区分"
        ' FC1_ columns follow the same numbering and gaps as the CC_ columns in C_02帳票2.
        s &= ",tb1.FC1_011 as tb1_FC1_011"
        s &= ",tb1.FC1_012 as tb1_FC1_012"
        s &= ",tb1.FC1_013 as tb1_FC1_013"
        s &= ",tb1.FC1_014 as tb1_FC1_014"
        s &= ",tb1.FC1_015 as tb1_FC1_015"
        s &= ",tb1.FC1_016 as tb1_FC1_016"
        s &= ",tb1.FC1_018 as tb1_FC1_018"
        s &= ",tb1.FC1_020 as tb1_FC1_020"
        s &= ",tb1.FC1_021 as tb1_FC1_021"
        s &= ",tb1.FC1_022 as tb1_FC1_022"
        s &= ",tb1.FC1_023 as tb1_FC1_023"
        s &= ",tb1.FC1_024 as tb1_FC1_024"
        s &= ",tb1.FC1_025 as tb1_FC1_025"
        s &= ",tb1.FC1_026 as tb1_FC1_026"
        s &= ",tb1.FC1_028 as tb1_FC1_028"
        s &= ",tb1.FC1_030 as tb1_FC1_030"
        s &= ",tb1.FC1_031 as tb1_FC1_031"
        s &= ",tb1.FC1_032 as tb1_FC1_032"
        s &= ",tb1.FC1_033 as tb1_FC1_033"
        s &= ",tb1.FC1_034 as tb1_FC1_034"
        s &= ",tb1.FC1_035 as tb1_FC1_035"
        s &= ",tb1.FC1_036 as tb1_FC1_036"
        s &= ",tb1.FC1_038 as tb1_FC1_038"
        s &= ",tb1.FC1_040 as tb1_FC1_040"
        s &= ",tb1.FC1_041 as tb1_FC1_041"
        s &= ",tb1.FC1_042 as tb1_FC1_042"
        s &= ",tb1.FC1_043 as tb1_FC1_043"
        s &= ",tb1.FC1_044 as tb1_FC1_044"
        s &= ",tb1.FC1_045 as tb1_FC1_045"
        s &= ",tb1.FC1_046 as tb1_FC1_046"
        s &= ",tb1.FC1_048 as tb1_FC1_048"
        s &= ",tb1.FC1_050 as tb1_FC1_050"
        s &= ",tb1.FC1_051 as tb1_FC1_051"
        s &= ",tb1.FC1_052 as tb1_FC1_052"
        s &= ",tb1.FC1_053 as tb1_FC1_053"
        s &= ",tb1.FC1_054 as tb1_FC1_054"
        s &= ",tb1.FC1_055 as tb1_FC1_055"
        s &= ",tb1.FC1_056 as tb1_FC1_056"
        s &= ",tb1.FC1_058 as tb1_FC1_058"
        s &= ",tb1.FC1_060 as tb1_FC1_060"
        s &= ",tb1.FC1_061 as tb1_FC1_061"
        s &= ",tb1.FC1_062 as tb1_FC1_062"
        s &= ",tb1.FC1_063 as tb1_FC1_063"
        s &= ",tb1.FC1_064 as tb1_FC1_064"
        s &= ",tb1.FC1_065 as tb1_FC1_065"
        s &= ",tb1.FC1_066 as tb1_FC1_066"
        s &= ",tb1.FC1_068 as tb1_FC1_068"
        s &= ",tb1.FC1_070 as tb1_FC1_070"
        s &= ",tb1.FC1_071 as tb1_FC1_071"
        s &= ",tb1.FC1_072 as tb1_FC1_072"
        s &= ",tb1.FC1_073 as tb1_FC1_073"
        s &= ",tb1.FC1_074 as tb1_FC1_074"
        s &= ",tb1.FC1_075 as tb1_FC1_075"
        s &= ",tb1.FC1_076 as tb1_FC1_076"
        s &= ",tb1.FC1_078 as tb1_FC1_078"
        s &= ",tb1.FC1_080 as tb1_FC1_080"
        s &= ",tb1.FC1_081 as tb1_FC1_081"
        s &= ",tb1.FC1_082 as tb1_FC1_082"
        s &= ",tb1.FC1_083 as tb1_FC1_083"
        s &= ",tb1.FC1_084 as tb1_FC1_084"
        s &= ",tb1.FC1_085 as tb1_FC1_085"
        s &= ",tb1.FC1_086 as tb1_FC1_086"
        s &= ",tb1.FC1_088 as tb1_FC1_088"
        s &= ",tb1.FC1_090 as tb1_FC1_090"
        s &= ",tb1.FC1_091 as tb1_FC1_091"
        s &= ",tb1.FC1_092 as tb1_FC1_092"
        s &= ",tb1.FC1_093 as tb1_FC1_093"
        s &= ",tb1.FC1_094 as tb1_FC1_094"
        s &= ",tb1.FC1_095 as tb1_FC1_095"
        s &= ",tb1.FC1_096 as tb1_FC1_096"
        s &= ",tb1.FC1_098 as tb1_FC1_098"
        s &= ",tb1.FC1_101 as tb1_FC1_101"
        s &= ",tb1.FC1_102 as tb1_FC1_102"
        s &= ",tb1.FC1_103 as tb1_FC1_103"
        s &= ",tb1.FC1_104 as tb1_FC1_104"
        s &= ",tb1.FC1_105 as tb1_FC1_105"
        s &= ",tb1.FC1_106 as tb1_FC1_106"
        s &= ",tb1.FC1_108 as tb1_FC1_108"
        s &= ",tb1.DIV as tb1_DIV"
        s &= ",tb1.FC1_019 as tb1_FC1_019"
        s &= ",tb1.FC1_029 as tb1_FC1_029"
        s &= ",tb1.FC1_039 as tb1_FC1_039"
        s &= ",tb1.FC1_049 as tb1_FC1_049"
        s &= ",tb1.FC1_059 as tb1_FC1_059"
        s &= ",tb1.FC1_069 as tb1_FC1_069"
        s &= ",tb1.FC1_079 as tb1_FC1_079"
        s &= ",tb1.FC1_089 as tb1_FC1_089"
        s &= ",tb1.FC1_099 as tb1_FC1_099"
        s &= ",tb1.FC1_109 as tb1_FC1_109"
        ' Identical year-label construction to C_02帳票2: GetWareki for the base year, GetWarekiR
        ' for offsets of plus and minus one to five years.
        s = s & ",'" & cm.GetWareki(CStr(gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki"
        s = s & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", 1, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki1"
        s = s & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", 2, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki2"
        s = s & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", 3, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki3"
        s = s & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", 4, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki4"
        s = s & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", 5, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki5"
        s = s & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -1, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki01"
        s = s & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -2, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki02"
        s = s & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -3, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki03"
        s = s & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -4, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki04"
        s = s & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -5, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki05"
        s &= ", hm1.TNM as hm1_TNM"
        s &= ", hm1.HNM as hm1_HNM"
        s &= ", tm1.TNM as tm1_TNM"
        s &= ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        s &= ", gm1.GENGO as gm1_GENGO"
        s &= ", gm1.SDATE as gm1_SDATE"
        s &= ", gm2.GENGO as gm2_GENGO"
        s &= ", gm2.SDATE as gm2_SDATE"
        s &= ", gm3.GENGO as gm3_GENGO"
        s &= ", gm3.SDATE as gm3_SDATE"
        ' Same cutoff rule as in C_02帳票2: before 2002/06/01 two months back, otherwise three.
        s = s & ",'" & CStr(If(gﾈﾝｹﾞﾂ < CDate("2002/06/01"), DateAdd("m", -2, gﾈﾝｹﾞﾂ), DateAdd("m", -3, gﾈﾝｹﾞﾂ))) & "' as 計算"
        s = s & ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"
        ' Same insurer rule as in C_02帳票2: 0, 1 to 299 and 999 step three months back from gﾈﾝｹﾞﾂ,
        ' others two; t also drives the gm3 join below.
        Dim t As Date = CDate(IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ)))
        s = s & ",'" & CStr(t) & "' as stuki"
        s &= " from FC_01 as tb1"
        s &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        s &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        s = s & " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        s = s & " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        s = s & " left join GENGO as gm3 on gm3.SDATE <= '" & t.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & t.ToString("yyyyMMdd") & "'"
        ' Uses the same key filters as C_02帳票2 but restricts DIV to 1 through 4.
        s = s & "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & "   and   tb1.TUKI =  '" & CStr(gﾈﾝｹﾞﾂ) & "'   and   tb1.区分 =  " & gikbn1.ToString() & "  and   tb1.DIV between 1 and 4"
        ' With 区分 fixed by the filter, sorting by DIV alone gives the same order the 区分, DIV sort
        ' would.
        s &= " ORDER BY  tb1.DIV ASC"
        s &= ";"
        Try
            If PrintExec("F_11帳票2", s) Then
                e = True
            End If
        Catch x As Exception
            ' Wraps failures the same way as C_02帳票2, prefixing this report's name and keeping the
            ' original as the inner exception.
            Throw New Exception("F_11帳票2" & x.Message, x)
        End Try
        ' True only when PrintExec returned True; otherwise False.
        Return e
    End Function

End Class
End Namespace
