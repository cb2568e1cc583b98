' Reads NENF0 rows for a year range and one prefecture, optionally narrowed to one insurer, and
' turns each row into a fixed-width text record. The SQL text is built first, run through
' db.ExecuteSql2, and the reader is walked row by row. For each row, Refer supplies the master
' values that pick the printed insurer number and one flag digit. Each record is appended to the
' class-level arrays ary and keys1–keys5 at index DCNT. Because DCNT and the arrays live outside
' the method, repeated calls keep appending after whatever the caller left there.
Option Strict Off
Option Explicit On
Imports System.Data.Odbc
'
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ' 配列定義
    '
    '
    '--------------------------------------------------------------------
    Public Function DNFOS01(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        '--------------------------------------------------------------------
        ' FPD（DB->RCP) NHﾌｧｲﾙ
        '--------------------------------------------------------------------
        DNFOS01 = False
        Dim ado_rs As OdbcDataReader
        Dim buf As String
        Dim w_srart As String
        Dim w_end As String

        ' Holds the row's TUKI date, or Nothing when that column is null; it decides which year
        ' goes into keys1.
        Dim W_TUKI As DateTime
        Dim W_NENDO As DateTime

        '
        Dim SV保険者番号 As String
        ' The insurer number that is printed: the old number from the master when one exists,
        ' otherwise the row's own HCD.
        Dim OUT保険者番号 As String
        Dim WK_dmy As DateTime
        '
        ado_rs = Nothing
        '
        buf = ""
        w_srart = ""
        w_end = ""
        ' Columns are later read by alias, not by position, so the order of this select list does
        ' not affect the output.
        buf = "select "
        buf = buf & " tb1.NENDO as tb1_NENDO"
        buf = buf & ",tb1.TCD as tb1_TCD"
        buf = buf & ",tb1.HCD as tb1_HCD"
        buf = buf & ",tb1.N0F001 as tb1_N0F001"
        buf = buf & ",tb1.N0F002 as tb1_N0F002"
        buf = buf & ",tb1.N0F003 as tb1_N0F003"
        buf = buf & ",tb1.N0F004 as tb1_N0F004"
        buf = buf & ",tb1.N0F005 as tb1_N0F005"
        buf = buf & ",tb1.N0F006 as tb1_N0F006"
        buf = buf & ",tb1.N0F007 as tb1_N0F007"
        buf = buf & ",tb1.N0F008 as tb1_N0F008"
        buf = buf & ",tb1.N0F009 as tb1_N0F009"
        buf = buf & ",tb1.N0F010 as tb1_N0F010"
        buf = buf & ",tb1.N0F011 as tb1_N0F011"
        buf = buf & ",tb1.N0F012 as tb1_N0F012"
        buf = buf & ",tb1.N0F013 as tb1_N0F013"
        buf = buf & ",tb1.N0F014 as tb1_N0F014"
        buf = buf & ",tb1.N0F015 as tb1_N0F015"
        buf = buf & ",tb1.TUKI As tb1_TUKI"
        buf = buf & " from NENF0 as tb1 "
        '
        '保険者単位
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' With no insurer given, every insurer in the prefecture qualifies if it exists in
            ' 保険者マスタ, has N_FPD = 1 in 報告マスタ, and is not HCD 901–914. Only the year values have
            ' their quotes doubled; TCD is concatenated bare, so it must be numeric text.
            buf = buf & " where " _
                        & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" _
                        & "   and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString _
                        & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                        & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
                        & " and  " _
                        & "(tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Same filters as the other branch, with an extra equality on HCD, which is also
            ' concatenated without quotes.
            buf = buf & " where " _
                        & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" _
                        & "   and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString _
                        & "   and   tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString _
                        & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                        & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
                        & " and  " _
                        & "(tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        Try
            ado_rs = db.ExecuteSql2(buf, -1)     ' ＳＱＬの実行
            If ado_rs.HasRows = True Then
                ' Loops until Read returns False, so each row is handled exactly once.
                Do Until ado_rs.Read <> True
                    ' Reset on every row, because otherwise a null TUKI would keep the previous
                    ' row's date and give a wrong year key.
                    W_TUKI = Nothing
                    If Not IsDBNull(ado_rs("tb1_TUKI")) Then
                        W_TUKI = CDate(ado_rs("tb1_TUKI"))
                    End If
                    ' NENDO must convert to a date; if CDate fails, the Catch below rethrows the
                    ' error with the method name.
                    W_NENDO = CDate(ado_rs("tb1_NENDO"))
                    '
                    SV保険者番号 = Refer("保険者マスタ", "OLDHCD", "TCD=" & ado_rs("tb1_TCD") & " and " & "HCD=" & ado_rs("tb1_HCD"))
                    '
                    If SV保険者番号 = "0" Then
                        SV保険者番号 = ""
                    End If
                    OUT保険者番号 = IIf(SV保険者番号 <> "", SV保険者番号, ado_rs("tb1_HCD"))
                    '
                    DCNT = DCNT + 1
                    ' DCNT is raised before use, so a run that starts at 0 fills index 1 first.
                    ' All seven arrays are resized to the same bound so they stay parallel.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    '
                    '1.データ区分
                    buf = ""
                    ' Takes the two characters at index 5 of the GetWareki result; a result
                    ' shorter than seven characters throws here.
                    buf = buf & GetWareki(ado_rs("tb1_NENDO")).Substring(5, 2)
                    buf = buf & "0000"
                    ' TCD is padded to two digits (7 becomes "07") and the insurer to three (12
                    ' becomes "012"). The same padded values are reused in keys3 and keys4.
                    buf = buf & Integer.Parse(ado_rs("tb1_TCD")).ToString("00").ToString
                    buf = buf & Integer.Parse(OUT保険者番号).ToString("000").ToString
                    buf = buf & "F "
                    buf = buf & "01"
                    buf = buf & "2"
                    ' Today's date is embedded as yyMMdd, so the same data produces different
                    ' records on different run days.
                    buf = buf & DateTime.Today.ToString("yyMMdd").ToString
                    buf = buf & "0000"

                    ' HCD 0, 888 and 999 always get "0". Any other insurer gets its DIV from the
                    ' master, formatted as a single digit after "+ 0" forces a numeric value under
                    ' Option Strict Off.
                    buf = buf & IIf(ado_rs("tb1_HCD") = 0 Or ado_rs("tb1_HCD") = 888 Or ado_rs("tb1_HCD") = 999, "0", _
                                (Refer("保険者マスタ", "DIV", "TCD=" & ado_rs("tb1_TCD") & " And " & "HCD" & "=" & ado_rs("tb1_HCD")) + 0).ToString("0").ToString)

                    buf = buf & "             "
                    '
                    buf = buf & "             "
                    ' Each of the fifteen N0F amounts that follow takes 13 characters: a sign
                    ' character ("0" for zero or positive, "-" for negative) and then the absolute
                    ' value as 12 digits. For example, 45 gives "0000000000045" and −45 gives
                    ' "-000000000045". A value wider than 12 digits lengthens the record, and a
                    ' null amount fails in Decimal.Parse.
                    buf = buf & "        "
                    '1.データ区分(24)
                    'H30 
                    buf = buf & IIf(ado_rs("tb1_N0F001") >= 0, "0" & Math.Abs(Decimal.Parse(ado_rs("tb1_N0F001"))).ToString("000000000000"), _
                                          "-" & Math.Abs(Decimal.Parse(ado_rs("tb1_N0F001"))).ToString("000000000000"))
                    '2.特別療養費件数（件数）(25)
                    buf = buf & IIf(ado_rs("tb1_N0F002") >= 0, "0" & Math.Abs(Decimal.Parse(ado_rs("tb1_N0F002"))).ToString("000000000000"), _
                                          "-" & Math.Abs(Decimal.Parse(ado_rs("tb1_N0F002"))).ToString("000000000000"))
                    '3.特別療養費件数（右のウチ統合分）(26)
                    buf = buf & IIf(ado_rs("tb1_N0F003") >= 0, "0" & Math.Abs(Decimal.Parse(ado_rs("tb1_N0F003"))).ToString("000000000000"), _
                                          "-" & Math.Abs(Decimal.Parse(ado_rs("tb1_N0F003"))).ToString("000000000000"))
                    '4.訪問看護療養費件数（件数）(27)
                    buf = buf & IIf(ado_rs("tb1_N0F004") >= 0, "0" & Math.Abs(Decimal.Parse(ado_rs("tb1_N0F004"))).ToString("000000000000"), _
                                          "-" & Math.Abs(Decimal.Parse(ado_rs("tb1_N0F004"))).ToString("000000000000"))
                    '5.訪問看護療養費件数（右のウチ統合分）(28)
                    buf = buf & IIf(ado_rs("tb1_N0F005") >= 0, "0" & Math.Abs(Decimal.Parse(ado_rs("tb1_N0F005"))).ToString("000000000000"), _
                                          "-" & Math.Abs(Decimal.Parse(ado_rs("tb1_N0F005"))).ToString("000000000000"))
                    '6.歯科外件数（件数）(29)
                    buf = buf & IIf(ado_rs("tb1_N0F006") >= 0, "0" & Math.Abs(Decimal.Parse(ado_rs("tb1_N0F006"))).ToString("000000000000"), _
                                          "-" & Math.Abs(Decimal.Parse(ado_rs("tb1_N0F006"))).ToString("000000000000"))
                    '1.データ区分(30)
                    buf = buf & IIf(ado_rs("tb1_N0F007") >= 0, "0" & Math.Abs(Decimal.Parse(ado_rs("tb1_N0F007"))).ToString("000000000000"), _
                                          "-" & Math.Abs(Decimal.Parse(ado_rs("tb1_N0F007"))).ToString("000000000000"))
                    '7.歯科補綴件数（件数）(31)
                    buf = buf & IIf(ado_rs("tb1_N0F008") >= 0, "0" & Math.Abs(Decimal.Parse(ado_rs("tb1_N0F008"))).ToString("000000000000"), _
                                          "-" & Math.Abs(Decimal.Parse(ado_rs("tb1_N0F008"))).ToString("000000000000"))
                    '1.データ区分(32)
                    buf = buf & IIf(ado_rs("tb1_N0F009") >= 0, "0" & Math.Abs(Decimal.Parse(ado_rs("tb1_N0F009"))).ToString("000000000000"), _
                                          "-" & Math.Abs(Decimal.Parse(ado_rs("tb1_N0F009"))).ToString("000000000000"))
                    '1.データ区分(33)
                    buf = buf & IIf(ado_rs("tb1_N0F010") >= 0, "0" & Math.Abs(Decimal.Parse(ado_rs("tb1_N0F010"))).ToString("000000000000"), _
                                          "-" & Math.Abs(Decimal.Parse(ado_rs("tb1_N0F010"))).ToString("000000000000"))
                    '特入歯科外0F011 
                    buf = buf & IIf(ado_rs("tb1_N0F011") >= 0, "0" & Math.Abs(Decimal.Parse(ado_rs("tb1_N0F011"))).ToString("000000000000"), _
                                          "-" & Math.Abs(Decimal.Parse(ado_rs("tb1_N0F011"))).ToString("000000000000"))
                    '特入補綴0F012 
                    buf = buf & IIf(ado_rs("tb1_N0F012") >= 0, "0" & Math.Abs(Decimal.Parse(ado_rs("tb1_N0F012"))).ToString("000000000000"), _
                                          "-" & Math.Abs(Decimal.Parse(ado_rs("tb1_N0F012"))).ToString("000000000000"))
                    '1.データ区分(36)0F013
                    buf = buf & IIf(ado_rs("tb1_N0F013") >= 0, "0" & Math.Abs(Decimal.Parse(ado_rs("tb1_N0F013"))).ToString("000000000000"), _
                                          "-" & Math.Abs(Decimal.Parse(ado_rs("tb1_N0F013"))).ToString("000000000000"))
                    '1.データ区分(37)0F014
                    buf = buf & IIf(ado_rs("tb1_N0F014") >= 0, "0" & Math.Abs(Decimal.Parse(ado_rs("tb1_N0F014"))).ToString("000000000000"), _
                                          "-" & Math.Abs(Decimal.Parse(ado_rs("tb1_N0F014"))).ToString("000000000000"))
                    '1.データ区分(38)0F015
                    buf = buf & IIf(ado_rs("tb1_N0F015") >= 0, "0" & Math.Abs(Decimal.Parse(ado_rs("tb1_N0F015"))).ToString("000000000000"), _
                                          "-" & Math.Abs(Decimal.Parse(ado_rs("tb1_N0F015"))).ToString("000000000000"))
                    '
                    If W_TUKI = Nothing Then
                        ' The year key comes from NENDO only when TUKI is null; otherwise it comes
                        ' from TUKI.
                        keys1(DCNT) = W_NENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = W_TUKI.ToString("yyyy")
                    End If
                    '
                    keys2(DCNT) = IIf(ado_rs("tb1_HCD") = 0, "161", _
                                    IIf(ado_rs("tb1_HCD") = 999, "162", _
                                    IIf(ado_rs("tb1_HCD") = 888, "163", "261")))

                    ' keys2, set just above, maps HCD 0 to "161", 999 to "162", 888 to "163" and
                    ' every other insurer to "261".
                    keys3(DCNT) = Integer.Parse(ado_rs("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(OUT保険者番号).ToString("000").ToString
                    ' Matches the constant "01" written into the record text.
                    keys5(DCNT) = "01"
                    '
                    ary(DCNT) = buf
                Loop
            End If
        Catch ex As Exception
            ' Wraps the error with the method name and keeps the original as the inner exception,
            ' so the caller sees which export failed.
            Throw New Exception("DNFOS01 " + ex.Message, ex)
        Finally
            ' Runs on both success and failure, so the reader is disposed even when a row throws
            ' partway through the loop.
            If ado_rs IsNot Nothing Then ado_rs.Dispose()
        End Try

        ' Reached only when no exception occurred, so the function either returns True or throws;
        ' the early False is never returned.
        DNFOS01 = True
    End Function
End Class
'
End Namespace
