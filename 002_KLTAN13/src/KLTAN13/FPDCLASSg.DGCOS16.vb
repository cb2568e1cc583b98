' Builds one fixed-width summary record for each joined row of GETUC02 and GETUC03 in a month
' range and prefecture, optionally narrowed to one insurer. Rows must also exist in 保険者マスタ, have
' G_FPD = 1 in 報告マスタ, and have HCD outside 901–914. Each record goes into the shared array ary,
' and its sort keys go into keys1–keys5, all at the same index DCNT. DCNT is incremented before
' each write, so records add on after whatever earlier calls stored. Returns True whenever no
' exception escapes, including when nothing matches.
Imports System.Data.SqlClient

Namespace KLTAN13
Partial Public Class FPDCLASSg
    '総括表組立
    Public Function DGCOS16(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' Starts as Nothing so the Finally block can tell whether the query ever returned a
        ' reader.
        Dim DR As System.Data.Odbc.OdbcDataReader = Nothing
        Dim SQLtxt As String = ""
        Dim s As String = ""
        Dim UpDateOK As Boolean
        ' Month of the current row, used for the date cutoffs below and for the year key.
        Dim GTUKI As Date

        ' Columns are aliased with a table prefix because the loop reads them by alias: 14 amounts
        ' (G0C226–G0C239) come from GETUC02 and G0C240 comes from GETUC03.
        SQLtxt = "select "
        SQLtxt &= " tb1.NENDO as tb1_NENDO"
        SQLtxt &= ",tb1.TUKI as tb1_TUKI"
        SQLtxt &= ",tb1.TCD as tb1_TCD"
        SQLtxt &= ",tb1.HCD as tb1_HCD"
        SQLtxt &= ",tb1.G0C226 as tb1_G0C226"
        SQLtxt &= ",tb1.G0C227 as tb1_G0C227"
        SQLtxt &= ",tb1.G0C228 as tb1_G0C228"
        SQLtxt &= ",tb1.G0C229 as tb1_G0C229"
        SQLtxt &= ",tb1.G0C230 as tb1_G0C230"
        SQLtxt &= ",tb1.G0C231 as tb1_G0C231"
        SQLtxt &= ",tb1.G0C232 as tb1_G0C232"
        SQLtxt &= ",tb1.G0C233 as tb1_G0C233"
        SQLtxt &= ",tb1.G0C234 as tb1_G0C234"
        SQLtxt &= ",tb1.G0C235 as tb1_G0C235"
        SQLtxt &= ",tb1.G0C236 as tb1_G0C236"
        SQLtxt &= ",tb1.G0C237 as tb1_G0C237"
        SQLtxt &= ",tb1.G0C238 as tb1_G0C238"
        SQLtxt &= ",tb1.G0C239 as tb1_G0C239"
        SQLtxt &= ",tb2.G0C240 as tb2_G0C240"
        SQLtxt &= " from GETUC02 as tb1 "
        ' The inner join keeps only rows where both tables share prefecture, insurer and month.
        SQLtxt &= " inner join GETUC03 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.TUKI =  tb2.TUKI"

        ' An empty insurer number selects every qualifying insurer in the prefecture. The
        ' prefecture is parsed as an Integer outside the Try, so a non-numeric value throws before
        ' the query runs and without the DGCOS16 prefix.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQLtxt &= " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'   and   tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() & "" _
                & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and   (select G_FPD from 報告マスタ where " _
                & " TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " _
                & "and " _
                   & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' The insurer number is parsed too and compared as an integer, so "012" and "12"
            ' select the same insurer.
            SQLtxt &= " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'   and   tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() & "   and   tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() & "" _
                & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and   (select G_FPD from 報告マスタ where " _
                & " TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " _
                 & "and " _
                   & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        UpDateOK = False

        Try

            ' The reader stays open for the whole loop and is released only in Finally.
            DR = db.ExecuteSql2(SQLtxt)
            If DR.HasRows = True Then
                Do Until DR.Read = False
                    '保険者参照は、変換後の設定値とする
                    GTUKI = DR.Item("tb1_TUKI")
                    Dim GNENDO As Date
                    GNENDO = DR.Item("tb1_NENDO")

                    '再設定
                    Dim OLD_HCD As String
                    ' A non-empty OLDHCD other than "0" replaces the insurer code in the record
                    ' and in keys4. For example, HCD 123 with OLDHCD 45 writes "045". The date
                    ' cutoffs and keys2 still use the current HCD.
                    OLD_HCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & DR.Item("tb1_TCD") & " and " & "HCD=" & DR.Item("tb1_HCD"))
                    If OLD_HCD = "0" Then
                        OLD_HCD = ""
                    End If

                    Dim NEW_HCD As String

                    ' IIf evaluates both branches, so the reader column is read even when the old
                    ' code wins.
                    NEW_HCD = IIf(OLD_HCD <> "", OLD_HCD, DR.Item("tb1_HCD"))

                    '総括表(保険者総括表)
                    DCNT += 1

                    ' Each array grows to DCNT with Preserve, so all arrays stay the same length
                    ' and the records written earlier survive.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' The record is rebuilt from empty for each row.
                    s = ""

                    '作成年月
                    s = s & GetWareki(DR.Item("tb1_NENDO")).Substring(5, 2)

                    ' Characters 5–8 of the converted month are taken, so GetWarekiYM must return
                    ' at least 9 characters or Substring throws.
                    s = s & GetWarekiYM(DR.Item("tb1_TUKI")).Substring(5, 4)

                    '都道府県コード
                    s = s & Integer.Parse(DR.Item("tb1_TCD")).ToString("00").ToString()

                    '保険者コード
                    s = s & Integer.Parse(NEW_HCD).ToString("000").ToString()

                    '識別
                    s = s & "C "

                    ' Record kind "16", the same value stored in keys5.
                    s = s & "16"

                    '行番号
                    s = s & "1"

                    '作成年月日
                    s = s & Date.Today.ToString("yyMMdd").ToString()

                    ' From 2002-06-01 on, insurers 1–299 and 999 use the month shifted by -3; all
                    ' others use -2. For example, month 2005-04 with HCD 150 shifts by -3, and
                    ' with HCD 500 by -2. The yyyyMMdd strings compare correctly as text because
                    ' they are fixed-width.
                    s = s & IIf(GTUKI.ToString("yyyyMMdd").ToString() >= "20020601" And (DR.Item("tb1_HCD") >= 1 And DR.Item("tb1_HCD") <= 299 _
                            Or DR.Item("tb1_HCD") = 999), GetWarekiYM(HIdukeWA(DR.Item("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(DR.Item("tb1_TUKI"), -2, "M")).Substring(5, 4))

                    ' Codes 001–887 append the DIV column from 保険者マスタ; any other code appends one
                    ' space.
                    s = s & IIf(DR.Item("tb1_HCD") >= "001" And DR.Item("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & DR.Item("tb1_TCD") & " and " & "HCD" & "=" & DR.Item("tb1_HCD")), " ")

                    ' The blank fillers keep the amount fields at fixed offsets in the record.
                    s = s & "             "

                    s = s & "             "

                    s = s & "        "

                    ' Each amount is 13 characters: "0" for zero or positive, "-" for negative,
                    ' then the absolute value padded to 12 digits. For example, -1234 becomes
                    ' "-000000001234" and 500 becomes "0000000000500". A value longer than 12
                    ' digits widens the field and shifts everything after it.
                    s = s & IIf(DR.Item("tb1_G0C226") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(DR.Item("tb1_G0C226") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(DR.Item("tb1_G0C226") + 0)).ToString("000000000000").ToString())

                    s = s & IIf(DR.Item("tb1_G0C227") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(DR.Item("tb1_G0C227") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(DR.Item("tb1_G0C227") + 0)).ToString("000000000000").ToString())

                    s = s & IIf(DR.Item("tb1_G0C228") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(DR.Item("tb1_G0C228") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(DR.Item("tb1_G0C228") + 0)).ToString("000000000000").ToString())

                    s = s & IIf(DR.Item("tb1_G0C229") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(DR.Item("tb1_G0C229") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(DR.Item("tb1_G0C229") + 0)).ToString("000000000000").ToString())

                    s = s & IIf(DR.Item("tb1_G0C230") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(DR.Item("tb1_G0C230") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(DR.Item("tb1_G0C230") + 0)).ToString("000000000000").ToString())

                    s = s & IIf(DR.Item("tb1_G0C231") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(DR.Item("tb1_G0C231") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(DR.Item("tb1_G0C231") + 0)).ToString("000000000000").ToString())

                    s = s & IIf(DR.Item("tb1_G0C232") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(DR.Item("tb1_G0C232") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(DR.Item("tb1_G0C232") + 0)).ToString("000000000000").ToString())

                    s = s & IIf(DR.Item("tb1_G0C233") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(DR.Item("tb1_G0C233") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(DR.Item("tb1_G0C233") + 0)).ToString("000000000000").ToString())

                    ' For the month 2008-06-01 only, with HCD 1–299 or 999, G0C234–G0C237 and
                    ' G0C239 are written as thirteen zeros instead of their values. G0C238 is
                    ' always written as is.
                    s = s & IIf(GTUKI.ToString("yyyyMMdd").ToString() = "20080601" And (DR.Item("tb1_HCD") >= 1 And DR.Item("tb1_HCD") <= 299 Or DR.Item("tb1_HCD") = 999), "0000000000000", IIf(DR.Item("tb1_G0C234") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(DR.Item("tb1_G0C234") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(DR.Item("tb1_G0C234") + 0)).ToString("000000000000").ToString()))

                    s = s & IIf(GTUKI.ToString("yyyyMMdd").ToString() = "20080601" And (DR.Item("tb1_HCD") >= 1 And DR.Item("tb1_HCD") <= 299 Or DR.Item("tb1_HCD") = 999), "0000000000000", IIf(DR.Item("tb1_G0C235") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(DR.Item("tb1_G0C235") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(DR.Item("tb1_G0C235") + 0)).ToString("000000000000").ToString()))

                    s = s & IIf(GTUKI.ToString("yyyyMMdd").ToString() = "20080601" And (DR.Item("tb1_HCD") >= 1 And DR.Item("tb1_HCD") <= 299 Or DR.Item("tb1_HCD") = 999), "0000000000000", IIf(DR.Item("tb1_G0C236") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(DR.Item("tb1_G0C236") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(DR.Item("tb1_G0C236") + 0)).ToString("000000000000").ToString()))

                    s = s & IIf(GTUKI.ToString("yyyyMMdd").ToString() = "20080601" And (DR.Item("tb1_HCD") >= 1 And DR.Item("tb1_HCD") <= 299 Or DR.Item("tb1_HCD") = 999), "0000000000000", IIf(DR.Item("tb1_G0C237") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(DR.Item("tb1_G0C237") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(DR.Item("tb1_G0C237") + 0)).ToString("000000000000").ToString()))

                    s = s & IIf(DR.Item("tb1_G0C238") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(DR.Item("tb1_G0C238") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(DR.Item("tb1_G0C238") + 0)).ToString("000000000000").ToString())

                    s = s & IIf(GTUKI.ToString("yyyyMMdd").ToString() = "20080601" And (DR.Item("tb1_HCD") >= 1 And DR.Item("tb1_HCD") <= 299 Or DR.Item("tb1_HCD") = 999), "0000000000000", IIf(DR.Item("tb1_G0C239") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(DR.Item("tb1_G0C239") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(DR.Item("tb1_G0C239") + 0)).ToString("000000000000").ToString()))

                    ' The last amount comes from GETUC03 and uses the same 13-character
                    ' sign-and-digits layout.
                    s = s & IIf(DR.Item("tb2_G0C240") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(DR.Item("tb2_G0C240") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(DR.Item("tb2_G0C240") + 0)).ToString("000000000000").ToString())

                    If IsDBNull(GTUKI) Then
                        keys1(DCNT) = GNENDO.ToString("yyyy")
                    Else
                        ' keys1 holds the four-digit year of the month.
                        keys1(DCNT) = GTUKI.ToString("yyyy")
                    End If
                    ' The category key comes from the current HCD: 0 gives "2C1", 999 gives "2C2",
                    ' 888 gives "2C3", and any other code gives "2C4".
                    keys2(DCNT) = IIf(DR.Item("tb1_HCD") = 0, "2C1", IIf(DR.Item("tb1_HCD") = 999, "2C2", IIf(DR.Item("tb1_HCD") = 888, "2C3", "2C4")))
                    '都道府県コード
                    keys3(DCNT) = Integer.Parse(DR.Item("tb1_TCD")).ToString("00").ToString()

                    '保険者コード
                    keys4(DCNT) = Integer.Parse(NEW_HCD).ToString("000").ToString()
                    keys5(DCNT) = "16"
                    ' The record shares its index with keys1–keys5, so a caller can order or group
                    ' the records by those keys.
                    ary(DCNT) = s
                Loop
            End If

        Catch ex As Exception
            ' The original exception is kept as the inner exception, and its message gets the
            ' method name in front.
            Throw New Exception("DGCOS16 " & ex.Message, ex)
        Finally
            ' Runs on success and on failure, so the reader is closed even when formatting a row
            ' throws.
            If DR IsNot Nothing Then
                DR.Dispose()
            End If
        End Try


        ' Failure is reported only by an exception, never by returning False.
        Return True

    End Function
End Class
End Namespace
