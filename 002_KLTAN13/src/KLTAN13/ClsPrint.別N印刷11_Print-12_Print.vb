' Builds one SQL select per report and passes it to PrintExec under that report's name. The select
' reads rows of 別表N for the values held in gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ and gikbn1,
' which must be set before either function is called, and joins insurer, prefecture and GENGO era
' rows. Both functions build the text in the same order: table columns, constant era-label and 区分名
' columns computed in VB, the reference month k2, joins that depend on k2, then filters. They
' differ only in that 別N印刷11 also selects N_101A through N_107A, and in the name passed to
' PrintExec.
Imports System.Web.UI
Imports Microsoft.Reporting.WebForms

Namespace KLTAN13
Partial Public Class ClsPrint
    Inherits System.Web.UI.Page

    '■■■■■■■共通クラス■■■■■■■


    Public Function 別N印刷11_Print() As Boolean

        ' success stays False unless PrintExec returns True; because the Catch rethrows, False
        ' comes back only when PrintExec itself returns False.
        Dim success As Boolean = False
        Dim sql As String = ""
        sql = "select "
        ' Every table column gets a tb1_ alias, keeping its field name distinct from the joined
        ' hm1_, tm1_ and gm columns in the result.
        sql += " tb1.TUKI as tb1_TUKI"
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
        sql += ",tb1.N_900 as tb1_N_900"
        sql += ",tb1.N_901 as tb1_N_901"
        sql += ",tb1.N_902 as tb1_N_902"
        sql += ",tb1.N_903 as tb1_N_903"
        sql += ",tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TUKI as tb1_TUKI"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.区分 as tb1_区分"
        sql += ",tb1.N_102 as tb1_N_102"
        sql += ",tb1.N_103 as tb1_N_103"
        sql += ",tb1.N_104 as tb1_N_104"
        sql += ",tb1.N_105 as tb1_N_105"
        sql += ",tb1.N_111 as tb1_N_111"
        sql += ",tb1.N_112 as tb1_N_112"
        sql += ",tb1.N_113 as tb1_N_113"
        sql += ",tb1.N_114 as tb1_N_114"
        sql += ",tb1.N_115 as tb1_N_115"
        sql += ",tb1.N_91A as tb1_N_91A"
        sql += ",tb1.N_92A as tb1_N_92A"
        sql += ",tb1.N_93A as tb1_N_93A"
        sql += ",tb1.N_94A as tb1_N_94A"
        sql += ",tb1.N_45A as tb1_N_45A"
        sql += ",tb1.N_46A as tb1_N_46A"
        sql += ",tb1.N_47A as tb1_N_47A"
        sql += ",tb1.N_48A as tb1_N_48A"
        ' Only 別N印刷11 selects N_101A through N_107A; the rest of its column list matches 別N印刷12
        ' item for item.
        sql += ",tb1.N_101A as tb1_N_101A"
        sql += ",tb1.N_102A as tb1_N_102A"
        sql += ",tb1.N_103A as tb1_N_103A"
        sql += ",tb1.N_104A as tb1_N_104A"
        sql += ",tb1.N_105A as tb1_N_105A"
        sql += ",tb1.N_106A as tb1_N_106A"
        sql += ",tb1.N_107A as tb1_N_107A"

        ' 和暦変換
        sql += ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        ' 和暦変換(1年進める)
        sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        ' These labels are computed in VB, not in SQL. Each is the result of a cm call on gﾈﾝﾄﾞ
        ' shifted by whole years, with spaces removed, placed in quotes as a constant column, so
        ' every row carries the same Wareki1..5 (+1 to +5 years) and Wareki01..05 (−1 to −5
        ' years). DateAdd with "yyyy" keeps the month and day, e.g. 2023-04-01 becomes 2024-04-01
        ' for Wareki1, and Feb 29 becomes Feb 28 in a non-leap year.
        sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"
        sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"

        ' hm1 and tm1 come from left joins, so these columns are null for a 別表N row with no
        ' matching master row, and that row is still returned.
        sql += ", hm1.TNM as hm1_TNM"
        sql += ", hm1.HNM as hm1_HNM"
        sql += ", tm1.TNM as tm1_TNM"
        ' Shows oldhcd in place of hcd whenever oldhcd is positive, zero-padded to three digits by
        ' FM000: oldhcd 0 with hcd 7 gives '007', and oldhcd 12 gives '012'. With no hm1 match
        ' both values are null, the test is not true, and the result is null.
        sql += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        ' gm1, gm2 and gm3 are the GENGO rows whose SDATE..EDATE range contains gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ and
        ' k2 respectively.
        sql += ", gm1.GENGO as gm1_GENGO"
        sql += ", gm1.SDATE as gm1_SDATE"
        sql += ", gm2.GENGO as gm2_GENGO"
        sql += ", gm2.SDATE as gm2_SDATE"
        sql += ", gm3.GENGO as gm3_GENGO"
        sql += ", gm3.SDATE as gm3_SDATE"
        ' 区分名 is computed once per call from gikbn1 and gﾈﾝｹﾞﾂ and embedded as a quoted constant,
        ' like the Wareki columns.
        sql += ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"

        '*******************************************************************
        '  遅れ率計算用基準年月の設定
        '*******************************************************************
        Dim k2 As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, _
                       DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' k2 is three months before gﾈﾝｹﾞﾂ when gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ is 1–299, 0 or 999, and two months
        ' before it otherwise; And binds tighter than Or, so the test reads (1 to 299) Or 0 Or
        ' 999. For gﾈﾝｹﾞﾂ 2023-06-01, insurer 150 gives 2023-03-01 and insurer 300 gives
        ' 2023-04-01. Here the & operator turns k2 into text in the current culture's date format,
        ' unlike the yyyyMMdd text used in the joins.
        sql += ",'" & k2 & "' as stuki"

        sql += " from 別表N as tb1"
        sql += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        sql += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' The GENGO joins have no condition on tb1, so each matching era row pairs with every 別表N
        ' row. Dates are compared as fixed-width yyyyMMdd strings, which sort in date order. If no
        ' range covers the date the gm columns are null; if several do, each 別表N row appears once
        ' per match.
        sql += " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        sql += " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        ' gm3 depends on k2, so k2 has to be computed before this join and before the stuki column
        ' are appended.
        sql += " left join GENGO as gm3 on gm3.SDATE <= '" & k2.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & k2.ToString("yyyyMMdd") & "'"

        ' Filter values are concatenated straight into the text: TCD and HCD as numbers, TUKI as
        ' gﾈﾝｹﾞﾂ in quotes using the culture's default date text, and 区分 as gikbn1.
        sql += "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "  "
        sql += " and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "  "
        ' 001 is the number 1 here, so no row is returned when gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ lies outside 1 to 887.
        sql += " and   tb1.HCD between 001 and 887  "
        sql += " and   tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'  "
        sql += " and   tb1.区分 =  " & gikbn1.ToString

        sql += " ORDER BY tb1.hcd "

        sql += ";"

        Try
            ' PrintExec receives the report name and the finished SQL, and its Boolean result
            ' alone decides the return value.
            If PrintExec("別N印刷11", sql) Then success = True
        Catch ex As Exception
            ' The report name is prepended to the message with no separator, and the original
            ' exception is kept as InnerException.
            Throw New Exception("別N印刷11" & ex.Message, ex)
        End Try

        Return success
    End Function

    ''' <summary>
    ''' Builds the same query as 別N印刷11 except that N_101A through N_107A are not selected, and runs
    ''' it under the name 別N印刷12. The Wareki, 区分名, k2, join and filter logic are identical, so
    ''' changes to any of them belong in both functions.
    ''' </summary>
    Public Function 別N印刷12_Print() As Boolean

        Dim success As Boolean = False
        Dim sql As String = ""
        sql = "select "
        sql += " tb1.TUKI as tb1_TUKI"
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
        sql += ",tb1.N_900 as tb1_N_900"
        sql += ",tb1.N_901 as tb1_N_901"
        sql += ",tb1.N_902 as tb1_N_902"
        sql += ",tb1.N_903 as tb1_N_903"
        sql += ",tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TUKI as tb1_TUKI"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.区分 as tb1_区分"
        sql += ",tb1.N_102 as tb1_N_102"
        sql += ",tb1.N_103 as tb1_N_103"
        sql += ",tb1.N_104 as tb1_N_104"
        sql += ",tb1.N_105 as tb1_N_105"
        sql += ",tb1.N_111 as tb1_N_111"
        sql += ",tb1.N_112 as tb1_N_112"
        sql += ",tb1.N_113 as tb1_N_113"
        sql += ",tb1.N_114 as tb1_N_114"
        sql += ",tb1.N_115 as tb1_N_115"
        sql += ",tb1.N_91A as tb1_N_91A"
        sql += ",tb1.N_92A as tb1_N_92A"
        sql += ",tb1.N_93A as tb1_N_93A"
        sql += ",tb1.N_94A as tb1_N_94A"
        sql += ",tb1.N_45A as tb1_N_45A"
        sql += ",tb1.N_46A as tb1_N_46A"
        sql += ",tb1.N_47A as tb1_N_47A"
        sql += ",tb1.N_48A as tb1_N_48A"

        ' 和暦変換
        sql += ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        ' 和暦変換(1年進める)
        sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"
        sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"

        sql += ", hm1.TNM as hm1_TNM"
        sql += ", hm1.HNM as hm1_HNM"
        sql += ", tm1.TNM as tm1_TNM"
        ' Same oldhcd-over-hcd rule as in 別N印刷11, e.g. oldhcd 0 with hcd 7 gives '007'.
        sql += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        sql += ", gm1.GENGO as gm1_GENGO"
        sql += ", gm1.SDATE as gm1_SDATE"
        sql += ", gm2.GENGO as gm2_GENGO"
        sql += ", gm2.SDATE as gm2_SDATE"
        sql += ", gm3.GENGO as gm3_GENGO"
        sql += ", gm3.SDATE as gm3_SDATE"
        sql += ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"

        '*******************************************************************
        '  遅れ率計算用基準年月の設定
        '*******************************************************************
        Dim k2 As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, _
                       DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' Same k2 rule as in 別N印刷11: three months back for insurers 1–299, 0 or 999, and two
        ' months back otherwise.
        sql += ",'" & k2 & "' as stuki"

        sql += " from 別表N as tb1"
        sql += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        sql += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        sql += " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        sql += " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        ' As above, the GENGO ranges are matched against yyyyMMdd text, and k2 must exist before
        ' this join is appended.
        sql += " left join GENGO as gm3 on gm3.SDATE <= '" & k2.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & k2.ToString("yyyyMMdd") & "'"

        sql += "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "  "
        sql += " and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "  "
        ' Limits HCD to 1 through 887, on top of the equality test on gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.
        sql += " and   tb1.HCD between 001 and 887  "
        sql += " and   tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'  "
        sql += " and   tb1.区分 =  " & gikbn1.ToString

        sql += " ORDER BY tb1.hcd "

        sql += ";"

        Try
            If PrintExec("別N印刷12", sql) Then success = True
        Catch ex As Exception
            ' Rethrows with 別N印刷12 prepended to the message and the original exception kept as
            ' InnerException.
            Throw New Exception("別N印刷12" & ex.Message, ex)
        End Try

        Return success
    End Function


End Class
End Namespace
