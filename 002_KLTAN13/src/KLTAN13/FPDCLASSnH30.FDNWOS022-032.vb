' Two routines read rows of 入所老人年 for a NENDO range, optionally narrowed by gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ and
' gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, and turn each row into one fixed-width text record. Both append to state shared
' across the class: DCNT is the running record count, ary receives the record text, and keys1 to
' keys5 receive key fields at the same index. Because nothing is reset here, successive calls
' stack their rows after whatever earlier calls stored. The two routines differ only in which W
' columns they read, which amount slots those values fill, and the "02" or "03" code written into
' the record and into keys5.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' ダウンロード作成
    Public Function FDNWOS022(ByVal g開始年度 As String,
                              ByVal g終了年度 As String,
                              ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, _
                              ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim r As OdbcDataReader = Nothing
        Dim sql As String = ""

        Dim dat As String = ""

        ' The aliased column names (tb1_xxx) are the names the loop below reads back through
        ' r.Item, so an alias and its lookup must change together.
        sql = "select "
        sql += " tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.W25 as tb1_W25"
        sql += ",tb1.W26 as tb1_W26"
        sql += ",tb1.W27 as tb1_W27"
        sql += ",tb1.W28 as tb1_W28"
        sql += ",tb1.W30 as tb1_W30"
        sql += " from 入所老人年 as tb1 "
        ' Both branches require the HCD to exist in 保険者マスタ and exclude HCD 901 to 914. The year
        ' bounds are quoted with any single quote doubled, so a bound such as O'1 is sent as
        ' 'O''1'.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql = sql & " WHERE tb1.NENDO BETWEEN '" & Replace(g開始年度, "'", "''") & "' AND '" & Replace(g終了年度, "'", "''") & "' AND EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD=tb1.HCD) AND (tb1.HCD<>901 AND tb1.HCD<>902 AND tb1.HCD<>903 AND tb1.HCD<>904 AND tb1.HCD<>905 AND tb1.HCD<>906 AND tb1.HCD<>907 AND tb1.HCD<>908 AND tb1.HCD<>909 AND tb1.HCD<>910 AND tb1.HCD<>911 AND tb1.HCD<>912 AND tb1.HCD<>913 AND tb1.HCD<>914)"
        Else
            ' Every non-digit character is stripped from the insurer number before it is spliced
            ' in, so "12-3" becomes HCD=123.
            sql = sql & " WHERE tb1.NENDO BETWEEN '" & Replace(g開始年度, "'", "''") & "' AND '" & Replace(g終了年度, "'", "''") & "' AND EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD=tb1.HCD) AND tb1.HCD=" & New String(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.Where(Function(c) c >= "0"c AndAlso c <= "9"c).ToArray()) & " AND (tb1.HCD<>901 AND tb1.HCD<>902 AND tb1.HCD<>903 AND tb1.HCD<>904 AND tb1.HCD<>905 AND tb1.HCD<>906 AND tb1.HCD<>907 AND tb1.HCD<>908 AND tb1.HCD<>909 AND tb1.HCD<>910 AND tb1.HCD<>911 AND tb1.HCD<>912 AND tb1.HCD<>913 AND tb1.HCD<>914) "
        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            ' Val keeps only the leading numeric part, so "13" gives TCD=13 and text with no
            ' leading digits gives TCD=0.
            sql = sql & " AND tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If
        ' The function either reaches the final True assignment or throws from the Catch, so a
        ' caller never actually receives False. An empty result set still returns True and adds no
        ' records.
        FDNWOS022 = False
        Try
            r = db.ExecuteSql2(sql, -1)
            If r.HasRows = True Then
                While r.Read
                    ' The NENDO value must convert to a Date both here and through Date.Parse
                    ' below, or the row throws and the whole call fails.
                    Dim NEN As Date = CType(r.Item("tb1_NENDO"), Date)

                    '-------------------------------------------------------
                    '# 配列のサイズを変更（Redim）
                    '-------------------------------------------------------
                    DCNT = DCNT + 1
                    ' DCNT is incremented before the arrays grow to DCNT+1 elements, so the new
                    ' record and its keys all land at index DCNT and the earlier entries are kept.
                    ' keys0 is grown but never assigned here.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)


                    dat = ""
                    ' The record opens with two characters taken from index 5 of GetWarekiYM's
                    ' result, then the TCD as two digits and the HCD as three digits (TCD 7, HCD
                    ' 12 gives "07012").
                    dat &= GetWarekiYM(Date.Parse(r.Item("tb1_NENDO"))).Substring(5, 2)
                    dat &= "0000"
                    dat &= Integer.Parse(r.Item("tb1_TCD")).ToString("00")
                    dat &= Integer.Parse(r.Item("tb1_HCD")).ToString("000")
                    dat &= "W "
                    dat &= "02"
                    dat &= "2"
                    ' Today's date as yyMMdd is stamped into every record, so the same data
                    ' produced on different days gives different text.
                    dat &= Date.Today.ToString("yyMMdd")
                    dat &= "0000"
                    ' The DIV column of the matching 保険者マスタ row is looked up only when the HCD
                    ' compares between "001" and "887". Any other HCD gets a single space in this
                    ' position.
                    dat &= If(r.Item("tb1_HCD") >= "001" And r.Item("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & r.Item("tb1_TCD") & " AND " & "HCD" & "=" & r.Item("tb1_HCD")), " ")
                    dat &= "             " '科目履歴コード
                    dat &= "             " '科目段取コード
                    dat &= "        " '所属部門コード
                    ' Fifteen 13-character amount slots follow. Slots this routine does not fill
                    ' are written as thirteen zeros.
                    dat &= "0000000000000"
                    dat &= "0000000000000"
                    dat &= "0000000000000"
                    dat &= "0000000000000"
                    dat &= "0000000000000"
                    dat &= "0000000000000"
                    dat &= "0000000000000"
                    dat &= "0000000000000"
                    dat &= "0000000000000"
                    ' Each amount is written as a sign character ("0" for zero or positive, "-"
                    ' for negative) followed by the absolute value padded to 12 digits. For
                    ' example, 56 becomes "0000000000056" and -1234 becomes "-000000001234".
                    dat &= If(r.Item("tb1_W25") >= 0, "0" & Math.Abs(Decimal.Parse(r.Item("tb1_W25"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(r.Item("tb1_W25"))).ToString("000000000000"))
                    dat &= If(r.Item("tb1_W26") >= 0, "0" & Math.Abs(Decimal.Parse(r.Item("tb1_W26"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(r.Item("tb1_W26"))).ToString("000000000000"))
                    dat &= If(r.Item("tb1_W27") >= 0, "0" & Math.Abs(Decimal.Parse(r.Item("tb1_W27"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(r.Item("tb1_W27"))).ToString("000000000000"))
                    dat &= If(r.Item("tb1_W28") >= 0, "0" & Math.Abs(Decimal.Parse(r.Item("tb1_W28"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(r.Item("tb1_W28"))).ToString("000000000000"))
                    dat &= "0000000000000"
                    ' W25 to W28 fill slots 10 to 13, slot 14 stays zero, and W30 fills the last
                    ' slot.
                    dat &= If(r.Item("tb1_W30") >= 0, "0" & Math.Abs(Decimal.Parse(r.Item("tb1_W30"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(r.Item("tb1_W30"))).ToString("000000000000"))

                    ' The key arrays use the four-digit calendar year of NENDO, the same TCD and
                    ' HCD formatting as the record, and "02", which matches the code written into
                    ' the record.
                    keys1(DCNT) = NEN.ToString("yyyy")
                    keys2(DCNT) = "5W0"
                    keys3(DCNT) = Integer.Parse(r.Item("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Integer.Parse(r.Item("tb1_HCD")).ToString("000")
                    keys5(DCNT) = "02"
                    ary(DCNT) = dat
                End While
            End If
        Catch ex As Exception
            ' The message is prefixed with the routine's name and the original exception is kept
            ' as the inner exception.
            Throw New Exception("FDNWOS022 " + ex.Message, ex)
        Finally
            ' The reader is disposed even when a row fails partway. Arrays already grown for that
            ' row stay grown, because DCNT was already incremented.
            If r IsNot Nothing Then r.Dispose()
        End Try
        FDNWOS022 = True
    End Function

    ''' ダウンロード作成
    Public Function FDNWOS032(ByVal g開始年度 As String,
                              ByVal g終了年度 As String,
                              ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, _
                              ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim r As OdbcDataReader = Nothing
        Dim sql As String = ""

        Dim dat As String = ""

        sql = "select "
        sql += " tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        ' These five columns take the place of W25 to W30 in FDNWOS022. The query filters and
        ' record layout are otherwise the same.
        sql += ",tb1.W32 as tb1_W32"
        sql += ",tb1.W33 as tb1_W33"
        sql += ",tb1.W34 as tb1_W34"
        sql += ",tb1.W35 as tb1_W35"
        sql += ",tb1.W37 as tb1_W37"
        sql += " from 入所老人年 as tb1 "
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql = sql & " WHERE tb1.NENDO BETWEEN '" & Replace(g開始年度, "'", "''") & "' AND '" & Replace(g終了年度, "'", "''") & "' AND EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD=tb1.HCD) AND (tb1.HCD<>901 AND tb1.HCD<>902 AND tb1.HCD<>903 AND tb1.HCD<>904 AND tb1.HCD<>905 AND tb1.HCD<>906 AND tb1.HCD<>907 AND tb1.HCD<>908 AND tb1.HCD<>909 AND tb1.HCD<>910 AND tb1.HCD<>911 AND tb1.HCD<>912 AND tb1.HCD<>913 AND tb1.HCD<>914)"
        Else
            sql = sql & " WHERE tb1.NENDO BETWEEN '" & Replace(g開始年度, "'", "''") & "' AND '" & Replace(g終了年度, "'", "''") & "' AND EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD=tb1.HCD) AND tb1.HCD=" & New String(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.Where(Function(c) c >= "0"c AndAlso c <= "9"c).ToArray()) & " AND (tb1.HCD<>901 AND tb1.HCD<>902 AND tb1.HCD<>903 AND tb1.HCD<>904 AND tb1.HCD<>905 AND tb1.HCD<>906 AND tb1.HCD<>907 AND tb1.HCD<>908 AND tb1.HCD<>909 AND tb1.HCD<>910 AND tb1.HCD<>911 AND tb1.HCD<>912 AND tb1.HCD<>913 AND tb1.HCD<>914) "
        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            sql = sql & " AND tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If
        FDNWOS032 = False
        Try
            r = db.ExecuteSql2(sql, -1)
            If r.HasRows = True Then
                While r.Read
                    Dim NEN As Date = CType(r.Item("tb1_NENDO"), Date)

                    '-------------------------------------------------------
                    '# 配列のサイズを変更（Redim）
                    '-------------------------------------------------------
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)


                    dat = ""
                    dat &= GetWarekiYM(Date.Parse(r.Item("tb1_NENDO"))).Substring(5, 2)
                    dat &= "0000"
                    dat &= Integer.Parse(r.Item("tb1_TCD")).ToString("00")
                    dat &= Integer.Parse(r.Item("tb1_HCD")).ToString("000")
                    dat &= "W "
                    ' "03" marks these records apart from FDNWOS022's "02", and keys5 receives the
                    ' same value.
                    dat &= "03"
                    dat &= "2"
                    dat &= Date.Today.ToString("yyMMdd")
                    dat &= "0000"
                    dat &= If(r.Item("tb1_HCD") >= "001" And r.Item("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & r.Item("tb1_TCD") & " AND " & "HCD" & "=" & r.Item("tb1_HCD")), " ")
                    dat &= "             " '科目履歴コード
                    dat &= "             " '科目段取コード
                    dat &= "        " '所属部門コード
                    ' Here the amounts sit near the front. Slot 1 is zero, W32 to W35 fill slots 2
                    ' to 5, slot 6 is zero, W37 fills slot 7, and slots 8 to 15 are zeros.
                    dat &= "0000000000000"
                    dat &= If(r.Item("tb1_W32") >= 0, "0" & Math.Abs(Decimal.Parse(r.Item("tb1_W32"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(r.Item("tb1_W32"))).ToString("000000000000"))
                    dat &= If(r.Item("tb1_W33") >= 0, "0" & Math.Abs(Decimal.Parse(r.Item("tb1_W33"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(r.Item("tb1_W33"))).ToString("000000000000"))
                    dat &= If(r.Item("tb1_W34") >= 0, "0" & Math.Abs(Decimal.Parse(r.Item("tb1_W34"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(r.Item("tb1_W34"))).ToString("000000000000"))
                    dat &= If(r.Item("tb1_W35") >= 0, "0" & Math.Abs(Decimal.Parse(r.Item("tb1_W35"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(r.Item("tb1_W35"))).ToString("000000000000"))
                    dat &= "0000000000000"
                    dat &= If(r.Item("tb1_W37") >= 0, "0" & Math.Abs(Decimal.Parse(r.Item("tb1_W37"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(r.Item("tb1_W37"))).ToString("000000000000"))
                    ' These eight zero slots keep the record the same total length as FDNWOS022's.
                    dat &= "0000000000000"
                    dat &= "0000000000000"
                    dat &= "0000000000000"
                    dat &= "0000000000000"
                    dat &= "0000000000000"
                    dat &= "0000000000000"
                    dat &= "0000000000000"
                    dat &= "0000000000000"

                    keys1(DCNT) = NEN.ToString("yyyy")
                    keys2(DCNT) = "5W0"
                    keys3(DCNT) = Integer.Parse(r.Item("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Integer.Parse(r.Item("tb1_HCD")).ToString("000")
                    keys5(DCNT) = "03"
                    ary(DCNT) = dat
                End While
            End If
        Catch ex As Exception
            Throw New Exception("FDNWOS032 " + ex.Message, ex)
        Finally
            If r IsNot Nothing Then r.Dispose()
        End Try
        ' As in FDNWOS022, reaching this line is the only way to return, so the result is True
        ' whenever no exception occurred.
        FDNWOS032 = True
    End Function

End Class
End Namespace
