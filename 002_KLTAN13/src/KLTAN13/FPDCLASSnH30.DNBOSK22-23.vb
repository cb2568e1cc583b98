' Builds fixed-width 256-character text records from NENB県 rows and appends them to the class's
' shared arrays. Each method selects rows in a year range for one prefecture code, or for one
' insurer code when one is given, and keeps only rows whose insurer is in 保険者マスタ and whose 報告マスタ
' N_FPD is 1. Each row raises the shared counter DCNT, grows ary and keys0–keys5 to match, then
' stores the record in ary and its key parts in keys1–keys5. DNBOSK22 writes a record of zero
' amounts with kind "22", and DNBOSK23 fills the last eleven amount fields from N0B335–N0B345 with
' kind "23".
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Returns True once all matching rows are appended, and an empty result also returns True. Any
    ''' failure inside the Try is rethrown with the method name in front of the message, so False is
    ''' never returned.
    ''' </summary>
    Public Function DNBOSK22(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim RtnFlag As Boolean
        Dim ds As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim tmpstr3 As String = ""

        ' The aliased column names are the keys used later by ds("...") lookups.
        sql = "select "
        sql += " tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.TUKI As tb1_TUKI"
        sql += " from NENB県 as tb1 "
        ' An empty insurer code means every insurer in the prefecture. Otherwise an HCD filter is
        ' added.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' The year bounds are quoted text with single quotes doubled. The prefecture and
            ' insurer codes go through CLng, which throws on empty or non-numeric input before the
            ' Try is reached, so that error is not wrapped.
            sql += " where " & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' "
            sql += "  and " & "  tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString
            ' The EXISTS and N_FPD=1 conditions restrict output to insurers registered in the
            ' master table and flagged for this report.
            sql += " and " & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            sql += " and " & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD " & "  and " & "  HCD=tb1.HCD)=1"
        Else
            sql += " where " & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' "
            sql += "  and " & "  tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString
            sql += "   and " & "  tb1.HCD=" & CLng(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString
            sql += " and " & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            sql += " and " & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD " & "  and " & "  HCD=tb1.HCD)=1 "
        End If
        RtnFlag = False
        Try
            ' The reader comes from the class's db helper and is disposed in Finally whether or
            ' not a row fails.
            ds = db.ExecuteSql2(sql, -1)
            If ds.HasRows = True Then
                While ds.Read
                    ' When TUKI is null this stays the default Date, which equals Nothing in the
                    ' check that picks keys1.
                    Dim T対象年月 As Date = New Date
                    If IsDBNull(ds("tb1_TUKI")) = False Then
                        T対象年月 = ds("tb1_TUKI")
                    End If
                    ' NENDO must convert to Date here; keys1 uses its year as the fallback.
                    Dim T処理年月 As Date = ds("tb1_NENDO")

                    Dim vC_SHB As String
                    Dim vC_SBT As Integer
                    Dim vD_SBT As Date

                    ' This code is fixed, so keys4 always becomes "777", the same as the literal
                    ' in the record.
                    vC_SHB = "777"

                    ' DCNT is incremented before the arrays are resized, so the new row uses index
                    ' DCNT. Every array stays DCNT+1 long and in step with the others. keys0 is
                    ' resized but not assigned here.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    tmpstr3 = ""
                    ' Substring(5, 2) always yields two characters, or throws if the era string is
                    ' too short.
                    tmpstr3 += GetWareki(ds("tb1_NENDO")).Substring(5, 2)
                    tmpstr3 += "0000"
                    vC_SBT = Integer.Parse(ds("tb1_TCD"))
                    ' Prefecture code 5 becomes "05". A code of 100 or more gives three characters
                    ' and shifts every later field.
                    tmpstr3 += vC_SBT.ToString("00").ToString
                    tmpstr3 += "777"
                    tmpstr3 += "B "
                    tmpstr3 += "22"
                    tmpstr3 += "2"
                    ' The stamp is the run date as yyMMdd, not a date from the row.
                    vD_SBT = Date.Today
                    tmpstr3 += vD_SBT.ToString("yyMMdd").ToString
                    tmpstr3 += "0000"
                    tmpstr3 += "0"
                    ' Three blank fields (13+13+8) pad the record to 61 characters before the
                    ' amounts.
                    tmpstr3 += "             "
                    tmpstr3 += "             "
                    tmpstr3 += "        "
                    ' Fifteen 13-character zero amounts bring the total to 61+195 = 256
                    ' characters.
                    tmpstr3 += "0000000000000"
                    tmpstr3 += "0000000000000"
                    tmpstr3 += "0000000000000"
                    tmpstr3 += "0000000000000"
                    tmpstr3 += "0000000000000"
                    tmpstr3 += "0000000000000"
                    tmpstr3 += "0000000000000"
                    tmpstr3 += "0000000000000"
                    tmpstr3 += "0000000000000"
                    tmpstr3 += "0000000000000"
                    tmpstr3 += "0000000000000"
                    tmpstr3 += "0000000000000"
                    tmpstr3 += "0000000000000"
                    tmpstr3 += "0000000000000"
                    tmpstr3 += "0000000000000"

                    ' Prefers the TUKI year and falls back to the NENDO year when TUKI was null.
                    If T対象年月 = Nothing Then
                        keys1(DCNT) = T処理年月.ToString("yyyy")
                    Else
                        keys1(DCNT) = T対象年月.ToString("yyyy")
                    End If
                    keys2(DCNT) = "124"
                    keys3(DCNT) = Integer.Parse(ds("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(vC_SHB).ToString("000").ToString
                    ' keys5 repeats the record kind written into the record.
                    keys5(DCNT) = "22"

                    ary(DCNT) = tmpstr3

                End While
            End If
        Catch ex As Exception
            ' Wrapping keeps the original exception as InnerException while adding the method
            ' name.
            Throw New Exception("DNBOSK22 " & ex.Message, ex)
        Finally
            If ds IsNot Nothing Then ds.Dispose()
        End Try
        ' Reached only when nothing was thrown, so the flag is always True on return.
        RtnFlag = True
        Return RtnFlag
    End Function

    ''' <summary>
    ''' Uses the same query filters, key values and layout as DNBOSK22. It differs in the kind code
    ''' and in the eleven amount columns it reads.
    ''' </summary>
    Public Function DNBOSK23(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim RtnFlag As Boolean
        Dim ds As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim tmpstr3 As String = ""

        sql = "select "
        sql += " tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TCD as tb1_TCD"
        ' N0B335–N0B345 supply the 5th to 15th amount fields in selection order.
        sql += ",tb1.N0B335 as tb1_N0B335"
        sql += ",tb1.N0B336 as tb1_N0B336"
        sql += ",tb1.N0B337 as tb1_N0B337"
        sql += ",tb1.N0B338 as tb1_N0B338"
        sql += ",tb1.N0B339 as tb1_N0B339"
        sql += ",tb1.N0B340 as tb1_N0B340"
        sql += ",tb1.N0B341 as tb1_N0B341"
        sql += ",tb1.N0B342 as tb1_N0B342"
        sql += ",tb1.N0B343 as tb1_N0B343"
        sql += ",tb1.N0B344 as tb1_N0B344"
        sql += ",tb1.N0B345 as tb1_N0B345"
        sql += ",tb1.TUKI As tb1_TUKI"
        sql += " from NENB県 as tb1 "
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql += " where " & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' "
            sql += "  and " & "  tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString
            sql += " and " & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            sql += " and " & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD " & "  and " & "  HCD=tb1.HCD)=1"
        Else
            sql += " where " & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' "
            sql += "  and " & "  tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString
            sql += "   and " & "  tb1.HCD=" & CLng(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString
            sql += " and " & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            sql += " and " & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD " & "  and " & "  HCD=tb1.HCD)=1 "
        End If
        RtnFlag = False
        Try
            ds = db.ExecuteSql2(sql, -1)
            If ds.HasRows = True Then
                While ds.Read
                    Dim T対象年月 As Date = New Date
                    If IsDBNull(ds("tb1_TUKI")) = False Then
                        T対象年月 = ds("tb1_TUKI")
                    End If
                    Dim T処理年月 As Date = ds("tb1_NENDO")

                    Dim vC_SHB As String
                    Dim vC_SBT As Integer
                    Dim vD_SBT As Date
                    Dim vSETKIN As Decimal

                    vC_SHB = "777"

                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    tmpstr3 = ""
                    tmpstr3 += GetWareki(ds("tb1_NENDO")).Substring(5, 2)
                    tmpstr3 += "0000"
                    vC_SBT = Integer.Parse(ds("tb1_TCD"))
                    tmpstr3 += vC_SBT.ToString("00").ToString
                    tmpstr3 += "777"
                    tmpstr3 += "B "
                    ' Kind code "23" separates these records from DNBOSK22's "22" in both the
                    ' record and keys5.
                    tmpstr3 += "23"
                    tmpstr3 += "2"
                    vD_SBT = Date.Today
                    tmpstr3 += vD_SBT.ToString("yyMMdd").ToString
                    tmpstr3 += "0000"
                    tmpstr3 += "0"
                    tmpstr3 += "             "
                    tmpstr3 += "             "
                    tmpstr3 += "        "
                    ' The first four amount fields stay zero, as in DNBOSK22.
                    tmpstr3 += "0000000000000"
                    tmpstr3 += "0000000000000"
                    tmpstr3 += "0000000000000"
                    tmpstr3 += "0000000000000"
                    ' Each amount is a sign character followed by the absolute value padded to 12
                    ' digits. For example, 500 becomes "0000000000500" and -1234 becomes
                    ' "-000000001234". An absolute value above twelve digits widens the field and
                    ' shifts the rest. IIf evaluates both branches, so both format calls run.
                    tmpstr3 += IIf(ds("tb1_N0B335") >= 0, "0" & Math.Abs(Decimal.Parse(ds("tb1_N0B335"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ds("tb1_N0B335"))).ToString("000000000000"))
                    tmpstr3 += IIf(ds("tb1_N0B336") >= 0, "0" & Math.Abs(Decimal.Parse(ds("tb1_N0B336"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ds("tb1_N0B336"))).ToString("000000000000"))
                    tmpstr3 += IIf(ds("tb1_N0B337") >= 0, "0" & Math.Abs(Decimal.Parse(ds("tb1_N0B337"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ds("tb1_N0B337"))).ToString("000000000000"))
                    tmpstr3 += IIf(ds("tb1_N0B338") >= 0, "0" & Math.Abs(Decimal.Parse(ds("tb1_N0B338"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ds("tb1_N0B338"))).ToString("000000000000"))
                    tmpstr3 += IIf(ds("tb1_N0B339") >= 0, "0" & Math.Abs(Decimal.Parse(ds("tb1_N0B339"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ds("tb1_N0B339"))).ToString("000000000000"))
                    tmpstr3 += IIf(ds("tb1_N0B340") >= 0, "0" & Math.Abs(Decimal.Parse(ds("tb1_N0B340"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ds("tb1_N0B340"))).ToString("000000000000"))
                    tmpstr3 += IIf(ds("tb1_N0B341") >= 0, "0" & Math.Abs(Decimal.Parse(ds("tb1_N0B341"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ds("tb1_N0B341"))).ToString("000000000000"))
                    tmpstr3 += IIf(ds("tb1_N0B342") >= 0, "0" & Math.Abs(Decimal.Parse(ds("tb1_N0B342"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ds("tb1_N0B342"))).ToString("000000000000"))
                    tmpstr3 += IIf(ds("tb1_N0B343") >= 0, "0" & Math.Abs(Decimal.Parse(ds("tb1_N0B343"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ds("tb1_N0B343"))).ToString("000000000000"))
                    tmpstr3 += IIf(ds("tb1_N0B344") >= 0, "0" & Math.Abs(Decimal.Parse(ds("tb1_N0B344"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ds("tb1_N0B344"))).ToString("000000000000"))
                    tmpstr3 += IIf(ds("tb1_N0B345") >= 0, "0" & Math.Abs(Decimal.Parse(ds("tb1_N0B345"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ds("tb1_N0B345"))).ToString("000000000000"))

                    If T対象年月 = Nothing Then
                        keys1(DCNT) = T処理年月.ToString("yyyy")
                    Else
                        keys1(DCNT) = T対象年月.ToString("yyyy")
                    End If
                    keys2(DCNT) = "124"
                    keys3(DCNT) = Integer.Parse(ds("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(vC_SHB).ToString("000").ToString
                    ' The keys match DNBOSK22 except for this kind code.
                    keys5(DCNT) = "23"

                    ' The finished record is stored in ary at the same index as its keys.
                    ary(DCNT) = tmpstr3

                End While
            End If
        Catch ex As Exception
            ' Errors from any of the eleven amount conversions end up here with the DNBOSK23
            ' prefix.
            Throw New Exception("DNBOSK23 " & ex.Message, ex)
        Finally
            ' The reader is released here even when a row throws midway. Rows appended before the
            ' failure stay in the arrays.
            If ds IsNot Nothing Then ds.Dispose()
        End Try
        RtnFlag = True
        Return RtnFlag
    End Function


End Class
End Namespace
