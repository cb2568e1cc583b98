' Builds one fixed-width text record per row of a query that joins GETUC0 with GETUC02 by
' prefecture code, insurer code and month. Rows are filtered by an inclusive month range, a
' prefecture code and an optional insurer code, and must also pass checks against 保険者マスタ and
' 報告マスタ. Each record and its sort keys are appended to the class-level arrays ary and keys0 to
' keys5 at index DCNT, which the method increments, so earlier entries from other calls are kept.
' NumericLiteral checks the numeric codes before they are concatenated into the SQL text.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSg

    '給付統計表明細データの作成(FPDCOSK12)
    Public Function DGCOS12(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' Starts as Nothing so the Finally block can tell whether a reader was ever returned when
        ' ExecuteSql2 throws.
        Dim DR As OdbcDataReader = Nothing
        Dim SQLtxt As String = ""
        Dim cTXTstr As String = ""

        'SELECT文設定
        SQLtxt = "select "
        ' Every column is aliased with its table prefix, and the loop below reads values only by
        ' these aliases.
        SQLtxt += " tb1.NENDO as tb1_NENDO"
        SQLtxt += ",tb1.TUKI as tb1_TUKI"
        SQLtxt += ",tb1.TCD as tb1_TCD"
        SQLtxt += ",tb1.HCD as tb1_HCD"
        SQLtxt += ",tb1.G0C166 as tb1_G0C166"
        SQLtxt += ",tb1.G0C167 as tb1_G0C167"
        SQLtxt += ",tb1.G0C168 as tb1_G0C168"
        SQLtxt += ",tb1.G0C169 as tb1_G0C169"
        SQLtxt += ",tb1.G0C170 as tb1_G0C170"
        SQLtxt += ",tb1.G0C171 as tb1_G0C171"
        SQLtxt += ",tb1.G0C172 as tb1_G0C172"
        SQLtxt += ",tb1.G0C173 as tb1_G0C173"
        SQLtxt += ",tb1.G0C174 as tb1_G0C174"
        SQLtxt += ",tb1.G0C175 as tb1_G0C175"
        SQLtxt += ",tb1.G0C176 as tb1_G0C176"
        SQLtxt += ",tb1.G0C177 as tb1_G0C177"
        SQLtxt += ",tb2.G0C180 as tb2_G0C180"
        SQLtxt += " from GETUC0 as tb1 "
        ' Because this is an inner join, a GETUC0 row with no GETUC02 row for the same TCD, HCD
        ' and TUKI produces no record.
        SQLtxt += " inner join GETUC02 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.TUKI =  tb2.TUKI"
        ' An empty insurer code selects every insurer in the prefecture; otherwise only that HCD
        ' is selected. Both branches also keep only insurers that exist in 保険者マスタ, have G_FPD = 1
        ' in 報告マスタ, and are not 901 to 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' The month bounds are quoted literals with embedded single quotes doubled. The
            ' prefecture code is inserted unquoted, so NumericLiteral must accept it first or an
            ' ArgumentException is thrown before any query runs.
            SQLtxt += " where " _
                        & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " _
                        & "  and " _
                        & "  tb1.TCD=" & NumericLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & "" _
                        & " and " _
                        & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                        & " and " _
                        & "  (select G_FPD from 報告マスタ where " _
                        & " TCD=tb1.TCD  " _
                        & " and " _
                        & "  HCD=tb1.HCD)=1 " _
                        & "and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Same as the other branch, plus an unquoted insurer code, which is also validated by
            ' NumericLiteral.
            SQLtxt += " where " _
                       & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " _
                       & "  and " _
                       & "  tb1.TCD=" & NumericLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " " _
                       & "  and " _
                       & "  tb1.HCD=" & NumericLiteral(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & "" _
                       & " and " _
                       & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                       & " and " _
                       & "  (select G_FPD from 報告マスタ where " _
                       & " TCD=tb1.TCD  " _
                       & " and " _
                       & "  HCD=tb1.HCD)=1 " _
                       & "and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        'SQLSELECT実行
        DGCOS12 = False
        ' Any exception in the loop is rethrown wrapped, with "DGCOS12 " prefixed to the message,
        ' so the caller either gets True or an exception.
        Try
            ' Executes the built SQL text; the reader is disposed in Finally.
            DR = db.ExecuteSql2(SQLtxt)
            If DR.HasRows = True Then
                ' Reads rows until Read returns False; the HasRows test above skips the loop for
                ' an empty result.
                Do Until DR.Read <> True
                    ' TUKI and NENDO are converted implicitly to Date; a value that cannot convert
                    ' throws and aborts the whole call.
                    Dim wCYMD1 As Date = DR("tb1_TUKI")
                    Dim wCYMD2 As Date = DR("tb1_NENDO")
                    ' Looks up the insurer's OLDHCD; a result of "0" is treated the same as having
                    ' no old number.
                    Dim wsyo As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & DR("tb1_TCD") & " and " & "HCD=" & DR("tb1_HCD"))
                    If wsyo = "0" Then
                        wsyo = ""
                    End If
                    ' Uses the old insurer number when one exists, otherwise the current HCD. The
                    ' same value feeds both the record and keys4.
                    Dim wsyor As String = IIf(wsyo <> "", wsyo, DR("tb1_HCD"))
                    ' The counter is incremented before the arrays are resized, so the row lands
                    ' at the new last index. For example, DCNT 4 becomes 5, every array is resized
                    ' to indices 0 to 5, and this row is written at 5.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' Cleared for each row so fields are never carried over from the previous
                    ' record.
                    cTXTstr = ""
                    'NO1(1～4)起票年月② 1カット目を含めた期間とする(2桁+4桁)
                    ''''2015/10/15 起票年月は2桁(年度)+4桁(年月)とする''''
                    cTXTstr += GetWareki(DR("tb1_NENDO")).Substring(5, 2)
                    ' Takes four characters starting at position 5 of GetWarekiYM for TUKI.
                    cTXTstr += GetWarekiYM(DR("tb1_TUKI")).Substring(5, 4)

                    'NO2保険者番号（ﾄﾞｳﾌｹﾝ＋ケンバンゴウ）（5～11）
                    cTXTstr += Integer.Parse(DR("tb1_TCD")).ToString("00").ToString()
                    ' Both codes must parse as integers. They are zero-padded to 2 and 3 digits,
                    ' so TCD 7 and insurer 12 give "07012".
                    cTXTstr += Integer.Parse(wsyor).ToString("000").ToString()
                    'NO3 被保険者枝番（12）
                    cTXTstr += "C "
                    'NO4審査年月区分（インデックス）（13～14）
                    cTXTstr += "12"
                    'NO5処理区分（15）
                    cTXTstr += "1"
                    'NO6処理年月日（16～21）
                    cTXTstr += Date.Today.ToString("yyMMdd").ToString()
                    'NO7請求年月（22～25）

                    cTXTstr += IIf(wCYMD1.ToString("yyyyMMdd").ToString >= "20020601" And (DR("tb1_HCD") >= 1 And DR("tb1_HCD") <= 299 Or DR("tb1_HCD") = 999), GetWarekiYM(HIdukeWA(DR("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(DR("tb1_TUKI"), -2, "M")).Substring(5, 4))
                    'NO8負担区分（26～28）
                    cTXTstr += IIf(DR("tb1_HCD") >= "001" And DR("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & DR("tb1_TCD") & " and " & "HCD" & "=" & DR("tb1_HCD")), " ")
                    'NO9(1～2)資格負担区分（30～31）
                    cTXTstr += "             "
                    'NO10（1～4）等級区分、支給率（32～37）
                    cTXTstr += "             "
                    'NO11（1～8）医療給付事由（38～56）
                    cTXTstr += "        "
                    'NO12見出しＮＯ１２　会計審査年月同月分　計　件数、金額
                    '件数
                    cTXTstr += If(wCYMD1.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(DR("tb1_G0C166") >= 0, "0" & Math.Abs(Decimal.Parse(DR("tb1_G0C166"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(DR("tb1_G0C166"))).ToString("000000000000").ToString))
                    '金額
                    cTXTstr += IIf(DR("tb1_G0C167") >= 0, "0" & Math.Abs(Decimal.Parse(DR("tb1_G0C167"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(DR("tb1_G0C167"))).ToString("000000000000").ToString)
                    'NO13医療給付事由関連（1～4）
                    cTXTstr += IIf(DR("tb1_G0C168") >= 0, "0" & Math.Abs(Decimal.Parse(DR("tb1_G0C168"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(DR("tb1_G0C168"))).ToString("000000000000").ToString)
                    'NO14見出しＮＯ14　 前月審査分の会計審査年月同月分　計　件数、金額
                    '件数
                    '2002.12.01支出年月号改正-仕様変更
                    '20100113訂正４
                    cTXTstr += If(wCYMD1.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(DR("tb1_G0C169") >= 0, "0" & Math.Abs(Decimal.Parse(DR("tb1_G0C169"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(DR("tb1_G0C169"))).ToString("000000000000").ToString))
                    '金額
                    cTXTstr += IIf(DR("tb1_G0C170") >= 0, "0" & Math.Abs(Decimal.Parse(DR("tb1_G0C170"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(DR("tb1_G0C170"))).ToString("000000000000").ToString)
                    'NO15医療給付事由関連（1～4）
                    cTXTstr += IIf(DR("tb1_G0C171") >= 0, "0" & Math.Abs(Decimal.Parse(DR("tb1_G0C171"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(DR("tb1_G0C171"))).ToString("000000000000").ToString)
                    'NO16見出しＮＯ1６　会計審査年月同月分　計　件数、金額
                    '件数
                    '2002.12.01支出年月号改正-仕様変更
                    '20100113訂正４
                    cTXTstr += IIf(DR("tb1_G0C172") >= 0, "0" & Math.Abs(Decimal.Parse(DR("tb1_G0C172"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(DR("tb1_G0C172"))).ToString("000000000000").ToString)
                    '金額
                    cTXTstr += If(wCYMD1.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(DR("tb1_G0C173") >= 0, "0" & Math.Abs(Decimal.Parse(DR("tb1_G0C173"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(DR("tb1_G0C173"))).ToString("000000000000").ToString))
                    'NO17医療給付事由関連（1～4）
                    cTXTstr += IIf(DR("tb1_G0C174") >= 0, "0" & Math.Abs(Decimal.Parse(DR("tb1_G0C174"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(DR("tb1_G0C174"))).ToString("000000000000").ToString)
                    'NO18見出しNo18  支払の年月以降の支出年月分　計　件数、金額
                    '件数
                    '支払の年月以降の支出年月分件数

                    cTXTstr += IIf(DR("tb1_G0C175") >= 0, "0" & Math.Abs(Decimal.Parse(DR("tb1_G0C175"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(DR("tb1_G0C175"))).ToString("000000000000").ToString)
                    '金額
                    cTXTstr += If(wCYMD1.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(DR("tb1_G0C176") >= 0, "0" & Math.Abs(Decimal.Parse(DR("tb1_G0C176"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(DR("tb1_G0C176"))).ToString("000000000000").ToString))
                    'NO19医療給付事由関連（1～4）
                    cTXTstr += IIf(DR("tb1_G0C177") >= 0, "0" & Math.Abs(Decimal.Parse(DR("tb1_G0C177"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(DR("tb1_G0C177"))).ToString("000000000000").ToString)
                    'NO20見出しNo20 計　件数、金額
                    '件数　設定なし
                    cTXTstr += "0000000000000"
                    '金額
                    cTXTstr += "0000000000000"
                    'NO21医療給付事由関連（1～4）
                    cTXTstr += IIf(DR("tb2_G0C180") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(DR("tb2_G0C180") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(DR("tb2_G0C180") + 0)).ToString("000000000000").ToString)
                    If IsDBNull(wCYMD1) Then
                        keys1(DCNT) = wCYMD2.ToString("yyyy")
                    Else
                        keys1(DCNT) = wCYMD1.ToString("yyyy")
                    End If
                    ' Classifies by HCD: 0 gives "2C1", 999 gives "2C2", 888 gives "2C3", and any
                    ' other code gives "2C4".
                    keys2(DCNT) = IIf(DR("tb1_HCD") = 0, "2C1", IIf(DR("tb1_HCD") = 999, "2C2", IIf(DR("tb1_HCD") = 888, "2C3", "2C4")))
                    ' Uses the same padding as the record, so keys3 and keys4 match record
                    ' characters 5 to 9.
                    keys3(DCNT) = Integer.Parse(DR("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(wsyor).ToString("000").ToString
                    ' Matches the constant "12" written into the record's index field.
                    keys5(DCNT) = "12"
                    ' The record text shares its index with keys1 to keys5, so each record can be
                    ' found through its keys.
                    ary(DCNT) = cTXTstr
                Loop
            End If

        Catch ex As Exception
            '異常時の処理
            Throw New Exception("DGCOS12 " & ex.Message, ex)

        Finally
            ' Runs on success and on error, releasing the reader whether or not the loop
            ' completed.
            If DR IsNot Nothing Then
                ' Disposing the reader here keeps it from staying open when the wrapped exception
                ' propagates.
                DR.Dispose()               '追加
            End If
        End Try
        ' Reached only when no exception occurred. It is True even when the query returned no rows
        ' and nothing was appended.
        DGCOS12 = True                '正常処理終了(ON = True)
    End Function

    '数値リテラルとして使用する番号の確認
    Private Shared Function NumericLiteral(ByVal value As String) As String
        ' Nothing is treated as an empty string, and surrounding spaces are removed before
        ' checking.
        Dim s As String = If(value, "").Trim()
        ' An empty or blank code is rejected rather than producing SQL such as "TCD=" with no
        ' value.
        If s = "" Then
            Throw New ArgumentException("DGCOS12 invalid number: " & s)
        End If
        ' Every character must be an ASCII digit, so inputs such as "-1", "1.5" or "12a" are
        ' rejected and nothing but digits reaches the SQL text.
        For Each c As Char In s
            If c < "0"c OrElse c > "9"c Then
                Throw New ArgumentException("DGCOS12 invalid number: " & s)
            End If
        Next
        ' Returns the trimmed digits unquoted, with leading zeros kept; for example " 013 "
        ' becomes 013 in the query.
        Return s
    End Function

End Class
End Namespace
