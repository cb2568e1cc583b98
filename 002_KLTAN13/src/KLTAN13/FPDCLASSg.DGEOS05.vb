' Builds fixed-width report records from the monthly totals table GETUE0, one record per row, for
' a range of processing months and one prefecture, and optionally one insurer. The query keeps
' only insurers that exist in the insurer master and whose G_FPD flag in the report master is 1.
' It also drops insurer codes 901 to 914. For each row, header fields and signed 13-character
' amount fields are joined into one string. That string and its sort keys are appended to the
' shared arrays ary and keys1–keys5 at the index DCNT, which grows by one per row and is never
' reset here, so repeated calls accumulate.
Imports Microsoft.VisualBasic
Imports System
Imports System.Web
Imports System.IO.StringReader
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSg
    'E5
    Public Function DGEOS05(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' Declared outside the Try so that the Finally block can dispose it even when the query or
        ' a row fails.
        Dim reader As OdbcDataReader = Nothing
        Dim sqlstr As String = ""

        Dim SUMSTR As String = ""

        sqlstr = "select "
        sqlstr = sqlstr + " tb1.NENDO as tb1_NENDO"
        sqlstr = sqlstr + ",tb1.TUKI as tb1_TUKI"
        sqlstr = sqlstr + ",tb1.TCD as tb1_TCD"
        sqlstr = sqlstr + ",tb1.HCD as tb1_HCD"
        sqlstr = sqlstr + ",tb1.G0E154 as tb1_G0E154"
        sqlstr = sqlstr + ",tb1.G0E155 as tb1_G0E155"
        sqlstr = sqlstr + ",tb1.G0E061 as tb1_G0E061"
        sqlstr = sqlstr + ",tb1.G0E062 as tb1_G0E062"
        sqlstr = sqlstr + ",tb1.G0E063 as tb1_G0E063"
        sqlstr = sqlstr + ",tb1.G0E064 as tb1_G0E064"
        sqlstr = sqlstr + ",tb1.G0E066 as tb1_G0E066"
        sqlstr = sqlstr + ",tb1.G0E067 as tb1_G0E067"
        sqlstr = sqlstr + ",tb1.G0E068 as tb1_G0E068"
        sqlstr = sqlstr + ",tb1.G0E069 as tb1_G0E069"
        sqlstr = sqlstr + ",tb1.G0E070 as tb1_G0E070"
        sqlstr = sqlstr + ",tb1.G0E071 as tb1_G0E071"
        sqlstr = sqlstr + ",tb1.G0E072 as tb1_G0E072"
        sqlstr = sqlstr + ",tb1.G0E073 as tb1_G0E073"
        sqlstr = sqlstr + ",tb1.G0E074 as tb1_G0E074"
        sqlstr = sqlstr + ",tb1.G0E075 as tb1_G0E075"
        sqlstr = sqlstr + " from GETUE0 as tb1 "
        ' Long.Parse runs before the Try, so an empty or non-numeric prefecture or insurer code
        ' throws an unwrapped FormatException. The month bounds are quoted with doubled single
        ' quotes, while the parsed codes go in as bare numbers. An empty insurer code takes this
        ' branch, which has no HCD filter.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            '保険者指定なしの場合
            sqlstr = sqlstr + " where " _
             + " tb1.TUKI between '" + Replace(g開始年月, "'", "''") + "' and '" + Replace(g終了年月, "'", "''") + "' " _
             + "  and " _
             + "  tb1.TCD=" + Long.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString + " and " _
             + "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
             + " and " _
             + "  (select G_FPD from 報告マスタ where " _
             + " TCD=tb1.TCD " _
             + "  and " _
             + " HCD=tb1.HCD)=1 and " _
             + " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' " _
             + "and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' " _
             + "and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' " _
             + "and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' " _
             + "and tb1.HCD<>'913' and tb1.HCD<>'914')"

        Else
            '保険者指定ありの場合
            sqlstr = sqlstr + " where " _
                + " tb1.TUKI between '" + Replace(g開始年月, "'", "''") + "' and '" + Replace(g終了年月, "'", "''") + "' " _
                + "  and " _
                + "  tb1.TCD=" + Long.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString + "  " _
                + " and " _
                + "  tb1.HCD=" + Long.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString + " and " _
                + "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                + " and " _
                + "  (select G_FPD from 報告マスタ where " _
                + " TCD=tb1.TCD " _
                + "  and " _
                + " HCD=tb1.HCD)=1 and " _
                + " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' " _
                + "and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' " _
                + "and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' " _
                + "and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' " _
                + "and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DGEOS05 = False

        Try
            ' Executes the assembled SQL and returns a reader that the Finally block must dispose.
            reader = db.ExecuteSql2(sqlstr)

            ' With no matching rows nothing is appended, and the method still returns True.
            If reader.HasRows = True Then

                While reader.Read
                    ' Both columns are converted implicitly to Date, so a NULL in TUKI or NENDO
                    ' fails the conversion and surfaces as a wrapped exception from the Catch.
                    Dim D16 As Date = reader("tb1_TUKI")
                    Dim Wymd As Date = reader("tb1_NENDO")
                    Dim s As String
                    ' An OLDHCD of "0" means no old code, so s falls back to the current HCD. For
                    ' example, HCD 12 with OLDHCD "0" gives s = "12", later "012"; OLDHCD "345"
                    ' gives "345". s feeds both E-4 and keys4.
                    Dim oldHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & reader("tb1_TCD") & " and " & "HCD=" & reader("tb1_HCD"))
                    If oldHCD = "0" Then
                        oldHCD = ""
                    End If

                    s = IIf(oldHCD <> "", oldHCD, reader("tb1_HCD"))

                    ' The count is incremented before use, so this row's entries land at the new
                    ' DCNT. ReDim Preserve grows each array to DCNT+1 elements and keeps earlier
                    ' records.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    ' Cleared per row so each record starts empty.
                    SUMSTR = ""
                    'E-1 （西暦年号小数点の下２桁)
                    SUMSTR = SUMSTR & GetWareki(reader("tb1_NENDO")).Substring(5, 2)
                    'E-2 処理年月（西暦）
                    SUMSTR = SUMSTR & GetWarekiYM(reader("tb1_TUKI")).Substring(5, 4)
                    'E-3 都道府県番号（数字２桁）
                    SUMSTR = SUMSTR & Integer.Parse(reader("tb1_TCD")).ToString("00").ToString
                    'E-4 保険者番号（数字３桁）
                    SUMSTR = SUMSTR & Integer.Parse(s).ToString("000").ToString
                    'E-5 申請区分
                    SUMSTR = SUMSTR & "E "
                    'E-6 申請番号（数字２桁）
                    SUMSTR = SUMSTR & "05"
                    'E-7 照会区分（数字１桁）
                    SUMSTR = SUMSTR & "1"
                    'E-8 作成年月日（数字６桁）
                    SUMSTR = SUMSTR & CDate(Today).ToString("yyMMdd").ToString
                    ' The processing year-month is written a second time here, directly after the
                    ' creation date, without its own field label.
                    SUMSTR = SUMSTR & GetWarekiYM(reader("tb1_TUKI")).Substring(5, 4)


                    'E-9 被保険者数
                    SUMSTR = SUMSTR & IIf(reader("tb1_HCD") >= "001" And reader("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & reader("tb1_TCD") & " and " & "HCD" & "=" & reader("tb1_HCD")), " ")
                    'E-10 療養費計(一般)（金額）
                    SUMSTR = SUMSTR & If(Wymd.ToString("yyyyMMdd") >= "20000101" And D16.ToString("yyyyMMdd").ToString < "20021001", IIf(reader("tb1_G0E154") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_G0E154"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(reader("tb1_G0E154"))).ToString("000000000000").ToString), "             ")
                    'E-11 療養費計(一部負担分)（金額）
                    SUMSTR = SUMSTR & If(Wymd.ToString("yyyyMMdd") >= "20000101" And D16.ToString("yyyyMMdd").ToString < "20021001", IIf(reader("tb1_G0E155") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_G0E155"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(reader("tb1_G0E155"))).ToString("000000000000").ToString), "             ")
                    'E-12 被保険者数（療養の給付）
                    SUMSTR = SUMSTR & "        "
                    'E-13 療養の給付（金額）
                    SUMSTR = SUMSTR & IIf(reader("tb1_G0E061") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_G0E061"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(reader("tb1_G0E061"))).ToString("000000000000").ToString)
                    'E-14 療養の給付（一部負担分）（金額）
                    SUMSTR = SUMSTR & IIf(reader("tb1_G0E062") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_G0E062"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(reader("tb1_G0E062"))).ToString("000000000000").ToString)
                    'E-15 入院サービス（療養の給付の入院）（金額）
                    SUMSTR = SUMSTR & IIf(reader("tb1_G0E063") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_G0E063"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(reader("tb1_G0E063"))).ToString("000000000000").ToString)
                    'E-16 入院サービス（療養の給付の入院）（一部負担分）（金額）
                    SUMSTR = SUMSTR & IIf(reader("tb1_G0E064") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_G0E064"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(reader("tb1_G0E064"))).ToString("000000000000").ToString)
                    ' Unlabelled filler of 13 zeros, the width of one amount field, placed between
                    ' E-16 and E-17.
                    SUMSTR = SUMSTR & "0000000000000"
                    'E-17 療担給付・訪問看護療養費（療養の給付の外来）（金額）
                    SUMSTR = SUMSTR & IIf(reader("tb1_G0E066") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_G0E066"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(reader("tb1_G0E066"))).ToString("000000000000").ToString)
                    'E-18 療担給付・訪問看護療養費（療養の給付の外来）（一部負担分）（金額）
                    SUMSTR = SUMSTR & IIf(reader("tb1_G0E067") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_G0E067"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(reader("tb1_G0E067"))).ToString("000000000000").ToString)
                    'E-19 入院外（療養の給付等の計）（金額）
                    SUMSTR = SUMSTR & IIf(reader("tb1_G0E068") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_G0E068"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(reader("tb1_G0E068"))).ToString("000000000000").ToString)
                    'E-20 入院外（療養の給付等の計）（一部負担分）（金額）
                    SUMSTR = SUMSTR & IIf(reader("tb1_G0E069") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_G0E069"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(reader("tb1_G0E069"))).ToString("000000000000").ToString)
                    'E-21 訪問看護療養費（金額）
                    SUMSTR = SUMSTR & IIf(reader("tb1_G0E070") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_G0E070"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(reader("tb1_G0E070"))).ToString("000000000000").ToString)
                    'E-22 訪問看護療養費（一部負担分）（金額）
                    SUMSTR = SUMSTR & IIf(reader("tb1_G0E071") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_G0E071"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(reader("tb1_G0E071"))).ToString("000000000000").ToString)
                    'E-23 移送費（金額）
                    SUMSTR = SUMSTR & IIf(reader("tb1_G0E072") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_G0E072"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(reader("tb1_G0E072"))).ToString("000000000000").ToString)
                    'E-24 移送費（一部負担分）（金額）
                    SUMSTR = SUMSTR & IIf(reader("tb1_G0E073") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_G0E073"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(reader("tb1_G0E073"))).ToString("000000000000").ToString)
                    'E-25 高額療養費（金額）
                    SUMSTR = SUMSTR & IIf(reader("tb1_G0E074") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_G0E074"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(reader("tb1_G0E074"))).ToString("000000000000").ToString)
                    'E-26 高額療養費（一部負担分）（金額）
                    SUMSTR = SUMSTR & IIf(reader("tb1_G0E075") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_G0E075"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(reader("tb1_G0E075"))).ToString("000000000000").ToString)

                    ' keys1 receives the four-digit year of the processing month.
                    If IsDBNull(D16) Then
                        keys1(DCNT) = Wymd.ToString("yyyy")
                    Else
                        keys1(DCNT) = D16.ToString("yyyy")
                    End If
                    ' The prefix is "1" when TUKI falls in April or May and its year differs from
                    ' NENDO's year, and "2" otherwise. The suffix is E1 for HCD 0, E2 for 999, E3
                    ' for 888 and E4 for any other code. For example, NENDO in 2019, TUKI 2020-04
                    ' and HCD 888 give "1E3".
                    keys2(DCNT) = IIf((D16.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or D16.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And Wymd.ToString("yyyyMMdd").ToString.Substring(0, 4) <> D16.ToString("yyyyMMdd").ToString.Substring(0, 4), IIf(reader("tb1_HCD") = 0, "1E1", IIf(reader("tb1_HCD") = 999, "1E2", IIf(reader("tb1_HCD") = 888, "1E3", "1E4"))), IIf(reader("tb1_HCD") = 0, "2E1", IIf(reader("tb1_HCD") = 999, "2E2", IIf(reader("tb1_HCD") = 888, "2E3", "2E4"))))
                    ' keys3 and keys4 use the same padded values as fields E-3 and E-4, so the
                    ' sort keys match the record text.
                    keys3(DCNT) = Integer.Parse(reader("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(s).ToString("000").ToString
                    ' The constant "05" matches field E-6.
                    keys5(DCNT) = "05"
                    ' Stored at the same index as keys1–keys5, so a record and its keys stay
                    ' aligned by DCNT.
                    ary(DCNT) = SUMSTR
                End While
            End If

        Catch ex As Exception
            ' Prefixes the method name and keeps the original exception as the inner exception.
            ' Rows appended before the failure remain in the shared arrays.
            Throw New Exception("DGEOS05 " + ex.Message, ex)
        Finally
            If reader IsNot Nothing Then
                ' Runs on success and on failure, so the reader is always released.
                reader.Dispose()
            End If
        End Try

        ' The result is always True on normal completion; failures are reported only by the
        ' exception.
        Return True
    End Function

End Class
End Namespace
