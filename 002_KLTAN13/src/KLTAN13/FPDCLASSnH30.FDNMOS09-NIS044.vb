' Builds fixed-width output records and fills the shared 別表NS table for an insurer report, using a
' selected range of fiscal years. FDNMOS09 and FDNMOS10 query 別表M年 for each fiscal year,
' prefecture and insurer row and append one zero-filled record per row to ary, with sort keys in
' keys1 to keys5, all indexed by the shared counter DCNT. The two methods differ only in the form
' number they write. FDNNIS012 re-dimensions 別表NS and fills its base columns from the rows of the
' in-memory SRTWK buffer with type "01". FDNNIS022, FDNNIS033 and FDNNIS044 then add further
' amount columns from rows with types "02", "03" and "04", into rows found through
' HYOU_SEARCH_FPD2, so FDNNIS012 has to run first.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30


    '月別(別表M年)作成
    Public Function FDNMOS09(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim rsMIN10 As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim strwrk As String = ""

        ' Only year, prefecture code and insurer code are read; every amount in the record built
        ' below is a constant zero block.
        strSQL = "select "
        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += " from 別表M年 as tb1 "
        ' With no insurer given, every insurer in the year range is taken; otherwise the query is
        ' narrowed to one HCD.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Single quotes in the year bounds are doubled, so O'x becomes O''x inside the SQL
            ' literal. BETWEEN includes both ends. EXISTS keeps only HCDs present in 保険者マスタ, and
            ' HCD values 901 through 914 are always left out.
            strSQL = strSQL & " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' and   EXISTS(SELECT  HCD  FROM  保険者マスタ  WHERE  HCD  =   tb1.HCD) and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Val reads the leading number and drops the rest, so "12abc" becomes 12. The HCD is
            ' therefore compared without quotes or leading zeros.
            strSQL = strSQL & " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' and   EXISTS(SELECT  HCD  FROM  保険者マスタ  WHERE  HCD  =   tb1.HCD)   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        ' The prefecture filter is appended after either WHERE branch, so it is ANDed onto
        ' whichever one was built.
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            strSQL = strSQL & " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        ' Returns True only after the loop completes; any failure is rethrown below, so callers
        ' see either True or an exception.
        FDNMOS09 = False
        Try
            rsMIN10 = db.ExecuteSql2(strSQL, -1)
            If rsMIN10.HasRows Then
                While rsMIN10.Read()
                    ' The year column is converted to Date here for keys1, and parsed again with
                    ' Date.Parse for the era-year text.
                    Dim wrkNen As Date = rsMIN10("tb1_NENDO")

                    ' DCNT is shared with other builders and grows by one per row. All seven
                    ' arrays are resized together so one index refers to the same record in each,
                    ' and Preserve keeps the entries already added.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    strwrk = ""
                    ' Takes the two characters at index 5 of the GetWarekiYM text as the year
                    ' field, so that text must be at least seven characters long.
                    strwrk = strwrk & GetWarekiYM(Date.Parse(rsMIN10("tb1_NENDO"))).Substring(5, 2)                'カラム05~06  年度
                    strwrk = strwrk & "0000"                                                                            'カラム07~10  月次   
                    ' Zero-padded to two digits, so a TCD of "7" becomes "07". Integer.Parse
                    ' throws on an empty or non-numeric value, and that failure is wrapped below.
                    strwrk = strwrk & Integer.Parse(CStr(rsMIN10("tb1_TCD"))).ToString("00")                           'カラム11~12 都道府県番号  
                    ' Padded to three digits, so "5" becomes "005".
                    strwrk = strwrk & Integer.Parse(CStr(rsMIN10("tb1_HCD"))).ToString("000")                          'カラム13~15  保険者番号 
                    strwrk = strwrk & "M "                                                                              'カラム16~17 帳票指定
                    strwrk = strwrk & "09"                                                                              'カラム18~19 内分  別記様式第　　号
                    strwrk = strwrk & "2"                                                                               'カラム20MODE   更新状況  2:新規
                    ' The current date is written as six digits, two each for year, month and day,
                    ' so records built on the same day share this field.
                    strwrk = strwrk & Date.Today.ToString("yyMMdd")                                                     'カラム21~26 入力日付  
                    strwrk = strwrk & "0000"                                                                            'カラム27~30 入力時分秒  
                    ' Only HCDs from 001 to 887 look up DIV in 保険者マスタ by TCD and HCD. Any other
                    ' HCD gets a single space, so the record length after this field depends on
                    ' the branch taken and on the length of the DIV value.
                    strwrk = strwrk & If((rsMIN10("tb1_HCD") >= "001") And (rsMIN10("tb1_HCD") <= "887"), Refer("保険者マスタ", "DIV", "TCD=" & rsMIN10("tb1_TCD") & " and " & "HCD" & "=" & rsMIN10("tb1_HCD")), " ") 'カラム31~33 国保or後期or広連～区分 
                    ' The two date fields are left as 13 blanks each, followed by 8 blanks of
                    ' padding.
                    strwrk = strwrk & ("             ")                                                                'カラム34~46 記入年月日
                    strwrk = strwrk & ("             ")                                                                'カラム47~59 提出年月日
                    strwrk = strwrk & ("        ")                                                                      '空白分
                    ' Fifteen blocks of 13 zeros (195 characters) fill the amount area, so a new
                    ' record carries no figures.
                    strwrk = strwrk & ("0000000000000")
                    strwrk = strwrk & ("0000000000000")
                    strwrk = strwrk & ("0000000000000")
                    strwrk = strwrk & ("0000000000000")
                    strwrk = strwrk & ("0000000000000")
                    strwrk = strwrk & ("0000000000000")
                    strwrk = strwrk & ("0000000000000")
                    strwrk = strwrk & ("0000000000000")
                    strwrk = strwrk & ("0000000000000")
                    strwrk = strwrk & ("0000000000000")
                    strwrk = strwrk & ("0000000000000")
                    strwrk = strwrk & ("0000000000000")
                    strwrk = strwrk & ("0000000000000")
                    strwrk = strwrk & ("0000000000000")
                    strwrk = strwrk & ("0000000000000")

                    ' keys1 uses the four-digit Gregorian year, while the record itself carries
                    ' the two-character year from GetWarekiYM.
                    keys1(DCNT) = wrkNen.ToString("yyyy")
                    ' keys2 and keys5 are constants, which places every record from this method in
                    ' one key group, split by form number "09".
                    keys2(DCNT) = "6M0"
                    keys3(DCNT) = Integer.Parse(CStr(rsMIN10("tb1_TCD"))).ToString("00")                           'カラム11~12 都道府県番号  
                    keys4(DCNT) = Integer.Parse(CStr(rsMIN10("tb1_HCD"))).ToString("000")                          'カラム13~15  保険者番号 
                    keys5(DCNT) = "09"
                    ' The record is stored under the same DCNT index as its keys.
                    ary(DCNT) = strwrk
                End While
            End If
        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner exception.
            Throw New Exception("FDNMOS09 " & ex.Message, ex)
        Finally
            ' The reader is disposed in Finally, so it is released on both success and failure.
            If rsMIN10 IsNot Nothing Then rsMIN10.Dispose()
        End Try

        FDNMOS09 = True

    End Function

    '月別(別表M年)作成
    Public Function FDNMOS10(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' Works the same way as FDNMOS09, except that "10" is written to the record's form-number
        ' field and to keys5.
        Dim rsMIN10 As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim strwrk As String = ""

        strSQL = "select "
        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += " from 別表M年 as tb1 "
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSQL = strSQL & " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' and   EXISTS(SELECT  HCD  FROM  保険者マスタ  WHERE  HCD  =   tb1.HCD) and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            strSQL = strSQL & " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' and   EXISTS(SELECT  HCD  FROM  保険者マスタ  WHERE  HCD  =   tb1.HCD)   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            strSQL = strSQL & " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        FDNMOS10 = False
        Try
            rsMIN10 = db.ExecuteSql2(strSQL, -1)
            If rsMIN10.HasRows Then
                While rsMIN10.Read()
                    Dim wrkNen As Date = rsMIN10("tb1_NENDO")

                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    strwrk = ""
                    strwrk = strwrk & GetWarekiYM(Date.Parse(rsMIN10("tb1_NENDO"))).Substring(5, 2)                'カラム05~06  年度
                    strwrk = strwrk & "0000"                                                                            'カラム07~10  月次   
                    strwrk = strwrk & Integer.Parse(CStr(rsMIN10("tb1_TCD"))).ToString("00")                           'カラム11~12 都道府県番号  
                    strwrk = strwrk & Integer.Parse(CStr(rsMIN10("tb1_HCD"))).ToString("000")                          'カラム13~15  保険者番号 
                    strwrk = strwrk & "M "                                                                              'カラム16~17 帳票指定
                    ' This form number is the only record field that differs from FDNMOS09.
                    strwrk = strwrk & "10"                                                                              'カラム18~19 内分  別記様式第　　号
                    strwrk = strwrk & "2"                                                                               'カラム20MODE   更新状況  2:新規
                    strwrk = strwrk & Date.Today.ToString("yyMMdd")                                                     'カラム21~26 入力日付  
                    strwrk = strwrk & "0000"                                                                            'カラム27~30 入力時分秒  
                    strwrk = strwrk & If((rsMIN10("tb1_HCD") >= "001") And (rsMIN10("tb1_HCD") <= "887"), Refer("保険者マスタ", "DIV", "TCD=" & rsMIN10("tb1_TCD") & " and " & "HCD" & "=" & rsMIN10("tb1_HCD")), " ") 'カラム31~33 国保or後期or広連～区分 
                    strwrk = strwrk & ("             ")                                                                'カラム34~46 記入年月日
                    strwrk = strwrk & ("             ")                                                                'カラム47~59 提出年月日
                    strwrk = strwrk & ("        ")                                                                      '空白分
                    strwrk = strwrk & ("0000000000000")
                    strwrk = strwrk & ("0000000000000")
                    strwrk = strwrk & ("0000000000000")
                    strwrk = strwrk & ("0000000000000")
                    strwrk = strwrk & ("0000000000000")
                    strwrk = strwrk & ("0000000000000")
                    strwrk = strwrk & ("0000000000000")
                    strwrk = strwrk & ("0000000000000")
                    strwrk = strwrk & ("0000000000000")
                    strwrk = strwrk & ("0000000000000")
                    strwrk = strwrk & ("0000000000000")
                    strwrk = strwrk & ("0000000000000")
                    strwrk = strwrk & ("0000000000000")
                    strwrk = strwrk & ("0000000000000")
                    strwrk = strwrk & ("0000000000000")

                    keys1(DCNT) = wrkNen.ToString("yyyy")
                    keys2(DCNT) = "6M0"
                    keys3(DCNT) = Integer.Parse(CStr(rsMIN10("tb1_TCD"))).ToString("00")                           'カラム11~12 都道府県番号  
                    keys4(DCNT) = Integer.Parse(CStr(rsMIN10("tb1_HCD"))).ToString("000")                          'カラム13~15  保険者番号 
                    ' The keys5 value matches the form number written at columns 18~19, so sorting
                    ' by keys5 separates these records from those of FDNMOS09.
                    keys5(DCNT) = "10"
                    ary(DCNT) = strwrk
                End While
            End If
        Catch ex As Exception
            Throw New Exception("FDNMOS10 " & ex.Message, ex)
        Finally
            If rsMIN10 IsNot Nothing Then rsMIN10.Dispose()
        End Try

        FDNMOS10 = True

    End Function

    '月別（別表NS）
    Public Function FDNNIS012(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        ' Only SRTWK rows whose column 5 equals this type code contribute to the base rows.
        Dim strTKBN As String = "01"
        ' wkNISU is the next free row in 別表NS and goes up only when a row is written, so matching
        ' rows are packed at the top in SRTWK order.
        Dim wkNISU As Integer = 0
        Dim mxrec As Integer '最大レコード
        Dim yy As Integer
        Dim code As String

        ' ReDim without Preserve discards any earlier contents. It creates inBufCnt1+1 rows of 261
        ' columns (0 to 260), and because wkNISU rises at most once per SRTWK row, it never passes
        ' inBufCnt1.
        ReDim 別表NS(inBufCnt1, 260)

        FDNNIS012 = False

        Try
            ' The loop runs 0 To inBufCnt1 inclusive, so SRTWK must hold at least inBufCnt1+1
            ' rows.
            mxrec = inBufCnt1

            For yy = 0 To mxrec

                code = SRTWK(yy, 4)

                ' Accepts the code "N " (with trailing space) and N2 to N5. Other report codes in
                ' SRTWK are skipped.
                If code = "N " Or code = "N2" Or code = "N3" Or code = "N4" Or code = "N5" Then
                    If strTKBN = SRTWK(yy, 5) Then
                        ' DSPFLG gets the whole buffer and the row index, and rows for which it
                        ' returns False are skipped.
                        If DSPFLG(SRTWK, yy) Then
                            ' Both sides are formatted as yyyyMMdd, a fixed-width zero-padded
                            ' string, so string comparison follows date order and the range
                            ' includes both ends. Parse throws on an unparsable date, and that
                            ' failure is wrapped below.
                            If Not (System.DateTime.Parse(SRTWK(yy, 29)).ToString("yyyyMMdd") < System.DateTime.Parse(g開始年度).ToString("yyyyMMdd") Or System.DateTime.Parse(SRTWK(yy, 29)).ToString("yyyyMMdd") > System.DateTime.Parse(g終了年度).ToString("yyyyMMdd")) Then

                                ' Column 29 is converted to Date again for the year used in the
                                ' composite key in column 6.
                                Dim dtDate As Date = SRTWK(yy, 29)

                                Dim hihou As String = "000000"

                                別表NS(wkNISU, 0) = SRTWK(yy, 29)
                                別表NS(wkNISU, 1) = ""
                                別表NS(wkNISU, 2) = Integer.Parse(SRTWK(yy, 2)).ToString("00") '# TCD
                                別表NS(wkNISU, 3) = Integer.Parse(SRTWK(yy, 3)).ToString("000") '# HCD
                                別表NS(wkNISU, 4) = "00"
                                別表NS(wkNISU, 5) = If(SRTWK(yy, 4) = "N2", 2, If(SRTWK(yy, 4) = "N3", 3, If(SRTWK(yy, 4) = "N4", 4, If(SRTWK(yy, 4) = "N5", 5, 0))))
                                別表NS(wkNISU, 145) = "0"
                                別表NS(wkNISU, 6) = dtDate.ToString("yyyy") & hihou & SRTWK(yy, 2) & SRTWK(yy, 3) & "00"

                                別表NS(wkNISU, 8) = Long.Parse(SRTWK(yy, 13)).ToString("000000000000")
                                別表NS(wkNISU, 9) = Long.Parse(SRTWK(yy, 14)).ToString("000000000000")
                                別表NS(wkNISU, 10) = Long.Parse(SRTWK(yy, 15)).ToString("000000000000")
                                別表NS(wkNISU, 11) = Long.Parse(SRTWK(yy, 16)).ToString("000000000000")

                                別表NS(wkNISU, 18) = Long.Parse(SRTWK(yy, 17)).ToString("000000000000")
                                別表NS(wkNISU, 19) = Long.Parse(SRTWK(yy, 18)).ToString("000000000000")
                                別表NS(wkNISU, 20) = Long.Parse(SRTWK(yy, 19)).ToString("000000000000")
                                別表NS(wkNISU, 21) = Long.Parse(SRTWK(yy, 20)).ToString("000000000000")

                                別表NS(wkNISU, 28) = Long.Parse(SRTWK(yy, 21)).ToString("000000000000")
                                別表NS(wkNISU, 29) = Long.Parse(SRTWK(yy, 22)).ToString("000000000000")
                                別表NS(wkNISU, 30) = Long.Parse(SRTWK(yy, 23)).ToString("000000000000")
                                別表NS(wkNISU, 31) = Long.Parse(SRTWK(yy, 24)).ToString("000000000000")

                                別表NS(wkNISU, 38) = Long.Parse(SRTWK(yy, 25)).ToString("000000000000")
                                別表NS(wkNISU, 39) = Long.Parse(SRTWK(yy, 26)).ToString("000000000000")
                                別表NS(wkNISU, 40) = Long.Parse(SRTWK(yy, 27)).ToString("000000000000")

                                ' Only rows that pass every filter advance wkNISU. Rows left
                                ' unfilled keep the default values from the ReDim.
                                wkNISU = wkNISU + 1
                            End If
                        End If
                    End If
                End If
            Next

        Catch ex As Exception
            ' Any parse failure stops the whole pass; rows already written to 別表NS stay in place.
            Throw New Exception("FDNNIS012 " & ex.Message, ex)
        End Try

        ' As in the other builders, False is never returned, because failures are rethrown.
        FDNNIS012 = True
    End Function


    '国保実質給付分以後追加処理 '2016/10/24
    '国保実質給付(非貧困)
    Public Function FDNNIS022(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        ' Same filters as FDNNIS012, but only rows with type "02" are used, and their amounts go
        ' into existing rows instead of new ones.
        Dim strTKBN As String = "02"
        Dim wkNISU As Integer = 0
        Dim mxrec As Integer '最大レコード
        Dim yy As Integer
        Dim code As String
        Dim secondary(4) As String '2008/2/1拡張分

        FDNNIS022 = False

        Try
            mxrec = inBufCnt1

            ' These column names are passed to HYOU_SEARCH_FPD2 as the key used to match an SRTWK
            ' row to a 別表NS row. The array literal replaces the five-element array declared above.
            secondary = {"NENDO", "TUKI", "TCD", "HCD", "区分"}

            For yy = 0 To mxrec

                code = SRTWK(yy, 4)

                If code = "N " Or code = "N2" Or code = "N3" Or code = "N4" Or code = "N5" Then
                    If strTKBN = SRTWK(yy, 5) Then
                        If DSPFLG(SRTWK, yy) Then
                            If Not (System.DateTime.Parse(SRTWK(yy, 29)).ToString("yyyyMMdd") < System.DateTime.Parse(g開始年度).ToString("yyyyMMdd") Or System.DateTime.Parse(SRTWK(yy, 29)).ToString("yyyyMMdd") > System.DateTime.Parse(g終了年度).ToString("yyyyMMdd")) Then

                                ' wkNISU is taken from the search result for each row instead of
                                ' being counted, so several SRTWK rows can write into the same
                                ' 別表NS row. Because FDNNIS012 re-dimensions 別表NS, calling it after
                                ' this method would erase these columns.
                                wkNISU = HYOU_SEARCH_FPD2("SRTWK", yy, "別表NS", secondary)

                                別表NS(wkNISU, 41) = Long.Parse(SRTWK(yy, 13)).ToString("000000000000")
                                別表NS(wkNISU, 48) = Long.Parse(SRTWK(yy, 14)).ToString("000000000000")
                                別表NS(wkNISU, 49) = Long.Parse(SRTWK(yy, 15)).ToString("000000000000")
                                別表NS(wkNISU, 50) = Long.Parse(SRTWK(yy, 16)).ToString("000000000000")

                                別表NS(wkNISU, 51) = Long.Parse(SRTWK(yy, 17)).ToString("000000000000")
                                別表NS(wkNISU, 108) = Long.Parse(SRTWK(yy, 18)).ToString("000000000000")
                                別表NS(wkNISU, 109) = Long.Parse(SRTWK(yy, 19)).ToString("000000000000")
                                別表NS(wkNISU, 110) = Long.Parse(SRTWK(yy, 20)).ToString("000000000000")
                                別表NS(wkNISU, 111) = Long.Parse(SRTWK(yy, 21)).ToString("000000000000")

                                別表NS(wkNISU, 58) = Long.Parse(SRTWK(yy, 22)).ToString("000000000000")
                                別表NS(wkNISU, 59) = Long.Parse(SRTWK(yy, 23)).ToString("000000000000")
                                別表NS(wkNISU, 60) = Long.Parse(SRTWK(yy, 24)).ToString("000000000000")
                                別表NS(wkNISU, 61) = Long.Parse(SRTWK(yy, 25)).ToString("000000000000")

                                別表NS(wkNISU, 68) = Long.Parse(SRTWK(yy, 26)).ToString("000000000000")
                                別表NS(wkNISU, 69) = Long.Parse(SRTWK(yy, 27)).ToString("000000000000")

                            End If
                        End If
                    End If
                End If
            Next

        Catch ex As Exception
            ' The method name is prefixed as in the other builders, and the original exception is
            ' kept as the inner exception.
            Throw New Exception("FDNNIS022 " & ex.Message, ex)
        End Try

        FDNNIS022 = True
    End Function


    '国保実質給付(貧困)
    Public Function FDNNIS033(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        ' Only type "03" rows are used. Their amounts go to columns 70–71, 88–91 and 122–126 of
        ' the matched row.
        Dim strTKBN As String = "03"
        Dim wkNISU As Integer = 0
        Dim mxrec As Integer '最大レコード
        Dim yy As Integer
        Dim code As String
        Dim secondary(4) As String '2008/2/1拡張分

        FDNNIS033 = False

        Try
            mxrec = inBufCnt1

            secondary = {"NENDO", "TUKI", "TCD", "HCD", "区分"}

            For yy = 0 To mxrec

                code = SRTWK(yy, 4)

                If code = "N " Or code = "N2" Or code = "N3" Or code = "N4" Or code = "N5" Then
                    If strTKBN = SRTWK(yy, 5) Then
                        If DSPFLG(SRTWK, yy) Then
                            If Not (System.DateTime.Parse(SRTWK(yy, 29)).ToString("yyyyMMdd") < System.DateTime.Parse(g開始年度).ToString("yyyyMMdd") Or System.DateTime.Parse(SRTWK(yy, 29)).ToString("yyyyMMdd") > System.DateTime.Parse(g終了年度).ToString("yyyyMMdd")) Then

                                ' The row is located the same way as in FDNNIS022, so the same
                                ' order rule holds: FDNNIS012 must already have run.
                                wkNISU = HYOU_SEARCH_FPD2("SRTWK", yy, "別表NS", secondary)

                                別表NS(wkNISU, 70) = Long.Parse(SRTWK(yy, 13)).ToString("000000000000")
                                別表NS(wkNISU, 71) = Long.Parse(SRTWK(yy, 14)).ToString("000000000000")

                                別表NS(wkNISU, 88) = Long.Parse(SRTWK(yy, 19)).ToString("000000000000")
                                別表NS(wkNISU, 89) = Long.Parse(SRTWK(yy, 20)).ToString("000000000000")
                                '---------------------------------------------------------------------------追加-2016/08/22 --↓
                                別表NS(wkNISU, 90) = Long.Parse(SRTWK(yy, 21)).ToString("000000000000")
                                別表NS(wkNISU, 91) = Long.Parse(SRTWK(yy, 22)).ToString("000000000000")
                                '---------------------------------------------------------------------------追加-2016/08/22 --↑

                                '---------------------------------------------------------------------------追加-2016/08/22 --↓
                                別表NS(wkNISU, 122) = Long.Parse(SRTWK(yy, 23)).ToString("000000000000")
                                別表NS(wkNISU, 123) = Long.Parse(SRTWK(yy, 24)).ToString("000000000000")
                                '---------------------------------------------------------------------------追加-2016/08/22 --↑

                                '---------------------------------------------------------------------------追加-2016/08/22 --↓
                                別表NS(wkNISU, 124) = Long.Parse(SRTWK(yy, 25)).ToString("000000000000")
                                別表NS(wkNISU, 125) = Long.Parse(SRTWK(yy, 26)).ToString("000000000000")
                                '---------------------------------------------------------------------------追加-2016/08/22 --↑

                                別表NS(wkNISU, 126) = Long.Parse(SRTWK(yy, 27)).ToString("000000000000")

                            End If
                        End If
                    End If
                End If
            Next

        Catch ex As Exception
            ' Exceptions are wrapped with this method's name.
            Throw New Exception("FDNNIS033 " & ex.Message, ex)
        End Try

        FDNNIS033 = True
    End Function


    '国保療養（調整分）
    Public Function FDNNIS044(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        ' Only type "04" rows are used. Their amounts fill columns 112–117 and 127–129, leaving
        ' the columns written by the other methods untouched.
        Dim strTKBN As String = "04"
        Dim wkNISU As Integer = 0
        Dim mxrec As Integer '最大レコード
        Dim yy As Integer
        Dim code As String
        Dim secondary(4) As String '2008/2/1拡張分

        FDNNIS044 = False

        Try
            mxrec = inBufCnt1

            secondary = {"NENDO", "TUKI", "TCD", "HCD", "区分"}

            For yy = 0 To mxrec

                code = SRTWK(yy, 4)

                If code = "N " Or code = "N2" Or code = "N3" Or code = "N4" Or code = "N5" Then
                    If strTKBN = SRTWK(yy, 5) Then
                        If DSPFLG(SRTWK, yy) Then
                            If Not (System.DateTime.Parse(SRTWK(yy, 29)).ToString("yyyyMMdd") < System.DateTime.Parse(g開始年度).ToString("yyyyMMdd") Or System.DateTime.Parse(SRTWK(yy, 29)).ToString("yyyyMMdd") > System.DateTime.Parse(g終了年度).ToString("yyyyMMdd")) Then

                                ' Located through HYOU_SEARCH_FPD2 with the same key names, so
                                ' rows of types "02" to "04" for the same key all write into one
                                ' 別表NS row.
                                wkNISU = HYOU_SEARCH_FPD2("SRTWK", yy, "別表NS", secondary)

                                別表NS(wkNISU, 127) = Long.Parse(SRTWK(yy, 13)).ToString("000000000000")
                                別表NS(wkNISU, 128) = Long.Parse(SRTWK(yy, 14)).ToString("000000000000")
                                別表NS(wkNISU, 129) = Long.Parse(SRTWK(yy, 15)).ToString("000000000000")

                                別表NS(wkNISU, 112) = Long.Parse(SRTWK(yy, 18)).ToString("000000000000")
                                別表NS(wkNISU, 113) = Long.Parse(SRTWK(yy, 19)).ToString("000000000000")
                                別表NS(wkNISU, 114) = Long.Parse(SRTWK(yy, 20)).ToString("000000000000")
                                別表NS(wkNISU, 115) = Long.Parse(SRTWK(yy, 21)).ToString("000000000000")

                                別表NS(wkNISU, 116) = Long.Parse(SRTWK(yy, 22)).ToString("000000000000")
                                別表NS(wkNISU, 117) = Long.Parse(SRTWK(yy, 23)).ToString("000000000000")

                            End If
                        End If
                    End If
                End If
            Next

        Catch ex As Exception
            Throw New Exception("FDNNIS044 " & ex.Message, ex)
        End Try

        ' Reached only when every selected row has been written without an exception.
        FDNNIS044 = True
    End Function


End Class

End Namespace
