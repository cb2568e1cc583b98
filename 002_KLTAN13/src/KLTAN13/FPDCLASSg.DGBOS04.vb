' Builds fixed-width text records of kind "04" from GETUB0 monthly rows for one prefecture code, a
' month range and an optional insurer code, and appends them to the class-level arrays shared
' through DCNT. The query keeps only rows whose insurer exists in 保険者マスタ and is flagged G_FPD = 1
' in 報告マスタ, and it drops codes 901 to 914. For each row, an old insurer code from the master
' replaces HCD when one is set. The method then writes the record into ary and its sort keys into
' keys1 to keys5 at the same index. Errors are rethrown with the method name attached.
Namespace KLTAN13
Partial Public Class FPDCLASSg
    ''' <summary>
    ''' DGBOS04
    ''' </summary>
    Public Function DGBOS04(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' Declared outside the Try so the Finally block can dispose the reader on every path.
        Dim dbrd As System.Data.Odbc.OdbcDataReader = Nothing
        Dim sql, S04 As String
        Dim hcd, tcd As String
        sql = ""
        S04 = ""

        ' Every column is aliased with a tb1_ prefix, and the reader loop below fetches values by
        ' those alias names.
        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.GYB4_1 as tb1_GYB4_1"
        sql &= ",tb1.GYB4_2 as tb1_GYB4_2"
        sql &= ",tb1.G0B046 as tb1_G0B046"
        sql &= ",tb1.G0B047 as tb1_G0B047"
        sql &= ",tb1.G0B048 as tb1_G0B048"
        sql &= ",tb1.G0B049 as tb1_G0B049"
        sql &= ",tb1.G0B051 as tb1_G0B051"
        sql &= ",tb1.G0B052 as tb1_G0B052"
        sql &= ",tb1.G0B053 as tb1_G0B053"
        sql &= ",tb1.G0B054 as tb1_G0B054"
        sql &= ",tb1.G0B055 as tb1_G0B055"
        sql &= ",tb1.G0B056 as tb1_G0B056"
        sql &= ",tb1.G0B057 as tb1_G0B057"
        sql &= ",tb1.G0B058 as tb1_G0B058"
        sql &= ",tb1.G0B059 as tb1_G0B059"
        sql &= ",tb1.G0B060 as tb1_G0B060"

        sql &= " from GETUB0 as tb1 "

        ' With an empty insurer code, every insurer of the prefecture is read; otherwise Val turns
        ' the code into a number, so "013" is sent as 13.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql &= " where "
            ' The month range is inclusive at both ends, and single quotes are doubled so each
            ' value stays inside its SQL literal.
            sql &= " tb1.TUKI between '" & g開始年月.Replace("'", "''") & "' and '" & g終了年月.Replace("'", "''") & "' "
            ' Val takes the leading number of the text, so "13" gives 13 and non-numeric text
            ' gives 0.
            sql &= "  and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString()
            sql &= " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            ' The scalar subquery must equal 1; if 報告マスタ has no matching row the comparison is
            ' null and the row is excluded.
            sql &= " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 "
            sql &= " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            sql &= " where "
            sql &= " tb1.TUKI between '" & g開始年月.Replace("'", "''") & "' and '" & g終了年月.Replace("'", "''") & "' "
            sql &= "  and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString()
            sql &= "   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString()
            sql &= " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            sql &= " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 "
            sql &= " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If

        ' Stays False until all rows have been turned into records.
        DGBOS04 = False

        Try
            dbrd = db.ExecuteSql2(sql)
            ' With no rows nothing is appended, and the method still returns True.
            If dbrd.HasRows Then

                Do While dbrd.Read
                    Dim d1 As Date = dbrd("tb1_TUKI")
                    Dim y1 As Date = dbrd("tb1_NENDO")


                    ' Looks up the old insurer code for this prefecture and insurer pair; "0" is
                    ' treated below as meaning there is none.
                    hcd = Refer("保険者マスタ", "OLDHCD", "TCD=" & dbrd("tb1_TCD") & " and " & "HCD" & "=" & dbrd("tb1_HCD"))

                    If hcd = "0" Then
                        hcd = ""
                    End If

                    ' Holds the insurer code that goes into the record and keys4: the old code
                    ' when present, else the row's own HCD.
                    tcd = IIf(hcd <> "", hcd, dbrd("tb1_HCD"))


                    ' The counter is raised first and the arrays are then grown to that index with
                    ' their contents kept, so this row's entries all land at the new DCNT. keys0
                    ' is resized but not assigned here.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    S04 = ""
                    ' Substring(5, 2) needs the converted string to be at least 7 characters long,
                    ' or an ArgumentOutOfRangeException is raised.
                    S04 &= GetWareki(dbrd("tb1_NENDO")).Substring(5, 2)
                    S04 &= GetWarekiYM(dbrd("tb1_TUKI")).Substring(5, 4)
                    ' Zero-padded to two digits, so 1 becomes "01"; Int32.Parse throws on
                    ' non-numeric text.
                    S04 &= Int32.Parse(dbrd("tb1_TCD")).ToString("00").ToString()
                    ' Zero-padded to three digits, so 7 becomes "007".
                    S04 &= Int32.Parse(tcd).ToString("000").ToString()
                    S04 &= "B "
                    S04 &= "04"

                    S04 &= "1"
                    S04 &= Date.Today.ToString("yyMMdd").ToString   'ﾃﾞｰﾀ作成年月日
                    S04 &= GetWarekiYM(dbrd("tb1_TUKI")).Substring(5, 4)  '審査年月
                    ' The range test compares strings, so only codes "001" through "887" take DIV
                    ' from the master, and others get one space. IIf evaluates both branches, so
                    ' Refer runs for every row.
                    S04 &= IIf(dbrd("tb1_HCD") >= "001" And dbrd("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & dbrd("tb1_TCD") & " and " & "HCD" & "=" & dbrd("tb1_HCD")), " ")  '健診に関わる保険者等
                    ' Each amount takes 13 characters, a sign and 12 digits: 56 gives
                    ' "0000000000056" and -1234 gives "-000000001234".
                    S04 &= IIf(dbrd("tb1_GYB4_1") >= 0, "0" & Math.Abs(Decimal.Parse(dbrd("tb1_GYB4_1"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbrd("tb1_GYB4_1"))).ToString("000000000000").ToString)
                    S04 &= IIf(dbrd("tb1_GYB4_2") >= 0, "0" & Math.Abs(Decimal.Parse(dbrd("tb1_GYB4_2"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbrd("tb1_GYB4_2"))).ToString("000000000000").ToString)

                    S04 &= "        "    ' 未定義
                    S04 &= IIf(dbrd("tb1_G0B046") >= 0, "0" & Math.Abs(Decimal.Parse(dbrd("tb1_G0B046"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbrd("tb1_G0B046"))).ToString("000000000000").ToString)
                    S04 &= IIf(dbrd("tb1_G0B047") >= 0, "0" & Math.Abs(Decimal.Parse(dbrd("tb1_G0B047"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbrd("tb1_G0B047"))).ToString("000000000000").ToString)
                    S04 &= IIf(dbrd("tb1_G0B048") >= 0, "0" & Math.Abs(Decimal.Parse(dbrd("tb1_G0B048"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbrd("tb1_G0B048"))).ToString("000000000000").ToString)
                    S04 &= IIf(dbrd("tb1_G0B049") >= 0, "0" & Math.Abs(Decimal.Parse(dbrd("tb1_G0B049"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbrd("tb1_G0B049"))).ToString("000000000000").ToString)
                    ' Fills one 13-character amount slot between G0B049 and G0B051 with zeros.
                    S04 &= "0000000000000" ' 未定義
                    S04 &= IIf(dbrd("tb1_G0B051") >= 0, "0" & Math.Abs(Decimal.Parse(dbrd("tb1_G0B051"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbrd("tb1_G0B051"))).ToString("000000000000").ToString)
                    S04 &= IIf(dbrd("tb1_G0B052") >= 0, "0" & Math.Abs(Decimal.Parse(dbrd("tb1_G0B052"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbrd("tb1_G0B052"))).ToString("000000000000").ToString)
                    S04 &= IIf(dbrd("tb1_G0B053") >= 0, "0" & Math.Abs(Decimal.Parse(dbrd("tb1_G0B053"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbrd("tb1_G0B053"))).ToString("000000000000").ToString)
                    S04 &= IIf(dbrd("tb1_G0B054") >= 0, "0" & Math.Abs(Decimal.Parse(dbrd("tb1_G0B054"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbrd("tb1_G0B054"))).ToString("000000000000").ToString)
                    S04 &= IIf(dbrd("tb1_G0B055") >= 0, "0" & Math.Abs(Decimal.Parse(dbrd("tb1_G0B055"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbrd("tb1_G0B055"))).ToString("000000000000").ToString)
                    S04 &= IIf(dbrd("tb1_G0B056") >= 0, "0" & Math.Abs(Decimal.Parse(dbrd("tb1_G0B056"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbrd("tb1_G0B056"))).ToString("000000000000").ToString)
                    S04 &= IIf(dbrd("tb1_G0B057") >= 0, "0" & Math.Abs(Decimal.Parse(dbrd("tb1_G0B057"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbrd("tb1_G0B057"))).ToString("000000000000").ToString)
                    S04 &= IIf(dbrd("tb1_G0B058") >= 0, "0" & Math.Abs(Decimal.Parse(dbrd("tb1_G0B058"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbrd("tb1_G0B058"))).ToString("000000000000").ToString)
                    S04 &= IIf(dbrd("tb1_G0B059") >= 0, "0" & Math.Abs(Decimal.Parse(dbrd("tb1_G0B059"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbrd("tb1_G0B059"))).ToString("000000000000").ToString)
                    S04 &= IIf(dbrd("tb1_G0B060") >= 0, "0" & Math.Abs(Decimal.Parse(dbrd("tb1_G0B060"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dbrd("tb1_G0B060"))).ToString("000000000000").ToString)

                    If IsDBNull(d1) Then
                        keys1(DCNT) = y1.ToString("yyyy")
                    Else
                        ' The key year comes from the month column.
                        keys1(DCNT) = d1.ToString("yyyy")
                    End If
                    ' A row gets the "1B" prefix when its month is April or May and its calendar
                    ' year differs from the year column; otherwise it gets "2B". The suffix is
                    ' chosen by insurer code: 0→1, 999→2, 888→3, anything else→4. For example,
                    ' year 2023 with month 2024-04 and HCD 999 gives "1B2".
                    keys2(DCNT) = IIf((d1.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or d1.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And y1.ToString("yyyyMMdd").ToString.Substring(0, 4) <> d1.ToString("yyyyMMdd").ToString.Substring(0, 4),
                                             IIf(dbrd("tb1_HCD") = 0, "1B1", IIf(dbrd("tb1_HCD") = 999, "1B2", IIf(dbrd("tb1_HCD") = 888, "1B3", "1B4"))),
                                             IIf(dbrd("tb1_HCD") = 0, "2B1", IIf(dbrd("tb1_HCD") = 999, "2B2", IIf(dbrd("tb1_HCD") = 888, "2B3", "2B4"))))
                    ' keys3 and keys4 repeat the padded prefecture and insurer codes from the
                    ' record, so sorting by them matches the record text.
                    keys3(DCNT) = Int32.Parse(dbrd("tb1_TCD")).ToString("00").ToString()
                    keys4(DCNT) = Int32.Parse(tcd).ToString("000").ToString()
                    keys5(DCNT) = "04"
                    ' Stored at the same index as its keys, keeping the parallel arrays aligned.
                    ary(DCNT) = S04

                Loop


            End If
        Catch ex As Exception
            ' The original exception is kept as InnerException, and the message is prefixed so the
            ' failing record kind can be identified.
            Throw New Exception("DGBOS04 " & ex.Message, ex)
        Finally
            ' Runs on success and failure alike, releasing the reader before the result is set or
            ' the exception leaves.
            If dbrd IsNot Nothing Then dbrd.Dispose()
        End Try

        ' Reached only when every row was processed without an exception.
        DGBOS04 = True
    End Function


End Class
End Namespace
