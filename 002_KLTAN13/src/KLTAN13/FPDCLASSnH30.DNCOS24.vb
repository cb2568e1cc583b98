' Builds fixed-width output records for a fiscal-year range and one prefecture code, optionally
' narrowed to one insurer code, by joining NENC04 with NENC0. Each row is appended to the
' class-level array ary at index DCNT, and its key parts go to keys1 to keys5 at the same index.
' The SQL is assembled as text: year bounds have their quotes doubled, and code arguments pass
' through DNCOS24CodeLiteral, which throws unless they are plain digits. Each record is a common
' header followed by fifteen signed 13-character amount fields. Option Strict Off lets reader
' values be added and compared as numbers through late binding.
Option Strict Off
Imports System.Data.Odbc

Imports System.Math

Namespace KLTAN13
Partial Public Class FPDCLASSnH30
    ''' <summary>
    ''' 各テーブルよりデータ出力仕様へフォーマットしてリターン
    ''' </summary>
    ''' <remarks>国保用</remarks>
    Public Function DNCOS24(ByVal g開始年度 As String, ByVal g終了年度 As String,
                           ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever returned a
        ' reader before a failure.
        Dim wrkr As OdbcDataReader = Nothing
        Dim wSQL As String = ""
        Dim sno As String = ""
        Dim wHCD As String

        ' The loop reads columns by these tb1_/tb2_ aliases, so renaming a column here needs the
        ' same change below. N0C346 and N0C347 come from NENC04, and N0C348 to N0C360 come from
        ' NENC0.
        wSQL = "select "
        wSQL &= " tb1.NENDO as tb1_NENDO"
        wSQL &= ",tb1.TCD as tb1_TCD"
        wSQL &= ",tb1.HCD as tb1_HCD"
        wSQL &= ",tb1.N0C346 as tb1_N0C346"
        wSQL &= ",tb1.N0C347 as tb1_N0C347"
        wSQL &= ",tb2.N0C348 as tb2_N0C348"
        wSQL &= ",tb2.N0C349 as tb2_N0C349"
        wSQL &= ",tb2.N0C350 as tb2_N0C350"
        wSQL &= ",tb2.N0C351 as tb2_N0C351"
        wSQL &= ",tb2.N0C352 as tb2_N0C352"
        wSQL &= ",tb2.N0C353 as tb2_N0C353"
        wSQL &= ",tb2.N0C354 as tb2_N0C354"
        wSQL &= ",tb2.N0C355 as tb2_N0C355"
        wSQL &= ",tb2.N0C356 as tb2_N0C356"
        wSQL &= ",tb2.N0C357 as tb2_N0C357"
        wSQL &= ",tb2.N0C358 as tb2_N0C358"
        wSQL &= ",tb2.N0C359 as tb2_N0C359"
        wSQL &= ",tb2.N0C360 as tb2_N0C360"

        wSQL &= ",tb1.TUKI As tb1_TUKI"
        wSQL &= " from NENC04 as tb1 "
        ' An inner join on prefecture, insurer and year drops NENC04 rows that have no matching
        ' NENC0 row.
        wSQL &= " inner join NENC0 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.NENDO =  tb2.NENDO"
        ' With an empty insurer code, every insurer of the prefecture is selected. The two
        ' branches differ only in the extra HCD condition of the second branch.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            wSQL &= " where "
            ' BETWEEN includes both bounds, and the years are compared as quoted strings. Doubling
            ' each quote keeps a quote in the input inside the literal.
            wSQL &= " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' "
            wSQL &= "  and  "
            ' The prefecture code is inserted unquoted as a numeric literal. A blank or non-digit
            ' value makes DNCOS24CodeLiteral throw before any query runs.
            wSQL &= " tb1.TCD=" & DNCOS24CodeLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
            '１）①当該集計年度～②当該時点報告マスタに登録されている都道府県
            wSQL &= " and  "
            ' Keeps only rows whose prefecture and insurer pair exists in 保険者マスタ.
            wSQL &= " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "

            '　　　の保険者コードが該当する都道府県Fpdデータを対象とする

            '２）①当該集計年度～②当該時点報告マスタに登録されている保険者
            wSQL &= " and  "
            ' The scalar subquery must yield N_FPD = 1. When 報告マスタ has no row for the pair, the
            ' comparison is with NULL and the row is excluded.
            wSQL &= " (select N_FPD from 報告マスタ where TCD=tb1.TCD  "
            wSQL &= " and  "
            wSQL &= " HCD=tb1.HCD)=1" '② 当該時点報告マスタに登録されている保険者
            '　　　が該当する都道府県のFpdデータを対象とする
            wSQL &= " and "
            ' Insurer codes 901 to 914 are excluded by literal string comparison.
            wSQL &= " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"

        Else
            wSQL &= " where "
            wSQL &= " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' "
            wSQL &= "  and  "
            wSQL &= " tb1.TCD=" & DNCOS24CodeLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
            wSQL &= "   and  "
            ' Restricts the result to the single requested insurer.
            wSQL &= " tb1.HCD=" & DNCOS24CodeLiteral(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)

            '１）①当該集計年度～②当該時点報告マスタに登録されている都道府県
            wSQL &= " and  "
            wSQL &= " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            '　　　の保険者コードが該当する都道府県Fpdデータを対象とする

            '２）①当該集計年度～②当該時点報告マスタに登録されている保険者
            wSQL &= " and  "
            wSQL &= " (select N_FPD from 報告マスタ where TCD=tb1.TCD  "
            wSQL &= " and  "
            wSQL &= " HCD=tb1.HCD)=1" '② 当該時点報告マスタに登録されている保険者
            '　　　が該当する都道府県のFpdデータを対象とする
            wSQL &= " and "
            ' The same exclusion applies even to an explicitly requested insurer, so requesting
            ' 905 returns no rows.
            wSQL &= " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' The result stays False until the loop has finished. On an exception the rethrow means no
        ' value is returned at all.
        DNCOS24 = False

        Try
            wrkr = db.ExecuteSql2(wSQL, -1)
            ''keyを得る
            If wrkr.HasRows() Then
                ''最初のレコードから計算開始
                Do Until wrkr.Read() = False
                    ' When TUKI is NULL, gTUKI keeps the default DateTime, which equals Nothing.
                    ' That default later selects NENDO as the key year.
                    Dim gTUKI As DateTime = New DateTime
                    If IsDBNull(wrkr("tb1_TUKI")) = False Then gTUKI = wrkr("tb1_TUKI")
                    ' NENDO is assigned to a DateTime, so the column value must convert to a date.
                    Dim g年度 As DateTime = wrkr("tb1_NENDO")
                    '上記から当該都道府県、保険者詳細を得る
                    wHCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & wrkr("tb1_TCD") & " and " & "HCD=" & wrkr("tb1_HCD"))      '旧保険者番号をリターン
                    ' A "0" from Refer is treated as meaning there is no old insurer code.
                    If wHCD = "0" Then wHCD = ""                                  '矯正

                    ' The record's insurer field and keys4 use the old code when one exists. The
                    ' DIV lookup and keys2 still use the current HCD.
                    Dim wsHCD As String = IIf(wHCD <> "", wHCD, wrkr("tb1_HCD"))
                    Dim wint As Integer

                    '------------------------------------------------------------------------------------------------
                    '次レコードへの処理設定
                    DCNT += 1
                    ' All seven arrays grow together to length DCNT + 1, and Preserve keeps
                    ' earlier entries. The same index therefore addresses a record and its keys.
                    ' keys0 is resized here but not written.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ''DNCOS00の内容
                    ''------------------------------------------------------------
                    sno = ""
                    ' Takes two characters starting at position 5 of GetWareki's result, so that
                    ' string must be at least seven characters long.
                    sno &= GetWareki(wrkr("tb1_NENDO")).Substring(5, 2)        '年度(平成29年度→29)

                    sno &= "0000"                                           'システムコード        
                    wint = Integer.Parse(wrkr("tb1_TCD"))
                    ' The field is padded to two digits, so 1 becomes "01" and 13 stays "13".
                    sno &= wint.ToString("00").ToString                '都道府県コード(01-47)
                    wint = Integer.Parse(wsHCD)
                    ' The field is padded to three digits, so 5 becomes "005". A value above 999
                    ' would widen the field and shift every later column.
                    sno &= wint.ToString("000").ToString               '保険者コード(0-999,888,999)
                    sno &= "C "                                             'データ区分)
                    sno &= "24"                                             'レコードコード)
                    sno &= "2"                                              'データ種類)
                    '----

                    sno &= DateTime.Today.ToString("yyMMdd").ToString    '伝送年月日(yymmdd)
                    sno &= "0000"                                           '伝送時刻(時分) 

                    ' For HCD 0, 888 or 999 the DIV field is fixed at "0". IIf evaluates both
                    ' branches, and Or does not short-circuit, so the Refer lookup still runs in
                    ' those cases.
                    Dim Fig1 As Boolean = (wrkr("tb1_HCD") = 0 Or wrkr("tb1_HCD") = 888 Or wrkr("tb1_HCD") = 999)
                    sno &= IIf(Fig1, "0", (Refer("保険者マスタ", "DIV", "TCD=" & wrkr("tb1_TCD") & " And " &
                                                "HCD" & "=" & wrkr("tb1_HCD")) + 0.0).ToString("0").ToString)
                    ' These 13 + 13 + 8 spaces of padding close the header.
                    sno &= "             "                    '予備
                    sno &= "             "                    '予備
                    sno &= "        "                         '予備

                    ''DNCOS00の内容ここまで
                    '------------------------------------------------------------
                    'DNCOS24の内容
                    '「4-10訪問看護ターミナルケア療養費の明細表」

                    '凡例1)訪問看護ターミナルケア療養費[現]
                    Dim Fig As Boolean = (wrkr("tb1_N0C346") + 0) >= 0
                    ' Each amount is a sign character followed by the absolute value padded to 12
                    ' digits, 13 characters in all. For example, 1234 becomes "0000000001234" and
                    ' -56 becomes "-000000000056". Fractions are rounded by the format, and a NULL
                    ' column fails the + 0 step.
                    sno &= IIf(Fig, "0" & Abs(Decimal.Parse(wrkr("tb1_N0C346") + 0)).ToString("000000000000"), "-" & Abs(Decimal.Parse(wrkr("tb1_N0C346") + 0)).ToString("000000000000"))

                    '凡例2)訪問看護ターミナルケア療養費費用額[現]
                    Fig = (wrkr("tb1_N0C347") + 0) >= 0
                    sno &= IIf(Fig, "0" & Abs(Decimal.Parse(wrkr("tb1_N0C347") + 0)).ToString("000000000000"), "-" & Abs(Decimal.Parse(wrkr("tb1_N0C347") + 0)).ToString("000000000000"))

                    '凡例3)再掲[現](訪問看護ステーション)ターミナルケア療養費数
                    Fig = (wrkr("tb2_N0C348") + 0) >= 0
                    ' From here through N0C360 the fields come from NENC0, using the same
                    ' sign-and-12-digit layout.
                    sno &= IIf(Fig, "0" & Abs(Decimal.Parse(wrkr("tb2_N0C348") + 0)).ToString("000000000000"), "-" & Abs(Decimal.Parse(wrkr("tb2_N0C348") + 0)).ToString("000000000000"))

                    '凡例4)再掲[現](訪問看護ステーション)ターミナルケア療養費費用額
                    Fig = (wrkr("tb2_N0C349") + 0) >= 0
                    sno &= IIf(Fig, "0" & Abs(Decimal.Parse(wrkr("tb2_N0C349") + 0)).ToString("000000000000"), "-" & Abs(Decimal.Parse(wrkr("tb2_N0C349") + 0)).ToString("000000000000"))

                    '凡例5)再掲[現](病院又は診療所)ターミナルケア療養費数
                    Fig = (wrkr("tb2_N0C350") + 0) >= 0
                    sno &= IIf(Fig, "0" & Abs(Decimal.Parse(wrkr("tb2_N0C350") + 0)).ToString("000000000000"), "-" & Abs(Decimal.Parse(wrkr("tb2_N0C350") + 0)).ToString("000000000000"))

                    '凡例6)再掲[現](病院又は診療所)ターミナルケア療養費費用額
                    Fig = (wrkr("tb2_N0C351") + 0) >= 0
                    sno &= IIf(Fig, "0" & Abs(Decimal.Parse(wrkr("tb2_N0C351") + 0)).ToString("000000000000"), "-" & Abs(Decimal.Parse(wrkr("tb2_N0C351") + 0)).ToString("000000000000"))

                    '凡例7)再掲[新](訪問看護従事者)ターミナルケア療養費数
                    Fig = (wrkr("tb2_N0C352") + 0) >= 0
                    sno &= IIf(Fig, "0" & Abs(Decimal.Parse(wrkr("tb2_N0C352") + 0)).ToString("000000000000"), "-" & Abs(Decimal.Parse(wrkr("tb2_N0C352") + 0)).ToString("000000000000"))

                    '凡例8)再掲[新](訪問看護従事者)ターミナルケア療養費費用額
                    Fig = (wrkr("tb2_N0C353") + 0) >= 0
                    sno &= IIf(Fig, "0" & Abs(Decimal.Parse(wrkr("tb2_N0C353") + 0)).ToString("000000000000"), "-" & Abs(Decimal.Parse(wrkr("tb2_N0C353") + 0)).ToString("000000000000"))

                    '凡例9)再掲[新](在宅医療事業所)ターミナルケア療養費数
                    Fig = (wrkr("tb2_N0C354") + 0) >= 0
                    sno &= IIf(Fig, "0" & Abs(Decimal.Parse(wrkr("tb2_N0C354") + 0)).ToString("000000000000"), "-" & Abs(Decimal.Parse(wrkr("tb2_N0C354") + 0)).ToString("000000000000"))

                    '凡例10)再掲[新](在宅医療事業所)ターミナルケア療養費費用額
                    Fig = (wrkr("tb2_N0C355") + 0) >= 0
                    sno &= IIf(Fig, "0" & Abs(Decimal.Parse(wrkr("tb2_N0C355") + 0)).ToString("000000000000"), "-" & Abs(Decimal.Parse(wrkr("tb2_N0C355") + 0)).ToString("000000000000"))

                    '凡例11)再掲[新](在宅医療事業所)訪問看護管理療養費数
                    Fig = (wrkr("tb2_N0C356") + 0) >= 0
                    sno &= IIf(Fig, "0" & Abs(Decimal.Parse(wrkr("tb2_N0C356") + 0)).ToString("000000000000"), "-" & Abs(Decimal.Parse(wrkr("tb2_N0C356") + 0)).ToString("000000000000"))

                    '凡例12)再掲[新](在宅医療事業所)訪問看護管理療養費費用額
                    Fig = (wrkr("tb2_N0C357") + 0) >= 0
                    sno &= IIf(Fig, "0" & Abs(Decimal.Parse(wrkr("tb2_N0C357") + 0)).ToString("000000000000"), "-" & Abs(Decimal.Parse(wrkr("tb2_N0C357") + 0)).ToString("000000000000"))

                    '凡例13)再掲[新](在宅時医学総合管理料)ターミナルケア療養費数
                    Fig = (wrkr("tb2_N0C358") + 0) >= 0
                    sno &= IIf(Fig, "0" & Abs(Decimal.Parse(wrkr("tb2_N0C358") + 0)).ToString("000000000000"), "-" & Abs(Decimal.Parse(wrkr("tb2_N0C358") + 0)).ToString("000000000000"))

                    '凡例14)再掲[新](在宅時医学総合管理料)ターミナルケア療養費数
                    Fig = (wrkr("tb2_N0C359") + 0) >= 0
                    sno &= IIf(Fig, "0" & Abs(Decimal.Parse(wrkr("tb2_N0C359") + 0)).ToString("000000000000"), "-" & Abs(Decimal.Parse(wrkr("tb2_N0C359") + 0)).ToString("000000000000"))

                    '凡例15)再掲[新](特別訪問看護指示)ターミナルケア療養費数
                    Fig = (wrkr("tb2_N0C360") + 0) >= 0
                    ' This is the last of the fifteen fields, so the record length is fixed unless
                    ' an amount exceeds 12 digits.
                    sno &= IIf(Fig, "0" & Abs(Decimal.Parse(wrkr("tb2_N0C360") + 0)).ToString("000000000000"), "-" & Abs(Decimal.Parse(wrkr("tb2_N0C360") + 0)).ToString("000000000000"))

                    'DNCOS24の内容ここまで
                    '------------------------------------------------------------

                    '当該レコードのキー内容を次のレコードの条件と比較する
                    If gTUKI = Nothing Then
                        ' The four-digit key year comes from the month column when it is present,
                        ' and from the fiscal year otherwise.
                        keys1(DCNT) = g年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = gTUKI.ToString("yyyy")
                    End If

                    '' フォーマット.xlsxの1行目("131";)と合わせる
                    keys2(DCNT) = IIf(wrkr("tb1_HCD") = 0, "131",
                                      IIf(wrkr("tb1_HCD") = 999, "132",
                                       IIf(wrkr("tb1_HCD") = 888, "133", "231")))

                    ' keys2 above maps the current HCD 0, 999 and 888 to "131", "132" and "133",
                    ' and every other HCD to "231". keys3 and keys4 repeat the record's prefecture
                    ' and insurer fields with the same padding.
                    wint = Integer.Parse(wrkr("tb1_TCD"))
                    keys3(DCNT) = wint.ToString("00").ToString
                    wint = Integer.Parse(wsHCD)
                    keys4(DCNT) = wint.ToString("000").ToString
                    ' A constant that matches the record code "24" written in the header.
                    keys5(DCNT) = "24"                                          '合計26

                    ' The record is stored last. If any step above throws, DCNT and the arrays
                    ' have already grown, and this index keeps its default entry.
                    ary(DCNT) = sno

                Loop
            End If
        Catch ex As Exception
            ' Prefixes the message with "DNCOS24" and keeps the original exception as
            ' InnerException.
            Throw New Exception("DNCOS24 " & ex.Message, ex)
        Finally
            If wrkr IsNot Nothing Then wrkr.Dispose()
        End Try

        ' Reached only without an exception. A query with no rows also returns True and leaves
        ' DCNT and the arrays unchanged.
        DNCOS24 = True                                                      '処理完了
    End Function

    ''' <summary>
    ''' 数字のみのコード値をSQLの数値リテラルとしてリターン
    ''' </summary>
    Private Shared Function DNCOS24CodeLiteral(ByVal value As String) As String
        ' Nothing is treated as an empty string, and surrounding spaces are trimmed.
        Dim s As String = If(value, "").Trim()
        Dim n As Long
        ' NumberStyles.None accepts digits only, with no sign, inner spaces or separators. An
        ' empty string fails, and so do digits beyond the Long range. The trimmed text is returned
        ' rather than n, so "013" stays "013", which SQL reads as the number 13.
        If Not Long.TryParse(s, Globalization.NumberStyles.None, Globalization.CultureInfo.InvariantCulture, n) Then
            Throw New ArgumentException("DNCOS24 invalid code: " & s)
        End If
        Return s
    End Function

End Class
End Namespace
