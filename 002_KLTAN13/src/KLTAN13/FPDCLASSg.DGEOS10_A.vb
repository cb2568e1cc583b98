' Builds fixed-width text records from GETUE0 for one prefecture code and a billing-month range,
' optionally narrowed to one insurer code, and appends them to arrays held by the class. The query
' keeps only rows whose insurer exists in 保険者マスタ, whose 報告マスタ row has G_FPD = 1, and whose HCD is
' not 901 through 914. Each row becomes one string in ary and matching key parts in keys1 to
' keys5, all at the index DCNT, which the method increments and uses to grow every array. Amount
' columns become 13-character signed fields, and date cutoffs on NENDO and TUKI pick an amount,
' zeros or blanks for each.
Option Explicit On
Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class FPDCLASSg
    ''' <summary>
    ''' An empty insurer number selects all insurers; a non-empty one, like the prefecture number,
    ''' must parse as an Integer.
    ''' </summary>
    Public Function DGEOS10_A(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim myReader As OdbcDataReader = Nothing

        Dim SQL As String = ""
        Dim w出力文字列 As String = ""

        SQL = "select "
        SQL &= " tb1.NENDO as tb1_NENDO"
        SQL &= ",tb1.TUKI as tb1_TUKI"
        SQL &= ",tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"

        SQL &= ",tb1.G0E150 as tb1_G0E150"
        SQL &= ",tb1.G0E147 as tb1_G0E147"
        SQL &= ",tb1.G0E136 as tb1_G0E136"
        SQL &= ",tb1.G0E137 as tb1_G0E137"
        SQL &= ",tb1.G0E138 as tb1_G0E138"
        SQL &= ",tb1.G0E139 as tb1_G0E139"
        SQL &= ",tb1.G0E140 as tb1_G0E140"
        SQL &= ",tb1.G0E141 as tb1_G0E141"
        SQL &= ",tb1.G0E142 as tb1_G0E142"
        SQL &= ",tb1.G0E143 as tb1_G0E143"
        SQL &= ",tb1.G0E144 as tb1_G0E144"
        SQL &= ",tb1.G0E148 as tb1_G0E148"
        SQL &= ",tb1.G0E149 as tb1_G0E149"
        SQL &= ",tb1.G0E150_A as tb1_G0E150_A"


        SQL &= " from GETUE0 as tb1 "
        ' The two branches differ only in the extra HCD condition.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL &= " where "
            ' Doubling single quotes keeps each bound inside its string literal; BETWEEN includes
            ' both bounds.
            SQL &= " tb1.TUKI between " & "'" & g開始年月.Replace("'", "''") & "'" & " and " & "'" & g終了年月.Replace("'", "''") & "'"
            SQL &= "   and "
            ' Integer.Parse runs before the Try, so a non-numeric prefecture throws a plain
            ' FormatException, not the wrapped one; "07" is written into the SQL as 7.
            SQL &= "  tb1.TCD" & "=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString()
            SQL &= " and "
            SQL &= "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)"
            SQL &= "  and "
            ' If 報告マスタ has no row for the pair, the subquery yields NULL, the comparison is not
            ' true, and the row is dropped.
            SQL &= "  (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
            SQL &= " and "
            SQL &= " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' " &
                    "and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' " &
                    "and tb1.HCD<>'913' and tb1.HCD<>'914')"

        Else

            SQL &= " where "
            SQL &= " tb1.TUKI between " & "'" & g開始年月.Replace("'", "''") & "'" & " and " & "'" & g終了年月.Replace("'", "''") & "'"
            SQL &= "   and "
            SQL &= "  tb1.TCD" & "=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString()
            SQL &= "   and "
            ' Parsing drops leading zeros, so "001" becomes HCD=1.
            SQL &= "  tb1.HCD" & "=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString()
            SQL &= " and "
            SQL &= "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)"
            SQL &= "  and "
            SQL &= "  (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
            SQL &= " and "
            SQL &= " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' " &
                   "and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' " &
                   "and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' The Catch rethrows, so a failure reaches the caller as an exception and a finished call
        ' returns True.
        DGEOS10_A = False
        Try
            myReader = CType(db.ExecuteSql2(SQL), OdbcDataReader)

            ' With no rows, nothing is appended and DCNT keeps its value.
            If myReader.HasRows() Then
                Do While myReader.Read

                    ' CDate throws on a NULL or unparsable column, and the Catch wraps that error.
                    Dim w請求年月 As Date = CDate(myReader("tb1_TUKI"))
                    Dim w年度 As Date = CDate(myReader("tb1_NENDO"))


                    Dim ocd As String
                    ' An OLDHCD of "0" counts as no old code.
                    ocd = Refer("保険者マスタ", "OLDHCD", "TCD=" & myReader("tb1_TCD") & " and " & "HCD=" & myReader("tb1_HCD"))
                    If ocd = "0" Then
                        ocd = ""
                    End If
                    ' When an old code exists, it replaces HCD in the insurer field and in keys4.
                    ' HCD itself still drives the DIV lookup and keys2.
                    Dim hとん As String = IIf(ocd <> "", ocd, myReader("tb1_HCD"))

                    ' Each amount becomes a sign character plus 12 zero-padded digits: 1234 gives
                    ' "0000000001234" and -1234 gives "-000000001234". IIf evaluates both
                    ' branches, so both parses run for every row. These two values are used only
                    ' in the last field.
                    Dim w総計合_A As String = IIf(myReader("tb1_G0E150_A") >= 0, "0" & System.Math.Abs(Decimal.Parse(CType(myReader("tb1_G0E150_A"), String))).ToString("000000000000").ToString(), "-" & System.Math.Abs(Decimal.Parse(CType(myReader("tb1_G0E150_A"), String))).ToString("000000000000").ToString())
                    Dim w総計合 As String = IIf(myReader("tb1_G0E150") >= 0, "0" & System.Math.Abs(Decimal.Parse(CType(myReader("tb1_G0E150"), String))).ToString("000000000000").ToString(), "-" & System.Math.Abs(Decimal.Parse(CType(myReader("tb1_G0E150"), String))).ToString("000000000000").ToString())


                    ' DCNT and the arrays are class state, so repeated calls keep appending. Every
                    ' array is resized together to keep the indexes aligned, and keys0 is resized
                    ' here but not set.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    w出力文字列 = ""

                    ' Characters 1–2 come from NENDO and 3–6 from TUKI. Substring throws if a
                    ' helper returns fewer characters than needed.
                    w出力文字列 &= GetWareki(CType(myReader("tb1_NENDO"), String)).Substring(5, 2)
                    w出力文字列 &= GetWarekiYM(CType(myReader("tb1_TUKI"), String)).Substring(5, 4)
                    Dim ww出力文字列 As String = w出力文字列
                    ' Prefecture takes 2 digits (7 becomes "07") and insurer 3 digits (1 becomes
                    ' "001"), which puts the record at 11 characters.
                    w出力文字列 = ww出力文字列 & Integer.Parse(CType(myReader("tb1_TCD"), String)).ToString("00").ToString        '都道府県番号
                    Dim www出力文字列 As String = w出力文字列
                    w出力文字列 = www出力文字列 & Integer.Parse(hとん).ToString("000").ToString        '保険者番号
                    ' These literals fill characters 12–16; the "10" matches keys5.
                    w出力文字列 &= "E "
                    w出力文字列 &= "10"
                    w出力文字列 &= "1"

                    Dim wwww出力文字列 As String = w出力文字列
                    ' Characters 17–22 hold the run date, so the same data yields different
                    ' records on different days.
                    w出力文字列 = wwww出力文字列 & System.DateTime.Today.ToString("yyMMdd").ToString         '当月日付
                    w出力文字列 &= GetWarekiYM(CType(myReader("tb1_TUKI"), String)).Substring(5, 4)       '対象年月

                    ' Only an HCD from 001 to 887 gets the master's DIV; other codes get one
                    ' blank. IIf still calls Refer for every row.
                    w出力文字列 = w出力文字列 & IIf(myReader("tb1_HCD") >= "001" And myReader("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & myReader("tb1_TCD") & " and " & "HCD" & "=" & myReader("tb1_HCD")), " ")


                    ' The era tests short-circuit, so Decimal.Parse runs on an amount only when the
                    ' era picks it, not when it picks zeros or blanks. A NULL or non-numeric column
                    ' then throws.
                    w出力文字列 &= If(w年度.ToString("yyyyMMdd") >= "20080101", "0000000000000", If(w年度.ToString("yyyyMMdd") >= "20000101", IIf(myReader("tb1_G0E150") >= 0, "0" & System.Math.Abs(Decimal.Parse(CType(myReader("tb1_G0E150"), String))).ToString("000000000000").ToString(), "-" & System.Math.Abs(Decimal.Parse(CType(myReader("tb1_G0E150"), String))).ToString("000000000000").ToString()), "             "))


                    ' The yyyyMMdd strings have fixed-width digits, so text comparison matches
                    ' date order. G0E147 follows the same era rule as G0E150, and eight blanks
                    ' follow it.
                    w出力文字列 &= If(w年度.ToString("yyyyMMdd") >= "20080101", "0000000000000", If(w年度.ToString("yyyyMMdd") >= "20000101", IIf(myReader("tb1_G0E147") >= 0, "0" & System.Math.Abs(Decimal.Parse(CType(myReader("tb1_G0E147"), String))).ToString("000000000000").ToString(), "-" & System.Math.Abs(Decimal.Parse(CType(myReader("tb1_G0E147"), String))).ToString("000000000000").ToString()), "             "))
                    w出力文字列 &= "        "

                    ' The nine columns G0E136 to G0E144 are zeros when NENDO is on or after
                    ' 2008-01-01 and the signed amount otherwise; If skips the parse in the zero
                    ' case.
                    w出力文字列 &= If(w年度.ToString("yyyyMMdd") >= "20080101", "0000000000000", IIf(myReader("tb1_G0E136") >= 0, "0" & System.Math.Abs(Decimal.Parse(CType(myReader("tb1_G0E136"), String))).ToString("000000000000").ToString(), "-" & System.Math.Abs(Decimal.Parse(CType(myReader("tb1_G0E136"), String))).ToString("000000000000").ToString()))
                    w出力文字列 &= If(w年度.ToString("yyyyMMdd") >= "20080101", "0000000000000", IIf(myReader("tb1_G0E137") >= 0, "0" & System.Math.Abs(Decimal.Parse(CType(myReader("tb1_G0E137"), String))).ToString("000000000000").ToString(), "-" & System.Math.Abs(Decimal.Parse(CType(myReader("tb1_G0E137"), String))).ToString("000000000000").ToString()))
                    w出力文字列 &= If(w年度.ToString("yyyyMMdd") >= "20080101", "0000000000000", IIf(myReader("tb1_G0E138") >= 0, "0" & System.Math.Abs(Decimal.Parse(CType(myReader("tb1_G0E138"), String))).ToString("000000000000").ToString(), "-" & System.Math.Abs(Decimal.Parse(CType(myReader("tb1_G0E138"), String))).ToString("000000000000").ToString()))
                    w出力文字列 &= If(w年度.ToString("yyyyMMdd") >= "20080101", "0000000000000", IIf(myReader("tb1_G0E139") >= 0, "0" & System.Math.Abs(Decimal.Parse(CType(myReader("tb1_G0E139"), String))).ToString("000000000000").ToString(), "-" & System.Math.Abs(Decimal.Parse(CType(myReader("tb1_G0E139"), String))).ToString("000000000000").ToString()))
                    w出力文字列 &= If(w年度.ToString("yyyyMMdd") >= "20080101", "0000000000000", IIf(myReader("tb1_G0E140") >= 0, "0" & System.Math.Abs(Decimal.Parse(CType(myReader("tb1_G0E140"), String))).ToString("000000000000").ToString(), "-" & System.Math.Abs(Decimal.Parse(CType(myReader("tb1_G0E140"), String))).ToString("000000000000").ToString()))
                    w出力文字列 &= If(w年度.ToString("yyyyMMdd") >= "20080101", "0000000000000", IIf(myReader("tb1_G0E141") >= 0, "0" & System.Math.Abs(Decimal.Parse(CType(myReader("tb1_G0E141"), String))).ToString("000000000000").ToString(), "-" & System.Math.Abs(Decimal.Parse(CType(myReader("tb1_G0E141"), String))).ToString("000000000000").ToString()))
                    w出力文字列 &= If(w年度.ToString("yyyyMMdd") >= "20080101", "0000000000000", IIf(myReader("tb1_G0E142") >= 0, "0" & System.Math.Abs(Decimal.Parse(CType(myReader("tb1_G0E142"), String))).ToString("000000000000").ToString(), "-" & System.Math.Abs(Decimal.Parse(CType(myReader("tb1_G0E142"), String))).ToString("000000000000").ToString()))
                    w出力文字列 &= If(w年度.ToString("yyyyMMdd") >= "20080101", "0000000000000", IIf(myReader("tb1_G0E143") >= 0, "0" & System.Math.Abs(Decimal.Parse(CType(myReader("tb1_G0E143"), String))).ToString("000000000000").ToString(), "-" & System.Math.Abs(Decimal.Parse(CType(myReader("tb1_G0E143"), String))).ToString("000000000000").ToString()))
                    w出力文字列 &= If(w年度.ToString("yyyyMMdd") >= "20080101", "0000000000000", IIf(myReader("tb1_G0E144") >= 0, "0" & System.Math.Abs(Decimal.Parse(CType(myReader("tb1_G0E144"), String))).ToString("000000000000").ToString(), "-" & System.Math.Abs(Decimal.Parse(CType(myReader("tb1_G0E144"), String))).ToString("000000000000").ToString()))

                    ' These two fields are always zeros.
                    w出力文字列 &= "0000000000000"
                    w出力文字列 &= "0000000000000"

                    ' G0E147 to G0E149 carry amounts only when NENDO is before 2000, so G0E147
                    ' fills exactly one of its two positions, by era.
                    w出力文字列 &= If(w年度.ToString("yyyyMMdd") >= "20000101", "0000000000000", IIf(myReader("tb1_G0E147") >= 0, "0" & System.Math.Abs(Decimal.Parse(CType(myReader("tb1_G0E147"), String))).ToString("000000000000").ToString(), "-" & System.Math.Abs(Decimal.Parse(CType(myReader("tb1_G0E147"), String))).ToString("000000000000").ToString()))
                    w出力文字列 &= If(w年度.ToString("yyyyMMdd") >= "20000101", "0000000000000", IIf(myReader("tb1_G0E148") >= 0, "0" & System.Math.Abs(Decimal.Parse(CType(myReader("tb1_G0E148"), String))).ToString("000000000000").ToString(), "-" & System.Math.Abs(Decimal.Parse(CType(myReader("tb1_G0E148"), String))).ToString("000000000000").ToString()))
                    w出力文字列 &= If(w年度.ToString("yyyyMMdd") >= "20000101", "0000000000000", IIf(myReader("tb1_G0E149") >= 0, "0" & System.Math.Abs(Decimal.Parse(CType(myReader("tb1_G0E149"), String))).ToString("000000000000").ToString(), "-" & System.Math.Abs(Decimal.Parse(CType(myReader("tb1_G0E149"), String))).ToString("000000000000").ToString()))


                    ' The last field is zeros when TUKI is on or after 2002-10-01. Before that, it
                    ' holds G0E150_A if NENDO is 2000 or later, and G0E150 if NENDO is earlier.
                    ' Example: TUKI 2001-06, NENDO 2001-04 gives w総計合_A.
                    w出力文字列 &= IIf(w請求年月.ToString("yyyyMMdd").ToString >= "20021001", "0000000000000", IIf(w年度.ToString("yyyyMMdd") >= "20000101", w総計合_A, w総計合))

                    ' keys1 to keys5 are stored at the same index as the record in ary.
                    If IsDBNull(w請求年月) Then
                        keys1(DCNT) = w年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = w請求年月.ToString("yyyy")
                    End If

                    ' The prefix is "1" when TUKI falls in April or May and its year differs from
                    ' NENDO's year, and "2" otherwise. The suffix is E1 for HCD 0, E2 for 999, E3
                    ' for 888 and E4 for any other code. Example: NENDO 2004, TUKI 2005-05, HCD
                    ' 999 gives "1E2".
                    keys2(DCNT) = IIf((w請求年月.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or w請求年月.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And w年度.ToString("yyyyMMdd").ToString.Substring(0, 4) <> w請求年月.ToString("yyyyMMdd").ToString.Substring(0, 4), IIf(myReader("tb1_HCD") = 0, "1E1", IIf(myReader("tb1_HCD") = 999, "1E2", IIf(myReader("tb1_HCD") = 888, "1E3", "1E4"))), IIf(myReader("tb1_HCD") = 0, "2E1", IIf(myReader("tb1_HCD") = 999, "2E2", IIf(myReader("tb1_HCD") = 888, "2E3", "2E4"))))

                    ' Widths match the prefecture and insurer fields of the record.
                    keys3(DCNT) = Integer.Parse(CType(myReader("tb1_TCD"), String)).ToString("00").ToString()
                    keys4(DCNT) = Integer.Parse(hとん).ToString("000").ToString()
                    keys5(DCNT) = "10"

                    ary(DCNT) = w出力文字列
                Loop
            End If

        Catch ex As Exception
            ' The method name is prefixed to the message and the original error is kept as the
            ' inner exception.
            Throw New Exception("DGEOS10_A " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure.
            If myReader IsNot Nothing Then
                myReader.Dispose()
            End If
        End Try

dbend:

        ' Reached only when no exception escaped.
        DGEOS10_A = True

    End Function
End Class
End Namespace
