' Copies fixed-asset movement amounts from the shared SRTWK work table into the report tables
' NENFS3, NENFS4 and NENFS5, with one method per record type. Each method scans SRTWK rows 0
' through inBufCnt1 and keeps a row only when its column 4 is "F ", its column 5 matches the
' method's type code and DSPFLG accepts it. It also skips any row whose column 29 lies outside the
' start and end years. For each kept row, HYOU_SEARCH_FPD returns the target row index from the
' KEY column names, and SRTWK columns 13 to 27 are written into fixed target columns as 12-digit
' zero-padded strings. The target column blocks of the seven methods do not overlap (NENFS3
' 87–106, NENFS4 77–104, NENFS5 6–33), so none overwrites another's output. Option Strict Off lets
' the SRTWK cells be compared with the year strings and passed to Long.Parse without explicit
' conversion.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Imports Microsoft.VisualBasic

Namespace KLTAN13
Partial Public Class FPDCLASSnH30
    '******************************************************************************
    '*	処理概要）固定資産_変更異動表（附属明細書Ⅲ）
    '*	パラメータ説明	引き数１：（I  ）開始年度
    '*　　　　　　　  	引き数２：（I  ）終了年度
    '******************************************************************************
    Function DNFIS34(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        ' TNAME and KTYPE are the two codes a SRTWK row must match exactly in columns 4 and 5.
        ' TNAME includes its trailing space, so a cell holding "F" alone does not match.
        Dim TNAME As String
        Dim KTYPE As String
        Dim MRow As Integer
        ' KEY lists the four column names passed to HYOU_SEARCH_FPD, together with the table name
        ' and the row index, on every lookup.
        Dim KEY(3) As String

        'キー項目の初期化(TNAME,KTYPE,KEY(),)
        TNAME = "F "
        ' Type code "34" selects the rows copied into NENFS3 columns 87 to 101.
        KTYPE = "34"
        MRow = 0
        ReDim KEY(3)
        KEY(0) = "NENDO"   ' 年度
        KEY(1) = "TCD"     ' 統括団体コード
        KEY(2) = "HCD"     ' 事業所番号
        KEY(3) = "TUKI"    ' 月

        'データ取得データが無い場合のエラー処理抜け(2003/04/16)

        DNFIS34 = False
        ' Any exception stops the scan at the current row, including Long.Parse failing on an
        ' empty or non-numeric amount. Values written for earlier rows, and for the failing row up
        ' to the failing column, stay in NENFS3.
        Try
            ' The upper bound is inclusive: with inBufCnt1 = 9, rows 0 through 9 are read. So
            ' inBufCnt1 acts as a last index, not a row count.
            For i As Integer = 0 To inBufCnt1
                If TNAME = SRTWK(i, 4) Then
                    If KTYPE = SRTWK(i, 5) Then
                        ' DSPFLG receives the whole table plus the row index. A False result drops
                        ' the row before the year check.
                        If DSPFLG(SRTWK, i) Then
                            '集計範囲チェック
                            If SRTWK(i, 29) < g開始年度 Or SRTWK(i, 29) > g終了年度 Then
                                ' The GoTo jumps to the label placed just before Next i, so it
                                ' acts as a continue. For example, with years "2001" to "2003", a
                                ' row whose column 29 is "2000" or "2004" is skipped, while
                                ' "2001", "2002" and "2003" are copied, since both bounds are
                                ' inclusive.
                                GoTo TEXT_CONT
                            End If
                            ' 当期減少額
                            MRow = HYOU_SEARCH_FPD("SRTWK", i, "NENFS3", KEY)
                            ' Columns 13 to 27 map one-to-one onto NENFS3 columns 87 to 101
                            ' (offset 74). Parsing and reformatting pads each amount to at least
                            ' 12 digits: "1234" becomes "000000001234", "-5" becomes
                            ' "-000000000005", and a 13-digit value keeps all 13 digits. Values
                            ' are assigned, not added, so a later row that maps to the same MRow
                            ' replaces earlier values.
                            NENFS3(MRow, 87) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")      ' 当期減少額「土地」
                            NENFS3(MRow, 88) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")      ' 当期減少額「借地権」
                            NENFS3(MRow, 89) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")      ' 当期減少額「建物・建物付属設備」
                            NENFS3(MRow, 90) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")      ' 当期減少額「構築物」
                            NENFS3(MRow, 91) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")      ' 当期減少額「機械及び装置」
                            NENFS3(MRow, 92) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")      ' 当期減少額「船舶」
                            NENFS3(MRow, 93) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")      ' 当期減少額「航空機」
                            NENFS3(MRow, 94) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")      ' 当期減少額「車両及び運搬具」
                            NENFS3(MRow, 95) = Long.Parse(SRTWK(i, 21)).ToString("000000000000")      ' 当期減少額「工具、器具及び備品」
                            NENFS3(MRow, 96) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")      ' 当期減少額「土地（用水路)」
                            NENFS3(MRow, 97) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")      ' 当期減少額「土地（ため池)」
                            NENFS3(MRow, 98) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")      ' 当期減少額「立木」
                            NENFS3(MRow, 99) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")      ' 当期減少額「営林」
                            NENFS3(MRow, 100) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")     ' 当期減少額「その他」
                            NENFS3(MRow, 101) = Long.Parse(SRTWK(i, 27)).ToString("000000000000")    ' 期末現在高「合計」
                        End If
                    End If
                End If
' The label sits inside the loop body, so the GoTo skips only the current row and scanning
' continues with the next index.
TEXT_CONT:
            Next i

        Catch ex As Exception
            ' The original exception is kept as InnerException, and the method name is prefixed to
            ' the message so a caller running several of these methods can tell which one failed.
            Throw New Exception("DNFIS34 " & ex.Message, ex)
        End Try

        ' Reaching this point means every row was scanned; a failure leaves through the rethrow in
        ' the Catch instead of returning.
        DNFIS34 = True
    End Function
    '********************************************************************************
    '*	処理概要）固定資産_変更異動表（イ減価償却の操作）
    '*	パラメータ説明	引き数１：（I  ）開始年度
    '*　　　　　　　  	引き数２：（I  ）終了年度
    '********************************************************************************
    Function DNFIS35(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim TNAME As String
        Dim KTYPE As String
        ' MRow is overwritten by each lookup and is valid only for the table it was looked up in.
        Dim MRow As Integer
        Dim KEY(3) As String

        'キー項目の初期化(TNAME,KTYPE,KEY(),)
        TNAME = "F "
        ' Rows of type "35" are split across two tables: columns 13 to 17 go to NENFS3 and columns
        ' 18 to 27 go to NENFS4.
        KTYPE = "35"
        MRow = 0
        ReDim KEY(3)
        KEY(0) = "NENDO"   ' 年度
        KEY(1) = "TCD"     ' 統括団体コード
        KEY(2) = "HCD"     ' 事業所番号
        KEY(3) = "TUKI"    ' 月

        'データ取得データが無い場合のエラー処理抜け(2003/04/16)

        DNFIS35 = False
        Try
            For i As Integer = 0 To inBufCnt1
                If TNAME = SRTWK(i, 4) Then
                    If KTYPE = SRTWK(i, 5) Then
                        If DSPFLG(SRTWK, i) Then
                            '集計範囲チェック
                            If SRTWK(i, 29) < g開始年度 Or SRTWK(i, 29) > g終了年度 Then
                                GoTo TEXT_CONT
                            End If
                            ' 期末残高「減価償却累計額」
                            MRow = HYOU_SEARCH_FPD("SRTWK", i, "NENFS3", KEY)
                            ' Columns 13 to 17 land in NENFS3 columns 102 to 106, directly after
                            ' the block DNFIS34 fills. MRow here is the index returned for NENFS3.
                            NENFS3(MRow, 102) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")      ' 期末残高「建物・建物付属設備」
                            NENFS3(MRow, 103) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")      ' 期末残高「構築物」
                            NENFS3(MRow, 104) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")      ' 期末残高「機械及び装置」
                            NENFS3(MRow, 105) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")      ' 期末残高「船舶」
                            NENFS3(MRow, 106) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")      ' 期末残高「航空機」

                            ' 期末残高「営林」
                            MRow = HYOU_SEARCH_FPD("SRTWK", i, "NENFS4", KEY)
                            ' The lookup is per table, so MRow is fetched again for NENFS4 instead
                            ' of reusing the NENFS3 index. Columns 18 to 27 fill NENFS4 columns 77
                            ' to 86 (offset 59); for example, SRTWK(i, 22) goes to column 81.
                            NENFS4(MRow, 77) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")      ' 期末残高「車両及び運搬具」
                            NENFS4(MRow, 78) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")      ' 期末残高「工具、器具及び備品」
                            NENFS4(MRow, 79) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")      ' 期末残高「土地（用水路）」
                            NENFS4(MRow, 80) = Long.Parse(SRTWK(i, 21)).ToString("000000000000")      ' 期末残高「土地（ため池）」
                            NENFS4(MRow, 81) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")      ' 期末残高「立木」
                            NENFS4(MRow, 82) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")      ' 期末残高「営林」
                            NENFS4(MRow, 83) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")      ' 期末残高「その他」
                            NENFS4(MRow, 84) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")      ' 期末残高「合計」
                            NENFS4(MRow, 85) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")      ' 未償却残高「次期繰越額」
                            NENFS4(MRow, 86) = Long.Parse(SRTWK(i, 27)).ToString("000000000000")      ' 未償却残高「合計」
                        End If
                    End If
                End If
TEXT_CONT:
            Next i

        Catch ex As Exception
            ' If the failure comes after the NENFS3 writes, that row's NENFS3 values remain even
            ' though its NENFS4 values are incomplete.
            Throw New Exception("DNFIS35 " & ex.Message, ex)
        End Try

        ' True only after the full scan completes for both tables.
        DNFIS35 = True
    End Function
    '********************************************************************************
    '*	処理概要）固定資産_変更異動表（ロ減価償却以外の操作）
    '*	パラメータ説明	引き数１：（I  ）開始年度
    '*　　　　　　　  	引き数２：（I  ）終了年度
    '********************************************************************************
    Function DNFIS36(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim TNAME As String
        Dim KTYPE As String
        Dim MRow As Integer
        Dim KEY(3) As String

        'キー項目の初期化(TNAME,KTYPE,KEY(),)
        TNAME = "F "
        ' Rows of type "36" are read here and again by DNFIS37, which copies a different column of
        ' the same rows.
        KTYPE = "36"
        MRow = 0
        ReDim KEY(3)
        KEY(0) = "NENDO"   ' 年度
        KEY(1) = "TCD"     ' 統括団体コード
        KEY(2) = "HCD"     ' 事業所番号
        KEY(3) = "TUKI"    ' 月

        'データ取得データが無い場合のエラー処理抜け(2003/04/16)

        DNFIS36 = False
        Try
            For i As Integer = 0 To inBufCnt1
                If TNAME = SRTWK(i, 4) Then
                    If KTYPE = SRTWK(i, 5) Then
                        If DSPFLG(SRTWK, i) Then
                            '集計範囲チェック
                            If SRTWK(i, 29) < g開始年度 Or SRTWK(i, 29) > g終了年度 Then
                                GoTo TEXT_CONT
                            End If
                            ' 期末残高「営林」（'01/5/8）
                            MRow = HYOU_SEARCH_FPD("SRTWK", i, "NENFS4", KEY)
                            ' Columns 13 to 26 fill NENFS4 columns 87 to 100 (offset 74),
                            ' continuing from column 86 written by DNFIS35. Column 27 of these
                            ' rows is not copied here; DNFIS37 copies it.
                            NENFS4(MRow, 87) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")      ' 期末残高「車両及び運搬具」
                            NENFS4(MRow, 88) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")      ' 期末残高「工具、器具及び備品」
                            NENFS4(MRow, 89) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")      ' 期末残高「土地（用水路）」
                            NENFS4(MRow, 90) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")      ' 期末残高「土地（ため池）」
                            NENFS4(MRow, 91) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")      ' 期末残高「立木」
                            NENFS4(MRow, 92) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")      ' 期末残高「営林」
                            NENFS4(MRow, 93) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")      ' 期末残高「その他」
                            NENFS4(MRow, 94) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")      ' 期末残高「合計」
                            NENFS4(MRow, 95) = Long.Parse(SRTWK(i, 21)).ToString("000000000000")      ' 減価償却額「車両及び運搬具」
                            NENFS4(MRow, 96) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")      ' 減価償却額「工具、器具及び備品」
                            NENFS4(MRow, 97) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")      ' 減価償却額「土地（用水路）」
                            NENFS4(MRow, 98) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")      ' 減価償却額「土地（ため池）」
                            NENFS4(MRow, 99) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")      ' 減価償却額「立木」
                            NENFS4(MRow, 100) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")     ' 減価償却額「その他」

                        End If
                    End If
                End If
TEXT_CONT:
            Next i

        Catch ex As Exception
            ' Same wrapping as the other methods, so the caller sees "DNFIS36 " followed by the
            ' original message.
            Throw New Exception("DNFIS36 " & ex.Message, ex)
        End Try

        ' True once every type "36" row has been scanned.
        DNFIS36 = True
    End Function
    '********************************************************************************
    '*	処理概要）固定資産_変更異動表（ロ減価償却以外の操作）
    '*	パラメータ説明	引き数１：（I  ）開始年度
    '*　　　　　　　  	引き数２：（I  ）終了年度
    '********************************************************************************
    Function DNFIS37(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim TNAME As String
        Dim KTYPE As String
        Dim MRow As Integer
        Dim KEY(3) As String

        'キー項目の初期化(TNAME,KTYPE,KEY(),)
        TNAME = "F "
        ' Filters on "36", the same type code as DNFIS36, so both methods visit exactly the same
        ' SRTWK rows and apply the same year range.
        KTYPE = "36"
        MRow = 0
        ReDim KEY(3)
        KEY(0) = "NENDO"   ' 年度
        KEY(1) = "TCD"     ' 統括団体コード
        KEY(2) = "HCD"     ' 事業所番号
        KEY(3) = "TUKI"    ' 月

        'データ取得データが無い場合のエラー処理抜け(2003/04/16)

        DNFIS37 = False
        Try
            For i As Integer = 0 To inBufCnt1
                If TNAME = SRTWK(i, 4) Then
                    If KTYPE = SRTWK(i, 5) Then
                        If DSPFLG(SRTWK, i) Then
                            '集計範囲チェック
                            If SRTWK(i, 29) < g開始年度 Or SRTWK(i, 29) > g終了年度 Then
                                GoTo TEXT_CONT
                            End If

                            ' 期末残高「営林」（'01/5/8）
                            MRow = HYOU_SEARCH_FPD("SRTWK", i, "NENFS5", KEY)
                            ' Only source column 27 is copied, into NENFS5 column 6, just ahead of
                            ' the block 7 to 21 that DNFIS38 fills. As elsewhere, a later row with
                            ' the same MRow replaces the value.
                            NENFS5(MRow, 6) = Long.Parse(SRTWK(i, 27)).ToString("000000000000")     ' 未償却残高「合計」「営林」

                        End If
                    End If
                End If
TEXT_CONT:
            Next i

        Catch ex As Exception
            ' The message prefix names DNFIS37 even though the rows it failed on are type "36".
            Throw New Exception("DNFIS37 " & ex.Message, ex)
        End Try

        ' True once the scan finishes without an exception.
        DNFIS37 = True
    End Function
    '********************************************************************************
    '*	処理概要）固定資産_変更異動表（ハ除却の操作）
    '*	パラメータ説明	引き数１：（I  ）開始年度
    '*　　　　　　　  	引き数２：（I  ）終了年度
    '********************************************************************************
    Function DNFIS38(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim TNAME As String
        Dim KTYPE As String
        Dim MRow As Integer
        Dim KEY(3) As String

        'キー項目の初期化(TNAME,KTYPE,KEY(),)
        TNAME = "F "
        ' From here on, method number and type code differ by one: DNFIS38 reads "37", DNFIS39
        ' reads "38" and DNFIS40 reads "39".
        KTYPE = "37"
        MRow = 0
        ReDim KEY(3)
        KEY(0) = "NENDO"   ' 年度
        KEY(1) = "TCD"     ' 統括団体コード
        KEY(2) = "HCD"     ' 事業所番号
        KEY(3) = "TUKI"    ' 月

        'データ取得データが無い場合のエラー処理抜け(2003/04/16)

        DNFIS38 = False
        Try
            For i As Integer = 0 To inBufCnt1
                If TNAME = SRTWK(i, 4) Then
                    If KTYPE = SRTWK(i, 5) Then
                        If DSPFLG(SRTWK, i) Then
                            '集計範囲チェック
                            If SRTWK(i, 29) < g開始年度 Or SRTWK(i, 29) > g終了年度 Then
                                GoTo TEXT_CONT
                            End If
                            ' 未償却残高「除却・売却等の処分額」
                            MRow = HYOU_SEARCH_FPD("SRTWK", i, "NENFS5", KEY)
                            ' Columns 13 to 27 map one-to-one onto NENFS5 columns 7 to 21 (offset
                            ' −6). For example, SRTWK(i, 20) lands in column 14 and SRTWK(i, 27)
                            ' in column 21.
                            NENFS5(MRow, 7) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")      ' 未償却残高「土地」
                            NENFS5(MRow, 8) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")      ' 未償却残高「借地権」
                            NENFS5(MRow, 9) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")      ' 未償却残高「建物・建物付属設備」
                            NENFS5(MRow, 10) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")      ' 未償却残高「構築物」
                            NENFS5(MRow, 11) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")      ' 未償却残高「機械及び装置」
                            NENFS5(MRow, 12) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")      ' 未償却残高「船舶」
                            NENFS5(MRow, 13) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")      ' 未償却残高「航空機」
                            NENFS5(MRow, 14) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")      ' 未償却残高「車両及び運搬具」
                            NENFS5(MRow, 15) = Long.Parse(SRTWK(i, 21)).ToString("000000000000")      ' 未償却残高「工具、器具及び備品」
                            NENFS5(MRow, 16) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")      ' 未償却残高「土地（用水路)」
                            NENFS5(MRow, 17) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")      ' 未償却残高「土地（ため池)」
                            NENFS5(MRow, 18) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")      ' 未償却残高「立木」
                            NENFS5(MRow, 19) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")      ' 未償却残高「営林」
                            NENFS5(MRow, 20) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")      ' 未償却残高「その他」
                            NENFS5(MRow, 21) = Long.Parse(SRTWK(i, 27)).ToString("000000000000")     ' 未償却残高「合計」
                        End If
                    End If
                End If
TEXT_CONT:
            Next i

        Catch ex As Exception
            ' Writes already made to NENFS5 stay in place when the exception propagates.
            Throw New Exception("DNFIS38 " & ex.Message, ex)
        End Try

        ' True once every type "37" row has been scanned.
        DNFIS38 = True
    End Function
    '********************************************************************************
    '*	処理概要）固定資産_変更異動表（ニ減損処理額）
    '*	パラメータ説明	引き数１：（I  ）開始年度
    '*　　　　　　　  	引き数２：（I  ）終了年度
    '********************************************************************************
    Function DNFIS39(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim TNAME As String
        Dim KTYPE As String
        ' MRow is reassigned three times per row here: NENFS5, then NENFS4, then NENFS5 again.
        Dim MRow As Integer
        Dim KEY(3) As String

        'キー項目の初期化(TNAME,KTYPE,KEY(),)
        TNAME = "F "
        ' Rows of type "38" are spread over NENFS5 and NENFS4 in three steps.
        KTYPE = "38"
        MRow = 0
        ReDim KEY(3)
        KEY(0) = "NENDO"   ' 年度
        KEY(1) = "TCD"     ' 統括団体コード
        KEY(2) = "HCD"     ' 事業所番号
        KEY(3) = "TUKI"    ' 月

        'データ取得データが無い場合のエラー処理抜け(2003/04/16)

        DNFIS39 = False
        Try
            For i As Integer = 0 To inBufCnt1
                If TNAME = SRTWK(i, 4) Then
                    If KTYPE = SRTWK(i, 5) Then
                        If DSPFLG(SRTWK, i) Then
                            '集計範囲チェック
                            If SRTWK(i, 29) < g開始年度 Or SRTWK(i, 29) > g終了年度 Then
                                GoTo TEXT_CONT
                            End If
                            ' 未償却残高「減損損失額＆除外」
                            MRow = HYOU_SEARCH_FPD("SRTWK", i, "NENFS5", KEY)
                            ' Columns 13 to 22 fill NENFS5 columns 22 to 31 (offset 9), directly
                            ' after DNFIS38's block ending at 21.
                            NENFS5(MRow, 22) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")      ' 未償却残高「土地」
                            NENFS5(MRow, 23) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")      ' 未償却残高「借地権」
                            NENFS5(MRow, 24) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")      ' 未償却残高「建物・建物付属設備」
                            NENFS5(MRow, 25) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")      ' 未償却残高「構築物」
                            NENFS5(MRow, 26) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")      ' 未償却残高「機械及び装置」
                            NENFS5(MRow, 27) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")      ' 未償却残高「船舶」
                            NENFS5(MRow, 28) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")      ' 未償却残高「航空機」
                            NENFS5(MRow, 29) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")      ' 未償却残高「車両及び運搬具」
                            NENFS5(MRow, 30) = Long.Parse(SRTWK(i, 21)).ToString("000000000000")      ' 未償却残高「工具、器具及び備品」
                            NENFS5(MRow, 31) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")      ' 未償却残高「土地（用水路)」

                            ' 期末残高「営林」
                            MRow = HYOU_SEARCH_FPD("SRTWK", i, "NENFS4", KEY)
                            ' Columns 23 to 26 go to NENFS4 columns 101 to 104 (offset 78),
                            ' continuing after DNFIS36's block that ends at 100. That is why MRow
                            ' was fetched for NENFS4 just before.
                            NENFS4(MRow, 101) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")      ' 期末残高「土地（ため池）」
                            NENFS4(MRow, 102) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")      ' 期末残高「立木」
                            NENFS4(MRow, 103) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")      ' 期末残高「営林」
                            NENFS4(MRow, 104) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")      ' 期末残高「その他」

                            ' 未償却残高「合計」「営林」
                            MRow = HYOU_SEARCH_FPD("SRTWK", i, "NENFS5", KEY)
                            ' The lookup just above fetches the NENFS5 row again, because MRow
                            ' held the NENFS4 index at that point. Source column 27 then becomes
                            ' NENFS5 column 32, next to the 22–31 block.
                            NENFS5(MRow, 32) = Long.Parse(SRTWK(i, 27)).ToString("000000000000")     ' 未償却残高「合計」「営林」（'01/5/8）
                        End If
                    End If
                End If
TEXT_CONT:
            Next i

        Catch ex As Exception
            ' A failure in any of the three steps is reported under the DNFIS39 prefix, and
            ' earlier steps' writes for that row remain.
            Throw New Exception("DNFIS39 " & ex.Message, ex)
        End Try

        ' True once every type "38" row has been scanned.
        DNFIS39 = True
    End Function
    '********************************************************************************
    '*	処理概要）固定資産_変更異動表（前期繰越額）
    '*	パラメータ説明	引き数１：（I  ）開始年度
    '*　　　　　　　  	引き数２：（I  ）終了年度
    '********************************************************************************
    Function DNFIS40(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim TNAME As String
        Dim KTYPE As String
        Dim MRow As Integer
        Dim KEY(3) As String

        'キー項目の初期化(TNAME,KTYPE,KEY(),)
        TNAME = "F "
        ' Type code "39" selects the rows whose single amount is copied below.
        KTYPE = "39"
        MRow = 0
        ReDim KEY(3)
        KEY(0) = "NENDO"   ' 年度
        KEY(1) = "TCD"     ' 統括団体コード
        KEY(2) = "HCD"     ' 事業所番号
        KEY(3) = "TUKI"    ' 月

        'データ取得データが無い場合のエラー処理抜け(2003/04/16)

        DNFIS40 = False
        Try
            For i As Integer = 0 To inBufCnt1
                If TNAME = SRTWK(i, 4) Then
                    If KTYPE = SRTWK(i, 5) Then
                        If DSPFLG(SRTWK, i) Then
                            '集計範囲チェック
                            If SRTWK(i, 29) < g開始年度 Or SRTWK(i, 29) > g終了年度 Then
                                GoTo TEXT_CONT
                            End If

                            ' 未償却残高「前期繰越額」「営林」（'01/5/8）
                            MRow = HYOU_SEARCH_FPD("SRTWK", i, "NENFS5", KEY)
                            ' Only column 13 is copied, into NENFS5 column 33. This completes the
                            ' NENFS5 run from 6 to 33 filled by DNFIS37 through DNFIS40; columns
                            ' 14 to 27 of these rows are not read.
                            NENFS5(MRow, 33) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")     ' 未償却残高「前期繰越額」「営林」

                        End If
                    End If
                End If
TEXT_CONT:
            Next i

        Catch ex As Exception
            ' Long.Parse on column 13 is the only conversion here that can fail on an empty or
            ' non-numeric value.
            Throw New Exception("DNFIS40 " & ex.Message, ex)
        End Try

        ' True once every type "39" row has been scanned.
        DNFIS40 = True
    End Function
End Class
End Namespace
