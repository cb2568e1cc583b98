' Builds fixed-width text records with item number 37 for a range of years in one prefecture,
' optionally narrowed to one insurer, and appends them to arrays the class shares. DNFOS37 queries
' NENF0 over ODBC for qualifying rows. For each row it reads an old insurer code and a DIV value
' from 保険者マスタ, and fifteen amounts from NENF05, all through Refer. It increments DCNT, then stores
' the record in ary and its sort keys in keys1 to keys5 at that same index, so one index
' identifies one record across all the arrays. Callers see True on completion; any failure
' surfaces as a wrapped exception.
Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class FPDCLASSnH30
   '基金
   Public Function DNFOS37(g開始年度 As String, g終了年度 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' Declared outside the Try so the Finally block can dispose the reader whether the loop
        ' ends normally or throws.
        Dim dr As OdbcDataReader = Nothing
        Dim SQLtxt As String = ""
        ' Holds one record at a time; it is cleared before each row and handed to ary when the row
        ' is complete.
        Dim STxt As String = ""

        ' A Nothing year becomes an empty string, and single quotes are doubled so the value stays
        ' inside the quoted SQL literal it is placed in.
        Dim s開始年度 As String = If(g開始年度, "").Replace("'", "''")
        Dim s終了年度 As String = If(g終了年度, "").Replace("'", "''")
        ' Parsing to Int32 and back drops leading zeros, so "01" becomes "1", because the number
        ' is placed in the SQL unquoted. Input that is not an integer throws before any query
        ' runs.
        Dim sﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String = Int32.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString

        SQLtxt = "select "
        SQLtxt += " tb1.NENDO as tb1_NENDO"
        SQLtxt += ",tb1.TCD as tb1_TCD"
        SQLtxt += ",tb1.HCD as tb1_HCD"
        SQLtxt += ",tb1.TUKI As tb1_TUKI"
        SQLtxt += " from NENF0 as tb1 "

        ' In VB a Nothing string compares equal to "", so Nothing also selects every insurer of
        ' the prefecture rather than a single one.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' A row qualifies when its NENDO is between the two years and its TCD matches. Its
            ' TCD/HCD pair must also exist in 保険者マスタ, the N_FPD looked up in 報告マスタ for that pair
            ' must equal 1, and its HCD must not be any of 901 through 914. If 報告マスタ has no row
            ' for the pair, the comparison is not true and the row is excluded.
            SQLtxt += " where " _
                   & " tb1.NENDO between '" & s開始年度 & "' and '" & s終了年度 & "' " _
                   & "  and " _
                   & "  tb1.TCD=" & sﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " " _
                   & "and " _
                   & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                   & " and " _
                   & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD " _
                   & "  and " _
                   & "  HCD=tb1.HCD)=1 and " _
                   & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Normalised the same way as the prefecture number, for example "007" becomes "7", and
            ' it throws on non-numeric input.
            Dim sﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String = Int32.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString
            SQLtxt += " where " _
                   & " tb1.NENDO between '" & s開始年度 & "' and '" & s終了年度 & "' " _
                   & "  and " _
                   & "  tb1.TCD=" & sﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " " _
                   & "  and " _
                   & "  tb1.HCD=" & sﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " " _
                   & "and " _
                   & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                   & " and " _
                   & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD " _
                   & "  and " _
                   & "  HCD=tb1.HCD)=1 and " _
                   & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If


        '全都道府県共通設定(帳票確認画面表示)

        DNFOS37 = False

        ' The result is set to False before the query runs. Every exception is rethrown below, so
        ' on failure the caller gets an exception rather than a False return.
        Try

            dr = db.ExecuteSql2(SQLtxt, -1)

            ' When no rows match, the loop is skipped and DCNT and the arrays are left unchanged.
            If dr.HasRows = True Then
                Do Until dr.Read = False
                    '作成日(年度)を保持
                    Dim H1 As DateTime = New DateTime
                    ' A null TUKI leaves H1 at the DateTime default value, which the key step
                    ' further down checks for.
                    If IsDBNull(dr("tb1_TUKI")) = False Then
                        H1 = dr("tb1_TUKI")
                    End If
                    Dim dr_NENDO As DateTime = dr("tb1_NENDO")

                    '保険者番号は58年10月までの保険者コード参照（改訂前保険者番号取得）
                    Dim OLDHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    ' An OLDHCD of "0" counts as having no old code.
                    If OLDHCD = "0" Then OLDHCD = ""

                    ' The old code, when present, is used only for the insurer number printed in
                    ' the record and in keys4. The Refer lookups, NO and keys2 still use the row's
                    ' current HCD.
                    Dim dr_HCD As String = IIf(OLDHCD <> "", OLDHCD, dr("tb1_HCD"))

                    ' Adding 0 turns Refer's result into a number, so a lookup that returns
                    ' non-numeric text throws an InvalidCastException. The same NENDO/TCD/HCD
                    ' condition is repeated for the fifteen columns N0F541 through N0F555, at one
                    ' lookup each.
                    Dim ax1001 As String = Refer("NENF05", "N0F541", "NENDO='" & dr("tb1_NENDO") & "'" & " And " & "TCD" & "=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0
                    Dim ax1002 As String = Refer("NENF05", "N0F542", "NENDO='" & dr("tb1_NENDO") & "'" & " And " & "TCD" & "=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0
                    Dim ax1003 As String = Refer("NENF05", "N0F543", "NENDO='" & dr("tb1_NENDO") & "'" & " And " & "TCD" & "=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0
                    Dim ax1004 As String = Refer("NENF05", "N0F544", "NENDO='" & dr("tb1_NENDO") & "'" & " And " & "TCD" & "=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0
                    Dim ax1005 As String = Refer("NENF05", "N0F545", "NENDO='" & dr("tb1_NENDO") & "'" & " And " & "TCD" & "=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0
                    Dim ax1006 As String = Refer("NENF05", "N0F546", "NENDO='" & dr("tb1_NENDO") & "'" & " And " & "TCD" & "=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0
                    Dim ax1007 As String = Refer("NENF05", "N0F547", "NENDO='" & dr("tb1_NENDO") & "'" & " And " & "TCD" & "=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0
                    Dim ax1008 As String = Refer("NENF05", "N0F548", "NENDO='" & dr("tb1_NENDO") & "'" & " And " & "TCD" & "=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0
                    Dim ax1009 As String = Refer("NENF05", "N0F549", "NENDO='" & dr("tb1_NENDO") & "'" & " And " & "TCD" & "=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0
                    Dim ax1010 As String = Refer("NENF05", "N0F550", "NENDO='" & dr("tb1_NENDO") & "'" & " And " & "TCD" & "=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0
                    Dim ax1011 As String = Refer("NENF05", "N0F551", "NENDO='" & dr("tb1_NENDO") & "'" & " And " & "TCD" & "=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0
                    Dim ax1012 As String = Refer("NENF05", "N0F552", "NENDO='" & dr("tb1_NENDO") & "'" & " And " & "TCD" & "=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0
                    Dim ax1013 As String = Refer("NENF05", "N0F553", "NENDO='" & dr("tb1_NENDO") & "'" & " And " & "TCD" & "=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0
                    Dim ax1014 As String = Refer("NENF05", "N0F554", "NENDO='" & dr("tb1_NENDO") & "'" & " And " & "TCD" & "=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0
                    Dim ax1015 As String = Refer("NENF05", "N0F555", "NENDO='" & dr("tb1_NENDO") & "'" & " And " & "TCD" & "=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0

                    ''宛先データ件数
                    DCNT = DCNT + 1
                    ' After DCNT is incremented, each array is grown to upper bound DCNT with its
                    ' earlier entries kept. The new record and its keys then land at the same
                    ' index.
                    ReDim Preserve ary(DCNT)
                    '作成日(年度)の降順に格納したキーを作成し直す。
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ''1レコード
                    STxt = ""

                    'データ作成年(2)
                    STxt += GetWareki(dr("tb1_NENDO")).Substring(5, 2)

                    '連番(4)
                    STxt += "0000"

                    '都道府県番号(2)
                    STxt += Int32.Parse(dr("tb1_TCD")).ToString("00").ToString

                    '保険者番号(3)
                    STxt += Int32.Parse(dr_HCD).ToString("000").ToString

                    'レコード種別ID（30)(1)
                    STxt += "F "

                    '項目番号(2)
                    STxt += "37"

                    '処理区分(1)
                    STxt += "2"

                    '作成日(6)
                    STxt += DateTime.Today.ToString("yyMMdd").ToString

                    '空き(4)
                    STxt += "0000"

                    '結果データ(93)
                    Dim NO As Boolean = dr("tb1_HCD") = 0 Or dr("tb1_HCD") = 888 Or dr("tb1_HCD") = 999
                    ' HCD values 0, 888 and 999 get "0" here in place of their DIV value.
                    Dim NO1 As String = "0"

                    ' DIV is formatted with "0", which rounds it to a whole number, so 12.4 is
                    ' written as "12".
                    Dim DIV As Double = Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0
                    STxt &= IIf(NO = True, NO1, DIV.ToString("0").ToString)

                    '空き(13)
                    STxt += "             "

                    '空き(13)
                    STxt += "             "

                    '空き(8)
                    STxt += "        "

                    ' Each amount becomes a 13-character field: a sign character ("0" for zero or
                    ' positive, "-" for negative) followed by the absolute value padded to 12
                    ' digits. For example, 5678 gives "0000000005678" and -1234 gives
                    ' "-000000001234". The fifteen fields follow in the order N0F541 to N0F555.
                    STxt &= IIf(ax1001 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(ax1001 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ax1001 + 0)).ToString("000000000000"))
                    STxt &= IIf(ax1002 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(ax1002 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ax1002 + 0)).ToString("000000000000"))
                    STxt &= IIf(ax1003 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(ax1003 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ax1003 + 0)).ToString("000000000000"))
                    STxt &= IIf(ax1004 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(ax1004 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ax1004 + 0)).ToString("000000000000"))
                    STxt &= IIf(ax1005 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(ax1005 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ax1005 + 0)).ToString("000000000000"))
                    STxt &= IIf(ax1006 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(ax1006 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ax1006 + 0)).ToString("000000000000"))
                    STxt &= IIf(ax1007 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(ax1007 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ax1007 + 0)).ToString("000000000000"))
                    STxt &= IIf(ax1008 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(ax1008 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ax1008 + 0)).ToString("000000000000"))
                    STxt &= IIf(ax1009 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(ax1009 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ax1009 + 0)).ToString("000000000000"))
                    STxt &= IIf(ax1010 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(ax1010 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ax1010 + 0)).ToString("000000000000"))
                    STxt &= IIf(ax1011 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(ax1011 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ax1011 + 0)).ToString("000000000000"))
                    STxt &= IIf(ax1012 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(ax1012 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ax1012 + 0)).ToString("000000000000"))
                    STxt &= IIf(ax1013 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(ax1013 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ax1013 + 0)).ToString("000000000000"))
                    STxt &= IIf(ax1014 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(ax1014 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ax1014 + 0)).ToString("000000000000"))
                    STxt &= IIf(ax1015 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(ax1015 + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ax1015 + 0)).ToString("000000000000"))


                    '作成日(年度)の降順に必要なキーを配列変数に格納
                    If H1 = #12:00:00 AM# Then
                        ' The year key comes from NENDO when TUKI was null, since #12:00:00 AM#
                        ' equals the untouched DateTime default. Otherwise it comes from the year
                        ' of TUKI.
                        keys1(DCNT) = dr_NENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = H1.ToString("yyyy")
                    End If

                    ' HCD 0, 999 and 888 map to "161", "162" and "163", and every other HCD maps
                    ' to "261". Because the nested IIf compares dr("tb1_HCD") numerically, the HCD
                    ' value must convert to a number.
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "161",
                          IIf(dr("tb1_HCD") = 999, "162",
                          IIf(dr("tb1_HCD") = 888, "163", "261")))

                    '都道府県区分（番号）
                    keys3(DCNT) = Int32.Parse(dr("tb1_TCD")).ToString("00").ToString

                    '保険者区分（番号）
                    keys4(DCNT) = Int32.Parse(dr_HCD).ToString("000").ToString

                    'テーブル区分
                    keys5(DCNT) = "37"

                    ''出力
                    ary(DCNT) = STxt

                Loop

            End If

        Catch ex As Exception

            ' The message is prefixed with the method name, and the original exception is kept as
            ' InnerException.
            Throw New Exception("DNFOS37 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both the success path and the failure path, after the
            ' exception has been wrapped.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        ' Reached only when every row has been read and appended without an exception.
        DNFOS37 = True

    End Function

End Class
End Namespace
