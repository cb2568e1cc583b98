' Turns monthly count rows from GETUF04 for one prefecture, and optionally one insurer, into
' fixed-width text records tagged "24". DGFOS24 first builds the query, validating numeric codes
' with SqlNumericCode and passing text values through SqlText. It then reads each row, looks up
' extra values through Refer, and formats a header followed by fifteen signed count fields. Every
' record is appended to the class-level arrays ary and keys0–keys5 at index DCNT. Each call grows
' those arrays from whatever they already hold, so earlier results stay in place.
Imports KLTAN13.CmnMod
Imports KLTAN13.CmnCls
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSg

    Public Function DGFOS24(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim dr As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim str As String = ""

        ' The fifteen G0F346–G0F360 columns are later written in exactly this order, so reordering
        ' them here changes the record layout.
        sql = "select "
        sql += " tb1.NENDO as tb1_NENDO"              'NENDO 年度 
        sql += ",tb1.TUKI as tb1_TUKI"                'TUKI   月 
        sql += ",tb1.TCD as tb1_TCD"                  'TCD   都道府県番号 
        sql += ",tb1.HCD as tb1_HCD"                  'HCD   保険者番号 
        sql += ",tb1.G0F346 as tb1_G0F346"            'G0F346  申請件数（原票） 34.6.後発 
        sql += ",tb1.G0F347 as tb1_G0F347"            'G0F347  申請件数（原票） 34.7.後発 
        sql += ",tb1.G0F348 as tb1_G0F348"            'G0F348  申請件数（原票） 34.8.後発 
        sql += ",tb1.G0F349 as tb1_G0F349"            'G0F349  申請件数（原票） 34.9.後発 
        sql += ",tb1.G0F350 as tb1_G0F350"            'G0F350  申請件数（原票） 35.0.後発 
        sql += ",tb1.G0F351 as tb1_G0F351"            'G0F351  申請件数（原票） 35.1.後発 
        sql += ",tb1.G0F352 as tb1_G0F352"            'G0F352  申請件数（原票） 35.2.後発 
        sql += ",tb1.G0F353 as tb1_G0F353"            'G0F353  申請件数（原票） 35.3.後発 
        sql += ",tb1.G0F354 as tb1_G0F354"            'G0F354  申請件数（原票） 35.4.後発 
        sql += ",tb1.G0F355 as tb1_G0F355"            'G0F355  申請件数（原票） 35.5.後発 
        sql += ",tb1.G0F356 as tb1_G0F356"            'G0F356  申請件数（原票） 35.6.後発 
        sql += ",tb1.G0F357 as tb1_G0F357"            'G0F357  申請件数（原票） 35.7.後発 
        sql += ",tb1.G0F358 as tb1_G0F358"            'G0F358  申請件数（原票） 35.8.後発 
        sql += ",tb1.G0F359 as tb1_G0F359"            'G0F359  申請件数（原票） 35.9.後発 
        sql += ",tb1.G0F360 as tb1_G0F360"            'G0F360  申請件数（原票） 36.0.後発 
        sql += " from GETUF04 as tb1 "


        ' The two branches differ only in the extra HCD filter: an empty insurer code selects
        ' every insurer in the prefecture. Both branches require the pair to exist in 保険者マスタ,
        ' require G_FPD = 1 in 報告マスタ, and exclude codes 901–914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql += " where " &
                " tb1.TUKI between '" & SqlText(g開始年月) & "' and '" & SqlText(g終了年月) & "' " &
                "  and " &
                "  tb1.TCD=" & SqlNumericCode(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " " &
                "and " &
                "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                " and " &
                "  (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                " and " &
   " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' " &
   "and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' " &
   "and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' The insurer code is validated by SqlNumericCode and placed unquoted, just like the
            ' prefecture code.
            sql += " where " &
                " tb1.TUKI between '" & SqlText(g開始年月) & "' and '" & SqlText(g終了年月) & "' " &
                "  and " &
                "  tb1.TCD=" & SqlNumericCode(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " " &
                "  and " &
                "  tb1.HCD=" & SqlNumericCode(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " " &
                "and " &
                "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                " and " &
                "  (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                " and " &
    " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' " &
    "and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' " &
    "and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If


        ' The result is False until the loop finishes. Any failure leaves through the rethrow
        ' below, so a normal return is True, even when no rows matched.
        DGFOS24 = False

        Try

            dr = db.ExecuteSql2(sql)
            If dr.HasRows Then
                Do While dr.Read()

                    Dim dateTU As Date = dr!tb1_TUKI  '年度は４月の年度とする必要あり
                    Dim dateND As Date = dr!tb1_NENDO
                    ' OLDHCD is looked up with TCD and HCD concatenated unquoted. A result of "0"
                    ' is treated like no old code.
                    Dim hosCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr!tb1_TCD & " and " & "HCD=" & dr!tb1_HCD)
                    If hosCD = "0" Then hosCD = ""
                    ' IIf evaluates both arguments, so dr!tb1_HCD is read even when an old code is
                    ' used. For example, OLDHCD "12" replaces the row's HCD in the record and in
                    ' keys4.
                    Dim hosHCD As String = IIf(hosCD <> "", hosCD, dr!tb1_HCD)
                    ' DCNT is bumped before the resize, so the new row lands at index DCNT. The
                    ' arrays are all resized together with Preserve, keeping earlier entries and
                    ' the same length across all seven arrays. keys0 is grown here but not
                    ' assigned.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)


                    ''ﾚｺｰﾄﾞ識別情報
                    str = ""
                    ' Each Substring takes a fixed slice from the era-date string and throws if
                    ' that string is shorter. The exception is then wrapped by the Catch below.
                    str += GetWareki(dr!tb1_NENDO).Substring(5, 2) '年度（和暦年度の下２桁）
                    str += GetWarekiYM(dr!tb1_TUKI).Substring(5, 4)     '月度（YYMM）
                    ' Integer.Parse drops any leading zeros and ToString("00") pads again. For
                    ' example, "7" gives "07", and the insurer code "12" gives "012" below.
                    Dim w As String = Integer.Parse(dr!tb1_TCD).ToString("00").ToString()
                    str += w '都道府県番号
                    Dim hcd = Integer.Parse(hosHCD)
                    w = hcd.ToString("000").ToString()
                    str += w '審査支払機関番号
                    ' The "F ", "24" and "1" literals are fixed parts of every record's header.
                    str += "F "
                    str += "24"
                    str += "1"

                    Dim dt1 As Date = System.DateTime.Today
                    ' The record carries the date it was generated, in yyMMdd form, so the same
                    ' data produces different text on different days.
                    str += dt1.ToString("yyMMdd").ToString()

                    '"審査年月" 
                    '審査支払完了月
                    str += IIf(dateTU.ToString("yyyyMMdd").ToString >= "20020601",
                                              GetWarekiYM(HIdukeWA(dr!tb1_TUKI, -3, "M")).Substring(5, 4),
                                              GetWarekiYM(HIdukeWA(dr!tb1_TUKI, -2, "M")).Substring(5, 4))

                    '点検年月
                    '　前月度の翌々月
                    str += IIf(dr!tb1_HCD >= "001" And dr!tb1_HCD <= "887",
                               Refer("保険者マスタ", "DIV", "TCD=" & dr!tb1_TCD & " and " & "HCD" & "=" & dr!tb1_HCD),
                               " ")

                    '再審査年月
                    str += "             "
                    ' These blanks and the 8 blanks below pad the re-examination and reason fields
                    ' so the count block starts at a fixed offset.
                    str += "             "
                    '事由区分
                    str += "        "
                    ''件数項目
                    '２４ Ｆ款（その１）診療報酬請求２　３４.６．後発
                    '件数 
                    'G0F346  申請件数（原票） 34.6.後発
                    w = IIf(dr!tb1_G0F346 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr!tb1_G0F346 + 0)).ToString("000000000000").ToString(),
                            "-" & Math.Abs(Decimal.Parse(dr!tb1_G0F346 + 0)).ToString("000000000000").ToString)
                    ' Each count is written as a 13-character field: a sign character ("0" for
                    ' zero or positive, "-" for negative) followed by the 12-digit absolute value.
                    ' For example, 42 gives "0000000000042" and -5 gives "-000000000005". The
                    ' fifteen fields take 195 characters.
                    str += w

                    ' G0F347  申請件数（原票） 34.7.後発
                    w = IIf(dr!tb1_G0F347 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr!tb1_G0F347 + 0)).ToString("000000000000").ToString(),
                            "-" & Math.Abs(Decimal.Parse(dr!tb1_G0F347 + 0)).ToString("000000000000").ToString)
                    str += w

                    'G0F348  申請件数（原票） 34.8.後発
                    w = IIf(dr!tb1_G0F348 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr!tb1_G0F348 + 0)).ToString("000000000000").ToString(),
                            "-" & Math.Abs(Decimal.Parse(dr!tb1_G0F348 + 0)).ToString("000000000000").ToString)
                    str += w

                    'G0F349  申請件数（原票） 34.9.後発
                    w = IIf(dr!tb1_G0F349 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr!tb1_G0F349 + 0)).ToString("000000000000").ToString(),
                            "-" & Math.Abs(Decimal.Parse(dr!tb1_G0F349 + 0)).ToString("000000000000").ToString)
                    str += w

                    'G0F350  申請件数（原票） 35.0.後発
                    w = IIf(dr!tb1_G0F350 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr!tb1_G0F350 + 0)).ToString("000000000000").ToString(),
                            "-" & Math.Abs(Decimal.Parse(dr!tb1_G0F350 + 0)).ToString("000000000000").ToString)
                    str += w

                    'G0F351  申請件数（原票） 35.1.後発
                    w = IIf(dr!tb1_G0F351 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr!tb1_G0F351 + 0)).ToString("000000000000").ToString(),
                            "-" & Math.Abs(Decimal.Parse(dr!tb1_G0F351 + 0)).ToString("000000000000").ToString)
                    str += w

                    'G0F352  申請件数（原票） 35.2.後発
                    w = IIf(dr!tb1_G0F352 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr!tb1_G0F352 + 0)).ToString("000000000000").ToString(),
                            "-" & Math.Abs(Decimal.Parse(dr!tb1_G0F352 + 0)).ToString("000000000000").ToString)
                    str += w

                    'G0F353  申請件数（原票） 35.3.後発
                    w = IIf(dr!tb1_G0F353 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr!tb1_G0F353 + 0)).ToString("000000000000").ToString(),
                            "-" & Math.Abs(Decimal.Parse(dr!tb1_G0F353 + 0)).ToString("000000000000").ToString)
                    str += w

                    'G0F354  申請件数（原票） 35.4.後発
                    w = IIf(dr!tb1_G0F354 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr!tb1_G0F354 + 0)).ToString("000000000000").ToString(),
                            "-" & Math.Abs(Decimal.Parse(dr!tb1_G0F354 + 0)).ToString("000000000000").ToString)
                    str += w

                    'G0F355  申請件数（原票） 35.5.後発
                    w = IIf(dr!tb1_G0F355 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr!tb1_G0F355 + 0)).ToString("000000000000").ToString(),
                            "-" & Math.Abs(Decimal.Parse(dr!tb1_G0F355 + 0)).ToString("000000000000").ToString)
                    str += w

                    'G0F356  申請件数（原票） 35.6.後発
                    w = IIf(dr!tb1_G0F356 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr!tb1_G0F356 + 0)).ToString("000000000000").ToString(),
                            "-" & Math.Abs(Decimal.Parse(dr!tb1_G0F356 + 0)).ToString("000000000000").ToString)
                    str += w

                    'G0F357  申請件数（原票） 35.7.後発
                    w = IIf(dr!tb1_G0F357 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr!tb1_G0F357 + 0)).ToString("000000000000").ToString(),
                            "-" & Math.Abs(Decimal.Parse(dr!tb1_G0F357 + 0)).ToString("000000000000").ToString)
                    str += w

                    'G0F358  申請件数（原票） 35.8.後発
                    w = IIf(dr!tb1_G0F358 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr!tb1_G0F358 + 0)).ToString("000000000000").ToString(),
                            "-" & Math.Abs(Decimal.Parse(dr!tb1_G0F358 + 0)).ToString("000000000000").ToString)
                    str += w

                    'G0F359  申請件数（原票） 35.9.後発
                    w = IIf(dr!tb1_G0F359 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr!tb1_G0F359 + 0)).ToString("000000000000").ToString(),
                            "-" & Math.Abs(Decimal.Parse(dr!tb1_G0F359 + 0)).ToString("000000000000").ToString)
                    str += w

                    'G0F360  申請件数（原票） 36.0.後発
                    w = IIf(dr!tb1_G0F360 + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr!tb1_G0F360 + 0)).ToString("000000000000").ToString(),
                            "-" & Math.Abs(Decimal.Parse(dr!tb1_G0F360 + 0)).ToString("000000000000").ToString)
                    str += w

                    '"審査年月"
                    If IsDBNull(dateTU) Then
                        keys1(DCNT) = dateND.ToString("yyyy")
                    Else
                        keys1(DCNT) = dateTU.ToString("yyyy")
                    End If

                    ' HCD is compared with numbers here, so "000", "999" and "888" select "2F1",
                    ' "2F2" and "2F3". Every other code gets "2F4". This uses the row's own HCD,
                    ' not the old code.
                    keys2(DCNT) = IIf(dr!tb1_HCD = 0, "2F1",
                                    IIf(dr!tb1_HCD = 999, "2F2",
                                        IIf(dr!tb1_HCD = 888, "2F3", "2F4")))

                    ' keys3 and keys4 repeat the prefecture and insurer codes exactly as they
                    ' appear in the record header, so each key lines up with its text in ary.
                    keys3(DCNT) = Integer.Parse(dr!tb1_TCD).ToString("00").ToString()
                    Dim v = Integer.Parse(hosHCD)
                    keys4(DCNT) = v.ToString("000").ToString()
                    keys5(DCNT) = "24"

                    ' The finished record is stored last, after all keys for the same index are
                    ' set.
                    ary(DCNT) = str


                Loop
            End If
        Catch ex As Exception
            ' The method name is added to the message and the original exception is kept as the
            ' inner exception.
            Throw New Exception("DGFOS24 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finished or threw.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        DGFOS24 = True

    End Function


    ''' <summary>
    ''' Checks that a code is a non-empty string of ASCII digits before it is concatenated into SQL
    ''' without quotes. Null counts as empty, and surrounding spaces are trimmed. For example, " 13
    ''' " returns "13", "013" keeps its zeros, and "1a" or "" throws ArgumentException.
    ''' </summary>
    Private Shared Function SqlNumericCode(ByVal value As String) As String
        Dim v As String = If(value, "").Trim()
        If v.Length = 0 Then Throw New ArgumentException("数値コードが不正です: " & value)
        For Each c As Char In v
            If c < "0"c OrElse c > "9"c Then
                Throw New ArgumentException("数値コードが不正です: " & value)
            End If
        Next
        Return v
    End Function

End Class
End Namespace
