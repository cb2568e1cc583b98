' Builds fixed-width FPD record lines of type "06" from NENC0 rows for one prefecture, covering
' either all of its reporting insurers or a single insurer, and appends them to class-level
' arrays. DNCOS06 assembles and runs one query, then reads the results once. For each row it grows
' ary and keys0–keys5 together through DCNT and fills them at the same index. NCOS06CodeLiteral
' normalises the prefecture and insurer codes before they go into the SQL text. DCNT and the
' arrays are shared class state, so each call appends after any earlier entries instead of
' starting over.
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    '****************************************************
    'FPD用データ作成処理（NCOS06）
    'SC = DNCOS06(開始年度, 終了年度, 都道府県, 保険者sql)
    '*****************************************************
    Public Function DNCOS06(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' Declared outside Try so the Finally block can dispose the reader even when the query or
        ' a row conversion throws.
        Dim drI As OdbcDataReader = Nothing

        Dim I_Sql As String = ""
        Dim msg As String = ""

        '保険者番号設定
        Dim wHCD As String

        ' The loop reads every value by these tb1_ aliases, so renaming an alias here means
        ' changing the matching drI(...) lookup as well.
        I_Sql = "select "
        I_Sql = I_Sql & " tb1.NENDO as tb1_NENDO" ' 年度
        I_Sql = I_Sql & ",tb1.TCD as tb1_TCD"
        I_Sql = I_Sql & ",tb1.HCD as tb1_HCD"

        ' N0C076 through N0C090 become the record's fifteen 13-character amount fields; their
        ' output order comes from the append order in the loop, not from this select list.
        I_Sql = I_Sql & ",tb1.N0C076 as tb1_N0C076"
        I_Sql = I_Sql & ",tb1.N0C077 as tb1_N0C077"
        I_Sql = I_Sql & ",tb1.N0C078 as tb1_N0C078"
        I_Sql = I_Sql & ",tb1.N0C079 as tb1_N0C079"
        I_Sql = I_Sql & ",tb1.N0C080 as tb1_N0C080"
        I_Sql = I_Sql & ",tb1.N0C081 as tb1_N0C081"
        I_Sql = I_Sql & ",tb1.N0C082 as tb1_N0C082"
        I_Sql = I_Sql & ",tb1.N0C083 as tb1_N0C083"
        I_Sql = I_Sql & ",tb1.N0C084 as tb1_N0C084"
        I_Sql = I_Sql & ",tb1.N0C085 as tb1_N0C085"
        I_Sql = I_Sql & ",tb1.N0C086 as tb1_N0C086"
        I_Sql = I_Sql & ",tb1.N0C087 as tb1_N0C087"
        I_Sql = I_Sql & ",tb1.N0C088 as tb1_N0C088"
        I_Sql = I_Sql & ",tb1.N0C089 as tb1_N0C089"
        I_Sql = I_Sql & ",tb1.N0C090 as tb1_N0C090"

        ' TUKI may be NULL; the loop then takes the summary-year key from NENDO instead.
        I_Sql = I_Sql & ",tb1.TUKI As tb1_TUKI"
        ' Both WHERE branches compare NENDO as quoted text with apostrophes doubled, and both
        ' require an insurer-master entry, N_FPD = 1 in 報告マスタ and an HCD outside 901–914. An empty
        ' insurer number selects every such insurer in the prefecture. The N_FPD subquery must
        ' yield at most one row per TCD/HCD pair.
        I_Sql = I_Sql & " from NENC0 as tb1 "

        '【H29.11 追加 都道府県データ対象】
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            '都道府県データの場合 - 年度抽出
            I_Sql = I_Sql & " where " _
                  & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                  & "  and   tb1.TCD=" & NCOS06CodeLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) _
                  & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                  & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"

        Else
            '積上げ表の場合 - 年度抽出
            I_Sql = I_Sql & " where " _
                  & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                  & "  and   tb1.TCD=" & NCOS06CodeLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) _
                  & "  and   tb1.HCD=" & NCOS06CodeLiteral(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) _
                  & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                  & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If

        ' Any exception is rethrown below, so the caller gets either True or an exception, and
        ' False never reaches the caller.
        DNCOS06 = False
        Try

            '1.メイン分取得
            drI = db.ExecuteSql2(I_Sql, -1)

            ' With no matching rows nothing is appended, DCNT is unchanged and the function still
            ' returns True.
            If drI.HasRows Then

                Do Until drI.Read() = False

                    ' DateTime(0) equals the default DateTime that the later "TUKI = Nothing" test
                    ' compares against, so a NULL TUKI takes the NENDO branch.
                    Dim TUKI As DateTime = New DateTime(0)
                    If IsDBNull(drI("tb1_TUKI")) = False Then
                        TUKI = CDate(drI("tb1_TUKI"))
                    End If

                    Dim Nendo As DateTime = CDate(drI("tb1_NENDO"))

                    ' An OLDHCD of "0" counts as absent, and then the row's own HCD feeds both the
                    ' record and keys4, e.g. OLDHCD "0" with HCD 205 gives wkHCD 205.
                    wHCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & drI("tb1_TCD") & " and " & "HCD=" & drI("tb1_HCD")) 'H29
                    Dim wkHCD As String
                    If wHCD = "0" Then
                        wHCD = ""
                    End If
                    '旧保険者番号がなければ、保険者番号を使用する【H29】
                    wkHCD = IIf(wHCD <> "", wHCD, drI("tb1_HCD"))

                    'アイテムカウント
                    DCNT = DCNT + 1
                    ' DCNT is incremented first, so each row lands at index DCNT, which is also
                    ' every array's new upper bound. Preserve keeps earlier entries, and resizing
                    ' all seven arrays together keeps them index-aligned.
                    ReDim Preserve ary(DCNT), keys0(DCNT), keys1(DCNT), keys2(DCNT), keys3(DCNT), keys4(DCNT), keys5(DCNT)

                    'ヘッダー
                    msg = ""
                    '介護給付費実態調査都道府県(保険者)別・年報 - 年度
                    '読み替え
                    msg = msg & GetWareki(drI("tb1_NENDO")).Substring(5, 2)
                    ' The header totals 26 characters: two from GetWareki starting at index 5,
                    ' "0000", a 2-digit prefecture, a 3-digit insurer, "C ", "06", "2", today's
                    ' yyMMdd and "0000".
                    msg = msg & "0000" '診断年月

                    ' Integer.Parse and then "00" padding, e.g. TCD 7 gives "07". For the insurer,
                    ' wkHCD 5 gives "005", and a non-numeric old insurer number throws.
                    msg = msg & Integer.Parse(drI("tb1_TCD")).ToString("00").ToString() '都道府県番号
                    msg = msg & Integer.Parse(wkHCD).ToString("000").ToString() '介護保険者番号

                    msg = msg & "C " '集計サービス提供年月（但し、通常C年度固定）
                    msg = msg & "06" 'レコード区分
                    msg = msg & "2" '様式番号
                    ' Uses the server's date at run time, so reruns on different days differ only
                    ' in these six characters.
                    msg = msg & Date.Today.ToString("yyMMdd").ToString() '帳票作成年月日(出力日付)
                    msg = msg & "0000" '行番号(数字を右寄せで設定し欠位に「0」を入れる)

                    '内訳（１）～（１０）
                    Dim selHcd As Boolean = drI("tb1_HCD") = 0 Or drI("tb1_HCD") = 888 Or drI("tb1_HCD") = 999
                    ' HCD 0, 888 and 999 get a fixed "0"; any other insurer gets its DIV from the
                    ' insurer master with no decimals, e.g. DIV 3 gives "3". The DIV lookup runs
                    ' for every row either way.
                    Dim selHcdV As String = "0"
                    Dim selHcdT As Double = Refer("保険者マスタ", "DIV", "TCD=" & drI("tb1_TCD") & " And " _
                                                  & "HCD" & "=" & drI("tb1_HCD")) + 0
                    msg = msg & IIf(selHcd, selHcdV, selHcdT.ToString("0").ToString())

                    ' These blanks (13, 13 and 8 spaces) keep the amounts at fixed offsets; with a
                    ' one-character breakdown, the first amount starts at index 61.
                    msg = msg & "             " '内訳（１１）療養給付費適用分
                    msg = msg & "             " '内訳（１２）以外
                    msg = msg & "        " '総数(スペース)

                    '給付費1-6
                    '★'符号対応
                    msg = msg & IIf(drI("tb1_N0C076") >= 0 _
                             , "0" & Math.Abs(Decimal.Parse(drI("tb1_N0C076"))).ToString("000000000000") _
                             , "-" & Math.Abs(Decimal.Parse(drI("tb1_N0C076"))).ToString("000000000000"))

                    ' Like the field above, each amount is 13 characters: "0" or "-" followed by
                    ' the absolute value in 12 digits, e.g. 1234 gives "0000000001234" and -1234
                    ' gives "-000000001234".
                    msg = msg & IIf(drI("tb1_N0C077") >= 0 _
                             , "0" & Math.Abs(Decimal.Parse(drI("tb1_N0C077"))).ToString("000000000000") _
                             , "-" & Math.Abs(Decimal.Parse(drI("tb1_N0C077"))).ToString("000000000000"))

                    msg = msg & IIf(drI("tb1_N0C078") >= 0 _
                             , "0" & Math.Abs(Decimal.Parse(drI("tb1_N0C078"))).ToString("000000000000") _
                             , "-" & Math.Abs(Decimal.Parse(drI("tb1_N0C078"))).ToString("000000000000"))

                    msg = msg & IIf(drI("tb1_N0C079") >= 0 _
                             , "0" & Math.Abs(Decimal.Parse(drI("tb1_N0C079"))).ToString("000000000000") _
                             , "-" & Math.Abs(Decimal.Parse(drI("tb1_N0C079"))).ToString("000000000000"))

                    msg = msg & IIf(drI("tb1_N0C080") >= 0 _
                             , "0" & Math.Abs(Decimal.Parse(drI("tb1_N0C080"))).ToString("000000000000") _
                             , "-" & Math.Abs(Decimal.Parse(drI("tb1_N0C080"))).ToString("000000000000"))

                    '利用者負担以降7-13
                    '★'符号対応
                    msg = msg & IIf(drI("tb1_N0C081") >= 0 _
                             , "0" & Math.Abs(Decimal.Parse(drI("tb1_N0C081"))).ToString("000000000000") _
                             , "-" & Math.Abs(Decimal.Parse(drI("tb1_N0C081"))).ToString("000000000000"))

                    msg = msg & IIf(drI("tb1_N0C082") >= 0 _
                             , "0" & Math.Abs(Decimal.Parse(drI("tb1_N0C082"))).ToString("000000000000") _
                             , "-" & Math.Abs(Decimal.Parse(drI("tb1_N0C082"))).ToString("000000000000"))

                    msg = msg & IIf(drI("tb1_N0C083") >= 0 _
                             , "0" & Math.Abs(Decimal.Parse(drI("tb1_N0C083"))).ToString("000000000000") _
                             , "-" & Math.Abs(Decimal.Parse(drI("tb1_N0C083"))).ToString("000000000000"))

                    msg = msg & IIf(drI("tb1_N0C084") >= 0 _
                             , "0" & Math.Abs(Decimal.Parse(drI("tb1_N0C084"))).ToString("000000000000") _
                             , "-" & Math.Abs(Decimal.Parse(drI("tb1_N0C084"))).ToString("000000000000"))

                    msg = msg & IIf(drI("tb1_N0C085") >= 0 _
                             , "0" & Math.Abs(Decimal.Parse(drI("tb1_N0C085"))).ToString("000000000000") _
                             , "-" & Math.Abs(Decimal.Parse(drI("tb1_N0C085"))).ToString("000000000000"))

                    ' The positive branch here pads to 13 digits instead of prefixing "0"; below
                    ' 10^12 the result is the same, e.g. 50 gives "0000000000050".
                    msg = msg & IIf(drI("tb1_N0C086") >= 0 _
                             , Math.Abs(Decimal.Parse(drI("tb1_N0C086"))).ToString("0000000000000").ToString() _
                             , "-" & Math.Abs(Decimal.Parse(drI("tb1_N0C086"))).ToString("000000000000"))
                    '不足額対応
                    msg = msg & IIf(drI("tb1_N0C087") >= 0 _
                             , "0" & Math.Abs(Decimal.Parse(drI("tb1_N0C087"))).ToString("000000000000") _
                             , "-" & Math.Abs(Decimal.Parse(drI("tb1_N0C087"))).ToString("000000000000"))

                    '国保連独自
                    msg = msg & IIf(drI("tb1_N0C088") >= 0 _
                             , "0" & Math.Abs(Decimal.Parse(drI("tb1_N0C088"))).ToString("000000000000") _
                             , "-" & Math.Abs(Decimal.Parse(drI("tb1_N0C088"))).ToString("000000000000"))

                    '国保連独自
                    msg = msg & IIf(drI("tb1_N0C089") >= 0 _
                             , "0" & Math.Abs(Decimal.Parse(drI("tb1_N0C089"))).ToString("000000000000") _
                             , "-" & Math.Abs(Decimal.Parse(drI("tb1_N0C089"))).ToString("000000000000"))

                    '国保連独自
                    msg = msg & IIf(drI("tb1_N0C090") >= 0 _
                             , "0" & Math.Abs(Decimal.Parse(drI("tb1_N0C090"))).ToString("000000000000") _
                             , "-" & Math.Abs(Decimal.Parse(drI("tb1_N0C090"))).ToString("000000000000"))

                    '総括表項目用キーセット
                    If TUKI = Nothing Then '空白なら年度を利用
                        ' The four-digit calendar year comes from TUKI when present, otherwise
                        ' from NENDO, e.g. TUKI NULL and NENDO 2019-04-01 give "2019".
                        keys1(DCNT) = Nendo.ToString("yyyy")
                    Else
                        keys1(DCNT) = TUKI.ToString("yyyy")
                    End If

                    ' HCD 0 maps to "131", 999 to "132", 888 to "133" and any other insurer to
                    ' "231"; the nested IIf evaluates every branch.
                    keys2(DCNT) = IIf(drI("tb1_HCD") = 0, "131", IIf(drI("tb1_HCD") = 999, "132", IIf(drI("tb1_HCD") = 888, "133", "231")))
                    ' keys3 and keys4 repeat the padded prefecture and insurer codes from the
                    ' header, and keys5 holds the record type, so the summary keys match ary at
                    ' the same index.
                    keys3(DCNT) = Integer.Parse(drI("tb1_TCD")).ToString("00").ToString()
                    keys4(DCNT) = Integer.Parse(wkHCD).ToString("000").ToString()
                    keys5(DCNT) = "06"
                    ' Written last, so if an earlier step throws, this row's slot stays allocated
                    ' but empty, because the resize has already happened.
                    ary(DCNT) = msg

                Loop

            End If


        Catch ex As Exception
            ' The original exception is kept as InnerException; entries appended before the
            ' failing row stay in the shared arrays.
            Throw New Exception("DNCOS06 " & ex.Message, ex)
        Finally
            ' drI is still Nothing if ExecuteSql2 itself throws, which is why it is checked before
            ' disposing.
            If drI IsNot Nothing Then
                drI.Dispose()
            End If
        End Try

        ' Reached only when the loop finishes without an exception.
        DNCOS06 = True

    End Function

    ''' <summary>
    ''' Parses the code as a 64-bit integer with invariant culture and prints it back, so only an
    ''' optionally signed integer reaches the SQL and leading zeros drop, e.g. " 013" gives "13".
    ''' Empty or non-numeric input throws FormatException. These calls run while the query is built,
    ''' before Try, so that exception carries no "DNCOS06 " prefix.
    ''' </summary>
    Private Shared Function NCOS06CodeLiteral(ByVal code As String) As String
        Return Long.Parse(code, System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture) _
            .ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

End Class
End Namespace
