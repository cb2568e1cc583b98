' Both functions read GETUB02 rows for a month range and one TCD, optionally narrowed to one HCD.
' They keep only rows whose HCD exists in 保険者マスタ and whose 報告マスタ G_FPD is 1, drop HCD codes 901
' through 914 and any NENDO before a fixed cutoff, and turn each remaining row into one
' fixed-layout text record. Each record is appended to the class-level arrays ary and keys0 to
' keys5 at index DCNT, which is incremented before use, so repeated calls add to earlier results
' instead of replacing them. DGBOS23 writes the four G0B331 to G0B334 amounts into the record,
' while DGBOS24 selects no amounts and writes zero fields in their place.
Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Builds one record per matching row for form number 23. gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ must parse as Integer,
    ''' and gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ must be empty or parse as Integer. The month strings are quoted in the SQL
    ''' with their single quotes doubled.
    ''' </summary>
    Function DGBOS23(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim reader As Odbc.OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim w_column_1統計用 As String = ""

        ' The tb1_ aliases are the names the reader lookups below use, so renaming a column here
        ' means renaming it at each reader(...) call too.
        SQL = "select "
        SQL = SQL & " tb1.NENDO as tb1_NENDO"
        SQL = SQL & ",tb1.TUKI as tb1_TUKI"
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.G0B331 as tb1_G0B331"
        SQL = SQL & ",tb1.G0B332 as tb1_G0B332"
        SQL = SQL & ",tb1.G0B333 as tb1_G0B333"
        SQL = SQL & ",tb1.G0B334 as tb1_G0B334"


        SQL = SQL & " from GETUB02 as tb1 "

        Dim wNum As Integer
        ' Only whether the parse succeeds matters, and wNum is discarded. The codes are pasted
        ' unquoted into the SQL, so this check keeps them numeric. The check runs before the Try,
        ' so its ArgumentException does not get the "DGBOS23 " prefix added by the catch.
        If Not Integer.TryParse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, wNum) OrElse (gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <> "" AndAlso Not Integer.TryParse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, wNum)) Then
            Throw New ArgumentException("DGBOS23 invalid code")
        End If

        ' An empty insurer code selects every HCD under the TCD. The two branches differ only by
        ' the tb1.HCD filter, so any other condition must be changed in both.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' The scalar subquery reads G_FPD from 報告マスタ for the same TCD and HCD, and a row is
            ' kept only when that value is 1. The excluded HCD values are compared as quoted
            ' strings.
            SQL = SQL & " where " _
                & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " _
                & "  and " _
                & "  tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " " _
                & "and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and " _
                & "  (select G_FPD from 報告マスタ where  TCD=tb1.TCD  " _
                & " and   HCD=tb1.HCD)=1 " _
                & "and " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') " _
                & "  and tb1.NENDO >= '2018/01/01'"


        Else
            SQL = SQL & " where " _
                & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " _
                & "  and " _
                & "  tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "  " _
                & " and " _
                & "  tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " " _
                & "and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and " _
                & "  (select G_FPD from 報告マスタ where  TCD=tb1.TCD  " _
                & " and   HCD=tb1.HCD)=1 " _
                & "and " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') " _
                & "  and tb1.NENDO >= '2018/01/01'"

        End If

        ' Any failure leaves through the rethrow in the catch, so whenever the function returns,
        ' it returns True.
        Dim ret As Boolean = False
        Try

            reader = db.ExecuteSql2(SQL)

            ' An empty result set leaves DCNT and every array untouched.
            If reader.HasRows = False Then

            Else
                Do While reader.Read = True

                    ' TUKI and NENDO are converted to Date implicitly. Their years drive keys1 and
                    ' keys2 below.
                    Dim w提出年月 As Date = reader("tb1_TUKI")
                    Dim w年度 As Date = reader("tb1_NENDO")

                    Dim w旧保険者番号 As String
                    ' Refer is called with 保険者マスタ, OLDHCD and a condition built from this row's
                    ' TCD and HCD. A result of "0" is treated as no old number. For example,
                    ' OLDHCD "0" with HCD "123" gives w保険者番号 "123", and OLDHCD "45" gives "45".
                    w旧保険者番号 = Refer("保険者マスタ", "OLDHCD", "TCD=" & reader("tb1_TCD") & " and " & "HCD=" & reader("tb1_HCD"))

                    If w旧保険者番号 = "0" Then
                        w旧保険者番号 = ""
                    End If

                    Dim w保険者番号 As String = IIf(w旧保険者番号 <> "", w旧保険者番号, reader("tb1_HCD"))

                    'voにセットする
                    DCNT = DCNT + 1

                    ' All seven arrays are grown to DCNT+1 elements, so index DCNT is valid. They
                    ' are resized together so the same index refers to one record in each. keys0
                    ' is resized here along with the others.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    '共通項目を作成
                    w_column_1統計用 = ""
                    ' The record is built by concatenation, so each piece's width fixes the
                    ' offsets of every later field. The Substring calls take 2 characters from
                    ' offset 5 of GetWareki's result and 4 from offset 5 of GetWarekiYM's result.
                    ' A shorter returned string throws, and the catch reports it with the method
                    ' prefix.
                    w_column_1統計用 = w_column_1統計用 & GetWareki(reader("tb1_NENDO")).Substring(5, 2)
                    w_column_1統計用 = w_column_1統計用 & GetWarekiYM(reader("tb1_TUKI")).Substring(5, 4)
                    ' TCD is padded to two digits and the insurer number to three. For example, 7
                    ' becomes "07" and 45 becomes "045".
                    w_column_1統計用 = w_column_1統計用 & Integer.Parse(reader("tb1_TCD")).ToString("00").ToString
                    w_column_1統計用 = w_column_1統計用 & Integer.Parse(w保険者番号).ToString("000").ToString
                    w_column_1統計用 = w_column_1統計用 & "B "
                    w_column_1統計用 = w_column_1統計用 & "23"
                    w_column_1統計用 = w_column_1統計用 & "1"  '1：交換情報  2: 個人情報
                    ' Today's date as yyMMdd adds six characters, so the same data produces a
                    ' different record on a different day.
                    w_column_1統計用 = w_column_1統計用 & Date.Today.ToString("yyMMdd").ToString
                    w_column_1統計用 = w_column_1統計用 & GetWarekiYM(reader("tb1_TUKI")).Substring(5, 4)
                    ' The range test compares HCD as strings, so "050" falls inside "001" to
                    ' "887". IIf evaluates both branches, so Refer is called for every row even
                    ' when a single space is the value used.
                    w_column_1統計用 = w_column_1統計用 & IIf(reader("tb1_HCD") >= "001" And reader("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & reader("tb1_TCD") & " and " & "HCD" & "=" & reader("tb1_HCD")), " ")
                    ' The three blank literals add 34 spaces of padding.
                    w_column_1統計用 = w_column_1統計用 & "             "
                    w_column_1統計用 = w_column_1統計用 & "             "
                    w_column_1統計用 = w_column_1統計用 & "        "

                    ' Each amount becomes 13 characters: "0" or "-" for the sign, then the
                    ' absolute value zero-padded to 12 digits. For example, -1234 gives
                    ' "-000000001234" and 56 gives "0000000000056". Adding 0 forces a numeric
                    ' value before the comparison. A magnitude of 10^12 or more produces a longer
                    ' field.
                    w_column_1統計用 = w_column_1統計用 & IIf((reader("tb1_G0B331") + 0) >= 0, "0" + Math.Abs(Decimal.Parse(reader("tb1_G0B331") + 0)).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(reader("tb1_G0B331") + 0)).ToString("000000000000").ToString)
                    w_column_1統計用 = w_column_1統計用 & IIf((reader("tb1_G0B332") + 0) >= 0, "0" + Math.Abs(Decimal.Parse(reader("tb1_G0B332") + 0)).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(reader("tb1_G0B332") + 0)).ToString("000000000000").ToString)
                    w_column_1統計用 = w_column_1統計用 & IIf((reader("tb1_G0B333") + 0) >= 0, "0" + Math.Abs(Decimal.Parse(reader("tb1_G0B333") + 0)).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(reader("tb1_G0B333") + 0)).ToString("000000000000").ToString)
                    w_column_1統計用 = w_column_1統計用 & IIf((reader("tb1_G0B334") + 0) >= 0, "0" + Math.Abs(Decimal.Parse(reader("tb1_G0B334") + 0)).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(reader("tb1_G0B334") + 0)).ToString("000000000000").ToString)

                    ' Eleven zero-filled 13-character fields follow the four amounts, for 15
                    ' amount slots in all, the same count DGBOS24 writes as zeros.
                    w_column_1統計用 = w_column_1統計用 & "0000000000000"
                    w_column_1統計用 = w_column_1統計用 & "0000000000000"
                    w_column_1統計用 = w_column_1統計用 & "0000000000000"
                    w_column_1統計用 = w_column_1統計用 & "0000000000000"
                    w_column_1統計用 = w_column_1統計用 & "0000000000000"
                    w_column_1統計用 = w_column_1統計用 & "0000000000000"
                    w_column_1統計用 = w_column_1統計用 & "0000000000000"
                    w_column_1統計用 = w_column_1統計用 & "0000000000000"
                    w_column_1統計用 = w_column_1統計用 & "0000000000000"
                    w_column_1統計用 = w_column_1統計用 & "0000000000000"
                    w_column_1統計用 = w_column_1統計用 & "0000000000000"

                    ' In practice keys1 holds the four-digit year of TUKI, and the NENDO year is
                    ' used only when the IsDBNull test is true.
                    If IsDBNull(w提出年月) Then '2020/02/13 add
                        keys1(DCNT) = w年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = w提出年月.ToString("yyyy")
                    End If

                    ' The prefix is "1" when TUKI's month is 04 or 05 and its year differs from
                    ' NENDO's year, and "2" otherwise. The suffix comes from the row's own HCD,
                    ' not the old number: B1 for 0, B2 for 999, B3 for 888, and B4 for anything
                    ' else. For example, a TUKI in month 05 with a NENDO year one lower and HCD
                    ' 888 gives "1B3", while month 06 gives "2B3".
                    keys2(DCNT) = IIf((w提出年月.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or w提出年月.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And w年度.ToString("yyyyMMdd").ToString.Substring(0, 4) <> w提出年月.ToString("yyyyMMdd").ToString.Substring(0, 4), IIf(reader("tb1_HCD") = 0, "1B1", IIf(reader("tb1_HCD") = 999, "1B2", IIf(reader("tb1_HCD") = 888, "1B3", "1B4"))), IIf(reader("tb1_HCD") = 0, "2B1", IIf(reader("tb1_HCD") = 999, "2B2", IIf(reader("tb1_HCD") = 888, "2B3", "2B4"))))
                    keys3(DCNT) = Integer.Parse(reader("tb1_TCD")).ToString("00").ToString
                    ' keys4 uses the old insurer number when one exists, so it matches the insurer
                    ' field inside the record rather than tb1_HCD.
                    keys4(DCNT) = Integer.Parse(w保険者番号).ToString("000").ToString
                    keys5(DCNT) = "23"
                    ' ary holds the full record, and keys1 to keys5 hold the values it is grouped
                    ' or sorted by under the same index.
                    ary(DCNT) = w_column_1統計用

                Loop

            End If
        Catch ex As Exception
            ' The original exception is kept as InnerException, and the method name is prefixed so
            ' the caller can tell which form failed.
            Throw New Exception("DGBOS23 " & ex.Message, ex)
        Finally
            ' The reader is disposed here whether the loop finishes or throws.
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
        End Try

        ret = True
        Return ret
    End Function

    ''' <summary>
    ''' Builds one record per matching row for form number 24. It uses the same filters, insurer
    ''' lookup and keys as DGBOS23, but selects no amount columns and fills all 15 amount slots with
    ''' zeros. The same input rules apply: gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ must be an integer, and gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ must
    ''' be empty or an integer.
    ''' </summary>
    Function DGBOS24(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim reader As Odbc.OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim w_column_1統計用 As String = ""

        SQL = "select "
        SQL = SQL & " tb1.NENDO as tb1_NENDO"
        SQL = SQL & ",tb1.TUKI as tb1_TUKI"
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"

        SQL = SQL & " from GETUB02 as tb1 "

        Dim wNum As Integer
        ' This check also runs outside the Try, so an invalid code raises a plain
        ' ArgumentException before any query.
        If Not Integer.TryParse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, wNum) OrElse (gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <> "" AndAlso Not Integer.TryParse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, wNum)) Then
            Throw New ArgumentException("DGBOS24 invalid code")
        End If

        ' The two WHERE branches must stay identical apart from the HCD filter, and must match
        ' DGBOS23's filters if both forms are meant to cover the same rows.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL = SQL & " where " _
                & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " _
                & "  and " _
                & "  tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " " _
                & "and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and " _
                & "  (select G_FPD from 報告マスタ where  TCD=tb1.TCD  " _
                & " and   HCD=tb1.HCD)=1 " _
                & "and " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') " _
                & "  and tb1.NENDO >= '2018/01/01'"


        Else
            SQL = SQL & " where " _
                & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " _
                & "  and " _
                & "  tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "  " _
                & " and " _
                & "  tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " " _
                & "and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and " _
                & "  (select G_FPD from 報告マスタ where  TCD=tb1.TCD  " _
                & " and   HCD=tb1.HCD)=1 " _
                & "and " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') " _
                & "  and tb1.NENDO >= '2018/01/01'"

        End If

        Dim ret As Boolean = False
        Try

            reader = db.ExecuteSql2(SQL)

            If reader.HasRows = False Then

            Else
                Do While reader.Read = True

                    Dim w提出年月 As Date = reader("tb1_TUKI")
                    Dim w年度 As Date = reader("tb1_NENDO")

                    Dim w旧保険者番号 As String
                    ' A result of "0" from the OLDHCD lookup means no old number, so the row's own
                    ' HCD is used in the record and in keys4.
                    w旧保険者番号 = Refer("保険者マスタ", "OLDHCD", "TCD=" & reader("tb1_TCD") & " and " & "HCD=" & reader("tb1_HCD"))

                    If w旧保険者番号 = "0" Then
                        w旧保険者番号 = ""
                    End If

                    Dim w保険者番号 As String = IIf(w旧保険者番号 <> "", w旧保険者番号, reader("tb1_HCD"))

                    'voにセットする
                    DCNT = DCNT + 1

                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    '共通項目を作成
                    w_column_1統計用 = ""
                    w_column_1統計用 = w_column_1統計用 & GetWareki(reader("tb1_NENDO")).Substring(5, 2)
                    w_column_1統計用 = w_column_1統計用 & GetWarekiYM(reader("tb1_TUKI")).Substring(5, 4)
                    w_column_1統計用 = w_column_1統計用 & Integer.Parse(reader("tb1_TCD")).ToString("00").ToString
                    w_column_1統計用 = w_column_1統計用 & Integer.Parse(w保険者番号).ToString("000").ToString
                    w_column_1統計用 = w_column_1統計用 & "B "
                    ' The form number here must match keys5 below, because both identify the
                    ' record as form 24.
                    w_column_1統計用 = w_column_1統計用 & "24"
                    w_column_1統計用 = w_column_1統計用 & "1" '1：交換情報  2: 個人情報
                    w_column_1統計用 = w_column_1統計用 & Date.Today.ToString("yyMMdd").ToString
                    w_column_1統計用 = w_column_1統計用 & GetWarekiYM(reader("tb1_TUKI")).Substring(5, 4)
                    w_column_1統計用 = w_column_1統計用 & IIf(reader("tb1_HCD") >= "001" And reader("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & reader("tb1_TCD") & " and " & "HCD" & "=" & reader("tb1_HCD")), " ")
                    w_column_1統計用 = w_column_1統計用 & "             "
                    w_column_1統計用 = w_column_1統計用 & "             "
                    w_column_1統計用 = w_column_1統計用 & "        "

                    ' These fifteen 13-character zero fields keep the record the same length as
                    ' DGBOS23's, which has 4 amount fields plus 11 zero fields.
                    w_column_1統計用 = w_column_1統計用 & "0000000000000"
                    w_column_1統計用 = w_column_1統計用 & "0000000000000"
                    w_column_1統計用 = w_column_1統計用 & "0000000000000"
                    w_column_1統計用 = w_column_1統計用 & "0000000000000"
                    w_column_1統計用 = w_column_1統計用 & "0000000000000"
                    w_column_1統計用 = w_column_1統計用 & "0000000000000"
                    w_column_1統計用 = w_column_1統計用 & "0000000000000"
                    w_column_1統計用 = w_column_1統計用 & "0000000000000"
                    w_column_1統計用 = w_column_1統計用 & "0000000000000"
                    w_column_1統計用 = w_column_1統計用 & "0000000000000"
                    w_column_1統計用 = w_column_1統計用 & "0000000000000"
                    w_column_1統計用 = w_column_1統計用 & "0000000000000"
                    w_column_1統計用 = w_column_1統計用 & "0000000000000"
                    w_column_1統計用 = w_column_1統計用 & "0000000000000"
                    w_column_1統計用 = w_column_1統計用 & "0000000000000"



                    If IsDBNull(w提出年月) Then '2020/02/13 add
                        keys1(DCNT) = w年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = w提出年月.ToString("yyyy")
                    End If

                    ' The classification is the same as in DGBOS23: month 04 or 05 with a year
                    ' different from NENDO's gives the "1" prefix, and the HCD value picks B1 to
                    ' B4.
                    keys2(DCNT) = IIf((w提出年月.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or w提出年月.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And w年度.ToString("yyyyMMdd").ToString.Substring(0, 4) <> w提出年月.ToString("yyyyMMdd").ToString.Substring(0, 4), IIf(reader("tb1_HCD") = 0, "1B1", IIf(reader("tb1_HCD") = 999, "1B2", IIf(reader("tb1_HCD") = 888, "1B3", "1B4"))), IIf(reader("tb1_HCD") = 0, "2B1", IIf(reader("tb1_HCD") = 999, "2B2", IIf(reader("tb1_HCD") = 888, "2B3", "2B4"))))
                    keys3(DCNT) = Integer.Parse(reader("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(w保険者番号).ToString("000").ToString
                    keys5(DCNT) = "24"
                    ary(DCNT) = w_column_1統計用

                Loop

            End If

        Catch ex As Exception
            ' The failure is rethrown with the "DGBOS24 " prefix and the cause kept as the inner
            ' exception. Records already appended before the failure remain in the arrays.
            Throw New Exception("DGBOS24 " & ex.Message, ex)
        Finally
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
        End Try

        ' This is reached only after the Try completes without an exception.
        ret = True
        Return ret
    End Function


End Class
End Namespace
