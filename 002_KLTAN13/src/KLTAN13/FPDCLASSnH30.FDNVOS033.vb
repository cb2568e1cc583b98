' Reads rows from 別表V年 whose NENDO lies in a given range, turns each row into one fixed-width text
' record, and appends it to the class arrays ary and keys1 to keys5 at the next DCNT index. The
' SQL is built first from the optional insurer and prefecture filters and is then run through
' db.ExecuteSql2. Each row is formatted field by field and stored with its sort keys, so ary(i)
' and the keys arrays at i describe the same record. DCNT and the arrays are shared class state,
' so each call adds after whatever earlier calls stored.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30
    ''' <summary>
    ''' The result is True whenever the method returns normally; errors reach the caller as
    ''' exceptions instead.
    ''' </summary>
    Public Function FDNVOS033(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim rd As OdbcDataReader = Nothing
        Dim requestCMD0 As String = ""

        Dim ws As String

        requestCMD0 = "select "
        requestCMD0 &= " tb1.NENDO as tb1_NENDO"
        requestCMD0 &= ",tb1.TCD as tb1_TCD"
        requestCMD0 &= ",tb1.HCD as tb1_HCD"
        requestCMD0 &= ",tb1.区分 as tb1_区分"
        requestCMD0 &= ",tb1.V_56 as tb1_V_56"
        requestCMD0 &= ",tb1.V_58 as tb1_V_58"
        requestCMD0 &= ",tb1.V_59 as tb1_V_59"
        requestCMD0 &= ",tb1.V_60 as tb1_V_60"
        requestCMD0 &= ",tb1.V_61 as tb1_V_61"
        requestCMD0 &= ",tb1.V_67 as tb1_V_67"
        requestCMD0 &= ",tb1.V_69 as tb1_V_69"
        requestCMD0 &= ",tb1.V_70 as tb1_V_70"
        requestCMD0 &= ",tb1.V_71 as tb1_V_71"
        requestCMD0 &= ",tb1.V_72 as tb1_V_72"

        requestCMD0 &= " from 別表V年 as tb1 "

        ' An empty insurer number selects every insurer found in 保険者マスタ except codes 901 to 914.
        ' Otherwise the number goes through CLng, so a non-numeric value throws before the Try
        ' block starts.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Quotes in the year bounds are doubled so the values stay inside their SQL string
            ' literals.
            requestCMD0 &= " WHERE tb1.NENDO BETWEEN '" & Replace(g開始年度, "'", "''") & "' AND '" & Replace(g終了年度, "'", "''") & "'" &
                " AND EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD=tb1.HCD) AND (tb1.HCD<>901 AND tb1.HCD<>902 AND tb1.HCD<>903 AND tb1.HCD<>904 AND tb1.HCD<>905 AND tb1.HCD<>906 AND tb1.HCD<>907 AND tb1.HCD<>908 AND tb1.HCD<>909 AND tb1.HCD<>910 AND tb1.HCD<>911 AND tb1.HCD<>912 AND tb1.HCD<>913 AND tb1.HCD<>914)"
        Else
            requestCMD0 &= " WHERE tb1.NENDO BETWEEN '" & Replace(g開始年度, "'", "''") & "' AND '" & Replace(g終了年度, "'", "''") & "'" &
                " AND EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD=tb1.HCD) AND tb1.HCD=" & CLng(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " AND (tb1.HCD<>901 AND tb1.HCD<>902 AND tb1.HCD<>903 AND tb1.HCD<>904 AND tb1.HCD<>905 AND tb1.HCD<>906 AND tb1.HCD<>907 AND tb1.HCD<>908 AND tb1.HCD<>909 AND tb1.HCD<>910 AND tb1.HCD<>911 AND tb1.HCD<>912 AND tb1.HCD<>913 AND tb1.HCD<>914) "
        End If
        ' Val reads the leading number of the prefecture code, so "13" adds TCD=13 and text with
        ' no digits adds TCD=0.
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            requestCMD0 &= " AND tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        FDNVOS033 = False

        Try
            rd = db.ExecuteSql2(requestCMD0, -1)

            If rd.HasRows Then
                While rd.Read() = True
                    ' NENDO is converted to a Date here, and only its four-digit year is used
                    ' later, for keys1.
                    Dim Wdate As Date = rd("tb1_NENDO")

                    DCNT += 1

                    ' Each array grows by one and the new slot at DCNT is filled, which keeps ary
                    ' and the key arrays aligned by index. keys0 is resized as well but is not
                    ' assigned in this method.
                    ReDim Preserve ary(DCNT)

                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ws = ""
                    ' The record starts with the two characters at offset 5 of the GetWarekiYM
                    ' result. TCD is then padded to 2 digits and HCD to 3, so TCD 1 and HCD 7 give
                    ' "01" and "007".
                    ws &= GetWarekiYM(Date.Parse(rd("tb1_NENDO"))).Substring(5, 2)
                    ws &= "0000"
                    ws &= Integer.Parse(rd("tb1_TCD")).ToString("00")
                    ws &= Integer.Parse(rd("tb1_HCD")).ToString("000")
                    ' 区分 values 2 to 5 become V2 to V5, and any other value becomes "V ", so the
                    ' field always has two characters.
                    ws &= If(rd("tb1_区分") = 2, "V2",
                        If(rd("tb1_区分") = 3, "V3",
                        If(rd("tb1_区分") = 4, "V4",
                        If(rd("tb1_区分") = 5, "V5", "V "))))
                    ws &= "03"
                    ws &= "2"
                    ' Today's date is written into the record, so the same data gives different
                    ' records on different days.
                    ws &= Date.Today.ToString("yyMMdd")
                    ws &= "0000"
                    ' Only HCD values between "001" and "887" get the DIV column looked up in
                    ' 保険者マスタ for this TCD and HCD; any other HCD gets a single space.
                    ws &= If(rd("tb1_HCD") >= "001" And rd("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & rd("tb1_TCD") & " AND " & "HCD" & "=" & rd("tb1_HCD")), " ")

                    ws &= "             " '療養給付費又は入院時食事療養費に係る差額金(被扶養者に係るもの）
                    ws &= "             " '療養費等に係る差額金(被扶養者に係るもの）
                    ws &= "        "      '被保険者数
                    ' Each amount takes 13 characters: a sign character ("0" for zero or positive,
                    ' "-" for negative) and then the absolute value in 12 digits. For example,
                    ' 1234 gives "0000000001234" and -1234 gives "-000000001234".
                    ws &= If(rd("tb1_V_56") >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_V_56"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd("tb1_V_56"))).ToString("000000000000"))
                    ws &= If(rd("tb1_V_58") >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_V_58"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd("tb1_V_58"))).ToString("000000000000"))
                    ws &= If(rd("tb1_V_59") >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_V_59"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd("tb1_V_59"))).ToString("000000000000"))
                    ws &= If(rd("tb1_V_60") >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_V_60"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd("tb1_V_60"))).ToString("000000000000"))
                    ws &= If(rd("tb1_V_61") >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_V_61"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd("tb1_V_61"))).ToString("000000000000"))

                    ws &= If(rd("tb1_V_67") >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_V_67"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd("tb1_V_67"))).ToString("000000000000"))
                    ws &= If(rd("tb1_V_69") >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_V_69"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd("tb1_V_69"))).ToString("000000000000"))
                    ws &= If(rd("tb1_V_70") >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_V_70"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd("tb1_V_70"))).ToString("000000000000"))
                    ws &= If(rd("tb1_V_71") >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_V_71"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd("tb1_V_71"))).ToString("000000000000"))
                    ws &= If(rd("tb1_V_72") >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_V_72"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rd("tb1_V_72"))).ToString("000000000000"))
                    ' Five zero-filled 13-character fields close the record.
                    ws &= "0000000000000" '調整額
                    ws &= "0000000000000"
                    ws &= "0000000000000"
                    ws &= "0000000000000"
                    ws &= "0000000000000"

                    keys1(DCNT) = Wdate.ToString("yyyy")
                    ' keys2 follows the same 区分 mapping with a leading "3", and any other value
                    ' becomes "3V0".
                    keys2(DCNT) = If(rd("tb1_区分") = 2, "3V2",
                        If(rd("tb1_区分") = 3, "3V3",
                        If(rd("tb1_区分") = 4, "3V4",
                        If(rd("tb1_区分") = 5, "3V5", "3V0"))))

                    keys3(DCNT) = Integer.Parse(rd("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Integer.Parse(rd("tb1_HCD")).ToString("000")
                    keys5(DCNT) = "03"

                    ary(DCNT) = ws

                End While
            End If
        Catch ex As Exception
            ' The method name is added to the message, and the original exception is kept as the
            ' inner exception.
            Throw New Exception("FDNVOS033 " & ex.Message, ex)
        Finally
            If rd IsNot Nothing Then
                ' The reader is disposed whether the loop finishes or throws.
                rd.Dispose()
            End If
        End Try

        FDNVOS033 = True

    End Function
End Class
End Namespace
