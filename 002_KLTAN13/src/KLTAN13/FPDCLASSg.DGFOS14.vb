' Builds one fixed-width text record for each joined row of two monthly tables, for a range of
' months and a prefecture code, optionally narrowed to a single insurer code. Each record is added
' to the class's shared arrays: the text goes into ary and sort or delimiter keys go into keys1 to
' keys5, all at the index given by the shared counter DCNT. The method depends on the class
' members db, Refer, GetWareki, GetWarekiYM and HIdukeWA. It returns True once every row is
' written, and any failure is rethrown with the method name in front.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' The month bounds are compared as strings with BETWEEN, with apostrophes doubled. Only the
    ''' digit characters of the prefecture and insurer codes are kept, and they go into the SQL
    ''' unquoted, so "1a3" becomes 13. An empty insurer code selects every insurer in the
    ''' prefecture.
    ''' </summary>
    Function DGFOS14(g開始年月 As String, g終了年月 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' Starts as Nothing so the Finally block can tell whether a reader was ever opened.
        Dim rdDGFOS14 As OdbcDataReader = Nothing
        Dim strsql1 As String = ""
        Dim DGFOS14data As String = ""

        ' Selects the key columns and amounts G0F196 to G0F209 from GETUF0, plus G0F210 from
        ' GETUF02, matched on prefecture, insurer and month.
        strsql1 = "select "
        strsql1 = strsql1 & " tb1.NENDO as tb1_NENDO"
        strsql1 = strsql1 & ",tb1.TUKI as tb1_TUKI"
        strsql1 = strsql1 & ",tb1.TCD as tb1_TCD"
        strsql1 = strsql1 & ",tb1.HCD as tb1_HCD"
        strsql1 = strsql1 & ",tb1.G0F196 as tb1_G0F196"
        strsql1 = strsql1 & ",tb1.G0F197 as tb1_G0F197"
        strsql1 = strsql1 & ",tb1.G0F198 as tb1_G0F198"
        strsql1 = strsql1 & ",tb1.G0F199 as tb1_G0F199"
        strsql1 = strsql1 & ",tb1.G0F200 as tb1_G0F200"
        strsql1 = strsql1 & ",tb1.G0F201 as tb1_G0F201"
        strsql1 = strsql1 & ",tb1.G0F202 as tb1_G0F202"
        strsql1 = strsql1 & ",tb1.G0F203 as tb1_G0F203"
        strsql1 = strsql1 & ",tb1.G0F204 as tb1_G0F204"
        strsql1 = strsql1 & ",tb1.G0F205 as tb1_G0F205"
        strsql1 = strsql1 & ",tb1.G0F206 as tb1_G0F206"
        strsql1 = strsql1 & ",tb1.G0F207 as tb1_G0F207"
        strsql1 = strsql1 & ",tb1.G0F208 as tb1_G0F208"
        strsql1 = strsql1 & ",tb1.G0F209 as tb1_G0F209"

        strsql1 = strsql1 & ",tb2.G0F210 as tb2_G0F210"

        strsql1 = strsql1 & " from GETUF0 as tb1 "
        strsql1 = strsql1 & " inner join GETUF02 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.TUKI =  tb2.TUKI"

        ' Both branches also need a matching insurer-master row and a report-master G_FPD of 1,
        ' and both drop HCD 901 through 914. The only difference is the extra HCD filter in the
        ' second branch.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strsql1 = strsql1 & " where  " & "tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'   and   tb1.TCD=" & New String(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.Where(AddressOf Char.IsDigit).ToArray()) + " and   " & "EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and   " & "(select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            strsql1 = strsql1 & " where  " & "tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'   and   tb1.TCD=" & New String(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.Where(AddressOf Char.IsDigit).ToArray()) + "   and   tb1.HCD=" & New String(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.Where(AddressOf Char.IsDigit).ToArray()) + " and   " & "EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and   " & "(select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DGFOS14 = False

        Try
            ' Each row of the reader becomes one record. Nothing is written to the shared arrays
            ' until this query runs without error.
            rdDGFOS14 = db.ExecuteSql2(strsql1)

            ' With no rows, nothing is appended and the method still returns True.
            If rdDGFOS14.HasRows Then

                Dim tNENDO As Date
                Dim 保険者番号 As String

                While rdDGFOS14.Read

                    ' tNENDO holds the month column, not NENDO. It feeds keys1 and every date
                    ' cutoff below.
                    tNENDO = rdDGFOS14("tb1_TUKI")

                    ' The NENDO value is used only for the era-year prefix and the keys1 fallback.
                    Dim 年度 As Date = rdDGFOS14("tb1_NENDO")

                    保険者番号 = Refer("保険者マスタ", "OLDHCD", "TCD=" & rdDGFOS14("tb1_TCD") & " and " & "HCD=" & rdDGFOS14("tb1_HCD"))

                    ' Refer returning "0" is taken to mean there is no old insurer code.
                    If 保険者番号 = "0" Then
                        保険者番号 = ""
                    End If

                    ' Uses the old insurer code when there is one, otherwise the current HCD. The
                    ' result is used for both field ④ and keys4, so the record and its key always
                    ' match.
                    Dim D保険者番号 As String = IIf(保険者番号 <> "", 保険者番号, rdDGFOS14("tb1_HCD"))

                    ' Each row takes the new last index DCNT. ReDim Preserve keeps records already
                    ' stored by earlier calls. keys0 is resized here but never assigned.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' Cleared for each row so one record never carries text from the previous one.
                    DGFOS14data = ""

                    'データの作成----------start
                    '①市町村コードを設定
                    DGFOS14data = DGFOS14data & GetWareki(rdDGFOS14("tb1_NENDO")).Substring(5, 2)

                    '②年月を設定
                    DGFOS14data = DGFOS14data & GetWarekiYM(rdDGFOS14("tb1_TUKI")).Substring(5, 4)

                    '③都道府県番号又は区分コードを設定
                    DGFOS14data = DGFOS14data & Int32.Parse(rdDGFOS14("tb1_TCD")).ToString("00").ToString

                    '④保険者番号又は事業所番号を設定
                    DGFOS14data = DGFOS14data & Int32.Parse(D保険者番号).ToString("000").ToString

                    ' After this literal come record kind "14", a "1", today's date as yyMMdd, and
                    ' a shifted month. The month offset sent to HIdukeWA is -3 when tNENDO as
                    ' yyyyMMdd sorts at or after the code's literal cutoff, and -2 before it.
                    ' Field ⑩ is looked up from insurer-master DIV only when HCD sorts between
                    ' "001" and "887" as text; otherwise it is one space.
                    DGFOS14data = DGFOS14data & "F "

                    '⑥付票種（11、12、13、14）を設定
                    DGFOS14data = DGFOS14data & "14"


                    '⑦予備スペースを設定
                    DGFOS14data = DGFOS14data & "1"

                    '⑧ファイル作成年月日
                    DGFOS14data = DGFOS14data & Date.Today.ToString("yyMMdd").ToString

                    '⑨データを作成した年月
                    DGFOS14data = DGFOS14data & IIf(tNENDO.ToString("yyyyMMdd").ToString >= "20020601", GetWarekiYM(HIdukeWA(rdDGFOS14("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(rdDGFOS14("tb1_TUKI"), -2, "M")).Substring(5, 4))

                    '⑩予備スペースを設定
                    DGFOS14data = DGFOS14data & IIf(rdDGFOS14("tb1_HCD") >= "001" And rdDGFOS14("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & rdDGFOS14("tb1_TCD") & " and " & "HCD" & "=" & rdDGFOS14("tb1_HCD")), " ")

                    ' Fixed blank run of 13 characters. Together with the next two runs it pads 34
                    ' characters before the amounts.
                    DGFOS14data = DGFOS14data & "             "

                    DGFOS14data = DGFOS14data & "             "

                    ' Thirteen amount fields follow, each 13 characters long: "0" or "-" for the
                    ' sign, then the absolute value padded to 12 digits. For example, -1234
                    ' becomes "-000000001234". For G0F198, G0F201, G0F205 and G0F208, rows at or
                    ' after the second date cutoff get thirteen zeros instead.
                    DGFOS14data = DGFOS14data & "        " '8

                    '第一表  ⑪一般保険料
                    DGFOS14data = DGFOS14data & IIf(rdDGFOS14("tb1_G0F196") >= 0, "0" & Math.Abs(Decimal.Parse(rdDGFOS14("tb1_G0F196"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rdDGFOS14("tb1_G0F196"))).ToString("000000000000").ToString)

                    '       ⑫介護納付金分 
                    DGFOS14data = DGFOS14data & IIf(rdDGFOS14("tb1_G0F197") >= 0, "0" & Math.Abs(Decimal.Parse(rdDGFOS14("tb1_G0F197"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rdDGFOS14("tb1_G0F197"))).ToString("000000000000").ToString)

                    '       ⑬後期高齢者支援金等分
                    DGFOS14data = DGFOS14data & If(tNENDO.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(rdDGFOS14("tb1_G0F198") >= 0, "0" & Math.Abs(Decimal.Parse(rdDGFOS14("tb1_G0F198"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rdDGFOS14("tb1_G0F198"))).ToString("000000000000").ToString))

                    'ー般第一期(納期)|⑭一般保険料
                    DGFOS14data = DGFOS14data & IIf(rdDGFOS14("tb1_G0F199") >= 0, "0" & Math.Abs(Decimal.Parse(rdDGFOS14("tb1_G0F199"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rdDGFOS14("tb1_G0F199"))).ToString("000000000000").ToString)

                    '          ⑮介護納付金分
                    DGFOS14data = DGFOS14data & IIf(rdDGFOS14("tb1_G0F200") >= 0, "0" & Math.Abs(Decimal.Parse(rdDGFOS14("tb1_G0F200"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rdDGFOS14("tb1_G0F200"))).ToString("000000000000").ToString)

                    '          ⑯後期高齢者支援金等分
                    DGFOS14data = DGFOS14data & If(tNENDO.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(rdDGFOS14("tb1_G0F201") >= 0, "0" & Math.Abs(Decimal.Parse(rdDGFOS14("tb1_G0F201"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rdDGFOS14("tb1_G0F201"))).ToString("000000000000").ToString))

                    'ー般第二期(納期)|⑭一般保険料
                    DGFOS14data = DGFOS14data & IIf(rdDGFOS14("tb1_G0F202") >= 0, "0" & Math.Abs(Decimal.Parse(rdDGFOS14("tb1_G0F202"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rdDGFOS14("tb1_G0F202"))).ToString("000000000000").ToString)

                    '          ⑮介護納付金分
                    DGFOS14data = DGFOS14data & IIf(rdDGFOS14("tb1_G0F203") >= 0, "0" & Math.Abs(Decimal.Parse(rdDGFOS14("tb1_G0F203"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rdDGFOS14("tb1_G0F203"))).ToString("000000000000").ToString)

                    '          ⑯後期高齢者支援金等分
                    DGFOS14data = DGFOS14data & IIf(rdDGFOS14("tb1_G0F204") >= 0, "0" & Math.Abs(Decimal.Parse(rdDGFOS14("tb1_G0F204"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rdDGFOS14("tb1_G0F204"))).ToString("000000000000").ToString)

                    '退職第一期(納期)|⑭一般保険料
                    DGFOS14data = DGFOS14data & If(tNENDO.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(rdDGFOS14("tb1_G0F205") >= 0, "0" & Math.Abs(Decimal.Parse(rdDGFOS14("tb1_G0F205"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rdDGFOS14("tb1_G0F205"))).ToString("000000000000").ToString))

                    '          ⑮介護納付金分
                    DGFOS14data = DGFOS14data & IIf(rdDGFOS14("tb1_G0F206") >= 0, "0" & Math.Abs(Decimal.Parse(rdDGFOS14("tb1_G0F206"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rdDGFOS14("tb1_G0F206"))).ToString("000000000000").ToString)

                    '          ⑯後期高齢者支援金等分
                    DGFOS14data = DGFOS14data & IIf(rdDGFOS14("tb1_G0F207") >= 0, "0" & Math.Abs(Decimal.Parse(rdDGFOS14("tb1_G0F207"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rdDGFOS14("tb1_G0F207"))).ToString("000000000000").ToString)

                    '退職第二期(納期)|⑭一般保険料
                    DGFOS14data = DGFOS14data & If(tNENDO.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(rdDGFOS14("tb1_G0F208") >= 0, "0" & Math.Abs(Decimal.Parse(rdDGFOS14("tb1_G0F208"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rdDGFOS14("tb1_G0F208"))).ToString("000000000000").ToString))

                    '          ⑮介護納付金分
                    DGFOS14data = DGFOS14data & IIf(rdDGFOS14("tb1_G0F209") >= 0, "0" & Math.Abs(Decimal.Parse(rdDGFOS14("tb1_G0F209"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rdDGFOS14("tb1_G0F209"))).ToString("000000000000").ToString)

                    '          ⑯後期高齢者支援金等分
                    DGFOS14data = DGFOS14data & IIf(rdDGFOS14("tb2_G0F210") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rdDGFOS14("tb2_G0F210") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rdDGFOS14("tb2_G0F210") + 0)).ToString("000000000000").ToString)

                    ' keys1 is the four-digit year, taken from tNENDO in the else branch and from
                    ' the NENDO value otherwise.
                    If IsDBNull(tNENDO) Then
                        keys1(DCNT) = 年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = tNENDO.ToString("yyyy")
                    End If
                    ' Maps insurer codes to a category key: HCD 0 gives "2F1", 999 gives "2F2",
                    ' 888 gives "2F3", and any other code gives "2F4". For example, HCD 888 gives
                    ' "2F3" and, because it is above 887, also a blank field ⑩.
                    keys2(DCNT) = IIf(rdDGFOS14("tb1_HCD") = 0, "2F1", IIf(rdDGFOS14("tb1_HCD") = 999, "2F2", IIf(rdDGFOS14("tb1_HCD") = 888, "2F3", "2F4")))
                    'デラミタ用
                    keys3(DCNT) = Int32.Parse(rdDGFOS14("tb1_TCD")).ToString("00").ToString
                    ' Int32.Parse throws if the old insurer code is not numeric. The Catch below
                    ' then rethrows it.
                    keys4(DCNT) = Int32.Parse(D保険者番号).ToString("000").ToString
                    ' Matches the record kind "14" written into the record text.
                    keys5(DCNT) = "14"
                    'データの作成----------end

                    ary(DCNT) = DGFOS14data

                End While
            End If

        Catch ex As Exception
            ' Adds the method name to the message and keeps the original exception as the inner
            ' exception, so the caller sees which generator failed.
            Throw New Exception("DGFOS14 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure, so the reader is always released before the method
            ' exits.
            If rdDGFOS14 IsNot Nothing Then
                rdDGFOS14.Dispose()
            End If
        End Try

        ' Reached only when the query and every row finished without an exception.
        DGFOS14 = True

    End Function

End Class
End Namespace
