' Reads income rows from NENE2 for a year range and one prefecture, optionally narrowed to one
' insurer, and turns each row into a fixed-width text record. Each record is appended to the
' class-level array ary, and DCNT is incremented first, so successive calls keep adding after
' earlier entries. Parallel key arrays filled at the same index carry year, prefecture, insurer
' and type codes for each record. The insurer master supplies an old insurer code and a DIV value
' through Refer, and db runs the query.
Imports KLTAN13.ModFPD
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    '***********************************************************
    '**収入         意見聴取時（都道府県→保険者）
    '***********************************************************
    Public Function DNE2OS09(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        '収入用
        Dim myReader As Odbc.OdbcDataReader = Nothing
        Dim strSql As String = ""
        Dim strWrt As String = ""

        ' Every column gets a tb1_ alias, and the read loop looks each value up by that alias.
        strSql = "select "
        strSql += " tb1.NENDO as tb1_NENDO"
        strSql += ",tb1.TCD as tb1_TCD"
        strSql += ",tb1.HCD as tb1_HCD"
        strSql += ",tb1.N0E121 as tb1_N0E121"
        strSql += ",tb1.N0E122 as tb1_N0E122"
        strSql += ",tb1.N0E123 as tb1_N0E123"
        strSql += ",tb1.N0E124 as tb1_N0E124"
        strSql += ",tb1.N0E125 as tb1_N0E125"
        strSql += ",tb1.N0E126 as tb1_N0E126"
        strSql += ",tb1.N0E127 as tb1_N0E127"
        strSql += ",tb1.N0E128 as tb1_N0E128"
        strSql += ",tb1.N0E129 as tb1_N0E129"
        strSql += ",tb1.N0E130 as tb1_N0E130"
        strSql += ",tb1.N0E131 as tb1_N0E131"
        strSql += ",tb1.N0E132 as tb1_N0E132"
        strSql += ",tb1.N0E133 as tb1_N0E133"
        strSql += ",tb1.N0E134 as tb1_N0E134"
        strSql += ",tb1.TUKI As tb1_TUKI"
        strSql += " from NENE2 as tb1 "

        ' An empty insurer number means every insurer in the prefecture; otherwise the query also
        ' filters on HCD.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Years are quoted with single quotes doubled, while the prefecture number goes
            ' through Int32.Parse, so a non-numeric prefecture throws before any query runs. Rows
            ' must exist in the insurer master, have N_FPD = 1 in the report master, and have an
            ' HCD outside 901 to 914.
            strSql += " where " _
                   & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                     & "  and   tb1.TCD=" & Int32.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString(System.Globalization.CultureInfo.InvariantCulture) & "" _
                     & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                     & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
                     & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' This is the same filter as the other branch plus an HCD match; Int32.Parse also
            ' requires the insurer number to be numeric.
            strSql += " where " _
                   & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                     & "  and   tb1.TCD=" & Int32.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString(System.Globalization.CultureInfo.InvariantCulture) & "" _
                     & "  and   tb1.HCD=" & Int32.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString(System.Globalization.CultureInfo.InvariantCulture) & "" _
                     & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                     & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
                     & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DNE2OS09 = False

        ' Any failure here, including a parse or lookup error inside the loop, surfaces as a
        ' wrapped exception rather than a False result.
        Try
            '給付費実績収入データ
            myReader = db.ExecuteSql2(strSql, -1)
            ' When there are no rows, nothing is added and the function still returns True.
            If myReader.HasRows Then

                While myReader.Read
                    ' A null TUKI leaves the Date default (midnight of year 1), which the key step
                    ' later tests for.
                    Dim wk_TUKI As Date = Nothing
                    If IsDBNull(myReader("tb1_TUKI")) Then
                    Else
                        wk_TUKI = myReader("tb1_TUKI")
                    End If
                    Dim wk_NENDO As Date = myReader("tb1_NENDO")

                    ' If the master holds an old code for this insurer, it replaces the current
                    ' HCD in the record and in keys4; "0" is treated as no old code.
                    Dim wk_OLDHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & myReader("tb1_TCD") & " and " & "HCD=" & myReader("tb1_HCD"))
                    If wk_OLDHCD = "0" Then
                        wk_OLDHCD = ""
                    End If
                    Dim wk_outHCD As String = IIf(wk_OLDHCD <> "", wk_OLDHCD, myReader("tb1_HCD"))

                    ' DCNT is raised before the arrays are resized, so the new entry sits at index
                    ' DCNT and ary and every key array stay DCNT + 1 long.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)

                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' The record starts from an empty string for each row, so nothing carries over
                    ' from the previous row.
                    strWrt = ""

                    ' The first two characters come from position 5 of GetWareki's result for
                    ' NENDO, followed by padding, the 2-digit prefecture and the 3-digit output
                    ' insurer code.
                    strWrt += GetWareki(myReader("tb1_NENDO")).Substring(5, 2)
                    strWrt += "0000"
                    strWrt += Int32.Parse(myReader("tb1_TCD")).ToString("00").ToString
                    strWrt += Int32.Parse(wk_outHCD).ToString("000").ToString
                    strWrt += "E2"
                    strWrt += "09"
                    strWrt += "2"
                    ' Today's date as yyMMdd is stamped into every record, so the output depends
                    ' on the run date.
                    strWrt += Date.Today.ToString("yyMMdd").ToString
                    strWrt += "0000"

                    ' Insurer codes 0, 888 and 999 always get "0"; any other code gets the
                    ' master's DIV value formatted with "0".
                    strWrt += IIf(myReader("tb1_HCD") = 0 _
                                Or myReader("tb1_HCD") = 888 _
                                Or myReader("tb1_HCD") = 999 _
                                , "0", (Refer("保険者マスタ",
                                "DIV", "TCD=" & myReader("tb1_TCD") & " And " _
                                & "HCD" & "=" & myReader("tb1_HCD")) + 0).ToString("0").ToString)
                    ' These three blank runs add 34 spaces, so with a single-digit DIV the header
                    ' part is 61 characters.
                    strWrt += "             "
                    strWrt += "             "
                    strWrt += "        "


                    ' Each amount is 13 characters: a sign character ("0" for zero or positive,
                    ' "-" for negative) and 12 digits of the absolute value. For example, -1234
                    ' gives "-000000001234" and 5 gives "0000000000005". The 14 amounts plus the
                    ' trailing 13 zeros bring a single-digit-DIV record to 256 characters.
                    strWrt += IIf(myReader("tb1_N0E121") >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_N0E121"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(myReader("tb1_N0E121"))).ToString("000000000000"))
                    strWrt += IIf(myReader("tb1_N0E122") >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_N0E122"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(myReader("tb1_N0E122"))).ToString("000000000000"))
                    strWrt += IIf(myReader("tb1_N0E123") >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_N0E123"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(myReader("tb1_N0E123"))).ToString("000000000000"))
                    strWrt += IIf(myReader("tb1_N0E124") >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_N0E124"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(myReader("tb1_N0E124"))).ToString("000000000000"))
                    strWrt += IIf(myReader("tb1_N0E125") >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_N0E125"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(myReader("tb1_N0E125"))).ToString("000000000000"))
                    strWrt += IIf(myReader("tb1_N0E126") >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_N0E126"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(myReader("tb1_N0E126"))).ToString("000000000000"))
                    strWrt += IIf(myReader("tb1_N0E127") >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_N0E127"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(myReader("tb1_N0E127"))).ToString("000000000000"))
                    strWrt += IIf(myReader("tb1_N0E128") >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_N0E128"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(myReader("tb1_N0E128"))).ToString("000000000000"))
                    strWrt += IIf(myReader("tb1_N0E129") >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_N0E129"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(myReader("tb1_N0E129"))).ToString("000000000000"))
                    strWrt += IIf(myReader("tb1_N0E130") >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_N0E130"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(myReader("tb1_N0E130"))).ToString("000000000000"))
                    strWrt += IIf(myReader("tb1_N0E131") >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_N0E131"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(myReader("tb1_N0E131"))).ToString("000000000000"))
                    strWrt += IIf(myReader("tb1_N0E132") >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_N0E132"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(myReader("tb1_N0E132"))).ToString("000000000000"))
                    strWrt += IIf(myReader("tb1_N0E133") >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_N0E133"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(myReader("tb1_N0E133"))).ToString("000000000000"))
                    strWrt += IIf(myReader("tb1_N0E134") >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_N0E134"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(myReader("tb1_N0E134"))).ToString("000000000000"))

                    '' Add Start  2017/05/31
                    strWrt += "0000000000000"
                    '' Add End

                    If wk_TUKI = #12:00:00 AM# Then
                        ' The key year comes from TUKI when it was present and from NENDO when
                        ' TUKI was null and still holds the default date.
                        keys1(DCNT) = wk_NENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = wk_TUKI.ToString("yyyy")
                    End If
                    ' keys2 and keys5 hold fixed codes for this record type, while keys3 and keys4
                    ' repeat the prefecture and output insurer codes padded the same way as in the
                    ' record.
                    keys2(DCNT) = "252"
                    keys3(DCNT) = Int32.Parse(myReader("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Int32.Parse(wk_outHCD).ToString("000").ToString
                    keys5(DCNT) = "09"

                    ' The record is stored at the same index as its keys, so entries in ary and
                    ' the key arrays match up by position.
                    ary(DCNT) = strWrt '取得したデータを格納

                End While
            End If

        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("DNE2OS09 " + ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finishes or throws.
            If myReader IsNot Nothing Then
                myReader.Dispose()
            End If
        End Try

        ' True is reached only when the query and every row were processed without an exception.
        DNE2OS09 = True

    End Function
End Class
End Namespace
