' Builds fixed-width text records from rows of table 別表U and appends them, together with parallel
' sort keys, to the class-wide arrays ary and keys0 through keys5, whose count is DCNT. FDGUOS06
' and FDGUOS07 use the same query and record layout. They differ in which five U_ columns they
' read, the code written into the record and into keys5, and where those five amounts sit among
' the zero-filled amount blocks. Each selects rows whose TUKI falls in a given range and whose HCD
' exists in 保険者マスタ, excludes HCD 901 through 914, and can narrow further by HCD and TCD through
' ToHcdLiteral. Both methods only append to the shared arrays, so calling them one after the other
' keeps their records in call order.
Namespace KLTAN13
Partial Public Class FPDCLASSg
    ''' <summary>
    ''' The start and end values are escaped by doubling single quotes and compared as text with
    ''' BETWEEN, which includes both ends. An empty insurer or prefecture argument drops that filter
    ''' instead of matching blank codes.
    ''' </summary>
    Function FDGUOS06(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim sSQL As String = ""
        Dim wstr As String = ""

        sSQL = "select "
        sSQL &= " tb1.NENDO as tb1_NENDO"
        sSQL &= ",tb1.TUKI as tb1_TUKI"
        sSQL &= ",tb1.TCD as tb1_TCD"
        sSQL &= ",tb1.HCD as tb1_HCD"
        sSQL &= ",tb1.U_81 as tb1_U_81"
        sSQL &= ",tb1.U_82 as tb1_U_82"
        sSQL &= ",tb1.U_83 as tb1_U_83"
        sSQL &= ",tb1.U_84 as tb1_U_84"
        sSQL &= ",tb1.U_85 as tb1_U_85"
        sSQL &= " from 別表U as tb1 "
        ' Both branches keep the same range, existence and 901–914 exclusion. The only difference
        ' is that the second also pins tb1.HCD to the given number.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sSQL &= " where " & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and " & "'" & Replace(g終了年月, "'", "''") & "'" _
              & " and " & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) " _
            & " and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            sSQL &= " where " & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and " & "'" & Replace(g終了年月, "'", "''") & "'" _
              & " and " & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD)   " _
            & " and " & "  tb1.HCD=" & ToHcdLiteral(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        ' This is appended after either WHERE branch, so it always joins with AND.
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            sSQL &= " and tb1.TCD=" & ToHcdLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If


        ' A failure leaves through the rethrow in Catch. A caller therefore only ever receives
        ' True from a call that returns.
        FDGUOS06 = False
        Try
            dr = db.ExecuteSql2(sSQL)

            If dr.HasRows Then
                While dr.Read
                    Dim LNG_TUKI As Date = dr("tb1_TUKI")
                    Dim LNG_NENDO As Date = dr("tb1_NENDO")
                    ' DCNT is advanced before the arrays are resized, so each row lands at the new
                    ' DCNT index and every array grows by exactly one slot per row. keys0 is
                    ' resized here but never assigned.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    wstr = ""
                    ' Characters are taken from position 5 of the GetWarekiYM result: two for
                    ' NENDO, then four for TUKI.
                    wstr = wstr & GetWarekiYM(Date.Parse(dr("tb1_NENDO"))).Substring(5, 2)
                    wstr = wstr & GetWarekiYM(Date.Parse(dr("tb1_TUKI"))).Substring(5, 4)

                    ' Parsing and then padding normalises the codes to fixed widths. For example,
                    ' TCD "7" becomes "07" and HCD "12" becomes "012". A non-numeric code throws,
                    ' which aborts the whole call.
                    wstr = wstr & Integer.Parse(dr("tb1_TCD")).ToString("00")
                    wstr = wstr & Integer.Parse(dr("tb1_HCD")).ToString("000")

                    wstr = wstr & "U "
                    wstr = wstr & "06"
                    wstr = wstr & "1"
                    ' The run date is embedded, so identical data produces a different record on a
                    ' different day.
                    wstr = wstr & Date.Today.ToString("yyMMdd")
                    wstr = wstr & GetWarekiYM(HIdukeWA(dr("tb1_TUKI"), -2, "M")).Substring(5, 4)
                    ' HCD is compared as text, so only values that sort between "001" and "887"
                    ' trigger the 保険者マスタ DIV lookup. Any other value writes a single space
                    ' instead.
                    wstr = wstr & If((dr("tb1_HCD") >= "001") And (dr("tb1_HCD") <= "887"), Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " and " & "HCD" & "=" & dr("tb1_HCD")), " ")
                    wstr = wstr & Space(13)
                    wstr = wstr & Space(13)
                    wstr = wstr & Space(8)

                    ' Each zero block is 13 characters, the same width as a signed amount below,
                    ' so the record keeps fixed offsets.
                    wstr = wstr & "0000000000000"
                    wstr = wstr & "0000000000000"
                    wstr = wstr & "0000000000000"
                    wstr = wstr & "0000000000000"
                    wstr = wstr & "0000000000000"

                    ' Each amount is written as a one-character sign followed by twelve
                    ' zero-padded digits of its absolute value. For example, 500 becomes
                    ' "0000000000500" and -1234 becomes "-000000001234". A value of 10^12 or more
                    ' widens the field beyond 13 characters.
                    wstr = wstr & If(dr("tb1_U_81") >= 0, "0", "-") & Math.Abs(Decimal.Parse(dr("tb1_U_81"))).ToString("000000000000")
                    wstr = wstr & If(dr("tb1_U_82") >= 0, "0", "-") & Math.Abs(Decimal.Parse(dr("tb1_U_82"))).ToString("000000000000")
                    wstr = wstr & If(dr("tb1_U_83") >= 0, "0", "-") & Math.Abs(Decimal.Parse(dr("tb1_U_83"))).ToString("000000000000")
                    wstr = wstr & If(dr("tb1_U_84") >= 0, "0", "-") & Math.Abs(Decimal.Parse(dr("tb1_U_84"))).ToString("000000000000")
                    wstr = wstr & If(dr("tb1_U_85") >= 0, "0", "-") & Math.Abs(Decimal.Parse(dr("tb1_U_85"))).ToString("000000000000")


                    ' In FDGUOS06 the five amounts sit between five zero blocks before them and
                    ' five after.
                    wstr = wstr & "0000000000000"
                    wstr = wstr & "0000000000000"
                    wstr = wstr & "0000000000000"
                    wstr = wstr & "0000000000000"
                    wstr = wstr & "0000000000000"

                    If IsDBNull(LNG_TUKI) Then
                        keys1(DCNT) = LNG_NENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = LNG_TUKI.ToString("yyyy")
                    End If
                    ' keys2 through keys5 repeat fixed parts of the record alongside it. keys5
                    ' matches the code written into the record, so records from the two methods
                    ' can be told apart.
                    keys2(DCNT) = "8U0"
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Integer.Parse(dr("tb1_HCD")).ToString("000")
                    keys5(DCNT) = "06"

                    ary(DCNT) = wstr

                End While
            End If
        Catch ex As Exception
            ' The method name is prefixed to the message while the original exception is kept as
            ' the inner exception.
            Throw New Exception("FDGUOS06 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finishes or throws.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        FDGUOS06 = True
    End Function
    ''' <summary>
    ''' FDGUOS07 mirrors FDGUOS06 step for step, but reads U_91 through U_95 and writes "07".
    ''' </summary>
    Function FDGUOS07(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim sSQL As String = ""
        Dim wstr As String = ""

        sSQL = "select "
        sSQL &= " tb1.NENDO as tb1_NENDO"
        sSQL &= ",tb1.TUKI as tb1_TUKI"
        sSQL &= ",tb1.TCD as tb1_TCD"
        sSQL &= ",tb1.HCD as tb1_HCD"
        sSQL &= ",tb1.U_91 as tb1_U_91"
        sSQL &= ",tb1.U_92 as tb1_U_92"
        sSQL &= ",tb1.U_93 as tb1_U_93"
        sSQL &= ",tb1.U_94 as tb1_U_94"
        sSQL &= ",tb1.U_95 as tb1_U_95"
        sSQL &= " from 別表U as tb1 "
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sSQL &= " where " & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and " & "'" & Replace(g終了年月, "'", "''") & "'" _
              & " and " & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) " _
            & " and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            sSQL &= " where " & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and " & "'" & Replace(g終了年月, "'", "''") & "'" _
              & " and " & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD)   " _
            & " and " & "  tb1.HCD=" & ToHcdLiteral(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            sSQL &= " and tb1.TCD=" & ToHcdLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If


        FDGUOS07 = False
        Try
            dr = db.ExecuteSql2(sSQL)

            If dr.HasRows Then
                While dr.Read
                    Dim LNG_TUKI As Date = dr("tb1_TUKI")
                    Dim LNG_NENDO As Date = dr("tb1_NENDO")
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    wstr = ""
                    wstr = wstr & GetWarekiYM(Date.Parse(dr("tb1_NENDO"))).Substring(5, 2)
                    wstr = wstr & GetWarekiYM(Date.Parse(dr("tb1_TUKI"))).Substring(5, 4)

                    wstr = wstr & Integer.Parse(dr("tb1_TCD")).ToString("00")
                    wstr = wstr & Integer.Parse(dr("tb1_HCD")).ToString("000")

                    wstr = wstr & "U "
                    wstr = wstr & "07"
                    wstr = wstr & "1"
                    wstr = wstr & Date.Today.ToString("yyMMdd")
                    wstr = wstr & GetWarekiYM(HIdukeWA(dr("tb1_TUKI"), -2, "M")).Substring(5, 4)
                    wstr = wstr & If((dr("tb1_HCD") >= "001") And (dr("tb1_HCD") <= "887"), Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " and " & "HCD" & "=" & dr("tb1_HCD")), " ")
                    wstr = wstr & Space(13)
                    wstr = wstr & Space(13)
                    wstr = wstr & Space(8)

                    ' Here the five amounts come directly after the spaces, before any zero
                    ' blocks. Their position in the record therefore differs from FDGUOS06.
                    wstr = wstr & If(dr("tb1_U_91") >= 0, "0", "-") & Math.Abs(Decimal.Parse(dr("tb1_U_91"))).ToString("000000000000")
                    wstr = wstr & If(dr("tb1_U_92") >= 0, "0", "-") & Math.Abs(Decimal.Parse(dr("tb1_U_92"))).ToString("000000000000")
                    wstr = wstr & If(dr("tb1_U_93") >= 0, "0", "-") & Math.Abs(Decimal.Parse(dr("tb1_U_93"))).ToString("000000000000")
                    wstr = wstr & If(dr("tb1_U_94") >= 0, "0", "-") & Math.Abs(Decimal.Parse(dr("tb1_U_94"))).ToString("000000000000")
                    wstr = wstr & If(dr("tb1_U_95") >= 0, "0", "-") & Math.Abs(Decimal.Parse(dr("tb1_U_95"))).ToString("000000000000")


                    ' All ten zero blocks follow the amounts, keeping the record the same total
                    ' length as FDGUOS06.
                    wstr = wstr & "0000000000000"
                    wstr = wstr & "0000000000000"
                    wstr = wstr & "0000000000000"
                    wstr = wstr & "0000000000000"
                    wstr = wstr & "0000000000000"

                    wstr = wstr & "0000000000000"
                    wstr = wstr & "0000000000000"
                    wstr = wstr & "0000000000000"
                    wstr = wstr & "0000000000000"
                    wstr = wstr & "0000000000000"

                    If IsDBNull(LNG_TUKI) Then
                        keys1(DCNT) = LNG_NENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = LNG_TUKI.ToString("yyyy")
                    End If
                    keys2(DCNT) = "8U0"
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Integer.Parse(dr("tb1_HCD")).ToString("000")
                    ' This value matches the "07" written at the record code position.
                    keys5(DCNT) = "07"

                    ary(DCNT) = wstr

                End While
            End If
        Catch ex As Exception
            Throw New Exception("FDGUOS07 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        FDGUOS07 = True
    End Function

    ''' <summary>
    ''' Converts a code into a bare numeric SQL literal. Surrounding whitespace is allowed, and
    ''' leading zeros are dropped, so " 012 " yields "12". Input containing anything other than an
    ''' optional sign and digits makes Long.Parse throw, so no other text reaches the query.
    ''' </summary>
    Private Shared Function ToHcdLiteral(ByVal value As String) As String
        ' InvariantCulture keeps the parsed value and its digits independent of the machine's
        ' regional settings.
        Dim n As Long = Long.Parse(value, Globalization.NumberStyles.AllowLeadingWhite Or Globalization.NumberStyles.AllowTrailingWhite, Globalization.CultureInfo.InvariantCulture)
        Return n.ToString(Globalization.CultureInfo.InvariantCulture)
    End Function

End Class
End Namespace
