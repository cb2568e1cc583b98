' Builds fixed-width export records for table 06 from NENA0 rows and appends them, with their sort
' keys, to the class's shared result arrays. DNAOS06 composes one SQL query filtered by year
' range, prefecture code and, optionally, insurer code, then reads each row. For each row it looks
' up the insurer's OLDHCD and DIV through Refer and formats one record string. Each row increments
' DCNT and grows ary and keys0 through keys5 together, so one index addresses a record and its
' keys. keys0 is resized but never written here, and new records are appended after whatever DCNT
' already counts.
Option Explicit On
Imports System.Data.Odbc
Imports System.Math
Imports System.Web
Imports KLTAN13.FPDCLASS

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' The year strings are quoted with apostrophes doubled, while the prefecture and insurer codes
    ''' go through Long.Parse before the Try, so a non-numeric code throws FormatException before
    ''' any query runs. A completed call returns True, and a failure is rethrown rather than
    ''' returned as False.
    ''' </summary>
    Public Function DNAOS06(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim s As OdbcDataReader = Nothing
        Dim sqls As String = ""
        Dim sqls1 As String = ""

        '(6)助成対象の内訳
        sqls = "select "
        sqls &= " tb1.NENDO as tb1_NENDO"
        sqls &= ",tb1.TCD as tb1_TCD"
        sqls &= ",tb1.HCD as tb1_HCD"
        sqls &= ",tb1.N0A076 as tb1_N0A076"
        sqls &= ",tb1.N0A077 as tb1_N0A077"
        sqls &= ",tb1.N0A078 as tb1_N0A078"
        sqls &= ",tb1.N0A083 as tb1_N0A083"
        sqls &= ",tb1.N0A084 as tb1_N0A084"
        sqls &= ",tb1.N0A085 as tb1_N0A085"
        sqls &= ",tb1.N0A086 as tb1_N0A086"
        sqls &= ",tb1.N0A087 as tb1_N0A087"
        sqls &= ",tb1.N0A088 as tb1_N0A088"
        sqls &= ",tb1.N0A089 as tb1_N0A089"
        sqls &= ",tb1.N0A090 as tb1_N0A090"
        sqls &= ",tb1.TUKI As tb1_TUKI"
        sqls &= " from NENA0 as tb1 "
        ' An empty insurer code selects every insurer of the prefecture. Both branches keep only
        ' insurers present in 保険者マスタ whose 報告マスタ N_FPD is 1, and drop HCD 901 through 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sqls &= " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                & "  and   tb1.TCD=" & Long.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString _
                & " and   EXISTS" _
                & "(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                & " and   HCD=tb1.HCD)=1" _
                & " and  (tb1.HCD<>'901'" _
                & " and tb1.HCD<>'902'" _
                & " and tb1.HCD<>'903'" _
                & " and tb1.HCD<>'904'" _
                & " and tb1.HCD<>'905'" _
                & " and tb1.HCD<>'906'" _
                & " and tb1.HCD<>'907'" _
                & " and tb1.HCD<>'908'" _
                & " and tb1.HCD<>'909'" _
                & " and tb1.HCD<>'910'" _
                & " and tb1.HCD<>'911'" _
                & " and tb1.HCD<>'912'" _
                & " and tb1.HCD<>'913'" _
                & " and tb1.HCD<>'914')"
        Else
            ' Long.Parse normalises the insurer code, so "012" is compared as 12.
            sqls &= " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                & "  and   tb1.TCD=" & Long.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString _
                & "   and   tb1.HCD=" & Long.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString _
                & " and   EXISTS" _
                & "(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                & " and   HCD=tb1.HCD)=1" _
                & " and  (tb1.HCD<>'901'" _
                & " and tb1.HCD<>'902'" _
                & " and tb1.HCD<>'903'" _
                & " and tb1.HCD<>'904'" _
                & " and tb1.HCD<>'905'" _
                & " and tb1.HCD<>'906'" _
                & " and tb1.HCD<>'907'" _
                & " and tb1.HCD<>'908'" _
                & " and tb1.HCD<>'909'" _
                & " and tb1.HCD<>'910'" _
                & " and tb1.HCD<>'911'" _
                & " and tb1.HCD<>'912'" _
                & " and tb1.HCD<>'913'" _
                & " and tb1.HCD<>'914') "
        End If

        DNAOS06 = False
        Try
            s = db.ExecuteSql2(sqls, -1)
            If s.HasRows = True Then
                While s.Read
                    ' w keeps the default Date when TUKI is null, and the year-key choice below
                    ' tests for exactly that value.
                    Dim w As Date = New Date
                    If IsDBNull(s("tb1_TUKI")) = False Then
                        w = s("tb1_TUKI")
                    End If
                    Dim w1 As Date = s("tb1_NENDO")

                    Dim wstr As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & s("tb1_TCD") & " and " & "HCD=" & s("tb1_HCD"))
                    ' An OLDHCD of "0" counts as no old code, so the current HCD becomes the
                    ' reported entity code.
                    If wstr = "0" Then
                        wstr = ""
                    End If
                    Dim wEXHCD As String = IIf(wstr <> "", wstr, s("tb1_HCD"))

                    ' DCNT is incremented before the arrays are resized, so no index at or below
                    ' the incoming DCNT is filled here. Starting from 0, the first record lands at
                    ' index 1.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    sqls1 = ""
                    ' The first field is two characters of GetWareki's result starting at index 5.
                    ' A shorter result throws ArgumentOutOfRangeException, which the Catch wraps.
                    sqls1 &= GetWareki(s("tb1_NENDO")).Substring(5, 2)
                    sqls1 &= "0000"                                  'データ年月予備
                    sqls1 &= Integer.Parse(s("tb1_TCD")).ToString("00").ToString       '統計区
                    sqls1 &= Integer.Parse(wEXHCD).ToString("000").ToString            '主体
                    sqls1 &= "A "                                    '事業該当
                    sqls1 &= "06"                                    '表章番号
                    sqls1 &= "2"                                     '申請区分国保なら1それ以外は2
                    ' The creation date is today's date, so the same data yields different records
                    ' on different days.
                    sqls1 &= Date.Today.ToString("yyMMdd").ToString           'データ作成年月日
                    sqls1 &= "0000"                                  'データ作成年月日予備
                    ' IIf evaluates both arguments, so the DIV lookup runs even for HCD 0, 888 and
                    ' 999, which are written as "0". Otherwise DIV plus 0 is formatted with no
                    ' decimals, for example 3 becomes "3".
                    sqls1 &= IIf(s("tb1_HCD") = 0 Or s("tb1_HCD") = 888 Or s("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & s("tb1_TCD") & " And " & "HCD" & "=" & s("tb1_HCD")) + 0).ToString("0").ToString) '保険者種別
                    sqls1 &= "             "                         '助成事業内負担額
                    sqls1 &= "             "                         '災害内負担額
                    sqls1 &= "        "                              '予備

                    '(6)-2	                    	助成内訳
                    '認定番号、被保険者番号などなし
                    sqls1 &= IIf(s("tb1_N0A076") >= 0, "0" & Abs(Decimal.Parse(s("tb1_N0A076"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(s("tb1_N0A076"))).ToString("000000000000")) 'N0A076助成事業		助成事業額
                    sqls1 &= IIf(s("tb1_N0A077") >= 0, "0" & Abs(Decimal.Parse(s("tb1_N0A077"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(s("tb1_N0A077"))).ToString("000000000000")) 'N0A077助成事業（災害）		助成事業額
                    sqls1 &= IIf(s("tb1_N0A078") >= 0, "0" & Abs(Decimal.Parse(s("tb1_N0A078"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(s("tb1_N0A078"))).ToString("000000000000")) 'N0A078助成事業（第三者）		助成事業額

                    '(7)	保険給付の内訳	
                    sqls1 &= "0000000000000"                                            '診療報酬
                    ' These four benefit fields are fixed 13-character zero placeholders that
                    ' precede the N0A083 to N0A090 amounts.
                    sqls1 &= "0000000000000"                                            '診療費
                    sqls1 &= "0000000000000"                                            '薬剤給付
                    sqls1 &= "0000000000000"

                    sqls1 &= IIf(s("tb1_N0A083") >= 0, "0" & Abs(Decimal.Parse(s("tb1_N0A083"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(s("tb1_N0A083"))).ToString("000000000000"))
                    sqls1 &= IIf(s("tb1_N0A084") >= 0, "0" & Abs(Decimal.Parse(s("tb1_N0A084"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(s("tb1_N0A084"))).ToString("000000000000"))
                    sqls1 &= IIf(s("tb1_N0A085") >= 0, "0" & Abs(Decimal.Parse(s("tb1_N0A085"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(s("tb1_N0A085"))).ToString("000000000000"))
                    sqls1 &= IIf(s("tb1_N0A086") >= 0, "0" & Abs(Decimal.Parse(s("tb1_N0A086"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(s("tb1_N0A086"))).ToString("000000000000"))
                    sqls1 &= IIf(s("tb1_N0A087") >= 0, "0" & Abs(Decimal.Parse(s("tb1_N0A087"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(s("tb1_N0A087"))).ToString("000000000000"))
                    sqls1 &= IIf(s("tb1_N0A088") >= 0, "0" & Abs(Decimal.Parse(s("tb1_N0A088"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(s("tb1_N0A088"))).ToString("000000000000"))
                    sqls1 &= IIf(s("tb1_N0A089") >= 0, "0" & Abs(Decimal.Parse(s("tb1_N0A089"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(s("tb1_N0A089"))).ToString("000000000000")) '食事療養費
                    sqls1 &= IIf(s("tb1_N0A090") >= 0, "0" & Abs(Decimal.Parse(s("tb1_N0A090"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(s("tb1_N0A090"))).ToString("000000000000")) '生活療養費

                    ' #12:00:00 AM# equals New Date, so this branch means TUKI was null and the
                    ' year key falls back to the NENDO year.
                    If w = #12:00:00 AM# Then
                        '入力月日がない場合は処理年度
                        keys1(DCNT) = w1.ToString("yyyy")
                    Else
                        '入力月日がある場合はその単位
                        keys1(DCNT) = w.ToString("yyyy")
                    End If
                    ' keys2 maps HCD 0 to 111, HCD 999 to 112, HCD 888 to 113, and every other
                    ' insurer to 211.
                    keys2(DCNT) = IIf(s("tb1_HCD") = 0, "111",
                                IIf(s("tb1_HCD") = 999, "112",
                                IIf(s("tb1_HCD") = 888, "113", "211")))
                    keys3(DCNT) = Integer.Parse(s("tb1_TCD")).ToString("00").ToString       '統計区
                    keys4(DCNT) = Integer.Parse(wEXHCD).ToString("000").ToString            '主体
                    keys5(DCNT) = "06"                                    '表章番号
                    ary(DCNT) = sqls1
                End While
            End If
        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' InnerException.
            Throw New Exception("DNAOS06 " & ex.Message, ex)
        Finally
            ' The reader is disposed on success and on failure. It stays Nothing if the query call
            ' itself threw.
            If s IsNot Nothing Then s.Dispose()
        End Try
        ' This point is reached only when the loop finished without an exception.
        DNAOS06 = True
    End Function
End Class
End Namespace
