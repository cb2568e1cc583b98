' Turns rows of NENC02 into fixed-width text records for the 26-point set, one per matching row,
' and appends them to the class's shared arrays. DNCOS26 builds a SELECT from its arguments, with
' numeric arguments checked first by DNCOS26SqlNumber. It reads the rows through db.ExecuteSql2
' and looks up the old insurer code and DIV in 保険者マスタ through Refer. Each formatted line goes into
' ary, and its keys go into keys1–keys5 at the same index. DCNT is the shared counter and nothing
' here resets it, so new rows are appended after whatever the arrays already hold. The function
' either returns True or throws.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Drawing
Imports System

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

#Region "基本26点セットデータファイル作成（平成30年診療分）"
    '********************************************************************************
    '処理名:基本26点セットデータファイル作成（平成30年診療分）
    '関数名: DNCOS26(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String)
    '引数1:開始年度
    '引数2:終了年度
    '引数3:都道府県番号
    '引数4:保険者番号
    '戻り値:True - 成功, False - 失敗
    '処理説明:基本26点セットデータファイルを作成する
    '********************************************************************************

    Public Function DNCOS26(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim rs As Odbc.OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim work As String = ""
        ' The column list and its aliases are read back by name below, so renaming an alias here
        ' needs the matching rs.Item and rs! lookups changed too. N0C376 through N0C390 are the 15
        ' amounts written in order into the record.
        sql = "select "
        sql += " tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.N0C376 as tb1_N0C376"
        sql += ",tb1.N0C377 as tb1_N0C377"
        sql += ",tb1.N0C378 as tb1_N0C378"
        sql += ",tb1.N0C379 as tb1_N0C379"
        sql += ",tb1.N0C380 as tb1_N0C380"
        sql += ",tb1.N0C381 as tb1_N0C381"
        sql += ",tb1.N0C382 as tb1_N0C382"
        sql += ",tb1.N0C383 as tb1_N0C383"
        sql += ",tb1.N0C384 as tb1_N0C384"
        sql += ",tb1.N0C385 as tb1_N0C385"
        sql += ",tb1.N0C386 as tb1_N0C386"
        sql += ",tb1.N0C387 as tb1_N0C387"
        sql += ",tb1.N0C388 as tb1_N0C388"
        sql += ",tb1.N0C389 as tb1_N0C389"
        sql += ",tb1.N0C390 as tb1_N0C390"
        sql += ",tb1.TUKI As tb1_TUKI"
        sql += " from NENC02 as tb1 "
        '---H30  以降は、保険者番号チェックは無し
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' An empty insurer number means every insurer of the prefecture is read. The row's
            ' insurer must exist in 保険者マスタ for the same TCD and must have N_FPD = 1 in 報告マスタ, and
            ' codes 901–914 are always excluded. The years are escaped by SqlText, while TCD is
            ' inserted unquoted after the numeric check.
            sql = sql & " where " _
                    & " tb1.NENDO between '" & SqlText(g開始年度) & "' and '" & SqlText(g終了年度) & "' " _
                    & "  and " _
                    & "  tb1.TCD=" & DNCOS26SqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString) _
                    & " and " _
                    & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                    & " and " _
                    & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD " _
                    & "  and " _
                    & "  HCD=tb1.HCD)=1" _
                    & " and " _
                    & " (tb1.HCD<>'901' " _
                        & "and tb1.HCD<>'902' " _
                        & "and tb1.HCD<>'903' " _
                        & "and tb1.HCD<>'904' " _
                        & "and tb1.HCD<>'905' " _
                        & "and tb1.HCD<>'906' " _
                        & "and tb1.HCD<>'907' " _
                        & "and tb1.HCD<>'908' " _
                        & "and tb1.HCD<>'909' " _
                        & "and tb1.HCD<>'910' " _
                        & "and tb1.HCD<>'911' " _
                        & "and tb1.HCD<>'912' " _
                        & "and tb1.HCD<>'913' " _
                        & "and tb1.HCD<>'914')"
        Else
            ' Same filter as the branch above, plus an exact HCD match. Only this branch parses
            ' the insurer number, so an empty value never reaches DNCOS26SqlNumber.
            sql = sql & " where " _
        & " tb1.NENDO between '" & SqlText(g開始年度) & "' and '" & SqlText(g終了年度) & "' " _
        & "  and " _
        & "  tb1.TCD=" & DNCOS26SqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString) & " " _
        & "  and " _
        & "  tb1.HCD=" & DNCOS26SqlNumber(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString) _
        & " and " _
        & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
        & " and " _
        & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD " _
        & "  and " _
        & "  HCD=tb1.HCD)=1" _
        & " and " _
        & " (tb1.HCD<>'901' " _
            & "and tb1.HCD<>'902' " _
            & "and tb1.HCD<>'903' " _
            & "and tb1.HCD<>'904' " _
            & "and tb1.HCD<>'905' " _
            & "and tb1.HCD<>'906' " _
            & "and tb1.HCD<>'907' " _
            & "and tb1.HCD<>'908' " _
            & "and tb1.HCD<>'909' " _
            & "and tb1.HCD<>'910' " _
            & "and tb1.HCD<>'911' " _
            & "and tb1.HCD<>'912' " _
            & "and tb1.HCD<>'913' " _
            & "and tb1.HCD<>'914') "
        End If

        ' The False set here is never returned. The function ends either at SUCCEED with True or
        ' by throwing from the Catch.
        DNCOS26 = False
        Try
            rs = db.ExecuteSql2(sql, -1)
            If rs.HasRows = True Then
                Dim old, oldChk As String
                While rs.Read
                    ' DateTime(0) equals DateTime.MinValue. It serves as the "no TUKI" marker that
                    ' decides which year goes into keys1.
                    Dim akiyear As DateTime = New DateTime(0) '年度不明？
                    If IsDBNull(rs.Item("tb1_TUKI")) = False Then
                        akiyear = rs.Item("tb1_TUKI")
                    End If
                    Dim nenyear As DateTime = rs.Item("tb1_NENDO") '年度
                    ' OLDHCD is looked up by the row's TCD and HCD. A result of "0" is treated
                    ' like no old code, so `old` falls back to the row's own HCD. For example,
                    ' OLDHCD "0" with HCD 12 gives old = 12, which prints as "012".
                    oldChk = Refer("保険者マスタ", "OLDHCD", "TCD=" & rs!tb1_TCD & " and " & "HCD=" & rs!tb1_HCD)
                    If oldChk = "0" Then
                        oldChk = ""
                    End If
                    old = IIf(oldChk <> "", oldChk, rs.Item("tb1_HCD"))
                    '-----------------------------------------
                    '１レコード分の情報をキーにデータ取得
                    'データ行を配列に追加
                    DCNT = DCNT + 1
                    ' Each array is grown to DCNT with Preserve, so earlier records survive. The
                    ' new row goes in at index DCNT, which keeps ary and its keys aligned.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    'リストキー退避
                    work = ""
                    'データ部作成

                    work = work & GetWareki(rs.Item("tb1_NENDO")).Substring(5, 2) '2020/1/24
                    work = work & "0000"
                    ' The header so far is 2 characters from offset 5 of GetWareki's result plus
                    ' "0000". Then come TCD as two digits and old as three digits, so prefecture 1
                    ' and insurer 7 give "01007". Integer.Parse throws if old is not numeric.
                    work = work & Integer.Parse(rs.Item("tb1_TCD")).ToString("00").ToString
                    work = work & Integer.Parse(old).ToString("000").ToString
                    work = work & "C "
                    work = work & "26"
                    work = work & "2"
                    ' Today's date as yyMMdd, followed by "0000", ends a 26-character header.
                    work = work & Date.Today.ToString("yyMMdd").ToString
                    work = work & "0000"
                    '---↑レコード前半部 2008/03/13

                    '２レコード目部分↓
                    work = work & IIf(rs.Item("tb1_HCD") = 0 Or rs.Item("tb1_HCD") = 888 Or rs.Item("tb1_HCD") = 999, "0", (CDbl(Refer("保険者マスタ", "DIV", "TCD=" & rs.Item("tb1_TCD") & " And " & "HCD" & "=" & rs.Item("tb1_HCD"))) + 0.0).ToString("0").ToString)
                    ' Thirty-four blanks follow the one-character DIV, bringing the line to 61
                    ' characters.
                    work = work & "             "
                    work = work & "             "
                    work = work & "        "
                    ' Each amount is 13 characters: a sign ("0" when zero or more, "-" when
                    ' negative) and then the absolute value zero-padded to 12 digits. For example,
                    ' -1234 becomes "-000000001234" and 56 becomes "0000000000056". Fifteen such
                    ' fields bring the record to 256 characters. A magnitude over 12 digits prints
                    ' longer and shifts every later field.
                    work = work & IIf(rs.Item("tb1_N0C376") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C376") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C376") + 0)).ToString("000000000000"))
                    work = work & IIf(rs.Item("tb1_N0C377") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C377") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C377") + 0)).ToString("000000000000"))
                    work = work & IIf(rs.Item("tb1_N0C378") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C378") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C378") + 0)).ToString("000000000000"))
                    work = work & IIf(rs.Item("tb1_N0C379") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C379") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C379") + 0)).ToString("000000000000"))
                    work = work & IIf(rs.Item("tb1_N0C380") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C380") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C380") + 0)).ToString("000000000000"))
                    work = work & IIf(rs.Item("tb1_N0C381") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C381") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C381") + 0)).ToString("000000000000"))
                    work = work & IIf(rs.Item("tb1_N0C382") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C382") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C382") + 0)).ToString("000000000000"))
                    work = work & IIf(rs.Item("tb1_N0C383") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C383") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C383") + 0)).ToString("000000000000"))
                    work = work & IIf(rs.Item("tb1_N0C384") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C384") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C384") + 0)).ToString("000000000000"))
                    work = work & IIf(rs.Item("tb1_N0C385") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C385") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C385") + 0)).ToString("000000000000"))
                    work = work & IIf(rs.Item("tb1_N0C386") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C386") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C386") + 0)).ToString("000000000000"))
                    work = work & IIf(rs.Item("tb1_N0C387") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C387") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C387") + 0)).ToString("000000000000"))
                    work = work & IIf(rs.Item("tb1_N0C388") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C388") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C388") + 0)).ToString("000000000000"))
                    work = work & IIf(rs.Item("tb1_N0C389") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C389") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C389") + 0)).ToString("000000000000"))
                    work = work & IIf(rs.Item("tb1_N0C390") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C390") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs.Item("tb1_N0C390") + 0)).ToString("000000000000"))
                    '2ページ
                    '2020/2/20訂正 年度なんてない
                    If akiyear = DateTime.MinValue Then
                        ' keys1 takes its year from TUKI when the column was not null, otherwise
                        ' from NENDO.
                        keys1(DCNT) = nenyear.ToString("yyyy")
                    Else
                        keys1(DCNT) = akiyear.ToString("yyyy")
                    End If
                    ' keys2 is "131" for insurer 0, "132" for 999, "133" for 888, and "231" for
                    ' all others.
                    keys2(DCNT) = IIf(rs.Item("tb1_HCD") = 0, "131", IIf(rs.Item("tb1_HCD") = 999, "132", IIf(rs.Item("tb1_HCD") = 888, "133", "231")))
                    keys3(DCNT) = Integer.Parse(rs.Item("tb1_TCD")).ToString("00").ToString
                    ' keys3 and keys4 repeat the two-digit prefecture and three-digit insurer from
                    ' the header. The insurer is the old code when one exists, so the keys match
                    ' the record text.
                    keys4(DCNT) = Integer.Parse(old).ToString("000").ToString
                    keys5(DCNT) = "26"
                    ' The record is stored last, at the same index as its keys. A row that throws
                    ' partway has already raised DCNT and grown the arrays.
                    ary(DCNT) = work

                End While
            End If
            ' Reached only when every row was formatted without an exception. It jumps past the
            ' Try to the success return.
            GoTo SUCCEED

        Catch ex As Exception
            ' Any failure, including a formatting or lookup error on one row, stops the whole run.
            ' The original exception is kept as the inner exception, and records added before the
            ' failure stay in the arrays.
            Throw New Exception("DNCOS26 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure, so the reader is released before either the return
            ' or the rethrow.
            If rs IsNot Nothing Then
                rs.Dispose()
            End If
        End Try
SUCCEED:

        DNCOS26 = True
        Return True

    End Function


    ''' <summary>
    ''' Guards values that are placed into the SQL text without quotes. The value must parse as a
    ''' Long under the invariant culture with NumberStyles.Integer, so surrounding whitespace and a
    ''' leading sign are accepted.
    ''' </summary>
    Private Shared Function DNCOS26SqlNumber(ByVal value As String) As String
        Dim n As Long
        If Not Long.TryParse(value, System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture, n) Then
            ' An empty string, letters, a decimal point or a value beyond the Long range all fail
            ' the parse and abort the query build.
            Throw New ArgumentException("数値ではありません")
        End If
        ' The original text is returned rather than the parsed number, so something like " 12"
        ' goes into the SQL exactly as it was given.
        Return value
    End Function

#End Region

End Class
End Namespace
