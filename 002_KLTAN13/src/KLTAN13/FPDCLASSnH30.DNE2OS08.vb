' Builds the E2-08 fixed-width text records for one prefecture over a range of years. One query
' against NENE2 selects the qualifying insurer rows, and each row becomes one line appended to the
' shared ary array, with its sort keys in keys1 to keys5 at the same index. Before the year bounds
' and the prefecture and insurer numbers go into the SQL text, ToSqlTextLiteral escapes the years
' and ToSqlNumberLiteral checks the numbers. DCNT is the running count that both picks the new
' slot and sizes the arrays, so entries already held are kept. Any failure is rethrown with the
' method name prefixed.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30


#Region "E2-08 児童関係"

    ''' <summary>
    ''' Returns True once every matching row is appended, and also when nothing matched; errors come
    ''' back as exceptions, because the False set before the Try is only replaced after the loop.
    ''' </summary>
    Public Function DNE2OS08(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' Starts as Nothing so the Finally block can tell whether the query ever produced a
        ' reader.
        Dim reader As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim Line As String = ""

        '------------------------------------------------------------
        'E2-08 児童関係
        '    NENE2.N0E106 療養給付費　　　　　
        '    NENE2.N0E107 療養費
        '    NENE2.N0E108 訪問看護療養費
        '    NENE2.N0E109 移送費
        '    NENE2.N0E110 審査支払手数料　　　
        'SPVの保険者から取得
        '------------------------------------------------------------
        sql = "select "
        ' NENDO, TCD and HCD come first because they feed the record header, the lookups and the
        ' sort keys.
        sql += " tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"

        sql += ",tb1.N0E106 as tb1_N0E106"
        sql += ",tb1.N0E107 as tb1_N0E107"
        sql += ",tb1.N0E108 as tb1_N0E108"
        sql += ",tb1.N0E109 as tb1_N0E109"
        sql += ",tb1.N0E110 as tb1_N0E110"

        ' N0E111 to N0E120 are selected beyond the five items listed above and fill fields F18 to
        ' F27.
        sql += ",tb1.N0E111 as tb1_N0E111"
        sql += ",tb1.N0E112 as tb1_N0E112"
        sql += ",tb1.N0E113 as tb1_N0E113"
        sql += ",tb1.N0E114 as tb1_N0E114"
        sql += ",tb1.N0E115 as tb1_N0E115"
        sql += ",tb1.N0E116 as tb1_N0E116"
        sql += ",tb1.N0E117 as tb1_N0E117"
        sql += ",tb1.N0E118 as tb1_N0E118"
        sql += ",tb1.N0E119 as tb1_N0E119"
        sql += ",tb1.N0E120 as tb1_N0E120"

        ' TUKI may be NULL; the loop checks for that before converting it.
        sql += ",tb1.TUKI As tb1_TUKI"
        sql += " from NENE2 as tb1 "

        ' An empty insurer number selects every insurer of the prefecture, otherwise only that
        ' one. Both branches also require a 保険者マスタ entry, a 報告マスタ row whose N_FPD is 1, and an HCD
        ' outside 901 to 914. A missing 報告マスタ row yields NULL, which drops the row.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql += " where " _
                 & " tb1.NENDO between '" & ToSqlTextLiteral(g開始年度) & "' and '" & ToSqlTextLiteral(g終了年度) & "' " _
                 & "  and " _
                 & "  tb1.TCD=" & ToSqlNumberLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString(), "gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ") & " " _
                 & "and " _
                 & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                 & " and " _
                 & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                 & " and   HCD=tb1.HCD)=1" _
                 & " and " _
                 & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            sql += " where " _
                 & " tb1.NENDO between '" & ToSqlTextLiteral(g開始年度) & "' and '" & ToSqlTextLiteral(g終了年度) & "' " _
                 & "  and " _
                 & "  tb1.TCD=" & ToSqlNumberLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString(), "gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ") & " " _
                 & "  and " _
                 & "  tb1.HCD=" & ToSqlNumberLiteral(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString(), "gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ") & " " _
                 & "and " _
                 & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                 & " and " _
                 & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                 & " and   HCD=tb1.HCD)=1" _
                 & " and " _
                 & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If


        'レコードの出力

        DNE2OS08 = False

        ' The reader is disposed in Finally on both success and failure.
        Try
            '検索結果を取得
            reader = db.ExecuteSql2(sql, -1)

            ' With no rows nothing is appended and DCNT is left unchanged.
            If reader.HasRows = True Then
                '集計データ出力

                While reader.Read = True
                    ' Keeps the default DateTime when TUKI is NULL, which the key step later tests
                    ' to fall back to NENDO.
                    Dim SUM_F7 As DateTime = New DateTime()
                    If Not IsDBNull(reader("tb1_TUKI")) Then
                        SUM_F7 = CDate(reader("tb1_TUKI"))
                    End If

                    ' A NULL or non-date NENDO makes CDate throw, and the Catch below rewraps that
                    ' error.
                    Dim SUM_F6 As DateTime = CDate(reader("tb1_NENDO"))

                    '保険者番号
                    Dim HCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & reader("tb1_TCD") & " and " & "HCD=" & reader("tb1_HCD"))
                    ' A lookup result of "0" counts as no old number, so sHCD falls back to the
                    ' row's own HCD. For example, OLDHCD "0" with HCD 7 gives sHCD 7, written as
                    ' "007".
                    If HCD = "0" Then
                        HCD = ""
                    End If
                    Dim sHCD As String = IIf(HCD <> "", HCD, reader("tb1_HCD"))

                    ' Incremented before the ReDim so DCNT is the new top index; ReDim Preserve to
                    ' DCNT keeps every earlier element.
                    DCNT = DCNT + 1

                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    '--------------------------------------------------------------
                    'E2-08　児童関係　レコード出力
                    '--------------------------------------------------------------

                    Line = ""
                    '保険者番号？="F1"
                    Line += GetWareki(reader("tb1_NENDO")).Substring(5, 2)
                    ' The header is fixed width: two characters taken from the GetWareki text,
                    ' "0000", a two-digit prefecture (1 becomes "01") and a three-digit insurer (7
                    ' becomes "007"), followed by the constants below.
                    Line += "0000"
                    '都道府県番号="F2"
                    Line += Integer.Parse(reader("tb1_TCD")).ToString("00").ToString
                    '保険者番号../制度区分は　82（国民健康保険)
                    Line += Integer.Parse(sHCD).ToString("000").ToString

                    Line += "E2"
                    Line += "08"
                    Line += "2"
                    ' Today's date, not the data year, is stamped here, so a rerun on another day
                    ' changes every line.
                    Line += DateTime.Today.ToString("yyMMdd").ToString
                    ' After this "0000" comes the F8 digit: "0" for HCD 0, 888 or 999, otherwise
                    ' the DIV value from 保険者マスタ. IIf evaluates both branches, so that lookup runs
                    ' for every row.
                    Line += "0000"

                    '分母データ区分="F8"
                    Line &= IIf(reader("tb1_HCD") = 0 Or reader("tb1_HCD") = 888 Or reader("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & reader("tb1_TCD") & " And " & "HCD" & "=" & reader("tb1_HCD")) + 0).ToString("0").ToString)

                    ' These 13, 13 and 8 spaces leave the count, insured-person and month fields
                    ' empty at their fixed widths.
                    Line += "             "   '件数
                    Line += "             "   '被保険者数
                    ' Each amount after these blanks takes 13 characters: "0" for zero or positive
                    ' or "-" for negative, then the absolute value in 12 zero-padded digits. For
                    ' example, 1234 gives "0000000001234" and -50 gives "-000000000050". F20 to
                    ' F23 are multiplied by 100 first, so 12.34 becomes "0000000001234".
                    Line += "        "        '集計年月

                    '療養給付費                                                                "F13"
                    Line &= IIf(reader("tb1_N0E106") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0E106"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0E106"))).ToString("000000000000"))
                    '療養費                                                                    "F14"
                    Line &= IIf(reader("tb1_N0E107") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0E107"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0E107"))).ToString("000000000000"))
                    '訪問看護療養費                                                            "F15"
                    Line &= IIf(reader("tb1_N0E108") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0E108"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0E108"))).ToString("000000000000"))
                    '移送費                                                                    "F16"
                    Line &= IIf(reader("tb1_N0E109") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0E109"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0E109"))).ToString("000000000000"))
                    '審査支払手数料                                                            "F17"
                    Line &= IIf(reader("tb1_N0E110") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0E110"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0E110"))).ToString("000000000000"))

                    '高額療養費                                                                "F18"
                    Line &= IIf(reader("tb1_N0E111") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0E111"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0E111"))).ToString("000000000000"))

                    '国民健康保険法第74条により高額療養費に充てた
                    '一部負担金等の額                                                          "F19"
                    Line &= IIf(reader("tb1_N0E112") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0E112"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0E112"))).ToString("000000000000"))

                    '高額介護合算療養費                                                        "F20"
                    Line &= IIf(reader("tb1_N0E113") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0E113") * 100)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0E113") * 100)).ToString("000000000000"))

                    '高額介護合算療養費に充てた
                    '一部負担金等の額                                                          "F21"
                    Line &= IIf(reader("tb1_N0E114") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0E114") * 100)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0E114") * 100)).ToString("000000000000"))

                    '特別療養費                                                                "F22"
                    Line &= IIf(reader("tb1_N0E115") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0E115") * 100)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0E115") * 100)).ToString("000000000000"))

                    '特別療養費に充てた
                    '一部負担金等の額                                                          "F23"
                    Line &= IIf(reader("tb1_N0E116") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0E116") * 100)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0E116") * 100)).ToString("000000000000"))

                    '出産育児一時金                                                            "F24"
                    Line &= IIf(reader("tb1_N0E117") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0E117"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0E117"))).ToString("000000000000"))

                    '葬祭費                                                                    "F25"
                    Line &= IIf(reader("tb1_N0E118") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0E118"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0E118"))).ToString("000000000000"))

                    '高額医療費共同事業医療費拠出金                                            "F26"
                    Line &= IIf(reader("tb1_N0E119") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0E119"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0E119"))).ToString("000000000000"))

                    '保険財政共同安定化事業拠出金                                              "F27"
                    Line &= IIf(reader("tb1_N0E120") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0E120"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0E120"))).ToString("000000000000"))

                    ' Both dates are read from each row, so every record from this call
                    ' gets its own row's year key. TUKI is used when present, otherwise NENDO.
                    If SUM_F7 = Nothing Then
                        ' A default DateTime compares equal to Nothing, which is how a NULL TUKI
                        ' reaches this branch.
                        keys1(DCNT) = SUM_F6.ToString("yyyy")
                    Else
                        keys1(DCNT) = SUM_F7.ToString("yyyy")
                    End If
                    ' keys2 and keys5 are the same for every record of this method, while keys3
                    ' and keys4 repeat the padded prefecture and insurer numbers written into the
                    ' header.
                    keys2(DCNT) = "252"
                    keys3(DCNT) = Integer.Parse(reader("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(sHCD).ToString("000").ToString
                    keys5(DCNT) = "08"

                    ' Stored at the same index as its keys, so ary and keys1 to keys5 stay aligned
                    ' by DCNT.
                    ary(DCNT) = Line

                End While

            End If

        Catch ex As Exception
            ' Keeps the original exception as the inner exception and prefixes the method name to
            ' its message.
            Throw New Exception("DNE2OS08 " & ex.Message, ex)
        Finally
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
        End Try

        ' Reached only when the query and every row's formatting succeeded.
        DNE2OS08 = True

    End Function

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal, so O'Neil
    ''' becomes O''Neil. Nothing becomes an empty string, which leaves that year bound empty.
    ''' </summary>
    Private Shared Function ToSqlTextLiteral(ByVal value As String) As String
        If value Is Nothing Then
            Return ""
        End If
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Accepts only text that parses as a Long in the invariant culture. The Integer style allows
    ''' surrounding spaces and a leading sign, and the result is the trimmed original text, not the
    ''' parsed number: " 13 " gives "13" and "+13" stays "+13". Anything else, an empty string
    ''' included, throws ArgumentException naming the parameter.
    ''' </summary>
    Private Shared Function ToSqlNumberLiteral(ByVal value As String, ByVal name As String) As String
        Dim n As Long
        If Not Long.TryParse(value, Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture, n) Then
            Throw New ArgumentException("数値ではありません: " & name, name)
        End If
        Return value.Trim()
    End Function

#End Region

End Class
End Namespace
