' Reads rows of 別表N for a month range, optionally narrowed to one HCD and one TCD, and turns each
' row into a fixed-width text record. Each record is appended to the shared array ary, and its key
' parts go into keys1 through keys5 at the same index. The shared counter DCNT sets that index, so
' repeated calls keep adding to the same arrays. Per-row values come from GetWarekiYM, HIdukeWA
' and Refer, and the query runs through db.ExecuteSql2. Any failure is rethrown with the method
' name in front.
Imports System.Data.Odbc
Imports Microsoft.Reporting.WebForms

Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' The start and end months are compared with TUKI through an inclusive BETWEEN. An empty
    ''' insurer code selects every HCD, and an empty prefecture code selects every TCD.
    ''' </summary>
    Public Function FDGNOS012(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim mody As String = ""
        Dim upd As String = ""

        Dim DR As OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim SQL2 As String = ""
        'SQL
        SQL = "select "
        SQL += " tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TUKI as tb1_TUKI"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.区分 as tb1_区分"
        SQL += ",tb1.N_2 as tb1_N_2"
        SQL += ",tb1.N_3 as tb1_N_3"
        SQL += ",tb1.N_4 as tb1_N_4"
        SQL += ",tb1.N_5 as tb1_N_5"
        SQL += ",tb1.N_12 as tb1_N_12"
        SQL += ",tb1.N_13 as tb1_N_13"
        SQL += ",tb1.N_14 as tb1_N_14"
        SQL += ",tb1.N_15 as tb1_N_15"
        SQL += ",tb1.N_22 as tb1_N_22"
        SQL += ",tb1.N_23 as tb1_N_23"
        SQL += ",tb1.N_24 as tb1_N_24"
        SQL += ",tb1.N_25 as tb1_N_25"
        SQL += ",tb1.N_32 as tb1_N_32"
        SQL += ",tb1.N_33 as tb1_N_33"
        SQL += ",tb1.N_34 as tb1_N_34"
        SQL += " from 別表N as tb1 "
        ' Both branches double single quotes in the month values, keep only HCDs found in 保険者マスタ,
        ' and exclude HCD 901 through 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL = SQL + " where " & _
                    " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' and " & _
                    "   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) " & _
                    " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"

        Else
            ' Val turns the code into a number that is written without quotes, so "012" is sent as
            ' 12 and a non-numeric value becomes 0.
            SQL = SQL + " where " & _
                    " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' and " & _
                    "   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD)" & _
                    " and tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() & _
                    " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')" _
                    + " "
        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            ' Val applies to TCD in the same way. The condition is appended after whichever WHERE
            ' clause was built above.
            SQL += " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        '--------------------------------------------------------------------------------
        '各明細
        '--------------------------------------------------------------------------------
        Try
            DR = db.ExecuteSql2(SQL)
            If DR.HasRows Then
                ' データが取得できた場合は行分繰り返す
                While DR.Read
                    ' These conversions to Date raise an error on a value that cannot convert, and
                    ' the Catch below rewraps that error.
                    Dim 対象年月 As Date = DR("tb1_TUKI")
                    Dim ネンド年月 As Date = DR("tb1_NENDO")

                    ' DCNT is raised before storing, so each row gets a new index. ReDim Preserve
                    ' keeps earlier entries, and each array ends with DCNT+1 slots.
                    DCNT += 1

                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    Dim nen As Integer
                    Dim wrk As Date
                    Dim val As Decimal

                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    upd = ""

                    ' The record is built by concatenation, so the order of these appends is the
                    ' field layout. The first fields are characters taken from position 5 of the
                    ' Japanese-era forms of NENDO and TUKI.
                    upd &= GetWarekiYM(Date.Parse(DR("tb1_NENDO"))).Substring(5, 2)
                    upd &= GetWarekiYM(Date.Parse(DR("tb1_TUKI"))).Substring(5, 4) 'データ作成年月
                    nen = Integer.Parse(DR("tb1_TCD"))
                    upd &= nen.ToString("00")
                    nen = Integer.Parse(DR("tb1_HCD"))
                    upd &= nen.ToString("000")
                    ' 区分 values 2 to 5 become N2 to N5. Any other value becomes "N " so the field
                    ' stays two characters wide.
                    upd &= If(DR("tb1_区分") = 2, "N2", If(DR("tb1_区分") = 3, "N3", If(DR("tb1_区分") = 4, "N4", If(DR("tb1_区分") = 5, "N5", "N "))))
                    upd &= "01"
                    upd &= "1"
                    'ファイル作成日付
                    wrk = Date.Today
                    ' Today's date is written as yyMMdd, so the same data gives a different record
                    ' on a different run day.
                    upd &= wrk.ToString("yyMMdd")
                    ' Fixed-width yyyyMMdd strings compare in date order. For example, May 2002
                    ' gives "20020501", which is below "20020601", so TUKI itself is used. From
                    ' June 2002 on, the value comes from HIdukeWA called with -3 and "M".
                    upd &= If(対象年月.ToString("yyyyMMdd") < "20020601", GetWarekiYM(Date.Parse(DR("tb1_TUKI"))).Substring(5, 4), GetWarekiYM(HIdukeWA(DR("tb1_TUKI"), -3, "M")).Substring(5, 4))
                    ' An HCD from 001 through 887 takes DIV from 保険者マスタ matched on both TCD and
                    ' HCD. Any other HCD gets a single space.
                    upd &= If(DR("tb1_HCD") >= "001" And DR("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & DR("tb1_TCD") & " and " & "HCD" & "=" & DR("tb1_HCD")), " ")
                    ' These three appends add 34 spaces of filler in total.
                    upd &= "             "
                    upd &= "             "
                    upd &= "        "
                    ' Each amount takes 13 characters: a sign character ("0" for zero or more, "-"
                    ' for negative) and then 12 digits of the absolute value. For example, -1234
                    ' gives "-000000001234" and 56 gives "0000000000056". A value with more than
                    ' 12 integer digits makes the field wider.
                    upd &= If(DR("tb1_N_2") >= 0, "0" & Math.Abs(Decimal.Parse(DR("tb1_N_2"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DR("tb1_N_2"))).ToString("000000000000"))
                    upd &= If(DR("tb1_N_3") >= 0, "0" & Math.Abs(Decimal.Parse(DR("tb1_N_3"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DR("tb1_N_3"))).ToString("000000000000"))
                    upd &= If(DR("tb1_N_4") >= 0, "0" & Math.Abs(Decimal.Parse(DR("tb1_N_4"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DR("tb1_N_4"))).ToString("000000000000"))
                    upd &= If(DR("tb1_N_5") >= 0, "0" & Math.Abs(Decimal.Parse(DR("tb1_N_5"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DR("tb1_N_5"))).ToString("000000000000"))
                    upd &= If(DR("tb1_N_12") >= 0, "0" & Math.Abs(Decimal.Parse(DR("tb1_N_12"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DR("tb1_N_12"))).ToString("000000000000"))
                    upd &= If(DR("tb1_N_13") >= 0, "0" & Math.Abs(Decimal.Parse(DR("tb1_N_13"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DR("tb1_N_13"))).ToString("000000000000"))
                    upd &= If(DR("tb1_N_14") >= 0, "0" & Math.Abs(Decimal.Parse(DR("tb1_N_14"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DR("tb1_N_14"))).ToString("000000000000"))
                    upd &= If(DR("tb1_N_15") >= 0, "0" & Math.Abs(Decimal.Parse(DR("tb1_N_15"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DR("tb1_N_15"))).ToString("000000000000"))
                    upd &= If(DR("tb1_N_22") >= 0, "0" & Math.Abs(Decimal.Parse(DR("tb1_N_22"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DR("tb1_N_22"))).ToString("000000000000"))
                    upd &= If(DR("tb1_N_23") >= 0, "0" & Math.Abs(Decimal.Parse(DR("tb1_N_23"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DR("tb1_N_23"))).ToString("000000000000"))
                    upd &= If(DR("tb1_N_24") >= 0, "0" & Math.Abs(Decimal.Parse(DR("tb1_N_24"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DR("tb1_N_24"))).ToString("000000000000"))
                    upd &= If(DR("tb1_N_25") >= 0, "0" & Math.Abs(Decimal.Parse(DR("tb1_N_25"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DR("tb1_N_25"))).ToString("000000000000"))
                    upd &= If(DR("tb1_N_32") >= 0, "0" & Math.Abs(Decimal.Parse(DR("tb1_N_32"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DR("tb1_N_32"))).ToString("000000000000"))
                    upd &= If(DR("tb1_N_33") >= 0, "0" & Math.Abs(Decimal.Parse(DR("tb1_N_33"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DR("tb1_N_33"))).ToString("000000000000"))
                    upd &= If(DR("tb1_N_34") >= 0, "0" & Math.Abs(Decimal.Parse(DR("tb1_N_34"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DR("tb1_N_34"))).ToString("000000000000"))

                    If IsDBNull(対象年月) Then
                        keys1(DCNT) = ネンド年月.ToString("yyyy")
                    Else
                        keys1(DCNT) = 対象年月.ToString("yyyy")
                    End If
                    ' keys2 uses the same 区分 mapping as the record, with a "6" in front and "0"
                    ' for other values.
                    keys2(DCNT) = If(DR("tb1_区分") = 2, "6N2", If(DR("tb1_区分") = 3, "6N3", If(DR("tb1_区分") = 4, "6N4", If(DR("tb1_区分") = 5, "6N5", "6N0"))))
                    keys3(DCNT) = Integer.Parse(DR("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Integer.Parse(DR("tb1_HCD")).ToString("000")
                    keys5(DCNT) = "01"
                    ' The finished record sits at the same index as its keys1 to keys5 entries.
                    ary(DCNT) = upd
                End While
            End If


        Catch ex As Exception
            ' The inner exception is kept, and the method name is added to the message.
            Throw New Exception("FDGNOS012 " & ex.Message, ex)

        Finally
            ' The reader is released whether the loop finished or failed.
            If DR IsNot Nothing Then DR.Dispose()

        End Try

        ' True means every row was processed. When no rows match, DCNT and the arrays are left as
        ' they were.
        Return True

    End Function


End Class
End Namespace
