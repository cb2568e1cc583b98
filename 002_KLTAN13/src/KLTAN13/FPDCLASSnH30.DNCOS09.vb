' Exports yearly cumulative NEN figures as fixed-width text records. DNCOS09 selects NENC0 rows
' for a year range and prefecture, and optionally one insurer number. Each row becomes one record
' string, which is appended to the class-level array ary together with sort keys in keys1 to
' keys5, all at the index given by the shared counter DCNT. Callers that run this after other
' report builders continue the same arrays. The two helpers make the caller's values safe to
' splice into the SQL text.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

#Region "DNCOS09 年度累計 NEN データ"
    ''' <summary>
    ''' DNCOS09 年度累計 NEN データ
    ''' </summary>
    ''' <param name="g開始年度"></param>
    ''' <param name="g終了年度"></param>
    ''' <param name="gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ"></param>
    ''' <param name="gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DNCOS09(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' The reader is disposed in the Finally block, so it is released whether or not the loop
        ' throws.
        Dim dr1 As OdbcDataReader = Nothing

        Dim sSQL As String = ""
        Dim wSQL As String = ""

        'ﾌｨｰﾙﾄﾞ設定
        sSQL = "select "
        sSQL &= " tb1.NENDO as tb1_NENDO"
        sSQL &= ",tb1.TCD as tb1_TCD"
        sSQL &= ",tb1.HCD as tb1_HCD"
        sSQL &= ",tb1.N0C121 as tb1_N0C121"
        sSQL &= ",tb1.N0C122 as tb1_N0C122"
        sSQL &= ",tb1.N0C123 as tb1_N0C123"
        sSQL &= ",tb1.N0C124 as tb1_N0C124"
        sSQL &= ",tb1.N0C125 as tb1_N0C125"
        sSQL &= ",tb1.N0C126 as tb1_N0C126"
        sSQL &= ",tb1.N0C127 as tb1_N0C127"
        sSQL &= ",tb1.N0C128 as tb1_N0C128"
        sSQL &= ",tb1.N0C129 as tb1_N0C129"
        sSQL &= ",tb1.N0C130 as tb1_N0C130"
        sSQL &= ",tb1.N0C131 as tb1_N0C131"
        sSQL &= ",tb1.N0C132 as tb1_N0C132"
        sSQL &= ",tb1.N0C133 as tb1_N0C133"
        sSQL &= ",tb1.N0C134 as tb1_N0C134"
        sSQL &= ",tb1.N0C135 as tb1_N0C135"
        sSQL &= ",tb1.TUKI As tb1_TUKI"

        sSQL &= " from NENC0 as tb1 "

        ' An empty insurer number selects every insurer in the prefecture; otherwise the query
        ' also matches tb1.HCD. Both branches keep only rows whose insurer exists in 保険者マスタ and
        ' whose 報告マスタ N_FPD is 1, and both exclude HCD 901 to 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sSQL &= " where " &
                 " tb1.NENDO between '" & DNCOS09SqlText(g開始年度) & "' and '" & DNCOS09SqlText(g終了年度) & "'  " &
                     " and " &
                     "  tb1.TCD=" & DNCOS09SqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            sSQL &= " where " &
                 " tb1.NENDO between '" & DNCOS09SqlText(g開始年度) & "' and '" & DNCOS09SqlText(g終了年度) & "'  " &
                     " and " &
                     "  tb1.TCD=" & DNCOS09SqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & "   and   tb1.HCD=" & DNCOS09SqlNumber(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' This False is never returned: a failure surfaces as the rethrown exception, and a normal
        ' run returns True even when no rows match.
        DNCOS09 = False

        Try

            '実行
            dr1 = db.ExecuteSql2(sSQL, -1)

            If dr1.HasRows = True Then
                While dr1.Read = True
                    ' When TUKI is DBNull, dtTuki keeps the default DateTime, and the keys1 step
                    ' tests for that value.
                    Dim dtTuki As DateTime = Nothing
                    If Not IsDBNull(dr1.Item("tb1_TUKI")) Then
                        dtTuki = dr1.Item("tb1_TUKI")
                    End If

                    Dim dtNendo As DateTime = dr1.Item("tb1_NENDO")

                    ' An OLDHCD value of "0" counts as none, so gHcd9 falls back to the row's own
                    ' HCD.
                    Dim w保険者番号 As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr1.Item("tb1_TCD") & " and " & "HCD=" & dr1.Item("tb1_HCD"))
                    If w保険者番号 = "0" Then w保険者番号 = ""
                    Dim gHcd9 As String = IIf(w保険者番号 <> "", w保険者番号, dr1.Item("tb1_HCD"))

                    ' DCNT is incremented before the arrays grow, so each record takes a new top
                    ' index. ReDim Preserve keeps earlier entries, and all seven arrays stay the
                    ' same length so one index lines them up.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    '基本 2行目
                    wSQL = ""
                    ' Takes two characters of the GetWareki text, starting at position 5.
                    wSQL &= GetWareki(dr1.Item("tb1_NENDO")).Substring(5, 2)  '1-2 情報域
                    wSQL &= "0000"         '3-6 保険接頭域

                    ' Pads to two digits, so a TCD of 1 becomes "01". The insurer number is padded
                    ' to three digits, so 7 becomes "007".
                    wSQL &= Integer.Parse(dr1.Item("tb1_TCD")).ToString("00").ToString   '7-8   都道府県番号

                    wSQL &= Integer.Parse(gHcd9).ToString("000").ToString  '9-11  保険者番号

                    wSQL &= "C "   '12   レコードコード

                    wSQL &= "09"   '13-14 報告書種別番号
                    wSQL &= "2"    '15   年度月区分
                    ' Uses the run date, not data from the row, so the same data exported on
                    ' different days gives different records.
                    wSQL &= Date.Today.ToString("yyMMdd").ToString  '16-21 作成年月日
                    wSQL &= "0000"         '22-25 作成者番号

                    '26 保険者退職被保険者ﾌﾗｸﾞ
                    wSQL &= IIf(dr1.Item("tb1_HCD") = 0 Or dr1.Item("tb1_HCD") = 888 Or dr1.Item("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & dr1.Item("tb1_TCD") & " And " & "HCD" & "=" & dr1.Item("tb1_HCD")) + 0).ToString("0").ToString)

                    wSQL &= "             "        '47-59 予備 null<ワーク>
                    wSQL &= "             "        '60-72 予備 null<ワーク>
                    wSQL &= "        "        '73-80 検算項目

                    ' Each amount field is 13 characters: a sign character ("0" or "-") followed
                    ' by the absolute value padded to 12 digits. For example, -1234 becomes
                    ' "-000000001234" and 500 becomes "0000000000500". Because yyyyMMdd text sorts
                    ' in date order, only NENDO dates up to 20010101 emit the real values. Later
                    ' years write thirteen zeros for all fifteen columns.
                    wSQL &= If(dtNendo.ToString("yyyyMMdd") <= "20010101", IIf(dr1.Item("tb1_N0C121") >= 0, "0" & Math.Abs(Decimal.Parse(dr1.Item("tb1_N0C121"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1.Item("tb1_N0C121"))).ToString("000000000000")), "0000000000000")  '1 保険外併用療養費(評価療養)
                    wSQL &= If(dtNendo.ToString("yyyyMMdd") <= "20010101", IIf(dr1.Item("tb1_N0C122") >= 0, "0" & Math.Abs(Decimal.Parse(dr1.Item("tb1_N0C122"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1.Item("tb1_N0C122"))).ToString("000000000000")), "0000000000000")  '2 保険外併用療養費(選定療養)
                    wSQL &= If(dtNendo.ToString("yyyyMMdd") <= "20010101", IIf(dr1.Item("tb1_N0C123") >= 0, "0" & Math.Abs(Decimal.Parse(dr1.Item("tb1_N0C123"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1.Item("tb1_N0C123"))).ToString("000000000000")), "0000000000000")  '3 療養費 海外療養費
                    wSQL &= If(dtNendo.ToString("yyyyMMdd") <= "20010101", IIf(dr1.Item("tb1_N0C124") >= 0, "0" & Math.Abs(Decimal.Parse(dr1.Item("tb1_N0C124"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1.Item("tb1_N0C124"))).ToString("000000000000")), "0000000000000")  '4 療養費 移送費
                    wSQL &= If(dtNendo.ToString("yyyyMMdd") <= "20010101", IIf(dr1.Item("tb1_N0C125") >= 0, "0" & Math.Abs(Decimal.Parse(dr1.Item("tb1_N0C125"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1.Item("tb1_N0C125"))).ToString("000000000000")), "0000000000000")  '5 保険給付はり･きゅう
                    wSQL &= If(dtNendo.ToString("yyyyMMdd") <= "20010101", IIf(dr1.Item("tb1_N0C126") >= 0, "0" & Math.Abs(Decimal.Parse(dr1.Item("tb1_N0C126"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1.Item("tb1_N0C126"))).ToString("000000000000")), "0000000000000")  '6 療養費立替療養費
                    wSQL &= If(dtNendo.ToString("yyyyMMdd") <= "20010101", IIf(dr1.Item("tb1_N0C127") >= 0, "0" & Math.Abs(Decimal.Parse(dr1.Item("tb1_N0C127"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1.Item("tb1_N0C127"))).ToString("000000000000")), "0000000000000")  '7 療養費立替
                    wSQL &= If(dtNendo.ToString("yyyyMMdd") <= "20010101", IIf(dr1.Item("tb1_N0C128") >= 0, "0" & Math.Abs(Decimal.Parse(dr1.Item("tb1_N0C128"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1.Item("tb1_N0C128"))).ToString("000000000000")), "0000000000000")  '8 療養費立替移送
                    wSQL &= If(dtNendo.ToString("yyyyMMdd") <= "20010101", IIf(dr1.Item("tb1_N0C129") >= 0, "0" & Math.Abs(Decimal.Parse(dr1.Item("tb1_N0C129"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1.Item("tb1_N0C129"))).ToString("000000000000")), "0000000000000")  '9 療養費立替はり･きゅう
                    wSQL &= If(dtNendo.ToString("yyyyMMdd") <= "20010101", IIf(dr1.Item("tb1_N0C130") >= 0, "0" & Math.Abs(Decimal.Parse(dr1.Item("tb1_N0C130"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1.Item("tb1_N0C130"))).ToString("000000000000")), "0000000000000")  '10被扶養者療養費
                    wSQL &= If(dtNendo.ToString("yyyyMMdd") <= "20010101", IIf(dr1.Item("tb1_N0C131") >= 0, "0" & Math.Abs(Decimal.Parse(dr1.Item("tb1_N0C131"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1.Item("tb1_N0C131"))).ToString("000000000000")), "0000000000000")  '11訪問看護療養費
                    wSQL &= If(dtNendo.ToString("yyyyMMdd") <= "20010101", IIf(dr1.Item("tb1_N0C132") >= 0, "0" & Math.Abs(Decimal.Parse(dr1.Item("tb1_N0C132"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1.Item("tb1_N0C132"))).ToString("000000000000")), "0000000000000")  '12移送費（本人）
                    wSQL &= If(dtNendo.ToString("yyyyMMdd") <= "20010101", IIf(dr1.Item("tb1_N0C133") >= 0, "0" & Math.Abs(Decimal.Parse(dr1.Item("tb1_N0C133"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1.Item("tb1_N0C133"))).ToString("000000000000")), "0000000000000")  '13移送費（被扶養者）
                    wSQL &= If(dtNendo.ToString("yyyyMMdd") <= "20010101", IIf(dr1.Item("tb1_N0C134") >= 0, "0" & Math.Abs(Decimal.Parse(dr1.Item("tb1_N0C134"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1.Item("tb1_N0C134"))).ToString("000000000000")), "0000000000000")  '14傷病手当金
                    wSQL &= If(dtNendo.ToString("yyyyMMdd") <= "20010101", IIf(dr1.Item("tb1_N0C135") >= 0, "0" & Math.Abs(Decimal.Parse(dr1.Item("tb1_N0C135"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1.Item("tb1_N0C135"))).ToString("000000000000")), "0000000000000")  '15出産育児一時金

                    ' The key year comes from TUKI when it is present, and from NENDO otherwise.
                    If dtTuki = Nothing Then
                        keys1(DCNT) = dtNendo.ToString("yyyy")
                    Else
                        keys1(DCNT) = dtTuki.ToString("yyyy")
                    End If

                    ' Maps HCD 0 to "131", 999 to "132", 888 to "133", and every other HCD to
                    ' "231".
                    keys2(DCNT) = IIf(dr1.Item("tb1_HCD") = 0, "131", IIf(dr1.Item("tb1_HCD") = 999, "132", IIf(dr1.Item("tb1_HCD") = 888, "133", "231")))
                    keys3(DCNT) = Integer.Parse(dr1.Item("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(gHcd9).ToString("000").ToString
                    keys5(DCNT) = "09"

                    ' The record is stored only after all its keys are set, so ary and keys1 to
                    ' keys5 match at index DCNT.
                    ary(DCNT) = wSQL

                End While
            End If

        Catch ex As Exception
            ' The message is prefixed with the function name, and the original exception is kept
            ' as InnerException.
            Throw New Exception("DNCOS09 " & ex.Message, ex)
        Finally
            If dr1 IsNot Nothing Then dr1.Dispose()
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Doubles each single quote so the value stays inside its quoted SQL literal. Nothing becomes
    ''' an empty string, so O'K becomes O''K.
    ''' </summary>
    Private Shared Function DNCOS09SqlText(ByVal value As String) As String
        Return If(value, "").Replace("'", "''")
    End Function

    ''' <summary>
    ''' Parsing as Long means only a number reaches the SQL, and leading zeros are dropped ("007"
    ''' gives "7"). An empty or non-numeric value throws before any query runs.
    ''' </summary>
    Private Shared Function DNCOS09SqlNumber(ByVal value As String) As String
        Return Long.Parse(value).ToString()
    End Function
#End Region

End Class
End Namespace
