' Builds fixed-width report records of kind B3 with sub-codes 08, 09 and 10 from rows of NENB3,
' and appends them to the class's shared arrays ary and keys0 through keys5 while advancing the
' shared counter DCNT. Each of the three functions takes a year range, a prefecture number and an
' optional insurer number, then queries NENB3 filtered through the insurer and report master
' tables. For each row it uses the insurer's old code when one is set, formats one record, and
' stores its key fields at the same index. The three functions differ only in the sub-code written
' to the record and to keys5. DCNT is never reset here, so calling them in sequence accumulates
' all their rows into the same arrays.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    '介護B3OS08
    Public Function DNB3OS08( _
       ByVal g開始年度 As String, _
       ByVal g終了年度 As String, _
       ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, _
       ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String _
        ) As Boolean
        '
        Dim sql As String = ""
        ' wk ends up as the insurer code printed in the record and in keys4. It is the old code
        ' from the insurer master when that is non-empty and not "0", and otherwise the row's own
        ' HCD.
        Dim wk As String = ""
        Dim w1 As String = ""
        Dim outRec As String = ""
        Dim rec As OdbcDataReader = Nothing
        '
        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.TUKI As tb1_TUKI"
        sql &= " from NENB3 as tb1 "

        ' With no insurer number, every insurer of the prefecture in the year range is selected.
        ' Quotes in the year strings are doubled so they stay inside their SQL literals. CLng
        ' turns the prefecture number into digits and throws on non-numeric input; this happens
        ' before the Try, so that error reaches the caller without the function-name prefix. A row
        ' passes only if a matching 保険者マスタ row exists, the 報告マスタ N_FPD for that TCD and HCD is 1
        ' (a missing row gives NULL and drops the row), and HCD is none of the strings 901 to 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql &= " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" _
                & "   and" _
                & "   tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" _
                & " and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD" _
                & " and TCD=tb1.TCD)" _
                & "  and " _
                & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD" _
                & "   and" _
                & "   HCD=tb1.HCD)=1" _
                & " and" _
                & "  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' " _
                & "and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' " _
                & "and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' " _
                & "and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Same filter as above plus tb1.HCD equal to the insurer number; because of CLng, an
            ' insurer number of "012" is emitted as 12.
            sql &= " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" _
                & "   and" _
                & "   tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" _
                & "   and" _
                & "   tb1.HCD=" & CLng(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & "" _
                & " and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD" _
                & " and TCD=tb1.TCD)" _
                & "  and " _
                & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD" _
                & "   and" _
                & "   HCD=tb1.HCD)=1" _
                & " and" _
                & "  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' " _
                & "and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' " _
                & "and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' " _
                & "and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If

        ' dt1 holds TUKI, or the zero DateTime when TUKI is NULL; dtw1 holds NENDO, the fallback
        ' for the year key.
        Dim dt1 As DateTime
        Dim dtw1 As DateTime
        Dim db1 As Double
        Dim bl1 As Boolean
        Dim bc1 As String

        ' The Catch rethrows, so this False never reaches the caller: the function either returns
        ' True or throws. A query with no rows still returns True and appends nothing.
        DNB3OS08 = False

        Try
            rec = db.ExecuteSql2(sql, -1)
            If rec.HasRows Then
                While rec.Read
                    ' New DateTime(0) equals Date.MinValue, which is how the year-key step detects
                    ' a NULL TUKI.
                    dt1 = New DateTime(0)
                    If IsDBNull(rec("tb1_TUKI")) = False Then
                        ' A non-NULL TUKI must convert to DateTime; otherwise the error is wrapped
                        ' by the Catch.
                        dt1 = rec("tb1_TUKI")
                    End If
                    ' NENDO must also convert to DateTime, and the same column feeds GetWareki for
                    ' the record's first field.
                    dtw1 = rec("tb1_NENDO")
                    ' OLDHCD is looked up by HCD within the prefecture.
                    w1 = Refer("保険者マスタ", "OLDHCD", "TCD=" & rec("tb1_TCD") & " and " & "HCD=" & rec("tb1_HCD"))
                    ' A stored old code of "0" counts as none, so the current HCD is used instead.
                    If w1 = "0" Then
                        w1 = ""
                    End If

                    wk = IIf(w1 <> "", w1, rec("tb1_HCD"))
                    ' DCNT is shared class state, so each row goes to the next index after
                    ' whatever earlier calls left. All seven arrays are grown to the same upper
                    ' bound so an index in ary lines up with the same index in every key array.
                    ' keys0 is grown but not written by this function.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)


                    'レコードデータ
                    outRec = ""

                    ' Record layout, left to right: two characters from index 5 of GetWareki's
                    ' result, four zeros, two-digit prefecture, three-digit insurer, "B3",
                    ' sub-code, "2", today as yyMMdd, four zeros, division field, 34 spaces, and
                    ' fifteen 13-digit zero fields. With a one-digit division value this totals
                    ' 2+4+2+3+2+2+1+6+4+1+34+195 = 256 characters.
                    outRec &= GetWareki(rec("tb1_NENDO")).Substring(5, 2)
                    outRec &= "0000"
                    ' The "00" format pads the parsed prefecture, so TCD 1 becomes "01".
                    outRec &= Integer.Parse(rec("tb1_TCD")).ToString("00").ToString

                    ' wk is a String holding either the OLDHCD text or the HCD converted by IIf.
                    ' For example, "12" becomes "012", and a non-numeric old code throws here and
                    ' is rethrown with the function name.
                    outRec &= Integer.Parse(wk).ToString("000").ToString
                    '３－２ 帳票種類コード 2 2～ 3 「B3」固定
                    outRec &= "B3"
                    ' Sub-code 08, which is also stored in keys5 for this row.
                    outRec &= "08"

                    '縦の集計列 2区分
                    outRec &= "2"


                    '作成年月日
                    outRec &= Date.Today.ToString("yyMMdd").ToString
                    outRec &= "0000"

                    ' For HCD 0, 888 or 999 the division field is forced to "0"; for any other HCD
                    ' the DIV value looked up next is written.
                    bl1 = rec("tb1_HCD") = 0 Or rec("tb1_HCD") = 888 Or rec("tb1_HCD") = 999
                    bc1 = "0"
                    ' The DIV lookup runs for every row, including the codes that will not use it;
                    ' adding 0 makes the looked-up value numeric before it is stored as a Double.
                    db1 = Refer("保険者マスタ", "DIV", "TCD=" & rec("tb1_TCD") & " And " & "HCD" & "=" & rec("tb1_HCD")) + 0

                    ' IIf evaluates both branches, so db1 is formatted on every row; the "0"
                    ' format gives a whole number, e.g. DIV 2 yields "2".
                    outRec &= IIf(bl1, bc1, db1.ToString("0").ToString)
                    ' 13 + 13 + 8 spaces form one 34-character blank area.
                    outRec &= "             "
                    outRec &= "             "
                    outRec &= "        "

                    ' Fifteen 13-character zero fields, 195 characters in all; no counts are
                    ' filled in by this function.
                    outRec &= "0000000000000"
                    outRec &= "0000000000000"
                    outRec &= "0000000000000"
                    outRec &= "0000000000000"
                    outRec &= "0000000000000"
                    outRec &= "0000000000000"
                    outRec &= "0000000000000"
                    outRec &= "0000000000000"
                    outRec &= "0000000000000"
                    outRec &= "0000000000000"
                    outRec &= "0000000000000"
                    outRec &= "0000000000000"
                    outRec &= "0000000000000"
                    outRec &= "0000000000000"
                    outRec &= "0000000000000"

                    '################
                    '中間ファイル作成時に利用するキー保持用
                    '################
                    '年度
                    If dt1 = Date.MinValue Then
                        ' Year key: the four-digit year of TUKI when present, otherwise of NENDO.
                        ' keys2 to keys5 then hold a fixed "223", the padded prefecture, the
                        ' padded insurer and the sub-code, matching the record's fields at the
                        ' same index.
                        keys1(DCNT) = dtw1.ToString("yyyy")
                    Else
                        keys1(DCNT) = dt1.ToString("yyyy")
                    End If

                    '### 帳票種類固定3桁
                    keys2(DCNT) = "223"
                    '####　都道府県
                    keys3(DCNT) = Integer.Parse(rec("tb1_TCD")).ToString("00").ToString
                    '#### 保険者番号
                    keys4(DCNT) = Integer.Parse(wk).ToString("000").ToString
                    '#### 帳票種類コード
                    keys5(DCNT) = "08"
                    'aryに書き込み
                    ary(DCNT) = outRec
                End While
            End If
            'ここまでデータ処理#########################################

        Catch ex As Exception
            ' The message gains the function name, and the original exception stays as
            ' InnerException.
            Throw New Exception("DNB3OS08 " + ex.Message, ex)
        Finally
            ' Runs on success and on error, so the reader is released either way; rec is still
            ' Nothing if ExecuteSql2 itself throws.
            If rec IsNot Nothing Then
                rec.Dispose()
            End If
        End Try

        ' Reached only when no exception escaped the Try.
        DNB3OS08 = True
    End Function

    '介護B3OS09
    Public Function DNB3OS09( _
       ByVal g開始年度 As String, _
       ByVal g終了年度 As String, _
       ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, _
       ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String _
        ) As Boolean
        '
        Dim sql As String = ""
        ' As in DNB3OS08, wk becomes the old insurer code when one is set, and otherwise the row's
        ' HCD.
        Dim wk As String = ""
        Dim w1 As String = ""
        Dim outRec As String = ""
        Dim rec As OdbcDataReader = Nothing
        '
        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.TUKI As tb1_TUKI"
        sql &= " from NENB3 as tb1 "

        ' Same WHERE text as DNB3OS08 in both branches; only the insurer-number branch adds the
        ' HCD condition.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql &= " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" _
                & "   and" _
                & "   tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" _
                & " and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD" _
                & " and TCD=tb1.TCD)" _
                & "  and " _
                & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD" _
                & "   and" _
                & "   HCD=tb1.HCD)=1" _
                & " and" _
                & "  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' " _
                & "and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' " _
                & "and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' " _
                & "and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            sql &= " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" _
                & "   and" _
                & "   tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" _
                & "   and" _
                & "   tb1.HCD=" & CLng(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & "" _
                & " and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD" _
                & " and TCD=tb1.TCD)" _
                & "  and " _
                & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD" _
                & "   and" _
                & "   HCD=tb1.HCD)=1" _
                & " and" _
                & "  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' " _
                & "and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' " _
                & "and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' " _
                & "and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If

        Dim dt1 As DateTime
        Dim dtw1 As DateTime
        Dim db1 As Double
        Dim bl1 As Boolean
        Dim bc1 As String

        ' False is never returned, because errors are rethrown and success ends with True.
        DNB3OS09 = False

        Try
            rec = db.ExecuteSql2(sql, -1)
            If rec.HasRows Then
                While rec.Read
                    ' Zero ticks equals Date.MinValue, the marker for a NULL TUKI checked at the
                    ' year key.
                    dt1 = New DateTime(0)
                    If IsDBNull(rec("tb1_TUKI")) = False Then
                        dt1 = rec("tb1_TUKI")
                    End If
                    dtw1 = rec("tb1_NENDO")
                    w1 = Refer("保険者マスタ", "OLDHCD", "TCD=" & rec("tb1_TCD") & " and " & "HCD=" & rec("tb1_HCD"))
                    ' An old code of "0" means none.
                    If w1 = "0" Then
                        w1 = ""
                    End If

                    wk = IIf(w1 <> "", w1, rec("tb1_HCD"))
                    ' Continues from the shared DCNT, so rows added by an earlier DNB3OS08 call
                    ' keep their lower indexes.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)


                    'レコードデータ
                    outRec = ""

                    outRec &= GetWareki(rec("tb1_NENDO")).Substring(5, 2)
                    outRec &= "0000"
                    outRec &= Integer.Parse(rec("tb1_TCD")).ToString("00").ToString

                    outRec &= Integer.Parse(wk).ToString("000").ToString
                    '３－２ 帳票種類コード 2 2～ 3 「B3」固定
                    outRec &= "B3"
                    ' Sub-code 09, repeated in keys5 so the record and its key agree.
                    outRec &= "09"

                    '縦の集計列 2区分
                    outRec &= "2"


                    '作成年月日
                    outRec &= Date.Today.ToString("yyMMdd").ToString
                    outRec &= "0000"

                    ' Codes 0, 888 and 999 get division "0" instead of the looked-up DIV.
                    bl1 = rec("tb1_HCD") = 0 Or rec("tb1_HCD") = 888 Or rec("tb1_HCD") = 999
                    bc1 = "0"
                    db1 = Refer("保険者マスタ", "DIV", "TCD=" & rec("tb1_TCD") & " And " & "HCD" & "=" & rec("tb1_HCD")) + 0

                    outRec &= IIf(bl1, bc1, db1.ToString("0").ToString)
                    outRec &= "             "
                    outRec &= "             "
                    outRec &= "        "

                    ' Same 195-character zero block as DNB3OS08.
                    outRec &= "0000000000000"
                    outRec &= "0000000000000"
                    outRec &= "0000000000000"
                    outRec &= "0000000000000"
                    outRec &= "0000000000000"
                    outRec &= "0000000000000"
                    outRec &= "0000000000000"
                    outRec &= "0000000000000"
                    outRec &= "0000000000000"
                    outRec &= "0000000000000"
                    outRec &= "0000000000000"
                    outRec &= "0000000000000"
                    outRec &= "0000000000000"
                    outRec &= "0000000000000"
                    outRec &= "0000000000000"

                    '################
                    '中間ファイル作成時に利用するキー保持用
                    '################
                    '年度
                    If dt1 = Date.MinValue Then
                        ' Falls back to NENDO's year when TUKI was NULL.
                        keys1(DCNT) = dtw1.ToString("yyyy")
                    Else
                        keys1(DCNT) = dt1.ToString("yyyy")
                    End If

                    '### 帳票種類固定3桁
                    keys2(DCNT) = "223"
                    '####　都道府県
                    keys3(DCNT) = Integer.Parse(rec("tb1_TCD")).ToString("00").ToString
                    '#### 保険者番号
                    keys4(DCNT) = Integer.Parse(wk).ToString("000").ToString
                    '#### 帳票種類コード
                    keys5(DCNT) = "09"
                    'aryに書き込み
                    ary(DCNT) = outRec
                End While
            End If
            'ここまでデータ処理#########################################

        Catch ex As Exception
            ' The prefix names DNB3OS09 as the function that failed.
            Throw New Exception("DNB3OS09 " + ex.Message, ex)
        Finally
            ' Releases the reader on every exit path.
            If rec IsNot Nothing Then
                rec.Dispose()
            End If
        End Try

        DNB3OS09 = True
    End Function

    '介護B3OS10
    Public Function DNB3OS10( _
       ByVal g開始年度 As String, _
       ByVal g終了年度 As String, _
       ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, _
       ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String _
        ) As Boolean
        '
        Dim sql As String = ""
        ' Holds the old or current insurer code used for the three-digit insurer field and keys4.
        Dim wk As String = ""
        Dim w1 As String = ""
        Dim outRec As String = ""
        Dim rec As OdbcDataReader = Nothing
        '
        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.TUKI As tb1_TUKI"
        sql &= " from NENB3 as tb1 "

        ' Selection identical to the two sibling functions; for example, with insurer number "7"
        ' the second branch adds tb1.HCD=7.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql &= " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" _
                & "   and" _
                & "   tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" _
                & " and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD" _
                & " and TCD=tb1.TCD)" _
                & "  and " _
                & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD" _
                & "   and" _
                & "   HCD=tb1.HCD)=1" _
                & " and" _
                & "  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' " _
                & "and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' " _
                & "and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' " _
                & "and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            sql &= " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" _
                & "   and" _
                & "   tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" _
                & "   and" _
                & "   tb1.HCD=" & CLng(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & "" _
                & " and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD" _
                & " and TCD=tb1.TCD)" _
                & "  and " _
                & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD" _
                & "   and" _
                & "   HCD=tb1.HCD)=1" _
                & " and" _
                & "  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' " _
                & "and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' " _
                & "and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' " _
                & "and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If

        Dim dt1 As DateTime
        Dim dtw1 As DateTime
        Dim db1 As Double
        Dim bl1 As Boolean
        Dim bc1 As String

        ' Overwritten by True at the end; any error leaves through the rethrow instead.
        DNB3OS10 = False

        Try
            rec = db.ExecuteSql2(sql, -1)
            If rec.HasRows Then
                While rec.Read
                    ' Resets the TUKI marker each row, so a NULL TUKI never inherits the previous
                    ' row's date.
                    dt1 = New DateTime(0)
                    If IsDBNull(rec("tb1_TUKI")) = False Then
                        dt1 = rec("tb1_TUKI")
                    End If
                    dtw1 = rec("tb1_NENDO")
                    w1 = Refer("保険者マスタ", "OLDHCD", "TCD=" & rec("tb1_TCD") & " and " & "HCD=" & rec("tb1_HCD"))
                    ' "0" in OLDHCD is treated as no old code.
                    If w1 = "0" Then
                        w1 = ""
                    End If

                    wk = IIf(w1 <> "", w1, rec("tb1_HCD"))
                    ' Appends after rows from earlier calls. For example, if DCNT starts at 0 and
                    ' DNB3OS08 and DNB3OS09 each add 3 rows, this function's first row lands at
                    ' index 7.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)


                    'レコードデータ
                    outRec = ""

                    outRec &= GetWareki(rec("tb1_NENDO")).Substring(5, 2)
                    outRec &= "0000"
                    outRec &= Integer.Parse(rec("tb1_TCD")).ToString("00").ToString

                    outRec &= Integer.Parse(wk).ToString("000").ToString
                    '３－２ 帳票種類コード 2 2～ 3 「B3」固定
                    outRec &= "B3"
                    ' Sub-code 10; keys5 gets the same value.
                    outRec &= "10"

                    '縦の集計列 2区分
                    outRec &= "2"


                    '作成年月日
                    outRec &= Date.Today.ToString("yyMMdd").ToString
                    outRec &= "0000"

                    bl1 = rec("tb1_HCD") = 0 Or rec("tb1_HCD") = 888 Or rec("tb1_HCD") = 999
                    bc1 = "0"
                    db1 = Refer("保険者マスタ", "DIV", "TCD=" & rec("tb1_TCD") & " And " & "HCD" & "=" & rec("tb1_HCD")) + 0

                    ' Division field: "0" for codes 0, 888 and 999, otherwise DIV formatted with
                    ' "0".
                    outRec &= IIf(bl1, bc1, db1.ToString("0").ToString)
                    outRec &= "             "
                    outRec &= "             "
                    outRec &= "        "

                    ' Same fifteen zero fields as the other two functions, 195 characters.
                    outRec &= "0000000000000"
                    outRec &= "0000000000000"
                    outRec &= "0000000000000"
                    outRec &= "0000000000000"
                    outRec &= "0000000000000"
                    outRec &= "0000000000000"
                    outRec &= "0000000000000"
                    outRec &= "0000000000000"
                    outRec &= "0000000000000"
                    outRec &= "0000000000000"
                    outRec &= "0000000000000"
                    outRec &= "0000000000000"
                    outRec &= "0000000000000"
                    outRec &= "0000000000000"
                    outRec &= "0000000000000"

                    '################
                    '中間ファイル作成時に利用するキー保持用
                    '################
                    '年度
                    If dt1 = Date.MinValue Then
                        ' Year of NENDO when TUKI was NULL, otherwise the year of TUKI.
                        keys1(DCNT) = dtw1.ToString("yyyy")
                    Else
                        keys1(DCNT) = dt1.ToString("yyyy")
                    End If

                    '### 帳票種類固定3桁
                    keys2(DCNT) = "223"
                    '####　都道府県
                    keys3(DCNT) = Integer.Parse(rec("tb1_TCD")).ToString("00").ToString
                    '#### 保険者番号
                    keys4(DCNT) = Integer.Parse(wk).ToString("000").ToString
                    '#### 帳票種類コード
                    keys5(DCNT) = "10"
                    'aryに書き込み
                    ary(DCNT) = outRec
                End While
            End If
            'ここまでデータ処理#########################################

        Catch ex As Exception
            ' Wraps with the function name, keeping the cause as InnerException.
            Throw New Exception("DNB3OS10 " + ex.Message, ex)
        Finally
            ' Disposes the reader whether the loop finished or failed.
            If rec IsNot Nothing Then
                rec.Dispose()
            End If
        End Try

        ' Success result; an empty result set also ends here.
        DNB3OS10 = True
    End Function

End Class
End Namespace
