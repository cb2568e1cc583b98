' Builds fixed-width text records from rows of the NENC04 table for one prefecture code and,
' optionally, one insurer code, and adds them to the class's arrays. DNCOS22 builds a SELECT
' statement, reads the rows through db.ExecuteSql2, looks up insurer values with Refer and formats
' the year with GetWareki. DCNT, ary and keys0 to keys5 belong to the class, so each call adds
' entries after those left by earlier calls instead of replacing them.
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports System.Math
Imports Microsoft.Office.Interop
Namespace KLTAN13
Partial Public Class FPDCLASSnH30
    ''' <summary>
    ''' The year bounds are compared as quoted strings. The prefecture and insurer codes go through
    ''' Val, so "13" becomes 13 and non-numeric text becomes 0. An empty insurer code selects every
    ''' eligible insurer in the prefecture.
    ''' </summary>
    Public Function DNCOS22(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                      ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim dr As OdbcDataReader = Nothing

        'データリード文
        Dim SelSQL As String = ""
        ' wk is reused for every row and reset before each record is built.
        Dim wk As String = ""
        SelSQL = "select "
        SelSQL += " tb1.NENDO as tb1_NENDO"
        SelSQL += ",tb1.TCD as tb1_TCD"
        SelSQL += ",tb1.HCD as tb1_HCD"
        SelSQL += ",tb1.N0C316 as tb1_N0C316"
        SelSQL += ",tb1.N0C317 as tb1_N0C317"
        SelSQL += ",tb1.N0C318 as tb1_N0C318"
        SelSQL += ",tb1.N0C319 as tb1_N0C319"
        SelSQL += ",tb1.N0C320 as tb1_N0C320"
        SelSQL += ",tb1.N0C321 as tb1_N0C321"
        SelSQL += ",tb1.N0C322 as tb1_N0C322"
        SelSQL += ",tb1.N0C323 as tb1_N0C323"
        SelSQL += ",tb1.N0C324 as tb1_N0C324"
        SelSQL += ",tb1.N0C325 as tb1_N0C325"
        SelSQL += ",tb1.N0C326 as tb1_N0C326"
        SelSQL += ",tb1.N0C327 as tb1_N0C327"
        SelSQL += ",tb1.N0C328 as tb1_N0C328"
        SelSQL += ",tb1.N0C329 as tb1_N0C329"
        SelSQL += ",tb1.N0C330 as tb1_N0C330"
        SelSQL += ",tb1.TUKI As tb1_TUKI"
        SelSQL += " from NENC04 as tb1 "
        ' Both branches share the same rules: the insurer must exist in 保険者マスタ for the same TCD,
        ' its 報告マスタ row must have N_FPD = 1, and HCD 901 through 914 are excluded. Any change to
        ' one branch must be copied to the other.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SelSQL += " where " & _
                " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " & _
                "  and " & _
                "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & _
                " and  " & _
                " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  " & _
                "and  " & _
                " (select N_FPD from 報告マスタ where TCD=tb1.TCD " & _
                "  and " & _
                "  HCD=tb1.HCD)=1 and " & _
                 " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and " & _
                 "tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and " & _
                    "tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and " & _
                 "tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and " & _
                    "tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' This branch adds only the tb1.HCD equality, so it returns at most the rows of the
            ' single requested insurer.
            SelSQL += " where " & _
                " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " & _
                "  and " & _
                "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " " & _
                "  and  " & _
                " tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & _
                " and  " & _
                " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  " & _
                "and  " & _
                " (select N_FPD from 報告マスタ where TCD=tb1.TCD " & _
                "  and " & _
                "  HCD=tb1.HCD)=1 and " & _
                   " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and " & _
                 "tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and " & _
                    "tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and " & _
                 "tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and " & _
                    "tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' The function returns True or throws. The False set here is replaced before any normal
        ' return.
        DNCOS22 = False
        Try
            dr = db.ExecuteSql2(SelSQL, -1)
            If dr.HasRows Then
                Do Until dr.Read = False
                    ' New Date(0) is 1/1/0001, the value tested further down to tell a missing
                    ' TUKI apart from a real date.
                    Dim 年月日 As Date = New Date(0)
                    If IsDBNull(dr("tb1_TUKI")) = False Then
                        年月日 = dr("tb1_TUKI")
                    End If
                    Dim 年度 As Date = dr("tb1_NENDO")
                    ' An OLDHCD of "0" is treated the same as no old code. The current HCD is then
                    ' used in the record and in keys4.
                    Dim 保険者コード As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    If 保険者コード = "0" Then
                        保険者コード = ""
                    End If

                    Dim wk保険者コード As String = IIf(保険者コード <> "", 保険者コード, dr("tb1_HCD"))

                    '共済分のデータを作成
                    DCNT = DCNT + 1
                    ' DCNT is incremented first and then used as the index, so each row's record
                    ' and keys share that one slot in all seven arrays. keys0 is resized here but
                    ' never assigned.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' Fixed record layout: two characters from GetWareki starting at index 5,
                    ' "0000", two-digit TCD, three-digit insurer code, "C ", "22", "2", today's
                    ' date as yyMMdd, "0000" and one DIV digit. After that come 34 spaces and
                    ' fifteen 13-character amounts. When DIV and the insurer code fit their
                    ' widths, the record is 61 + 15 × 13 = 256 characters.
                    wk = ""
                    wk += GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    wk += "0000"
                    wk += Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    ' Integer.Parse pads the code to three digits, so "7" becomes "007". A code
                    ' longer than three digits widens the record and moves every later field.
                    wk += Integer.Parse(wk保険者コード).ToString("000").ToString
                    wk += "C "
                    wk += "22"
                    wk += "2"
                    wk += DateTime.Today.ToString("yyMMdd").ToString
                    wk += "0000"
                    ' HCD 0, 888 and 999 get "0" here, and every other insurer gets its DIV value
                    ' from 保険者マスタ. IIf evaluates both arguments, so the Refer lookup and CDbl
                    ' conversion run for every row, including rows where "0" is chosen.
                    wk += _
                        IIf(dr("tb1_HCD") = 0 Or dr("tb1_HCD") = 888 Or dr("tb1_HCD") = 999, _
                            "0", _
                            (CDbl(Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD"))) + 0).ToString("0").ToString)
                    ' These three blocks add 13 + 13 + 8 = 34 blank characters before the amounts
                    ' begin.
                    wk += "             "
                    wk += "             "
                    wk += "        "
                    ' Each amount takes 13 characters: a sign character and 12 zero-padded digits
                    ' of the absolute value. The sign is "0" for zero or positive and "-" for
                    ' negative, so 500 gives "0000000000500" and -1234 gives "-000000001234". The
                    ' same pattern repeats for N0C317 through N0C330.
                    wk += _
                        IIf(dr("tb1_N0C316") + 0 >= 0, _
                            "0" & Abs(Decimal.Parse(dr("tb1_N0C316") + 0)).ToString("000000000000"), _
                            "-" & Abs(Decimal.Parse(dr("tb1_N0C316") + 0)).ToString("000000000000"))
                    wk += _
                        IIf(dr("tb1_N0C317") + 0 >= 0, _
                            "0" & Abs(Decimal.Parse(dr("tb1_N0C317") + 0)).ToString("000000000000"), _
                            "-" & Abs(Decimal.Parse(dr("tb1_N0C317") + 0)).ToString("000000000000"))
                    wk += _
                        IIf(dr("tb1_N0C318") + 0 >= 0, _
                            "0" & Abs(Decimal.Parse(dr("tb1_N0C318") + 0)).ToString("000000000000"), _
                            "-" & Abs(Decimal.Parse(dr("tb1_N0C318") + 0)).ToString("000000000000"))
                    wk += _
                        IIf(dr("tb1_N0C319") + 0 >= 0, _
                            "0" & Abs(Decimal.Parse(dr("tb1_N0C319") + 0)).ToString("000000000000"), _
                            "-" & Abs(Decimal.Parse(dr("tb1_N0C319") + 0)).ToString("000000000000"))
                    wk += _
                        IIf(dr("tb1_N0C320") + 0 >= 0, _
                            "0" & Abs(Decimal.Parse(dr("tb1_N0C320") + 0)).ToString("000000000000"), _
                            "-" & Abs(Decimal.Parse(dr("tb1_N0C320") + 0)).ToString("000000000000"))
                    wk += _
                        IIf(dr("tb1_N0C321") + 0 >= 0, _
                            "0" & Abs(Decimal.Parse(dr("tb1_N0C321") + 0)).ToString("000000000000"), _
                            "-" & Abs(Decimal.Parse(dr("tb1_N0C321") + 0)).ToString("000000000000"))
                    wk += _
                        IIf(dr("tb1_N0C322") + 0 >= 0, _
                            "0" & Abs(Decimal.Parse(dr("tb1_N0C322") + 0)).ToString("000000000000"), _
                            "-" & Abs(Decimal.Parse(dr("tb1_N0C322") + 0)).ToString("000000000000"))
                    wk += _
                        IIf(dr("tb1_N0C323") + 0 >= 0, _
                            "0" & Abs(Decimal.Parse(dr("tb1_N0C323") + 0)).ToString("000000000000"), _
                            "-" & Abs(Decimal.Parse(dr("tb1_N0C323") + 0)).ToString("000000000000"))
                    wk += _
                        IIf(dr("tb1_N0C324") + 0 >= 0, _
                            "0" & Abs(Decimal.Parse(dr("tb1_N0C324") + 0)).ToString("000000000000"), _
                            "-" & Abs(Decimal.Parse(dr("tb1_N0C324") + 0)).ToString("000000000000"))
                    wk += _
                        IIf(dr("tb1_N0C325") + 0 >= 0, _
                            "0" & Abs(Decimal.Parse(dr("tb1_N0C325") + 0)).ToString("000000000000"), _
                            "-" & Abs(Decimal.Parse(dr("tb1_N0C325") + 0)).ToString("000000000000"))
                    wk += _
                        IIf(dr("tb1_N0C326") + 0 >= 0, _
                            "0" & Abs(Decimal.Parse(dr("tb1_N0C326") + 0)).ToString("000000000000"), _
                            "-" & Abs(Decimal.Parse(dr("tb1_N0C326") + 0)).ToString("000000000000"))
                    wk += _
                        IIf(dr("tb1_N0C327") + 0 >= 0, _
                            "0" & Abs(Decimal.Parse(dr("tb1_N0C327") + 0)).ToString("000000000000"), _
                            "-" & Abs(Decimal.Parse(dr("tb1_N0C327") + 0)).ToString("000000000000"))
                    wk += _
                        IIf(dr("tb1_N0C328") + 0 >= 0, _
                            "0" & Abs(Decimal.Parse(dr("tb1_N0C328") + 0)).ToString("000000000000"), _
                            "-" & Abs(Decimal.Parse(dr("tb1_N0C328") + 0)).ToString("000000000000"))
                    wk += _
                        IIf(dr("tb1_N0C329") + 0 >= 0, _
                            "0" & Abs(Decimal.Parse(dr("tb1_N0C329") + 0)).ToString("000000000000"), _
                            "-" & Abs(Decimal.Parse(dr("tb1_N0C329") + 0)).ToString("000000000000"))
                    wk += _
                        IIf(dr("tb1_N0C330") + 0 >= 0, _
                            "0" & Abs(Decimal.Parse(dr("tb1_N0C330") + 0)).ToString("000000000000"), _
                            "-" & Abs(Decimal.Parse(dr("tb1_N0C330") + 0)).ToString("000000000000"))

                    ' When TUKI is null, the sentinel date is still in place, so the year of NENDO
                    ' is used as the key instead.
                    If 年月日 = #1/1/0001# Then
                        keys1(DCNT) = 年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = 年月日.ToString("yyyy")
                    End If
                    ' HCD 0 maps to "131", 999 to "132", 888 to "133", and any other insurer to
                    ' "231".
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "131", _
                                      IIf(dr("tb1_HCD") = 999, "132", _
                                          IIf(dr("tb1_HCD") = 888, "133", "231")))
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(wk保険者コード).ToString("000").ToString
                    ' keys5 holds the same "22" that is written into the record body.
                    keys5(DCNT) = "22"
                    ary(DCNT) = wk
                Loop
            End If
            ' Success jumps past the Catch. The Finally block still disposes the reader before
            ' Exitpath sets the result.
            GoTo Exitpath
        Catch ex As Exception
            ' Any failure, including a parse error on a row, is rethrown with "DNCOS22 " before
            ' the message and the original as inner exception. Rows already added to the arrays
            ' before the failure stay there.
            Throw New Exception("DNCOS22 " & ex.Message, ex)
        Finally
            ' dr stays Nothing if ExecuteSql2 throws, so this check prevents a second exception
            ' inside Finally.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
Exitpath:
        ' This is reached both when rows were read and when the query returned none. Zero rows
        ' still returns True and leaves DCNT unchanged.
        DNCOS22 = True
    End Function

End Class
End Namespace
