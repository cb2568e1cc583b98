' Builds one fixed-width text record per NENB2 row for a year range and prefecture, optionally
' narrowed to one insurer, and appends it to the class's shared arrays. The query picks the rows.
' Each row read is then enriched through Refer lookups on 保険者マスタ and turned into a record string
' plus five key parts. Records and keys share the counter DCNT, which rises by one per row. The
' arrays are grown with ReDim Preserve, so repeated calls add to earlier results rather than
' replacing them.
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.IO.Path
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    '============================

    Public Function DNB2OS03(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim reader As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim strWhere As String = ""

        ' Every column is aliased with a tb1_ prefix, and the loop reads the columns by exactly
        ' these alias names.
        strSQL = "select "
        strSQL &= " tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.N0P031 as tb1_N0P031"
        strSQL &= ",tb1.N0P032 as tb1_N0P032"
        strSQL &= ",tb1.N0P033 as tb1_N0P033"
        strSQL &= ",tb1.N0P034 as tb1_N0P034"
        strSQL &= ",tb1.N0P035 as tb1_N0P035"
        strSQL &= ",tb1.N0P036 as tb1_N0P036"
        strSQL &= ",tb1.N0P037 as tb1_N0P037"
        strSQL &= ",tb1.N0P038 as tb1_N0P038"
        strSQL &= ",tb1.N0P039 as tb1_N0P039"
        strSQL &= ",tb1.N0P040 as tb1_N0P040"
        strSQL &= ",tb1.N0P041 as tb1_N0P041"
        strSQL &= ",tb1.N0P042 as tb1_N0P042"
        strSQL &= ",tb1.N0P043 as tb1_N0P043"
        strSQL &= ",tb1.N0P044 as tb1_N0P044"
        strSQL &= ",tb1.N0P045 as tb1_N0P045"
        strSQL &= ",tb1.TUKI As tb1_TUKI"
        strSQL &= " from NENB2 as tb1 "
        ' An empty insurer number selects all insurers of the prefecture; otherwise only that HCD.
        ' Years are quoted with single quotes doubled. Prefecture and insurer pass through Val, so
        ' non-numeric text becomes 0. Both branches keep only insurers present in 保険者マスタ whose
        ' 報告マスタ N_FPD is 1, and they drop HCD 901 to 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSQL &= " where " & _
                " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " & _
                "  and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & _
                " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and " & _
                " " & _
                "  (select N_FPD from 報告マスタ where TCD=tb1.TCD " & _
                "  and   HCD=tb1.HCD)=1" & _
                " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            strSQL &= " where " & _
                " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " & _
                "  and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & _
                "   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & _
                " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and " & _
                " " & _
                "  (select N_FPD from 報告マスタ where TCD=tb1.TCD " & _
                "  and   HCD=tb1.HCD)=1" & _
                " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' The only other assignment is True at the end; any failure leaves the method through the
        ' rethrown exception instead.
        DNB2OS03 = False

        Try

            reader = db.ExecuteSql2(strSQL, -1)


            ' With no rows nothing is appended, DCNT is unchanged, and the method still returns
            ' True.
            If reader.HasRows = True Then
                Do While reader.Read()

                    '月
                    Dim myGetsuDt As DateTime = New DateTime(0)
                    ' A null TUKI leaves myGetsuDt at DateTime(0), which equals DateTime.MinValue,
                    ' so keys1 later falls back to the NENDO year.
                    If Not IsDBNull(reader.Item("tb1_TUKI")) Then
                        myGetsuDt = reader.Item("tb1_TUKI")
                    End If

                    ' NENDO must convert to Date here; a null or non-date value raises and aborts
                    ' the whole call.
                    Dim nendo As Date = reader.Item("tb1_NENDO")

                    ' A stored former insurer code of "0" is treated the same as having none.
                    Dim OLDHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & reader.Item("tb1_TCD") & " and " & "HCD=" & reader.Item("tb1_HCD"))
                    If OLDHCD = "0" Then OLDHCD = ""

                    ' When a former code exists it replaces HCD in both the record and keys4; for
                    ' example, OLDHCD "0" becomes "", so HCD is used.
                    Dim myHokenshaBangou As String = IIf(OLDHCD <> "", OLDHCD, reader.Item("tb1_HCD"))
                    '件数カウンタを１加算
                    Me.DCNT += 1

                    'レコード番号、項目毎intArray及び値毎intArrayのdimを１加算
                    ReDim Preserve ary(DCNT)
                    ' Each array grows to hold index DCNT, and Preserve keeps the entries from
                    ' earlier rows and calls. keys0 is resized here but not filled by this method.
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' Despite its name, strWhere holds the record text. Its fields are: two
                    ' characters taken from position 5 of GetWareki's result, then "0000", the
                    ' prefecture padded to 2 digits (1 gives "01"), and the insurer padded to 3
                    ' digits (5 gives "005"). These are followed by the constants B2, 03 and 2,
                    ' today's date as yyMMdd, "0000", and one division digit. That digit is "0"
                    ' for HCD 0, 888 or 999, and otherwise comes from the DIV column formatted
                    ' with no decimals. Three blank filler fields of 13, 13 and 8 spaces come
                    ' next.
                    strWhere = ""
                    '内訳書年度

                    strWhere &= GetWareki(reader.Item("tb1_NENDO")).Substring(5, 2)
                    'マスタ管理番号
                    strWhere &= "0000"

                    '都道府県番号
                    strWhere &= Integer.Parse(reader.Item("tb1_TCD")).ToString("00").ToString
                    '保険者番号
                    strWhere &= Integer.Parse(myHokenshaBangou).ToString("000").ToString
                    'Ｂ２
                    strWhere &= "B2"
                    '03
                    strWhere &= "03"
                    '電子証明書発行番号
                    strWhere &= "2"
                    'マスタ情報作成日付
                    strWhere &= Date.Today.ToString("yyMMdd").ToString
                    '調整コード
                    strWhere &= "0000"
                    ' パターン01/03
                    strWhere &= IIf(reader.Item("tb1_HCD") = 0 Or reader.Item("tb1_HCD") = 888 Or reader.Item("tb1_HCD") = 999, "0", (CDbl(Refer("保険者マスタ", "DIV", "TCD=" & reader.Item("tb1_TCD") & " And " & "HCD" & "=" & reader.Item("tb1_HCD"))) + 0).ToString("0").ToString)

                    '予備４
                    strWhere &= "             "
                    '標準報酬月額引上額
                    strWhere &= "             "
                    '標準報酬月額引下額
                    strWhere &= "        "
                    'P31
                    strWhere &= IIf(reader.Item("tb1_N0P031") >= 0, "0" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0P031"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0P031"))).ToString("000000000000"))
                    ' P31 through P45 each become 13 characters: a sign character ("0" when the
                    ' value is zero or above, "-" when negative) followed by the absolute value
                    ' padded to 12 digits. For example, 567 gives "0000000000567" and -1234 gives
                    ' "-000000001234". Together they add 195 characters, and a value over 12
                    ' digits widens its field.
                    strWhere &= IIf(reader.Item("tb1_N0P032") >= 0, "0" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0P032"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0P032"))).ToString("000000000000"))
                    strWhere &= IIf(reader.Item("tb1_N0P033") >= 0, "0" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0P033"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0P033"))).ToString("000000000000"))
                    strWhere &= IIf(reader.Item("tb1_N0P034") >= 0, "0" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0P034"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0P034"))).ToString("000000000000"))
                    strWhere &= IIf(reader.Item("tb1_N0P035") >= 0, "0" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0P035"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0P035"))).ToString("000000000000"))
                    strWhere &= IIf(reader.Item("tb1_N0P036") >= 0, "0" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0P036"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0P036"))).ToString("000000000000"))
                    strWhere &= IIf(reader.Item("tb1_N0P037") >= 0, "0" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0P037"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0P037"))).ToString("000000000000"))
                    strWhere &= IIf(reader.Item("tb1_N0P038") >= 0, "0" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0P038"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0P038"))).ToString("000000000000"))
                    strWhere &= IIf(reader.Item("tb1_N0P039") >= 0, "0" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0P039"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0P039"))).ToString("000000000000"))
                    strWhere &= IIf(reader.Item("tb1_N0P040") >= 0, "0" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0P040"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0P040"))).ToString("000000000000"))
                    strWhere &= IIf(reader.Item("tb1_N0P041") >= 0, "0" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0P041"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0P041"))).ToString("000000000000"))
                    strWhere &= IIf(reader.Item("tb1_N0P042") >= 0, "0" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0P042"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0P042"))).ToString("000000000000"))
                    strWhere &= IIf(reader.Item("tb1_N0P043") >= 0, "0" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0P043"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0P043"))).ToString("000000000000"))
                    strWhere &= IIf(reader.Item("tb1_N0P044") >= 0, "0" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0P044"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0P044"))).ToString("000000000000"))
                    strWhere &= IIf(reader.Item("tb1_N0P045") >= 0, "0" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0P045"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0P045"))).ToString("000000000000"))

                    'キーリスト作成

                    If myGetsuDt = DateTime.MinValue Then
                        ' The key year comes from TUKI when present, else from NENDO. For example,
                        ' a TUKI of 2021-03-01 gives "2021".
                        keys1(DCNT) = nendo.ToString("yyyy")
                    Else
                        keys1(DCNT) = myGetsuDt.ToString("yyyy")
                    End If
                    ' keys2 and keys5 are the same constants for every record this method
                    ' produces.
                    keys2(DCNT) = "222"
                    ' Uses the same 2-digit prefecture text as the record body, so keys and record
                    ' agree.
                    keys3(DCNT) = Integer.Parse(reader.Item("tb1_TCD")).ToString("00").ToString '都道府県コード
                    ' Uses the possibly replaced insurer code, matching the 3-digit field in the
                    ' record.
                    keys4(DCNT) = Integer.Parse(myHokenshaBangou).ToString("000").ToString '保険者番号
                    keys5(DCNT) = "03"

                    '本体データ作成
                    ary(DCNT) = strWhere

                Loop

            End If
        Catch ex As Exception

            ' Prefixes the method name and keeps the original exception as the inner exception;
            ' Finally still disposes the reader.
            Throw New Exception("DNB2OS03 " & ex.Message, ex)

        Finally

            'readerを閉じる
            If reader IsNot Nothing Then reader.Dispose()

        End Try

        ' Reached only after every row has been appended.
        DNB2OS03 = True

    End Function

End Class
End Namespace
