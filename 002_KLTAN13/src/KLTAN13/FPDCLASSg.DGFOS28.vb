Imports System
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSg
    '後期高齢届
    Public Function DGFOS28(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim rd As OdbcDataReader = Nothing
        Dim msg As String = ""
        Dim x As String = ""

        '----------
        msg = "select "
        msg += " tb1.NENDO" & " as tb1_NENDO"
        msg += ",tb1.TUKI" & " as tb1_TUKI"
        msg += ",tb1.TCD" & " as tb1_TCD"
        msg += ",tb1.HCD" & " as tb1_HCD"

        msg += ",tb1.G0F406" & " as tb1_G0F406"
        msg += ",tb1.G0F407" & " as tb1_G0F407"
        msg += ",tb1.G0F408" & " as tb1_G0F408"
        msg += ",tb1.G0F409" & " as tb1_G0F409"
        msg += ",tb1.G0F410" & " as tb1_G0F410"
        msg += ",tb1.G0F411" & " as tb1_G0F411"
        msg += ",tb1.G0F412" & " as tb1_G0F412"
        msg += ",tb1.G0F413" & " as tb1_G0F413"
        msg += ",tb1.G0F414" & " as tb1_G0F414"
        msg += ",tb1.G0F415" & " as tb1_G0F415"
        msg += ",tb1.G0F416" & " as tb1_G0F416"
        msg += ",tb1.G0F417" & " as tb1_G0F417"
        msg += ",tb1.G0F418" & " as tb1_G0F418"
        msg += ",tb1.G0F419" & " as tb1_G0F419"
        msg += ",tb1.G0F420" & " as tb1_G0F420"

        msg += " from GETUF02 as tb1 "

        ' Doubling each single quote lets the month text sit inside the quoted literals of the
        ' between clause below. A value of Nothing is left as it is and concatenates as empty
        ' text.
        If g開始年月 IsNot Nothing Then g開始年月 = g開始年月.Replace("'", "''")
        If g終了年月 IsNot Nothing Then g終了年月 = g終了年月.Replace("'", "''")
        ' In VB, Nothing also compares equal to "", so a missing insurer number takes this branch
        ' and selects every qualifying insurer in the prefecture.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' The prefecture number is added without quotes. Its ToString call is outside the Try,
            ' so a Nothing value throws before the Catch can add the method name.
            msg += " where " & " tb1.TUKI between '" & g開始年月 & "' and '" & g終了年月 & "' " & "  and  " & " tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString()

            ' The insurer must exist in 保険者マスタ for the same prefecture, and its 報告マスタ row must
            ' have G_FPD equal to 1.
            msg += " and  " & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & ""
            msg += " and  " & " (select G_FPD from 報告マスタ where  TCD=tb1.TCD  " & " and  " & " HCD=tb1.HCD)=1" & ""

            ' Insurer numbers 901 to 914 are compared as text and left out in both branches.
            msg += " and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')" & ""
        Else
            ' This branch restricts the query to the one insurer number given, with the same
            ' master checks and exclusions as the other branch.
            msg += " where " & " tb1.TUKI between '" & g開始年月 & "' and '" & g終了年月 & "' " & "  and  " & " tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & "   and  " & " tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString()

            msg += " and  " & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & ""
            msg += " and  " & " (select G_FPD from 報告マスタ where  TCD=tb1.TCD  " & " and  " & " HCD=tb1.HCD)=1" & ""

            msg += " and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')" & " "
        End If


        '----------
        DGFOS28 = False
        Try

            ' The query runs inside the Try, so database errors are wrapped by the Catch below.
            rd = db.ExecuteSql2(msg)
            ' With no rows, DCNT and the arrays are left unchanged and the function still returns
            ' True.
            If rd.HasRows = True Then
                Do Until rd.Read() = False
                    Dim y As Date = rd("tb1_TUKI")
                    Dim g年度 As Date = rd("tb1_NENDO")
                    ' The lookup may give "0" when no old insurer number is set. That value is
                    ' cleared so the row's own HCD is used instead.
                    Dim m14区分保険者番号 As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & rd("tb1_TCD") & " and " & "HCD=" & rd("tb1_HCD"))
                    If m14区分保険者番号 = "0" Then
                        m14区分保険者番号 = ""
                    End If
                    ' IIf evaluates both branches. The result is the old number when one exists,
                    ' otherwise the current HCD.
                    Dim g区分保険者番号 As String = IIf(m14区分保険者番号 <> "", m14区分保険者番号, rd("tb1_HCD"))
                    ' DCNT is raised before use, so this method never fills index 0. It appends
                    ' after whatever earlier calls stored.
                    DCNT += 1
                    ' All seven arrays grow to the same length so one index links a record to its
                    ' keys. keys0 is resized here but never assigned.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    '---------------------

                    x = ""
                    ' Substring throws if the era text is too short: it needs 7 characters here
                    ' and 9 on the next line.
                    x += GetWareki(rd("tb1_NENDO")).Substring(5, 2)
                    x += GetWarekiYM(rd("tb1_TUKI")).Substring(5, 4)
                    ' The prefecture number is padded to two digits, so 7 gives "07".
                    x += Integer.Parse(rd("tb1_TCD")).ToString("00").ToString()
                    ' This uses the substituted insurer number, padded to three digits, so 5 gives
                    ' "005". Text that is not numeric makes Integer.Parse throw.
                    x += Integer.Parse(g区分保険者番号).ToString("000").ToString()
                    ' The fixed marker, the category "28" and the digit "1" keep the same record
                    ' positions as the other DGFOS methods.
                    x += "F "
                    x += "28"
                    x += "1"
                    ' The run date is part of the record, so the same data gives different lines
                    ' on different days.
                    x += Date.Today.ToString("yyMMdd").ToString()

                    '別表四, 別表四A
                    x &= IIf(y.ToString("yyyyMMdd").ToString >= "20020601", GetWarekiYM(HIdukeWA(rd("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(rd("tb1_TUKI"), -2, "M")).Substring(5, 4))

                    '　抽出年月
                    x &= IIf(rd("tb1_HCD") >= "001" And rd("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & rd("tb1_TCD") & " and " & "HCD" & "=" & rd("tb1_HCD")), " ") '　市町村識別
                    ' These blank runs of 13, 13 and 8 spaces hold positions in the fixed-width
                    ' record.
                    x += "             "
                    x += "             "

                    ' Fifteen amount fields follow, G0F406 to G0F420. Each is "0" or "-" and then
                    ' 12 digits of the absolute value, so -345 gives "-000000000345". A value
                    ' longer than 12 digits shifts every later field.
                    x += "        "


                    '**医医療費適用分
                    x &= IIf(rd("tb1_G0F406") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_G0F406") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(rd("tb1_G0F406") + 0)).ToString("000000000000").ToString())

                    '**高額療養費　８０万円を超える医療費
                    x &= IIf(rd("tb1_G0F407") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_G0F407") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(rd("tb1_G0F407") + 0)).ToString("000000000000").ToString())

                    '**高額療養費　保険者負担額
                    x &= IIf(rd("tb1_G0F408") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_G0F408") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(rd("tb1_G0F408") + 0)).ToString("000000000000").ToString())

                    '**結核患者分
                    x &= IIf(rd("tb1_G0F409") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_G0F409") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(rd("tb1_G0F409") + 0)).ToString("000000000000").ToString())

                    '**結核患者負担額
                    x &= IIf(rd("tb1_G0F410") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_G0F410") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(rd("tb1_G0F410") + 0)).ToString("000000000000").ToString())
                    '**結核患者の更正負担額の控除額
                    x &= IIf(rd("tb1_G0F411") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_G0F411") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(rd("tb1_G0F411") + 0)).ToString("000000000000").ToString())
                    '**高額介護合算療養費
                    x &= IIf(rd("tb1_G0F412") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_G0F412") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(rd("tb1_G0F412") + 0)).ToString("000000000000").ToString())
                    '**高額介護合算療養費  保険者負担額
                    x &= IIf(rd("tb1_G0F413") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_G0F413") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(rd("tb1_G0F413") + 0)).ToString("000000000000").ToString())
                    '**過誤調整額（　あり）
                    x &= IIf(rd("tb1_G0F414") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_G0F414") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(rd("tb1_G0F414") + 0)).ToString("000000000000").ToString())
                    '**過誤調整額（　なし）
                    x &= IIf(rd("tb1_G0F415") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_G0F415") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(rd("tb1_G0F415") + 0)).ToString("000000000000").ToString())
                    '**特別調整額（　医　療　給　付　費）
                    x &= IIf(rd("tb1_G0F416") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_G0F416") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(rd("tb1_G0F416") + 0)).ToString("000000000000").ToString())
                    '**特別調整額（　高　額　医　療　費）
                    x &= IIf(rd("tb1_G0F417") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_G0F417") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(rd("tb1_G0F417") + 0)).ToString("000000000000").ToString())
                    '**償還請求額①

                    x &= IIf(rd("tb1_G0F418") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_G0F418") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(rd("tb1_G0F418") + 0)).ToString("000000000000").ToString())
                    '**償還請求額②

                    x &= IIf(rd("tb1_G0F419") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_G0F419") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(rd("tb1_G0F419") + 0)).ToString("000000000000").ToString())


                    '**償還払い・その他調整
                    x &= IIf(rd("tb1_G0F420") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_G0F420") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(rd("tb1_G0F420") + 0)).ToString("000000000000").ToString())
                    ' keys1 holds the four-digit year of TUKI. The other branch takes the year
                    ' from NENDO.
                    If IsDBNull(y) Then
                        keys1(DCNT) = g年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = y.ToString("yyyy")
                    End If
                    ' This key uses the row's own HCD, not the substituted number. 0 gives 2F1,
                    ' 999 gives 2F2, 888 gives 2F3, and any other value gives 2F4.
                    keys2(DCNT) = IIf(rd("tb1_HCD") = 0, "2F1", IIf(rd("tb1_HCD") = 999, "2F2", IIf(rd("tb1_HCD") = 888, "2F3", "2F4")))
                    keys3(DCNT) = Integer.Parse(rd("tb1_TCD")).ToString("00").ToString()
                    ' This key uses the substituted number written into the record, so records and
                    ' keys sort by the same insurer number.
                    keys4(DCNT) = Integer.Parse(g区分保険者番号).ToString("000").ToString()
                    ' This key matches the category "28" written into the record.
                    keys5(DCNT) = "28"
                    ' The record is stored at the same index as its keys.
                    ary(DCNT) = x
                Loop
            End If
        Catch ex As Exception
            ' The method name is prefixed to the message and the original error is kept as the
            ' inner exception. Rows appended before the failure stay in the arrays and in DCNT.
            Throw New Exception("DGFOS28 " & ex.Message, ex)
        Finally
            ' The reader is disposed even when a row fails partway through.
            If rd IsNot Nothing Then
                rd.Dispose()
            End If
        End Try

        ' This line runs only when no exception escaped, so the caller sees either True or an
        ' exception.
        DGFOS28 = True
    End Function

End Class
End Namespace
