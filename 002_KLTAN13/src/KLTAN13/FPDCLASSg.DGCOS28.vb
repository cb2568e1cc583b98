' Builds fixed-width benefit data records for code 28 from monthly totals in GETUC03 joined with
' GETUC04, limited to one prefecture code, a TUKI range and, optionally, one HCD. The SQL text is
' assembled first and run through db.ExecuteSql2, and each returned row becomes one record string
' plus a set of key values. Records and keys go into the shared arrays ary and keys0 to keys5,
' indexed by the shared counter DCNT, so each call appends after whatever earlier calls left
' there. Each row also triggers lookups in 保険者マスタ through Refer, and era-formatted dates come from
' GetWareki, GetWarekiYM and HIdukeWA.
Imports KLTAN13.FPDCLASS
Imports System.Data.SqlClient

Imports System.Data.Odbc
Imports iTextSharp.text
Imports iTextSharp.text.pdf


Namespace KLTAN13
Partial Public Class FPDCLASSg


    '************************************************************************************************
    '　関数名    ：DGCOS28
    '　構文      ：DGCOS28(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String)
    '　機能説明  ：給付DATA出力
    '　返り値    ：TRUE-作成完了,FALSE-作成失敗
    '*************************************************************************************************

    Public Function DGCOS28(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' Declared outside the Try so the Finally block can dispose it whether reading finishes or
        ' throws.
        Dim pr_drOwner As OdbcDataReader = Nothing
        Dim strSQL As String = ""              'SQL文
        Dim 納品年月 As String = ""

        ' Columns are aliased with a tb1_ or tb2_ prefix, and the row loop reads them only by
        ' these aliases; G0C406 to G0C419 come from GETUC03 and G0C420 from GETUC04.
        strSQL = "select "
        strSQL = strSQL & " tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.G0C406 as tb1_G0C406"
        strSQL = strSQL & ",tb1.G0C407 as tb1_G0C407"
        strSQL = strSQL & ",tb1.G0C408 as tb1_G0C408"
        strSQL = strSQL & ",tb1.G0C409 as tb1_G0C409"
        strSQL = strSQL & ",tb1.G0C410 as tb1_G0C410"
        strSQL = strSQL & ",tb1.G0C411 as tb1_G0C411"
        strSQL = strSQL & ",tb1.G0C412 as tb1_G0C412"
        strSQL = strSQL & ",tb1.G0C413 as tb1_G0C413"
        strSQL = strSQL & ",tb1.G0C414 as tb1_G0C414"
        strSQL = strSQL & ",tb1.G0C415 as tb1_G0C415"
        strSQL = strSQL & ",tb1.G0C416 as tb1_G0C416"
        strSQL = strSQL & ",tb1.G0C417 as tb1_G0C417"
        strSQL = strSQL & ",tb1.G0C418 as tb1_G0C418"
        strSQL = strSQL & ",tb1.G0C419 as tb1_G0C419"
        strSQL = strSQL & ",tb2.G0C420 as tb2_G0C420"

        strSQL = strSQL & " from GETUC03 as tb1 "
        ' The inner join keeps only months where both tables have a row for the same TCD, HCD and
        ' TUKI.
        strSQL = strSQL & " inner join GETUC04 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.TUKI =  tb2.TUKI"


        ' An empty insurer number selects every qualifying HCD of the prefecture; otherwise the
        ' query is narrowed to that one HCD.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Both month bounds are quoted with single quotes doubled. The prefecture number goes
            ' through Integer.Parse, so "01" is written as 1, and a non-numeric value throws
            ' FormatException here, before the Try, without the DGCOS28 prefix. Rows also need an
            ' entry in 保険者マスタ, a 報告マスタ row with G_FPD = 1, and an HCD outside 901 to 914.
            strSQL = strSQL & " where " _
                     & " tb1.TUKI between '" & g開始年月.Replace("'", "''") & "' and '" & g終了年月.Replace("'", "''") & "' " _
                     & "  and " _
                     & "  tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" _
                     & " and " _
                     & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                     & " and " _
                     & "  (select G_FPD from 報告マスタ where " _
                     & " TCD=tb1.TCD  " _
                     & " and   HCD=tb1.HCD)=1 and " _
                     & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"

        Else
            ' Same filter as above plus tb1.HCD equal to the parsed insurer number, so "005" is
            ' written as 5.
            strSQL = strSQL & " where " _
              & " tb1.TUKI between '" & g開始年月.Replace("'", "''") & "' and '" & g終了年月.Replace("'", "''") & "' " _
              & "  and " _
              & "  tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" _
              & "   and " _
              & "  tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & "" _
              & " and " _
              & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
              & " and " _
              & "  (select G_FPD from 報告マスタ where " _
              & " TCD=tb1.TCD  " _
              & " and   HCD=tb1.HCD)=1 and " _
              & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' The function ends with True; any failure inside the Try leaves through the rethrow in
        ' the Catch instead of returning this value.
        DGCOS28 = False

        Try

            ' An empty result skips the loop, leaving DCNT and the arrays unchanged, and the
            ' function still returns True.
            pr_drOwner = db.ExecuteSql2(strSQL) 'SQL実行

            '----------------------------------------------------------------
            '納品データ作成
            '----------------------------------------------------------------
            If pr_drOwner.HasRows Then

                ' Each row read appends exactly one record, so DCNT grows by the number of rows
                ' returned.
                While pr_drOwner.Read()        'データの読込

                    Dim wTUKI As DateTime = pr_drOwner.Item("tb1_TUKI")
                    Dim wNENDO As DateTime = pr_drOwner.Item("tb1_NENDO")

                    Dim wOLDHCD As String = ""
                    ' OLDHCD is looked up per row with that row's TCD and HCD, so there is one
                    ' extra query per record.
                    wOLDHCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & pr_drOwner.Item("tb1_TCD") & " and " & "HCD=" & pr_drOwner.Item("tb1_HCD"))

                    ' A stored OLDHCD of "0" is treated the same as having no old code.
                    If wOLDHCD = "0" Then
                        wOLDHCD = ""
                    End If

                    ' The old insurer code, when present, replaces HCD in both the record and
                    ' keys4; for example, HCD 123 with OLDHCD 45 is written as 045.
                    Dim wHHCD As String = IIf(wOLDHCD <> "", wOLDHCD, pr_drOwner.Item("tb1_HCD"))


                    ' DCNT is raised before the arrays grow, so this row lands at the new last
                    ' index and ReDim Preserve keeps all earlier entries; keys0 is grown to the
                    ' same length but not assigned here.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)        '添字
                    ReDim Preserve keys1(DCNT)        '添字
                    ReDim Preserve keys2(DCNT)        '添字
                    ' The record built below starts with two characters of GetWareki(NENDO) and
                    ' four of GetWarekiYM(TUKI), each taken from index 5. Then come TCD as two
                    ' digits, the insurer code as three digits, the literals "C ", "28" and "1",
                    ' and today's date as yyMMdd.
                    ReDim Preserve keys3(DCNT)        '添字
                    ' Next comes GetWarekiYM of HIdukeWA(TUKI, -3, "M") when TUKI as yyyyMMdd is
                    ' at least 20020601 and HCD is 1 to 299 or 999, or of HIdukeWA(TUKI, -2, "M")
                    ' otherwise. After that comes DIV from 保険者マスタ for HCD 001 to 887, or else one
                    ' space, and then 34 spaces.
                    ReDim Preserve keys4(DCNT)        '添字
                    ' Last are the 14 amounts G0C406 to G0C420, each 13 characters long: "0" for
                    ' zero or positive and "-" for negative, then the absolute value padded to 12
                    ' digits. So 1234 gives 0000000001234 and -1234 gives -000000001234.
                    ReDim Preserve keys5(DCNT)        '添字

                    納品年月 = ""

                    納品年月 = 納品年月 & GetWareki(pr_drOwner.Item("tb1_NENDO")).Substring(5, 2)
                    納品年月 = 納品年月 & GetWarekiYM(pr_drOwner.Item("tb1_TUKI")).Substring(5, 4)

                    納品年月 = 納品年月 & Integer.Parse(pr_drOwner.Item("tb1_TCD")).ToString("00").ToString

                    納品年月 = 納品年月 & Integer.Parse(wHHCD).ToString("000").ToString

                    納品年月 = 納品年月 & "C "

                    納品年月 = 納品年月 & "28"

                    納品年月 = 納品年月 & "1"

                    納品年月 = 納品年月 & Date.Today.ToString("yyMMdd").ToString


                    納品年月 = 納品年月 & IIf(wTUKI.ToString("yyyyMMdd").ToString >= "20020601" And ((pr_drOwner.Item("tb1_HCD") >= 1 And pr_drOwner.Item("tb1_HCD") <= 299) Or (pr_drOwner.Item("tb1_HCD") = 999)), GetWarekiYM(HIdukeWA(pr_drOwner.Item("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(pr_drOwner.Item("tb1_TUKI"), -2, "M")).Substring(5, 4))

                    納品年月 = 納品年月 & IIf((pr_drOwner.Item("tb1_HCD") >= "001" And pr_drOwner.Item("tb1_HCD") <= "887"), Refer("保険者マスタ", "DIV", "TCD=" & pr_drOwner.Item("tb1_TCD") & " and " & "HCD" & "=" & pr_drOwner.Item("tb1_HCD")), " ")

                    納品年月 = 納品年月 & "             "

                    納品年月 = 納品年月 & "             "
                    納品年月 = 納品年月 & "        "

                    納品年月 = 納品年月 & IIf(pr_drOwner.Item("tb1_G0C406") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(pr_drOwner.Item("tb1_G0C406") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(pr_drOwner.Item("tb1_G0C406") + 0)).ToString("000000000000").ToString)


                    納品年月 = 納品年月 & IIf(pr_drOwner.Item("tb1_G0C407") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(pr_drOwner.Item("tb1_G0C407") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(pr_drOwner.Item("tb1_G0C407") + 0)).ToString("000000000000").ToString)


                    納品年月 = 納品年月 & IIf(pr_drOwner.Item("tb1_G0C408") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(pr_drOwner.Item("tb1_G0C408") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(pr_drOwner.Item("tb1_G0C408") + 0)).ToString("000000000000").ToString)


                    納品年月 = 納品年月 & IIf(pr_drOwner.Item("tb1_G0C409") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(pr_drOwner.Item("tb1_G0C409") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(pr_drOwner.Item("tb1_G0C409") + 0)).ToString("000000000000").ToString)


                    納品年月 = 納品年月 & IIf(pr_drOwner.Item("tb1_G0C410") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(pr_drOwner.Item("tb1_G0C410") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(pr_drOwner.Item("tb1_G0C410") + 0)).ToString("000000000000").ToString)


                    納品年月 = 納品年月 & IIf(pr_drOwner.Item("tb1_G0C411") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(pr_drOwner.Item("tb1_G0C411") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(pr_drOwner.Item("tb1_G0C411") + 0)).ToString("000000000000").ToString)


                    納品年月 = 納品年月 & IIf(pr_drOwner.Item("tb1_G0C412") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(pr_drOwner.Item("tb1_G0C412") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(pr_drOwner.Item("tb1_G0C412") + 0)).ToString("000000000000").ToString)


                    納品年月 = 納品年月 & IIf(pr_drOwner.Item("tb1_G0C413") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(pr_drOwner.Item("tb1_G0C413") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(pr_drOwner.Item("tb1_G0C413") + 0)).ToString("000000000000").ToString)


                    納品年月 = 納品年月 & IIf(pr_drOwner.Item("tb1_G0C414") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(pr_drOwner.Item("tb1_G0C414") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(pr_drOwner.Item("tb1_G0C414") + 0)).ToString("000000000000").ToString)


                    納品年月 = 納品年月 & IIf(pr_drOwner.Item("tb1_G0C415") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(pr_drOwner.Item("tb1_G0C415") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(pr_drOwner.Item("tb1_G0C415") + 0)).ToString("000000000000").ToString)


                    納品年月 = 納品年月 & IIf(pr_drOwner.Item("tb1_G0C416") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(pr_drOwner.Item("tb1_G0C416") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(pr_drOwner.Item("tb1_G0C416") + 0)).ToString("000000000000").ToString)


                    納品年月 = 納品年月 & IIf(pr_drOwner.Item("tb1_G0C417") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(pr_drOwner.Item("tb1_G0C417") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(pr_drOwner.Item("tb1_G0C417") + 0)).ToString("000000000000").ToString)


                    納品年月 = 納品年月 & IIf(pr_drOwner.Item("tb1_G0C418") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(pr_drOwner.Item("tb1_G0C418") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(pr_drOwner.Item("tb1_G0C418") + 0)).ToString("000000000000").ToString)


                    納品年月 = 納品年月 & IIf(pr_drOwner.Item("tb1_G0C419") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(pr_drOwner.Item("tb1_G0C419") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(pr_drOwner.Item("tb1_G0C419") + 0)).ToString("000000000000").ToString)


                    納品年月 = 納品年月 & IIf(pr_drOwner.Item("tb2_G0C420") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(pr_drOwner.Item("tb2_G0C420") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(pr_drOwner.Item("tb2_G0C420") + 0)).ToString("000000000000").ToString)


                    ' keys1 stores a four-digit year string for this record.
                    If IsDBNull(wTUKI) Then

                        keys1(DCNT) = wNENDO.ToString("yyyy")
                    Else

                        keys1(DCNT) = wTUKI.ToString("yyyy")
                    End If


                    ' keys2 classifies records by HCD: 0 gives 2C1, 999 gives 2C2, 888 gives 2C3
                    ' and any other code gives 2C4. It tests the raw HCD, not the substituted old
                    ' code.
                    keys2(DCNT) = IIf(pr_drOwner.Item("tb1_HCD") = 0, "2C1", IIf(pr_drOwner.Item("tb1_HCD") = 999, "2C2", IIf(pr_drOwner.Item("tb1_HCD") = 888, "2C3", "2C4")))
                    ' keys3 and keys4 repeat the prefecture and insurer fields of the record with
                    ' the same zero padding, and keys5 holds the fixed code 28.
                    keys3(DCNT) = Integer.Parse(pr_drOwner.Item("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(wHHCD).ToString("000").ToString
                    keys5(DCNT) = "28"
                    ' ary at index DCNT holds the finished record, aligned with keys1 to keys5 at
                    ' the same index.
                    ary(DCNT) = 納品年月


                End While

            End If
        Catch ex As Exception

            ' Wraps any failure, such as a missing column or an unparsable value, with the
            ' function name, and keeps the original exception as InnerException.
            Throw New Exception("DGCOS28 " + ex.Message, ex)

        Finally
            ' Runs on success and failure; the reader stays Nothing if ExecuteSql2 threw.
            If pr_drOwner IsNot Nothing Then
                pr_drOwner.Dispose()
            End If
        End Try

        ' Reached only when every row was processed; records appended before a failure remain in
        ' the shared arrays.
        DGCOS28 = True
    End Function

End Class
End Namespace
