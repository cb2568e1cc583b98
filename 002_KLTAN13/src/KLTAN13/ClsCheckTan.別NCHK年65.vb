' Checks one 別表N年 record set, the rows matching a year, a prefecture code, an insurer code and
' 区分=5, and appends one result row per record to the shared ERRCHK table. Each check stores an
' error code, the two compared values formatted with thousands separators, and a ○/× mark. The
' checks are of two kinds: a total column must equal the sum of three detail columns, or a detail
' column must be at least 28% of its total, truncated. OUTCNT is the shared row counter that the
' method advances. The ERRCHK layout relies on fixed offsets: code at index k, left value at k+64,
' right value at k+128, mark at k+192.
Option Explicit On
Imports System.Data.SqlClient
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class ClsCheckTan
#Region "別NCHK"
    ''' <summary>
    ''' 別表N年 CHK (1,2,3年)
    ''' </summary>
    ''' <param name="gﾈﾝﾄﾞ"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function 別NCHK年65(gﾈﾝﾄﾞ As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer) As Boolean

        ' Kept outside the Try so the Finally block can dispose it if reading fails partway
        ' through.
        Dim wreader As OdbcDataReader = Nothing
        Dim strSQL As String = ""

        ' Selects the key columns plus four column groups of the form N_x2..N_x5 for x = 1, 2, 3,
        ' 4, 10, 8 and 11, and the N_61A..N_64A group; every check below reads only these aliases.
        strSQL = "SELECT "
        strSQL &= " tb1.NENDO  As tb1_NENDO"
        strSQL &= ", tb1.TCD   As tb1_TCD"
        strSQL &= ", tb1.HCD   As tb1_HCD"

        strSQL &= ", tb1.N_12 As tb1_N_12"
        strSQL &= ", tb1.N_13 As tb1_N_13"
        strSQL &= ", tb1.N_14 As tb1_N_14"
        strSQL &= ", tb1.N_15 As tb1_N_15"

        strSQL &= ", tb1.N_22 As tb1_N_22"
        strSQL &= ", tb1.N_23 As tb1_N_23"
        strSQL &= ", tb1.N_24 As tb1_N_24"
        strSQL &= ", tb1.N_25 As tb1_N_25"

        strSQL &= ", tb1.N_32 As tb1_N_32"
        strSQL &= ", tb1.N_33 As tb1_N_33"
        strSQL &= ", tb1.N_34 As tb1_N_34"
        strSQL &= ", tb1.N_35 As tb1_N_35"

        strSQL &= ", tb1.N_42 As tb1_N_42"
        strSQL &= ", tb1.N_43 As tb1_N_43"
        strSQL &= ", tb1.N_44 As tb1_N_44"
        strSQL &= ", tb1.N_45 As tb1_N_45"

        strSQL &= ", tb1.N_102 As tb1_N_102"
        strSQL &= ", tb1.N_103 As tb1_N_103"
        strSQL &= ", tb1.N_104 As tb1_N_104"
        strSQL &= ", tb1.N_105 As tb1_N_105"

        strSQL &= ", tb1.N_82 As tb1_N_82"
        strSQL &= ", tb1.N_83 As tb1_N_83"
        strSQL &= ", tb1.N_84 As tb1_N_84"
        strSQL &= ", tb1.N_85 As tb1_N_85"

        strSQL &= ", tb1.N_112 As tb1_N_112"
        strSQL &= ", tb1.N_113 As tb1_N_113"
        strSQL &= ", tb1.N_114 As tb1_N_114"
        strSQL &= ", tb1.N_115 As tb1_N_115"

        strSQL &= ", tb1.N_62A As tb1_N_62A"
        strSQL &= ", tb1.N_61A As tb1_N_61A"
        strSQL &= ", tb1.N_63A As tb1_N_63A"
        strSQL &= ", tb1.N_64A As tb1_N_64A"

        '指定画面に該当する項目をすべて項目
        strSQL &= " FROM 別表N年 As tb1 "
        ' Single quotes in the year text are doubled so the string literal stays closed; the two
        ' codes are integers and are inserted as digits. 区分 is fixed at 5, which matches the "（５）"
        ' label written below.
        strSQL &= " where tb1.NENDO='" & Replace(gﾈﾝﾄﾞ, "'", "''") & "' AND tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & " AND tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & " AND tb1.区分=5 "

        ' This stays False only when an exception occurs, and the Catch rethrows in that case, so
        ' callers see either True or an exception.
        Dim pReturn As Boolean = False
        Try

            wreader = dbj.ExecuteSql2(strSQL)
            ' With no matching rows, nothing is appended, OUTCNT is unchanged, and the method
            ' still returns True.
            If wreader.HasRows Then
                Dim tbl_Nndo As Date
                While wreader.Read
                    tbl_Nndo = wreader("tb1_NENDO")
                    ' OUTCNT is incremented before the resize, so the first row this method writes
                    ' goes to the next free column after any rows already held.
                    OUTCNT += 1
                    ' Preserve can only change the last dimension, so the 401 result slots stay
                    ' fixed and only the row count grows; existing rows keep their values.
                    ReDim Preserve ERRCHK(400, OUTCNT)

                    ' NENDO is parsed as a date and re-rendered as yyyy/MM/dd; a value that cannot
                    ' be parsed throws and ends the whole check through the Catch.
                    ERRCHK(0, OUTCNT) = Date.Parse(wreader("tb1_NENDO")).ToString("yyyy/MM/dd")
                    ERRCHK(2, OUTCNT) = wreader("tb1_TCD")
                    ERRCHK(3, OUTCNT) = wreader("tb1_HCD")

                    ERRCHK(4, OUTCNT) = "給付別表Ｎ表（５）"

                    'エラーレベル（重要エラー）
                    ERRCHK(5, OUTCNT) = 10

                    'エラーコード
                    ERRCHK(7, OUTCNT) = "EN05002"

                    '変換前の値を他の項目に変換
                    ERRCHK(71, OUTCNT) = Val(wreader("tb1_N_12")).ToString("#,0")
                    ' Right-hand side of EN05002: N_13+N_14+N_15 is stored at 7+128, and N_12 is
                    ' stored at 7+64.
                    ERRCHK(135, OUTCNT) = Val(wreader("tb1_N_13") + wreader("tb1_N_14") + wreader("tb1_N_15")).ToString("#,0")

                    '比較
                    '一致すれば ○ を設定しない場合 
                    ERRCHK(199, OUTCNT) = (If((wreader("tb1_N_12")) = (wreader("tb1_N_13") + wreader("tb1_N_14") + wreader("tb1_N_15")), "○", "×"))

                    'エラーコード
                    ERRCHK(8, OUTCNT) = "EN05003"
                    '変換前の値を他の項目に変換
                    ERRCHK(72, OUTCNT) = Val(wreader("tb1_N_22")).ToString("#,0")
                    ' Same sum check for group 2 (EN05003, slots 8/72/136/200).
                    ERRCHK(136, OUTCNT) = Val(wreader("tb1_N_23") + wreader("tb1_N_24") + wreader("tb1_N_25")).ToString("#,0")

                    '比較
                    '一致すれば ○ を設定しない場合 
                    ERRCHK(200, OUTCNT) = (If((wreader("tb1_N_22")) = (wreader("tb1_N_23") + wreader("tb1_N_24") + wreader("tb1_N_25")), "○", "×"))

                    'エラーコード
                    ERRCHK(9, OUTCNT) = "EN05004"
                    '変換前の値を他の項目に変換
                    ERRCHK(73, OUTCNT) = Val(wreader("tb1_N_32")).ToString("#,0")
                    ' Same sum check for group 3 (EN05004, slots 9/73/137/201).
                    ERRCHK(137, OUTCNT) = Val(wreader("tb1_N_33") + wreader("tb1_N_34") + wreader("tb1_N_35")).ToString("#,0")

                    '比較
                    '一致すれば ○ を設定しない場合 
                    ERRCHK(201, OUTCNT) = (If((wreader("tb1_N_32")) = (wreader("tb1_N_33") + wreader("tb1_N_34") + wreader("tb1_N_35")), "○", "×"))

                    'エラーコード
                    ERRCHK(10, OUTCNT) = "EN05005"
                    '変換前の値を他の項目に変換
                    ERRCHK(74, OUTCNT) = Val(wreader("tb1_N_42")).ToString("#,0")
                    ' Same sum check for group 4 (EN05005, slots 10/74/138/202).
                    ERRCHK(138, OUTCNT) = Val(wreader("tb1_N_43") + wreader("tb1_N_44") + wreader("tb1_N_45")).ToString("#,0")

                    '比較
                    '一致すれば ○ を設定しない場合 
                    ERRCHK(202, OUTCNT) = (If((wreader("tb1_N_42")) = (wreader("tb1_N_43") + wreader("tb1_N_44") + wreader("tb1_N_45")), "○", "×"))

                    'エラーコード
                    ERRCHK(11, OUTCNT) = "EN05006"
                    '変換前の値を他の項目に変換
                    ERRCHK(75, OUTCNT) = Val(wreader("tb1_N_102")).ToString("#,0")
                    ' Same sum check for group 10 (EN05006, slots 11/75/139/203).
                    ERRCHK(139, OUTCNT) = Val(wreader("tb1_N_103") + wreader("tb1_N_104") + wreader("tb1_N_105")).ToString("#,0")

                    '比較
                    '一致すれば ○ を設定しない場合 
                    ERRCHK(203, OUTCNT) = (If((wreader("tb1_N_102")) = (wreader("tb1_N_103") + wreader("tb1_N_104") + wreader("tb1_N_105")), "○", "×"))

                    'エラーコード
                    ERRCHK(14, OUTCNT) = "EN05009"
                    '変換前の値を他の項目に変換
                    ERRCHK(78, OUTCNT) = Val(wreader("tb1_N_82")).ToString("#,0")
                    ' Same sum check for group 8 (EN05009, slots 14/78/142/206).
                    ERRCHK(142, OUTCNT) = Val(wreader("tb1_N_83") + wreader("tb1_N_84") + wreader("tb1_N_85")).ToString("#,0")

                    '比較
                    '一致すれば ○ を設定しない場合 
                    ERRCHK(206, OUTCNT) = (If((wreader("tb1_N_82")) = (wreader("tb1_N_83") + wreader("tb1_N_84") + wreader("tb1_N_85")), "○", "×"))

                    'エラーコード
                    ERRCHK(15, OUTCNT) = "EN05010"
                    '変換前の値を他の項目に変換
                    ERRCHK(79, OUTCNT) = Val(wreader("tb1_N_112")).ToString("#,0")
                    ' Same sum check for group 11 (EN05010, slots 15/79/143/207).
                    ERRCHK(143, OUTCNT) = Val(wreader("tb1_N_113") + wreader("tb1_N_114") + wreader("tb1_N_115")).ToString("#,0")

                    '比較
                    '一致すれば ○ を設定しない場合 
                    ERRCHK(207, OUTCNT) = (If((wreader("tb1_N_112")) = (wreader("tb1_N_113") + wreader("tb1_N_114") + wreader("tb1_N_115")), "○", "×"))

                    'エラーコード
                    ERRCHK(27, OUTCNT) = "EN05222"
                    '変換前の値を他の項目に変換
                    ERRCHK(91, OUTCNT) = Val(wreader("tb1_N_13")).ToString("#,0")
                    ' Threshold is 28% of N_12 with the fraction dropped. For example, N_12=1003
                    ' gives 280.84, which becomes 280.
                    ERRCHK(155, OUTCNT) = Math.Truncate(Decimal.Parse(wreader("tb1_N_12") * 0.28)).ToString("#,0")

                    '比較
                    '一致すれば ○ を設定しない場合 
                    ERRCHK(219, OUTCNT) = (If((wreader("tb1_N_13")) >= (Math.Truncate(Decimal.Parse(wreader("tb1_N_12") * 0.28))), "○", "×"))

                    'エラーコード
                    ERRCHK(28, OUTCNT) = "EN05223"
                    '変換前の値を他の項目に変換
                    ERRCHK(92, OUTCNT) = Val(wreader("tb1_N_23")).ToString("#,0")
                    ' Same 28% threshold check for group 2: N_23 is compared against 28% of N_22
                    ' (EN05223).
                    ERRCHK(156, OUTCNT) = Math.Truncate(Decimal.Parse(wreader("tb1_N_22") * 0.28)).ToString("#,0")

                    '比較
                    '一致すれば ○ を設定しない場合 
                    ERRCHK(220, OUTCNT) = (If((wreader("tb1_N_23")) >= (Math.Truncate(Decimal.Parse(wreader("tb1_N_22") * 0.28))), "○", "×"))

                    'エラーコード
                    ERRCHK(29, OUTCNT) = "EN05224"
                    '変換前の値を他の項目に変換
                    ERRCHK(93, OUTCNT) = Val(wreader("tb1_N_33")).ToString("#,0")
                    ' Same 28% threshold check for group 3: N_33 is compared against 28% of N_32
                    ' (EN05224).
                    ERRCHK(157, OUTCNT) = Math.Truncate(Decimal.Parse(wreader("tb1_N_32") * 0.28)).ToString("#,0")

                    '比較
                    '一致すれば ○ を設定しない場合 
                    ERRCHK(221, OUTCNT) = (If((wreader("tb1_N_33")) >= (Math.Truncate(Decimal.Parse(wreader("tb1_N_32") * 0.28))), "○", "×"))

                    'エラーコード
                    ERRCHK(30, OUTCNT) = "EN05225"
                    '変換前の値を他の項目に変換
                    ERRCHK(94, OUTCNT) = Val(wreader("tb1_N_43")).ToString("#,0")
                    ' Same 28% threshold check for group 4: N_43 is compared against 28% of N_42
                    ' (EN05225).
                    ERRCHK(158, OUTCNT) = Math.Truncate(Decimal.Parse(wreader("tb1_N_42") * 0.28)).ToString("#,0")

                    '比較
                    '一致すれば ○ を設定しない場合 
                    ERRCHK(222, OUTCNT) = (If((wreader("tb1_N_43")) >= (Math.Truncate(Decimal.Parse(wreader("tb1_N_42") * 0.28))), "○", "×"))

                    'エラーコード
                    ERRCHK(31, OUTCNT) = "EN05226"
                    '変換前の値を他の項目に変換
                    ERRCHK(95, OUTCNT) = Val(wreader("tb1_N_103")).ToString("#,0")
                    ' Same 28% threshold check for group 10: N_103 is compared against 28% of
                    ' N_102 (EN05226).
                    ERRCHK(159, OUTCNT) = Math.Truncate(Decimal.Parse(wreader("tb1_N_102") * 0.28)).ToString("#,0")

                    '比較
                    '一致すれば ○ を設定しない場合 
                    ERRCHK(223, OUTCNT) = (If((wreader("tb1_N_103")) >= (Math.Truncate(Decimal.Parse(wreader("tb1_N_102") * 0.28))), "○", "×"))

                    'エラーコード
                    ERRCHK(36, OUTCNT) = "EN05231"
                    '変換前の値を他の項目に変換
                    ERRCHK(100, OUTCNT) = Val(wreader("tb1_N_83")).ToString("#,0")
                    ' Same 28% threshold check for group 8: N_83 is compared against 28% of N_82
                    ' (EN05231).
                    ERRCHK(164, OUTCNT) = Math.Truncate(Decimal.Parse(wreader("tb1_N_82") * 0.28)).ToString("#,0")

                    '比較
                    '一致すれば ○ を設定しない場合 
                    ERRCHK(228, OUTCNT) = (If((wreader("tb1_N_83")) >= (Math.Truncate(Decimal.Parse(wreader("tb1_N_82") * 0.28))), "○", "×"))

                    'エラーコード
                    ERRCHK(37, OUTCNT) = "EN05232"
                    '変換前の値を他の項目に変換
                    ERRCHK(101, OUTCNT) = Val(wreader("tb1_N_62A")).ToString("#,0")
                    ' In the A group, the roles shift by one column: N_61A is the base for the 28%
                    ' threshold and N_62A is the value tested against it.
                    ERRCHK(165, OUTCNT) = Math.Truncate(Decimal.Parse(wreader("tb1_N_61A") * 0.28)).ToString("#,0")

                    '比較
                    '一致すれば ○ を設定しない場合 
                    ERRCHK(229, OUTCNT) = (If((wreader("tb1_N_62A")) >= (Math.Truncate(Decimal.Parse(wreader("tb1_N_61A") * 0.28))), "○", "×"))

                    'エラーコード
                    ERRCHK(38, OUTCNT) = "EN05050"
                    '変換前の値を他の項目に変換
                    ERRCHK(102, OUTCNT) = Val(wreader("tb1_N_61A")).ToString("#,0")
                    ' Sum check for the A group: N_61A must equal N_62A+N_63A+N_64A (EN05050,
                    ' slots 38/102/166/230).
                    ERRCHK(166, OUTCNT) = Val(wreader("tb1_N_62A") + wreader("tb1_N_63A") + wreader("tb1_N_64A")).ToString("#,0")

                    '比較
                    '一致すれば ○ を設定しない場合 
                    ERRCHK(230, OUTCNT) = (If((wreader("tb1_N_61A")) = (wreader("tb1_N_62A") + wreader("tb1_N_63A") + wreader("tb1_N_64A")), "○", "×"))

                End While
            End If

            ' The reader is released as soon as all rows are read. Clearing the variable
            ' afterwards keeps the Finally block from disposing it a second time.
            wreader.Dispose()
            wreader = Nothing
            pReturn = True
        Catch ex As Exception
            ' Wraps any failure with the method name prefixed to the message and keeps the
            ' original exception as the inner one. Rows already appended to ERRCHK stay in place.
            Throw New Exception("別NCHK年65 " & ex.Message, ex)
        Finally
            ' Runs only when the reader was not released above, that is, on the exception path.
            If wreader IsNot Nothing Then
                wreader.Dispose()
            End If
        End Try
        Return pReturn
    End Function

#End Region

End Class
End Namespace
