' Builds fixed-width text records for the period from g開始年月 to g終了年月 from GETUA0 rows of one
' prefecture code, either for every qualifying insurer or for a single insurer code. Each record
' goes into the class-level array ary, and its sort keys go into the parallel keys arrays, all at
' the index held in DCNT. DCNT and those arrays persist between calls, so successive calls keep
' appending. DigitsOnlyCode validates the codes that are concatenated into the SQL without quotes,
' while the month bounds are quoted and have their apostrophes doubled.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSg
    '----------------------------------------------------------------------------------
#Region "12月処理"
#Region "全国健康保険協会(管掌)"
    ''' <summary>
    ''' The function value becomes True only after the reader has been read to the end. Any failure
    ''' is rethrown with the method name added, so callers never see a False result.
    ''' </summary>
    Public Function DGAOS12(g開始年月 As String, g終了年月 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                            gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) _
        As Boolean
        Dim dbReader As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim OutputBuff As String = ""

        '食事療養
        strSQL = "select "
        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.G0A170 as tb1_G0A170"
        strSQL += ",tb1.G0A171 as tb1_G0A171"
        strSQL += ",tb1.G0A172 as tb1_G0A172"
        strSQL += ",tb1.G0A174 as tb1_G0A174"
        strSQL += ",tb1.G0A176 as tb1_G0A176"
        strSQL += ",tb1.G0A178 as tb1_G0A178"
        strSQL += ",tb1.G0A179 as tb1_G0A179"
        strSQL += ",tb1.G0A180 as tb1_G0A180"
        strSQL += " from GETUA0 as tb1 "

        ' An empty insurer code selects all insurers of the prefecture. Both branches keep the
        ' same filters: the month range, a matching 保険者マスタ row, a 報告マスタ G_FPD of 1, and codes
        ' 901–914 excluded. A row with no 報告マスタ match yields NULL in the comparison, so it is
        ' dropped.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then '合計
            strSQL += " where " _
                            & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " _
                            & "  and " _
                            & "  tb1.TCD=" & DigitsOnlyCode(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, "gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ") _
                         & " and " _
                             & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " _
                             & " tb1.HCD and TCD=tb1.TCD) " _
                         & " and " _
                             & "  (select G_FPD from 報告マスタ where " _
                             & " TCD=tb1.TCD  " _
                             & " and " _
                             & " HCD=tb1.HCD)=1" _
                                 & " and " _
                             & "  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else  '保険者  
            ' The insurer code is inserted unquoted, so DigitsOnlyCode must pass before the query
            ' runs. A non-digit code throws ArgumentException here, outside the Try.
            strSQL += " where " _
                            & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " _
                            & "  and " _
                            & "  tb1.TCD=" & DigitsOnlyCode(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, "gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ") _
                            & "  and " _
                            & "  tb1.HCD=" & DigitsOnlyCode(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, "gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ") _
                         & " and " _
                             & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " _
                             & " tb1.HCD and TCD=tb1.TCD) " _
                         & " and " _
                             & "  (select G_FPD from 報告マスタ where " _
                             & " TCD=tb1.TCD  " _
                             & " and " _
                             & " HCD=tb1.HCD)=1" _
                                 & " and " _
                             & "  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If
        DGAOS12 = False

        Try
            ' The Finally block disposes the reader whether the loop completes or throws.
            dbReader = db.ExecuteSql2(strSQL)
            If dbReader.HasRows = True Then
                Do While dbReader.Read = True
                    ' CDate throws for a value that cannot be converted to a date. That error is
                    ' caught below and rethrown with the method name.
                    Dim sMDATEh = CDate(dbReader("tb1_TUKI")) '利用者マスタ.月期日付

                    Dim nendo = CDate(dbReader("tb1_NENDO"))
                    ' An OLDHCD of "0" counts as no value, so HOKENNO falls back to HCD. For
                    ' example, OLDHCD "45" gives "045" at output, while OLDHCD "0" with HCD "123"
                    ' gives "123".
                    Dim ns As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dbReader("tb1_TCD") & " and " & "HCD=" & dbReader("tb1_HCD"))
                    If ns = "0" Then
                        ns = ""
                    End If
                    Dim HOKENNO As String = IIf(ns <> "", ns, dbReader("tb1_HCD"))
                    ' DCNT is incremented before the resize so the new index exists. ReDim
                    ' Preserve grows every array to DCNT+1 elements and keeps the earlier entries.
                    DCNT = (DCNT + 1)
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    'レコード内容
                    OutputBuff = ""
                    ' Substring(5, …) throws if the converted string is shorter than the requested
                    ' range.
                    OutputBuff += GetWareki(dbReader("tb1_NENDO")).Substring(5, 2) '年度
                    OutputBuff += GetWarekiYM(dbReader("tb1_TUKI")).Substring(5, 4)
                    ' Int32.Parse throws on non-numeric text. The "00" format pads, so TCD "1"
                    ' becomes "01".
                    OutputBuff += Int32.Parse(dbReader("tb1_TCD")).ToString("00").ToString() '00.　都道府県番号
                    OutputBuff += Int32.Parse(HOKENNO).ToString("000").ToString() '00.　保険者番号
                    OutputBuff += "A " 'A_
                    OutputBuff += "12" '12.　処理月
                    OutputBuff += "1" '1.　請求区分
                    ' Today's date is written as six digits, so the same query yields different
                    ' records on different days.
                    OutputBuff += Date.Today.ToString("yyMMdd").ToString() '()　提出先年月
                    OutputBuff += GetWarekiYM(dbReader("tb1_TUKI")).Substring(5, 4)
                    ' IIf evaluates both arguments, so the DIV lookup runs for every row, even
                    ' when the field ends up as a single space.
                    OutputBuff &= IIf(dbReader("tb1_HCD") >= "001" And dbReader("tb1_HCD") <= "887", _
                             Refer("保険者マスタ", "DIV", _
                                "TCD=" & dbReader("tb1_TCD") & " and " & "HCD" & "=" & dbReader("tb1_HCD")), _
                             " ")

                    ' Blank padding of 13, 13 and 8 spaces keeps the following fields at fixed
                    ' positions.
                    OutputBuff += "             "
                    OutputBuff += "             "
                    OutputBuff += "        "
                    ' These four fields are always written as thirteen zeros in this record.
                    OutputBuff += "0000000000000" '件数　
                    OutputBuff += "0000000000000" '決定療養費　
                    OutputBuff += "0000000000000" '公法負担　
                    OutputBuff += "0000000000000" '食事療養標準　

                    ' Each signed amount takes 13 characters: a "0" or "-" sign followed by the
                    ' absolute value in 12 digits. For example, -1234 becomes "-000000001234" and
                    ' 56 becomes "0000000000056".
                    OutputBuff &= IIf(dbReader("tb1_G0A170") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dbReader("tb1_G0A170") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbReader("tb1_G0A170") + 0)).ToString("000000000000").ToString)
                    OutputBuff &= IIf(dbReader("tb1_G0A171") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dbReader("tb1_G0A171") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbReader("tb1_G0A171") + 0)).ToString("000000000000").ToString)
                    ' Rows whose TUKI date is before 2018-04-01 get zeros here, and yyyyMMdd
                    ' strings sort like dates. The inner formatting runs only for rows from that
                    ' date, so only those values must parse.
                    OutputBuff &= If(sMDATEh.ToString("yyyyMMdd").ToString() < "20180401", "0000000000000", IIf(dbReader("tb1_G0A172") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dbReader("tb1_G0A172") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbReader("tb1_G0A172") + 0)).ToString("000000000000").ToString)) '被保険者件数　
                    ' Zero fields written between the G0A172, G0A174, G0A176 and G0A178 values
                    ' keep the record layout fixed.
                    OutputBuff += "0000000000000" '被扶養者1つ星食事療養標準　
                    OutputBuff &= If(sMDATEh.ToString("yyyyMMdd").ToString() < "20180401", "0000000000000", IIf(dbReader("tb1_G0A174") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dbReader("tb1_G0A174") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbReader("tb1_G0A174") + 0)).ToString("000000000000").ToString)) '被保険者件数　
                    OutputBuff += "0000000000000" '被扶養者1つ星食事療養標準　
                    OutputBuff &= If(sMDATEh.ToString("yyyyMMdd").ToString() < "20180401", "0000000000000", IIf(dbReader("tb1_G0A176") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dbReader("tb1_G0A176") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbReader("tb1_G0A176") + 0)).ToString("000000000000").ToString)) '被保険者件数　
                    OutputBuff += "0000000000000" '被扶養者1つ星食事療養標準　
                    OutputBuff &= If(sMDATEh.ToString("yyyyMMdd").ToString() < "20180401", "0000000000000", IIf(dbReader("tb1_G0A178") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dbReader("tb1_G0A178") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbReader("tb1_G0A178") + 0)).ToString("000000000000").ToString)) '被保険者件数　
                    OutputBuff &= If(sMDATEh.ToString("yyyyMMdd").ToString() < "20180401", "0000000000000", IIf(dbReader("tb1_G0A179") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dbReader("tb1_G0A179") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbReader("tb1_G0A179") + 0)).ToString("000000000000").ToString)) '被保険者件数　
                    OutputBuff &= If(sMDATEh.ToString("yyyyMMdd").ToString() < "20180401", "0000000000000", IIf(dbReader("tb1_G0A180") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dbReader("tb1_G0A180") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbReader("tb1_G0A180") + 0)).ToString("000000000000").ToString)) '被保険者件数　
                    'キー情報
                    If IsDBNull(sMDATEh) Then
                        ' keys1 holds the four-digit year of TUKI, and of NENDO when that test
                        ' succeeds.
                        keys1(DCNT) = nendo.ToString("yyyy") '請求年
                    Else
                        keys1(DCNT) = sMDATEh.ToString("yyyy") '請求年
                    End If
                    ' HCD 0, 999 and 888 map to "2A1", "2A2" and "2A3", and every other code maps
                    ' to "2A4". For example, HCD 888 gives "2A3".
                    keys2(DCNT) = IIf(dbReader("tb1_HCD") = 0, "2A1", _
                                  IIf(dbReader("tb1_HCD") = 999, "2A2", _
                                  IIf(dbReader("tb1_HCD") = 888, "2A3", "2A4")))
                    ' keys3 and keys4 repeat the padded prefecture and insurer codes from the
                    ' record, and keys5 is always "12".
                    keys3(DCNT) = Int32.Parse(dbReader("tb1_TCD")).ToString("00").ToString()
                    keys4(DCNT) = Int32.Parse(HOKENNO).ToString("000").ToString()
                    keys5(DCNT) = "12"
                    'データの設定
                    ary(DCNT) = OutputBuff
                Loop
            End If
        Catch ex As Exception
            ' The original exception is kept as InnerException.
            Throw New Exception("DGAOS12 " & ex.Message, ex)
        Finally
            If dbReader IsNot Nothing Then
                dbReader.Dispose()
            End If
        End Try

        DGAOS12 = True
    End Function

    ''' <summary>
    ''' Accepts only a non-empty string of ASCII digits 0–9, so full-width digits, signs and spaces
    ''' throw ArgumentException naming paramName. The value is returned unchanged, so "013" passes
    ''' with its leading zero kept and "1 3" is rejected.
    ''' </summary>
    Private Shared Function DigitsOnlyCode(value As String, paramName As String) As String
        If String.IsNullOrEmpty(value) Then
            Throw New ArgumentException("数値コードを指定してください。", paramName)
        End If
        For Each c As Char In value
            If c < "0"c OrElse c > "9"c Then
                Throw New ArgumentException("数値コードを指定してください。", paramName)
            End If
        Next
        Return value
    End Function
#End Region
#End Region
End Class
End Namespace
