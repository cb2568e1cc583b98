' Reads rows from NENC04 for one prefecture code, and optionally one insurer code, over a range of
' years, and turns each row into a fixed-width text record of data kind "29". The query keeps only
' insurers that exist in 保険者マスタ, whose 報告マスタ N_FPD value is 1, and whose code is not 901 to 914.
' Each record is stored in ary at index DCNT, with its sort keys in keys1 to keys5 at the same
' index, so callers read these arrays in parallel. DCNT and the arrays are not local, so each call
' appends after what earlier calls stored.
Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class FPDCLASSnH30


#Region "インボイススei取得"


#Region "内容"
    ''' <summary>
    ''' Both year strings go into the SQL with single quotes doubled. Both codes pass through CInt
    ''' before the Try block, so a non-numeric code throws an unwrapped cast error before any query
    ''' runs.
    ''' </summary>
    Public Function DNCOS29(g開始年度 As String, g終了年度 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim Dr As OdbcDataReader = Nothing
        Dim sb As String = ""
        Dim rec As String = ""
        sb = "select "

        sb = sb & " tb1.NENDO as tb1_NENDO"
        sb = sb & ",tb1.TCD as tb1_TCD"
        sb = sb & ",tb1.HCD as tb1_HCD"
        sb = sb & ",tb1.N0C421 as tb1_N0C421"
        sb = sb & ",tb1.N0C422 as tb1_N0C422"
        sb = sb & ",tb1.N0C423 as tb1_N0C423"
        sb = sb & ",tb1.N0C424 as tb1_N0C424"
        sb = sb & ",tb1.N0C425 as tb1_N0C425"
        sb = sb & ",tb1.N0C426 as tb1_N0C426"
        sb = sb & ",tb1.N0C427 as tb1_N0C427"
        sb = sb & ",tb1.N0C428 as tb1_N0C428"
        sb = sb & ",tb1.N0C429 as tb1_N0C429"
        sb = sb & ",tb1.N0C430 as tb1_N0C430"
        sb = sb & ",tb1.N0C431 as tb1_N0C431"
        sb = sb & ",tb1.N0C432 as tb1_N0C432"
        sb = sb & ",tb1.N0C433 as tb1_N0C433"
        sb = sb & ",tb1.N0C434 as tb1_N0C434"
        sb = sb & ",tb1.N0C435 as tb1_N0C435"

        sb = sb & ",tb1.TUKI As tb1_TUKI"

        sb = sb & " from NENC04 as tb1 "
        ' An empty insurer code selects every qualifying insurer in the prefecture. Otherwise the
        ' same filter also requires tb1.HCD to equal the code as an integer, so "007" becomes 7.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sb = sb & " where " _
                 & " tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' " _
                 & "and '" & g終了年度.Replace("'", "''") & "'" _
                 & "   and  " _
                 & " tb1.TCD=" & CInt(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString _
                 & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                 & " and " _
                 & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " _
                 & " (" _
                 & "tb1.HCD<>'901' and " _
                 & "tb1.HCD<>'902' and " _
                 & "tb1.HCD<>'903' and " _
                 & "tb1.HCD<>'904' and " _
                 & "tb1.HCD<>'905' and " _
                 & "tb1.HCD<>'906' and " _
                 & "tb1.HCD<>'907' and " _
                 & "tb1.HCD<>'908' and " _
                 & "tb1.HCD<>'909' and " _
                 & "tb1.HCD<>'910' and " _
                 & "tb1.HCD<>'911' and " _
                 & "tb1.HCD<>'912' and " _
                 & "tb1.HCD<>'913' and " _
                 & "tb1.HCD<>'914')"
        Else
            sb = sb & " where " _
                 & " tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' " _
                 & "and '" & g終了年度.Replace("'", "''") & "'" _
                 & "   and  " _
                 & " tb1.TCD=" & CInt(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString _
                 & "   and  " _
                 & " tb1.HCD=" & CInt(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString _
                 & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                 & " and " _
                 & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " _
                 & " (" _
                 & "tb1.HCD<>'901' and " _
                 & "tb1.HCD<>'902' and " _
                 & "tb1.HCD<>'903' and " _
                 & "tb1.HCD<>'904' and " _
                 & "tb1.HCD<>'905' and " _
                 & "tb1.HCD<>'906' and " _
                 & "tb1.HCD<>'907' and " _
                 & "tb1.HCD<>'908' and " _
                 & "tb1.HCD<>'909' and " _
                 & "tb1.HCD<>'910' and " _
                 & "tb1.HCD<>'911' and " _
                 & "tb1.HCD<>'912' and " _
                 & "tb1.HCD<>'913' and " _
                 & "tb1.HCD<>'914') "
        End If

        DNCOS29 = False
        Try
            Dr = db.ExecuteSql2(sb, -1)

            ' TUKI and ND are read from each row, so every record from this call gets its own
            ' row's year key.
            If Dr.HasRows Then
                Do While Dr.Read
                    ' Stays at the Date default when TUKI is NULL, and the keys1 step below relies
                    ' on that default.
                    Dim TUKI As Date = Nothing
                    If (Not IsDBNull(Dr("tb1_TUKI"))) Then
                        TUKI = Dr("tb1_TUKI")
                    End If
                    Dim ND As Date = Dr("tb1_NENDO")
                    Dim HCD As String

                    ' Looks up an older insurer code for this prefecture and insurer, and a result
                    ' of "0" counts as none. wHCD then falls back to the row's own HCD, and wHCD,
                    ' not tb1_HCD, is what the record and keys4 carry.
                    HCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & Dr("tb1_TCD") & " and " & "HCD=" & Dr("tb1_HCD"))
                    If HCD = "0" Then
                        HCD = ""
                    End If

                    Dim wHCD As String = IIf(HCD <> "", HCD, Dr("tb1_HCD"))

                    ' DCNT is raised before use, so each row lands at the new top index. ReDim
                    ' Preserve grows all seven arrays to that bound together, and keys0 is resized
                    ' but not filled here.
                    DCNT = DCNT + 1

                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' Fields are appended in a fixed order and width, so any change shifts every
                    ' later position. The record starts with two characters taken at offset 5 of
                    ' GetWareki's text for NENDO.
                    rec = ""
                    'TCD
                    rec = rec & GetWareki(Dr("tb1_NENDO")).Substring(5, 2)
                    'レコード作成
                    rec = rec & "0000"

                    ' Prefecture as two digits, then insurer as three, so codes 13 and 7 give
                    ' "13007".
                    rec = rec & Integer.Parse(Dr("tb1_TCD")).ToString("00").ToString

                    'HCD
                    rec = rec & Integer.Parse(wHCD).ToString("000").ToString

                    'レコード種類
                    rec = rec & "C "
                    'データ種類
                    rec = rec & "29"

                    rec = rec & "2"
                    'データ作成年月日
                    rec = rec & System.DateTime.Today.ToString("yyMMdd").ToString

                    ' After these four zeros comes one field: "0" for insurer codes 0, 888 and
                    ' 999, otherwise DIV from 保険者マスタ rounded to a whole number. IIf evaluates both
                    ' branches, so that lookup runs for every row.
                    rec = rec & "0000"


                    'データ作成年月日まで
                    '保険者が000、888、999の内容をセット
                    rec = rec & IIf(Dr("tb1_HCD") = 0 Or Dr("tb1_HCD") = 888 Or Dr("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & Dr("tb1_TCD") & " And " & "HCD" & "=" & Dr("tb1_HCD")) + 0.0).ToString("0").ToString)


                    '保険者が000、888、999の内容をセット
                    rec = rec & "             "
                    ' With the run before it, these blanks pad 34 characters (13 + 13 + 8) ahead
                    ' of the amounts.
                    rec = rec & "             "
                    rec = rec & "        "
                    'データ作成年月日まで

                    rec = rec & IIf((Dr("tb1_N0C421") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(Dr("tb1_N0C421") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Dr("tb1_N0C421") + 0)).ToString("000000000000"))
                    rec = rec & IIf((Dr("tb1_N0C422") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(Dr("tb1_N0C422") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Dr("tb1_N0C422") + 0)).ToString("000000000000"))
                    rec = rec & IIf((Dr("tb1_N0C423") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(Dr("tb1_N0C423") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Dr("tb1_N0C423") + 0)).ToString("000000000000"))
                    rec = rec & IIf((Dr("tb1_N0C424") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(Dr("tb1_N0C424") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Dr("tb1_N0C424") + 0)).ToString("000000000000"))
                    rec = rec & IIf((Dr("tb1_N0C425") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(Dr("tb1_N0C425") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Dr("tb1_N0C425") + 0)).ToString("000000000000"))
                    rec = rec & IIf((Dr("tb1_N0C426") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(Dr("tb1_N0C426") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Dr("tb1_N0C426") + 0)).ToString("000000000000"))
                    rec = rec & IIf((Dr("tb1_N0C427") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(Dr("tb1_N0C427") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Dr("tb1_N0C427") + 0)).ToString("000000000000"))
                    rec = rec & IIf((Dr("tb1_N0C428") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(Dr("tb1_N0C428") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Dr("tb1_N0C428") + 0)).ToString("000000000000"))
                    rec = rec & IIf((Dr("tb1_N0C429") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(Dr("tb1_N0C429") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Dr("tb1_N0C429") + 0)).ToString("000000000000"))
                    rec = rec & IIf((Dr("tb1_N0C430") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(Dr("tb1_N0C430") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Dr("tb1_N0C430") + 0)).ToString("000000000000"))
                    rec = rec & IIf((Dr("tb1_N0C431") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(Dr("tb1_N0C431") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Dr("tb1_N0C431") + 0)).ToString("000000000000"))
                    rec = rec & IIf((Dr("tb1_N0C432") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(Dr("tb1_N0C432") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Dr("tb1_N0C432") + 0)).ToString("000000000000"))
                    rec = rec & IIf((Dr("tb1_N0C433") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(Dr("tb1_N0C433") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Dr("tb1_N0C433") + 0)).ToString("000000000000"))
                    rec = rec & IIf((Dr("tb1_N0C434") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(Dr("tb1_N0C434") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Dr("tb1_N0C434") + 0)).ToString("000000000000"))
                    ' Amounts follow in column order 421 to 435, and reordering these lines moves
                    ' fields within the record.
                    rec = rec & IIf((Dr("tb1_N0C435") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(Dr("tb1_N0C435") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Dr("tb1_N0C435") + 0)).ToString("000000000000"))

                    ' A NULL TUKI leaves the Date default, which equals this midnight literal, so
                    ' keys1 falls back to the year of NENDO. Otherwise the year of TUKI is used.
                    If TUKI = #12:00:00 AM# Then
                        keys1(DCNT) = ND.ToString("yyyy")
                    Else
                        keys1(DCNT) = TUKI.ToString("yyyy")
                    End If

                    ' Classifies the row by its raw insurer code: 0 gives "131", 999 gives "132",
                    ' 888 gives "133", and any other code gives "231".
                    keys2(DCNT) = IIf(Dr("tb1_HCD") = 0, "131", IIf(Dr("tb1_HCD") = 999, "132", IIf(Dr("tb1_HCD") = 888, "133", "231")))
                    ' keys3 and keys4 repeat the prefecture and insurer codes written into the
                    ' record, with the same padding.
                    keys3(DCNT) = Integer.Parse(Dr("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(wHCD).ToString("000").ToString
                    keys5(DCNT) = "29"
                    ' The finished record is stored last, at the same index as its keys.
                    ary(DCNT) = rec
                Loop
            End If
        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original error as the inner
            ' exception.
            Throw New Exception("DNCOS29 " + ex.Message, ex)
        Finally
            ' Runs on both success and failure, so the reader is released either way.
            If Dr IsNot Nothing Then Dr.Dispose()
        End Try
        ' Reached only when no exception escaped; an empty result adds nothing and still returns
        ' True.
        Return True

    End Function
#End Region

#End Region

End Class
End Namespace
