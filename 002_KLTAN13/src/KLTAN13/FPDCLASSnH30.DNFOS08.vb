' Reads rows from NENF0 for a range of fiscal years and one prefecture code, optionally narrowed
' to one insurer code. Rows are kept only when the insurer exists in 保険者マスタ, has N_FPD = 1 in
' 報告マスタ, and has an HCD outside 901–914. Each row becomes one fixed-width text record with header
' fields and twelve signed counts. The record and its sort keys are appended to the shared arrays
' ary and keys0–keys5 at index DCNT, which is incremented once per row.
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' The year bounds are compared as quoted strings with apostrophes doubled. The prefecture and
    ''' insurer codes go through Val, so text that is not numeric becomes 0, e.g. "13" gives TCD=13.
    ''' </summary>
    Public Function DNFOS08(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim rd As Odbc.OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim ln As String = ""
        Dim intValue As Integer

        sql = "select "
        sql += " tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"

        sql += ",tb1.N0F109 as tb1_N0F109"
        sql += ",tb1.N0F110 as tb1_N0F110"
        sql += ",tb1.N0F111 as tb1_N0F111"
        sql += ",tb1.N0F112 as tb1_N0F112"
        sql += ",tb1.N0F113 as tb1_N0F113"
        sql += ",tb1.N0F114 as tb1_N0F114"
        sql += ",tb1.N0F115 as tb1_N0F115"
        sql += ",tb1.N0F116 as tb1_N0F116"
        sql += ",tb1.N0F117 as tb1_N0F117"
        sql += ",tb1.N0F118 as tb1_N0F118"
        sql += ",tb1.N0F119 as tb1_N0F119"
        sql += ",tb1.N0F120 as tb1_N0F120"
        sql += ",tb1.TUKI As tb1_TUKI"
        sql += " from NENF0 as tb1 "

        ' An empty insurer code selects every insurer of the prefecture. Otherwise an extra HCD
        ' condition is added, and all other filters stay the same in both branches.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql += " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
                  "  and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString &
                  " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                  " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                  " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' " &
                  "and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            sql += " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
               "  and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "  " &
               " and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString &
                  " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
               " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                  " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' " &
               "and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' The result becomes True only after every row is processed. Any failure is rethrown below
        ' rather than returned as False.
        DNFOS08 = False

        Try
            rd = db.ExecuteSql2(sql, -1)

            If rd.HasRows = True Then

                Do While rd.Read()


                    Dim tuki As Date = New Date
                    ' A null TUKI leaves tuki at the default Date (0001/01/01), which the key step
                    ' later tests for.
                    If IsDBNull(rd("tb1_TUKI")) = False Then tuki = rd("tb1_TUKI")
                    Dim nendo As New Date
                    nendo = rd("tb1_NENDO")

                    ' An OLDHCD of "0" is treated as absent, so hcdxxx holds the old code when one
                    ' exists and the current HCD otherwise.
                    Dim shcd As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & rd("tb1_TCD") & " and " & "HCD=" & rd("tb1_HCD"))
                    If shcd = "0" Then
                        shcd = ""
                    End If
                    Dim hcdxxx As String = IIf(shcd <> "", shcd, rd("tb1_HCD"))

                    ' DCNT is incremented before the arrays are resized, so the new record and its
                    ' keys share index DCNT and all seven arrays stay the same length. keys0 is
                    ' resized here but never assigned.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)


                    ln = ""

                    ' Takes the two characters starting at index 5 of the GetWareki text for the
                    ' year. That text must be at least 7 characters long, or Substring throws.
                    ln += GetWareki(rd("tb1_NENDO")).Substring(5, 2) '年度
                    ln += "0000"
                    intValue = Integer.Parse(rd("tb1_TCD"))
                    ' Zero-pads to two digits, e.g. 5 gives "05". A non-numeric TCD or hcdxxx
                    ' makes Integer.Parse throw, and the Catch rethrows it.
                    ln += intValue.ToString("00").ToString   '都道府県
                    intValue = Integer.Parse(hcdxxx)
                    ln += intValue.ToString("000").ToString  '保険者番号
                    ln += "F "                               'ファイル識別記号
                    ln += "08"                               '項目群コード
                    ln += "2"                                'サブファイル識別記号
                    ' The creation date is the run date, not a database value, so rerunning on
                    ' another day changes the record.
                    ln += Date.Today.ToString("yyMMdd").ToString     'データ作成年月
                    ln += "0000"                                        '0000
                    ' HCD 0, 888 and 999 write "0". Other codes write DIV from 保険者マスタ, where
                    ' adding 0 forces a number before formatting. IIf evaluates both arguments, so
                    ' the DIV lookup runs for every row.
                    ln += (IIf(rd("tb1_HCD") = 0 Or rd("tb1_HCD") = 888 Or rd("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & rd("tb1_TCD") & " And " & "HCD" & "=" & rd("tb1_HCD")) + 0).ToString("0").ToString))

                    '　↑　分類番号の設定のところで参照で使用するマスタを摘要に合わせて記入する

                    ln += "             "
                    ln += "             "
                    ln += "        "                        '日付非該当
                    ' These three 13-zero fields come before the twelve counts N0F109–N0F120. Each
                    ' count is a sign character ('0' if not negative, '-' if negative) followed by
                    ' the absolute value padded to 12 digits, e.g. -45 gives "-000000000045" and 7
                    ' gives "0000000000007".
                    ln += "0000000000000"
                    ln += "0000000000000"
                    ln += "0000000000000"

                    '件数　1
                    ln += IIf(rd("tb1_N0F109") >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_N0F109"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd("tb1_N0F109"))).ToString("000000000000"))
                    '件数　2
                    ln += IIf(rd("tb1_N0F110") >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_N0F110"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd("tb1_N0F110"))).ToString("000000000000"))
                    '件数　3
                    ln += IIf(rd("tb1_N0F111") >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_N0F111"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd("tb1_N0F111"))).ToString("000000000000"))
                    '件数　4
                    ln += IIf(rd("tb1_N0F112") >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_N0F112"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd("tb1_N0F112"))).ToString("000000000000"))
                    '件数　5
                    ln += IIf(rd("tb1_N0F113") >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_N0F113"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd("tb1_N0F113"))).ToString("000000000000"))
                    '件数　6
                    ln += IIf(rd("tb1_N0F114") >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_N0F114"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd("tb1_N0F114"))).ToString("000000000000"))
                    '件数　7
                    ln += IIf(rd("tb1_N0F115") >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_N0F115"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd("tb1_N0F115"))).ToString("000000000000"))
                    '件数　8
                    ln += IIf(rd("tb1_N0F116") >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_N0F116"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd("tb1_N0F116"))).ToString("000000000000"))
                    '件数　9
                    ln += IIf(rd("tb1_N0F117") >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_N0F117"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd("tb1_N0F117"))).ToString("000000000000"))
                    '件数　10
                    ln += IIf(rd("tb1_N0F118") >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_N0F118"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd("tb1_N0F118"))).ToString("000000000000"))
                    '件数　11
                    ln += IIf(rd("tb1_N0F119") >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_N0F119"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd("tb1_N0F119"))).ToString("000000000000"))
                    '件数　12
                    ln += IIf(rd("tb1_N0F120") >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_N0F120"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd("tb1_N0F120"))).ToString("000000000000"))

                    '作成年月をキーにする
                    If tuki = #0001/01/01# Then
                        ' With a null TUKI the year comes from NENDO instead, e.g. NENDO
                        ' 2019-04-01 gives "2019".
                        keys1(DCNT) = nendo.ToString("yyyy")
                    Else
                        keys1(DCNT) = tuki.ToString("yyyy")
                    End If
                    ' HCD 0 maps to "161", 999 to "162", 888 to "163", and any other insurer to
                    ' "261".
                    keys2(DCNT) = IIf(rd("tb1_HCD") = 0, "161", IIf(rd("tb1_HCD") = 999, "162", IIf(rd("tb1_HCD") = 888, "163", "261")))

                    '県
                    intValue = Integer.Parse(rd("tb1_TCD"))
                    ' Uses the same two-digit format as the prefecture field in the record, so the
                    ' key and the record agree.
                    keys3(DCNT) = intValue.ToString("00").ToString
                    '保険者コード
                    intValue = Integer.Parse(hcdxxx)
                    ' Uses the same three-digit old-or-current code as the record, e.g. 7 gives
                    ' "007".
                    keys4(DCNT) = intValue.ToString("000").ToString

                    ' The fixed group code matches the "08" written into the record.
                    keys5(DCNT) = "08"
                    ' The record is stored at the same index as its keys, which keeps ary aligned
                    ' with keys1–keys5.
                    ary(DCNT) = ln

                Loop

            End If

        Catch ex As System.Exception
            ' Prefixes the method name and keeps the original exception as the inner exception.
            Throw New Exception("DNFOS08 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure.
            If rd IsNot Nothing Then rd.Dispose()
        End Try

        ' Also reached when the query returns no rows, in which case DCNT and the arrays are
        ' unchanged.
        DNFOS08 = True

    End Function
End Class
End Namespace
