' Reads GETUB02 rows for one TCD, an optional HCD and a TUKI range, and turns each row into a
' fixed-width text record appended to the class's shared arrays. The two helpers prepare the
' values spliced into the SQL text. DGBOS17 builds and runs the query, maps each row's HCD through
' Refer on 保険者マスタ, assembles the record in Msg, and stores it in ary with its keys in keys1 to
' keys5 under the same DCNT index. DCNT and the arrays are class state and nothing here resets
' them, so repeated calls keep appending.
Imports System.Data.Odbc
Imports System.Globalization
Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Null becomes an empty string and each single quote is doubled so the value can sit inside a
    ''' quoted SQL literal, e.g. O'K becomes O''K.
    ''' </summary>
    Private Shared Function DGBOS17SqlText(ByVal s As String) As String
        Return If(s, "").Replace("'", "''")
    End Function

    ''' <summary>
    ''' Only validates: TryParse with NumberStyles.Integer accepts surrounding blanks and a leading
    ''' sign, and the original string rather than v is returned, so "013" goes into the SQL with its
    ''' zero kept. Null or non-numeric input throws ArgumentException before any query is built.
    ''' </summary>
    Private Shared Function DGBOS17SqlNumber(ByVal s As String) As String
        Dim v As Long
        If Not Long.TryParse(s, NumberStyles.Integer, CultureInfo.InvariantCulture, v) Then
            Throw New ArgumentException("数値ではありません: " & s)
        End If
        Return s
    End Function

    ''' <summary>
    ''' Returns True after appending one record per selected row; any failure surfaces as an
    ''' exception instead of False.
    ''' </summary>
    Function DGBOS17(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim Sq1 As String = ""
        Dim Msg As String = ""
        Dim dr As OdbcDataReader = Nothing

        Sq1 = ""
        Sq1 &= "select "                                                                'DGBSSQL1 GETUB02
        Sq1 &= " tb1.NENDO as tb1_NENDO"
        Sq1 &= ",tb1.TUKI as tb1_TUKI"
        Sq1 &= ",tb1.TCD as tb1_TCD"
        Sq1 &= ",tb1.HCD as tb1_HCD"
        Sq1 &= ",tb1.G0B241 as tb1_G0B241"
        Sq1 &= ",tb1.G0B242 as tb1_G0B242"
        Sq1 &= ",tb1.G0B243 as tb1_G0B243"
        Sq1 &= ",tb1.G0B244 as tb1_G0B244"
        Sq1 &= ",tb1.G0B246 as tb1_G0B246"
        Sq1 &= ",tb1.G0B247 as tb1_G0B247"
        Sq1 &= ",tb1.G0B248 as tb1_G0B248"
        Sq1 &= ",tb1.G0B249 as tb1_G0B249"
        Sq1 &= ",tb1.G0B250 as tb1_G0B250"
        Sq1 &= ",tb1.G0B251 as tb1_G0B251"
        Sq1 &= ",tb1.G0B252 as tb1_G0B252"
        Sq1 &= ",tb1.G0B253 as tb1_G0B253"
        Sq1 &= ",tb1.G0B254 as tb1_G0B254"
        Sq1 &= ",tb1.G0B255 as tb1_G0B255"
        Sq1 &= " from GETUB02 as tb1 "
        ' In Visual Basic, Nothing compares equal to "", so a missing HCD also takes this branch
        ' and selects every HCD of the TCD.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            Sq1 &= " where " _
               & " tb1.TUKI between '" & DGBOS17SqlText(g開始年月) & "' and '" & DGBOS17SqlText(g終了年月) & "'   and" _
               & "   tb1.TCD=" & DGBOS17SqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString) & " and" _
               & "   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and" _
               & "   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and" _
               & "   HCD=tb1.HCD)=1 and " _
               & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')" _
               & "  " _
               & " and tb1.NENDO >= '2008/01/01'"
        Else
            ' Same filter as the other branch plus an exact HCD match; both branches exclude HCD
            ' 901 to 914 and need a 保険者マスタ row and G_FPD = 1 in 報告マスタ.
            Sq1 &= " where " _
               & " tb1.TUKI between '" & DGBOS17SqlText(g開始年月) & "' and '" & DGBOS17SqlText(g終了年月) & "'   and" _
               & "   tb1.TCD=" & DGBOS17SqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString) & "   and" _
               & "   tb1.HCD=" & DGBOS17SqlNumber(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString) & " and" _
               & "   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and" _
               & "   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and" _
               & "   HCD=tb1.HCD)=1 and " _
               & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')" _
               & "  " _
               & " and tb1.NENDO >= '2008/01/01'"
        End If

        ' Only seen if an exception escapes the Try, which the Catch always rethrows.
        DGBOS17 = False

        Try
            'データセットに読込
            dr = db.ExecuteSql2(Sq1)
            ' With no rows nothing is appended and DCNT stays as it was.
            If dr.HasRows Then
                While dr.Read


                    ' A NULL in TUKI or NENDO fails this Date conversion and reaches the caller as
                    ' the wrapped exception below.
                    Dim w_TUKI As Date = dr("tb1_TUKI")
                    Dim w_NENDO As Date = dr("tb1_NENDO")

                    ' A returned "0" is treated as no OLDHCD, so the row's own HCD is used for the
                    ' record.
                    Dim hcdw As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    If hcdw = "0" Then
                        hcdw = ""
                    End If
                    Dim w_HCD As String = IIf(hcdw <> "", hcdw, dr("tb1_HCD"))

                    ' DCNT is advanced before use, and every array is grown to the same bound so
                    ' index DCNT refers to one record in all of them; keys0 is resized but not
                    ' filled here.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)                            '定義文！
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    '順永添付
                    'データがある場合前ゼロはデータそのまま 左寄せ
                    '前件 0B1 あり 0B4レコード

                    'スペースは９件まで
                    Msg = ""
                    ' Characters are cut from fixed offsets of the GetWareki and GetWarekiYM
                    ' results, so their output layout must stay stable.
                    Msg &= GetWareki(dr("tb1_NENDO")).Substring(5, 2)               '1B1-2B4       1-3       -2     2
                    Msg &= GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4)              '           4-7       -4     4
                    ' TCD and the resolved HCD are zero-padded, e.g. TCD 1 gives "01" and HCD 5
                    ' gives "005".
                    Msg &= Integer.Parse(dr("tb1_TCD")).ToString("00").ToString         '           8-9       -2     2

                    Msg &= Integer.Parse(w_HCD).ToString("000").ToString  '            10-12     -3     3
                    Msg &= "B "  '                                                  '           13-14     -2     2
                    Msg &= "17"  '                                                  '           15-16     -2     2
                    Msg &= "1"  '                                                  '           17     -1     1
                    ' The run date, not a row value, goes into this field, so output differs
                    ' between days.
                    Msg &= DateTime.Today.ToString("yyMMdd").ToString  '            18-23     -6     6
                    Msg &= GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4)              '           24-27     -4     4
                    ' IIf evaluates both branches, so Refer runs for every row even when the blank
                    ' is chosen.
                    Msg &= IIf(dr("tb1_HCD") >= "001" And dr("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " and " & "HCD" & "=" & dr("tb1_HCD")), " ")   '28
                    ' Thirty-four blanks in all keep the following amount fields at fixed offsets.
                    Msg &= "             "  '                                          '           29-41       13
                    Msg &= "             "  '                                          '           42-54       13
                    Msg &= "        "  '                                               '           55-62        8
                    '                                                               '           63-64        2

                    'ヘッダーがないので25になった

                    '２５データはマイナス+へ変わる 12行調整は不要 2021/3 MEMO
                    Msg &= IIf((dr("tb1_G0B241") + 0) >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_G0B241") + 0)).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(dr("tb1_G0B241") + 0)).ToString("000000000000").ToString)  '                                      65-77      -13     13
                    ' Each amount is a sign character ("0" when zero or more, "-" when negative)
                    ' plus the absolute value padded to 12 digits, e.g. -1234 gives
                    ' "-000000001234". A value longer than 12 digits widens the field and shifts
                    ' everything after it.
                    Msg &= IIf((dr("tb1_G0B242") + 0) >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_G0B242") + 0)).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(dr("tb1_G0B242") + 0)).ToString("000000000000").ToString)  '                                      78-88      -13     13
                    Msg &= IIf((dr("tb1_G0B243") + 0) >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_G0B243") + 0)).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(dr("tb1_G0B243") + 0)).ToString("000000000000").ToString)  '                                      91-103     -13     13
                    Msg &= IIf((dr("tb1_G0B244") + 0) >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_G0B244") + 0)).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(dr("tb1_G0B244") + 0)).ToString("000000000000").ToString)  '                                    104-116     -13     13
                    ' The query selects no G0B245, so this slot is filled with thirteen zeros.
                    Msg &= "0000000000000"                                          '                                                                            117-129       1     13

                    Msg &= IIf((dr("tb1_G0B246") + 0) >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_G0B246") + 0)).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(dr("tb1_G0B246") + 0)).ToString("000000000000").ToString)  '                                    129-141     -13     13
                    Msg &= IIf((dr("tb1_G0B247") + 0) >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_G0B247") + 0)).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(dr("tb1_G0B247") + 0)).ToString("000000000000").ToString)  '                                    142-154     -13     13
                    Msg &= IIf((dr("tb1_G0B248") + 0) >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_G0B248") + 0)).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(dr("tb1_G0B248") + 0)).ToString("000000000000").ToString)  '                                    155-167     -13     13
                    Msg &= IIf((dr("tb1_G0B249") + 0) >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_G0B249") + 0)).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(dr("tb1_G0B249") + 0)).ToString("000000000000").ToString)  '                                    168-180     -13     13
                    Msg &= IIf((dr("tb1_G0B250") + 0) >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_G0B250") + 0)).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(dr("tb1_G0B250") + 0)).ToString("000000000000").ToString)  '                                    181-193     -13     13
                    Msg &= IIf((dr("tb1_G0B251") + 0) >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_G0B251") + 0)).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(dr("tb1_G0B251") + 0)).ToString("000000000000").ToString)  '                                    194-206     -13     13
                    Msg &= IIf((dr("tb1_G0B252") + 0) >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_G0B252") + 0)).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(dr("tb1_G0B252") + 0)).ToString("000000000000").ToString)  '                                    207-219     -13     13
                    Msg &= IIf((dr("tb1_G0B253") + 0) >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_G0B253") + 0)).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(dr("tb1_G0B253") + 0)).ToString("000000000000").ToString)  '                                    220-232     -13     13
                    Msg &= IIf((dr("tb1_G0B254") + 0) >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_G0B254") + 0)).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(dr("tb1_G0B254") + 0)).ToString("000000000000").ToString)  '                                    233-245     -13     13
                    Msg &= IIf((dr("tb1_G0B255") + 0) >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_G0B255") + 0)).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(dr("tb1_G0B255") + 0)).ToString("000000000000").ToString)  '                                    246-258     -13     13

                    ' keys1 holds the four-digit year of the month or fiscal date.
                    If IsDBNull(w_TUKI) Then
                        keys1(DCNT) = w_NENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = w_TUKI.ToString("yyyy")
                    End If

                    ' The prefix is "1B" when TUKI falls in April or May and NENDO's year differs
                    ' from TUKI's, otherwise "2B"; the digit is 1 for HCD 0, 2 for 999, 3 for 888
                    ' and 4 for any other. An April TUKI with the prior year's NENDO and HCD 888
                    ' gives "1B3"; a June TUKI with the same HCD gives "2B3".
                    keys2(DCNT) = IIf(((w_TUKI.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or _
                                        w_TUKI.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And _
                                        w_NENDO.ToString("yyyyMMdd").ToString.Substring(0, 4) <> _
                                        w_TUKI.ToString("yyyyMMdd").ToString.Substring(0, 4)), _
                                       IIf(dr("tb1_HCD") = 0, "1B1", IIf(dr("tb1_HCD") = 999, "1B2", IIf(dr("tb1_HCD") = 888, "1B3", "1B4"))), _
                                       IIf(dr("tb1_HCD") = 0, "2B1", IIf(dr("tb1_HCD") = 999, "2B2", IIf(dr("tb1_HCD") = 888, "2B3", "2B4"))))

                    ' keys3 to keys5 repeat the TCD, HCD and "17" fields already in Msg so records
                    ' can be grouped without parsing the text.
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString         '           8-9       -2     2
                    keys4(DCNT) = Integer.Parse(w_HCD).ToString("000").ToString  '            10-12     -3     3
                    keys5(DCNT) = "17"

                    ' Stored at the same DCNT index as its keys, keeping ary aligned with keys1 to
                    ' keys5.
                    ary(DCNT) = Msg         'この1行で処理
                End While
            End If
        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as
            ' InnerException.
            Throw New Exception("DGBOS17 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        ' Also reached when the query returned no rows.
        DGBOS17 = True

    End Function

End Class
End Namespace
