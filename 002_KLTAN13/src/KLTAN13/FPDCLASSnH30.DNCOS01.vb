' Builds one fixed-width text record per matching row of NENC0 and appends it, with sort keys, to
' the class's shared arrays. DNCOS01 assembles a query filtered by a year range, a prefecture code
' and an optional insurer code. It then reads each row and grows ary and keys0 to keys5 to the
' next DCNT index. Each row gets a header followed by fifteen signed 13-character count fields.
' Key fields are filled from the same row. Any failure while reading is rethrown with a "DNCOS01 "
' prefix, and the reader is disposed either way.
Imports System.Data.Odbc
Imports System.IO.Compression
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports KLTAN13.FileOperation
Imports KLTAN13.CmnText
Imports System.DateTime
Imports System.Math

Namespace KLTAN13
    Partial Public Class FPDCLASSnH30
#Region "DNCOS01"
        ''' <summary>
        ''' Returns True once every row is appended; it never returns False, because any error in
        ''' the loop is rethrown instead. The prefecture code goes through Long.Parse before the Try
        ''' block, so an empty or non-numeric value throws a FormatException without the "DNCOS01 "
        ''' prefix. With no matching rows nothing is appended and the result is still True.
        ''' </summary>
        Public Function DNCOS01(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
            Dim ret As Boolean
            Dim rsA As OdbcDataReader = Nothing
            Dim sqlA As String = ""
            Dim dsp As String = ""
            '被保険者台帳データ登録 C1
            sqlA = "select "
            sqlA &= " tb1.NENDO as tb1_NENDO"
            sqlA &= ",tb1.TCD as tb1_TCD"
            sqlA &= ",tb1.HCD as tb1_HCD"
            sqlA &= ",tb1.N0C001 as tb1_N0C001"
            sqlA &= ",tb1.N0C002 as tb1_N0C002"
            sqlA &= ",tb1.N0C003 as tb1_N0C003"
            sqlA &= ",tb1.N0C004 as tb1_N0C004"
            sqlA &= ",tb1.N0C005 as tb1_N0C005"
            sqlA &= ",tb1.N0C006 as tb1_N0C006"
            sqlA &= ",tb1.N0C007 as tb1_N0C007"
            sqlA &= ",tb1.N0C008 as tb1_N0C008"
            sqlA &= ",tb1.N0C009 as tb1_N0C009"
            sqlA &= ",tb1.N0C010 as tb1_N0C010"
            sqlA &= ",tb1.N0C011 as tb1_N0C011"
            sqlA &= ",tb1.N0C012 as tb1_N0C012"
            sqlA &= ",tb1.N0C013 as tb1_N0C013"
            sqlA &= ",tb1.N0C014 as tb1_N0C014"
            sqlA &= ",tb1.N0C015 as tb1_N0C015"
            sqlA &= ",tb1.TUKI As tb1_TUKI"
            sqlA &= " from NENC0 as tb1 "
            ' An empty insurer code selects every insurer in the prefecture. Both branches require
            ' a 保険者マスタ row, N_FPD = 1 in 報告マスタ, and HCD outside '901' to '914'. The year bounds
            ' have single quotes doubled so they stay inside the string literal.
            If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
                sqlA &= " where " &
                    " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
                    "  and  " &
                    " tb1.TCD=" & Long.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString(Globalization.CultureInfo.InvariantCulture) & " and  " &
                    " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                    " and  " &
                    " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " &
                    " and  " &
                    " HCD=tb1.HCD)=1" &
                    " and " &
                    " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
            Else
                ' Same filter as above, with one more condition: HCD must equal the insurer code.
                ' That code is parsed as Long, so it must be numeric.
                sqlA &= " where " &
                    " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
                    "  and  " &
                    " tb1.TCD=" & Long.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString(Globalization.CultureInfo.InvariantCulture) & "   and  " &
                    " tb1.HCD=" & Long.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString(Globalization.CultureInfo.InvariantCulture) & " and  " &
                    " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                    " and  " &
                    " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " &
                    " and  " &
                    " HCD=tb1.HCD)=1" &
                    " and " &
                    " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
            End If
            ret = False
            Try
                ' -1 is passed straight to ExecuteSql2, and its meaning lies in that method.
                rsA = db.ExecuteSql2(sqlA, -1)
                If (rsA.HasRows) Then
                    While rsA.Read
                        ' New Date(0) equals #12:00:00 AM#. When TUKI is null, per keeps this
                        ' value, and the check before keys1 then falls back to the NENDO year.
                        Dim per As Date = New Date(0)
                        If Not IsDBNull(rsA("tb1_TUKI")) Then
                            per = rsA("tb1_TUKI")
                        End If
                        ' NENDO must convert implicitly to Date here. A value that cannot convert
                        ' throws and is rethrown by the Catch.
                        Dim strPER As Date = rsA("tb1_NENDO")
                        ' A returned OLDHCD of "0" is treated the same as no value. HCD then falls
                        ' back to the row's own HCD for the record and for keys4.
                        Dim strHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & rsA("tb1_TCD") & " and " & "HCD=" & rsA("tb1_HCD"))
                        If strHCD = "0" Then
                            strHCD = ""
                        End If
                        Dim HCD As String
                        HCD = IIf(strHCD <> "", strHCD, rsA("tb1_HCD"))
                        DCNT += 1
                        ' DCNT is incremented before the resize, so each row lands at the new last
                        ' index. ReDim Preserve keeps earlier entries, which may come from other
                        ' calls that share these arrays. keys0 is grown but not assigned here.
                        ReDim Preserve ary(DCNT), keys0(DCNT), keys1(DCNT), keys2(DCNT), keys3(DCNT), keys4(DCNT), keys5(DCNT)
                        Dim dspD As Date
                        dsp = ""
                        ' Takes two characters starting at index 5 of the GetWareki result. The
                        ' result must therefore be at least 7 characters long, or Substring
                        ' throws.
                        dsp &= GetWareki(rsA("tb1_NENDO")).Substring(5, 2)
                        dsp &= "0000"
                        ' Pads the prefecture code to two digits, so 3 becomes "03". The insurer
                        ' code is padded to three digits, so 7 becomes "007". A non-numeric HCD or
                        ' OLDHCD throws at Integer.Parse.
                        dsp &= Integer.Parse(rsA("tb1_TCD")).ToString("00").ToString
                        dsp &= Integer.Parse(HCD).ToString("000").ToString
                        dsp &= "C "
                        dsp &= "01"
                        dsp &= "2"
                        dspD = Today
                        ' Stamps the record with today's date as yyMMdd, so the same data produces
                        ' different records on different days.
                        dsp &= dspD.ToString("yyMMdd").ToString
                        dsp &= "0000"
                        ' IIf evaluates both branches. The DIV lookup therefore runs for every
                        ' row, and its result must convert to a number even when HCD 0, 888 or 999
                        ' makes the field "0". The + 0 forces a numeric value, which ToString("0")
                        ' then writes as an integer.
                        dsp &= IIf(rsA("tb1_HCD") = 0 Or rsA("tb1_HCD") = 888 Or rsA("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & rsA("tb1_TCD") & " And " & "HCD" & "=" & rsA("tb1_HCD")) + 0).ToString("0").ToString)
                        dsp &= "             " '法別併用レセプトセットNo.
                        dsp &= "             " '単独法別レセプトセットNo.
                        ' The header ends with three blank fields of 13, 13 and 8 spaces. The
                        ' fifteen count fields that follow are each 13 characters wide. A
                        ' non-negative count is written as 13 zero-padded digits, so 42 becomes
                        ' "0000000000042". A negative count is written as "-" plus 12 digits, so
                        ' -42 becomes "-000000000042". The "000000000000" pattern rounds decimals
                        ' to whole numbers, so a rate of 45.6 becomes "0000000000046". A value
                        ' with more than 12 or 13 digits widens its field.
                        dsp &= "        " '検索番号
                        '************************************************************************************
                        '特定健診受診率に関する調査
                        '************************************************************************************
                        'A 該当者数(40歳～74歳)のうち
                        dsp &= IIf(rsA("tb1_N0C001") >= 0, "0" & Math.Abs(Decimal.Parse(rsA("tb1_N0C001"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rsA("tb1_N0C001"))).ToString("000000000000")) 'A1
                        '(男性(40歳～74歳)) 特定健康診査受診者数
                        dsp &= IIf(rsA("tb1_N0C002") >= 0, Math.Abs(Decimal.Parse(rsA("tb1_N0C002"))).ToString("0000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rsA("tb1_N0C002"))).ToString("000000000000")) 'A2
                        '(女性(40歳～74歳)) 特定健康診査受診者数
                        dsp &= IIf(rsA("tb1_N0C003") >= 0, Math.Abs(Decimal.Parse(rsA("tb1_N0C003"))).ToString("0000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rsA("tb1_N0C003"))).ToString("000000000000")) 'A3
                        '(～64歳) (男性)
                        dsp &= IIf(rsA("tb1_N0C004") >= 0, Math.Abs(Decimal.Parse(rsA("tb1_N0C004"))).ToString("0000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rsA("tb1_N0C004"))).ToString("000000000000")) 'A4_1
                        '(～64歳) (女性)
                        dsp &= IIf(rsA("tb1_N0C005") >= 0, Math.Abs(Decimal.Parse(rsA("tb1_N0C005"))).ToString("0000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rsA("tb1_N0C005"))).ToString("000000000000")) 'A4_2
                        '(65歳～74歳) (男性)
                        dsp &= IIf(rsA("tb1_N0C006") >= 0, Math.Abs(Decimal.Parse(rsA("tb1_N0C006"))).ToString("0000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rsA("tb1_N0C006"))).ToString("000000000000")) 'A4_3
                        '(65歳～74歳) (女性)
                        dsp &= IIf(rsA("tb1_N0C007") >= 0, "0" & Math.Abs(Decimal.Parse(rsA("tb1_N0C007"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rsA("tb1_N0C007"))).ToString("000000000000")) 'A4_4
                        'B 該当者数のうち 特定健康診査受診者数 計(40歳～74歳)
                        dsp &= IIf(rsA("tb1_N0C008") >= 0, "0" & Math.Abs(Decimal.Parse(rsA("tb1_N0C008"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rsA("tb1_N0C008"))).ToString("000000000000")) 'B1
                        '(男性(40歳～74歳)) 健診・検診
                        dsp &= IIf(rsA("tb1_N0C009") >= 0, "0" & Math.Abs(Decimal.Parse(rsA("tb1_N0C009"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rsA("tb1_N0C009"))).ToString("000000000000")) 'B2
                        '(女性(40歳～74歳)) 健診・検診
                        dsp &= IIf(rsA("tb1_N0C010") >= 0, "0" & Math.Abs(Decimal.Parse(rsA("tb1_N0C010"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rsA("tb1_N0C010"))).ToString("000000000000")) 'B3
                        '(～64歳) (男性) 健診・検診
                        dsp &= IIf(rsA("tb1_N0C011") >= 0, "0" & Math.Abs(Decimal.Parse(rsA("tb1_N0C011"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rsA("tb1_N0C011"))).ToString("000000000000")) 'B4_1
                        '(～64歳) (女性) 健診・検診
                        dsp &= IIf(rsA("tb1_N0C012") >= 0, "0" & Math.Abs(Decimal.Parse(rsA("tb1_N0C012"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rsA("tb1_N0C012"))).ToString("000000000000")) 'B4_2
                        '(65歳～74歳) (男性) 健診・検診
                        dsp &= IIf(rsA("tb1_N0C013") >= 0, "0" & Math.Abs(Decimal.Parse(rsA("tb1_N0C013"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rsA("tb1_N0C013"))).ToString("000000000000")) 'B4_3
                        '(65歳～74歳) (女性) 健診・検診
                        dsp &= IIf(rsA("tb1_N0C014") >= 0, "0" & Math.Abs(Decimal.Parse(rsA("tb1_N0C014"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rsA("tb1_N0C014"))).ToString("000000000000")) 'B4_4
                        '特定健康診査実施率
                        dsp &= IIf(rsA("tb1_N0C015") >= 0, "0" & Math.Abs(Decimal.Parse(rsA("tb1_N0C015"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rsA("tb1_N0C015"))).ToString("000000000000")) 'B_rate
                        '************************************************************************************
                        If (per = #12:00:00 AM#) Then
                            ' keys1 holds the TUKI year when TUKI is present, otherwise the NENDO
                            ' year. For example, NENDO 2020-04-01 with a null TUKI gives "2020".
                            keys1(DCNT) = strPER.ToString("yyyy")
                        Else
                            keys1(DCNT) = per.ToString("yyyy")
                        End If
                        ''集計データ
                        keys2(DCNT) = IIf(rsA("tb1_HCD") = 0, "131", IIf(rsA("tb1_HCD") = 999, "132", IIf(rsA("tb1_HCD") = 888, "133", "231")))
                        ' keys3 and keys4 repeat the padded prefecture and insurer fields from the
                        ' record header. keys5 repeats the record's "01" field.
                        keys3(DCNT) = Integer.Parse(rsA("tb1_TCD")).ToString("00").ToString
                        keys4(DCNT) = Integer.Parse(HCD).ToString("000").ToString
                        keys5(DCNT) = "01"
                        '------------------------------------------------
                        ary(DCNT) = dsp 'データセットに追加
                    End While
                End If
            Catch ex As Exception
                ' The original exception is kept as InnerException, and only the message gains the
                ' method-name prefix.
                Throw New Exception("DNCOS01 " & ex.Message, ex)
            Finally
                ' Runs on both success and failure, so the reader is closed even when a row throws
                ' partway through the loop. Rows appended before the failure stay in the arrays.
                If rsA IsNot Nothing Then rsA.Dispose()
            End Try
            ' Reached only when the Try block finished without an exception.
            ret = True
            Return ret
        End Function
#End Region
    End Class
End Namespace
