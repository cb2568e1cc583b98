' DGCOS19 reads GETUC03 rows whose TUKI lies in a given range for one TCD, and optionally one HCD,
' and turns each row into a fixed-width text record. Each record is appended, with its sort keys,
' to the shared arrays ary and keys1 to keys5, and the shared counter DCNT advances.
' ToNumericLiteral_KLTAN13 checks the codes that are placed unquoted into the SQL. Nothing here
' resets DCNT or the arrays, so records pile up across calls until a caller clears them.
Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Returns True after every row has been appended. Any failure is rethrown, so False is never
    ''' returned to a caller.
    ''' </summary>
    Public Function DGCOS19(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim cmd As OdbcDataReader = Nothing
        Dim hs As String = ""
        Dim s As String = ""

        ' The tb1_ aliases are the names the reader lookups below use. They must stay in step with
        ' this select list.
        hs = "select "
        hs += " tb1.NENDO as tb1_NENDO"
        hs += ",tb1.TUKI as tb1_TUKI"
        hs += ",tb1.TCD as tb1_TCD"
        hs += ",tb1.HCD as tb1_HCD"
        hs += ",tb1.G0C271 as tb1_G0C271"
        hs += ",tb1.G0C272 as tb1_G0C272"
        hs += ",tb1.G0C273 as tb1_G0C273"
        hs += ",tb1.G0C274 as tb1_G0C274"
        hs += ",tb1.G0C275 as tb1_G0C275"
        hs += ",tb1.G0C276 as tb1_G0C276"
        hs += ",tb1.G0C277 as tb1_G0C277"
        hs += ",tb1.G0C278 as tb1_G0C278"
        hs += ",tb1.G0C279 as tb1_G0C279"
        hs += ",tb1.G0C280 as tb1_G0C280"
        hs += ",tb1.G0C281 as tb1_G0C281"
        hs += ",tb1.G0C282 as tb1_G0C282"
        hs += ",tb1.G0C283 as tb1_G0C283"
        hs += ",tb1.G0C284 as tb1_G0C284"
        hs += ",tb1.G0C285 as tb1_G0C285"
        hs += " from GETUC03 as tb1 "

        ' With an empty HCD argument, every HCD under the TCD qualifies. Both branches also
        ' require that the HCD exists in 保険者マスタ for the same TCD, that 報告マスタ has G_FPD = 1, and
        ' that the HCD is not one of 901 to 914. Month bounds are quoted with doubled single
        ' quotes.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            hs += " where " & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " & "  and " & "  tb1.TCD=" & ToNumericLiteral_KLTAN13(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & "" & " and " & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & " and " & "  (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            hs += " where " & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " & "  and " & "  tb1.TCD=" & ToNumericLiteral_KLTAN13(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " " & "  and " & "  tb1.HCD=" & ToNumericLiteral_KLTAN13(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & "" & " and " & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & " and " & "  (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DGCOS19 = False

        Try
            ' The reader is disposed in the Finally block, whether the loop finishes or throws.
            cmd = db.ExecuteSql2(hs)

            If cmd.HasRows = True Then

                Do While (cmd.Read = True)

                    Dim _TUKI As Date = cmd("tb1_TUKI")
                    Dim _NENDO As Date = cmd("tb1_NENDO")

                    ' An OLDHCD of "0" counts as absent. gHCD then falls back to the row's own
                    ' HCD, and that value feeds both the record and keys4.
                    Dim _oldhcd As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & cmd("tb1_TCD") & " and " & "HCD=" & cmd("tb1_HCD"))

                    If _oldhcd = "0" Then
                        _oldhcd = ""
                    End If

                    Dim gHCD As String = IIf(_oldhcd <> "", _oldhcd, cmd("tb1_HCD"))

                    ' DCNT is raised before resizing, so this method never fills index 0. For
                    ' example, DCNT 0 becomes 1, the arrays get length 2, and the row lands at
                    ' index 1. keys0 is resized to keep its length in step but is not assigned
                    ' here.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)

                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' The record header is 2 characters from GetWareki, 4 from GetWarekiYM, TCD as
                    ' two digits, gHCD as three digits, then "C ", "19", "1" and today's yyMMdd.
                    ' For example, TCD 7 gives "07" and gHCD "12" gives "012".
                    s = ""
                    s += GetWareki(cmd("tb1_NENDO")).Substring(5, 2)
                    s += GetWarekiYM(cmd("tb1_TUKI")).Substring(5, 4)
                    s += Integer.Parse(cmd("tb1_TCD")).ToString("00").ToString
                    s += Integer.Parse(gHCD).ToString("000").ToString
                    s += "C "
                    s += "19"
                    s += "1"
                    s += System.DateTime.Today.ToString("yyMMdd").ToString

                    ' The yyyyMMdd strings are fixed-width digits, so comparing them as strings
                    ' orders them as dates. From 20020601 on, an HCD of 1 to 299 or 999 steps back
                    ' 3 months; every other case steps back 2. IIf evaluates both branches, so
                    ' both HIdukeWA calls run every time.
                    s += IIf(_TUKI.ToString("yyyyMMdd").ToString >= "20020601" And ((cmd("tb1_HCD") >= 1 And cmd("tb1_HCD") <= 299) Or cmd("tb1_HCD") = 999), GetWarekiYM(HIdukeWA(cmd("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(cmd("tb1_TUKI"), -2, "M")).Substring(5, 4))
                    ' The DIV lookup applies only to an HCD between "001" and "887"; any other HCD
                    ' gets one space. The three literals that follow add 34 blanks of padding.
                    s += IIf(cmd("tb1_HCD") >= "001" And cmd("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & cmd("tb1_TCD") & " and " & "HCD" & "=" & cmd("tb1_HCD")), " ")
                    s += "             "
                    s += "             "
                    s += "        "

                    ' Each of the 15 amounts G0C271 to G0C285 becomes 13 characters: a sign
                    ' character, "0" when non-negative and "-" when negative, then the absolute
                    ' value padded to 12 digits. For example, -1234 gives "-000000001234" and 56
                    ' gives "0000000000056", for 195 characters in all.
                    s += IIf(cmd("tb1_G0C271") + 0 >= 0, "" & "0" & Math.Abs(Decimal.Parse(cmd("tb1_G0C271") + 0)).ToString("000000000000").ToString, "" & "-" & Math.Abs(Decimal.Parse(cmd("tb1_G0C271") + 0)).ToString("000000000000").ToString)
                    s += IIf(cmd("tb1_G0C272") + 0 >= 0, "" & "0" & Math.Abs(Decimal.Parse(cmd("tb1_G0C272") + 0)).ToString("000000000000").ToString, "" & "-" & Math.Abs(Decimal.Parse(cmd("tb1_G0C272") + 0)).ToString("000000000000").ToString)
                    s += IIf(cmd("tb1_G0C273") + 0 >= 0, "" & "0" & Math.Abs(Decimal.Parse(cmd("tb1_G0C273") + 0)).ToString("000000000000").ToString, "" & "-" & Math.Abs(Decimal.Parse(cmd("tb1_G0C273") + 0)).ToString("000000000000").ToString)
                    s += IIf(cmd("tb1_G0C274") + 0 >= 0, "" & "0" & Math.Abs(Decimal.Parse(cmd("tb1_G0C274") + 0)).ToString("000000000000").ToString, "" & "-" & Math.Abs(Decimal.Parse(cmd("tb1_G0C274") + 0)).ToString("000000000000").ToString)
                    s += IIf(cmd("tb1_G0C275") + 0 >= 0, "" & "0" & Math.Abs(Decimal.Parse(cmd("tb1_G0C275") + 0)).ToString("000000000000").ToString, "" & "-" & Math.Abs(Decimal.Parse(cmd("tb1_G0C275") + 0)).ToString("000000000000").ToString)
                    s += IIf(cmd("tb1_G0C276") + 0 >= 0, "" & "0" & Math.Abs(Decimal.Parse(cmd("tb1_G0C276") + 0)).ToString("000000000000").ToString, "" & "-" & Math.Abs(Decimal.Parse(cmd("tb1_G0C276") + 0)).ToString("000000000000").ToString)
                    s += IIf(cmd("tb1_G0C277") + 0 >= 0, "" & "0" & Math.Abs(Decimal.Parse(cmd("tb1_G0C277") + 0)).ToString("000000000000").ToString, "" & "-" & Math.Abs(Decimal.Parse(cmd("tb1_G0C277") + 0)).ToString("000000000000").ToString)
                    s += IIf(cmd("tb1_G0C278") + 0 >= 0, "" & "0" & Math.Abs(Decimal.Parse(cmd("tb1_G0C278") + 0)).ToString("000000000000").ToString, "" & "-" & Math.Abs(Decimal.Parse(cmd("tb1_G0C278") + 0)).ToString("000000000000").ToString)
                    s += IIf(cmd("tb1_G0C279") + 0 >= 0, "" & "0" & Math.Abs(Decimal.Parse(cmd("tb1_G0C279") + 0)).ToString("000000000000").ToString, "" & "-" & Math.Abs(Decimal.Parse(cmd("tb1_G0C279") + 0)).ToString("000000000000").ToString)
                    s += IIf(cmd("tb1_G0C280") + 0 >= 0, "" & "0" & Math.Abs(Decimal.Parse(cmd("tb1_G0C280") + 0)).ToString("000000000000").ToString, "" & "-" & Math.Abs(Decimal.Parse(cmd("tb1_G0C280") + 0)).ToString("000000000000").ToString)
                    s += IIf(cmd("tb1_G0C281") + 0 >= 0, "" & "0" & Math.Abs(Decimal.Parse(cmd("tb1_G0C281") + 0)).ToString("000000000000").ToString, "" & "-" & Math.Abs(Decimal.Parse(cmd("tb1_G0C281") + 0)).ToString("000000000000").ToString)
                    s += IIf(cmd("tb1_G0C282") + 0 >= 0, "" & "0" & Math.Abs(Decimal.Parse(cmd("tb1_G0C282") + 0)).ToString("000000000000").ToString, "" & "-" & Math.Abs(Decimal.Parse(cmd("tb1_G0C282") + 0)).ToString("000000000000").ToString)
                    s += IIf(cmd("tb1_G0C283") + 0 >= 0, "" & "0" & Math.Abs(Decimal.Parse(cmd("tb1_G0C283") + 0)).ToString("000000000000").ToString, "" & "-" & Math.Abs(Decimal.Parse(cmd("tb1_G0C283") + 0)).ToString("000000000000").ToString)
                    s += IIf(cmd("tb1_G0C284") + 0 >= 0, "" & "0" & Math.Abs(Decimal.Parse(cmd("tb1_G0C284") + 0)).ToString("000000000000").ToString, "" & "-" & Math.Abs(Decimal.Parse(cmd("tb1_G0C284") + 0)).ToString("000000000000").ToString)
                    s += IIf(cmd("tb1_G0C285") + 0 >= 0, "" & "0" & Math.Abs(Decimal.Parse(cmd("tb1_G0C285") + 0)).ToString("000000000000").ToString, "" & "-" & Math.Abs(Decimal.Parse(cmd("tb1_G0C285") + 0)).ToString("000000000000").ToString)

                    'KEYセット
                    If IsDBNull(_TUKI) Then
                        keys1(DCNT) = _NENDO.ToString("yyyy")
                    Else
                        ' keys1 holds the four-digit year of TUKI.
                        keys1(DCNT) = _TUKI.ToString("yyyy")
                    End If
                    ' HCD 0 maps to "2C1", 999 to "2C2", 888 to "2C3", and all others to "2C4".
                    keys2(DCNT) = IIf(cmd("tb1_HCD") = 0, "2C1", IIf(cmd("tb1_HCD") = 999, "2C2", IIf(cmd("tb1_HCD") = 888, "2C3", "2C4")))
                    ' keys3 and keys4 use the same formatting as the record's code fields, so keys
                    ' and record agree. keys5 repeats the "19" written into the record.
                    keys3(DCNT) = Integer.Parse(cmd("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(gHCD).ToString("000").ToString
                    keys5(DCNT) = "19"

                    ' The record shares its index with its keys, which keeps the parallel arrays
                    ' aligned.
                    ary(DCNT) = s

                Loop

            End If

        Catch ex As Exception
            ' The message is prefixed with the method name and the original exception is kept as
            ' the inner one. Rows appended before the failure stay in the arrays, and DCNT is not
            ' rolled back.
            Throw New Exception("DGCOS19 " + ex.Message, ex)
        Finally
            If cmd IsNot Nothing Then
                cmd.Dispose()
            End If
        End Try

        DGCOS19 = True

    End Function

    ''' <summary>
    ''' Trims the value and rejects null, an empty result, or any character outside ASCII 0 to 9
    ''' with ArgumentException. Only digits therefore reach the SQL. For example, " 13 " returns
    ''' "13", "007" keeps its zeros, and "1a" throws.
    ''' </summary>
    Private Shared Function ToNumericLiteral_KLTAN13(ByVal value As String) As String
        Dim v As String = If(value, "").Trim()
        If v.Length = 0 Then
            Throw New ArgumentException("Numeric code expected.")
        End If
        For Each c As Char In v
            If c < "0"c OrElse c > "9"c Then
                Throw New ArgumentException("Numeric code expected.")
            End If
        Next
        Return v
    End Function

End Class
End Namespace
