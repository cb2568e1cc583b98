' Reads monthly GETUF0 rows for one prefecture code and a month range, optionally narrowed to one
' insurer code, and turns each row into a fixed-width text record for form "08". Each record goes
' into the shared array ary, with parallel key arrays keys1 to keys5 filled for the same index.
' DCNT, ary and keys0 to keys5 are class state shared with other partial members, so this method
' appends to whatever earlier calls have already stored. The caller supplies months in the same
' string form as the TUKI column, because they are compared inside SQL.
Imports System.Data.Odbc
Imports System.Math

Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Returns True once every matched row is appended, including when no row matches; any failure
    ''' is raised as an exception instead.
    ''' </summary>
    Public Function DGFOS08(g開始年月 As String, g終了年月 As String , gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String , gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String ) As Boolean
        Dim RSv As Odbc.OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim buf As String = ""
        Dim wymd As Date
        Dim wym As Date
        Dim w保険者番号 As String

        SQL = "select "
        SQL += " tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TUKI as tb1_TUKI"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.G0F108 as tb1_G0F108"
        SQL += ",tb1.G0F109 as tb1_G0F109"
        SQL += ",tb1.G0F110 as tb1_G0F110"
        SQL += ",tb1.G0F111 as tb1_G0F111"
        SQL += ",tb1.G0F112 as tb1_G0F112"
        SQL += ",tb1.G0F113 as tb1_G0F113"
        SQL += ",tb1.G0F114 as tb1_G0F114"
        SQL += ",tb1.G0F115 as tb1_G0F115"
        SQL += ",tb1.G0F116 as tb1_G0F116"
        SQL += ",tb1.G0F117 as tb1_G0F117"
        SQL += ",tb1.G0F118 as tb1_G0F118"
        SQL += ",tb1.G0F119 as tb1_G0F119"
        SQL += ",tb1.G0F120 as tb1_G0F120"
        SQL += " from GETUF0 as tb1 "
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Single quotes in the month strings are doubled to keep the SQL literal intact, while
            ' the prefecture code goes through Val, so "13" becomes 13 and "abc" becomes 0. Rows
            ' must exist in 保険者マスタ, must have G_FPD = 1 in 報告マスタ, and HCD 901 to 914 are excluded.
            SQL = SQL & " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'   and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Same filter as the branch above, plus an HCD match, where Val turns an input such as
            ' "012" into 12.
            SQL = SQL & " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'   and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        DGFOS08 = False
        Try
            RSv = db.ExecuteSql2(SQL)
            If RSv.HasRows Then
                Do Until RSv.Read = False
                    wym = CDate(RSv("tb1_TUKI"))   '報告月
                    wymd = CDate(RSv("tb1_NENDO"))   '報告月
                    ' A nonblank OLDHCD from 保険者マスタ replaces HCD as the insurer number, and a "0"
                    ' there counts as no replacement.
                    buf = Refer("保険者マスタ", "OLDHCD", "TCD=" & RSv("tb1_TCD") & " and " & "HCD=" & RSv("tb1_HCD"))
                    If buf = "0" Then buf = ""
                    w保険者番号 = IIf(buf <> "", buf, RSv("tb1_HCD"))     '保険者番号
                    ' DCNT is raised first and each array is then resized to it, so the new record
                    ' and its keys all sit at the same index DCNT.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    buf = ""
                    ' Takes two characters from index 5 of the era-year text and four characters
                    ' from index 5 of the era year-month text.
                    buf = buf & GetWareki(RSv("tb1_NENDO")).Substring(5, 2)    '和暦年
                    buf = buf & GetWarekiYM(RSv("tb1_TUKI")).Substring(5, 4)    '和暦月
                    ' Integer.Parse followed by zero padding gives fixed widths: prefecture 1
                    ' becomes "01" and insurer 7 becomes "007".
                    buf = buf & Integer.Parse(RSv("tb1_TCD")).ToString("00").ToString    '都道府県番号
                    buf = buf & Integer.Parse(w保険者番号).ToString("000").ToString   '保険者番号
                    buf = buf & "F "       '帳票種類
                    buf = buf & "08"       '様式
                    buf = buf & "1"    '版数
                    ' The record carries the run date as yyMMdd, so the same data produces
                    ' different text on different days.
                    buf = buf & Date.Today.ToString("yyMMdd").ToString   '作成日付
                    ' Months from 20020601 onward pass -3 with unit "M" to HIdukeWA, and earlier
                    ' months pass -2. The comparison is on yyyyMMdd strings, which sort the same
                    ' as the dates.
                    buf = buf & IIf(wym.ToString("yyyyMMdd").ToString >= "20020601", GetWarekiYM(HIdukeWA(RSv("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(RSv("tb1_TUKI"), -2, "M")).Substring(5, 4))    '作成期間(自)
                    ' Only HCD from "001" to "887" takes DIV from 保険者マスタ. Any other code gets one
                    ' space, so the field width stays the same.
                    buf = buf & IIf(RSv("tb1_HCD") >= "001" And RSv("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & RSv("tb1_TCD") & " and " & "HCD" & "=" & RSv("tb1_HCD")), " ")   '区分
                    ' The blank and zero fillers are 13, 13, 8, 13 and 13 characters wide, which
                    ' keeps the later amount fields at fixed offsets.
                    buf = buf & "             "       '医科件数
                    buf = buf & "             "     '歯科件数
                    buf = buf & "        "   '点検返戻区分
                    buf = buf & "0000000000000"     '点数
                    buf = buf & "0000000000000"       '決定点数
                    '                                   12345678901234
                    buf = buf & IIf(RSv("tb1_G0F108") >= 0, "0" & Abs(Decimal.Parse(RSv("tb1_G0F108"))).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(RSv("tb1_G0F108"))).ToString("000000000000").ToString)
                    buf = buf & IIf(RSv("tb1_G0F109") >= 0, "0" & Abs(Decimal.Parse(RSv("tb1_G0F109"))).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(RSv("tb1_G0F109"))).ToString("000000000000").ToString)
                    buf = buf & IIf(RSv("tb1_G0F110") >= 0, "0" & Abs(Decimal.Parse(RSv("tb1_G0F110"))).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(RSv("tb1_G0F110"))).ToString("000000000000").ToString)
                    buf = buf & IIf(RSv("tb1_G0F111") >= 0, "0" & Abs(Decimal.Parse(RSv("tb1_G0F111"))).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(RSv("tb1_G0F111"))).ToString("000000000000").ToString)
                    buf = buf & IIf(RSv("tb1_G0F112") >= 0, "0" & Abs(Decimal.Parse(RSv("tb1_G0F112"))).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(RSv("tb1_G0F112"))).ToString("000000000000").ToString)
                    buf = buf & IIf(RSv("tb1_G0F113") >= 0, "0" & Abs(Decimal.Parse(RSv("tb1_G0F113"))).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(RSv("tb1_G0F113"))).ToString("000000000000").ToString)
                    buf = buf & IIf(RSv("tb1_G0F114") >= 0, "0" & Abs(Decimal.Parse(RSv("tb1_G0F114"))).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(RSv("tb1_G0F114"))).ToString("000000000000").ToString)
                    buf = buf & IIf(RSv("tb1_G0F115") >= 0, "0" & Abs(Decimal.Parse(RSv("tb1_G0F115"))).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(RSv("tb1_G0F115"))).ToString("000000000000").ToString)
                    buf = buf & IIf(RSv("tb1_G0F116") >= 0, "0" & Abs(Decimal.Parse(RSv("tb1_G0F116"))).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(RSv("tb1_G0F116"))).ToString("000000000000").ToString)
                    buf = buf & IIf(RSv("tb1_G0F117") >= 0, "0" & Abs(Decimal.Parse(RSv("tb1_G0F117"))).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(RSv("tb1_G0F117"))).ToString("000000000000").ToString)
                    buf = buf & IIf(RSv("tb1_G0F118") >= 0, "0" & Abs(Decimal.Parse(RSv("tb1_G0F118"))).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(RSv("tb1_G0F118"))).ToString("000000000000").ToString)
                    buf = buf & IIf(RSv("tb1_G0F119") >= 0, "0" & Abs(Decimal.Parse(RSv("tb1_G0F119"))).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(RSv("tb1_G0F119"))).ToString("000000000000").ToString)
                    buf = buf & IIf(RSv("tb1_G0F120") >= 0, "0" & Abs(Decimal.Parse(RSv("tb1_G0F120"))).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(RSv("tb1_G0F120"))).ToString("000000000000").ToString)
                    ' keys1 gets the four-digit calendar year of the row's month.
                    If IsDBNull(wym) = True Then
                        keys1(DCNT) = wymd.ToString("yyyy")
                    Else
                        keys1(DCNT) = wym.ToString("yyyy")
                    End If
                    ' The group key maps HCD 0 to "2F1", 999 to "2F2", 888 to "2F3" and every
                    ' other code to "2F4".
                    keys2(DCNT) = IIf(RSv("tb1_HCD") = 0, "2F1", IIf(RSv("tb1_HCD") = 999, "2F2", IIf(RSv("tb1_HCD") = 888, "2F3", "2F4")))
                    keys3(DCNT) = Integer.Parse(RSv("tb1_TCD")).ToString("00").ToString    '都道府県番号
                    ' keys4 uses the same substituted insurer number as the record, not the raw
                    ' HCD.
                    keys4(DCNT) = Integer.Parse(w保険者番号).ToString("000").ToString   '保険者番号
                    keys5(DCNT) = "08"       '様式
                    ary(DCNT) = buf
                Loop
            End If
        Catch ex As Exception
            ' Adds the method name to the message and keeps the original exception as the inner
            ' one.
            Throw New Exception("DGFOS08 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both the normal path and the error path.
            If RSv IsNot Nothing Then RSv.Dispose()
        End Try

        DGFOS08 = True
    End Function

End Class
End Namespace
