' Builds fixed-width output records for forms 14 and 15 from GETUE0 rows and appends them, with
' their sort keys, to arrays held by the class. Each public method first normalizes its numeric
' inputs through DGEOS14ToSqlNumber. It then builds a query filtered by month range, TCD and
' optionally HCD, and for each row resolves a replacement HCD through Refer before writing one
' record image to ary and matching keys to keys1 through keys5 at index DCNT. Both methods share
' DCNT and these arrays, so successive calls append rows rather than overwrite them.
Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Returns True whenever it finishes normally; any failure is rethrown instead. An empty
    ''' insurer number means every qualifying HCD under the given TCD is selected, while a non-empty
    ''' one restricts the query to that single HCD.
    ''' </summary>
    Public Function DGEOS14(ByVal g開始年月 As String, ByVal g終了年月 As String,
                              ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                              ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' The TCD is spliced into the SQL unquoted, so it is first reduced to a plain integer
        ' text. An empty or non-numeric value throws here, before any query runs.
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = DGEOS14ToSqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        ' The empty check must come before conversion, because the empty string is what later
        ' selects the branch without an HCD filter.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <> "" Then gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = DGEOS14ToSqlNumber(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)

        Dim rs As Odbc.OdbcDataReader = Nothing
        Dim SQLSTR As String = ""
        Dim outs As String = ""
        Dim mhcd As String

        'SQL文字列
        SQLSTR = "select "
        SQLSTR = SQLSTR & " tb1.NENDO as tb1_NENDO"
        SQLSTR = SQLSTR & ",tb1.TUKI as tb1_TUKI"
        SQLSTR = SQLSTR & ",tb1.TCD as tb1_TCD"
        SQLSTR = SQLSTR & ",tb1.HCD as tb1_HCD"
        SQLSTR = SQLSTR & " from GETUE0 as tb1 "

        '通常時
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Month bounds are quoted literals with single quotes doubled so they stay inside the
            ' literal. A row is kept only if a matching 保険者マスタ entry exists for its TCD and HCD
            ' and its 報告マスタ G_FPD equals 1; the listed HCD values 901 to 914 are excluded.
            SQLSTR = SQLSTR & " where " &
            " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" &
            "   and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & "" &
            " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
            " and   (select G_FPD from 報告マスタ where " & " TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' " &
            "and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' " &
            "and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Same filter as the branch above, plus an exact HCD match using the already
            ' normalized number.
            SQLSTR = SQLSTR & " where " &
            " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" &
            "   and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & "" &
            "   and   tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & "" &
            " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
            " and   (select G_FPD from 報告マスタ where " & " TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' " &
            "and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' " &
            "and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        'SQL実行
        DGEOS14 = False
        Try
            rs = db.ExecuteSql2(SQLSTR)

            ' With no rows, nothing is appended, DCNT is unchanged and the method still returns
            ' True.
            If rs.HasRows Then
                While rs.Read()
                    ' CDate throws on a DBNull or unparsable column, and the Catch below wraps
                    ' that error.
                    Dim tb1_TUKI As Date = CDate(rs("tb1_TUKI"))
                    Dim tb1_NENDO As Date = CDate(rs("tb1_NENDO"))

                    ' Looks up the OLDHCD of this TCD and HCD pair; a result of "0" is treated the
                    ' same as no value.
                    mhcd = Refer("保険者マスタ", "OLDHCD", "TCD=" & rs("tb1_TCD") & " and " & "HCD=" & rs("tb1_HCD"))
                    If mhcd = "0" Then mhcd = ""
                    ' Example: if OLDHCD is "0" and tb1_HCD is "12", wk_hcd becomes "12", and
                    ' later fields show it as "012". If OLDHCD is "34", the record and keys4 carry
                    ' "034" instead of the row's own HCD.
                    Dim wk_hcd As String = IIf(mhcd <> "", mhcd, rs("tb1_HCD"))

                    ' DCNT is a class field shared with every other writer of these arrays, so
                    ' each new row lands one slot past the last stored entry from any earlier
                    ' call.
                    DCNT += +1

                    'レコード領域の確保
                    ReDim Preserve ary(DCNT)
                    'キーフィールドテーブルのキー保存用フィールドの追加
                    ReDim Preserve keys0(DCNT)
                    ' All key arrays are grown in step with ary so that a single index ties a
                    ' record to its keys; keys0 is resized here but never assigned.
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    'レコード生成()
                    outs = ""
                    ' Each record starts with two characters from the NENDO era string, four from
                    ' the TUKI era year-month, the two-digit TCD and the three-digit HCD.
                    outs = outs & GetWareki(rs("tb1_NENDO")).Substring(5, 2)
                    outs = outs & GetWarekiYM(rs("tb1_TUKI")).Substring(5, 4)
                    outs = outs & Integer.Parse(rs("tb1_TCD")).ToString("00").ToString()
                    ' Integer.Parse throws if wk_hcd is not numeric, which aborts the whole call
                    ' through the Catch below.
                    outs = outs & Integer.Parse(wk_hcd).ToString("000").ToString()
                    outs = outs & "E "                                                                      'レコード識別
                    outs = outs & "14"                                                                      '様式
                    outs = outs & "1"
                    ' The run date is stamped when the record is built, so rerunning on another
                    ' day changes these six characters.
                    outs = outs & Date.Today.ToString("yyMMdd").ToString()
                    outs = outs & GetWarekiYM(rs("tb1_TUKI")).Substring(5, 4)
                    ' The range test compares strings, not numbers. Because IIf evaluates both
                    ' branches, the DIV lookup runs even for HCDs outside 001 to 887, which get a
                    ' single space instead.
                    outs = outs & IIf(rs("tb1_HCD") >= "001" And rs("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & rs("tb1_TCD") & " and " & "HCD" & "=" & rs("tb1_HCD")), " ")
                    outs = outs & "             "                                                           '空
                    outs = outs & "             "                                                           '空
                    outs = outs & "        "                                                                '空
                    ' Fifteen zero-filled thirteen-digit fields follow three blank fields of 13,
                    ' 13 and 8 spaces; the field widths must not change, or the positions of
                    ' everything after them shift.
                    outs = outs & "0000000000000"
                    outs = outs & "0000000000000"
                    outs = outs & "0000000000000"
                    outs = outs & "0000000000000"
                    outs = outs & "0000000000000"
                    outs = outs & "0000000000000"
                    outs = outs & "0000000000000"
                    outs = outs & "0000000000000"
                    outs = outs & "0000000000000"
                    outs = outs & "0000000000000"
                    outs = outs & "0000000000000"
                    outs = outs & "0000000000000"
                    outs = outs & "0000000000000"
                    outs = outs & "0000000000000"
                    outs = outs & "0000000000000"
                    ' tb1_TUKI is a Date value here, so the year always comes from TUKI.
                    If IsDBNull(tb1_TUKI) Then
                        keys1(DCNT) = tb1_NENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = tb1_TUKI.ToString("yyyy")                             'キー(年度)
                    End If
                    ' The first character is 1 when TUKI falls in April or May of a year different
                    ' from NENDO's year, and 2 otherwise. The third character is 1, 2 or 3 for HCD
                    ' 0, 999 or 888, and 4 for any other HCD. Example: TUKI 2020-04-01 with NENDO
                    ' 2019-04-01 and HCD 888 gives "1E3".
                    keys2(DCNT) = IIf((tb1_TUKI.ToString("yyyyMMdd").ToString().Substring(4, 2) = "04" Or tb1_TUKI.ToString("yyyyMMdd").ToString().Substring(4, 2) = "05") And tb1_NENDO.ToString("yyyyMMdd").ToString().Substring(0, 4) <> tb1_TUKI.ToString("yyyyMMdd").ToString().Substring(0, 4),
                                  IIf(rs("tb1_HCD") = 0, "1E1",
                                IIf(rs("tb1_HCD") = 999, "1E2",
                                IIf(rs("tb1_HCD") = 888, "1E3", "1E4"))),
                                  IIf(rs("tb1_HCD") = 0, "2E1",
                                IIf(rs("tb1_HCD") = 999, "2E2",
                                IIf(rs("tb1_HCD") = 888, "2E3", "2E4"))))
                    keys3(DCNT) = Integer.Parse(rs("tb1_TCD")).ToString("00").ToString()
                    ' keys4 uses the resolved wk_hcd, while keys2 above tests the row's own HCD.
                    keys4(DCNT) = Integer.Parse(wk_hcd).ToString("000").ToString()
                    ' The form code is kept as a key so records from different forms can be told
                    ' apart after both methods append to the same arrays.
                    keys5(DCNT) = "14"
                    ary(DCNT) = outs                                                          'レコードイメージ
                End While
            End If
        Catch ex As Exception
            ' The reader is closed in Finally before the wrapped error reaches the caller, and the
            ' method name is prefixed so the caller can tell which form failed.
            Throw New Exception("DGEOS14 " + ex.Message, ex)
        Finally
            If rs IsNot Nothing Then rs.Dispose()
        End Try

        ' This line is reached only without an exception, so the earlier False is never what a
        ' caller receives.
        DGEOS14 = True
    End Function
    ''' <summary>
    ''' Mirrors DGEOS14 step for step; only the form code "15" in the record image and in keys5
    ''' differs, so any change to one method's query or layout has to be repeated here.
    ''' </summary>
    Public Function DGEOS15(ByVal g開始年月 As String, ByVal g終了年月 As String,
                              ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                              ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' The same normalization as in DGEOS14 applies; an empty or non-numeric TCD throws before
        ' the query.
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = DGEOS14ToSqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <> "" Then gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = DGEOS14ToSqlNumber(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)

        Dim rs As Odbc.OdbcDataReader = Nothing
        Dim SQLSTR As String = ""
        Dim outs As String = ""
        Dim mhcd As String

        'SQL文字列
        SQLSTR = "select "
        SQLSTR = SQLSTR & " tb1.NENDO as tb1_NENDO"
        SQLSTR = SQLSTR & ",tb1.TUKI as tb1_TUKI"
        SQLSTR = SQLSTR & ",tb1.TCD as tb1_TCD"
        SQLSTR = SQLSTR & ",tb1.HCD as tb1_HCD"
        SQLSTR = SQLSTR & " from GETUE0 as tb1 "

        '通常時
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQLSTR = SQLSTR & " where " &
            " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" &
            "   and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & "" &
            " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
            " and   (select G_FPD from 報告マスタ where " & " TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' " &
            "and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' " &
            "and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            SQLSTR = SQLSTR & " where " &
            " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" &
            "   and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & "" &
            "   and   tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & "" &
            " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
            " and   (select G_FPD from 報告マスタ where " & " TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' " &
            "and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' " &
            "and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        'SQL実行
        DGEOS15 = False
        Try
            rs = db.ExecuteSql2(SQLSTR)

            If rs.HasRows Then
                While rs.Read()
                    Dim tb1_TUKI As Date = CDate(rs("tb1_TUKI"))
                    Dim tb1_NENDO As Date = CDate(rs("tb1_NENDO"))

                    mhcd = Refer("保険者マスタ", "OLDHCD", "TCD=" & rs("tb1_TCD") & " and " & "HCD=" & rs("tb1_HCD"))
                    If mhcd = "0" Then mhcd = ""
                    Dim wk_hcd As String = IIf(mhcd <> "", mhcd, rs("tb1_HCD"))

                    ' This appends after any rows DGEOS14 already stored, because both methods
                    ' advance the same counter.
                    DCNT += +1

                    'レコード領域の確保
                    ReDim Preserve ary(DCNT)
                    'キーフィールドテーブルのキー保存用フィールドの追加
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    'レコード生成()
                    outs = ""
                    outs = outs & GetWareki(rs("tb1_NENDO")).Substring(5, 2)
                    outs = outs & GetWarekiYM(rs("tb1_TUKI")).Substring(5, 4)
                    outs = outs & Integer.Parse(rs("tb1_TCD")).ToString("00").ToString()
                    outs = outs & Integer.Parse(wk_hcd).ToString("000").ToString()
                    outs = outs & "E "                                                                      'レコード識別
                    ' This is the only difference in the record image from DGEOS14.
                    outs = outs & "15"                                                                      '様式
                    outs = outs & "1"
                    outs = outs & Date.Today.ToString("yyMMdd").ToString()
                    outs = outs & GetWarekiYM(rs("tb1_TUKI")).Substring(5, 4)
                    outs = outs & IIf(rs("tb1_HCD") >= "001" And rs("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & rs("tb1_TCD") & " and " & "HCD" & "=" & rs("tb1_HCD")), " ")
                    outs = outs & "             "                                                           '空
                    outs = outs & "             "                                                           '空
                    outs = outs & "        "                                                                '空
                    outs = outs & "0000000000000"
                    outs = outs & "0000000000000"
                    outs = outs & "0000000000000"
                    outs = outs & "0000000000000"
                    outs = outs & "0000000000000"
                    outs = outs & "0000000000000"
                    outs = outs & "0000000000000"
                    outs = outs & "0000000000000"
                    outs = outs & "0000000000000"
                    outs = outs & "0000000000000"
                    outs = outs & "0000000000000"
                    outs = outs & "0000000000000"
                    outs = outs & "0000000000000"
                    outs = outs & "0000000000000"
                    outs = outs & "0000000000000"
                    If IsDBNull(tb1_TUKI) Then
                        keys1(DCNT) = tb1_NENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = tb1_TUKI.ToString("yyyy")                             'キー(年度)
                    End If
                    keys2(DCNT) = IIf((tb1_TUKI.ToString("yyyyMMdd").ToString().Substring(4, 2) = "04" Or tb1_TUKI.ToString("yyyyMMdd").ToString().Substring(4, 2) = "05") And tb1_NENDO.ToString("yyyyMMdd").ToString().Substring(0, 4) <> tb1_TUKI.ToString("yyyyMMdd").ToString().Substring(0, 4),
                                  IIf(rs("tb1_HCD") = 0, "1E1",
                                IIf(rs("tb1_HCD") = 999, "1E2",
                                IIf(rs("tb1_HCD") = 888, "1E3", "1E4"))),
                                  IIf(rs("tb1_HCD") = 0, "2E1",
                                IIf(rs("tb1_HCD") = 999, "2E2",
                                IIf(rs("tb1_HCD") = 888, "2E3", "2E4"))))
                    keys3(DCNT) = Integer.Parse(rs("tb1_TCD")).ToString("00").ToString()
                    keys4(DCNT) = Integer.Parse(wk_hcd).ToString("000").ToString()
                    ' This is the only key that differs from DGEOS14.
                    keys5(DCNT) = "15"
                    ary(DCNT) = outs                                                          'レコードイメージ
                End While
            End If
        Catch ex As Exception
            ' The wrapped message names DGEOS15 so errors from the two near-identical methods can
            ' be told apart.
            Throw New Exception("DGEOS15 " + ex.Message, ex)
        Finally
            If rs IsNot Nothing Then rs.Dispose()
        End Try

        DGEOS15 = True
    End Function

    ''' <summary>
    ''' Parses with invariant culture, allowing surrounding whitespace and a leading sign, then
    ''' re-renders as digits only. Example: " 013" becomes "13". Text that is empty, non-numeric or
    ''' outside the Long range throws instead of reaching the SQL.
    ''' </summary>
    Private Shared Function DGEOS14ToSqlNumber(ByVal value As String) As String
        Return Long.Parse(value, Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture).ToString(Globalization.CultureInfo.InvariantCulture)
    End Function
End Class
End Namespace
