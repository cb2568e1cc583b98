' Builds fixed-width output records for form 33 from monthly figures, appending each record and
' its sort keys to arrays held by the class. DGCOS33 assembles a query that joins GETUC03 and
' GETUC04 for one prefecture code and a month range, optionally narrowed to one insurer, then
' reads the matching rows one at a time. For each row it resolves the insurer number, preferring
' OLDHCD from 保険者マスタ, builds the record string, and stores it in ary alongside keys1 to keys5 at
' the same DCNT index. The method never resets DCNT or the arrays, so successive calls keep
' appending after earlier results.
Imports System.Data.Odbc
Imports System.Math

Namespace KLTAN13
Partial Public Class FPDCLASSg
    '事業所情報
    '共通データベース変数名定義
    '入力

    '33 統合元保険者別内訳
    Public Function DGCOS33(g開始年月 As String, g終了年月 As String,
                            gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 returned a reader
        ' before any failure.
        Dim rs As OdbcDataReader = Nothing

        Dim rsSQL As String = ""
        ' Holds the record for the current row and is cleared at the start of each row.
        Dim fd As String = ""

        ' Five amounts come from GETUC03 (tb1) and ten from GETUC04 (tb2); a month is returned
        ' only when both tables have a row with the same TCD, HCD and TUKI.
        rsSQL = "select "
        rsSQL = rsSQL & " tb1.NENDO as tb1_NENDO"
        rsSQL = rsSQL & ",tb1.TUKI as tb1_TUKI"
        rsSQL = rsSQL & ",tb1.TCD as tb1_TCD"
        rsSQL = rsSQL & ",tb1.HCD as tb1_HCD"
        rsSQL = rsSQL & ",tb1.G0C481 as tb1_G0C481"
        rsSQL = rsSQL & ",tb1.G0C482 as tb1_G0C482"
        rsSQL = rsSQL & ",tb1.G0C483 as tb1_G0C483"
        rsSQL = rsSQL & ",tb1.G0C484 as tb1_G0C484"
        rsSQL = rsSQL & ",tb1.G0C485 as tb1_G0C485"
        rsSQL = rsSQL & ",tb2.G0C486 as tb2_G0C486"
        rsSQL = rsSQL & ",tb2.G0C487 as tb2_G0C487"
        rsSQL = rsSQL & ",tb2.G0C488 as tb2_G0C488"
        rsSQL = rsSQL & ",tb2.G0C489 as tb2_G0C489"
        rsSQL = rsSQL & ",tb2.G0C490 as tb2_G0C490"
        rsSQL = rsSQL & ",tb2.G0C491 as tb2_G0C491"
        rsSQL = rsSQL & ",tb2.G0C492 as tb2_G0C492"
        rsSQL = rsSQL & ",tb2.G0C493 as tb2_G0C493"
        rsSQL = rsSQL & ",tb2.G0C494 as tb2_G0C494"
        rsSQL = rsSQL & ",tb2.G0C495 as tb2_G0C495"
        rsSQL = rsSQL & " from GETUC03 as tb1 "
        rsSQL = rsSQL & " inner join GETUC04 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.TUKI =  tb2.TUKI"
        ' An empty insurer number selects every qualifying insurer in the prefecture, while the
        ' Else branch adds an HCD equality. Both branches keep only insurers found in 保険者マスタ whose
        ' 報告マスタ G_FPD is 1, and they drop HCD 901 to 914. Month bounds go in as quoted literals
        ' with single quotes doubled. Numeric codes go in unquoted, and a non-numeric code becomes
        ' NULL, which matches no row.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            rsSQL = rsSQL & " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" & _
                    "   and   tb1.TCD=" & If(IsNumeric(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString), gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString, "NULL") & _
                    " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                    " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD  " & _
                    " and   HCD=tb1.HCD)=1 and " & _
                    " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            rsSQL = rsSQL & " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" & _
                    "   and   tb1.TCD=" & If(IsNumeric(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString), gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString, "NULL") & _
                    "   and   tb1.HCD=" & If(IsNumeric(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString), gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString, "NULL") & _
                    " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                    " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD  " & _
                    " and   HCD=tb1.HCD)=1 and " & _
                    " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If


        ' Any exception is rethrown below, so the caller gets either True or an exception.
        DGCOS33 = False
        Try

            rs = db.ExecuteSql2(rsSQL)

            If rs.HasRows Then
                While rs.Read = True
                    ' TUKI and NENDO must convert with CDate; a value that cannot convert throws
                    ' and ends the run through the Catch.
                    Dim 年月 As DateTime = CDate(rs("tb1_TUKI"))
                    Dim 年_1 As DateTime = CDate(rs("tb1_NENDO"))

                    ' When OLDHCD is set for this TCD/HCD, it replaces HCD in the record and in
                    ' keys4; a value of "0" counts as unset. Example: HCD 150 with OLDHCD 32 is
                    ' written as "032".
                    Dim 保険者番号ZERO As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & rs("tb1_TCD") & " and " & "HCD=" & rs("tb1_HCD"))
                    If 保険者番号ZERO = "0" Then 保険者番号ZERO = ""
                    Dim 保険者番号 As String = IIf(保険者番号ZERO <> "", 保険者番号ZERO, rs("tb1_HCD"))

                    ' DCNT is incremented before every array is extended to it, so index DCNT is
                    ' the new slot and all arrays keep the same upper bound.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    fd = ""
                    ' The record begins with two characters taken from index 5 of GetWareki on
                    ' NENDO, then four characters from index 5 of GetWarekiYM on TUKI. The
                    ' prefecture follows as two digits (1 → "01") and the insurer number as three
                    ' digits (32 → "032").
                    fd = fd & GetWareki(rs("tb1_NENDO")).Substring(5, 2)
                    fd = fd & GetWarekiYM(rs("tb1_TUKI")).Substring(5, 4)
                    fd = fd & Integer.Parse(rs("tb1_TCD")).ToString("00").ToString
                    fd = fd & Integer.Parse(保険者番号).ToString("000").ToString
                    fd = fd & "C "    '作成元識別(1)
                    fd = fd & "33"    '様式番号(2)
                    fd = fd & "1"     '連番(1)
                    ' Uses the date on the machine running the code, so the same data rerun on
                    ' another day produces a different record.
                    fd = fd & Date.Today().ToString("yyMMdd").ToString  '作成年月日(6)
                    ' Rows for HCD 1 to 299 or 999 dated on or after 2002-06-01 (compared as
                    ' yyyyMMdd strings) take their month from HIdukeWA with offset -3; every other
                    ' row uses -2. Example: HCD 150 in 2005 takes -3, while HCD 500, or any month
                    ' before June 2002, takes -2.
                    fd = fd & IIf(年月.ToString("yyyyMMdd").ToString >= "20020601" And
                                ((rs("tb1_HCD") >= 1 And rs("tb1_HCD") <= 299) Or rs("tb1_HCD") = 999), GetWarekiYM(HIdukeWA(rs("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(rs("tb1_TUKI"), -2, "M")).Substring(5, 4))
                    ' Takes DIV from 保険者マスタ for HCD 001 to 887; any other HCD gets a single space.
                    fd = fd & IIf(rs("tb1_HCD") >= "001" And rs("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & rs("tb1_TCD") & " and " & "HCD" & "=" & rs("tb1_HCD")), " ")
                    fd = fd & "             "  '被保険者の数(げた履きに含まれるもの)(13)
                    fd = fd & "             "  '被保険者の数(特例退職被保険者)(13)
                    fd = fd & "        "       '予備(8)
                    ' Each amount takes 13 characters: "0" for a zero or positive value or "-" for
                    ' a negative one, followed by the absolute value padded to 12 digits. Example:
                    ' 5000 → "0000000005000", -1234 → "-000000001234". A value with more than 12
                    ' digits lengthens the field and shifts every later field.
                    fd = fd & IIf((rs("tb1_G0C481") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0C481") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0C481") + 0)).ToString("000000000000").ToString) '諸給付費
                    fd = fd & IIf((rs("tb1_G0C482") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0C482") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0C482") + 0)).ToString("000000000000").ToString) '被保険者のための給付費
                    fd = fd & IIf((rs("tb1_G0C483") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0C483") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0C483") + 0)).ToString("000000000000").ToString) '退職被保険者等のための給付費
                    fd = fd & IIf((rs("tb1_G0C484") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0C484") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0C484") + 0)).ToString("000000000000").ToString) 'その他
                    fd = fd & IIf((rs("tb1_G0C485") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0C485") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0C485") + 0)).ToString("000000000000").ToString) '前期高齢者納付金等
                    fd = fd & IIf((rs("tb2_G0C486") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb2_G0C486") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb2_G0C486") + 0)).ToString("000000000000").ToString) '介護納付金等
                    fd = fd & IIf((rs("tb2_G0C487") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb2_G0C487") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb2_G0C487") + 0)).ToString("000000000000").ToString) '後期高齢者支援金等
                    fd = fd & IIf((rs("tb2_G0C488") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb2_G0C488") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb2_G0C488") + 0)).ToString("000000000000").ToString) '出産育児一時金等
                    fd = fd & IIf((rs("tb2_G0C489") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb2_G0C489") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb2_G0C489") + 0)).ToString("000000000000").ToString) '財政安定化支援事業_
                    fd = fd & IIf((rs("tb2_G0C490") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb2_G0C490") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb2_G0C490") + 0)).ToString("000000000000").ToString) '総報酬按分分等_
                    fd = fd & IIf((rs("tb2_G0C491") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb2_G0C491") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb2_G0C491") + 0)).ToString("000000000000").ToString) '_後期調整分（２号分）
                    fd = fd & IIf((rs("tb2_G0C492") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb2_G0C492") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb2_G0C492") + 0)).ToString("000000000000").ToString) '_後期精算
                    fd = fd & IIf((rs("tb2_G0C493") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb2_G0C493") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb2_G0C493") + 0)).ToString("000000000000").ToString) '_出産育児一時金等補助金
                    fd = fd & IIf((rs("tb2_G0C494") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb2_G0C494") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb2_G0C494") + 0)).ToString("000000000000").ToString) '_関係団体負担分_
                    fd = fd & IIf((rs("tb2_G0C495") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb2_G0C495") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb2_G0C495") + 0)).ToString("000000000000").ToString) '施設
                    If IsDBNull(年月) Then
                        keys1(DCNT) = 年_1.ToString("yyyy")
                    Else
                        ' Example: a TUKI in 2005 gives "2005".
                        keys1(DCNT) = 年月.ToString("yyyy")
                    End If
                    ' keys2 groups the insurer by HCD: 0 → "2C1", 999 → "2C2", 888 → "2C3",
                    ' anything else → "2C4". keys3 and keys4 repeat the padded prefecture and
                    ' insurer numbers used in the record.
                    keys2(DCNT) = IIf(rs("tb1_HCD") = 0, "2C1", IIf(rs("tb1_HCD") = 999, "2C2", IIf(rs("tb1_HCD") = 888, "2C3", "2C4")))
                    keys3(DCNT) = Integer.Parse(rs("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(保険者番号).ToString("000").ToString
                    keys5(DCNT) = "33"
                    ary(DCNT) = fd
                End While
            End If
        Catch ex As Exception
            ' The wrapped message is prefixed with the method name and keeps the original as
            ' InnerException. Rows appended before the failure stay in the arrays, and DCNT is not
            ' rolled back.
            Throw New Exception("DGCOS33 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure, so the reader is released even when a row fails to
            ' format.
            If rs IsNot Nothing Then rs.Dispose()
        End Try

        ' Also reached when the query returns no rows, in which case nothing is appended.
        DGCOS33 = True
    End Function

End Class
End Namespace
