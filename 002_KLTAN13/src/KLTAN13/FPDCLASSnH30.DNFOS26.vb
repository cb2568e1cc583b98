' Builds one query over NENF04 joined to NENF0 for a range of years and one prefecture, optionally
' narrowed to one insurer, and turns each returned row into a fixed-width text record plus sort
' keys. Each row goes straight from the reader into ary and keys1 to keys5, at the slot given by
' the counter DCNT; these are declared outside this method. ReDim Preserve keeps what the arrays
' already hold, so new records follow those added earlier. Per-row Refer calls supply the
' substitute insurer code and the insurer class. A failure is rethrown with the method name in
' front, and the reader is disposed either way.
Imports System.Data.Odbc
Imports KLTAN13.CLASSCD

Namespace KLTAN13
Partial Public Class FPDCLASSnH30
#Region "キー配列"
    'キー０．レセ種別"
    'キー１．年度"
    'キー２．調査票"
#End Region
    ''' <summary>
    ''' Appends one fixed-width line per matching row to ary and its sort keys to keys1-keys5, for
    ''' years between the two bounds in one prefecture. An empty insurer code takes every reporting
    ''' insurer of that prefecture. Returns True when it ends, whether or not rows match; failures
    ''' are rethrown.
    ''' </summary>
    Public Function DNFOS26(
     ByVal g開始年度 As String,
     ByVal g終了年度 As String,
     ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
     ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String
    ) As Boolean
        Dim ODR As OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim dataLine As String = ""
        SQL = ""
        ' Every column gets an alias with its table prefix, and the row loop reads values only by
        ' these aliases, so renaming one here means changing the matching ODR lookup below.
        SQL += "select "
        SQL += " tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.N0F376 as tb1_N0F376"
        SQL += ",tb1.N0F377 as tb1_N0F377"
        SQL += ",tb2.N0F37801 as tb2_N0F37801"
        SQL += ",tb2.N0F37802 as tb2_N0F37802"
        SQL += ",tb2.N0F37803 as tb2_N0F37803"
        SQL += ",tb2.N0F38101 as tb2_N0F38101"
        SQL += ",tb2.N0F38102 as tb2_N0F38102"
        SQL += ",tb2.N0F38103 as tb2_N0F38103"
        SQL += ",tb2.N0F38401 as tb2_N0F38401"
        SQL += ",tb2.N0F38402 as tb2_N0F38402"
        SQL += ",tb2.N0F38403 as tb2_N0F38403"
        SQL += ",tb2.N0F387 as tb2_N0F387"
        SQL += ",tb2.N0F388 as tb2_N0F388"
        SQL += ",tb2.N0F389 as tb2_N0F389"
        SQL += ",tb2.N0F390 as tb2_N0F390"
        SQL += ",tb1.TUKI As tb1_TUKI"
        SQL += " from NENF04 as tb1 "
        ' The inner join keeps only rows that both tables have for the same prefecture, insurer
        ' and year, so a NENF04 row with no NENF0 partner gives no record.
        SQL += " inner join NENF0 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.NENDO =  tb2.NENDO"

        ' The year bounds are placed inside quotes, and doubling each single quote keeps them
        ' string literals; between includes both bounds.
        g開始年度 = Replace(g開始年度, "'", "''")
        g終了年度 = Replace(g終了年度, "'", "''")
        ' The prefecture number goes into the query unquoted, so every non-digit character is
        ' stripped first, turning "13a" into 13.
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = New String(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.Where(Function(c) Char.IsDigit(c)).ToArray())

        ' An empty insurer code takes every insurer of the prefecture that exists in 保険者マスタ, has
        ' N_FPD = 1 in 報告マスタ and is not one of '901' to '914'. The subquery on 報告マスタ must give at
        ' most one row per TCD and HCD for the comparison to work.
        If (gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "") Then
            SQL = SQL _
                 & " where " _
                 & " tb1.NENDO " _
                 & "between '" & g開始年度 & "' and '" & g終了年度 & "' " _
                 & "  and " _
                 & "  tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & " " _
                 & "and " _
                 & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                 & " and  " _
                 & " (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " _
                 & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' The insurer number is also compared unquoted, so it keeps only its digits, like the
            ' prefecture.
            gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = New String(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.Where(Function(c) Char.IsDigit(c)).ToArray())
            SQL = SQL _
                 & " where " _
                 & " tb1.NENDO " _
                 & "between '" & g開始年度 & "' and '" & g終了年度 & "' " _
                 & "  and " _
                 & "  tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & " " _
                 & "  and " _
                 & "  tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & " " _
                 & "and " _
                 & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                 & " and  " _
                 & " (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " _
                 & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DNFOS26 = False
        Try
            ODR = db.ExecuteSql2(SQL, -1)
            If ODR.HasRows = True Then
                Do While ODR.Read()
                    ' Both dates start at Date's default value; W年月 keeps it when TUKI is null,
                    ' and the key step below tests for exactly that value.
                    Dim W年月 As Date = New Date()
                    Dim W年度 As Date = New Date()
                    If Not IsDBNull(ODR("tb1_TUKI")) Then
                        W年月 = CDate(ODR("tb1_TUKI"))
                    End If
                    W年度 = CDate(ODR("tb1_NENDO"))
                    ' A "0" from Refer for OLDHCD counts as no value, and then the row's own HCD
                    ' is printed and used for keys4. For example, HCD 45 prints 045 when OLDHCD is
                    ' "0", and 012 when OLDHCD is "12".
                    Dim newHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & ODR("tb1_TCD") & " and " & "HCD=" & ODR("tb1_HCD"))
                    If newHCD = "0" Then
                        newHCD = ""
                    End If
                    Dim oldHCD As String = IIf(newHCD <> "", newHCD, ODR("tb1_HCD"))
                    ' DCNT is raised before the resize, so each record lands at the new DCNT and
                    ' the seven arrays stay the same length.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    dataLine = ""
                    ' The two characters at index 5 of GetWareki's text open the record; shorter
                    ' text makes Substring throw and fails the whole call.
                    dataLine = dataLine & GetWareki(ODR("tb1_NENDO")).Substring(5, 2)
                    dataLine = dataLine & "0000"
                    '都道府県コード
                    dataLine = dataLine & Int32.Parse(ODR("tb1_TCD")).ToString("00").ToString()
                    '保険者コード
                    dataLine = dataLine & Int32.Parse(oldHCD).ToString("000").ToString()
                    'その他２（空白）
                    dataLine = dataLine & "F "
                    '帳票種別
                    dataLine = dataLine & "26"
                    '表頭部識別
                    dataLine = dataLine & "2"
                    ' Today's date, not the row's year, is stamped into every record as six
                    ' digits, two each for year, month and day.
                    dataLine = dataLine & Date.Today.ToString("yyMMdd").ToString()
                    dataLine = dataLine & "0000"
                    '保険者区分
                    Dim mk As Boolean = (ODR("tb1_HCD") = 0 Or ODR("tb1_HCD") = 888 Or ODR("tb1_HCD") = 999)
                    ' Codes 0, 888 and 999 get class "0"; others get DIV, made numeric by adding
                    ' 0.0 and printed without decimals, so 2 gives "2". IIf evaluates both
                    ' arguments, so Refer runs for every row.
                    dataLine = dataLine & IIf(mk, "0", (Refer("保険者マスタ", "DIV", "TCD=" & ODR("tb1_TCD") & " And " & "HCD" & "=" & ODR("tb1_HCD")) + 0.0).ToString("0").ToString())

                    '保険料賦課額（一般）～（介護第２号）
                    dataLine = dataLine & "             "
                    ' The header takes 27 characters when DIV is one digit, and with these 34
                    ' blanks the first amount starts after 61 characters.
                    dataLine = dataLine & "             "
                    dataLine = dataLine & "        "
                    ' Each of the fifteen amounts takes 13 characters: "0" for zero or more, or
                    ' "-" below zero, then the absolute value padded to twelve digits. So -1234
                    ' gives "-000000001234" and 5 gives "0000000000005". A magnitude over twelve
                    ' digits prints in full and widens the line; otherwise a record is 256
                    ' characters long.
                    dataLine = dataLine & IIf((ODR("tb1_N0F376") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(ODR("tb1_N0F376") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ODR("tb1_N0F376") + 0)).ToString("000000000000"))
                    dataLine = dataLine & IIf((ODR("tb1_N0F377") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(ODR("tb1_N0F377") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ODR("tb1_N0F377") + 0)).ToString("000000000000"))
                    dataLine = dataLine & IIf((ODR("tb2_N0F37801") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(ODR("tb2_N0F37801") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ODR("tb2_N0F37801") + 0)).ToString("000000000000"))
                    dataLine = dataLine & IIf((ODR("tb2_N0F37802") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(ODR("tb2_N0F37802") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ODR("tb2_N0F37802") + 0)).ToString("000000000000"))
                    dataLine = dataLine & IIf((ODR("tb2_N0F37803") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(ODR("tb2_N0F37803") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ODR("tb2_N0F37803") + 0)).ToString("000000000000"))
                    dataLine = dataLine & IIf((ODR("tb2_N0F38101") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(ODR("tb2_N0F38101") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ODR("tb2_N0F38101") + 0)).ToString("000000000000"))
                    dataLine = dataLine & IIf((ODR("tb2_N0F38102") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(ODR("tb2_N0F38102") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ODR("tb2_N0F38102") + 0)).ToString("000000000000"))
                    dataLine = dataLine & IIf((ODR("tb2_N0F38103") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(ODR("tb2_N0F38103") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ODR("tb2_N0F38103") + 0)).ToString("000000000000"))
                    dataLine = dataLine & IIf((ODR("tb2_N0F38401") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(ODR("tb2_N0F38401") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ODR("tb2_N0F38401") + 0)).ToString("000000000000"))
                    dataLine = dataLine & IIf((ODR("tb2_N0F38402") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(ODR("tb2_N0F38402") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ODR("tb2_N0F38402") + 0)).ToString("000000000000"))
                    dataLine = dataLine & IIf((ODR("tb2_N0F38403") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(ODR("tb2_N0F38403") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ODR("tb2_N0F38403") + 0)).ToString("000000000000"))
                    dataLine = dataLine & IIf((ODR("tb2_N0F387") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(ODR("tb2_N0F387") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ODR("tb2_N0F387") + 0)).ToString("000000000000"))
                    dataLine = dataLine & IIf((ODR("tb2_N0F388") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(ODR("tb2_N0F388") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ODR("tb2_N0F388") + 0)).ToString("000000000000"))
                    dataLine = dataLine & IIf((ODR("tb2_N0F389") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(ODR("tb2_N0F389") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ODR("tb2_N0F389") + 0)).ToString("000000000000"))
                    dataLine = dataLine & IIf((ODR("tb2_N0F390") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(ODR("tb2_N0F390") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ODR("tb2_N0F390") + 0)).ToString("000000000000"))

                    ' The year key comes from TUKI when it is present and from the year column
                    ' otherwise, as four digits.
                    If W年月 = New Date Then
                        keys1(DCNT) = W年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = W年月.ToString("yyyy")
                    End If
                    ' Code 0 maps to "161", 999 to "162", 888 to "163" and any other code to
                    ' "261"; as strings, the three special values sort before "261".
                    keys2(DCNT) = IIf(ODR("tb1_HCD") = 0, "161", IIf(ODR("tb1_HCD") = 999, "162", IIf(ODR("tb1_HCD") = 888, "163", "261")))
                    ' keys3 and keys4 use the same formatting as the record's prefecture and
                    ' insurer fields, so keys and line agree.
                    keys3(DCNT) = Int32.Parse(ODR("tb1_TCD")).ToString("00").ToString()
                    keys4(DCNT) = Int32.Parse(oldHCD).ToString("000").ToString()
                    keys5(DCNT) = "26"

                    ary(DCNT) = dataLine
                Loop
            End If
        Catch ex As Exception
            ' The original exception stays as InnerException. Records appended before the failure
            ' stay in the arrays, and DCNT keeps its raised value.
            Throw New Exception("DNFOS26 " & ex.Message, ex)
        Finally
            ' ODR is still Nothing if ExecuteSql2 throws, hence the check; otherwise the reader is
            ' closed whether the loop finished, found no rows or threw.
            If ODR IsNot Nothing Then ODR.Dispose()
        End Try

        ' This line is reached only when no exception occurred, whatever the number of matching
        ' rows, so callers never see the earlier False.
        DNFOS26 = True
    End Function

End Class
End Namespace
