' Reads yearly rows of 別表U年 for a range of years and turns each row into a fixed-width text record
' plus a set of key strings, appending both to arrays held by the partial class. The three
' functions differ only in which columns they read and where those values go: FDNUOS06 puts U_81
' to U_85 in the sixth to tenth numeric slots, FDNUOS07 puts U_91 to U_95 in the first five, and
' FDNUOS08 writes all fifteen slots as zero. Each call raises the shared counter DCNT once per row
' and grows ary and keys0 to keys5 to match. Successive calls therefore append after the records
' already held, and the order of calls sets the order of records. Each function either returns
' True or throws; none returns False to its caller.
Imports System.Data.Odbc
Imports System.Math
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Builds the SQL text, then walks the reader. The year bounds are compared as text by BETWEEN.
    ''' An empty prefecture or insurer argument means no filter on that column. A query that matches
    ''' nothing still returns True and leaves DCNT and the arrays unchanged.
    ''' </summary>
    Function FDNUOS06(g開始年度 As String, g終了年度 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        FDNUOS06 = False
        Dim RS As OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim str As String = ""
        ' The loop looks up each column by its tb1_ alias, so renaming an alias here also means
        ' renaming its RS.Item lookup.
        SQL = "select "
        SQL += " tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.U_81 as tb1_U_81"
        SQL += ",tb1.U_82 as tb1_U_82"
        SQL += ",tb1.U_83 as tb1_U_83"
        SQL += ",tb1.U_84 as tb1_U_84"
        SQL += ",tb1.U_85 as tb1_U_85"
        SQL += " from 別表U年 as tb1 "
        ' With no insurer number, every insurer present in 保険者マスタ is included except codes 901
        ' through 914, which both branches exclude. Single quotes in the year bounds are doubled,
        ' so a quote in the input stays inside the literal.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL += " where " _
            & " tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' and '" & g終了年度.Replace("'", "''") & "' and " _
            & "  EXISTS(SELECT " _
            & " HCD " _
            & " FROM " _
            & " 保険者マスタ " _
            & " WHERE " _
            & " HCD " _
            & " =  " _
            & " tb1.HCD) and " _
            & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Only the digits of the insurer number are kept, and they are written without quotes.
            ' For example, the input "01-2" yields tb1.HCD=012.
            SQL += " where " _
            & " tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' and '" & g終了年度.Replace("'", "''") & "' and " _
            & "  EXISTS(SELECT " _
            & " HCD " _
            & " FROM " _
            & " 保険者マスタ " _
            & " WHERE " _
            & " HCD " _
            & " =  " _
            & " tb1.HCD)  " _
            & " and  " _
            & " tb1.HCD=" & New String(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.Where(Function(c) Char.IsDigit(c)).ToArray()) & " and " _
            & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        ' Val reads only the leading numeric part of the prefecture input. So "13" and "13x" both
        ' give TCD=13, and input with no leading digits gives TCD=0.
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            SQL += " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        Try
            RS = db.ExecuteSql2(SQL, -1)
            If RS.HasRows Then
                Do While RS.Read
                    ' 年度 is used only for the four-digit year in keys1. The record takes its own
                    ' leading digits from GetWarekiYM on the same column.
                    Dim 年度 As Date = RS.Item("tb1_NENDO")
                    ' DCNT is raised before the resizes, so ReDim Preserve with upper bound DCNT
                    ' adds exactly one slot at index DCNT for this row and keeps earlier entries.
                    ' The seven arrays must stay the same length because one index ties a record
                    ' to its keys. keys0 is resized here, but only keys1 to keys5 are written.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    str = ""
                    ' Takes two characters starting at offset 5 of GetWarekiYM's result. That
                    ' string must be at least seven characters long, or Substring throws and the
                    ' Catch rewraps the error.
                    str = str & GetWarekiYM(Date.Parse(RS.Item("tb1_NENDO"))).Substring(5, 2)
                    ' The header continues with four zeros, a two-digit prefecture, a three-digit
                    ' insurer, "U ", the sheet number, the constant 2, today's date as yyMMdd and
                    ' four more zeros. For TCD 5 and HCD 12 the part before the date reads
                    ' "000005012U 062".
                    str = str & "0000"
                    ' Int32.Parse reads the column as text, so a non-numeric TCD or HCD throws and
                    ' ends the whole call through the Catch.
                    str = str & Int32.Parse(RS.Item("tb1_TCD")).ToString("00")

                    str = str & Int32.Parse(RS.Item("tb1_HCD")).ToString("000")
                    str = str & "U "
                    str = str & "06"
                    str = str & "2"
                    ' Uses the machine's current date, so runs on different days produce records
                    ' that differ in these six characters.
                    str = str & DateTime.Today.ToString("yyMMdd")
                    ' After these zeros comes 保険者マスタ.DIV, looked up by this row's TCD and HCD, but
                    ' only for insurer codes 001 through 887. Other codes get a single space.
                    str = str & "0000"
                    '提供自治体番号
                    str = str & If(RS.Item("tb1_HCD") >= "001" And RS.Item("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & RS.Item("tb1_TCD") & " AND " & "HCD" & "=" & RS.Item("tb1_HCD")), " ")
                    ' Blank fields of 13, 13 and 8 spaces follow, and then the numeric body
                    ' begins.
                    str = str & "             "
                    str = str & "             "
                    str = str & "        "
                    ' Each of the three functions writes a body of fifteen 13-character numeric
                    ' fields, so the body has the same width for sheets 06, 07 and 08. Here the
                    ' first five fields are zero.
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    str = str & "0000000000000"

                    ' Each amount becomes 13 characters: a sign character ("0" for zero or
                    ' positive, "-" for negative) followed by the absolute value padded to 12
                    ' digits. For example, 1234 gives "0000000001234" and -1234 gives
                    ' "-000000001234". The format has no decimal point, so a fraction is rounded
                    ' to a whole number. A value longer than twelve digits widens the field rather
                    ' than being cut.
                    str = str & If(RS.Item("tb1_U_81") >= 0, "0" & Abs(Decimal.Parse(RS.Item("tb1_U_81"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(RS.Item("tb1_U_81"))).ToString("000000000000"))
                    str = str & If(RS.Item("tb1_U_82") >= 0, "0" & Abs(Decimal.Parse(RS.Item("tb1_U_82"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(RS.Item("tb1_U_82"))).ToString("000000000000"))
                    str = str & If(RS.Item("tb1_U_83") >= 0, "0" & Abs(Decimal.Parse(RS.Item("tb1_U_83"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(RS.Item("tb1_U_83"))).ToString("000000000000"))
                    str = str & If(RS.Item("tb1_U_84") >= 0, "0" & Abs(Decimal.Parse(RS.Item("tb1_U_84"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(RS.Item("tb1_U_84"))).ToString("000000000000"))
                    str = str & If(RS.Item("tb1_U_85") >= 0, "0" & Abs(Decimal.Parse(RS.Item("tb1_U_85"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(RS.Item("tb1_U_85"))).ToString("000000000000"))
                    ' The last five numeric slots are zero, which completes the fifteen.
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    ' keys3 and keys4 are padded the same way as in the header, and keys2 is
                    ' constant. keys5 repeats the record's sheet number, which separates rows from
                    ' FDNUOS06, 07 and 08 that share the same year, prefecture and insurer.
                    keys1(DCNT) = 年度.ToString("yyyy")
                    keys2(DCNT) = "7U0"
                    keys3(DCNT) = Int32.Parse(RS.Item("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Int32.Parse(RS.Item("tb1_HCD")).ToString("000")
                    keys5(DCNT) = "06"
                    ' The record is stored last. If an earlier step in this iteration throws, DCNT
                    ' has already moved on and this row's ary slot stays Nothing.
                    ary(DCNT) = str
                Loop
            End If
        Catch ex As Exception
            ' Any failure, including a parse error inside the loop, is rethrown with the function
            ' name prefixed and the original kept as the inner exception. Rows appended before the
            ' failure remain in the arrays.
            Throw New Exception("FDNUOS06 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both the success and the failure paths.
            If RS IsNot Nothing Then RS.Dispose()
        End Try
        ' This line is reached only when no exception occurred.
        FDNUOS06 = True
    End Function

    ''' <summary>
    ''' Uses the same filters and header layout as FDNUOS06, with sheet number 07. It reads U_91 to
    ''' U_95 instead and places them at the front of the numeric body.
    ''' </summary>
    Function FDNUOS07(g開始年度 As String, g終了年度 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        FDNUOS07 = False
        Dim RS As OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim str As String = ""
        SQL = "select "
        SQL += " tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.U_91 as tb1_U_91"
        SQL += ",tb1.U_92 as tb1_U_92"
        SQL += ",tb1.U_93 as tb1_U_93"
        SQL += ",tb1.U_94 as tb1_U_94"
        SQL += ",tb1.U_95 as tb1_U_95"
        SQL += " from 別表U年 as tb1 "
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL += " where " _
            & " tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' and '" & g終了年度.Replace("'", "''") & "' and " _
            & "  EXISTS(SELECT " _
            & " HCD " _
            & " FROM " _
            & " 保険者マスタ " _
            & " WHERE " _
            & " HCD " _
            & " =  " _
            & " tb1.HCD) and " _
            & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            SQL += " where " _
            & " tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' and '" & g終了年度.Replace("'", "''") & "' and " _
            & "  EXISTS(SELECT " _
            & " HCD " _
            & " FROM " _
            & " 保険者マスタ " _
            & " WHERE " _
            & " HCD " _
            & " =  " _
            & " tb1.HCD)  " _
            & " and  " _
            & " tb1.HCD=" & New String(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.Where(Function(c) Char.IsDigit(c)).ToArray()) & " and " _
            & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            SQL += " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        Try
            RS = db.ExecuteSql2(SQL, -1)
            If RS.HasRows Then
                Do While RS.Read
                    ' As in FDNUOS06, this value feeds only the four-digit year in keys1.
                    Dim 年度 As Date = RS.Item("tb1_NENDO")
                    ' Continues the shared count, so these rows follow any records appended by
                    ' earlier calls.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    str = ""
                    ' Same two characters from GetWarekiYM that open every record.
                    str = str & GetWarekiYM(Date.Parse(RS.Item("tb1_NENDO"))).Substring(5, 2)
                    str = str & "0000"
                    str = str & Int32.Parse(RS.Item("tb1_TCD")).ToString("00")

                    str = str & Int32.Parse(RS.Item("tb1_HCD")).ToString("000")
                    str = str & "U "
                    ' This sheet number and keys5 below must match, or keys and records would
                    ' disagree.
                    str = str & "07"
                    str = str & "2"
                    str = str & DateTime.Today.ToString("yyMMdd")
                    str = str & "0000"
                    '提供自治体番号
                    str = str & If(RS.Item("tb1_HCD") >= "001" And RS.Item("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & RS.Item("tb1_TCD") & " AND " & "HCD" & "=" & RS.Item("tb1_HCD")), " ")
                    str = str & "             "
                    str = str & "             "
                    str = str & "        "
                    ' U_91 to U_95 fill the first five of the fifteen numeric slots in the
                    ' sign-plus-12-digit form; for example, -5 becomes "-000000000005".
                    str = str & If(RS.Item("tb1_U_91") >= 0, "0" & Abs(Decimal.Parse(RS.Item("tb1_U_91"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(RS.Item("tb1_U_91"))).ToString("000000000000"))
                    str = str & If(RS.Item("tb1_U_92") >= 0, "0" & Abs(Decimal.Parse(RS.Item("tb1_U_92"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(RS.Item("tb1_U_92"))).ToString("000000000000"))
                    str = str & If(RS.Item("tb1_U_93") >= 0, "0" & Abs(Decimal.Parse(RS.Item("tb1_U_93"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(RS.Item("tb1_U_93"))).ToString("000000000000"))
                    str = str & If(RS.Item("tb1_U_94") >= 0, "0" & Abs(Decimal.Parse(RS.Item("tb1_U_94"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(RS.Item("tb1_U_94"))).ToString("000000000000"))
                    str = str & If(RS.Item("tb1_U_95") >= 0, "0" & Abs(Decimal.Parse(RS.Item("tb1_U_95"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(RS.Item("tb1_U_95"))).ToString("000000000000"))
                    ' Ten zero fields follow, giving the same fifteen-slot width as FDNUOS06.
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    keys1(DCNT) = 年度.ToString("yyyy")
                    keys2(DCNT) = "7U0"
                    keys3(DCNT) = Int32.Parse(RS.Item("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Int32.Parse(RS.Item("tb1_HCD")).ToString("000")
                    ' Matches the "07" written into the record header.
                    keys5(DCNT) = "07"
                    ary(DCNT) = str
                Loop
            End If
        Catch ex As Exception
            ' The FDNUOS07 prefix tells the caller which sheet failed.
            Throw New Exception("FDNUOS07 " & ex.Message, ex)
        Finally
            ' Disposes the reader whether or not the loop completed.
            If RS IsNot Nothing Then RS.Dispose()
        End Try
        FDNUOS07 = True
    End Function

    ''' <summary>
    ''' Selects only year, prefecture and insurer. Each matching row yields a record with the shared
    ''' header, sheet number 08 and fifteen zero fields, with no amounts.
    ''' </summary>
    Function FDNUOS08(g開始年度 As String, g終了年度 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        FDNUOS08 = False
        Dim RS As OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim str As String = ""
        SQL = "select "
        SQL += " tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        ' No amount columns are read, because this sheet's body is all zeros.
        SQL += " from 別表U年 as tb1 "
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL += " where " _
            & " tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' and '" & g終了年度.Replace("'", "''") & "' and " _
            & "  EXISTS(SELECT " _
            & " HCD " _
            & " FROM " _
            & " 保険者マスタ " _
            & " WHERE " _
            & " HCD " _
            & " =  " _
            & " tb1.HCD) and " _
            & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            SQL += " where " _
            & " tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' and '" & g終了年度.Replace("'", "''") & "' and " _
            & "  EXISTS(SELECT " _
            & " HCD " _
            & " FROM " _
            & " 保険者マスタ " _
            & " WHERE " _
            & " HCD " _
            & " =  " _
            & " tb1.HCD)  " _
            & " and  " _
            & " tb1.HCD=" & New String(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.Where(Function(c) Char.IsDigit(c)).ToArray()) & " and " _
            & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            SQL += " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        Try
            RS = db.ExecuteSql2(SQL, -1)
            If RS.HasRows Then
                Do While RS.Read
                    Dim 年度 As Date = RS.Item("tb1_NENDO")
                    ' Raises DCNT and grows all seven arrays together, exactly as the other two
                    ' functions do.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    str = ""
                    ' Same leading two characters as the other sheets.
                    str = str & GetWarekiYM(Date.Parse(RS.Item("tb1_NENDO"))).Substring(5, 2)
                    str = str & "0000"
                    str = str & Int32.Parse(RS.Item("tb1_TCD")).ToString("00")

                    str = str & Int32.Parse(RS.Item("tb1_HCD")).ToString("000")
                    str = str & "U "
                    str = str & "08"
                    str = str & "2"
                    str = str & DateTime.Today.ToString("yyMMdd")
                    str = str & "0000"
                    '提供自治体番号
                    str = str & If(RS.Item("tb1_HCD") >= "001" And RS.Item("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & RS.Item("tb1_TCD") & " AND " & "HCD" & "=" & RS.Item("tb1_HCD")), " ")
                    str = str & "             "
                    str = str & "             "
                    str = str & "        "
                    ' All fifteen numeric slots are zero. Records from this function for the same
                    ' day therefore differ only in their year, prefecture, insurer and 保険者マスタ
                    ' fields.
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    keys1(DCNT) = 年度.ToString("yyyy")
                    keys2(DCNT) = "7U0"
                    keys3(DCNT) = Int32.Parse(RS.Item("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Int32.Parse(RS.Item("tb1_HCD")).ToString("000")
                    ' Sheet number 08, matching the header, separates these rows from the 06 and
                    ' 07 rows with the same keys.
                    keys5(DCNT) = "08"
                    ary(DCNT) = str
                Loop
            End If
        Catch ex As Exception
            ' Failures carry the FDNUOS08 prefix, and rows appended before the failure remain in
            ' the arrays.
            Throw New Exception("FDNUOS08 " & ex.Message, ex)
        Finally
            If RS IsNot Nothing Then RS.Dispose()
        End Try
        ' This line is reached only after the reader has been read to the end and disposed.
        FDNUOS08 = True
    End Function

End Class
End Namespace
