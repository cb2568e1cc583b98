' Checks the formula breakdown of the Ｖ表（２） input items. It reads every 区分 2 row of 別表V for the
' given month, prefecture code and insurer code, and joins each row to the row with the same keys
' one NENDO later. For each row it adds one result column to the shared ERRCHK array. Each column
' holds the row's keys, a sheet label, and, per check code, the two compared values with ○ or ×.
' The column index comes from the class-level OUTCNT, so repeated calls keep appending to the same
' array.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class ClsCheckTan

    ''' <summary>
    ''' Returns True once every matching row has been written to ERRCHK. Any failure is rethrown
    ''' with the method name in front, so callers see either True or an exception.
    ''' </summary>
    Public Function 別VCHK52(gﾈﾝﾄﾞ As String, gﾈﾝｹﾞﾂ As String,
                              gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer) As Boolean

        'チェック17：数式内訳表の入力項目チェック
        Dim conn As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        ' Holds the joined row's values as strings, with slots 0 to 6 used. They are reset to "0"
        ' for every row, so a missing or Null joined value later reads as 0 through Val.
        Dim MAXCHK(7) As String
        strSQL = "SELECT "
        strSQL &= " tb1.NENDO As tb1_NENDO"
        strSQL &= ", tb1.TUKI As tb1_TUKI"
        strSQL &= ", tb1.TCD As tb1_TCD"
        strSQL &= ", tb1.HCD As tb1_HCD"
        strSQL &= ", tb1.V_14 As tb1_V_14"
        strSQL &= ", tb1.V_15 As tb1_V_15"
        strSQL &= ", tb1.V_16 As tb1_V_16"
        strSQL &= ", tb1.V_17 As tb1_V_17"
        strSQL &= ", tb1.V_25 As tb1_V_25"
        strSQL &= ", tb1.V_26 As tb1_V_26"
        strSQL &= ", tb1.V_27 As tb1_V_27"
        strSQL &= ", tb1.V_28 As tb1_V_28"
        strSQL &= ", tb1.V_36 As tb1_V_36"
        strSQL &= ", tb1.V_37 As tb1_V_37"
        strSQL &= ", tb1.V_38 As tb1_V_38"
        strSQL &= ", tb1.V_39 As tb1_V_39"
        strSQL &= ", tb1.V_47 As tb1_V_47"
        strSQL &= ", tb1.V_48 As tb1_V_48"
        strSQL &= ", tb1.V_49 As tb1_V_49"
        strSQL &= ", tb1.V_50 As tb1_V_50"
        strSQL &= ", tb1.V_301 As tb1_V_301"
        strSQL &= ", tb1.V_302 As tb1_V_302"
        strSQL &= ", tb1.V_303 As tb1_V_303"
        strSQL &= ", tb1.V_305 As tb1_V_305"
        strSQL &= ", tb1.V_91 As tb1_V_91"
        strSQL &= ", tb1.V_92 As tb1_V_92"
        strSQL &= ", tb1.V_93 As tb1_V_93"
        strSQL &= ", tb1.V_94 As tb1_V_94"
        strSQL &= ", tb1.区分 As tb1_区分"

        ' These current-row columns are the ones that may be swapped for the joined row's values
        ' of the same name when the comparison source is chosen further down.
        strSQL &= ", tb1.V_12 As tb1_V_12"
        strSQL &= ", tb1.V_23 As tb1_V_23"
        strSQL &= ", tb1.V_34 As tb1_V_34"
        strSQL &= ", tb1.V_45 As tb1_V_45"
        strSQL &= ", tb1.V_300 As tb1_V_300"
        strSQL &= ", tb1.V_89 As tb1_V_89"
        strSQL &= ", tb1.V_62A As tb1_V_62A"
        strSQL &= ", tb1.V_63A As tb1_V_63A"
        strSQL &= ", tb1.V_64A As tb1_V_64A"
        strSQL &= ", tb1.V_65A As tb1_V_65A"
        strSQL &= ", tb1.V_61A As tb1_V_61A"

        ' These tb2 columns come back as Null whenever no row exists one NENDO later, because the
        ' join is a LEFT JOIN.
        strSQL &= ", tb2.V_12 As tb2_V_12"
        strSQL &= ", tb2.V_23 As tb2_V_23"
        strSQL &= ", tb2.V_34 As tb2_V_34"
        strSQL &= ", tb2.V_45 As tb2_V_45"
        strSQL &= ", tb2.V_300 As tb2_V_300"
        strSQL &= ", tb2.V_89 As tb2_V_89"
        strSQL &= ", tb2.V_61A As tb2_V_61A"

        strSQL &= " FROM 別表V As tb1 "
        strSQL &= " LEFT JOIN 別表V As tb2"
        ' The joined row must match on month, prefecture, insurer and 区分, with its NENDO exactly
        ' one year after tb1's.
        strSQL &= " ON(tb2.TUKI=tb1.TUKI AND tb2.TCD=tb1.TCD AND tb2.HCD=tb1.HCD AND tb2.NENDO=(tb1.NENDO + interval '1 years') AND tb2.区分=tb1.区分)"
        ' Single quotes in the month string are doubled so they stay inside the SQL literal. The
        ' two integer codes are concatenated as plain numbers.
        strSQL &= " WHERE tb1.TUKI='" & Replace(gﾈﾝｹﾞﾂ, "'", "''") & "' AND tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " AND tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " AND tb1.区分=2 "
        '　[PUB023] 2023.04
        '「保険者別表Ｖ表２（区分：２）」内の「Ｖー62A被保険者数」が入力されている場合
        '「現年度Ｖ－63A（＜＜下段＞＞40歳～64歳人数のうち生活習慣病要受診者数）≦Ｖ－62A*0.8」以外の場合
        '=======================================

        別VCHK52 = False
        Try
            ' The reader is disposed and set to Nothing further down, on success and in Finally.
            conn = dbj.ExecuteSql2(strSQL)

            If conn.HasRows Then
                Do Until conn.Read() = False
                    Dim N_NENDO As Date = conn("tb1_NENDO")

                    '前年度に"0"を設定
                    For i As Integer = 0 To 7
                        ' The reset runs before each row, so values from an earlier row's joined
                        ' record never carry into the next row.
                        MAXCHK(i) = "0"
                    Next

                    If conn.HasRows Then
                        '前期がある
                        If Not IsDBNull(conn("tb2_V_12")) Then
                            ' Each slot is overwritten only for non-Null columns. A slot with no
                            ' value keeps the "0" string.
                            MAXCHK(0) = conn("tb2_V_12")
                        End If
                        If Not IsDBNull(conn("tb2_V_23")) Then
                            MAXCHK(1) = conn("tb2_V_23")
                        End If
                        If Not IsDBNull(conn("tb2_V_34")) Then
                            MAXCHK(2) = conn("tb2_V_34")
                        End If
                        If Not IsDBNull(conn("tb2_V_45")) Then
                            MAXCHK(3) = conn("tb2_V_45")
                        End If
                        If Not IsDBNull(conn("tb2_V_300")) Then
                            MAXCHK(4) = conn("tb2_V_300")
                        End If
                        If Not IsDBNull(conn("tb2_V_89")) Then
                            MAXCHK(5) = conn("tb2_V_89")
                        End If
                        If Not IsDBNull(conn("tb2_V_61A")) Then
                            MAXCHK(6) = conn("tb2_V_61A")
                        End If

                    End If

                    ' Formatting the date to yyyy/MM/dd and parsing it back drops any time-of-day
                    ' part before the year and month are compared.
                    Dim i_NENDO As Date = Date.Parse(Date.Parse(conn("tb1_NENDO")).ToString("yyyy/MM/dd"))
                    Dim i_TUKI As Date = Date.Parse(Date.Parse(conn("tb1_TUKI")).ToString("yyyy/MM/dd"))

                    Dim i_NENDO_KA As Decimal
                    ' Gives 0 when TUKI is not in month 05. When it is in month 05, gives 1 if
                    ' TUKI's year equals NENDO's year and 2 otherwise. For example, a month-05
                    ' TUKI one calendar year after its NENDO gives 2.
                    i_NENDO_KA = If(i_TUKI.ToString("MM") = "05", If(i_NENDO.ToString("yyyy") = i_TUKI.ToString("yyyy"), 1, 2), 0)
                    Dim i_TUKI_KA As String = i_TUKI.ToString("MM")

                    ' Only when the flag is 2 (a month-05 TUKI in a later year than its NENDO)
                    ' does the left side of the cross-item checks come from the joined row. In
                    ' every other case it comes from the current row.
                    Dim V_12_62A As Decimal = If(i_NENDO_KA = 2 And i_TUKI_KA = "05", Val(MAXCHK(0)), conn("tb1_V_12"))
                    Dim V_23_62A As Decimal = If(i_NENDO_KA = 2 And i_TUKI_KA = "05", Val(MAXCHK(1)), conn("tb1_V_23"))
                    Dim V_34_62A As Decimal = If(i_NENDO_KA = 2 And i_TUKI_KA = "05", Val(MAXCHK(2)), conn("tb1_V_34"))
                    Dim V_45_62A As Decimal = If(i_NENDO_KA = 2 And i_TUKI_KA = "05", Val(MAXCHK(3)), conn("tb1_V_45"))
                    Dim V_300_62A As Decimal = If(i_NENDO_KA = 2 And i_TUKI_KA = "05", Val(MAXCHK(4)), conn("tb1_V_300"))
                    Dim V_89_62A As Decimal = If(i_NENDO_KA = 2 And i_TUKI_KA = "05", Val(MAXCHK(5)), conn("tb1_V_89"))
                    Dim V_61A_62A As Decimal = If(i_NENDO_KA = 2 And i_TUKI_KA = "05", Val(MAXCHK(6)), conn("tb1_V_61A"))


                    ' Every fetched row gets its own column: the index is raised first, then that
                    ' column is written.
                    OUTCNT += 1

                    ' ReDim Preserve may only grow the last dimension, so the 401 item slots stay
                    ' fixed and only the row count grows, keeping earlier rows' data.
                    ReDim Preserve ERRCHK(400, OUTCNT)

                    ' Slots 0 to 3 hold the row's NENDO, TUKI (blank if Null), prefecture code and
                    ' insurer code.
                    ERRCHK(0, OUTCNT) = Date.Parse(conn("tb1_NENDO")).ToString("yyyy/MM/dd")
                    If Not IsDBNull(conn("tb1_TUKI")) Then
                        ERRCHK(1, OUTCNT) = Date.Parse(conn("tb1_TUKI")).ToString("yyyy/MM/dd")
                    Else
                        ERRCHK(1, OUTCNT) = ""
                    End If
                    ERRCHK(2, OUTCNT) = conn("tb1_TCD")
                    ERRCHK(3, OUTCNT) = conn("tb1_HCD")
                    ' The label and the value in slot 5 (3 or 4) mark whether the row is reported
                    ' as the current year or as the previous year. The previous-year form is used
                    ' only when the flag is 2.
                    ERRCHK(4, OUTCNT) = If(i_NENDO_KA = 0 Or i_NENDO_KA = 1, "給付別表Ｖ表（２）", "給付別表Ｖ表（２）［前年度］")
                    ERRCHK(5, OUTCNT) = If(i_NENDO_KA = 0 Or i_NENDO_KA = 1, 3, 4)

                    ' Each check uses four slots spaced 64 apart: the code at k, the left value at
                    ' k+64, the right value at k+128 and the result at k+192. Here k is 7, so the
                    ' slots are 71, 135 and 199.
                    ERRCHK(7, OUTCNT) = "EV02002"
                    ERRCHK(71, OUTCNT) = Val(conn("tb1_V_14")).ToString("#,0")
                    ' The three database values are added first and the sum is formatted. The
                    ' total check passes only when V_14 equals V_15+V_16+V_17 exactly.
                    ERRCHK(135, OUTCNT) = Val(conn("tb1_V_15") + conn("tb1_V_16") + conn("tb1_V_17")).ToString("#,0")
                    ERRCHK(199, OUTCNT) = If(conn("tb1_V_14") = conn("tb1_V_15") + conn("tb1_V_16") + conn("tb1_V_17"), "○", "×")

                    ERRCHK(8, OUTCNT) = "EV02003"
                    ERRCHK(72, OUTCNT) = Val(conn("tb1_V_25")).ToString("#,0")
                    ERRCHK(136, OUTCNT) = Val(conn("tb1_V_26") + conn("tb1_V_27") + conn("tb1_V_28")).ToString("#,0")
                    ERRCHK(200, OUTCNT) = If(conn("tb1_V_25") = conn("tb1_V_26") + conn("tb1_V_27") + conn("tb1_V_28"), "○", "×")

                    ERRCHK(9, OUTCNT) = "EV02004"
                    ERRCHK(73, OUTCNT) = Val(conn("tb1_V_36")).ToString("#,0")
                    ERRCHK(137, OUTCNT) = Val(conn("tb1_V_37") + conn("tb1_V_38") + conn("tb1_V_39")).ToString("#,0")
                    ERRCHK(201, OUTCNT) = If(conn("tb1_V_36") = conn("tb1_V_37") + conn("tb1_V_38") + conn("tb1_V_39"), "○", "×")

                    ERRCHK(10, OUTCNT) = "EV02005"
                    ERRCHK(74, OUTCNT) = Val(conn("tb1_V_47")).ToString("#,0")
                    ERRCHK(138, OUTCNT) = Val(conn("tb1_V_48") + conn("tb1_V_49") + conn("tb1_V_50")).ToString("#,0")
                    ERRCHK(202, OUTCNT) = If(conn("tb1_V_47") = conn("tb1_V_48") + conn("tb1_V_49") + conn("tb1_V_50"), "○", "×")

                    ERRCHK(11, OUTCNT) = "EV02006"
                    ERRCHK(75, OUTCNT) = Val(conn("tb1_V_301")).ToString("#,0")
                    ' This total check uses V_305 as the third part, not V_304.
                    ERRCHK(139, OUTCNT) = Val(conn("tb1_V_302") + conn("tb1_V_303") + conn("tb1_V_305")).ToString("#,0")
                    ERRCHK(203, OUTCNT) = If(conn("tb1_V_301") = conn("tb1_V_302") + conn("tb1_V_303") + conn("tb1_V_305"), "○", "×")

                    ERRCHK(14, OUTCNT) = "EV02009"
                    ERRCHK(78, OUTCNT) = Val(conn("tb1_V_91")).ToString("#,0")
                    ERRCHK(142, OUTCNT) = Val(conn("tb1_V_92") + conn("tb1_V_93") + conn("tb1_V_94")).ToString("#,0")
                    ERRCHK(206, OUTCNT) = If(conn("tb1_V_91") = conn("tb1_V_92") + conn("tb1_V_93") + conn("tb1_V_94"), "○", "×")

                    ERRCHK(18, OUTCNT) = "EV02013"
                    ERRCHK(82, OUTCNT) = Val(conn("tb1_V_15")).ToString("#,0")
                    ' Both the displayed value and the comparison use the truncated 80 percent of
                    ' the total. For example, V_14 of 13 gives 10.4, truncated to 10, so V_15 must
                    ' be exactly 10 to get ○.
                    ERRCHK(146, OUTCNT) = Math.Truncate(Decimal.Parse(conn("tb1_V_14") * 0.8)).ToString("#,0")
                    ERRCHK(210, OUTCNT) = If(conn("tb1_V_15") = Math.Truncate(Decimal.Parse(conn("tb1_V_14") * 0.8)), "○", "×")

                    ERRCHK(19, OUTCNT) = "EV02014"
                    ERRCHK(83, OUTCNT) = Val(conn("tb1_V_26")).ToString("#,0")
                    ERRCHK(147, OUTCNT) = Math.Truncate(Decimal.Parse(conn("tb1_V_25") * 0.8)).ToString("#,0")
                    ERRCHK(211, OUTCNT) = If(conn("tb1_V_26") = Math.Truncate(Decimal.Parse(conn("tb1_V_25") * 0.8)), "○", "×")

                    ERRCHK(20, OUTCNT) = "EV02015"
                    ERRCHK(84, OUTCNT) = Val(conn("tb1_V_37")).ToString("#,0")
                    ERRCHK(148, OUTCNT) = Math.Truncate(Decimal.Parse(conn("tb1_V_36") * 0.8)).ToString("#,0")
                    ERRCHK(212, OUTCNT) = If(conn("tb1_V_37") = Math.Truncate(Decimal.Parse(conn("tb1_V_36") * 0.8)), "○", "×")

                    ERRCHK(21, OUTCNT) = "EV02016"
                    ERRCHK(85, OUTCNT) = Val(conn("tb1_V_48")).ToString("#,0")
                    ERRCHK(149, OUTCNT) = Math.Truncate(Decimal.Parse(conn("tb1_V_47") * 0.8)).ToString("#,0")
                    ERRCHK(213, OUTCNT) = If(conn("tb1_V_48") = Math.Truncate(Decimal.Parse(conn("tb1_V_47") * 0.8)), "○", "×")

                    ERRCHK(22, OUTCNT) = "EV02017"
                    ERRCHK(86, OUTCNT) = Val(conn("tb1_V_302")).ToString("#,0")
                    ERRCHK(150, OUTCNT) = Math.Truncate(Decimal.Parse(conn("tb1_V_301") * 0.8)).ToString("#,0")
                    ERRCHK(214, OUTCNT) = If(conn("tb1_V_302") = Math.Truncate(Decimal.Parse(conn("tb1_V_301") * 0.8)), "○", "×")


                    ERRCHK(25, OUTCNT) = "EV02020"
                    ERRCHK(89, OUTCNT) = Val(conn("tb1_V_92")).ToString("#,0")
                    ERRCHK(153, OUTCNT) = Math.Truncate(Decimal.Parse(conn("tb1_V_91") * 0.8)).ToString("#,0")
                    ERRCHK(217, OUTCNT) = If(conn("tb1_V_92") = Math.Truncate(Decimal.Parse(conn("tb1_V_91") * 0.8)), "○", "×")

                    ' In this cross-item group the check code is blank when the flag is 1, but the
                    ' values and the ○/× result are still filled in.
                    ERRCHK(43, OUTCNT) = If(i_NENDO_KA = 1, "", "EV02038")
                    ERRCHK(107, OUTCNT) = V_12_62A.ToString("#,0")
                    ERRCHK(171, OUTCNT) = Val(conn("tb1_V_16")).ToString("#,0")
                    ' Passes when the selected V_12 (current row, or the joined row when the flag
                    ' is 2) is no greater than the current row's V_16.
                    ERRCHK(235, OUTCNT) = If(V_12_62A <= conn("tb1_V_16"), "○", "×")

                    ERRCHK(44, OUTCNT) = If(i_NENDO_KA = 1, "", "EV02039")
                    ERRCHK(108, OUTCNT) = V_23_62A.ToString("#,0")
                    ERRCHK(172, OUTCNT) = Val(conn("tb1_V_27")).ToString("#,0")
                    ERRCHK(236, OUTCNT) = If(V_23_62A <= conn("tb1_V_27"), "○", "×")

                    ERRCHK(45, OUTCNT) = If(i_NENDO_KA = 1, "", "EV02040")
                    ERRCHK(109, OUTCNT) = V_34_62A.ToString("#,0")
                    ERRCHK(173, OUTCNT) = Val(conn("tb1_V_38")).ToString("#,0")
                    ERRCHK(237, OUTCNT) = If(V_34_62A <= conn("tb1_V_38"), "○", "×")

                    ERRCHK(46, OUTCNT) = If(i_NENDO_KA = 1, "", "EV02055")
                    ERRCHK(110, OUTCNT) = V_45_62A.ToString("#,0")
                    ERRCHK(174, OUTCNT) = Val(conn("tb1_V_49")).ToString("#,0")
                    ' Unlike its neighbours in this group, this pair passes only when the two
                    ' values are equal.
                    ERRCHK(238, OUTCNT) = If(V_45_62A = conn("tb1_V_49"), "○", "×")

                    ERRCHK(47, OUTCNT) = If(i_NENDO_KA = 1, "", "EV02042")
                    ERRCHK(111, OUTCNT) = V_300_62A.ToString("#,0")
                    ERRCHK(175, OUTCNT) = Val(conn("tb1_V_303")).ToString("#,0")
                    ERRCHK(239, OUTCNT) = If(V_300_62A <= conn("tb1_V_303"), "○", "×")

                    ERRCHK(50, OUTCNT) = If(i_NENDO_KA = 1, "", "EV02045")
                    ERRCHK(114, OUTCNT) = V_89_62A.ToString("#,0")
                    ERRCHK(178, OUTCNT) = Val(conn("tb1_V_93")).ToString("#,0")
                    ERRCHK(242, OUTCNT) = If(V_89_62A <= conn("tb1_V_93"), "○", "×")

                    ERRCHK(55, OUTCNT) = "EV02050"
                    ' This breakdown check always carries its code, whatever the flag. It requires
                    ' V_62A to equal V_63A+V_64A+V_65A.
                    ERRCHK(119, OUTCNT) = Val(conn("tb1_V_62A")).ToString("#,0")
                    ERRCHK(183, OUTCNT) = Val(conn("tb1_V_63A") + conn("tb1_V_64A") + conn("tb1_V_65A")).ToString("#,0")
                    ERRCHK(247, OUTCNT) = If(conn("tb1_V_62A") = conn("tb1_V_63A") + conn("tb1_V_64A") + conn("tb1_V_65A"), "○", "×")

                    ERRCHK(56, OUTCNT) = If(i_NENDO_KA = 1, "", "EV02051")
                    ' The selected V_61A must not exceed the current row's V_64A. The code is
                    ' blank when the flag is 1, as in the group above.
                    ERRCHK(120, OUTCNT) = V_61A_62A.ToString("#,0")
                    ERRCHK(184, OUTCNT) = Val(conn("tb1_V_64A")).ToString("#,0")
                    ERRCHK(248, OUTCNT) = If(V_61A_62A <= conn("tb1_V_64A"), "○", "×")

                    ERRCHK(59, OUTCNT) = "EV02054"
                    ERRCHK(123, OUTCNT) = Val(conn("tb1_V_63A")).ToString("#,0")
                    ' Same truncated 80 percent rule as the earlier checks. For example, V_62A of
                    ' 25 gives 20, so V_63A must be exactly 20.
                    ERRCHK(187, OUTCNT) = Math.Truncate(Decimal.Parse(conn("tb1_V_62A") * 0.8)).ToString("#,0")
                    ERRCHK(251, OUTCNT) = If(conn("tb1_V_63A") = Math.Truncate(Decimal.Parse(conn("tb1_V_62A") * 0.8)), "○", "×")

                Loop

            End If
            ' Setting the reader to Nothing after disposing it stops Finally from disposing it a
            ' second time on the normal path.
            conn.Dispose()
            conn = Nothing
        Catch ex As Exception
            ' The message is prefixed with the method name and the original exception is kept as
            ' the inner exception.
            Throw New Exception("別VCHK52 " _
                & ex.Message, ex)
        Finally
            If conn IsNot Nothing Then conn.Dispose()
        End Try

        別VCHK52 = True
    End Function

End Class
End Namespace
