' Reads yearly amount rows from NENC0 for a year range and a prefecture number, optionally
' narrowed to one insurer, and turns each row into one fixed-width text record. Rows count only if
' the insurer exists in 保険者マスタ and is flagged in 報告マスタ, and insurer codes 901 to 914 are left out.
' Each record is appended to the class-level array ary, and its sort keys go into keys1 to keys5
' at the same index DCNT, so one call adds to whatever earlier calls stored.
Imports Microsoft.AspNet.Identity
Imports Microsoft.AspNet.Identity.Owin
Imports Microsoft.Owin.Security
Imports System.Data.Odbc
Imports System.Web.HttpContext

Namespace KLTAN13
Partial Public Class FPDCLASSnH30
    '個人レベルで使う想定のメンバー変数。

    '年管理Ｃファイルに作成する。
    Public Function DNCOS03(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' The function never returns False: the Catch block rethrows, so any return is True and
        ' every failure reaches the caller as an exception.
        Dim returnCode As Boolean
        '処理結果   True:正常終了 False:異常終了
        '****************************************************************************
        'ＤＮＣＯＳ０３（年管理Ｃファイル）
        '****************************************************************************
        Dim MyReader As System.Data.Odbc.OdbcDataReader = Nothing

        Dim sqlstr As String = ""
        Dim ans As String = ""

        ' The tb1_ aliases are the names the reader loop looks up, so renaming an alias here means
        ' changing every MyReader lookup below.
        sqlstr = "select "
        sqlstr += " tb1.NENDO as tb1_NENDO"
        sqlstr += ",tb1.TCD as tb1_TCD"
        sqlstr += ",tb1.HCD as tb1_HCD"

        sqlstr += ",tb1.N0C031 as tb1_N0C031"
        sqlstr += ",tb1.N0C032 as tb1_N0C032"
        sqlstr += ",tb1.N0C033 as tb1_N0C033"
        sqlstr += ",tb1.N0C034 as tb1_N0C034"
        sqlstr += ",tb1.N0C035 as tb1_N0C035"

        sqlstr += ",tb1.N0C036 as tb1_N0C036"
        sqlstr += ",tb1.N0C037 as tb1_N0C037"
        sqlstr += ",tb1.N0C038 as tb1_N0C038"
        sqlstr += ",tb1.N0C039 as tb1_N0C039"
        sqlstr += ",tb1.N0C040 as tb1_N0C040"

        sqlstr += ",tb1.N0C041 as tb1_N0C041"
        sqlstr += ",tb1.N0C042 as tb1_N0C042"
        sqlstr += ",tb1.N0C043 as tb1_N0C043"
        sqlstr += ",tb1.N0C044 as tb1_N0C044"
        sqlstr += ",tb1.N0C045 as tb1_N0C045"


        sqlstr += ",tb1.TUKI As tb1_TUKI"

        sqlstr += " from NENC0 as tb1 "

        ' Both branches quote the year bounds with single quotes doubled. They also require that
        ' the 報告マスタ N_FPD subquery equals 1 and skip HCD 901 to 914. An empty insurer number
        ' selects every insurer of the prefecture.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' The prefecture number is converted while the SQL is being built, before the Try, so
            ' bad input throws a plain FormatException without the DNCOS03 prefix.
            sqlstr += " where " _
                  + " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" _
                  + "   and   tb1.TCD=" + DNCOS03ToSqlInteger(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) + " and" _
                  + "   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                  + "  and   (select N_FPD from 報告マスタ where TCD=tb1.TCD " _
                  + "  and   HCD=tb1.HCD)=1" _
                  + " and " _
                  + " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and" _
                  + " tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and" _
                  + " tb1.HCD<>'909' and tb1.HCD<>'910' and" _
                  + " tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914'" _
                  + ")"
        Else
            ' This branch differs from the one above only in the added tb1.HCD filter, and that
            ' value goes through the same integer conversion.
            sqlstr += " where " _
                  + " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" _
                  + "   and   tb1.TCD=" + DNCOS03ToSqlInteger(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) + "" _
                  + "   and   tb1.HCD=" + DNCOS03ToSqlInteger(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) + " and" _
                  + "   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                  + "  and   (select N_FPD from 報告マスタ where TCD=tb1.TCD " _
                  + "  and   HCD=tb1.HCD)=1" _
                  + " and " _
                  + " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and" _
                  + " tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and" _
                  + " tb1.HCD<>'909' and tb1.HCD<>'910' and" _
                  + " tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914'" _
                  + ") "
        End If

        returnCode = False
        Try
            '上記作成のＳＱＬ文でレコードセットオブジェクトを作成する

            MyReader = db.ExecuteSql2(sqlstr, -1)
            ' With no matching rows nothing is appended and the function still returns True.
            If MyReader.HasRows Then
                Do While MyReader.Read
                    ' A new Date equals Nothing, and the value stays that way when TUKI is null.
                    ' That later sends keys1 to the NENDO year.
                    Dim tuki As Date = New Date

                    If IsDBNull(MyReader("tb1_TUKI")) = False Then
                        tuki = CType(MyReader("tb1_TUKI"), Date)
                    End If
                    Dim nnd As Date = CType(MyReader("tb1_NENDO"), Date)
                    ' Like the DIV lookup below, this lookup matches on HCD and also matches
                    ' TCD.
                    Dim pOLDHCD As String = Refer("保険者マスタ", "OLDHCD", _
                                                  "TCD=" & MyReader("tb1_TCD") & " and " & "HCD=" & MyReader("tb1_HCD"))
                    ' An OLDHCD of "0" is treated as having no former insurer number.
                    If pOLDHCD = "0" Then
                        pOLDHCD = ""
                    End If
                    Dim pHCD As String
                    ' pHCD is the former insurer number when one exists, otherwise the current
                    ' HCD. For example, HCD 12 with OLDHCD 345 gives "345", and OLDHCD "0" gives
                    ' "012". Filtering and the DIV lookup still use the current HCD.
                    pHCD = IIf(pOLDHCD <> "", _
                               pOLDHCD, _
                               MyReader("tb1_HCD"))

                    ' DCNT is incremented before the arrays grow, and ReDim Preserve keeps earlier
                    ' entries. Each row therefore lands at index DCNT in ary and in every key
                    ' array, which keeps them parallel.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    ans = ""
                    ' The record starts with two characters taken at offset 5 of the GetWareki
                    ' result. Substring throws if that result is shorter than seven characters.
                    ans = ans + GetWareki(CType(MyReader("tb1_NENDO"), String)).Substring(5, 2)
                    ans = ans + "0000"
                    ' These are zero-padded to two and three digits, so TCD 1 becomes "01" and
                    ' pHCD 7 becomes "007". A wider value is not cut, which would shift every
                    ' later field.
                    ans = ans + Integer.Parse(CType(MyReader("tb1_TCD"), String)).ToString("00").ToString
                    ans = ans + Integer.Parse(pHCD).ToString("000").ToString
                    ans = ans + "C "
                    ans = ans + "03"
                    ans = ans + "2"
                    ' The record embeds the run date as yyMMdd, so the same data gives different
                    ' output on different days.
                    ans = ans + Date.Today.ToString("yyMMdd").ToString
                    ans = ans + "0000"

                    ' HCD 0, 888 and 999 write "0". Any other HCD writes the DIV value, forced to
                    ' Double and formatted without decimals. IIf evaluates both branches, so the
                    ' DIV lookup runs even for those three codes.
                    ans = ans & IIf((MyReader("tb1_HCD") = 0 Or MyReader("tb1_HCD") = 888 _
                                     Or MyReader("tb1_HCD") = 999) _
                        , "0", _
                        CType(Refer("保険者マスタ", "DIV", _
                                    "TCD=" & MyReader("tb1_TCD") & " And " & "HCD" & "=" & MyReader("tb1_HCD")) + 0 _
                        , Double).ToString("0").ToString)

                    ' These fillers add 26 spaces and then 8 more, and the amount fields start
                    ' right after them.
                    ans = ans + "             "
                    ans = ans + "             "

                    ans = ans + "        "

                    ' Each amount takes 13 characters: "0" for zero or positive, "-" for negative,
                    ' then the absolute value in 12 digits. For example, 5678 gives
                    ' "0000000005678" and -1234 gives "-000000001234". The format has no decimals,
                    ' so fractions are rounded away.
                    ans = ans & IIf(MyReader("tb1_N0C031") >= 0, "0" + Math.Abs(Decimal.Parse(CType(MyReader("tb1_N0C031"), String))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(CType(MyReader("tb1_N0C031"), String))).ToString("000000000000"))

                    ans = ans & IIf(MyReader("tb1_N0C032") >= 0, "0" + Math.Abs(Decimal.Parse(CType(MyReader("tb1_N0C032"), String))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(CType(MyReader("tb1_N0C032"), String))).ToString("000000000000"))

                    ans = ans & IIf(MyReader("tb1_N0C033") >= 0, "0" + Math.Abs(Decimal.Parse(CType(MyReader("tb1_N0C033"), String))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(CType(MyReader("tb1_N0C033"), String))).ToString("000000000000"))

                    ans = ans & IIf(MyReader("tb1_N0C034") >= 0, "0" + Math.Abs(Decimal.Parse(CType(MyReader("tb1_N0C034"), String))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(CType(MyReader("tb1_N0C034"), String))).ToString("000000000000"))

                    ans = ans & IIf(MyReader("tb1_N0C035") >= 0, "0" + Math.Abs(Decimal.Parse(CType(MyReader("tb1_N0C035"), String))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(CType(MyReader("tb1_N0C035"), String))).ToString("000000000000"))

                    ans = ans & IIf(MyReader("tb1_N0C036") >= 0, "0" + Math.Abs(Decimal.Parse(CType(MyReader("tb1_N0C036"), String))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(CType(MyReader("tb1_N0C036"), String))).ToString("000000000000"))

                    ans = ans & IIf(MyReader("tb1_N0C037") >= 0, "0" + Math.Abs(Decimal.Parse(CType(MyReader("tb1_N0C037"), String))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(CType(MyReader("tb1_N0C037"), String))).ToString("000000000000"))

                    ans = ans & IIf(MyReader("tb1_N0C038") >= 0, "0" + Math.Abs(Decimal.Parse(CType(MyReader("tb1_N0C038"), String))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(CType(MyReader("tb1_N0C038"), String))).ToString("000000000000"))

                    ans = ans & IIf(MyReader("tb1_N0C039") >= 0, "0" + Math.Abs(Decimal.Parse(CType(MyReader("tb1_N0C039"), String))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(CType(MyReader("tb1_N0C039"), String))).ToString("000000000000"))

                    ans = ans & IIf(MyReader("tb1_N0C040") >= 0, "0" + Math.Abs(Decimal.Parse(CType(MyReader("tb1_N0C040"), String))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(CType(MyReader("tb1_N0C040"), String))).ToString("000000000000"))

                    ans = ans & IIf(MyReader("tb1_N0C041") >= 0, "0" + Math.Abs(Decimal.Parse(CType(MyReader("tb1_N0C041"), String))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(CType(MyReader("tb1_N0C041"), String))).ToString("000000000000"))

                    ans = ans & IIf(MyReader("tb1_N0C042") >= 0, "0" + Math.Abs(Decimal.Parse(CType(MyReader("tb1_N0C042"), String))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(CType(MyReader("tb1_N0C042"), String))).ToString("000000000000"))

                    ans = ans & IIf(MyReader("tb1_N0C043") >= 0, "0" + Math.Abs(Decimal.Parse(CType(MyReader("tb1_N0C043"), String))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(CType(MyReader("tb1_N0C043"), String))).ToString("000000000000"))

                    ans = ans & IIf(MyReader("tb1_N0C044") >= 0, "0" + Math.Abs(Decimal.Parse(CType(MyReader("tb1_N0C044"), String))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(CType(MyReader("tb1_N0C044"), String))).ToString("000000000000"))

                    ' The fifteen amounts are written in column order N0C031 to N0C045 and add 195
                    ' characters, so any reordering changes the record layout.
                    ans = ans & IIf(MyReader("tb1_N0C045") >= 0, "0" + Math.Abs(Decimal.Parse(CType(MyReader("tb1_N0C045"), String))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(CType(MyReader("tb1_N0C045"), String))).ToString("000000000000"))

                    ' When TUKI was null, the year key comes from NENDO. For example, a null TUKI
                    ' with NENDO in 2019 gives "2019".
                    If tuki = Nothing Then

                        keys1(DCNT) = nnd.ToString("yyyy")
                    Else
                        keys1(DCNT) = tuki.ToString("yyyy")
                    End If
                    ' HCD 0 maps to "131", 999 to "132" and 888 to "133". Every other insurer maps
                    ' to "231".
                    keys2(DCNT) = IIf(MyReader("tb1_HCD") = 0, "131", _
                                IIf(MyReader("tb1_HCD") = 999, "132", _
                                IIf(MyReader("tb1_HCD") = 888, "133", "231")))

                    ' These keys repeat the padded prefecture and insurer fields of the record,
                    ' with the same pHCD choice, so the keys and the record text always agree.
                    keys3(DCNT) = Integer.Parse(CType(MyReader("tb1_TCD"), String)).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(pHCD).ToString("000").ToString

                    ' This is the same "03" that was written into the record text.
                    keys5(DCNT) = "03"
                    ary(DCNT) = ans
                Loop

            End If

        Catch ex As Exception
            ' The message gets the DNCOS03 prefix and the original exception is kept as the inner
            ' exception. The Finally block disposes the reader on both the success and the failure
            ' path.
            Throw New Exception("DNCOS03 " + ex.Message, ex)
        Finally
            'クローズ
            If MyReader IsNot Nothing Then MyReader.Dispose()
        End Try
        returnCode = True
        Return returnCode
    End Function

    ''' <summary>
    ''' The value is parsed as a Long with invariant culture and written back, so only an integer
    ''' literal reaches the SQL. For example, " 13 " and "013" both become "13". Empty or
    ''' non-numeric input throws FormatException, and an out-of-range value throws
    ''' OverflowException.
    ''' </summary>
    Private Function DNCOS03ToSqlInteger(ByVal value As String) As String
        Return Long.Parse(value, System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture) _
            .ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function
End Class
End Namespace
