' Reads monthly rows of GETUE0 for one prefecture code and a range of months, optionally narrowed
' to one insurer, and turns each row into a fixed-width text record. The query keeps only rows
' whose insurer exists in 保険者マスタ, has G_FPD equal to 1 in 報告マスタ, and has an HCD outside 901 to
' 914. Each record is appended to ary, and keys1 to keys5 receive sort keys at the same index as
' the counter DCNT grows by one per row. DCNT and the arrays are not declared or reset in this
' method, so successive calls keep adding to what earlier calls stored. Date rules decide, field
' by field, whether an amount is written, zero-filled or left blank.
Option Explicit On
Imports System.Data.Odbc
Imports KLTAN13.CMNCLS

Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' The two months are compared with BETWEEN as quoted string literals, while the prefecture and
    ''' insurer numbers are inserted unquoted as numbers. The function returns True whenever it
    ''' finishes, including when no row matches; any failure is rethrown instead of being reported
    ''' as False.
    ''' </summary>
    Public Function DGEOS03_A(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean     ''人数・件数表(1)(2)
        Dim com As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim rtn As String = ""

        strSQL = "select "
        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.G0E151 as tb1_G0E151"
        strSQL += ",tb1.G0E152 as tb1_G0E152"
        strSQL += ",tb1.G0E031 as tb1_G0E031"
        strSQL += ",tb1.G0E032 as tb1_G0E032"
        strSQL += ",tb1.G0E033 as tb1_G0E033"
        strSQL += ",tb1.G0E034 as tb1_G0E034"
        strSQL += ",tb1.G0E035 as tb1_G0E035"
        strSQL += ",tb1.G0E036 as tb1_G0E036"
        strSQL += ",tb1.G0E037 as tb1_G0E037"
        strSQL += ",tb1.G0E038 as tb1_G0E038"
        strSQL += ",tb1.G0E039 as tb1_G0E039"
        strSQL += ",tb1.G0E040 as tb1_G0E040"
        strSQL += ",tb1.G0E041 as tb1_G0E041"
        strSQL += ",tb1.G0E042 as tb1_G0E042"
        strSQL += ",tb1.G0E043 as tb1_G0E043"
        strSQL += ",tb1.G0E044 as tb1_G0E044"
        strSQL += ",tb1.G0E045 as tb1_G0E045"
        strSQL += " from GETUE0 as tb1 "
        ' An empty insurer number leaves out the HCD condition, so every qualifying insurer of the
        ' prefecture is selected; otherwise the second branch adds an exact HCD match.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Single quotes in the months are doubled so each value stays inside its literal.
            ' Every non-digit character is stripped from the numbers, so for example " 13a"
            ' becomes 13.
            strSQL += " where " _
                        & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" _
                        & "   and   tb1.TCD=" & New String(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString.Where(Function(c) c >= "0"c AndAlso c <= "9"c).ToArray()) _
                        & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                        & " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
                        & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            strSQL += " where " _
                        & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" _
                        & "   and   tb1.TCD=" & New String(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString.Where(Function(c) c >= "0"c AndAlso c <= "9"c).ToArray()) _
                        & "   and   tb1.HCD=" & New String(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString.Where(Function(c) c >= "0"c AndAlso c <= "9"c).ToArray()) _
                        & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                        & " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
                        & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        DGEOS03_A = False
        Try
            com = db.ExecuteSql2(strSQL)

            ' With no rows, DCNT and the arrays stay unchanged and the function still returns
            ' True.
            If com.HasRows Then
                While com.Read
                    ' Both columns are converted to Date. Later they are formatted as yyyyMMdd
                    ' strings, and because that format has a fixed width, the string comparisons
                    ' against values such as "20021001" order the same way as the dates do.
                    Dim 月 As Date = com("tb1_TUKI")
                    Dim 年度 As Date = com("tb1_NENDO")
                    ' The old insurer number is looked up by TCD and HCD, as the division lookup
                    ' below is. A stored "0" means no old number, so the current HCD is used.
                    Dim 旧保険者番号 As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & com("tb1_TCD") & " and " & "HCD=" & com("tb1_HCD"))
                    If 旧保険者番号 = "0" Then
                        旧保険者番号 = ""
                    End If
                    ' The fallback to the row's own HCD only applies when the lookup gives an
                    ' empty string or "0". The chosen number is later zero-padded to three digits,
                    ' so 5 becomes "005".
                    Dim 保険者番号 As String = IIf(Not 旧保険者番号 = "", 旧保険者番号, com("tb1_HCD"))
                    ' DCNT is incremented before the arrays are resized. The record and its keys
                    ' are then stored at the new DCNT index, and ReDim Preserve keeps every entry
                    ' written by earlier rows and calls.
                    DCNT = DCNT + 1

                    ReDim Preserve ary(DCNT)

                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' The record starts with characters 5–6 of the wareki text for NENDO and
                    ' characters 5–8 of the wareki year-month for TUKI. These Substring calls
                    ' assume GetWareki and GetWarekiYM return strings at least that long.
                    rtn = ""
                    'LEFT1
                    '元号
                    rtn += GetWareki(com("tb1_NENDO")).Substring(5, 2)
                    '年月
                    rtn += GetWarekiYM(com("tb1_TUKI")).Substring(5, 4)

                    ' The prefecture code is written as two digits, so 1 becomes "01". It is
                    ' followed by the three-digit insurer number, the fixed text "E ", "03" and
                    ' "1".
                    rtn += Integer.Parse(com("tb1_TCD")).ToString("00").ToString
                    rtn += Integer.Parse(保険者番号).ToString("000").ToString
                    rtn += "E "
                    '''' 上段/下段(1:上段/2:下段)   3
                    rtn += "03"

                    rtn += "1"

                    'RIGHT1
                    '作成年月日
                    rtn += Date.Today.ToString("yyMMdd").ToString
                    ' The data month is written a second time after the six-digit creation date.
                    ' That date comes from the system clock, so the same row produces a different
                    ' record on a different day.
                    rtn += GetWarekiYM(com("tb1_TUKI")).Substring(5, 4)  'データ対象年月
                    ' The DIV lookup runs only when HCD falls between "001" and "887"; otherwise
                    ' the field is a single space. Because IIf evaluates both branches, Refer is
                    ' called for every row anyway.
                    rtn += IIf(com("tb1_HCD") >= "001" And com("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & com("tb1_TCD") & " and " & "HCD" & "=" & com("tb1_HCD")), " ")

                    '保険・溢水(2)	4
                    rtn += If((年度.ToString("yyyyMMdd") >= "20000101" And 月.ToString("yyyyMMdd").ToString < "20021001"), _
                            IIf(com("tb1_G0E151") >= 0, _
                                "0" & Math.Abs(Decimal.Parse(com("tb1_G0E151"))).ToString("000000000000").ToString _
                                  , "-" & Math.Abs(Decimal.Parse(com("tb1_G0E151"))).ToString("000000000000").ToString), "             ")
                    '保険・家庭(4)	5
                    rtn += If((年度.ToString("yyyyMMdd") >= "20000101" And 月.ToString("yyyyMMdd").ToString < "20021001"), _
                            IIf(com("tb1_G0E152") >= 0, _
                                "0" & Math.Abs(Decimal.Parse(com("tb1_G0E152"))).ToString("000000000000").ToString _
                                  , "-" & Math.Abs(Decimal.Parse(com("tb1_G0E152"))).ToString("000000000000").ToString), "             ")
                    ' These eight spaces are filler after the two G0E151/G0E152 amounts. Every
                    ' amount field is 13 characters: a sign character ("0" for zero or positive,
                    ' "-" for negative) followed by the absolute value padded to 12 digits, so
                    ' -1234 gives "-000000001234". G0E151/G0E152 carry a value only when 年度 is
                    ' from 2000-01-01 and 月 is before 2002-10-01, and are 13 spaces otherwise. The
                    ' fields below become 13 zeros instead: G0E031 from 年度 2000, G0E032–G0E039
                    ' from 月 2002-10, and G0E040–G0E045 from 年度 2008.
                    rtn += "        "
                    '保険・一般(1)	8
                    rtn += If((年度.ToString("yyyyMMdd") >= "20000101"), "0000000000000", _
                               IIf(com("tb1_G0E031") >= 0, "0" & Math.Abs(Decimal.Parse(com("tb1_G0E031"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(com("tb1_G0E031"))).ToString("000000000000").ToString))
                    '保険・退職(3)	 9
                    rtn += If((月.ToString("yyyyMMdd").ToString >= "20021001"), "0000000000000", _
                               IIf(com("tb1_G0E032") >= 0, _
                                   "0" & Math.Abs(Decimal.Parse(com("tb1_G0E032"))).ToString("000000000000").ToString _
                                     , "-" & Math.Abs(Decimal.Parse(com("tb1_G0E032"))).ToString("000000000000").ToString))
                    '（再掲）保険・一般(一般外来)	 10
                    rtn += If((月.ToString("yyyyMMdd").ToString >= "20021001"), "0000000000000", _
                               IIf(com("tb1_G0E033") >= 0, _
                                   "0" & Math.Abs(Decimal.Parse(com("tb1_G0E033"))).ToString("000000000000").ToString _
                                     , "-" & Math.Abs(Decimal.Parse(com("tb1_G0E033"))).ToString("000000000000").ToString))
                    '（再掲）保険・退職(退職外来)	11
                    rtn += If((月.ToString("yyyyMMdd").ToString >= "20021001"), "0000000000000", _
                               IIf(com("tb1_G0E034") >= 0, _
                                   "0" & Math.Abs(Decimal.Parse(com("tb1_G0E034"))).ToString("000000000000").ToString _
                                     , "-" & Math.Abs(Decimal.Parse(com("tb1_G0E034"))).ToString("000000000000").ToString))
                    '保険・保険外併用療養費(8の1)	12
                    rtn += If((月.ToString("yyyyMMdd").ToString >= "20021001"), "0000000000000", _
                               IIf(com("tb1_G0E035") >= 0, _
                                   "0" & Math.Abs(Decimal.Parse(com("tb1_G0E035"))).ToString("000000000000").ToString _
                                     , "-" & Math.Abs(Decimal.Parse(com("tb1_G0E035"))).ToString("000000000000").ToString))
                    '再掲保険・保険外併用療養費(再掲)(8の2)	13
                    rtn += If((月.ToString("yyyyMMdd").ToString >= "20021001"), "0000000000000", _
                               IIf(com("tb1_G0E036") >= 0, _
                                   "0" & Math.Abs(Decimal.Parse(com("tb1_G0E036"))).ToString("000000000000").ToString _
                                     , "-" & Math.Abs(Decimal.Parse(com("tb1_G0E036"))).ToString("000000000000").ToString))
                    '（再掲）保険・（再掲）保険外併用療養費 「不妊治療に係る○○の疾病」(外来)	14
                    rtn += If((月.ToString("yyyyMMdd").ToString >= "20021001"), "0000000000000", _
                               IIf(com("tb1_G0E037") >= 0, _
                                   "0" & Math.Abs(Decimal.Parse(com("tb1_G0E037"))).ToString("000000000000").ToString _
                                     , "-" & Math.Abs(Decimal.Parse(com("tb1_G0E037"))).ToString("000000000000").ToString))
                    '（再掲）保険・（再掲）保険外併用療養費 「150歳以上の高齢者に係る検査等の療養」(外来)	15
                    rtn += If((月.ToString("yyyyMMdd").ToString >= "20021001"), "0000000000000", _
                               IIf(com("tb1_G0E038") >= 0, _
                                   "0" & Math.Abs(Decimal.Parse(com("tb1_G0E038"))).ToString("000000000000").ToString _
                                     , "-" & Math.Abs(Decimal.Parse(com("tb1_G0E038"))).ToString("000000000000").ToString))
                    '（再掲）保険・（再掲）保険外併用療養費 「所謂患者申出療養」(外来)	16
                    rtn += If((月.ToString("yyyyMMdd").ToString >= "20021001"), "0000000000000", _
                               IIf(com("tb1_G0E039") >= 0, _
                                   "0" & Math.Abs(Decimal.Parse(com("tb1_G0E039"))).ToString("000000000000").ToString _
                                     , "-" & Math.Abs(Decimal.Parse(com("tb1_G0E039"))).ToString("000000000000").ToString))
                    '保険・療養の給付(15)	17
                    rtn += If((年度.ToString("yyyyMMdd") >= "20080101"), "0000000000000", _
                               IIf(com("tb1_G0E040") >= 0, _
                                   "0" & Math.Abs(Decimal.Parse(com("tb1_G0E040"))).ToString("000000000000").ToString _
                                     , "-" & Math.Abs(Decimal.Parse(com("tb1_G0E040"))).ToString("000000000000").ToString))
                    '（再掲）保険・（再掲）療養の給付 「不妊治療に係る○○の疾病」(外来)	18
                    rtn += If((年度.ToString("yyyyMMdd") >= "20080101"), "0000000000000", _
                               IIf(com("tb1_G0E041") >= 0, _
                                   "0" & Math.Abs(Decimal.Parse(com("tb1_G0E041"))).ToString("000000000000").ToString _
                                     , "-" & Math.Abs(Decimal.Parse(com("tb1_G0E041"))).ToString("000000000000").ToString))
                    '（再掲）保険・（再掲）療養の給付（150歳以上の高齢者に係る検査等の療養)（外来)	19
                    rtn += If((年度.ToString("yyyyMMdd") >= "20080101"), "0000000000000", _
                               IIf(com("tb1_G0E042") >= 0, _
                                   "0" & Math.Abs(Decimal.Parse(com("tb1_G0E042"))).ToString("000000000000").ToString _
                                     , "-" & Math.Abs(Decimal.Parse(com("tb1_G0E042"))).ToString("000000000000").ToString))
                    '（再掲）保険・（再掲）療養の給付 「所謂患者申出療養」(外来)	20
                    rtn += If((年度.ToString("yyyyMMdd") >= "20080101"), "0000000000000", _
                               IIf(com("tb1_G0E043") >= 0, _
                                   "0" & Math.Abs(Decimal.Parse(com("tb1_G0E043"))).ToString("000000000000").ToString _
                                     , "-" & Math.Abs(Decimal.Parse(com("tb1_G0E043"))).ToString("000000000000").ToString))
                    '（再掲）保険・（再掲）療養の給付 「（入院時食事区分」(外来)	21
                    rtn += If((年度.ToString("yyyyMMdd") >= "20080101"), "0000000000000", _
                               IIf(com("tb1_G0E044") >= 0, _
                                   "0" & Math.Abs(Decimal.Parse(com("tb1_G0E044"))).ToString("000000000000").ToString _
                                     , "-" & Math.Abs(Decimal.Parse(com("tb1_G0E044"))).ToString("000000000000").ToString))
                    '（再掲）保険・（再掲）療養の給付 「（入院時生活療養」(外来)	22
                    rtn += If((年度.ToString("yyyyMMdd") >= "20080101"), "0000000000000", _
                               IIf(com("tb1_G0E045") >= 0, _
                                   "0" & Math.Abs(Decimal.Parse(com("tb1_G0E045"))).ToString("000000000000").ToString _
                                     , "-" & Math.Abs(Decimal.Parse(com("tb1_G0E045"))).ToString("000000000000").ToString))
                    '２

                    If IsDBNull(月) Then
                        keys1(DCNT) = (年度.ToString("yyyy"))
                    Else
                        ' keys1 receives the four-digit year of the month, so April 2020 gives
                        ' "2020".
                        keys1(DCNT) = (月.ToString("yyyy"))
                    End If
                    ' The leading digit is "1" when the month is April or May and its year differs
                    ' from the NENDO year, and "2" otherwise. The suffix maps HCD 0 to E1, 999 to
                    ' E2, 888 to E3 and any other value to E4. For example, NENDO in 2019, TUKI
                    ' April 2020 and HCD 888 give "1E3".
                    keys2(DCNT) = IIf(((月.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or 月.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And (年度.ToString("yyyyMMdd").ToString.Substring(0, 4) <> 月.ToString("yyyyMMdd").ToString.Substring(0, 4))), _
                                      IIf(com("tb1_HCD") = 0, "1E1", _
                                      IIf(com("tb1_HCD") = 999, "1E2", _
                                      IIf(com("tb1_HCD") = 888, "1E3", "1E4"))), _
                                      IIf(com("tb1_HCD") = 0, "2E1", _
                                      IIf(com("tb1_HCD") = 999, "2E2", _
                                      IIf(com("tb1_HCD") = 888, "2E3", "2E4"))))
                    ' keys3 and keys4 repeat the padded prefecture and insurer numbers written
                    ' into the record, and keys5 repeats the "03" segment. The keys therefore
                    ' match the record text stored at the same index.
                    keys3(DCNT) = Integer.Parse(com("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(保険者番号).ToString("000").ToString
                    keys5(DCNT) = "03"

                    ' ary is written after all keys, so if a row fails partway, DCNT and the keys
                    ' already cover that index while its ary slot stays empty.
                    ary(DCNT) = rtn

                End While
            End If

        Catch ex As Exception
            ' The method name is added to the message and the original exception is kept as the
            ' inner exception, so callers see which report step failed.
            Throw New Exception("DGEOS03_A " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure. The Nothing check covers the
            ' case where ExecuteSql2 throws before a reader is assigned.
            If com IsNot Nothing Then com.Dispose()
        End Try

        ' This line is reached only when no exception occurred, because every failure leaves
        ' through the rethrow above.
        DGEOS03_A = True

        Return DGEOS03_A

    End Function

End Class
End Namespace
