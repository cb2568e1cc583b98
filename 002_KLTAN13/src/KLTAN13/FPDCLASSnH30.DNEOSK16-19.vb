' Four report builders, one per record kind 16 to 19, read NENE県 rows for a year range and a
' prefecture code. Each appends one fixed-width text record per row to the class array ary, plus
' matching key strings in keys1 to keys5. The shared counter DCNT is advanced before each row is
' stored, so successive calls keep adding to the same arrays and never overwrite them. Every
' record is 61 header characters followed by fifteen 13-character numeric fields. Only kind 16
' fills five of those fields from data; the other kinds write zeros throughout.
Imports System.Data.Odbc
Imports [FUNCTION]

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Builds kind-16 records whose first five numeric fields come from columns N0E226 to N0E230.
    ''' It returns True once every row is appended. Any failure inside the Try surfaces as an
    ''' exception rather than as a False result.
    ''' </summary>
    Public Function DNEOSK16(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim reader As OdbcDataReader = Nothing
        Dim selCmd As String = ""
        Dim body As String = ""

        selCmd = "select "
        selCmd &= " tb1.NENDO as tb1_NENDO"
        selCmd &= ",tb1.TCD as tb1_TCD"
        selCmd &= ",tb1.N0E226 as tb1_N0E226"
        selCmd &= ",tb1.N0E227 as tb1_N0E227"
        selCmd &= ",tb1.N0E228 as tb1_N0E228"
        selCmd &= ",tb1.N0E229 as tb1_N0E229"
        selCmd &= ",tb1.N0E230 as tb1_N0E230"
        selCmd &= ",tb1.TUKI As tb1_TUKI"
        selCmd &= " from NENE県 as tb1 "
        ' An empty insurer code drops the HCD filter, so every insurer in the prefecture is read.
        ' Both branches keep only rows whose HCD/TCD pair exists in 保険者マスタ and whose 報告マスタ row has
        ' N_FPD equal to 1. A row with no 報告マスタ match yields a null subquery and is excluded.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' The year bounds are compared as quoted strings, with apostrophes doubled. The
            ' prefecture code goes through Val then CLng, so "13" and "13x" both become 13 and ""
            ' becomes 0. These conversions run before the Try, so a conversion error escapes
            ' without the function-name prefix.
            selCmd &= " where " & " " &
                       "tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " & "  and " & " " &
                       " tb1.TCD=" & CLng(Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)).ToString & " and " & " " &
                       " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " & " tb1.HCD and TCD=tb1.TCD) " & " " &
                       "and " & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
        Else
            selCmd &= " where " & " " &
                       "tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " & "  and " & " " &
                       " tb1.TCD=" & CLng(Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)).ToString & " " & "  and " & " " &
                       " tb1.HCD=" & CLng(Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)).ToString & " and " & " " &
                       " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " & " tb1.HCD and TCD=tb1.TCD) " & " " &
                       "and " & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 "
        End If
        ' Because the Catch rethrows, this False is never what a caller receives.
        DNEOSK16 = False
        Try
            reader = db.ExecuteSql2(selCmd, -1)


            ' With no rows, DCNT and the arrays are left untouched and the function still returns
            ' True.
            If reader.HasRows = True Then
                While reader.Read
                    Dim nnn As Date
                    ' #12:00:00 AM# is the zero Date value, and it serves here as the "no TUKI"
                    ' marker checked later when keys1 is chosen.
                    Dim TUKI As Date = #12:00:00 AM#
                    If IsDBNull(reader.Item("tb1_TUKI")) Then Else TUKI = reader.Item("tb1_TUKI") '異動情報
                    nnn = reader.Item("tb1_NENDO")
                    Dim sbcd As String = "777"

                    ' DCNT is class state shared by all four builders, so the new row lands after
                    ' whatever earlier calls stored.
                    DCNT = DCNT + 1
                    ' Every array is resized to DCNT+1 elements so that index DCNT exists in each
                    ' and the key arrays stay parallel to ary. keys0 is grown but not assigned in
                    ' these builders.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    body = ""
                    ' The record opens with the two characters at offset 5 of the GetWareki text
                    ' for NENDO. A result shorter than seven characters makes Substring throw.
                    body &= GetWareki(reader.Item("tb1_NENDO")).Substring(5, 2)
                    body &= "0000"
                    body &= Integer.Parse(reader.Item("tb1_TCD")).ToString("00").ToString
                    body &= "777"
                    body &= "E "
                    body &= "16"
                    body &= "2"
                    ' Next come the run date as yyMMdd, then "0000" and "0". The record therefore
                    ' carries the day it was built, not a value from the row.
                    body &= Date.Today.ToString("yyMMdd").ToString
                    body &= "0000"
                    body &= "0"
                    ' Two 13-space fields and an 8-space field follow, bringing the header to 61
                    ' characters: 2+4+2+3+2+2+1+6+4+1+13+13+8.
                    body &= "             "
                    body &= "             "
                    body &= "        "
                    ' Each amount becomes a sign character, "0" for zero or more and "-"
                    ' otherwise, followed by the absolute value in 12 digits. For example, 1234
                    ' gives "0000000001234" and -56 gives "-000000000056". IIf evaluates both
                    ' branches, so Decimal.Parse runs twice per column. A magnitude of 13 or more
                    ' digits makes the field longer and shifts every later position.
                    body &= IIf(reader.Item("tb1_N0E226") >= 0, "0" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0E226"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0E226"))).ToString("000000000000"))
                    body &= IIf(reader.Item("tb1_N0E227") >= 0, "0" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0E227"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0E227"))).ToString("000000000000"))
                    body &= IIf(reader.Item("tb1_N0E228") >= 0, "0" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0E228"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0E228"))).ToString("000000000000"))
                    body &= IIf(reader.Item("tb1_N0E229") >= 0, "0" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0E229"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0E229"))).ToString("000000000000"))
                    body &= IIf(reader.Item("tb1_N0E230") >= 0, "0" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0E230"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0E230"))).ToString("000000000000"))

                    ' Ten zero-filled 13-character fields complete the fifteen numeric fields, for
                    ' a record of 61+15×13 = 256 characters.
                    body &= "0000000000000"
                    body &= "0000000000000"
                    body &= "0000000000000"
                    body &= "0000000000000"

                    body &= "0000000000000"
                    body &= "0000000000000"
                    body &= "0000000000000"
                    body &= "0000000000000"
                    body &= "0000000000000"
                    body &= "0000000000000"


                    ' keys1 takes the year of TUKI when the column was not null, otherwise the
                    ' year of NENDO. For example, a null TUKI and a NENDO in 2021 give "2021".
                    If TUKI = #12:00:00 AM# Then
                        keys1(DCNT) = nnn.ToString("yyyy")
                    Else
                        keys1(DCNT) = TUKI.ToString("yyyy")
                    End If
                    keys2(DCNT) = "154"
                    ' The prefecture code is padded to two digits, so a TCD of 5 becomes "05".
                    ' This matches the same value embedded in the record body.
                    keys3(DCNT) = Integer.Parse(reader.Item("tb1_TCD")).ToString("00").ToString
                    ' sbcd is always "777", so this parse-and-pad yields "777". That is the same
                    ' constant written into the body.
                    keys4(DCNT) = Integer.Parse(sbcd).ToString("000").ToString
                    keys5(DCNT) = "16"

                    ' The body is stored last, at the same index as its keys, so ary(i) and
                    ' keysN(i) describe one record.
                    ary(DCNT) = body
                End While
            End If
        Catch ex As Exception
            ' The function name is prefixed to the message and the original exception is kept as
            ' the inner exception. This lets a caller tell which builder failed.
            Throw New Exception("DNEOSK16 " + ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure. Reader is still Nothing if
            ' ExecuteSql2 itself threw.
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
        End Try
        ' Reached only when the loop finished without an exception.
        DNEOSK16 = True
    End Function

    ''' <summary>
    ''' Same query and key logic as DNEOSK16, but only NENDO, TCD and TUKI are selected. No amount
    ''' columns are read because every numeric field of a kind-17 record is zero.
    ''' </summary>
    Public Function DNEOSK17(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim reader As OdbcDataReader = Nothing
        Dim selCmd As String = ""
        Dim body As String = ""

        selCmd = "select "
        selCmd &= " tb1.NENDO as tb1_NENDO"
        selCmd &= ",tb1.TCD as tb1_TCD"
        selCmd &= ",tb1.TUKI As tb1_TUKI"
        selCmd &= " from NENE県 as tb1 "
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            selCmd &= " where " & " " &
                       "tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " & "  and " & " " &
                       " tb1.TCD=" & CLng(Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)).ToString & " and " & " " &
                       " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " & " tb1.HCD and TCD=tb1.TCD) " & " " &
                       "and " & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
        Else
            selCmd &= " where " & " " &
                       "tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " & "  and " & " " &
                       " tb1.TCD=" & CLng(Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)).ToString & " " & "  and " & " " &
                       " tb1.HCD=" & CLng(Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)).ToString & " and " & " " &
                       " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " & " tb1.HCD and TCD=tb1.TCD) " & " " &
                       "and " & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 "
        End If
        DNEOSK17 = False
        Try
            reader = db.ExecuteSql2(selCmd, -1)


            If reader.HasRows = True Then
                While reader.Read
                    Dim nnn As Date
                    Dim TUKI As Date = #12:00:00 AM#
                    ' A null TUKI leaves the zero-date marker in place, so keys1 falls back to the
                    ' NENDO year.
                    If IsDBNull(reader.Item("tb1_TUKI")) Then Else TUKI = reader.Item("tb1_TUKI") '異動情報
                    nnn = reader.Item("tb1_NENDO")
                    Dim sbcd As String = "777"

                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    body = ""
                    body &= GetWareki(reader.Item("tb1_NENDO")).Substring(5, 2)
                    body &= "0000"
                    body &= Integer.Parse(reader.Item("tb1_TCD")).ToString("00").ToString
                    body &= "777"
                    body &= "E "
                    ' The record-kind code sits right after "E ", at offset 13 of the record, and
                    ' is repeated in keys5.
                    body &= "17"
                    body &= "2"
                    body &= Date.Today.ToString("yyMMdd").ToString
                    body &= "0000"
                    body &= "0"
                    body &= "             "
                    body &= "             "
                    body &= "        "

                    ' All fifteen numeric fields are "0000000000000", so each kind-17 record is
                    ' 256 characters whose only varying parts are the era digits, prefecture, kind
                    ' and run date.
                    body &= "0000000000000"
                    body &= "0000000000000"
                    body &= "0000000000000"
                    body &= "0000000000000"
                    body &= "0000000000000"
                    body &= "0000000000000"
                    body &= "0000000000000"

                    body &= "0000000000000"
                    body &= "0000000000000"
                    body &= "0000000000000"

                    body &= "0000000000000"
                    body &= "0000000000000"
                    body &= "0000000000000"
                    body &= "0000000000000"
                    body &= "0000000000000"

                    If TUKI = #12:00:00 AM# Then
                        keys1(DCNT) = nnn.ToString("yyyy")
                    Else
                        keys1(DCNT) = TUKI.ToString("yyyy")
                    End If
                    keys2(DCNT) = "154"
                    keys3(DCNT) = Integer.Parse(reader.Item("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(sbcd).ToString("000").ToString
                    ' keys5 carries the record kind, which keeps kind-17 entries distinguishable
                    ' from other kinds sharing the same arrays.
                    keys5(DCNT) = "17"

                    ary(DCNT) = body
                End While
            End If
        Catch ex As Exception
            ' As in the other builders, the rethrown exception means a failed call adds no return
            ' value. Rows appended before the failure stay in the arrays, and DCNT stays advanced.
            Throw New Exception("DNEOSK17 " + ex.Message, ex)
        Finally
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
        End Try
        DNEOSK17 = True
    End Function

    ''' <summary>
    ''' Kind-18 builder, identical to DNEOSK17 apart from the kind code in the body and in keys5.
    ''' </summary>
    Public Function DNEOSK18(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim reader As OdbcDataReader = Nothing
        Dim selCmd As String = ""
        Dim body As String = ""

        selCmd = "select "
        selCmd &= " tb1.NENDO as tb1_NENDO"
        selCmd &= ",tb1.TCD as tb1_TCD"
        selCmd &= ",tb1.TUKI As tb1_TUKI"
        selCmd &= " from NENE県 as tb1 "
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            selCmd &= " where " & " " &
                       "tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " & "  and " & " " &
                       " tb1.TCD=" & CLng(Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)).ToString & " and " & " " &
                       " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " & " tb1.HCD and TCD=tb1.TCD) " & " " &
                       "and " & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
        Else
            selCmd &= " where " & " " &
                       "tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " & "  and " & " " &
                       " tb1.TCD=" & CLng(Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)).ToString & " " & "  and " & " " &
                       " tb1.HCD=" & CLng(Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)).ToString & " and " & " " &
                       " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " & " tb1.HCD and TCD=tb1.TCD) " & " " &
                       "and " & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 "
        End If
        DNEOSK18 = False
        Try
            ' The query text carries the prefecture and optional insurer filters. Every row it
            ' returns becomes one record.
            reader = db.ExecuteSql2(selCmd, -1)


            If reader.HasRows = True Then
                While reader.Read
                    Dim nnn As Date
                    Dim TUKI As Date = #12:00:00 AM#
                    If IsDBNull(reader.Item("tb1_TUKI")) Then Else TUKI = reader.Item("tb1_TUKI") '異動情報
                    nnn = reader.Item("tb1_NENDO")
                    Dim sbcd As String = "777"

                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    body = ""
                    body &= GetWareki(reader.Item("tb1_NENDO")).Substring(5, 2)
                    body &= "0000"
                    body &= Integer.Parse(reader.Item("tb1_TCD")).ToString("00").ToString
                    body &= "777"
                    body &= "E "
                    ' The kind code "18" at offset 13 is the only body difference from the kind-17
                    ' records.
                    body &= "18"
                    body &= "2"
                    body &= Date.Today.ToString("yyMMdd").ToString
                    body &= "0000"
                    body &= "0"
                    body &= "             "
                    body &= "             "
                    body &= "        "

                    body &= "0000000000000"
                    body &= "0000000000000"
                    body &= "0000000000000"
                    body &= "0000000000000"
                    body &= "0000000000000"
                    body &= "0000000000000"
                    body &= "0000000000000"

                    body &= "0000000000000"
                    body &= "0000000000000"
                    body &= "0000000000000"

                    body &= "0000000000000"
                    body &= "0000000000000"
                    body &= "0000000000000"
                    body &= "0000000000000"
                    body &= "0000000000000"

                    ' keys1 holds a four-digit year, while the body holds a two-character era
                    ' slice. The two are derived independently and can come from different columns
                    ' when TUKI is set.
                    If TUKI = #12:00:00 AM# Then
                        keys1(DCNT) = nnn.ToString("yyyy")
                    Else
                        keys1(DCNT) = TUKI.ToString("yyyy")
                    End If
                    keys2(DCNT) = "154"
                    keys3(DCNT) = Integer.Parse(reader.Item("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(sbcd).ToString("000").ToString
                    ' keys2 and keys4 are the same constants for every kind, so keys5 together
                    ' with keys1 and keys3 is what varies between entries.
                    keys5(DCNT) = "18"

                    ary(DCNT) = body
                End While
            End If
        Catch ex As Exception
            Throw New Exception("DNEOSK18 " + ex.Message, ex)
        Finally
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
        End Try
        DNEOSK18 = True
    End Function

    ''' <summary>
    ''' Kind-19 builder, identical to DNEOSK17 apart from the kind code "19". It appends to the same
    ''' shared arrays after any records the other builders stored.
    ''' </summary>
    Public Function DNEOSK19(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim reader As OdbcDataReader = Nothing
        Dim selCmd As String = ""
        Dim body As String = ""

        selCmd = "select "
        selCmd &= " tb1.NENDO as tb1_NENDO"
        selCmd &= ",tb1.TCD as tb1_TCD"
        selCmd &= ",tb1.TUKI As tb1_TUKI"
        selCmd &= " from NENE県 as tb1 "
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            selCmd &= " where " & " " &
                       "tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " & "  and " & " " &
                       " tb1.TCD=" & CLng(Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)).ToString & " and " & " " &
                       " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " & " tb1.HCD and TCD=tb1.TCD) " & " " &
                       "and " & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
        Else
            selCmd &= " where " & " " &
                       "tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " & "  and " & " " &
                       " tb1.TCD=" & CLng(Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)).ToString & " " & "  and " & " " &
                       " tb1.HCD=" & CLng(Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)).ToString & " and " & " " &
                       " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " & " tb1.HCD and TCD=tb1.TCD) " & " " &
                       "and " & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 "
        End If
        DNEOSK19 = False
        Try
            reader = db.ExecuteSql2(selCmd, -1)


            If reader.HasRows = True Then
                While reader.Read
                    Dim nnn As Date
                    Dim TUKI As Date = #12:00:00 AM#
                    ' TUKI is read before NENDO, but only to choose the year for keys1. It never
                    ' enters the body.
                    If IsDBNull(reader.Item("tb1_TUKI")) Then Else TUKI = reader.Item("tb1_TUKI") '異動情報
                    nnn = reader.Item("tb1_NENDO")
                    Dim sbcd As String = "777"

                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    body = ""
                    body &= GetWareki(reader.Item("tb1_NENDO")).Substring(5, 2)
                    body &= "0000"
                    body &= Integer.Parse(reader.Item("tb1_TCD")).ToString("00").ToString
                    body &= "777"
                    body &= "E "
                    ' "19" fills the two-character kind slot, keeping the 256-character layout
                    ' unchanged.
                    body &= "19"
                    body &= "2"
                    body &= Date.Today.ToString("yyMMdd").ToString
                    body &= "0000"
                    body &= "0"
                    body &= "             "
                    body &= "             "
                    body &= "        "

                    body &= "0000000000000"
                    body &= "0000000000000"
                    body &= "0000000000000"
                    body &= "0000000000000"
                    body &= "0000000000000"
                    body &= "0000000000000"
                    body &= "0000000000000"

                    body &= "0000000000000"
                    body &= "0000000000000"
                    body &= "0000000000000"

                    body &= "0000000000000"
                    body &= "0000000000000"
                    body &= "0000000000000"
                    body &= "0000000000000"
                    body &= "0000000000000"

                    If TUKI = #12:00:00 AM# Then
                        keys1(DCNT) = nnn.ToString("yyyy")
                    Else
                        keys1(DCNT) = TUKI.ToString("yyyy")
                    End If
                    keys2(DCNT) = "154"
                    keys3(DCNT) = Integer.Parse(reader.Item("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(sbcd).ToString("000").ToString
                    ' Tagging the key with "19" links this entry to its body at the same index.
                    keys5(DCNT) = "19"

                    ary(DCNT) = body
                End While
            End If
        Catch ex As Exception
            Throw New Exception("DNEOSK19 " + ex.Message, ex)
        Finally
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
        End Try
        ' True is returned whether zero or many rows were appended. Callers learn how many were
        ' added by comparing DCNT before and after the call.
        DNEOSK19 = True
    End Function
End Class
End Namespace
