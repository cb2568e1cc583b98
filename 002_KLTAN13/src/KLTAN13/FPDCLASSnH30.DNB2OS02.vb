' Reads rows of NENB2 for a range of fiscal years and one prefecture, optionally narrowed to one
' insurer, and turns each row into a fixed-width text record. Each record is appended to the
' class-level array ary after DCNT is raised by one, with key values stored at the same index in
' keys1 to keys5, so successive calls keep adding to the same arrays. A row qualifies only if its
' insurer exists in 保険者マスタ, its 報告マスタ row has N_FPD = 1, and its HCD is not one of 901 to 914.
' Refer and GetWareki supply the old insurer code, the DIV digit and the year part of the record.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ' 配列初期値
    '    undef
    ' マージ用


    Public Function DNB2OS02(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim dr As OdbcDataReader = Nothing
        Dim SqlSelect As String

        Dim iDataTuki As Date : Dim iDataNendo As Date

        Dim w As String
        Dim tHCD As String
        Dim WRECNO As String

        ' 作業域
        SqlSelect = ""
        WRECNO = ""

        SqlSelect = "select "
        SqlSelect = SqlSelect & " tb1.NENDO as tb1_NENDO"
        SqlSelect = SqlSelect & ",tb1.TCD as tb1_TCD"
        SqlSelect = SqlSelect & ",tb1.HCD as tb1_HCD"
        SqlSelect = SqlSelect & ",tb1.N0P016 as tb1_N0P016"
        SqlSelect = SqlSelect & ",tb1.N0P017 as tb1_N0P017"
        SqlSelect = SqlSelect & ",tb1.N0P018 as tb1_N0P018"
        SqlSelect = SqlSelect & ",tb1.N0P019 as tb1_N0P019"
        SqlSelect = SqlSelect & ",tb1.N0P020 as tb1_N0P020"
        SqlSelect = SqlSelect & ",tb1.N0P021 as tb1_N0P021"
        SqlSelect = SqlSelect & ",tb1.N0P022 as tb1_N0P022"
        SqlSelect = SqlSelect & ",tb1.N0P023 as tb1_N0P023"
        SqlSelect = SqlSelect & ",tb1.N0P024 as tb1_N0P024"
        SqlSelect = SqlSelect & ",tb1.N0P025 as tb1_N0P025"
        SqlSelect = SqlSelect & ",tb1.N0P026 as tb1_N0P026"
        SqlSelect = SqlSelect & ",tb1.N0P027 as tb1_N0P027"
        SqlSelect = SqlSelect & ",tb1.N0P028 as tb1_N0P028"
        SqlSelect = SqlSelect & ",tb1.N0P029 as tb1_N0P029"
        SqlSelect = SqlSelect & ",tb1.N0P030 as tb1_N0P030"
        SqlSelect = SqlSelect & ",tb1.TUKI As tb1_TUKI"
        SqlSelect = SqlSelect & " from NENB2 as tb1 "
        ' An empty insurer number selects every qualifying insurer of the prefecture. Otherwise
        ' HCD is filtered as well. The year strings have their quotes doubled, and the prefecture
        ' and insurer values pass through Val, so only their leading number reaches the SQL; for
        ' example Val("abc") gives 0.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SqlSelect = SqlSelect & " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                & "  and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " " _
                & "and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " _
                & "and " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' " _
                & "and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            SqlSelect = SqlSelect & " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'  " _
                & " and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "  " _
                & " and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & " " _
                & "and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " _
                & "and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' " _
                & "and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        DNB2OS02 = False
        Try
            ' If the query throws, control goes to the Catch block, which rethrows. The method
            ' therefore either returns True or throws, and the False set just above is never
            ' returned.
            dr = db.ExecuteSql2(SqlSelect, -1) '実行

            ' With no rows, DCNT and the arrays are left exactly as they were.
            If dr.HasRows = True Then
                ' 最初の月度の処理
                While dr.Read '抽出データの読込
                    ' The date is reset for each row so that a null TUKI cannot inherit the
                    ' previous row's month.
                    iDataTuki = New Date(0)
                    If IsDBNull(dr("tb1_TUKI")) = False Then
                        iDataTuki = dr("tb1_TUKI")
                    End If
                    iDataNendo = dr("tb1_NENDO")

                    ' A Refer result of "0" is treated the same as no old code. In either case the
                    ' row's own HCD is used for the record and for keys4.
                    tHCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    If tHCD = "0" Then
                        tHCD = ""
                    End If
                    w = IIf(tHCD <> "", tHCD, dr("tb1_HCD"))
                    ' The new entry goes at index DCNT, which is the arrays' new upper bound.
                    ' Preserve keeps the entries from earlier rows and earlier calls.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    WRECNO = ""              'レコード識別情報
                    ' This takes the two characters starting at index 5 of the GetWareki result,
                    ' which throws if that result is shorter than 7 characters.
                    WRECNO = WRECNO & GetWareki(dr("tb1_NENDO")).Substring(5, 2)    '年度
                    WRECNO = WRECNO & "0000"                    '月
                    ' Both codes are zero-padded. For example, TCD 7 gives "07" and insurer 12
                    ' gives "012". A code with more digits than the pattern is written at full
                    ' length, which shifts every later column.
                    WRECNO = WRECNO & Integer.Parse(dr("tb1_TCD")).ToString("00").ToString    '都道府県
                    WRECNO = WRECNO & Integer.Parse(w).ToString("000").ToString    '保険者
                    WRECNO = WRECNO & "B2"                      '票種
                    WRECNO = WRECNO & "02"                      '様式
                    WRECNO = WRECNO & "2"                      '単票
                    ' Today's date is part of the record, so the same data produces different
                    ' strings on different days.
                    WRECNO = WRECNO & Date.Today.ToString("yyMMdd").ToString
                    WRECNO = WRECNO & "0000"                    '枝番
                    ' Insurer codes 0, 888 and 999 always get "0". Any other code gets the DIV
                    ' value from 保険者マスタ, turned into a number by adding 0 and then written with no
                    ' padding.
                    WRECNO = WRECNO & IIf((dr("tb1_HCD") = 0 Or dr("tb1_HCD") = 888 Or dr("tb1_HCD") = 999),
                    "0", (Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0).ToString("0").ToString)    '保険者コード

                    ' The three fillers add 34 spaces in total (13 + 13 + 8) before the numeric
                    ' fields.
                    WRECNO = WRECNO & "             "           '空白
                    WRECNO = WRECNO & "             "           '空白
                    WRECNO = WRECNO & "        "           '空白
                    ' Each of the 15 numeric fields takes 13 characters: a sign character ("0" for
                    ' zero or positive, "-" for negative) followed by 12 zero-padded digits of the
                    ' absolute value. For example, -1234 becomes "-000000001234".
                    WRECNO = WRECNO & IIf(dr("tb1_N0P016") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0P016"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0P016"))).ToString("000000000000"))
                    WRECNO = WRECNO & IIf(dr("tb1_N0P017") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0P017"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0P017"))).ToString("000000000000"))
                    WRECNO = WRECNO & IIf(dr("tb1_N0P018") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0P018"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0P018"))).ToString("000000000000"))
                    WRECNO = WRECNO & IIf(dr("tb1_N0P019") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0P019"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0P019"))).ToString("000000000000"))
                    WRECNO = WRECNO & IIf(dr("tb1_N0P020") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0P020"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0P020"))).ToString("000000000000"))
                    WRECNO = WRECNO & IIf(dr("tb1_N0P021") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0P021"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0P021"))).ToString("000000000000"))
                    ' N0P022 to N0P027 are multiplied by 100 before formatting, so 12.5 is written
                    ' as "0000000001250". Any fraction still left after scaling is rounded away by
                    ' the integer format.
                    WRECNO = WRECNO & IIf(dr("tb1_N0P022") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0P022") * 100)).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0P022") * 100)).ToString("000000000000"))
                    WRECNO = WRECNO & IIf(dr("tb1_N0P023") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0P023") * 100)).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0P023") * 100)).ToString("000000000000"))
                    WRECNO = WRECNO & IIf(dr("tb1_N0P024") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0P024") * 100)).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0P024") * 100)).ToString("000000000000"))
                    WRECNO = WRECNO & IIf(dr("tb1_N0P025") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0P025") * 100)).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0P025") * 100)).ToString("000000000000"))
                    WRECNO = WRECNO & IIf(dr("tb1_N0P026") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0P026") * 100)).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0P026") * 100)).ToString("000000000000"))
                    WRECNO = WRECNO & IIf(dr("tb1_N0P027") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0P027") * 100)).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0P027") * 100)).ToString("000000000000"))
                    ' N0P028 to N0P030 are written unscaled, like N0P016 to N0P021.
                    WRECNO = WRECNO & IIf(dr("tb1_N0P028") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0P028"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0P028"))).ToString("000000000000"))
                    WRECNO = WRECNO & IIf(dr("tb1_N0P029") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0P029"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0P029"))).ToString("000000000000"))
                    WRECNO = WRECNO & IIf(dr("tb1_N0P030") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0P030"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0P030"))).ToString("000000000000"))

                    ' New Date(0) equals Date.MinValue, so NENDO is used when TUKI was null. Both
                    ' values are set from each row, so every record from one call gets its own
                    ' row's keys1.
                    If iDataTuki = Date.MinValue Then
                        keys1(DCNT) = iDataNendo.ToString("yyyy")
                    Else
                        keys1(DCNT) = iDataTuki.ToString("yyyy")
                    End If
                    ' keys2 and keys5 are constants for every record this method adds. keys3 and
                    ' keys4 repeat the prefecture and insurer parts of the record.
                    keys2(DCNT) = "222"
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(w).ToString("000").ToString
                    keys5(DCNT) = "02"
                    ary(DCNT) = WRECNO
                End While
            End If

        Catch ex As System.Exception
            ' The method name is added to the front of the message, and the original exception is
            ' kept as the inner exception.
            Throw New Exception("DNB2OS02 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both the normal path and the failing path. It stays
            ' Nothing only if ExecuteSql2 threw before returning.
            If dr IsNot Nothing Then dr.Dispose()

        End Try


        ' This line is reached both after an empty result and after a full read. True therefore
        ' means the query ran, not that any records were added.
        DNB2OS02 = True

        Return DNB2OS02
    End Function

End Class
End Namespace
