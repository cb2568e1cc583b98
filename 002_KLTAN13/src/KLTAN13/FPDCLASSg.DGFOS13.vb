' Turns monthly GETUF0 rows for one prefecture code, and optionally one insurer code, into
' fixed-width text records. Each record is appended to the class's shared ary array, and the
' parallel arrays keys1 to keys5 get entries at the same DCNT index. DGFOS13 builds a single SQL
' query and reads its rows through db.ExecuteSql2. For each row it looks up 保険者マスタ through Refer,
' then assembles the record from wareki dates, padded codes, today's date and fifteen signed
' 13-character amounts. DCNT grows by one per row read, so callers find the new entries between
' its old and new values.
Imports System.Data
Imports System.Data.DataTable
Imports System.Data.Odbc
Imports System.Math

Namespace KLTAN13
Partial Public Class FPDCLASSg

    Public Function DGFOS13(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim Sql As String = ""
        Dim str As String = ""
        ' Only the two period bounds are quoted in the SQL, so their single quotes are doubled;
        ' the code parameters are instead cut down to their digits below and inserted unquoted as
        ' numbers.
        Dim w開始年月 As String = Replace(g開始年月, "'", "''")
        Dim w終了年月 As String = Replace(g終了年月, "'", "''")

        Sql = "select "
        Sql &= " tb1.NENDO as tb1_NENDO,tb1.TUKI as tb1_TUKI,tb1.TCD as tb1_TCD,tb1.HCD as tb1_HCD,tb1.G0F181 as tb1_G0F181,tb1.G0F182 as tb1_G0F182,tb1.G0F183 as tb1_G0F183,tb1.G0F184 as tb1_G0F184,tb1.G0F185 as tb1_G0F185,tb1.G0F186 as tb1_G0F186,tb1.G0F187 as tb1_G0F187,tb1.G0F188 as tb1_G0F188,tb1.G0F189 as tb1_G0F189,tb1.G0F190 as tb1_G0F190,tb1.G0F191 as tb1_G0F191,tb1.G0F192 as tb1_G0F192,tb1.G0F193 as tb1_G0F193,tb1.G0F194 as tb1_G0F194,tb1.G0F195 as tb1_G0F195 "
        Sql &= " from GETUF0 as tb1 "
        ' With no insurer code every insurer of the prefecture is selected; both branches keep
        ' only rows whose insurer exists in 保険者マスタ, whose 報告マスタ G_FPD is 1, and whose HCD is
        ' outside 901 to 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Only the digits of the prefecture code are kept, so " 13" becomes 13; a code with no
            ' digits leaves tb1.TCD= empty, and executing the query then raises an error.
            Sql &= " where  tb1.TUKI between '" & w開始年月 & "' and '" & w終了年月 & "'   and   tb1.TCD=" & New String(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString().Where(Function(c) Char.IsDigit(c)).ToArray()) & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            Sql &= " where  tb1.TUKI between '" & w開始年月 & "' and '" & w終了年月 & "'   and   tb1.TCD=" & New String(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString().Where(Function(c) Char.IsDigit(c)).ToArray()) & "   and   tb1.HCD=" & New String(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString().Where(Function(c) Char.IsDigit(c)).ToArray()) & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        ' The function only returns True when it completes; any failure is rethrown rather than
        ' turned into False, and zero rows still return True with nothing appended.
        DGFOS13 = False
        Try
            dr = db.ExecuteSql2(Sql)
            If dr.HasRows Then
                Do Until Not dr.Read
                    Dim w月 As Date = dr("tb1_TUKI")
                    Dim w年度 As Date = dr("tb1_NENDO")
                    ' An OLDHCD of "0" counts as no old number, so the current HCD is used; a
                    ' nonzero OLDHCD replaces HCD both in the record and in keys4.
                    Dim w旧保険者番号 As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    If w旧保険者番号 = "0" Then
                        w旧保険者番号 = ""
                    End If
                    Dim w新保険者番号 As String = IIf(w旧保険者番号 <> "", w旧保険者番号, dr("tb1_HCD"))
                    ' DCNT is shared class state: each row adds one, and every array is regrown
                    ' with Preserve to hold index DCNT, which keeps them parallel.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)

                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' Record layout starts here: 2 characters of the fiscal-year wareki from index
                    ' 5, then 4 of the month wareki, the 2-digit prefecture, the 3-digit insurer,
                    ' "F ", "13", "1" and today's yyMMdd.
                    str = ""
                    str &= GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    str &= GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4)
                    ' Integer.Parse pads the prefecture to two digits, so 3 gives "03"; a
                    ' non-numeric value throws and ends the whole run.
                    str &= Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    str &= Integer.Parse(w新保険者番号).ToString("000").ToString
                    str &= "F "
                    str &= "13"
                    str &= "1"
                    str &= Date.Today.ToString("yyMMdd").ToString
                    ' Months from June 2002 on pass an offset of -3 with unit "M" to HIdukeWA,
                    ' earlier months -2; the test compares yyyyMMdd strings, which sort the same
                    ' way as the dates.
                    str &= IIf(w月.ToString("yyyyMMdd").ToString >= "20020601",
                               GetWarekiYM(HIdukeWA(dr("tb1_TUKI"), -3, "M")).Substring(5, 4),
                               GetWarekiYM(HIdukeWA(dr("tb1_TUKI"), -2, "M")).Substring(5, 4))
                    ' Insurer codes from 001 to 887 append the DIV value of 保険者マスタ, and any other
                    ' code appends one space.
                    str &= IIf(dr("tb1_HCD") >= "001" And dr("tb1_HCD") <= "887",
                               Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " and " & "HCD" & "=" & dr("tb1_HCD")),
                               " ")
                    ' Three blank fields of 13, 13 and 8 spaces hold the fixed positions of the
                    ' amounts that follow.
                    str &= "             "
                    str &= "             "
                    str &= "        "

                    ' Each amount is a sign character, "0" or "-", followed by the absolute value
                    ' padded to 12 digits: -1234 gives "-000000001234" and 0 gives
                    ' "0000000000000"; a value over 12 digits makes the record longer.
                    str &= IIf(dr("tb1_G0F181") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F181"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F181"))).ToString("000000000000").ToString)
                    str &= IIf(dr("tb1_G0F182") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F182"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F182"))).ToString("000000000000").ToString)
                    ' From December 2002 on, G0F183 to G0F188, G0F191 and G0F194 are written as
                    ' thirteen zeros whatever value is stored.
                    str &= If(w月.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(dr("tb1_G0F183") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F183"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F183"))).ToString("000000000000").ToString))
                    str &= If(w月.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(dr("tb1_G0F184") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F184"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F184"))).ToString("000000000000").ToString))
                    str &= If(w月.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(dr("tb1_G0F185") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F185"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F185"))).ToString("000000000000").ToString))
                    str &= If(w月.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(dr("tb1_G0F186") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F186"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F186"))).ToString("000000000000").ToString))
                    str &= If(w月.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(dr("tb1_G0F187") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F187"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F187"))).ToString("000000000000").ToString))
                    str &= If(w月.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(dr("tb1_G0F188") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F188"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F188"))).ToString("000000000000").ToString))
                    str &= IIf(dr("tb1_G0F189") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F189"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F189"))).ToString("000000000000").ToString)
                    str &= IIf(dr("tb1_G0F190") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F190"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F190"))).ToString("000000000000").ToString)
                    str &= If(w月.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(dr("tb1_G0F191") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F191"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F191"))).ToString("000000000000").ToString))
                    str &= IIf(dr("tb1_G0F192") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F192"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F192"))).ToString("000000000000").ToString)
                    str &= IIf(dr("tb1_G0F193") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F193"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F193"))).ToString("000000000000").ToString)
                    str &= If(w月.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(dr("tb1_G0F194") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F194"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F194"))).ToString("000000000000").ToString))
                    str &= IIf(dr("tb1_G0F195") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F195"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F195"))).ToString("000000000000").ToString)

                    If IsDBNull(w月) Then
                        keys1(DCNT) = w年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = w月.ToString("yyyy")
                    End If
                    ' keys2 groups the record by insurer code: 0 gives 2F1, 999 gives 2F2, 888
                    ' gives 2F3, and any other code gives 2F4.
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "2F1", IIf(dr("tb1_HCD") = 999, "2F2", IIf(dr("tb1_HCD") = 888, "2F3", "2F4")))
                    ' keys3 and keys4 repeat the padded codes written into the record, so keys4
                    ' also carries the old insurer number when one exists.
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(w新保険者番号).ToString("000").ToString
                    keys5(DCNT) = "13"

                    ' The finished record is stored at the same DCNT index as its key entries.
                    ary(DCNT) = str
                Loop
            End If
        Catch ex As Exception
            ' The message gains the prefix "DGFOS13 ", and the original exception is kept as
            ' InnerException.
            Throw New Exception("DGFOS13 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop succeeded or failed; it is still Nothing if
            ' ExecuteSql2 threw.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
        Return True
    End Function
End Class
End Namespace
