' Reads yearly rows of NENC0 for one prefecture, optionally narrowed to one insurer code, and
' turns each row into a fixed-width text record with matching sort keys. DNCOS11 builds the query,
' runs it through db.ExecuteSql2, and for each row looks up extra insurer data with Refer before
' formatting. Results go into the class-level arrays ary and keys1 to keys5, indexed by the shared
' counter DCNT, so successive calls append rather than replace. Callers read those arrays
' afterwards.
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' The year bounds are compared as quoted text in SQL, while the prefecture and insurer codes
    ''' pass through Val, so a code like "13abc" becomes 13 and an empty or non-numeric one becomes
    ''' 0. An empty insurer code selects every eligible insurer of the prefecture.
    ''' </summary>
    Public Function DNCOS11(ByVal g開始年度 As String, ByVal g終了年度 As String,
                ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim reader As Odbc.OdbcDataReader = Nothing

        Dim SQL As String = ""

        Dim ITEM As String = ""

        ' Each column gets a tb1_ alias because the row loop reads values by these alias names;
        ' renaming one here means renaming its reader lookup too.
        SQL = "select "
        SQL += " tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.N0C151 as tb1_N0C151"
        SQL += ",tb1.N0C152 as tb1_N0C152"
        SQL += ",tb1.N0C153 as tb1_N0C153"
        SQL += ",tb1.N0C154 as tb1_N0C154"
        SQL += ",tb1.N0C155 as tb1_N0C155"
        SQL += ",tb1.N0C156 as tb1_N0C156"
        SQL += ",tb1.N0C157 as tb1_N0C157"
        SQL += ",tb1.N0C158 as tb1_N0C158"
        SQL += ",tb1.N0C159 as tb1_N0C159"
        SQL += ",tb1.N0C160 as tb1_N0C160"
        SQL += ",tb1.N0C161 as tb1_N0C161"
        SQL += ",tb1.N0C162 as tb1_N0C162"
        SQL += ",tb1.N0C163 as tb1_N0C163"
        SQL += ",tb1.N0C164 as tb1_N0C164"
        SQL += ",tb1.N0C165 as tb1_N0C165"
        SQL += ",tb1.TUKI As tb1_TUKI"
        SQL += " from NENC0 as tb1 "

        ' Both branches require the insurer to exist in 保険者マスタ and to have N_FPD=1 in 報告マスタ, and
        ' both drop insurer codes 901 to 914; they differ only in the extra HCD filter.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            '全県の場合
            SQL += " where " &
            " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" &
            "   and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString &
            " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
            " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
            " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905'" &
            " and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910'" &
            " and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"

        Else
            SQL += " where " &
            " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" &
            "   and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString &
            "   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString &
            " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
            " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
            " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905'" &
            " and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910'" &
            " and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If

        DNCOS11 = False

        Try

            reader = db.ExecuteSql2(SQL, -1)

            If reader.HasRows Then

                While reader.Read

                    ' New DateTime(0) equals the #12:00:00 AM# literal tested further down, so
                    ' that test detects a row whose TUKI was null.
                    Dim BUF2 As DateTime = New DateTime(0)

                    If IsDBNull(reader("tb1_TUKI")) = False Then
                        BUF2 = CDate(reader("tb1_TUKI"))
                    End If

                    Dim BUF As DateTime = CDate(reader("tb1_NENDO"))

                    ' A stored OLDHCD of "0" counts as none, and the current HCD is then used. For
                    ' example, HCD 123 with OLDHCD "0" gives "123", while OLDHCD "45" gives "045"
                    ' once padded below.
                    Dim bufOLDHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & reader("tb1_TCD") & " and " & "HCD=" & reader("tb1_HCD"))

                    If bufOLDHCD = "0" Then
                        bufOLDHCD = ""
                    End If

                    Dim OLDHCD As String = IIf(bufOLDHCD <> "", bufOLDHCD, reader("tb1_HCD"))

                    ' DCNT is raised before the arrays grow, so each new row lands at the new
                    ' upper bound. Preserve keeps entries written by earlier rows and earlier
                    ' calls.
                    DCNT += 1

                    ReDim Preserve ary(DCNT)

                    ReDim Preserve keys0(DCNT)

                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' Record header: two characters taken from positions 5 and 6 of GetWareki's
                    ' text for the year, then "0000", the two-digit prefecture, the three-digit
                    ' insurer code, fixed codes "C ", "11" and "2", and today's date as yyMMdd.
                    ITEM = ""
                    ITEM += GetWareki(reader("tb1_NENDO")).Substring(5, 2)
                    ITEM += "0000"
                    ITEM += Integer.Parse(reader("tb1_TCD")).ToString("00").ToString()
                    ITEM += Integer.Parse(OLDHCD).ToString("000").ToString()
                    ITEM += "C "
                    ITEM += "11"
                    ITEM += "2"
                    ITEM += Date.Today.ToString("yyMMdd").ToString()
                    ITEM += "0000"

                    ' HCD 0, 888 and 999 get DIV "0". IIf evaluates both branches, so Refer still
                    ' runs for those codes. Its result plus 0 is formatted as a single rounded
                    ' number.
                    ITEM += IIf(reader("tb1_HCD") = 0 Or reader("tb1_HCD") = 888 Or reader("tb1_HCD") = 999, "0",
                                (Refer("保険者マスタ", "DIV", "TCD=" & reader("tb1_TCD") & " And " & "HCD" & "=" & reader("tb1_HCD")) + 0).ToString("0").ToString())

                    ' Three blank runs of 13, 13 and 8 characters pad the record to where the
                    ' amounts start.
                    ITEM += "             "
                    ITEM += "             "
                    ITEM += "        "

                    ' Each amount is 13 characters: a sign character ("0" or "-") and twelve
                    ' zero-padded digits, so -1234 becomes "-000000001234". This field and N0C152
                    ' to N0C156, N0C159 and N0C162 keep their value only when the year date's
                    ' yyyyMMdd text is at most "20010101". A year date of 2005-04-01 gives
                    ' "20050401", which sorts higher, so the field becomes thirteen zeros.
                    ITEM += If(BUF.ToString("yyyyMMdd") <= "20010101", IIf(reader("tb1_N0C151") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0C151"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0C151"))).ToString("000000000000")), _
                                 "0000000000000")
                    ITEM += If(BUF.ToString("yyyyMMdd") <= "20010101", IIf(reader("tb1_N0C152") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0C152"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0C152"))).ToString("000000000000")), _
                                 "0000000000000")
                    ITEM += If(BUF.ToString("yyyyMMdd") <= "20010101", IIf(reader("tb1_N0C153") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0C153"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0C153"))).ToString("000000000000")), _
                                 "0000000000000")
                    ITEM += If(BUF.ToString("yyyyMMdd") <= "20010101", IIf(reader("tb1_N0C154") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0C154"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0C154"))).ToString("000000000000")), _
                                 "0000000000000")
                    ITEM += If(BUF.ToString("yyyyMMdd") <= "20010101", IIf(reader("tb1_N0C155") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0C155"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0C155"))).ToString("000000000000")), _
                                 "0000000000000")
                    ITEM += If(BUF.ToString("yyyyMMdd") <= "20010101", IIf(reader("tb1_N0C156") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0C156"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0C156"))).ToString("000000000000")), _
                                 "0000000000000")

                    ' N0C157, N0C158, N0C160, N0C161 and N0C163 to N0C165 are written for every
                    ' year with the same sign-and-digits layout.
                    ITEM += IIf(reader("tb1_N0C157") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0C157"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0C157"))).ToString("000000000000"))
                    ITEM += IIf(reader("tb1_N0C158") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0C158"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0C158"))).ToString("000000000000"))

                    ITEM += If(BUF.ToString("yyyyMMdd") <= "20010101", IIf(reader("tb1_N0C159") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0C159"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0C159"))).ToString("000000000000")), _
                                 "0000000000000")
                    ITEM += IIf(reader("tb1_N0C160") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0C160"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0C160"))).ToString("000000000000"))
                    ITEM += IIf(reader("tb1_N0C161") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0C161"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0C161"))).ToString("000000000000"))
                    ITEM += If(BUF.ToString("yyyyMMdd") <= "20010101", IIf(reader("tb1_N0C162") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0C162"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0C162"))).ToString("000000000000")), _
                                 "0000000000000")
                    ITEM += IIf(reader("tb1_N0C163") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0C163"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0C163"))).ToString("000000000000"))
                    ITEM += IIf(reader("tb1_N0C164") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0C164"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0C164"))).ToString("000000000000"))
                    ITEM += IIf(reader("tb1_N0C165") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0C165"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0C165"))).ToString("000000000000"))

                    ' The key year comes from TUKI when the row has one, otherwise from NENDO.
                    If BUF2 = #12:00:00 AM# Then
                        keys1(DCNT) = BUF.ToString("yyyy")
                    Else
                        keys1(DCNT) = BUF2.ToString("yyyy")
                    End If

                    ' HCD 0 maps to "131", 999 to "132" and 888 to "133". Every other insurer maps
                    ' to "231".
                    keys2(DCNT) = IIf(reader("tb1_HCD") = 0, "131", IIf(reader("tb1_HCD") = 999, "132", IIf(reader("tb1_HCD") = 888, "133", "231")))
                    keys3(DCNT) = Integer.Parse(reader("tb1_TCD")).ToString("00").ToString()
                    keys4(DCNT) = Integer.Parse(OLDHCD).ToString("000").ToString()
                    keys5(DCNT) = "11"     '入院外来

                    ' ary and keys1 to keys5 share the index DCNT, so a record and its keys stay
                    ' paired by position.
                    ary(DCNT) = ITEM

                End While

            End If

        Catch ex As Exception
            ' The message is prefixed with "DNCOS11 " and the original error is kept as the inner
            ' exception. Rows already appended before the failure stay in the arrays.
            Throw New Exception("DNCOS11 " & ex.Message, ex)

        Finally
            ''後処理

            If reader IsNot Nothing Then
                reader.Dispose()
            End If

        End Try

        ' Any failure leaves through the rethrow above, so the method either throws or reaches
        ' this True.
        DNCOS11 = True

    End Function

End Class
End Namespace
