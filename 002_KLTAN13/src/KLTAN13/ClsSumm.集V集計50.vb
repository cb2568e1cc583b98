' Recomputes one 区分's rows of the 別表集V summary table from the monthly detail table 別表V over the
' month range g開始月 to g終了月. A single grouped query sums most V_ columns per TCD/HCD pair, and each
' result row drives an UPDATE of the matching 別表集V row. A fixed set of columns (V_1, V_12, V_23
' and the others held in the v_ locals) is not taken from that query; for each group they are
' summed through Refer2 over the same range shifted one month earlier. V_97A and V_98A use a
' two-month shift and are written only when 区分 is 0. Several total columns (V_91A to V_96A,
' V_117A) are built from those values. The function returns True once every group has been
' written, and it rethrows any failure with its own name added.
Option Explicit On
Imports System.Data.Odbc
Imports System.Web
Imports System.Security.Principal
Imports System.Web.UI.Page

Imports System.Web.UI.WebControls

Namespace KLTAN13
Partial Public Class ClsSumm

  ' 集V集計
  Public Function 集V集計50(ByVal g開始月 As String, ByVal g終了月 As String, g区分 As Integer) As Boolean

    ' Starts as Nothing so the Finally block can tell whether a reader was ever obtained before
    ' disposing it.
    Dim myReader As OdbcDataReader = Nothing

    集V集計50 = False

    ' sql holds the one grouped SELECT; sqlu is rebuilt from scratch for every group row inside
    ' the loop.
    Dim sql As String
    Dim sqlu As String
    ' Each of the twelve v_ values that Refer2 fills is recomputed for every group before sqlu is
    ' built, so no value carries over from one TCD/HCD group to the next.
    Dim v_1 As Decimal
    Dim v_3 As Decimal
    Dim v_4 As Decimal
    Dim v_5 As Decimal
    Dim v_111 As Decimal
    Dim v_6 As Decimal
    Dim v_12 As Decimal
    Dim v_14 As Decimal
    Dim v_15 As Decimal
    Dim v_16 As Decimal
    Dim v_113 As Decimal
    Dim v_17 As Decimal
    Dim v_111A As Decimal
    Dim v_23 As Decimal
    Dim v_25 As Decimal
    Dim v_26 As Decimal
    Dim v_27 As Decimal
    Dim v_115 As Decimal
    Dim v_28 As Decimal
    Dim v_112A As Decimal
    Dim v_34 As Decimal
    Dim v_36 As Decimal
    Dim v_37 As Decimal
    Dim v_38 As Decimal
    Dim v_117 As Decimal
    Dim v_39 As Decimal
    Dim v_113A As Decimal
    Dim v_45 As Decimal
    Dim v_47 As Decimal
    Dim v_48 As Decimal
    Dim v_49 As Decimal
    Dim v_119 As Decimal
    Dim v_50 As Decimal
    Dim v_61A As Decimal
    Dim v_62A As Decimal
    Dim v_63A As Decimal
    Dim v_64A As Decimal
    Dim v_118A As Decimal
    Dim v_65A As Decimal
    Dim v_114A As Decimal
    Dim v_300 As Decimal
    Dim v_301 As Decimal
    Dim v_302 As Decimal
    Dim v_303 As Decimal
    Dim v_304 As Decimal
    Dim v_305 As Decimal
    Dim v_115A As Decimal
    Dim v_56 As Decimal
    Dim v_58 As Decimal
    Dim v_59 As Decimal
    Dim v_60 As Decimal
    Dim v_121 As Decimal
    Dim v_61 As Decimal
    Dim v_67 As Decimal
    Dim v_69 As Decimal
    Dim v_70 As Decimal
    Dim v_71 As Decimal
    Dim v_123 As Decimal
    Dim v_72 As Decimal
    Dim v_51A As Decimal
    Dim v_52A As Decimal
    Dim v_53A As Decimal
    Dim v_54A As Decimal
    Dim v_55A As Decimal
    Dim v_56A As Decimal
    Dim v_57A As Decimal
    Dim v_58A As Decimal
    Dim v_59A As Decimal
    Dim v_60A As Decimal
    Dim v_89 As Decimal
    Dim v_91 As Decimal
    Dim v_92 As Decimal
    Dim v_93 As Decimal
    Dim v_127 As Decimal
    Dim v_94 As Decimal
    Dim v_116A As Decimal
    Dim v_97A As Decimal
    Dim v_98A As Decimal
    Dim v_100A As Decimal

    ' The select list holds the group key plus summed columns, each aliased with a tb1_ prefix.
    ' The loop reads every value back by that alias, so renaming an alias means changing the
    ' matching myReader lookup. V_1, V_12, V_23, V_34, V_45, V_61A, V_300, V_56, V_67, V_51A,
    ' V_56A and V_89 are left out on purpose, because those come from the shifted period.
    sql = "select "
    sql += " TCD   as tb1_TCD"
    sql += ",HCD   as tb1_HCD"
    sql += ",区分  as tb1_区分"
    sql += ", sum(V_3) as tb1_V_3"
    sql += ", sum(V_4) as tb1_V_4"
    sql += ", sum(V_5) as tb1_V_5"
    sql += ", sum(V_111) as tb1_V_111"
    sql += ", sum(V_6) as tb1_V_6"
    sql += ", sum(V_14) as tb1_V_14"
    sql += ", sum(V_15) as tb1_V_15"
    sql += ", sum(V_16) as tb1_V_16"
    sql += ", sum(V_113) as tb1_V_113"
    sql += ", sum(V_17) as tb1_V_17"
    sql += ", sum(V_111A) as tb1_V_111A"
    sql += ", sum(V_25) as tb1_V_25"
    sql += ", sum(V_26) as tb1_V_26"
    sql += ", sum(V_27) as tb1_V_27"
    sql += ", sum(V_115) as tb1_V_115"
    sql += ", sum(V_28) as tb1_V_28"
    sql += ", sum(V_112A) as tb1_V_112A"
    sql += ", sum(V_36) as tb1_V_36"
    sql += ", sum(V_37) as tb1_V_37"
    sql += ", sum(V_38) as tb1_V_38"
    sql += ", sum(V_117) as tb1_V_117"
    sql += ", sum(V_39) as tb1_V_39"
    sql += ", sum(V_113A) as tb1_V_113A"
    sql += ", sum(V_47) as tb1_V_47"
    sql += ", sum(V_48) as tb1_V_48"
    sql += ", sum(V_49) as tb1_V_49"
    sql += ", sum(V_119) as tb1_V_119"
    sql += ", sum(V_50) as tb1_V_50"
    sql += ", sum(V_62A) as tb1_V_62A"
    sql += ", sum(V_63A) as tb1_V_63A"
    sql += ", sum(V_64A) as tb1_V_64A"
    sql += ", sum(V_118A) as tb1_V_118A"
    sql += ", sum(V_65A) as tb1_V_65A"
    sql += ", sum(V_114A) as tb1_V_114A"
    sql += ", sum(V_301) as tb1_V_301"
    sql += ", sum(V_302) as tb1_V_302"
    sql += ", sum(V_303) as tb1_V_303"
    sql += ", sum(V_304) as tb1_V_304"
    sql += ", sum(V_305) as tb1_V_305"
    sql += ", sum(V_115A) as tb1_V_115A"
    sql += ", sum(V_58) as tb1_V_58"
    sql += ", sum(V_59) as tb1_V_59"
    sql += ", sum(V_60) as tb1_V_60"
    sql += ", sum(V_121) as tb1_V_121"
    sql += ", sum(V_61) as tb1_V_61"
    sql += ", sum(V_69) as tb1_V_69"
    sql += ", sum(V_70) as tb1_V_70"
    sql += ", sum(V_71) as tb1_V_71"
    sql += ", sum(V_123) as tb1_V_123"
    sql += ", sum(V_72) as tb1_V_72"
    sql += ", sum(V_52A) as tb1_V_52A"
    sql += ", sum(V_53A) as tb1_V_53A"
    sql += ", sum(V_54A) as tb1_V_54A"
    sql += ", sum(V_55A) as tb1_V_55A"
    sql += ", sum(V_57A) as tb1_V_57A"
    sql += ", sum(V_58A) as tb1_V_58A"
    sql += ", sum(V_59A) as tb1_V_59A"
    sql += ", sum(V_60A) as tb1_V_60A"
    sql += ", sum(V_91) as tb1_V_91"
    sql += ", sum(V_92) as tb1_V_92"
    sql += ", sum(V_93) as tb1_V_93"
    sql += ", sum(V_127) as tb1_V_127"
    sql += ", sum(V_94) as tb1_V_94"
    sql += ", sum(V_116A) as tb1_V_116A"
    sql += ", sum(V_100A) as tb1_V_100A"
    sql += " from 別表V as tb1 "
    ' BETWEEN includes both ends. Apostrophes in the month strings are doubled so they stay inside
    ' the quoted literals. g区分 is an Integer and is appended without quotes.
    sql += "  where  tb1.TUKI between  '" & Replace(g開始月, "'", "''") & "' and '" & Replace(g終了月, "'", "''") & "'" _
    & "   and   tb1.区分 =  " & g区分
    ' 区分 is already fixed by the WHERE clause, so in practice each result row is one TCD/HCD pair
    ' within that 区分.
    sql += " group by tcd, hcd, 区分;"

    Try
      ' The reader stays open while the loop runs further Refer2 lookups and per-group updates,
      ' and it is closed only in Finally.
      myReader = db.ExecuteSql2(sql, -1)
      ' If no detail rows fall in the range, nothing is updated, yet the function still returns
      ' True.
      If myReader.HasRows() Then

        Do While (myReader.Read())

          ' DateAdd moves both range ends back one month, so the window keeps its length. For
          ' example, a three-month range from month M to month M+2 becomes M-1 to M+1. The shifted
          ' Date values are turned back into text by default string conversion, and that text is
          ' compared against TUKI. The filter uses the same TCD, HCD and 区分 as the current group.
          v_1 = Refer2("別表V", "sum(V_1)", "TCD = " & myReader("tb1_TCD") & " And " _
                           & "HCD" & " = " & myReader("tb1_HCD") & " And " _
                           & "TUKI" & " >= '" & DateAdd("m", -1, g開始月) & "' And " _
                           & "TUKI" & " <= '" & DateAdd("m", -1, g終了月) & "'" _
                           & " And " & "区分" & " = " & myReader("tb1_区分"), "")

          ' Same one-month-back window and group filter as v_1, applied to column V_12.
          v_12 = Refer2("別表V", "sum(V_12)", "TCD = " & myReader("tb1_TCD") & " And " _
                           & "HCD" & " = " & myReader("tb1_HCD") & " And " _
                           & "TUKI" & " >= '" & DateAdd("m", -1, g開始月) & "' And " _
                           & "TUKI" & " <= '" & DateAdd("m", -1, g終了月) & "'" _
                           & " And " & "区分" & " = " & myReader("tb1_区分"), "")
          v_23 = Refer2("別表V", "sum(V_23)", "TCD = " & myReader("tb1_TCD") & " And " _
                           & "HCD" & " = " & myReader("tb1_HCD") & " And " _
                           & "TUKI" & " >= '" & DateAdd("m", -1, g開始月) & "' And " _
                           & "TUKI" & " <= '" & DateAdd("m", -1, g終了月) & "'" _
                           & " And " & "区分" & " = " & myReader("tb1_区分"), "")
          v_34 = Refer2("別表V", "sum(V_34)", "TCD = " & myReader("tb1_TCD") & " And " _
                           & "HCD" & " = " & myReader("tb1_HCD") & " And " _
                           & "TUKI" & " >= '" & DateAdd("m", -1, g開始月) & "' And " _
                           & "TUKI" & " <= '" & DateAdd("m", -1, g終了月) & "'" _
                           & " And " & "区分" & " = " & myReader("tb1_区分"), "")
          v_45 = Refer2("別表V", "sum(V_45)", "TCD = " & myReader("tb1_TCD") & " And " _
                           & "HCD" & " = " & myReader("tb1_HCD") & " And " _
                           & "TUKI" & " >= '" & DateAdd("m", -1, g開始月) & "' And " _
                           & "TUKI" & " <= '" & DateAdd("m", -1, g終了月) & "'" _
                           & " And " & "区分" & " = " & myReader("tb1_区分"), "")
          v_61A = Refer2("別表V", "sum(V_61A)", "TCD = " & myReader("tb1_TCD") & " And " _
                           & "HCD" & " = " & myReader("tb1_HCD") & " And " _
                           & "TUKI" & " >= '" & DateAdd("m", -1, g開始月) & "' And " _
                           & "TUKI" & " <= '" & DateAdd("m", -1, g終了月) & "'" _
                           & " And " & "区分" & " = " & myReader("tb1_区分"), "")
          ' V_300 belongs with the V_301 to V_305 group that the main query sums for the current
          ' range.
          v_300 = Refer2("別表V", "sum(V_300)", "TCD = " & myReader("tb1_TCD") & " And " _
                                           & "HCD" & " = " & myReader("tb1_HCD") & " And " _
                                           & "TUKI" & " >= '" & DateAdd("m", -1, g開始月) & "' And " _
                                           & "TUKI" & " <= '" & DateAdd("m", -1, g終了月) & "'" _
                                           & " And " & "区分" & " = " & myReader("tb1_区分"), "")
          v_56 = Refer2("別表V", "sum(V_56)", "TCD = " & myReader("tb1_TCD") & " And " _
                           & "HCD" & " = " & myReader("tb1_HCD") & " And " _
                           & "TUKI" & " >= '" & DateAdd("m", -1, g開始月) & "' And " _
                           & "TUKI" & " <= '" & DateAdd("m", -1, g終了月) & "'" _
                           & " And " & "区分" & " = " & myReader("tb1_区分"), "")
          ' V_67 and V_78 are summed over the earlier window separately and then added together.
          ' For example, 7 from V_67 and 3 from V_78 give 10, and that combined 10 is what is
          ' written to V_67.
          v_67 = Refer2("別表V", "sum(V_67)", "TCD = " & myReader("tb1_TCD") & " And " _
                           & "HCD" & " = " & myReader("tb1_HCD") & " And " _
                           & "TUKI" & " >= '" & DateAdd("m", -1, g開始月) & "' And " _
                           & "TUKI" & " <= '" & DateAdd("m", -1, g終了月) & "'" _
                           & " And " & "区分" & " = " & myReader("tb1_区分"), "") + _
                Refer2("別表V", "sum(V_78)", "TCD = " & myReader("tb1_TCD") & " And " _
                           & "HCD" & " = " & myReader("tb1_HCD") & " And " _
                           & "TUKI" & " >= '" & DateAdd("m", -1, g開始月) & "' And " _
                           & "TUKI" & " <= '" & DateAdd("m", -1, g終了月) & "'" _
                           & " And " & "区分" & " = " & myReader("tb1_区分"), "")
          v_51A = Refer2("別表V", "sum(V_51A)", "TCD = " & myReader("tb1_TCD") & " And " _
                           & "HCD" & " = " & myReader("tb1_HCD") & " And " _
                           & "TUKI" & " >= '" & DateAdd("m", -1, g開始月) & "' And " _
                           & "TUKI" & " <= '" & DateAdd("m", -1, g終了月) & "'" _
                           & " And " & "区分" & " = " & myReader("tb1_区分"), "")
          ' V_56A sits between the V_52A to V_55A and V_57A to V_60A columns. Its earlier-period
          ' value is used in the V_91A total.
          v_56A = Refer2("別表V", "sum(V_56A)", "TCD = " & myReader("tb1_TCD") & " And " _
                            & "HCD" & " = " & myReader("tb1_HCD") & " And " _
                            & "TUKI" & " >= '" & DateAdd("m", -1, g開始月) & "' And " _
                            & "TUKI" & " <= '" & DateAdd("m", -1, g終了月) & "'" _
                            & " And " & "区分" & " = " & myReader("tb1_区分"), "")
          v_89 = Refer2("別表V", "sum(V_89)", "TCD = " & myReader("tb1_TCD") & " And " _
                           & "HCD" & " = " & myReader("tb1_HCD") & " And " _
                           & "TUKI" & " >= '" & DateAdd("m", -1, g開始月) & "' And " _
                           & "TUKI" & " <= '" & DateAdd("m", -1, g終了月) & "'" _
                           & " And " & "区分" & " = " & myReader("tb1_区分"), "")
          ' The statement only updates rows; it never inserts. A group whose key has no row in
          ' 別表集V changes nothing.
          sqlu = "UPDATE 別表集V SET "

          ' Each value is appended through string conversion, so the SET list carries the
          ' current-range sums and the shifted-window values as literal text.
          sqlu += " V_1 =  " & v_1
          sqlu += ",V_3 =  " & myReader("tb1_V_3")
          sqlu += ",V_4 =  " & myReader("tb1_V_4")
          sqlu += ",V_5 =  " & myReader("tb1_V_5")
          sqlu += ",V_111 =  " & myReader("tb1_V_111")
          sqlu += ",V_6 =  " & myReader("tb1_V_6")
          sqlu += ",V_12 =  " & v_12
          sqlu += ",V_14 =  " & myReader("tb1_V_14")
          sqlu += ",V_15 =  " & myReader("tb1_V_15")
          sqlu += ",V_16 =  " & myReader("tb1_V_16")
          sqlu += ",V_113 =  " & myReader("tb1_V_113")
          sqlu += ",V_17 =  " & myReader("tb1_V_17")
          sqlu += ",V_111A =  " & myReader("tb1_V_111A")
          sqlu += ",V_23 =  " & v_23
          sqlu += ",V_25 =  " & myReader("tb1_V_25")
          sqlu += ",V_26 =  " & myReader("tb1_V_26")
          sqlu += ",V_27 =  " & myReader("tb1_V_27")
          sqlu += ",V_115 =  " & myReader("tb1_V_115")
          sqlu += ",V_28 =  " & myReader("tb1_V_28")
          sqlu += ",V_112A =  " & myReader("tb1_V_112A")
          sqlu += ",V_34 =  " & v_34
          sqlu += ",V_36 =  " & myReader("tb1_V_36")
          sqlu += ",V_37 =  " & myReader("tb1_V_37")
          sqlu += ",V_38 =  " & myReader("tb1_V_38")
          sqlu += ",V_117 =  " & myReader("tb1_V_117")
          sqlu += ",V_39 =  " & myReader("tb1_V_39")
          sqlu += ",V_113A =  " & myReader("tb1_V_113A")
          sqlu += ",V_45 =  " & v_45
          sqlu += ",V_47 =  " & myReader("tb1_V_47")
          sqlu += ",V_48 =  " & myReader("tb1_V_48")
          sqlu += ",V_49 =  " & myReader("tb1_V_49")
          sqlu += ",V_119 =  " & myReader("tb1_V_119")
          sqlu += ",V_50 =  " & myReader("tb1_V_50")
          sqlu += ",V_61A =  " & v_61A
          sqlu += ",V_62A =  " & myReader("tb1_V_62A")
          sqlu += ",V_63A =  " & myReader("tb1_V_63A")
          sqlu += ",V_64A =  " & myReader("tb1_V_64A")
          sqlu += ",V_118A =  " & myReader("tb1_V_118A")
          sqlu += ",V_65A =  " & myReader("tb1_V_65A")
          sqlu += ",V_114A =  " & myReader("tb1_V_114A")
          sqlu += ",V_300 =  " & v_300
          sqlu += ",V_301 =  " & myReader("tb1_V_301")
          sqlu += ",V_302 =  " & myReader("tb1_V_302")
          sqlu += ",V_303 =  " & myReader("tb1_V_303")
          sqlu += ",V_304 =  " & myReader("tb1_V_304")
          sqlu += ",V_305 =  " & myReader("tb1_V_305")
          sqlu += ",V_115A =  " & myReader("tb1_V_115A")
          sqlu += ",V_56 =  " & v_56
          sqlu += ",V_58 =  " & myReader("tb1_V_58")
          sqlu += ",V_59 =  " & myReader("tb1_V_59")
          sqlu += ",V_60 =  " & myReader("tb1_V_60")
          sqlu += ",V_121 =  " & myReader("tb1_V_121")
          sqlu += ",V_61 =  " & myReader("tb1_V_61")
          sqlu += ",V_67 =  " & v_67
          sqlu += ",V_69 =  " & myReader("tb1_V_69")
          sqlu += ",V_70 =  " & myReader("tb1_V_70")
          sqlu += ",V_71 =  " & myReader("tb1_V_71")
          sqlu += ",V_123 =  " & myReader("tb1_V_123")
          sqlu += ",V_72 =  " & myReader("tb1_V_72")
          sqlu += ",V_51A =  " & v_51A
          sqlu += ",V_52A =  " & myReader("tb1_V_52A")
          sqlu += ",V_53A =  " & myReader("tb1_V_53A")
          sqlu += ",V_54A =  " & myReader("tb1_V_54A")
          sqlu += ",V_55A =  " & myReader("tb1_V_55A")
          sqlu += ",V_56A =  " & v_56A
          sqlu += ",V_57A =  " & myReader("tb1_V_57A")
          sqlu += ",V_58A =  " & myReader("tb1_V_58A")
          sqlu += ",V_59A =  " & myReader("tb1_V_59A")
          sqlu += ",V_60A =  " & myReader("tb1_V_60A")
          sqlu += ",V_89 =  " & v_89
          sqlu += ", V_91 = " & myReader("tb1_V_91")
          sqlu += ", V_92 = " & myReader("tb1_V_92")
          sqlu += ", V_93 = " & myReader("tb1_V_93")
          sqlu += ", V_127 = " & myReader("tb1_V_127")
          sqlu += ", V_94 = " & myReader("tb1_V_94")
          sqlu += ", V_116A = " & myReader("tb1_V_116A")
          ' In Visual Basic, + binds tighter than &, so the twelve earlier-period values are added
          ' as Decimals before the total is appended. For example, v_1 = 10, v_12 = 5 and the rest
          ' 0 gives V_91A = 15.
          sqlu += ", V_91A = " & v_1 + v_12 + v_23 + v_34 + v_45 + v_61A + v_300 + v_56 + v_67 + v_51A + v_56A + v_89
          ' Each V_92A term is the first summed column of one of twelve column groups (V_3, V_14,
          ' V_25 and so on). The Object values from the reader are added late-bound into one
          ' number before concatenation.
          sqlu += ", V_92A = " & myReader("tb1_V_3") + myReader("tb1_V_14") + myReader("tb1_V_25") + myReader("tb1_V_36") _
                               + myReader("tb1_V_47") + myReader("tb1_V_62A") + myReader("tb1_V_301") + myReader("tb1_V_58") _
                               + myReader("tb1_V_69") + myReader("tb1_V_52A") + myReader("tb1_V_57A") + myReader("tb1_V_91")
          ' Follows the same twelve-group pattern as V_92A, using the second column of each group.
          sqlu += ", V_93A = " & myReader("tb1_V_4") + myReader("tb1_V_15") + myReader("tb1_V_26") + myReader("tb1_V_37") _
                               + myReader("tb1_V_48") + myReader("tb1_V_63A") + myReader("tb1_V_302") + myReader("tb1_V_59") _
                               + myReader("tb1_V_70") + myReader("tb1_V_53A") + myReader("tb1_V_58A") + myReader("tb1_V_92")
          ' Follows the same twelve-group pattern, using the third column of each group.
          sqlu += ", V_94A = " & myReader("tb1_V_5") + myReader("tb1_V_16") + myReader("tb1_V_27") + myReader("tb1_V_38") _
                               + myReader("tb1_V_49") + myReader("tb1_V_64A") + myReader("tb1_V_303") + myReader("tb1_V_60") _
                               + myReader("tb1_V_71") + myReader("tb1_V_54A") + myReader("tb1_V_59A") + myReader("tb1_V_93")
          ' Has only ten terms: the V_111-series columns from each group plus V_304. The V_52A and
          ' V_57A groups contribute nothing here.
          sqlu += ", V_95A = " & myReader("tb1_V_111") + myReader("tb1_V_113") + myReader("tb1_V_115") + myReader("tb1_V_117") _
                               + myReader("tb1_V_119") + myReader("tb1_V_118A") + myReader("tb1_V_304") + myReader("tb1_V_121") _
                               + myReader("tb1_V_123") + myReader("tb1_V_127")
          ' Uses the last column of each of the twelve groups, ending with V_94.
          sqlu += ", V_96A = " & myReader("tb1_V_6") + myReader("tb1_V_17") + myReader("tb1_V_28") + myReader("tb1_V_39") _
                               + myReader("tb1_V_50") + myReader("tb1_V_65A") + myReader("tb1_V_305") + myReader("tb1_V_61") _
                               + myReader("tb1_V_72") + myReader("tb1_V_55A") + myReader("tb1_V_60A") + myReader("tb1_V_94")
          ' Adds the six A-suffixed columns V_111A to V_116A from the current-range sums.
          sqlu += ", V_117A = " & myReader("tb1_V_111A") + myReader("tb1_V_112A") + myReader("tb1_V_113A") + myReader("tb1_V_114A") _
                                + myReader("tb1_V_115A") + myReader("tb1_V_116A")
          ' If() evaluates only the branch it picks, so Refer2 is called only when the group's 区分
          ' is 0; any other 区分 writes 0. The window goes back two months, for example M to M+2
          ' becomes M-2 to M.
          sqlu += ", V_97A = " & If(myReader("tb1_区分") = 0, Refer2("別表V", "sum(V_97A)", "TCD = " & myReader("tb1_TCD") & " And " _
                           & "HCD" & " = " & myReader("tb1_HCD") & " And " _
                           & "TUKI" & " >= '" & DateAdd("m", -2, g開始月) & "' And " _
                           & "TUKI" & " <= '" & DateAdd("m", -2, g終了月) & "'" _
                           & " And " & "区分" & " = " & myReader("tb1_区分"), ""), 0)
          ' Follows the same 区分 = 0 condition and two-month-back window as V_97A, for column
          ' V_98A.
          sqlu += ", V_98A = " & If(myReader("tb1_区分") = 0, Refer2("別表V", "sum(V_98A)", "TCD = " & myReader("tb1_TCD") & " And " _
                           & "HCD" & " = " & myReader("tb1_HCD") & " And " _
                           & "TUKI" & " >= '" & DateAdd("m", -2, g開始月) & "' And " _
                           & "TUKI" & " <= '" & DateAdd("m", -2, g終了月) & "'" _
                           & " And " & "区分" & " = " & myReader("tb1_区分"), ""), 0)

          ' V_100A is copied straight from the current-range sum and is not part of any total.
          sqlu += ", V_100A = " & myReader("tb1_V_100A")

          ' The WHERE key repeats the group's own TCD, HCD and 区分, so each reader row updates only
          ' the summary row(s) with that exact key.
          sqlu += " where TCD = " & myReader("tb1_TCD") & " And HCD = " & myReader("tb1_HCD") & " And 区分 = " & myReader("tb1_区分") & ";"
          ' One UPDATE is sent per group row, inside the loop and before the next Read.
          db.ExecuteSql(sqlu, -1)
        Loop

      End If
      集V集計50 = True
      ' Leaves only after the result has been set to True; the Finally block still runs and closes
      ' the reader.
      Exit Function

    Catch ex As Exception
      ' The original exception is kept as the inner exception, and the function name is put in
      ' front of its message. Because of this, a caller never sees a False return from a failure.
      Throw New Exception("集V集計50 " & ex.Message, ex)
    Finally
      ' Runs on both success and failure. The Nothing check covers a failure that happens before
      ' any reader was assigned.
      If myReader IsNot Nothing Then myReader.Dispose()
    End Try

  End Function


End Class
End Namespace
