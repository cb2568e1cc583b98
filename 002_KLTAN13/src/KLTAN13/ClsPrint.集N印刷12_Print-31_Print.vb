' Builds and runs the SQL for four printed reports over the 別表集N table, one report per function:
' 集N印刷12, 21, 22 and 31. Each function selects a fixed set of tb1 columns and adds literal columns
' for era-formatted labels. It joins insurer, prefecture and era (GENGO) master rows, then filters
' on the prefecture, insurer and category fields held on the instance. The query text and a report
' name go to PrintExec, whose Boolean result becomes the function's result. The instance fields
' (gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, g年月1, g年月2, g種別, gikbn1, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) and cm must be set before
' any of these functions is called.
Namespace KLTAN13
Partial Public Class ClsPrint
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Returns True only when PrintExec reports success for report 集N印刷12. It returns False when
    ''' PrintExec returns anything else, and it never returns normally after an exception.
    ''' </summary>
    Public Function 集N印刷12_Print() As Boolean
        集N印刷12_Print = False

        Dim sqlstr As String = ""


        sqlstr = "select "

        ' Every column is aliased with its table prefix, so that same-named columns from different
        ' tables stay distinct in the result set. For example, hm1.TNM becomes hm1_TNM and tm1.TNM
        ' becomes tm1_TNM.
        sqlstr &= " tb1.TUKI as tb1_TUKI"
        sqlstr &= ",tb1.N_2 as tb1_N_2"
        sqlstr &= ",tb1.N_3 as tb1_N_3"
        sqlstr &= ",tb1.N_4 as tb1_N_4"
        sqlstr &= ",tb1.N_5 as tb1_N_5"
        sqlstr &= ",tb1.N_12 as tb1_N_12"
        sqlstr &= ",tb1.N_13 as tb1_N_13"
        sqlstr &= ",tb1.N_14 as tb1_N_14"
        sqlstr &= ",tb1.N_15 as tb1_N_15"
        sqlstr &= ",tb1.N_22 as tb1_N_22"
        sqlstr &= ",tb1.N_23 as tb1_N_23"
        sqlstr &= ",tb1.N_24 as tb1_N_24"
        sqlstr &= ",tb1.N_25 as tb1_N_25"
        sqlstr &= ",tb1.N_32 as tb1_N_32"
        sqlstr &= ",tb1.N_33 as tb1_N_33"
        sqlstr &= ",tb1.N_34 as tb1_N_34"
        sqlstr &= ",tb1.N_35 as tb1_N_35"
        sqlstr &= ",tb1.N_42 as tb1_N_42"
        sqlstr &= ",tb1.N_43 as tb1_N_43"
        sqlstr &= ",tb1.N_44 as tb1_N_44"
        sqlstr &= ",tb1.N_45 as tb1_N_45"
        sqlstr &= ",tb1.N_52 as tb1_N_52"
        sqlstr &= ",tb1.N_53 as tb1_N_53"
        sqlstr &= ",tb1.N_54 as tb1_N_54"
        sqlstr &= ",tb1.N_55 as tb1_N_55"
        sqlstr &= ",tb1.N_62 as tb1_N_62"
        sqlstr &= ",tb1.N_63 as tb1_N_63"
        sqlstr &= ",tb1.N_64 as tb1_N_64"
        sqlstr &= ",tb1.N_65 as tb1_N_65"
        sqlstr &= ",tb1.N_41A as tb1_N_41A"
        sqlstr &= ",tb1.N_42A as tb1_N_42A"
        sqlstr &= ",tb1.N_43A as tb1_N_43A"
        sqlstr &= ",tb1.N_44A as tb1_N_44A"
        sqlstr &= ",tb1.N_82 as tb1_N_82"
        sqlstr &= ",tb1.N_83 as tb1_N_83"
        sqlstr &= ",tb1.N_84 as tb1_N_84"
        sqlstr &= ",tb1.N_85 as tb1_N_85"
        sqlstr &= ",tb1.TCD as tb1_TCD"
        sqlstr &= ",tb1.HCD as tb1_HCD"
        sqlstr &= ",tb1.区分 as tb1_区分"
        sqlstr &= ",tb1.N_102 as tb1_N_102"
        sqlstr &= ",tb1.N_103 as tb1_N_103"
        sqlstr &= ",tb1.N_104 as tb1_N_104"
        sqlstr &= ",tb1.N_105 as tb1_N_105"
        sqlstr &= ",tb1.N_111 as tb1_N_111"
        sqlstr &= ",tb1.N_112 as tb1_N_112"
        sqlstr &= ",tb1.N_113 as tb1_N_113"
        sqlstr &= ",tb1.N_114 as tb1_N_114"
        sqlstr &= ",tb1.N_115 as tb1_N_115"
        sqlstr &= ",tb1.N_91A as tb1_N_91A"
        sqlstr &= ",tb1.N_92A as tb1_N_92A"
        sqlstr &= ",tb1.N_93A as tb1_N_93A"
        sqlstr &= ",tb1.N_94A as tb1_N_94A"
        sqlstr &= ",tb1.N_45A as tb1_N_45A"
        sqlstr &= ",tb1.N_46A as tb1_N_46A"
        sqlstr &= ",tb1.N_47A as tb1_N_47A"
        sqlstr &= ",tb1.N_48A as tb1_N_48A"
        ' The era year of gﾈﾝﾄﾞ is embedded as a quoted literal, so it repeats on every row; the
        ' spaces that GetWareki returns are stripped first.
        sqlstr &= ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        ' Single quotes in g種別 are doubled so that the value stays inside its SQL string literal;
        ' for example, a'b is sent as 'a''b'.
        sqlstr &= ",'" & Replace(g種別, "'", "''") & "' as 種別"
        ' The label is the era year from GetWarekiR, then 年, then the month without a leading
        ' zero. A g年月1 in month 4 ends in 年4月, and one in month 11 ends in 年11月.
        sqlstr &= ",'" & cm.GetWarekiR(g年月1).Replace(" ", "") & _
                "年" & g年月1.ToString("M月") & "' as 年月1"
        sqlstr &= ",'" & cm.GetWarekiR(g年月2).Replace(" ", "") & _
                "年" & g年月2.ToString("M月") & "' as 年月2"
        sqlstr &= ", hm1.TNM as hm1_TNM"
        sqlstr &= ", hm1.HNM as hm1_HNM"
        sqlstr &= ", tm1.TNM as tm1_TNM"
        ' The insurer code shows oldhcd when it is greater than zero and hcd otherwise,
        ' zero-padded to three digits by 'FM000', so 7 prints as 007. When no hm1 row matches,
        ' both are null and the result is null.
        sqlstr &= ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        ' gm1, gm2 and gm3 are the era rows covering gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ and st respectively. Their
        ' GENGO and SDATE columns come out null when no era range contains that date.
        sqlstr &= ", gm1.GENGO as gm1_GENGO"
        sqlstr &= ", gm1.SDATE as gm1_SDATE"
        sqlstr &= ", gm2.GENGO as gm2_GENGO"
        sqlstr &= ", gm2.SDATE as gm2_SDATE"
        sqlstr &= ", gm3.GENGO as gm3_GENGO"
        sqlstr &= ", gm3.SDATE as gm3_SDATE"
        ' The category name is computed in .NET from gikbn1 and gﾈﾝｹﾞﾂ and inserted as a literal,
        ' unlike 種別, which has its quotes doubled.
        sqlstr &= ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"
        ' st is three months before gﾈﾝｹﾞﾂ when the insurer number is 0, 999 or between 1 and 299,
        ' and two months before otherwise. With gﾈﾝｹﾞﾂ in month 6, insurer 150 gives month 3 and
        ' insurer 300 gives month 4. DateAdd clamps the day to the target month's end. IIf
        ' computes both DateAdd calls before choosing one.
        Dim st As Date = IIf((gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299) Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' st is concatenated with Date's default string conversion, which follows the current
        ' culture, rather than with the yyyyMMdd format used in the GENGO joins below.
        sqlstr &= ",'" & st & "' as stuki"

        sqlstr &= " from 別表集N as tb1"

        ' Both joins are left joins, so a tb1 row with no matching insurer or prefecture master
        ' row is still printed, with null names.
        sqlstr &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        sqlstr &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' The GENGO joins do not reference tb1; each one attaches every era row whose SDATE..EDATE
        ' range contains the given date. The comparisons are on yyyyMMdd strings, whose text order
        ' matches date order. Exactly one matching era keeps the row count unchanged, while
        ' overlapping ranges would repeat each tb1 row.
        sqlstr &= " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & _
                "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        sqlstr &= " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & _
                "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        sqlstr &= " left join GENGO as gm3 on gm3.SDATE <= '" & st.ToString("yyyyMMdd") & _
                "' AND gm3.EDATE >= '" & st.ToString("yyyyMMdd") & "'"


        ' The filter values are the numeric ToString of the instance fields, written without
        ' quotes. Only rows for the current prefecture, insurer and category (区分) are selected.
        sqlstr &= "  where" & " tb1.TCD = " & " " & Me.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "  " & " and" & _
        "   tb1.HCD = " & " " & Me.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "  " & " and" & _
        "   tb1.区分 = " & " " & Me.gikbn1.ToString

        sqlstr &= " ORDER BY tb1.hcd "
        sqlstr &= ";"

        ' PrintExec receives the report name and the finished query; a True result is the only
        ' path that sets the return value to True.
        Try
            If PrintExec("集N印刷12", sqlstr) = True Then
                集N印刷12_Print = True
            End If
        Catch ex As System.Exception
            ' Any failure is rethrown with the report name prepended directly to the message, with
            ' no separator, and the original exception is kept as the inner exception.
            Throw New System.Exception("集N印刷12" & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Uses the same query as 集N印刷12 plus extra tb1 columns. It returns True only when PrintExec
    ''' succeeds for report 集N印刷21.
    ''' </summary>
    Public Function 集N印刷21_Print() As Boolean
        集N印刷21_Print = False

        Dim sqlstr As String = ""


        sqlstr = "select "

        sqlstr &= " tb1.TUKI as tb1_TUKI"
        sqlstr &= ",tb1.N_2 as tb1_N_2"
        sqlstr &= ",tb1.N_3 as tb1_N_3"
        sqlstr &= ",tb1.N_4 as tb1_N_4"
        sqlstr &= ",tb1.N_5 as tb1_N_5"
        sqlstr &= ",tb1.N_12 as tb1_N_12"
        sqlstr &= ",tb1.N_13 as tb1_N_13"
        sqlstr &= ",tb1.N_14 as tb1_N_14"
        sqlstr &= ",tb1.N_15 as tb1_N_15"
        sqlstr &= ",tb1.N_22 as tb1_N_22"
        sqlstr &= ",tb1.N_23 as tb1_N_23"
        sqlstr &= ",tb1.N_24 as tb1_N_24"
        sqlstr &= ",tb1.N_25 as tb1_N_25"
        sqlstr &= ",tb1.N_32 as tb1_N_32"
        sqlstr &= ",tb1.N_33 as tb1_N_33"
        sqlstr &= ",tb1.N_34 as tb1_N_34"
        sqlstr &= ",tb1.N_35 as tb1_N_35"
        sqlstr &= ",tb1.N_42 as tb1_N_42"
        sqlstr &= ",tb1.N_43 as tb1_N_43"
        sqlstr &= ",tb1.N_44 as tb1_N_44"
        sqlstr &= ",tb1.N_45 as tb1_N_45"
        sqlstr &= ",tb1.N_52 as tb1_N_52"
        sqlstr &= ",tb1.N_53 as tb1_N_53"
        sqlstr &= ",tb1.N_54 as tb1_N_54"
        sqlstr &= ",tb1.N_55 as tb1_N_55"
        sqlstr &= ",tb1.N_62 as tb1_N_62"
        sqlstr &= ",tb1.N_63 as tb1_N_63"
        sqlstr &= ",tb1.N_64 as tb1_N_64"
        sqlstr &= ",tb1.N_65 as tb1_N_65"
        sqlstr &= ",tb1.N_41A as tb1_N_41A"
        sqlstr &= ",tb1.N_42A as tb1_N_42A"
        sqlstr &= ",tb1.N_43A as tb1_N_43A"
        sqlstr &= ",tb1.N_44A as tb1_N_44A"
        sqlstr &= ",tb1.N_82 as tb1_N_82"
        sqlstr &= ",tb1.N_83 as tb1_N_83"
        sqlstr &= ",tb1.N_84 as tb1_N_84"
        sqlstr &= ",tb1.N_85 as tb1_N_85"
        sqlstr &= ",tb1.TCD as tb1_TCD"
        sqlstr &= ",tb1.HCD as tb1_HCD"
        sqlstr &= ",tb1.区分 as tb1_区分"
        sqlstr &= ",tb1.N_102 as tb1_N_102"
        sqlstr &= ",tb1.N_103 as tb1_N_103"
        sqlstr &= ",tb1.N_104 as tb1_N_104"
        sqlstr &= ",tb1.N_105 as tb1_N_105"
        sqlstr &= ",tb1.N_111 as tb1_N_111"
        sqlstr &= ",tb1.N_112 as tb1_N_112"
        sqlstr &= ",tb1.N_113 as tb1_N_113"
        sqlstr &= ",tb1.N_114 as tb1_N_114"
        sqlstr &= ",tb1.N_115 as tb1_N_115"
        sqlstr &= ",tb1.N_91A as tb1_N_91A"
        sqlstr &= ",tb1.N_92A as tb1_N_92A"
        sqlstr &= ",tb1.N_93A as tb1_N_93A"
        sqlstr &= ",tb1.N_94A as tb1_N_94A"
        sqlstr &= ",tb1.N_45A as tb1_N_45A"
        sqlstr &= ",tb1.N_46A as tb1_N_46A"
        sqlstr &= ",tb1.N_47A as tb1_N_47A"
        sqlstr &= ",tb1.N_48A as tb1_N_48A"

        ' Adds N_101A through N_107A and N_61A through N_64A to the 集N印刷12 column set; the rest of
        ' the query, including the joins and filter, is unchanged.
        sqlstr &= ",tb1.N_101A as tb1_N_101A"
        sqlstr &= ",tb1.N_102A as tb1_N_102A"
        sqlstr &= ",tb1.N_103A as tb1_N_103A"
        sqlstr &= ",tb1.N_104A as tb1_N_104A"
        sqlstr &= ",tb1.N_105A as tb1_N_105A"
        sqlstr &= ",tb1.N_106A as tb1_N_106A"
        sqlstr &= ",tb1.N_107A as tb1_N_107A"
        sqlstr &= ",tb1.N_61A as tb1_N_61A"
        sqlstr &= ",tb1.N_62A as tb1_N_62A"
        sqlstr &= ",tb1.N_63A as tb1_N_63A"
        sqlstr &= ",tb1.N_64A as tb1_N_64A"

        sqlstr &= ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        sqlstr &= ",'" & Replace(g種別, "'", "''") & "' as 種別"
        sqlstr &= ",'" & cm.GetWarekiR(g年月1).Replace(" ", "") & _
                "年" & g年月1.ToString("M月") & "' as 年月1"
        sqlstr &= ",'" & cm.GetWarekiR(g年月2).Replace(" ", "") & _
                "年" & g年月2.ToString("M月") & "' as 年月2"
        sqlstr &= ", hm1.TNM as hm1_TNM"
        sqlstr &= ", hm1.HNM as hm1_HNM"
        sqlstr &= ", tm1.TNM as tm1_TNM"
        sqlstr &= ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        sqlstr &= ", gm1.GENGO as gm1_GENGO"
        sqlstr &= ", gm1.SDATE as gm1_SDATE"
        sqlstr &= ", gm2.GENGO as gm2_GENGO"
        sqlstr &= ", gm2.SDATE as gm2_SDATE"
        sqlstr &= ", gm3.GENGO as gm3_GENGO"
        sqlstr &= ", gm3.SDATE as gm3_SDATE"
        sqlstr &= ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"
        ' st follows the same insurer-number rule as in 集N印刷12, so all four reports resolve gm3
        ' against the same date.
        Dim st As Date = IIf((gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299) Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        sqlstr &= ",'" & st & "' as stuki"

        sqlstr &= " from 別表集N as tb1"

        sqlstr &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        sqlstr &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        sqlstr &= " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & _
                "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        sqlstr &= " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & _
                "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        sqlstr &= " left join GENGO as gm3 on gm3.SDATE <= '" & st.ToString("yyyyMMdd") & _
                "' AND gm3.EDATE >= '" & st.ToString("yyyyMMdd") & "'"


        sqlstr &= "  where" & " tb1.TCD = " & " " & Me.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "  " & " and" & _
        "   tb1.HCD = " & " " & Me.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "  " & " and" & _
        "   tb1.区分 = " & " " & Me.gikbn1.ToString

        sqlstr &= " ORDER BY tb1.hcd "
        sqlstr &= ";"

        Try
            ' The name passed here must be the report name 集N印刷21, because the same query shape is
            ' shared with the other reports and only this name tells them apart in PrintExec.
            If PrintExec("集N印刷21", sqlstr) = True Then
                集N印刷21_Print = True
            End If
        Catch ex As System.Exception
            Throw New System.Exception("集N印刷21" & ex.Message, ex)
        End Try
    End Function


    ''' <summary>
    ''' Builds the 集N印刷12 column set plus N_61A through N_64A, without the N_101A to N_107A group
    ''' used by 集N印刷21. It returns True only when PrintExec succeeds for report 集N印刷22.
    ''' </summary>
    Public Function 集N印刷22_Print() As Boolean
        集N印刷22_Print = False

        Dim sqlstr As String = ""


        sqlstr = "select "


        sqlstr &= " tb1.TUKI as tb1_TUKI"
        sqlstr &= ",tb1.N_2 as tb1_N_2"
        sqlstr &= ",tb1.N_3 as tb1_N_3"
        sqlstr &= ",tb1.N_4 as tb1_N_4"
        sqlstr &= ",tb1.N_5 as tb1_N_5"
        sqlstr &= ",tb1.N_12 as tb1_N_12"
        sqlstr &= ",tb1.N_13 as tb1_N_13"
        sqlstr &= ",tb1.N_14 as tb1_N_14"
        sqlstr &= ",tb1.N_15 as tb1_N_15"
        sqlstr &= ",tb1.N_22 as tb1_N_22"
        sqlstr &= ",tb1.N_23 as tb1_N_23"
        sqlstr &= ",tb1.N_24 as tb1_N_24"
        sqlstr &= ",tb1.N_25 as tb1_N_25"
        sqlstr &= ",tb1.N_32 as tb1_N_32"
        sqlstr &= ",tb1.N_33 as tb1_N_33"
        sqlstr &= ",tb1.N_34 as tb1_N_34"
        sqlstr &= ",tb1.N_35 as tb1_N_35"
        sqlstr &= ",tb1.N_42 as tb1_N_42"
        sqlstr &= ",tb1.N_43 as tb1_N_43"
        sqlstr &= ",tb1.N_44 as tb1_N_44"
        sqlstr &= ",tb1.N_45 as tb1_N_45"
        sqlstr &= ",tb1.N_52 as tb1_N_52"
        sqlstr &= ",tb1.N_53 as tb1_N_53"
        sqlstr &= ",tb1.N_54 as tb1_N_54"
        sqlstr &= ",tb1.N_55 as tb1_N_55"
        sqlstr &= ",tb1.N_62 as tb1_N_62"
        sqlstr &= ",tb1.N_63 as tb1_N_63"
        sqlstr &= ",tb1.N_64 as tb1_N_64"
        sqlstr &= ",tb1.N_65 as tb1_N_65"
        sqlstr &= ",tb1.N_41A as tb1_N_41A"
        sqlstr &= ",tb1.N_42A as tb1_N_42A"
        sqlstr &= ",tb1.N_43A as tb1_N_43A"
        sqlstr &= ",tb1.N_44A as tb1_N_44A"
        sqlstr &= ",tb1.N_82 as tb1_N_82"
        sqlstr &= ",tb1.N_83 as tb1_N_83"
        sqlstr &= ",tb1.N_84 as tb1_N_84"
        sqlstr &= ",tb1.N_85 as tb1_N_85"
        sqlstr &= ",tb1.TCD as tb1_TCD"
        sqlstr &= ",tb1.HCD as tb1_HCD"
        sqlstr &= ",tb1.区分 as tb1_区分"
        sqlstr &= ",tb1.N_102 as tb1_N_102"
        sqlstr &= ",tb1.N_103 as tb1_N_103"
        sqlstr &= ",tb1.N_104 as tb1_N_104"
        sqlstr &= ",tb1.N_105 as tb1_N_105"
        sqlstr &= ",tb1.N_111 as tb1_N_111"
        sqlstr &= ",tb1.N_112 as tb1_N_112"
        sqlstr &= ",tb1.N_113 as tb1_N_113"
        sqlstr &= ",tb1.N_114 as tb1_N_114"
        sqlstr &= ",tb1.N_115 as tb1_N_115"
        sqlstr &= ",tb1.N_91A as tb1_N_91A"
        sqlstr &= ",tb1.N_92A as tb1_N_92A"
        sqlstr &= ",tb1.N_93A as tb1_N_93A"
        sqlstr &= ",tb1.N_94A as tb1_N_94A"
        sqlstr &= ",tb1.N_45A as tb1_N_45A"
        sqlstr &= ",tb1.N_46A as tb1_N_46A"
        sqlstr &= ",tb1.N_47A as tb1_N_47A"
        sqlstr &= ",tb1.N_48A as tb1_N_48A"
        ' These four columns are the only difference between this report's column list and
        ' 集N印刷12's.
        sqlstr &= ",tb1.N_61A as tb1_N_61A"
        sqlstr &= ",tb1.N_62A as tb1_N_62A"
        sqlstr &= ",tb1.N_63A as tb1_N_63A"
        sqlstr &= ",tb1.N_64A as tb1_N_64A"

        sqlstr &= ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        sqlstr &= ",'" & Replace(g種別, "'", "''") & "' as 種別"
        sqlstr &= ",'" & cm.GetWarekiR(g年月1).Replace(" ", "") & _
                "年" & g年月1.ToString("M月") & "' as 年月1"
        sqlstr &= ",'" & cm.GetWarekiR(g年月2).Replace(" ", "") & _
                "年" & g年月2.ToString("M月") & "' as 年月2"
        sqlstr &= ", hm1.TNM as hm1_TNM"
        sqlstr &= ", hm1.HNM as hm1_HNM"
        sqlstr &= ", tm1.TNM as tm1_TNM"
        sqlstr &= ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        sqlstr &= ", gm1.GENGO as gm1_GENGO"
        sqlstr &= ", gm1.SDATE as gm1_SDATE"
        sqlstr &= ", gm2.GENGO as gm2_GENGO"
        sqlstr &= ", gm2.SDATE as gm2_SDATE"
        sqlstr &= ", gm3.GENGO as gm3_GENGO"
        sqlstr &= ", gm3.SDATE as gm3_SDATE"
        sqlstr &= ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"
        ' This is the same three-or-two-month rule for st; for an insurer number of 999, gﾈﾝｹﾞﾂ in
        ' month 1 gives st in month 10 of the prior year.
        Dim st As Date = IIf((gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299) Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        sqlstr &= ",'" & st & "' as stuki"

        sqlstr &= " from 別表集N as tb1"

        sqlstr &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        sqlstr &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        sqlstr &= " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & _
                "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        sqlstr &= " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & _
                "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        sqlstr &= " left join GENGO as gm3 on gm3.SDATE <= '" & st.ToString("yyyyMMdd") & _
                "' AND gm3.EDATE >= '" & st.ToString("yyyyMMdd") & "'"


        sqlstr &= "  where" & " tb1.TCD = " & " " & Me.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "  " & " and" & _
        "   tb1.HCD = " & " " & Me.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "  " & " and" & _
        "   tb1.区分 = " & " " & Me.gikbn1.ToString

        sqlstr &= " ORDER BY tb1.hcd "
        sqlstr &= ";"

        Try
            ' PrintExec is called with report name 集N印刷22; any exception is rethrown with that
            ' name as a prefix.
            If PrintExec("集N印刷22", sqlstr) = True Then
                集N印刷22_Print = True
            End If
        Catch ex As System.Exception
            Throw New System.Exception("集N印刷22" & ex.Message, ex)
        End Try
    End Function


    ''' <summary>
    ''' Selects the widest column set of the four reports, and in a different order. It returns True
    ''' only when PrintExec succeeds for report 集N印刷31.
    ''' </summary>
    Public Function 集N印刷31_Print() As Boolean
        集N印刷31_Print = False

        Dim sqlstr As String = ""


        sqlstr = "select "

        ' The key columns TUKI, TCD, HCD and 区分 come first here, followed by the N_111 to N_115
        ' and N_101A to N_107A groups. The result-set aliases are unchanged, so only the column
        ' position differs from the other reports.
        sqlstr &= " tb1.TUKI as tb1_TUKI"
        sqlstr &= ",tb1.TCD as tb1_TCD"
        sqlstr &= ",tb1.HCD as tb1_HCD"
        sqlstr &= ",tb1.区分 as tb1_区分"
        sqlstr &= ",tb1.N_111 as tb1_N_111"
        sqlstr &= ",tb1.N_112 as tb1_N_112"
        sqlstr &= ",tb1.N_113 as tb1_N_113"
        sqlstr &= ",tb1.N_114 as tb1_N_114"
        sqlstr &= ",tb1.N_115 as tb1_N_115"

        sqlstr &= ",tb1.N_101A as tb1_N_101A"
        sqlstr &= ",tb1.N_102A as tb1_N_102A"
        sqlstr &= ",tb1.N_103A as tb1_N_103A"
        sqlstr &= ",tb1.N_104A as tb1_N_104A"
        sqlstr &= ",tb1.N_105A as tb1_N_105A"
        sqlstr &= ",tb1.N_106A as tb1_N_106A"
        sqlstr &= ",tb1.N_107A as tb1_N_107A"

        ' Unlike the other three reports, this list selects N_2 through N_4 but not N_5.
        sqlstr &= ",tb1.N_2 as tb1_N_2"
        sqlstr &= ",tb1.N_3 as tb1_N_3"
        sqlstr &= ",tb1.N_4 as tb1_N_4"
        sqlstr &= ",tb1.N_12 as tb1_N_12"
        sqlstr &= ",tb1.N_13 as tb1_N_13"
        sqlstr &= ",tb1.N_14 as tb1_N_14"
        sqlstr &= ",tb1.N_15 as tb1_N_15"
        sqlstr &= ",tb1.N_22 as tb1_N_22"
        sqlstr &= ",tb1.N_23 as tb1_N_23"
        sqlstr &= ",tb1.N_24 as tb1_N_24"
        sqlstr &= ",tb1.N_25 as tb1_N_25"
        sqlstr &= ",tb1.N_32 as tb1_N_32"
        sqlstr &= ",tb1.N_33 as tb1_N_33"
        sqlstr &= ",tb1.N_34 as tb1_N_34"
        sqlstr &= ",tb1.N_35 as tb1_N_35"
        sqlstr &= ",tb1.N_42 as tb1_N_42"
        sqlstr &= ",tb1.N_43 as tb1_N_43"
        sqlstr &= ",tb1.N_44 as tb1_N_44"
        sqlstr &= ",tb1.N_45 as tb1_N_45"
        sqlstr &= ",tb1.N_52 as tb1_N_52"
        sqlstr &= ",tb1.N_53 as tb1_N_53"
        sqlstr &= ",tb1.N_54 as tb1_N_54"
        sqlstr &= ",tb1.N_55 as tb1_N_55"
        sqlstr &= ",tb1.N_62 as tb1_N_62"
        sqlstr &= ",tb1.N_63 as tb1_N_63"
        sqlstr &= ",tb1.N_64 as tb1_N_64"
        sqlstr &= ",tb1.N_65 as tb1_N_65"
        sqlstr &= ",tb1.N_41A as tb1_N_41A"
        sqlstr &= ",tb1.N_42A as tb1_N_42A"
        sqlstr &= ",tb1.N_43A as tb1_N_43A"
        sqlstr &= ",tb1.N_44A as tb1_N_44A"
        sqlstr &= ",tb1.N_82 as tb1_N_82"
        sqlstr &= ",tb1.N_83 as tb1_N_83"
        sqlstr &= ",tb1.N_84 as tb1_N_84"
        sqlstr &= ",tb1.N_85 as tb1_N_85"

        sqlstr &= ",tb1.N_102 as tb1_N_102"
        sqlstr &= ",tb1.N_103 as tb1_N_103"
        sqlstr &= ",tb1.N_104 as tb1_N_104"
        sqlstr &= ",tb1.N_105 as tb1_N_105"

        sqlstr &= ",tb1.N_91A as tb1_N_91A"
        sqlstr &= ",tb1.N_92A as tb1_N_92A"
        sqlstr &= ",tb1.N_93A as tb1_N_93A"
        sqlstr &= ",tb1.N_94A as tb1_N_94A"
        sqlstr &= ",tb1.N_45A as tb1_N_45A"
        sqlstr &= ",tb1.N_46A as tb1_N_46A"
        sqlstr &= ",tb1.N_47A as tb1_N_47A"
        sqlstr &= ",tb1.N_48A as tb1_N_48A"
        sqlstr &= ",tb1.N_61A as tb1_N_61A"
        sqlstr &= ",tb1.N_62A as tb1_N_62A"
        sqlstr &= ",tb1.N_63A as tb1_N_63A"
        sqlstr &= ",tb1.N_64A as tb1_N_64A"
        ' N_109A through N_116A are selected only by this report; the other three do not read
        ' them.
        sqlstr &= ",tb1.N_109A as tb1_N_109A"
        sqlstr &= ",tb1.N_110A as tb1_N_110A"
        sqlstr &= ",tb1.N_111A as tb1_N_111A"
        sqlstr &= ",tb1.N_112A as tb1_N_112A"
        sqlstr &= ",tb1.N_113A as tb1_N_113A"
        sqlstr &= ",tb1.N_114A as tb1_N_114A"
        sqlstr &= ",tb1.N_115A as tb1_N_115A"
        sqlstr &= ",tb1.N_116A as tb1_N_116A"

        ' The literal label columns and the joins that follow match the other three reports, so
        ' every shared alias carries the same value in each report.
        sqlstr &= ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        sqlstr &= ",'" & Replace(g種別, "'", "''") & "' as 種別"
        sqlstr &= ",'" & cm.GetWarekiR(g年月1).Replace(" ", "") & _
                "年" & g年月1.ToString("M月") & "' as 年月1"
        sqlstr &= ",'" & cm.GetWarekiR(g年月2).Replace(" ", "") & _
                "年" & g年月2.ToString("M月") & "' as 年月2"
        sqlstr &= ", hm1.TNM as hm1_TNM"
        sqlstr &= ", hm1.HNM as hm1_HNM"
        sqlstr &= ", tm1.TNM as tm1_TNM"
        sqlstr &= ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        sqlstr &= ", gm1.GENGO as gm1_GENGO"
        sqlstr &= ", gm1.SDATE as gm1_SDATE"
        sqlstr &= ", gm2.GENGO as gm2_GENGO"
        sqlstr &= ", gm2.SDATE as gm2_SDATE"
        sqlstr &= ", gm3.GENGO as gm3_GENGO"
        sqlstr &= ", gm3.SDATE as gm3_SDATE"
        sqlstr &= ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"
        ' st is derived exactly as in the other reports, from gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ and gﾈﾝｹﾞﾂ.
        Dim st As Date = IIf((gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299) Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        sqlstr &= ",'" & st & "' as stuki"

        sqlstr &= " from 別表集N as tb1"

        sqlstr &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        sqlstr &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        sqlstr &= " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & _
                "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        sqlstr &= " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & _
                "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        sqlstr &= " left join GENGO as gm3 on gm3.SDATE <= '" & st.ToString("yyyyMMdd") & _
                "' AND gm3.EDATE >= '" & st.ToString("yyyyMMdd") & "'"


        sqlstr &= "  where" & " tb1.TCD = " & " " & Me.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "  " & " and" & _
        "   tb1.HCD = " & " " & Me.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "  " & " and" & _
        "   tb1.区分 = " & " " & Me.gikbn1.ToString

        sqlstr &= " ORDER BY tb1.hcd "
        sqlstr &= ";"

        Try
            ' On success PrintExec returns True; on failure the exception is wrapped with the
            ' 集N印刷31 prefix and rethrown to the caller.
            If PrintExec("集N印刷31", sqlstr) = True Then
                集N印刷31_Print = True
            End If
        Catch ex As System.Exception
            Throw New System.Exception("集N印刷31" & ex.Message, ex)
        End Try
    End Function


End Class
End Namespace
