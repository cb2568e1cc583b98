' Builds fixed-width text records from the year-level rows of NENF04 joined with NENF02, and
' appends each record to the class's ary array along with sort or grouping keys in keys1 to keys5.
' DNFOS32 first assembles a filtered SQL query, then reads it with db.ExecuteSql2. For each row it
' looks up the reporting insurer number and the DIV value in 保険者マスタ through Refer. It then
' concatenates header fields, blank padding and fifteen signed 13-character amounts. DCNT is the
' shared row counter that keeps ary and the keys arrays aligned, so records from earlier calls are
' kept and new ones are added after them.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Both year arguments are compared as strings in a BETWEEN, so they must share one format. The
    ''' two number arguments go through Val, so a non-numeric value becomes 0 rather than an error.
    ''' An empty gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ selects every insurer in the prefecture.
    ''' </summary>
    Public Function DNFOS32(
                                ByVal g開始年度 As String,
                                ByVal g終了年度 As String,
                                ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                                ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String
                            ) As Boolean

        Dim RS1 As System.Data.Odbc.OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim IDX As String = ""

        SQL = "select "
        SQL += " tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.N0F466 as tb1_N0F466"
        SQL += ",tb1.N0F467 as tb1_N0F467"
        SQL += ",tb2.N0F468 as tb2_N0F468"
        SQL += ",tb2.N0F469 as tb2_N0F469"
        SQL += ",tb2.N0F470 as tb2_N0F470"
        SQL += ",tb2.N0F471 as tb2_N0F471"
        SQL += ",tb2.N0F472 as tb2_N0F472"
        SQL += ",tb2.N0F473 as tb2_N0F473"
        SQL += ",tb2.N0F474 as tb2_N0F474"
        SQL += ",tb2.N0F475 as tb2_N0F475"
        SQL += ",tb2.N0F476 as tb2_N0F476"
        SQL += ",tb2.N0F477 as tb2_N0F477"
        SQL += ",tb2.N0F478 as tb2_N0F478"
        SQL += ",tb2.N0F479 as tb2_N0F479"
        SQL += ",tb2.N0F480 as tb2_N0F480"
        SQL += ",tb1.TUKI As tb1_TUKI"
        SQL += " from NENF04 as tb1 "
        ' The join needs the same TCD, HCD and NENDO in both tables, so a year that is missing
        ' from NENF02 yields no record at all.
        SQL += " inner join NENF02 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.NENDO =  tb2.NENDO"

        ' The two branches match except for the extra HCD equality, so any filter change must be
        ' made in both.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL += " where "
            ' Doubling single quotes keeps each year value inside its quoted SQL literal.
            SQL += " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' "
            SQL += "  and "
            ' Val drops leading zeros and stops at the first non-digit, so "013" gives TCD=13 and
            ' "13a" also gives 13.
            SQL += "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " "
            SQL += "and "
            ' A row is kept only if a matching 保険者マスタ entry exists and 報告マスタ.N_FPD is 1. Because
            ' the second test is a scalar subquery, more than one 報告マスタ row for the pair would
            ' make the query fail.
            SQL += "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " & " tb1.HCD and TCD=tb1.TCD) "
            SQL += " and "
            SQL += "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " & " and   HCD=tb1.HCD)=1"
            SQL += " and "
            ' HCD values 901 through 914 are excluded one by one.
            SQL += " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907'"
            SQL += " and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            SQL += " where "
            SQL += " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' "
            SQL += "  and "
            SQL += "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " "
            SQL += "  and "
            SQL += "  tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & " "
            SQL += "and "
            SQL += "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " & " tb1.HCD and TCD=tb1.TCD) "
            SQL += " and "
            SQL += "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " & " and   HCD=tb1.HCD)=1"
            SQL += " and "
            SQL += " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907'"
            SQL += " and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' An exception is rethrown from the Catch block, so the caller gets either True or an
        ' exception, never a False return.
        DNFOS32 = False
        Try
            RS1 = db.ExecuteSql2(SQL, -1)
            If (RS1.HasRows) Then
                While RS1.Read
                    ' New Date() is Date.MinValue. It stays that way when TUKI is NULL, and the
                    ' test at the keys1 step relies on this.
                    Dim s月開始日 As Date = New Date()
                    If (IsDBNull(RS1("tb1_TUKI")) = False) Then
                        s月開始日 = RS1("tb1_TUKI")
                    End If
                    ' NENDO must convert to a Date here, or the conversion throws and the whole
                    ' call fails.
                    Dim s年度開始日 As Date = RS1("tb1_NENDO")
                    Dim s報告先保険者番号保存 As String
                    ' An OLDHCD value of "0" is treated the same as no value. When OLDHCD is
                    ' blank, the row's own HCD is used as the reporting number.
                    s報告先保険者番号保存 = Refer("保険者マスタ", "OLDHCD", "TCD=" & RS1("tb1_TCD") & " and " & "HCD=" & RS1("tb1_HCD"))
                    If (s報告先保険者番号保存 = "0") Then
                        s報告先保険者番号保存 = ""
                    End If

                    Dim s報告先保険者番号 As String
                    ' IIf evaluates both branches, so tb1_HCD is read even when OLDHCD wins.
                    s報告先保険者番号 = IIf(s報告先保険者番号保存 <> "", s報告先保険者番号保存, RS1("tb1_HCD"))

                    ' DCNT is incremented before the arrays are resized, so this call fills
                    ' indexes from the old DCNT+1 upward and never touches index 0. All seven
                    ' arrays are grown together to stay the same length.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)

                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    Dim idx_番号 As Integer
                    Dim idx_月 As Date
                    Dim idx_総数 As Double

                    'レコード内容
                    IDX = ""
                    ' Takes the two characters at offsets 5 and 6 of GetWareki's result, which
                    ' must be at least seven characters long.
                    IDX += GetWareki(RS1("tb1_NENDO")).Substring(5, 2)
                    IDX += "0000"
                    ' TCD is padded to two digits, for example 3 becomes "03". Integer.Parse
                    ' throws if the value is not an integer string.
                    idx_番号 = Integer.Parse(CStr(RS1("tb1_TCD")))
                    IDX += idx_番号.ToString("00").ToString
                    ' The reporting insurer number is padded to three digits, for example 45
                    ' becomes "045". A longer number is not truncated and shifts every later
                    ' field.
                    idx_番号 = Integer.Parse(s報告先保険者番号)
                    IDX += idx_番号.ToString("000").ToString
                    IDX += "F "
                    IDX += "32"
                    IDX += "2"
                    ' Uses the run date, not a date from the data, so output changes from day to
                    ' day.
                    idx_月 = DateTime.Today
                    IDX += idx_月.ToString("yyMMdd").ToString
                    IDX += "0000"
                    ' The DIV value is formatted with "0", which rounds any fraction, for example
                    ' 2.6 becomes "3". HCD 0, 888 and 999 always write "0" instead.
                    idx_総数 = Refer("保険者マスタ", "DIV", "TCD=" & RS1("tb1_TCD") & " And " & "HCD" & "=" & RS1("tb1_HCD")) + 0
                    IDX &= IIf(RS1("tb1_HCD") = 0 _
                                Or RS1("tb1_HCD") = 888 _
                                Or RS1("tb1_HCD") = 999, _
                                "0", _
                                idx_総数.ToString("0").ToString _
                              )
                    ' Thirty-four spaces of fixed padding sit between the header and the amount
                    ' fields.
                    IDX += "             "
                    IDX += "             "
                    IDX += "        "

                    ' Each amount takes 13 characters: a sign character ("0" or "-") followed by
                    ' the absolute value padded to 12 digits. For example, -1234 becomes
                    ' "-000000001234" and 500 becomes "0000000000500". A value over 12 digits
                    ' widens the field instead of being cut. The same pattern repeats for all
                    ' fifteen columns N0F466 to N0F480, in this order.
                    IDX &= IIf((RS1("tb1_N0F466") + 0) >= 0 _
                                      , "0" & Math.Abs(Decimal.Parse(CStr(RS1("tb1_N0F466") + 0))).ToString("000000000000") _
                                      , "-" & Math.Abs(Decimal.Parse(CStr(RS1("tb1_N0F466") + 0))).ToString("000000000000") _
                             )
                    IDX &= IIf((RS1("tb1_N0F467") + 0) >= 0 _
                                     , "0" & Math.Abs(Decimal.Parse(CStr(RS1("tb1_N0F467") + 0))).ToString("000000000000") _
                                     , "-" & Math.Abs(Decimal.Parse(CStr(RS1("tb1_N0F467") + 0))).ToString("000000000000") _
                            )
                    IDX &= IIf((RS1("tb2_N0F468") + 0) >= 0 _
                                     , "0" & Math.Abs(Decimal.Parse(CStr(RS1("tb2_N0F468") + 0))).ToString("000000000000") _
                                     , "-" & Math.Abs(Decimal.Parse(CStr(RS1("tb2_N0F468") + 0))).ToString("000000000000") _
                            )
                    IDX &= IIf((RS1("tb2_N0F469") + 0) >= 0 _
                                     , "0" & Math.Abs(Decimal.Parse(CStr(RS1("tb2_N0F469") + 0))).ToString("000000000000") _
                                     , "-" & Math.Abs(Decimal.Parse(CStr(RS1("tb2_N0F469") + 0))).ToString("000000000000") _
                            )
                    IDX &= IIf((RS1("tb2_N0F470") + 0) >= 0 _
                                     , "0" & Math.Abs(Decimal.Parse(CStr(RS1("tb2_N0F470") + 0))).ToString("000000000000") _
                                     , "-" & Math.Abs(Decimal.Parse(CStr(RS1("tb2_N0F470") + 0))).ToString("000000000000") _
                            )
                    IDX &= IIf((RS1("tb2_N0F471") + 0) >= 0 _
                                     , "0" & Math.Abs(Decimal.Parse(CStr(RS1("tb2_N0F471") + 0))).ToString("000000000000") _
                                     , "-" & Math.Abs(Decimal.Parse(CStr(RS1("tb2_N0F471") + 0))).ToString("000000000000") _
                            )
                    IDX &= IIf((RS1("tb2_N0F472") + 0) >= 0 _
                                     , "0" & Math.Abs(Decimal.Parse(CStr(RS1("tb2_N0F472") + 0))).ToString("000000000000") _
                                     , "-" & Math.Abs(Decimal.Parse(CStr(RS1("tb2_N0F472") + 0))).ToString("000000000000") _
                            )
                    IDX &= IIf((RS1("tb2_N0F473") + 0) >= 0 _
                                     , "0" & Math.Abs(Decimal.Parse(CStr(RS1("tb2_N0F473") + 0))).ToString("000000000000") _
                                     , "-" & Math.Abs(Decimal.Parse(CStr(RS1("tb2_N0F473") + 0))).ToString("000000000000") _
                            )
                    IDX &= IIf((RS1("tb2_N0F474") + 0) >= 0 _
                                     , "0" & Math.Abs(Decimal.Parse(CStr(RS1("tb2_N0F474") + 0))).ToString("000000000000") _
                                     , "-" & Math.Abs(Decimal.Parse(CStr(RS1("tb2_N0F474") + 0))).ToString("000000000000") _
                            )
                    IDX &= IIf((RS1("tb2_N0F475") + 0) >= 0 _
                                     , "0" & Math.Abs(Decimal.Parse(CStr(RS1("tb2_N0F475") + 0))).ToString("000000000000") _
                                     , "-" & Math.Abs(Decimal.Parse(CStr(RS1("tb2_N0F475") + 0))).ToString("000000000000") _
                            )
                    IDX &= IIf((RS1("tb2_N0F476") + 0) >= 0 _
                                     , "0" & Math.Abs(Decimal.Parse(CStr(RS1("tb2_N0F476") + 0))).ToString("000000000000") _
                                     , "-" & Math.Abs(Decimal.Parse(CStr(RS1("tb2_N0F476") + 0))).ToString("000000000000") _
                            )
                    IDX &= IIf((RS1("tb2_N0F477") + 0) >= 0 _
                                     , "0" & Math.Abs(Decimal.Parse(CStr(RS1("tb2_N0F477") + 0))).ToString("000000000000") _
                                     , "-" & Math.Abs(Decimal.Parse(CStr(RS1("tb2_N0F477") + 0))).ToString("000000000000") _
                            )
                    IDX &= IIf((RS1("tb2_N0F478") + 0) >= 0 _
                                     , "0" & Math.Abs(Decimal.Parse(CStr(RS1("tb2_N0F478") + 0))).ToString("000000000000") _
                                     , "-" & Math.Abs(Decimal.Parse(CStr(RS1("tb2_N0F478") + 0))).ToString("000000000000") _
                            )
                    IDX &= IIf((RS1("tb2_N0F479") + 0) >= 0 _
                                     , "0" & Math.Abs(Decimal.Parse(CStr(RS1("tb2_N0F479") + 0))).ToString("000000000000") _
                                     , "-" & Math.Abs(Decimal.Parse(CStr(RS1("tb2_N0F479") + 0))).ToString("000000000000") _
                            )
                    IDX &= IIf((RS1("tb2_N0F480") + 0) >= 0 _
                                     , "0" & Math.Abs(Decimal.Parse(CStr(RS1("tb2_N0F480") + 0))).ToString("000000000000") _
                                     , "-" & Math.Abs(Decimal.Parse(CStr(RS1("tb2_N0F480") + 0))).ToString("000000000000") _
                            )
                    ' When TUKI was NULL, s月開始日 is still MinValue, which equals Nothing for a
                    ' Date, so the year comes from NENDO instead.
                    If (s月開始日 = Nothing) Then
                        keys1(DCNT) = s年度開始日.ToString("yyyy")
                    Else
                        keys1(DCNT) = s月開始日.ToString("yyyy")
                    End If
                    ' Maps HCD 0, 999 and 888 to their own codes, and every other HCD to "261".
                    keys2(DCNT) = IIf(RS1("tb1_HCD") = 0, "161",
                                IIf(RS1("tb1_HCD") = 999, "162",
                                IIf(RS1("tb1_HCD") = 888, "163", "261")))
                    ' keys3 and keys4 repeat the padded TCD and reporting number used in the
                    ' record, so the keys and the record content agree.
                    idx_番号 = Integer.Parse(CStr(RS1("tb1_TCD")))
                    keys3(DCNT) = idx_番号.ToString("00").ToString
                    idx_番号 = Integer.Parse(s報告先保険者番号)
                    keys4(DCNT) = idx_番号.ToString("000").ToString
                    ' Matches the "32" literal written into the record header.
                    keys5(DCNT) = "32"
                    ary(DCNT) = IDX
                End While

            End If

        Catch ex As Exception
            ' The message is prefixed with the method name and the original exception is kept as
            ' InnerException. Rows already appended to ary and the keys arrays before the failure
            ' stay there.
            Throw New Exception("DNFOS32 " + ex.Message, ex)

        Finally
            ' The reader is disposed on both the success path and the failure path.
            If RS1 IsNot Nothing Then
                RS1.Dispose()
            End If
        End Try
        DNFOS32 = True
    End Function

End Class
End Namespace
