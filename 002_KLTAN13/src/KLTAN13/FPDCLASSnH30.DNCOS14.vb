' Turns NENC02 rows into fixed-width text records of type 14 and appends each record, with its
' sort keys, to class-level arrays. DNCOS14 builds a SELECT for a year range and a prefecture, and
' optionally one insurer, then runs it through db.ExecuteSql2 and reads the rows. Each row yields
' one record in ary plus five key values in the keys arrays, all stored at the index DCNT. This
' method only ever grows DCNT and the arrays and never clears them, so successive calls keep
' appending. The two helpers at the end quote text values and check numeric values before they are
' put into the SQL.
Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class FPDCLASSnH30
    ''' <summary>
    ''' Returns True once every matching row has been appended; on any failure it throws an
    ''' exception instead. An empty insurer code selects every qualifying insurer of the prefecture.
    ''' </summary>
    Function DNCOS14(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim R As OdbcDataReader = Nothing
        Dim sqlStr As String = ""
        Dim ostr As String = ""
        Dim work1 As String
        Dim w出力保険者番号 As String
        Dim dt1_TUKI As Date

        'ＳＱＬ文の生成
        sqlStr = "select "
        sqlStr += " tb1.NENDO as tb1_NENDO"
        sqlStr += ",tb1.TCD as tb1_TCD"
        sqlStr += ",tb1.HCD as tb1_HCD"
        sqlStr += ",tb1.N0C196 as tb1_N0C196"
        sqlStr += ",tb1.N0C197 as tb1_N0C197"
        sqlStr += ",tb1.N0C198 as tb1_N0C198"
        sqlStr += ",tb1.N0C199 as tb1_N0C199"
        sqlStr += ",tb1.N0C200 as tb1_N0C200"
        sqlStr += ",tb1.N0C201 as tb1_N0C201"
        sqlStr += ",tb1.N0C202 as tb1_N0C202"
        sqlStr += ",tb1.N0C203 as tb1_N0C203"
        sqlStr += ",tb1.N0C204 as tb1_N0C204"
        sqlStr += ",tb1.N0C205 as tb1_N0C205"
        sqlStr += ",tb1.N0C206 as tb1_N0C206"
        sqlStr += ",tb1.N0C207 as tb1_N0C207"
        sqlStr += ",tb1.N0C208 as tb1_N0C208"
        sqlStr += ",tb1.N0C209 as tb1_N0C209"
        sqlStr += ",tb1.N0C210 as tb1_N0C210"
        ' TUKI may be NULL; in that case the key year below comes from NENDO instead.
        sqlStr += ",tb1.TUKI As tb1_TUKI"
        sqlStr += " from NENC02 as tb1 "

        ' Both branches keep only insurers that exist in 保険者マスタ for the same prefecture and whose
        ' 報告マスタ row has N_FPD = 1. A missing 報告マスタ row makes the subquery NULL, so that insurer is
        ' excluded. HCD values 901 to 914 are always left out.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sqlStr += " where " & " tb1.NENDO between " & ToSqlTextLiteral14(g開始年度) & " and " & ToSqlTextLiteral14(g終了年度) & " " & "  and  " & " tb1.TCD=" & ToSqlNumberLiteral14(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & _
                      " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                      " and " & _
                      "  (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" & _
                      " and " & _
                      " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Both ToSqlNumberLiteral14 calls run before the Try block, so a non-digit prefecture
            ' or insurer code throws ArgumentException before any query runs.
            sqlStr += " where " & " tb1.NENDO between " & ToSqlTextLiteral14(g開始年度) & " and " & ToSqlTextLiteral14(g終了年度) & " " & "  and  " & " tb1.TCD=" & ToSqlNumberLiteral14(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & _
                      "  and  " & " tb1.HCD=" & ToSqlNumberLiteral14(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & _
                      " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                      " and " & _
                     "  (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" & _
                      " and " & _
                      " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DNCOS14 = False
        Try
            'ＳＱＬ文の実行
            R = db.ExecuteSql2(sqlStr, -1)
            ' With no rows, the arrays and DCNT are left untouched and the method still returns
            ' True.
            If R.HasRows = True Then
                Do Until R.Read = False
                    ' The reset is needed because dt1_TUKI is reused across rows; without it, a
                    ' NULL TUKI would keep the previous row's month.
                    dt1_TUKI = Nothing
                    If IsDBNull(R("tb1_TUKI")) = False Then
                        dt1_TUKI = R("tb1_TUKI")
                    End If

                    Dim dt1_NENDO As Date = R("tb1_NENDO")
                    ' An OLDHCD of "0" is treated like an empty one. The output insurer number
                    ' then falls back to the row's own HCD: OLDHCD "45" prints as "045", while
                    ' OLDHCD "0" with HCD 123 prints "123".
                    work1 = Refer("保険者マスタ", "OLDHCD", "TCD=" & R("tb1_TCD") & " and " & "HCD=" & R("tb1_HCD"))
                    If work1 = "0" Then
                        work1 = ""
                    End If
                    w出力保険者番号 = IIf(work1 <> "", work1, R("tb1_HCD"))

                    '件数カウントと配列数の調整
                    DCNT = DCNT + 1
                    ' All seven arrays are resized together so that index DCNT lines up across
                    ' them; keys0 grows but is not assigned here.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' The record is the concatenation of a 2-character year part, "0000", a
                    ' 2-digit prefecture, a 3-digit insurer, "C 142", today's yyMMdd, "0000", a
                    ' one-digit DIV, 34 spaces, and then fifteen 13-character amounts.
                    ostr = ""
                    ' Takes the two characters at positions 5 and 6 of GetWareki's result; a
                    ' shorter result throws, and the Catch below rewraps it.
                    ostr = ostr & GetWareki(R("tb1_NENDO")).Substring(5, 2)
                    ostr = ostr & "0000"
                    ' The "00" format pads to at least two digits (1 gives "01"), but a value of
                    ' 100 or more prints all its digits and shifts every later field.
                    ostr = ostr & Integer.Parse(R("tb1_TCD")).ToString("00").ToString
                    ostr = ostr & Integer.Parse(w出力保険者番号).ToString("000").ToString
                    ostr = ostr & "C "
                    ostr = ostr & "14"
                    ostr = ostr & "2"
                    ' The current date is written into each record, so the same data produces
                    ' different records on different days.
                    ostr = ostr & Today.ToString("yyMMdd").ToString
                    ostr = ostr & "0000"
                    ' IIf evaluates both arms, so the DIV lookup runs for every row even when HCD
                    ' 0, 888 or 999 forces "0". The added + 0 makes the lookup result numeric
                    ' before it is formatted as one digit.
                    ostr = ostr & _
                        IIf( _
                        R("tb1_HCD") = 0 Or R("tb1_HCD") = 888 Or R("tb1_HCD") = 999, "0", _
                        (Refer("保険者マスタ", "DIV", "TCD=" & R("tb1_TCD") & " And " & "HCD" & "=" & R("tb1_HCD")) + 0).ToString("0").ToString _
                        )
                    ' The 13 + 13 + 8 spaces fill a 34-character blank area before the amounts.
                    ostr = ostr & "             "
                    ostr = ostr & "             "
                    ostr = ostr & "        "

                    '作成区分	1	無
                    '保険料額	12	現,,未収,済
                    '国庫負担	12	現,未収,済
                    '公費定率	12	現,未収,済
                    '公費定額	12	現,未収,済
                    '保険者負担	12	現,未収,済
                    ostr = ostr & IIf((R("tb1_N0C196") + 0) >= 0, "0" & _
                                               System.Math.Abs(Decimal.Parse(R("tb1_N0C196") + 0)).ToString("000000000000"), _
                                              "-" & _
                                               System.Math.Abs(Decimal.Parse(R("tb1_N0C196") + 0)).ToString("000000000000"))
                    ' Every amount field from N0C196 on becomes one sign character plus a 12-digit
                    ' absolute value. For example, -1234 gives "-000000001234" and 56 gives
                    ' "0000000000056", so each field is always 13 characters unless the value
                    ' exceeds 12 digits.
                    ostr = ostr & IIf((R("tb1_N0C197") + 0) >= 0, "0" & _
                                               System.Math.Abs(Decimal.Parse(R("tb1_N0C197") + 0)).ToString("000000000000"), _
                                              "-" & _
                                               System.Math.Abs(Decimal.Parse(R("tb1_N0C197") + 0)).ToString("000000000000"))
                    ostr = ostr & IIf((R("tb1_N0C198") + 0) >= 0, "0" & _
                                               System.Math.Abs(Decimal.Parse(R("tb1_N0C198") + 0)).ToString("000000000000"), _
                                              "-" & _
                                               System.Math.Abs(Decimal.Parse(R("tb1_N0C198") + 0)).ToString("000000000000"))
                    ostr = ostr & IIf((R("tb1_N0C199") + 0) >= 0, "0" & _
                                               System.Math.Abs(Decimal.Parse(R("tb1_N0C199") + 0)).ToString("000000000000"), _
                                              "-" & _
                                               System.Math.Abs(Decimal.Parse(R("tb1_N0C199") + 0)).ToString("000000000000"))
                    ostr = ostr & IIf((R("tb1_N0C200") + 0) >= 0, "0" & _
                                               System.Math.Abs(Decimal.Parse(R("tb1_N0C200") + 0)).ToString("000000000000"), _
                                              "-" & _
                                               System.Math.Abs(Decimal.Parse(R("tb1_N0C200") + 0)).ToString("000000000000"))

                    '保険料額	12	現,,未収,済
                    '国庫負担	12	現,未収,済
                    '公費定率	12	現,未収,済
                    '公費定額	12	現,未収,済
                    '保険者負担	12	現,未収,済
                    ostr = ostr & IIf((R("tb1_N0C201") + 0) >= 0, "0" & _
                                               System.Math.Abs(Decimal.Parse(R("tb1_N0C201") + 0)).ToString("000000000000"), _
                                              "-" & _
                                               System.Math.Abs(Decimal.Parse(R("tb1_N0C201") + 0)).ToString("000000000000"))
                    ostr = ostr & IIf((R("tb1_N0C202") + 0) >= 0, "0" & _
                                               System.Math.Abs(Decimal.Parse(R("tb1_N0C202") + 0)).ToString("000000000000"), _
                                              "-" & _
                                               System.Math.Abs(Decimal.Parse(R("tb1_N0C202") + 0)).ToString("000000000000"))
                    ostr = ostr & IIf((R("tb1_N0C203") + 0) >= 0, "0" & _
                                               System.Math.Abs(Decimal.Parse(R("tb1_N0C203") + 0)).ToString("000000000000"), _
                                              "-" & _
                                               System.Math.Abs(Decimal.Parse(R("tb1_N0C203") + 0)).ToString("000000000000"))
                    ostr = ostr & IIf((R("tb1_N0C204") + 0) >= 0, "0" & _
                                               System.Math.Abs(Decimal.Parse(R("tb1_N0C204") + 0)).ToString("000000000000"), _
                                              "-" & _
                                               System.Math.Abs(Decimal.Parse(R("tb1_N0C204") + 0)).ToString("000000000000"))
                    ostr = ostr & IIf((R("tb1_N0C205") + 0) >= 0, "0" & _
                                               System.Math.Abs(Decimal.Parse(R("tb1_N0C205") + 0)).ToString("000000000000"), _
                                              "-" & _
                                               System.Math.Abs(Decimal.Parse(R("tb1_N0C205") + 0)).ToString("000000000000"))
                    ostr = ostr & IIf((R("tb1_N0C206") + 0) >= 0, "0" & _
                                               System.Math.Abs(Decimal.Parse(R("tb1_N0C206") + 0)).ToString("000000000000"), _
                                              "-" & _
                                               System.Math.Abs(Decimal.Parse(R("tb1_N0C206") + 0)).ToString("000000000000"))

                    ostr = ostr & IIf((R("tb1_N0C207") + 0) >= 0, "0" & _
                                               System.Math.Abs(Decimal.Parse(R("tb1_N0C207") + 0)).ToString("000000000000"), _
                                              "-" & _
                                               System.Math.Abs(Decimal.Parse(R("tb1_N0C207") + 0)).ToString("000000000000"))
                    ostr = ostr & IIf((R("tb1_N0C208") + 0) >= 0, "0" & _
                                               System.Math.Abs(Decimal.Parse(R("tb1_N0C208") + 0)).ToString("000000000000"), _
                                              "-" & _
                                               System.Math.Abs(Decimal.Parse(R("tb1_N0C208") + 0)).ToString("000000000000"))
                    ostr = ostr & IIf((R("tb1_N0C209") + 0) >= 0, "0" & _
                                               System.Math.Abs(Decimal.Parse(R("tb1_N0C209") + 0)).ToString("000000000000"), _
                                              "-" & _
                                               System.Math.Abs(Decimal.Parse(R("tb1_N0C209") + 0)).ToString("000000000000"))
                    ostr = ostr & IIf((R("tb1_N0C210") + 0) >= 0, "0" & _
                                               System.Math.Abs(Decimal.Parse(R("tb1_N0C210") + 0)).ToString("000000000000"), _
                                              "-" & _
                                               System.Math.Abs(Decimal.Parse(R("tb1_N0C210") + 0)).ToString("000000000000"))


                    ' dt1_TUKI and dt1_NENDO are set from each row, so every record from
                    ' one call gets its own row's key year.
                    If dt1_TUKI = Nothing Then
                        ' A NULL TUKI leaves dt1_TUKI at Date's default value, which compares
                        ' equal to Nothing, so a NENDO of 2023-04-01 gives "2023".
                        keys1(DCNT) = dt1_NENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = dt1_TUKI.ToString("yyyy")
                    End If
                    ' HCD 0 maps to "131", 999 to "132", 888 to "133", and every other insurer to
                    ' "231".
                    keys2(DCNT) = IIf(R("tb1_HCD") = 0, "131", _
                                      IIf(R("tb1_HCD") = 999, "132", _
                                          IIf(R("tb1_HCD") = 888, "133", "231")))
                    keys3(DCNT) = Integer.Parse(R("tb1_TCD")).ToString("00").ToString
                    ' Uses the same substituted insurer number as the record, so keys4 matches
                    ' characters 7 to 9 of ary.
                    keys4(DCNT) = Integer.Parse(w出力保険者番号).ToString("000").ToString
                    ' Matches the "14" written into each record.
                    keys5(DCNT) = "14"

                    ary(DCNT) = ostr
                Loop
            End If
            ' The jump still runs the Finally block first, so the reader is disposed before True
            ' is set.
            GoTo METHOD_EXIT
        Catch ex As Exception
            ' Any failure while reading or formatting, including a bad Parse, surfaces with
            ' "DNCOS14 " prefixed to its message. Rows already appended before the failure stay in
            ' the arrays.
            Throw New Exception("DNCOS14 " + ex.Message, ex)
        Finally
            If R IsNot Nothing Then
                R.Dispose()
            End If
        End Try
METHOD_EXIT:
        ' Reached only when no exception escaped, which makes True the only value a caller can
        ' observe.
        DNCOS14 = True
    End Function

    Private Shared Function ToSqlTextLiteral14(ByVal value As String) As String
        ' Doubles embedded quotes and wraps the value in single quotes, so a'b becomes 'a''b' and
        ' Nothing becomes ''.
        Return "'" & If(value, "").Replace("'", "''") & "'"
    End Function

    Private Shared Function ToSqlNumberLiteral14(ByVal value As String) As String
        ' Leading and trailing spaces are removed, so " 13 " yields 13. Empty input is rejected.
        Dim v As String = If(value, "").Trim()
        If v.Length = 0 Then
            Throw New ArgumentException("DNCOS14 invalid number: " & v)
        End If
        ' Accepts only ASCII 0 to 9, so signs, decimal points and full-width digits all throw; the
        ' digits are returned unquoted for numeric comparison.
        For Each c As Char In v
            If c < "0"c OrElse c > "9"c Then
                Throw New ArgumentException("DNCOS14 invalid number: " & v)
            End If
        Next
        Return v
    End Function
End Class
End Namespace
