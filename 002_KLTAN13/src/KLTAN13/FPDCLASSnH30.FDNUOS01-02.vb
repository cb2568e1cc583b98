' Builds fixed-width text records from the annual table 別表U年, one per row, and appends them to the
' class's shared buffers. FDNUOS01 and FDNUOS02 use the same query shape: a NENDO range,
' optionally narrowed to one insurer and one prefecture, limited to insurers present in 保険者マスタ,
' and excluding insurer codes 901 to 914. Each row becomes a string in ary at index DCNT, with key
' values at the same index in keys1 to keys5. The two methods fill different numeric columns of
' the same fifteen-block layout and write form numbers "01" and "02". Both grow the same arrays
' from the shared counter, so calling one after the other leaves both record kinds side by side.
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' 別表Uデータ作成年
    ''' </summary>
    ''' <param name="g開始年度"></param>
    ''' <param name="g終了年度"></param>
    ''' <param name="gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ"></param>
    ''' <param name="gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FDNUOS01(g開始年度 As String,
                           g終了年度 As String,
                           gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                           gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) _
                           As Boolean

        ' The reader is declared outside the Try so the Finally block can dispose it even when the
        ' query or a row fails.
        Dim dr As System.Data.Odbc.OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim wstr As String = ""

        ' Each column is aliased with a tb1_ prefix, and the loop below reads every field by that
        ' alias.
        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"

        sql &= ",tb1.U_1 as tb1_U_1"
        sql &= ",tb1.U_2 as tb1_U_2"
        sql &= ",tb1.U_3 as tb1_U_3"
        sql &= ",tb1.U_4 as tb1_U_4"
        sql &= ",tb1.U_5 as tb1_U_5"
        sql &= " from 別表U年 as tb1 "
        ' An empty insurer number means all insurers; a non-empty one adds an equality filter in
        ' the Else branch.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' A Nothing start or end year becomes an empty string, and single quotes are doubled
            ' so the year text stays inside its SQL literal. EXISTS keeps only insurer codes found
            ' in 保険者マスタ, and the fourteen HCD<> tests leave out codes 901 through 914.
            sql &= " where " & " tb1.NENDO between '" & If(g開始年度, "").Replace("'", "''") & "' and '" & If(g終了年度, "").Replace("'", "''") & "' and " & "  EXISTS(SELECT " & " HCD " & " FROM " & " 保険者マスタ " & " WHERE " & " HCD " & " =  " & " tb1.HCD) and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' The insurer number goes through Integer.Parse and is written unquoted, so "013"
            ' becomes HCD=13. Text that is not a number throws here, before the Try, so that error
            ' carries no "FDNUOS01 " prefix.
            sql &= " where " & " tb1.NENDO between '" & If(g開始年度, "").Replace("'", "''") & "' and '" & If(g終了年度, "").Replace("'", "''") & "' and " & "  EXISTS(SELECT " & " HCD " & " FROM " & " 保険者マスタ " & " WHERE " & " HCD " & " =  " & " tb1.HCD)  " & " and " & "  tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & " and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        ' The prefecture filter is appended after either WHERE branch and is parsed the same way,
        ' so "01" becomes TCD=1.
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            sql &= " and " & " tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " "
        End If

        ' Only the final assignment after the Try sets True. Every exception is rethrown, so a
        ' call that returns normally yields True, whether or not any rows were found.
        FDNUOS01 = False

        Try

            ' When the query finds no rows, nothing is appended and DCNT is left unchanged.
            dr = db.ExecuteSql2(sql, -1)

            If dr.HasRows = True Then

                Dim wymd As Date

                ' The loop runs while Read returns True and stops after the last row.
                Do Until dr.Read <> True

                    ' NENDO is converted to Date here through late binding. It is used only for
                    ' the year key at the end of the loop.
                    wymd = dr("tb1_NENDO")

                    '// レコード設定
                    DCNT += 1

                    ' DCNT is not reset by this method, so each row is appended after whatever
                    ' earlier calls stored. It is incremented before use, so with DCNT at 0 on
                    ' entry the first row lands at index 1, and each array's upper bound becomes
                    ' that index.
                    ReDim Preserve ary(DCNT)

                    ' All six key arrays are resized together so they keep the same bounds as ary.
                    ' keys0 is resized but not assigned in this method.
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' Header blocks follow in order: two characters taken at offset 5 of the
                    ' GetWarekiYM text, then "0000", the prefecture code as 2 digits, the insurer
                    ' code as 3 digits, "U ", "01", "2", today's date as yyMMdd, and "0000".
                    wstr = ""

                    '//　データ区分No　２
                    wstr &= GetWarekiYM(Date.Parse(dr("tb1_NENDO"))). _
                        Substring(5, 2)

                    ' Fixed padding. The prefecture and insurer codes are parsed and re-padded, so
                    ' a TCD of 1 prints as "01" and an HCD of 13 prints as "013".
                    wstr &= "0000"
                    '//　都道府県コード　01-47　2
                    wstr &= Integer.Parse(dr("tb1_TCD")).ToString("00")
                    '//　保険者コード　3
                    wstr &= Integer.Parse(dr("tb1_HCD")).ToString("000")
                    '//　種　別 1U 2
                    wstr &= "U "
                    '//　様式番号 01 2
                    wstr &= "01"
                    '//　電算処理用文字コード 2
                    wstr &= "2"
                    '//　レコード作成日 6
                    wstr &= Date.Today.ToString("yyMMdd")
                    '//　訂正報区分  4
                    wstr &= "0000"

                    '// 基本情報レコード –資格区分 11
                    wstr &= If(dr("tb1_HCD") >= "001" And dr("tb1_HCD") <= "887",
                        Refer("保険者マスタ", "DIV",
                              "TCD=" & dr("tb1_TCD") & " AND " &
                              "HCD" & "=" & dr("tb1_HCD")), " ")

                    '//　４第42条の１の被保険者数
                    wstr &= "             "

                    '//　４第42条の１の被扶養者数
                    wstr &= "             "

                    '//　予 備 2
                    wstr &= "        "

                    '//　第４表欄別集計　1‐加入者数 1 12
                    wstr &= If(dr("tb1_U_1") >= 0, "0", "-") &
                        Math.Abs(Decimal.Parse(dr("tb1_U_1"))).ToString("000000000000")
                    '//　　　　　　　　　2‐加入者の給　与　（千円未満四捨五入） 12
                    wstr &= If(dr("tb1_U_2") >= 0, "0", "-") &
                        Math.Abs(Decimal.Parse(dr("tb1_U_2"))).ToString("000000000000")
                    '//　　　　　　　　　3‐加入者の標準報酬月額（千円未満 12
                    wstr &= If(dr("tb1_U_3") >= 0, "0", "-") &
                        Math.Abs(Decimal.Parse(dr("tb1_U_3"))).ToString("000000000000")
                    '//　　　　　　　　　4‐加入者の標準賞与額　（千円未満 12
                    wstr &= If(dr("tb1_U_4") >= 0, "0", "-") &
                        Math.Abs(Decimal.Parse(dr("tb1_U_4"))).ToString("000000000000")
                    '//　　　　　　　　　5‐加入者の年間標準報酬額　（千円 12
                    wstr &= If(dr("tb1_U_5") >= 0, "0", "-") &
                        Math.Abs(Decimal.Parse(dr("tb1_U_5"))).ToString("000000000000")
                    '//　　　　　　　　　6‐給付割合等を第42条で併用し 12
                    wstr &= "0000000000000"
                    '//　　　　　　　　　7 各月別短期被保険者数 12
                    wstr &= "0000000000000"
                    '//　　　　　　　　　8 各月別短期資格取得者数 12
                    wstr &= "0000000000000"
                    '//　　　　　　　　　9 各月別短期資格喪失者数 12
                    wstr &= "0000000000000"
                    '//　　　　　　　　　10 各月別短期転入者数 12
                    wstr &= "0000000000000"
                    '//　　　　　　　　　11 各月別短期転入者数 12
                    wstr &= "0000000000000"
                    '//　　　　　　　　　12 各月別短期被保険者延月数 12
                    wstr &= "0000000000000"
                    '//　　　　　　　　　13 各月別短期妊産婦数 12
                    wstr &= "0000000000000"
                    '//　　　　　　　　　14 各月別短期傷病手当金延日数 12
                    wstr &= "0000000000000"
                    '//　　　　　　　　　15 各月別短期傷病手当金延日数 12
                    wstr &= "0000000000000"

                    ' The key arrays hold, at the record's index, the Gregorian year of NENDO, the
                    ' fixed kind "7U0", the 2-digit prefecture, the 3-digit insurer and the form
                    ' number.
                    keys1(DCNT) = wymd.ToString("yyyy")
                    keys2(DCNT) = "7U0"
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Integer.Parse(dr("tb1_HCD")).ToString("000")
                    keys5(DCNT) = "01"

                    ' The record is stored only after every field has been built, so a row that
                    ' throws partway leaves ary at that index unset, although the arrays have
                    ' already grown.
                    ary(DCNT) = wstr

                Loop

            End If

        Catch ex As Exception
            ' The error is rethrown with the method name prefixed and the original exception kept
            ' as the inner exception; the Finally block still runs.
            Throw New Exception("FDNUOS01 " & ex.Message, ex)
        Finally
            ' The reader is null only if ExecuteSql2 threw before returning one.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        ' This line is reached only when no exception occurred, including the case where no rows
        ' were found.
        FDNUOS01 = True

    End Function

    ''' <summary>
    ''' 別表Uデータ作成年
    ''' </summary>
    ''' <param name="g開始年度"></param>
    ''' <param name="g終了年度"></param>
    ''' <param name="gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ"></param>
    ''' <param name="gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FDNUOS02(g開始年度 As String,
                           g終了年度 As String,
                           gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                           gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) _
                           As Boolean

        ' This method follows the same flow as FDNUOS01 and appends to the same DCNT, ary and key
        ' arrays, but reads a different set of U columns.
        Dim dr As System.Data.Odbc.OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim wstr As String = ""

        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"

        ' U_21 and U_26 to U_30 fill blocks 6 and 11 to 15 of the fifteen numeric blocks; every
        ' other block is written as zeros.
        sql &= ",tb1.U_21 as tb1_U_21"
        sql &= ",tb1.U_26 as tb1_U_26"
        sql &= ",tb1.U_27 as tb1_U_27"
        sql &= ",tb1.U_28 as tb1_U_28"
        sql &= ",tb1.U_29 as tb1_U_29"
        sql &= ",tb1.U_30 as tb1_U_30"

        sql &= " from 別表U年 as tb1 "
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql &= " where " & " tb1.NENDO between '" & If(g開始年度, "").Replace("'", "''") & "' and '" & If(g終了年度, "").Replace("'", "''") & "' and " & "  EXISTS(SELECT " & " HCD " & " FROM " & " 保険者マスタ " & " WHERE " & " HCD " & " =  " & " tb1.HCD) and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            sql &= " where " & " tb1.NENDO between '" & If(g開始年度, "").Replace("'", "''") & "' and '" & If(g終了年度, "").Replace("'", "''") & "' and " & "  EXISTS(SELECT " & " HCD " & " FROM " & " 保険者マスタ " & " WHERE " & " HCD " & " =  " & " tb1.HCD)  " & " and " & "  tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & " and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            ' Val returns a number instead of throwing, so "13" gives TCD=13, while text that is
            ' not a number gives TCD=0 and matches no prefecture 0 row.
            sql &= " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        ' As in FDNUOS01, any failure is rethrown rather than returned, so False is never the
        ' result of a normal return.
        FDNUOS02 = False

        Try

            dr = db.ExecuteSql2(sql, -1)

            If dr.HasRows = True Then

                Dim wymd As Date

                Do Until dr.Read <> True

                    ' The year key is taken from this Date, and the header's era year is derived
                    ' from the same NENDO value.
                    wymd = dr("tb1_NENDO")

                    '// レコード設定
                    DCNT += 1

                    ReDim Preserve ary(DCNT)

                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    wstr = ""

                    '//　データ区分No　２
                    wstr &= GetWarekiYM(Date.Parse(dr("tb1_NENDO"))). _
                        Substring(5, 2)

                    ' The header matches FDNUOS01 except that the form number written below is
                    ' "02".
                    wstr &= "0000"
                    '//　都道府県コード　01-47　2
                    wstr &= Integer.Parse(dr("tb1_TCD")).ToString("00")
                    '//　保険者コード　3
                    wstr &= Integer.Parse(dr("tb1_HCD")).ToString("000")
                    '//　種　別 1U 2
                    wstr &= "U "
                    '//　様式番号 00　3
                    wstr &= "02"
                    '//　電算処理用文字コード 1
                    wstr &= "2"
                    '//　レコード作成日 6
                    wstr &= Date.Today.ToString("yyMMdd")
                    '//　訂正報区分  4
                    wstr &= "0000"

                    '// 基本情報レコード –資格区分　11
                    wstr &= If(dr("tb1_HCD") >= "001" And dr("tb1_HCD") <= "887",
                        Refer("保険者マスタ", "DIV",
                              "TCD=" & dr("tb1_TCD") & " AND " &
                              "HCD" & "=" & dr("tb1_HCD")), " ")

                    '//　２第42条の１の被保険者数
                    wstr &= "             "

                    '//　２第42条の１の被扶養者数
                    wstr &= "             "

                    '//　予 備 2
                    wstr &= "        "

                    ' Numeric blocks 1 to 5 are zero in this form. Each filler is thirteen
                    ' characters, the same width as a signed value block.
                    wstr &= "0000000000000"
                    wstr &= "0000000000000"
                    wstr &= "0000000000000"
                    wstr &= "0000000000000"
                    wstr &= "0000000000000"

                    '//　第42条の1又は第42条の2の第2号イにおいて  12
                    wstr &= If(dr("tb1_U_21") >= 0, "0", "-") &
                        Math.Abs(Decimal.Parse(dr("tb1_U_21"))).ToString("000000000000")

                    ' Blocks 7 to 10 are zero-filled, so U_26 lands in block 11.
                    wstr &= "0000000000000"
                    wstr &= "0000000000000"
                    wstr &= "0000000000000"
                    wstr &= "0000000000000"

                    '20　第42条の2の第3項において準用する第34条　12
                    wstr &= If(dr("tb1_U_26") >= 0, "0", "-") &
                        Math.Abs(Decimal.Parse(dr("tb1_U_26"))).ToString("000000000000")

                    '21　被保険者の修学通知数　12
                    wstr &= If(dr("tb1_U_27") >= 0, "0", "-") &
                        Math.Abs(Decimal.Parse(dr("tb1_U_27"))).ToString("000000000000")

                    '22　育児休業手当金の支給に係る延び日数（１日の　12
                    wstr &= If(dr("tb1_U_28") >= 0, "0", "-") &
                        Math.Abs(Decimal.Parse(dr("tb1_U_28"))).ToString("000000000000")

                    '23　育児休業手当金の支給に係る延び日数（半日未 12
                    wstr &= If(dr("tb1_U_29") >= 0, "0", "-") &
                        Math.Abs(Decimal.Parse(dr("tb1_U_29"))).ToString("000000000000")

                    '24　第42条の2第2項において準用する第123条第 12
                    wstr &= If(dr("tb1_U_30") >= 0, "0", "-") &
                        Math.Abs(Decimal.Parse(dr("tb1_U_30"))).ToString("000000000000")

                    ' The keys match FDNUOS01 except keys5. With "01" and "02" a caller can tell
                    ' the two record kinds apart for the same year, prefecture and insurer.
                    keys1(DCNT) = wymd.ToString("yyyy")
                    keys2(DCNT) = "7U0"
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Integer.Parse(dr("tb1_HCD")).ToString("000")
                    keys5(DCNT) = "02"

                    ary(DCNT) = wstr

                Loop

            End If

        Catch ex As Exception
            ' The method-name prefix shows which of the two builders failed when both run in
            ' sequence.
            Throw New Exception("FDNUOS02 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        ' Both builders together leave every appended record at an equal width as long as each
        ' value fits in twelve digits.
        FDNUOS02 = True

    End Function

End Class
End Namespace
