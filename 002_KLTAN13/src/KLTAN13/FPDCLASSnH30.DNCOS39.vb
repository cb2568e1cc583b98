' Reads yearly rows from NENC05 joined to NENC02 for one TCD and a NENDO range, optionally
' narrowed to one HCD, and turns each row into one fixed-width text record. Each record is
' appended to the class-level arrays ary and keys1–keys5 at index DCNT, which is shared and only
' ever grows, so repeated calls keep adding rows. The keys hold the year, a code chosen from HCD,
' the padded TCD and insurer number, and the constant "39". Option Strict Off is needed here
' because reader.Item values are compared and added to 0 through late binding.
Option Strict Off
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    '***********************************
    '　給付－好酸球性副鼻腔炎
    '***********************************
    Public Function DNCOS39(g開始年度 As String, g終了年度 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' Declared outside the Try so that the Finally block can dispose it.
        Dim reader As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim buf As String = ""
        ' Columns N0C571–N0C580 come from tb1 and N0C581–N0C585 from tb2. TUKI is read only to
        ' pick the year key.
        sql = "select "
        sql += " tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.N0C571 as tb1_N0C571"
        sql += ",tb1.N0C572 as tb1_N0C572"
        sql += ",tb1.N0C573 as tb1_N0C573"
        sql += ",tb1.N0C574 as tb1_N0C574"
        sql += ",tb1.N0C575 as tb1_N0C575"
        sql += ",tb1.N0C576 as tb1_N0C576"
        sql += ",tb1.N0C577 as tb1_N0C577"
        sql += ",tb1.N0C578 as tb1_N0C578"
        sql += ",tb1.N0C579 as tb1_N0C579"
        sql += ",tb1.N0C580 as tb1_N0C580"
        sql += ",tb2.N0C581 as tb2_N0C581"
        sql += ",tb2.N0C582 as tb2_N0C582"
        sql += ",tb2.N0C583 as tb2_N0C583"
        sql += ",tb2.N0C584 as tb2_N0C584"
        sql += ",tb2.N0C585 as tb2_N0C585"
        sql += ",tb1.TUKI As tb1_TUKI"
        sql += " from NENC05 as tb1 "
        ' The join needs TCD, HCD and NENDO to match, so a row missing from either table is
        ' dropped.
        sql += " inner join NENC02 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.NENDO =  tb2.NENDO"

        ' An empty insurer string selects every insurer in the prefecture. Both branches require a
        ' 保険者マスタ row and N_FPD = 1, and they exclude HCD 901–914. A pair with no 報告マスタ row
        ' compares NULL to 1 and is filtered out.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            '全件出力
            sql += " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                & "  and " _
                & "  tb1.TCD=" & DNCOS39ToSqlIntegerLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " " _
                & "and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and " _
                & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                & " and " _
                & "  HCD=tb1.HCD)=1 and " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' " _
                & "and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' " _
                & "and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            '指定保険者のみ
            sql += " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                & "  and " _
                & "  tb1.TCD=" & DNCOS39ToSqlIntegerLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " " _
                & "  and " _
                & "  tb1.HCD=" & DNCOS39ToSqlIntegerLiteral(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " " _
                & "and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and " _
                & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                & " and " _
                & "  HCD=tb1.HCD)=1 and " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' " _
                & "and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' " _
                & "and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        ' A caller sees either True or an exception, because failures leave through the rethrow in
        ' the Catch.
        DNCOS39 = False
        Try

            reader = db.ExecuteSql2(sql, -1)

            ' With no rows the loop is skipped, the arrays and DCNT stay unchanged, and the
            ' function still returns True.
            If reader.HasRows Then
                While reader.Read
                    ' Stays at the default Date when TUKI is NULL; the year key later tests for
                    ' exactly that value.
                    Dim nendo_ As Date = New Date
                    If Not IsDBNull(reader.Item("tb1_TUKI")) Then
                        nendo_ = CType(reader.Item("tb1_TUKI"), Date)
                    End If
                    ' A NULL NENDO fails this cast, and the error surfaces through the Catch.
                    Dim A_NENDO As Date = CType(reader.Item("tb1_NENDO"), Date)
                    '旧保険者番号
                    Dim OLDHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & reader.Item("tb1_TCD") & " and " & "HCD=" & reader.Item("tb1_HCD"))
                    ' A stored "0" counts as no old number. For example, with OLDHCD "0" and HCD
                    ' 12, HCD4 becomes 12 and is later written as "012".
                    If OLDHCD = "0" Then
                        OLDHCD = ""
                    End If
                    Dim HCD4 As String
                    HCD4 = IIf(OLDHCD <> "", OLDHCD, reader.Item("tb1_HCD"))

                    ' DCNT is incremented before the resize, so the new row goes at index DCNT and
                    ' earlier entries are kept. keys0 is resized but never assigned here.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)   'データ
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT) '施術年月
                    ReDim Preserve keys2(DCNT) '入外
                    ReDim Preserve keys3(DCNT) '県コード
                    ReDim Preserve keys4(DCNT) '保険者番号
                    ReDim Preserve keys5(DCNT) '給付コード

                    '１レコード目ヘッダー
                    buf = ""
                    ' Takes two characters starting at index 5 of the GetWareki result, which
                    ' throws if that string is shorter than seven characters.
                    buf &= GetWareki(reader.Item("tb1_NENDO")).Substring(5, 2)
                    buf &= "0000"
                    ' Pads to at least two digits; a code above 99 yields more characters and
                    ' shifts every later field.
                    buf &= Integer.Parse(reader.Item("tb1_TCD")).ToString("00").ToString  '2keta
                    buf &= Integer.Parse(HCD4).ToString("000").ToString     '3keta
                    buf &= "C "
                    buf &= "39"
                    buf &= "2"    '２固定
                    ' The header embeds today's date, so the same data produces different text on
                    ' different run days.
                    buf &= Date.Today.ToString("yyMMdd").ToString
                    buf &= "0000"


                    '２レコード目以降
                    buf &= IIf(reader.Item("tb1_HCD") = 0 Or reader.Item("tb1_HCD") = 888 Or reader.Item("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & reader.Item("tb1_TCD") & " And " & "HCD" & "=" & reader.Item("tb1_HCD")) + 0).ToString("0").ToString)        '導入区分:開発中 '0or32文字記載(0固定)

                    ' These three fields are written as fixed runs of spaces, whatever the row
                    ' holds.
                    buf &= "             "  '件数：13文字記載(0固定)
                    buf &= "             "  '診療実日数：13文字記載(0固定)
                    buf &= "        "  '医療費：9文字記載(0固定)
                    '（２行目）
                    buf &= IIf((reader.Item("tb1_N0C571") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0C571") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0C571") + 0)).ToString("000000000000"))  '1区分目：環境整備医療/件数：13文字記載
                    ' Each amount is a sign character, "0" when zero or positive and "-" when
                    ' negative, followed by the absolute value padded to 12 digits. For example,
                    ' -345 becomes "-000000000345" and 1200 becomes "0000000001200". A value of
                    ' 10^12 or more gets longer and breaks the fixed width.
                    buf &= IIf((reader.Item("tb1_N0C572") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0C572") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0C572") + 0)).ToString("000000000000"))  '1区分目：環境整備医療/日数：13文字記載
                    buf &= IIf((reader.Item("tb1_N0C573") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0C573") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0C573") + 0)).ToString("000000000000"))  '1区分目：環境整備医療/決定点数：13文字記載
                    buf &= IIf((reader.Item("tb1_N0C574") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0C574") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0C574") + 0)).ToString("000000000000"))  '1区分目：環境整備医療/決定額：13文字記載
                    buf &= IIf((reader.Item("tb1_N0C575") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0C575") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0C575") + 0)).ToString("000000000000"))  '1区分目：薬物療法/件数：13文字記載
                    buf &= IIf((reader.Item("tb1_N0C576") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0C576") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0C576") + 0)).ToString("000000000000"))  '1区分目：薬物療法/日数：13文字記載
                    buf &= IIf((reader.Item("tb1_N0C577") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0C577") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0C577") + 0)).ToString("000000000000"))  '1区分目：薬物療法/決定点数：13文字記載
                    buf &= IIf((reader.Item("tb1_N0C578") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0C578") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0C578") + 0)).ToString("000000000000"))  '1区分目：薬物療法/決定額：13文字記載
                    buf &= IIf((reader.Item("tb1_N0C579") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0C579") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0C579") + 0)).ToString("000000000000"))  '1区分目：手術療法/件数：13文字記載
                    buf &= IIf((reader.Item("tb1_N0C580") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0C580") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader.Item("tb1_N0C580") + 0)).ToString("000000000000"))  '1区分目：手術療法/日数：13文字記載
                    '（３行目）
                    buf &= IIf((reader.Item("tb2_N0C581") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(reader.Item("tb2_N0C581") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader.Item("tb2_N0C581") + 0)).ToString("000000000000"))  '1区分目：手術療法/決定点数：13文字記載
                    ' From here the values come from the joined NENC02 row. Field positions depend
                    ' only on the order of these appends, so moving one line shifts every later
                    ' column.
                    buf &= IIf((reader.Item("tb2_N0C582") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(reader.Item("tb2_N0C582") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader.Item("tb2_N0C582") + 0)).ToString("000000000000"))  '1区分目：手術療法/決定額：13文字記載
                    buf &= IIf((reader.Item("tb2_N0C583") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(reader.Item("tb2_N0C583") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader.Item("tb2_N0C583") + 0)).ToString("000000000000"))  '1区分目：食事療養/件数：13文字記載
                    buf &= IIf((reader.Item("tb2_N0C584") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(reader.Item("tb2_N0C584") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader.Item("tb2_N0C584") + 0)).ToString("000000000000"))  '1区分目：食事療養/日数：13文字記載
                    buf &= IIf((reader.Item("tb2_N0C585") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(reader.Item("tb2_N0C585") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader.Item("tb2_N0C585") + 0)).ToString("000000000000"))  '1区分目：食事療養/決定額：13文字記載
                    '月別に作成
                    If nendo_ = New Date Then
                        ' Only the year is kept. For example, with TUKI NULL and NENDO 2021-04-01,
                        ' the key is "2021".
                        keys1(DCNT) = A_NENDO.ToString("yyyy") '施術年月
                    Else
                        keys1(DCNT) = nendo_.ToString("yyyy") '施術年月
                    End If
                    ' Maps HCD 0 to "131", 999 to "132" and 888 to "133"; every other HCD gets
                    ' "231".
                    keys2(DCNT) = IIf(reader.Item("tb1_HCD") = 0, "131", IIf(reader.Item("tb1_HCD") = 999, "132", IIf(reader.Item("tb1_HCD") = 888, "133", "231"))) '入外
                    ' Uses the same padding as the header, so these keys line up with the text in
                    ' ary.
                    keys3(DCNT) = Integer.Parse(reader.Item("tb1_TCD")).ToString("00").ToString  '2keta
                    ' Uses the old insurer number when present, matching the header field.
                    keys4(DCNT) = Integer.Parse(HCD4).ToString("000").ToString     '3keta
                    ' Matches the "39" written into the header.
                    keys5(DCNT) = "39"  '給付コード
                    '全体に作ったデータ
                    ary(DCNT) = buf

                End While


            End If

        Catch oExcept As Exception
            ' Prefixes the method name and keeps the original as InnerException.
            Throw New Exception("DNCOS39 " + oExcept.Message, oExcept)
        Finally
            ' reader stays Nothing if ExecuteSql2 throws before assignment, hence the check.
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
        End Try



        ' Reached only when the query and every row formatted without error.
        DNCOS39 = True

    End Function

    ''' <summary>
    ''' Trims the value and parses it as a Long with invariant culture, so " 07 " becomes "7".
    ''' Empty, non-numeric or Nothing input throws. Because the SQL is built before the Try, that
    ''' error reaches the caller without the "DNCOS39" prefix.
    ''' </summary>
    Private Shared Function DNCOS39ToSqlIntegerLiteral(value As String) As String
        Return Long.Parse(value.Trim(), Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture).ToString(Globalization.CultureInfo.InvariantCulture)
    End Function

End Class
End Namespace
