' Builds one SQL SELECT per yearly report and hands it to PrintExec with a report name, returning
' whether that call reported success. Each method reads rows from one yearly table, filtered by
' the current prefecture number, insurer number and year (gﾈﾝﾄﾞ). It left-joins the insurer and
' prefecture masters and three GENGO rows, and adds constant columns computed in VB. Those
' constant columns are era-formatted years around gﾈﾝﾄﾞ and a derived month, stuki. The three
' methods read the same shared globals and differ mainly in table, column list, extra filter and
' report name.
Imports System.Data.OleDb
Imports System.Web.HttpContext
Imports Microsoft.Win32


Namespace KLTAN13
Partial Public Class ClsPrint
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Selects the N-table row set for one prefecture, insurer, year and 区分, then prints it under
    ''' the name 別N印刷年22. Returns False when PrintExec returns False, and True only when it returns
    ''' True.
    ''' </summary>
    Public Function 別N印刷年22_Print() As Boolean
        Dim s As String = ""
        Dim ret As Boolean = False

        'SQL作成

        s = "select "
        ' Each column is aliased with a tb1_ prefix, so the joined master columns (hm1_, tm1_,
        ' gm1_…) cannot collide with table columns of the same name.
        s += " tb1.TUKI as tb1_TUKI"
        s += ",tb1.N_2 as tb1_N_2"
        s += ",tb1.N_3 as tb1_N_3"
        s += ",tb1.N_4 as tb1_N_4"
        s += ",tb1.N_5 as tb1_N_5"
        s += ",tb1.N_12 as tb1_N_12"
        s += ",tb1.N_13 as tb1_N_13"
        s += ",tb1.N_14 as tb1_N_14"
        s += ",tb1.N_15 as tb1_N_15"
        s += ",tb1.N_22 as tb1_N_22"
        s += ",tb1.N_23 as tb1_N_23"
        s += ",tb1.N_24 as tb1_N_24"
        s += ",tb1.N_25 as tb1_N_25"
        s += ",tb1.N_32 as tb1_N_32"
        s += ",tb1.N_33 as tb1_N_33"
        s += ",tb1.N_34 as tb1_N_34"
        s += ",tb1.N_35 as tb1_N_35"
        s += ",tb1.N_42 as tb1_N_42"
        s += ",tb1.N_43 as tb1_N_43"
        s += ",tb1.N_44 as tb1_N_44"
        s += ",tb1.N_45 as tb1_N_45"
        s += ",tb1.N_52 as tb1_N_52"
        s += ",tb1.N_53 as tb1_N_53"
        s += ",tb1.N_54 as tb1_N_54"
        s += ",tb1.N_55 as tb1_N_55"
        s += ",tb1.N_62 as tb1_N_62"
        s += ",tb1.N_63 as tb1_N_63"
        s += ",tb1.N_64 as tb1_N_64"
        s += ",tb1.N_65 as tb1_N_65"
        s += ",tb1.N_41A as tb1_N_41A"
        s += ",tb1.N_42A as tb1_N_42A"
        s += ",tb1.N_43A as tb1_N_43A"
        s += ",tb1.N_44A as tb1_N_44A"
        s += ",tb1.N_82 as tb1_N_82"
        s += ",tb1.N_83 as tb1_N_83"
        s += ",tb1.N_84 as tb1_N_84"
        s += ",tb1.N_85 as tb1_N_85"
        s += ",tb1.N_901 as tb1_N_901"
        s += ",tb1.N_902 as tb1_N_902"
        s += ",tb1.N_903 as tb1_N_903"
        s += ",tb1.NENDO as tb1_NENDO"
        s += ",tb1.TCD as tb1_TCD"
        s += ",tb1.HCD as tb1_HCD"
        ' 区分 is selected here and also used as a filter below, so every returned row carries the
        ' same value, gikbn1.
        s += ",tb1.区分 as tb1_区分"
        '2018/11/02 Start
        s += ",tb1.N_102 as tb1_N_102"
        ' Columns added after the original block follow the same tb1_ alias pattern; the report
        ' reads them by alias, so the order of columns does not matter.
        s += ",tb1.N_103 as tb1_N_103"
        s += ",tb1.N_104 as tb1_N_104"
        s += ",tb1.N_105 as tb1_N_105"
        s += ",tb1.N_111 as tb1_N_111"
        s += ",tb1.N_112 as tb1_N_112"
        s += ",tb1.N_113 as tb1_N_113"
        s += ",tb1.N_114 as tb1_N_114"
        s += ",tb1.N_115 as tb1_N_115"
        s += ",tb1.N_91A as tb1_N_91A"
        s += ",tb1.N_92A as tb1_N_92A"
        s += ",tb1.N_93A as tb1_N_93A"
        s += ",tb1.N_94A as tb1_N_94A"
        s += ",tb1.N_45A as tb1_N_45A"
        s += ",tb1.N_46A as tb1_N_46A"
        s += ",tb1.N_47A as tb1_N_47A"
        s += ",tb1.N_48A as tb1_N_48A"
        s += ",tb1.N_61A as tb1_N_61A"
        s += ",tb1.N_62A as tb1_N_62A"
        s += ",tb1.N_63A as tb1_N_63A"
        s += ",tb1.N_64A as tb1_N_64A"
        '2018/11/02 End


        s += ",'" + cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") + "' as Wareki"
        ' DateAdd with "yyyy" shifts gﾈﾝﾄﾞ by the given year count. Wareki1..Wareki5 cover one to
        ' five years ahead and Wareki01..Wareki05 one to five years back.
        s += ",'" + cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki1"
        s += ",'" + cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki2"
        s += ",'" + cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki3"
        s += ",'" + cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki4"
        s += ",'" + cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki5"
        s += ",'" + cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki01"
        s += ",'" + cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki02"
        s += ",'" + cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki03"
        s += ",'" + cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki04"
        s += ",'" + cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki05"

        ' hm1 and tm1 are left joins, so these name columns come back NULL when no master row
        ' matches. The table rows are still returned.
        s += ", hm1.TNM as hm1_TNM"
        s += ", hm1.HNM as hm1_HNM"
        s += ", tm1.TNM as tm1_TNM"
        ' Prefers oldhcd when it is greater than zero, otherwise hcd, formatted by to_char with
        ' 'FM000' as a three-digit zero-padded code without a leading blank. For example, oldhcd 7
        ' gives "007". When oldhcd is NULL the comparison is not true, so hcd is used.
        s += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        s += ", gm1.GENGO as gm1_GENGO"
        s += ", gm1.SDATE as gm1_SDATE"
        s += ", gm2.GENGO as gm2_GENGO"
        s += ", gm2.SDATE as gm2_SDATE"
        s += ", gm3.GENGO as gm3_GENGO"
        s += ", gm3.SDATE as gm3_SDATE"

        ' Another per-row constant computed in VB from gikbn1 and gﾈﾝｹﾞﾂ and embedded as a quoted
        ' literal. Only the N report has this column.
        s += ",'" + cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) + "' as 区分名"


        ' VB's And binds tighter than Or, so the test reads (1 to 299) Or 0 Or 999. Those insurer
        ' numbers take gﾈﾝｹﾞﾂ minus three months and the rest minus two. For example, with gﾈﾝｹﾞﾂ
        ' in April, insurer 150 gives January and insurer 500 gives February. IIf evaluates both
        ' DateAdd calls either way.
        Dim stuki As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' stuki is emitted through CStr, which uses the current culture's date format. The gm3
        ' join below formats the same date as yyyyMMdd instead.
        s += ",'" + CStr(stuki) + "' as stuki"


        ' Every selected column and filter refers to this table through the alias tb1.
        s += " from 別表N年 as tb1"

        ' The insurer master is matched on both prefecture and insurer codes, so an insurer code
        ' alone does not identify a master row.
        s += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"

        s += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        ' Each GENGO join keeps the row whose SDATE..EDATE range contains the given date: gm1 for
        ' gﾈﾝﾄﾞ, gm2 for gﾈﾝｹﾞﾂ, gm3 for stuki. The yyyyMMdd literal compares correctly as a
        ' string because digit order matches date order. If no range matches, the columns are
        ' NULL. If ranges overlap, each table row is repeated once per match.
        s += " left join GENGO as gm1 on gm1.SDATE <= '" + gﾈﾝﾄﾞ.ToString("yyyyMMdd") + "' AND gm1.EDATE >= '" + gﾈﾝﾄﾞ.ToString("yyyyMMdd") + "'"
        s += " left join GENGO as gm2 on gm2.SDATE <= '" + gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") + "' AND gm2.EDATE >= '" + gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") + "'"
        s += " left join GENGO as gm3 on gm3.SDATE <= '" + stuki.ToString("yyyyMMdd") + "' AND gm3.EDATE >= '" + stuki.ToString("yyyyMMdd") + "'"

        ' Prefecture and insurer numbers are inserted as bare numeric text, so they must already
        ' be numbers in the globals.
        s += "  where tb1.TCD =  " + gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString + " "
        s += "  and   tb1.HCD =  " + gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() + " "
        ' Together with the equality above, any insurer number outside 1..887 returns no rows.
        ' This includes 0 and 999, which are still handled by the stuki rule. 001 is read as the
        ' number 1.
        s += "  and   tb1.HCD between 001 and 887 "

        ''2018/11/08 Start
        s += "  and   tb1.NENDO =  " + "'" + gﾈﾝﾄﾞ + "'" + " "
        ' Narrows the N report to one 区分. The U reports have no such filter.
        s += "  and   tb1.区分 =  " + gikbn1.ToString()
        ''2018/11/06 End

        s += " ORDER BY tb1.hcd "

        ' The trailing semicolon ends the statement; PrintExec receives the text exactly as built
        ' here.
        s += ";"

        Try
            ' The first argument names the report, and the second is the full query; the result
            ' comes straight from PrintExec's Boolean.
            If PrintExec("別N印刷年22", s) Then
                ret = True
            End If

        Catch ex As Exception
            ' The exception is rethrown with the report name in front of the original message, and
            ' the original is kept as the inner exception for the caller.
            Throw New Exception("別N印刷年22" + ex.Message, ex)
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Same query shape as the N method, but it reads 別表U年, has no 区分 filter or 区分名 column, and
    ''' prints as 別U印刷年.
    ''' </summary>
    Public Function 別U印刷年_Print() As Boolean
        Dim s As String = ""
        Dim ret As Boolean = False

        'SQL作成

        s = "select "
        s += " tb1.TUKI as tb1_TUKI"
        s += ",tb1.U_21 as tb1_U_21"
        s += ",tb1.U_26 as tb1_U_26"
        s += ",tb1.U_27 as tb1_U_27"
        s += ",tb1.U_28 as tb1_U_28"
        s += ",tb1.U_29 as tb1_U_29"
        s += ",tb1.U_30 as tb1_U_30"
        s += ",tb1.U_31 as tb1_U_31"
        s += ",tb1.U_32 as tb1_U_32"
        s += ",tb1.U_33 as tb1_U_33"
        s += ",tb1.U_34 as tb1_U_34"
        s += ",tb1.U_35 as tb1_U_35"
        s += ",tb1.U_36 as tb1_U_36"
        s += ",tb1.U_37 as tb1_U_37"
        s += ",tb1.U_38 as tb1_U_38"
        s += ",tb1.U_39 as tb1_U_39"
        s += ",tb1.U_40 as tb1_U_40"
        s += ",tb1.U_41 as tb1_U_41"
        s += ",tb1.U_42 as tb1_U_42"
        s += ",tb1.U_43 as tb1_U_43"
        s += ",tb1.U_48 as tb1_U_48"
        s += ",tb1.U_49 as tb1_U_49"
        s += ",tb1.U_50 as tb1_U_50"
        s += ",tb1.U_51 as tb1_U_51"
        s += ",tb1.U_55 as tb1_U_55"
        s += ",tb1.U_56 as tb1_U_56"
        s += ",tb1.U_60 as tb1_U_60"
        s += ",tb1.U_61 as tb1_U_61"
        s += ",tb1.U_66 as tb1_U_66"
        s += ",tb1.U_75 as tb1_U_75"
        s += ",tb1.U_91 as tb1_U_91"
        s += ",tb1.U_901 as tb1_U_901"
        s += ",tb1.U_902 as tb1_U_902"
        s += ",tb1.U_903 as tb1_U_903"
        s += ",tb1.NENDO as tb1_NENDO"
        s += ",tb1.TCD as tb1_TCD"
        s += ",tb1.HCD as tb1_HCD"

        s += ",tb1.U_44 as tb1_U_44"
        s += ",tb1.U_45 as tb1_U_45"
        s += ",tb1.U_46 as tb1_U_46"
        s += ",tb1.U_47 as tb1_U_47"
        s += ",tb1.U_1 as tb1_U_1"
        s += ",tb1.U_2 as tb1_U_2"
        s += ",tb1.U_3 as tb1_U_3"
        s += ",tb1.U_4 as tb1_U_4"
        s += ",tb1.U_5 as tb1_U_5"
        s += ",tb1.U_92 as tb1_U_92"
        s += ",tb1.U_93 as tb1_U_93"
        s += ",tb1.U_94 as tb1_U_94"
        s += ",tb1.U_95 as tb1_U_95"
        s += ",tb1.U_71 as tb1_U_71"
        s += ",tb1.U_72 as tb1_U_72"
        s += ",tb1.U_73 as tb1_U_73"
        s += ",tb1.U_74 as tb1_U_74"

        ' Same per-row era-year constants as the N report: the base year from GetWareki and
        ' offsets of one to five years either way from GetWarekiR.
        s += ",'" + cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") + "' as Wareki"
        s += ",'" + cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki1"
        s += ",'" + cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki2"
        s += ",'" + cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki3"
        s += ",'" + cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki4"
        s += ",'" + cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki5"
        s += ",'" + cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki01"
        s += ",'" + cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki02"
        s += ",'" + cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki03"
        s += ",'" + cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki04"
        s += ",'" + cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki05"

        s += ", hm1.TNM as hm1_TNM"
        s += ", hm1.HNM as hm1_HNM"
        s += ", tm1.TNM as tm1_TNM"
        s += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        s += ", gm1.GENGO as gm1_GENGO"
        s += ", gm1.SDATE as gm1_SDATE"
        s += ", gm2.GENGO as gm2_GENGO"
        s += ", gm2.SDATE as gm2_SDATE"
        s += ", gm3.GENGO as gm3_GENGO"
        s += ", gm3.SDATE as gm3_SDATE"

        ' Same rule as the N report: insurer numbers 0, 999 and 1 to 299 step back three months
        ' from gﾈﾝｹﾞﾂ, and all others step back two.
        Dim stuki As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        s += ",'" + CStr(stuki) + "' as stuki"


        ' Shares 別表U年 with 別U印刷年01_Print; the two queries differ only in the U_81..U_85 columns
        ' and the report name.
        s += " from 別表U年 as tb1"
        s += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"

        s += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        s += " left join GENGO as gm1 on gm1.SDATE <= '" + gﾈﾝﾄﾞ.ToString("yyyyMMdd") + "' AND gm1.EDATE >= '" + gﾈﾝﾄﾞ.ToString("yyyyMMdd") + "'"
        s += " left join GENGO as gm2 on gm2.SDATE <= '" + gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") + "' AND gm2.EDATE >= '" + gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") + "'"
        ' stuki changes with the insurer number, so gm3 may resolve to a different era row than
        ' gm2 even though both derive from gﾈﾝｹﾞﾂ.
        s += " left join GENGO as gm3 on gm3.SDATE <= '" + stuki.ToString("yyyyMMdd") + "' AND gm3.EDATE >= '" + stuki.ToString("yyyyMMdd") + "'"

        s += "  where tb1.TCD =  " + gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString + " "
        s += "  and   tb1.HCD =  " + gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() + " "
        ' With no 区分 condition, every matching row for this prefecture, insurer and year is
        ' returned, ordered by hcd.
        s += "  and   tb1.HCD between 001 and 887 "

        ''2018/11/08 Start
        s += "  and   tb1.NENDO =  " + "'" + gﾈﾝﾄﾞ + "'"
        ''2018/11/06 End

        s += " ORDER BY tb1.hcd "

        s += ";"

        Try
            ' Prints under 別U印刷年; this is the name that selects the report layout passed to
            ' PrintExec.
            If PrintExec("別U印刷年", s) Then
                ret = True
            End If

        Catch ex As Exception
            ' The report name is prefixed the same way as in the other methods, so a caller can
            ' tell which of the three failed.
            Throw New Exception("別U印刷年" + ex.Message, ex)
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Same query as 別U印刷年_Print plus five more table columns. It prints under the name 別U印刷年01, so
    ''' a layout that reads U_81..U_85 gets them here.
    ''' </summary>
    Public Function 別U印刷年01_Print() As Boolean
        Dim s As String = ""
        Dim ret As Boolean = False

        'SQL作成

        s = "select "
        s += " tb1.TUKI as tb1_TUKI"
        s += ",tb1.U_21 as tb1_U_21"
        s += ",tb1.U_26 as tb1_U_26"
        s += ",tb1.U_27 as tb1_U_27"
        s += ",tb1.U_28 as tb1_U_28"
        s += ",tb1.U_29 as tb1_U_29"
        s += ",tb1.U_30 as tb1_U_30"
        s += ",tb1.U_31 as tb1_U_31"
        s += ",tb1.U_32 as tb1_U_32"
        s += ",tb1.U_33 as tb1_U_33"
        s += ",tb1.U_34 as tb1_U_34"
        s += ",tb1.U_35 as tb1_U_35"
        s += ",tb1.U_36 as tb1_U_36"
        s += ",tb1.U_37 as tb1_U_37"
        s += ",tb1.U_38 as tb1_U_38"
        s += ",tb1.U_39 as tb1_U_39"
        s += ",tb1.U_40 as tb1_U_40"
        s += ",tb1.U_41 as tb1_U_41"
        s += ",tb1.U_42 as tb1_U_42"
        s += ",tb1.U_43 as tb1_U_43"
        s += ",tb1.U_48 as tb1_U_48"
        s += ",tb1.U_49 as tb1_U_49"
        s += ",tb1.U_50 as tb1_U_50"
        s += ",tb1.U_51 as tb1_U_51"
        s += ",tb1.U_55 as tb1_U_55"
        s += ",tb1.U_56 as tb1_U_56"
        s += ",tb1.U_60 as tb1_U_60"
        s += ",tb1.U_61 as tb1_U_61"
        s += ",tb1.U_66 as tb1_U_66"
        s += ",tb1.U_75 as tb1_U_75"
        s += ",tb1.U_91 as tb1_U_91"
        s += ",tb1.U_901 as tb1_U_901"
        s += ",tb1.U_902 as tb1_U_902"
        s += ",tb1.U_903 as tb1_U_903"
        s += ",tb1.NENDO as tb1_NENDO"
        s += ",tb1.TCD as tb1_TCD"
        s += ",tb1.HCD as tb1_HCD"

        s += ",tb1.U_44 as tb1_U_44"
        s += ",tb1.U_45 as tb1_U_45"
        s += ",tb1.U_46 as tb1_U_46"
        s += ",tb1.U_47 as tb1_U_47"
        s += ",tb1.U_1 as tb1_U_1"
        s += ",tb1.U_2 as tb1_U_2"
        s += ",tb1.U_3 as tb1_U_3"
        s += ",tb1.U_4 as tb1_U_4"
        s += ",tb1.U_5 as tb1_U_5"
        s += ",tb1.U_92 as tb1_U_92"
        s += ",tb1.U_93 as tb1_U_93"
        s += ",tb1.U_94 as tb1_U_94"
        s += ",tb1.U_95 as tb1_U_95"
        s += ",tb1.U_71 as tb1_U_71"
        s += ",tb1.U_72 as tb1_U_72"
        s += ",tb1.U_73 as tb1_U_73"
        s += ",tb1.U_74 as tb1_U_74"
        ' These five columns are the only select-list difference from 別U印刷年_Print.
        s += ",tb1.U_81 as tb1_U_81"
        s += ",tb1.U_82 as tb1_U_82"
        s += ",tb1.U_83 as tb1_U_83"
        s += ",tb1.U_84 as tb1_U_84"
        s += ",tb1.U_85 as tb1_U_85"

        ' Era-year constants are built exactly as in the other two methods, so all three reports
        ' label years the same way for the same gﾈﾝﾄﾞ.
        s += ",'" + cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") + "' as Wareki"
        s += ",'" + cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki1"
        s += ",'" + cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki2"
        s += ",'" + cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki3"
        s += ",'" + cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki4"
        s += ",'" + cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki5"
        s += ",'" + cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki01"
        s += ",'" + cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki02"
        s += ",'" + cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki03"
        s += ",'" + cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki04"
        s += ",'" + cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki05"

        s += ", hm1.TNM as hm1_TNM"
        s += ", hm1.HNM as hm1_HNM"
        s += ", tm1.TNM as tm1_TNM"
        s += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        s += ", gm1.GENGO as gm1_GENGO"
        s += ", gm1.SDATE as gm1_SDATE"
        s += ", gm2.GENGO as gm2_GENGO"
        s += ", gm2.SDATE as gm2_SDATE"
        s += ", gm3.GENGO as gm3_GENGO"
        s += ", gm3.SDATE as gm3_SDATE"

        ' Same month rule as above: the three-month step back applies to insurer numbers 1 to 299,
        ' 0 and 999.
        Dim stuki As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        s += ",'" + CStr(stuki) + "' as stuki"


        s += " from 別表U年 as tb1"
        s += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"

        s += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        s += " left join GENGO as gm1 on gm1.SDATE <= '" + gﾈﾝﾄﾞ.ToString("yyyyMMdd") + "' AND gm1.EDATE >= '" + gﾈﾝﾄﾞ.ToString("yyyyMMdd") + "'"
        s += " left join GENGO as gm2 on gm2.SDATE <= '" + gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") + "' AND gm2.EDATE >= '" + gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") + "'"
        s += " left join GENGO as gm3 on gm3.SDATE <= '" + stuki.ToString("yyyyMMdd") + "' AND gm3.EDATE >= '" + stuki.ToString("yyyyMMdd") + "'"

        s += "  where tb1.TCD =  " + gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString + " "
        s += "  and   tb1.HCD =  " + gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() + " "
        ' The filters are identical to 別U印刷年_Print, so both U reports cover the same rows.
        s += "  and   tb1.HCD between 001 and 887 "

        ''2018/11/08 Start
        s += "  and   tb1.NENDO =  " + "'" + gﾈﾝﾄﾞ + "'"
        ''2018/11/06 End

        s += " ORDER BY tb1.hcd "

        s += ";"

        Try
            ' Success depends only on PrintExec's return value; an empty result set is not checked
            ' here.
            If PrintExec("別U印刷年01", s) Then
                ret = True
            End If

        Catch ex As Exception
            ' The report name is prefixed and the inner exception kept, so the failing query can
            ' be traced.
            Throw New Exception("別U印刷年01" + ex.Message, ex)
        End Try

        ' False is returned when PrintExec returns False; exceptions do not reach this line.
        Return ret
    End Function
End Class
End Namespace
