' Builds fixed-width text records for the months between two bounds for one prefecture code, and
' optionally one insurer code, reading one row per month and insurer from GETUC05. Each row
' becomes a record with a header followed by fifteen signed 13-character amounts. The record is
' appended to the class-level array ary, and its sort keys go to keys1–keys5, all at index DCNT,
' which is shared state that grows across calls. The private helper checks and normalises numeric
' codes before they are written into the SQL text. Any failure is rethrown with the method name
' prefixed, so a normal return is always True.
Option Explicit On

Imports System
Imports Microsoft.VisualBasic


Imports System.Data.Odbc
Imports System.Globalization

Namespace KLTAN13
Partial Public Class FPDCLASSg

    Public Function DGCOS38(ByVal g開始年月 As String, ByVal g終了年月 As String,
                             ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim reader As OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim strWRITE As String = ""
        SQL = "select "
        SQL = SQL & " tb1.NENDO as tb1_NENDO"
        SQL = SQL & ",tb1.TUKI as tb1_TUKI"
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.G0C556 as tb1_G0C556"
        SQL = SQL & ",tb1.G0C557 as tb1_G0C557"
        SQL = SQL & ",tb1.G0C558 as tb1_G0C558"
        SQL = SQL & ",tb1.G0C559 as tb1_G0C559"
        SQL = SQL & ",tb1.G0C560 as tb1_G0C560"
        SQL = SQL & ",tb1.G0C561 as tb1_G0C561"
        SQL = SQL & ",tb1.G0C562 as tb1_G0C562"
        SQL = SQL & ",tb1.G0C563 as tb1_G0C563"
        SQL = SQL & ",tb1.G0C564 as tb1_G0C564"
        SQL = SQL & ",tb1.G0C565 as tb1_G0C565"
        SQL = SQL & ",tb1.G0C566 as tb1_G0C566"
        SQL = SQL & ",tb1.G0C567 as tb1_G0C567"
        SQL = SQL & ",tb1.G0C568 as tb1_G0C568"
        SQL = SQL & ",tb1.G0C569 as tb1_G0C569"
        SQL = SQL & ",tb1.G0C570 as tb1_G0C570"
        SQL = SQL & " from GETUC05 as tb1 "
        ' With no insurer code, every insurer in the prefecture qualifies except the listed HCD
        ' values; otherwise HCD is also pinned. Both branches require a row in 保険者マスタ and G_FPD =
        ' 1 in 報告マスタ. The month bounds have quotes doubled and are compared inclusively by
        ' BETWEEN.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL = SQL & " where " & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " & "  and " & "  tb1.TCD=" & DGCOS38ToIntegerLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & "" & " and " & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & " and " & "  (select G_FPD from 報告マスタ where " & " TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            SQL = SQL & " where " & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " & "  and " & "  tb1.TCD=" & DGCOS38ToIntegerLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & "" & "   and " & "  tb1.HCD=" & DGCOS38ToIntegerLiteral(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & "" & " and " & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & " and " & "  (select G_FPD from 報告マスタ where " & " TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        ' Stays False only until the reader has been drained; errors propagate as exceptions
        ' rather than as a False result.
        DGCOS38 = False
        Try
            reader = db.ExecuteSql2(SQL)
            If reader.HasRows = True Then
                While reader.Read()
                    ' CDate throws on a null or unparsable TUKI or NENDO, which aborts the whole
                    ' call through the Catch below.
                    Dim w年月 As Date = CDate(reader.Item("tb1_TUKI"))
                    Dim w年度 As Date = CDate(reader.Item("tb1_NENDO"))
                    ' A stored OLDHCD of "0" is treated as no old code, so the row's own HCD is
                    ' used as the insurer number.
                    Dim wHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & reader.Item("tb1_TCD") & " and " & "HCD=" & reader.Item("tb1_HCD"))
                    If wHCD = "0" Then
                        wHCD = ""
                    End If
                    Dim w保険者番号 As String = IIf(wHCD <> "", wHCD, reader.Item("tb1_HCD"))

                    ' DCNT is advanced before the arrays grow, so this row lands at the new DCNT.
                    ' Every array is resized to the same upper bound, keeping ary and the key
                    ' arrays index-aligned.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)      'KEY0書きかけ対応 2015/02/16
                    ReDim Preserve keys1(DCNT)      'KEY1
                    ReDim Preserve keys2(DCNT)      'KEY2
                    ReDim Preserve keys3(DCNT)      'KEY3
                    ReDim Preserve keys4(DCNT)      'KEY4
                    ReDim Preserve keys5(DCNT)      'KEY5

                    strWRITE = ""
                    ' Header layout: two characters from GetWareki (offset 5), four from
                    ' GetWarekiYM (offset 5), two-digit TCD, three-digit insurer, "C ", "38", "1",
                    ' then today as yyMMdd. For example, TCD 7 and insurer 12 give "07" and "012".
                    strWRITE = strWRITE & GetWareki(reader.Item("tb1_NENDO")).Substring(5, 2)
                    strWRITE = strWRITE & GetWarekiYM(reader.Item("tb1_TUKI")).Substring(5, 4)
                    strWRITE = strWRITE & Integer.Parse(reader.Item("tb1_TCD")).ToString("00").ToString
                    strWRITE = strWRITE & Integer.Parse(w保険者番号).ToString("000").ToString
                    strWRITE = strWRITE & "C "
                    strWRITE = strWRITE & "38"
                    strWRITE = strWRITE & "1"
                    strWRITE = strWRITE & Date.Today.ToString("yyMMdd").ToString

                    ' From the cutoff month on, for HCD 1–299 or 999, the creation month is taken
                    ' three months before TUKI; otherwise it is taken two months before. HCD is
                    ' compared numerically here through late binding.
                    strWRITE = strWRITE & IIf(w年月.ToString("yyyyMMdd").ToString >= "20020601" And (reader.Item("tb1_HCD") >= 1 And reader.Item("tb1_HCD") <= 299 Or reader.Item("tb1_HCD") = 999), GetWarekiYM(HIdukeWA(reader.Item("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(reader.Item("tb1_TUKI"), -2, "M")).Substring(5, 4))  '作成年月

                    ' HCD is compared as text here, so any code sorting between "001" and "887"
                    ' gets DIV from 保険者マスタ. Any other code gets a single space.
                    strWRITE = strWRITE & IIf(reader.Item("tb1_HCD") >= "001" And reader.Item("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & reader.Item("tb1_TCD") & " and " & "HCD" & "=" & reader.Item("tb1_HCD")), " ")
                    ' Three blank fields of 13, 13 and 8 spaces keep the later columns at fixed
                    ' offsets.
                    strWRITE = strWRITE & "             "                                    '保険者名
                    strWRITE = strWRITE & "             "                                    '保険者所在地
                    strWRITE = strWRITE & "        "                                         '作成年月日
                    ' Only in the single cutoff month, for HCD 1–299 or 999, are the first three
                    ' amounts written as thirteen zeros. Otherwise each amount is a sign character
                    ' plus 12 zero-padded digits of its absolute value, so -1234 becomes
                    ' "-000000001234" and 50 becomes "0000000000050".
                    strWRITE = strWRITE &
                        IIf(w年月.ToString("yyyyMMdd").ToString = "20080601" And (reader.Item("tb1_HCD") >= 1 And reader.Item("tb1_HCD") <= 299 Or reader.Item("tb1_HCD") = 999),
                        "0000000000000",
                        IIf((reader.Item("tb1_G0C556") + 0) >= 0,
                            "0" + Math.Abs(Decimal.Parse(reader.Item("tb1_G0C556") + 0)).ToString("000000000000").ToString,
                              "-" + Math.Abs(Decimal.Parse(reader.Item("tb1_G0C556") + 0)).ToString("000000000000").ToString))
                    strWRITE = strWRITE &
                        IIf(w年月.ToString("yyyyMMdd").ToString = "20080601" And (reader.Item("tb1_HCD") >= 1 And reader.Item("tb1_HCD") <= 299 Or reader.Item("tb1_HCD") = 999),
                        "0000000000000",
                        IIf((reader.Item("tb1_G0C557") + 0) >= 0,
                            "0" + Math.Abs(Decimal.Parse(reader.Item("tb1_G0C557") + 0)).ToString("000000000000").ToString,
                            "-" + Math.Abs(Decimal.Parse(reader.Item("tb1_G0C557") + 0)).ToString("000000000000").ToString))

                    strWRITE = strWRITE &
                         IIf(w年月.ToString("yyyyMMdd").ToString = "20080601" And (reader.Item("tb1_HCD") >= 1 And reader.Item("tb1_HCD") <= 299 Or reader.Item("tb1_HCD") = 999),
                         "0000000000000",
                         IIf((reader.Item("tb1_G0C558") + 0) >= 0,
                             "0" + Math.Abs(Decimal.Parse(reader.Item("tb1_G0C558") + 0)).ToString("000000000000").ToString,
                             "-" + Math.Abs(Decimal.Parse(reader.Item("tb1_G0C558") + 0)).ToString("000000000000").ToString))

                    ' From G0C559 onward there is no cutoff-month override; every amount uses the
                    ' same signed 13-character format.
                    strWRITE = strWRITE &
                        IIf((reader.Item("tb1_G0C559") + 0) >= 0,
                            "0" + Math.Abs(Decimal.Parse(reader.Item("tb1_G0C559") + 0)).ToString("000000000000").ToString,
                                 "-" + Math.Abs(Decimal.Parse(reader.Item("tb1_G0C559") + 0)).ToString("000000000000").ToString)

                    strWRITE = strWRITE &
                        IIf((reader.Item("tb1_G0C560") + 0) >= 0,
                            "0" + Math.Abs(Decimal.Parse(reader.Item("tb1_G0C560") + 0)).ToString("000000000000").ToString,
                            "-" + Math.Abs(Decimal.Parse(reader.Item("tb1_G0C560") + 0)).ToString("000000000000").ToString)

                    strWRITE = strWRITE &
                       IIf((reader.Item("tb1_G0C561") + 0) >= 0,
                           "0" + Math.Abs(Decimal.Parse(reader.Item("tb1_G0C561") + 0)).ToString("000000000000").ToString,
                           "-" + Math.Abs(Decimal.Parse(reader.Item("tb1_G0C561") + 0)).ToString("000000000000").ToString)

                    strWRITE = strWRITE &
                       IIf((reader.Item("tb1_G0C562") + 0) >= 0,
                           "0" + Math.Abs(Decimal.Parse(reader.Item("tb1_G0C562") + 0)).ToString("000000000000").ToString,
                           "-" + Math.Abs(Decimal.Parse(reader.Item("tb1_G0C562") + 0)).ToString("000000000000").ToString)

                    strWRITE = strWRITE &
                      IIf((reader.Item("tb1_G0C563") + 0) >= 0,
                          "0" + Math.Abs(Decimal.Parse(reader.Item("tb1_G0C563") + 0)).ToString("000000000000").ToString,
                          "-" + Math.Abs(Decimal.Parse(reader.Item("tb1_G0C563") + 0)).ToString("000000000000").ToString)

                    strWRITE = strWRITE &
                       IIf((reader.Item("tb1_G0C564") + 0) >= 0,
                           "0" + Math.Abs(Decimal.Parse(reader.Item("tb1_G0C564") + 0)).ToString("000000000000").ToString,
                           "-" + Math.Abs(Decimal.Parse(reader.Item("tb1_G0C564") + 0)).ToString("000000000000").ToString)

                    strWRITE = strWRITE &
                       IIf((reader.Item("tb1_G0C565") + 0) >= 0,
                           "0" + Math.Abs(Decimal.Parse(reader.Item("tb1_G0C565") + 0)).ToString("000000000000").ToString,
                           "-" + Math.Abs(Decimal.Parse(reader.Item("tb1_G0C565") + 0)).ToString("000000000000").ToString)

                    strWRITE = strWRITE &
                       IIf((reader.Item("tb1_G0C566") + 0) >= 0,
                           "0" + Math.Abs(Decimal.Parse(reader.Item("tb1_G0C566") + 0)).ToString("000000000000").ToString,
                           "-" + Math.Abs(Decimal.Parse(reader.Item("tb1_G0C566") + 0)).ToString("000000000000").ToString)

                    strWRITE = strWRITE &
                       IIf((reader.Item("tb1_G0C567") + 0) >= 0,
                           "0" + Math.Abs(Decimal.Parse(reader.Item("tb1_G0C567") + 0)).ToString("000000000000").ToString,
                           "-" + Math.Abs(Decimal.Parse(reader.Item("tb1_G0C567") + 0)).ToString("000000000000").ToString)

                    strWRITE = strWRITE &
                       IIf((reader.Item("tb1_G0C568") + 0) >= 0,
                           "0" + Math.Abs(Decimal.Parse(reader.Item("tb1_G0C568") + 0)).ToString("000000000000").ToString,
                           "-" + Math.Abs(Decimal.Parse(reader.Item("tb1_G0C568") + 0)).ToString("000000000000").ToString)

                    strWRITE = strWRITE &
                        IIf((reader.Item("tb1_G0C569") + 0) >= 0,
                            "0" + Math.Abs(Decimal.Parse(reader.Item("tb1_G0C569") + 0)).ToString("000000000000").ToString,
                            "-" + Math.Abs(Decimal.Parse(reader.Item("tb1_G0C569") + 0)).ToString("000000000000").ToString)

                    strWRITE = strWRITE &
                      IIf((reader.Item("tb1_G0C570") + 0) >= 0,
                          "0" + Math.Abs(Decimal.Parse(reader.Item("tb1_G0C570") + 0)).ToString("000000000000").ToString,
                          "-" + Math.Abs(Decimal.Parse(reader.Item("tb1_G0C570") + 0)).ToString("000000000000").ToString)

                    ' The key fields mirror the header: a four-digit year, a scheme code, a
                    ' two-digit prefecture, a three-digit insurer and the fixed section "38".
                    If IsDBNull(w年月) Then
                        keys1(DCNT) = w年度.ToString("yyyy")        '対象年度
                    Else
                        keys1(DCNT) = w年月.ToString("yyyy")         '対象年度
                    End If
                    ' HCD 0 maps to "2C1", 999 to "2C2" and 888 to "2C3", and every other code
                    ' maps to "2C4".
                    keys2(DCNT) = IIf(reader.Item("tb1_HCD") = 0, "2C1",
                                      IIf(reader.Item("tb1_HCD") = 999, "2C2",
                                          IIf(reader.Item("tb1_HCD") = 888, "2C3", "2C4"))) '制度種類
                    keys3(DCNT) = Integer.Parse(reader.Item("tb1_TCD")).ToString("00").ToString         '都道府県番号
                    keys4(DCNT) = Integer.Parse(w保険者番号).ToString("000").ToString       '保険者番号
                    keys5(DCNT) = "38"                                                   '区分
                    ' The finished record shares its index with its keys, so the consumers of ary
                    ' and keys* can pair them by position.
                    ary(DCNT) = strWRITE

                End While
            End If
            ' The jump leaves the Try, so the Finally block disposes the reader before the result
            ' is set to True.
            GoTo RTN
        Catch ex As Exception
            ' The original exception is kept as InnerException, and the message is prefixed so the
            ' failing record type can be identified.
            Throw New Exception("DGCOS38 " + ex.Message, ex)
        Finally
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
        End Try
RTN:
        ' Reached both when rows were found and when none matched, so an empty result still
        ' returns True without changing DCNT.
        DGCOS38 = True
    End Function

    ''' <summary>
    ''' Parses with invariant culture and NumberStyles.Integer, which allows surrounding whitespace
    ''' and a leading sign, and returns plain digits. For example, " 07" becomes "7". Empty or
    ''' non-numeric input throws before any query runs. This is why the empty insurer code is routed
    ''' to the branch that never parses it.
    ''' </summary>
    Private Shared Function DGCOS38ToIntegerLiteral(ByVal value As String) As String
        Return Long.Parse(value, NumberStyles.Integer, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture)
    End Function
End Class
End Namespace
