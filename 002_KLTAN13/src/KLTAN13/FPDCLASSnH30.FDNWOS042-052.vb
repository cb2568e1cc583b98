' Reads yearly rows from table 入所老人年 for a range of years and turns each row into one fixed-width
' text record. FDNWOS042 and FDNWOS052 share the same filters and record header, and differ only
' in which W columns they read and the code written into the record. Both add to the class-level
' arrays ary and keys0 to keys5 at the shared counter DCNT. Calls in any order keep adding after
' the current last entry, and output from earlier calls stays in place. Each function returns True
' once its reader has been read to the end and disposed.
Imports System.Data.Odbc
Imports System.Math

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    '入所老人年 
    Public Function FDNWOS042(g開始年度 As String, g終了年度 As String,
                              gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' Reads the W51 to W60 columns, leaving out W58, and writes records tagged "04" into ary,
        ' with the parts used as keys into keys1 to keys5.
        Dim dr As OdbcDataReader = Nothing
        Dim w_sqlText As String = ""
        Dim w_csv As String
        Dim w_int As Integer
        Dim w_day As Date

        w_sqlText = ""
        w_sqlText += "select "
        w_sqlText += " tb1.NENDO as tb1_NENDO"
        w_sqlText += ",tb1.TCD as tb1_TCD"
        w_sqlText += ",tb1.HCD as tb1_HCD"
        w_sqlText += ",tb1.W51 as tb1_W51"
        w_sqlText += ",tb1.W52 as tb1_W52"
        w_sqlText += ",tb1.W53 as tb1_W53"
        w_sqlText += ",tb1.W54 as tb1_W54"
        w_sqlText += ",tb1.W55 as tb1_W55"
        w_sqlText += ",tb1.W56 as tb1_W56"
        w_sqlText += ",tb1.W57 as tb1_W57"
        w_sqlText += ",tb1.W59 as tb1_W59"
        w_sqlText += ",tb1.W60 as tb1_W60"

        w_sqlText += " from 入所老人年 as tb1 "

        ' Both branches keep rows whose year falls between the start and end years, inclusive,
        ' whose HCD exists in 保険者マスタ, and whose HCD is not in the excluded list 901 to 914; the
        ' second branch also matches one HCD.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            w_sqlText += " WHERE tb1.NENDO BETWEEN '" & Replace(g開始年度, "'", "''") & "' AND '" & Replace(g終了年度, "'", "''") & "'" _
                       & " AND EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD=tb1.HCD)" _
                       & " AND (tb1.HCD<>901 AND tb1.HCD<>902 AND tb1.HCD<>903 AND tb1.HCD<>904" _
                       & " AND tb1.HCD<>905 AND tb1.HCD<>906 AND tb1.HCD<>907 AND tb1.HCD<>908" _
                       & " AND tb1.HCD<>909 AND tb1.HCD<>910 AND tb1.HCD<>911 AND tb1.HCD<>912" _
                       & " AND tb1.HCD<>913 AND tb1.HCD<>914)"
        Else
            ' CLng runs here, before the Try block, so a non-numeric HCD argument throws
            ' InvalidCastException without the function-name prefix that the Catch adds.
            w_sqlText += " WHERE tb1.NENDO BETWEEN '" & Replace(g開始年度, "'", "''") & "' AND '" & Replace(g終了年度, "'", "''") & "'" _
                       & " AND EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD=tb1.HCD)" _
                       & " AND tb1.HCD=" & CLng(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) _
                       & " AND (tb1.HCD<>901 AND tb1.HCD<>902 AND tb1.HCD<>903 AND tb1.HCD<>904" _
                       & " AND tb1.HCD<>905 AND tb1.HCD<>906 AND tb1.HCD<>907 AND tb1.HCD<>908" _
                       & " AND tb1.HCD<>909 AND tb1.HCD<>910 AND tb1.HCD<>911 AND tb1.HCD<>912" _
                       & " AND tb1.HCD<>913 AND tb1.HCD<>914) "
        End If
        ' Val reads only the leading number of the argument, so "13" filters on TCD=13 and a
        ' string with no leading digits filters on TCD=0.
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            w_sqlText += " AND tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        ' The function never actually returns this False: an error is rethrown, and the normal
        ' path ends by setting True.
        FDNWOS042 = False
        Try
            dr = db.ExecuteSql2(w_sqlText, -1)
            ' A query with no rows skips the loop and leaves DCNT and the arrays unchanged.
            If dr.HasRows = True Then

                While dr.Read = True

                    w_day = CDate(dr("tb1_NENDO"))

                    ' DCNT is raised before any array is grown, so each row lands at the new DCNT
                    ' index, and all seven arrays stay the same length.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ' keys0 grows in step with the other arrays, but no value is written to it
                    ' here.
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    w_csv = ""
                    ' The NENDO value is parsed, turned back into a string in the current culture,
                    ' passed to GetWarekiYM, and then the two characters starting at index 5 of
                    ' the result are kept.
                    w_csv += GetWarekiYM(CStr(Date.Parse(dr("tb1_NENDO")))).Substring(5, 2)
                    w_csv += "0000"
                    ' TCD and HCD are padded with zeros to 2 and 3 digits; for example TCD 7 and
                    ' HCD 12 give "07" and "012".
                    w_int = Integer.Parse(dr("tb1_TCD"))
                    w_csv += w_int.ToString("00")
                    w_int = Integer.Parse(dr("tb1_HCD"))
                    w_csv += w_int.ToString("000")
                    w_csv += "W "
                    w_csv += "04"
                    w_csv += "2"
                    ' Today's date goes into the record as yyMMdd, so the same data written on
                    ' different days gives different records.
                    w_csv += Date.Today.ToString("yyMMdd")
                    w_csv += "0000"
                    ' Refer is called with TCD and HCD only when HCD falls between "001" and "887"
                    ' by this comparison; otherwise this field is a single space.
                    w_csv += If((dr("tb1_HCD") >= "001") And (dr("tb1_HCD") <= "887"), Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " AND " & "HCD" & "=" & dr("tb1_HCD")), " ")
                    w_csv += "             " '得点分けたもの
                    w_csv += "             " '処遇改善加算分
                    w_csv += "        "
                    ' Each numeric field is 13 characters wide, so these five all-zero fields keep
                    ' the positions of the value fields that follow fixed.
                    w_csv += "0000000000000"
                    w_csv += "0000000000000"
                    w_csv += "0000000000000"
                    w_csv += "0000000000000"
                    w_csv += "0000000000000"
                    ' Each value becomes a sign character plus 12 zero-padded digits of its
                    ' absolute value: 1234 gives "0000000001234" and -56 gives "-000000000056". A
                    ' number longer than 12 digits widens the field and shifts every later field.
                    w_csv += If(dr("tb1_W51") >= 0, "0" & (Math.Abs(Decimal.Parse(dr("tb1_W51")))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(dr("tb1_W51")))).ToString("000000000000"))    'A
                    w_csv += If(dr("tb1_W52") >= 0, "0" & (Math.Abs(Decimal.Parse(dr("tb1_W52")))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(dr("tb1_W52")))).ToString("000000000000"))    'B
                    w_csv += If(dr("tb1_W53") >= 0, "0" & (Math.Abs(Decimal.Parse(dr("tb1_W53")))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(dr("tb1_W53")))).ToString("000000000000"))    'C
                    w_csv += If(dr("tb1_W54") >= 0, "0" & (Math.Abs(Decimal.Parse(dr("tb1_W54")))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(dr("tb1_W54")))).ToString("000000000000"))    'D
                    w_csv += If(dr("tb1_W55") >= 0, "0" & (Math.Abs(Decimal.Parse(dr("tb1_W55")))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(dr("tb1_W55")))).ToString("000000000000"))    'E
                    w_csv += If(dr("tb1_W56") >= 0, "0" & (Math.Abs(Decimal.Parse(dr("tb1_W56")))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(dr("tb1_W56")))).ToString("000000000000"))    'F
                    w_csv += If(dr("tb1_W57") >= 0, "0" & (Math.Abs(Decimal.Parse(dr("tb1_W57")))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(dr("tb1_W57")))).ToString("000000000000"))    'G
                    ' An all-zero field stands between W57 and W59, taking the place of W58, which
                    ' is not selected.
                    w_csv += "0000000000000"
                    w_csv += If(dr("tb1_W59") >= 0, "0" & (Math.Abs(Decimal.Parse(dr("tb1_W59")))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(dr("tb1_W59")))).ToString("000000000000"))    'I
                    w_csv += If(dr("tb1_W60") >= 0, "0" & (Math.Abs(Decimal.Parse(dr("tb1_W60")))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(dr("tb1_W60")))).ToString("000000000000"))     'J
                    ' keys1 holds the four-digit year from NENDO, keys3 and keys4 hold the padded
                    ' TCD and HCD, and keys5 holds the same "04" that was written into the record.
                    keys1(DCNT) = w_day.ToString("yyyy")
                    keys2(DCNT) = "5W0"
                    w_int = Integer.Parse(dr("tb1_TCD"))
                    keys3(DCNT) = w_int.ToString("00")
                    w_int = Integer.Parse(dr("tb1_HCD"))
                    keys4(DCNT) = w_int.ToString("000")
                    keys5(DCNT) = "04"
                    ary(DCNT) = w_csv

                End While
            End If

            ' Jumping to NextStep after the Try still runs the Finally block first, so the reader
            ' is disposed before True is set.
            GoTo NextStep
        Catch ex As Exception
            ' The original exception is kept as InnerException, and the function name is added to
            ' the front of its message.
            Throw New Exception("FDNWOS042 " + ex.Message, ex)
        Finally
            ' dr is still Nothing if ExecuteSql2 itself failed, and this check keeps Dispose from
            ' running on Nothing.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
' Execution reaches this label only when no exception was raised.
NextStep:
        'エラーなければここでTrue
        FDNWOS042 = True

    End Function

    '入所老人年
    Public Function FDNWOS052(g開始年度 As String, g終了年度 As String,
                              gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' Uses the same filters and record layout as FDNWOS042, but reads W61, W62, W63 and W65
        ' and tags its records "05".
        Dim dr As OdbcDataReader = Nothing
        Dim w_sqlText As String = ""
        Dim w_csv As String
        Dim w_int As Integer
        Dim w_day As Date

        w_sqlText = ""
        w_sqlText += "select "
        w_sqlText += " tb1.NENDO as tb1_NENDO"
        w_sqlText += ",tb1.TCD as tb1_TCD"
        w_sqlText += ",tb1.HCD as tb1_HCD"
        w_sqlText += ",tb1.W61 as tb1_W61"
        w_sqlText += ",tb1.W62 as tb1_W62"
        w_sqlText += ",tb1.W63 as tb1_W63"
        w_sqlText += ",tb1.W65 as tb1_W65"

        w_sqlText += " from 入所老人年 as tb1 "

        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            w_sqlText += " WHERE tb1.NENDO BETWEEN '" & Replace(g開始年度, "'", "''") & "' AND '" & Replace(g終了年度, "'", "''") & "'" _
                       & " AND EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD=tb1.HCD)" _
                       & " AND (tb1.HCD<>901 AND tb1.HCD<>902 AND tb1.HCD<>903 AND tb1.HCD<>904" _
                       & " AND tb1.HCD<>905 AND tb1.HCD<>906 AND tb1.HCD<>907 AND tb1.HCD<>908" _
                       & " AND tb1.HCD<>909 AND tb1.HCD<>910 AND tb1.HCD<>911 AND tb1.HCD<>912" _
                       & " AND tb1.HCD<>913 AND tb1.HCD<>914)"
        Else
            w_sqlText += " WHERE tb1.NENDO BETWEEN '" & Replace(g開始年度, "'", "''") & "' AND '" & Replace(g終了年度, "'", "''") & "'" _
                       & " AND EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD=tb1.HCD)" _
                       & " AND tb1.HCD=" & CLng(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) _
                       & " AND (tb1.HCD<>901 AND tb1.HCD<>902 AND tb1.HCD<>903 AND tb1.HCD<>904" _
                       & " AND tb1.HCD<>905 AND tb1.HCD<>906 AND tb1.HCD<>907 AND tb1.HCD<>908" _
                       & " AND tb1.HCD<>909 AND tb1.HCD<>910 AND tb1.HCD<>911 AND tb1.HCD<>912" _
                       & " AND tb1.HCD<>913 AND tb1.HCD<>914) "
        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            w_sqlText += " AND tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        FDNWOS052 = False
        Try
            dr = db.ExecuteSql2(w_sqlText, -1)
            If dr.HasRows = True Then

                While dr.Read = True

                    w_day = CDate(dr("tb1_NENDO"))

                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    w_csv = ""
                    ' This header repeats FDNWOS042 character for character except for the "05"
                    ' code, so records from both functions line up column by column.
                    w_csv += GetWarekiYM(CStr(Date.Parse(dr("tb1_NENDO")))).Substring(5, 2)
                    w_csv += "0000"
                    w_int = Integer.Parse(dr("tb1_TCD"))
                    w_csv += w_int.ToString("00")
                    w_int = Integer.Parse(dr("tb1_HCD"))
                    w_csv += w_int.ToString("000")
                    w_csv += "W "
                    w_csv += "05"
                    w_csv += "2"
                    w_csv += Date.Today.ToString("yyMMdd")
                    w_csv += "0000"
                    ' The DIV lookup follows the same HCD range rule as in FDNWOS042.
                    w_csv += If((dr("tb1_HCD") >= "001") And (dr("tb1_HCD") <= "887"), Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " AND " & "HCD" & "=" & dr("tb1_HCD")), " ")
                    w_csv += "             " '得点分けたもの
                    w_csv += "             " '処遇改善加算分
                    w_csv += "        "

                    ' Values use the same 13-character signed layout as in FDNWOS042, with W61 to
                    ' W63 in the first three numeric fields.
                    w_csv += If(dr("tb1_W61") >= 0, "0" & (Math.Abs(Decimal.Parse(dr("tb1_W61")))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(dr("tb1_W61")))).ToString("000000000000"))
                    w_csv += If(dr("tb1_W62") >= 0, "0" & (Math.Abs(Decimal.Parse(dr("tb1_W62")))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(dr("tb1_W62")))).ToString("000000000000"))
                    w_csv += If(dr("tb1_W63") >= 0, "0" & (Math.Abs(Decimal.Parse(dr("tb1_W63")))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(dr("tb1_W63")))).ToString("000000000000"))
                    ' This zero field takes the place of W64, which is not selected, so W65 stays
                    ' in the fifth field.
                    w_csv += "0000000000000"
                    w_csv += If(dr("tb1_W65") >= 0, "0" & (Math.Abs(Decimal.Parse(dr("tb1_W65")))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(dr("tb1_W65")))).ToString("000000000000"))
                    ' Ten all-zero fields pad the record to 15 numeric fields, the same count
                    ' FDNWOS042 writes.
                    w_csv += "0000000000000"
                    w_csv += "0000000000000"
                    w_csv += "0000000000000"
                    w_csv += "0000000000000"
                    w_csv += "0000000000000"
                    w_csv += "0000000000000"
                    w_csv += "0000000000000"
                    w_csv += "0000000000000"
                    w_csv += "0000000000000"
                    w_csv += "0000000000000"
                    keys1(DCNT) = w_day.ToString("yyyy")
                    keys2(DCNT) = "5W0"
                    w_int = Integer.Parse(dr("tb1_TCD"))
                    keys3(DCNT) = w_int.ToString("00")
                    w_int = Integer.Parse(dr("tb1_HCD"))
                    keys4(DCNT) = w_int.ToString("000")
                    ' keys2 is "5W0" in both functions, so keys5 ("04" or "05") is the key that
                    ' tells records of the two functions apart for the same year, TCD and HCD.
                    keys5(DCNT) = "05"
                    ary(DCNT) = w_csv

                End While
            End If

            GoTo NextStep
        Catch ex As Exception
            Throw New Exception("FDNWOS052 " + ex.Message, ex)
        Finally
            If dr IsNot Nothing Then dr.Dispose()
        End Try
' As in FDNWOS042, True is set only on the path without an exception.
NextStep:
        'エラーなければここでTrue
        FDNWOS052 = True

    End Function

End Class
End Namespace
