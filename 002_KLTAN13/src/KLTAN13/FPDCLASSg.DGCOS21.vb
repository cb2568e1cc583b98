' Builds fixed-width text records from GETUC04 rows for a month range and one prefecture,
' optionally narrowed to one insurer, and appends them to the class-level arrays ary and keys1 to
' keys5 at index DCNT. The query keeps only insurers found in 保険者マスタ whose 報告マスタ G_FPD is 1, and
' drops HCD 901 to 914. For each row it picks the insurer number, grows the arrays, writes header
' fields and fifteen signed numeric fields, then fills the merge keys. Records from earlier calls
' stay in place because DCNT and the arrays are shared and resized with Preserve.
Imports System.Data.Odbc
Imports System.IO.File
Imports VB = Microsoft.VisualBasic

Namespace KLTAN13
Partial Public Class FPDCLASSg

    '-----データ作成（国保連向け：保険まとめ：給付）
    Function DGCOS21(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim RS1 As Odbc.OdbcDataReader = Nothing
        Dim SQLtxt As String = ""
        Dim retﾚｺｰﾄﾞ_Str As String = ""
        ' Every column is aliased with a tb1_ prefix, and the reader below looks values up by
        ' those aliases.
        SQLtxt = "select "
        SQLtxt &= " tb1.NENDO as tb1_NENDO"
        SQLtxt &= ",tb1.TUKI as tb1_TUKI"
        SQLtxt &= ",tb1.TCD as tb1_TCD"
        SQLtxt &= ",tb1.HCD as tb1_HCD"
        SQLtxt &= ",tb1.G0C301 as tb1_G0C301"
        SQLtxt &= ",tb1.G0C302 as tb1_G0C302"
        SQLtxt &= ",tb1.G0C303 as tb1_G0C303"
        SQLtxt &= ",tb1.G0C304 as tb1_G0C304"
        SQLtxt &= ",tb1.G0C305 as tb1_G0C305"
        SQLtxt &= ",tb1.G0C306 as tb1_G0C306"
        SQLtxt &= ",tb1.G0C307 as tb1_G0C307"
        SQLtxt &= ",tb1.G0C308 as tb1_G0C308"
        SQLtxt &= ",tb1.G0C309 as tb1_G0C309"
        SQLtxt &= ",tb1.G0C310 as tb1_G0C310"
        SQLtxt &= ",tb1.G0C311 as tb1_G0C311"
        SQLtxt &= ",tb1.G0C312 as tb1_G0C312"
        SQLtxt &= ",tb1.G0C313 as tb1_G0C313"
        SQLtxt &= ",tb1.G0C314 as tb1_G0C314"
        SQLtxt &= ",tb1.G0C315 as tb1_G0C315"
        SQLtxt &= " from GETUC04 as tb1 "
        ' The two WHERE clauses differ only in the HCD filter. Quotes in the month strings are
        ' doubled. The prefecture and insurer go through Val, so "13a" becomes 13 and text with no
        ' leading digits becomes 0.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQLtxt &= " where " & " tb1.TUKI between '" & VB.Replace(g開始年月, "'", "''") & "' and '" & VB.Replace(g終了年月, "'", "''") & "' " & "  and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString _
                    & " and " & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                    & " and " & "  (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
                    & " and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Val turns the insurer text into a number, so "005" is compared as 5.
            SQLtxt &= " where " & " tb1.TUKI between '" & VB.Replace(g開始年月, "'", "''") & "' and '" & VB.Replace(g終了年月, "'", "''") & "' " & "  and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString _
                    & "   and " & "  tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString _
                    & " and " & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                    & " and " & "  (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
                    & " and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If
        DGCOS21 = False
        Try
            ' If the reader has no rows, no records are added and the function still returns True.
            RS1 = db.ExecuteSql2(SQLtxt)
            If RS1.HasRows = True Then
                Do While RS1.Read()
                    ' TUKI and NENDO are converted to Date here. A value that cannot convert
                    ' throws and is reported through the Catch below.
                    Dim wkdatea作成年月 As Date = RS1("tb1_TUKI")
                    Dim wkdatea年度 As Date = RS1("tb1_NENDO")

                    ' An OLDHCD of "0" is treated as no old number. In that case the current HCD
                    ' is used, and otherwise the old number replaces it, for example "123".
                    Dim wk旧保険者番号 As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & RS1("tb1_TCD") & " and " & "HCD=" & RS1("tb1_HCD"))
                    If wk旧保険者番号 = "0" Then
                        wk旧保険者番号 = ""
                    End If
                    Dim C保険者番号 As String = IIf(wk旧保険者番号 <> "", wk旧保険者番号, RS1("tb1_HCD"))
                    ' The counter is increased before the resize, so this record takes the new
                    ' last slot. keys0 is resized to stay aligned but is not set here.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    'FPDの集計項目編集
                    retﾚｺｰﾄﾞ_Str = ""

                    'ヘッダーレコード
                    retﾚｺｰﾄﾞ_Str &= GetWareki(RS1("tb1_NENDO")).Substring(5, 2)
                    ' Each header piece is a fixed-length substring, so the record's field offsets
                    ' depend on the string layout that GetWareki and GetWarekiYM return.
                    retﾚｺｰﾄﾞ_Str &= GetWarekiYM(RS1("tb1_TUKI")).Substring(5, 4)  '提供年月２００６年７月より
                    ' Padding keeps widths fixed, for example prefecture 1 becomes "01" and
                    ' insurer 5 becomes "005". Integer.Parse throws on text that is not numeric.
                    retﾚｺｰﾄﾞ_Str &= Integer.Parse(RS1("tb1_TCD")).ToString("00").ToString   '都道府県番号
                    retﾚｺｰﾄﾞ_Str &= Integer.Parse(C保険者番号).ToString("000").ToString      '保険者番号
                    retﾚｺｰﾄﾞ_Str &= "C "         '通報
                    retﾚｺｰﾄﾞ_Str &= "21"         '通報
                    retﾚｺｰﾄﾞ_Str &= "1"          '通報の種類
                    ' This is today's date, so the same data gives different text on different run
                    ' days.
                    retﾚｺｰﾄﾞ_Str &= Date.Today.ToString("yyMMdd").ToString   '作成年月日

                    ' Comparing yyyyMMdd strings follows date order. From 20020601 on, an HCD of 1
                    ' to 299 or 999 passes -3 months to HIdukeWA, and any other HCD passes -2. For
                    ' example, HCD 100 takes the -3 branch and HCD 500 takes -2.
                    retﾚｺｰﾄﾞ_Str &= IIf((wkdatea作成年月.ToString("yyyyMMdd").ToString >= "20020601") And ((RS1("tb1_HCD") >= 1 And RS1("tb1_HCD") <= 299) Or RS1("tb1_HCD") = 999), GetWarekiYM(HIdukeWA(RS1("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(RS1("tb1_TUKI"), -2, "M")).Substring(5, 4))

                    '行政区分
                    retﾚｺｰﾄﾞ_Str &= IIf(RS1("tb1_HCD") >= "001" And RS1("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & RS1("tb1_TCD") & " and " & "HCD" & "=" & RS1("tb1_HCD")), " ")

                    ' These 34 blank characters hold later fields at fixed positions.
                    retﾚｺｰﾄﾞ_Str &= Space(13)
                    retﾚｺｰﾄﾞ_Str &= Space(13)
                    retﾚｺｰﾄﾞ_Str &= Space(8)
                    '項目
                    '回数
                    retﾚｺｰﾄﾞ_Str &= IIf(RS1("tb1_G0C301") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(RS1("tb1_G0C301") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(RS1("tb1_G0C301") + 0)).ToString("000000000000").ToString)
                    retﾚｺｰﾄﾞ_Str &= IIf(RS1("tb1_G0C302") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(RS1("tb1_G0C302") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(RS1("tb1_G0C302") + 0)).ToString("000000000000").ToString)
                    retﾚｺｰﾄﾞ_Str &= IIf(RS1("tb1_G0C303") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(RS1("tb1_G0C303") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(RS1("tb1_G0C303") + 0)).ToString("000000000000").ToString)
                    retﾚｺｰﾄﾞ_Str &= IIf(RS1("tb1_G0C304") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(RS1("tb1_G0C304") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(RS1("tb1_G0C304") + 0)).ToString("000000000000").ToString)
                    retﾚｺｰﾄﾞ_Str &= IIf(RS1("tb1_G0C305") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(RS1("tb1_G0C305") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(RS1("tb1_G0C305") + 0)).ToString("000000000000").ToString)
                    retﾚｺｰﾄﾞ_Str &= IIf(RS1("tb1_G0C306") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(RS1("tb1_G0C306") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(RS1("tb1_G0C306") + 0)).ToString("000000000000").ToString)
                    retﾚｺｰﾄﾞ_Str &= IIf(RS1("tb1_G0C307") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(RS1("tb1_G0C307") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(RS1("tb1_G0C307") + 0)).ToString("000000000000").ToString)
                    retﾚｺｰﾄﾞ_Str &= IIf(RS1("tb1_G0C308") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(RS1("tb1_G0C308") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(RS1("tb1_G0C308") + 0)).ToString("000000000000").ToString)
                    retﾚｺｰﾄﾞ_Str &= IIf(RS1("tb1_G0C309") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(RS1("tb1_G0C309") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(RS1("tb1_G0C309") + 0)).ToString("000000000000").ToString)
                    retﾚｺｰﾄﾞ_Str &= IIf(RS1("tb1_G0C310") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(RS1("tb1_G0C310") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(RS1("tb1_G0C310") + 0)).ToString("000000000000").ToString)
                    retﾚｺｰﾄﾞ_Str &= IIf(RS1("tb1_G0C311") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(RS1("tb1_G0C311") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(RS1("tb1_G0C311") + 0)).ToString("000000000000").ToString)
                    retﾚｺｰﾄﾞ_Str &= IIf(RS1("tb1_G0C312") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(RS1("tb1_G0C312") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(RS1("tb1_G0C312") + 0)).ToString("000000000000").ToString)
                    retﾚｺｰﾄﾞ_Str &= IIf(RS1("tb1_G0C313") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(RS1("tb1_G0C313") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(RS1("tb1_G0C313") + 0)).ToString("000000000000").ToString)
                    retﾚｺｰﾄﾞ_Str &= IIf(RS1("tb1_G0C314") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(RS1("tb1_G0C314") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(RS1("tb1_G0C314") + 0)).ToString("000000000000").ToString)
                    retﾚｺｰﾄﾞ_Str &= IIf(RS1("tb1_G0C315") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(RS1("tb1_G0C315") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(RS1("tb1_G0C315") + 0)).ToString("000000000000").ToString)

                    'merge key
                    If IsDBNull(wkdatea作成年月) Then
                        ' The year comes from TUKI on the Else branch.
                        keys1(DCNT) = wkdatea年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = wkdatea作成年月.ToString("yyyy")
                    End If
                    ' The key class is set by HCD: 0 gives 2C1, 999 gives 2C2, 888 gives 2C3, and
                    ' anything else gives 2C4.
                    keys2(DCNT) = IIf(RS1("tb1_HCD") = 0, "2C1", IIf(RS1("tb1_HCD") = 999, "2C2", IIf(RS1("tb1_HCD") = 888, "2C3", "2C4")))
                    ' These keys use the same padding as the header fields, so the keys match the
                    ' record text.
                    keys3(DCNT) = Integer.Parse(RS1("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(C保険者番号).ToString("000").ToString
                    ' The value matches the "21" written into the record header.
                    keys5(DCNT) = "21"
                    ' The record is stored only after all its keys are set.
                    ary(DCNT) = retﾚｺｰﾄﾞ_Str
                Loop
            End If
        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner one. Finally still disposes the reader.
            Throw New Exception("DGCOS21 " & ex.Message, ex)
        Finally
            If RS1 IsNot Nothing Then
                RS1.Dispose()
            End If
        End Try
        ' This line is reached only when no exception was thrown, so a completed call returns
        ' True.
        DGCOS21 = True
    End Function
End Class
End Namespace
