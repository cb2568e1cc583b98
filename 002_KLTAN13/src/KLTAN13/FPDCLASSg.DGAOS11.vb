' Builds fixed-width report records from rows of GETUA0 for a month range, one prefecture code
' and, optionally, one insurer code. Each record is appended to the class's shared arrays together
' with its sort keys. The query keeps only rows whose insurer exists in 保険者マスタ, whose G_FPD in
' 報告マスタ equals 1, and whose HCD is not 901 to 914. Each row's record and keys share one index, the
' incremented DCNT, so successive calls keep appending after earlier results. The function returns
' False only when the codes fail the numeric check, and any database or formatting error is
' rethrown.
Imports KLTAN13.SharedClass
Imports System.Web.UI

Namespace KLTAN13
Partial Public Class FPDCLASSg
    Public Function DGAOS11(g開始年月 As String, g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim stb1 As Odbc.OdbcDataReader = Nothing
        Dim sSQL As String = ""

        ' TCD and HCD are concatenated into the SQL without quotes, so they must be numeric; an
        ' empty insurer code selects every insurer in the prefecture.
        If Not IsNumeric(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) OrElse (gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <> "" AndAlso Not IsNumeric(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)) Then
            Return False
        End If

        sSQL = "select "
        sSQL = sSQL & " tb1.NENDO as tb1_NENDO"
        sSQL = sSQL & ",tb1.TUKI as tb1_TUKI"
        sSQL = sSQL & ",tb1.TCD as tb1_TCD"
        sSQL = sSQL & ",tb1.HCD as tb1_HCD"
        sSQL = sSQL & ",tb1.G0A151 as tb1_G0A151"
        sSQL = sSQL & ",tb1.G0A152 as tb1_G0A152"
        sSQL = sSQL & ",tb1.G0A153 as tb1_G0A153"
        sSQL = sSQL & " from GETUA0 as tb1 "
        ' The two branches differ only in the tb1.HCD filter; single quotes in the month bounds
        ' are doubled before quoting.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sSQL = sSQL & " where" & " " &
                                       " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "'" & " and " & "'" & Replace(g終了年月, "'", "''") & "'" & "  " &
                                       " and" & "  " &
                                       " tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " " &
                                       " and" & "  " &
                                       " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                                       " and" & "  " &
                                       " (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " &
                                       "and " &
                                       " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            sSQL = sSQL & " where" & " " &
                                       " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "'" & " and " & "'" & Replace(g終了年月, "'", "''") & "'" & "  " &
                                       " and" & "  " &
                                       " tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "  " &
                                       " and" & "  " &
                                       " tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " " &
                                       " and" & "  " &
                                       " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                                       " and" & "  " &
                                       " (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " &
                                       "and " &
                                       " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')" & " "
        End If
        ' Any exception inside Try leaves by the rethrow, so True is reached only after every row
        ' has been appended.
        DGAOS11 = False
        Try
            stb1 = db.ExecuteSql2(sSQL)
            Dim wDATE99 As Date
            Dim wDATE98 As Date
            Dim wHCD99 As String
            Dim wHcdX As String
            Dim wData1 As String

            If stb1.HasRows Then 'あり
                Do Until stb1.Read = False
                    wDATE99 = stb1("tb1_TUKI")
                    wDATE98 = stb1("tb1_NENDO")
                    ' A stored OLDHCD of "0" counts as no old code, so the current HCD is used
                    ' instead; for example, OLDHCD "0" and HCD "12" give wHcdX "12", written as
                    ' "012".
                    wHCD99 = Refer("保険者マスタ", "OLDHCD", "TCD=" & stb1("tb1_TCD") & " and " & "HCD=" & stb1("tb1_HCD"))
                    If wHCD99 = "0" Then
                        wHCD99 = ""
                    End If
                    wHcdX = IIf(wHCD99 <> "", wHCD99, stb1("tb1_HCD"))

                    DCNT += 1

                    ' All arrays grow together so that one index ties a record to its keys; keys0
                    ' is resized but not filled here.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    wData1 = ""
                    ' The Substring calls rely on the fixed layout of the strings from GetWareki
                    ' and GetWarekiYM; a shorter string throws, and the Catch below wraps the
                    ' error.
                    wData1 = wData1 & GetWareki(stb1("tb1_NENDO")).Substring(5, 2) '保障期間
                    wData1 = wData1 & GetWarekiYM(stb1("tb1_TUKI")).Substring(5, 4) '保障期間
                    wData1 = wData1 & Int32.Parse(stb1("tb1_TCD")).ToString("00").ToString() '都道府県番号
                    wData1 = wData1 & Int32.Parse(wHcdX).ToString("000").ToString()  '保険者番
                    wData1 = wData1 & "A "
                    wData1 = wData1 & "11" 'データ区分
                    wData1 = wData1 & "1" '単独・組合の別
                    ' The creation date is today's date as yyMMdd, so the same data produces
                    ' different records on different days.
                    wData1 = wData1 & DateTime.Today.ToString("yyMMdd").ToString() '報告作成年月日
                    wData1 = wData1 & GetWarekiYM(stb1("tb1_TUKI")).Substring(5, 4)  'サービス提供年月
                    ' This is a string comparison: HCD from "001" to "887" takes DIV from the
                    ' insurer master, and any other HCD gets a single space.
                    wData1 = wData1 & IIf(stb1("tb1_HCD") >= "001" And stb1("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & stb1("tb1_TCD") & " and " & "HCD" & "=" & stb1("tb1_HCD")), " ")
                    wData1 = wData1 & "             " '世帯
                    wData1 = wData1 & "             " '祝い金
                    wData1 = wData1 & "        "
                    ' Each amount becomes a 13-character field, a sign character ("0" for zero or
                    ' positive, "-" for negative) followed by the 12-digit absolute value; for
                    ' example, -1234 gives "-000000001234".
                    wData1 = wData1 & IIf(stb1("tb1_G0A151") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(stb1("tb1_G0A151") + 0)).ToString("000000000000").ToString(), "-" & System.Math.Abs(Decimal.Parse(stb1("tb1_G0A151") + 0)).ToString("000000000000").ToString())
                    wData1 = wData1 & IIf(stb1("tb1_G0A152") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(stb1("tb1_G0A152") + 0)).ToString("000000000000").ToString(), "-" & System.Math.Abs(Decimal.Parse(stb1("tb1_G0A152") + 0)).ToString("000000000000").ToString())
                    wData1 = wData1 & IIf(stb1("tb1_G0A153") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(stb1("tb1_G0A153") + 0)).ToString("000000000000").ToString(), "-" & System.Math.Abs(Decimal.Parse(stb1("tb1_G0A153") + 0)).ToString("000000000000").ToString())
                    ' These constant zero fields hold the record at its fixed width.
                    wData1 = wData1 & "0000000000000" 'お祝い金
                    wData1 = wData1 & "0000000000000" 'お祝い金
                    wData1 = wData1 & "0000000000000" 'お祝い金
                    wData1 = wData1 & "0000000000000" 'お祝い金
                    wData1 = wData1 & "0000000000000" 'お祝い金
                    wData1 = wData1 & "0000000000000" 'お祝い金
                    wData1 = wData1 & "0000000000000" 'お祝い金
                    wData1 = wData1 & "0000000000000" 'お祝い金
                    wData1 = wData1 & "0000000000000" 'お祝い金
                    wData1 = wData1 & "0000000000000" 'その他給付支給額
                    wData1 = wData1 & "0000000000000" 'その他給付支給額
                    wData1 = wData1 & "0000000000000" 'その他給付支給額

                    ' keys1 is normally the year of TUKI; the year of NENDO is used only in the
                    ' DBNull branch.
                    If IsDBNull(wDATE99) Then
                        keys1(DCNT) = wDATE98.ToString("yyyy")
                    Else
                        keys1(DCNT) = wDATE99.ToString("yyyy")
                    End If
                    ' HCD is compared as a number: 0 gives "2A1", 999 gives "2A2", 888 gives
                    ' "2A3", and anything else gives "2A4"; for example, "888" gives "2A3".
                    keys2(DCNT) = IIf(stb1("tb1_HCD") = 0, "2A1", IIf(stb1("tb1_HCD") = 999, "2A2", IIf(stb1("tb1_HCD") = 888, "2A3", "2A4")))
                    keys3(DCNT) = Int32.Parse(stb1("tb1_TCD")).ToString("00").ToString() '都道府県番号
                    keys4(DCNT) = Int32.Parse(wHcdX).ToString("000").ToString()  '保険者番
                    keys5(DCNT) = "11"
                    ary(DCNT) = wData1
                Loop
            End If

        Catch ex As Exception
            ' The method name is added to the message, and the original exception is kept as the
            ' inner exception.
            Throw New Exception("DGAOS11 " + ex.Message, ex)
        Finally
            ' The reader is disposed on both the success path and the error path.
            If stb1 IsNot Nothing Then
                stb1.Dispose()
            End If
        End Try

        DGAOS11 = True
    End Function

End Class
End Namespace
