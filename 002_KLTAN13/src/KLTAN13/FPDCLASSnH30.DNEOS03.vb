' Reads yearly rows from NENE0 for one prefecture code, and optionally one insurer code, and turns
' each row into a fixed-width text record with sort keys. The records and keys are appended to the
' class's shared arrays. DNEOS03 builds the SQL, then for each row uses Refer to look up an older
' insurer code and a DIV value in 保険者マスタ, formats the record, and stores it at index DCNT in ary,
' with keys in keys1 to keys5. DCNT and the arrays are class state, so each call keeps growing
' them and callers read them afterwards. Failures are rethrown with the method name prefixed.
Imports KLTAN13.SCM
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Web
Namespace KLTAN13
Partial Public Class FPDCLASSnH30
    ''' <summary>
    ''' Returns True whenever the query and loop finish, so failure shows up only as an exception.
    ''' An empty insurer code selects every insurer of the prefecture that passes the filters.
    ''' </summary>
    Public Function DNEOS03(ByVal g開始年度 As String, ByVal g終了年度 As String,
                            ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim rs As System.Data.Odbc.OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim p As String = ""

        ' Every column gets a tb1_ alias, and the loop reads values back only through those
        ' aliases.
        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.N0E151 as tb1_N0E151"
        sql &= ",tb1.N0E152 as tb1_N0E152"
        sql &= ",tb1.N0E031 as tb1_N0E031"
        sql &= ",tb1.N0E032 as tb1_N0E032"
        sql &= ",tb1.N0E033 as tb1_N0E033"
        sql &= ",tb1.N0E034 as tb1_N0E034"
        sql &= ",tb1.N0E035 as tb1_N0E035"
        sql &= ",tb1.N0E036 as tb1_N0E036"
        sql &= ",tb1.N0E037 as tb1_N0E037"
        sql &= ",tb1.N0E038 as tb1_N0E038"
        sql &= ",tb1.N0E039 as tb1_N0E039"
        sql &= ",tb1.N0E040 as tb1_N0E040"
        sql &= ",tb1.N0E041 as tb1_N0E041"
        sql &= ",tb1.N0E042 as tb1_N0E042"
        sql &= ",tb1.N0E043 as tb1_N0E043"
        sql &= ",tb1.N0E044 as tb1_N0E044"
        sql &= ",tb1.N0E045 as tb1_N0E045"
        sql &= ",tb1.TUKI As tb1_TUKI"
        sql &= " from NENE0 as tb1 "
        ' Both branches share the year range, the master-existence check, the report flag and the
        ' 901–914 exclusion, and the second adds only the insurer filter. A non-numeric code
        ' becomes "=NULL", which no row satisfies, so the reader comes back empty.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' The year bounds are quoted with single quotes doubled. The scalar subquery keeps a
            ' row only when its 報告マスタ entry has N_FPD equal to 1.
            sql &= " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'  " _
                & " and   tb1.TCD=" & If(IsNumeric(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ), gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, "NULL").ToString() _
                & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
                & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904'" _
                & " and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908'" _
                & " and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912'" _
                & " and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            sql &= " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'  " _
                & " and   tb1.TCD=" & If(IsNumeric(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ), gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, "NULL").ToString() _
                & "   and   tb1.HCD=" & If(IsNumeric(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ), gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, "NULL").ToString() _
                & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
                & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904'" _
                & " and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908'" _
                & " and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912'" _
                & " and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        Try
            rs = db.ExecuteSql2(sql, -1)
            With rs
                ' With no rows, nothing is appended and DCNT keeps its previous value.
                If .HasRows = False Then
                Else
                    Do Until rs.Read = False
                        ' TUKI and NENDO are taken from each row, so every row has its own year key
                        ' source and its own amount cutoff.
                        Dim iTUKI As Date = New Date(0)
                        ' A null TUKI leaves iTUKI at New Date(0), which equals DateTime.MinValue,
                        ' the value checked before keys1 is chosen.
                        If IsDBNull(rs("tb1_TUKI")) = False Then iTUKI = rs("tb1_TUKI")
                        Dim iNENDO As Date = rs("tb1_NENDO")

                        ' An OLDHCD of "0" counts as no older code. When one is present, it
                        ' replaces tb1_HCD in the record's insurer field and in keys4, while keys2
                        ' and the DIV lookup still use the current code.
                        Dim HH As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & rs("tb1_TCD") & " and " & "HCD=" & rs("tb1_HCD"))
                        If HH = "0" Then HH = ""
                        Dim HCD As String = IIf(HH <> "", HH, rs("tb1_HCD"))
                        ' DCNT is incremented before the resize, so each entry sits at index DCNT
                        ' and all seven arrays stay the same length; keys0 is resized but never
                        ' assigned here.
                        DCNT = DCNT + 1
                        ReDim Preserve ary(DCNT)
                        ReDim Preserve keys0(DCNT)
                        ReDim Preserve keys1(DCNT)
                        ReDim Preserve keys2(DCNT)
                        ReDim Preserve keys3(DCNT)
                        ReDim Preserve keys4(DCNT)
                        ReDim Preserve keys5(DCNT)
                        p = ""
                        ' The record starts with characters 5–6 of GetWareki's result and four
                        ' zeros, then the 2-digit prefecture and 3-digit insurer codes, so TCD 7
                        ' with HCD 45 gives "07045".
                        p = p & GetWareki(rs("tb1_NENDO")).Substring(5, 2) '審査年月
                        p = p & "0000" '支払年月
                        p = p & Integer.Parse(rs("tb1_TCD")).ToString("00").ToString
                        p = p & Integer.Parse(HCD).ToString("000").ToString
                        p = p & "E "
                        p = p & "03"
                        p = p & "2"
                        ' Today's date in yyMMdd, so the same data exported on different days
                        ' yields different records.
                        p = p & Date.Today.ToString("yyMMdd").ToString
                        p = p & "0000"
                        ' Insurer codes 0, 888 and 999 get "0". Other codes get DIV from 保険者マスタ,
                        ' where "+ 0" forces a number before it is formatted with at least one
                        ' digit.
                        p = p & IIf((rs("tb1_HCD") = 0 Or rs("tb1_HCD") = 888 Or rs("tb1_HCD") = 999), "0", (Refer("保険者マスタ", "DIV", "TCD=" & rs("tb1_TCD") & " And " & "HCD" & "=" & rs("tb1_HCD")) + 0).ToString("0").ToString)
                        ' Each amount takes 13 characters: a sign ("0" for zero or positive, "-"
                        ' for negative) followed by 12 zero-padded digits of the absolute value,
                        ' so -1234 becomes "-000000001234". This field is filled only when NENDO's
                        ' yyyyMMdd text is at most "20010101". That fixed-width string comparison
                        ' orders like dates, so NENDO 2000-04-01 keeps the value while 2001-04-01
                        ' writes thirteen zeros.
                        p = p & If(iNENDO.ToString("yyyyMMdd") <= "20010101", IIf(rs("tb1_N0E151") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0E151"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0E151"))).ToString("000000000000")), "0000000000000")
                        p = p & If(iNENDO.ToString("yyyyMMdd") <= "20010101", IIf(rs("tb1_N0E152") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0E152"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0E152"))).ToString("000000000000")), "0000000000000")
                        ' Eight spaces separate the 151/152 pair from the block of fields 031 to
                        ' 045.
                        p = p & "        "
                        ' Fields 031 to 039 use the same NENDO cutoff and 13-character
                        ' sign-plus-digits layout as 151 and 152.
                        p = p & If(iNENDO.ToString("yyyyMMdd") <= "20010101", IIf(rs("tb1_N0E031") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0E031"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0E031"))).ToString("000000000000")), "0000000000000")
                        p = p & If(iNENDO.ToString("yyyyMMdd") <= "20010101", IIf(rs("tb1_N0E032") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0E032"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0E032"))).ToString("000000000000")), "0000000000000")
                        p = p & If(iNENDO.ToString("yyyyMMdd") <= "20010101", IIf(rs("tb1_N0E033") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0E033"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0E033"))).ToString("000000000000")), "0000000000000")
                        p = p & If(iNENDO.ToString("yyyyMMdd") <= "20010101", IIf(rs("tb1_N0E034") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0E034"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0E034"))).ToString("000000000000")), "0000000000000")
                        p = p & If(iNENDO.ToString("yyyyMMdd") <= "20010101", IIf(rs("tb1_N0E035") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0E035"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0E035"))).ToString("000000000000")), "0000000000000")
                        p = p & If(iNENDO.ToString("yyyyMMdd") <= "20010101", IIf(rs("tb1_N0E036") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0E036"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0E036"))).ToString("000000000000")), "0000000000000")
                        p = p & If(iNENDO.ToString("yyyyMMdd") <= "20010101", IIf(rs("tb1_N0E037") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0E037"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0E037"))).ToString("000000000000")), "0000000000000")
                        p = p & If(iNENDO.ToString("yyyyMMdd") <= "20010101", IIf(rs("tb1_N0E038") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0E038"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0E038"))).ToString("000000000000")), "0000000000000")
                        p = p & If(iNENDO.ToString("yyyyMMdd") <= "20010101", IIf(rs("tb1_N0E039") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0E039"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0E039"))).ToString("000000000000")), "0000000000000")
                        ' Fields 040 to 045 are written for every year, with no date cutoff.
                        p = p & IIf(rs("tb1_N0E040") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0E040"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0E040"))).ToString("000000000000"))
                        p = p & IIf(rs("tb1_N0E041") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0E041"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0E041"))).ToString("000000000000"))
                        p = p & IIf(rs("tb1_N0E042") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0E042"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0E042"))).ToString("000000000000"))
                        p = p & IIf(rs("tb1_N0E043") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0E043"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0E043"))).ToString("000000000000"))
                        p = p & IIf(rs("tb1_N0E044") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0E044"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0E044"))).ToString("000000000000"))
                        p = p & IIf(rs("tb1_N0E045") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0E045"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0E045"))).ToString("000000000000"))
                        ' The year key comes from TUKI when the row has one and falls back to
                        ' NENDO otherwise.
                        If iTUKI = System.DateTime.MinValue Then
                            keys1(DCNT) = iNENDO.ToString("yyyy")
                        Else
                            keys1(DCNT) = iTUKI.ToString("yyyy") '---1
                        End If
                        ' Classifies by the current insurer code, not the older one: 0 gives
                        ' "151", 999 gives "152", 888 gives "153" and any other code gives "251".
                        keys2(DCNT) = IIf(rs("tb1_HCD") = 0, "151", IIf(rs("tb1_HCD") = 999, "152", IIf(rs("tb1_HCD") = 888, "153", "251"))) '====2
                        keys3(DCNT) = Integer.Parse(rs("tb1_TCD")).ToString("00").ToString '---3
                        ' Uses the same 3-digit code as the record, so the key and the record
                        ' agree when an older code was substituted.
                        keys4(DCNT) = Integer.Parse(HCD).ToString("000").ToString '---4
                        keys5(DCNT) = "03" '--5 
                        ary(DCNT) = p
                    Loop
                End If
            End With
            ' The jump leaves the Try block, and Finally still runs and disposes the reader before
            ' True is returned.
            GoTo OwariDNEOS03
        Catch ex As Exception
            ' The original exception stays as InnerException while the message is prefixed with
            ' the method name.
            Throw New Exception("DNEOS03 " & ex.Message, ex)
        Finally
            If rs IsNot Nothing Then rs.Dispose()
        End Try
OwariDNEOS03:
        Return True
    End Function
End Class
End Namespace
