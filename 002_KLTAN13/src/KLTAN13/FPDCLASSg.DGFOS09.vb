' Appends one fixed-width text record to the class's shared record arrays for each monthly row of
' the GETUF0 table that matches a prefecture, an optional insurer and a month range. DGFOS09
' builds a SELECT with these filters and reads the rows through db.ExecuteSql2. It looks up a
' replacement insurer code and a DIV value with Refer, and formats era dates with GetWareki,
' GetWarekiYM and HIdukeWA. Each row increments DCNT and grows ary and keys0 to keys5 by one slot.
' It then fills ary with the record text and keys1 to keys5 with its key values, so DCNT and these
' arrays must stay in step with any other code that writes them.
Imports KLTAN13.FPDCLASSg
Imports KLTAN13.FPDCLASS
Imports System.Security.Cryptography
Imports System.IO    'MemoryStream,StreamReader,StreamWriter

Namespace KLTAN13

Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Returns True whenever the query and formatting finish. Any failure is rethrown as an
    ''' exception whose message starts with "DGFOS09 ", so False is never returned. The month bounds
    ''' are compared as text against TUKI, and the prefecture and insurer codes must parse as whole
    ''' numbers to match anything.
    ''' </summary>
    Function DGFOS09(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim RS As System.Data.Odbc.OdbcDataReader = Nothing
        Dim SQLtxt As String = ""
        Dim tempstr As String = "" 'ﾃﾞｰﾀ領域作成用

        'データの取得
        SQLtxt = "select "
        SQLtxt += " tb1.NENDO as tb1_NENDO"               '年度 
        SQLtxt += ",tb1.TUKI as tb1_TUKI"                 '月 
        SQLtxt += ",tb1.TCD as tb1_TCD"                   '都道府県コード
        SQLtxt += ",tb1.HCD as tb1_HCD"                   '保険者コード 
        SQLtxt += ",tb1.G0F121 as tb1_G0F121"  '請求件数 
        SQLtxt += ",tb1.G0F122 as tb1_G0F122"  '請求点数 
        SQLtxt += ",tb1.G0F123 as tb1_G0F123"  '請求額（生活介護） 
        SQLtxt += ",tb1.G0F124 as tb1_G0F124"  '請求額（施設入所支援） 
        SQLtxt += ",tb1.G0F125 as tb1_G0F125"  '請求額（自立訓練（機能訓練）） 
        SQLtxt += ",tb1.G0F126 as tb1_G0F126"  '請求額（自立訓練（生活訓練）） 
        SQLtxt += ",tb1.G0F127 as tb1_G0F127"  '請求額（就労移行支援） 
        SQLtxt += ",tb1.G0F128 as tb1_G0F128"  '請求額（就労継続支援（Ａ型）） 
        SQLtxt += ",tb1.G0F129 as tb1_G0F129"  '請求額（就労継続支援（Ｂ型）） 
        SQLtxt += ",tb1.G0F130 as tb1_G0F130"  '請求額（共同生活援助） 
        SQLtxt += ",tb1.G0F131 as tb1_G0F131"  '請求額（特定障害者特別給付費） 
        SQLtxt += ",tb1.G0F132 as tb1_G0F132"  '訪問系における請求額（居宅介護） 
        SQLtxt += ",tb1.G0F133 as tb1_G0F133"  '訪問系における請求額（重度訪問介護） 
        SQLtxt += ",tb1.G0F134 as tb1_G0F134"  '訪問系における請求額（同行援護） 
        SQLtxt += ",tb1.G0F135 as tb1_G0F135"  '訪問系における請求額（行動援護） 

        SQLtxt += " from GETUF0 as tb1 "

        'SQLに埋め込む数値コードの検証
        Dim SqlNum As Func(Of String, String) = Function(v As String)
                                                    ' Turns a code into a bare integer literal for the
                                                    ' SQL text: "013" becomes 13, while "abc" or an
                                                    ' empty string becomes NULL. A comparison with NULL
                                                    ' matches no row, so a bad code yields an empty
                                                    ' result.
                                                    Dim n As Long
                                                    If Long.TryParse(v, n) Then Return n.ToString
                                                    Return "NULL"
                                                End Function

        '追加 20130107
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' An empty insurer number selects every insurer of the prefecture; the Else branch
            ' adds an exact HCD match, and both branches keep the same other filters.
            SQLtxt += " where "
            ' Quotes in the month bounds are doubled so they stay inside the string literals, and
            ' BETWEEN includes both ends.
            SQLtxt += " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " '計算不要の年月取得 
            SQLtxt += "  and " & "  tb1.TCD=" & SqlNum(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString)
            ' A row survives only if its insurer still exists in 保険者マスタ and its 報告マスタ G_FPD flag
            ' is 1; insurer codes 901 to 914 are then excluded.
            SQLtxt += " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " '削除された保険者を除く
            SQLtxt += " and   (select G_FPD from 報告マスタ where " & " TCD=tb1.TCD " & "  and  " & " HCD=tb1.HCD)=1"
            '次の保険者コードのデータを削除 
            SQLtxt += " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"


        Else
            SQLtxt += " where "
            SQLtxt += " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " '計算不要の年月取得 

            SQLtxt += "  and " & "  tb1.TCD=" & SqlNum(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString)
            ' Uses the same numeric check as the prefecture code, so an insurer number that does
            ' not parse makes the query return nothing.
            SQLtxt += "   and " & "  tb1.HCD=" & SqlNum(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString)
            SQLtxt += " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " '削除された保険者を除く
            SQLtxt += " and   (select G_FPD from 報告マスタ where " & " TCD=tb1.TCD " & "  and  " & " HCD=tb1.HCD)=1"
            '次の保険者コードのデータを削除 
            SQLtxt += " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If

        Dim rtn As Boolean = False

        Try
            ' The reader is disposed in Finally whether the rows are read or an exception is
            ' thrown.
            RS = db.ExecuteSql2(SQLtxt)

            If RS.HasRows Then

                While RS.Read()
                    ' TUKI and NENDO are converted straight to Date, so a NULL in either column
                    ' raises an exception here and ends the whole run.
                    Dim wDate As Date = RS("tb1_TUKI")
                    Dim wDate2 As Date = RS("tb1_NENDO")
                    ' When OLDHCD in 保険者マスタ is set, it replaces the row's insurer code in record
                    ' field 4 and in keys4; a value of "0" counts as unset, so the row's own HCD
                    ' is used.
                    Dim OLDHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & RS("tb1_TCD") & " and " & "HCD=" & RS("tb1_HCD"))
                    If OLDHCD = "0" Then OLDHCD = ""
                    Dim HCD As String
                    HCD = IIf(OLDHCD <> "", OLDHCD, RS("tb1_HCD"))

                    'ﾃﾞｰﾀ領域初期化 
                    DCNT = DCNT + 1
                    ' Each ReDim Preserve sets the upper bound to the new DCNT, growing the array
                    ' by one element while keeping earlier entries; keys0 is sized here but never
                    ' filled.
                    ReDim Preserve ary(DCNT) '次のデータを格納する領域を確保する
                    ReDim Preserve keys0(DCNT) '次のデータを格納する領域を確保する
                    ReDim Preserve keys1(DCNT) '次のデータを格納する領域を確保する
                    ReDim Preserve keys2(DCNT) '次のデータを格納する領域を確保する
                    ReDim Preserve keys3(DCNT) '次のデータを格納する領域を確保する
                    ReDim Preserve keys4(DCNT) '次のデータを格納する領域を確保する
                    ReDim Preserve keys5(DCNT) '次のデータを格納する領域を確保する


                    'ﾌｧｲﾙに書き込む内容を作成する
                    'データの取得
                    tempstr = ""
                    ' Fields are cut by fixed position from the era strings: two characters from
                    ' index 5 for the year and four for the year-month, so a shorter result
                    ' throws.
                    tempstr += GetWareki(RS("tb1_NENDO")).Substring(5, 2)                                      '1.開始年度（和暦末2桁）（2桁N）
                    tempstr += GetWarekiYM(RS("tb1_TUKI")).Substring(5, 4)                                     '2.処理年月(年月)（和暦前2桁除く）（4桁N）
                    ' Codes are zero-padded, so prefecture 1 becomes "01" and insurer 7 becomes
                    ' "007"; a non-numeric code throws.
                    tempstr += Int32.Parse(RS("tb1_TCD")).ToString("00").ToString    '3.事業所都道府県コード(2桁N)
                    tempstr += Int32.Parse(HCD).ToString("000").ToString   '4.保険者番号(3桁N)
                    ' The data kind is "F " with a trailing space, followed by the fixed markers
                    ' "09" and "1".
                    tempstr += "F "                                                                                 '5.データ種別(識別コード)（2桁AN）
                    '<NO.09>ADD START 12/02/23
                    tempstr += "09"                                                       '救護施設、更生施設は特別処理
                    '<NO.09>ADD-END 12/02/23
                    tempstr += "1"                                                                                     '6.情報区分(1桁AN）
                    ' Today's yyMMdd date is followed by a reference month, cut to four era digits
                    ' the same way. It is three months before TUKI when TUKI is on or after June
                    ' 2002, and two months before otherwise. Next comes the DIV code from 保険者マスタ
                    ' for insurer codes between 001 and 887, or a single space.
                    tempstr += Date.Today.ToString("yyMMdd").ToString                           '7.作成日(6桁N)
                    'ADD 20130131 
                    tempstr &= IIf(wDate.ToString("yyyyMMdd").ToString >= "20020601", GetWarekiYM(HIdukeWA(RS("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(RS("tb1_TUKI"), -2, "M")).Substring(5, 4))


                    '予備 ADD 20130502 
                    tempstr &= IIf(RS("tb1_HCD") >= "001" And RS("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & RS("tb1_TCD") & " and " & "HCD" & "=" & RS("tb1_HCD")), " ")
                    '10.予備(13桁AN)
                    tempstr += "             "  '10.予備(13桁AN) 'UPD 20130502
                    ' The blank filler fields add 34 spaces in total.
                    tempstr += "             "  '11.予備(13桁AN) 'UPD 20130502
                    ' Each amount that follows is 13 characters: a sign character of 0 or -, then
                    ' the absolute value padded to 12 digits, so 1234 becomes 0000000001234 and
                    ' -1234 becomes -000000001234. Items 24 to 27 are thirteen zeros when TUKI is
                    ' December 2002 or later, and are taken from the row only for earlier months.
                    tempstr += "        "  '12.予備(8桁AN)

                    '13.請求件数(12桁N)
                    tempstr &= IIf(RS("tb1_G0F121") >= 0, "0" & Math.Abs(Decimal.Parse(RS("tb1_G0F121"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(RS("tb1_G0F121"))).ToString("000000000000").ToString)

                    '14.請求点数(12桁N)
                    tempstr &= IIf(RS("tb1_G0F122") >= 0, "0" & Math.Abs(Decimal.Parse(RS("tb1_G0F122"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(RS("tb1_G0F122"))).ToString("000000000000").ToString)

                    '15.請求額（生活介護）(12桁N)
                    tempstr &= IIf(RS("tb1_G0F123") >= 0, "0" & Math.Abs(Decimal.Parse(RS("tb1_G0F123"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(RS("tb1_G0F123"))).ToString("000000000000").ToString)

                    '16.請求額（施設入所支援）(12桁N)
                    tempstr &= IIf(RS("tb1_G0F124") >= 0, "0" & Math.Abs(Decimal.Parse(RS("tb1_G0F124"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(RS("tb1_G0F124"))).ToString("000000000000").ToString)

                    '17.請求額（自立訓練（機能訓練）） (12桁N)
                    tempstr &= IIf(RS("tb1_G0F125") >= 0, "0" & Math.Abs(Decimal.Parse(RS("tb1_G0F125"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(RS("tb1_G0F125"))).ToString("000000000000").ToString)

                    '18.請求額（自立訓練（生活訓練）） (12桁N)
                    tempstr &= IIf(RS("tb1_G0F126") >= 0, "0" & Math.Abs(Decimal.Parse(RS("tb1_G0F126"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(RS("tb1_G0F126"))).ToString("000000000000").ToString)

                    '19.請求額（就労移行支援）(12桁N)
                    tempstr &= IIf(RS("tb1_G0F127") >= 0, "0" & Math.Abs(Decimal.Parse(RS("tb1_G0F127"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(RS("tb1_G0F127"))).ToString("000000000000").ToString)

                    '20.請求額（就労継続支援（Ａ型））(12桁N)  
                    tempstr &= IIf(RS("tb1_G0F128") >= 0, "0" & Math.Abs(Decimal.Parse(RS("tb1_G0F128"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(RS("tb1_G0F128"))).ToString("000000000000").ToString)

                    '21.請求額（就労継続支援（Ｂ型））(12桁N)
                    tempstr &= IIf(RS("tb1_G0F129") >= 0, "0" & Math.Abs(Decimal.Parse(RS("tb1_G0F129"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(RS("tb1_G0F129"))).ToString("000000000000").ToString)

                    '22.請求額（共同生活援助）(12桁N)
                    tempstr &= IIf(RS("tb1_G0F130") >= 0, "0" & Math.Abs(Decimal.Parse(RS("tb1_G0F130"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(RS("tb1_G0F130"))).ToString("000000000000").ToString)

                    '23.請求額（特定障害者特別給付費）(12桁N)
                    tempstr &= IIf(RS("tb1_G0F131") >= 0, "0" & Math.Abs(Decimal.Parse(RS("tb1_G0F131"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(RS("tb1_G0F131"))).ToString("000000000000").ToString)

                    '24.訪問系における請求額（居宅介護）（H14.12以降）(12桁N)
                    tempstr &= If(wDate.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(RS("tb1_G0F132") >= 0, "0" & Math.Abs(Decimal.Parse(RS("tb1_G0F132"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(RS("tb1_G0F132"))).ToString("000000000000").ToString))
                    '25.訪問系における請求額（重度訪問介護）（H14.12以降）(12桁N)
                    tempstr &= If(wDate.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(RS("tb1_G0F133") >= 0, "0" & Math.Abs(Decimal.Parse(RS("tb1_G0F133"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(RS("tb1_G0F133"))).ToString("000000000000").ToString))
                    '26.訪問系における請求額（同行援護）（H14.12以降）(12桁N)
                    tempstr &= If(wDate.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(RS("tb1_G0F134") >= 0, "0" & Math.Abs(Decimal.Parse(RS("tb1_G0F134"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(RS("tb1_G0F134"))).ToString("000000000000").ToString))
                    '27.訪問系における請求額（行動援護）（H14.12以降）(12桁N)
                    tempstr &= If(wDate.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(RS("tb1_G0F135") >= 0, "0" & Math.Abs(Decimal.Parse(RS("tb1_G0F135"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(RS("tb1_G0F135"))).ToString("000000000000").ToString))

                    '1レコードに対応するｷｰを取得
                    If IsDBNull(wDate) Then
                        keys1(DCNT) = wDate2.ToString("yyyy")
                    Else
                        ' keys1 holds the four-digit calendar year of the processing month TUKI.
                        keys1(DCNT) = wDate.ToString("yyyy")
                    End If
                    ' keys2 classifies the row by its own HCD, not the replaced one: 0 gives 2F1,
                    ' 999 gives 2F2, 888 gives 2F3 and any other code gives 2F4.
                    keys2(DCNT) = IIf(RS("tb1_HCD") = 0, "2F1", IIf(RS("tb1_HCD") = 999, "2F2", IIf(RS("tb1_HCD") = 888, "2F3", "2F4")))  'keys2 = 処理区分
                    keys3(DCNT) = Int32.Parse(RS("tb1_TCD")).ToString("00").ToString() 'keys3=都道府県
                    ' keys4 uses the possibly replaced insurer code, matching field 4 of the
                    ' record, while keys5 fixes the record kind as 09.
                    keys4(DCNT) = Int32.Parse(HCD).ToString("000").ToString()   'keys4=事業所コード もしくは 保険者番号
                    keys5(DCNT) = "09"

                    '1ﾚｺｰﾄﾞ出力
                    ary(DCNT) = tempstr
                End While
            End If
            ' Jumps past the handler to set the result, so rtn becomes True only when the loop
            ' finishes without an exception.
            GoTo iko099
        Catch ex As Exception
            ' The original exception is kept as InnerException, and the method name is prefixed to
            ' its message.
            Throw New Exception("DGFOS09 " & ex.Message, ex)
        Finally
            If Not RS Is Nothing Then
                RS.Dispose()
            End If
        End Try

iko099:
        rtn = True
        Return rtn
    End Function
End Class
End Namespace
