' Builds fixed-width text records, one per row, from NENF0 joined to NENF02 over a year range for
' one TCD, and optionally for one HCD, and appends them to the class-level ary array. It also
' fills the parallel key arrays keys1 to keys5 at the same DCNT index. A row is kept only if
' 保険者マスタ has a row for the same TCD and HCD, 報告マスタ's N_FPD for that pair equals 1, and HCD is not
' 901 through 914. DCNT and the arrays persist across calls, so records accumulate rather than
' reset. The function returns True on success, and any failure inside the Try is rethrown with the
' function name prefixed.
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

#Region "レコード-15"
    ''' <summary>
    ''' ＮＦレコード（分類番号15）
    ''' </summary>
    Public Function DNFOS15(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' The reader is opened inside the Try and released in the Finally block, whether the loop
        ' succeeds or throws.
        Dim myReader As System.Data.Odbc.OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim strValue As String = ""

#Region "ＳＱＬ作成"

        ' Every column gets a tb1_ or tb2_ alias, and the reader lookups below use those aliases.
        ' N0F211 to N0F216 and TUKI come from NENF0, and N0F217 to N0F225 come from NENF02.
        SQL = "select " 'H21変更
        SQL &= " tb1.NENDO as tb1_NENDO"  'H21変更
        SQL &= ",tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"
        SQL &= ",tb1.N0F211 as tb1_N0F211"
        SQL &= ",tb1.N0F212 as tb1_N0F212"
        SQL &= ",tb1.N0F213 as tb1_N0F213"
        SQL &= ",tb1.N0F214 as tb1_N0F214"
        SQL &= ",tb1.N0F215 as tb1_N0F215"
        SQL &= ",tb1.N0F216 as tb1_N0F216"
        SQL &= ",tb2.N0F217 as tb2_N0F217"
        SQL &= ",tb2.N0F218 as tb2_N0F218"
        SQL &= ",tb2.N0F219 as tb2_N0F219"
        SQL &= ",tb2.N0F220 as tb2_N0F220"
        SQL &= ",tb2.N0F221 as tb2_N0F221"
        SQL &= ",tb2.N0F222 as tb2_N0F222"
        SQL &= ",tb2.N0F223 as tb2_N0F223"
        SQL &= ",tb2.N0F224 as tb2_N0F224"
        SQL &= ",tb2.N0F225 as tb2_N0F225"
        SQL &= ",tb1.TUKI As tb1_TUKI"

        ' The inner join on TCD, HCD and NENDO drops any NENF0 row that has no NENF02 row for the
        ' same year, so such a row yields no record.
        SQL &= " from NENF0 as tb1 "
        SQL &= " inner join NENF02 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.NENDO =  tb2.NENDO"

        ' An empty insurer number selects every qualifying HCD under the TCD. The Long.Parse calls
        ' run before the Try, so a non-numeric or empty TCD throws without the DNFOS15 prefix. If
        ' 報告マスタ has no row for the pair, the scalar subquery gives NULL and the row is excluded.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL &= " where " _
                 & " tb1.NENDO" _
                 & " between" _
                 & " '" & Replace(g開始年度, "'", "''") & "'" _
                 & " and" _
                 & " '" & Replace(g終了年度, "'", "''") & "' " _
                 & "  and " _
                 & "  tb1.TCD=" & Long.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString(System.Globalization.CultureInfo.InvariantCulture) _
                 & " and " _
                 & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)" _
                 & "  and " _
                 & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD " _
                 & "  and " _
                 & "  HCD=tb1.HCD)=1" _
                 & " and " _
                 & " (tb1.HCD<>'901'" _
                 & " and tb1.HCD<>'902'" _
                 & " and tb1.HCD<>'903'" _
                 & " and tb1.HCD<>'904'" _
                 & " and tb1.HCD<>'905'" _
                 & " and tb1.HCD<>'906'" _
                 & " and tb1.HCD<>'907'" _
                 & " and tb1.HCD<>'908'" _
                 & " and tb1.HCD<>'909'" _
                 & " and tb1.HCD<>'910'" _
                 & " and tb1.HCD<>'911'" _
                 & " and tb1.HCD<>'912'" _
                 & " and tb1.HCD<>'913'" _
                 & " and tb1.HCD<>'914')"

        Else
            ' Same filter as above, narrowed to one HCD. The number is parsed and reformatted
            ' first, so "0123" is sent as 123. BETWEEN includes both year bounds.
            SQL &= " where " _
                 & " tb1.NENDO" _
                 & " between" _
                 & " '" & Replace(g開始年度, "'", "''") & "'" _
                 & " and" _
                 & " '" & Replace(g終了年度, "'", "''") & "' " _
                 & "  and " _
                 & "  tb1.TCD=" & Long.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString(System.Globalization.CultureInfo.InvariantCulture) _
                 & "   and " _
                 & "  tb1.HCD=" & Long.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString(System.Globalization.CultureInfo.InvariantCulture) _
                 & " and " _
                 & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)" _
                 & "  and " _
                 & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD " _
                 & "  and " _
                 & "  HCD=tb1.HCD)=1" _
                 & " and " _
                 & " (tb1.HCD<>'901'" _
                 & " and tb1.HCD<>'902'" _
                 & " and tb1.HCD<>'903'" _
                 & " and tb1.HCD<>'904'" _
                 & " and tb1.HCD<>'905'" _
                 & " and tb1.HCD<>'906'" _
                 & " and tb1.HCD<>'907'" _
                 & " and tb1.HCD<>'908'" _
                 & " and tb1.HCD<>'909'" _
                 & " and tb1.HCD<>'910'" _
                 & " and tb1.HCD<>'911'" _
                 & " and tb1.HCD<>'912'" _
                 & " and tb1.HCD<>'913'" _
                 & " and tb1.HCD<>'914') "

        End If

#End Region

        ' The False value never reaches the caller. A failure leaves through the rethrow in the
        ' Catch, and success overwrites it with True at the end.
        DNFOS15 = False
        Try

            myReader = db.ExecuteSql2(SQL, -1)


            ' An empty result appends nothing, leaves DCNT unchanged and still returns True.
            If myReader.HasRows Then
                Do Until myReader.Read = False
                    Dim procTuki As Date
                    ' New Date(0) equals New Date, which is the value tested later to detect a
                    ' DBNull TUKI.
                    procTuki = New Date(0)
                    If Not IsDBNull(myReader("tb1_TUKI")) Then
                        procTuki = CDate(myReader("tb1_TUKI"))
                    End If

                    Dim endTuki As Date
                    ' NENDO is assigned to a Date through late-bound conversion. A value that
                    ' cannot convert throws here and is rethrown by the Catch.
                    endTuki = myReader("tb1_NENDO")


                    Dim strHCD As String = ""
                    Dim fpdHCD As String = ""

                    ' The Refer result for OLDHCD is used as a replacement HCD. The condition
                    ' concatenates the row's TCD and HCD as bare values.
                    strHCD = Refer("保険者マスタ", "OLDHCD", _
                            "TCD=" & myReader("tb1_TCD") & " and " & "HCD=" & myReader("tb1_HCD"))
                    ' An OLDHCD of "0" is treated the same as no replacement.
                    If strHCD = "0" Then ' ADD 2011/02/09 
                        strHCD = "" ' ADD 2011/02/09 
                    End If ' ADD 2011/02/09 

                    ' fpdHCD is OLDHCD when one exists, otherwise the row's HCD. With OLDHCD "0"
                    ' and HCD 5, fpdHCD becomes 5 and is written as "005" in the header and in
                    ' keys4.
                    fpdHCD = IIf(strHCD <> "", strHCD, myReader("tb1_HCD"))

                    'レコード作成数加算
                    DCNT += 1

                    '配列の再宣言（１つ増やす）
                    ReDim Preserve ary(DCNT)
                    ' DCNT is incremented before these resizes, so this row occupies the new last
                    ' slot DCNT in all seven arrays. The arrays must be resized together to keep
                    ' the indexes aligned. ReDim Preserve copies each array once per row.
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)


                    '1行分のデータ生成

#Region "１行目"

                    ' strValue is shared across rows, so it must be cleared here, or one record
                    ' would carry the previous row's text.
                    strValue = ""

                    ' Takes two characters starting at index 5 of the GetWareki result. A result
                    ' shorter than seven characters throws ArgumentOutOfRangeException.
                    strValue &= GetWareki(myReader("tb1_NENDO")).Substring(5, 2)
                    strValue &= "0000"
                    ' TCD is padded to two digits and fpdHCD to three, so 1 becomes "01" and 5
                    ' becomes "005". Wider values are not cut, so 1234 would shift every later
                    ' position.
                    strValue &= Integer.Parse(myReader("tb1_TCD")).ToString("00").ToString
                    strValue &= Integer.Parse(fpdHCD).ToString("000").ToString
                    ' "F ", "15" and "2" are fixed literals. The "15" matches the value stored in
                    ' keys5.
                    strValue &= "F "
                    strValue &= "15"
                    strValue &= "2"

                    ' The machine's current date in six-digit yyMMdd form, so regenerating on
                    ' another day changes these characters.
                    strValue &= DateTime.Today.ToString("yyMMdd").ToString
                    strValue &= "0000"

                    'HCDが0かどうか
                    Dim isNotZero As Boolean = myReader("tb1_HCD") = 0 _
                        Or myReader("tb1_HCD") = 888 Or myReader("tb1_HCD") = 999
                    '0のとき     "0"
                    Dim defaultHCD As String = "0"
                    '0じゃないとき 都道府県区分コードを取得
                    Dim dibision As Double = Refer("保険者マスタ", "DIV", _
                            "TCD=" & myReader("tb1_TCD") & " And " _
                            & "HCD" & "=" & myReader("tb1_HCD")) + 0R

                    ' Despite its name, isNotZero is True when HCD is 0, 888 or 999, and then "0"
                    ' is written. Otherwise DIV is formatted with "0", which rounds to a whole
                    ' number (3.0 gives "3"). Refer for DIV runs in both cases.
                    strValue &= IIf(
                            isNotZero,
                            defaultHCD,
                            dibision.ToString("0").ToString
                        )

                    ' 13 + 13 + 8 = 34 spaces keep the amount fields at fixed positions. With a
                    ' 2-digit TCD, 3-digit HCD and 1-digit DIV, the header totals
                    ' 2+4+2+3+2+2+1+6+4+1+34 = 61 characters.
                    strValue &= "             "
                    strValue &= "             "
                    strValue &= "        "

                    ' Amounts are written only when endTuki is on or after 2002-01-01. The
                    ' yyyyMMdd strings compare correctly as text because both are eight digits.
                    ' Each field is a sign character plus 12 digits: 1234 gives "0000000001234"
                    ' and -1234 gives "-000000001234". The amount is parsed only when the date
                    ' test passes, not when the all-zero field is chosen.
                    strValue &= If(
                                endTuki.ToString("yyyyMMdd") >= "20020101", _
                                IIf(myReader("tb1_N0F211") >= 0, _
                                    "0" & Math.Abs(Decimal.Parse(myReader("tb1_N0F211"))).ToString("000000000000"), _
                                     "-" & Math.Abs(Decimal.Parse(myReader("tb1_N0F211"))).ToString("000000000000")), _
                                "0000000000000")

                    ' Same pattern as the field above, for N0F212. IIf evaluates both of its
                    ' branches, so Decimal.Parse runs twice for each amount.
                    strValue &= If(
                                endTuki.ToString("yyyyMMdd") >= "20020101", _
                                IIf(myReader("tb1_N0F212") >= 0, _
                                    "0" & Math.Abs(Decimal.Parse(myReader("tb1_N0F212"))).ToString("000000000000"), _
                                     "-" & Math.Abs(Decimal.Parse(myReader("tb1_N0F212"))).ToString("000000000000")), _
                                "0000000000000")

                    strValue &= If(
                                endTuki.ToString("yyyyMMdd") >= "20020101", _
                                IIf(myReader("tb1_N0F213") >= 0, _
                                    "0" & Math.Abs(Decimal.Parse(myReader("tb1_N0F213"))).ToString("000000000000"), _
                                     "-" & Math.Abs(Decimal.Parse(myReader("tb1_N0F213"))).ToString("000000000000")), _
                                "0000000000000")

                    strValue &= If(
                                endTuki.ToString("yyyyMMdd") >= "20020101", _
                                IIf(myReader("tb1_N0F214") >= 0, _
                                    "0" & Math.Abs(Decimal.Parse(myReader("tb1_N0F214"))).ToString("000000000000"), _
                                     "-" & Math.Abs(Decimal.Parse(myReader("tb1_N0F214"))).ToString("000000000000")), _
                                "0000000000000")

                    strValue &= If(
                                endTuki.ToString("yyyyMMdd") >= "20020101", _
                                IIf(myReader("tb1_N0F215") >= 0, _
                                    "0" & Math.Abs(Decimal.Parse(myReader("tb1_N0F215"))).ToString("000000000000"), _
                                     "-" & Math.Abs(Decimal.Parse(myReader("tb1_N0F215"))).ToString("000000000000")), _
                                "0000000000000")

                    strValue &= If(
                                endTuki.ToString("yyyyMMdd") >= "20020101", _
                                IIf(myReader("tb1_N0F216") >= 0, _
                                    "0" & Math.Abs(Decimal.Parse(myReader("tb1_N0F216"))).ToString("000000000000"), _
                                     "-" & Math.Abs(Decimal.Parse(myReader("tb1_N0F216"))).ToString("000000000000")), _
                                "0000000000000")

                    ' From here on, the nine fields come from the NENF02 columns N0F217 to N0F225,
                    ' in column order after the six NENF0 fields.
                    strValue &= If(
                                endTuki.ToString("yyyyMMdd") >= "20020101", _
                                IIf(myReader("tb2_N0F217") >= 0, _
                                    "0" & Math.Abs(Decimal.Parse(myReader("tb2_N0F217"))).ToString("000000000000"), _
                                     "-" & Math.Abs(Decimal.Parse(myReader("tb2_N0F217"))).ToString("000000000000")), _
                                "0000000000000")

                    strValue &= If(
                                endTuki.ToString("yyyyMMdd") >= "20020101", _
                                IIf(myReader("tb2_N0F218") >= 0, _
                                    "0" & Math.Abs(Decimal.Parse(myReader("tb2_N0F218"))).ToString("000000000000"), _
                                     "-" & Math.Abs(Decimal.Parse(myReader("tb2_N0F218"))).ToString("000000000000")), _
                                "0000000000000")

                    strValue &= If(
                                endTuki.ToString("yyyyMMdd") >= "20020101", _
                                IIf(myReader("tb2_N0F219") >= 0, _
                                    "0" & Math.Abs(Decimal.Parse(myReader("tb2_N0F219"))).ToString("000000000000"), _
                                     "-" & Math.Abs(Decimal.Parse(myReader("tb2_N0F219"))).ToString("000000000000")), _
                                "0000000000000")

                    strValue &= If(
                                endTuki.ToString("yyyyMMdd") >= "20020101", _
                                IIf(myReader("tb2_N0F220") >= 0, _
                                    "0" & Math.Abs(Decimal.Parse(myReader("tb2_N0F220"))).ToString("000000000000"), _
                                     "-" & Math.Abs(Decimal.Parse(myReader("tb2_N0F220"))).ToString("000000000000")), _
                                "0000000000000")

                    strValue &= If(
                                endTuki.ToString("yyyyMMdd") >= "20020101", _
                                IIf(myReader("tb2_N0F221") >= 0, _
                                    "0" & Math.Abs(Decimal.Parse(myReader("tb2_N0F221"))).ToString("000000000000"), _
                                     "-" & Math.Abs(Decimal.Parse(myReader("tb2_N0F221"))).ToString("000000000000")), _
                                "0000000000000")

                    strValue &= If(
                                endTuki.ToString("yyyyMMdd") >= "20020101", _
                                IIf(myReader("tb2_N0F222") >= 0, _
                                    "0" & Math.Abs(Decimal.Parse(myReader("tb2_N0F222"))).ToString("000000000000"), _
                                     "-" & Math.Abs(Decimal.Parse(myReader("tb2_N0F222"))).ToString("000000000000")), _
                                "0000000000000")

                    strValue &= If(
                                endTuki.ToString("yyyyMMdd") >= "20020101", _
                                IIf(myReader("tb2_N0F223") >= 0, _
                                    "0" & Math.Abs(Decimal.Parse(myReader("tb2_N0F223"))).ToString("000000000000"), _
                                     "-" & Math.Abs(Decimal.Parse(myReader("tb2_N0F223"))).ToString("000000000000")), _
                                "0000000000000")

                    strValue &= If(
                                endTuki.ToString("yyyyMMdd") >= "20020101", _
                                IIf(myReader("tb2_N0F224") >= 0, _
                                    "0" & Math.Abs(Decimal.Parse(myReader("tb2_N0F224"))).ToString("000000000000"), _
                                     "-" & Math.Abs(Decimal.Parse(myReader("tb2_N0F224"))).ToString("000000000000")), _
                                "0000000000000")

                    ' This is the fifteenth amount field: 15 × 13 = 195 characters. Added to a
                    ' 61-character header, the record is 256 characters when the header widths
                    ' hold.
                    strValue &= If(
                                endTuki.ToString("yyyyMMdd") >= "20020101", _
                                IIf(myReader("tb2_N0F225") >= 0, _
                                    "0" & Math.Abs(Decimal.Parse(myReader("tb2_N0F225"))).ToString("000000000000"), _
                                     "-" & Math.Abs(Decimal.Parse(myReader("tb2_N0F225"))).ToString("000000000000")), _
                                "0000000000000")

#End Region

                    ' procTuki and endTuki are set from each row, so every record from
                    ' this call gets its own row's keys1 year. A TUKI of DBNull leaves the New Date(0)
                    ' sentinel, which falls back to the year of endTuki.
                    If procTuki = New Date Then
                        ' endTuki's year is used only when TUKI was DBNull. Otherwise keys1 takes
                        ' the year of TUKI.
                        keys1(DCNT) = endTuki.ToString("yyyy")
                    Else
                        keys1(DCNT) = procTuki.ToString("yyyy")
                    End If

                    ' keys2 depends on the row's HCD, not on fpdHCD. HCD 0 maps to "161", 999 to
                    ' "162" and 888 to "163". Any other HCD, such as 5, maps to "261".
                    keys2(DCNT) = IIf(myReader("tb1_HCD") = 0, _
                                   "161", _
                                    IIf(myReader("tb1_HCD") = 999, _
                                        "162", _
                                        IIf(myReader("tb1_HCD") = 888, _
                                            "163", _
                                            "261")))

                    ' keys3 and keys4 use the same formatting as the header. They therefore equal
                    ' record characters 7–8 and 9–11 when the widths hold.
                    keys3(DCNT) = Integer.Parse(myReader("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(fpdHCD).ToString("000").ToString
                    keys5(DCNT) = "15"

                    'レコードデータ格納
                    ary(DCNT) = strValue

                Loop

                'Loop End

            End If

        Catch ex As Exception

            ' The original exception is kept as InnerException. Records already appended before
            ' the failure stay in the arrays, and DCNT remains advanced.
            Throw New Exception("DNFOS15 " & ex.Message, ex)

        Finally

            ' The Nothing check covers a failure that happens before ExecuteSql2 returns a reader.
            If myReader IsNot Nothing Then
                myReader.Dispose()
            End If

        End Try

        'ここまで来たら戻り値をセット
        DNFOS15 = True

    End Function

#End Region

End Class
End Namespace
