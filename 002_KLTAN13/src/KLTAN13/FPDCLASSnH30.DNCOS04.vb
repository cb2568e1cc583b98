' Reads NENC0 rows for one prefecture within a year range, for every insurer or just one, and
' turns each row into one fixed-width text record with matching sort keys. Each record is written
' at index DCNT of the shared arrays ary and keys1 to keys5, which the class keeps between calls,
' so repeated calls add to the same set. For each row, the insurer number written is the master's
' OLDHCD when it is set, else HCD. The same value feeds keys4, so the text and the sort key agree.
Imports System.Web
Imports System.Data.Odbc
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html

Namespace KLTAN13
Partial Public Class FPDCLASSnH30
    Public Function DNCOS04(ByVal g開始年度 As String,
                            ByVal g終了年度 As String,
                            ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                            ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String
                            ) As Boolean
        Dim R As OdbcDataReader = Nothing
        Dim SQLSTR As String = ""
        Dim STR As String = ""
        SQLSTR = "select "
        SQLSTR += " tb1.NENDO as tb1_NENDO"                     '年度
        SQLSTR += ",tb1.TCD as tb1_TCD"                     '都道府県コード
        SQLSTR += ",tb1.HCD as tb1_HCD"                     '保険者番号
        SQLSTR += ",tb1.N0C046 as tb1_N0C046"
        SQLSTR += ",tb1.N0C047 as tb1_N0C047"
        SQLSTR += ",tb1.N0C048 as tb1_N0C048"
        SQLSTR += ",tb1.N0C049 as tb1_N0C049"
        SQLSTR += ",tb1.N0C050 as tb1_N0C050"
        SQLSTR += ",tb1.N0C051 as tb1_N0C051"
        SQLSTR += ",tb1.N0C052 as tb1_N0C052"
        SQLSTR += ",tb1.N0C053 as tb1_N0C053"
        SQLSTR += ",tb1.N0C054 as tb1_N0C054"
        SQLSTR += ",tb1.N0C055 as tb1_N0C055"
        SQLSTR += ",tb1.N0C056 as tb1_N0C056"
        SQLSTR += ",tb1.N0C057 as tb1_N0C057"
        SQLSTR += ",tb1.N0C058 as tb1_N0C058"
        SQLSTR += ",tb1.N0C059 as tb1_N0C059"
        SQLSTR += ",tb1.N0C060 as tb1_N0C060"
        SQLSTR += ",tb1.TUKI As tb1_TUKI"
        SQLSTR += " from NENC0 as tb1 "
        ' Both branches share the same filters. The year bounds are quoted strings with single
        ' quotes doubled. The prefecture goes through Val, so non-numeric input becomes 0. The
        ' insurer must exist in 保険者マスタ, 報告マスタ N_FPD must be 1, and HCD 901 to 914 are excluded. An
        ' empty insurer argument selects every insurer in the prefecture.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            '保険者選択なし
            SQLSTR += " where " _
                        & " tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' and '" & g終了年度.Replace("'", "''") & "'" _
                        & "   and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() _
                        & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                        & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
                        & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"

        Else
            ' Adds a single-insurer filter. Val turns an argument like "012" into 12, so leading
            ' zeros in the argument make no difference.
            SQLSTR += " where " _
                        & " tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' and '" & g終了年度.Replace("'", "''") & "'" _
                        & "   and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() _
                        & "   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() _
                        & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                        & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
                        & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        DNCOS04 = False
        Try
            R = db.ExecuteSql2(SQLSTR, -1)
            ' With no matching rows nothing is appended, and the function still returns True.
            If R.HasRows Then
                Do While R.Read
                    ' When TUKI is null, W月 keeps DateTime's default value, and the later W月 =
                    ' Nothing test detects this to fall back to 年度 for keys1.
                    Dim W月 As DateTime = New DateTime()
                    If IsDBNull(R("tb1_TUKI")) = False Then
                        W月 = R("tb1_TUKI")
                    End If
                    Dim 年度 As DateTime = R("tb1_NENDO")
                    Dim W保険者 As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & R("tb1_TCD") & " and " & "HCD=" & R("tb1_HCD"))
                    ' A "0" or empty result from Refer means there is no old number, so the row's
                    ' own HCD is used instead.
                    If W保険者 = "0" Then W保険者 = ""
                    Dim W保険者番号 As String = IIf(W保険者 <> "", W保険者, R("tb1_HCD"))
                    ' Each new record goes at the incremented DCNT, so all seven arrays are
                    ' resized together to keep every index pointing at the same record.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    '基本情報部分です。
                    STR = ""
                    ' The header takes two characters starting at zero-based index 5 of
                    ' GetWareki's result. It then has fixed blocks: "0000", a 2-digit prefecture,
                    ' a 3-digit insurer, "C ", "04", "2", the run date and "0000". Because the run
                    ' date is included, the same data gives different text on different days.
                    STR += GetWareki(R("tb1_NENDO")).Substring(5, 2)                  ' 和暦年
                    STR += "0000"
                    STR += Integer.Parse(R("tb1_TCD")).ToString("00").ToString        ' TCD
                    ' For example, HCD 7 with no old number gives "007". A non-numeric OLDHCD
                    ' makes Integer.Parse throw, and the Catch then rewraps the error.
                    STR += Integer.Parse(W保険者番号).ToString("000").ToString        ' HCD (保険者番号)
                    STR += "C "      ' 業務区分
                    STR += "04"        ' 管理情報レコード
                    STR += "2"                  ' データ識別番号
                    STR += DateTime.Today.ToString("yyMMdd").ToString              ' 処理年月日
                    STR += "0000"                  ' 拡張領域
                    ' HCD 0, 888 and 999 get 保険区分 "0". Other insurers get the master's DIV, made
                    ' numeric with + 0 and formatted as a single digit.
                    STR += IIf(R("tb1_HCD") = 0 Or R("tb1_HCD") = 888 Or R("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & R("tb1_TCD") & " And " & "HCD" & "=" & R("tb1_HCD")) + 0).ToString("0").ToString)           ' 保険区分
                    STR += "             "               ' 拡張領域

                    STR += "             "              ' 拡張領域
                    STR += "        "                  ' 拡張領域
                    '取得した数値を編集して、テキストファイルへ書きこむ文字列を作ります。
                    STR += IIf(R("tb1_N0C046") >= 0, "0" & System.Math.Abs(Decimal.Parse(R("tb1_N0C046"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(R("tb1_N0C046"))).ToString("000000000000"))  ' 金額
                    STR += IIf(R("tb1_N0C047") >= 0, "0" & Math.Abs(Decimal.Parse(R("tb1_N0C047"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(R("tb1_N0C047"))).ToString("000000000000"))  ' 金額
                    STR += IIf(R("tb1_N0C048") >= 0, "0" & Math.Abs(Decimal.Parse(R("tb1_N0C048"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(R("tb1_N0C048"))).ToString("000000000000"))  ' 金額
                    STR += IIf(R("tb1_N0C049") >= 0, "0" & Math.Abs(Decimal.Parse(R("tb1_N0C049"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(R("tb1_N0C049"))).ToString("000000000000"))  ' 金額
                    STR += IIf(R("tb1_N0C050") >= 0, "0" & Math.Abs(Decimal.Parse(R("tb1_N0C050"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(R("tb1_N0C050"))).ToString("000000000000"))  ' 金額
                    STR += IIf(R("tb1_N0C051") >= 0, "0" & Math.Abs(Decimal.Parse(R("tb1_N0C051"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(R("tb1_N0C051"))).ToString("000000000000"))  ' 金額
                    STR += IIf(R("tb1_N0C052") >= 0, "0" & Math.Abs(Decimal.Parse(R("tb1_N0C052"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(R("tb1_N0C052"))).ToString("000000000000"))  ' 金額
                    STR += IIf(R("tb1_N0C053") >= 0, "0" & Math.Abs(Decimal.Parse(R("tb1_N0C053"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(R("tb1_N0C053"))).ToString("000000000000"))  ' 金額
                    STR += IIf(R("tb1_N0C054") >= 0, "0" & Math.Abs(Decimal.Parse(R("tb1_N0C054"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(R("tb1_N0C054"))).ToString("000000000000"))  ' 金額
                    STR += IIf(R("tb1_N0C055") >= 0, "0" & Math.Abs(Decimal.Parse(R("tb1_N0C055"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(R("tb1_N0C055"))).ToString("000000000000"))  ' 金額
                    STR += IIf(R("tb1_N0C056") >= 0, "0" & Math.Abs(Decimal.Parse(R("tb1_N0C056"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(R("tb1_N0C056"))).ToString("000000000000"))  ' 金額
                    STR += IIf(R("tb1_N0C057") >= 0, "0" & Math.Abs(Decimal.Parse(R("tb1_N0C057"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(R("tb1_N0C057"))).ToString("000000000000"))  ' 金額
                    STR += IIf(R("tb1_N0C058") >= 0, "0" & Math.Abs(Decimal.Parse(R("tb1_N0C058"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(R("tb1_N0C058"))).ToString("000000000000"))  ' 金額
                    STR += IIf(R("tb1_N0C059") >= 0, "0" & Math.Abs(Decimal.Parse(R("tb1_N0C059"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(R("tb1_N0C059"))).ToString("000000000000"))  ' 金額
                    STR += IIf(R("tb1_N0C060") >= 0, "0" & Math.Abs(Decimal.Parse(R("tb1_N0C060"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(R("tb1_N0C060"))).ToString("000000000000"))  ' 金額

                    'あとは、テーブルからの単純な文字列です。
                    If W月 = Nothing Then
                        ' W月 and 年度 are read from each row, so every record from one call
                        ' gets its own row's year key.
                        keys1(DCNT) = 年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = W月.ToString("yyyy")
                    End If
                    ' HCD 0 maps to "131", 999 to "132", 888 to "133", and any other code to
                    ' "231". These special codes therefore sort ahead of ordinary insurers when
                    ' keys2 is compared as text.
                    keys2(DCNT) = IIf(R("tb1_HCD") = 0, "131", IIf(R("tb1_HCD") = 999, "132", IIf(R("tb1_HCD") = 888, "133", "231")))       ' SORT
                    keys3(DCNT) = Integer.Parse(R("tb1_TCD")).ToString("00").ToString                     ' TCD
                    keys4(DCNT) = Integer.Parse(W保険者番号).ToString("000").ToString                     ' HCD
                    ' keys5 marks the record type. Every record appended here carries "04",
                    ' matching the 管理情報レコード code written into the text.
                    keys5(DCNT) = "04"                     ' 管理情報レコード
                    ary(DCNT) = STR
                Loop
            End If

        Catch ex As Exception
            ' Any failure, including a parse error on a single row, stops the loop. Records
            ' already appended stay in the shared arrays. The message is prefixed with the method
            ' name so the caller can tell where it came from.
            Throw New Exception("DNCOS04 " + ex.Message, ex)
        Finally
            ' Disposing in Finally releases the reader whether the loop finishes or throws.
            If R IsNot Nothing Then R.Dispose()
        End Try
        ' True is reached only after every row has been appended. A failure leaves by the rethrown
        ' exception instead.
        DNCOS04 = True
    End Function

End Class
End Namespace
