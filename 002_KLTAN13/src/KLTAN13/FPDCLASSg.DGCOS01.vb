' Reads monthly rows of GETUC0 for a month range and a prefecture, optionally narrowed to one
' insurer, and turns each row into a fixed-width text record plus sort keys. DGCOS01 builds the
' SQL, runs it through db.ExecuteSql2, and for each row stores the record in the class-level ary
' array and the key parts in keys1 through keys5, all at index DCNT. DCNT is incremented but never
' reset here, so successive calls append after earlier results. The old insurer code and the
' division are looked up through Refer against 保険者マスタ, and era-style dates come from GetWareki and
' GetWarekiYM.
Namespace KLTAN13
Partial Public Class FPDCLASSg

    '2015.11.17

    Function DGCOS01(ByVal g開始年月 As String, ByVal g終了年月 As String, _
                   ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, _
                   ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' Declared outside the Try so the Finally block can dispose it when the query or row
        ' processing fails.
        Dim cnp As System.Data.Odbc.OdbcDataReader = Nothing

        Dim kSQL As String = ""

        Dim x As String = ""


        kSQL = "select "


        kSQL += " tb1.NENDO as tb1_NENDO"
        kSQL += ",tb1.TUKI as tb1_TUKI"
        kSQL += ",tb1.TCD as tb1_TCD"
        kSQL += ",tb1.HCD as tb1_HCD"
        kSQL += ",tb1.G0C001 as tb1_G0C001"
        kSQL += ",tb1.G0C002 as tb1_G0C002"
        kSQL += ",tb1.G0C003 as tb1_G0C003"
        kSQL += ",tb1.G0C004 as tb1_G0C004"
        kSQL += ",tb1.G0C005 as tb1_G0C005"
        kSQL += ",tb1.G0C006 as tb1_G0C006"
        kSQL += ",tb1.G0C007 as tb1_G0C007"
        kSQL += ",tb1.G0C008 as tb1_G0C008"
        kSQL += ",tb1.G0C009 as tb1_G0C009"
        kSQL += ",tb1.G0C010 as tb1_G0C010"
        kSQL += ",tb1.G0C011 as tb1_G0C011"
        kSQL += ",tb1.G0C012 as tb1_G0C012"
        kSQL += ",tb1.G0C013 as tb1_G0C013"
        kSQL += ",tb1.G0C014 as tb1_G0C014"
        kSQL += ",tb1.G0C015 as tb1_G0C015"

        ' Both branches share the month, prefecture, master-existence, reporting-flag and 901–914
        ' exclusion conditions; the insurer branch only adds an HCD match.
        kSQL += " from " & "GETUC0 as tb1 "
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then

            ' Month bounds are inlined with single quotes doubled. The prefecture number goes
            ' through Integer.Parse, so "01" becomes 1, and a non-numeric value throws
            ' FormatException here, before the Try, without the DGCOS01 prefix. Only rows whose
            ' 報告マスタ G_FPD equals 1 pass.
            kSQL += " where " & _
                                " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" & _
                                "   and   tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & _
                                " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                                " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" & _
                                 " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"

        Else

            ' An empty insurer number selects the branch above, which covers every insurer of the
            ' prefecture. Here the insurer number is parsed the same way as the prefecture, so
            ' "012" becomes HCD=12.
            kSQL += " where " & _
                                " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" & _
                                "   and   tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & _
                                "   and   tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & _
                                " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                                " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" & _
                                  " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If


        ' The function returns True once every row has been processed, including when the query
        ' yields no rows; failures leave through the exception below rather than by returning
        ' False.
        DGCOS01 = False
        Try

            cnp = db.ExecuteSql2(kSQL)

            '---------------------------------------------------------------------------------------------------------------
            If cnp.HasRows Then

                While cnp.Read

                    Dim TUKI As DateTime = CDate(cnp("tb1_TUKI"))
                    Dim NENDO As DateTime = CDate(cnp("tb1_NENDO"))

                    ' When the master's old insurer code is "0", it counts as no old code, and
                    ' OLDHCD2 falls back to the row's own HCD. A row with HCD 120 and OLDHCD 0 is
                    ' therefore written with code 120.
                    Dim OLDHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & cnp("tb1_TCD") & " and " & "HCD=" & cnp("tb1_HCD"))
                    If OLDHCD = "0" Then
                        OLDHCD = ""
                    End If
                    Dim OLDHCD2 As String = IIf(OLDHCD <> "", OLDHCD, cnp("tb1_HCD"))

                    ' Every array is resized to the same upper bound DCNT with Preserve, so
                    ' existing entries survive and index DCNT lines up across ary and the key
                    ' arrays.
                    DCNT += 1
                    '2015.11.17 add
                    ReDim Preserve ary(DCNT)

                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)

                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)


                    ' The order and width of each piece below define the output layout, so
                    ' changing one shifts every later field.
                    x = ""

                    ' Two characters of the fiscal year and four of the month are cut at offset 5
                    ' from the era strings; a shorter string would throw
                    ' ArgumentOutOfRangeException.
                    x += GetWareki(cnp("tb1_NENDO")).Substring(5, 2)
                    x += GetWarekiYM(cnp("tb1_TUKI")).Substring(5, 4)

                    ' The prefecture is padded to two digits and the insurer code to three, so TCD
                    ' 1 and OLDHCD2 "45" give "01045".
                    x += Integer.Parse(cnp("tb1_TCD")).ToString("00").ToString
                    x += Integer.Parse(OLDHCD2).ToString("000").ToString
                    x += "C "
                    x += "01"

                    x += "1"

                        ' The creation date comes from the machine's current date as yyMMdd, so
                        ' reruns on different days yield different records.
                        x += DateTime.Today.ToString("yyMMdd").ToString

                        ' The reference month goes back three months when TUKI is on or after
                        ' 2002-06-01 and HCD is 1–299 or 999, and two months otherwise. The
                        ' yyyyMMdd text compares correctly as a string because every part has a
                        ' fixed width. For example, TUKI 2002-06 with HCD 100 uses -3, while TUKI
                        ' 2002-05 uses -2. IIf evaluates both branches, so both HIdukeWA and
                        ' GetWarekiYM calls run every time.
                        x &= IIf(TUKI.ToString("yyyyMMdd").ToString >= "20020601" And (cnp("tb1_HCD") >= 1 And cnp("tb1_HCD") <= 299 Or cnp("tb1_HCD") = 999), GetWarekiYM(HIdukeWA(cnp("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(cnp("tb1_TUKI"), -2, "M")).Substring(5, 4))
                        ' An HCD between 001 and 887 appends the DIV column from the master, and
                        ' any other HCD appends one space. As with any IIf, Refer runs even when
                        ' the space is chosen.
                        x &= IIf(cnp("tb1_HCD") >= "001" And cnp("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & cnp("tb1_TCD") & " and " & "HCD" & "=" & cnp("tb1_HCD")), " ")

                        ' Thirty-four blanks pad the space between the header part and the
                        ' amounts.
                        x += "             "
                        x += "             "
                        x += "        "

                        ' Each of the 15 amounts takes 13 characters: a sign character, "0" for
                        ' zero or positive and "-" for negative, followed by the absolute value
                        ' padded to 12 digits. For example, -1234 becomes "-000000001234" and 5
                        ' becomes "0000000000005".
                        x &= IIf(cnp("tb1_G0C001") >= 0, "0" & Math.Abs(Decimal.Parse(cnp("tb1_G0C001"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cnp("tb1_G0C001"))).ToString("000000000000").ToString)

                        x &= IIf(cnp("tb1_G0C002") >= 0, "0" & Math.Abs(Decimal.Parse(cnp("tb1_G0C002"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cnp("tb1_G0C002"))).ToString("000000000000").ToString)

                        x &= IIf(cnp("tb1_G0C003") >= 0, "0" & Math.Abs(Decimal.Parse(cnp("tb1_G0C003"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cnp("tb1_G0C003"))).ToString("000000000000").ToString)

                        x &= IIf(cnp("tb1_G0C004") >= 0, "0" & Math.Abs(Decimal.Parse(cnp("tb1_G0C004"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cnp("tb1_G0C004"))).ToString("000000000000").ToString)

                        x &= IIf(cnp("tb1_G0C005") >= 0, "0" & Math.Abs(Decimal.Parse(cnp("tb1_G0C005"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cnp("tb1_G0C005"))).ToString("000000000000").ToString)

                        x &= IIf(cnp("tb1_G0C006") >= 0, "0" & Math.Abs(Decimal.Parse(cnp("tb1_G0C006"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cnp("tb1_G0C006"))).ToString("000000000000").ToString)

                        x &= IIf(cnp("tb1_G0C007") >= 0, "0" & Math.Abs(Decimal.Parse(cnp("tb1_G0C007"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cnp("tb1_G0C007"))).ToString("000000000000").ToString)

                        x &= IIf(cnp("tb1_G0C008") >= 0, "0" & Math.Abs(Decimal.Parse(cnp("tb1_G0C008"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cnp("tb1_G0C008"))).ToString("000000000000").ToString)

                        x &= IIf(cnp("tb1_G0C009") >= 0, "0" & Math.Abs(Decimal.Parse(cnp("tb1_G0C009"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cnp("tb1_G0C009"))).ToString("000000000000").ToString)

                        x &= IIf(cnp("tb1_G0C010") >= 0, "0" & Math.Abs(Decimal.Parse(cnp("tb1_G0C010"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cnp("tb1_G0C010"))).ToString("000000000000").ToString)

                        x &= IIf(cnp("tb1_G0C011") >= 0, "0" & Math.Abs(Decimal.Parse(cnp("tb1_G0C011"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cnp("tb1_G0C011"))).ToString("000000000000").ToString)

                        x &= IIf(cnp("tb1_G0C012") >= 0, "0" & Math.Abs(Decimal.Parse(cnp("tb1_G0C012"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cnp("tb1_G0C012"))).ToString("000000000000").ToString)

                        x &= IIf(cnp("tb1_G0C013") >= 0, "0" & Math.Abs(Decimal.Parse(cnp("tb1_G0C013"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cnp("tb1_G0C013"))).ToString("000000000000").ToString)

                        x &= IIf(cnp("tb1_G0C014") >= 0, "0" & Math.Abs(Decimal.Parse(cnp("tb1_G0C014"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cnp("tb1_G0C014"))).ToString("000000000000").ToString)

                        x &= IIf(cnp("tb1_G0C015") >= 0, "0" & Math.Abs(Decimal.Parse(cnp("tb1_G0C015"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(cnp("tb1_G0C015"))).ToString("000000000000").ToString)

                    If IsDBNull(TUKI) = True Then
                        keys1(DCNT) = NENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = TUKI.ToString("yyyy")
                    End If
                    ' This is the record category key: HCD 0 gives 2C1, 999 gives 2C2, 888 gives
                    ' 2C3 and any other HCD gives 2C4.
                    keys2(DCNT) = IIf(cnp("tb1_HCD") = 0, "2C1", IIf(cnp("tb1_HCD") = 999, "2C2", IIf(cnp("tb1_HCD") = 888, "2C3", "2C4")))
                    ' These keys use the same padded prefecture and insurer codes as the record,
                    ' so the keys agree with its text.
                    keys3(DCNT) = Integer.Parse(cnp("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(OLDHCD2).ToString("000").ToString
                    keys5(DCNT) = "01"

                    ary(DCNT) = x

                End While

            End If
            '---------------------------------------------------------------------------------------------------------------
        Catch ex As Exception
            ' Any failure while executing or reading is rethrown with the method name as a prefix,
            ' and the original exception is kept as InnerException.
            Throw New Exception("DGCOS01 " & ex.Message, ex)

        Finally
            ' The reader is disposed here on success and failure alike; it stays Nothing if
            ' ExecuteSql2 threw before returning.
            If cnp IsNot Nothing Then
                cnp.Dispose()
            End If
        End Try

        DGCOS01 = True
        Exit Function

    End Function

End Class
End Namespace
