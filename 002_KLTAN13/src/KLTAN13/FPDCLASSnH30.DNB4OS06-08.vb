' Builds fixed-width "B4" text records for a range of years, one for each qualifying NENB4 row,
' and appends each record to the class-level array ary. It also fills the matching key arrays
' keys1 to keys5. Each of the three functions runs the same query and writes the same layout; they
' differ only in the two-digit code ("06", "07" or "08") written after "B4" and stored in keys5.
' All three share the counter DCNT and the arrays, so calling them in turn builds one combined
' list, and calling one twice appends its records twice. Each function returns True when it
' finishes, and any error reaches the caller as an exception whose message is prefixed with the
' function name.
Option Strict Off
Imports System
Imports System.Data.SqlClient
Imports System.Math
Imports Microsoft.VisualBasic


Namespace KLTAN13
Partial Public Class FPDCLASSnH30

#Region "JIK_1B4"

    ''' <summary>
    ''' Appends one record for each qualifying row, using code 06. If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ is empty, every
    ''' insurer of the given prefecture is covered; otherwise only that insurer is. A query with no
    ''' rows still returns True and leaves the arrays unchanged.
    ''' </summary>
    Function DNB4OS06(ByVal g開始年度 As String,
                       ByVal g終了年度 As String,
                       ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                       ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim buf As String = ""
        Dim s_NENDO As Date
        Dim d_NENDO As Date

        ' The year bounds are placed inside quoted SQL literals, so each single quote is doubled
        ' to keep the value inside its literal.
        g開始年度 = Replace(g開始年度, "'", "''")
        g終了年度 = Replace(g終了年度, "'", "''")
        ' TCD is placed in the SQL unquoted. A value that does not parse as Long becomes NULL, and
        ' because TCD=NULL is never true in SQL, the query then returns no rows instead of
        ' failing.
        If Not Long.TryParse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, Nothing) Then gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = "NULL"
        ' An empty value means no insurer filter. A non-numeric value becomes NULL, which is not
        ' empty, so the second branch runs and matches nothing.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <> "" AndAlso Not Long.TryParse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, Nothing) Then gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "NULL"

        sql = "select "
        sql += " tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.TUKI As tb1_TUKI"
        sql += " from NENB4 as tb1 "
        ' Both branches require the row to exist in 保険者マスタ for the same TCD and HCD, to have N_FPD
        ' equal to 1 in 報告マスタ, and to have an HCD outside 901 to 914. A missing 報告マスタ row yields
        ' NULL, which excludes the row. The Else branch only adds the HCD equality.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql += " where " _
                & " tb1.NENDO between '" & g開始年度 & "' and '" & g終了年度 & "'" _
                & "   and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString _
                & " and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " _
                & " tb1.HCD and TCD=tb1.TCD) " _
                & " and " _
                & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                & " and  " _
                & " HCD=tb1.HCD)=1" _
                & " and " _
                & " (" _
                & "tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and " _
                & "tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and " _
                & "tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and " _
                & "tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and " _
                & "tb1.HCD<>'913' and tb1.HCD<>'914'" _
                & ")"
        Else
            sql += " where " _
                & " tb1.NENDO between '" & g開始年度 & "' and '" & g終了年度 & "'" _
                & "   and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString _
                & "   and   tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString _
                & " and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " _
                & " tb1.HCD and TCD=tb1.TCD) " _
                & " and " _
                & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                & " and  " _
                & " HCD=tb1.HCD)=1" _
                & " and " _
                & " (" _
                & "tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and " _
                & "tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and " _
                & "tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and " _
                & "tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and " _
                & "tb1.HCD<>'913' and tb1.HCD<>'914'" _
                & ") "
        End If

        ' This False is never returned: the normal path ends in Return True, and errors leave
        ' through the rethrow in the Catch block.
        DNB4OS06 = False

        Try

            ' The reader is assigned inside Try so that Finally can dispose it even when reading a
            ' row fails.
            dr = db.ExecuteSql2(sql, -1)

            If dr.HasRows Then

                Do Until Not dr.Read

                    ' s_NENDO is reset for each row so that a TUKI value from the previous row
                    ' cannot carry over into this row's key year.
                    s_NENDO = New Date(0)
                    If Not IsDBNull(dr("tb1_TUKI")) Then
                        s_NENDO = dr("tb1_TUKI")
                    End If
                    ' NENDO needs no DBNull check, because the BETWEEN condition already excludes
                    ' rows whose NENDO is null.
                    d_NENDO = dr("tb1_NENDO")

                    ' The old code is looked up by TCD and HCD. A result of "0" or ""
                    ' means no mapping, and the current HCD is kept.
                    Dim w_hcd_05 As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    If w_hcd_05 = "0" Then
                        w_hcd_05 = ""
                    End If
                    ' IIf evaluates both arguments, so the row's HCD is always read; only the
                    ' choice between the two values depends on the lookup. For example, HCD 123
                    ' with OLDHCD 45 gives new_HCD 45.
                    Dim new_HCD As String = IIf(w_hcd_05 <> "", w_hcd_05, dr("tb1_HCD"))

                    ' DCNT is class-level state shared with the other two functions. It is
                    ' incremented before use, so this row lands in the slot just after whatever
                    ' earlier calls stored.
                    DCNT += 1

                    ' All seven arrays are resized together so that one index ties a record to its
                    ' keys. keys0 is resized but not written here, so its new slot keeps Nothing.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    'レコード区分１
                    buf = ""

                    '請求年度
                    buf += GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    '請求月
                    Dim o_seikyu_tuki As String = "0000"
                    ' The month field is a constant 0000 rather than TUKI. The two characters
                    ' appended just before it come from index 5 of GetWareki's text for NENDO, and
                    ' Substring throws ArgumentOutOfRangeException if that text is shorter than 7
                    ' characters.
                    buf += o_seikyu_tuki

                    '都道府県番号
                    Dim o_todouhuken_num As String = Int32.Parse(dr("tb1_TCD")).ToString("00").ToString
                    ' The format "00" pads to at least two digits (TCD 5 gives 05) but never
                    ' truncates. A three-digit value would widen the record and shift every later
                    ' field.
                    buf += o_todouhuken_num

                    '保険者番号
                    Dim o_hoken_num As String = Int32.Parse(new_HCD).ToString("000").ToString
                    ' The insurer field uses the mapped code: HCD 123 with OLDHCD 45 is written as
                    ' 045. A non-numeric OLDHCD makes Int32.Parse throw, which ends the call
                    ' through the Catch block. Records already appended in this call remain in the
                    ' arrays.
                    buf += o_hoken_num

                    'レコード区分２　医科(B4)
                    buf += "B4"

                    '処理年月　予約
                    buf += "06"

                    'データ種別
                    buf += "2"

                    '作成年月日　予約
                    Dim now_DATE As Date = Date.Today
                    ' The creation date is today's local date in yyMMdd form, so the same data
                    ' produces different records on different days.
                    buf += now_DATE.ToString("yyMMdd").ToString
                    '副保降圧
                    buf += "0000"

                    'レコード数
                    Dim num As Double
                    Dim rec_flg = "0"
                    ' For HCD 0, 888 or 999 the count is 0; otherwise it is the DIV value from
                    ' 保険者マスタ for the row's own HCD, not the mapped one. Because IIf is an ordinary
                    ' function, Refer is called for every row, including the three special codes.
                    ' Adding 0.0 turns its result into a Double.
                    num = IIf(dr("tb1_HCD") = 0 Or dr("tb1_HCD") = 888 Or dr("tb1_HCD") = 999, 0, Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0.0)
                    ' The count field has no fixed width: ToString("0") writes DIV 3 as 3 and DIV
                    ' 12 as 12. With a one-character count, the record is 256 characters: 26
                    ' before the count, then 34 blanks and 195 zeros after it.
                    buf += IIf(dr("tb1_HCD") = 0 Or dr("tb1_HCD") = 888 Or dr("tb1_HCD") = 999, rec_flg, num.ToString("0").ToString)

                    '分割送付番号　予約
                    buf += "             "
                    '一連束送付番号　予約
                    buf += "             "
                    '予約
                    buf += "        "

                    '保険者数
                    buf += "0000000000000"
                    '入院＋入院外-調剤以外の受診者数
                    buf += "0000000000000"
                    '入院件数
                    buf += "0000000000000"
                    '　（再掲）在宅件数
                    buf += "0000000000000"
                    '入院外件数　医科（診療所）
                    buf += "0000000000000"
                    '　（再掲）在宅件数
                    buf += "0000000000000"
                    '入院外件数　歯科
                    buf += "0000000000000"
                    '　（再掲）在宅件数
                    buf += "0000000000000"
                    '調剤件数　医科（入院外）
                    buf += "0000000000000"
                    '　（再掲）在宅件数
                    buf += "0000000000000"
                    '調剤件数　医科（入院）
                    buf += "0000000000000"
                    '　（再掲）在宅件数
                    buf += "0000000000000"
                    '調剤件数　歯科　外来
                    buf += "0000000000000"
                    '入院外件数　歯科
                    buf += "0000000000000"
                    ' This is the fifteenth 13-digit zero block, closing the record with 195 zero
                    ' characters in total. This code fills in none of these counts.
                    buf += "0000000000000"

                    'キー
                    If s_NENDO = #12:00:00 AM# Then
                        ' With TUKI null, the key year comes from NENDO. Both are read from each
                        ' row, so every record in this call gets its own row's keys1.
                        keys1(DCNT) = d_NENDO.ToString("yyyy")
                    Else
                        ' When TUKI is present it decides the key year. That year can differ from
                        ' the year written into the record, which always comes from NENDO.
                        keys1(DCNT) = s_NENDO.ToString("yyyy")
                    End If
                    ' keys2 is the constant 224, and keys5 repeats the 06 written into the record.
                    ' keys3 and keys4 repeat the padded TCD field and the mapped HCD field, so the
                    ' keys always agree with the record text.
                    keys2(DCNT) = "224"
                    keys3(DCNT) = Int32.Parse(dr("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Int32.Parse(new_HCD).ToString("000").ToString
                    keys5(DCNT) = "06"

                    'テキスト出力
                    '出力データ退避
                    ary(DCNT) = buf

                Loop
            End If

        Catch ex As Exception
            ' The function name is prefixed to the message and the original exception is kept as
            ' InnerException, so the caller can tell which of the three builders failed.
            Throw New Exception("DNB4OS06 " & ex.Message, ex)
        Finally
            ' This runs on both success and failure. dr is still Nothing if ExecuteSql2 itself
            ' threw.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        Return True

    End Function

    ''' <summary>
    ''' This is the same query and record layout as DNB4OS06; only the code 07 written after B4 and
    ''' stored in keys5 differs. Any change to the filter or layout in one function must be repeated
    ''' in all three.
    ''' </summary>
    Function DNB4OS07(ByVal g開始年度 As String,
                       ByVal g終了年度 As String,
                       ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                       ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim buf As String = ""
        Dim s_NENDO As Date
        Dim d_NENDO As Date

        g開始年度 = Replace(g開始年度, "'", "''")
        g終了年度 = Replace(g終了年度, "'", "''")
        ' Long.TryParse also accepts surrounding whitespace and a leading sign, so values such as
        ' " 13" or "-1" pass the check and go into the SQL exactly as given.
        If Not Long.TryParse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, Nothing) Then gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = "NULL"
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <> "" AndAlso Not Long.TryParse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, Nothing) Then gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "NULL"

        sql = "select "
        sql += " tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.TUKI As tb1_TUKI"
        sql += " from NENB4 as tb1 "
        ' The query has no ORDER BY, so the database decides the row order, and that order becomes
        ' the order of the entries added to ary.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql += " where " _
                & " tb1.NENDO between '" & g開始年度 & "' and '" & g終了年度 & "'" _
                & "   and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString _
                & " and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " _
                & " tb1.HCD and TCD=tb1.TCD) " _
                & " and " _
                & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                & " and  " _
                & " HCD=tb1.HCD)=1" _
                & " and " _
                & " (" _
                & "tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and " _
                & "tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and " _
                & "tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and " _
                & "tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and " _
                & "tb1.HCD<>'913' and tb1.HCD<>'914'" _
                & ")"
        Else
            sql += " where " _
                & " tb1.NENDO between '" & g開始年度 & "' and '" & g終了年度 & "'" _
                & "   and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString _
                & "   and   tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString _
                & " and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " _
                & " tb1.HCD and TCD=tb1.TCD) " _
                & " and " _
                & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                & " and  " _
                & " HCD=tb1.HCD)=1" _
                & " and " _
                & " (" _
                & "tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and " _
                & "tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and " _
                & "tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and " _
                & "tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and " _
                & "tb1.HCD<>'913' and tb1.HCD<>'914'" _
                & ") "
        End If

        DNB4OS07 = False

        Try

            dr = db.ExecuteSql2(sql, -1)

            If dr.HasRows Then

                ' Each pass advances the reader by one row and the loop stops after the last row.
                ' HasRows only skips the loop when the result is empty.
                Do Until Not dr.Read

                    s_NENDO = New Date(0)
                    If Not IsDBNull(dr("tb1_TUKI")) Then
                        s_NENDO = dr("tb1_TUKI")
                    End If
                    d_NENDO = dr("tb1_NENDO")

                    ' The Refer condition is built from the row's raw TCD and HCD values, which
                    ' are placed in it unquoted.
                    Dim w_hcd_07 As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    If w_hcd_07 = "0" Then
                        w_hcd_07 = ""
                    End If
                    Dim new_HCD As String = IIf(w_hcd_07 <> "", w_hcd_07, dr("tb1_HCD"))

                    ' DCNT is never reset here, so calling DNB4OS07 twice for the same range
                    ' appends a second copy of every record and its keys.
                    DCNT += 1

                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    'レコード区分１
                    buf = ""

                    '請求年度
                    buf += GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    '請求月
                    Dim o_seikyu_tuki As String = "0000"
                    buf += o_seikyu_tuki

                    '都道府県番号
                    Dim o_todouhuken_num As String = Int32.Parse(dr("tb1_TCD")).ToString("00").ToString
                    buf += o_todouhuken_num

                    '保険者番号
                    Dim o_hoken_num As String = Int32.Parse(new_HCD).ToString("000").ToString
                    buf += o_hoken_num

                    'レコード区分２　医科(B4)
                    buf += "B4"

                    '処理年月　予約
                    buf += "07"

                    'データ種別
                    buf += "2"

                    '作成年月日　予約
                    Dim now_DATE As Date = Date.Today
                    buf += now_DATE.ToString("yyMMdd").ToString
                    '副保降圧
                    buf += "0000"

                    'レコード数
                    Dim num As Double
                    Dim rec_flg = "0"
                    ' Unlike the insurer field, the special-code test and the DIV lookup both use
                    ' the unmapped tb1_HCD.
                    num = IIf(dr("tb1_HCD") = 0 Or dr("tb1_HCD") = 888 Or dr("tb1_HCD") = 999, 0, Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0.0)
                    buf += IIf(dr("tb1_HCD") = 0 Or dr("tb1_HCD") = 888 Or dr("tb1_HCD") = 999, rec_flg, num.ToString("0").ToString)

                    '分割送付番号　予約
                    buf += "             "
                    '一連束送付番号　予約
                    buf += "             "
                    '予約
                    buf += "        "

                    '保険者数
                    buf += "0000000000000"
                    '入院＋入院外-調剤以外の受診者数
                    buf += "0000000000000"
                    '入院件数
                    buf += "0000000000000"
                    '　（再掲）在宅件数
                    buf += "0000000000000"
                    '入院外件数　医科（診療所）
                    buf += "0000000000000"
                    '　（再掲）在宅件数
                    buf += "0000000000000"
                    '入院外件数　歯科
                    buf += "0000000000000"
                    '　（再掲）在宅件数
                    buf += "0000000000000"
                    '調剤件数　医科（入院外）
                    buf += "0000000000000"
                    '　（再掲）在宅件数
                    buf += "0000000000000"
                    '調剤件数　医科（入院）
                    buf += "0000000000000"
                    '　（再掲）在宅件数
                    buf += "0000000000000"
                    '調剤件数　歯科　外来
                    buf += "0000000000000"
                    '入院外件数　歯科
                    buf += "0000000000000"
                    buf += "0000000000000"

                    'キー
                    If s_NENDO = #12:00:00 AM# Then
                        ' New Date(0) and the literal #12:00:00 AM# are both midnight on 1 January
                        ' of year 1, so the branch above detects the reset value set at the start
                        ' of the row.
                        keys1(DCNT) = d_NENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = s_NENDO.ToString("yyyy")
                    End If
                    keys2(DCNT) = "224"
                    keys3(DCNT) = Int32.Parse(dr("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Int32.Parse(new_HCD).ToString("000").ToString
                    ' keys5 must match the code written after B4 so that the key describes the
                    ' record stored at the same index.
                    keys5(DCNT) = "07"

                    'テキスト出力
                    '出力データ退避
                    ary(DCNT) = buf

                Loop
            End If

        Catch ex As Exception
            ' The wrapped message starts with DNB4OS07, and the original exception stays available
            ' as InnerException.
            Throw New Exception("DNB4OS07 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        Return True

    End Function

    ''' <summary>
    ''' This is identical to DNB4OS07 except for the code 08 in the record and in keys5. Because
    ''' DCNT carries over between calls, running 06, 07 and 08 in that order leaves their records in
    ''' that order within ary.
    ''' </summary>
    Function DNB4OS08(ByVal g開始年度 As String,
                       ByVal g終了年度 As String,
                       ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                       ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim buf As String = ""
        Dim s_NENDO As Date
        Dim d_NENDO As Date

        ' Only the year bounds are quoted in the SQL, so only they need quote doubling. A value
        ' like 20'1 becomes 20''1 and stays inside its literal.
        g開始年度 = Replace(g開始年度, "'", "''")
        g終了年度 = Replace(g終了年度, "'", "''")
        If Not Long.TryParse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, Nothing) Then gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = "NULL"
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <> "" AndAlso Not Long.TryParse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, Nothing) Then gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "NULL"

        sql = "select "
        sql += " tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.TUKI As tb1_TUKI"
        sql += " from NENB4 as tb1 "
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql += " where " _
                & " tb1.NENDO between '" & g開始年度 & "' and '" & g終了年度 & "'" _
                & "   and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString _
                & " and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " _
                & " tb1.HCD and TCD=tb1.TCD) " _
                & " and " _
                & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                & " and  " _
                & " HCD=tb1.HCD)=1" _
                & " and " _
                & " (" _
                & "tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and " _
                & "tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and " _
                & "tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and " _
                & "tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and " _
                & "tb1.HCD<>'913' and tb1.HCD<>'914'" _
                & ")"
        Else
            sql += " where " _
                & " tb1.NENDO between '" & g開始年度 & "' and '" & g終了年度 & "'" _
                & "   and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString _
                & "   and   tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString _
                & " and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " _
                & " tb1.HCD and TCD=tb1.TCD) " _
                & " and " _
                & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                & " and  " _
                & " HCD=tb1.HCD)=1" _
                & " and " _
                & " (" _
                & "tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and " _
                & "tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and " _
                & "tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and " _
                & "tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and " _
                & "tb1.HCD<>'913' and tb1.HCD<>'914'" _
                & ") "
        End If

        DNB4OS08 = False

        Try

            ' ExecuteSql2 returns an open reader, and this function disposes it in Finally.
            dr = db.ExecuteSql2(sql, -1)

            If dr.HasRows Then

                Do Until Not dr.Read

                    s_NENDO = New Date(0)
                    If Not IsDBNull(dr("tb1_TUKI")) Then
                        s_NENDO = dr("tb1_TUKI")
                    End If
                    d_NENDO = dr("tb1_NENDO")

                    Dim w_hcd_05 As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    If w_hcd_05 = "0" Then
                        w_hcd_05 = ""
                    End If
                    Dim new_HCD As String = IIf(w_hcd_05 <> "", w_hcd_05, dr("tb1_HCD"))

                    ' Each row reallocates and copies all seven arrays, so the cost of adding a
                    ' row grows with the number of records already held.
                    DCNT += 1

                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    'レコード区分１
                    buf = ""

                    '請求年度
                    buf += GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    '請求月
                    Dim o_seikyu_tuki As String = "0000"
                    buf += o_seikyu_tuki

                    '都道府県番号
                    Dim o_todouhuken_num As String = Int32.Parse(dr("tb1_TCD")).ToString("00").ToString
                    buf += o_todouhuken_num

                    '保険者番号
                    Dim o_hoken_num As String = Int32.Parse(new_HCD).ToString("000").ToString
                    buf += o_hoken_num

                    'レコード区分２　医科(B4)
                    buf += "B4"

                    '処理年月　予約
                    buf += "08"

                    'データ種別
                    buf += "2"

                    '作成年月日　予約
                    Dim now_DATE As Date = Date.Today
                    buf += now_DATE.ToString("yyMMdd").ToString
                    '副保降圧
                    buf += "0000"

                    'レコード数
                    Dim num As Double
                    Dim rec_flg = "0"
                    num = IIf(dr("tb1_HCD") = 0 Or dr("tb1_HCD") = 888 Or dr("tb1_HCD") = 999, 0, Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0.0)
                    ' When HCD is 0, 888 or 999, rec_flg supplies a single 0 character in place of
                    ' the DIV count.
                    buf += IIf(dr("tb1_HCD") = 0 Or dr("tb1_HCD") = 888 Or dr("tb1_HCD") = 999, rec_flg, num.ToString("0").ToString)

                    '分割送付番号　予約
                    buf += "             "
                    '一連束送付番号　予約
                    buf += "             "
                    '予約
                    buf += "        "

                    '保険者数
                    buf += "0000000000000"
                    '入院＋入院外-調剤以外の受診者数
                    buf += "0000000000000"
                    '入院件数
                    buf += "0000000000000"
                    '　（再掲）在宅件数
                    buf += "0000000000000"
                    '入院外件数　医科（診療所）
                    buf += "0000000000000"
                    '　（再掲）在宅件数
                    buf += "0000000000000"
                    '入院外件数　歯科
                    buf += "0000000000000"
                    '　（再掲）在宅件数
                    buf += "0000000000000"
                    '調剤件数　医科（入院外）
                    buf += "0000000000000"
                    '　（再掲）在宅件数
                    buf += "0000000000000"
                    '調剤件数　医科（入院）
                    buf += "0000000000000"
                    '　（再掲）在宅件数
                    buf += "0000000000000"
                    '調剤件数　歯科　外来
                    buf += "0000000000000"
                    '入院外件数　歯科
                    buf += "0000000000000"
                    buf += "0000000000000"

                    'キー
                    If s_NENDO = #12:00:00 AM# Then
                        ' keys1 is a four-digit yyyy year, while the record's year field is two
                        ' characters taken from GetWareki, so the two need not match as text.
                        keys1(DCNT) = d_NENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = s_NENDO.ToString("yyyy")
                    End If
                    keys2(DCNT) = "224"
                    keys3(DCNT) = Int32.Parse(dr("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Int32.Parse(new_HCD).ToString("000").ToString
                    ' The 08 here and the 08 written after B4 must be changed together.
                    keys5(DCNT) = "08"

                    'テキスト出力
                    '出力データ退避
                    ary(DCNT) = buf

                Loop
            End If

        Catch ex As Exception
            ' The same wrapping as in the other two functions, with the name DNB4OS08 at the front
            ' of the message.
            Throw New Exception("DNB4OS08 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        ' True is returned even when no row matched. Whether records were added shows only in DCNT
        ' having grown.
        Return True

    End Function

#End Region

End Class
End Namespace
