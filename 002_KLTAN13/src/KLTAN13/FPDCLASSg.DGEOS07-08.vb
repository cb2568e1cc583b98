' Builds fixed-width summary records for forms "07" and "08" from GETUE0 rows of one prefecture
' code over a month range, and appends each record with its key fields to class-level arrays.
' DGEOS07 and DGEOS08 run the same query and produce the same layout; they differ only in the form
' code written into the record and into keys5. Rows are kept only for insurers present in 保険者マスタ
' whose 報告マスタ flag G_FPD is 1. For each row, DCNT and the arrays ary and keys0 through keys5 grow
' together, so each new index holds one record and its keys. Results build up across calls because
' neither method resets DCNT or the arrays.
Imports System.Data.Odbc
Imports System.Data.SqlClient

Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls


Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Security.Cryptography

Namespace KLTAN13
Partial Public Class FPDCLASSg

#Disable Warning BC42105 ' 関数は、すべてのコード パスで値を返しません
    ''' <summary>
    ''' Returns True after every matching row is appended, including when none match. A failure in
    ''' the query or the row loop is rethrown, so callers never receive False. An empty gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
    ''' selects every insurer of the prefecture.
    ''' </summary>
    Public Function DGEOS07(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim drs As OdbcDataReader = Nothing
        Dim cmdTxt As String = "" : Dim strHensyu As String = ""

        cmdTxt = "select "
        cmdTxt += " tb1.NENDO as tb1_NENDO"
        cmdTxt += ",tb1.TUKI as tb1_TUKI"
        cmdTxt += ",tb1.TCD as tb1_TCD"
        cmdTxt += ",tb1.HCD as tb1_HCD"
        cmdTxt += " from GETUE0 as tb1 "

        ' The second branch is the same apart from one extra exact HCD match.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            cmdTxt += " where "
            ' The month bounds are inserted as quoted text with single quotes doubled, so BETWEEN
            ' compares them as strings with both ends inclusive.
            cmdTxt += " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'"
            cmdTxt += "   and"
            ' CLng(Val(...)) keeps only the leading numeric part, so "13" gives 13 and a
            ' non-numeric code gives 0.
            cmdTxt += "   tb1.TCD=" + CLng(Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)).ToString
            cmdTxt += " and"
            ' Rows whose TCD/HCD pair has no insurer master entry are dropped, and the scalar
            ' subquery keeps only pairs whose 報告マスタ G_FPD equals 1.
            cmdTxt += "   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            cmdTxt += " and"
            cmdTxt += "   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
            cmdTxt += " and  "
            ' Insurer codes 901 through 914 are excluded in both branches.
            cmdTxt += "(tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            cmdTxt += " where "
            cmdTxt += " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'"
            cmdTxt += "   and"
            cmdTxt += "   tb1.TCD=" + CLng(Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)).ToString
            cmdTxt += "   and"
            cmdTxt += "   tb1.HCD=" + CLng(Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)).ToString
            cmdTxt += " and"
            cmdTxt += "   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            cmdTxt += " and"
            cmdTxt += "   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
            cmdTxt += " and  "
            cmdTxt += "(tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If

        DGEOS07 = False
        Try
            ' The reader returned here is disposed in Finally whether the loop completes or
            ' throws.
            drs = db.ExecuteSql2(cmdTxt)

            If drs.HasRows = True Then
                While drs.Read
                    ' Both date columns go through CDate for each row; a value that cannot be
                    ' converted throws and aborts the call, and rows already appended stay in the
                    ' arrays.
                    Dim 調剤年月 = CDate(drs.Item("tb1_TUKI"))
                    Dim 年度 = CDate(drs.Item("tb1_NENDO"))
                    ' A non-empty OLDHCD from the insurer master replaces HCD in the record and in
                    ' keys4. A result of "0" becomes empty, so for row HCD 5 the row's own code is
                    ' used and later formatted as "005".
                    Dim hcd = Refer("保険者マスタ", "OLDHCD", "TCD=" & drs.Item("tb1_TCD") & " and " & "HCD=" & drs.Item("tb1_HCD"))
                    If hcd = "0" Then
                        hcd = ""
                    End If
                    Dim strHCD As String = IIf(hcd <> "", hcd, drs.Item("tb1_HCD"))

                    ' All seven arrays are resized to DCNT together so index DCNT is valid in
                    ' each; keys0 is only resized here, never assigned.
                    DCNT += 1 : ReDim Preserve ary(DCNT) : ReDim Preserve keys0(DCNT) : ReDim Preserve keys1(DCNT) : ReDim Preserve keys2(DCNT) : ReDim Preserve keys3(DCNT) : ReDim Preserve keys4(DCNT) : ReDim Preserve keys5(DCNT) : strHensyu = ""

                    ' Record header: characters 5-6 of the era form of NENDO, then characters 5-8
                    ' of the era year-month of TUKI, then the two-digit TCD, the three-digit
                    ' strHCD and "E ".
                    strHensyu += GetWareki(drs.Item("tb1_NENDO")).Substring(5, 2)
                    strHensyu += GetWarekiYM(drs.Item("tb1_TUKI")).Substring(5, 4)
                    strHensyu += (Int32.Parse(drs.Item("tb1_TCD"))).ToString("00").ToString
                    strHensyu += (Int32.Parse(strHCD)).ToString("000").ToString

                    strHensyu += "E "

                    ' This form code must agree with the value stored in keys5 below.
                    strHensyu += "07" '帳票種別符号
                    strHensyu += "1"

                    ' Today's date in yyMMdd form, so identical data yields different records on
                    ' different days.
                    strHensyu += Date.Today.ToString("yyMMdd").ToString
                    strHensyu += GetWarekiYM(drs.Item("tb1_TUKI")).Substring(5, 4)
                    ' IIf evaluates both arguments, so the DIV lookup runs for every row, but its
                    ' result is used only when HCD lies between 001 and 887; otherwise a single
                    ' space is written.
                    strHensyu &= IIf(drs.Item("tb1_HCD") >= "001" And drs.Item("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & drs.Item("tb1_TCD") & " and " & "HCD" & "=" & drs.Item("tb1_HCD")), " ")
                    ' 34 blanks (13 + 13 + 8) followed by fifteen 13-character zero fields (195
                    ' zeros) complete the fixed-width record.
                    strHensyu += "             "
                    strHensyu += "             "
                    strHensyu += "        "
                    strHensyu += "0000000000000"
                    strHensyu += "0000000000000"
                    strHensyu += "0000000000000"
                    strHensyu += "0000000000000"
                    strHensyu += "0000000000000"
                    strHensyu += "0000000000000"
                    strHensyu += "0000000000000"
                    strHensyu += "0000000000000"
                    strHensyu += "0000000000000"
                    strHensyu += "0000000000000"
                    strHensyu += "0000000000000"
                    strHensyu += "0000000000000"
                    strHensyu += "0000000000000"
                    strHensyu += "0000000000000"
                    strHensyu += "0000000000000"

                    If IsDBNull(調剤年月) Then
                        keys1(DCNT) = 年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = 調剤年月.ToString("yyyy")   '1年度

                    End If
                    ' keys2 starts with "1E" when TUKI falls in April or May and its calendar year
                    ' differs from NENDO's; otherwise it starts with "2E". The last digit is 1 for
                    ' HCD 0, 2 for 999, 3 for 888 and 4 otherwise. For example, NENDO in year N
                    ' with TUKI in May of year N+1 and HCD 123 gives "1E4". This key uses the
                    ' row's HCD, not strHCD.
                    keys2(DCNT) = IIf((CDate(調剤年月).ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or CDate(調剤年月).ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And CDate(年度).ToString("yyyyMMdd").ToString.Substring(0, 4) <> CDate(調剤年月).ToString("yyyyMMdd").ToString.Substring(0, 4), IIf(drs.Item("tb1_HCD") = 0, "1E1", IIf(drs.Item("tb1_HCD") = 999, "1E2", IIf(drs.Item("tb1_HCD") = 888, "1E3", "1E4"))), IIf(drs.Item("tb1_HCD") = 0, "2E1", IIf(drs.Item("tb1_HCD") = 999, "2E2", IIf(drs.Item("tb1_HCD") = 888, "2E3", "2E4"))))   '2
                    ' keys3 and keys4 repeat the TCD and strHCD header fields in the same widths,
                    ' so an OLDHCD substitute also appears in the key.
                    keys3(DCNT) = (Int32.Parse(drs.Item("tb1_TCD"))).ToString("00").ToString
                    keys4(DCNT) = (Int32.Parse(strHCD)).ToString("000").ToString    '請求先医療機関コード
                    keys5(DCNT) = "07"
                    ary(DCNT) = strHensyu


                End While
            End If
        Catch ex As Exception
            ' The original exception is kept as InnerException, and the prefix identifies which
            ' form failed.
            Throw New Exception("DGEOS07 " & ex.Message, ex)
        Finally
            If drs IsNot Nothing Then
                drs.Dispose()
            End If
        End Try

        ' Reached only when no exception occurred, whatever the row count.
        DGEOS07 = True
    End Function
#Enable Warning BC42105 ' 関数は、すべてのコード パスで値を返しません
#Disable Warning BC42105 ' 関数は、すべてのコード パスで値を返しません
    ''' <summary>
    ''' Same query, filters and layout as DGEOS07, except that "08" is written into the record and
    ''' keys5; results go into the same DCNT-indexed arrays, so records from both forms share one
    ''' sequence.
    ''' </summary>
    Public Function DGEOS08(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim drs As OdbcDataReader = Nothing
        Dim cmdTxt As String = "" : Dim strHensyu As String = ""

        cmdTxt = "select "
        cmdTxt += " tb1.NENDO as tb1_NENDO"
        cmdTxt += ",tb1.TUKI as tb1_TUKI"
        cmdTxt += ",tb1.TCD as tb1_TCD"
        cmdTxt += ",tb1.HCD as tb1_HCD"
        cmdTxt += " from GETUE0 as tb1 "

        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            cmdTxt += " where "
            ' Same inclusive text range on TUKI, with single quotes doubled.
            cmdTxt += " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'"
            cmdTxt += "   and"
            cmdTxt += "   tb1.TCD=" + CLng(Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)).ToString
            cmdTxt += " and"
            cmdTxt += "   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            cmdTxt += " and"
            cmdTxt += "   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
            cmdTxt += " and  "
            cmdTxt += "(tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            cmdTxt += " where "
            cmdTxt += " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'"
            cmdTxt += "   and"
            cmdTxt += "   tb1.TCD=" + CLng(Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)).ToString
            cmdTxt += "   and"
            ' The insurer number is reduced to its leading numeric value, so "012" filters HCD=12.
            cmdTxt += "   tb1.HCD=" + CLng(Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)).ToString
            cmdTxt += " and"
            cmdTxt += "   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            cmdTxt += " and"
            cmdTxt += "   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
            cmdTxt += " and  "
            cmdTxt += "(tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If

        DGEOS08 = False
        Try
            drs = db.ExecuteSql2(cmdTxt)

            If drs.HasRows = True Then
                While drs.Read
                    Dim 調剤年月 = CDate(drs.Item("tb1_TUKI"))
                    Dim 年度 = CDate(drs.Item("tb1_NENDO"))
                    ' OLDHCD substitution as in DGEOS07: a "0" or empty result falls back to the
                    ' row's HCD.
                    Dim hcd = Refer("保険者マスタ", "OLDHCD", "TCD=" & drs.Item("tb1_TCD") & " and " & "HCD=" & drs.Item("tb1_HCD"))
                    If hcd = "0" Then
                        hcd = ""
                    End If
                    Dim strHCD As String = IIf(hcd <> "", hcd, drs.Item("tb1_HCD"))

                    ' Grows the shared arrays in step; keys0 is only resized here as well.
                    DCNT += 1 : ReDim Preserve ary(DCNT) : ReDim Preserve keys0(DCNT) : ReDim Preserve keys1(DCNT) : ReDim Preserve keys2(DCNT) : ReDim Preserve keys3(DCNT) : ReDim Preserve keys4(DCNT) : ReDim Preserve keys5(DCNT) : strHensyu = ""

                    strHensyu += GetWareki(drs.Item("tb1_NENDO")).Substring(5, 2)
                    strHensyu += GetWarekiYM(drs.Item("tb1_TUKI")).Substring(5, 4)
                    strHensyu += (Int32.Parse(drs.Item("tb1_TCD"))).ToString("00").ToString
                    strHensyu += (Int32.Parse(strHCD)).ToString("000").ToString

                    strHensyu += "E "

                    ' "08" sets these records apart from form "07" and must agree with keys5.
                    strHensyu += "08" '帳票種別符号
                    strHensyu += "1"

                    strHensyu += Date.Today.ToString("yyMMdd").ToString
                    strHensyu += GetWarekiYM(drs.Item("tb1_TUKI")).Substring(5, 4)
                    ' DIV lookup for codes 001-887, evaluated for every row because IIf does not
                    ' short-circuit.
                    strHensyu &= IIf(drs.Item("tb1_HCD") >= "001" And drs.Item("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & drs.Item("tb1_TCD") & " and " & "HCD" & "=" & drs.Item("tb1_HCD")), " ")
                    strHensyu += "             "
                    strHensyu += "             "
                    strHensyu += "        "
                    ' The same 195 zero characters as in DGEOS07, so both forms produce records of
                    ' equal length.
                    strHensyu += "0000000000000"
                    strHensyu += "0000000000000"
                    strHensyu += "0000000000000"
                    strHensyu += "0000000000000"
                    strHensyu += "0000000000000"
                    strHensyu += "0000000000000"
                    strHensyu += "0000000000000"
                    strHensyu += "0000000000000"
                    strHensyu += "0000000000000"
                    strHensyu += "0000000000000"
                    strHensyu += "0000000000000"
                    strHensyu += "0000000000000"
                    strHensyu += "0000000000000"
                    strHensyu += "0000000000000"
                    strHensyu += "0000000000000"

                    If IsDBNull(調剤年月) Then
                        keys1(DCNT) = 年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = 調剤年月.ToString("yyyy")   '1年度

                    End If
                    ' Same 1E/2E rule as DGEOS07: for example, TUKI in April with NENDO in the
                    ' same calendar year yields a "2E" prefix because the years match.
                    keys2(DCNT) = IIf((CDate(調剤年月).ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or CDate(調剤年月).ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And CDate(年度).ToString("yyyyMMdd").ToString.Substring(0, 4) <> CDate(調剤年月).ToString("yyyyMMdd").ToString.Substring(0, 4), IIf(drs.Item("tb1_HCD") = 0, "1E1", IIf(drs.Item("tb1_HCD") = 999, "1E2", IIf(drs.Item("tb1_HCD") = 888, "1E3", "1E4"))), IIf(drs.Item("tb1_HCD") = 0, "2E1", IIf(drs.Item("tb1_HCD") = 999, "2E2", IIf(drs.Item("tb1_HCD") = 888, "2E3", "2E4"))))   '2
                    keys3(DCNT) = (Int32.Parse(drs.Item("tb1_TCD"))).ToString("00").ToString
                    keys4(DCNT) = (Int32.Parse(strHCD)).ToString("000").ToString    '請求先医療機関コード
                    keys5(DCNT) = "08"
                    ary(DCNT) = strHensyu


                End While
            End If
        Catch ex As Exception
            ' Rethrown with the "DGEOS08 " prefix; rows appended before the failure are not
            ' removed.
            Throw New Exception("DGEOS08 " & ex.Message, ex)
        Finally
            If drs IsNot Nothing Then
                drs.Dispose()
            End If
        End Try

        ' True on success regardless of how many rows were appended.
        DGEOS08 = True
    End Function
#Enable Warning BC42105 ' 関数は、すべてのコード パスで値を返しません
End Class
End Namespace
