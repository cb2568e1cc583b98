' Builds fixed-width output records from NENE3 rows for one year range and prefecture, and appends
' each record and its key values to the arrays ary and keys1–keys5 at index DCNT. DNE3OS07 builds
' a filtered query and reads each returned row. For each row it looks up the old insurer number
' and the DIV value through Refer, then zero-fills or pads each field to a fixed width. DNE3OS07数値
' checks the prefecture and insurer codes as integers before they go into the SQL text. DCNT and
' the arrays are not declared here, so each call appends after entries already present.
Imports System.Data.Odbc
Imports System.Web.HttpContext
Imports System.Math

Namespace KLTAN13
Partial Public Class FPDCLASSnH30
    ''' <summary>
    ''' Returns True once every row has been added; any failure is rethrown rather than returned as
    ''' False.
    ''' </summary>
    Public Function DNE3OS07(
ByVal g開始年度 As String,
ByVal g終了年度 As String,
ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String
) As Boolean
        Dim myReader As System.Data.Odbc.OdbcDataReader = Nothing
        Dim sqlと As String = ""
        Dim s改頁 As String = ""
        sqlと = "select "
        sqlと += " tb1.NENDO as tb1_NENDO"
        sqlと += ",tb1.TCD as tb1_TCD"
        sqlと += ",tb1.HCD as tb1_HCD"
        sqlと += ",tb1.N0R102 as tb1_N0R102"
        sqlと += ",tb1.N0R103 as tb1_N0R103"
        sqlと += ",tb1.N0R104 as tb1_N0R104"
        sqlと += ",tb1.N0R105 as tb1_N0R105"
        sqlと += ",tb1.TUKI As tb1_TUKI"
        sqlと += " from NENE3 as tb1 "
        ' An empty insurer code selects every insurer of the prefecture except HCD 901–914;
        ' otherwise the query is narrowed to one HCD. Both branches require a 保険者マスタ row and N_FPD
        ' = 1 in 報告マスタ.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Year strings are quoted with single quotes doubled. Codes go through DNE3OS07数値,
            ' which throws before the query runs if the input is not an integer.
            sqlと += " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'   and   tb1.TCD=" & DNE3OS07数値(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " and   " _
                    & "EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                    & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " _
                    & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            sqlと += " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'   and   tb1.TCD=" & DNE3OS07数値(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & "   and   tb1.HCD=" & DNE3OS07数値(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and   " _
                    & "EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                    & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " _
                    & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DNE3OS07 = False
        Try
            myReader = db.ExecuteSql2(sqlと, -1)
            If (myReader.HasRows = True) Then
                While (myReader.Read = True)
                    Dim k如開始 As Date = New Date
                    ' A null TUKI leaves k如開始 at the default Date, which is tested further down.
                    If Not (IsDBNull(myReader("tb1_TUKI"))) Then
                        k如開始 = CDate(myReader("tb1_TUKI"))
                    End If
                    Dim k措置 As Date = CDate(myReader("tb1_NENDO"))

                    Dim s旧保険者番号 As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & myReader("tb1_TCD") & " and " & "HCD=" & myReader("tb1_HCD"))
                    ' An OLDHCD of "0" counts as no old number, so the current HCD is used
                    ' instead. For example, OLDHCD "0" with HCD 12 gives "012" in the record.
                    If (s旧保険者番号 = "0") Then
                        s旧保険者番号 = ""
                    End If
                    Dim ss旧保険者番号 As String = IIf(s旧保険者番号 <> "", s旧保険者番号, myReader("tb1_HCD"))

                    ' DCNT is raised before resizing, so the new record lands at the new upper
                    ' bound; keys0 grows but is never assigned here.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    s改頁 = ""

                    ' Takes two characters at index 5 of the GetWareki result; a shorter result
                    ' throws and is wrapped at the Catch.
                    s改頁 += GetWareki(myReader("tb1_NENDO")).Substring(5, 2)
                    s改頁 += "0000"
                    s改頁 += Integer.Parse(myReader("tb1_TCD")).ToString("00").ToString()
                    s改頁 += Integer.Parse(ss旧保険者番号).ToString("000").ToString()
                    s改頁 += "E3"
                    s改頁 += "07"
                    s改頁 += "2"
                    ' Uses today's date, so the same data gives different records on different
                    ' days.
                    s改頁 += DateTime.Today.ToString("yyMMdd").ToString()
                    s改頁 += "0000"

                    Dim s県事業 As String = "0"
                    Dim i県事業 As Double = Refer("保険者マスタ", "DIV", "TCD=" & myReader("tb1_TCD") & " And " & "HCD" & "=" & myReader("tb1_HCD")) + CDbl(0)
                    ' IIf evaluates both branches, so the DIV lookup runs for every row. HCD 0,
                    ' 888 and 999 write "0"; other codes write DIV rounded to a whole number.
                    s改頁 &= IIf(myReader("tb1_HCD") = 0 Or myReader("tb1_HCD") = 888 Or myReader("tb1_HCD") = 999, s県事業, i県事業.ToString("0").ToString())

                    ' Together these three lines add 13 + 13 + 8 = 34 blanks.
                    s改頁 += "             "
                    s改頁 += "             "
                    s改頁 += "        "

                    s改頁 += "0000000000000" 'セ一部負担金（前期繰越分）
                    s改頁 += "0000000000000" 'セ二部負担金（前期繰越分）
                    s改頁 += "0000000000000" 'セ三部負担金（前期繰越分）
                    s改頁 += "0000000000000" '訪問看護療養費
                    s改頁 += "0000000000000" '費用額計
                    s改頁 += "0000000000000" 'コルセット代
                    s改頁 += "0000000000000" '拘縮等運動機能回復訓練等費
                    s改頁 += "0000000000000" '食事療養費
                    s改頁 += "0000000000000" '生活療養費
                    s改頁 += "0000000000000" '移送等費用額
                    s改頁 += "0000000000000" '療養費保険外負担額

                    ' Each amount field is a sign character followed by a 12-digit magnitude. For
                    ' example, -1500 gives "-000000001500" and 250 gives "0000000000250"; a
                    ' magnitude over 12 digits widens the field.
                    s改頁 &= IIf(myReader("tb1_N0R102") >= 0, "0" & Abs(Decimal.Parse(myReader("tb1_N0R102"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(myReader("tb1_N0R102"))).ToString("000000000000")) 'セ一部負担金還付金
                    s改頁 &= IIf(myReader("tb1_N0R103") >= 0, "0" & Abs(Decimal.Parse(myReader("tb1_N0R103"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(myReader("tb1_N0R103"))).ToString("000000000000")) 'セ二部負担金還付金
                    s改頁 &= IIf(myReader("tb1_N0R104") >= 0, "0" & Abs(Decimal.Parse(myReader("tb1_N0R104"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(myReader("tb1_N0R104"))).ToString("000000000000")) 'セ三部負担金還付金
                    s改頁 &= IIf(myReader("tb1_N0R105") >= 0, "0" & Abs(Decimal.Parse(myReader("tb1_N0R105"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(myReader("tb1_N0R105"))).ToString("000000000000")) 'セ高額療養費
                    ' keys1 takes the year from TUKI when present, otherwise from NENDO. For
                    ' example, a null TUKI with NENDO 2020-04-01 gives "2020".
                    If k如開始 = CDate(Nothing) Then
                        keys1(DCNT) = k措置.ToString("yyyy") '年度
                    Else
                        keys1(DCNT) = k如開始.ToString("yyyy") '年度
                    End If
                    keys2(DCNT) = "253"
                    keys3(DCNT) = Integer.Parse(myReader("tb1_TCD")).ToString("00").ToString '都道府県
                    keys4(DCNT) = Integer.Parse(ss旧保険者番号).ToString("000").ToString '制度
                    keys5(DCNT) = "07"

                    ary(DCNT) = s改頁
                End While
            End If
        Catch ex As Exception
            ' Prefixes the method name and keeps the original exception as the inner one.
            Throw New Exception("DNE3OS07 " + ex.Message, ex)
        Finally
            ' Disposes the reader whether reading finished or threw.
            If myReader IsNot Nothing Then
                myReader.Dispose()
            End If
        End Try

        DNE3OS07 = True
    End Function

    Private Shared Function DNE3OS07数値(ByVal s値 As String) As String
        Dim n値 As Long
        ' Accepts surrounding blanks and a sign under the invariant culture. For example, " 013"
        ' returns "13", while "13x" throws ArgumentException.
        If Not Long.TryParse(s値, Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture, n値) Then
            Throw New ArgumentException("DNE3OS07 数値ではありません: " & s値)
        End If
        Return n値.ToString(Globalization.CultureInfo.InvariantCulture)
    End Function

End Class
End Namespace
