' Builds fixed-width E3 records with detail numbers 10, 11 and 12 from NENE3 rows, and appends
' them with their batch keys to arrays held by the partial class. Each function first normalizes
' the prefecture code and the optional insurer code. It then queries NENE3 for the year range with
' master-table filters. For each row it grows ary and keys0 through keys5 by one slot at index
' DCNT and fills that slot. The three functions differ only in the detail number written into the
' record and into keys5, so calling them in turn appends their records one after another under the
' shared counter. Every count field is written as zeros; only the header, the codes and the
' division code vary per row.
Imports System.Data.SqlClient

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    'H30年4月1日以降
#Region "E3_10"
    '支部レコード
    '支部区分コード
    '共済資料番号
    '保健者名/支部名
    Public Function DNE3OS10(g開始年度 As String, g終了年度 As String,
                           gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' Set to True only after the loop completes; any failure inside the Try is rethrown, so
        ' whenever the function returns, it returns True.
        Dim exitCode As Boolean = False
        ' Normalizes the prefecture code to a plain integer string, e.g. "013" becomes "13", so it
        ' can be placed unquoted in the SQL. A non-numeric value throws here, before the Try, so
        ' that error carries no method-name prefix.
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = ToSqlInteger(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        ' An empty insurer code is left as it is and selects every insurer of the prefecture in
        ' the first SQL branch below.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <> "" Then gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = ToSqlInteger(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)

        Dim dr As System.Data.Odbc.OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim recs As String = ""
        SQL = "select "
        SQL &= " tb1.NENDO as tb1_NENDO"
        SQL &= ",tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"
        SQL &= ",tb1.TUKI As tb1_TUKI"
        SQL &= " from NENE3 as tb1 "
        ' Both branches apply the same filters. The year range is compared as quoted strings, with
        ' single quotes doubled. The insurer must exist in 保険者マスタ for the same prefecture, its
        ' 報告マスタ N_FPD must equal 1, and HCD must not be any of 901 through 914. Only the second
        ' branch also pins tb1.HCD to the requested insurer.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL &= " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
                                              "  and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " " &
                                              "and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  " &
                                              "and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " &
                                              "and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            SQL &= " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
                                       "  and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "" &
                                       "   and   tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " " &
                                       "and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  " &
                                       "and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " &
                                       "and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        Try
            dr = db.ExecuteSql2(SQL, -1)
            ' With no matching rows nothing is appended, DCNT is unchanged, and the function still
            ' returns True.
            If dr.HasRows Then
                Do Until dr.Read = False


                    ' Starts as the default Date, which is exactly what the later wYMD = Nothing
                    ' test detects, so a NULL TUKI leaves the fallback path open.
                    Dim wYMD As Date = New Date
                    If IsDBNull(dr.Item("tb1_TUKI")) = False Then
                        wYMD = dr.Item("tb1_TUKI")
                    End If
                    ' NENDO is read as a Date; its year is the fallback for keys1 when TUKI is
                    ' NULL.
                    Dim tb1_NENDOstart As Date = dr.Item("tb1_NENDO")

                    ' Looks up the insurer's old code. An old code of "0" is treated as none, so
                    ' wHCDtoku falls back to the row's HCD. For example, OLDHCD 45 gives insurer
                    ' field "045", while OLDHCD 0 with HCD 7 gives "007".
                    Dim wHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr.Item("tb1_TCD") & " and " & "HCD=" & dr.Item("tb1_HCD"))
                    If wHCD = "0" Then
                        wHCD = ""
                    End If
                    Dim wHCDtoku As String = IIf(wHCD <> "", wHCD, dr.Item("tb1_HCD"))
                    'ハッシュ値蓄積用
                    'データ繰り返し
                    DCNT += 1
                    ' DCNT is incremented first, so the new record goes into the slot just added
                    ' at the end. Preserve keeps entries appended by earlier rows and earlier
                    ' calls. keys0 is resized to keep its length in step with the other arrays but
                    ' is not assigned here.
                    ReDim Preserve ary(DCNT)
                    'ハッシュ値蓄積用
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    recs = ""
                    '***** MEMBER *****
                    'ﾚｺｰﾄ識別
                    recs &= GetWareki(dr.Item("tb1_NENDO")).Substring(5, 2)
                    recs &= "0000"
                    '都道府県番号
                    recs &= Integer.Parse(dr.Item("tb1_TCD")).ToString("00").ToString
                    '保険者番号
                    recs &= Integer.Parse(wHCDtoku).ToString("000").ToString
                    '記録種目
                    recs &= "E3"
                    '明細番号（記録区分）
                    recs &= "10"
                    '帳票種別
                    recs &= "2"
                    '資料作成日付
                    recs &= Date.Today.ToString("yyMMdd").ToString
                    '資料作成時刻
                    recs &= "0000"
                    '支部区分コード
                    Dim 支部区分 As Boolean
                    支部区分 = (dr.Item("tb1_HCD") = 0 Or dr.Item("tb1_HCD") = 888 Or dr.Item("tb1_HCD") = 999)
                    Dim 支部区分H19 As String = "0"
                    ' The + 0 turns the looked-up DIV into a number before it is stored as a
                    ' Double and later formatted with "0".
                    Dim 支部区分H21 As Double = Refer("保険者マスタ", "DIV", "TCD=" & dr.Item("tb1_TCD") & " And " & "HCD" & "=" & dr.Item("tb1_HCD")) + 0
                    ' HCD 0, 888 or 999 forces division code "0"; any other insurer writes its
                    ' DIV, e.g. DIV 2 gives "2". IIf evaluates both arguments, so the DIV lookup
                    ' runs for every row even when "0" is chosen.
                    recs &= IIf(支部区分, 支部区分H19, 支部区分H21.ToString("0").ToString)
                    '共済資料番号
                    recs &= Space(13)
                    '給付様式
                    recs &= Space(13)
                    '保険者名/支部名
                    recs &= Space(8)
                    '一般被保険者数（60～）
                    recs &= "0000000000000"
                    '一般被扶養者数（60～）
                    recs &= "0000000000000"
                    '任意継続被保険者数（60～）
                    recs &= "0000000000000"
                    '任意継続被扶養者数（60～）
                    recs &= "0000000000000"
                    '特退被保険者数（60～）
                    recs &= "0000000000000"
                    '特退被扶養者数（60～）
                    recs &= "0000000000000"
                    '本人加入者総数（60～）
                    recs &= "0000000000000"
                    '家族加入者総数（60～）
                    recs &= "0000000000000"
                    '計加入者総数（60～）
                    recs &= "0000000000000"
                    '一般被保険者数（40~59）
                    recs &= "0000000000000"
                    '一般被扶養者数（40~59）
                    recs &= "0000000000000"
                    '任意継続被保険者数（40~59）
                    recs &= "0000000000000"
                    '任意継続被扶養者数（40~59）
                    recs &= "0000000000000"
                    '本人加入者総数（40～59）
                    recs &= "0000000000000"
                    '家族加入者総数（40～59）
                    recs &= "0000000000000"
                    '★バッチファイル名
                    If wYMD = Nothing Then
                        ' wYMD and tb1_NENDOstart are set from each row, so every record
                        ' gets the keys1 year of its own row.
                        keys1(DCNT) = tb1_NENDOstart.ToString("yyyy")
                    Else
                        ' A non-null TUKI takes priority over NENDO. For example, TUKI in 2019
                        ' with NENDO in 2018 gives keys1 "2019"; only a NULL TUKI falls back to
                        ' the NENDO year.
                        keys1(DCNT) = wYMD.ToString("yyyy")
                    End If
                    '★メーリング用ｺｰﾄﾞ
                    keys2(DCNT) = "253"
                    '★都道府県コード
                    keys3(DCNT) = Integer.Parse(dr.Item("tb1_TCD")).ToString("00").ToString
                    '★保険者コード
                    keys4(DCNT) = Integer.Parse(wHCDtoku).ToString("000").ToString
                    '★送信日付
                    keys5(DCNT) = "10"
                    ' With a two-digit prefecture, three-digit insurer and one-digit division, the
                    ' record is 256 characters: 27 header characters, 34 spaces and fifteen
                    ' 13-digit zero fields. Longer codes widen it, because the "00" and "000"
                    ' formats pad but never truncate.
                    ary(DCNT) = recs
                Loop
            End If

            ' Reached only when every row was read and appended without an exception.
            exitCode = True
        Catch ex As Exception
            ' Wraps the failure with the method name in front and keeps the original as
            ' InnerException. Rows appended before the failure stay in the arrays, and DCNT stays
            ' advanced.
            Throw New Exception("DNE3OS10 " & ex.Message, ex)
        Finally
            ' Runs on success and on failure alike, so the reader is released even when a row
            ' throws mid-loop.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        Return exitCode
    End Function
#End Region
#Region "E3_11"
    '支部レコード
    '支部区分コード
    '共済資料番号
    '保健者名/支部名
    Public Function DNE3OS11(g開始年度 As String, g終了年度 As String,
                           gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' Same flow as DNE3OS10. Only the detail number "11" in the record and in keys5 differs,
        ' so records from both calls can sit side by side in the shared arrays.
        Dim exitCode As Boolean = False
        ' Parsing here, outside the Try, means a bad prefecture code fails with the raw parse
        ' error rather than a DNE3OS11-prefixed one.
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = ToSqlInteger(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <> "" Then gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = ToSqlInteger(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)

        Dim dr As System.Data.Odbc.OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim recs As String = ""
        SQL = "select "
        SQL &= " tb1.NENDO as tb1_NENDO"
        SQL &= ",tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"
        SQL &= ",tb1.TUKI As tb1_TUKI"
        SQL &= " from NENE3 as tb1 "
        ' An empty insurer code selects all qualifying insurers of the prefecture; otherwise
        ' tb1.HCD must equal the normalized code.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL &= " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
                                              "  and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " " &
                                              "and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  " &
                                              "and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " &
                                              "and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            SQL &= " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
                                      "  and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "" &
                                      "   and   tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " " &
                                      "and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  " &
                                      "and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " &
                                      "and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        Try
            dr = db.ExecuteSql2(SQL, -1)
            ' An empty result appends nothing and still yields True.
            If dr.HasRows Then
                Do Until dr.Read = False


                    Dim wYMD As Date = New Date
                    If IsDBNull(dr.Item("tb1_TUKI")) = False Then
                        wYMD = dr.Item("tb1_TUKI")
                    End If
                    Dim tb1_NENDOstart As Date = dr.Item("tb1_NENDO")

                    ' OLDHCD "0" is cleared so that the current HCD is used for both the record
                    ' and keys4.
                    Dim wHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr.Item("tb1_TCD") & " and " & "HCD=" & dr.Item("tb1_HCD"))
                    If wHCD = "0" Then
                        wHCD = ""
                    End If
                    Dim wHCDtoku As String = IIf(wHCD <> "", wHCD, dr.Item("tb1_HCD"))
                    'ハッシュ値蓄積用
                    'データ繰り返し
                    DCNT += 1
                    ' Growing every array by one slot at the same DCNT keeps ary and the key
                    ' arrays index-aligned, which the per-record keys rely on.
                    ReDim Preserve ary(DCNT)
                    'ハッシュ値蓄積用
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    recs = ""
                    '***** MEMBER *****
                    'ﾚｺｰﾄ識別
                    recs &= GetWareki(dr.Item("tb1_NENDO")).Substring(5, 2)
                    recs &= "0000"
                    '都道府県番号
                    recs &= Integer.Parse(dr.Item("tb1_TCD")).ToString("00").ToString
                    '保険者番号
                    recs &= Integer.Parse(wHCDtoku).ToString("000").ToString
                    '記録種目
                    recs &= "E3"
                    '明細番号（記録区分）
                    recs &= "11"
                    '帳票種別
                    recs &= "2"
                    '資料作成日付
                    recs &= Date.Today.ToString("yyMMdd").ToString
                    '資料作成時刻
                    recs &= "0000"
                    '支部区分コード
                    Dim 支部区分 As Boolean
                    支部区分 = (dr.Item("tb1_HCD") = 0 Or dr.Item("tb1_HCD") = 888 Or dr.Item("tb1_HCD") = 999)
                    Dim 支部区分H19 As String = "0"
                    ' This lookup runs for every row, including HCD 0, 888 and 999, whose value
                    ' IIf then discards in favour of "0".
                    Dim 支部区分H21 As Double = Refer("保険者マスタ", "DIV", "TCD=" & dr.Item("tb1_TCD") & " And " & "HCD" & "=" & dr.Item("tb1_HCD")) + 0
                    recs &= IIf(支部区分, 支部区分H19, 支部区分H21.ToString("0").ToString)
                    '共済資料番号
                    recs &= Space(13)
                    '給付様式
                    recs &= Space(13)
                    '保険者名/支部名
                    recs &= Space(8)
                    '一般被保険者数（60～）
                    recs &= "0000000000000"
                    '一般被扶養者数（60～）
                    recs &= "0000000000000"
                    '任意継続被保険者数（60～）
                    recs &= "0000000000000"
                    '任意継続被扶養者数（60～）
                    recs &= "0000000000000"
                    '特退被保険者数（60～）
                    recs &= "0000000000000"
                    '特退被扶養者数（60～）
                    recs &= "0000000000000"
                    '本人加入者総数（60～）
                    recs &= "0000000000000"
                    '家族加入者総数（60～）
                    recs &= "0000000000000"
                    '計加入者総数（60～）
                    recs &= "0000000000000"
                    '一般被保険者数（40~59）
                    recs &= "0000000000000"
                    '一般被扶養者数（40~59）
                    recs &= "0000000000000"
                    '任意継続被保険者数（40~59）
                    recs &= "0000000000000"
                    '任意継続被扶養者数（40~59）
                    recs &= "0000000000000"
                    '本人加入者総数（40～59）
                    recs &= "0000000000000"
                    '家族加入者総数（40～59）
                    recs &= "0000000000000"
                    '★バッチファイル名
                    If wYMD = Nothing Then
                        ' Set from each row, so each record gets its own row's year.
                        keys1(DCNT) = tb1_NENDOstart.ToString("yyyy")
                    Else
                        ' Uses the TUKI year whenever TUKI was not NULL in this row.
                        keys1(DCNT) = wYMD.ToString("yyyy")
                    End If
                    '★メーリング用ｺｰﾄﾞ
                    keys2(DCNT) = "253"
                    '★都道府県コード
                    keys3(DCNT) = Integer.Parse(dr.Item("tb1_TCD")).ToString("00").ToString
                    '★保険者コード
                    keys4(DCNT) = Integer.Parse(wHCDtoku).ToString("000").ToString
                    '★送信日付
                    keys5(DCNT) = "11"
                    ' The record is stored last, so a parse failure earlier in the row leaves this
                    ' slot and its key slots partly empty, while DCNT has already counted it.
                    ary(DCNT) = recs
                Loop
            End If

            exitCode = True
        Catch ex As Exception
            ' The message gains the DNE3OS11 prefix, and the inner exception is kept for the
            ' underlying cause.
            Throw New Exception("DNE3OS11 " & ex.Message, ex)
        Finally
            ' Disposes the reader on every exit path from the Try.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        Return exitCode
    End Function
#End Region
#Region "E3_12"
    '支部レコード
    '支部区分コード
    '共済資料番号
    '保健者名/支部名
    Public Function DNE3OS12(g開始年度 As String, g終了年度 As String,
                           gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' Same flow as DNE3OS10 and DNE3OS11, writing detail number "12" into the record and keys5
        ' and appending after whatever those calls already stored.
        Dim exitCode As Boolean = False
        ' A non-numeric or out-of-range prefecture code throws before any query runs.
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = ToSqlInteger(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <> "" Then gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = ToSqlInteger(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)

        Dim dr As System.Data.Odbc.OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim recs As String = ""
        SQL = "select "
        SQL &= " tb1.NENDO as tb1_NENDO"
        SQL &= ",tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"
        SQL &= ",tb1.TUKI As tb1_TUKI"
        SQL &= " from NENE3 as tb1 "
        ' Insurers 901 through 914 are excluded in both branches, even when one of them is
        ' requested explicitly.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL &= " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
                                              "  and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " " &
                                              "and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  " &
                                              "and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " &
                                              "and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            SQL &= " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " &
                                       "  and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "" &
                                       "   and   tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " " &
                                       "and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  " &
                                       "and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " &
                                       "and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        Try
            dr = db.ExecuteSql2(SQL, -1)
            ' No matching rows means no new slots and a True result.
            If dr.HasRows Then
                Do Until dr.Read = False


                    Dim wYMD As Date = New Date
                    If IsDBNull(dr.Item("tb1_TUKI")) = False Then
                        wYMD = dr.Item("tb1_TUKI")
                    End If
                    Dim tb1_NENDOstart As Date = dr.Item("tb1_NENDO")

                    ' When the old code is present and not "0", it replaces HCD in the insurer
                    ' field and keys4, but the division test still uses the row's HCD.
                    Dim wHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr.Item("tb1_TCD") & " and " & "HCD=" & dr.Item("tb1_HCD"))
                    If wHCD = "0" Then
                        wHCD = ""
                    End If
                    Dim wHCDtoku As String = IIf(wHCD <> "", wHCD, dr.Item("tb1_HCD"))
                    'ハッシュ値蓄積用
                    'データ繰り返し
                    DCNT += 1
                    ' The counter is shared with the sibling functions, so the index continues
                    ' from the last record any of them appended.
                    ReDim Preserve ary(DCNT)
                    'ハッシュ値蓄積用
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    recs = ""
                    '***** MEMBER *****
                    'ﾚｺｰﾄ識別
                    recs &= GetWareki(dr.Item("tb1_NENDO")).Substring(5, 2)
                    recs &= "0000"
                    '都道府県番号
                    recs &= Integer.Parse(dr.Item("tb1_TCD")).ToString("00").ToString
                    '保険者番号
                    recs &= Integer.Parse(wHCDtoku).ToString("000").ToString
                    '記録種目
                    recs &= "E3"
                    '明細番号（記録区分）
                    recs &= "12"
                    '帳票種別
                    recs &= "2"
                    '資料作成日付
                    recs &= Date.Today.ToString("yyMMdd").ToString
                    '資料作成時刻
                    recs &= "0000"
                    '支部区分コード
                    Dim 支部区分 As Boolean
                    支部区分 = (dr.Item("tb1_HCD") = 0 Or dr.Item("tb1_HCD") = 888 Or dr.Item("tb1_HCD") = 999)
                    Dim 支部区分H19 As String = "0"
                    Dim 支部区分H21 As Double = Refer("保険者マスタ", "DIV", "TCD=" & dr.Item("tb1_TCD") & " And " & "HCD" & "=" & dr.Item("tb1_HCD")) + 0
                    ' For example, HCD 999 gives "0", while HCD 120 with DIV 3 gives "3".
                    recs &= IIf(支部区分, 支部区分H19, 支部区分H21.ToString("0").ToString)
                    '共済資料番号
                    recs &= Space(13)
                    '給付様式
                    recs &= Space(13)
                    '保険者名/支部名
                    recs &= Space(8)
                    '一般被保険者数（60～）
                    recs &= "0000000000000"
                    '一般被扶養者数（60～）
                    recs &= "0000000000000"
                    '任意継続被保険者数（60～）
                    recs &= "0000000000000"
                    '任意継続被扶養者数（60～）
                    recs &= "0000000000000"
                    '特退被保険者数（60～）
                    recs &= "0000000000000"
                    '特退被扶養者数（60～）
                    recs &= "0000000000000"
                    '本人加入者総数（60～）
                    recs &= "0000000000000"
                    '家族加入者総数（60～）
                    recs &= "0000000000000"
                    '計加入者総数（60～）
                    recs &= "0000000000000"
                    '一般被保険者数（40~59）
                    recs &= "0000000000000"
                    '一般被扶養者数（40~59）
                    recs &= "0000000000000"
                    '任意継続被保険者数（40~59）
                    recs &= "0000000000000"
                    '任意継続被扶養者数（40~59）
                    recs &= "0000000000000"
                    '本人加入者総数（40～59）
                    recs &= "0000000000000"
                    '家族加入者総数（40～59）
                    recs &= "0000000000000"
                    '★バッチファイル名
                    If wYMD = Nothing Then
                        ' Set from each row, so each record gets its own row's year.
                        keys1(DCNT) = tb1_NENDOstart.ToString("yyyy")
                    Else
                        keys1(DCNT) = wYMD.ToString("yyyy")
                    End If
                    '★メーリング用ｺｰﾄﾞ
                    keys2(DCNT) = "253"
                    '★都道府県コード
                    keys3(DCNT) = Integer.Parse(dr.Item("tb1_TCD")).ToString("00").ToString
                    '★保険者コード
                    keys4(DCNT) = Integer.Parse(wHCDtoku).ToString("000").ToString
                    '★送信日付
                    keys5(DCNT) = "12"
                    ' keys1 to keys5 for this slot are already set when the record is stored, so
                    ' each record and its keys share index DCNT.
                    ary(DCNT) = recs
                Loop
            End If

            exitCode = True
        Catch ex As Exception
            ' The DNE3OS12 prefix identifies which of the three functions failed when they run in
            ' sequence.
            Throw New Exception("DNE3OS12 " & ex.Message, ex)
        Finally
            ' Releases the reader whether the loop finished or threw.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        Return exitCode
    End Function
#End Region
    ''' <summary>
    ''' Parses with NumberStyles.Integer, which allows surrounding whitespace and a leading sign,
    ''' and formats with the invariant culture, so the result is digits with an optional minus, e.g.
    ''' " 013 " becomes "13". Non-numeric text throws FormatException, and values outside Int32
    ''' throw OverflowException.
    ''' </summary>
    Private Shared Function ToSqlInteger(value As String) As String
        Return Integer.Parse(value, System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function
End Class
End Namespace
