' Turns rows of 別表U into fixed-width text records for two forms, 04 and 05, and appends each
' record with its sort keys to arrays shared across the class. Each function builds a query over
' an inclusive target-month range, runs it, and reads each row. The record for a row is a header
' of calendar fields, prefecture and insurer codes, form code, today's date and the insurer's DIV,
' followed by thirteen-character signed amount fields. DCNT is the shared row counter. Each
' appended row raises it first and then resizes ary and keys0 to keys5 to that index, so calls
' accumulate and records land in call order.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSg

#Region "変数定義"

    '# 共通配列

#End Region

    ''' <summary>
    ''' Builds form 04 records from columns 46 to 60. g開始年月 and g終了年月 bound TUKI inclusively through
    ''' SQL between. An empty prefecture or insurer argument means that code is not filtered.
    ''' </summary>
    Public Function FDGUOS04(ByVal g開始年月 As String, ByVal g終了年月 As String,
                             ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim myReader As OdbcDataReader = Nothing
        Dim SqlState As String = ""
        ' Holds one record at a time and is cleared at the start of each row.
        Dim sJY As String = "" '帳票年月

        'SQL文の設定
        SqlState = "select "
        SqlState &= " tb1.NENDO as tb1_NENDO"        '年度
        SqlState &= ",tb1.TUKI as tb1_TUKI"          '対象年月
        SqlState &= ",tb1.TCD as tb1_TCD"            '都道府県
        SqlState &= ",tb1.HCD as tb1_HCD"            '保険者
        SqlState &= ",tb1.U_46 as tb1_U_46"          '電子請求全件【男】（外）
        SqlState &= ",tb1.U_47 as tb1_U_47"          '電子請求全件【女】（外）
        SqlState &= ",tb1.U_48 as tb1_U_48"          '電子請求全件【計】（外）
        SqlState &= ",tb1.U_49 as tb1_U_49"          '電子請求中件【男】（国）
        SqlState &= ",tb1.U_50 as tb1_U_50"          '　　　　　　　【女】（国）
        SqlState &= ",tb1.U_51 as tb1_U_51"          '　　　　　　　【計】（国）
        SqlState &= ",tb1.U_55 as tb1_U_55"          '　　　　　　　【男】（国以外）
        SqlState &= ",tb1.U_56 as tb1_U_56"          '　　　　　　　【女】（国以外）
        SqlState &= ",tb1.U_60 as tb1_U_60"          '　　　　　　　【計】（国以外）
        SqlState &= " from 別表U as tb1 "
        ' Both branches keep only rows whose HCD exists in 保険者マスタ and drop codes 901 through 914.
        ' Single quotes in the month bounds are doubled so they stay inside the SQL literals.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SqlState &= " where " _
                 & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' and " _
                 & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) " _
                 & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' The insurer argument goes in unquoted after Val, so "012" becomes 12 and text with
            ' no leading digits becomes 0.
            SqlState &= " where " _
                 & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' and " _
                 & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) " _
                 & "   and" _
                 & "   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) _
                 & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        ' Added after either branch, so the prefecture filter combines with the insurer filter;
        ' Val converts it the same way.
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            SqlState &= " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        FDGUOS04 = False

        ' Any failure, including an unparsable date or number in a row, is rethrown below. Rows
        ' appended before the failure stay in the arrays, and DCNT keeps their count.
        Try

            'SQL文の実行
            myReader = CType(db.ExecuteSql2(SqlState), OdbcDataReader)

            ' With no rows nothing is appended, and the function still returns True.
            If myReader.HasRows Then
                '読込んだデータの処理
                While myReader.Read()
                    ''対象年月
                    Dim MAXaTUKI As Date = CType(myReader.Item("tb1_TUKI"), Date)
                    ''年度
                    Dim tb1_NENDO As Date = CType(myReader.Item("tb1_NENDO"), Date)

                    ' DCNT is raised before use, so the new row sits at index DCNT and ReDim
                    ' Preserve keeps every earlier slot. If DCNT is 0 before the first call, these
                    ' functions never fill index 0.
                    DCNT = DCNT + 1
                    ' All seven arrays are resized together, so that ary(i) and keys0(i) through
                    ' keys5(i) belong to the same record.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' The record starts with two characters of the year's GetWarekiYM text and
                    ' four of the month's, both cut from position 5.
                    sJY = ""
                    '帳票年月
                    sJY &= GetWarekiYM(Date.Parse(myReader("tb1_NENDO"))).Substring(5, 2)
                    ' The same target month also feeds the later serial-number field, through
                    ' HIdukeWA with -2 and "M", cut at the same position.
                    sJY &= GetWarekiYM(Date.Parse(myReader("tb1_TUKI"))).Substring(5, 4)
                    '交換情報識別番号
                    sJY &= Int32.Parse(myReader("tb1_TCD")).ToString("00")
                    ' Codes are parsed as integers and zero-padded, e.g. TCD 1 gives "01" and HCD
                    ' 5 gives "005". A code with more digits than the pattern keeps all its
                    ' digits.
                    sJY &= Int32.Parse(myReader("tb1_HCD")).ToString("000")
                    ' The form identifier is "U " with its trailing space, then "04", the same
                    ' value later stored in keys5.
                    sJY &= "U "
                    sJY &= "04"
                    '作成年月日
                    sJY &= "1"
                    ' Today's date as two-digit year, month and day, so the same query run on
                    ' another day yields a different record.
                    sJY &= Date.Today.ToString("yyMMdd")
                    ' 表頭-1 提出先一連番号
                    sJY &= GetWarekiYM(HIdukeWA(myReader("tb1_TUKI"), -2, "M")).Substring(5, 4)
                    ' 表頭-2 保険者番号
                    sJY &= If(myReader("tb1_HCD") >= "001" And myReader("tb1_HCD") <= "887",
                              Refer("保険者マスタ", "DIV", "TCD=" & myReader("tb1_TCD") _
                                     & " and " & "HCD" & "=" & myReader("tb1_HCD")),
                              " ")
                    ' 表頭-3/表頭-4　予備
                    sJY &= "             "
                    ' Before these blanks, the insurer field holds the DIV that Refer reads from
                    ' 保険者マスタ by TCD and HCD. This happens only when HCD compares between "001" and
                    ' "887"; otherwise the field is a single space. The blank reserve runs keep
                    ' the amount section at a fixed offset.
                    sJY &= "             "
                    ' Each amount after this takes thirteen characters: "0" for zero or more, "-"
                    ' otherwise, then the absolute value padded to twelve digits. For example, 45
                    ' gives "0000000000045" and -123 gives "-000000000123". The format rounds any
                    ' fraction, and more than twelve digits widens the field.
                    sJY &= "        "
                    ' 電子請求全件【男】（外）
                    sJY &= If(myReader("tb1_U_46") >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_U_46"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(myReader("tb1_U_46"))).ToString("000000000000"))
                    ' 電子請求全件【女】（外）
                    sJY &= If(myReader("tb1_U_47") >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_U_47"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(myReader("tb1_U_47"))).ToString("000000000000"))
                    ' 電子請求全件【計】（外）
                    sJY &= If(myReader("tb1_U_48") >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_U_48"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(myReader("tb1_U_48"))).ToString("000000000000"))
                    ' 電子請求中件【男】（国）
                    sJY &= If(myReader("tb1_U_49") >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_U_49"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(myReader("tb1_U_49"))).ToString("000000000000"))
                    ' 　　　　　　　【女】（国）
                    sJY &= If(myReader("tb1_U_50") >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_U_50"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(myReader("tb1_U_50"))).ToString("000000000000"))
                    ' 　　　　　　　【計】（国）
                    sJY &= If(myReader("tb1_U_51") >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_U_51"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(myReader("tb1_U_51"))).ToString("000000000000"))
                    ' These three zero fields sit between U_51 and U_55 and have the width of a
                    ' signed amount.
                    sJY &= "0000000000000"
                    sJY &= "0000000000000"
                    sJY &= "0000000000000"
                    ' 　　　　　　　【男】（国以外）
                    sJY &= If(myReader("tb1_U_55") >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_U_55"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(myReader("tb1_U_55"))).ToString("000000000000"))
                    ' 　　　　　　　【女】（国以外）
                    sJY &= If(myReader("tb1_U_56") >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_U_56"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(myReader("tb1_U_56"))).ToString("000000000000"))
                    ' The same three zero fields sit between U_56 and U_60.
                    sJY &= "0000000000000"
                    sJY &= "0000000000000"
                    sJY &= "0000000000000"
                    ' 　　　　　　　【計】（国以外）
                    sJY &= If(myReader("tb1_U_60") >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_U_60"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(myReader("tb1_U_60"))).ToString("000000000000"))

                    If IsDBNull(MAXaTUKI) Then
                        keys1(DCNT) = tb1_NENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = MAXaTUKI.ToString("yyyy")
                    End If
                    ' keys2 is the same constant for both forms, so within one year, prefecture
                    ' and insurer only keys5 separates form 04 from form 05.
                    keys2(DCNT) = "8U0"
                    ' keys3 and keys4 repeat the padded codes written into the record, so sorting
                    ' by keys matches the record content.
                    keys3(DCNT) = Int32.Parse(myReader("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Int32.Parse(myReader("tb1_HCD")).ToString("000")
                    keys5(DCNT) = "04"
                    ' The finished record goes in the same slot as its keys.
                    ary(DCNT) = sJY

                End While

            End If

        Catch ex As Exception
            ' The inner exception keeps the original error, and the prefix names the form that
            ' failed.
            Throw New Exception("FDGUOS04 " + ex.Message, ex)
        Finally
            ' The reader is disposed on success and on error. It is still Nothing if the query
            ' call itself threw.
            If myReader IsNot Nothing Then myReader.Dispose()
        End Try

        ' This line is reached only when no exception escaped, so the caller gets True even when
        ' no rows matched.
        Return True
    End Function

    ''' <summary>
    ''' Same query shape, header and key scheme as FDGUOS04, but with form code 05. It takes columns
    ''' 61 and 66 for the two sexes, 71 for the total and 72 to 75 as further items.
    ''' </summary>
    Public Function FDGUOS05(ByVal g開始年月 As String, ByVal g終了年月 As String,
                             ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim myReader As OdbcDataReader = Nothing
        Dim SqlState As String = ""
        Dim sJY As String = "" '帳票年月

        'SQL文の設定
        SqlState = "select "
        SqlState &= " tb1.NENDO as tb1_NENDO"        '年度
        SqlState &= ",tb1.TUKI as tb1_TUKI"          '対象年月
        SqlState &= ",tb1.TCD as tb1_TCD"            '都道府県
        SqlState &= ",tb1.HCD as tb1_HCD"            '保険者
        SqlState &= ",tb1.U_61 as tb1_U_61"          '【男】
        SqlState &= ",tb1.U_66 as tb1_U_66"          '　　　【女】
        SqlState &= ",tb1.U_71 as tb1_U_71"          '　　　【合計】
        SqlState &= ",tb1.U_72 as tb1_U_72"          '　　　【再掲】保険高額療養費・出産育児一時金等にかかる項目
        SqlState &= ",tb1.U_73 as tb1_U_73"          '　　　【再掲１】入院総日数（医科）
        SqlState &= ",tb1.U_74 as tb1_U_74"          '　　　【再掲２】入院（医科）計（１日あたり）
        SqlState &= ",tb1.U_75 as tb1_U_75"          '　　　【再掲２】入院（医科・生活療養費）
        SqlState &= " from 別表U as tb1 "
        ' The filter is the same as in FDGUOS04, so identical arguments give both forms the same
        ' set of insurers.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SqlState &= " where " _
                 & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' and " _
                 & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) " _
                 & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            SqlState &= " where " _
                 & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' and " _
                 & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) " _
                 & "   and" _
                 & "   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) _
                 & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            ' Narrows to one prefecture on top of either branch above.
            SqlState &= " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        FDGUOS05 = False

        Try

            'SQL文の実行
            myReader = CType(db.ExecuteSql2(SqlState), OdbcDataReader)

            ' An empty result leaves the shared arrays and DCNT untouched.
            If myReader.HasRows Then
                '読込んだデータの処理
                While myReader.Read()
                    ''対象年月
                    Dim MAXaTUKI As Date = CType(myReader.Item("tb1_TUKI"), Date)
                    ''年度
                    Dim tb1_NENDO As Date = CType(myReader.Item("tb1_NENDO"), Date)

                    ' The counter is shared with FDGUOS04, so calling both after each other puts
                    ' form 05 rows after form 04 rows in one set of arrays.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' Cleared so no text from the previous row carries over.
                    sJY = ""
                    '帳票年月
                    sJY &= GetWarekiYM(Date.Parse(myReader("tb1_NENDO"))).Substring(5, 2)
                    sJY &= GetWarekiYM(Date.Parse(myReader("tb1_TUKI"))).Substring(5, 4)
                    '交換情報識別番号
                    sJY &= Int32.Parse(myReader("tb1_TCD")).ToString("00")
                    sJY &= Int32.Parse(myReader("tb1_HCD")).ToString("000")
                    sJY &= "U "
                    ' This form code must match keys5 below so that keys and record agree.
                    sJY &= "05"
                    '作成年月日
                    sJY &= "1"
                    ' Creation date; it differs from day to day for identical data.
                    sJY &= Date.Today.ToString("yyMMdd")
                    ' 表頭-1 提出先一連番号
                    sJY &= GetWarekiYM(HIdukeWA(myReader("tb1_TUKI"), -2, "M")).Substring(5, 4)
                    ' 表頭-2 保険者番号
                    sJY &= If(myReader("tb1_HCD") >= "001" And myReader("tb1_HCD") <= "887",
                              Refer("保険者マスタ", "DIV", "TCD=" & myReader("tb1_TCD") _
                                     & " and " & "HCD" & "=" & myReader("tb1_HCD")),
                              " ")
                    ' 表頭-3/表頭-4　予備
                    sJY &= "             "
                    sJY &= "             "
                    ' The same blank reserve widths as form 04 keep the amount section at the same
                    ' offset.
                    sJY &= "        "
                    ' 【男】
                    sJY &= If(myReader("tb1_U_61") >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_U_61"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(myReader("tb1_U_61"))).ToString("000000000000"))
                    ' Four zero fields follow U_61, each thirteen characters, so the male item
                    ' fills five amount slots.
                    sJY &= "0000000000000"
                    sJY &= "0000000000000"
                    sJY &= "0000000000000"
                    sJY &= "0000000000000"
                    ' 【女】
                    sJY &= If(myReader("tb1_U_66") >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_U_66"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(myReader("tb1_U_66"))).ToString("000000000000"))
                    ' Four zero fields likewise follow U_66 before the total.
                    sJY &= "0000000000000"
                    sJY &= "0000000000000"
                    sJY &= "0000000000000"
                    sJY &= "0000000000000"
                    ' 【合計】
                    sJY &= If(myReader("tb1_U_71") >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_U_71"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(myReader("tb1_U_71"))).ToString("000000000000"))
                    ' 【再掲】保険高額療養費・出産育児一時金等にかかる項目
                    sJY &= If(myReader("tb1_U_72") >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_U_72"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(myReader("tb1_U_72"))).ToString("000000000000"))
                    ' 【再掲１】入院総日数（医科）
                    sJY &= If(myReader("tb1_U_73") >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_U_73"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(myReader("tb1_U_73"))).ToString("000000000000"))
                    ' 【再掲２】入院（医科）計（１日あたり）
                    sJY &= If(myReader("tb1_U_74") >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_U_74"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(myReader("tb1_U_74"))).ToString("000000000000"))
                    ' 【再掲２】入院（医科・生活療養費）
                    sJY &= If(myReader("tb1_U_75") >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_U_75"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(myReader("tb1_U_75"))).ToString("000000000000"))

                    If IsDBNull(MAXaTUKI) Then
                        keys1(DCNT) = tb1_NENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = MAXaTUKI.ToString("yyyy")
                    End If
                    ' The shared constant makes keys5 the only key that tells this form from form
                    ' 04.
                    keys2(DCNT) = "8U0"
                    keys3(DCNT) = Int32.Parse(myReader("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Int32.Parse(myReader("tb1_HCD")).ToString("000")
                    ' Matches the "05" written after "U " in the record.
                    keys5(DCNT) = "05"
                    ary(DCNT) = sJY

                End While

            End If

        Catch ex As Exception
            ' Rethrown with the form name, so a caller running both functions can tell which one
            ' stopped.
            Throw New Exception("FDGUOS05 " + ex.Message, ex)
        Finally
            ' Frees the reader whether the loop finished or threw.
            If myReader IsNot Nothing Then myReader.Dispose()
        End Try

        ' True means the query and every row completed, not that any record was added.
        Return True
    End Function

End Class
End Namespace
