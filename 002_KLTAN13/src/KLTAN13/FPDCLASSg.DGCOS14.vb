' Builds fixed-width report records for one prefecture, and optionally one insurer, over a month
' range of the monthly table GETUC02. Each record and its sort keys are appended to arrays shared
' by the partial class. DGCOS14 composes the SQL and runs it through db.ExecuteSql2. For each row
' it resolves an older insurer code via Refer, formats the date, code and fifteen amount fields,
' and then grows ary and the keys arrays by one at the counter DCNT. Entries in ary and keys1 to
' keys5 line up by index, so callers can read them together after the call.
Imports System.Web.HttpContext
Imports System.Math
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Returns True once every matching row has been appended, including when no row matches. Any
    ''' failure inside the query or the row loop is rethrown, so a caller never receives False.
    ''' </summary>
    Public Function DGCOS14(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim objADOChild1 As Odbc.OdbcDataReader = Nothing
        Dim strSQLChild1 As String = ""
        Dim ReadStr As String = ""

        ' The selected columns are aliased with a tb1_ prefix, and the row loop reads them only by
        ' those aliases.
        strSQLChild1 = "select "
        strSQLChild1 &= " tb1.NENDO as tb1_NENDO"
        strSQLChild1 &= ",tb1.TUKI as tb1_TUKI"
        strSQLChild1 &= ",tb1.TCD as tb1_TCD"
        strSQLChild1 &= ",tb1.HCD as tb1_HCD"
        strSQLChild1 &= ",tb1.G0C196 as tb1_G0C196"
        strSQLChild1 &= ",tb1.G0C197 as tb1_G0C197"
        strSQLChild1 &= ",tb1.G0C198 as tb1_G0C198"
        strSQLChild1 &= ",tb1.G0C199 as tb1_G0C199"
        strSQLChild1 &= ",tb1.G0C200 as tb1_G0C200"
        strSQLChild1 &= ",tb1.G0C201 as tb1_G0C201"
        strSQLChild1 &= ",tb1.G0C202 as tb1_G0C202"
        strSQLChild1 &= ",tb1.G0C203 as tb1_G0C203"
        strSQLChild1 &= ",tb1.G0C204 as tb1_G0C204"
        strSQLChild1 &= ",tb1.G0C205 as tb1_G0C205"
        strSQLChild1 &= ",tb1.G0C206 as tb1_G0C206"
        strSQLChild1 &= ",tb1.G0C207 as tb1_G0C207"
        strSQLChild1 &= ",tb1.G0C208 as tb1_G0C208"
        strSQLChild1 &= ",tb1.G0C209 as tb1_G0C209"
        strSQLChild1 &= ",tb1.G0C210 as tb1_G0C210"
        strSQLChild1 &= " from GETUC02 as tb1 "
        ' An empty insurer code selects every qualifying insurer in the prefecture; otherwise the
        ' query adds an exact HCD match. In both branches a row needs a 保険者マスタ entry, a 報告マスタ
        ' G_FPD value of 1, and an HCD outside 901 to 914. Month bounds have their single quotes
        ' doubled. The codes go through Integer.Parse, which throws before the Try on empty or
        ' non-numeric input, so those errors escape without the DGCOS14 prefix.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSQLChild1 &= " where " & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " & "  and " & "  tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " " & "and " & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " & " tb1.HCD and TCD=tb1.TCD) " & " and " & "  (select G_FPD from 報告マスタ where " & " TCD=tb1.TCD  " & " and " & "  HCD=tb1.HCD)=1" & " and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            strSQLChild1 &= " where " & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " & "  and " & "  tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "   and " & "  tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & " and " & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " & " tb1.HCD and TCD=tb1.TCD) " & " and " & "  (select G_FPD from 報告マスタ where " & " TCD=tb1.TCD  " & " and " & "  HCD=tb1.HCD)=1" & " and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DGCOS14 = False

        Try

            'ExecuteSql2でDataReader取得
            objADOChild1 = db.ExecuteSql2(strSQLChild1)

            'DataReaderがNONEじゃないの?
            If objADOChild1.HasRows Then

                'DataReader各行の処理
                While objADOChild1.Read

                    ' Both the month and the fiscal-year columns are converted to Date here; a
                    ' NULL in either fails the conversion and reaches the Catch.
                    Dim WDATE As Date = objADOChild1("tb1_TUKI")
                    Dim NDATE As Date = objADOChild1("tb1_NENDO")

                    ' Looks up an older insurer code for this prefecture and insurer. A result of
                    ' "0" counts as no mapping, so wHCD falls back to the current HCD. Example:
                    ' OLDHCD 0 for HCD 123 gives wHCD 123, while OLDHCD 45 gives wHCD 45, later
                    ' printed as 045.
                    Dim wKCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & objADOChild1("tb1_TCD") & " and " & "HCD=" & objADOChild1("tb1_HCD"))
                    If wKCD = "0" Then
                        wKCD = ""
                    End If

                    Dim wHCD As String = IIf(wKCD <> "", wKCD, objADOChild1("tb1_HCD"))

                    '作業データセット用
                    DCNT += 1

                    'keys追加
                    ReDim Preserve ary(DCNT)
                    ' Like ary above, each array grows to index DCNT, which was incremented just
                    ' before, and Preserve keeps earlier rows. This row is stored at that new top
                    ' index.
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    'データセット
                    ReadStr = ""
                    ' The record starts with two characters of the fiscal-year wareki string and
                    ' four of the month's, each taken from index 5. Then come the two-digit
                    ' prefecture, the three-digit insurer (the old code when mapped), the fixed
                    ' markers "C ", "14" and "1", and today's date as yyMMdd.
                    ReadStr &= GetWareki(objADOChild1("tb1_NENDO")).Substring(5, 2)
                    ReadStr &= GetWarekiYM(objADOChild1("tb1_TUKI")).Substring(5, 4)
                    ReadStr &= Integer.Parse(objADOChild1("tb1_TCD")).ToString("00").ToString
                    ReadStr &= Integer.Parse(wHCD).ToString("000").ToString
                    ReadStr &= "C "
                    ReadStr &= "14"
                    ReadStr &= "1"
                    ReadStr &= System.DateTime.Today.ToString("yyMMdd").ToString

                    ' The yyyyMMdd text compares correctly as a string because it is fixed width.
                    ' From June 2002 onward, insurers 1 to 299 and 999 take the wareki month three
                    ' months before TUKI, and all others two months. For example, TUKI 2002-06
                    ' with HCD 150 goes back three months, and with HCD 500 two. IIf computes both
                    ' shifted months for every row.
                    ReadStr &= IIf(WDATE.ToString("yyyyMMdd").ToString >= "20020601" And ((objADOChild1("tb1_HCD") >= 1 And objADOChild1("tb1_HCD") <= 299) Or objADOChild1("tb1_HCD") = 999), GetWarekiYM(HIdukeWA(objADOChild1("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(objADOChild1("tb1_TUKI"), -2, "M")).Substring(5, 4))

                    '単一健保の場合
                    ReadStr &= IIf(objADOChild1("tb1_HCD") >= "001" And objADOChild1("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & objADOChild1("tb1_TCD") & " and " & "HCD" & "=" & objADOChild1("tb1_HCD")), " ")

                    ' These thirty-four blanks pad the record before the amounts. The field before
                    ' them is the insurer master DIV for codes 001 to 887, or a single space
                    ' otherwise. Because IIf evaluates both branches, that Refer lookup runs for
                    ' every row.
                    ReadStr &= "             "
                    ReadStr &= "             "
                    ReadStr &= "        "

                    ' Each amount becomes 13 characters: a sign character, "0" for zero or
                    ' positive and "-" for negative, then the absolute value zero-padded to 12
                    ' digits. NULL becomes 0, since Val of an empty string is 0. Example: -1234
                    ' gives "-000000001234" and 500 gives "0000000000500". Values of 10^12 or more
                    ' print more than 12 digits and lengthen the record.
                    ReadStr &= IIf(Val(objADOChild1("tb1_G0C196") & "") >= 0, "0" & Abs(Decimal.Parse(Val(objADOChild1("tb1_G0C196") & ""))).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(Val(objADOChild1("tb1_G0C196") & ""))).ToString("000000000000").ToString)  '療養諸費その他_点数
                    ReadStr &= IIf(Val(objADOChild1("tb1_G0C197") & "") >= 0, "0" & Abs(Decimal.Parse(Val(objADOChild1("tb1_G0C197") & ""))).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(Val(objADOChild1("tb1_G0C197") & ""))).ToString("000000000000").ToString)  '療養諸費その他費用額
                    ReadStr &= IIf(Val(objADOChild1("tb1_G0C198") & "") >= 0, "0" & Abs(Decimal.Parse(Val(objADOChild1("tb1_G0C198") & ""))).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(Val(objADOChild1("tb1_G0C198") & ""))).ToString("000000000000").ToString)  '食事標準負担額_再掲
                    ReadStr &= IIf(Val(objADOChild1("tb1_G0C199") & "") >= 0, "0" & Abs(Decimal.Parse(Val(objADOChild1("tb1_G0C199") & ""))).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(Val(objADOChild1("tb1_G0C199") & ""))).ToString("000000000000").ToString)  '総数_診療_合計_患者負担金
                    ReadStr &= IIf(Val(objADOChild1("tb1_G0C200") & "") >= 0, "0" & Abs(Decimal.Parse(Val(objADOChild1("tb1_G0C200") & ""))).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(Val(objADOChild1("tb1_G0C200") & ""))).ToString("000000000000").ToString)  '総数_診療_合計_費用額
                    ReadStr &= IIf(Val(objADOChild1("tb1_G0C201") & "") >= 0, "0" & Abs(Decimal.Parse(Val(objADOChild1("tb1_G0C201") & ""))).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(Val(objADOChild1("tb1_G0C201") & ""))).ToString("000000000000").ToString)  '総数_診療_再掲_食事標準負担額_患者負担金
                    ReadStr &= IIf(Val(objADOChild1("tb1_G0C202") & "") >= 0, "0" & Abs(Decimal.Parse(Val(objADOChild1("tb1_G0C202") & ""))).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(Val(objADOChild1("tb1_G0C202") & ""))).ToString("000000000000").ToString)  '総数_現金給付_合計_患者負担金
                    ReadStr &= IIf(Val(objADOChild1("tb1_G0C203") & "") >= 0, "0" & Abs(Decimal.Parse(Val(objADOChild1("tb1_G0C203") & ""))).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(Val(objADOChild1("tb1_G0C203") & ""))).ToString("000000000000").ToString)  '総数_現金給付_合計_費用額
                    ReadStr &= IIf(Val(objADOChild1("tb1_G0C204") & "") >= 0, "0" & Abs(Decimal.Parse(Val(objADOChild1("tb1_G0C204") & ""))).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(Val(objADOChild1("tb1_G0C204") & ""))).ToString("000000000000").ToString)  '総数_現金給付_再掲_移送費
                    ReadStr &= IIf(Val(objADOChild1("tb1_G0C205") & "") >= 0, "0" & Abs(Decimal.Parse(Val(objADOChild1("tb1_G0C205") & ""))).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(Val(objADOChild1("tb1_G0C205") & ""))).ToString("000000000000").ToString)  '総数_現金給付_再掲_家族療養附加金
                    ReadStr &= IIf(Val(objADOChild1("tb1_G0C206") & "") >= 0, "0" & Abs(Decimal.Parse(Val(objADOChild1("tb1_G0C206") & ""))).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(Val(objADOChild1("tb1_G0C206") & ""))).ToString("000000000000").ToString)  '総数_現金給付_再掲_出産育児一時金
                    ReadStr &= IIf(Val(objADOChild1("tb1_G0C207") & "") >= 0, "0" & Abs(Decimal.Parse(Val(objADOChild1("tb1_G0C207") & ""))).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(Val(objADOChild1("tb1_G0C207") & ""))).ToString("000000000000").ToString)  '総数_現金給付_再掲_葬祭費
                    ReadStr &= IIf(Val(objADOChild1("tb1_G0C208") & "") >= 0, "0" & Abs(Decimal.Parse(Val(objADOChild1("tb1_G0C208") & ""))).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(Val(objADOChild1("tb1_G0C208") & ""))).ToString("000000000000").ToString)  '総数_現金給付_再掲_出産手当金
                    ReadStr &= IIf(Val(objADOChild1("tb1_G0C209") & "") >= 0, "0" & Abs(Decimal.Parse(Val(objADOChild1("tb1_G0C209") & ""))).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(Val(objADOChild1("tb1_G0C209") & ""))).ToString("000000000000").ToString)  '総数_補完_合計_患者負担金
                    ReadStr &= IIf(Val(objADOChild1("tb1_G0C210") & "") >= 0, "0" & Abs(Decimal.Parse(Val(objADOChild1("tb1_G0C210") & ""))).ToString("000000000000").ToString, "-" & Abs(Decimal.Parse(Val(objADOChild1("tb1_G0C210") & ""))).ToString("000000000000").ToString)  '総数_補完_合計_費用額

                    ' keys1 holds the four-digit year of the month column.
                    If IsDBNull(WDATE) Then
                        keys1(DCNT) = NDATE.ToString("yyyy")
                    Else
                        keys1(DCNT) = WDATE.ToString("yyyy")
                    End If
                    ' keys2 classifies the insurer: 0 gives 2C1, 999 gives 2C2, 888 gives 2C3, and
                    ' any other code gives 2C4. It tests the current HCD, not the mapped old code.
                    keys2(DCNT) = IIf(objADOChild1("tb1_HCD") = 0, "2C1", IIf(objADOChild1("tb1_HCD") = 999, "2C2", IIf(objADOChild1("tb1_HCD") = 888, "2C3", "2C4")))
                    keys3(DCNT) = Integer.Parse(objADOChild1("tb1_TCD")).ToString("00").ToString
                    ' keys4 uses the mapped wHCD, matching the insurer digits inside the record,
                    ' while keys5 tags the entry as 14.
                    keys4(DCNT) = Integer.Parse(wHCD).ToString("000").ToString
                    keys5(DCNT) = "14"

                    ' The record is stored at the same index as its keys.
                    ary(DCNT) = ReadStr

                End While

            End If
        Catch ex As Exception
            ' Wraps any failure with the method name and keeps the original as the inner
            ' exception. Rows appended before the failure stay in the arrays and in DCNT.
            Throw New Exception("DGCOS14 " & ex.Message, ex)
        Finally
            'DataReaderクローズ
            If objADOChild1 IsNot Nothing Then
                ' Runs on both success and failure, so the reader is released either way.
                objADOChild1.Dispose()
            End If
        End Try

        ' Reached only when the loop finishes without an exception.
        DGCOS14 = True


    End Function
End Class
End Namespace
