' Builds fixed-width output records from the 別表N年 table and fills a 別表US worksheet from in-memory
' rows. The three FDNNOS methods run the same filtered query on 別表N年. Each turns every row into
' one record string and appends it to the shared arrays ary and keys0–keys5, growing them with the
' shared counter DCNT, so successive calls accumulate rows in call order. They differ in their
' two-character data code (08, 09, 10) and in whether two amount columns are filled. FDNUIS01
' instead scans the SRTWK rows and copies matching ones into 別表US, which it resets first. Each
' method wraps any failure in an exception prefixed with its own name and otherwise returns True.
Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class FPDCLASSnH30
    '別表Ｎ,別表US


    '別表N年（連結）
    Public Function FDNNOS083(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' reader is declared before the Try so the Finally block can dispose it, and stays Nothing
        ' if ExecuteSql2 fails before assignment.
        Dim reader As OdbcDataReader = Nothing
        Dim sqlstr As String = ""
        Dim strstr As String = ""

        ' nDate holds the current row's NENDO and supplies the year stored in keys1.
        Dim nDate As DateTime = Nothing

        sqlstr = "select "

        ' The tb1_ aliases are the names the loop reads back. N_106A and N_107A supply the only
        ' amounts that can be non-zero in this method's records.
        sqlstr += " tb1.NENDO as tb1_NENDO"
        sqlstr += ",tb1.TCD as tb1_TCD"
        sqlstr += ",tb1.HCD as tb1_HCD"
        sqlstr += ",tb1.区分 as tb1_区分"
        sqlstr += ",tb1.N_106A as tb1_N_106A"
        sqlstr += ",tb1.N_107A as tb1_N_107A"

        sqlstr += " from 別表N年 as tb1 "

        ' Both branches keep rows whose NENDO lies between the two bounds inclusive, whose HCD
        ' exists in 保険者マスタ, and whose HCD is not one of 901–914. Single quotes in the bounds are
        ' doubled so they stay inside the string literals.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sqlstr += " where " _
                    & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' and  " _
                 & " EXISTS(SELECT  HCD  FROM  保険者マスタ  WHERE  HCD  =   tb1.HCD) and " _
                    & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' A non-empty insurer number adds an exact HCD match. Val reads only the leading
            ' numeric part, so "012" becomes tb1.HCD=12, and text that does not start with a digit
            ' becomes 0.
            sqlstr += " where " _
                   & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' and  " _
                & " EXISTS(SELECT  HCD  FROM  保険者マスタ  WHERE  HCD  =   tb1.HCD)  " _
                & " and  " _
                & " tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & " and " _
                   & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        ' The prefecture filter is appended after either branch, again through Val, so it narrows
        ' both the all-insurer and the single-insurer query.
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            sqlstr += " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        ' The result is set to False first, but a failure leaves through the Catch as an
        ' exception, so callers see either True or an exception.
        FDNNOS083 = False

        Try
            reader = db.ExecuteSql2(sqlstr, -1)
            ' HasRows guards the loop, so an empty result adds nothing and leaves DCNT unchanged.
            If reader.HasRows = True Then
                Do Until reader.Read = False
                    '変数に値取得 
                    nDate = CType(reader("tb1_NENDO"), DateTime)
                    ' DCNT is shared across calls: each row takes the next index, and ReDim
                    ' Preserve regrows every array to that bound so earlier entries survive. keys0
                    ' is resized alongside so all seven arrays keep the same upper bound, though
                    ' it gets no value here.
                    DCNT += 1
                    '処理制御するファイル名作成
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    strstr = ""
                    ' The header starts with two characters taken from offset 5 of GetWarekiYM's
                    ' result, then "0000", TCD as two digits and HCD as three. For TCD 13 and HCD
                    ' 5 this continues "0000", "13", "005".
                    strstr += GetWarekiYM(Date.Parse(CType(reader("tb1_NENDO"), String))).Substring(5, 2)
                    strstr += "0000"
                    strstr += Integer.Parse(CType(reader("tb1_TCD"), String)).ToString("00")
                    strstr += Integer.Parse(CType(reader("tb1_HCD"), String)).ToString("000")
                    ' 区分 values 2–5 give "N2"…"N5". Any other value, including 0, gives "N ", so
                    ' the field stays two characters wide.
                    strstr += If(reader("tb1_区分") = 2, "N2", If(reader("tb1_区分") = 3, "N3", If(reader("tb1_区分") = 4, "N4", If(reader("tb1_区分") = 5, "N5", "N "))))
                    ' Data code 08, which must match keys5 below.
                    strstr += "08"
                    strstr += "2"
                    ' Today's date is written as yyMMdd, so the same row yields a different record
                    ' on another run date. The parts up to and including the "0000" after it total
                    ' 26 characters.
                    strstr += DateTime.Today.ToString("yyMMdd")
                    strstr += "0000"

                    ' Only HCD values from 001 to 887 look up DIV in 保険者マスタ by TCD and HCD; others
                    ' get a single space. The lookup result is appended as returned, so its length
                    ' shifts every later field.
                    strstr += If(reader("tb1_HCD") >= "001" And reader("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & reader("tb1_TCD") & " AND " & "HCD" & "=" & reader("tb1_HCD")), " ")
                    ' Three blank fields of 13, 13 and 8 characters, 34 spaces in all.
                    strstr += "             "
                    strstr += "             "
                    strstr += "        "

                    ' Amounts are written only when 区分 is 0; other values get thirteen zeros. Each
                    ' amount is a sign character ("0" for zero or positive, "-" for negative) plus
                    ' the absolute value in 12 digits. For example, -1234 becomes "-000000001234"
                    ' and 1234 becomes "0000000001234".
                    strstr += If(reader("tb1_区分") <> 0, "0000000000000", If(reader("tb1_N_106A") >= 0, "0" & Math.Abs(Decimal.Parse(CType(reader("tb1_N_106A"), String))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(CType(reader("tb1_N_106A"), String))).ToString("000000000000")))
                    strstr += If(reader("tb1_区分") <> 0, "0000000000000", If(reader("tb1_N_107A") >= 0, "0" & Math.Abs(Decimal.Parse(CType(reader("tb1_N_107A"), String))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(CType(reader("tb1_N_107A"), String))).ToString("000000000000")))
                    ' The remaining thirteen 13-character amount fields are zero, giving fifteen
                    ' amount fields in total.
                    strstr += "0000000000000"
                    strstr += "0000000000000"
                    strstr += "0000000000000"
                    strstr += "0000000000000"
                    strstr += "0000000000000"
                    strstr += "0000000000000"
                    strstr += "0000000000000"
                    strstr += "0000000000000"
                    strstr += "0000000000000"
                    strstr += "0000000000000"
                    strstr += "0000000000000"
                    strstr += "0000000000000"
                    strstr += "0000000000000"

                    ' These keys sit parallel to ary: the NENDO year; 区分 as 4N2–4N5, or 4N0 for
                    ' any other value; TCD and HCD padded as in the record; and the data code.
                    keys1(DCNT) = nDate.ToString("yyyy")
                    keys2(DCNT) = If(reader("tb1_区分") = 2, "4N2", If(reader("tb1_区分") = 3, "4N3", If(reader("tb1_区分") = 4, "4N4", If(reader("tb1_区分") = 5, "4N5", "4N0"))))
                    keys3(DCNT) = Integer.Parse(CType(reader("tb1_TCD"), String)).ToString("00")
                    keys4(DCNT) = Integer.Parse(CType(reader("tb1_HCD"), String)).ToString("000")
                    keys5(DCNT) = "08"

                    ' ary and keys1–keys5 share the index DCNT, so they must stay in step for
                    ' anything that reads them together.
                    ary(DCNT) = strstr
                Loop
            End If

        Catch e As Exception
            ' The original exception is kept as InnerException, and the method name is prefixed to
            ' its message.
            Throw New Exception("FDNNOS083 " & e.Message, e)
        Finally
            ' Runs on both success and failure, so the reader is closed before any exception
            ' propagates.
            If reader IsNot Nothing Then reader.Dispose()
        End Try

        FDNNOS083 = True
    End Function
    '**************************************
    '　別表Ｎ年（都道府県）
    '**************************************
    Public Function FDNNOS092(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim reader As OdbcDataReader = Nothing
        Dim sqlstr As String = ""
        Dim strstr As String = ""

        ' Runs the same query and filters as FDNNOS083 but omits the amount columns, which these
        ' records never use.
        sqlstr = "select "

        sqlstr += " tb1.NENDO as tb1_NENDO"
        sqlstr += ",tb1.TCD as tb1_TCD"
        sqlstr += ",tb1.HCD as tb1_HCD"
        sqlstr += ",tb1.区分 as tb1_区分"

        sqlstr += " from 別表N年 as tb1 "

        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sqlstr += " where " _
                    & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' and  " _
                 & " EXISTS(SELECT  HCD  FROM  保険者マスタ  WHERE  HCD  =   tb1.HCD) and " _
                    & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            sqlstr += " where " _
                   & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' and  " _
                & " EXISTS(SELECT  HCD  FROM  保険者マスタ  WHERE  HCD  =   tb1.HCD)  " _
                & " and  " _
                & " tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & " and " _
                   & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            sqlstr += " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        FDNNOS092 = False

        Try
            reader = db.ExecuteSql2(sqlstr, -1)
            If reader.HasRows = True Then
                Do Until reader.Read = False
                    '変数に値取得 
                    Dim nDate As DateTime = CType(reader("tb1_NENDO"), DateTime)

                    ' Appends to the same shared arrays and DCNT as FDNNOS083, so calling several
                    ' of these methods builds one combined list.
                    DCNT += 1
                    '処理制御するファイル名作成
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    strstr = ""
                    strstr += GetWarekiYM(Date.Parse(CType(reader("tb1_NENDO"), String))).Substring(5, 2)
                    strstr += "0000"
                    strstr += Integer.Parse(CType(reader("tb1_TCD"), String)).ToString("00")
                    strstr += Integer.Parse(CType(reader("tb1_HCD"), String)).ToString("000")
                    strstr += If(reader("tb1_区分") = 2, "N2", If(reader("tb1_区分") = 3, "N3", If(reader("tb1_区分") = 4, "N4", If(reader("tb1_区分") = 5, "N5", "N "))))
                    ' Data code 09, matched by keys5 below; the rest of the header follows
                    ' FDNNOS083.
                    strstr += "09"
                    strstr += "2"
                    strstr += DateTime.Today.ToString("yyMMdd")
                    strstr += "0000"

                    strstr += If(reader("tb1_HCD") >= "001" And reader("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & reader("tb1_TCD") & " AND " & "HCD" & "=" & reader("tb1_HCD")), " ")

                    strstr += "             "
                    strstr += "             "
                    strstr += "        "

                    ' All fifteen amount fields are zero here, whatever the value of 区分.
                    strstr += "0000000000000"
                    strstr += "0000000000000"
                    strstr += "0000000000000"
                    strstr += "0000000000000"
                    strstr += "0000000000000"
                    strstr += "0000000000000"
                    strstr += "0000000000000"
                    strstr += "0000000000000"
                    strstr += "0000000000000"
                    strstr += "0000000000000"
                    strstr += "0000000000000"
                    strstr += "0000000000000"
                    strstr += "0000000000000"
                    strstr += "0000000000000"
                    strstr += "0000000000000"

                    keys1(DCNT) = nDate.ToString("yyyy")
                    ' 区分 maps to the same sort-key values as in FDNNOS083, so records from both
                    ' methods order together.
                    keys2(DCNT) = If(reader("tb1_区分") = 2, "4N2", If(reader("tb1_区分") = 3, "4N3", If(reader("tb1_区分") = 4, "4N4", If(reader("tb1_区分") = 5, "4N5", "4N0"))))
                    keys3(DCNT) = Integer.Parse(CType(reader("tb1_TCD"), String)).ToString("00")
                    keys4(DCNT) = Integer.Parse(CType(reader("tb1_HCD"), String)).ToString("000")
                    keys5(DCNT) = "09"

                    ary(DCNT) = strstr
                Loop
            End If

        Catch e As Exception
            ' The method name is prefixed to the message and the original is kept as
            ' InnerException.
            Throw New Exception("FDNNOS092 " & e.Message, e)
        Finally
            If reader IsNot Nothing Then reader.Dispose()
        End Try

        FDNNOS092 = True
    End Function
    '**************************************
    '　別表Ｎ年（保険者）
    '**************************************
    Public Function FDNNOS102(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim reader As OdbcDataReader = Nothing
        Dim sqlstr As String = ""
        Dim strstr As String = ""

        ' Runs the same query as FDNNOS092; only the data code differs.
        sqlstr = "select "

        sqlstr += " tb1.NENDO as tb1_NENDO"
        sqlstr += ",tb1.TCD as tb1_TCD"
        sqlstr += ",tb1.HCD as tb1_HCD"
        sqlstr += ",tb1.区分 as tb1_区分"

        sqlstr += " from 別表N年 as tb1 "

        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sqlstr += " where " _
                    & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' and  " _
                 & " EXISTS(SELECT  HCD  FROM  保険者マスタ  WHERE  HCD  =   tb1.HCD) and " _
                    & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            sqlstr += " where " _
                   & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' and  " _
                 & " EXISTS(SELECT  HCD  FROM  保険者マスタ  WHERE  HCD  =   tb1.HCD)  " _
                & " and  " _
                & " tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & " and " _
                 & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            sqlstr += " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        FDNNOS102 = False

        Try
            reader = db.ExecuteSql2(sqlstr, -1)
            If reader.HasRows = True Then
                Do Until reader.Read = False
                    '変数に値取得 
                    Dim nDate As DateTime = CType(reader("tb1_NENDO"), DateTime)

                    DCNT += 1
                    '処理制御するファイル名作成
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    strstr = ""
                    strstr += GetWarekiYM(Date.Parse(CType(reader("tb1_NENDO"), String))).Substring(5, 2)
                    strstr += "0000"
                    strstr += Integer.Parse(CType(reader("tb1_TCD"), String)).ToString("00")
                    strstr += Integer.Parse(CType(reader("tb1_HCD"), String)).ToString("000")
                    strstr += If(reader("tb1_区分") = 2, "N2", If(reader("tb1_区分") = 3, "N3", If(reader("tb1_区分") = 4, "N4", If(reader("tb1_区分") = 5, "N5", "N "))))
                    ' Data code 10; keys5 stores the same value.
                    strstr += "10"
                    strstr += "2"
                    strstr += DateTime.Today.ToString("yyMMdd")
                    strstr += "0000"

                    strstr += If(reader("tb1_HCD") >= "001" And reader("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & reader("tb1_TCD") & " and " & "HCD" & "=" & reader("tb1_HCD")), " ")

                    strstr += "             "
                    strstr += "             "
                    strstr += "        "

                    ' As in FDNNOS092, every amount field is zero.
                    strstr += "0000000000000"
                    strstr += "0000000000000"
                    strstr += "0000000000000"
                    strstr += "0000000000000"
                    strstr += "0000000000000"
                    strstr += "0000000000000"
                    strstr += "0000000000000"
                    strstr += "0000000000000"
                    strstr += "0000000000000"
                    strstr += "0000000000000"
                    strstr += "0000000000000"
                    strstr += "0000000000000"
                    strstr += "0000000000000"
                    strstr += "0000000000000"
                    strstr += "0000000000000"

                    keys1(DCNT) = nDate.ToString("yyyy")
                    keys2(DCNT) = If(reader("tb1_区分") = 2, "4N2", If(reader("tb1_区分") = 3, "4N3", If(reader("tb1_区分") = 4, "4N4", If(reader("tb1_区分") = 5, "4N5", "4N0"))))
                    keys3(DCNT) = Integer.Parse(CType(reader("tb1_TCD"), String)).ToString("00")
                    keys4(DCNT) = Integer.Parse(CType(reader("tb1_HCD"), String)).ToString("000")
                    keys5(DCNT) = "10"

                    ary(DCNT) = strstr
                Loop
            End If

        Catch e As Exception
            ' The method name is prefixed to the message and the original is kept as
            ' InnerException.
            Throw New Exception("FDNNOS102 " & e.Message, e)
        Finally
            If reader IsNot Nothing Then reader.Dispose()
        End Try

        FDNNOS102 = True
    End Function

    '**************************************
    '　別表US１（都道府県首長部局）
    '**************************************
    Public Function FDNUIS01(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        ' These values are compared with SRTWK columns 4 and 5, not with the numeric codes in
        ' columns 2 and 3; only rows holding "U " and "01" there are copied.
        Dim TCD As String = "U "
        Dim HCD As String = "01"

        Dim rCnt As Integer = 0

        ' ReDim without Preserve discards any earlier 別表US contents. The new array has one row for
        ' each SRTWK row scanned and 261 columns.
        ReDim 別表US(inBufCnt1, 260)

        FDNUIS01 = False
        Try

            ' Scans SRTWK rows 0 through inBufCnt1 inclusive, so inBufCnt1 must not exceed SRTWK's
            ' first bound.
            For i As Integer = 0 To inBufCnt1
                If TCD = SRTWK(i, 4) And HCD = SRTWK(i, 5) Then
                    ' Only rows that DSPFLG accepts reach the date check. Dates are compared as
                    ' yyyyMMdd strings, which sort like the dates themselves because the width is
                    ' fixed. The range is inclusive: with bounds 2019/04/01 and 2020/03/31, a row
                    ' dated 2020/03/31 is kept. The empty Then branch skips rows outside the
                    ' range.
                    If DSPFLG(SRTWK, i) Then
                        '年度指定より小さい又は大きい場合は対象外と判断する。
                        If (Date.Parse(SRTWK(i, 29)).ToString("yyyyMMdd") < Date.Parse(g開始年度).ToString("yyyyMMdd") _
                            Or Date.Parse(SRTWK(i, 29)).ToString("yyyyMMdd") > Date.Parse(g終了年度).ToString("yyyyMMdd")) Then
                        Else
                            ' Column 29 is both the filter date and the source of the year in the
                            ' key built below.
                            Dim ymd As Date = CType(SRTWK(i, 29), Date)
                            ' Column 6 joins the year, this six-zero item number, the raw SRTWK
                            ' columns 2 and 3 (unpadded, unlike columns 2 and 3 of 別表US) and "00".
                            ' Columns 7–11 take SRTWK columns 13–17 as 12-digit zero-padded
                            ' numbers, so "1234" becomes "000000001234".
                            Dim 項番 As String = "000000"

                            '帳票出力するデータを保持する
                            別表US(rCnt, 0) = SRTWK(i, 29)
                            別表US(rCnt, 1) = ""
                            別表US(rCnt, 2) = Integer.Parse(SRTWK(i, 2)).ToString("00") 'TCD
                            別表US(rCnt, 3) = Integer.Parse(SRTWK(i, 3)).ToString("000") 'HCD
                            別表US(rCnt, 4) = "00" 'データ区分
                            別表US(rCnt, 5) = "0" 'WK
                            別表US(rCnt, 63) = "0" 'WK
                            別表US(rCnt, 6) = ymd.ToString("yyyy") & 項番 & SRTWK(i, 2) & SRTWK(i, 3) & "00"
                            別表US(rCnt, 7) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")
                            別表US(rCnt, 8) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")
                            別表US(rCnt, 9) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")
                            別表US(rCnt, 10) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")
                            別表US(rCnt, 11) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")
                            ' rCnt advances only for copied rows, so matches fill 別表US from row 0
                            ' without gaps, and later rows keep their default values.
                            rCnt += 1
                        End If
                    End If
                End If
            Next

        Catch e As Exception
            ' No reader is opened here, so no Finally is needed; errors are wrapped with the
            ' method name.
            Throw New Exception("FDNUIS01 " & e.Message, e)
        End Try
        FDNUIS01 = True
    End Function

End Class
End Namespace
