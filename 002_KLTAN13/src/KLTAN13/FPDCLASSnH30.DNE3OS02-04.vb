Namespace KLTAN13
Partial Public Class FPDCLASSnH30


    ''' <summary>
    ''' Appends one report-02 record per qualifying NENE3 row to ary and the key arrays, and raises
    ''' DCNT once per row. A row qualifies when its NENDO is between the two bounds, its TCD is the
    ''' given prefecture, its insurer exists in 保険者マスタ for that prefecture, its 報告マスタ N_FPD is 1,
    ''' and its HCD is not 901 to 914. Every amount field in the record is written as zeros.
    ''' </summary>
    Public Function DNE3OS02(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        'MEMO:ヘッダーレコード
        Dim DR As System.Data.Odbc.OdbcDataReader = Nothing
        Dim strSQL As String = ""
        ' WK holds one fixed-width record at a time and is cleared at the start of each row.
        Dim WK As String = ""

        strSQL = "select "
        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.TUKI As tb1_TUKI"
        strSQL += " from NENE3 as tb1 "

        ' Only the year bounds are quoted, so only they have apostrophes doubled. A bound of
        ' Nothing is left as Nothing and joins the SQL as empty text.
        If g開始年度 IsNot Nothing Then g開始年度 = g開始年度.Replace("'", "''")
        If g終了年度 IsNot Nothing Then g終了年度 = g終了年度.Replace("'", "''")
        ' In Visual Basic, Nothing = "" is True, so an insurer code of Nothing also selects every
        ' insurer in the prefecture.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' The prefecture code joins the SQL unquoted, so it must already be numeric text. A
            ' code of Nothing throws NullReferenceException here, before the Try, so that error
            ' carries no method prefix.
            strSQL += " where " _
                    & " tb1.NENDO between '" & g開始年度 & "' and '" & g終了年度 & "'  " _
                    & " and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " " _
                    & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                    & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " _
                    & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' The insurer code is also joined unquoted as a numeric match on HCD, while the
            ' 901–914 exclusions compare HCD with quoted text.
            strSQL += " where " _
                                & " tb1.NENDO between '" & g開始年度 & "' and '" & g終了年度 & "'  " _
                                & " and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   " _
                                & " and   tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " " _
                                & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                                & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " _
                                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' The result is True or an exception: the Try returns True after the loop, and the Catch
        ' rethrows every failure.
        DNE3OS02 = False
        Try
            DR = DB.ExecuteSql2(strSQL, -1)

            ' An empty result skips the loop and still returns True, with DCNT and the arrays
            ' unchanged.
            If DR.HasRows Then
                Do Until DR.Read() = False
                    ' New DateTime(0) is DateTime's default value, so it marks a NULL TUKI for the
                    ' year-key choice below.
                    Dim mindate As DateTime = New DateTime(0)
                    '一部の月数分のみを集計する
                    If Not IsDBNull(DR("tb1_TUKI")) Then
                        ' If CDate cannot convert the value, it throws and the whole call fails.
                        mindate = CDate(DR("tb1_TUKI"))
                    End If
                    Dim S年度 As DateTime
                    ' NENDO is converted to DateTime implicitly. A NULL NENDO throws here, before
                    ' this row takes an array slot.
                    S年度 = DR("tb1_NENDO")

                    ' An OLDHCD of "0" means none. Otherwise the former number replaces HCD in
                    ' both the record and keys4, so HCD 5 with OLDHCD 123 is written as "123".
                    Dim 保険者番号 As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & DR("tb1_TCD") & " and " & "HCD=" & DR("tb1_HCD"))
                    If 保険者番号 = "0" Then
                        保険者番号 = ""
                    End If

                    ' IIf returns Object, which is converted to String here. Both arms are
                    ' evaluated, so the HCD column is read on every row.
                    Dim hcd As String = IIf(保険者番号 <> "", 保険者番号, DR("tb1_HCD"))
                    ' DCNT is raised before the resize, so the new row sits at index DCNT and all
                    ' seven arrays keep DCNT as their upper bound. keys0 is resized only to hold
                    ' that bound; this method sets no value in it.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    WK = ""
                    ' The record opens with characters 6–7 of GetWareki's result for NENDO. A
                    ' result shorter than 7 characters throws ArgumentOutOfRangeException.
                    WK += GetWareki(DR("tb1_NENDO")).Substring(5, 2)
                    WK += "0000"
                    ' The prefecture is written as two digits and the insurer as three, so TCD 7
                    ' gives "07" and hcd "12" gives "012". Larger values widen the field instead
                    ' of being cut.
                    WK += Integer.Parse(DR("tb1_TCD")).ToString("00").ToString
                    WK += Integer.Parse(hcd).ToString("000").ToString

                    'データ区分
                    WK += "E3"
                    ' Report number "02" follows the data class "E3". keys5 carries the same
                    ' number.
                    WK += "02"
                    WK += "2"                       '単一
                    ' The date is today's as yyMMdd, and the time slot is always "0000", so two
                    ' runs on the same day produce the same header.
                    WK += Date.Today.ToString("yyMMdd").ToString 'ファイル作成日付生成
                    WK += "0000"                    'ファイル作成時間生成
                    ' HCD 0, 888 and 999 get division "0". Otherwise the DIV from 保険者マスタ goes
                    ' through CDbl and format "0", so 7 gives "7" and 3.6 rounds to "4". The field
                    ' stays one character only while DIV is 0–9.
                    WK += IIf(DR("tb1_HCD") = 0 Or DR("tb1_HCD") = 888 Or DR("tb1_HCD") = 999, "0", (CDbl(Refer("保険者マスタ", "DIV", "TCD=" & DR("tb1_TCD") & " And " & "HCD" & "=" & DR("tb1_HCD"))) + 0).ToString("0").ToString)
                    ' These three lines add 34 blank characters.
                    WK += "             "
                    WK += "             "
                    WK += "        "
                    ' Fifteen 13-character zero fields follow. When every field has its nominal
                    ' width, the record is 2+4+2+3+2+2+1+6+4+1+34+195 = 256 characters, the same
                    ' as the E2 records.
                    WK += "0000000000000" '実施対象者数
                    WK += "0000000000000" '有所見者数
                    WK += "0000000000000"
                    WK += "0000000000000"
                    WK += "0000000000000"
                    WK += "0000000000000"
                    WK += "0000000000000"
                    WK += "0000000000000"
                    WK += "0000000000000"
                    WK += "0000000000000"
                    WK += "0000000000000"
                    WK += "0000000000000"
                    WK += "0000000000000"
                    WK += "0000000000000"
                    WK += "0000000000000"

                    ' A NULL TUKI leaves mindate at its default, so the year key comes from NENDO.
                    ' Otherwise it comes from TUKI: a TUKI in 2019 gives "2019", whatever year
                    ' NENDO holds.
                    If mindate = New DateTime(0) Then
                        keys1(DCNT) = S年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = mindate.ToString("yyyy")
                    End If
                    ' All three NENE3 reports here use key "253". The E2 reports use "252".
                    keys2(DCNT) = "253"
                    ' These keys are padded exactly as in the record, so each key matches the
                    ' prefecture and insurer written into its record.
                    keys3(DCNT) = Integer.Parse(DR("tb1_TCD")).ToString("00").ToString()
                    keys4(DCNT) = Integer.Parse(hcd).ToString("000").ToString()
                    keys5(DCNT) = "02" 'データ区分
                    ary(DCNT) = WK
                Loop
            End If
            ' A Return inside the Try still runs the Finally block, so the reader is disposed
            ' before the caller receives True.
            Return True
        Catch ex As Exception
            ' The message is prefixed with the method name, and the original exception is kept as
            ' the inner exception. Records from earlier rows stay in ary and the keys, and DCNT
            ' still counts them.
            Throw New Exception("DNE3OS02 " & ex.Message, ex)
        Finally
            ' DR is still Nothing if ExecuteSql2 threw, so the check prevents a second exception
            ' in Finally.
            If DR IsNot Nothing Then
                DR.Dispose()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Builds report-03 records from the same NENE3 selection as DNE3OS02, in the same
    ''' 256-character layout with all amounts zero. Only the report number in the record and keys5
    ''' differs.
    ''' </summary>
    Public Function DNE3OS03(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        'MEMO:ヘッダーレコード
        Dim DR As System.Data.Odbc.OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim WK As String = ""

        strSQL = "select "
        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.TUKI As tb1_TUKI"
        strSQL += " from NENE3 as tb1 "

        ' The year bounds are escaped the same way, and the prefecture and insurer codes must
        ' again be numeric text.
        If g開始年度 IsNot Nothing Then g開始年度 = g開始年度.Replace("'", "''")
        If g終了年度 IsNot Nothing Then g終了年度 = g終了年度.Replace("'", "''")
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSQL += " where " _
                    & " tb1.NENDO between '" & g開始年度 & "' and '" & g終了年度 & "'  " _
                    & " and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " " _
                    & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                    & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " _
                    & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            strSQL += " where " _
                                & " tb1.NENDO between '" & g開始年度 & "' and '" & g終了年度 & "'  " _
                                & " and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   " _
                                & " and   tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " " _
                                & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                                & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " _
                                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DNE3OS03 = False
        Try
            DR = DB.ExecuteSql2(strSQL, -1)

            If DR.HasRows Then
                Do Until DR.Read() = False
                    ' As in DNE3OS02, the default DateTime stands for a NULL TUKI when keys1 is
                    ' chosen.
                    Dim mindate As DateTime = New DateTime(0)
                    '一部の月数分のみを集計する
                    If Not IsDBNull(DR("tb1_TUKI")) Then
                        mindate = CDate(DR("tb1_TUKI"))
                    End If
                    Dim S年度 As DateTime
                    S年度 = DR("tb1_NENDO")
                    ' OLDHCD "0" again means none. A non-zero OLDHCD replaces HCD in the record
                    ' and keys4.
                    Dim 保険者番号 As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & DR("tb1_TCD") & " and " & "HCD=" & DR("tb1_HCD"))
                    If 保険者番号 = "0" Then
                        保険者番号 = ""
                    End If

                    Dim hcd As String = IIf(保険者番号 <> "", 保険者番号, DR("tb1_HCD"))
                    ' The index is raised first so that all seven arrays keep DCNT as their shared
                    ' upper bound.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    WK = ""
                    WK += GetWareki(DR("tb1_NENDO")).Substring(5, 2)
                    WK += "0000"
                    WK += Integer.Parse(DR("tb1_TCD")).ToString("00").ToString
                    WK += Integer.Parse(hcd).ToString("000").ToString

                    'データ区分
                    WK += "E3"
                    ' Report number "03" must stay equal to the keys5 value set below.
                    WK += "03"
                    WK += "2"
                    WK += Date.Today.ToString("yyMMdd").ToString 'ファイル作成日付
                    WK += "0000"                    'ファイル作成時間
                    ' The division rule is the same: "0" for HCD 0, 888 and 999, and otherwise DIV
                    ' rounded to a whole number.
                    WK += IIf(DR("tb1_HCD") = 0 Or DR("tb1_HCD") = 888 Or DR("tb1_HCD") = 999, "0", (CDbl(Refer("保険者マスタ", "DIV", "TCD=" & DR("tb1_TCD") & " And " & "HCD" & "=" & DR("tb1_HCD"))) + 0).ToString("0").ToString)
                    WK += "             "
                    WK += "             "
                    WK += "        "
                    WK += "0000000000000" '実施対象者数
                    WK += "0000000000000" '有所見者数
                    WK += "0000000000000"
                    WK += "0000000000000"
                    WK += "0000000000000"
                    WK += "0000000000000"
                    WK += "0000000000000"
                    WK += "0000000000000"
                    WK += "0000000000000"
                    WK += "0000000000000"
                    WK += "0000000000000"
                    WK += "0000000000000"
                    WK += "0000000000000"
                    WK += "0000000000000"
                    WK += "0000000000000"

                    If mindate = New DateTime(0) Then
                        keys1(DCNT) = S年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = mindate.ToString("yyyy")
                    End If
                    ' The key is "253", as in DNE3OS02 and DNE3OS04.
                    keys2(DCNT) = "253"
                    keys3(DCNT) = Integer.Parse(DR("tb1_TCD")).ToString("00").ToString()
                    keys4(DCNT) = Integer.Parse(hcd).ToString("000").ToString()
                    keys5(DCNT) = "03" 'データ区分
                    ary(DCNT) = WK

                Loop
            End If
            ' Returns True even when no row matched. The Finally block still disposes the reader.
            Return True
        Catch ex As Exception
            ' Rows appended before the failure are not removed.
            Throw New Exception("DNE3OS03 " & ex.Message, ex)
        Finally
            If DR IsNot Nothing Then
                DR.Dispose()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Builds report-04 records exactly as DNE3OS02 and DNE3OS03 do. Only the report number "04"
    ''' differs, and it appears in both the record and keys5.
    ''' </summary>
    Public Function DNE3OS04(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        'MEMO:ヘッダーレコード
        Dim DR As System.Data.Odbc.OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim WK As String = ""

        strSQL = "select "
        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.TUKI As tb1_TUKI"
        strSQL += " from NENE3 as tb1 "

        ' A Nothing bound joins the SQL as empty text. An insurer code of Nothing or "" selects
        ' all insurers in the prefecture.
        If g開始年度 IsNot Nothing Then g開始年度 = g開始年度.Replace("'", "''")
        If g終了年度 IsNot Nothing Then g終了年度 = g終了年度.Replace("'", "''")
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSQL += " where " _
                    & " tb1.NENDO between '" & g開始年度 & "' and '" & g終了年度 & "'  " _
                    & " and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " " _
                    & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                    & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " _
                    & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            strSQL += " where " _
                                & " tb1.NENDO between '" & g開始年度 & "' and '" & g終了年度 & "'  " _
                                & " and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   " _
                                & " and   tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " " _
                                & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                                & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " _
                                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        ' As in the other report methods, a normal exit returns True and every failure is
        ' rethrown.
        DNE3OS04 = False
        Try
            DR = DB.ExecuteSql2(strSQL, -1)

            If DR.HasRows Then
                Do Until DR.Read() = False
                    Dim mindate As DateTime = New DateTime(0)
                    '一部の月数分のみを集計する
                    If Not IsDBNull(DR("tb1_TUKI")) Then
                        ' A TUKI that CDate cannot convert fails the whole call.
                        mindate = CDate(DR("tb1_TUKI"))
                    End If
                    Dim S年度 As DateTime
                    S年度 = DR("tb1_NENDO")
                    Dim 保険者番号 As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & DR("tb1_TCD") & " and " & "HCD=" & DR("tb1_HCD"))
                    If 保険者番号 = "0" Then
                        保険者番号 = ""
                    End If

                    Dim hcd As String = IIf(保険者番号 <> "", 保険者番号, DR("tb1_HCD"))
                    ' DCNT counts the records added by all these methods together, because each
                    ' one appends at the next index.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    WK = ""
                    WK += GetWareki(DR("tb1_NENDO")).Substring(5, 2)
                    WK += "0000"
                    WK += Integer.Parse(DR("tb1_TCD")).ToString("00").ToString
                    WK += Integer.Parse(hcd).ToString("000").ToString

                    'データ区分
                    WK += "E3"
                    ' Report number "04" must stay equal to keys5 below.
                    WK += "04"
                    WK += "2"
                    WK += Date.Today.ToString("yyMMdd").ToString 'ファイル作成日付生成
                    WK += "0000"                    'ファイル作成時間生成
                    ' The division digit comes from the same rule and lookup as in the other
                    ' reports.
                    WK += IIf(DR("tb1_HCD") = 0 Or DR("tb1_HCD") = 888 Or DR("tb1_HCD") = 999, "0", (CDbl(Refer("保険者マスタ", "DIV", "TCD=" & DR("tb1_TCD") & " And " & "HCD" & "=" & DR("tb1_HCD"))) + 0).ToString("0").ToString)
                    WK += "             "
                    WK += "             "
                    WK += "        "
                    WK += "0000000000000" '実施対象者数
                    WK += "0000000000000" '有所見者数
                    WK += "0000000000000"
                    WK += "0000000000000"
                    WK += "0000000000000"
                    WK += "0000000000000"
                    WK += "0000000000000"
                    WK += "0000000000000"
                    WK += "0000000000000"
                    WK += "0000000000000"
                    WK += "0000000000000"
                    WK += "0000000000000"
                    WK += "0000000000000"
                    WK += "0000000000000"
                    WK += "0000000000000"

                    ' With a NULL TUKI, keys1 takes NENDO's year. Otherwise it takes TUKI's year.
                    If mindate = New DateTime(0) Then
                        keys1(DCNT) = S年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = mindate.ToString("yyyy")
                    End If
                    keys2(DCNT) = "253"
                    keys3(DCNT) = Integer.Parse(DR("tb1_TCD")).ToString("00").ToString()
                    keys4(DCNT) = Integer.Parse(hcd).ToString("000").ToString()
                    ' keys5 tells this report's records apart from the 02 and 03 records, which
                    ' share all the other key values.
                    keys5(DCNT) = "04" 'データ区分
                    ary(DCNT) = WK

                Loop
            End If
            Return True
        Catch ex As Exception
            ' The prefix "DNE3OS04 " shows which report builder failed.
            Throw New Exception("DNE3OS04 " & ex.Message, ex)
        Finally
            If DR IsNot Nothing Then
                DR.Dispose()
            End If
        End Try

    End Function

End Class
End Namespace
