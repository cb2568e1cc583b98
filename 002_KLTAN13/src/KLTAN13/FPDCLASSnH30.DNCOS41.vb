Namespace KLTAN13
Partial Public Class FPDCLASSnH30
    ''' <summary>
    ''' Builds one fixed-width record-41 text line for each NENC05 row that matches the given
    ''' fiscal-year range, prefecture and optional insurer, and stores it in the shared ary array.
    ''' Its sort keys go into keys1 to keys5 at the same index. The index comes from the shared
    ''' counter DCNT, which is only incremented here, never reset, so each call appends after rows
    ''' stored by earlier calls. Every amount column becomes a 13-character signed field. The method
    ''' returns True whenever no exception occurs, and any failure inside the Try is rethrown with
    ''' "DNCOS41 " in front, so the caller never receives False.
    ''' </summary>
    Public Function DNCOS41(ByVal g開始年度 As String, ByVal g終了年度 As String,
                            ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim dr As System.Data.Odbc.OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim rec As String = ""
        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.N0C601 as tb1_N0C601"
        sql &= ",tb1.N0C602 as tb1_N0C602"
        sql &= ",tb1.N0C603 as tb1_N0C603"
        sql &= ",tb1.N0C604 as tb1_N0C604"
        sql &= ",tb1.N0C605 as tb1_N0C605"
        sql &= ",tb1.N0C606 as tb1_N0C606"
        sql &= ",tb1.N0C607 as tb1_N0C607"
        sql &= ",tb1.N0C608 as tb1_N0C608"
        sql &= ",tb1.N0C609 as tb1_N0C609"
        sql &= ",tb1.N0C610 as tb1_N0C610"
        sql &= ",tb1.N0C611 as tb1_N0C611"
        sql &= ",tb1.N0C612 as tb1_N0C612"
        sql &= ",tb1.N0C613 as tb1_N0C613"
        sql &= ",tb1.N0C614 as tb1_N0C614"
        sql &= ",tb1.N0C615 as tb1_N0C615"
        sql &= ",tb1.TUKI As tb1_TUKI"
        sql &= " from NENC05 as tb1 "
        ' The year bounds go inside single-quoted SQL literals, so any quote in the input is
        ' doubled to keep it inside the literal.
        Dim s開始年度 As String = g開始年度.Replace("'", "''")
        Dim s終了年度 As String = g終了年度.Replace("'", "''")
        ' Long.Parse runs before the Try, so empty or non-numeric prefecture text throws without
        ' the "DNCOS41" prefix. Leading zeros drop, so "013" becomes 13.
        Dim sﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String = Long.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString()
        ' An empty insurer number selects every insurer in the prefecture. Both branches keep only
        ' insurers present in 保険者マスタ whose 報告マスタ N_FPD is 1, and they drop HCD 901 to 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql &= " where " &
                " tb1.NENDO between '" & s開始年度 & "' and '" & s終了年度 & "'  " &
                " and " &
                " tb1.TCD=" & sﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and " &
                "  EXISTS(SELECT HCD" &
                              " FROM 保険者マスタ" &
                              " WHERE HCD =  tb1.HCD and TCD=tb1.TCD" &
                              ")  and " &
                " (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " &
                " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and " &
                "tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and " &
                "tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' The insurer number is also parsed outside the Try, so a non-numeric value throws
            ' without the method prefix.
            sql &= " where " &
                " tb1.NENDO between '" & s開始年度 & "' and '" & s終了年度 & "'  " &
                " and " &
                " tb1.TCD=" & sﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & "  " &
                " and " &
                " tb1.HCD=" & Long.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() & " and " &
                "  EXISTS(SELECT HCD" &
                        " FROM 保険者マスタ" &
                        " WHERE HCD =  tb1.HCD and TCD=tb1.TCD" &
                        ")  and " &
                " (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " &
                " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and " &
                "tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and " &
                "tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If


        DNCOS41 = False
        Try
            dr = db.ExecuteSql2(sql, -1)
            If dr.HasRows = True Then
                ' The loop runs while Read returns True and stops at the first False.
                Do Until dr.Read() <> True
                    ' New Date(0) is 0001-01-01 at midnight. It is declared inside the loop, so a
                    ' null TUKI never keeps the month from the previous row.
                    Dim m年度 As Date = New Date(0)
                    If IsDBNull(dr.Item("tb1_TUKI")) = False Then
                        m年度 = dr.Item("tb1_TUKI")
                    End If

                    Dim z年度 As Date = dr.Item("tb1_NENDO")
                    Dim hcd As String = ""
                    Dim w和暦 As String
                    ' An OLDHCD of "0" counts as none. When one is set, w和暦 uses it instead of
                    ' tb1_HCD in the record text and keys4, while the DIV lookup and keys2 still
                    ' use the current HCD.
                    hcd = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr.Item("tb1_TCD") & " and " & "HCD=" & dr.Item("tb1_HCD"))
                    If hcd = "0" Then
                        hcd = ""
                    End If
                    w和暦 = IIf(hcd <> "", hcd, dr.Item("tb1_HCD"))
                    'ポジションセット
                    DCNT += 1
                    ' All seven arrays are resized on every row so that one index always refers to
                    ' one record and its keys. keys0 grows but is never assigned here.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    rec = ""

                    ' GetWareki must return at least seven characters, or Substring throws.
                    rec &= GetWareki(dr.Item("tb1_NENDO")).Substring(5, 2)  '年度
                    rec &= "0000"                                           '処理年月
                    ' The prefecture is padded to 2 digits and the insurer to 3. For example, TCD
                    ' 13 and insurer 5 give "13005".
                    rec &= Integer.Parse(dr.Item("tb1_TCD")).ToString("00").ToString
                    rec &= Integer.Parse(w和暦).ToString("000").ToString     '保険者コード
                    rec &= "C "      'データ区分H30→Ｃ、作成者
                    rec &= "41"     '出力順No
                    rec &= "2"      '識別区分
                    rec &= Date.Today.ToString("yyMMdd").ToString      '作成日
                    rec &= "0000"                                      '実施№。実施回数
                    ' HCD 0, 888 and 999 write "0". Every other HCD looks up DIV in 保険者マスタ, and
                    ' the "+ 0" makes the result numeric before it is formatted as one digit.
                    rec &= IIf(dr.Item("tb1_HCD") = 0 Or dr.Item("tb1_HCD") = 888 Or dr.Item("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & dr.Item("tb1_TCD") & " And " & "HCD" & "=" & dr.Item("tb1_HCD")) + 0).ToString("0").ToString)   '計算区分
                    ' These fixed blanks of 13, 13 and 8 spaces keep the amount fields at constant
                    ' positions in the line.
                    rec &= "             "                             '集計年月
                    rec &= "             "                             '予備
                    rec &= "        "                                  '空３

                    ' Each amount is "0" or "-" followed by the absolute value in 12 digits. For
                    ' example, 5 gives "0000000000005" and -1234 gives "-000000001234". A value
                    ' longer than 12 digits widens its field and shifts every later field.
                    rec &= IIf(dr.Item("tb1_N0C601") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0C601") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0C601") + 0)).ToString("000000000000")) '計4,200０
                    rec &= IIf(dr.Item("tb1_N0C602") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0C602") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0C602") + 0)).ToString("000000000000")) '産科53,300
                    rec &= IIf(dr.Item("tb1_N0C603") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0C603") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0C603") + 0)).ToString("000000000000")) '精神病02(0.5/3)100
                    rec &= IIf(dr.Item("tb1_N0C604") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0C604") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0C604") + 0)).ToString("000000000000")) '結核02(0.25/3)0
                    rec &= IIf(dr.Item("tb1_N0C605") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0C605") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0C605") + 0)).ToString("000000000000")) '療養01(0.5)3,400
                    rec &= IIf(dr.Item("tb1_N0C606") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0C606") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0C606") + 0)).ToString("000000000000")) '入院01(0.5)0
                    rec &= IIf(dr.Item("tb1_N0C607") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0C607") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0C607") + 0)).ToString("000000000000")) '学校0.6/3,000
                    rec &= IIf(dr.Item("tb1_N0C608") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0C608") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0C608") + 0)).ToString("000000000000")) '総額想定200
                    rec &= IIf(dr.Item("tb1_N0C609") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0C609") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0C609") + 0)).ToString("000000000000")) '学校0.7/3,500
                    rec &= IIf(dr.Item("tb1_N0C610") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0C610") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0C610") + 0)).ToString("000000000000")) '総額想定300
                    rec &= IIf(dr.Item("tb1_N0C611") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0C611") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0C611") + 0)).ToString("000000000000")) '介護２号26,100
                    rec &= IIf(dr.Item("tb1_N0C612") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0C612") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0C612") + 0)).ToString("000000000000")) '総額想定0
                    rec &= IIf(dr.Item("tb1_N0C613") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0C613") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0C613") + 0)).ToString("000000000000")) '成年(1/3)1,300
                    rec &= IIf(dr.Item("tb1_N0C614") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0C614") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0C614") + 0)).ToString("000000000000")) '基盤拠(1/4)200
                    rec &= IIf(dr.Item("tb1_N0C615") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0C615") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0C615") + 0)).ToString("000000000000")) '障害 0


                    ' The literal #12:00:00 AM# equals New Date(0), so this branch detects a null
                    ' TUKI and falls back to the NENDO year.
                    If m年度 = #12:00:00 AM# Then
                        keys1(DCNT) = z年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = m年度.ToString("yyyy")
                    End If
                    ' The sort group comes from the current HCD: 0 gives 131, 999 gives 132, 888
                    ' gives 133, and any other value gives 231.
                    keys2(DCNT) = IIf(dr.Item("tb1_HCD") = 0, "131",
                                     IIf(dr.Item("tb1_HCD") = 999, "132",
                                     IIf(dr.Item("tb1_HCD") = 888, "133", "231")))
                    keys3(DCNT) = Integer.Parse(dr.Item("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(w和暦).ToString("000").ToString
                    ' keys5 holds the record number, so lines from the record-40, 41 and 42
                    ' builders can be told apart in the shared arrays.
                    keys5(DCNT) = "41"

                    ary(DCNT) = rec
                Loop
            End If
        Catch ex As Exception

            ' The original exception is kept as the inner exception, and the method name is
            ' prefixed to its message.
            Throw New Exception("DNCOS41 " & ex.Message, ex)

        Finally

            ' The reader is disposed on both the success path and the failure path.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If

        End Try
        ' True only means that no exception occurred, not that any rows were appended.
        DNCOS41 = True
        Return DNCOS41
    End Function
End Class
End Namespace
