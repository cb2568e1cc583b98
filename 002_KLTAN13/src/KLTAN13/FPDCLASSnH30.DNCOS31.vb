' Reads yearly amounts for one prefecture, and optionally one insurer, from NENC02 joined to
' NENC03, then appends one fixed-width text record per row to the class's shared arrays. The query
' text is built first and run through db.ExecuteSql2. Each row becomes a record string in ary,
' with matching sort keys in keys1 through keys5 at the same index. DCNT is the shared counter:
' each row raises it by one and every array is resized to it, so records from earlier calls stay
' in place and new ones follow them.
Imports System.Data.Odbc
Imports System.Data.SqlClient

Namespace KLTAN13
Partial Public Class FPDCLASSnH30
    '
    ' 2020年度・科目番号　変換
    '  V2024対応
    '
    Public Function DNCOS31(g開始年度 As String, g終了年度 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim cm As OdbcCommand = Nothing
        Dim cn As OdbcConnection = Nothing
        ' The reader is disposed in the Finally block, whether the loop finishes or throws.
        Dim s As OdbcDataReader = Nothing
        Dim SQL1 As String = ""
        ' B collects one record per row and is reset before each row is built.
        Dim B As String = ""
        Dim DC_div As String


        ' **********************************************************
        ' 
        '　関　数　：　保健／国保連合会収入特定健診保健指導明細表
        '
        '   引  数　：
        '
        '    gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ           : 都道府県番号
        '    gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ             : 広域連合番号
        '
        ' **********************************************************

        SQL1 = "select "
        ' Each column gets its table alias as a prefix, so rows are read later as tb1_ and tb2_
        ' names; N0C451 to N0C461 come from NENC02 and N0C462 to N0C465 from NENC03.
        SQL1 &= " tb1.NENDO as tb1_NENDO"
        SQL1 &= ",tb1.TCD as tb1_TCD"
        SQL1 &= ",tb1.HCD as tb1_HCD"
        SQL1 &= ",tb1.N0C451 as tb1_N0C451"
        SQL1 &= ",tb1.N0C452 as tb1_N0C452"
        SQL1 &= ",tb1.N0C453 as tb1_N0C453"
        SQL1 &= ",tb1.N0C454 as tb1_N0C454"
        SQL1 &= ",tb1.N0C455 as tb1_N0C455"
        SQL1 &= ",tb1.N0C456 as tb1_N0C456"
        SQL1 &= ",tb1.N0C457 as tb1_N0C457"
        SQL1 &= ",tb1.N0C458 as tb1_N0C458"
        SQL1 &= ",tb1.N0C459 as tb1_N0C459"
        SQL1 &= ",tb1.N0C460 as tb1_N0C460"
        SQL1 &= ",tb1.N0C461 as tb1_N0C461"
        SQL1 &= ",tb2.N0C462 as tb2_N0C462"
        SQL1 &= ",tb2.N0C463 as tb2_N0C463"
        SQL1 &= ",tb2.N0C464 as tb2_N0C464"
        SQL1 &= ",tb2.N0C465 as tb2_N0C465"
        SQL1 &= ",tb1.TUKI As tb1_TUKI"
        SQL1 &= " from NENC02 as tb1 "
        ' Because of the inner join, a row appears only when both tables hold the same prefecture,
        ' insurer and year.
        SQL1 &= " inner join NENC03 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.NENDO =  tb2.NENDO"
        ' An empty insurer number selects every insurer of the prefecture; otherwise the extra HCD
        ' condition narrows it to one, and all other conditions are the same in both branches.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL1 &= " where "
            ' The year bounds go in as quoted literals with single quotes doubled, so a quote in
            ' the input cannot end the literal.
            SQL1 &= " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' "
            SQL1 &= "  and  "
            ' CLng runs before the Try block, so a non-numeric prefecture number raises a
            ' conversion error without the "DNCOS31" prefix; leading zeros drop out, e.g. "08"
            ' becomes 8.
            SQL1 &= " tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & ""
            SQL1 &= " and  "
            SQL1 &= " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            SQL1 &= " and  "
            ' Only insurers whose 報告マスタ row has N_FPD equal to 1 are kept, and the EXISTS above
            ' also requires a 保険者マスタ entry.
            SQL1 &= " (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
            SQL1 &= " and "
            ' Codes 901 through 914 are left out of the result.
            SQL1 &= " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            SQL1 &= " where "
            SQL1 &= " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' "
            SQL1 &= "  and  "
            SQL1 &= " tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & ""
            SQL1 &= "   and  "
            SQL1 &= " tb1.HCD=" & CLng(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & ""
            SQL1 &= " and  "
            SQL1 &= " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            SQL1 &= " and  "
            SQL1 &= " (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
            SQL1 &= " and "
            SQL1 &= " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' This becomes True only after the loop completes; a failure leaves through the rethrow,
        ' so the caller gets either True or an exception.
        DNCOS31 = False
        Try

            s = db.ExecuteSql2(SQL1, -1)

            ' With no rows, DCNT and the arrays stay unchanged and the function still returns
            ' True.
            If s.HasRows = True Then
                Do While s.Read
                    ' When TUKI is null, wTUKI keeps the default Date, which the year-key test
                    ' below relies on.
                    Dim wTUKI As Date = Nothing
                    If Not IsDBNull(s("tb1_TUKI")) Then
                        wTUKI = CDate(s("tb1_TUKI"))
                    End If
                    '2023ID34 報告書提出年度のバグ修正
                    Dim wDate As Date = CDate(s("tb1_NENDO"))
                    '
                    'V8.0.0
                    '
                    DC_div = Refer("保険者マスタ", "OLDHCD", "TCD=" & s("tb1_TCD") & " and " & "HCD=" & s("tb1_HCD"))
                    ' An OLDHCD of "0" counts as no old number, so the row's own HCD is used; an
                    ' OLDHCD of 45 gives "045" both in the record and in keys4.
                    If (DC_div = "0") Then
                        DC_div = ""
                    End If
                    DC_div = IIf(DC_div <> "", DC_div, s("tb1_HCD"))

                    ' Incrementing first makes DCNT the index of the new element, and resizing all
                    ' arrays together keeps one index tying a record to its keys.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    B = ""
                    ' The record begins with two characters taken from index 5 of the GetWareki
                    ' result, then "0000", the two-digit prefecture and the three-digit insurer;
                    ' TCD 8 with DC_div 12 gives "08012" after the zeros.
                    B &= GetWareki(s("tb1_NENDO")).Substring(5, 2)
                    B &= "0000"
                    B &= Integer.Parse(s("tb1_TCD")).ToString("00").ToString
                    '2023ID34 報告書提出年度のバグ修正
                    B &= Integer.Parse(DC_div).ToString("000").ToString
                    ' These literals are the same for every record this function builds.
                    B &= "C "
                    '
                    '科目分類'V2013.1対応
                    '2014年度決算対応(H26.6.2)
                    '
                    B &= "31"
                    '
                    'V2013.1対応
                    '
                    B &= "2"
                    ' The creation date comes from today's system date, so the same data gives
                    ' different records on different days.
                    B &= DateTime.Today.ToString("yyMMdd").ToString            ' 作成日付
                    B &= "0000"
                    '委託者の合計行は'0'、それ以外は保険者マスタの区分
                    B &= IIf(s("tb1_HCD") = 0 Or s("tb1_HCD") = 888 Or s("tb1_HCD") = 999, "0", (CDbl(Refer("保険者マスタ", "DIV", "TCD=" & s("tb1_TCD") & " And " & "HCD" & "=" & s("tb1_HCD"))) + 0).ToString("0").ToString)
                    ' These 13, 13 and 8 spaces keep the amount fields at fixed positions.
                    B &= "             "                  '委託者名
                    B &= "             "                  '受託者名
                    B &= "        "                       '余白

                    'V2016.1
                    '金額出力
                    'V2017.1 
                    'V2017.01.00
                    B &= IIf(s("tb1_N0C451") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s("tb1_N0C451") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(s("tb1_N0C451") + 0)).ToString("000000000000"))
                    B &= IIf(s("tb1_N0C452") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s("tb1_N0C452") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(s("tb1_N0C452") + 0)).ToString("000000000000"))
                    B &= IIf(s("tb1_N0C453") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s("tb1_N0C453") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(s("tb1_N0C453") + 0)).ToString("000000000000"))
                    B &= IIf(s("tb1_N0C454") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s("tb1_N0C454") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(s("tb1_N0C454") + 0)).ToString("000000000000"))
                    B &= IIf(s("tb1_N0C455") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s("tb1_N0C455") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(s("tb1_N0C455") + 0)).ToString("000000000000"))
                    B &= IIf(s("tb1_N0C456") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s("tb1_N0C456") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(s("tb1_N0C456") + 0)).ToString("000000000000"))
                    B &= IIf(s("tb1_N0C457") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s("tb1_N0C457") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(s("tb1_N0C457") + 0)).ToString("000000000000"))
                    B &= IIf(s("tb1_N0C458") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s("tb1_N0C458") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(s("tb1_N0C458") + 0)).ToString("000000000000"))
                    B &= IIf(s("tb1_N0C459") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s("tb1_N0C459") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(s("tb1_N0C459") + 0)).ToString("000000000000"))
                    B &= IIf(s("tb1_N0C460") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s("tb1_N0C460") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(s("tb1_N0C460") + 0)).ToString("000000000000"))
                    B &= IIf(s("tb1_N0C461") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s("tb1_N0C461") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(s("tb1_N0C461") + 0)).ToString("000000000000"))
                    B &= IIf(s("tb2_N0C462") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s("tb2_N0C462") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(s("tb2_N0C462") + 0)).ToString("000000000000"))
                    B &= IIf(s("tb2_N0C463") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s("tb2_N0C463") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(s("tb2_N0C463") + 0)).ToString("000000000000"))
                    B &= IIf(s("tb2_N0C464") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s("tb2_N0C464") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(s("tb2_N0C464") + 0)).ToString("000000000000"))
                    B &= IIf(s("tb2_N0C465") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(s("tb2_N0C465") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(s("tb2_N0C465") + 0)).ToString("000000000000"))

                    '年度
                    If wTUKI = Nothing Then
                        ' wTUKI and wDate are read from each row, so every record from one
                        ' call carries its own row's year key. TUKI is used when it is not null.
                        keys1(DCNT) = wDate.ToString("yyyy")
                    Else
                        ' When TUKI is present, its year is used instead of the NENDO year.
                        keys1(DCNT) = wTUKI.ToString("yyyy")
                    End If
                    '
                    '共済区分(R6.9)
                    '
                    keys2(DCNT) = IIf(s("tb1_HCD") = 0, "131", IIf(s("tb1_HCD") = 999, "132", IIf(s("tb1_HCD") = 888, "133", "231")))
                    ' keys3 and keys4 repeat the two-digit prefecture and three-digit insurer
                    ' written into the record, and keys5 is always "31".
                    keys3(DCNT) = Integer.Parse(s("tb1_TCD")).ToString("00").ToString
                    '2023ID34 報告書提出年度のバグ修正
                    keys4(DCNT) = Integer.Parse(DC_div).ToString("000").ToString
                    keys5(DCNT) = "31"
                    ary(DCNT) = B
                    '
                Loop
            End If
        Catch ex As Exception
            ' The original exception is kept as the inner exception; rows added before the failure
            ' stay in the arrays.
            Throw New Exception("DNCOS31 " & ex.Message, ex)
        Finally
            ' s is still Nothing here if ExecuteSql2 itself failed.
            If s IsNot Nothing Then
                s.Dispose()
            End If
        End Try
        DNCOS31 = True
    End Function
End Class
End Namespace
