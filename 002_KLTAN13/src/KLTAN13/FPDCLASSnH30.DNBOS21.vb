' Turns NENB02 rows into fixed-width text records for a range of NENDO values and one TCD,
' optionally narrowed to a single HCD. DNBOS21 builds and runs the query, then takes each row in
' turn. For each row it looks up 保険者マスタ for an old insurer code and a DIV value, and formats a
' record from the 15 N0B3xx amounts. Each record goes into the class-level array ary at the index
' held in the shared counter DCNT. The five key arrays keys1 to keys5 are filled at the same
' index, and all of them, keys0 included, are grown together.
Imports KLTAN13.CmnGengou

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Returns True after every selected row has been appended to the shared arrays. Failures
    ''' surface as an exception whose message is prefixed with "DNBOS21 ".
    ''' </summary>
    Function DNBOS21(ByVal g開始年度 As String,
                    ByVal g終了年度 As String,
                     gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                     gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim dr As System.Data.Odbc.OdbcDataReader = Nothing
        Dim SQLtext As String = ""
        Dim W_DAT As String = ""

        ' The select list aliases every column with a tb1_ prefix, and the loop below reads the
        ' fields by those aliases.
        SQLtext = "select "
        SQLtext += " tb1.NENDO as tb1_NENDO"
        SQLtext += ",tb1.TCD as tb1_TCD"
        SQLtext += ",tb1.HCD as tb1_HCD"
        SQLtext += ",tb1.N0B301 as tb1_N0B301"
        SQLtext += ",tb1.N0B302 as tb1_N0B302"
        SQLtext += ",tb1.N0B303 as tb1_N0B303"
        SQLtext += ",tb1.N0B304 as tb1_N0B304"
        SQLtext += ",tb1.N0B305 as tb1_N0B305"
        SQLtext += ",tb1.N0B306 as tb1_N0B306"
        SQLtext += ",tb1.N0B307 as tb1_N0B307"
        SQLtext += ",tb1.N0B308 as tb1_N0B308"
        SQLtext += ",tb1.N0B309 as tb1_N0B309"
        SQLtext += ",tb1.N0B310 as tb1_N0B310"
        SQLtext += ",tb1.N0B311 as tb1_N0B311"
        SQLtext += ",tb1.N0B312 as tb1_N0B312"
        SQLtext += ",tb1.N0B313 as tb1_N0B313"
        SQLtext += ",tb1.N0B314 as tb1_N0B314"
        SQLtext += ",tb1.N0B315 as tb1_N0B315"
        SQLtext += ",tb1.TUKI As tb1_TUKI"
        SQLtext += " from NENB02 as tb1 "
        ' When the insurer code is blank, every HCD of the prefecture that passes the filters is
        ' exported. Otherwise the Else branch narrows the query to one HCD.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Quotes in the year bounds are doubled so they stay inside the SQL string literal.
            ' Val turns the prefecture code into a number, so non-numeric text becomes 0. Rows
            ' must exist in 保険者マスタ, have N_FPD = 1 in 報告マスタ, and have an HCD outside 901 to 914.
            SQLtext = SQLtext & " where " &
                 " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" &
                 "   and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString &
                 " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                  " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Same filter as above, plus tb1.HCD equal to Val of the insurer code.
            SQLtext = SQLtext & " where " &
                             " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" &
                             "   and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString &
                             "   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString &
                             " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                             " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                             " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If

        ' The result stays False until the whole loop finishes. Because the Catch rethrows, the
        ' caller sees an exception rather than a False return.
        DNBOS21 = False
        Try
            dr = db.ExecuteSql2(SQLtext, -1)
            If dr.HasRows Then
                ' One record per row is appended. Rows from earlier calls stay in the arrays
                ' because DCNT is not reset here.
                While dr.Read
                    ' Date(0) is #1/1/0001#, which marks a null TUKI for the year choice further
                    ' down.
                    Dim dtT As New Date(0)
                    If Not IsDBNull(dr("tb1_TUKI")) Then
                        dtT = dr("tb1_TUKI")
                    End If
                    Dim dtN As Date = dr("tb1_NENDO")
                    '★保険者掃き出し

                    Dim OLD_HCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    ' An OLDHCD of "0" is treated as having no old code, so w falls back to the
                    ' current HCD.
                    If OLD_HCD = "0" Then
                        OLD_HCD = ""
                    End If
                    '旧保険者
                    Dim w As String = IIf(OLD_HCD <> "", OLD_HCD, dr("tb1_HCD"))

                    ' The counter is raised before resizing. ReDim Preserve then gives every array
                    ' DCNT+1 elements, keeps the earlier entries, and stores the new row at the
                    ' last index.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' Record layout in order: two era-year characters, "0000", a 2-digit TCD, the
                    ' 3-digit code w, the literals "B ", "21" and "2", today's date as yyMMdd,
                    ' "0000", the DIV digit, 34 spaces, then 15 signed 13-character amounts.
                    W_DAT = ""
                    ' This takes characters 5 and 6 of the GetWareki result for NENDO.
                    W_DAT += GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    W_DAT += "0000"
                    ' Integer.Parse requires numeric codes. For example, TCD 7 becomes "07" and w
                    ' 12 becomes "012".
                    W_DAT += Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    W_DAT += Integer.Parse(w).ToString("000").ToString
                    W_DAT += "B "
                    W_DAT += "21"
                    W_DAT += "2"
                    ' Because the run date is embedded, the same data exported on different days
                    ' gives different records.
                    W_DAT += Date.Today.ToString("yyMMdd").ToString
                    W_DAT += "0000"
                    ' HCD 0, 888 and 999 get "0", and every other HCD gets its DIV rounded to an
                    ' integer. IIf evaluates both branches, so the DIV lookup and CDbl run even
                    ' for 0, 888 and 999 and must still succeed.
                    W_DAT &= IIf((dr("tb1_HCD") = 0) _
                        Or (dr("tb1_HCD") = 888) _
                        Or (dr("tb1_HCD") = 999),
                        "0",
                        (CDbl(Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD"))) + 0).ToString("0").ToString)

                    ' These three blocks of 13, 13 and 8 spaces make 34 blank characters before
                    ' the amounts.
                    W_DAT += "             "
                    W_DAT += "             "
                    W_DAT += "        "
                    ' Each amount is a sign character followed by 12 zero-padded digits of its
                    ' absolute value. For example, -1234 becomes "-000000001234" and 56 becomes
                    ' "0000000000056". Values of 10^12 or more produce extra digits and lengthen
                    ' the record.
                    W_DAT &= IIf(dr("tb1_N0B301") >= 0,
                                        "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B301"))).ToString("000000000000"),
                                        "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B301"))).ToString("000000000000"))
                    W_DAT &= IIf(dr("tb1_N0B302") >= 0,
                                        "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B302"))).ToString("000000000000"),
                                        "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B302"))).ToString("000000000000"))
                    W_DAT &= IIf(dr("tb1_N0B303") >= 0,
                                                "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B303"))).ToString("000000000000"),
                                                "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B303"))).ToString("000000000000"))
                    W_DAT &= IIf(dr("tb1_N0B304") >= 0,
                                                    "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B304"))).ToString("000000000000"),
                                                    "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B304"))).ToString("000000000000"))
                    W_DAT &= IIf(dr("tb1_N0B305") >= 0,
                                                    "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B305"))).ToString("000000000000"),
                                                    "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B305"))).ToString("000000000000"))
                    W_DAT &= IIf(dr("tb1_N0B306") >= 0,
                                                    "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B306"))).ToString("000000000000"),
                                                    "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B306"))).ToString("000000000000"))
                    W_DAT &= IIf(dr("tb1_N0B307") >= 0,
                                                    "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B307"))).ToString("000000000000"),
                                                    "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B307"))).ToString("000000000000"))
                    W_DAT &= IIf(dr("tb1_N0B308") >= 0,
                                                    "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B308"))).ToString("000000000000"),
                                                    "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B308"))).ToString("000000000000"))
                    W_DAT &= IIf(dr("tb1_N0B309") >= 0,
                                                    "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B309"))).ToString("000000000000"),
                                                    "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B309"))).ToString("000000000000"))
                    W_DAT &= IIf(dr("tb1_N0B310") >= 0,
                                                    "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B310"))).ToString("000000000000"),
                                                    "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B310"))).ToString("000000000000"))
                    W_DAT &= IIf(dr("tb1_N0B311") >= 0,
                                                    "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B311"))).ToString("000000000000"),
                                                    "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B311"))).ToString("000000000000"))
                    W_DAT &= IIf(dr("tb1_N0B312") >= 0,
                                                    "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B312"))).ToString("000000000000"),
                                                    "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B312"))).ToString("000000000000"))
                    W_DAT &= IIf(dr("tb1_N0B313") >= 0,
                                                    "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B313"))).ToString("000000000000"),
                                                    "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B313"))).ToString("000000000000"))
                    W_DAT &= IIf(dr("tb1_N0B314") >= 0,
                                                    "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B314"))).ToString("000000000000"),
                                                    "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B314"))).ToString("000000000000"))
                    W_DAT &= IIf(dr("tb1_N0B315") >= 0,
                                                    "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B315"))).ToString("000000000000"),
                                                    "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B315"))).ToString("000000000000"))

                    ' keys1 takes its year from TUKI when present and from NENDO otherwise.
                    If dtT = #1/1/0001# Then
                        keys1(DCNT) = dtN.ToString("yyyy")
                    Else
                        keys1(DCNT) = dtT.ToString("yyyy")
                    End If
                    ' HCD 0 maps to "121", 999 to "122", 888 to "123", and any other HCD to "221".
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "121",
                                  IIf(dr("tb1_HCD") = 999, "122",
                                  IIf(dr("tb1_HCD") = 888, "123",
                                  "221")))
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    ' Like the record, keys4 uses the old insurer code when one exists.
                    keys4(DCNT) = Integer.Parse(w).ToString("000").ToString
                    keys5(DCNT) = "21"
                    ary(DCNT) = W_DAT

                End While
            End If
            ' Exit Try leaves the Try block for the Finally and then sets the True result.
            Exit Try
        Catch ex As Exception
            ' The original exception is kept as InnerException, and its message is prefixed with
            ' the method name.
            Throw New Exception("DNBOS21 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finished or threw.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
        DNBOS21 = True
    End Function
End Class
End Namespace
