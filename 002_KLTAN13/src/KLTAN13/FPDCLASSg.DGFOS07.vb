' Builds fixed-width text records from the GETUF0 monthly table for one prefecture, and optionally
' one insurer, over a range of months. DGFOS07 composes a SQL query, reads the rows through
' db.ExecuteSql2, and turns each row into a header followed by thirteen signed amount fields. Each
' record is appended to the class-level array ary, with its sort keys in keys1 to keys5. The
' counter DCNT and these arrays are shared class state and grow by one entry per row.
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Web.UI

Namespace KLTAN13
Partial Public Class FPDCLASSg
    '******訪問看護療養費 符号(FPD012_G3_VW.aspx)
    '******訪問看護療養費 符号
    Public Function DGFOS07(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim wk As OdbcDataReader = Nothing
        Dim sqlsel As String = ""
        Dim sss As String = ""
        ' Every column is aliased with a tb1_ prefix, and the reader below looks columns up by
        ' these aliases. Renaming a column therefore means changing it in both places; G0F091
        ' through G0F103 become the thirteen amount fields, in this order.
        sqlsel = "select "
        sqlsel = sqlsel + " tb1.NENDO as tb1_NENDO"
        sqlsel = sqlsel + ",tb1.TUKI as tb1_TUKI"
        sqlsel = sqlsel + ",tb1.TCD as tb1_TCD"
        sqlsel = sqlsel + ",tb1.HCD as tb1_HCD"
        sqlsel = sqlsel + ",tb1.G0F091 as tb1_G0F091"
        sqlsel = sqlsel + ",tb1.G0F092 as tb1_G0F092"
        sqlsel = sqlsel + ",tb1.G0F093 as tb1_G0F093"
        sqlsel = sqlsel + ",tb1.G0F094 as tb1_G0F094"
        sqlsel = sqlsel + ",tb1.G0F095 as tb1_G0F095"
        sqlsel = sqlsel + ",tb1.G0F096 as tb1_G0F096"
        sqlsel = sqlsel + ",tb1.G0F097 as tb1_G0F097"
        sqlsel = sqlsel + ",tb1.G0F098 as tb1_G0F098"
        sqlsel = sqlsel + ",tb1.G0F099 as tb1_G0F099"
        sqlsel = sqlsel + ",tb1.G0F100 as tb1_G0F100"
        sqlsel = sqlsel + ",tb1.G0F101 as tb1_G0F101"
        sqlsel = sqlsel + ",tb1.G0F102 as tb1_G0F102"
        sqlsel = sqlsel + ",tb1.G0F103 as tb1_G0F103"
        sqlsel = sqlsel + " from GETUF0 as tb1 "
        ' An empty insurer number selects every insurer in the prefecture. Both branches keep rows
        ' only when the insurer exists in 保険者マスタ for that prefecture, its 報告マスタ G_FPD flag is 1,
        ' and HCD is not one of 901 to 914. Quotes in the month bounds are doubled. Integer.Parse
        ' runs here, before the Try block, so a non-numeric or empty prefecture number throws to
        ' the caller unwrapped.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sqlsel = sqlsel + " where " _
                + " tb1.TUKI between '" + Replace(g開始年月, "'", "''") + "' and '" + Replace(g終了年月, "'", "''") + "' " _
                + "  and " _
                + "  tb1.TCD=" + Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString + " and " _
                + "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                + "  and " _
                + "  (select G_FPD from 報告マスタ where " _
                + " TCD=tb1.TCD  " _
                + " and   HCD=tb1.HCD)=1 and " _
                + " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906'" _
                + " and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Parsing the insurer number drops leading zeros, so "013" is written into the SQL as
            ' 13.
            sqlsel = sqlsel + " where " _
                + " tb1.TUKI between '" + Replace(g開始年月, "'", "''") + "' and '" + Replace(g終了年月, "'", "''") + "' " _
                + "  and " _
                + "  tb1.TCD=" + Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString + "   and " _
                + "  tb1.HCD=" + Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString + " and " _
                + "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                + "  and " _
                + "  (select G_FPD from 報告マスタ where " _
                + " TCD=tb1.TCD  " _
                + " and   HCD=tb1.HCD)=1 and " _
                + " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906'" _
                + " and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        DGFOS07 = False
        Try
            ' The returned reader is disposed in the Finally block, on both the normal path and
            ' the error path.
            wk = db.ExecuteSql2(sqlsel)
            If wk.HasRows = True Then
                Do Until wk.Read = False
                    ' The row month is read as a Date; the cut-overs below compare it as a
                    ' yyyyMMdd string.
                    Dim g2OS As Date = wk("tb1_TUKI")
                    Dim gNENDO As Date = wk("tb1_NENDO")
                    'マスタは旧保険者番号
                    Dim rec As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & wk("tb1_TCD") & " and " & "HCD=" & wk("tb1_HCD"))
                    ' An old insurer number of "0" counts as none, so HCDNUM falls back to the
                    ' row's own HCD. For example, OLDHCD "0" with HCD 13 gives HCDNUM 13, written
                    ' later as "013".
                    If rec = "0" Then
                        rec = ""
                    End If
                    Dim HCDNUM As String = IIf(rec <> "", rec, wk("tb1_HCD"))
                    ' DCNT is incremented before anything is written, so each record goes at the
                    ' new DCNT index. ReDim Preserve grows every array to that upper bound and
                    ' keeps the earlier entries.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    sss = ""
                    ' These substrings take fixed positions from the output of GetWareki and
                    ' GetWarekiYM, so the record layout depends on the format those functions
                    ' return.
                    sss = sss + GetWareki(wk("tb1_NENDO")).Substring(5, 2) '和暦年度 12
                    sss = sss + GetWarekiYM(wk("tb1_TUKI")).Substring(5, 4)     '2 和暦年月 6
                    ' The prefecture is padded to two digits and the insurer to three; for
                    ' example, 7 and 13 give "07013".
                    sss = sss + Int32.Parse(wk("tb1_TCD")).ToString("00").ToString '1 都道府県番号2
                    sss = sss + Int32.Parse(HCDNUM).ToString("000").ToString '1 保険者 3
                    sss = sss + "F "
                    sss = sss + "07"
                    sss = sss + "1"
                    ' Because today's date is embedded as yyMMdd, the same data produces a
                    ' different record on a different run day.
                    sss = sss + Date.Today.ToString("yyMMdd").ToString
                    ' For months on or after 20020601, HIdukeWA is called with offset -3; for
                    ' earlier months it is called with -2. The comparison works on yyyyMMdd
                    ' strings.
                    sss = sss & IIf(g2OS.ToString("yyyyMMdd").ToString >= "20020601", GetWarekiYM(HIdukeWA(wk("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(wk("tb1_TUKI"), -2, "M")).Substring(5, 4))
                    ' DIV is looked up only for HCD values from "001" to "887"; otherwise a single
                    ' space is written. The three following literals add 34 spaces of padding.
                    sss = sss & IIf(wk("tb1_HCD") >= "001" And wk("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & wk("tb1_TCD") & " and " & "HCD" & "=" & wk("tb1_HCD")), " ")
                    sss = sss + "             "
                    sss = sss + "             "
                    sss = sss + "        "

                    ' Each amount becomes 13 characters: a sign character ("0" for zero or
                    ' positive, "-" for negative), then the absolute value padded to 12 digits.
                    ' For example, -1234 gives "-000000001234" and 50 gives "0000000000050".
                    sss = sss & IIf(wk("tb1_G0F091") >= 0, "0" + Math.Abs(Decimal.Parse(wk("tb1_G0F091"))).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(wk("tb1_G0F091"))).ToString("000000000000").ToString)
                    sss = sss & IIf(wk("tb1_G0F092") >= 0, "0" + Math.Abs(Decimal.Parse(wk("tb1_G0F092"))).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(wk("tb1_G0F092"))).ToString("000000000000").ToString)
                    sss = sss & IIf(wk("tb1_G0F093") >= 0, "0" + Math.Abs(Decimal.Parse(wk("tb1_G0F093"))).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(wk("tb1_G0F093"))).ToString("000000000000").ToString)

                    sss = sss & IIf(wk("tb1_G0F094") >= 0, "0" + Math.Abs(Decimal.Parse(wk("tb1_G0F094"))).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(wk("tb1_G0F094"))).ToString("000000000000").ToString)
                    sss = sss & IIf(wk("tb1_G0F095") >= 0, "0" + Math.Abs(Decimal.Parse(wk("tb1_G0F095"))).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(wk("tb1_G0F095"))).ToString("000000000000").ToString)
                    ' From December 2002 onward, G0F096 is replaced by thirteen zeros; G0F103
                    ' below follows the same rule.
                    sss = sss & If(g2OS.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(wk("tb1_G0F096") >= 0, "0" + Math.Abs(Decimal.Parse(wk("tb1_G0F096"))).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(wk("tb1_G0F096"))).ToString("000000000000").ToString))
                    sss = sss & IIf(wk("tb1_G0F097") >= 0, "0" + Math.Abs(Decimal.Parse(wk("tb1_G0F097"))).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(wk("tb1_G0F097"))).ToString("000000000000").ToString)

                    sss = sss & IIf(wk("tb1_G0F098") >= 0, "0" + Math.Abs(Decimal.Parse(wk("tb1_G0F098"))).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(wk("tb1_G0F098"))).ToString("000000000000").ToString)
                    sss = sss & IIf(wk("tb1_G0F099") >= 0, "0" + Math.Abs(Decimal.Parse(wk("tb1_G0F099"))).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(wk("tb1_G0F099"))).ToString("000000000000").ToString)
                    sss = sss & IIf(wk("tb1_G0F100") >= 0, "0" + Math.Abs(Decimal.Parse(wk("tb1_G0F100"))).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(wk("tb1_G0F100"))).ToString("000000000000").ToString)
                    sss = sss & IIf(wk("tb1_G0F101") >= 0, "0" + Math.Abs(Decimal.Parse(wk("tb1_G0F101"))).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(wk("tb1_G0F101"))).ToString("000000000000").ToString)
                    sss = sss & IIf(wk("tb1_G0F102") >= 0, "0" + Math.Abs(Decimal.Parse(wk("tb1_G0F102"))).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(wk("tb1_G0F102"))).ToString("000000000000").ToString)
                    sss = sss & If(g2OS.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(wk("tb1_G0F103") >= 0, "0" + Math.Abs(Decimal.Parse(wk("tb1_G0F103"))).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(wk("tb1_G0F103"))).ToString("000000000000").ToString))
                    ' Two zero-filled 13-character fields end the record.
                    sss = sss + "0000000000000"
                    sss = sss + "0000000000000"
                    If IsDBNull(g2OS) = True Then
                        keys1(DCNT) = gNENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = g2OS.ToString("yyyy")
                    End If
                    ' keys2 classifies the insurer: HCD 0 gives "2F1", 999 gives "2F2", 888 gives
                    ' "2F3", and any other value gives "2F4". keys3 and keys4 repeat the padded
                    ' prefecture and insurer codes used in the record body, including the old
                    ' insurer number when one exists.
                    keys2(DCNT) = IIf(wk("tb1_HCD") = 0, "2F1", IIf(wk("tb1_HCD") = 999, "2F2", IIf(wk("tb1_HCD") = 888, "2F3", "2F4")))
                    keys3(DCNT) = Int32.Parse(wk("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Int32.Parse(HCDNUM).ToString("000").ToString
                    keys5(DCNT) = "07"
                    ary(DCNT) = sss
                Loop
            End If
        Catch ex As Exception
            ' Any failure is rethrown with the method name prefixed to the message, and the
            ' original exception is kept as the inner exception.
            Throw New Exception("DGFOS07 " + ex.Message, ex)
        Finally
            If wk IsNot Nothing Then
                wk.Dispose()
            End If
        End Try
        ' True is returned whenever no exception occurs, including when no rows matched and
        ' nothing was appended.
        DGFOS07 = True
    End Function
End Class
End Namespace
