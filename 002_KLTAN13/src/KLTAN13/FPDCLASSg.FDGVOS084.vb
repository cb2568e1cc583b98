' Builds fixed-width records from 別表V rows for a range of months, optionally narrowed to one
' prefecture code (TCD) and one insurer code (HCD), and appends them to class-level arrays.
' FDGVOS084 assembles the query, reads each row through db.ExecuteSql2, and grows ary together
' with keys0 through keys5 at the shared counter DCNT. The arrays therefore stay parallel, with
' one record and its sort keys per index. Each record is a run of header codes followed by
' 13-character signed amount fields, and 区分 and the month decide which of those fields carry data.
Imports Microsoft.AspNet.Identity
Imports Microsoft.AspNet.Identity.Owin
Imports System.Data.Odbc
Imports System.Web
Imports System.Web.Configuration
Imports System.Web.HttpServerUtility
Imports System.Web.UI.Page
Imports Microsoft.Reporting.WebForms

Namespace KLTAN13
Partial Public Class FPDCLASSg

#Region " START"
    ''' <summary>
    ''' Empty g開始年月 and g終了年月 become empty strings in the BETWEEN clause, an empty gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
    ''' drops the HCD filter, and an empty gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ drops the TCD filter; results accumulate
    ''' onto whatever DCNT and the arrays already hold.
    ''' </summary>
    Public Function FDGVOS084(ByVal g開始年月 As String,
                             ByVal g終了年月 As String,
                             ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                             ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim drA As OdbcDataReader = Nothing
        Dim sqlA As String = ""
        Dim buf As String = ""

        sqlA = "select "
        sqlA += " tb1.NENDO as tb1_NENDO"
        sqlA += ",tb1.TUKI as tb1_TUKI"
        sqlA += ",tb1.TCD as tb1_TCD"
        sqlA += ",tb1.HCD as tb1_HCD"
        sqlA += ",tb1.区分 as tb1_区分"
        sqlA += ",tb1.V_304 as tb1_V_304"
        sqlA += ",tb1.V_121 as tb1_V_121"
        sqlA += ",tb1.V_123 as tb1_V_123"
        sqlA += ",tb1.V_127 as tb1_V_127"
        sqlA += ",tb1.V_111A as tb1_V_111A"
        sqlA += ",tb1.V_112A as tb1_V_112A"
        sqlA += ",tb1.V_113A as tb1_V_113A"
        sqlA += ",tb1.V_114A as tb1_V_114A"
        sqlA += ",tb1.V_115A as tb1_V_115A"
        sqlA += ",tb1.V_116A as tb1_V_116A"
        sqlA += ",tb1.V_117A as tb1_V_117A"
        sqlA += ",tb1.V_118A as tb1_V_118A"
        sqlA += " from 別表V as tb1 "
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Single quotes in the month bounds are doubled so they stay inside the SQL literals;
            ' rows must have a matching HCD in 保険者マスタ, and HCD 901 through 914 are always
            ' excluded.
            sqlA = sqlA & " where  tb1.TUKI between '" & If(g開始年月, "").Replace("'", "''") & "' and '" & If(g終了年月, "").Replace("'", "''") & "' and " & "  " & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD)  and " & " " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Parsing to an integer means only digits reach the SQL, and a value such as "007" is
            ' sent as 7 without quotes; non-numeric input throws here, before the Try block, so
            ' that exception is not wrapped with the function name.
            Dim hcdValue As String = Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture)
            sqlA = sqlA & " where  tb1.TUKI between '" & If(g開始年月, "").Replace("'", "''") & "' and '" & If(g終了年月, "").Replace("'", "''") & "' and " & "  " & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD)  " & "  and " & "  tb1.HCD=" & hcdValue & " and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            ' Val reads leading digits, so "13" filters on TCD=13 and text with no leading digits
            ' filters on TCD=0.
            sqlA += " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If
        ' The False value is replaced by True only after reading finishes; a failure leaves the
        ' function by an exception instead.
        FDGVOS084 = False
        Try

            drA = db.ExecuteSql2(sqlA)

            If drA.HasRows Then


                While drA.Read = True
                    ' Both dates are converted up front, so a row whose TUKI or NENDO cannot
                    ' become a Date ends the whole run through the Catch block.
                    Dim tb1_tuki As Date = CType(drA("tb1_TUKI"), Date)
                    Dim tb1_nendo As Date = CType(drA("tb1_NENDO"), Date)
                    ' DCNT is incremented before every array is resized to it, so the new row
                    ' lands at index DCNT in ary and in each key array; keys0 is resized but never
                    ' assigned here.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    buf = ""

                    ' The record opens with two characters of the era-formatted NENDO, four of the
                    ' era-formatted TUKI, TCD padded to 2 digits and HCD padded to 3.
                    buf += GetWarekiYM(drA("tb1_NENDO")).Substring(5, 2)
                    buf += GetWarekiYM(drA("tb1_TUKI")).Substring(5, 4)
                    buf += Integer.Parse(drA("tb1_TCD")).ToString("00")
                    buf += Integer.Parse(drA("tb1_HCD")).ToString("000")
                    ' 区分 values 2 to 5 give "V2" to "V5"; any other value, including 0, gives "V"
                    ' followed by a space so the field keeps its width of two.
                    buf += If(drA("tb1_区分") = 2, "V2",
                              If(drA("tb1_区分") = 3, "V3",
                                 If(drA("tb1_区分") = 4, "V4",
                                    If(drA("tb1_区分") = 5, "V5", "V "))))
                    buf += "08"
                    buf += "1"
                    ' Today's date as yyMMdd is written, so the same rows exported on different
                    ' days produce different records.
                    buf += DateTime.Today.ToString("yyMMdd")

                    ' The yyyyMMdd strings are fixed-width digits, so comparing them as text
                    ' matches date order; TUKI before June 2002 uses an offset of -2 with unit "M"
                    ' in HIdukeWA, later months use -3.
                    buf += If((tb1_tuki.ToString("yyyyMMdd") < "20020601"),
                              GetWarekiYM(HIdukeWA(drA("tb1_TUKI"), -2, "M")).Substring(5, 4),
                              GetWarekiYM(HIdukeWA(drA("tb1_TUKI"), -3, "M")).Substring(5, 4))

                    ' Only HCD from 001 to 887 looks up DIV in 保険者マスタ by TCD and HCD; other codes
                    ' write a single space.
                    buf += If((drA("tb1_HCD") >= "001") And (drA("tb1_HCD") <= "887"),
                              Refer("保険者マスタ", "DIV", "TCD=" & drA("tb1_TCD") & " and " & "HCD" & "=" & drA("tb1_HCD")),
                              " ")

                    ' Three blank runs of 13, 13 and 8 spaces fill 34 reserved characters.
                    buf += "             "
                    buf += "             "
                    buf += "        "

                    ' Each amount field is 13 characters: a sign character ("0" or "-") and the
                    ' absolute value in 12 digits, so -1234 becomes "-000000001234" and 567
                    ' becomes "0000000000567"; any nonzero 区分 writes all zeros.
                    buf += If(drA("tb1_区分") <> 0, "0000000000000",
                                         If(drA("tb1_V_304") >= 0, ("0" & Math.Abs(Decimal.Parse(drA("tb1_V_304"))).ToString("000000000000")),
                                                                   ("-" & Math.Abs(Decimal.Parse(drA("tb1_V_304"))).ToString("000000000000"))))

                    buf += If(drA("tb1_区分") <> 0, "0000000000000",
                                         If(drA("tb1_V_121") >= 0, ("0" & Math.Abs(Decimal.Parse(drA("tb1_V_121"))).ToString("000000000000")),
                                                                   ("-" & Math.Abs(Decimal.Parse(drA("tb1_V_121"))).ToString("000000000000"))))

                    buf += If(drA("tb1_区分") <> 0, "0000000000000",
                                         If(drA("tb1_V_123") >= 0, ("0" & Math.Abs(Decimal.Parse(drA("tb1_V_123"))).ToString("000000000000")),
                                                                   ("-" & Math.Abs(Decimal.Parse(drA("tb1_V_123"))).ToString("000000000000"))))

                    ' This position is always written as zeros.
                    buf += "0000000000000"

                    buf += If(drA("tb1_区分") <> 0, "0000000000000",
                                         If(drA("tb1_V_127") >= 0, ("0" & Math.Abs(Decimal.Parse(drA("tb1_V_127"))).ToString("000000000000")),
                                                                   ("-" & Math.Abs(Decimal.Parse(drA("tb1_V_127"))).ToString("000000000000"))))

                    ' V_111A through V_117A carry data only when TUKI is before June 2012 and 区分
                    ' is 0, 2 or 5; otherwise each writes thirteen zeros.
                    buf += If(DateTime.Parse(drA("tb1_TUKI")).ToString("yyyyMMdd") < "20120601",
                                         If(Not (drA("tb1_区分") = 0 Or drA("tb1_区分") = 2 Or drA("tb1_区分") = 5), "0000000000000",
                                                                 If(drA("tb1_V_111A") >= 0, ("0" & Math.Abs(Decimal.Parse(drA("tb1_V_111A"))).ToString("000000000000")),
                                                                                           ("-" & Math.Abs(Decimal.Parse(drA("tb1_V_111A"))).ToString("000000000000")))),
                                         "0000000000000")

                    buf += If(DateTime.Parse(drA("tb1_TUKI")).ToString("yyyyMMdd") < "20120601",
                                         If(Not (drA("tb1_区分") = 0 Or drA("tb1_区分") = 2 Or drA("tb1_区分") = 5), "0000000000000",
                                                                 If(drA("tb1_V_112A") >= 0, ("0" & Math.Abs(Decimal.Parse(drA("tb1_V_112A"))).ToString("000000000000")),
                                                                                           ("-" & Math.Abs(Decimal.Parse(drA("tb1_V_112A"))).ToString("000000000000")))),
                                         "0000000000000")

                    buf += If(DateTime.Parse(drA("tb1_TUKI")).ToString("yyyyMMdd") < "20120601",
                                         If(Not (drA("tb1_区分") = 0 Or drA("tb1_区分") = 2 Or drA("tb1_区分") = 5), "0000000000000",
                                                                 If(drA("tb1_V_113A") >= 0, ("0" & Math.Abs(Decimal.Parse(drA("tb1_V_113A"))).ToString("000000000000")),
                                                                                           ("-" & Math.Abs(Decimal.Parse(drA("tb1_V_113A"))).ToString("000000000000")))),
                                         "0000000000000")

                    buf += If(DateTime.Parse(drA("tb1_TUKI")).ToString("yyyyMMdd") < "20120601",
                                         If(Not (drA("tb1_区分") = 0 Or drA("tb1_区分") = 2 Or drA("tb1_区分") = 5), "0000000000000",
                                                                 If(drA("tb1_V_114A") >= 0, ("0" & Math.Abs(Decimal.Parse(drA("tb1_V_114A"))).ToString("000000000000")),
                                                                                           ("-" & Math.Abs(Decimal.Parse(drA("tb1_V_114A"))).ToString("000000000000")))),
                                         "0000000000000")

                    buf += If(DateTime.Parse(drA("tb1_TUKI")).ToString("yyyyMMdd") < "20120601",
                                         If(Not (drA("tb1_区分") = 0 Or drA("tb1_区分") = 2 Or drA("tb1_区分") = 5), "0000000000000",
                                                                 If(drA("tb1_V_115A") >= 0, ("0" & Math.Abs(Decimal.Parse(drA("tb1_V_115A"))).ToString("000000000000")),
                                                                                           ("-" & Math.Abs(Decimal.Parse(drA("tb1_V_115A"))).ToString("000000000000")))),
                                         "0000000000000")

                    buf += If(DateTime.Parse(drA("tb1_TUKI")).ToString("yyyyMMdd") < "20120601",
                                         If(Not (drA("tb1_区分") = 0 Or drA("tb1_区分") = 2 Or drA("tb1_区分") = 5), "0000000000000",
                                                                 If(drA("tb1_V_116A") >= 0, ("0" & Math.Abs(Decimal.Parse(drA("tb1_V_116A"))).ToString("000000000000")),
                                                                                           ("-" & Math.Abs(Decimal.Parse(drA("tb1_V_116A"))).ToString("000000000000")))),
                                         "0000000000000")

                    buf += If(DateTime.Parse(drA("tb1_TUKI")).ToString("yyyyMMdd") < "20120601",
                                         If(Not (drA("tb1_区分") = 0 Or drA("tb1_区分") = 2 Or drA("tb1_区分") = 5), "0000000000000",
                                                                 If(drA("tb1_V_117A") >= 0, ("0" & Math.Abs(Decimal.Parse(drA("tb1_V_117A"))).ToString("000000000000")),
                                                                                           ("-" & Math.Abs(Decimal.Parse(drA("tb1_V_117A"))).ToString("000000000000")))),
                                         "0000000000000")

                    ' V_118A follows the same rule as V_304: data only when 区分 is 0.
                    buf += If(drA("tb1_区分") <> 0, "0000000000000",
                                         If(drA("tb1_V_118A") >= 0, ("0" & Math.Abs(Decimal.Parse(drA("tb1_V_118A"))).ToString("000000000000")),
                                                                   ("-" & Math.Abs(Decimal.Parse(drA("tb1_V_118A"))).ToString("000000000000"))))

                    ' Two closing fields are always zero.
                    buf += "0000000000000"
                    buf += "0000000000000"

                    ' keys1 stores a four-digit calendar year.
                    If IsDBNull(tb1_tuki) Then
                        keys1(DCNT) = tb1_nendo.ToString("yyyy")
                    Else
                        keys1(DCNT) = tb1_tuki.ToString("yyyy")
                    End If

                    ' When TUKI falls in April or May and its calendar year differs from NENDO's
                    ' year, keys2 is prefixed "3", otherwise "5"; for example TUKI 2020-04 with
                    ' NENDO in 2019 and 区分 2 gives "3V2". The suffix is "V" plus 区分 for 2 to 5, or
                    ' "V0" otherwise.
                    If ((tb1_tuki.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04") Or (tb1_tuki.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05")) And (tb1_nendo.ToString("yyyyMMdd").ToString.Substring(0, 4) <> tb1_tuki.ToString("yyyyMMdd").ToString.Substring(0, 4)) Then
                        keys2(DCNT) = CStr(IIf(drA("tb1_区分") = 2, "3V2",
                                               If(drA("tb1_区分") = 3, "3V3",
                                                  If(drA("tb1_区分") = 4, "3V4",
                                                     If(drA("tb1_区分") = 5, "3V5", "3V0")))))
                    Else
                        keys2(DCNT) = CStr(IIf(drA("tb1_区分") = 2, "5V2",
                                      If(drA("tb1_区分") = 3, "5V3",
                                         If(drA("tb1_区分") = 4, "5V4",
                                            If(drA("tb1_区分") = 5, "5V5", "5V0")))))
                    End If
                    ' keys3 and keys4 repeat the padded TCD and HCD from the record so callers can
                    ' group by them without parsing ary.
                    keys3(DCNT) = Integer.Parse(drA("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Integer.Parse(drA("tb1_HCD")).ToString("000")
                    keys5(DCNT) = "08"
                    ' The record is stored last, after all its keys, at the same index.
                    ary(DCNT) = buf
                End While

            End If


        Catch ex As Exception
            ' The message is prefixed with the function name and the original exception is kept as
            ' InnerException.
            Throw New Exception(" FDGVOS084 " & ex.Message, ex)
        Finally

            ' The reader is disposed on success and on failure, since the Finally block runs
            ' either way.
            If drA IsNot Nothing Then drA.Dispose()
        End Try

        FDGVOS084 = True
    End Function
#End Region


End Class
End Namespace
