Imports System
Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    '2) キーリスト　（配列数は全てDCNTで可）
    '年度*4
    '年*4
    '科目*3
    '都道府県コード*2
    '保険者コード*3()

    '(60)年齢別支出状況（保険給付費）
    Public Function DNBOS35(ByVal g開始年度 As String, ByVal g終了年度 As String,
                            ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' Appends one form 35 record per NENB02 row in the year range and prefecture, optionally
        ' narrowed to one insurer. It returns True or throws, because the False set below is never
        ' returned.
        Dim Reader As OdbcDataReader = Nothing
        Dim wSql As String = ""
        Dim buf As String = ""

        wSql = "select "
        wSql += " tb1.NENDO as tb1_NENDO"
        wSql += ",tb1.TCD as tb1_TCD"
        wSql += ",tb1.HCD as tb1_HCD"
        wSql += ",tb1.TUKI As tb1_TUKI"
        wSql += " from NENB02 as tb1 "
        ' Quotes are doubled only in the two years, which sit inside quoted literals. A Nothing
        ' year is skipped here and concatenates as empty text.
        If g開始年度 IsNot Nothing Then g開始年度 = g開始年度.Replace("'", "''")
        If g終了年度 IsNot Nothing Then g終了年度 = g終了年度.Replace("'", "''")
        ' Nothing compares equal to "" in Visual Basic, so a missing insurer also selects every
        ' insurer of the prefecture.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            '20210223都道府県に合併は無い。横浜市と川崎市が別々に送っているだけ
            wSql += " where "
            wSql += " tb1.NENDO between '" & g開始年度 & "'" & " and " & "'" & g終了年度 & "'"
            ' The prefecture goes into the SQL unquoted and unchanged. A Nothing prefecture throws
            ' here, before the Try, so that error does not carry the method name.
            wSql += "   and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString
            ' Rows also need an entry in 保険者マスタ and N_FPD=1 in 報告マスタ, and the next lines leave out
            ' insurers 901 to 914.
            wSql += " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            wSql += " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
            '20201116 追加　国保組合は除外(HCD=901以降国の扱いをすべて除外する)
            wSql += " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910'"
            wSql += " and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"

        Else

            wSql += " where "
            wSql += " tb1.NENDO between '" & g開始年度 & "'" & " and " & "'" & g終了年度 & "'"
            wSql += "   and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString
            ' Same filters as the branch above, plus the single insurer, which is also inserted
            ' unquoted and unchecked.
            wSql += "   and   tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString
            wSql += " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            wSql += " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
            '20201116 追加　国保組合は除外(HCD=901以降国の扱いをすべて除外する)
            wSql += " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910'"
            wSql += " and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If

        DNBOS35 = False
        Try

            Reader = db.ExecuteSql2(wSql, -1)

            ' With no matching rows nothing is appended, and the method still returns True.
            If Reader.HasRows = True Then
                Do While Reader.Read()

                    ' Both start as the default DateTime. Tuki keeps that value when TUKI is null,
                    ' and the comparison before keys1 is set relies on this to fall back to NENDO.
                    Dim kaisiNen2 As DateTime = Nothing
                    Dim Tuki As DateTime = Nothing
                    '2014/4以降の場合は 2017年度のデータを使うこと
                    '@なぜなら実績をつかうため
                    If IsDBNull(Reader("tb1_TUKI")) = False Then
                        Tuki = Reader("tb1_TUKI")
                    End If
                    ' The NENDO value is converted to a date, and its year becomes keys1 when TUKI
                    ' is null.
                    Dim wYear As DateTime = Reader("tb1_NENDO") '対象年度を取得

                    '20190320 国保組合で古い保険者はカット
                    Dim wHCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & Reader("tb1_TCD") & " and " & "HCD=" & Reader("tb1_HCD"))
                    If wHCD = "0" Then
                        wHCD = ""
                    End If
                    Dim wHCD2 As String = IIf(wHCD <> "", wHCD, Reader("tb1_HCD"))

                    ' DCNT is not reset, so each row is appended after any records held from
                    ' earlier calls. All seven arrays are resized together so one index stays one
                    ' record, and keys0 is resized but not filled here.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)

                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    buf = ""
                    ' Substring(5, 2) needs a GetWareki result of at least 7 characters, else it
                    ' throws and is wrapped with the method name.
                    buf &= GetWareki(Reader("tb1_NENDO")).Substring(5, 2) '02
                    buf &= "0000" '0000
                    ' The prefecture is padded to two digits, e.g. 7 gives "07". The insurer below
                    ' is padded to three digits, and a value above 999 writes more digits and
                    ' shifts every later field.
                    buf &= Integer.Parse(Reader("tb1_TCD")).ToString("00").ToString 'NNNN 01
                    buf &= Integer.Parse(wHCD2).ToString("000").ToString 'ZZZ 127
                    buf &= "B " 'JJ
                    buf &= "35" 'NN
                    buf &= "2" 'FFF
                    ' Today is read per row, so records built across midnight can carry different
                    ' dates.
                    buf &= System.DateTime.Today.ToString("yyMMdd").ToString 'D
                    buf &= "0000" 'OOOO
                    'NNNNNNNNNNNNN NNNNNNNNNNNNN NNNNNNNNNNNNN NNNNNNNNNNNNN
                    buf &= IIf(Reader("tb1_HCD") = 0 Or Reader("tb1_HCD") = 888 Or Reader("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & Reader("tb1_TCD") & " And " & "HCD" & "=" & Reader("tb1_HCD")) + 0.0).ToString("0").ToString)  'フルコード不要項目で作成 NNNNNNNNNNNNN    '.ToString化
                    ' With a one-digit classification the header is 27 characters. Two 13-blank
                    ' fields and one 8-blank field bring the record to 61, and fifteen zero fields
                    ' of 13 make 256 in total.
                    buf &= "             " '13桁スペース
                    buf &= "             " '13桁スペース
                    buf &= "        " '8桁スペース
                    buf &= "0000000000000" '13桁0
                    buf &= "0000000000000" '13桁0
                    buf &= "0000000000000" '13桁0
                    buf &= "0000000000000" '13桁0
                    buf &= "0000000000000" '13桁0
                    buf &= "0000000000000" '13桁0
                    buf &= "0000000000000" '13桁0
                    buf &= "0000000000000" '13桁0
                    buf &= "0000000000000" '13桁0
                    buf &= "0000000000000" '13桁0
                    buf &= "0000000000000" '13桁0
                    buf &= "0000000000000" '13桁0
                    buf &= "0000000000000" '13桁0
                    buf &= "0000000000000" '13桁0
                    buf &= "0000000000000" '13桁0
                    ' A Tuki equal to the default means TUKI was null, so the year comes from
                    ' NENDO. A stored TUKI equal to that default would fall back the same way.
                    If Tuki = kaisiNen2 Then
                        keys1(DCNT) = wYear.ToString("yyyy")
                    Else
                        keys1(DCNT) = Tuki.ToString("yyyy")
                    End If
                    ' The sort category uses the current HCD, not the old number: 0 gives 121, 999
                    ' gives 122, 888 gives 123, and all others give 221.
                    keys2(DCNT) = IIf(Reader("tb1_HCD") = 0, "121", IIf(Reader("tb1_HCD") = 999, "122", IIf(Reader("tb1_HCD") = 888, "123", "221")))
                    keys3(DCNT) = Integer.Parse(Reader("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(wHCD2).ToString("000").ToString
                    ' Must match the form number written into the record.
                    keys5(DCNT) = "35"
                    ary(DCNT) = buf

                Loop
            End If

        Catch ex As Exception
            ' Keeps the original exception as the inner one and puts the method name in front of
            ' its message.
            Throw New Exception("DNBOS35 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finished or threw.
            If Reader IsNot Nothing Then
                Reader.Dispose()
            End If
        End Try
        DNBOS35 = True


    End Function
    '(k1)国民健康保険事業費納付金及び事務費
    Public Function DNBOSK01(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' Appends one form 01 record per NENB県 row for the year range and prefecture. Every record
        ' uses insurer 777, classification 0 and sort category 124, and the method returns True or
        ' throws.
        Dim Reader As OdbcDataReader = Nothing
        Dim wSql As String = ""
        Dim buf As String = ""

        wSql = "select "
        wSql += " tb1.NENDO as tb1_NENDO"
        wSql += ",tb1.TCD as tb1_TCD"
        wSql += ",tb1.TUKI As tb1_TUKI"
        ' Only NENDO, TCD and TUKI are read, but the filters below still use tb1.HCD against
        ' 保険者マスタ and 報告マスタ. Unlike the NENB02 queries, insurers 901 to 914 are not excluded.
        wSql += " from NENB県 as tb1 "
        ' As in DNBOS35, quotes are doubled only in the years; the prefecture and insurer go in
        ' unquoted, and a Nothing prefecture throws before the Try.
        If g開始年度 IsNot Nothing Then g開始年度 = g開始年度.Replace("'", "''")
        If g終了年度 IsNot Nothing Then g終了年度 = g終了年度.Replace("'", "''")
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            wSql += " where "
            wSql += " tb1.NENDO between '" & g開始年度 & "'" & " and " & "'" & g終了年度 & "'"
            wSql += "   and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString
            wSql += " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            wSql += " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
        Else
            wSql += " where "
            wSql += " tb1.NENDO between '" & g開始年度 & "'" & " and " & "'" & g終了年度 & "'"
            wSql += "   and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString
            ' Narrows the rows by HCD, even though every record written carries 777 instead.
            wSql += "   and   tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString
            wSql += " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            wSql += " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 "
        End If

        DNBOSK01 = False
        Try

            Reader = db.ExecuteSql2(wSql, -1)

            ' No rows means nothing is appended, but True is still returned.
            If Reader.HasRows = True Then
                Do While Reader.Read()
                    Dim kaisiNen2 As DateTime = Nothing
                    Dim Tuki As DateTime = Nothing
                    '2014/4以降の場合は 2017年度のデータを使うこと
                    '@なぜなら実績をつかうため
                    If IsDBNull(Reader("tb1_TUKI")) = False Then
                        Tuki = Reader("tb1_TUKI")
                    End If
                    Dim wYear As DateTime = Reader("tb1_NENDO") '対象年度を取得

                    ' The insurer code is fixed, so no old-number lookup is done, and parsing
                    ' keeps it as "777" in keys4.
                    Dim wHCD = "777"
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)

                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    buf = ""
                    buf &= GetWareki(Reader("tb1_NENDO")).Substring(5, 2) '02
                    buf &= "0000" '0000
                    buf &= Integer.Parse(Reader("tb1_TCD")).ToString("00").ToString 'NNNN 01
                    buf &= "777" 'ZZZ
                    buf &= "B " 'JJ
                    ' Form number 01, which keys5 repeats below.
                    buf &= "01" 'NN
                    buf &= "2" 'FFF
                    buf &= System.DateTime.Today.ToString("yyMMdd").ToString 'D
                    buf &= "0000" 'OOOO
                    ' The classification is always 0 here, which keeps the header at 27 characters
                    ' and the record at 256.
                    buf &= "0" 'N
                    buf &= "             " '13桁スペース
                    buf &= "             " '13桁スペース
                    buf &= "        " '8桁スペース
                    buf &= "0000000000000" '13桁0
                    buf &= "0000000000000" '13桁0
                    buf &= "0000000000000" '13桁0
                    buf &= "0000000000000" '13桁0
                    buf &= "0000000000000" '13桁0
                    buf &= "0000000000000" '13桁0
                    buf &= "0000000000000" '13桁0
                    buf &= "0000000000000" '13桁0
                    buf &= "0000000000000" '13桁0
                    buf &= "0000000000000" '13桁0
                    buf &= "0000000000000" '13桁0
                    buf &= "0000000000000" '13桁0
                    buf &= "0000000000000" '13桁0
                    buf &= "0000000000000" '13桁0
                    buf &= "0000000000000" '13桁0
                    ' Same fallback as DNBOS35: the year comes from TUKI, or from NENDO when TUKI
                    ' was null.
                    If Tuki = kaisiNen2 Then
                        keys1(DCNT) = wYear.ToString("yyyy")
                    Else
                        keys1(DCNT) = Tuki.ToString("yyyy")
                    End If
                    ' Fixed sort category 124 for every record of this form.
                    keys2(DCNT) = "124"
                    keys3(DCNT) = Integer.Parse(Reader("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(wHCD).ToString("000").ToString
                    keys5(DCNT) = "01"
                    ary(DCNT) = buf
                Loop
            End If

        Catch ex As Exception
            ' Wraps any failure, including a short GetWareki result or a non-numeric TCD, with the
            ' method name in front.
            Throw New Exception("DNBOSK01 " & ex.Message, ex)
        Finally
            If Reader IsNot Nothing Then
                Reader.Dispose()
            End If
        End Try
        DNBOSK01 = True


    End Function
    '(k2)
    Public Function DNBOSK02(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' Same as DNBOSK01, but writes form number 02 in the record and in keys5.
        Dim Reader As OdbcDataReader = Nothing
        Dim wSql As String = ""
        Dim buf As String = ""

        wSql = "select "
        wSql += " tb1.NENDO as tb1_NENDO"
        wSql += ",tb1.TCD as tb1_TCD"
        wSql += ",tb1.TUKI As tb1_TUKI"
        wSql += " from NENB県 as tb1 "
        If g開始年度 IsNot Nothing Then g開始年度 = g開始年度.Replace("'", "''")
        If g終了年度 IsNot Nothing Then g終了年度 = g終了年度.Replace("'", "''")
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            wSql += " where "
            wSql += " tb1.NENDO between '" & g開始年度 & "'" & " and " & "'" & g終了年度 & "'"
            wSql += "   and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString
            wSql += " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            wSql += " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
        Else
            wSql += " where "
            wSql += " tb1.NENDO between '" & g開始年度 & "'" & " and " & "'" & g終了年度 & "'"
            wSql += "   and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString
            ' The insurer filter narrows the rows only, because the records below always carry
            ' 777.
            wSql += "   and   tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString
            wSql += " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            wSql += " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 "
        End If

        DNBOSK02 = False
        Try

            Reader = db.ExecuteSql2(wSql, -1)

            If Reader.HasRows = True Then
                Do While Reader.Read()
                    Dim kaisiNen2 As DateTime = Nothing
                    Dim Tuki As DateTime = Nothing
                    '2014/4以降の場合は 2017年度のデータを使うこと
                    '@なぜなら実績をつかうため
                    If IsDBNull(Reader("tb1_TUKI")) = False Then
                        Tuki = Reader("tb1_TUKI")
                    End If
                    Dim wYear As DateTime = Reader("tb1_NENDO") '対象年度を取得

                    ' Fixed insurer code, shared by the record and keys4.
                    Dim wHCD = "777"
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)

                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    buf = ""
                    buf &= GetWareki(Reader("tb1_NENDO")).Substring(5, 2) '02
                    buf &= "0000" '0000
                    buf &= Integer.Parse(Reader("tb1_TCD")).ToString("00").ToString 'NNNN 01
                    buf &= "777" 'ZZZ
                    buf &= "B " 'JJ
                    ' Form number 02, which must match keys5 below.
                    buf &= "02" 'NN
                    buf &= "2" 'FFF
                    buf &= System.DateTime.Today.ToString("yyMMdd").ToString 'D
                    buf &= "0000" 'OOOO
                    buf &= "0" 'N
                    buf &= "             " '13桁スペース
                    buf &= "             " '13桁スペース
                    buf &= "        " '8桁スペース
                    buf &= "0000000000000" '13桁0
                    buf &= "0000000000000" '13桁0
                    buf &= "0000000000000" '13桁0
                    buf &= "0000000000000" '13桁0
                    buf &= "0000000000000" '13桁0
                    buf &= "0000000000000" '13桁0
                    buf &= "0000000000000" '13桁0
                    buf &= "0000000000000" '13桁0
                    buf &= "0000000000000" '13桁0
                    buf &= "0000000000000" '13桁0
                    buf &= "0000000000000" '13桁0
                    buf &= "0000000000000" '13桁0
                    buf &= "0000000000000" '13桁0
                    buf &= "0000000000000" '13桁0
                    buf &= "0000000000000" '13桁0
                    If Tuki = kaisiNen2 Then
                        keys1(DCNT) = wYear.ToString("yyyy")
                    Else
                        keys1(DCNT) = Tuki.ToString("yyyy")
                    End If
                    keys2(DCNT) = "124"
                    keys3(DCNT) = Integer.Parse(Reader("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(wHCD).ToString("000").ToString
                    ' Must match the form number written into the record.
                    keys5(DCNT) = "02"
                    ary(DCNT) = buf
                Loop
            End If

        Catch ex As Exception
            ' Keeps the original exception as the inner one and puts the method name in front of
            ' its message.
            Throw New Exception("DNBOSK02 " & ex.Message, ex)
        Finally
            If Reader IsNot Nothing Then
                Reader.Dispose()
            End If
        End Try
        DNBOSK02 = True


    End Function

End Class

End Namespace
