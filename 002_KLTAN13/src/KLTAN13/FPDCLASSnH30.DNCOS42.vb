' Queries NENC05 for one prefecture code, and optionally one insurer code, across a range of
' years, and turns each row into a fixed-width text record. A row is kept only if its insurer
' exists in 保険者マスタ, its 報告マスタ N_FPD flag is 1, and its HCD is not 901 through 914. Each record
' goes into the class's ary array at index DCNT, with grouping keys in keys1 to keys5 at the same
' index. Neither the counter nor the arrays are reset here, so rows pile up across calls. The
' method returns True after the loop, or rethrows any failure with its name as a prefix.
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Web.UI.WebControls

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' The year bounds are compared as quoted text with single quotes doubled. The prefecture and
    ''' insurer codes must parse as integers. Integer.Parse runs before the Try block, so a
    ''' FormatException escapes without the DNCOS42 prefix.
    ''' </summary>
    Public Function DNCOS42(g開始年度 As String, g終了年度 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim rd As System.Data.Odbc.OdbcDataReader = Nothing
        Dim SW1 As String = ""
        Dim STxt As String = ""

        SW1 = "select "
        SW1 &= " tb1.NENDO as tb1_NENDO"
        SW1 &= ",tb1.TCD as tb1_TCD"
        SW1 &= ",tb1.HCD as tb1_HCD"
        SW1 &= ",tb1.N0C616 as tb1_N0C616"
        SW1 &= ",tb1.N0C617 as tb1_N0C617"
        SW1 &= ",tb1.N0C618 as tb1_N0C618"
        SW1 &= ",tb1.N0C619 as tb1_N0C619"
        SW1 &= ",tb1.N0C620 as tb1_N0C620"
        SW1 &= ",tb1.N0C621 as tb1_N0C621"
        SW1 &= ",tb1.N0C622 as tb1_N0C622"
        SW1 &= ",tb1.N0C623 as tb1_N0C623"
        SW1 &= ",tb1.N0C624 as tb1_N0C624"
        SW1 &= ",tb1.N0C625 as tb1_N0C625"
        SW1 &= ",tb1.N0C626 as tb1_N0C626"
        SW1 &= ",tb1.N0C627 as tb1_N0C627"
        SW1 &= ",tb1.N0C628 as tb1_N0C628"
        SW1 &= ",tb1.N0C629 as tb1_N0C629"
        SW1 &= ",tb1.N0C630 as tb1_N0C630"
        SW1 &= ",tb1.TUKI As tb1_TUKI"
        SW1 &= " from NENC05 as tb1 "
        ' An empty insurer code selects every qualifying insurer of the prefecture; otherwise the
        ' HCD equality narrows the query to one insurer.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SW1 &= " where " &
                   " tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' and '" & g終了年度.Replace("'", "''") & "' " &
                   "  and   tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() & " " &
                   "and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                   " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " &
                   "and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            SW1 &= " where " &
                   " tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' and '" & g終了年度.Replace("'", "''") & "' " &
                   "  and   tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() & " " &
                   "  and   tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() & " " &
                   "and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                   " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " &
                   "and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If


        ' Any failure leaves through the rethrow below, so a caller only ever sees True or an
        ' exception.
        DNCOS42 = False
        Try

            rd = db.ExecuteSql2(SW1, -1)
            If rd.HasRows = True Then
                Do Until rd.Read = False
                    ' A new Date equals Nothing, which lets the test before the keys tell a null
                    ' TUKI apart from a real month.
                    Dim CHY As DateTime = New Date()
                    If IsDBNull(rd!tb1_TUKI) = False Then
                        CHY = rd!tb1_TUKI
                    End If
                    Dim dtNEN As New Date
                    dtNEN = rd!tb1_NENDO
                    ' A nonzero OLDHCD in 保険者マスタ replaces the current insurer code in both the
                    ' record and keys4. A stored "0" counts as no old code.
                    Dim sOLDHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & rd!tb1_TCD & " and " & "HCD=" & rd!tb1_HCD)
                    If sOLDHCD = "0" Then
                        sOLDHCD = ""
                    End If
                    Dim sHCD As String
                    If sOLDHCD <> "" Then
                        sHCD = sOLDHCD
                    Else
                        sHCD = rd!tb1_HCD
                    End If
                    ' DCNT is incremented before ReDim Preserve, so this row lands at the new last
                    ' index and earlier entries are kept. keys0 is grown but never filled here.
                    DCNT += 1
                    ReDim Preserve ary(DCNT), keys0(DCNT), keys1(DCNT), keys2(DCNT), keys3(DCNT), keys4(DCNT), keys5(DCNT)
                    STxt = ""
                    ' The header is two characters taken from position 5 of the GetWareki result
                    ' for NENDO, then "0000", then the two-digit prefecture and the three-digit
                    ' insurer codes.
                    STxt &= GetWareki(rd!tb1_NENDO).Substring(5, 2)
                    STxt &= "0000"
                    ' For example, TCD 7 gives "07" and an sHCD of 12 gives "012".
                    STxt &= Integer.Parse(rd!tb1_TCD).ToString("00").ToString()
                    ' After the header come record number 42, business type 2, today's yyMMdd, and
                    ' a code master ID. The ID is "0" for HCD 0, 888 or 999, and otherwise DIV
                    ' from 保険者マスタ. IIf evaluates both branches, so that DIV lookup runs for every
                    ' row. Each of the fifteen amounts is 13 characters: a sign character ("0" for
                    ' zero or positive, "-" for negative) and then twelve zero-padded digits of
                    ' the absolute value. For example, 45 becomes "0000000000045" and -123 becomes
                    ' "-000000000123".
                    STxt &= Integer.Parse(sHCD).ToString("000").ToString()
                    'レコード識別(1)＝ｽﾍﾟｰｽ（4C16）
                    STxt += "C "
                    'レコード番号（2)
                    STxt &= "42"
                    '事業区分（1）　訪問看護
                    STxt &= "2"
                    '姿情報提供年月（6）
                    STxt &= DateTime.Today.ToString("yyMMdd").ToString()
                    'その他（4)
                    STxt &= "0000"
                    'コードマスターＩＤ(2)
                    STxt &= IIf(rd!tb1_HCD = 0 Or rd!tb1_HCD = 888 Or rd!tb1_HCD = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & rd!tb1_TCD & " And " & "HCD" & "=" & rd!tb1_HCD) + 0).ToString("0").ToString())
                    'ｺｰﾄﾞﾏｽﾀｌｋ（15)
                    STxt &= "             "
                    'ｲﾝﾄﾞｳｷｬﾚﾝﾊﾞ（12）
                    STxt &= "             "
                    'その他（8)
                    STxt &= "        "
                    'データ項目（87)
                    'その他１
                    STxt &= IIf(rd!tb1_N0C616 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rd!tb1_N0C616 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd!tb1_N0C616 + 0)).ToString("000000000000"))
                    'その他２
                    STxt &= IIf(rd!tb1_N0C617 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rd!tb1_N0C617 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd!tb1_N0C617 + 0)).ToString("000000000000"))
                    'その他３
                    STxt &= IIf(rd!tb1_N0C618 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rd!tb1_N0C618 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd!tb1_N0C618 + 0)).ToString("000000000000"))
                    'その他４
                    STxt &= IIf(rd!tb1_N0C619 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rd!tb1_N0C619 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd!tb1_N0C619 + 0)).ToString("000000000000"))
                    'その他５
                    STxt &= IIf(rd!tb1_N0C620 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rd!tb1_N0C620 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd!tb1_N0C620 + 0)).ToString("000000000000"))
                    'その他６
                    STxt &= IIf(rd!tb1_N0C621 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rd!tb1_N0C621 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd!tb1_N0C621 + 0)).ToString("000000000000"))
                    'その他７
                    STxt &= IIf(rd!tb1_N0C622 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rd!tb1_N0C622 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd!tb1_N0C622 + 0)).ToString("000000000000"))
                    'その他８
                    STxt &= IIf(rd!tb1_N0C623 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rd!tb1_N0C623 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd!tb1_N0C623 + 0)).ToString("000000000000"))
                    '理学療法１
                    STxt &= IIf(rd!tb1_N0C624 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rd!tb1_N0C624 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd!tb1_N0C624 + 0)).ToString("000000000000"))
                    '理学療法２
                    STxt &= IIf(rd!tb1_N0C625 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rd!tb1_N0C625 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd!tb1_N0C625 + 0)).ToString("000000000000"))
                    '理学療法３
                    STxt &= IIf(rd!tb1_N0C626 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rd!tb1_N0C626 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd!tb1_N0C626 + 0)).ToString("000000000000"))
                    '理学療法４
                    STxt &= IIf(rd!tb1_N0C627 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rd!tb1_N0C627 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd!tb1_N0C627 + 0)).ToString("000000000000"))
                    '理学療法５
                    STxt &= IIf(rd!tb1_N0C628 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rd!tb1_N0C628 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd!tb1_N0C628 + 0)).ToString("000000000000"))
                    '理学療法６
                    STxt &= IIf(rd!tb1_N0C629 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rd!tb1_N0C629 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd!tb1_N0C629 + 0)).ToString("000000000000"))
                    '理学療法７
                    STxt &= IIf(rd!tb1_N0C630 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rd!tb1_N0C630 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd!tb1_N0C630 + 0)).ToString("000000000000"))
                    ' keys1 holds the four-digit year of TUKI when present, and otherwise the year
                    ' of NENDO.
                    If CHY = Nothing Then
                        keys1(DCNT) = dtNEN.ToString("yyyy")
                    Else
                        keys1(DCNT) = CHY.ToString("yyyy")
                    End If
                    ' Unlike the record and keys4, keys2 uses the raw HCD, not the old code. 0
                    ' maps to "131", 999 to "132", 888 to "133", and any other insurer to "231".
                    keys2(DCNT) = IIf(rd!tb1_HCD = 0, "131", IIf(rd!tb1_HCD = 999, "132", IIf(rd!tb1_HCD = 888, "133", "231")))
                    keys3(DCNT) = Integer.Parse(rd!tb1_TCD).ToString("00").ToString()

                    keys4(DCNT) = Integer.Parse(sHCD).ToString("000").ToString()

                    ' keys5 repeats the record number written into the text, so rows from this
                    ' method can be told apart in the shared arrays.
                    keys5(DCNT) = "42"
                    ' The finished record is stored last, at the same index as its keys.
                    ary(DCNT) = STxt
                Loop
            End If

        Catch ex As Exception
            ' The original exception is kept as the inner exception, so the caller gets both the
            ' method name and the underlying stack.
            Throw New Exception("DNCOS42 " + ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finishes or throws.
            If rd IsNot Nothing Then rd.Dispose()

        End Try
        ' Reached only when the query and every row were processed without an exception, including
        ' when no rows matched.
        DNCOS42 = True

    End Function

End Class
End Namespace
