' Builds fixed-width text records from NENE2 rows for a year range and one TCD, optionally
' narrowed to one HCD, and appends each record with its sort keys to the shared arrays ary and
' keys0–keys5 at index DCNT. Both methods run the same filtered query and lay out the same record.
' DNE2OS12 fills two amount fields from N0E173 and N0E174, while DNE2OS13 leaves every amount
' field zero. Each call continues numbering from the current DCNT, so several calls can be chained
' to collect records into the same arrays.
Imports KLTAN13.DbControl
Imports KLTAN13.strUtility
Imports KLTAN13.DataServices


Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' NumberStyles.Integer allows surrounding whitespace and a leading sign, so " 07 " becomes "7"
    ''' and "-3" stays "-3". Non-numeric or empty input throws FormatException, so only a plain
    ''' integer ever reaches the SQL text.
    ''' </summary>
    Private Shared Function ToSqlIntegerLiteral(ByVal value As String) As String
        Return Long.Parse(value, System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Returns True only after every matching row has been appended. Any failure inside the query
    ''' loop is rethrown with the method name prefixed. A bad TCD or HCD throws from
    ''' ToSqlIntegerLiteral before the Try, so that exception carries no prefix.
    ''' </summary>
    Public Function DNE2OS12(ByVal g開始年度 As String,
                       ByVal g終了年度 As String,
                       ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                       ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim rs As System.Data.Odbc.OdbcDataReader = Nothing

        Dim SQL As String = ""
        Dim dt As String = ""

        SQL = "select "
        SQL = SQL & " tb1.NENDO as tb1_NENDO"
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.N0E173 as tb1_N0E173"
        SQL = SQL & ",tb1.N0E174 as tb1_N0E174"

        SQL = SQL & ",tb1.TUKI As tb1_TUKI"

        SQL = SQL & " from NENE2 as tb1 "

        ' An empty HCD selects every insurer under the TCD. Otherwise tb1.HCD must equal the
        ' parsed number. Apostrophes in the year bounds are doubled so they stay inside the quoted
        ' literals.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then

            SQL = SQL & " where " & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'  " & " and  " & " tb1.TCD=" & ToSqlIntegerLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
            SQL = SQL & " and  " & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            ' Rows are kept only when their TCD/HCD pair exists in 保険者マスタ and the matching 報告マスタ
            ' row has N_FPD=1. HCD values 901 through 914 are excluded in both branches.
            SQL = SQL & " and  " & " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " & " and  " & " HCD=tb1.HCD)=1 and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else

            SQL = SQL & " where " & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'  " & " and  " & " tb1.TCD=" & ToSqlIntegerLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & "  " & " and  " & " tb1.HCD=" & ToSqlIntegerLiteral(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
            SQL = SQL & " and  " & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            SQL = SQL & " and  " & " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " & " and  " & " HCD=tb1.HCD)=1 and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DNE2OS12 = False
        Try


            ' The -1 argument is passed through to ExecuteSql2 unchanged.
            rs = db.ExecuteSql2(SQL, -1)

            If rs.HasRows = True Then

                Do Until rs.Read <> True


                    ' A null TUKI leaves wTUKI at its default value, 1/1/0001 midnight. The keys1
                    ' test further down compares against that same value.
                    Dim wTUKI As Date = New Date
                    If IsDBNull(rs("tb1_TUKI")) = False Then wTUKI = rs("tb1_TUKI")

                    Dim wNENDO As Date = rs("tb1_NENDO")

                    ' このレコード出力
                    Dim wOuthcd As String
                    ' When OLDHCD comes back as "0", it is treated as absent, so the current HCD
                    ' is used. Otherwise the old code replaces HCD in the record and in keys4.
                    wOuthcd = Refer("保険者マスタ", "OLDHCD", "TCD=" & rs("tb1_TCD") & " and " & "HCD=" & rs("tb1_HCD"))
                    If wOuthcd = "0" Then wOuthcd = ""

                    Dim wHCDS As String
                    wHCDS = IIf(wOuthcd <> "", wOuthcd, rs("tb1_HCD"))


                    ' DCNT is incremented before the arrays grow, so the first row of a run lands
                    ' at index DCNT+1. The ReDim Preserve calls copy each array once per row.
                    ' keys0 is resized here but never assigned in this method.
                    DCNT = DCNT + 1

                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    dt = ""


                    ' The record takes the two characters at offset 5 of GetWareki's result, then
                    ' "0000", then the TCD padded to two digits (7 gives "07").
                    dt = dt & GetWareki(rs("tb1_NENDO")).Substring(5, 2)
                    dt = dt & "0000"
                    dt = dt & Integer.Parse(rs("tb1_TCD")).ToString("00").ToString


                    ' The HCD is padded to three digits (5 gives "005"). Non-numeric OLDHCD text
                    ' throws here.
                    dt = dt & Integer.Parse(wHCDS).ToString("000").ToString
                    dt = dt & "E2"
                    dt = dt & "12"
                    dt = dt & "2"

                    ' The six-digit run date comes from the machine clock, so the same data
                    ' produces different records on different days.
                    dt = dt & Date.Today.ToString("yyMMdd").ToString
                    dt = dt & "0000"

                    ' HCD 0, 888 and 999 skip the lookup and write "0". For other HCDs, DIV is
                    ' forced to a number by adding 0 and written with no padding, so a value of 10
                    ' or more lengthens the record.
                    dt = dt & IIf(rs("tb1_HCD") = 0 Or rs("tb1_HCD") = 888 Or rs("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & rs("tb1_TCD") & " And " & "HCD" & "=" & rs("tb1_HCD")) + 0).ToString("0").ToString)

                    ' 34 blanks follow. Each amount field after them is 13 characters wide, and
                    ' there are 15 such fields.
                    dt = dt & "             "
                    dt = dt & "             "
                    dt = dt & "        "

                    dt = dt & "0000000000000"

                    dt = dt & "0000000000000"

                    dt = dt & "0000000000000"
                    dt = dt & "0000000000000"

                    dt = dt & "0000000000000"
                    dt = dt & "0000000000000"
                    dt = dt & "0000000000000"

                    ' Each amount is a sign character followed by 12 digits of its absolute value:
                    ' -1234 gives "-000000001234", and 56 gives "0000000000056". These two amounts
                    ' occupy the 8th and 9th fields.
                    dt = dt & IIf(rs("tb1_N0E173") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0E173"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0E173"))).ToString("000000000000"))
                    dt = dt & IIf(rs("tb1_N0E174") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0E174"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0E174"))).ToString("000000000000"))

                    dt = dt & "0000000000000"
                    dt = dt & "0000000000000"

                    dt = dt & "0000000000000"
                    dt = dt & "0000000000000"
                    dt = dt & "0000000000000"
                    dt = dt & "0000000000000"


                    ' keys1 takes the year of TUKI when present, otherwise the year of NENDO. For
                    ' example, TUKI null with NENDO 2019-04-01 gives "2019".
                    If wTUKI = #12:00:00 AM# Then
                        keys1(DCNT) = wNENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = wTUKI.ToString("yyyy")
                    End If

                    ' keys2 is the same constant for both methods. keys5 is what separates the 12
                    ' and 13 records.
                    keys2(DCNT) = "252"

                    keys3(DCNT) = Integer.Parse(rs("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(wHCDS).ToString("000").ToString

                    keys5(DCNT) = "12"

                    ' When DIV is a single digit, the finished record is 256 characters: 61 header
                    ' characters plus 15 fields of 13.
                    ary(DCNT) = dt

                Loop

            End If


        Catch ex As Exception
            Throw New Exception("DNE2OS12 " & ex.Message, ex)
        Finally
            ' The reader is disposed in Finally, so it is released whether the loop finishes or
            ' throws.
            If rs IsNot Nothing Then rs.Dispose()

        End Try


        ' Reaching this line means every row was appended, since failures leave the method by the
        ' rethrow above.
        DNE2OS12 = True

    End Function

    ''' <summary>
    ''' Runs the same query, skips, key rules and header layout as DNE2OS12, but does not select
    ''' N0E173 or N0E174. All 15 amount fields are zero, keeping the record the same length.
    ''' </summary>
    Public Function DNE2OS13(ByVal g開始年度 As String,
                        ByVal g終了年度 As String,
                        ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                        ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim rs As System.Data.Odbc.OdbcDataReader = Nothing

        Dim SQL As String = ""
        Dim dt As String = ""

        SQL = "select "
        SQL = SQL & " tb1.NENDO as tb1_NENDO"
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"

        SQL = SQL & ",tb1.TUKI As tb1_TUKI"

        SQL = SQL & " from NENE2 as tb1 "

        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then

            SQL = SQL & " where " & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'  " & " and  " & " tb1.TCD=" & ToSqlIntegerLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
            SQL = SQL & " and  " & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            SQL = SQL & " and  " & " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " & " and  " & " HCD=tb1.HCD)=1 and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else

            SQL = SQL & " where " & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'  " & " and  " & " tb1.TCD=" & ToSqlIntegerLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & "  " & " and  " & " tb1.HCD=" & ToSqlIntegerLiteral(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
            SQL = SQL & " and  " & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            SQL = SQL & " and  " & " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " & " and  " & " HCD=tb1.HCD)=1 and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DNE2OS13 = False
        Try


            rs = db.ExecuteSql2(SQL, -1)

            If rs.HasRows = True Then

                Do Until rs.Read <> True


                    Dim wTUKI As Date = New Date
                    If IsDBNull(rs("tb1_TUKI")) = False Then wTUKI = rs("tb1_TUKI")

                    Dim wNENDO As Date = rs("tb1_NENDO")

                    ' このレコード出力
                    Dim wOuthcd As String
                    wOuthcd = Refer("保険者マスタ", "OLDHCD", "TCD=" & rs("tb1_TCD") & " and " & "HCD=" & rs("tb1_HCD"))
                    If wOuthcd = "0" Then wOuthcd = ""

                    Dim wHCDS As String
                    wHCDS = IIf(wOuthcd <> "", wOuthcd, rs("tb1_HCD"))


                    DCNT = DCNT + 1

                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    dt = ""


                    dt = dt & GetWareki(rs("tb1_NENDO")).Substring(5, 2)
                    dt = dt & "0000"
                    dt = dt & Integer.Parse(rs("tb1_TCD")).ToString("00").ToString


                    dt = dt & Integer.Parse(wHCDS).ToString("000").ToString
                    dt = dt & "E2"
                    ' This tag and keys5 are the only header values that differ from DNE2OS12.
                    dt = dt & "13"
                    dt = dt & "2"

                    dt = dt & Date.Today.ToString("yyMMdd").ToString
                    dt = dt & "0000"

                    dt = dt & IIf(rs("tb1_HCD") = 0 Or rs("tb1_HCD") = 888 Or rs("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & rs("tb1_TCD") & " And " & "HCD" & "=" & rs("tb1_HCD")) + 0).ToString("0").ToString)

                    dt = dt & "             "
                    dt = dt & "             "
                    dt = dt & "        "

                    ' These are the 15 thirteen-character zero fields; the count matches the
                    ' layout in DNE2OS12, so both record types have the same length.
                    dt = dt & "0000000000000"

                    dt = dt & "0000000000000"

                    dt = dt & "0000000000000"
                    dt = dt & "0000000000000"

                    dt = dt & "0000000000000"
                    dt = dt & "0000000000000"
                    dt = dt & "0000000000000"
                    dt = dt & "0000000000000"

                    dt = dt & "0000000000000"

                    dt = dt & "0000000000000"

                    dt = dt & "0000000000000"
                    dt = dt & "0000000000000"

                    dt = dt & "0000000000000"
                    dt = dt & "0000000000000"
                    dt = dt & "0000000000000"

                    ' Same rule as DNE2OS12: the TUKI year is used when present, and the NENDO
                    ' year when TUKI was null.
                    If wTUKI = #12:00:00 AM# Then
                        keys1(DCNT) = wNENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = wTUKI.ToString("yyyy")
                    End If


                    keys2(DCNT) = "252"

                    keys3(DCNT) = Integer.Parse(rs("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(wHCDS).ToString("000").ToString

                    keys5(DCNT) = "13"

                    ary(DCNT) = dt

                Loop

            End If


        Catch ex As Exception
            Throw New Exception("DNE2OS13 " & ex.Message, ex)
        Finally
            If rs IsNot Nothing Then rs.Dispose()

        End Try


        ' As in DNE2OS12, True is returned only on full success.
        DNE2OS13 = True

    End Function

End Class
End Namespace
