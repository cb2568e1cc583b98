' Builds a query over NENB県 for a span of years and one prefecture code, optionally narrowed to
' one insurer code, and keeps only rows whose insurer exists in 保険者マスタ and whose 報告マスタ N_FPD flag
' is 1. Each returned row becomes one fixed-width text record of kind "B " number "25", with
' fifteen signed amounts. The record and its sort keys are appended to the class-level arrays ary
' and keys0 to keys5 at index DCNT. DCNT is only incremented here, never reset, so calling this
' after other record builders adds to the same collection.
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

#Region "基本情報データ"

#Region "基本情報２５歳データ"
    ''' <summary>
    ''' 基本情報２５歳データ
    ''' </summary>
    Public Function DNBOSK25(g開始年度 As String, g終了年度 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' The reader is opened inside the Try and disposed in the Finally, so it starts as Nothing
        ' to let the Finally tell whether it was ever opened.
        Dim Rs As Odbc.OdbcDataReader = Nothing
        Dim SQLtxt As String = ""
        Dim wOUT As String = ""

        ' The select list holds the year, the prefecture code, the fifteen amount columns N0B361
        ' to N0B375 in output order, and TUKI, which later decides the year key.
        SQLtxt = "select "
        SQLtxt &= " tb1.NENDO as tb1_NENDO"
        SQLtxt &= ",tb1.TCD as tb1_TCD"
        SQLtxt &= ",tb1.N0B361 as tb1_N0B361"
        SQLtxt &= ",tb1.N0B362 as tb1_N0B362"
        SQLtxt &= ",tb1.N0B363 as tb1_N0B363"
        SQLtxt &= ",tb1.N0B364 as tb1_N0B364"
        SQLtxt &= ",tb1.N0B365 as tb1_N0B365"
        SQLtxt &= ",tb1.N0B366 as tb1_N0B366"
        SQLtxt &= ",tb1.N0B367 as tb1_N0B367"
        SQLtxt &= ",tb1.N0B368 as tb1_N0B368"
        SQLtxt &= ",tb1.N0B369 as tb1_N0B369"
        SQLtxt &= ",tb1.N0B370 as tb1_N0B370"
        SQLtxt &= ",tb1.N0B371 as tb1_N0B371"
        SQLtxt &= ",tb1.N0B372 as tb1_N0B372"
        SQLtxt &= ",tb1.N0B373 as tb1_N0B373"
        SQLtxt &= ",tb1.N0B374 as tb1_N0B374"
        SQLtxt &= ",tb1.N0B375 as tb1_N0B375"
        SQLtxt &= ",tb1.TUKI As tb1_TUKI"
        SQLtxt &= " from NENB県 as tb1 "

        ' An empty insurer code means every insurer of the prefecture that passes the master and
        ' flag checks; any other value limits the rows to that one insurer.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Single quotes in the year bounds are doubled before being placed in quoted literals.
            ' The prefecture code is inserted unquoted after all non-digit characters are dropped,
            ' so "13" stays "13" and "1-3" also becomes "13".
            SQLtxt &= " where " &
                      " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
                      "  and   tb1.TCD=" & New String(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString.Where(Function(c) c >= "0"c AndAlso c <= "9"c).ToArray()) &
                      " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                 " " &
                      "and   (select N_FPD from 報告マスタ where TCD=tb1.TCD  " &
                               " and   HCD=tb1.HCD)=1"

        Else
            ' The insurer code is reduced to digits the same way as the prefecture code and
            ' compared unquoted to HCD.
            SQLtxt &= " where " &
                      " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
                      "  and   tb1.TCD=" & New String(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString.Where(Function(c) c >= "0"c AndAlso c <= "9"c).ToArray()) &
                      "   and   tb1.HCD=" & New String(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString.Where(Function(c) c >= "0"c AndAlso c <= "9"c).ToArray()) & ""
            ' These are the same existence and N_FPD = 1 conditions as the other branch, so both
            ' branches filter identically apart from HCD.
            SQLtxt &= " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                      " " &
                      "and   (select N_FPD from 報告マスタ where TCD=tb1.TCD  " &
                               " and   HCD=tb1.HCD)=1 "
        End If

        DNBOSK25 = False
        Try
            ' If the call throws, control goes to the Catch. The method then rethrows and never
            ' reaches the Return.
            Rs = db.ExecuteSql2(SQLtxt, -1)

            ' With no matching rows nothing is appended and DCNT is unchanged, yet the method
            ' still returns True.
            If Rs.HasRows Then

                '******************************************************
                Do While Rs.Read
                    ' A new Date is midnight of 0001-01-01. A null TUKI leaves this value in
                    ' place, and the check before keys1 reads it as "no month".
                    Dim wTUKI As Date = New Date()
                    If Not IsDBNull(Rs("tb1_TUKI")) Then wTUKI = Rs("tb1_TUKI")

                    Dim chkNengo As String = ""
                    ' NENDO has to convert to a Date here. Its year is the fallback for keys1.
                    Dim wDateStr As Date = Rs("tb1_NENDO") '年度
                    ' The fixed block code "777" is written both into the record and, via keys4,
                    ' into the sort key.
                    Dim wKu As String = "777"
                    ' The new record goes at index DCNT after the increment. Each ReDim Preserve
                    ' grows its array to DCNT + 1 elements and keeps earlier entries. keys0 is
                    ' resized but not assigned in this method.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' Layout up to the amounts: 2-char year, "0000", 2-digit prefecture, "777", "B
                    ' ", "25", "2", 6-digit creation date, "0000", "0", then 34 spaces.
                    wOUT = ""
                    ' Takes the two characters at zero-based positions 5 and 6 of the GetWareki
                    ' text for NENDO as the year field.
                    wOUT += GetWareki(Rs("tb1_NENDO")).Substring(5, 2)                                      '1.年度
                    wOUT += "0000"                                                                          '2.市町村番号                                 '変わらない

                    ' The prefecture code is parsed as an integer and zero-padded to two digits,
                    ' so 7 gives "07" and 13 gives "13".
                    wOUT += Integer.Parse(Rs("tb1_TCD")).ToString("00").ToString                             '4.2桁表章             '変わらない
                    wOUT += wKu                                                                             '5.1桁表章             '変わらない
                    wOUT += "B "                                                                            '6.レコード種別              '変わらないスペース２桁
                    wOUT += "25"                                                                            '7.レコード番号              '変わらない
                    wOUT += "2"                                                                             '8.0固定              '変わらない
                    ' The creation date is the date the program runs, as yyMMdd, so the same data
                    ' written on different days gives different records.
                    wOUT += Date.Today.ToString("yyMMdd").ToString                                          '9.作成年月日             '変わらない
                    wOUT += "0000"                                                                          '10.旧異動区分'変わらない
                    wOUT += "0"                                                                             '11.新異動区分'
                    ' These three blanks total 13 + 13 + 8 = 34 spaces.
                    wOUT += "             "                                                                 '12.空白
                    wOUT += "             "                                                                 '13.空白
                    wOUT += "        "                                                                      '14.空白
                    ' Each amount is 13 characters: a sign character, "0" when zero or positive
                    ' and "-" when negative, then the absolute value padded to 12 digits. 1234
                    ' gives "0000000001234" and -50 gives "-000000000050". IIf evaluates both
                    ' branches, so the parse runs twice for every column.
                    wOUT &= IIf(Rs("tb1_N0B361") >= 0, "0" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0B361"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0B361"))).ToString("000000000000"))   '15.納付金等の額(119)                    '変わらない(13211)
                    wOUT &= IIf(Rs("tb1_N0B362") >= 0, "0" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0B362"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0B362"))).ToString("000000000000"))   '15.納付金等の額(119)                    '変わらない(13211)
                    wOUT &= IIf(Rs("tb1_N0B363") >= 0, "0" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0B363"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0B363"))).ToString("000000000000"))   '15.納付金等の額(119)                    '変わらない(13211)
                    wOUT &= IIf(Rs("tb1_N0B364") >= 0, "0" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0B364"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0B364"))).ToString("000000000000"))   '15.納付金等の額(119)                    '変わらない(13211)
                    wOUT &= IIf(Rs("tb1_N0B365") >= 0, "0" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0B365"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0B365"))).ToString("000000000000"))   '15.納付金等の額(119)                    '変わらない(13211)
                    wOUT &= IIf(Rs("tb1_N0B366") >= 0, "0" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0B366"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0B366"))).ToString("000000000000"))   '15.納付金等の額(119)                    '変わらない(13211)
                    wOUT &= IIf(Rs("tb1_N0B367") >= 0, "0" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0B367"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0B367"))).ToString("000000000000"))   '15.納付金等の額(119)                    '変わらない(13211)
                    wOUT &= IIf(Rs("tb1_N0B368") >= 0, "0" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0B368"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0B368"))).ToString("000000000000"))   '15.納付金等の額(119)                    '変わらない(13211)
                    wOUT &= IIf(Rs("tb1_N0B369") >= 0, "0" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0B369"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0B369"))).ToString("000000000000"))   '15.納付金等の額(119)                    '変わらない(13211)
                    wOUT &= IIf(Rs("tb1_N0B370") >= 0, "0" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0B370"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0B370"))).ToString("000000000000"))   '15.納付金等の額(119)                    '変わらない(13211)
                    wOUT &= IIf(Rs("tb1_N0B371") >= 0, "0" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0B371"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0B371"))).ToString("000000000000"))   '15.納付金等の額(119)                    '変わらない(13211)
                    wOUT &= IIf(Rs("tb1_N0B372") >= 0, "0" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0B372"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0B372"))).ToString("000000000000"))   '15.納付金等の額(119)                    '変わらない(13211)
                    wOUT &= IIf(Rs("tb1_N0B373") >= 0, "0" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0B373"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0B373"))).ToString("000000000000"))   '15.納付金等の額(119)                    '変わらない(13211)
                    wOUT &= IIf(Rs("tb1_N0B374") >= 0, "0" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0B374"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0B374"))).ToString("000000000000"))   '15.納付金等の額(119)                    '変わらない(13211)
                    ' The last of the fifteen amounts; the record then ends, with 15 × 13 = 195
                    ' amount characters after the 34 spaces.
                    wOUT &= IIf(Rs("tb1_N0B375") >= 0, "0" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0B375"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0B375"))).ToString("000000000000"))   '15.納付金等の額(119)                    '変わらない(13211)
                    ' wTUKI and wDateStr are taken from each row, so every record from
                    ' this call gets its own row's keys1. When tb1_TUKI is null, wTUKI keeps the
                    ' default Date, so the year of NENDO is used instead.
                    If wTUKI = #12:00:00 AM# Then
                        ' For example a NENDO of 2023-04-01 with no TUKI gives the key "2023".
                        keys1(DCNT) = wDateStr.ToString("yyyy")
                    Else
                        keys1(DCNT) = wTUKI.ToString("yyyy")                                                '年度
                    End If

                    ' keys2 and keys5 are constants for every record from this method, and keys5
                    ' matches the record number "25" written into the line.
                    keys2(DCNT) = "124"                                                                           '1.レセ種別コード
                    keys3(DCNT) = Integer.Parse(Rs("tb1_TCD")).ToString("00").ToString                      '保険者番号上４桁
                    ' Parsing "777" and formatting it with three digits gives "777" again.
                    keys4(DCNT) = Integer.Parse(wKu).ToString("000").ToString                                      '保険者番号下３桁
                    keys5(DCNT) = "25"                                                                      'レコードコード

                    '★設定エリアセット
                    ary(DCNT) = wOUT
                Loop
            End If
        Catch ex As Exception
            ' The method name is put before the message, and the original exception is kept as the
            ' inner exception so its stack is not lost.
            Throw New Exception("DNBOSK25 " & ex.Message, ex)
        Finally
            ' This runs on both success and failure, so the reader is released even when a row
            ' fails to convert.
            If Rs IsNot Nothing Then Rs.Dispose()
        End Try

        ' True means the query ran and every row was formatted; errors surface as exceptions
        ' rather than a False result.
        Return True

    End Function
#End Region

#End Region

End Class
End Namespace
