' Runs consistency checks on the rows of table 別表N年 with 区分=3 for one year, prefecture code and
' insurer code, and appends one result row per record to the shared two-dimensional ERRCHK array,
' advancing the shared counter OUTCNT. A SELECT is built as text, executed through
' dbj.ExecuteSql2, and each returned row is read once. For every check, a code goes in a slot from
' 7 to 38, the left-hand value 64 slots higher, the right-hand value 128 slots higher, and ○ or ×
' 192 slots higher. Because OUTCNT is incremented before each row is written, new rows continue
' directly after those already in ERRCHK.
Imports System.Web
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class ClsCheckTan

    '   追加 年金6月  2014/05/28 ↓

    '------------------------------------------------------------------------------------
    ' 別NCHK年63
    '------------------------------------------------------------------------------------
    Public Function 別NCHK年63(ByVal gﾈﾝﾄﾞ As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer) As Boolean

        Dim dbReader As OdbcDataReader = Nothing

        '----------------------------------------------------------------------
        '　「給付別表Ｎ表（３）」チェック対象選択
        '----------------------------------------------------------------------
        Dim strRecvSQL As String = ""

        'データベースからファイルのデータを取得する
        strRecvSQL = "SELECT "

        ' Every column is aliased with a tb1_ prefix, and the reader below looks up each value by
        ' that alias, so renaming an alias means changing the matching dbReader(...) lookup too.
        strRecvSQL &= " tb1.NENDO  As tb1_NENDO"
        strRecvSQL &= ", tb1.TCD   As tb1_TCD"
        strRecvSQL &= ", tb1.HCD   As tb1_HCD"

        ' 他はすべてのデータ型項目を設定

        strRecvSQL &= ", tb1.N_12 As tb1_N_12"
        strRecvSQL &= ", tb1.N_13 As tb1_N_13"
        strRecvSQL &= ", tb1.N_14 As tb1_N_14"
        strRecvSQL &= ", tb1.N_15 As tb1_N_15"
        strRecvSQL &= ", tb1.N_22 As tb1_N_22"
        strRecvSQL &= ", tb1.N_23 As tb1_N_23"
        strRecvSQL &= ", tb1.N_24 As tb1_N_24"
        strRecvSQL &= ", tb1.N_25 As tb1_N_25"
        strRecvSQL &= ", tb1.N_32 As tb1_N_32"
        strRecvSQL &= ", tb1.N_33 As tb1_N_33"
        strRecvSQL &= ", tb1.N_34 As tb1_N_34"
        strRecvSQL &= ", tb1.N_35 As tb1_N_35"
        strRecvSQL &= ", tb1.N_42 As tb1_N_42"
        strRecvSQL &= ", tb1.N_43 As tb1_N_43"
        strRecvSQL &= ", tb1.N_44 As tb1_N_44"
        strRecvSQL &= ", tb1.N_45 As tb1_N_45"
        strRecvSQL &= ", tb1.N_102 As tb1_N_102"
        strRecvSQL &= ", tb1.N_103 As tb1_N_103"
        strRecvSQL &= ", tb1.N_104 As tb1_N_104"
        strRecvSQL &= ", tb1.N_105 As tb1_N_105"
        strRecvSQL &= ", tb1.N_82 As tb1_N_82"
        strRecvSQL &= ", tb1.N_83 As tb1_N_83"
        strRecvSQL &= ", tb1.N_84 As tb1_N_84"
        strRecvSQL &= ", tb1.N_85 As tb1_N_85"
        strRecvSQL &= ", tb1.N_112 As tb1_N_112"
        strRecvSQL &= ", tb1.N_113 As tb1_N_113"
        strRecvSQL &= ", tb1.N_114 As tb1_N_114"
        strRecvSQL &= ", tb1.N_115 As tb1_N_115"
        ' The A columns are listed as 62A, 61A, 63A, 64A, but the order here does not matter
        ' because values are fetched by alias name, not position.
        strRecvSQL &= ", tb1.N_62A As tb1_N_62A"
        strRecvSQL &= ", tb1.N_61A As tb1_N_61A"
        strRecvSQL &= ", tb1.N_63A As tb1_N_63A"
        strRecvSQL &= ", tb1.N_64A As tb1_N_64A"


        strRecvSQL &= " FROM 別表N年 As tb1 "
        ' Each single quote in the year is doubled so the value cannot end the quoted literal
        ' early, while the two codes are integers and go in as plain digits. For example, codes 13
        ' and 1 produce "tb1.TCD=13 AND tb1.HCD=1".
        strRecvSQL &= " where tb1.NENDO='" & Replace(gﾈﾝﾄﾞ, "'", "''") & "' AND tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & " AND tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & " AND tb1.区分=3 "

        '----------------------------------------------------------------------
        '　給付別表Ｎ表（３）のチェックを行う
        '----------------------------------------------------------------------
        Dim blnRtn As Boolean
        ' Starts False and becomes True only after the reader has been fully read. Any error is
        ' rethrown by the Catch, so a normal return always yields True.
        blnRtn = False
        Try
            'データベースからファイルのデータを取得する
            dbReader = dbj.ExecuteSql2(strRecvSQL)

            ' With no matching rows nothing is appended, OUTCNT stays unchanged, and the method
            ' still returns True.
            If dbReader.HasRows Then


                Do While dbReader.Read

                    Dim as_NENDO As Date = dbReader("tb1_NENDO")
                    ' V4.0
                    OUTCNT = OUTCNT + 1
                    ' ReDim Preserve can resize only the last dimension, so rows are indexed by
                    ' the second subscript while the first, fixed at 0 to 400, holds the columns.
                    ' The array grows by one row for each record read.
                    ReDim Preserve ERRCHK(400, OUTCNT)
                    ' NENDO is parsed as a date and stored as yyyy/MM/dd text in column 0. Columns
                    ' 2 and 3 hold the prefecture and insurer codes, and column 4 holds the table
                    ' label.
                    ERRCHK(0, OUTCNT) = Date.Parse(dbReader("tb1_NENDO")).ToString("yyyy/MM/dd") 'V3.6.1 日付のフォーマット修正
                    ERRCHK(2, OUTCNT) = dbReader("tb1_TCD")
                    ERRCHK(3, OUTCNT) = dbReader("tb1_HCD")
                    ERRCHK(4, OUTCNT) = "給付別表Ｎ表（３）"
                    ERRCHK(5, OUTCNT) = 8

                    ' Each sum check stores its code in slot n, the formatted total in n+64, the
                    ' formatted sum of its three parts in n+128, and ○ when they are equal (×
                    ' otherwise) in n+192. For example, N_12=1000, N_13=300, N_14=500 and N_15=200
                    ' give "1,000", "1,000" and "○".
                    ERRCHK(7, OUTCNT) = "EN03002"
                    ERRCHK(71, OUTCNT) = Val(dbReader("tb1_N_12")).ToString("#,0")
                    ' The three fields are added before Val and "#,0" formatting, so the text
                    ' shows the sum with thousands separators. The comparison on the next line
                    ' uses the raw values, not this text.
                    ERRCHK(135, OUTCNT) = Val(dbReader("tb1_N_13") + dbReader("tb1_N_14") + dbReader("tb1_N_15")).ToString("#,0")
                    ERRCHK(199, OUTCNT) = If(dbReader("tb1_N_12") = (dbReader("tb1_N_13") + dbReader("tb1_N_14") + dbReader("tb1_N_15")), "○", "×")

                    ERRCHK(8, OUTCNT) = "EN03003"
                    ERRCHK(72, OUTCNT) = Val(dbReader("tb1_N_22")).ToString("#,0")
                    ERRCHK(136, OUTCNT) = Val(dbReader("tb1_N_23") + dbReader("tb1_N_24") + dbReader("tb1_N_25")).ToString("#,0")
                    ERRCHK(200, OUTCNT) = If(dbReader("tb1_N_22") = (dbReader("tb1_N_23") + dbReader("tb1_N_24") + dbReader("tb1_N_25")), "○", "×")

                    ERRCHK(9, OUTCNT) = "EN03004"
                    ERRCHK(73, OUTCNT) = Val(dbReader("tb1_N_32")).ToString("#,0")
                    ERRCHK(137, OUTCNT) = Val(dbReader("tb1_N_33") + dbReader("tb1_N_34") + dbReader("tb1_N_35")).ToString("#,0")
                    ERRCHK(201, OUTCNT) = If(dbReader("tb1_N_32") = (dbReader("tb1_N_33") + dbReader("tb1_N_34") + dbReader("tb1_N_35")), "○", "×")

                    ERRCHK(10, OUTCNT) = "EN03005"
                    ERRCHK(74, OUTCNT) = Val(dbReader("tb1_N_42")).ToString("#,0")
                    ERRCHK(138, OUTCNT) = Val(dbReader("tb1_N_43") + dbReader("tb1_N_44") + dbReader("tb1_N_45")).ToString("#,0")
                    ERRCHK(202, OUTCNT) = If(dbReader("tb1_N_42") = (dbReader("tb1_N_43") + dbReader("tb1_N_44") + dbReader("tb1_N_45")), "○", "×")


                    '(11)   N_102 = N_103+N_104+N_105
                    ERRCHK(11, OUTCNT) = "EN03006"
                    ' The sum checks fill slots 7 to 11, 14, 15 and 38. Slots such as 12 and 13
                    ' are not set for these rows by this method.
                    ERRCHK(75, OUTCNT) = Val(dbReader("tb1_N_102")).ToString("#,0")
                    ERRCHK(139, OUTCNT) = Val(dbReader("tb1_N_103") + dbReader("tb1_N_104") + dbReader("tb1_N_105")).ToString("#,0")
                    ERRCHK(203, OUTCNT) = If(dbReader("tb1_N_102") = (dbReader("tb1_N_103") + dbReader("tb1_N_104") + dbReader("tb1_N_105")), "○", "×")


                    '(14)   N_82 = N_83+N_84+N_85
                    ERRCHK(14, OUTCNT) = "EN03009"
                    ERRCHK(78, OUTCNT) = Val(dbReader("tb1_N_82")).ToString("#,0")
                    ERRCHK(142, OUTCNT) = Val(dbReader("tb1_N_83") + dbReader("tb1_N_84") + dbReader("tb1_N_85")).ToString("#,0")
                    ERRCHK(206, OUTCNT) = If(dbReader("tb1_N_82") = (dbReader("tb1_N_83") + dbReader("tb1_N_84") + dbReader("tb1_N_85")), "○", "×")

                    '(15)   N_112 = N_113+N_114+N_115
                    ERRCHK(15, OUTCNT) = "EN03010"
                    ERRCHK(79, OUTCNT) = Val(dbReader("tb1_N_112")).ToString("#,0")
                    ERRCHK(143, OUTCNT) = Val(dbReader("tb1_N_113") + dbReader("tb1_N_114") + dbReader("tb1_N_115")).ToString("#,0")
                    ERRCHK(207, OUTCNT) = If(dbReader("tb1_N_112") = (dbReader("tb1_N_113") + dbReader("tb1_N_114") + dbReader("tb1_N_115")), "○", "×")

                    '(27)   N_13 >= Truncate(N_12 * 28/100)
                    ERRCHK(27, OUTCNT) = "EN03222"
                    ' Each ratio check compares a part against 28% of its total with the fraction
                    ' dropped. Slot n gets the part, n+64 the part's value, n+128 the truncated
                    ' minimum, and n+192 ○ when the part is at least that minimum. For example,
                    ' N_12=999 gives 999×0.28=279.72, truncated to 279, so N_13=279 passes and
                    ' N_13=278 yields ×.
                    ERRCHK(91, OUTCNT) = Val(dbReader("tb1_N_13")).ToString("#,0")
                    ' The product is parsed into a Decimal and then truncated toward zero. The
                    ' same expression is recomputed on the next line for the comparison, so the
                    ' two must be changed together.
                    ERRCHK(155, OUTCNT) = Math.Truncate(Decimal.Parse(dbReader("tb1_N_12") * 0.28)).ToString("#,0")
                    ERRCHK(219, OUTCNT) = If(dbReader("tb1_N_13") >= Math.Truncate(Decimal.Parse(dbReader("tb1_N_12") * 0.28)), "○", "×")

                    '(28)   N_23 >= Truncate(N_22 * 28/100)
                    ERRCHK(28, OUTCNT) = "EN03223"
                    ERRCHK(92, OUTCNT) = Val(dbReader("tb1_N_23")).ToString("#,0")
                    ERRCHK(156, OUTCNT) = Math.Truncate(Decimal.Parse(dbReader("tb1_N_22") * 0.28)).ToString("#,0")
                    ERRCHK(220, OUTCNT) = If(dbReader("tb1_N_23") >= Math.Truncate(Decimal.Parse(dbReader("tb1_N_22") * 0.28)), "○", "×")

                    '(29)   N_33 >= Truncate(N_32 * 28/100)
                    ERRCHK(29, OUTCNT) = "EN03224"
                    ERRCHK(93, OUTCNT) = Val(dbReader("tb1_N_33")).ToString("#,0")
                    ERRCHK(157, OUTCNT) = Math.Truncate(Decimal.Parse(dbReader("tb1_N_32") * 0.28)).ToString("#,0")
                    ERRCHK(221, OUTCNT) = If(dbReader("tb1_N_33") >= Math.Truncate(Decimal.Parse(dbReader("tb1_N_32") * 0.28)), "○", "×")

                    '(30)   N_43 >= Truncate(N_42 * 28/100)
                    ERRCHK(30, OUTCNT) = "EN03225"
                    ERRCHK(94, OUTCNT) = Val(dbReader("tb1_N_43")).ToString("#,0")
                    ERRCHK(158, OUTCNT) = Math.Truncate(Decimal.Parse(dbReader("tb1_N_42") * 0.28)).ToString("#,0")
                    ERRCHK(222, OUTCNT) = If(dbReader("tb1_N_43") >= Math.Truncate(Decimal.Parse(dbReader("tb1_N_42") * 0.28)), "○", "×")

                    '(31)   N_103 >= Truncate(N_102 * 28/100)
                    ERRCHK(31, OUTCNT) = "EN03226"
                    ERRCHK(95, OUTCNT) = Val(dbReader("tb1_N_103")).ToString("#,0")
                    ERRCHK(159, OUTCNT) = Math.Truncate(Decimal.Parse(dbReader("tb1_N_102") * 0.28)).ToString("#,0")
                    ERRCHK(223, OUTCNT) = If(dbReader("tb1_N_103") >= Math.Truncate(Decimal.Parse(dbReader("tb1_N_102") * 0.28)), "○", "×")

                    '(36)   N_83 >= Truncate(N_82 * 28/100)
                    ERRCHK(36, OUTCNT) = "EN03231"
                    ERRCHK(100, OUTCNT) = Val(dbReader("tb1_N_83")).ToString("#,0")
                    ERRCHK(164, OUTCNT) = Math.Truncate(Decimal.Parse(dbReader("tb1_N_82") * 0.28)).ToString("#,0")
                    ERRCHK(228, OUTCNT) = If(dbReader("tb1_N_83") >= Math.Truncate(Decimal.Parse(dbReader("tb1_N_82") * 0.28)), "○", "×")

                    '(37)   N_62A >= Truncate(N_61A * 28/100)
                    ERRCHK(37, OUTCNT) = "EN03232"
                    ' Unlike the other ratio checks, this one takes its minimum from N_61A, which
                    ' is itself checked at slot 38 as the sum of N_62A, N_63A and N_64A.
                    ERRCHK(101, OUTCNT) = Val(dbReader("tb1_N_62A")).ToString("#,0")
                    ERRCHK(165, OUTCNT) = Math.Truncate(Decimal.Parse(dbReader("tb1_N_61A") * 0.28)).ToString("#,0")
                    ERRCHK(229, OUTCNT) = If(dbReader("tb1_N_62A") >= Math.Truncate(Decimal.Parse(dbReader("tb1_N_61A") * 0.28)), "○", "×")

                    '(38)   N_61A = N_62A+N_63A+N_64A
                    ERRCHK(38, OUTCNT) = "EN03050"
                    ERRCHK(102, OUTCNT) = Val(dbReader("tb1_N_61A")).ToString("#,0")
                    ERRCHK(166, OUTCNT) = Val(dbReader("tb1_N_62A") + dbReader("tb1_N_63A") + dbReader("tb1_N_64A")).ToString("#,0")
                    ERRCHK(230, OUTCNT) = If(dbReader("tb1_N_61A") = (dbReader("tb1_N_62A") + dbReader("tb1_N_63A") + dbReader("tb1_N_64A")), "○", "×")


                Loop

            End If
            ' The reader is disposed and cleared on success so that the Finally block does not
            ' dispose it a second time.
            dbReader.Dispose()
            dbReader = Nothing
            blnRtn = True

        Catch ex As Exception
            ' Any failure, such as a failed query or a value that cannot be parsed, is rethrown
            ' with the method name prefixed and the original kept as the inner exception. Rows
            ' already appended to ERRCHK, and the raised OUTCNT, remain.
            Throw New Exception("別NCHK年63 " & ex.Message, ex)

        Finally
            ' A live reader is still held here only when an exception left the Try before the
            ' success path cleared it.
            If dbReader IsNot Nothing Then
                dbReader.Dispose()
            End If
        End Try

        Return blnRtn

    End Function
End Class
End Namespace
