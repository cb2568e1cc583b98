' Builds fixed-width text records of types 17 and 18 from the NENB県 table and appends each record,
' with its key values, to arrays shared across the partial class. Each method builds a filtered
' SELECT and reads it through db.ExecuteSql2. For every row it increments DCNT and grows ary and
' keys0 to keys5 so their upper bound is DCNT, which means records from successive calls pile up
' in call order. Both methods write the same header and then fifteen 13-character amount fields;
' they differ only in which columns fill those fields.
Option Strict Off
Option Explicit On

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Record type 17 fills two of its fifteen amount fields, from N0B244 and N0B245; the other
    ''' thirteen are fixed zeros.
    ''' </summary>
    Function DNBOSK17(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        '介護給付費（その他）　     NENBX.tsv   17
        Dim dbread As System.Data.Odbc.OdbcDataReader = Nothing
        Dim StrSql As String = ""
        Dim buf As String
        Dim wxym As Date
        buf = ""
        'データの取得
        StrSql = "select "
        StrSql += " tb1.NENDO as tb1_NENDO"
        StrSql += ",tb1.TCD as tb1_TCD"
        StrSql += ",tb1.N0B244 as tb1_N0B244"
        StrSql += ",tb1.N0B245 as tb1_N0B245"
        StrSql += ",tb1.TUKI As tb1_TUKI"
        StrSql += " from NENB県 as tb1 "
        ' An empty insurer number takes every insurer of the prefecture; otherwise the extra HCD
        ' condition limits rows to one insurer. In both branches the year bounds are quoted with
        ' single quotes doubled, and the codes pass through Val and CLng so only a number reaches
        ' the SQL (e.g. "13abc" becomes 13, and text with no leading digits becomes 0). A row is
        ' kept only if its insurer exists in 保険者マスタ and 報告マスタ has N_FPD=1 for it.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            StrSql &= " where " &
        " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
        "  and " &
        "  tb1.TCD=" & CLng(Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)).ToString() & "" &
         " and " &
         "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
         " and " &
         "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " &
               " and " &
               "  HCD=tb1.HCD)=1"
        Else
            StrSql &= " where " &
                   " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
            "  and " &
            "  tb1.TCD=" & CLng(Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)).ToString() & "" &
                "   and " &
                   "  tb1.HCD=" & CLng(Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)).ToString() & "" &
         " and " &
         "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
         " and " &
         "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " &
               " and " &
               "  HCD=tb1.HCD)=1 "
        End If
        ' The result is set to False here, but the method ends with Return True and errors leave
        ' through the rethrow, so any normal return yields True.
        DNBOSK17 = False
        Try
            ' The reader obtained here is disposed in the Finally block whether reading finishes
            ' or throws.
            dbread = db.ExecuteSql2(StrSql, -1)
            If dbread.HasRows = True Then
                While dbread.Read
                    ' wxym is reset for each row, so a NULL TUKI leaves it at the default date and
                    ' does not carry over the previous row's month; the year test further down
                    ' depends on this.
                    wxym = New DateTime
                    If IsDBNull(dbread("tb1_TUKI")) = False Then
                        wxym = CDate(dbread("tb1_TUKI"))
                    End If
                    Dim key As Date = dbread("tb1_NENDO")
                    ' The insurer code written to the record and to keys4 is the fixed 777, not
                    ' the row's HCD, so when several insurers of one prefecture match, each row
                    ' still yields its own record and all of them carry 777.
                    Dim HCD As String = "777"
                    ' DCNT is incremented before the arrays are resized, so each new record lands
                    ' at the new upper bound and Preserve keeps the earlier entries.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    buf = ""
                    '和暦年略称
                    buf += GetWareki(dbread("tb1_NENDO")).Substring(5, 2)
                    buf &= "0000"
                    buf = buf & Integer.Parse(CStr(dbread("tb1_TCD"))).ToString("00").ToString
                    buf &= "777"
                    'CS   "B "
                    buf &= "B "
                    buf &= "17"
                    buf &= "2"
                    '作成日付
                    buf = buf & Date.Today.ToString("yyMMdd").ToString
                    buf &= "0000"
                    'レコード種類 
                    buf &= "0"
                    ' Thirty-four blanks (13+13+8) follow the record-kind digit before the amount
                    ' fields begin.
                    buf &= "             "
                    buf &= "             "
                    buf &= "        "

                    ' Three zero amount fields come before the two data fields.
                    buf &= "0000000000000"
                    buf &= "0000000000000"
                    buf &= "0000000000000"

                    ' Each amount field is 13 characters: a sign character (0 for zero or
                    ' positive, - for negative) and then the absolute value padded to 12 digits.
                    ' For example, 1234 becomes 0000000001234 and -1234 becomes -000000001234. IIf
                    ' evaluates both branches, so the value is parsed for both whatever its sign.
                    buf = buf & IIf(dbread("tb1_N0B244") >= 0, "0" & Math.Abs(Decimal.Parse(dbread("tb1_N0B244"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dbread("tb1_N0B244"))).ToString("000000000000"))
                    buf = buf & IIf(dbread("tb1_N0B245") >= 0, "0" & Math.Abs(Decimal.Parse(dbread("tb1_N0B245"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dbread("tb1_N0B245"))).ToString("000000000000"))

                    ' Ten more zero fields bring the record to fifteen amount fields.
                    buf &= "0000000000000"
                    buf &= "0000000000000"
                    buf &= "0000000000000"
                    buf &= "0000000000000"
                    buf &= "0000000000000"
                    buf &= "0000000000000"
                    buf &= "0000000000000"
                    buf &= "0000000000000"
                    buf &= "0000000000000"
                    buf &= "0000000000000"
                    ' TUKI and NENDO are taken from each row, so every row from this call
                    ' gets its own year key. New DateTime(0) equals the default New DateTime, so
                    ' this test detects that TUKI was NULL and falls back to the NENDO year.
                    If wxym = New DateTime(0) Then
                        keys1(DCNT) = key.ToString("yyyy")
                    Else
                        keys1(DCNT) = wxym.ToString("yyyy")
                    End If
                    ' keys2 to keys5 hold the fixed 124, the two-digit prefecture, the three-digit
                    ' insurer code 777 and the record type; keys0 is resized but not assigned
                    ' here.
                    keys2(DCNT) = "124"
                    keys3(DCNT) = Integer.Parse(CStr(dbread("tb1_TCD"))).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(HCD).ToString("000").ToString()
                    keys5(DCNT) = "17"
                    ary(DCNT) = buf
                End While
            End If
        Catch ex As Exception
            ' Any failure, including a failed parse of a row value, is rethrown with the method
            ' name in front and the original kept as the inner exception. Counter increments and
            ' records appended before the failure stay in the shared arrays.
            Throw New Exception("DNBOSK17 " & ex.Message, ex)
        Finally
            If dbread IsNot Nothing Then dbread.Dispose()
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Record type 18 fills twelve of its fifteen amount fields, from N0B256, N0B257, N0B260 and
    ''' N0B262 to N0B270; the three slots between them are fixed zeros.
    ''' </summary>
    Function DNBOSK18(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        '（その他市町村分） NENBX.tsv   18

        Dim dbread As System.Data.Odbc.OdbcDataReader = Nothing
        Dim StrSql As String = ""
        Dim buf As String
        Dim wxym As Date
        buf = ""
        'データの取得
        StrSql = "select "
        StrSql += " tb1.NENDO as tb1_NENDO"
        StrSql += ",tb1.TCD as tb1_TCD"
        StrSql += ",tb1.N0B256 as tb1_N0B256"
        StrSql += ",tb1.N0B257 as tb1_N0B257"
        StrSql += ",tb1.N0B260 as tb1_N0B260"
        StrSql += ",tb1.N0B262 as tb1_N0B262"
        StrSql += ",tb1.N0B263 as tb1_N0B263"
        StrSql += ",tb1.N0B264 as tb1_N0B264"
        StrSql += ",tb1.N0B265 as tb1_N0B265"
        StrSql += ",tb1.N0B266 as tb1_N0B266"
        StrSql += ",tb1.N0B267 as tb1_N0B267"
        StrSql += ",tb1.N0B268 as tb1_N0B268"
        StrSql += ",tb1.N0B269 as tb1_N0B269"
        StrSql += ",tb1.N0B270 as tb1_N0B270"
        StrSql += ",tb1.TUKI As tb1_TUKI"
        StrSql += " from NENB県 as tb1 "
        ' The filter is the same as in DNBOSK17: a year range, a numeric prefecture code, an
        ' optional numeric insurer code, and the 保険者マスタ and 報告マスタ checks.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            StrSql &= " where " &
        " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
        "  and " &
        "  tb1.TCD=" & CLng(Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)).ToString() & "" &
         " and " &
         "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
         " and " &
         "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " &
               " and " &
               "  HCD=tb1.HCD)=1"
        Else
            StrSql &= " where " &
                   " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
            "  and " &
            "  tb1.TCD=" & CLng(Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)).ToString() & "" &
                "   and " &
                   "  tb1.HCD=" & CLng(Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)).ToString() & "" &
         " and " &
         "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
         " and " &
         "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " &
               " and " &
               "  HCD=tb1.HCD)=1 "
        End If
        DNBOSK18 = False
        Try
            dbread = db.ExecuteSql2(StrSql, -1)
            If dbread.HasRows = True Then
                While dbread.Read
                    wxym = New DateTime
                    If IsDBNull(dbread("tb1_TUKI")) = False Then
                        wxym = CDate(dbread("tb1_TUKI"))
                    End If
                    Dim key As Date = dbread("tb1_NENDO")
                    ' As in DNBOSK17, the fixed 777 replaces the row's insurer code in both the
                    ' record and keys4.
                    Dim HCD As String = "777"
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    buf = ""
                    '和暦年略称
                    buf += GetWareki(dbread("tb1_NENDO")).Substring(5, 2)
                    buf &= "0000"
                    buf = buf & Integer.Parse(CStr(dbread("tb1_TCD"))).ToString("00").ToString
                    buf &= "777"
                    'CS   "B "
                    buf &= "B "
                    ' The header matches DNBOSK17 except that the record type is 18.
                    buf &= "18"
                    buf &= "2"
                    '作成日付
                    buf = buf & Date.Today.ToString("yyMMdd").ToString
                    buf &= "0000"
                    'レコード種類 
                    buf &= "0"
                    buf &= "             "
                    buf &= "             "
                    buf &= "        "
                    ' For zero or positive values, N0B256 is formatted straight to 13 digits
                    ' rather than a 0 prefix plus 12. For example, 500 gives 0000000000500 either
                    ' way, so the field stays 13 characters wide.
                    buf = buf & IIf(dbread("tb1_N0B256") >= 0, Math.Abs(Decimal.Parse(dbread("tb1_N0B256"))).ToString("0000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbread("tb1_N0B256"))).ToString("000000000000"))
                    buf = buf & IIf(dbread("tb1_N0B257") >= 0, "0" & Math.Abs(Decimal.Parse(dbread("tb1_N0B257"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dbread("tb1_N0B257"))).ToString("000000000000"))
                    ' These two zero fields sit between N0B257 and N0B260, and the one below sits
                    ' between N0B260 and N0B262, keeping each amount at its fixed position.
                    buf &= "0000000000000"
                    buf &= "0000000000000"
                    buf = buf & IIf(dbread("tb1_N0B260") >= 0, "0" & Math.Abs(Decimal.Parse(dbread("tb1_N0B260"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dbread("tb1_N0B260"))).ToString("000000000000"))
                    buf &= "0000000000000"
                    buf = buf & IIf(dbread("tb1_N0B262") >= 0, "0" & Math.Abs(Decimal.Parse(dbread("tb1_N0B262"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dbread("tb1_N0B262"))).ToString("000000000000"))
                    buf = buf & IIf(dbread("tb1_N0B263") >= 0, "0" & Math.Abs(Decimal.Parse(dbread("tb1_N0B263"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dbread("tb1_N0B263"))).ToString("000000000000"))
                    buf = buf & IIf(dbread("tb1_N0B264") >= 0, "0" & Math.Abs(Decimal.Parse(dbread("tb1_N0B264"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dbread("tb1_N0B264"))).ToString("000000000000"))
                    buf = buf & IIf(dbread("tb1_N0B265") >= 0, "0" & Math.Abs(Decimal.Parse(dbread("tb1_N0B265"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dbread("tb1_N0B265"))).ToString("000000000000"))
                    buf = buf & IIf(dbread("tb1_N0B266") >= 0, "0" & Math.Abs(Decimal.Parse(dbread("tb1_N0B266"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dbread("tb1_N0B266"))).ToString("000000000000"))
                    buf = buf & IIf(dbread("tb1_N0B267") >= 0, "0" & Math.Abs(Decimal.Parse(dbread("tb1_N0B267"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dbread("tb1_N0B267"))).ToString("000000000000"))
                    buf = buf & IIf(dbread("tb1_N0B268") >= 0, "0" & Math.Abs(Decimal.Parse(dbread("tb1_N0B268"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dbread("tb1_N0B268"))).ToString("000000000000"))
                    buf = buf & IIf(dbread("tb1_N0B269") >= 0, "0" & Math.Abs(Decimal.Parse(dbread("tb1_N0B269"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dbread("tb1_N0B269"))).ToString("000000000000"))
                    buf = buf & IIf(dbread("tb1_N0B270") >= 0, "0" & Math.Abs(Decimal.Parse(dbread("tb1_N0B270"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dbread("tb1_N0B270"))).ToString("000000000000"))


                    ' The year key comes from TUKI when present and from NENDO otherwise, as in
                    ' DNBOSK17.
                    If wxym = New DateTime(0) Then
                        keys1(DCNT) = key.ToString("yyyy")
                    Else
                        keys1(DCNT) = wxym.ToString("yyyy")
                    End If
                    keys2(DCNT) = "124"
                    keys3(DCNT) = Integer.Parse(CStr(dbread("tb1_TCD"))).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(HCD).ToString("000").ToString()
                    ' keys5 records type 18, so entries from this method can be told apart from
                    ' type 17 entries in the shared arrays.
                    keys5(DCNT) = "18"
                    ary(DCNT) = buf
                End While
            End If
        Catch ex As Exception
            ' Failure handling matches DNBOSK17: the exception is rethrown with the method name,
            ' and partial appends stay in place.
            Throw New Exception("DNBOSK18 " & ex.Message, ex)
        Finally
            If dbread IsNot Nothing Then dbread.Dispose()
        End Try
        Return True
    End Function
End Class
End Namespace
