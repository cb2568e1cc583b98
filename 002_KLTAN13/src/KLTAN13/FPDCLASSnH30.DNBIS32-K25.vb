' Copies survey counts from the shared work table SRTWK into fixed-width string columns of the
' result tables NENBS県 and NENBS2. Each method handles one item code under table code "B ". It
' walks SRTWK rows 0 to inBufCnt1, keeps rows whose columns 4 and 5 match its codes, that DSPFLG
' accepts and whose column-29 year lies in the given range, then writes parsed numbers as
' zero-padded strings. DNBISK01 re-allocates NENBS県 and appends one key row per kept record; the
' other NENBS県 methods get a row index from HYOU_SEARCH_FPD using the NENDO, TCD, HCD and TUKI
' fields and fill their own column block. Those blocks never overlap, so the other methods can run
' in any order among themselves, but calling DNBISK01 after them wipes what they wrote.
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Fills columns 136–138 of NENBS2, not NENBS県, from SRTWK columns 20–22 of the item-32 rows.
    ''' The result is True whenever the method returns normally; any failure leaves through the
    ''' wrapped exception instead, so a caller never sees the False set at the start.
    ''' </summary>
    Public Function DNBIS32(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        '一般機械関連設備
        Dim strTCD As String = "B "
        Dim strHCD As String = "32"
        Dim i As Integer = 0
        ' Key field names passed to HYOU_SEARCH_FPD to match a SRTWK row against rows of the
        ' target table.
        Dim arrField() As String = {"NENDO", "TCD", "HCD", "TUKI"}
        DNBIS32 = False

        Try
            ' Scans every buffered row from 0 through inBufCnt1 inclusive; rows are only filtered,
            ' so matches are processed in SRTWK order.
            For sX As Integer = 0 To inBufCnt1
                If strTCD = SRTWK(sX, 4) AndAlso strHCD = SRTWK(sX, 5) Then
                    ' DSPFLG receives the whole table and the row index; only rows it accepts are
                    ' written.
                    If DSPFLG(SRTWK, sX) Then
                        ' Years are compared as strings, which orders them numerically only when
                        ' all have the same width: with a range "2018" to "2020", a row year
                        ' "2019" is kept and "2021" skipped, but "999" would sort after "2020". Or
                        ' evaluates both comparisons; a skipped row jumps past the writes to the
                        ' label.
                        If SRTWK(sX, 29) < g開始年度 Or SRTWK(sX, 29) > g終了年度 Then GoTo NextLoopI

                        i = HYOU_SEARCH_FPD("SRTWK", sX, "NENBS2", arrField)

                        ' Long.Parse accepts surrounding spaces but throws on an empty or
                        ' non-numeric cell. The custom format pads without truncating, so "345"
                        ' becomes "000000000345" and a 13-digit value keeps all 13 digits.
                        NENBS2(i, 136) = Long.Parse(SRTWK(sX, 20)).ToString("000000000000")             '施設数
                        NENBS2(i, 137) = Long.Parse(SRTWK(sX, 21)).ToString("000000000000")             '稼働日数
                        NENBS2(i, 138) = Long.Parse(SRTWK(sX, 22)).ToString("000000000000")             '稼働時間数

' Jump target of the range check; it sits inside both Ifs, so a skipped row falls straight through
' to Next.
NextLoopI:
                    End If
                End If
            Next

        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original as the inner
            ' exception; one bad row aborts the whole scan, and rows already written stay written.
            Throw New Exception("DNBIS32 " + ex.Message, ex)
        End Try
        DNBIS32 = True

    End Function

    ''' <summary>
    ''' Rebuilds NENBS県 from scratch with one new row per kept item-01 record, filling only key
    ''' columns 0–5 and the fixed columns 181–183. The other DNBISK methods fill other columns of
    ''' this same table.
    ''' </summary>
    Public Function DNBISK01(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        '都道府県コード(H20年度から)
        Dim strTCD As String = "B "
        Dim strHCD As String = "01"
        Dim i As Integer = 0
        ' ReDim without Preserve discards all earlier contents. Sizing rows to inBufCnt1 + 1
        ' always leaves room, because i grows at most once per SRTWK row; columns run 0 to 260.
        ReDim NENBS県(inBufCnt1, 260)
        DNBISK01 = False
        Try
            For sX As Integer = 0 To inBufCnt1
                If strTCD = SRTWK(sX, 4) AndAlso strHCD = SRTWK(sX, 5) Then
                    If DSPFLG(SRTWK, sX) Then
                        If SRTWK(sX, 29) < g開始年度 Or SRTWK(sX, 29) > g終了年度 Then GoTo NextLoopI

                        Dim w日付 As Date
                        ' Implicit conversion of the column-29 string to Date; a value that does
                        ' not convert throws and ends in the wrapped exception below. Only its
                        ' year is used, in column 5.
                        w日付 = SRTWK(sX, 29)                                                             '年度

                        'Key設定
                        NENBS県(i, 0) = SRTWK(sX, 29)                                                     '年度
                        NENBS県(i, 1) = ""                                                                'CODE
                        ' Parse-then-format fixes the code width: "1" or " 1" becomes "01". Column
                        ' 3 does the same with three digits, so "5" becomes "005".
                        NENBS県(i, 2) = Integer.Parse(SRTWK(sX, 2)).ToString("00").ToString               'TCD
                        NENBS県(i, 3) = Integer.Parse(SRTWK(sX, 3)).ToString("000").ToString              'HCD
                        ' Joins the four-digit year, six zeros, the raw unpadded column-2 value
                        ' and five zeros. A 2020 year with column 2 "13" gives
                        ' "202000000001300000"; a one-character column 2 would make the key one
                        ' character shorter.
                        NENBS県(i, 5) = w日付.ToString("yyyy").ToString + "000000" + SRTWK(sX, 2) + "00000"   '連結

                        'データSET

                        NENBS県(i, 4) = "00"                                                              '分類コード

                        '未定値SET
                        NENBS県(i, 181) = "0"
                        ' Stamped with the run date; Date.Today carries a midnight time part.
                        NENBS県(i, 182) = Date.Today                                                      '最終更新年月日
                        ' Prefixes "20" to the trimmed column-7 value, so " 2103 " gives "202103",
                        ' while a blank cell gives an empty string. IIf evaluates both branches,
                        ' which only builds an unused string here.
                        NENBS県(i, 183) = IIf(SRTWK(sX, 7).Trim() <> "", "20" + SRTWK(sX, 7).Trim(), "")  '作成年月

                        ' Counts only kept rows, because the range jump lands after this line. At
                        ' any point i is the next free row, and at the end it is the number of
                        ' rows built.
                        i += 1                                                                            'ﾜｰｸileｶｳﾝﾄ
NextLoopI:
                    End If
                End If
            Next

        Catch ex As Exception
            Throw New Exception("DNBISK01 " + ex.Message, ex)
        End Try
        DNBISK01 = True
    End Function

    ''' <summary>
    ''' Item 03 copies SRTWK columns 18, 20, 22, 23 and 24 into NENBS県 columns 6–10; source columns
    ''' 19 and 21 are not read.
    ''' </summary>
    Public Function DNBISK03(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        '有料老人ホーム数
        Dim strTCD As String = "B "
        Dim strHCD As String = "03"
        Dim i As Integer = 0
        Dim arrField() As String = {"NENDO", "TCD", "HCD", "TUKI"}
        DNBISK03 = False

        Try
            For sX As Integer = 0 To inBufCnt1
                If strTCD = SRTWK(sX, 4) AndAlso strHCD = SRTWK(sX, 5) Then
                    If DSPFLG(SRTWK, sX) Then
                        If SRTWK(sX, 29) < g開始年度 Or SRTWK(sX, 29) > g終了年度 Then GoTo NextLoopI

                        ' The returned index is used directly for the writes below; if two kept
                        ' rows resolve to the same index, the later row's values replace the
                        ' earlier ones.
                        i = HYOU_SEARCH_FPD("SRTWK", sX, "NENBS県", arrField)

                        NENBS県(i, 6) = Long.Parse(SRTWK(sX, 18)).ToString("000000000000")             '定員数
                        NENBS県(i, 7) = Long.Parse(SRTWK(sX, 20)).ToString("000000000000")             '施設数
                        ' This column uses a thirteen-digit pattern, so "7" becomes
                        ' "0000000000007", one character wider than the twelve-digit neighbours;
                        ' the trailing ToString returns the same string.
                        NENBS県(i, 8) = Long.Parse(SRTWK(sX, 22)).ToString("0000000000000").ToString   '3人以下ホームの数
                        NENBS県(i, 9) = Long.Parse(SRTWK(sX, 23)).ToString("000000000000")             '定員数
                        NENBS県(i, 10) = Long.Parse(SRTWK(sX, 24)).ToString("000000000000")            '施設の数

NextLoopI:
                    End If
                End If
            Next

        Catch ex As Exception
            Throw New Exception("DNBISK03 " + ex.Message, ex)
        End Try
        DNBISK03 = True

    End Function

    ''' <summary>
    ''' Item 07 fills NENBS県 columns 11 and 12 from SRTWK columns 16 and 17; column 12 is written
    ''' thirteen digits wide.
    ''' </summary>
    Public Function DNBISK07(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        '(その他の認知症専門施設)
        Dim strTCD As String = "B "
        Dim strHCD As String = "07"
        Dim i As Integer = 0
        Dim arrField() As String = {"NENDO", "TCD", "HCD", "TUKI"}
        DNBISK07 = False

        Try
            For sX As Integer = 0 To inBufCnt1
                If strTCD = SRTWK(sX, 4) AndAlso strHCD = SRTWK(sX, 5) Then
                    If DSPFLG(SRTWK, sX) Then
                        If SRTWK(sX, 29) < g開始年度 Or SRTWK(sX, 29) > g終了年度 Then GoTo NextLoopI

                        i = HYOU_SEARCH_FPD("SRTWK", sX, "NENBS県", arrField)

                        NENBS県(i, 11) = Long.Parse(SRTWK(sX, 16)).ToString("000000000000")             '施設数
                        NENBS県(i, 12) = Long.Parse(SRTWK(sX, 17)).ToString("0000000000000").ToString   '定員数
NextLoopI:
                    End If
                End If
            Next

        Catch ex As Exception
            Throw New Exception("DNBISK07 " + ex.Message, ex)
        End Try

        DNBISK07 = True
    End Function
    ''' <summary>
    ''' Writes a single value, SRTWK column 27, to NENBS県 column 13.
    ''' </summary>
    Public Function DNBISK12(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        '（再掲)痴呆対応型老人共同生活援助事業
        Dim strTCD As String = "B "
        Dim strHCD As String = "12"
        Dim i As Integer = 0
        Dim arrField() As String = {"NENDO", "TCD", "HCD", "TUKI"}
        DNBISK12 = False

        Try
            For sX As Integer = 0 To inBufCnt1
                If strTCD = SRTWK(sX, 4) AndAlso strHCD = SRTWK(sX, 5) Then
                    If DSPFLG(SRTWK, sX) Then
                        If SRTWK(sX, 29) < g開始年度 Or SRTWK(sX, 29) > g終了年度 Then GoTo NextLoopI

                        i = HYOU_SEARCH_FPD("SRTWK", sX, "NENBS県", arrField)

                        NENBS県(i, 13) = Long.Parse(SRTWK(sX, 27)).ToString("000000000000")             '箇所数
NextLoopI:
                    End If
                End If
            Next

        Catch ex As Exception
            Throw New Exception("DNBISK12 " + ex.Message, ex)
        End Try
        DNBISK12 = True
    End Function
    ''' <summary>
    ''' Item 13 maps SRTWK columns 13, 14 and 17 onto NENBS県 columns 14–16; source columns 15 and 16
    ''' are not read.
    ''' </summary>
    Public Function DNBISK13(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        '在宅介護支援センター
        Dim strTCD As String = "B "
        Dim strHCD As String = "13"
        Dim i As Integer = 0
        Dim arrField() As String = {"NENDO", "TCD", "HCD", "TUKI"}
        DNBISK13 = False

        Try
            For sX As Integer = 0 To inBufCnt1
                If strTCD = SRTWK(sX, 4) AndAlso strHCD = SRTWK(sX, 5) Then
                    If DSPFLG(SRTWK, sX) Then
                        If SRTWK(sX, 29) < g開始年度 Or SRTWK(sX, 29) > g終了年度 Then GoTo NextLoopI

                        i = HYOU_SEARCH_FPD("SRTWK", sX, "NENBS県", arrField)

                        NENBS県(i, 14) = Long.Parse(SRTWK(sX, 13)).ToString("000000000000")             '箇所数
                        NENBS県(i, 15) = Long.Parse(SRTWK(sX, 14)).ToString("000000000000")             '職員数
                        NENBS県(i, 16) = Long.Parse(SRTWK(sX, 17)).ToString("000000000000")             '介護予防支援と一体的に行う職員の数
NextLoopI:
                    End If
                End If
            Next

        Catch ex As Exception
            Throw New Exception("DNBISK13 " + ex.Message, ex)
        End Try
        DNBISK13 = True
    End Function
    ''' <summary>
    ''' Item 14 maps SRTWK columns 20 and 21 onto NENBS県 columns 17 and 18.
    ''' </summary>
    Public Function DNBISK14(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        '訪問介護事業
        Dim strTCD As String = "B "
        Dim strHCD As String = "14"
        Dim i As Integer = 0
        Dim arrField() As String = {"NENDO", "TCD", "HCD", "TUKI"}
        DNBISK14 = False
        Try
            For sX As Integer = 0 To inBufCnt1
                If strTCD = SRTWK(sX, 4) AndAlso strHCD = SRTWK(sX, 5) Then
                    If DSPFLG(SRTWK, sX) Then
                        If SRTWK(sX, 29) < g開始年度 Or SRTWK(sX, 29) > g終了年度 Then GoTo NextLoopI

                        i = HYOU_SEARCH_FPD("SRTWK", sX, "NENBS県", arrField)

                        NENBS県(i, 17) = Long.Parse(SRTWK(sX, 20)).ToString("000000000000")             '施設（事業所）数
                        NENBS県(i, 18) = Long.Parse(SRTWK(sX, 21)).ToString("000000000000")             '従事者数


NextLoopI:
                    End If
                End If
            Next

        Catch ex As Exception
            Throw New Exception("DNBISK14 " + ex.Message, ex)
        End Try
        DNBISK14 = True
    End Function
    ''' <summary>
    ''' Item 16 maps SRTWK columns 13, 14, 16 and 17 onto NENBS県 columns 19–22, skipping source
    ''' column 15.
    ''' </summary>
    Public Function DNBISK16(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        '訪問入浴介護事業
        Dim strTCD As String = "B "
        Dim strHCD As String = "16"
        Dim i As Integer = 0
        Dim arrField() As String = {"NENDO", "TCD", "HCD", "TUKI"}
        DNBISK16 = False

        Try
            For sX As Integer = 0 To inBufCnt1
                If strTCD = SRTWK(sX, 4) AndAlso strHCD = SRTWK(sX, 5) Then
                    If DSPFLG(SRTWK, sX) Then
                        If SRTWK(sX, 29) < g開始年度 Or SRTWK(sX, 29) > g終了年度 Then GoTo NextLoopI

                        i = HYOU_SEARCH_FPD("SRTWK", sX, "NENBS県", arrField)

                        ' Thirteen-digit pattern here too, so "12" gives "0000000000012".
                        NENBS県(i, 19) = Long.Parse(SRTWK(sX, 13)).ToString("0000000000000").ToString   '施設数
                        NENBS県(i, 20) = Long.Parse(SRTWK(sX, 14)).ToString("000000000000")             '従事者数
                        NENBS県(i, 21) = Long.Parse(SRTWK(sX, 16)).ToString("000000000000")             '移動入浴車の数
                        NENBS県(i, 22) = Long.Parse(SRTWK(sX, 17)).ToString("000000000000")             '浴槽設置台の数


NextLoopI:
                    End If
                End If
            Next

        Catch ex As Exception
            Throw New Exception("DNBISK16 " + ex.Message, ex)
        End Try
        DNBISK16 = True
    End Function

    ''' <summary>
    ''' Item 17 maps SRTWK columns 16 and 17 onto NENBS県 columns 23 and 24.
    ''' </summary>
    Public Function DNBISK17(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        '訪問看護ステーション
        Dim strTCD As String = "B "
        Dim strHCD As String = "17"
        Dim i As Integer = 0
        Dim arrField() As String = {"NENDO", "TCD", "HCD", "TUKI"}
        DNBISK17 = False

        Try
            For sX As Integer = 0 To inBufCnt1
                If strTCD = SRTWK(sX, 4) AndAlso strHCD = SRTWK(sX, 5) Then
                    If DSPFLG(SRTWK, sX) Then
                        If SRTWK(sX, 29) < g開始年度 Or SRTWK(sX, 29) > g終了年度 Then GoTo NextLoopI

                        i = HYOU_SEARCH_FPD("SRTWK", sX, "NENBS県", arrField)

                        NENBS県(i, 23) = Long.Parse(SRTWK(sX, 16)).ToString("000000000000")             '施設数
                        NENBS県(i, 24) = Long.Parse(SRTWK(sX, 17)).ToString("000000000000")             '職員数


NextLoopI:
                    End If
                End If
            Next

        Catch ex As Exception
            Throw New Exception("DNBISK17 " + ex.Message, ex)
        End Try
        DNBISK17 = True
    End Function
    ''' <summary>
    ''' Item 18 fills NENBS県 columns 25–36. Columns 25–27 come from SRTWK 13, 14 and 17; columns
    ''' 28–36 come from the consecutive SRTWK 19–27, so in that part target = source + 9, e.g. SRTWK
    ''' 22 lands in column 31.
    ''' </summary>
    Public Function DNBISK18(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        '訪問リハビリテーション
        Dim strTCD As String = "B "
        Dim strHCD As String = "18"
        Dim i As Integer = 0
        Dim arrField() As String = {"NENDO", "TCD", "HCD", "TUKI"}
        DNBISK18 = False

        Try
            For sX As Integer = 0 To inBufCnt1
                If strTCD = SRTWK(sX, 4) AndAlso strHCD = SRTWK(sX, 5) Then
                    If DSPFLG(SRTWK, sX) Then
                        If SRTWK(sX, 29) < g開始年度 Or SRTWK(sX, 29) > g終了年度 Then GoTo NextLoopI

                        i = HYOU_SEARCH_FPD("SRTWK", sX, "NENBS県", arrField)

                        ' The first column of this block is thirteen digits wide; the rest use
                        ' twelve.
                        NENBS県(i, 25) = Long.Parse(SRTWK(sX, 13)).ToString("0000000000000").ToString   '施設数
                        NENBS県(i, 26) = Long.Parse(SRTWK(sX, 14)).ToString("000000000000")             '理学療法士の数
                        NENBS県(i, 27) = Long.Parse(SRTWK(sX, 17)).ToString("000000000000")             '作業療法士の数

                        NENBS県(i, 28) = Long.Parse(SRTWK(sX, 19)).ToString("000000000000")             ' 施設数（（介護予防訪問看護・訪問看護の一体実施
                        NENBS県(i, 29) = Long.Parse(SRTWK(sX, 20)).ToString("000000000000")             '・医療)
                        NENBS県(i, 30) = Long.Parse(SRTWK(sX, 21)).ToString("000000000000")             '・歯科
                        NENBS県(i, 31) = Long.Parse(SRTWK(sX, 22)).ToString("000000000000")             '・通所リハビリテーション（療養病床）
                        NENBS県(i, 32) = Long.Parse(SRTWK(sX, 23)).ToString("000000000000")             '・（医療療養病床）
                        NENBS県(i, 33) = Long.Parse(SRTWK(sX, 24)).ToString("000000000000")             '（一般病床）
                        NENBS県(i, 34) = Long.Parse(SRTWK(sX, 25)).ToString("000000000000")             '・介護老人保健施設（療養室）
                        NENBS県(i, 35) = Long.Parse(SRTWK(sX, 26)).ToString("000000000000")             '・（一般入所者援助寮）
                        NENBS県(i, 36) = Long.Parse(SRTWK(sX, 27)).ToString("000000000000")             '・（上記以外のリハ提供施設）
NextLoopI:
                    End If
                End If
            Next

        Catch ex As Exception
            Throw New Exception("DNBISK18 " + ex.Message, ex)
        End Try
        DNBISK18 = True
    End Function
    ''' <summary>
    ''' Item 19 fills NENBS県 columns 37–45: SRTWK 13–15 go to 37–39, 17–19 to 40–42 and 25–27 to
    ''' 43–45. Source columns 16 and 20–24 are not read.
    ''' </summary>
    Public Function DNBISK19(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        '通所リハビリテーション
        Dim strTCD As String = "B "
        Dim strHCD As String = "19"
        Dim i As Integer = 0
        Dim arrField() As String = {"NENDO", "TCD", "HCD", "TUKI"}
        DNBISK19 = False

        Try
            For sX As Integer = 0 To inBufCnt1
                If strTCD = SRTWK(sX, 4) AndAlso strHCD = SRTWK(sX, 5) Then
                    If DSPFLG(SRTWK, sX) Then
                        If SRTWK(sX, 29) < g開始年度 Or SRTWK(sX, 29) > g終了年度 Then GoTo NextLoopI

                        i = HYOU_SEARCH_FPD("SRTWK", sX, "NENBS県", arrField)

                        NENBS県(i, 37) = Long.Parse(SRTWK(sX, 13)).ToString("000000000000")             '施設数
                        NENBS県(i, 38) = Long.Parse(SRTWK(sX, 14)).ToString("000000000000")             '理学療法士の数（再掲）
                        NENBS県(i, 39) = Long.Parse(SRTWK(sX, 15)).ToString("000000000000")             '作業療法士の数（再掲）
                        NENBS県(i, 40) = Long.Parse(SRTWK(sX, 17)).ToString("000000000000")             ' 介護老人保健施設
                        NENBS県(i, 41) = Long.Parse(SRTWK(sX, 18)).ToString("000000000000")             '（療養室）
                        NENBS県(i, 42) = Long.Parse(SRTWK(sX, 19)).ToString("000000000000")             '以外のリハ提供施設
                        NENBS県(i, 43) = Long.Parse(SRTWK(sX, 25)).ToString("000000000000")             '療養病床を有する病院又は診療所
                        NENBS県(i, 44) = Long.Parse(SRTWK(sX, 26)).ToString("000000000000")             '一般病床及び療養病床を有する病院又は診療所

                        NENBS県(i, 45) = Long.Parse(SRTWK(sX, 27)).ToString("000000000000")             '診療所（無床診療所）

NextLoopI:
                    End If
                End If
            Next

        Catch ex As Exception
            Throw New Exception("DNBISK19 " + ex.Message, ex)
        End Try
        DNBISK19 = True
    End Function
    ''' <summary>
    ''' Item 20 maps SRTWK columns 13–15 onto NENBS県 columns 46–48.
    ''' </summary>
    Public Function DNBISK20(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        ' 介護予防訪問入浴介護
        Dim strTCD As String = "B "
        Dim strHCD As String = "20"
        Dim i As Integer = 0
        Dim arrField() As String = {"NENDO", "TCD", "HCD", "TUKI"}
        DNBISK20 = False

        Try
            For sX As Integer = 0 To inBufCnt1
                If strTCD = SRTWK(sX, 4) AndAlso strHCD = SRTWK(sX, 5) Then
                    If DSPFLG(SRTWK, sX) Then
                        If SRTWK(sX, 29) < g開始年度 Or SRTWK(sX, 29) > g終了年度 Then GoTo NextLoopI

                        i = HYOU_SEARCH_FPD("SRTWK", sX, "NENBS県", arrField)

                        NENBS県(i, 46) = Long.Parse(SRTWK(sX, 13)).ToString("000000000000")             '施設数
                        NENBS県(i, 47) = Long.Parse(SRTWK(sX, 14)).ToString("000000000000")             '従事者数
                        NENBS県(i, 48) = Long.Parse(SRTWK(sX, 15)).ToString("000000000000")             '移動入浴車の数


NextLoopI:
                    End If
                End If
            Next

        Catch ex As Exception
            Throw New Exception("DNBISK20 " + ex.Message, ex)
        End Try
        DNBISK20 = True
    End Function
    ''' <summary>
    ''' Item 23 maps the consecutive SRTWK columns 17–27 onto NENBS県 columns 49–59, so target =
    ''' source + 32; SRTWK 20 lands in column 52.
    ''' </summary>
    Public Function DNBISK23(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        '  介護予防短期入所生活介護
        Dim strTCD As String = "B "
        Dim strHCD As String = "23"
        Dim i As Integer = 0
        Dim arrField() As String = {"NENDO", "TCD", "HCD", "TUKI"}
        DNBISK23 = False

        Try
            For sX As Integer = 0 To inBufCnt1
                If strTCD = SRTWK(sX, 4) AndAlso strHCD = SRTWK(sX, 5) Then
                    If DSPFLG(SRTWK, sX) Then
                        If SRTWK(sX, 29) < g開始年度 Or SRTWK(sX, 29) > g終了年度 Then GoTo NextLoopI

                        i = HYOU_SEARCH_FPD("SRTWK", sX, "NENBS県", arrField)

                        NENBS県(i, 49) = Long.Parse(SRTWK(sX, 17)).ToString("000000000000")             '　　　施設
                        NENBS県(i, 50) = Long.Parse(SRTWK(sX, 18)).ToString("000000000000")             '　　　併設型
                        NENBS県(i, 51) = Long.Parse(SRTWK(sX, 19)).ToString("000000000000")             '　　　単独型
                        NENBS県(i, 52) = Long.Parse(SRTWK(sX, 20)).ToString("000000000000")             '　　　　　　　　空床利用型
                        NENBS県(i, 53) = Long.Parse(SRTWK(sX, 21)).ToString("000000000000")             '　　　（再掲）介護療養型医療施設
                        NENBS県(i, 54) = Long.Parse(SRTWK(sX, 22)).ToString("000000000000")             '　　　（再掲）空床利用型
                        NENBS県(i, 55) = Long.Parse(SRTWK(sX, 23)).ToString("000000000000")             '　　　（再掲）　　　　　　認知症型
                        NENBS県(i, 56) = Long.Parse(SRTWK(sX, 24)).ToString("000000000000")             '　　　従来型個室
                        NENBS県(i, 57) = Long.Parse(SRTWK(sX, 25)).ToString("000000000000")             '　　　多床室
                        NENBS県(i, 58) = Long.Parse(SRTWK(sX, 26)).ToString("000000000000")             '　　　ユニット型個室
                        NENBS県(i, 59) = Long.Parse(SRTWK(sX, 27)).ToString("000000000000")             '　　　ユニット型準個室


NextLoopI:
                    End If
                End If
            Next

        Catch ex As Exception
            Throw New Exception("DNBISK23 " + ex.Message, ex)
        End Try
        DNBISK23 = True
    End Function
    ''' <summary>
    ''' Item 24 maps SRTWK columns 13–27 onto NENBS県 columns 60–74, so target = source + 47. All
    ''' fifteen cells are parsed, so one empty cell among them stops the method at that row.
    ''' </summary>
    Public Function DNBISK24(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        '介護予防短期入所療養介
        Dim strTCD As String = "B "
        Dim strHCD As String = "24"
        Dim i As Integer = 0
        Dim arrField() As String = {"NENDO", "TCD", "HCD", "TUKI"}
        DNBISK24 = False

        Try
            For sX As Integer = 0 To inBufCnt1
                If strTCD = SRTWK(sX, 4) AndAlso strHCD = SRTWK(sX, 5) Then
                    If DSPFLG(SRTWK, sX) Then
                        If SRTWK(sX, 29) < g開始年度 Or SRTWK(sX, 29) > g終了年度 Then GoTo NextLoopI

                        i = HYOU_SEARCH_FPD("SRTWK", sX, "NENBS県", arrField)

                        NENBS県(i, 60) = Long.Parse(SRTWK(sX, 13)).ToString("000000000000")             '　　　　施設（再掲）
                        NENBS県(i, 61) = Long.Parse(SRTWK(sX, 14)).ToString("000000000000")             '　　　　併設型
                        NENBS県(i, 62) = Long.Parse(SRTWK(sX, 15)).ToString("000000000000")
                        NENBS県(i, 63) = Long.Parse(SRTWK(sX, 16)).ToString("000000000000")             '　　　　（再掲）　　　　介護老人保健施設
                        NENBS県(i, 64) = Long.Parse(SRTWK(sX, 17)).ToString("000000000000")             '　　　　（再掲）　　介護医療療院
                        NENBS県(i, 65) = Long.Parse(SRTWK(sX, 18)).ToString("000000000000")             '　　　単独型
                        NENBS県(i, 66) = Long.Parse(SRTWK(sX, 19)).ToString("000000000000")
                        NENBS県(i, 67) = Long.Parse(SRTWK(sX, 20)).ToString("000000000000")             '　　　　（再掲）介護老人保健施設
                        NENBS県(i, 68) = Long.Parse(SRTWK(sX, 21)).ToString("000000000000")             '　　　　（再掲）　　介護医療療院
                        NENBS県(i, 69) = Long.Parse(SRTWK(sX, 22)).ToString("000000000000")             '　　　 老人性認知症疾患療養病棟
                        NENBS県(i, 70) = Long.Parse(SRTWK(sX, 23)).ToString("000000000000")             '　　　療養病床を有する病院又診療所
                        NENBS県(i, 71) = Long.Parse(SRTWK(sX, 24)).ToString("000000000000")
                        NENBS県(i, 72) = Long.Parse(SRTWK(sX, 25)).ToString("000000000000")             '　　　　　空床利用型（再掲）
                        NENBS県(i, 73) = Long.Parse(SRTWK(sX, 26)).ToString("000000000000")             '　　　　従来型個室
                        NENBS県(i, 74) = Long.Parse(SRTWK(sX, 27)).ToString("000000000000")             '　　　　多床室

NextLoopI:
                    End If
                End If
            Next

        Catch ex As Exception
            Throw New Exception("DNBISK24 " + ex.Message, ex)
        End Try
        DNBISK24 = True
    End Function
    ''' <summary>
    ''' Item 25 maps SRTWK columns 13–27 onto NENBS県 columns 75–89, so target = source + 62. Column
    ''' 89 is the highest data column any of these methods writes, below the fixed columns 181–183
    ''' set by DNBISK01.
    ''' </summary>
    Public Function DNBISK25(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        ' 介護予防特定施設入居者生活介護
        Dim strTCD As String = "B "
        Dim strHCD As String = "25"
        Dim i As Integer = 0
        Dim arrField() As String = {"NENDO", "TCD", "HCD", "TUKI"}
        DNBISK25 = False

        Try
            For sX As Integer = 0 To inBufCnt1
                If strTCD = SRTWK(sX, 4) AndAlso strHCD = SRTWK(sX, 5) Then
                    If DSPFLG(SRTWK, sX) Then
                        If SRTWK(sX, 29) < g開始年度 Or SRTWK(sX, 29) > g終了年度 Then GoTo NextLoopI

                        ' Same key lookup as the other NENBS県 methods; the fifteen writes below
                        ' all go to this one row.
                        i = HYOU_SEARCH_FPD("SRTWK", sX, "NENBS県", arrField)

                        NENBS県(i, 75) = Long.Parse(SRTWK(sX, 13)).ToString("000000000000")
                        NENBS県(i, 76) = Long.Parse(SRTWK(sX, 14)).ToString("000000000000")             '　　　Ａ．（再掲）　指定施設数（うち外部サービス利用型指定
                        NENBS県(i, 77) = Long.Parse(SRTWK(sX, 15)).ToString("000000000000")             '　　　特定施設入居者生活介護指定施設数
                        NENBS県(i, 78) = Long.Parse(SRTWK(sX, 16)).ToString("000000000000")             '　　　特定施設入居者生活介護指定定員
                        NENBS県(i, 79) = Long.Parse(SRTWK(sX, 17)).ToString("000000000000")
                        NENBS県(i, 80) = Long.Parse(SRTWK(sX, 18)).ToString("000000000000")             '　　　特定施設入居者生活介護指定定員
                        NENBS県(i, 81) = Long.Parse(SRTWK(sX, 19)).ToString("000000000000")
                        NENBS県(i, 82) = Long.Parse(SRTWK(sX, 20)).ToString("000000000000")             '　　　うち一般型
                        NENBS県(i, 83) = Long.Parse(SRTWK(sX, 21)).ToString("000000000000")             '　　　　　指定施設数
                        NENBS県(i, 84) = Long.Parse(SRTWK(sX, 22)).ToString("000000000000")             '　　　　　指定定員
                        NENBS県(i, 85) = Long.Parse(SRTWK(sX, 23)).ToString("000000000000")
                        NENBS県(i, 86) = Long.Parse(SRTWK(sX, 24)).ToString("000000000000")             '　　　　　指定定員
                        NENBS県(i, 87) = Long.Parse(SRTWK(sX, 25)).ToString("000000000000")
                        NENBS県(i, 88) = Long.Parse(SRTWK(sX, 26)).ToString("000000000000")             '　　　うち外部サービス利用型
                        NENBS県(i, 89) = Long.Parse(SRTWK(sX, 27)).ToString("000000000000")             '　　　　　　指定施設数


NextLoopI:
                    End If
                End If
            Next

        Catch ex As Exception
            ' As in the other methods, rows finished before the failing one keep their new values,
            ' since nothing is rolled back.
            Throw New Exception("DNBISK25 " + ex.Message, ex)
        End Try
        ' Reached only after every kept row has been written without an exception.
        DNBISK25 = True
    End Function

End Class
End Namespace
