' Two methods read the 別表M年 table for a range of years and turn each row into a fixed-width text
' record, which they append to arrays shared across the class. The query can be narrowed to one
' insurer number and one prefecture number. FDNMOS03 builds record number 03 from the fifteen
' amount columns M_31 to M_45. FDNMOS04 builds record number 04 from M_46 and pads it with
' fourteen zero fields, so both records have the same length. Both methods advance the shared
' counter DCNT and grow ary and keys0 to keys5 together, so calling them one after another adds
' records after the earlier ones instead of overwriting them.
Imports System.Data.Odbc
Imports KLTAN13.KlErrorLog

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

#Region "変数定義"

#End Region

#Region "レコード取得"

    ''' <summary>
    ''' Builds the SQL text, runs it through db.ExecuteSql2 and appends one record per row. It
    ''' returns True once the reader is used up, and True also when no rows match. Any failure is
    ''' thrown again, so a caller never receives False.
    ''' </summary>
    Public Function FDNMOS03(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim dr As OdbcDataReader = Nothing
        Dim sql As String = ""             'SQL
        Dim strary As String = ""          '退避用文字列

        '**********************************************************************************
        '１）必要な項目をピックアップする対象レコードを指定するSQL文を
        '　  生成する。
        sql = "select "
        ' Each column gets a tb1_ alias, and the row-reading code below looks the values up by
        ' these alias names, so the two must stay in step.
        sql += " tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.M_31 as tb1_M_31"
        sql += ",tb1.M_32 as tb1_M_32"

        sql += ",tb1.M_33 as tb1_M_33"
        sql += ",tb1.M_34 as tb1_M_34"
        sql += ",tb1.M_35 as tb1_M_35"
        sql += ",tb1.M_36 as tb1_M_36"
        sql += ",tb1.M_37 as tb1_M_37"
        sql += ",tb1.M_38 as tb1_M_38"
        sql += ",tb1.M_39 as tb1_M_39"
        sql += ",tb1.M_40 as tb1_M_40"
        sql += ",tb1.M_41 as tb1_M_41"
        sql += ",tb1.M_42 as tb1_M_42"
        sql += ",tb1.M_43 as tb1_M_43"
        sql += ",tb1.M_44 as tb1_M_44"
        sql += ",tb1.M_45 as tb1_M_45"
        sql += " from 別表M年 as tb1 "
        '**********************************************************************************
        '保険者番号指定あり
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' With no insurer number, every insurer that exists in 保険者マスタ is included except codes
            ' 901 to 914. Quotes in the year bounds are doubled so they stay inside the SQL string
            ' literals.
            sql += " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
                "and   EXISTS(SELECT  HCD  FROM  保険者マスタ  WHERE  HCD  =   tb1.HCD)" &
                " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' The insurer number is passed through Val and written without quotes, so "012"
            ' becomes 12 and text with no leading digits becomes 0.
            sql += " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
                "and   EXISTS(SELECT  HCD  FROM  保険者マスタ  WHERE  HCD  =   tb1.HCD) " &
                "  and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        ' The prefecture condition is added after either WHERE branch, so it narrows both the
        ' all-insurer and the single-insurer query. Val turns it into a number the same way.
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            sql += " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        '-----------------------------------------------------------------------
        '共通処理部
        FDNMOS03 = False
        ' The result was set to False just above, but every exception is thrown again, so that
        ' value is only replaced by True on the normal path.
        Try
            '２）SQL文を実行してデータリーダーを取得する。
            dr = db.ExecuteSql2(sql, -1)
            ' When the query returns no rows, nothing is appended and DCNT is left unchanged.
            If dr.HasRows = True Then

                Do While dr.Read

                    ' The year column is converted implicitly to a Date here, and only its
                    ' four-digit year is kept in keys1.
                    Dim w年月 As Date

                    '年月をDate型で取得
                    w年月 = dr("tb1_NENDO")

                    ' DCNT is raised before the arrays are resized, so the new record sits at
                    ' index DCNT. For example, if two earlier calls left DCNT at 5, this row is
                    ' stored at index 6.
                    DCNT += 1

                    ' ReDim Preserve keeps the entries from earlier rows and earlier calls.
                    ' Resizing all seven arrays every time keeps them the same length, so one
                    ' index means the same record in each.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    '１）レコード固有部分の編集
                    strary = ""
                    ' The year field is the two characters at zero-based offset 5 of GetWarekiYM's
                    ' result. That string must be at least seven characters long, otherwise
                    ' Substring throws.
                    strary &= GetWarekiYM(Date.Parse(dr("tb1_NENDO"))).Substring(5, 2) '年度
                    strary &= "0000"                                   '機関符号
                    ' The "00" format pads small numbers, so 4 becomes "04". A value of 100 or
                    ' more is written with all its digits, which makes the record longer.
                    strary &= Integer.Parse(dr("tb1_TCD")).ToString("00")       '都道府県番号
                    ' The insurer code is padded to three digits, so 7 becomes "007".
                    strary &= Integer.Parse(dr("tb1_HCD")).ToString("000")      '保険者番号
                    strary &= "M "                                     'レコード種別
                    strary &= "03"                                     'レコード番号
                    strary &= "2"                                      '作成区分
                    ' The creation date is the date the method runs, not a value from the table,
                    ' so running it again on another day gives a different record.
                    strary &= Date.Today.ToString("yyMMdd")            '作成年月日
                    strary &= "0000"                                   '空白

                    ' For codes compared between "001" and "887", the DIV column of the matching
                    ' 保険者マスタ row is fetched through Refer; other codes get a single space. Because
                    ' IIf evaluates both branches, Refer runs for every row.
                    strary &= IIf(dr("tb1_HCD") >= "001" And dr("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " and " & "HCD" & "=" & dr("tb1_HCD")), " ")            '集計対象球磨支庁

                    ' These three runs of spaces add 34 filler characters: 13, 13 and 8.
                    strary &= "             "                          '余白
                    strary &= "             "                          '余白
                    strary &= "        "                               '空白

                    'ピックアップした各項目をCSV形式にて配列に格納する。
                    '２）レコード種別固有部分の編集
                    strary &= IIf(dr("tb1_M_31") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_M_31"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_M_31"))).ToString("000000000000"))    '事業項目１
                    ' The remaining amount columns use the same 13-character sign-and-digits
                    ' encoding, in column order.
                    strary &= IIf(dr("tb1_M_32") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_M_32"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_M_32"))).ToString("000000000000"))    '事業項目2

                    strary &= IIf(dr("tb1_M_33") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_M_33"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_M_33"))).ToString("000000000000"))    '事業項目3
                    strary &= IIf(dr("tb1_M_34") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_M_34"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_M_34"))).ToString("000000000000"))    '事業項目4
                    strary &= IIf(dr("tb1_M_35") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_M_35"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_M_35"))).ToString("000000000000"))    '事業項目5
                    strary &= IIf(dr("tb1_M_36") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_M_36"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_M_36"))).ToString("000000000000"))    '事業項目6
                    strary &= IIf(dr("tb1_M_37") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_M_37"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_M_37"))).ToString("000000000000"))    '事業項目7
                    strary &= IIf(dr("tb1_M_38") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_M_38"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_M_38"))).ToString("000000000000"))    '事業項目8
                    strary &= IIf(dr("tb1_M_39") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_M_39"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_M_39"))).ToString("000000000000"))    '事業項目9
                    strary &= IIf(dr("tb1_M_40") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_M_40"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_M_40"))).ToString("000000000000"))    '事業項目10
                    strary &= IIf(dr("tb1_M_41") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_M_41"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_M_41"))).ToString("000000000000"))    '事業項目11
                    strary &= IIf(dr("tb1_M_42") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_M_42"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_M_42"))).ToString("000000000000"))    '事業項目12
                    strary &= IIf(dr("tb1_M_43") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_M_43"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_M_43"))).ToString("000000000000"))    '事業項目13
                    strary &= IIf(dr("tb1_M_44") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_M_44"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_M_44"))).ToString("000000000000"))    '事業項目14
                    strary &= IIf(dr("tb1_M_45") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_M_45"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_M_45"))).ToString("000000000000"))    '事業項目15

                    'キー項目格納 CSV（１）年度
                    keys1(DCNT) = w年月.ToString("yyyy")
                    'キー項目格納 CSV（２）表番号
                    keys2(DCNT) = "6M0"
                    'キー項目格納 CSV（１２）都道府県番号
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00")
                    'キー項目格納 CSV（１６）保険者番号
                    keys4(DCNT) = Integer.Parse(dr("tb1_HCD")).ToString("000")

                    ' keys5 holds the same record number that was written into the record body
                    ' above.
                    keys5(DCNT) = "03"

                    ' The finished record is stored at the same index as its key entries.
                    ary(DCNT) = strary
                Loop
            End If
        Catch ex As Exception
            ' The method name is added to the front of the message, and the original exception is
            ' kept as the inner exception.
            Throw New Exception("FDNMOS03 " & ex.Message, ex)
        Finally
            '３）データリーダーをクローズ
            If dr IsNot Nothing Then
                ' Because this runs in Finally, the reader is disposed whether the loop finishes
                ' or throws.
                dr.Dispose()
            End If
        End Try

        '-----------------------------------------------------------------------
        FDNMOS03 = True

    End Function

    '===============================================================================

    Public Function FDNMOS04(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim dr As OdbcDataReader = Nothing
        Dim sql As String = ""             'SQL
        Dim strary As String = ""          '退避用文字列

        '**********************************************************************************
        '１）必要な項目をピックアップする対象レコードを指定するSQL文を
        '　  生成する。
        sql = "select "
        ' Only the M_46 amount is selected. The rest of this record's amount area is filled with
        ' constants further down.
        sql += " tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.M_46 as tb1_M_46"

        sql += " from 別表M年 as tb1 "
        '**********************************************************************************
        '保険者番号指定あり
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' The filters are the same as in FDNMOS03, so for the same arguments both methods
            ' choose the same set of rows.
            sql += " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
                "and   EXISTS(SELECT  HCD  FROM  保険者マスタ  WHERE  HCD  =   tb1.HCD)" &
                " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            sql += " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
                "and   EXISTS(SELECT  HCD  FROM  保険者マスタ  WHERE  HCD  =   tb1.HCD) " &
                "  and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            sql += " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        '-----------------------------------------------------------------------
        '共通処理部
        FDNMOS04 = False
        Try
            '２）SQL文を実行してデータリーダーを取得する。
            dr = db.ExecuteSql2(sql, -1)
            ' When no rows are returned, nothing is appended and DCNT is left unchanged.
            If dr.HasRows = True Then

                Do While dr.Read

                    Dim w年月 As Date

                    '年月をDate型で取得
                    w年月 = dr("tb1_NENDO")

                    ' This increases the same shared counter as FDNMOS03, so records 04 are added
                    ' after any records 03 already stored.
                    DCNT += 1

                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    '１）レコード固有部分の編集
                    strary = ""
                    ' The header fields are built the same way as in FDNMOS03, apart from the
                    ' record number "04".
                    strary &= GetWarekiYM(Date.Parse(dr("tb1_NENDO"))).Substring(5, 2) '年度
                    strary &= "0000"                                   '機関符号
                    strary &= Integer.Parse(dr("tb1_TCD")).ToString("00")       '都道府県番号
                    strary &= Integer.Parse(dr("tb1_HCD")).ToString("000")      '保険者番号
                    strary &= "M "                                     'レコード種別
                    strary &= "04"                                     'レコード番号
                    strary &= "2"                                      '作成区分
                    strary &= Date.Today.ToString("yyMMdd")            '作成年月日
                    strary &= "0000"                                   '空白
                    ' If, unlike IIf, evaluates only the branch it picks, so here Refer is called
                    ' only for codes in the "001" to "887" range.
                    strary &= If(dr("tb1_HCD") >= "001" And dr("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " and " & "HCD" & "=" & dr("tb1_HCD")), " ")
                    strary &= "             "                          '余白
                    strary &= "             "                          '余白
                    strary &= "        "                               '空白

                    'ピックアップした各項目をCSV形式にて配列に格納する。

                    '２）レコード種別固有部分の編集
                    strary &= If(dr("tb1_M_46") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_M_46"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_M_46"))).ToString("000000000000"))    '合計額
                    ' These fourteen zero fields of 13 characters each bring the amount area up to
                    ' fifteen fields, the same length as a record 03.
                    strary &= "0000000000000"
                    strary &= "0000000000000"
                    strary &= "0000000000000"
                    strary &= "0000000000000"
                    strary &= "0000000000000"
                    strary &= "0000000000000"
                    strary &= "0000000000000"
                    strary &= "0000000000000"
                    strary &= "0000000000000"
                    strary &= "0000000000000"
                    strary &= "0000000000000"
                    strary &= "0000000000000"
                    strary &= "0000000000000"
                    strary &= "0000000000000"

                    'キー項目格納 CSV（１）年度
                    keys1(DCNT) = w年月.ToString("yyyy")
                    'キー項目格納 CSV（２）表番号
                    keys2(DCNT) = "6M0"
                    'キー項目格納 CSV（１２）都道府県番号
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00")
                    'キー項目格納 CSV（１６）保険者番号
                    keys4(DCNT) = Integer.Parse(dr("tb1_HCD")).ToString("000")

                    ' The record number here is "04", which tells these keys apart from the ones
                    ' stored by FDNMOS03.
                    keys5(DCNT) = "04"

                    ' The record is stored at index DCNT, next to its keys.
                    ary(DCNT) = strary
                Loop
            End If
        Catch ex As Exception
            ' The method name is added to the front of the message, and the original exception is
            ' kept as the inner exception.
            Throw New Exception("FDNMOS04 " & ex.Message, ex)
        Finally
            '３）データリーダーをクローズ
            If dr IsNot Nothing Then
                ' The reader is closed here whether or not the loop failed.
                dr.Dispose()
            End If
        End Try

        '-----------------------------------------------------------------------
        FDNMOS04 = True

    End Function

#End Region

End Class

End Namespace
