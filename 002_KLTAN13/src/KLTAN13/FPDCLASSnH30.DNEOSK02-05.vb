' Reads rows of NENE県 for one prefecture code, and optionally one insurer code, over a range of
' years. Each row becomes a fixed-width 256-character text record plus a set of sort keys,
' appended to the class's shared arrays. DNEOSK02 through DNEOSK05 build the same query and
' layout. They differ only in the kind code written into the record and keys5, and in which amount
' column, if any, fills one of fifteen 13-character numeric fields. Each method grows ary and
' keys0 through keys5 together and writes at index DCNT, so successive calls accumulate their
' records in call order.
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Appends one kind-02 record per matching row, carrying N0E030 in the last numeric field. It
    ''' returns True whenever it finishes, even with no rows; any failure inside the query or row
    ''' loop is rethrown instead of returning False.
    ''' </summary>
    Public Function DNEOSK02(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' Normalising the code here, outside the Try, means a non-numeric or empty prefecture code
        ' throws a plain FormatException before any query runs. A valid code is reduced to plain
        ' digits, for example "013" becomes "13", so it can be placed unquoted in the SQL.
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = DNEOSK02ToNumericLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        ' An empty insurer code is left as is and selects the branch below with no HCD filter; any
        ' other value must parse as a whole number or the call fails here.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <> "" Then
            gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = DNEOSK02ToNumericLiteral(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
        End If

        Dim dr As System.Data.Odbc.OdbcDataReader = Nothing
        Dim sSql As String = ""
        Dim rec As String = ""

        sSql = "select "

        sSql &= " tb1.NENDO as tb1_NENDO"
        sSql &= ",tb1.TCD as tb1_TCD"
        sSql &= ",tb1.N0E030 as tb1_N0E030"
        sSql &= ",tb1.TUKI As tb1_TUKI"
        sSql &= " from NENE県 as tb1 "
        ' Both branches keep only rows whose insurer exists in 保険者マスタ for the same prefecture and
        ' whose 報告マスタ row has N_FPD equal to 1. The year bounds are quoted with single quotes
        ' doubled, while the codes go in unquoted because they were reduced to digits above.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sSql &= " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'   and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
        Else
            sSql &= " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'   and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 "
        End If

        Dim flgSuccess As Boolean = False
        Try
            ' The reader is released in the Finally block whether the loop completes or throws.
            dr = db.ExecuteSql2(sSql, -1)

            If dr.HasRows = True Then
                While dr.Read = True
                    ' Assigning Nothing to a Date gives its default value, so a null TUKI leaves
                    ' moveDate at that default; the key logic further down tests for it.
                    Dim moveDate As Date = Nothing
                    If IsDBNull(dr("tb1_TUKI")) = False Then
                        moveDate = dr("tb1_TUKI")
                    End If
                    Dim nendo As Date = dr("tb1_NENDO")

                    ' The insurer part of both the record and keys4 is always the fixed value 777,
                    ' whatever HCD the row holds.
                    Dim hcd As String = "777"

                    ' DCNT is incremented first, so each array below is grown to upper bound DCNT
                    ' and the new record lands in the last slot. All seven arrays must keep the
                    ' same bound so that a key at any index matches the record at that index.
                    ' keys0 is grown here but not assigned.
                    DCNT += 1
                    ReDim Preserve Me.ary(DCNT)

                    ReDim Preserve Me.keys0(DCNT)
                    ReDim Preserve Me.keys1(DCNT)
                    ReDim Preserve Me.keys2(DCNT)
                    ReDim Preserve Me.keys3(DCNT)
                    ReDim Preserve Me.keys4(DCNT)
                    ReDim Preserve Me.keys5(DCNT)


                    rec = ""
                    ' Takes the two characters at offset 5 of the GetWareki result for NENDO; a
                    ' result shorter than seven characters throws. Together with the fields below,
                    ' the record totals 256 characters: 2+4+2+3+2+2+1+6+4+1+34 header characters,
                    ' plus fifteen 13-character numeric fields.
                    rec &= GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    rec &= "0000"
                    ' Zero-pads the prefecture code to two digits, for example 1 becomes "01"; a
                    ' code of 100 or more would widen the field and shift every later position.
                    rec &= Integer.Parse(dr("tb1_TCD")).ToString("00").ToString

                    rec &= hcd
                    rec &= "E "
                    rec &= "02"
                    rec &= "2"
                    ' The creation date is taken from the clock, so the same data processed on
                    ' another day produces a different record.
                    rec &= DateTime.Today.ToString("yyMMdd").ToString()
                    rec &= "0000"
                    rec &= "0"
                    ' These three blank runs of 13, 13 and 8 spaces make a 34-character blank
                    ' section ahead of the numeric fields.
                    rec &= "             "
                    rec &= "             "
                    rec &= "        "
                    ' Fourteen zero fields come first in this kind; the amount is written into the
                    ' fifteenth.
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    ' The first character is a sign, "0" for zero or positive and "-" for
                    ' negative, followed by the magnitude padded to 12 digits. For example, 1234
                    ' gives "0000000001234" and -56 gives "-000000000056". IIf evaluates both
                    ' branches, so Decimal.Parse always runs and a null amount fails here. A
                    ' magnitude of 10^12 or more produces 13 digits and lengthens the record.
                    rec &= IIf(dr("tb1_N0E030") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0E030"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0E030"))).ToString("000000000000"))


                    ' The year key comes from TUKI when present and falls back to NENDO otherwise.
                    ' A TUKI holding the default date itself would also take the NENDO branch.
                    If moveDate = New Date Then
                        Me.keys1(Me.DCNT) = nendo.ToString("yyyy")
                    Else
                        Me.keys1(Me.DCNT) = moveDate.ToString("yyyy")
                    End If
                    ' keys2 is the constant "154" and keys5 repeats the kind code, so records from
                    ' different kinds can be told apart after they are combined in the shared
                    ' arrays.
                    Me.keys2(Me.DCNT) = "154"
                    Me.keys3(Me.DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    Me.keys4(Me.DCNT) = Integer.Parse(hcd).ToString("000").ToString
                    Me.keys5(Me.DCNT) = "02"
                    Me.ary(DCNT) = rec
                End While

            End If

        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner exception. Rows already appended before the failure stay in the arrays, and
            ' DCNT remains advanced.
            Throw New Exception("DNEOSK02 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
        ' Reached only when no exception escaped, so callers should treat exceptions, not the
        ' return value, as the failure signal.
        flgSuccess = True

        Return flgSuccess
    End Function

    ''' <summary>
    ''' Same query and record layout as DNEOSK02, but written with kind code 03 and every numeric
    ''' field set to zero. Each matching row still yields one record, so the number of rows appended
    ''' depends only on the filter.
    ''' </summary>
    Public Function DNEOSK03(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = DNEOSK02ToNumericLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <> "" Then
            gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = DNEOSK02ToNumericLiteral(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
        End If

        Dim dr As System.Data.Odbc.OdbcDataReader = Nothing
        Dim sSql As String = ""
        Dim rec As String = ""

        sSql = "select "

        sSql &= " tb1.NENDO as tb1_NENDO"
        sSql &= ",tb1.TCD as tb1_TCD"
        ' No amount column is selected for this kind; only the year, prefecture and TUKI columns
        ' feed the record and keys.
        sSql &= ",tb1.TUKI As tb1_TUKI"
        sSql &= " from NENE県 as tb1 "
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sSql &= " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'   and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
        Else
            sSql &= " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'   and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 "
        End If

        Dim flgSuccess As Boolean = False
        Try
            dr = db.ExecuteSql2(sSql, -1)

            If dr.HasRows = True Then
                While dr.Read = True
                    Dim moveDate As Date = Nothing
                    If IsDBNull(dr("tb1_TUKI")) = False Then
                        moveDate = dr("tb1_TUKI")
                    End If
                    Dim nendo As Date = dr("tb1_NENDO")

                    ' As in DNEOSK02, the record and keys4 carry 777 rather than the row's HCD.
                    Dim hcd As String = "777"

                    DCNT += 1
                    ReDim Preserve Me.ary(DCNT)

                    ReDim Preserve Me.keys0(DCNT)
                    ReDim Preserve Me.keys1(DCNT)
                    ReDim Preserve Me.keys2(DCNT)
                    ReDim Preserve Me.keys3(DCNT)
                    ReDim Preserve Me.keys4(DCNT)
                    ReDim Preserve Me.keys5(DCNT)


                    rec = ""
                    rec &= GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    rec &= "0000"
                    rec &= Integer.Parse(dr("tb1_TCD")).ToString("00").ToString

                    rec &= hcd
                    rec &= "E "
                    ' Kind code 03 is written here and again into keys5 below; the two must match.
                    rec &= "03"
                    rec &= "2"
                    rec &= DateTime.Today.ToString("yyMMdd").ToString()
                    rec &= "0000"
                    rec &= "0"
                    rec &= "             "
                    rec &= "             "
                    rec &= "        "
                    ' All fifteen numeric fields are zero, keeping the record at 256 characters
                    ' like the other kinds.
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"

                    ' The year key follows the same TUKI-then-NENDO rule as DNEOSK02.
                    If moveDate = New Date Then
                        Me.keys1(Me.DCNT) = nendo.ToString("yyyy")
                    Else
                        Me.keys1(Me.DCNT) = moveDate.ToString("yyyy")
                    End If
                    Me.keys2(Me.DCNT) = "154"
                    Me.keys3(Me.DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    Me.keys4(Me.DCNT) = Integer.Parse(hcd).ToString("000").ToString
                    Me.keys5(Me.DCNT) = "03"
                    Me.ary(DCNT) = rec
                End While

            End If

        Catch ex As Exception
            ' The prefix identifies this method in the message, and the inner exception carries
            ' the original cause.
            Throw New Exception("DNEOSK03 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
        ' True is returned after a normal finish even when the query matched no rows and DCNT is
        ' unchanged.
        flgSuccess = True

        Return flgSuccess
    End Function

    ''' <summary>
    ''' Same query and layout as DNEOSK02 with kind code 04. Here the N0E047 amount fills the second
    ''' numeric field, so only its position and source column differ from DNEOSK02.
    ''' </summary>
    Public Function DNEOSK04(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = DNEOSK02ToNumericLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <> "" Then
            gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = DNEOSK02ToNumericLiteral(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
        End If

        Dim dr As System.Data.Odbc.OdbcDataReader = Nothing
        Dim sSql As String = ""
        Dim rec As String = ""

        sSql = "select "

        sSql &= " tb1.NENDO as tb1_NENDO"
        sSql &= ",tb1.TCD as tb1_TCD"
        ' N0E047 is the only amount column read for this kind; it is formatted into the second of
        ' the fifteen numeric fields.
        sSql &= ",tb1.N0E047 as tb1_N0E047"
        sSql &= ",tb1.TUKI As tb1_TUKI"
        sSql &= " from NENE県 as tb1 "
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sSql &= " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'   and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
        Else
            sSql &= " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'   and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 "
        End If

        Dim flgSuccess As Boolean = False
        Try
            dr = db.ExecuteSql2(sSql, -1)

            If dr.HasRows = True Then
                While dr.Read = True
                    Dim moveDate As Date = Nothing
                    If IsDBNull(dr("tb1_TUKI")) = False Then
                        moveDate = dr("tb1_TUKI")
                    End If
                    Dim nendo As Date = dr("tb1_NENDO")

                    Dim hcd As String = "777"

                    DCNT += 1
                    ReDim Preserve Me.ary(DCNT)

                    ReDim Preserve Me.keys0(DCNT)
                    ReDim Preserve Me.keys1(DCNT)
                    ReDim Preserve Me.keys2(DCNT)
                    ReDim Preserve Me.keys3(DCNT)
                    ReDim Preserve Me.keys4(DCNT)
                    ReDim Preserve Me.keys5(DCNT)


                    rec = ""
                    rec &= GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    rec &= "0000"
                    rec &= Integer.Parse(dr("tb1_TCD")).ToString("00").ToString

                    rec &= hcd
                    rec &= "E "
                    rec &= "04"
                    rec &= "2"
                    rec &= DateTime.Today.ToString("yyMMdd").ToString()
                    rec &= "0000"
                    rec &= "0"
                    rec &= "             "
                    rec &= "             "
                    rec &= "        "
                    rec &= "0000000000000"
                    ' The sign-plus-12-digit rule matches DNEOSK02, for example -7 gives
                    ' "-000000000007". Because IIf evaluates both branches, a null N0E047 throws
                    ' even when the comparison alone might not.
                    rec &= IIf(dr("tb1_N0E047") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0E047"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0E047"))).ToString("000000000000"))
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"


                    If moveDate = New Date Then
                        Me.keys1(Me.DCNT) = nendo.ToString("yyyy")
                    Else
                        Me.keys1(Me.DCNT) = moveDate.ToString("yyyy")
                    End If
                    Me.keys2(Me.DCNT) = "154"
                    Me.keys3(Me.DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    Me.keys4(Me.DCNT) = Integer.Parse(hcd).ToString("000").ToString
                    ' keys5 must carry the same kind code as the record so that the key and the
                    ' record agree.
                    Me.keys5(Me.DCNT) = "04"
                    Me.ary(DCNT) = rec
                End While

            End If

        Catch ex As Exception
            ' Wrapped with the method name like the other kinds, and with the original exception
            ' as the inner exception.
            Throw New Exception("DNEOSK04 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
        flgSuccess = True

        Return flgSuccess
    End Function

    ''' <summary>
    ''' Same as DNEOSK03 but with kind code 05. It writes an all-zero record for every matching row
    ''' and reads no amount column.
    ''' </summary>
    Public Function DNEOSK05(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = DNEOSK02ToNumericLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <> "" Then
            gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = DNEOSK02ToNumericLiteral(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
        End If

        Dim dr As System.Data.Odbc.OdbcDataReader = Nothing
        Dim sSql As String = ""
        Dim rec As String = ""

        sSql = "select "

        sSql &= " tb1.NENDO as tb1_NENDO"
        sSql &= ",tb1.TCD as tb1_TCD"
        ' The selected columns match DNEOSK03: no amount is read for this kind.
        sSql &= ",tb1.TUKI As tb1_TUKI"
        sSql &= " from NENE県 as tb1 "
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sSql &= " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'   and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
        Else
            sSql &= " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'   and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 "
        End If

        Dim flgSuccess As Boolean = False
        Try
            dr = db.ExecuteSql2(sSql, -1)

            If dr.HasRows = True Then
                While dr.Read = True
                    Dim moveDate As Date = Nothing
                    If IsDBNull(dr("tb1_TUKI")) = False Then
                        moveDate = dr("tb1_TUKI")
                    End If
                    Dim nendo As Date = dr("tb1_NENDO")

                    Dim hcd As String = "777"

                    DCNT += 1
                    ReDim Preserve Me.ary(DCNT)

                    ReDim Preserve Me.keys0(DCNT)
                    ReDim Preserve Me.keys1(DCNT)
                    ReDim Preserve Me.keys2(DCNT)
                    ReDim Preserve Me.keys3(DCNT)
                    ReDim Preserve Me.keys4(DCNT)
                    ReDim Preserve Me.keys5(DCNT)


                    rec = ""
                    rec &= GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    rec &= "0000"
                    rec &= Integer.Parse(dr("tb1_TCD")).ToString("00").ToString

                    rec &= hcd
                    rec &= "E "
                    rec &= "05"
                    rec &= "2"
                    rec &= DateTime.Today.ToString("yyMMdd").ToString()
                    rec &= "0000"
                    rec &= "0"
                    rec &= "             "
                    rec &= "             "
                    rec &= "        "
                    ' All fifteen numeric fields are zero, so the record length and field
                    ' positions stay aligned with the other kinds.
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"
                    rec &= "0000000000000"

                    If moveDate = New Date Then
                        Me.keys1(Me.DCNT) = nendo.ToString("yyyy")
                    Else
                        Me.keys1(Me.DCNT) = moveDate.ToString("yyyy")
                    End If
                    Me.keys2(Me.DCNT) = "154"
                    Me.keys3(Me.DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    Me.keys4(Me.DCNT) = Integer.Parse(hcd).ToString("000").ToString
                    ' keys5 repeats the kind code 05 written into the record above.
                    Me.keys5(Me.DCNT) = "05"
                    Me.ary(DCNT) = rec
                End While

            End If

        Catch ex As Exception
            ' The method name is prefixed so the failing kind can be identified by the caller.
            Throw New Exception("DNEOSK05 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
        ' Only a normal finish reaches this line; errors have already propagated as exceptions.
        flgSuccess = True

        Return flgSuccess
    End Function

    ''' <summary>
    ''' Shared by all four methods to turn a code argument into an invariant-culture integer
    ''' literal. Leading or trailing spaces, a sign and leading zeros are accepted, for example "
    ''' 07" becomes "7". An empty string, non-digit text or a value beyond the Long range throws.
    ''' </summary>
    Private Function DNEOSK02ToNumericLiteral(ByVal value As String) As String
        Return Long.Parse(value, System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

End Class
End Namespace
