' Runs the second table N check for one year, prefecture code and insurer code, reading rows of
' 別表N年 with 区分=2 and appending one column per row to the class-level ERRCHK array, counted by
' OUTCNT and shared with the other check functions. For each row it writes the identifiers and
' then two kinds of check. The first kind, seven times, tests that a total equals the sum of its
' three parts. The second kind, six times, tests that a part is at least 43% of its total. Each
' result is stored as a code, a shown value, a computed value and a ○/× mark. The function returns
' True once every row is written, and any error is rethrown with the function name in front.
Imports System.Math
Imports iTextSharp.text.pdf
Imports iTextSharp.text

Namespace KLTAN13
Partial Public Class ClsCheckTan

    '①給付別表Ｎ表（２）ﾁｪｯｸ
    Function 別NCHK年52_2(ByVal gﾈﾝﾄﾞ As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer) As Boolean
        ' Starts as Nothing so the Finally block can tell whether the reader was ever opened
        ' before disposing it.
        Dim dr As System.Data.Odbc.OdbcDataReader = Nothing
        Dim msg As String = ""

        'SQL文の作成
        msg = "SELECT "
        msg &= " tb1.NENDO  As tb1_NENDO"
        msg &= ", tb1.TCD   As tb1_TCD"
        msg &= ", tb1.HCD   As tb1_HCD"
        msg &= ", tb1.N_12  As tb1_N_12"
        msg &= ", tb1.N_13  As tb1_N_13"
        msg &= ", tb1.N_14  As tb1_N_14"
        msg &= ", tb1.N_15  As tb1_N_15"
        msg &= ", tb1.N_22  As tb1_N_22"
        msg &= ", tb1.N_23  As tb1_N_23"
        msg &= ", tb1.N_24  As tb1_N_24"
        msg &= ", tb1.N_25  As tb1_N_25"
        msg &= ", tb1.N_32  As tb1_N_32"
        msg &= ", tb1.N_33  As tb1_N_33"
        msg &= ", tb1.N_34  As tb1_N_34"
        msg &= ", tb1.N_35  As tb1_N_35"
        msg &= ", tb1.N_42  As tb1_N_42"
        msg &= ", tb1.N_43  As tb1_N_43"
        msg &= ", tb1.N_44  As tb1_N_44"
        msg &= ", tb1.N_45  As tb1_N_45"
        msg &= ", tb1.N_102 As tb1_N_102"
        msg &= ", tb1.N_103 As tb1_N_103"
        msg &= ", tb1.N_104 As tb1_N_104"
        msg &= ", tb1.N_105 As tb1_N_105"
        msg &= ", tb1.N_82  As tb1_N_82"
        msg &= ", tb1.N_83  As tb1_N_83"
        msg &= ", tb1.N_84  As tb1_N_84"
        msg &= ", tb1.N_85  As tb1_N_85"
        msg &= ", tb1.N_112 As tb1_N_112"
        msg &= ", tb1.N_113 As tb1_N_113"
        msg &= ", tb1.N_114 As tb1_N_114"
        msg &= ", tb1.N_115 As tb1_N_115"
        msg &= " FROM 別表N年 As tb1 "
        ' Only the year is text, so it is quoted and its single quotes are doubled. The two codes
        ' are Integers and are joined in unquoted.
        msg &= " where tb1.NENDO='" & Replace(gﾈﾝﾄﾞ, "'", "''") & "' AND " &
            "tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " AND tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ &
            " AND tb1.区分=2 "
        別NCHK年52_2 = False
        Try

            'SQL実行
            dr = dbj.ExecuteSql2(msg)

            ' With no matching rows nothing is added to ERRCHK and the function still returns
            ' True.
            If dr.HasRows = True Then
                While dr.Read()
                    Dim tb1_NENDO As Date = dr("tb1_NENDO")

                    ' OUTCNT is raised first so the new column index is OUTCNT. ReDim Preserve can
                    ' only grow the last dimension, so each record is a column and rows 0 to 400
                    ' stay fixed.
                    OUTCNT = OUTCNT + 1
                    ReDim Preserve ERRCHK(400, OUTCNT)

                    ' The year value is reparsed and stored in yyyy/MM/dd form.
                    ERRCHK(0, OUTCNT) = Date.Parse(dr("tb1_NENDO")).ToString("yyyy/MM/dd")
                    ERRCHK(2, OUTCNT) = dr("tb1_TCD")
                    ERRCHK(3, OUTCNT) = dr("tb1_HCD")
                    ERRCHK(4, OUTCNT) = "給付別表Ｎ表（２）"
                    ERRCHK(5, OUTCNT) = 7
                    ' Each check uses four rows 64 apart: code, shown value, computed value and
                    ' ○/× mark, here rows 7, 71, 135 and 199.
                    ERRCHK(7, OUTCNT) = "EN02002"
                    ERRCHK(71, OUTCNT) = Val(dr("tb1_N_12")).ToString("#,0")
                    ' The three parts are added before Val and formatting. For example, a total of
                    ' 100 with parts 30, 40 and 30 gives 100 on both sides and a ○ mark.
                    ERRCHK(135, OUTCNT) = Val(dr("tb1_N_13") + dr("tb1_N_14") + dr("tb1_N_15")).ToString("#,0")
                    ERRCHK(199, OUTCNT) = If(dr("tb1_N_12") = dr("tb1_N_13") + dr("tb1_N_14") + dr("tb1_N_15"), "○", "×")

                    ERRCHK(8, OUTCNT) = "EN02003"
                    ERRCHK(72, OUTCNT) = Val(dr("tb1_N_22")).ToString("#,0")
                    ERRCHK(136, OUTCNT) = Val(dr("tb1_N_23") + dr("tb1_N_24") + dr("tb1_N_25")).ToString("#,0")
                    ERRCHK(200, OUTCNT) = If(dr("tb1_N_22") = dr("tb1_N_23") + dr("tb1_N_24") + dr("tb1_N_25"), "○", "×")

                    ERRCHK(9, OUTCNT) = "EN02004"
                    ERRCHK(73, OUTCNT) = Val(dr("tb1_N_32")).ToString("#,0")
                    ERRCHK(137, OUTCNT) = Val(dr("tb1_N_33") + dr("tb1_N_34") + dr("tb1_N_35")).ToString("#,0")
                    ERRCHK(201, OUTCNT) = If(dr("tb1_N_32") = dr("tb1_N_33") + dr("tb1_N_34") + dr("tb1_N_35"), "○", "×")

                    ERRCHK(10, OUTCNT) = "EN02005"
                    ERRCHK(74, OUTCNT) = Val(dr("tb1_N_42")).ToString("#,0")
                    ERRCHK(138, OUTCNT) = Val(dr("tb1_N_43") + dr("tb1_N_44") + dr("tb1_N_45")).ToString("#,0")
                    ERRCHK(202, OUTCNT) = If(dr("tb1_N_42") = dr("tb1_N_43") + dr("tb1_N_44") + dr("tb1_N_45"), "○", "×")

                    ERRCHK(11, OUTCNT) = "EN02006"
                    ERRCHK(75, OUTCNT) = Val(dr("tb1_N_102")).ToString("#,0")
                    ERRCHK(139, OUTCNT) = Val(dr("tb1_N_103") + dr("tb1_N_104") + dr("tb1_N_105")).ToString("#,0")
                    ERRCHK(203, OUTCNT) = If(dr("tb1_N_102") = dr("tb1_N_103") + dr("tb1_N_104") + dr("tb1_N_105"), "○", "×")

                    ' Check rows 12 and 13 are not written here, so their cells in this column
                    ' stay as they were.
                    ERRCHK(14, OUTCNT) = "EN02009"
                    ERRCHK(78, OUTCNT) = Val(dr("tb1_N_82")).ToString("#,0")
                    ERRCHK(142, OUTCNT) = Val(dr("tb1_N_83") + dr("tb1_N_84") + dr("tb1_N_85")).ToString("#,0")
                    ERRCHK(206, OUTCNT) = If(dr("tb1_N_82") = dr("tb1_N_83") + dr("tb1_N_84") + dr("tb1_N_85"), "○", "×")

                    ERRCHK(15, OUTCNT) = "EN02010"
                    ERRCHK(79, OUTCNT) = Val(dr("tb1_N_112")).ToString("#,0")
                    ERRCHK(143, OUTCNT) = Val(dr("tb1_N_113") + dr("tb1_N_114") + dr("tb1_N_115")).ToString("#,0")
                    ERRCHK(207, OUTCNT) = If(dr("tb1_N_112") = dr("tb1_N_113") + dr("tb1_N_114") + dr("tb1_N_115"), "○", "×")

                    ' From here the rows check that a part is at least 43% of its total, with code
                    ' row 27 giving rows 91, 155 and 219.
                    ERRCHK(27, OUTCNT) = "EN02122"
                    ERRCHK(91, OUTCNT) = Val(dr("tb1_N_13")).ToString("#,0")
                    ' The product is parsed to Decimal and truncated toward zero. A total of 999
                    ' gives 429.57, truncated to 429, so a part of 429 or more gets ○.
                    ERRCHK(155, OUTCNT) = Truncate(Decimal.Parse(dr("tb1_N_12") * 0.43)).ToString("#,0")
                    ERRCHK(219, OUTCNT) = If(dr("tb1_N_13") >= Truncate(Decimal.Parse(dr("tb1_N_12") * 0.43)), "○", "×")

                    ERRCHK(28, OUTCNT) = "EN02123"
                    ERRCHK(92, OUTCNT) = Val(dr("tb1_N_23")).ToString("#,0")
                    ERRCHK(156, OUTCNT) = Truncate(Decimal.Parse(dr("tb1_N_22") * 0.43)).ToString("#,0")
                    ERRCHK(220, OUTCNT) = If(dr("tb1_N_23") >= Truncate(Decimal.Parse(dr("tb1_N_22") * 0.43)), "○", "×")

                    ERRCHK(29, OUTCNT) = "EN02124"
                    ERRCHK(93, OUTCNT) = Val(dr("tb1_N_33")).ToString("#,0")
                    ERRCHK(157, OUTCNT) = Truncate(Decimal.Parse(dr("tb1_N_32") * 0.43)).ToString("#,0")
                    ERRCHK(221, OUTCNT) = If(dr("tb1_N_33") >= Truncate(Decimal.Parse(dr("tb1_N_32") * 0.43)), "○", "×")

                    ERRCHK(30, OUTCNT) = "EN02125"
                    ERRCHK(94, OUTCNT) = Val(dr("tb1_N_43")).ToString("#,0")
                    ERRCHK(158, OUTCNT) = Truncate(Decimal.Parse(dr("tb1_N_42") * 0.43)).ToString("#,0")
                    ERRCHK(222, OUTCNT) = If(dr("tb1_N_43") >= Truncate(Decimal.Parse(dr("tb1_N_42") * 0.43)), "○", "×")

                    ERRCHK(31, OUTCNT) = "EN02126"
                    ERRCHK(95, OUTCNT) = Val(dr("tb1_N_103")).ToString("#,0")
                    ERRCHK(159, OUTCNT) = Truncate(Decimal.Parse(dr("tb1_N_102") * 0.43)).ToString("#,0")
                    ERRCHK(223, OUTCNT) = If(dr("tb1_N_103") >= Truncate(Decimal.Parse(dr("tb1_N_102") * 0.43)), "○", "×")

                    ' The last ratio check is for the 8x group; the 11x group has only the sum
                    ' check above.
                    ERRCHK(36, OUTCNT) = "EN02131"
                    ERRCHK(100, OUTCNT) = Val(dr("tb1_N_83")).ToString("#,0")
                    ERRCHK(164, OUTCNT) = Truncate(Decimal.Parse(dr("tb1_N_82") * 0.43)).ToString("#,0")
                    ERRCHK(228, OUTCNT) = If(dr("tb1_N_83") >= Truncate(Decimal.Parse(dr("tb1_N_82") * 0.43)), "○", "×")

                End While
            End If

            ' The reader is closed on the normal path and cleared so Finally does not dispose it a
            ' second time.
            dr.Dispose()        'DataReaderオブジェクトを閉じます()
            dr = Nothing        'DataReaderオブジェクトをクリアします()

            Return True

        Catch ex As Exception
            ' The function name is put in front of the message and the original exception is kept
            ' as the inner exception.
            Throw New Exception("別NCHK年52_2 " & ex.Message, ex)
        Finally
            '  この部分は、常に実行されます。
            '***後処理などを行います***
            'データセットを閉じます
            If dr IsNot Nothing Then
                ' This runs only when an exception left the reader open, because the normal path
                ' has already set it to Nothing.
                dr.Dispose()        'DataReaderオブジェクトを閉じます()
            End If
        End Try
    End Function


End Class
End Namespace
