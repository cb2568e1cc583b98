' Builds fixed-width records for statistic table 24 from NENB県 rows and appends them, with their
' sort keys, to the class's shared arrays. The query selects rows for a range of years and one
' prefecture, and optionally one insurer. It keeps only insurers that appear in 保険者マスタ and whose
' 報告マスタ entry has N_FPD=1. For each row read, the shared counter DCNT is incremented, ary and
' keys0 to keys5 grow together, and one 256-character line plus keys1 to keys5 are stored at that
' index. Earlier entries in the arrays are kept, so successive calls add to the same record set.
Imports System.Data.Odbc
Imports System.DateTime
Imports System.Security.Cryptography

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    'NEnB県の作成
    Function DNBOSK24(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim RTN As Boolean
        Dim RS As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim setlin As String = ""
        sql = "select "
        sql += " tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TCD as tb1_TCD"

        sql += ",tb1.N0B346 as tb1_N0B346"
        sql += ",tb1.N0B347 as tb1_N0B347"
        sql += ",tb1.N0B348 as tb1_N0B348"
        sql += ",tb1.N0B349 as tb1_N0B349"
        sql += ",tb1.N0B350 as tb1_N0B350"
        sql += ",tb1.N0B351 as tb1_N0B351"
        sql += ",tb1.N0B352 as tb1_N0B352"
        sql += ",tb1.N0B353 as tb1_N0B353"
        sql += ",tb1.N0B354 as tb1_N0B354"
        sql += ",tb1.N0B355 as tb1_N0B355"
        sql += ",tb1.N0B356 as tb1_N0B356"
        sql += ",tb1.N0B357 as tb1_N0B357"
        sql += ",tb1.N0B358 as tb1_N0B358"
        sql += ",tb1.N0B359 as tb1_N0B359"
        sql += ",tb1.N0B360 as tb1_N0B360"

        sql += ",tb1.TUKI As tb1_TUKI"

        sql += " from NENB県 as tb1 "
        ' An empty insurer number selects every qualifying insurer in the prefecture. Any other
        ' value adds a tb1.HCD condition; apart from that, the two WHERE clauses are identical.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql += " where "
            ' The year bounds are inserted as quoted literals with each apostrophe doubled, and
            ' BETWEEN includes both ends of the range.
            sql += " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' "
            sql += "  and "
            ' Only the digit characters of the prefecture number are kept, and they are inserted
            ' unquoted, so " 13" and "13a" both become 13.
            sql += "  tb1.TCD=" & New String(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString().Where(Function(c) c >= "0"c AndAlso c <= "9"c).ToArray())
            sql += " and  "
            sql += " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)" ' 保険者別
            sql += "  and "
            ' The scalar subquery must return exactly 1 for the row's TCD/HCD pair. If there is no
            ' 報告マスタ row, it yields NULL and the row is dropped.
            sql += "  (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
        Else
            sql += " where "
            sql += " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' "
            sql += "  and "
            sql += "  tb1.TCD=" & New String(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString().Where(Function(c) c >= "0"c AndAlso c <= "9"c).ToArray())
            sql += "   and "
            ' The insurer number gets the same digits-only filtering as the prefecture number.
            sql += "  tb1.HCD=" & New String(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString().Where(Function(c) c >= "0"c AndAlso c <= "9"c).ToArray())
            sql += " and  "
            sql += " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)" ' 保険者別
            sql += "  and "
            sql += "  (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 "
        End If

        ' RTN becomes True only after the Try block, and any error is rethrown instead. So
        ' whenever the function returns, it returns True, including when no rows match.
        RTN = False

        Try
            RS = db.ExecuteSql2(sql, -1)
            If RS.HasRows Then

                ' Rows are taken in whatever order the database returns them, since the query has
                ' no ORDER BY.
                Do While RS.Read()
                    ' T and NEND are read from each row, so every record from this call gets its
                    ' own row's keys1 year.
                    Dim T As Date = New Date()
                    ' A null TUKI leaves T at the default Date value, which is what the T =
                    ' Nothing test further down detects.
                    If IsDBNull(RS.Item("tb1_TUKI")) = False Then
                        '更新日付
                        T = RS.Item("tb1_TUKI")
                    End If
                    Dim NEND As Date = RS.Item("tb1_NENDO") '年度を取込

                    Dim ShokiVal As String

                    '0データで追加のため、小分類は指定なし
                    ShokiVal = "777"

                    ' DCNT is shared across calls. Incrementing it before use puts this row at the
                    ' new top index, and the arrays grow by one element per row. keys0 is resized
                    ' here but never assigned.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    '###################################################
                    '1. ファイル通番
                    setlin = ""
                    '--YY
                    setlin += GetWareki(RS.Item("tb1_NENDO")).Substring(5, 2)

                    '--MM
                    setlin += "0000"

                    '--CC
                    setlin += Integer.Parse(RS.Item("tb1_TCD")).ToString("00").ToString()

                    '2 小分類
                    setlin += ShokiVal

                    '3 衛生区分コード
                    setlin += "B "

                    '4 統計表番号
                    setlin += "24"

                    '5 地域区分コード（衛生）
                    setlin += "2"

                    '6 更新年月日
                    setlin += DateTime.Today.ToString("yyMMdd").ToString()

                    '7 会計識別コード
                    setlin += "0000"

                    '8 空読み込み
                    setlin += "0"

                    '9 予備（ユーザー使用欄）
                    setlin += New String(" ", 13)

                    '10 空読み込み
                    setlin += New String(" ", 13)

                    '11 予備（自由使用欄）
                    setlin += New String(" ", 8)

                    '12 405 B040_1 国民健康保険被保険者数
                    setlin += If(RS.Item("tb1_N0B346") >= 0, ("0" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0B346"))).ToString("000000000000")), ("-" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0B346"))).ToString("000000000000")))

                    '13 406 B040_2 国民健康保険_療養諸費_一般被保険者数
                    setlin += If(RS.Item("tb1_N0B347") >= 0, ("0" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0B347"))).ToString("000000000000")), ("-" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0B347"))).ToString("000000000000")))

                    '14 407 B040_3 国民健康保険_療養諸費_一般被扶養者数
                    setlin += If(RS.Item("tb1_N0B348") >= 0, ("0" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0B348"))).ToString("000000000000")), ("-" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0B348"))).ToString("000000000000")))

                    '15 408 B040_4 国民健康保険_療養諸費_退職被保険者及び退職被扶養者数
                    setlin += If(RS.Item("tb1_N0B349") >= 0, ("0" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0B349"))).ToString("000000000000")), ("-" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0B349"))).ToString("000000000000")))

                    '16 409 B040_5 国民健康保険_療養諸費_小計
                    setlin += If(RS.Item("tb1_N0B350") >= 0, ("0" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0B350"))).ToString("000000000000")), ("-" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0B350"))).ToString("000000000000")))

                    '17 410 B040_6 国民健康保険_老人医療費_一般被保険者数
                    setlin += If(RS.Item("tb1_N0B351") >= 0, ("0" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0B351"))).ToString("000000000000")), ("-" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0B351"))).ToString("000000000000")))

                    '18 411 B040_7 国民健康保険_老人医療費_一般被扶養者数
                    setlin += If(RS.Item("tb1_N0B352") >= 0, ("0" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0B352"))).ToString("000000000000")), ("-" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0B352"))).ToString("000000000000")))

                    '19 412 B040_8 国民健康保険_老人医療費_退職被保険者及び退職被扶養者数
                    setlin += If(RS.Item("tb1_N0B353") >= 0, ("0" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0B353"))).ToString("000000000000")), ("-" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0B353"))).ToString("000000000000")))

                    '20 413 B040_9 国民健康保険_老人医療費_小計
                    setlin += If(RS.Item("tb1_N0B354") >= 0, ("0" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0B354"))).ToString("000000000000")), ("-" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0B354"))).ToString("000000000000")))

                    '21 414 B040_10 国民健康保険_その他被保険者数
                    setlin += If(RS.Item("tb1_N0B355") >= 0, ("0" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0B355"))).ToString("000000000000")), ("-" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0B355"))).ToString("000000000000")))

                    '22 415 B040_11 国民健康保険_総件数_件数
                    setlin += If(RS.Item("tb1_N0B356") >= 0, ("0" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0B356"))).ToString("000000000000")), ("-" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0B356"))).ToString("000000000000")))

                    '23 416 B040_12 国民健康保険_総件数_日数
                    setlin += If(RS.Item("tb1_N0B357") >= 0, ("0" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0B357"))).ToString("000000000000")), ("-" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0B357"))).ToString("000000000000")))

                    '24 417 B040_13 国民健康保険_総療養費_療養費
                    setlin += If(RS.Item("tb1_N0B358") >= 0, ("0" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0B358"))).ToString("000000000000")), ("-" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0B358"))).ToString("000000000000")))

                    '25 418 B040_14 国民健康保険_総療養費_1日当たり費用額
                    setlin += If(RS.Item("tb1_N0B359") >= 0, ("0" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0B359"))).ToString("000000000000")), ("-" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0B359"))).ToString("000000000000")))

                    '26 419 B040_15 国民健康保険_総療養費_受診延人員
                    setlin += If(RS.Item("tb1_N0B360") >= 0, ("0" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0B360"))).ToString("000000000000")), ("-" & Math.Abs(Decimal.Parse(RS.Item("tb1_N0B360"))).ToString("000000000000")))


                    ' When T is still the default, the year falls back to NENDO. For example, a
                    ' null TUKI makes keys1 the NENDO value formatted as "yyyy"; otherwise TUKI's
                    ' year is used.
                    If T = Nothing Then
                        keys1(DCNT) = NEND.ToString("yyyy") '年度
                    Else
                        keys1(DCNT) = T.ToString("yyyy") '年度
                    End If
                    keys2(DCNT) = "124" '統計表番号
                    ' This is the same two-digit prefecture code written in the record header: 1
                    ' becomes "01" and 13 stays "13".
                    keys3(DCNT) = Integer.Parse(RS.Item("tb1_TCD")).ToString("00").ToString() '都道府県コード2
                    ' Parsing ShokiVal "777" and formatting it with "000" yields "777" again.
                    keys4(DCNT) = Integer.Parse(ShokiVal).ToString("000").ToString() '小分類
                    keys5(DCNT) = "24" '帳票番号
                    ' The line starts with a 61-character header. It holds the year code (2),
                    ' "0000", the prefecture (2), the 小分類 (3), "B ", "24", "2", today's date as
                    ' yyMMdd (6), "0000", "0", and then 13, 13 and 8 spaces. Fifteen 13-character
                    ' values follow, for 256 characters in all. Each value is a sign character
                    ' ("0" when non-negative, "-" when negative) followed by the absolute value in
                    ' 12 zero-padded digits: 1234 gives "0000000001234" and -5 gives
                    ' "-000000000005". A value with more than 12 integer digits widens its field
                    ' and shifts every later column.
                    ary(DCNT) = setlin
                Loop

            End If
        Catch ex As Exception
            ' The new message is prefixed with the function name, and the original exception is
            ' kept as the inner exception.
            Throw New Exception("DNBOSK24 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether or not reading succeeded.
            If RS IsNot Nothing Then
                RS.Dispose()
            End If
        End Try
        RTN = True
        Return RTN '終了
    End Function

End Class
End Namespace
