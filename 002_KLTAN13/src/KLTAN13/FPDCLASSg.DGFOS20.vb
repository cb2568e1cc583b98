' Builds fixed-width F records of type 20 for the FPD text file from monthly rows of GETUF03, and
' appends them to arrays shared with the rest of the partial class. DGFOS20 composes a SQL query
' over the requested month range and prefecture, optionally narrowed to one insurer. It then reads
' each row, turns it into one text record in ary, and fills the parallel key arrays keys1 to keys5
' at the same index DCNT. Because the arrays and DCNT live outside the method, records from
' successive calls accumulate. SqlText quotes the month strings placed into the query.
Namespace KLTAN13
Partial Public Class FPDCLASSg
#Region "FPDファイル作成 Fレコード"
    ''' <summary>
    ''' Returns True once every matching row has been appended, and an empty result still returns
    ''' True with nothing added. The prefecture and insurer codes go through Integer.Parse while the
    ''' query is built, which is before the Try block. So a non-numeric prefecture code, or a
    ''' non-numeric non-empty insurer code, throws a FormatException without the "DGFOS20" prefix.
    ''' </summary>
    Public Function DGFOS20(ByVal g開始年月 As String, _
                            ByVal g終了年月 As String, _
                            ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, _
                            ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        '②FPDファイルというテキストファイルデータ作成
        Dim dbReader20 As System.Data.Odbc.OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim sWstr As String = ""
        '①FPDファイルテキストデータ20F1
        sql = "select "
        ' The loop reads columns back by these tb1_ aliases, so renaming an alias means changing
        ' every Item lookup that uses it.
        sql &= " tb1.NENDO as tb1_NENDO"        '           4 年度 
        sql &= ",tb1.TUKI as tb1_TUKI"          '           4 交換月 MM/01
        sql &= ",tb1.TCD as tb1_TCD"            '           2 都道府県コード
        sql &= ",tb1.HCD as tb1_HCD"            '           4 保険者コード 999:合計
        ' The fifteen amount columns G0F286 through G0F300 are written in this order, each as 13
        ' characters: "0" or "-" for the sign, then the absolute value padded to 12 digits. So
        ' 5678 becomes 0000000005678 and -1234 becomes -000000001234.
        sql &= ",tb1.G0F286 as tb1_G0F286"        '286 02_基本利用_収入
        sql &= ",tb1.G0F287 as tb1_G0F287"        '287 02_基本利用_支出
        sql &= ",tb1.G0F288 as tb1_G0F288"        '288 02-1_食材費_収入
        sql &= ",tb1.G0F289 as tb1_G0F289"        '289 02-1_食材費_支出
        sql &= ",tb1.G0F290 as tb1_G0F290"        '290 02-2_水道光熱費_収入
        sql &= ",tb1.G0F291 as tb1_G0F291"        '291 02-2_水道光熱費_支出
        sql &= ",tb1.G0F292 as tb1_G0F292"        '292 09_家賃_収入
        sql &= ",tb1.G0F293 as tb1_G0F293"        '293 09_家賃_支出
        sql &= ",tb1.G0F294 as tb1_G0F294"        '294 39_複数サービス_収入
        sql &= ",tb1.G0F295 as tb1_G0F295"        '295 39_複数サービス_支出
        sql &= ",tb1.G0F296 as tb1_G0F296"        '296 その他_収入
        sql &= ",tb1.G0F297 as tb1_G0F297"        '297 その他_支出
        sql &= ",tb1.G0F298 as tb1_G0F298"        '298 加算_収入
        sql &= ",tb1.G0F299 as tb1_G0F299"        '299 加算_支出
        sql &= ",tb1.G0F300 as tb1_G0F300"        '300 短期入所利用者負担額_収入 
        ' Both branches keep only rows that meet four conditions: the month lies in the range, the
        ' TCD/HCD pair exists in 保険者マスタ, the matching 報告マスタ row has G_FPD = 1, and HCD is not one
        ' of 901 to 914. With an empty insurer code, every qualifying insurer of the prefecture is
        ' returned.
        sql &= " from GETUF03 as tb1 "
        '2016/11/18
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            '手入力中は、保険者順なので⇒ gFrom=2 then
            sql = sql & " where " & _
                        " tb1.TUKI between '" & SqlText(g開始年月) & "' and '" & SqlText(g終了年月) & "' " & _
                        "  and   tb1.TCD=" & _
                        Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & _
                        " and  " & _
                        " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                        " and  " & _
                        " (select G_FPD from 報告マスタ where  TCD=tb1.TCD  " & _
                        " and   HCD=tb1.HCD)=1 and " & _
                        " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' With an insurer code, HCD is compared with its integer form, so the inputs "012" and
            ' "12" produce the same query.
            sql = sql & " where " & _
                    " tb1.TUKI between '" & SqlText(g開始年月) & "' and '" & SqlText(g終了年月) & "' " & _
                    "  and   tb1.TCD=" & _
                    Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & _
                    "   and   tb1.HCD=" & _
                    Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & _
                    " and  " & _
                    " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                    " and  " & _
                    " (select G_FPD from 報告マスタ where  TCD=tb1.TCD  " & _
                    " and   HCD=tb1.HCD)=1 and " & _
                    " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' The result stays False until the loop ends, but any failure leaves through the rethrow
        ' below, so a normal return is always True.
        DGFOS20 = False
        Try
            '読み込み専用でデータセットを開く
            dbReader20 = db.ExecuteSql2(sql)
            If dbReader20.HasRows = True Then
                Do Until dbReader20.Read = False
                    '有る場合は、更新する
                    Dim G交換月 As Date = dbReader20.Item("tb1_TUKI")
                    Dim G年度 As Date = dbReader20.Item("tb1_NENDO")
                    Dim sHCDNew As String
                    ' Looks up OLDHCD for the row's TCD/HCD pair; a result of "0" is treated the
                    ' same as empty, meaning there is no replacement code.
                    sHCDNew = Refer("保険者マスタ", "OLDHCD", "TCD=" & dbReader20.Item("tb1_TCD") & " and " & "HCD=" & dbReader20.Item("tb1_HCD"))
                    If sHCDNew = "0" Then
                        sHCDNew = ""
                    End If
                    Dim sHCDT As String
                    ' sHCDT is the code written into the record and into keys4: the OLDHCD value
                    ' when one is present, otherwise the row's own HCD. For example, HCD 5 with
                    ' OLDHCD "0" gives 005.
                    sHCDT = IIf(sHCDNew <> "", sHCDNew, dbReader20.Item("tb1_HCD"))

                    ' Each row grows every array by one slot with ReDim Preserve, so ary and keys0
                    ' to keys5 keep the same upper bound DCNT and that index ties a record to its
                    ' keys. keys0 is resized here but not assigned in this method.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)


                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' The record is laid out in this order: 2 characters of fiscal year, 4 of
                    ' exchange month, a 2-digit prefecture, a 3-digit insurer, "F ", "20", "1",
                    ' today's yyMMdd, a 4-character earlier month, the DIV value or a space,
                    ' 13+13+8 blank filler characters, then the fifteen 13-character amounts.
                    sWstr = ""
                    ' Both era conversions take fixed slices starting at index 5 of the GetWareki
                    ' and GetWarekiYM text, so those helpers must return at least 7 and 9
                    ' characters respectively.
                    sWstr &= GetWareki(dbReader20.Item("tb1_NENDO")).Substring(5, 2)  '4

                    sWstr &= GetWarekiYM(dbReader20.Item("tb1_TUKI")).Substring(5, 4)   ' 交換情報作成(例 1607)

                    ' TCD 13 becomes "13" and 5 becomes "05"; the insurer code is padded to three
                    ' digits the same way.
                    sWstr = sWstr & Integer.Parse(dbReader20.Item("tb1_TCD")).ToString("00").ToString
                    sWstr = sWstr & Integer.Parse(sHCDT).ToString("000").ToString
                    '  = 1 fpd種別

                    sWstr = sWstr & "F "  ' = 1 fpd業務区分１： 2 fpd業務区分２
                    sWstr = sWstr & "20"  '伝送情報
                    sWstr = sWstr & "1"  '取扱い分類＝1
                    ' Date.Today makes the output differ by run day, even for the same data. The
                    ' next field compares the month as yyyyMMdd text, which orders like dates
                    ' because the width is fixed. Months from 20020601 on pass an offset of -3 to
                    ' HIdukeWA, and earlier months pass -2. Because IIf evaluates both branches,
                    ' the DIV lookup through Refer runs for every row. Its result is used only
                    ' when HCD lies between "001" and "887" by comparison.
                    sWstr = sWstr & Date.Today.ToString("yyMMdd").ToString
                    '   入力市町村名 
                    '入力市町村名　６文字（予備欄例外　次のデータ）市町任意番号の#2013/07/09
                    sWstr = sWstr & IIf(G交換月.ToString("yyyyMMdd").ToString >= "20020601", _
                                        GetWarekiYM(HIdukeWA(dbReader20.Item("tb1_TUKI"), -3, "M")).Substring(5, 4), _
                                        GetWarekiYM(HIdukeWA(dbReader20.Item("tb1_TUKI"), -2, "M")).Substring(5, 4))   ' 交換情報作成(例 1607)
                    '2017/05/18
                    sWstr = sWstr & IIf(dbReader20.Item("tb1_HCD") >= "001" And dbReader20.Item("tb1_HCD") <= "887", _
                                        Refer("保険者マスタ", "DIV", "TCD=" & dbReader20.Item("tb1_TCD") & " and " & "HCD" & "=" & dbReader20.Item("tb1_HCD")), _
                                        " ")
                    '予備欄			
                    sWstr = sWstr & "             "
                    '入力担当者
                    sWstr = sWstr & "             "  '2024/03/21
                    '管理番号　8
                    sWstr = sWstr & "        "

                    '02_基本利用_収入 686
                    sWstr = sWstr & IIf(dbReader20.Item("tb1_G0F286") + 0 >= 0, _
                                        ("0" & Math.Abs(Decimal.Parse(dbReader20.Item("tb1_G0F286") + 0)).ToString("000000000000").ToString), _
                                        ("-" & Math.Abs(Decimal.Parse(dbReader20.Item("tb1_G0F286") + 0)).ToString("000000000000").ToString))
                    '02_基本利用_支出 687
                    sWstr = sWstr & IIf(dbReader20.Item("tb1_G0F287") + 0 >= 0, _
                                        ("0" & Math.Abs(Decimal.Parse(dbReader20.Item("tb1_G0F287") + 0)).ToString("000000000000").ToString), _
                                        ("-" & Math.Abs(Decimal.Parse(dbReader20.Item("tb1_G0F287") + 0)).ToString("000000000000").ToString))
                    '02-1_食材費_収入 688
                    sWstr = sWstr & IIf(dbReader20.Item("tb1_G0F288") + 0 >= 0, _
                                        ("0" & Math.Abs(Decimal.Parse(dbReader20.Item("tb1_G0F288") + 0)).ToString("000000000000").ToString), _
                                        ("-" & Math.Abs(Decimal.Parse(dbReader20.Item("tb1_G0F288") + 0)).ToString("000000000000").ToString))
                    '02-1_食材費_支出 689
                    sWstr = sWstr & IIf(dbReader20.Item("tb1_G0F289") + 0 >= 0, _
                                        ("0" & Math.Abs(Decimal.Parse(dbReader20.Item("tb1_G0F289") + 0)).ToString("000000000000").ToString), _
                                        ("-" & Math.Abs(Decimal.Parse(dbReader20.Item("tb1_G0F289") + 0)).ToString("000000000000").ToString))
                    '02-2_水道光熱費_収入 690
                    sWstr = sWstr & IIf(dbReader20.Item("tb1_G0F290") + 0 >= 0, _
                                        ("0" & Math.Abs(Decimal.Parse(dbReader20.Item("tb1_G0F290") + 0)).ToString("000000000000").ToString), _
                                        ("-" & Math.Abs(Decimal.Parse(dbReader20.Item("tb1_G0F290") + 0)).ToString("000000000000").ToString))
                    '02-2_水道光熱費_支出 691
                    sWstr = sWstr & IIf(dbReader20.Item("tb1_G0F291") + 0 >= 0, _
                                        ("0" & Math.Abs(Decimal.Parse(dbReader20.Item("tb1_G0F291") + 0)).ToString("000000000000").ToString), _
                                        ("-" & Math.Abs(Decimal.Parse(dbReader20.Item("tb1_G0F291") + 0)).ToString("000000000000").ToString))
                    '09_家賃_収入 692
                    sWstr = sWstr & IIf(dbReader20.Item("tb1_G0F292") + 0 >= 0, _
                                        ("0" & Math.Abs(Decimal.Parse(dbReader20.Item("tb1_G0F292") + 0)).ToString("000000000000").ToString), _
                                        ("-" & Math.Abs(Decimal.Parse(dbReader20.Item("tb1_G0F292") + 0)).ToString("000000000000").ToString))
                    '09_家賃_支出 693
                    sWstr = sWstr & IIf(dbReader20.Item("tb1_G0F293") + 0 >= 0, _
                                        ("0" & Math.Abs(Decimal.Parse(dbReader20.Item("tb1_G0F293") + 0)).ToString("000000000000").ToString), _
                                        ("-" & Math.Abs(Decimal.Parse(dbReader20.Item("tb1_G0F293") + 0)).ToString("000000000000").ToString))
                    '39_複数サービス_収入 694
                    sWstr = sWstr & IIf(dbReader20.Item("tb1_G0F294") + 0 >= 0, _
                                        ("0" & Math.Abs(Decimal.Parse(dbReader20.Item("tb1_G0F294") + 0)).ToString("000000000000").ToString), _
                                        ("-" & Math.Abs(Decimal.Parse(dbReader20.Item("tb1_G0F294") + 0)).ToString("000000000000").ToString))
                    '39_複数サービス_支出 695
                    sWstr = sWstr & IIf(dbReader20.Item("tb1_G0F295") + 0 >= 0, _
                                        ("0" & Math.Abs(Decimal.Parse(dbReader20.Item("tb1_G0F295") + 0)).ToString("000000000000").ToString), _
                                        ("-" & Math.Abs(Decimal.Parse(dbReader20.Item("tb1_G0F295") + 0)).ToString("000000000000").ToString))
                    'その他_収入 696
                    sWstr = sWstr & IIf(dbReader20.Item("tb1_G0F296") + 0 >= 0, _
                                        ("0" & Math.Abs(Decimal.Parse(dbReader20.Item("tb1_G0F296") + 0)).ToString("000000000000").ToString), _
                                        ("-" & Math.Abs(Decimal.Parse(dbReader20.Item("tb1_G0F296") + 0)).ToString("000000000000").ToString))
                    'その他_支出 697
                    sWstr = sWstr & IIf(dbReader20.Item("tb1_G0F297") + 0 >= 0, _
                                        ("0" & Math.Abs(Decimal.Parse(dbReader20.Item("tb1_G0F297") + 0)).ToString("000000000000").ToString), _
                                        ("-" & Math.Abs(Decimal.Parse(dbReader20.Item("tb1_G0F297") + 0)).ToString("000000000000").ToString))
                    '加算_収入 698
                    sWstr = sWstr & IIf(dbReader20.Item("tb1_G0F298") + 0 >= 0, _
                                        ("0" & Math.Abs(Decimal.Parse(dbReader20.Item("tb1_G0F298") + 0)).ToString("000000000000").ToString), _
                                        ("-" & Math.Abs(Decimal.Parse(dbReader20.Item("tb1_G0F298") + 0)).ToString("000000000000").ToString))
                    '加算_支出 699
                    sWstr = sWstr & IIf(dbReader20.Item("tb1_G0F299") + 0 >= 0, _
                                        ("0" & Math.Abs(Decimal.Parse(dbReader20.Item("tb1_G0F299") + 0)).ToString("000000000000").ToString), _
                                        ("-" & Math.Abs(Decimal.Parse(dbReader20.Item("tb1_G0F299") + 0)).ToString("000000000000").ToString))
                    '短期入所利用者負担額_収入 700
                    sWstr = sWstr & IIf(dbReader20.Item("tb1_G0F300") + 0 >= 0, _
                                        ("0" & Math.Abs(Decimal.Parse(dbReader20.Item("tb1_G0F300") + 0)).ToString("000000000000").ToString), _
                                        ("-" & Math.Abs(Decimal.Parse(dbReader20.Item("tb1_G0F300") + 0)).ToString("000000000000").ToString))


                    ' 前方一致
                    If IsDBNull(G交換月) Then
                        ' keys1 holds the calendar year (yyyy) of the month, not the era year
                        ' written at the start of the record.
                        keys1(DCNT) = G年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = G交換月.ToString("yyyy")
                    End If
                    ' HCD 0 gives "2F1", 999 gives "2F2", 888 gives "2F3", and any other code
                    ' gives "2F4". Unlike keys4, this uses the row's own HCD rather than the
                    ' OLDHCD replacement.
                    keys2(DCNT) = IIf(dbReader20.Item("tb1_HCD") = 0, "2F1", IIf(dbReader20.Item("tb1_HCD") = 999, "2F2", IIf(dbReader20.Item("tb1_HCD") = 888, "2F3", "2F4")))


                    ' keys3 and keys4 repeat the padded prefecture and insurer codes from the
                    ' record text, and keys5 marks the record type 20.
                    keys3(DCNT) = Integer.Parse(dbReader20.Item("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(sHCDT).ToString("000").ToString
                    keys5(DCNT) = "20"
                    '-----------------------------------------------------------------
                    ary(DCNT) = sWstr   '---１レコード出力

                Loop
            End If

        Catch ex As Exception
            ' Any failure while reading rows is rethrown with a "DGFOS20 " prefix, keeping the
            ' original exception as InnerException. Rows appended before the failure stay in the
            ' arrays and in DCNT.
            Throw New Exception("DGFOS20 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure.
            If dbReader20 IsNot Nothing Then
                dbReader20.Dispose()
            End If
        End Try
        DGFOS20 = True
    End Function

    ''' <summary>
    ''' Doubles single quotes so a value can sit inside a quoted SQL literal: O'Neil becomes
    ''' O''Neil, and Nothing becomes an empty string.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        If value Is Nothing Then
            Return ""
        End If
        Return value.Replace("'", "''")
    End Function
#End Region


End Class
End Namespace
