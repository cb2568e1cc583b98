' Reads month rows from GETUB02 for one prefecture code, and optionally one insurer code, and
' turns each row into a fixed-width text record plus sort keys. DGBOS33 and DGBOS34 run the same
' query and build the same layout; they differ only in the form code "33" or "34" written into the
' record and into keys5. Both append to the shared instance arrays ary and keys0–keys5 at index
' DCNT, which they advance once per row. Successive calls therefore add to earlier results rather
' than replace them.
Imports System.Data.Odbc
Imports System.Web
Imports System.Web.UI
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Namespace KLTAN13
Partial Public Class FPDCLASSg

    '33	健保（国保組合）本人一部負担減免後医療費等集計表　（ｻﾝｼﾞｭｳｻﾝ）
    Public Function DGBOS33(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' The reader is disposed in the Finally block, so it is released whether the loop finishes
        ' or throws.
        Dim drrs As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim w_wkholyy As String = ""

        sql = ""
        sql = sql + "select "
        sql = sql + " tb1.NENDO as tb1_NENDO"
        sql = sql + ",tb1.TUKI as tb1_TUKI"
        sql = sql + ",tb1.TCD as tb1_TCD"
        sql = sql + ",tb1.HCD as tb1_HCD"

        sql = sql + " from GETUB02 as tb1 "

        ' An empty insurer code selects every insurer in the prefecture; any other value also
        ' restricts HCD. CLng runs here, before the Try, so a non-numeric code raises a plain
        ' conversion error without the "DGBOS33" prefix.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' The month bounds are text literals with single quotes doubled. TCD is rendered
            ' through CLng, so "07" becomes 7. A row with no matching 報告マスタ row gives a NULL
            ' subquery and is dropped, because NULL=1 is not true.
            sql = sql + " where " _
            & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "'" _
            & " and " _
            & "'" & Replace(g終了年月, "'", "''") & "'" _
            & "   and " _
            & "  tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" _
            & " and " _
            & "  EXISTS(" _
            & "SELECT HCD FROM 保険者マスタ" _
            & " WHERE HCD = " _
            & " tb1.HCD" _
            & " and TCD=tb1.TCD" _
            & ")" _
            & "  and " _
            & "  (select G_FPD from 報告マスタ where " _
            & " TCD=tb1.TCD " _
            & " and " _
            & " HCD=tb1.HCD)=1" _
            & " and " _
            & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')" _
            & "   and tb1.NENDO >= '2018/01/01'"
        Else
            ' Same filters as the branch above, plus HCD rendered through CLng, so "012" is sent
            ' as 12.
            sql = sql + " where " _
            & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "'" _
            & " and " _
            & "'" & Replace(g終了年月, "'", "''") & "'" _
            & "   and " _
            & "  tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" _
            & "   and " _
            & "  tb1.HCD=" & CLng(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & "" _
            & " and " _
            & "  EXISTS(" _
            & "SELECT HCD FROM 保険者マスタ" _
            & " WHERE HCD = " _
            & " tb1.HCD" _
            & " and TCD=tb1.TCD" _
            & ")" _
            & "  and " _
            & "  (select G_FPD from 報告マスタ where " _
            & " TCD=tb1.TCD " _
            & " and " _
            & " HCD=tb1.HCD)=1" _
            & " and " _
            & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')" _
            & "   and tb1.NENDO >= '2018/01/01'"
        End If

        Dim w_out As Boolean = False
        Try
            ' The whole filter is applied in SQL, so every row read here is turned into a record.
            drrs = Me.db.ExecuteSql2(sql)

            '次のレコードに
            If drrs.HasRows Then
                Do While drrs.Read
                    ' CDate throws on a NULL or unparsable column; the Catch below then rethrows
                    ' it with the method prefix.
                    Dim w_tuki As Date = CDate(drrs("tb1_TUKI"))
                    Dim w_nendo As Date = CDate(drrs("tb1_NENDO"))
                    ' This lookup matches on TCD and HCD, as the DIV lookup below does.
                    Dim w_OLDHCD As String = Me.Refer("保険者マスタ", "OLDHCD", "TCD=" & drrs("tb1_TCD") & " and " & "HCD=" & drrs("tb1_HCD"))
                    Dim w_HCD As String
                    ' A stored OLDHCD of "0" counts as no old code. Any other non-empty value
                    ' replaces HCD in the record and in keys4. For example, HCD 5 with OLDHCD 123
                    ' yields "123".
                    If w_OLDHCD = "0" Then
                        w_OLDHCD = ""
                    End If
                    w_HCD = IIf(w_OLDHCD <> "", w_OLDHCD, drrs("tb1_HCD"))

                    ' DCNT is raised before resizing, so the new row lands in slot DCNT. All seven
                    ' arrays are resized together so one index addresses one row in each.
                    DCNT += 1
                    ReDim Preserve Me.ary(DCNT)
                    ReDim Preserve Me.keys0(DCNT)
                    ReDim Preserve Me.keys1(DCNT)
                    ReDim Preserve Me.keys2(DCNT)
                    ReDim Preserve Me.keys3(DCNT)
                    ReDim Preserve Me.keys4(DCNT)
                    ReDim Preserve Me.keys5(DCNT)
                    ' Record layout: 2 characters of the NENDO era form, 4 of the TUKI era
                    ' year-month, TCD as 2 digits, HCD as 3 digits, "B ", form code, "1", today as
                    ' yyMMdd, TUKI year-month again, then a DIV character. Substring throws if the
                    ' converted text is too short.
                    w_wkholyy = ""
                    w_wkholyy += GetWareki(CStr(drrs("tb1_NENDO"))).Substring(5, 2)
                    w_wkholyy += GetWarekiYM(CStr(drrs("tb1_TUKI"))).Substring(5, 4)
                    ' Integer.Parse on TCD drops any leading zeros before padding, so "7" and
                    ' "007" both give "07".
                    w_wkholyy += Integer.Parse(CStr(drrs("tb1_TCD"))).ToString("00").ToString()
                    w_wkholyy += Integer.Parse(w_HCD).ToString("000").ToString()
                    w_wkholyy += "B "
                    w_wkholyy += "33"
                    w_wkholyy += "1"
                    ' Today's date is written into every record, so the same data produces
                    ' different records on different days.
                    w_wkholyy += Date.Today.ToString("yyMMdd").ToString()
                    w_wkholyy += GetWarekiYM(CStr(drrs("tb1_TUKI"))).Substring(5, 4)
                    ' HCD is compared as text, not as a number. IIf evaluates both branches, so
                    ' Refer runs for every row even when a single space is written.
                    w_wkholyy &= IIf(drrs.Item("tb1_HCD") >= "001" And drrs.Item("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & drrs.Item("tb1_TCD") & " and " & "HCD" & "=" & drrs.Item("tb1_HCD")), " ")

                    ' After the 34 blanks come fifteen 13-digit zero fields, 195 characters in
                    ' all; the total width depends on these counts.
                    w_wkholyy += "             "
                    w_wkholyy += "             "
                    w_wkholyy += "        "
                    w_wkholyy += "0000000000000"
                    w_wkholyy += "0000000000000"
                    w_wkholyy += "0000000000000"
                    w_wkholyy += "0000000000000"
                    w_wkholyy += "0000000000000"
                    w_wkholyy += "0000000000000"
                    w_wkholyy += "0000000000000"
                    w_wkholyy += "0000000000000"
                    w_wkholyy += "0000000000000"
                    w_wkholyy += "0000000000000"
                    w_wkholyy += "0000000000000"
                    w_wkholyy += "0000000000000"
                    w_wkholyy += "0000000000000"
                    w_wkholyy += "0000000000000"
                    w_wkholyy += "0000000000000"

                    ' keys1 gets a four-digit year; for TUKI 2019/05/01 it is "2019".
                    If IsDBNull(w_tuki) Then
                        Me.keys1(DCNT) = w_nendo.ToString("yyyy")
                    Else
                        Me.keys1(DCNT) = w_tuki.ToString("yyyy")
                    End If

                    ' The first character is "1" when TUKI falls in April or May and its year
                    ' differs from the NENDO year; otherwise it is "2". The last two characters
                    ' are B1 for HCD 0, B2 for 999, B3 for 888 and B4 otherwise. This uses the
                    ' original tb1_HCD, not the replaced w_HCD. For example, NENDO 2018, TUKI
                    ' 2019/04 and HCD 888 give "1B3".
                    Me.keys2(DCNT) =
                    IIf((w_tuki.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or w_tuki.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And w_nendo.ToString("yyyyMMdd").ToString.Substring(0, 4) <> w_tuki.ToString("yyyyMMdd").ToString.Substring(0, 4),
                    IIf(drrs.Item("tb1_HCD") = 0, "1B1", (IIf(drrs.Item("tb1_HCD") = 999, "1B2", IIf(drrs.Item("tb1_HCD") = 888, "1B3", "1B4")))),
                    IIf(drrs.Item("tb1_HCD") = 0, "2B1", (IIf(drrs.Item("tb1_HCD") = 999, "2B2", IIf(drrs.Item("tb1_HCD") = 888, "2B3", "2B4")))))


                    ' keys3 and keys4 repeat the padded codes from the record. keys4 therefore
                    ' also carries OLDHCD when one was substituted.
                    Me.keys3(DCNT) = Integer.Parse(CStr(drrs.Item("tb1_TCD"))).ToString("00").ToString()
                    Me.keys4(DCNT) = Integer.Parse(w_HCD).ToString("000").ToString()
                    Me.keys5(DCNT) = "33"
                    ' keys0 is resized but never assigned here, so its new slot stays Nothing.
                    Me.ary(DCNT) = w_wkholyy

                Loop
            End If
        Catch ex As Exception
            ' The inner exception is kept, and the method name is prepended so the failing form
            ' can be identified.
            Throw New Exception("DGBOS33 " + ex.Message, ex)
        Finally
            If drrs IsNot Nothing Then
                drrs.Dispose()
            End If
        End Try

        ' True is returned whenever no exception occurred. A query with no rows also returns True
        ' and leaves DCNT unchanged.
        w_out = True
        Return w_out

    End Function
    '34	国保組合　一部負担減免後医療費給付費等集計表　（ｻﾝｼﾞｭｳﾖﾝ）
    Public Function DGBOS34(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' Same structure as DGBOS33; only the form code differs, and the reader is again disposed
        ' in Finally.
        Dim drrs As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim w_wkholyy As String = ""

        sql = ""
        sql = sql + "select "
        sql = sql + " tb1.NENDO as tb1_NENDO"
        sql = sql + ",tb1.TUKI as tb1_TUKI"
        sql = sql + ",tb1.TCD as tb1_TCD"
        sql = sql + ",tb1.HCD as tb1_HCD"

        sql = sql + " from GETUB02 as tb1 "

        ' The empty-insurer test and the CLng conversions behave exactly as in DGBOS33, including
        ' the unwrapped conversion error.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql = sql + " where " _
            & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "'" _
            & " and " _
            & "'" & Replace(g終了年月, "'", "''") & "'" _
            & "   and " _
            & "  tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" _
            & " and " _
            & "  EXISTS(" _
            & "SELECT HCD FROM 保険者マスタ" _
            & " WHERE HCD = " _
            & " tb1.HCD" _
            & " and TCD=tb1.TCD" _
            & ")" _
            & "  and " _
            & "  (select G_FPD from 報告マスタ where " _
            & " TCD=tb1.TCD " _
            & " and " _
            & " HCD=tb1.HCD)=1" _
            & " and " _
            & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')" _
            & "   and tb1.NENDO >= '2018/01/01'"
        Else
            ' The HCD filter takes the numeric form of the insurer code, so leading zeros are
            ' dropped in the SQL text.
            sql = sql + " where " _
            & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "'" _
            & " and " _
            & "'" & Replace(g終了年月, "'", "''") & "'" _
            & "   and " _
            & "  tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" _
            & "   and " _
            & "  tb1.HCD=" & CLng(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & "" _
            & " and " _
            & "  EXISTS(" _
            & "SELECT HCD FROM 保険者マスタ" _
            & " WHERE HCD = " _
            & " tb1.HCD" _
            & " and TCD=tb1.TCD" _
            & ")" _
            & "  and " _
            & "  (select G_FPD from 報告マスタ where " _
            & " TCD=tb1.TCD " _
            & " and " _
            & " HCD=tb1.HCD)=1" _
            & " and " _
            & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')" _
            & "   and tb1.NENDO >= '2018/01/01'"
        End If

        Dim w_out As Boolean = False
        Try
            drrs = Me.db.ExecuteSql2(sql)

            '次のレコードに
            If drrs.HasRows Then
                ' Each row read adds exactly one record to the shared arrays.
                Do While drrs.Read
                    Dim w_tuki As Date = CDate(drrs("tb1_TUKI"))
                    Dim w_nendo As Date = CDate(drrs("tb1_NENDO"))

                    ' OLDHCD is looked up by the same TCD and HCD pair as in DGBOS33.
                    Dim w_OLDHCD As String = Me.Refer("保険者マスタ", "OLDHCD", "TCD=" & drrs("tb1_TCD") & " and " & "HCD=" & drrs("tb1_HCD"))
                    Dim w_HCD As String
                    ' "0" is cleared so that only a real old code replaces HCD.
                    If w_OLDHCD = "0" Then
                        w_OLDHCD = ""
                    End If
                    w_HCD = IIf(w_OLDHCD <> "", w_OLDHCD, drrs("tb1_HCD"))

                    ' The counter is continued from any earlier DGBOS33 call, so records of both
                    ' forms share one sequence.
                    DCNT += 1
                    ReDim Preserve Me.ary(DCNT)
                    ReDim Preserve Me.keys0(DCNT)
                    ReDim Preserve Me.keys1(DCNT)
                    ReDim Preserve Me.keys2(DCNT)
                    ReDim Preserve Me.keys3(DCNT)
                    ReDim Preserve Me.keys4(DCNT)
                    ReDim Preserve Me.keys5(DCNT)
                    ' Same layout as DGBOS33 with "34" as the form code, so the records of the two
                    ' forms differ only in those two characters and in their data.
                    w_wkholyy = ""
                    w_wkholyy += GetWareki(CStr(drrs("tb1_NENDO"))).Substring(5, 2)
                    w_wkholyy += GetWarekiYM(CStr(drrs("tb1_TUKI"))).Substring(5, 4)
                    w_wkholyy += Integer.Parse(CStr(drrs("tb1_TCD"))).ToString("00").ToString()
                    w_wkholyy += Integer.Parse(w_HCD).ToString("000").ToString()
                    w_wkholyy += "B "
                    w_wkholyy += "34"
                    w_wkholyy += "1"
                    w_wkholyy += Date.Today.ToString("yyMMdd").ToString()
                    w_wkholyy += GetWarekiYM(CStr(drrs("tb1_TUKI"))).Substring(5, 4)
                    ' Refer is always evaluated because of IIf; the DIV character is used only for
                    ' HCD text from "001" to "887".
                    w_wkholyy &= IIf(drrs.Item("tb1_HCD") >= "001" And drrs.Item("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & drrs.Item("tb1_TCD") & " and " & "HCD" & "=" & drrs.Item("tb1_HCD")), " ")

                    w_wkholyy += "             "
                    w_wkholyy += "             "
                    w_wkholyy += "        "
                    ' Fifteen zero-filled fields of 13 digits follow, as in DGBOS33.
                    w_wkholyy += "0000000000000"
                    w_wkholyy += "0000000000000"
                    w_wkholyy += "0000000000000"
                    w_wkholyy += "0000000000000"
                    w_wkholyy += "0000000000000"
                    w_wkholyy += "0000000000000"
                    w_wkholyy += "0000000000000"
                    w_wkholyy += "0000000000000"
                    w_wkholyy += "0000000000000"
                    w_wkholyy += "0000000000000"
                    w_wkholyy += "0000000000000"
                    w_wkholyy += "0000000000000"
                    w_wkholyy += "0000000000000"
                    w_wkholyy += "0000000000000"
                    w_wkholyy += "0000000000000"

                    If IsDBNull(w_tuki) Then
                        Me.keys1(DCNT) = w_nendo.ToString("yyyy")
                    Else
                        Me.keys1(DCNT) = w_tuki.ToString("yyyy")
                    End If

                    ' Same key rule as DGBOS33: April or May of a year other than the NENDO year
                    ' gives the "1" prefix.
                    Me.keys2(DCNT) =
                    IIf((w_tuki.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or w_tuki.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And w_nendo.ToString("yyyyMMdd").ToString.Substring(0, 4) <> w_tuki.ToString("yyyyMMdd").ToString.Substring(0, 4),
                    IIf(drrs.Item("tb1_HCD") = 0, "1B1", (IIf(drrs.Item("tb1_HCD") = 999, "1B2", IIf(drrs.Item("tb1_HCD") = 888, "1B3", "1B4")))),
                    IIf(drrs.Item("tb1_HCD") = 0, "2B1", (IIf(drrs.Item("tb1_HCD") = 999, "2B2", IIf(drrs.Item("tb1_HCD") = 888, "2B3", "2B4")))))


                    Me.keys3(DCNT) = Integer.Parse(CStr(drrs.Item("tb1_TCD"))).ToString("00").ToString()
                    Me.keys4(DCNT) = Integer.Parse(w_HCD).ToString("000").ToString()
                    ' keys5 records the form code so rows from DGBOS33 and DGBOS34 can be told
                    ' apart in the shared arrays.
                    Me.keys5(DCNT) = "34"
                    Me.ary(DCNT) = w_wkholyy

                Loop
            End If
        Catch ex As Exception
            ' The message prefix is "DGBOS34" for errors raised inside the Try.
            Throw New Exception("DGBOS34 " + ex.Message, ex)
        Finally
            If drrs IsNot Nothing Then
                drrs.Dispose()
            End If
        End Try

        ' The result is True unless an exception propagated.
        w_out = True
        Return w_out

    End Function
End Class
End Namespace
