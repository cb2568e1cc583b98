' Builds one fixed-width "34" record per matching NENF03 row and appends it, with its sort keys,
' to the class's shared arrays. DNFOS34 builds a SELECT filtered by year range, prefecture and,
' optionally, insurer, then reads the rows. For each row it resolves the insurer code to report,
' assembles a header and fifteen signed amounts into one string, and fills ary and keys1 to keys5
' at the same new index DCNT. Because DCNT and the arrays belong to the class and only grow here,
' repeated calls add to earlier results rather than replacing them. SqlText escapes the quoted
' year values.
Imports System.Math
Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    '経理状況
    Public Overloads Function DNFOS34(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim dbRead As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim wrk As String = ""
        strSQL = "select "
        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.N0F496 as tb1_N0F496"
        strSQL += ",tb1.N0F497 as tb1_N0F497"
        strSQL += ",tb1.N0F498 as tb1_N0F498"
        strSQL += ",tb1.N0F499 as tb1_N0F499"
        strSQL += ",tb1.N0F500 as tb1_N0F500"
        strSQL += ",tb1.N0F501 as tb1_N0F501"
        strSQL += ",tb1.N0F502 as tb1_N0F502"
        strSQL += ",tb1.N0F503 as tb1_N0F503"
        strSQL += ",tb1.N0F504 as tb1_N0F504"
        strSQL += ",tb1.N0F505 as tb1_N0F505"
        strSQL += ",tb1.N0F506 as tb1_N0F506"
        strSQL += ",tb1.N0F507 as tb1_N0F507"
        strSQL += ",tb1.N0F508 as tb1_N0F508"
        strSQL += ",tb1.N0F509 as tb1_N0F509"
        strSQL += ",tb1.N0F510 as tb1_N0F510"
        strSQL += ",tb1.TUKI As tb1_TUKI"
        strSQL += " from NENF03 as tb1 "
        ' An empty insurer number selects every insurer in the prefecture; otherwise HCD must
        ' equal its integer value. Both branches keep only insurers present in 保険者マスタ whose 報告マスタ
        ' N_FPD is 1, and exclude codes 901 to 914. Integer.Parse runs here, before the Try, so a
        ' non-numeric prefecture or insurer number throws a FormatException without the "DNFOS34 "
        ' prefix.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSQL += " where  tb1.NENDO between '" & SqlText(g開始年度) & "' and '" & SqlText(g終了年度) & "' " & "  and   tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            strSQL += " where  tb1.NENDO between '" & SqlText(g開始年度) & "' and '" & SqlText(g終了年度) & "' " & "  and   tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() & "   and   tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        ' The method either returns True or throws, so a caller never receives False from it.
        DNFOS34 = False
        Try
            dbRead = db.ExecuteSql2(strSQL, -1)
            If dbRead.HasRows Then
                While dbRead.Read = True
                    ' DateTime(0) equals Date.MinValue, which the key step below uses to mean
                    ' "TUKI was null".
                    Dim NENDO_SAVE As System.DateTime = New DateTime(0)
                    If Not IsDBNull(dbRead("tb1_TUKI")) Then
                        NENDO_SAVE = CDate(dbRead("tb1_TUKI"))
                    End If
                    Dim NENDO_DATE As Date = CDate(dbRead("tb1_NENDO"))
                    Dim WK_OLDHCD As String
                    Dim HCD_CHK As String
                    ' Looks up an earlier insurer code; "0" counts as none, so the record and key
                    ' carry OLDHCD when it is set and the current HCD otherwise.
                    WK_OLDHCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & dbRead("tb1_TCD") & " and " & "HCD=" & dbRead("tb1_HCD"))
                    If WK_OLDHCD = "0" Then
                        WK_OLDHCD = ""
                    End If
                    HCD_CHK = IIf(WK_OLDHCD <> "", WK_OLDHCD, dbRead("tb1_HCD"))
                    ' DCNT is the last used index; ReDim Preserve with upper bound DCNT gives each
                    ' array DCNT+1 slots and keeps earlier entries, so all arrays stay
                    ' index-aligned.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    wrk = ""
                    ' Header fields follow in fixed widths: two characters from the era-year text,
                    ' prefecture as two digits, insurer as three digits (HCD 7 becomes "007"),
                    ' then today's date as yyMMdd.
                    wrk = wrk & GetWareki(dbRead("tb1_NENDO")).Substring(5, 2)    '1.ﾚｺｰﾄ種別
                    wrk = wrk & "0000"                                            '2.共済組合コード
                    wrk = wrk & Integer.Parse(dbRead("tb1_TCD")).ToString("00").ToString     '3.都道府県コード
                    wrk = wrk & Integer.Parse(HCD_CHK).ToString("000").ToString          '4.保険者コード
                    wrk = wrk & "F "                                              '5.法別コード　+　予備
                    wrk = wrk & "34"                                              '6.管理項目コード
                    wrk = wrk & "2"                                               '7.レイアウトバージョン
                    wrk = wrk & Date.Today.ToString("yyMMdd").ToString            '8.ファイル作成日付
                    wrk = wrk & "0000"                                            '9.更新回数
                    ' IIf evaluates both branches, so the DIV lookup runs even for HCD 0, 888 or
                    ' 999, whose output is still "0". Other insurers get DIV rounded to whole
                    ' digits.
                    wrk = wrk & IIf(dbRead("tb1_HCD") = 0 Or dbRead("tb1_HCD") = 888 Or dbRead("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & dbRead("tb1_TCD") & " And " & "HCD" & "=" & dbRead("tb1_HCD")) + 0D).ToString("0").ToString) 'ヘッダーレイアウト識別
                    wrk = wrk & "             "                                   '予備
                    wrk = wrk & "             "                                   '空白
                    wrk = wrk & "        "                                        '作成年月
                    ' Each of the fifteen amounts N0F496 to N0F510 becomes 13 characters: a sign
                    ' character ("0" for zero or positive, "-" for negative) followed by the
                    ' absolute value padded to 12 digits. For example, 56 gives "0000000000056"
                    ' and -1234 gives "-000000001234".
                    wrk = wrk & IIf(dbRead("tb1_N0F496") + 0 >= 0, "0" + Abs(Decimal.Parse(dbRead("tb1_N0F496") + 0)).ToString("000000000000"),
                                    "-" + Abs(Decimal.Parse(dbRead("tb1_N0F496") + 0)).ToString("000000000000"))
                    wrk = wrk & IIf(dbRead("tb1_N0F497") + 0 >= 0, "0" + Abs(Decimal.Parse(dbRead("tb1_N0F497") + 0)).ToString("000000000000"),
                                    "-" + Abs(Decimal.Parse(dbRead("tb1_N0F497") + 0)).ToString("000000000000"))
                    wrk = wrk & IIf(dbRead("tb1_N0F498") + 0 >= 0, "0" + Abs(Decimal.Parse(dbRead("tb1_N0F498") + 0)).ToString("000000000000"),
                                    "-" + Abs(Decimal.Parse(dbRead("tb1_N0F498") + 0)).ToString("000000000000"))
                    wrk = wrk & IIf(dbRead("tb1_N0F499") + 0 >= 0, "0" + Abs(Decimal.Parse(dbRead("tb1_N0F499") + 0)).ToString("000000000000"),
                                    "-" + Abs(Decimal.Parse(dbRead("tb1_N0F499") + 0)).ToString("000000000000"))
                    wrk = wrk & IIf(dbRead("tb1_N0F500") + 0 >= 0, "0" + Abs(Decimal.Parse(dbRead("tb1_N0F500") + 0)).ToString("000000000000"),
                                    "-" + Abs(Decimal.Parse(dbRead("tb1_N0F500") + 0)).ToString("000000000000"))
                    wrk = wrk & IIf(dbRead("tb1_N0F501") + 0 >= 0, "0" + Abs(Decimal.Parse(dbRead("tb1_N0F501") + 0)).ToString("000000000000"),
                                    "-" + Abs(Decimal.Parse(dbRead("tb1_N0F501") + 0)).ToString("000000000000"))
                    wrk = wrk & IIf(dbRead("tb1_N0F502") + 0 >= 0, "0" + Abs(Decimal.Parse(dbRead("tb1_N0F502") + 0)).ToString("000000000000"),
                                    "-" + Abs(Decimal.Parse(dbRead("tb1_N0F502") + 0)).ToString("000000000000"))
                    wrk = wrk & IIf(dbRead("tb1_N0F503") + 0 >= 0, "0" + Abs(Decimal.Parse(dbRead("tb1_N0F503") + 0)).ToString("000000000000"),
                                    "-" + Abs(Decimal.Parse(dbRead("tb1_N0F503") + 0)).ToString("000000000000"))
                    wrk = wrk & IIf(dbRead("tb1_N0F504") + 0 >= 0, "0" + Abs(Decimal.Parse(dbRead("tb1_N0F504") + 0)).ToString("000000000000"),
                                    "-" + Abs(Decimal.Parse(dbRead("tb1_N0F504") + 0)).ToString("000000000000"))
                    wrk = wrk & IIf(dbRead("tb1_N0F505") + 0 >= 0, "0" + Abs(Decimal.Parse(dbRead("tb1_N0F505") + 0)).ToString("000000000000"),
                                    "-" + Abs(Decimal.Parse(dbRead("tb1_N0F505") + 0)).ToString("000000000000"))
                    wrk = wrk & IIf(dbRead("tb1_N0F506") + 0 >= 0, "0" + Abs(Decimal.Parse(dbRead("tb1_N0F506") + 0)).ToString("000000000000"),
                                    "-" + Abs(Decimal.Parse(dbRead("tb1_N0F506") + 0)).ToString("000000000000"))
                    wrk = wrk & IIf(dbRead("tb1_N0F507") + 0 >= 0, "0" + Abs(Decimal.Parse(dbRead("tb1_N0F507") + 0)).ToString("000000000000"),
                                    "-" + Abs(Decimal.Parse(dbRead("tb1_N0F507") + 0)).ToString("000000000000"))
                    wrk = wrk & IIf(dbRead("tb1_N0F508") + 0 >= 0, "0" + Abs(Decimal.Parse(dbRead("tb1_N0F508") + 0)).ToString("000000000000"),
                                    "-" + Abs(Decimal.Parse(dbRead("tb1_N0F508") + 0)).ToString("000000000000"))
                    wrk = wrk & IIf(dbRead("tb1_N0F509") + 0 >= 0, "0" + Abs(Decimal.Parse(dbRead("tb1_N0F509") + 0)).ToString("000000000000"),
                                    "-" + Abs(Decimal.Parse(dbRead("tb1_N0F509") + 0)).ToString("000000000000"))
                    wrk = wrk & IIf(dbRead("tb1_N0F510") + 0 >= 0, "0" + Abs(Decimal.Parse(dbRead("tb1_N0F510") + 0)).ToString("000000000000"),
                                    "-" + Abs(Decimal.Parse(dbRead("tb1_N0F510") + 0)).ToString("000000000000"))


                    ' The year key comes from TUKI when it is present and from NENDO otherwise.
                    If NENDO_SAVE = Date.MinValue Then
                        keys1(DCNT) = NENDO_DATE.ToString("yyyy") '処理年月
                    Else
                        keys1(DCNT) = NENDO_SAVE.ToString("yyyy") '処理年月
                    End If

                    ' Record-type key: HCD 0 maps to "161", 999 to "162", 888 to "163", and any
                    ' other insurer to "261".
                    keys2(DCNT) = IIf(dbRead("tb1_HCD") = 0, "161", IIf(dbRead("tb1_HCD") = 999, "162", IIf(dbRead("tb1_HCD") = 888, "163", "261"))) '予備(レコード種別)
                    keys3(DCNT) = Integer.Parse(dbRead("tb1_TCD")).ToString("00").ToString '事業コード(都道府県コード)
                    ' This key uses the same resolved code (old or current) as the record body, so
                    ' records and keys agree.
                    keys4(DCNT) = Integer.Parse(HCD_CHK).ToString("000").ToString          '事業所コード(保険者コード)
                    keys5(DCNT) = "34"        '項目コード
                    ary(DCNT) = wrk
                End While
            End If

        Catch ex As Exception
            ' Wraps any failure during reading with the method name prefixed, keeping the original
            ' as InnerException. Entries added before the failure stay in the arrays.
            Throw New Exception("DNFOS34 " + ex.Message, ex)
        Finally
            ' Finally disposes the reader on success and on error alike.
            If dbRead IsNot Nothing Then
                dbRead.Dispose()
            End If
        End Try
        DNFOS34 = True
    End Function

    ''' <summary>
    ''' Doubles single quotes so that a value inside '...' cannot end the SQL literal early; Nothing
    ''' becomes an empty string.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        If value Is Nothing Then
            Return ""
        End If
        Return value.Replace("'", "''")
    End Function

End Class
End Namespace
