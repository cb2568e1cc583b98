' Builds one fixed-width header record for each qualifying row of table NENE2, in three functions
' that differ only in the form number they write: "03", "04" or "05". Each function builds a query
' from a start and end year, a prefecture number and an optional insurer number, then reads the
' matching rows. For each row it appends the header string to the class-level array ary, and its
' key values to keys1 through keys5, at the shared index DCNT. DCNT is only ever incremented here
' and the arrays are grown with ReDim Preserve, so records from successive calls pile up in call
' order. Each function either returns True or throws an exception whose message starts with its
' own name.
Imports System
Imports System.Linq
Imports System.Web.HttpContext
Imports System.Data.Odbc
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

#Region "DNE2-03"
    ''' <summary>
    ''' Appends one header record for form "03" per matching row. A start and end year are required,
    ''' and so is a prefecture number. An empty insurer number selects every insurer of that
    ''' prefecture. A query that finds no rows adds nothing and still returns True.
    ''' </summary>
    Function DNE2OS03(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim rssq As OdbcDataReader = Nothing
        Dim rs2sq As OdbcDataReader = Nothing
        Dim g被保険者数 As Integer '累
        Dim dheader_ As String
        Dim drecord1_ As String

        dheader_ = ""
        drecord1_ = ""
        Dim gNENDO As String = ""
        Dim gTCD As String = ""
        Dim gHCD As String = ""
        Dim gTS As String = ""
        Dim gTSU As String = ""
        Dim CSVHeaderCount As Integer
        Dim sql As String = ""

        ' Each column is aliased with a tb1_ prefix, and the loop below reads the values back by
        ' those aliases, so a renamed alias must be renamed in both places.
        sql = "select "
        sql = sql & " tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.TUKI As tb1_TUKI"
        sql = sql & " from NENE2 as tb1 "
        ' The two branches differ only in the extra tb1.HCD condition. An empty insurer number
        ' selects every insurer of the prefecture, and any other value narrows the query to that
        ' one insurer.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' BETWEEN includes both end years. Single quotes in the year strings are doubled so
            ' they stay inside the literals. Val keeps only the leading numeric part of the
            ' prefecture number, so "01" becomes 1 and a non-numeric value becomes 0. A row is
            ' kept only when the insurer exists in 保険者マスタ and 報告マスタ holds N_FPD = 1 for it. A
            ' missing 報告マスタ row makes that comparison NULL, which drops the row. Insurer codes 901
            ' through 914 are always excluded.
            sql = sql & " where " _
                  & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                     & "  and " _
                      & "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() _
                     & " and " _
                     & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD " _
                     & "and TCD=tb1.TCD) " _
                     & " and " _
                     & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                     & " and   HCD=tb1.HCD)=1 " _
                     & "and " _
                     & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Val turns the insurer number into a plain number, so "007" is matched as 7.
            sql = sql & " where " _
                  & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                     & "  and " _
                      & "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() _
                      & "   and " _
                      & "  tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() _
                     & " and " _
                     & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD " _
                     & "and TCD=tb1.TCD) " _
                     & " and " _
                     & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                     & " and   HCD=tb1.HCD)=1 " _
                     & "and " _
                     & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' The function returns False only if it ends before reaching the final assignment. Any
        ' failure inside the Try is rethrown, so a caller never actually sees False.
        DNE2OS03 = False
        Try
            ' HasRows guards the loop, so an empty result leaves DCNT and the arrays untouched.
            rssq = db.ExecuteSql2(sql, -1)
            If rssq.HasRows Then
                '-----2019/09/06
                Do While rssq.Read()
                    ' If TUKI is NULL, g月度 keeps the default DateTime value. The keys1 choice
                    ' further down tests for exactly that default.
                    Dim g月度 As DateTime = New DateTime()
                    If Not IsDBNull(rssq("tb1_TUKI")) Then
                        g月度 = rssq("tb1_TUKI")
                    End If
                    ' g月度 and g年度 are read from each row, so every record from this call gets
                    ' the keys1 year of its own row.
                    Dim g年度 As DateTime = rssq("tb1_NENDO")
                    Dim readHCD As String '旧保険者番号暫定対策 2019/09/06
                    ' OLDHCD is looked up by TCD and HCD. A result of "0" counts as no
                    ' old number.
                    readHCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & rssq("tb1_TCD") & " and " & "HCD=" & rssq("tb1_HCD"))
                    If readHCD = "0" Then
                        readHCD = ""
                    End If

                    Dim keyHCD As String '旧保険者番号暫定対策 2019/09/06 2019/06/18
                    ' IIf returns an Object that is converted to String here. An OLDHCD of "123"
                    ' gives keyHCD "123", while "0" or an empty result falls back to the row's own
                    ' HCD.
                    keyHCD = IIf(readHCD <> "", readHCD, rssq("tb1_HCD"))
                    ' DCNT is incremented before the arrays are grown, so each new record goes
                    ' into the slot whose index equals the new DCNT. All the arrays share that
                    ' upper bound afterwards.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)  '行数をあらかじめ確保
                    ' keys0 is grown with the others but not assigned in this function, so it
                    ' keeps the same upper bound as ary and keys1 to keys5.
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    g被保険者数 = 0
                    'dHEADER
                    'H36.4 CHANGE
                    dheader_ = ""
                    '1
                    dheader_ = dheader_ & GetWareki(rssq("tb1_NENDO")).Substring(5, 2) '①年度
                    dheader_ = dheader_ & "0000" '②保険者番号
                    ' Integer.Parse pads the prefecture number to at least two digits, so 1
                    ' becomes "01". A non-numeric value throws FormatException.
                    dheader_ = dheader_ & Integer.Parse(rssq("tb1_TCD")).ToString("00").ToString()
                    ' The insurer part uses keyHCD, so an insurer with an old number is written
                    ' under that old number. The "000" format pads 7 to "007" but leaves 1234 as
                    ' four digits, which lengthens the record.
                    dheader_ = dheader_ & Integer.Parse(keyHCD).ToString("000").ToString()
                    '2
                    dheader_ = dheader_ & "E2" '③帳票ID
                    dheader_ = dheader_ & "03" '④様式番号
                    dheader_ = dheader_ & "2" '⑤出力区分
                    '3
                    dheader_ = dheader_ & System.DateTime.Today.ToString("yyMMdd").ToString '⑥サイト作成年月日
                    ' The next field is "0" for insurer codes 0, 888 and 999, and otherwise the
                    ' DIV value from 保険者マスタ. The "+ 0" converts that value to a number before it
                    ' is formatted as a whole number. Because IIf evaluates both arguments, the
                    ' DIV lookup and its conversion run for every row, even when "0" is chosen.
                    dheader_ = dheader_ & "0000"
                    '4
                    dheader_ = dheader_ & IIf((rssq("tb1_HCD") = 0 Or rssq("tb1_HCD") = 888 Or rssq("tb1_HCD") = 999), "0", (Refer("保険者マスタ", "DIV", "TCD=" & rssq("tb1_TCD") & " And " & "HCD" & "=" & rssq("tb1_HCD")) + 0).ToString("0").ToString()) '①広域連合コード
                    'H30.4 CHANGE
                    dheader_ = dheader_ & "             " '②国保組合コード
                    dheader_ = dheader_ & "             " '③事業所コード
                    dheader_ = dheader_ & "        " '④作成年月日
                    'H36.4 CHANGE TO openseの出力に合わせる。
                    '5
                    dheader_ = dheader_ & "0000000000000" '①帳票ID
                    dheader_ = dheader_ & "0000000000000" '②帳票ID
                    dheader_ = dheader_ & "0000000000000" '③帳票ID
                    dheader_ = dheader_ & "0000000000000" '④帳票ID
                    dheader_ = dheader_ & "0000000000000" '⑤帳票ID
                    dheader_ = dheader_ & "0000000000000" '⑥帳票ID
                    dheader_ = dheader_ & "0000000000000" '⑦帳票ID
                    dheader_ = dheader_ & "0000000000000" '⑧帳票ID
                    dheader_ = dheader_ & "0000000000000" '⑨帳票ID
                    dheader_ = dheader_ & "0000000000000" '⑩帳票ID
                    dheader_ = dheader_ & "0000000000000" '⑪帳票ID
                    dheader_ = dheader_ & "0000000000000" '⑫帳票ID
                    dheader_ = dheader_ & "0000000000000" '⑬帳票ID
                    dheader_ = dheader_ & "0000000000000" '⑭帳票ID
                    dheader_ = dheader_ & "0000000000000" '⑮帳票ID
                    'H36.4 CHNGE
                    If g月度 = New Date() Then
                        ' If TUKI is present, its year is used. Otherwise the year of NENDO is
                        ' used.
                        keys1(DCNT) = g年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = g月度.ToString("yyyy")
                    End If
                    ' keys2 is always "252" and keys5 holds the form number. keys3 and keys4 are
                    ' built exactly like the prefecture and insurer parts of the header, so the
                    ' keys always agree with ary at the same index.
                    keys2(DCNT) = "252"
                    keys3(DCNT) = Integer.Parse(rssq("tb1_TCD")).ToString("00").ToString()
                    keys4(DCNT) = Integer.Parse(keyHCD).ToString("000").ToString()
                    keys5(DCNT) = "03"
                    ' The header is stored last, after all the keys for this index have been set.
                    ary(DCNT) = dheader_
                Loop
            End If
        Catch ex As Exception
            ' The original exception is kept as InnerException, and the message prefix names which
            ' of the three functions failed.
            Throw New Exception("DNE2OS03 " & ex.Message, ex)
        Finally
            ' Releases the reader on every path where one was opened, including after a failure while reading rows.
            If rssq IsNot Nothing Then rssq.Dispose()
        End Try

        ' Reached only after every row has been read and appended.
        DNE2OS03 = True
    End Function
#End Region
#Region "DNE2-04"
    ''' <summary>
    ''' Same as DNE2OS03, except that it writes form number "04" in the header and in keys5. A
    ''' change to one of the three functions usually has to be repeated in the other two.
    ''' </summary>
    Function DNE2OS04(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim rssq As OdbcDataReader = Nothing
        Dim rs2sq As OdbcDataReader = Nothing
        Dim g被保険者数 As Integer '累
        Dim dheader_ As String
        Dim drecord1_ As String

        dheader_ = ""
        drecord1_ = ""
        Dim gNENDO As String = ""
        Dim gTCD As String = ""
        Dim gHCD As String = ""
        Dim gTS As String = ""
        Dim gTSU As String = ""
        Dim CSVHeaderCount As Integer
        Dim sql As String = ""

        sql = "select "
        sql = sql & " tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.TUKI As tb1_TUKI"
        sql = sql & " from NENE2 as tb1 "
        ' Same branch as in DNE2OS03: an empty insurer number means every insurer of the
        ' prefecture.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql = sql & " where " _
                  & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                     & "  and " _
                      & "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() _
                     & " and " _
                     & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD " _
                     & "and TCD=tb1.TCD) " _
                     & " and " _
                     & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                     & " and   HCD=tb1.HCD)=1 " _
                     & "and " _
                     & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            sql = sql & " where " _
                  & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                     & "  and " _
                      & "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() _
                      & "   and " _
                      & "  tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() _
                     & " and " _
                     & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD " _
                     & "and TCD=tb1.TCD) " _
                     & " and " _
                     & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                     & " and   HCD=tb1.HCD)=1 " _
                     & "and " _
                     & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' As in DNE2OS03, False is never returned, because every failure path rethrows.
        DNE2OS04 = False
        Try
            ' The reader is held in rssq until the Finally block disposes of it, on success or on
            ' failure.
            rssq = db.ExecuteSql2(sql, -1)
            If rssq.HasRows Then
                '-----2019/09/06
                Do While rssq.Read()
                    Dim g月度 As DateTime = New DateTime()
                    ' A NULL TUKI leaves g月度 at the default DateTime, which later selects the
                    ' NENDO year for keys1.
                    If Not IsDBNull(rssq("tb1_TUKI")) Then
                        g月度 = rssq("tb1_TUKI")
                    End If
                    Dim g年度 As DateTime = rssq("tb1_NENDO")
                    Dim readHCD As String '旧保険者番号暫定対策 2019/09/06
                    ' This lookup runs once per row, so a large result makes one extra query per
                    ' record.
                    readHCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & rssq("tb1_TCD") & " and " & "HCD=" & rssq("tb1_HCD"))
                    If readHCD = "0" Then
                        readHCD = ""
                    End If

                    Dim keyHCD As String '旧保険者番号暫定対策 2019/09/06 2019/06/18
                    ' An old insurer number, when present, replaces the row's HCD in both the
                    ' header and keys4.
                    keyHCD = IIf(readHCD <> "", readHCD, rssq("tb1_HCD"))
                    ' The index continues from whatever DCNT was before this call, so records for
                    ' form "04" follow any records already added for form "03".
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)  '行数をあらかじめ確保
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    g被保険者数 = 0
                    'dHEADER
                    'H36.4 CHANGE
                    dheader_ = ""
                    '1
                    dheader_ = dheader_ & GetWareki(rssq("tb1_NENDO")).Substring(5, 2) '①年度
                    dheader_ = dheader_ & "0000" '②保険者番号
                    dheader_ = dheader_ & Integer.Parse(rssq("tb1_TCD")).ToString("00").ToString()
                    ' Four-digit insurer numbers produce a longer header, because "000" only pads
                    ' and never truncates.
                    dheader_ = dheader_ & Integer.Parse(keyHCD).ToString("000").ToString()
                    '2
                    dheader_ = dheader_ & "E2" '③帳票ID
                    ' This form number is the only header difference from DNE2OS03 and DNE2OS05.
                    dheader_ = dheader_ & "04" '④様式番号
                    dheader_ = dheader_ & "2" '⑤出力区分
                    '3
                    dheader_ = dheader_ & System.DateTime.Today.ToString("yyMMdd").ToString '⑥サイト作成年月日
                    dheader_ = dheader_ & "0000"
                    '4
                    dheader_ = dheader_ & IIf((rssq("tb1_HCD") = 0 Or rssq("tb1_HCD") = 888 Or rssq("tb1_HCD") = 999), "0", (Refer("保険者マスタ", "DIV", "TCD=" & rssq("tb1_TCD") & " And " & "HCD" & "=" & rssq("tb1_HCD")) + 0).ToString("0").ToString()) '①広域連合コード
                    'H30.4 CHANGE
                    dheader_ = dheader_ & "             " '②国保組合コード
                    dheader_ = dheader_ & "             " '③事業所コード
                    dheader_ = dheader_ & "        " '④作成年月日
                    'H36.4 CHANGE TO openseの出力に合わせる。
                    '5
                    dheader_ = dheader_ & "0000000000000" '①帳票ID
                    dheader_ = dheader_ & "0000000000000" '②帳票ID
                    dheader_ = dheader_ & "0000000000000" '③帳票ID
                    dheader_ = dheader_ & "0000000000000" '④帳票ID
                    dheader_ = dheader_ & "0000000000000" '⑤帳票ID
                    dheader_ = dheader_ & "0000000000000" '⑥帳票ID
                    dheader_ = dheader_ & "0000000000000" '⑦帳票ID
                    dheader_ = dheader_ & "0000000000000" '⑧帳票ID
                    dheader_ = dheader_ & "0000000000000" '⑨帳票ID
                    dheader_ = dheader_ & "0000000000000" '⑩帳票ID
                    dheader_ = dheader_ & "0000000000000" '⑪帳票ID
                    dheader_ = dheader_ & "0000000000000" '⑫帳票ID
                    dheader_ = dheader_ & "0000000000000" '⑬帳票ID
                    dheader_ = dheader_ & "0000000000000" '⑭帳票ID
                    dheader_ = dheader_ & "0000000000000" '⑮帳票ID
                    'H36.4 CHNGE
                    If g月度 = New Date() Then
                        ' Chosen when TUKI was NULL.
                        keys1(DCNT) = g年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = g月度.ToString("yyyy")
                    End If
                    keys2(DCNT) = "252"
                    keys3(DCNT) = Integer.Parse(rssq("tb1_TCD")).ToString("00").ToString()
                    keys4(DCNT) = Integer.Parse(keyHCD).ToString("000").ToString()
                    ' keys5 repeats the form number written into the header above.
                    keys5(DCNT) = "04"
                    ary(DCNT) = dheader_
                Loop
            End If
        Catch ex As Exception
            ' The "DNE2OS04 " prefix tells this form's failures apart from those of the other two.
            Throw New Exception("DNE2OS04 " & ex.Message, ex)
        Finally
            ' Disposes of the reader even when the loop stopped on an exception.
            If rssq IsNot Nothing Then rssq.Dispose()
        End Try

        DNE2OS04 = True
    End Function
#End Region
#Region "DNE2-05"
    ''' <summary>
    ''' Same as DNE2OS03, except that it writes form number "05" in the header and in keys5. Its
    ''' records are appended after those of any earlier call.
    ''' </summary>
    Function DNE2OS05(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim rssq As OdbcDataReader = Nothing
        Dim rs2sq As OdbcDataReader = Nothing
        Dim g被保険者数 As Integer '累
        Dim dheader_ As String
        Dim drecord1_ As String

        dheader_ = ""
        drecord1_ = ""
        Dim gNENDO As String = ""
        Dim gTCD As String = ""
        Dim gHCD As String = ""
        Dim gTS As String = ""
        Dim gTSU As String = ""
        Dim CSVHeaderCount As Integer
        Dim sql As String = ""

        sql = "select "
        sql = sql & " tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.TUKI As tb1_TUKI"
        sql = sql & " from NENE2 as tb1 "
        ' An empty insurer number selects every qualifying insurer of the prefecture; otherwise
        ' only the given one is read.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql = sql & " where " _
                  & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                     & "  and " _
                      & "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() _
                     & " and " _
                     & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD " _
                     & "and TCD=tb1.TCD) " _
                     & " and " _
                     & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                     & " and   HCD=tb1.HCD)=1 " _
                     & "and " _
                     & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' The year strings are quoted with doubled single quotes, while the prefecture and
            ' insurer numbers go in unquoted after Val.
            sql = sql & " where " _
                  & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                     & "  and " _
                      & "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() _
                      & "   and " _
                      & "  tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() _
                     & " and " _
                     & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD " _
                     & "and TCD=tb1.TCD) " _
                     & " and " _
                     & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                     & " and   HCD=tb1.HCD)=1 " _
                     & "and " _
                     & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' The function either returns True or throws, as in the other two.
        DNE2OS05 = False
        Try
            ' HasRows below prevents any array growth when nothing matches.
            rssq = db.ExecuteSql2(sql, -1)
            If rssq.HasRows Then
                '-----2019/09/06
                Do While rssq.Read()
                    Dim g月度 As DateTime = New DateTime()
                    If Not IsDBNull(rssq("tb1_TUKI")) Then
                        g月度 = rssq("tb1_TUKI")
                    End If
                    ' NENDO must hold a value convertible to DateTime. A NULL here throws, and the
                    ' Catch rethrows that failure with this function's name.
                    Dim g年度 As DateTime = rssq("tb1_NENDO")
                    Dim readHCD As String '旧保険者番号暫定対策 2019/09/06
                    readHCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & rssq("tb1_TCD") & " and " & "HCD=" & rssq("tb1_HCD"))
                    If readHCD = "0" Then
                        readHCD = ""
                    End If

                    Dim keyHCD As String '旧保険者番号暫定対策 2019/09/06 2019/06/18
                    ' When the lookup gives "0", readHCD has already been emptied, so the row's
                    ' own HCD is used.
                    keyHCD = IIf(readHCD <> "", readHCD, rssq("tb1_HCD"))
                    ' The shared counter and arrays grow together; ary and keys0 to keys5 all end
                    ' with upper bound DCNT.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)  '行数をあらかじめ確保
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    g被保険者数 = 0
                    'dHEADER
                    'H36.4 CHANGE
                    dheader_ = ""
                    '1
                    dheader_ = dheader_ & GetWareki(rssq("tb1_NENDO")).Substring(5, 2) '①年度
                    dheader_ = dheader_ & "0000" '②保険者番号
                    dheader_ = dheader_ & Integer.Parse(rssq("tb1_TCD")).ToString("00").ToString()
                    ' Padded to three digits like keys4 below, so the header and key always match.
                    dheader_ = dheader_ & Integer.Parse(keyHCD).ToString("000").ToString()
                    '2
                    dheader_ = dheader_ & "E2" '③帳票ID
                    ' Form number "05", mirrored in keys5.
                    dheader_ = dheader_ & "05" '④様式番号
                    dheader_ = dheader_ & "2" '⑤出力区分
                    '3
                    dheader_ = dheader_ & System.DateTime.Today.ToString("yyMMdd").ToString '⑥サイト作成年月日
                    dheader_ = dheader_ & "0000"
                    '4
                    dheader_ = dheader_ & IIf((rssq("tb1_HCD") = 0 Or rssq("tb1_HCD") = 888 Or rssq("tb1_HCD") = 999), "0", (Refer("保険者マスタ", "DIV", "TCD=" & rssq("tb1_TCD") & " And " & "HCD" & "=" & rssq("tb1_HCD")) + 0).ToString("0").ToString()) '①広域連合コード
                    'H30.4 CHANGE
                    dheader_ = dheader_ & "             " '②国保組合コード
                    ' Space-filled, as in the other two functions.
                    dheader_ = dheader_ & "             " '③事業所コード
                    dheader_ = dheader_ & "        " '④作成年月日
                    'H36.4 CHANGE TO openseの出力に合わせる。
                    '5
                    dheader_ = dheader_ & "0000000000000" '①帳票ID
                    dheader_ = dheader_ & "0000000000000" '②帳票ID
                    dheader_ = dheader_ & "0000000000000" '③帳票ID
                    dheader_ = dheader_ & "0000000000000" '④帳票ID
                    dheader_ = dheader_ & "0000000000000" '⑤帳票ID
                    dheader_ = dheader_ & "0000000000000" '⑥帳票ID
                    dheader_ = dheader_ & "0000000000000" '⑦帳票ID
                    dheader_ = dheader_ & "0000000000000" '⑧帳票ID
                    dheader_ = dheader_ & "0000000000000" '⑨帳票ID
                    dheader_ = dheader_ & "0000000000000" '⑩帳票ID
                    dheader_ = dheader_ & "0000000000000" '⑪帳票ID
                    dheader_ = dheader_ & "0000000000000" '⑫帳票ID
                    dheader_ = dheader_ & "0000000000000" '⑬帳票ID
                    dheader_ = dheader_ & "0000000000000" '⑭帳票ID
                    dheader_ = dheader_ & "0000000000000" '⑮帳票ID
                    'H36.4 CHNGE
                    If g月度 = New Date() Then
                        ' Used when TUKI was NULL, leaving g月度 at its default.
                        keys1(DCNT) = g年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = g月度.ToString("yyyy")
                    End If
                    keys2(DCNT) = "252"
                    keys3(DCNT) = Integer.Parse(rssq("tb1_TCD")).ToString("00").ToString()
                    ' Same formatting as the insurer part of the header, so an insurer number of 7
                    ' gives "007".
                    keys4(DCNT) = Integer.Parse(keyHCD).ToString("000").ToString()
                    keys5(DCNT) = "05"
                    ary(DCNT) = dheader_
                Loop
            End If
        Catch ex As Exception
            ' Wraps any failure with the "DNE2OS05 " prefix and keeps the cause as InnerException.
            Throw New Exception("DNE2OS05 " & ex.Message, ex)
        Finally
            ' Disposes of the reader on every exit from the Try, including failures.
            If rssq IsNot Nothing Then rssq.Dispose()
        End Try

        ' Reached only after all rows have been appended.
        DNE2OS05 = True
    End Function
#End Region
End Class
End Namespace
