' Builds fixed-width report records of forms 13 and 14 from GETUA0 rows for one prefecture, and
' for one insurer when an insurer number is given, within a TUKI range. Each function queries rows
' whose insurer exists in 保険者マスタ, whose 報告マスタ G_FPD is 1 and whose HCD is not 901–914. For each
' row it increments the shared counter DCNT, grows ary and keys0–keys5 to that bound, and stores
' the record in ary and its sort keys in keys1–keys5 at index DCNT. DCNT is not reset here, so
' successive calls append after earlier entries. DGAOS13 fills three carry-forward amount fields
' from G0A181–G0A183, while DGAOS14 leaves all fifteen amount fields zero-filled, so both records
' share the same layout.
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Security
Imports System.Web.Script.Serialization
Imports System.Linq
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.exceptions
Imports System.Threading.Thread
Imports System.Globalization.CultureInfo

Namespace KLTAN13
Partial Public Class FPDCLASSg

    '=============================================================================
    '=============================================================================
    '=============================================================================
    'G09        'Ｇ０Ａ８１　前月繰越金額　国民健康保険
    'G11        'Ｇ０Ａ８２　前月繰越金額　後期高齢者医療
    'G13        'Ｇ０Ａ８３　前月繰越金額　介護給付費
    'G20        'Ｇ０Ａ１３　総合計
    '=============================================================================
    Public Function DGAOS13(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' R is set to True only after the read loop finishes; any failure throws instead, so a
        ' normal return is True even when no rows match.
        Dim R As Boolean
        Dim rsn As OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim layT As String = ""
        DGAOS13 = False

        ' Each column is aliased with a tb1_ prefix, and the loop reads values only by these
        ' aliases.
        SQL = "select "
        SQL &= " tb1.NENDO as tb1_NENDO"
        SQL &= ",tb1.TUKI as tb1_TUKI"
        SQL &= ",tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"
        SQL &= ",tb1.G0A181 as tb1_G0A181"
        SQL &= ",tb1.G0A182 as tb1_G0A182"
        SQL &= ",tb1.G0A183 as tb1_G0A183"

        SQL &= " from GETUA0 as tb1 "
        ' An empty insurer number selects every eligible insurer of the prefecture. CLng runs
        ' before the Try, so a non-numeric prefecture number throws without the DGAOS13 prefix.
        ' The month bounds have quotes doubled so they stay inside SQL string literals.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL &= " where " _
                 & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " _
                 & "  and " _
                 & "  tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " and " _
                 & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and " _
                 & "  (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " _
                 & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' " _
                 & "and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Same filter as above plus HCD equal to the numeric value of the insurer number, so
            ' "012" and "12" select the same insurer.
            SQL &= " where " _
                 & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " _
                 & "  and " _
                 & "  tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "   and " _
                 & "  tb1.HCD=" & CLng(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & " and " _
                 & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and " _
                 & "  (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " _
                 & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' " _
                 & "and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        R = False
        Try

            ' The reader is disposed in Finally whether or not the loop completes.
            rsn = db.ExecuteSql2(SQL)
            If rsn.HasRows Then
                While rsn.Read
                    Dim 年月 As Date = rsn.Item("tb1_TUKI") '2015/10/14 
                    Dim 年度 As Date = rsn.Item("tb1_NENDO") '2015/10/14 
                    ' The lookup is by TCD and HCD. An OLDHCD of "0" or empty means no old code; any
                    ' other value replaces HCD in the record and in keys4.
                    Dim zzＯLDHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & rsn.Item("tb1_TCD") & " and " & "HCD=" & rsn.Item("tb1_HCD"))
                    If zzＯLDHCD = "0" Then zzＯLDHCD = ""
                    Dim zzhcd As String = IIf(zzＯLDHCD <> "", zzＯLDHCD, rsn.Item("tb1_HCD"))

                    ' DCNT is incremented before resizing, so if it starts at 0 the first record
                    ' lands at index 1. ReDim Preserve keeps entries already written by earlier
                    ' rows or earlier calls, and keeps all seven arrays at the same upper bound.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    'レイアウト変数クリア
                    layT = ""

                    'Ａ　レコード区分
                    'データ識別番号
                    'Ｂ　連番
                    layT &= GetWareki(rsn.Item("tb1_NENDO")).Substring(5, 2) ' 2015/10/14 元号なし 
                    ' Takes four characters starting at index 5 of GetWarekiYM's result, and the
                    ' same slice is appended again below as the 和暦処理年月. A result shorter than nine
                    ' characters throws ArgumentOutOfRangeException, which the Catch wraps.
                    layT &= GetWarekiYM(rsn.Item("tb1_TUKI")).Substring(5, 4) '請求年月
                    '一連処理番号（同じ一連番号の和暦処理年月とデータ識別番号の組み合わせがユニークない値）

                    'Ｂ　都道府県番号
                    'Ｃ　保険者番号
                    layT &= Integer.Parse(rsn.Item("tb1_TCD")).ToString("00").ToString '都道府県コード
                    ' The insurer field uses zzhcd, so an old code from 保険者マスタ replaces the
                    ' current one. It is zero-padded to three digits, e.g. "12" becomes "012", and
                    ' a non-numeric OLDHCD throws.
                    layT &= Integer.Parse(zzhcd).ToString("000").ToString
                    'Ｄ　レコード種別
                    layT &= "A "
                    'Ｅ　様式
                    layT &= "13"
                    'Ｆ　識別符号
                    layT &= "1"

                    'Ｇ　送信処理年月日
                    '2015.08.13 修正（定時処理時、システム日付が返還請求時の審査月年月日を設定する）
                    layT &= Date.Today.ToString("yyMMdd").ToString
                    'Ｈ　和暦審査年月
                    layT &= GetWarekiYM(rsn.Item("tb1_TUKI")).Substring(5, 4) '和暦処理年月

                    ' HCD between "001" and "887" appends the DIV value from 保険者マスタ, otherwise a
                    ' single space, e.g. HCD 888. IIf evaluates both branches, so Refer is queried
                    ' for every row.
                    layT &= IIf(rsn.Item("tb1_HCD") >= "001" And rsn.Item("tb1_HCD") <= "887",
                                Refer("保険者マスタ", "DIV", "TCD=" & rsn.Item("tb1_TCD") & " and " & "HCD" & "=" & rsn.Item("tb1_HCD")),
                                " ")
                    ' Two 13-space and one 8-space block give 34 blank characters before the
                    ' amount fields.
                    layT &= "             "
                    layT &= "             "
                    layT &= "        "

                    '前月繰越金額（Ｇ０Ａ８１）
                    '-------------------------------------------------
                    '請求年月が2018年04月以降であれば返還請求資格を対象とする
                    layT &= If((Refer("運用環境", "SYSTEM", "") = 2 Or
                                 Refer("運用環境", "SYSTEM", "") = 3) And
                                rsn.Item("tb1_TUKI") >= "2018/04/01",
                                IIf((rsn.Item("tb1_G0A181") + 0) >= 0,
                                    "0" & Math.Abs(Decimal.Parse(rsn.Item("tb1_G0A181") + 0)).ToString("000000000000").ToString,
                                    "-" & Math.Abs(Decimal.Parse(rsn.Item("tb1_G0A181") + 0)).ToString("000000000000").ToString),
                                "0000000000000")
                    '-------------------------------------------------

                    '前月繰越金額（Ｇ０Ａ８２）
                    '-------------------------------------------------
                    '請求年月が2018年04月以降であれば返還請求資格を対象とする
                    layT &= If((Refer("運用環境", "SYSTEM", "") = 2 Or
                                 Refer("運用環境", "SYSTEM", "") = 3) And
                                rsn.Item("tb1_TUKI") >= "2018/04/01",
                                IIf((rsn.Item("tb1_G0A182") + 0) >= 0,
                                    "0" & Math.Abs(Decimal.Parse(rsn.Item("tb1_G0A182") + 0)).ToString("000000000000").ToString,
                                    "-" & Math.Abs(Decimal.Parse(rsn.Item("tb1_G0A182") + 0)).ToString("000000000000").ToString),
                                "0000000000000")
                    '-------------------------------------------------

                    '前月繰越金額（Ｇ０Ａ８３）
                    '-------------------------------------------------
                    '請求年月が2018年04月以降であれば返還請求資格を対象とする
                    layT &= If((Refer("運用環境", "SYSTEM", "") = 2 Or
                                 Refer("運用環境", "SYSTEM", "") = 3) And
                                rsn.Item("tb1_TUKI") >= "2018/04/01",
                                IIf((rsn.Item("tb1_G0A183") + 0) >= 0,
                                    "0" & Math.Abs(Decimal.Parse(rsn.Item("tb1_G0A183") + 0)).ToString("000000000000").ToString,
                                    "-" & Math.Abs(Decimal.Parse(rsn.Item("tb1_G0A183") + 0)).ToString("000000000000").ToString),
                                "0000000000000")
                    '-------------------------------------------------

                    layT &= "0000000000000"
                    ' Each carry-forward field above is 13 characters: "0" for zero or positive,
                    ' or "-" for negative, then the absolute amount padded to 12 digits. For
                    ' example, -1234 becomes "-000000001234". When 運用環境 SYSTEM is neither 2 nor 3,
                    ' or TUKI is before 2018/04/01, the field is thirteen zeros. With the line
                    ' above, twelve zero-filled fields follow, fifteen amount fields in all.
                    layT &= "0000000000000"
                    layT &= "0000000000000"
                    layT &= "0000000000000"
                    layT &= "0000000000000"
                    layT &= "0000000000000"
                    layT &= "0000000000000"
                    layT &= "0000000000000"
                    layT &= "0000000000000"
                    layT &= "0000000000000"
                    layT &= "0000000000000"
                    layT &= "0000000000000"

                    'キー項目
                    '集計年月
                    If IsDBNull(年月) Then
                        keys1(DCNT) = 年度.ToString("yyyy")
                    Else
                        ' keys1 holds the four-digit year of TUKI, e.g. "2019" for a TUKI of
                        ' 2019/05/01.
                        keys1(DCNT) = 年月.ToString("yyyy")
                    End If
                    '表示用集計区分
                    keys2(DCNT) = IIf(rsn.Item("tb1_HCD") = 0, "2A1", IIf(rsn.Item("tb1_HCD") = 999, "2A2", IIf(rsn.Item("tb1_HCD") = 888, "2A3", "2A4")))
                    '都道府県コード
                    keys3(DCNT) = Integer.Parse(rsn.Item("tb1_TCD")).ToString("00").ToString '都道府県コード
                    '保険者コード
                    keys4(DCNT) = Integer.Parse(zzhcd).ToString("000").ToString
                    ' keys2 above maps the original HCD, not zzhcd: 0 gives "2A1", 999 gives
                    ' "2A2", 888 gives "2A3", anything else "2A4". keys4 uses zzhcd, matching the
                    ' record's insurer field. keys5 repeats the form number written in the 様式
                    ' field.
                    keys5(DCNT) = "13"
                    ' The record goes into ary at the same index as its keys, so callers can sort
                    ' or group records by keys1–keys5.
                    ary(DCNT) = layT

                End While
            End If

        Catch ex As Exception
            ' Wraps the error with the function name and keeps the original as InnerException.
            ' Rows appended before the failure remain in the arrays, and DCNT stays advanced.
            Throw New Exception("DGAOS13 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure, so the ODBC reader is released even when record
            ' building throws mid-loop.
            If rsn IsNot Nothing Then rsn.Dispose()
        End Try
        R = True

        Return R
    End Function
    '=============================================================================
    '============================================================================= 
    Public Function DGAOS14(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' Plays the same role as R in DGAOS13: True after the loop, an exception otherwise.
        Dim R As Boolean
        Dim rsn As OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim layT As String = ""
        DGAOS14 = False

        ' Unlike DGAOS13, no amount columns are selected, because every amount field of form 14 is
        ' written as zeros.
        SQL = "select "
        SQL &= " tb1.NENDO as tb1_NENDO"
        SQL &= ",tb1.TUKI as tb1_TUKI"
        SQL &= ",tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"
        SQL &= " from GETUA0 as tb1 "
        ' Same filters as DGAOS13, including the CLng conversions outside the Try.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL &= " where " _
                 & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " _
                 & "  and " _
                 & "  tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " and " _
                 & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and " _
                 & "  (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " _
                 & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' " _
                 & "and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Restricts to one insurer by numeric HCD, as in DGAOS13.
            SQL &= " where " _
                 & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " _
                 & "  and " _
                 & "  tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "   and " _
                 & "  tb1.HCD=" & CLng(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & " and " _
                 & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and " _
                 & "  (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " _
                 & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' " _
                 & "and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        R = False
        Try

            ' The reader is released in Finally below.
            rsn = db.ExecuteSql2(SQL)
            If rsn.HasRows Then
                While rsn.Read
                    Dim 年月 As Date = rsn.Item("tb1_TUKI") '2015/10/14 
                    Dim 年度 As Date = rsn.Item("tb1_NENDO") '2015/10/14 
                    ' Same old-code substitution as DGAOS13, also by TCD and HCD.
                    Dim zzＯLDHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & rsn.Item("tb1_TCD") & " and " & "HCD=" & rsn.Item("tb1_HCD"))
                    If zzＯLDHCD = "0" Then zzＯLDHCD = ""
                    Dim zzhcd As String = IIf(zzＯLDHCD <> "", zzＯLDHCD, rsn.Item("tb1_HCD"))

                    ' Shares DCNT and the key arrays with DGAOS13, so calling both appends form 14
                    ' records after form 13 records without overwriting them.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    'レイアウト変数クリア
                    layT = ""

                    'Ａ　レコード区分
                    'データ識別番号
                    'Ｂ　連番
                    layT &= GetWareki(rsn.Item("tb1_NENDO")).Substring(5, 2) ' 2015/10/14 元号なし 
                    ' Same four-character slice from index 5 as DGAOS13, also reused below for the
                    ' 和暦処理年月 field.
                    layT &= GetWarekiYM(rsn.Item("tb1_TUKI")).Substring(5, 4) '請求年月
                    '一連処理番号（同じ一連番号の和暦処理年月とデータ識別番号の組み合わせがユニークない値）

                    'Ｂ　都道府県番号
                    'Ｃ　保険者番号
                    layT &= Integer.Parse(rsn.Item("tb1_TCD")).ToString("00").ToString '都道府県コード
                    ' Old-code substitution and three-digit padding as in DGAOS13, e.g. "7"
                    ' becomes "007".
                    layT &= Integer.Parse(zzhcd).ToString("000").ToString
                    'Ｄ　レコード種別
                    layT &= "A "
                    'Ｅ　様式
                    layT &= "14"
                    'Ｆ　識別符号
                    layT &= "1"

                    'Ｇ　送信処理年月日
                    '2015.08.13 修正（定時処理時、システム日付が返還請求時の審査月年月日を設定する）
                    layT &= Date.Today.ToString("yyMMdd").ToString

                    'Ｈ　和暦処理年月
                    layT &= GetWarekiYM(rsn.Item("tb1_TUKI")).Substring(5, 4) '和暦処理年月

                    ' DIV from 保険者マスタ only for HCD "001" to "887", otherwise one space, with Refer
                    ' evaluated regardless because of IIf.
                    layT &= IIf(rsn.Item("tb1_HCD") >= "001" And rsn.Item("tb1_HCD") <= "887",
                                Refer("保険者マスタ", "DIV", "TCD=" & rsn.Item("tb1_TCD") & " and " & "HCD" & "=" & rsn.Item("tb1_HCD")),
                                " ")
                    ' Same 34 blank characters as in DGAOS13, keeping the two layouts aligned.
                    layT &= "             "
                    layT &= "             "
                    layT &= "        "

                    ' Fifteen 13-character zero fields, the same count as form 13's three
                    ' carry-forward fields plus twelve zero fields, so records of both forms have
                    ' equal length.
                    layT &= "0000000000000"
                    layT &= "0000000000000"
                    layT &= "0000000000000"
                    layT &= "0000000000000"
                    layT &= "0000000000000"
                    layT &= "0000000000000"
                    layT &= "0000000000000"
                    layT &= "0000000000000"
                    layT &= "0000000000000"
                    layT &= "0000000000000"
                    layT &= "0000000000000"
                    layT &= "0000000000000"
                    layT &= "0000000000000"
                    layT &= "0000000000000"
                    layT &= "0000000000000"

                    'キー項目
                    '集計年月
                    If IsDBNull(年月) Then
                        ' keys1 is the four-digit year, as in DGAOS13.
                        keys1(DCNT) = 年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = 年月.ToString("yyyy")
                    End If
                    '表示用集計区分
                    keys2(DCNT) = IIf(rsn.Item("tb1_HCD") = 0, "2A1", IIf(rsn.Item("tb1_HCD") = 999, "2A2", IIf(rsn.Item("tb1_HCD") = 888, "2A3", "2A4")))
                    '都道府県コード
                    keys3(DCNT) = Integer.Parse(rsn.Item("tb1_TCD")).ToString("00").ToString '都道府県コード
                    '保険者コード
                    keys4(DCNT) = Integer.Parse(zzhcd).ToString("000").ToString
                    ' keys2 to keys4 follow the same rules as DGAOS13, and "14" here identifies
                    ' the form.
                    keys5(DCNT) = "14"
                    ' Stored at the same index as the keys written above.
                    ary(DCNT) = layT

                End While
            End If

        Catch ex As Exception
            ' Prefixes the message with DGAOS14 and keeps the cause, while rows already appended
            ' stay in the arrays.
            Throw New Exception("DGAOS14 " & ex.Message, ex)
        Finally
            ' Disposes the reader on every exit path from the Try.
            If rsn IsNot Nothing Then rsn.Dispose()
        End Try
        R = True

        Return R
    End Function
    '=============================================================================

End Class
End Namespace
