' Builds one fixed-width text record for each GETUB02 row that falls in a TUKI range for one TCD,
' and for one HCD when one is given. The SQL text is built from the parameters and run through
' db.ExecuteSql2. For each row, Refer pulls extra values from 保険者マスタ, and GetWareki and
' GetWarekiYM format the dates. Each record goes into the class-level array ary, with sort keys in
' keys1–keys5, all at index DCNT. These arrays and DCNT are shared class state that grows with
' every row, so output from successive calls accumulates.
Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Returns True once every row has been appended; any failure inside the Try is rethrown rather
    ''' than returned as False.
    ''' </summary>
    Public Function DGBOS16(g開始年月 As String, g終了年月 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim dr As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim bname As String = ""
        strSQL = "select " _
        & " tb1.NENDO as tb1_NENDO" _
        & ",tb1.TUKI as tb1_TUKI" _
        & ",tb1.TCD as tb1_TCD" _
        & ",tb1.HCD as tb1_HCD" _
        & ",tb1.G0B226 as tb1_G0B226" _
        & ",tb1.G0B228 as tb1_G0B228" _
        & ",tb1.G0B229 as tb1_G0B229" _
        & ",tb1.G0B231 as tb1_G0B231" _
        & ",tb1.G0B232 as tb1_G0B232" _
        & ",tb1.G0B233 as tb1_G0B233" _
        & ",tb1.G0B234 as tb1_G0B234" _
        & ",tb1.G0B235 as tb1_G0B235" _
        & ",tb1.G0B236 as tb1_G0B236" _
        & ",tb1.G0B237 as tb1_G0B237" _
        & ",tb1.G0B238 as tb1_G0B238" _
        & ",tb1.G0B239 as tb1_G0B239" _
        & ",tb1.G0B240 as tb1_G0B240" _
        & " from GETUB02 as tb1 "
        ' An empty HCD argument selects every qualifying HCD for the TCD. Single quotes in the
        ' range bounds are doubled. The TCD is parsed with Integer.Parse outside the Try, so a
        ' non-numeric TCD throws before any query runs.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSQL = strSQL _
            & " where " _
            & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" _
            & "   and   tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() & "" _
            & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)" _
            & "  and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD" _
            & "   and   HCD=tb1.HCD)=1" _
            & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')" _
        & "   and tb1.NENDO >= '2008/01/01'"
        Else
            ' Same filter plus a fixed HCD, passed through Integer.Parse so leading zeros are
            ' dropped, e.g. "007" becomes 7 in the SQL.
            strSQL = strSQL _
            & " where " _
            & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" _
            & "   and   tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() & "" _
            & "   and   tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() & "" _
            & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)" _
            & "  and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD" _
            & "   and   HCD=tb1.HCD)=1" _
            & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')" _
        & "   and tb1.NENDO >= '2008/01/01'"
        End If

        DGBOS16 = False
        Try

            ' The reader stays open for the whole loop and is disposed in Finally.
            dr = db.ExecuteSql2(strSQL)

            ' With no matching rows, nothing is appended and DCNT is left unchanged.
            If dr.HasRows() Then
                Do While dr.Read()
                    '編集
                    Dim intTUKI As Date = dr("tb1_TUKI")
                    ' Both columns are assigned straight to Date, so a DBNull in either would fail
                    ' the conversion.
                    Dim intNEN As Date = dr("tb1_NENDO")

                    ' An OLDHCD of "0" is treated the same as no old code.
                    Dim vkey1 As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    If vkey1 = "0" Then
                        vkey1 = ""
                    End If
                    ' The old HCD takes precedence over the current one in the record and in
                    ' keys4. For example, OLDHCD "0" with HCD 12 gives vkey2 12, written later as
                    ' "012".
                    Dim vkey2 As String = IIf(vkey1 <> "", vkey1, dr("tb1_HCD"))
                    ' DCNT is incremented before resizing, so a new row always lands at the new
                    ' last index, one past the previous call's last row. ReDim Preserve grows each
                    ' array by one element per row and keeps earlier entries.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    'ここまでは一緒(全レコード数分繰り返し実行されるもの)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    bname = ""
                    ' Takes the two characters at offset 5 of GetWareki's result, then four at
                    ' offset 5 of GetWarekiYM's result.
                    bname = bname & GetWareki(dr("tb1_NENDO")).Substring(5, 2)

                    bname = bname & GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4)
                    bname = bname & Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    ' Integer.Parse throws if vkey2 is not numeric, and that would abort the whole
                    ' call.
                    bname = bname & Integer.Parse(vkey2).ToString("000").ToString
                    bname = bname & "B "
                    bname = bname & "16"  '表番号
                    bname = bname & "1" '様式番号
                    bname = bname & DateTime.Today.ToString("yyMMdd").ToString
                    bname = bname & GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4)


                    '個別医療機関コードセットする
                    bname = bname & IIf(dr("tb1_HCD") >= "001" And dr("tb1_HCD") <= "887",
                             Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " and " _
                             & "HCD" & "=" & dr("tb1_HCD")), " ")
                    ' These fixed runs of 13, 13 and 8 spaces keep the following amount fields at
                    ' fixed offsets.
                    bname = bname & "             "
                    bname = bname & "             "
                    bname = bname & "        "


                    '入院(レセ件数,点数,食事件数,食事金額,食事患者負担額,食事公費負担額,食事医療費給付額)
                    bname = bname & IIf(dr("tb1_G0B226") + 0 >= 0,
                     Math.Abs(Decimal.Parse(dr("tb1_G0B226") + 0)).ToString("0000000000000").ToString,
                     "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B226") + 0)).ToString("000000000000").ToString)
                    ' A zero-filled 13-character field keeps the column width without reading any
                    ' data.
                    bname = bname & "0000000000000"
                    ' A non-negative value is written as "0" plus 12 digits and a negative one as
                    ' "-" plus 12 digits, so each field is 13 characters. For example, 45 becomes
                    ' 0000000000045 and -45 becomes -000000000045. Because IIf evaluates both
                    ' branches, Decimal.Parse runs twice for every value.
                    bname = bname & IIf(dr("tb1_G0B228") + 0 >= 0,
                    "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B228") + 0)).ToString("000000000000").ToString,
                    "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B228") + 0)).ToString("000000000000").ToString)

                    ' Same signed 13-character layout as the previous field.
                    bname = bname & IIf(dr("tb1_G0B229") + 0 >= 0,
                     "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B229") + 0)).ToString("000000000000").ToString,
                     "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B229") + 0)).ToString("000000000000").ToString)
                    ' Another zero-filled 13-character field.
                    bname = bname + "0000000000000"


                    ' Each remaining amount column follows the same signed 13-character layout, in
                    ' column order.
                    bname = bname & IIf(dr("tb1_G0B231") + 0 >= 0,
                     "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B231") + 0)).ToString("000000000000").ToString,
                     "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B231") + 0)).ToString("000000000000").ToString)
                    bname = bname & IIf(dr("tb1_G0B232") + 0 >= 0,
                     "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B232") + 0)).ToString("000000000000").ToString,
                     "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B232") + 0)).ToString("000000000000").ToString)
                    bname = bname & IIf(dr("tb1_G0B233") + 0 >= 0,
                     "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B233") + 0)).ToString("000000000000").ToString,
                     "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B233") + 0)).ToString("000000000000").ToString)
                    bname = bname & IIf(dr("tb1_G0B234") + 0 >= 0,
                     "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B234") + 0)).ToString("000000000000").ToString,
                     "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B234") + 0)).ToString("000000000000").ToString)
                    bname = bname & IIf(dr("tb1_G0B235") + 0 >= 0,
                     "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B235") + 0)).ToString("000000000000").ToString,
                     "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B235") + 0)).ToString("000000000000").ToString)
                    bname = bname & IIf(dr("tb1_G0B236") + 0 >= 0,
                     "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B236") + 0)).ToString("000000000000").ToString,
                     "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B236") + 0)).ToString("000000000000").ToString)
                    bname = bname & IIf(dr("tb1_G0B237") + 0 >= 0,
                     "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B237") + 0)).ToString("000000000000").ToString,
                     "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B237") + 0)).ToString("000000000000").ToString)
                    bname = bname & IIf(dr("tb1_G0B238") + 0 >= 0,
                     "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B238") + 0)).ToString("000000000000").ToString,
                     "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B238") + 0)).ToString("000000000000").ToString)
                    bname = bname & IIf(dr("tb1_G0B239") + 0 >= 0,
                     "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B239") + 0)).ToString("000000000000").ToString,
                     "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B239") + 0)).ToString("000000000000").ToString)
                    ' This is the last amount field; the record ends here.
                    bname = bname & IIf(dr("tb1_G0B240") + 0 >= 0,
                     "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B240") + 0)).ToString("000000000000").ToString,
                     "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B240") + 0)).ToString("000000000000").ToString)

                    ' keys1 holds the four-digit year, taken from TUKI.
                    If IsDBNull(intTUKI) Then
                        keys1(DCNT) = intNEN.ToString("yyyy")
                    Else
                        keys1(DCNT) = intTUKI.ToString("yyyy")
                    End If
                    ' The prefix is "1B" when TUKI's month is 04 or 05 and its year differs from
                    ' NENDO's year; otherwise it is "2B". The digit is 1 for HCD 0, 2 for 999, 3
                    ' for 888 and 4 for anything else. For example, a May TUKI in a later year
                    ' than NENDO with HCD 12 gives "1B4".
                    keys2(DCNT) = IIf((intTUKI.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or _
                    intTUKI.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And
                    intNEN.ToString("yyyyMMdd").ToString.Substring(0, 4) <> intTUKI.ToString("yyyyMMdd").ToString.Substring(0, 4),
                    IIf(dr("tb1_HCD") = 0, "1B1", IIf(dr("tb1_HCD") = 999, "1B2", IIf(dr("tb1_HCD") = 888, "1B3", "1B4"))),
                    IIf(dr("tb1_HCD") = 0, "2B1", IIf(dr("tb1_HCD") = 999, "2B2", IIf(dr("tb1_HCD") = 888, "2B3", "2B4"))))
                    ' keys3 and keys4 reuse the same zero-padded TCD and HCD that went into bname,
                    ' so the sort keys match the record.
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(vkey2).ToString("000").ToString
                    ' keys5 is fixed at "16", the same table number written into the record.
                    keys5(DCNT) = "16"
                    ' Only keys1–keys5 and ary are filled here; keys0 is resized but left unset.
                    ary(DCNT) = bname  '出力ファイル書き込み用変数へセット


                Loop
            End If


        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner exception.
            Throw New Exception("DGBOS16 " & ex.Message, ex)

        Finally

            ' dr is still Nothing if ExecuteSql2 itself threw.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If

        End Try

        ' This line is reached only when no exception escaped the Try.
        DGBOS16 = True
    End Function

End Class
End Namespace
