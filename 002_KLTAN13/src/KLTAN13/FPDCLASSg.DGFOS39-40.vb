' Two functions that each read one monthly table for one prefecture code over an inclusive TUKI
' range, optionally narrowed to one insurer code. Each matching row becomes one fixed-layout text
' record, appended to the class arrays ary and keys0 to keys5 at the position given by the shared
' counter DCNT. DGFOS39 reads GETUF05 and writes the G0F571 amount into the 入外 field. DGFOS40
' reads GETUF0 and writes zeros there, so the two records differ otherwise only in their record
' number. DCNT only grows, so records from successive calls accumulate in call order.
Imports System
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Builds record No.39. g開始年月 and g終了年月 bound TUKI inclusively, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ picks the
    ''' prefecture, and an empty gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ means every insurer in it. The result is True whenever
    ''' the function returns, because any failure leaves as an exception instead.
    ''' </summary>
    Function DGFOS39(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        'DGFOS39:その他（No43に含まれない）
        'レコード　No.39
        Dim dr As OdbcDataReader = Nothing
        ' ISQL holds the query text; ISQL2 is reused as the buffer for each row's record text.
        Dim ISQL As String = ""
        Dim ISQL2 As String = ""
        ISQL = "select "
        ISQL += " tb1.NENDO as tb1_NENDO"
        ISQL += ",tb1.TUKI as tb1_TUKI"
        ISQL += ",tb1.TCD as tb1_TCD"
        ISQL += ",tb1.HCD as tb1_HCD"
        ISQL += ",tb1.G0F571 as tb1_G0F571"
        ISQL += " from GETUF05 as tb1 "
        ' Both branches build the same filter, except that the Else branch adds an equality test
        ' on HCD for the requested insurer.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Replace doubles any single quote so the month text stays inside its quoted literal;
            ' BETWEEN includes both end values.
            ISQL += " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' "  'TUKIから算出
            ' Val reads only the leading numeric part, so "13" gives 13 and an empty or
            ' non-numeric string gives 0, which the query uses as TCD=0.
            ISQL += "  and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString
            ' Keeps only rows whose TCD and HCD pair is present in 保険者マスタ; the next condition then
            ' requires G_FPD=1 in 報告マスタ, and a missing 報告マスタ row yields NULL, which also drops the
            ' row.
            ISQL += " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " 'Master存在チェック
            '★No.44改修
            ISQL += " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 "  'g_fpd存在チェック
            '★1～5件目は含まない★
            ISQL += " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ISQL += " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " 'TUKIから算出
            ISQL += "  and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString
            ' The insurer code passes through Val, so it is compared as a number: "012" becomes
            ' HCD=12.
            ISQL += "   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString
            ISQL += " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " 'Master存在チェック
            '★No.44改修
            ISQL += " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 "  'g_fpd存在チェック
            '★1～5件目は含まない★
            ISQL += " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        ' Set to False here and to True only at FINISH1.
        DGFOS39 = False
        Try
            ' The reader is disposed in Finally whether the loop completes or throws.
            dr = db.ExecuteSql2(ISQL)
            If dr.HasRows Then
                Do While dr.Read() = True
                    Dim str新会記号 As String
                    ' Both dates come straight from the row and feed the date-based fields and
                    ' keys below.
                    Dim TUKI As Date = dr("tb1_TUKI")
                    Dim NENDO As Date = dr("tb1_NENDO")
                    '------Field128
                    'GETUMから直接とる（旧→新に変換が必要）
                    str新会記号 = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    ' A looked-up OLDHCD of "0" is treated the same as an empty result.
                    If str新会記号 = "0" Then
                        str新会記号 = ""
                    End If
                    ' Falls back to the row's own HCD when no mapping was found. For example,
                    ' OLDHCD "0" becomes "", so the HCD "123" is used. IIf evaluates both
                    ' arguments before choosing.
                    str新会記号 = IIf(str新会記号 <> "", str新会記号, dr("tb1_HCD"))
                    '旧→新に変換が必要
                    DCNT = DCNT + 1
                    ' DCNT is incremented before use, so this row lands at index DCNT. All seven
                    ' arrays are grown together with Preserve to keep them the same length and
                    ' keep earlier entries.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    ISQL2 = ""
                    ' Takes two characters starting at index 5 of GetWareki's result, which must
                    ' therefore be at least 7 characters long, or Substring throws.
                    ISQL2 += GetWareki(dr("tb1_NENDO")).Substring(5, 2)                                                                               'データ年度
                    ' Takes four characters starting at index 5 of GetWarekiYM's result.
                    ISQL2 += GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4)                                                                              '処理月	
                    ' Pads the prefecture code to two digits: 3 becomes "03".
                    ISQL2 += Int32.Parse(dr("tb1_TCD")).ToString("00").ToString                                                                       '都道府県番号
                    ' Pads the insurer code to three digits: "5" becomes "005". A non-numeric code
                    ' makes Int32.Parse throw, and the Catch wraps that error.
                    ISQL2 += Int32.Parse(str新会記号).ToString("000").ToString                                                                        '保険者番号
                    ISQL2 += "F "                                                                                                                     'Fixed Length Record
                    ISQL2 += "39"                                                                                                                     'レコード番号
                    ISQL2 += "1"                                                                                                                      '区分番号
                    ' Uses the machine's current date, so the same data produces different record
                    ' text on different days.
                    ISQL2 += System.DateTime.Today.ToString("yyMMdd").ToString                                                                        'ファイル作成年月日
                    ' The yyyyMMdd strings are fixed-width digits, so string order matches date
                    ' order. A TUKI of 2002-06-01 or later takes the -3 "M" offset; 2002-05-31
                    ' gives "20020531", which is below "20020601", and takes the -2 offset. IIf
                    ' evaluates both calls either way.
                    ISQL2 += IIf(TUKI.ToString("yyyyMMdd").ToString >= "20020601", GetWarekiYM(HIdukeWA(dr("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(dr("tb1_TUKI"), -2, "M")).Substring(5, 4)) '診療年月	
                    '★No.37★20120127　震災特例改修★
                    ISQL2 += IIf(dr("tb1_HCD") >= "001" And dr("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " and " & "HCD" & "=" & dr("tb1_HCD")), " ") '費用機関
                    ' Blank-filled fields keep their exact widths (13, 13, then 8 spaces), since
                    ' every later field is located by position in the fixed-length record.
                    ISQL2 += "             "                                                                                                          '医科入-日数	
                    ISQL2 += "             "                                                                                                          '医科入外-日数	
                    ISQL2 += "        "                                                                                                               '医科入-点数	
                    '★No.38★
                    '★連携質問書 No.6 解消改修 20121207★
                    ISQL2 += IIf(dr("tb1_G0F571") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F571") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F571") + 0)).ToString("000000000000").ToString)               '入外	
                    '★No.38★
                    ISQL2 += "0000000000000"                                                                                                          '歯科入-日数	
                    ' Each field here is 13 characters wide, the same as the signed 入外 field
                    ' above. That field is "0" or "-" followed by 12 digits of the absolute
                    ' amount, so -1234 becomes "-000000001234" and 50 becomes "0000000000050".
                    ISQL2 += "0000000000000"                                                                                                          '歯科入外-日数	
                    ISQL2 += "0000000000000"                                                                                                          '歯科入-点数	
                    ISQL2 += "0000000000000"                                                                                                          '歯科入外-点数	
                    ISQL2 += "0000000000000"                                                                                                          '調剤	
                    ISQL2 += "0000000000000"                                                                                                          '保険者負担額	
                    ISQL2 += "0000000000000"                                                                                                          '都道府県負担額	
                    ISQL2 += "0000000000000"                                                                                                          '施設療養	
                    ISQL2 += "0000000000000"                                                                                                          '食事療養	
                    ISQL2 += "0000000000000"                                                                                                          '投薬（保険内）	
                    ISQL2 += "0000000000000"                                                                                                          '投薬（保険外）	
                    ISQL2 += "0000000000000"                                                                                                          '注射	
                    ISQL2 += "0000000000000"                                                                                                          '処置	
                    ISQL2 += "0000000000000"                                                                                                          '回数	
                    ' keys1 takes the four-digit year of TUKI, with NENDO's year as the other
                    ' branch.
                    If IsDBNull(TUKI) Then
                        keys1(DCNT) = NENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = TUKI.ToString("yyyy")
                    End If
                    ' Chooses the head key from HCD's numeric value: 0 gives "2F1", 999 gives
                    ' "2F2", 888 gives "2F3", and any other code gives "2F4". Under late binding,
                    ' a string "000" compares equal to 0.
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "2F1", IIf(dr("tb1_HCD") = 999, "2F2", IIf(dr("tb1_HCD") = 888, "2F3", "2F4"))) 'HEAD
                    ' keys3 and keys4 repeat the same padded prefecture and insurer codes written
                    ' into the record text.
                    keys3(DCNT) = Int32.Parse(dr("tb1_TCD")).ToString("00").ToString            '都道府県番号
                    keys4(DCNT) = Int32.Parse(str新会記号).ToString("000").ToString             '保険者番号
                    ' The form number matches the record number written at the start of the
                    ' record.
                    keys5(DCNT) = "39"                                                          '様式番号
                    ' The finished record goes in ary at the same index as its keys; keys0 is
                    ' resized above but not assigned by this function.
                    ary(DCNT) = ISQL2
                Loop
            End If
            ' Leaving the Try through GoTo still runs Finally, so the reader is disposed before
            ' the function returns True.
            GoTo FINISH1
        Catch ex As Exception
            ' Prefixes the function name to the message and keeps the original error as
            ' InnerException; Finally still disposes the reader.
            Throw New Exception("DGFOS39 " & ex.Message, ex)
        Finally
            ' dr is still Nothing if ExecuteSql2 itself threw.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
FINISH1:
        ' Reached only through the GoTo after the loop completes without an exception.
        DGFOS39 = True
        Exit Function
    End Function

    ''' <summary>
    ''' Builds record No.40 with the same parameters, filters, keys and success or exception
    ''' behaviour as DGFOS39. It reads GETUF0, selects no amount column, and writes zeros into the
    ''' 入外 field.
    ''' </summary>
    Function DGFOS40(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        'DGFOS40:柔道整復師等
        'レコード　No.40
        Dim dr As OdbcDataReader = Nothing
        Dim ISQL As String = ""
        Dim ISQL2 As String = ""
        ISQL = "select "
        ISQL += " tb1.NENDO as tb1_NENDO"
        ISQL += ",tb1.TUKI as tb1_TUKI"
        ISQL += ",tb1.TCD as tb1_TCD"
        ISQL += ",tb1.HCD as tb1_HCD"
        ' Only the key and date columns are selected, since every amount field of this record is
        ' constant.
        ISQL += " from GETUF0 as tb1 "
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ISQL += " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " 'TUKIから算出
            ISQL += "  and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString
            ISQL += " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "  'Master存在チェック
            '★No.44改修
            ISQL += " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 "  'g_fpd存在チェック
            '★1～5件目は含まない★
            ISQL += " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ISQL += " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " 'TUKIから算出
            ISQL += "  and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString
            ' As in DGFOS39, the insurer code is numeric after Val, so "007" filters HCD=7.
            ISQL += "   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString
            ISQL += " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "  'Master存在チェック
            '★No.44改修
            ISQL += " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 "  'g_fpd存在チェック
            '★1～5件目は含まない★
            ISQL += " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        DGFOS40 = False
        Try
            dr = db.ExecuteSql2(ISQL)
            If dr.HasRows Then
                Do While dr.Read() = True
                    Dim str新会記号 As String
                    Dim TUKI As Date = dr("tb1_TUKI")
                    Dim NENDO As Date = dr("tb1_NENDO")
                    '------Field128
                    'GETUMから直接とる（旧→新に変換が必要）
                    str新会記号 = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    If str新会記号 = "0" Then
                        str新会記号 = ""
                    End If
                    str新会記号 = IIf(str新会記号 <> "", str新会記号, dr("tb1_HCD"))
                    '旧→新に変換が必要
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    ISQL2 = ""
                    ' The record layout from here on follows DGFOS39 field for field, so the same
                    ' Substring length requirements and padding rules apply.
                    ISQL2 += GetWareki(dr("tb1_NENDO")).Substring(5, 2)                                                                               'データ年度
                    ISQL2 += GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4)                                                                              '処理月	
                    ISQL2 += Int32.Parse(dr("tb1_TCD")).ToString("00").ToString                                                                       '都道府県番号
                    ISQL2 += Int32.Parse(str新会記号).ToString("000").ToString                                                                        '保険者番号
                    ISQL2 += "F "                                                                                                                     'Fixed Length Record
                    ' Record number 40 here, which keys5 repeats below.
                    ISQL2 += "40"                                                                                                                     'レコード番号
                    ISQL2 += "1"                                                                                                                      '区分番号
                    ISQL2 += System.DateTime.Today.ToString("yyMMdd").ToString                                                                        'ファイル作成年月日
                    ' The same cut-off applies as in DGFOS39: TUKI from 2002-06-01 onward takes
                    ' the -3 "M" offset, and earlier months take -2.
                    ISQL2 += IIf(TUKI.ToString("yyyyMMdd").ToString >= "20020601", GetWarekiYM(HIdukeWA(dr("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(dr("tb1_TUKI"), -2, "M")).Substring(5, 4)) '診療年月	
                    '★No.37★20120127　震災特例改修★
                    ISQL2 += IIf(dr("tb1_HCD") >= "001" And dr("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " and " & "HCD" & "=" & dr("tb1_HCD")), " ") '費用機関
                    ISQL2 += "             "                                                                                                          '医科入-日数	
                    ISQL2 += "             "                                                                                                          '医科入外-日数	
                    ISQL2 += "        "                                                                                                               '医科入-点数	
                    ' The 入外 field is thirteen zeros here instead of a signed amount, so the
                    ' record keeps the same total width as record 39.
                    ISQL2 += "0000000000000"                                                                                                          '入外	
                    ISQL2 += "0000000000000"                                                                                                          '歯科入-日数	
                    ISQL2 += "0000000000000"                                                                                                          '歯科入外-日数	
                    ISQL2 += "0000000000000"                                                                                                          '歯科入-点数	
                    ISQL2 += "0000000000000"                                                                                                          '歯科入外-点数	
                    ISQL2 += "0000000000000"                                                                                                          '調剤	
                    ISQL2 += "0000000000000"                                                                                                          '保険者負担額	
                    ISQL2 += "0000000000000"                                                                                                          '都道府県負担額	
                    ISQL2 += "0000000000000"                                                                                                          '施設療養	
                    ISQL2 += "0000000000000"                                                                                                          '食事療養	
                    ISQL2 += "0000000000000"                                                                                                          '投薬（保険内）	
                    ISQL2 += "0000000000000"                                                                                                          '投薬（保険外）	
                    ISQL2 += "0000000000000"                                                                                                          '注射	
                    ISQL2 += "0000000000000"                                                                                                          '処置	
                    ISQL2 += "0000000000000"                                                                                                          '回数	
                    If IsDBNull(TUKI) Then
                        keys1(DCNT) = NENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = TUKI.ToString("yyyy")
                    End If
                    ' Same head-key choice as DGFOS39: 0, 999, 888, or anything else.
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "2F1", IIf(dr("tb1_HCD") = 999, "2F2", IIf(dr("tb1_HCD") = 888, "2F3", "2F4"))) 'HEAD
                    keys3(DCNT) = Int32.Parse(dr("tb1_TCD")).ToString("00").ToString            '都道府県番号
                    keys4(DCNT) = Int32.Parse(str新会記号).ToString("000").ToString             '保険者番号
                    keys5(DCNT) = "40"                                                          '様式番号
                    ' As in DGFOS39, each record text shares its index with its keys.
                    ary(DCNT) = ISQL2
                Loop
            End If
            GoTo FINISH1
        Catch ex As Exception
            ' Same wrapping as DGFOS39, with the prefix "DGFOS40 ".
            Throw New Exception("DGFOS40 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
FINISH1:
        ' As in DGFOS39, True is set only after a completed loop.
        DGFOS40 = True
        Exit Function
    End Function


End Class
End Namespace
