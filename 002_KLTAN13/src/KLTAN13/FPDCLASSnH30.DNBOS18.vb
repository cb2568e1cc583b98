' Turns yearly rows of NENB02 into fixed-width text records for form "18" and appends each record,
' with its sort keys, to the class-level arrays ary and keys1 to keys5 at the position given by
' the running counter DCNT. DNBOS18 first builds one SQL query from the year range and the TCD
' code, plus an optional HCD code. It runs the query through db.ExecuteSql2 and calls Refer for
' each row to fetch extra insurer values before it formats the record. DCNT and the arrays are
' shared state, so each call extends whatever earlier calls left in them. The function returns
' True once all rows are written, and any failure is rethrown with the method name in front.
Imports System.Web
Imports Microsoft.Reporting.WebForms
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Web.UI
Imports System.Web.UI.WebControls.WebControl
Imports System.IO.Compression

Imports iTextSharp.text.pdf
Imports iTextSharp.text
Imports System.Text.RegularExpressions
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' An empty or Nothing HCD selects every eligible insurer under the TCD. Zero matching rows
    ''' still return True and add nothing.
    ''' </summary>
    Public Function DNBOS18(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim READERS As OdbcDataReader = Nothing
        Dim wdata As String = ""

        ' These fixed header pieces go into every record: the data kind "B " (two characters), the
        ' form ID "18", and eight blanks.
        Dim wデータ区分 As String = "B "
        Dim w様式ID As String = "18"
        Dim w空 As String = "        "

        ' This is the sign placed in front of negative amounts. It takes the place of the leading
        ' zero, so the field keeps its width.
        Dim wm As String = "-"

        ' The query selects 15 amount columns, N0B256 through N0B270, in the order they are
        ' written into the record.
        Dim strSQL1 As String = ""
        strSQL1 = "select "
        strSQL1 += " tb1.NENDO as tb1_NENDO"
        strSQL1 += ",tb1.TCD as tb1_TCD"
        strSQL1 += ",tb1.HCD as tb1_HCD"
        strSQL1 += ",tb1.N0B256 as tb1_N0B256"
        strSQL1 += ",tb1.N0B257 as tb1_N0B257"
        strSQL1 += ",tb1.N0B258 as tb1_N0B258"
        strSQL1 += ",tb1.N0B259 as tb1_N0B259"
        strSQL1 += ",tb1.N0B260 as tb1_N0B260"
        strSQL1 += ",tb1.N0B261 as tb1_N0B261"
        strSQL1 += ",tb1.N0B262 as tb1_N0B262"
        strSQL1 += ",tb1.N0B263 as tb1_N0B263"
        strSQL1 += ",tb1.N0B264 as tb1_N0B264"
        strSQL1 += ",tb1.N0B265 as tb1_N0B265"
        strSQL1 += ",tb1.N0B266 as tb1_N0B266"
        strSQL1 += ",tb1.N0B267 as tb1_N0B267"
        strSQL1 += ",tb1.N0B268 as tb1_N0B268"
        strSQL1 += ",tb1.N0B269 as tb1_N0B269"
        strSQL1 += ",tb1.N0B270 as tb1_N0B270"
        strSQL1 += ",tb1.TUKI As tb1_TUKI"
        strSQL1 += " from NENB02 as tb1 "

        ' Nothing becomes an empty string, and single quotes are doubled so that the years stay
        ' inside their quoted SQL literals.
        Dim sql開始年度 As String = If(g開始年度, "").Replace("'", "''")
        Dim sql終了年度 As String = If(g終了年度, "").Replace("'", "''")
        Dim sqlTCD As String = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString
        ' Only an optionally signed integer is pasted into the SQL. Anything else becomes NULL,
        ' and tb1.TCD=NULL matches no row, so such a call adds nothing.
        If Not Regex.IsMatch(sqlTCD, "^\s*-?[0-9]+\s*$") Then sqlTCD = "NULL"

        ' In VB, Nothing = "" is True, so a missing HCD also takes this branch. It keeps insurers
        ' that exist in 保険者マスタ and have N_FPD=1 in 報告マスタ, and it excludes HCD 901 to 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSQL1 &= " where " _
                & " tb1.NENDO between '" & sql開始年度 & "' and '" & sql終了年度 & "' " _
                & "  and " _
                & "  tb1.TCD=" & sqlTCD & " and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and " _
                & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                & " and " _
                & "  HCD=tb1.HCD)=1 and " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and " _
                & "tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and " _
                & "tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' The HCD gets the same integer check as the TCD, with the same no-row outcome when it
            ' fails.
            Dim sqlHCD As String = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString
            If Not Regex.IsMatch(sqlHCD, "^\s*-?[0-9]+\s*$") Then sqlHCD = "NULL"
            strSQL1 &= " where " _
                & " tb1.NENDO between '" & sql開始年度 & "' and '" & sql終了年度 & "' " _
                & "  and " _
                & "  tb1.TCD=" & sqlTCD & "  " _
                & " and " _
                & "  tb1.HCD=" & sqlHCD & " and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and  " _
                & " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                & " and " _
                & "  HCD=tb1.HCD)=1 and " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and " _
                & "tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and " _
                & "tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        ' Every failure leaves through the rethrow below, so callers see either True or an
        ' exception.
        DNBOS18 = False
        Try
            READERS = db.ExecuteSql2(strSQL1, -1)
            If READERS.HasRows = True Then
                Do While READERS.Read
                    ' Nothing for a Date is Date.MinValue, and the key step further down uses that
                    ' value to detect a missing TUKI.
                    Dim WYMDX As Date = Nothing
                    If IsDBNull(READERS.Item("tb1_TUKI")) = False Then
                        WYMDX = READERS.Item("tb1_TUKI")
                    End If
                    Dim WYMDd As Date = READERS.Item("tb1_NENDO")
                    ' The lookup fetches OLDHCD for this TCD and HCD pair. A result of "0" is
                    ' treated the same as no value.
                    Dim wHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & READERS.Item("tb1_TCD") & " and " & "HCD=" & READERS.Item("tb1_HCD"))
                    If wHCD = "0" Then
                        wHCD = ""
                    End If
                    Dim hokenjaCODE_For2024VER2 As String
                    ' A non-empty OLDHCD replaces the row's HCD in the record and in keys4.
                    ' Otherwise the HCD itself is used.
                    If wHCD <> "" Then
                        hokenjaCODE_For2024VER2 = wHCD ' 2024年度（アプデ基準）から使う保険者番号
                    Else
                        hokenjaCODE_For2024VER2 = READERS.Item("tb1_HCD") ' 2024年度（アプデ基準）から使う保険者番号
                    End If

                    ' DCNT is incremented before the arrays are resized, so the new entries sit at
                    ' index DCNT. All of the arrays are grown together so that they stay parallel.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    wdata = ""
                    ' The record starts with two characters taken from index 5 of the GetWareki
                    ' result. When every part has its nominal width, the header comes to 27
                    ' characters and the 34 blanks bring it to 61. The 15 amounts of 13 characters
                    ' each then complete a 256-character record.
                    wdata = wdata & GetWareki(READERS.Item("tb1_NENDO")).Substring(5, 2)
                    wdata = wdata & "0000"
                    ' TCD is padded to two digits, for example 1 becomes "01". A non-numeric value
                    ' makes Integer.Parse throw, which ends the run through the rethrow.
                    wdata = wdata & Integer.Parse(READERS.Item("tb1_TCD")).ToString("00").ToString
                    ' The insurer code is padded to three digits, for example 7 becomes "007".
                    wdata = wdata & Integer.Parse(hokenjaCODE_For2024VER2).ToString("000").ToString
                    wdata = wdata & wデータ区分
                    wdata = wdata & w様式ID
                    wdata = wdata & "2"
                    ' This stamps today's date as yyMMdd, so the same data produces different
                    ' records on different days.
                    wdata = wdata & DateTime.Today.ToString("yyMMdd").ToString
                    wdata = wdata & "0000"
                    Dim v As String = "0"
                    ' IIf evaluates all of its arguments, so the DIV lookup through Refer runs
                    ' even for HCD 0, 888 and 999, where "0" is written instead. Adding 0 turns
                    ' the result into a number before it is formatted.
                    wdata = wdata & IIf(READERS.Item("tb1_HCD") = 0 Or READERS.Item("tb1_HCD") = 888 Or
                            READERS.Item("tb1_HCD") = 999, v,
                            (Refer("保険者マスタ", "DIV", "TCD=" & READERS.Item("tb1_TCD") & " And " & "HCD" & "=" &
                                READERS.Item("tb1_HCD")) + 0).ToString("0").ToString)


                    ' These two fields of 13 blanks, plus the eight blanks of w空, make up the
                    ' 34-character filler.
                    wdata = wdata & "             "
                    wdata = wdata & "             "
                    wdata = wdata & w空
                    ' Rows whose NENDO date is before 20080101 get thirteen zeros. The dates are
                    ' compared as yyyyMMdd strings, which sort in date order because the width is
                    ' fixed. Otherwise, 1234 gives "0000000001234" and -56 gives "-000000000056".
                    ' The format has no decimal places, so fractions are rounded away.
                    wdata = wdata & If(WYMDd.ToString("yyyyMMdd") >= "20080101", IIf(READERS.Item("tb1_N0B256") >= 0, Math.Abs(Decimal.Parse(READERS.Item("tb1_N0B256"))).ToString("0000000000000").ToString,
                                        wm & Math.Abs(Decimal.Parse(READERS.Item("tb1_N0B256"))).ToString("000000000000")), "0000000000000")

                    ' The remaining fourteen amounts build the same 13 characters as a literal "0"
                    ' followed by 12 digits, which matches the first field for any value below
                    ' 10^12.
                    wdata = wdata & If(WYMDd.ToString("yyyyMMdd") >= "20080101", IIf(READERS.Item("tb1_N0B257") >= 0, "0" & Math.Abs(Decimal.Parse(READERS.Item("tb1_N0B257"))).ToString("000000000000"),
                                        wm & Math.Abs(Decimal.Parse(READERS.Item("tb1_N0B257"))).ToString("000000000000")), "0000000000000")

                    wdata = wdata & If(WYMDd.ToString("yyyyMMdd") >= "20080101", IIf(READERS.Item("tb1_N0B258") >= 0, "0" & Math.Abs(Decimal.Parse(READERS.Item("tb1_N0B258"))).ToString("000000000000"),
                                        wm & Math.Abs(Decimal.Parse(READERS.Item("tb1_N0B258"))).ToString("000000000000")), "0000000000000")

                    wdata = wdata & If(WYMDd.ToString("yyyyMMdd") >= "20080101", IIf(READERS.Item("tb1_N0B259") >= 0, "0" & Math.Abs(Decimal.Parse(READERS.Item("tb1_N0B259"))).ToString("000000000000"),
                                        wm & Math.Abs(Decimal.Parse(READERS.Item("tb1_N0B259"))).ToString("000000000000")), "0000000000000")

                    wdata = wdata & If(WYMDd.ToString("yyyyMMdd") >= "20080101", IIf(READERS.Item("tb1_N0B260") >= 0, "0" & Math.Abs(Decimal.Parse(READERS.Item("tb1_N0B260"))).ToString("000000000000"),
                                    wm & Math.Abs(Decimal.Parse(READERS.Item("tb1_N0B260"))).ToString("000000000000")), "0000000000000")

                    wdata = wdata & If(WYMDd.ToString("yyyyMMdd") >= "20080101", IIf(READERS.Item("tb1_N0B261") >= 0, "0" & Math.Abs(Decimal.Parse(READERS.Item("tb1_N0B261"))).ToString("000000000000"),
                                        wm & Math.Abs(Decimal.Parse(READERS.Item("tb1_N0B261"))).ToString("000000000000")), "0000000000000")

                    wdata = wdata & If(WYMDd.ToString("yyyyMMdd") >= "20080101", IIf(READERS.Item("tb1_N0B262") >= 0, "0" & Math.Abs(Decimal.Parse(READERS.Item("tb1_N0B262"))).ToString("000000000000"),
                                        wm & Math.Abs(Decimal.Parse(READERS.Item("tb1_N0B262"))).ToString("000000000000")), "0000000000000")

                    wdata = wdata & If(WYMDd.ToString("yyyyMMdd") >= "20080101", IIf(READERS.Item("tb1_N0B263") >= 0, "0" & Math.Abs(Decimal.Parse(READERS.Item("tb1_N0B263"))).ToString("000000000000"),
                                        wm & Math.Abs(Decimal.Parse(READERS.Item("tb1_N0B263"))).ToString("000000000000")), "0000000000000")

                    wdata = wdata & If(WYMDd.ToString("yyyyMMdd") >= "20080101", IIf(READERS.Item("tb1_N0B264") >= 0, "0" & Math.Abs(Decimal.Parse(READERS.Item("tb1_N0B264"))).ToString("000000000000"),
                                        wm & Math.Abs(Decimal.Parse(READERS.Item("tb1_N0B264"))).ToString("000000000000")), "0000000000000")

                    wdata = wdata & If(WYMDd.ToString("yyyyMMdd") >= "20080101", IIf(READERS.Item("tb1_N0B265") >= 0, "0" & Math.Abs(Decimal.Parse(READERS.Item("tb1_N0B265"))).ToString("000000000000"),
                                                wm & Math.Abs(Decimal.Parse(READERS.Item("tb1_N0B265"))).ToString("000000000000")), "0000000000000")

                    wdata = wdata & If(WYMDd.ToString("yyyyMMdd") >= "20080101", IIf(READERS.Item("tb1_N0B266") >= 0, "0" & Math.Abs(Decimal.Parse(READERS.Item("tb1_N0B266"))).ToString("000000000000"),
                                        wm & Math.Abs(Decimal.Parse(READERS.Item("tb1_N0B266"))).ToString("000000000000")), "0000000000000")

                    wdata = wdata & If(WYMDd.ToString("yyyyMMdd") >= "20080101", IIf(READERS.Item("tb1_N0B267") >= 0, "0" & Math.Abs(Decimal.Parse(READERS.Item("tb1_N0B267"))).ToString("000000000000"),
                                        wm & Math.Abs(Decimal.Parse(READERS.Item("tb1_N0B267"))).ToString("000000000000")), "0000000000000")

                    wdata = wdata & If(WYMDd.ToString("yyyyMMdd") >= "20080101", IIf(READERS.Item("tb1_N0B268") >= 0, "0" & Math.Abs(Decimal.Parse(READERS.Item("tb1_N0B268"))).ToString("000000000000"),
                                        wm & Math.Abs(Decimal.Parse(READERS.Item("tb1_N0B268"))).ToString("000000000000")), "0000000000000")

                    wdata = wdata & If(WYMDd.ToString("yyyyMMdd") >= "20080101", IIf(READERS.Item("tb1_N0B269") >= 0, "0" & Math.Abs(Decimal.Parse(READERS.Item("tb1_N0B269"))).ToString("000000000000"),
                                        wm & Math.Abs(Decimal.Parse(READERS.Item("tb1_N0B269"))).ToString("000000000000")), "0000000000000")

                    wdata = wdata & If(WYMDd.ToString("yyyyMMdd") >= "20080101", IIf(READERS.Item("tb1_N0B270") >= 0, "0" & Math.Abs(Decimal.Parse(READERS.Item("tb1_N0B270"))).ToString("000000000000"),
                                         wm & Math.Abs(Decimal.Parse(READERS.Item("tb1_N0B270"))).ToString("000000000000")), "0000000000000")

                    ' keys1 holds the year of TUKI when it was present, and the year of NENDO when
                    ' it was not.
                    If WYMDX = Date.MinValue Then
                        keys1(DCNT) = WYMDd.ToString("yyyy")
                    Else
                        keys1(DCNT) = WYMDX.ToString("yyyy")
                    End If


                    ' The key category maps HCD 0 to "121", 999 to "122", 888 to "123" and every
                    ' other HCD to "221".
                    keys2(DCNT) = IIf(READERS.Item("tb1_HCD") = 0, "121", IIf(READERS.Item("tb1_HCD") = 999,
                                      "122", IIf(READERS.Item("tb1_HCD") = 888, "123", "221")))

                    ' keys3 and keys4 repeat the padded codes from the record header, so the keys
                    ' agree with the record text.
                    keys3(DCNT) = Integer.Parse(READERS.Item("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(hokenjaCODE_For2024VER2).ToString("000").ToString
                    keys5(DCNT) = "18"
                    ' The record is stored last, and only after all of its keys for this index are
                    ' set.
                    ary(DCNT) = wdata
                Loop
            End If
        Catch ex As Exception
            ' The original exception is kept as the inner exception, and its message gets the
            ' method name in front.
            Throw New Exception("DNBOS18 " & ex.Message, ex)
        Finally

            ' The reader is disposed on success and on failure. It stays Nothing only if the query
            ' call itself threw.
            If Not (READERS Is Nothing) Then
                READERS.Dispose()
            End If
        End Try

        ' This line is reached only when every row has been formatted without an exception.
        DNBOS18 = True
    End Function

End Class
End Namespace
