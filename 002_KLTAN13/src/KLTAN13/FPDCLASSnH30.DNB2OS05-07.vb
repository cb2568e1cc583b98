' Builds fixed-width header records for insurers in the NENB2 table and appends each record, with
' its keys, to arrays shared across the partial class. DNB2OS05, DNB2OS06 and DNB2OS07 run the
' same query and build the same record layout. They differ only in the two-digit code written
' after "B2" in the record and into keys5. Each call raises the shared counter DCNT once per row
' and grows ary and keys0 through keys5 to match, so records from successive calls accumulate
' rather than replace each other. On success they return True, and any failure is rethrown with
' the function name prefixed.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data.Odbc
Imports JobCtlNET
Imports System.Web
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Appends one record per qualifying NENB2 row whose NENDO falls between g開始年度 and g終了年度 in
    ''' prefecture code gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ. An empty gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ selects every insurer of that
    ''' prefecture; otherwise only that insurer is selected.
    ''' </summary>
    Public Function DNB2OS05(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim reader As OdbcDataReader = Nothing
        Dim SQLSTR As String = ""
        Dim wkstr As String = ""
        SQLSTR = "select "
        SQLSTR &= " tb1.NENDO as tb1_NENDO"
        SQLSTR &= ",tb1.TCD as tb1_TCD"
        SQLSTR &= ",tb1.HCD as tb1_HCD"
        SQLSTR &= ",tb1.TUKI As tb1_TUKI"
        SQLSTR &= " from NENB2 as tb1 "
        ' Both branches share the same filters: the year range, the requirement that the insurer
        ' exists in the master table, the report flag N_FPD = 1, and the exclusion of HCD 901 to
        ' 914. The else branch also pins HCD.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Year bounds are quoted with any single quotes doubled, so a quote stays literal. The
            ' prefecture code goes through Val, so "13x" becomes 13 and a non-numeric argument
            ' becomes 0.
            SQLSTR &= " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                & "  and " _
                & "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and   " _
                & "(select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                & " and   HCD=tb1.HCD)=1" _
                & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' The insurer code also goes through Val, so an argument of "012" filters on HCD=12.
            SQLSTR &= " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                & "  and " _
                & "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "   and " _
                & "  tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & " and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and   " _
                & "(select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                & " and   HCD=tb1.HCD)=1" _
                & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' The result is preset to False, but every failure leaves through the rethrow in Catch, so
        ' callers see either True or an exception.
        DNB2OS05 = False
        Try
            ' The reader returned by ExecuteSql2 is disposed in Finally, whether the loop
            ' completes or throws.
            reader = db.ExecuteSql2(SQLSTR, -1)

            If reader.HasRows Then
                Do While reader.Read()
                    Dim wTUKI As Date = New Date
                    ' A null TUKI leaves wTUKI at the default Date, which equals Date.MinValue and
                    ' is tested later to choose the key year.
                    If Not IsDBNull(reader("tb1_TUKI")) Then
                        wTUKI = reader("tb1_TUKI")
                    End If
                    ' NENDO must convert to Date; a value that cannot convert raises an exception
                    ' here, which the Catch wraps.
                    Dim wNENDO As Date = reader("tb1_NENDO")
                    '変換元保険者マスタからヘッダーの保険者番号を求める
                    Dim wHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & reader("tb1_TCD") & " and " & "HCD=" & reader("tb1_HCD"))
                    ' An OLDHCD of "0" is treated the same as no value, so the row's own HCD is
                    ' used instead.
                    If wHCD = "0" Then
                        wHCD = ""
                    End If
                    ' For example, HCD 45 with OLDHCD 0 gives wtoHCD "45", written below as "045".
                    ' A nonzero OLDHCD replaces HCD in both the record and keys4.
                    Dim wtoHCD As String = IIf(wHCD <> "", wHCD, reader("tb1_HCD"))
                    ' Because DCNT is shared state, each new row lands after whatever earlier
                    ' calls stored. ReDim Preserve resizes every array to upper bound DCNT while
                    ' keeping earlier entries. keys0 is resized but not assigned here, so its new
                    ' slot stays Nothing.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    wkstr = ""
                    ' The record opens with the two characters at offset 5 of GetWareki's result
                    ' for NENDO. A result shorter than seven characters throws, and the Catch
                    ' wraps the error.
                    wkstr &= GetWareki(reader("tb1_NENDO")).Substring(5, 2)
                    wkstr &= "0000"
                    ' Parsing and then formatting with "00" or "000" fixes the field widths: TCD 7
                    ' becomes "07" and insurer 45 becomes "045". A four-digit value keeps all four
                    ' digits and lengthens the record.
                    wkstr &= Integer.Parse(reader("tb1_TCD")).ToString("00").ToString
                    wkstr &= Integer.Parse(wtoHCD).ToString("000").ToString
                    ' "B2", this function's "05" and "2" are constant here; only the middle code
                    ' changes between the three variants.
                    wkstr &= "B2"
                    wkstr &= "05"
                    wkstr &= "2"
                    ' Today's date as six digits (yyMMdd) is stamped into every record of the run,
                    ' so the same data produces different text on different days.
                    wkstr &= Date.Today.ToString("yyMMdd").ToString
                    wkstr &= "0000"
                    ' head_HCD is "0" for HCD 0, 888 or 999. Otherwise it is the insurer master's
                    ' DIV value, made numeric by adding 0 and formatted with at least one digit.
                    ' IIf evaluates both branches, so the DIV lookup and its conversion run for
                    ' every row.
                    Dim head_HCD As String = IIf((reader("tb1_HCD") = 0 Or reader("tb1_HCD") = 888 Or reader("tb1_HCD") = 999), "0", (Refer("保険者マスタ", "DIV", "TCD=" & reader("tb1_TCD") & " And " & "HCD" & "=" & reader("tb1_HCD")) + 0).ToString("0").ToString)
                    wkstr &= head_HCD
                    ' Two 13-space fields and one 8-space field follow, 34 blanks in all.
                    wkstr &= "             "
                    wkstr &= "             "
                    wkstr &= "        "
                    ' Fifteen 13-digit zero fields close the record. With a one-digit head_HCD,
                    ' the length is 2+4+2+3+2+2+1+6+4+1+34+195 = 256 characters.
                    wkstr &= "0000000000000"
                    wkstr &= "0000000000000"
                    wkstr &= "0000000000000"
                    wkstr &= "0000000000000"
                    wkstr &= "0000000000000"
                    wkstr &= "0000000000000"
                    wkstr &= "0000000000000"
                    wkstr &= "0000000000000"
                    wkstr &= "0000000000000"
                    wkstr &= "0000000000000"
                    wkstr &= "0000000000000"
                    wkstr &= "0000000000000"
                    wkstr &= "0000000000000"
                    wkstr &= "0000000000000"
                    wkstr &= "0000000000000"
                    ' keys1 takes the year of TUKI when present and falls back to the year of
                    ' NENDO, so a null TUKI still yields a four-digit year.
                    If wTUKI = Date.MinValue Then
                        keys1(DCNT) = wNENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = wTUKI.ToString("yyyy")
                    End If

                    ' keys2 to keys5 sit at the same index as the record: a fixed "222", the
                    ' padded TCD, the padded output insurer code, and "05".
                    keys2(DCNT) = "222"
                    keys3(DCNT) = Integer.Parse(reader("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(wtoHCD).ToString("000").ToString
                    keys5(DCNT) = "05"
                    ' ary and the key arrays share index DCNT, so they must be read together by
                    ' position.
                    ary(DCNT) = wkstr
                Loop
            End If

        Catch ex As Exception
            ' The prefix shows which of the three variants failed, and the original exception is
            ' kept as InnerException.
            Throw New Exception("DNB2OS05 " & ex.Message, ex)
        Finally
            ' reader is still Nothing if ExecuteSql2 itself throws, hence the check before
            ' Dispose.
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
        End Try
        ' Reached also when the query returned no rows, in which case nothing was appended and
        ' DCNT is unchanged.
        DNB2OS05 = True
    End Function

    ''' <summary>
    ''' Same selection, lookups and layout as DNB2OS05, except that "06" is written after "B2" and
    ''' into keys5.
    ''' </summary>
    Public Function DNB2OS06(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim reader As OdbcDataReader = Nothing
        Dim SQLSTR As String = ""
        Dim wkstr As String = ""
        SQLSTR = "select "
        SQLSTR &= " tb1.NENDO as tb1_NENDO"
        SQLSTR &= ",tb1.TCD as tb1_TCD"
        SQLSTR &= ",tb1.HCD as tb1_HCD"
        SQLSTR &= ",tb1.TUKI As tb1_TUKI"
        SQLSTR &= " from NENB2 as tb1 "
        ' As in DNB2OS05, an empty insurer argument takes all insurers of the prefecture that pass
        ' the master, N_FPD and 901–914 filters.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQLSTR &= " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                & "  and " _
                & "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and   " _
                & "(select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                & " and   HCD=tb1.HCD)=1" _
                & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' The insurer argument passes through Val, so leading zeros and trailing text are
            ' dropped before it reaches SQL.
            SQLSTR &= " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                & "  and " _
                & "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "   and " _
                & "  tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & " and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and   " _
                & "(select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                & " and   HCD=tb1.HCD)=1" _
                & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DNB2OS06 = False
        Try
            ' The reader opened here is released in Finally even if a row fails mid-loop.
            reader = db.ExecuteSql2(SQLSTR, -1)

            If reader.HasRows Then
                Do While reader.Read()
                    Dim wTUKI As Date = New Date
                    If Not IsDBNull(reader("tb1_TUKI")) Then
                        wTUKI = reader("tb1_TUKI")
                    End If
                    Dim wNENDO As Date = reader("tb1_NENDO")
                    '変換元保険者マスタからヘッダーの保険者番号を求める
                    Dim wHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & reader("tb1_TCD") & " and " & "HCD=" & reader("tb1_HCD"))
                    ' A mapped code of "0" counts as absent, so tb1_HCD becomes the output insurer
                    ' code.
                    If wHCD = "0" Then
                        wHCD = ""
                    End If
                    Dim wtoHCD As String = IIf(wHCD <> "", wHCD, reader("tb1_HCD"))
                    ' Appends after entries from earlier calls, keeping them via Preserve.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    wkstr = ""
                    ' The era-based year characters come from offset 5 of GetWareki's text and
                    ' need at least seven characters.
                    wkstr &= GetWareki(reader("tb1_NENDO")).Substring(5, 2)
                    wkstr &= "0000"
                    wkstr &= Integer.Parse(reader("tb1_TCD")).ToString("00").ToString
                    wkstr &= Integer.Parse(wtoHCD).ToString("000").ToString
                    wkstr &= "B2"
                    ' "06" distinguishes these records from the 05 and 07 variants, both in the
                    ' record text and in keys5.
                    wkstr &= "06"
                    wkstr &= "2"
                    wkstr &= Date.Today.ToString("yyMMdd").ToString
                    wkstr &= "0000"
                    ' HCD 0, 888 and 999 give head_HCD "0"; any other HCD takes DIV, though the
                    ' DIV lookup runs for every row.
                    Dim head_HCD As String = IIf((reader("tb1_HCD") = 0 Or reader("tb1_HCD") = 888 Or reader("tb1_HCD") = 999), "0", (Refer("保険者マスタ", "DIV", "TCD=" & reader("tb1_TCD") & " And " & "HCD" & "=" & reader("tb1_HCD")) + 0).ToString("0").ToString)
                    wkstr &= head_HCD
                    wkstr &= "             "
                    wkstr &= "             "
                    wkstr &= "        "
                    wkstr &= "0000000000000"
                    wkstr &= "0000000000000"
                    wkstr &= "0000000000000"
                    wkstr &= "0000000000000"
                    wkstr &= "0000000000000"
                    wkstr &= "0000000000000"
                    wkstr &= "0000000000000"
                    wkstr &= "0000000000000"
                    wkstr &= "0000000000000"
                    wkstr &= "0000000000000"
                    wkstr &= "0000000000000"
                    wkstr &= "0000000000000"
                    wkstr &= "0000000000000"
                    wkstr &= "0000000000000"
                    wkstr &= "0000000000000"
                    ' Date.MinValue here means TUKI was null, so NENDO supplies the year.
                    If wTUKI = Date.MinValue Then
                        keys1(DCNT) = wNENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = wTUKI.ToString("yyyy")
                    End If

                    keys2(DCNT) = "222"
                    keys3(DCNT) = Integer.Parse(reader("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(wtoHCD).ToString("000").ToString
                    keys5(DCNT) = "06"
                    ary(DCNT) = wkstr
                Loop
            End If

        Catch ex As Exception
            ' Wraps any failure, including parse and conversion errors, under the DNB2OS06 name.
            Throw New Exception("DNB2OS06 " & ex.Message, ex)
        Finally
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
        End Try
        ' True only after every row has been appended.
        DNB2OS06 = True
    End Function

    ''' <summary>
    ''' Same as DNB2OS05 apart from the "07" code in the record and in keys5; the rows are appended
    ''' after any held from earlier calls.
    ''' </summary>
    Public Function DNB2OS07(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim reader As OdbcDataReader = Nothing
        Dim SQLSTR As String = ""
        Dim wkstr As String = ""
        SQLSTR = "select "
        SQLSTR &= " tb1.NENDO as tb1_NENDO"
        SQLSTR &= ",tb1.TCD as tb1_TCD"
        SQLSTR &= ",tb1.HCD as tb1_HCD"
        SQLSTR &= ",tb1.TUKI As tb1_TUKI"
        SQLSTR &= " from NENB2 as tb1 "
        ' The branch chooses between all insurers of the prefecture and the single insurer named
        ' by gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQLSTR &= " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                & "  and " _
                & "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and   " _
                & "(select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                & " and   HCD=tb1.HCD)=1" _
                & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            SQLSTR &= " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                & "  and " _
                & "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "   and " _
                & "  tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & " and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and   " _
                & "(select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                & " and   HCD=tb1.HCD)=1" _
                & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DNB2OS07 = False
        Try
            ' Any error from here to the end of the loop is rethrown with the DNB2OS07 prefix.
            reader = db.ExecuteSql2(SQLSTR, -1)

            If reader.HasRows Then
                Do While reader.Read()
                    Dim wTUKI As Date = New Date
                    If Not IsDBNull(reader("tb1_TUKI")) Then
                        wTUKI = reader("tb1_TUKI")
                    End If
                    Dim wNENDO As Date = reader("tb1_NENDO")
                    '変換元保険者マスタからヘッダーの保険者番号を求める
                    Dim wHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & reader("tb1_TCD") & " and " & "HCD=" & reader("tb1_HCD"))
                    If wHCD = "0" Then
                        wHCD = ""
                    End If
                    ' The mapped OLDHCD wins unless it is empty or "0".
                    Dim wtoHCD As String = IIf(wHCD <> "", wHCD, reader("tb1_HCD"))
                    ' Shared counter and arrays grow by one slot per row.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    wkstr = ""
                    wkstr &= GetWareki(reader("tb1_NENDO")).Substring(5, 2)
                    wkstr &= "0000"
                    wkstr &= Integer.Parse(reader("tb1_TCD")).ToString("00").ToString
                    wkstr &= Integer.Parse(wtoHCD).ToString("000").ToString
                    wkstr &= "B2"
                    ' The variant code "07"; the rest of the record matches the other two
                    ' functions field for field.
                    wkstr &= "07"
                    wkstr &= "2"
                    wkstr &= Date.Today.ToString("yyMMdd").ToString
                    wkstr &= "0000"
                    ' head_HCD is "0" for the special HCD values 0, 888 and 999, and otherwise the
                    ' DIV value formatted as a number.
                    Dim head_HCD As String = IIf((reader("tb1_HCD") = 0 Or reader("tb1_HCD") = 888 Or reader("tb1_HCD") = 999), "0", (Refer("保険者マスタ", "DIV", "TCD=" & reader("tb1_TCD") & " And " & "HCD" & "=" & reader("tb1_HCD")) + 0).ToString("0").ToString)
                    wkstr &= head_HCD
                    wkstr &= "             "
                    wkstr &= "             "
                    wkstr &= "        "
                    wkstr &= "0000000000000"
                    wkstr &= "0000000000000"
                    wkstr &= "0000000000000"
                    wkstr &= "0000000000000"
                    wkstr &= "0000000000000"
                    wkstr &= "0000000000000"
                    wkstr &= "0000000000000"
                    wkstr &= "0000000000000"
                    wkstr &= "0000000000000"
                    wkstr &= "0000000000000"
                    wkstr &= "0000000000000"
                    wkstr &= "0000000000000"
                    wkstr &= "0000000000000"
                    wkstr &= "0000000000000"
                    wkstr &= "0000000000000"
                    ' The year key falls back to NENDO when TUKI was null.
                    If wTUKI = Date.MinValue Then
                        keys1(DCNT) = wNENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = wTUKI.ToString("yyyy")
                    End If

                    keys2(DCNT) = "222"
                    keys3(DCNT) = Integer.Parse(reader("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(wtoHCD).ToString("000").ToString
                    ' keys5 repeats the variant code so records from the three functions can be
                    ' told apart by key.
                    keys5(DCNT) = "07"
                    ary(DCNT) = wkstr
                Loop
            End If

        Catch ex As Exception
            Throw New Exception("DNB2OS07 " & ex.Message, ex)
        Finally
            If reader IsNot Nothing Then
                ' Disposal runs on both the success and the failure path.
                reader.Dispose()
            End If
        End Try
        ' Reached also when the query returned no rows.
        DNB2OS07 = True
    End Function

End Class
End Namespace
