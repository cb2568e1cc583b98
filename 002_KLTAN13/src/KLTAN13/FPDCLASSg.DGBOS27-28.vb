' Builds fixed-width "B" header records for two form classes, 27 and 28, from monthly rows of
' GETUB02 and adds them to arrays shared across FPDCLASSg. DGBOS27 and DGBOS28 run the same query
' and build the same record; they differ only in the class digits written into the record and into
' keys5. Each method selects rows in a TUKI range for one TCD, and optionally one HCD. It keeps
' rows that have a matching 保険者マスタ entry and a 報告マスタ.G_FPD of 1, then grows ary and keys0 to keys5
' by one slot per row. DCNT is incremented and never reset here, so calling both methods in turn
' leaves the 27 and 28 records side by side in the same arrays.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Returns True whenever the loop finishes. It returns True even when no rows match, so callers
    ''' detect an empty result by DCNT not moving, not by the return value. Any failure comes out as
    ''' an exception, so False is never returned.
    ''' </summary>
    Public Function DGBOS27(ByVal g開始年月 As String, ByVal g終了年月 As String, _
                           ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim rtn As Boolean = False
        Dim dbread As OdbcDataReader = Nothing
        Dim StrSQL As String = ""
        Dim ﾃﾞｰﾀﾚｺｰﾄﾞ As String = ""
        '１行目
        'ヘッダーレコード共通
        StrSQL = "select "
        ' The select uses tb1_ aliases because the loop reads every column by these alias names.
        ' Renaming one here means changing every dbread(...) lookup below.
        StrSQL = StrSQL & " tb1.NENDO as tb1_NENDO"
        StrSQL = StrSQL & ",tb1.TUKI as tb1_TUKI"
        StrSQL = StrSQL & ",tb1.TCD as tb1_TCD"
        StrSQL = StrSQL & ",tb1.HCD as tb1_HCD"
        StrSQL = StrSQL & " from GETUB02 as tb1 "

        ' An empty insurer number selects every HCD of the prefecture, and a non-empty one limits
        ' the query to that HCD. TCD and HCD pass through Val, so "07" is written as 7, " 13" as
        ' 13, and text that isn't numeric as 0. The TUKI bounds are quoted after single quotes are
        ' doubled.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            StrSQL = StrSQL & " where " _
                            & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " _
                            & "  and  " _
                            & " tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " " _
                            & "and  " _
                            & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                            & " and  " _
                            & " (select G_FPD from 報告マスタ where  TCD=tb1.TCD " _
                            & "  and  " _
                            & " HCD=tb1.HCD)=1 and " _
                            & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and" _
                            & " tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and" _
                            & " tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and" _
                            & " tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and" _
                            & " tb1.HCD<>'913' and tb1.HCD<>'914') " _
                            & "  and" _
                            & " tb1.NENDO >= '2018/01/01'"


        Else
            ' This branch repeats the filter above with one more condition on HCD. Any change to
            ' the shared conditions must be made in both branches, and in DGBOS28 too.
            StrSQL = StrSQL & " where " _
                            & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " _
                            & "  and  " _
                            & " tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " " _
                            & "  and  " _
                            & " tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & " " _
                            & "and  " _
                            & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                            & " and  " _
                            & " (select G_FPD from 報告マスタ where  TCD=tb1.TCD " _
                            & "  and  " _
                            & " HCD=tb1.HCD)=1 and " _
                            & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and" _
                            & " tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and" _
                            & " tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and" _
                            & " tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and" _
                            & " tb1.HCD<>'913' and tb1.HCD<>'914') " _
                            & "  and" _
                            & " tb1.NENDO >= '2018/01/01'"

        End If
        rtn = False
        Try
            ' When the reader has no rows, the arrays and DCNT are left untouched.
            dbread = db.ExecuteSql2(StrSQL)
            If dbread.HasRows Then
                Do While dbread.Read
                    Dim bd As DateTime
                    Dim ﾚｾ作成 As String
                    Dim tb1_年度 As DateTime
                    ' TUKI and NENDO are converted to DateTime here. A NULL in either column fails
                    ' the conversion and ends up in the Catch below.
                    bd = dbread("tb1_TUKI")
                    tb1_年度 = dbread("tb1_NENDO")
                    ﾚｾ作成 = Refer("保険者マスタ", "OLDHCD", "TCD=" & dbread("tb1_TCD") & " and " & "HCD=" & dbread("tb1_HCD"))
                    ' An OLDHCD of "0" counts as no old number, so the row's own HCD is used. For
                    ' example, OLDHCD "0" with HCD 123 gives "123", and OLDHCD "45" gives "45",
                    ' which is padded to "045" later.
                    If ﾚｾ作成 = "0" Then
                        ﾚｾ作成 = ""
                    End If
                    ' ﾚｾ作成NO must parse as an integer, because both the record and keys4 pass it
                    ' through Integer.Parse. Text that isn't numeric throws there.
                    Dim ﾚｾ作成NO As String
                    ﾚｾ作成NO = IIf(ﾚｾ作成 <> "", ﾚｾ作成, dbread("tb1_HCD"))

                    ' DCNT is a counter shared with the rest of the class. Each row raises it by
                    ' one, and every array is re-sized to that upper bound with Preserve, so
                    ' earlier slots survive. keys0 is grown but not filled by this method.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)              '----請求書情報----
                    ReDim Preserve keys0(DCNT)              '----件数
                    ReDim Preserve keys1(DCNT)              '----サービス提供年月
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)              '----都道府県コード
                    ReDim Preserve keys4(DCNT)              '----保険者番号
                    ' The record is then joined in this order: GetWareki(NENDO) characters 5–6,
                    ' GetWarekiYM(TUKI) characters 5–8, TCD as 2 digits, ﾚｾ作成NO as 3 digits, "B ",
                    ' the class, "1", today's yyMMdd, the TUKI part again, then DIV or a space, 34
                    ' spaces, and sixteen blocks of 13 zeros. DIV is used only when HCD lies
                    ' between "001" and "887", so HCD 123 takes DIV while 888 or 999 takes the
                    ' space. Without that field the record is 268 characters long.
                    ReDim Preserve keys5(DCNT)
                    'ヘッダ作成--------------------------------------------
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ""
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & GetWareki(dbread("tb1_NENDO")).Substring(5, 2)
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & GetWarekiYM(dbread("tb1_TUKI")).Substring(5, 4)
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & Integer.Parse(dbread("tb1_TCD")).ToString("00").ToString
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & Integer.Parse(ﾚｾ作成NO).ToString("000").ToString
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & "B " 'B（データ種別）+スペース
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & "27" '申請書区分（27 / 28）
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & "1"  '請求種別（1.月次 / 2.単月再請求 / 7.過誤調整 / 8.取下再請求）
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & DateTime.Today.ToString("yyMMdd").ToString '電算処理日付
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & GetWarekiYM(dbread("tb1_TUKI")).Substring(5, 4) '請求月
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & IIf(((dbread("tb1_HCD") >= "001" And dbread("tb1_HCD") <= "887")), Refer("保険者マスタ", "DIV", "TCD=" & dbread("tb1_TCD") & " and " & "HCD" & "=" & dbread("tb1_HCD")), " ")  'データ種別
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & "             "
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & "             "
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & "        "
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & "0000000000000"
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & "0000000000000"
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & "0000000000000"
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & "0000000000000"
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & "0000000000000"
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & "0000000000000"
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & "0000000000000"
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & "0000000000000"
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & "0000000000000"
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & "0000000000000"
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & "0000000000000"
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & "0000000000000"
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & "0000000000000"
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & "0000000000000"
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & "0000000000000"

                    ' keys1 holds the four-digit year of TUKI, so a TUKI in April 2019 gives
                    ' "2019".
                    If IsDBNull(bd) Then
                        keys1(DCNT) = tb1_年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = bd.ToString("yyyy")
                    End If
                    ' keys2 starts with "1" when the TUKI month is 04 or 05 and the TUKI year
                    ' differs from the NENDO year, and with "2" otherwise. It ends with a digit
                    ' picked from HCD: 0 gives 1, 999 gives 2, 888 gives 3, and any other value
                    ' gives 4. For example, TUKI 2019-04 with a NENDO year of 2018 and HCD 123
                    ' gives "1B4", and TUKI 2019-06 with HCD 888 gives "2B3".
                    keys2(DCNT) = IIf((bd.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or bd.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And _
                                   ((tb1_年度.ToString("yyyyMMdd").ToString.Substring(0, 4) <> bd.ToString("yyyyMMdd").ToString.Substring(0, 4))), _
                                   IIf(dbread("tb1_HCD") = 0, "1B1", _
                                        IIf(dbread("tb1_HCD") = 999, "1B2", _
                                            IIf(dbread("tb1_HCD") = 888, "1B3", "1B4"))), _
                                   IIf(dbread("tb1_HCD") = 0, "2B1", _
                                        IIf(dbread("tb1_HCD") = 999, "2B2", _
                                            IIf(dbread("tb1_HCD") = 888, "2B3", "2B4"))))
                    ' keys3 and keys4 repeat the TCD and number fields of the record, so ary and
                    ' the keys arrays describe the same row at index DCNT.
                    keys3(DCNT) = Integer.Parse(dbread("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(ﾚｾ作成NO).ToString("000").ToString
                    ' This class code must match the "27" written into the record above.
                    keys5(DCNT) = "27"
                    ' The record is stored last. If an exception is thrown earlier in the row, the
                    ' keys slot for this index can be partly filled while ary(DCNT) stays empty.
                    ary(DCNT) = ﾃﾞｰﾀﾚｺｰﾄﾞ

                Loop
            End If
        Catch ex As Exception
            ' The method name is prefixed to the message and the first exception is kept as
            ' InnerException. Rows added before the failure stay in the arrays, and DCNT is not
            ' reduced.
            Throw New Exception("DGBOS27 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finishes or throws.
            If dbread IsNot Nothing Then
                dbread.Dispose()
            End If
        End Try
        ' This line is reached only when no exception escaped the Try.
        rtn = True
        Return rtn

    End Function

    ''' <summary>
    ''' DGBOS28 repeats DGBOS27 line for line, with "28" in the record and in keys5. Keep the two in
    ''' step, because callers can mix their output in the same arrays.
    ''' </summary>
    Public Function DGBOS28(ByVal g開始年月 As String, ByVal g終了年月 As String, _
                           ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim rtn As Boolean = False
        Dim dbread As OdbcDataReader = Nothing
        Dim StrSQL As String = ""
        Dim ﾃﾞｰﾀﾚｺｰﾄﾞ As String = ""
        '１行目
        'ヘッダーレコード共通
        StrSQL = "select "
        StrSQL = StrSQL & " tb1.NENDO as tb1_NENDO"
        StrSQL = StrSQL & ",tb1.TUKI as tb1_TUKI"
        StrSQL = StrSQL & ",tb1.TCD as tb1_TCD"
        StrSQL = StrSQL & ",tb1.HCD as tb1_HCD"
        StrSQL = StrSQL & " from GETUB02 as tb1 "

        ' The insurer filter works the same way as in DGBOS27: an empty number means all insurers
        ' of the TCD.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            StrSQL = StrSQL & " where " _
                            & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " _
                            & "  and  " _
                            & " tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " " _
                            & "and  " _
                            & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                            & " and  " _
                            & " (select G_FPD from 報告マスタ where  TCD=tb1.TCD " _
                            & "  and  " _
                            & " HCD=tb1.HCD)=1 and " _
                            & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and" _
                            & " tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and" _
                            & " tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and" _
                            & " tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and" _
                            & " tb1.HCD<>'913' and tb1.HCD<>'914') " _
                            & "  and" _
                            & " tb1.NENDO >= '2018/01/01'"

        Else
            ' The HCD limit here again goes through Val, so a value such as "0123" matches HCD
            ' 123.
            StrSQL = StrSQL & " where " _
                            & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " _
                            & "  and  " _
                            & " tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " " _
                            & "  and  " _
                            & " tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & " " _
                            & "and  " _
                            & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                            & " and  " _
                            & " (select G_FPD from 報告マスタ where  TCD=tb1.TCD " _
                            & "  and  " _
                            & " HCD=tb1.HCD)=1 and " _
                            & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and" _
                            & " tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and" _
                            & " tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and" _
                            & " tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and" _
                            & " tb1.HCD<>'913' and tb1.HCD<>'914') " _
                            & "  and" _
                            & " tb1.NENDO >= '2018/01/01'"

        End If
        rtn = False
        Try
            ' ExecuteSql2 returns an open reader. The Finally block below always disposes it.
            dbread = db.ExecuteSql2(StrSQL)
            If dbread.HasRows Then
                Do While dbread.Read
                    Dim bd As DateTime
                    Dim ﾚｾ作成 As String
                    Dim tb1_年度 As DateTime
                    bd = dbread("tb1_TUKI")
                    tb1_年度 = dbread("tb1_NENDO")
                    ﾚｾ作成 = Refer("保険者マスタ", "OLDHCD", "TCD=" & dbread("tb1_TCD") & " and " & "HCD=" & dbread("tb1_HCD"))
                    If ﾚｾ作成 = "0" Then
                        ﾚｾ作成 = ""
                    End If
                    Dim ﾚｾ作成NO As String
                    ﾚｾ作成NO = IIf(ﾚｾ作成 <> "", ﾚｾ作成, dbread("tb1_HCD"))

                    ' This continues numbering from wherever DGBOS27 or other code left DCNT. If
                    ' DCNT is 5 before the first row here, that row lands at index 6.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)              '----請求書情報----
                    ReDim Preserve keys0(DCNT)              '----件数
                    ReDim Preserve keys1(DCNT)              '----サービス提供年月
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)              '----都道府県コード
                    ReDim Preserve keys4(DCNT)              '----保険者番号
                    ReDim Preserve keys5(DCNT)
                    'ヘッダ作成--------------------------------------------
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ""
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & GetWareki(dbread("tb1_NENDO")).Substring(5, 2)
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & GetWarekiYM(dbread("tb1_TUKI")).Substring(5, 4)
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & Integer.Parse(dbread("tb1_TCD")).ToString("00").ToString
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & Integer.Parse(ﾚｾ作成NO).ToString("000").ToString
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & "B " 'B（データ種別）+スペース
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & "28" '申請書区分（27 / 28）
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & "1"  '請求種別（1.月次 / 2.単月再請求 / 7.過誤調整 / 8.取下再請求）
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & DateTime.Today.ToString("yyMMdd").ToString '電算処理日付
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & GetWarekiYM(dbread("tb1_TUKI")).Substring(5, 4) '請求月
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & IIf(((dbread("tb1_HCD") >= "001" And dbread("tb1_HCD") <= "887")), Refer("保険者マスタ", "DIV", "TCD=" & dbread("tb1_TCD") & " and " & "HCD" & "=" & dbread("tb1_HCD")), " ")  'データ種別
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & "             "
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & "             "
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & "        "
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & "0000000000000"
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & "0000000000000"
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & "0000000000000"
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & "0000000000000"
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & "0000000000000"
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & "0000000000000"
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & "0000000000000"
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & "0000000000000"
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & "0000000000000"
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & "0000000000000"
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & "0000000000000"
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & "0000000000000"
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & "0000000000000"
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & "0000000000000"
                    ﾃﾞｰﾀﾚｺｰﾄﾞ = ﾃﾞｰﾀﾚｺｰﾄﾞ & "0000000000000"

                    ' The year written here is TUKI's year, as in DGBOS27.
                    If IsDBNull(bd) Then
                        keys1(DCNT) = tb1_年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = bd.ToString("yyyy")
                    End If
                    ' The same 1B/2B rule applies. For example, TUKI 2020-05 with a NENDO year of
                    ' 2019 and HCD 0 gives "1B1", and TUKI 2020-05 with a NENDO year of 2020 gives
                    ' "2B1".
                    keys2(DCNT) = IIf((bd.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or bd.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And _
                                   ((tb1_年度.ToString("yyyyMMdd").ToString.Substring(0, 4) <> bd.ToString("yyyyMMdd").ToString.Substring(0, 4))), _
                                   IIf(dbread("tb1_HCD") = 0, "1B1", _
                                        IIf(dbread("tb1_HCD") = 999, "1B2", _
                                            IIf(dbread("tb1_HCD") = 888, "1B3", "1B4"))), _
                                   IIf(dbread("tb1_HCD") = 0, "2B1", _
                                        IIf(dbread("tb1_HCD") = 999, "2B2", _
                                            IIf(dbread("tb1_HCD") = 888, "2B3", "2B4"))))
                    keys3(DCNT) = Integer.Parse(dbread("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(ﾚｾ作成NO).ToString("000").ToString
                    ' This distinguishes these slots from DGBOS27's "27" slots when both sets
                    ' share the arrays.
                    keys5(DCNT) = "28"
                    ary(DCNT) = ﾃﾞｰﾀﾚｺｰﾄﾞ

                Loop
            End If
        Catch ex As Exception
            ' Wrapping with "DGBOS28 " shows which of the two matching methods failed.
            Throw New Exception("DGBOS28 " & ex.Message, ex)
        Finally
            If dbread IsNot Nothing Then
                dbread.Dispose()
            End If
        End Try
        ' On a normal return the result is True, the same as in DGBOS27.
        rtn = True
        Return rtn

    End Function
End Class
End Namespace
