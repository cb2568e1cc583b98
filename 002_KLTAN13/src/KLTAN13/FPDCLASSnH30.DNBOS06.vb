Imports Microsoft.VisualBasic

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Appends one fixed-width record per selected row to ary and the keys arrays. An empty insurer
    ''' number selects every insurer of the prefecture.
    ''' </summary>
    Public Function DNBOS06(g開始年度 As String, g終了年度 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                            gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' dr starts as Nothing so the Finally block disposes it only when ExecuteSql2 actually
        ' returned a reader.
        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim w As String = ""

        ' Each column is aliased with a tb1_ prefix, and the loop reads values by these aliases,
        ' so renaming a column means changing both the alias and every dr(...) lookup.
        sql = "select "
        sql += " tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        ' The order of the selected columns does not decide the record layout; only the order of
        ' the concatenations in the loop does.
        sql += ",tb1.NYB6_1 as tb1_NYB6_1"
        sql += ",tb1.NYB6_2 as tb1_NYB6_2"
        sql += ",tb1.N0B077 as tb1_N0B077"
        sql += ",tb1.N0B078 as tb1_N0B078"
        sql += ",tb1.N0B079 as tb1_N0B079"
        sql += ",tb1.N0B080 as tb1_N0B080"
        sql += ",tb1.N0B081 as tb1_N0B081"
        sql += ",tb1.N0B082 as tb1_N0B082"
        sql += ",tb1.N0B083 as tb1_N0B083"
        sql += ",tb1.N0B084 as tb1_N0B084"
        sql += ",tb1.N0B085 as tb1_N0B085"
        sql += ",tb1.N0B086 as tb1_N0B086"
        sql += ",tb1.N0B087 as tb1_N0B087"
        sql += ",tb1.N0B088 as tb1_N0B088"
        sql += ",tb1.N0B089 as tb1_N0B089"
        sql += ",tb1.N0B090 as tb1_N0B090"
        sql += ",tb1.TUKI As tb1_TUKI"
        sql += " from NENB0 as tb1 "
        ' Insurers 901 to 914 are always excluded. A row also needs an insurer master entry and
        ' N_FPD=1.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Years are compared as quoted text with single quotes doubled. The prefecture goes
            ' through Val, which reads only the leading number, so "13" gives 13 and a non-numeric
            ' value gives 0 instead of throwing.
            sql += " where " _
                 & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" _
                 & "   and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                 & "  and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and" _
                 & "  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and" _
                 & " tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and" _
                 & " tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and" _
                 & " tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' The insurer number also goes through Val, so leading zeros are dropped: "012" is
            ' compared as 12.
            sql += " where " _
                 & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" _
                 & "   and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & "   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                 & "  and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and" _
                 & "  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and" _
                 & " tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and" _
                 & " tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and" _
                 & " tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If
        ' Errors are rethrown, so the result is never False. An empty result still returns True.
        DNBOS06 = False

        Try
            ' Everything from here on runs inside the Try, so any failure while reading or
            ' formatting is rethrown with the method name.
            dr = db.ExecuteSql2(sql, -1)

            ' With no rows, DCNT and the arrays are left exactly as they were.
            If dr.HasRows Then

                Do While (dr.Read)
                    'レコードごとのデータの読込み
                    Dim ddc6 As Date = New Date
                    ' New Date is the same as Nothing for a Date, so a null TUKI leaves ddc6 at
                    ' that value, and the year key later falls back to NENDO.
                    If IsDBNull(dr("tb1_TUKI")) = False Then
                        ddc6 = dr("tb1_TUKI")
                    End If
                    ' NENDO must convert to a Date; its yyyyMMdd text drives the 2001 and 2017
                    ' cutoffs below.
                    Dim dnen As Date = dr("tb1_NENDO")

                    'ﾃﾞｰﾀ部の作成
                    Dim strHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    ' An OLDHCD of "0" counts as no old number.
                    If strHCD = "0" Then
                        strHCD = ""
                    End If
                    ' wHCD goes into the record header and keys4, but the DIV lookup and keys2
                    ' still use the current HCD. For example, HCD 205 with OLDHCD 12 gives "012"
                    ' in the header.
                    Dim wHCD As String = IIf(strHCD <> "", strHCD, dr("tb1_HCD"))

                    ' DCNT is not reset, so repeated calls append after earlier records.
                    DCNT = DCNT + 1
                    ' All seven arrays are resized together so each index refers to one record.
                    ' keys0 is resized but never written here, so it stays Nothing for these
                    ' records.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    ' w is declared outside the loop, so it must be cleared for each row.
                    w = ""
                    ' Takes the two characters at offset 5 of the era year and throws if that
                    ' string is shorter than 7 characters.
                    w &= GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    w &= "0000"
                    ' The prefecture is padded to 2 digits and the insurer to 3. TCD 7 and wHCD 12
                    ' give "07012", while an insurer of 1000 or more widens the record.
                    w &= Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    w &= Integer.Parse(wHCD).ToString("000").ToString
                    w &= "B "
                    ' "06" is the same pattern number stored in keys5.
                    w &= "06"
                    w &= "2"
                    ' The run date is part of the record, so the same data gives different lines
                    ' on different days.
                    w &= Date.Today.ToString("yyMMdd").ToString
                    ' Fixed "0000" after the date keeps the report code column in place.
                    w &= "0000"

                    ' Insurers 0, 888 and 999 always get "0". Adding 0 forces the looked-up DIV to
                    ' a number before the one-digit format.
                    w &= (IIf(dr("tb1_HCD") = 0 Or dr("tb1_HCD") = 888 Or dr("tb1_HCD") = 999, "0", ((Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD"))) + 0).ToString("0").ToString))

                    ' Signed fields are 13 characters: "0" or "-" and then 12 digits, e.g. -1234
                    ' gives "-000000001234". After 2001-01-01 this field is 13 blanks, which keeps
                    ' the width. The yyyyMMdd strings compare correctly because they have a fixed
                    ' length.
                    w &= (If(dnen.ToString("yyyyMMdd") <= "20010101", (IIf(dr("tb1_NYB6_1") >= 0, ("0" & Math.Abs(Decimal.Parse(dr("tb1_NYB6_1"))).ToString("000000000000")), "-" & Math.Abs(Decimal.Parse(dr("tb1_NYB6_1"))).ToString("000000000000"))), "             "))
                    ' NYB6_2 is written for every year, with no date cutoff.
                    w &= (IIf(dr("tb1_NYB6_2") >= 0, ("0" & Math.Abs(Decimal.Parse(dr("tb1_NYB6_2"))).ToString("000000000000")), "-" & Math.Abs(Decimal.Parse(dr("tb1_NYB6_2"))).ToString("000000000000")))
                    ' Eight blanks and then a constant zero amount of 13 characters hold their
                    ' columns, so the amounts after them stay aligned.
                    w &= "        "
                    w &= "0000000000000"

                    ' N0B077 to N0B085 are written for every year.
                    w &= (IIf(dr("tb1_N0B077") >= 0, ("0" & Math.Abs(Decimal.Parse(dr("tb1_N0B077"))).ToString("000000000000")), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B077"))).ToString("000000000000")))
                    w &= (IIf(dr("tb1_N0B078") >= 0, ("0" & Math.Abs(Decimal.Parse(dr("tb1_N0B078"))).ToString("000000000000")), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B078"))).ToString("000000000000")))
                    w &= (IIf(dr("tb1_N0B079") >= 0, ("0" & Math.Abs(Decimal.Parse(dr("tb1_N0B079"))).ToString("000000000000")), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B079"))).ToString("000000000000")))
                    w &= (IIf(dr("tb1_N0B080") >= 0, ("0" & Math.Abs(Decimal.Parse(dr("tb1_N0B080"))).ToString("000000000000")), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B080"))).ToString("000000000000")))
                    w &= (IIf(dr("tb1_N0B081") >= 0, ("0" & Math.Abs(Decimal.Parse(dr("tb1_N0B081"))).ToString("000000000000")), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B081"))).ToString("000000000000")))

                    w &= (IIf(dr("tb1_N0B082") >= 0, ("0" & Math.Abs(Decimal.Parse(dr("tb1_N0B082"))).ToString("000000000000")), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B082"))).ToString("000000000000")))
                    w &= (IIf(dr("tb1_N0B083") >= 0, ("0" & Math.Abs(Decimal.Parse(dr("tb1_N0B083"))).ToString("000000000000")), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B083"))).ToString("000000000000")))
                    w &= (IIf(dr("tb1_N0B084") >= 0, ("0" & Math.Abs(Decimal.Parse(dr("tb1_N0B084"))).ToString("000000000000")), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B084"))).ToString("000000000000")))
                    w &= (IIf(dr("tb1_N0B085") >= 0, ("0" & Math.Abs(Decimal.Parse(dr("tb1_N0B085"))).ToString("000000000000")), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B085"))).ToString("000000000000")))

                    ' N0B086 to N0B088 are written as zeros for years after 2017-01-01.
                    w &= (If(dnen.ToString("yyyyMMdd") <= "20170101", (IIf(dr("tb1_N0B086") >= 0, ("0" & Math.Abs(Decimal.Parse(dr("tb1_N0B086"))).ToString("000000000000")), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B086"))).ToString("000000000000"))), "0000000000000"))

                    ' The cutoff compares text, so a NENDO of exactly 2017-01-01 is still written
                    ' in full.
                    w &= (If(dnen.ToString("yyyyMMdd") <= "20170101", (IIf(dr("tb1_N0B087") >= 0, ("0" & Math.Abs(Decimal.Parse(dr("tb1_N0B087"))).ToString("000000000000")), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B087"))).ToString("000000000000"))), "0000000000000"))
                    w &= (If(dnen.ToString("yyyyMMdd") <= "20170101", (IIf(dr("tb1_N0B088") >= 0, ("0" & Math.Abs(Decimal.Parse(dr("tb1_N0B088"))).ToString("000000000000")), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B088"))).ToString("000000000000"))), "0000000000000"))
                    ' The last two amounts, N0B089 and N0B090, have no date cutoff.
                    w &= (IIf(dr("tb1_N0B089") >= 0, ("0" & Math.Abs(Decimal.Parse(dr("tb1_N0B089"))).ToString("000000000000")), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B089"))).ToString("000000000000")))
                    w &= (IIf(dr("tb1_N0B090") >= 0, ("0" & Math.Abs(Decimal.Parse(dr("tb1_N0B090"))).ToString("000000000000")), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B090"))).ToString("000000000000")))


                    '統計履歴
                    If ddc6 = Nothing Then
                        ' This branch also runs when TUKI holds the minimum date itself, because
                        ' that value equals Nothing.
                        keys1(DCNT) = dnen.ToString("yyyy") '年度
                    Else
                        keys1(DCNT) = ddc6.ToString("yyyy") '年度
                    End If
                    ' The household class comes from HCD: 0 gives 121, 999 gives 122, 888 gives
                    ' 123, and any other value gives 221.
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "121", (IIf(dr("tb1_HCD") = 999, "122", (IIf(dr("tb1_HCD") = 888, "123", "221"))))) '世帯区分
                    ' Uses the same 2-digit prefecture text as the record header.
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString '都道府県
                    ' Uses wHCD, so the old insurer number is used here when one exists, matching
                    ' the header.
                    keys4(DCNT) = Integer.Parse(wHCD).ToString("000").ToString '保険者

                    ' The constant "06" marks every record added by this method.
                    keys5(DCNT) = "06" 'ﾊﾟﾀｰﾝNo

                    'ﾃﾞｰﾀ部の作成
                    ary(DCNT) = w

                Loop

            End If

        Catch ex As Exception
            ' The method name is added to the message, and the cause is kept as the inner
            ' exception.
            Throw New Exception("DNBOS06 " & ex.Message, ex)
        Finally
            ' Runs whether or not an exception was thrown, so the reader is always released.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        ' Reached only when the Try completed, so a True result means every row was appended.
        DNBOS06 = True

    End Function

End Class
End Namespace
