' Builds one fixed-width text record per NENB0 row within a fiscal-year range for one prefecture,
' and optionally for one insurer. Each record goes into the class-level array ary, with parallel
' keys1 to keys5 at the same DCNT index. The query keeps only rows whose insurer exists in 保険者マスタ,
' has N_FPD=1 in 報告マスタ, and is not HCD 901 to 914. For each row the method swaps in the old
' insurer number when one is set, lays out the fields in order, and grows all seven arrays
' together. Errors are rethrown with the method name, and the reader is always disposed.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

#Region "LGW1"

    ''' <summary>
    ''' NENB0→LGW1
    ''' リスト作成
    ''' </summary>
    Public Function DNBOS13(g開始年度 As String, g終了年度 As String,
                            gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 returned a reader
        ' before any failure.
        Dim dr As OdbcDataReader = Nothing
        Dim S0 As String = ""
        Dim X As String = ""

        ' The tb1_ aliases are the names the loop reads by, so renaming a column means changing
        ' both places.
        S0 = "select "
        S0 &= " tb1.NENDO as tb1_NENDO"
        S0 &= ",tb1.TCD as tb1_TCD"
        S0 &= ",tb1.HCD as tb1_HCD"
        S0 &= ",tb1.N0B181 as tb1_N0B181"
        S0 &= ",tb1.N0B182 as tb1_N0B182"
        S0 &= ",tb1.N0B185 as tb1_N0B185"
        S0 &= ",tb1.N0B186 as tb1_N0B186"
        S0 &= ",tb1.N0B187 as tb1_N0B187"
        S0 &= ",tb1.N0B188 as tb1_N0B188"
        S0 &= ",tb1.N0B189 as tb1_N0B189"
        S0 &= ",tb1.N0B190 as tb1_N0B190"
        S0 &= ",tb1.N0B191 as tb1_N0B191"
        S0 &= ",tb1.N0B192 as tb1_N0B192"
        S0 &= ",tb1.N0B193 as tb1_N0B193"
        S0 &= ",tb1.N0B194 as tb1_N0B194"
        S0 &= ",tb1.N0B195 as tb1_N0B195"
        S0 &= ",tb1.TUKI As tb1_TUKI"


        S0 &= " from NENB0 as tb1 "

        ' An empty insurer number selects every insurer of the prefecture. Year bounds are quoted,
        ' with single quotes doubled. TCD and HCD go through Val, so "13a" becomes 13 and an empty
        ' string becomes 0.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            S0 &= " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
            "  and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString &
            " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
            " and  " & "(select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " &
            " and  " & "(tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"

        Else
            ' Same filter as the branch above, narrowed to one insurer by a numeric HCD match.
            S0 &= " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
            "  and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString &
            "   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString &
            " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
            " and  " & "(select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " &
            " and  " & "(tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If

        Try
            dr = db.ExecuteSql2(S0, -1)
            ' With no rows the method returns True and leaves DCNT and the arrays unchanged.
            If dr.HasRows Then
                Do Until Not dr.Read

                    Dim T1s As Date
                    Dim T0s As New Date

                    ' A null TUKI leaves T0s at the default Date value, which the key step further
                    ' down tests for.
                    If IsDBNull(dr("tb1_TUKI")) = False Then
                        T0s = dr("tb1_TUKI")
                    End If

                    ' NENDO must convert to Date, because the cutoff test on fields J to T and
                    ' keys1 both read T1s.
                    T1s = dr("tb1_NENDO")

                    Dim W0HCD As String

                    ' An OLDHCD of "0" counts as no old number, so W1HCD falls back to the row's
                    ' own HCD. For example, HCD 123 with OLDHCD 45 writes "045" into the record
                    ' and into keys4.
                    W0HCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    If W0HCD = "0" Then W0HCD = ""

                    Dim W1HCD As String
                    W1HCD = IIf(W0HCD <> "", W0HCD, dr("tb1_HCD"))

                    ' DCNT is incremented before use, so each new record lands one slot past the
                    ' previous count. All seven arrays are resized to the same bound so indexes
                    ' stay aligned.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)

                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    X = ""
                    ' Two characters taken from position 5 of the GetWareki text form the year
                    ' field, so that text must be at least 7 characters long.
                    X &= GetWareki(dr("tb1_NENDO")).Substring(5, 2) '年度(元号)
                    X &= "0000"                                     '処理年月

                    ' TCD is padded to 2 digits and W1HCD to 3. A non-numeric value makes
                    ' Int32.Parse throw, which the Catch rewraps.
                    X &= int32.parse(dr("tb1_TCD")).ToString("00").ToString() '都道府県番号
                    X &= int32.parse(W1HCD).ToString("000").ToString()      '実施した保険者・広域連合の確定・見込額   'ICBZ003INSEL.HCD
                    X &= "B " & "13" & "2"


                    ' Today's date in yyMMdd form, so the same data gives different records on
                    ' different run days.
                    X &= DateTime.Today.ToString("yyMMdd").ToString()
                    X &= "0000"
                    ' HCD 0, 888 and 999 get "0"; every other insurer gets DIV from 保険者マスタ,
                    ' converted to Decimal by adding 0D and formatted with no decimals. IIf
                    ' evaluates both branches, so the lookup runs even for 0, 888 and 999.
                    X &= IIf(dr("tb1_HCD") = 0 Or dr("tb1_HCD") = 888 Or dr("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0D).ToString("0").ToString)


                    ' Blank filler fields of 13, 13 and 8 characters keep later columns at fixed
                    ' offsets.
                    X &= "             "    'CLM5
                    X &= "             "    'CLM62
                    X &= "        "         'CLM0


                    'A

                    X &= IIf(dr("tb1_N0B181") >= 0,
                                             "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B181"))).ToString("000000000000"),
                                             "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B181"))).ToString("000000000000"))
                    'D
                    X &= IIf(dr("tb1_N0B182") >= 0,
                                             "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B182"))).ToString("000000000000"),
                                             "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B182"))).ToString("000000000000"))

                    'G
                    X &= "0000000000000"
                    ' Each amount field is 13 characters: a sign ("0" for zero or positive, "-"
                    ' for negative) and the absolute value zero-padded to 12 digits. For example,
                    ' -1234 gives "-000000001234", and a value of 12 or more integer digits widens
                    ' the record. Fields J to T below take their values only when NENDO, compared
                    ' as a yyyyMMdd string, is not before the coded cutoff. Otherwise each is
                    ' written as 13 zeros.
                    X &= "0000000000000"

                    'アンケート項目

                    'J
                    X &= If(T1s.ToString("yyyyMMdd") >= "20020101", IIf(dr("tb1_N0B185") >= 0,
                                             "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B185"))).ToString("000000000000"),
                                             "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B185"))).ToString("000000000000")), "0000000000000")
                    'K
                    X &= If(T1s.ToString("yyyyMMdd") >= "20020101", IIf(dr("tb1_N0B186") >= 0,
                                             "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B186"))).ToString("000000000000"),
                                             "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B186"))).ToString("000000000000")), "0000000000000")
                    'L
                    X &= If(T1s.ToString("yyyyMMdd") >= "20020101", IIf(dr("tb1_N0B187") >= 0,
                                             "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B187"))).ToString("000000000000"),
                                             "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B187"))).ToString("000000000000")), "0000000000000")
                    'M
                    X &= If(T1s.ToString("yyyyMMdd") >= "20020101", IIf(dr("tb1_N0B188") >= 0,
                                             "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B188"))).ToString("000000000000"),
                                             "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B188"))).ToString("000000000000")), "0000000000000")
                    'N
                    X &= If(T1s.ToString("yyyyMMdd") >= "20020101", IIf(dr("tb1_N0B189") >= 0,
                                             "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B189"))).ToString("000000000000"),
                                             "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B189"))).ToString("000000000000")), "0000000000000")

                    'O
                    X &= If(T1s.ToString("yyyyMMdd") >= "20020101", IIf(dr("tb1_N0B190") >= 0,
                                             "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B190"))).ToString("000000000000"),
                                             "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B190"))).ToString("000000000000")), "0000000000000")

                    'P
                    X &= If(T1s.ToString("yyyyMMdd") >= "20020101", IIf(dr("tb1_N0B191") >= 0,
                                             "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B191"))).ToString("000000000000"),
                                             "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B191"))).ToString("000000000000")), "0000000000000")

                    'Q
                    X &= If(T1s.ToString("yyyyMMdd") >= "20020101", IIf(dr("tb1_N0B192") >= 0,
                                             "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B192"))).ToString("000000000000"),
                                             "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B192"))).ToString("000000000000")), "0000000000000")

                    'R
                    X &= If(T1s.ToString("yyyyMMdd") >= "20020101", IIf(dr("tb1_N0B193") >= 0,
                                             "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B193"))).ToString("000000000000"),
                                             "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B193"))).ToString("000000000000")), "0000000000000")

                    'S
                    X &= If(T1s.ToString("yyyyMMdd") >= "20020101", IIf(dr("tb1_N0B194") >= 0,
                                             "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B194"))).ToString("000000000000"),
                                             "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B194"))).ToString("000000000000")), "0000000000000")


                    'T
                    X &= If(T1s.ToString("yyyyMMdd") >= "20020101", IIf(dr("tb1_N0B195") >= 0,
                                             "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B195"))).ToString("000000000000"),
                                             "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B195"))).ToString("000000000000")), "0000000000000")


                    ' A null TUKI leaves the default Date, so the year comes from NENDO; otherwise
                    ' it comes from TUKI.
                    If T0s = #12:00:00 AM# Then
                        keys1(DCNT) = T1s.ToString("yyyy") '年度を設定(1月～3月は前年なので）
                    Else
                        keys1(DCNT) = T0s.ToString("yyyy") '年度を設定(1月～3月は前年なので）
                    End If

                    ' Maps HCD 0 to "121", 999 to "122", 888 to "123", and every other insurer to
                    ' "221".
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "121", IIf(dr("tb1_HCD") = 999, "122", IIf(dr("tb1_HCD") = 888, "123", "221"))) '保険者区分
                    keys3(DCNT) = int32.parse(dr("tb1_TCD")).ToString("00").ToString() '都道府県番号
                    keys4(DCNT) = int32.parse(W1HCD).ToString("000").ToString()      '実施した保険者・広域連合の確定・見込額   'ICBZ003INSEL.HCD
                    ' Constant "13", matching the "13" written into the record header.
                    keys5(DCNT) = "13"
                    ' The record is stored after its keys, at the same index.
                    ary(DCNT) = X
                Loop

            End If

        Catch ex As Exception
            ' Prefixes the method name and keeps the original exception as the inner exception.
            Throw New Exception("DNBOS13" + " " + ex.Message, ex)
        Finally
            ' Runs on success and on failure, so the reader is released either way.
            If dr IsNot Nothing Then dr.Dispose()

        End Try
        ' Normal completion always returns True; failure is reported only by the exception.
        Return True
    End Function
#End Region


End Class
End Namespace
