' Builds fixed-width text records from GETUB0 rows for a month range and one prefecture code,
' optionally narrowed to one insurer code. Each record is appended to the class-level array ary,
' and its sort keys go into keys1 to keys5 at the same index, with DCNT counting the entries. The
' query keeps only rows whose insurer exists in 保険者マスタ, whose 報告マスタ flag G_FPD equals 1, and whose
' HCD is not one of 901 to 914. Each record is a header of era dates, codes and today's date, then
' fourteen signed twelve-digit amounts.
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports Microsoft.ReportingServices.RdlExpressions.ExpressionHostObjectModel
Imports System.Math
Imports System.DateTime
Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Returns True once every row has been appended. Any failure inside the Try surfaces as an
    ''' exception rather than as a False result.
    ''' </summary>
    Public Function DGBOS02(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim ResultReader As Odbc.OdbcDataReader = Nothing

        Dim sql As String = ""

        Dim TEMPTXT As String = ""

        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.G0B016 as tb1_G0B016"
        sql &= ",tb1.G0B017 as tb1_G0B017"
        sql &= ",tb1.G0B018 as tb1_G0B018"
        sql &= ",tb1.G0B019 as tb1_G0B019"
        sql &= ",tb1.G0B020 as tb1_G0B020"
        sql &= ",tb1.G0B021 as tb1_G0B021"
        sql &= ",tb1.G0B022 as tb1_G0B022"
        sql &= ",tb1.G0B023 as tb1_G0B023"
        sql &= ",tb1.G0B024 as tb1_G0B024"
        sql &= ",tb1.G0B025 as tb1_G0B025"
        sql &= ",tb1.G0B026 as tb1_G0B026"
        sql &= ",tb1.G0B027 as tb1_G0B027"
        sql &= ",tb1.G0B028 as tb1_G0B028"
        sql &= ",tb1.G0B029 as tb1_G0B029"
        sql &= ",tb1.G0B030 as tb1_G0B030"
        sql &= " from GETUB0 as tb1 "
        ' An empty insurer code selects every qualifying insurer in the prefecture. The month
        ' bounds are embedded as quoted literals with single quotes doubled. The codes are
        ' embedded as parsed integers, so Int64.Parse runs before the Try, and a non-numeric code
        ' throws FormatException without the method-name prefix.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql &= " where " & _
               " tb1.TUKI between '" & g開始年月.Replace("'", "''") & "' and '" & g終了年月.Replace("'", "''") & "'" & _
               "   and   tb1.TCD=" & Int64.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & _
               " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
               " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" & _
               " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"

        Else
            ' Same filter as the branch above, plus an equality test on HCD for the single
            ' requested insurer.
            sql &= " where " & _
               " tb1.TUKI between '" & g開始年月.Replace("'", "''") & "' and '" & g終了年月.Replace("'", "''") & "'" & _
               "   and   tb1.TCD=" & Int64.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & _
               "   and   tb1.HCD=" & Int64.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & _
               " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
               " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" & _
               " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DGBOS02 = False

        Try
            ResultReader = db.ExecuteSql2(sql)

            If ResultReader.HasRows Then
                Do While ResultReader.Read
                    Dim w月 As Date = ResultReader("tb1_TUKI")
                    Dim w年度 As Date = ResultReader("tb1_NENDO")
                    ' Looks up the insurer's OLDHCD. A lookup result of "0" is treated as "no old
                    ' number", and the row's own HCD then supplies the three-digit insurer field.
                    Dim w保険者番号 As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & ResultReader("tb1_TCD") & " and " & "HCD=" & ResultReader("tb1_HCD"))
                    If (w保険者番号 = "0") Then
                        w保険者番号 = ""
                    End If
                    Dim w保険者番号3桁 As String = IIf(w保険者番号 <> "", w保険者番号, ResultReader("tb1_HCD"))


                    ' DCNT is incremented before the arrays grow, so index 0 is never filled here
                    ' and the first record lands at index 1. ReDim Preserve grows each array by
                    ' one per row and keeps earlier entries, so records from previous calls remain
                    ' in place.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)

                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' Each amount field below is a sign character followed by the absolute value
                    ' zero-padded to twelve digits: "0" for zero or positive, "-" for negative.
                    ' For example, 1234 becomes "0000000001234" and -1234 becomes "-000000001234",
                    ' both thirteen characters.
                    TEMPTXT = ""

                    '100
                    TEMPTXT &= GetWareki(ResultReader("tb1_NENDO")).Substring(5, 2)
                    ' Takes four characters starting at index 5 of the era year-month string for
                    ' the month. The same slice is written again after the creation date.
                    TEMPTXT &= GetWarekiYM(ResultReader("tb1_TUKI")).Substring(5, 4)
                    ' Prefecture code padded to two digits and insurer code to three, so TCD 1 and
                    ' insurer 5 give "01005". Int32.Parse throws if the old insurer number is not
                    ' numeric.
                    TEMPTXT &= int32.Parse(ResultReader("tb1_TCD")).ToString("00").ToString
                    TEMPTXT &= int32.Parse(w保険者番号3桁).ToString("000").ToString
                    TEMPTXT &= "B "
                    TEMPTXT &= "02"
                    TEMPTXT &= "1"
                    ' Creation date is today's date as yyMMdd, so the same data produces different
                    ' text on different days.
                    TEMPTXT &= DateTime.Today.ToString("yyMMdd").ToString
                    TEMPTXT &= GetWarekiYM(ResultReader("tb1_TUKI")).Substring(5, 4)
                    ' For HCD values from "001" to "887", the DIV column from 保険者マスタ is appended.
                    ' Any other HCD gets a single space instead.
                    TEMPTXT &= IIf((ResultReader("tb1_HCD") >= "001" And ResultReader("tb1_HCD") <= "887"), Refer("保険者マスタ", "DIV", "TCD=" & ResultReader("tb1_TCD") & " and " & "HCD" & "=" & ResultReader("tb1_HCD")), " ")
                    '109
                    TEMPTXT &= "             "
                    ' Thirty-four blank characters (13 + 13 + 8) fill the positions between the
                    ' header and the first amount field.
                    TEMPTXT &= "             "
                    TEMPTXT &= "        "
                    '110
                    TEMPTXT &= IIf(ResultReader("tb1_G0B016") >= 0, "0" & Abs(Decimal.Parse(ResultReader("tb1_G0B016"))).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(ResultReader("tb1_G0B016"))).ToString("000000000000").ToString)
                    '137
                    TEMPTXT &= IIf(ResultReader("tb1_G0B017") >= 0, "0" & Abs(Decimal.Parse(ResultReader("tb1_G0B017"))).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(ResultReader("tb1_G0B017"))).ToString("000000000000").ToString)
                    '164
                    TEMPTXT &= IIf(ResultReader("tb1_G0B018") >= 0, "0" & Abs(Decimal.Parse(ResultReader("tb1_G0B018"))).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(ResultReader("tb1_G0B018"))).ToString("000000000000").ToString)
                    '191
                    TEMPTXT &= IIf(ResultReader("tb1_G0B019") >= 0, "0" & Abs(Decimal.Parse(ResultReader("tb1_G0B019"))).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(ResultReader("tb1_G0B019"))).ToString("000000000000").ToString)
                    '218
                    TEMPTXT &= IIf(ResultReader("tb1_G0B020") >= 0, "0" & Abs(Decimal.Parse(ResultReader("tb1_G0B020"))).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(ResultReader("tb1_G0B020"))).ToString("000000000000").ToString)
                    '245
                    TEMPTXT &= IIf(ResultReader("tb1_G0B021") >= 0, "0" & Abs(Decimal.Parse(ResultReader("tb1_G0B021"))).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(ResultReader("tb1_G0B021"))).ToString("000000000000").ToString)
                    '272
                    TEMPTXT &= IIf(ResultReader("tb1_G0B022") >= 0, "0" & Abs(Decimal.Parse(ResultReader("tb1_G0B022"))).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(ResultReader("tb1_G0B022"))).ToString("000000000000").ToString)
                    '299
                    TEMPTXT &= IIf(ResultReader("tb1_G0B023") >= 0, "0" & Abs(Decimal.Parse(ResultReader("tb1_G0B023"))).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(ResultReader("tb1_G0B023"))).ToString("000000000000").ToString)
                    '326
                    TEMPTXT &= IIf(ResultReader("tb1_G0B024") >= 0, "0" & Abs(Decimal.Parse(ResultReader("tb1_G0B024"))).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(ResultReader("tb1_G0B024"))).ToString("000000000000").ToString)
                    '353
                    TEMPTXT &= IIf(ResultReader("tb1_G0B025") >= 0, "0" & Abs(Decimal.Parse(ResultReader("tb1_G0B025"))).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(ResultReader("tb1_G0B025"))).ToString("000000000000").ToString)
                    '380
                    TEMPTXT &= IIf(ResultReader("tb1_G0B026") >= 0, "0" & Abs(Decimal.Parse(ResultReader("tb1_G0B026"))).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(ResultReader("tb1_G0B026"))).ToString("000000000000").ToString)
                    '407
                    TEMPTXT &= IIf(ResultReader("tb1_G0B027") >= 0, "0" & Abs(Decimal.Parse(ResultReader("tb1_G0B027"))).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(ResultReader("tb1_G0B027"))).ToString("000000000000").ToString)
                    '434
                    TEMPTXT &= IIf(ResultReader("tb1_G0B028") >= 0, "0" & Abs(Decimal.Parse(ResultReader("tb1_G0B028"))).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(ResultReader("tb1_G0B028"))).ToString("000000000000").ToString)
                    '461
                    TEMPTXT &= IIf(ResultReader("tb1_G0B029") >= 0, "0" & Abs(Decimal.Parse(ResultReader("tb1_G0B029"))).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(ResultReader("tb1_G0B029"))).ToString("000000000000").ToString)
                    '488
                    TEMPTXT &= IIf(ResultReader("tb1_G0B030") >= 0, "0" & Abs(Decimal.Parse(ResultReader("tb1_G0B030"))).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(ResultReader("tb1_G0B030"))).ToString("000000000000").ToString)

                    ' keys1 holds the four-digit calendar year taken from the month value.
                    If IsDBNull(w月) Then
                        keys1(DCNT) = w年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = w月.ToString("yyyy")
                    End If
                    ' The first key character is "1" when the month is April or May and its
                    ' calendar year differs from the year of the fiscal-year date; otherwise it is
                    ' "2". The trailing digit is chosen by HCD: 0 gives 1, 999 gives 2, 888 gives
                    ' 3, and anything else gives 4. For example, a May row for HCD 888 whose
                    ' fiscal-year date falls in the previous calendar year gets "1B3".
                    keys2(DCNT) = IIf(((w月.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04") Or (w月.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05")) And w年度.ToString("yyyyMMdd").ToString.Substring(0, 4) <> w月.ToString("yyyyMMdd").ToString.Substring(0, 4),
                                IIf(ResultReader("tb1_HCD") = 0, "1B1", IIf(ResultReader("tb1_HCD") = 999, "1B2", IIf(ResultReader("tb1_HCD") = 888, "1B3", "1B4"))),
                                IIf(ResultReader("tb1_HCD") = 0, "2B1", IIf(ResultReader("tb1_HCD") = 999, "2B2", IIf(ResultReader("tb1_HCD") = 888, "2B3", "2B4"))))
                    ' keys3 and keys4 repeat the padded prefecture and insurer codes from the
                    ' record, so sorting by keys matches the record's own code fields.
                    keys3(DCNT) = int32.Parse(ResultReader("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = int32.Parse(w保険者番号3桁).ToString("000").ToString
                    ' Matches the literal "02" written into the record header.
                    keys5(DCNT) = "02"

                    ' Stored at the same index as its keys so the arrays stay aligned for sorting
                    ' or grouping.
                    ary(DCNT) = TEMPTXT
                Loop
            End If

        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original exception as
            ' InnerException.
            Throw New Exception("DGBOS02 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure, so the ODBC reader is released even when a parse
            ' or lookup throws mid-loop.
            If ResultReader IsNot Nothing Then
                ResultReader.Dispose()
            End If
        End Try

        ' Reached only after the loop finishes without an exception, including when the query
        ' returns no rows.
        DGBOS02 = True

    End Function

End Class
End Namespace
