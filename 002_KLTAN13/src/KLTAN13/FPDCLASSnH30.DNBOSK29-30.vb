' Reads rows of NENB県 for a year range and one TCD code, optionally narrowed to one HCD, and turns
' each row into a fixed-width text record appended to class-level arrays. DNBOSK29 and DNBOSK30
' build the same query and record header. They differ only in which N0B columns they read and in
' the code "29" or "30" written to both the record and keys5. Both grow ary and keys0 to keys5
' together with the shared counter DCNT, so calling one after the other appends the second
' method's rows after the first's. FormatCodeLiteral turns the numeric code arguments into plain
' integer text before they are placed in the SQL.
Imports System.Data.Odbc
Imports System.Globalization


Namespace KLTAN13

Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Each selected row becomes one record: a 61-character header followed by N0B421 to N0B435 as
    ''' fifteen 13-character signed fields, 256 characters in all for a two-digit TCD. The method
    ''' returns True whenever it finishes, and failures reach the caller only as exceptions.
    ''' </summary>
    Public Function DNBOSK29(ByVal g開始年度 As String, g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim w_Err As Boolean = False
        Dim rs As OdbcDataReader = Nothing

        Dim ss As String = ""
        Dim sql As String = ""

        ' The year bounds go into the SQL as quoted literals, so single quotes are doubled to keep
        ' them inside the literal, and Nothing becomes an empty string.
        Dim w開始年度 As String = If(g開始年度, "").Replace("'", "''")
        Dim w終了年度 As String = If(g終了年度, "").Replace("'", "''")
        ' The codes are compared unquoted, so they are first normalised to integer text. A null,
        ' non-numeric or out-of-range value throws here, before the Try block, so that exception
        ' carries no method-name prefix.
        Dim wﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String = FormatCodeLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)

        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.N0B421 as tb1_N0B421"
        sql &= ",tb1.N0B422 as tb1_N0B422"
        sql &= ",tb1.N0B423 as tb1_N0B423"
        sql &= ",tb1.N0B424 as tb1_N0B424"
        sql &= ",tb1.N0B425 as tb1_N0B425"
        sql &= ",tb1.N0B426 as tb1_N0B426"
        sql &= ",tb1.N0B427 as tb1_N0B427"
        sql &= ",tb1.N0B428 as tb1_N0B428"
        sql &= ",tb1.N0B429 as tb1_N0B429"
        sql &= ",tb1.N0B430 as tb1_N0B430"
        sql &= ",tb1.N0B431 as tb1_N0B431"
        sql &= ",tb1.N0B432 as tb1_N0B432"
        sql &= ",tb1.N0B433 as tb1_N0B433"
        sql &= ",tb1.N0B434 as tb1_N0B434"
        sql &= ",tb1.N0B435 as tb1_N0B435"
        sql &= ",tb1.TUKI As tb1_TUKI"
        sql &= " from NENB県 as tb1 "
        ' In VB a Nothing string compares equal to "", so a missing HCD argument also selects
        ' every HCD. Both branches keep only rows whose TCD and HCD pair exists in 保険者マスタ and
        ' whose 報告マスタ row has N_FPD = 1. A row with no matching 報告マスタ entry makes the comparison
        ' NULL, so it is dropped.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql &= " where " &
                " tb1.NENDO between '" & w開始年度 & "' and '" & w終了年度 & "'  " &
                " and  " &
                " tb1.TCD=" & wﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and  " &
                " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                " and " &
                " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " &
                " and  " &
                " HCD=tb1.HCD)=1"
        Else
            sql &= " where " &
                " tb1.NENDO between '" & w開始年度 & "' and '" & w終了年度 & "'  " &
                " and  " &
                " tb1.TCD=" & wﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & "  " &
                " and  " &
                " tb1.HCD=" & FormatCodeLiteral(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and  " &
                " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                " and " &
                " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " &
                " and  " &
                " HCD=tb1.HCD)=1 "
        End If

        Try
            rs = db.ExecuteSql2(sql, -1)
            If rs.HasRows Then
                Do Until rs.Read = False
                    ' New Date(0) is the same value as Nothing for Date, and the later year check
                    ' relies on that to detect a NULL TUKI.
                    Dim DTX1 As Date = New Date(0)
                    If IsDBNull(rs("tb1_TUKI")) = False Then
                        DTX1 = rs("tb1_TUKI")
                    End If
                    Dim NENDO As Date = rs("tb1_NENDO")
                    Dim UID As String = ""

                    UID = "777"
                    ' DCNT is advanced before the resize, so the new row lands at index DCNT and
                    ' each array keeps DCNT + 1 slots. All seven arrays must be resized together
                    ' to stay index-aligned. keys0 is resized but not assigned here.
                    DCNT += 1

                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)

                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    Dim data As String

                    data = ""

                    ' Header layout by character offset: 0–1 are two characters from position 5 of
                    ' GetWareki's result, 2–5 zeros, 6–7 TCD, 8–10 "777", 11–12 "B ", 13–14 "29",
                    ' 15 "2", 16–21 today's yyMMdd, 22–25 zeros, 26 "0", and 27–60 blanks. A TCD
                    ' of 100 or more widens its field and shifts everything after it.
                    data &= GetWareki(rs("tb1_NENDO")).Substring(5, 2)
                    data &= "0000"
                    data &= Integer.Parse(rs("tb1_TCD")).ToString("00").ToString
                    data &= "777"
                    data &= "B "
                    data &= "29"
                    data &= "2"
                    data &= Date.Today.ToString("yyMMdd").ToString
                    data &= "0000"
                    data &= "0"
                    data &= "             "
                    data &= "             "
                    data &= "        "

                    ' Each value is written as a sign character ("0" for zero or positive, "-" for
                    ' negative) followed by its absolute value in 12 zero-padded digits, with any
                    ' fraction rounded away by the format. For example, 56 gives "0000000000056"
                    ' and -1234 gives "-000000001234". IIf evaluates both branches, so
                    ' Decimal.Parse runs on every value. A value with more than 12 integer digits
                    ' lengthens the record.
                    data &= IIf(rs("tb1_N0B421") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0B421"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0B421"))).ToString("000000000000"))
                    data &= IIf(rs("tb1_N0B422") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0B422"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0B422"))).ToString("000000000000"))
                    data &= IIf(rs("tb1_N0B423") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0B423"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0B423"))).ToString("000000000000"))
                    data &= IIf(rs("tb1_N0B424") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0B424"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0B424"))).ToString("000000000000"))
                    data &= IIf(rs("tb1_N0B425") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0B425"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0B425"))).ToString("000000000000"))
                    data &= IIf(rs("tb1_N0B426") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0B426"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0B426"))).ToString("000000000000"))
                    data &= IIf(rs("tb1_N0B427") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0B427"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0B427"))).ToString("000000000000"))
                    data &= IIf(rs("tb1_N0B428") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0B428"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0B428"))).ToString("000000000000"))
                    data &= IIf(rs("tb1_N0B429") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0B429"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0B429"))).ToString("000000000000"))
                    data &= IIf(rs("tb1_N0B430") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0B430"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0B430"))).ToString("000000000000"))
                    data &= IIf(rs("tb1_N0B431") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0B431"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0B431"))).ToString("000000000000"))
                    data &= IIf(rs("tb1_N0B432") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0B432"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0B432"))).ToString("000000000000"))
                    data &= IIf(rs("tb1_N0B433") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0B433"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0B433"))).ToString("000000000000"))
                    data &= IIf(rs("tb1_N0B434") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0B434"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0B434"))).ToString("000000000000"))
                    data &= IIf(rs("tb1_N0B435") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0B435"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0B435"))).ToString("000000000000"))

                    ' When TUKI was NULL, DTX1 still holds the default date and the year of NENDO
                    ' is used, otherwise the year of TUKI.
                    If DTX1 = Nothing Then
                        keys1(DCNT) = NENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = DTX1.ToString("yyyy")
                    End If

                    ' keys4 comes from UID "777", which formats back to "777", and keys5 repeats
                    ' the "29" written into the record.
                    keys2(DCNT) = "124"
                    keys3(DCNT) = Integer.Parse(rs("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(UID).ToString("000").ToString
                    keys5(DCNT) = "29"

                    ary(DCNT) = data
                Loop

            End If

        Catch ex As Exception
            ' Any failure while reading or formatting is rethrown with the method name prefixed,
            ' and the original exception is kept as InnerException. Rows appended before the
            ' failure stay in the arrays, and DCNT stays advanced. The Finally block disposes the
            ' reader either way.
            Throw New Exception("DNBOSK29 " & ex.Message, ex)
        Finally
            If rs IsNot Nothing Then
                rs.Dispose()
            End If
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Same query and header as DNBOSK29, but only N0B436 to N0B439 are read, and "30" is written
    ''' to the record and to keys5.
    ''' </summary>
    Public Function DNBOSK30(ByVal g開始年度 As String, g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim w_Err As Boolean = False
        Dim rs As OdbcDataReader = Nothing

        Dim ss As String = ""
        Dim sql As String = ""

        Dim w開始年度 As String = If(g開始年度, "").Replace("'", "''")
        Dim w終了年度 As String = If(g終了年度, "").Replace("'", "''")
        Dim wﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String = FormatCodeLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)

        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.N0B436 as tb1_N0B436"
        sql &= ",tb1.N0B437 as tb1_N0B437"
        sql &= ",tb1.N0B438 as tb1_N0B438"
        sql &= ",tb1.N0B439 as tb1_N0B439"
        sql &= ",tb1.TUKI As tb1_TUKI"
        sql &= " from NENB県 as tb1 "
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql &= " where " &
                " tb1.NENDO between '" & w開始年度 & "' and '" & w終了年度 & "'  " &
                " and  " &
                " tb1.TCD=" & wﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and  " &
                " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                " and " &
                " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " &
                " and  " &
                " HCD=tb1.HCD)=1"
        Else
            sql &= " where " &
                " tb1.NENDO between '" & w開始年度 & "' and '" & w終了年度 & "'  " &
                " and  " &
                " tb1.TCD=" & wﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & "  " &
                " and  " &
                " tb1.HCD=" & FormatCodeLiteral(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and  " &
                " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                " and " &
                " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " &
                " and  " &
                " HCD=tb1.HCD)=1 "
        End If

        Try
            rs = db.ExecuteSql2(sql, -1)
            If rs.HasRows Then
                Do Until rs.Read = False
                    Dim DTX1 As Date = New Date(0)
                    If IsDBNull(rs("tb1_TUKI")) = False Then
                        DTX1 = rs("tb1_TUKI")
                    End If
                    Dim NENDO As Date = rs("tb1_NENDO")
                    Dim UID As String = ""

                    UID = "777"
                    DCNT += 1

                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)

                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    Dim data As String

                    data = ""

                    data &= GetWareki(rs("tb1_NENDO")).Substring(5, 2)
                    data &= "0000"
                    data &= Integer.Parse(rs("tb1_TCD")).ToString("00").ToString
                    data &= "777"
                    data &= "B "
                    data &= "30"
                    data &= "2"
                    data &= Date.Today.ToString("yyMMdd").ToString
                    data &= "0000"
                    data &= "0"
                    data &= "             "
                    data &= "             "
                    data &= "        "

                    data &= IIf(rs("tb1_N0B436") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0B436"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0B436"))).ToString("000000000000"))
                    data &= IIf(rs("tb1_N0B437") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0B437"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0B437"))).ToString("000000000000"))
                    data &= IIf(rs("tb1_N0B438") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0B438"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0B438"))).ToString("000000000000"))
                    data &= IIf(rs("tb1_N0B439") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0B439"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0B439"))).ToString("000000000000"))

                    ' Each filler is 13 zeros, the same text a zero value gets from the
                    ' sign-and-digits format above. Four real fields plus eleven fillers give the
                    ' same fifteen-field, 256-character record as DNBOSK29.
                    data &= "0000000000000"
                    data &= "0000000000000"
                    data &= "0000000000000"
                    data &= "0000000000000"
                    data &= "0000000000000"
                    data &= "0000000000000"
                    data &= "0000000000000"
                    data &= "0000000000000"
                    data &= "0000000000000"
                    data &= "0000000000000"
                    data &= "0000000000000"

                    ' Same year choice as DNBOSK29: NENDO's year when TUKI was NULL, otherwise
                    ' TUKI's year.
                    If DTX1 = Nothing Then
                        keys1(DCNT) = NENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = DTX1.ToString("yyyy")
                    End If

                    keys2(DCNT) = "124"
                    keys3(DCNT) = Integer.Parse(rs("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(UID).ToString("000").ToString
                    keys5(DCNT) = "30"

                    ary(DCNT) = data
                Loop

            End If

        Catch ex As Exception
            Throw New Exception("DNBOSK30 " & ex.Message, ex)
        Finally
            If rs IsNot Nothing Then
                rs.Dispose()
            End If
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Long.Parse with NumberStyles.Integer under the invariant culture accepts surrounding
    ''' whitespace and a leading sign, so " 07" yields "7" and "-3" yields "-3". Anything else,
    ''' including Nothing or a value beyond the Long range, throws.
    ''' </summary>
    Private Shared Function FormatCodeLiteral(ByVal value As String) As String
        Return Long.Parse(value, NumberStyles.Integer, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture)
    End Function

End Class

End Namespace
