' Builds fixed-width E2 records of kinds 06 and 07 from NENE2 rows for a range of years and one
' prefecture, and optionally for one insurer. Each record is appended, with its sort keys, to the
' class's shared arrays ary and keys0 through keys5, which grow through the shared counter DCNT.
' Successive calls therefore add to the same arrays in call order. Both methods keep only rows
' whose insurer exists in 保険者マスタ, whose 報告マスタ N_FPD is 1 and whose HCD is outside 901 to 914. The
' record text and its keys use the insurer's OLDHCD in place of HCD when one is set; kind 06
' zeroes every amount field, while kind 07 fills the last four from N0E102 to N0E105.
Imports System.Data.Odbc


Namespace KLTAN13
Partial Public Class FPDCLASSnH30
    '--NENE2--

    Function DNE2OS06(ByVal g開始年度 As String, ByVal g終了年度 As String,
            ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' Returns True whenever it finishes, because any failure in the query or the row loop is
        ' rethrown; the caller never receives False.
        Dim Rtn As Boolean
        Dim r As OdbcDataReader = Nothing

        ' The WHERE clause embeds the year bounds as quoted text and the codes as checked digit
        ' strings. An empty or non-digit prefecture code makes ToSqlCodeNE2 throw before the query
        ' runs.
        Dim SSQL As String = ""
        Dim pt As String = ""

        SSQL = "select "
        SSQL += " tb1.NENDO as tb1_NENDO"
        SSQL += ",tb1.TCD as tb1_TCD"
        SSQL += ",tb1.HCD as tb1_HCD"
        SSQL += ",tb1.TUKI As tb1_TUKI"
        SSQL += " from NENE2 as tb1 "
        ' An empty insurer code drops the HCD filter and selects every qualifying insurer of the
        ' prefecture, so only a non-empty insurer code passes through ToSqlCodeNE2.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SSQL += " where " _
                & " tb1.NENDO between " & ToSqlTextNE2(g開始年度) & " and " & ToSqlTextNE2(g終了年度) _
                & "   and   tb1.TCD=" & ToSqlCodeNE2(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) _
                & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and   " _
                & "(select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " _
            & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Same conditions as the other branch plus tb1.HCD equal to the given code. A code
            ' such as "12a" raises ArgumentException here, outside the Try, so it carries no
            ' DNE2OS06 prefix.
            SSQL += " where " _
                & " tb1.NENDO between " & ToSqlTextNE2(g開始年度) & " and " & ToSqlTextNE2(g終了年度) _
                & "   and   tb1.TCD=" & ToSqlCodeNE2(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) _
                & "   and   tb1.HCD=" & ToSqlCodeNE2(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) _
                & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and   " _
            & "(select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " _
            & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        Rtn = False
        Try
            r = db.ExecuteSql2(SSQL, -1)
            If (r.HasRows) Then
                Do While (r.Read())
                    ' Zero ticks marks a null TUKI and is checked again when the year key is
                    ' chosen.
                    Dim wk_年度 As Date = New DateTime(0)
                    If (Not IsDBNull(r("tb1_TUKI"))) Then
                        wk_年度 = CType(r("tb1_TUKI"), Date)
                    End If
                    Dim wk_年度M As Date = CType(r("tb1_NENDO"), Date)
                    ' OLDHCD is looked up for each row, with TCD and HCD concatenated unquoted
                    ' into the condition.
                    Dim wk_OLDHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & r("tb1_TCD") & " and " & "HCD=" & r("tb1_HCD"))
                    If wk_OLDHCD = "0" Then wk_OLDHCD = ""
                    ' When an old code exists it replaces HCD in both the record and keys4; for
                    ' example, HCD 123 with OLDHCD 45 gives "045". IIf evaluates both arguments
                    ' either way.
                    Dim wk_HCD As String = IIf(wk_OLDHCD <> "", wk_OLDHCD, r("tb1_HCD"))

                    ' DCNT is raised before the resize, so each row lands at the new last index
                    ' and all seven arrays grow by one per row. keys0 is resized to stay in step
                    ' with the others but is not assigned here.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' Header: two characters from index 5 of the wareki text, "0000", the
                    ' two-digit prefecture, the three-digit insurer, "E2", kind "06", "2", today's
                    ' date and "0000". Integer.Parse throws on a non-numeric TCD or insurer code,
                    ' and the Catch wraps that error.
                    pt = ""
                    pt += GetWareki(CType(r("tb1_NENDO"), String)).Substring(5, 2)       ' 2 和暦年
                    pt += "0000"
                    pt += Integer.Parse(r("tb1_TCD")).ToString("00").ToString()          ' 2 都道府県CD
                    pt += Integer.Parse(wk_HCD).ToString("000").ToString()               ' 3 保健者CD
                    pt += "E2"
                    pt += "06"
                    pt += "2"
                    ' Date.Today is read for each row, so a run that spans midnight stamps later
                    ' rows with the next day.
                    pt += Date.Today.ToString("yyMMdd").ToString()                       ' 6 データ作成年月日(yyMMdd)
                    ' The burden-rate field after this "0000" is "0" for HCD 0, 888 or 999, and
                    ' otherwise the DIV from 保険者マスタ formatted with "0". IIf still calls Refer for
                    ' those three codes, and the test uses the raw HCD, not the old code.
                    pt += "0000"

                    ' 保険者負担率
                    pt &= IIf(r("tb1_HCD") = 0 Or r("tb1_HCD") = 888 Or r("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & r("tb1_TCD") & " And " & "HCD" & "=" & r("tb1_HCD")) + 0).ToString("0").ToString())

                    ' 34 spaces of blank area come before the fifteen 13-character amount fields,
                    ' all filled with zeros for kind 06.
                    pt += "             "
                    pt += "             "
                    pt += "        "
                    pt += "0000000000000"                                                ' 保健事業費（計）
                    pt += "0000000000000"                                                ' 　項目別人件費（計）
                    pt += "0000000000000"                                                ' 　　職員給
                    pt += "0000000000000"                                                ' 　　賃金
                    pt += "0000000000000"                                                ' 　　賞与引当金繰入
                    pt += "0000000000000"                                                ' 　　法定福利費
                    pt += "0000000000000"                                                ' 　　業務委託料
                    pt += "0000000000000"                                                ' 　項目別物件費（計）
                    pt += "0000000000000"                                                ' 　　設備関係費
                    pt += "0000000000000"                                                ' 　　消耗品費
                    pt += "0000000000000"                                                ' 　　備品購入費
                    pt += "0000000000000"                                                ' 　　印刷製本費
                    pt += "0000000000000"                                                ' 　　補助機関・団体への負担金
                    pt += "0000000000000"                                                ' 　　補助機関・団体への補助金
                    pt += "0000000000000"                                                ' 　　その他

                    ' wk_年度 is read from each row, so every row of one call gets its own
                    ' 年度 key. A zero value means TUKI was null, and the key then falls back to the
                    ' year of NENDO.
                    If wk_年度 = #12:00:00 AM# Then
                        ' For example, NENDO 2023-04-01 with a null TUKI gives the key "2023".
                        keys1(DCNT) = wk_年度M.ToString("yyyy")
                    Else
                        keys1(DCNT) = wk_年度.ToString("yyyy")
                    End If                                          ' 年度
                    ' The constant keys "252" and "06" set these rows apart from kind "07" rows in
                    ' the same arrays.
                    keys2(DCNT) = "252"                                                 ' 記録区分キー
                    keys3(DCNT) = Integer.Parse(r("tb1_TCD")).ToString("00").ToString()   ' 都道府県コード
                    keys4(DCNT) = Integer.Parse(wk_HCD).ToString("000").ToString()      ' 保険者コード
                    keys5(DCNT) = "06"                                                  ' 2.データ種別キー(e2)
                    ary(DCNT) = pt
                Loop
            End If
        Catch ex As Exception
            ' Adds the method name to the message and keeps the original exception as the inner
            ' one.
            Throw New Exception("DNE2OS06 " + ex.Message, ex)
        Finally
            ' Disposes the reader on both success and failure; r stays Nothing if ExecuteSql2
            ' itself threw.
            If r IsNot Nothing Then r.Dispose()
        End Try
        Rtn = True
        DNE2OS06 = Rtn
    End Function
    Function DNE2OS07(ByVal g開始年度 As String, ByVal g終了年度 As String,
            ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' Same selection, keys and header as DNE2OS06 except for kind "07", and it also reads
        ' N0E102 to N0E105 to fill the last four amount fields.
        Dim Rtn As Boolean
        Dim r As OdbcDataReader = Nothing

        Dim SSQL As String = ""
        Dim pt As String = ""

        SSQL = "select "
        SSQL += " tb1.NENDO as tb1_NENDO"
        SSQL += ",tb1.TCD as tb1_TCD"
        SSQL += ",tb1.HCD as tb1_HCD"
        ' These four columns feed the last four 13-character amount fields of the record.
        SSQL += ",tb1.N0E102 as tb1_N0E102"
        SSQL += ",tb1.N0E103 as tb1_N0E103"
        SSQL += ",tb1.N0E104 as tb1_N0E104"
        SSQL += ",tb1.N0E105 as tb1_N0E105"
        SSQL += ",tb1.TUKI As tb1_TUKI"
        SSQL += " from NENE2 as tb1 "
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SSQL += " where " _
                & " tb1.NENDO between " & ToSqlTextNE2(g開始年度) & " and " & ToSqlTextNE2(g終了年度) _
                & "   and   tb1.TCD=" & ToSqlCodeNE2(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) _
                & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and   " _
                & "(select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " _
            & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            SSQL += " where " _
                & " tb1.NENDO between " & ToSqlTextNE2(g開始年度) & " and " & ToSqlTextNE2(g終了年度) _
                & "   and   tb1.TCD=" & ToSqlCodeNE2(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) _
                & "   and   tb1.HCD=" & ToSqlCodeNE2(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) _
                & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and   " _
            & "(select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " _
            & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        Rtn = False
        Try
            r = db.ExecuteSql2(SSQL, -1)
            If (r.HasRows) Then
                Do While (r.Read())
                    Dim wk_年度 As Date = New DateTime(0)
                    If (Not IsDBNull(r("tb1_TUKI"))) Then
                        wk_年度 = CType(r("tb1_TUKI"), Date)
                    End If
                    Dim wk_年度M As Date = CType(r("tb1_NENDO"), Date)
                    Dim wk_OLDHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & r("tb1_TCD") & " and " & "HCD=" & r("tb1_HCD"))
                    If wk_OLDHCD = "0" Then wk_OLDHCD = ""
                    Dim wk_HCD As String = IIf(wk_OLDHCD <> "", wk_OLDHCD, r("tb1_HCD"))

                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    pt = ""
                    pt += GetWareki(CType(r("tb1_NENDO"), String)).Substring(5, 2)       ' 2 和暦年
                    pt += "0000"
                    pt += Integer.Parse(r("tb1_TCD")).ToString("00").ToString()          ' 2 都道府県CD
                    pt += Integer.Parse(wk_HCD).ToString("000").ToString()               ' 3 保健者CD
                    pt += "E2"
                    ' Kind code 07 in the header; the rest of the header and the burden-rate field
                    ' match DNE2OS06.
                    pt += "07"
                    pt += "2"
                    pt += Date.Today.ToString("yyMMdd").ToString()                       ' 6 データ作成年月日(yyMMdd)
                    pt += "0000"
                    ' 保険者負担率
                    pt &= IIf(r("tb1_HCD") = 0 Or r("tb1_HCD") = 888 Or r("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & r("tb1_TCD") & " And " & "HCD" & "=" & r("tb1_HCD")) + 0).ToString("0").ToString())

                    pt += "             "
                    pt += "             "
                    pt += "        "
                    pt += "0000000000000"                                                ' 保健事業費（計）
                    pt += "0000000000000"                                                ' 　項目別人件費（計）
                    pt += "0000000000000"                                                ' 　　職員給
                    pt += "0000000000000"                                                ' 　　賃金
                    pt += "0000000000000"                                                ' 　　賞与引当金繰入
                    pt += "0000000000000"                                                ' 　　法定福利費
                    pt += "0000000000000"                                                ' 　　業務委託料
                    pt += "0000000000000"                                                ' 　項目別物件費（計）
                    pt += "0000000000000"                                                ' 　　設備関係費
                    pt += "0000000000000"                                                ' 　　消耗品費
                    pt += "0000000000000"                                                ' 　　備品購入費
                    ' Each of the four fields is a sign character ("0" for zero or positive, "-"
                    ' for negative) followed by the absolute value padded to 12 digits. So -1234
                    ' gives "-000000001234" and 500 gives "0000000000500". A magnitude above
                    ' twelve digits produces more digits and lengthens the record.
                    pt &= IIf(r("tb1_N0E102") >= 0, "0" & Math.Abs(Decimal.Parse(r("tb1_N0E102"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(r("tb1_N0E102"))).ToString("000000000000"))
                    pt &= IIf(r("tb1_N0E103") >= 0, "0" & Math.Abs(Decimal.Parse(r("tb1_N0E103"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(r("tb1_N0E103"))).ToString("000000000000"))
                    pt &= IIf(r("tb1_N0E104") >= 0, "0" & Math.Abs(Decimal.Parse(r("tb1_N0E104"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(r("tb1_N0E104"))).ToString("000000000000"))
                    pt &= IIf(r("tb1_N0E105") >= 0, "0" & Math.Abs(Decimal.Parse(r("tb1_N0E105"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(r("tb1_N0E105"))).ToString("000000000000"))                                                ' 　　その他

                    ' New DateTime(0) equals this #12:00:00 AM# literal, which is how a null TUKI
                    ' is detected here, as in DNE2OS06.
                    If wk_年度 = #12:00:00 AM# Then
                        keys1(DCNT) = wk_年度M.ToString("yyyy")
                    Else
                        keys1(DCNT) = wk_年度.ToString("yyyy")
                    End If                                             ' 年度
                    keys2(DCNT) = "252"                                                 ' 記録区分キー
                    keys3(DCNT) = Integer.Parse(r("tb1_TCD")).ToString("00").ToString()   ' 都道府県コード
                    keys4(DCNT) = Integer.Parse(wk_HCD).ToString("000").ToString()      ' 保険者コード
                    ' The kind "07" key sets these rows apart from DNE2OS06 output in the shared
                    ' arrays.
                    keys5(DCNT) = "07"                                                  ' 2.データ種別キー(e2)
                    ary(DCNT) = pt
                Loop
            End If
        Catch ex As Exception
            Throw New Exception("DNE2OS07 " + ex.Message, ex)
        Finally
            If r IsNot Nothing Then r.Dispose()
        End Try
        Rtn = True
        DNE2OS07 = Rtn
    End Function

    ''' <summary>
    ''' Wraps the value in single quotes and doubles any embedded quote, so a'b becomes 'a''b' and
    ''' Nothing becomes ''.
    ''' </summary>
    Private Shared Function ToSqlTextNE2(ByVal v As String) As String
        Return "'" & If(v, "").Replace("'", "''") & "'"
    End Function

    ''' <summary>
    ''' Accepts only a non-empty string of ASCII digits 0 to 9 and returns it unchanged and
    ''' unquoted, so "013" stays "013". Nothing, an empty string, full-width digits, signs or spaces
    ''' throw ArgumentException.
    ''' </summary>
    Private Shared Function ToSqlCodeNE2(ByVal v As String) As String
        If String.IsNullOrEmpty(v) Then
            Throw New ArgumentException("コードは数字で指定してください。")
        End If
        For Each c As Char In v
            If c < "0"c OrElse c > "9"c Then
                Throw New ArgumentException("コードは数字で指定してください。")
            End If
        Next
        Return v
    End Function
End Class
End Namespace
