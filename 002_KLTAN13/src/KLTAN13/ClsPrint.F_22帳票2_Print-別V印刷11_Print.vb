' Builds one SQL query for each of two reports and hands it to PrintExec along with the report
' name. Neither function takes parameters. Both read the shared fields gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ,
' gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ and gikbn1, so these must be set before either is called. Each
' query joins its data table to 保険者マスタ, 都道府県ﾏｽﾀ and three GENGO lookups, and adds constant columns
' whose values are worked out in VB before the query runs. The Boolean result simply passes on
' PrintExec's outcome, and any exception is rethrown with the report name in front of its message.
Namespace KLTAN13
Partial Public Class ClsPrint
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Selects the FC_02 row or rows for the chosen prefecture, insurer, month and 区分, limited to
    ''' DIV values 5 through 8 and sorted by DIV. Returns True only when PrintExec reports success.
    ''' </summary>
    Public Function F_22帳票2_Print() As Boolean
        ' Starts at False, so if PrintExec returns False the function returns False too.
        F_22帳票2_Print = False
        Dim SQL As String = ""      '文字列（SQL格納用）
        ' Every column is given an alias prefixed with its table alias, so columns that share a
        ' name across the joined tables, such as hm1.TNM and tm1.TNM, keep separate names in the
        ' result.
        SQL = "select "
        SQL &= " tb1.TUKI as tb1_TUKI"
        SQL &= ",tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"
        SQL &= ",tb1.NENDO as tb1_NENDO"
        SQL &= ",tb1.区分 as tb1_区分"
        SQL &= ",tb1.FC2_011 as tb1_FC2_011"
        SQL &= ",tb1.FC2_012 as tb1_FC2_012"
        SQL &= ",tb1.FC2_013 as tb1_FC2_013"
        SQL &= ",tb1.FC2_014 as tb1_FC2_014"
        SQL &= ",tb1.FC2_015 as tb1_FC2_015"
        SQL &= ",tb1.FC2_016 as tb1_FC2_016"
        SQL &= ",tb1.FC2_018 as tb1_FC2_018"
        SQL &= ",tb1.FC2_020 as tb1_FC2_020"
        SQL &= ",tb1.FC2_021 as tb1_FC2_021"
        SQL &= ",tb1.FC2_022 as tb1_FC2_022"
        SQL &= ",tb1.FC2_023 as tb1_FC2_023"
        SQL &= ",tb1.FC2_024 as tb1_FC2_024"
        SQL &= ",tb1.FC2_025 as tb1_FC2_025"
        SQL &= ",tb1.FC2_026 as tb1_FC2_026"
        SQL &= ",tb1.FC2_028 as tb1_FC2_028"
        SQL &= ",tb1.FC2_030 as tb1_FC2_030"
        SQL &= ",tb1.FC2_031 as tb1_FC2_031"
        SQL &= ",tb1.FC2_032 as tb1_FC2_032"
        SQL &= ",tb1.FC2_033 as tb1_FC2_033"
        SQL &= ",tb1.FC2_034 as tb1_FC2_034"
        SQL &= ",tb1.FC2_035 as tb1_FC2_035"
        SQL &= ",tb1.FC2_036 as tb1_FC2_036"
        SQL &= ",tb1.FC2_038 as tb1_FC2_038"
        SQL &= ",tb1.FC2_040 as tb1_FC2_040"
        SQL &= ",tb1.FC2_041 as tb1_FC2_041"
        SQL &= ",tb1.FC2_042 as tb1_FC2_042"
        SQL &= ",tb1.FC2_043 as tb1_FC2_043"
        SQL &= ",tb1.FC2_044 as tb1_FC2_044"
        SQL &= ",tb1.FC2_045 as tb1_FC2_045"
        SQL &= ",tb1.FC2_046 as tb1_FC2_046"
        SQL &= ",tb1.FC2_048 as tb1_FC2_048"
        SQL &= ",tb1.FC2_050 as tb1_FC2_050"
        SQL &= ",tb1.FC2_051 as tb1_FC2_051"
        SQL &= ",tb1.FC2_052 as tb1_FC2_052"
        SQL &= ",tb1.FC2_053 as tb1_FC2_053"
        SQL &= ",tb1.FC2_054 as tb1_FC2_054"
        SQL &= ",tb1.FC2_055 as tb1_FC2_055"
        SQL &= ",tb1.FC2_056 as tb1_FC2_056"
        SQL &= ",tb1.FC2_058 as tb1_FC2_058"
        SQL &= ",tb1.FC2_060 as tb1_FC2_060"
        SQL &= ",tb1.FC2_061 as tb1_FC2_061"
        SQL &= ",tb1.FC2_062 as tb1_FC2_062"
        SQL &= ",tb1.FC2_063 as tb1_FC2_063"
        SQL &= ",tb1.FC2_064 as tb1_FC2_064"
        SQL &= ",tb1.FC2_065 as tb1_FC2_065"
        SQL &= ",tb1.FC2_066 as tb1_FC2_066"
        SQL &= ",tb1.FC2_068 as tb1_FC2_068"
        SQL &= ",tb1.FC2_070 as tb1_FC2_070"
        SQL &= ",tb1.FC2_071 as tb1_FC2_071"
        SQL &= ",tb1.FC2_072 as tb1_FC2_072"
        SQL &= ",tb1.FC2_073 as tb1_FC2_073"
        SQL &= ",tb1.FC2_074 as tb1_FC2_074"
        SQL &= ",tb1.FC2_075 as tb1_FC2_075"
        SQL &= ",tb1.FC2_076 as tb1_FC2_076"
        SQL &= ",tb1.FC2_078 as tb1_FC2_078"
        SQL &= ",tb1.FC2_080 as tb1_FC2_080"
        SQL &= ",tb1.FC2_081 as tb1_FC2_081"
        SQL &= ",tb1.FC2_082 as tb1_FC2_082"
        SQL &= ",tb1.FC2_083 as tb1_FC2_083"
        SQL &= ",tb1.FC2_084 as tb1_FC2_084"
        SQL &= ",tb1.FC2_085 as tb1_FC2_085"
        SQL &= ",tb1.FC2_086 as tb1_FC2_086"
        SQL &= ",tb1.FC2_088 as tb1_FC2_088"
        SQL &= ",tb1.FC2_090 as tb1_FC2_090"
        SQL &= ",tb1.FC2_091 as tb1_FC2_091"
        SQL &= ",tb1.FC2_092 as tb1_FC2_092"
        SQL &= ",tb1.FC2_093 as tb1_FC2_093"
        SQL &= ",tb1.FC2_094 as tb1_FC2_094"
        SQL &= ",tb1.FC2_095 as tb1_FC2_095"
        SQL &= ",tb1.FC2_096 as tb1_FC2_096"
        SQL &= ",tb1.FC2_098 as tb1_FC2_098"
        SQL &= ",tb1.FC2_101 as tb1_FC2_101"
        SQL &= ",tb1.FC2_102 as tb1_FC2_102"
        SQL &= ",tb1.FC2_103 as tb1_FC2_103"
        SQL &= ",tb1.FC2_104 as tb1_FC2_104"
        SQL &= ",tb1.FC2_105 as tb1_FC2_105"
        SQL &= ",tb1.FC2_106 as tb1_FC2_106"
        SQL &= ",tb1.FC2_108 as tb1_FC2_108"
        SQL &= ",tb1.DIV as tb1_DIV"
        SQL &= ",tb1.FC2_019 as tb1_FC2_019"
        SQL &= ",tb1.FC2_029 as tb1_FC2_029"
        SQL &= ",tb1.FC2_039 as tb1_FC2_039"
        SQL &= ",tb1.FC2_049 as tb1_FC2_049"
        SQL &= ",tb1.FC2_059 as tb1_FC2_059"
        SQL &= ",tb1.FC2_069 as tb1_FC2_069"
        SQL &= ",tb1.FC2_079 as tb1_FC2_079"
        SQL &= ",tb1.FC2_089 as tb1_FC2_089"
        SQL &= ",tb1.FC2_099 as tb1_FC2_099"
        SQL &= ",tb1.FC2_109 as tb1_FC2_109"
        ' These Wareki columns are computed once in VB and embedded as quoted constants, so every
        ' row carries the same values. Wareki uses GetWareki on gﾈﾝﾄﾞ itself, while
        ' Wareki1–Wareki5 and Wareki01–Wareki05 use GetWarekiR on gﾈﾝﾄﾞ shifted by +1 to +5 and -1
        ' to -5 years. For example, Wareki3 is built from gﾈﾝﾄﾞ plus three years. Spaces are
        ' removed from each returned string.
        SQL &= ",'" & cm.GetWareki((gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki"
        SQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, (gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki1"
        SQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, (gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki2"
        SQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, (gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki3"
        SQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, (gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki4"
        SQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, (gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki5"
        SQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, (gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki01"
        SQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, (gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki02"
        SQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, (gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki03"
        SQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, (gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki04"
        SQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, (gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki05"
        SQL &= ", hm1.TNM as hm1_TNM"
        SQL &= ", hm1.HNM as hm1_HNM"
        SQL &= ", tm1.TNM as tm1_TNM"
        ' Uses oldhcd when it is positive and hcd otherwise. The 'FM000' format pads to three
        ' digits with no leading blank, so 7 becomes '007'. If no insurer row matched, both values
        ' are null and the column is null.
        SQL &= ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        ' gm1, gm2 and gm3 are the GENGO rows matched for gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ and stuki respectively,
        ' through the joins below.
        SQL &= ", gm1.GENGO as gm1_GENGO"
        SQL &= ", gm1.SDATE as gm1_SDATE"
        SQL &= ", gm2.GENGO as gm2_GENGO"
        SQL &= ", gm2.SDATE as gm2_SDATE"
        SQL &= ", gm3.GENGO as gm3_GENGO"
        SQL &= ", gm3.SDATE as gm3_SDATE"
        ' For months before 2002/06/01 this steps back two months, and from that date on it steps
        ' back three. For example, 2002/05/01 gives 2002/03/01, and 2002/06/01 also gives
        ' 2002/03/01. The Date is turned into text by implicit conversion, so its format follows
        ' the current culture.
        SQL &= ",'" & If(gﾈﾝｹﾞﾂ < CDate("2002/06/01"), DateAdd("m", -2, gﾈﾝｹﾞﾂ), DateAdd("m", -3, gﾈﾝｹﾞﾂ)) & "' as 計算"
        SQL &= ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"
        ' Insurer numbers 0, 1 to 299 and 999 step back three months; all others step back two.
        ' For example, with gﾈﾝｹﾞﾂ = 2020/04/01, HCD 150 gives 2020/01/01 and HCD 300 gives
        ' 2020/02/01. IIf evaluates both DateAdd calls and returns an Object, which is converted
        ' to Date.
        Dim stuki As Date = IIf((gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299) Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' Embedded by implicit Date-to-String conversion, so the text follows the culture
        ' settings. The gm3 join below formats the same value explicitly as yyyyMMdd.
        SQL &= ",'" & stuki & "' as stuki"

        SQL &= " from FC_02 as tb1"
        ' Left joins keep the FC_02 row even when no master or era row matches; the joined columns
        ' then come back null.
        SQL &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        SQL &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' Finds the era whose SDATE..EDATE range contains the date, comparing yyyyMMdd strings. If
        ' more than one GENGO row covers the date, each match adds another result row.
        SQL &= " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        SQL &= " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        SQL &= " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"
        ' Filter values are written into the text directly. TCD, HCD and 区分 go in as unquoted
        ' numbers, and TUKI is quoted and relies on implicit conversion of gﾈﾝｹﾞﾂ.
        SQL &= "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & "  "
        SQL &= " and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & "  "
        SQL &= " and   tb1.TUKI =  '" & (gﾈﾝｹﾞﾂ) & "'  "
        SQL &= " and   tb1.区分 =  " & gikbn1.ToString() & " "
        ' BETWEEN includes both ends, so DIV 5, 6, 7 and 8 all qualify.
        SQL &= " and   tb1.DIV between 5 and 8"
        SQL &= " ORDER BY  tb1.DIV ASC"
        SQL &= ";"
        ' PrintExec gets the report name and the finished SQL; whatever it returns decides this
        ' function's result.
        Try
            If PrintExec("F_22帳票2", SQL) Then
                F_22帳票2_Print = True
            End If
        Catch ex As Exception
            ' Puts the report name in front of the message, with no separator, and keeps the
            ' original exception as InnerException.
            Throw New Exception("F_22帳票2" & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Follows the same pattern against 別表V. It also filters on NENDO and on an HCD range, sorts by
    ''' hcd, and has no 計算 column.
    ''' </summary>
    Public Function 別V印刷11_Print() As Boolean
        別V印刷11_Print = False
        ' Column aliases carry table prefixes here too, so the joined master and era columns keep
        ' the same names as in F_22帳票2_Print.
        Dim SQL As String = ""      '文字列（SQL格納用）
        SQL = "select "
        SQL &= " tb1.TUKI as tb1_TUKI"
        SQL &= ",tb1.NENDO as tb1_NENDO"
        SQL &= ",tb1.TUKI as tb1_TUKI"
        SQL &= ",tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"
        SQL &= ",tb1.V_900 as tb1_V_900"
        SQL &= ",tb1.V_901 as tb1_V_901"
        SQL &= ",tb1.V_902 as tb1_V_902"
        SQL &= ",tb1.V_903 as tb1_V_903"
        SQL &= ",tb1.V_1 as tb1_V_1"
        SQL &= ",tb1.V_3 as tb1_V_3"
        SQL &= ",tb1.V_4 as tb1_V_4"
        SQL &= ",tb1.V_5 as tb1_V_5"
        SQL &= ",tb1.V_111 as tb1_V_111"
        SQL &= ",tb1.V_6 as tb1_V_6"
        SQL &= ",tb1.V_12 as tb1_V_12"
        SQL &= ",tb1.V_14 as tb1_V_14"
        SQL &= ",tb1.V_15 as tb1_V_15"
        SQL &= ",tb1.V_16 as tb1_V_16"
        SQL &= ",tb1.V_113 as tb1_V_113"
        SQL &= ",tb1.V_17 as tb1_V_17"
        SQL &= ",tb1.V_23 as tb1_V_23"
        SQL &= ",tb1.V_25 as tb1_V_25"
        SQL &= ",tb1.V_26 as tb1_V_26"
        SQL &= ",tb1.V_27 as tb1_V_27"
        SQL &= ",tb1.V_115 as tb1_V_115"
        SQL &= ",tb1.V_28 as tb1_V_28"
        SQL &= ",tb1.V_34 as tb1_V_34"
        SQL &= ",tb1.V_36 as tb1_V_36"
        SQL &= ",tb1.V_37 as tb1_V_37"
        SQL &= ",tb1.V_38 as tb1_V_38"
        SQL &= ",tb1.V_117 as tb1_V_117"
        SQL &= ",tb1.V_39 as tb1_V_39"
        SQL &= ",tb1.V_45 as tb1_V_45"
        SQL &= ",tb1.V_47 as tb1_V_47"
        SQL &= ",tb1.V_48 as tb1_V_48"
        SQL &= ",tb1.V_49 as tb1_V_49"
        SQL &= ",tb1.V_119 as tb1_V_119"
        SQL &= ",tb1.V_50 as tb1_V_50"
        SQL &= ",tb1.V_56 as tb1_V_56"
        SQL &= ",tb1.V_58 as tb1_V_58"
        SQL &= ",tb1.V_59 as tb1_V_59"
        SQL &= ",tb1.V_60 as tb1_V_60"
        SQL &= ",tb1.V_121 as tb1_V_121"
        SQL &= ",tb1.V_61 as tb1_V_61"
        SQL &= ",tb1.V_67 as tb1_V_67"
        SQL &= ",tb1.V_69 as tb1_V_69"
        SQL &= ",tb1.V_70 as tb1_V_70"
        SQL &= ",tb1.V_71 as tb1_V_71"
        SQL &= ",tb1.V_123 as tb1_V_123"
        SQL &= ",tb1.V_72 as tb1_V_72"
        SQL &= ",tb1.V_51A as tb1_V_51A"
        SQL &= ",tb1.V_52A as tb1_V_52A"
        SQL &= ",tb1.V_53A as tb1_V_53A"
        SQL &= ",tb1.V_54A as tb1_V_54A"
        SQL &= ",tb1.V_55A as tb1_V_55A"
        SQL &= ",tb1.V_89 as tb1_V_89"
        SQL &= ",tb1.V_91 as tb1_V_91"
        SQL &= ",tb1.V_92 as tb1_V_92"
        SQL &= ",tb1.V_93 as tb1_V_93"
        SQL &= ",tb1.V_127 as tb1_V_127"
        SQL &= ",tb1.V_94 as tb1_V_94"
        SQL &= ",tb1.V_300 as tb1_V_300"
        SQL &= ",tb1.V_301 as tb1_V_301"
        SQL &= ",tb1.V_302 as tb1_V_302"
        SQL &= ",tb1.V_303 as tb1_V_303"
        SQL &= ",tb1.V_304 as tb1_V_304"
        SQL &= ",tb1.V_305 as tb1_V_305"
        SQL &= ",tb1.区分 as tb1_区分"
        SQL &= ",tb1.V_91A as tb1_V_91A"
        SQL &= ",tb1.V_92A as tb1_V_92A"
        SQL &= ",tb1.V_93A as tb1_V_93A"
        SQL &= ",tb1.V_94A as tb1_V_94A"
        SQL &= ",tb1.V_95A as tb1_V_95A"
        SQL &= ",tb1.V_96A as tb1_V_96A"
        SQL &= ",tb1.V_97A as tb1_V_97A"
        SQL &= ",tb1.V_98A as tb1_V_98A"
        SQL &= ",tb1.V_56A as tb1_V_56A"
        SQL &= ",tb1.V_57A as tb1_V_57A"
        SQL &= ",tb1.V_58A as tb1_V_58A"
        SQL &= ",tb1.V_59A as tb1_V_59A"
        SQL &= ",tb1.V_60A as tb1_V_60A"
        ' The same year-offset constants as in F_22帳票2_Print, again computed once from gﾈﾝﾄﾞ and
        ' embedded as quoted text.
        SQL &= ",'" & cm.GetWareki((gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki"
        SQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, (gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki1"
        SQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, (gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki2"
        SQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, (gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki3"
        SQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, (gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki4"
        SQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, (gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki5"
        SQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, (gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki01"
        SQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, (gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki02"
        SQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, (gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki03"
        SQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, (gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki04"
        SQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, (gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki05"
        SQL &= ", hm1.TNM as hm1_TNM"
        SQL &= ", hm1.HNM as hm1_HNM"
        SQL &= ", tm1.TNM as tm1_TNM"
        ' Pads to three digits in the same way as above. The column is null when no insurer row
        ' matched.
        SQL &= ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        SQL &= ", gm1.GENGO as gm1_GENGO"
        SQL &= ", gm1.SDATE as gm1_SDATE"
        SQL &= ", gm2.GENGO as gm2_GENGO"
        SQL &= ", gm2.SDATE as gm2_SDATE"
        SQL &= ", gm3.GENGO as gm3_GENGO"
        SQL &= ", gm3.SDATE as gm3_SDATE"
        SQL &= ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"
        ' The same insurer-number rule as in F_22帳票2_Print. It drives both the stuki column and
        ' the gm3 era join.
        Dim stuki As Date = IIf((gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299) Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        SQL &= ",'" & stuki & "' as stuki"

        ' The joins and era lookups match those above; only the data table and the filters differ.
        SQL &= " from 別表V as tb1"
        SQL &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        SQL &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        SQL &= " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        SQL &= " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        SQL &= " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"
        SQL &= "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & "  "
        SQL &= " and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & "  "
        ' The literals are read as the numbers 1 and 887. Combined with the equality above, the
        ' query returns no rows when gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ falls outside 1–887, for example 0 or 999.
        SQL &= " and   tb1.HCD between 001 and 887  "
        SQL &= " and   tb1.TUKI =  '" & (gﾈﾝｹﾞﾂ) & "'  "
        ' NENDO is compared as quoted text produced by implicit conversion of gﾈﾝﾄﾞ, so that text
        ' must match the column's stored form.
        SQL &= " and   tb1.NENDO =  '" & (gﾈﾝﾄﾞ) & "'  "
        SQL &= " and   tb1.区分 =  " & gikbn1.ToString()
        ' HCD is already fixed by the equality filter, so this sort does not set any order among
        ' rows that share that HCD.
        SQL &= " ORDER BY tb1.hcd "
        SQL &= ";"
        Try
            ' The result depends only on what PrintExec returns for this report name and SQL.
            If PrintExec("別V印刷11", SQL) Then
                別V印刷11_Print = True
            End If
        Catch ex As Exception
            ' Adds the report name in front of the message and keeps the original exception as
            ' InnerException, as in F_22帳票2_Print.
            Throw New Exception("別V印刷11" & ex.Message, ex)
        End Try
    End Function
End Class
End Namespace
