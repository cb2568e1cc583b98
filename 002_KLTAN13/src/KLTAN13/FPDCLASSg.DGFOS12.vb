' Reads monthly figures from GETUF0 for one prefecture, and optionally one insurer, across a month
' range, and turns each row into a fixed-width text record. DGFOS12 builds the SQL and runs it
' through db.ExecuteSql2. For every returned row it stores the record in ary and sort keys in
' keys1 to keys5, resizing these arrays and keys0 in step with the class counter DCNT. Because the
' arrays and counter live on the class, successive calls add rows rather than replacing them.
' Insurer lookups go through Refer against 保険者マスタ, and dates are formatted with GetWareki,
' GetWarekiYM and HIdukeWA.
Imports System.Data.Odbc

Imports KLTAN13.CmnSQL

Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Returns True once every row has been appended; a failure during the query or formatting is
    ''' rethrown as an exception rather than returned as False. Both month arguments are quoted with
    ''' single quotes doubled, so the database compares them as strings. The prefecture and insurer
    ''' numbers are parsed as integers, so "01" becomes 1. A non-numeric value throws
    ''' FormatException before the Try block, without the DGFOS12 prefix.
    ''' </summary>
    Public Function DGFOS12(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim dr As Odbc.OdbcDataReader = Nothing

        Dim sql As String = ""
        Dim fstr As String = ""

        sql = "select "
        sql = sql & " tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.G0F166 as tb1_G0F166"
        sql = sql & ",tb1.G0F167 as tb1_G0F167"
        sql = sql & ",tb1.G0F168 as tb1_G0F168"
        sql = sql & ",tb1.G0F169 as tb1_G0F169"
        sql = sql & ",tb1.G0F170 as tb1_G0F170"
        sql = sql & ",tb1.G0F171 as tb1_G0F171"
        sql = sql & ",tb1.G0F172 as tb1_G0F172"
        sql = sql & ",tb1.G0F173 as tb1_G0F173"
        sql = sql & ",tb1.G0F174 as tb1_G0F174"
        sql = sql & ",tb1.G0F175 as tb1_G0F175"
        sql = sql & ",tb1.G0F176 as tb1_G0F176"
        sql = sql & ",tb1.G0F177 as tb1_G0F177"
        sql = sql & ",tb1.G0F178 as tb1_G0F178"
        sql = sql & ",tb1.G0F179 as tb1_G0F179"
        sql = sql & ",tb1.G0F180 as tb1_G0F180"


        sql = sql & " from GETUF0 as tb1 "

        ' An empty insurer number selects every insurer in the prefecture; otherwise an HCD
        ' equality is added. Both branches also require the insurer to exist in 保険者マスタ, its 報告マスタ
        ' G_FPD flag to equal 1, and its code to lie outside 901 to 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            '都道府県時

            sql = sql & " where " & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" & "" _
                      & "   and " & "  " & "tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" _
                      & " and " & " " & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " & " tb1.HCD and TCD=tb1.TCD) " _
                      & " and " & "  (select G_FPD from 報告マスタ where " & " TCD=tb1.TCD " & "  and   HCD=tb1.HCD)=1" _
                      & " and " & "" & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and " _
                      & "tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and " _
                      & "tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"


        Else

            sql = sql & " where " & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" & "" _
                      & "   and " & "  " & "tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" _
                      & "   and " & "  " & "tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & "" _
                      & " and " & " " & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " & " tb1.HCD and TCD=tb1.TCD) " _
                      & " and " & "  (select G_FPD from 報告マスタ where " & " TCD=tb1.TCD " & "  and   HCD=tb1.HCD)=1" _
                      & " and " & "" & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and " _
                      & "tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and " _
                      & "tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If


        DGFOS12 = False

        Try

            dr = db.ExecuteSql2(sql)

            If (dr.HasRows()) Then

                While dr.Read

                    ' The month and fiscal-year columns are converted to Date directly; a null or
                    ' non-date value throws here and is wrapped by the Catch.
                    Dim D_TUKI As Date = dr("tb1_TUKI")
                    Dim D_NENDO As Date = dr("tb1_NENDO")


                    ' A non-empty OLDHCD from 保険者マスタ replaces the current insurer code in the
                    ' record and in keys4, and a result of "0" counts as no old code. For example,
                    ' HCD 5 with OLDHCD 12 writes "012", while OLDHCD 0 writes "005".
                    Dim wHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    If (wHCD = "0") Then wHCD = ""

                    Dim strHCD As String = IIf(wHCD <> "", wHCD, dr("tb1_HCD"))

                    ' DCNT is incremented before the resize, so each array gains one slot and the
                    ' new row lands at index DCNT; keys0 is resized but never filled here.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)

                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    fstr = ""

                    ' The record begins with two characters from offset 5 of the era-formatted
                    ' fiscal year and four from offset 5 of the era-formatted month. A two-digit
                    ' prefecture and a three-digit insurer code follow, e.g. TCD 7 gives "07" and
                    ' code 45 gives "045".
                    fstr = fstr & GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    fstr = fstr & GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4)

                    fstr = fstr & Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    fstr = fstr & Integer.Parse(strHCD).ToString("000").ToString
                    fstr = fstr & "F "
                    fstr = fstr & "12"                                                                               'DC_KOU
                    fstr = fstr & "1"                                                                               'flg_ika
                    ' The version field is today's date as yyMMdd, so the same data exported on
                    ' different days yields different records.
                    fstr = fstr & Date.Today.ToString("yyMMdd").ToString                                            'バージョン
                    ' The review month is the data month moved back three months from 20020601 on,
                    ' and two months before that. The yyyyMMdd strings compare correctly as text
                    ' because they have fixed width. IIf evaluates both GetWarekiYM branches, so
                    ' both shifts must succeed.
                    fstr = fstr & IIf(D_TUKI.ToString("yyyyMMdd").ToString >= "20020601", GetWarekiYM(HIdukeWA(dr("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(dr("tb1_TUKI"), -2, "M")).Substring(5, 4)) '審査年月
                    ' Insurer codes 001 to 887 take their DIV from 保険者マスタ and other codes a single
                    ' space; IIf still runs the Refer lookup for out-of-range codes.
                    fstr = fstr & IIf(dr("tb1_HCD") >= "001" And dr("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " and " & "HCD" & "=" & dr("tb1_HCD")), " ")                          '保険区分
                    fstr = fstr & "             "                                                                   '世帯全員数
                    fstr = fstr & "             "                                                                   '所得
                    fstr = fstr & "        "                                                                   '空白


                    ' Each amount field is 13 characters: a sign ('0' if non-negative, '-' if
                    ' negative) plus 12 digits of the absolute value. For example, 567 becomes
                    ' "0000000000567" and -1234 becomes "-000000001234". Values over 12 digits
                    ' widen the field and shift every later column. From 20021201 on, the first
                    ' six fields are written as zeros without reading the column; before that a
                    ' null or non-numeric value throws.
                    fstr = fstr & If(D_TUKI.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(dr("tb1_G0F166") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F166"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F166"))).ToString("000000000000").ToString)) '件数
                    fstr = fstr & If(D_TUKI.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(dr("tb1_G0F167") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F167"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F167"))).ToString("000000000000").ToString)) '決定点数
                    fstr = fstr & If(D_TUKI.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(dr("tb1_G0F168") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F168"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F168"))).ToString("000000000000").ToString)) '決定金額
                    fstr = fstr & If(D_TUKI.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(dr("tb1_G0F169") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F169"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F169"))).ToString("000000000000").ToString)) '患者負担額
                    fstr = fstr & If(D_TUKI.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(dr("tb1_G0F170") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F170"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F170"))).ToString("000000000000").ToString)) '保険負担額
                    fstr = fstr & If(D_TUKI.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(dr("tb1_G0F171") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F171"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F171"))).ToString("000000000000").ToString)) '公費負担額
                    ' From 本人件数 onward the fields are read for every month, so a null or
                    ' non-numeric value in G0F172 to G0F180 throws regardless of date.
                    fstr = fstr & IIf(dr("tb1_G0F172") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F172"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F172"))).ToString("000000000000").ToString)                                      '本人件数
                    fstr = fstr & IIf(dr("tb1_G0F173") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F173"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F173"))).ToString("000000000000").ToString)                                      '本人決定点数
                    fstr = fstr & IIf(dr("tb1_G0F174") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F174"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F174"))).ToString("000000000000").ToString)                                      '本人決定金額
                    fstr = fstr & IIf(dr("tb1_G0F175") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F175"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F175"))).ToString("000000000000").ToString)                                      '本人患者負担額
                    fstr = fstr & IIf(dr("tb1_G0F176") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F176"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F176"))).ToString("000000000000").ToString)                                      '本人保険負担額
                    fstr = fstr & IIf(dr("tb1_G0F177") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F177"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F177"))).ToString("000000000000").ToString)                                      '本人公費負担額
                    fstr = fstr & IIf(dr("tb1_G0F178") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F178"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F178"))).ToString("000000000000").ToString)                                      '家族件数
                    fstr = fstr & IIf(dr("tb1_G0F179") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F179"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F179"))).ToString("000000000000").ToString)                                      '家族決定点数
                    fstr = fstr & IIf(dr("tb1_G0F180") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F180"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F180"))).ToString("000000000000").ToString)                                      '家族決定金額

                    ' keys1 receives the calendar year of the data month, e.g. TUKI 2003-04-01
                    ' gives "2003".
                    If IsDBNull(D_TUKI) Then
                        keys1(DCNT) = D_NENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = D_TUKI.ToString("yyyy")
                    End If

                    ' keys2 groups rows by the current insurer code, not the substituted one: 0
                    ' gives "2F1", 999 "2F2", 888 "2F3" and any other code "2F4".
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "2F1", IIf(dr("tb1_HCD") = 999, "2F2", IIf(dr("tb1_HCD") = 888, "2F3", "2F4")))

                    ' keys3 and keys4 repeat the prefecture and insurer codes with the same
                    ' padding used in the record, and keys5 repeats the "12" written into it.
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(strHCD).ToString("000").ToString
                    keys5(DCNT) = "12"
                    ary(DCNT) = fstr

                End While

            End If


        Catch ex As Exception
            ' The wrapper prefixes the method name and keeps the original exception as
            ' InnerException; rows appended before the failure remain in the arrays and DCNT.
            Throw New Exception("DGFOS12 " + ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure; it is still Nothing if
            ' ExecuteSql2 throws, hence the check.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        ' Reached only when the loop finishes, including when the query returns no rows and
        ' nothing is appended.
        DGFOS12 = True

    End Function
End Class
End Namespace
