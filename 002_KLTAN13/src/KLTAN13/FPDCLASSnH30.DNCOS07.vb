' Builds fixed-width text records for form type "07" from NENC0 rows in a year range for one
' prefecture, optionally narrowed to one insurer. Each matching row gets a record string in the
' class-level array ary and its key parts in keys1 to keys5, all at the same index DCNT, which
' rises by one per row. The query keeps only insurers listed in the insurer master whose
' report-master N_FPD flag is 1, and drops HCD 901 to 914. Rows are read in the order the database
' returns them; the method adds no ORDER BY.
Option Explicit On
Imports Microsoft.VisualBasic
Imports System
Imports System.Net.Mail
Imports CLASS01.Module1


Namespace KLTAN13
Partial Public Class FPDCLASSnH30


    ''' <summary>
    ''' The two years are compared as quoted strings with single quotes doubled. The prefecture and
    ''' insurer numbers go through CLng while the SQL is built, outside the Try, so a non-numeric
    ''' value throws without the "DNCOS07" prefix.
    ''' </summary>
    Public Function DNCOS07(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim dr As System.Data.Odbc.OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim ss As String = ""

        '---------------------------------------------------------------------------------
        '   明細編集
        '---------------------------------------------------------------------------------
        sql = "select "
        ' Every column gets a "tb1_" alias because the reader below looks fields up by those alias
        ' names.
        sql += " tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.N0C091 as tb1_N0C091"
        sql += ",tb1.N0C092 as tb1_N0C092"
        sql += ",tb1.N0C094 as tb1_N0C094"
        sql += ",tb1.N0C095 as tb1_N0C095"
        sql += ",tb1.N0C096 as tb1_N0C096"
        sql += ",tb1.N0C097 as tb1_N0C097"
        sql += ",tb1.N0C098 as tb1_N0C098"
        sql += ",tb1.N0C099 as tb1_N0C099"
        sql += ",tb1.N0C100 as tb1_N0C100"
        sql += ",tb1.N0C101 as tb1_N0C101"
        sql += ",tb1.N0C102 as tb1_N0C102"
        sql += ",tb1.N0C103 as tb1_N0C103"
        sql += ",tb1.N0C104 as tb1_N0C104"
        sql += ",tb1.N0C105 as tb1_N0C105"
        ' TUKI may be NULL; the loop then keeps a default DateTime and uses NENDO for the year
        ' key.
        sql += ",tb1.TUKI As tb1_TUKI"
        sql += " from NENC0 as tb1 "

        ' An empty insurer number selects every qualifying insurer in the prefecture. Otherwise a
        ' value such as "12" adds "tb1.HCD=12" as an unquoted number.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' The report-master subquery is compared directly to 1, so it needs at most one row
            ' per TCD and HCD; if there are more, the database raises an error, which reaches the
            ' Catch.
            sql += " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " & "  and   tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
            ' The excluded insurer numbers are compared as string literals.
            sql += " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            sql += " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " & "  and   tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "   and   tb1.HCD=" & CLng(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
            sql += " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' Failures leave through the rethrow in Catch, so when the function returns normally the
        ' result is True.
        DNCOS07 = False

        Try

            ' The reader stays open for the whole loop and is disposed in Finally.
            dr = db.ExecuteSql2(sql, -1)

            If dr.HasRows = True Then
                Do While dr.Read
                    ' A new DateTime equals DateTime.MinValue; it stays that way when TUKI is
                    ' NULL, and the key code below tests for that.
                    Dim dt As DateTime = New DateTime
                    If IsDBNull(dr("tb1_TUKI")) = False Then
                        dt = dr("tb1_TUKI")
                    End If
                    Dim dtnendo As DateTime
                    ' NENDO must convert to DateTime; a NULL or unconvertible value throws and is
                    ' wrapped by the Catch.
                    dtnendo = dr("tb1_NENDO")
                    '   2016/07/02 移管先保険者番号を設定
                    Dim hcd_target As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    ' "0" is treated like an empty result, so such insurers keep their own number.
                    If hcd_target = "0" Then hcd_target = ""
                    ' Example: OLDHCD "456" gives iHCD "456"; OLDHCD "0" gives the row's HCD, e.g.
                    ' 123. IIf evaluates both branches, but both are plain values here.
                    Dim iHCD As String = IIf(hcd_target <> "", hcd_target, dr("tb1_HCD"))

                    ' Incremented before use, so entries fill from the value DCNT had on entry
                    ' plus one onward.
                    DCNT += 1
                    ' ReDim Preserve keeps earlier entries but reallocates each array for every
                    ' row. All arrays must be resized together because they share the index DCNT.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    With dr
                        ss = ""
                        'レコード開始
                        ss += GetWareki(.Item("tb1_NENDO")).Substring(5, 2)                                             'ﾚｺｰﾄﾞ開始
                        ss += "0000"                                                                                    '空白
                        ' Pads the prefecture code to two digits, e.g. 1 becomes "01".
                        ss += Integer.Parse(.Item("tb1_TCD")).ToString("00").ToString                                   '都道府県  NENC0
                        ' Uses the remapped iHCD padded to three digits, e.g. "5" becomes "005". A
                        ' non-numeric value throws in Integer.Parse.
                        ss += Integer.Parse(iHCD).ToString("000").ToString                                              '保険者番号
                        ss += "C "                                                                                      '縦覧点検対象
                        ss += "07"                                                                                      '帳票種類
                        ss += "2"                                                                                       '"1"入力 "2"確定
                        ' The creation date is today's date as two-digit year, month and day, so
                        ' records built on different days differ here.
                        ss += DateTime.Today().ToString("yyMMdd").ToString                                            '作成年月日  西暦
                        ss += "0000"                                                                                    '空白
                        '帳票作成元      9      bytes   1                  介護給付費等実態調査票作成時 、受付回分識別情報確定（書面）で作成した「介護給付費等実態調査書」と同じ受付回分識別情報で作成した場合は１（再掲の為）
                        ss += IIf(.Item("tb1_HCD") = 0 Or .Item("tb1_HCD") = 888 Or .Item("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & .Item("tb1_TCD") & " And " & "HCD" & "=" & .Item("tb1_HCD")) + 0).ToString("0").ToString)     '課
                        '課・保険者番号        14     bytes   5                  都道府県番号２ケタ、保険者番号３ケタ、空白４ケタ
                        ss += "             "                                                                           '要介護４～５
                        '要介護１～２        13     bytes   6                  介護給付費等実態調査票作成時と同じデータ
                        ss += "             "                                                                           '要介護２～３
                        '要介護３～５        13     bytes   7                  介護給付費等実態調査票作成時と同じデータ
                        ss += "        "                                                                                '予備
                        '予備                8      bytes   8-1
                        ss += IIf(.Item("tb1_N0C091") >= 0, "0" & Math.Abs(Decimal.Parse(.Item("tb1_N0C091"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(.Item("tb1_N0C091"))).ToString("000000000000"))      '0001日数･回数
                        'ν 日数                13     bytes  8-2
                        ss += IIf(.Item("tb1_N0C092") >= 0, Math.Abs(Decimal.Parse(.Item("tb1_N0C092"))).ToString("0000000000000").ToString, "-" & Math.Abs(Decimal.Parse(.Item("tb1_N0C092"))).ToString("000000000000"))    '0001
                        'ν 単位数              12     bytes  8-3
                        ss += "0000000000000"                                                                       '0235単位数
                        '（再掲）減額)単位数    13     bytes  8-4
                        ss += IIf(.Item("tb1_N0C094") >= 0, "0" & Math.Abs(Decimal.Parse(.Item("tb1_N0C094"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(.Item("tb1_N0C094"))).ToString("000000000000"))      '0073 システム
                        'ν （再掲）減給額      10     bytes  8-5
                        ss += IIf(.Item("tb1_N0C095") >= 0, "0" & Math.Abs(Decimal.Parse(.Item("tb1_N0C095"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(.Item("tb1_N0C095"))).ToString("000000000000"))      '0074 システム
                        'ν （内訳）再掲単位数  11     bytes  8-6
                        ss += IIf(.Item("tb1_N0C096") >= 0, "0" & Math.Abs(Decimal.Parse(.Item("tb1_N0C096"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(.Item("tb1_N0C096"))).ToString("000000000000"))      '0277 システム
                        'ν （内訳）再掲減給額  11     bytes  8-7
                        ss += IIf(.Item("tb1_N0C097") >= 0, "0" & Math.Abs(Decimal.Parse(.Item("tb1_N0C097"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(.Item("tb1_N0C097"))).ToString("000000000000"))      '0278 システム
                        '特例禁止対象（短期入所） 11     bytes  8-8
                        ss += IIf(.Item("tb1_N0C098") >= 0, "0" & Math.Abs(Decimal.Parse(.Item("tb1_N0C098"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(.Item("tb1_N0C098"))).ToString("000000000000"))      '0303 システム
                        '            9      bytes  8-9
                        ss += IIf(.Item("tb1_N0C099") >= 0, "0" & Math.Abs(Decimal.Parse(.Item("tb1_N0C099"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(.Item("tb1_N0C099"))).ToString("000000000000"))      '0304 システム
                        'ν （内訳）再掲特例禁止対象（地域密着型介護老人福祉施設入所者生活介護）11     bytes  8-10
                        ss += IIf(.Item("tb1_N0C100") >= 0, "0" & Math.Abs(Decimal.Parse(.Item("tb1_N0C100"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(.Item("tb1_N0C100"))).ToString("000000000000"))      '0329 システム
                        'ν （再掲）特例禁止対象（地域密着型介護老人福祉施設入所者生活介護）11     bytes  8-11
                        ss += IIf(.Item("tb1_N0C101") >= 0, "0" & Math.Abs(Decimal.Parse(.Item("tb1_N0C101"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(.Item("tb1_N0C101"))).ToString("000000000000"))      '0330 システム
                        'ν （内訳）再掲特例禁止対象（地域密着型介護老人福祉施設入所者生活介護）11     bytes  8-12
                        ss += IIf(.Item("tb1_N0C102") >= 0, "0" & Math.Abs(Decimal.Parse(.Item("tb1_N0C102"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(.Item("tb1_N0C102"))).ToString("000000000000"))      '0331 システム
                        'ν （再掲）特例禁止対象（地域密着型介護老人福祉施設入所者生活介護）11     bytes  8-13
                        ss += IIf(.Item("tb1_N0C103") >= 0, "0" & Math.Abs(Decimal.Parse(.Item("tb1_N0C103"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(.Item("tb1_N0C103"))).ToString("000000000000"))      '0332 システム
                        '  Responses       11     bytes  8-14
                        ss += IIf(.Item("tb1_N0C104") >= 0, "0" & Math.Abs(Decimal.Parse(.Item("tb1_N0C104"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(.Item("tb1_N0C104"))).ToString("000000000000"))      '0352 システム
                        'ν （再掲）Responses 11     bytes  8-15
                        ss += IIf(.Item("tb1_N0C105") >= 0, "0" & Math.Abs(Decimal.Parse(.Item("tb1_N0C105"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(.Item("tb1_N0C105"))).ToString("000000000000"))      '0353 システム
                        '明細行終了。

                        If dt = New DateTime Then  '年月日が入ってない

                            ' With no TUKI date, the year key comes from NENDO. Otherwise it comes
                            ' from TUKI's year, which may differ from NENDO's.
                            keys1(DCNT) = dtnendo.ToString("yyyy")
                        Else

                            keys1(DCNT) = dt.ToString("yyyy")
                        End If
                        ' The data item code depends on the original HCD, not iHCD: 0 gives "131",
                        ' 999 gives "132", 888 gives "133", and any other value gives "231".
                        keys2(DCNT) = IIf(.Item("tb1_HCD") = 0, "131", IIf(.Item("tb1_HCD") = 999, "132", IIf(.Item("tb1_HCD") = 888, "133", "231")))     'データ項目コード
                        keys3(DCNT) = Integer.Parse(.Item("tb1_TCD")).ToString("00").ToString                                           '都道府県コード
                        ' Built from iHCD, so it matches the insurer number inside the record
                        ' string.
                        keys4(DCNT) = Integer.Parse(iHCD).ToString("000").ToString                                                       '保険者コード
                        keys5(DCNT) = "07"                                                                              '帳票種類
                        ' The finished record is stored at the same index as its keys, so ary and
                        ' keys1 to keys5 stay parallel.
                        ary(DCNT) = ss                               '出力文字列
                    End With
                Loop
            End If

        Catch ex As Exception
            ' Prefixes the method name and keeps the original exception as InnerException so the
            ' cause is not lost.
            Throw New Exception("DNCOS07 " & ex.Message, ex)

        Finally
            ' Runs on success and on failure, so the reader is released even when a row fails to
            ' convert.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If

        End Try

        ' Reached only when no exception occurred, including when the query returned no rows and
        ' nothing was added.
        DNCOS07 = True
        Exit Function

    End Function

End Class
End Namespace
