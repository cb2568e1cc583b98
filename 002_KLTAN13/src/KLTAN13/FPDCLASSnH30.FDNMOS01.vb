' Reads rows of 別表M年 for a range of NENDO values and turns each row into one fixed-width text
' record, appending it and its sort keys to arrays that the class shares. FDNMOS01 builds the
' query from the year range and from optional insurer and prefecture filters, then runs it through
' db.ExecuteSql2. For every row read, it raises the class counter DCNT, grows ary and keys0
' through keys5 to that bound and fills slot DCNT. Records therefore pile up across calls in the
' order rows are read, and whatever DCNT holds on entry decides where new records land.
Imports KLTAN13.KL_Utility
Imports System.Data.OleDb
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''』別表　所得金額又は欠損金額の計算に関する明細書　処理区分コード「<font color=red>MO</font>」
    Function FDNMOS01(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever returned a
        ' reader.
        Dim dr As System.Data.Odbc.OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim buf As String = ""

        ' Each column gets a tb1_ alias, and the loop below reads values back by those aliases, so
        ' renaming a column means changing both places.
        sql = "select "

        sql += " tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.M_1 as tb1_M_1"
        sql += ",tb1.M_2 as tb1_M_2"
        sql += ",tb1.M_3 as tb1_M_3"
        sql += ",tb1.M_4 as tb1_M_4"
        sql += ",tb1.M_5 as tb1_M_5"
        sql += ",tb1.M_6 as tb1_M_6"
        sql += ",tb1.M_7 as tb1_M_7"
        sql += ",tb1.M_8 as tb1_M_8"
        sql += ",tb1.M_9 as tb1_M_9"
        sql += ",tb1.M_10 as tb1_M_10"
        sql += ",tb1.M_11 as tb1_M_11"
        sql += ",tb1.M_12 as tb1_M_12"
        sql += ",tb1.M_13 as tb1_M_13"
        sql += ",tb1.M_14 as tb1_M_14"
        sql += ",tb1.M_15 as tb1_M_15"

        sql += " from 別表M年 as tb1 "
        ' With no insurer number, the query takes every insurer found in 保険者マスタ except HCD 901
        ' through 914. In both branches the year bounds are quoted, with any apostrophe doubled.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql = sql & " where " & _
                    " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' and " & _
                    "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) " _
                & " and " & _
                    " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Keeps only the digit characters of the insurer number and places them unquoted, so
            ' "12a3" becomes tb1.HCD=123. The master-table check and the 901–914 exclusion still
            ' apply.
            sql = sql & " where " & _
                    " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' and " & _
                    "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) " _
                & "   and " & _
                    "  tb1.HCD=" & New String(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString.Where(AddressOf Char.IsDigit).ToArray()) & " and " & _
                    " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        ' The prefecture filter is appended after either WHERE form. Val reads the leading number,
        ' so "13" and "13abc" both give tb1.TCD=13.
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            sql = sql & " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        ' Stays False only until processEND is reached. Any error is rethrown instead, so a call
        ' either returns True or raises.
        FDNMOS01 = False

        Try
            dr = db.ExecuteSql2(sql, -1)

            ' With no rows, nothing is appended, DCNT and the arrays stay as they were, and the
            ' function still returns True.
            If dr.HasRows Then
                Dim ret_ymd As DateTime

                ' Each row yields a header followed by fifteen 13-character amount fields, M_1
                ' through M_15 in order. Each amount is a sign character ("0" for zero or
                ' positive, "-" for negative) plus the absolute value padded to 12 digits. For
                ' example, -1234 gives "-000000001234" and 5000 gives "0000000005000". The width
                ' holds only for magnitudes below 10^12.
                Do Until Not dr.Read
                    ' NENDO is converted implicitly to DateTime here; only its year is used, for
                    ' keys1.
                    ret_ymd = dr("tb1_NENDO")
                    ' The counter is raised before the arrays grow, so slot DCNT is the new one
                    ' for this row. ReDim Preserve sets the upper bound to DCNT and keeps earlier
                    ' entries.
                    DCNT += 1

                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' Header layout, in order: two characters taken from position 5 of
                    ' GetWarekiYM's result for NENDO, "0000", TCD as 2 digits, HCD as 3 digits, "M
                    ' ", "01", "2", today's date as yyMMdd and "0000". Next comes the insurer's
                    ' DIV from 保険者マスタ, but only when HCD falls between "001" and "887" as a string
                    ' comparison; otherwise it is a single space. The header ends with 13, 13 and
                    ' 8 spaces.
                    buf = ""

                    ''' Ａ　共通ヘッダーレコード「1」
                    '処理月
                    buf = buf & GetWarekiYM(Date.Parse(dr("tb1_NENDO"))).Substring(5, 2)

                    'SEQ
                    buf = buf & "0000"

                    ''都道府県コード
                    ''○市町村コード・・・都道府県・・・02（１～２桁目）

                    '自治体コード
                    buf = buf & "" & Integer.Parse(dr("tb1_TCD")).ToString("00")
                    '医療保険者番号
                    buf = buf & "" & Integer.Parse(dr("tb1_HCD")).ToString("000")

                    ''接続文字
                    buf = buf & "M "

                    'ファイル区分
                    buf = buf & "01"

                    ''データ区分
                    buf = buf & "2"

                    ''作成年月日
                    buf = buf & (System.DateTime.Today).ToString("yyMMdd")

                    ''予備
                    buf = buf & "0000"

                    ''保険者名
                    buf = buf & If(dr("tb1_HCD") >= "001" And dr("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " AND " & "HCD" & "=" & dr("tb1_HCD")), " ")

                    ''個人番号
                    buf = buf & "             "

                    ''枝番号
                    buf = buf & "             "

                    ''予備
                    buf = buf & "        "
                    '■前年からの繰越欠損金
                    If dr("tb1_M_1") >= 0 Then ''
                        '行１０
                        buf = buf & "0" & Math.Abs(Decimal.Parse(dr("tb1_M_1"))).ToString("000000000000")
                    Else ''1/14更新
                        '行１０
                        buf = buf & "-" & Math.Abs(Decimal.Parse(dr("tb1_M_1"))).ToString("000000000000")
                    End If
                    '■控除しきれない繰越欠損金
                    If dr("tb1_M_2") >= 0 Then
                        '行１１
                        buf = buf & "0" & Math.Abs(Decimal.Parse(dr("tb1_M_2"))).ToString("000000000000")

                    Else ''1/14更新
                        '行１１
                        buf = buf & "-" & Math.Abs(Decimal.Parse(dr("tb1_M_2"))).ToString("000000000000")
                    End If
                    '■当期の災害損失欠損金額
                    If dr("tb1_M_3") >= 0 Then
                        '行１３
                        buf = buf & "0" & Math.Abs(Decimal.Parse(dr("tb1_M_3"))).ToString("000000000000")
                    Else ''1/14更新
                        '行１３
                        buf = buf & "-" & Math.Abs(Decimal.Parse(dr("tb1_M_3"))).ToString("000000000000")
                    End If
                    '■翌期へ繰り越す災害損失欠損金額
                    If dr("tb1_M_4") >= 0 Then
                        '行１３
                        buf = buf & "0" & Math.Abs(Decimal.Parse(dr("tb1_M_4"))).ToString("000000000000")
                    Else ''1/14更新
                        '行１３
                        buf = buf & "-" & Math.Abs(Decimal.Parse(dr("tb1_M_4"))).ToString("000000000000")
                    End If
                    '■欠損金又は災害損失欠損金の当期控除額
                    If dr("tb1_M_5") >= 0 Then
                        '行１３
                        buf = buf & "0" & Math.Abs(Decimal.Parse(dr("tb1_M_5"))).ToString("000000000000")
                    Else ''1/14更新
                        '行１３
                        buf = buf & "-" & Math.Abs(Decimal.Parse(dr("tb1_M_5"))).ToString("000000000000")
                    End If
                    '■差引翌期繰越額
                    If dr("tb1_M_6") >= 0 Then
                        '行１６
                        buf = buf & "0" & Math.Abs(Decimal.Parse(dr("tb1_M_6"))).ToString("000000000000")
                    Else ''1/14更新
                        '行１６
                        buf = buf & "-" & Math.Abs(Decimal.Parse(dr("tb1_M_6"))).ToString("000000000000")
                    End If
                    '【未処理欠損金額】
                    '■事業年度
                    If dr("tb1_M_7") >= 0 Then
                        '行１８
                        buf = buf & "0" & Math.Abs(Decimal.Parse(dr("tb1_M_7"))).ToString("000000000000")
                    Else ''1/14更新
                        '行１８
                        buf = buf & "-" & Math.Abs(Decimal.Parse(dr("tb1_M_7"))).ToString("000000000000")
                    End If
                    '■前期分
                    If dr("tb1_M_8") >= 0 Then
                        '行１９
                        buf = buf & "0" & Math.Abs(Decimal.Parse(dr("tb1_M_8"))).ToString("000000000000")
                    Else ''1/14更新
                        '行１９
                        buf = buf & "-" & Math.Abs(Decimal.Parse(dr("tb1_M_8"))).ToString("000000000000")
                    End If
                    '■前期分
                    If dr("tb1_M_9") >= 0 Then
                        '行２０
                        buf = buf & "0" & Math.Abs(Decimal.Parse(dr("tb1_M_9"))).ToString("000000000000")
                    Else
                        '行２０
                        buf = buf & "-" & Math.Abs(Decimal.Parse(dr("tb1_M_9"))).ToString("000000000000")
                    End If
                    '■当期分
                    If dr("tb1_M_10") >= 0 Then
                        '行２１
                        buf = buf & "0" & Math.Abs(Decimal.Parse(dr("tb1_M_10"))).ToString("000000000000")
                    Else
                        '行２１
                        buf = buf & "-" & Math.Abs(Decimal.Parse(dr("tb1_M_10"))).ToString("000000000000")
                    End If
                    '■当期分
                    If dr("tb1_M_11") >= 0 Then
                        '行２２
                        buf = buf & "0" & Math.Abs(Decimal.Parse(dr("tb1_M_11"))).ToString("000000000000")
                    Else
                        '行２２
                        buf = buf & "-" & Math.Abs(Decimal.Parse(dr("tb1_M_11"))).ToString("000000000000")
                    End If
                    '■差引翌期繰越額
                    If dr("tb1_M_12") >= 0 Then
                        '行２３
                        buf = buf & "0" & Math.Abs(Decimal.Parse(dr("tb1_M_12"))).ToString("000000000000")
                    Else
                        '行２３
                        buf = buf & "-" & Math.Abs(Decimal.Parse(dr("tb1_M_12"))).ToString("000000000000")
                    End If
                    '控除対象寄附金
                    If dr("tb1_M_13") >= 0 Then
                        '行２５
                        buf = buf & "0" & Math.Abs(Decimal.Parse(dr("tb1_M_13"))).ToString("000000000000")
                    Else ''H31/１/21の更新
                        '行２５
                        buf = buf & "-" & Math.Abs(Decimal.Parse(dr("tb1_M_13"))).ToString("000000000000")
                    End If
                    '控除対象寄附金
                    If dr("tb1_M_14") >= 0 Then
                        '行２６
                        buf = buf & "0" & Math.Abs(Decimal.Parse(dr("tb1_M_14"))).ToString("000000000000")
                    Else ''H31/１/21の更新
                        '行２６
                        buf = buf & "-" & Math.Abs(Decimal.Parse(dr("tb1_M_14"))).ToString("000000000000")
                    End If

                    '控除対象寄附金所得控除額計
                    If dr("tb1_M_15") >= 0 Then
                        '行２７
                        buf = buf & "0" & Math.Abs(Decimal.Parse(dr("tb1_M_15"))).ToString("000000000000")
                    Else ''H31/１/21の更新
                        '行２７
                        buf = buf & "-" & Math.Abs(Decimal.Parse(dr("tb1_M_15"))).ToString("000000000000")
                    End If


                    ' Keys are kept in arrays parallel to ary, at the same index. Here they hold
                    ' the year, a fixed "6M0", TCD padded to 2 digits, HCD padded to 3 digits and
                    ' "01".
                    keys1(DCNT) = ret_ymd.ToString("yyyy")
                    keys2(DCNT) = "6M0"
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Integer.Parse(dr("tb1_HCD")).ToString("000")
                    keys5(DCNT) = "01"

                    ' The finished record goes in the same slot as its keys, so index DCNT links a
                    ' record to its keys.
                    ary(DCNT) = buf

                Loop
            End If

            ' Leaving the Try by GoTo still runs the Finally block, so the reader is disposed
            ' before the return value is set.
            GoTo processEND

        Catch ex As Exception
            ' Wraps any failure with the method name in front and keeps the original as the inner
            ' exception.
            Throw New Exception("FDNMOS01 " & ex.Message, ex)
        Finally
            ' Runs on both the normal exit and the error path, so the reader is always released.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

processEND:

        ' Reached only after every row has been read without error.
        FDNMOS01 = True

    End Function

End Class
End Namespace
