' Builds fixed-width text records of medical-expense payment status (report code 20) from the
' NENB02 table, for a range of years, one prefecture, and either one insurer or all of them.
' DNBOS20 composes the SELECT and reads the rows through db.ExecuteSql2. For each row it appends a
' record to the class-level array ary, and its sort keys to keys1–keys5, at the next DCNT index.
' The counter and arrays are not reset here, so entries left by earlier calls stay in front of the
' new ones. Refer supplies insurer-master lookups and GetWareki the era year text.
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports KLTAN13.KLTANEXCEL
Imports KLTAN13.KLTANWORD
Imports Microsoft.Reporting.WebForms

Namespace KLTAN13
Partial Public Class FPDCLASSnH30


#Region "DNBOS20"
    '２０　療養費支給状況
    Public Function DNBOS20(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        'select文の作成
        Dim hantei As Boolean
        ' Starts as Nothing so the Finally block can tell whether a reader was ever opened.
        Dim dr As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim strSQLNEW As String = ""


        '作成にselct文を設定
        strSQL = "select "
        'ソート順とキー項目
        strSQL &= " tb1.NENDO as tb1_NENDO" 'ソート項目１(KEY)
        strSQL &= ",tb1.TCD as tb1_TCD" 'キー項目２(KEY)
        strSQL &= ",tb1.HCD as tb1_HCD" 'キー項目３(KEY)

        'データ項目
        strSQL &= ",tb1.N0B286 as tb1_N0B286"
        strSQL &= ",tb1.N0B287 as tb1_N0B287"
        strSQL &= ",tb1.N0B288 as tb1_N0B288"
        strSQL &= ",tb1.N0B289 as tb1_N0B289"
        strSQL &= ",tb1.N0B290 as tb1_N0B290"
        strSQL &= ",tb1.N0B291 as tb1_N0B291"
        strSQL &= ",tb1.N0B292 as tb1_N0B292"
        strSQL &= ",tb1.N0B293 as tb1_N0B293"
        strSQL &= ",tb1.N0B294 as tb1_N0B294"
        strSQL &= ",tb1.N0B295 as tb1_N0B295"
        strSQL &= ",tb1.N0B296 as tb1_N0B296"
        strSQL &= ",tb1.N0B297 as tb1_N0B297"
        strSQL &= ",tb1.N0B298 as tb1_N0B298"
        strSQL &= ",tb1.N0B299 as tb1_N0B299"
        strSQL &= ",tb1.N0B300 as tb1_N0B300"
        ' TUKI may be NULL per row; when present, its year rather than NENDO's becomes keys1.
        strSQL &= ",tb1.TUKI As tb1_TUKI"
        'FROM設定(テーブル名)
        strSQL &= " from NENB02 as tb1 "
        '条件
        Dim w開始年度 As String = If(g開始年度, "").Replace("'", "''")
        ' Year bounds are embedded as quoted SQL literals, so single quotes are doubled; a Nothing
        ' bound becomes an empty string.
        Dim w終了年度 As String = If(g終了年度, "").Replace("'", "''")
        ' Parsing as Long throws on non-numeric or Nothing input and drops leading zeros, e.g.
        ' "01" becomes "1", so the code goes into the SQL unquoted as a number.
        Dim wﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String = Long.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString()).ToString()
        ' An empty insurer code selects every insurer in the prefecture, otherwise only the given
        ' one. Both branches keep the same filters: the insurer must exist in 保険者マスタ, its 報告マスタ
        ' N_FPD must be 1, and codes 901 to 914 are excluded.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSQL &= " where  tb1.NENDO between '" & w開始年度 & "' and '" & w終了年度 & "' "
            strSQL &= "  and   tb1.TCD=" & wﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            strSQL &= " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            strSQL &= " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD "
            strSQL &= "  and   HCD=tb1.HCD)=1"
            strSQL &= " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"


        Else
            strSQL &= " where  tb1.NENDO between '" & w開始年度 & "' and '" & w終了年度 & "' "
            strSQL &= "  and   tb1.TCD=" & wﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            ' Parsed like the prefecture code, so an input of "005" matches HCD 5.
            strSQL &= "   and   tb1.HCD=" & Long.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString()).ToString()
            strSQL &= " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            strSQL &= " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD "
            strSQL &= "  and   HCD=tb1.HCD)=1"
            strSQL &= " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        hantei = False
        Try

            'SQL実行
            dr = db.ExecuteSql2(strSQL, -1)
            'データ取得
            If dr.HasRows = True Then

                While dr.Read() = True

                    ' Stays at the default DateTime when TUKI is NULL; the test before keys1
                    ' relies on that default.
                    Dim wDate2 As New DateTime
                    If IsDBNull(dr("tb1_TUKI")) = False Then
                        wDate2 = dr("tb1_TUKI")
                    End If


                    ' NENDO must be non-NULL and convertible to DateTime; it drives both the era
                    ' year and the cutoff tests that decide which amount fields are filled.
                    Dim wDate As DateTime = dr("tb1_NENDO")

                    ' (DB参照レコード：保険者ｸﾞﾙｰﾌﾟレコード[保険者レコードの先頭以外]：SSEQ=001～[INDEX=0～])
                    Dim gHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    ' An OLDHCD of "0" means no former code. Any other value replaces HCD in the
                    ' record and in keys4; e.g. HCD 12 with OLDHCD 7 is written as "007".
                    If gHCD = "0" Then
                        gHCD = ""
                    End If
                    Dim gHCD01 As String = IIf(gHCD <> "", gHCD, dr("tb1_HCD"))

                    ' The first row lands at DCNT+1 of the value on entry, because the counter is
                    ' incremented before use.
                    DCNT = DCNT + 1

                    ' All arrays are resized together so that one index holds a record and its
                    ' keys; keys0 is resized but never filled here.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    '作成データの編集
                    strSQLNEW = ""
                    '
                    strSQLNEW &= GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    strSQLNEW &= "0000"
                    ' Zero padding keeps the header at fixed positions: TCD 1 gives "01" and
                    ' insurer code 23 gives "023".
                    strSQLNEW &= Integer.Parse(dr("tb1_TCD")).ToString("00").ToString()  '
                    strSQLNEW &= Integer.Parse(gHCD01).ToString("000").ToString()        ''2016/07/08 add

                    ' Fixed literals follow: data class "B " with a trailing space, report code
                    ' "20" and aggregation code "2". Today's date as yyMMdd comes next, so the
                    ' same data rerun on another day gives a different record.
                    strSQLNEW &= "B "                                         'ﾃﾞｰﾀ区分
                    strSQLNEW &= "20"                                       '帳票区分
                    strSQLNEW &= "2"                                          '集計区分
                    strSQLNEW &= Date.Today.ToString("yyMMdd").ToString()     '作成日付
                    strSQLNEW &= "0000"                                       'ﾌﾟﾛｸﾞﾗﾑ管理情報
                    ' One division digit is written. It is "0" for the aggregate codes 0, 888 and
                    ' 999; otherwise it is the DIV looked up for the current HCD (not OLDHCD),
                    ' plus 0, formatted with "0".
                    strSQLNEW &= IIf(dr("tb1_HCD") = 0 Or dr("tb1_HCD") = 888 Or dr("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0).ToString("0").ToString())
                    ' The blank fields (13, 13 and 8 spaces) keep the amount fields at fixed
                    ' offsets.
                    strSQLNEW &= "             " '被保険者総数（一般）
                    strSQLNEW &= "             " '被保険者総数（退職）
                    ' After these blanks come fifteen 13-character amount fields, N0B286 to
                    ' N0B300. Each field is a sign character ("0" or "-") followed by the absolute
                    ' value in 12 digits, e.g. 1234 gives "0000000001234" and -56 gives
                    ' "-000000000056". N0B286–288 are filled only when NENDO is on or after the
                    ' first cutoff, and N0B293–300 only from the later cutoff; otherwise they are
                    ' thirteen zeros. N0B289–292 are always filled. Comparing yyyyMMdd text works
                    ' because both sides are eight fixed-width digits. A NULL amount throws when
                    ' parsed, and the width holds only while the value fits in 12 digits.
                    strSQLNEW &= "        " '予備

                    'N0B286:療養費支給状況（物療・組合・一般）
                    strSQLNEW &= If(wDate.ToString("yyyyMMdd") >= "20080101", IIf(dr("tb1_N0B286") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0B286"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0B286"))).ToString("000000000000")), "0000000000000")
                    'N0B287:療養費支給状況（物療・組合・退職）
                    strSQLNEW &= If(wDate.ToString("yyyyMMdd") >= "20080101", IIf(dr("tb1_N0B287") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0B287"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0B287"))).ToString("000000000000")), "0000000000000")
                    'N0B288:療養費支給状況（物療・共済）
                    strSQLNEW &= If(wDate.ToString("yyyyMMdd") >= "20080101", IIf(dr("tb1_N0B288") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0B288"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0B288"))).ToString("000000000000")), "0000000000000")
                    'N0B289:療養費支給状況（物療・管掌・一般）
                    strSQLNEW &= IIf(dr("tb1_N0B289") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0B289"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0B289"))).ToString("000000000000"))
                    'N0B290:療養費支給状況（養外・組合・一般）
                    strSQLNEW &= IIf(dr("tb1_N0B290") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0B290"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0B290"))).ToString("000000000000"))
                    'N0B291:療養費支給状況（養外・組合・退職）
                    strSQLNEW &= IIf(dr("tb1_N0B291") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0B291"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0B291"))).ToString("000000000000"))
                    'N0B292:療養費支給状況（養外・共済）
                    strSQLNEW &= IIf(dr("tb1_N0B292") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0B292"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0B292"))).ToString("000000000000"))

                    '2018/02/01 新規項目追加
                    'N0B293:療養費支給状況（歯科・組合・一般）
                    strSQLNEW &= If(wDate.ToString("yyyyMMdd") >= "20180101", IIf(dr("tb1_N0B293") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0B293"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0B293"))).ToString("000000000000")), "0000000000000")
                    'N0B294:療養費支給状況（歯科・組合・退職）
                    strSQLNEW &= If(wDate.ToString("yyyyMMdd") >= "20180101", IIf(dr("tb1_N0B294") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0B294"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0B294"))).ToString("000000000000")), "0000000000000")
                    'N0B295:療養費支給状況（歯科・共済）
                    strSQLNEW &= If(wDate.ToString("yyyyMMdd") >= "20180101", IIf(dr("tb1_N0B295") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0B295"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0B295"))).ToString("000000000000")), "0000000000000")
                    'N0B296:療養費支給状況（歯科・管掌・一般）
                    strSQLNEW &= If(wDate.ToString("yyyyMMdd") >= "20180101", IIf(dr("tb1_N0B296") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0B296"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0B296"))).ToString("000000000000")), "0000000000000")
                    'N0B297:療養費支給状況（歯科・組合・一般）
                    strSQLNEW &= If(wDate.ToString("yyyyMMdd") >= "20180101", IIf(dr("tb1_N0B297") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0B297"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0B297"))).ToString("000000000000")), "0000000000000")
                    'N0B298:療養費支給状況（歯科・組合・退職）
                    strSQLNEW &= If(wDate.ToString("yyyyMMdd") >= "20180101", IIf(dr("tb1_N0B298") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0B298"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0B298"))).ToString("000000000000")), "0000000000000")
                    'N0B299:療養費支給状況（歯科・共済）
                    strSQLNEW &= If(wDate.ToString("yyyyMMdd") >= "20180101", IIf(dr("tb1_N0B299") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0B299"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0B299"))).ToString("000000000000")), "0000000000000")
                    'N0B300:療養費支給状況（歯科・管掌・一般）
                    strSQLNEW &= If(wDate.ToString("yyyyMMdd") >= "20180101", IIf(dr("tb1_N0B300") >= 0, "0" & System.Math.Abs(Decimal.Parse(dr("tb1_N0B300"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr("tb1_N0B300"))).ToString("000000000000")), "0000000000000")

                    ' Nothing compares equal to the default DateTime here, so a NULL TUKI falls
                    ' back to the NENDO year.
                    If wDate2 = Nothing Then
                        keys1(DCNT) = wDate.ToString("yyyy")
                    Else
                        keys1(DCNT) = wDate2.ToString("yyyy")
                    End If
                    ' The category key follows the current HCD: 0 gives "121", 999 gives "122",
                    ' 888 gives "123", and any other insurer gives "221".
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "121", IIf(dr("tb1_HCD") = 999, "122", IIf(dr("tb1_HCD") = 888, "123", "221")))
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString()
                    keys4(DCNT) = Integer.Parse(gHCD01).ToString("000").ToString()            ''2016/07/08 add
                    ' Matches the report code written into the record.
                    keys5(DCNT) = "20"


                    ' Stored at the same index as its keys, so keys1–keys5 describe ary(DCNT).
                    ary(DCNT) = strSQLNEW
                End While
            End If

            ' Returns True even when the query yields no rows; failures surface only as
            ' exceptions.
            Return True

        Catch ex As Exception
            ' Wraps any failure, including parse errors on NULL or non-numeric columns, with the
            ' method name and keeps the original as InnerException. Rows appended before the
            ' failure stay in the arrays, and DCNT keeps its advanced value.
            Throw New Exception("DNBOS20 " + ex.Message, ex)
        Finally
            ' Runs on success and failure alike, so the reader is released even when a row fails
            ' to format.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

    End Function
#End Region
End Class
End Namespace
