' Copies fifteen values from qualifying rows of the SRTWK work table into fixed column ranges of
' the GETUCS, GETUCS2, GETUCS3 and GETUCS4 tables, one function per code from 24 to 32. Every
' function scans SRTWK rows 0 through inBufCnt1. It keeps rows whose column 4 is "C " and whose
' column 5 is its own code, which pass DSPFLG, and whose column-30 month falls inside the given
' bounds. For each kept row it asks HYOU_SEARCH_FPD for the target row matching the NENDO, TUKI,
' TCD and HCD keys, then writes SRTWK columns 13 through 27 as 12-digit zero-padded strings, split
' across one or two target tables. The column blocks written here continue from one function to
' the next (GETUCS2 gets 60-63, 64-78, 79-83, 84-96, then 97-107), and no two of these functions
' write the same target column.
Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' g開始年月 and g終了年月 are inclusive month bounds read through DateTime.Parse, so they must be text
    ''' that DateTime.Parse accepts in the current culture. Only their year and month take part in
    ''' the filter. The function returns True once the scan finishes, and any failure reaches the
    ''' caller as an exception rather than as False.
    ''' </summary>
    Function DGCIS24(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        'エラー発生場所特定名称取得
        'エラー発生場所特定名称取得
        Const subname As String = "DGCIS24"
        ' Compared by exact string equality with SRTWK column 4, so the trailing space matters: a
        ' row holding "C" without the space, or in lower case, is skipped.
        Dim hcd As String = "C "
        ' Compared with SRTWK column 5. This code and the target columns are the only things that
        ' set this function apart from its siblings.
        Dim tcd As String = "24"
        Dim intBusyo As Integer = 0
        ' Column names handed to HYOU_SEARCH_FPD to locate the target row for a source row. The
        ' same four keys are used for every lookup in this file.
        Dim key_fields() As String = {"NENDO", "TUKI", "TCD", "HCD"}

        DGCIS24 = False
        Try
            ' The bound is inclusive, so inBufCnt1 + 1 rows are visited. With inBufCnt1 at -1 the
            ' body never runs and the function still returns True. AndAlso short-circuits, so
            ' DSPFLG is called only for rows whose two codes already match.
            For i As Integer = 0 To inBufCnt1
                '-- 仕様(100118現在) START
                If hcd = SRTWK(i, 4) AndAlso tcd = SRTWK(i, 5) AndAlso DSPFLG(SRTWK, i) Then

                    ' The row's column-30 value and both bounds are reduced to six-character
                    ' yyyyMM strings and compared as text, which orders the same as the months
                    ' because the width is fixed. Rows before the start month or after the end
                    ' month are skipped, and rows in either end month are kept. The bounds are
                    ' parsed again for every matching row, so a bad bound goes unnoticed until a
                    ' row reaches this check. An empty or unparseable column 30 raises an
                    ' exception instead of skipping the row.
                    If DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString Or DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString Then Continue For
                    '-- 仕様(100118現在) E N D

                    '事業所分
                    intBusyo = HYOU_SEARCH_FPD("SRTWK", i, "GETUCS4", key_fields)

                    ' Each value goes through Long.Parse and back out with a 12-digit pattern, so
                    ' "1234" is stored as "000000001234" and "-5" as "-000000000005". A value with
                    ' more than 12 digits is written in full. Empty or non-numeric text, or a
                    ' number outside the Long range, throws and stops the whole scan. Here SRTWK
                    ' columns 13 and 14 land in GETUCS4 columns 58 and 59.
                    GETUCS4(intBusyo, 58) = Long.Parse(SRTWK(i, 13)).ToString("000000000000").ToString '借方金額
                    ' This is plain assignment, not accumulation, so if two qualifying rows
                    ' resolve to the same target row, the later row's values replace the earlier
                    ' ones.
                    GETUCS4(intBusyo, 59) = Long.Parse(SRTWK(i, 14)).ToString("000000000000").ToString  '貸方金額

                    '法人分
                    intBusyo = HYOU_SEARCH_FPD("SRTWK", i, "GETUCS", key_fields)

                    ' The lookup is repeated against GETUCS because the index found in GETUCS4 can
                    ' point at a different row than the one holding the same keys in GETUCS. SRTWK
                    ' columns 15 to 27 map to GETUCS columns 185 to 197, an offset of 170, so
                    ' column 20 lands in 190.
                    GETUCS(intBusyo, 185) = Long.Parse(SRTWK(i, 15)).ToString("000000000000").ToString '借方金額
                    GETUCS(intBusyo, 186) = Long.Parse(SRTWK(i, 16)).ToString("000000000000").ToString '貸方金額
                    GETUCS(intBusyo, 187) = Long.Parse(SRTWK(i, 17)).ToString("000000000000").ToString  '集計借方金額
                    GETUCS(intBusyo, 188) = Long.Parse(SRTWK(i, 18)).ToString("000000000000").ToString  '集計貸方金額
                    GETUCS(intBusyo, 189) = Long.Parse(SRTWK(i, 19)).ToString("000000000000").ToString  '累計借方金額
                    GETUCS(intBusyo, 190) = Long.Parse(SRTWK(i, 20)).ToString("000000000000").ToString  '累計貸方金額
                    GETUCS(intBusyo, 191) = Long.Parse(SRTWK(i, 21)).ToString("000000000000").ToString  '実施額
                    GETUCS(intBusyo, 192) = Long.Parse(SRTWK(i, 22)).ToString("000000000000").ToString  '積上額決定済
                    GETUCS(intBusyo, 193) = Long.Parse(SRTWK(i, 23)).ToString("000000000000").ToString  '積上額中間未決定
                    GETUCS(intBusyo, 194) = Long.Parse(SRTWK(i, 24)).ToString("000000000000").ToString  '積上額上期未決定
                    GETUCS(intBusyo, 195) = Long.Parse(SRTWK(i, 25)).ToString("000000000000").ToString  '積上額下期未決定
                    GETUCS(intBusyo, 196) = Long.Parse(SRTWK(i, 26)).ToString("000000000000").ToString  't=公対象経費上期
                    GETUCS(intBusyo, 197) = Long.Parse(SRTWK(i, 27)).ToString("000000000000").ToString  't=公対象経費下期

                End If
            Next
        Catch ex As Exception
            ' Wraps any failure, from parsing or from the lookups, in a new Exception whose
            ' message starts with the function name, and keeps the original as InnerException.
            ' Because of the rethrow, the False set before the Try never reaches a caller.
            Throw New Exception("DGCIS24 " & ex.Message, ex)
        End Try

        ' Reached only when every qualifying row has been written. Rows skipped by the code,
        ' DSPFLG or month checks leave their target columns with whatever they already held.
        DGCIS24 = True

    End Function
    ''' <summary>
    ''' Uses the same filter and keys as DGCIS24 with code "25". It continues GETUCS from column
    ''' 198, right after DGCIS24's last column 197, and starts GETUCS2 at column 60.
    ''' </summary>
    Function DGCIS25(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        'エラー発生場所特定名称取得
        'エラー発生場所特定名称取得
        Const subname As String = "DGCIS25"
        Dim hcd As String = "C "
        Dim tcd As String = "25"
        Dim intBusyo As Integer = 0
        Dim key_fields() As String = {"NENDO", "TUKI", "TCD", "HCD"}

        DGCIS25 = False
        Try
            For i As Integer = 0 To inBufCnt1
                '-- 仕様(100118現在) START
                If hcd = SRTWK(i, 4) AndAlso tcd = SRTWK(i, 5) AndAlso DSPFLG(SRTWK, i) Then

                    ' This is the same inclusive year-month window. Only year and month are
                    ' compared, so any day or time carried in column 30 has no effect.
                    If DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString Or DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString Then Continue For
                    '-- 仕様(100118現在) E N D

                    '法人分
                    intBusyo = HYOU_SEARCH_FPD("SRTWK", i, "GETUCS", key_fields)

                    ' SRTWK columns 13 to 23 map to GETUCS columns 198 to 208, an offset of 185,
                    ' so column 17 lands in 202.
                    GETUCS(intBusyo, 198) = Long.Parse(SRTWK(i, 13)).ToString("000000000000").ToString '借方金額
                    GETUCS(intBusyo, 199) = Long.Parse(SRTWK(i, 14)).ToString("000000000000").ToString '貸方金額
                    GETUCS(intBusyo, 200) = Long.Parse(SRTWK(i, 15)).ToString("000000000000").ToString '集計借方金額
                    GETUCS(intBusyo, 201) = Long.Parse(SRTWK(i, 16)).ToString("000000000000").ToString '集計貸方金額
                    GETUCS(intBusyo, 202) = Long.Parse(SRTWK(i, 17)).ToString("000000000000").ToString '累計借方金額
                    GETUCS(intBusyo, 203) = Long.Parse(SRTWK(i, 18)).ToString("000000000000").ToString '累計貸方金額
                    GETUCS(intBusyo, 204) = Long.Parse(SRTWK(i, 19)).ToString("000000000000").ToString '実施額
                    GETUCS(intBusyo, 205) = Long.Parse(SRTWK(i, 20)).ToString("000000000000").ToString '積上額決定済
                    GETUCS(intBusyo, 206) = Long.Parse(SRTWK(i, 21)).ToString("000000000000").ToString '積上額中間未決定
                    GETUCS(intBusyo, 207) = Long.Parse(SRTWK(i, 22)).ToString("000000000000").ToString '積上額上期未決定
                    GETUCS(intBusyo, 208) = Long.Parse(SRTWK(i, 23)).ToString("000000000000").ToString '積上額下期未決定

                    '適用
                    intBusyo = HYOU_SEARCH_FPD("SRTWK", i, "GETUCS2", key_fields)

                    ' A fresh GETUCS2 lookup comes before these writes. SRTWK columns 24 to 27
                    ' fill GETUCS2 columns 60 to 63, an offset of 36, and DGCIS26 continues this
                    ' table from 64.
                    GETUCS2(intBusyo, 60) = Long.Parse(SRTWK(i, 24)).ToString("000000000000").ToString '対象経費上期
                    GETUCS2(intBusyo, 61) = Long.Parse(SRTWK(i, 25)).ToString("000000000000").ToString '対象経費下期
                    GETUCS2(intBusyo, 62) = Long.Parse(SRTWK(i, 26)).ToString("000000000000").ToString '公対象経費上期
                    GETUCS2(intBusyo, 63) = Long.Parse(SRTWK(i, 27)).ToString("000000000000").ToString '公対象経費下期

                End If
            Next
        Catch ex As Exception
            ' The "DGCIS25 " prefix tells this failure apart from the near-identical sibling
            ' functions.
            Throw New Exception("DGCIS25 " & ex.Message, ex)
        End Try

        DGCIS25 = True
    End Function
    ''' <summary>
    ''' Code "26" rows go to GETUCS2 only, so a single lookup serves all fifteen values.
    ''' </summary>
    Function DGCIS26(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        'エラー発生場所特定名称取得
        'エラー発生場所特定名称取得
        Const subname As String = "DGCIS26"
        Dim hcd As String = "C "
        Dim tcd As String = "26"
        Dim intBusyo As Integer = 0
        Dim key_fields() As String = {"NENDO", "TUKI", "TCD", "HCD"}

        DGCIS26 = False
        Try
            For i As Integer = 0 To inBufCnt1
                '-- 仕様(100118現在) START
                If hcd = SRTWK(i, 4) AndAlso tcd = SRTWK(i, 5) AndAlso DSPFLG(SRTWK, i) Then

                    If DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString Or DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString Then Continue For
                    '-- 仕様(100118現在) E N D
                    '事業所分
                    '適用
                    intBusyo = HYOU_SEARCH_FPD("SRTWK", i, "GETUCS2", key_fields)

                    ' SRTWK columns 13 to 27 map to GETUCS2 columns 64 to 78, a fixed offset of
                    ' 51: column 20 lands in 71 and column 27 in 78.
                    GETUCS2(intBusyo, 64) = Long.Parse(SRTWK(i, 13)).ToString("000000000000").ToString '借方金額
                    GETUCS2(intBusyo, 65) = Long.Parse(SRTWK(i, 14)).ToString("000000000000").ToString '貸方金額
                    GETUCS2(intBusyo, 66) = Long.Parse(SRTWK(i, 15)).ToString("000000000000").ToString '集計借方金額
                    GETUCS2(intBusyo, 67) = Long.Parse(SRTWK(i, 16)).ToString("000000000000").ToString '集計貸方金額
                    GETUCS2(intBusyo, 68) = Long.Parse(SRTWK(i, 17)).ToString("000000000000").ToString '累計借方金額
                    GETUCS2(intBusyo, 69) = Long.Parse(SRTWK(i, 18)).ToString("000000000000").ToString '累計貸方金額
                    GETUCS2(intBusyo, 70) = Long.Parse(SRTWK(i, 19)).ToString("000000000000").ToString '実施額
                    GETUCS2(intBusyo, 71) = Long.Parse(SRTWK(i, 20)).ToString("000000000000").ToString '積上額決定済
                    GETUCS2(intBusyo, 72) = Long.Parse(SRTWK(i, 21)).ToString("000000000000").ToString '積上額中間未決定
                    GETUCS2(intBusyo, 73) = Long.Parse(SRTWK(i, 22)).ToString("000000000000").ToString '積上額上期未決定
                    GETUCS2(intBusyo, 74) = Long.Parse(SRTWK(i, 23)).ToString("000000000000").ToString '積上額下期未決定
                    GETUCS2(intBusyo, 75) = Long.Parse(SRTWK(i, 24)).ToString("000000000000").ToString '対象経費上期
                    GETUCS2(intBusyo, 76) = Long.Parse(SRTWK(i, 25)).ToString("000000000000").ToString '対象経費下期
                    GETUCS2(intBusyo, 77) = Long.Parse(SRTWK(i, 26)).ToString("000000000000").ToString '公対象経費上期
                    GETUCS2(intBusyo, 78) = Long.Parse(SRTWK(i, 27)).ToString("000000000000").ToString '公対象経費下期


                End If
            Next
        Catch ex As Exception
            Throw New Exception("DGCIS26 " & ex.Message, ex)
        End Try

        DGCIS26 = True
    End Function
    ''' <summary>
    ''' Code "27" splits its fifteen values between GETUCS2 and GETUCS3. The counts here are
    ''' formatted with the same 12-digit pattern as the amounts elsewhere, so they too must be whole
    ''' numbers.
    ''' </summary>
    Function DGCIS27(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        'エラー発生場所特定名称取得
        'エラー発生場所特定名称取得
        Const subname As String = "DGCIS27"
        Dim hcd As String = "C "
        Dim tcd As String = "27"
        Dim intBusyo As Integer = 0
        Dim key_fields() As String = {"NENDO", "TUKI", "TCD", "HCD"}

        DGCIS27 = False
        Try
            For i As Integer = 0 To inBufCnt1
                '-- 仕様(100118現在) START
                If hcd = SRTWK(i, 4) AndAlso tcd = SRTWK(i, 5) AndAlso DSPFLG(SRTWK, i) Then

                    If DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString Or DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString Then Continue For
                    '-- 仕様(100118現在) E N D

                    '事業所分
                    '適用
                    intBusyo = HYOU_SEARCH_FPD("SRTWK", i, "GETUCS2", key_fields)

                    ' SRTWK columns 13 to 17 map to GETUCS2 columns 79 to 83, an offset of 66,
                    ' directly after DGCIS26's last column 78.
                    GETUCS2(intBusyo, 79) = Long.Parse(SRTWK(i, 13)).ToString("000000000000").ToString '集計回数
                    GETUCS2(intBusyo, 80) = Long.Parse(SRTWK(i, 14)).ToString("000000000000").ToString '累計回数
                    GETUCS2(intBusyo, 81) = Long.Parse(SRTWK(i, 15)).ToString("000000000000").ToString '実施回数
                    GETUCS2(intBusyo, 82) = Long.Parse(SRTWK(i, 16)).ToString("000000000000").ToString  '積上回数決定済
                    GETUCS2(intBusyo, 83) = Long.Parse(SRTWK(i, 17)).ToString("000000000000").ToString '積上回数中間未決定
                    '法人分
                    intBusyo = HYOU_SEARCH_FPD("SRTWK", i, "GETUCS3", key_fields)

                    ' After the GETUCS3 lookup, SRTWK columns 18 to 27 map to GETUCS3 columns 60
                    ' to 69, an offset of 42. DGCIS28 continues this table at 70.
                    GETUCS3(intBusyo, 60) = Long.Parse(SRTWK(i, 18)).ToString("000000000000").ToString '積上回数上期未決定
                    GETUCS3(intBusyo, 61) = Long.Parse(SRTWK(i, 19)).ToString("000000000000").ToString '積上回数下期未決定
                    GETUCS3(intBusyo, 62) = Long.Parse(SRTWK(i, 20)).ToString("000000000000").ToString '実数回数
                    GETUCS3(intBusyo, 63) = Long.Parse(SRTWK(i, 21)).ToString("000000000000").ToString '適用回数
                    GETUCS3(intBusyo, 64) = Long.Parse(SRTWK(i, 22)).ToString("000000000000").ToString  '実数額
                    GETUCS3(intBusyo, 65) = Long.Parse(SRTWK(i, 23)).ToString("000000000000").ToString  '適用額
                    GETUCS3(intBusyo, 66) = Long.Parse(SRTWK(i, 24)).ToString("000000000000").ToString  '実施額
                    GETUCS3(intBusyo, 67) = Long.Parse(SRTWK(i, 25)).ToString("000000000000").ToString  '対象経費上期
                    GETUCS3(intBusyo, 68) = Long.Parse(SRTWK(i, 26)).ToString("000000000000").ToString  't=公対象経費上期
                    GETUCS3(intBusyo, 69) = Long.Parse(SRTWK(i, 27)).ToString("000000000000").ToString  't=公対象経費下期

                End If
            Next
        Catch ex As Exception
            Throw New Exception("DGCIS27 " & ex.Message, ex)
        End Try

        DGCIS27 = True
    End Function
    ''' <summary>
    ''' Code "28" fills GETUCS3 up to column 83 and puts its last value into GETUCS4 column 60. That
    ''' column sits between DGCIS24's columns 58-59 and DGCIS29's block starting at 61.
    ''' </summary>
    Function DGCIS28(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        'エラー発生場所特定名称取得
        'エラー発生場所特定名称取得
        Const subname As String = "DGCIS28"
        Dim hcd As String = "C "
        Dim tcd As String = "28"
        Dim intBusyo As Integer = 0
        Dim key_fields() As String = {"NENDO", "TUKI", "TCD", "HCD"}

        DGCIS28 = False
        Try
            For i As Integer = 0 To inBufCnt1
                '-- 仕様(100118現在) START
                If hcd = SRTWK(i, 4) AndAlso tcd = SRTWK(i, 5) AndAlso DSPFLG(SRTWK, i) Then

                    If DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString Or DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString Then Continue For
                    '-- 仕様(100118現在) E N D

                    '事業所分
                    '適用
                    intBusyo = HYOU_SEARCH_FPD("SRTWK", i, "GETUCS3", key_fields)

                    ' SRTWK columns 13 to 26 map to GETUCS3 columns 70 to 83, an offset of 57, so
                    ' column 18 lands in 75.
                    GETUCS3(intBusyo, 70) = Long.Parse(SRTWK(i, 13)).ToString("000000000000").ToString '累計回数
                    GETUCS3(intBusyo, 71) = Long.Parse(SRTWK(i, 14)).ToString("000000000000").ToString '実施回数
                    GETUCS3(intBusyo, 72) = Long.Parse(SRTWK(i, 15)).ToString("000000000000").ToString '積上回数決定済
                    GETUCS3(intBusyo, 73) = Long.Parse(SRTWK(i, 16)).ToString("000000000000").ToString  '積上回数中間未決定
                    GETUCS3(intBusyo, 74) = Long.Parse(SRTWK(i, 17)).ToString("000000000000").ToString '積上回数上期未決定
                    GETUCS3(intBusyo, 75) = Long.Parse(SRTWK(i, 18)).ToString("000000000000").ToString '積上回数下期未決定
                    GETUCS3(intBusyo, 76) = Long.Parse(SRTWK(i, 19)).ToString("000000000000").ToString '実数回数
                    GETUCS3(intBusyo, 77) = Long.Parse(SRTWK(i, 20)).ToString("000000000000").ToString '適用回数
                    GETUCS3(intBusyo, 78) = Long.Parse(SRTWK(i, 21)).ToString("000000000000").ToString  '実数額
                    GETUCS3(intBusyo, 79) = Long.Parse(SRTWK(i, 22)).ToString("000000000000").ToString '適用額
                    GETUCS3(intBusyo, 80) = Long.Parse(SRTWK(i, 23)).ToString("000000000000").ToString '実施額
                    GETUCS3(intBusyo, 81) = Long.Parse(SRTWK(i, 24)).ToString("000000000000").ToString '対象経費上期
                    GETUCS3(intBusyo, 82) = Long.Parse(SRTWK(i, 25)).ToString("000000000000").ToString '対象経費下期
                    GETUCS3(intBusyo, 83) = Long.Parse(SRTWK(i, 26)).ToString("000000000000").ToString '公対象経費上期
                    '法人分
                    intBusyo = HYOU_SEARCH_FPD("SRTWK", i, "GETUCS4", key_fields)

                    ' Only SRTWK column 27 goes to GETUCS4, so this second lookup serves a single
                    ' write. It still needs its own lookup because the GETUCS3 index need not
                    ' match the GETUCS4 row.
                    GETUCS4(intBusyo, 60) = Long.Parse(SRTWK(i, 27)).ToString("000000000000").ToString  '公対象経費下期

                End If
            Next
        Catch ex As Exception
            Throw New Exception("DGCIS28 " & ex.Message, ex)
        End Try

        DGCIS28 = True
    End Function
    ''' <summary>
    ''' Code "29" writes all fifteen values into GETUCS4 through one lookup.
    ''' </summary>
    Function DGCIS29(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        'エラー発生場所特定名称取得
        'エラー発生場所特定名称取得
        Const subname As String = "DGCIS29"
        Dim hcd As String = "C "
        Dim tcd As String = "29"
        Dim intBusyo As Integer = 0
        Dim key_fields() As String = {"NENDO", "TUKI", "TCD", "HCD"}

        DGCIS29 = False
        Try
            For i As Integer = 0 To inBufCnt1
                '-- 仕様(100118現在) START
                If hcd = SRTWK(i, 4) AndAlso tcd = SRTWK(i, 5) AndAlso DSPFLG(SRTWK, i) Then

                    If DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString Or DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString Then Continue For
                    '-- 仕様(100118現在) E N D

                    '事業所分
                    '適用
                    intBusyo = HYOU_SEARCH_FPD("SRTWK", i, "GETUCS4", key_fields)

                    ' SRTWK columns 13 to 27 map to GETUCS4 columns 61 to 75, an offset of 48, so
                    ' column 19 lands in 67.
                    GETUCS4(intBusyo, 61) = Long.Parse(SRTWK(i, 13)).ToString("000000000000").ToString '借方金額
                    GETUCS4(intBusyo, 62) = Long.Parse(SRTWK(i, 14)).ToString("000000000000").ToString '貸方金額
                    GETUCS4(intBusyo, 63) = Long.Parse(SRTWK(i, 15)).ToString("000000000000").ToString '集計借方金額
                    GETUCS4(intBusyo, 64) = Long.Parse(SRTWK(i, 16)).ToString("000000000000").ToString '集計貸方金額
                    GETUCS4(intBusyo, 65) = Long.Parse(SRTWK(i, 17)).ToString("000000000000").ToString '累計借方金額
                    GETUCS4(intBusyo, 66) = Long.Parse(SRTWK(i, 18)).ToString("000000000000").ToString '累計貸方金額
                    GETUCS4(intBusyo, 67) = Long.Parse(SRTWK(i, 19)).ToString("000000000000").ToString '実施額
                    GETUCS4(intBusyo, 68) = Long.Parse(SRTWK(i, 20)).ToString("000000000000").ToString '積上額決定済
                    GETUCS4(intBusyo, 69) = Long.Parse(SRTWK(i, 21)).ToString("000000000000").ToString '積上額中間未決定
                    GETUCS4(intBusyo, 70) = Long.Parse(SRTWK(i, 22)).ToString("000000000000").ToString '積上額上期未決定
                    GETUCS4(intBusyo, 71) = Long.Parse(SRTWK(i, 23)).ToString("000000000000").ToString '積上額下期未決定
                    GETUCS4(intBusyo, 72) = Long.Parse(SRTWK(i, 24)).ToString("000000000000").ToString '対象経費上期
                    GETUCS4(intBusyo, 73) = Long.Parse(SRTWK(i, 25)).ToString("000000000000").ToString '対象経費下期
                    GETUCS4(intBusyo, 74) = Long.Parse(SRTWK(i, 26)).ToString("000000000000").ToString '公対象経費上期
                    GETUCS4(intBusyo, 75) = Long.Parse(SRTWK(i, 27)).ToString("000000000000").ToString '公対象経費下期


                End If
            Next
        Catch ex As Exception
            Throw New Exception("DGCIS29 " & ex.Message, ex)
        End Try

        DGCIS29 = True
    End Function
    ''' <summary>
    ''' Code "30" finishes the GETUCS4 sequence at column 77 and continues GETUCS2 from column 84.
    ''' </summary>
    Function DGCIS30(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        'エラー発生場所特定名称取得
        'エラー発生場所特定名称取得
        Const subname As String = "DGCIS30"
        Dim hcd As String = "C "
        Dim tcd As String = "30"
        Dim intBusyo As Integer = 0
        Dim key_fields() As String = {"NENDO", "TUKI", "TCD", "HCD"}

        DGCIS30 = False
        Try
            For i As Integer = 0 To inBufCnt1
                '-- 仕様(100118現在) START
                If hcd = SRTWK(i, 4) AndAlso tcd = SRTWK(i, 5) AndAlso DSPFLG(SRTWK, i) Then

                    If DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString Or DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString Then Continue For
                    '-- 仕様(100118現在) E N D

                    '事業所分
                    '適用
                    intBusyo = HYOU_SEARCH_FPD("SRTWK", i, "GETUCS4", key_fields)

                    ' SRTWK columns 13 and 14 map to GETUCS4 columns 76 and 77, an offset of 63.
                    GETUCS4(intBusyo, 76) = Long.Parse(SRTWK(i, 13)).ToString("000000000000").ToString '積上額上期未決定
                    GETUCS4(intBusyo, 77) = Long.Parse(SRTWK(i, 14)).ToString("000000000000").ToString '積上額下期未決定

                    '法人分
                    intBusyo = HYOU_SEARCH_FPD("SRTWK", i, "GETUCS2", key_fields)

                    ' SRTWK columns 15 to 27 map to GETUCS2 columns 84 to 96, an offset of 69.
                    ' These include counts and areas, and like the amounts they must be whole
                    ' numbers, because Long.Parse rejects text with a decimal point such as
                    ' "12.5".
                    GETUCS2(intBusyo, 84) = Long.Parse(SRTWK(i, 15)).ToString("000000000000").ToString '当年度単価
                    GETUCS2(intBusyo, 85) = Long.Parse(SRTWK(i, 16)).ToString("000000000000").ToString '対象経費上期
                    GETUCS2(intBusyo, 86) = Long.Parse(SRTWK(i, 17)).ToString("000000000000").ToString '対象経費下期
                    GETUCS2(intBusyo, 87) = Long.Parse(SRTWK(i, 18)).ToString("000000000000").ToString '公対象経費上期
                    GETUCS2(intBusyo, 88) = Long.Parse(SRTWK(i, 19)).ToString("000000000000").ToString '公対象経費下期
                    GETUCS2(intBusyo, 89) = Long.Parse(SRTWK(i, 20)).ToString("000000000000").ToString '従来宿舎戸数
                    GETUCS2(intBusyo, 90) = Long.Parse(SRTWK(i, 21)).ToString("000000000000").ToString '従来宿舎戸数
                    GETUCS2(intBusyo, 91) = Long.Parse(SRTWK(i, 22)).ToString("000000000000").ToString  '当該宿舎戸数
                    GETUCS2(intBusyo, 92) = Long.Parse(SRTWK(i, 23)).ToString("000000000000").ToString '当該宿舎棟数
                    GETUCS2(intBusyo, 93) = Long.Parse(SRTWK(i, 24)).ToString("000000000000").ToString '当該宿舎延面積
                    GETUCS2(intBusyo, 94) = Long.Parse(SRTWK(i, 25)).ToString("000000000000").ToString '実施面積
                    GETUCS2(intBusyo, 95) = Long.Parse(SRTWK(i, 26)).ToString("000000000000").ToString '実施累計商品面積
                    GETUCS2(intBusyo, 96) = Long.Parse(SRTWK(i, 27)).ToString("000000000000").ToString  't=実施累計

                End If
            Next
        Catch ex As Exception
            Throw New Exception("DGCIS30 " & ex.Message, ex)
        End Try

        DGCIS30 = True
    End Function
    ''' <summary>
    ''' Code "31" closes the GETUCS2 range at column 107 and adds four values to GETUCS3 just ahead
    ''' of DGCIS32's block.
    ''' </summary>
    Function DGCIS31(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        'エラー発生場所特定名称取得
        'エラー発生場所特定名称取得
        Const subname As String = "DGCIS31"
        Dim hcd As String = "C "
        Dim tcd As String = "31"
        Dim intBusyo As Integer = 0
        Dim key_fields() As String = {"NENDO", "TUKI", "TCD", "HCD"}

        DGCIS31 = False
        Try
            For i As Integer = 0 To inBufCnt1
                '-- 仕様(100118現在) START
                If hcd = SRTWK(i, 4) AndAlso tcd = SRTWK(i, 5) AndAlso DSPFLG(SRTWK, i) Then

                    If DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString Or DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString Then Continue For
                    '-- 仕様(100118現在) E N D

                    '事業所分
                    '適用
                    intBusyo = HYOU_SEARCH_FPD("SRTWK", i, "GETUCS2", key_fields)

                    ' SRTWK columns 13 to 23 map to GETUCS2 columns 97 to 107, an offset of 84, so
                    ' column 18 lands in 102.
                    GETUCS2(intBusyo, 97) = Long.Parse(SRTWK(i, 13)).ToString("000000000000").ToString '改修以降の対象経費 単価
                    GETUCS2(intBusyo, 98) = Long.Parse(SRTWK(i, 14)).ToString("000000000000").ToString '改修以降の対象経費 対象経費上期
                    GETUCS2(intBusyo, 99) = Long.Parse(SRTWK(i, 15)).ToString("000000000000").ToString '改修以降の対象経費 対象経費下期
                    GETUCS2(intBusyo, 100) = Long.Parse(SRTWK(i, 16)).ToString("000000000000").ToString '改修以降の対象経費 公対象経費上期
                    GETUCS2(intBusyo, 101) = Long.Parse(SRTWK(i, 17)).ToString("000000000000").ToString '改修以降の対象経費 公対象経費下期
                    GETUCS2(intBusyo, 102) = Long.Parse(SRTWK(i, 18)).ToString("000000000000").ToString '階段室型住棟更新額 単価
                    GETUCS2(intBusyo, 103) = Long.Parse(SRTWK(i, 19)).ToString("000000000000").ToString '階段室型住棟更新額 対象経費上期
                    GETUCS2(intBusyo, 104) = Long.Parse(SRTWK(i, 20)).ToString("000000000000").ToString '階段室型住棟更新額 対象経費下期
                    GETUCS2(intBusyo, 105) = Long.Parse(SRTWK(i, 21)).ToString("000000000000").ToString '階段室型住棟更新額 公対象経費上期
                    GETUCS2(intBusyo, 106) = Long.Parse(SRTWK(i, 22)).ToString("000000000000").ToString '階段室型住棟更新額 公対象経費下期
                    GETUCS2(intBusyo, 107) = Long.Parse(SRTWK(i, 23)).ToString("000000000000").ToString  '合計

                    '法人分
                    intBusyo = HYOU_SEARCH_FPD("SRTWK", i, "GETUCS3", key_fields)

                    ' SRTWK columns 24 to 27 map to GETUCS3 columns 84 to 87, an offset of 60.
                    ' This fills the gap between DGCIS28's column 83 and DGCIS32's column 88.
                    GETUCS3(intBusyo, 84) = Long.Parse(SRTWK(i, 24)).ToString("000000000000").ToString '対象経費上期(新規着工改良住宅)
                    GETUCS3(intBusyo, 85) = Long.Parse(SRTWK(i, 25)).ToString("000000000000").ToString '対象経費下期(新規着工改良住宅)
                    GETUCS3(intBusyo, 86) = Long.Parse(SRTWK(i, 26)).ToString("000000000000").ToString '公対象経費上期(新規着工改良住宅)
                    GETUCS3(intBusyo, 87) = Long.Parse(SRTWK(i, 27)).ToString("000000000000").ToString '公対象経費下期(新規着工改良住宅)

                End If
            Next
        Catch ex As Exception
            Throw New Exception("DGCIS31 " & ex.Message, ex)
        End Try

        DGCIS31 = True
    End Function
    ''' <summary>
    ''' Code "32" writes all fifteen values into GETUCS3 through one lookup, ending the GETUCS3
    ''' sequence at column 102.
    ''' </summary>
    Function DGCIS32(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        'エラー発生場所特定名称取得
        'エラー発生場所特定名称取得
        Const subname As String = "DGCIS32"
        Dim hcd As String = "C "
        Dim tcd As String = "32"
        Dim intBusyo As Integer = 0
        Dim key_fields() As String = {"NENDO", "TUKI", "TCD", "HCD"}

        DGCIS32 = False
        Try
            For i As Integer = 0 To inBufCnt1
                '-- 仕様(100118現在) START
                If hcd = SRTWK(i, 4) AndAlso tcd = SRTWK(i, 5) AndAlso DSPFLG(SRTWK, i) Then

                    If DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString Or DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString Then Continue For
                    '-- 仕様(100118現在) E N D

                    '事業所分
                    '適用
                    intBusyo = HYOU_SEARCH_FPD("SRTWK", i, "GETUCS3", key_fields)

                    ' SRTWK columns 13 to 27 map to GETUCS3 columns 88 to 102, an offset of 75, so
                    ' column 20 lands in 95.
                    GETUCS3(intBusyo, 88) = Long.Parse(SRTWK(i, 13)).ToString("000000000000").ToString '積上戸数上期未決定(予定)
                    GETUCS3(intBusyo, 89) = Long.Parse(SRTWK(i, 14)).ToString("000000000000").ToString '積上戸数下期未決定(予定)
                    GETUCS3(intBusyo, 90) = Long.Parse(SRTWK(i, 15)).ToString("000000000000").ToString '実数と適用(整備量)
                    GETUCS3(intBusyo, 91) = Long.Parse(SRTWK(i, 16)).ToString("000000000000").ToString '実数と適用(新規着工改良住宅)
                    GETUCS3(intBusyo, 92) = Long.Parse(SRTWK(i, 17)).ToString("000000000000").ToString '適用(階段室型住棟更新)
                    GETUCS3(intBusyo, 93) = Long.Parse(SRTWK(i, 18)).ToString("000000000000").ToString '上期実施(整備量)
                    GETUCS3(intBusyo, 94) = Long.Parse(SRTWK(i, 19)).ToString("000000000000").ToString '下期実施(整備量)
                    GETUCS3(intBusyo, 95) = Long.Parse(SRTWK(i, 20)).ToString("000000000000").ToString '上期実施(新規着工改良住宅)
                    GETUCS3(intBusyo, 96) = Long.Parse(SRTWK(i, 21)).ToString("000000000000").ToString '下期実施(新規着工改良住宅)
                    GETUCS3(intBusyo, 97) = Long.Parse(SRTWK(i, 22)).ToString("000000000000").ToString  '上期実施(階段室型住棟更新)
                    GETUCS3(intBusyo, 98) = Long.Parse(SRTWK(i, 23)).ToString("000000000000").ToString '下期実施(階段室型住棟更新)
                    GETUCS3(intBusyo, 99) = Long.Parse(SRTWK(i, 24)).ToString("000000000000").ToString '累計(整備量)
                    GETUCS3(intBusyo, 100) = Long.Parse(SRTWK(i, 25)).ToString("000000000000").ToString '累計(新規着工改良住宅) 
                    GETUCS3(intBusyo, 101) = Long.Parse(SRTWK(i, 26)).ToString("000000000000").ToString '累計(階段室型住棟更新)
                    GETUCS3(intBusyo, 102) = Long.Parse(SRTWK(i, 27)).ToString("000000000000").ToString 't=公対象経費下期

                End If
            Next
        Catch ex As Exception
            Throw New Exception("DGCIS32 " & ex.Message, ex)
        End Try

        ' As in the other functions, True is set only after the loop completes without an
        ' exception.
        DGCIS32 = True
    End Function

End Class
End Namespace
