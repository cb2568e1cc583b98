' Turns NENB0 rows for a year range and one prefecture code (optionally one insurer code) into
' fixed-layout text records tagged with table number 14, and appends each record with its key
' strings to arrays the partial class shares. DNBOS14 builds and runs the query, then for each row
' looks up master data through Refer, writes a header, a base value, blank filler and fifteen
' signed 13-character amount fields. DCNT, ary and keys1 to keys5 live outside this method, so
' repeated calls keep adding to the same arrays. The two private helpers quote or validate the
' caller's values before they go into the SQL text.
Imports System.Web.UI.WebControls
Imports System.Drawing.Printing
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Returns True after every matching row has been appended; any failure is rethrown wrapped
    ''' rather than reported as False, so callers only ever see True or an exception.
    ''' </summary>
    Public Function DNBOS14(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim sql, txt As String
        sql = ""
        txt = ""
        ' Each column is aliased with a tb1_ prefix, and the loop below reads the row only through
        ' these alias names.
        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.N0B196 as tb1_N0B196"
        sql &= ",tb1.N0B197 as tb1_N0B197"
        sql &= ",tb1.N0B198 as tb1_N0B198"
        sql &= ",tb1.N0B199 as tb1_N0B199"
        sql &= ",tb1.N0B200 as tb1_N0B200"
        sql &= ",tb1.N0B201 as tb1_N0B201"
        sql &= ",tb1.N0B202 as tb1_N0B202"
        sql &= ",tb1.N0B203 as tb1_N0B203"
        sql &= ",tb1.N0B204 as tb1_N0B204"
        sql &= ",tb1.N0B205 as tb1_N0B205"
        sql &= ",tb1.N0B206 as tb1_N0B206"
        sql &= ",tb1.N0B207 as tb1_N0B207"
        sql &= ",tb1.N0B208 as tb1_N0B208"
        sql &= ",tb1.N0B209 as tb1_N0B209"
        sql &= ",tb1.N0B210 as tb1_N0B210"
        sql &= ",tb1.TUKI As tb1_TUKI"

        sql &= " from NENB0 as tb1 "

        ' An empty insurer code selects every insurer of the prefecture; otherwise this branch is
        ' used and the only difference is the extra HCD filter in the else branch. Both branches
        ' keep only insurers present in 保険者マスタ whose 報告マスタ N_FPD equals 1, and leave out HCD 901
        ' to 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then '全国有 
            sql += _
            " where " & _
            " tb1.NENDO between " & DNBOS14SqlText(g開始年度) & " and " & DNBOS14SqlText(g終了年度) & "  " & _
            " and " & _
            "  tb1.TCD=" & DNBOS14SqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & _
            " and " & _
            "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
            " and " & _
            "  (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " & _
            " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906'" & _
            " and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909'" & _
            " and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912'" & _
            " and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else '保険者指定
            ' DNBOS14SqlNumber throws FormatException on a non-integer code before any query runs,
            ' so a bad prefecture or insurer code never reaches the database.
            sql += _
            " where " & _
            " tb1.NENDO between " & DNBOS14SqlText(g開始年度) & " and " & DNBOS14SqlText(g終了年度) & "  " & _
            " and " & _
            "  tb1.TCD=" & DNBOS14SqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & _
            "   and " & _
            "  tb1.HCD=" & DNBOS14SqlNumber(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & _
            " and " & _
            "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
            " and " & _
            "  (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " & _
            " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906'" & _
            " and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909'" & _
            " and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912'" & _
            " and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' This stays False only until the final line; an exception leaves the function through the
        ' rethrow in the Catch block instead.
        DNBOS14 = False
        Try
            ' With no rows, HasRows is False, nothing is appended, and the function still returns
            ' True.
            dr = db.ExecuteSql2(sql, -1)
            If dr.HasRows Then
                While dr.Read
                    ' A new Date is 0001-01-01 at midnight; the check before the keys are filled
                    ' compares against this value to tell that TUKI was null.
                    Dim tuki As Date = New Date
                    If IsDBNull(dr("tb1_TUKI")) = False Then
                        tuki = dr("tb1_TUKI")
                    End If
                    ' NENDO is read as a Date; its yyyyMMdd form decides below whether each amount
                    ' is written or zeroed.
                    Dim wkM2 As Date = dr("tb1_NENDO")
                    ' TCD and HCD are put into the condition unquoted, straight from the row;
                    ' OLDHCD is then swapped in for HCD when present.
                    Dim pHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))

                    ' A stored OLDHCD of "0" counts as none, so the row's own HCD is used.
                    If pHCD = "0" Then
                        pHCD = ""
                    End If
                    ' gHCD feeds both the header's insurer field and keys4, so both carry the
                    ' replacement code. Integer.Parse below throws if it is not numeric.
                    Dim gHCD As String = IIf(pHCD <> "", pHCD, dr("tb1_HCD"))

                    ' The shared counter is bumped before the arrays grow, so index DCNT always
                    ' exists and all seven arrays stay the same length.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' Header layout: two characters from index 5 of the GetWareki text, "0000",
                    ' TCD as two digits, insurer as three digits, "B ", "14", "2", today's yyMMdd,
                    ' then "0000". For example, TCD 7 and gHCD 12 give "07" and "012".
                    txt = ""
                    '「請求年月」
                    txt &= GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    '「処理年月」
                    txt &= "0000"
                    ''「都道府県番号」
                    txt &= Integer.Parse(dr("tb1_TCD")).ToString("00").ToString()
                    '「保険者番号」20150526
                    txt &= Integer.Parse(gHCD).ToString("000").ToString()
                    '「新旧区分」2:新区分
                    txt &= "B "
                    '「表番号」
                    txt &= "14"
                    '「コード」
                    txt &= "2"
                    '「作成年月日」
                    txt &= System.DateTime.Today.ToString("yyMMdd").ToString()

                    txt &= "0000"
                    '「計」
                    '「前期繰越金」
                    '国県の場合は、評価量を"0"として出力
                    Dim bol As Boolean
                    ' Or evaluates all three comparisons, and each compares the HCD value with a
                    ' number through implicit conversion.
                    bol = dr("tb1_HCD") = 0 Or dr("tb1_HCD") = 888 Or dr("tb1_HCD") = 999
                    Dim strFalse As String = "0"
                    ' Adding 0 forces the looked-up DIV value into a number before it is
                    ' formatted.
                    Dim value As Double = Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0

                    ' HCD 0, 888 and 999 write "0"; others write DIV rounded to a whole number
                    ' with no padding, so this field's width varies with the value.
                    txt &= IIf(bol, strFalse, value.ToString("0").ToString)


                    '「介護納付金」
                    txt &= "             "
                    '「前期高額医療費納付金」
                    txt &= "             "
                    '「流用額のうち介護納付金充当額」
                    '「流用額のうち前期介護充当額」
                    txt &= "        "
                    '「他会計繰入金（一般会計繰入金を除く）－保険者支援制度分」
                    '「国保財政安定化支援事業繰入金（事業費納付金）」
                    '「国保財政安定化支援事業繰入金（保険者支援分）」
                    '「退職被保険者等に係る他会計繰入金」
                    '※以降除外項目

                    Dim bk1 As Boolean = Not (wkM2.ToString("yyyyMMdd") < "20020101")
                    ' Each amount field is 13 characters: "0" then the 12-digit absolute value, or
                    ' "-" then the same digits. For example, 5678 gives "0000000005678" and -1234
                    ' gives "-000000001234". When the NENDO date sorts before 20020101, the field
                    ' is all zeros instead. A magnitude over 12 digits is not cut, so the field
                    ' grows past 13 characters.
                    Dim bk2 As Boolean = (dr("tb1_N0B196") >= 0)
                    Dim s As String = "0"
                    Dim num As Decimal = Math.Abs(Decimal.Parse(dr("tb1_N0B196")))
                    Dim plus As String = s & num.ToString("000000000000")
                    Dim minus As String = "-" & num.ToString("000000000000")
                    ' Both signed forms are built before IIf chooses between them, and the date
                    ' test wins over the sign test.
                    txt &= IIf(bk1, IIf(bk2, plus, minus), "0000000000000")

                    '「雑収入（受取補助金除く）」
                    Dim bk3 As Boolean = Not (wkM2.ToString("yyyyMMdd") < "20020101")
                    ' The same pattern repeats for N0B197 through N0B204, all with the 20020101
                    ' threshold; the fields must stay in column order because the record has no
                    ' separators.
                    Dim bk4 As Boolean = (dr("tb1_N0B197") >= 0)
                    Dim s1 As String = "0"
                    Dim num1 As Decimal = Math.Abs(Decimal.Parse(dr("tb1_N0B197")))
                    Dim plus1 As String = s1 & num1.ToString("000000000000")
                    Dim minus1 As String = "-" & num1.ToString("000000000000")
                    txt &= IIf(bk3, IIf(bk4, plus1, minus1), "0000000000000")
                    'eに隠し項目を作っているので新旧判定はシステムでする
                    '「基金取崩額」★
                    Dim bk5 As Boolean = Not (wkM2.ToString("yyyyMMdd") < "20020101")
                    Dim bk6 As Boolean = (dr("tb1_N0B198") >= 0)
                    Dim s2 As String = "0"
                    Dim num2 As Decimal = Math.Abs(Decimal.Parse(dr("tb1_N0B198")))
                    Dim plus2 As String = s2 & num2.ToString("000000000000")
                    Dim minus2 As String = "-" & num2.ToString("000000000000")
                    txt &= IIf(bk5, IIf(bk6, plus2, minus2), "0000000000000")

                    '「借入金等元金収入」★
                    Dim bk7 As Boolean = Not (wkM2.ToString("yyyyMMdd") < "20020101")
                    Dim bk8 As Boolean = (dr("tb1_N0B199") >= 0)
                    Dim s3 As String = "0"
                    Dim num3 As Decimal = Math.Abs(Decimal.Parse(dr("tb1_N0B199")))
                    Dim plus3 As String = s3 & num3.ToString("000000000000")
                    Dim minus3 As String = "-" & num3.ToString("000000000000")
                    txt &= IIf(bk7, IIf(bk8, plus3, minus3), "0000000000000")

                    '「その他の収入」★
                    Dim bk9 As Boolean = Not (wkM2.ToString("yyyyMMdd") < "20020101")
                    Dim bk10 As Boolean = (dr("tb1_N0B200") >= 0)
                    Dim s4 As String = "0"
                    Dim num4 As Decimal = Math.Abs(Decimal.Parse(dr("tb1_N0B200")))
                    Dim plus4 As String = s4 & num4.ToString("000000000000")
                    Dim minus4 As String = "-" & num4.ToString("000000000000")
                    txt &= IIf(bk9, IIf(bk10, plus4, minus4), "0000000000000")

                    '「基金積立額」
                    Dim bk11 As Boolean = Not (wkM2.ToString("yyyyMMdd") < "20020101")
                    Dim bk12 As Boolean = (dr("tb1_N0B201") >= 0)
                    Dim s5 As String = "0"
                    Dim num5 As Decimal = Math.Abs(Decimal.Parse(dr("tb1_N0B201")))
                    Dim plus5 As String = s5 & num5.ToString("000000000000")
                    Dim minus5 As String = "-" & num5.ToString("000000000000")
                    txt &= IIf(bk11, IIf(bk12, plus5, minus5), "0000000000000")

                    '「借入金等元金」
                    Dim bk13 As Boolean = Not (wkM2.ToString("yyyyMMdd") < "20020101")
                    Dim bk14 As Boolean = (dr("tb1_N0B202") >= 0)
                    Dim s6 As String = "0"
                    Dim num6 As Decimal = Math.Abs(Decimal.Parse(dr("tb1_N0B202")))
                    Dim plus6 As String = s6 & num6.ToString("000000000000")
                    Dim minus6 As String = "-" & num6.ToString("000000000000")
                    txt &= IIf(bk13, IIf(bk14, plus6, minus6), "0000000000000")

                    '「再保険金の受入」
                    Dim bk15 As Boolean = Not (wkM2.ToString("yyyyMMdd") < "20020101")
                    Dim bk16 As Boolean = (dr("tb1_N0B203") >= 0)
                    Dim s7 As String = "0"
                    Dim num7 As Decimal = Math.Abs(Decimal.Parse(dr("tb1_N0B203")))
                    Dim plus7 As String = s7 & num7.ToString("000000000000")
                    Dim minus7 As String = "-" & num7.ToString("000000000000")
                    txt &= IIf(bk15, IIf(bk16, plus7, minus7), "0000000000000")

                    '「償還金・還付金」
                    Dim bk17 As Boolean = Not (wkM2.ToString("yyyyMMdd") < "20020101")
                    Dim bk18 As Boolean = (dr("tb1_N0B204") >= 0)
                    Dim s8 As String = "0"
                    Dim num8 As Decimal = Math.Abs(Decimal.Parse(dr("tb1_N0B204")))
                    Dim plus8 As String = s8 & num8.ToString("000000000000")
                    Dim minus8 As String = "-" & num8.ToString("000000000000")
                    txt &= IIf(bk17, IIf(bk18, plus8, minus8), "0000000000000")

                    '「基金（退職含）目的外使用」
                    Dim bk19 As Boolean = Not (wkM2.ToString("yyyyMMdd") < "20030101")
                    Dim bk20 As Boolean = (dr("tb1_N0B205") >= 0)
                    Dim s9 As String = "0"
                    Dim num9 As Decimal = Math.Abs(Decimal.Parse(dr("tb1_N0B205")))
                    Dim plus9 As String = s9 & num9.ToString("000000000000")
                    Dim minus9 As String = "-" & num9.ToString("000000000000")
                    txt &= IIf(bk19, IIf(bk20, plus9, minus9), "0000000000000")

                    'eに隠し項目を作っているので新旧判定はシステムでする
                    '「再保険金(合算調整？)の払出」★
                    Dim bk21 As Boolean = Not (wkM2.ToString("yyyyMMdd") < "20030101")
                    Dim bk22 As Boolean = (dr("tb1_N0B206") >= 0)
                    Dim s10 As String = "0"
                    Dim num10 As Decimal = Math.Abs(Decimal.Parse(dr("tb1_N0B206")))
                    Dim plus10 As String = s10 & num10.ToString("000000000000")
                    Dim minus10 As String = "-" & num10.ToString("000000000000")
                    txt &= IIf(bk21, IIf(bk22, plus10, minus10), "0000000000000")

                    '「国庫補助金返還金」★
                    Dim bk23 As Boolean = Not (wkM2.ToString("yyyyMMdd") < "20030101")
                    Dim bk24 As Boolean = (dr("tb1_N0B207") >= 0)
                    Dim s11 As String = "0"
                    Dim num11 As Decimal = Math.Abs(Decimal.Parse(dr("tb1_N0B207")))
                    Dim plus11 As String = s11 & num11.ToString("000000000000")
                    Dim minus11 As String = "-" & num11.ToString("000000000000")
                    txt &= IIf(bk23, IIf(bk24, plus11, minus11), "0000000000000")

                    '「介護従事者処遇改善臨時特例交付金等の管理」
                    Dim bk25 As Boolean = Not (wkM2.ToString("yyyyMMdd") < "20030101")
                    Dim bk26 As Boolean = (dr("tb1_N0B208") >= 0)
                    Dim s12 As String = "0"
                    Dim num12 As Decimal = Math.Abs(Decimal.Parse(dr("tb1_N0B208")))
                    Dim plus12 As String = s12 & num12.ToString("000000000000")
                    Dim minus12 As String = "-" & num12.ToString("000000000000")
                    txt &= IIf(bk25, IIf(bk26, plus12, minus12), "0000000000000")

                    '「地域支援事業費」
                    Dim bk27 As Boolean = Not (wkM2.ToString("yyyyMMdd") < "20030101")
                    Dim bk28 As Boolean = (dr("tb1_N0B209") >= 0)
                    Dim s13 As String = "0"
                    Dim num13 As Decimal = Math.Abs(Decimal.Parse(dr("tb1_N0B209")))
                    Dim plus13 As String = s13 & num13.ToString("000000000000")
                    Dim minus13 As String = "-" & num13.ToString("000000000000")
                    txt &= IIf(bk27, IIf(bk28, plus13, minus13), "0000000000000")

                    '「平成２０年度介護保険制度改革による臨時交付金」
                    Dim bk29 As Boolean = Not (wkM2.ToString("yyyyMMdd") < "20030101")
                    Dim bk30 As Boolean = (dr("tb1_N0B210") >= 0)
                    Dim s14 As String = "0"
                    Dim num14 As Decimal = Math.Abs(Decimal.Parse(dr("tb1_N0B210")))
                    Dim plus14 As String = s14 & num14.ToString("000000000000")
                    Dim minus14 As String = "-" & num14.ToString("000000000000")
                    txt &= IIf(bk29, IIf(bk30, plus14, minus14), "0000000000000")

                    ' When TUKI was null the year key comes from NENDO; otherwise it comes from
                    ' TUKI's year.
                    If tuki = #12:00:00 AM# Then
                        keys1(DCNT) = wkM2.ToString("yyyy")
                    Else
                        keys1(DCNT) = tuki.ToString("yyyy")
                    End If
                    ' HCD 0 maps to "121", 999 to "122" and 888 to "123"; any other insurer maps
                    ' to "221". All the nested IIf branches are evaluated for every row.
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "121", IIf(dr("tb1_HCD") = 999, "122", IIf(dr("tb1_HCD") = 888, "123", "221")))
                    ' keys3 and keys4 repeat the two-digit prefecture and three-digit insurer text
                    ' used in the header, both taken from the same values.
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString()
                    keys4(DCNT) = Integer.Parse(gHCD).ToString("000").ToString()
                    keys5(DCNT) = "14"
                    ' The record is stored last, so a row that throws during formatting leaves the
                    ' arrays grown at DCNT but without this entry.
                    ary(DCNT) = txt
                End While
            End If

        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner exception.
            Throw New Exception("DNBOS14 " & ex.Message, ex)
        Finally
            ' Runs on success and on failure, so the reader is released even when the rethrow
            ' happens.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
        DNBOS14 = True
    End Function

    ''' <summary>
    ''' Wraps the value in single quotes and doubles any embedded quote, e.g. O'X becomes 'O''X'.
    ''' Nothing becomes an empty quoted literal instead of failing.
    ''' </summary>
    Private Shared Function DNBOS14SqlText(ByVal value As String) As String
        Return "'" & If(value, "").Replace("'", "''") & "'"
    End Function

    ''' <summary>
    ''' Parses with invariant culture allowing surrounding spaces and a leading sign, then writes
    ''' the canonical digits, e.g. " 07" becomes "7". Empty or non-numeric text throws
    ''' FormatException, and values beyond the Long range throw OverflowException.
    ''' </summary>
    Private Shared Function DNBOS14SqlNumber(ByVal value As String) As String
        Return Long.Parse(value, System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

End Class
End Namespace
