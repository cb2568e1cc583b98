' Reads NENE0 rows for one TCD (and optionally one HCD) within a NENDO range and turns each row
' into a fixed-width text record. The SQL is built by string concatenation and run through
' db.ExecuteSql2. Per row, Refer looks up OLDHCD and DIV in 保険者マスタ. Each record is appended to the
' class's shared arrays ary and keys1 to keys5, indexed by the shared counter DCNT, so results
' from earlier calls are kept and later ones add after them.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    Public Function DNEOS02(ByVal g開始年度 As String, ByVal g終了年度 As String,
                           ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim dr As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim recs As String = ""
        ' Doubling single quotes lets the year strings sit inside the quoted SQL literals of the
        ' between clause.
        Dim w開始年度 As String = g開始年度.Replace("'", "''")
        Dim w終了年度 As String = g終了年度.Replace("'", "''")
        ' The TCD value goes into the SQL unquoted, so it is parsed to an integer first; "013"
        ' becomes "13", and non-numeric input throws here before any query runs.
        Dim wﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String = Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString()

        sql = "select "
        sql = sql & " tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.N0E016 as tb1_N0E016"
        sql = sql & ",tb1.N0E017 as tb1_N0E017"
        sql = sql & ",tb1.N0E018 as tb1_N0E018"
        sql = sql & ",tb1.N0E019 as tb1_N0E019"
        sql = sql & ",tb1.N0E020 as tb1_N0E020"
        sql = sql & ",tb1.N0E021 as tb1_N0E021"
        sql = sql & ",tb1.N0E022 as tb1_N0E022"
        sql = sql & ",tb1.N0E023 as tb1_N0E023"
        sql = sql & ",tb1.N0E024 as tb1_N0E024"
        sql = sql & ",tb1.N0E025 as tb1_N0E025"
        sql = sql & ",tb1.N0E026 as tb1_N0E026"
        sql = sql & ",tb1.N0E027 as tb1_N0E027"
        sql = sql & ",tb1.N0E028 as tb1_N0E028"
        sql = sql & ",tb1.N0E029 as tb1_N0E029"
        sql = sql & ",tb1.N0E030 as tb1_N0E030"
        sql = sql & ",tb1.TUKI As tb1_TUKI"
        sql = sql & " from NENE0 as tb1 "
        ' An empty gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ selects every HCD for the TCD; otherwise only that HCD, parsed
        ' like the TCD. Both branches require a matching 保険者マスタ row and N_FPD=1 in 報告マスタ, and both
        ' exclude HCD 901 to 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            '全体
            sql = sql & " where  tb1.NENDO between '" & w開始年度 & "' and '" & w終了年度 & "'  " &
                        " and   tb1.TCD=" & wﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and  " &
                        " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                        " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                        " and  (tb1.HCD<>'901'" &
                        " and tb1.HCD<>'902'" &
                        " and tb1.HCD<>'903'" &
                        " and tb1.HCD<>'904'" &
                        " and tb1.HCD<>'905'" &
                        " and tb1.HCD<>'906'" &
                        " and tb1.HCD<>'907'" &
                        " and tb1.HCD<>'908'" &
                        " and tb1.HCD<>'909'" &
                        " and tb1.HCD<>'910'" &
                        " and tb1.HCD<>'911'" &
                        " and tb1.HCD<>'912'" &
                        " and tb1.HCD<>'913'" &
                        " and tb1.HCD<>'914')"
        Else
            sql = sql & " where  tb1.NENDO between '" & w開始年度 & "' and '" & w終了年度 & "'  " &
                        " and   tb1.TCD=" & wﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & "  " &
                        " and   tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() & " and  " &
                        " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                        " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                        " and  (tb1.HCD<>'901'" &
                        " and tb1.HCD<>'902'" &
                        " and tb1.HCD<>'903'" &
                        " and tb1.HCD<>'904'" &
                        " and tb1.HCD<>'905'" &
                        " and tb1.HCD<>'906'" &
                        " and tb1.HCD<>'907'" &
                        " and tb1.HCD<>'908'" &
                        " and tb1.HCD<>'909'" &
                        " and tb1.HCD<>'910'" &
                        " and tb1.HCD<>'911'" &
                        " and tb1.HCD<>'912'" &
                        " and tb1.HCD<>'913'" &
                        " and tb1.HCD<>'914') "

        End If

        DNEOS02 = False

        Try
            dr = db.ExecuteSql2(sql, -1)

            If dr.HasRows Then
                Do While dr.Read

                    Dim t As DateTime = New DateTime(0)
                    If Not IsDBNull(dr("tb1_TUKI")) Then
                        t = CDate(dr("tb1_TUKI"))
                    End If
                    ' NENDO must be convertible to DateTime, or the cast throws and is rewrapped
                    ' by the catch.
                    Dim dd As DateTime = CType(dr("tb1_NENDO"), DateTime)

                    '旧保険者番号
                    Dim wHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    ' An OLDHCD of "0" is treated as no old code, so srHCD falls back to the row's
                    ' own HCD; an OLDHCD of "123" would replace it.
                    If wHCD = "0" Then
                        wHCD = ""
                    End If
                    Dim srHCD As String = IIf(wHCD <> "", wHCD, dr("tb1_HCD"))

                    ' DCNT is raised before the arrays are resized, so this row's data always
                    ' lands at the new upper bound DCNT.
                    DCNT = DCNT + 1
                    'レコード種別の設定
                    ReDim Preserve ary(DCNT)
                    ' keys0 is resized to stay the same length as the others but is not assigned
                    ' here.
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    recs = ""
                    '初めの「01」はheadquarted後加算
                    recs = recs & GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    recs = recs & "0000"
                    ' Zero-padding keeps the width fixed: TCD 1 gives "01", and srHCD 7 gives
                    ' "007".
                    recs = recs & Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    recs = recs & Integer.Parse(srHCD).ToString("000").ToString
                    recs = recs & "E "
                    recs = recs & "02"
                    recs = recs & "2"
                    ' Today's date, not a row value, so identical data yields different records on
                    ' different days.
                    recs = recs & Date.Today.ToString("yyMMdd").ToString
                    recs = recs & "0000"
                    ' HCD 0, 888 and 999 get "0". Other HCDs take DIV from 保険者マスタ, which is forced
                    ' numeric by adding 0R and written with no decimals; for example, DIV "2"
                    ' gives "2".
                    recs = recs & IIf(dr("tb1_HCD") = 0 Or dr("tb1_HCD") = 888 Or dr("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0R).ToString("0").ToString)

                    ' 34 blanks of filler (13+13+8) keep the fields after it at fixed offsets.
                    recs = recs & "             "
                    recs = recs & "             "
                    recs = recs & "        "

                    '費用改正項目
                    recs = recs & IIf(dr("tb1_N0E016") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0E016"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0E016"))).ToString("000000000000"))
                    ' Fixed-width yyyyMMdd strings compare in date order. Up to 2001-01-01 the
                    ' value is written, and after that it is 13 zeros without reading the column.
                    recs = recs & If(dd.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_N0E017") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0E017"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0E017"))).ToString("000000000000")), "0000000000000")
                    recs = recs & If(dd.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_N0E018") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0E018"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0E018"))).ToString("000000000000")), "0000000000000")
                    recs = recs & If(dd.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_N0E019") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0E019"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0E019"))).ToString("000000000000")), "0000000000000")
                    ' N0E020 is written for every NENDO, unlike its neighbours, which are zeroed
                    ' after 2001-01-01.
                    recs = recs & IIf(dr("tb1_N0E020") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0E020"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0E020"))).ToString("000000000000"))
                    recs = recs & If(dd.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_N0E021") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0E021"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0E021"))).ToString("000000000000")), "0000000000000")
                    recs = recs & If(dd.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_N0E022") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0E022"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0E022"))).ToString("000000000000")), "0000000000000")
                    recs = recs & If(dd.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_N0E023") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0E023"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0E023"))).ToString("000000000000")), "0000000000000")
                    recs = recs & If(dd.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_N0E024") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0E024"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0E024"))).ToString("000000000000")), "0000000000000")
                    recs = recs & If(dd.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_N0E025") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0E025"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0E025"))).ToString("000000000000")), "0000000000000")
                    recs = recs & If(dd.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_N0E026") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0E026"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0E026"))).ToString("000000000000")), "0000000000000")
                    ' N0E027 and N0E028 use a later cutoff: values are written up to 2017-01-01
                    ' and zeroed after that.
                    recs = recs & If(dd.ToString("yyyyMMdd") <= "20170101", IIf(dr("tb1_N0E027") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0E027"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0E027"))).ToString("000000000000")), "0000000000000")
                    recs = recs & If(dd.ToString("yyyyMMdd") <= "20170101", IIf(dr("tb1_N0E028") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0E028"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0E028"))).ToString("000000000000")), "0000000000000")
                    ' N0E029 and N0E030 are written for every NENDO.
                    recs = recs & IIf(dr("tb1_N0E029") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0E029"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0E029"))).ToString("000000000000"))
                    recs = recs & IIf(dr("tb1_N0E030") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0E030"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0E030"))).ToString("000000000000"))

                    ' keys1 holds the year of TUKI when it is present, otherwise the year of
                    ' NENDO.
                    If t = New DateTime() Then
                        keys1(DCNT) = dd.ToString("yyyy")
                    Else
                        keys1(DCNT) = t.ToString("yyyy")
                    End If
                    ' keys2 is chosen from the row's own HCD, not srHCD: 0 gives "151", 999 gives
                    ' "152", 888 gives "153", and anything else gives "251".
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "151", IIf(dr("tb1_HCD") = 999, "152", IIf(dr("tb1_HCD") = 888, "153", "251")))
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    ' keys4 uses the same padded srHCD as the record, so an old code replaces the
                    ' current one in both.
                    keys4(DCNT) = Integer.Parse(srHCD).ToString("000").ToString
                    keys5(DCNT) = "02"
                    ' The record shares index DCNT with its keys, which ties them together for
                    ' later use of these arrays.
                    ary(DCNT) = recs
                Loop
            End If
        Catch ex As Exception
            ' Prefixes the method name and keeps the original as the inner exception; rows
            ' appended before the failure stay in the arrays, and DCNT stays raised.
            Throw New Exception("DNEOS02 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure; it stays Nothing if ExecuteSql2
            ' threw before returning one.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        DNEOS02 = True

    End Function

End Class
End Namespace
