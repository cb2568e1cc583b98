' Reads monthly rows for one prefecture and a month range from GETUC02 joined to GETUC03, and
' turns each row into a fixed-width "C 31" claim record. The records and their sort keys are
' appended to arrays held by the partial class (ary, keys0 to keys5), with DCNT as the shared
' counter, so whatever runs afterwards can read them in matching order. The query keeps only
' insurers that exist in 保険者マスタ, have G_FPD = 1 in 報告マスタ, and whose code is not 901 to 914.
' DGCOS31SqlText escapes the text values placed inside quotes in the SQL.
Imports System.Web
Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' An empty gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ selects every insurer of the prefecture. A numeric one limits the
    ''' query to that insurer. Returns True after all rows are appended, and a query or row failure
    ''' is rethrown as an exception.
    ''' </summary>
    Public Function DGCOS31(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim SQLSTR As String = ""
        Dim data1 As String = ""
        SQLSTR = "select "

        SQLSTR &= " tb1.NENDO as tb1_NENDO"
        SQLSTR &= ",tb1.TUKI as tb1_TUKI"
        SQLSTR &= ",tb1.TCD as tb1_TCD"
        SQLSTR &= ",tb1.HCD as tb1_HCD"
        SQLSTR &= ",tb1.G0C451 as tb1_G0C451"
        SQLSTR &= ",tb1.G0C452 as tb1_G0C452"
        SQLSTR &= ",tb1.G0C453 as tb1_G0C453"
        SQLSTR &= ",tb1.G0C454 as tb1_G0C454"
        SQLSTR &= ",tb1.G0C455 as tb1_G0C455"
        SQLSTR &= ",tb1.G0C456 as tb1_G0C456"
        SQLSTR &= ",tb1.G0C457 as tb1_G0C457"
        SQLSTR &= ",tb1.G0C458 as tb1_G0C458"
        SQLSTR &= ",tb1.G0C459 as tb1_G0C459"
        SQLSTR &= ",tb1.G0C460 as tb1_G0C460"
        SQLSTR &= ",tb1.G0C461 as tb1_G0C461"

        SQLSTR &= ",tb2.G0C462 as tb2_G0C462"
        SQLSTR &= ",tb2.G0C463 as tb2_G0C463"
        SQLSTR &= ",tb2.G0C464 as tb2_G0C464"
        SQLSTR &= ",tb2.G0C465 as tb2_G0C465"
        SQLSTR &= " from GETUC02 as tb1 "

        ' The join matches on TCD, HCD and TUKI, so a month that exists in only one of the two
        ' tables produces no record.
        SQLSTR &= " inner join GETUC03 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.TUKI =  tb2.TUKI"
        ' The month bounds go inside quoted literals, so embedded single quotes are doubled first.
        Dim v開始年月 As String = DGCOS31SqlText(g開始年月)
        Dim v終了年月 As String = DGCOS31SqlText(g終了年月)
        ' Integer.Parse turns "07" into "7" so it can be placed as an unquoted number. A
        ' non-numeric or empty value throws before the Try, so that error is not wrapped with the
        ' method name.
        Dim vTCD As String = Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQLSTR &=
                " where " &
                " tb1.TUKI between '" & v開始年月 & "' and '" & v終了年月 & "'" &
                "   and   tb1.TCD=" & vTCD &
                " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD" &
                "   and   HCD=tb1.HCD)=1" &
                " and  " &
                "(tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and " &
                "tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and " &
                "tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' " &
                "and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            SQLSTR &=
                " where " &
                " tb1.TUKI between '" & v開始年月 & "' and '" & v終了年月 & "'" &
                "   and   tb1.TCD=" & vTCD &
                "   and   tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString &
                " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD" &
                "   and   HCD=tb1.HCD)=1" &
                " and  " &
                "(tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and " &
                "tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and " &
                "tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' " &
                "and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        'STEP2 データの取得
        DGCOS31 = False
        Try
            ' Rows are read in the order the query returns them, because the SQL has no ORDER BY.
            dr = db.ExecuteSql2(SQLSTR)
            If dr.HasRows Then
                Do While dr.Read
                    Dim g年月西暦1日 As Date = CDate(dr("tb1_TUKI"))
                    Dim g年度西暦1日 As Date = CDate(dr("tb1_NENDO"))
                    ' A stored OLDHCD of "0" counts as absent. When an OLDHCD is present, it
                    ' replaces HCD in the record and in keys4, while keys2 and the month rule
                    ' still use the current HCD.
                    Dim vOLDHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    If vOLDHCD = "0" Then vOLDHCD = ""
                    Dim gHCD As String = IIf(vOLDHCD <> "", vOLDHCD, dr("tb1_HCD"))
                    ' DCNT is shared and is counted up before use, so each row lands at the new
                    ' index. All seven arrays are grown to that same bound so they stay parallel.
                    ' keys0 is resized here but not assigned.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    data1 = ""
                    ' Record head: two characters of the era fiscal year, four of the era month,
                    ' TCD padded to two digits (7 → "07") and the insurer code padded to three (12
                    ' → "012").
                    data1 &= GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    data1 &= GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4)
                    data1 &= Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    data1 &= Integer.Parse(gHCD).ToString("000").ToString
                    data1 &= "C "
                    data1 &= "31" '請求レコード識別
                    data1 &= "1" 'データ識別
                    ' The processing date comes from the machine's date at run time, so rerunning
                    ' on another day changes these six characters.
                    data1 &= Date.Today.ToString("yyMMdd").ToString '処理年月日
                    ' The month string is compared as text, which works because yyyyMMdd has a
                    ' fixed width. Example: a TUKI of 2003-05 with HCD 150 uses the −3 month
                    ' shift, and HCD 500, or any month before June 2002, uses −2. IIf computes
                    ' both shifts either way.
                    data1 &= IIf(g年月西暦1日.ToString("yyyyMMdd").ToString >= "20020601" And
                            ((dr("tb1_HCD") >= 1 And dr("tb1_HCD") <= 299) Or dr("tb1_HCD") = 999),
                            GetWarekiYM(HIdukeWA(dr("tb1_TUKI"), -3, "M")).Substring(5, 4),
                            GetWarekiYM(HIdukeWA(dr("tb1_TUKI"), -2, "M")).Substring(5, 4)) '診療年月
                    ' HCD inside "001" to "887" appends the insurer's DIV, and other codes append
                    ' one space. Because IIf evaluates both branches, Refer runs for every row.
                    data1 &= IIf(dr("tb1_HCD") >= "001" And dr("tb1_HCD") <= "887",
                          Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " and " & "HCD" & "=" & dr("tb1_HCD")),
                            " ")
                    ' 34 blank characters (13 + 13 + 8) keep the amount fields at fixed offsets.
                    data1 &= Space(13)
                    data1 &= Space(13)
                    data1 &= Space(8)

                    ' Each of the fifteen amounts becomes 13 characters: a sign character ("0" or
                    ' "-") followed by the twelve-digit absolute value. Example: 1234 →
                    ' "0000000001234", and −56 → "-000000000056".
                    data1 &= IIf(dr("tb1_G0C451") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C451") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C451") + 0)).ToString("000000000000").ToString)
                    data1 &= IIf(dr("tb1_G0C452") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C452") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C452") + 0)).ToString("000000000000").ToString)
                    data1 &= IIf(dr("tb1_G0C453") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C453") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C453") + 0)).ToString("000000000000").ToString)
                    data1 &= IIf(dr("tb1_G0C454") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C454") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C454") + 0)).ToString("000000000000").ToString)
                    data1 &= IIf(dr("tb1_G0C455") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C455") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C455") + 0)).ToString("000000000000").ToString)
                    data1 &= IIf(dr("tb1_G0C456") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C456") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C456") + 0)).ToString("000000000000").ToString)
                    data1 &= IIf(dr("tb1_G0C457") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C457") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C457") + 0)).ToString("000000000000").ToString)
                    data1 &= IIf(dr("tb1_G0C458") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C458") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C458") + 0)).ToString("000000000000").ToString)
                    data1 &= IIf(dr("tb1_G0C459") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C459") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C459") + 0)).ToString("000000000000").ToString)
                    data1 &= IIf(dr("tb1_G0C460") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C460") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C460") + 0)).ToString("000000000000").ToString)
                    data1 &= IIf(dr("tb1_G0C461") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0C461") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0C461") + 0)).ToString("000000000000").ToString)
                    data1 &= IIf(dr("tb2_G0C462") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb2_G0C462") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb2_G0C462") + 0)).ToString("000000000000").ToString)
                    data1 &= IIf(dr("tb2_G0C463") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb2_G0C463") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb2_G0C463") + 0)).ToString("000000000000").ToString)
                    data1 &= IIf(dr("tb2_G0C464") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb2_G0C464") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb2_G0C464") + 0)).ToString("000000000000").ToString)
                    data1 &= IIf(dr("tb2_G0C465") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb2_G0C465") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb2_G0C465") + 0)).ToString("000000000000").ToString)
                    If IsDBNull(g年月西暦1日) Then
                        keys1(DCNT) = g年度西暦1日.ToString("yyyy")
                    Else
                        keys1(DCNT) = g年月西暦1日.ToString("yyyy")
                    End If 'IF
                    ' Group key by current HCD: 0 → "2C1", 999 → "2C2", 888 → "2C3", and any other
                    ' code → "2C4".
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "2C1", IIf(dr("tb1_HCD") = 999, "2C2", IIf(dr("tb1_HCD") = 888, "2C3", "2C4")))
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(gHCD).ToString("000").ToString
                    keys5(DCNT) = "31" '請求レコード識別
                    ary(DCNT) = data1
                Loop 'DO
            End If 'IF
        Catch ex As Exception
            ' Any failure, including a bad column value in a single row, stops the whole run. The
            ' method name is prefixed to the message and the original exception is kept as the
            ' inner one. Rows already appended stay in the arrays.
            Throw New Exception("DGCOS31 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both the success and the failure path.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        Return True
    End Function

    Private Shared Function DGCOS31SqlText(ByVal value As String) As String
        ' Nothing becomes an empty string, and each single quote is doubled, so "a'b" becomes
        ' "a''b" and stays inside the surrounding quotes.
        Return If(value, "").Replace("'", "''")
    End Function
End Class
End Namespace
