' Reads yearly rows from the NENB0 table for a range of years and one prefecture code, optionally
' narrowed to one insurer code. Each row becomes one fixed-width text record with sort keys. The
' record and keys are appended to the class-level arrays ary and keys0 to keys5, at the position
' given by the shared counter DCNT, which this function advances. Lookups go through Refer and
' GetWareki, and the query runs through db. The function returns True once every row has been
' read, and any failure is rethrown with the function name added.
Namespace KLTAN13
Partial Public Class FPDCLASSnH30
    Public Function DNBOS08(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim rc As Boolean
        Dim rs As System.Data.Odbc.OdbcDataReader = Nothing
        Dim SQL_Sentence As String = ""
        Dim sc As String = ""
        Dim tuki As Date
        ' The column aliases with the tb1_ prefix are the names that the rs(...) lookups in the
        ' loop below depend on.
        SQL_Sentence = "select "

        SQL_Sentence += " tb1.NENDO as tb1_NENDO"
        SQL_Sentence += ",tb1.TCD as tb1_TCD"
        SQL_Sentence += ",tb1.HCD as tb1_HCD"
        SQL_Sentence += ",tb1.N0B106 as tb1_N0B106"
        SQL_Sentence += ",tb1.N0B1072 as tb1_N0B1072"
        SQL_Sentence += ",tb1.N0B108 as tb1_N0B108"
        SQL_Sentence += ",tb1.N0B109 as tb1_N0B109"
        SQL_Sentence += ",tb1.N0B110 as tb1_N0B110"
        SQL_Sentence += ",tb1.N0B111 as tb1_N0B111"
        SQL_Sentence += ",tb1.N0B112 as tb1_N0B112"
        SQL_Sentence += ",tb1.N0B1132 as tb1_N0B1132"
        SQL_Sentence += ",tb1.N0B114 as tb1_N0B114"
        SQL_Sentence += ",tb1.N0B115 as tb1_N0B115"
        SQL_Sentence += ",tb1.N0B116 as tb1_N0B116"
        SQL_Sentence += ",tb1.N0B117 as tb1_N0B117"
        SQL_Sentence += ",tb1.N0B118 as tb1_N0B118"
        SQL_Sentence += ",tb1.N0B119 as tb1_N0B119"
        SQL_Sentence += ",tb1.N0B120 as tb1_N0B120"
        SQL_Sentence += ",tb1.TUKI As tb1_TUKI"
        SQL_Sentence += " from NENB0 as tb1 "


        ' An empty insurer code selects all insurers of the prefecture. Year bounds have their
        ' quotes doubled, and codes pass through Val, so non-numeric text becomes 0. Rows must
        ' exist in the insurer master and have N_FPD = 1 in the report master. Codes '901' to
        ' '914' are excluded.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then

            SQL_Sentence += " where  tb1.NENDO between '" + g開始年度.Replace("'", "''") + "' and '" & g終了年度.Replace("'", "''") & "'" & "   and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"

        Else

            SQL_Sentence += " where  tb1.NENDO between '" + g開始年度.Replace("'", "''") + "' and '" & g終了年度.Replace("'", "''") & "'" & "   and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If

        rc = False
        Try
            '件数を確認
            rs = db.ExecuteSql2(SQL_Sentence, -1)   'SQL文で結果インスタンスを応答
            ' With no rows, the arrays and DCNT stay unchanged and the function still returns
            ' True.
            If rs.HasRows = True Then
                While rs.Read()         'データがある間ループする
                    Dim strNendo As Date
                    Dim cHCD As String

                    ' tuki is reset on every row, so a null TUKI never inherits the previous row's
                    ' month.
                    tuki = Date.MinValue
                    If IsDBNull(rs("tb1_TUKI")) = False Then
                        tuki = CType(rs("tb1_TUKI"), Date)
                    End If
                    strNendo = CType(rs("tb1_NENDO"), Date)
                    ' An OLDHCD of "0" or empty means no old code, so the current HCD is used. For
                    ' example, HCD 12 with OLDHCD "0" gives cHCD "12", which is later written as
                    ' "012".
                    cHCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & rs("tb1_TCD") & " and " & "HCD=" & rs("tb1_HCD"))
                    If cHCD = "0" Then
                        cHCD = ""
                    End If
                    cHCD = IIf(cHCD <> "", cHCD, rs("tb1_HCD"))

                    ' DCNT is raised before use, so this function never fills index 0. ReDim
                    ' Preserve keeps records added by earlier calls. keys0 is resized but not
                    ' assigned here.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    sc = ""
                    '１行目セット
                    sc += GetWareki(rs("tb1_NENDO")).Substring(5, 2)
                    sc += "0000"
                    sc += Integer.Parse(rs("tb1_TCD")).ToString("00").ToString
                    sc += Integer.Parse(cHCD).ToString("000").ToString
                    sc += "B "
                    sc += "08"
                    sc += "2"
                    sc += Date.Today.ToString("yyMMdd").ToString
                    sc += "0000"

                    '３行目まではセット（ヘッダー）
                    sc += IIf(rs("tb1_HCD") = 0 Or rs("tb1_HCD") = 888 Or rs("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & rs("tb1_TCD") & " And " & "HCD" & "=" & rs("tb1_HCD")) + 0).ToString("0").ToString)
                    ' These three literals add 34 spaces of fixed filler before the amount fields.
                    sc += "             "
                    sc += "             "
                    sc += "        "

                    ' Each amount takes 13 characters: a sign character ("0" or "-") followed by
                    ' the absolute value padded to 12 digits. For example, -1234 becomes
                    ' "-000000001234" and 56 becomes "0000000000056". The fifteen fields follow in
                    ' query order.
                    sc += IIf((rs("tb1_N0B106") >= 0), "0" & Math.Abs(Decimal.Parse(rs("tb1_N0B106"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0B106"))).ToString("000000000000"))
                    sc += IIf((rs("tb1_N0B1072") >= 0), "0" & Math.Abs(Decimal.Parse(rs("tb1_N0B1072"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0B1072"))).ToString("000000000000"))
                    sc += IIf((rs("tb1_N0B108") >= 0), "0" & Math.Abs(Decimal.Parse(rs("tb1_N0B108"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0B108"))).ToString("000000000000"))
                    sc += IIf((rs("tb1_N0B109") >= 0), "0" & Math.Abs(Decimal.Parse(rs("tb1_N0B109"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0B109"))).ToString("000000000000"))
                    sc += IIf((rs("tb1_N0B110") >= 0), "0" & Math.Abs(Decimal.Parse(rs("tb1_N0B110"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0B110"))).ToString("000000000000"))
                    sc += IIf((rs("tb1_N0B111") >= 0), "0" & Math.Abs(Decimal.Parse(rs("tb1_N0B111"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0B111"))).ToString("000000000000"))
                    sc += IIf((rs("tb1_N0B112") >= 0), "0" & Math.Abs(Decimal.Parse(rs("tb1_N0B112"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0B112"))).ToString("000000000000"))
                    sc += IIf((rs("tb1_N0B1132") >= 0), "0" & Math.Abs(Decimal.Parse(rs("tb1_N0B1132"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0B1132"))).ToString("000000000000"))
                    sc += IIf((rs("tb1_N0B114") >= 0), "0" & Math.Abs(Decimal.Parse(rs("tb1_N0B114"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0B114"))).ToString("000000000000"))
                    sc += IIf((rs("tb1_N0B115") >= 0), "0" & Math.Abs(Decimal.Parse(rs("tb1_N0B115"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0B115"))).ToString("000000000000"))
                    sc += IIf((rs("tb1_N0B116") >= 0), "0" & Math.Abs(Decimal.Parse(rs("tb1_N0B116"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0B116"))).ToString("000000000000"))
                    sc += IIf((rs("tb1_N0B117") >= 0), "0" & Math.Abs(Decimal.Parse(rs("tb1_N0B117"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0B117"))).ToString("000000000000"))
                    sc += IIf((rs("tb1_N0B118") >= 0), "0" & Math.Abs(Decimal.Parse(rs("tb1_N0B118"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0B118"))).ToString("000000000000"))
                    sc += IIf((rs("tb1_N0B119") >= 0), "0" & Math.Abs(Decimal.Parse(rs("tb1_N0B119"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0B119"))).ToString("000000000000"))
                    sc += IIf((rs("tb1_N0B120") >= 0), "0" & Math.Abs(Decimal.Parse(rs("tb1_N0B120"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0B120"))).ToString("000000000000"))
                    ' The year key comes from TUKI when it is present, and otherwise from NENDO.
                    If tuki = Date.MinValue Then
                        keys1(DCNT) = strNendo.ToString("yyyy")
                    Else
                        keys1(DCNT) = tuki.ToString("yyyy")
                    End If
                    ' The category key maps HCD 0 to "121", 999 to "122", 888 to "123", and every
                    ' other code to "221".
                    keys2(DCNT) = IIf(rs("tb1_HCD") = 0, "121", IIf(rs("tb1_HCD") = 999, "122", IIf(rs("tb1_HCD") = 888, "123", "221")))
                    keys3(DCNT) = Integer.Parse(rs("tb1_TCD")).ToString("00").ToString
                    ' keys4 uses the same resolved cHCD as the record header, so the sort keys
                    ' match the text written in ary.
                    keys4(DCNT) = Integer.Parse(cHCD).ToString("000").ToString
                    keys5(DCNT) = "08"
                    ary(DCNT) = sc
                End While
            End If

        Catch ex As System.Exception
            ' The original exception is kept as the inner exception. Finally disposes the reader
            ' on both the success path and the failure path.
            Throw New System.Exception("DNBOS08 " + ex.Message, ex)
        Finally
            If rs IsNot Nothing Then
                rs.Dispose()
            End If
        End Try

        ' This line is reached only when no exception was thrown, so a completed call always
        ' returns True.
        rc = True
        Return rc

    End Function
End Class
End Namespace
