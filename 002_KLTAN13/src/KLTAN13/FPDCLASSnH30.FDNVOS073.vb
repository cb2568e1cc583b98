' Reads yearly rows from 別表V年 for a range of years, optionally filtered by insurer and prefecture
' codes, and turns each row into one fixed-width text record. Each record is appended to the
' shared array ary, with matching sort or lookup values in keys1 to keys5 at the same index, all
' growing together through the shared counter DCNT. Rows with HCD 901 to 914, or with no matching
' HCD in 保険者マスタ, are never read. Because records append to whatever DCNT already holds, callers
' must reset the arrays and counter themselves if they want a fresh set.
Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    Function FDNVOS073(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim dr As OdbcDataReader = Nothing
        Dim SQLtxt As String = ""
        Dim textLine1 As String = ""

        ' The column aliases prefixed tb1_ are the names the reader loop below uses, so renaming
        ' one here means renaming it there too.
        SQLtxt = "select "
        SQLtxt += " tb1.NENDO as tb1_NENDO"
        SQLtxt += ",tb1.TCD as tb1_TCD"
        SQLtxt += ",tb1.HCD as tb1_HCD"
        SQLtxt += ",tb1.区分 as tb1_区分"
        SQLtxt += ",tb1.V_91A as tb1_V_91A"
        SQLtxt += ",tb1.V_92A as tb1_V_92A"
        SQLtxt += ",tb1.V_93A as tb1_V_93A"
        SQLtxt += ",tb1.V_94A as tb1_V_94A"
        SQLtxt += ",tb1.V_95A as tb1_V_95A"
        SQLtxt += ",tb1.V_96A as tb1_V_96A"
        SQLtxt += ",tb1.V_97A as tb1_V_97A"
        SQLtxt += ",tb1.V_98A as tb1_V_98A"
        SQLtxt += ",tb1.V_100A as tb1_V_100A"
        SQLtxt += ",tb1.V_111 as tb1_V_111"
        SQLtxt += ",tb1.V_113 as tb1_V_113"
        SQLtxt += ",tb1.V_115 as tb1_V_115"
        SQLtxt += ",tb1.V_117 as tb1_V_117"
        SQLtxt += ",tb1.V_119 as tb1_V_119"
        SQLtxt += " from 別表V年 as tb1 "

        ' An empty insurer code means all insurers; the year bounds are quoted with embedded
        ' single quotes doubled, while the numeric codes go through Val, so a non-numeric code
        ' becomes 0.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQLtxt += " WHERE tb1.NENDO BETWEEN '" & Replace(g開始年度, "'", "''") & "' AND '" & Replace(g終了年度, "'", "''") & "' AND " & "EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD=tb1.HCD)" & " AND " & "(tb1.HCD<>901 AND tb1.HCD<>902 AND tb1.HCD<>903 AND tb1.HCD<>904 AND tb1.HCD<>905 AND tb1.HCD<>906 AND tb1.HCD<>907 AND tb1.HCD<>908 AND tb1.HCD<>909 AND tb1.HCD<>910 AND tb1.HCD<>911 AND tb1.HCD<>912 AND tb1.HCD<>913 AND tb1.HCD<>914)"
        Else

            SQLtxt += " WHERE tb1.NENDO BETWEEN '" & Replace(g開始年度, "'", "''") & "' AND '" & Replace(g終了年度, "'", "''") & "' AND " & "EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD=tb1.HCD)" & " AND " & "tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " AND " & "(tb1.HCD<>901 AND tb1.HCD<>902 AND tb1.HCD<>903 AND tb1.HCD<>904 AND tb1.HCD<>905 AND tb1.HCD<>906 AND tb1.HCD<>907 AND tb1.HCD<>908 AND tb1.HCD<>909 AND tb1.HCD<>910 AND tb1.HCD<>911 AND tb1.HCD<>912 AND tb1.HCD<>913 AND tb1.HCD<>914) "
        End If
        ' The prefecture filter is appended after either WHERE branch, so an empty prefecture code
        ' leaves all prefectures in.
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            SQLtxt += " AND tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        FDNVOS073 = False
        Try

            ' The caller shares the db object; the reader is disposed in the Finally block
            ' whatever happens.
            dr = db.ExecuteSql2(SQLtxt, -1)
            If dr.HasRows Then
                Do Until dr.Read = False
                    Dim DWA_NENDO As Date = CDate(dr("tb1_NENDO"))

                    ' DCNT is incremented before use, so the first record written by a call lands
                    ' one slot past the previous count, and all seven arrays are resized to the
                    ' same upper bound.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    textLine1 = ""
                    ' The record starts with two characters cut from GetWarekiYM output, then
                    ' "0000", the two-digit TCD and three-digit HCD, for example TCD 3 and HCD 45
                    ' give "03045".
                    textLine1 += GetWarekiYM(Date.Parse(dr("tb1_NENDO"))).Substring(5, 2)
                    textLine1 += "0000"
                    textLine1 += Integer.Parse(dr("tb1_TCD")).ToString("00")
                    textLine1 += Integer.Parse(dr("tb1_HCD")).ToString("000")
                    ' Category values 2 to 5 become "V2" to "V5"; any other value, including 0,
                    ' becomes "V" plus a space, keeping the field two characters wide.
                    textLine1 += If(dr("tb1_区分") = 2, "V2", If(dr("tb1_区分") = 3, "V3", If(dr("tb1_区分") = 4, "V4", If(dr("tb1_区分") = 5, "V5", "V "))))
                    textLine1 += "07"
                    textLine1 += "2"
                    ' Today's date goes into the record, so the same data gives different output
                    ' on different days.
                    textLine1 += Date.Today.ToString("yyMMdd")
                    textLine1 += "0000"
                    ' The DIV value from 保険者マスタ is added only for HCD between "001" and "887";
                    ' otherwise one space fills the slot.
                    textLine1 += If(dr("tb1_HCD") >= "001" And dr("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " AND " & "HCD" & "=" & dr("tb1_HCD")), " ")
                    textLine1 += "             "
                    textLine1 += "             "
                    textLine1 += "        "
                    ' Each amount field is 13 characters: a sign character ("0" or "-") then the
                    ' absolute value padded to 12 digits, so -1234 becomes "-000000001234". Years
                    ' before 2006 get all zeros; the yyyyMMdd strings compare correctly as text
                    ' because both are fixed width.
                    textLine1 += If(DWA_NENDO.ToString("yyyyMMdd") >= "20060101", If(dr("tb1_V_91A") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_V_91A"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb1_V_91A") + 0)).ToString("000000000000")), "0000000000000")
                    textLine1 += If(DWA_NENDO.ToString("yyyyMMdd") >= "20060101", If(dr("tb1_V_92A") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_V_92A"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb1_V_92A") + 0)).ToString("000000000000")), "0000000000000")
                    textLine1 += If(DWA_NENDO.ToString("yyyyMMdd") >= "20060101", If(dr("tb1_V_93A") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_V_93A"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb1_V_93A") + 0)).ToString("000000000000")), "0000000000000")
                    textLine1 += If(DWA_NENDO.ToString("yyyyMMdd") >= "20060101", If(dr("tb1_V_94A") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_V_94A"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb1_V_94A") + 0)).ToString("000000000000")), "0000000000000")
                    ' This fifth field takes V_96A when the category is non-zero and V_95A when it
                    ' is 0.
                    textLine1 += If(DWA_NENDO.ToString("yyyyMMdd") >= "20060101", If(dr("tb1_区分") <> 0, If(dr("tb1_V_96A") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_V_96A"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb1_V_96A"))).ToString("000000000000")), If(dr("tb1_V_95A") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_V_95A"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb1_V_95A"))).ToString("000000000000"))), "0000000000000")
                    ' The next three fields carry V_96A, V_97A and V_98A only for category 0;
                    ' other categories get zeros there.
                    textLine1 += If(DWA_NENDO.ToString("yyyyMMdd") >= "20060101", If(dr("tb1_区分") = 0, If(dr("tb1_V_96A") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_V_96A"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb1_V_96A"))).ToString("000000000000")), "0000000000000"), "0000000000000")
                    textLine1 += If(DWA_NENDO.ToString("yyyyMMdd") >= "20060101", If(dr("tb1_区分") = 0, If(dr("tb1_V_97A") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_V_97A"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb1_V_97A"))).ToString("000000000000")), "0000000000000"), "0000000000000")
                    textLine1 += If(DWA_NENDO.ToString("yyyyMMdd") >= "20060101", If(dr("tb1_区分") = 0, If(dr("tb1_V_98A") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_V_98A"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb1_V_98A"))).ToString("000000000000")), "0000000000000"), "0000000000000")
                    ' This field is always zero.
                    textLine1 += "0000000000000"
                    ' V_100A is written only for category 2 in years from 2008 up to, but not
                    ' including, 2012.
                    textLine1 += If(DWA_NENDO.ToString("yyyyMMdd") < "20080101" Or DWA_NENDO.ToString("yyyyMMdd") >= "20120101", "0000000000000", If(dr("tb1_区分") = 2, If(dr("tb1_V_100A") >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_V_100A"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb1_V_100A"))).ToString("000000000000")), "0000000000000"))
                    ' The last five amounts, V_111 to V_119, are written for every year and
                    ' category without a date check.
                    textLine1 += If(dr("tb1_V_111") >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_V_111"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb1_V_111"))).ToString("000000000000"))
                    textLine1 += If(dr("tb1_V_113") >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_V_113"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb1_V_113"))).ToString("000000000000"))
                    textLine1 += If(dr("tb1_V_115") >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_V_115"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb1_V_115"))).ToString("000000000000"))
                    textLine1 += If(dr("tb1_V_117") >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_V_117"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb1_V_117"))).ToString("000000000000"))
                    textLine1 += If(dr("tb1_V_119") >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_V_119"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb1_V_119"))).ToString("000000000000"))


                    ' The key arrays hold the year, "3V" plus the category digit (0 for anything
                    ' outside 2 to 5), the padded TCD and HCD, and a fixed "07", all at the same
                    ' index as the record.
                    keys1(DCNT) = DWA_NENDO.ToString("yyyy")
                    keys2(DCNT) = If(dr("tb1_区分") = 2, "3V2", If(dr("tb1_区分") = 3, "3V3", If(dr("tb1_区分") = 4, "3V4", If(dr("tb1_区分") = 5, "3V5", "3V0"))))
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Integer.Parse(dr("tb1_HCD")).ToString("000")
                    keys5(DCNT) = "07"

                    ary(DCNT) = textLine1

                Loop
            End If
        Catch ex As Exception

            ' The exception is rethrown with the method name in front and the original kept as the
            ' inner exception. A failure therefore reaches the caller as an exception, not as a
            ' False result.
            Throw New Exception("FDNVOS073 " & ex.Message, ex)

        Finally
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        ' True is returned even when no rows matched and nothing was added.
        FDNVOS073 = True
    End Function

End Class
End Namespace
