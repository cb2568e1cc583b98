' Recalculates the 別表集V rows for one 区分 by subtracting matching 別表V detail amounts. The detail
' rows must fall in the given month range, in month 04 or 05, with NENDO and TUKI in the same
' year. A single query joins the two tables and sorts by TCD and HCD. The loop keeps per-key
' running totals of the detail columns, resetting them whenever the TCD|HCD key changes. For every
' joined row it builds an UPDATE that writes each adjusted column plus the cross-column totals
' V_91A to V_96A, V_117A and V_100A. The result is True when every row has been processed, and any
' failure comes out as a wrapped exception.
Option Explicit On
Imports System.Data.SqlClient
Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class ClsSumm
#Region "集V集計"
    ''' <summary>
    ''' g開始月 and g終了月 are placed inside quoted literals as the bounds of tb2.TUKI, so they must be
    ''' text the database can compare with TUKI. g区分 filters the query and is repeated in every
    ''' UPDATE, so only rows of that 区分 are read or written. The function either returns True or
    ''' throws; it has no path that returns False.
    ''' </summary>
    Function 集V集計51(g開始月 As String, g終了月 As String, g区分 As Integer) As Boolean

        ' Declared outside the Try so the Finally block can dispose it even when the query or an
        ' update fails partway through the loop.
        Dim dr As OdbcDataReader = Nothing
        ' Stays False unless the whole read-and-update loop finishes. Because the Catch block
        ' always rethrows, a caller never actually receives the False value.
        Dim flg As Boolean = False
        ' Every selected column gets a tb1_ or tb2_ alias because both tables carry columns with
        ' the same names, such as V_3. The loop reads values only by these aliases, so renaming an
        ' alias here means changing the matching dr.Item lookup as well.
        Dim s As String = "Select "
        s &= " tb1.NENDO As tb1_NENDO"
        s &= ", tb1.TUKI As tb1_TUKI"
        s &= ", tb1.TCD As tb1_TCD"
        s &= ", tb1.HCD As tb1_HCD"
        s &= ", tb1.DIV As tb1_DIV"
        s &= ", tb1.CHKKEY As tb1_CHKKEY"
        s &= ", tb1.V_1 As tb1_V_1"
        s &= ", tb1.V_3 As tb1_V_3"
        s &= ", tb1.V_4 As tb1_V_4"
        s &= ", tb1.V_5 As tb1_V_5"
        s &= ", tb1.V_111 As tb1_V_111"
        s &= ", tb1.V_6 As tb1_V_6"
        s &= ", tb1.V_12 As tb1_V_12"
        s &= ", tb1.V_14 As tb1_V_14"
        s &= ", tb1.V_15 As tb1_V_15"
        s &= ", tb1.V_16 As tb1_V_16"
        s &= ", tb1.V_113 As tb1_V_113"
        s &= ", tb1.V_17 As tb1_V_17"
        s &= ", tb1.V_111A As tb1_V_111A"
        s &= ", tb1.V_23 As tb1_V_23"
        s &= ", tb1.V_25 As tb1_V_25"
        s &= ", tb1.V_26 As tb1_V_26"
        s &= ", tb1.V_27 As tb1_V_27"
        s &= ", tb1.V_115 As tb1_V_115"
        s &= ", tb1.V_28 As tb1_V_28"
        s &= ", tb1.V_112A As tb1_V_112A"
        s &= ", tb1.V_34 As tb1_V_34"
        s &= ", tb1.V_36 As tb1_V_36"
        s &= ", tb1.V_37 As tb1_V_37"
        s &= ", tb1.V_38 As tb1_V_38"
        s &= ", tb1.V_117 As tb1_V_117"
        s &= ", tb1.V_39 As tb1_V_39"
        s &= ", tb1.V_113A As tb1_V_113A"
        s &= ", tb1.V_45 As tb1_V_45"
        s &= ", tb1.V_47 As tb1_V_47"
        s &= ", tb1.V_48 As tb1_V_48"
        s &= ", tb1.V_49 As tb1_V_49"
        s &= ", tb1.V_119 As tb1_V_119"
        s &= ", tb1.V_50 As tb1_V_50"
        s &= ", tb1.V_61A As tb1_V_61A"
        s &= ", tb1.V_62A As tb1_V_62A"
        s &= ", tb1.V_63A As tb1_V_63A"
        s &= ", tb1.V_64A As tb1_V_64A"
        s &= ", tb1.V_118A As tb1_V_118A"
        s &= ", tb1.V_65A As tb1_V_65A"
        s &= ", tb1.V_114A As tb1_V_114A"
        s &= ", tb1.V_300 As tb1_V_300"
        s &= ", tb1.V_301 As tb1_V_301"
        s &= ", tb1.V_302 As tb1_V_302"
        s &= ", tb1.V_303 As tb1_V_303"
        s &= ", tb1.V_304 As tb1_V_304"
        s &= ", tb1.V_305 As tb1_V_305"
        s &= ", tb1.V_115A As tb1_V_115A"
        s &= ", tb1.V_56 As tb1_V_56"
        s &= ", tb1.V_58 As tb1_V_58"
        s &= ", tb1.V_59 As tb1_V_59"
        s &= ", tb1.V_60 As tb1_V_60"
        s &= ", tb1.V_121 As tb1_V_121"
        s &= ", tb1.V_61 As tb1_V_61"
        s &= ", tb1.V_67 As tb1_V_67"
        s &= ", tb1.V_69 As tb1_V_69"
        s &= ", tb1.V_70 As tb1_V_70"
        s &= ", tb1.V_71 As tb1_V_71"
        s &= ", tb1.V_123 As tb1_V_123"
        s &= ", tb1.V_72 As tb1_V_72"
        s &= ", tb1.V_51A As tb1_V_51A"
        s &= ", tb1.V_52A As tb1_V_52A"
        s &= ", tb1.V_53A As tb1_V_53A"
        s &= ", tb1.V_54A As tb1_V_54A"
        s &= ", tb1.V_55A As tb1_V_55A"
        s &= ", tb1.V_56A As tb1_V_56A"
        s &= ", tb1.V_57A As tb1_V_57A"
        s &= ", tb1.V_58A As tb1_V_58A"
        s &= ", tb1.V_59A As tb1_V_59A"
        s &= ", tb1.V_60A As tb1_V_60A"
        s &= ", tb1.V_89 As tb1_V_89"
        s &= ", tb1.V_91 As tb1_V_91"
        s &= ", tb1.V_92 As tb1_V_92"
        s &= ", tb1.V_93 As tb1_V_93"
        s &= ", tb1.V_127 As tb1_V_127"
        s &= ", tb1.V_94 As tb1_V_94"
        s &= ", tb1.V_116A As tb1_V_116A"
        s &= ", tb1.V_91A As tb1_V_91A"
        s &= ", tb1.V_92A As tb1_V_92A"
        s &= ", tb1.V_93A As tb1_V_93A"
        s &= ", tb1.V_94A As tb1_V_94A"
        s &= ", tb1.V_95A As tb1_V_95A"
        s &= ", tb1.V_96A As tb1_V_96A"
        s &= ", tb1.V_117A As tb1_V_117A"
        s &= ", tb1.V_97A As tb1_V_97A"
        s &= ", tb1.V_98A As tb1_V_98A"
        s &= ", tb1.V_100A As tb1_V_100A"
        ' The tb2 columns are the detail amounts that are accumulated and subtracted. V_80, V_81,
        ' V_82, V_125 and V_83 have no tb1 counterpart and are only used as reductions of V_69,
        ' V_70, V_71, V_123 and V_72.
        s &= ", tb2.V_3 As tb2_V_3"
        s &= ", tb2.V_4 As tb2_V_4"
        s &= ", tb2.V_5 As tb2_V_5"
        s &= ", tb2.V_111 As tb2_V_111"
        s &= ", tb2.V_6 As tb2_V_6"
        s &= ", tb2.V_14 As tb2_V_14"
        s &= ", tb2.V_15 As tb2_V_15"
        s &= ", tb2.V_16 As tb2_V_16"
        s &= ", tb2.V_113 As tb2_V_113"
        s &= ", tb2.V_17 As tb2_V_17"
        s &= ", tb2.V_111A As tb2_V_111A"
        s &= ", tb2.V_25 As tb2_V_25"
        s &= ", tb2.V_26 As tb2_V_26"
        s &= ", tb2.V_27 As tb2_V_27"
        s &= ", tb2.V_115 As tb2_V_115"
        s &= ", tb2.V_28 As tb2_V_28"
        s &= ", tb2.V_112A As tb2_V_112A"
        s &= ", tb2.V_36 As tb2_V_36"
        s &= ", tb2.V_37 As tb2_V_37"
        s &= ", tb2.V_38 As tb2_V_38"
        s &= ", tb2.V_117 As tb2_V_117"
        s &= ", tb2.V_39 As tb2_V_39"
        s &= ", tb2.V_113A As tb2_V_113A"
        s &= ", tb2.V_47 As tb2_V_47"
        s &= ", tb2.V_48 As tb2_V_48"
        s &= ", tb2.V_49 As tb2_V_49"
        s &= ", tb2.V_119 As tb2_V_119"
        s &= ", tb2.V_50 As tb2_V_50"
        s &= ", tb2.V_62A As tb2_V_62A"
        s &= ", tb2.V_63A As tb2_V_63A"
        s &= ", tb2.V_64A As tb2_V_64A"
        s &= ", tb2.V_118A As tb2_V_118A"
        s &= ", tb2.V_65A As tb2_V_65A"
        s &= ", tb2.V_114A As tb2_V_114A"
        s &= ", tb2.V_301 As tb2_V_301"
        s &= ", tb2.V_302 As tb2_V_302"
        s &= ", tb2.V_303 As tb2_V_303"
        s &= ", tb2.V_304 As tb2_V_304"
        s &= ", tb2.V_305 As tb2_V_305"
        s &= ", tb2.V_115A As tb2_V_115A"
        s &= ", tb2.V_58 As tb2_V_58"
        s &= ", tb2.V_59 As tb2_V_59"
        s &= ", tb2.V_60 As tb2_V_60"
        s &= ", tb2.V_121 As tb2_V_121"
        s &= ", tb2.V_61 As tb2_V_61"
        s &= ", tb2.V_69 As tb2_V_69"
        s &= ", tb2.V_80 As tb2_V_80"
        s &= ", tb2.V_70 As tb2_V_70"
        s &= ", tb2.V_81 As tb2_V_81"
        s &= ", tb2.V_71 As tb2_V_71"
        s &= ", tb2.V_82 As tb2_V_82"
        s &= ", tb2.V_123 As tb2_V_123"
        s &= ", tb2.V_125 As tb2_V_125"
        s &= ", tb2.V_72 As tb2_V_72"
        s &= ", tb2.V_83 As tb2_V_83"
        s &= ", tb2.V_52A As tb2_V_52A"
        s &= ", tb2.V_53A As tb2_V_53A"
        s &= ", tb2.V_54A As tb2_V_54A"
        s &= ", tb2.V_55A As tb2_V_55A"
        s &= ", tb2.V_57A As tb2_V_57A"
        s &= ", tb2.V_58A As tb2_V_58A"
        s &= ", tb2.V_59A As tb2_V_59A"
        s &= ", tb2.V_60A As tb2_V_60A"
        s &= ", tb2.V_91 As tb2_V_91"
        s &= ", tb2.V_92 As tb2_V_92"
        s &= ", tb2.V_93 As tb2_V_93"
        s &= ", tb2.V_127 As tb2_V_127"
        s &= ", tb2.V_94 As tb2_V_94"
        s &= ", tb2.V_116A As tb2_V_116A"
        s &= ", tb2.V_100A as tb2_V_100A"
        s &= " from 別表集V as tb1"
        ' The join key is TCD, HCD and 区分. A tb1 row with no qualifying tb2 row is not returned at
        ' all, so it receives no update and keeps its stored values.
        s &= " inner join 別表V as tb2 on tb1.TCD =  tb2.TCD And tb1.HCD =  tb2.HCD And tb1.区分 =  tb2.区分"
        ' Single quotes in the month arguments are doubled before being embedded, so a quote
        ' cannot end the literal early. Beyond the range, a tb2 row must have a TUKI month of 04
        ' or 05 and share its year with NENDO; rows from other months inside the range are
        ' ignored.
        s &= "  where  tb2.TUKI between '" & Replace(g開始月, "'", "''") & "' and '" & Replace(g終了月, "'", "''") & "' and  (to_char(tb2.TUKI,'MM') = '04' or to_char(tb2.TUKI,'MM') = '05')  and  to_char(tb2.NENDO,'YYYY') = to_char(tb2.TUKI,'YYYY')"
        ' Only tb1.区分 is filtered here, but the join condition forces tb2.区分 to the same value.
        s &= "  and  tb1.区分 =  " & g区分
        ' The key-break logic depends on this sort. Rows of one TCD/HCD must arrive together, or a
        ' key that reappears later would have its totals reset and then be overwritten with a
        ' partial result.
        s &= " order by tb1.TCD, tb1.HCD"

        ' These totals are reset whenever TCD or HCD changes. Each row therefore subtracts the sum
        ' over that key's joined rows read so far, not only its own detail row. For example, if
        ' two rows have detail V_3 of 10 and 20, the first update subtracts 10 and the second
        ' subtracts 30.
        Dim w_V_3 As Decimal = 0
        Dim w_V_4 As Decimal = 0
        Dim w_V_5 As Decimal = 0
        Dim w_V_111 As Decimal = 0
        Dim w_V_6 As Decimal = 0
        Dim w_V_14 As Decimal = 0
        Dim w_V_15 As Decimal = 0
        Dim w_V_16 As Decimal = 0
        Dim w_V_113 As Decimal = 0
        Dim w_V_17 As Decimal = 0
        Dim w_V_111A As Decimal = 0
        Dim w_V_25 As Decimal = 0
        Dim w_V_26 As Decimal = 0
        Dim w_V_27 As Decimal = 0
        Dim w_V_115 As Decimal = 0
        Dim w_V_28 As Decimal = 0
        Dim w_V_112A As Decimal = 0
        Dim w_V_36 As Decimal = 0
        Dim w_V_37 As Decimal = 0
        Dim w_V_38 As Decimal = 0
        Dim w_V_117 As Decimal = 0
        Dim w_V_39 As Decimal = 0
        Dim w_V_113A As Decimal = 0
        Dim w_V_47 As Decimal = 0
        Dim w_V_48 As Decimal = 0
        Dim w_V_49 As Decimal = 0
        Dim w_V_119 As Decimal = 0
        Dim w_V_50 As Decimal = 0
        Dim w_V_62A As Decimal = 0
        Dim w_V_63A As Decimal = 0
        Dim w_V_64A As Decimal = 0
        Dim w_V_118A As Decimal = 0
        Dim w_V_65A As Decimal = 0
        Dim w_V_114A As Decimal = 0
        Dim w_V_301 As Decimal = 0
        Dim w_V_302 As Decimal = 0
        Dim w_V_303 As Decimal = 0
        Dim w_V_304 As Decimal = 0
        Dim w_V_305 As Decimal = 0
        Dim w_V_115A As Decimal = 0
        Dim w_V_58 As Decimal = 0
        Dim w_V_59 As Decimal = 0
        Dim w_V_60 As Decimal = 0
        Dim w_V_121 As Decimal = 0
        Dim w_V_61 As Decimal = 0
        Dim w_V_69 As Decimal = 0
        Dim w_V_70 As Decimal = 0
        Dim w_V_71 As Decimal = 0
        Dim w_V_123 As Decimal = 0
        Dim w_V_72 As Decimal = 0
        Dim w_V_52A As Decimal = 0
        Dim w_V_53A As Decimal = 0
        Dim w_V_54A As Decimal = 0
        Dim w_V_55A As Decimal = 0
        Dim w_V_57A As Decimal = 0
        Dim w_V_58A As Decimal = 0
        Dim w_V_59A As Decimal = 0
        Dim w_V_60A As Decimal = 0
        Dim w_V_91 As Decimal = 0
        Dim w_V_92 As Decimal = 0
        Dim w_V_93 As Decimal = 0
        Dim w_V_127 As Decimal = 0
        Dim w_V_94 As Decimal = 0
        Dim w_V_116A As Decimal = 0
        Dim w_V_100A As Decimal = 0
        ' Starts as Nothing so the first row always counts as a key change, because every real key
        ' contains the "|" separator.
        Dim w_前key As String = Nothing


        ' Any failure while reading or updating is caught below. Updates already executed before
        ' the failure are not undone by this method.
        Try

            dr = db.ExecuteSql2(s, -1)
            ' With no joined rows, nothing is updated and the method still reports success.
            If dr.HasRows Then
                Do Until dr.Read() = False
                    ' The separator keeps distinct pairs apart when they are joined into one
                    ' string. For example, TCD 1 with HCD 23 becomes "1|23", while TCD 12 with HCD
                    ' 3 becomes "12|3".
                    Dim w_key As String = dr("tb1_TCD") & "|" & dr("tb1_HCD")
                    ' On a new key, all 67 running totals go back to zero before this row's detail
                    ' amounts are added.
                    If w_key <> w_前key Then
                        w_V_3 = 0 : w_V_4 = 0 : w_V_5 = 0 : w_V_111 = 0 : w_V_6 = 0 : w_V_14 = 0 : w_V_15 = 0 : w_V_16 = 0
                        w_V_113 = 0 : w_V_17 = 0 : w_V_111A = 0 : w_V_25 = 0 : w_V_26 = 0 : w_V_27 = 0 : w_V_115 = 0 : w_V_28 = 0
                        w_V_112A = 0 : w_V_36 = 0 : w_V_37 = 0 : w_V_38 = 0 : w_V_117 = 0 : w_V_39 = 0 : w_V_113A = 0 : w_V_47 = 0
                        w_V_48 = 0 : w_V_49 = 0 : w_V_119 = 0 : w_V_50 = 0 : w_V_62A = 0 : w_V_63A = 0 : w_V_64A = 0 : w_V_118A = 0
                        w_V_65A = 0 : w_V_114A = 0 : w_V_301 = 0 : w_V_302 = 0 : w_V_303 = 0 : w_V_304 = 0 : w_V_305 = 0 : w_V_115A = 0
                        w_V_58 = 0 : w_V_59 = 0 : w_V_60 = 0 : w_V_121 = 0 : w_V_61 = 0 : w_V_69 = 0 : w_V_70 = 0 : w_V_71 = 0
                        w_V_123 = 0 : w_V_72 = 0 : w_V_52A = 0 : w_V_53A = 0 : w_V_54A = 0 : w_V_55A = 0 : w_V_57A = 0 : w_V_58A = 0
                        w_V_59A = 0 : w_V_60A = 0 : w_V_91 = 0 : w_V_92 = 0 : w_V_93 = 0 : w_V_127 = 0 : w_V_94 = 0 : w_V_116A = 0
                        w_V_100A = 0
                        ' Remembered only after the reset, so the following rows of the same key
                        ' keep adding to the totals.
                        w_前key = w_key
                    End If
                    '----集計
                    w_V_3 += dr.Item("tb2_V_3")
                    w_V_4 += dr.Item("tb2_V_4")
                    w_V_5 += dr.Item("tb2_V_5")
                    w_V_111 += dr.Item("tb2_V_111")
                    w_V_6 += dr.Item("tb2_V_6")
                    w_V_14 += dr.Item("tb2_V_14")
                    w_V_15 += dr.Item("tb2_V_15")
                    w_V_16 += dr.Item("tb2_V_16")
                    w_V_113 += dr.Item("tb2_V_113")
                    w_V_17 += dr.Item("tb2_V_17")
                    w_V_111A += dr.Item("tb2_V_111A")
                    w_V_25 += dr.Item("tb2_V_25")
                    w_V_26 += dr.Item("tb2_V_26")
                    w_V_27 += dr.Item("tb2_V_27")
                    w_V_115 += dr.Item("tb2_V_115")
                    w_V_28 += dr.Item("tb2_V_28")
                    w_V_112A += dr.Item("tb2_V_112A")
                    w_V_36 += dr.Item("tb2_V_36")
                    w_V_37 += dr.Item("tb2_V_37")
                    w_V_38 += dr.Item("tb2_V_38")
                    w_V_117 += dr.Item("tb2_V_117")
                    w_V_39 += dr.Item("tb2_V_39")
                    w_V_113A += dr.Item("tb2_V_113A")
                    w_V_47 += dr.Item("tb2_V_47")
                    w_V_48 += dr.Item("tb2_V_48")
                    w_V_49 += dr.Item("tb2_V_49")
                    w_V_119 += dr.Item("tb2_V_119")
                    w_V_50 += dr.Item("tb2_V_50")
                    w_V_62A += dr.Item("tb2_V_62A")
                    w_V_63A += dr.Item("tb2_V_63A")
                    w_V_64A += dr.Item("tb2_V_64A")
                    w_V_118A += dr.Item("tb2_V_118A")
                    w_V_65A += dr.Item("tb2_V_65A")
                    w_V_114A += dr.Item("tb2_V_114A")
                    w_V_301 += dr.Item("tb2_V_301")
                    w_V_302 += dr.Item("tb2_V_302")
                    w_V_303 += dr.Item("tb2_V_303")
                    w_V_304 += dr.Item("tb2_V_304")
                    w_V_305 += dr.Item("tb2_V_305")
                    w_V_115A += dr.Item("tb2_V_115A")
                    w_V_58 += dr.Item("tb2_V_58")
                    w_V_59 += dr.Item("tb2_V_59")
                    w_V_60 += dr.Item("tb2_V_60")
                    w_V_121 += dr.Item("tb2_V_121")
                    w_V_61 += dr.Item("tb2_V_61")
                    ' These five totals add the difference between two detail columns rather than
                    ' a single one. For example, tb2 V_69 of 100 with V_80 of 30 adds 70, and a
                    ' tb1 V_69 of 500 is then written back as 430.
                    w_V_69 += dr.Item("tb2_V_69") - dr.Item("tb2_V_80")
                    w_V_70 += dr.Item("tb2_V_70") - dr.Item("tb2_V_81")
                    w_V_71 += dr.Item("tb2_V_71") - dr.Item("tb2_V_82")
                    w_V_123 += dr.Item("tb2_V_123") - dr.Item("tb2_V_125")
                    w_V_72 += dr.Item("tb2_V_72") - dr.Item("tb2_V_83")
                    w_V_52A += dr.Item("tb2_V_52A")
                    w_V_53A += dr.Item("tb2_V_53A")
                    w_V_54A += dr.Item("tb2_V_54A")
                    w_V_55A += dr.Item("tb2_V_55A")
                    w_V_57A += dr.Item("tb2_V_57A")
                    w_V_58A += dr.Item("tb2_V_58A")
                    w_V_59A += dr.Item("tb2_V_59A")
                    w_V_60A += dr.Item("tb2_V_60A")
                    w_V_91 += dr.Item("tb2_V_91")
                    w_V_92 += dr.Item("tb2_V_92")
                    w_V_93 += dr.Item("tb2_V_93")
                    w_V_127 += dr.Item("tb2_V_127")
                    w_V_94 += dr.Item("tb2_V_94")
                    w_V_116A += dr.Item("tb2_V_116A")
                    w_V_100A += dr.Item("tb2_V_100A")
                    Dim z As String
                    ' The twelve tb1 values read without any subtraction (V_1, V_12, V_23, V_34,
                    ' V_45, V_61A, V_300, V_56, V_67, V_51A, V_56A, V_89) are not written back to
                    ' their own columns. They only feed the V_91A total.
                    Dim w_tb1_V_1 As Decimal = dr.Item("tb1_V_1") '別表５の当期分
                    ' Each adjusted value is the stored tb1 amount minus the running detail total
                    ' for the key, counting the current row. For example, a stored V_3 of 1000
                    ' with a running total of 300 gives 700. That 700 is written to V_3 and also
                    ' counted in V_92A.
                    Dim w_tb1_V_3 As Decimal = dr.Item("tb1_V_3") - w_V_3
                    Dim w_tb1_V_4 As Decimal = dr.Item("tb1_V_4") - w_V_4
                    Dim w_tb1_V_5 As Decimal = dr.Item("tb1_V_5") - w_V_5
                    Dim w_tb1_V_111 As Decimal = dr.Item("tb1_V_111") - w_V_111
                    Dim w_tb1_V_6 As Decimal = dr.Item("tb1_V_6") - w_V_6
                    Dim w_tb1_V_12 As Decimal = dr.Item("tb1_V_12") '別表５の繰越分
                    Dim w_tb1_V_14 As Decimal = dr.Item("tb1_V_14") - w_V_14
                    Dim w_tb1_V_15 As Decimal = dr.Item("tb1_V_15") - w_V_15
                    Dim w_tb1_V_16 As Decimal = dr.Item("tb1_V_16") - w_V_16
                    Dim w_tb1_V_113 As Decimal = dr.Item("tb1_V_113") - w_V_113
                    Dim w_tb1_V_17 As Decimal = dr.Item("tb1_V_17") - w_V_17
                    Dim w_tb1_V_111A As Decimal = dr.Item("tb1_V_111A") - w_V_111A
                    Dim w_tb1_V_23 As Decimal = dr.Item("tb1_V_23") '別表５の差引合計
                    Dim w_tb1_V_25 As Decimal = dr.Item("tb1_V_25") - w_V_25
                    Dim w_tb1_V_26 As Decimal = dr.Item("tb1_V_26") - w_V_26
                    Dim w_tb1_V_27 As Decimal = dr.Item("tb1_V_27") - w_V_27
                    Dim w_tb1_V_115 As Decimal = dr.Item("tb1_V_115") - w_V_115
                    Dim w_tb1_V_28 As Decimal = dr.Item("tb1_V_28") - w_V_28
                    Dim w_tb1_V_112A As Decimal = dr.Item("tb1_V_112A") - w_V_112A
                    Dim w_tb1_V_34 As Decimal = dr.Item("tb1_V_34") '別表２の当期中の増減の減
                    Dim w_tb1_V_36 As Decimal = dr.Item("tb1_V_36") - w_V_36
                    Dim w_tb1_V_37 As Decimal = dr.Item("tb1_V_37") - w_V_37
                    Dim w_tb1_V_38 As Decimal = dr.Item("tb1_V_38") - w_V_38
                    Dim w_tb1_V_117 As Decimal = dr.Item("tb1_V_117") - w_V_117
                    Dim w_tb1_V_39 As Decimal = dr.Item("tb1_V_39") - w_V_39
                    Dim w_tb1_V_113A As Decimal = dr.Item("tb1_V_113A") - w_V_113A
                    Dim w_tb1_V_45 As Decimal = dr.Item("tb1_V_45") '別表２の差引合計
                    Dim w_tb1_V_47 As Decimal = dr.Item("tb1_V_47") - w_V_47
                    Dim w_tb1_V_48 As Decimal = dr.Item("tb1_V_48") - w_V_48
                    Dim w_tb1_V_49 As Decimal = dr.Item("tb1_V_49") - w_V_49
                    Dim w_tb1_V_119 As Decimal = dr.Item("tb1_V_119") - w_V_119
                    Dim w_tb1_V_50 As Decimal = dr.Item("tb1_V_50") - w_V_50
                    Dim w_tb1_V_61A As Decimal = dr.Item("tb1_V_61A") '寄附金明細書の寄附金の額
                    Dim w_tb1_V_62A As Decimal = dr.Item("tb1_V_62A") - w_V_62A
                    Dim w_tb1_V_63A As Decimal = dr.Item("tb1_V_63A") - w_V_63A
                    Dim w_tb1_V_64A As Decimal = dr.Item("tb1_V_64A") - w_V_64A
                    Dim w_tb1_V_118A As Decimal = dr.Item("tb1_V_118A") - w_V_118A
                    Dim w_tb1_V_65A As Decimal = dr.Item("tb1_V_65A") - w_V_65A
                    Dim w_tb1_V_114A As Decimal = dr.Item("tb1_V_114A") - w_V_114A
                    Dim w_tb1_V_300 As Decimal = dr.Item("tb1_V_300") '非課税所得
                    Dim w_tb1_V_301 As Decimal = dr.Item("tb1_V_301") - w_V_301
                    Dim w_tb1_V_302 As Decimal = dr.Item("tb1_V_302") - w_V_302
                    Dim w_tb1_V_303 As Decimal = dr.Item("tb1_V_303") - w_V_303
                    Dim w_tb1_V_304 As Decimal = dr.Item("tb1_V_304") - w_V_304
                    Dim w_tb1_V_305 As Decimal = dr.Item("tb1_V_305") - w_V_305
                    Dim w_tb1_V_115A As Decimal = dr.Item("tb1_V_115A") - w_V_115A
                    Dim w_tb1_V_56 As Decimal = dr.Item("tb1_V_56") '欠損金又は災害損失金関係明細書の所得金額
                    Dim w_tb1_V_58 As Decimal = dr.Item("tb1_V_58") - w_V_58
                    Dim w_tb1_V_59 As Decimal = dr.Item("tb1_V_59") - w_V_59
                    Dim w_tb1_V_60 As Decimal = dr.Item("tb1_V_60") - w_V_60
                    Dim w_tb1_V_121 As Decimal = dr.Item("tb1_V_121") - w_V_121
                    Dim w_tb1_V_61 As Decimal = dr.Item("tb1_V_61") - w_V_61
                    Dim w_tb1_V_67 As Decimal = dr.Item("tb1_V_67") '欠損金又は災害損失金関係明細書の控除未済欠損金額
                    Dim w_tb1_V_69 As Decimal = dr.Item("tb1_V_69") - w_V_69
                    Dim w_tb1_V_70 As Decimal = dr.Item("tb1_V_70") - w_V_70
                    Dim w_tb1_V_71 As Decimal = dr.Item("tb1_V_71") - w_V_71
                    Dim w_tb1_V_123 As Decimal = dr.Item("tb1_V_123") - w_V_123
                    Dim w_tb1_V_72 As Decimal = dr.Item("tb1_V_72") - w_V_72
                    Dim w_tb1_V_51A As Decimal = dr.Item("tb1_V_51A") '事業税の損金算入額に関する明細書の事業税及び地方法人特別税計
                    Dim w_tb1_V_52A As Decimal = dr.Item("tb1_V_52A") - w_V_52A
                    Dim w_tb1_V_53A As Decimal = dr.Item("tb1_V_53A") - w_V_53A
                    Dim w_tb1_V_54A As Decimal = dr.Item("tb1_V_54A") - w_V_54A
                    Dim w_tb1_V_55A As Decimal = dr.Item("tb1_V_55A") - w_V_55A
                    Dim w_tb1_V_56A As Decimal = dr.Item("tb1_V_56A") '事業税の損金算入額に関する明細書の翌期の控除超過額
                    Dim w_tb1_V_57A As Decimal = dr.Item("tb1_V_57A") - w_V_57A
                    Dim w_tb1_V_58A As Decimal = dr.Item("tb1_V_58A") - w_V_58A
                    Dim w_tb1_V_59A As Decimal = dr.Item("tb1_V_59A") - w_V_59A
                    Dim w_tb1_V_60A As Decimal = dr.Item("tb1_V_60A") - w_V_60A
                    Dim w_tb1_V_89 As Decimal = dr.Item("tb1_V_89") '租税公課の納税充当金から支出した事業税等の金額
                    Dim w_tb1_V_91 As Decimal = dr.Item("tb1_V_91") - w_V_91
                    Dim w_tb1_V_92 As Decimal = dr.Item("tb1_V_92") - w_V_92
                    Dim w_tb1_V_93 As Decimal = dr.Item("tb1_V_93") - w_V_93
                    Dim w_tb1_V_127 As Decimal = dr.Item("tb1_V_127") - w_V_127
                    Dim w_tb1_V_94 As Decimal = dr.Item("tb1_V_94") - w_V_94
                    Dim w_tb1_V_116A As Decimal = dr.Item("tb1_V_116A") - w_V_116A
                    Dim w_tb1_V_100A As Decimal = dr.Item("tb1_V_100A") - w_V_100A
                    ' The tb1 values in this statement were read before any update for the key, so
                    ' each later row of the key again starts from the same stored amounts. It
                    ' subtracts the larger running total rather than subtracting twice.
                    z = "UPDATE 別表集V SET "
                    z &= " V_3 =  " & w_tb1_V_3
                    z &= ",V_4 =  " & w_tb1_V_4
                    z &= ",V_5 =  " & w_tb1_V_5
                    z &= ",V_111 =  " & w_tb1_V_111
                    z &= ",V_6 =  " & w_tb1_V_6
                    z &= ",V_14 =  " & w_tb1_V_14
                    z &= ",V_15 =  " & w_tb1_V_15
                    z &= ",V_16 =  " & w_tb1_V_16
                    z &= ",V_113 =  " & w_tb1_V_113
                    z &= ",V_17 =  " & w_tb1_V_17
                    z &= ",V_111A =  " & w_tb1_V_111A
                    z &= ",V_25 =  " & w_tb1_V_25
                    z &= ",V_26 =  " & w_tb1_V_26
                    z &= ",V_27 =  " & w_tb1_V_27
                    z &= ",V_115 =  " & w_tb1_V_115
                    z &= ",V_28 =  " & w_tb1_V_28
                    z &= ",V_112A =  " & w_tb1_V_112A
                    z &= ",V_36 =  " & w_tb1_V_36
                    z &= ",V_37 =  " & w_tb1_V_37
                    z &= ",V_38 =  " & w_tb1_V_38
                    z &= ",V_117 =  " & w_tb1_V_117
                    z &= ",V_39 =  " & w_tb1_V_39
                    z &= ",V_113A =  " & w_tb1_V_113A
                    z &= ",V_47 =  " & w_tb1_V_47
                    z &= ",V_48 =  " & w_tb1_V_48
                    z &= ",V_49 =  " & w_tb1_V_49
                    z &= ",V_119 =  " & w_tb1_V_119
                    z &= ",V_50 =  " & w_tb1_V_50
                    z &= ",V_62A =  " & w_tb1_V_62A
                    z &= ",V_63A =  " & w_tb1_V_63A
                    z &= ",V_64A =  " & w_tb1_V_64A
                    z &= ",V_118A =  " & w_tb1_V_118A
                    z &= ",V_65A =  " & w_tb1_V_65A
                    z &= ",V_114A =  " & w_tb1_V_114A
                    z &= ",V_301 =  " & w_tb1_V_301
                    z &= ",V_302 =  " & w_tb1_V_302
                    z &= ",V_303 =  " & w_tb1_V_303
                    z &= ",V_304 =  " & w_tb1_V_304
                    z &= ",V_305 =  " & w_tb1_V_305
                    z &= ",V_115A =  " & w_tb1_V_115A
                    z &= ",V_58 =  " & w_tb1_V_58
                    z &= ",V_59 =  " & w_tb1_V_59
                    z &= ",V_60 =  " & w_tb1_V_60
                    z &= ",V_121 =  " & w_tb1_V_121
                    z &= ",V_61 =  " & w_tb1_V_61
                    z &= ",V_69 =  " & w_tb1_V_69
                    z &= ",V_70 =  " & w_tb1_V_70
                    z &= ",V_71 =  " & w_tb1_V_71
                    z &= ",V_123 =  " & w_tb1_V_123
                    z &= ",V_72 =  " & w_tb1_V_72
                    z &= ",V_52A =  " & w_tb1_V_52A
                    z &= ",V_53A =  " & w_tb1_V_53A
                    z &= ",V_54A =  " & w_tb1_V_54A
                    z &= ",V_55A =  " & w_tb1_V_55A
                    z &= ",V_57A =  " & w_tb1_V_57A
                    z &= ",V_58A =  " & w_tb1_V_58A
                    z &= ",V_59A =  " & w_tb1_V_59A
                    z &= ",V_60A =  " & w_tb1_V_60A
                    z &= ",V_91 =  " & w_tb1_V_91
                    z &= ",V_92 =  " & w_tb1_V_92
                    z &= ",V_93 =  " & w_tb1_V_93
                    z &= ",V_127 =  " & w_tb1_V_127
                    z &= ",V_94 =  " & w_tb1_V_94
                    z &= ",V_116A =  " & w_tb1_V_116A
                    ' V_91A is the sum of the twelve unadjusted tb1 values, so it does not change
                    ' with the detail rows unless those source columns change.
                    z &= ",V_91A =  " & w_tb1_V_1 + w_tb1_V_12 + w_tb1_V_23 + w_tb1_V_34 + w_tb1_V_45 + w_tb1_V_61A + w_tb1_V_300 + w_tb1_V_56 + w_tb1_V_67 + w_tb1_V_51A + w_tb1_V_56A + w_tb1_V_89
                    ' V_92A through V_94A and V_96A each add one adjusted value from each of the
                    ' twelve column groups. They line up by position within the group: the first
                    ' subtracted column of every group goes into V_92A, the second into V_93A, and
                    ' so on.
                    z &= ",V_92A =  " & w_tb1_V_3 + w_tb1_V_14 + w_tb1_V_25 + w_tb1_V_36 + w_tb1_V_47 + w_tb1_V_62A + w_tb1_V_301 + w_tb1_V_58 + w_tb1_V_69 + w_tb1_V_52A + w_tb1_V_57A + w_tb1_V_91
                    z &= ",V_93A =  " & w_tb1_V_4 + w_tb1_V_15 + w_tb1_V_26 + w_tb1_V_37 + w_tb1_V_48 + w_tb1_V_63A + w_tb1_V_302 + w_tb1_V_59 + w_tb1_V_70 + w_tb1_V_53A + w_tb1_V_58A + w_tb1_V_92
                    z &= ",V_94A =  " & w_tb1_V_5 + w_tb1_V_16 + w_tb1_V_27 + w_tb1_V_38 + w_tb1_V_49 + w_tb1_V_64A + w_tb1_V_303 + w_tb1_V_60 + w_tb1_V_71 + w_tb1_V_54A + w_tb1_V_59A + w_tb1_V_93
                    ' V_95A adds ten values (V_111, V_113, V_115, V_117, V_118A, V_119, V_304,
                    ' V_121, V_123, V_127), two fewer than its neighbours, because the groups
                    ' starting at V_51A and V_56A add nothing to it.
                    z &= ",V_95A =  " & w_tb1_V_111 + w_tb1_V_113 + w_tb1_V_115 + w_tb1_V_117 + w_tb1_V_118A + w_tb1_V_119 + w_tb1_V_304 + w_tb1_V_121 + w_tb1_V_123 + w_tb1_V_127
                    z &= ",V_96A =  " & w_tb1_V_6 + w_tb1_V_17 + w_tb1_V_28 + w_tb1_V_39 + w_tb1_V_50 + w_tb1_V_65A + w_tb1_V_305 + w_tb1_V_61 + w_tb1_V_72 + w_tb1_V_55A + w_tb1_V_60A + w_tb1_V_94
                    ' V_117A totals the six adjusted A-suffixed columns V_111A to V_116A, each
                    ' already reduced by its own detail total.
                    z &= ",V_117A =  " & w_tb1_V_111A + w_tb1_V_112A + w_tb1_V_113A + w_tb1_V_114A + w_tb1_V_115A + w_tb1_V_116A
                    ' V_100A is written on its own and is not part of any of the totals above.
                    z &= ",V_100A =  " & w_tb1_V_100A
                    ' 集V前 writes the 別表集V row with NULL NENDO and TUKI, so it is matched on TCD,
                    ' HCD and 区分 only. When one key appears on several joined rows, the last row's
                    ' values remain, and they hold that key's full totals.
                    z += " where TCD = " & dr("tb1_TCD") & " And HCD = " & dr("tb1_HCD") & " And 区分 = " & g区分 & ";"
                    ' The update runs once per joined row, while the reader is still open. A key
                    ' with three detail rows is therefore updated three times, each time with
                    ' larger running totals.
                    db.ExecuteSql(z, -1)
                Loop
            End If
            ' Reached only after the last row's update has run.
            flg = True
        Catch ex As Exception
            ' The method name is added to the front of the message, and the original exception is
            ' kept as the inner exception for tracing.
            Throw New Exception("集V集計51 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure, so the reader is released even when the rethrow
            ' above leaves the method.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        ' Because failures always leave through the rethrow, this return is reached only with flg
        ' set to True.
        Return flg
    End Function
#End Region
End Class
End Namespace
