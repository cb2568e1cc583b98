' Reads NENF0 rows for a year range and one prefecture code, optionally narrowed to one insurer
' code, and turns each row into a fixed-width text record. Records and their keys are appended to
' the class's shared arrays ary and keys0–keys5, with the shared counter DCNT giving each row its
' index, so repeated calls keep adding to earlier results. Each row calls Refer against 保険者マスタ,
' once to swap in an older insurer code when one is set and once to fetch a DIV digit. The result
' is True, or else an exception whose message is prefixed with the method name.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30
    '----------------------------------------------------------------------
    Public Function DNFOS03(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        '----------------------------------------------------------------------
        Dim sql As String = ""
        Dim dbread As OdbcDataReader = Nothing
        Dim pstr As String = ""

        ' Year bounds are embedded with single quotes doubled. The prefecture and insurer codes go
        ' through Integer.Parse, so a non-numeric code throws FormatException here, outside the
        ' Try, without the method-name prefix.
        sql = "select "
        sql = sql & " tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.N0F031 as tb1_N0F031"
        sql = sql & ",tb1.N0F032 as tb1_N0F032"
        sql = sql & ",tb1.N0F033 as tb1_N0F033"
        sql = sql & ",tb1.N0F034 as tb1_N0F034"
        sql = sql & ",tb1.N0F035 as tb1_N0F035"
        sql = sql & ",tb1.N0F036 as tb1_N0F036"
        sql = sql & ",tb1.N0F037 as tb1_N0F037"
        sql = sql & ",tb1.N0F038 as tb1_N0F038"
        sql = sql & ",tb1.N0F039 as tb1_N0F039"
        sql = sql & ",tb1.N0F040 as tb1_N0F040"
        sql = sql & ",tb1.N0F041 as tb1_N0F041"
        sql = sql & ",tb1.N0F042 as tb1_N0F042"
        sql = sql & ",tb1.N0F043 as tb1_N0F043"
        sql = sql & ",tb1.N0F044 as tb1_N0F044"
        sql = sql & ",tb1.N0F045 as tb1_N0F045"
        sql = sql & ",tb1.TUKI As tb1_TUKI"
        sql = sql & " from NENF0 as tb1 "
        ' An empty insurer code selects every insurer of the prefecture. Otherwise the branches
        ' differ only in the extra tb1.HCD condition.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql = sql & " where "
            sql = sql & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' "
            sql = sql & "  and   tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString
            sql = sql & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            ' A row passes only when the scalar subquery returns 1. If no 報告マスタ row matches, the
            ' comparison is NULL and the row is dropped.
            sql = sql & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and "
            sql = sql & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and "
            sql = sql & "tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and "
            sql = sql & "tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and "
            sql = sql & "tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            sql = sql & " where "
            sql = sql & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' "
            sql = sql & "  and   tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString
            sql = sql & "   and   tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString
            sql = sql & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            sql = sql & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and "
            sql = sql & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and "
            sql = sql & "tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and "
            sql = sql & "tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and "
            sql = sql & "tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        DNFOS03 = False
        Try
            dbread = db.ExecuteSql2(sql, -1)
            If dbread.HasRows Then
                Do While dbread.Read
                    Dim d年度 As Date
                    Dim d年度終 As Date
                    ' d年度終 starts as Date.MinValue and keeps that value when TUKI is NULL; the
                    ' keys1 choice below tests for exactly this.
                    d年度終 = New Date
                    If IsDBNull(dbread("tb1_TUKI")) <> True Then
                        d年度終 = dbread("tb1_TUKI")
                    End If
                    d年度 = dbread("tb1_NENDO")
                    Dim h_str As String
                    ' An OLDHCD of "0" counts as no old code. w_hcd is then the old code if one
                    ' exists, else the row's own HCD, and is used in the record and in keys4.
                    h_str = Refer("保険者マスタ", "OLDHCD", "TCD=" & dbread("tb1_TCD") & " and " & "HCD=" & dbread("tb1_HCD"))
                    If h_str = "0" Then
                        h_str = ""
                    End If
                    Dim w_hcd As String
                    w_hcd = IIf(h_str <> "", h_str, dbread("tb1_HCD"))
                    ' DCNT is incremented before the ReDim Preserve calls, so every array is
                    ' resized to keep index DCNT valid while earlier entries survive.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)

                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    pstr = ""
                    ' The record starts with two characters taken from offset 5 of GetWareki's
                    ' string, so that string must be at least seven characters long.
                    pstr = pstr & GetWareki(dbread("tb1_NENDO")).Substring(5, 2)
                    pstr = pstr & "0000"
                    ' The prefecture code is padded to two digits, for example 3 becomes "03". The
                    ' insurer code is padded to three, for example 12 becomes "012".
                    pstr = pstr & Integer.Parse(dbread("tb1_TCD")).ToString("00").ToString
                    pstr = pstr & Integer.Parse(w_hcd).ToString("000").ToString
                    pstr = pstr & "F "
                    pstr = pstr & "03"
                    pstr = pstr & "2"
                    ' Six digits of the run date in yyMMdd form, so the same data gives a
                    ' different record on a different day.
                    pstr = pstr & Date.Today.ToString("yyMMdd").ToString
                    pstr = pstr & "0000"
                    ' IIf evaluates both branches, so Refer for DIV runs even for HCD 0, 888 and
                    ' 999, whose output is the fixed "0". DIV is rounded to an integer by the "0"
                    ' format.
                    pstr = pstr & IIf(dbread("tb1_HCD") = 0 Or dbread("tb1_HCD") = 888 Or dbread("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & dbread("tb1_TCD") & " And " & "HCD" & "=" & dbread("tb1_HCD")) + 0.0).ToString("0").ToString)
                    ' 13 + 13 + 8 = 34 blanks of padding.
                    pstr = pstr & "             "
                    pstr = pstr & "             "
                    pstr = pstr & "        "
                    ' Each amount is a sign character ("0" for zero or more, "-" for less than
                    ' zero) followed by the absolute value as twelve digits. For example, -1234
                    ' becomes "-000000001234" and 5 becomes "0000000000005". The fifteen amounts
                    ' add 195 characters, making the record 256 characters when DIV formats to one
                    ' digit.
                    pstr = pstr & IIf(dbread("tb1_N0F031") >= 0, "0" & Math.Abs(Decimal.Parse(dbread("tb1_N0F031"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dbread("tb1_N0F031"))).ToString("000000000000"))
                    pstr = pstr & IIf(dbread("tb1_N0F032") >= 0, "0" & Math.Abs(Decimal.Parse(dbread("tb1_N0F032"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dbread("tb1_N0F032"))).ToString("000000000000"))
                    pstr = pstr & IIf(dbread("tb1_N0F033") >= 0, "0" & Math.Abs(Decimal.Parse(dbread("tb1_N0F033"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dbread("tb1_N0F033"))).ToString("000000000000"))
                    pstr = pstr & IIf(dbread("tb1_N0F034") >= 0, "0" & Math.Abs(Decimal.Parse(dbread("tb1_N0F034"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dbread("tb1_N0F034"))).ToString("000000000000"))
                    pstr = pstr & IIf(dbread("tb1_N0F035") >= 0, "0" & Math.Abs(Decimal.Parse(dbread("tb1_N0F035"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dbread("tb1_N0F035"))).ToString("000000000000"))
                    pstr = pstr & IIf(dbread("tb1_N0F036") >= 0, "0" & Math.Abs(Decimal.Parse(dbread("tb1_N0F036"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dbread("tb1_N0F036"))).ToString("000000000000"))
                    pstr = pstr & IIf(dbread("tb1_N0F037") >= 0, "0" & Math.Abs(Decimal.Parse(dbread("tb1_N0F037"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dbread("tb1_N0F037"))).ToString("000000000000"))
                    pstr = pstr & IIf(dbread("tb1_N0F038") >= 0, "0" & Math.Abs(Decimal.Parse(dbread("tb1_N0F038"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dbread("tb1_N0F038"))).ToString("000000000000"))
                    pstr = pstr & IIf(dbread("tb1_N0F039") >= 0, "0" & Math.Abs(Decimal.Parse(dbread("tb1_N0F039"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dbread("tb1_N0F039"))).ToString("000000000000"))
                    pstr = pstr & IIf(dbread("tb1_N0F040") >= 0, "0" & Math.Abs(Decimal.Parse(dbread("tb1_N0F040"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dbread("tb1_N0F040"))).ToString("000000000000"))
                    pstr = pstr & IIf(dbread("tb1_N0F041") >= 0, "0" & Math.Abs(Decimal.Parse(dbread("tb1_N0F041"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dbread("tb1_N0F041"))).ToString("000000000000"))
                    pstr = pstr & IIf(dbread("tb1_N0F042") >= 0, "0" & Math.Abs(Decimal.Parse(dbread("tb1_N0F042"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dbread("tb1_N0F042"))).ToString("000000000000"))
                    pstr = pstr & IIf(dbread("tb1_N0F043") >= 0, "0" & Math.Abs(Decimal.Parse(dbread("tb1_N0F043"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dbread("tb1_N0F043"))).ToString("000000000000"))
                    pstr = pstr & IIf(dbread("tb1_N0F044") >= 0, "0" & Math.Abs(Decimal.Parse(dbread("tb1_N0F044"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dbread("tb1_N0F044"))).ToString("000000000000"))
                    pstr = pstr & IIf(dbread("tb1_N0F045") >= 0, "0" & Math.Abs(Decimal.Parse(dbread("tb1_N0F045"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dbread("tb1_N0F045"))).ToString("000000000000"))
                    ' keys1 is the four-digit year of TUKI when present, otherwise of NENDO.
                    If d年度終 = Date.MinValue Then
                        keys1(DCNT) = d年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = d年度終.ToString("yyyy")
                    End If
                    ' The category comes from the row's own HCD, not w_hcd: 0 gives "161", 999
                    ' gives "162", 888 gives "163", and any other code gives "261".
                    keys2(DCNT) = IIf(dbread("tb1_HCD") = 0, "161", IIf(dbread("tb1_HCD") = 999, "162", IIf(dbread("tb1_HCD") = 888, "163", "261")))

                    keys3(DCNT) = Integer.Parse(dbread("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(w_hcd).ToString("000").ToString
                    ' Matches the "03" written into each record.
                    keys5(DCNT) = "03"
                    ary(DCNT) = pstr
                Loop
            End If
        Catch ex As Exception
            ' Wraps any failure with the method name and keeps the original exception as
            ' InnerException.
            Throw New Exception("DNFOS03 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finishes or throws.
            If dbread IsNot Nothing Then
                dbread.Dispose()
            End If
        End Try
        ' Reached only without an exception. A query with no rows also returns True and leaves
        ' DCNT and the arrays unchanged.
        DNFOS03 = True
    End Function
End Class
End Namespace
