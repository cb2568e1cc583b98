Namespace KLTAN13
    Partial Public Class FPDCLASSnH30

        ''' <summary>
        ''' Each row of NENB県 that matches the year range, the prefecture and, when given, the
        ''' insurer adds one type-19 record of 256 characters. Its sort keys go at the same index. A
        ''' row must also have an entry in the insurer master and an N_FPD of 1 in the report
        ''' master. Amount columns N0B271 to N0B285 fill nine of the 15 amount fields, and the other
        ''' six are zero.
        ''' </summary>
        Public Function DNBOSK19(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

            Dim dr As System.Data.Odbc.OdbcDataReader = Nothing

            Dim SelectSql As String = ""
            Dim strSQL As String = ""

            SelectSql = "select "
            SelectSql += " tb1.NENDO as tb1_NENDO"
            SelectSql += ",tb1.TCD as tb1_TCD"
            SelectSql += ",tb1.N0B271 as tb1_N0B271"
            SelectSql += ",tb1.N0B272 as tb1_N0B272"
            SelectSql += ",tb1.N0B273 as tb1_N0B273"
            SelectSql += ",tb1.N0B275 as tb1_N0B275"
            SelectSql += ",tb1.N0B276 as tb1_N0B276"
            SelectSql += ",tb1.N0B277 as tb1_N0B277"
            SelectSql += ",tb1.N0B283 as tb1_N0B283"
            SelectSql += ",tb1.N0B284 as tb1_N0B284"
            SelectSql += ",tb1.N0B285 as tb1_N0B285"
            SelectSql += ",tb1.TUKI As tb1_TUKI"
            SelectSql += " from NENB県 as tb1 "

            ' Doubling single quotes stops a year value from closing the SQL string literal early.
            ' The parameters are ByVal, so the caller's strings are not changed.
            If g開始年度 IsNot Nothing Then g開始年度 = g開始年度.Replace("'", "''")
            If g終了年度 IsNot Nothing Then g終了年度 = g終了年度.Replace("'", "''")
            ' In Visual Basic a Nothing string compares equal to "", so a missing insurer number
            ' also takes this branch and selects every qualifying insurer of the prefecture.
            If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
                ' The prefecture number is inserted as given, with no quoting or numeric
                ' conversion, so it must already be numeric text. The insurer number in the other
                ' branch follows the same rule.
                SelectSql += " where " _
                & " tb1.NENDO between '" & g開始年度 & "' and '" & g終了年度 & "' " _
                & " and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " " _
                & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1"

            Else
                SelectSql += " where " _
                & " tb1.NENDO between '" & g開始年度 & "' and '" & g終了年度 & "' " _
                & " and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString _
                & "   and   tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " " _
                & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 "

            End If

            ' This False is never returned. An exception leaves through the rethrow below, and
            ' normal completion sets True.
            DNBOSK19 = False

            Try

                '実行
                dr = db.ExecuteSql2(SelectSql, -1)

                'データを取得
                If dr.HasRows = True Then

                    ' Read moves to the next row and returns False after the last one, so the loop
                    ' handles each row once.
                    Do Until dr.Read = False

                        ' wk_date starts as the default DateTime and keeps that value when TUKI is
                        ' NULL. The key test near the end of the loop relies on this.
                        Dim wk_date As DateTime = New DateTime
                        If IsDBNull(dr("tb1_TUKI")) = False Then
                            wk_date = dr("tb1_TUKI")
                        End If
                        ' NENDO is converted to a date for the key fallback, so it must hold a
                        ' value convertible to DateTime. A NULL NENDO throws here and aborts the
                        ' whole call.
                        Dim id_ymd As DateTime = dr("tb1_NENDO")

                        ' The record's insurer field and keys4 both use this fixed value, whatever
                        ' insurer the caller selected.
                        Dim wsk保険者番号 As String = "777"

                        ' DCNT is shared with the other record builders, so this call appends
                        ' after whatever they have already written. The arrays grow before any
                        ' field of the row is parsed.
                        DCNT = DCNT + 1

                        ' Every array is extended to the same upper bound, so index DCNT names one
                        ' record and its keys. keys0 gets the slot but no value here.
                        ReDim Preserve ary(DCNT)
                        ReDim Preserve keys0(DCNT)
                        ReDim Preserve keys1(DCNT)
                        ReDim Preserve keys2(DCNT)
                        ReDim Preserve keys3(DCNT)
                        ReDim Preserve keys4(DCNT)
                        ReDim Preserve keys5(DCNT)

                        ' strSQL collects the fixed-width record text, not a query. The query is
                        ' in SelectSql.
                        strSQL = ""
                        '国保連の仕様では、CP932で 半角検索が 可能
                        strSQL += GetWareki(dr("tb1_NENDO")).Substring(5, 2)

                        ' The header before the blanks is 27 characters: 2 year, 4 zeros, 2
                        ' prefecture, 3 insurer, 2 "B ", 2 type, 1, 6 date, 4 zeros and 1.
                        strSQL += "0000" '年度のあとに０を４個
                        ' The "00" format pads a one-digit prefecture, so 3 becomes "03". A value
                        ' of 100 or more gives three characters and moves every later field one
                        ' place right.
                        strSQL += Integer.Parse(dr("tb1_TCD")).ToString("00").ToString '9-10
                        strSQL += wsk保険者番号 '11-13　固定  "777"
                        strSQL += "B "
                        strSQL += "19" '15-16 WSK種別 
                        strSQL += "2" '17

                        '18-23作成日
                        strSQL += System.DateTime.Today.ToString("yyMMdd").ToString

                        strSQL += "0000" '24-27
                        strSQL += "0" '28-28
                        ' These 34 blanks bring the header to 61 characters, so the first amount
                        ' field starts at character 62.
                        strSQL += "             "
                        strSQL += "             "
                        strSQL += "        "
                        '(2)区分マスターに記載されている件数です。マスター存在する場合（数値全体に対する、マスター値と異なる値をカットした後の、集計）となります。
                        '(3)-1区分マスターに記載されている金額です。マスター存在する場合（数値全体に対する、マスター値と異なる値をカットした後の、集計）となります。新保存で、使わない項目は、ゼロ。　
                        '(3)-2区分マスターに記載されている金額です。マスター存在する場合（数値全体に対する、マスター値と異なる値をカットした後の、集計）となります。旧保存で、使わない項目は、マスターなしのため、すべて含む。

                        strSQL &= IIf(dr("tb1_N0B271") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B271"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B271"))).ToString("000000000000")) '29-40
                        ' An amount of 56 becomes "0" plus "000000000056", 13 characters. Zero
                        ' also takes the positive branch and gives thirteen zeros.
                        strSQL &= IIf(dr("tb1_N0B272") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B272"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B272"))).ToString("000000000000")) '41-52 
                        strSQL &= IIf(dr("tb1_N0B273") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B273"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B273"))).ToString("000000000000")) '53-64

                        ' A zero field holds the place of a column this record type does not fill,
                        ' so the later amounts stay at their offsets.
                        strSQL += "0000000000000" '65-77
                        strSQL &= IIf(dr("tb1_N0B275") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B275"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B275"))).ToString("000000000000"))
                        strSQL &= IIf(dr("tb1_N0B276") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B276"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B276"))).ToString("000000000000"))
                        strSQL &= IIf(dr("tb1_N0B277") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B277"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B277"))).ToString("000000000000")) '89-100旧
                        ' Fields 8 to 12 are zero, and the last three amounts take fields 13 to
                        ' 15. That makes 15 fields of 13 characters, 195 in all.
                        strSQL += "0000000000000" '101-112
                        strSQL += "0000000000000" '113-124
                        strSQL += "0000000000000" '125-136
                        strSQL += "0000000000000" '137-148
                        strSQL += "0000000000000" '149-160

                        ' With these three amounts the record ends at 61 + 195 = 256 characters,
                        ' the same length as the other record types.
                        strSQL &= IIf(dr("tb1_N0B283") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B283"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B283"))).ToString("000000000000"))
                        strSQL &= IIf(dr("tb1_N0B284") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B284"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B284"))).ToString("000000000000"))
                        strSQL &= IIf(dr("tb1_N0B285") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B285"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B285"))).ToString("000000000000"))


                        ' #12:00:00 AM# is a date literal with no date part, so it equals the
                        ' default DateTime. The NENDO year is used only when TUKI was NULL;
                        ' otherwise the TUKI year is used.
                        If wk_date = #12:00:00 AM# Then
                            keys1(DCNT) = id_ymd.ToString("yyyy")
                        Else
                            keys1(DCNT) = wk_date.ToString("yyyy")
                        End If
                        ' keys2 is the same constant for every record type in this file. keys5
                        ' repeats the type written at characters 14-15 of the record.
                        keys2(DCNT) = "124"
                        keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                        keys4(DCNT) = Integer.Parse(wsk保険者番号).ToString("000").ToString
                        keys5(DCNT) = "19"

                        ' ary gets the record last. If a row throws while it is being formatted,
                        ' ary(DCNT) stays unset even though DCNT has already advanced.
                        ary(DCNT) = strSQL

                    Loop

                End If

            Catch ex As Exception
                ' A failure on any row ends the call. Records appended for earlier rows stay in
                ' the shared arrays.
                Throw New Exception("DNBOSK19 " & ex.Message, ex)

            Finally
                ' dr is still Nothing if ExecuteSql2 itself threw, which is why it is checked
                ' before Dispose.
                If dr IsNot Nothing Then dr.Dispose()

            End Try

            ' Reaching this line means every row was appended, so the function has no path that
            ' returns False.
            DNBOSK19 = True

        End Function

        ''' <summary>
        ''' Builds type-20 records the same way as DNBOSK19. Amount columns N0B286 to N0B288 take
        ''' the first three amount fields, and the other twelve are zero, which keeps the
        ''' 256-character length.
        ''' </summary>
        Public Function DNBOSK20(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

            Dim dr As System.Data.Odbc.OdbcDataReader = Nothing '呼び出し先で生成

            Dim SelectSql As String = ""
            Dim strSQL As String = ""

            ' The query, quoting and insurer rules match DNBOSK19. Only the selected amount
            ' columns differ.
            SelectSql = "select "
            SelectSql += " tb1.NENDO as tb1_NENDO"
            SelectSql += ",tb1.TCD as tb1_TCD"
            SelectSql += ",tb1.N0B286 as tb1_N0B286"
            SelectSql += ",tb1.N0B287 as tb1_N0B287"
            SelectSql += ",tb1.N0B288 as tb1_N0B288"
            SelectSql += ",tb1.TUKI As tb1_TUKI"
            SelectSql += " from NENB県 as tb1 "

            If g開始年度 IsNot Nothing Then g開始年度 = g開始年度.Replace("'", "''")
            If g終了年度 IsNot Nothing Then g終了年度 = g終了年度.Replace("'", "''")
            If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
                SelectSql += " where " _
                & " tb1.NENDO between '" & g開始年度 & "' and '" & g終了年度 & "' " _
                & " and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " " _
                & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1"

            Else
                SelectSql += " where " _
                & " tb1.NENDO between '" & g開始年度 & "' and '" & g終了年度 & "' " _
                & " and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString _
                & "   and   tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " " _
                & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 "

            End If

            DNBOSK20 = False

            Try

                '実行
                dr = db.ExecuteSql2(SelectSql, -1)

                'データを取得
                If dr.HasRows = True Then

                    Do Until dr.Read = False

                        Dim wk_date As DateTime = New DateTime
                        If IsDBNull(dr("tb1_TUKI")) = False Then
                            wk_date = dr("tb1_TUKI")
                        End If
                        Dim id_ymd As DateTime = dr("tb1_NENDO")

                        Dim wsk保険者番号 As String = "777"

                        ' DCNT is advanced before the resize, so this row's record and keys all
                        ' share the new index.
                        DCNT = DCNT + 1

                        ReDim Preserve ary(DCNT)
                        ReDim Preserve keys0(DCNT)
                        ReDim Preserve keys1(DCNT)
                        ReDim Preserve keys2(DCNT)
                        ReDim Preserve keys3(DCNT)
                        ReDim Preserve keys4(DCNT)
                        ReDim Preserve keys5(DCNT)

                        strSQL = ""
                        '国保連の仕様では、CP932で 半角検索が 可能
                        strSQL += GetWareki(dr("tb1_NENDO")).Substring(5, 2)

                        strSQL += "0000" '年度のあとに０を４個
                        strSQL += Integer.Parse(dr("tb1_TCD")).ToString("00").ToString '9-10
                        strSQL += wsk保険者番号 '11-13　固定  "777"
                        strSQL += "B "
                        ' This record type must stay equal to the keys5 value set below, because
                        ' the two describe the same record.
                        strSQL += "20" '15-16 WSK種別
                        strSQL += "2" '17

                        '18-23作成日
                        strSQL += System.DateTime.Today.ToString("yyMMdd").ToString

                        strSQL += "0000" '24-27
                        strSQL += "0" '28-28
                        strSQL += "             "
                        strSQL += "             "
                        strSQL += "        "
                        '(2)区分マスターに記載されている件数です。マスター存在する場合（数値全体に対する、マスター値と異なる値をカットした後の、集計）となります。
                        '(3)-1区分マスターに記載されている金額です。マスター存在する場合（数値全体に対する、マスター値と異なる値をカットした後の、集計）となります。新保存で、使わない項目は、ゼロ。　
                        '(3)-2区分マスターに記載されている金額です。マスター存在する場合（数値全体に対する、マスター値と異なる値をカットした後の、集計）となります。旧保存で、使わない項目は、マスターなしのため、すべて含む。

                        strSQL &= IIf(dr("tb1_N0B286") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B286"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B286"))).ToString("000000000000")) '29-40
                        ' -7 becomes "-" plus "000000000007". The minus sign takes the place of
                        ' the leading zero, so the field stays 13 characters.
                        strSQL &= IIf(dr("tb1_N0B287") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B287"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B287"))).ToString("000000000000")) '41-52
                        strSQL &= IIf(dr("tb1_N0B288") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B288"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B288"))).ToString("000000000000")) '53-64


                        ' Twelve zero fields complete the 15 amount fields after the three read
                        ' from the row.
                        strSQL += "0000000000000" '65-77
                        strSQL += "0000000000000"
                        strSQL += "0000000000000"
                        strSQL += "0000000000000" '89-100
                        strSQL += "0000000000000" '101-112
                        strSQL += "0000000000000" '113-124
                        strSQL += "0000000000000" '125-136
                        strSQL += "0000000000000" '137-148
                        strSQL += "0000000000000" '149-160
                        strSQL += "0000000000000" '161-172
                        strSQL += "0000000000000" '173-184
                        strSQL += "0000000000000" '185-196

                        ' As in DNBOSK19, the default-date test falls back to the NENDO year only
                        ' for a NULL TUKI.
                        If wk_date = #12:00:00 AM# Then
                            keys1(DCNT) = id_ymd.ToString("yyyy")
                        Else
                            keys1(DCNT) = wk_date.ToString("yyyy")
                        End If
                        keys2(DCNT) = "124"
                        keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                        keys4(DCNT) = Integer.Parse(wsk保険者番号).ToString("000").ToString
                        keys5(DCNT) = "20"

                        ' The record is stored only after every field has been formatted, so a
                        ' parse error leaves this slot empty.
                        ary(DCNT) = strSQL

                    Loop

                End If

            Catch ex As Exception
                ' Any exception on a row stops the loop, and the method name is added to the
                ' message.
                Throw New Exception("DNBOSK20 " & ex.Message, ex)

            Finally
                If dr IsNot Nothing Then dr.Dispose()

            End Try

            ' The function returns True whenever it returns normally.
            DNBOSK20 = True

        End Function

        ''' <summary>
        ''' Adds one type-21 record per qualifying row, with all 15 amount fields zero. Rows are
        ''' read only for year, prefecture and TUKI, so the number of matching rows alone decides
        ''' how many records are added.
        ''' </summary>
        Public Function DNBOSK21(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

            Dim dr As System.Data.Odbc.OdbcDataReader = Nothing '呼び出し先で生成

            Dim SelectSql As String = ""
            Dim strSQL As String = ""

            SelectSql = "select "
            SelectSql += " tb1.NENDO as tb1_NENDO"
            SelectSql += ",tb1.TCD as tb1_TCD"
            ' Only key columns are selected, because no amount is taken from the row.
            SelectSql += ",tb1.TUKI As tb1_TUKI"
            SelectSql += " from NENB県 as tb1 "

            If g開始年度 IsNot Nothing Then g開始年度 = g開始年度.Replace("'", "''")
            If g終了年度 IsNot Nothing Then g終了年度 = g終了年度.Replace("'", "''")
            If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
                SelectSql += " where " _
                & " tb1.NENDO between '" & g開始年度 & "' and '" & g終了年度 & "' " _
                & " and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " " _
                & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1"

            Else
                SelectSql += " where " _
                & " tb1.NENDO between '" & g開始年度 & "' and '" & g終了年度 & "' " _
                & " and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString _
                & "   and   tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " " _
                & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 "

            End If

            DNBOSK21 = False

            Try

                '実行
                dr = db.ExecuteSql2(SelectSql, -1)

                'データを取得
                If dr.HasRows = True Then

                    ' An empty result adds nothing, and DCNT and the arrays stay as they were.
                    Do Until dr.Read = False

                        Dim wk_date As DateTime = New DateTime
                        If IsDBNull(dr("tb1_TUKI")) = False Then
                            wk_date = dr("tb1_TUKI")
                        End If
                        Dim id_ymd As DateTime = dr("tb1_NENDO")

                        Dim wsk保険者番号 As String = "777"

                        DCNT = DCNT + 1

                        ReDim Preserve ary(DCNT)
                        ReDim Preserve keys0(DCNT)
                        ReDim Preserve keys1(DCNT)
                        ReDim Preserve keys2(DCNT)
                        ReDim Preserve keys3(DCNT)
                        ReDim Preserve keys4(DCNT)
                        ReDim Preserve keys5(DCNT)

                        strSQL = ""
                        '国保連の仕様では、CP932で 半角検索が 可能
                        strSQL += GetWareki(dr("tb1_NENDO")).Substring(5, 2)

                        strSQL += "0000" '年度のあとに０を４個
                        strSQL += Integer.Parse(dr("tb1_TCD")).ToString("00").ToString '9-10
                        strSQL += wsk保険者番号 '11-13　固定  "777"
                        strSQL += "B "
                        strSQL += "21" '15-16WSK種別
                        strSQL += "2" '17

                        '18-23作成日
                        strSQL += System.DateTime.Today.ToString("yyMMdd").ToString

                        strSQL += "0000" '24-27
                        strSQL += "0" '28-28
                        strSQL += "             "
                        strSQL += "             "
                        strSQL += "        "
                        '(2)区分マスターに記載されている件数です。マスター存在する場合（数値全体に対する、マスター値と異なる値をカットした後の、集計）となります。
                        '(3)-1区分マスターに記載されている金額です。マスター存在する場合（数値全体に対する、マスター値と異なる値をカットした後の、集計）となります。新保存で、使わない項目は、ゼロ。　
                        '(3)-2区分マスターに記載されている金額です。マスター存在する場合（数値全体に対する、マスター値と異なる値をカットした後の、集計）となります。旧保存で、使わない項目は、マスターなしのため、すべて含む。


                        strSQL += "0000000000000" '29-40
                        ' All 15 amount fields are literal zeros, so no row value can change the
                        ' record length. It stays at 256 characters as long as the prefecture code
                        ' has two digits.
                        strSQL += "0000000000000" '41-52
                        strSQL += "0000000000000" '53-64


                        strSQL += "0000000000000" '65-77
                        strSQL += "0000000000000" '77-88
                        strSQL += "0000000000000" '89-100
                        strSQL += "0000000000000" '101-112
                        strSQL += "0000000000000" '113-124
                        strSQL += "0000000000000" '125-136
                        strSQL += "0000000000000" '137-148
                        strSQL += "0000000000000" '149-160
                        strSQL += "0000000000000" '161-172
                        strSQL += "0000000000000" '173-184
                        strSQL += "0000000000000" '185-196
                        strSQL += "0000000000000" '197-208

                        ' The year key still comes from TUKI, or from NENDO when TUKI is NULL, so
                        ' these all-zero records sort by year like the others.
                        If wk_date = #12:00:00 AM# Then
                            keys1(DCNT) = id_ymd.ToString("yyyy")
                        Else
                            keys1(DCNT) = wk_date.ToString("yyyy")
                        End If
                        keys2(DCNT) = "124"
                        keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                        keys4(DCNT) = Integer.Parse(wsk保険者番号).ToString("000").ToString
                        ' keys5 "21" matches the type written into the record header.
                        keys5(DCNT) = "21"

                        ary(DCNT) = strSQL

                    Loop

                End If

            Catch ex As Exception
                ' A failure here, such as a NULL NENDO, ends the call. Records added for earlier
                ' rows stay in the arrays.
                Throw New Exception("DNBOSK21 " & ex.Message, ex)

            Finally
                ' The reader is disposed whether the loop finishes or throws.
                If dr IsNot Nothing Then dr.Dispose()

            End Try

            ' Only normal completion reaches this line, so the result is always True.
            DNBOSK21 = True

        End Function

    End Class
End Namespace
