' Builds one fixed-width text record per NENA0 row for a range of NENDO values and one TCD,
' optionally narrowed to a single HCD, and appends each record to the class-level arrays ary and
' keys1 to keys5 at index DCNT. The query keeps only rows whose TCD and HCD pair exists in 保険者マスタ,
' whose 報告マスタ N_FPD is 1, and whose HCD is outside the excluded 901 to 914 list. Each record is a
' header followed by thirteen-character signed fields for N0A121 through N0A132. The header holds
' part of the GetWareki text for NENDO, the padded TCD, the HCD or its OLDHCD replacement, today's
' date and a DIV digit. DCNT and the arrays live outside the method, so repeated calls keep
' appending to earlier results.
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    '************************************************
    'DNAOS09
    '************************************************
    Public Function DNAOS09(g開始年度 As String, g終了年度 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' The reader starts as Nothing so the Finally block can test it safely even when
        ' ExecuteSql2 throws before assigning it.
        Dim dttbl As System.Data.Odbc.OdbcDataReader

        ' Stays at Date's default value, Date.MinValue, when TUKI is null; the keys1 choice near
        ' the end depends on that.
        Dim g変更年月 As System.DateTime
        Dim g年度 As System.DateTime

        Dim gsqlstr As String
        Dim hed As String = ""

        dttbl = Nothing

        gsqlstr = ""
        hed = ""

        gsqlstr = "select "
        gsqlstr += " tb1.NENDO as tb1_NENDO"
        gsqlstr += ",tb1.TCD as tb1_TCD"
        gsqlstr += ",tb1.HCD as tb1_HCD"
        gsqlstr += ",tb1.N0A121 as tb1_N0A121"
        gsqlstr += ",tb1.N0A122 as tb1_N0A122"
        gsqlstr += ",tb1.N0A123 as tb1_N0A123"
        gsqlstr += ",tb1.N0A124 as tb1_N0A124"
        gsqlstr += ",tb1.N0A125 as tb1_N0A125"
        gsqlstr += ",tb1.N0A126 as tb1_N0A126"
        gsqlstr += ",tb1.N0A127 as tb1_N0A127"
        gsqlstr += ",tb1.N0A128 as tb1_N0A128"
        gsqlstr += ",tb1.N0A129 as tb1_N0A129"
        gsqlstr += ",tb1.N0A130 as tb1_N0A130"
        gsqlstr += ",tb1.N0A131 as tb1_N0A131"
        gsqlstr += ",tb1.N0A132 as tb1_N0A132"
        gsqlstr += ",tb1.TUKI As tb1_TUKI"
        gsqlstr += " from NENA0 as tb1 "
        ' An empty HCD argument selects every qualifying HCD of the TCD, and any other value adds
        ' an HCD match. The NENDO bounds are quoted with single quotes doubled, while TCD and HCD
        ' go through ToSqlNumber unquoted.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            gsqlstr += " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'   and   tb1.TCD=" & ToSqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) &
                " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903'" &
                " and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906'" &
                " and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909'" &
                " and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912'" &
                " and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            gsqlstr += " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'   and   tb1.TCD=" & ToSqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) &
                "   and   tb1.HCD=" & ToSqlNumber(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) &
                " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903'" &
                " and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906'" &
                " and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909'" &
                " and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912'" &
                " and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' The catch block always rethrows, so the method only ever returns normally, with True,
        ' after every row has been appended.
        DNAOS09 = False

        Try
            dttbl = db.ExecuteSql2(gsqlstr, -1)

            If dttbl.HasRows = True Then
                While dttbl.Read = True
                    ' Reset on every row so a null TUKI does not inherit the previous row's value.
                    g変更年月 = New Date
                    If IsDBNull(dttbl("tb1_TUKI")) = False Then
                        g変更年月 = dttbl("tb1_TUKI")
                    End If

                    g年度 = dttbl("tb1_NENDO")
                    Dim tcdAndHcd As String
                    ' A Refer result of "0" counts as no OLDHCD. Otherwise a non-empty result
                    ' replaces the row's HCD in the header and keys4, for example OLDHCD 123 in
                    ' place of HCD 45.
                    tcdAndHcd = Refer("保険者マスタ", "OLDHCD", "TCD=" & dttbl("tb1_TCD") & " and " & "HCD=" & dttbl("tb1_HCD"))
                    If tcdAndHcd = "0" Then tcdAndHcd = ""

                    Dim hcdOutput As String
                    hcdOutput = IIf(tcdAndHcd <> "", tcdAndHcd, dttbl("tb1_HCD"))

                    ' DCNT is incremented before the arrays are resized, so the new record goes
                    ' into the newly added top slot. Starting from DCNT 0, the arrays get bounds 0
                    ' to 1 and the first record lands at index 1.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    hed = ""
                    ' The header opens with the two characters at positions 6 and 7 of the
                    ' GetWareki text for NENDO, followed by four zeros.
                    hed += GetWareki(dttbl("tb1_NENDO")).Substring(5, 2)
                    hed += ("0000")

                    ' Integer.Parse plus format "00" pads TCD to two digits, so 7 becomes "07";
                    ' HCD or its OLDHCD substitute is padded to three, so 45 becomes "045". A
                    ' non-numeric value throws and ends up in the catch block.
                    hed += Integer.Parse(dttbl("tb1_TCD")).ToString("00").ToString
                    hed += Integer.Parse(hcdOutput).ToString("000").ToString

                    hed += "A "
                    hed += ("09")
                    hed += ("2")
                    ' Today's date as yyMMdd, so the same data produces a different header on
                    ' another day.
                    hed += (System.DateTime.Today.ToString("yyMMdd").ToString)
                    ' Next comes one digit: "0" for HCD 0, 888 or 999, otherwise the DIV value
                    ' from 保険者マスタ formatted with "0". IIf evaluates both branches, so Refer runs
                    ' even for those three HCD values.
                    hed += "0000"

                    '合算用保険者符号
                    hed &= IIf(dttbl("tb1_HCD") = 0 Or dttbl("tb1_HCD") = 888 Or dttbl("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & dttbl("tb1_TCD") & " And " & "HCD" & "=" & dttbl("tb1_HCD")) + 0).ToString("0").ToString)

                    '人員
                    hed += "             "
                    '組織
                    hed += "             "
                    '外部記号結合値
                    hed += "        "

                    '***************************************
                    '* データレコード                           *
                    '***************************************

                    '（1）人員情報
                    hed &= If(g年度.ToString("yyyyMMdd") >= "20020101", IIf(dttbl("tb1_N0A121") >= 0, "0" & Math.Abs(Decimal.Parse(dttbl("tb1_N0A121"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dttbl("tb1_N0A121"))).ToString("000000000000")), "0000000000000")

                    '年間
                    hed &= If(g年度.ToString("yyyyMMdd") >= "20020101", IIf(dttbl("tb1_N0A122") >= 0, "0" & Math.Abs(Decimal.Parse(dttbl("tb1_N0A122"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dttbl("tb1_N0A122"))).ToString("000000000000")), "0000000000000")

                    '賞与（特別）
                    hed &= If(g年度.ToString("yyyyMMdd") >= "20020101", IIf(dttbl("tb1_N0A123") >= 0, "0" & Math.Abs(Decimal.Parse(dttbl("tb1_N0A123"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dttbl("tb1_N0A123"))).ToString("000000000000")), "0000000000000")

                    '賞与
                    hed &= If(g年度.ToString("yyyyMMdd") >= "20020101", IIf(dttbl("tb1_N0A124") >= 0, "0" & Math.Abs(Decimal.Parse(dttbl("tb1_N0A124"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dttbl("tb1_N0A124"))).ToString("000000000000")), "0000000000000")

                    '計
                    hed &= If(g年度.ToString("yyyyMMdd") >= "20020101", IIf(dttbl("tb1_N0A125") >= 0, "0" & Math.Abs(Decimal.Parse(dttbl("tb1_N0A125"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dttbl("tb1_N0A125"))).ToString("000000000000")), "0000000000000")

                    '（2）点数

                    '一般
                    hed &= If(g年度.ToString("yyyyMMdd") >= "20020101", IIf(dttbl("tb1_N0A126") >= 0, "0" & Math.Abs(Decimal.Parse(dttbl("tb1_N0A126"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dttbl("tb1_N0A126"))).ToString("000000000000")), "0000000000000")

                    '食事療養
                    hed &= If(g年度.ToString("yyyyMMdd") >= "20020101", IIf(dttbl("tb1_N0A127") >= 0, "0" & Math.Abs(Decimal.Parse(dttbl("tb1_N0A127"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dttbl("tb1_N0A127"))).ToString("000000000000")), "0000000000000")

                    '後期高齢_一般 一部負担後期高齢者負担額含む
                    hed &= If(g年度.ToString("yyyyMMdd") >= "20020101", IIf(dttbl("tb1_N0A128") >= 0, "0" & Math.Abs(Decimal.Parse(dttbl("tb1_N0A128"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dttbl("tb1_N0A128"))).ToString("000000000000")), "0000000000000")

                    '後期高齢_食事療養
                    hed &= If(g年度.ToString("yyyyMMdd") >= "20020101", IIf(dttbl("tb1_N0A129") >= 0, "0" & Math.Abs(Decimal.Parse(dttbl("tb1_N0A129"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dttbl("tb1_N0A129"))).ToString("000000000000")), "0000000000000")

                    '計
                    hed &= If(g年度.ToString("yyyyMMdd") >= "20020101", IIf(dttbl("tb1_N0A130") >= 0, "0" & Math.Abs(Decimal.Parse(dttbl("tb1_N0A130"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dttbl("tb1_N0A130"))).ToString("000000000000")), "0000000000000")

                    '（3）給付対象人員点数

                    '計
                    hed &= If(g年度.ToString("yyyyMMdd") >= "20020101", IIf(dttbl("tb1_N0A131") >= 0, "0" & Math.Abs(Decimal.Parse(dttbl("tb1_N0A131"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dttbl("tb1_N0A131"))).ToString("000000000000")), "0000000000000")

                    '給付額
                    hed &= If(g年度.ToString("yyyyMMdd") >= "20020101", IIf(dttbl("tb1_N0A132") >= 0, "0" & Math.Abs(Decimal.Parse(dttbl("tb1_N0A132"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dttbl("tb1_N0A132"))).ToString("000000000000")), "0000000000000")

                    ' Each amount field above is 13 characters: "0" for zero or positive, or "-"
                    ' for negative, then the absolute value padded to 12 digits. For example,
                    ' -1234 gives "-000000001234". Rows whose NENDO falls before 2002-01-01 get
                    ' "0000000000000" instead. A value with more than 12 integer digits makes its
                    ' field longer. These three trailing zero fields use the same width.
                    hed += "0000000000000"
                    hed += "0000000000000"
                    hed += "0000000000000"

                    ' With no TUKI, the key year comes from NENDO; otherwise it comes from TUKI.
                    ' For example, NENDO 2019 with TUKI 2020-03 gives "2020".
                    If g変更年月 = Date.MinValue Then
                        keys1(DCNT) = g年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = g変更年月.ToString("yyyy")
                    End If

                    ' The HCD selects the key: 0 gives "111", 999 gives "112", 888 gives "113",
                    ' and any other HCD gives "211".
                    keys2(DCNT) = IIf(dttbl("tb1_HCD") = 0, "111", IIf(dttbl("tb1_HCD") = 999, "112", IIf(dttbl("tb1_HCD") = 888, "113", "211")))

                    ' Padded exactly like the TCD and HCD in the header, so keys3 and keys4 match
                    ' the header text of the same record.
                    keys3(DCNT) = Integer.Parse(dttbl("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(hcdOutput).ToString("000").ToString
                    ' Matches the "09" literal written into the header.
                    keys5(DCNT) = "09"
                    ary(DCNT) = hed
                End While
            End If
        Catch ex As Exception
            ' Prefixes the method name and keeps the original exception as the inner one. Records
            ' appended before the failure stay in the arrays, and DCNT stays advanced.
            Throw New Exception("DNAOS09 " & ex.Message, ex)
        Finally
            ' Runs on success and on failure, so the reader is released either way.
            If dttbl IsNot Nothing Then dttbl.Dispose()
        End Try

        DNAOS09 = True
        Exit Function
    End Function

End Class
End Namespace
