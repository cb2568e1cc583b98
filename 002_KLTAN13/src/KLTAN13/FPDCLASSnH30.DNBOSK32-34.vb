' Builds fixed-width text records of category "B", with record types 32, 33 and 34, from rows of
' the NENB県 table. Rows are filtered by a fiscal-year range, a prefecture code and an optional
' insurer code, and a row is kept only if its insurer exists in 保険者マスタ and its 報告マスタ N_FPD equals
' 1. Each matching row appends one record to the class arrays ary and keys1 to keys5 at the index
' held in the shared counter DCNT. Calls therefore accumulate: running 32, 33 and 34 in turn
' stores their records one after another. Only type 32 carries real amounts; types 33 and 34 write
' zero-filled blocks after the same header.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30
    '
    Public Function DNBOSK32(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim READER As OdbcDataReader = Nothing
        Dim Sqlst As String = ""
        Dim buf As String = ""
        '
        Sqlst = "select "
        ' The loop reads the tb1_* aliases by name, so any alias renamed here must also be renamed
        ' there. The seven N0B466 to N0B472 columns feed the seven signed fields of the record, in
        ' this order.
        Sqlst += " tb1.NENDO as tb1_NENDO"
        Sqlst += ",tb1.TCD as tb1_TCD"
        Sqlst += ",tb1.N0B466 as tb1_N0B466"
        Sqlst += ",tb1.N0B467 as tb1_N0B467"
        Sqlst += ",tb1.N0B468 as tb1_N0B468"
        Sqlst += ",tb1.N0B469 as tb1_N0B469"
        Sqlst += ",tb1.N0B470 as tb1_N0B470"
        Sqlst += ",tb1.N0B471 as tb1_N0B471"
        Sqlst += ",tb1.N0B472 as tb1_N0B472"
        Sqlst += ",tb1.TUKI As tb1_TUKI"
        Sqlst += " from NENB県 as tb1 "
        ' An empty insurer number selects every qualifying insurer of the prefecture, while a
        ' non-empty one adds tb1.HCD to the filter. Single quotes in the year bounds are doubled.
        ' The prefecture and insurer numbers go through Long.Parse, so a non-numeric value throws
        ' here, before the Try, and reaches the caller without the "DNBOSK32" prefix.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            Sqlst += " where " & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" & "   and   tb1.TCD=" & Long.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
        Else
            Sqlst += " where " & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" & "   and   tb1.TCD=" & Long.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "   and   tb1.HCD=" & Long.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 "
        End If
        ' Failures are rethrown, so the caller gets either True or an exception, never a plain
        ' False.
        DNBOSK32 = False
        Try
            READER = db.ExecuteSql2(Sqlst, -1)
            ' With no rows, DCNT and the arrays are left unchanged and the function still returns
            ' True.
            If READER.HasRows = True Then
                '
                While READER.Read()
                    ' New Date is midnight of 0001-01-01, the same value as the #12:00:00 AM#
                    ' literal tested below. A NULL TUKI therefore keeps this value and later means
                    ' "no submission month".
                    Dim 提出月 As Date = New Date
                    Dim nendo As Date
                    If IsDBNull(READER("tb1_TUKI")) = False Then 提出月 = READER("tb1_TUKI")
                    ' NENDO is converted to Date implicitly, so a value that cannot convert
                    ' throws, and the Catch wraps it.
                    nendo = READER("tb1_NENDO")
                    Dim データー部 As String
                    Dim datex As String
                    Dim num As Integer
                    Dim 社保 As String
                    ' n holds the absolute value of each amount. Each field is 13 characters: "0"
                    ' for zero or positive, "-" for negative, then 12 zero-padded digits. For
                    ' example, 1234 becomes "0000000001234" and -56 becomes "-000000000056". The
                    ' count fields N0B467, N0B469 and N0B471 are multiplied by 100 first, so 3.5
                    ' becomes "0000000000350". A magnitude above 12 digits widens its field and
                    ' shifts everything after it.
                    Dim n As Decimal
                    '
                    社保 = "777"
                    ' DCNT is raised before the ReDim, so each new record sits at the new upper
                    ' bound, and Preserve keeps the entries written by earlier rows and earlier
                    ' calls.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    '
                    buf = ""
                    データー部 = ""
                    '
                    'データ区分（２バイト）
                    datex = GetWareki(CStr(READER("tb1_NENDO"))).Substring(5, 2)
                    データー部 += datex

                    '保険者番号
                    データー部 += "0000"

                    ' The header is 61 characters: a 2-character data category, "0000", a 2-digit
                    ' prefecture, "777", "B ", the record type, "2", today's date as yyMMdd,
                    ' "0000", "0", then 13, 13 and 8 spaces. The prefecture is zero-padded, so 1
                    ' becomes "01", while a value above 99 would add a character.
                    num = Integer.Parse(READER("tb1_TCD"))
                    データー部 += num.ToString("00").ToString

                    データー部 += "777"

                    データー部 += "B "

                    データー部 += "32"

                    データー部 += "2"

                    'レコード作成年月日（6 バイト）
                    データー部 += DateTime.Today.ToString("yyMMdd").ToString


                    データー部 += "0000"

                    データー部 += "0"

                    データー部 += "             "

                    データー部 += "             "

                    データー部 += "        "

                    'Ｂ 事 業 ・ 直 営 診 療 所 群

                    '０２ 国民健康保険事業費納付金
                    '国民健康保険事業費納付金のうち医療給付事業に係る納付金額 999,999,999,999 円 －999,999,999,999 円 
                    n = Math.Abs(Decimal.Parse(READER("tb1_N0B466")))
                    データー部 &= IIf(READER("tb1_N0B466") >= 0, "0" & n.ToString("000000000000"), "-" & n.ToString("000000000000"))


                    '０３ 国民健康保険事業費納付金
                    '国民健康保険事業費納付金の件数（医療給付費 分）×１００ 9,999,999,999 件 －999,999,999 件 
                    n = Math.Abs(Decimal.Parse(READER("tb1_N0B467") * 100))
                    データー部 &= IIf(READER("tb1_N0B467") >= 0, "0" & n.ToString("000000000000"), "-" & n.ToString("000000000000"))

                    '０４ 介護納付金
                    '介護納付金 999,999,999,999 円 －999,999,999,999 円 
                    n = Math.Abs(Decimal.Parse(READER("tb1_N0B468")))
                    データー部 &= IIf(READER("tb1_N0B468") >= 0, "0" & n.ToString("000000000000"), "-" & n.ToString("000000000000"))

                    '０５ 介護納付金
                    '介護納付金の件数×１００ 9,999,999,999 件 －999,999,999 件 
                    n = Math.Abs(Decimal.Parse(READER("tb1_N0B469") * 100))
                    データー部 &= IIf(READER("tb1_N0B469") >= 0, "0" & n.ToString("000000000000"), "-" & n.ToString("000000000000"))

                    '０６ 後期高齢者支援金
                    '後期高齢者支援金 999,999,999,999 円 －999,999,999,999 円 
                    n = Math.Abs(Decimal.Parse(READER("tb1_N0B470")))
                    データー部 &= IIf(READER("tb1_N0B470") >= 0, "0" & n.ToString("000000000000"), "-" & n.ToString("000000000000"))

                    '０７ 後期高齢者支援金
                    '後期高齢者支援金の件数×１００ 9,999,999,999 件 －999,999,999 件 
                    n = Math.Abs(Decimal.Parse(READER("tb1_N0B471") * 100))
                    データー部 &= IIf(READER("tb1_N0B471") >= 0, "0" & n.ToString("000000000000"), "-" & n.ToString("000000000000"))

                    '０８ 保険者の特定健康診査等事業の事務費拠出金
                    n = Math.Abs(Decimal.Parse(READER("tb1_N0B472")))
                    データー部 &= IIf(READER("tb1_N0B472") >= 0, "0" & n.ToString("000000000000"), "-" & n.ToString("000000000000"))

                    データー部 += "0000000000000" '医療分現年課税分（０２）
                    データー部 += "0000000000000" '医療分現年課税分（０３）
                    データー部 += "0000000000000" '後期高齢者分（０６）
                    データー部 += "0000000000000" '後期高齢者分（０７）
                    データー部 += "0000000000000" '介護分現年課税分（　０４.）
                    データー部 += "0000000000000" '介護分現年課税分（　０５.）
                    データー部 += "0000000000000" '療養給付費等負担金(補助)（２４）
                    データー部 += "0000000000000" '調整額（２５）

                    '定性情報
                    If 提出月 = #12:00:00 AM# Then
                        ' 提出月 and nendo are read from each row, so every record of this
                        ' call gets its own row's keys1.
                        keys1(DCNT) = nendo.ToString("yyyy")
                    Else
                        ' A non-NULL TUKI takes priority over NENDO for the year in keys1. In
                        ' either case only the four-digit year is kept.
                        keys1(DCNT) = 提出月.ToString("yyyy")
                    End If
                    ' keys2 is fixed. keys3 repeats the two-digit prefecture written into the
                    ' record body, and keys4 turns 社保 "777" into "777" through the "000" format.
                    keys2(DCNT) = "124"
                    keys3(DCNT) = Integer.Parse(READER("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(社保).ToString("000").ToString
                    ' keys5 repeats the record type written into the header, which ties each key
                    ' row to its record.
                    keys5(DCNT) = "32"
                    '
                    ary(DCNT) = データー部
                End While
            End If
        Catch ex As Exception
            ' The function name is prepended and the original exception is kept as the inner
            ' exception. Rows appended before the failure stay in the arrays, and DCNT stays
            ' advanced.
            Throw New Exception("DNBOSK32 " & ex.Message, ex)
        Finally
            ' The reader is disposed on success and on failure. The null check covers a failure
            ' before READER is assigned.
            If READER IsNot Nothing Then READER.Dispose()
        End Try
        DNBOSK32 = True
    End Function
    ''' <summary>
    ''' Runs the same query as DNBOSK32 without the amount columns, then appends type-33 records.
    ''' Each record is the 61-character header followed by fifteen 13-zero fields, with key rows
    ''' built the same way.
    ''' </summary>
    Public Function DNBOSK33(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim READER As OdbcDataReader = Nothing
        Dim Sqlst As String = ""
        Dim buf As String = ""
        '
        Sqlst = "select "
        Sqlst += " tb1.NENDO as tb1_NENDO"
        Sqlst += ",tb1.TCD as tb1_TCD"
        Sqlst += ",tb1.TUKI As tb1_TUKI"
        Sqlst += " from NENB県 as tb1 "
        ' The filter is identical to DNBOSK32's, so the same arguments yield the same rows and as
        ' many type-33 records as type-32 records.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            Sqlst += " where " & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" & "   and   tb1.TCD=" & Long.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
        Else
            Sqlst += " where " & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" & "   and   tb1.TCD=" & Long.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "   and   tb1.HCD=" & Long.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 "
        End If
        DNBOSK33 = False
        Try
            READER = db.ExecuteSql2(Sqlst, -1)
            If READER.HasRows = True Then
                '
                While READER.Read()
                    Dim 提出月 As Date = New Date
                    Dim nendo As Date
                    If IsDBNull(READER("tb1_TUKI")) = False Then 提出月 = READER("tb1_TUKI")
                    nendo = READER("tb1_NENDO")
                    Dim データー部 As String
                    Dim datex As String
                    Dim num As Integer
                    Dim 社保 As String
                    '
                    社保 = "777"
                    ' Records continue from wherever DNBOSK32, or any earlier call, left DCNT.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    '
                    buf = ""
                    データー部 = ""
                    '
                    'データ区分（２バイト）
                    datex = GetWareki(CStr(READER("tb1_NENDO"))).Substring(5, 2)
                    データー部 += datex

                    '保険者番号
                    データー部 += "0000"

                    ' No amounts are read from the row. Everything after the header is the
                    ' constant zero blocks below, 195 characters in all.
                    num = Integer.Parse(READER("tb1_TCD"))
                    データー部 += num.ToString("00").ToString

                    データー部 += "777"

                    データー部 += "B "

                    データー部 += "33"

                    データー部 += "2"

                    'レコード作成年月日（6 バイト）
                    データー部 += DateTime.Today.ToString("yyMMdd").ToString


                    データー部 += "0000"

                    データー部 += "0"

                    データー部 += "             "

                    データー部 += "             "

                    データー部 += "        "

                    データー部 += "0000000000000" '０９　保険者の特定健康診査等事業の事務費拠出金
                    データー部 += "0000000000000" '１０　保険者の特定保健指導の事務費拠出金　（　法定補助・　調整　）
                    データー部 += "0000000000000" '１３　理 学 療 法 士     （　　　）
                    データー部 += "0000000000000" '１４　その他の療法士     （　　　）
                    データー部 += "0000000000000" '１５　看 護 師             （　　　）
                    データー部 += "0000000000000" '１６　准看護師             （　　　）
                    データー部 += "0000000000000" '１７　保  健  師             （　　　）
                    データー部 += "0000000000000" '１８　医  療  事  務          （　　　）
                    データー部 += "0000000000000" '１９　歯  科  衛  生          （　　　）
                    データー部 += "0000000000000" '２０　歯科 衛  生          （　　　）
                    データー部 += "0000000000000" '２１　栄  養  士   　　　（　　　）
                    データー部 += "0000000000000" '２２　栄養 指導員  　　　（　　　）
                    データー部 += "0000000000000" '２３　が ん 検 診          （　　　）
                    データー部 += "0000000000000" '２６　歯科口腔保健の推進にかかる費用（２８の額に係るもの）
                    データー部 += "0000000000000" '２７　直 営 診 療 所

                    '定性情報
                    If 提出月 = #12:00:00 AM# Then
                        ' Uses the same year choice as DNBOSK32: TUKI's year when present,
                        ' otherwise NENDO's year.
                        keys1(DCNT) = nendo.ToString("yyyy")
                    Else
                        keys1(DCNT) = 提出月.ToString("yyyy")
                    End If
                    keys2(DCNT) = "124"
                    keys3(DCNT) = Integer.Parse(READER("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(社保).ToString("000").ToString

                    ' The record-type key "33" must match the "33" written into the header above.
                    keys5(DCNT) = "33"

                    '
                    ary(DCNT) = データー部
                End While
            End If
        Catch ex As Exception
            ' Wraps failures with the "DNBOSK33" prefix. Records already appended in this call
            ' remain.
            Throw New Exception("DNBOSK33 " & ex.Message, ex)
        Finally
            If READER IsNot Nothing Then READER.Dispose()
        End Try
        DNBOSK33 = True
    End Function
    ''' <summary>
    ''' Same query and filter as DNBOSK33, but appends type-34 records: the 61-character header with
    ''' type "34", then fifteen zero-filled 13-character fields.
    ''' </summary>
    Public Function DNBOSK34(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim READER As OdbcDataReader = Nothing
        Dim Sqlst As String = ""
        Dim buf As String = ""
        '
        Sqlst = "select "
        Sqlst += " tb1.NENDO as tb1_NENDO"
        Sqlst += ",tb1.TCD as tb1_TCD"
        Sqlst += ",tb1.TUKI As tb1_TUKI"
        Sqlst += " from NENB県 as tb1 "
        '
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            Sqlst += " where " & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" & "   and   tb1.TCD=" & Long.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
        Else
            Sqlst += " where " & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" & "   and   tb1.TCD=" & Long.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "   and   tb1.HCD=" & Long.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 "
        End If
        '
        DNBOSK34 = False
        Try
            READER = db.ExecuteSql2(Sqlst, -1)
            If READER.HasRows = True Then
                '
                While READER.Read()
                    Dim 提出月 As Date = New Date
                    Dim nendo As Date
                    If IsDBNull(READER("tb1_TUKI")) = False Then 提出月 = READER("tb1_TUKI")
                    nendo = READER("tb1_NENDO")
                    Dim データー部 As String
                    Dim datex As String
                    Dim num As Integer
                    Dim 社保 As String
                    '
                    社保 = "777"
                    ' Continues the numbering shared with DNBOSK32 and DNBOSK33, so calling all
                    ' three in order leaves the type 32, 33 and 34 records in consecutive blocks.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    '
                    buf = ""
                    データー部 = ""
                    '
                    'データ区分（２バイト）
                    datex = GetWareki(CStr(READER("tb1_NENDO"))).Substring(5, 2)
                    データー部 += datex

                    '保険者番号
                    データー部 += "0000"

                    ' The prefecture code is read twice, here for the body and again for keys3,
                    ' and both use the same "00" format.
                    num = Integer.Parse(READER("tb1_TCD"))
                    データー部 += num.ToString("00").ToString

                    データー部 += "777"

                    データー部 += "B "

                    データー部 += "34"

                    データー部 += "2"

                    'レコード作成年月日（6 バイト）
                    データー部 += DateTime.Today.ToString("yyMMdd").ToString


                    データー部 += "0000"

                    データー部 += "0"

                    データー部 += "             "

                    データー部 += "             "

                    データー部 += "        "

                    データー部 += "0000000000000" '２８ （直接身体接触を伴うもの）
                    データー部 += "0000000000000" '２９　と畜・へい獣処理（　　　）
                    データー部 += "0000000000000" '３０　合計　(２(　　　)－(２９の額に係るもの))
                    データー部 += "0000000000000" '３１　機能訓練　　　　　（　　　）
                    データー部 += "0000000000000" '３２　理学療法　　　　　（　　　）
                    データー部 += "0000000000000" '３３　作業療法　　　　　（　　　）
                    データー部 += "0000000000000" '３４　言語聴覚訓練　　　（　　　）
                    データー部 += "0000000000000" '３５　音楽療法　　　　　（　　　）
                    データー部 += "0000000000000" '３６　理 容 ・ 美 容      （　　　）
                    データー部 += "0000000000000" '３７　の　系　の　　  　   （　　　）
                    データー部 += "0000000000000" '３８　補　　  　　　       （　　　）
                    データー部 += "0000000000000" '３９　装　　　          （　　　）
                    データー部 += "0000000000000" '４０  浴槽の水の取替え等（　　　）
                    データー部 += "0000000000000" '４１　審　　　　　　     （　　　）
                    データー部 += "0000000000000" '４２　診 　　  　　      （　　　）

                    '定性情報
                    If 提出月 = #12:00:00 AM# Then
                        keys1(DCNT) = nendo.ToString("yyyy")
                    Else
                        keys1(DCNT) = 提出月.ToString("yyyy")
                    End If
                    keys2(DCNT) = "124"
                    keys3(DCNT) = Integer.Parse(READER("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(社保).ToString("000").ToString

                    ' The record-type key "34" must match the "34" written into the header above.
                    keys5(DCNT) = "34"

                    '
                    ary(DCNT) = データー部
                End While
            End If
        Catch ex As Exception
            ' Wraps failures with the "DNBOSK34" prefix.
            Throw New Exception("DNBOSK34 " & ex.Message, ex)
        Finally
            If READER IsNot Nothing Then READER.Dispose()
        End Try
        ' Reached only when the query and every row completed. A run that matched no rows also
        ' ends here and returns True.
        DNBOSK34 = True
    End Function
End Class
End Namespace
