' Reads rows from table 別表V for a month range, optionally narrowed to one insurer and one
' prefecture, and turns each row into one fixed-width text record. Each record is appended to the
' shared array ary, and sort keys go into keys1 to keys5. All of these arrays are grown in step
' through the shared counter DCNT. The counter is raised before each write, so records from this
' call follow whatever earlier calls already placed. keys0 is resized alongside the others but not
' filled here. The reader is always disposed, and any failure is rethrown with the method name in
' front of the message.
Imports System.Data.Odbc
Imports System.Web
Namespace KLTAN13
Partial Public Class FPDCLASSg
    '             001900H          2800000000000V30 1 220908Y040724740110000001711668123020000000000001738297000000000400000006687400000000000000000000000000000000000000000000000000000000000000000000000000000000000000000003019             37           00V30381
#Region "Data_HEADER"
    ''' <summary>
    ''' The two month bounds are compared as text with BETWEEN. An empty insurer number selects all
    ''' insurers found in 保険者マスタ except codes 901 to 914. An empty prefecture number adds no
    ''' prefecture filter.
    ''' </summary>
    Public Function FDGVOS033(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        'V表未作成　数はDWS2000予防給付データ作成(VOS033)
        Dim dbReader As OdbcDataReader = Nothing
        Dim SQLStr As String = ""
        Dim Buf As String = ""
        SQLStr = "select "
        SQLStr = SQLStr & " tb1.NENDO as tb1_NENDO"
        SQLStr = SQLStr & ",tb1.TUKI as tb1_TUKI"
        SQLStr = SQLStr & ",tb1.TCD as tb1_TCD"
        SQLStr = SQLStr & ",tb1.HCD as tb1_HCD"
        SQLStr = SQLStr & ",tb1.区分 as tb1_区分"
        SQLStr = SQLStr & ",tb1.V_56 as tb1_V_56"
        SQLStr = SQLStr & ",tb1.V_58 as tb1_V_58"
        SQLStr = SQLStr & ",tb1.V_59 as tb1_V_59"
        SQLStr = SQLStr & ",tb1.V_60 as tb1_V_60"
        SQLStr = SQLStr & ",tb1.V_61 as tb1_V_61"
        SQLStr = SQLStr & ",tb1.V_67 as tb1_V_67"
        SQLStr = SQLStr & ",tb1.V_69 as tb1_V_69"
        SQLStr = SQLStr & ",tb1.V_70 as tb1_V_70"
        SQLStr = SQLStr & ",tb1.V_71 as tb1_V_71"
        SQLStr = SQLStr & ",tb1.V_72 as tb1_V_72"
        SQLStr = SQLStr & " from 別表V as tb1 "
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Single quotes in the month bounds are doubled so that each value stays inside its
            ' SQL string literal.
            SQLStr = SQLStr & " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' and " _
                   & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) " _
                   & " and " _
                   & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Only the digits of the insurer number are kept and are placed unquoted, so "12a3"
            ' becomes HCD=123. The 901 to 914 exclusion still applies.
            SQLStr = SQLStr & " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' and " _
                   & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) " _
                   & "  " _
                   & " and " _
                   & "  tb1.HCD=" & New String(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.Where(AddressOf Char.IsDigit).ToArray()) & "" _
                   & " and " _
                   & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            ' Val reads the leading number of the text, so "26" gives TCD=26.
            SQLStr = SQLStr & " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If


        ' The value only becomes True after the loop ends without an exception.
        FDGVOS033 = False
        Try

            dbReader = db.ExecuteSql2(SQLStr)

            If dbReader.HasRows Then
                While dbReader.Read
                    ' TUKI and NENDO are both read as Date values, and later steps use their year
                    ' and month.
                    Dim wTUKI As Date = dbReader.Item("tb1_TUKI")
                    Dim wNENDO As Date = dbReader.Item("tb1_NENDO")

                    ' DCNT is increased before ReDim Preserve, so every array gets the same upper
                    ' bound and the new entry sits at index DCNT.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    Buf = ""

                    'ここからデータ
                    'データオブジェクト(1)「年度」　(半角2)	H24　とすれば　24　であり
                    Buf = Buf & GetWarekiYM(dbReader.Item("tb1_NENDO")).Substring(5, 2)

                    '　(1)作成年月
                    Buf = Buf & GetWarekiYM(dbReader.Item("tb1_TUKI")).Substring(5, 4)
                    '都道府県(2)
                    Buf = Buf & Integer.Parse(dbReader.Item("tb1_TCD")).ToString("00")
                    '保険者番号(3)
                    Buf = Buf & Integer.Parse(dbReader.Item("tb1_HCD")).ToString("000")
                    '区分
                    Buf = Buf & If(dbReader.Item("tb1_区分") = 2, "V2", If(dbReader.Item("tb1_区分") = 3, "V3", If(dbReader.Item("tb1_区分") = 4, "V4", If(dbReader.Item("tb1_区分") = 5, "V5", "V "))))
                    ' The same constant "03" is also stored in keys5 for this row.
                    Buf = Buf & "03"
                    'データの集計方法(1)
                    Buf = Buf & "1"


                    '作成日(6)
                    Buf = Buf & Date.Today.ToString("yyMMdd")

                    '　(2)データの対象となるｻｰﾋﾞｽ開始年月
                    Buf = Buf & If(wTUKI.ToString("yyyyMMdd") < "20020601", GetWarekiYM(HIdukeWA(dbReader.Item("tb1_TUKI"), -2, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(dbReader.Item("tb1_TUKI"), -3, "M")).Substring(5, 4))
                    '　(3)データの対象となる保険者コード
                    Buf = Buf & If(dbReader.Item("tb1_HCD") >= "001" And dbReader.Item("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & dbReader.Item("tb1_TCD") & " and " & "HCD" & "=" & dbReader.Item("tb1_HCD")), " ")
                    '　(4)データの対象となる被保険者数
                    Buf = Buf & "             "
                    '　(5)データの対象となるサービス別単位数
                    Buf = Buf & "             "
                    'データの対象となる介護予防介護支援
                    Buf = Buf & "        "
                    '総合事業割合


                    Buf = Buf & If(dbReader.Item("tb1_V_56") >= 0, "0", "-") & Math.Abs(Decimal.Parse(dbReader.Item("tb1_V_56"))).ToString("000000000000")
                    Buf = Buf & If(dbReader.Item("tb1_V_58") >= 0, "0", "-") & Math.Abs(Decimal.Parse(dbReader.Item("tb1_V_58"))).ToString("000000000000")
                    Buf = Buf & If(dbReader.Item("tb1_V_59") >= 0, "0", "-") & Math.Abs(Decimal.Parse(dbReader.Item("tb1_V_59"))).ToString("000000000000")
                    Buf = Buf & If(dbReader.Item("tb1_V_60") >= 0, "0", "-") & Math.Abs(Decimal.Parse(dbReader.Item("tb1_V_60"))).ToString("000000000000")
                    Buf = Buf & If(dbReader.Item("tb1_V_61") >= 0, "0", "-") & Math.Abs(Decimal.Parse(dbReader.Item("tb1_V_61"))).ToString("000000000000")
                    Buf = Buf & If(dbReader.Item("tb1_V_67") >= 0, "0", "-") & Math.Abs(Decimal.Parse(dbReader.Item("tb1_V_67"))).ToString("000000000000")
                    Buf = Buf & If(dbReader.Item("tb1_V_69") >= 0, "0", "-") & Math.Abs(Decimal.Parse(dbReader.Item("tb1_V_69"))).ToString("000000000000")
                    Buf = Buf & If(dbReader.Item("tb1_V_70") >= 0, "0", "-") & Math.Abs(Decimal.Parse(dbReader.Item("tb1_V_70"))).ToString("000000000000")
                    Buf = Buf & If(dbReader.Item("tb1_V_71") >= 0, "0", "-") & Math.Abs(Decimal.Parse(dbReader.Item("tb1_V_71"))).ToString("000000000000")
                    Buf = Buf & If(dbReader.Item("tb1_V_72") >= 0, "0", "-") & Math.Abs(Decimal.Parse(dbReader.Item("tb1_V_72"))).ToString("000000000000")
                    ' Five all-zero 13-character fields fill the remaining amount slots of the
                    ' record.
                    Buf = Buf & "0000000000000"
                    Buf = Buf & "0000000000000"
                    Buf = Buf & "0000000000000"
                    Buf = Buf & "0000000000000"
                    Buf = Buf & "0000000000000"



                    'キーキー
                    '2022/12 請求月または再請求の請求月が4月に変更

                    If IsDBNull(wTUKI) Then
                        'DWSのV表 京都の場合日付が'-00-00'でありInvalidCastExceptionがでるのでそれを回避
                        keys1(DCNT) = wNENDO.ToString("yyyy")
                    Else
                        ' keys1 holds the four-digit year of TUKI.
                        keys1(DCNT) = wTUKI.ToString("yyyy")
                    End If

                    ' An April or May row whose TUKI year differs from its NENDO year gets prefix
                    ' 3; every other row gets prefix 5. 区分 values 2 to 5 add V2 to V5, and any
                    ' other value adds V0. For example, NENDO 2021 with TUKI 2022-04 and 区分 3
                    ' gives "3V3".
                    If (wTUKI.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or wTUKI.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And
                       wNENDO.ToString("yyyyMMdd").ToString.Substring(0, 4) <> wTUKI.ToString("yyyyMMdd").ToString.Substring(0, 4) Then
                        '再請求　介護予防
                        keys2(DCNT) = IIf(dbReader.Item("tb1_区分") = 2, "3V2", If(dbReader.Item("tb1_区分") = 3, "3V3", If(dbReader.Item("tb1_区分") = 4, "3V4", If(dbReader.Item("tb1_区分") = 5, "3V5", "3V0"))))
                    Else
                        '初回
                        keys2(DCNT) = IIf(dbReader.Item("tb1_区分") = 2, "5V2", If(dbReader.Item("tb1_区分") = 3, "5V3", If(dbReader.Item("tb1_区分") = 4, "5V4", If(dbReader.Item("tb1_区分") = 5, "5V5", "5V0"))))
                    End If

                    ' The prefecture and insurer keys use the same zero-padded widths as in the
                    ' record, so TCD 7 becomes "07" and HCD 12 becomes "012".
                    keys3(DCNT) = Integer.Parse(dbReader.Item("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Integer.Parse(dbReader.Item("tb1_HCD")).ToString("000")
                    keys5(DCNT) = "03"
                    ' The finished record is stored at the same index as its keys, so entries in
                    ' ary line up with keys1 to keys5.
                    ary(DCNT) = Buf
                End While
            End If

        Catch ex As Exception
            ' The original exception is kept as the inner exception, so its stack trace stays
            ' available.
            Throw New Exception(" FDGVOS033 " & ex.Message, ex)
        Finally
            '---------------------------------------------------------------
            '＜後処理＞
            If dbReader IsNot Nothing Then dbReader.Dispose()
        End Try

        ' This line is reached only when the query and every row succeed. Otherwise the exception
        ' leaves the method before any value is returned.
        FDGVOS033 = True
    End Function
#End Region


End Class
End Namespace
