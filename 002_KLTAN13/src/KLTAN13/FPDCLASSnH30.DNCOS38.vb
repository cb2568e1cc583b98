' Reads yearly rows from NENC05 for a NENDO range and one TCD (optionally one HCD), and turns each
' row into a fixed-width text record. The query keeps only HCDs that exist in 保険者マスタ and are
' flagged N_FPD=1 in 報告マスタ, and it leaves out HCD 901 to 914. Each record goes into the
' class-level array ary. Matching sort values go into keys1 to keys5 at the same index, taken from
' the shared counter DCNT. Because DCNT and the arrays persist across calls, results build up
' after any records the caller already holds.
Imports KLTAN13.Constants
Imports KLTAN13.FPDCLASS
Imports KLTAN13.ChkCode
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    Public Function DNCOS38(ByVal g開始年度 As String,
                           ByVal g終了年度 As String,
                           ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim odbReader1 As OdbcDataReader = Nothing
        Dim WHERE As String = ""
        Dim ws As String = ""
        Dim chk As Long

        WHERE = "select "
        WHERE = WHERE & " tb1.NENDO as tb1_NENDO"
        WHERE = WHERE & ",tb1.TCD as tb1_TCD"
        WHERE = WHERE & ",tb1.HCD as tb1_HCD"
        WHERE = WHERE & ",tb1.N0C556 as tb1_N0C556"
        WHERE = WHERE & ",tb1.N0C557 as tb1_N0C557"
        WHERE = WHERE & ",tb1.N0C558 as tb1_N0C558"
        WHERE = WHERE & ",tb1.N0C559 as tb1_N0C559"
        WHERE = WHERE & ",tb1.N0C560 as tb1_N0C560"
        WHERE = WHERE & ",tb1.N0C561 as tb1_N0C561"
        WHERE = WHERE & ",tb1.N0C562 as tb1_N0C562"
        WHERE = WHERE & ",tb1.N0C563 as tb1_N0C563"
        WHERE = WHERE & ",tb1.N0C564 as tb1_N0C564"
        WHERE = WHERE & ",tb1.N0C565 as tb1_N0C565"
        WHERE = WHERE & ",tb1.N0C566 as tb1_N0C566"
        WHERE = WHERE & ",tb1.N0C567 as tb1_N0C567"
        WHERE = WHERE & ",tb1.N0C568 as tb1_N0C568"
        WHERE = WHERE & ",tb1.N0C569 as tb1_N0C569"
        WHERE = WHERE & ",tb1.N0C570 as tb1_N0C570"
        WHERE = WHERE & ",tb1.TUKI As tb1_TUKI"
        WHERE = WHERE & " from NENC05 as tb1 "

        ' The TCD is joined into the SQL unquoted, so it must parse as a Long first, or an
        ' ArgumentException is thrown before any query runs.
        If Not Long.TryParse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, chk) Then Throw New ArgumentException("DNCOS38 tb1.TCD")
        ' An empty (or Nothing) HCD selects every HCD under the TCD; otherwise the query is
        ' narrowed to that single HCD.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            WHERE = WHERE & " where "
            ' The year bounds are quoted literals, so embedded single quotes are doubled; a
            ' Nothing bound becomes an empty string.
            WHERE = WHERE & " tb1.NENDO between '" & If(g開始年度, "").Replace("'", "''") & "' and '" & If(g終了年度, "").Replace("'", "''") & "'" &
            "   and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString &
            " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)" &
            "  and   (select N_FPD from 報告マスタ where TCD=tb1.TCD" &
            "   and   HCD=tb1.HCD)=1" &
            " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' As with the TCD, the HCD goes into the SQL unquoted, so it must parse as a Long.
            If Not Long.TryParse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, chk) Then Throw New ArgumentException("DNCOS38 tb1.HCD")
            WHERE = WHERE & " where "
            WHERE = WHERE & " tb1.NENDO between '" & If(g開始年度, "").Replace("'", "''") & "' and '" & If(g終了年度, "").Replace("'", "''") & "'" &
            "   and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString &
            "   and   tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString &
            " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)" &
            "  and   (select N_FPD from 報告マスタ where TCD=tb1.TCD" &
            "   and   HCD=tb1.HCD)=1" &
            " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        DNCOS38 = False
        Try
            odbReader1 = db.ExecuteSql2(WHERE, -1) '必ず"Finally"で"odbReader1.Dispose()"すること
            If odbReader1.HasRows = True Then
                Do While odbReader1.Read
                    ' DateTime(0) acts as a "no TUKI" marker, which is checked later to choose the
                    ' year for keys1.
                    Dim dtu As Date = New DateTime(0)
                    If IsDBNull(odbReader1("tb1_TUKI")) = False Then dtu = CType(odbReader1("tb1_TUKI"), Date)
                    Dim dtn As Date = CType(odbReader1("tb1_NENDO"), Date)
                    ' The OLDHCD lookup decides which code goes into the record; a result of "0"
                    ' is treated the same as no old code.
                    Dim gHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & odbReader1("tb1_TCD") & " and " & "HCD=" & odbReader1("tb1_HCD"))
                    If gHCD = "0" Then gHCD = ""
                    ' Example: if OLDHCD is "0" or empty, hcd falls back to the row's own HCD;
                    ' otherwise the old code replaces it in the record and in keys4.
                    Dim hcd As String = IIf(gHCD <> "", gHCD, odbReader1("tb1_HCD"))
                    ' DCNT is incremented before resizing, so index DCNT exists in every array;
                    ' ReDim Preserve keeps entries written by earlier rows and earlier calls.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    ws = ""
                    ' Takes the two characters at index 5 and 6 of the GetWareki result for NENDO.
                    ws += GetWareki(odbReader1("tb1_NENDO")).Substring(5, 2)
                    ws += "0000"
                    ' TCD is padded to two digits, e.g. 7 becomes "07"; the HCD on the next line
                    ' is padded to three digits, e.g. 45 becomes "045".
                    ws += Int32.Parse(odbReader1("tb1_TCD")).ToString("00").ToString
                    ws += Int32.Parse(hcd).ToString("000").ToString
                    ws += "C "
                    ws += "38"
                    ws += "2"
                    ' Today's date as yyMMdd, so the same data produces a different record on a
                    ' different day.
                    ws += System.DateTime.Today.ToString("yyMMdd").ToString
                    ws += "0000"
                    ' HCD 0, 888 and 999 write "0"; any other HCD writes its DIV from 保険者マスタ,
                    ' rounded to a whole number by the "0" format.
                    ws += IIf(odbReader1("tb1_HCD") = 0 Or odbReader1("tb1_HCD") = 888 Or odbReader1("tb1_HCD") = 999, "0", CDbl(Refer("保険者マスタ", "DIV", "TCD=" & odbReader1("tb1_TCD") & " And " & "HCD" & "=" & odbReader1("tb1_HCD")) + 0).ToString("0").ToString)
                    ' These three pieces add 34 blank characters of filler before the amount
                    ' fields.
                    ws += "             "
                    ws += "             "
                    ws += "        "
                    ' Each of the fifteen amounts is a sign character followed by a 12-digit
                    ' absolute value, e.g. -1234 becomes "-000000001234" and 500 becomes
                    ' "0000000000500"; a value with more than 12 integer digits widens the field.
                    ws += IIf(odbReader1("tb1_N0C556") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(odbReader1("tb1_N0C556") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(odbReader1("tb1_N0C556") + 0)).ToString("000000000000"))
                    ws += IIf(odbReader1("tb1_N0C557") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(odbReader1("tb1_N0C557") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(odbReader1("tb1_N0C557") + 0)).ToString("000000000000"))
                    ws += IIf(odbReader1("tb1_N0C558") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(odbReader1("tb1_N0C558") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(odbReader1("tb1_N0C558") + 0)).ToString("000000000000"))
                    ws += IIf(odbReader1("tb1_N0C559") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(odbReader1("tb1_N0C559") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(odbReader1("tb1_N0C559") + 0)).ToString("000000000000"))
                    ws += IIf(odbReader1("tb1_N0C560") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(odbReader1("tb1_N0C560") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(odbReader1("tb1_N0C560") + 0)).ToString("000000000000"))
                    ws += IIf(odbReader1("tb1_N0C561") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(odbReader1("tb1_N0C561") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(odbReader1("tb1_N0C561") + 0)).ToString("000000000000"))
                    ws += IIf(odbReader1("tb1_N0C562") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(odbReader1("tb1_N0C562") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(odbReader1("tb1_N0C562") + 0)).ToString("000000000000"))
                    ws += IIf(odbReader1("tb1_N0C563") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(odbReader1("tb1_N0C563") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(odbReader1("tb1_N0C563") + 0)).ToString("000000000000"))
                    ws += IIf(odbReader1("tb1_N0C564") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(odbReader1("tb1_N0C564") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(odbReader1("tb1_N0C564") + 0)).ToString("000000000000"))
                    ws += IIf(odbReader1("tb1_N0C565") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(odbReader1("tb1_N0C565") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(odbReader1("tb1_N0C565") + 0)).ToString("000000000000"))
                    ws += IIf(odbReader1("tb1_N0C566") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(odbReader1("tb1_N0C566") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(odbReader1("tb1_N0C566") + 0)).ToString("000000000000"))
                    ws += IIf(odbReader1("tb1_N0C567") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(odbReader1("tb1_N0C567") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(odbReader1("tb1_N0C567") + 0)).ToString("000000000000"))
                    ws += IIf(odbReader1("tb1_N0C568") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(odbReader1("tb1_N0C568") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(odbReader1("tb1_N0C568") + 0)).ToString("000000000000"))
                    ws += IIf(odbReader1("tb1_N0C569") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(odbReader1("tb1_N0C569") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(odbReader1("tb1_N0C569") + 0)).ToString("000000000000"))
                    ws += IIf(odbReader1("tb1_N0C570") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(odbReader1("tb1_N0C570") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(odbReader1("tb1_N0C570") + 0)).ToString("000000000000"))
                    ' Uses TUKI's year when TUKI was present, otherwise NENDO's year.
                    If dtu = New DateTime(0) Then
                        keys1(DCNT) = dtn.ToString("yyyy")
                    Else
                        keys1(DCNT) = dtu.ToString("yyyy")
                    End If
                    ' Maps HCD 0 to "131", 999 to "132" and 888 to "133"; every other HCD gets
                    ' "231".
                    keys2(DCNT) = IIf(odbReader1("tb1_HCD") = 0, "131", IIf(odbReader1("tb1_HCD") = 999, "132", IIf(odbReader1("tb1_HCD") = 888, "133", "231")))
                    ' keys3 and keys4 repeat the padded TCD and HCD from the record, so sorting by
                    ' keys matches the record contents.
                    keys3(DCNT) = Int32.Parse(odbReader1("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Int32.Parse(hcd).ToString("000").ToString
                    keys5(DCNT) = "38"
                    ' The finished record is stored at the same index as its keys.
                    ary(DCNT) = ws
                Loop
            End If
        Catch ex As Exception
            ' Any failure, including a bad cast or parse on a row, is rethrown with the method
            ' name prefixed and the original kept as the inner exception; rows already added
            ' before the failure stay in the arrays.
            Throw New Exception("DNCOS38 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure, so the reader is closed even when a row fails.
            If odbReader1 IsNot Nothing Then odbReader1.Dispose()
        End Try
        ' True is returned whenever the loop finishes, including when the query returns no rows
        ' and nothing is added.
        DNCOS38 = True
    End Function

End Class
End Namespace
