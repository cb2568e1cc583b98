' Reads rows of 別表N for a month range, optionally narrowed to one insurer and one prefecture, and
' turns each row into a fixed-width text record. The query is built as a string and run through
' db.ExecuteSql2. Each row is appended to arrays held on the partial class: the record goes to ary
' and its key parts to keys1 through keys5, with DCNT counting the rows held. Those arrays and
' DCNT are only grown here, never cleared, so repeated calls add to what earlier calls left.
Namespace KLTAN13
Partial Public Class FPDCLASSg

    Function FDGNOS022(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim RS As System.Data.Odbc.OdbcDataReader = Nothing
        Dim SQLtxt As String = ""   'SQL分（条件考慮）
        Dim strW As String = ""

        ' Single quotes are doubled because both months are pasted inside quoted SQL literals.
        Dim w開始年月 As String = Replace(g開始年月, "'", "''")
        Dim w終了年月 As String = Replace(g終了年月, "'", "''")
        Dim wﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        ' An insurer number holding any non-digit is quoted with its quotes doubled, so "O'B"
        ' becomes 'O''B'. An all-digit value such as "123" is pasted unquoted, giving tb1.HCD=123.
        If wﾎｹﾝｼｬﾊﾞﾝｺﾞｳ Like "*[!0-9]*" Then wﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "'" & Replace(wﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, "'", "''") & "'"

        SQLtxt = "select "
        SQLtxt &= " tb1.NENDO as tb1_NENDO"
        SQLtxt &= ",tb1.TUKI as tb1_TUKI"
        SQLtxt &= ",tb1.TCD as tb1_TCD"
        SQLtxt &= ",tb1.HCD as tb1_HCD"
        SQLtxt &= ",tb1.区分 as tb1_区分"
        SQLtxt &= ",tb1.N_35 as tb1_N_35"
        SQLtxt &= ",tb1.N_42 as tb1_N_42"
        SQLtxt &= ",tb1.N_43 as tb1_N_43"
        SQLtxt &= ",tb1.N_44 as tb1_N_44"
        SQLtxt &= ",tb1.N_45 as tb1_N_45"
        SQLtxt &= ",tb1.N_102 as tb1_N_102"
        SQLtxt &= ",tb1.N_103 as tb1_N_103"
        SQLtxt &= ",tb1.N_104 as tb1_N_104"
        SQLtxt &= ",tb1.N_105 as tb1_N_105"
        SQLtxt &= ",tb1.N_52 as tb1_N_52"
        SQLtxt &= ",tb1.N_53 as tb1_N_53"
        SQLtxt &= ",tb1.N_54 as tb1_N_54"
        SQLtxt &= ",tb1.N_55 as tb1_N_55"
        SQLtxt &= ",tb1.N_62 as tb1_N_62"
        SQLtxt &= ",tb1.N_63 as tb1_N_63"
        SQLtxt &= " from 別表N as tb1 "

        ' Both branches keep only insurers present in 保険者マスタ and drop codes 901 to 914. The second
        ' branch also pins HCD to the requested insurer.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQLtxt &= " where " & _
                      " tb1.TUKI between '" & w開始年月 & "' and '" & w終了年月 & "' and " & _
                      "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD)  and " & _
                      " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907'" & _
                      " and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            SQLtxt &= " where " & _
                      " tb1.TUKI between '" & w開始年月 & "' and '" & w終了年月 & "' and " & _
                      "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD)    and " & _
                      "  tb1.HCD=" & wﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and " & _
                      " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907'" & _
                      " and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            ' Val turns the prefecture text into a number, so "13" filters TCD=13 and a
            ' non-numeric value such as "abc" filters TCD=0.
            SQLtxt &= " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        FDGNOS022 = False
        Try
            ' The reader is released in Finally whether the loop finishes or throws.
            RS = db.ExecuteSql2(SQLtxt)

            If RS.HasRows Then

                Do While RS.Read

                    Dim W年月 As Date = RS.Item("tb1_TUKI")
                    Dim W年 As Date = RS.Item("tb1_NENDO")

                    Dim i As Integer
                    ' DCNT is raised before the arrays are resized, so each row lands at the new
                    ' DCNT index. keys0 is resized alongside the others but is not written here.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    strW = ""

                    ' The record opens with characters cut from GetWarekiYM at fixed offsets: two
                    ' from the year (NENDO) and four from the month (TUKI).
                    strW = strW & GetWarekiYM(DateTime.Parse(RS.Item("tb1_NENDO"))).Substring(5, 2)
                    strW = strW & GetWarekiYM(DateTime.Parse(RS.Item("tb1_TUKI"))).Substring(5, 4)

                    ' Integer.Parse throws on non-numeric codes. Otherwise TCD "7" becomes "07"
                    ' and HCD "12" becomes "012", keeping the widths fixed.
                    i = Integer.Parse(RS.Item("tb1_TCD"))
                    strW = strW & (i.ToString("00"))
                    i = Integer.Parse(RS.Item("tb1_HCD"))
                    strW = strW & (i.ToString("000"))

                    '暫定　月別
                    strW = strW & If(RS.Item("tb1_区分") = 2, "N2", If(RS.Item("tb1_区分") = 3, "N3", If(RS.Item("tb1_区分") = 4, "N4", If(RS.Item("tb1_区分") = 5, "N5", "N "))))
                    ' After the category marker (区分 2 to 5 give N2 to N5; any other value gives "N
                    ' " with a space), two constant fields follow.
                    strW = strW & "02"
                    strW = strW & "1"
                    ' Today's date as yyMMdd, so the same data produces a different record on a
                    ' different run day.
                    strW = strW & Date.Today.ToString("yyMMdd")

                    '抽出年月日
                    strW = strW & If(W年月.ToString("yyyyMMdd") < "20020601", _
                                    GetWarekiYM(DateTime.Parse(RS.Item("tb1_TUKI"))).Substring(5, 4), _
                                    GetWarekiYM(HIdukeWA(RS.Item("tb1_TUKI"), -3, "M")).Substring(5, 4))
                    '保険者番号
                    strW = strW & If((RS.Item("tb1_HCD") >= "001" And RS.Item("tb1_HCD") <= "887"), _
                                      Refer("保険者マスタ", "DIV", "TCD=" & RS.Item("tb1_TCD") & " and " & "HCD" & "=" & RS.Item("tb1_HCD")), " ")

                    ' Blank fillers of 13, 13 and 8 spaces hold later field positions at fixed
                    ' width. Just before them, the insurer part holds Refer's DIV lookup only when
                    ' HCD falls between "001" and "887" by string comparison, otherwise one space.
                    strW = strW & String.Empty.PadLeft(13) '空欄
                    strW = strW & String.Empty.PadLeft(13) '空欄
                    strW = strW & String.Empty.PadLeft(8) '空欄

                    ' Each of the 15 amounts takes 13 characters: a sign character ("0" or "-")
                    ' and then the absolute value padded to 12 digits. For example, -1234 becomes
                    ' "-000000001234".
                    strW = strW & If(RS.Item("tb1_N_35") >= 0, "0", "-") & System.Math.Abs(Decimal.Parse(RS.Item("tb1_N_35"))).ToString("000000000000")
                    strW = strW & If(RS.Item("tb1_N_42") >= 0, "0", "-") & System.Math.Abs(Decimal.Parse(RS.Item("tb1_N_42"))).ToString("000000000000")
                    strW = strW & If(RS.Item("tb1_N_43") >= 0, "0", "-") & System.Math.Abs(Decimal.Parse(RS.Item("tb1_N_43"))).ToString("000000000000")
                    strW = strW & If(RS.Item("tb1_N_44") >= 0, "0", "-") & System.Math.Abs(Decimal.Parse(RS.Item("tb1_N_44"))).ToString("000000000000")
                    strW = strW & If(RS.Item("tb1_N_45") >= 0, "0", "-") & System.Math.Abs(Decimal.Parse(RS.Item("tb1_N_45"))).ToString("000000000000")
                    strW = strW & If(RS.Item("tb1_N_102") >= 0, "0", "-") & System.Math.Abs(Decimal.Parse(RS.Item("tb1_N_102"))).ToString("000000000000")
                    strW = strW & If(RS.Item("tb1_N_103") >= 0, "0", "-") & System.Math.Abs(Decimal.Parse(RS.Item("tb1_N_103"))).ToString("000000000000")
                    strW = strW & If(RS.Item("tb1_N_104") >= 0, "0", "-") & System.Math.Abs(Decimal.Parse(RS.Item("tb1_N_104"))).ToString("000000000000")
                    strW = strW & If(RS.Item("tb1_N_105") >= 0, "0", "-") & System.Math.Abs(Decimal.Parse(RS.Item("tb1_N_105"))).ToString("000000000000")
                    strW = strW & If(RS.Item("tb1_N_52") >= 0, "0", "-") & System.Math.Abs(Decimal.Parse(RS.Item("tb1_N_52"))).ToString("000000000000")
                    strW = strW & If(RS.Item("tb1_N_53") >= 0, "0", "-") & System.Math.Abs(Decimal.Parse(RS.Item("tb1_N_53"))).ToString("000000000000")
                    strW = strW & If(RS.Item("tb1_N_54") >= 0, "0", "-") & System.Math.Abs(Decimal.Parse(RS.Item("tb1_N_54"))).ToString("000000000000")
                    strW = strW & If(RS.Item("tb1_N_55") >= 0, "0", "-") & System.Math.Abs(Decimal.Parse(RS.Item("tb1_N_55"))).ToString("000000000000")
                    strW = strW & If(RS.Item("tb1_N_62") >= 0, "0", "-") & System.Math.Abs(Decimal.Parse(RS.Item("tb1_N_62"))).ToString("000000000000")
                    strW = strW & If(RS.Item("tb1_N_63") >= 0, "0", "-") & System.Math.Abs(Decimal.Parse(RS.Item("tb1_N_63"))).ToString("000000000000")

                    ' keys1 holds the four-digit year. keys2 to keys5 repeat the category,
                    ' prefecture, insurer and "02" parts of the record in separate arrays.
                    If IsDBNull(W年月) Then
                        keys1(DCNT) = W年.ToString("yyyy")
                    Else
                        keys1(DCNT) = W年月.ToString("yyyy")
                    End If
                    ' Category key: 区分 2 to 5 give 6N2 to 6N5, and any other value gives 6N0. This
                    ' differs from the "N " used in the record.
                    keys2(DCNT) = If(RS.Item("tb1_区分") = 2, "6N2", If(RS.Item("tb1_区分") = 3, "6N3", If(RS.Item("tb1_区分") = 4, "6N4", If(RS.Item("tb1_区分") = 5, "6N5", "6N0"))))
                    i = Integer.Parse(RS.Item("tb1_TCD"))
                    keys3(DCNT) = (i.ToString("00"))
                    i = Integer.Parse(RS.Item("tb1_HCD"))
                    keys4(DCNT) = (i.ToString("000"))
                    keys5(DCNT) = "02"

                    ' The finished record is stored at the same index as its keys, so ary and
                    ' keys1 to keys5 stay aligned row for row.
                    ary(DCNT) = strW

                Loop
            End If

        Catch ex As Exception
            ' The original exception is kept as the inner exception, and the method name is
            ' prefixed to the message.
            Throw New Exception("FDGNOS022 " & ex.Message, ex)
        Finally
            If RS IsNot Nothing Then RS.Dispose()
        End Try
        ' Reached only when no exception occurred, so an empty result also returns True.
        Return True
    End Function

End Class
End Namespace
