' Builds fixed-width insurer records in two ways. FDGNOS102 reads 別表N rows over ODBC and appends
' one text record per row to ary, with its key parts in the parallel keys1–keys5 arrays. The
' FDGUIS methods instead fill the two-dimensional 別表US table from the in-memory SRTWK work rows.
' FDGUIS01 must run first: it re-dimensions 別表US, discarding earlier contents, and creates one row
' per accepted SRTWK entry; FDGUIS02 through FDGUIS071 then find that row through HYOU_SEARCH_FPD2
' and fill their own column ranges. Each FDGUIS method accepts only entries with provider code "U
' ", its own data-type code, a true DSPFLG and a column-30 month inside the period, and rethrows
' any failure prefixed with its name.
Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Queries 別表N for the period, with an optional insurer and prefecture, and turns each row into
    ''' one record in ary plus key parts in keys1–keys5. DCNT is incremented before each write, so
    ''' records accumulate after whatever DCNT held on entry. Failures are rethrown with the method
    ''' name prefixed, so a normal return always yields True.
    ''' </summary>
    Function FDGNOS102(g開始年月 As String, g終了年月 As String,
                       gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        'データ取込（N5 :保険者マスタファイルレコード)
        '戻り値        :正常」：true , 　「異常」：false

        Dim myReader As System.Data.Odbc.OdbcDataReader = Nothing
        Dim w_sql As String = ""
        Dim wstr As String = ""


        ' The columns are aliased with a tb1_ prefix because the reader loop reads them back by
        ' these alias names.
        w_sql = "select "
        w_sql &= " tb1.NENDO as tb1_NENDO"
        w_sql &= ",tb1.TUKI as tb1_TUKI"
        w_sql &= ",tb1.TCD as tb1_TCD"
        w_sql &= ",tb1.HCD as tb1_HCD"
        w_sql &= ",tb1.区分 as tb1_区分"

        w_sql &= " from 別表N as tb1 "

        ' Both branches keep only TUKI values within the range whose HCD exists in 保険者マスタ and is
        ' not one of 901 to 914. Single quotes in the month strings are doubled so they stay
        ' inside the SQL literals.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            w_sql &= " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' and  " _
                  & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) " _
                  & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' The insurer number is reduced to its digits and inserted unquoted, e.g. "A012"
            ' becomes tb1.HCD=012.
            w_sql &= " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' and  " _
                  & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) " _
                  & "   and   tb1.HCD=" & New String(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.Where(AddressOf Char.IsDigit).ToArray()) & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            ' Val turns the prefecture text into a number, e.g. "13" gives tb1.TCD=13, while text
            ' with no leading digits gives 0.
            w_sql &= " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If


        FDGNOS102 = False

        Try

            ' The reader is released in the Finally block whether the loop completes or throws.
            myReader = db.ExecuteSql2(w_sql)     'SELECT実行

            If myReader.HasRows Then
                'データが取得できた場合

                Do Until myReader.Read() = False
                    ' TUKI and NENDO must convert to dates; a value that does not convert throws
                    ' and ends the whole import through the Catch.
                    Dim wﾄｳｹｲ As Date = CDate(myReader("tb1_TUKI"))
                    Dim wﾈﾝﾄﾞ As Date = CDate(myReader("tb1_NENDO"))

                    ' All seven arrays grow together so that ary and the key arrays share one
                    ' index per record; keys0 is resized here but not assigned.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    wstr = ""

                    ' The record starts with 2 characters of NENDO's era string taken from offset
                    ' 5, then 4 characters of TUKI's, then TCD padded to 2 digits and HCD to 3,
                    ' e.g. TCD 1 and HCD 5 give "01005".
                    wstr &= GetWarekiYM(CDate(DateTime.Parse(myReader("tb1_NENDO")))).Substring(5, 2)
                    wstr &= GetWarekiYM(CDate(DateTime.Parse(myReader("tb1_TUKI")))).Substring(5, 4)
                    wstr &= Integer.Parse(myReader("tb1_TCD")).ToString("00")
                    wstr &= Integer.Parse(myReader("tb1_HCD")).ToString("000")
                    ' 区分 values 2 to 5 map to "N2" to "N5"; any other value gives "N ", so the
                    ' field stays two characters wide.
                    wstr &= If(myReader("tb1_区分") = 2, "N2",
                           If(myReader("tb1_区分") = 3, "N3",
                           If(myReader("tb1_区分") = 4, "N4",
                           If(myReader("tb1_区分") = 5, "N5", "N "))))
                    wstr &= "10"
                    wstr &= "1"
                    ' The creation date comes from the machine clock as yyMMdd, so the same data
                    ' imported on different days yields different records.
                    wstr &= Date.Today.ToString("yyMMdd")
                    ' The comparison works as plain text because both sides have eight digits. A
                    ' TUKI in May 2002 gives "20020501", which is below "20020601", so TUKI's own
                    ' era month is used; later months use the value HIdukeWA returns for TUKI with
                    ' -3 and "M".
                    wstr &= If(wﾄｳｹｲ.ToString("yyyyMMdd") < "20020601",
                           GetWarekiYM(CDate(DateTime.Parse(myReader("tb1_TUKI")))).Substring(5, 4),
                           GetWarekiYM(HIdukeWA(myReader("tb1_TUKI"), -3, "M")).Substring(5, 4))

                    ' Only HCD values from "001" to "887" look up DIV in 保険者マスタ for this row's TCD
                    ' and HCD; all others get a single space.
                    wstr &= If(myReader("tb1_HCD") >= "001" And myReader("tb1_HCD") <= "887",
                           Refer("保険者マスタ", "DIV", "TCD=" & myReader("tb1_TCD") & " and " & "HCD" & "=" & myReader("tb1_HCD")),
                          " ")
                    ' These are three blank fields of 13, 13 and 8 characters.
                    wstr &= "             "
                    wstr &= "             "
                    wstr &= "        "

                    ' These are fifteen zero-filled 13-digit fields, 195 characters in all.
                    wstr &= "0000000000000"
                    wstr &= "0000000000000"
                    wstr &= "0000000000000"
                    wstr &= "0000000000000"
                    wstr &= "0000000000000"
                    wstr &= "0000000000000"
                    wstr &= "0000000000000"
                    wstr &= "0000000000000"
                    wstr &= "0000000000000"
                    wstr &= "0000000000000"
                    wstr &= "0000000000000"
                    wstr &= "0000000000000"
                    wstr &= "0000000000000"
                    wstr &= "0000000000000"
                    wstr &= "0000000000000"

                    If IsDBNull(wﾄｳｹｲ) = True Then
                        keys1(DCNT) = wﾈﾝﾄﾞ.ToString("yyyy") 'キーの年度
                    Else
                        keys1(DCNT) = wﾄｳｹｲ.ToString("yyyy") 'キーの年度
                    End If

                    ' keys2 follows the same 区分 mapping with a "6" prefix, but an unmatched value
                    ' gives "6N0" rather than a space.
                    keys2(DCNT) = If(myReader("tb1_区分") = 2, "6N2",
                                  If(myReader("tb1_区分") = 3, "6N3",
                                  If(myReader("tb1_区分") = 4, "6N4",
                                  If(myReader("tb1_区分") = 5, "6N5", "6N0"))))

                    ' keys3, keys4 and keys5 repeat the padded TCD, the padded HCD and the "10"
                    ' field of the record, so each key matches its record's content.
                    keys3(DCNT) = Integer.Parse(myReader("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Integer.Parse(myReader("tb1_HCD")).ToString("000")
                    keys5(DCNT) = "10"

                    ' The finished record goes to ary at the same index as its keys.
                    ary(DCNT) = wstr

                Loop

            End If

        Catch ex As Exception
            ' The original exception is kept as the inner exception, and the method name is
            ' prefixed to the message.
            Throw New Exception("FDGNOS102 " & ex.Message, ex)
        Finally
            If myReader IsNot Nothing Then myReader.Dispose()
        End Try

        FDGNOS102 = True

    End Function

    ''' <summary>
    ''' Creates 別表US afresh and writes one row per SRTWK entry of data type "01" in the period. Each
    ''' row gets key columns 0–6 and 63, plus amounts in columns 7–11 from SRTWK columns 13–17. The
    ''' later FDGUIS methods look these rows up, so this method must run before them.
    ''' </summary>
    Function FDGUIS01(g開始年月 As String, g終了年月 As String) As Boolean
        '地方公共団体ﾚｺｰﾄﾞ	す　<SEC=U　>のﾚｺｰﾄﾞ設定

        Dim 提供情報 As String = "U "
        Dim データ種別コード As String = "01"

        Dim ci As Integer
        ' ﾃﾞｰﾀNO counts the rows written, so accepted entries are packed from row 0 with no gaps;
        ' rows past the last accepted entry stay Nothing.
        Dim ﾃﾞｰﾀNO As Integer = 0


        ' ReDim without Preserve discards earlier contents. inBufCnt1+1 rows always suffice
        ' because at most one row is added per SRTWK index, and the 261 columns cover indexes
        ' 0–260.
        ReDim 別表US(inBufCnt1, 260)
        FDGUIS01 = False

        Try

            For ci = 0 To inBufCnt1
                ' The provider code "U " has a trailing space, so SRTWK column 4 must carry that
                ' space too.
                If 提供情報 = SRTWK(ci, 4) AndAlso データ種別コード = SRTWK(ci, 5) AndAlso DSPFLG(SRTWK, ci) Then

                    ' Entries whose column-30 month falls outside the period reach the empty
                    ' branch and are skipped. The yyyyMM strings compare correctly as text because
                    ' each has six digits, e.g. "202103" is below "202104".
                    If DateTime.Parse(SRTWK(ci, 30)).ToString("yyyyMM") < DateTime.Parse(g開始年月).ToString("yyyyMM") Or
                        DateTime.Parse(SRTWK(ci, 30)).ToString("yyyyMM") > DateTime.Parse(g終了年月).ToString("yyyyMM") Then
                    Else


                        ' Columns 29 and 30 must parse as dates. Column 6 joins the year of column
                        ' 29, the yyyyMM of column 30, raw SRTWK columns 2 and 3, and "00", e.g.
                        ' 2020, April 2021, "13" and "101" give "20202021041310100". Amounts are
                        ' padded to 12 digits, and a negative amount gets an extra leading minus
                        ' sign.
                        Dim wﾄｳｹｲ As Date = CDate(SRTWK(ci, 29))
                        Dim wﾈﾝﾄﾞ As Date = CDate(SRTWK(ci, 30))

                        別表US(ﾃﾞｰﾀNO, 0) = SRTWK(ci, 29)
                        別表US(ﾃﾞｰﾀNO, 1) = SRTWK(ci, 30)

                        別表US(ﾃﾞｰﾀNO, 2) = Integer.Parse(SRTWK(ci, 2)).ToString("00")
                        別表US(ﾃﾞｰﾀNO, 3) = Integer.Parse(SRTWK(ci, 3)).ToString("000")
                        別表US(ﾃﾞｰﾀNO, 4) = "00"
                        別表US(ﾃﾞｰﾀNO, 5) = "0"
                        別表US(ﾃﾞｰﾀNO, 63) = "0"
                        別表US(ﾃﾞｰﾀNO, 6) = wﾄｳｹｲ.ToString("yyyy") & wﾈﾝﾄﾞ.ToString("yyyyMM") & SRTWK(ci, 2) &
                                            SRTWK(ci, 3) & "00"


                        別表US(ﾃﾞｰﾀNO, 7) = Long.Parse(SRTWK(ci, 13)).ToString("000000000000") '保険者負担金等総額
                        別表US(ﾃﾞｰﾀNO, 8) = Long.Parse(SRTWK(ci, 14)).ToString("000000000000") '介護給付費繰入総額
                        別表US(ﾃﾞｰﾀNO, 9) = Long.Parse(SRTWK(ci, 15)).ToString("000000000000") '予防給付費繰入総額
                        別表US(ﾃﾞｰﾀNO, 10) = Long.Parse(SRTWK(ci, 16)).ToString("000000000000") '地域支援事業費繰入総額
                        別表US(ﾃﾞｰﾀNO, 11) = Long.Parse(SRTWK(ci, 17)).ToString("000000000000") '介護給付費不足分繰入金額

                        ﾃﾞｰﾀNO = ﾃﾞｰﾀNO + 1

                    End If
                End If
            Next

        Catch ex As Exception
            Throw New Exception(" FDGUIS01 " & ex.Message, ex)

        End Try

        FDGUIS01 = True

    End Function

    ''' <summary>
    ''' Adds the data-type "02" figures to the 別表US rows that FDGUIS01 created. It writes columns
    ''' 12–17 from SRTWK column 18 and columns 23–27. Each row is found by key through
    ''' HYOU_SEARCH_FPD2, not by position.
    ''' </summary>
    Function FDGUIS02(g開始年月 As String, g終了年月 As String) As Boolean
        '（２）保険者別保険料賦課額等（給付費の財源総額）（定額保険料）明細	す　<SEC=U　>のﾚｺｰﾄﾞ設定

        Dim 提供情報 As String = "U "
        Dim データ種別コード As String = "02"

        Dim ci As Integer
        ' This starting value is overwritten by the lookup before it is used.
        Dim ﾃﾞｰﾀNO As Integer = 0

        ' These key column names are passed to HYOU_SEARCH_FPD2 with the SRTWK index; each later
        ' method uses the same five names.
        Dim keys(4) As String

        keys(0) = "NENDO"
        keys(1) = "TUKI"
        keys(2) = "TCD"
        keys(3) = "HCD"
        keys(4) = "区分"

        FDGUIS02 = False

        Try

            For ci = 0 To inBufCnt1

                ' The provider, type-code, DSPFLG and period checks are the same as in FDGUIS01,
                ' with only the type code differing.
                If 提供情報 = SRTWK(ci, 4) AndAlso データ種別コード = SRTWK(ci, 5) AndAlso DSPFLG(SRTWK, ci) Then

                    ' The index HYOU_SEARCH_FPD2 returns is used directly as the 別表US row, so it
                    ' must fall within the rows FDGUIS01 dimensioned. An empty or non-numeric
                    ' amount makes Long.Parse throw, which the Catch wraps.
                    If DateTime.Parse(SRTWK(ci, 30)).ToString("yyyyMM") < DateTime.Parse(g開始年月).ToString("yyyyMM") Or
                        DateTime.Parse(SRTWK(ci, 30)).ToString("yyyyMM") > DateTime.Parse(g終了年月).ToString("yyyyMM") Then
                    Else


                        'キー項目のレコードインデックスを取得
                        ﾃﾞｰﾀNO = HYOU_SEARCH_FPD2("SRTWK", ci, "別表US", keys)
                        '定額保険料(保険者)
                        別表US(ﾃﾞｰﾀNO, 12) = Long.Parse(SRTWK(ci, 18)).ToString("000000000000")
                        '第1号被保険者に係る基準額(介護給付費　保険者)
                        別表US(ﾃﾞｰﾀNO, 13) = Long.Parse(SRTWK(ci, 23)).ToString("000000000000")
                        '第1号被保険者に係る基準額(予防給付費　保険者)
                        別表US(ﾃﾞｰﾀNO, 14) = Long.Parse(SRTWK(ci, 24)).ToString("000000000000")
                        '第2号被保険者に係る基準額(介護給付費　保険者)
                        別表US(ﾃﾞｰﾀNO, 15) = Long.Parse(SRTWK(ci, 25)).ToString("000000000000")
                        '第2号被保険者に係る基準額(予防給付費　保険者)
                        別表US(ﾃﾞｰﾀNO, 16) = Long.Parse(SRTWK(ci, 26)).ToString("000000000000")
                        '第2号被保険者の人数
                        別表US(ﾃﾞｰﾀNO, 17) = Long.Parse(SRTWK(ci, 27)).ToString("000000000000")

                    End If
                End If
            Next

        Catch ex As Exception
            Throw New Exception(" FDGUIS02 " & ex.Message, ex)

        End Try

        FDGUIS02 = True

    End Function

    ''' <summary>
    ''' Fills columns 18–32 of the matching 別表US row from SRTWK columns 13–27 for data type "03", in
    ''' the same column order.
    ''' </summary>
    Function FDGUIS03(g開始年月 As String, g終了年月 As String) As Boolean
        '（３）保険者別保険料賦課額等（給付費の財源総額）（所得段階別加入割合補正後被保険者数）明細	す　<SEC=U　>のﾚｺｰﾄﾞ設定

        Dim 提供情報 As String = "U "
        Dim データ種別コード As String = "03"

        Dim ci As Integer
        Dim ﾃﾞｰﾀNO As Integer = 0

        Dim keys(4) As String

        keys(0) = "NENDO"
        keys(1) = "TUKI"
        keys(2) = "TCD"
        keys(3) = "HCD"
        keys(4) = "区分"

        FDGUIS03 = False

        Try

            For ci = 0 To inBufCnt1

                If 提供情報 = SRTWK(ci, 4) AndAlso データ種別コード = SRTWK(ci, 5) AndAlso DSPFLG(SRTWK, ci) Then

                    ' Each accepted entry overwrites columns 18–32 of its row, so when two entries
                    ' share a key, the later SRTWK index wins.
                    If DateTime.Parse(SRTWK(ci, 30)).ToString("yyyyMM") < DateTime.Parse(g開始年月).ToString("yyyyMM") Or
                        DateTime.Parse(SRTWK(ci, 30)).ToString("yyyyMM") > DateTime.Parse(g終了年月).ToString("yyyyMM") Then
                    Else


                        'キー項目のレコードインデックスを取得
                        ﾃﾞｰﾀNO = HYOU_SEARCH_FPD2("SRTWK", ci, "別表US", keys)
                        '第1段階(保険者)
                        別表US(ﾃﾞｰﾀNO, 18) = Long.Parse(SRTWK(ci, 13)).ToString("000000000000")
                        '第2段階
                        別表US(ﾃﾞｰﾀNO, 19) = Long.Parse(SRTWK(ci, 14)).ToString("000000000000")
                        '第3段階
                        別表US(ﾃﾞｰﾀNO, 20) = Long.Parse(SRTWK(ci, 15)).ToString("000000000000")
                        '第4段階
                        別表US(ﾃﾞｰﾀNO, 21) = Long.Parse(SRTWK(ci, 16)).ToString("000000000000")
                        '第5段階
                        別表US(ﾃﾞｰﾀNO, 22) = Long.Parse(SRTWK(ci, 17)).ToString("000000000000")
                        '第6段階
                        別表US(ﾃﾞｰﾀNO, 23) = Long.Parse(SRTWK(ci, 18)).ToString("000000000000")
                        '第7段階
                        別表US(ﾃﾞｰﾀNO, 24) = Long.Parse(SRTWK(ci, 19)).ToString("000000000000")
                        '第8段階
                        別表US(ﾃﾞｰﾀNO, 25) = Long.Parse(SRTWK(ci, 20)).ToString("000000000000")
                        '第9段階
                        別表US(ﾃﾞｰﾀNO, 26) = Long.Parse(SRTWK(ci, 21)).ToString("000000000000")
                        '第10段階
                        別表US(ﾃﾞｰﾀNO, 27) = Long.Parse(SRTWK(ci, 22)).ToString("000000000000")
                        '第11段階
                        別表US(ﾃﾞｰﾀNO, 28) = Long.Parse(SRTWK(ci, 23)).ToString("000000000000")
                        '第12段階
                        別表US(ﾃﾞｰﾀNO, 29) = Long.Parse(SRTWK(ci, 24)).ToString("000000000000")
                        '第13段階
                        別表US(ﾃﾞｰﾀNO, 30) = Long.Parse(SRTWK(ci, 25)).ToString("000000000000")
                        '第14段階
                        別表US(ﾃﾞｰﾀNO, 31) = Long.Parse(SRTWK(ci, 26)).ToString("000000000000")
                        '第15段階
                        別表US(ﾃﾞｰﾀNO, 32) = Long.Parse(SRTWK(ci, 27)).ToString("000000000000")


                    End If
                End If
            Next

        Catch ex As Exception
            Throw New Exception(" FDGUIS03 " & ex.Message, ex)

        End Try

        FDGUIS03 = True

    End Function

    ''' <summary>
    ''' Fills columns 33–41 for data type "04" from SRTWK columns 13–18, 22, 23 and 27. SRTWK
    ''' columns 19–21 and 24–26 are not copied.
    ''' </summary>
    Function FDGUIS04(g開始年月 As String, g終了年月 As String) As Boolean
        '（４）保険者別保険料賦課額等（給付費の財源総額）（個人所得割額及び世帯員所得割額）明細	す　<SEC=U　>のﾚｺｰﾄﾞ設定

        Dim 提供情報 As String = "U "
        Dim データ種別コード As String = "04"

        Dim ci As Integer
        Dim ﾃﾞｰﾀNO As Integer = 0

        Dim keys(4) As String

        keys(0) = "NENDO"
        keys(1) = "TUKI"
        keys(2) = "TCD"
        keys(3) = "HCD"
        keys(4) = "区分"

        FDGUIS04 = False

        Try

            For ci = 0 To inBufCnt1

                If 提供情報 = SRTWK(ci, 4) AndAlso データ種別コード = SRTWK(ci, 5) AndAlso DSPFLG(SRTWK, ci) Then

                    ' As in the other methods, a second entry with the same key replaces these
                    ' columns rather than adding to them.
                    If DateTime.Parse(SRTWK(ci, 30)).ToString("yyyyMM") < DateTime.Parse(g開始年月).ToString("yyyyMM") Or
                        DateTime.Parse(SRTWK(ci, 30)).ToString("yyyyMM") > DateTime.Parse(g終了年月).ToString("yyyyMM") Then
                    Else


                        'キー項目のレコードインデックスを取得
                        ﾃﾞｰﾀNO = HYOU_SEARCH_FPD2("SRTWK", ci, "別表US", keys)
                        '第1段階(保険者)
                        別表US(ﾃﾞｰﾀNO, 33) = Long.Parse(SRTWK(ci, 13)).ToString("000000000000")
                        '賦課限度額に達している被保険者数
                        別表US(ﾃﾞｰﾀNO, 34) = Long.Parse(SRTWK(ci, 14)).ToString("000000000000")
                        '賦課総人数
                        別表US(ﾃﾞｰﾀNO, 35) = Long.Parse(SRTWK(ci, 15)).ToString("000000000000")
                        '個人所得割額(保険者)
                        別表US(ﾃﾞｰﾀNO, 36) = Long.Parse(SRTWK(ci, 16)).ToString("000000000000")
                        '世帯員所得割額(保険者)
                        別表US(ﾃﾞｰﾀNO, 37) = Long.Parse(SRTWK(ci, 17)).ToString("000000000000")
                        '不足分賦課額(保険者)
                        別表US(ﾃﾞｰﾀNO, 38) = Long.Parse(SRTWK(ci, 18)).ToString("000000000000")
                        '減額賦課総件数(保険者)
                        別表US(ﾃﾞｰﾀNO, 39) = Long.Parse(SRTWK(ci, 22)).ToString("000000000000")
                        '減額個人所得割額(保険者)
                        別表US(ﾃﾞｰﾀNO, 40) = Long.Parse(SRTWK(ci, 23)).ToString("000000000000")
                        '減額世帯員所得割額(保険者)
                        別表US(ﾃﾞｰﾀNO, 41) = Long.Parse(SRTWK(ci, 27)).ToString("000000000000")

                    End If
                End If
            Next

        Catch ex As Exception
            Throw New Exception(" FDGUIS04 " & ex.Message, ex)

        End Try

        FDGUIS04 = True

    End Function

    ''' <summary>
    ''' Fills columns 42–48 for data type "05" from SRTWK columns 13, 18 and 23–27.
    ''' </summary>
    Function FDGUIS05(g開始年月 As String, g終了年月 As String) As Boolean
        '（５）保険者別保険料賦課額等（給付費の財源総額）（定額保険料＋所得割額）明細 す　<SEC=U　>のﾚｺｰﾄﾞ設定

        Dim 提供情報 As String = "U "
        Dim データ種別コード As String = "05"

        Dim ci As Integer
        Dim ﾃﾞｰﾀNO As Integer = 0

        Dim keys(4) As String

        keys(0) = "NENDO"
        keys(1) = "TUKI"
        keys(2) = "TCD"
        keys(3) = "HCD"
        keys(4) = "区分"

        FDGUIS05 = False

        Try

            For ci = 0 To inBufCnt1

                If 提供情報 = SRTWK(ci, 4) AndAlso データ種別コード = SRTWK(ci, 5) AndAlso DSPFLG(SRTWK, ci) Then

                    ' Columns outside 42–48 of the found row are left as earlier methods set them.
                    If DateTime.Parse(SRTWK(ci, 30)).ToString("yyyyMM") < DateTime.Parse(g開始年月).ToString("yyyyMM") Or
                        DateTime.Parse(SRTWK(ci, 30)).ToString("yyyyMM") > DateTime.Parse(g終了年月).ToString("yyyyMM") Then
                    Else


                        'キー項目のレコードインデックスを取得
                        ﾃﾞｰﾀNO = HYOU_SEARCH_FPD2("SRTWK", ci, "別表US", keys)
                        '第1段階(保険者)
                        別表US(ﾃﾞｰﾀNO, 42) = Long.Parse(SRTWK(ci, 13)).ToString("000000000000")
                        '被保険者数
                        別表US(ﾃﾞｰﾀNO, 43) = Long.Parse(SRTWK(ci, 18)).ToString("000000000000")
                        '不足分賦課額(保険者)
                        別表US(ﾃﾞｰﾀNO, 44) = Long.Parse(SRTWK(ci, 23)).ToString("000000000000")
                        '不足分賦課人数(保険者)
                        別表US(ﾃﾞｰﾀNO, 45) = Long.Parse(SRTWK(ci, 24)).ToString("000000000000")
                        '個人所得割額(保険者)
                        別表US(ﾃﾞｰﾀNO, 46) = Long.Parse(SRTWK(ci, 25)).ToString("000000000000")
                        '世帯員所得割額(保険者)
                        別表US(ﾃﾞｰﾀNO, 47) = Long.Parse(SRTWK(ci, 26)).ToString("000000000000")
                        '滞納者数(保険者)
                        別表US(ﾃﾞｰﾀNO, 48) = Long.Parse(SRTWK(ci, 27)).ToString("000000000000")

                    End If
                End If
            Next

        Catch ex As Exception
            Throw New Exception(" FDGUIS05 " & ex.Message, ex)

        End Try

        FDGUIS05 = True

    End Function

    ''' <summary>
    ''' Fills columns 49–53 for data type "06" from SRTWK columns 18–22.
    ''' </summary>
    Function FDGUIS06(g開始年月 As String, g終了年月 As String) As Boolean
        '（６）保険者別保険料賦課額等（給付費の財源総額）（負担能力に応じた負担）明細	す　<SEC=U　>のﾚｺｰﾄﾞ設定

        Dim 提供情報 As String = "U "
        Dim データ種別コード As String = "06"

        Dim ci As Integer
        Dim ﾃﾞｰﾀNO As Integer = 0

        Dim keys(4) As String

        keys(0) = "NENDO"
        keys(1) = "TUKI"
        keys(2) = "TCD"
        keys(3) = "HCD"
        keys(4) = "区分"

        FDGUIS06 = False

        Try

            For ci = 0 To inBufCnt1

                If 提供情報 = SRTWK(ci, 4) AndAlso データ種別コード = SRTWK(ci, 5) AndAlso DSPFLG(SRTWK, ci) Then

                    ' Only this method's own five columns change; the key columns written by
                    ' FDGUIS01 stay as they were.
                    If DateTime.Parse(SRTWK(ci, 30)).ToString("yyyyMM") < DateTime.Parse(g開始年月).ToString("yyyyMM") Or
                        DateTime.Parse(SRTWK(ci, 30)).ToString("yyyyMM") > DateTime.Parse(g終了年月).ToString("yyyyMM") Then
                    Else


                        'キー項目のレコードインデックスを取得
                        ﾃﾞｰﾀNO = HYOU_SEARCH_FPD2("SRTWK", ci, "別表US", keys)
                        '第1段階(保険者)
                        別表US(ﾃﾞｰﾀNO, 49) = Long.Parse(SRTWK(ci, 18)).ToString("000000000000")
                        '第2段階(保険者)
                        別表US(ﾃﾞｰﾀNO, 50) = Long.Parse(SRTWK(ci, 19)).ToString("000000000000")
                        '第3段階(保険者)
                        別表US(ﾃﾞｰﾀNO, 51) = Long.Parse(SRTWK(ci, 20)).ToString("000000000000")
                        '第4段階(保険者)
                        別表US(ﾃﾞｰﾀNO, 52) = Long.Parse(SRTWK(ci, 21)).ToString("000000000000")
                        '第5段階(保険者)
                        別表US(ﾃﾞｰﾀNO, 53) = Long.Parse(SRTWK(ci, 22)).ToString("000000000000")

                    End If
                End If
            Next

        Catch ex As Exception
            Throw New Exception(" FDGUIS06 " & ex.Message, ex)

        End Try

        FDGUIS06 = True

    End Function

    ''' <summary>
    ''' Fills columns 54–58 for data type "07" from SRTWK columns 13–17.
    ''' </summary>
    Function FDGUIS07(g開始年月 As String, g終了年月 As String) As Boolean
        '（７）保険者別保険料賦課額等（給付費の財源総額）（負担能力に応じた負担　所得段階別加入割合補正後被保険者数）明細	す　<SEC=U　>のﾚｺｰﾄﾞ設定

        Dim 提供情報 As String = "U "
        Dim データ種別コード As String = "07"

        Dim ci As Integer
        Dim ﾃﾞｰﾀNO As Integer = 0

        Dim keys(4) As String

        keys(0) = "NENDO"
        keys(1) = "TUKI"
        keys(2) = "TCD"
        keys(3) = "HCD"
        keys(4) = "区分"

        FDGUIS07 = False

        Try

            For ci = 0 To inBufCnt1

                If 提供情報 = SRTWK(ci, 4) AndAlso データ種別コード = SRTWK(ci, 5) AndAlso DSPFLG(SRTWK, ci) Then

                    ' Rows of other data types are ignored here even when their key matches a 別表US
                    ' row.
                    If DateTime.Parse(SRTWK(ci, 30)).ToString("yyyyMM") < DateTime.Parse(g開始年月).ToString("yyyyMM") Or
                        DateTime.Parse(SRTWK(ci, 30)).ToString("yyyyMM") > DateTime.Parse(g終了年月).ToString("yyyyMM") Then
                    Else


                        'キー項目のレコードインデックスを取得
                        ﾃﾞｰﾀNO = HYOU_SEARCH_FPD2("SRTWK", ci, "別表US", keys)
                        'Ａ段階(保険者)
                        別表US(ﾃﾞｰﾀNO, 54) = Long.Parse(SRTWK(ci, 13)).ToString("000000000000")
                        'Ｂ段階(保険者)
                        別表US(ﾃﾞｰﾀNO, 55) = Long.Parse(SRTWK(ci, 14)).ToString("000000000000")
                        'Ｃ段階(保険者)
                        別表US(ﾃﾞｰﾀNO, 56) = Long.Parse(SRTWK(ci, 15)).ToString("000000000000")
                        'Ｄ段階(保険者)
                        別表US(ﾃﾞｰﾀNO, 57) = Long.Parse(SRTWK(ci, 16)).ToString("000000000000")
                        'Ｅ段階(保険者)
                        別表US(ﾃﾞｰﾀNO, 58) = Long.Parse(SRTWK(ci, 17)).ToString("000000000000")
                    End If
                End If
            Next

        Catch ex As Exception
            Throw New Exception(" FDGUIS07 " & ex.Message, ex)

        End Try

        FDGUIS07 = True

    End Function

    ''' <summary>
    ''' Uses the same type "07" filter and writes columns 54–58 like FDGUIS07, and also fills column
    ''' 64 from SRTWK column 18. Calling both leaves the same values in 54–58.
    ''' </summary>
    Function FDGUIS071(g開始年月 As String, g終了年月 As String) As Boolean
        '（７）保険者別保険料賦課額等（給付費の財源総額）（負担能力に応じた負担　所得段階別加入割合補正後被保険者数）明細	す　<SEC=U　>のﾚｺｰﾄﾞ設定

        Dim 提供情報 As String = "U "
        Dim データ種別コード As String = "07"

        Dim ci As Integer
        Dim ﾃﾞｰﾀNO As Integer = 0

        Dim keys(4) As String

        keys(0) = "NENDO"
        keys(1) = "TUKI"
        keys(2) = "TCD"
        keys(3) = "HCD"
        keys(4) = "区分"

        FDGUIS071 = False

        Try

            For ci = 0 To inBufCnt1

                If 提供情報 = SRTWK(ci, 4) AndAlso データ種別コード = SRTWK(ci, 5) AndAlso DSPFLG(SRTWK, ci) Then

                    ' Column 64 is the only column this method writes that FDGUIS07 does not.
                    If DateTime.Parse(SRTWK(ci, 30)).ToString("yyyyMM") < DateTime.Parse(g開始年月).ToString("yyyyMM") Or
                        DateTime.Parse(SRTWK(ci, 30)).ToString("yyyyMM") > DateTime.Parse(g終了年月).ToString("yyyyMM") Then
                    Else


                        'キー項目のレコードインデックスを取得
                        ﾃﾞｰﾀNO = HYOU_SEARCH_FPD2("SRTWK", ci, "別表US", keys)
                        'Ａ段階(保険者)
                        別表US(ﾃﾞｰﾀNO, 54) = Long.Parse(SRTWK(ci, 13)).ToString("000000000000")
                        'Ｂ段階(保険者)
                        別表US(ﾃﾞｰﾀNO, 55) = Long.Parse(SRTWK(ci, 14)).ToString("000000000000")
                        'Ｃ段階(保険者)
                        別表US(ﾃﾞｰﾀNO, 56) = Long.Parse(SRTWK(ci, 15)).ToString("000000000000")
                        'Ｄ段階(保険者)
                        別表US(ﾃﾞｰﾀNO, 57) = Long.Parse(SRTWK(ci, 16)).ToString("000000000000")
                        'Ｅ段階(保険者)
                        別表US(ﾃﾞｰﾀNO, 58) = Long.Parse(SRTWK(ci, 17)).ToString("000000000000")
                        '被保険者数(保険者)
                        別表US(ﾃﾞｰﾀNO, 64) = Long.Parse(SRTWK(ci, 18)).ToString("000000000000")
                    End If
                End If
            Next

        Catch ex As Exception
            Throw New Exception(" FDGUIS071 " & ex.Message, ex)

        End Try

        FDGUIS071 = True

    End Function

End Class
End Namespace
