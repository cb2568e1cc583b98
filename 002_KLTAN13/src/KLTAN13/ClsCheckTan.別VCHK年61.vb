' Checks one year of 別表V年 data for one TCD and HCD by running a set of arithmetic rules against
' the stored figures. Each result row gets its own column in the shared ERRCHK grid. 別VCHK年61
' builds one SQL statement that reads the 区分=0 row along with several values from the 区分=4 and
' 区分=5 rows: sums over both kinds and the single joined rows. It then walks every returned row.
' For each row it first adds a column, using the class-level counter OUTCNT. It then writes the
' identifying cells, and for each rule a check code, the value found, the value expected and a ○
' or × verdict. ERRCHK and OUTCNT are only ever extended here, never cleared, so repeated calls
' keep adding columns after the ones already present.
Namespace KLTAN13
Partial Public Class ClsCheckTan
#Region "別表チェック"
    ''' <summary>
    ''' 別表Ｖ年
    ''' </summary>
    Public Function 別VCHK年61(ByVal gﾈﾝﾄﾞ As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer) As Boolean

        ' Declared outside the Try so the Finally block can still reach and dispose the reader
        ' when the query or a check throws.
        Dim OdbcReader As System.Data.Odbc.OdbcDataReader = Nothing
        Dim SqlStr As String = ""

        ' Every 区分=0 column is aliased with a tb1_ prefix so lookups by name stay apart from the
        ' same-named columns pulled from the 区分=4 and 区分=5 rows (tb3_, tb4_) and from the sums
        ' (tb2_).
        SqlStr = "SELECT "
        SqlStr += " tb1.NENDO  As tb1_NENDO"
        SqlStr += ", tb1.TCD   As tb1_TCD"
        SqlStr += ", tb1.HCD   As tb1_HCD"
        SqlStr += ", tb1.V_3 As tb1_V_3"
        SqlStr += ", tb1.V_4 As tb1_V_4"
        SqlStr += ", tb1.V_5 As tb1_V_5"
        SqlStr += ", tb1.V_6 As tb1_V_6"
        SqlStr += ", tb1.V_14 As tb1_V_14"
        SqlStr += ", tb1.V_15 As tb1_V_15"
        SqlStr += ", tb1.V_16 As tb1_V_16"
        SqlStr += ", tb1.V_17 As tb1_V_17"
        SqlStr += ", tb1.V_25 As tb1_V_25"
        SqlStr += ", tb1.V_26 As tb1_V_26"
        SqlStr += ", tb1.V_27 As tb1_V_27"
        SqlStr += ", tb1.V_28 As tb1_V_28"
        SqlStr += ", tb1.V_36 As tb1_V_36"
        SqlStr += ", tb1.V_37 As tb1_V_37"
        SqlStr += ", tb1.V_38 As tb1_V_38"
        SqlStr += ", tb1.V_39 As tb1_V_39"
        SqlStr += ", tb1.V_47 As tb1_V_47"
        SqlStr += ", tb1.V_48 As tb1_V_48"
        SqlStr += ", tb1.V_49 As tb1_V_49"
        SqlStr += ", tb1.V_50 As tb1_V_50"
        SqlStr += ", tb1.V_301 As tb1_V_301"
        SqlStr += ", tb1.V_302 As tb1_V_302"
        SqlStr += ", tb1.V_303 As tb1_V_303"
        SqlStr += ", tb1.V_305 As tb1_V_305"
        SqlStr += ", tb1.V_58 As tb1_V_58"
        SqlStr += ", tb1.V_59 As tb1_V_59"
        SqlStr += ", tb1.V_60 As tb1_V_60"
        SqlStr += ", tb1.V_61 As tb1_V_61"
        SqlStr += ", tb1.V_69 As tb1_V_69"
        SqlStr += ", tb1.V_70 As tb1_V_70"
        SqlStr += ", tb1.V_71 As tb1_V_71"
        SqlStr += ", tb1.V_72 As tb1_V_72"
        SqlStr += ", tb1.V_91 As tb1_V_91"
        SqlStr += ", tb1.V_92 As tb1_V_92"
        SqlStr += ", tb1.V_93 As tb1_V_93"
        SqlStr += ", tb1.V_94 As tb1_V_94"
        SqlStr += ", tb1.V_52A As tb1_V_52A"
        SqlStr += ", tb1.V_53A As tb1_V_53A"
        SqlStr += ", tb1.V_54A As tb1_V_54A"
        SqlStr += ", tb1.V_55A As tb1_V_55A"
        SqlStr += ", tb1.V_57A As tb1_V_57A"
        SqlStr += ", tb1.V_58A As tb1_V_58A"
        SqlStr += ", tb1.V_59A As tb1_V_59A"
        SqlStr += ", tb1.V_60A As tb1_V_60A"
        SqlStr += ", tb1.V_111 As tb1_V_111"
        SqlStr += ", tb1.V_113 As tb1_V_113"
        SqlStr += ", tb1.V_115 As tb1_V_115"
        SqlStr += ", tb1.V_117 As tb1_V_117"
        SqlStr += ", tb1.V_119 As tb1_V_119"
        SqlStr += ", tb1.V_304 As tb1_V_304"
        SqlStr += ", tb1.V_121 As tb1_V_121"
        SqlStr += ", tb1.V_123 As tb1_V_123"
        SqlStr += ", tb1.V_127 As tb1_V_127"
        SqlStr += ", tb1.V_1 As tb1_V_1"
        SqlStr += ", tb1.V_12 As tb1_V_12"
        SqlStr += ", tb1.V_23 As tb1_V_23"
        SqlStr += ", tb1.V_34 As tb1_V_34"
        SqlStr += ", tb1.V_45 As tb1_V_45"
        SqlStr += ", tb1.V_300 As tb1_V_300"
        SqlStr += ", tb1.V_56 As tb1_V_56"
        SqlStr += ", tb1.V_67 As tb1_V_67"
        SqlStr += ", tb1.V_89 As tb1_V_89"
        SqlStr += ", tb1.V_51A As tb1_V_51A"
        SqlStr += ", tb1.V_56A As tb1_V_56A"
        SqlStr += ", tb1.V_62A As tb1_V_62A"
        SqlStr += ", tb1.V_63A As tb1_V_63A"
        SqlStr += ", tb1.V_64A As tb1_V_64A"
        SqlStr += ", tb1.V_65A As tb1_V_65A"
        SqlStr += ", tb1.V_118A As tb1_V_118A"
        SqlStr += ", tb1.V_61A As tb1_V_61A"

        ' Each correlated subquery sums one column over all rows with the same NENDO, TCD and HCD
        ' whose 区分 is 4 or 5. When no such row exists, SUM returns NULL, and the DBNull checks
        ' below then leave the value at "0".
        SqlStr += ", (SELECT SUM(V_14)  FROM 別表V年 WHERE NENDO=tb1.NENDO AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_14"
        SqlStr += ", (SELECT SUM(V_15)  FROM 別表V年 WHERE NENDO=tb1.NENDO AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_15"
        SqlStr += ", (SELECT SUM(V_25)  FROM 別表V年 WHERE NENDO=tb1.NENDO AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_25"
        SqlStr += ", (SELECT SUM(V_26)  FROM 別表V年 WHERE NENDO=tb1.NENDO AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_26"
        SqlStr += ", (SELECT SUM(V_36)  FROM 別表V年 WHERE NENDO=tb1.NENDO AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_36"
        SqlStr += ", (SELECT SUM(V_37)  FROM 別表V年 WHERE NENDO=tb1.NENDO AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_37"
        SqlStr += ", (SELECT SUM(V_47)  FROM 別表V年 WHERE NENDO=tb1.NENDO AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_47"
        SqlStr += ", (SELECT SUM(V_48)  FROM 別表V年 WHERE NENDO=tb1.NENDO AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_48"
        SqlStr += ", (SELECT SUM(V_301) FROM 別表V年 WHERE NENDO=tb1.NENDO AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_301"
        SqlStr += ", (SELECT SUM(V_302) FROM 別表V年 WHERE NENDO=tb1.NENDO AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_302"
        SqlStr += ", (SELECT SUM(V_91)  FROM 別表V年 WHERE NENDO=tb1.NENDO AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_91"
        SqlStr += ", (SELECT SUM(V_92)  FROM 別表V年 WHERE NENDO=tb1.NENDO AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_92"

        ' These come from the single joined 区分=4 row (tb3) and 区分=5 row (tb4), not from the 4+5
        ' sums above.
        SqlStr += ", tb3.V_58  As tb3_V_58"
        SqlStr += ", tb3.V_59  As tb3_V_59"
        SqlStr += ", tb3.V_69  As tb3_V_69"
        SqlStr += ", tb3.V_70  As tb3_V_70"
        SqlStr += ", tb4.V_62A  As tb4_V_62A"
        SqlStr += ", tb4.V_63A  As tb4_V_63A"

        ' LEFT JOIN keeps the 区分=0 row even when no 区分=4 or 区分=5 row exists; the tb3_/tb4_ columns
        ' are then NULL. If several matching 区分=4 or 区分=5 rows exist, the 区分=0 row comes back once
        ' per combination, and each copy gets its own ERRCHK column.
        SqlStr += " FROM 別表V年 As tb1 "
        SqlStr += "        LEFT JOIN 別表V年 As tb3"
        SqlStr += "               ON(tb3.NENDO=tb1.NENDO AND tb3.TCD=tb1.TCD AND tb3.HCD=tb1.HCD AND tb3.区分=4)"
        SqlStr += "        LEFT JOIN 別表V年 As tb4"
        SqlStr += "               ON(tb4.NENDO=tb1.NENDO AND tb4.TCD=tb1.TCD AND tb4.HCD=tb1.HCD AND tb4.区分=5)"
        ' Only 区分=0 rows drive the output. The year text is quoted with any single quote doubled,
        ' while the two Integer keys are appended as plain numbers.
        SqlStr += " WHERE tb1.NENDO='" & Replace(gﾈﾝﾄﾞ, "'", "''") & "' AND tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " AND tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " AND tb1.区分=0 "

        別VCHK年61 = False

        ' Success is reported as True; any failure leaves through the Catch as an exception, so a
        ' caller sees either True or an exception, never False.
        Try

            ' The reader is forward-only, so every column is read from the current row inside the
            ' loop before the next Read.
            OdbcReader = dbj.ExecuteSql2(SqlStr)
            ' With no matching 区分=0 row the loop is skipped, ERRCHK and OUTCNT stay untouched, and
            ' the method still returns True.
            If OdbcReader.HasRows = True Then
                ' Loops until Read reports no further row, handling one 区分=0 row (or joined
                ' combination) per pass.
                Do Until OdbcReader.Read <> True
                    ' Twenty-one text slots are preset to "0" so that Val turns any missing sum or
                    ' joined value into 0; indices 0 to 17 are filled below, in a fixed order that
                    ' the locals further down rely on.
                    Dim KennaiKibo As String() = New String(20) {}
                    Dim i As Integer = 0
                    Do
                        KennaiKibo(i) = "0"
                        i = i + 1
                    Loop Until i > 20

                    If OdbcReader.HasRows = True Then
                        ' Storing the numeric column in a String slot turns it into text, and Val
                        ' later parses it back into a number; a NULL keeps the preset "0".
                        If IsDBNull(OdbcReader.Item("tb2_V_14")) <> True Then KennaiKibo(0) = OdbcReader.Item("tb2_V_14")
                        If IsDBNull(OdbcReader.Item("tb2_V_15")) <> True Then KennaiKibo(1) = OdbcReader.Item("tb2_V_15")
                        If IsDBNull(OdbcReader.Item("tb2_V_25")) <> True Then KennaiKibo(2) = OdbcReader.Item("tb2_V_25")
                        If IsDBNull(OdbcReader.Item("tb2_V_26")) <> True Then KennaiKibo(3) = OdbcReader.Item("tb2_V_26")
                        If IsDBNull(OdbcReader.Item("tb2_V_36")) <> True Then KennaiKibo(4) = OdbcReader.Item("tb2_V_36")
                        If IsDBNull(OdbcReader.Item("tb2_V_37")) <> True Then KennaiKibo(5) = OdbcReader.Item("tb2_V_37")
                        If IsDBNull(OdbcReader.Item("tb2_V_47")) <> True Then KennaiKibo(6) = OdbcReader.Item("tb2_V_47")
                        If IsDBNull(OdbcReader.Item("tb2_V_48")) <> True Then KennaiKibo(7) = OdbcReader.Item("tb2_V_48")
                        If IsDBNull(OdbcReader.Item("tb2_V_301")) <> True Then KennaiKibo(8) = OdbcReader.Item("tb2_V_301")
                        If IsDBNull(OdbcReader.Item("tb2_V_302")) <> True Then KennaiKibo(9) = OdbcReader.Item("tb2_V_302")
                        If IsDBNull(OdbcReader.Item("tb2_V_91")) <> True Then KennaiKibo(10) = OdbcReader.Item("tb2_V_91")
                        If IsDBNull(OdbcReader.Item("tb2_V_92")) <> True Then KennaiKibo(11) = OdbcReader.Item("tb2_V_92")
                        ' Slots 12 to 15 take the 区分=4 row alone, and slots 16 and 17 the 区分=5 row
                        ' alone, so the rules that use them adjust by only one of the two row
                        ' kinds.
                        If IsDBNull(OdbcReader.Item("tb3_V_58")) <> True Then KennaiKibo(12) = OdbcReader.Item("tb3_V_58")
                        If IsDBNull(OdbcReader.Item("tb3_V_59")) <> True Then KennaiKibo(13) = OdbcReader.Item("tb3_V_59")
                        If IsDBNull(OdbcReader.Item("tb3_V_69")) <> True Then KennaiKibo(14) = OdbcReader.Item("tb3_V_69")
                        If IsDBNull(OdbcReader.Item("tb3_V_70")) <> True Then KennaiKibo(15) = OdbcReader.Item("tb3_V_70")
                        If IsDBNull(OdbcReader.Item("tb4_V_62A")) <> True Then KennaiKibo(16) = OdbcReader.Item("tb4_V_62A")
                        If IsDBNull(OdbcReader.Item("tb4_V_63A")) <> True Then KennaiKibo(17) = OdbcReader.Item("tb4_V_63A")
                    End If
                    Dim NENDO As Date = Date.Parse(Date.Parse(OdbcReader.Item("tb1_NENDO")).ToString("yyyy/MM/dd"))
                    ' Despite their tb1_ names, these locals hold the 区分 4/5 amounts gathered
                    ' above, not the 区分=0 values; the rules below subtract or add them around the
                    ' 区分=0 figures.
                    Dim tb1_V_14 As Decimal = Val(KennaiKibo(0))
                    Dim tb1_V_15 As Decimal = Val(KennaiKibo(1))
                    Dim tb1_V_25 As Decimal = Val(KennaiKibo(2))
                    Dim tb1_V_26 As Decimal = Val(KennaiKibo(3))
                    Dim tb1_V_36 As Decimal = Val(KennaiKibo(4))
                    Dim tb1_V_37 As Decimal = Val(KennaiKibo(5))
                    Dim tb1_V_47 As Decimal = Val(KennaiKibo(6))
                    Dim tb1_V_48 As Decimal = Val(KennaiKibo(7))
                    Dim tb1_V_301 As Decimal = Val(KennaiKibo(8))
                    Dim tb1_V_302 As Decimal = Val(KennaiKibo(9))
                    Dim tb1_V_58 As Decimal = Val(KennaiKibo(12))
                    Dim tb1_V_59 As Decimal = Val(KennaiKibo(13))
                    Dim tb1_V_69 As Decimal = Val(KennaiKibo(14))
                    Dim tb1_V_70 As Decimal = Val(KennaiKibo(15))
                    Dim tb1_V_91 As Decimal = Val(KennaiKibo(10))
                    Dim tb1_V_92 As Decimal = Val(KennaiKibo(11))
                    Dim tb1_V_62A As Decimal = Val(KennaiKibo(16))
                    Dim tb1_V_63A As Decimal = Val(KennaiKibo(17))

                    ' OUTCNT is raised first so this row writes into a new column. ReDim Preserve
                    ' can change only the last dimension, so the first bound must stay 400
                    ' wherever ERRCHK is resized, or the existing columns cannot be kept.
                    OUTCNT = OUTCNT + 1
                    ReDim Preserve ERRCHK(400, OUTCNT)
                    ' Identification cells: 0 holds the year as yyyy/MM/dd text, 2 and 3 the TCD
                    ' and HCD, 4 the sheet label, and 5 the value 1. A NENDO that Date.Parse
                    ' cannot read throws, and the Catch wraps that exception.
                    ERRCHK(0, OUTCNT) = Date.Parse(OdbcReader.Item("tb1_NENDO")).ToString("yyyy/MM/dd")
                    ERRCHK(2, OUTCNT) = OdbcReader.Item("tb1_TCD")
                    ERRCHK(3, OUTCNT) = OdbcReader.Item("tb1_HCD")
                    ERRCHK(4, OUTCNT) = "給付別表Ｖ表（１）"
                    ERRCHK(5, OUTCNT) = 1
                    ' Each rule uses four cells: its code at slot k (6 to 55), the value found at
                    ' k+64, the expected value at k+128 and the verdict at k+192. For example,
                    ' EV01001 uses 6, 70, 134 and 198. This method writes no slot from 28 to 41.
                    ERRCHK(6, OUTCNT) = "EV01001"
                    ' EV01001 to EV01011 require a total to equal the sum of three parts: with
                    ' V_4=300, V_5=200 and V_6=100 the expected cell is "600", and V_3=600 gives
                    ' ○. The "#,0" format groups thousands, so 1234567 becomes 1,234,567. These
                    ' 区分=0 columns are used without null checks, so a NULL there raises an
                    ' exception.
                    ERRCHK(70, OUTCNT) = Val(OdbcReader.Item("tb1_V_3")).ToString("#,0")
                    ERRCHK(134, OUTCNT) = Val(OdbcReader.Item("tb1_V_4") + OdbcReader.Item("tb1_V_5") + OdbcReader.Item("tb1_V_6")).ToString("#,0")
                    ERRCHK(198, OUTCNT) = If(OdbcReader.Item("tb1_V_3") = OdbcReader.Item("tb1_V_4") + OdbcReader.Item("tb1_V_5") + OdbcReader.Item("tb1_V_6"), "○", "×")
                    ERRCHK(7, OUTCNT) = "EV01002"
                    ERRCHK(71, OUTCNT) = Val(OdbcReader.Item("tb1_V_14")).ToString("#,0")
                    ERRCHK(135, OUTCNT) = Val(OdbcReader.Item("tb1_V_15") + OdbcReader.Item("tb1_V_16") + OdbcReader.Item("tb1_V_17")).ToString("#,0")
                    ERRCHK(199, OUTCNT) = If(OdbcReader.Item("tb1_V_14") = OdbcReader.Item("tb1_V_15") + OdbcReader.Item("tb1_V_16") + OdbcReader.Item("tb1_V_17"), "○", "×")
                    ERRCHK(8, OUTCNT) = "EV01003"
                    ERRCHK(72, OUTCNT) = Val(OdbcReader.Item("tb1_V_25")).ToString("#,0")
                    ERRCHK(136, OUTCNT) = Val(OdbcReader.Item("tb1_V_26") + OdbcReader.Item("tb1_V_27") + OdbcReader.Item("tb1_V_28")).ToString("#,0")
                    ERRCHK(200, OUTCNT) = If(OdbcReader.Item("tb1_V_25") = OdbcReader.Item("tb1_V_26") + OdbcReader.Item("tb1_V_27") + OdbcReader.Item("tb1_V_28"), "○", "×")
                    ERRCHK(9, OUTCNT) = "EV01004"
                    ERRCHK(73, OUTCNT) = Val(OdbcReader.Item("tb1_V_36")).ToString("#,0")
                    ERRCHK(137, OUTCNT) = Val(OdbcReader.Item("tb1_V_37") + OdbcReader.Item("tb1_V_38") + OdbcReader.Item("tb1_V_39")).ToString("#,0")
                    ERRCHK(201, OUTCNT) = If(OdbcReader.Item("tb1_V_36") = OdbcReader.Item("tb1_V_37") + OdbcReader.Item("tb1_V_38") + OdbcReader.Item("tb1_V_39"), "○", "×")
                    ERRCHK(10, OUTCNT) = "EV01005"
                    ERRCHK(74, OUTCNT) = Val(OdbcReader.Item("tb1_V_47")).ToString("#,0")
                    ERRCHK(138, OUTCNT) = Val(OdbcReader.Item("tb1_V_48") + OdbcReader.Item("tb1_V_49") + OdbcReader.Item("tb1_V_50")).ToString("#,0")
                    ERRCHK(202, OUTCNT) = If(OdbcReader.Item("tb1_V_47") = OdbcReader.Item("tb1_V_48") + OdbcReader.Item("tb1_V_49") + OdbcReader.Item("tb1_V_50"), "○", "×")
                    ERRCHK(11, OUTCNT) = "EV01006"
                    ERRCHK(75, OUTCNT) = Val(OdbcReader.Item("tb1_V_301")).ToString("#,0")
                    ERRCHK(139, OUTCNT) = Val(OdbcReader.Item("tb1_V_302") + OdbcReader.Item("tb1_V_303") + OdbcReader.Item("tb1_V_305")).ToString("#,0")
                    ERRCHK(203, OUTCNT) = If(OdbcReader.Item("tb1_V_301") = OdbcReader.Item("tb1_V_302") + OdbcReader.Item("tb1_V_303") + OdbcReader.Item("tb1_V_305"), "○", "×")
                    ERRCHK(12, OUTCNT) = "EV01007"
                    ERRCHK(76, OUTCNT) = Val(OdbcReader.Item("tb1_V_58")).ToString("#,0")
                    ERRCHK(140, OUTCNT) = Val(OdbcReader.Item("tb1_V_59") + OdbcReader.Item("tb1_V_60") + OdbcReader.Item("tb1_V_61")).ToString("#,0")
                    ERRCHK(204, OUTCNT) = If(OdbcReader.Item("tb1_V_58") = OdbcReader.Item("tb1_V_59") + OdbcReader.Item("tb1_V_60") + OdbcReader.Item("tb1_V_61"), "○", "×")
                    ERRCHK(13, OUTCNT) = "EV01008"
                    ERRCHK(77, OUTCNT) = Val(OdbcReader.Item("tb1_V_69")).ToString("#,0")
                    ERRCHK(141, OUTCNT) = Val(OdbcReader.Item("tb1_V_70") + OdbcReader.Item("tb1_V_71") + OdbcReader.Item("tb1_V_72")).ToString("#,0")
                    ERRCHK(205, OUTCNT) = If(OdbcReader.Item("tb1_V_69") = OdbcReader.Item("tb1_V_70") + OdbcReader.Item("tb1_V_71") + OdbcReader.Item("tb1_V_72"), "○", "×")
                    ERRCHK(14, OUTCNT) = "EV01009"
                    ERRCHK(78, OUTCNT) = Val(OdbcReader.Item("tb1_V_91")).ToString("#,0")
                    ERRCHK(142, OUTCNT) = Val(OdbcReader.Item("tb1_V_92") + OdbcReader.Item("tb1_V_93") + OdbcReader.Item("tb1_V_94")).ToString("#,0")
                    ERRCHK(206, OUTCNT) = If(OdbcReader.Item("tb1_V_91") = OdbcReader.Item("tb1_V_92") + OdbcReader.Item("tb1_V_93") + OdbcReader.Item("tb1_V_94"), "○", "×")
                    ERRCHK(15, OUTCNT) = "EV01010"
                    ERRCHK(79, OUTCNT) = Val(OdbcReader.Item("tb1_V_52A")).ToString("#,0")
                    ERRCHK(143, OUTCNT) = Val(OdbcReader.Item("tb1_V_53A") + OdbcReader.Item("tb1_V_54A") + OdbcReader.Item("tb1_V_55A")).ToString("#,0")
                    ERRCHK(207, OUTCNT) = If(OdbcReader.Item("tb1_V_52A") = OdbcReader.Item("tb1_V_53A") + OdbcReader.Item("tb1_V_54A") + OdbcReader.Item("tb1_V_55A"), "○", "×")
                    ERRCHK(16, OUTCNT) = "EV01011"
                    ERRCHK(80, OUTCNT) = Val(OdbcReader.Item("tb1_V_57A")).ToString("#,0")
                    ERRCHK(144, OUTCNT) = Val(OdbcReader.Item("tb1_V_58A") + OdbcReader.Item("tb1_V_59A") + OdbcReader.Item("tb1_V_60A")).ToString("#,0")
                    ERRCHK(208, OUTCNT) = If(OdbcReader.Item("tb1_V_57A") = OdbcReader.Item("tb1_V_58A") + OdbcReader.Item("tb1_V_59A") + OdbcReader.Item("tb1_V_60A"), "○", "×")
                    ' EV01012: the part must equal 70% of the total, truncated, minus V_111. With
                    ' V_3=1005, the product 703.5 is parsed as Decimal and truncated toward zero
                    ' to 703; with V_111=3 the expected value is 700.
                    ERRCHK(17, OUTCNT) = "EV01012"
                    ERRCHK(81, OUTCNT) = Val(OdbcReader.Item("tb1_V_4")).ToString("#,0")
                    ERRCHK(145, OUTCNT) = Val(Math.Truncate(Decimal.Parse(OdbcReader.Item("tb1_V_3") * 0.7)) - OdbcReader.Item("tb1_V_111")).ToString("#,0")
                    ERRCHK(209, OUTCNT) = If(OdbcReader.Item("tb1_V_4") = Math.Truncate(Decimal.Parse(OdbcReader.Item("tb1_V_3") * 0.7)) - OdbcReader.Item("tb1_V_111"), "○", "×")
                    ' EV01050 and the rules up to EV01055 remove the 区分 4/5 share from the total
                    ' before taking 70%, subtract a deduction, then add back the 区分 4/5 share of
                    ' the part. With V_14=1010 and a share of 10, 1000×0.7 gives 700; with
                    ' V_113=20 and a V_15 share of 5, the expected value is 685.
                    ERRCHK(18, OUTCNT) = "EV01050"
                    ERRCHK(82, OUTCNT) = Val(OdbcReader.Item("tb1_V_15")).ToString("#,0")
                    ERRCHK(146, OUTCNT) = Val(Math.Truncate(Decimal.Parse((OdbcReader.Item("tb1_V_14") - tb1_V_14) * 0.7)) - OdbcReader.Item("tb1_V_113") + tb1_V_15).ToString("#,0")
                    ERRCHK(210, OUTCNT) = If(OdbcReader.Item("tb1_V_15") = Math.Truncate(Decimal.Parse((OdbcReader.Item("tb1_V_14") - tb1_V_14) * 0.7)) - OdbcReader.Item("tb1_V_113") + tb1_V_15, "○", "×")
                    ERRCHK(19, OUTCNT) = "EV01051"
                    ERRCHK(83, OUTCNT) = Val(OdbcReader.Item("tb1_V_26")).ToString("#,0")
                    ERRCHK(147, OUTCNT) = Val(Math.Truncate(Decimal.Parse((OdbcReader.Item("tb1_V_25") - tb1_V_25) * 0.7)) - OdbcReader.Item("tb1_V_115") + tb1_V_26).ToString("#,0")
                    ERRCHK(211, OUTCNT) = If(OdbcReader.Item("tb1_V_26") = Math.Truncate(Decimal.Parse((OdbcReader.Item("tb1_V_25") - tb1_V_25) * 0.7)) - OdbcReader.Item("tb1_V_115") + tb1_V_26, "○", "×")
                    ERRCHK(20, OUTCNT) = "EV01052"
                    ERRCHK(84, OUTCNT) = Val(OdbcReader.Item("tb1_V_37")).ToString("#,0")
                    ERRCHK(148, OUTCNT) = Val(Math.Truncate(Decimal.Parse((OdbcReader.Item("tb1_V_36") - tb1_V_36) * 0.7)) - OdbcReader.Item("tb1_V_117") + tb1_V_37).ToString("#,0")
                    ERRCHK(212, OUTCNT) = If(OdbcReader.Item("tb1_V_37") = Math.Truncate(Decimal.Parse((OdbcReader.Item("tb1_V_36") - tb1_V_36) * 0.7)) - OdbcReader.Item("tb1_V_117") + tb1_V_37, "○", "×")
                    ERRCHK(21, OUTCNT) = "EV01053"
                    ERRCHK(85, OUTCNT) = Val(OdbcReader.Item("tb1_V_48")).ToString("#,0")
                    ERRCHK(149, OUTCNT) = Val(Math.Truncate(Decimal.Parse((OdbcReader.Item("tb1_V_47") - tb1_V_47) * 0.7)) - OdbcReader.Item("tb1_V_119") + tb1_V_48).ToString("#,0")
                    ERRCHK(213, OUTCNT) = If(OdbcReader.Item("tb1_V_48") = Math.Truncate(Decimal.Parse((OdbcReader.Item("tb1_V_47") - tb1_V_47) * 0.7)) - OdbcReader.Item("tb1_V_119") + tb1_V_48, "○", "×")
                    ERRCHK(22, OUTCNT) = "EV01054"
                    ERRCHK(86, OUTCNT) = Val(OdbcReader.Item("tb1_V_302")).ToString("#,0")
                    ERRCHK(150, OUTCNT) = Val(Math.Truncate(Decimal.Parse((OdbcReader.Item("tb1_V_301") - tb1_V_301) * 0.7)) - OdbcReader.Item("tb1_V_304") + tb1_V_302).ToString("#,0")
                    ERRCHK(214, OUTCNT) = If(OdbcReader.Item("tb1_V_302") = Math.Truncate(Decimal.Parse((OdbcReader.Item("tb1_V_301") - tb1_V_301) * 0.7)) - OdbcReader.Item("tb1_V_304") + tb1_V_302, "○", "×")
                    ' EV01018 and EV01019 follow the same formula, but their share comes only from
                    ' the single 区分=4 row (tb3), not from the 4+5 sums.
                    ERRCHK(23, OUTCNT) = "EV01018"
                    ERRCHK(87, OUTCNT) = Val(OdbcReader.Item("tb1_V_59")).ToString("#,0")
                    ERRCHK(151, OUTCNT) = Val(Math.Truncate(Decimal.Parse((OdbcReader.Item("tb1_V_58") - tb1_V_58) * 0.7)) - OdbcReader.Item("tb1_V_121") + tb1_V_59).ToString("#,0")
                    ERRCHK(215, OUTCNT) = If(OdbcReader.Item("tb1_V_59") = Math.Truncate(Decimal.Parse((OdbcReader.Item("tb1_V_58") - tb1_V_58) * 0.7)) - OdbcReader.Item("tb1_V_121") + tb1_V_59, "○", "×")
                    ERRCHK(24, OUTCNT) = "EV01019"
                    ERRCHK(88, OUTCNT) = Val(OdbcReader.Item("tb1_V_70")).ToString("#,0")
                    ERRCHK(152, OUTCNT) = Val(Math.Truncate(Decimal.Parse((OdbcReader.Item("tb1_V_69") - tb1_V_69) * 0.7)) - OdbcReader.Item("tb1_V_123") + tb1_V_70).ToString("#,0")
                    ERRCHK(216, OUTCNT) = If(OdbcReader.Item("tb1_V_70") = Math.Truncate(Decimal.Parse((OdbcReader.Item("tb1_V_69") - tb1_V_69) * 0.7)) - OdbcReader.Item("tb1_V_123") + tb1_V_70, "○", "×")
                    ERRCHK(25, OUTCNT) = "EV01055"
                    ERRCHK(89, OUTCNT) = Val(OdbcReader.Item("tb1_V_92")).ToString("#,0")
                    ERRCHK(153, OUTCNT) = Val(Math.Truncate(Decimal.Parse((OdbcReader.Item("tb1_V_91") - tb1_V_91) * 0.7)) - OdbcReader.Item("tb1_V_127") + tb1_V_92).ToString("#,0")
                    ERRCHK(217, OUTCNT) = If(OdbcReader.Item("tb1_V_92") = Math.Truncate(Decimal.Parse((OdbcReader.Item("tb1_V_91") - tb1_V_91) * 0.7)) - OdbcReader.Item("tb1_V_127") + tb1_V_92, "○", "×")
                    ' EV01021 and EV01022 take 70% with no deduction or adjustment. The expected
                    ' cell is the truncated Decimal formatted directly, and the verdict compares
                    ' the column against that same formatted text. V_52A=1001 gives 700.7, which
                    ' truncates to "700".
                    ERRCHK(26, OUTCNT) = "EV01021"
                    ERRCHK(90, OUTCNT) = Val(OdbcReader.Item("tb1_V_53A")).ToString("#,0")
                    ERRCHK(154, OUTCNT) = Math.Truncate(Decimal.Parse(OdbcReader.Item("tb1_V_52A") * 0.7)).ToString("#,0")
                    ERRCHK(218, OUTCNT) = If(OdbcReader.Item("tb1_V_53A") = Math.Truncate(Decimal.Parse(OdbcReader.Item("tb1_V_52A") * 0.7)).ToString("#,0"), "○", "×")
                    ERRCHK(27, OUTCNT) = "EV01022"
                    ERRCHK(91, OUTCNT) = Val(OdbcReader.Item("tb1_V_58A")).ToString("#,0")
                    ERRCHK(155, OUTCNT) = Math.Truncate(Decimal.Parse(OdbcReader.Item("tb1_V_57A") * 0.7)).ToString("#,0")
                    ERRCHK(219, OUTCNT) = If(OdbcReader.Item("tb1_V_58A") = Math.Truncate(Decimal.Parse(OdbcReader.Item("tb1_V_57A") * 0.7)).ToString("#,0"), "○", "×")
                    ' From here to EV01047 most rules are upper bounds: ○ when the left value is
                    ' at most the right, so equal values pass (V_1=5 and V_5=5 give ○).
                    ERRCHK(42, OUTCNT) = "EV01037"
                    ERRCHK(106, OUTCNT) = Val(OdbcReader.Item("tb1_V_1")).ToString("#,0")
                    ERRCHK(170, OUTCNT) = Val(OdbcReader.Item("tb1_V_5")).ToString("#,0")
                    ERRCHK(234, OUTCNT) = If(OdbcReader.Item("tb1_V_1") <= OdbcReader.Item("tb1_V_5"), "○", "×")
                    ERRCHK(43, OUTCNT) = "EV01038"
                    ERRCHK(107, OUTCNT) = Val(OdbcReader.Item("tb1_V_12")).ToString("#,0")
                    ERRCHK(171, OUTCNT) = Val(OdbcReader.Item("tb1_V_16")).ToString("#,0")
                    ERRCHK(235, OUTCNT) = If(OdbcReader.Item("tb1_V_12") <= OdbcReader.Item("tb1_V_16"), "○", "×")
                    ERRCHK(44, OUTCNT) = "EV01039"
                    ERRCHK(108, OUTCNT) = Val(OdbcReader.Item("tb1_V_23")).ToString("#,0")
                    ERRCHK(172, OUTCNT) = Val(OdbcReader.Item("tb1_V_27")).ToString("#,0")
                    ERRCHK(236, OUTCNT) = If(OdbcReader.Item("tb1_V_23") <= OdbcReader.Item("tb1_V_27"), "○", "×")
                    ERRCHK(45, OUTCNT) = "EV01040"
                    ERRCHK(109, OUTCNT) = Val(OdbcReader.Item("tb1_V_34")).ToString("#,0")
                    ERRCHK(173, OUTCNT) = Val(OdbcReader.Item("tb1_V_38")).ToString("#,0")
                    ERRCHK(237, OUTCNT) = If(OdbcReader.Item("tb1_V_34") <= OdbcReader.Item("tb1_V_38"), "○", "×")
                    ' EV01063 is the one rule in this run that requires equality instead of an
                    ' upper bound.
                    ERRCHK(46, OUTCNT) = "EV01063"
                    ERRCHK(110, OUTCNT) = Val(OdbcReader.Item("tb1_V_49")).ToString("#,0")
                    ERRCHK(174, OUTCNT) = Val(OdbcReader.Item("tb1_V_45")).ToString("#,0")
                    ERRCHK(238, OUTCNT) = If(OdbcReader.Item("tb1_V_49") = OdbcReader.Item("tb1_V_45"), "○", "×")
                    ERRCHK(47, OUTCNT) = "EV01042"
                    ERRCHK(111, OUTCNT) = Val(OdbcReader.Item("tb1_V_300")).ToString("#,0")
                    ERRCHK(175, OUTCNT) = Val(OdbcReader.Item("tb1_V_303")).ToString("#,0")
                    ERRCHK(239, OUTCNT) = If(OdbcReader.Item("tb1_V_300") <= OdbcReader.Item("tb1_V_303"), "○", "×")
                    ERRCHK(48, OUTCNT) = "EV01043"
                    ERRCHK(112, OUTCNT) = Val(OdbcReader.Item("tb1_V_56")).ToString("#,0")
                    ERRCHK(176, OUTCNT) = Val(OdbcReader.Item("tb1_V_60")).ToString("#,0")
                    ERRCHK(240, OUTCNT) = If(OdbcReader.Item("tb1_V_56") <= OdbcReader.Item("tb1_V_60"), "○", "×")
                    ERRCHK(49, OUTCNT) = "EV01044"
                    ERRCHK(113, OUTCNT) = Val(OdbcReader.Item("tb1_V_67")).ToString("#,0")
                    ERRCHK(177, OUTCNT) = Val(OdbcReader.Item("tb1_V_71")).ToString("#,0")
                    ERRCHK(241, OUTCNT) = If(OdbcReader.Item("tb1_V_67") <= OdbcReader.Item("tb1_V_71"), "○", "×")
                    ERRCHK(50, OUTCNT) = "EV01045"
                    ERRCHK(114, OUTCNT) = Val(OdbcReader.Item("tb1_V_89")).ToString("#,0")
                    ERRCHK(178, OUTCNT) = Val(OdbcReader.Item("tb1_V_93")).ToString("#,0")
                    ERRCHK(242, OUTCNT) = If(OdbcReader.Item("tb1_V_89") <= OdbcReader.Item("tb1_V_93"), "○", "×")
                    ERRCHK(51, OUTCNT) = "EV01046"
                    ERRCHK(115, OUTCNT) = Val(OdbcReader.Item("tb1_V_51A")).ToString("#,0")
                    ERRCHK(179, OUTCNT) = Val(OdbcReader.Item("tb1_V_54A")).ToString("#,0")
                    ERRCHK(243, OUTCNT) = If(OdbcReader.Item("tb1_V_51A") <= OdbcReader.Item("tb1_V_54A"), "○", "×")
                    ERRCHK(52, OUTCNT) = "EV01047"
                    ERRCHK(116, OUTCNT) = Val(OdbcReader.Item("tb1_V_56A")).ToString("#,0")
                    ERRCHK(180, OUTCNT) = Val(OdbcReader.Item("tb1_V_59A")).ToString("#,0")
                    ERRCHK(244, OUTCNT) = If(OdbcReader.Item("tb1_V_56A") <= OdbcReader.Item("tb1_V_59A"), "○", "×")
                    ' EV01060 applies the total-equals-sum-of-three-parts rule to the V_62A group.
                    ERRCHK(53, OUTCNT) = "EV01060"
                    ERRCHK(117, OUTCNT) = Val(OdbcReader.Item("tb1_V_62A")).ToString("#,0")
                    ERRCHK(181, OUTCNT) = Val(OdbcReader.Item("tb1_V_63A") + OdbcReader.Item("tb1_V_64A") + OdbcReader.Item("tb1_V_65A")).ToString("#,0")
                    ERRCHK(245, OUTCNT) = If(OdbcReader.Item("tb1_V_62A") = OdbcReader.Item("tb1_V_63A") + OdbcReader.Item("tb1_V_64A") + OdbcReader.Item("tb1_V_65A"), "○", "×")
                    ' EV01061 uses the 70% formula with the share taken only from the 区分=5 row
                    ' (tb4), and V_118A as the deduction.
                    ERRCHK(54, OUTCNT) = "EV01061"
                    ERRCHK(118, OUTCNT) = Val(OdbcReader.Item("tb1_V_63A")).ToString("#,0")
                    ERRCHK(182, OUTCNT) = Val(Math.Truncate(Decimal.Parse((OdbcReader.Item("tb1_V_62A") - tb1_V_62A) * 0.7)) - OdbcReader.Item("tb1_V_118A") + tb1_V_63A).ToString("#,0")
                    ERRCHK(246, OUTCNT) = If(OdbcReader.Item("tb1_V_63A") = Math.Truncate(Decimal.Parse((OdbcReader.Item("tb1_V_62A") - tb1_V_62A) * 0.7)) - OdbcReader.Item("tb1_V_118A") + tb1_V_63A, "○", "×")
                    ' EV01062 returns to the upper-bound form: V_61A must not exceed V_64A.
                    ERRCHK(55, OUTCNT) = "EV01062"
                    ERRCHK(119, OUTCNT) = Val(OdbcReader.Item("tb1_V_61A")).ToString("#,0")
                    ERRCHK(183, OUTCNT) = Val(OdbcReader.Item("tb1_V_64A")).ToString("#,0")
                    ERRCHK(247, OUTCNT) = If(OdbcReader.Item("tb1_V_61A") <= OdbcReader.Item("tb1_V_64A"), "○", "×")
                Loop
            End If
            ' The reader is disposed and cleared here on success so that the Finally block, which
            ' checks for Nothing, does not dispose it a second time.
            OdbcReader.Dispose()
            OdbcReader = Nothing

            別VCHK年61 = True
        Catch ex As Exception
            ' The message is prefixed with the method name, and the original exception is kept as
            ' the inner exception for the caller.
            Throw New Exception("別VCHK年61 " & ex.Message, ex)
        Finally
            ' Reached with a live reader only when an exception left the Try before the normal
            ' dispose.
            If OdbcReader IsNot Nothing Then
                OdbcReader.Dispose()
            End If
        End Try

    End Function
#End Region

End Class
End Namespace
