' Reads GETUC0 rows for one prefecture code (TCD) and a TUKI range, optionally narrowed to one
' insurer code (HCD), and turns each row into a fixed-width text record. Each record is appended
' to the shared array ary, with matching sort keys in keys1–keys5, at the index given by the
' shared counter DCNT. Repeated calls keep adding to the same arrays, so records from earlier
' calls stay in place. The work relies on db.ExecuteSql2, Refer, GetWareki, GetWarekiYM and
' HIdukeWA from elsewhere in the class. IsDigits checks the codes first because they are joined
' into the SQL text without quotes.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSg

    '-----------------------------------------------------------------
    ' 機能      :  GETUC0（レコード作成）
    ' 返り値    :  TRUE  - 正常
    '-----------------------------------------------------------------
    Public Function DGCOS03(ByVal g開始年月 As String, _
                            ByVal g終了年月 As String, _
                            ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, _
                            ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' DR1 starts as Nothing so the Finally block can tell whether a reader was ever returned
        ' before disposing it.
        Dim DR1 As OdbcDataReader = Nothing
        Dim cmb As String = ""

        ' TCD and HCD are placed in the SQL unquoted, so they must be digits only: "13" passes,
        ' while "13a", "" or Nothing throws before any query runs.
        If Not IsDigits(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) Then
            Throw New ArgumentException("DGCOS03 gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ", "gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ")
        End If
        ' An empty insurer code selects every insurer in the prefecture; any other value must pass
        ' the same digit check.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <> "" AndAlso Not IsDigits(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) Then
            Throw New ArgumentException("DGCOS03 gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ", "gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ")
        End If

        '作業変数
        Dim cIsql As String = ""
        ' Every column gets a tb1_ alias, and the read loop looks the columns up by these aliases,
        ' so renaming one here needs the same change below.
        cIsql = "select "
        cIsql = cIsql & " tb1.NENDO as tb1_NENDO"
        cIsql = cIsql & ",tb1.TUKI as tb1_TUKI"
        cIsql = cIsql & ",tb1.TCD as tb1_TCD"
        cIsql = cIsql & ",tb1.HCD as tb1_HCD"
        cIsql = cIsql & ",tb1.G0C031 as tb1_G0C031"
        cIsql = cIsql & ",tb1.G0C032 as tb1_G0C032"
        cIsql = cIsql & ",tb1.G0C033 as tb1_G0C033"
        cIsql = cIsql & ",tb1.G0C034 as tb1_G0C034"
        cIsql = cIsql & ",tb1.G0C035 as tb1_G0C035"
        cIsql = cIsql & ",tb1.G0C036 as tb1_G0C036"
        cIsql = cIsql & ",tb1.G0C037 as tb1_G0C037"
        cIsql = cIsql & ",tb1.G0C038 as tb1_G0C038"
        cIsql = cIsql & ",tb1.G0C039 as tb1_G0C039"
        cIsql = cIsql & ",tb1.G0C040 as tb1_G0C040"
        cIsql = cIsql & ",tb1.G0C041 as tb1_G0C041"
        cIsql = cIsql & ",tb1.G0C042 as tb1_G0C042"
        cIsql = cIsql & ",tb1.G0C043 as tb1_G0C043"
        cIsql = cIsql & ",tb1.G0C044 as tb1_G0C044"
        cIsql = cIsql & ",tb1.G0C045 as tb1_G0C045"

        cIsql = cIsql & " from GETUC0 as tb1 "
        ' The two branches differ only in the extra tb1.HCD equality condition.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            cIsql = cIsql & " where "
            ' Single quotes in the month bounds are doubled so they stay inside the string
            ' literals.
            cIsql = cIsql & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' "
            cIsql = cIsql & "  and " & "  tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString
            ' A row is kept only if its TCD/HCD pair exists in 保険者マスタ and the G_FPD looked up in
            ' 報告マスタ equals 1; when the subquery finds no row it gives NULL, and the row is
            ' dropped.
            cIsql = cIsql & " and " & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            cIsql = cIsql & " and " & "  (select G_FPD from 報告マスタ where "
            cIsql = cIsql & " TCD=tb1.TCD "
            cIsql = cIsql & "  and " & "  HCD=tb1.HCD)=1"
            ' Insurer codes 901 through 914 are excluded, compared as text literals.
            cIsql = cIsql & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            cIsql = cIsql & " where "
            cIsql = cIsql & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' "
            cIsql = cIsql & "  and " & "  tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString
            cIsql = cIsql & "   and " & "  tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString
            cIsql = cIsql & " and " & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            cIsql = cIsql & " and " & "  (select G_FPD from 報告マスタ where "
            cIsql = cIsql & " TCD=tb1.TCD "
            cIsql = cIsql & "  and " & "  HCD=tb1.HCD)=1"
            cIsql = cIsql & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' Every failure is rethrown in the Catch, so a caller never receives this False; finishing
        ' normally returns True.
        DGCOS03 = False
        Try
            DR1 = db.ExecuteSql2(cIsql)

            ' When nothing matches, no array is grown and DCNT keeps its value.
            If DR1.HasRows Then

                While DR1.Read

                    Dim startdate As Date = DR1.Item("tb1_TUKI")
                    Dim startnen As Date = DR1.Item("tb1_NENDO")

                    '旧保険者番号
                    Dim cOLDHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & DR1.Item("tb1_TCD") & " and " & "HCD=" & DR1.Item("tb1_HCD"))
                    ' An OLDHCD of "0" is treated the same as having no old number.
                    If cOLDHCD = "0" Then
                        cOLDHCD = ""
                    End If

                    ' When an old insurer number exists, it replaces HCD in both the record and
                    ' keys4. IIf evaluates both of its arguments before choosing one.
                    Dim cHCD As String = IIf((cOLDHCD <> "") = True, cOLDHCD, DR1.Item("tb1_HCD"))

                    ' DCNT is raised before the arrays are grown, so the new record goes in slot
                    ' DCNT. ReDim Preserve keeps the entries from earlier rows and calls. keys0 is
                    ' resized here but not filled.
                    DCNT = DCNT + 1

                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    'レコード作成
                    cmb = ""
                    ' Fixed character positions are cut out of the era-date strings. Substring
                    ' throws if a returned string is shorter than the requested range.
                    cmb = cmb & GetWareki(DR1.Item("tb1_NENDO")).Substring(5, 2)

                    cmb = cmb & GetWarekiYM(DR1.Item("tb1_TUKI")).Substring(5, 4)

                    ' TCD is zero-padded to two digits (1 → "01") and the chosen HCD to three ("7"
                    ' → "007").
                    cmb = cmb & Integer.Parse(DR1.Item("tb1_TCD")).ToString("00").ToString

                    cmb = cmb & Integer.Parse(cHCD).ToString("000").ToString

                    '制度区分
                    cmb = cmb & "C "

                    ' 制度区分 "C ", the fixed code "03" and 帳票種別 "1" are constant for every record
                    ' from this method.
                    cmb = cmb & "03"

                    '帳票種別
                    cmb = cmb & "1"
                    '処理年月日
                    cmb = cmb & System.DateTime.Today().ToString("yyMMdd").ToString

                    '高額療養費支給対象月
                    cmb = cmb & IIf((startdate.ToString("yyyyMMdd").ToString >= "20020601") _
                                    And ((DR1.Item("tb1_HCD") >= 1 And DR1.Item("tb1_HCD") <= 299) Or (DR1.Item("tb1_HCD") = 999)), _
                                    GetWarekiYM(HIdukeWA(DR1.Item("tb1_TUKI"), -3, "M")).Substring(5, 4), _
                                    GetWarekiYM(HIdukeWA(DR1.Item("tb1_TUKI"), -2, "M")).Substring(5, 4))

                    '負担区分
                    cmb = cmb & IIf((DR1.Item("tb1_HCD") >= "001" And DR1.Item("tb1_HCD") <= "887"), _
                                    Refer("保険者マスタ", "DIV", "TCD=" & DR1.Item("tb1_TCD") & " and " & "HCD" & "=" & DR1.Item("tb1_HCD")), _
                                    " ")

                    '高額療養費給付申請期間区分
                    cmb = cmb & "             "

                    '支給事由
                    cmb = cmb & "             "
                    '高額療養費支給額計
                    cmb = cmb & "        "

                    '31
                    cmb = cmb & IIf(DR1.Item("tb1_G0C031") >= 0, _
                                    "0" & Math.Abs(Decimal.Parse(DR1.Item("tb1_G0C031"))).ToString("000000000000").ToString, _
                                    "-" & Math.Abs(Decimal.Parse(DR1.Item("tb1_G0C031"))).ToString("000000000000").ToString)

                    '32
                    cmb = cmb & IIf(DR1.Item("tb1_G0C032") >= 0, _
                                    "0" & Math.Abs(Decimal.Parse(DR1.Item("tb1_G0C032"))).ToString("000000000000").ToString, _
                                    "-" & Math.Abs(Decimal.Parse(DR1.Item("tb1_G0C032"))).ToString("000000000000").ToString)

                    '33
                    cmb = cmb & IIf(DR1.Item("tb1_G0C033") >= 0, _
                                    "0" & Math.Abs(Decimal.Parse(DR1.Item("tb1_G0C033"))).ToString("000000000000").ToString, _
                                    "-" & Math.Abs(Decimal.Parse(DR1.Item("tb1_G0C033"))).ToString("000000000000").ToString)

                    '34
                    cmb = cmb & IIf(DR1.Item("tb1_G0C034") >= 0, _
                                    "0" & Math.Abs(Decimal.Parse(DR1.Item("tb1_G0C034"))).ToString("000000000000").ToString, _
                                    "-" & Math.Abs(Decimal.Parse(DR1.Item("tb1_G0C034"))).ToString("000000000000").ToString)

                    '35
                    cmb = cmb & IIf(DR1.Item("tb1_G0C035") >= 0, _
                                    "0" & Math.Abs(Decimal.Parse(DR1.Item("tb1_G0C035"))).ToString("000000000000").ToString, _
                                    "-" & Math.Abs(Decimal.Parse(DR1.Item("tb1_G0C035"))).ToString("000000000000").ToString)
                    '36
                    cmb = cmb & IIf(DR1.Item("tb1_G0C036") >= 0, _
                                    "0" & Math.Abs(Decimal.Parse(DR1.Item("tb1_G0C036"))).ToString("000000000000").ToString, _
                                    "-" & Math.Abs(Decimal.Parse(DR1.Item("tb1_G0C036"))).ToString("000000000000").ToString)
                    '37
                    cmb = cmb & IIf(DR1.Item("tb1_G0C037") >= 0, _
                                    "0" & Math.Abs(Decimal.Parse(DR1.Item("tb1_G0C037"))).ToString("000000000000").ToString, _
                                    "-" & Math.Abs(Decimal.Parse(DR1.Item("tb1_G0C037"))).ToString("000000000000").ToString)
                    '38
                    cmb = cmb & IIf(DR1.Item("tb1_G0C038") >= 0, _
                                    "0" & Math.Abs(Decimal.Parse(DR1.Item("tb1_G0C038"))).ToString("000000000000").ToString, _
                                    "-" & Math.Abs(Decimal.Parse(DR1.Item("tb1_G0C038"))).ToString("000000000000").ToString)
                    '39
                    cmb = cmb & IIf(DR1.Item("tb1_G0C039") >= 0, _
                                    "0" & Math.Abs(Decimal.Parse(DR1.Item("tb1_G0C039"))).ToString("000000000000").ToString, _
                                    "-" & Math.Abs(Decimal.Parse(DR1.Item("tb1_G0C039"))).ToString("000000000000").ToString)
                    '40
                    cmb = cmb & IIf(DR1.Item("tb1_G0C040") >= 0, _
                                    "0" & Math.Abs(Decimal.Parse(DR1.Item("tb1_G0C040"))).ToString("000000000000").ToString, _
                                    "-" & Math.Abs(Decimal.Parse(DR1.Item("tb1_G0C040"))).ToString("000000000000").ToString)
                    '41
                    cmb = cmb & IIf(DR1.Item("tb1_G0C041") >= 0, _
                                    "0" & Math.Abs(Decimal.Parse(DR1.Item("tb1_G0C041"))).ToString("000000000000").ToString, _
                                    "-" & Math.Abs(Decimal.Parse(DR1.Item("tb1_G0C041"))).ToString("000000000000").ToString)
                    '42
                    cmb = cmb & IIf(DR1.Item("tb1_G0C042") >= 0, _
                                    "0" & Math.Abs(Decimal.Parse(DR1.Item("tb1_G0C042"))).ToString("000000000000").ToString, _
                                    "-" & Math.Abs(Decimal.Parse(DR1.Item("tb1_G0C042"))).ToString("000000000000").ToString)
                    '43
                    cmb = cmb & IIf(DR1.Item("tb1_G0C043") >= 0, _
                                    "0" & Math.Abs(Decimal.Parse(DR1.Item("tb1_G0C043"))).ToString("000000000000").ToString, _
                                    "-" & Math.Abs(Decimal.Parse(DR1.Item("tb1_G0C043"))).ToString("000000000000").ToString)
                    '44
                    cmb = cmb & IIf(DR1.Item("tb1_G0C044") >= 0, _
                                    "0" & Math.Abs(Decimal.Parse(DR1.Item("tb1_G0C044"))).ToString("000000000000").ToString, _
                                    "-" & Math.Abs(Decimal.Parse(DR1.Item("tb1_G0C044"))).ToString("000000000000").ToString)
                    '45
                    cmb = cmb & IIf(DR1.Item("tb1_G0C045") >= 0, _
                                    "0" & Math.Abs(Decimal.Parse(DR1.Item("tb1_G0C045"))).ToString("000000000000").ToString, _
                                    "-" & Math.Abs(Decimal.Parse(DR1.Item("tb1_G0C045"))).ToString("000000000000").ToString)

                    'sort key
                    If IsDBNull(startdate) Then
                        keys1(DCNT) = startnen.ToString("yyyy")
                    Else
                        keys1(DCNT) = startdate.ToString("yyyy")
                    End If

                    ' keys2 groups rows by HCD: 0 → "2C1", 999 → "2C2", 888 → "2C3", and any other
                    ' value such as 27 → "2C4".
                    keys2(DCNT) = IIf(DR1.Item("tb1_HCD") = 0, "2C1", IIf(DR1.Item("tb1_HCD") = 999, "2C2", IIf(DR1.Item("tb1_HCD") = 888, "2C3", "2C4")))
                    ' keys3 and keys4 use the same padding as the record's TCD and HCD fields, so
                    ' sorting on them matches what the record shows.
                    keys3(DCNT) = Integer.Parse(DR1.Item("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(cHCD).ToString("000").ToString
                    ' keys5 repeats the constant "03" written into the record.
                    keys5(DCNT) = "03"

                    '配列データセット
                    ary(DCNT) = cmb
                End While
            End If
        Catch ex As Exception
            ' The message is prefixed with the method name and the original exception is kept as
            ' the inner exception. Rows stored before the failure stay in the arrays, and DCNT may
            ' already point to a slot whose ary entry was not set.
            Throw New Exception("DGCOS03 " + ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finished or threw.
            If DR1 IsNot Nothing Then
                DR1.Dispose()
            End If
        End Try

        ' True is also returned when the query matched no rows.
        DGCOS03 = True

    End Function

    ''' <summary>
    ''' Returns True only for a non-null string that is not empty after trimming and contains only
    ''' the characters 0–9. For example, "013" and " 13 " are accepted, while "1a", "  " and
    ''' full-width digits are rejected.
    ''' </summary>
    Private Shared Function IsDigits(ByVal value As String) As Boolean
        If value Is Nothing Then Return False
        Dim v As String = value.Trim()
        If v.Length = 0 Then Return False
        For Each c As Char In v
            If c < "0"c OrElse c > "9"c Then Return False
        Next
        Return True
    End Function

End Class
End Namespace
