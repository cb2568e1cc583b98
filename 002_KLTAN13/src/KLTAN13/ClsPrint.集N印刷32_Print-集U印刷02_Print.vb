' Builds one SQL select per report and hands it, with the report name, to PrintExec; each method
' returns True only when PrintExec returns True. All four read their selection from class-level
' values (gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, g年月1, g年月2, g種別, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, and for 集N印刷32 also
' gikbn1), so these must hold the wanted selection before any call. Each query reads one table for
' one TCD and HCD and adds display text computed in VB. It left-joins the 保険者マスタ and 都道府県ﾏｽﾀ
' names, plus three GENGO rows matched to three dates. The three 集U methods differ only in their
' U_ columns and report name, while 集N印刷32 reads 別表集N, adds 区分名 and also filters on 区分.
Imports System.Web.HttpContext
Imports System.Web.UI
Imports Microsoft.Reporting.WebForms
Imports System.Web
Imports iTextSharp.text
Imports iTextSharp.text.pdf


Namespace KLTAN13
Partial Public Class ClsPrint
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Returns False unless PrintExec reports success for "集N印刷32". Any exception is rethrown with
    ''' the report name prefixed, so a caller never sees a False caused by a thrown error.
    ''' </summary>
    Public Function 集N印刷32_Print() As Boolean
        集N印刷32_Print = False
        Dim sql As String = ""

        ' sql ------------------------------------------------------------------------------
        sql = "select "
        ' Every table column is aliased with a tb1_ prefix so it cannot clash with the
        ' hm1_/tm1_/gm*_ columns joined below. The result set reaches PrintExec only through these
        ' alias names, so renaming one changes what the consumer of the query sees.
        sql += " tb1.TUKI as tb1_TUKI"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.区分 as tb1_区分"
        sql += ",tb1.N_111 as tb1_N_111"
        sql += ",tb1.N_112 as tb1_N_112"
        sql += ",tb1.N_113 as tb1_N_113"
        sql += ",tb1.N_114 as tb1_N_114"
        sql += ",tb1.N_115 as tb1_N_115"
        sql += ",tb1.N_2 as tb1_N_2"
        sql += ",tb1.N_3 as tb1_N_3"
        sql += ",tb1.N_4 as tb1_N_4"
        sql += ",tb1.N_5 as tb1_N_5"
        sql += ",tb1.N_12 as tb1_N_12"
        sql += ",tb1.N_13 as tb1_N_13"
        sql += ",tb1.N_14 as tb1_N_14"
        sql += ",tb1.N_15 as tb1_N_15"
        sql += ",tb1.N_22 as tb1_N_22"
        sql += ",tb1.N_23 as tb1_N_23"
        sql += ",tb1.N_24 as tb1_N_24"
        sql += ",tb1.N_25 as tb1_N_25"
        sql += ",tb1.N_32 as tb1_N_32"
        sql += ",tb1.N_33 as tb1_N_33"
        sql += ",tb1.N_34 as tb1_N_34"
        sql += ",tb1.N_35 as tb1_N_35"
        sql += ",tb1.N_42 as tb1_N_42"
        sql += ",tb1.N_43 as tb1_N_43"
        sql += ",tb1.N_44 as tb1_N_44"
        sql += ",tb1.N_45 as tb1_N_45"
        sql += ",tb1.N_52 as tb1_N_52"
        sql += ",tb1.N_53 as tb1_N_53"
        sql += ",tb1.N_54 as tb1_N_54"
        sql += ",tb1.N_55 as tb1_N_55"
        sql += ",tb1.N_62 as tb1_N_62"
        sql += ",tb1.N_63 as tb1_N_63"
        sql += ",tb1.N_64 as tb1_N_64"
        sql += ",tb1.N_65 as tb1_N_65"
        sql += ",tb1.N_41A as tb1_N_41A"
        sql += ",tb1.N_42A as tb1_N_42A"
        sql += ",tb1.N_43A as tb1_N_43A"
        sql += ",tb1.N_44A as tb1_N_44A"
        sql += ",tb1.N_82 as tb1_N_82"
        sql += ",tb1.N_83 as tb1_N_83"
        sql += ",tb1.N_84 as tb1_N_84"
        sql += ",tb1.N_85 as tb1_N_85"
        sql += ",tb1.N_102 as tb1_N_102"
        sql += ",tb1.N_103 as tb1_N_103"
        sql += ",tb1.N_104 as tb1_N_104"
        sql += ",tb1.N_105 as tb1_N_105"
        sql += ",tb1.N_91A as tb1_N_91A"
        sql += ",tb1.N_92A as tb1_N_92A"
        sql += ",tb1.N_93A as tb1_N_93A"
        sql += ",tb1.N_94A as tb1_N_94A"
        sql += ",tb1.N_45A as tb1_N_45A"
        sql += ",tb1.N_46A as tb1_N_46A"
        sql += ",tb1.N_47A as tb1_N_47A"
        sql += ",tb1.N_48A as tb1_N_48A"
        sql += ",tb1.N_61A as tb1_N_61A"
        sql += ",tb1.N_62A as tb1_N_62A"
        sql += ",tb1.N_63A as tb1_N_63A"
        sql += ",tb1.N_64A as tb1_N_64A"
        sql += ",tb1.N_109A as tb1_N_109A"
        sql += ",tb1.N_110A as tb1_N_110A"
        sql += ",tb1.N_111A as tb1_N_111A"
        sql += ",tb1.N_112A as tb1_N_112A"
        sql += ",tb1.N_113A as tb1_N_113A"
        sql += ",tb1.N_114A as tb1_N_114A"
        sql += ",tb1.N_115A as tb1_N_115A"
        sql += ",tb1.N_116A as tb1_N_116A"

        ' Values computed in VB are spliced in as string literals, so every row carries the same
        ' constant. Spaces are stripped from the era text before splicing.
        sql += ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        ' Doubling each single quote keeps g種別 inside one SQL string literal even when the text
        ' itself contains a quote.
        sql += ",'" & Replace(g種別, "'", "''") & "' as 種別"
        ' The label is the GetWarekiR text without spaces, then "年", then the month with no
        ' leading zero; for g年月1 in April the month part is "4月".
        sql += ",'" & cm.GetWarekiR(g年月1).Replace(" ", "") & "年" & g年月1.ToString("M月") & "' as 年月1"
        sql += ",'" & cm.GetWarekiR(g年月2).Replace(" ", "") & "年" & g年月2.ToString("M月") & "' as 年月2"

        sql += ", hm1.TNM as hm1_TNM"
        sql += ", hm1.HNM as hm1_HNM"
        sql += ", tm1.TNM as tm1_TNM"
        ' When the master row has an oldhcd above zero, that old code is shown; otherwise its hcd
        ' is shown. FM000 zero-pads to three digits with no leading blank, e.g. 7 becomes "007". A
        ' null oldhcd fails the test and falls to hcd, and with no matching master row the column
        ' is null.
        sql += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"

        ' gm1, gm2 and gm3 are the GENGO rows whose date range contains gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ and w1
        ' respectively; see the joins below.
        sql += ", gm1.GENGO as gm1_GENGO"
        sql += ", gm1.SDATE as gm1_SDATE"
        sql += ", gm2.GENGO as gm2_GENGO"
        sql += ", gm2.SDATE as gm2_SDATE"
        sql += ", gm3.GENGO as gm3_GENGO"
        sql += ", gm3.SDATE as gm3_SDATE"
        ' Unlike the 集U methods, this report adds a 区分名 text from cm.区分名表示2 for gikbn1 and gﾈﾝｹﾞﾂ,
        ' quote-escaped like 種別.
        sql += ",'" & Replace(cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ), "'", "''") & "' as 区分名"
        ' And binds tighter than Or, so the condition reads (1 <= HCD <= 299) Or HCD = 0 Or HCD =
        ' 999. Those codes step three months back from gﾈﾝｹﾞﾂ, and all others step two. For
        ' example, with gﾈﾝｹﾞﾂ = 2021-06-01, HCD 150 gives 2021-03-01 and HCD 300 gives
        ' 2021-04-01. IIf evaluates both DateAdd calls and returns Object, which is converted to
        ' Date.
        Dim w1 As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' stuki gets w1 in the default Date-to-string form of the current culture, not the
        ' yyyyMMdd form used in the gm3 join below.
        sql += ",'" & w1 & "' as stuki"

        ' Every join is a left join, so a row of 別表集N stays in the result even when a master or
        ' GENGO match is missing; the joined columns are then null.
        sql += " from 別表集N as tb1"
        ' Matching on both TCD and HCD picks the master row for this prefecture and HCD pair.
        ' Several master rows for one pair would repeat the data row.
        sql += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        sql += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' Both dates are compared as yyyyMMdd strings, which sorts the same way as the dates do,
        ' so this finds the era whose SDATE..EDATE range contains gﾈﾝﾄﾞ. If ranges overlap at a
        ' date, every row is duplicated.
        sql += " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        sql += " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        ' w1 is the shifted month from above, so gm3 may fall in a different era than gm2 when the
        ' shift crosses an era start.
        sql += " left join GENGO as gm3 on gm3.SDATE <= '" & w1.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & w1.ToString("yyyyMMdd") & "'"

        ' The numbers go in unquoted through CStr. Only this report also restricts 区分 to gikbn1.
        sql += "  where tb1.TCD =  " & CStr(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & "   and  " & _
                " tb1.HCD =  " & CStr(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & "   and  " & _
                " tb1.区分 =  " & CStr(gikbn1)

        ' Because the WHERE clause fixes HCD, all rows share one hcd, and this sort leaves their
        ' relative order to the database.
        sql += " ORDER BY tb1.hcd "
        sql += ";" ' ----------------------------------------------

        Try

            ' The report name passed here is also the prefix used when wrapping errors below.
            If PrintExec("集N印刷32", sql) Then
                集N印刷32_Print = True
            End If

        Catch ex As Exception
            ' The message is the report name followed directly by the inner message, with no
            ' separator, and the original exception is kept as InnerException.
            Throw New Exception("集N印刷32" & ex.Message, ex)
        End Try

    End Function

    ''' <summary>
    ''' Same flow as 集N印刷32_Print but reads 別表集U, adds no 区分名 and does not filter on 区分.
    ''' </summary>
    Public Function 集U印刷_Print() As Boolean
        集U印刷_Print = False
        Dim sql As String = ""

        ' sql ------------------------------------------------------------------------------
        sql = "select "
        sql += " tb1.TUKI as tb1_TUKI"
        ' U_ columns are selected in this fixed order; 集U印刷01 and 集U印刷02 start from this same
        ' list.
        sql += ",tb1.U_21 as tb1_U_21"
        sql += ",tb1.U_26 as tb1_U_26"
        sql += ",tb1.U_27 as tb1_U_27"
        sql += ",tb1.U_28 as tb1_U_28"
        sql += ",tb1.U_29 as tb1_U_29"
        sql += ",tb1.U_30 as tb1_U_30"
        sql += ",tb1.U_31 as tb1_U_31"
        sql += ",tb1.U_32 as tb1_U_32"
        sql += ",tb1.U_33 as tb1_U_33"
        sql += ",tb1.U_34 as tb1_U_34"
        sql += ",tb1.U_35 as tb1_U_35"
        sql += ",tb1.U_36 as tb1_U_36"
        sql += ",tb1.U_37 as tb1_U_37"
        sql += ",tb1.U_38 as tb1_U_38"
        sql += ",tb1.U_39 as tb1_U_39"
        sql += ",tb1.U_40 as tb1_U_40"
        sql += ",tb1.U_41 as tb1_U_41"
        sql += ",tb1.U_42 as tb1_U_42"
        sql += ",tb1.U_43 as tb1_U_43"
        sql += ",tb1.U_48 as tb1_U_48"
        sql += ",tb1.U_49 as tb1_U_49"
        sql += ",tb1.U_50 as tb1_U_50"
        sql += ",tb1.U_51 as tb1_U_51"
        sql += ",tb1.U_55 as tb1_U_55"
        sql += ",tb1.U_56 as tb1_U_56"
        sql += ",tb1.U_60 as tb1_U_60"
        sql += ",tb1.U_61 as tb1_U_61"
        sql += ",tb1.U_66 as tb1_U_66"
        sql += ",tb1.U_75 as tb1_U_75"
        sql += ",tb1.U_91 as tb1_U_91"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.U_44 as tb1_U_44"
        sql += ",tb1.U_45 as tb1_U_45"
        sql += ",tb1.U_46 as tb1_U_46"
        sql += ",tb1.U_47 as tb1_U_47"
        sql += ",tb1.U_1 as tb1_U_1"
        sql += ",tb1.U_2 as tb1_U_2"
        sql += ",tb1.U_3 as tb1_U_3"
        sql += ",tb1.U_4 as tb1_U_4"
        sql += ",tb1.U_5 as tb1_U_5"
        sql += ",tb1.U_92 as tb1_U_92"
        sql += ",tb1.U_93 as tb1_U_93"
        sql += ",tb1.U_94 as tb1_U_94"
        sql += ",tb1.U_95 as tb1_U_95"
        sql += ",tb1.U_71 as tb1_U_71"
        sql += ",tb1.U_72 as tb1_U_72"
        sql += ",tb1.U_73 as tb1_U_73"
        sql += ",tb1.U_74 as tb1_U_74"

        ' The era year, 種別 and month labels are built exactly as in 集N印刷32, so the fields are
        ' shared across reports.
        sql += ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        sql += ",'" & Replace(g種別, "'", "''") & "' as 種別"
        sql += ",'" & cm.GetWarekiR(g年月1).Replace(" ", "") & "年" & g年月1.ToString("M月") & "' as 年月1"
        sql += ",'" & cm.GetWarekiR(g年月2).Replace(" ", "") & "年" & g年月2.ToString("M月") & "' as 年月2"

        sql += ", hm1.TNM as hm1_TNM"
        sql += ", hm1.HNM as hm1_HNM"
        sql += ", tm1.TNM as tm1_TNM"
        sql += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"

        sql += ", gm1.GENGO as gm1_GENGO"
        sql += ", gm1.SDATE as gm1_SDATE"
        sql += ", gm2.GENGO as gm2_GENGO"
        sql += ", gm2.SDATE as gm2_SDATE"
        sql += ", gm3.GENGO as gm3_GENGO"
        sql += ", gm3.SDATE as gm3_SDATE"

        ' Same three-or-two month rule as in 集N印刷32: HCD 0, 1 to 299 or 999 steps back three
        ' months, and other codes two. DateAdd keeps to the end of a shorter month, so May 31
        ' minus three months gives the last day of February.
        Dim w1 As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        sql += ",'" & w1 & "' as stuki"


        ' Nothing here limits the month, so every TUKI row stored for the TCD and HCD pair is
        ' returned.
        sql += " from 別表集U as tb1"
        sql += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        sql += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        sql += " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        sql += " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        sql += " left join GENGO as gm3 on gm3.SDATE <= '" & w1.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & w1.ToString("yyyyMMdd") & "'"

        ' No 区分 condition, so gikbn1 does not affect this report.
        sql += "  where tb1.TCD =  " & CStr(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & "   and  " & _
                " tb1.HCD =  " & CStr(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)

        sql += " ORDER BY tb1.hcd "
        sql += ";" ' ----------------------------------------------

        Try

            ' Only the report name separates this call from the 01 and 02 variants.
            If PrintExec("集U印刷", sql) Then
                集U印刷_Print = True
            End If

        Catch ex As Exception
            ' The prefix "集U印刷" lets the caller tell this failure apart from the 01 and 02
            ' variants.
            Throw New Exception("集U印刷" & ex.Message, ex)
        End Try

    End Function

    ''' <summary>
    ''' Identical query to 集U印刷_Print except for the extra U_81 to U_85 columns and the report name.
    ''' </summary>
    Public Function 集U印刷01_Print() As Boolean
        集U印刷01_Print = False
        Dim sql As String = ""

        ' sql ------------------------------------------------------------------------------
        sql = "select "
        sql += " tb1.TUKI as tb1_TUKI"
        sql += ",tb1.U_21 as tb1_U_21"
        sql += ",tb1.U_26 as tb1_U_26"
        sql += ",tb1.U_27 as tb1_U_27"
        sql += ",tb1.U_28 as tb1_U_28"
        sql += ",tb1.U_29 as tb1_U_29"
        sql += ",tb1.U_30 as tb1_U_30"
        sql += ",tb1.U_31 as tb1_U_31"
        sql += ",tb1.U_32 as tb1_U_32"
        sql += ",tb1.U_33 as tb1_U_33"
        sql += ",tb1.U_34 as tb1_U_34"
        sql += ",tb1.U_35 as tb1_U_35"
        sql += ",tb1.U_36 as tb1_U_36"
        sql += ",tb1.U_37 as tb1_U_37"
        sql += ",tb1.U_38 as tb1_U_38"
        sql += ",tb1.U_39 as tb1_U_39"
        sql += ",tb1.U_40 as tb1_U_40"
        sql += ",tb1.U_41 as tb1_U_41"
        sql += ",tb1.U_42 as tb1_U_42"
        sql += ",tb1.U_43 as tb1_U_43"
        sql += ",tb1.U_48 as tb1_U_48"
        sql += ",tb1.U_49 as tb1_U_49"
        sql += ",tb1.U_50 as tb1_U_50"
        sql += ",tb1.U_51 as tb1_U_51"
        sql += ",tb1.U_55 as tb1_U_55"
        sql += ",tb1.U_56 as tb1_U_56"
        sql += ",tb1.U_60 as tb1_U_60"
        sql += ",tb1.U_61 as tb1_U_61"
        sql += ",tb1.U_66 as tb1_U_66"
        sql += ",tb1.U_75 as tb1_U_75"
        sql += ",tb1.U_91 as tb1_U_91"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.U_44 as tb1_U_44"
        sql += ",tb1.U_45 as tb1_U_45"
        sql += ",tb1.U_46 as tb1_U_46"
        sql += ",tb1.U_47 as tb1_U_47"
        sql += ",tb1.U_1 as tb1_U_1"
        sql += ",tb1.U_2 as tb1_U_2"
        sql += ",tb1.U_3 as tb1_U_3"
        sql += ",tb1.U_4 as tb1_U_4"
        sql += ",tb1.U_5 as tb1_U_5"
        sql += ",tb1.U_92 as tb1_U_92"
        sql += ",tb1.U_93 as tb1_U_93"
        sql += ",tb1.U_94 as tb1_U_94"
        sql += ",tb1.U_95 as tb1_U_95"
        sql += ",tb1.U_71 as tb1_U_71"
        sql += ",tb1.U_72 as tb1_U_72"
        sql += ",tb1.U_73 as tb1_U_73"
        sql += ",tb1.U_74 as tb1_U_74"
        ' These five columns are what 集U印刷01 adds over 集U印刷_Print.
        sql += ",tb1.U_81 as tb1_U_81"
        sql += ",tb1.U_82 as tb1_U_82"
        sql += ",tb1.U_83 as tb1_U_83"
        sql += ",tb1.U_84 as tb1_U_84"
        sql += ",tb1.U_85 as tb1_U_85"

        sql += ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        sql += ",'" & Replace(g種別, "'", "''") & "' as 種別"
        sql += ",'" & cm.GetWarekiR(g年月1).Replace(" ", "") & "年" & g年月1.ToString("M月") & "' as 年月1"
        sql += ",'" & cm.GetWarekiR(g年月2).Replace(" ", "") & "年" & g年月2.ToString("M月") & "' as 年月2"

        sql += ", hm1.TNM as hm1_TNM"
        sql += ", hm1.HNM as hm1_HNM"
        sql += ", tm1.TNM as tm1_TNM"
        sql += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"

        sql += ", gm1.GENGO as gm1_GENGO"
        sql += ", gm1.SDATE as gm1_SDATE"
        sql += ", gm2.GENGO as gm2_GENGO"
        sql += ", gm2.SDATE as gm2_SDATE"
        sql += ", gm3.GENGO as gm3_GENGO"
        sql += ", gm3.SDATE as gm3_SDATE"

        ' The HCD-based month shift is repeated here, so changing the rule means editing every
        ' method in this file.
        Dim w1 As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        sql += ",'" & w1 & "' as stuki"

        sql += " from 別表集U as tb1"
        sql += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        sql += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        sql += " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        sql += " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        sql += " left join GENGO as gm3 on gm3.SDATE <= '" & w1.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & w1.ToString("yyyyMMdd") & "'"

        sql += "  where tb1.TCD =  " & CStr(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & "   and  " & _
                " tb1.HCD =  " & CStr(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)

        sql += " ORDER BY tb1.hcd "
        sql += ";" ' ----------------------------------------------

        Try

            ' The result is True only when PrintExec returns True; False leaves the initial False
            ' in place.
            If PrintExec("集U印刷01", sql) Then
                集U印刷01_Print = True
            End If

        Catch ex As Exception
            ' Wrapped with "集U印刷01" so the message names this report variant.
            Throw New Exception("集U印刷01" & ex.Message, ex)
        End Try

    End Function

    ''' <summary>
    ''' Widest 集U query: the 集U印刷01 columns plus U_96 and U_111, with TCD and HCD moved next to
    ''' TUKI.
    ''' </summary>
    Public Function 集U印刷02_Print() As Boolean
        集U印刷02_Print = False
        Dim sql As String = ""

        ' sql ------------------------------------------------------------------------------
        sql = "select "
        ' Column order differs from the other 集U methods; only the alias names, not their
        ' positions, are shared with them.
        sql += " tb1.TUKI as tb1_TUKI"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.U_21 as tb1_U_21"
        sql += ",tb1.U_26 as tb1_U_26"
        sql += ",tb1.U_27 as tb1_U_27"
        sql += ",tb1.U_28 as tb1_U_28"
        sql += ",tb1.U_29 as tb1_U_29"
        sql += ",tb1.U_30 as tb1_U_30"
        sql += ",tb1.U_31 as tb1_U_31"
        sql += ",tb1.U_32 as tb1_U_32"
        sql += ",tb1.U_33 as tb1_U_33"
        sql += ",tb1.U_34 as tb1_U_34"
        sql += ",tb1.U_35 as tb1_U_35"
        sql += ",tb1.U_36 as tb1_U_36"
        sql += ",tb1.U_37 as tb1_U_37"
        sql += ",tb1.U_38 as tb1_U_38"
        sql += ",tb1.U_39 as tb1_U_39"
        sql += ",tb1.U_40 as tb1_U_40"
        sql += ",tb1.U_41 as tb1_U_41"
        sql += ",tb1.U_42 as tb1_U_42"
        sql += ",tb1.U_43 as tb1_U_43"
        sql += ",tb1.U_48 as tb1_U_48"
        sql += ",tb1.U_49 as tb1_U_49"
        sql += ",tb1.U_50 as tb1_U_50"
        sql += ",tb1.U_51 as tb1_U_51"
        sql += ",tb1.U_55 as tb1_U_55"
        sql += ",tb1.U_56 as tb1_U_56"
        sql += ",tb1.U_60 as tb1_U_60"
        sql += ",tb1.U_61 as tb1_U_61"
        sql += ",tb1.U_66 as tb1_U_66"
        sql += ",tb1.U_75 as tb1_U_75"
        sql += ",tb1.U_91 as tb1_U_91"
        sql += ",tb1.U_44 as tb1_U_44"
        sql += ",tb1.U_45 as tb1_U_45"
        sql += ",tb1.U_46 as tb1_U_46"
        sql += ",tb1.U_47 as tb1_U_47"
        sql += ",tb1.U_1 as tb1_U_1"
        sql += ",tb1.U_2 as tb1_U_2"
        sql += ",tb1.U_3 as tb1_U_3"
        sql += ",tb1.U_4 as tb1_U_4"
        sql += ",tb1.U_5 as tb1_U_5"
        sql += ",tb1.U_92 as tb1_U_92"
        sql += ",tb1.U_93 as tb1_U_93"
        sql += ",tb1.U_94 as tb1_U_94"
        sql += ",tb1.U_95 as tb1_U_95"
        sql += ",tb1.U_71 as tb1_U_71"
        sql += ",tb1.U_72 as tb1_U_72"
        sql += ",tb1.U_73 as tb1_U_73"
        sql += ",tb1.U_74 as tb1_U_74"
        sql += ",tb1.U_81 as tb1_U_81"
        sql += ",tb1.U_82 as tb1_U_82"
        sql += ",tb1.U_83 as tb1_U_83"
        sql += ",tb1.U_84 as tb1_U_84"
        sql += ",tb1.U_85 as tb1_U_85"
        ' U_96 and U_111 are selected only by this variant.
        sql += ",tb1.U_96 as tb1_U_96"
        sql += ",tb1.U_111 as tb1_U_111"

        sql += ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        sql += ",'" & Replace(g種別, "'", "''") & "' as 種別"
        sql += ",'" & cm.GetWarekiR(g年月1).Replace(" ", "") & "年" & g年月1.ToString("M月") & "' as 年月1"
        sql += ",'" & cm.GetWarekiR(g年月2).Replace(" ", "") & "年" & g年月2.ToString("M月") & "' as 年月2"

        sql += ", hm1.TNM as hm1_TNM"
        sql += ", hm1.HNM as hm1_HNM"
        sql += ", tm1.TNM as tm1_TNM"
        sql += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"

        sql += ", gm1.GENGO as gm1_GENGO"
        sql += ", gm1.SDATE as gm1_SDATE"
        sql += ", gm2.GENGO as gm2_GENGO"
        sql += ", gm2.SDATE as gm2_SDATE"
        sql += ", gm3.GENGO as gm3_GENGO"
        sql += ", gm3.SDATE as gm3_SDATE"

        ' Same shift rule again; w1 drives both stuki and the gm3 era lookup.
        Dim w1 As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        sql += ",'" & w1 & "' as stuki"

        sql += " from 別表集U as tb1"
        sql += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        sql += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        sql += " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        sql += " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        sql += " left join GENGO as gm3 on gm3.SDATE <= '" & w1.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & w1.ToString("yyyyMMdd") & "'"

        sql += "  where tb1.TCD =  " & CStr(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & "   and  " & _
                " tb1.HCD =  " & CStr(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)

        sql += " ORDER BY tb1.hcd "
        sql += ";" ' ----------------------------------------------

        Try

            ' Apart from the column list, this call with its report name is the only difference
            ' from 集U印刷01.
            If PrintExec("集U印刷02", sql) Then
                集U印刷02_Print = True
            End If

        Catch ex As Exception
            ' Wrapped with "集U印刷02"; the original exception stays available as InnerException.
            Throw New Exception("集U印刷02" & ex.Message, ex)
        End Try

    End Function

End Class
End Namespace
