' Reads rows of NENE0 for a range of fiscal years and one prefecture code, optionally narrowed to
' one insurer code, and turns each row into a fixed-width text record. Each record and its keys
' are appended to the class-level arrays ary and keys1 to keys5 at the slot given by the shared
' counter DCNT, so repeated calls keep adding to the same arrays. Per-row lookups through Refer
' against 保険者マスタ supply a replacement insurer code and a DIV digit.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data.Odbc
Imports System.Web


Namespace KLTAN13
Partial Public Class FPDCLASSnH30
    '＜健保組合・被扶養者マスタ「NEOS04」レコード＞
    Public Function DNEOS04(ByVal g開始年度 As String _
                           , ByVal g終了年度 As String _
                           , ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String _
                           , ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String _
                           ) As Boolean
        ' Declared outside the Try so that the Finally block can dispose it even when the query
        ' fails.
        Dim oraReader As OdbcDataReader = Nothing

        Dim wSQL As String = ""
        Dim wKEY1 As String = ""
        wSQL = ""
        wSQL = wSQL & "select "
        wSQL = wSQL & " tb1.NENDO as tb1_NENDO"
        wSQL = wSQL & ",tb1.TCD as tb1_TCD"
        wSQL = wSQL & ",tb1.HCD as tb1_HCD"

        wSQL = wSQL & ",tb1.N0E153 as tb1_N0E153"
        wSQL = wSQL & ",tb1.N0E158 as tb1_N0E158"
        wSQL = wSQL & ",tb1.N0E046 as tb1_N0E046"
        wSQL = wSQL & ",tb1.N0E047 as tb1_N0E047"
        wSQL = wSQL & ",tb1.N0E048 as tb1_N0E048"
        wSQL = wSQL & ",tb1.N0E049 as tb1_N0E049"
        wSQL = wSQL & ",tb1.N0E050 as tb1_N0E050"
        wSQL = wSQL & ",tb1.N0E051 as tb1_N0E051"
        wSQL = wSQL & ",tb1.N0E052 as tb1_N0E052"
        wSQL = wSQL & ",tb1.N0E054 as tb1_N0E054"

        wSQL = wSQL & ",tb1.N0E055 as tb1_N0E055"
        wSQL = wSQL & ",tb1.N0E056 as tb1_N0E056"
        wSQL = wSQL & ",tb1.N0E057 as tb1_N0E057"
        wSQL = wSQL & ",tb1.N0E058 as tb1_N0E058"
        wSQL = wSQL & ",tb1.N0E060 as tb1_N0E060"
        wSQL = wSQL & ",tb1.TUKI As tb1_TUKI"

        wSQL = wSQL & " from NENE0 as tb1 "
        ' Both branches use the same year range, prefecture, existence, report-flag and
        ' excluded-code conditions; an empty insurer code only drops the tb1.HCD equality. Year
        ' strings are quoted with embedded single quotes doubled, while the codes go through Val,
        ' so a non-numeric code becomes 0 in the SQL.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' A row is kept only if its insurer exists in 保険者マスタ for the same prefecture, its
            ' 報告マスタ N_FPD equals 1, and its code is not one of 901 through 914.
            wSQL = wSQL & " where " _
                        & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                        & "  and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString _
                        & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                        & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD " _
                        & "  and   HCD=tb1.HCD)=1" _
                        & " and  (tb1.HCD<>'901'" _
                        & " and tb1.HCD<>'902'" _
                        & " and tb1.HCD<>'903'" _
                        & " and tb1.HCD<>'904'" _
                        & " and tb1.HCD<>'905'" _
                        & " and tb1.HCD<>'906'" _
                        & " and tb1.HCD<>'907'" _
                        & " and tb1.HCD<>'908'" _
                        & " and tb1.HCD<>'909'" _
                        & " and tb1.HCD<>'910'" _
                        & " and tb1.HCD<>'911'" _
                        & " and tb1.HCD<>'912'" _
                        & " and tb1.HCD<>'913'" _
                        & " and tb1.HCD<>'914')"
        Else
            ' Same conditions plus tb1.HCD equality; a code of "05" is written as 5.
            wSQL = wSQL & " where " _
                        & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                        & "  and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString _
                        & "   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString _
                        & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                        & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD " _
                        & "  and   HCD=tb1.HCD)=1" _
                        & " and  (tb1.HCD<>'901'" _
                        & " and tb1.HCD<>'902'" _
                        & " and tb1.HCD<>'903'" _
                        & " and tb1.HCD<>'904'" _
                        & " and tb1.HCD<>'905'" _
                        & " and tb1.HCD<>'906'" _
                        & " and tb1.HCD<>'907'" _
                        & " and tb1.HCD<>'908'" _
                        & " and tb1.HCD<>'909'" _
                        & " and tb1.HCD<>'910'" _
                        & " and tb1.HCD<>'911'" _
                        & " and tb1.HCD<>'912'" _
                        & " and tb1.HCD<>'913'" _
                        & " and tb1.HCD<>'914') "
        End If
        ' An exception is rethrown from the Catch, so whenever the function returns normally it
        ' returns True from its last line.
        DNEOS04 = False
        Try
            oraReader = db.ExecuteSql2(wSQL, -1)

            ' An empty result leaves DCNT and all arrays unchanged.
            If oraReader.HasRows = True Then
                While oraReader.Read()
                    ' New Date(0) equals Date.MinValue, which the keys1 step tests to detect a
                    ' null TUKI.
                    Dim W_TUKI As Date = New Date(0)

                    If IsDBNull(oraReader("tb1_TUKI")) = False Then
                        W_TUKI = oraReader("tb1_TUKI")
                    End If
                    Dim W_NENDO = CDate(oraReader("tb1_NENDO"))
                    ' An OLDHCD of "0" counts as no value, so the row's own HCD is used; otherwise
                    ' the old code replaces HCD in the record and in keys4. The DIV lookup and
                    ' keys2 still use the row's HCD.
                    Dim k As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & oraReader("tb1_TCD") & " and " & "HCD=" & oraReader("tb1_HCD"))
                    If k = "0" Then k = ""
                    Dim W_HCD As String = IIf(k <> "", k, oraReader("tb1_HCD"))
                    ' DCNT is incremented before resizing, and each array is resized to upper
                    ' bound DCNT, so this row lands at index DCNT. keys0 is resized in step but is
                    ' not written here.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    wKEY1 = ""
                    ' The record starts with two characters at offset 5 of GetWareki for NENDO.
                    ' Then come "0000", TCD padded to two digits, the effective insurer code
                    ' padded to three, "E ", "04", "2", today's date as yyMMdd and "0000".
                    wKEY1 = wKEY1 & GetWareki(oraReader("tb1_NENDO")).Substring(5, 2)
                    wKEY1 = wKEY1 & "0000"
                    wKEY1 = wKEY1 & Int32.Parse(oraReader("tb1_TCD")).ToString("00").ToString
                    wKEY1 = wKEY1 & Int32.Parse(W_HCD).ToString("000").ToString
                    wKEY1 = wKEY1 & "E "
                    wKEY1 = wKEY1 & "04"
                    wKEY1 = wKEY1 & "2"
                    wKEY1 = wKEY1 & CDate(Date.Today).ToString("yyMMdd").ToString
                    wKEY1 = wKEY1 & "0000"
                    ' The DIV digit is "0" for HCD 0, 888 or 999; otherwise it is DIV from 保険者マスタ
                    ' formatted with no decimals. Because IIf evaluates both arms, the DIV lookup
                    ' also runs for those three codes.
                    wKEY1 = wKEY1 & IIf(oraReader("tb1_HCD") = 0 Or oraReader("tb1_HCD") = 888 Or oraReader("tb1_HCD") = 999, "0", CDbl(Refer("保険者マスタ", "DIV", "TCD=" & oraReader("tb1_TCD") & " And " & "HCD" & "=" & oraReader("tb1_HCD")) + 0).ToString("0").ToString)

                    ' yyyyMMdd strings compare in date order, so fiscal years dated on or before
                    ' 2001-01-01 carry N0E153 and N0E158, and later years get 13 zeros for each.
                    ' For example, 2000-04-01 gives "20000401", which is <= "20010101".
                    wKEY1 = wKEY1 & If(W_NENDO.ToString("yyyyMMdd") <= "20010101", _
                                    IIf(oraReader("tb1_N0E153") >= 0, "0" & Math.Abs(Decimal.Parse(oraReader("tb1_N0E153"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(oraReader("tb1_N0E153"))).ToString("000000000000")), _
                                    "0000000000000")
                    wKEY1 = wKEY1 & If(W_NENDO.ToString("yyyyMMdd") <= "20010101", _
                                    IIf(oraReader("tb1_N0E158") >= 0, "0" & Math.Abs(Decimal.Parse(oraReader("tb1_N0E158"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(oraReader("tb1_N0E158"))).ToString("000000000000")), _
                                    "0000000000000")

                    wKEY1 = wKEY1 & "        "
                    ' Each amount is 13 characters: "0" or "-" as a sign, then the absolute value
                    ' in 12 digits. For example, -1234 becomes "-000000001234" and 56 becomes
                    ' "0000000000056".
                    wKEY1 = wKEY1 & IIf(oraReader("tb1_N0E046") >= 0, "0" & Math.Abs(Decimal.Parse(oraReader("tb1_N0E046"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(oraReader("tb1_N0E046"))).ToString("000000000000"))
                    wKEY1 = wKEY1 & IIf(oraReader("tb1_N0E047") >= 0, "0" & Math.Abs(Decimal.Parse(oraReader("tb1_N0E047"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(oraReader("tb1_N0E047"))).ToString("000000000000"))
                    wKEY1 = wKEY1 & IIf(oraReader("tb1_N0E048") >= 0, "0" & Math.Abs(Decimal.Parse(oraReader("tb1_N0E048"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(oraReader("tb1_N0E048"))).ToString("000000000000"))
                    wKEY1 = wKEY1 & IIf(oraReader("tb1_N0E049") >= 0, "0" & Math.Abs(Decimal.Parse(oraReader("tb1_N0E049"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(oraReader("tb1_N0E049"))).ToString("000000000000"))
                    wKEY1 = wKEY1 & IIf(oraReader("tb1_N0E050") >= 0, "0" & Math.Abs(Decimal.Parse(oraReader("tb1_N0E050"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(oraReader("tb1_N0E050"))).ToString("000000000000"))
                    wKEY1 = wKEY1 & IIf(oraReader("tb1_N0E051") >= 0, "0" & Math.Abs(Decimal.Parse(oraReader("tb1_N0E051"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(oraReader("tb1_N0E051"))).ToString("000000000000"))
                    wKEY1 = wKEY1 & IIf(oraReader("tb1_N0E052") >= 0, "0" & Math.Abs(Decimal.Parse(oraReader("tb1_N0E052"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(oraReader("tb1_N0E052"))).ToString("000000000000"))
                    ' A zero-filled 13-character slot sits between N0E052 and N0E054, and another
                    ' sits between N0E058 and N0E060, so later fields keep their fixed offsets.
                    wKEY1 = wKEY1 & "0000000000000"
                    wKEY1 = wKEY1 & IIf(oraReader("tb1_N0E054") >= 0, "0" & Math.Abs(Decimal.Parse(oraReader("tb1_N0E054"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(oraReader("tb1_N0E054"))).ToString("000000000000"))
                    wKEY1 = wKEY1 & IIf(oraReader("tb1_N0E055") >= 0, "0" & Math.Abs(Decimal.Parse(oraReader("tb1_N0E055"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(oraReader("tb1_N0E055"))).ToString("000000000000"))
                    wKEY1 = wKEY1 & IIf(oraReader("tb1_N0E056") >= 0, "0" & Math.Abs(Decimal.Parse(oraReader("tb1_N0E056"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(oraReader("tb1_N0E056"))).ToString("000000000000"))
                    wKEY1 = wKEY1 & IIf(oraReader("tb1_N0E057") >= 0, "0" & Math.Abs(Decimal.Parse(oraReader("tb1_N0E057"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(oraReader("tb1_N0E057"))).ToString("000000000000"))
                    wKEY1 = wKEY1 & IIf(oraReader("tb1_N0E058") >= 0, "0" & Math.Abs(Decimal.Parse(oraReader("tb1_N0E058"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(oraReader("tb1_N0E058"))).ToString("000000000000"))
                    wKEY1 = wKEY1 & "0000000000000"
                    ' With a one-digit DIV the finished record is 256 characters. This is 27 for
                    ' the header, 26 for the two early amounts, 8 spaces, and 15 slots of 13
                    ' characters.
                    wKEY1 = wKEY1 & IIf(oraReader("tb1_N0E060") >= 0, "0" & Math.Abs(Decimal.Parse(oraReader("tb1_N0E060"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(oraReader("tb1_N0E060"))).ToString("000000000000"))

                    ' keys1 holds the year of TUKI when it is present, and otherwise the year of
                    ' NENDO.
                    If W_TUKI = Date.MinValue Then
                        keys1(DCNT) = W_NENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = W_TUKI.ToString("yyyy")
                    End If
                    ' The class is chosen from the row's HCD, not the replacement code: 0 gives
                    ' 151, 999 gives 152, 888 gives 153, and any other code gives 251.
                    keys2(DCNT) = IIf(oraReader("tb1_HCD") = 0, "151", IIf(oraReader("tb1_HCD") = 999, "152", IIf(oraReader("tb1_HCD") = 888, "153", "251")))
                    keys3(DCNT) = Int32.Parse(oraReader("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Int32.Parse(W_HCD).ToString("000").ToString
                    keys5(DCNT) = "04"
                    ' The record and its keys share index DCNT, which keeps ary and keys1 to keys5
                    ' aligned row for row.
                    ary(DCNT) = wKEY1
                End While
            End If

        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner exception. Rows appended before the failure stay in the arrays and in DCNT.
            Throw New Exception("DNEOS04 " & ex.Message, ex)
        Finally
            ' Runs on success and on failure, so the reader is released either way.
            If oraReader IsNot Nothing Then oraReader.Dispose()
        End Try
        DNEOS04 = True
    End Function

End Class
End Namespace
