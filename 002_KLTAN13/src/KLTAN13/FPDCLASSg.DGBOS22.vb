' Builds fixed-width past-year public-expense claim records from the GETUB02 monthly table and
' appends each record to the class's shared ary array. For every row it also fills the parallel
' keys1 to keys5 arrays at the same index. Rows are read in one query filtered by month range,
' prefecture and optionally insurer, then formatted field by field. DCNT is the shared counter
' that ties each record to its keys, and it keeps growing across calls.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSg

#Region "過年度請求"
    Public Function DGBOS22(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                            ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean


        '２）過年度公費請求ファイルを作成
        Dim dr As OdbcDataReader = Nothing
        Dim SqlCmd As String = ""

        Dim outStr As String = ""

        SqlCmd = "select "
        SqlCmd &= " tb1.NENDO as tb1_NENDO"
        SqlCmd &= ",tb1.TUKI as tb1_TUKI"
        SqlCmd &= ",tb1.TCD as tb1_TCD"
        SqlCmd &= ",tb1.HCD as tb1_HCD"
        SqlCmd &= ",tb1.G0B316 as tb1_G0B316"
        SqlCmd &= ",tb1.G0B317 as tb1_G0B317"
        SqlCmd &= ",tb1.G0B318 as tb1_G0B318"
        SqlCmd &= ",tb1.G0B319 as tb1_G0B319"
        SqlCmd &= ",tb1.G0B320 as tb1_G0B320"
        SqlCmd &= ",tb1.G0B321 as tb1_G0B321"
        SqlCmd &= ",tb1.G0B322 as tb1_G0B322"
        SqlCmd &= ",tb1.G0B323 as tb1_G0B323"
        SqlCmd &= ",tb1.G0B325 as tb1_G0B325"
        SqlCmd &= ",tb1.G0B328 as tb1_G0B328"
        SqlCmd &= ",tb1.G0B329 as tb1_G0B329"
        SqlCmd &= ",tb1.G0B330 as tb1_G0B330"
        SqlCmd &= " from GETUB02 as tb1 "

        ' Both branches build the same filter; the only difference is that a non-empty insurer
        ' number adds an exact HCD match.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then

            ' Single quotes are doubled so the month strings stay inside the SQL literal; the
            ' range includes both ends.
            SqlCmd &= " where  tb1.TUKI between '" & g開始年月.Replace("'", "''") & "' and '" & g終了年月.Replace("'", "''") & "'" '--年月指定

            ' Val turns the code into a number, so "13" gives 13 and an empty or non-numeric
            ' string gives 0.
            SqlCmd &= "   and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString

            SqlCmd &= " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            ' A row is kept only when the report master has G_FPD = 1 for its prefecture and
            ' insurer pair.
            SqlCmd &= " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1"

            SqlCmd &= " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')  "

            SqlCmd &= " and tb1.NENDO >= '2018/01/01'"
        Else

            SqlCmd &= " where  tb1.TUKI between '" & g開始年月.Replace("'", "''") & "' and '" & g終了年月.Replace("'", "''") & "'" '--年月指定

            SqlCmd &= "   and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString

            SqlCmd &= "   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString

            SqlCmd &= " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            SqlCmd &= " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1"

            SqlCmd &= " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')  "

            SqlCmd &= " and tb1.NENDO >= '2018/01/01'"

        End If


        DGBOS22 = False

        Try

            dr = db.ExecuteSql2(SqlCmd)

            ' With no rows, DCNT and the arrays stay as they were and the method still returns
            ' True.
            If dr.HasRows Then

                Do Until dr.Read() = False

                    Dim gﾐﾂｷ As Date = dr("tb1_TUKI")
                    Dim gﾈﾝﾄﾞ As Date = dr("tb1_NENDO")

                    ' A non-empty OLDHCD other than "0" replaces the current insurer code in the
                    ' record and in keys4.
                    Dim OLDHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    If OLDHCD = "0" Then OLDHCD = ""
                    Dim wﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String = IIf(OLDHCD <> "", OLDHCD, dr("tb1_HCD"))

                    ' DCNT is incremented before the resize, so index DCNT is the new last slot;
                    ' ReDim Preserve keeps entries from earlier rows and calls, and all seven
                    ' arrays stay the same length.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    outStr = ""

                    ' These offsets assume the fixed layout of the strings returned by GetWareki
                    ' and GetWarekiYM.
                    outStr &= GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    outStr &= GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4)
                    ' Zero-padded to two digits, so 7 becomes "07"; a non-numeric TCD throws here.
                    outStr &= Integer.Parse(dr("tb1_TCD")).ToString("00").ToString

                    ' Zero-padded to three digits, so 12 becomes "012".
                    outStr &= Integer.Parse(wﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString("000").ToString

                    outStr &= "B "
                    outStr &= "22"
                    outStr &= "1"

                    ' The creation date is today's date, so the same data produces different
                    ' records on different days.
                    outStr &= DateTime.Today.ToString("yyMMdd").ToString

                    outStr &= GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4)

                    ' HCD is compared as text, so "001" through "887" fetch DIV from the insurer
                    ' master and any other code gets a single space. IIf evaluates both branches,
                    ' so Refer runs for every row.
                    outStr &= IIf(dr("tb1_HCD") >= "001" And dr("tb1_HCD") <= "887",
                                   Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " and " & "HCD" & "=" & dr("tb1_HCD")), " ")

                    ' Blank filler of 13, 13 and 8 characters.
                    outStr &= "             "
                    outStr &= "             "
                    outStr &= "        "

                    ' Each amount takes 13 characters: a sign character ("0" or "-") followed by
                    ' the absolute value padded to 12 digits. For example, -1234 gives
                    ' "-000000001234" and 500 gives "0000000000500".
                    outStr &= IIf(dr("tb1_G0B316") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B316") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B316") + 0)).ToString("000000000000").ToString)
                    outStr &= IIf(dr("tb1_G0B317") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B317") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B317") + 0)).ToString("000000000000").ToString)
                    outStr &= IIf(dr("tb1_G0B318") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B318") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B318") + 0)).ToString("000000000000").ToString)

                    outStr &= IIf(dr("tb1_G0B319") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B319") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B319") + 0)).ToString("000000000000").ToString)
                    outStr &= IIf(dr("tb1_G0B320") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B320") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B320") + 0)).ToString("000000000000").ToString)
                    outStr &= IIf(dr("tb1_G0B321") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B321") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B321") + 0)).ToString("000000000000").ToString)

                    outStr &= IIf(dr("tb1_G0B322") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B322") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B322") + 0)).ToString("000000000000").ToString)

                    outStr &= IIf(dr("tb1_G0B323") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B323") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B323") + 0)).ToString("000000000000").ToString)

                    outStr &= "0000000000000"                                                                            '  レセプト件数(処方箋) (13)

                    outStr &= IIf(dr("tb1_G0B325") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B325") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B325") + 0)).ToString("000000000000").ToString)

                    outStr &= "0000000000000"                                                                            '  療養の給付点数 (13)
                    outStr &= "0000000000000"                                                                            '  医療に要した費用 (13)

                    outStr &= IIf(dr("tb1_G0B328") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B328") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B328") + 0)).ToString("000000000000").ToString)
                    outStr &= IIf(dr("tb1_G0B329") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B329") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B329") + 0)).ToString("000000000000").ToString)
                    outStr &= IIf(dr("tb1_G0B330") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B330") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B330") + 0)).ToString("000000000000").ToString)

                    ' keys1 stores a four-digit year taken from the treatment month or the
                    ' fiscal-year date.
                    If IsDBNull(gﾐﾂｷ) = True Then
                        keys1(DCNT) = gﾈﾝﾄﾞ.ToString("yyyy")
                    Else
                        keys1(DCNT) = gﾐﾂｷ.ToString("yyyy")
                    End If

                    '----------------診療年月
                    '診療年月が4月、5月の場合に相違する。
                    keys2(DCNT) = IIf(((gﾐﾂｷ.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04") Or (gﾐﾂｷ.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05")) And
                                            (gﾈﾝﾄﾞ.ToString("yyyyMMdd").ToString.Substring(0, 4) <> gﾐﾂｷ.ToString("yyyyMMdd").ToString.Substring(0, 4)),
                                       IIf(dr("tb1_HCD") = 0, "1B1", IIf(dr("tb1_HCD") = 999, "1B2", IIf(dr("tb1_HCD") = 888, "1B3", "1B4"))),
                                       IIf(dr("tb1_HCD") = 0, "2B1", IIf(dr("tb1_HCD") = 999, "2B2", IIf(dr("tb1_HCD") = 888, "2B3", "2B4"))))

                    ' keys3 and keys4 repeat the padded prefecture and insurer codes written into
                    ' the record, and keys5 repeats its "22" type code.
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString

                    keys4(DCNT) = Integer.Parse(wﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString("000").ToString

                    keys5(DCNT) = "22"

                    '----------------一件データ
                    ary(DCNT) = outStr

                Loop

            End If


        Catch ex As Exception
            ' Failures are rethrown with the method name added in front, and the original
            ' exception is kept as InnerException.
            Throw New Exception("DGBOS22 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finishes or fails.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        ' The method returns True whenever it completes; errors reach the caller as exceptions
        ' rather than as False.
        DGBOS22 = True

    End Function
#End Region


End Class
End Namespace
