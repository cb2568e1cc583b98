' Builds one fixed-width text record per matching month and insurer row, along with five sort
' keys, for a range of months in one prefecture code, optionally limited to a single insurer code.
' A SQL string joins GETUC04 with GETUC05 and filters through the two master tables. The string is
' run through db.ExecuteSql2, and each row read is formatted with the helpers Refer, GetWareki,
' GetWarekiYM and HIdukeWA. Records and keys are appended to the shared arrays ary and
' keys0–keys5, using the shared counter DCNT as their common index. The caller therefore decides
' where numbering starts by setting DCNT before the call.
Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' The month bounds are compared as text in a BETWEEN. The prefecture code, and the insurer
    ''' code when it is not empty, go through Long.Parse before the Try block. A non-numeric value
    ''' therefore throws FormatException unwrapped, before any query runs.
    ''' </summary>
    Function DGCOS34(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim dr As Odbc.OdbcDataReader = Nothing

        Dim SQL As String = ""
        Dim iBusuu As String = ""

        ' Every column gets a tb1_ or tb2_ alias so that the dr.Item lookups below can name them.
        ' GETUC05 contributes only G0C510.
        SQL = "select "
        SQL &= " tb1." & "NENDO" & " as tb1_" & "NENDO"
        SQL &= ",tb1." & "TUKI" & " as tb1_" & "TUKI"
        SQL &= ",tb1." & "TCD" & " as tb1_" & "TCD"
        SQL &= ",tb1." & "HCD" & " as tb1_" & "HCD"
        SQL &= ",tb1." & "G0C496" & " as tb1_" & "G0C496"
        SQL &= ",tb1." & "G0C497" & " as tb1_" & "G0C497"
        SQL &= ",tb1." & "G0C498" & " as tb1_" & "G0C498"
        SQL &= ",tb1." & "G0C499" & " as tb1_" & "G0C499"
        SQL &= ",tb1." & "G0C500" & " as tb1_" & "G0C500"
        SQL &= ",tb1." & "G0C501" & " as tb1_" & "G0C501"
        SQL &= ",tb1." & "G0C502" & " as tb1_" & "G0C502"
        SQL &= ",tb1." & "G0C503" & " as tb1_" & "G0C503"
        SQL &= ",tb1." & "G0C504" & " as tb1_" & "G0C504"
        SQL &= ",tb1." & "G0C505" & " as tb1_" & "G0C505"
        SQL &= ",tb1." & "G0C506" & " as tb1_" & "G0C506"
        SQL &= ",tb1." & "G0C507" & " as tb1_" & "G0C507"
        SQL &= ",tb1." & "G0C508" & " as tb1_" & "G0C508"
        SQL &= ",tb1." & "G0C509" & " as tb1_" & "G0C509"
        SQL &= ",tb2." & "G0C510" & " as tb2_" & "G0C510"
        SQL &= " from GETUC04 as tb1 "
        ' The inner join on TCD, HCD and TUKI returns a row only when both tables hold that code
        ' pair for the same month.
        SQL &= " inner join GETUC05 as tb2 on tb1." & "TCD" & " =  tb2." & "TCD" & " and tb1." & "HCD" & " =  tb2." & "HCD" & " and tb1." & "TUKI" & " =  tb2." & "TUKI"
        ' An empty insurer code selects every insurer in the prefecture. Otherwise the filters are
        ' the same except for an added HCD equality.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL = SQL & " where " & " tb1." & "TUKI" & " between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'"
            ' Parsing to Long puts the code into the SQL as a bare number, so "07" becomes 7.
            SQL = SQL & "  " & " and " & " " & " tb1." & "TCD" & "=" & Long.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & ""
            ' Rows are kept only if 保険者マスタ has the same TCD/HCD pair and the G_FPD value from
            ' 報告マスタ for that pair equals 1. HCD values 901 through 914 are also excluded, compared
            ' as quoted text.
            SQL = SQL & " and " & "  " & "EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " & " tb1." & "HCD" & " and TCD=tb1." & "TCD" & ") "
            SQL = SQL & " and " & "  " & "(select G_FPD from 報告マスタ where " & " TCD=tb1." & "TCD" & ""
            SQL = SQL & "  " & " and " & " " & " HCD=tb1." & "HCD" & ")=1"
            SQL = SQL & " and " & " (tb1." & "HCD" & "<>" & "'" & "901" & "'" & " and tb1." & "HCD" & "<>" & "'" & "902" & "'" & " and tb1." & "HCD" & "<>" & "'" & "903" & "'" & " and tb1." & "HCD" & "<>" & "'" & "904" & "'" & " and tb1." & "HCD" & "<>" & "'" & "905" & "'" & " and tb1." & "HCD" & "<>" & "'" & "906" & "'" & " and tb1." & "HCD" & "<>" & "'" & "907" & "'" & " and tb1." & "HCD" & "<>" & "'" & "908" & "'" & " and tb1." & "HCD" & "<>" & "'" & "909" & "'" & " and tb1." & "HCD" & "<>" & "'" & "910" & "'" & " and tb1." & "HCD" & "<>" & "'" & "911" & "'" & " and tb1." & "HCD" & "<>" & "'" & "912" & "'" & " and tb1." & "HCD" & "<>" & "'" & "913" & "'" & " and tb1." & "HCD" & "<>" & "'" & "914" & "'" & ")"
        Else
            SQL = SQL & " where " & " tb1." & "TUKI" & " between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'"
            SQL = SQL & "  " & " and " & " " & " tb1." & "TCD" & "=" & Long.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & ""
            ' Here HCD is compared with an unquoted number, while the exclusion list below uses
            ' quoted values.
            SQL = SQL & "  " & " and " & " " & " tb1." & "HCD" & "=" & Long.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & ""
            SQL = SQL & " and " & "  " & "EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " & " tb1." & "HCD" & " and TCD=tb1." & "TCD" & ") "
            SQL = SQL & " and " & "  " & "(select G_FPD from 報告マスタ where " & " TCD=tb1." & "TCD" & ""
            SQL = SQL & "  " & " and " & " " & " HCD=tb1." & "HCD" & ")=1"
            SQL = SQL & " and " & " (tb1." & "HCD" & "<>" & "'" & "901" & "'" & " and tb1." & "HCD" & "<>" & "'" & "902" & "'" & " and tb1." & "HCD" & "<>" & "'" & "903" & "'" & " and tb1." & "HCD" & "<>" & "'" & "904" & "'" & " and tb1." & "HCD" & "<>" & "'" & "905" & "'" & " and tb1." & "HCD" & "<>" & "'" & "906" & "'" & " and tb1." & "HCD" & "<>" & "'" & "907" & "'" & " and tb1." & "HCD" & "<>" & "'" & "908" & "'" & " and tb1." & "HCD" & "<>" & "'" & "909" & "'" & " and tb1." & "HCD" & "<>" & "'" & "910" & "'" & " and tb1." & "HCD" & "<>" & "'" & "911" & "'" & " and tb1." & "HCD" & "<>" & "'" & "912" & "'" & " and tb1." & "HCD" & "<>" & "'" & "913" & "'" & " and tb1." & "HCD" & "<>" & "'" & "914" & "'" & ") "
        End If

        ' The False stays in place only until the Try completes. On failure an exception
        ' propagates instead of a return value.
        DGCOS34 = False
        Try
            dr = db.ExecuteSql2(SQL)
            If dr.HasRows Then

                Do Until dr.Read() = False
                    Dim wTuki As Date = dr.Item("tb1_" & "TUKI")
                    Dim wNENDO As Date = dr.Item("tb1_" & "NENDO")
                    Dim w保険者番号 As String = ""
                    ' An OLDHCD of "0" is treated as having no old number, so the current HCD is
                    ' used. For example, OLDHCD "0" with HCD 12 gives w保険者番号２ = 12, written later
                    ' as "012".
                    w保険者番号 = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr.Item("tb1_" & "TCD") & " and " & "HCD=" & dr.Item("tb1_" & "HCD"))
                    If w保険者番号 = "0" Then
                        w保険者番号 = ""
                    End If
                    Dim w保険者番号２ As String
                    w保険者番号２ = IIf(w保険者番号 <> "", w保険者番号, dr.Item("tb1_" & "HCD"))

                    ' DCNT is incremented before the resize, so each new record lands at the new
                    ' upper bound. keys0 is resized with the others but is not assigned in this
                    ' method.
                    DCNT = DCNT + 1

                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    iBusuu = ""

                    ' The record starts with 2 characters from the era form of NENDO and 4 from
                    ' the era year-month of TUKI, each taken from offset 5. These are followed by
                    ' the 2-digit prefecture, the 3-digit insurer, "C ", "34", "1" and today's
                    ' yyMMdd.
                    iBusuu = iBusuu & GetWareki(dr.Item("tb1_" & "NENDO")).Substring(5, 2)
                    iBusuu = iBusuu & GetWarekiYM(dr.Item("tb1_" & "TUKI")).Substring(5, 4)

                    iBusuu = iBusuu & Integer.Parse(dr.Item("tb1_" & "TCD")).ToString("00").ToString
                    iBusuu = iBusuu & Integer.Parse(w保険者番号２).ToString("000").ToString
                    iBusuu = iBusuu & "C "
                    iBusuu = iBusuu & "34"
                    iBusuu = iBusuu & "1"
                    iBusuu = iBusuu & Date.Today.ToString("yyMMdd").ToString

                    ' This picks how far back the month field reaches. For TUKI on or after
                    ' 2002-06-01 with HCD in 1–299 or equal to 999, it goes 3 months back,
                    ' otherwise 2. The yyyyMMdd strings are fixed-width, so text comparison
                    ' follows date order. For example, TUKI 2003-04-01 with HCD 150 uses the -3
                    ' shift.
                    iBusuu = iBusuu & IIf(wTuki.ToString("yyyyMMdd").ToString >= "20020601" And ((dr.Item("tb1_" & "HCD") >= 1 And dr.Item("tb1_" & "HCD") <= 299) Or (dr.Item("tb1_" & "HCD") = 999)), GetWarekiYM(HIdukeWA(dr.Item("tb1_" & "TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(dr.Item("tb1_" & "TUKI"), -2, "M")).Substring(5, 4))
                    ' For HCD between "001" and "887", the DIV value from 保険者マスタ is appended.
                    ' Other codes get a single space.
                    iBusuu = iBusuu & IIf(dr.Item("tb1_" & "HCD") >= "001" And dr.Item("tb1_" & "HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & dr.Item("tb1_" & "TCD") & " and " & "HCD" & "=" & dr.Item("tb1_" & "HCD")), " ")

                    ' These three appends add 34 spaces of padding in total.
                    iBusuu = iBusuu & "             "
                    iBusuu = iBusuu & "             "
                    iBusuu = iBusuu & "        "

                    ' Each amount is written as 13 characters: "0" for zero or positive and "-"
                    ' for negative, followed by the absolute value padded to 12 digits. For
                    ' example, -1234 becomes "-000000001234" and 56 becomes "0000000000056".
                    ' Fourteen GETUC04 amounts are followed by G0C510 from GETUC05.
                    iBusuu = iBusuu & IIf((dr.Item("tb1_" & "G0C496") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_" & "G0C496") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_" & "G0C496") + 0)).ToString("000000000000").ToString)
                    iBusuu = iBusuu & IIf((dr.Item("tb1_" & "G0C497") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_" & "G0C497") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_" & "G0C497") + 0)).ToString("000000000000").ToString)
                    iBusuu = iBusuu & IIf((dr.Item("tb1_" & "G0C498") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_" & "G0C498") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_" & "G0C498") + 0)).ToString("000000000000").ToString)
                    iBusuu = iBusuu & IIf((dr.Item("tb1_" & "G0C499") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_" & "G0C499") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_" & "G0C499") + 0)).ToString("000000000000").ToString)
                    iBusuu = iBusuu & IIf((dr.Item("tb1_" & "G0C500") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_" & "G0C500") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_" & "G0C500") + 0)).ToString("000000000000").ToString)
                    iBusuu = iBusuu & IIf((dr.Item("tb1_" & "G0C501") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_" & "G0C501") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_" & "G0C501") + 0)).ToString("000000000000").ToString)
                    iBusuu = iBusuu & IIf((dr.Item("tb1_" & "G0C502") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_" & "G0C502") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_" & "G0C502") + 0)).ToString("000000000000").ToString)
                    iBusuu = iBusuu & IIf((dr.Item("tb1_" & "G0C503") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_" & "G0C503") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_" & "G0C503") + 0)).ToString("000000000000").ToString)
                    iBusuu = iBusuu & IIf((dr.Item("tb1_" & "G0C504") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_" & "G0C504") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_" & "G0C504") + 0)).ToString("000000000000").ToString)
                    iBusuu = iBusuu & IIf((dr.Item("tb1_" & "G0C505") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_" & "G0C505") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_" & "G0C505") + 0)).ToString("000000000000").ToString)
                    iBusuu = iBusuu & IIf((dr.Item("tb1_" & "G0C506") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_" & "G0C506") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_" & "G0C506") + 0)).ToString("000000000000").ToString)
                    iBusuu = iBusuu & IIf((dr.Item("tb1_" & "G0C507") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_" & "G0C507") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_" & "G0C507") + 0)).ToString("000000000000").ToString)
                    iBusuu = iBusuu & IIf((dr.Item("tb1_" & "G0C508") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_" & "G0C508") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_" & "G0C508") + 0)).ToString("000000000000").ToString)
                    iBusuu = iBusuu & IIf((dr.Item("tb1_" & "G0C509") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_" & "G0C509") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_" & "G0C509") + 0)).ToString("000000000000").ToString)
                    iBusuu = iBusuu & IIf((dr.Item("tb2_" & "G0C510") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb2_" & "G0C510") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr.Item("tb2_" & "G0C510") + 0)).ToString("000000000000").ToString)

                    ' keys1 holds the four-digit year as text, for example "2003".
                    If IsDBNull(wTuki) Then keys1(DCNT) = wNENDO.ToString("yyyy") Else keys1(DCNT) = wTuki.ToString("yyyy")
                    ' keys2 classifies the insurer code: 0 gives 2C1, 999 gives 2C2, 888 gives
                    ' 2C3, and anything else gives 2C4. keys3 and keys4 repeat the padded codes
                    ' from the record, and keys5 repeats its "34".
                    keys2(DCNT) = IIf(dr.Item("tb1_" & "HCD") = 0, "2C1", IIf(dr.Item("tb1_" & "HCD") = 999, "2C2", IIf(dr.Item("tb1_" & "HCD") = 888, "2C3", "2C4")))
                    keys3(DCNT) = Integer.Parse(dr.Item("tb1_" & "TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(w保険者番号２).ToString("000").ToString
                    keys5(DCNT) = "34"

                    ' The record shares index DCNT with its keys, so callers can pair ary with
                    ' keys1–keys5 by position.
                    ary(DCNT) = iBusuu
                Loop

            End If

        Catch ex As Exception
            ' Any failure while querying or formatting is rethrown with the method name as a
            ' prefix, and the original is kept as InnerException.
            Throw New Exception("DGCOS34 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finished or threw partway, in which case
            ' records already appended remain in the arrays.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        ' True is returned whenever the query and loop complete, including when no rows matched
        ' and nothing was appended.
        DGCOS34 = True
    End Function
End Class
End Namespace
