' Turns rows of NENE0 for a year range and prefecture into fixed-width text records for section
' 08, one per row. Each record goes into ary, and its grouping keys go into keys1 to keys5, all at
' index DCNT; those arrays and the counter live outside this method. The query keeps a row only if
' its HCD exists in 保険者マスタ for the same TCD, 報告マスタ gives N_FPD = 1, and HCD is not 901 to 914. For
' each row, the HCD is first swapped for the OLDHCD value in 保険者マスタ when that value is set. Then
' the header, three blank fields and fifteen signed 13-character amount fields are appended in a
' fixed order.
Imports System.Data.Odbc

Namespace KLTAN13
    Partial Public Class FPDCLASSnH30
#Region "電子　08　高齢受給者証情報"
        ''' <summary>
        ''' Returns True after every matching row has been appended, and wraps any failure inside
        ''' the Try in an exception prefixed with "DNEOS08". An empty insurer number selects all
        ''' insurers of the prefecture. The year bounds are compared as text in the SQL.
        ''' </summary>
        Public Function DNEOS08(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
            Dim objReader As OdbcDataReader = Nothing
            Dim SQLtxt As String = ""
            Dim strwork As String = ""
            ' vbst holds the row's TUKI date, or the default DateTime when TUKI is null. vbtuki
            ' holds NENDO through late-bound conversion, so NENDO must convert to a date.
            Dim vbst As DateTime
            Dim vbtuki As DateTime

            '取得した数字を保険者番号化する関数項目を追加
            SQLtxt = "select "
            SQLtxt += " tb1.NENDO as tb1_NENDO"
            SQLtxt += ",tb1.TCD as tb1_TCD"
            SQLtxt += ",tb1.HCD as tb1_HCD"

            ' Output order of the amounts is set by the appends below, not by this list, because
            ' columns are read back by alias.
            SQLtxt += ",tb1.N0E106 as tb1_N0E106"
            SQLtxt += ",tb1.N0E107 as tb1_N0E107"
            SQLtxt += ",tb1.N0E108 as tb1_N0E108"
            SQLtxt += ",tb1.N0E109 as tb1_N0E109"
            SQLtxt += ",tb1.N0E110 as tb1_N0E110"

            SQLtxt += ",tb1.N0E111 as tb1_N0E111"
            SQLtxt += ",tb1.N0E112 as tb1_N0E112"
            SQLtxt += ",tb1.N0E113 as tb1_N0E113"
            SQLtxt += ",tb1.N0E114 as tb1_N0E114"
            SQLtxt += ",tb1.N0E115 as tb1_N0E115"

            SQLtxt += ",tb1.N0E116 as tb1_N0E116"
            SQLtxt += ",tb1.N0E117 as tb1_N0E117"
            SQLtxt += ",tb1.N0E118 as tb1_N0E118"
            SQLtxt += ",tb1.N0E119 as tb1_N0E119"
            SQLtxt += ",tb1.N0E120 as tb1_N0E120"


            ' TUKI is used only to pick the year key in keys1.
            SQLtxt += ",tb1.TUKI As tb1_TUKI"
            SQLtxt += " from NENE0 as tb1 "
            ' Year values are quoted with single quotes doubled, so a quote in the input stays
            ' inside the literal. TCD and HCD go through Long.Parse and are inlined unquoted.
            ' Non-numeric text throws here, before the Try, so that error carries no "DNEOS08"
            ' prefix.
            If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
                ' When 報告マスタ has no row for the pair, the subquery yields NULL and the "=1" test
                ' fails, so the row is left out.
                SQLtxt += " where " _
                    & " tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' and '" & g終了年度.Replace("'", "''") & "'  " _
                    & " and  " _
                    & " tb1.TCD=" & Long.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() _
                    & " and  " _
                    & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                    & " and  " _
                    & " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                    & " and  " _
                    & " HCD=tb1.HCD)=1 and  " _
                    & "(tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"

            Else
                ' Same filters plus an exact HCD match; for example, an insurer number of "012"
                ' parses to 12 and becomes "tb1.HCD=12".
                SQLtxt += " where  tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' and '" & g終了年度.Replace("'", "''") & "'  " _
                & " and  " _
                & " tb1.TCD=" & Long.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() & "  " _
                & " and  " _
                & " tb1.HCD=" & Long.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() _
                & " and  " _
                    & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                    & " and  " _
                    & " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                    & " and  " _
                    & " HCD=tb1.HCD)=1 and  " _
                    & "(tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
            End If

            DNEOS08 = False
            Try
                ' The reader is disposed in Finally even if a row throws partway through.
                objReader = db.ExecuteSql2(SQLtxt, -1)
                ' With no rows, nothing is appended, DCNT is unchanged, and the method still
                ' returns True.
                If (objReader.HasRows) Then
                    While objReader.Read()
                        ' Reset for every row so that a null TUKI does not keep the date from the
                        ' previous row.
                        vbst = New DateTime
                        If Not IsDBNull(objReader("tb1_TUKI")) Then
                            vbst = CDate(objReader("tb1_TUKI"))
                        End If
                        vbtuki = objReader("tb1_NENDO")

                        ' A lookup result of "0" or empty means no replacement. For example,
                        ' OLDHCD 123 puts 123 in the record, while 0 keeps the row's own HCD.
                        Dim strNEW_HCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & objReader("tb1_TCD") & " and " & "HCD=" & objReader("tb1_HCD"))
                        If strNEW_HCD = "0" Then
                            strNEW_HCD = ""
                        End If
                        Dim strHCD As String = IIf(strNEW_HCD <> "", strNEW_HCD, objReader("tb1_HCD"))
                        ' The counter is raised before the arrays grow, so the new row lands at
                        ' index DCNT in every array. That keeps ary(i) and keys1(i) to keys5(i)
                        ' describing the same row. keys0 is resized to stay the same length but is
                        ' not assigned here.
                        DCNT += 1
                        ReDim Preserve ary(DCNT)

                        ReDim Preserve keys0(DCNT)
                        ReDim Preserve keys1(DCNT)
                        ReDim Preserve keys2(DCNT)
                        ReDim Preserve keys3(DCNT)
                        ReDim Preserve keys4(DCNT)
                        ReDim Preserve keys5(DCNT)

                        strwork = ""


                        ' The header starts with characters 6 and 7 of GetWareki's result, so that
                        ' result must be at least seven characters long or Substring throws. It
                        ' continues with "0000", the TCD as two digits, the resolved HCD as three
                        ' digits, "E ", "08", "2", today's date as yyMMdd and "0000". For example,
                        ' TCD 1 with HCD 12 gives "01012". A value too wide for its pattern widens
                        ' the field.
                        strwork += GetWareki(objReader("tb1_NENDO")).Substring(5, 2)
                        strwork += "0000"
                        strwork += Integer.Parse(objReader("tb1_TCD")).ToString("00").ToString()
                        strwork += Integer.Parse(strHCD).ToString("000").ToString()
                        strwork += "E "
                        strwork += "08"
                        strwork += "2"
                        ' Today's date is part of the record, so the same data produces different
                        ' output on different days.
                        strwork += Today.ToString("yyMMdd").ToString()
                        strwork += "0000"

                        ' HCD 0, 888 or 999 writes "0", and any other HCD writes DIV from 保険者マスタ
                        ' as a single digit. Both the check and the lookup use the row's own HCD,
                        ' not the replacement. A DIV of 10 or more widens this field.
                        strwork += IIf(objReader("tb1_HCD") = 0 Or _
                            objReader("tb1_HCD") = 888 Or _
                            objReader("tb1_HCD") = 999, _
                            "0", _
                            (Refer("保険者マスタ", "DIV", "TCD=" & objReader("tb1_TCD") & " And " & "HCD" & "=" & objReader("tb1_HCD")) + 0).ToString("0").ToString() _
                            )
                        ' These three blank fields are 13, 13 and 8 characters wide and keep the
                        ' amount fields at fixed offsets.
                        strwork += "             "               '高齢受給者証の情報ヘッダーの中に入っていた？
                        strwork += "             "               '移行コードに使われていた
                        strwork += "        "                    '予備４

                        ' Every amount field is 13 characters: a sign character ("0" or "-")
                        ' followed by the absolute value padded to 12 digits. For example, -1234
                        ' gives "-000000001234" and 500 gives "0000000000500". A value with more
                        ' than 12 digits widens the field and shifts every later column. The date
                        ' test compares fixed-width yyyyMMdd strings, so text order matches date
                        ' order. A date after 20010101 writes all zeros. vbtuki is set from each
                        ' row, so each row takes its own branch.
                        strwork += If(vbtuki.ToString("yyyyMMdd") <= "20010101", _
                          IIf(objReader("tb1_N0E106") >= 0, _
                          "0" & Math.Abs(Decimal.Parse(objReader("tb1_N0E106"))).ToString("000000000000"), _
                          "-" & Math.Abs(Decimal.Parse(objReader("tb1_N0E106"))).ToString("000000000000")), _
                          "0000000000000")
                        strwork += If(vbtuki.ToString("yyyyMMdd") <= "20010101", _
                          IIf(objReader("tb1_N0E107") >= 0, _
                          "0" & Math.Abs(Decimal.Parse(objReader("tb1_N0E107"))).ToString("000000000000"), _
                          "-" & Math.Abs(Decimal.Parse(objReader("tb1_N0E107"))).ToString("000000000000")), _
                          "0000000000000")
                        strwork += If(vbtuki.ToString("yyyyMMdd") <= "20010101", _
                          IIf(objReader("tb1_N0E108") >= 0, _
                          "0" & Math.Abs(Decimal.Parse(objReader("tb1_N0E108"))).ToString("000000000000"), _
                          "-" & Math.Abs(Decimal.Parse(objReader("tb1_N0E108"))).ToString("000000000000")), _
                          "0000000000000")

                        strwork += If(vbtuki.ToString("yyyyMMdd") <= "20010101", _
                          IIf(objReader("tb1_N0E109") >= 0, _
                          "0" & Math.Abs(Decimal.Parse(objReader("tb1_N0E109"))).ToString("000000000000"), _
                          "-" & Math.Abs(Decimal.Parse(objReader("tb1_N0E109"))).ToString("000000000000")), _
                          "0000000000000")
                        strwork += If(vbtuki.ToString("yyyyMMdd") <= "20010101", _
                          IIf(objReader("tb1_N0E110") >= 0, _
                          "0" & Math.Abs(Decimal.Parse(objReader("tb1_N0E110"))).ToString("000000000000"), _
                          "-" & Math.Abs(Decimal.Parse(objReader("tb1_N0E110"))).ToString("000000000000")), _
                          "0000000000000")
                        strwork += If(vbtuki.ToString("yyyyMMdd") <= "20010101", _
                          IIf(objReader("tb1_N0E111") >= 0, _
                          "0" & Math.Abs(Decimal.Parse(objReader("tb1_N0E111"))).ToString("000000000000"), _
                          "-" & Math.Abs(Decimal.Parse(objReader("tb1_N0E111"))).ToString("000000000000")), _
                          "0000000000000")
                        strwork += If(vbtuki.ToString("yyyyMMdd") <= "20010101", _
                          IIf(objReader("tb1_N0E112") >= 0, _
                          "0" & Math.Abs(Decimal.Parse(objReader("tb1_N0E112"))).ToString("000000000000"), _
                          "-" & Math.Abs(Decimal.Parse(objReader("tb1_N0E112"))).ToString("000000000000")), _
                          "0000000000000")
                        ' N0E113 to N0E116 are scaled by 100 before formatting, so 12.34 becomes
                        ' 1234 and is written as "0000000001234". The format has no decimal
                        ' places, so any fraction left after scaling does not appear as digits.
                        strwork += If(vbtuki.ToString("yyyyMMdd") <= "20010101", _
                          IIf(objReader("tb1_N0E113") >= 0, _
                          "0" & Math.Abs(Decimal.Parse(objReader("tb1_N0E113") * 100)).ToString("000000000000"), _
                          "-" & Math.Abs(Decimal.Parse(objReader("tb1_N0E113") * 100)).ToString("000000000000")), _
                          "0000000000000")
                        strwork += If(vbtuki.ToString("yyyyMMdd") <= "20010101", _
                          IIf(objReader("tb1_N0E114") >= 0, _
                          "0" & Math.Abs(Decimal.Parse(objReader("tb1_N0E114") * 100)).ToString("000000000000"), _
                          "-" & Math.Abs(Decimal.Parse(objReader("tb1_N0E114") * 100)).ToString("000000000000")), _
                          "0000000000000")
                        strwork += If(vbtuki.ToString("yyyyMMdd") <= "20010101", _
                        IIf(objReader("tb1_N0E115") >= 0, _
                        "0" & Math.Abs(Decimal.Parse(objReader("tb1_N0E115") * 100)).ToString("000000000000"), _
                        "-" & Math.Abs(Decimal.Parse(objReader("tb1_N0E115") * 100)).ToString("000000000000")), _
                        "0000000000000")
                        strwork += If(vbtuki.ToString("yyyyMMdd") <= "20010101", _
                         IIf(objReader("tb1_N0E116") >= 0, _
                         "0" & Math.Abs(Decimal.Parse(objReader("tb1_N0E116") * 100)).ToString("000000000000"), _
                         "-" & Math.Abs(Decimal.Parse(objReader("tb1_N0E116") * 100)).ToString("000000000000")), _
                         "0000000000000")
                        ' From N0E117 on, the amounts are written unscaled again, the same as
                        ' N0E106 to N0E112.
                        strwork += If(vbtuki.ToString("yyyyMMdd") <= "20010101", _
                         IIf(objReader("tb1_N0E117") >= 0, _
                         "0" & Math.Abs(Decimal.Parse(objReader("tb1_N0E117"))).ToString("000000000000"), _
                         "-" & Math.Abs(Decimal.Parse(objReader("tb1_N0E117"))).ToString("000000000000")), _
                         "0000000000000")
                        strwork += If(vbtuki.ToString("yyyyMMdd") <= "20010101", _
                        IIf(objReader("tb1_N0E118") >= 0, _
                        "0" & Math.Abs(Decimal.Parse(objReader("tb1_N0E118"))).ToString("000000000000"), _
                        "-" & Math.Abs(Decimal.Parse(objReader("tb1_N0E118"))).ToString("000000000000")), _
                        "0000000000000")
                        strwork += If(vbtuki.ToString("yyyyMMdd") <= "20010101", _
                        IIf(objReader("tb1_N0E119") >= 0, _
                        "0" & Math.Abs(Decimal.Parse(objReader("tb1_N0E119"))).ToString("000000000000"), _
                        "-" & Math.Abs(Decimal.Parse(objReader("tb1_N0E119"))).ToString("000000000000")), _
                        "0000000000000")
                        strwork += If(vbtuki.ToString("yyyyMMdd") <= "20010101", _
                       IIf(objReader("tb1_N0E120") >= 0, _
                       "0" & Math.Abs(Decimal.Parse(objReader("tb1_N0E120"))).ToString("000000000000"), _
                       "-" & Math.Abs(Decimal.Parse(objReader("tb1_N0E120"))).ToString("000000000000")), _
                       "0000000000000")

                        ' vbst still holds the default DateTime when TUKI was null, so the year
                        ' falls back to NENDO. Both values are read from each row, so every row
                        ' gets its own year key.
                        If vbst = Nothing Then
                            keys1(DCNT) = vbtuki.ToString("yyyy")
                        Else
                            keys1(DCNT) = vbst.ToString("yyyy")
                        End If
                        ' keys2 is "151" for HCD 0, "152" for 999, "153" for 888 and "251" for any
                        ' other HCD, judged on the row's own HCD.
                        keys2(DCNT) = IIf(objReader("tb1_HCD") = 0, "151", IIf(objReader("tb1_HCD") = 999, "152", IIf(objReader("tb1_HCD") = 888, "153", "251")))

                        ' keys3 and keys4 repeat the TCD and resolved-HCD text from the header, so
                        ' keys match the record's own columns.
                        keys3(DCNT) = Integer.Parse(objReader("tb1_TCD")).ToString("00").ToString()
                        keys4(DCNT) = Integer.Parse(strHCD).ToString("000").ToString()
                        keys5(DCNT) = "08"

                        ' The record is stored last, after all keys for this index are set.
                        ary(DCNT) = strwork
                    End While
                End If
            Catch ex As Exception
                ' The original exception is kept as the inner exception. Rows appended before the
                ' failure stay in the arrays, and DCNT stays advanced.
                Throw New Exception("DNEOS08 " + ex.Message, ex)
            Finally
                If objReader IsNot Nothing Then
                    objReader.Dispose()
                End If
            End Try
            ' Reached only when no exception escaped the Try.
            DNEOS08 = True
            Return DNEOS08
        End Function
#End Region
    End Class
End Namespace
