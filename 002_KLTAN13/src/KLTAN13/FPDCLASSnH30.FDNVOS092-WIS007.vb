' Builds in-memory output rows for a data file replacement run, in two groups. FDNVOS092 and
' FDNVOS102 query 別表V年 for a year range, with optional gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ and gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ filters.
' For each row they append a fixed-width text record to ary and matching keys to keys1 to keys5,
' all grown together under the shared counter DCNT. FDNWIS001 resets 入所老人S and fills one row per
' qualifying SRTWK entry of type "W " 01; FDNWIS002 to FDNWIS007 find those rows through
' HYOU_SEARCH_FPD2 and add more amount columns, relying on the array FDNWIS001 allocates. Every
' method returns True or throws an exception prefixed with its own name.
Option Explicit On

Imports System
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Math
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.Table


Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    '<remarks>
    'ﾃﾞｰﾀﾌｧｲﾙ差換処理(振替時)_1.出力処理
    '**'0920**
    '</remarks>
    Public Function FDNVOS092(ByVal g開始年度 As String,
                           ByVal g終了年度 As String,
                           ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                           ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim myReader As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim strWK1 As String = ""
        ' The query reads only the four columns the record and keys need, aliased with a tb1_
        ' prefix so the reader fields below can be named without ambiguity.
        strSQL = "select "
        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.区分 as tb1_区分"
        strSQL += " from 別表V年 as tb1 "
        ' With no insurer code, rows for every HCD present in 保険者マスタ are taken, and HCD 901
        ' through 914 are excluded in both branches. The year bounds are quoted literals with
        ' single quotes doubled, and BETWEEN keeps both ends.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSQL += " WHERE tb1.NENDO BETWEEN '" & Replace(g開始年度, "'", "''") & "' AND '" & Replace(g終了年度, "'", "''") & "' AND EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD=tb1.HCD) AND (tb1.HCD<>901 AND tb1.HCD<>902 AND tb1.HCD<>903 AND tb1.HCD<>904 AND tb1.HCD<>905 AND tb1.HCD<>906 AND tb1.HCD<>907 AND tb1.HCD<>908 AND tb1.HCD<>909 AND tb1.HCD<>910 AND tb1.HCD<>911 AND tb1.HCD<>912 AND tb1.HCD<>913 AND tb1.HCD<>914)"
        Else
            ' The insurer code is parsed with Long.Parse before the Try block, so a non-numeric
            ' value throws a FormatException without the method-name prefix; leading zeros vanish,
            ' e.g. "012" becomes 12.
            strSQL += " WHERE tb1.NENDO BETWEEN '" & Replace(g開始年度, "'", "''") & "' AND '" & Replace(g終了年度, "'", "''") & "' AND EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD=tb1.HCD) AND tb1.HCD=" & Long.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() & " AND (tb1.HCD<>901 AND tb1.HCD<>902 AND tb1.HCD<>903 AND tb1.HCD<>904 AND tb1.HCD<>905 AND tb1.HCD<>906 AND tb1.HCD<>907 AND tb1.HCD<>908 AND tb1.HCD<>909 AND tb1.HCD<>910 AND tb1.HCD<>911 AND tb1.HCD<>912 AND tb1.HCD<>913 AND tb1.HCD<>914) "
        End If
        ' Val reads leading digits and yields 0 for text without any, so "13" and "13x" both give
        ' TCD=13, while "x" gives TCD=0.
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            strSQL += " AND tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If
        FDNVOS092 = False
        Try
            ' With no matching rows, DCNT and the arrays stay untouched and the method still
            ' returns True.
            myReader = db.ExecuteSql2(strSQL, -1)
            If myReader.HasRows Then
                While myReader.Read()
                    ' NENDO is converted to Date implicitly here and parsed again below; a null or
                    ' non-date value throws, and the Catch wraps it.
                    Dim kDate As Date = myReader("tb1_NENDO")
                    ' DCNT is not reset here, so each call appends after records already held,
                    ' including those from FDNVOS102. Every array is ReDim Preserve'd to upper
                    ' bound DCNT, so index DCNT is the new slot and all seven arrays keep the same
                    ' length; if DCNT starts at 0, the first record lands at index 1.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    strWK1 = ""
                    ' The record opens with two characters taken from GetWarekiYM at zero-based
                    ' index 5; a result shorter than seven characters throws
                    ' ArgumentOutOfRangeException, which the Catch wraps.
                    strWK1 += GetWarekiYM(Date.Parse(myReader("tb1_NENDO"))).Substring(5, 2)
                    strWK1 += "0000"
                    ' TCD and HCD are zero-padded to two and three digits, e.g. TCD 7 and HCD 12
                    ' give "07012"; a value wider than its pattern keeps all its digits and shifts
                    ' every later field.
                    strWK1 += Integer.Parse(myReader("tb1_TCD")).ToString("00")
                    strWK1 += Integer.Parse(myReader("tb1_HCD")).ToString("000")
                    'V区分
                    strWK1 += If(myReader("tb1_区分") = 2, "V2",
                                 If(myReader("tb1_区分") = 3, "V3",
                                    If(myReader("tb1_区分") = 4, "V4",
                                       If(myReader("tb1_区分") = 5, "V5", "V "))))
                    ' After the two-character V class (区分 2 to 5 give "V2" to "V5", any other
                    ' value "V "), the record carries table number "09", then "2", today's date as
                    ' yyMMdd and "0000".
                    strWK1 += "09"
                    strWK1 += "2"
                    strWK1 += Date.Today.ToString("yyMMdd")
                    strWK1 += "0000"
                    ' For HCD between 001 and 887 the DIV value is read from 保険者マスタ through Refer
                    ' for the same TCD and HCD; otherwise a single space is written. Both
                    ' comparisons run, since And does not short-circuit, and the width of this
                    ' field follows whatever Refer returns.
                    strWK1 += If(myReader("tb1_HCD") >= "001" And myReader("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & myReader("tb1_TCD") & " AND " & "HCD" & "=" & myReader("tb1_HCD")), " ")
                    strWK1 += "             "    '保険者コード
                    strWK1 += "             "    '予備
                    strWK1 += "        "          '予備
                    ' Fifteen thirteen-digit zero fields close the record; this output carries no
                    ' amounts from 別表V年.
                    strWK1 += "0000000000000"     '項目No.1-別表V年
                    strWK1 += "0000000000000"     '項目No.2-別表V年
                    strWK1 += "0000000000000"     '項目No.3-別表V年
                    strWK1 += "0000000000000"     '項目No.4-別表V年
                    strWK1 += "0000000000000"     '項目No.5-別表V年
                    strWK1 += "0000000000000"     '項目No.6-別表V年
                    strWK1 += "0000000000000"     '項目No.7-別表V年
                    strWK1 += "0000000000000"     '項目No.8-別表V年
                    strWK1 += "0000000000000"     '項目No.9-別表V年
                    strWK1 += "0000000000000"     '項目No.10-別表V年
                    strWK1 += "0000000000000"     '項目No.11-別表V年
                    strWK1 += "0000000000000"     '項目No.12-別表V年
                    strWK1 += "0000000000000"     '項目No.13-別表V年
                    strWK1 += "0000000000000"     '項目No.14-別表V年
                    strWK1 += "0000000000000"     '項目No.15-別表V年
                    ' keys1 to keys5 sit at the same index as the record in ary. keys2 maps 区分 3
                    ' to "3V3" and any value outside 2 to 5 to "3V0", where the record itself
                    ' shows "V ".
                    keys1(DCNT) = kDate.ToString("yyyy")
                    keys2(DCNT) = If(myReader("tb1_区分") = 2, "3V2",
                                 If(myReader("tb1_区分") = 3, "3V3",
                                    If(myReader("tb1_区分") = 4, "3V4",
                                       If(myReader("tb1_区分") = 5, "3V5", "3V0"))))
                    keys3(DCNT) = Integer.Parse(myReader("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Integer.Parse(myReader("tb1_HCD")).ToString("000")
                    ' keys5 repeats the table number written into the record, so the two have to
                    ' change together.
                    keys5(DCNT) = "09"
                    ary(DCNT) = strWK1
                End While
            End If
        Catch ex As Exception
            ' The original exception is kept as the inner exception; records already appended
            ' before the failure remain in the arrays.
            Throw New Exception("FDNVOS092 " & ex.Message, ex)
        Finally
            ' The reader is disposed on success and on failure; it is still Nothing if ExecuteSql2
            ' itself throws.
            If myReader IsNot Nothing Then myReader.Dispose()
        End Try
        FDNVOS092 = True
    End Function

    '<remarks>
    'ﾃﾞｰﾀﾌｧｲﾙ差換処理(振替時)_2.出力処理
    '**'1020**
    '</remarks>
    Public Function FDNVOS102(ByVal g開始年度 As String,
                           ByVal g終了年度 As String,
                           ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                           ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' Same query, filters, key handling and record layout as FDNVOS092; only the table number
        ' "10" in the record and in keys5 differs, and DCNT continues from whatever the earlier
        ' call left.
        Dim myReader As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim strWK1 As String = ""
        strSQL = "select "
        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.区分 as tb1_区分"
        strSQL += " from 別表V年 as tb1 "
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSQL += " WHERE tb1.NENDO BETWEEN '" & Replace(g開始年度, "'", "''") & "' AND '" & Replace(g終了年度, "'", "''") & "' AND EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD=tb1.HCD) AND (tb1.HCD<>901 AND tb1.HCD<>902 AND tb1.HCD<>903 AND tb1.HCD<>904 AND tb1.HCD<>905 AND tb1.HCD<>906 AND tb1.HCD<>907 AND tb1.HCD<>908 AND tb1.HCD<>909 AND tb1.HCD<>910 AND tb1.HCD<>911 AND tb1.HCD<>912 AND tb1.HCD<>913 AND tb1.HCD<>914)"
        Else
            strSQL += " WHERE tb1.NENDO BETWEEN '" & Replace(g開始年度, "'", "''") & "' AND '" & Replace(g終了年度, "'", "''") & "' AND EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD=tb1.HCD) AND tb1.HCD=" & Long.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() & " AND (tb1.HCD<>901 AND tb1.HCD<>902 AND tb1.HCD<>903 AND tb1.HCD<>904 AND tb1.HCD<>905 AND tb1.HCD<>906 AND tb1.HCD<>907 AND tb1.HCD<>908 AND tb1.HCD<>909 AND tb1.HCD<>910 AND tb1.HCD<>911 AND tb1.HCD<>912 AND tb1.HCD<>913 AND tb1.HCD<>914) "
        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            strSQL += " AND tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If
        FDNVOS102 = False
        Try
            myReader = db.ExecuteSql2(strSQL, -1)
            If myReader.HasRows Then

                While myReader.Read()
                    Dim kDate As Date = myReader("tb1_NENDO")
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    strWK1 = ""
                    ' Same two-character slice from GetWarekiYM as in FDNVOS092, with the same
                    ' length requirement.
                    strWK1 += GetWarekiYM(Date.Parse(myReader("tb1_NENDO"))).Substring(5, 2)
                    strWK1 += "0000"
                    strWK1 += Integer.Parse(myReader("tb1_TCD")).ToString("00")
                    strWK1 += Integer.Parse(myReader("tb1_HCD")).ToString("000")
                    'V区分
                    strWK1 += If(myReader("tb1_区分") = 2, "V2",
                                 If(myReader("tb1_区分") = 3, "V3",
                                    If(myReader("tb1_区分") = 4, "V4",
                                       If(myReader("tb1_区分") = 5, "V5", "V "))))
                    ' Table number for this output; keys5 below has to carry the same value.
                    strWK1 += "10"
                    strWK1 += "2"
                    strWK1 += Date.Today.ToString("yyMMdd")
                    strWK1 += "0000"
                    strWK1 += If(myReader("tb1_HCD") >= "001" And myReader("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & myReader("tb1_TCD") & " AND " & "HCD" & "=" & myReader("tb1_HCD")), " ")
                    strWK1 += "             "    '保険者コード
                    strWK1 += "             "    '予備
                    strWK1 += "        "          '予備
                    strWK1 += "0000000000000"     '項目No.1-別表V年
                    strWK1 += "0000000000000"     '項目No.2-別表V年
                    strWK1 += "0000000000000"     '項目No.3-別表V年
                    strWK1 += "0000000000000"     '項目No.4-別表V年
                    strWK1 += "0000000000000"     '項目No.5-別表V年
                    strWK1 += "0000000000000"     '項目No.6-別表V年
                    strWK1 += "0000000000000"     '項目No.7-別表V年
                    strWK1 += "0000000000000"     '項目No.8-別表V年
                    strWK1 += "0000000000000"     '項目No.9-別表V年
                    strWK1 += "0000000000000"     '項目No.10-別表V年
                    strWK1 += "0000000000000"     '項目No.11-別表V年
                    strWK1 += "0000000000000"     '項目No.12-別表V年
                    strWK1 += "0000000000000"     '項目No.13-別表V年
                    strWK1 += "0000000000000"     '項目No.14-別表V年
                    strWK1 += "0000000000000"     '項目No.15-別表V年
                    keys1(DCNT) = kDate.ToString("yyyy")
                    keys2(DCNT) = If(myReader("tb1_区分") = 2, "3V2",
                                 If(myReader("tb1_区分") = 3, "3V3",
                                    If(myReader("tb1_区分") = 4, "3V4",
                                       If(myReader("tb1_区分") = 5, "3V5", "3V0"))))
                    keys3(DCNT) = Integer.Parse(myReader("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Integer.Parse(myReader("tb1_HCD")).ToString("000")
                    ' Matches the "10" written into the record above.
                    keys5(DCNT) = "10"
                    ary(DCNT) = strWK1
                End While
            End If
        Catch ex As Exception
            ' Wraps the failure with this method's name so the caller can tell the two outputs
            ' apart.
            Throw New Exception("FDNVOS102 " & ex.Message, ex)
        Finally
            If myReader IsNot Nothing Then myReader.Dispose()
        End Try
        FDNVOS102 = True

    End Function

    '<remarks>
    'ﾃﾞｰﾀﾌｧｲﾙ差換処理(移動データ作成処理)_1.出力処理
    'W
    '</remarks>
    Public Function FDNWIS001(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim strWork1 As String = "W "
        Dim strWork2 As String = "01"
        Dim intWork1 As Integer = 0

        ' ReDim without Preserve discards earlier contents and gives one row per SRTWK row from 0
        ' to inBufCnt1, with 261 columns (0 to 260); rows left over after filtering keep their
        ' default values.
        ReDim Me.入所老人S(inBufCnt1, 260)

        FDNWIS001 = False
        Try
            For i As Integer = 0 To inBufCnt1
                ' strWork1 includes a trailing space and the comparison is exact, so only rows
                ' with "W " in column 4 and "01" in column 5 qualify, and then only those that
                ' DSPFLG accepts.
                If (strWork1 = SRTWK(i, 4)) Then
                    If (strWork2 = SRTWK(i, 5)) Then
                        If (DSPFLG(SRTWK, i)) Then
                            '出力対象
                            If Not ((DateTime.Parse(SRTWK(i, 29)).ToString("yyyyMMdd") < DateTime.Parse(g開始年度).ToString("yyyyMMdd")) Or (DateTime.Parse(SRTWK(i, 29)).ToString("yyyyMMdd") > DateTime.Parse(g終了年度).ToString("yyyyMMdd"))) Then
                                ' The date check above compares yyyyMMdd strings, whose text order
                                ' matches date order, and keeps both ends: with bounds 2020/04/01
                                ' and 2021/03/31, a column 29 date of 2021/03/31 gives "20210331",
                                ' which is not greater than the end, so the row is kept. An
                                ' unparsable date throws and is wrapped.
                                Me.入所老人S(intWork1, 0) = SRTWK(i, 29)           'クラス内ソート用
                                Me.入所老人S(intWork1, 1) = ""                     '年月
                                ' SRTWK columns 2 and 3 become the two-digit TCD and three-digit
                                ' HCD; Integer.Parse throws on a blank or non-numeric cell.
                                Me.入所老人S(intWork1, 2) = Integer.Parse(SRTWK(i, 2)).ToString("00")
                                Me.入所老人S(intWork1, 3) = Integer.Parse(SRTWK(i, 3)).ToString("000")

                                Me.入所老人S(intWork1, 5) = ""                      'V区分
                                ' Column 4 is set to 1 and column 76 to "0" for each row created
                                ' here; the later methods in this file do not write them.
                                Me.入所老人S(intWork1, 4) = 1                       '種類

                                Me.入所老人S(intWork1, 76) = "0"

                                '44表項目
                                Me.入所老人S(intWork1, 6) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")
                                ' Source columns 13 and 16 to 20 go to columns 6, 9, 10, 11, 13
                                ' and 14 as twelve-digit zero-padded text, e.g. 12345 gives
                                ' "000000012345". A negative value keeps its minus sign ahead of
                                ' the digits. Columns 7, 8 and 12 stay unset here, and FDNWIS007
                                ' later writes 12.
                                Me.入所老人S(intWork1, 9) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")
                                Me.入所老人S(intWork1, 10) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")
                                Me.入所老人S(intWork1, 11) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")
                                Me.入所老人S(intWork1, 13) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")
                                Me.入所老人S(intWork1, 14) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")
                                ' intWork1 advances only for kept rows, so 入所老人S is filled densely
                                ' from row 0 in SRTWK order.
                                intWork1 += 1
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' Rows written before the failing one stay in 入所老人S.
            Throw New Exception("FDNWIS001 " & ex.Message, ex)
        End Try
        FDNWIS001 = True
    End Function

    '<remarks>
    'ﾃﾞｰﾀﾌｧｲﾙ差換処理(移動データ作成処理)_2.出力処理
    'W2
    '</remarks>
    Public Function FDNWIS002(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        ' Selects SRTWK rows of type "W " 02, with the same DSPFLG test and inclusive date filter
        ' as FDNWIS001.
        Dim strWork1 As String = "W "
        Dim strWork2 As String = "02"
        Dim intWork1 As Integer = 0
        ' Key column names passed to HYOU_SEARCH_FPD2 to find the 入所老人S row that matches the
        ' current SRTWK row.
        Dim strWork3() As String = {"NENDO", "TUKI", "TCD", "HCD", "区分"}

        FDNWIS002 = False
        Try
            ' SRTWK columns 22 to 25 and 27 feed 入所老人S columns 31 to 34 and 37; source column 26
            ' is not read, and target columns 35 and 36 are not written.
            For i As Integer = 0 To inBufCnt1
                If (strWork1 = SRTWK(i, 4)) Then
                    If (strWork2 = SRTWK(i, 5)) Then
                        If (DSPFLG(SRTWK, i)) Then
                            '出力対象
                            If Not ((DateTime.Parse(SRTWK(i, 29)).ToString("yyyyMMdd") < DateTime.Parse(g開始年度).ToString("yyyyMMdd")) Or (DateTime.Parse(SRTWK(i, 29)).ToString("yyyyMMdd") > DateTime.Parse(g終了年度).ToString("yyyyMMdd"))) Then
                                ' No row is allocated here. The amounts go into the row index
                                ' HYOU_SEARCH_FPD2 returns, so 入所老人S has to already hold the rows
                                ' FDNWIS001 created.
                                intWork1 = HYOU_SEARCH_FPD2("SRTWK", i, "入所老人S", strWork3)

                                '45表
                                '①総費用
                                Me.入所老人S(intWork1, 31) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")
                                '②介護給付費
                                Me.入所老人S(intWork1, 32) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")
                                '③特定入所者介護サービス費
                                Me.入所老人S(intWork1, 33) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")
                                '④受領委任額等
                                Me.入所老人S(intWork1, 34) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")
                                '　9. 特残（利用者負担合計）
                                Me.入所老人S(intWork1, 37) = Long.Parse(SRTWK(i, 27)).ToString("000000000000")
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            Throw New Exception("FDNWIS002 " & ex.Message, ex)
        End Try
        FDNWIS002 = True
    End Function

    '<remarks>
    'ﾃﾞｰﾀﾌｧｲﾙ差換処理(移動データ作成処理)_3.出力処理
    'W3
    '</remarks>
    Public Function FDNWIS003(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        ' Same selection as FDNWIS002 but for type "03".
        Dim strWork1 As String = "W "
        Dim strWork2 As String = "03"
        Dim intWork1 As Integer = 0
        Dim strWork3() As String = {"NENDO", "TUKI", "TCD", "HCD", "区分"}

        FDNWIS003 = False
        Try
            ' Unlike FDNWIS002, the sources start at column 14: SRTWK 14 to 17 and 19 go to 入所老人S
            ' 39 to 42 and 45, and source column 18 is not read.
            For i As Integer = 0 To inBufCnt1
                If (strWork1 = SRTWK(i, 4)) Then
                    If (strWork2 = SRTWK(i, 5)) Then
                        If (DSPFLG(SRTWK, i)) Then
                            '出力対象
                            If Not ((DateTime.Parse(SRTWK(i, 29)).ToString("yyyyMMdd") < DateTime.Parse(g開始年度).ToString("yyyyMMdd")) Or (DateTime.Parse(SRTWK(i, 29)).ToString("yyyyMMdd") > DateTime.Parse(g終了年度).ToString("yyyyMMdd"))) Then
                                ' When a key matches a row that FDNWIS002 already filled, these
                                ' columns land in that same 入所老人S row beside its values.
                                intWork1 = HYOU_SEARCH_FPD2("SRTWK", i, "入所老人S", strWork3)

                                '46表
                                '①総費用
                                Me.入所老人S(intWork1, 39) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")
                                '②介護給付費
                                Me.入所老人S(intWork1, 40) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")
                                '③特定入所者介護サービス費
                                Me.入所老人S(intWork1, 41) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")
                                '④受領委任額等
                                Me.入所老人S(intWork1, 42) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")
                                '　9. 特残（利用者負担合計）
                                Me.入所老人S(intWork1, 45) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            Throw New Exception("FDNWIS003 " & ex.Message, ex)
        End Try
        FDNWIS003 = True
    End Function

    '<remarks>
    'ﾃﾞｰﾀﾌｧｲﾙ差換処理(移動データ作成処理)_4.出力処理
    'W4
    '</remarks>
    Public Function FDNWIS004(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim strWork1 As String = "W "
        ' Type "04" rows carry the widest set of amounts among these methods.
        Dim strWork2 As String = "04"
        Dim intWork1 As Integer = 0
        Dim strWork3() As String = {"NENDO", "TUKI", "TCD", "HCD", "区分"}

        FDNWIS004 = False
        Try
            ' SRTWK columns 18 to 24 map one-to-one to 入所老人S 59 to 65, then 26 and 27 go to 66 and
            ' 67; source column 25 is skipped.
            For i As Integer = 0 To inBufCnt1
                If (strWork1 = SRTWK(i, 4)) Then
                    If (strWork2 = SRTWK(i, 5)) Then
                        If (DSPFLG(SRTWK, i)) Then
                            '出力対象
                            If Not ((DateTime.Parse(SRTWK(i, 29)).ToString("yyyyMMdd") < DateTime.Parse(g開始年度).ToString("yyyyMMdd")) Or (DateTime.Parse(SRTWK(i, 29)).ToString("yyyyMMdd") > DateTime.Parse(g終了年度).ToString("yyyyMMdd"))) Then
                                ' A DateTime.Parse or Long.Parse failure on any qualifying row
                                ' ends the loop and leaves the rows written so far in place,
                                ' surfacing as an exception prefixed FDNWIS004.
                                intWork1 = HYOU_SEARCH_FPD2("SRTWK", i, "入所老人S", strWork3)

                                '47表
                                '①総費用
                                Me.入所老人S(intWork1, 59) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")
                                '②介護給付費
                                Me.入所老人S(intWork1, 60) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")
                                '③特定入所者介護サービス費
                                Me.入所老人S(intWork1, 61) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")
                                '④受領委任額等
                                Me.入所老人S(intWork1, 62) = Long.Parse(SRTWK(i, 21)).ToString("000000000000")
                                '⑥利用者負担額
                                Me.入所老人S(intWork1, 63) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")
                                '⑦負担限度額
                                Me.入所老人S(intWork1, 64) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")
                                '⑧超過負担額
                                Me.入所老人S(intWork1, 65) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")
                                '　9. 特残（利用者負担合計）
                                '　6.+7.
                                Me.入所老人S(intWork1, 66) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")
                                '　7. 特残（食費・居住費）
                                Me.入所老人S(intWork1, 67) = Long.Parse(SRTWK(i, 27)).ToString("000000000000")
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            Throw New Exception("FDNWIS004 " & ex.Message, ex)
        End Try
        FDNWIS004 = True
    End Function

    '<remarks>
    'ﾃﾞｰﾀﾌｧｲﾙ差換処理(移動データ作成処理)_5.出力処理
    'W5
    '</remarks>
    Public Function FDNWIS005(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim strWork1 As String = "W "
        Dim strWork2 As String = "05"
        Dim intWork1 As Integer = 0
        Dim strWork3() As String = {"NENDO", "TUKI", "TCD", "HCD", "区分"}

        FDNWIS005 = False
        Try
            ' SRTWK columns 13 to 15 and 17 go to 入所老人S 68 to 71, right after FDNWIS004's last
            ' column, 67; source column 16 is not read.
            For i As Integer = 0 To inBufCnt1
                If (strWork1 = SRTWK(i, 4)) Then
                    If (strWork2 = SRTWK(i, 5)) Then
                        If (DSPFLG(SRTWK, i)) Then
                            '出力対象
                            If Not ((DateTime.Parse(SRTWK(i, 29)).ToString("yyyyMMdd") < DateTime.Parse(g開始年度).ToString("yyyyMMdd")) Or (DateTime.Parse(SRTWK(i, 29)).ToString("yyyyMMdd") > DateTime.Parse(g終了年度).ToString("yyyyMMdd"))) Then
                                ' Located with the same five key names as the other type methods,
                                ' so all types for one key share one row.
                                intWork1 = HYOU_SEARCH_FPD2("SRTWK", i, "入所老人S", strWork3)

                                '48表
                                '①総費用
                                Me.入所老人S(intWork1, 68) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")
                                '②介護給付費
                                Me.入所老人S(intWork1, 69) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")
                                '③特定入所者介護サービス費
                                Me.入所老人S(intWork1, 70) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")
                                '　9. 特残（利用者負担合計）
                                Me.入所老人S(intWork1, 71) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            Throw New Exception("FDNWIS005 " & ex.Message, ex)
        End Try
        FDNWIS005 = True
    End Function

    '<remarks>
    'ﾃﾞｰﾀﾌｧｲﾙ差換処理(移動データ作成処理)_7.出力処理
    'W7
    '</remarks>
    Public Function FDNWIS007(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim strWork1 As String = "W "
        Dim strWork2 As String = "07"
        Dim intWork1 As Integer = 0
        Dim strWork3() As String = {"NENDO", "TUKI", "TCD", "HCD", "区分"}

        FDNWIS007 = False
        Try
            ' Only one value is copied for type "07": SRTWK column 19 into 入所老人S column 12, the
            ' column FDNWIS001 leaves unset between its columns 11 and 13.
            For i As Integer = 0 To inBufCnt1
                If (strWork1 = SRTWK(i, 4)) Then
                    If (strWork2 = SRTWK(i, 5)) Then
                        If (DSPFLG(SRTWK, i)) Then
                            '出力対象
                            If Not ((DateTime.Parse(SRTWK(i, 29)).ToString("yyyyMMdd") < DateTime.Parse(g開始年度).ToString("yyyyMMdd")) Or (DateTime.Parse(SRTWK(i, 29)).ToString("yyyyMMdd") > DateTime.Parse(g終了年度).ToString("yyyyMMdd"))) Then
                                ' The row index comes from the same key lookup, so this value
                                ' joins the row that FDNWIS001 built for the same key.
                                intWork1 = HYOU_SEARCH_FPD2("SRTWK", i, "入所老人S", strWork3)

                                '63表
                                'T63-04 4.不支給（総数）の費用額（給付費）総数
                                Me.入所老人S(intWork1, 12) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            Throw New Exception("FDNWIS007 " & ex.Message, ex)
        End Try
        FDNWIS007 = True
    End Function
End Class
End Namespace
