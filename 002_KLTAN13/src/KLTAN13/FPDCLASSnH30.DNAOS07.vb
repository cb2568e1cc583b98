' Builds fixed-width text records from NENA0 rows for a range of fiscal years and one prefecture
' code, optionally narrowed to one insurer code. The query is assembled as a string and read
' through db.ExecuteSql2, with Refer lookups against 保険者マスタ for each row. Each record goes into
' the class-level array ary, and its grouping keys go into keys1 to keys5 at the same index. That
' index is the shared counter DCNT, which this method never resets, so repeated calls append after
' earlier entries. Any failure is rethrown with the method name as a prefix.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

#Region "負担区分配列作成"
    '負担区分配列作成
    Public Function DNAOS07(ByVal g開始年度 As String, ByVal g終了年度 As String _
                       , ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim dreader As OdbcDataReader = Nothing
        Dim sSql As String = ""
        Dim CSV As String = ""

        'SQL文の設定
        sSql = "select "
        sSql = sSql & " tb1.NENDO as tb1_NENDO"
        sSql = sSql & ",tb1.TCD as tb1_TCD"
        sSql = sSql & ",tb1.HCD as tb1_HCD"

        sSql = sSql & ",tb1.N0A091 as tb1_N0A091"
        sSql = sSql & ",tb1.N0A092 as tb1_N0A092"
        sSql = sSql & ",tb1.N0A093 as tb1_N0A093"
        sSql = sSql & ",tb1.N0A094 as tb1_N0A094"
        sSql = sSql & ",tb1.N0A095 as tb1_N0A095"
        sSql = sSql & ",tb1.N0A096 as tb1_N0A096"
        sSql = sSql & ",tb1.N0A097 as tb1_N0A097"
        sSql = sSql & ",tb1.N0A098 as tb1_N0A098"
        sSql = sSql & ",tb1.N0A099 as tb1_N0A099"
        sSql = sSql & ",tb1.N0A100 as tb1_N0A100"
        sSql = sSql & ",tb1.N0A101 as tb1_N0A101"
        sSql = sSql & ",tb1.N0A080 as tb1_N0A080"
        sSql = sSql & ",tb1.N0A102 as tb1_N0A102"
        sSql = sSql & ",tb1.TUKI As tb1_TUKI"

        sSql = sSql & " from NENA0 as tb1 "

        ' With no insurer number, every insurer of the prefecture is read. Both branches also
        ' require a matching 保険者マスタ row and N_FPD = 1 in 報告マスタ, and they exclude HCD 901 to 914.
        ' Year strings are quoted with apostrophes doubled, while the prefecture code passes
        ' through Val, so non-numeric text becomes 0.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            '登録市の場合
            sSql = sSql & " where " _
                 & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                  & "  and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString).ToString & " " _
                  & "  and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                  & "  and   (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                  & "  and   HCD=tb1.HCD)=1" _
                  & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' The insurer code is also passed through Val and compared as a number, so "012"
            ' filters HCD=12.
            sSql = sSql & " where " _
                   & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                & "  and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString).ToString & " " _
                & "  and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString()).ToString _
                & "  and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & "  and   (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                & "  and   HCD=tb1.HCD)=1" _
                & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If


        Try
            DNAOS07 = False
            '読込データ処理(data1)
            dreader = db.ExecuteSql2(sSql, -1)

            ' When no rows match, nothing is appended and the method still returns True.
            If dreader.HasRows = True Then

                'レコード分繰り返し
                Do Until dreader.Read = False

                    ' TUKI keeps the default DateTime when the column is null, and the test
                    ' against Nothing further down detects exactly that default.
                    Dim TUKI As Date = New DateTime
                    If IsDBNull(dreader("tb1_TUKI")) = False Then
                        TUKI = CDate(dreader("tb1_TUKI"))
                    End If
                    ' NENDO has no null check, so a null or non-date value throws and aborts the
                    ' whole run.
                    Dim NENDO As Date = CDate(dreader("tb1_NENDO"))

                    ' An OLDHCD of "0" counts as no old code. When an old code exists it replaces
                    ' HCD in the record and in keys4; for example, OLDHCD "0" with HCD 5 yields
                    ' wHCD 5, written as "005".
                    Dim wOLDHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dreader("tb1_TCD") & " and " & "HCD=" & dreader("tb1_HCD"))
                    If wOLDHCD = "0" Then
                        wOLDHCD = ""
                    End If
                    Dim wHCD As String = IIf(wOLDHCD <> "", wOLDHCD, dreader("tb1_HCD"))
                    ' Each amount becomes 13 characters: a sign character ("0" when non-negative,
                    ' "-" when negative) followed by the absolute value zero-padded to 12 digits.
                    ' For example, -1234 becomes "-000000001234" and 56 becomes "0000000000056".
                    Dim n0a080 As String = IIf(dreader("tb1_N0A080") >= 0, "0" & (Math.Abs(Decimal.Parse(dreader("tb1_N0A080")))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(dreader("tb1_N0A080")))).ToString("000000000000"))
                    Dim n0a102 As String = IIf(dreader("tb1_N0A102") >= 0, "0" & (Math.Abs(Decimal.Parse(dreader("tb1_N0A102")))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(dreader("tb1_N0A102")))).ToString("000000000000"))

                    ' DCNT is incremented before use, so records start at index DCNT+1. ReDim
                    ' Preserve keeps earlier entries while all the arrays grow together.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    CSV = ""
                    ' The header takes two characters from positions 5 and 6 of the GetWareki
                    ' result. It then appends fixed and padded codes: 2-digit prefecture, 3-digit
                    ' insurer, and today's date as yyMMdd.
                    CSV = CSV & GetWareki(dreader("tb1_NENDO")).Substring(5, 2)
                    CSV = CSV & "0000"
                    CSV = CSV & Integer.Parse(dreader("tb1_TCD")).ToString("00").ToString
                    CSV = CSV & Integer.Parse(wHCD).ToString("000").ToString
                    CSV = CSV & "A" & " "
                    CSV = CSV & "07"
                    CSV = CSV & "2"
                    CSV = CSV & Date.Today.ToString("yyMMdd").ToString
                    CSV = CSV & "0000"
                    ' HCD 0, 888 and 999 get DIV "0" in place of the master value. The DIV lookup
                    ' still runs for every row, so its result must convert through CDbl even when
                    ' it is discarded.
                    Dim fg As Boolean = (dreader("tb1_HCD") = 0 Or dreader("tb1_HCD") = 888 Or dreader("tb1_HCD") = 999)
                    Dim wDIV As String = "0"
                    Dim debug As Double = CDbl(Refer("保険者マスタ", "DIV", "TCD=" & dreader("tb1_TCD") & " And " & "HCD" & "=" & dreader("tb1_HCD"))) + 0
                    CSV = CSV & IIf(fg = True, wDIV, debug.ToString("0").ToString)
                    ' These three literals add 34 spaces of padding.
                    CSV = CSV & "             "
                    CSV = CSV & "             "
                    CSV = CSV & "        "
                    ' Eleven amount fields, N0A091 to N0A101, are written in column order, each in
                    ' the 13-character signed layout.
                    CSV = CSV & IIf(dreader("tb1_N0A091") >= 0, "0" & (Math.Abs(Decimal.Parse(dreader("tb1_N0A091")))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(dreader("tb1_N0A091")))).ToString("000000000000"))
                    CSV = CSV & IIf(dreader("tb1_N0A092") >= 0, "0" & (Math.Abs(Decimal.Parse(dreader("tb1_N0A092")))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(dreader("tb1_N0A092")))).ToString("000000000000"))
                    CSV = CSV & IIf(dreader("tb1_N0A093") >= 0, "0" & (Math.Abs(Decimal.Parse(dreader("tb1_N0A093")))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(dreader("tb1_N0A093")))).ToString("000000000000"))
                    CSV = CSV & IIf(dreader("tb1_N0A094") >= 0, "0" & (Math.Abs(Decimal.Parse(dreader("tb1_N0A094")))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(dreader("tb1_N0A094")))).ToString("000000000000"))
                    CSV = CSV & IIf(dreader("tb1_N0A095") >= 0, "0" & (Math.Abs(Decimal.Parse(dreader("tb1_N0A095")))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(dreader("tb1_N0A095")))).ToString("000000000000"))
                    CSV = CSV & IIf(dreader("tb1_N0A096") >= 0, "0" & (Math.Abs(Decimal.Parse(dreader("tb1_N0A096")))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(dreader("tb1_N0A096")))).ToString("000000000000"))
                    ' N0A097 is written only when NENDO formatted as yyyyMMdd is at or before
                    ' "20010101"; later years get thirteen zeros. Because both strings are eight
                    ' digits, the string comparison orders them by date.
                    CSV = CSV & If(NENDO.ToString("yyyyMMdd") <= "20010101", IIf(dreader("tb1_N0A097") >= 0, "0" & (Math.Abs(Decimal.Parse(dreader("tb1_N0A097")))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(dreader("tb1_N0A097")))).ToString("000000000000")), "0000000000000")
                    CSV = CSV & IIf(dreader("tb1_N0A098") >= 0, "0" & (Math.Abs(Decimal.Parse(dreader("tb1_N0A098")))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(dreader("tb1_N0A098")))).ToString("000000000000"))
                    CSV = CSV & IIf(dreader("tb1_N0A099") >= 0, "0" & (Math.Abs(Decimal.Parse(dreader("tb1_N0A099")))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(dreader("tb1_N0A099")))).ToString("000000000000"))
                    CSV = CSV & IIf(dreader("tb1_N0A100") >= 0, "0" & (Math.Abs(Decimal.Parse(dreader("tb1_N0A100")))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(dreader("tb1_N0A100")))).ToString("000000000000"))
                    CSV = CSV & IIf(dreader("tb1_N0A101") >= 0, "0" & (Math.Abs(Decimal.Parse(dreader("tb1_N0A101")))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(dreader("tb1_N0A101")))).ToString("000000000000"))

                    ' Insurers 1 to 887 take the N0A080 amount; all other codes, including 0, 888,
                    ' 999 and anything above 887, take N0A102.
                    CSV = CSV & IIf(dreader("tb1_HCD") >= 1 And dreader("tb1_HCD") <= 887, n0a080, n0a102)
                    ' Three further 13-character fields are always zero.
                    CSV = CSV & "0000000000000"
                    CSV = CSV & "0000000000000"
                    CSV = CSV & "0000000000000"

                    ' keys1 takes the year from TUKI when present and from NENDO otherwise.
                    If TUKI = Nothing Then
                        keys1(DCNT) = NENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = TUKI.ToString("yyyy")
                    End If
                    ' keys2 maps HCD 0 to "111", 999 to "112", 888 to "113" and every other code
                    ' to "211".
                    keys2(DCNT) = IIf(dreader("tb1_HCD") = 0, "111", IIf(dreader("tb1_HCD") = 999, "112", IIf(dreader("tb1_HCD") = 888, "113", "211")))
                    keys3(DCNT) = Integer.Parse(dreader("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(wHCD).ToString("000").ToString
                    keys5(DCNT) = "07"
                    ary(DCNT) = CSV
                Loop
            End If

        Catch ex As Exception
            ' The original exception is kept as the inner exception.
            Throw New Exception("DNAOS07 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finished or threw.
            If dreader IsNot Nothing Then dreader.Dispose()
        End Try

        ' True is reached only when no exception escaped the Try block.
        DNAOS07 = True

    End Function
#End Region


End Class
End Namespace
