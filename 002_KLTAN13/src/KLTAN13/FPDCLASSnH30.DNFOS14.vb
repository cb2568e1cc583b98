' Reads yearly amount rows for one prefecture, and optionally one insurer, from NENF0 and turns
' each row into a fixed-width text record. Each record goes into the shared array ary at index
' DCNT, and the key arrays keys1 to keys5 get matching sort or lookup values at the same index.
' Rows are kept only when the insurer exists in 保険者マスタ, its 報告マスタ N_FPD flag is 1, and its HCD is
' not one of 901 to 914. The caller reads ary and the keys arrays after DNFOS14 returns.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    '----------------------------------------------------------------------------------------------------


    '********************************************************************************************************************
    Public Function DNFOS14(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim SQL1 As String = ""
        Dim upd_str As String = ""

        ' Each column gets a tb1_ alias, and the loop below reads values only by those aliases.
        SQL1 = "select "
        SQL1 = SQL1 & " tb1.NENDO as tb1_NENDO"
        SQL1 = SQL1 & ",tb1.TCD as tb1_TCD"
        SQL1 = SQL1 & ",tb1.HCD as tb1_HCD"
        SQL1 = SQL1 & ",tb1.N0F196 as tb1_N0F196"
        SQL1 = SQL1 & ",tb1.N0F197 as tb1_N0F197"
        SQL1 = SQL1 & ",tb1.N0F198 as tb1_N0F198"
        SQL1 = SQL1 & ",tb1.N0F199 as tb1_N0F199"
        SQL1 = SQL1 & ",tb1.N0F200 as tb1_N0F200"
        SQL1 = SQL1 & ",tb1.N0F201 as tb1_N0F201"
        SQL1 = SQL1 & ",tb1.N0F202 as tb1_N0F202"
        SQL1 = SQL1 & ",tb1.N0F203 as tb1_N0F203"
        SQL1 = SQL1 & ",tb1.N0F204 as tb1_N0F204"
        SQL1 = SQL1 & ",tb1.N0F205 as tb1_N0F205"
        SQL1 = SQL1 & ",tb1.N0F206 as tb1_N0F206"
        SQL1 = SQL1 & ",tb1.N0F207 as tb1_N0F207"
        SQL1 = SQL1 & ",tb1.N0F208 as tb1_N0F208"
        SQL1 = SQL1 & ",tb1.N0F209 as tb1_N0F209"
        SQL1 = SQL1 & ",tb1.TUKI As tb1_TUKI"


        SQL1 = SQL1 & " from NENF0 as tb1 "
        ' An empty insurer number means every insurer of the prefecture that passes the filters.
        ' Text values go through ToSqlText so a quote in the year cannot end the literal.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL1 = SQL1 & " where " _
                & " tb1.NENDO between '" & ToSqlText(g開始年度) & "' and '" & ToSqlText(g終了年度) & "' " _
                & "  and   tb1.TCD=" & ToSqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " " _
                & "and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  " _
                & "and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
                & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            SQL1 = SQL1 & " where " _
                & " tb1.NENDO between '" & ToSqlText(g開始年度) & "' and '" & ToSqlText(g終了年度) & "' " _
                & "  and   tb1.TCD=" & ToSqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " " _
                & "  and   tb1.HCD=" & ToSqlNumber(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " " _
                & "and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  " _
                & "and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
                & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If
        ' False is set first, but any failure is rethrown below, so callers see either True or an
        ' exception.
        DNFOS14 = False
        Try
            ' dr must be disposed in Finally on every path, including when the query or a row
            ' fails.
            dr = db.ExecuteSql2(SQL1, -1)
            If dr.HasRows = True Then

                While dr.Read()
                    Dim ts As New DateTime
                    ' A NULL TUKI leaves ts at the default DateTime, and the check before keys1
                    ' tests for that value.
                    If Not (IsDBNull(dr("tb1_TUKI"))) Then
                        ts = dr("tb1_TUKI")
                    End If
                    Dim tn As DateTime = dr("tb1_NENDO")


                    ' A nonzero OLDHCD in the insurer master replaces the current HCD in the
                    ' record and in keys4. A lookup result of "0" counts as no old number.
                    Dim wyno As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    If wyno = "0" Then wyno = ""
                    Dim wwyno As String = IIf(wyno <> "", wyno, dr("tb1_HCD"))


                    ' DCNT is raised before the arrays are resized, so ReDim Preserve to DCNT
                    ' always creates slot DCNT. It also keeps every array the same length, with
                    ' earlier rows untouched.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    Dim wy As Integer = 0

                    '連番

                    Dim wtoday As DateTime
                    upd_str = ""
                    ' The record header is two characters taken at offset 5 of the GetWareki
                    ' result, then "0000", a 2-digit prefecture, a 3-digit insurer, "F ", "14",
                    ' "2", today as yyMMdd, and "0000". For example, TCD 7 and insurer 25 give
                    ' "07025".
                    upd_str = upd_str & GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    upd_str = upd_str & "0000"                          '"データの時
                    wy = Integer.Parse(dr("tb1_TCD"))
                    upd_str = upd_str & wy.ToString("00").ToString     '都道府県番号
                    wy = Integer.Parse(wwyno)
                    upd_str = upd_str & wy.ToString("000").ToString     '保険者番号
                    upd_str = upd_str & "F "                            'ﾚｺｰﾄﾞ種別    4
                    upd_str = upd_str & "14"                            '歯科データ
                    upd_str = upd_str & "2"                             '報告区分（１：確定報告、２：仮報告）
                    wtoday = Date.Today
                    upd_str = upd_str & wtoday.ToString("yyMMdd").ToString  '報告日付
                    upd_str = upd_str & "0000"                              '金額データがない時

                    ' HCD 0, 888 or 999 always writes "0". Other insurers write DIV from the
                    ' master, made numeric by "+ 0". Because IIf evaluates both branches, Refer
                    ' runs for every row.
                    upd_str = upd_str & IIf((dr("tb1_HCD") = 0 Or dr("tb1_HCD") = 888 Or dr("tb1_HCD") = 999),
                                    "0",
                                     (Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0).ToString("0").ToString)   '報告データ計が「0」か

                    ' Three blank fields of 13, 13 and 8 spaces keep the amount fields at fixed
                    ' offsets. With a one-digit DIV, a full record is 256 characters.
                    upd_str = upd_str & "             "                     ' 保留欄?１列分
                    upd_str = upd_str & "             "                     '"療養文費用額
                    upd_str = upd_str & "        "                          '"レセプト件数計
                    ' Each amount is 13 characters: a sign character, "0" or "-", then the
                    ' absolute value padded to 12 digits. For example, -1234 becomes
                    ' "-000000001234" and 56 becomes "0000000000056". A value with more than 12
                    ' digits makes the field longer and shifts every later field.
                    upd_str = upd_str & IIf(dr("tb1_N0F196") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F196"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F196"))).ToString("000000000000"))               '"出産育児一時金（300001）
                    upd_str = upd_str & IIf(dr("tb1_N0F197") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F197"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F197"))).ToString("000000000000"))     '"傷病手当金（300011）
                    ' Fields N0F198, N0F201, N0F205 and N0F208 carry data only when NENDO, written
                    ' as yyyyMMdd, sorts at or before the fixed cutoff string. This works because
                    ' yyyyMMdd text sorts the same way as dates. Later years write thirteen zeros
                    ' instead.
                    upd_str = upd_str & If(tn.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_N0F198") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F198"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F198"))).ToString("000000000000")), "0000000000000")      '"傷病手当金(一般分・第一種（２０年３月以前）(300012)
                    upd_str = upd_str & IIf(dr("tb1_N0F199") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F199"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F199"))).ToString("000000000000"))     '"傷病手当金(一般分・第三十四条第一項第三号(300013)
                    upd_str = upd_str & IIf(dr("tb1_N0F200") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F200"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F200"))).ToString("000000000000"))     '""傷病手当金(一般分・第二種（２０年４月以降）(300014)
                    upd_str = upd_str & If(tn.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_N0F201") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F201"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F201"))).ToString("000000000000")), "0000000000000")     '"傷病手当金(退職者分・第一種（２０年３月以前）(300022)
                    upd_str = upd_str & IIf(dr("tb1_N0F202") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F202"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F202"))).ToString("000000000000"))     '"傷病手当金(退職者分・第三十四条第一項第三号(300023)
                    upd_str = upd_str & IIf(dr("tb1_N0F203") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F203"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F203"))).ToString("000000000000"))     '""傷病手当金(退職者分・第二種（２０年４月以降）(300024)
                    upd_str = upd_str & IIf(dr("tb1_N0F204") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F204"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F204"))).ToString("000000000000"))     '""傷病手当金(退職者分・その他)(300029)
                    upd_str = upd_str & If(tn.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_N0F205") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F205"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F205"))).ToString("000000000000")), "0000000000000")     '"資格喪失後の継続給付高額(第一種(300032)
                    upd_str = upd_str & IIf(dr("tb1_N0F206") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F206"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F206"))).ToString("000000000000"))     '"資格喪失後の継続給付高額(第三十四条第一項第三号(300033)
                    upd_str = upd_str & IIf(dr("tb1_N0F207") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F207"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F207"))).ToString("000000000000"))     '""資格喪失後の継続給付高額(第二種(300034)
                    upd_str = upd_str & If(tn.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_N0F208") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F208"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F208"))).ToString("000000000000")), "0000000000000")     '"移送費(一般分)(300042)
                    upd_str = upd_str & IIf(dr("tb1_N0F209") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F209"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F209"))).ToString("000000000000"))     '"移送費(退職者分)(300062)
                    upd_str = upd_str & "0000000000000"     '"訪問看護療養費(300072)"
                    '------------------------------------------------------------------------------------------------------------------------------------


                    If ts = #12:00:00 AM# Then
                        ' The key year comes from NENDO when TUKI was NULL, and from TUKI
                        ' otherwise.
                        keys1(DCNT) = tn.ToString("yyyy") '年度                1
                    Else
                        keys1(DCNT) = ts.ToString("yyyy") '年度                1
                    End If
                    ' HCD 0 maps to "161", 999 to "162", 888 to "163", and every other insurer to
                    ' "261".
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "161", IIf(dr("tb1_HCD") = 999, "162", IIf(dr("tb1_HCD") = 888, "163", "261"))) '報告分の名称    　    3
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString '都道府県                2
                    keys4(DCNT) = Integer.Parse(wwyno).ToString("000").ToString    '保険者                   3
                    keys5(DCNT) = "14"      '種別番号          2

                    ' The record is stored only after all keys are set, so ary and keys1 to keys5
                    ' stay aligned at index DCNT.
                    ary(DCNT) = upd_str
                End While
            End If

        Catch ex As Exception
            ' The message is prefixed with the method name, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("DNFOS14 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        ' Reached only when the query and every row completed, including when the query returned
        ' no rows.
        DNFOS14 = True
    End Function

    ''' <summary>
    ''' Doubles single quotes so the value can sit inside a quoted SQL literal. Nothing becomes an
    ''' empty string.
    ''' </summary>
    Private Shared Function ToSqlText(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Return value.Replace("'", "''")
    End Function


End Class
End Namespace
