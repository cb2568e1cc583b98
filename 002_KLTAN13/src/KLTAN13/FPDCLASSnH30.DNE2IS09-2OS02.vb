' Copies amounts from rows of the SRTWK table into the NENE2S table (DNE2IS09, DNE2IS12), and
' builds fixed-width text records from NENE2 database rows (DNE2OS01, DNE2OS02). The two IS
' functions pick SRTWK rows by columns 4 and 5, by DSPFLG and by a year range in column 29. They
' find the matching NENE2S row through HYOU_SEARCH_FPD on the four key names and overwrite set
' columns of that row. The two OS functions append one record per database row to the shared
' arrays ary and keys1 to keys5, advancing the shared counter DCNT. Calling them in turn therefore
' stacks their records in call order. Every function returns True when done, or throws with its
' own name prefixed to the message.
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports System.DBNull
Imports System.Math
Imports System.Web.HttpContext
Imports System.Web.UI.Page
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports System.Web.HttpUtility
Imports System.Web.UI
Imports Microsoft.ReportingServices.RdlExpressions.ExpressionHostObjectModel
Imports Microsoft.Reporting.WebForms
Imports KLTAN13.FPDCLASSCS

Namespace KLTAN13
Partial Public Class FPDCLASSnH30


    ''' <summary>
    ''' Rows with codes "E2" and "09" copy fourteen amounts from SRTWK columns 13 to 26 into NENE2S
    ''' columns 25 to 38, a fixed offset of 12.
    ''' </summary>
    Public Function DNE2IS09(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim WK_SINMEI As String = "E2"
        Dim WK_SINYM As String = "09"
        Dim i As Integer = 0

        Dim keys() As String = {"NENDO", "TCD", "HCD", "TUKI"}

        ' The function either throws from the Catch or reaches the True at the end, so a caller
        ' never gets this False back.
        DNE2IS09 = False

        Try
            ' The loop bound is inclusive, so index inBufCnt1 itself is processed.
            For i = 0 To inBufCnt1
                ' AndAlso short-circuits, so DSPFLG runs only for rows whose columns 4 and 5 both
                ' match.
                If WK_SINMEI = SRTWK(i, 4) AndAlso
                   WK_SINYM = SRTWK(i, 5) AndAlso
                   DSPFLG(SRTWK, i) Then

                    ' The comparison is textual and both bounds are inclusive: with bounds "2020"
                    ' and "2022", a row holding "2021" passes and "2023" is skipped.
                    If SRTWK(i, 29) < g開始年度 Or SRTWK(i, 29) > g終了年度 Then
                        Continue For
                    End If

                    Dim pos As Integer
                    ' The index returned for the keys NENDO, TCD, HCD and TUKI is used as a NENDO
                    ' row number with no further check.
                    pos = HYOU_SEARCH_FPD("SRTWK", i, "NENE2S", keys)

                    ' Long.Parse throws on empty or non-integer text such as "12.5", which ends
                    ' the whole loop through the Catch. The format pads to at least 12 digits:
                    ' 1234 becomes "000000001234" and -5 becomes "-000000000005".
                    NENE2S(pos, 25) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")
                    NENE2S(pos, 26) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")
                    NENE2S(pos, 27) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")
                    NENE2S(pos, 28) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")
                    NENE2S(pos, 29) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")
                    NENE2S(pos, 30) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")
                    NENE2S(pos, 31) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")
                    NENE2S(pos, 32) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")
                    NENE2S(pos, 33) = Long.Parse(SRTWK(i, 21)).ToString("000000000000")
                    NENE2S(pos, 34) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")
                    NENE2S(pos, 35) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")
                    NENE2S(pos, 36) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")
                    NENE2S(pos, 37) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")
                    NENE2S(pos, 38) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")
                End If
            Next
        Catch ex As Exception
            ' The original exception is kept as InnerException, so its stack trace survives the
            ' wrapping.
            Throw New Exception("DNE2IS09 " + ex.Message, ex)
        End Try

        DNE2IS09 = True
    End Function

    ''' <summary>
    ''' The selection is the same as in DNE2IS09 but with code "12". When both functions run, one
    ''' NENE2S row with matching keys gets columns 25 to 38 from the "09" rows and columns 39 to 40
    ''' from the "12" rows.
    ''' </summary>
    Public Function DNE2IS12(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim WK_SINMEI As String = "E2"
        Dim WK_SINYM As String = "12"
        Dim i As Integer = 0

        Dim keys() As String = {"NENDO", "TCD", "HCD", "TUKI"}

        DNE2IS12 = False

        Try
            For i = 0 To inBufCnt1
                If WK_SINMEI = SRTWK(i, 4) AndAlso
                   WK_SINYM = SRTWK(i, 5) AndAlso
                   DSPFLG(SRTWK, i) Then

                    If SRTWK(i, 29) < g開始年度 Or SRTWK(i, 29) > g終了年度 Then
                        Continue For
                    End If

                    Dim pos As Integer
                    pos = HYOU_SEARCH_FPD("SRTWK", i, "NENE2S", keys)

                    ' Only SRTWK columns 20 and 21 are taken here; they land in NENE2S columns 39
                    ' and 40.
                    NENE2S(pos, 39) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")
                    NENE2S(pos, 40) = Long.Parse(SRTWK(i, 21)).ToString("000000000000")

                End If
            Next
        Catch ex As Exception
            Throw New Exception("DNE2IS12 " + ex.Message, ex)
        End Try

        DNE2IS12 = True
    End Function

    ''' <summary>
    ''' Reads NENE2 rows for a year range and a TCD, optionally narrowed to one HCD. Each row
    ''' becomes one record of code "01" carrying the N0E001 and N0E002 amounts.
    ''' </summary>
    Function DNE2OS01(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim WK_DBDATA As OdbcDataReader = Nothing
        Dim WK_SQL As String = ""

        Dim WK_DT As String = ""
        WK_SQL = "select "
        WK_SQL += " tb1.NENDO as tb1_NENDO"
        WK_SQL += ",tb1.TCD as tb1_TCD"
        WK_SQL += ",tb1.HCD as tb1_HCD"
        WK_SQL += ",tb1.N0E001 as tb1_N0E001"
        WK_SQL += ",tb1.N0E002 as tb1_N0E002"
        WK_SQL += ",tb1.TUKI As tb1_TUKI"
        WK_SQL += " from NENE2 as tb1 "
        ' An empty insurer number selects every qualifying HCD of the TCD. Otherwise the query
        ' also filters on that HCD.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Val keeps only the leading number, so "13" gives 13, "12abc" gives 12 and "" gives
            ' 0. Years are quoted with single quotes doubled. Rows must have a 保険者マスタ entry and
            ' N_FPD = 1 in 報告マスタ, and HCD values 901 to 914 are excluded.
            WK_SQL += " where " &
              " tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' and '" & g終了年度.Replace("'", "''") & "'  " &
              " and " &
              "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " and" &
              "   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
              " and " &
              "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " &
              " and " &
              "  HCD=tb1.HCD)=1" &
              " and " &
              " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            WK_SQL += " where " &
              " tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' and '" & g終了年度.Replace("'", "''") & "'  " &
              " and " &
              "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "  " &
              " and " &
              "  tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & " and" &
              "   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
              " and " &
              "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " &
              " and " &
              "  HCD=tb1.HCD)=1" &
              " and " &
              " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DNE2OS01 = False
        Try
            WK_DBDATA = db.ExecuteSql2(WK_SQL, -1)

            If WK_DBDATA.HasRows Then
                Do Until WK_DBDATA.Read = False
                    ' New Date is the default value, which is the same value as #00:00:00#. A NULL
                    ' TUKI is therefore detected at the year choice below.
                    Dim WK_TUKI As Date = New Date
                    If IsDBNull(WK_DBDATA("tb1_TUKI")) = False Then
                        WK_TUKI = WK_DBDATA("tb1_TUKI")
                    End If
                    ' NENDO is converted straight to Date, so a NULL there fails the conversion
                    ' and aborts the run.
                    Dim WK_NENDO As Date = WK_DBDATA("tb1_NENDO")

                    ' A stored old code replaces HCD in the record and in keys4. A result of "0"
                    ' is treated the same as no old code.
                    Dim WK_OLDHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & WK_DBDATA("tb1_TCD") & " and " & "HCD=" & WK_DBDATA("tb1_HCD"))
                    If WK_OLDHCD = "0" Then WK_OLDHCD = ""
                    Dim WK_HCD As String = IIf(WK_OLDHCD <> "", WK_OLDHCD, WK_DBDATA("tb1_HCD"))

                    ' DCNT is advanced before use, so each record goes into the slot just added.
                    ' All arrays are resized together so the same index lines them up.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)

                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    WK_DT = ""
                    ' Takes the two characters at positions 5 and 6 of the GetWareki result. A
                    ' shorter result throws.
                    WK_DT += GetWareki(WK_DBDATA("tb1_NENDO")).Substring(5, 2)
                    WK_DT += "0000"
                    ' TCD is padded to two digits (1 becomes "01") and HCD to three (12 becomes
                    ' "012").
                    WK_DT += Integer.Parse(WK_DBDATA("tb1_TCD")).ToString("00").ToString
                    WK_DT += Integer.Parse(WK_HCD).ToString("000").ToString
                    WK_DT += "E2"
                    WK_DT += "01"
                    WK_DT += "2"

                    ' The run date goes into the record, so the same data built on different days
                    ' gives different text.
                    WK_DT += Date.Today.ToString("yyMMdd").ToString
                    WK_DT += "0000"
                    ' IIf evaluates both branches, so Refer runs even for HCD 0, 888 or 999, whose
                    ' field is then forced to "0". Adding 0 turns the DIV result into a number so
                    ' that format "0" applies.
                    WK_DT &= IIf(WK_DBDATA("tb1_HCD") = 0 Or WK_DBDATA("tb1_HCD") = 888 Or WK_DBDATA("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & WK_DBDATA("tb1_TCD") & " And " & "HCD" & "=" & WK_DBDATA("tb1_HCD")) + 0).ToString("0").ToString)
                    ' The three blank runs add 34 spaces (13 + 13 + 8) of fixed padding.
                    WK_DT += "             "
                    WK_DT += "             "
                    WK_DT += "        "

                    ' Decimal.Parse runs only for rows from the cutoff; a NULL or non-numeric
                    ' amount throws there, not where zeros are written. The yyyyMMdd strings
                    ' are fixed width, so comparing them as text keeps date order. Each amount is
                    ' 13 characters: a sign and 12 digits, so -1234 becomes "-000000001234".
                    WK_DT &= If((WK_NENDO.ToString("yyyyMMdd") >= "20220101"),
                                 IIf(WK_DBDATA("tb1_N0E001") >= 0, "0" & Abs(Decimal.Parse(WK_DBDATA("tb1_N0E001"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(WK_DBDATA("tb1_N0E001"))).ToString("000000000000")), "0000000000000")

                    ' Zero counts as non-negative, so 0 becomes "0000000000000", the same text as
                    ' the filler used before the cutoff.
                    WK_DT &= If((WK_NENDO.ToString("yyyyMMdd") >= "20220101"),
                                 IIf(WK_DBDATA("tb1_N0E002") >= 0, "0" & Abs(Decimal.Parse(WK_DBDATA("tb1_N0E002"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(WK_DBDATA("tb1_N0E002"))).ToString("000000000000")), "0000000000000")

                    ' The thirteen zero fields that follow give the record fifteen 13-character
                    ' amount fields, the same count as the DNE2OS02 record.
                    WK_DT += "0000000000000" '_04品名数（検診）
                    WK_DT += "0000000000000" '_05数量
                    WK_DT += "0000000000000" '_06金額（検診)
                    WK_DT += "0000000000000" '_07金額（非該当）
                    WK_DT += "0000000000000" '_08品名数（第42条）
                    WK_DT += "0000000000000" '_09金額（第42条）
                    WK_DT += "0000000000000" '_10品名数（調整及び遅延）
                    WK_DT += "0000000000000" '_11金額（調整及び遅延）
                    WK_DT += "0000000000000" '_12品名数（その他）
                    WK_DT += "0000000000000" '_13金額（その他）
                    WK_DT += "0000000000000" '_14金額（被扶養者）
                    WK_DT += "0000000000000" '_15 一般分　追加額（金額）
                    WK_DT += "0000000000000" '_16 一般分　減額（金額）

                    ' The key year comes from TUKI when it was present, otherwise from NENDO.
                    If WK_TUKI = #00:00:00# Then
                        keys1(DCNT) = WK_NENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = WK_TUKI.ToString("yyyy")
                    End If
                    ' keys3 and keys4 repeat the padded TCD and HCD written into the record, and
                    ' keys5 repeats the "01" code embedded in it.
                    keys2(DCNT) = "252"
                    keys3(DCNT) = Integer.Parse(WK_DBDATA("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(WK_HCD).ToString("000").ToString
                    keys5(DCNT) = "01"

                    ' The record is stored at the same DCNT index as its keys.
                    ary(DCNT) = WK_DT

                Loop
            End If

        Catch ex As Exception
            Throw New Exception("DNE2OS01 " + ex.Message, ex)
        Finally
            ' The reader is disposed on both the normal and the exception path.
            If WK_DBDATA IsNot Nothing Then WK_DBDATA.Dispose()
        End Try

        DNE2OS01 = True
    End Function

    ''' <summary>
    ''' Same selection and record layout as DNE2OS01, but no amount columns are read. The code is
    ''' "02", and all fifteen amount fields are zero-filled.
    ''' </summary>
    Function DNE2OS02(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim WK_DBDATA As OdbcDataReader = Nothing
        Dim WK_SQL As String = ""

        Dim WK_DT As String = ""
        WK_SQL = "select "
        WK_SQL += " tb1.NENDO as tb1_NENDO"
        WK_SQL += ",tb1.TCD as tb1_TCD"
        WK_SQL += ",tb1.HCD as tb1_HCD"
        WK_SQL += ",tb1.TUKI As tb1_TUKI"
        WK_SQL += " from NENE2 as tb1 "
        ' Same two query shapes as in DNE2OS01. An empty insurer number leaves HCD unfiltered, and
        ' Val turns the inputs into numbers.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            WK_SQL += " where " &
              " tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' and '" & g終了年度.Replace("'", "''") & "'  " &
              " and " &
              "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " and" &
              "   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
              " and " &
              "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " &
              " and " &
              "  HCD=tb1.HCD)=1" &
              " and " &
              " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            WK_SQL += " where " &
              " tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' and '" & g終了年度.Replace("'", "''") & "'  " &
              " and " &
              "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "  " &
              " and " &
              "  tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & " and" &
              "   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
              " and " &
              "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " &
              " and " &
              "  HCD=tb1.HCD)=1" &
              " and " &
              " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DNE2OS02 = False
        Try
            WK_DBDATA = db.ExecuteSql2(WK_SQL, -1)

            If WK_DBDATA.HasRows Then
                Do Until WK_DBDATA.Read = False
                    Dim WK_TUKI As Date = New Date
                    If IsDBNull(WK_DBDATA("tb1_TUKI")) = False Then
                        WK_TUKI = WK_DBDATA("tb1_TUKI")
                    End If
                    Dim WK_NENDO As Date = WK_DBDATA("tb1_NENDO")

                    Dim WK_OLDHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & WK_DBDATA("tb1_TCD") & " and " & "HCD=" & WK_DBDATA("tb1_HCD"))
                    If WK_OLDHCD = "0" Then WK_OLDHCD = ""
                    Dim WK_HCD As String = IIf(WK_OLDHCD <> "", WK_OLDHCD, WK_DBDATA("tb1_HCD"))

                    ' The counter and arrays are shared with DNE2OS01, so these records follow any
                    ' it has already added.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)

                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    WK_DT = ""
                    WK_DT += GetWareki(WK_DBDATA("tb1_NENDO")).Substring(5, 2)
                    WK_DT += "0000"
                    WK_DT += Integer.Parse(WK_DBDATA("tb1_TCD")).ToString("00").ToString
                    WK_DT += Integer.Parse(WK_HCD).ToString("000").ToString
                    WK_DT += "E2"
                    WK_DT += "02"
                    WK_DT += "2"

                    WK_DT += Date.Today.ToString("yyMMdd").ToString
                    WK_DT += "0000"
                    ' As in DNE2OS01, Refer runs for every row because IIf evaluates both
                    ' branches.
                    WK_DT &= IIf(WK_DBDATA("tb1_HCD") = 0 Or WK_DBDATA("tb1_HCD") = 888 Or WK_DBDATA("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & WK_DBDATA("tb1_TCD") & " And " & "HCD" & "=" & WK_DBDATA("tb1_HCD")) + 0).ToString("0").ToString)
                    WK_DT += "             "
                    WK_DT += "             "
                    WK_DT += "        "

                    WK_DT += "0000000000000" '_04品名数（検診）
                    WK_DT += "0000000000000" '_05数量
                    WK_DT += "0000000000000" '_06金額（検診)
                    WK_DT += "0000000000000" '_07金額（非該当）
                    WK_DT += "0000000000000" '_08品名数（第42条）
                    WK_DT += "0000000000000" '_09金額（第42条）
                    WK_DT += "0000000000000" '_10品名数（調整及び遅延）
                    WK_DT += "0000000000000" '_11金額（調整及び遅延）
                    WK_DT += "0000000000000" '_12品名数（その他）
                    WK_DT += "0000000000000" '_13金額（その他）
                    WK_DT += "0000000000000" '_14金額（被扶養者）
                    WK_DT += "0000000000000" '_15 一般分　追加額（金額）
                    WK_DT += "0000000000000" '_16 一般分　減額（金額）
                    ' The two extra zero fields replace the two data amounts of DNE2OS01, so both
                    ' record types have the same length.
                    WK_DT += "0000000000000" '_17（再掲）第三者行為　追加額（金額）
                    WK_DT += "0000000000000" '_18（再掲）第三者行為　減額（金額）

                    If WK_TUKI = #00:00:00# Then
                        keys1(DCNT) = WK_NENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = WK_TUKI.ToString("yyyy")
                    End If
                    keys2(DCNT) = "252"
                    keys3(DCNT) = Integer.Parse(WK_DBDATA("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(WK_HCD).ToString("000").ToString
                    ' The "02" code matches the one embedded in the record text.
                    keys5(DCNT) = "02"

                    ary(DCNT) = WK_DT

                Loop
            End If

        Catch ex As Exception
            Throw New Exception("DNE2OS02 " + ex.Message, ex)
        Finally
            If WK_DBDATA IsNot Nothing Then WK_DBDATA.Dispose()
        End Try

        DNE2OS02 = True
    End Function

End Class
End Namespace
