' Checks the rows of table 別表N年 for one year, TCD and HCD with 区分=2, and appends one entry per
' matching row to the shared ERRCHK array, growing it through the shared OUTCNT counter. Each
' entry records the year, TCD, HCD, a fixed label and row value, then a series of checks. Each
' check stores an error code in column c, the shown value in c+64, the value it is compared
' against in c+128 and a ○/× result in c+192. There are two kinds of check: a total must equal the
' sum of three parts, and a part must be at least 28% of its total, rounded down.
Option Explicit On
Imports System.Data.Odbc
Imports System.Math

Namespace KLTAN13
Partial Public Class ClsCheckTan

#Region "エラーチェック　年度別（*17.別表_年度*）"

    ''' <summary>
    ''' Returns True once every matching row has been recorded, including when none match. A failure
    ''' in the query or while reading a row is rethrown rather than returned as False, so ERRCHK can
    ''' already hold entries added before the failure.
    ''' </summary>
    Public Function 別NCHK年62(ByVal gﾈﾝﾄﾞ As String,
                            ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer,
                            ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer) As Boolean

        ' Declared outside the Try so the Finally block can still dispose it if the query or a
        ' read fails.
        Dim daReader As OdbcDataReader = Nothing
        ' ----- SQL生成 
        Dim SQL_BETU As String = ""
        SQL_BETU = "SELECT "
        SQL_BETU &= " tb1.NENDO  As tb1_NENDO"
        SQL_BETU &= ", tb1.TCD   As tb1_TCD"
        SQL_BETU &= ", tb1.HCD   As tb1_HCD"
        SQL_BETU &= ", tb1.N_12 As tb1_N_12"
        SQL_BETU &= ", tb1.N_13 As tb1_N_13"
        SQL_BETU &= ", tb1.N_14 As tb1_N_14"
        SQL_BETU &= ", tb1.N_15 As tb1_N_15"
        SQL_BETU &= ", tb1.N_22 As tb1_N_22"
        SQL_BETU &= ", tb1.N_23 As tb1_N_23"
        SQL_BETU &= ", tb1.N_24 As tb1_N_24"
        SQL_BETU &= ", tb1.N_25 As tb1_N_25"
        SQL_BETU &= ", tb1.N_32 As tb1_N_32"
        SQL_BETU &= ", tb1.N_33 As tb1_N_33"
        SQL_BETU &= ", tb1.N_34 As tb1_N_34"
        SQL_BETU &= ", tb1.N_35 As tb1_N_35"
        SQL_BETU &= ", tb1.N_42 As tb1_N_42"
        SQL_BETU &= ", tb1.N_43 As tb1_N_43"
        SQL_BETU &= ", tb1.N_44 As tb1_N_44"
        SQL_BETU &= ", tb1.N_45 As tb1_N_45"
        SQL_BETU &= ", tb1.N_102 As tb1_N_102"
        SQL_BETU &= ", tb1.N_103 As tb1_N_103"
        SQL_BETU &= ", tb1.N_104 As tb1_N_104"
        SQL_BETU &= ", tb1.N_105 As tb1_N_105"
        SQL_BETU &= ", tb1.N_82 As tb1_N_82"
        SQL_BETU &= ", tb1.N_83 As tb1_N_83"
        SQL_BETU &= ", tb1.N_84 As tb1_N_84"
        SQL_BETU &= ", tb1.N_85 As tb1_N_85"
        SQL_BETU &= ", tb1.N_112 As tb1_N_112"
        SQL_BETU &= ", tb1.N_113 As tb1_N_113"
        SQL_BETU &= ", tb1.N_114 As tb1_N_114"
        SQL_BETU &= ", tb1.N_115 As tb1_N_115"
        SQL_BETU &= ", tb1.N_62A As tb1_N_62A"
        SQL_BETU &= ", tb1.N_61A As tb1_N_61A"
        SQL_BETU &= ", tb1.N_63A As tb1_N_63A"
        SQL_BETU &= ", tb1.N_64A As tb1_N_64A"
        SQL_BETU &= " FROM 別表N年 As tb1 "
        ' The year goes in as a quoted literal with its single quotes doubled, so a quote in it
        ' cannot end the literal early; TCD and HCD are Integers and go in unquoted.
        SQL_BETU &= " where tb1.NENDO='" & Replace(gﾈﾝﾄﾞ, "'", "''") & "' AND tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " AND tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " AND tb1.区分=2 "

        別NCHK年62 = False
        Try
            ' ----- データリーダーオブジェクト取得 
            daReader = dbj.ExecuteSql2(SQL_BETU)
            ' With no rows, nothing is appended and OUTCNT keeps its value.
            If daReader.HasRows = True Then
                While daReader.Read()
                    ' ----- レコードの取り出し 
                    Dim gNenjido As Date = daReader("tb1_NENDO")
                    'エラー書き込み
                    OUTCNT = OUTCNT + 1
                    ' ReDim Preserve can only resize the last dimension, so the first bound must
                    ' stay 400 wherever ERRCHK is grown; each row adds exactly one column, at
                    ' index OUTCNT.
                    ReDim Preserve ERRCHK(400, OUTCNT)
                    ' Throws if NENDO does not parse as a date; the Catch below rewraps that
                    ' exception.
                    ERRCHK(0, OUTCNT) = Date.Parse(daReader("tb1_NENDO")).ToString("yyyy/MM/dd") '年度（西暦）
                    ERRCHK(2, OUTCNT) = daReader("tb1_TCD")
                    ERRCHK(3, OUTCNT) = daReader("tb1_HCD")
                    ERRCHK(4, OUTCNT) = "給付別表Ｎ表（２）" '別表番号
                    ERRCHK(5, OUTCNT) = 7                           '行数
                    ERRCHK(7, OUTCNT) = "EN02002"                   'エラーコード
                    ' Sum check: column 71 shows N_12, column 135 the sum N_13+N_14+N_15, and
                    ' column 199 is ○ only on exact equality. For example, 1000 against
                    ' 400+300+300 gives ○, while 1000 against 400+300+299 gives ×.
                    ERRCHK(71, OUTCNT) = Val(daReader("tb1_N_12")).ToString("#,0")
                    ERRCHK(135, OUTCNT) = Val(daReader("tb1_N_13") + daReader("tb1_N_14") + daReader("tb1_N_15")).ToString("#,0")
                    ERRCHK(199, OUTCNT) = If(daReader("tb1_N_12") = daReader("tb1_N_13") + daReader("tb1_N_14") + daReader("tb1_N_15"), "○", "×")
                    ERRCHK(8, OUTCNT) = "EN02003"
                    ERRCHK(72, OUTCNT) = Val(daReader("tb1_N_22")).ToString("#,0")
                    ERRCHK(136, OUTCNT) = Val(daReader("tb1_N_23") + daReader("tb1_N_24") + daReader("tb1_N_25")).ToString("#,0")
                    ERRCHK(200, OUTCNT) = If(daReader("tb1_N_22") = daReader("tb1_N_23") + daReader("tb1_N_24") + daReader("tb1_N_25"), "○", "×")
                    ERRCHK(9, OUTCNT) = "EN02004"
                    ERRCHK(73, OUTCNT) = Val(daReader("tb1_N_32")).ToString("#,0")
                    ERRCHK(137, OUTCNT) = Val(daReader("tb1_N_33") + daReader("tb1_N_34") + daReader("tb1_N_35")).ToString("#,0")
                    ERRCHK(201, OUTCNT) = If(daReader("tb1_N_32") = daReader("tb1_N_33") + daReader("tb1_N_34") + daReader("tb1_N_35"), "○", "×")
                    ERRCHK(10, OUTCNT) = "EN02005"
                    ERRCHK(74, OUTCNT) = Val(daReader("tb1_N_42")).ToString("#,0")
                    ERRCHK(138, OUTCNT) = Val(daReader("tb1_N_43") + daReader("tb1_N_44") + daReader("tb1_N_45")).ToString("#,0")
                    ERRCHK(202, OUTCNT) = If(daReader("tb1_N_42") = daReader("tb1_N_43") + daReader("tb1_N_44") + daReader("tb1_N_45"), "○", "×")
                    ERRCHK(11, OUTCNT) = "EN02006"
                    ERRCHK(75, OUTCNT) = Val(daReader("tb1_N_102")).ToString("#,0")
                    ERRCHK(139, OUTCNT) = Val(daReader("tb1_N_103") + daReader("tb1_N_104") + daReader("tb1_N_105")).ToString("#,0")
                    ERRCHK(203, OUTCNT) = If(daReader("tb1_N_102") = daReader("tb1_N_103") + daReader("tb1_N_104") + daReader("tb1_N_105"), "○", "×")
                    ' The codes jump from EN02006 to EN02009, so columns 12 and 13 and their
                    ' offset columns are not written by this method.
                    ERRCHK(14, OUTCNT) = "EN02009"
                    ERRCHK(78, OUTCNT) = Val(daReader("tb1_N_82")).ToString("#,0")
                    ERRCHK(142, OUTCNT) = Val(daReader("tb1_N_83") + daReader("tb1_N_84") + daReader("tb1_N_85")).ToString("#,0")
                    ERRCHK(206, OUTCNT) = If(daReader("tb1_N_82") = daReader("tb1_N_83") + daReader("tb1_N_84") + daReader("tb1_N_85"), "○", "×")
                    ERRCHK(15, OUTCNT) = "EN02010"
                    ERRCHK(79, OUTCNT) = Val(daReader("tb1_N_112")).ToString("#,0")
                    ERRCHK(143, OUTCNT) = Val(daReader("tb1_N_113") + daReader("tb1_N_114") + daReader("tb1_N_115")).ToString("#,0")
                    ERRCHK(207, OUTCNT) = If(daReader("tb1_N_112") = daReader("tb1_N_113") + daReader("tb1_N_114") + daReader("tb1_N_115"), "○", "×")
                    ' Ratio checks start here: the part (N_13) must be at least 28% of its total
                    ' (N_12).
                    ERRCHK(27, OUTCNT) = "EN02222"
                    ERRCHK(91, OUTCNT) = Val(daReader("tb1_N_13")).ToString("#,0")
                    ' The product is converted to a string and parsed as Decimal, then Truncate
                    ' drops the fraction, so the threshold rounds down. For example, N_12 = 1001
                    ' gives 280.28 and a threshold of 280: N_13 = 280 passes with ○, while 279
                    ' gives ×.
                    ERRCHK(155, OUTCNT) = (Truncate(Decimal.Parse(daReader("tb1_N_12") * 0.28))).ToString("#,0")
                    ERRCHK(219, OUTCNT) = If(daReader("tb1_N_13") >= Truncate(Decimal.Parse(daReader("tb1_N_12") * 0.28)), "○", "×")
                    ERRCHK(28, OUTCNT) = "EN02223"
                    ERRCHK(92, OUTCNT) = Val(daReader("tb1_N_23")).ToString("#,0")
                    ERRCHK(156, OUTCNT) = (Truncate(Decimal.Parse(daReader("tb1_N_22") * 0.28))).ToString("#,0")
                    ERRCHK(220, OUTCNT) = If(daReader("tb1_N_23") >= Truncate(Decimal.Parse(daReader("tb1_N_22") * 0.28)), "○", "×")
                    ERRCHK(29, OUTCNT) = "EN02224"
                    ERRCHK(93, OUTCNT) = Val(daReader("tb1_N_33")).ToString("#,0")
                    ERRCHK(157, OUTCNT) = (Truncate(Decimal.Parse(daReader("tb1_N_32") * 0.28))).ToString("#,0")
                    ERRCHK(221, OUTCNT) = If(daReader("tb1_N_33") >= Truncate(Decimal.Parse(daReader("tb1_N_32") * 0.28)), "○", "×")
                    ERRCHK(30, OUTCNT) = "EN02225"
                    ERRCHK(94, OUTCNT) = Val(daReader("tb1_N_43")).ToString("#,0")
                    ERRCHK(158, OUTCNT) = (Truncate(Decimal.Parse(daReader("tb1_N_42") * 0.28))).ToString("#,0")
                    ERRCHK(222, OUTCNT) = If(daReader("tb1_N_43") >= Truncate(Decimal.Parse(daReader("tb1_N_42") * 0.28)), "○", "×")
                    ERRCHK(31, OUTCNT) = "EN02226"
                    ERRCHK(95, OUTCNT) = Val(daReader("tb1_N_103")).ToString("#,0")
                    ERRCHK(159, OUTCNT) = (Truncate(Decimal.Parse(daReader("tb1_N_102") * 0.28))).ToString("#,0")
                    ERRCHK(223, OUTCNT) = If(daReader("tb1_N_103") >= Truncate(Decimal.Parse(daReader("tb1_N_102") * 0.28)), "○", "×")
                    ERRCHK(36, OUTCNT) = "EN02231"
                    ERRCHK(100, OUTCNT) = Val(daReader("tb1_N_83")).ToString("#,0")
                    ERRCHK(164, OUTCNT) = (Truncate(Decimal.Parse(daReader("tb1_N_82") * 0.28))).ToString("#,0")
                    ERRCHK(228, OUTCNT) = If(daReader("tb1_N_83") >= Truncate(Decimal.Parse(daReader("tb1_N_82") * 0.28)), "○", "×")
                    ERRCHK(37, OUTCNT) = "EN02232"
                    ' EN02232 applies the same 28% rule to the A-suffixed fields, with N_62A as
                    ' the part and N_61A as the total.
                    ERRCHK(101, OUTCNT) = Val(daReader("tb1_N_62A")).ToString("#,0")
                    ERRCHK(165, OUTCNT) = (Truncate(Decimal.Parse(daReader("tb1_N_61A") * 0.28))).ToString("#,0")
                    ERRCHK(229, OUTCNT) = If(daReader("tb1_N_62A") >= Truncate(Decimal.Parse(daReader("tb1_N_61A") * 0.28)), "○", "×")
                    ' EN02050 is the sum check for the A-suffixed fields: N_61A must equal
                    ' N_62A+N_63A+N_64A.
                    ERRCHK(38, OUTCNT) = "EN02050"
                    ERRCHK(102, OUTCNT) = Val(daReader("tb1_N_61A")).ToString("#,0")
                    ERRCHK(166, OUTCNT) = Val(daReader("tb1_N_62A") + daReader("tb1_N_63A") + daReader("tb1_N_64A")).ToString("#,0")
                    ERRCHK(230, OUTCNT) = If(daReader("tb1_N_61A") = daReader("tb1_N_62A") + daReader("tb1_N_63A") + daReader("tb1_N_64A"), "○", "×")
                End While
            End If
            ' Disposing and clearing the reader here leaves Finally nothing to dispose on success;
            ' when an exception is thrown, Finally closes the reader instead.
            daReader.Dispose()
            daReader = Nothing

            Return True

        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner one, so the caller can tell which check failed.
            Throw New Exception("別NCHK年62 " & ex.Message, ex)
        Finally
            If Not (daReader Is Nothing) Then
                daReader.Dispose()
            End If
        End Try
    End Function

#End Region

End Class
End Namespace
