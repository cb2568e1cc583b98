Imports System.Data.SqlClient
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html

Namespace KLTAN13
Partial Public Class ClsPrint
    Inherits System.Web.UI.Page


    '別表V印刷

#Region "別表Ｖ年単位項目印刷"

    '別表Ｖ年単位項目集計印刷
    Public Function 別V印刷年21_Print() As Boolean

        ' retBln starts False and becomes True only inside the Try, so every path that does not
        ' reach that assignment returns False.
        Dim retBln As Boolean = False
        ' The query is built by concatenation in this order: the select list, then constant
        ' columns computed in VB, then the joins, the filters and the ordering. The finished
        ' string is then passed to PrintExec with the report name.
        Dim sql As String = ""

        ' Every tb1 column gets a tb1_ prefix, and the joined tables use hm1_, tm1_ and gm
        ' prefixes. Columns that share a name across tables, such as TCD and TNM, therefore come
        ' back under distinct names. The result set carries these alias names, not the raw column
        ' names.
        sql = "select "
        sql += " tb1.TUKI as tb1_TUKI"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.V_901 as tb1_V_901"
        sql += ",tb1.V_902 as tb1_V_902"
        sql += ",tb1.V_903 as tb1_V_903"
        sql += ",tb1.V_1 as tb1_V_1"
        sql += ",tb1.V_3 as tb1_V_3"
        sql += ",tb1.V_4 as tb1_V_4"
        sql += ",tb1.V_5 as tb1_V_5"
        sql += ",tb1.V_111 as tb1_V_111"
        sql += ",tb1.V_6 as tb1_V_6"
        sql += ",tb1.V_12 as tb1_V_12"
        sql += ",tb1.V_14 as tb1_V_14"
        sql += ",tb1.V_15 as tb1_V_15"
        sql += ",tb1.V_16 as tb1_V_16"
        sql += ",tb1.V_113 as tb1_V_113"
        sql += ",tb1.V_17 as tb1_V_17"
        sql += ",tb1.V_23 as tb1_V_23"
        sql += ",tb1.V_25 as tb1_V_25"
        sql += ",tb1.V_26 as tb1_V_26"
        sql += ",tb1.V_27 as tb1_V_27"
        sql += ",tb1.V_115 as tb1_V_115"
        sql += ",tb1.V_28 as tb1_V_28"
        sql += ",tb1.V_34 as tb1_V_34"
        sql += ",tb1.V_36 as tb1_V_36"
        sql += ",tb1.V_37 as tb1_V_37"
        sql += ",tb1.V_38 as tb1_V_38"
        sql += ",tb1.V_117 as tb1_V_117"
        sql += ",tb1.V_39 as tb1_V_39"
        sql += ",tb1.V_45 as tb1_V_45"
        sql += ",tb1.V_47 as tb1_V_47"
        sql += ",tb1.V_48 as tb1_V_48"
        sql += ",tb1.V_49 as tb1_V_49"
        sql += ",tb1.V_119 as tb1_V_119"
        sql += ",tb1.V_50 as tb1_V_50"
        sql += ",tb1.V_56 as tb1_V_56"
        sql += ",tb1.V_58 as tb1_V_58"
        sql += ",tb1.V_59 as tb1_V_59"
        sql += ",tb1.V_60 as tb1_V_60"
        sql += ",tb1.V_121 as tb1_V_121"
        sql += ",tb1.V_61 as tb1_V_61"
        sql += ",tb1.V_67 as tb1_V_67"
        sql += ",tb1.V_69 as tb1_V_69"
        sql += ",tb1.V_70 as tb1_V_70"
        sql += ",tb1.V_71 as tb1_V_71"
        sql += ",tb1.V_123 as tb1_V_123"
        sql += ",tb1.V_72 as tb1_V_72"
        sql += ",tb1.V_51A as tb1_V_51A"
        sql += ",tb1.V_52A as tb1_V_52A"
        sql += ",tb1.V_53A as tb1_V_53A"
        sql += ",tb1.V_54A as tb1_V_54A"
        sql += ",tb1.V_55A as tb1_V_55A"
        sql += ",tb1.V_89 as tb1_V_89"
        sql += ",tb1.V_91 as tb1_V_91"
        sql += ",tb1.V_92 as tb1_V_92"
        sql += ",tb1.V_93 as tb1_V_93"
        sql += ",tb1.V_127 as tb1_V_127"
        sql += ",tb1.V_94 as tb1_V_94"
        sql += ",tb1.V_300 as tb1_V_300"
        sql += ",tb1.V_301 as tb1_V_301"
        sql += ",tb1.V_302 as tb1_V_302"
        sql += ",tb1.V_303 as tb1_V_303"
        sql += ",tb1.V_304 as tb1_V_304"
        sql += ",tb1.V_305 as tb1_V_305"
        sql += ",tb1.区分 as tb1_区分"
        sql += ",tb1.V_91A as tb1_V_91A"
        sql += ",tb1.V_92A as tb1_V_92A"
        sql += ",tb1.V_93A as tb1_V_93A"
        sql += ",tb1.V_94A as tb1_V_94A"
        sql += ",tb1.V_95A as tb1_V_95A"
        sql += ",tb1.V_96A as tb1_V_96A"
        sql += ",tb1.V_97A as tb1_V_97A"
        sql += ",tb1.V_98A as tb1_V_98A"
        sql += ",tb1.V_56A as tb1_V_56A"
        sql += ",tb1.V_57A as tb1_V_57A"
        sql += ",tb1.V_58A as tb1_V_58A"
        sql += ",tb1.V_59A as tb1_V_59A"
        sql += ",tb1.V_60A as tb1_V_60A"
        sql += ",tb1.NENDO as tb1_NENDO"
        sql += ",tb1.V_61A as tb1_V_61A"
        sql += ",tb1.V_62A as tb1_V_62A"
        sql += ",tb1.V_63A as tb1_V_63A"
        sql += ",tb1.V_64A as tb1_V_64A"
        sql += ",tb1.V_118A as tb1_V_118A"
        sql += ",tb1.V_65A as tb1_V_65A"


        '年号取得
        sql += ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        ' The offsets are +1 to +5 and −1 to −5 years. With gﾈﾝﾄﾞ 2020-04-01, Wareki1 comes from
        ' 2021-04-01 and Wareki05 from 2015-04-01.
        sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        ' Each era text is computed once in VB and put into the query as a quoted literal, so
        ' every returned row carries the same values for Wareki through Wareki05.
        sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"

        sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        sql += ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"


        ' The hm1 and tm1 columns come from left joins. They are NULL when 保険者マスタ or 都道府県ﾏｽﾀ has
        ' no matching row, and the tb1 row is still returned.
        sql += ", hm1.TNM as hm1_TNM"
        sql += ", hm1.HNM as hm1_HNM"
        sql += ", tm1.TNM as tm1_TNM"
        ' The old insurer number is shown when it is positive; otherwise the current one is shown.
        ' It is zero-padded to three digits, so 7 becomes "007". It is NULL when no insurer row
        ' joins.
        sql += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        ' gm1, gm2 and gm3 give the era, and that era's start date, whose range contains gﾈﾝﾄﾞ,
        ' gﾈﾝｹﾞﾂ and shms20_xdate respectively.
        sql += ", gm1.GENGO as gm1_GENGO"
        sql += ", gm1.SDATE as gm1_SDATE"
        sql += ", gm2.GENGO as gm2_GENGO"
        sql += ", gm2.SDATE as gm2_SDATE"
        sql += ", gm3.GENGO as gm3_GENGO"
        sql += ", gm3.SDATE as gm3_SDATE"

        ' 区分名 is another constant column. cm.区分名表示2 is called once with gikbn1 and gﾈﾝｹﾞﾂ, and its
        ' text is repeated on every row.
        sql += ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"

        ' shms20_xdate feeds both the stuki column and the gm3 join, so gm3 always describes the
        ' same month that stuki reports. IIf returns Object, which is converted to Date on
        ' assignment, and both DateAdd branches are evaluated whatever the condition.
        Dim shms20_xdate As Date
        ' Insurer numbers 1–299, 0 and 999 take the month three months before gﾈﾝｹﾞﾂ; all others
        ' take two months before. And binds tighter than Or, so the range test is evaluated as one
        ' term. For example, with gﾈﾝｹﾞﾂ 2020-06-01, insurer 150 gives 2020-03-01 and insurer 300
        ' gives 2020-04-01.
        shms20_xdate = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 _
            Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 _
            Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999 _
            , DateAdd("m", -3, gﾈﾝｹﾞﾂ) _
            , DateAdd("m", -2, gﾈﾝｹﾞﾂ))

        ' stuki is written in the date's default string form, not yyyyMMdd, so its text follows
        ' the server culture.
        sql += ",'" & shms20_xdate & "' as stuki"


        ' 別表V年 is the driving table and every join is a left join, so only the WHERE clause
        ' removes rows. Rows are repeated only when a join matches more than one row.
        sql &= " from 別表V年 as tb1"
        ' Insurer names are matched on prefecture and insurer number together.
        sql &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        ' The prefecture master is matched on TCD alone, so two master rows with the same TCD
        ' would return each tb1 row twice.
        sql &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        ' The dates are compared as eight-digit text, which sorts in the same order as the dates
        ' themselves. For gﾈﾝﾄﾞ 2020-04-01 the bound is '20200401', and an era with SDATE
        ' '20190501' passes because '20190501' <= '20200401'. The comparison depends on SDATE and
        ' EDATE holding the same yyyyMMdd form.
        sql &= " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        ' gm2 uses the same text comparison with gﾈﾝｹﾞﾂ in place of gﾈﾝﾄﾞ.
        sql &= " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        ' Each GENGO join matches on the given date alone and not on any tb1 column. No matching
        ' era leaves that join's columns NULL. Overlapping era ranges would repeat every row.
        sql &= " left join GENGO as gm3 on gm3.SDATE <= '" & shms20_xdate.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & shms20_xdate.ToString("yyyyMMdd") & "'"


        ' The prefecture and insurer numbers go into the query as bare numeric literals through
        ' ToString, so the query selects one prefecture and one insurer.
        sql += "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString
        sql += "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString
        ' Together with the equality above, any insurer number outside 1–887 returns no rows,
        ' including 0 and 999.
        sql += "   and   tb1.HCD between 001 and 887"
        ' NENDO is compared with gﾈﾝﾄﾞ's default string conversion, unlike the yyyyMMdd form used
        ' in the joins.
        sql += "   and   tb1.NENDO =  '" & gﾈﾝﾄﾞ & "'"
        ' gikbn1 chooses which 区分 rows are printed, and the same value also produces 区分名 in the
        ' select list.
        sql += "   and   tb1.区分 =  " & gikbn1.ToString
        ' The WHERE clause fixes HCD to one value, so this ordering does not decide the order
        ' among the returned rows.
        sql &= " ORDER BY tb1.hcd "
        sql &= ";"


        ' Only the PrintExec call is inside the Try. An exception from the cm calls or the date
        ' arithmetic above propagates without the report-name prefix.
        Try


            ' The result is True only when PrintExec reports success. Otherwise the result stays
            ' False.
            If PrintExec("別V印刷年21", sql) = True Then

                retBln = True

            End If

        Catch ex As Exception
            ' The report name is prefixed to the message with no separator, and the original
            ' exception is kept as the inner exception.
            Throw New Exception("別V印刷年21" & ex.Message, ex)

        Finally
        End Try


        ' False here means PrintExec returned something other than True. A failure that throws
        ' never reaches this line.
        Return retBln

    End Function


    '別表V年印刷
    Public Function 別V印刷年22_Print() As Boolean

        ' This method builds the same query as 別V印刷年21 except for the select list and the report
        ' name. The two stay aligned only if changes to the constant columns, joins or filters are
        ' made in both.
        Dim retBln As Boolean = False
        Dim sql As String = ""

        sql = "select "
        ' This list matches the one in 別V印刷年21 except that V_111, V_113, V_115, V_117, V_119,
        ' V_121, V_123, V_127, V_304, V_95A, V_97A, V_98A and V_118A are left out.
        sql += " tb1.TUKI as tb1_TUKI"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.V_901 as tb1_V_901"
        sql += ",tb1.V_902 as tb1_V_902"
        sql += ",tb1.V_903 as tb1_V_903"
        sql += ",tb1.V_1 as tb1_V_1"
        sql += ",tb1.V_3 as tb1_V_3"
        sql += ",tb1.V_4 as tb1_V_4"
        sql += ",tb1.V_5 as tb1_V_5"
        sql += ",tb1.V_6 as tb1_V_6"
        sql += ",tb1.V_12 as tb1_V_12"
        sql += ",tb1.V_14 as tb1_V_14"
        sql += ",tb1.V_15 as tb1_V_15"
        sql += ",tb1.V_16 as tb1_V_16"
        sql += ",tb1.V_17 as tb1_V_17"
        sql += ",tb1.V_23 as tb1_V_23"
        sql += ",tb1.V_25 as tb1_V_25"
        sql += ",tb1.V_26 as tb1_V_26"
        sql += ",tb1.V_27 as tb1_V_27"
        sql += ",tb1.V_28 as tb1_V_28"
        sql += ",tb1.V_34 as tb1_V_34"
        sql += ",tb1.V_36 as tb1_V_36"
        sql += ",tb1.V_37 as tb1_V_37"
        sql += ",tb1.V_38 as tb1_V_38"
        sql += ",tb1.V_39 as tb1_V_39"
        sql += ",tb1.V_45 as tb1_V_45"
        sql += ",tb1.V_47 as tb1_V_47"
        sql += ",tb1.V_48 as tb1_V_48"
        sql += ",tb1.V_49 as tb1_V_49"
        sql += ",tb1.V_50 as tb1_V_50"
        sql += ",tb1.V_56 as tb1_V_56"
        sql += ",tb1.V_58 as tb1_V_58"
        sql += ",tb1.V_59 as tb1_V_59"
        sql += ",tb1.V_60 as tb1_V_60"
        sql += ",tb1.V_61 as tb1_V_61"
        sql += ",tb1.V_67 as tb1_V_67"
        sql += ",tb1.V_69 as tb1_V_69"
        sql += ",tb1.V_70 as tb1_V_70"
        sql += ",tb1.V_71 as tb1_V_71"
        sql += ",tb1.V_72 as tb1_V_72"
        sql += ",tb1.V_51A as tb1_V_51A"
        sql += ",tb1.V_52A as tb1_V_52A"
        sql += ",tb1.V_53A as tb1_V_53A"
        sql += ",tb1.V_54A as tb1_V_54A"
        sql += ",tb1.V_55A as tb1_V_55A"
        sql += ",tb1.V_89 as tb1_V_89"
        sql += ",tb1.V_91 as tb1_V_91"
        sql += ",tb1.V_92 as tb1_V_92"
        sql += ",tb1.V_93 as tb1_V_93"
        sql += ",tb1.V_94 as tb1_V_94"
        sql += ",tb1.V_300 as tb1_V_300"
        sql += ",tb1.V_301 as tb1_V_301"
        sql += ",tb1.V_302 as tb1_V_302"
        sql += ",tb1.V_303 as tb1_V_303"
        sql += ",tb1.V_305 as tb1_V_305"
        sql += ",tb1.区分 as tb1_区分"
        sql += ",tb1.V_91A as tb1_V_91A"
        sql += ",tb1.V_92A as tb1_V_92A"
        sql += ",tb1.V_93A as tb1_V_93A"
        sql += ",tb1.V_94A as tb1_V_94A"
        sql += ",tb1.V_96A as tb1_V_96A"
        sql += ",tb1.V_56A as tb1_V_56A"
        sql += ",tb1.V_57A as tb1_V_57A"
        sql += ",tb1.V_58A as tb1_V_58A"
        sql += ",tb1.V_59A as tb1_V_59A"
        sql += ",tb1.V_60A as tb1_V_60A"
        sql += ",tb1.NENDO as tb1_NENDO"
        sql += ",tb1.V_61A as tb1_V_61A"
        sql += ",tb1.V_62A as tb1_V_62A"
        sql += ",tb1.V_63A as tb1_V_63A"
        sql += ",tb1.V_64A as tb1_V_64A"
        sql += ",tb1.V_65A as tb1_V_65A"

        '年号取得
        sql += ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        ' The era offsets match 別V印刷年21: +1 to +5 years here and −1 to −5 years below.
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

        ' As in 別V印刷年21, the hm1 and tm1 columns are NULL when no master row joins.
        sql += ", hm1.TNM as hm1_TNM"
        sql += ", hm1.HNM as hm1_HNM"
        sql += ", tm1.TNM as tm1_TNM"
        ' hm1_hcd uses a positive oldhcd in preference to hcd and pads it to three digits. It is
        ' NULL when no insurer row joins.
        sql += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        sql += ", gm1.GENGO as gm1_GENGO"
        sql += ", gm1.SDATE as gm1_SDATE"
        sql += ", gm2.GENGO as gm2_GENGO"
        sql += ", gm2.SDATE as gm2_SDATE"
        sql += ", gm3.GENGO as gm3_GENGO"
        sql += ", gm3.SDATE as gm3_SDATE"

        ' cm.区分名表示2 supplies the 区分名 text once, and it is repeated on every row.
        sql += ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"

        Dim shms20_xdate As Date
        ' The month rule matches 別V印刷年21. DateAdd crosses year boundaries and clamps the day. With
        ' gﾈﾝｹﾞﾂ 2020-02-01, insurer 0 gives 2019-11-01; with gﾈﾝｹﾞﾂ 2020-05-31, insurer 150 gives
        ' 2020-02-29.
        shms20_xdate = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 _
            Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 _
            Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999 _
            , DateAdd("m", -3, gﾈﾝｹﾞﾂ) _
            , DateAdd("m", -2, gﾈﾝｹﾞﾂ))

        ' stuki uses the date's default string form, while the gm3 join below uses the yyyyMMdd
        ' form of the same value.
        sql += ",'" & shms20_xdate & "' as stuki"


        ' The same left-joined tables as in 別V印刷年21 follow.
        sql &= " from 別表V年 as tb1"
        sql &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        sql &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        ' The era joins compare eight-digit yyyyMMdd text against SDATE and EDATE and do not refer
        ' to any tb1 column.
        sql &= " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        sql &= " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        sql &= " left join GENGO as gm3 on gm3.SDATE <= '" & shms20_xdate.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & shms20_xdate.ToString("yyyyMMdd") & "'"


        ' The filters match 別V印刷年21, including the 001–887 range on HCD and the default string
        ' form of gﾈﾝﾄﾞ for NENDO.
        sql += "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString
        sql += "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString
        sql += "   and   tb1.HCD between 001 and 887"
        sql += "   and   tb1.NENDO =  '" & gﾈﾝﾄﾞ & "'"
        sql += "   and   tb1.区分 =  " & gikbn1.ToString
        sql &= " ORDER BY tb1.hcd "
        sql &= ";"

        ' As in 別V印刷年21, only PrintExec is guarded, so errors raised while building the query are
        ' not prefixed with the report name.
        Try


            ' The result is True only when PrintExec reports success. Otherwise the result stays
            ' False.
            If PrintExec("別V印刷年22", sql) = True Then

                retBln = True

            End If

        Catch ex As Exception
            ' The report name is prefixed to the message with no separator, and the original
            ' exception is kept as the inner exception.
            Throw New Exception("別V印刷年22" & ex.Message, ex)

        Finally
        End Try


        ' The method returns True only after PrintExec has reported success.
        Return retBln

    End Function


#End Region

End Class
End Namespace
