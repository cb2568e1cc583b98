' Reads yearly figures from NENE0 for a range of fiscal years and one prefecture code (optionally
' one insurer) and turns each row into a fixed-width text record. Only rows whose insurer exists
' in 保険者マスタ, whose 報告マスタ N_FPD is 1 and whose HCD is outside 901 to 914 are read. Each record goes
' into the class-level array ary, with keys at the same index in keys1 to keys5, counted by the
' shared DCNT. DCNT is not reset here, so a second call appends after the first call's rows.
Option Strict Off
Imports System.Web
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    Public Function DNEOS11(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim drSyu As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim strdata As String = ""
        strSQL = "select "
        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.N0E156 as tb1_N0E156"
        strSQL += ",tb1.N0E160 as tb1_N0E160"
        strSQL += ",tb1.N0E161 as tb1_N0E161"
        strSQL += ",tb1.N0E162 as tb1_N0E162"
        strSQL += ",tb1.N0E163 as tb1_N0E163"
        strSQL += ",tb1.N0E164 as tb1_N0E164"
        strSQL += ",tb1.N0E165 as tb1_N0E165"
        strSQL += ",tb1.TUKI As tb1_TUKI"
        strSQL += " from NENE0 as tb1 "
        ' An empty insurer code selects every qualifying insurer in the prefecture; otherwise the
        ' HCD condition narrows the query to one insurer.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Quotes in the year strings are doubled so they stay inside the SQL literals. Val
            ' turns the prefecture code into a number, so "13" becomes 13 and non-numeric text
            ' becomes 0.
            strSQL += " where " &
                    " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
                    "  and  " &
                    " tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString &
                    " and  " &
                    " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                    " and  " &
                    " (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                    " and " &
                    " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            strSQL += " where " &
                    " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
                    "  and  " &
                    " tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString &
                    "   and  " &
                    " tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString &
                    " and  " &
                    " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                    " and  " &
                    " (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                    " and " &
                    " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        ' The only way out of the Try with an error is the rethrow below, so callers see failures
        ' as exceptions rather than as a False result.
        DNEOS11 = False
        Try
            drSyu = db.ExecuteSql2(strSQL, -1)
            If drSyu.HasRows Then
                Do Until drSyu.Read = False
                    ' A null TUKI leaves this at the default DateTime, which the key step below
                    ' uses to fall back to NENDO's year.
                    Dim ZYOUTUKI As New DateTime
                    If Not IsDBNull(drSyu.Item("tb1_TUKI")) Then
                        ZYOUTUKI = drSyu.Item("tb1_TUKI")
                    End If
                    Dim Z_NENDO As DateTime = drSyu.Item("tb1_NENDO")
                    ' Looks up OLDHCD for this prefecture and insurer. A result of "0" counts as
                    ' no value, and any other non-empty value replaces the row's HCD in the record
                    ' and in keys4.
                    Dim Z_NEWHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & drSyu.Item("tb1_TCD") & " and " & "HCD=" & drSyu.Item("tb1_HCD"))
                    '2019/05/09
                    If Z_NEWHCD = "0" Then
                        Z_NEWHCD = ""
                    End If
                    Dim HCD As String = IIf(Z_NEWHCD <> "", Z_NEWHCD, drSyu.Item("tb1_HCD"))
                    ' DCNT is incremented before use, and ReDim Preserve grows every array to the
                    ' new index while keeping earlier entries.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)

                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    strdata = ""
                    ' Takes the two characters starting at zero-based position 5 of the GetWareki
                    ' result for NENDO.
                    strdata += GetWareki(drSyu.Item("tb1_NENDO")).Substring(5, 2)

                    strdata += "0000"

                    ' Pads the prefecture code to two digits, so 7 becomes "07".
                    strdata += int32.Parse(drSyu.Item("tb1_TCD")).ToString("00").ToString



                    ' Pads the insurer code to three digits, so 12 becomes "012".
                    strdata += int32.Parse(HCD).ToString("000").ToString


                    strdata += "E "

                    strdata += "11"

                    strdata += "2"


                    '作成年月日A6(6)
                    strdata += DateTime.Today.ToString("yyMMdd").ToString

                    strdata += "0000"
                    ' Insurer codes 0, 888 and 999 write "0". Any other code writes the DIV value
                    ' from 保険者マスタ; adding 0 makes it numeric, and the "0" format drops decimals.
                    strdata += IIf((drSyu.Item("tb1_HCD") = 0 Or drSyu.Item("tb1_HCD") = 888 Or drSyu.Item("tb1_HCD") = 999), "0", (Refer("保険者マスタ", "DIV", "TCD=" & drSyu.Item("tb1_TCD") & " And " & "HCD" & "=" & drSyu.Item("tb1_HCD")) + 0).ToString("0").ToString)

                    '医療機関名称
                    strdata += "             "
                    ' Together with the line above, this writes 34 spaces for the name field.
                    strdata += "             "
                    strdata += "        "
                    ' Five 13-character zero fields come before the N0E156 amount.
                    strdata += "0000000000000"
                    strdata += "0000000000000"
                    strdata += "0000000000000"
                    strdata += "0000000000000"
                    strdata += "0000000000000"
                    ' The amount is a sign character plus 12 digits, 13 characters in all: 1234
                    ' gives "0000000001234" and -56 gives "-000000000056". Z_NENDO is taken from
                    ' each row, so each row takes its own branch, and the yyyyMMdd strings compare
                    ' correctly as text.
                    strdata += If(Z_NENDO.ToString("yyyyMMdd") >= "20020101",
                            IIf(drSyu.Item("tb1_N0E156") >= 0, "0" & Math.Abs(Decimal.Parse(drSyu.Item("tb1_N0E156"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(drSyu.Item("tb1_N0E156"))).ToString("000000000000")),
                            "0000000000000")

                    ' Three more 13-character zero fields follow N0E156.
                    strdata += "0000000000000"
                    strdata += "0000000000000"
                    strdata += "0000000000000"
                    ' N0E160 to N0E165 use the same 13-character signed format as N0E156, but they
                    ' are written for every row whatever its NENDO.
                    strdata += IIf(drSyu.Item("tb1_N0E160") >= 0, "0" & Math.Abs(Decimal.Parse(drSyu.Item("tb1_N0E160"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(drSyu.Item("tb1_N0E160"))).ToString("000000000000"))
                    strdata += IIf(drSyu.Item("tb1_N0E161") >= 0, "0" & Math.Abs(Decimal.Parse(drSyu.Item("tb1_N0E161"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(drSyu.Item("tb1_N0E161"))).ToString("000000000000"))
                    strdata += IIf(drSyu.Item("tb1_N0E162") >= 0, "0" & Math.Abs(Decimal.Parse(drSyu.Item("tb1_N0E162"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(drSyu.Item("tb1_N0E162"))).ToString("000000000000"))
                    strdata += IIf(drSyu.Item("tb1_N0E163") >= 0, "0" & Math.Abs(Decimal.Parse(drSyu.Item("tb1_N0E163"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(drSyu.Item("tb1_N0E163"))).ToString("000000000000"))
                    strdata += IIf(drSyu.Item("tb1_N0E164") >= 0, "0" & Math.Abs(Decimal.Parse(drSyu.Item("tb1_N0E164"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(drSyu.Item("tb1_N0E164"))).ToString("000000000000"))
                    strdata += IIf(drSyu.Item("tb1_N0E165") >= 0, "0" & Math.Abs(Decimal.Parse(drSyu.Item("tb1_N0E165"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(drSyu.Item("tb1_N0E165"))).ToString("000000000000"))

                    ' Here Nothing means the default DateTime, so a row without TUKI gets NENDO's
                    ' year as its key.
                    If ZYOUTUKI = Nothing Then
                        keys1(DCNT) = Z_NENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = ZYOUTUKI.ToString("yyyy")
                    End If

                    ' Maps HCD 0 to "151", 999 to "152", 888 to "153" and every other code to
                    ' "251".
                    keys2(DCNT) = IIf(drSyu.Item("tb1_HCD") = 0, "151", IIf(drSyu.Item("tb1_HCD") = 999, "152", IIf(drSyu.Item("tb1_HCD") = 888, "153", "251")))
                    ' keys3 and keys4 hold the same padded codes as the record, including the
                    ' replacement insurer code when one was found.
                    keys3(DCNT) = int32.Parse(drSyu.Item("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = int32.Parse(HCD).ToString("000").ToString
                    ' Matches the "11" written into the record body.
                    keys5(DCNT) = "11"
                    ary(DCNT) = strdata
                Loop
            End If
        Catch ex As Exception
            ' Adds the method name to the message and keeps the original exception as the inner
            ' exception.
            Throw New Exception("DNEOS11 " + ex.Message, ex)
        Finally
            ' Disposing the reader here releases it both after a full read and after a failure
            ' part-way through the loop.
            If drSyu IsNot Nothing Then
                drSyu.Dispose()
            End If
        End Try
        DNEOS11 = True


    End Function


End Class
End Namespace
