' Builds fixed-width text records from NENB02 rows for a range of year strings and one prefecture
' code, optionally narrowed to one insurer code, and appends them to the class's shared arrays.
' For each row read, DCNT is incremented and ary and keys0 to keys5 are grown together, so one
' index addresses the same record in every array. Records accumulate across calls, so the caller
' owns DCNT's starting value and any reset. The query filter, old-code lookup and amount
' formatting decide each record's content; keys1 to keys5 hold values derived from the same row.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Web.HttpServerUtility

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    Public Function DNBOS30(ByVal g開始年度 As String, ByVal g終了年度 As String,
         ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim rd As System.Data.Odbc.OdbcDataReader = Nothing
        Dim SqlTxt As String = ""
        Dim h As String = ""


        ' Every column is aliased with a tb1_ prefix, and the loop below reads fields only by
        ' these aliases.
        SqlTxt = "select "
        SqlTxt += " tb1.NENDO as tb1_NENDO"
        SqlTxt += ",tb1.TCD as tb1_TCD"
        SqlTxt += ",tb1.HCD as tb1_HCD"
        SqlTxt += ",tb1.N0B440 as tb1_N0B440"
        SqlTxt += ",tb1.N0B441 as tb1_N0B441"
        SqlTxt += ",tb1.N0B442 as tb1_N0B442"
        SqlTxt += ",tb1.N0B443 as tb1_N0B443"
        SqlTxt += ",tb1.N0B444 as tb1_N0B444"
        SqlTxt += ",tb1.N0B445 as tb1_N0B445"
        SqlTxt += ",tb1.N0B446 as tb1_N0B446"
        SqlTxt += ",tb1.N0B447 as tb1_N0B447"
        SqlTxt += ",tb1.N0B448 as tb1_N0B448"
        SqlTxt += ",tb1.N0B449 as tb1_N0B449"
        SqlTxt += ",tb1.N0B450 as tb1_N0B450"
        SqlTxt += ",tb1.TUKI As tb1_TUKI"
        SqlTxt += " from NENB02 as tb1 "
        ' The two branches differ only in the extra HCD filter, so an empty insurer code selects
        ' every insurer of the prefecture; both require a matching 保険者マスタ row, N_FPD = 1 in 報告マスタ,
        ' and an HCD outside 901 to 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Year strings are quoted with single quotes doubled, while the prefecture code goes
            ' through Int64.Parse, so a non-numeric code throws here, outside the Try, without the
            ' DNBOS30 prefix.
            SqlTxt += " where " & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'   and  " _
                    & " tb1.TCD=" & Int64.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() & " and  " _
                    & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and  " _
                    & " (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  " _
                    & "(tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            SqlTxt += " where " & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'   and  " _
                    & " tb1.TCD=" & Int64.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() & "   and   tb1.HCD=" & Int64.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() & " and  " _
                    & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and  " _
                    & " (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  " _
                    & "(tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' The result becomes True only after every row has been read and the reader disposed.
        DNBOS30 = False
        Try
            rd = db.ExecuteSql2(SqlTxt, -1)
            If rd.HasRows Then
                Do While rd.Read
                    ' New Date(0) equals Nothing for a Date, so a null TUKI is detected by the
                    ' test before keys1 is set.
                    Dim chouhyou As Date = New Date(0)
                    If Not IsDBNull(rd("tb1_TUKI")) Then
                        chouhyou = rd("tb1_TUKI")
                    End If
                    Dim nendo As Date = rd("tb1_NENDO")
                    ' An OLDHCD of "0" counts as none, so nhcd falls back to the row's own HCD.
                    Dim hcd As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & rd("tb1_TCD") & " and " & "HCD=" & rd("tb1_HCD"))
                    If hcd = "0" Then hcd = ""
                    Dim nhcd As String = CStr(IIf(hcd <> "", hcd, rd("tb1_HCD")))
                    ' DCNT is incremented before resizing, so each array ends with DCNT + 1
                    ' elements and the new record sits at index DCNT; starting from 0, the first
                    ' record lands at index 1.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    h = ""
                    ' Takes the two characters at position 5 of the GetWareki result for the year
                    ' field.
                    h += GetWareki(rd("tb1_NENDO")).Substring(5, 2)                                 'データ年度(2)
                    h += "0000"                                                       '作成都道府県(4)
                    ' Codes are zero-padded to fixed width, e.g. TCD 7 gives "07" and an nhcd of
                    ' 12 gives "012".
                    h += Int32.Parse(CStr(rd("tb1_TCD"))).ToString("00").ToString()    '都道府県(2)
                    h += Int32.Parse(nhcd).ToString("000").ToString()                                 '保険者(3)
                    h += "B "                                                       'レコード識別(2)
                    h += "30"                                                                     'データ区分(2)
                    h += "2"                                                                       '行番号(1) *)集計情報
                    ' Today's date as six digits, yyMMdd.
                    h += CDate(DateTime.Today).ToString("yyMMdd").ToString()                               '作成年月日(6)
                    h += "0000"                                                       '修正増減理由(4)
                    ' HCD 0, 888 and 999 get "0"; any other HCD gets the DIV value from 保険者マスタ,
                    ' made numeric by adding 0.0 and printed without decimals.
                    h += IIf(rd("tb1_HCD") = 0 Or rd("tb1_HCD") = 888 Or rd("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & rd("tb1_TCD") & " And " & "HCD" & "=" & rd("tb1_HCD")) + 0.0).ToString("0").ToString())
                    h += "             "                                                  '原因者(13)
                    h += "             "                                                  '診療所(13)
                    h += "        "                                                       '診療年月(8)
                    h += "0000000000000"                                                       '(13)
                    h += "0000000000000"                                                       '(13)
                    h += "0000000000000"                                                       '(13)
                    h += "0000000000000"                                                       '(13)

                    ' Each amount is 13 characters: "0" for non-negative or "-" for negative, then
                    ' the absolute value in 12 digits; N0B440, 441, 444, 445, 448 and 449 are
                    ' multiplied by 100 first, so -12.34 becomes "-000000001234".
                    h += IIf(rd("tb1_N0B440") >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_N0B440") * 100)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd("tb1_N0B440") * 100)).ToString("000000000000"))
                    h += IIf(rd("tb1_N0B441") >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_N0B441") * 100)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd("tb1_N0B441") * 100)).ToString("000000000000"))
                    h += IIf(rd("tb1_N0B442") >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_N0B442"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd("tb1_N0B442"))).ToString("000000000000"))
                    h += IIf(rd("tb1_N0B443") >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_N0B443"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd("tb1_N0B443"))).ToString("000000000000"))
                    h += IIf(rd("tb1_N0B444") >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_N0B444") * 100)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd("tb1_N0B444") * 100)).ToString("000000000000"))
                    h += IIf(rd("tb1_N0B445") >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_N0B445") * 100)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd("tb1_N0B445") * 100)).ToString("000000000000"))
                    h += IIf(rd("tb1_N0B446") >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_N0B446"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd("tb1_N0B446"))).ToString("000000000000"))
                    h += IIf(rd("tb1_N0B447") >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_N0B447"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd("tb1_N0B447"))).ToString("000000000000"))
                    h += IIf(rd("tb1_N0B448") >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_N0B448") * 100)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd("tb1_N0B448") * 100)).ToString("000000000000"))
                    h += IIf(rd("tb1_N0B449") >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_N0B449") * 100)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd("tb1_N0B449") * 100)).ToString("000000000000"))
                    h += IIf(rd("tb1_N0B450") >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_N0B450"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd("tb1_N0B450"))).ToString("000000000000"))

                    ' The year key comes from TUKI when present, otherwise from NENDO.
                    If chouhyou = Nothing Then
                        keys1(DCNT) = nendo.ToString("yyyy")
                    Else
                        keys1(DCNT) = chouhyou.ToString("yyyy")
                    End If
                    ' HCD 0 maps to "121", 999 to "122", 888 to "123", and every other HCD to
                    ' "221".
                    keys2(DCNT) = IIf(rd("tb1_HCD") = 0, "121", IIf(rd("tb1_HCD") = 999, "122", IIf(rd("tb1_HCD") = 888, "123", "221")))
                    keys3(DCNT) = Int32.Parse(CStr(rd("tb1_TCD"))).ToString("00").ToString()
                    keys4(DCNT) = Int32.Parse(nhcd).ToString("000").ToString()
                    keys5(DCNT) = "30"

                    ' The record is stored at the same index as the keys just set.
                    ary(DCNT) = h

                Loop
            End If
        Catch ex As Exception
            ' Row-processing errors are rethrown with the method name prefixed and the original
            ' kept as the inner exception.
            Throw New Exception("DNBOS30 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop completes or throws.
            If rd IsNot Nothing Then rd.Dispose()
        End Try
        DNBOS30 = True
    End Function


End Class
End Namespace
