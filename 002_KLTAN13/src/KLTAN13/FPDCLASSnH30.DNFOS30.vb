' Reads yearly amount rows for one prefecture, and optionally one insurer, by joining NENF03 with
' NENF04, then turns each row into one fixed-width text record. Each record is appended to the
' class-level array ary, and its sort and grouping keys go into keys1 to keys5 at the same index.
' The class-level counter DCNT tracks how many rows are filled, so repeated calls keep adding to
' the earlier results. Master lookups go through Refer, and the era year text comes from
' GetWareki.
Option Explicit On

Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Takes the start and end year, the prefecture number and the insurer number; an empty insurer
    ''' number selects every eligible insurer in the prefecture.
    ''' </summary>
    Public Function DNFOS30(g開始年度 As String, g終了年度 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim dr As OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim LINESTR As String = ""
        ' Quotes are doubled because the years go into the SQL as quoted string literals.
        Dim s開始年度 As String = g開始年度.Replace("'", "''")
        Dim s終了年度 As String = g終了年度.Replace("'", "''")
        ' Integer.Parse turns "07" into "7", which is then inserted unquoted. A non-numeric value
        ' throws here, before the Try, so that error does not get the "DNFOS30" prefix.
        Dim sﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String = Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString()

        ' There are fifteen amount columns: N0F436 to N0F449 from tb1 and N0F450 from tb2. The
        ' table prefix in each alias keeps lookups by column name unambiguous.
        SQL = "select "
        SQL += " tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.N0F436 as tb1_N0F436"
        SQL += ",tb1.N0F437 as tb1_N0F437"
        SQL += ",tb1.N0F438 as tb1_N0F438"
        SQL += ",tb1.N0F439 as tb1_N0F439"
        SQL += ",tb1.N0F440 as tb1_N0F440"
        SQL += ",tb1.N0F441 as tb1_N0F441"
        SQL += ",tb1.N0F442 as tb1_N0F442"
        SQL += ",tb1.N0F443 as tb1_N0F443"
        SQL += ",tb1.N0F444 as tb1_N0F444"
        SQL += ",tb1.N0F445 as tb1_N0F445"
        SQL += ",tb1.N0F446 as tb1_N0F446"
        SQL += ",tb1.N0F447 as tb1_N0F447"
        SQL += ",tb1.N0F448 as tb1_N0F448"
        SQL += ",tb1.N0F449 as tb1_N0F449"
        SQL += ",tb2.N0F450 as tb2_N0F450"
        SQL += ",tb1.TUKI As tb1_TUKI"
        SQL += " from NENF03 as tb1 "
        ' Because this is an inner join, a NENF03 row with no NENF04 row matching on TCD, HCD and
        ' NENDO produces no record.
        SQL += " inner join NENF04 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.NENDO =  tb2.NENDO"
        ' With no insurer given, a row must exist in 保険者マスタ, its 報告マスタ N_FPD flag must be 1, and
        ' HCD codes 901 to 914 are excluded.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL += " where " _
                & " tb1.NENDO" _
                & " between '" & s開始年度 & "' and '" & s終了年度 & "' " _
                & "  and " _
                & "  tb1.TCD=" & sﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " " _
                & "and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " " _
                & "and " _
                & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                & " and " _
                & "  HCD=tb1.HCD)=1 and " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and " _
                & "tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and " _
                & "tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' The same filters apply, narrowed to a single HCD, which is normalised with
            ' Integer.Parse like the prefecture number.
            SQL += " where " _
                & " tb1.NENDO" _
                & " between '" & s開始年度 & "' and '" & s終了年度 & "' " _
                & "  and " _
                & "  tb1.TCD=" & sﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " " _
                & "  and " _
                & "  tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() _
                & " and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " " _
                & "and " _
                & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                & " and " _
                & "  HCD=tb1.HCD)=1 and " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and " _
                & "tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and " _
                & "tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        DNFOS30 = False
        Try
            dr = db.ExecuteSql2(SQL, -1)

            If dr.HasRows Then
                While dr.Read
                    ' New Date(0) is the minimum date, so it marks a null TUKI. The test on
                    ' #12:00:00 AM# further down compares against that same value.
                    Dim TUKI As Date = New Date(0)
                    If Not IsDBNull(dr("tb1_TUKI")) Then
                        TUKI = dr("tb1_TUKI")
                    End If
                    ' The cast assumes NENDO comes back as a date; any other type throws and is
                    ' rethrown below.
                    Dim NENDO As Date = dr("tb1_NENDO")
                    '一瞬古いHCDに読み替え
                    Dim OLDHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    ' An OLDHCD of "0" means no old code, so the current HCD is used instead.
                    If OLDHCD = "0" Then OLDHCD = ""
                    Dim HCD As String
                    ' HCD can hold the old code. It feeds the record's insurer field and keys4,
                    ' while the income bracket and keys2 still use the current tb1_HCD.
                    HCD = IIf(OLDHCD <> "", OLDHCD, dr("tb1_HCD"))
                    ' DCNT is incremented before the ReDim, so the new record occupies index DCNT.
                    ' keys0 is resized alongside the others but is not filled here.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    'レコードリスト 1-100

                    LINESTR = ""
                    ' The record starts with two characters taken from position 5 of GetWareki's
                    ' result; a shorter result throws.
                    LINESTR &= GetWareki(dr("tb1_NENDO")).Substring(5, 2)


                    ' The header is 26 characters: 2 year digits, "0000", a 2-digit prefecture, a
                    ' 3-digit insurer, "F ", "30", "2", a yyMMdd date and "0000". For example, TCD
                    ' 7 and HCD 12 give "07012". Next comes a 1-digit income bracket ("0" for HCD
                    ' 0, 888 or 999, otherwise DIV from the master), 34 spaces, then fifteen
                    ' 13-character amounts. Each amount is "0" or "-" followed by the 12-digit
                    ' absolute value, so -1234 becomes "-000000001234".
                    LINESTR &= "0000"
                    '都道府県番号
                    LINESTR &= Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    '保険者段階番号
                    LINESTR &= Integer.Parse(HCD).ToString("000").ToString
                    'データ識別
                    LINESTR &= "F "
                    '様式番号
                    LINESTR &= "30"
                    '報告段階
                    LINESTR &= "2"
                    '作成年月日
                    LINESTR &= Date.Today.ToString("yyMMdd").ToString
                    '不使用項目
                    LINESTR &= "0000"

                    'レコードリスト 101-200
                    '所得階層
                    LINESTR &= IIf(dr("tb1_HCD") = 0 Or dr("tb1_HCD") = 888 Or dr("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0 _
                                                            ).ToString("0").ToString)
                    '生活保護のみ該当者
                    LINESTR &= "             "
                    '特定疾病給付費
                    LINESTR &= "             "
                    '夫婦世帯所得者同一世帯
                    LINESTR &= "        "
                    '介護給付費
                    LINESTR &= IIf(dr("tb1_N0F436") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F436") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F436") + 0)).ToString("000000000000")) _
                             & IIf(dr("tb1_N0F437") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F437") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F437") + 0)).ToString("000000000000")) _
                             & IIf(dr("tb1_N0F438") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F438") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F438") + 0)).ToString("000000000000")) _
                             & IIf(dr("tb1_N0F439") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F439") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F439") + 0)).ToString("000000000000")) _
                             & IIf(dr("tb1_N0F440") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F440") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F440") + 0)).ToString("000000000000")) _
                             & IIf(dr("tb1_N0F441") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F441") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F441") + 0)).ToString("000000000000")) _
                             & IIf(dr("tb1_N0F442") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F442") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F442") + 0)).ToString("000000000000")) _
                             & IIf(dr("tb1_N0F443") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F443") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F443") + 0)).ToString("000000000000")) _
                             & IIf(dr("tb1_N0F444") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F444") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F444") + 0)).ToString("000000000000")) _
                             & IIf(dr("tb1_N0F445") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F445") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F445") + 0)).ToString("000000000000")) _
                             & IIf(dr("tb1_N0F446") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F446") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F446") + 0)).ToString("000000000000")) _
                             & IIf(dr("tb1_N0F447") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F447") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F447") + 0)).ToString("000000000000")) _
                             & IIf(dr("tb1_N0F448") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F448") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F448") + 0)).ToString("000000000000")) _
                             & IIf(dr("tb1_N0F449") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F449") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F449") + 0)).ToString("000000000000")) _
                             & IIf(dr("tb2_N0F450") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb2_N0F450") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb2_N0F450") + 0)).ToString("000000000000"))

                    ' keys1 takes its year from TUKI when it is present, and falls back to NENDO
                    ' otherwise.
                    If TUKI = #12:00:00 AM# Then
                        keys1(DCNT) = NENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = TUKI.ToString("yyyy")
                    End If
                    ' keys2 classifies the current HCD: 0 gives 161, 999 gives 162, 888 gives 163,
                    ' and anything else gives 261.
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "161", IIf(dr("tb1_HCD") = 999, "162", IIf(dr("tb1_HCD") = 888, "163", "261")))
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(HCD).ToString("000").ToString
                    ' keys5 always repeats the form number "30" written into the record.
                    keys5(DCNT) = "30"

                    ' The record is stored at the same index as its keys, so sorting or grouping
                    ' by the keys finds the matching line.
                    ary(DCNT) = LINESTR

                End While
            End If
        Catch ex As Exception
            ' The message is prefixed with the method name and the original exception is kept as
            ' the inner one. Records added before the failure stay in the arrays, and DCNT keeps
            ' its count.
            Throw New Exception("DNFOS30 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both the success path and the failure path.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        ' This line is reached only if every row was read and stored without an exception.
        DNFOS30 = True
    End Function

End Class
End Namespace
