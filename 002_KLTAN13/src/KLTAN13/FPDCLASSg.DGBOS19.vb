' Reads monthly GETUB02 rows for one prefecture over a month range. It can narrow them to one
' insurer, keeps only insurers found in 保険者マスタ whose 報告マスタ G_FPD is 1, and skips HCD 901 to 914.
' Each row becomes one fixed-width text record appended to the shared ary array. Parallel keys go
' into keys1 to keys5 at the same DCNT index, so every call adds to what earlier calls stored.
' Errors are rethrown with the method name, and the reader is disposed on every path.
Imports System
Imports System.Data.Odbc
Imports Microsoft.VisualBasic

Namespace KLTAN13
Partial Public Class FPDCLASSg
    '*******************************
    'DG-BOS19
    Public Function DGBOS19(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' Declared outside the Try so the Finally block can dispose it even when the query itself
        ' fails.
        Dim reader As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim wkstr As String = ""
        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO" '年度
        sql &= ",tb1.TUKI as tb1_TUKI" '月
        sql &= ",tb1.TCD as tb1_TCD" '都道府県
        sql &= ",tb1.HCD as tb1_HCD" '保険者
        sql &= ",tb1.G0B278 as tb1_G0B278" '1B1欄
        sql &= ",tb1.G0B279 as tb1_G0B279" '2B1欄
        sql &= ",tb1.G0B280 as tb1_G0B280" '1B2欄
        sql &= ",tb1.G0B281 as tb1_G0B281" '2B2欄
        sql &= ",tb1.G0B282 as tb1_G0B282" '1B3欄
        sql &= ",tb1.G0B283 as tb1_G0B283" '2B3欄
        sql &= ",tb1.G0B284 as tb1_G0B284" '1B4欄
        sql &= ",tb1.G0B285 as tb1_G0B285" '2B4欄
        sql &= " from GETUB02 as tb1 "
        ' An empty insurer number selects every qualifying insurer in the prefecture. The month
        ' bounds are quoted text with apostrophes doubled, while TCD goes through Val, so
        ' non-numeric input becomes 0.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql &= " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " & _
                  "  and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & _
                  " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                  " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" & _
                  " and  (tb1.HCD<>'901' " & _
                  "and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') " & _
                 "  and tb1.NENDO >= '2008/01/01'"
        Else
            ' Same filter as above, plus a single HCD; Val turns "012" into 12, so the column is
            ' compared as a number here.
            sql &= " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " & _
                 "  and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & _
                  "   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & _
                  " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                  " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" & _
                  " and  (tb1.HCD<>'901' " & _
                  "and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') " & _
                 "  and tb1.NENDO >= '2008/01/01'"

        End If


        DGBOS19 = False
        Try
            reader = db.ExecuteSql2(sql)
            If reader.HasRows Then
                ' Read advances before the first row, so each pass handles exactly one result row.
                Do Until reader.Read = False
                    Dim wTUKI As DateTime = reader("tb1_TUKI")
                    Dim wNENDO As DateTime = reader("tb1_NENDO")
                    ' A stored OLDHCD of "0" counts as none, so the record and keys4 fall back to
                    ' the row's current HCD.
                    Dim wHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & reader("tb1_TCD") & " and " & "HCD=" & reader("tb1_HCD"))
                    If wHCD = "0" Then wHCD = ""
                    Dim wOLDHCD As String = IIf(wHCD <> "", wHCD, reader("tb1_HCD"))
                    ' All seven arrays are grown to the new DCNT together so a record and its keys
                    ' share one index; keys0 is resized but not filled here.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    ' The record starts with two era-year characters and four era year-month
                    ' characters, both taken from position 5. Next come a 2-digit TCD, a 3-digit
                    ' insurer number, the literals "B ", "19" and "1", today's yyMMdd and the era
                    ' year-month again.
                    wkstr = ""
                    wkstr &= GetWareki(reader("tb1_NENDO")).Substring(5, 2)
                    wkstr &= GetWarekiYM(reader("tb1_TUKI")).Substring(5, 4)
                    wkstr &= Integer.Parse(reader("tb1_TCD")).ToString("00").ToString
                    wkstr &= Integer.Parse(wOLDHCD).ToString("000").ToString
                    wkstr &= "B "
                    wkstr &= "19"
                    wkstr &= "1"
                    wkstr &= Date.Today.ToString("yyMMdd").ToString
                    wkstr &= GetWarekiYM(reader("tb1_TUKI")).Substring(5, 4)
                    ' The range test compares HCD as text, so "001" to "887" get the 保険者マスタ DIV
                    ' value and others a single space; IIf evaluates both branches, so Refer runs
                    ' for every row.
                    wkstr &= IIf(reader("tb1_HCD") >= "001" And reader("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & reader("tb1_TCD") & " and " & "HCD" & "=" & reader("tb1_HCD")), " ")
                    wkstr &= Space(13) '保険者名1
                    wkstr &= Space(13) '保険者名2
                    wkstr &= Space(8) '提出年月日
                    ' Seven 13-character zero fields fill amount slots this record type does not
                    ' carry.
                    wkstr &= "0000000000000"
                    wkstr &= "0000000000000"
                    wkstr &= "0000000000000"
                    wkstr &= "0000000000000"
                    wkstr &= "0000000000000"
                    wkstr &= "0000000000000"
                    wkstr &= "0000000000000"
                    ' Each amount is 13 characters: "0" or "-" then the absolute value in 12
                    ' digits, e.g. -1234 gives "-000000001234" and 5678 gives "0000000005678"; "+
                    ' 0" forces a numeric comparison.
                    wkstr &= IIf(reader("tb1_G0B278") + 0 >= 0, "0" & Math.Abs(Decimal.Parse((reader("tb1_G0B278") + 0))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse((reader("tb1_G0B278") + 0))).ToString("000000000000").ToString)

                    wkstr &= IIf(reader("tb1_G0B279") + 0 >= 0, "0" & Math.Abs(Decimal.Parse((reader("tb1_G0B279") + 0))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse((reader("tb1_G0B279") + 0))).ToString("000000000000").ToString)

                    wkstr &= IIf(reader("tb1_G0B280") + 0 >= 0, "0" & Math.Abs(Decimal.Parse((reader("tb1_G0B280") + 0))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse((reader("tb1_G0B280") + 0))).ToString("000000000000").ToString)

                    wkstr &= IIf(reader("tb1_G0B281") + 0 >= 0, "0" & Math.Abs(Decimal.Parse((reader("tb1_G0B281") + 0))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse((reader("tb1_G0B281") + 0))).ToString("000000000000").ToString)

                    wkstr &= IIf(reader("tb1_G0B282") + 0 >= 0, "0" & Math.Abs(Decimal.Parse((reader("tb1_G0B282") + 0))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse((reader("tb1_G0B282") + 0))).ToString("000000000000").ToString)

                    wkstr &= IIf(reader("tb1_G0B283") + 0 >= 0, "0" & Math.Abs(Decimal.Parse((reader("tb1_G0B283") + 0))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse((reader("tb1_G0B283") + 0))).ToString("000000000000").ToString)

                    wkstr &= IIf(reader("tb1_G0B284") + 0 >= 0, "0" & Math.Abs(Decimal.Parse((reader("tb1_G0B284") + 0))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse((reader("tb1_G0B284") + 0))).ToString("000000000000").ToString)

                    wkstr &= IIf(reader("tb1_G0B285") + 0 >= 0, "0" & Math.Abs(Decimal.Parse((reader("tb1_G0B285") + 0))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse((reader("tb1_G0B285") + 0))).ToString("000000000000").ToString)
                    ' keys1 holds a four-digit calendar year for sorting.
                    If IsDBNull(wTUKI) Then
                        Me.keys1(DCNT) = wNENDO.ToString("yyyy")
                    Else
                        Me.keys1(DCNT) = wTUKI.ToString("yyyy")
                    End If
                    ' The prefix is 1 when TUKI's month is April or May and its year differs from
                    ' NENDO's year, else 2. The suffix is B1 for HCD 0, B2 for 999, B3 for 888 and
                    ' B4 otherwise. Example: NENDO 2019, TUKI 2020-04, HCD 123 gives "1B4",
                    ' matching the column labels on G0B278 to G0B285.
                    Me.keys2(DCNT) = IIf((wTUKI.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or wTUKI.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And wNENDO.ToString("yyyyMMdd").ToString.Substring(0, 4) <> wTUKI.ToString("yyyyMMdd").ToString.Substring(0, 4), _
                                         IIf(reader("tb1_HCD") = 0, "1B1", IIf(reader("tb1_HCD") = 999, "1B2", IIf(reader("tb1_HCD") = 888, "1B3", "1B4"))), _
                                         IIf(reader("tb1_HCD") = 0, "2B1", IIf(reader("tb1_HCD") = 999, "2B2", IIf(reader("tb1_HCD") = 888, "2B3", "2B4"))))
                    ' keys3 and keys4 use the same padding as the record, e.g. TCD 7 gives "07"
                    ' and HCD 45 gives "045", so key order matches record text.
                    Me.keys3(DCNT) = Integer.Parse(reader("tb1_TCD")).ToString("00").ToString
                    Me.keys4(DCNT) = Integer.Parse(wOLDHCD).ToString("000").ToString
                    ' Same record type code that was written into the record text above.
                    Me.keys5(DCNT) = "19"

                    ary(DCNT) = wkstr

                Loop
            End If
        Catch e As Exception
            ' The inner exception is kept, so the caller sees both the method name and the
            ' original cause.
            Throw New Exception("DGBOS19 " + e.Message, e)
        Finally
            If reader IsNot Nothing Then reader.Dispose()
        End Try

        ' Reached only when the loop completes; any failure leaves through the rethrow instead.
        DGBOS19 = True
    End Function

End Class
End Namespace
