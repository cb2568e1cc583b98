' Turns rows of the NENB県 table into fixed-width 256-character text records, one record per row.
' Each of the three functions builds its own record variant, which ends up in the shared ary
' array, with matching key parts in keys1 to keys5. They all follow the same path: build a
' filtered query, read rows with db.ExecuteSql2, append each record at the next DCNT slot, then
' return True. DCNT and the arrays are never reset here, so calling several functions in a row
' adds all their records to one list, in call order.
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Its record has every one of the fifteen 13-character numeric fields set to zero, so only the
    ''' header part (year, prefecture, form code "11", today's date) depends on the data.
    ''' </summary>
    Public Function DNBOSK11(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim rtn As System.Data.Odbc.OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim DATA As String = ""

        '基本項目
        strSQL = "select "
        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.TUKI As tb1_TUKI"
        strSQL += " from NENB県 as tb1 "
        ' An empty insurer code leaves out the HCD condition, so the query returns every insurer
        ' of the prefecture. Rows are kept only when their HCD/TCD pair exists in 保険者マスタ and its
        ' 報告マスタ N_FPD is 1. The years are inserted as quoted literals with quotes doubled. The
        ' codes go through CLng, so non-numeric codes throw before the Try and are not wrapped
        ' with the function name.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSQL += " where " & _
                     " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'   and   tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() & _
                     " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  " & _
                     "and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
        Else
            strSQL += " where " & _
                     " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'   and   tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() & _
                     "   and   tb1.HCD=" & CLng(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() & _
                     " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  " & _
                     "and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 "
        End If

        ' Any failure inside the Try is rethrown, so a caller sees either True or an exception.
        DNBOSK11 = False
        Try
            rtn = db.ExecuteSql2(strSQL, -1)
            If rtn.HasRows Then
                'データ有り
                While rtn.Read ' データを１行ずつ読み込む
                    ' A Date built from zero ticks is the default Date value, and that is what the
                    ' later "= Nothing" test matches, so a NULL TUKI marks the fallback case.
                    Dim asd_tuki As New Date(0)
                    If (IsDBNull(rtn("tb1_TUKI")) = False) Then asd_tuki = rtn("tb1_TUKI")
                    Dim 年度 As Date = rtn("tb1_NENDO")
                    Dim 変換テーブルNo As String = "777"
                    ' DCNT is raised before the arrays grow, so each new record lands at index
                    ' DCNT. Records from earlier calls stay below it.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ' keys0 is resized to keep all six arrays the same length, but nothing here
                    ' writes to it.
                    ReDim Preserve keys0(DCNT), keys1(DCNT), keys2(DCNT), keys3(DCNT), keys4(DCNT), keys5(DCNT)

                    DATA = ""
                    ' Substring(5, 2) takes two characters from GetWareki's result and throws if
                    ' that result is shorter than seven characters. The header totals 61
                    ' characters: 2 year, 4 "0000", 2 prefecture, 3 table number, 2 "B ", 2 form
                    ' code, 1 "2", 6 date, 4 "0000", 1 flag, 34 blanks.
                    DATA += GetWareki(rtn("tb1_NENDO")).Substring(5, 2)
                    DATA += "0000" 'ﾌﾟﾛｸﾞﾗﾑ番号
                    DATA += Integer.Parse(rtn("tb1_TCD")).ToString("00").ToString
                    DATA += 変換テーブルNo
                    DATA += "B "
                    DATA += "11"
                    DATA += "2"
                    ' The record holds the run date, not a value from the row, so running it on
                    ' another day gives different output for the same data.
                    DATA += Date.Today.ToString("yyMMdd").ToString
                    DATA += "0000"
                    DATA += "0" '半期フラグ
                    ' The 13 + 13 + 8 blanks pad the header out to the first numeric field at
                    ' position 62.
                    DATA += "             " '空白
                    DATA += "             " '空白
                    DATA += "        " '空白
                    ' Fifteen 13-character fields follow (195 characters), which brings the record
                    ' to 256.
                    DATA += "0000000000000"
                    DATA += "0000000000000"
                    DATA += "0000000000000"
                    DATA += "0000000000000"
                    DATA += "0000000000000"
                    DATA += "0000000000000"
                    DATA += "0000000000000"
                    DATA += "0000000000000"
                    DATA += "0000000000000"
                    DATA += "0000000000000"
                    DATA += "0000000000000"
                    DATA += "0000000000000"
                    DATA += "0000000000000"
                    DATA += "0000000000000"
                    DATA += "0000000000000"

                    ' keys1 takes the year of TUKI when present, otherwise the year of NENDO. For
                    ' example, a NULL TUKI with NENDO in 2019 gives "2019".
                    If asd_tuki = Nothing Then
                        keys1(DCNT) = 年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = asd_tuki.ToString("yyyy")
                    End If
                    keys2(DCNT) = "124"
                    keys3(DCNT) = Integer.Parse(rtn("tb1_TCD")).ToString("00").ToString
                    ' Parsing and reformatting the fixed "777" with "000" gives "777" again.
                    keys4(DCNT) = Integer.Parse(変換テーブルNo).ToString("000").ToString
                    keys5(DCNT) = "11"
                    ' The record and its key parts share index DCNT, so ary(i) and
                    ' keys1(i)..keys5(i) always describe the same row.
                    ary(DCNT) = DATA
                End While
            End If

        Catch ex As Exception
            ' The method name goes in front of the message and the original exception is kept as
            ' InnerException. The reader is still disposed in Finally.
            Throw New Exception("DNBOSK11 " & ex.Message, ex)
        Finally
            If rtn IsNot Nothing Then rtn.Dispose()
        End Try
        ' Reached only when no exception occurred, including when the query returned no rows and
        ' nothing was added.
        DNBOSK11 = True
    End Function
    ''' <summary>
    ''' Same query and header as DNBOSK11, with form code "12". It also reads N0B180, which fills
    ''' the fifteenth numeric field instead of zeros.
    ''' </summary>
    Public Function DNBOSK12(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim rtn As System.Data.Odbc.OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim DATA As String = ""

        '基本項目
        strSQL = "select "
        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.N0B180 as tb1_N0B180"
        strSQL += ",tb1.TUKI As tb1_TUKI"
        strSQL += " from NENB県 as tb1 "
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSQL += " where " & _
                     " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'   and   tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() & _
                     " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  " & _
                     "and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
        Else
            strSQL += " where " & _
                     " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'   and   tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() & _
                     "   and   tb1.HCD=" & CLng(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() & _
                     " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  " & _
                     "and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 "
        End If

        DNBOSK12 = False
        Try
            rtn = db.ExecuteSql2(strSQL, -1)
            If rtn.HasRows Then
                'データ有り
                While rtn.Read ' データを１行ずつ読み込む
                    Dim asd_tuki As New Date(0)
                    If (IsDBNull(rtn("tb1_TUKI")) = False) Then asd_tuki = rtn("tb1_TUKI")
                    Dim 年度 As Date = rtn("tb1_NENDO")
                    Dim 変換テーブルNo As String = "777"
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT), keys1(DCNT), keys2(DCNT), keys3(DCNT), keys4(DCNT), keys5(DCNT)

                    DATA = ""
                    DATA += GetWareki(rtn("tb1_NENDO")).Substring(5, 2)
                    DATA += "0000" 'ﾌﾟﾛｸﾞﾗﾑ番号
                    DATA += Integer.Parse(rtn("tb1_TCD")).ToString("00").ToString
                    DATA += 変換テーブルNo
                    DATA += "B "
                    DATA += "12"
                    DATA += "2"
                    DATA += Date.Today.ToString("yyMMdd").ToString
                    DATA += "0000"
                    DATA += "0" '半期フラグ
                    DATA += "             " '空白
                    DATA += "             " '空白
                    DATA += "        " '空白
                    DATA += "0000000000000"
                    DATA += "0000000000000"
                    DATA += "0000000000000"
                    DATA += "0000000000000"
                    DATA += "0000000000000"
                    DATA += "0000000000000"
                    DATA += "0000000000000"
                    DATA += "0000000000000"
                    DATA += "0000000000000"
                    DATA += "0000000000000"
                    DATA += "0000000000000"
                    DATA += "0000000000000"
                    DATA += "0000000000000"
                    DATA += "0000000000000"

                    ' A signed field is one sign character ("0" when not negative, "-" when
                    ' negative) plus the absolute value padded to 12 digits. For example, 1234
                    ' gives "0000000001234" and -345 gives "-000000000345". The format has no
                    ' decimal places, and values above 999999999999 print more digits and make the
                    ' record longer. A DBNull value fails the comparison and throws.
                    DATA += IIf(rtn("tb1_N0B180") >= 0, "0" & Math.Abs(Decimal.Parse(rtn("tb1_N0B180"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rtn("tb1_N0B180"))).ToString("000000000000"))

                    If asd_tuki = Nothing Then
                        keys1(DCNT) = 年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = asd_tuki.ToString("yyyy")
                    End If
                    keys2(DCNT) = "124"
                    keys3(DCNT) = Integer.Parse(rtn("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(変換テーブルNo).ToString("000").ToString
                    keys5(DCNT) = "12"
                    ary(DCNT) = DATA
                End While
            End If

        Catch ex As Exception
            Throw New Exception("DNBOSK12 " & ex.Message, ex)
        Finally
            If rtn IsNot Nothing Then rtn.Dispose()
        End Try
        DNBOSK12 = True
    End Function
    ''' <summary>
    ''' Form code "13". N0B181 and N0B182 fill the first two numeric fields and N0B185 the fifth.
    ''' Fields three, four and six to fifteen stay zero, so the record still has fifteen
    ''' 13-character fields.
    ''' </summary>
    Public Function DNBOSK13(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim rtn As System.Data.Odbc.OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim DATA As String = ""

        '基本項目
        strSQL = "select "
        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.N0B181 as tb1_N0B181"
        strSQL += ",tb1.N0B182 as tb1_N0B182"
        strSQL += ",tb1.N0B185 as tb1_N0B185"
        strSQL += ",tb1.TUKI As tb1_TUKI"
        strSQL += " from NENB県 as tb1 "
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSQL += " where " & _
                     " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'   and   tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() & _
                     " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  " & _
                     "and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
        Else
            strSQL += " where " & _
                     " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'   and   tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() & _
                     "   and   tb1.HCD=" & CLng(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() & _
                     " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  " & _
                     "and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 "
        End If

        DNBOSK13 = False
        Try
            rtn = db.ExecuteSql2(strSQL, -1)
            If rtn.HasRows Then
                'データ有り
                While rtn.Read ' データを１行ずつ読み込む
                    Dim asd_tuki As New Date(0)
                    If (IsDBNull(rtn("tb1_TUKI")) = False) Then asd_tuki = rtn("tb1_TUKI")
                    Dim 年度 As Date = rtn("tb1_NENDO")
                    Dim 変換テーブルNo As String = "777"
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT), keys1(DCNT), keys2(DCNT), keys3(DCNT), keys4(DCNT), keys5(DCNT)

                    DATA = ""
                    DATA += GetWareki(rtn("tb1_NENDO")).Substring(5, 2)
                    DATA += "0000" 'ﾌﾟﾛｸﾞﾗﾑ番号
                    DATA += Integer.Parse(rtn("tb1_TCD")).ToString("00").ToString
                    DATA += 変換テーブルNo
                    DATA += "B "
                    DATA += "13"
                    DATA += "2"
                    DATA += Date.Today.ToString("yyMMdd").ToString
                    DATA += "0000"
                    DATA += "0" '半期フラグ
                    DATA += "             " '空白
                    DATA += "             " '空白
                    DATA += "        " '空白
                    ' The sign and padding rule is the same as for N0B180 in DNBOSK12. Field order
                    ' is what places each column at its fixed position: N0B181 starts at character
                    ' 62 and N0B182 at 75.
                    DATA += IIf(rtn("tb1_N0B181") >= 0, "0" & Math.Abs(Decimal.Parse(rtn("tb1_N0B181"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rtn("tb1_N0B181"))).ToString("000000000000"))
                    DATA += IIf(rtn("tb1_N0B182") >= 0, "0" & Math.Abs(Decimal.Parse(rtn("tb1_N0B182"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rtn("tb1_N0B182"))).ToString("000000000000"))
                    DATA += "0000000000000"
                    DATA += "0000000000000"
                    ' Two zero fields come before this one, so N0B185 starts at character 114 (62
                    ' + 4 × 13).
                    DATA += IIf(rtn("tb1_N0B185") >= 0, "0" & Math.Abs(Decimal.Parse(rtn("tb1_N0B185"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rtn("tb1_N0B185"))).ToString("000000000000"))
                    DATA += "0000000000000"
                    DATA += "0000000000000"
                    DATA += "0000000000000"
                    DATA += "0000000000000"
                    DATA += "0000000000000"
                    DATA += "0000000000000"
                    DATA += "0000000000000"
                    DATA += "0000000000000"
                    DATA += "0000000000000"
                    DATA += "0000000000000"

                    If asd_tuki = Nothing Then
                        keys1(DCNT) = 年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = asd_tuki.ToString("yyyy")
                    End If
                    keys2(DCNT) = "124"
                    keys3(DCNT) = Integer.Parse(rtn("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(変換テーブルNo).ToString("000").ToString
                    keys5(DCNT) = "13"
                    ary(DCNT) = DATA
                End While
            End If

        Catch ex As Exception
            ' As in the other two functions, the reader is disposed even when the error is
            ' rethrown. Records appended before the failing row stay in ary, and DCNT stays
            ' raised.
            Throw New Exception("DNBOSK13 " & ex.Message, ex)
        Finally
            If rtn IsNot Nothing Then rtn.Dispose()
        End Try
        DNBOSK13 = True
    End Function
End Class
End Namespace
