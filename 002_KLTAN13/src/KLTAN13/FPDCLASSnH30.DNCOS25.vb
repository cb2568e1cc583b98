Imports KLTAN13.xClass
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    '
    '


    Public Function DNCOS25(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        '
        Dim dr As System.Data.Odbc.OdbcDataReader = Nothing
        Dim strSQL1 As String = ""
        Dim strWRK As String = ""
        '
        strSQL1 = "select "
        strSQL1 &= " tb1.NENDO as tb1_NENDO"
        strSQL1 &= ",tb1.TCD as tb1_TCD"
        strSQL1 &= ",tb1.HCD as tb1_HCD"
        strSQL1 &= ",tb1.N0C361 as tb1_N0C361"
        strSQL1 &= ",tb1.N0C362 as tb1_N0C362"
        strSQL1 &= ",tb1.N0C363 as tb1_N0C363"
        strSQL1 &= ",tb1.N0C364 as tb1_N0C364"
        strSQL1 &= ",tb1.N0C365 as tb1_N0C365"
        strSQL1 &= ",tb1.N0C366 as tb1_N0C366"
        strSQL1 &= ",tb1.N0C367 as tb1_N0C367"
        strSQL1 &= ",tb1.N0C368 as tb1_N0C368"
        strSQL1 &= ",tb1.N0C369 as tb1_N0C369"
        strSQL1 &= ",tb1.N0C370 as tb1_N0C370"
        strSQL1 &= ",tb1.N0C371 as tb1_N0C371"
        ' The last four amounts come from NENC02 and are written after the eleven NENC0 amounts,
        ' so the select order is the order of the amount fields in the record.
        strSQL1 &= ",tb2.N0C372 as tb2_N0C372"
        strSQL1 &= ",tb2.N0C373 as tb2_N0C373"
        strSQL1 &= ",tb2.N0C374 as tb2_N0C374"
        strSQL1 &= ",tb2.N0C375 as tb2_N0C375"
        strSQL1 &= ",tb1.TUKI As tb1_TUKI"
        ' Each returned row yields exactly one record and one set of keys.
        strSQL1 &= " from NENC0 as tb1 "
        ' The inner join keeps only years that have rows in both tables.
        strSQL1 &= " inner join NENC02 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.NENDO =  tb2.NENDO"
        '    
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' With no insurer given, every insurer of the prefecture is included except codes 901
            ' to 914. Only insurers found in the insurer master whose report master N_FPD is 1 are
            ' kept. Quotes in the years are doubled, and Val turns a non-numeric prefecture into
            ' 0.
            strSQL1 &= " where " & _
                 " tb1.NENDO between " & "'" & Replace(g開始年度, "'", "''") & "'" & " and " & "'" & Replace(g終了年度, "'", "''") & "'" & _
                 "   and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() & _
                 " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                 " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " & _
                 " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Val reads only leading digits, so "12a" gives 12, and a code with no leading digit
            ' gives 0, which selects the rows stored under insurer 0.
            strSQL1 &= " where " & _
                " tb1.NENDO between " & "'" & Replace(g開始年度, "'", "''") & "'" & " and " & "'" & Replace(g終了年度, "'", "''") & "'" & _
                "   and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() & _
                "   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() & _
                " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " & _
                " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DNCOS25 = False
        Try
            '
            dr = db.ExecuteSql2(strSQL1, -1)
            ' With no rows the loop is skipped and DCNT and the arrays stay as they were.
            If dr.HasRows Then
                ' Read returns False after the last row, which ends the loop.
                Do Until dr.Read = False
                    ' Declared inside the loop with an initializer, so it is reset on each row and
                    ' a null TUKI never takes the previous row's value.
                    Dim wTUKI As Date = DateTime.MinValue
                    If Not IsDBNull(dr("tb1_TUKI")) Then
                        wTUKI = dr("tb1_TUKI")
                    End If
                    ' NENDO is converted straight to a Date; a null or non-date value throws and
                    ' aborts the call, leaving the records already appended in place.
                    Dim S_NENDO As Date = dr("tb1_NENDO")

                    ' An OLDHCD of "0" means there is no old number; when one exists, it replaces
                    ' HCD in the record and in keys4.
                    Dim wOLDHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    If wOLDHCD = "0" Then
                        wOLDHCD = ""
                    End If
                    ' IIf returns Object, so the database HCD is turned into text here; for
                    ' example, with no old number and HCD 7 the text is "7", later padded to
                    ' "007".
                    Dim WHCD As String = IIf(wOLDHCD <> "", wOLDHCD, dr("tb1_HCD"))
                    '
                    DCNT = DCNT + 1
                    '
                    ReDim Preserve ary(DCNT)
                    ' ary and all six key arrays are grown together so the index DCNT is valid in
                    ' each; keys0 gets a new slot but nothing is stored in it here, so that slot
                    ' stays Nothing.
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    '
                    strWRK = ""
                    ' GetWareki must return at least 7 characters; the two at index 5 are kept.
                    strWRK &= GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    ' The first two characters hold the year taken from GetWareki; these four
                    ' zeros fill a fixed field.
                    strWRK &= "0000"
                    ' Prefecture is zero-padded to two digits, for example 1 becomes "01".
                    strWRK &= Integer.Parse(dr("tb1_TCD")).ToString("00").ToString()
                    ' Uses WHCD, so an old insurer number from the master goes into the record; a
                    ' non-numeric OLDHCD makes Integer.Parse throw.
                    strWRK &= Integer.Parse(WHCD).ToString("000").ToString()
                    strWRK &= "C "
                    ' The record code "25" is also stored in keys5. The header runs era year 2,
                    ' zeros 4, prefecture 2, insurer 3, "C " 2, code 2, "2" 1, date 6, zeros 4,
                    ' then the division and 34 spaces.
                    strWRK &= "25"
                    strWRK &= "2"
                    ' This is the date of the run, not of the data, so running on another day
                    ' gives a different record.
                    strWRK &= DateTime.Today.ToString("yyMMdd").ToString()
                    ' A fixed "0000" rather than the current time, so only the date part varies
                    ' between runs.
                    strWRK &= "0000"
                    '
                    strWRK &= IIf(CBool(dr("tb1_HCD") = 0 Or dr("tb1_HCD") = 888 Or dr("tb1_HCD") = 999), "0", (Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0).ToString("0").ToString())
                    ' Thirteen spaces, followed by another thirteen and then eight, keep the
                    ' amount fields at a fixed offset whenever the division is one character.
                    strWRK &= "             "
                    '
                    strWRK &= "             " ' 特定健診対象者数          NULL
                    strWRK &= "        " ' 特定健診対象者集計結果  HED0
                    '
                    strWRK &= IIf(CBool((dr("tb1_N0C361") + 0) >= 0), "0" & Math.Abs(Decimal.Parse(dr("tb1_N0C361") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0C361") + 0)).ToString("000000000000"))
                    ' Each amount becomes 13 characters: "0" or "-" and then the absolute value in
                    ' 12 digits; for example 5678 gives "0000000005678" and -1234 gives
                    ' "-000000001234". A fraction such as 12.7 is rounded to 000000000013, and
                    ' more than 12 digits widens the field.
                    strWRK &= IIf(CBool((dr("tb1_N0C362") + 0) >= 0), "0" & Math.Abs(Decimal.Parse(dr("tb1_N0C362") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0C362") + 0)).ToString("000000000000"))
                    strWRK &= IIf(CBool((dr("tb1_N0C363") + 0) >= 0), "0" & Math.Abs(Decimal.Parse(dr("tb1_N0C363") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0C363") + 0)).ToString("000000000000"))
                    strWRK &= IIf(CBool((dr("tb1_N0C364") + 0) >= 0), "0" & Math.Abs(Decimal.Parse(dr("tb1_N0C364") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0C364") + 0)).ToString("000000000000"))
                    strWRK &= IIf(CBool((dr("tb1_N0C365") + 0) >= 0), "0" & Math.Abs(Decimal.Parse(dr("tb1_N0C365") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0C365") + 0)).ToString("000000000000"))
                    strWRK &= IIf(CBool((dr("tb1_N0C366") + 0) >= 0), "0" & Math.Abs(Decimal.Parse(dr("tb1_N0C366") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0C366") + 0)).ToString("000000000000"))
                    strWRK &= IIf(CBool((dr("tb1_N0C367") + 0) >= 0), "0" & Math.Abs(Decimal.Parse(dr("tb1_N0C367") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0C367") + 0)).ToString("000000000000"))
                    strWRK &= IIf(CBool((dr("tb1_N0C368") + 0) >= 0), "0" & Math.Abs(Decimal.Parse(dr("tb1_N0C368") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0C368") + 0)).ToString("000000000000"))
                    strWRK &= IIf(CBool((dr("tb1_N0C369") + 0) >= 0), "0" & Math.Abs(Decimal.Parse(dr("tb1_N0C369") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0C369") + 0)).ToString("000000000000"))
                    strWRK &= IIf(CBool((dr("tb1_N0C370") + 0) >= 0), "0" & Math.Abs(Decimal.Parse(dr("tb1_N0C370") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0C370") + 0)).ToString("000000000000"))
                    strWRK &= IIf(CBool((dr("tb1_N0C371") + 0) >= 0), "0" & Math.Abs(Decimal.Parse(dr("tb1_N0C371") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0C371") + 0)).ToString("000000000000"))
                    ' From here the values come from the NENC02 columns (tb2_), using the same
                    ' 13-character layout.
                    strWRK &= IIf(CBool((dr("tb2_N0C372") + 0) >= 0), "0" & Math.Abs(Decimal.Parse(dr("tb2_N0C372") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb2_N0C372") + 0)).ToString("000000000000"))
                    strWRK &= IIf(CBool((dr("tb2_N0C373") + 0) >= 0), "0" & Math.Abs(Decimal.Parse(dr("tb2_N0C373") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb2_N0C373") + 0)).ToString("000000000000"))
                    strWRK &= IIf(CBool((dr("tb2_N0C374") + 0) >= 0), "0" & Math.Abs(Decimal.Parse(dr("tb2_N0C374") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb2_N0C374") + 0)).ToString("000000000000"))
                    ' After this fifteenth amount, a record with a one-character division is 61 +
                    ' 15 × 13 = 256 characters long; a longer division, prefecture or insurer code
                    ' shifts and lengthens it.
                    strWRK &= IIf(CBool((dr("tb2_N0C375") + 0) >= 0), "0" & Math.Abs(Decimal.Parse(dr("tb2_N0C375") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb2_N0C375") + 0)).ToString("000000000000"))
                    '
                    If wTUKI = Nothing Then
                        ' wTUKI still equal to Date.MinValue means no TUKI was found, so the
                        ' fiscal year supplies the year key.
                        keys1(DCNT) = S_NENDO.ToString("yyyy")
                    Else
                        ' A TUKI value, when present, supplies the year key in place of NENDO, so
                        ' two rows of one fiscal year can get different year keys.
                        keys1(DCNT) = wTUKI.ToString("yyyy")
                    End If
                    ' Insurer type sort key: 0 gives 131, 999 gives 132, 888 gives 133, and any
                    ' other insurer gives 231.
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "131",
                                                IIf(dr("tb1_HCD") = 999, "132",
                                                IIf(dr("tb1_HCD") = 888, "133", "231")))
                    ' Same two-digit formatting as the prefecture field in the record, so key and
                    ' record agree.
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString()
                    ' Uses WHCD like the record, while keys2 and the division test above use the
                    ' row's current HCD.
                    keys4(DCNT) = Integer.Parse(WHCD).ToString("000").ToString()
                    ' Matches the record code "25" written into strWRK, keeping these records
                    ' apart from those with other codes in the shared arrays.
                    keys5(DCNT) = "25"
                    '
                    ary(DCNT) = strWRK
                Loop
            End If
        Catch ex As Exception
            ' The method name is added to the message and the inner exception is kept, so a
            ' failure reaches the caller as an exception rather than as False.
            Throw New Exception("DNCOS25 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether or not the loop fails.
            If dr IsNot Nothing Then
                ' Disposing the reader here also covers the rethrow path from the Catch block.
                dr.Dispose()
            End If
        End Try
        ' True is also returned when no rows matched.
        DNCOS25 = True
    End Function
End Class
End Namespace
