' Builds one fixed-width text record for each row of NENC03 that joins to NENC04. The rows are
' picked by a NENDO range and a TCD, and optionally by one HCD. A row is kept only if its HCD
' exists in 保険者マスタ, has N_FPD = 1 in 報告マスタ, and is not one of 901 to 914. For each row the record
' goes into ary, and its sort values go into keys1 to keys5, all at index DCNT. DCNT and these
' arrays are shared class state and are never reset here, so each call appends after whatever
' earlier calls stored.
Imports System.Data.Odbc
Imports KLTAN13.CMNCLS

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    '国保
    Public Function DNCOS20(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' sql1 holds the query text; SQL is reused inside the loop as the buffer for one output
        ' record, not as a query.
        Dim sql1 As String = ""
        Dim SQL As String = ""
        sql1 = "select "
        sql1 &= " tb1.NENDO as tb1_NENDO"
        sql1 &= ",tb1.TCD as tb1_TCD"
        sql1 &= ",tb1.HCD as tb1_HCD"
        sql1 &= ",tb1.N0C286 as tb1_N0C286"
        sql1 &= ",tb1.N0C287 as tb1_N0C287"
        sql1 &= ",tb1.N0C288 as tb1_N0C288"
        sql1 &= ",tb1.N0C289 as tb1_N0C289"
        sql1 &= ",tb1.N0C290 as tb1_N0C290"
        sql1 &= ",tb1.N0C291 as tb1_N0C291"
        sql1 &= ",tb1.N0C292 as tb1_N0C292"
        sql1 &= ",tb1.N0C293 as tb1_N0C293"

        sql1 &= ",tb2.N0C295 as tb2_N0C295"
        sql1 &= ",tb2.N0C296 as tb2_N0C296"
        sql1 &= ",tb2.N0C297 as tb2_N0C297"
        sql1 &= ",tb2.N0C298 as tb2_N0C298"
        sql1 &= ",tb2.N0C299 as tb2_N0C299"
        sql1 &= ",tb2.N0C300 as tb2_N0C300"
        sql1 &= ",tb1.TUKI As tb1_TUKI"

        sql1 &= " from NENC03 as tb1 "
        sql1 &= " inner join NENC04 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.NENDO =  tb2.NENDO"
        ' An empty insurer number selects every HCD under the given TCD; otherwise the query is
        ' narrowed to that one HCD.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Integer.Parse runs while the text is being built, before the Try block, so a
            ' non-numeric TCD or HCD throws here without the "DNCOS20" prefix; a value such as
            ' "013" is sent as 13.
            sql1 &= " where  tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' and '" & g終了年度.Replace("'", "''") & "'" &
            "   and   tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() &
            " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
            " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
            " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            sql1 &= " where  tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' and '" & g終了年度.Replace("'", "''") & "'" &
            "   and   tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() &
            "   and   tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() &
            " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
            " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
            " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        Dim Exist As Boolean = False
        Dim Reader As OdbcDataReader = Nothing
        Try
            Reader = db.ExecuteSql2(sql1, -1)
            If Reader.HasRows Then
                ' Rows are processed in the order the reader returns them, and each row produces
                ' exactly one entry in ary and in each key array.
                Do Until Reader.Read = False
                    'CSV出力用
                    Dim WORK1200 As Date = New Date

                    ' When TUKI is null, WORK1200 keeps the value from New Date, which equals
                    ' Date.MinValue; the check before keys1 relies on this.
                    If Not IsDBNull(Reader("tb1_TUKI")) Then
                        WORK1200 = CDate(Reader("tb1_TUKI"))
                    End If

                    '元号取得
                    Dim y As Date = CDate(Reader("tb1_NENDO"))

                    Dim W_SHICHOSON As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & Reader("tb1_TCD") & " and " & "HCD=" & Reader("tb1_HCD"))
                    ' An OLDHCD of "0" counts as no old code, so the current HCD is used instead.
                    If W_SHICHOSON = "0" Then
                        W_SHICHOSON = ""
                    End If

                    ' HCD 205 with OLDHCD "0" gives "205" further down, and the same row with
                    ' OLDHCD "12" gives "012".
                    Dim W_SHICHOSON1 As String = IIf(W_SHICHOSON <> "", W_SHICHOSON, Reader("tb1_HCD"))
                    ' DCNT is increased before the ReDim, so index DCNT is the new last slot of
                    ' every array.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    SQL = ""

                    '特定健診
                    SQL = SQL & GetWareki(Reader("tb1_NENDO")).Substring(5, 2) 'A
                    SQL = SQL & "0000"

                    ' TCD is padded to two digits, so 1 becomes "01".
                    SQL = SQL & Integer.Parse(Reader("tb1_TCD")).ToString("00").ToString   'C
                    SQL = SQL & Integer.Parse(W_SHICHOSON1).ToString("000").ToString   'C
                    SQL = SQL & "C "                    'C
                    SQL = SQL & "20"                              'D
                    SQL = SQL & "2"                               'E
                    ' The record contains the run date as yyMMdd, so the same data produces a
                    ' different record on a different day.
                    SQL = SQL & CDate(Date.Today).ToString("yyMMdd").ToString             'F
                    SQL = SQL & "0000"                            'G
                    ' HCD 0, 888 and 999 write "0"; other HCDs write DIV from 保険者マスタ with no
                    ' decimals, so 2 becomes "2". IIf evaluates both branches, so the DIV lookup
                    ' and CDbl run for every row.
                    SQL = SQL & IIf(Reader("tb1_HCD") = 0 Or Reader("tb1_HCD") = 888 Or Reader("tb1_HCD") = 999,
                                    "0",
                                    (CDbl(Refer("保険者マスタ", "DIV", "TCD=" & Reader("tb1_TCD") & " And " & "HCD" & "=" & Reader("tb1_HCD"))) + 0).ToString("0").ToString)  'H


                    SQL = SQL & "             "                      'H
                    SQL = SQL & "             "                      'J
                    SQL = SQL & "        "                      'J
                    '@J1
                    SQL = SQL & IIf(Reader("tb1_N0C286") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_N0C286") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb1_N0C286") + 0)).ToString("000000000000"))
                    SQL = SQL & IIf(Reader("tb1_N0C287") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_N0C287") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb1_N0C287") + 0)).ToString("000000000000"))
                    SQL = SQL & IIf(Reader("tb1_N0C288") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_N0C288") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb1_N0C288") + 0)).ToString("000000000000"))
                    SQL = SQL & IIf(Reader("tb1_N0C289") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_N0C289") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb1_N0C289") + 0)).ToString("000000000000"))
                    SQL = SQL & IIf(Reader("tb1_N0C290") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_N0C290") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb1_N0C290") + 0)).ToString("000000000000"))
                    SQL = SQL & IIf(Reader("tb1_N0C291") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_N0C291") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb1_N0C291") + 0)).ToString("000000000000"))
                    SQL = SQL & IIf(Reader("tb1_N0C292") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_N0C292") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb1_N0C292") + 0)).ToString("000000000000"))
                    SQL = SQL & IIf(Reader("tb1_N0C293") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_N0C293") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb1_N0C293") + 0)).ToString("000000000000"))

                    ' Thirteen zeros fill one amount-width slot between the NENC03 amounts and the
                    ' NENC04 amounts, which keeps the later positions fixed.
                    SQL = SQL & "0000000000000"                    'J13
                    SQL = SQL & IIf(Reader("tb2_N0C295") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb2_N0C295") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb2_N0C295") + 0)).ToString("000000000000"))
                    SQL = SQL & IIf(Reader("tb2_N0C296") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb2_N0C296") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb2_N0C296") + 0)).ToString("000000000000"))
                    SQL = SQL & IIf(Reader("tb2_N0C297") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb2_N0C297") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb2_N0C297") + 0)).ToString("000000000000"))
                    SQL = SQL & IIf(Reader("tb2_N0C298") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb2_N0C298") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb2_N0C298") + 0)).ToString("000000000000"))
                    SQL = SQL & IIf(Reader("tb2_N0C299") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb2_N0C299") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb2_N0C299") + 0)).ToString("000000000000"))
                    SQL = SQL & IIf(Reader("tb2_N0C300") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb2_N0C300") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb2_N0C300") + 0)).ToString("000000000000"))


                    ' The year key comes from TUKI when it is present and falls back to NENDO
                    ' otherwise.
                    If WORK1200 = Date.MinValue Then
                        keys1(DCNT) = y.ToString("yyyy")
                    Else
                        keys1(DCNT) = WORK1200.ToString("yyyy")
                    End If
                    ' keys2 maps HCD 0 to "131", 999 to "132" and 888 to "133"; every other HCD
                    ' maps to "231".
                    keys2(DCNT) = IIf(Reader("tb1_HCD") = 0, "131", IIf(Reader("tb1_HCD") = 999, "132", IIf(Reader("tb1_HCD") = 888, "133", "231")))
                    keys3(DCNT) = Integer.Parse(Reader("tb1_TCD")).ToString("00").ToString
                    ' Uses the same padded three-digit code as the record, so keys4 matches the
                    ' HCD part written into ary.
                    keys4(DCNT) = Integer.Parse(W_SHICHOSON1).ToString("000").ToString
                    keys5(DCNT) = "20"

                    ' The record is stored at the same index as its keys, so the ary entry and
                    ' keys1 to keys5 entries at one index describe the same row.
                    ary(DCNT) = SQL
                Loop
            End If
        Catch ex As Exception
            ' The method name is added to the message and the original exception is kept as the
            ' inner exception.
            Throw New Exception("DNCOS20 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finishes or throws.
            If Reader IsNot Nothing Then
                Reader.Dispose()
            End If
        End Try

        ' True is returned whenever no exception occurs, including when no rows match; in that
        ' case DCNT and the arrays are left unchanged.
        Return True

    End Function


End Class
End Namespace
