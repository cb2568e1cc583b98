' Builds fixed-width data lines from yearly rows of the 入所老人年 table and appends them, with
' parallel sort keys, to shared arrays. It also turns the year in two sort work tables into
' "yyyy/01/01" date strings. FDNWOS10 grows ary and keys0 to keys5 by one slot per row through the
' shared counter DCNT, so the counter and the arrays must stay in step across calls. SRTDPYM and
' SRTWKYM fill a date column and clear the next column in SRTWKDSP and SRTWK. They return False
' when their table is Nothing.
Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ' 老人保健増進事業（事業勘定） -----------------------------------

    '*SORT個別WORK（ソート項目を元の項目と分けた配列）
    '*SORT画面表示用WORK（ソート項目を元の項目と分けた配列）

    '*AUTOコード用
#Region "入所老人"
#End Region


#Region "入所老人__FDNWOS10"
    ''' <summary>
    ''' Any exception is rethrown, so when this returns it returns True, even when the query finds
    ''' no rows.
    ''' </summary>
    Public Function FDNWOS10(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        '西暦
        Dim SEIREKI As System.DateTime

        Dim rsREAD As OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim データ行 As String = ""

        ' The query reads only year, prefecture code and insurer code, and each record is built
        ' from these three values.
        SQL = "select "
        SQL = SQL & " tb1.NENDO as tb1_NENDO"
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & " from 入所老人年 as tb1 "
        ' With no insurer given, every insurer found in 保険者マスタ within the year range is taken,
        ' except codes 901 to 914. Single quotes are doubled so the year strings stay inside their
        ' SQL literals.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL = SQL & " WHERE tb1.NENDO BETWEEN '" & Replace(g開始年度, "'", "''") & "' AND '" & Replace(g終了年度, "'", "''") & "'" & " AND EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD=tb1.HCD)" & " AND (tb1.HCD<>901 AND tb1.HCD<>902 AND tb1.HCD<>903 AND tb1.HCD<>904 AND tb1.HCD<>905 AND tb1.HCD<>906 AND tb1.HCD<>907 AND tb1.HCD<>908 AND tb1.HCD<>909 AND tb1.HCD<>910 AND tb1.HCD<>911 AND tb1.HCD<>912 AND tb1.HCD<>913 AND tb1.HCD<>914)"
        Else
            ' The insurer number passes through Val and CLng, so "12a" becomes 12 and text with no
            ' leading digits becomes 0.
            SQL = SQL & " WHERE tb1.NENDO BETWEEN '" & Replace(g開始年度, "'", "''") & "' AND '" & Replace(g終了年度, "'", "''") & "'" & " AND EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD=tb1.HCD)" & " AND tb1.HCD=" & CLng(Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)) & " AND (tb1.HCD<>901 AND tb1.HCD<>902 AND tb1.HCD<>903 AND tb1.HCD<>904 AND tb1.HCD<>905 AND tb1.HCD<>906 AND tb1.HCD<>907 AND tb1.HCD<>908 AND tb1.HCD<>909 AND tb1.HCD<>910 AND tb1.HCD<>911 AND tb1.HCD<>912 AND tb1.HCD<>913 AND tb1.HCD<>914) "
        End If
        ' The prefecture filter is added only when a code is given, and Val turns "13" into 13.
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            SQL = SQL & " AND tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        FDNWOS10 = False
        Try
            rsREAD = db.ExecuteSql2(SQL, -1)

            If rsREAD.HasRows Then

                Do While rsREAD.Read

                    ' SEIREKI is used only to build the four-digit year sort key in keys1.
                    SEIREKI = rsREAD("tb1_NENDO")

                    ' DCNT is raised before the resize, and ReDim Preserve to DCNT makes DCNT the
                    ' new upper bound, so the row is written into the newly added slot. keys0 is
                    ' resized here but never filled.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)


                    データ行 = ""
                    'ﾚｺｰﾄﾞ識別

                    '２、年度(平成)         ？？？2017→29
                    データ行 = データ行 & GetWarekiYM(DateTime.Parse(rsREAD("tb1_NENDO"))).Substring(5, 2)

                    '３、市町村コード　空白
                    データ行 = データ行 & "0000"

                    '４、都道府県コード
                    データ行 = データ行 & Integer.Parse(rsREAD("tb1_TCD")).ToString("00")

                    '５、保険者コード       ？？？
                    データ行 = データ行 & Integer.Parse(rsREAD("tb1_HCD")).ToString("000")

                    '６、老人保健増進事業区分   ？？？5
                    データ行 = データ行 & "W "

                    '７、勘定区分
                    データ行 = データ行 & "10"

                    'ﾚｺｰﾄﾞ識別　2
                    データ行 = データ行 & "2"

                    '８、作成日           ？？？
                    データ行 = データ行 & Date.Today.ToString("yyMMdd")

                    '９、形式区分
                    データ行 = データ行 &
                                "0000"

                    '１０、保険者名 15 ｽﾍﾟｰｽ
                    データ行 = データ行 _
                                & If(rsREAD("tb1_HCD") >= "001" And rsREAD("tb1_HCD") <= "887" _
                                      , Refer("保険者マスタ", "DIV", "TCD=" & rsREAD("tb1_TCD") & " AND " & "HCD" & "=" & rsREAD("tb1_HCD")) _
                                      , " ")

                    '１１、代表者氏名       ？？？ｽﾍﾟｰｽ
                    データ行 = データ行 _
                                & "             "

                    '１２、事務ｾﾝﾀｰ電話番号　ｽﾍﾟｰｽ
                    データ行 = データ行 _
                                & "             "

                    '１３、郵便番号
                    '１４、転記処理年月日    ？？？
                    データ行 = データ行 & "        "


                    '１５申請書出力件数
                    データ行 = データ行 & "0000000000000"
                    '入所
                    '１６、延人員
                    データ行 = データ行 & "0000000000000"
                    '１７、延日数
                    データ行 = データ行 & "0000000000000"
                    '入所Ⅰ型
                    '１８、延人員
                    データ行 = データ行 & "0000000000000"
                    '１９、延日数
                    データ行 = データ行 & "0000000000000"
                    '入所Ⅱ型
                    '２０、延人員
                    データ行 = データ行 & "0000000000000"
                    '２１、延日数
                    データ行 = データ行 & "0000000000000"
                    '入所Ⅲ型
                    '２２、延人員
                    データ行 = データ行 & "0000000000000"
                    '２３、延日数
                    データ行 = データ行 & "0000000000000"
                    '通所
                    '２４、延人員
                    データ行 = データ行 & "0000000000000"
                    '２５、延日数
                    データ行 = データ行 & "0000000000000"
                    '２６、延回数
                    データ行 = データ行 & "0000000000000"
                    '通所Ⅰ型
                    '２７、延人員
                    データ行 = データ行 & "0000000000000"
                    '２８、延日数
                    データ行 = データ行 & "0000000000000"
                    '２９、延回数
                    データ行 = データ行 & "0000000000000"

                    'SORT用
                    keys1(DCNT) = SEIREKI.ToString("yyyy")
                    ' The constant keys2 and keys5 give every row from this method the same
                    ' category and account keys; "10" matches the account field written into the
                    ' record.
                    keys2(DCNT) = "5W0"
                    ' The keys are padded the same way as the record fields, so a prefecture code
                    ' of 7 gives "07" and an insurer code of 12 gives "012". This keeps string
                    ' sorting in numeric order.
                    keys3(DCNT) = Integer.Parse(rsREAD("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Integer.Parse(rsREAD("tb1_HCD")).ToString("000")
                    keys5(DCNT) = "10"

                    'ARYへ
                    ary(DCNT) = データ行

                Loop


            End If

        Catch ex As Exception
            ' The function name is prefixed to the message and the original exception is kept as
            ' the inner one.
            Throw New Exception("FDNWOS10 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure, so the connection's reader is
            ' released before any rethrown error reaches the caller.
            If rsREAD IsNot Nothing Then
                rsREAD.Dispose()
            End If
        End Try

        FDNWOS10 = True
    End Function
#End Region

    ''' <summary>
    ''' Fills column 8 of every SRTWKDSP row with a date built from the year in column 0, and clears
    ''' column 9.
    ''' </summary>
    Public Function SRTDPYM() As Boolean
        SRTDPYM = False
        Try
            If SRTWKDSP Is Nothing Then
                SRTDPYM = False
                Exit Function
            End If
            For cnt As Integer = 0 To SRTWKDSP.GetLength(0) - 1 Step 1
                ' Column 0 is compared as a string, so "25" takes the first offset and "05" takes
                ' the second. The chosen offset from WORK変数 is added to the year, and the sum is
                ' padded to four digits and followed by "/01/01".
                SRTWKDSP(cnt, 8) = IIf(SRTWKDSP(cnt, 0) >= "20", _
              (CDbl(SRTWKDSP(cnt, 0)) + Convert.ToDouble(Refer2("WORK変数", "和暦西暦変換変数", ""))).ToString("0000") & "/01/01", _
              (CDbl(SRTWKDSP(cnt, 0)) + Convert.ToDouble(Refer2("WORK変数", "和暦西暦変数年", ""))).ToString("0000") & "/01/01")
                ' Column 9 is emptied on each row, so any earlier value there is lost.
                SRTWKDSP(cnt, 9) = ""
            Next
            SRTDPYM = True
        Catch ex As Exception
            Throw New Exception("SRTDPYM " & ex.Message, ex)
        End Try
    End Function
    ''' <summary>
    ''' Does the same work as SRTDPYM on SRTWK, writing the date to column 29 and clearing column
    ''' 30.
    ''' </summary>
    Public Function SRTWKYM() As Boolean
        SRTWKYM = False
        Try
            If SRTWK Is Nothing Then
                SRTWKYM = False
                Exit Function
            End If
            For cnt As Integer = 0 To SRTWK.GetLength(0) - 1 Step 1
                ' The branch choice and the offset lookup match SRTDPYM. Refer2 is called for each
                ' row, so a missing or non-numeric setting fails on the first row and is rethrown.
                SRTWK(cnt, 29) = IIf(SRTWK(cnt, 0) >= "20", _
                                     (CDbl(SRTWK(cnt, 0)) + Convert.ToDouble(Refer2("WORK変数", "和暦西暦変換変数", ""))).ToString("0000") & "/01/01", _
                                     (CDbl(SRTWK(cnt, 0)) + Convert.ToDouble(Refer2("WORK変数", "和暦西暦変数年", ""))).ToString("0000") & "/01/01")
                SRTWK(cnt, 30) = ""
            Next
            SRTWKYM = True
        Catch ex As Exception
            Throw New Exception("SRTWKYM " & ex.Message, ex)
        End Try
    End Function
End Class
End Namespace
