' Reads GETUB02 rows for a TUKI range and one TCD, optionally narrowed to one HCD, and turns each
' row into a fixed-layout text record plus a set of sort keys. DGBOS29 and DGBOS30 run the same
' query and build the same record. They differ only in the code "29" or "30" written into the
' record and into keys5. Both append to the class arrays ary and keys0 through keys5 at index
' DCNT, which they increment but never reset, so calling one after the other accumulates the
' records of both. ToNumericCodeLiteral normalizes the code parameters before they are spliced
' into the SQL text, and lookups in 保険者マスタ go through Refer.
Imports System.Data.Odbc
Imports System.Globalization
Imports Microsoft.Reporting.WebForms
Namespace KLTAN13
Partial Public Class FPDCLASSg


    ''' <summary>
    ''' Parses the code as an Int32 allowing only surrounding whitespace and writes it back in
    ''' invariant form, so " 013 " becomes "13" and only digits reach the SQL. Empty, signed or
    ''' non-digit input throws FormatException, and values beyond Int32 throw OverflowException;
    ''' because the callers build their SQL before their Try, these escape without the method-name
    ''' prefix.
    ''' </summary>
    Private Function ToNumericCodeLiteral(ByVal value As String) As String
        Return Integer.Parse(value, NumberStyles.AllowLeadingWhite Or NumberStyles.AllowTrailingWhite, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture)
    End Function


    ''' <summary>
    ''' Appends one kind-29 record per matching row to ary and the key arrays. Returns True whenever
    ''' it completes; failures surface as exceptions, never as False.
    ''' </summary>
    Public Function DGBOS29(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim VLT_R As OdbcDataReader = Nothing
        Dim VLT_SQL As String = ""
        Dim VLT_MSG As String = ""

        ' Columns are aliased with a tb1_ prefix so the loop below reads them by name.
        VLT_SQL = "select "
        VLT_SQL &= " tb1.NENDO as tb1_NENDO"
        VLT_SQL &= ",tb1.TUKI as tb1_TUKI"
        VLT_SQL &= ",tb1.TCD as tb1_TCD"
        VLT_SQL &= ",tb1.HCD as tb1_HCD"
        VLT_SQL &= " from GETUB02 as tb1 "

        ' An empty HCD selects every HCD under the TCD. Both branches keep only rows whose TCD/HCD
        ' pair exists in 保険者マスタ and has G_FPD = 1 in 報告マスタ, with HCD outside 901 to 914 and NENDO
        ' on or after 2018/01/01; the TUKI bounds are quoted with apostrophes doubled.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            VLT_SQL &= " where " &
              " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" &
              "   and   tb1.TCD=" & ToNumericCodeLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) &
              " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
              " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')  " &
              " and tb1.NENDO >= '2018/01/01'"
        Else
            ' Same filter as above, plus an exact HCD match on the normalized code.
            VLT_SQL &= " where " &
              " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" &
              "   and   tb1.TCD=" & ToNumericCodeLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) &
              "   and   tb1.HCD=" & ToNumericCodeLiteral(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) &
              " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
              " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')  " &
              " and tb1.NENDO >= '2018/01/01'"
        End If


        Dim c As Boolean = False
        Try
            VLT_R = db.ExecuteSql2(VLT_SQL)
            If VLT_R.HasRows = True Then
                While VLT_R.Read
                    Dim w_seikyu_ym As Date = VLT_R("tb1_TUKI")
                    Dim w_nendo_ym As Date = VLT_R("tb1_NENDO")


                    ' An OLDHCD of "0" counts as none. When one exists it replaces HCD in the
                    ' record and keys4, while the DIV lookup and keys2 still use the row's own
                    ' HCD; for example HCD 123 with OLDHCD 45 is written as "045".
                    Dim strHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & VLT_R("tb1_TCD") & " and " & "HCD=" & VLT_R("tb1_HCD"))
                    If strHCD = "0" Then strHCD = ""
                    Dim wHCD As String = IIf(strHCD <> "", strHCD, VLT_R("tb1_HCD"))


                    ' ReDim Preserve grows all seven arrays by one slot per row so index DCNT is
                    ' valid; keys0 is resized but not assigned in this method.
                    DCNT = DCNT + 1
                    ReDim Preserve Me.ary(DCNT), keys0(DCNT), keys1(DCNT), keys2(DCNT), keys3(DCNT), keys4(DCNT), keys5(DCNT)


                    Dim w_new_cyuukei_row As String = ""

                    ' The record starts with 2 characters of GetWareki(NENDO) from offset 5, 4
                    ' characters of GetWarekiYM(TUKI) from offset 5, TCD as 2 digits and HCD as 3
                    ' digits; TCD 7 with HCD 45 gives "07045".
                    w_new_cyuukei_row &= "" & Me.GetWareki(VLT_R("tb1_NENDO")).Substring(5, 2)
                    w_new_cyuukei_row &= "" & Me.GetWarekiYM(VLT_R("tb1_TUKI")).Substring(5, 4)
                    w_new_cyuukei_row &= "" & Integer.Parse(VLT_R("tb1_TCD")).ToString("00").ToString
                    w_new_cyuukei_row &= "" & Integer.Parse(wHCD).ToString("000").ToString
                    ' Fixed fields follow: "B ", the kind code "29", "1", then today's date as
                    ' yyMMdd (6 characters).
                    w_new_cyuukei_row &= "B "
                    w_new_cyuukei_row &= "29"
                    w_new_cyuukei_row &= "1"
                    w_new_cyuukei_row &= "" & Date.Today.ToString("yyMMdd").ToString
                    ' The TUKI slice is written a second time in this later field.
                    w_new_cyuukei_row &= "" & Me.GetWarekiYM(VLT_R("tb1_TUKI")).Substring(5, 4)
                    ' IIf evaluates both branches, so the DIV lookup runs for every row. Its
                    ' result is written only when HCD compares between "001" and "887"; otherwise
                    ' a single space holds the position.
                    w_new_cyuukei_row &= IIf((VLT_R("tb1_HCD") >= "001" And VLT_R("tb1_HCD") <= "887"),
                        Refer("保険者マスタ", "DIV", "TCD=" & VLT_R("tb1_TCD") & " and " & "HCD" & "=" & VLT_R("tb1_HCD")), " ")
                    ' 34 characters of space filler, then fifteen 13-character zero fields (195
                    ' zeros).
                    w_new_cyuukei_row &= "             "
                    w_new_cyuukei_row &= "             "
                    w_new_cyuukei_row &= "        "
                    w_new_cyuukei_row &= "0000000000000"
                    w_new_cyuukei_row &= "0000000000000"
                    w_new_cyuukei_row &= "0000000000000"
                    w_new_cyuukei_row &= "0000000000000"
                    w_new_cyuukei_row &= "0000000000000"
                    w_new_cyuukei_row &= "0000000000000"
                    w_new_cyuukei_row &= "0000000000000"
                    w_new_cyuukei_row &= "0000000000000"
                    w_new_cyuukei_row &= "0000000000000"
                    w_new_cyuukei_row &= "0000000000000"
                    w_new_cyuukei_row &= "0000000000000"
                    w_new_cyuukei_row &= "0000000000000"
                    w_new_cyuukei_row &= "0000000000000"
                    w_new_cyuukei_row &= "0000000000000"
                    w_new_cyuukei_row &= "0000000000000"


                    ' keys1 receives the four-digit year of TUKI.
                    If IsDBNull(w_seikyu_ym) = True Then
                        Me.keys1(DCNT) = w_nendo_ym.ToString("yyyy")
                    Else
                        Me.keys1(DCNT) = w_seikyu_ym.ToString("yyyy")
                    End If
                    ' The first key character is "1" when TUKI falls in April or May of a
                    ' different year from NENDO, otherwise "2"; the last is 1 for HCD 0, 2 for
                    ' 999, 3 for 888, else 4. TUKI 2019/04 with NENDO 2018 and HCD 888 gives
                    ' "1B3"; TUKI 2019/06 with HCD 13 gives "2B4".
                    Me.keys2(DCNT) = IIf((w_seikyu_ym.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or w_seikyu_ym.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And w_nendo_ym.ToString("yyyyMMdd").ToString.Substring(0, 4) <> w_seikyu_ym.ToString("yyyyMMdd").ToString.Substring(0, 4),
                                    IIf(VLT_R("tb1_HCD") = 0, "1B1",
                                     IIf(VLT_R("tb1_HCD") = 999, "1B2",
                                      IIf(VLT_R("tb1_HCD") = 888, "1B3", "1B4"))),
                                    IIf(VLT_R("tb1_HCD") = 0, "2B1",
                                     IIf(VLT_R("tb1_HCD") = 999, "2B2",
                                      IIf(VLT_R("tb1_HCD") = 888, "2B3", "2B4"))))
                    ' keys3 and keys4 repeat the padded TCD and HCD (the OLDHCD when present)
                    ' exactly as they appear in the record.
                    Me.keys3(DCNT) = Integer.Parse(VLT_R("tb1_TCD")).ToString("00").ToString
                    Me.keys4(DCNT) = Integer.Parse(wHCD).ToString("000").ToString
                    Me.keys5(DCNT) = "29"

                    ' The record is stored at the same index as its keys, so ary and the key
                    ' arrays stay aligned.
                    ary(DCNT) = w_new_cyuukei_row

                End While
            End If
            ' Jumps past the handlers to the return; Finally still disposes the reader first.
            GoTo METHOD_EXIT_TRUE
        Catch oExcept As Exception
            ' Any failure during the query or the loop is rethrown with the method name prefixed
            ' and the original kept as the inner exception.
            Dim tmp = New Exception("DGBOS29 " & oExcept.Message, oExcept)
            Throw tmp
        Finally
            ' The reader is disposed on both success and failure.
            If VLT_R IsNot Nothing Then VLT_R.Dispose()
        End Try
METHOD_EXIT_TRUE:
        Return True
    End Function

    ''' <summary>
    ''' Identical to DGBOS29 in query, layout and keys, except that "30" is written as the kind code
    ''' in the record and in keys5.
    ''' </summary>
    Public Function DGBOS30(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim VLT_R As OdbcDataReader = Nothing
        Dim VLT_SQL As String = ""
        Dim VLT_MSG As String = ""


        VLT_SQL = "select "
        VLT_SQL &= " tb1.NENDO as tb1_NENDO"
        VLT_SQL &= ",tb1.TUKI as tb1_TUKI"
        VLT_SQL &= ",tb1.TCD as tb1_TCD"
        VLT_SQL &= ",tb1.HCD as tb1_HCD"
        VLT_SQL &= " from GETUB02 as tb1 "

        ' The branches match DGBOS29's: empty HCD means every HCD under the TCD, otherwise an
        ' exact normalized HCD match.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            VLT_SQL &= " where " &
                    " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" &
                    "   and   tb1.TCD=" & ToNumericCodeLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) &
                    " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                    " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                    " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')  " &
                    " and tb1.NENDO >= '2018/01/01'"
        Else
            VLT_SQL &= " where " &
                    " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" &
                    "   and   tb1.TCD=" & ToNumericCodeLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) &
                    "   and   tb1.HCD=" & ToNumericCodeLiteral(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) &
                    " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                    " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                    " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')  " &
                    " and tb1.NENDO >= '2018/01/01'"
        End If

        Dim c As Boolean = False
        Try
            VLT_R = db.ExecuteSql2(VLT_SQL)
            If VLT_R.HasRows = True Then
                While VLT_R.Read
                    Dim w_seikyu_ym As Date = VLT_R("tb1_TUKI")
                    Dim w_nendo_ym As Date = VLT_R("tb1_NENDO")


                    ' OLDHCD substitution works as in DGBOS29, including treating "0" as no old
                    ' code.
                    Dim strHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & VLT_R("tb1_TCD") & " and " & "HCD=" & VLT_R("tb1_HCD"))
                    If strHCD = "0" Then strHCD = ""
                    Dim wHCD As String = IIf(strHCD <> "", strHCD, VLT_R("tb1_HCD"))

                    ' Appends after whatever DGBOS29 or earlier calls left in the arrays.
                    DCNT = DCNT + 1
                    ReDim Preserve Me.ary(DCNT), keys0(DCNT), keys1(DCNT), keys2(DCNT), keys3(DCNT), keys4(DCNT), keys5(DCNT)


                    Dim w_new_cyuukei_row As String = ""

                    w_new_cyuukei_row &= "" & Me.GetWareki(VLT_R("tb1_NENDO")).Substring(5, 2)
                    w_new_cyuukei_row &= "" & Me.GetWarekiYM(VLT_R("tb1_TUKI")).Substring(5, 4)
                    w_new_cyuukei_row &= "" & Integer.Parse(VLT_R("tb1_TCD")).ToString("00").ToString
                    w_new_cyuukei_row &= "" & Integer.Parse(wHCD).ToString("000").ToString
                    w_new_cyuukei_row &= "B "
                    ' The kind code "30" is the only field of the record that differs from
                    ' DGBOS29.
                    w_new_cyuukei_row &= "30"
                    w_new_cyuukei_row &= "1"
                    w_new_cyuukei_row &= "" & Date.Today.ToString("yyMMdd").ToString
                    w_new_cyuukei_row &= "" & Me.GetWarekiYM(VLT_R("tb1_TUKI")).Substring(5, 4)
                    ' As in DGBOS29, Refer runs for every row even when a space is written.
                    w_new_cyuukei_row &= IIf((VLT_R("tb1_HCD") >= "001" And VLT_R("tb1_HCD") <= "887"),
                        Refer("保険者マスタ", "DIV", "TCD=" & VLT_R("tb1_TCD") & " and " & "HCD" & "=" & VLT_R("tb1_HCD")), " ")
                    w_new_cyuukei_row &= "             "
                    w_new_cyuukei_row &= "             "
                    w_new_cyuukei_row &= "        "
                    w_new_cyuukei_row &= "0000000000000"
                    w_new_cyuukei_row &= "0000000000000"
                    w_new_cyuukei_row &= "0000000000000"
                    w_new_cyuukei_row &= "0000000000000"
                    w_new_cyuukei_row &= "0000000000000"
                    w_new_cyuukei_row &= "0000000000000"
                    w_new_cyuukei_row &= "0000000000000"
                    w_new_cyuukei_row &= "0000000000000"
                    w_new_cyuukei_row &= "0000000000000"
                    w_new_cyuukei_row &= "0000000000000"
                    w_new_cyuukei_row &= "0000000000000"
                    w_new_cyuukei_row &= "0000000000000"
                    w_new_cyuukei_row &= "0000000000000"
                    w_new_cyuukei_row &= "0000000000000"
                    w_new_cyuukei_row &= "0000000000000"


                    If IsDBNull(w_seikyu_ym) = True Then
                        Me.keys1(DCNT) = w_nendo_ym.ToString("yyyy")
                    Else
                        Me.keys1(DCNT) = w_seikyu_ym.ToString("yyyy")
                    End If
                    ' Same "1"/"2" prefix and HCD suffix rules as DGBOS29, for example "2B1" for
                    ' HCD 0 outside April and May.
                    Me.keys2(DCNT) = IIf((w_seikyu_ym.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or w_seikyu_ym.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And w_nendo_ym.ToString("yyyyMMdd").ToString.Substring(0, 4) <> w_seikyu_ym.ToString("yyyyMMdd").ToString.Substring(0, 4),
                                  IIf(VLT_R("tb1_HCD") = 0, "1B1",
                                   IIf(VLT_R("tb1_HCD") = 999, "1B2",
                                    IIf(VLT_R("tb1_HCD") = 888, "1B3", "1B4"))),
                                  IIf(VLT_R("tb1_HCD") = 0, "2B1",
                                   IIf(VLT_R("tb1_HCD") = 999, "2B2",
                                    IIf(VLT_R("tb1_HCD") = 888, "2B3", "2B4"))))
                    Me.keys3(DCNT) = Integer.Parse(VLT_R("tb1_TCD")).ToString("00").ToString
                    Me.keys4(DCNT) = Integer.Parse(wHCD).ToString("000").ToString
                    ' keys5 carries the kind code so records of 29 and 30 remain distinguishable
                    ' after both calls fill the shared arrays.
                    Me.keys5(DCNT) = "30"

                    ary(DCNT) = w_new_cyuukei_row

                End While
            End If
            GoTo METHOD_EXIT_TRUE
        Catch oExcept As Exception
            ' Prefixes "DGBOS30 " so the caller can tell which builder failed.
            Dim tmp = New Exception("DGBOS30 " & oExcept.Message, oExcept)
            Throw tmp
        Finally
            If VLT_R IsNot Nothing Then VLT_R.Dispose()
        End Try
METHOD_EXIT_TRUE:
        Return True
    End Function

End Class
End Namespace
