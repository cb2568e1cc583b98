' Reads yearly rows from NENB3 for one prefecture code, and optionally one insurer code, across a
' range of years. Each row becomes a fixed-width text record in the shared ary array, with
' matching sort keys in keys1–keys5 and the running count in DCNT. The query is built as text, run
' through db.ExecuteSql2, and read forward. The arrays grow with ReDim Preserve, so repeated calls
' add to the records already collected rather than replacing them.
Imports System.Data.Odbc
Imports System.Globalization
Imports KLTAN13.CmnFld


Namespace KLTAN13
Partial Public Class FPDCLASSnH30

#Region "<<患者糖尿病なし>>"

    ''' <summary>
    ''' Returns True once all rows are read, including when nothing matches. Any failure during the
    ''' query or formatting is rethrown, wrapped in another exception.
    ''' </summary>
    Public Function DNB3OS01(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim rc As Boolean = False
        Dim rs As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim wd As String = ""

        sql = "select "

        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.N0Q001 as tb1_N0Q001"
        sql &= ",tb1.N0Q002 as tb1_N0Q002"
        sql &= ",tb1.N0Q003 as tb1_N0Q003"
        sql &= ",tb1.N0Q004 as tb1_N0Q004"
        sql &= ",tb1.N0Q005 as tb1_N0Q005"
        sql &= ",tb1.N0Q006 as tb1_N0Q006"
        sql &= ",tb1.N0Q007 as tb1_N0Q007"
        sql &= ",tb1.N0Q008 as tb1_N0Q008"
        sql &= ",tb1.N0Q009 as tb1_N0Q009"
        sql &= ",tb1.N0Q010 as tb1_N0Q010"
        sql &= ",tb1.N0Q011 as tb1_N0Q011"
        sql &= ",tb1.N0Q012 as tb1_N0Q012"
        sql &= ",tb1.N0Q013 as tb1_N0Q013"
        sql &= ",tb1.N0Q014 as tb1_N0Q014"
        sql &= ",tb1.N0Q015 as tb1_N0Q015"

        sql &= ",tb1.TUKI As tb1_TUKI"

        sql &= " from NENB3 as tb1 "

        ' An empty insurer code selects every insurer under the prefecture. Both branches keep
        ' only pairs that exist in 保険者マスタ, whose 報告マスタ N_FPD is 1, and whose HCD is outside
        ' 901–914. The code arguments are parsed here, before the Try, so a non-numeric code
        ' throws FormatException without the DNB3OS01 prefix.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql &= " where " &
                     " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
            "  and  " & " tb1.TCD=" & DNB3OS01NumericLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " " &
            "and  " &
            " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
            " and " &
            "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " & " and  " & " HCD=tb1.HCD)=1 " &
            "and " &
            " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"

        Else
            sql &= " where " &
                   " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
            "  and  " & " tb1.TCD=" & DNB3OS01NumericLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " " &
            "  and  " & " tb1.HCD=" & DNB3OS01NumericLiteral(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " " &
                         "and  " &
                         " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                         " and " &
                         "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " & " and  " & " HCD=tb1.HCD)=1 " &
                         "and " &
                         " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "


        End If

        rc = False

        Try
            ' The reader is disposed in Finally whether the loop completes or throws.
            rs = db.ExecuteSql2(sql, -1)

            If (rs.HasRows) Then

                '順方向
                While (rs.Read())

                    ' Nothing gives Date.MinValue, which stays in place when TUKI is null. The
                    ' check further down relies on this to fall back to the NENDO year.
                    Dim ww出力日付 As DateTime = Nothing

                    If (IsDBNull(rs.Item("tb1_TUKI")) = False) Then
                        ww出力日付 = rs.Item("tb1_TUKI")
                    End If

                    Dim wwNENDO As DateTime = rs.Item("tb1_NENDO")

                    ' An OLDHCD of "0" counts as absent, and the row's own HCD is used instead.
                    ' For example, OLDHCD 0 with HCD 12 yields "012" in both the record and keys4.
                    Dim wwHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & rs.Item("tb1_TCD") & " and " & "HCD=" & rs.Item("tb1_HCD"))

                    If wwHCD = "0" Then
                        wwHCD = ""
                    End If

                    Dim wwOLDHCD As String = ""
                    wwOLDHCD = IIf(wwHCD <> "", wwHCD, rs.Item("tb1_HCD"))


                    ' DCNT is incremented first, so the new entry goes at index DCNT. ReDim
                    ' Preserve to upper bound DCNT keeps every earlier entry.
                    DCNT += 1

                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)


                    wd = ""
                    ' Takes the two characters at offsets 5–6 of GetWareki's text for NENDO.
                    wd &= GetWareki(rs.Item("tb1_NENDO")).Substring(5, 2)
                    wd &= "0000"
                    ' Codes are zero-padded, so prefecture 7 becomes "07" and an insurer of 12
                    ' becomes "012".
                    wd &= Integer.Parse(rs.Item("tb1_TCD")).ToString("00").ToString
                    wd &= Integer.Parse(wwOLDHCD).ToString("000").ToString
                    wd &= "B3"
                    wd &= "01"
                    wd &= "2" ' 繰り返し区分（0:繰り返し処理しない、1～9:繰り返し処理する）
                    ' Today's date is embedded, so identical data produces different records on
                    ' different run days.
                    wd &= Date.Today.ToString("yyMMdd").ToString
                    wd &= "0000"


                    ' HCD 0, 888 and 999 write "0"; any other HCD writes DIV from 保険者マスタ as a
                    ' single number. IIf evaluates both branches, so Refer runs even for those
                    ' three codes.
                    wd &= IIf((rs.Item("tb1_HCD") = 000) Or (rs.Item("tb1_HCD") = 888) Or (rs.Item("tb1_HCD") = 999), "0", (Refer("保険者マスタ", "DIV", "TCD=" & rs.Item("tb1_TCD") & " And " & "HCD" & "=" & rs.Item("tb1_HCD")) + 0).ToString("0").ToString)


                    wd &= "             "

                    'ｓｐ１3桁-sp
                    wd &= "             "

                    ' The two 13-space blocks and this 8-space block give 34 filler characters.
                    ' Each of the fifteen counts that follow takes 13 characters: "0" or "-" for
                    ' the sign, then the 12-digit absolute value. For example, 45 gives
                    ' "0000000000045" and -3 gives "-000000000003".
                    wd &= "        "

                    ' 75歳から人数
                    wd &= IIf(rs.Item("tb1_N0Q001") >= 0, "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0Q001"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0Q001"))).ToString("000000000000"))
                    ' 75歳から1号
                    wd &= IIf(rs.Item("tb1_N0Q002") >= 0, "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0Q002"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0Q002"))).ToString("000000000000"))
                    ' 75歳から1号30
                    wd &= IIf(rs.Item("tb1_N0Q003") >= 0, "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0Q003"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0Q003"))).ToString("000000000000"))
                    ' 75歳から1号40
                    wd &= IIf(rs.Item("tb1_N0Q004") >= 0, "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0Q004"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0Q004"))).ToString("000000000000"))
                    ' 75歳から1号50
                    wd &= IIf(rs.Item("tb1_N0Q005") >= 0, "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0Q005"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0Q005"))).ToString("000000000000"))
                    ' 75歳から1号60
                    wd &= IIf(rs.Item("tb1_N0Q006") >= 0, "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0Q006"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0Q006"))).ToString("000000000000"))
                    ' 75歳から1号70
                    wd &= IIf(rs.Item("tb1_N0Q007") >= 0, "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0Q007"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0Q007"))).ToString("000000000000"))
                    ' 75歳から1号80
                    wd &= IIf(rs.Item("tb1_N0Q008") >= 0, "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0Q008"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0Q008"))).ToString("000000000000"))
                    ' 75歳から1号90
                    wd &= IIf(rs.Item("tb1_N0Q009") >= 0, "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0Q009"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0Q009"))).ToString("000000000000"))
                    ' 75歳から100以上
                    wd &= IIf(rs.Item("tb1_N0Q010") >= 0, "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0Q010"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0Q010"))).ToString("000000000000"))
                    ' 65歳から人数
                    wd &= IIf(rs.Item("tb1_N0Q011") >= 0, "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0Q011"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0Q011"))).ToString("000000000000"))
                    ' 65歳から1号
                    wd &= IIf(rs.Item("tb1_N0Q012") >= 0, "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0Q012"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0Q012"))).ToString("000000000000"))
                    ' 65歳から1号30
                    wd &= IIf(rs.Item("tb1_N0Q013") >= 0, "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0Q013"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0Q013"))).ToString("000000000000"))
                    ' 65歳から1号40
                    wd &= IIf(rs.Item("tb1_N0Q014") >= 0, "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0Q014"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0Q014"))).ToString("000000000000"))
                    ' 65歳から1号50
                    wd &= IIf(rs.Item("tb1_N0Q015") >= 0, "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0Q015"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0Q015"))).ToString("000000000000"))

                    ' The key year comes from TUKI when it was present, otherwise from NENDO.
                    If ww出力日付 = Date.MinValue Then
                        keys1(DCNT) = wwNENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = (ww出力日付).ToString("yyyy")
                    End If

                    ' The same fixed key is used for every record from this function.
                    keys2(DCNT) = "223"

                    ' keys3 and keys4 repeat the padded prefecture and insurer codes written into
                    ' the record, so they sort in line with the text.
                    keys3(DCNT) = Integer.Parse(rs.Item("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(wwOLDHCD).ToString("000").ToString

                    keys5(DCNT) = "01"

                    ' The record is stored at the same index as its keys, so ary and keys1–keys5
                    ' stay aligned entry for entry.
                    ary(DCNT) = wd

                End While

            End If

        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("DNB3OS01 " & ex.Message, ex)
        Finally
            If rs IsNot Nothing Then
                rs.Dispose()
            End If
        End Try

        rc = True
        Return (rc)

    End Function

    ''' <summary>
    ''' Parses as Long with integer style and invariant culture, which allows surrounding whitespace
    ''' and a leading sign. For example, "07" becomes "7" and " 12 " becomes "12". Empty or
    ''' non-numeric text throws, so only digits and an optional minus sign reach the SQL text.
    ''' </summary>
    Private Shared Function DNB3OS01NumericLiteral(ByVal value As String) As String
        Return Long.Parse(value, NumberStyles.Integer, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture)
    End Function

#End Region

End Class
End Namespace
