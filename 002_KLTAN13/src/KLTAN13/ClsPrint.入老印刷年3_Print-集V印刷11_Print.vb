' Builds three report queries in ClsPrint and hands each one to PrintExec, against the tables
' 入所老人年, 別表M年 and 別表集V respectively. Each query left-joins the same insurer and prefecture
' masters, plus three GENGO rows chosen for gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ and a derived date stuki. Values worked
' out in VB (era text, month labels, stuki) are written into the SELECT list as quoted constants,
' so every returned row repeats them. The module-level values gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝﾄﾞ,
' gﾈﾝｹﾞﾂ, and for the third report g種別, g年月1, g年月2 and gikbn1, must be set before a call, because
' each function reads them directly.
Imports System
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Microsoft.Owin.BuilderProperties
Imports Microsoft.VisualBasic.ApplicationServices

Namespace KLTAN13
Partial Public Class ClsPrint
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Returns True only when PrintExec reports success for the report name 入老印刷年3. It returns
    ''' False when PrintExec returns anything else, and it wraps any exception.
    ''' </summary>
    Public Function 入老印刷年3_Print() As Boolean
        入老印刷年3_Print = False
        Dim sql As String = ""

        sql = "select "
        sql = sql & " tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.W901 as tb1_W901"
        sql = sql & ",tb1.W902 as tb1_W902"
        sql = sql & ",tb1.W903 as tb1_W903"
        sql = sql & ",tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.W1 as tb1_W1"
        sql = sql & ",tb1.W51 as tb1_W51"
        sql = sql & ",tb1.W4 as tb1_W4"
        sql = sql & ",tb1.W5 as tb1_W5"
        sql = sql & ",tb1.W52 as tb1_W52"
        sql = sql & ",tb1.W6 as tb1_W6"
        sql = sql & ",tb1.W97 as tb1_W97"
        sql = sql & ",tb1.W7 as tb1_W7"
        sql = sql & ",tb1.W8 as tb1_W8"
        sql = sql & ",tb1.W53 as tb1_W53"
        sql = sql & ",tb1.W54 as tb1_W54"
        sql = sql & ",tb1.W55 as tb1_W55"
        sql = sql & ",tb1.W56 as tb1_W56"
        sql = sql & ",tb1.W57 as tb1_W57"
        sql = sql & ",tb1.W59 as tb1_W59"
        sql = sql & ",tb1.W60 as tb1_W60"
        sql = sql & ",tb1.W61 as tb1_W61"
        sql = sql & ",tb1.W62 as tb1_W62"
        sql = sql & ",tb1.W63 as tb1_W63"
        sql = sql & ",tb1.W65 as tb1_W65"
        sql = sql & ",tb1.W25 as tb1_W25"
        sql = sql & ",tb1.W26 as tb1_W26"
        sql = sql & ",tb1.W27 as tb1_W27"
        sql = sql & ",tb1.W28 as tb1_W28"
        sql = sql & ",tb1.W30 as tb1_W30"
        sql = sql & ",tb1.W32 as tb1_W32"
        sql = sql & ",tb1.W33 as tb1_W33"
        sql = sql & ",tb1.W34 as tb1_W34"
        sql = sql & ",tb1.W35 as tb1_W35"
        sql = sql & ",tb1.W37 as tb1_W37"

        ' The base-year column uses GetWareki, while the offset columns below use GetWarekiR.
        ' Spaces are stripped from every result before it is wrapped in single quotes as a
        ' constant column.
        sql = sql & ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        ' DateAdd with "yyyy" shifts gﾈﾝﾄﾞ by whole years, giving Wareki1 to Wareki5 for years +1
        ' to +5 and Wareki01 to Wareki05 for years −1 to −5. For example, a gﾈﾝﾄﾞ in year Y gives
        ' Wareki3 from year Y+3 and Wareki02 from year Y−2, with month and day unchanged.
        sql = sql & ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        sql = sql & ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        sql = sql & ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        sql = sql & ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        sql = sql & ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"
        sql = sql & ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        sql = sql & ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        sql = sql & ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        sql = sql & ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        sql = sql & ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"
        sql = sql & ", hm1.TNM as hm1_TNM"
        sql = sql & ", hm1.HNM as hm1_HNM"
        sql = sql & ", tm1.TNM as tm1_TNM"
        ' Shows oldhcd when it is positive and hcd otherwise, as three digits with leading zeros.
        ' For example, oldhcd 0 and hcd 7 give "007", while oldhcd 12 gives "012". If no insurer
        ' master row matched, both are null, so the column is null.
        sql = sql & ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        sql = sql & ", gm1.GENGO as gm1_GENGO"
        sql = sql & ", gm1.SDATE as gm1_SDATE"
        sql = sql & ", gm2.GENGO as gm2_GENGO"
        sql = sql & ", gm2.SDATE as gm2_SDATE"
        sql = sql & ", gm3.GENGO as gm3_GENGO"
        sql = sql & ", gm3.SDATE as gm3_SDATE"
        ' In VB, And binds tighter than Or, so the test reads (1..299) Or 0 Or 999. Those numbers
        ' step back three months from gﾈﾝｹﾞﾂ, and any other number steps back two. For example,
        ' with gﾈﾝｹﾞﾂ in month 6, insurer 150 gives month 3 and insurer 300 gives month 4. IIf
        ' evaluates both branches and returns an Object, which is converted to Date here.
        Dim stuki As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999,
            DateAdd("m", -3, gﾈﾝｹﾞﾂ),
            DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' The Date is turned into text by implicit conversion, which follows the current culture,
        ' unlike the fixed yyyyMMdd format used in the GENGO joins. The stuki column text
        ' therefore depends on the server's culture settings.
        sql = sql & ",'" & stuki & "' as stuki"

        sql = sql & " from 入所老人年 as tb1"

        ' Left joins keep every selected tb1 row even when no master row matches; the joined
        ' columns are then null. The insurer master must match on both TCD and HCD.
        sql = sql & " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        sql = sql & " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        ' Each GENGO alias picks the rows whose SDATE..EDATE range covers one date: gm1 for gﾈﾝﾄﾞ,
        ' gm2 for gﾈﾝｹﾞﾂ, gm3 for stuki. The dates are compared as yyyyMMdd strings, which sort in
        ' the same order as the dates. If ranges overlapped, a tb1 row would be repeated once per
        ' matching GENGO row.
        sql = sql & " left join GENGO as gm1 " _
        & "on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' " _
        & "AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        sql = sql & " left join GENGO as gm2 " _
        & "on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' " _
        & "AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        sql = sql & " left join GENGO as gm3 " _
        & "on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' " _
        & "AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"
        sql = sql & "  where "
        ' The numeric globals are placed into the text unquoted, so TCD and HCD are compared as
        ' numbers.
        sql = sql & " " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & " = tb1.TCD "
        sql = sql & "  and " & "   " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & " = tb1.HCD "
        ' gﾈﾝﾄﾞ is quoted using its default culture-formatted text, so it matches only if NENDO
        ' holds the same text form.
        sql = sql & "  and " & "   '" & gﾈﾝﾄﾞ & "'= tb1.NENDO "
        ' Leading zeros do not change the numeric literals. Combined with the HCD equality above,
        ' an insurer number outside 1 to 887 (including 0 and 999, which stuki treats specially)
        ' returns no rows.
        sql = sql & "  and " & " tb1.HCD between 001 and 887"

        ' The trailing semicolon below is part of the text passed to PrintExec.
        sql = sql & " ORDER BY tb1.hcd "
        sql = sql & ";"

        Try
            ' PrintExec receives the report name and the full SQL, and its Boolean result becomes
            ' this function's result.
            If PrintExec("入老印刷年3", sql) = True Then
                入老印刷年3_Print = True
            End If
        Catch ex As Exception
            ' The report name is prefixed to the message with no separator, and the original
            ' exception is kept as the inner exception. For example, a message "timeout" becomes
            ' "入老印刷年3timeout".
            Throw New Exception("入老印刷年3" & ex.Message, ex)
        End Try

    End Function

    ''' <summary>
    ''' Follows the same steps as 入老印刷年3_Print against 別表M年, with M_ columns in place of W columns,
    ''' and reports under the name 別M印刷年2.
    ''' </summary>
    Public Function 別M印刷年2_Print() As Boolean
        別M印刷年2_Print = False
        Dim sql As String = ""

        sql = "select "
        sql = sql & " tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.M_901 as tb1_M_901"
        sql = sql & ",tb1.M_902 as tb1_M_902"
        sql = sql & ",tb1.M_903 as tb1_M_903"
        sql = sql & ",tb1.M_1 as tb1_M_1"
        sql = sql & ",tb1.M_2 as tb1_M_2"
        sql = sql & ",tb1.M_3 as tb1_M_3"
        sql = sql & ",tb1.M_4 as tb1_M_4"
        sql = sql & ",tb1.M_5 as tb1_M_5"
        sql = sql & ",tb1.M_6 as tb1_M_6"
        sql = sql & ",tb1.M_7 as tb1_M_7"
        sql = sql & ",tb1.M_8 as tb1_M_8"
        sql = sql & ",tb1.M_9 as tb1_M_9"
        sql = sql & ",tb1.M_10 as tb1_M_10"
        sql = sql & ",tb1.M_11 as tb1_M_11"
        sql = sql & ",tb1.M_12 as tb1_M_12"
        sql = sql & ",tb1.M_13 as tb1_M_13"
        sql = sql & ",tb1.M_14 as tb1_M_14"
        sql = sql & ",tb1.M_15 as tb1_M_15"
        sql = sql & ",tb1.M_16 as tb1_M_16"
        sql = sql & ",tb1.M_17 as tb1_M_17"
        sql = sql & ",tb1.M_18 as tb1_M_18"
        sql = sql & ",tb1.M_19 as tb1_M_19"
        sql = sql & ",tb1.M_20 as tb1_M_20"
        sql = sql & ",tb1.M_21 as tb1_M_21"
        sql = sql & ",tb1.M_22 as tb1_M_22"
        sql = sql & ",tb1.M_23 as tb1_M_23"
        sql = sql & ",tb1.M_24 as tb1_M_24"
        sql = sql & ",tb1.M_25 as tb1_M_25"
        sql = sql & ",tb1.M_26 as tb1_M_26"
        sql = sql & ",tb1.M_27 as tb1_M_27"
        sql = sql & ",tb1.M_28 as tb1_M_28"
        sql = sql & ",tb1.M_29 as tb1_M_29"
        sql = sql & ",tb1.M_30 as tb1_M_30"
        sql = sql & ",tb1.M_31 as tb1_M_31"
        sql = sql & ",tb1.M_32 as tb1_M_32"
        sql = sql & ",tb1.M_33 as tb1_M_33"
        sql = sql & ",tb1.M_34 as tb1_M_34"
        sql = sql & ",tb1.M_35 as tb1_M_35"
        sql = sql & ",tb1.M_36 as tb1_M_36"
        sql = sql & ",tb1.M_37 as tb1_M_37"
        sql = sql & ",tb1.M_38 as tb1_M_38"
        sql = sql & ",tb1.M_39 as tb1_M_39"
        sql = sql & ",tb1.M_40 as tb1_M_40"
        ' The list runs M_46 down to M_41 here, and later M_106 down to M_101. Each alias equals
        ' its column name, so readers that look columns up by name are unaffected by this order.
        sql = sql & ",tb1.M_46 as tb1_M_46"
        sql = sql & ",tb1.M_45 as tb1_M_45"
        sql = sql & ",tb1.M_44 as tb1_M_44"
        sql = sql & ",tb1.M_43 as tb1_M_43"
        sql = sql & ",tb1.M_42 as tb1_M_42"
        sql = sql & ",tb1.M_41 as tb1_M_41"
        sql = sql & ",tb1.M_61 as tb1_M_61"
        sql = sql & ",tb1.M_62 as tb1_M_62"
        sql = sql & ",tb1.M_63 as tb1_M_63"
        sql = sql & ",tb1.M_64 as tb1_M_64"
        sql = sql & ",tb1.M_65 as tb1_M_65"
        sql = sql & ",tb1.M_66 as tb1_M_66"
        sql = sql & ",tb1.M_67 as tb1_M_67"
        sql = sql & ",tb1.M_68 as tb1_M_68"
        sql = sql & ",tb1.M_69 as tb1_M_69"
        sql = sql & ",tb1.M_70 as tb1_M_70"
        sql = sql & ",tb1.M_71 as tb1_M_71"
        sql = sql & ",tb1.M_72 as tb1_M_72"
        sql = sql & ",tb1.M_73 as tb1_M_73"
        sql = sql & ",tb1.M_74 as tb1_M_74"
        sql = sql & ",tb1.M_75 as tb1_M_75"
        sql = sql & ",tb1.M_76 as tb1_M_76"
        sql = sql & ",tb1.M_77 as tb1_M_77"
        sql = sql & ",tb1.M_78 as tb1_M_78"
        sql = sql & ",tb1.M_79 as tb1_M_79"
        sql = sql & ",tb1.M_80 as tb1_M_80"
        sql = sql & ",tb1.M_81 as tb1_M_81"
        sql = sql & ",tb1.M_82 as tb1_M_82"
        sql = sql & ",tb1.M_83 as tb1_M_83"
        sql = sql & ",tb1.M_84 as tb1_M_84"
        sql = sql & ",tb1.M_85 as tb1_M_85"
        sql = sql & ",tb1.M_86 as tb1_M_86"
        sql = sql & ",tb1.M_87 as tb1_M_87"
        sql = sql & ",tb1.M_88 as tb1_M_88"
        sql = sql & ",tb1.M_89 as tb1_M_89"
        sql = sql & ",tb1.M_90 as tb1_M_90"
        sql = sql & ",tb1.M_91 as tb1_M_91"
        sql = sql & ",tb1.M_92 as tb1_M_92"
        sql = sql & ",tb1.M_93 as tb1_M_93"
        sql = sql & ",tb1.M_94 as tb1_M_94"
        sql = sql & ",tb1.M_95 as tb1_M_95"
        sql = sql & ",tb1.M_96 as tb1_M_96"
        sql = sql & ",tb1.M_97 as tb1_M_97"
        sql = sql & ",tb1.M_98 as tb1_M_98"
        sql = sql & ",tb1.M_99 as tb1_M_99"
        sql = sql & ",tb1.M_100 as tb1_M_100"
        sql = sql & ",tb1.M_106 as tb1_M_106"
        sql = sql & ",tb1.M_105 as tb1_M_105"
        sql = sql & ",tb1.M_104 as tb1_M_104"
        sql = sql & ",tb1.M_103 as tb1_M_103"
        sql = sql & ",tb1.M_102 as tb1_M_102"
        sql = sql & ",tb1.M_101 as tb1_M_101"

        sql = sql & ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        sql = sql & ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        sql = sql & ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        sql = sql & ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        sql = sql & ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        sql = sql & ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"
        sql = sql & ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        sql = sql & ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        sql = sql & ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        sql = sql & ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        sql = sql & ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"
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

        ' The same insurer-number rule as the first report, applied to gﾈﾝｹﾞﾂ: three months back
        ' for 0, 1 to 299 or 999, and two months back otherwise.
        Dim stuki As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999,
            DateAdd("m", -3, gﾈﾝｹﾞﾂ),
            DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        sql = sql & ",'" & stuki & "' as stuki"

        sql = sql & " from 別表M年 as tb1"

        sql = sql & " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        sql = sql & " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        sql = sql & " left join GENGO as gm1 " _
        & "on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' " _
        & "AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        sql = sql & " left join GENGO as gm2 " _
        & "on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' " _
        & "AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        sql = sql & " left join GENGO as gm3 " _
        & "on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' " _
        & "AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"
        ' These are the same four predicates as the first report in a different order: prefecture,
        ' insurer, the 1 to 887 range, and the quoted gﾈﾝﾄﾞ text against NENDO.
        sql = sql & "  where "
        sql = sql & "tb1." & "TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & "  "
        sql = sql & " and " & "  tb1." & "HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & "  "
        sql = sql & " and " & "  tb1." & "HCD between 001 and 887  "
        sql = sql & " and " & "  tb1." & "NENDO =  '" & gﾈﾝﾄﾞ & "'"

        sql = sql & " ORDER BY tb1.hcd "
        sql = sql & ";"

        Try
            If PrintExec("別M印刷年2", sql) = True Then
                別M印刷年2_Print = True
            End If
        Catch ex As Exception
            ' Wraps failures the same way as the first report, under the prefix 別M印刷年2.
            Throw New Exception("別M印刷年2" & ex.Message, ex)
        End Try

    End Function

    ''' <summary>
    ''' Queries 別表集V for one prefecture, insurer and 区分, reporting under the name 集V印刷11. Unlike the
    ''' other two reports, it has no NENDO filter and no 1 to 887 HCD range, and it adds 種別,
    ''' month-label and 区分名 constant columns.
    ''' </summary>
    Public Function 集V印刷11_Print() As Boolean
        集V印刷11_Print = False
        Dim sql As String = ""

        sql = "select "
        sql = sql & " tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.V_1 as tb1_V_1"
        sql = sql & ",tb1.V_3 as tb1_V_3"
        sql = sql & ",tb1.V_4 as tb1_V_4"
        sql = sql & ",tb1.V_5 as tb1_V_5"
        sql = sql & ",tb1.V_111 as tb1_V_111"
        sql = sql & ",tb1.V_6 as tb1_V_6"
        sql = sql & ",tb1.V_12 as tb1_V_12"
        sql = sql & ",tb1.V_14 as tb1_V_14"
        sql = sql & ",tb1.V_15 as tb1_V_15"
        sql = sql & ",tb1.V_16 as tb1_V_16"
        sql = sql & ",tb1.V_113 as tb1_V_113"
        sql = sql & ",tb1.V_17 as tb1_V_17"
        sql = sql & ",tb1.V_23 as tb1_V_23"
        sql = sql & ",tb1.V_25 as tb1_V_25"
        sql = sql & ",tb1.V_26 as tb1_V_26"
        sql = sql & ",tb1.V_27 as tb1_V_27"
        sql = sql & ",tb1.V_115 as tb1_V_115"
        sql = sql & ",tb1.V_28 as tb1_V_28"
        sql = sql & ",tb1.V_34 as tb1_V_34"
        sql = sql & ",tb1.V_36 as tb1_V_36"
        sql = sql & ",tb1.V_37 as tb1_V_37"
        sql = sql & ",tb1.V_38 as tb1_V_38"
        sql = sql & ",tb1.V_117 as tb1_V_117"
        sql = sql & ",tb1.V_39 as tb1_V_39"
        sql = sql & ",tb1.V_45 as tb1_V_45"
        sql = sql & ",tb1.V_47 as tb1_V_47"
        sql = sql & ",tb1.V_48 as tb1_V_48"
        sql = sql & ",tb1.V_49 as tb1_V_49"
        sql = sql & ",tb1.V_119 as tb1_V_119"
        sql = sql & ",tb1.V_50 as tb1_V_50"
        sql = sql & ",tb1.V_56 as tb1_V_56"
        sql = sql & ",tb1.V_58 as tb1_V_58"
        sql = sql & ",tb1.V_59 as tb1_V_59"
        sql = sql & ",tb1.V_60 as tb1_V_60"
        sql = sql & ",tb1.V_121 as tb1_V_121"
        sql = sql & ",tb1.V_61 as tb1_V_61"
        sql = sql & ",tb1.V_67 as tb1_V_67"
        sql = sql & ",tb1.V_69 as tb1_V_69"
        sql = sql & ",tb1.V_70 as tb1_V_70"
        sql = sql & ",tb1.V_71 as tb1_V_71"
        sql = sql & ",tb1.V_123 as tb1_V_123"
        sql = sql & ",tb1.V_72 as tb1_V_72"
        sql = sql & ",tb1.V_51A as tb1_V_51A"
        sql = sql & ",tb1.V_52A as tb1_V_52A"
        sql = sql & ",tb1.V_53A as tb1_V_53A"
        sql = sql & ",tb1.V_54A as tb1_V_54A"
        sql = sql & ",tb1.V_55A as tb1_V_55A"
        sql = sql & ",tb1.V_89 as tb1_V_89"
        sql = sql & ",tb1.V_91 as tb1_V_91"
        sql = sql & ",tb1.V_92 as tb1_V_92"
        sql = sql & ",tb1.V_93 as tb1_V_93"
        sql = sql & ",tb1.V_127 as tb1_V_127"
        sql = sql & ",tb1.V_94 as tb1_V_94"
        sql = sql & ",tb1.V_300 as tb1_V_300"
        sql = sql & ",tb1.V_301 as tb1_V_301"
        sql = sql & ",tb1.V_302 as tb1_V_302"
        sql = sql & ",tb1.V_303 as tb1_V_303"
        sql = sql & ",tb1.V_304 as tb1_V_304"
        sql = sql & ",tb1.V_305 as tb1_V_305"
        sql = sql & ",tb1.区分 as tb1_区分"
        sql = sql & ",tb1.V_91A as tb1_V_91A"
        sql = sql & ",tb1.V_92A as tb1_V_92A"
        sql = sql & ",tb1.V_93A as tb1_V_93A"
        sql = sql & ",tb1.V_94A as tb1_V_94A"
        sql = sql & ",tb1.V_95A as tb1_V_95A"
        sql = sql & ",tb1.V_96A as tb1_V_96A"
        sql = sql & ",tb1.V_97A as tb1_V_97A"
        sql = sql & ",tb1.V_98A as tb1_V_98A"
        sql = sql & ",tb1.V_56A as tb1_V_56A"
        sql = sql & ",tb1.V_57A as tb1_V_57A"
        sql = sql & ",tb1.V_58A as tb1_V_58A"
        sql = sql & ",tb1.V_59A as tb1_V_59A"
        sql = sql & ",tb1.V_60A as tb1_V_60A"

        sql = sql & ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"

        ' Single quotes in g種別 are doubled so the value stays inside one SQL literal; for example,
        ' a'b becomes 'a''b'.
        sql = sql & ",'" & Replace(g種別, "'", "''") & "' as 種別"
        ' The label is the space-stripped GetWarekiR text plus 年, then the month formatted with
        ' "M月", which has no leading zero. For example, month 4 gives 4月.
        sql = sql & ",'" & cm.GetWarekiR(g年月1).Replace(" ", "") & "年" & g年月1.ToString("M月") & "' as 年月1"
        sql = sql & ",'" & cm.GetWarekiR(g年月2).Replace(" ", "") & "年" & g年月2.ToString("M月") & "' as 年月2"
        ' Each date is one month before g年月1 or g年月2. Month 1 rolls back to month 12 of the
        ' previous year, so both the GetWarekiR text and the month in 年月11 and 年月21 shift.
        Dim g年月11 As Date = DateAdd("M", -1, g年月1)
        Dim g年月21 As Date = DateAdd("M", -1, g年月2)
        sql = sql & ",'" & cm.GetWarekiR(g年月11).Replace(" ", "") & "年" _
            & g年月11.ToString("M月") & "' as 年月11"
        sql = sql & ",'" & cm.GetWarekiR(g年月21).Replace(" ", "") & "年" _
            & g年月21.ToString("M月") & "' as 年月21"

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


        ' The text returned by cm.区分名表示2 for gikbn1 and gﾈﾝｹﾞﾂ is inserted as returned, without
        ' the quote doubling applied to 種別.
        sql = sql & ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"

        ' The same insurer-number rule as the other two reports.
        Dim stuki As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999,
            DateAdd("m", -3, gﾈﾝｹﾞﾂ),
            DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        sql = sql & ",'" & stuki & "' as stuki"


        sql = sql & " from 別表集V as tb1"

        sql = sql & " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        sql = sql & " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        sql = sql & " left join GENGO as gm1 " _
        & "on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' " _
        & "AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        sql = sql & " left join GENGO as gm2 " _
        & "on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' " _
        & "AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        ' gm3 uses the stuki computed above, so the era row it picks can differ from gm2 when
        ' stepping back two or three months crosses an era boundary.
        sql = sql & " left join GENGO as gm3 " _
        & "on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' " _
        & "AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"

        sql = sql & "  where "
        sql = sql & "tb1." & "TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & "  "
        sql = sql & " and " & "  tb1." & "HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & "  "
        ' gikbn1 is inserted unquoted, so 区分 is compared as a number. This filter takes the place
        ' of the NENDO and HCD range filters used by the other two reports.
        sql = sql & " and " & "  tb1." & "区分 =  " & gikbn1.ToString()

        sql = sql & " ORDER BY tb1.hcd "

        sql = sql & ";"

        Try
            ' The result comes from PrintExec exactly as in the other reports. Any exception is
            ' rethrown below with 集V印刷11 prefixed to its message.
            If PrintExec("集V印刷11", sql) = True Then
                集V印刷11_Print = True
            End If
        Catch ex As Exception
            Throw New Exception("集V印刷11" & ex.Message, ex)
        End Try

    End Function

End Class
End Namespace
