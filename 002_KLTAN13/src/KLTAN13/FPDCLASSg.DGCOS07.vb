' Reads monthly rows from GETUC0 for a month range and one prefecture, and optionally one insurer,
' and turns each row into a fixed-width text record. Rows are kept only if the insurer exists in
' 保険者マスタ, its 報告マスタ row has G_FPD = 1, and HCD is not 901 to 914. Each record and its sort keys
' are appended at index DCNT to ary and keys0 to keys5. These are declared outside this function,
' so successive calls keep adding to the same arrays.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSg

    '
    ' 関数DGCOS07  -->国保（後期高齢者ⅡC）
    '
    Public Function DGCOS07(g開始年月 As String, g終了年月 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim R As Boolean
        Dim cmd As OdbcCommand = Nothing
        Dim dr As OdbcDataReader = Nothing
        Dim i, j, k, nc As Integer
        Dim SQL As String = ""
        Dim sWork As String = ""
        '
        Dim data_hokensya_date As Date
        Dim data_nendo_date As Date
        '
        Dim hamm As String
        '
        SQL = "select "
        ' The tb1_ aliases are the names the reader lookups below use, so renaming a column here
        ' means changing every dr("tb1_...") access to match.
        SQL = SQL & " tb1.NENDO as tb1_NENDO"
        SQL = SQL & ",tb1.TUKI as tb1_TUKI"
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.G0C091 as tb1_G0C091"
        SQL = SQL & ",tb1.G0C092 as tb1_G0C092"
        SQL = SQL & ",tb1.G0C093 as tb1_G0C093"
        SQL = SQL & ",tb1.G0C094 as tb1_G0C094"
        SQL = SQL & ",tb1.G0C095 as tb1_G0C095"
        SQL = SQL & ",tb1.G0C096 as tb1_G0C096"
        SQL = SQL & ",tb1.G0C097 as tb1_G0C097"
        SQL = SQL & ",tb1.G0C098 as tb1_G0C098"
        SQL = SQL & ",tb1.G0C099 as tb1_G0C099"
        SQL = SQL & ",tb1.G0C100 as tb1_G0C100"
        SQL = SQL & ",tb1.G0C101 as tb1_G0C101"
        SQL = SQL & ",tb1.G0C102 as tb1_G0C102"
        SQL = SQL & ",tb1.G0C103 as tb1_G0C103"
        SQL = SQL & ",tb1.G0C104 as tb1_G0C104"
        SQL = SQL & ",tb1.G0C105 as tb1_G0C105"
        SQL = SQL & " from GETUC0 as tb1 "
        ' An empty insurer code selects every insurer of the prefecture. The month bounds are
        ' quoted with apostrophes doubled. The codes are run through Integer.Parse, so "07"
        ' becomes 7, and non-numeric input throws before the Try and so without the DGCOS07
        ' prefix.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL = SQL & " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " & _
                  "  and   tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() & _
                  " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                  " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" & _
                  " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Same filter as the branch above, narrowed to the single parsed insurer code.
            SQL = SQL & " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " & _
                  "  and   tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() & _
                  "  and   tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() & _
                  " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                  " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" & _
                  " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        '
        R = False
        '
        Try
            dr = db.ExecuteSql2(SQL)
            '
            If dr.HasRows Then
                ' データ有り
                While dr.Read
                    '
                    data_hokensya_date = dr("tb1_TUKI")
                    ' The TUKI and NENDO columns are converted implicitly to Date; a value that
                    ' cannot convert throws, and the Catch rethrows it.
                    data_nendo_date = dr("tb1_NENDO")
                    '
                    Dim bhamm As String
                    Dim bhcd As String
                    ' An OLDHCD of "0" counts as no old code, so bhcd falls back to the row's own
                    ' HCD. For example, OLDHCD 45 gives bhcd "45" and later "045", while OLDHCD 0
                    ' with HCD 123 gives "123".
                    bhamm = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    If bhamm = "0" Then bhamm = ""
                    bhcd = IIf(bhamm <> "", bhamm, dr("tb1_HCD"))
                    ' DCNT is raised before the ReDim Preserve calls, so slot DCNT exists in every
                    ' array and earlier entries are kept. keys0 is resized but not filled here.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    '
                    sWork = ""
                    ' The record head takes two characters from position 5 of the NENDO conversion
                    ' and four from position 5 of the TUKI conversion, then the prefecture as 2
                    ' digits and the insurer as 3 digits. The literals "C ", "07" and "1" and
                    ' today's date as yyMMdd follow.
                    sWork &= GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    sWork &= GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4)
                    sWork &= Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    sWork &= Integer.Parse(bhcd).ToString("000").ToString
                    sWork &= "C "
                    sWork &= "07"
                    sWork &= "1"
                    '
                    sWork &= Date.Today.ToString("yyMMdd").ToString
                    ' The yyyyMMdd strings are fixed width, so the string comparison orders dates
                    ' correctly. From 20020601, an HCD of 1 to 299 or 999 takes the TUKI shifted
                    ' by -3 "M", and any other case takes it shifted by -2. IIf evaluates both
                    ' branches, so both conversions always run. The next field is DIV from 保険者マスタ
                    ' when HCD lies between "001" and "887", otherwise one space. That Refer
                    ' lookup also runs on every row.
                    sWork &= IIf((data_hokensya_date.ToString("yyyyMMdd").ToString >= "20020601") And _
                                (((dr("tb1_HCD") >= 1) And (dr("tb1_HCD") <= 299)) Or (dr("tb1_HCD") = 999)), _
                                GetWarekiYM(HIdukeWA(dr("tb1_TUKI"), -3, "M")).Substring(5, 4), _
                                GetWarekiYM(HIdukeWA(dr("tb1_TUKI"), -2, "M")).Substring(5, 4))
                    '
                    sWork &= IIf((dr("tb1_HCD") >= "001") And (dr("tb1_HCD") <= "887"), _
                                Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " and " & "HCD" & "=" & dr("tb1_HCD")), _
                                    " ")
                    ' After these three blank fields of 13, 13 and 8 spaces, each of the fifteen
                    ' amount columns from G0C091 to G0C105 adds a sign character and a 12-digit
                    ' zero-padded absolute value. The sign is "0" for zero or positive and "-" for
                    ' negative, so -1234 becomes "-000000001234". Fractions are rounded by the
                    ' format, and a value of more than 12 digits widens the record.
                    sWork &= "             "   '保険者記号
                    sWork &= "             "   '被保険者記号（記号の頭１文字が記録される）
                    sWork &= "        "
                    '
                    '入院（一般）
                    sWork &= IIf(dr("tb1_G0C091") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C091"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C091"))).ToString("000000000000").ToString)
                    '入院外（一般）
                    sWork &= IIf(dr("tb1_G0C092") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C092"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C092"))).ToString("000000000000").ToString)
                    '高額療養（入院）一般
                    sWork &= IIf(dr("tb1_G0C093") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C093"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C093"))).ToString("000000000000").ToString)
                    '入院（老人）
                    sWork &= IIf(dr("tb1_G0C094") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C094"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C094"))).ToString("000000000000").ToString)
                    '入院外（老人）
                    sWork &= IIf(dr("tb1_G0C095") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C095"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C095"))).ToString("000000000000").ToString)
                    '高額療養（入院）老人
                    sWork &= IIf(dr("tb1_G0C096") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C096"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C096"))).ToString("000000000000").ToString)
                    '
                    '入院（一般）
                    sWork &= IIf(dr("tb1_G0C097") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C097"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C097"))).ToString("000000000000").ToString)
                    '入院外（一般）
                    sWork &= IIf(dr("tb1_G0C098") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C098"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C098"))).ToString("000000000000").ToString)
                    '高額療養（入院）一般
                    sWork &= IIf(dr("tb1_G0C099") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C099"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C099"))).ToString("000000000000").ToString)
                    '入院（老人）
                    sWork &= IIf(dr("tb1_G0C100") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C100"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C100"))).ToString("000000000000").ToString)
                    '入院外（老人）
                    sWork &= IIf(dr("tb1_G0C101") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C101"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C101"))).ToString("000000000000").ToString)
                    '高額療養（入院）老人
                    sWork &= IIf(dr("tb1_G0C102") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C102"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C102"))).ToString("000000000000").ToString)
                    '
                    '高額療養（入院）各種
                    sWork &= IIf(dr("tb1_G0C103") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C103"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C103"))).ToString("000000000000").ToString)
                    '入院外（一般）再掲
                    sWork &= IIf(dr("tb1_G0C104") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C104"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C104"))).ToString("000000000000").ToString)
                    '入院外（一般）
                    sWork &= IIf(dr("tb1_G0C105") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C105"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C105"))).ToString("000000000000").ToString)
                    '
                    If IsDBNull(data_hokensya_date) Then
                        keys1(DCNT) = data_nendo_date.ToString("yyyy")
                    Else
                        ' keys1 holds the four-digit year of the month value.
                        keys1(DCNT) = data_hokensya_date.ToString("yyyy")
                    End If
                    ' keys2 groups the row by HCD: 0 gives "2C1", 999 gives "2C2", 888 gives
                    ' "2C3", and any other code gives "2C4".
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "2C1", IIf(dr("tb1_HCD") = 999, "2C2", IIf(dr("tb1_HCD") = 888, "2C3", "2C4")))
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    ' keys4 uses the same effective code as the record, the old insurer code when
                    ' one exists, so keys and record agree.
                    keys4(DCNT) = Integer.Parse(bhcd).ToString("000").ToString
                    ' "07" matches the literal written into the record head.
                    keys5(DCNT) = "07"
                    '
                    ary(DCNT) = sWork
                    '
                End While
            End If
            '
        Catch ex As Exception
            ' The function name is prefixed to the message, and the original exception is kept as
            ' InnerException for tracing.
            Throw New Exception("DGCOS07 " + ex.Message, ex)
        Finally
            ' The reader is disposed on both the normal path and the error path, which releases
            ' the connection's active reader.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        ' True is returned whether or not any rows were found. With zero rows, DCNT and the arrays
        ' are left unchanged.
        R = True
        Return R
    End Function

End Class
End Namespace
