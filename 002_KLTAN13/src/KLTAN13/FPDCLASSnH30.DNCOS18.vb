' Reads rows of NENC03 for a range of NENDO values and one TCD, optionally narrowed to one HCD,
' and turns each row into a fixed-width text record. Each record goes into the shared array ary,
' with sort or grouping keys in keys1 to keys5 at the same index. The shared counter DCNT advances
' once per row, so output from earlier calls is kept and new rows are appended after it.
' DNCOS18SqlNumber checks the numeric codes before they are placed unquoted into the SQL text.
Option Explicit On

Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class FPDCLASSnH30
    '-----------------------
    '介護給付費誤請求等に返戻金額の明細書（別紙様式３－１８）H30
    '-----------------------
    Public Function DNCOS18(
                                  ByVal g開始年度 As String,
                                  ByVal g終了年度 As String,
                                  ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                                  ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' The reader is declared outside the Try so that the Finally block can dispose it.
        Dim rsmy As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim wk As String = ""

        ' The query selects the key columns, the fifteen amount columns N0C256 to N0C270 in order,
        ' and the TUKI column.
        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.N0C256 as tb1_N0C256"
        sql &= ",tb1.N0C257 as tb1_N0C257"
        sql &= ",tb1.N0C258 as tb1_N0C258"
        sql &= ",tb1.N0C259 as tb1_N0C259"
        sql &= ",tb1.N0C260 as tb1_N0C260"
        sql &= ",tb1.N0C261 as tb1_N0C261"
        sql &= ",tb1.N0C262 as tb1_N0C262"
        sql &= ",tb1.N0C263 as tb1_N0C263"
        sql &= ",tb1.N0C264 as tb1_N0C264"
        sql &= ",tb1.N0C265 as tb1_N0C265"
        sql &= ",tb1.N0C266 as tb1_N0C266"
        sql &= ",tb1.N0C267 as tb1_N0C267"
        sql &= ",tb1.N0C268 as tb1_N0C268"
        sql &= ",tb1.N0C269 as tb1_N0C269"
        sql &= ",tb1.N0C270 as tb1_N0C270"
        sql &= ",tb1.TUKI As tb1_TUKI"
        sql &= " from NENC03 as tb1 "
        ' An empty insurer code selects every HCD of the prefecture; otherwise only that HCD is
        ' selected. Both branches also require the HCD to exist in 保険者マスタ, require N_FPD in 報告マスタ
        ' to equal 1, and exclude HCD 901 to 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' The years are quoted through SqlText, while TCD is placed unquoted after digit-only
            ' validation.
            sql &= " where " _
                & " tb1.NENDO between '" & SqlText(g開始年度) & "' and '" & SqlText(g終了年度) & "' " _
                & "  and " _
                & "  tb1.TCD=" & DNCOS18SqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) _
                & " and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and " _
                & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
                & " and " _
                 & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            sql &= " where " _
                & " tb1.NENDO between '" & SqlText(g開始年度) & "' and '" & SqlText(g終了年度) & "' " _
                & "  and " _
                & "  tb1.TCD=" & DNCOS18SqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " " _
                & "  and " _
                & "  tb1.HCD=" & DNCOS18SqlNumber(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) _
                 & " and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and " _
                & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
                & " and " _
                  & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If

        ' Errors are rethrown rather than returned, so a normal return always yields True,
        ' including when no rows match.
        DNCOS18 = False
        Try
            rsmy = db.ExecuteSql2(sql, -1)

            ' When no rows match, nothing is appended and DCNT keeps its value.
            If rsmy.HasRows = True Then
                Do Until rsmy.Read() = False
                    Dim dtTUKI As Date = Nothing
                    If IsDBNull(rsmy("tb1_TUKI")) = False Then
                        dtTUKI = rsmy("tb1_TUKI")
                    End If
                    Dim dtNendo As Date ' 年度
                    ' NENDO must convert to a Date, because keys1 formats its year.
                    dtNendo = rsmy("tb1_NENDO")

                    ' OLDHCD overrides the current HCD. A lookup result of "0" is treated as no
                    ' override.
                    Dim hcd = Refer("保険者マスタ", "OLDHCD", "TCD=" & rsmy("tb1_TCD") & " and " & "HCD=" & rsmy("tb1_HCD"))
                    If hcd = "0" Then
                        hcd = ""
                    End If
                    ' w1_HCD feeds both the record text and keys4, so the two always agree.
                    Dim w1_HCD As String = IIf(hcd <> "", hcd, rsmy("tb1_HCD")) ' 保険者番号 

                    '-----------
                    DCNT = DCNT + 1
                    ' DCNT is incremented before the resize, so index DCNT is the new slot in
                    ' every array and all the arrays keep the same length.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    '-----------


                    wk = ""
                    ' Takes two characters starting at index 5 of the GetWareki result, so that
                    ' string must have at least seven characters.
                    wk &= GetWareki((rsmy("tb1_NENDO"))).Substring(5, 2) ' 元号
                    wk &= "0000"
                    ' TCD is zero-padded to two digits and the chosen HCD to three, e.g. TCD 7 and
                    ' HCD 45 give "07045". Both must parse as integers.
                    wk &= Integer.Parse(rsmy("tb1_TCD")).ToString("00").ToString
                    wk &= Integer.Parse(w1_HCD).ToString("000").ToString
                    wk &= "C "
                    wk &= "18" ' 様式ナンバー
                    wk &= "2" ' 固定
                    ' Today's date is embedded as yyMMdd, so the same data produces different text
                    ' on different days.
                    wk &= Date.Today.ToString("yyMMdd").ToString  ' 今日日付yymmdd 
                    wk &= "0000"

                    ' HCD 0, 888 and 999 write "0". Other HCDs write DIV from 保险者マスタ, forced to a
                    ' number by + 0R and formatted with no decimals.
                    wk &= IIf(rsmy("tb1_HCD") = 0 Or rsmy("tb1_HCD") = 888 Or rsmy("tb1_HCD") = 999, "0",
                          (Refer("保険者マスタ", "DIV", "TCD=" & rsmy("tb1_TCD") & " And " & "HCD" & "=" & rsmy("tb1_HCD")) + 0R).ToString("0").ToString)
                    ' The three blank runs add 34 spaces of filler.
                    wk &= "             "
                    wk &= "             "
                    wk &= "        "
                    ' Each amount becomes a 13-character field: a sign character, then the
                    ' 12-digit absolute value. For example, 1234 gives "0000000001234" and -50
                    ' gives "-000000000050". A value with more than 12 digits widens the field.
                    wk &= IIf(rsmy("tb1_N0C256") + 0 >= 0, "0" & (Math.Abs(Decimal.Parse(rsmy("tb1_N0C256") + 0))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(rsmy("tb1_N0C256") + 0))).ToString("000000000000"))
                    wk &= IIf(rsmy("tb1_N0C257") + 0 >= 0, "0" & (Math.Abs(Decimal.Parse(rsmy("tb1_N0C257") + 0))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(rsmy("tb1_N0C257") + 0))).ToString("000000000000"))
                    wk &= IIf(rsmy("tb1_N0C258") + 0 >= 0, "0" & (Math.Abs(Decimal.Parse(rsmy("tb1_N0C258") + 0))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(rsmy("tb1_N0C258") + 0))).ToString("000000000000"))
                    wk &= IIf(rsmy("tb1_N0C259") + 0 >= 0, "0" & (Math.Abs(Decimal.Parse(rsmy("tb1_N0C259") + 0))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(rsmy("tb1_N0C259") + 0))).ToString("000000000000"))
                    wk &= IIf(rsmy("tb1_N0C260") + 0 >= 0, "0" & (Math.Abs(Decimal.Parse(rsmy("tb1_N0C260") + 0))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(rsmy("tb1_N0C260") + 0))).ToString("000000000000"))
                    wk &= IIf(rsmy("tb1_N0C261") + 0 >= 0, "0" & (Math.Abs(Decimal.Parse(rsmy("tb1_N0C261") + 0))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(rsmy("tb1_N0C261") + 0))).ToString("000000000000"))
                    wk &= IIf(rsmy("tb1_N0C262") + 0 >= 0, "0" & (Math.Abs(Decimal.Parse(rsmy("tb1_N0C262") + 0))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(rsmy("tb1_N0C262") + 0))).ToString("000000000000"))
                    wk &= IIf(rsmy("tb1_N0C263") + 0 >= 0, "0" & (Math.Abs(Decimal.Parse(rsmy("tb1_N0C263") + 0))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(rsmy("tb1_N0C263") + 0))).ToString("000000000000"))
                    wk &= IIf(rsmy("tb1_N0C264") + 0 >= 0, "0" & (Math.Abs(Decimal.Parse(rsmy("tb1_N0C264") + 0))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(rsmy("tb1_N0C264") + 0))).ToString("000000000000"))
                    wk &= IIf(rsmy("tb1_N0C265") + 0 >= 0, "0" & (Math.Abs(Decimal.Parse(rsmy("tb1_N0C265") + 0))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(rsmy("tb1_N0C265") + 0))).ToString("000000000000"))
                    wk &= IIf(rsmy("tb1_N0C266") + 0 >= 0, "0" & (Math.Abs(Decimal.Parse(rsmy("tb1_N0C266") + 0))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(rsmy("tb1_N0C266") + 0))).ToString("000000000000"))
                    wk &= IIf(rsmy("tb1_N0C267") + 0 >= 0, "0" & (Math.Abs(Decimal.Parse(rsmy("tb1_N0C267") + 0))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(rsmy("tb1_N0C267") + 0))).ToString("000000000000"))
                    wk &= IIf(rsmy("tb1_N0C268") + 0 >= 0, "0" & (Math.Abs(Decimal.Parse(rsmy("tb1_N0C268") + 0))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(rsmy("tb1_N0C268") + 0))).ToString("000000000000"))
                    wk &= IIf(rsmy("tb1_N0C269") + 0 >= 0, "0" & (Math.Abs(Decimal.Parse(rsmy("tb1_N0C269") + 0))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(rsmy("tb1_N0C269") + 0))).ToString("000000000000"))
                    wk &= IIf(rsmy("tb1_N0C270") + 0 >= 0, "0" & (Math.Abs(Decimal.Parse(rsmy("tb1_N0C270") + 0))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(rsmy("tb1_N0C270") + 0))).ToString("000000000000"))


                    ' keys1 takes the year from TUKI when present, and otherwise from NENDO.
                    If dtTUKI = Nothing Then
                        keys1(DCNT) = dtNendo.ToString("yyyy")
                    Else
                        keys1(DCNT) = dtTUKI.ToString("yyyy")
                    End If

                    ' keys2 maps HCD 0 to "131", 999 to "132" and 888 to "133"; every other HCD
                    ' gets "231". It uses the stored HCD, not the OLDHCD override.
                    keys2(DCNT) = IIf(rsmy("tb1_HCD") = 0, "131", IIf(rsmy("tb1_HCD") = 999, "132", IIf(rsmy("tb1_HCD") = 888, "133", "231")))
                    keys3(DCNT) = Integer.Parse(rsmy("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(w1_HCD).ToString("000").ToString
                    keys5(DCNT) = "18" ' 様式ナンバー

                    ' The record shares its index with the keys written above.
                    ary(DCNT) = wk
                Loop
            End If

        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner exception.
            Throw New Exception("DNCOS18 " + ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure.
            If rsmy IsNot Nothing Then rsmy.Dispose()
        End Try
        DNCOS18 = True
    End Function


    ''' <summary>
    ''' Returns the trimmed code if it contains only ASCII digits, e.g. " 13 " gives "13". Null,
    ''' blank, or any other character such as "1a" throws ArgumentException, so the value is safe to
    ''' embed unquoted as a number.
    ''' </summary>
    Private Shared Function DNCOS18SqlNumber(ByVal value As String) As String
        Dim v As String = If(value, "").Trim()
        If v.Length = 0 Then Throw New ArgumentException("DNCOS18 invalid code")
        For Each c As Char In v
            If c < "0"c OrElse c > "9"c Then Throw New ArgumentException("DNCOS18 invalid code")
        Next
        Return v
    End Function

End Class
End Namespace
