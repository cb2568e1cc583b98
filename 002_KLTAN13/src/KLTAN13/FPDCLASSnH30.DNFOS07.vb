' Reads monthly NENF0 rows for a range of years and one prefecture code, optionally narrowed to
' one insurer number. It keeps only insurers that exist in 保険者マスタ, have N_FPD = 1 in 報告マスタ, and
' are not 901 to 914. Each row becomes one fixed-width text record. The record is appended to the
' class-level array ary, and the key arrays keys1 to keys5 get matching entries at the same index
' DCNT. The SQL text is run through db.ExecuteSql2, and insurer attributes are looked up per row
' through Refer.
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Math
Imports System.Xml.XPath

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Returns True once every selected row has been appended. Any failure is rethrown rather than
    ''' returned as False. The year bounds are compared as quoted strings in a BETWEEN. The
    ''' prefecture and insurer values go through Val, so "13" becomes 13 and a non-numeric value
    ''' becomes 0. An empty insurer number selects every qualifying insurer of the prefecture.
    ''' </summary>
    Public Function DNFOS07(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim dr As System.Data.Odbc.OdbcDataReader = Nothing
        Dim sSQL As String = ""
        Dim sDat As String = ""

        sSQL = "select "
        sSQL += " tb1.NENDO as tb1_NENDO"
        sSQL += ",tb1.TCD as tb1_TCD"
        sSQL += ",tb1.HCD as tb1_HCD"
        sSQL += ",tb1.N0F091 as tb1_N0F091"
        sSQL += ",tb1.N0F092 as tb1_N0F092"
        sSQL += ",tb1.N0F093 as tb1_N0F093"
        sSQL += ",tb1.N0F094 as tb1_N0F094"
        sSQL += ",tb1.N0F095 as tb1_N0F095"
        sSQL += ",tb1.N0F096 as tb1_N0F096"
        sSQL += ",tb1.N0F097 as tb1_N0F097"
        sSQL += ",tb1.N0F098 as tb1_N0F098"
        sSQL += ",tb1.N0F099 as tb1_N0F099"
        sSQL += ",tb1.N0F100 as tb1_N0F100"
        sSQL += ",tb1.N0F101 as tb1_N0F101"
        sSQL += ",tb1.N0F102 as tb1_N0F102"
        sSQL += ",tb1.N0F103 as tb1_N0F103"
        sSQL += ",tb1.TUKI As tb1_TUKI"
        sSQL += " from NENF0 as tb1 "
        ' With no insurer number, the filter is year range, prefecture, master-table existence,
        ' N_FPD = 1 and the 901 to 914 exclusions.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Single quotes in the year strings are doubled so they cannot end the SQL literal
            ' early. The prefecture is inserted as a bare number.
            sSQL &= " where " & _
                        " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " & _
                    "  and " & _
                        "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & _
                    " and " & _
                        "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " & _
                            " tb1.HCD and TCD=tb1.TCD) " & _
                    " and " & _
                        "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " & _
                            " and   HCD=tb1.HCD)=1" & _
                            " and " & _
                            " (tb1.HCD<>'901' and" & _
                            " tb1.HCD<>'902' and" & _
                            " tb1.HCD<>'903' and" & _
                            " tb1.HCD<>'904' and" & _
                            " tb1.HCD<>'905' and" & _
                            " tb1.HCD<>'906' and" & _
                            " tb1.HCD<>'907' and" & _
                            " tb1.HCD<>'908' and" & _
                            " tb1.HCD<>'909' and" & _
                            " tb1.HCD<>'910' and" & _
                            " tb1.HCD<>'911' and" & _
                            " tb1.HCD<>'912' and" & _
                            " tb1.HCD<>'913' and" & _
                            " tb1.HCD<>'914')"
        Else
            ' Same filter as the other branch, plus an equality on HCD with the numeric value of
            ' the insurer argument, so "007" is sent as 7.
            sSQL &= " where " & _
                        " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " & _
                    "  and " & _
                        "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & _
                    "   and " & _
                        "  tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & _
                    " and " & _
                        "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " & _
                            " tb1.HCD and TCD=tb1.TCD) " & _
                    " and " & _
                        "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " & _
                            " and   HCD=tb1.HCD)=1" & _
                            " and " & _
                            " (tb1.HCD<>'901' and" & _
                            " tb1.HCD<>'902' and" & _
                            " tb1.HCD<>'903' and" & _
                            " tb1.HCD<>'904' and" & _
                            " tb1.HCD<>'905' and" & _
                            " tb1.HCD<>'906' and" & _
                            " tb1.HCD<>'907' and" & _
                            " tb1.HCD<>'908' and" & _
                            " tb1.HCD<>'909' and" & _
                            " tb1.HCD<>'910' and" & _
                            " tb1.HCD<>'911' and" & _
                            " tb1.HCD<>'912' and" & _
                            " tb1.HCD<>'913' and" & _
                            " tb1.HCD<>'914') "
        End If

        ' Preset result, overwritten with True only after the read loop finishes.
        DNFOS07 = False

        Try

            dr = db.ExecuteSql2(sSQL, -1)

            If dr.HasRows Then

                While dr.Read

                    ' New Date(0) is the same value as Date's default. The later "t_tuki2 =
                    ' Nothing" test is therefore true exactly when TUKI was NULL.
                    Dim t_tuki2 As Date = New Date(0)

                    If Not IsDBNull(dr("tb1_TUKI")) Then
                        t_tuki2 = CDate(dr("tb1_TUKI"))
                    End If

                    ' NENDO must convert to a Date. It drives both the fallback year key and the
                    ' 2001 cutoff applied to two amount fields.
                    Dim t_nendo As Date = CDate(dr("tb1_NENDO"))

                    ' Refer returns the insurer's OLDHCD. A value of "0" is treated the same as
                    ' having no old number.
                    Dim old_HCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " And " & "HCD=" & dr("tb1_HCD"))

                    If old_HCD = "0" Then old_HCD = ""

                    ' When an old number exists it replaces HCD in the record's insurer field and
                    ' in keys4. For example, OLDHCD "123" gives "123" even if the row's HCD
                    ' differs. The current HCD is still used for the division lookup and for
                    ' keys2.
                    Dim t_HCD As String = IIf(old_HCD <> "", old_HCD, dr("tb1_HCD"))

                    ' DCNT is incremented before the arrays grow. Each row therefore lands in a
                    ' fresh slot after whatever earlier calls already stored. ReDim Preserve keeps
                    ' those earlier entries.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)

                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' The record is built by appending fields in a fixed order, so widths matter.
                    ' Prefecture is 2 digits, insurer is 3 digits, and the creation date is yyMMdd
                    ' from today. Insurer division is "0" for HCD 0, 888 or 999, otherwise DIV
                    ' from 保険者マスタ. Blank fillers of 13, 13 and 8 spaces follow. Every amount takes
                    ' 13 characters: a sign character ('0' when non-negative, '-' when negative)
                    ' then the absolute value in 12 digits. For example, -1500 gives
                    ' "-000000001500" and 2000 gives "0000000002000". N0F096 and N0F103 are
                    ' written only when NENDO formatted as yyyyMMdd sorts at or before "20010101";
                    ' otherwise they become 13 zeros. The last two fields are always 13 zeros.
                    sDat = ""

                    'データ区分
                    sDat &= GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    'サービス種類コード
                    sDat &= "0000"
                    '都道府県番号
                    sDat &= Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    '保険者番号
                    sDat &= Integer.Parse(t_HCD).ToString("000").ToString
                    'レコード区分
                    sDat &= "F "
                    '様式区分
                    sDat &= "07"
                    '給付種類
                    sDat &= "2"
                    '作成年月日
                    sDat &= Date.Today.ToString("yyMMdd").ToString
                    '予備
                    sDat &= "0000"
                    '保険者区分
                    '("値が0の場合または、　888の場合、999の場合"-->0　　対象者数/単位数(事業所数)　保険給付費(費用総額-利用者負担額)/利用者負担額　給付費単位数等)
                    sDat &= IIf(dr("tb1_HCD") = 0 Or dr("tb1_HCD") = 888 Or dr("tb1_HCD") = 999, "0", _
                                (Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0).ToString("0").ToString)
                    'W2008年12月 項目一覧より削除(2009/01/16現在)

                    sDat &= "             "
                    'W2009年7月より　項目一覧に追加(2009/07/21)

                    sDat &= "             "
                    'W2010年11月より　項目一覧に追加(2010/12/02)

                    sDat &= "        "
                    '本月生成費計(円)
                    sDat &= IIf(dr("tb1_N0F091") >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0F091"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0F091"))).ToString("000000000000"))
                    '本月収入総額(円)
                    sDat &= IIf(dr("tb1_N0F092") >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0F092"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0F092"))).ToString("000000000000"))
                    '本月　財政安定化基金償還額国負担分(円)
                    sDat &= IIf(dr("tb1_N0F093") >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0F093"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0F093"))).ToString("000000000000"))
                    '本月　財政安定化基金償還額道府県分(円)
                    sDat &= IIf(dr("tb1_N0F094") >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0F094"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0F094"))).ToString("000000000000"))
                    '本月　財政安定化基金償還額市町村分(円)
                    sDat &= IIf(dr("tb1_N0F095") >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0F095"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0F095"))).ToString("000000000000"))
                    '本月　繰出　Ⅰ　事務費分(円)
                    '(※　平成13年1月以降は「0000000000000」固定)
                    sDat &= If(t_nendo.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_N0F096") >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0F096"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0F096"))).ToString("000000000000")), "0000000000000")
                    '本月　繰出　Ⅰ　保険料軽減分(円)
                    sDat &= IIf(dr("tb1_N0F097") >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0F097"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0F097"))).ToString("000000000000"))
                    '本月　繰出　Ⅰ　低所得者保険料軽減繰入金分(円)
                    sDat &= IIf(dr("tb1_N0F098") >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0F098"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0F098"))).ToString("000000000000"))
                    '本月　繰出　Ⅰ　基盤安定繰入金　　保険者支援分(円)
                    sDat &= IIf(dr("tb1_N0F099") >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0F099"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0F099"))).ToString("000000000000"))
                    '本月　繰出　Ⅰ　基盤安定繰入金　　財政安定化支援対策分(円)
                    sDat &= IIf(dr("tb1_N0F100") >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0F100"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0F100"))).ToString("000000000000"))
                    '本月　繰出　Ⅱ　高齢者向け高額療養費分(円)
                    sDat &= IIf(dr("tb1_N0F101") >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0F101"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0F101"))).ToString("000000000000"))
                    '本月　繰出　Ⅲ　特定健診及び保健指導対策促進事業分(円)
                    sDat &= IIf(dr("tb1_N0F102") >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0F102"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0F102"))).ToString("000000000000"))
                    '本月　繰出　Ⅲ　健康保険組合及び私立学校教職員共済の組合員等に係る被扶養者数の特例
                    '(※　平成13年1月以降は「0000000000000」固定)
                    sDat &= If(t_nendo.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_N0F103") >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0F103"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0F103"))).ToString("000000000000")), "0000000000000")
                    '国保財政共同安定化事業の事業費納付金額等(円)
                    sDat &= "0000000000000"
                    '国保財政共同安定化事業の事業費納付金額等＋繰出
                    sDat &= "0000000000000"

                    'World 月末日付
                    If t_tuki2 = Nothing Then
                        ' With no TUKI, the year key falls back to the four-digit year of NENDO.
                        keys1(DCNT) = t_nendo.ToString("yyyy")
                    Else
                        ' Otherwise the year comes from TUKI, so a row whose month date lies in a
                        ' different calendar year than NENDO is keyed by TUKI. keys2 then maps HCD
                        ' 0 to "161", 999 to "162", 888 to "163" and every other number to "261".
                        keys1(DCNT) = t_tuki2.ToString("yyyy")
                    End If
                    'World 種類
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "161", IIf(dr("tb1_HCD") = 999, "162", IIf(dr("tb1_HCD") = 888, "163", "261")))
                    'World 都道府県番号
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    'World 保険者番号
                    keys4(DCNT) = Integer.Parse(t_HCD).ToString("000").ToString
                    'World 様式区分
                    keys5(DCNT) = "07"

                    ' The record is stored at the same index as its keys, so a position in ary and
                    ' the same position in keys1 to keys5 describe one row.
                    ary(DCNT) = sDat

                End While

            End If

            ' Also reached when the query returns no rows; in that case nothing is appended.
            DNFOS07 = True

        Catch ex As Exception
            ' The method name is prefixed to the message and the original error is kept as the
            ' inner exception. Rows read before the failure stay in the arrays, and DCNT stays
            ' advanced.
            Throw New Exception("DNFOS07 " & ex.Message, ex)
        Finally
            ' The reader is still Nothing if ExecuteSql2 failed, so the check avoids a second
            ' exception inside Finally.
            If dr IsNot Nothing Then
                ' Runs on success and on failure, so the reader never outlives the call.
                dr.Dispose()
            End If

        End Try

    End Function

End Class
End Namespace
