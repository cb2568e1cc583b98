' Four near-identical methods, DNEOSK06 to DNEOSK09, read NENE県 rows for a NENDO range and one
' TCD, optionally narrowed to one HCD, and turn each row into a fixed-width text record. A row is
' kept only if its TCD/HCD pair exists in 保険者マスタ and its 報告マスタ N_FPD is 1. The methods differ only
' in the two-character code ("06" to "09") written into the record and into keys5. Each appends to
' the class's shared DCNT counter and its ary and keys0–keys5 arrays, one slot per row, so calling
' several in a row stacks their records after whatever is already stored. A method returns True
' once its query has been read, even when no rows match, and otherwise throws.
Option Explicit On
Option Strict On
Namespace KLTAN13
Partial Public Class FPDCLASSnH30
    ''' <summary>
    ''' 06 
    ''' </summary>
    Function DNEOSK06(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever returned a
        ' reader before disposing it.
        Dim RS1 As System.Data.Odbc.OdbcDataReader = Nothing
        Dim SQL As String
        Dim wkHCD As String
        Dim DNEO As String
        Dim wkYmd As Date
        Dim wkTUKI As Date
        ' SQL is rebuilt from scratch on every call, so nothing carries over between calls except
        ' the shared arrays and counter.
        SQL = ""
        DNEO = ""
        SQL = "select "
        SQL += " tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.TUKI As tb1_TUKI"
        SQL += " from NENE県 as tb1 "
        ' In VB, comparing a Nothing string with "" gives True, so a missing HCD also takes this
        ' all-HCD branch. Only the HCD filter differs between the two branches.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Single quotes in the year bounds are doubled so that they stay inside the SQL
            ' literal, e.g. "ab'c" becomes 'ab''c'. TCD goes through Integer.Parse, so "05" is
            ' written as 5. Non-numeric text throws a FormatException here, before the Try, so it
            ' does not get this method's name prefix. The scalar 報告マスタ subquery gives NULL when no
            ' row matches, and that excludes the row.
            SQL += " where " &
            " tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' and '" & g終了年度.Replace("'", "''") & "'  " &
            " and  " &
            " tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" &
            " and  " &
            " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
            " and  " &
            " (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
        Else
            ' The HCD is parsed to an integer the same way as TCD before it is spliced in. HCD is
            ' only used for filtering and is never selected.
            SQL += " where " &
            " tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' and '" & g終了年度.Replace("'", "''") & "'  " &
            " and  " &
            " tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "  " &
            " and  " &
            " tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & "" &
            " and  " &
            " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
            " and  " &
            " (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 "
        End If
        ' The Catch always rethrows, so this False never reaches a caller. The function either
        ' returns True or raises an exception.
        DNEOSK06 = False
        Try
            RS1 = db.ExecuteSql2(SQL, -1)
            ' With an empty result the loop is skipped, DCNT and the arrays stay unchanged, and
            ' the method still returns True.
            If RS1.HasRows Then
                Do While RS1.Read
                    ' wkYmd is reset for each row so that a NULL TUKI does not inherit the
                    ' previous row's date.
                    wkYmd = New Date
                    If IsDBNull(RS1("tb1_TUKI")) = False Then
                        wkYmd = CType(RS1("tb1_TUKI"), Date)
                    End If
                    ' NENDO is cast to Date here, so a NENDO value that cannot be converted
                    ' throws, and the Catch wraps the error.
                    wkTUKI = CType(RS1("tb1_NENDO"), Date)
                    wkHCD = "777"
                    ' The counter is raised before the arrays are resized, so this row's data goes
                    ' into index DCNT. All seven arrays grow together, which keeps their indexes
                    ' aligned. keys0 is resized but not written by this method.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    DNEO = ""
                    ' The record starts with the two characters at zero-based positions 5–6 of
                    ' GetWareki's result for NENDO. A result shorter than seven characters makes
                    ' Substring throw.
                    DNEO += GetWareki(CType(RS1("tb1_NENDO"), String)).Substring(5, 2)
                    DNEO += "0000"
                    ' A TCD of 5 becomes "05". A value of 100 or more gives three digits and
                    ' lengthens the record by one character.
                    DNEO += Integer.Parse(CType(RS1("tb1_TCD"), String)).ToString("00").ToString
                    ' The HCD field is always the literal 777, whatever HCD the row belongs to.
                    DNEO += "777"
                    DNEO += "E "
                    DNEO += "06"
                    DNEO += "2"
                    ' Today's date is used, in yyMMdd form, so the same data produces different
                    ' records on different days.
                    DNEO += Date.Today.ToString("yyMMdd").ToString
                    DNEO += "0000"
                    DNEO += "0"
                    DNEO += "             "
                    DNEO += "             "
                    DNEO += "        "
                    ' Fifteen 13-character zero blocks, 195 characters, follow the 61-character
                    ' header. That gives 256 characters when TCD has two digits.
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    ' Nothing compares equal to the default Date, so keys1 uses NENDO's year when
                    ' TUKI was NULL (or held that default date) and TUKI's year otherwise.
                    If wkYmd = Nothing Then
                        keys1(DCNT) = wkTUKI.ToString("yyyy")
                    Else
                        keys1(DCNT) = wkYmd.ToString("yyyy")
                    End If
                    ' keys2 to keys5 are fixed or derived values. keys4 parses "777" and formats
                    ' it with "000", which gives "777" again.
                    keys2(DCNT) = "154"
                    keys3(DCNT) = Integer.Parse(CType(RS1("tb1_TCD"), String)).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(wkHCD).ToString("000").ToString
                    keys5(DCNT) = "06"
                    ary(DCNT) = DNEO
                Loop
            End If
            ' The jump leaves the Try block, so the Finally block disposes the reader before
            ' control reaches NextStep.
            GoTo NextStep
        Catch ex As Exception
            ' The original exception is kept as InnerException, and the message is prefixed with
            ' this method's name so the failing step can be identified.
            Throw New Exception("DNEOSK06 " + ex.Message, ex)
        Finally
            If RS1 IsNot Nothing Then RS1.Dispose()
        End Try
NextStep:
        ' Reached only on the success path, after the Finally block has already run.
        DNEOSK06 = True
    End Function
    ''' <summary>
    ''' 07 
    ''' </summary>
    Function DNEOSK07(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim RS1 As System.Data.Odbc.OdbcDataReader = Nothing
        Dim SQL As String
        Dim wkHCD As String
        Dim DNEO As String
        Dim wkYmd As Date
        Dim wkTUKI As Date
        SQL = ""
        DNEO = ""
        SQL = "select "
        SQL += " tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.TUKI As tb1_TUKI"
        SQL += " from NENE県 as tb1 "
        ' As in DNEOSK06, a Nothing or empty HCD keeps every HCD that passes the master checks.
        ' Several qualifying HCDs for the same NENDO and TCD each add their own record.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL += " where " &
            " tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' and '" & g終了年度.Replace("'", "''") & "'  " &
            " and  " &
            " tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" &
            " and  " &
            " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
            " and  " &
            " (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
        Else
            SQL += " where " &
            " tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' and '" & g終了年度.Replace("'", "''") & "'  " &
            " and  " &
            " tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "  " &
            " and  " &
            " tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & "" &
            " and  " &
            " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
            " and  " &
            " (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 "
        End If
        ' Overwritten with True at NextStep whenever no exception escapes.
        DNEOSK07 = False
        Try
            RS1 = db.ExecuteSql2(SQL, -1)
            If RS1.HasRows Then
                Do While RS1.Read
                    ' Each row starts again from the default Date before TUKI is checked.
                    wkYmd = New Date
                    If IsDBNull(RS1("tb1_TUKI")) = False Then
                        wkYmd = CType(RS1("tb1_TUKI"), Date)
                    End If
                    wkTUKI = CType(RS1("tb1_NENDO"), Date)
                    wkHCD = "777"
                    ' DCNT continues from the value left by any earlier DNEOSK call, so the
                    ' records from this method follow theirs.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    DNEO = ""
                    DNEO += GetWareki(CType(RS1("tb1_NENDO"), String)).Substring(5, 2)
                    DNEO += "0000"
                    DNEO += Integer.Parse(CType(RS1("tb1_TCD"), String)).ToString("00").ToString
                    DNEO += "777"
                    DNEO += "E "
                    ' This code, the only difference from DNEOSK06 apart from the error prefix, is
                    ' repeated in keys5 below.
                    DNEO += "07"
                    DNEO += "2"
                    DNEO += Date.Today.ToString("yyMMdd").ToString
                    DNEO += "0000"
                    DNEO += "0"
                    DNEO += "             "
                    DNEO += "             "
                    DNEO += "        "
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    ' For example, a NULL TUKI with a NENDO whose Date is in year Y gives keys1 =
                    ' Y as four digits.
                    If wkYmd = Nothing Then
                        keys1(DCNT) = wkTUKI.ToString("yyyy")
                    Else
                        keys1(DCNT) = wkYmd.ToString("yyyy")
                    End If
                    keys2(DCNT) = "154"
                    keys3(DCNT) = Integer.Parse(CType(RS1("tb1_TCD"), String)).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(wkHCD).ToString("000").ToString
                    ' keys5 matches the code written at record offset 13–14, so both identify
                    ' DNEOSK07's records.
                    keys5(DCNT) = "07"
                    ary(DCNT) = DNEO
                Loop
            End If
            GoTo NextStep
        Catch ex As Exception
            ' The prefix "DNEOSK07 " tells this method's failures apart from those of its three
            ' siblings.
            Throw New Exception("DNEOSK07 " + ex.Message, ex)
        Finally
            If RS1 IsNot Nothing Then RS1.Dispose()
        End Try
NextStep:
        DNEOSK07 = True
    End Function
    ''' <summary>
    ''' 08 
    ''' </summary>
    Function DNEOSK08(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim RS1 As System.Data.Odbc.OdbcDataReader = Nothing
        Dim SQL As String
        Dim wkHCD As String
        Dim DNEO As String
        Dim wkYmd As Date
        Dim wkTUKI As Date
        SQL = ""
        DNEO = ""
        SQL = "select "
        SQL += " tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.TUKI As tb1_TUKI"
        SQL += " from NENE県 as tb1 "
        ' The same two-way filter is used, and both branches end with the EXISTS check and the
        ' N_FPD = 1 check.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL += " where " &
            " tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' and '" & g終了年度.Replace("'", "''") & "'  " &
            " and  " &
            " tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" &
            " and  " &
            " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
            " and  " &
            " (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
        Else
            SQL += " where " &
            " tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' and '" & g終了年度.Replace("'", "''") & "'  " &
            " and  " &
            " tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "  " &
            " and  " &
            " tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & "" &
            " and  " &
            " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
            " and  " &
            " (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 "
        End If
        DNEOSK08 = False
        Try
            ' The -1 argument is passed straight to db.ExecuteSql2, exactly as in the other three
            ' methods.
            RS1 = db.ExecuteSql2(SQL, -1)
            If RS1.HasRows Then
                Do While RS1.Read
                    wkYmd = New Date
                    If IsDBNull(RS1("tb1_TUKI")) = False Then
                        wkYmd = CType(RS1("tb1_TUKI"), Date)
                    End If
                    wkTUKI = CType(RS1("tb1_NENDO"), Date)
                    wkHCD = "777"
                    DCNT = DCNT + 1
                    ' Resizing with Preserve copies each array on every row, so the cost grows
                    ' with the total number of rows stored so far.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    DNEO = ""
                    DNEO += GetWareki(CType(RS1("tb1_NENDO"), String)).Substring(5, 2)
                    DNEO += "0000"
                    DNEO += Integer.Parse(CType(RS1("tb1_TCD"), String)).ToString("00").ToString
                    DNEO += "777"
                    DNEO += "E "
                    ' Code 08 occupies the same two characters that hold 06, 07 and 09 in the
                    ' sibling methods. This keeps the record layout identical across all four.
                    DNEO += "08"
                    DNEO += "2"
                    DNEO += Date.Today.ToString("yyMMdd").ToString
                    DNEO += "0000"
                    DNEO += "0"
                    DNEO += "             "
                    DNEO += "             "
                    DNEO += "        "
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    If wkYmd = Nothing Then
                        keys1(DCNT) = wkTUKI.ToString("yyyy")
                    Else
                        keys1(DCNT) = wkYmd.ToString("yyyy")
                    End If
                    keys2(DCNT) = "154"
                    keys3(DCNT) = Integer.Parse(CType(RS1("tb1_TCD"), String)).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(wkHCD).ToString("000").ToString
                    ' keys5 stores "08" alongside the record, so the record's source method can be
                    ' told without parsing ary.
                    keys5(DCNT) = "08"
                    ary(DCNT) = DNEO
                Loop
            End If
            GoTo NextStep
        Catch ex As Exception
            Throw New Exception("DNEOSK08 " + ex.Message, ex)
        Finally
            ' Runs on both the success and the exception path. It is skipped only when ExecuteSql2
            ' failed before returning a reader.
            If RS1 IsNot Nothing Then RS1.Dispose()
        End Try
NextStep:
        DNEOSK08 = True
    End Function
    ''' <summary>
    ''' 09 
    ''' </summary>
    Function DNEOSK09(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim RS1 As System.Data.Odbc.OdbcDataReader = Nothing
        Dim SQL As String
        Dim wkHCD As String
        Dim DNEO As String
        Dim wkYmd As Date
        Dim wkTUKI As Date
        SQL = ""
        DNEO = ""
        SQL = "select "
        SQL += " tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.TUKI As tb1_TUKI"
        SQL += " from NENE県 as tb1 "
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL += " where " &
            " tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' and '" & g終了年度.Replace("'", "''") & "'  " &
            " and  " &
            " tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" &
            " and  " &
            " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
            " and  " &
            " (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
        Else
            ' TCD and HCD are validated by Integer.Parse before the query runs, while the NENDO
            ' bounds stay quoted text and are compared as strings.
            SQL += " where " &
            " tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' and '" & g終了年度.Replace("'", "''") & "'  " &
            " and  " &
            " tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "  " &
            " and  " &
            " tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & "" &
            " and  " &
            " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
            " and  " &
            " (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 "
        End If
        DNEOSK09 = False
        Try
            RS1 = db.ExecuteSql2(SQL, -1)
            If RS1.HasRows Then
                Do While RS1.Read
                    wkYmd = New Date
                    If IsDBNull(RS1("tb1_TUKI")) = False Then
                        wkYmd = CType(RS1("tb1_TUKI"), Date)
                    End If
                    wkTUKI = CType(RS1("tb1_NENDO"), Date)
                    wkHCD = "777"
                    ' After this method, DCNT is the highest index filled across everything
                    ' appended to the shared arrays.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    DNEO = ""
                    DNEO += GetWareki(CType(RS1("tb1_NENDO"), String)).Substring(5, 2)
                    DNEO += "0000"
                    DNEO += Integer.Parse(CType(RS1("tb1_TCD"), String)).ToString("00").ToString
                    DNEO += "777"
                    DNEO += "E "
                    ' Code 09 sits in the same two-character slot as in DNEOSK06–DNEOSK08.
                    DNEO += "09"
                    DNEO += "2"
                    DNEO += Date.Today.ToString("yyMMdd").ToString
                    DNEO += "0000"
                    DNEO += "0"
                    DNEO += "             "
                    DNEO += "             "
                    DNEO += "        "
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    DNEO += "0000000000000"
                    If wkYmd = Nothing Then
                        keys1(DCNT) = wkTUKI.ToString("yyyy")
                    Else
                        keys1(DCNT) = wkYmd.ToString("yyyy")
                    End If
                    keys2(DCNT) = "154"
                    keys3(DCNT) = Integer.Parse(CType(RS1("tb1_TCD"), String)).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(wkHCD).ToString("000").ToString
                    ' The final code value, "09", is paired with the record stored in ary at the
                    ' same index.
                    keys5(DCNT) = "09"
                    ary(DCNT) = DNEO
                Loop
            End If
            GoTo NextStep
        Catch ex As Exception
            ' The method's name is prefixed, and the inner exception is kept.
            Throw New Exception("DNEOSK09 " + ex.Message, ex)
        Finally
            If RS1 IsNot Nothing Then RS1.Dispose()
        End Try
NextStep:
        ' Returns True after all matching rows have been appended, or immediately when none
        ' matched.
        DNEOSK09 = True
    End Function
End Class
End Namespace
