' Builds fixed-width text records from the GETUF0 rows for one month range and one prefecture
' code, or for a single HCD within that prefecture. It appends each record to the class-level
' array ary and fills the parallel key arrays keys1 to keys5 at the same index. The shared counter
' DCNT sets that index, so each call adds after whatever entries earlier calls left. A row is kept
' only if its HCD exists in 保険者マスタ, its 報告マスタ G_FPD is 1, and its HCD is not 901 to 914. Refer
' supplies the OLDHCD and DIV values, and GetWareki, GetWarekiYM and HIdukeWA format the dates.
Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' The two month bounds go into the SQL as quoted literals with single quotes doubled. The
    ''' prefecture code and HCD are parsed as Integer before the Try, so non-numeric input throws
    ''' FormatException without the "DGFOS05" prefix.
    ''' </summary>
    Public Function DGFOS05(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' Starts as Nothing so the Finally block can tell whether a reader was ever opened.
        Dim rs As Odbc.OdbcDataReader = Nothing

        Dim SQLSTR As String = ""
        Dim wrecord As String = ""

        ' Each column is aliased with a tb1_ prefix, and the loop below reads the fields by those
        ' aliases.
        SQLSTR = "select "
        SQLSTR = SQLSTR & " tb1.NENDO as tb1_NENDO"
        SQLSTR = SQLSTR & ",tb1.TUKI as tb1_TUKI"
        SQLSTR = SQLSTR & ",tb1.TCD as tb1_TCD"
        SQLSTR = SQLSTR & ",tb1.HCD as tb1_HCD"
        SQLSTR = SQLSTR & ",tb1.G0F061 as tb1_G0F061"   ' 療養給付費
        SQLSTR = SQLSTR & ",tb1.G0F062 as tb1_G0F062"   ' 療養費等
        SQLSTR = SQLSTR & ",tb1.G0F063 as tb1_G0F063"  ' 移送費
        SQLSTR = SQLSTR & ",tb1.G0F064 as tb1_G0F064"   '  訪問看護療養費
        SQLSTR = SQLSTR & ",tb1.G0F065 as tb1_G0F065"   '  補装具費
        SQLSTR = SQLSTR & ",tb1.G0F066 as tb1_G0F066"   '  高額療養費
        SQLSTR = SQLSTR & ",tb1.G0F067 as tb1_G0F067"   ' 　高額介護合算療養費
        SQLSTR = SQLSTR & ",tb1.G0F068 as tb1_G0F068"   ' その他の給付
        SQLSTR = SQLSTR & ",tb1.G0F069 as tb1_G0F069"   ' 地方単独事業療養給付現物給付
        SQLSTR = SQLSTR & ",tb1.G0F070 as tb1_G0F070"   ' 　　　　　療養の費等
        SQLSTR = SQLSTR & ",tb1.G0F071 as tb1_G0F071"   ' 療養諸費助成給付
        SQLSTR = SQLSTR & ",tb1.G0F072 as tb1_G0F072"   ' 療養費等助成給付
        SQLSTR = SQLSTR & ",tb1.G0F073 as tb1_G0F073"   ' 移送費助成給付
        SQLSTR = SQLSTR & ",tb1.G0F074 as tb1_G0F074"   ' その他の助成給付
        SQLSTR = SQLSTR & ",tb1.G0F075 as tb1_G0F075"   ' （その他の法律による）医療給付
        SQLSTR = SQLSTR & " from GETUF0 as tb1 "

        ' An empty HCD selects every qualifying HCD of the prefecture, so this branch has no
        ' tb1.HCD condition.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQLSTR = SQLSTR & " where " & _
                    " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'  " & _
                    " and   tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & _
                    " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                    " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" & _
                    " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Same filter as above, plus an equality on the parsed HCD. For example, "012" is
            ' parsed and written as 12.
            SQLSTR = SQLSTR & " where " & _
                    " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'  " & _
                    " and   tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "  " & _
                    " and   tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & "" & _
                    " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                    " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" & _
                    " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DGFOS05 = False
        Try
            rs = db.ExecuteSql2(SQLSTR)
            ' When no rows match, DCNT and the arrays stay as they were and the function still
            ' returns True.
            If rs.HasRows <> True Then
                'データなし
            Else
                Do While rs.Read
                    Dim dteTUKI As DateTime = rs("tb1_TUKI")
                    Dim dteNENDO As DateTime = rs("tb1_NENDO")
                    ' An OLDHCD of "0" counts as no old code, so the record then falls back to the
                    ' row's own HCD.
                    Dim wHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & rs("tb1_TCD") & " and " & "HCD=" & rs("tb1_HCD"))
                    If wHCD = "0" Then
                        wHCD = ""
                    End If
                    ' wkHCD feeds the record's HCD field and keys4, while keys2 and the DIV lookup
                    ' still use the original tb1_HCD.
                    Dim wkHCD As String = IIf(wHCD <> "", wHCD, rs("tb1_HCD"))

                    ' DCNT is raised before resizing, so the new entry sits at index DCNT. ReDim
                    ' Preserve keeps the earlier entries, and keys0 is grown to stay aligned but
                    ' is not filled here.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)

                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    wrecord = ""
                    ' Record head: 2 characters from position 5 of the NENDO wareki text, then 4
                    ' from the TUKI wareki year-month, 2-digit TCD, 3-digit HCD, then "F ", "05"
                    ' and "1". For example, TCD 7 with wkHCD 12 gives "07012".
                    wrecord = wrecord & GetWareki(rs("tb1_NENDO")).Substring(5, 2) ' データ識別番号
                    wrecord = wrecord & GetWarekiYM(rs("tb1_TUKI")).Substring(5, 4) ' 年月
                    wrecord = wrecord & Integer.Parse(rs("tb1_TCD")).ToString("00").ToString '広域連合(都道府県)番号
                    wrecord = wrecord & Integer.Parse(wkHCD).ToString("000").ToString
                    wrecord = wrecord & "F "
                    wrecord = wrecord & "05"
                    wrecord = wrecord & "1"
                    ' Uses today's date, so the same data yields different records on different
                    ' run days.
                    wrecord = wrecord & DateTime.Today.ToString("yyMMdd").ToString '　作成年月日
                    ' The month is compared as a fixed-width yyyyMMdd string against 20020601. On
                    ' or after that date HIdukeWA moves back 3 months, otherwise 2. For example,
                    ' April 2003 gives "20030401", which is not below the bound, so the field
                    ' holds January 2003.
                    wrecord = wrecord & IIf(dteTUKI.ToString("yyyyMMdd").ToString >= "20020601", GetWarekiYM(HIdukeWA(rs("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(rs("tb1_TUKI"), -2, "M")).Substring(5, 4))
                    ' The range check is a string comparison on HCD. Because IIf evaluates both
                    ' branches, the DIV lookup runs for every row, even when a space is written.
                    wrecord = wrecord & IIf(rs("tb1_HCD") >= "001" And rs("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & rs("tb1_TCD") & " and " & "HCD" & "=" & rs("tb1_HCD")), " ")
                    ' These three literals add 34 spaces of fixed padding before the amount
                    ' fields.
                    wrecord = wrecord & "             "
                    wrecord = wrecord & "             "
                    wrecord = wrecord & "        "

                    ' Each of the 15 amounts is written as a sign character ("0" when zero or
                    ' positive, "-" when negative) followed by 12 zero-padded digits, so 13
                    ' characters per field. For example, -1234 becomes "-000000001234". The format
                    ' does not truncate, so a value with more than 12 digits widens its field.
                    wrecord = wrecord & IIf(rs("tb1_G0F061") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0F061"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0F061"))).ToString("000000000000").ToString) ' 療養給付費
                    wrecord = wrecord & IIf(rs("tb1_G0F062") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0F062"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0F062"))).ToString("000000000000").ToString) ' 療養費等
                    wrecord = wrecord & IIf(rs("tb1_G0F063") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0F063"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0F063"))).ToString("000000000000").ToString) ' 移送費
                    wrecord = wrecord & IIf(rs("tb1_G0F064") >= 0, "" & "0" & Math.Abs(Decimal.Parse(rs("tb1_G0F064"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0F064"))).ToString("000000000000").ToString) ' 訪問看護療養費
                    wrecord = wrecord & IIf(rs("tb1_G0F065") >= 0, "" & "0" & Math.Abs(Decimal.Parse(rs("tb1_G0F065"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0F065"))).ToString("000000000000").ToString) ' 補装具療養費
                    wrecord = wrecord & IIf(rs("tb1_G0F066") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0F066"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0F066"))).ToString("000000000000").ToString) ' 高額療養費
                    wrecord = wrecord & IIf(rs("tb1_G0F067") >= 0, "" & "0" & Math.Abs(Decimal.Parse(rs("tb1_G0F067"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0F067"))).ToString("000000000000").ToString) ' 高額介護合算療養費
                    wrecord = wrecord & IIf(rs("tb1_G0F068") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0F068"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0F068"))).ToString("000000000000").ToString) ' その他の給付
                    wrecord = wrecord & IIf(rs("tb1_G0F069") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0F069"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0F069"))).ToString("000000000000").ToString) ' 地方単独事業療養給付現物給付
                    wrecord = wrecord & IIf(rs("tb1_G0F070") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0F070"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0F070"))).ToString("000000000000").ToString) '         療養の費等
                    wrecord = wrecord & IIf(rs("tb1_G0F071") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0F071"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0F071"))).ToString("000000000000").ToString) ' 療養諸費助成給付
                    wrecord = wrecord & IIf(rs("tb1_G0F072") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0F072"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0F072"))).ToString("000000000000").ToString) ' 療養費等助成給付
                    wrecord = wrecord & IIf(rs("tb1_G0F073") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0F073"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0F073"))).ToString("000000000000").ToString) ' 移送費助成給付
                    wrecord = wrecord & IIf(rs("tb1_G0F074") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0F074"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0F074"))).ToString("000000000000").ToString) ' その他の助成給付
                    wrecord = wrecord & IIf(rs("tb1_G0F075") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0F075"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0F075"))).ToString("000000000000").ToString) ' （その他の法律による）医療給付

                    '一覧表示用
                    Dim TUKI As String
                    ' keys1 holds the four-digit year taken from TUKI.
                    If IsDBNull(dteTUKI) Then
                        TUKI = dteNENDO.ToString("yyyy")
                    Else
                        TUKI = dteTUKI.ToString("yyyy")
                    End If
                    keys1(DCNT) = TUKI
                    ' keys2 is chosen from the original HCD: 0 gives "2F1", 999 gives "2F2", 888
                    ' gives "2F3", and any other value gives "2F4".
                    keys2(DCNT) = IIf(rs("tb1_HCD") = 0, "2F1", IIf(rs("tb1_HCD") = 999, "2F2", IIf(rs("tb1_HCD") = 888, "2F3", "2F4")))
                    ' keys3 and keys4 repeat the TCD and HCD exactly as they are padded in the
                    ' record.
                    keys3(DCNT) = Integer.Parse(rs("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(wkHCD).ToString("000").ToString
                    keys5(DCNT) = "05"

                    ' The record is stored at the same DCNT index as its keys, which keeps all the
                    ' arrays parallel.
                    ary(DCNT) = wrecord
                Loop
            End If
        Catch ex As Exception
            ' The method name is prepended to the message and the original exception is kept as
            ' the inner exception.
            Throw New Exception("DGFOS05 " & ex.Message, ex)
        Finally
            ' The reader is disposed on success and on failure, which releases it before any
            ' rethrown exception leaves the method.
            If rs IsNot Nothing Then
                rs.Dispose()
            End If
        End Try

        ' True is reached only after every row has been appended, and failures surface as
        ' exceptions instead.
        DGFOS05 = True

    End Function

End Class
End Namespace
