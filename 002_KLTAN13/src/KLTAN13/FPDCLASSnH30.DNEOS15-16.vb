' Builds fixed-width text records from NENE0 rows and appends each record, together with its sort
' keys, to the class's shared arrays ary and keys0 to keys5, with DCNT as the running count.
' DNEOS15 and DNEOS16 run the same filtered query over a year range and a prefecture code, and can
' be limited to one HCD. Each row becomes one record with a common header followed by fifteen
' 13-character numeric fields. The two methods differ only in the type code ("15" or "16") and in
' the first numeric field. Because both grow the same arrays from DCNT, records from successive
' calls accumulate rather than replace one another.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Returns True whenever the query and the record building finish. A failure is raised as an
    ''' exception instead of returning False.
    ''' </summary>
    Public Function DNEOS15(g開始年度 As String, g終了年度 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim result As Boolean = False
        Dim reader As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim buf As String = ""

        ' NENE0 
        strSQL = "select "
        ' Only TUKI may be DBNull in the loop below. NENDO, TCD and HCD are converted without a
        ' null check, so a null in any of them raises an exception.
        strSQL &= " tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.N0E211 as tb1_N0E211"
        strSQL &= ",tb1.TUKI As tb1_TUKI"
        strSQL &= " from NENE0 as tb1 "
        ' An empty HCD argument selects every qualifying HCD under the prefecture. Any other value
        ' adds an exact HCD match.
        If (gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "") Then
            ' Single quotes in the year strings are doubled so the literals stay closed. The
            ' prefecture code goes through Val, so non-numeric text becomes 0 (for example, "abc"
            ' becomes 0 and "12x" becomes 12). Rows are kept only if the HCD exists in 保険者マスタ for
            ' the same TCD, 報告マスタ has N_FPD = 1 for that pair, and the HCD is not one of 901 to
            ' 914.
            strSQL &= " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'   and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            strSQL &= " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'   and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        Try

            reader = db.ExecuteSql2(strSQL, -1)
            If (reader.HasRows = True) Then
                Do While (reader.Read())
                    Dim BaseTUKI As Date = New Date
                    ' When TUKI is null, BaseTUKI stays at the default Date. The year-key step
                    ' below checks for that default.
                    If (IsDBNull(reader("tb1_TUKI")) = False) Then BaseTUKI = reader("tb1_TUKI")
                    Dim dbNENDO As Date = reader("tb1_NENDO")

                    ' The OLDHCD value replaces the row's HCD in the record and in keys4 when it
                    ' is non-empty. A value of "0" is treated as empty, so the current HCD is
                    ' used.
                    Dim tmpHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & reader("tb1_TCD") & " and " & "HCD=" & reader("tb1_HCD"))
                    If (tmpHCD = "0") Then tmpHCD = ""
                    Dim strHCD As String = IIf(tmpHCD <> "", tmpHCD, reader("tb1_HCD"))

                    ' DCNT is incremented before the arrays are resized, so each new record goes
                    ' into the last slot, at index DCNT. Every array is kept at the same upper
                    ' bound.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    buf = ""
                    ' The record starts with the two characters at offset 5 of GetWareki's result
                    ' for NENDO.
                    buf &= GetWareki(reader("tb1_NENDO")).Substring(5, 2)
                    buf &= "0000"
                    buf &= Integer.Parse(reader("tb1_TCD")).ToString("00").ToString
                    ' Integer.Parse fails on a non-numeric OLDHCD, and the Catch below reports
                    ' that failure. The "000" format pads short values, so 7 becomes "007", while
                    ' longer values keep all their digits and widen the record.
                    buf &= Integer.Parse(strHCD).ToString("000").ToString
                    buf &= "E "
                    buf &= "15"
                    buf &= "2"
                    buf &= Date.Today.ToString("yyMMdd").ToString
                    buf &= "0000"
                    ' HCD values 0, 888 and 999 always get "0" here. Any other HCD gets the DIV
                    ' value from 保険者マスタ, forced to a number by the + 0 and written with no
                    ' padding.
                    buf &= IIf(reader("tb1_HCD") = 0 Or reader("tb1_HCD") = 888 Or reader("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & reader("tb1_TCD") & " And " & "HCD" & "=" & reader("tb1_HCD")) + 0).ToString("0").ToString)
                    ' Blank padding of 13 + 13 + 8 characters comes before the numeric fields.
                    buf &= "             "
                    buf &= "             "
                    buf &= "        "

                    ' Only rows whose NENDO is on or after 2018-01-01 carry N0E211. The yyyyMMdd
                    ' text compares correctly as a string because it has a fixed width. The value
                    ' is written as a sign character plus 12 digits, so 500 becomes
                    ' "0000000000500" and -1234 becomes "-000000001234". Earlier years get
                    ' thirteen zeros.
                    buf &= If(dbNENDO.ToString("yyyyMMdd") >= "20180101", IIf(reader("tb1_N0E211") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0E211"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0E211"))).ToString("000000000000")), "0000000000000")


                    ' Fourteen more zero fields follow, which makes fifteen 13-character numeric
                    ' fields, the same count DNEOS16 writes.
                    buf &= "0000000000000"
                    buf &= "0000000000000"
                    buf &= "0000000000000"
                    buf &= "0000000000000"
                    buf &= "0000000000000"
                    buf &= "0000000000000"
                    buf &= "0000000000000"
                    buf &= "0000000000000"
                    buf &= "0000000000000"
                    buf &= "0000000000000"
                    buf &= "0000000000000"
                    buf &= "0000000000000"
                    buf &= "0000000000000"
                    buf &= "0000000000000"

                    ' BaseTUKI still equals the default Date only when TUKI was null. In that case
                    ' the year key falls back to NENDO.
                    If (BaseTUKI = Nothing) Then
                        ' 月別データが無い場合
                        keys1(DCNT) = dbNENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = BaseTUKI.ToString("yyyy")
                    End If

                    ' The category key is "151" for HCD 0, "152" for 999, "153" for 888, and "251"
                    ' for every other HCD.
                    keys2(DCNT) = IIf(reader("tb1_HCD") = 0, "151", IIf(reader("tb1_HCD") = 999, "152", IIf(reader("tb1_HCD") = 888, "153", "251")))
                    keys3(DCNT) = Integer.Parse(reader("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(strHCD).ToString("000").ToString
                    keys5(DCNT) = "15"
                    ary(DCNT) = buf
                Loop

            End If
        Catch ex As Exception
            ' Any failure is rethrown with the method name in front of the message and the
            ' original exception kept as the inner exception. Records already appended for earlier
            ' rows stay in the shared arrays.
            Throw New Exception("DNEOS15 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure.
            If (reader IsNot Nothing) Then reader.Dispose()
        End Try

        ' A query that returns no rows still reaches this point and reports True, with DCNT
        ' unchanged.
        result = True
        Return result
    End Function
    ''' <summary>
    ''' Uses the same selection, header and keys as DNEOS15, but every numeric field is zero and the
    ''' type code is "16". N0E211 is not read.
    ''' </summary>
    Public Function DNEOS16(g開始年度 As String, g終了年度 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim result As Boolean = False
        Dim reader As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim buf As String = ""

        ' NENE0 
        strSQL = "select "
        strSQL &= " tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.TUKI As tb1_TUKI"
        strSQL &= " from NENE0 as tb1 "
        If (gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "") Then
            strSQL &= " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'   and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            strSQL &= " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'   and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        Try

            reader = db.ExecuteSql2(strSQL, -1)
            If (reader.HasRows = True) Then
                Do While (reader.Read())
                    Dim BaseTUKI As Date = New Date
                    If (IsDBNull(reader("tb1_TUKI")) = False) Then BaseTUKI = reader("tb1_TUKI")
                    Dim dbNENDO As Date = reader("tb1_NENDO")

                    Dim tmpHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & reader("tb1_TCD") & " and " & "HCD=" & reader("tb1_HCD"))
                    If (tmpHCD = "0") Then tmpHCD = ""
                    Dim strHCD As String = IIf(tmpHCD <> "", tmpHCD, reader("tb1_HCD"))

                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    buf = ""
                    buf &= GetWareki(reader("tb1_NENDO")).Substring(5, 2)
                    buf &= "0000"
                    buf &= Integer.Parse(reader("tb1_TCD")).ToString("00").ToString
                    buf &= Integer.Parse(strHCD).ToString("000").ToString
                    buf &= "E "
                    ' This type code, written both in the record and in keys5, is the only header
                    ' difference from DNEOS15.
                    buf &= "16"
                    buf &= "2"
                    buf &= Date.Today.ToString("yyMMdd").ToString
                    buf &= "0000"
                    buf &= IIf(reader("tb1_HCD") = 0 Or reader("tb1_HCD") = 888 Or reader("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & reader("tb1_TCD") & " And " & "HCD" & "=" & reader("tb1_HCD")) + 0).ToString("0").ToString)

                    buf &= "             "
                    buf &= "             "
                    buf &= "        "

                    ' All fifteen numeric fields are zero-filled, so the record length matches a
                    ' DNEOS15 record.
                    buf &= "0000000000000"
                    buf &= "0000000000000"
                    buf &= "0000000000000"
                    buf &= "0000000000000"
                    buf &= "0000000000000"
                    buf &= "0000000000000"
                    buf &= "0000000000000"
                    buf &= "0000000000000"
                    buf &= "0000000000000"
                    buf &= "0000000000000"
                    buf &= "0000000000000"
                    buf &= "0000000000000"
                    buf &= "0000000000000"
                    buf &= "0000000000000"
                    buf &= "0000000000000"

                    If (BaseTUKI = Nothing) Then
                        ' 月別データが無い場合
                        keys1(DCNT) = dbNENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = BaseTUKI.ToString("yyyy")
                    End If

                    keys2(DCNT) = IIf(reader("tb1_HCD") = 0, "151", IIf(reader("tb1_HCD") = 999, "152", IIf(reader("tb1_HCD") = 888, "153", "251")))
                    keys3(DCNT) = Integer.Parse(reader("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(strHCD).ToString("000").ToString
                    ' keys5 repeats the record type so entries can be told apart after records
                    ' from both methods are combined in the shared arrays.
                    keys5(DCNT) = "16"
                    ary(DCNT) = buf
                Loop

            End If
        Catch ex As Exception
            ' Rethrows with the method name in front of the message. Records already appended for
            ' earlier rows stay in the shared arrays.
            Throw New Exception("DNEOS16 " & ex.Message, ex)
        Finally
            If (reader IsNot Nothing) Then reader.Dispose()
        End Try

        result = True
        Return result
    End Function

End Class
End Namespace
