Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    '   ニコス16　前期高齢者納付金　実績データ =========================================
    Public Function DNCOS16(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' Declared outside the Try so the Finally block can dispose it even when the query fails
        ' partway through.
        Dim tb1 As OdbcDataReader = Nothing
        Dim ss As String = ""
        Dim dd As String = ""

        ' The columns are aliased with a tb1_ prefix, and the loop reads every value by these
        ' aliases.
        ss = "select "
        ss += " tb1.NENDO as tb1_NENDO"
        ss += ",tb1.TCD as tb1_TCD"
        ss += ",tb1.HCD as tb1_HCD"
        ss += ",tb1.N0C226 as tb1_N0C226"
        ss += ",tb1.N0C227 as tb1_N0C227"
        ss += ",tb1.N0C228 as tb1_N0C228"
        ss += ",tb1.N0C229 as tb1_N0C229"
        ss += ",tb1.N0C230 as tb1_N0C230"
        ss += ",tb1.N0C231 as tb1_N0C231"
        ss += ",tb1.N0C232 as tb1_N0C232"
        ss += ",tb1.N0C233 as tb1_N0C233"
        ss += ",tb1.N0C234 as tb1_N0C234"
        ss += ",tb1.N0C235 as tb1_N0C235"
        ss += ",tb1.N0C236 as tb1_N0C236"
        ss += ",tb1.N0C237 as tb1_N0C237"
        ss += ",tb1.N0C238 as tb1_N0C238"
        ss += ",tb1.N0C239 as tb1_N0C239"
        ss += ",tb1.TUKI As tb1_TUKI"
        ss += " from NENC02 as tb1 "
        ' An empty insurer code selects every eligible insurer of the prefecture; otherwise only
        ' that one insurer is read. Both branches strip non-digits from the numeric codes and
        ' double single quotes in the year bounds.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ss = ss & " where " & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & _
                            "' and '" & Replace(g終了年度, "'", "''") & "'" & "   and   tb1.TCD=" & New String(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString.Where(Function(c) Char.IsDigit(c)).ToArray()) & _
                  " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                  " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD" & _
                  "   and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ss = ss & " where " & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & _
                            "' and '" & Replace(g終了年度, "'", "''") & "'" & "   and   tb1.TCD=" & New String(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString.Where(Function(c) Char.IsDigit(c)).ToArray()) & _
                  "   and   tb1.HCD=" & New String(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString.Where(Function(c) Char.IsDigit(c)).ToArray()) & _
                  " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                  " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD" & _
                  "   and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If


        ' Only exceptions leave early, and they are rethrown, so a normal return is always True,
        ' even when no rows match.
        DNCOS16 = False

        Try
            tb1 = db.ExecuteSql2(ss, -1)
            If tb1.HasRows() Then
                While tb1.Read = True

                    ' A new DateTime is midnight of 1/1/0001, the same value as the #12:00:00 AM#
                    ' literal tested below, so it marks a null TUKI.
                    Dim hihoDate As New DateTime
                    If Not IsDBNull(tb1.Item("tb1_TUKI")) Then
                        hihoDate = tb1.Item("tb1_TUKI")
                    End If

                    Dim nendoDate As DateTime = tb1.Item("tb1_NENDO")

                    ' A result of "0" from this lookup is treated the same as no old insurer code.
                    Dim HCD123 As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & tb1.Item("tb1_TCD") & " and " & "HCD=" & tb1.Item("tb1_HCD"))
                    If HCD123 = "0" Then
                        HCD123 = ""
                    End If
                    ' A non-empty OLDHCD replaces the row's HCD in the record and in keys4;
                    ' otherwise the row's own HCD is used.
                    Dim UpdHCD As String = IIf(HCD123 <> "", HCD123, tb1.Item("tb1_HCD"))    'アップロード時に新しい保険者番号がない場合、旧保険者番号で上げる


                    '################################  ファイル出力処理  ########################################
                    DCNT += 1
                    ' Every array is resized to DCNT with Preserve so earlier records survive;
                    ' keys0 is resized only to stay the same length as the others.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' Header layout: 2 year characters from GetWareki (Substring(5, 2)), "0000",
                    ' 2-digit prefecture, 3-digit insurer, "C ", "16", "2", today as yyMMdd,
                    ' "0000", then one DIV digit.
                    dd = ""
                    '年度
                    dd += GetWareki(tb1.Item("tb1_NENDO")).Substring(5, 2)
                    dd += "0000"
                    '都道府県番号
                    dd += Integer.Parse(tb1.Item("tb1_TCD")).ToString("00").ToString
                    '保険者番号
                    dd += Integer.Parse(UpdHCD).ToString("000").ToString
                    '		レコード種別
                    dd += "C "
                    '		表番号
                    dd += "16"
                    '  			行番号
                    dd += "2"
                    '		作成基準日
                    dd += Date.Today.ToString("yyMMdd").ToString
                    dd += "0000"
                    ' Insurer codes 0, 888 and 999 always write "0". Any other code writes DIV
                    ' from 保険者マスタ, which the +0 forces to a number and "0" formats with at least
                    ' one digit.
                    dd &= IIf(tb1.Item("tb1_HCD") = 0 Or tb1.Item("tb1_HCD") = 888 Or tb1.Item("tb1_HCD") = 999, "0", _
                              (Refer("保険者マスタ", "DIV", "TCD=" _
                               & tb1.Item("tb1_TCD") _
                               & " And " _
                               & "HCD" & "=" _
                               & tb1.Item("tb1_HCD")) + 0).ToString("0").ToString)
                    ' These 34 blanks pad the header before the amount fields begin.
                    dd += "             "
                    dd += "             "
                    dd += "        "

                    ' Each of the 14 amounts N0C226 to N0C239 becomes 13 characters: a sign
                    ' character ("0" when zero or positive, "-" when negative) followed by the
                    ' absolute value padded to 12 digits. For example, -1234 becomes
                    ' "-000000001234" and 0 becomes "0000000000000".
                    If tb1.Item("tb1_N0C226") + 0 >= 0 Then
                        dd += "0" & System.Math.Abs(Decimal.Parse(tb1.Item("tb1_N0C226") + 0)).ToString("000000000000")
                    Else
                        dd += "-" & System.Math.Abs(Decimal.Parse(tb1.Item("tb1_N0C226") + 0)).ToString("000000000000")
                    End If

                    If tb1.Item("tb1_N0C227") + 0 >= 0 Then
                        dd += "0" & System.Math.Abs(Decimal.Parse(tb1.Item("tb1_N0C227") + 0)).ToString("000000000000")
                    Else
                        dd += "-" & System.Math.Abs(Decimal.Parse(tb1.Item("tb1_N0C227") + 0)).ToString("000000000000")
                    End If

                    If tb1.Item("tb1_N0C228") + 0 >= 0 Then
                        dd += "0" & System.Math.Abs(Decimal.Parse(tb1.Item("tb1_N0C228") + 0)).ToString("000000000000")
                    Else
                        dd += "-" & System.Math.Abs(Decimal.Parse(tb1.Item("tb1_N0C228") + 0)).ToString("000000000000")
                    End If

                    If tb1.Item("tb1_N0C229") + 0 >= 0 Then
                        dd += "0" & System.Math.Abs(Decimal.Parse(tb1.Item("tb1_N0C229") + 0)).ToString("000000000000")
                    Else
                        dd += "-" & System.Math.Abs(Decimal.Parse(tb1.Item("tb1_N0C229") + 0)).ToString("000000000000")
                    End If

                    If tb1.Item("tb1_N0C230") + 0 >= 0 Then
                        dd += "0" & System.Math.Abs(Decimal.Parse(tb1.Item("tb1_N0C230") + 0)).ToString("000000000000")
                    Else
                        dd += "-" & System.Math.Abs(Decimal.Parse(tb1.Item("tb1_N0C230") + 0)).ToString("000000000000")
                    End If

                    If tb1.Item("tb1_N0C231") + 0 >= 0 Then
                        dd += "0" & System.Math.Abs(Decimal.Parse(tb1.Item("tb1_N0C231") + 0)).ToString("000000000000")
                    Else
                        dd += "-" & System.Math.Abs(Decimal.Parse(tb1.Item("tb1_N0C231") + 0)).ToString("000000000000")
                    End If

                    If tb1.Item("tb1_N0C232") + 0 >= 0 Then
                        dd += "0" & System.Math.Abs(Decimal.Parse(tb1.Item("tb1_N0C232") + 0)).ToString("000000000000")
                    Else
                        dd += "-" & System.Math.Abs(Decimal.Parse(tb1.Item("tb1_N0C232") + 0)).ToString("000000000000")
                    End If

                    If tb1.Item("tb1_N0C233") + 0 >= 0 Then
                        dd += "0" & System.Math.Abs(Decimal.Parse(tb1.Item("tb1_N0C233") + 0)).ToString("000000000000")
                    Else
                        dd += "-" & System.Math.Abs(Decimal.Parse(tb1.Item("tb1_N0C233") + 0)).ToString("000000000000")
                    End If

                    If tb1.Item("tb1_N0C234") + 0 >= 0 Then
                        dd += "0" & System.Math.Abs(Decimal.Parse(tb1.Item("tb1_N0C234") + 0)).ToString("000000000000")
                    Else
                        dd += "-" & System.Math.Abs(Decimal.Parse(tb1.Item("tb1_N0C234") + 0)).ToString("000000000000")
                    End If

                    If tb1.Item("tb1_N0C235") + 0 >= 0 Then
                        dd += "0" & System.Math.Abs(Decimal.Parse(tb1.Item("tb1_N0C235") + 0)).ToString("000000000000")
                    Else
                        dd += "-" & System.Math.Abs(Decimal.Parse(tb1.Item("tb1_N0C235") + 0)).ToString("000000000000")
                    End If

                    If tb1.Item("tb1_N0C236") + 0 >= 0 Then
                        dd += "0" & System.Math.Abs(Decimal.Parse(tb1.Item("tb1_N0C236") + 0)).ToString("000000000000")
                    Else
                        dd += "-" & System.Math.Abs(Decimal.Parse(tb1.Item("tb1_N0C236") + 0)).ToString("000000000000")
                    End If

                    If tb1.Item("tb1_N0C237") + 0 >= 0 Then
                        dd += "0" & System.Math.Abs(Decimal.Parse(tb1.Item("tb1_N0C237") + 0)).ToString("000000000000")
                    Else
                        dd += "-" & System.Math.Abs(Decimal.Parse(tb1.Item("tb1_N0C237") + 0)).ToString("000000000000")
                    End If

                    If tb1.Item("tb1_N0C238") + 0 >= 0 Then
                        dd += "0" & System.Math.Abs(Decimal.Parse(tb1.Item("tb1_N0C238") + 0)).ToString("000000000000")
                    Else
                        dd += "-" & System.Math.Abs(Decimal.Parse(tb1.Item("tb1_N0C238") + 0)).ToString("000000000000")
                    End If

                    If tb1.Item("tb1_N0C239") + 0 >= 0 Then
                        dd += "0" & System.Math.Abs(Decimal.Parse(tb1.Item("tb1_N0C239") + 0)).ToString("000000000000")
                    Else
                        dd += "-" & System.Math.Abs(Decimal.Parse(tb1.Item("tb1_N0C239") + 0)).ToString("000000000000")
                    End If

                    ' A fixed block of 13 zeros ends every record after the 14 amount fields.
                    dd += "0000000000000"
                    '################################################################################################

                    If hihoDate = #12:00:00 AM# Then
                        ' When TUKI was null, the year key falls back to NENDO. For example, NENDO
                        ' 2023-04-01 with TUKI null gives "2023", while TUKI 2024-01-01 gives
                        ' "2024".
                        keys1(DCNT) = nendoDate.ToString("yyyy")
                    Else
                        keys1(DCNT) = hihoDate.ToString("yyyy")
                    End If

                    ' Insurer code 0 maps to "131", 999 to "132", 888 to "133", and every other
                    ' code to "231".
                    keys2(DCNT) = IIf(tb1.Item("tb1_HCD") = 0, "131", IIf(tb1.Item("tb1_HCD") = 999, "132", IIf(tb1.Item("tb1_HCD") = 888, "133", "231")))
                    keys3(DCNT) = Integer.Parse(tb1.Item("tb1_TCD")).ToString("00").ToString
                    ' This key uses the same UpdHCD substitution as the record body, so the sort
                    ' key and the record always agree on the insurer number.
                    keys4(DCNT) = Integer.Parse(UpdHCD).ToString("000").ToString
                    keys5(DCNT) = "16"
                    ' The record is stored last, after all its keys, at the same DCNT index.
                    ary(DCNT) = dd
                End While
            End If

        Catch ex As Exception
            ' The original exception is kept as the inner exception, and its message is prefixed
            ' so the caller can tell which table failed.
            Throw New Exception("DNCOS16 " & ex.Message, ex)
        Finally
            ' Disposing here closes the reader on both success and failure; it stays Nothing only
            ' if ExecuteSql2 itself threw.
            If tb1 IsNot Nothing Then tb1.Dispose()
        End Try
        DNCOS16 = True

    End Function

End Class
End Namespace
