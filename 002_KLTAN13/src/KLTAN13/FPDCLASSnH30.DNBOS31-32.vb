' Turns rows of NENB02 into fixed-width text records, one per row, together with sort-key values.
' Each function selects rows for a year range and a prefecture, optionally narrowed to one
' insurer. Rows are kept only when the insurer exists in 保険者マスタ with the same TCD, 報告マスタ has N_FPD
' = 1 for it, and its HCD is outside '901'–'914'. Each row appends a record to ary and keys to
' keys1–keys5 at a new DCNT index. These counter and array members are declared outside both
' functions, so successive calls keep adding to the same collection in call order. DNBOS31 fills
' one count column from N0B451, DNBOS32 fills N0B473–N0B475, and every other amount field is
' zero-filled.
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' The start and end years are compared as quoted strings in a BETWEEN. The prefecture and
    ''' insurer numbers pass through Val, so a non-numeric value becomes 0. An empty insurer number
    ''' selects every qualifying insurer in the prefecture. The function returns True whenever no
    ''' exception escapes, including when no rows match.
    ''' </summary>
    Public Function DNBOS31(ByVal g開始年度 As String _
                        , ByVal g終了年度 As String _
                        , ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String _
                        , ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim daR As System.Data.Odbc.OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim OutString As String = ""
        '    OSC310	給付統計情報（高額療養費）
        strSQL = "select "
        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.N0B451 as tb1_N0B451"
        strSQL += ",tb1.TUKI As tb1_TUKI"
        strSQL += " from NENB02 as tb1 "

        ' The two WHERE branches differ only in the extra tb1.HCD equality, so any change to the
        ' shared filters must be made in both.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSQL += " where " _
            & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'  " _
            & " and " _
            & "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString _
            & " and " _
            & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
            & " and " _
            & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD " _
            & "  and   HCD=tb1.HCD)=1" _
            & " and " _
            & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Val("12").ToString gives "12", and Val with an empty or non-numeric string gives
            ' "0", so the numeric comparison always receives a number.
            strSQL += " where " _
            & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'  " _
            & " and " _
            & "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString _
            & "   and " _
            & "  tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString _
            & " and " _
            & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
            & " and " _
            & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD " _
            & "  and   HCD=tb1.HCD)=1" _
            & " and " _
            & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' The return value set here is not what callers get, because both exits below end at
        ' Return True.
        DNBOS31 = False
        Try
            daR = db.ExecuteSql2(strSQL, -1)
            ' With no rows the arrays and DCNT stay unchanged.
            If daR.HasRows Then
                While daR.Read
                    ' A DBNull TUKI leaves the default Date value, which the keys1 choice below
                    ' treats as "no month".
                    Dim dtmTUKI As New Date
                    If IsDBNull(daR("tb1_TUKI")) = False Then
                        dtmTUKI = daR("tb1_TUKI")
                    End If
                    Dim dtmNENDO As Date = daR("tb1_NENDO")
                    ' The OLDHCD lookup for the row's TCD and HCD can replace the insurer number
                    ' written to the record and to keys4.
                    Dim OLDHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & daR("tb1_TCD") & " and " & "HCD=" & daR("tb1_HCD"))
                    ' A stored "0" counts as no old number, so it is normalised to empty before
                    ' the fallback below.
                    If OLDHCD = "0" Then OLDHCD = ""
                    ' If OLDHCD is "45", wHCD is "45" and is later written as "045". If OLDHCD is
                    ' empty, the row's own HCD is used.
                    Dim wHCD As String = IIf(OLDHCD <> "", OLDHCD, daR("tb1_HCD"))

                    ' DCNT is raised before the resize, so this row lands at the new upper bound.
                    ' The same index is used in ary and in every keys array, which keeps them
                    ' aligned row for row.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    '
                    '
                    OutString = ""
                    ' Takes two characters starting at index 5 of the GetWareki result. A shorter
                    ' result makes Substring throw, and the Catch below rewraps that exception.
                    OutString += GetWareki(daR("tb1_NENDO")).Substring(5, 2)                            '請求年月   需要月の和暦年（2)
                    OutString += "0000"                                                                 '欠番
                    OutString += Integer.Parse(daR("tb1_TCD")).ToString("00").ToString                                             '都道府県番号（2)
                    ' Integer.Parse fails on a non-numeric wHCD. A value of "7" becomes "007".
                    OutString += Integer.Parse(wHCD).ToString("000").ToString                                                  '保険者番号（3)
                    OutString += "B "                                                                   '請求情報区分（2)
                    OutString += "31"                                                                   '情報名１（2)
                    OutString += "2"                                                                    '情報名２（1)
                    ' The creation field comes from the machine's current date, so the same data
                    ' produces different records on different days.
                    OutString += Date.Today.ToString("yyMMdd").ToString                                                                 '作成年月（6)
                    OutString += "0000"                                                                 '欠番
                    ' IIf evaluates both arguments, so the DIV lookup runs even for HCD 0, 888 or
                    ' 999, whose field is forced to "0". Otherwise the DIV value is converted to a
                    ' number and printed with no decimals. The record header is 61 characters when
                    ' this field has one digit.
                    OutString &= IIf(daR("tb1_HCD") = 0 Or daR("tb1_HCD") = 888 Or daR("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & daR("tb1_TCD") & " And " & "HCD" & "=" & daR("tb1_HCD")) + 0d).ToString("0").ToString())       '審査区分
                    OutString += "             "                                                         '交換情報識別番号（13)任意
                    OutString += "             "                                                         '交換情報識別番号（13)任意
                    OutString += "        "                                                               '交換情報識別番号（8)任意
                    '
                    OutString &= IIf(daR("tb1_N0B451") >= 0, "0" + System.Math.Abs(Decimal.Parse(daR("tb1_N0B451"))).ToString("000000000000"), "-" + System.Math.Abs(Decimal.Parse(daR("tb1_N0B451"))).ToString("000000000000"))     '現年度分_保険診療分_件数（13)
                    ' This and the fourteen lines below (90–103) are fixed 13-character zero
                    ' fields. With the count field they make 15 fields, or 195 characters, which
                    ' gives a 256-character record when the header is 61.
                    OutString += "0000000000000"                                                        '現年度分_保険診療分_決定金額（13)
                    OutString += "0000000000000"                                                        '現年度分_保険診療分_一部負担金相当額等（13)
                    OutString += "0000000000000"                                                        'A計（13)
                    OutString += "0000000000000"                                                        '現年度分_本人_件数（13)
                    OutString += "0000000000000"                                                        '現年度分_本人_決定金額（13)
                    OutString += "0000000000000"                                                        '現年度分_本人_一部負担金相当額等（13)
                    OutString += "0000000000000"                                                        '現年度分_家族_件数（13)
                    OutString += "0000000000000"                                                        '現年度分_家族_決定金額（13)
                    OutString += "0000000000000"                                                        '現年度分_家族_一部負担金相当額等（13)
                    OutString += "0000000000000"                                                        'B 計（13)
                    OutString += "0000000000000"                                                        '現年度分_自費分_件数（13)
                    OutString += "0000000000000"                                                        '現年度分_自費分_決定金額（13)
                    OutString += "0000000000000"                                                        '現年度分_自費分_一部負担金相当額等（13)
                    OutString += "0000000000000"
                    '
                    If dtmTUKI = Nothing Then
                        keys1(DCNT) = dtmNENDO.ToString("yyyy")    '集計期間（ 4）yyyy
                    Else
                        keys1(DCNT) = dtmTUKI.ToString("yyyy")    '集計期間（ 4）yyyy
                    End If
                    ' HCD 0 maps to "121", 999 to "122", 888 to "123", and any other HCD to "221".
                    keys2(DCNT) = IIf(daR("tb1_HCD") = 0, "121", IIf(daR("tb1_HCD") = 999, "122", IIf(daR("tb1_HCD") = 888, "123", "221")))        '審査区分(3)
                    keys3(DCNT) = Integer.Parse(daR("tb1_TCD")).ToString("00").ToString     '都道府県番号(2)
                    keys4(DCNT) = Integer.Parse(wHCD).ToString("000").ToString          '保険者番号(3)
                    keys5(DCNT) = "31"                                          '情報名(2)
                    ' The record is stored only after all keys are set, so an exception part-way
                    ' leaves this index allocated but not filled.
                    ary(DCNT) = OutString
                End While
            End If
            ' Leaving the Try by GoTo still runs the Finally block before Return True.
            GoTo OKEND
            '
            '
        Catch ex As Exception
            ' The wrapped message starts with the method name, and the original exception is kept
            ' as the inner exception.
            Throw New Exception("DNBOS31 " + ex.Message, ex)
        Finally
            ' Disposal happens on success and on failure. The reader is checked for Nothing
            ' because the query call itself may throw before assignment.
            If daR IsNot Nothing Then daR.Dispose()
        End Try
OKEND:
        Return True
    End Function
    ''' <summary>
    ''' Follows the same query, key and header steps as DNBOS31 with information name "32". It fills
    ''' three columns from N0B473–N0B475, and two of them depend on the NENDO date.
    ''' </summary>
    Public Function DNBOS32(ByVal g開始年度 As String _
                        , ByVal g終了年度 As String _
                        , ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String _
                        , ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim daR As System.Data.Odbc.OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim OutString As String = ""
        '    OSC322	給付統計情報（高額医療合算）
        strSQL = "select "
        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"

        ' These three columns feed the only non-zero amount fields of this record type.
        strSQL += ",tb1.N0B473 as tb1_N0B473"
        strSQL += ",tb1.N0B474 as tb1_N0B474"
        strSQL += ",tb1.N0B475 as tb1_N0B475"

        strSQL += ",tb1.TUKI As tb1_TUKI"
        strSQL += " from NENB02 as tb1 "

        ' Apart from the column list, this filter duplicates DNBOS31's, so edits must be kept in
        ' step across both functions.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSQL += " where " _
            & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'  " _
            & " and " _
            & "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString _
            & " and " _
            & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
            & " and " _
            & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD " _
            & "  and   HCD=tb1.HCD)=1" _
            & " and " _
            & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            strSQL += " where " _
            & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'  " _
            & " and " _
            & "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString _
            & "   and " _
            & "  tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString _
            & " and " _
            & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
            & " and " _
            & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD " _
            & "  and   HCD=tb1.HCD)=1" _
            & " and " _
            & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DNBOS32 = False
        Try
            daR = db.ExecuteSql2(strSQL, -1)
            If daR.HasRows Then
                While daR.Read
                    Dim dtmTUKI As New Date
                    If IsDBNull(daR("tb1_TUKI")) = False Then
                        dtmTUKI = daR("tb1_TUKI")
                    End If
                    Dim dtmNENDO As Date = daR("tb1_NENDO")
                    Dim OLDHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & daR("tb1_TCD") & " and " & "HCD=" & daR("tb1_HCD"))
                    If OLDHCD = "0" Then OLDHCD = ""
                    ' The old-number substitution works as in DNBOS31, and wHCD feeds both the
                    ' record's insurer field and keys4.
                    Dim wHCD As String = IIf(OLDHCD <> "", OLDHCD, daR("tb1_HCD"))

                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    '
                    '
                    OutString = ""
                    ' The header up to the 審査区分 field matches DNBOS31 except for information name
                    ' "32".
                    OutString += GetWareki(daR("tb1_NENDO")).Substring(5, 2)                            '請求年月   需要月の和暦年（2)
                    OutString += "0000"                                                                 '欠番
                    OutString += Integer.Parse(daR("tb1_TCD")).ToString("00").ToString                                             '都道府県番号（2)
                    OutString += Integer.Parse(wHCD).ToString("000").ToString                                                  '保険者番号（3)
                    OutString += "B "                                                                   '請求情報区分（2)
                    OutString += "32"                                                                   '情報名１（2)
                    OutString += "2"                                                                    '情報名２（1)
                    OutString += Date.Today.ToString("yyMMdd").ToString                                                                 '作成年月（6)
                    OutString += "0000"                                                                 '欠番
                    ' As in DNBOS31, the DIV lookup runs for every row because IIf evaluates both
                    ' arguments.
                    OutString &= IIf(daR("tb1_HCD") = 0 Or daR("tb1_HCD") = 888 Or daR("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & daR("tb1_TCD") & " And " & "HCD" & "=" & daR("tb1_HCD")) + 0d).ToString("0").ToString())       '審査区分
                    OutString += "             "                                                         '交換情報識別番号（13)任意
                    OutString += "             "                                                         '交換情報識別番号（13)任意
                    OutString += "        "                                                               '交換情報識別番号（8)任意
                    ' This and the six lines below (215–221) are seven zero fields that come
                    ' before the N0B473 column. Their order fixes the offset of every following
                    ' field.
                    OutString += "0000000000000"                                                        '現年度分_世帯合算数（13)
                    OutString += "0000000000000"                                                        '現年度分_決定金額（13)
                    OutString += "0000000000000"                                                        '現年度分_一部負担金相当額等（13)
                    OutString += "0000000000000"
                    OutString += "0000000000000"
                    OutString += "0000000000000"
                    OutString += "0000000000000"

                    ' Uses the same one-character sign and 12-digit magnitude layout as N0B451 in
                    ' DNBOS31.
                    OutString &= IIf(daR("tb1_N0B473") >= 0, "0" + System.Math.Abs(Decimal.Parse(daR("tb1_N0B473"))).ToString("000000000000"), "-" + System.Math.Abs(Decimal.Parse(daR("tb1_N0B473"))).ToString("000000000000"))   '高額療養費_実施数（13)

                    ' The yyyyMMdd text is fixed-width digits, so the string comparison orders
                    ' dates chronologically. If compares only its chosen branch, so for an earlier
                    ' NENDO the N0B474 value is never read or parsed and 13 zeros are written.
                    OutString &= If(dtmNENDO.ToString("yyyyMMdd") >= "20220101", IIf(daR("tb1_N0B474") >= 0, "0" + System.Math.Abs(Decimal.Parse(daR("tb1_N0B474"))).ToString("000000000000"), "-" + System.Math.Abs(Decimal.Parse(daR("tb1_N0B474"))).ToString("000000000000")), "0000000000000")   '高額療養費_計算基礎対象額（13)
                    ' Uses the same date gate as N0B474, so both columns switch on together for a
                    ' NENDO on or after the cutoff.
                    OutString &= If(dtmNENDO.ToString("yyyyMMdd") >= "20220101", IIf(daR("tb1_N0B475") >= 0, "0" + System.Math.Abs(Decimal.Parse(daR("tb1_N0B475"))).ToString("000000000000"), "-" + System.Math.Abs(Decimal.Parse(daR("tb1_N0B475"))).ToString("000000000000")), "0000000000000")   '高額療養費_現年度開始年度均等割分（世帯分)決定金額（13)
                    ' This and the four lines below (227–231) are five trailing zero fields, which
                    ' bring this record to 15 fields of 13 characters as well.
                    OutString += "0000000000000"                                                        '高額療養費_現年度開始年度均等割分（個人分）決定金額（13)
                    OutString += "0000000000000"                                                        '高額医療合算_実施数（13)
                    OutString += "0000000000000"                                                        '高額医療合算_計算基礎対象額（13)
                    OutString += "0000000000000"                                                        '高額医療合算決定額（13)
                    OutString += "0000000000000"
                    '
                    If dtmTUKI = Nothing Then
                        keys1(DCNT) = dtmNENDO.ToString("yyyy")    '集計期間（ 4）yyyy
                    Else
                        keys1(DCNT) = dtmTUKI.ToString("yyyy")    '集計期間（ 4）yyyy
                    End If
                    keys2(DCNT) = IIf(daR("tb1_HCD") = 0, "121", IIf(daR("tb1_HCD") = 999, "122", IIf(daR("tb1_HCD") = 888, "123", "221")))        '審査区分(3)
                    keys3(DCNT) = Integer.Parse(daR("tb1_TCD")).ToString("00").ToString     '都道府県番号(2)
                    keys4(DCNT) = Integer.Parse(wHCD).ToString("000").ToString          '保険者番号(3)
                    ' This "32" tag in keys5 separates these rows from DNBOS31's "31" rows, which
                    ' share the same arrays.
                    keys5(DCNT) = "32"                                          '情報名(2)
                    ary(DCNT) = OutString
                End While
            End If
            GoTo OKEND
            '
            '
        Catch ex As Exception
            ' The message prefix names this method, so a caller can tell which of the two builders
            ' failed.
            Throw New Exception("DNBOS32 " + ex.Message, ex)
        Finally
            ' The reader is released on every exit path, including the jump to OKEND.
            If daR IsNot Nothing Then daR.Dispose()
        End Try
OKEND:
        Return True
    End Function

End Class
End Namespace
