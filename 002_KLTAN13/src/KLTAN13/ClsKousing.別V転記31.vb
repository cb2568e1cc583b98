' Recomputes the V_ columns of 別表V for the rows that match gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ,
' gﾈﾝﾄﾞ and a 区分 given by the caller, as one method of the partial class ClsKousing. For each
' selected row it reads amounts from V02_01, V03_01, V04_01, V01_01 and V01_05 through Refer2.
' Each lookup is keyed by that row's TCD, HCD and TUKI, plus a DIV value and the same 区分. Some
' amounts are replaced with zero, depending on the month of gﾈﾝｹﾞﾂ, the year in gﾈﾝﾄﾞ and the 区分.
' The amounts are then added into the six totals V_91A to V_96A, V_901 to V_903 are carried over
' from the previous month's row, and everything is written back with one UPDATE per row keyed by
' PKSEQ, while the SELECT reader stays open.
Imports System
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports System.Web
Imports KLTAN13.Comon

Namespace KLTAN13
Partial Public Class ClsKousing

#Region "別V転記31"
    ''' <summary>
    ''' Returns True once every matching row has been updated, including when no row matches. Any
    ''' failure inside the Try is rethrown, so a caller never receives False and sees an exception
    ''' instead. gikbn1 both picks the 別表V rows through 区分 and decides which lookups are skipped.
    ''' With 0 nothing is skipped for 区分. With 1 or 4 the groups gated by a nonzero 区分 are zeroed.
    ''' With 2, 3 or 5 the V04_01 DIV 1 and 2 groups are zeroed as well.
    ''' </summary>
    Public Function 別V転記31(gikbn1 As Integer) As Boolean
        ' Declared outside the Try so that Finally can dispose it; it stays Nothing if the query
        ' call throws before returning.
        Dim dr As System.Data.Odbc.OdbcDataReader = Nothing
        ' Becomes True only after the loop finishes without an exception.
        Dim rtn As Boolean = False

        ' The column list is built by plain concatenation, and each column gets a tb1_ alias. The
        ' loop reads values back by these alias names (tb1_PKSEQ, tb1_TUKI, tb1_TCD, tb1_HCD), so
        ' renaming an alias here needs the matching change in the loop.
        Dim sql As String = "select "
        ''検索項目
        sql = sql & " tb1.PKSEQ as tb1_PKSEQ"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"

        ' The loop overwrites every one of these V_ columns, and none of their selected values is
        ' read back; each one is recomputed from the lookup tables or set to a fixed value.
        sql = sql & ",tb1.V_1 as tb1_V_1"
        sql = sql & ",tb1.V_3 as tb1_V_3"
        sql = sql & ",tb1.V_4 as tb1_V_4"
        sql = sql & ",tb1.V_5 as tb1_V_5"
        sql = sql & ",tb1.V_111 as tb1_V_111"
        sql = sql & ",tb1.V_6 as tb1_V_6"
        sql = sql & ",tb1.V_12 as tb1_V_12"
        sql = sql & ",tb1.V_14 as tb1_V_14"
        sql = sql & ",tb1.V_15 as tb1_V_15"
        sql = sql & ",tb1.V_16 as tb1_V_16"
        sql = sql & ",tb1.V_113 as tb1_V_113"
        sql = sql & ",tb1.V_17 as tb1_V_17"
        sql = sql & ",tb1.V_111A as tb1_V_111A"
        sql = sql & ",tb1.V_23 as tb1_V_23"
        sql = sql & ",tb1.V_25 as tb1_V_25"
        sql = sql & ",tb1.V_26 as tb1_V_26"
        sql = sql & ",tb1.V_27 as tb1_V_27"
        sql = sql & ",tb1.V_115 as tb1_V_115"
        sql = sql & ",tb1.V_28 as tb1_V_28"
        sql = sql & ",tb1.V_112A as tb1_V_112A"
        sql = sql & ",tb1.V_34 as tb1_V_34"
        sql = sql & ",tb1.V_36 as tb1_V_36"
        sql = sql & ",tb1.V_37 as tb1_V_37"
        sql = sql & ",tb1.V_38 as tb1_V_38"
        sql = sql & ",tb1.V_117 as tb1_V_117"
        sql = sql & ",tb1.V_39 as tb1_V_39"
        sql = sql & ",tb1.V_113A as tb1_V_113A"
        sql = sql & ",tb1.V_45 as tb1_V_45"
        sql = sql & ",tb1.V_47 as tb1_V_47"
        sql = sql & ",tb1.V_48 as tb1_V_48"
        sql = sql & ",tb1.V_49 as tb1_V_49"
        sql = sql & ",tb1.V_119 as tb1_V_119"
        sql = sql & ",tb1.V_50 as tb1_V_50"
        sql = sql & ",tb1.V_114A as tb1_V_114A"
        sql = sql & ",tb1.V_61A as tb1_V_61A"
        sql = sql & ",tb1.V_62A as tb1_V_62A"
        sql = sql & ",tb1.V_63A as tb1_V_63A"
        sql = sql & ",tb1.V_64A as tb1_V_64A"
        sql = sql & ",tb1.V_118A as tb1_V_118A"
        sql = sql & ",tb1.V_65A as tb1_V_65A"
        sql = sql & ",tb1.V_300 as tb1_V_300"
        sql = sql & ",tb1.V_301 as tb1_V_301"
        sql = sql & ",tb1.V_302 as tb1_V_302"
        sql = sql & ",tb1.V_303 as tb1_V_303"
        sql = sql & ",tb1.V_304 as tb1_V_304"
        sql = sql & ",tb1.V_305 as tb1_V_305"
        sql = sql & ",tb1.V_115A as tb1_V_115A"
        sql = sql & ",tb1.V_56 as tb1_V_56"
        sql = sql & ",tb1.V_58 as tb1_V_58"
        sql = sql & ",tb1.V_59 as tb1_V_59"
        sql = sql & ",tb1.V_60 as tb1_V_60"
        sql = sql & ",tb1.V_121 as tb1_V_121"
        sql = sql & ",tb1.V_61 as tb1_V_61"
        sql = sql & ",tb1.V_67 as tb1_V_67"
        sql = sql & ",tb1.V_69 as tb1_V_69"
        sql = sql & ",tb1.V_70 as tb1_V_70"
        sql = sql & ",tb1.V_71 as tb1_V_71"
        sql = sql & ",tb1.V_123 as tb1_V_123"
        sql = sql & ",tb1.V_72 as tb1_V_72"
        sql = sql & ",tb1.V_51A as tb1_V_51A"
        sql = sql & ",tb1.V_52A as tb1_V_52A"
        sql = sql & ",tb1.V_53A as tb1_V_53A"
        sql = sql & ",tb1.V_54A as tb1_V_54A"
        sql = sql & ",tb1.V_55A as tb1_V_55A"
        sql = sql & ",tb1.V_56A as tb1_V_56A"
        sql = sql & ",tb1.V_57A as tb1_V_57A"
        sql = sql & ",tb1.V_58A as tb1_V_58A"
        sql = sql & ",tb1.V_59A as tb1_V_59A"
        sql = sql & ",tb1.V_60A as tb1_V_60A"
        sql = sql & ",tb1.V_121A as tb1_V_121A"
        sql = sql & ",tb1.V_122A as tb1_V_122A"
        sql = sql & ",tb1.V_123A as tb1_V_123A"
        sql = sql & ",tb1.V_124A as tb1_V_124A"
        sql = sql & ",tb1.V_125A as tb1_V_125A"
        sql = sql & ",tb1.V_126A as tb1_V_126A"
        sql = sql & ",tb1.V_127A as tb1_V_127A"
        sql = sql & ",tb1.V_128A as tb1_V_128A"
        sql = sql & ",tb1.V_129A as tb1_V_129A"
        sql = sql & ",tb1.V_130A as tb1_V_130A"
        sql = sql & ",tb1.V_89 as tb1_V_89"
        sql = sql & ",tb1.V_91 as tb1_V_91"
        sql = sql & ",tb1.V_92 as tb1_V_92"
        sql = sql & ",tb1.V_93 as tb1_V_93"
        sql = sql & ",tb1.V_127 as tb1_V_127"
        sql = sql & ",tb1.V_94 as tb1_V_94"
        sql = sql & ",tb1.V_116A as tb1_V_116A"
        sql = sql & ",tb1.V_91A as tb1_V_91A"
        sql = sql & ",tb1.V_92A as tb1_V_92A"
        sql = sql & ",tb1.V_93A as tb1_V_93A"
        sql = sql & ",tb1.V_94A as tb1_V_94A"
        sql = sql & ",tb1.V_95A as tb1_V_95A"
        sql = sql & ",tb1.V_96A as tb1_V_96A"
        sql = sql & ",tb1.V_117A as tb1_V_117A"
        ' V_901 to V_903 are written back as quoted strings, unlike the numeric V_ columns, which
        ' are written as bare literals.
        sql = sql & ",tb1.V_901 as tb1_V_901"
        sql = sql & ",tb1.V_902 as tb1_V_902"
        sql = sql & ",tb1.V_903 as tb1_V_903"

        ''テーブルと抽出条件
        sql = sql & " from 別表V as tb1"
        ' Narrows the rows to one TCD/HCD pair, one month, one NENDO and the 区分 passed in. TUKI
        ' and NENDO are compared as quoted text built from the default string form of gﾈﾝｹﾞﾂ and
        ' gﾈﾝﾄﾞ, while TCD, HCD and 区分 are inserted as bare numbers.
        sql = sql & "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'   and   tb1.NENDO =  '" & gﾈﾝﾄﾞ & "'   and   tb1.区分 =  " & gikbn1.ToString

        Try
            ' The result is held as an OdbcDataReader and read forward once; db.ExecuteSql is
            ' called for each row while this reader is still open.
            dr = db.ExecuteSql2(sql)
            ' With no matching row the loop is skipped, 別表V is left unchanged, and the method
            ' still returns True.
            If dr.HasRows Then
                Do While dr.Read()
                    ' Only these key values and PKSEQ are taken from the current row. They scope
                    ' every lookup below to the same TCD, HCD and month as the row being updated.
                    ' A NULL in any of them fails the conversion to Date or Decimal and ends the
                    ' whole run through the Catch.
                    Dim tb1_TUKI As Date '月度
                    Dim tb1_TCD As Decimal
                    Dim tb1_HCD As Decimal

                    ' tb1_TUKI is a Date, so concatenating it into the lookup conditions below
                    ' produces its default string form, which is then compared with TUKI as quoted
                    ' text.
                    tb1_TUKI = dr("tb1_TUKI")
                    tb1_TCD = dr("tb1_TCD")
                    tb1_HCD = dr("tb1_HCD")

                    ''計算
                    Dim Flg0506 As Decimal = If(gﾈﾝｹﾞﾂ.ToString.Substring(5, 2) = "05" And gﾈﾝﾄﾞ.ToString.Substring(0, 4) < gﾈﾝｹﾞﾂ.ToString.Substring(0, 4), 1, 0)
                    ' Together with Flg0506 on the line above, these three flags depend only on
                    ' gﾈﾝｹﾞﾂ and gﾈﾝﾄﾞ, so they are the same for every row. The month is cut from
                    ' the default date string of gﾈﾝｹﾞﾂ at positions 5-6 and the year at 0-3,
                    ' which assumes a yyyy/MM/dd style form. The first four characters of gﾈﾝﾄﾞ
                    ' are compared with that year as text. Example: with month 05, a gﾈﾝﾄﾞ year
                    ' one below the year of gﾈﾝｹﾞﾂ sets Flg0506, and an equal year sets
                    ' Flg0506_06. Months other than 04 and 05 leave all three flags at 0.
                    Dim Flg0506_06 As Decimal = If(gﾈﾝｹﾞﾂ.ToString.Substring(5, 2) = "05" And gﾈﾝﾄﾞ.ToString.Substring(0, 4) = gﾈﾝｹﾞﾂ.ToString.Substring(0, 4), 1, 0)
                    ' Flg06_05 (month 04 with equal years) zeroes every computed amount below, so
                    ' such a run writes zeros to all of them and to the six totals, but not to
                    ' V_901 to V_903.
                    Dim Flg06_05 As Decimal = If(gﾈﾝｹﾞﾂ.ToString.Substring(5, 2) = "04" And gﾈﾝﾄﾞ.ToString.Substring(0, 4) = gﾈﾝｹﾞﾂ.ToString.Substring(0, 4), 1, 0)

                    ' Each amount below is 0 when its condition holds. Otherwise it comes from
                    ' Refer2, given a table, a column expression and a condition on this row's
                    ' TCD, HCD and TUKI, a DIV value and the quoted 区分. VB's three-argument If
                    ' evaluates only the chosen branch, so a zeroed amount issues no lookup. In
                    ' every group the first column (the 226+227 or 506+507 sum) is zeroed by
                    ' Flg0506 and the rest by Flg0506_06. A May run therefore zeroes one part or
                    ' the other depending on gﾈﾝﾄﾞ. This group, V02_01 DIV 1, is also zeroed for
                    ' any nonzero 区分.
                    Dim V_1 As Decimal = If(Flg06_05 = 1 Or Flg0506 = 1 Or gikbn1 <> 0, 0, Refer2("V02_01", "VN2_226+VN2_227", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", ""))
                    ' The other columns of a six-column group always come in this order from the
                    ' same table and DIV: 222, 223, the 225+226+227 sum, 224 and 228.
                    Dim V_3 As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1 Or gikbn1 <> 0, 0, Refer2("V02_01", "VN2_222", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_4 As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1 Or gikbn1 <> 0, 0, Refer2("V02_01", "VN2_223", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_5 As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1 Or gikbn1 <> 0, 0, Refer2("V02_01", "VN2_225+VN2_226+VN2_227", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_111 As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1 Or gikbn1 <> 0, 0, Refer2("V02_01", "VN2_224", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_6 As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1 Or gikbn1 <> 0, 0, Refer2("V02_01", "VN2_228", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", ""))
                    ' V02_01 DIV 2 and DIV 3 have no 区分 condition, so only the month flags can
                    ' zero them.
                    Dim V_12 As Decimal = If(Flg06_05 = 1 Or Flg0506 = 1, 0, Refer2("V02_01", "VN2_226+VN2_227", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_14 As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1, 0, Refer2("V02_01", "VN2_222", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_15 As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1, 0, Refer2("V02_01", "VN2_223", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_16 As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1, 0, Refer2("V02_01", "VN2_225+VN2_226+VN2_227", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_113 As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1, 0, Refer2("V02_01", "VN2_224", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_17 As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1, 0, Refer2("V02_01", "VN2_228", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", ""))
                    ' V02_01 DIV 3 uses the same six sums and flags as DIV 2; its 224 value goes
                    ' to V_115.
                    Dim V_23 As Decimal = If(Flg06_05 = 1 Or Flg0506 = 1, 0, Refer2("V02_01", "VN2_226+VN2_227", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_25 As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1, 0, Refer2("V02_01", "VN2_222", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_26 As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1, 0, Refer2("V02_01", "VN2_223", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_27 As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1, 0, Refer2("V02_01", "VN2_225+VN2_226+VN2_227", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_115 As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1, 0, Refer2("V02_01", "VN2_224", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_28 As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1, 0, Refer2("V02_01", "VN2_228", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", ""))
                    ' V03_01 supplies four groups, DIV 1 to 4, using its VN3_ columns in the same
                    ' order. None of them depends on 区分, only on the month flags.
                    Dim V_34 As Decimal = If(Flg06_05 = 1 Or Flg0506 = 1, 0, Refer2("V03_01", "VN3_226+VN3_227", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_36 As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1, 0, Refer2("V03_01", "VN3_222", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_37 As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1, 0, Refer2("V03_01", "VN3_223", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_38 As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1, 0, Refer2("V03_01", "VN3_225+VN3_226+VN3_227", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_117 As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1, 0, Refer2("V03_01", "VN3_224", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_39 As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1, 0, Refer2("V03_01", "VN3_228", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_45 As Decimal = If(Flg06_05 = 1 Or Flg0506 = 1, 0, Refer2("V03_01", "VN3_226+VN3_227", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_47 As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1, 0, Refer2("V03_01", "VN3_222", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_48 As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1, 0, Refer2("V03_01", "VN3_223", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_49 As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1, 0, Refer2("V03_01", "VN3_225+VN3_226+VN3_227", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_119 As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1, 0, Refer2("V03_01", "VN3_224", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_50 As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1, 0, Refer2("V03_01", "VN3_228", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", ""))
                    ' The V03_01 DIV 3 results go to V_61A to V_65A and V_118A, and DIV 4 goes to
                    ' V_300 to V_305. These names only decide which UPDATE column and which total
                    ' each value feeds.
                    Dim V_61A As Decimal = If(Flg06_05 = 1 Or Flg0506 = 1, 0, Refer2("V03_01", "VN3_226+VN3_227", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_62A As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1, 0, Refer2("V03_01", "VN3_222", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_63A As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1, 0, Refer2("V03_01", "VN3_223", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_64A As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1, 0, Refer2("V03_01", "VN3_225+VN3_226+VN3_227", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_118A As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1, 0, Refer2("V03_01", "VN3_224", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_65A As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1, 0, Refer2("V03_01", "VN3_228", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", ""))
                    ' V03_01 DIV 4 feeds V_300 to V_305; V_304 is its 224 value and is counted in
                    ' V_95A.
                    Dim V_300 As Decimal = If(Flg06_05 = 1 Or Flg0506 = 1, 0, Refer2("V03_01", "VN3_226+VN3_227", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 4 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_301 As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1, 0, Refer2("V03_01", "VN3_222", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 4 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_302 As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1, 0, Refer2("V03_01", "VN3_223", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 4 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_303 As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1, 0, Refer2("V03_01", "VN3_225+VN3_226+VN3_227", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 4 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_304 As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1, 0, Refer2("V03_01", "VN3_224", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 4 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_305 As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1, 0, Refer2("V03_01", "VN3_228", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 4 And 区分 = '" & gikbn1 & "'", ""))
                    ' V04_01 DIV 1 and DIV 2 are zeroed when 区分 is 2, 3 or 5, as well as by the
                    ' month flags. Unlike the groups gated by a nonzero 区分, they are still looked
                    ' up when 区分 is 1 or 4.
                    Dim V_56 As Decimal = If(Flg06_05 = 1 Or Flg0506 = 1 Or gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5, 0, Refer2("V04_01", "VN4_226+VN4_227", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_58 As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1 Or gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5, 0, Refer2("V04_01", "VN4_222", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_59 As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1 Or gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5, 0, Refer2("V04_01", "VN4_223", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_60 As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1 Or gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5, 0, Refer2("V04_01", "VN4_225+VN4_226+VN4_227", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_121 As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1 Or gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5, 0, Refer2("V04_01", "VN4_224", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_61 As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1 Or gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5, 0, Refer2("V04_01", "VN4_228", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_67 As Decimal = If(Flg06_05 = 1 Or Flg0506 = 1 Or gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5, 0, Refer2("V04_01", "VN4_226+VN4_227", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_69 As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1 Or gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5, 0, Refer2("V04_01", "VN4_222", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_70 As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1 Or gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5, 0, Refer2("V04_01", "VN4_223", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_71 As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1 Or gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5, 0, Refer2("V04_01", "VN4_225+VN4_226+VN4_227", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_123 As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1 Or gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5, 0, Refer2("V04_01", "VN4_224", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_72 As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1 Or gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5, 0, Refer2("V04_01", "VN4_228", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", ""))
                    ' V01_01 DIV 3 and DIV 4 have five columns each, with no VN1_224 lookup, and
                    ' are zeroed for any nonzero 区分. That is why they add to every total except
                    ' V_95A.
                    Dim V_51A As Decimal = If(Flg06_05 = 1 Or Flg0506 = 1 Or gikbn1 <> 0, 0, Refer2("V01_01", "VN1_226+VN1_227", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_52A As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1 Or gikbn1 <> 0, 0, Refer2("V01_01", "VN1_222", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_53A As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1 Or gikbn1 <> 0, 0, Refer2("V01_01", "VN1_223", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_54A As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1 Or gikbn1 <> 0, 0, Refer2("V01_01", "VN1_225+VN1_226+VN1_227", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_55A As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1 Or gikbn1 <> 0, 0, Refer2("V01_01", "VN1_228", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", ""))
                    ' DIV 4 of V01_01 feeds V_56A to V_60A under the same rules as DIV 3.
                    Dim V_56A As Decimal = If(Flg06_05 = 1 Or Flg0506 = 1 Or gikbn1 <> 0, 0, Refer2("V01_01", "VN1_226+VN1_227", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 4 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_57A As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1 Or gikbn1 <> 0, 0, Refer2("V01_01", "VN1_222", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 4 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_58A As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1 Or gikbn1 <> 0, 0, Refer2("V01_01", "VN1_223", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 4 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_59A As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1 Or gikbn1 <> 0, 0, Refer2("V01_01", "VN1_225+VN1_226+VN1_227", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 4 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_60A As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1 Or gikbn1 <> 0, 0, Refer2("V01_01", "VN1_228", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 4 And 区分 = '" & gikbn1 & "'", ""))
                    ' V04_01 DIV 3 and DIV 4 use the five-column layout and the nonzero-区分 rule,
                    ' unlike DIV 1 and 2 of this table above. With 区分 1 or 4, only DIV 1 and 2 of
                    ' V04_01 are read.
                    Dim V_121A As Decimal = If(Flg06_05 = 1 Or Flg0506 = 1 Or gikbn1 <> 0, 0, Refer2("V04_01", "VN4_226+VN4_227", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_122A As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1 Or gikbn1 <> 0, 0, Refer2("V04_01", "VN4_222", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_123A As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1 Or gikbn1 <> 0, 0, Refer2("V04_01", "VN4_223", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_124A As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1 Or gikbn1 <> 0, 0, Refer2("V04_01", "VN4_225+VN4_226+VN4_227", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_125A As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1 Or gikbn1 <> 0, 0, Refer2("V04_01", "VN4_228", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", ""))
                    ' DIV 4 of V04_01 feeds V_126A to V_130A under the same rules as DIV 3.
                    Dim V_126A As Decimal = If(Flg06_05 = 1 Or Flg0506 = 1 Or gikbn1 <> 0, 0, Refer2("V04_01", "VN4_226+VN4_227", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 4 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_127A As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1 Or gikbn1 <> 0, 0, Refer2("V04_01", "VN4_222", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 4 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_128A As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1 Or gikbn1 <> 0, 0, Refer2("V04_01", "VN4_223", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 4 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_129A As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1 Or gikbn1 <> 0, 0, Refer2("V04_01", "VN4_225+VN4_226+VN4_227", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 4 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_130A As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1 Or gikbn1 <> 0, 0, Refer2("V04_01", "VN4_228", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And DIV = 4 And 区分 = '" & gikbn1 & "'", ""))
                    ' V01_05 is the only source without a DIV condition, and it has no 区分 gate.
                    ' Its VN1_5xx columns 506+507, 502, 503, 505+506+507, 504 and 508 take the
                    ' positions that the 226+227, 222, 223, 225+226+227, 224 and 228 sums hold in
                    ' the other groups.
                    Dim V_89 As Decimal = If(Flg06_05 = 1 Or Flg0506 = 1, 0, Refer2("V01_05", "VN1_506+VN1_507", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_91 As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1, 0, Refer2("V01_05", "VN1_502", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_92 As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1, 0, Refer2("V01_05", "VN1_503", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_93 As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1, 0, Refer2("V01_05", "VN1_505+VN1_506+VN1_507", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_127 As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1, 0, Refer2("V01_05", "VN1_504", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_94 As Decimal = If(Flg06_05 = 1 Or Flg0506_06 = 1, 0, Refer2("V01_05", "VN1_508", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And TUKI = '" & tb1_TUKI & "' And 区分 = '" & gikbn1 & "'", ""))


                    ''UPDATE 確認
                    sql = "UPDATE 別表V SET "
                    ' Decimal amounts are appended in their string form as unquoted literals. The
                    ' SET order mirrors the lookup order above, group by group.
                    sql = sql & " V_1 =  " & V_1
                    sql = sql & ",V_3 =  " & V_3
                    sql = sql & ",V_4 =  " & V_4
                    sql = sql & ",V_5 =  " & V_5
                    sql = sql & ",V_111 =  " & V_111
                    sql = sql & ",V_6 =  " & V_6
                    sql = sql & ",V_12 =  " & V_12
                    sql = sql & ",V_14 =  " & V_14
                    sql = sql & ",V_15 =  " & V_15
                    sql = sql & ",V_16 =  " & V_16
                    sql = sql & ",V_113 =  " & V_113
                    sql = sql & ",V_17 =  " & V_17
                    ' V_111A, V_112A, V_113A, V_114A, V_115A, V_116A and V_117A are set to 0 on
                    ' every run, whatever they held before.
                    sql = sql & ",V_111A =  " & 0
                    sql = sql & ",V_23 =  " & V_23
                    sql = sql & ",V_25 =  " & V_25
                    sql = sql & ",V_26 =  " & V_26
                    sql = sql & ",V_27 =  " & V_27
                    sql = sql & ",V_115 =  " & V_115
                    sql = sql & ",V_28 =  " & V_28
                    sql = sql & ",V_112A =  " & 0
                    sql = sql & ",V_34 =  " & V_34
                    sql = sql & ",V_36 =  " & V_36
                    sql = sql & ",V_37 =  " & V_37
                    sql = sql & ",V_38 =  " & V_38
                    sql = sql & ",V_117 =  " & V_117
                    sql = sql & ",V_39 =  " & V_39
                    sql = sql & ",V_113A =  " & 0
                    sql = sql & ",V_45 =  " & V_45
                    sql = sql & ",V_47 =  " & V_47
                    sql = sql & ",V_48 =  " & V_48
                    sql = sql & ",V_49 =  " & V_49
                    sql = sql & ",V_119 =  " & V_119
                    sql = sql & ",V_50 =  " & V_50
                    sql = sql & ",V_114A =  " & 0
                    sql = sql & ",V_61A =  " & V_61A
                    sql = sql & ",V_62A =  " & V_62A
                    sql = sql & ",V_63A =  " & V_63A
                    sql = sql & ",V_64A =  " & V_64A
                    sql = sql & ",V_118A =  " & V_118A
                    sql = sql & ",V_65A =  " & V_65A
                    sql = sql & ",V_300 =  " & V_300
                    sql = sql & ",V_301 =  " & V_301
                    sql = sql & ",V_302 =  " & V_302
                    sql = sql & ",V_303 =  " & V_303
                    sql = sql & ",V_304 =  " & V_304
                    sql = sql & ",V_305 =  " & V_305
                    sql = sql & ",V_115A =  " & 0
                    sql = sql & ",V_56 =  " & V_56
                    sql = sql & ",V_58 =  " & V_58
                    sql = sql & ",V_59 =  " & V_59
                    sql = sql & ",V_60 =  " & V_60
                    sql = sql & ",V_121 =  " & V_121
                    sql = sql & ",V_61 =  " & V_61
                    sql = sql & ",V_67 =  " & V_67
                    sql = sql & ",V_69 =  " & V_69
                    sql = sql & ",V_70 =  " & V_70
                    sql = sql & ",V_71 =  " & V_71
                    sql = sql & ",V_123 =  " & V_123
                    sql = sql & ",V_72 =  " & V_72
                    sql = sql & ",V_51A =  " & V_51A
                    sql = sql & ",V_52A =  " & V_52A
                    sql = sql & ",V_53A =  " & V_53A
                    sql = sql & ",V_54A =  " & V_54A
                    sql = sql & ",V_55A =  " & V_55A
                    sql = sql & ",V_56A =  " & V_56A
                    sql = sql & ",V_57A =  " & V_57A
                    sql = sql & ",V_58A =  " & V_58A
                    sql = sql & ",V_59A =  " & V_59A
                    sql = sql & ",V_60A =  " & V_60A
                    sql = sql & ",V_121A =  " & V_121A
                    sql = sql & ",V_122A =  " & V_122A
                    sql = sql & ",V_123A =  " & V_123A
                    sql = sql & ",V_124A =  " & V_124A
                    sql = sql & ",V_125A =  " & V_125A
                    sql = sql & ",V_126A =  " & V_126A
                    sql = sql & ",V_127A =  " & V_127A
                    sql = sql & ",V_128A =  " & V_128A
                    sql = sql & ",V_129A =  " & V_129A
                    sql = sql & ",V_130A =  " & V_130A
                    sql = sql & ",V_89 =  " & V_89
                    sql = sql & ",V_91 =  " & V_91
                    sql = sql & ",V_92 =  " & V_92
                    sql = sql & ",V_93 =  " & V_93
                    sql = sql & ",V_127 =  " & V_127
                    sql = sql & ",V_94 =  " & V_94
                    sql = sql & ",V_116A =  " & 0
                    ' Each of V_91A to V_96A totals one column position across all sources, so it
                    ' must list the value at that position from every group. V_91A sums the first
                    ' column of all fourteen groups. For example, with V_1 = 10, V_12 = 5 and
                    ' every other term 0, it is written as 15. A new group needs its values added
                    ' to each of these lines.
                    sql = sql & ",V_91A =  " & (V_1 + V_12 + V_23 + V_34 + V_45 + V_61A + V_300 + V_56 + V_67 + V_51A + V_56A + V_121A + V_126A + V_89)
                    ' V_92A collects the 222 value of every group, with V_91 standing in for
                    ' V01_05's 502.
                    sql = sql & ",V_92A =  " & (V_3 + V_14 + V_25 + V_36 + V_47 + V_62A + V_301 + V_58 + V_69 + V_52A + V_57A + V_122A + V_127A + V_91)
                    sql = sql & ",V_93A =  " & (V_4 + V_15 + V_26 + V_37 + V_48 + V_63A + V_302 + V_59 + V_70 + V_53A + V_58A + V_123A + V_128A + V_92)
                    sql = sql & ",V_94A =  " & (V_5 + V_16 + V_27 + V_38 + V_49 + V_64A + V_303 + V_60 + V_71 + V_54A + V_59A + V_124A + V_129A + V_93)
                    ' V_95A has ten terms instead of fourteen, because the four five-column groups
                    ' (V01_01 and V04_01, DIV 3 and 4) have no 224 value.
                    sql = sql & ",V_95A =  " & (V_111 + V_113 + V_115 + V_117 + V_119 + V_118A + V_304 + V_121 + V_123 + V_127)
                    ' V_96A collects the 228 value of every group, with V_94 standing in for
                    ' V01_05's 508.
                    sql = sql & ",V_96A =  " & (V_6 + V_17 + V_28 + V_39 + V_50 + V_65A + V_305 + V_61 + V_72 + V_55A + V_60A + V_125A + V_130A + V_94)
                    sql = sql & ",V_117A =  " & 0
                    ' Copies V_901 from the previous month's row (gﾈﾝｹﾞﾂ minus one month) for the
                    ' same TCD, HCD and 区分. This lookup has no NENDO condition. In June an empty
                    ' string is written instead, so the carried value starts over from that month.
                    ' Example: for 2024/07/01 the value is read from the 2024/06/01 row; for
                    ' 2024/06/01 it is empty. Here the month comes from the fixed yyyyMMdd form at
                    ' positions 4-5, so this check does not depend on the default date string that
                    ' the flags use. The value is stored as a quoted string.
                    sql = sql & ",V_901 =  '" & SqlLiteral(If(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd").ToString.Substring(4, 2) = "06", "", Refer("別表V", "V_901", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And 区分 = " & gikbn1 & " And TUKI = '" & DateAdd("m", -1, gﾈﾝｹﾞﾂ) & "'", ""))) & "'"
                    ' V_902 and V_903 follow the V_901 rule, each reading its own column from the
                    ' previous month's row.
                    sql = sql & ",V_902 =  '" & SqlLiteral(If(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd").ToString.Substring(4, 2) = "06", "", Refer("別表V", "V_902", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And 区分 = " & gikbn1 & " And TUKI = '" & DateAdd("m", -1, gﾈﾝｹﾞﾂ) & "'", ""))) & "'"
                    sql = sql & ",V_903 =  '" & SqlLiteral(If(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd").ToString.Substring(4, 2) = "06", "", Refer("別表V", "V_903", "TCD = " & tb1_TCD & " And HCD = " & tb1_HCD & " And 区分 = " & gikbn1 & " And TUKI = '" & DateAdd("m", -1, gﾈﾝｹﾞﾂ) & "'", ""))) & "'"

                    ' Each UPDATE touches only the row just read, identified by its PKSEQ, and its
                    ' SET values were computed from that row's own TCD, HCD and TUKI.
                    sql += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    ' The statement for this row is passed to db.ExecuteSql before dr.Read moves
                    ' to the next row.
                    db.ExecuteSql(sql)
                Loop
            End If

            rtn = True
        Catch ex As Exception
            ' The original exception is kept as InnerException and the message is prefixed with
            ' the method name, so callers learn of failure only through this exception.
            Throw New Exception("別V転記31 " & ex.Message, ex)
        Finally
            ' Runs on success and on failure; the Nothing check covers a throw from db.ExecuteSql2
            ' before dr was assigned.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        ' This line is reached only when no exception escaped, so the value returned here is True.
        Return rtn
    End Function
#End Region

End Class

End Namespace
