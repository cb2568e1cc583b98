' Selects NENC0 figures for one prefecture code over a range of fiscal years, optionally for a
' single insurer code, and turns each matching row into a fixed-width text record. Each record
' goes into the shared array ary, and its keys go into keys1 to keys5, all at index DCNT, so
' callers read the arrays after the call and DCNT keeps counting across calls. A non-zero OLDHCD
' in the insurer master replaces the row's insurer code in the record and keys. Any failure is
' rethrown with the method name at the front.
Imports Microsoft.VisualBasic
Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Returns True once every row has been read. Errors come back as exceptions, not as False, so
    ''' callers must catch them rather than test the result.
    ''' </summary>
    Public Function DNCOS05(ByVal g開始年度 As String, ByVal g終了年度 As String,
                            ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim DTR_NENC0 As OdbcDataReader = Nothing
        Dim wSQL As String = ""
        Dim wFILE As String = ""
        wSQL = "select "
        wSQL &= " tb1.NENDO as tb1_NENDO"
        wSQL &= ",tb1.TCD as tb1_TCD"
        wSQL &= ",tb1.HCD as tb1_HCD"
        wSQL &= ",tb1.N0C061 as tb1_N0C061"
        wSQL &= ",tb1.N0C062 as tb1_N0C062"
        wSQL &= ",tb1.N0C063 as tb1_N0C063"
        wSQL &= ",tb1.N0C064 as tb1_N0C064"
        wSQL &= ",tb1.N0C066 as tb1_N0C066"
        wSQL &= ",tb1.N0C068 as tb1_N0C068"
        wSQL &= ",tb1.N0C069 as tb1_N0C069"
        wSQL &= ",tb1.N0C071 as tb1_N0C071"
        wSQL &= ",tb1.N0C073 as tb1_N0C073"
        wSQL &= ",tb1.N0C074 as tb1_N0C074"
        wSQL &= ",tb1.N0C075 as tb1_N0C075"
        wSQL &= ",tb1.TUKI As tb1_TUKI"
        wSQL &= " from NENC0 as tb1 "
        ' Both codes go into the SQL without quotes, so each must be digits with an optional
        ' leading minus. Nothing counts as an empty string, and an empty string passes this check.
        ' The year bounds are quoted instead, with any single quote doubled.
        If Not System.Text.RegularExpressions.Regex.IsMatch(If(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, ""), "^-?[0-9]*$") OrElse
           Not System.Text.RegularExpressions.Regex.IsMatch(If(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, ""), "^-?[0-9]*$") Then
            Throw New ArgumentException("DNCOS05 invalid code")
        End If
        ' An empty insurer code selects every insurer of the prefecture, and the other branch adds
        ' an exact HCD match. Both branches keep only rows whose insurer exists in 保険者マスタ, whose
        ' 報告マスタ N_FPD is 1, and whose HCD is not 901 through 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            wSQL &= " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'  " & _
                                                           " and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                                                           " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD  " & _
                                                           " and   HCD=tb1.HCD)=1" & _
                                                           " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903'" & _
                                                           " and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906'" & _
                                                           " and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909'" & _
                                                           " and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912'" & _
                                                           " and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            wSQL &= " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'  " & _
                                                           " and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & _
                                                           "   and   tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                                                           " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD  " & _
                                                           " and   HCD=tb1.HCD)=1" & _
                                                           " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903'" & _
                                                           " and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906'" & _
                                                           " and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909'" & _
                                                           " and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912'" & _
                                                           " and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        DNCOS05 = False
        Try
            ' The reader is disposed in the Finally block whether the rows are read fully or an
            ' exception stops the loop.
            DTR_NENC0 = db.ExecuteSql2(wSQL, -1)
            If DTR_NENC0.HasRows = True Then
                While DTR_NENC0.Read
                    ' A Date of zero ticks equals the default Date value, so the test against
                    ' Nothing further down is true exactly when TUKI is null.
                    Dim w打切年月 As Date = New DateTime(0)
                    If IsDBNull(DTR_NENC0("tb1_TUKI")) = False Then
                        w打切年月 = DTR_NENC0("tb1_TUKI")
                    End If
                    Dim w処理年度 As Date = DTR_NENC0("tb1_NENDO")
                    Dim kakuho As String = ""
                    ' An OLDHCD of "0" means there is no former code. A non-zero one replaces HCD
                    ' in the record and in keys4, but the tests for 0, 888 and 999 and the DIV
                    ' lookup still use the current HCD.
                    kakuho = Refer("保険者マスタ", "OLDHCD", "TCD=" & DTR_NENC0("tb1_TCD") & " and " & "HCD=" & DTR_NENC0("tb1_HCD"))
                    If kakuho = "0" Then
                        kakuho = ""
                    End If
                    Dim hcd As String = IIf(kakuho <> "", kakuho, DTR_NENC0("tb1_HCD"))

                    ' Each row fills only index DCNT. ReDim Preserve grows every array to DCNT+1
                    ' elements and keeps the earlier entries, and keys0 is resized in step but
                    ' never assigned here.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    wFILE = ""
                    ' The record starts with two characters from position 5 of GetWareki's result,
                    ' then four zeros, then TCD as 2 digits and the mapped code as 3 digits. For
                    ' example, TCD 7 with hcd 45 gives "07045".
                    wFILE &= GetWareki(DTR_NENC0("tb1_NENDO")).Substring(5, 2)
                    wFILE &= "0000"
                    wFILE &= Int32.Parse(DTR_NENC0("tb1_TCD")).ToString("00").ToString
                    wFILE &= Int32.Parse(hcd).ToString("000").ToString
                    wFILE &= "C "
                    wFILE &= "05"
                    wFILE &= "2"
                    ' Today's date appears as yyMMdd, so the same data yields a different record
                    ' on another day.
                    wFILE &= Date.Today.ToString("yyMMdd").ToString
                    wFILE &= "0000"
                    ' The division digit is "0" for HCD 0, 888 and 999. Otherwise DIV is read from
                    ' 保険者マスタ, and adding 0 makes it numeric so the "0" format can apply.
                    wFILE &= IIf(DTR_NENC0("tb1_HCD") = 0 Or DTR_NENC0("tb1_HCD") = 888 Or DTR_NENC0("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & DTR_NENC0("tb1_TCD") & " And " & "HCD" & "=" & DTR_NENC0("tb1_HCD")) + 0).ToString("0").ToString)
                    ' These add 34 blank characters of padding before the amount fields.
                    wFILE &= "             "
                    wFILE &= "             "
                    wFILE &= "        "
                    ' Each amount field is 13 characters: "0" for zero or positive, or "-" for
                    ' negative, followed by the absolute value padded to 12 digits. For example,
                    ' -1234 becomes "-000000001234" and 500 becomes "0000000000500". A value
                    ' longer than 12 digits lengthens its field and shifts every field after it.
                    wFILE &= IIf(DTR_NENC0("tb1_N0C061") >= 0, "0" & System.Math.Abs(Decimal.Parse(DTR_NENC0("tb1_N0C061"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(DTR_NENC0("tb1_N0C061"))).ToString("000000000000"))
                    wFILE &= IIf(DTR_NENC0("tb1_N0C062") >= 0, "0" & System.Math.Abs(Decimal.Parse(DTR_NENC0("tb1_N0C062"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(DTR_NENC0("tb1_N0C062"))).ToString("000000000000"))
                    wFILE &= IIf(DTR_NENC0("tb1_N0C063") >= 0, "0" & System.Math.Abs(Decimal.Parse(DTR_NENC0("tb1_N0C063"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(DTR_NENC0("tb1_N0C063"))).ToString("000000000000"))
                    wFILE &= IIf(DTR_NENC0("tb1_N0C064") >= 0, "0" & System.Math.Abs(Decimal.Parse(DTR_NENC0("tb1_N0C064"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(DTR_NENC0("tb1_N0C064"))).ToString("000000000000"))
                    ' Thirteen zeros take up a slot as wide as an amount field, so the amounts
                    ' after it keep their positions.
                    wFILE &= "0000000000000"
                    wFILE &= IIf(DTR_NENC0("tb1_N0C066") >= 0, "0" & System.Math.Abs(Decimal.Parse(DTR_NENC0("tb1_N0C066"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(DTR_NENC0("tb1_N0C066"))).ToString("000000000000"))
                    wFILE &= "0000000000000"
                    wFILE &= IIf(DTR_NENC0("tb1_N0C068") >= 0, "0" & System.Math.Abs(Decimal.Parse(DTR_NENC0("tb1_N0C068"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(DTR_NENC0("tb1_N0C068"))).ToString("000000000000"))
                    wFILE &= IIf(DTR_NENC0("tb1_N0C069") >= 0, "0" & System.Math.Abs(Decimal.Parse(DTR_NENC0("tb1_N0C069"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(DTR_NENC0("tb1_N0C069"))).ToString("000000000000"))
                    wFILE &= "0000000000000"
                    wFILE &= IIf(DTR_NENC0("tb1_N0C071") >= 0, "0" & System.Math.Abs(Decimal.Parse(DTR_NENC0("tb1_N0C071"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(DTR_NENC0("tb1_N0C071"))).ToString("000000000000"))
                    wFILE &= "0000000000000"
                    wFILE &= IIf(DTR_NENC0("tb1_N0C073") >= 0, "0" & System.Math.Abs(Decimal.Parse(DTR_NENC0("tb1_N0C073"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(DTR_NENC0("tb1_N0C073"))).ToString("000000000000"))
                    wFILE &= IIf(DTR_NENC0("tb1_N0C074") >= 0, "0" & System.Math.Abs(Decimal.Parse(DTR_NENC0("tb1_N0C074"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(DTR_NENC0("tb1_N0C074"))).ToString("000000000000"))
                    wFILE &= IIf(DTR_NENC0("tb1_N0C075") >= 0, "0" & System.Math.Abs(Decimal.Parse(DTR_NENC0("tb1_N0C075"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(DTR_NENC0("tb1_N0C075"))).ToString("000000000000"))
                    ' keys1 takes the year of the cutoff month TUKI when it is present, and
                    ' otherwise the year of NENDO.
                    If w打切年月 = Nothing Then
                        keys1(DCNT) = w処理年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = w打切年月.ToString("yyyy")
                    End If
                    ' HCD 0 maps to "131", 999 to "132", 888 to "133", and any other insurer to
                    ' "231".
                    keys2(DCNT) = IIf(DTR_NENC0("tb1_HCD") = 0, "131", IIf(DTR_NENC0("tb1_HCD") = 999, "132", IIf(DTR_NENC0("tb1_HCD") = 888, "133", "231")))
                    keys3(DCNT) = Int32.Parse(DTR_NENC0("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Int32.Parse(hcd).ToString("000").ToString
                    keys5(DCNT) = "05"
                    ary(DCNT) = wFILE

                End While
            End If
        Catch OTP As Exception
            ' The original exception is kept as the inner exception, and the message gains the
            ' method name.
            Throw New Exception("DNCOS05 " & OTP.Message, OTP)
        Finally
            If DTR_NENC0 IsNot Nothing Then DTR_NENC0.Dispose()
        End Try
        Return True
    End Function
End Class
End Namespace
