' Builds fixed-width text records tagged "25" from NENF04 rows and appends them, with their sort
' keys, to arrays the partial class FPDCLASSnH30 shares. DNFOS25 first builds a filtered SQL
' query, then reads it through the class's db object. For each row it picks an insurer code, using
' OLDHCD from 保険者マスタ when set, and builds one record string plus keys1 to keys5. DCNT, ary and
' keys0 to keys5 are class state that this method extends but never resets, so each call appends
' after whatever is already stored.
Imports System.Math
Imports System.Web.UI.WebControls
Imports KLTAN13.DB30
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls.Expressions
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports KLTAN13.CmnDB

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

#Region "04表"

    ' 資格（99の改の前の）
    Public Function DNFOS25(ByVal g開始年度 As String,
                            ByVal g終了年度 As String,
                            ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                            ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim dr As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim x As String = ""

        ''----------------------
        sql = "select "
        ' Every selected column gets a tb1_ alias, and the reader below looks values up by those
        ' aliases, so renaming one here means renaming it there too.
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.N0F361 as tb1_N0F361"
        sql &= ",tb1.N0F362 as tb1_N0F362"
        sql &= ",tb1.N0F363 as tb1_N0F363"
        sql &= ",tb1.N0F364 as tb1_N0F364"
        sql &= ",tb1.N0F365 as tb1_N0F365"
        sql &= ",tb1.N0F366 as tb1_N0F366"
        sql &= ",tb1.N0F367 as tb1_N0F367"
        sql &= ",tb1.N0F368 as tb1_N0F368"
        sql &= ",tb1.N0F369 as tb1_N0F369"
        sql &= ",tb1.N0F370 as tb1_N0F370"
        sql &= ",tb1.N0F371 as tb1_N0F371"
        sql &= ",tb1.N0F372 as tb1_N0F372"
        sql &= ",tb1.N0F373 as tb1_N0F373"
        sql &= ",tb1.N0F374 as tb1_N0F374"
        sql &= ",tb1.N0F375 as tb1_N0F375"
        sql &= ",tb1.TUKI As tb1_TUKI"

        sql &= " from NENF04 as tb1 "

        ' A blank insurer number takes every HCD of the prefecture. Both branches also require
        ' that the TCD/HCD pair exists in 保険者マスタ, that N_FPD in 報告マスタ is 1, and that HCD is not
        ' 901 through 914. The year bounds are quoted with single quotes doubled. The prefecture
        ' number goes through Val, so non-numeric text becomes 0.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql = sql & " where " _
                      & " tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' and '" & g終了年度.Replace("'", "''") & "' " _
                      & "  and " _
                      & "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " and " _
                      & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                      & "  and " _
                      & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                      & "  and " _
                      & "  HCD=tb1.HCD)=1 and " _
                      & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Adds an HCD match on the numeric value of the insurer number, so "012" matches HCD
            ' 12.
            sql = sql & " where " _
                      & " tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' and '" & g終了年度.Replace("'", "''") & "' " _
                      & "  and " _
                      & "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "  " _
                      & "  and " _
                      & "  tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & " and " _
                      & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                      & "  and " _
                      & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                      & "  and " _
                      & "  HCD=tb1.HCD)=1 and " _
                      & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If

        ''----------------------

        DNFOS25 = False

        Try
            dr = db.ExecuteSql2(sql, -1)

            If dr.HasRows = True Then

                While dr.Read
                    Dim age As Date = New Date
                    ' TUKI may be null; age then keeps the default Date value, which the check
                    ' before keys1 detects.
                    If IsDBNull(dr("tb1_TUKI")) = False Then
                        age = dr("tb1_TUKI")
                    End If
                    Dim a8 As Date
                    a8 = dr("tb1_NENDO")

                    ' An OLDHCD of "0" counts as no old code, so ht falls back to the row's own
                    ' HCD.
                    Dim hs As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    If hs = "0" Then
                        hs = ""
                    End If
                    Dim ht As String = IIf(hs <> "", hs, dr("tb1_HCD"))

                    ' DCNT is raised before the arrays grow to DCNT+1 slots, so DCNT is the valid
                    ' new index for this row. keys0 is resized in step with the others, though
                    ' this method writes only keys1 to keys5.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    x = ""
                    ' The record starts with two characters taken from index 5 of
                    ' GetWareki(NENDO), then "0000", the TCD as two digits, and ht as three digits
                    ' (for example 7 becomes "007").
                    x &= GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    x &= "0000"

                    x &= Integer.Parse(dr("tb1_TCD")).ToString("00").ToString()
                    x &= Integer.Parse(ht).ToString("000").ToString()
                    x &= "F "
                    x &= "25"
                    x &= "2"
                    ' Today's date goes into every record, so the same data exported on different
                    ' days gives different strings.
                    x &= Date.Today.ToString("yyMMdd").ToString()
                    x &= "0000"
                    ' One division digit: "0" for HCD 0, 888 or 999, otherwise DIV from 保険者マスタ
                    ' formatted as a single digit.
                    x &= IIf(((dr("tb1_HCD") = 0 Or dr("tb1_HCD") = 888 Or dr("tb1_HCD") = 999)), "0", (Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0).ToString("0").ToString())
                    ' Three blocks of 13, 13 and 8 spaces, 34 columns of padding before the
                    ' amounts.
                    x &= "             "
                    x &= "             "
                    x &= "        "
                    ' Each of the 15 amounts N0F361 to N0F375 takes 13 characters: a sign
                    ' character ("0" for zero or positive, "-" for negative) plus the absolute
                    ' value in 12 digits. So -123 becomes "-000000000123" and 45 becomes
                    ' "0000000000045". Adding 0 forces numeric handling of the field.
                    x &= IIf(((dr("tb1_N0F361") + 0) >= 0), "0" & Abs(Decimal.Parse(dr("tb1_N0F361") + 0)).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0F361") + 0)).ToString("000000000000"))
                    x &= IIf(((dr("tb1_N0F362") + 0) >= 0), "0" & Abs(Decimal.Parse(dr("tb1_N0F362") + 0)).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0F362") + 0)).ToString("000000000000"))
                    x &= IIf(((dr("tb1_N0F363") + 0) >= 0), "0" & Abs(Decimal.Parse(dr("tb1_N0F363") + 0)).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0F363") + 0)).ToString("000000000000"))
                    x &= IIf(((dr("tb1_N0F364") + 0) >= 0), "0" & Abs(Decimal.Parse(dr("tb1_N0F364") + 0)).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0F364") + 0)).ToString("000000000000"))
                    x &= IIf(((dr("tb1_N0F365") + 0) >= 0), "0" & Abs(Decimal.Parse(dr("tb1_N0F365") + 0)).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0F365") + 0)).ToString("000000000000"))
                    x &= IIf(((dr("tb1_N0F366") + 0) >= 0), "0" & Abs(Decimal.Parse(dr("tb1_N0F366") + 0)).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0F366") + 0)).ToString("000000000000"))
                    x &= IIf(((dr("tb1_N0F367") + 0) >= 0), "0" & Abs(Decimal.Parse(dr("tb1_N0F367") + 0)).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0F367") + 0)).ToString("000000000000"))
                    x &= IIf(((dr("tb1_N0F368") + 0) >= 0), "0" & Abs(Decimal.Parse(dr("tb1_N0F368") + 0)).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0F368") + 0)).ToString("000000000000"))
                    x &= IIf(((dr("tb1_N0F369") + 0) >= 0), "0" & Abs(Decimal.Parse(dr("tb1_N0F369") + 0)).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0F369") + 0)).ToString("000000000000"))
                    x &= IIf(((dr("tb1_N0F370") + 0) >= 0), "0" & Abs(Decimal.Parse(dr("tb1_N0F370") + 0)).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0F370") + 0)).ToString("000000000000"))
                    x &= IIf(((dr("tb1_N0F371") + 0) >= 0), "0" & Abs(Decimal.Parse(dr("tb1_N0F371") + 0)).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0F371") + 0)).ToString("000000000000"))
                    x &= IIf(((dr("tb1_N0F372") + 0) >= 0), "0" & Abs(Decimal.Parse(dr("tb1_N0F372") + 0)).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0F372") + 0)).ToString("000000000000"))
                    x &= IIf(((dr("tb1_N0F373") + 0) >= 0), "0" & Abs(Decimal.Parse(dr("tb1_N0F373") + 0)).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0F373") + 0)).ToString("000000000000"))
                    x &= IIf(((dr("tb1_N0F374") + 0) >= 0), "0" & Abs(Decimal.Parse(dr("tb1_N0F374") + 0)).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0F374") + 0)).ToString("000000000000"))
                    x &= IIf(((dr("tb1_N0F375") + 0) >= 0), "0" & Abs(Decimal.Parse(dr("tb1_N0F375") + 0)).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0F375") + 0)).ToString("000000000000"))
                    ' #12:00:00 AM# is the default Date, so when TUKI was null the year key falls
                    ' back to the NENDO year.
                    If age = #12:00:00 AM# Then
                        keys1(DCNT) = a8.ToString("yyyy")
                    Else
                        keys1(DCNT) = age.ToString("yyyy")
                    End If
                    ' Category key from HCD: 0 gives "161", 999 gives "162", 888 gives "163", any
                    ' other gives "261".
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "161", IIf(dr("tb1_HCD") = 999, "162", IIf(dr("tb1_HCD") = 888, "163", "261")))
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString()
                    keys4(DCNT) = Integer.Parse(ht).ToString("000").ToString()
                    keys5(DCNT) = "25"

                    ary(DCNT) = x

                End While

            End If

        Catch ex As Exception
            ' Failures are rethrown with the method name prefixed and the original exception kept
            ' as the inner exception.
            Throw New Exception("DNFOS25 " + ex.Message, ex)

        Finally
            ' The reader is disposed whether the loop finishes or throws.
            If dr Is Nothing = False Then
                dr.Dispose()
            End If

        End Try

        ' True is returned once reading completes, including when no rows matched. Errors surface
        ' as exceptions rather than as False.
        DNFOS25 = True

    End Function

#End Region
End Class
End Namespace
