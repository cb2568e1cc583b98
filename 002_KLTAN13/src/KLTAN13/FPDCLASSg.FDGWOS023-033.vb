' Builds fixed-width text records from rows of the 入所老人 table over a span of service months, with
' one method per record kind: kind "02" from columns W25 to W30 and kind "03" from W32 to W37.
' Both methods run the same filtered query through db. For each row they append a formatted record
' to the class-level array ary, put matching key values in keys1 to keys5, and advance the shared
' counter DCNT. Because DCNT and the arrays are class state, successive calls append after earlier
' rows rather than starting over. Date and code fields come from the class helpers GetWarekiYM,
' HIdukeWA and Refer.
Imports iTextSharp
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports System.Web
Imports System.Web.UI
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSg

    '保険者;年月;内部（必要とする情報）

    Function FDGWOS023(g開始年月 As String, g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' Returns True once every matching row has been appended. Any failure is rethrown with the
        ' method name prefixed, so False never reaches the caller. The optional prefecture and
        ' insurer arguments narrow the query only when they are non-empty.
        Dim myData As OdbcDataReader = Nothing

        Dim strSQL As String = ""
        Dim strSQLBody As String = ""

        '***************************
        'データ選択
        '***************************
        strSQL = "select "
        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.W25 as tb1_W25"
        strSQL += ",tb1.W26 as tb1_W26"
        strSQL += ",tb1.W27 as tb1_W27"
        strSQL += ",tb1.W28 as tb1_W28"
        strSQL += ",tb1.W30 as tb1_W30"
        strSQL += " from 入所老人 as tb1 "

        ' With no insurer given, every insurer present in 保険者マスタ is taken except codes 901 through
        ' 914. Only rows with DIV=1 and NENDO on or after 2008/01/01 qualify. The month bounds are
        ' quoted strings with single quotes doubled.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSQL = strSQL & " where " & _
                            " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' and " & _
                            "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) " & _
                             " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') " & _
                        "   and   tb1.DIV=1   and tb1.NENDO >= '2008/01/01'"
        Else
            ' The insurer number goes through Val, so it is inlined as a number. Text such as
            ' "12a" becomes 12, and text with no leading digits becomes 0.
            strSQL = strSQL & " where " & _
                            " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' and " & _
                            "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) " & _
                        "   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & _
                        " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') " & _
                        "   and   tb1.DIV=1   and tb1.NENDO >= '2008/01/01'"
        End If
        ' The prefecture filter is added after either branch and goes through Val the same way as
        ' the insurer number.
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            strSQL += " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        FDGWOS023 = False

        Try
            ' The reader is disposed in Finally, whether the loop completes or throws.
            myData = db.ExecuteSql2(strSQL)

            If myData.HasRows = True Then
                Do Until myData.Read = False

                    ' A null TUKI or NENDO cannot convert to Date, so such a row raises an
                    ' exception and ends the call.
                    Dim W12サービス年月 As Date = myData("tb1_TUKI")
                    Dim W12年月 As Date = myData("tb1_NENDO")

                    Dim int As Integer

                    ' DCNT is advanced before writing, so this row lands at the new index. Every
                    ' parallel array is grown to that same upper bound, and its earlier entries
                    ' are kept.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    strSQLBody = ""
                    ' The record head takes 2 characters from the NENDO date and 4 from the
                    ' service month, both read from position 5 of GetWarekiYM's text. Then come
                    ' the prefecture as 2 digits and the insurer as 3, so TCD 7 and HCD 45 give
                    ' "07045".
                    strSQLBody = strSQLBody & GetWarekiYM(myData("tb1_NENDO")).Substring(5, 2)
                    strSQLBody = strSQLBody & GetWarekiYM(myData("tb1_TUKI")).Substring(5, 4)
                    int = Integer.Parse(myData("tb1_TCD"))
                    strSQLBody = strSQLBody & int.ToString("00")
                    int = Integer.Parse(myData("tb1_HCD"))
                    strSQLBody = strSQLBody & int.ToString("000")
                    ' Next come a fixed marker, the record kind "02" (FDGWOS033 writes "03" here),
                    ' a constant "1", and today's date as yyMMdd. The same row therefore yields
                    ' different text on different days.
                    strSQLBody = strSQLBody & "W "
                    strSQLBody = strSQLBody & "02"
                    strSQLBody = strSQLBody & "1"
                    Dim 今日 As Date = System.DateTime.Today
                    strSQLBody = strSQLBody & 今日.ToString("yyMMdd")
                    ' The yyyyMMdd strings have a fixed width, so text comparison orders them as
                    ' dates. A service month of 2002-05-01 gives "20020501", which sorts lower, so
                    ' the month two back is written; from 2002-06 on, the month three back is
                    ' written.
                    If W12サービス年月.ToString("yyyyMMdd") < "20020601" Then
                        strSQLBody = strSQLBody & GetWarekiYM(HIdukeWA(myData("tb1_TUKI"), -2, "M")).Substring(5, 4)
                    Else
                        strSQLBody = strSQLBody & GetWarekiYM(HIdukeWA(myData("tb1_TUKI"), -3, "M")).Substring(5, 4)
                    End If
                    ' Insurer codes between "001" and "887" by string comparison get their DIV
                    ' looked up in 保険者マスタ by prefecture and insurer. All other codes get a single
                    ' space, so the record width depends on what Refer returns.
                    strSQLBody = strSQLBody & If((myData("tb1_HCD") >= "001" And myData("tb1_HCD") <= "887"), Refer("保険者マスタ", "DIV", "TCD=" & myData("tb1_TCD") & " and " & "HCD" & "=" & myData("tb1_HCD")), " ")
                    ' Here come 34 blank characters, then fifteen 13-character amount slots. In
                    ' this kind, slots 1 to 9 are zero, W25 to W28 fill slots 10 to 13, slot 14 is
                    ' zero and W30 fills slot 15.
                    strSQLBody = strSQLBody & "             "
                    strSQLBody = strSQLBody & "             "
                    strSQLBody = strSQLBody & "        "
                    strSQLBody = strSQLBody & "0000000000000"
                    strSQLBody = strSQLBody & "0000000000000"
                    strSQLBody = strSQLBody & "0000000000000"
                    strSQLBody = strSQLBody & "0000000000000"
                    strSQLBody = strSQLBody & "0000000000000"
                    strSQLBody = strSQLBody & "0000000000000"
                    strSQLBody = strSQLBody & "0000000000000"
                    strSQLBody = strSQLBody & "0000000000000"
                    strSQLBody = strSQLBody & "0000000000000"

                    ' Each amount is a sign character plus 12 digits of its absolute value. For
                    ' example, 1234 gives "0000000001234" and -56 gives "-000000000056". No
                    ' decimal places are written.
                    strSQLBody = strSQLBody & If(myData("tb1_W25") >= 0, "0" & System.Math.Abs(Decimal.Parse(myData("tb1_W25"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(myData("tb1_W25"))).ToString("000000000000"))

                    strSQLBody = strSQLBody & If(myData("tb1_W26") >= 0, "0" & System.Math.Abs(Decimal.Parse(myData("tb1_W26"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(myData("tb1_W26"))).ToString("000000000000"))

                    strSQLBody = strSQLBody & If(myData("tb1_W27") >= 0, "0" & System.Math.Abs(Decimal.Parse(myData("tb1_W27"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(myData("tb1_W27"))).ToString("000000000000"))

                    strSQLBody = strSQLBody & If(myData("tb1_W28") >= 0, "0" & System.Math.Abs(Decimal.Parse(myData("tb1_W28"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(myData("tb1_W28"))).ToString("000000000000"))

                    strSQLBody = strSQLBody & "0000000000000"

                    strSQLBody = strSQLBody & If(myData("tb1_W30") >= 0, "0" & System.Math.Abs(Decimal.Parse(myData("tb1_W30"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(myData("tb1_W30"))).ToString("000000000000"))

                    If IsDBNull(W12サービス年月) Then
                        keys1(DCNT) = (W12年月).ToString("yyyy")
                    Else
                        keys1(DCNT) = (W12サービス年月).ToString("yyyy")
                    End If

                    ' keys1 holds the service year. keys2 is "4W0" only for April or May service
                    ' months whose NENDO year differs from the service year, such as NENDO in 2009
                    ' with TUKI 2010-04. Every other row gets "7W0".
                    If W12サービス年月.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or W12サービス年月.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05" Then
                        If W12年月.ToString("yyyyMMdd").ToString.Substring(0, 4) <> W12サービス年月.ToString("yyyyMMdd").ToString.Substring(0, 4) Then
                            keys2(DCNT) = "4W0"
                        Else
                            keys2(DCNT) = "7W0"
                        End If
                    Else
                        keys2(DCNT) = "7W0"
                    End If
                    ' keys3 to keys5 repeat the prefecture, insurer and kind codes from the record
                    ' head, indexed in step with ary.
                    int = Integer.Parse(myData("tb1_TCD"))
                    keys3(DCNT) = int.ToString("00")
                    int = Integer.Parse(myData("tb1_HCD"))
                    keys4(DCNT) = int.ToString("000")
                    keys5(DCNT) = "02"

                    ary(DCNT) = strSQLBody

                Loop
            End If
            ' This line is reached only when no exception occurred, and it jumps past the Try to
            ' report success.
            GoTo preend
        Catch ex As Exception
            ' The original exception is kept as the inner exception, along with its stack, while
            ' the message names the method that failed.
            Throw New Exception(" FDGWOS023 " & ex.Message, ex)
        Finally
            If myData IsNot Nothing Then
                myData.Dispose()
            End If

        End Try
preend:
        FDGWOS023 = True

    End Function

    Function FDGWOS033(g開始年月 As String, g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' Uses the same query filters, row loop and key logic as FDGWOS023, but reads W32 to W37
        ' and writes kind "03". Its records and keys5 entries can therefore be told apart in the
        ' shared arrays.
        Dim myData As OdbcDataReader = Nothing

        Dim strSQL As String = ""
        Dim strSQLBody As String = ""

        '***************************
        'データ選択
        '***************************
        strSQL = "select "
        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.W32 as tb1_W32"
        strSQL += ",tb1.W33 as tb1_W33"
        strSQL += ",tb1.W34 as tb1_W34"
        strSQL += ",tb1.W35 as tb1_W35"
        strSQL += ",tb1.W37 as tb1_W37"
        strSQL += " from 入所老人 as tb1 "

        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSQL = strSQL & " where " & _
                            " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' and " & _
                            "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) " & _
                             " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') " & _
                        "   and   tb1.DIV=1   and tb1.NENDO >= '2008/01/01'"
        Else
            strSQL = strSQL & " where " & _
                            " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' and " & _
                            "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) " & _
                        "   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & _
                        " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') " & _
                        "   and   tb1.DIV=1   and tb1.NENDO >= '2008/01/01'"
        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            strSQL += " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If


        FDGWOS033 = False

        Try
            myData = db.ExecuteSql2(strSQL)

            If myData.HasRows = True Then
                Do Until myData.Read = False

                    Dim W12サービス年月 As Date = myData("tb1_TUKI")
                    Dim W12年月 As Date = myData("tb1_NENDO")

                    Dim int As Integer

                    ' Shares DCNT with FDGWOS023, so calling both appends this kind's rows after
                    ' the other's, in call order.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    strSQLBody = ""
                    strSQLBody = strSQLBody & GetWarekiYM(myData("tb1_NENDO")).Substring(5, 2)
                    strSQLBody = strSQLBody & GetWarekiYM(myData("tb1_TUKI")).Substring(5, 4)
                    int = Integer.Parse(myData("tb1_TCD"))
                    strSQLBody = strSQLBody & int.ToString("00")
                    int = Integer.Parse(myData("tb1_HCD"))
                    strSQLBody = strSQLBody & int.ToString("000")
                    strSQLBody = strSQLBody & "W "
                    ' Kind "03" here must match the value set in keys5 below.
                    strSQLBody = strSQLBody & "03"
                    strSQLBody = strSQLBody & "1"
                    Dim 今日 As Date = System.DateTime.Today
                    strSQLBody = strSQLBody & 今日.ToString("yyMMdd")
                    If W12サービス年月.ToString("yyyyMMdd") < "20020601" Then
                        strSQLBody = strSQLBody & GetWarekiYM(HIdukeWA(myData("tb1_TUKI"), -2, "M")).Substring(5, 4)
                    Else
                        strSQLBody = strSQLBody & GetWarekiYM(HIdukeWA(myData("tb1_TUKI"), -3, "M")).Substring(5, 4)
                    End If
                    strSQLBody = strSQLBody & If((myData("tb1_HCD") >= "001" And myData("tb1_HCD") <= "887"), Refer("保険者マスタ", "DIV", "TCD=" & myData("tb1_TCD") & " and " & "HCD" & "=" & myData("tb1_HCD")), " ")
                    strSQLBody = strSQLBody & "             "
                    strSQLBody = strSQLBody & "             "
                    strSQLBody = strSQLBody & "        "
                    ' Uses the same fifteen-slot layout as FDGWOS023, but the values sit in
                    ' different slots. Slot 1 is zero, W32 to W35 fill slots 2 to 5, slot 6 is
                    ' zero, W37 fills slot 7 and slots 8 to 15 are zero.
                    strSQLBody = strSQLBody & "0000000000000"

                    ' Each amount uses the same sign rule: "0" for values at or above zero, "-"
                    ' below zero, then 12 digits of the absolute value.
                    strSQLBody = strSQLBody & If(myData("tb1_W32") >= 0, "0" & System.Math.Abs(Decimal.Parse(myData("tb1_W32"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(myData("tb1_W32"))).ToString("000000000000"))

                    strSQLBody = strSQLBody & If(myData("tb1_W33") >= 0, "0" & System.Math.Abs(Decimal.Parse(myData("tb1_W33"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(myData("tb1_W33"))).ToString("000000000000"))

                    strSQLBody = strSQLBody & If(myData("tb1_W34") >= 0, "0" & System.Math.Abs(Decimal.Parse(myData("tb1_W34"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(myData("tb1_W34"))).ToString("000000000000"))

                    strSQLBody = strSQLBody & If(myData("tb1_W35") >= 0, "0" & System.Math.Abs(Decimal.Parse(myData("tb1_W35"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(myData("tb1_W35"))).ToString("000000000000"))

                    strSQLBody = strSQLBody & "0000000000000"

                    strSQLBody = strSQLBody & If(myData("tb1_W37") >= 0, "0" & System.Math.Abs(Decimal.Parse(myData("tb1_W37"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(myData("tb1_W37"))).ToString("000000000000"))

                    strSQLBody = strSQLBody & "0000000000000"
                    strSQLBody = strSQLBody & "0000000000000"
                    strSQLBody = strSQLBody & "0000000000000"
                    strSQLBody = strSQLBody & "0000000000000"
                    strSQLBody = strSQLBody & "0000000000000"
                    strSQLBody = strSQLBody & "0000000000000"
                    strSQLBody = strSQLBody & "0000000000000"
                    strSQLBody = strSQLBody & "0000000000000"

                    If IsDBNull(W12サービス年月) Then
                        keys1(DCNT) = (W12年月).ToString("yyyy")
                    Else
                        keys1(DCNT) = (W12サービス年月).ToString("yyyy")
                    End If

                    ' Uses the same April or May year-mismatch rule as FDGWOS023 to choose between
                    ' "4W0" and "7W0".
                    If W12サービス年月.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or W12サービス年月.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05" Then
                        If W12年月.ToString("yyyyMMdd").ToString.Substring(0, 4) <> W12サービス年月.ToString("yyyyMMdd").ToString.Substring(0, 4) Then
                            keys2(DCNT) = "4W0"
                        Else
                            keys2(DCNT) = "7W0"
                        End If
                    Else
                        keys2(DCNT) = "7W0"
                    End If
                    int = Integer.Parse(myData("tb1_TCD"))
                    keys3(DCNT) = int.ToString("00")
                    int = Integer.Parse(myData("tb1_HCD"))
                    keys4(DCNT) = int.ToString("000")
                    keys5(DCNT) = "03"

                    ary(DCNT) = strSQLBody

                Loop
            End If
            ' This line is reached only after the loop finishes without error, and it jumps past
            ' the Try to report success.
            GoTo preend
        Catch ex As Exception
            ' The message is prefixed with this method's name, and the original exception is kept
            ' as the inner exception.
            Throw New Exception(" FDGWOS033 " & ex.Message, ex)
        Finally
            If myData IsNot Nothing Then
                myData.Dispose()
            End If

        End Try
preend:
        FDGWOS033 = True

    End Function


End Class
End Namespace
