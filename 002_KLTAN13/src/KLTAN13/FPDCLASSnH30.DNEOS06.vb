' Reads NENE0 rows for one prefecture code and a range of NENDO values, optionally narrowed to a
' single HCD, and turns each row into a fixed-width text record. Each record goes into the class
' array ary, and keys1 to keys5 get key values at the same index; the shared counter DCNT sets the
' size of all of them. This method only grows DCNT and the arrays, one slot per row, and never
' resets them, so each call appends after what is already there. For each row, Refer lookups
' against 保険者マスタ supply a replacement HCD and a DIV digit.
Namespace KLTAN13
Partial Public Class FPDCLASSnH30
    ''' <summary>
    ''' Callers get True once every row has been stored, or an exception; the start and end years
    ''' are compared as quoted text, while the prefecture and insurer codes must parse as Integer.
    ''' </summary>
    Function DNEOS06(g開始年度 As String, g終了年度 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim dr As Odbc.OdbcDataReader = Nothing

        Dim sql As String = ""
        Dim w_str1 As String = ""

        ' Every column is aliased with a tb1_ prefix, and the loop reads the values back only by
        ' those aliases.
        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.N0E156 as tb1_N0E156"
        sql &= ",tb1.N0E157 as tb1_N0E157"
        sql &= ",tb1.N0E076 as tb1_N0E076"
        sql &= ",tb1.N0E077 as tb1_N0E077"
        sql &= ",tb1.N0E078 as tb1_N0E078"
        sql &= ",tb1.N0E079 as tb1_N0E079"
        sql &= ",tb1.N0E080 as tb1_N0E080"
        sql &= ",tb1.N0E081 as tb1_N0E081"
        sql &= ",tb1.N0E082 as tb1_N0E082"
        sql &= ",tb1.N0E083 as tb1_N0E083"
        sql &= ",tb1.N0E084 as tb1_N0E084"
        sql &= ",tb1.N0E085 as tb1_N0E085"
        sql &= ",tb1.N0E086 as tb1_N0E086"
        sql &= ",tb1.N0E087 as tb1_N0E087"
        sql &= ",tb1.N0E088 as tb1_N0E088"
        sql &= ",tb1.N0E089 as tb1_N0E089"
        sql &= ",tb1.N0E090 as tb1_N0E090"
        sql &= ",tb1.TUKI As tb1_TUKI"
        sql &= " from NENE0 as tb1 "
        ' An empty insurer code selects every HCD in the prefecture. Both branches keep only pairs
        ' that exist in 保険者マスタ with N_FPD equal to 1 in 報告マスタ, and both drop HCD 901 to 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' The NENDO bounds are quoted with apostrophes doubled. TCD is parsed so that "05" is
            ' written as 5. A parse failure here happens before the Try, so it escapes without the
            ' DNEOS06 prefix.
            sql = sql &
                    " where " &
                        " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
                  "  and   tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString &
                  " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                  " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                  " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and " &
                            "tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and " &
                            "tb1.HCD<>'913' and tb1.HCD<>'914')"

        Else
            ' Same filter as above, with HCD also pinned to the parsed insurer code.
            sql = sql &
                    " where " &
                        " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
                  "  and   tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString &
                  "   and   tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString &
                  " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                  " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                  " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and " &
                            "tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and " &
                            "tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DNEOS06 = False

        Try
            ' The reader is disposed in Finally whether or not the loop finishes.
            dr = db.ExecuteSql2(sql, -1)

            If dr.HasRows Then
                Do While dr.Read

                    ' This stays at the default Date when TUKI is null, and the keys1 choice below
                    ' tests for exactly that.
                    Dim fpd年度 As Date = New Date
                    If IsDBNull(dr("tb1_TUKI")) = False Then
                        fpd年度 = dr("tb1_TUKI") '検診月が入っていればfpd年度
                    End If

                    ' NENDO must convert with CDate; it supplies both the wareki digits and the
                    ' 2001 cutoff test.
                    Dim ka年月 = CDate(dr("tb1_NENDO")) '支払月

                    ' A stored OLDHCD of "0" means no replacement, so it is turned into an empty
                    ' string.
                    Dim OLDHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & Integer.Parse(dr("tb1_HCD")).ToString)
                    If OLDHCD = "0" Then
                        OLDHCD = ""
                    End If

                    ' The replacement code feeds the record and keys4, but the DIV lookup and
                    ' keys2 still test the row's own HCD.
                    Dim hcd As String = IIf(OLDHCD <> "", OLDHCD, dr("tb1_HCD"))

                    ' ReDim Preserve to DCNT keeps earlier entries and makes DCNT the new upper
                    ' bound, so each row lands in the newly added last slot. keys0 is grown here
                    ' but never written.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' The record is built in fixed order: era-year digits, "0000", TCD, HCD, fixed
                    ' codes, the run date, DIV, then signed 13-character amounts.
                    w_str1 = ""
                    ' Takes the two characters at offset 5 of GetWareki's result for NENDO.
                    w_str1 = w_str1 & GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    w_str1 = w_str1 & "0000"
                    ' For example, TCD 13 with hcd 7 gives "13" here and "007" next, so "13007".
                    w_str1 = w_str1 & Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    w_str1 = w_str1 & Integer.Parse(hcd).ToString("000").ToString
                    w_str1 = w_str1 & "E "
                    w_str1 = w_str1 & "06"
                    w_str1 = w_str1 & "2" 'fjyo
                    ' Today's date goes in as yyMMdd, so the same data produces different records
                    ' on different days.
                    w_str1 = w_str1 & Date.Today.ToString("yyMMdd").ToString
                    w_str1 = w_str1 & "0000"

                    ' HCD 0, 888 and 999 get "0". Adding 0 makes the looked-up DIV numeric before
                    ' it is formatted. IIf evaluates both branches, so Refer runs even when "0" is
                    ' chosen.
                    w_str1 = w_str1 & IIf(dr("tb1_HCD") = 0 Or dr("tb1_HCD") = 888 Or dr("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & Integer.Parse(dr("tb1_TCD")).ToString & " And " & "HCD" & "=" & Integer.Parse(dr("tb1_HCD")).ToString) + 0).ToString("0").ToString)

                    ' yyyyMMdd strings compare in date order, so N0E156 and N0E157 are written
                    ' only for NENDO on or before 2001-01-01; otherwise 13 zeros are used.
                    ' Example: -1234 gives "-000000001234" and 56 gives "0000000000056"; a value
                    ' with more than 12 digits widens the field and shifts every later field.
                    w_str1 = w_str1 & If((ka年月.ToString("yyyyMMdd") <= "20010101"), IIf(dr("tb1_N0E156") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0E156"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0E156"))).ToString("000000000000")), "0000000000000")
                    w_str1 = w_str1 & If((ka年月.ToString("yyyyMMdd") <= "20010101"), IIf(dr("tb1_N0E157") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0E157"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0E157"))).ToString("000000000000")), "0000000000000")

                    ' Eight spaces of filler sit between the two cutoff-dependent amounts and the
                    ' fifteen that follow.
                    w_str1 = w_str1 & "        "

                    ' N0E076 to N0E090 use the same sign-plus-12-digit format. A null value fails
                    ' in Decimal.Parse and comes out wrapped by the Catch.
                    w_str1 = w_str1 & IIf(dr("tb1_N0E076") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0E076"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0E076"))).ToString("000000000000"))
                    w_str1 = w_str1 & IIf(dr("tb1_N0E077") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0E077"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0E077"))).ToString("000000000000"))
                    w_str1 = w_str1 & IIf(dr("tb1_N0E078") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0E078"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0E078"))).ToString("000000000000"))
                    w_str1 = w_str1 & IIf(dr("tb1_N0E079") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0E079"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0E079"))).ToString("000000000000"))
                    w_str1 = w_str1 & IIf(dr("tb1_N0E080") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0E080"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0E080"))).ToString("000000000000"))
                    w_str1 = w_str1 & IIf(dr("tb1_N0E081") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0E081"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0E081"))).ToString("000000000000"))
                    w_str1 = w_str1 & IIf(dr("tb1_N0E082") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0E082"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0E082"))).ToString("000000000000"))
                    w_str1 = w_str1 & IIf(dr("tb1_N0E083") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0E083"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0E083"))).ToString("000000000000"))
                    w_str1 = w_str1 & IIf(dr("tb1_N0E084") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0E084"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0E084"))).ToString("000000000000"))
                    w_str1 = w_str1 & IIf(dr("tb1_N0E085") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0E085"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0E085"))).ToString("000000000000"))
                    w_str1 = w_str1 & IIf(dr("tb1_N0E086") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0E086"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0E086"))).ToString("000000000000"))
                    w_str1 = w_str1 & IIf(dr("tb1_N0E087") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0E087"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0E087"))).ToString("000000000000"))
                    w_str1 = w_str1 & IIf(dr("tb1_N0E088") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0E088"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0E088"))).ToString("000000000000"))
                    w_str1 = w_str1 & IIf(dr("tb1_N0E089") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0E089"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0E089"))).ToString("000000000000"))
                    w_str1 = w_str1 & IIf(dr("tb1_N0E090") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0E090"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0E090"))).ToString("000000000000"))

                    ' keys1 takes the year from TUKI when one was read, and from NENDO otherwise.
                    If fpd年度 = Nothing Then
                        Me.keys1(DCNT) = ka年月.ToString("yyyy")
                    Else
                        Me.keys1(DCNT) = fpd年度.ToString("yyyy")
                    End If
                    ' HCD 0 maps to 151, 999 to 152, 888 to 153, and every other code to 251.
                    Me.keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "151", IIf(dr("tb1_HCD") = 999, "152", IIf(dr("tb1_HCD") = 888, "153", "251"))) '--- No.69
                    Me.keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    Me.keys4(DCNT) = Integer.Parse(hcd).ToString("000").ToString
                    Me.keys5(DCNT) = "06"

                    ' The record shares index DCNT with its five keys, so the arrays stay aligned.
                    Me.ary(DCNT) = w_str1
                Loop
            End If
            ' True is set only after the loop finishes, so a failure partway never reaches this
            ' line.
            DNEOS06 = True
        Catch ex As Exception
            ' Adds the method name to the message and keeps the original exception as the inner
            ' one.
            Throw New Exception("DNEOS06 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

    End Function

End Class
End Namespace
