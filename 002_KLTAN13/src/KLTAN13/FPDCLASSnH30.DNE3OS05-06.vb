' Builds fixed-width output records for report codes 05 and 06 from NENE3 rows, for a range of
' fiscal years, one prefecture code TCD and optionally one insurer code HCD. Each function runs
' one query, looks up the insurer's old code and division in 保険者マスタ for each row, and writes one
' record per row. Each record goes into the shared array ary, and sort keys go into keys1 to keys5
' at the same index DCNT. Both functions only append to this shared state, so records from
' successive calls pile up until other code of the class reads or resets them.
Option Strict Off
Imports Microsoft.VisualBasic
Imports System
Imports System.Data.Odbc
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace KLTAN13
Partial Public Class FPDCLASSnH30
    ''' <summary>
    ''' 歯科数値
    ''' </summary>
    Public Function DNE3OS05(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim rd As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim strWrite As String = ""
        ' The four columns get a tb1_ alias prefix, and the loop reads them only through these
        ' aliases.
        strSQL = "select "
        strSQL &= " tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.TUKI As tb1_TUKI"
        strSQL &= " from NENE3 as tb1 "

        ' An empty insurer code selects every insurer of the prefecture. Both branches also
        ' require a matching 保険者マスタ row and an N_FPD flag of 1 in 報告マスタ, and they leave out HCD
        ' 901 to 914. The years are quoted with apostrophes doubled. TCD goes through Val, so
        ' "13abc" filters on 13 and text with no leading digits filters on 0.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            '空の場合、全て
            strSQL &= " where " _
                            & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" _
                            & "   and " _
                            & "   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString _
                            & " and " _
                            & "   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                            & "   and " _
                            & "   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " _
                            & "and " _
                            & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' " _
                            & "and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' " _
                            & "and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' HCD is also passed through Val and compared unquoted, so an input of "012" filters
            ' on 12.
            strSQL &= " where " _
                            & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" _
                            & "   and " _
                            & "   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString _
                            & "   and " _
                            & "   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString _
                            & " and " _
                            & "   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                            & "   and " _
                            & "   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " _
                            & "and " _
                            & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' " _
                            & "and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' " _
                            & "and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        ' The result stays False until the loop completes, but errors are rethrown below, so
        ' callers see either True or an exception.
        DNE3OS05 = False
        Try
            ' An empty result leaves DCNT and every array unchanged and still returns True.
            rd = db.ExecuteSql2(strSQL, -1)
            If rd.HasRows = True Then
                While rd.Read()
                    ' DateTime(0) is the same value as Nothing for a DateTime, so a null TUKI
                    ' later passes the Nothing test and the sort year falls back to NENDO.
                    Dim nengppkbn As DateTime = New DateTime(0)
                    If IsDBNull(rd("tb1_TUKI")) = False Then
                        nengppkbn = rd("tb1_TUKI")
                    End If
                    ' A NENDO that CDate cannot read ends the call with the wrapped exception, and
                    ' the rows already appended stay in the arrays.
                    Dim wNENDO As DateTime = CDate(rd("tb1_NENDO"))
                    '保険者区分
                    Dim hknja As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & rd("tb1_TCD") & " and " & "HCD=" & rd("tb1_HCD"))
                    ' An OLDHCD of "0" counts as no old code.
                    If hknja = "0" Then hknja = ""
                    ' Example: OLDHCD "0" and HCD 5 give hknjadiv 5, written below as "005". An
                    ' OLDHCD that is not an integer makes Integer.Parse fail.
                    Dim hknjadiv As String = IIf(hknja <> "", hknja, rd("tb1_HCD"))
                    ' DCNT is advanced before the arrays grow, so the new row lands at index DCNT
                    ' and all seven arrays keep the same length. keys0 is resized but not assigned
                    ' here.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    ' Record header, in order: two characters of GetWareki at offset 5, four
                    ' zeros, two-digit TCD, three-digit insurer number, E3, report code, 2,
                    ' today's date as yyMMdd, and four zeros. That makes 26 characters
                    ' (2+4+2+3+2+2+1+6+4).
                    strWrite = ""
                    'レコード識別情報
                    strWrite &= GetWareki(rd("tb1_NENDO")).Substring(5, 2) '作成年度
                    strWrite &= "0000" 'システムから自動で入れる
                    ' Example: TCD 1 is written as "01". The same text is stored in keys3.
                    strWrite &= Integer.Parse(rd("tb1_TCD")).ToString("00").ToString  '都道府県の一番（2桁）
                    strWrite &= Integer.Parse(hknjadiv).ToString("000").ToString  '保険者番号
                    strWrite &= "E3" '出力情報３
                    strWrite &= "05"
                    strWrite &= "2"
                    'データ年月日:データ年月日を西暦の下2桁で変換
                    strWrite &= Date.Today.ToString("yyMMdd").ToString

                    strWrite &= "0000"
                    ' HCD 0, 888 or 999 give "0". Otherwise DIV is forced to a number by +0 and
                    ' CDbl, so "2" prints as "2", and a two-digit division makes the record one
                    ' character longer. IIf evaluates both branches, so the DIV lookup and its
                    ' conversion run for those three codes as well, and a non-numeric DIV raises
                    ' an error even then.
                    strWrite &= IIf(rd("tb1_HCD") = 0 Or rd("tb1_HCD") = 888 Or rd("tb1_HCD") = 999, "0", CDbl(Refer("保険者マスタ", "DIV", "TCD=" & rd("tb1_TCD") & " And " & "HCD" & "=" & rd("tb1_HCD")) + 0).ToString("0").ToString)

                    ' The fixed tail is 34 blanks (13+13+8) and then 15 zero fields of 13 digits
                    ' (195 characters). With a one-digit division, a record is 26+1+34+195 = 256
                    ' characters.
                    strWrite &= "             "
                    strWrite &= "             "
                    strWrite &= "        "
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    'ソート用キーの保存
                    If nengppkbn = Nothing Then
                        ' When TUKI is null, keys1 takes the four-digit year of NENDO. Otherwise
                        ' it takes the year of TUKI.
                        keys1(DCNT) = wNENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = nengppkbn.ToString("yyyy")
                    End If
                    ' keys2 is the same constant in both functions. keys3 and keys4 repeat the TCD
                    ' and insurer text written into the record.
                    keys2(DCNT) = "253"
                    keys3(DCNT) = Integer.Parse(rd("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(hknjadiv).ToString("000").ToString
                    keys5(DCNT) = "05"

                    ' The record shares its index with its keys, which keeps ary aligned with the
                    ' key arrays.
                    ary(DCNT) = strWrite
                End While
            End If
        Catch ex As Exception
            ' The method name prefix shows which report failed, and the original error is kept as
            ' the inner exception.
            Throw New Exception("DNE3OS05 " + ex.Message, ex)
        Finally
            ' rd stays Nothing when ExecuteSql2 throws, hence the check.
            If rd IsNot Nothing Then rd.Dispose()
        End Try

        DNE3OS05 = True
    End Function
    ''' <summary>
    ''' 大腸
    ''' </summary>
    Public Function DNE3OS06(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' Uses the same query, lookups and record layout as DNE3OS05. It differs only in report
        ' code 06 in the record and in keys5, and in its error prefix, so any layout change must
        ' be made in both functions.
        Dim rd As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim strWrite As String = ""
        strSQL = "select "
        strSQL &= " tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.TUKI As tb1_TUKI"
        strSQL &= " from NENE3 as tb1 "

        ' An empty insurer code takes all insurers of the prefecture, with the same 保険者マスタ, N_FPD
        ' and 901 to 914 filters as the other branch.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            '空の場合、全て
            strSQL &= " where " _
                                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" _
                                & "   and " _
                                & "   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString _
                                & " and " _
                                & "   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                                & "   and " _
                                & "   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " _
                                & "and " _
                                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' " _
                                & "and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' " _
                                & "and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            strSQL &= " where " _
                                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" _
                                & "   and " _
                                & "   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString _
                                & "   and " _
                                & "   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString _
                                & " and " _
                                & "   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                                & "   and " _
                                & "   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " _
                                & "and " _
                                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' " _
                                & "and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' " _
                                & "and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        DNE3OS06 = False
        Try
            rd = db.ExecuteSql2(strSQL, -1)
            If rd.HasRows = True Then
                While rd.Read()
                    Dim nengppkbn As DateTime = New DateTime(0)
                    ' A null TUKI leaves the DateTime(0) default, which the Nothing test below
                    ' treats as missing.
                    If IsDBNull(rd("tb1_TUKI")) = False Then
                        nengppkbn = rd("tb1_TUKI")
                    End If
                    Dim wNENDO As DateTime = CDate(rd("tb1_NENDO"))
                    '保険者区分
                    Dim hknja As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & rd("tb1_TCD") & " and " & "HCD=" & rd("tb1_HCD"))
                    If hknja = "0" Then hknja = ""
                    ' Falls back to the current HCD when OLDHCD is empty or "0". The result must
                    ' parse as an integer below.
                    Dim hknjadiv As String = IIf(hknja <> "", hknja, rd("tb1_HCD"))
                    ' Each row grows every array by one, so ary and the key arrays share index
                    ' DCNT across both report functions.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    strWrite = ""
                    'レコード識別情報
                    strWrite &= GetWareki(rd("tb1_NENDO")).Substring(5, 2) '作成年度
                    strWrite &= "0000" 'システムから自動で入れる
                    strWrite &= Integer.Parse(rd("tb1_TCD")).ToString("00").ToString  '都道府県の一番（2桁）
                    strWrite &= Integer.Parse(hknjadiv).ToString("000").ToString  '保険者番号
                    strWrite &= "E3" '出力情報３
                    ' The report code is the only header field that differs from DNE3OS05.
                    strWrite &= "06"
                    strWrite &= "2"
                    'データ年月日:データ年月日を西暦の下2桁で変換
                    strWrite &= Date.Today.ToString("yyMMdd").ToString

                    strWrite &= "0000"
                    ' IIf evaluates the DIV lookup even for HCD 0, 888 and 999, so its numeric
                    ' conversion must succeed for every row.
                    strWrite &= IIf(rd("tb1_HCD") = 0 Or rd("tb1_HCD") = 888 Or rd("tb1_HCD") = 999, "0", CDbl(Refer("保険者マスタ", "DIV", "TCD=" & rd("tb1_TCD") & " And " & "HCD" & "=" & rd("tb1_HCD")) + 0).ToString("0").ToString)

                    strWrite &= "             "
                    strWrite &= "             "
                    strWrite &= "        "
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    strWrite &= "0000000000000"
                    'ソート用キーの保存
                    If nengppkbn = Nothing Then
                        keys1(DCNT) = wNENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = nengppkbn.ToString("yyyy")
                    End If
                    keys2(DCNT) = "253"
                    keys3(DCNT) = Integer.Parse(rd("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(hknjadiv).ToString("000").ToString
                    ' keys5 carries report code 06, which keeps these records distinguishable from
                    ' the 05 records in the same arrays.
                    keys5(DCNT) = "06"

                    ary(DCNT) = strWrite
                End While
            End If
        Catch ex As Exception
            ' Wraps the error with this method's name and keeps the original as the inner
            ' exception.
            Throw New Exception("DNE3OS06 " + ex.Message, ex)
        Finally
            If rd IsNot Nothing Then rd.Dispose()
        End Try

        ' Reached only after every row has been appended without an error.
        DNE3OS06 = True
    End Function
End Class
End Namespace
