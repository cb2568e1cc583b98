' Builds one SQL query for each of three print jobs and runs it through PrintExec, which receives
' a job name and the query text. Each function selects one row set from 別表N or 別表U, filtered by
' the prefecture, insurer and month held in the class's g-prefixed fields, and left-joins the
' insurer master, prefecture master and three GENGO rows. Values computed in VB (year labels, a
' category name, a shifted month) are embedded as quoted constant columns, so every returned row
' carries the same copies. Those fields must be set before any of these functions is called, since
' nothing here assigns them.
Namespace KLTAN13
Partial Public Class ClsPrint
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Returns True only when PrintExec reports success for job 別N印刷32; a False from PrintExec
    ''' gives False, while any exception is rethrown rather than turned into False.
    ''' </summary>
    Public Function 別N印刷32_Print() As Boolean
        Dim result As Boolean = False
        Dim str As String = ""

        str = "select "
        str &= " tb1.TUKI as tb1_TUKI"
        str &= ",tb1.N_2 as tb1_N_2"
        str &= ",tb1.N_3 as tb1_N_3"
        str &= ",tb1.N_4 as tb1_N_4"
        str &= ",tb1.N_5 as tb1_N_5"
        str &= ",tb1.N_12 as tb1_N_12"
        str &= ",tb1.N_13 as tb1_N_13"
        str &= ",tb1.N_14 as tb1_N_14"
        str &= ",tb1.N_15 as tb1_N_15"
        str &= ",tb1.N_22 as tb1_N_22"
        str &= ",tb1.N_23 as tb1_N_23"
        str &= ",tb1.N_24 as tb1_N_24"
        str &= ",tb1.N_25 as tb1_N_25"
        str &= ",tb1.N_32 as tb1_N_32"
        str &= ",tb1.N_33 as tb1_N_33"
        str &= ",tb1.N_34 as tb1_N_34"
        str &= ",tb1.N_35 as tb1_N_35"
        str &= ",tb1.N_42 as tb1_N_42"
        str &= ",tb1.N_43 as tb1_N_43"
        str &= ",tb1.N_44 as tb1_N_44"
        str &= ",tb1.N_45 as tb1_N_45"
        str &= ",tb1.N_52 as tb1_N_52"
        str &= ",tb1.N_53 as tb1_N_53"
        str &= ",tb1.N_54 as tb1_N_54"
        str &= ",tb1.N_55 as tb1_N_55"
        str &= ",tb1.N_62 as tb1_N_62"
        str &= ",tb1.N_63 as tb1_N_63"
        str &= ",tb1.N_64 as tb1_N_64"
        str &= ",tb1.N_65 as tb1_N_65"

        str &= ",tb1.N_41A as tb1_N_41A"
        str &= ",tb1.N_42A as tb1_N_42A"
        str &= ",tb1.N_43A as tb1_N_43A"
        str &= ",tb1.N_44A as tb1_N_44A"
        str &= ",tb1.N_82 as tb1_N_82"
        str &= ",tb1.N_83 as tb1_N_83"
        str &= ",tb1.N_84 as tb1_N_84"
        str &= ",tb1.N_85 as tb1_N_85"


        str &= ",tb1.N_900 as tb1_N_900"
        str &= ",tb1.N_901 as tb1_N_901"
        str &= ",tb1.N_902 as tb1_N_902"
        str &= ",tb1.N_903 as tb1_N_903"
        ' Key columns (year, month, prefecture, insurer, category) come after the value columns;
        ' tb1_TUKI is selected twice under the same alias.
        str &= ",tb1.NENDO as tb1_NENDO"
        str &= ",tb1.TUKI as tb1_TUKI"
        str &= ",tb1.TCD as tb1_TCD"
        str &= ",tb1.HCD as tb1_HCD"
        str &= ",tb1.区分 as tb1_区分"


        str &= ",tb1.N_102 as tb1_N_102"
        str &= ",tb1.N_103 as tb1_N_103"
        str &= ",tb1.N_104 as tb1_N_104"
        str &= ",tb1.N_105 as tb1_N_105"
        str &= ",tb1.N_111 as tb1_N_111"
        str &= ",tb1.N_112 as tb1_N_112"
        str &= ",tb1.N_113 as tb1_N_113"
        str &= ",tb1.N_114 as tb1_N_114"
        str &= ",tb1.N_115 as tb1_N_115"
        str &= ",tb1.N_91A as tb1_N_91A"
        str &= ",tb1.N_92A as tb1_N_92A"
        str &= ",tb1.N_93A as tb1_N_93A"
        str &= ",tb1.N_94A as tb1_N_94A"
        str &= ",tb1.N_45A as tb1_N_45A"
        str &= ",tb1.N_46A as tb1_N_46A"
        str &= ",tb1.N_47A as tb1_N_47A"
        str &= ",tb1.N_48A as tb1_N_48A"
        str &= ",tb1.N_61A as tb1_N_61A"
        str &= ",tb1.N_62A as tb1_N_62A"
        str &= ",tb1.N_63A as tb1_N_63A"
        str &= ",tb1.N_64A as tb1_N_64A"
        str &= ",tb1.N_109A as tb1_N_109A"
        str &= ",tb1.N_110A as tb1_N_110A"
        str &= ",tb1.N_111A as tb1_N_111A"
        str &= ",tb1.N_112A as tb1_N_112A"
        str &= ",tb1.N_113A as tb1_N_113A"
        str &= ",tb1.N_114A as tb1_N_114A"
        str &= ",tb1.N_115A as tb1_N_115A"
        str &= ",tb1.N_116A as tb1_N_116A"
        ' The string returned by cm.GetWareki for gﾈﾝﾄﾞ, with every space removed, is spliced in
        ' as a literal, so it is the same on every row.
        str &= ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"

        str &= ", hm1.TNM as hm1_TNM"
        str &= ", hm1.HNM as hm1_HNM"
        str &= ", tm1.TNM as tm1_TNM"
        ' Prefers oldhcd when it is greater than zero, otherwise hcd, padded to three digits by
        ' 'FM000': oldhcd 7 gives '007'; a null or zero oldhcd fails the test and falls back to
        ' hcd.
        str &= ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"

        ' gm1, gm2 and gm3 are the GENGO rows whose date range covers gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ and dtm
        ' respectively; each is null when no range matches.
        str &= ", gm1.GENGO as gm1_GENGO"
        str &= ", gm1.SDATE as gm1_SDATE"
        str &= ", gm2.GENGO as gm2_GENGO"
        str &= ", gm2.SDATE as gm2_SDATE"
        str &= ", gm3.GENGO as gm3_GENGO"
        str &= ", gm3.SDATE as gm3_SDATE"
        ' Category name computed in VB from gikbn1 and gﾈﾝｹﾞﾂ and sent as a constant column.
        str &= ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"

        ' Insurer codes 1 through 299, 0 and 999 step back three months from gﾈﾝｹﾞﾂ, all others
        ' two: code 150 gives the month three before gﾈﾝｹﾞﾂ, code 400 the month two before. dtm
        ' drives both stuki and the gm3 join.
        Dim dtm = CDate(IIf((gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299) Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ)))
        ' Concatenating the date uses the current culture's default date text, unlike the yyyyMMdd
        ' form used in the joins.
        str &= ",'" & dtm & "' as stuki"

        ' Left joins keep each 別表N row even when no master or GENGO row matches; the joined
        ' columns are then null.
        str &= " from 別表N as tb1"
        str &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        str &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' SDATE and EDATE are compared as text against yyyyMMdd, which orders the same as the
        ' dates themselves; if two ranges both cover the date, each tb1 row comes back once per
        ' match.
        str &= " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        str &= " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        str &= " left join GENGO as gm3 on gm3.SDATE <= '" & dtm.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & dtm.ToString("yyyyMMdd") & "'"
        ' HCD must equal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ and also lie in 1..887, so other codes return no rows. TUKI
        ' is compared with the default text of gﾈﾝｹﾞﾂ, and only this N query filters on 区分 =
        ' gikbn1.
        str &= "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & "   and   tb1.HCD between 001 and 887   and   tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'   and   tb1.区分 =  " & gikbn1.ToString() & ""
        ' With HCD fixed to one code, this ordering only matters when the filters leave several
        ' rows.
        str &= " ORDER BY tb1.hcd "
        str += ";"


        ' The job name passed to PrintExec is also the prefix of the message if it throws.
        Try
            If PrintExec("別N印刷32", str) Then
                result = True
            End If
        Catch ex As Exception
            ' The report name is glued to the message with no separator, and the original
            ' exception is kept as the inner exception.
            Throw New Exception("別N印刷32" & ex.Message, ex)
        End Try
        Return result
    End Function


    ''' <summary>
    ''' Same flow as 別N印刷32_Print, but over 別表U with U_ columns and no 区分 filter; also adds year
    ''' labels on both sides of gﾈﾝﾄﾞ.
    ''' </summary>
    Public Function 別U印刷_Print() As Boolean
        Dim result As Boolean = False
        Dim str As String = ""

        str = "select "
        str &= " tb1.TUKI as tb1_TUKI"
        str &= ",tb1.U_21 as tb1_U_21"
        str &= ",tb1.U_26 as tb1_U_26"
        str &= ",tb1.U_27 as tb1_U_27"
        str &= ",tb1.U_28 as tb1_U_28"
        str &= ",tb1.U_29 as tb1_U_29"
        str &= ",tb1.U_30 as tb1_U_30"
        str &= ",tb1.U_31 as tb1_U_31"
        str &= ",tb1.U_32 as tb1_U_32"
        str &= ",tb1.U_33 as tb1_U_33"
        str &= ",tb1.U_34 as tb1_U_34"
        str &= ",tb1.U_35 as tb1_U_35"
        str &= ",tb1.U_36 as tb1_U_36"
        str &= ",tb1.U_37 as tb1_U_37"
        str &= ",tb1.U_38 as tb1_U_38"
        str &= ",tb1.U_39 as tb1_U_39"
        str &= ",tb1.U_40 as tb1_U_40"
        str &= ",tb1.U_41 as tb1_U_41"
        str &= ",tb1.U_42 as tb1_U_42"
        str &= ",tb1.U_43 as tb1_U_43"
        str &= ",tb1.U_48 as tb1_U_48"
        str &= ",tb1.U_49 as tb1_U_49"
        str &= ",tb1.U_50 as tb1_U_50"
        str &= ",tb1.U_51 as tb1_U_51"
        str &= ",tb1.U_55 as tb1_U_55"
        str &= ",tb1.U_56 as tb1_U_56"
        str &= ",tb1.U_60 as tb1_U_60"
        str &= ",tb1.U_61 as tb1_U_61"
        str &= ",tb1.U_66 as tb1_U_66"
        str &= ",tb1.U_75 as tb1_U_75"
        str &= ",tb1.U_91 as tb1_U_91"
        str &= ",tb1.U_900 as tb1_U_900"
        str &= ",tb1.U_901 as tb1_U_901"
        str &= ",tb1.U_902 as tb1_U_902"
        str &= ",tb1.U_903 as tb1_U_903"
        str &= ",tb1.NENDO as tb1_NENDO"
        str &= ",tb1.TUKI as tb1_TUKI"
        str &= ",tb1.TCD as tb1_TCD"
        str &= ",tb1.HCD as tb1_HCD"
        str &= ",tb1.U_44 as tb1_U_44"
        str &= ",tb1.U_45 as tb1_U_45"
        str &= ",tb1.U_46 as tb1_U_46"
        str &= ",tb1.U_47 as tb1_U_47"
        str &= ",tb1.U_1 as tb1_U_1"
        str &= ",tb1.U_2 as tb1_U_2"
        str &= ",tb1.U_3 as tb1_U_3"
        str &= ",tb1.U_4 as tb1_U_4"
        str &= ",tb1.U_5 as tb1_U_5"
        str &= ",tb1.U_92 as tb1_U_92"
        str &= ",tb1.U_93 as tb1_U_93"
        str &= ",tb1.U_94 as tb1_U_94"
        str &= ",tb1.U_95 as tb1_U_95"
        str &= ",tb1.U_71 as tb1_U_71"
        str &= ",tb1.U_72 as tb1_U_72"
        str &= ",tb1.U_73 as tb1_U_73"
        str &= ",tb1.U_74 as tb1_U_74"
        ' Wareki uses GetWareki, while the offset labels below use GetWarekiR; all have spaces
        ' stripped before being quoted.
        str &= ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        ' Wareki1 to Wareki5 label the years one to five after gﾈﾝﾄﾞ: Wareki2 comes from gﾈﾝﾄﾞ
        ' plus two years.
        str &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        str &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        str &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        str &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        str &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"

        ' Wareki01 to Wareki05 label the years before gﾈﾝﾄﾞ: Wareki03 comes from gﾈﾝﾄﾞ minus three
        ' years.
        str &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        str &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        str &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        str &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        str &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"

        str &= ", hm1.TNM as hm1_TNM"
        str &= ", hm1.HNM as hm1_HNM"
        str &= ", tm1.TNM as tm1_TNM"
        str &= ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"

        str &= ", gm1.GENGO as gm1_GENGO"
        str &= ", gm1.SDATE as gm1_SDATE"
        str &= ", gm2.GENGO as gm2_GENGO"
        str &= ", gm2.SDATE as gm2_SDATE"
        str &= ", gm3.GENGO as gm3_GENGO"
        str &= ", gm3.SDATE as gm3_SDATE"


        ' Same month rule as in 別N印刷32_Print: codes 0, 1 to 299 and 999 go back three months, all
        ' others two.
        Dim dtm = CDate(IIf((gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299) Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ)))
        str &= ",'" & dtm & "' as stuki"

        str &= " from 別表U as tb1"
        str &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        str &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' gm1 covers gﾈﾝﾄﾞ, gm2 covers gﾈﾝｹﾞﾂ and gm3 covers dtm, matched on the yyyyMMdd text as
        ' in the N query.
        str &= " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"

        str &= " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"

        str &= " left join GENGO as gm3 on gm3.SDATE <= '" & dtm.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & dtm.ToString("yyyyMMdd") & "'"

        ' Filters on month, prefecture and insurer only; unlike the N query there is no condition
        ' on 区分, and no 区分名 column is selected.
        str &= "  where tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'   and   tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & "  and   tb1.HCD between 001 and 887"
        str &= " ORDER BY tb1.hcd "
        str += ";"

        Try
            ' Success depends only on PrintExec's return value.
            If PrintExec("別U印刷", str) Then
                result = True
            End If
        Catch ex As Exception
            ' Prefixes 別U印刷 to the message and keeps the cause as the inner exception.
            Throw New Exception("別U印刷" & ex.Message, ex)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Reads the same 別表U rows and filters as 別U印刷_Print, with extra U_ columns and without the
    ''' Wareki1 to Wareki05 year labels.
    ''' </summary>
    Public Function 別U印刷02_Print() As Boolean
        Dim result As Boolean = False
        Dim str As String = ""

        str = "select "
        str &= " tb1.TUKI as tb1_TUKI"
        str &= ",tb1.U_21 as tb1_U_21"
        str &= ",tb1.U_26 as tb1_U_26"
        str &= ",tb1.U_27 as tb1_U_27"
        str &= ",tb1.U_28 as tb1_U_28"
        str &= ",tb1.U_29 as tb1_U_29"
        str &= ",tb1.U_30 as tb1_U_30"
        str &= ",tb1.U_31 as tb1_U_31"
        str &= ",tb1.U_32 as tb1_U_32"
        str &= ",tb1.U_33 as tb1_U_33"
        str &= ",tb1.U_34 as tb1_U_34"
        str &= ",tb1.U_35 as tb1_U_35"
        str &= ",tb1.U_36 as tb1_U_36"
        str &= ",tb1.U_37 as tb1_U_37"
        str &= ",tb1.U_38 as tb1_U_38"
        str &= ",tb1.U_39 as tb1_U_39"
        str &= ",tb1.U_40 as tb1_U_40"
        str &= ",tb1.U_41 as tb1_U_41"
        str &= ",tb1.U_42 as tb1_U_42"
        str &= ",tb1.U_43 as tb1_U_43"
        str &= ",tb1.U_48 as tb1_U_48"
        str &= ",tb1.U_49 as tb1_U_49"
        str &= ",tb1.U_50 as tb1_U_50"
        str &= ",tb1.U_51 as tb1_U_51"
        str &= ",tb1.U_55 as tb1_U_55"
        str &= ",tb1.U_56 as tb1_U_56"
        str &= ",tb1.U_60 as tb1_U_60"
        str &= ",tb1.U_61 as tb1_U_61"
        str &= ",tb1.U_66 as tb1_U_66"
        str &= ",tb1.U_75 as tb1_U_75"
        str &= ",tb1.U_91 as tb1_U_91"
        str &= ",tb1.U_900 as tb1_U_900"
        str &= ",tb1.U_901 as tb1_U_901"
        str &= ",tb1.U_902 as tb1_U_902"
        str &= ",tb1.U_903 as tb1_U_903"
        str &= ",tb1.NENDO as tb1_NENDO"
        str &= ",tb1.TUKI as tb1_TUKI"
        str &= ",tb1.TCD as tb1_TCD"
        str &= ",tb1.HCD as tb1_HCD"
        str &= ",tb1.U_44 as tb1_U_44"
        str &= ",tb1.U_45 as tb1_U_45"
        str &= ",tb1.U_46 as tb1_U_46"
        str &= ",tb1.U_47 as tb1_U_47"
        str &= ",tb1.U_1 as tb1_U_1"
        str &= ",tb1.U_2 as tb1_U_2"
        str &= ",tb1.U_3 as tb1_U_3"
        str &= ",tb1.U_4 as tb1_U_4"
        str &= ",tb1.U_5 as tb1_U_5"
        str &= ",tb1.U_92 as tb1_U_92"
        str &= ",tb1.U_93 as tb1_U_93"
        str &= ",tb1.U_94 as tb1_U_94"
        str &= ",tb1.U_95 as tb1_U_95"
        str &= ",tb1.U_71 as tb1_U_71"
        str &= ",tb1.U_72 as tb1_U_72"
        str &= ",tb1.U_73 as tb1_U_73"
        str &= ",tb1.U_74 as tb1_U_74"
        ' Columns present only in this variant: U_81 to U_85, U_96 and U_111.
        str &= ",tb1.U_81 as tb1_U_81"
        str &= ",tb1.U_82 as tb1_U_82"
        str &= ",tb1.U_83 as tb1_U_83"
        str &= ",tb1.U_84 as tb1_U_84"
        str &= ",tb1.U_85 as tb1_U_85"
        str &= ",tb1.U_96 as tb1_U_96"
        str &= ",tb1.U_111 as tb1_U_111"
        ' Only the base-year label is embedded here; no offset years are computed.
        str &= ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        str &= ", hm1.TNM as hm1_TNM"
        str &= ", hm1.HNM as hm1_HNM"
        str &= ", tm1.TNM as tm1_TNM"
        str &= ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        str &= ", gm1.GENGO as gm1_GENGO"
        str &= ", gm1.SDATE as gm1_SDATE"
        str &= ", gm2.GENGO as gm2_GENGO"
        str &= ", gm2.SDATE as gm2_SDATE"
        str &= ", gm3.GENGO as gm3_GENGO"
        str &= ", gm3.SDATE as gm3_SDATE"

        ' Same month rule as in the other two functions, so all three queries share one meaning of
        ' stuki and gm3.
        Dim dtm = CDate(IIf((gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299) Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ)))
        str &= ",'" & dtm & "' as stuki"

        str &= " from 別表U as tb1"
        str &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        str &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        str &= " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"

        str &= " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"

        str &= " left join GENGO as gm3 on gm3.SDATE <= '" & dtm.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & dtm.ToString("yyyyMMdd") & "'"

        ' Same filter as 別U印刷_Print: rows come back only when gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ is between 1 and 887.
        str &= "  where tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'   and   tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & "  and   tb1.HCD between 001 and 887"
        str &= " ORDER BY tb1.hcd "
        str += ";"

        Try
            ' Passes its own job name, 別U印刷02, so PrintExec can tell this variant apart from 別U印刷.
            If PrintExec("別U印刷02", str) Then
                result = True
            End If
        Catch ex As Exception
            ' Wraps any failure with the 別U印刷02 prefix and keeps the original exception inside.
            Throw New Exception("別U印刷02" & ex.Message, ex)
        End Try
        Return result
    End Function


End Class

End Namespace
