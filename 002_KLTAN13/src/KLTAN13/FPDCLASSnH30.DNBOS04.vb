' Turns the rows of table NENB0 into fixed-width text records and keys. Rows are chosen by year
' range, prefecture, an optional insurer code, the insurer's presence in 保険者マスタ, an N_FPD flag of
' 1 in 報告マスタ, and a fixed exclusion list of HCD values. The reader loop adds one record per row to
' the class-level array ary and one key to each of keys1–keys5. DCNT is the shared counter, so
' records from earlier calls are kept and new ones are appended after them. The function returns
' True after the last row, and any failure is re-thrown under the method's name.
Imports System.Data.Odbc
Imports System.Web

Namespace KLTAN13
Partial Public Class FPDCLASSnH30
    '
    '

    '返戻療養費等(34)
    Function DNBOS04(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' The reader starts as Nothing so the Finally block can test it even when ExecuteSql2
        ' throws before it is assigned.
        Dim dr As OdbcDataReader = Nothing
        Dim SQLTX As String = ""
        Dim WK_STR As String = ""
        Dim prmTUKI As Date
        Dim prmNENDO As Date
        '
        SQLTX = "select "
        ' Each column gets a tb1_ alias, and the loop reads the columns by these aliases. Renaming
        ' one here means changing the matching dr("...") lookup below.
        SQLTX &= " tb1.NENDO as tb1_NENDO"          '年度
        SQLTX &= ",tb1.TCD as tb1_TCD"              '都道府県
        SQLTX &= ",tb1.HCD as tb1_HCD"              '保険者コード
        SQLTX &= ",tb1.NYB4_1 as tb1_NYB4_1"        '返戻療養費等件数（集団返戻を除く）
        SQLTX &= ",tb1.NYB4_2 as tb1_NYB4_2"        '返戻療養費等件数（集団返戻に保たる件数）
        ' Only these fourteen amount columns are selected. The loop writes them in this order,
        ' with one extra zero filler between the July and August amounts.
        SQLTX &= ",tb1.N0B046 as tb1_N0B046"        '　内訳4対象金額　4月提出分
        SQLTX &= ",tb1.N0B047 as tb1_N0B047"        '　内訳4対象金額　5月提出分
        SQLTX &= ",tb1.N0B048 as tb1_N0B048"        '　内訳4対象金額　6月提出分
        SQLTX &= ",tb1.N0B049 as tb1_N0B049"        '　内訳4対象金額　7月提出分
        SQLTX &= ",tb1.N0B051 as tb1_N0B051"        '　内訳4対象金額　8月提出分
        SQLTX &= ",tb1.N0B052 as tb1_N0B052"        '　内訳4対象金額　9月提出分
        SQLTX &= ",tb1.N0B053 as tb1_N0B053"        '　内訳4対象金額　10月提出分
        SQLTX &= ",tb1.N0B054 as tb1_N0B054"        '　内訳4対象金額　11月提出分
        SQLTX &= ",tb1.N0B055 as tb1_N0B055"        '　内訳4対象金額　12月提出分
        SQLTX &= ",tb1.N0B056 as tb1_N0B056"        '　内訳4対象金額　1月提出分
        SQLTX &= ",tb1.N0B057 as tb1_N0B057"        '　内訳4対象金額　2月提出分
        SQLTX &= ",tb1.N0B058 as tb1_N0B058"        '　内訳4対象金額　3月提出分
        SQLTX &= ",tb1.N0B059 as tb1_N0B059"        '　内訳4対象金額　4月～3月提出分を除く提出分
        SQLTX &= ",tb1.N0B060 as tb1_N0B060"        '　内訳4対象金額　提出時期が特定できない提出分
        SQLTX &= ",tb1.TUKI As tb1_TUKI"            '処理年月
        SQLTX &= " from NENB0 as tb1 "
        ' An empty insurer code selects every qualifying insurer in the prefecture. Otherwise the
        ' query is limited to one HCD. The two branches differ only in that condition, so a change
        ' to the shared filters must be made in both.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' The year bounds are quoted, with any single quote doubled. The prefecture goes
            ' through Val and is inserted unquoted, so "13" becomes 13 and non-numeric text
            ' becomes 0.
            SQLTX &= " where " _
                   & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" _
                   & "   and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() _
                   & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                   & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD " _
                   & "   and   HCD=tb1.HCD)=1" _
                   & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904'" _
                   & " and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908'" _
                   & " and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912'" _
                   & " and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' The insurer code also goes through Val, so "012" is compared as 12 and text such as
            ' "A1" becomes 0.
            SQLTX &= " where " _
                   & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" _
                   & "   and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() _
                   & "   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() _
                   & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                   & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD " _
                   & "   and   HCD=tb1.HCD)=1" _
                   & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904'" _
                   & " and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908'" _
                   & " and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912'" _
                   & " and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        '
        Try
            ' When the reader has no rows, nothing is appended, DCNT is unchanged, and the
            ' function still returns True.
            dr = db.ExecuteSql2(SQLTX, -1)
            If dr.HasRows Then
                Do Until dr.Read = False
                    '処理年月
                    prmTUKI = New Date
                    ' A null TUKI leaves prmTUKI at New Date, which equals Date.MinValue. The
                    ' year-key choice at the end of the loop relies on that value to fall back to
                    ' NENDO.
                    If Not IsDBNull(dr("tb1_TUKI")) Then
                        prmTUKI = dr("tb1_TUKI")
                    End If
                    ' prmNENDO is set from each row, so every row of this call uses its own
                    ' year for the 2001-01-01 cutoff. For years on or before it the amounts are
                    ' written. After it, the first count becomes 13 spaces and each monthly amount
                    ' becomes 13 zeros. The second count is always written. Both sides are 8-digit
                    ' yyyyMMdd strings, so string order matches date order.
                    prmNENDO = dr("tb1_NENDO")
                    '保・印
                    Dim Wk1HCD As String = Refer("保険者マスタ",
                                                 "OLDHCD",
                                                 "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    ' An OLDHCD of "0" counts as no old code, so the current HCD is used. For
                    ' example, OLDHCD "45" makes the insurer field "045", while "0" makes it the
                    ' row's own HCD.
                    If Wk1HCD = "0" Then Wk1HCD = ""
                    ' Wk2HCD must parse as an integer, because both the record and keys4 format it
                    ' with Integer.Parse.
                    Dim Wk2HCD As String = IIf(Wk1HCD <> "", Wk1HCD, dr("tb1_HCD"))
                    '
                    DCNT = DCNT + 1
                    ' The six arrays grow together on every row, and index DCNT ties a record to
                    ' its keys. Any new key array must be resized here the same way, or the
                    ' indexes drift apart.
                    ReDim Preserve ary(DCNT)            'データ配列
                    ReDim Preserve keys0(DCNT)          'データヘッダー（処理年月）
                    ReDim Preserve keys1(DCNT)          'データヘッダー（集計年度）
                    ReDim Preserve keys2(DCNT)          'データヘッダー（都道府県）
                    ReDim Preserve keys3(DCNT)          'データヘッダー（保険者・印）
                    ReDim Preserve keys4(DCNT)          'データヘッダー（事項コード）
                    ReDim Preserve keys5(DCNT)          'データヘッダー（様式番号）
                    '
                    WK_STR = ""
                    '年度（区団体コード）------------------------------------>
                    WK_STR &= GetWareki(dr("tb1_NENDO")).Substring(5, 2)        '年度
                    ' The header is built as 2 characters taken from GetWareki's result at offsets
                    ' 5–6, then "0000", a 2-digit prefecture, a 3-digit insurer, "B ", "04", "2",
                    ' today's yyMMdd, and a final "0000". That makes 26 characters.
                    WK_STR &= "0000"                                            '区団体コード
                    '都道府県都道府県コード
                    WK_STR &= Integer.Parse(dr("tb1_TCD")).ToString("00").ToString()   '都道府県
                    '保険者
                    WK_STR &= Integer.Parse(Wk2HCD).ToString("000").ToString()         '保険者
                    '旧団体コード
                    WK_STR &= "B "                                              '旧団体コード
                    '様式コード
                    WK_STR &= "04"                                              '様式コード
                    '
                    WK_STR &= "2"                                               '出力記録区分
                    '
                    '「報告年月」
                    WK_STR &= Date.Today().ToString("yyMMdd").ToString()        '報告年月
                    ' Because the date field uses Date.Today, the same data produces different
                    ' records when run on different days.
                    WK_STR &= "0000"                                            '“区サロゲート・キー”
                    '
                    '処理区分
                    Dim WKHCD As Boolean
                    Dim WK0KEY As String
                    Dim WK1KEY As Double
                    ' HCD 0, 888 and 999 get the division "0". Every other HCD takes DIV from
                    ' 保険者マスタ.
                    WKHCD = (dr("tb1_HCD") = 0 Or dr("tb1_HCD") = 888) Or (dr("tb1_HCD") = 999)
                    WK0KEY = "0"
                    ' Adding 0 forces a numeric result, and ToString("0") rounds it to a whole
                    ' number. For example, DIV 2 writes "2", but a value of 10 or more would widen
                    ' the record by one character.
                    WK1KEY = Refer("保険者マスタ",
                                   "DIV",
                                   "TCD=" & dr("tb1_TCD") _
                                      & " And HCD=" & dr("tb1_HCD")) + 0
                    '
                    WK_STR &= IIf(WKHCD = True, WK0KEY, WK1KEY.ToString("0").ToString())

                    '返戻療養費等件数（集団返戻を除く）
                    WK_STR &= If(prmNENDO.ToString("yyyyMMdd") <= "20010101",
                                    IIf(dr("tb1_NYB4_1") >= 0,
                                        "0" & Math.Abs(Decimal.Parse(dr("tb1_NYB4_1"))).ToString("000000000000"),
                                        "-" & Math.Abs(Decimal.Parse(dr("tb1_NYB4_1"))).ToString("000000000000")),
                                    "             ")
                    '返戻療養費等件数（集団返戻に保たる件数）
                    WK_STR &= IIf(dr("tb1_NYB4_2") >= 0,
                                    "0" & Math.Abs(Decimal.Parse(dr("tb1_NYB4_2"))).ToString("000000000000"),
                                    "-" & Math.Abs(Decimal.Parse(dr("tb1_NYB4_2"))).ToString("000000000000"))
                    ' Each count and amount is written as a sign character ("0" or "-") followed
                    ' by the absolute value in 12 digits, so -45 becomes "-000000000045" and 120
                    ' becomes "0000000000120". IIf evaluates both branches, so Decimal.Parse runs
                    ' twice per field and throws on non-numeric data. This 8-space filler sits
                    ' between the two counts and the amounts.
                    WK_STR &= "        "
                    '４月提出分
                    WK_STR &= If(prmNENDO.ToString("yyyyMMdd") <= "20010101",
                                    IIf(dr("tb1_N0B046") >= 0,
                                    "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B046"))).ToString("000000000000"),
                                    "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B046"))).ToString("000000000000")),
                                    "0000000000000")
                    '５月提出分
                    WK_STR &= If(prmNENDO.ToString("yyyyMMdd") <= "20010101",
                                    IIf(dr("tb1_N0B047") >= 0,
                                    "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B047"))).ToString("000000000000"),
                                    "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B047"))).ToString("000000000000")),
                                    "0000000000000")
                    '６月提出分
                    WK_STR &= If(prmNENDO.ToString("yyyyMMdd") <= "20010101",
                                    IIf(dr("tb1_N0B048") >= 0,
                                    "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B048"))).ToString("000000000000"),
                                    "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B048"))).ToString("000000000000")),
                                    "0000000000000")
                    '７月提出分
                    WK_STR &= If(prmNENDO.ToString("yyyyMMdd") <= "20010101",
                                    IIf(dr("tb1_N0B049") >= 0,
                                    "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B049"))).ToString("000000000000"),
                                    "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B049"))).ToString("000000000000")),
                                    "0000000000000")
                    ' No column feeds this 13-zero slot between July and August. Dropping it would
                    ' shift every later field. With a single-digit division, the full record is 26
                    ' + 1 + 26 + 8 + 15×13 = 256 characters.
                    WK_STR &= "0000000000000"
                    '８月提出分
                    WK_STR &= If(prmNENDO.ToString("yyyyMMdd") <= "20010101",
                                    IIf(dr("tb1_N0B051") >= 0,
                                    "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B051"))).ToString("000000000000"),
                                    "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B051"))).ToString("000000000000")),
                                    "0000000000000")
                    '９月提出分
                    WK_STR &= If(prmNENDO.ToString("yyyyMMdd") <= "20010101",
                                    IIf(dr("tb1_N0B052") >= 0,
                                    "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B052"))).ToString("000000000000"),
                                    "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B052"))).ToString("000000000000")),
                                    "0000000000000")
                    '１０月提出分
                    WK_STR &= If(prmNENDO.ToString("yyyyMMdd") <= "20010101",
                                    IIf(dr("tb1_N0B053") >= 0,
                                    "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B053"))).ToString("000000000000"),
                                    "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B053"))).ToString("000000000000")),
                                    "0000000000000")
                    '１１月提出分
                    WK_STR &= If(prmNENDO.ToString("yyyyMMdd") <= "20010101",
                                    IIf(dr("tb1_N0B054") >= 0,
                                    "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B054"))).ToString("000000000000"),
                                    "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B054"))).ToString("000000000000")),
                                    "0000000000000")
                    '１２月提出分
                    WK_STR &= If(prmNENDO.ToString("yyyyMMdd") <= "20010101",
                                    IIf(dr("tb1_N0B055") >= 0,
                                    "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B055"))).ToString("000000000000"),
                                    "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B055"))).ToString("000000000000")),
                                    "0000000000000")
                    '１月提出分
                    WK_STR &= If(prmNENDO.ToString("yyyyMMdd") <= "20010101",
                                    IIf(dr("tb1_N0B056") >= 0,
                                    "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B056"))).ToString("000000000000"),
                                    "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B056"))).ToString("000000000000")),
                                    "0000000000000")
                    '２月提出分
                    WK_STR &= If(prmNENDO.ToString("yyyyMMdd") <= "20010101",
                                    IIf(dr("tb1_N0B057") >= 0,
                                    "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B057"))).ToString("000000000000"),
                                    "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B057"))).ToString("000000000000")),
                                    "0000000000000")
                    '３月提出分
                    WK_STR &= If(prmNENDO.ToString("yyyyMMdd") <= "20010101",
                                    IIf(dr("tb1_N0B058") >= 0,
                                    "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B058"))).ToString("000000000000"),
                                    "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B058"))).ToString("000000000000")),
                                    "0000000000000")
                    '４月～３月提出分を除く提出分
                    WK_STR &= If(prmNENDO.ToString("yyyyMMdd") <= "20010101",
                                    IIf(dr("tb1_N0B059") >= 0,
                                    "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B059"))).ToString("000000000000"),
                                    "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B059"))).ToString("000000000000")),
                                    "0000000000000")
                    '提出時期が特定できない提出分
                    WK_STR &= If(prmNENDO.ToString("yyyyMMdd") <= "20010101",
                                    IIf(dr("tb1_N0B060") >= 0,
                                    "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B060"))).ToString("000000000000"),
                                    "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B060"))).ToString("000000000000")),
                                    "0000000000000")
                    '
                    If prmTUKI = Date.MinValue Then
                        ' When TUKI is null, the year key comes from NENDO. For example, a null
                        ' TUKI with a NENDO of 2000-04-01 gives "2000".
                        keys1(DCNT) = prmNENDO.ToString("yyyy") '集計年度
                    Else
                        ' Otherwise the year key comes from the processing month, which may differ
                        ' from NENDO.
                        keys1(DCNT) = prmTUKI.ToString("yyyy") '集計年度
                    End If
                    ' This maps HCD 0 to "121", 999 to "122", 888 to "123", and every other HCD to
                    ' "221". These are the same three HCD values that get division "0" in the
                    ' record.
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "121", IIf(dr("tb1_HCD") = 999, "122", IIf(dr("tb1_HCD") = 888, "123", "221")))
                    ' keys3 and keys4 repeat the record's prefecture and insurer fields. The
                    ' insurer key therefore also shows the old code when one exists.
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString()       '都道府県
                    keys4(DCNT) = Integer.Parse(Wk2HCD).ToString("000").ToString()             '保険者
                    ' This value and the record's "04" format field are set separately, so they
                    ' must be changed together.
                    keys5(DCNT) = "04"                                          '事項コード
                    ' The record is stored last. If a row throws partway through, DCNT has already
                    ' been incremented and the arrays have grown, but this slot's record stays
                    ' unset.
                    ary(DCNT) = WK_STR
                Loop
            End If
        Catch ex As Exception
            ' The new exception adds the method name to the message and keeps the original as
            ' InnerException. Because of this, the function never returns False and callers see
            ' failures only as exceptions.
            Throw New Exception("DNBOS04 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure, whether the loop ends normally
            ' or an exception is re-thrown.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        ' This is reached only after every row has been appended.
        Return True
    End Function

End Class
End Namespace
