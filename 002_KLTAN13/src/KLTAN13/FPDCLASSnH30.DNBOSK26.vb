' Reads yearly prefecture rows from NENB県 and turns each one into a fixed-width text record for
' information category 26. DNBOSK26 filters by a year range and a prefecture, and optionally by
' one insurer. It keeps only insurers present in 保険者マスタ whose 報告マスタ N_FPD flag is 1. For each row
' it advances the shared counter DCNT, grows ary and keys0–keys5 to that index, stores the record
' in ary and stores its key parts in keys1–keys5. DCNT is never reset here, so repeated calls keep
' appending after earlier results.
Imports System.Text

Namespace KLTAN13
Partial Public Class FPDCLASSnH30
    ''' <summary>
    ''' Returns True once every matching row has been appended. Any failure is rethrown rather than
    ''' returned as False, so the Boolean carries no error detail. The year bounds are inserted as
    ''' quoted literals and compared against NENDO as given.
    ''' </summary>
    Public Function DNBOSK26(ByVal g開始年度 As String,
                        ByVal g終了年度 As String,
                        ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                        ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String
                        ) As Boolean
        ' Set False at the start but always overwritten with True after the Try, because every
        ' error leaves through the rethrow.
        Dim rtn As Boolean
        Dim rs As Odbc.OdbcDataReader = Nothing
        Dim stb1NENDO As Date
        Dim stb1TUKI As Date
        Dim sql As New StringBuilder
        Dim JobCd As String

        sql.Remove(0, sql.Length)
        sql.Append("select ")
        sql.Append(" tb1.NENDO as tb1_NENDO")
        sql.Append(",tb1.TCD as tb1_TCD")
        sql.Append(",tb1.N0B376 as tb1_N0B376")
        sql.Append(",tb1.N0B377 as tb1_N0B377")
        sql.Append(",tb1.N0B378 as tb1_N0B378")
        sql.Append(",tb1.N0B379 as tb1_N0B379")
        sql.Append(",tb1.N0B380 as tb1_N0B380")
        sql.Append(",tb1.N0B381 as tb1_N0B381")
        sql.Append(",tb1.N0B382 as tb1_N0B382")
        sql.Append(",tb1.N0B383 as tb1_N0B383")
        sql.Append(",tb1.N0B384 as tb1_N0B384")
        sql.Append(",tb1.N0B385 as tb1_N0B385")
        sql.Append(",tb1.N0B386 as tb1_N0B386")
        sql.Append(",tb1.N0B387 as tb1_N0B387")
        sql.Append(",tb1.N0B388 as tb1_N0B388")
        sql.Append(",tb1.N0B389 as tb1_N0B389")
        sql.Append(",tb1.N0B390 as tb1_N0B390")
        sql.Append(",tb1.TUKI As tb1_TUKI")

        sql.Append(" from NENB県 as tb1 ")
        ' An empty insurer number selects every qualifying insurer in the prefecture; Nothing
        ' counts as empty, because VB compares Nothing equal to "". Otherwise the query is
        ' narrowed to that one HCD.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql.Append(" where ")
            ' Single quotes in the year strings are doubled. The prefecture and insurer numbers
            ' pass through Val, so only a number reaches the SQL text: Val("13") gives 13, and a
            ' non-numeric value gives 0. The 報告マスタ subquery is compared as a single value, so it
            ' needs at most one row per TCD/HCD pair.
            sql.Append(" tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " & _
                       "  and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & _
                       " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                       " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1")
        Else
            sql.Append(" where ")
            sql.Append(" tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " & _
                       "  and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & _
                       "   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & _
                       " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                       " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 ")
        End If

        rtn = False

        Try
            rs = db.ExecuteSql2(sql.ToString, -1)
            ' With no rows the loop is skipped, and the method still returns True with DCNT
            ' unchanged.
            If rs.HasRows() Then
                While rs.Read()
                    '********** 処理月取得 **********
                    stb1TUKI = New Date

                    ' TUKI is reset to the default Date on each row before it is read, so a NULL
                    ' TUKI never inherits the previous row's value.
                    If IsDBNull(rs("tb1_TUKI")) = False Then
                        stb1TUKI = rs("tb1_TUKI")
                    End If

                    ' NENDO is read without a DBNull check. A NULL NENDO cannot satisfy the
                    ' BETWEEN filter, so such rows never arrive here.
                    stb1NENDO = rs("tb1_NENDO")
                    JobCd = "777"
                    '=== 26 ===

                    DCNT = DCNT + 1
                    ' The counter is advanced and every array is grown before the record is built,
                    ' so ary(DCNT) and each keysN(DCNT) refer to the same row. keys0 is resized to
                    ' keep its length in step but is not assigned here.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    '-----------------------------------------------------------------------
                    '電算ファイル出力
                    '（1)年度情報
                    sql.Remove(0, sql.Length)
                    ' The query text has already been handed to ExecuteSql2, so the builder is
                    ' cleared and reused to assemble the output record. Substring(5, 2) takes the
                    ' characters at positions 5 and 6 of the GetWareki result, and it throws if
                    ' that result is shorter than seven characters.
                    sql.Append(GetWareki(rs("tb1_NENDO")).Substring(5, 2))
                    sql.Append("0000")
                    '（2）都道府県番号（２桁）
                    sql.Append(Integer.Parse(rs("tb1_TCD")).ToString("00").ToString)
                    '（3）レコード種別データ部
                    sql.Append("777")

                    ' The header is 61 characters long: 2 year characters, then "0000", 2
                    ' prefecture digits, "777", "B ", "26", "2", the 6-digit date, "0000", "0" and
                    ' 13+13+8 spaces. With the 15 amounts of 13 characters each, the record totals
                    ' 256.
                    sql.Append("B ")
                    '（1）情報区分 
                    '＝２桁の数字で記録（計画は「26」、概要は「27」）
                    sql.Append("26")
                    '（2）帳票バージョン区分 
                    '＝１桁の英数字記号で記録　【現在は「2」】
                    '(2024/2/29追加)帳票バージョン2番
                    sql.Append("2")

                    '（3）処理年月日（当日）
                    sql.Append(Date.Today.ToString("yyMMdd").ToString)
                    '（4）請求先市区町村番号
                    '（5）請求先地区コード 
                    '（6）帳票種別数
                    '（7）数値チェック用フィールドA（選択項目）
                    '（8）数値チェック用フィールドB（選択項目）
                    '（9）備考（選択項目）
                    sql.Append("0000")
                    ' The fields listed above are filled with fixed zeros and blanks of their set
                    ' widths (4, 1, 13, 13 and 8), which keeps every later field at a fixed
                    ' offset.
                    sql.Append("0")
                    sql.Append("             ")
                    sql.Append("             ")
                    sql.Append("        ")
                    '----------------------------------------------------------------------
                    '４）明細データ
                    '各項目 符号（0または-）＋絶対値12桁
                    If rs("tb1_N0B376") >= 0 Then
                        ' Each amount becomes a sign character plus 12 digits: -1234 gives
                        ' "-000000001234" and 56 gives "0000000000056". Decimal.Parse works on the
                        ' field's text form, and the format has no decimal places, so any fraction
                        ' is rounded. A magnitude above 12 digits prints in full and lengthens the
                        ' record.
                        sql.Append("0" & System.Math.Abs(Decimal.Parse(rs("tb1_N0B376"))).ToString("000000000000"))
                    Else
                        sql.Append("-" & System.Math.Abs(Decimal.Parse(rs("tb1_N0B376"))).ToString("000000000000"))
                    End If

                    ' This is the same encoding written with IIf. IIf evaluates both branches, so
                    ' both strings are built for every amount, but only the one matching the sign
                    ' is appended.
                    sql.Append(IIf(rs("tb1_N0B377") >= 0,
                                    "0" & System.Math.Abs(Decimal.Parse(rs("tb1_N0B377"))).ToString("000000000000"),
                                    "-" & System.Math.Abs(Decimal.Parse(rs("tb1_N0B377"))).ToString("000000000000")
                                    ))

                    sql.Append(IIf(rs("tb1_N0B378") >= 0,
                                    "0" & System.Math.Abs(Decimal.Parse(rs("tb1_N0B378"))).ToString("000000000000"),
                                    "-" & System.Math.Abs(Decimal.Parse(rs("tb1_N0B378"))).ToString("000000000000")
                                    ))

                    sql.Append(IIf(rs("tb1_N0B379") >= 0,
                                    "0" & System.Math.Abs(Decimal.Parse(rs("tb1_N0B379"))).ToString("000000000000"),
                                    "-" & System.Math.Abs(Decimal.Parse(rs("tb1_N0B379"))).ToString("000000000000")
                                    ))

                    sql.Append(IIf(rs("tb1_N0B380") >= 0,
                                    "0" & System.Math.Abs(Decimal.Parse(rs("tb1_N0B380"))).ToString("000000000000"),
                                    "-" & System.Math.Abs(Decimal.Parse(rs("tb1_N0B380"))).ToString("000000000000")
                                    ))

                    sql.Append(IIf(rs("tb1_N0B381") >= 0,
                                    "0" & System.Math.Abs(Decimal.Parse(rs("tb1_N0B381"))).ToString("000000000000"),
                                    "-" & System.Math.Abs(Decimal.Parse(rs("tb1_N0B381"))).ToString("000000000000")
                                    ))

                    sql.Append(IIf(rs("tb1_N0B382") >= 0,
                                    "0" & System.Math.Abs(Decimal.Parse(rs("tb1_N0B382"))).ToString("000000000000"),
                                    "-" & System.Math.Abs(Decimal.Parse(rs("tb1_N0B382"))).ToString("000000000000")
                                    ))
                    sql.Append(IIf(rs("tb1_N0B383") >= 0,
                                    "0" & System.Math.Abs(Decimal.Parse(rs("tb1_N0B383"))).ToString("000000000000"),
                                    "-" & System.Math.Abs(Decimal.Parse(rs("tb1_N0B383"))).ToString("000000000000")
                                    ))

                    sql.Append(IIf(rs("tb1_N0B384") >= 0,
                                    "0" & System.Math.Abs(Decimal.Parse(rs("tb1_N0B384"))).ToString("000000000000"),
                                    "-" & System.Math.Abs(Decimal.Parse(rs("tb1_N0B384"))).ToString("000000000000")
                                    ))
                    sql.Append(IIf(rs("tb1_N0B385") >= 0,
                                    "0" & System.Math.Abs(Decimal.Parse(rs("tb1_N0B385"))).ToString("000000000000"),
                                    "-" & System.Math.Abs(Decimal.Parse(rs("tb1_N0B385"))).ToString("000000000000")
                                    ))
                    sql.Append(IIf(rs("tb1_N0B386") >= 0,
                                    "0" & System.Math.Abs(Decimal.Parse(rs("tb1_N0B386"))).ToString("000000000000"),
                                    "-" & System.Math.Abs(Decimal.Parse(rs("tb1_N0B386"))).ToString("000000000000")
                                    ))
                    sql.Append(IIf(rs("tb1_N0B387") >= 0,
                                    "0" & System.Math.Abs(Decimal.Parse(rs("tb1_N0B387"))).ToString("000000000000"),
                                    "-" & System.Math.Abs(Decimal.Parse(rs("tb1_N0B387"))).ToString("000000000000")
                                    ))
                    sql.Append(IIf(rs("tb1_N0B388") >= 0,
                                    "0" & System.Math.Abs(Decimal.Parse(rs("tb1_N0B388"))).ToString("000000000000"),
                                    "-" & System.Math.Abs(Decimal.Parse(rs("tb1_N0B388"))).ToString("000000000000")
                                    ))
                    sql.Append(IIf(rs("tb1_N0B389") >= 0,
                                    "0" & System.Math.Abs(Decimal.Parse(rs("tb1_N0B389"))).ToString("000000000000"),
                                    "-" & System.Math.Abs(Decimal.Parse(rs("tb1_N0B389"))).ToString("000000000000")
                                    ))
                    ' The amounts N0B376 through N0B390 are appended in column order, and that
                    ' order alone fixes each amount's offset in the record.
                    sql.Append(IIf(rs("tb1_N0B390") >= 0,
                                    "0" & System.Math.Abs(Decimal.Parse(rs("tb1_N0B390"))).ToString("000000000000"),
                                    "-" & System.Math.Abs(Decimal.Parse(rs("tb1_N0B390"))).ToString("000000000000")
                                    ))

                    ' TUKI and NENDO are taken per row, so every record from this call
                    ' gets its own row's year key. An unset TUKI leaves the default Date, which equals
                    ' Nothing, so the NENDO year is used instead.
                    keys1(DCNT) = If(stb1TUKI = Nothing, stb1NENDO.ToString("yyyy"), stb1TUKI.ToString("yyyy"))
                    ' keys2 and keys5 are constants ("124" and "26"). keys3 is the two-digit
                    ' prefecture, so 7 becomes "07". keys4 is JobCd "777" passed through
                    ' Integer.Parse and three-digit padding, so it stays "777".
                    keys2(DCNT) = "124"
                    keys3(DCNT) = Integer.Parse(rs("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(JobCd).ToString("000").ToString
                    keys5(DCNT) = "26"
                    ' The record is stored last, so a row that fails during formatting leaves this
                    ' slot of ary unset while DCNT already counts it.
                    ary(DCNT) = sql.ToString
                End While
            End If
        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' the inner exception. Rows appended before the failure remain in the arrays.
            Throw New Exception("DNBOSK26 " & ex.Message, ex)
        Finally
            ' rs is still Nothing if ExecuteSql2 threw, hence the check; otherwise the reader is
            ' disposed on both the success path and the error path.
            If rs IsNot Nothing Then
                rs.Dispose()
            End If
        End Try

        rtn = True

        Return rtn

    End Function

End Class
End Namespace
