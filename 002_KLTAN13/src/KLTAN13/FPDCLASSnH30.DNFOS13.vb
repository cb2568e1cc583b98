' Reads yearly rows from NENF0 for one prefecture code, and optionally one insurer code, and turns
' each row into a fixed-width text record. Each record goes into the shared array ary, and its
' sort keys go into keys1 to keys5. All these arrays use the same index, the class counter DCNT,
' so rows from other routines on the same class keep accumulating in order. The SQL is built from
' the arguments before the Try, so a non-numeric prefecture or insurer code fails in CLng and is
' not wrapped. Errors raised while reading are rethrown with a "DNFOS13" prefix.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' デ－タ取り込－返還金過誤調整分－、FPD67－交換情報（7）－、
    ''' </summary>
    Function DNFOS13(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim strSql As String = ""
        ' Reset at the start of each row and then filled field by field, so each record's layout
        ' depends only on the order of the appends below.
        Dim DENBUF As String = ""

        '報告書人員
        strSql = "select "
        ' Every column gets a "tb1_" alias, and the reader lookups below use these aliases, so a
        ' renamed alias must change in both places.
        strSql += " tb1.NENDO as tb1_NENDO"
        strSql += ",tb1.TCD as tb1_TCD"
        strSql += ",tb1.HCD as tb1_HCD"
        strSql += ",tb1.N0F181 as tb1_N0F181"
        strSql += ",tb1.N0F182 as tb1_N0F182"
        strSql += ",tb1.N0F183 as tb1_N0F183"
        strSql += ",tb1.N0F184 as tb1_N0F184"
        strSql += ",tb1.N0F185 as tb1_N0F185"
        strSql += ",tb1.N0F186 as tb1_N0F186"
        strSql += ",tb1.N0F187 as tb1_N0F187"
        strSql += ",tb1.N0F188 as tb1_N0F188"
        strSql += ",tb1.N0F189 as tb1_N0F189"
        strSql += ",tb1.N0F190 as tb1_N0F190"
        strSql += ",tb1.N0F191 as tb1_N0F191"
        strSql += ",tb1.N0F192 as tb1_N0F192"
        strSql += ",tb1.N0F193 as tb1_N0F193"
        strSql += ",tb1.N0F194 as tb1_N0F194"
        strSql += ",tb1.N0F195 as tb1_N0F195"
        ' TUKI may be NULL. The loop handles that case when it picks the year used for keys1.
        strSql += ",tb1.TUKI As tb1_TUKI"

        ' Each branch below adds the same filter, and the second one also pins HCD: the insurer
        ' must exist in 保険者マスタ, its N_FPD flag in 報告マスタ must be 1, and codes '901' to '914' are
        ' excluded.
        strSql += " from NENF0 as tb1 "
        ' An empty insurer code selects every insurer in the prefecture. A non-empty one is
        ' converted with CLng, so a value like "012" is compared as 12.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' The year bounds are quoted with any single quotes doubled, so a range such as '2000'
            ' to '2002' is an inclusive BETWEEN on NENDO.
            strSql += " where " & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " & "  and " & "  tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" & " and " & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " & " tb1.HCD and TCD=tb1.TCD) " & " and " & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD " & "  and   HCD=tb1.HCD)=1" &
                          " and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            strSql += " where " & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " & "  and " & "  tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" & "   and " & "  tb1.HCD=" & CLng(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & "" & " and " & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " & " tb1.HCD and TCD=tb1.TCD) " & " and " & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD " & "  and   HCD=tb1.HCD)=1" &
                          " and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' Still False while the query runs. Any failure is rethrown instead of returned.
        DNFOS13 = False

        Try

            dr = db.ExecuteSql2(strSql, -1)

            ' When there are no rows, nothing is appended and DCNT stays unchanged, but the
            ' function still returns True.
            If dr.HasRows = True Then

                Do Until dr.Read() = False

                    ' MinValue marks a NULL TUKI so that the key step can fall back to NENDO.
                    Dim tTuki As DateTime = DateTime.MinValue
                    If IsDBNull(dr("tb1_TUKI")) <> True Then
                        tTuki = CDate(dr("tb1_TUKI"))
                    End If

                    ' This date drives the cutoff for several amounts. Columns 183–188, 191 and
                    ' 194 are output only when the yyyyMMdd string is at or before "20010101". For
                    ' example, a NENDO of 2000-04-01 gives "20000401", which passes. Otherwise
                    ' each of those columns is written as thirteen zeros.
                    Dim tNendo As DateTime = CDate(dr("tb1_NENDO"))

                    ' Gets the insurer's OLDHCD from 保険者マスタ. A result of "0" is treated as no
                    ' replacement code.
                    Dim KouseiHcd As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    If KouseiHcd = "0" Then KouseiHcd = ""

                    Dim cHCD_F As String
                    ' If there is a replacement code, it takes the place of HCD in both the record
                    ' and keys4. An HCD of 5 with no replacement is later formatted as "005".
                    cHCD_F = IIf(KouseiHcd <> "", KouseiHcd, dr("tb1_HCD"))

                    ' DCNT is incremented first, and every array is then resized to that upper
                    ' bound. This keeps the new slot in ary and in each key array at the same
                    ' index.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    ' Amounts are written as a sign character plus twelve digits of their absolute
                    ' value. For example, -1234 becomes "-000000001234" and 500 becomes
                    ' "0000000000500". The accounting-month field is "0" for HCD 0, 888 or 999,
                    ' and otherwise the insurer's DIV value formatted with no decimals.
                    DENBUF = ""

                    ''交換情報（７）
                    DENBUF += GetWareki(dr("tb1_NENDO")).Substring(5, 2)


                    ''金融機関支店コード
                    DENBUF += "0000"

                    ''市町村＋費用区分（注３）
                    DENBUF += Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    ' Integer.Parse fails on a non-numeric replacement code. That failure is
                    ' caught and rethrown with the DNFOS13 prefix.
                    DENBUF += Integer.Parse(cHCD_F).ToString("000").ToString

                    ''識別フラグ８項目
                    DENBUF += "F "

                    ''コード
                    DENBUF += "13"

                    ''区分
                    DENBUF += "2"

                    ''作表年月日
                    DENBUF += Today.ToString("yyMMdd").ToString

                    ''項目コード
                    DENBUF += "0000"

                    ''計上月
                    DENBUF += IIf(dr("tb1_HCD") = 0 Or dr("tb1_HCD") = 888 Or dr("tb1_HCD") = 999,
                               "0", (CDbl(Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD"))) + 0).ToString("0").ToString)

                    ''都道府県一連番号
                    DENBUF += "             "

                    ''保険者（市町村）一連番号
                    DENBUF += "             "

                    ''予備
                    DENBUF += "        "

                    ''０Ｆ１８１
                    DENBUF += IIf(dr("tb1_N0F181") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F181"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F181"))).ToString("000000000000"))

                    ''０Ｆ１８２
                    DENBUF += IIf(dr("tb1_N0F182") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F182"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F182"))).ToString("000000000000"))

                    ''０Ｆ１８３
                    DENBUF += If(tNendo.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_N0F183") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F183"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F183"))).ToString("000000000000")), "0000000000000")

                    ''０Ｆ１８４
                    DENBUF += If(tNendo.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_N0F184") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F184"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F184"))).ToString("000000000000")), "0000000000000")

                    ''０Ｆ１８５
                    DENBUF += If(tNendo.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_N0F185") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F185"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F185"))).ToString("000000000000")), "0000000000000")

                    ''０Ｆ１８６
                    DENBUF += If(tNendo.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_N0F186") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F186"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F186"))).ToString("000000000000")), "0000000000000")

                    ''０Ｆ１８７
                    DENBUF += If(tNendo.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_N0F187") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F187"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F187"))).ToString("000000000000")), "0000000000000")

                    ''０Ｆ１８８
                    DENBUF += If(tNendo.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_N0F188") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F188"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F188"))).ToString("000000000000")), "0000000000000")

                    ''０Ｆ１８９
                    DENBUF += IIf(dr("tb1_N0F189") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F189"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F189"))).ToString("000000000000"))

                    ''０Ｆ１９０
                    DENBUF += IIf(dr("tb1_N0F190") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F190"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F190"))).ToString("000000000000"))

                    ''０Ｆ１９１
                    DENBUF += If(tNendo.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_N0F191") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F191"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F191"))).ToString("000000000000")), "0000000000000")

                    ''０Ｆ１９２
                    DENBUF += IIf(dr("tb1_N0F192") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F192"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F192"))).ToString("000000000000"))

                    ''０Ｆ１９３
                    DENBUF += IIf(dr("tb1_N0F193") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F193"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F193"))).ToString("000000000000"))

                    ''０Ｆ１９４
                    DENBUF += If(tNendo.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_N0F194") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F194"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F194"))).ToString("000000000000")), "0000000000000")

                    ''０Ｆ１９５
                    DENBUF += IIf(dr("tb1_N0F195") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F195"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F195"))).ToString("000000000000"))

                    ' The key year comes from TUKI when it is present and from NENDO otherwise.
                    ' For example, a NULL TUKI with a NENDO in 2000 gives "2000".
                    If tTuki = DateTime.MinValue Then
                        keys1(DCNT) = tNendo.ToString("yyyy")
                    Else
                        keys1(DCNT) = tTuki.ToString("yyyy")
                    End If


                    ''キー項目（年月日）
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "161", IIf(dr("tb1_HCD") = 999, "162", IIf(dr("tb1_HCD") = 888, "163", "261")))
                    ''キー項目（コード）
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    ' The keys2 value just above maps HCD 0, 999 and 888 to "161", "162" and
                    ' "163", and every other insurer to "261". keys3 and keys4 repeat the
                    ' two-digit prefecture code and the three-digit insurer code used in the
                    ' record.
                    keys4(DCNT) = Integer.Parse(cHCD_F).ToString("000").ToString
                    ' Every record from this routine carries "13" here, the same code written into
                    ' the record body.
                    keys5(DCNT) = "13"
                    ''デ－タセット
                    ary(DCNT) = DENBUF
                Loop

            End If

        Catch ex As Exception
            ' The original exception is kept as InnerException, and its message is prefixed so the
            ' failing routine can be identified.
            Throw New Exception("DNFOS13 " & ex.Message, ex)
        Finally
            ' The reader is released on success and on failure alike.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        ' Reached only after every row has been appended.
        DNFOS13 = True

    End Function


End Class
End Namespace
