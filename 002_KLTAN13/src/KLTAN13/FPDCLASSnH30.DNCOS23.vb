' Reads rows from NENC04 for one prefecture and a range of years, optionally for one insurer, and
' turns each row into a fixed-width text record with matching sort keys. The SQL is built first.
' Each row is then read, filled out with lookups in 保険者マスタ through Refer, formatted, and appended
' to DCNT and to arrays that live outside this method, so records build up across calls. Each
' record's index in ary matches the same index in keys1 to keys5, which hold the year, a category
' code, the prefecture, the insurer and "23".
Imports System.Data.Odbc
Imports System.Linq.Expressions
Imports System.Web.UI

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Returns True whenever it returns. Any failure inside the Try is rethrown, so the False set
    ''' before it is never handed back.
    ''' </summary>
    Public Function DNCOS23(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim ds As OdbcDataReader = Nothing
        Dim w_str As String = ""
        Dim pWNG As String = ""
        Dim objcnt As Integer
        Dim pDTm As DateTime   'キー データ年月
        Dim pDTs As DateTime
        Dim pHCD As String
        Dim pTCD As Integer
        Dim pTUKI As DateTime

        ' Every column gets a tb1_ alias because the loop reads values by these names, so renaming
        ' an alias means changing the matching ds.Item call.
        w_str = "select "
        w_str &= " tb1.NENDO as tb1_NENDO"      ' データ作成年月
        w_str &= ",tb1.TCD as tb1_TCD" '    ''D3B24
        w_str &= ",tb1.HCD as tb1_HCD" '    ''D3B21
        w_str &= ",tb1.N0C331 as tb1_N0C331" '    ''D3B01V6
        w_str &= ",tb1.N0C332 as tb1_N0C332" '    ''D3B02V6
        w_str &= ",tb1.N0C333 as tb1_N0C333" '    ''D3B03V6
        w_str &= ",tb1.N0C334 as tb1_N0C334" '     ''D3B04V6
        w_str &= ",tb1.N0C335 as tb1_N0C335" '     ''D3B05V6
        w_str &= ",tb1.N0C336 as tb1_N0C336" '    ''D3B06V6
        w_str &= ",tb1.N0C337 as tb1_N0C337" '    ''D3B07V6
        w_str &= ",tb1.N0C338 as tb1_N0C338" '    ''D3B08V6
        w_str &= ",tb1.N0C339 as tb1_N0C339" '    ''D3B09V6
        w_str &= ",tb1.N0C340 as tb1_N0C340" '    ''D3B10V6
        w_str &= ",tb1.N0C341 as tb1_N0C341"
        w_str &= ",tb1.N0C342 as tb1_N0C342"
        w_str &= ",tb1.N0C343 as tb1_N0C343"
        w_str &= ",tb1.N0C344 as tb1_N0C344"
        w_str &= ",tb1.N0C345 as tb1_N0C345"
        w_str &= ",tb1.TUKI As tb1_TUKI"
        w_str &= " from NENC04 as tb1 "
        '保険者入力対応 
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' The year bounds are compared as quoted strings, with single quotes doubled so a
            ' quote in the input stays inside the literal.
            w_str &= " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'"
            ' CLng runs before the Try, so a blank or non-numeric prefecture or insurer number
            ' throws InvalidCastException without the DNCOS23 prefix.
            w_str &= "   and   tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString()
            w_str &= " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            w_str &= " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
            ' A blank insurer number covers every insurer of the prefecture that exists in 保険者マスタ
            ' and has N_FPD = 1 in 報告マスタ, except codes 901 to 914.
            w_str &= " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            w_str &= " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'"
            w_str &= "   and   tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString()
            w_str &= "   and   tb1.HCD=" & CLng(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString()
            w_str &= " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            w_str &= " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
            w_str &= " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DNCOS23 = False
        Try
            Dim HOSNAME As String
            Dim pPageCount As Integer
            Dim KOT3 As String
            ' When the reader has no rows, nothing is appended and the method still returns True.
            ds = db.ExecuteSql2(w_str, -1)
            If (ds.HasRows) Then
                ' 改頁制御キー：都道府県番号,保険者コード  input .key2,key3
                Do Until ds.Read = False
                    ' Resetting on each row keeps a null TUKI from inheriting the previous row's
                    ' date. DateTime(0) is the marker tested when keys1 is set.
                    pDTs = New DateTime(0)
                    If IsDBNull(ds.Item("tb1_TUKI")) = False Then
                        pDTs = ds.Item("tb1_TUKI")       ' 審査年月
                    End If
                    ' NENDO must convert to DateTime. A null here throws inside the Try and is
                    ' reported with the DNCOS23 prefix.
                    pDTm = ds.Item("tb1_NENDO")       ' データ作成年月
                    HOSNAME = Refer("保険者マスタ", "OLDHCD", "TCD=" & ds.Item("tb1_TCD") & " and " & "HCD=" & ds.Item("tb1_HCD"))
                    If HOSNAME = "0" Then
                        HOSNAME = ""
                    End If
                    ' OLDHCD replaces HCD when it is neither empty nor "0". For example, HCD 12
                    ' with OLDHCD "0" gives 12, written as "012". A six-digit OLDHCD makes that
                    ' field six characters wide.
                    Dim cHCD As String = IIf(HOSNAME <> "", HOSNAME, ds.Item("tb1_HCD")) '高額総計は６桁
                    ' DCNT grows before the arrays, so each new entry sits at index DCNT. All
                    ' seven arrays stay the same length, including keys0, which is resized here
                    ' but not assigned.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    w_str = ""
                    ' The header starts with two characters taken from positions 5 and 6 of the
                    ' GetWareki result, then "0000", the prefecture as two digits and the insurer
                    ' code padded to three digits.
                    w_str &= GetWareki(ds.Item("tb1_NENDO")).Substring(5, 2) '5121
                    w_str &= "0000"                                              ''1121
                    w_str &= Int32.Parse(ds.Item("tb1_TCD")).ToString("00").ToString() ''1222
                    w_str &= Int32.Parse(cHCD).ToString("000").ToString()             ''1362
                    w_str &= "C "                              ''1420
                    w_str &= "23"                    ''1440
                    w_str &= "2"                   ''1480
                    ' The creation date is today's date as yyMMdd, so rerunning on another day
                    ' changes these six characters.
                    w_str &= DateTime.Today.ToString("yyMMdd").ToString() ''1550
                    w_str &= "0000"                '' 1570
                    ' IIf is an ordinary function, so Refer for DIV runs even for HCD 0, 888 and
                    ' 999, whose field is forced to "0". Adding 0D turns the lookup into a
                    ' Decimal, and format "0" writes it as a whole number.
                    w_str &= IIf(ds.Item("tb1_HCD") = 0 Or ds.Item("tb1_HCD") = 888 Or ds.Item("tb1_HCD") = 999, "0", _
                            (Refer("保険者マスタ", "DIV", "TCD=" & ds.Item("tb1_TCD") & " And " & "HCD" & "=" & ds.Item("tb1_HCD")) + 0D).ToString("0").ToString)
                    ' These three blank fields of 13, 13 and 8 characters bring the header to 61
                    ' characters when the insurer code has three digits and DIV has one.
                    w_str &= "             "         ''連番           
                    w_str &= "             "         '' 事業主体番号     
                    w_str &= "        "     '' データ伝送日   
                    '   履歴事項      
                    w_str &= IIf(ds.Item("tb1_N0C331") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(ds.Item("tb1_N0C331") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ds.Item("tb1_N0C331") + 0)).ToString("000000000000"))
                    w_str &= IIf(ds.Item("tb1_N0C332") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(ds.Item("tb1_N0C332") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ds.Item("tb1_N0C332") + 0)).ToString("000000000000"))
                    w_str &= IIf(ds.Item("tb1_N0C333") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(ds.Item("tb1_N0C333") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ds.Item("tb1_N0C333") + 0)).ToString("000000000000"))
                    w_str &= IIf(ds.Item("tb1_N0C334") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(ds.Item("tb1_N0C334") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ds.Item("tb1_N0C334") + 0)).ToString("000000000000"))
                    w_str &= IIf(ds.Item("tb1_N0C335") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(ds.Item("tb1_N0C335") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ds.Item("tb1_N0C335") + 0)).ToString("000000000000"))
                    w_str &= IIf(ds.Item("tb1_N0C336") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(ds.Item("tb1_N0C336") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ds.Item("tb1_N0C336") + 0)).ToString("000000000000"))
                    w_str &= IIf(ds.Item("tb1_N0C337") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(ds.Item("tb1_N0C337") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ds.Item("tb1_N0C337") + 0)).ToString("000000000000"))
                    w_str &= IIf(ds.Item("tb1_N0C338") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(ds.Item("tb1_N0C338") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ds.Item("tb1_N0C338") + 0)).ToString("000000000000"))
                    w_str &= IIf(ds.Item("tb1_N0C339") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(ds.Item("tb1_N0C339") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ds.Item("tb1_N0C339") + 0)).ToString("000000000000"))
                    w_str &= IIf(ds.Item("tb1_N0C340") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(ds.Item("tb1_N0C340") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ds.Item("tb1_N0C340") + 0)).ToString("000000000000"))
                    w_str &= IIf(ds.Item("tb1_N0C341") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(ds.Item("tb1_N0C341") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ds.Item("tb1_N0C341") + 0)).ToString("000000000000"))
                    w_str &= IIf(ds.Item("tb1_N0C342") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(ds.Item("tb1_N0C342") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ds.Item("tb1_N0C342") + 0)).ToString("000000000000"))
                    w_str &= IIf(ds.Item("tb1_N0C343") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(ds.Item("tb1_N0C343") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ds.Item("tb1_N0C343") + 0)).ToString("000000000000"))
                    w_str &= IIf(ds.Item("tb1_N0C344") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(ds.Item("tb1_N0C344") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ds.Item("tb1_N0C344") + 0)).ToString("000000000000"))
                    w_str &= IIf(ds.Item("tb1_N0C345") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(ds.Item("tb1_N0C345") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(ds.Item("tb1_N0C345") + 0)).ToString("000000000000"))
                    ' 改頁制御キー：年度,都道府県番号,保険者コード  input .key1,key2,key3
                    ' データ作成年度      　key1
                    ' 都道府県番号        　key3
                    ' 保険者コード        　key4
                    If pDTs = #12:00:00 AM# Then
                        ' pDTs keeps DateTime(0) when TUKI is null, which equals midnight. The
                        ' year then comes from NENDO instead. Both values are read from each row, so
                        ' every record gets its own row's year.
                        keys1(DCNT) = pDTm.ToString("yyyy")
                    Else
                        ' The year key comes from TUKI when it is present and from NENDO
                        ' otherwise.
                        keys1(DCNT) = pDTs.ToString("yyyy")
                    End If
                    ' HCD 0 maps to "131", 999 to "132", 888 to "133", and every other code to
                    ' "231". Every nested IIf branch is evaluated, whichever one is chosen.
                    keys2(DCNT) = IIf(ds.Item("tb1_HCD") = 0, "131", IIf(ds.Item("tb1_HCD") = 999, "132", IIf(ds.Item("tb1_HCD") = 888, "133", "231")))
                    ' The prefecture and insurer keys repeat the header's formatting, so sorting
                    ' by keys agrees with the record text.
                    keys3(DCNT) = Int32.Parse(ds.Item("tb1_TCD")).ToString("00").ToString() ''1222
                    keys4(DCNT) = Int32.Parse(cHCD).ToString("000").ToString()             ''1362
                    keys5(DCNT) = "23"
                    ' The record is stored last, at the same index as its keys.
                    ary(DCNT) = w_str

                Loop
            Else

            End If

        Catch ex As Exception
            ' The original exception is kept as the inner exception, and the message is prefixed
            ' with the method name.
            Throw New Exception("DNCOS23 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finishes or throws.
            If ds IsNot Nothing Then ds.Dispose()
        End Try

        ' Reached only when every row has been read and appended without error.
        DNCOS23 = True
    End Function

End Class
End Namespace
