' Reads GETUF0 rows whose TUKI falls in a given range for one TCD code, and optionally one HCD
' code, and turns each row into a fixed-width text line. DGFOS10 builds the SQL, using CodeLiteral
' to check the codes that go into it unquoted. For each row it looks up master data through Refer
' and formats dates through GetWareki, GetWarekiYM and HIdukeWA. It then stores the line in ary
' and its key parts in keys1 to keys5, all at index DCNT. DCNT and these arrays are class state,
' so repeated calls keep adding rows rather than replacing them.
Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Returns True once every row is appended; with no matching rows nothing is added and it still
    ''' returns True. Read and format failures come back as an exception whose message starts with
    ''' "DGFOS10 ".
    ''' </summary>
    Function DGFOS10(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim dr As System.Data.Odbc.OdbcDataReader = Nothing
        Dim S_SQL As String = ""
        Dim gﾃﾞｰﾀ行_yoshiki1 As String = ""

        S_SQL = "select "
        S_SQL += " tb1.NENDO as tb1_NENDO"
        S_SQL += ",tb1.TUKI as tb1_TUKI"
        S_SQL += ",tb1.TCD as tb1_TCD"
        S_SQL += ",tb1.HCD as tb1_HCD"
        S_SQL += ",tb1.G0F136 as tb1_G0F136"
        S_SQL += ",tb1.G0F137 as tb1_G0F137"
        S_SQL += ",tb1.G0F138 as tb1_G0F138"
        S_SQL += ",tb1.G0F139 as tb1_G0F139"
        S_SQL += ",tb1.G0F140 as tb1_G0F140"
        S_SQL += ",tb1.G0F141 as tb1_G0F141"
        S_SQL += ",tb1.G0F142 as tb1_G0F142"
        S_SQL += ",tb1.G0F143 as tb1_G0F143"
        S_SQL += ",tb1.G0F144 as tb1_G0F144"
        S_SQL += ",tb1.G0F145 as tb1_G0F145"
        S_SQL += ",tb1.G0F146 as tb1_G0F146"
        S_SQL += ",tb1.G0F147 as tb1_G0F147"
        S_SQL += ",tb1.G0F148 as tb1_G0F148"
        S_SQL += ",tb1.G0F149 as tb1_G0F149"
        S_SQL += ",tb1.G0F150 as tb1_G0F150"
        S_SQL += " from GETUF0 as tb1 "
        ' An empty HCD argument selects every HCD under the TCD; otherwise one HCD is added as a
        ' filter. Both branches exclude HCD 901 to 914 and need G_FPD = 1 in 報告マスタ. A pair with no
        ' 報告マスタ row gives a NULL subquery, which fails the "= 1" test, so that row is dropped.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' The month bounds are quoted with embedded quotes doubled. CodeLiteral runs here,
            ' before the Try, so its ArgumentException reaches the caller without the "DGFOS10 "
            ' prefix.
            S_SQL += " where " _
                  & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " _
                  & "  and " _
                  & "  tb1.TCD=" & CodeLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " and " _
                  & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                  & " and " _
                  & "  (select G_FPD from 報告マスタ where " _
                  & " TCD=tb1.TCD " _
                  & "  and " _
                  & "  HCD=tb1.HCD)=1" _
                  & " and " _
                  & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904'" _
                  & " and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908'" _
                  & " and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912'" _
                  & " and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            S_SQL += " where " _
                  & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " _
                  & "  and " _
                  & "  tb1.TCD=" & CodeLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & "   and " _
                  & "  tb1.HCD=" & CodeLiteral(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and " _
                  & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                  & " and " _
                  & "  (select G_FPD from 報告マスタ where " _
                  & " TCD=tb1.TCD " _
                  & "  and " _
                  & "  HCD=tb1.HCD)=1" _
                  & " and " _
                  & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904'" _
                  & " and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908'" _
                  & " and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912'" _
                  & " and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' The result stays False until the loop finishes; an exception leaves the function without
        ' returning any value.
        DGFOS10 = False
        Try
            dr = db.ExecuteSql2(S_SQL)
            If dr.HasRows Then
                Do While dr.Read

                    ' Casting the column to DateTime throws on NULL, and the Catch below wraps
                    ' that exception.
                    Dim ip_tuki As DateTime = dr.Item("tb1_TUKI")
                    Dim ip_nendo As DateTime = dr.Item("tb1_NENDO")

                    ' If OLDHCD is non-empty and not "0", it replaces the row's HCD in the line
                    ' and in keys4. A stored "0" is treated as empty, so that row keeps its own
                    ' HCD.
                    Dim h保険者マスタから取得した今の保険者番号 As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr.Item("tb1_TCD") & " and " & "HCD=" & dr.Item("tb1_HCD"))
                    If h保険者マスタから取得した今の保険者番号 = "0" Then
                        h保険者マスタから取得した今の保険者番号 = ""
                    End If
                    Dim 今の保険者番号 As String = IIf(h保険者マスタから取得した今の保険者番号 <> "", h保険者マスタから取得した今の保険者番号, dr.Item("tb1_HCD"))

                    ' DCNT is bumped before the resize, so each new row goes one past the last
                    ' index filled. All seven arrays are resized together so that one index refers
                    ' to the same row in each.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT) 'キー

                    gﾃﾞｰﾀ行_yoshiki1 = ""
                    ' The fixed offsets assume GetWareki output of at least 7 characters and
                    ' GetWarekiYM output of at least 9. Shorter text makes Substring throw, and
                    ' that exception is wrapped below.
                    gﾃﾞｰﾀ行_yoshiki1 += GetWareki(dr.Item("tb1_NENDO")).Substring(5, 2)
                    gﾃﾞｰﾀ行_yoshiki1 += GetWarekiYM(dr.Item("tb1_TUKI")).Substring(5, 4)
                    ' Codes are zero-padded to width, so TCD "1" gives "01" and HCD "7" gives
                    ' "007". Non-numeric text makes Integer.Parse throw.
                    gﾃﾞｰﾀ行_yoshiki1 += Integer.Parse(dr.Item("tb1_TCD")).ToString("00").ToString
                    gﾃﾞｰﾀ行_yoshiki1 += Integer.Parse(今の保険者番号).ToString("000").ToString
                    gﾃﾞｰﾀ行_yoshiki1 += "F "
                    gﾃﾞｰﾀ行_yoshiki1 += "10"
                    gﾃﾞｰﾀ行_yoshiki1 += "1"
                    ' The run date goes into every line, so the same data yields different output
                    ' on different days.
                    gﾃﾞｰﾀ行_yoshiki1 += System.DateTime.Today.ToString("yyMMdd").ToString()
                    ' Comparing yyyyMMdd strings works as a date comparison because both are 8
                    ' digits. TUKI 2002-07-01 gives "20020701" >= "20020601", so HIdukeWA gets -3
                    ' months; TUKI 2002-05-01 gets -2. IIf evaluates both branches, so both
                    ' GetWarekiYM calls run every time.
                    gﾃﾞｰﾀ行_yoshiki1 &= IIf(ip_tuki.ToString("yyyyMMdd").ToString >= "20020601", GetWarekiYM(HIdukeWA(dr.Item("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(dr.Item("tb1_TUKI"), -2, "M")).Substring(5, 4))
                    ' HCD "001" to "887" takes DIV from 保険者マスタ, and any other HCD gets one space.
                    ' IIf still runs the Refer lookup for every row.
                    gﾃﾞｰﾀ行_yoshiki1 &= IIf(dr.Item("tb1_HCD") >= "001" And dr.Item("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & dr.Item("tb1_TCD") & " and " & "HCD" & "=" & dr.Item("tb1_HCD")), " ")
                    ' These 34 spaces hold the fixed width before the amounts begin.
                    gﾃﾞｰﾀ行_yoshiki1 += "             "
                    gﾃﾞｰﾀ行_yoshiki1 += "             "
                    gﾃﾞｰﾀ行_yoshiki1 += "        "

                    ' Each amount is 13 characters: "0" or "-", then twelve digits of the absolute
                    ' value, so -1234 gives "-000000001234". From December 2002 the field is all
                    ' zeros and the column is not read; before that it must not be null. Absolute
                    ' values must stay below 10^12 to keep the width.
                    gﾃﾞｰﾀ行_yoshiki1 &= If(ip_tuki.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(dr.Item("tb1_G0F136") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0F136"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0F136"))).ToString("000000000000").ToString))
                    ' The fifteen 13-character amounts come in select order, G0F136 through
                    ' G0F150, so their order here fixes each one's place in the line.
                    gﾃﾞｰﾀ行_yoshiki1 &= If(ip_tuki.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(dr.Item("tb1_G0F137") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0F137"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0F137"))).ToString("000000000000").ToString))
                    gﾃﾞｰﾀ行_yoshiki1 &= If(ip_tuki.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(dr.Item("tb1_G0F138") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0F138"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0F138"))).ToString("000000000000").ToString))
                    gﾃﾞｰﾀ行_yoshiki1 &= If(ip_tuki.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(dr.Item("tb1_G0F139") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0F139"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0F139"))).ToString("000000000000").ToString))
                    gﾃﾞｰﾀ行_yoshiki1 &= If(ip_tuki.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(dr.Item("tb1_G0F140") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0F140"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0F140"))).ToString("000000000000").ToString))
                    gﾃﾞｰﾀ行_yoshiki1 &= If(ip_tuki.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(dr.Item("tb1_G0F141") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0F141"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0F141"))).ToString("000000000000").ToString))
                    gﾃﾞｰﾀ行_yoshiki1 &= If(ip_tuki.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(dr.Item("tb1_G0F142") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0F142"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0F142"))).ToString("000000000000").ToString))
                    gﾃﾞｰﾀ行_yoshiki1 &= If(ip_tuki.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(dr.Item("tb1_G0F143") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0F143"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0F143"))).ToString("000000000000").ToString))
                    gﾃﾞｰﾀ行_yoshiki1 &= If(ip_tuki.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(dr.Item("tb1_G0F144") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0F144"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0F144"))).ToString("000000000000").ToString))
                    gﾃﾞｰﾀ行_yoshiki1 &= If(ip_tuki.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(dr.Item("tb1_G0F145") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0F145"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0F145"))).ToString("000000000000").ToString))
                    gﾃﾞｰﾀ行_yoshiki1 &= If(ip_tuki.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(dr.Item("tb1_G0F146") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0F146"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0F146"))).ToString("000000000000").ToString))
                    gﾃﾞｰﾀ行_yoshiki1 &= If(ip_tuki.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(dr.Item("tb1_G0F147") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0F147"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0F147"))).ToString("000000000000").ToString))
                    gﾃﾞｰﾀ行_yoshiki1 &= If(ip_tuki.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(dr.Item("tb1_G0F148") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0F148"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0F148"))).ToString("000000000000").ToString))
                    gﾃﾞｰﾀ行_yoshiki1 &= If(ip_tuki.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(dr.Item("tb1_G0F149") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0F149"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0F149"))).ToString("000000000000").ToString))
                    ' The last amount ends the line: fifteen fields of 13 characters, 195
                    ' characters in all after the header.
                    gﾃﾞｰﾀ行_yoshiki1 &= If(ip_tuki.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(dr.Item("tb1_G0F150") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0F150"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_G0F150"))).ToString("000000000000").ToString))

                    If IsDBNull(ip_tuki) Then
                        keys1(DCNT) = ip_nendo.ToString("yyyy")
                    Else
                        keys1(DCNT) = ip_tuki.ToString("yyyy")
                    End If
                    ' Integer comparison on HCD picks the key: 0 gives "2F1", 999 gives "2F2", 888
                    ' gives "2F3", and any other value gives "2F4". HCD "888" therefore gets
                    ' "2F3".
                    keys2(DCNT) = IIf(dr.Item("tb1_HCD") = 0, "2F1", IIf(dr.Item("tb1_HCD") = 999, "2F2", IIf(dr.Item("tb1_HCD") = 888, "2F3", "2F4")))
                    keys3(DCNT) = Integer.Parse(dr.Item("tb1_TCD")).ToString("00").ToString
                    ' keys4 uses the same chosen HCD as the line, so the OLDHCD substitution above
                    ' shows up in the key too.
                    keys4(DCNT) = Integer.Parse(今の保険者番号).ToString("000").ToString
                    keys5(DCNT) = "10"

                    ary(DCNT) = gﾃﾞｰﾀ行_yoshiki1
                Loop
            End If
        Catch ex As Exception
            ' Wraps the failure with the method name and keeps the original as the inner
            ' exception.
            Throw New Exception("DGFOS10 " & ex.Message, ex)
        Finally
            ' The reader is released on both success and failure; it stays Nothing if ExecuteSql2
            ' threw.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        DGFOS10 = True
    End Function

    ''' <summary>
    ''' Trims the value and returns it only if it is non-empty and all digits 0 to 9, so " 13 "
    ''' gives "13". Nothing, blank or "1a" throws ArgumentException. The check lets the code go into
    ''' SQL without quotes.
    ''' </summary>
    Private Shared Function CodeLiteral(ByVal value As String) As String
        Dim v As String = If(value Is Nothing, "", value.Trim())
        If v.Length = 0 Then
            Throw New ArgumentException("code must be numeric")
        End If
        For Each c As Char In v
            ' Comparing characters against "0" and "9" rejects signs, spaces, decimal points and
            ' full-width digits.
            If c < "0"c OrElse c > "9"c Then
                Throw New ArgumentException("code must be numeric")
            End If
        Next
        Return v
    End Function
End Class
End Namespace
