' Builds fixed-width report records from NENA0 rows and appends them, with their keys, to arrays
' held by the class. DNAOS13 and DNAOS14 follow the same path: build a filtered query, read each
' row, resolve the insurer code through 保険者マスタ (using OLDHCD when set), raise DCNT, grow ary and
' keys0–keys5 together, then write the record to ary(DCNT) and its keys to the same index. They
' differ only in the type code ("13" or "14") and in DNAOS13 filling the first three amount fields
' from N0A181–N0A183. Each call appends, so running both over one range gives two records per row,
' told apart by keys5.
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Returns True once every matching row is appended; any failure inside the Try is rethrown
    ''' with the method name as a prefix, so False is never returned.
    ''' </summary>
    Public Function DNAOS13(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim rs As Odbc.OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim w As String = ""

        sql = "select "
        sql += " tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.N0A181 as tb1_N0A181"
        sql += ",tb1.N0A182 as tb1_N0A182"
        sql += ",tb1.N0A183 as tb1_N0A183"
        sql += ",tb1.TUKI As tb1_TUKI"
        sql += " from NENA0 as tb1 "
        ' An empty insurer number selects every insurer in the prefecture; otherwise only that
        ' one. Rows must exist in 保険者マスタ, have N_FPD = 1 in 報告マスタ, and have an HCD outside
        ' 901–914. This string is built outside the Try, so a non-numeric prefecture or insurer
        ' code throws a plain FormatException with no method-name prefix.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql += " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" _
                & "   and   tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" _
                & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                & " and   HCD=tb1.HCD)=1" _
                & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            sql += " where " _
               & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" _
               & "   and   tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" _
               & "   and   tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
               & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
               & " and   HCD=tb1.HCD)=1" _
               & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        DNAOS13 = False
        Try
            rs = db.ExecuteSql2(sql, -1)
            If rs.HasRows Then
                While rs.Read
                    ' TUKI may be null; Date.MinValue stands for "no month" and is tested again
                    ' when keys1 is set.
                    Dim jDT_TUKI As Date = Date.MinValue : If Not IsDBNull(rs("tb1_TUKI")) Then jDT_TUKI = rs("tb1_TUKI")
                    Dim jNNDO As Date = rs("tb1_NENDO")
                    ' When OLDHCD is set and is not "0", it replaces the row's HCD in the header
                    ' and in keys4. For example, OLDHCD "205" puts 205 in the record, while OLDHCD
                    ' "0" keeps tb1.HCD.
                    Dim hHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & rs("tb1_TCD") & " and " & "HCD=" & rs("tb1_HCD"))
                    If hHCD = "0" Then hHCD = "" '国.県本庁含む=本市分分
                    Dim iHCD As String = IIf(hHCD <> "", hHCD, rs("tb1_HCD"))

                    ' ary and keys0–keys5 grow in step so one index holds one record and its keys.
                    ' keys0 is resized here but not set.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    w = ""
                    ' The record starts with the two characters at index 5 of the GetWareki
                    ' result. A shorter result throws here and is rewrapped.
                    w += GetWareki(rs("tb1_NENDO")).Substring(5, 2)
                    w += "0000"
                    ' Codes are zero-padded to fixed width: TCD 1 gives "01" and HCD 5 gives
                    ' "005".
                    w += Integer.Parse(rs("tb1_TCD")).ToString("00").ToString
                    w += Integer.Parse(iHCD).ToString("000").ToString
                    w += "A "
                    w += "13"
                    w += "2"
                    ' The record carries today's date, so the same rows give different text on
                    ' different days.
                    w += Date.Today.ToString("yyMMdd").ToString
                    w += "0000"
                    ' HCD 0, 888 and 999 get DIV "0"; others take DIV from 保険者マスタ, made numeric by
                    ' "+ 0". IIf evaluates both branches, so Refer is called even for 0, 888 and
                    ' 999.
                    w &= IIf(rs("tb1_HCD") = 0 Or rs("tb1_HCD") = 888 Or rs("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & rs("tb1_TCD") & " And " & "HCD" & "=" & rs("tb1_HCD")) + 0).ToString("0").ToString)
                    ' Three blank fields (13, 13 and 8 spaces) follow. With a one-digit DIV, the
                    ' 26-character header, DIV, the 34 blanks and fifteen 13-character amount
                    ' fields make a 256-character record.
                    w += "             " 'レセプトメモリー
                    w += "             " 'レセプトハードディスク
                    w += "        " '予備

                    ' The amount is parsed only for rows from 2018, where a null value throws;
                    ' earlier rows write zeros. Each field is a sign then
                    ' 12 digits: -45 gives "-000000000045", 1234 gives "0000000001234".
                    w &= If(jNNDO.ToString("yyyyMMdd") >= "20180101", IIf(rs("tb1_N0A181") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0A181"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0A181"))).ToString("000000000000")), "0000000000000") '被保険者数
                    ' The year test compares "yyyyMMdd" strings, which sorts the same as the
                    ' dates: "20171231" is less than "20180101" and writes zeros.
                    w &= If(jNNDO.ToString("yyyyMMdd") >= "20180101", IIf(rs("tb1_N0A182") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0A182"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0A182"))).ToString("000000000000")), "0000000000000") '扶養者数
                    w &= If(jNNDO.ToString("yyyyMMdd") >= "20180101", IIf(rs("tb1_N0A183") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0A183"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0A183"))).ToString("000000000000")), "0000000000000") '被保険者数
                    ' Twelve zero fields follow, giving fifteen amount fields in all, the same
                    ' count that DNAOS14 writes.
                    w += "0000000000000"      '改組前・新設以外
                    w += "0000000000000"      '新設分
                    w += "0000000000000"
                    w += "0000000000000"
                    w += "0000000000000"
                    w += "0000000000000"
                    w += "0000000000000"
                    w += "0000000000000"
                    w += "0000000000000"
                    w += "0000000000000"
                    w += "0000000000000"
                    w += "0000000000000"
                    ' keys1 takes the year from TUKI when it is present and falls back to NENDO.
                    If jDT_TUKI = Date.MinValue Then
                        keys1(DCNT) = jNNDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = jDT_TUKI.ToString("yyyy")
                    End If
                    ' Insurer class key: HCD 0 gives "111", 999 gives "112", 888 gives "113", and
                    ' any other gives "211". It is based on tb1.HCD, not the OLDHCD replacement.
                    keys2(DCNT) = IIf(rs("tb1_HCD") = 0, "111", IIf(rs("tb1_HCD") = 999, "112", IIf(rs("tb1_HCD") = 888, "113", "211")))
                    keys3(DCNT) = Integer.Parse(rs("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(iHCD).ToString("000").ToString
                    keys5(DCNT) = "13"
                    ary(DCNT) = w
                End While
            End If

        Catch ex As Exception
            ' The original exception is kept as InnerException; only the message gains the method
            ' name.
            Throw New Exception("DNAOS13 " & ex.Message, ex)
        Finally
            ' The reader is released whether the loop ends normally or throws.
            If rs IsNot Nothing Then rs.Dispose()
        End Try
        DNAOS13 = True
    End Function
    ''' <summary>
    ''' Same query filters, key rules and header as DNAOS13, but it selects no amount columns and
    ''' writes record type "14".
    ''' </summary>
    Public Function DNAOS14(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim rs As Odbc.OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim w As String = ""

        sql = "select "
        sql += " tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.TUKI As tb1_TUKI"
        sql += " from NENA0 as tb1 "
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql += " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" _
                & "   and   tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" _
                & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                & " and   HCD=tb1.HCD)=1" _
                & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            sql += " where " _
               & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" _
               & "   and   tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" _
               & "   and   tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
               & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
               & " and   HCD=tb1.HCD)=1" _
               & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        DNAOS14 = False
        Try
            ' Rows are handled exactly as in DNAOS13 up to the amount fields: TUKI null check,
            ' OLDHCD replacement and growth of the shared arrays.
            rs = db.ExecuteSql2(sql, -1)
            If rs.HasRows Then
                While rs.Read
                    Dim jDT_TUKI As Date = Date.MinValue : If Not IsDBNull(rs("tb1_TUKI")) Then jDT_TUKI = rs("tb1_TUKI")
                    Dim jNNDO As Date = rs("tb1_NENDO")
                    Dim hHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & rs("tb1_TCD") & " and " & "HCD=" & rs("tb1_HCD"))
                    If hHCD = "0" Then hHCD = "" '国.県本庁含む=本市分分
                    Dim iHCD As String = IIf(hHCD <> "", hHCD, rs("tb1_HCD"))

                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    w = ""
                    ' The header layout matches DNAOS13 field for field except the type code, so
                    ' both record types can be read with one layout.
                    w += GetWareki(rs("tb1_NENDO")).Substring(5, 2)
                    w += "0000"
                    w += Integer.Parse(rs("tb1_TCD")).ToString("00").ToString
                    w += Integer.Parse(iHCD).ToString("000").ToString
                    w += "A "
                    w += "14"
                    w += "2"
                    w += Date.Today.ToString("yyMMdd").ToString
                    w += "0000"
                    ' As in DNAOS13, IIf calls Refer for DIV even when HCD is 0, 888 or 999, and
                    ' then discards the result.
                    w &= IIf(rs("tb1_HCD") = 0 Or rs("tb1_HCD") = 888 Or rs("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & rs("tb1_TCD") & " And " & "HCD" & "=" & rs("tb1_HCD")) + 0).ToString("0").ToString)
                    w += "             " 'レセプトメモリー
                    w += "             " 'レセプトハードディスク
                    w += "        " '予備
                    ' All fifteen amount fields are zero, keeping the record the same length as a
                    ' DNAOS13 record.
                    w += "0000000000000"
                    w += "0000000000000"
                    w += "0000000000000"
                    w += "0000000000000"
                    w += "0000000000000"
                    w += "0000000000000"
                    w += "0000000000000"
                    w += "0000000000000"
                    w += "0000000000000"
                    w += "0000000000000"
                    w += "0000000000000"
                    w += "0000000000000"
                    w += "0000000000000"
                    w += "0000000000000"
                    w += "0000000000000"

                    ' keys1 uses the same TUKI-or-NENDO year rule as DNAOS13.
                    If jDT_TUKI = Date.MinValue Then
                        keys1(DCNT) = jNNDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = jDT_TUKI.ToString("yyyy")
                    End If
                    keys2(DCNT) = IIf(rs("tb1_HCD") = 0, "111", IIf(rs("tb1_HCD") = 999, "112", IIf(rs("tb1_HCD") = 888, "113", "211")))
                    keys3(DCNT) = Integer.Parse(rs("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(iHCD).ToString("000").ToString
                    ' "14" in keys5 separates these entries from DNAOS13's "13" entries when both
                    ' methods fill the same arrays.
                    keys5(DCNT) = "14"
                    ary(DCNT) = w
                End While
            End If

        Catch ex As Exception
            ' The method name is prefixed the same way as in DNAOS13, so the caller can tell which
            ' record type failed.
            Throw New Exception("DNAOS14 " & ex.Message, ex)
        Finally
            If rs IsNot Nothing Then rs.Dispose()
        End Try
        ' Reached only when the Try finishes; a row that fails mid-loop leaves the entries
        ' appended before it in the shared arrays.
        DNAOS14 = True
    End Function

End Class
End Namespace
