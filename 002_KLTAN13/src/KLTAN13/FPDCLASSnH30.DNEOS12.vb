' Reads hand-entered business-income rows from NENE0 for a year range and a prefecture, optionally
' narrowed to one insurer, and turns each row into one fixed-width text record. For each row, the
' class-level counter DCNT is incremented and the arrays ary and keys0 to keys5 are resized. The
' record goes into ary, and its year, form code, prefecture, insurer and display target go into
' keys1 to keys5, all at the same index. Callers therefore read the output from those shared
' arrays, not from the return value. Each row also takes its old insurer number and its DIV value
' from 保険者マスタ through Refer.
Imports System.Data.Odbc
Imports System.Web

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    '手入力データの様式１－２と３－２の事業所得の内訳書の内容再確認（NEOSへの普アカ作成）
    Public Function DNEOS12(g開始年度 As String,
                 g終了年度 As String,
                 gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                 gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String
                 ) As Boolean
        Dim SqlStr As String
        Dim rs As OdbcDataReader = Nothing
        Dim rtn As Boolean
        Dim TUKI As DateTime
        Dim NENDO As DateTime
        Dim data As String = ""

        '対象データ取得
        SqlStr = ""
        SqlStr = "select "
        SqlStr += " tb1.NENDO as tb1_NENDO"
        SqlStr += ",tb1.TCD as tb1_TCD"
        SqlStr += ",tb1.HCD as tb1_HCD"
        SqlStr += ",tb1.N0E166 as tb1_N0E166"
        SqlStr += ",tb1.N0E167 as tb1_N0E167"
        SqlStr += ",tb1.N0E175 as tb1_N0E175"
        SqlStr += ",tb1.N0E176 as tb1_N0E176"
        SqlStr += ",tb1.N0E177 as tb1_N0E177"
        SqlStr += ",tb1.N0E178 as tb1_N0E178"
        SqlStr += ",tb1.N0E179 as tb1_N0E179"
        SqlStr += ",tb1.N0E180 as tb1_N0E180"
        SqlStr += ",tb1.TUKI As tb1_TUKI"
        SqlStr += " from NENE0 as tb1 "

        ' An empty insurer number selects every insurer in the prefecture except HCD 901 to 914. A
        ' row is kept only if its insurer exists in 保険者マスタ and its 報告マスタ N_FPD is 1. Years are
        ' compared as quoted text with single quotes doubled. TCD goes through Integer.Parse, so
        ' non-numeric input throws here, before the Try, and without the DNEOS12 prefix.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SqlStr += " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
                      "  and   tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString &
                      " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & 'エラーHCD排除
                      " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                      " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' This is the same filter as above, narrowed to one HCD. The HCD is also parsed as an
            ' integer before the Try.
            SqlStr += " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
                      "  and   tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString &
                      "   and   tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString &
                      " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & 'エラーHCD排除
                      " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                      " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        rtn = False
        Try
            ' The reader is disposed in Finally even when a row fails partway.
            rs = db.ExecuteSql2(SqlStr, -1)
            If rs.HasRows Then
                While rs.Read

                    TUKI = New DateTime
                    ' New DateTime is DateTime.MinValue, which equals #12:00:00 AM#. The key step
                    ' below relies on this value to detect a null TUKI.
                    If IsDBNull(rs("tb1_TUKI")) = False Then TUKI = CDate(rs("tb1_TUKI"))
                    NENDO = CDate(rs("tb1_NENDO"))


                    ' An OLDHCD of "0" is treated as no old number. When an old number is present,
                    ' it replaces HCD in the record and in keys4. The DIV lookup, the correction
                    ' test and keys2 still use the current HCD.
                    Dim wOLDHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & rs("tb1_TCD") & " and " & "HCD=" & rs("tb1_HCD"))
                    If wOLDHCD = "0" Then wOLDHCD = ""
                    Dim wHCD As String = IIf(wOLDHCD <> "", wOLDHCD, rs("tb1_HCD"))

                    '差分データがある場合のみ取得
                    DCNT += 1
                    ' Each array grows by one and keeps its earlier entries. DCNT is therefore the
                    ' index of the row being built, and records from earlier calls stay below it.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)


                    '抽出データ作成
                    data = ""

                    '都道府県番号
                    '保険者番号(2)
                    '保険者等の設立団体名  1～２桁目は西暦、3～4桁目は関係コード（0034）

                    data += GetWareki(rs("tb1_NENDO")).Substring(5, 2)
                    data += "0000"

                    ' Codes are zero-padded to fixed positions: TCD 5 gives "05", and HCD 12 gives
                    ' "012".
                    data += Integer.Parse(rs("tb1_TCD")).ToString("00").ToString
                    data += Integer.Parse(wHCD).ToString("000").ToString

                    '保険区分 A00 = "01"     協会 B00 = "02"     組合 C00 = "05" and  fpt <> "651"     単一医師国保 D00 = "06" and fpt = "651"     国保組合 E00 = "05" and fpt = "651" ※対象は、fptの5桁目とする 
                    data += "E "


                    '表示対象(12)
                    data += "12"

                    '旧作成区分 "2"
                    data += "2"

                    'レコード作成日
                    data += Date.Today.ToString("yyMMdd").ToString

                    '保険者番号(2)
                    '保険者等の設立団体名  1～２桁目は西暦、3～4桁目は関係コード（0034）
                    'データ内容 0000   データ内容 0000
                    data += "0000"

                    '補正率(12)

                    Dim wblnHOSEI As Boolean = (rs("tb1_HCD") = 0 Or rs("tb1_HCD") = 888 Or rs("tb1_HCD") = 999)
                    Dim wsngHOSEI = "0"
                    Dim wDiv As Double = CDbl(Refer("保険者マスタ", "DIV", "TCD=" & rs("tb1_TCD") & " And " & "HCD" & "=" & rs("tb1_HCD"))) + 0
                    data &= IIf(wblnHOSEI, wsngHOSEI, wDiv.ToString("0").ToString)

                    'データ内容 888  13桁
                    data += "             "
                    'データ内容 999  13桁
                    data += "             "

                    '補正区分(2)
                    data += "        "

                    'データ内容(13) no166
                    Dim iif166 As Boolean = rs("tb1_N0E166") + 0 >= 0
                    Dim TruePart166 As String = "0"
                    Dim FalsePart166 As String = "-"
                    data &= IIf(iif166, TruePart166 & Math.Abs(Decimal.Parse(rs("tb1_N0E166") + 0)).ToString("000000000000"), FalsePart166 & Math.Abs(Decimal.Parse(rs("tb1_N0E166") + 0)).ToString("000000000000"))
                    'データ内容(13) no167
                    Dim iif167 As Boolean = rs("tb1_N0E167") + 0 >= 0
                    Dim TruePart167 As String = "0"
                    Dim FalsePart167 As String = "-"
                    data &= IIf(iif167, TruePart167 & Math.Abs(Decimal.Parse(rs("tb1_N0E167") + 0)).ToString("000000000000"), FalsePart167 & Math.Abs(Decimal.Parse(rs("tb1_N0E167") + 0)).ToString("000000000000"))

                    'データ内容(13) no168
                    data += "0000000000000"

                    'データ内容(13) no169
                    data += "0000000000000"

                    'データ内容(13) no170
                    data += "0000000000000"

                    'データ内容(13) no171
                    data += "0000000000000"

                    'データ内容(13) no172
                    data += "0000000000000"

                    'データ内容(13) no173
                    data += "0000000000000"

                    'データ内容(13) no174
                    data += "0000000000000"

                    'データ内容(13) no175
                    Dim iif175 As Boolean = rs("tb1_N0E175") + 0 >= 0
                    Dim TruePart175 As String = "0"
                    Dim FalsePart175 As String = "-"
                    data &= IIf(iif175, TruePart175 & Math.Abs(Decimal.Parse(rs("tb1_N0E175") + 0)).ToString("000000000000"), FalsePart175 & Math.Abs(Decimal.Parse(rs("tb1_N0E175") + 0)).ToString("000000000000"))

                    'データ内容(13) no176
                    Dim iif176 As Boolean = rs("tb1_N0E176") + 0 >= 0
                    Dim TruePart176 As String = "0"
                    Dim FalsePart176 As String = "-"
                    data &= IIf(iif176, TruePart176 & Math.Abs(Decimal.Parse(rs("tb1_N0E176") + 0)).ToString("000000000000"), FalsePart176 & Math.Abs(Decimal.Parse(rs("tb1_N0E176") + 0)).ToString("000000000000"))

                    'データ内容(13) no177
                    Dim iif177 As Boolean = rs("tb1_N0E177") + 0 >= 0
                    Dim TruePart177 As String = "0"
                    Dim FalsePart177 As String = "-"
                    data &= IIf(iif177, TruePart177 & Math.Abs(Decimal.Parse(rs("tb1_N0E177") + 0)).ToString("000000000000"), FalsePart177 & Math.Abs(Decimal.Parse(rs("tb1_N0E177") + 0)).ToString("000000000000"))

                    'データ内容(13) no178
                    Dim iif178 As Boolean = rs("tb1_N0E178") + 0 >= 0
                    Dim TruePart178 As String = "0"
                    Dim FalsePart178 As String = "-"
                    data &= IIf(iif178, TruePart178 & Math.Abs(Decimal.Parse(rs("tb1_N0E178") + 0)).ToString("000000000000"), FalsePart178 & Math.Abs(Decimal.Parse(rs("tb1_N0E178") + 0)).ToString("000000000000"))

                    'データ内容(13) no179
                    Dim iif179 As Boolean = rs("tb1_N0E179") + 0 >= 0
                    Dim TruePart179 As String = "0"
                    Dim FalsePart179 As String = "-"
                    data &= IIf(iif179, TruePart179 & Math.Abs(Decimal.Parse(rs("tb1_N0E179") + 0)).ToString("000000000000"), FalsePart179 & Math.Abs(Decimal.Parse(rs("tb1_N0E179") + 0)).ToString("000000000000"))

                    'データ内容(13) no180
                    Dim iif180 As Boolean = rs("tb1_N0E180") + 0 >= 0
                    Dim TruePart180 As String = "0"
                    Dim FalsePart180 As String = "-"
                    data &= IIf(iif180, TruePart180 & Math.Abs(Decimal.Parse(rs("tb1_N0E180") + 0)).ToString("000000000000"), FalsePart180 & Math.Abs(Decimal.Parse(rs("tb1_N0E180") + 0)).ToString("000000000000"))

                    'UPしたデータを配列「ary」に移し変える
                    If TUKI = #12:00:00 AM# Then
                        keys1(DCNT) = NENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = TUKI.ToString("yyyy")
                    End If

                    '   様式(3)
                    keys2(DCNT) = IIf(rs("tb1_HCD") = 0, "151", IIf(rs("tb1_HCD") = 999, "152", IIf(rs("tb1_HCD") = 888, "153", "251")))
                    keys3(DCNT) = Integer.Parse(rs("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(wHCD).ToString("000").ToString

                    '"12" 表示対象
                    keys5(DCNT) = "12"

                    ' The record is stored at the same index as its keys, so ary(i) and keys1(i)
                    ' to keys5(i) describe the same row.
                    ary(DCNT) = data

                End While

            End If
        Catch ex As Exception
            ' The message is prefixed with the method name, and the original exception is kept as
            ' the inner exception. Rows appended before the failure stay in the arrays.
            Throw New Exception("DNEOS12 " & ex.Message, ex)
        Finally
            If rs IsNot Nothing Then rs.Dispose()
        End Try

        ' This line is reached only when no exception was thrown, so the function never returns
        ' False.
        rtn = True
        Return rtn
    End Function

End Class
End Namespace
