' Reads NENB02 rows for a span of fiscal years and one prefecture, optionally narrowed to one
' insurer, and turns each row into a fixed-width text record with a set of sort keys. DNBOS33 and
' DNBOS34 differ only in the form number, "33" or "34", written into the record and into keys5.
' Both append to the class-level arrays ary and keys0 through keys5 at the index held in the
' shared counter DCNT, so results from successive calls accumulate and each new row lands one slot
' past the last. Per-row lookups go through Refer against 保険者マスタ, and the two-character year field
' comes from GetWareki.
Namespace KLTAN13
Partial Public Class FPDCLASSnH30
    ' 年度
    ' キー数

    ''' <summary>
    ''' DNBOS33データセット読出し
    ''' </summary>
    Public Function DNBOS33(g開始年度 As String, g終了年度 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' The reader is declared outside Try so that Finally can dispose it; it stays Nothing if
        ' ExecuteSql2 throws, which the Finally check allows for.
        Dim RS As Odbc.OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim DATA As String = ""
        Dim wUpdateDate As Date

        ' Only these four columns are read later, through the tb1_ aliases passed to RS(...).
        SQL = "select "
        SQL = SQL & " tb1.NENDO as tb1_NENDO"
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.TUKI As tb1_TUKI"
        SQL = SQL & " from NENB02 as tb1 "
        ' An empty insurer number selects every insurer in the prefecture; any other value adds an
        ' HCD equality filter, and the rest of the WHERE clause is the same in both branches.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' The year bounds are quoted with single quotes doubled. The prefecture code is
            ' inserted unquoted when IsNumeric accepts it, and otherwise TCD=NULL is written,
            ' which matches no row under standard SQL null comparison. A row also needs a 保険者マスタ
            ' entry for the same TCD and HCD, an N_FPD of 1 in 報告マスタ, and an HCD outside 901 to
            ' 914.
            SQL &= " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                & "  and " _
                & "  tb1.TCD=" & If(IsNumeric(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ), gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString, "NULL") & " " _
                & "and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and" _
                & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                & " and   HCD=tb1.HCD)=1" _
                & " and" _
                & " " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Same filters as the branch above, plus tb1.HCD equal to the insurer number, which is
            ' again inserted unquoted when numeric and as NULL otherwise.
            SQL &= " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                & "  and " _
                & "  tb1.TCD=" & If(IsNumeric(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ), gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString, "NULL") & "   " _
                & "and " _
                & "  tb1.HCD=" & If(IsNumeric(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ), gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString, "NULL") & " " _
                & "and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and" _
                & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                & " and   HCD=tb1.HCD)=1" _
                & " and" _
                & " " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') " _
                & ""
        End If
        ' Every exception inside Try is rethrown, so the caller never receives this False; a
        ' normal return always yields True.
        DNBOS33 = False
        Try
            RS = db.ExecuteSql2(SQL, -1)
            If RS.HasRows Then
                Do While RS.Read
                    ' New DateTime() is the default Date, which VB treats as equal to Nothing; the
                    ' keys1 step uses that test to detect a null TUKI.
                    Dim wToukiJyuriDate As Date = (New DateTime())
                    If IsDBNull(RS("tb1_TUKI")) = False Then
                        wToukiJyuriDate = RS("tb1_TUKI")
                    End If
                    ' NENDO must convert to a Date; if it cannot, the conversion throws and the
                    ' Catch rethrows the error with the method name.
                    Dim wNendoDate As Date = RS("tb1_NENDO")
                    ' An OLDHCD of "0" counts as no old number. The insurer number written out is
                    ' therefore the old one when it is set and the current HCD otherwise, and IIf
                    ' evaluates both branches either way.
                    Dim wOldHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & RS("tb1_TCD") & " and " & "HCD=" & RS("tb1_HCD"))
                    If wOldHCD = "0" Then
                        wOldHCD = ""
                    End If
                    Dim wHokensha_sho As String = IIf(wOldHCD <> "", wOldHCD, RS("tb1_HCD"))

                    ' Each row grows every array by one so that index DCNT is valid; ReDim
                    ' Preserve copies the existing elements, and keys0 is resized but not filled
                    ' here.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    ' DATA is reused across rows and must be cleared before each record is built.
                    DATA = ""
                    ' Takes two characters starting at index 5 of GetWareki's result; a result
                    ' shorter than seven characters throws ArgumentOutOfRangeException.
                    DATA &= GetWareki(RS("tb1_NENDO")).Substring(5, 2) ' 1～2：年度
                    DATA &= "0000" ' 2～6：管理コード
                    ' These formats pad but never truncate: TCD 7 gives "07" and insurer 45 gives
                    ' "045", but insurer 1234 stays "1234" and widens the record. A value that
                    ' does not parse as an integer throws FormatException.
                    DATA &= Int32.Parse(RS("tb1_TCD")).ToString("00").ToString ' 6～7：都道府県コード
                    DATA &= Int32.Parse(wHokensha_sho).ToString("000").ToString ' 8～10：保険者番号枝番
                    DATA &= "B " ' 10～12：空白
                    DATA &= "33" ' 12～14：帳票番号
                    DATA &= "2" ' 14～15：：出力区分
                    wUpdateDate = Date.Today
                    DATA &= wUpdateDate.ToString("yyMMdd").ToString ' 15～21：データ作成日
                    DATA &= "0000" ' 21～25：管理コード
                    ' HCD 0, 888 or 999 gets classification "0"; any other insurer gets its DIV
                    ' from 保険者マスタ, where + 0 forces a number that ToString("0") writes with no
                    ' decimals. Because Or and IIf evaluate every operand, the DIV lookup runs on
                    ' every row. At nominal widths the record so far is 2+4+2+3+2+2+1+6+4+1 = 27
                    ' characters.
                    DATA &= IIf((RS("tb1_HCD") = 0 Or RS("tb1_HCD") = 888 Or RS("tb1_HCD") = 999), "0", (Refer("保険者マスタ", "DIV", "TCD=" & RS("tb1_TCD") & " And " & "HCD" & "=" & RS("tb1_HCD")) + 0).ToString("0").ToString) ' 25：分類

                    ' The remaining fields are fixed blanks and fifteen 13-digit zero counters, so
                    ' the record totals 27 + 26 + 8 + 195 = 256 characters when the earlier parts
                    ' have their nominal widths.
                    DATA &= "             " ' 28～41：（予備）
                    DATA &= "             " ' 41～54：（予備）
                    DATA &= "        " ' 54～61：被保険者(管理)番号
                    DATA &= "0000000000000" ' 61～74：数値（一般寝たきり２）
                    DATA &= "0000000000000" ' 74～87：数値（一般寝たきり１）
                    DATA &= "0000000000000" ' 87～100：数値（一般自立度Ｃ２）
                    DATA &= "0000000000000" ' 100～113：数値（一般自立度Ｃ1）
                    DATA &= "0000000000000" ' 113～126：数値（一般自立度Ｂ２）
                    DATA &= "0000000000000" ' 126～139：数値（一般自立度Ｂ１）
                    DATA &= "0000000000000" ' 139～152：数値（一般自立度Ａ２）
                    DATA &= "0000000000000" ' 152～165：数値（一般自立度Ａ１）
                    DATA &= "0000000000000" ' 165～178：数値（要支援２）
                    DATA &= "0000000000000" ' 178～191：数値（高齢者一般計）
                    DATA &= "0000000000000" ' 191～204：数値（要支援１）
                    DATA &= "0000000000000" ' 204～217：数値（要介護度１）
                    DATA &= "0000000000000" ' 217～230：数値（要介護度２）
                    DATA &= "0000000000000" ' 230～243：数値（要介護度３）
                    DATA &= "0000000000000" ' 243～256：数値（要介護度４）

                    ' 年度
                    If wToukiJyuriDate = Nothing Then
                        ' keys1 takes the TUKI year and falls back to the NENDO year when TUKI was
                        ' null and the default Date remained.
                        keys1(DCNT) = wNendoDate.ToString("yyyy")
                    Else
                        keys1(DCNT) = wToukiJyuriDate.ToString("yyyy")
                    End If
                    ' Maps HCD 0 to "121", 999 to "122", 888 to "123", and every other insurer to
                    ' "221". For example, HCD 888 gives "123" here and classification "0" in the
                    ' record.
                    keys2(DCNT) = IIf(RS("tb1_HCD") = 0, "121", IIf(RS("tb1_HCD") = 999, "122", IIf(RS("tb1_HCD") = 888, "123", "221")))
                    ' 都道府県コード
                    keys3(DCNT) = Int32.Parse(RS("tb1_TCD")).ToString("00").ToString
                    ' 保険者番号
                    keys4(DCNT) = Int32.Parse(wHokensha_sho).ToString("000").ToString
                    ' 帳票番号
                    keys5(DCNT) = "33"
                    ' The record is stored at the same index as its keys, so ary(i) and keys1(i)
                    ' through keys5(i) describe one row.
                    ary(DCNT) = DATA
                Loop
            End If
        Catch ex As Exception
            ' Parse, conversion and lookup failures are all wrapped here, with the method name
            ' prefixed to the message and the original kept as the inner exception.
            Throw New Exception("DNBOS33 " & ex.Message, ex)
        Finally
            ' Runs on success and failure alike, releasing the reader once reading ends.
            If RS IsNot Nothing Then
                RS.Dispose()
            End If
        End Try
        ' Reached only when the query and every row have succeeded.
        DNBOS33 = True
    End Function
    ''' <summary>
    ''' DNBOS34データセット読出し
    ''' </summary>
    Public Function DNBOS34(g開始年度 As String, g終了年度 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' Follows DNBOS33 step for step, except that "34" is written as the form number and as
        ' keys5. A change to one method usually needs the same change in the other.
        Dim RS As Odbc.OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim DATA As String = ""
        Dim wUpdateDate As Date

        SQL = "select "
        SQL = SQL & " tb1.NENDO as tb1_NENDO"
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.TUKI As tb1_TUKI"
        SQL = SQL & " from NENB02 as tb1 "
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL &= " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                & "  and " _
                & "  tb1.TCD=" & If(IsNumeric(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ), gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString, "NULL") & " " _
                & "and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and" _
                & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                & " and   HCD=tb1.HCD)=1" _
                & " and" _
                & " " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' The insurer-filter branch, with the same filters as in DNBOS33.
            SQL &= " where " _
                         & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                 & "  and " _
                 & "  tb1.TCD=" & If(IsNumeric(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ), gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString, "NULL") & "   " _
                & "and " _
                & "  tb1.HCD=" & If(IsNumeric(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ), gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString, "NULL") & " " _
                & "and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and" _
                & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                & " and   HCD=tb1.HCD)=1" _
                & " and" _
                & " " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') " _
                & ""
        End If
        DNBOS34 = False
        Try
            ' Shares DCNT and the arrays with DNBOS33, so if this runs after DNBOS33, the "34"
            ' records are appended after the "33" ones.
            RS = db.ExecuteSql2(SQL, -1)
            If RS.HasRows Then
                Do While RS.Read
                    Dim wToukiJyuriDate As Date = (New DateTime())
                    If IsDBNull(RS("tb1_TUKI")) = False Then
                        wToukiJyuriDate = RS("tb1_TUKI")
                    End If
                    Dim wNendoDate As Date = RS("tb1_NENDO")
                    Dim wOldHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & RS("tb1_TCD") & " and " & "HCD=" & RS("tb1_HCD"))
                    If wOldHCD = "0" Then
                        wOldHCD = ""
                    End If
                    Dim wHokensha_sho As String = IIf(wOldHCD <> "", wOldHCD, RS("tb1_HCD"))

                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    DATA = ""
                    DATA &= GetWareki(RS("tb1_NENDO")).Substring(5, 2) ' 1～2：年度
                    DATA &= "0000" ' 2～6：管理コード
                    DATA &= Int32.Parse(RS("tb1_TCD")).ToString("00").ToString ' 6～7：都道府県コード
                    DATA &= Int32.Parse(wHokensha_sho).ToString("000").ToString ' 8～10：保険者番号枝番
                    DATA &= "B " ' 10～12：空白
                    ' This form number is the only field that distinguishes these records from the
                    ' ones DNBOS33 builds.
                    DATA &= "34" ' 12～14：帳票番号
                    DATA &= "2" ' 14～15：：出力区分
                    wUpdateDate = Date.Today
                    DATA &= wUpdateDate.ToString("yyMMdd").ToString ' 15～21：データ作成日
                    DATA &= "0000" ' 21～25：管理コード
                    DATA &= IIf((RS("tb1_HCD") = 0 Or RS("tb1_HCD") = 888 Or RS("tb1_HCD") = 999), "0", (Refer("保険者マスタ", "DIV", "TCD=" & RS("tb1_TCD") & " And " & "HCD" & "=" & RS("tb1_HCD")) + 0).ToString("0").ToString) ' 25：分類

                    DATA &= "             " ' 28～41：（予備）
                    DATA &= "             " ' 41～54：（予備）
                    DATA &= "        " ' 54～61：被保険者(管理)番号
                    DATA &= "0000000000000" ' 61～74：数値（一般寝たきり２）
                    DATA &= "0000000000000" ' 74～87：数値（一般寝たきり１）
                    DATA &= "0000000000000" ' 87～100：数値（一般自立度Ｃ２）
                    DATA &= "0000000000000" ' 100～113：数値（一般自立度Ｃ1）
                    DATA &= "0000000000000" ' 113～126：数値（一般自立度Ｂ２）
                    DATA &= "0000000000000" ' 126～139：数値（一般自立度Ｂ１）
                    DATA &= "0000000000000" ' 139～152：数値（一般自立度Ａ２）
                    DATA &= "0000000000000" ' 152～165：数値（一般自立度Ａ１）
                    DATA &= "0000000000000" ' 165～178：数値（要支援２）
                    DATA &= "0000000000000" ' 178～191：数値（高齢者一般計）
                    DATA &= "0000000000000" ' 191～204：数値（要支援１）
                    DATA &= "0000000000000" ' 204～217：数値（要介護度１）
                    DATA &= "0000000000000" ' 217～230：数値（要介護度２）
                    DATA &= "0000000000000" ' 230～243：数値（要介護度３）
                    DATA &= "0000000000000" ' 243～256：数値（要介護度４）

                    ' 年度
                    If wToukiJyuriDate = Nothing Then
                        keys1(DCNT) = wNendoDate.ToString("yyyy")
                    Else
                        keys1(DCNT) = wToukiJyuriDate.ToString("yyyy")
                    End If
                    ' Uses the same HCD-to-key mapping as DNBOS33: 0 gives "121", 999 gives "122",
                    ' 888 gives "123" and all others give "221".
                    keys2(DCNT) = IIf(RS("tb1_HCD") = 0, "121", IIf(RS("tb1_HCD") = 999, "122", IIf(RS("tb1_HCD") = 888, "123", "221")))
                    ' 都道府県コード
                    keys3(DCNT) = Int32.Parse(RS("tb1_TCD")).ToString("00").ToString
                    ' 保険者番号
                    keys4(DCNT) = Int32.Parse(wHokensha_sho).ToString("000").ToString
                    ' 帳票番号
                    keys5(DCNT) = "34"
                    ary(DCNT) = DATA
                Loop
            End If
        Catch ex As Exception
            ' The "DNBOS34 " prefix shows which reader failed when both run in one pass.
            Throw New Exception("DNBOS34 " & ex.Message, ex)
        Finally
            If RS IsNot Nothing Then
                RS.Dispose()
            End If
        End Try
        DNBOS34 = True
    End Function
End Class
End Namespace
