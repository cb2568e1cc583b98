' Builds fixed-layout text records of report type "27" from monthly rows of GETUF0 joined to
' GETUF02, and appends one record per row to the class's shared arrays. DGFOS27 builds the filter
' from a month range, a prefecture code and an optional insurer code, then reads the rows. For
' each row it concatenates header segments followed by fifteen signed 13-character amount fields,
' and stores matching sort keys in keys1..keys5. The two private helpers turn the filter inputs
' into SQL literals. DCNT is the shared counter, so each call adds records after those already
' stored.
Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Returns True whenever it finishes; a failure inside the query or the row loop is rethrown as
    ''' an exception rather than returned as False.
    ''' </summary>
    Public Function DGFOS27(ByVal g開始年月 As String, ByVal g終了年月 As String,
                            ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim CODE As String = ""

        ' The tb1_/tb2_ aliases are the names that the dr(...) lookups below depend on; renaming a
        ' column here means changing those lookups too.
        SQL = "select "
        SQL += " tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TUKI as tb1_TUKI"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.G0F391 as tb1_G0F391"
        SQL += ",tb1.G0F392 as tb1_G0F392"
        SQL += ",tb1.G0F39301 as tb1_G0F39301"
        SQL += ",tb1.G0F39302 as tb1_G0F39302"
        SQL += ",tb1.G0F39303 as tb1_G0F39303"
        SQL += ",tb1.G0F39601 as tb1_G0F39601"
        SQL += ",tb1.G0F39602 as tb1_G0F39602"
        SQL += ",tb1.G0F39603 as tb1_G0F39603"
        SQL += ",tb1.G0F39901 as tb1_G0F39901"
        SQL += ",tb1.G0F39902 as tb1_G0F39902"
        SQL += ",tb1.G0F39903 as tb1_G0F39903"
        SQL += ",tb2.G0F402 as tb2_G0F402"
        SQL += ",tb2.G0F403 as tb2_G0F403"
        SQL += ",tb2.G0F404 as tb2_G0F404"
        SQL += ",tb2.G0F405 as tb2_G0F405"
        SQL += " from GETUF0 as tb1 "
        ' An inner join, so a GETUF0 month that has no GETUF02 row with the same TCD, HCD and TUKI
        ' produces no record.
        SQL += " inner join GETUF02 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.TUKI =  tb2.TUKI"
        ' An empty insurer code selects every insurer of the prefecture. Both branches also
        ' require the insurer to exist in 保険者マスタ and its 報告マスタ G_FPD to equal 1, and they exclude
        ' HCD '901' to '914'.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' These literals are built before the Try, so a non-numeric or empty prefecture code
            ' throws from Long.Parse without the "DGFOS27" prefix.
            SQL += " where  tb1.TUKI between " & SqlTextLiteral27(g開始年月) & " and " & SqlTextLiteral27(g終了年月) & " " &
              "  and   tb1.TCD=" & SqlNumberLiteral27(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString) & "" &
              " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
              " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
              " and " &
              " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' The insurer code is emitted unquoted, so an input of "005" becomes tb1.HCD=5.
            SQL += " where  tb1.TUKI between " & SqlTextLiteral27(g開始年月) & " and " & SqlTextLiteral27(g終了年月) & " " &
              "  and   tb1.TCD=" & SqlNumberLiteral27(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString) & "" &
              "   and   tb1.HCD=" & SqlNumberLiteral27(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString) & "" &
              " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
              " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
              " and " &
              " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DGFOS27 = False

        Try

            dr = db.ExecuteSql2(SQL)

            If dr.HasRows = True Then

                ' Loops while Read returns True and stops after the last row.
                Do Until dr.Read <> True

                    Dim dSTUKI As Date
                    Dim dSNENDO As Date
                    Dim TBI_HCD As String
                    Dim CODE_HIHbangou1 As String
                    dSTUKI = dr("tb1_TUKI")
                    dSNENDO = dr("tb1_NENDO")
                    ' An OLDHCD of "0" counts as no old code, so the current HCD is used instead;
                    ' otherwise the old code replaces HCD in the record and in keys4.
                    TBI_HCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    If TBI_HCD = "0" Then
                        TBI_HCD = ""
                    End If
                    CODE_HIHbangou1 = IIf(TBI_HCD <> "", TBI_HCD, dr("tb1_HCD"))

                    ' DCNT is advanced before it is used, so each record goes to the next free
                    ' index after earlier calls.
                    DCNT = DCNT + 1
                    'DGFOS27(スラッシュ補正)・・・配列に挿入がないため、Redim Preserveを入れる
                    ReDim Preserve ary(DCNT)
                    ' Each array must be grown before its DCNT slot is assigned, or the assignment
                    ' throws; keys0 grows as well but this method never writes to it.
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    CODE = ""
                    ' Takes the two characters at offset 5 of the GetWareki result for the year
                    ' and four at offset 5 of the GetWarekiYM result for the month; a shorter
                    ' result makes Substring throw.
                    CODE += GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    CODE += GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4)
                    ' Zero-padding fixes the width: prefecture 7 becomes "07" and insurer 5
                    ' becomes "005"; a non-numeric old code makes Integer.Parse throw.
                    CODE += Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    CODE += Integer.Parse(CODE_HIHbangou1).ToString("000").ToString
                    CODE += "F "
                    CODE += "27"
                    CODE += "1"
                    ' Because today's date is part of the record, the same data run on different
                    ' days gives different records.
                    CODE += Date.Today.ToString("yyMMdd").ToString  'SHUTUDA
                    '医科・歯科共通
                    '当月送付のレコードは国保と後保を同月に作成した分割レコードであることを示す。
                    CODE += IIf(dSTUKI.ToString("yyyyMMdd").ToString >= "20020601",
                                GetWarekiYM(HIdukeWA(dr("tb1_TUKI"), -3, "M")).Substring(5, 4),
                                GetWarekiYM(HIdukeWA(dr("tb1_TUKI"), -2, "M")).Substring(5, 4))

                    ' IIf evaluates both arguments, so Refer runs for every row. Only HCD 001 to
                    ' 887 appends the DIV lookup; 888 or 999 appends a single space.
                    CODE += IIf(dr("tb1_HCD") >= "001" And dr("tb1_HCD") <= "887",           '888(社保)除く
                                    Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " and " & "HCD" & "=" & dr("tb1_HCD")),
                                    " ")
                    ' These 34 spaces of padding keep the amount fields at fixed offsets.
                    CODE += "             " 'SPACE(13)
                    CODE += "             " 'SPACE(13)
                    CODE += "        " 'SPACE(8)

                    ' Each amount becomes one sign character ("0" or "-") and 12 digits of its
                    ' absolute value: -1234 gives "-000000001234" and 56 gives "0000000000056". A
                    ' value with more than 12 digits is not cut, which shifts every later field.
                    CODE += IIf(dr("tb1_G0F391") + 0 >= 0,
                                   "0" + Math.Abs(Decimal.Parse(dr("tb1_G0F391") + 0)).ToString("000000000000").ToString,
                                   "-" + Math.Abs(Decimal.Parse(dr("tb1_G0F391") + 0)).ToString("000000000000").ToString)
                    CODE += IIf(dr("tb1_G0F392") + 0 >= 0,
                                "0" + Math.Abs(Decimal.Parse(dr("tb1_G0F392") + 0)).ToString("000000000000").ToString,
                                "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F392") + 0)).ToString("000000000000").ToString)
                    CODE += IIf(dr("tb1_G0F39301") + 0 >= 0,
                                "0" + Math.Abs(Decimal.Parse(dr("tb1_G0F39301") + 0)).ToString("000000000000").ToString,
                                "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F39301") + 0)).ToString("000000000000").ToString)
                    CODE += IIf(dr("tb1_G0F39302") + 0 >= 0,
                                "0" + Math.Abs(Decimal.Parse(dr("tb1_G0F39302") + 0)).ToString("000000000000").ToString,
                                "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F39302") + 0)).ToString("000000000000").ToString)
                    CODE += IIf(dr("tb1_G0F39303") + 0 >= 0,
                                "0" + Math.Abs(Decimal.Parse(dr("tb1_G0F39303") + 0)).ToString("000000000000").ToString,
                                "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F39303") + 0)).ToString("000000000000").ToString)
                    CODE += IIf(dr("tb1_G0F39601") + 0 >= 0,
                                "0" + Math.Abs(Decimal.Parse(dr("tb1_G0F39601") + 0)).ToString("000000000000").ToString,
                                "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F39601") + 0)).ToString("000000000000").ToString)
                    CODE += IIf(dr("tb1_G0F39602") + 0 >= 0,
                                "0" + Math.Abs(Decimal.Parse(dr("tb1_G0F39602") + 0)).ToString("000000000000").ToString,
                                "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F39602") + 0)).ToString("000000000000").ToString)
                    CODE += IIf(dr("tb1_G0F39603") + 0 >= 0,
                                "0" + Math.Abs(Decimal.Parse(dr("tb1_G0F39603") + 0)).ToString("000000000000").ToString,
                                "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F39603") + 0)).ToString("000000000000").ToString)
                    CODE += IIf(dr("tb1_G0F39901") + 0 >= 0,
                                "0" + Math.Abs(Decimal.Parse(dr("tb1_G0F39901") + 0)).ToString("000000000000").ToString,
                                "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F39901") + 0)).ToString("000000000000").ToString)
                    CODE += IIf(dr("tb1_G0F39902") + 0 >= 0,
                                "0" + Math.Abs(Decimal.Parse(dr("tb1_G0F39902") + 0)).ToString("000000000000").ToString,
                                "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F39902") + 0)).ToString("000000000000").ToString)

                    CODE += IIf(dr("tb1_G0F39903") + 0 >= 0,
                                "0" + Math.Abs(Decimal.Parse(dr("tb1_G0F39903") + 0)).ToString("000000000000").ToString,
                                "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F39903") + 0)).ToString("000000000000").ToString)
                    ' The last four amounts come from GETUF02, in the order 402 to 405.
                    CODE += IIf(dr("tb2_G0F402") + 0 >= 0,
                                "0" + Math.Abs(Decimal.Parse(dr("tb2_G0F402") + 0)).ToString("000000000000").ToString,
                                "-" & Math.Abs(Decimal.Parse(dr("tb2_G0F402") + 0)).ToString("000000000000").ToString)
                    CODE += IIf(dr("tb2_G0F403") + 0 >= 0,
                                "0" + Math.Abs(Decimal.Parse(dr("tb2_G0F403") + 0)).ToString("000000000000").ToString,
                                "-" & Math.Abs(Decimal.Parse(dr("tb2_G0F403") + 0)).ToString("000000000000").ToString)
                    CODE += IIf(dr("tb2_G0F404") + 0 >= 0,
                                "0" + Math.Abs(Decimal.Parse(dr("tb2_G0F404") + 0)).ToString("000000000000").ToString,
                                "-" & Math.Abs(Decimal.Parse(dr("tb2_G0F404") + 0)).ToString("000000000000").ToString)
                    CODE += IIf(dr("tb2_G0F405") + 0 >= 0,
                                "0" + Math.Abs(Decimal.Parse(dr("tb2_G0F405") + 0)).ToString("000000000000").ToString,
                                "-" & Math.Abs(Decimal.Parse(dr("tb2_G0F405") + 0)).ToString("000000000000").ToString)

                    If IsDBNull(dSTUKI) = True Then
                        keys1(DCNT) = dSNENDO.ToString("yyyy")    '1 SHUTUDAI スラッシュ補正
                    Else
                        keys1(DCNT) = dSTUKI.ToString("yyyy")     '1 SHUTUDAI スラッシュ補正
                    End If

                    ' Maps HCD 0 to "2F1", 999 to "2F2", 888 to "2F3" and any other value to
                    ' "2F4".
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "2F1", IIf(dr("tb1_HCD") = 999, "2F2", IIf(dr("tb1_HCD") = 888, "2F3", "2F4"))) '2:介護保険
                    ' keys3, keys4 and keys5 repeat the prefecture, insurer and form-type segments
                    ' of CODE, so sorting on them follows the record contents.
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString     '4 都道府県
                    keys4(DCNT) = Integer.Parse(CODE_HIHbangou1).ToString("000").ToString  '5 被保険者
                    keys5(DCNT) = "27"                                         '6 帳票種別

                    '１レコードすべて作成後、配列にすべてセット
                    ary(DCNT) = CODE    'スラッシュ補正

                Loop

            End If
            ' Jumps past End Try to set True; the Finally block still disposes the reader first.
            GoTo RTN

        Catch ex As Exception
            ' Keeps the original exception as the inner exception and adds the method name to the
            ' message.
            Throw New Exception("DGFOS27 " & ex.Message, ex)
        Finally
            ' dr is still Nothing if ExecuteSql2 threw before returning a reader.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
RTN:

        ' Reached only on normal completion, because the Catch always rethrows.
        DGFOS27 = True
    End Function

    ''' <summary>
    ''' Nothing becomes an empty quoted literal, and each apostrophe is doubled: O'X becomes 'O''X'.
    ''' </summary>
    Private Shared Function SqlTextLiteral27(ByVal value As String) As String
        If value Is Nothing Then
            value = ""
        End If
        Return "'" & value.Replace("'", "''") & "'"
    End Function

    ''' <summary>
    ''' Parses as Long with the invariant culture and then prints it again, so " 013" becomes "13".
    ''' Empty or non-numeric text throws FormatException, and text outside the Long range throws
    ''' OverflowException.
    ''' </summary>
    Private Shared Function SqlNumberLiteral27(ByVal value As String) As String
        Return Long.Parse(value, System.Globalization.NumberStyles.Integer,
                          System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

End Class
End Namespace
