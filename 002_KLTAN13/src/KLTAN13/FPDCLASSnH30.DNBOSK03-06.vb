' Four extraction routines each query the NENB県 table for one prefecture code and a range of
' years, optionally narrowed to one insurer code, and turn every returned row into one fixed-width
' text record for table number 03, 04, 05 or 06. Records and their key values are appended to the
' class-level arrays ary and keys0 to keys5, with the shared counter DCNT giving the index, so
' consecutive calls add to the same arrays rather than replacing them. Only DNBOSK03 copies stored
' amounts into its record; the other three write the same header with every amount field set to
' zeros. Each routine returns True after its loop and otherwise throws, wrapping the error with
' its own name.
Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    '★総括票KEYデータ抽出作成
    Public Function DNBOSK03(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        '年度
        Dim myReader As OdbcDataReader = Nothing
        ' Builds one table-03 record per qualifying row. Its five variable amount fields come from
        ' N0B036, N0B038, N0B040, N0B041 and N0B042, and all other amount fields are fixed zeros.
        ' The caller must have DCNT and the arrays ready, since this method only grows them.
        Dim strSELECT As String = ""
        Dim strWrite As String = ""
        strSELECT = "select "
        strSELECT &= " tb1.NENDO as tb1_NENDO"
        strSELECT &= ",tb1.TCD as tb1_TCD"
        strSELECT &= ",tb1.N0B036 as tb1_N0B036"
        strSELECT &= ",tb1.N0B038 as tb1_N0B038"
        strSELECT &= ",tb1.N0B040 as tb1_N0B040"
        strSELECT &= ",tb1.N0B041 as tb1_N0B041"
        strSELECT &= ",tb1.N0B042 as tb1_N0B042"
        strSELECT &= ",tb1.TUKI As tb1_TUKI"
        strSELECT &= " from NENB県 as tb1 "
        ' An empty insurer number leaves HCD unfiltered, so every insurer under the prefecture
        ' that passes the two master-table checks contributes its own row, and therefore its own
        ' record. Rows are not grouped, so three insurers give three records with identical key
        ' values.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Single quotes in the year bounds are doubled so they stay inside the SQL literals.
            ' The prefecture number goes through Val, which reads leading digits and gives 0 for
            ' an empty or non-numeric string, so "13" becomes TCD=13 and "" becomes TCD=0. EXISTS
            ' keeps only rows whose HCD and TCD pair is in 保険者マスタ, and the scalar subquery keeps
            ' only rows whose 報告マスタ entry has N_FPD = 1; a missing 報告マスタ row yields NULL, which
            ' never equals 1, so that row is dropped.
            strSELECT &= " where " &
                " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
                "  and " &
                "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() &
                " and " &
                "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                " and " &
                "  (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
        Else
            ' Same filter plus tb1.HCD equal to Val of the insurer number, so a value like "0123"
            ' is sent as 123.
            strSELECT &= " where " &
                " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
                "  and " &
                "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() &
                "   and " &
                "  tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() &
                " and " &
                "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                " and " &
                "  (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 "
        End If
        ' The return value starts False, but every failure inside the Try is rethrown, so a caller
        ' sees either True or an exception.
        DNBOSK03 = False

        Try
            ' The reader is opened inside the Try so that the Finally block disposes it even when
            ' a later row fails to convert.
            myReader = db.ExecuteSql2(strSELECT, -1)            'SELECT実行
            ' With no matching rows nothing is appended, DCNT keeps its value, and the method
            ' still returns True.
            If myReader.HasRows Then
                Do While myReader.Read
                    ' New Date is the default DateTime; a NULL TUKI leaves it there, which the
                    ' year-key choice below relies on.
                    Dim w_TUKI As DateTime = New Date
                    If Not IsDBNull(myReader("tb1_TUKI")) Then
                        w_TUKI = CDate(myReader("tb1_TUKI"))
                    End If
                    ' NENDO must convert to a date through CDate; a value that cannot throws,
                    ' ending the whole call while records from earlier rows of this call stay
                    ' appended.
                    Dim w_NENDO As DateTime = CDate(myReader("tb1_NENDO"))
                    Dim wZyutyu As String = "777" '抽出
                    ' DCNT is incremented before the arrays grow, so each record lands at the new
                    ' DCNT and all seven arrays share that upper bound; an index in ary addresses
                    ' the same record's keys in keys1 to keys5.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    strWrite = ""
                    ' Takes the two characters at index 5 and 6 of GetWareki's result for NENDO;
                    ' Substring throws if that string is shorter than 7 characters.
                    strWrite &= GetWareki(myReader("tb1_NENDO")).Substring(5, 2)                                                          'ファイルヘッダレコード
                    strWrite &= "0000"
                    ' The prefecture code is padded to two digits, so 5 becomes "05"; the format
                    ' never truncates, so a three-digit code widens the record by one character
                    ' and shifts every later field.
                    strWrite &= Integer.Parse(myReader("tb1_TCD")).ToString("00").ToString
                    strWrite &= wZyutyu
                    strWrite &= "B "                                                        'データ識別コード
                    strWrite &= "03"                                                        '表番号
                    strWrite &= "2"                                                         '増減別（ 1： 増減 , 2： 本年度のみ ）
                    ' Today's date is written into every record, so the same data produces
                    ' different record text on different days.
                    strWrite &= Date.Today.ToString("yyMMdd").ToString 'データ作成年月日
                    strWrite &= "0000"                                                      '報告履歴番号
                    strWrite &= "0"                                                         '補正原報区分（ 0： 原報 , 1： 補正報 , 2： 追加報 ）
                    strWrite &= "             "                                             'FD作成単位名称漢字
                    strWrite &= "             "                                             'FD作成単位名称カナ
                    strWrite &= "        "                                                '予備
                    ' Each amount field is 13 characters; fixed fields are 13 zeros, and every
                    ' table in this file writes 15 such fields after the header.
                    strWrite &= "0000000000000"                                             '実績額(千円)①①被保険者数（高齢者以外）(7         含情格1-5 )
                    strWrite &= "0000000000000"                                             '実績額(千円)①②被保険者数（高齢者）(7         含情格6-10)
                    strWrite &= "0000000000000"                                             '実績額(千円)①③被保険者数（計）(7         含情格11   )
                    strWrite &= "0000000000000"                                             '実績額(実件数)②①実件数　療養の給付(11        含情格12-15)
                    strWrite &= "0000000000000"                                             '実績額(実件数)②②実件数　入院時食事療養費(11        含情格16-19)
                    Dim A As String = "0"
                    ' A signed amount becomes a sign character followed by 12 digits of its
                    ' absolute value: 1234 gives "0" & "000000001234", and -345 gives
                    ' "-000000000345". Zero takes the positive branch and becomes 13 zeros.
                    Dim B As Decimal = Math.Abs(Decimal.Parse(myReader("tb1_N0B036")))
                    Dim dNUM0 As String = A & B.ToString("000000000000")
                    Dim mNUM0 As String = "-"
                    Dim B2 As Decimal = Math.Abs(Decimal.Parse(myReader("tb1_N0B036")))
                    ' IIf evaluates both branches before choosing, so both strings are always
                    ' built, and the comparison with 0 is late-bound on the reader's Object value.
                    ' A NULL amount already fails in Decimal.Parse and aborts the call.
                    strWrite &= IIf(myReader("tb1_N0B036") >= 0, dNUM0, mNUM0 & B2.ToString("000000000000")) '実績額(実件数)②③件数　保険者負担分(11        含情格20-23)
                    strWrite &= "0000000000000"                                             '実績額(実件数)②④件数　保険外負担分(11        含情格24-26)
                    Dim A1 As String = "0"
                    ' Same sign-and-12-digit encoding for N0B038; the format has no decimal point,
                    ' so any fraction is rounded off, and a value above 12 digits widens the
                    ' field.
                    Dim B1 As Decimal = Math.Abs(Decimal.Parse(myReader("tb1_N0B038")))
                    Dim dNUM1 As String = A1 & B1.ToString("000000000000")
                    Dim mNUM1 As String = "-"
                    Dim B21 As Decimal = Math.Abs(Decimal.Parse(myReader("tb1_N0B038")))
                    strWrite &= IIf(myReader("tb1_N0B038") >= 0, dNUM1, mNUM1 & B21.ToString("000000000000")) '実績額(実件数)②   計(11        含情格    )
                    strWrite &= "0000000000000"                                             '実績額(千円)③療養の給付(8         含情格27-30)
                    ' Here the positive branch formats with 13 zeros instead of prefixing "0",
                    ' giving the same 13-character result: 1234 becomes "0000000001234".
                    Dim A2 As Decimal = Math.Abs(Decimal.Parse(myReader("tb1_N0B040")))
                    Dim dNUM2 As String = A2.ToString("0000000000000").ToString
                    Dim mNUM2 As String = "-"
                    Dim B2A As Decimal = Math.Abs(Decimal.Parse(myReader("tb1_N0B040")))
                    strWrite &= IIf(myReader("tb1_N0B040") >= 0, dNUM2, mNUM2 & B2A.ToString("000000000000")) '実績額(千円)③保険者負担分(8         含情格31-34)
                    Dim A3 As String = "0"
                    ' N0B041 and then N0B042 follow the same sign-plus-12-digit pattern as N0B036.
                    Dim B3 As Decimal = Math.Abs(Decimal.Parse(myReader("tb1_N0B041")))
                    Dim dNUM3 As String = A3 & B3.ToString("000000000000")
                    Dim mNUM3 As String = "-"
                    Dim B23 As Decimal = Math.Abs(Decimal.Parse(myReader("tb1_N0B041")))
                    strWrite &= IIf(myReader("tb1_N0B041") >= 0, dNUM3, mNUM3 & B23.ToString("000000000000")) '実績額(千円)④高額療養費(10        含情格35-37)
                    Dim A4 As String = "0"
                    Dim B4 As Decimal = Math.Abs(Decimal.Parse(myReader("tb1_N0B042")))
                    Dim dNUM4 As String = A4 & B4.ToString("000000000000")
                    Dim mNUM4 As String = "-"
                    Dim B24 As Decimal = Math.Abs(Decimal.Parse(myReader("tb1_N0B042")))
                    strWrite &= IIf(myReader("tb1_N0B042") >= 0, dNUM4, mNUM4 & B24.ToString("000000000000")) '実績額(千円)⑤被保険者負担額(10        含情格38-40)
                    ' The three trailing constant fields complete the 15 amount fields.
                    strWrite &= "0000000000000"                                             '所得税(千円)⑥所得税(10        含情格41-43)
                    strWrite &= "0000000000000"                                             '個人負担額(千円)⑦治験にかかる記録(10        含情格44-46)
                    strWrite &= "0000000000000"                                             '個人負担額(千円)⑧診療報酬明細書の発行(10        含情格47-49)
                    ' A Date compared with Nothing is compared with its default value, so this
                    ' branch means no month was stored and the year comes from NENDO. Both dates
                    ' are read from each row, so every row of one call gets its own year
                    ' key.
                    If w_TUKI = Nothing Then
                        keys1(DCNT) = w_NENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = w_TUKI.ToString("yyyy")
                    End If
                    ' keys2 and keys4 are constants; keys4 parses "777" and pads it to three
                    ' digits, which leaves it unchanged. Within one prefecture, records of this
                    ' table differ in their keys only by year.
                    keys2(DCNT) = "124"
                    keys3(DCNT) = Integer.Parse(myReader("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(wZyutyu).ToString("000").ToString
                    ' keys5 repeats the table number written at the 表番号 position, so a record's
                    ' table can be read from its key alone.
                    keys5(DCNT) = "03"
                    ary(DCNT) = strWrite
                Loop
            End If
        Catch ex As Exception
            ' The new exception prefixes the method name and keeps the original as InnerException;
            ' records appended before the failure stay in the arrays and DCNT keeps its advanced
            ' value.
            Throw New Exception("DNBOSK03 " & ex.Message, ex)
        Finally
            ' Runs on success and failure; the Nothing check covers a failure before ExecuteSql2
            ' returned a reader.
            If myReader IsNot Nothing Then myReader.Dispose()
        End Try
        DNBOSK03 = True
        Exit Function
    End Function

    '★単月データKEYデータ抽出作成
    Public Function DNBOSK04(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        '年度
        Dim myReader As OdbcDataReader = Nothing
        ' Produces table-04 records with the same query, header and keys as DNBOSK03 but reads
        ' only NENDO, TCD and TUKI, because every amount field is zeros. The records therefore
        ' carry only which rows matched, through their count, year key and prefecture code.
        Dim strSELECT As String = ""
        Dim strWrite As String = ""
        strSELECT = "select "
        strSELECT &= " tb1.NENDO as tb1_NENDO"
        strSELECT &= ",tb1.TCD as tb1_TCD"
        strSELECT &= ",tb1.TUKI As tb1_TUKI"
        strSELECT &= " from NENB県 as tb1 "
        ' An empty insurer number selects every qualifying insurer in the prefecture, one record
        ' per row; otherwise HCD must also equal Val of the insurer number.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSELECT &= " where " &
                " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
                "  and " &
                "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() &
                " and " &
                "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                " and " &
                "  (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
        Else
            strSELECT &= " where " &
                " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
                "  and " &
                "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() &
                "   and " &
                "  tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() &
                " and " &
                "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                " and " &
                "  (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 "
        End If
        DNBOSK04 = False

        Try
            myReader = db.ExecuteSql2(strSELECT, -1)            'SELECT実行
            If myReader.HasRows Then
                Do While myReader.Read
                    Dim w_TUKI As DateTime = New Date
                    If Not IsDBNull(myReader("tb1_TUKI")) Then
                        w_TUKI = CDate(myReader("tb1_TUKI"))
                    End If
                    ' NENDO is still converted although no amount is read, because it supplies the
                    ' year key when TUKI is NULL.
                    Dim w_NENDO As DateTime = CDate(myReader("tb1_NENDO"))
                    Dim wZyutyu As String = "777" '抽出
                    ' Appends at the shared index, continuing after whatever DNBOSK03 or any
                    ' earlier call left in DCNT.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    strWrite = ""
                    strWrite &= GetWareki(myReader("tb1_NENDO")).Substring(5, 2)                                '※ファイルヘッダレコード
                    strWrite &= "0000"
                    strWrite &= Integer.Parse(myReader("tb1_TCD")).ToString("00").ToString
                    strWrite &= wZyutyu
                    strWrite &= "B "                                            '※データ識別コード
                    ' This table number and the keys5 value are what separate these records from
                    ' DNBOSK05 and DNBOSK06 output for the same row.
                    strWrite &= "04"                                            '※表番号
                    strWrite &= "2"                                             '※増減別（ 1： 増減 , 2： 本年度のみ ）
                    strWrite &= Date.Today.ToString("yyMMdd").ToString          '※データ作成年月日
                    strWrite &= "0000"                                          '※報告履歴番号
                    strWrite &= "0"                                             '※補正原報区分（ 0： 原報 , 1： 補正報 , 2： 追加報 ）
                    strWrite &= "             "                                 '※FD作成単位名称漢字
                    strWrite &= "             "                                 '※FD作成単位名称カナ
                    strWrite &= "        "                                        '※予備
                    ' Fifteen 13-character zero fields follow, the same count and width as in
                    ' DNBOSK03, so records of all four tables have equal length when the
                    ' prefecture code is two digits.
                    strWrite &= "0000000000000"                                     '被保険者数　被保険者(7         含情格1-5 )
                    strWrite &= "0000000000000"                                     '被保険者数　被扶養者(7         含情格6-10)
                    strWrite &= "0000000000000"                                     '合計医療費の額　入　院(12        含情格11-14)
                    strWrite &= "0000000000000"                                     '合計医療費の額　入　院外(12        含情格15-18)
                    strWrite &= "0000000000000"                                     '財政影響額　入　院(10        含情格19-21)
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"                                     '高額療養費額　入　院(10        含情格22-24)
                    strWrite &= "0000000000000"                                     '高額療養費額　入　院外(10        含情格25-27)
                    strWrite &= "0000000000000"                                     '基金収入額　入　院(10        含情格28-30)
                    strWrite &= "0000000000000"                                     '基金収入額　入　院外(10        含情格31-33)
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    If w_TUKI = Nothing Then
                        keys1(DCNT) = w_NENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = w_TUKI.ToString("yyyy")
                    End If
                    keys2(DCNT) = "124"
                    keys3(DCNT) = Integer.Parse(myReader("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(wZyutyu).ToString("000").ToString
                    ' Must match the "04" written at 表番号 above; changing one without the other
                    ' splits a record from its key.
                    keys5(DCNT) = "04"
                    ary(DCNT) = strWrite
                Loop
            End If
        Catch ex As Exception
            ' Wrapped with this method's name; records appended earlier in this call are not
            ' removed.
            Throw New Exception("DNBOSK04 " & ex.Message, ex)
        Finally
            If myReader IsNot Nothing Then myReader.Dispose()
        End Try
        DNBOSK04 = True
        Exit Function
    End Function


    '★療養給付費等の状況１KEYデータ抽出作成
    Public Function DNBOSK05(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        '年度
        Dim myReader As OdbcDataReader = Nothing
        ' Builds table-05 records from the same rows, header and keys as DNBOSK04, with all 15
        ' amount fields fixed at zeros and "05" in both the record and keys5.
        Dim strSELECT As String = ""
        Dim strWrite As String = ""
        strSELECT = "select "
        strSELECT &= " tb1.NENDO as tb1_NENDO"
        strSELECT &= ",tb1.TCD as tb1_TCD"
        strSELECT &= ",tb1.TUKI As tb1_TUKI"
        strSELECT &= " from NENB県 as tb1 "
        ' Filter branches match DNBOSK03: without an insurer number the HCD condition is omitted;
        ' with one, HCD must equal its numeric value.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSELECT &= " where " &
                " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
                "  and " &
                "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() &
                " and " &
                "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                " and " &
                "  (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
        Else
            strSELECT &= " where " &
                " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
                "  and " &
                "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() &
                "   and " &
                "  tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() &
                " and " &
                "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                " and " &
                "  (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 "
        End If
        DNBOSK05 = False

        Try
            myReader = db.ExecuteSql2(strSELECT, -1)            'SELECT実行
            If myReader.HasRows Then
                Do While myReader.Read
                    Dim w_TUKI As DateTime = New Date
                    If Not IsDBNull(myReader("tb1_TUKI")) Then
                        w_TUKI = CDate(myReader("tb1_TUKI"))
                    End If
                    Dim w_NENDO As DateTime = CDate(myReader("tb1_NENDO"))
                    Dim wZyutyu As String = "777" '抽出
                    ' Each row takes one new index: with two matching rows and DCNT at 10 on
                    ' entry, the records land at 11 and 12 and DCNT ends at 12.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    strWrite = ""
                    ' Header fields mirror DNBOSK03, so all four tables share one layout up to the
                    ' amount fields.
                    strWrite &= GetWareki(myReader("tb1_NENDO")).Substring(5, 2)                                '※ファイルヘッダレコード
                    strWrite &= "0000"
                    strWrite &= Integer.Parse(myReader("tb1_TCD")).ToString("00").ToString
                    strWrite &= wZyutyu
                    strWrite &= "B "                                            '※データ識別コード
                    strWrite &= "05"                                            '※表番号
                    strWrite &= "2"                                             '※増減別（ 1： 増減 , 2： 本年度のみ ）
                    strWrite &= Date.Today.ToString("yyMMdd").ToString          '※データ作成年月日
                    strWrite &= "0000"                                          '※報告履歴番号
                    strWrite &= "0"                                             '※補正原報区分（ 0： 原報 , 1： 補正報 , 2： 追加報 ）
                    strWrite &= "             "                                 '※FD作成単位名称漢字
                    strWrite &= "             "                                 '※FD作成単位名称カナ
                    strWrite &= "        "                                        '※予備
                    ' Six unlabelled zero fields precede the nine labelled ones, keeping the body
                    ' at 15 fields.
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"                                     '①療養給付費(10        含情格47-49)
                    strWrite &= "0000000000000"                                     '②(8         含情格50-51)
                    strWrite &= "0000000000000"                                     '③(8         含情格99  )
                    strWrite &= "0000000000000"                                     '④(8         含情格100 )
                    strWrite &= "0000000000000"                                     '⑤(11        含情格101 )
                    strWrite &= "0000000000000"                                     '⑥(8         含情格102 )
                    strWrite &= "0000000000000"                                     '⑦(7         含情格103 )
                    strWrite &= "0000000000000"                                     '⑧(8         含情格104 )
                    strWrite &= "0000000000000"                                     '①訪問看護療養費(8         含情格105 )
                    If w_TUKI = Nothing Then
                        keys1(DCNT) = w_NENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = w_TUKI.ToString("yyyy")
                    End If
                    keys2(DCNT) = "124"
                    keys3(DCNT) = Integer.Parse(myReader("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(wZyutyu).ToString("000").ToString
                    ' Pairs with the "05" written at 表番号 above.
                    keys5(DCNT) = "05"
                    ary(DCNT) = strWrite
                Loop
            End If
        Catch ex As Exception
            Throw New Exception("DNBOSK05 " & ex.Message, ex)
        Finally
            If myReader IsNot Nothing Then myReader.Dispose()
        End Try
        DNBOSK05 = True
        Exit Function
    End Function

    '★療養給付費等の状況２KEYデータ抽出作成
    Public Function DNBOSK06(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        '年度
        Dim myReader As OdbcDataReader = Nothing
        ' Builds table-06 records as DNBOSK05 does, differing only in the table number "06" in the
        ' record and in keys5; the body is 15 zero fields.
        Dim strSELECT As String = ""
        Dim strWrite As String = ""
        strSELECT = "select "
        strSELECT &= " tb1.NENDO as tb1_NENDO"
        strSELECT &= ",tb1.TCD as tb1_TCD"
        strSELECT &= ",tb1.TUKI As tb1_TUKI"
        strSELECT &= " from NENB県 as tb1 "
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSELECT &= " where " &
                " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
                "  and " &
                "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() &
                " and " &
                "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                " and " &
                "  (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
        Else
            strSELECT &= " where " &
                " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
                "  and " &
                "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() &
                "   and " &
                "  tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() &
                " and " &
                "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                " and " &
                "  (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 "
        End If
        DNBOSK06 = False

        Try
            myReader = db.ExecuteSql2(strSELECT, -1)            'SELECT実行
            ' When no rows match, the arrays and DCNT are untouched and True is still returned.
            If myReader.HasRows Then
                Do While myReader.Read
                    Dim w_TUKI As DateTime = New Date
                    If Not IsDBNull(myReader("tb1_TUKI")) Then
                        w_TUKI = CDate(myReader("tb1_TUKI"))
                    End If
                    Dim w_NENDO As DateTime = CDate(myReader("tb1_NENDO"))
                    Dim wZyutyu As String = "777" '抽出
                    ' Records from all four methods interleave in the shared arrays in call order,
                    ' so DCNT on return is its entry value plus the number of rows read.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    strWrite = ""
                    strWrite &= GetWareki(myReader("tb1_NENDO")).Substring(5, 2)                                '※ファイルヘッダレコード
                    strWrite &= "0000"
                    strWrite &= Integer.Parse(myReader("tb1_TCD")).ToString("00").ToString
                    strWrite &= wZyutyu
                    strWrite &= "B "                                            '※データ識別コード
                    strWrite &= "06"                                            '※表番号
                    strWrite &= "2"                                             '※増減別（ 1： 増減 , 2： 本年度のみ ）
                    strWrite &= Date.Today.ToString("yyMMdd").ToString          '※データ作成年月日
                    strWrite &= "0000"                                          '※報告履歴番号
                    strWrite &= "0"                                             '※補正原報区分（ 0： 原報 , 1： 補正報 , 2： 追加報 ）
                    strWrite &= "             "                                 '※FD作成単位名称漢字
                    strWrite &= "             "                                 '※FD作成単位名称カナ
                    strWrite &= "        "                                        '※予備
                    ' Every amount field here is zero, each 13 characters wide.
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    If w_TUKI = Nothing Then
                        keys1(DCNT) = w_NENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = w_TUKI.ToString("yyyy")
                    End If
                    keys2(DCNT) = "124"
                    keys3(DCNT) = Integer.Parse(myReader("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(wZyutyu).ToString("000").ToString
                    ' Pairs with the "06" written at 表番号 above.
                    keys5(DCNT) = "06"
                    ary(DCNT) = strWrite
                Loop
            End If
        Catch ex As Exception
            Throw New Exception("DNBOSK06 " & ex.Message, ex)
        Finally
            ' The Finally disposes the reader whether the loop completed or threw.
            If myReader IsNot Nothing Then myReader.Dispose()
        End Try
        ' Reached only when the query and loop finished without an exception.
        DNBOSK06 = True
        Exit Function
    End Function


End Class
End Namespace
