' Recomputes stored figures in 別表集V for one 区分 by subtracting month figures taken from 別表V. A
' single SELECT joins each 別表集V row to its 別表V rows for April and May. Those rows must fall in the
' requested month range shifted back one month and have a year that differs from their NENDO year,
' and they arrive ordered by TCD and HCD. Running deductions are kept per TCD/HCD pair, and for
' every joined row an UPDATE rewrites sixteen items as the stored value minus the deduction so
' far, plus seven sum columns. Because the deductions only grow within a pair, the last row of
' each pair leaves the full deduction in place.
Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class ClsSumm

    ''' <summary>
    ''' 集V集計72
    ''' </summary>
    ''' <param name="g開始月"></param>
    ''' <param name="g終了月"></param>
    ''' <param name="g区分"></param>
    ''' <returns></returns>
    Function 集V集計72(ByVal g開始月 As String, ByVal g終了月 As String, ByVal g区分 As Integer) As Boolean
        ' Reader over the joined result; it is declared before the Try so the Finally block can
        ' dispose it even when the query itself throws.
        Dim l復期末H As OdbcDataReader = Nothing
        集V集計72 = False
        Dim mSQL As String

        ' Each tb1 column is aliased with a tb1_ prefix and each tb2 column with a tb2_ prefix,
        ' because both tables share names such as TUKI and V_1 and the reader looks values up by
        ' these aliases.
        mSQL = "select "

        mSQL = mSQL & " tb1.NENDO as tb1_NENDO"
        mSQL = mSQL & ",tb1.TUKI as tb1_TUKI"
        mSQL = mSQL & ",tb1.TCD as tb1_TCD"
        mSQL = mSQL & ",tb1.HCD as tb1_HCD"
        mSQL = mSQL & ",tb1.DIV as tb1_DIV"
        mSQL = mSQL & ",tb1.CHKKEY as tb1_CHKKEY"
        mSQL = mSQL & ",tb1.V_1 as tb1_V_1"
        mSQL = mSQL & ",tb1.V_3 as tb1_V_3"
        mSQL = mSQL & ",tb1.V_4 as tb1_V_4"
        mSQL = mSQL & ",tb1.V_5 as tb1_V_5"
        mSQL = mSQL & ",tb1.V_111 as tb1_V_111"
        mSQL = mSQL & ",tb1.V_6 as tb1_V_6"
        mSQL = mSQL & ",tb1.V_12 as tb1_V_12"
        mSQL = mSQL & ",tb1.V_14 as tb1_V_14"
        mSQL = mSQL & ",tb1.V_15 as tb1_V_15"
        mSQL = mSQL & ",tb1.V_16 as tb1_V_16"
        mSQL = mSQL & ",tb1.V_113 as tb1_V_113"
        mSQL = mSQL & ",tb1.V_17 as tb1_V_17"
        mSQL = mSQL & ",tb1.V_111A as tb1_V_111A"
        mSQL = mSQL & ",tb1.V_23 as tb1_V_23"
        mSQL = mSQL & ",tb1.V_25 as tb1_V_25"
        mSQL = mSQL & ",tb1.V_26 as tb1_V_26"
        mSQL = mSQL & ",tb1.V_27 as tb1_V_27"
        mSQL = mSQL & ",tb1.V_115 as tb1_V_115"
        mSQL = mSQL & ",tb1.V_28 as tb1_V_28"
        mSQL = mSQL & ",tb1.V_112A as tb1_V_112A"
        mSQL = mSQL & ",tb1.V_34 as tb1_V_34"
        mSQL = mSQL & ",tb1.V_36 as tb1_V_36"
        mSQL = mSQL & ",tb1.V_37 as tb1_V_37"
        mSQL = mSQL & ",tb1.V_38 as tb1_V_38"
        mSQL = mSQL & ",tb1.V_117 as tb1_V_117"
        mSQL = mSQL & ",tb1.V_39 as tb1_V_39"
        mSQL = mSQL & ",tb1.V_113A as tb1_V_113A"
        mSQL = mSQL & ",tb1.V_45 as tb1_V_45"
        mSQL = mSQL & ",tb1.V_47 as tb1_V_47"
        mSQL = mSQL & ",tb1.V_48 as tb1_V_48"
        mSQL = mSQL & ",tb1.V_49 as tb1_V_49"
        mSQL = mSQL & ",tb1.V_119 as tb1_V_119"
        mSQL = mSQL & ",tb1.V_50 as tb1_V_50"
        mSQL = mSQL & ",tb1.V_61A as tb1_V_61A"
        mSQL = mSQL & ",tb1.V_62A as tb1_V_62A"
        mSQL = mSQL & ",tb1.V_63A as tb1_V_63A"
        mSQL = mSQL & ",tb1.V_64A as tb1_V_64A"
        mSQL = mSQL & ",tb1.V_118A as tb1_V_118A"
        mSQL = mSQL & ",tb1.V_65A as tb1_V_65A"
        mSQL = mSQL & ",tb1.V_114A as tb1_V_114A"
        mSQL = mSQL & ",tb1.V_300 as tb1_V_300"
        mSQL = mSQL & ",tb1.V_301 as tb1_V_301"
        mSQL = mSQL & ",tb1.V_302 as tb1_V_302"
        mSQL = mSQL & ",tb1.V_303 as tb1_V_303"
        mSQL = mSQL & ",tb1.V_304 as tb1_V_304"
        mSQL = mSQL & ",tb1.V_305 as tb1_V_305"
        mSQL = mSQL & ",tb1.V_115A as tb1_V_115A"
        mSQL = mSQL & ",tb1.V_56 as tb1_V_56"
        mSQL = mSQL & ",tb1.V_58 as tb1_V_58"
        mSQL = mSQL & ",tb1.V_59 as tb1_V_59"
        mSQL = mSQL & ",tb1.V_60 as tb1_V_60"
        mSQL = mSQL & ",tb1.V_121 as tb1_V_121"
        mSQL = mSQL & ",tb1.V_61 as tb1_V_61"
        mSQL = mSQL & ",tb1.V_67 as tb1_V_67"
        mSQL = mSQL & ",tb1.V_69 as tb1_V_69"
        mSQL = mSQL & ",tb1.V_70 as tb1_V_70"
        mSQL = mSQL & ",tb1.V_71 as tb1_V_71"
        mSQL = mSQL & ",tb1.V_123 as tb1_V_123"
        mSQL = mSQL & ",tb1.V_72 as tb1_V_72"
        mSQL = mSQL & ",tb1.V_51A as tb1_V_51A"
        mSQL = mSQL & ",tb1.V_52A as tb1_V_52A"
        mSQL = mSQL & ",tb1.V_53A as tb1_V_53A"
        mSQL = mSQL & ",tb1.V_54A as tb1_V_54A"
        mSQL = mSQL & ",tb1.V_55A as tb1_V_55A"
        mSQL = mSQL & ",tb1.V_56A as tb1_V_56A"
        mSQL = mSQL & ",tb1.V_57A as tb1_V_57A"
        mSQL = mSQL & ",tb1.V_58A as tb1_V_58A"
        mSQL = mSQL & ",tb1.V_59A as tb1_V_59A"
        mSQL = mSQL & ",tb1.V_60A as tb1_V_60A"
        mSQL = mSQL & ",tb1.V_121A as tb1_V_121A"
        mSQL = mSQL & ",tb1.V_122A as tb1_V_122A"
        mSQL = mSQL & ",tb1.V_123A as tb1_V_123A"
        mSQL = mSQL & ",tb1.V_124A as tb1_V_124A"
        mSQL = mSQL & ",tb1.V_125A as tb1_V_125A"
        mSQL = mSQL & ",tb1.V_126A as tb1_V_126A"
        mSQL = mSQL & ",tb1.V_127A as tb1_V_127A"
        mSQL = mSQL & ",tb1.V_128A as tb1_V_128A"
        mSQL = mSQL & ",tb1.V_129A as tb1_V_129A"
        mSQL = mSQL & ",tb1.V_130A as tb1_V_130A"
        mSQL = mSQL & ",tb1.V_89 as tb1_V_89"
        mSQL = mSQL & ",tb1.V_91 as tb1_V_91"
        mSQL = mSQL & ",tb1.V_92 as tb1_V_92"
        mSQL = mSQL & ",tb1.V_93 as tb1_V_93"
        mSQL = mSQL & ",tb1.V_127 as tb1_V_127"
        mSQL = mSQL & ",tb1.V_94 as tb1_V_94"
        mSQL = mSQL & ",tb1.V_116A as tb1_V_116A"
        mSQL = mSQL & ",tb1.V_91A as tb1_V_91A"
        mSQL = mSQL & ",tb1.V_92A as tb1_V_92A"
        mSQL = mSQL & ",tb1.V_93A as tb1_V_93A"
        mSQL = mSQL & ",tb1.V_94A as tb1_V_94A"
        mSQL = mSQL & ",tb1.V_95A as tb1_V_95A"
        mSQL = mSQL & ",tb1.V_96A as tb1_V_96A"
        mSQL = mSQL & ",tb1.V_117A as tb1_V_117A"
        mSQL = mSQL & ",tb1.V_97A as tb1_V_97A"
        mSQL = mSQL & ",tb1.V_98A as tb1_V_98A"
        mSQL = mSQL & ",tb1.V_100A as tb1_V_100A"

        ' Only the tb2 items that are later deducted are selected, along with TUKI to tell April
        ' from May and V_78, which is netted against V_67.
        mSQL = mSQL & ",tb2.TUKI as tb2_TUKI"
        mSQL = mSQL & ",tb2.V_1 as tb2_V_1"
        mSQL = mSQL & ",tb2.V_12 as tb2_V_12"
        mSQL = mSQL & ",tb2.V_23 as tb2_V_23"
        mSQL = mSQL & ",tb2.V_34 as tb2_V_34"
        mSQL = mSQL & ",tb2.V_45 as tb2_V_45"
        mSQL = mSQL & ",tb2.V_61A as tb2_V_61A"
        mSQL = mSQL & ",tb2.V_300 as tb2_V_300"
        mSQL = mSQL & ",tb2.V_56 as tb2_V_56"
        mSQL = mSQL & ",tb2.V_67 as tb2_V_67"
        mSQL = mSQL & ",tb2.V_78 as tb2_V_78"
        mSQL = mSQL & ",tb2.V_51A as tb2_V_51A"
        mSQL = mSQL & ",tb2.V_56A as tb2_V_56A"
        mSQL = mSQL & ",tb2.V_121A as tb2_V_121A"
        mSQL = mSQL & ",tb2.V_126A as tb2_V_126A"
        mSQL = mSQL & ",tb2.V_89 as tb2_V_89"
        mSQL = mSQL & ",tb2.V_97A as tb2_V_97A"
        mSQL = mSQL & ",tb2.V_98A as tb2_V_98A"


        mSQL = mSQL & " from 別表集V as tb1"
        ' The join has no month or NENDO condition, so every qualifying 別表V row of a TCD/HCD/区分 is
        ' paired with that pair's 別表集V row and can yield several result rows per pair.
        mSQL = mSQL & " inner join 別表V as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.区分 =  tb2.区分"
        ' Both bounds are moved back one month with DateAdd, which parses the strings as dates;
        ' the resulting Date values are turned back into text by concatenation in the current
        ' culture's format. For example, a start of May and an end of June select TUKI values from
        ' April through May.
        mSQL = mSQL & "  where  tb2.TUKI between '" & DateAdd("m", -1, g開始月) & "' and '" & DateAdd("m", -1, g終了月) & "'" ' 前月含む
        ' Within that range only April and May rows are kept, matching the two cases the loop
        ' distinguishes.
        mSQL = mSQL & " and  (to_char(tb2.TUKI,'MM') = '04' or to_char(tb2.TUKI,'MM') = '05') "
        ' Keeps rows whose TUKI year is not the year of their NENDO, comparing the four-digit
        ' years as text.
        mSQL = mSQL & " and  to_char(tb2.NENDO,'YYYY') <> to_char(tb2.TUKI,'YYYY') " ' 前年度のみ
        ' g区分 is an Integer, so it is joined into the SQL as a bare number; the same value is
        ' reused in the UPDATE's WHERE clause.
        mSQL = mSQL & " and  tb1.区分 =  " & g区分
        ' Sorting by TCD then HCD groups all rows of one pair together, which the key-change reset
        ' in the loop depends on; the order of April and May within a pair is not fixed, but the
        ' final totals do not depend on it.
        mSQL = mSQL & " order by tb1.TCD, tb1.HCD"
        Try

            ' The -1 argument is passed through as given; the reader is consumed forward-only
            ' below while further statements run on the same db object.
            l復期末H = db.ExecuteSql2(mSQL, -1)
            ' With no matching rows nothing is updated and the function still returns True.
            If l復期末H.HasRows = True Then

                Dim T月 As String
                ' WK1 items hold the running deductions for the current TCD/HCD pair and survive
                ' across loop passes.
                Dim WK1_1, WK1_12, WK1_23, WK1_34, WK1_45, WK1_61A, WK1_300, WK1_56, WK1_67, WK1_51A, WK1_56A, WK1_121A, WK1_126A, WK1_89, WK1_97A, WK1_98A As Decimal
                ' WK2 items hold the values written back for the current row, recalculated from
                ' scratch on every pass.
                Dim WK2_1, WK2_3, WK2_4, WK2_5, WK2_111, WK2_6, WK2_12, WK2_14, WK2_15, WK2_16, WK2_113, WK2_17, WK2_111A, WK2_23, WK2_25, WK2_26 As Decimal
                Dim WK2_27, WK2_115, WK2_28, WK2_112A, WK2_34, WK2_36, WK2_37, WK2_38, WK2_117, WK2_39, WK2_113A, WK2_45, WK2_47, WK2_48, WK2_49 As Decimal
                Dim WK2_119, WK2_50, WK2_61A, WK2_62A, WK2_63A, WK2_64A, WK2_118A, WK2_65A, WK2_114A, WK2_300, WK2_301, WK2_302, WK2_303, WK2_304 As Decimal
                Dim WK2_305, WK2_115A, WK2_56, WK2_58, WK2_59, WK2_60, WK2_121, WK2_61, WK2_67, WK2_69, WK2_70, WK2_71, WK2_123, WK2_72 As Decimal
                Dim WK2_51A, WK2_52A, WK2_53A, WK2_54A, WK2_55A, WK2_56A, WK2_57A, WK2_58A, WK2_59A, WK2_60A, WK2_121A, WK2_122A, WK2_123A As Decimal
                Dim WK2_124A, WK2_125A, WK2_126A, WK2_127A, WK2_128A, WK2_129A, WK2_130A, WK2_89, WK2_91, WK2_92, WK2_93, WK2_127, WK2_94, WK2_116A As Decimal
                Dim WK2_97A, WK2_98A As Decimal
                ' Starts as Nothing so the first row always differs from it and triggers the
                ' reset.
                Dim 前キー As String = Nothing
                Dim 今キー As String


                Dim mUPDATE As String

                Do Until l復期末H.Read = False
                    ' Takes two characters starting at index 5 of the TUKI text as the month. A
                    ' value shaped like year, separator, month (for example "2024/05/01") gives
                    ' "05"; any other text layout would yield a different substring.
                    T月 = l復期末H.Item("tb2_TUKI").ToString.Substring(5, 2)
                    ' The WK1 totals are declared outside the loop, start again at each new
                    ' TCD/HCD pair and grow across the rows of that pair. Most items add only May
                    ' rows, while V_97A and V_98A add both April and May rows.
                    今キー = l復期末H.Item("tb1_TCD").ToString & "," & l復期末H.Item("tb1_HCD").ToString
                    ' The key joins TCD and HCD with a comma so that the pair compares as one
                    ' string.
                    If 今キー <> 前キー Then
                        WK1_1 = 0 : WK1_12 = 0 : WK1_23 = 0 : WK1_34 = 0 : WK1_45 = 0 : WK1_61A = 0 : WK1_300 = 0 : WK1_56 = 0
                        WK1_67 = 0 : WK1_51A = 0 : WK1_56A = 0 : WK1_121A = 0 : WK1_126A = 0 : WK1_89 = 0 : WK1_97A = 0 : WK1_98A = 0
                        前キー = 今キー
                    End If
                    ' Reader items are Object, so these additions rely on late binding to produce
                    ' Decimal values; a DBNull in any added column raises an exception that the
                    ' Catch below rewraps.
                    WK1_1 = If(T月 = "05", WK1_1 + l復期末H.Item("tb2_V_1"), WK1_1)
                    WK1_12 = If(T月 = "05", WK1_12 + l復期末H.Item("tb2_V_12"), WK1_12)
                    WK1_23 = If(T月 = "05", WK1_23 + l復期末H.Item("tb2_V_23"), WK1_23)
                    WK1_34 = If(T月 = "05", WK1_34 + l復期末H.Item("tb2_V_34"), WK1_34)
                    WK1_45 = If(T月 = "05", WK1_45 + l復期末H.Item("tb2_V_45"), WK1_45)
                    WK1_61A = If(T月 = "05", WK1_61A + l復期末H.Item("tb2_V_61A"), WK1_61A)
                    WK1_300 = If(T月 = "05", WK1_300 + l復期末H.Item("tb2_V_300"), WK1_300)
                    WK1_56 = If(T月 = "05", WK1_56 + l復期末H.Item("tb2_V_56"), WK1_56)
                    ' This item deducts the difference V_67 minus V_78 instead of a single column.
                    ' For example, May values of 30 and 12 add 18 to the deduction.
                    WK1_67 = If(T月 = "05", WK1_67 + (l復期末H.Item("tb2_V_67") - l復期末H.Item("tb2_V_78")), WK1_67)
                    WK1_51A = If(T月 = "05", WK1_51A + l復期末H.Item("tb2_V_51A"), WK1_51A)
                    WK1_56A = If(T月 = "05", WK1_56A + l復期末H.Item("tb2_V_56A"), WK1_56A)
                    WK1_121A = If(T月 = "05", WK1_121A + l復期末H.Item("tb2_V_121A"), WK1_121A)
                    WK1_126A = If(T月 = "05", WK1_126A + l復期末H.Item("tb2_V_126A"), WK1_126A)
                    WK1_89 = If(T月 = "05", WK1_89 + l復期末H.Item("tb2_V_89"), WK1_89)
                    ' These two items are added on every row regardless of month, so April rows
                    ' count as well.
                    WK1_97A = WK1_97A + l復期末H.Item("tb2_V_97A")
                    WK1_98A = WK1_98A + l復期末H.Item("tb2_V_98A")

                    ' Each deducted item is the tb1 value carried on the current row minus the
                    ' running total, not the already-updated stored value, so repeated updates for
                    ' one pair do not compound. For example, tb1 V_1 = 100 with a May V_1 of 5
                    ' writes 95. With an April V_97A of 10 and a May V_97A of 20 against tb1 V_97A
                    ' = 50, the April row writes 40 and the May row writes 20.
                    WK2_1 = l復期末H.Item("tb1_V_1") - WK1_1
                    ' Items that are not deducted are copied unchanged; they are only needed for
                    ' the derived sums below.
                    WK2_3 = l復期末H.Item("tb1_V_3")
                    WK2_4 = l復期末H.Item("tb1_V_4")
                    WK2_5 = l復期末H.Item("tb1_V_5")
                    WK2_111 = l復期末H.Item("tb1_V_111")
                    WK2_6 = l復期末H.Item("tb1_V_6")
                    WK2_12 = l復期末H.Item("tb1_V_12") - WK1_12
                    WK2_14 = l復期末H.Item("tb1_V_14")
                    WK2_15 = l復期末H.Item("tb1_V_15")
                    WK2_16 = l復期末H.Item("tb1_V_16")
                    WK2_113 = l復期末H.Item("tb1_V_113")
                    WK2_17 = l復期末H.Item("tb1_V_17")
                    WK2_111A = l復期末H.Item("tb1_V_111A")
                    WK2_23 = l復期末H.Item("tb1_V_23") - WK1_23
                    WK2_25 = l復期末H.Item("tb1_V_25")
                    WK2_26 = l復期末H.Item("tb1_V_26")
                    WK2_27 = l復期末H.Item("tb1_V_27")
                    WK2_115 = l復期末H.Item("tb1_V_115")
                    WK2_28 = l復期末H.Item("tb1_V_28")
                    WK2_112A = l復期末H.Item("tb1_V_112A")
                    WK2_34 = l復期末H.Item("tb1_V_34") - WK1_34
                    WK2_36 = l復期末H.Item("tb1_V_36")
                    WK2_37 = l復期末H.Item("tb1_V_37")
                    WK2_38 = l復期末H.Item("tb1_V_38")
                    WK2_117 = l復期末H.Item("tb1_V_117")
                    WK2_39 = l復期末H.Item("tb1_V_39")
                    WK2_113A = l復期末H.Item("tb1_V_113A")
                    WK2_45 = l復期末H.Item("tb1_V_45") - WK1_45
                    WK2_47 = l復期末H.Item("tb1_V_47")
                    WK2_48 = l復期末H.Item("tb1_V_48")
                    WK2_49 = l復期末H.Item("tb1_V_49")
                    WK2_119 = l復期末H.Item("tb1_V_119")
                    WK2_50 = l復期末H.Item("tb1_V_50")
                    WK2_61A = l復期末H.Item("tb1_V_61A") - WK1_61A
                    WK2_62A = l復期末H.Item("tb1_V_62A")
                    WK2_63A = l復期末H.Item("tb1_V_63A")
                    WK2_64A = l復期末H.Item("tb1_V_64A")
                    WK2_118A = l復期末H.Item("tb1_V_118A")
                    WK2_65A = l復期末H.Item("tb1_V_65A")
                    WK2_114A = l復期末H.Item("tb1_V_114A")
                    WK2_300 = l復期末H.Item("tb1_V_300") - WK1_300
                    WK2_301 = l復期末H.Item("tb1_V_301")
                    WK2_302 = l復期末H.Item("tb1_V_302")
                    WK2_303 = l復期末H.Item("tb1_V_303")
                    WK2_304 = l復期末H.Item("tb1_V_304")
                    WK2_305 = l復期末H.Item("tb1_V_305")
                    WK2_115A = l復期末H.Item("tb1_V_115A")
                    WK2_56 = l復期末H.Item("tb1_V_56") - WK1_56
                    WK2_58 = l復期末H.Item("tb1_V_58")
                    WK2_59 = l復期末H.Item("tb1_V_59")
                    WK2_60 = l復期末H.Item("tb1_V_60")
                    WK2_121 = l復期末H.Item("tb1_V_121")
                    WK2_61 = l復期末H.Item("tb1_V_61")
                    WK2_67 = l復期末H.Item("tb1_V_67") - WK1_67
                    WK2_69 = l復期末H.Item("tb1_V_69")
                    WK2_70 = l復期末H.Item("tb1_V_70")
                    WK2_71 = l復期末H.Item("tb1_V_71")
                    WK2_123 = l復期末H.Item("tb1_V_123")
                    WK2_72 = l復期末H.Item("tb1_V_72")
                    WK2_51A = l復期末H.Item("tb1_V_51A") - WK1_51A
                    WK2_52A = l復期末H.Item("tb1_V_52A")
                    WK2_53A = l復期末H.Item("tb1_V_53A")
                    WK2_54A = l復期末H.Item("tb1_V_54A")
                    WK2_55A = l復期末H.Item("tb1_V_55A")
                    WK2_56A = l復期末H.Item("tb1_V_56A") - WK1_56A
                    WK2_57A = l復期末H.Item("tb1_V_57A")
                    WK2_58A = l復期末H.Item("tb1_V_58A")
                    WK2_59A = l復期末H.Item("tb1_V_59A")
                    WK2_60A = l復期末H.Item("tb1_V_60A")
                    WK2_121A = l復期末H.Item("tb1_V_121A") - WK1_121A
                    WK2_122A = l復期末H.Item("tb1_V_122A")
                    WK2_123A = l復期末H.Item("tb1_V_123A")
                    WK2_124A = l復期末H.Item("tb1_V_124A")
                    WK2_125A = l復期末H.Item("tb1_V_125A")
                    WK2_126A = l復期末H.Item("tb1_V_126A") - WK1_126A
                    WK2_127A = l復期末H.Item("tb1_V_127A")
                    WK2_128A = l復期末H.Item("tb1_V_128A")
                    WK2_129A = l復期末H.Item("tb1_V_129A")
                    WK2_130A = l復期末H.Item("tb1_V_130A")
                    WK2_89 = l復期末H.Item("tb1_V_89") - WK1_89
                    WK2_91 = l復期末H.Item("tb1_V_91")
                    WK2_92 = l復期末H.Item("tb1_V_92")
                    WK2_93 = l復期末H.Item("tb1_V_93")
                    WK2_127 = l復期末H.Item("tb1_V_127")
                    WK2_94 = l復期末H.Item("tb1_V_94")
                    WK2_116A = l復期末H.Item("tb1_V_116A")
                    WK2_97A = l復期末H.Item("tb1_V_97A") - WK1_97A
                    WK2_98A = l復期末H.Item("tb1_V_98A") - WK1_98A


                    ' One UPDATE is built and run per joined row, so a pair with both an April and
                    ' a May row is written twice, and the second write holds the full deduction.
                    mUPDATE = "UPDATE 別表集V SET "
                    mUPDATE = mUPDATE & " V_1 =  " & WK2_1
                    mUPDATE = mUPDATE & ",V_12 =  " & WK2_12
                    mUPDATE = mUPDATE & ",V_23 =  " & WK2_23
                    mUPDATE = mUPDATE & ",V_34 =  " & WK2_34
                    mUPDATE = mUPDATE & ",V_45 =  " & WK2_45
                    mUPDATE = mUPDATE & ",V_61A =  " & WK2_61A
                    mUPDATE = mUPDATE & ",V_300 =  " & WK2_300
                    mUPDATE = mUPDATE & ",V_56 =  " & WK2_56

                    mUPDATE = mUPDATE & ",V_67 =  " & WK2_67
                    mUPDATE = mUPDATE & ",V_51A =  " & WK2_51A
                    mUPDATE = mUPDATE & ",V_56A =  " & WK2_56A
                    mUPDATE = mUPDATE & ",V_121A =  " & WK2_121A
                    mUPDATE = mUPDATE & ",V_126A =  " & WK2_126A
                    mUPDATE = mUPDATE & ",V_89 =  " & WK2_89
                    ' Because + binds tighter than &, the fourteen values are summed as Decimals
                    ' first and then appended as text. V_91A totals the fourteen deducted items,
                    ' so it reflects the deduction too.
                    mUPDATE = mUPDATE & ",V_91A =  " & WK2_1 + WK2_12 + WK2_23 + WK2_34 + WK2_45 + WK2_61A + WK2_300 + WK2_56 + WK2_67 + WK2_51A + WK2_56A + WK2_121A + WK2_126A + WK2_89
                    ' V_92A through V_94A and V_96A each sum fourteen copied items that follow the
                    ' same column pattern as V_91A, so they only change if the stored items
                    ' change.
                    mUPDATE = mUPDATE & ",V_92A =  " & WK2_3 + WK2_14 + WK2_25 + WK2_36 + WK2_47 + WK2_62A + WK2_301 + WK2_58 + WK2_69 + WK2_52A + WK2_57A + WK2_122A + WK2_127A + WK2_91
                    mUPDATE = mUPDATE & ",V_93A =  " & WK2_4 + WK2_15 + WK2_26 + WK2_37 + WK2_48 + WK2_63A + WK2_302 + WK2_59 + WK2_70 + WK2_53A + WK2_58A + WK2_123A + WK2_128A + WK2_92
                    mUPDATE = mUPDATE & ",V_94A =  " & WK2_5 + WK2_16 + WK2_27 + WK2_38 + WK2_49 + WK2_64A + WK2_303 + WK2_60 + WK2_71 + WK2_54A + WK2_59A + WK2_124A + WK2_129A + WK2_93
                    ' V_95A adds ten items from the V_1xx group together with V_304.
                    mUPDATE = mUPDATE & ",V_95A =  " & WK2_111 + WK2_113 + WK2_115 + WK2_117 + WK2_119 + WK2_118A + WK2_304 + WK2_121 + WK2_123 + WK2_127
                    mUPDATE = mUPDATE & ",V_96A =  " & WK2_6 + WK2_17 + WK2_28 + WK2_39 + WK2_50 + WK2_65A + WK2_305 + WK2_61 + WK2_72 + WK2_55A + WK2_60A + WK2_125A + WK2_130A + WK2_94
                    ' V_117A totals the six A-suffixed items from V_111A to V_116A.
                    mUPDATE = mUPDATE & ",V_117A =  " & WK2_111A + WK2_112A + WK2_113A + WK2_114A + WK2_115A + WK2_116A
                    ' V_97A and V_98A are written directly, not folded into any of the sums.
                    mUPDATE = mUPDATE & ",V_97A =  " & WK2_97A
                    mUPDATE = mUPDATE & ",V_98A =  " & WK2_98A

                    ' TCD and HCD values are inserted unquoted, as they came from the reader, and
                    ' the statement targets every 別表集V row of that pair and 区分.
                    mUPDATE = mUPDATE & " where TCD = " & l復期末H.Item("tb1_TCD") & " And HCD = " & l復期末H.Item("tb1_HCD") & " And 区分 = " & g区分 & ";"

                    ' Each UPDATE runs on its own as soon as it is built; this method opens no
                    ' transaction, so updates already run stay in place if a later row fails.
                    db.ExecuteSql(mUPDATE, -1)
                Loop

            End If
            集V集計72 = True
        Catch ex As Exception
            ' Any failure, from the query, value conversion or an UPDATE, is rethrown with the
            ' method name in front of the message and the original kept as the inner exception.
            Throw New Exception("集V集計72 " & ex.Message, ex)
        Finally
            ' The reader is disposed on every path; it is still Nothing here only if the query
            ' call itself failed.
            If l復期末H IsNot Nothing Then
                l復期末H.Dispose()
            End If
        End Try
    End Function


End Class
End Namespace
