Option Explicit On
Option Strict Off
Imports System.Math
Imports System.Data.OleDb
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class ClsSumm

#Region "別表V"

    ''' <summary>
    ''' Totals 別表V detail rows for one category between two months, per TCD and HCD pair. It adds
    ''' carried-over figures from earlier months, computes the total columns and rewrites the
    ''' matching 別表集V rows. Returns True once all groups are written.
    ''' </summary>
    Function 集V集計70(
                        ByVal g開始月 As String,        ' 集計開始月
                        ByVal g終了月 As String,        ' 集計終了月
                        ByVal g区分 As Integer) As Boolean
        ' dr is opened once on the grouped query and stays open while the loop issues lookups and
        ' UPDATEs. It starts as Nothing so the Finally block disposes only a reader that was
        ' actually obtained.
        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim Ret As Boolean = False
        Dim sql70 As String
        ' strUpd is rebuilt from the UPDATE keyword for every group, so no text carries over
        ' between groups.
        Dim strUpd As String
        ' These fourteen locals hold the carried-over sums for the current group only. Each is
        ' overwritten by its lookup at the top of every iteration, so no value leaks from one
        ' group into the next.
        Dim V_1 As Decimal, V_12 As Decimal, V_23 As Decimal, V_34 As Decimal, V_45 As Decimal
        Dim V_61A As Decimal, V_300 As Decimal, V_56 As Decimal, V_67 As Decimal, V_51A As Decimal
        Dim V_56A As Decimal, V_121A As Decimal, V_126A As Decimal, V_89 As Decimal

        ' Every sum is aliased with a tb1_ prefix, and the reader lookups below use these aliases.
        ' A renamed column must be renamed in both places.
        sql70 = "select "
        ' TCD, HCD and 区分 come back unaggregated because they are the grouping keys. They are
        ' reused to build the carried-over lookups and the UPDATE's where clause.
        sql70 &= " TCD   as tb1_TCD"
        sql70 &= ",HCD   as tb1_HCD"
        sql70 &= ",区分  as tb1_区分"
        ' This period's sums cover every column that the UPDATE copies straight from the reader.
        ' The fourteen carried-over columns (V_1, V_12, V_23, V_34, V_45, V_61A, V_300, V_56,
        ' V_67, V_51A, V_56A, V_121A, V_126A and V_89), as well as V_97A and V_98A, are not summed
        ' here. Their values come from the shifted-window lookups instead.
        sql70 &= ", sum(V_3) as tb1_V_3"
        sql70 &= ", sum(V_4) as tb1_V_4"
        sql70 &= ", sum(V_5) as tb1_V_5"
        sql70 &= ", sum(V_111) as tb1_V_111"
        sql70 &= ", sum(V_6) as tb1_V_6"
        sql70 &= ", sum(V_14) as tb1_V_14"
        sql70 &= ", sum(V_15) as tb1_V_15"
        sql70 &= ", sum(V_16) as tb1_V_16"
        sql70 &= ", sum(V_113) as tb1_V_113"
        sql70 &= ", sum(V_17) as tb1_V_17"
        sql70 &= ", sum(V_111A) as tb1_V_111A"
        sql70 &= ", sum(V_25) as tb1_V_25"
        sql70 &= ", sum(V_26) as tb1_V_26"
        sql70 &= ", sum(V_27) as tb1_V_27"
        sql70 &= ", sum(V_115) as tb1_V_115"
        sql70 &= ", sum(V_28) as tb1_V_28"
        sql70 &= ", sum(V_112A) as tb1_V_112A"
        sql70 &= ", sum(V_36) as tb1_V_36"
        sql70 &= ", sum(V_37) as tb1_V_37"
        sql70 &= ", sum(V_38) as tb1_V_38"
        sql70 &= ", sum(V_117) as tb1_V_117"
        sql70 &= ", sum(V_39) as tb1_V_39"
        sql70 &= ", sum(V_113A) as tb1_V_113A"
        sql70 &= ", sum(V_47) as tb1_V_47"
        sql70 &= ", sum(V_48) as tb1_V_48"
        sql70 &= ", sum(V_49) as tb1_V_49"
        sql70 &= ", sum(V_119) as tb1_V_119"
        sql70 &= ", sum(V_50) as tb1_V_50"
        sql70 &= ", sum(V_62A) as tb1_V_62A"
        sql70 &= ", sum(V_63A) as tb1_V_63A"
        sql70 &= ", sum(V_64A) as tb1_V_64A"
        sql70 &= ", sum(V_118A) as tb1_V_118A"
        sql70 &= ", sum(V_65A) as tb1_V_65A"
        sql70 &= ", sum(V_114A) as tb1_V_114A"
        sql70 &= ", sum(V_301) as tb1_V_301"
        sql70 &= ", sum(V_302) as tb1_V_302"
        sql70 &= ", sum(V_303) as tb1_V_303"
        sql70 &= ", sum(V_304) as tb1_V_304"
        sql70 &= ", sum(V_305) as tb1_V_305"
        sql70 &= ", sum(V_115A) as tb1_V_115A"
        sql70 &= ", sum(V_58) as tb1_V_58"
        sql70 &= ", sum(V_59) as tb1_V_59"
        sql70 &= ", sum(V_60) as tb1_V_60"
        sql70 &= ", sum(V_121) as tb1_V_121"
        sql70 &= ", sum(V_61) as tb1_V_61"
        sql70 &= ", sum(V_69) as tb1_V_69"
        sql70 &= ", sum(V_70) as tb1_V_70"
        sql70 &= ", sum(V_71) as tb1_V_71"
        sql70 &= ", sum(V_123) as tb1_V_123"
        sql70 &= ", sum(V_72) as tb1_V_72"
        sql70 &= ", sum(V_52A) as tb1_V_52A"
        sql70 &= ", sum(V_53A) as tb1_V_53A"
        sql70 &= ", sum(V_54A) as tb1_V_54A"
        sql70 &= ", sum(V_55A) as tb1_V_55A"
        sql70 &= ", sum(V_57A) as tb1_V_57A"
        sql70 &= ", sum(V_58A) as tb1_V_58A"
        sql70 &= ", sum(V_59A) as tb1_V_59A"
        sql70 &= ", sum(V_60A) as tb1_V_60A"
        ' V_121A through V_130A form two column groups that 集V集計62 does not handle. One is led by
        ' V_121A with V_122A to V_125A, and the other is led by V_126A with V_127A to V_130A.
        sql70 &= ", sum(V_121A) as tb1_V_121A"
        sql70 &= ", sum(V_122A) as tb1_V_122A"
        sql70 &= ", sum(V_123A) as tb1_V_123A"
        sql70 &= ", sum(V_124A) as tb1_V_124A"
        sql70 &= ", sum(V_125A) as tb1_V_125A"
        sql70 &= ", sum(V_126A) as tb1_V_126A"
        sql70 &= ", sum(V_127A) as tb1_V_127A"
        sql70 &= ", sum(V_128A) as tb1_V_128A"
        sql70 &= ", sum(V_129A) as tb1_V_129A"
        sql70 &= ", sum(V_130A) as tb1_V_130A"
        ' V_91, V_92, V_93, V_127 and V_94 belong to the group led by V_89, whose own value comes
        ' from the earlier window.
        sql70 &= ", sum(V_91) as tb1_V_91"
        sql70 &= ", sum(V_92) as tb1_V_92"
        sql70 &= ", sum(V_93) as tb1_V_93"
        sql70 &= ", sum(V_127) as tb1_V_127"
        sql70 &= ", sum(V_94) as tb1_V_94"
        ' V_116A is written individually and also counted once more in V_117A below.
        sql70 &= ", sum(V_116A) as tb1_V_116A"
        sql70 &= ", sum(V_100A) as tb1_V_100A"
        ' The source table is aliased tb1, which matches the tb1_ prefix used on every alias.
        sql70 &= " from 別表V as tb1 "
        ' Quotes in the month strings are doubled so they stay inside the SQL literals. The
        ' category is an Integer and is written as a bare number.
        sql70 &= "  where  tb1.TUKI between  " & _
                 "'" & Replace(g開始月, "'", "''") & "' and " & _
                 "'" & Replace(g終了月, "'", "''") & "' " & _
                 "  and  " & _
                   " tb1.区分 =  " & _
                   g区分
        ' The grouping keys match the UPDATE's where clause, so each group maps to one summary row
        ' key. Because the category is fixed by the filter, groups differ only by TCD and HCD.
        sql70 &= " group by tcd, hcd, 区分;"

        Try
            dr = db.ExecuteSql2(sql70, -1)
            If dr.HasRows Then
                ' Each Read moves to one TCD and HCD group of this period's sums.
                While dr.Read
                    ' Carried-over values come from the same TCD, HCD and category, over the
                    ' requested range moved back one month at both ends. A three-month range still
                    ' spans three months, ending one month earlier.
                    V_1 = Refer2("別表V", "sum(V_1)",
                               "TCD = " & dr("tb1_TCD") & " And " &
                               "HCD" & " = " & dr("tb1_HCD") & " And " &
                               "TUKI" & " >= " & "'" & _
                               DateAdd("m", -1, g開始月) & "'" & " And " &
                               "TUKI" & " <= " & "'" & _
                               DateAdd("m", -1, g終了月) & "'" & " And " &
                               "区分" & " = " & dr("tb1_区分") _
                               , "")
                    ' Each carried-over column runs its own summing query against 別表V. That makes
                    ' fifteen queries per group, because V_67 needs two, plus two more for V_97A
                    ' and V_98A when the category is 0. TCD and HCD are pasted without quotes, as
                    ' in the UPDATE.
                    V_12 = Refer2("別表V", "sum(V_12)",
                               "TCD = " & dr("tb1_TCD") & " And " &
                               "HCD" & " = " & dr("tb1_HCD") & " And " &
                               "TUKI" & " >= " & "'" & _
                               DateAdd("m", -1, g開始月) & "'" & " And " &
                               "TUKI" & " <= " & "'" & _
                               DateAdd("m", -1, g終了月) & "'" & " And " &
                               "区分" & " = " & dr("tb1_区分") _
                               , "")
                    ' DateAdd returns a Date, which & turns into text in the current culture's
                    ' format before it is quoted. Moving by months clamps the day to the shorter
                    ' month, so an end month of 2021/03/31 becomes 2021/02/28 and the window ends
                    ' there.
                    V_23 = Refer2("別表V", "sum(V_23)",
                               "TCD = " & dr("tb1_TCD") & " And " &
                               "HCD" & " = " & dr("tb1_HCD") & " And " &
                               "TUKI" & " >= " & "'" & _
                               DateAdd("m", -1, g開始月) & "'" & " And " &
                               "TUKI" & " <= " & "'" & _
                               DateAdd("m", -1, g終了月) & "'" & " And " &
                               "区分" & " = " & dr("tb1_区分") _
                               , "")
                    ' The category in each lookup comes from the reader, but it always equals g区分
                    ' because the grouped query filters on it.
                    V_34 = Refer2("別表V", "sum(V_34)",
                               "TCD = " & dr("tb1_TCD") & " And " &
                               "HCD" & " = " & dr("tb1_HCD") & " And " &
                               "TUKI" & " >= " & "'" & _
                               DateAdd("m", -1, g開始月) & "'" & " And " &
                               "TUKI" & " <= " & "'" & _
                               DateAdd("m", -1, g終了月) & "'" & " And " &
                               "区分" & " = " & dr("tb1_区分") _
                               , "")
                    V_45 = Refer2("別表V", "sum(V_45)",
                               "TCD = " & dr("tb1_TCD") & " And " &
                               "HCD" & " = " & dr("tb1_HCD") & " And " &
                               "TUKI" & " >= " & "'" & _
                               DateAdd("m", -1, g開始月) & "'" & " And " &
                               "TUKI" & " <= " & "'" & _
                               DateAdd("m", -1, g終了月) & "'" & " And " &
                               "区分" & " = " & dr("tb1_区分") _
                               , "")
                    V_61A = Refer2("別表V", "sum(V_61A)",
                              "TCD = " & dr("tb1_TCD") & " And " &
                              "HCD" & " = " & dr("tb1_HCD") & " And " &
                              "TUKI" & " >= " & "'" & _
                              DateAdd("m", -1, g開始月) & "'" & " And " &
                              "TUKI" & " <= " & "'" & _
                              DateAdd("m", -1, g終了月) & "'" & " And " &
                              "区分" & " = " & dr("tb1_区分") _
                              , "")
                    ' Both window bounds are inclusive, matching the between used in this period's
                    ' query.
                    V_300 = Refer2("別表V", "sum(V_300)",
                              "TCD = " & dr("tb1_TCD") & " And " &
                              "HCD" & " = " & dr("tb1_HCD") & " And " &
                              "TUKI" & " >= " & "'" & _
                              DateAdd("m", -1, g開始月) & "'" & " And " &
                              "TUKI" & " <= " & "'" & _
                              DateAdd("m", -1, g終了月) & "'" & " And " &
                              "区分" & " = " & dr("tb1_区分") _
                              , "")
                    V_56 = Refer2("別表V", "sum(V_56)",
                              "TCD = " & dr("tb1_TCD") & " And " &
                              "HCD" & " = " & dr("tb1_HCD") & " And " &
                              "TUKI" & " >= " & "'" & _
                              DateAdd("m", -1, g開始月) & "'" & " And " &
                              "TUKI" & " <= " & "'" & _
                              DateAdd("m", -1, g終了月) & "'" & " And " &
                              "区分" & " = " & dr("tb1_区分") _
                              , "")
                    ' This carried-over value is the sum of two earlier-period columns, V_67 and
                    ' V_78, so V_91A includes both.
                    V_67 = Decimal.Add(Refer2("別表V", "sum(V_67)",
                              "TCD = " & dr("tb1_TCD") & " And " &
                              "HCD" & " = " & dr("tb1_HCD") & " And " &
                              "TUKI" & " >= " & "'" & _
                              DateAdd("m", -1, g開始月) & "'" & " And " &
                              "TUKI" & " <= " & "'" & _
                              DateAdd("m", -1, g終了月) & "'" & " And " &
                              "区分" & " = " & dr("tb1_区分") _
                              , ""),
                              Refer2("別表V", "sum(V_78)",
                              "TCD = " & dr("tb1_TCD") & " And " &
                              "HCD" & " = " & dr("tb1_HCD") & " And " &
                              "TUKI" & " >= " & "'" & _
                              DateAdd("m", -1, g開始月) & "'" & " And " &
                              "TUKI" & " <= " & "'" & _
                              DateAdd("m", -1, g終了月) & "'" & " And " &
                              "区分" & " = " & dr("tb1_区分") _
                              , ""))
                    V_51A = Refer2("別表V", "sum(V_51A)",
                              "TCD = " & dr("tb1_TCD") & " And " &
                              "HCD" & " = " & dr("tb1_HCD") & " And " &
                              "TUKI" & " >= " & "'" & _
                              DateAdd("m", -1, g開始月) & "'" & " And " &
                              "TUKI" & " <= " & "'" & _
                              DateAdd("m", -1, g終了月) & "'" & " And " &
                              "区分" & " = " & dr("tb1_区分") _
                              , "")
                    V_56A = Refer2("別表V", "sum(V_56A)",
                              "TCD = " & dr("tb1_TCD") & " And " &
                              "HCD" & " = " & dr("tb1_HCD") & " And " &
                              "TUKI" & " >= " & "'" & _
                              DateAdd("m", -1, g開始月) & "'" & " And " &
                              "TUKI" & " <= " & "'" & _
                              DateAdd("m", -1, g終了月) & "'" & " And " &
                              "区分" & " = " & dr("tb1_区分") _
                              , "")
                    ' V_121A and V_126A lead the two groups that 集V集計62 neither reads nor writes.
                    V_121A = Refer2("別表V", "sum(V_121A)",
                              "TCD = " & dr("tb1_TCD") & " And " &
                              "HCD" & " = " & dr("tb1_HCD") & " And " &
                              "TUKI" & " >= " & "'" & _
                              DateAdd("m", -1, g開始月) & "'" & " And " &
                              "TUKI" & " <= " & "'" & _
                              DateAdd("m", -1, g終了月) & "'" & " And " &
                              "区分" & " = " & dr("tb1_区分") _
                              , "")
                    V_126A = Refer2("別表V", "sum(V_126A)",
                              "TCD = " & dr("tb1_TCD") & " And " &
                              "HCD" & " = " & dr("tb1_HCD") & " And " &
                              "TUKI" & " >= " & "'" & _
                              DateAdd("m", -1, g開始月) & "'" & " And " &
                              "TUKI" & " <= " & "'" & _
                              DateAdd("m", -1, g終了月) & "'" & " And " &
                              "区分" & " = " & dr("tb1_区分") _
                              , "")
                    V_89 = Refer2("別表V", "sum(V_89)",
                              "TCD = " & dr("tb1_TCD") & " And " &
                              "HCD" & " = " & dr("tb1_HCD") & " And " &
                              "TUKI" & " >= " & "'" & _
                              DateAdd("m", -1, g開始月) & "'" & " And " &
                              "TUKI" & " <= " & "'" & _
                              DateAdd("m", -1, g終了月) & "'" & " And " &
                              "区分" & " = " & dr("tb1_区分") _
                              , "")

                    ' One UPDATE is issued per group while the reader is still open on the grouped
                    ' result.
                    strUpd = "UPDATE 別表集V SET "
                    ' The SET list walks the groups in order. Each group's lead column is written
                    ' from its carried-over local, and the group's other columns are written from
                    ' this period's sums.
                    strUpd &= " V_1 =  " & V_1
                    ' Reader columns hold this period's sums. The locals placed between them (V_1,
                    ' V_12, V_23 and so on) hold the carried-over values from the earlier range.
                    strUpd &= ",V_3 =  " & dr("tb1_V_3")
                    strUpd &= ",V_4 =  " & dr("tb1_V_4")
                    strUpd &= ",V_5 =  " & dr("tb1_V_5")
                    strUpd &= ",V_111 =  " & dr("tb1_V_111")
                    strUpd &= ",V_6 =  " & dr("tb1_V_6")
                    strUpd &= ",V_12 =  " & V_12
                    strUpd &= ",V_14 =  " & dr("tb1_V_14")
                    strUpd &= ",V_15 =  " & dr("tb1_V_15")
                    strUpd &= ",V_16 =  " & dr("tb1_V_16")
                    strUpd &= ",V_113 =  " & dr("tb1_V_113")
                    strUpd &= ",V_17 =  " & dr("tb1_V_17")
                    ' V_111A through V_116A are written here from this period's sums, whereas
                    ' 集V集計62 sets the same columns to 0.
                    strUpd &= ",V_111A =  " & dr("tb1_V_111A")
                    strUpd &= ",V_23 =  " & V_23
                    strUpd &= ",V_25 =  " & dr("tb1_V_25")
                    strUpd &= ",V_26 =  " & dr("tb1_V_26")
                    strUpd &= ",V_27 =  " & dr("tb1_V_27")
                    strUpd &= ",V_115 =  " & dr("tb1_V_115")
                    strUpd &= ",V_28 =  " & dr("tb1_V_28")
                    strUpd &= ",V_112A =  " & dr("tb1_V_112A")
                    strUpd &= ",V_34 =  " & V_34
                    strUpd &= ",V_36 =  " & dr("tb1_V_36")
                    strUpd &= ",V_37 =  " & dr("tb1_V_37")
                    strUpd &= ",V_38 =  " & dr("tb1_V_38")
                    strUpd &= ",V_117 =  " & dr("tb1_V_117")
                    strUpd &= ",V_39 =  " & dr("tb1_V_39")
                    strUpd &= ",V_113A =  " & dr("tb1_V_113A")
                    strUpd &= ",V_45 =  " & V_45
                    strUpd &= ",V_47 =  " & dr("tb1_V_47")
                    strUpd &= ",V_48 =  " & dr("tb1_V_48")
                    strUpd &= ",V_49 =  " & dr("tb1_V_49")
                    strUpd &= ",V_119 =  " & dr("tb1_V_119")
                    strUpd &= ",V_50 =  " & dr("tb1_V_50")
                    strUpd &= ",V_61A =  " & V_61A
                    strUpd &= ",V_62A =  " & dr("tb1_V_62A")
                    strUpd &= ",V_63A =  " & dr("tb1_V_63A")
                    strUpd &= ",V_64A =  " & dr("tb1_V_64A")
                    strUpd &= ",V_118A =  " & dr("tb1_V_118A")
                    strUpd &= ",V_65A =  " & dr("tb1_V_65A")
                    strUpd &= ",V_114A =  " & dr("tb1_V_114A")
                    strUpd &= ",V_300 =  " & V_300
                    strUpd &= ",V_301 =  " & dr("tb1_V_301")
                    strUpd &= ",V_302 =  " & dr("tb1_V_302")
                    strUpd &= ",V_303 =  " & dr("tb1_V_303")
                    strUpd &= ",V_304 =  " & dr("tb1_V_304")
                    strUpd &= ",V_305 =  " & dr("tb1_V_305")
                    strUpd &= ",V_115A =  " & dr("tb1_V_115A")
                    strUpd &= ",V_56 =  " & V_56
                    strUpd &= ",V_58 =  " & dr("tb1_V_58")
                    strUpd &= ",V_59 =  " & dr("tb1_V_59")
                    strUpd &= ",V_60 =  " & dr("tb1_V_60")
                    strUpd &= ",V_121 =  " & dr("tb1_V_121")
                    strUpd &= ",V_61 =  " & dr("tb1_V_61")
                    strUpd &= ",V_67 =  " & V_67
                    strUpd &= ",V_69 =  " & dr("tb1_V_69")
                    strUpd &= ",V_70 =  " & dr("tb1_V_70")
                    strUpd &= ",V_71 =  " & dr("tb1_V_71")
                    strUpd &= ",V_123 =  " & dr("tb1_V_123")
                    strUpd &= ",V_72 =  " & dr("tb1_V_72")
                    strUpd &= ",V_51A =  " & V_51A
                    strUpd &= ",V_52A =  " & dr("tb1_V_52A")
                    strUpd &= ",V_53A =  " & dr("tb1_V_53A")
                    strUpd &= ",V_54A =  " & dr("tb1_V_54A")
                    strUpd &= ",V_55A =  " & dr("tb1_V_55A")
                    strUpd &= ",V_56A =  " & V_56A
                    strUpd &= ",V_57A =  " & dr("tb1_V_57A")
                    strUpd &= ",V_58A =  " & dr("tb1_V_58A")
                    strUpd &= ",V_59A =  " & dr("tb1_V_59A")
                    strUpd &= ",V_60A =  " & dr("tb1_V_60A")
                    strUpd &= ",V_121A =  " & V_121A
                    strUpd &= ",V_122A =  " & dr("tb1_V_122A")
                    strUpd &= ",V_123A =  " & dr("tb1_V_123A")
                    strUpd &= ",V_124A =  " & dr("tb1_V_124A")
                    strUpd &= ",V_125A =  " & dr("tb1_V_125A")
                    strUpd &= ",V_126A =  " & V_126A
                    strUpd &= ",V_127A =  " & dr("tb1_V_127A")
                    strUpd &= ",V_128A =  " & dr("tb1_V_128A")
                    strUpd &= ",V_129A =  " & dr("tb1_V_129A")
                    strUpd &= ",V_130A =  " & dr("tb1_V_130A")
                    strUpd &= ",V_89 =  " & V_89
                    strUpd &= ", V_91 = " & dr("tb1_V_91")
                    strUpd &= ", V_92 = " & dr("tb1_V_92")
                    strUpd &= ", V_93 = " & dr("tb1_V_93")
                    strUpd &= ", V_127 = " & dr("tb1_V_127")
                    strUpd &= ", V_94 = " & dr("tb1_V_94")
                    strUpd &= ", V_116A = " & dr("tb1_V_116A")
                    ' & binds more loosely than +, so the fourteen carried-over values are added
                    ' before the text is appended. With V_1 = 10, V_12 = 5 and the rest 0, the SQL
                    ' gets "V_91A = 15", not "105".
                    strUpd &= ", V_91A = " & V_1 + V_12 + V_23 + V_34 + V_45 +
                                             V_61A + V_300 + V_56 + V_67 + V_51A +
                                             V_56A + V_121A + V_126A + V_89
                    ' Under Option Strict Off the reader fields are added late-bound, and the
                    ' addition also happens before & joins the result to the SQL text. V_92A,
                    ' V_93A, V_94A and V_96A take the first, second, third and last column of each
                    ' of the fourteen blocks, from V_3 through V_91.
                    strUpd &= ", V_92A = " & dr("tb1_V_3") +
                    dr("tb1_V_14") +
                    dr("tb1_V_25") +
                    dr("tb1_V_36") +
                    dr("tb1_V_47") +
                    dr("tb1_V_62A") +
                    dr("tb1_V_301") +
                    dr("tb1_V_58") +
                    dr("tb1_V_69") +
                    dr("tb1_V_52A") +
                    dr("tb1_V_57A") +
                    dr("tb1_V_122A") +
                    dr("tb1_V_127A") +
                    dr("tb1_V_91")
                    ' V_93A takes the second column of every group: V_4 from the first, V_15 from
                    ' the second, and so on through V_92 from the V_89 group.
                    strUpd &= ", V_93A = " & dr("tb1_V_4") +
                    dr("tb1_V_15") +
                    dr("tb1_V_26") +
                    dr("tb1_V_37") +
                    dr("tb1_V_48") +
                    dr("tb1_V_63A") +
                    dr("tb1_V_302") +
                    dr("tb1_V_59") +
                    dr("tb1_V_70") +
                    dr("tb1_V_53A") +
                    dr("tb1_V_58A") +
                    dr("tb1_V_123A") +
                    dr("tb1_V_128A") +
                    dr("tb1_V_92")
                    ' V_94A takes the third column of every group, from V_5 through V_93.
                    strUpd &= ", V_94A = " & dr("tb1_V_5") +
                    dr("tb1_V_16") +
                    dr("tb1_V_27") +
                    dr("tb1_V_38") +
                    dr("tb1_V_49") +
                    dr("tb1_V_64A") +
                    dr("tb1_V_303") +
                    dr("tb1_V_60") +
                    dr("tb1_V_71") +
                    dr("tb1_V_54A") +
                    dr("tb1_V_59A") +
                    dr("tb1_V_124A") +
                    dr("tb1_V_129A") +
                    dr("tb1_V_93")
                    ' This total has ten terms, not fourteen. Only blocks with a fourth column
                    ' contribute; the four-column blocks starting at V_52A, V_57A, V_122A and
                    ' V_127A add nothing here.
                    strUpd &= ", V_95A = " & dr("tb1_V_111") +
                    dr("tb1_V_113") +
                    dr("tb1_V_115") +
                    dr("tb1_V_117") +
                    dr("tb1_V_119") +
                    dr("tb1_V_118A") +
                    dr("tb1_V_304") +
                    dr("tb1_V_121") +
                    dr("tb1_V_123") +
                    dr("tb1_V_127")
                    ' V_96A takes the last column of every group, from V_6 and V_17 through V_94.
                    ' For five-column groups the last column is the fifth, which is why those
                    ' groups appear here but not in V_95A.
                    strUpd &= ", V_96A = " & dr("tb1_V_6") +
                    dr("tb1_V_17") +
                    dr("tb1_V_28") +
                    dr("tb1_V_39") +
                    dr("tb1_V_50") +
                    dr("tb1_V_65A") +
                    dr("tb1_V_305") +
                    dr("tb1_V_61") +
                    dr("tb1_V_72") +
                    dr("tb1_V_55A") +
                    dr("tb1_V_60A") +
                    dr("tb1_V_125A") +
                    dr("tb1_V_130A") +
                    dr("tb1_V_94")
                    ' Six columns, V_111A through V_116A, each also written individually above.
                    strUpd &= ", V_117A = " & dr("tb1_V_111A") +
                    dr("tb1_V_112A") +
                    dr("tb1_V_113A") +
                    dr("tb1_V_114A") +
                    dr("tb1_V_115A") +
                    dr("tb1_V_116A")
                    ' If() evaluates only the chosen branch, so the lookup runs only for category
                    ' 0; any other category writes 0. This window is the requested range moved
                    ' back two months, not one.
                    strUpd &= ", V_97A = " &
                    If(dr("tb1_区分") = 0,
                               Refer2("別表V", "sum(V_97A)",
                               "TCD = " & dr("tb1_TCD") & " And " &
                               "HCD" & " = " & dr("tb1_HCD") & " And " &
                               "TUKI" & " >= " & "'" & _
                               DateAdd("m", -2, g開始月) & "'" & " And " &
                               "TUKI" & " <= " & "'" & _
                               DateAdd("m", -2, g終了月) & "'" & " And " &
                               "区分" & " = " & dr("tb1_区分") _
                               , ""),
                           0)
                    ' The same rule as V_97A applies: categories other than 0 write 0, and
                    ' category 0 reads the window two months back. With a start month of
                    ' 2021/06/01, the lookup begins at 2021/04/01.
                    strUpd &= ", V_98A = " &
                    If(dr("tb1_区分") = 0,
                               Refer2("別表V", "sum(V_98A)",
                               "TCD = " & dr("tb1_TCD") & " And " &
                               "HCD" & " = " & dr("tb1_HCD") & " And " &
                               "TUKI" & " >= " & "'" & _
                               DateAdd("m", -2, g開始月) & "'" & " And " &
                               "TUKI" & " <= " & "'" & _
                               DateAdd("m", -2, g終了月) & "'" & " And " &
                               "区分" & " = " & dr("tb1_区分") _
                               , ""),
                           0)
                    ' V_100A is copied from this period's sum, whereas 集V集計62 clears it to 0.
                    strUpd &= ", V_100A = " & dr("tb1_V_100A")
                    ' Only summary rows that already exist with the same TCD, HCD and category are
                    ' changed. A group with no such row updates nothing and raises no error.
                    strUpd &= " where TCD = " & dr("tb1_TCD") & " And HCD = " & dr("tb1_HCD") & " And 区分 = " & dr("tb1_区分") & ";"

                    ' Each group's UPDATE is sent as soon as it is built. Nothing in this method
                    ' rolls back earlier groups if a later one fails.
                    db.ExecuteSql(strUpd, -1)

                End While
            End If
            ' True is set only after every group has been written, and also when the range has no
            ' rows. Any failure leaves as an exception, so False never reaches the caller.
            Ret = True
        Catch oExcept As Exception
            ' The original exception is kept as InnerException, and the function name is prefixed
            ' so the failing step can be told apart.
            Throw New Exception("集V集計70 " & oExcept.Message, oExcept)
        Finally
            ' Runs on both success and failure, so the reader is released either way.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        Return Ret

    End Function

#End Region    '';;別表V ;;''2014/04/15

End Class
End Namespace
