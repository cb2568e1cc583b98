Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' 別表V設定更新（2023/05より前の様式）：09 の項目(V_121A～V_130A)は無いので 0 とし、ほかは FDGVIS105 と同じく書く
    ''' </summary>
    Public Function FDGVIS104() As Boolean
        ' The result is True only when every write has run. A failure leaves through the rethrow
        ' below, so a caller sees an exception and never a returned False.
        FDGVIS104 = False
        Try
            For M As Integer = 0 To 別表VS.GetLength(0) - 1
                ' Rows are read until the first one whose column 0 is empty. Rows after that gap
                ' are not touched.
                If 別表VS(M, 0) = "" Then
                    Exit For
                End If
                ' FDGVIS105 writes columns 161–170 to V_121A–V_130A. Setting them to "0" here
                ' changes 別表VS itself, so the zeros stay in the shared array after this call.
                For X As Integer = 161 To 170
                    別表VS(M, X) = "0"
                Next
            Next
            ' The Boolean from FDGVIS105 becomes this method's result. An exception from it is
            ' wrapped a second time with this method's name in front.
            FDGVIS104 = FDGVIS105()
        Catch ex As Exception
            Throw New Exception("FDGVIS104 " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' 別表NS を作り直し、"N "～"N5" の表 "01" を写す（1レコード1行、キー・区分・CHKKEY・SEL もここで設定）。
    ''' FDGNIS022 以降はこの行へ書くので、最初に呼ぶこと。
    ''' </summary>
    Public Function FDGNIS012(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        Dim HYOU As String = "01"
        Dim WRK_RETURN As Integer = 0
        '表 01 の 15 項目の行き先(列)
        Dim 列() As Integer = {8, 9, 10, 11, 18, 19, 20, 21, 28, 29, 30, 31, 38, 39, 40}

        ' ReDim without Preserve throws away what 別表NS held before. It gives one row per SRTWK row
        ' (0 to inBufCnt1) and 261 columns, and rows that are never filled stay empty.
        ReDim 別表NS(inBufCnt1, 260)
        FDGNIS012 = False
        Try
            For BRW_IDX As Integer = 0 To inBufCnt1
                ' Only the kinds "N " (with a trailing space) and N2–N5 are read. Every other
                ' SRTWK row passes through the Select without effect.
                Select Case SRTWK(BRW_IDX, 4)
                    Case "N ", "N2", "N3", "N4", "N5"
                        ' A row is copied only when its table code in column 5 is "01" and DSPFLG
                        ' for it converts to True.
                        If HYOU = SRTWK(BRW_IDX, 5) AndAlso CBool(DSPFLG(SRTWK, BRW_IDX)) Then
                            ' Only the end date in column 30 is tested. It is reduced to a
                            ' six-digit yyyyMM string and compared as text with both bounds.
                            ' Because every string has the same width, text order matches month
                            ' order, and both bounds are inclusive. A date that cannot be parsed
                            ' throws and stops the whole build.
                            If DateTime.Parse(SRTWK(BRW_IDX, 30)).ToString("yyyyMM") < DateTime.Parse(g開始年月).ToString("yyyyMM") Or
                                DateTime.Parse(SRTWK(BRW_IDX, 30)).ToString("yyyyMM") > DateTime.Parse(g終了年月).ToString("yyyyMM") Then
                                Continue For
                            End If

                            ' These implicit String-to-Date conversions feed only CHKKEY. CHKKEY
                            ' is the year of the start date, then yyyyMM of the end date, then TCD
                            ' and HCD exactly as given, then "00". Columns 0 and 1 keep the raw
                            ' text.
                            Dim STM_DATE As Date = SRTWK(BRW_IDX, 29)
                            ' TCD is padded to two digits and HCD to three, so "7" becomes "07"
                            ' and "12" becomes "012". 区分 is 2–5 for N2–N5 and 0 for "N ".
                            Dim EDM_DATE As Date = SRTWK(BRW_IDX, 30)
                            別表NS(WRK_RETURN, 0) = SRTWK(BRW_IDX, 29)
                            別表NS(WRK_RETURN, 1) = SRTWK(BRW_IDX, 30)
                            別表NS(WRK_RETURN, 2) = Integer.Parse(SRTWK(BRW_IDX, 2)).ToString("00")
                            別表NS(WRK_RETURN, 3) = Integer.Parse(SRTWK(BRW_IDX, 3)).ToString("000")
                            別表NS(WRK_RETURN, 4) = "00"
                            別表NS(WRK_RETURN, 5) = If(SRTWK(BRW_IDX, 4) = "N2", 2, If(SRTWK(BRW_IDX, 4) = "N3", 3, If(SRTWK(BRW_IDX, 4) = "N4", 4, If(SRTWK(BRW_IDX, 4) = "N5", 5, 0))))
                            別表NS(WRK_RETURN, 6) = STM_DATE.ToString("yyyy") & EDM_DATE.ToString("yyyyMM") & SRTWK(BRW_IDX, 2) & SRTWK(BRW_IDX, 3) & "00"
                            別表NS(WRK_RETURN, 145) = "0"
                            ' SRTWK columns 13–27 go in order to the columns listed in 列. For
                            ' example, X = 4 copies column 17 into column 18. Each value is padded
                            ' to twelve digits, so 1234 becomes "000000001234", and a cell that is
                            ' not an integer throws.
                            For X As Integer = 0 To 14
                                別表NS(WRK_RETURN, 列(X)) = Long.Parse(SRTWK(BRW_IDX, 13 + X)).ToString("000000000000")
                            Next
                            ' The counter moves only for copied rows, so output is packed from row
                            ' 0 without gaps even when SRTWK rows are skipped.
                            WRK_RETURN = WRK_RETURN + 1
                        End If
                End Select
            Next BRW_IDX

        Catch ex As Exception
            Throw New Exception("FDGNIS012 " + ex.Message, ex)
        End Try
        FDGNIS012 = True
    End Function

    ''' <summary>
    ''' 別表N設定更新（2023/06以降の様式）：FDGNIS09 と同じく書き、表 08 の使用人の項目(N_109A～N_116A)も書く
    ''' </summary>
    Public Function FDGNIS091() As Boolean
        FDGNIS091 = False
        Try
            ' FDGNIS09 runs first and its Boolean is not examined. Only an exception from it stops
            ' this method.
            FDGNIS09()
            For x As Integer = 0 To 別表NS.GetLength(0) - 1
                If 別表NS(x, 0) = "" Then
                    Exit For
                End If
                Dim 値 As New List(Of Object)
                ' Parameters bind by position. The eight values from columns 146–153 fill the SET
                ' placeholders, then columns 0, 1, 2, 3 and 5 fill the WHERE placeholders,
                ' thirteen in all. DIV in column 4 is not part of the match.
                For X2 As Integer = 146 To 153
                    値.Add(別表NS(x, X2))
                Next
                値.AddRange(New Object() {別表NS(x, 0), 別表NS(x, 1), 別表NS(x, 2), 別表NS(x, 3), 別表NS(x, 5)})
                ' Only rows that already exist are changed. A key with no matching row gets no
                ' insert here.
                db.ExecuteSql5("UPDATE 別表N SET N_109A = ?, N_110A = ?, N_111A = ?, N_112A = ?, N_113A = ?, N_114A = ?, N_115A = ?, N_116A = ?" &
                               " WHERE NENDO = ? AND TUKI = ? AND TCD = ? AND HCD = ? AND 区分 = ?", 値.ToArray())
            Next
        Catch ex As Exception
            Throw New Exception("FDGNIS091 " & ex.Message, ex)
        End Try
        FDGNIS091 = True
    End Function

    ''' <summary>
    ''' 入所老人S を入所老人へ書く（年度・年月・都道府県・保険者・DIV の行を更新し、無ければ追加する）
    ''' </summary>
    Public Function FDGWIS11() As Boolean
        ' 列名 and 位置 are parallel arrays of 34 entries each. The name at an index takes the 入所老人S
        ' cell given at the same index of 位置, for example W1 from cell 6 and SEL from cell 76. A
        ' new field must be added to both arrays at the same index.
        Dim 列名() As String = {"W1", "W4", "W5", "W6", "W97", "W7", "W8", "W25", "W26", "W27", "W28", "W30", "W32", "W33", "W34", "W35", "W37",
                               "W51", "W52", "W53", "W54", "W55", "W56", "W57", "W59", "W60", "W61", "W62", "W63", "W65", "W901", "W902", "W903", "SEL"}
        Dim 位置() As Integer = {6, 9, 10, 11, 12, 13, 14, 31, 32, 33, 34, 37, 39, 40, 41, 42, 45,
                               59, 60, 61, 62, 63, 64, 65, 66, 67, 68, 69, 70, 71, 73, 74, 75, 76}
        FDGWIS11 = False
        Try
            For i As Integer = 0 To 入所老人S.GetLength(0) - 1
                ' Rows are read until the first one whose column 0 is empty.
                If 入所老人S(i, 0) = "" Then
                    Exit For
                End If
                ' Cells 0–5 supply the five key columns and CHKKEY, and W900 is always 0. The same
                ' five key names and values are passed again below as the match condition for 表更新.
                Dim 列 As New List(Of String)(New String() {"NENDO", "TUKI", "TCD", "HCD", "DIV", "CHKKEY", "W900"})
                Dim 値 As New List(Of Object)(New Object() {入所老人S(i, 0), 入所老人S(i, 1), 入所老人S(i, 2), 入所老人S(i, 3), 入所老人S(i, 4), 入所老人S(i, 5), 0})
                For X As Integer = 0 To 列名.Length - 1
                    列.Add(列名(X))
                    値.Add(入所老人S(i, 位置(X)))
                Next
                表更新("入所老人", 列, 値, New String() {"NENDO", "TUKI", "TCD", "HCD", "DIV"},
                       New Object() {入所老人S(i, 0), 入所老人S(i, 1), 入所老人S(i, 2), 入所老人S(i, 3), 入所老人S(i, 4)})
            Next
        Catch ex As Exception
            Throw New Exception("FDGWIS11 " & ex.Message, ex)
        End Try
        FDGWIS11 = True
    End Function

End Class
End Namespace
