' Builds fixed-width text records from 別表V rows and appends them to the class's shared buffers.
' Each function builds a SQL filter from a month range plus optional gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ and
' gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ values, then reads the matching rows through db.ExecuteSql2. For each row, the
' shared counter DCNT is raised and ary and keys0–keys5 grow by one. ary receives the record line,
' and keys1–keys5 receive key values taken from the same row. FDGVOS092 zero-fills every count
' field, while FDGVOS093 fills the first ten from V_121A–V_130A. Neither function resets DCNT, so
' successive calls append after earlier rows.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Returns True whenever it completes. A failure in the query or in row formatting is rethrown
    ''' instead, so callers never actually receive False.
    ''' </summary>
    Function FDGVOS092(ByVal g開始年月 As String, ByVal g終了年月 As String _
                          , ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String _
                       , ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String _
      ) As Boolean

        Dim dr As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim DWDATE As String = ""

        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.区分 as tb1_区分"
        sql &= " from 別表V as tb1 "

        ' With gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ empty, every HCD present in 保険者マスタ is taken except 901–914. The month
        ' bounds are embedded as quoted literals, with single quotes doubled so they cannot close
        ' the literal early.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql &= " where " & _
                   " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" & _
                   " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD)" & _
                   "  and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')" '--２ 県保険者に含まない
        Else
            ' A non-empty gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ passes through Val and is written unquoted as a number, so
            ' "045" becomes 45, and text with no leading digits becomes 0.
            sql &= " where " & _
                   " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" & _
                   " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD)" & _
                   "    and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & _
                   " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        ' This condition only extends the WHERE clause that both branches above already opened.
        ' Val converts the value the same way as for HCD.
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            sql &= " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        FDGVOS092 = False

        Try
            ' The reader returned here is released in the Finally block, whatever happens in the
            ' loop.
            dr = db.ExecuteSql2(sql)

            If dr.HasRows Then

                Dim S_TUKI As Date
                Dim S_NENDO As Date

                Do Until dr.Read = False
                    S_TUKI = dr.Item("tb1_TUKI")
                    S_NENDO = dr.Item("tb1_NENDO")

                    ' DCNT is raised before the ReDims so each row lands at the new top index, and
                    ' Preserve keeps entries from earlier rows and calls. keys0 is grown but not
                    ' written here.
                    DCNT = DCNT + 1
                    'メモリの確保
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    'データ領域作成

                    DWDATE = ""

                    Dim iTCD As Integer
                    Dim iHCD As Integer

                    ' The record opens with two characters from offset 5 of the GetWarekiYM text
                    ' for NENDO, then four from offset 5 of that for TUKI. Substring throws if
                    ' either text is too short.
                    DWDATE &= GetWarekiYM(dr.Item("tb1_NENDO")).Substring(5, 2)
                    DWDATE &= GetWarekiYM(dr.Item("tb1_TUKI")).Substring(5, 4)

                    ' Parsing and reformatting zero-pad the codes, so TCD "7" becomes "07" and HCD
                    ' "45" becomes "045". A value that is not an integer throws and aborts the
                    ' whole call.
                    iTCD = Integer.Parse(CStr(dr.Item("tb1_TCD")))
                    DWDATE &= iTCD.ToString("00")

                    iHCD = Integer.Parse(CStr(dr.Item("tb1_HCD")))
                    DWDATE &= iHCD.ToString("000")

                    ' 区分 values 2–5 map to V2–V5. Any other value gives "V ", which keeps the
                    ' field two characters wide.
                    DWDATE &= If(dr.Item("tb1_区分") = 2, "V2", If(dr.Item("tb1_区分") = 3, "V3", If(dr.Item("tb1_区分") = 4, "V4", If(dr.Item("tb1_区分") = 5, "V5", "V "))))
                    DWDATE &= "09"
                    DWDATE &= "1"
                    ' Today's date goes in as yyMMdd, so identical data yields a different record
                    ' on another day.
                    DWDATE &= Date.Today.ToString("yyMMdd")
                    ' Months before 2002-06-01 pass an offset of -2 with unit "M" to HIdukeWA, and
                    ' later months pass -3. The comparison is between eight-digit strings, which
                    ' order like the dates: 20020501 < "20020601" takes -2, while 20020601 takes
                    ' -3.
                    DWDATE &= If(S_TUKI.ToString("yyyyMMdd") < "20020601", GetWarekiYM(HIdukeWA(dr.Item("tb1_TUKI"), -2, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(dr.Item("tb1_TUKI"), -3, "M")).Substring(5, 4))
                    ' The DIV value from 保険者マスタ for this TCD and HCD pair is used only when HCD
                    ' falls between "001" and "887". Otherwise a single space holds the position.
                    DWDATE &= If((dr.Item("tb1_HCD") >= "001") And (dr.Item("tb1_HCD") <= "887"), Refer("保険者マスタ", "DIV", "TCD=" & dr.Item("tb1_TCD") & " and " & "HCD" & "=" & dr.Item("tb1_HCD")), " ")
                    '(３)被保険者数
                    DWDATE &= "             " '異動年月日
                    DWDATE &= "             " '異動事由
                    DWDATE &= "        " '統計用被保険者番号
                    '------性別・年齢別人数
                    DWDATE &= "0000000000000"
                    ' These are fifteen 13-character zero fields, the same width as the signed
                    ' counts in FDGVOS093. This function writes no real counts, only the layout.
                    DWDATE &= "0000000000000"
                    DWDATE &= "0000000000000"
                    DWDATE &= "0000000000000"
                    DWDATE &= "0000000000000"
                    DWDATE &= "0000000000000"
                    DWDATE &= "0000000000000"
                    DWDATE &= "0000000000000"
                    DWDATE &= "0000000000000"
                    DWDATE &= "0000000000000"
                    DWDATE &= "0000000000000"
                    DWDATE &= "0000000000000"
                    DWDATE &= "0000000000000"
                    DWDATE &= "0000000000000"
                    DWDATE &= "0000000000000"
                    '年度
                    If IsDBNull(S_TUKI) Then
                        keys1(DCNT) = S_NENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = S_TUKI.ToString("yyyy")
                    End If
                    ' keys2 starts with "3" when the month is April or May and NENDO's year
                    ' differs from TUKI's year, and with "5" otherwise. Then comes "V" and the 区分
                    ' digit, or "0" for other values. For example, TUKI 2021-04 with NENDO 2020
                    ' and 区分 3 gives "3V3", while 区分 1 in June gives "5V0".
                    If (S_TUKI.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or S_TUKI.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And _
                       (S_NENDO.ToString("yyyyMMdd").ToString.Substring(0, 4) <> S_TUKI.ToString("yyyyMMdd").ToString.Substring(0, 4)) Then
                        keys2(DCNT) = IIf(dr.Item("tb1_区分") = 2, "3V2", If(dr.Item("tb1_区分") = 3, "3V3", If(dr.Item("tb1_区分") = 4, "3V4", If(dr.Item("tb1_区分") = 5, "3V5", "3V0"))))
                    Else
                        keys2(DCNT) = IIf(dr.Item("tb1_区分") = 2, "5V2", If(dr.Item("tb1_区分") = 3, "5V3", If(dr.Item("tb1_区分") = 4, "5V4", If(dr.Item("tb1_区分") = 5, "5V5", "5V0"))))
                    End If

                    ' keys3 and keys4 repeat the padded codes written into the record, so each key
                    ' lines up with its ary entry at the same index.
                    iTCD = Integer.Parse(CStr(dr.Item("tb1_TCD")))
                    keys3(DCNT) = iTCD.ToString("00")
                    iHCD = Integer.Parse(CStr(dr.Item("tb1_HCD")))
                    keys4(DCNT) = iHCD.ToString("000")
                    ' This constant matches the "09" literal written into the record.
                    keys5(DCNT) = "09"

                    ' The record is stored at the same index as its keys, so callers can pair
                    ' ary(i) with keys1(i)–keys5(i).
                    ary(DCNT) = DWDATE
                Loop
            End If
        Catch ex As Exception
            ' The original exception is kept as the inner exception, and the function-name prefix
            ' in the message shows which builder failed.
            Throw New Exception(" FDGVOS092 " & ex.Message, ex)

        Finally
            ' This runs on both success and failure, so the reader is released even when a row
            ' throws partway through the loop.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If

        End Try

        ' This line is reached only when no exception escaped, including when the query returned
        ' no rows and nothing was appended.
        FDGVOS092 = True

    End Function

    ''' <summary>
    ''' Uses the same filter, keys and record layout as FDGVOS092, but also selects V_121A–V_130A
    ''' and writes them into the count area.
    ''' </summary>
    Function FDGVOS093(ByVal g開始年月 As String, ByVal g終了年月 As String _
                          , ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String _
                       , ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String _
      ) As Boolean

        Dim dr As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim DWDATE As String = ""

        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.区分 as tb1_区分"
        ' These ten columns feed, in order, the first ten 13-character count fields of the record.
        sql &= ",tb1.V_121A as tb1_V_121A"
        sql &= ",tb1.V_122A as tb1_V_122A"
        sql &= ",tb1.V_123A as tb1_V_123A"
        sql &= ",tb1.V_124A as tb1_V_124A"
        sql &= ",tb1.V_125A as tb1_V_125A"
        sql &= ",tb1.V_126A as tb1_V_126A"
        sql &= ",tb1.V_127A as tb1_V_127A"
        sql &= ",tb1.V_128A as tb1_V_128A"
        sql &= ",tb1.V_129A as tb1_V_129A"
        sql &= ",tb1.V_130A as tb1_V_130A"
        sql &= " from 別表V as tb1 "

        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql &= " where " & _
                   " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" & _
                   " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD)" & _
                   "  and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')" '--２ 県保険者に含まない
        Else
            sql &= " where " & _
                   " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" & _
                   " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD)" & _
                   "    and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & _
                   " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            ' Val converts the value as in FDGVOS092, so non-numeric text filters on TCD 0.
            sql &= " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        FDGVOS093 = False

        Try
            dr = db.ExecuteSql2(sql)

            If dr.HasRows Then

                Dim S_TUKI As Date
                Dim S_NENDO As Date

                Do Until dr.Read = False
                    S_TUKI = dr.Item("tb1_TUKI")
                    S_NENDO = dr.Item("tb1_NENDO")

                    DCNT = DCNT + 1
                    'メモリの確保
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    'データ領域作成

                    DWDATE = ""

                    Dim iTCD As Integer
                    Dim iHCD As Integer

                    DWDATE &= GetWarekiYM(dr.Item("tb1_NENDO")).Substring(5, 2)
                    DWDATE &= GetWarekiYM(dr.Item("tb1_TUKI")).Substring(5, 4)

                    iTCD = Integer.Parse(CStr(dr.Item("tb1_TCD")))
                    DWDATE &= iTCD.ToString("00")

                    iHCD = Integer.Parse(CStr(dr.Item("tb1_HCD")))
                    DWDATE &= iHCD.ToString("000")

                    DWDATE &= If(dr.Item("tb1_区分") = 2, "V2", If(dr.Item("tb1_区分") = 3, "V3", If(dr.Item("tb1_区分") = 4, "V4", If(dr.Item("tb1_区分") = 5, "V5", "V "))))
                    DWDATE &= "09"
                    DWDATE &= "1"
                    DWDATE &= Date.Today.ToString("yyMMdd")
                    ' Unlike FDGVOS092, the offset passed to HIdukeWA here is always -3, whatever
                    ' the month.
                    DWDATE &= GetWarekiYM(HIdukeWA(dr.Item("tb1_TUKI"), -3, "M")).Substring(5, 4)
                    DWDATE &= If((dr.Item("tb1_HCD") >= "001") And (dr.Item("tb1_HCD") <= "887"), Refer("保険者マスタ", "DIV", "TCD=" & dr.Item("tb1_TCD") & " and " & "HCD" & "=" & dr.Item("tb1_HCD")), " ")
                    '(３)被保険者数
                    DWDATE &= "             " '異動年月日
                    DWDATE &= "             " '異動事由
                    DWDATE &= "        " '統計用被保険者番号
                    '------性別・年齢別人数
                    DWDATE &= If(dr.Item("tb1_V_121A") >= 0, "0" & Math.Abs(Decimal.Parse(CStr(dr.Item("tb1_V_121A")))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(CStr(dr.Item("tb1_V_121A")))).ToString("000000000000"))
                    DWDATE &= If(dr.Item("tb1_V_122A") >= 0, "0" & Math.Abs(Decimal.Parse(CStr(dr.Item("tb1_V_122A")))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(CStr(dr.Item("tb1_V_122A")))).ToString("000000000000"))
                    DWDATE &= If(dr.Item("tb1_V_123A") >= 0, "0" & Math.Abs(Decimal.Parse(CStr(dr.Item("tb1_V_123A")))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(CStr(dr.Item("tb1_V_123A")))).ToString("000000000000"))
                    DWDATE &= If(dr.Item("tb1_V_124A") >= 0, "0" & Math.Abs(Decimal.Parse(CStr(dr.Item("tb1_V_124A")))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(CStr(dr.Item("tb1_V_124A")))).ToString("000000000000"))
                    DWDATE &= If(dr.Item("tb1_V_125A") >= 0, "0" & Math.Abs(Decimal.Parse(CStr(dr.Item("tb1_V_125A")))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(CStr(dr.Item("tb1_V_125A")))).ToString("000000000000"))
                    DWDATE &= If(dr.Item("tb1_V_126A") >= 0, "0" & Math.Abs(Decimal.Parse(CStr(dr.Item("tb1_V_126A")))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(CStr(dr.Item("tb1_V_126A")))).ToString("000000000000"))
                    DWDATE &= If(dr.Item("tb1_V_127A") >= 0, "0" & Math.Abs(Decimal.Parse(CStr(dr.Item("tb1_V_127A")))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(CStr(dr.Item("tb1_V_127A")))).ToString("000000000000"))
                    DWDATE &= If(dr.Item("tb1_V_128A") >= 0, "0" & Math.Abs(Decimal.Parse(CStr(dr.Item("tb1_V_128A")))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(CStr(dr.Item("tb1_V_128A")))).ToString("000000000000"))
                    DWDATE &= If(dr.Item("tb1_V_129A") >= 0, "0" & Math.Abs(Decimal.Parse(CStr(dr.Item("tb1_V_129A")))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(CStr(dr.Item("tb1_V_129A")))).ToString("000000000000"))
                    DWDATE &= If(dr.Item("tb1_V_130A") >= 0, "0" & Math.Abs(Decimal.Parse(CStr(dr.Item("tb1_V_130A")))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(CStr(dr.Item("tb1_V_130A")))).ToString("000000000000"))
                    ' The last five count fields are zero-filled, which gives fifteen 13-character
                    ' fields as in FDGVOS092.
                    DWDATE &= "0000000000000"
                    DWDATE &= "0000000000000"
                    DWDATE &= "0000000000000"
                    DWDATE &= "0000000000000"
                    DWDATE &= "0000000000000"

                    '年度
                    If IsDBNull(S_TUKI) Then
                        keys1(DCNT) = S_NENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = S_TUKI.ToString("yyyy")
                    End If
                    ' keys2 uses the same 3/5 prefix rule as FDGVOS092: April or May with NENDO in
                    ' a different year gives "3", any other case gives "5".
                    If (S_TUKI.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or S_TUKI.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And _
                       (S_NENDO.ToString("yyyyMMdd").ToString.Substring(0, 4) <> S_TUKI.ToString("yyyyMMdd").ToString.Substring(0, 4)) Then
                        keys2(DCNT) = IIf(dr.Item("tb1_区分") = 2, "3V2", If(dr.Item("tb1_区分") = 3, "3V3", If(dr.Item("tb1_区分") = 4, "3V4", If(dr.Item("tb1_区分") = 5, "3V5", "3V0"))))
                    Else
                        keys2(DCNT) = IIf(dr.Item("tb1_区分") = 2, "5V2", If(dr.Item("tb1_区分") = 3, "5V3", If(dr.Item("tb1_区分") = 4, "5V4", If(dr.Item("tb1_区分") = 5, "5V5", "5V0"))))
                    End If

                    iTCD = Integer.Parse(CStr(dr.Item("tb1_TCD")))
                    keys3(DCNT) = iTCD.ToString("00")
                    iHCD = Integer.Parse(CStr(dr.Item("tb1_HCD")))
                    keys4(DCNT) = iHCD.ToString("000")
                    keys5(DCNT) = "09"

                    ary(DCNT) = DWDATE
                Loop
            End If
        Catch ex As Exception
            ' The inner exception is preserved here, as in FDGVOS092.
            Throw New Exception(" FDGVOS093 " & ex.Message, ex)

        Finally
            If dr IsNot Nothing Then
                dr.Dispose()
            End If

        End Try

        ' This line is reached only without an exception. Rows appended before a failure remain in
        ' the shared arrays, and DCNT stays raised.
        FDGVOS093 = True

    End Function

End Class
End Namespace
