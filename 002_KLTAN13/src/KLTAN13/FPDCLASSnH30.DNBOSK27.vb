' Builds fixed-width text records for form 27 from the NENB県 table, for a range of fiscal years in
' one prefecture and optionally one insurer. The method assembles a SELECT string, runs it through
' db.ExecuteSql2, and turns each returned row into one line. Each line is a fixed header followed
' by fifteen signed 13-character amounts. The line goes into ary, and key values go into keys1 to
' keys5 at the same DCNT index. DCNT and these arrays are not declared here, so rows are appended
' to whatever they already hold. Any failure is rethrown with the method name as a prefix.
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports System.Math

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' NEN様式第２７号（その２）  旧様式第３２号（その２）　2021.02.22
    ''' </summary>
    ''' <param name="g開始年度"> 開始年度</param>
    ''' <param name="g終了年度"> 終了年度</param>
    ''' <param name="gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ">都道府県番号</param>
    ''' <returns>レコード取得の可否(True/False)</returns>
    Public Function DNBOSK27(ByVal g開始年度 As String,
                           ByVal g終了年度 As String,
                           ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                           ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean


        ' reader stays Nothing until ExecuteSql2 returns, and the Finally block checks for that
        ' before disposing.
        Dim reader As OdbcDataReader = Nothing
        Dim SqlString As String = ""
        Dim wstr27 As String = ""


        ' Every column gets a tb1_ alias, and the loop reads values only through these alias
        ' names, so renaming an alias here means changing the matching reader.Item lookup below.
        SqlString = "select "

        SqlString = SqlString & " tb1.NENDO as tb1_NENDO"
        SqlString = SqlString & ",tb1.TCD as tb1_TCD"
        'Z20B391:被保険者数
        SqlString = SqlString & ",tb1.N0B391 as tb1_N0B391"
        'Z20B392:被扶養者数
        SqlString = SqlString & ",tb1.N0B392 as tb1_N0B392"
        'Z20B393:前期高齢者数
        SqlString = SqlString & ",tb1.N0B393 as tb1_N0B393"
        'Z20B394:老人数
        SqlString = SqlString & ",tb1.N0B394 as tb1_N0B394"
        'Z20B395:療養の給付
        SqlString = SqlString & ",tb1.N0B395 as tb1_N0B395"
        'Z20B396:入院時食事療養、生活療養(再掲)
        SqlString = SqlString & ",tb1.N0B396 as tb1_N0B396"
        'Z20B397:訪問看護療養
        SqlString = SqlString & ",tb1.N0B397 as tb1_N0B397"
        'Z20B398:療養費
        SqlString = SqlString & ",tb1.N0B398 as tb1_N0B398"
        'Z20B399:海外療養費
        SqlString = SqlString & ",tb1.N0B399 as tb1_N0B399"
        'Z20B400:移送費
        SqlString = SqlString & ",tb1.N0B400 as tb1_N0B400"
        'Z20B401:高額療養費
        SqlString = SqlString & ",tb1.N0B401 as tb1_N0B401"
        'Z20B402:高額介護合算療養費
        SqlString = SqlString & ",tb1.N0B402 as tb1_N0B402"
        'Z20B403:現金給付療養計
        SqlString = SqlString & ",tb1.N0B403 as tb1_N0B403"
        'Z20B404:療養給付費負担金
        SqlString = SqlString & ",tb1.N0B404 as tb1_N0B404"
        'Z20B405:療養給付費負担県調整額
        SqlString = SqlString & ",tb1.N0B405 as tb1_N0B405"
        ' TUKI may be NULL; when it is present, its year replaces NENDO's year in keys1.
        SqlString = SqlString & ",tb1.TUKI As tb1_TUKI"

        SqlString = SqlString & " from NENB県 as tb1 "

        '2022.04.04 報告マスタ作成区分を追加
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' An empty insurer number selects all insurers of the prefecture. Single quotes in the
            ' year bounds are doubled so they stay inside the string literal, and BETWEEN includes
            ' both bounds. A row passes only when 保険者マスタ has a row with the same HCD and TCD and
            ' the 報告マスタ subquery yields 1. A missing 報告マスタ row yields NULL, which is not equal to
            ' 1, so that row is excluded.
            SqlString = SqlString & " where " _
               & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
               & "  and " _
               & "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() _
               & " and " _
               & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)" _
               & "  and " _
               & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
               & " and   HCD=tb1.HCD)=1"
        Else
            ' Same filter plus an insurer match. Val reads the leading number of each code, so
            ' "012" becomes 12 and text with no leading digits becomes 0.
            SqlString = SqlString & " where " _
               & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
               & "  and " _
               & "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() & " " _
               & "  and " _
               & "  tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() _
               & " and " _
               & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
               & " and " _
               & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
               & " and   HCD=tb1.HCD)=1 "

        End If

        ' The Catch block rethrows, so callers only ever get True through findata or an exception.
        DNBOSK27 = False

        Try
            reader = db.ExecuteSql2(SqlString, -1)
            ' With no rows, DCNT and the arrays stay unchanged, yet the function still returns
            ' True.
            If reader.HasRows = True Then
                Do While reader.Read() = True
                    Dim sk1 As Date = Date.MinValue
                    Dim nendo1 As Date
                    ' Date.MinValue marks a NULL TUKI. nendo1 converts NENDO to a Date implicitly,
                    ' so a NULL or non-date NENDO throws and aborts the whole call.
                    If IsDBNull(reader("tb1_TUKI")) = False Then sk1 = reader("tb1_TUKI")
                    nendo1 = reader("tb1_NENDO")
                    Dim htasi As String = "777"

                    ' DCNT is raised before the ReDim, so the new row lives at index DCNT in every
                    ' array. With DCNT at 0 before the call, the first row lands at index 1.
                    DCNT = DCNT + 1  '件数

                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' Reset for each row so that no text carries over from the previous record.
                    wstr27 = ""
                    '1-5
                    '(1)交付年度(H15、H16・・・・H21、H22・・・)
                    wstr27 = wstr27 & GetWareki(CType(reader.Item("tb1_NENDO"), String)).Substring(5, 2)
                    '(2)ク分(0000)
                    wstr27 = wstr27 & "0000"
                    '(3)都道府県(01,02・・・)+保険者(001,002,003・・・999)
                    'Z20B390団体コード
                    wstr27 = wstr27 & Integer.Parse(CType(reader.Item("tb1_TCD"), String)).ToString("00").ToString
                    ' The same constant that htasi holds for keys4, so the record and its key
                    ' carry the same insurer part.
                    wstr27 = wstr27 & "777"
                    '(4)帳票分類コード
                    wstr27 = wstr27 & "B "
                    '(5)様式番号
                    wstr27 = wstr27 & "27"

                    'Z20B391:被保険者数  「端数あり」
                    wstr27 = wstr27 & "2"
                    '(6)作成年月日
                    wstr27 = wstr27 & Date.Today.ToString("yyMMdd").ToString
                    '(7)集計最終月数
                    wstr27 = wstr27 & "0000"
                    '(8)抽出方法区分
                    wstr27 = wstr27 & "0"
                    wstr27 = wstr27 & "             "
                    wstr27 = wstr27 & "             "
                    'Z20B391:被保険者数
                    wstr27 = wstr27 & "        "

                    'Z20B391:被保険者数  DB数
                    wstr27 = wstr27 & IIf(reader.Item("tb1_N0B391") >= 0,
                                         "0" & Math.Abs(Decimal.Parse(CType(reader.Item("tb1_N0B391"), String))).ToString("000000000000"),
                                         "-" & Math.Abs(Decimal.Parse(CType(reader.Item("tb1_N0B391"), String))).ToString("000000000000"))
                    'Z20B392:被扶養者数　DB数
                    wstr27 = wstr27 & IIf(reader.Item("tb1_N0B392") >= 0,
                                         "0" & Math.Abs(Decimal.Parse(CType(reader.Item("tb1_N0B392"), String))).ToString("000000000000"),
                                         "-" & Math.Abs(Decimal.Parse(CType(reader.Item("tb1_N0B392"), String))).ToString("000000000000"))
                    'Z20B393:前期高齢者数　DB数
                    wstr27 = wstr27 & IIf(reader.Item("tb1_N0B393") >= 0,
                                         "0" & Math.Abs(Decimal.Parse(CType(reader.Item("tb1_N0B393"), String))).ToString("000000000000"),
                                         "-" & Math.Abs(Decimal.Parse(CType(reader.Item("tb1_N0B393"), String))).ToString("000000000000"))
                    'Z20B394:老人数　DB数
                    wstr27 = wstr27 & IIf(reader.Item("tb1_N0B394") >= 0,
                                         "0" & Math.Abs(Decimal.Parse(CType(reader.Item("tb1_N0B394"), String))).ToString("000000000000"),
                                         "-" & Math.Abs(Decimal.Parse(CType(reader.Item("tb1_N0B394"), String))).ToString("000000000000"))

                    'Z20B395:療養の給付　DB数
                    wstr27 = wstr27 & IIf(reader.Item("tb1_N0B395") >= 0,
                                         "0" & Math.Abs(Decimal.Parse(CType(reader.Item("tb1_N0B395"), String))).ToString("000000000000"),
                                         "-" & Math.Abs(Decimal.Parse(CType(reader.Item("tb1_N0B395"), String))).ToString("000000000000"))
                    'Z20B396:入院時食事療養、生活療養(再掲)　DB数
                    wstr27 = wstr27 & IIf(reader.Item("tb1_N0B396") >= 0,
                                         "0" & Math.Abs(Decimal.Parse(CType(reader.Item("tb1_N0B396"), String))).ToString("000000000000"),
                                         "-" & Math.Abs(Decimal.Parse(CType(reader.Item("tb1_N0B396"), String))).ToString("000000000000"))
                    'Z20B397:訪問看護療養　DB数
                    wstr27 = wstr27 & IIf(reader.Item("tb1_N0B397") >= 0,
                                         "0" & Math.Abs(Decimal.Parse(CType(reader.Item("tb1_N0B397"), String))).ToString("000000000000"),
                                         "-" & Math.Abs(Decimal.Parse(CType(reader.Item("tb1_N0B397"), String))).ToString("000000000000"))
                    'Z20B398:療養費　DB数
                    wstr27 = wstr27 & IIf(reader.Item("tb1_N0B398") >= 0,
                                         "0" & Math.Abs(Decimal.Parse(CType(reader.Item("tb1_N0B398"), String))).ToString("000000000000"),
                                         "-" & Math.Abs(Decimal.Parse(CType(reader.Item("tb1_N0B398"), String))).ToString("000000000000"))
                    'Z20B399:海外療養費　DB数
                    wstr27 = wstr27 & IIf(reader.Item("tb1_N0B399") >= 0,
                                         "0" & Math.Abs(Decimal.Parse(CType(reader.Item("tb1_N0B399"), String))).ToString("000000000000"),
                                         "-" & Math.Abs(Decimal.Parse(CType(reader.Item("tb1_N0B399"), String))).ToString("000000000000"))
                    'Z20B400:移送費　DB数
                    wstr27 = wstr27 & IIf(reader.Item("tb1_N0B400") >= 0,
                                         "0" & Math.Abs(Decimal.Parse(CType(reader.Item("tb1_N0B400"), String))).ToString("000000000000"),
                                         "-" & Math.Abs(Decimal.Parse(CType(reader.Item("tb1_N0B400"), String))).ToString("000000000000"))
                    'Z20B401:高額療養費　DB数
                    wstr27 = wstr27 & IIf(reader.Item("tb1_N0B401") >= 0,
                                         "0" & Math.Abs(Decimal.Parse(CType(reader.Item("tb1_N0B401"), String))).ToString("000000000000"),
                                         "-" & Math.Abs(Decimal.Parse(CType(reader.Item("tb1_N0B401"), String))).ToString("000000000000"))
                    'Z20B402:高額介護合算療養費　DB数
                    wstr27 = wstr27 & IIf(reader.Item("tb1_N0B402") >= 0,
                                         "0" & Math.Abs(Decimal.Parse(CType(reader.Item("tb1_N0B402"), String))).ToString("000000000000"),
                                         "-" & Math.Abs(Decimal.Parse(CType(reader.Item("tb1_N0B402"), String))).ToString("000000000000"))
                    'Z20B403:現金給付療養計　DB数
                    wstr27 = wstr27 & IIf(reader.Item("tb1_N0B403") >= 0,
                                         "0" & Math.Abs(Decimal.Parse(CType(reader.Item("tb1_N0B403"), String))).ToString("000000000000"),
                                         "-" & Math.Abs(Decimal.Parse(CType(reader.Item("tb1_N0B403"), String))).ToString("000000000000"))
                    'Z20B404:療養給付費負担金　DB数
                    wstr27 = wstr27 & IIf(reader.Item("tb1_N0B404") >= 0,
                                         "0" & Math.Abs(Decimal.Parse(CType(reader.Item("tb1_N0B404"), String))).ToString("000000000000"),
                                         "-" & Math.Abs(Decimal.Parse(CType(reader.Item("tb1_N0B404"), String))).ToString("000000000000"))
                    'Z20B405:療養給付費負担県調整額　DB数
                    wstr27 = wstr27 & IIf(reader.Item("tb1_N0B405") >= 0,
                                         "0" & Math.Abs(Decimal.Parse(CType(reader.Item("tb1_N0B405"), String))).ToString("000000000000"),
                                         "-" & Math.Abs(Decimal.Parse(CType(reader.Item("tb1_N0B405"), String))).ToString("000000000000"))

                    'keys([3年度][4大項目][4事業][5団体][6市町]  '(0:ｸﾗｽ料)
                    If sk1 = Date.MinValue Then
                        ' When TUKI is NULL, the key year comes from NENDO; otherwise it comes
                        ' from TUKI, even when the two years differ.
                        keys1(DCNT) = nendo1.ToString("yyyy")　'年度     (1:回)
                    Else
                        keys1(DCNT) = sk1.ToString("yyyy")  '年度     (1:回)
                    End If
                    ' keys2 ("124") and keys5 ("27") are the same for every row this method adds.
                    ' Only keys1 and keys3 vary from row to row.
                    keys2(DCNT) = "124"　'種類     (2:種)
                    ' Same two-digit prefecture text that the record itself carries; TCD 1 gives
                    ' "01".
                    keys3(DCNT) = Integer.Parse(CType(reader.Item("tb1_TCD"), String)).ToString("00").ToString　'都道府県 (3:都)
                    ' Parsing "777" and formatting with "000" gives "777" again, matching the
                    ' insurer part written into the record.
                    keys4(DCNT) = Integer.Parse(htasi).ToString("000").ToString　'保険者   (4:保)
                    keys5(DCNT) = "27"

                    ' The finished line is stored at the same index as its keys, which is what
                    ' ties each record to its keys1 to keys5 entries.
                    ary(DCNT) = wstr27

                Loop
            End If
            ' Leaving the Try block runs Finally, which disposes the reader, before control
            ' reaches findata.
            GoTo findata

        Catch ex As Exception
            ' The original exception is kept as InnerException, and Finally still disposes the
            ' reader before the new exception leaves.
            Throw New Exception("DNBOSK27 " & ex.Message, ex)
        Finally
            ' reader is still Nothing when ExecuteSql2 itself threw, so there is nothing to
            ' dispose in that case.
            If reader IsNot Nothing Then reader.Dispose()
        End Try
findata:
        ' Reached on every path that does not throw, including the case where no rows were
        ' returned.
        DNBOSK27 = True
        Exit Function
    End Function

End Class
End Namespace
