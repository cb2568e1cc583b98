' Builds fixed-width text records from monthly GETUA0 rows for one prefecture and month range,
' optionally narrowed to one insurer, and appends them to the class's shared output arrays. Rows
' are kept only if the insurer exists in 保険者マスタ, its 報告マスタ G_FPD flag is 1, and its HCD is not one
' of '901' to '914'. For each row, the insurer code is swapped for OLDHCD when that is set, and
' the record is built. Each record goes into ary at the next DCNT index, with matching sort keys
' in keys1 to keys5, after any earlier entries.
Namespace KLTAN13
Partial Public Class FPDCLASSg

#Region "フィールドの宣言"

#End Region

#Region "データ取得/書き出し"

    Function DGAOS05(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim rs As System.Data.Odbc.OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim aryd As String = ""
        strSQL = "select "
        strSQL = strSQL & " tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.G0A061 as tb1_G0A061"
        strSQL = strSQL & ",tb1.G0A062 as tb1_G0A062"
        strSQL = strSQL & ",tb1.G0A063 as tb1_G0A063"
        strSQL = strSQL & ",tb1.G0A064 as tb1_G0A064"
        strSQL = strSQL & ",tb1.G0A069 as tb1_G0A069"
        strSQL = strSQL & " from GETUA0 as tb1 "
        ' An empty insurer number means every qualifying insurer of the prefecture. Integer.Parse
        ' on the prefecture number runs here, before the Try, so a non-numeric value throws
        ' FormatException without the method-name prefix.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSQL = strSQL & " where " _
                             & " tb1.TUKI between '" & g開始年月.Replace("'", "''") & "' and '" & g終了年月.Replace("'", "''") & "' " _
                             & "  and  " _
                             & " tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() & " " _
                             & "and  " _
                             & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                             & " and  " _
                             & " (select G_FPD from 報告マスタ where " _
                             & " TCD=tb1.TCD  " _
                             & " and  " _
                             & " HCD=tb1.HCD)=1" _
                             & " and " _
                             & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' The insurer number is parsed to an integer before going into the SQL, so "012" is
            ' sent as 12.
            strSQL = strSQL & " where " _
                             & " tb1.TUKI between '" & g開始年月.Replace("'", "''") & "' and '" & g終了年月.Replace("'", "''") & "' " _
                             & "  and  " _
                             & " tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() & " " _
                             & "  and  " _
                             & " tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() & " " _
                             & "and  " _
                             & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                             & " and  " _
                             & " (select G_FPD from 報告マスタ where " _
                             & " TCD=tb1.TCD  " _
                             & " and  " _
                             & " HCD=tb1.HCD)=1" _
                             & " and " _
                             & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If


        ' The result stays False only when an exception escapes; a successful query with zero rows
        ' still reaches EndPoint and returns True.
        DGAOS05 = False

        Try
            rs = db.ExecuteSql2(strSQL)
            If rs.HasRows Then
                Dim age As String
                While rs.Read
                    Dim datesinryo As Date = rs("tb1_TUKI")
                    Dim datenendo As Date = rs("tb1_NENDO")

                    ' OLDHCD "0" counts as no old code. For example, OLDHCD "0" with HCD "123"
                    ' leaves sinryohcd as "123", while OLDHCD "45" makes it "45" and later "045".
                    age = Refer("保険者マスタ", "OLDHCD", "TCD=" & rs("tb1_TCD") & " and " & "HCD=" & rs("tb1_HCD"))
                    If age = "0" Then
                        age = ""
                    End If
                    Dim sinryohcd As String
                    sinryohcd = IIf(age <> "", age, rs("tb1_HCD"))
                    ' DCNT is shared state: it is incremented before use, and each ReDim Preserve
                    ' grows the array to DCNT+1 slots without losing entries written by earlier
                    ' calls.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)

                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    aryd = ""
                    ' Only fixed slices of the era-converted year and month strings are taken: two
                    ' characters from index 5, then four.
                    aryd &= GetWareki(rs("tb1_NENDO")).Substring(5, 2)
                    aryd &= GetWarekiYM(rs("tb1_TUKI")).Substring(5, 4)
                    aryd &= Integer.Parse(rs("tb1_TCD")).ToString("00").ToString()
                    aryd &= Integer.Parse(sinryohcd).ToString("000").ToString()
                    aryd &= "A "
                    aryd &= "05"
                    aryd &= "1"
                    ' The record carries today's date as yyMMdd, so identical input produces
                    ' different output on different days.
                    aryd &= System.DateTime.Today.ToString("yyMMdd").ToString()
                    aryd &= GetWarekiYM(rs("tb1_TUKI")).Substring(5, 4)
                    ' IIf evaluates both arguments, so the DIV lookup runs for every row. Its
                    ' result is used only when HCD falls between "001" and "887" by string
                    ' comparison; otherwise a single space is used.
                    aryd = aryd & IIf(rs("tb1_HCD") >= "001" And rs("tb1_HCD") <= "887",
                                    Refer("保険者マスタ", "DIV", "TCD=" & rs("tb1_TCD") & " and " & "HCD" & "=" & rs("tb1_HCD")),
                                    " ")

                    aryd &= "             "          '恩給一般元号年月
                    aryd &= "             "          '恩給一般申請年月
                    aryd &= "        "               '未使用


                    ' Each amount field is 13 characters: a sign character then 12 zero-padded
                    ' digits of the absolute value. For example, -15 becomes "-000000000015" and
                    ' 42 becomes "0000000000042". Months on or after 2000-04-01 get all zeros
                    ' here.
                    aryd = aryd & If(datesinryo.ToString("yyyyMMdd").ToString >= "20000401",
                                  "0000000000000",
                                  IIf(rs("tb1_G0A061") >= 0,
                                  "0" & Math.Abs(Decimal.Parse(rs("tb1_G0A061"))).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(rs("tb1_G0A061"))).ToString("000000000000").ToString()))       '新法給付費件数
                    aryd = aryd & If(datesinryo.ToString("yyyyMMdd").ToString >= "20000401",
                                  "0000000000000",
                                  IIf(rs("tb1_G0A062") >= 0,
                                  "0" & Math.Abs(Decimal.Parse(rs("tb1_G0A062"))).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(rs("tb1_G0A062"))).ToString("000000000000").ToString()))       '新法給付費点数
                    ' The fields for G0A063 and G0A064 are written whatever the month, with the
                    ' same 13-character signed layout.
                    aryd = aryd & IIf(rs("tb1_G0A063") >= 0,
                                  "0" & Math.Abs(Decimal.Parse(rs("tb1_G0A063"))).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(rs("tb1_G0A063"))).ToString("000000000000").ToString())      '追加給付費
                    aryd = aryd & IIf(rs("tb1_G0A064") >= 0,
                                  "0" & Math.Abs(Decimal.Parse(rs("tb1_G0A064"))).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(rs("tb1_G0A064"))).ToString("000000000000").ToString())

                    aryd &= "0000000000000"      'その他給付費（医保）
                    aryd &= "0000000000000"      'その他給付費（長保）
                    aryd &= "0000000000000"      'その他給付費（国保）
                    aryd &= "0000000000000"      'その他給付費（退職）

                    ' This is the reverse of the G0A061/G0A062 cutoff: G0A069 is written only for
                    ' months from 2000-04-01 on, and earlier months get zeros.
                    aryd = aryd & If(datesinryo.ToString("yyyyMMdd").ToString >= "20000401",
                                  IIf(rs("tb1_G0A069") >= 0,
                                  "0" & Math.Abs(Decimal.Parse(rs("tb1_G0A069"))).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(rs("tb1_G0A069"))).ToString("000000000000").ToString()),
                                  "0000000000000")


                    aryd &= "0000000000000"       '自己負担額（ほか管掌）
                    aryd &= "0000000000000"       '自己負担額（非該当）
                    aryd &= "0000000000000"       '給付費（ほか制度）
                    aryd &= "0000000000000"       '給付費（非該当）
                    aryd &= "0000000000000"       '精神給付費（ほか制度）
                    aryd &= "0000000000000"       '精神給付費（非該当）

                    If IsDBNull(datesinryo) Then
                        keys1(DCNT) = datenendo.ToString("yyyy")
                    Else
                        ' keys1 holds the four-digit calendar year of TUKI.
                        keys1(DCNT) = datesinryo.ToString("yyyy")
                    End If

                    '2A1　１．医科単月請求分（現行）
                    '2A2　２．医科複数月請求時の２か月目分
                    '2A3　３．歯科単月請求分（現行）
                    '2A4　４．歯科複数月請求時の２か月目分
                    keys2(DCNT) = IIf(rs("tb1_HCD") = 0, "2A1",
                               IIf(rs("tb1_HCD") = 999, "2A2",
                               IIf(rs("tb1_HCD") = 888, "2A3", "2A4")))
                    ' keys3 and keys4 repeat the two-digit prefecture code and the three-digit
                    ' insurer code used in the record. The insurer code is the OLDHCD substitute
                    ' when one applies.
                    keys3(DCNT) = Integer.Parse(rs("tb1_TCD")).ToString("00").ToString()
                    keys4(DCNT) = Integer.Parse(sinryohcd).ToString("000").ToString()
                    keys5(DCNT) = "05"

                    ' ary and every keysN share index DCNT, so one index identifies one record and
                    ' its keys.
                    ary(DCNT) = aryd

                End While

            End If

            ' Leaving the Try this way still runs the Finally, which disposes the reader before
            ' EndPoint sets True.
            GoTo EndPoint

        Catch ex As Exception

            ' The original exception is kept as InnerException. The message gains the method name
            ' so callers can tell which extraction failed.
            Throw New Exception("DGAOS05 " & ex.Message, ex)
        Finally
            If rs IsNot Nothing Then
                rs.Dispose()
            End If
        End Try

EndPoint:

        DGAOS05 = True


    End Function
#End Region
End Class
End Namespace
