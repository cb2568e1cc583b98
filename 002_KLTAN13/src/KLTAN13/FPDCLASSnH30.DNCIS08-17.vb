Imports System.Data.SqlClient
Imports System.Net.Mail
Imports Microsoft.Reporting.WebForms

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Copies item 08 amounts into NENCS. g開始年度 and g終了年度 must be accepted by DateTime.Parse under
    ''' the current culture, and only their year and month count.
    ''' </summary>
    Public Function DNCIS08(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        ' Every method here sets TCD to this same value. The methods differ only in HCD and in the
        ' table and columns they write. A row has one column 5 value, so each SRTWK row can match
        ' at most one of these methods.
        Dim TCD As String = "C "
        ' HCD is compared as text, so the leading zero matters. A column 5 value of "8" or " 08"
        ' does not equal "08", and such a row is skipped without any error.
        Dim HCD As String = "08"
        ' iTCD is read only after HYOU_SEARCH_FPD has assigned it in the same pass, so its
        ' starting value of 0 is never used as an array index.
        Dim iTCD As Integer = 0
        ' These are the fields matched between the source row and the target row. Every method
        ' passes the same KEY.
        Dim KEY() As String = New String() {"NENDO", "TCD", "HCD", "TUKI"}
        ' Assigning to the function name sets the return value without leaving the method. The
        ' Catch always rethrows, so this False only stands until the True at the end and never
        ' reaches a caller.
        DNCIS08 = False
        ' One Try surrounds the whole loop. The first row that fails ends the scan, and every
        ' later row of this item is left unprocessed.
        Try
            ' inBufCnt1 is the last row index, not a count, and the loop includes it.
            For KCNT = 0 To inBufCnt1
                ' Only rows whose column 4 equals "C " (trailing space included) and whose column
                ' 5 equals "08", and for which DSPFLG returns True. AndAlso stops at the first
                ' failing test, so DSPFLG and the date parsing run only on rows of this item.
                If TCD = SRTWK(KCNT, 4) AndAlso HCD = SRTWK(KCNT, 5) AndAlso DSPFLG(SRTWK, KCNT) Then
                    ' The month filter reduces both sides to "yyyyMM" text and compares them as
                    ' strings. This orders correctly because the text is always six digits. Days
                    ' are dropped, so both bounds include their whole month: a row dated the 30th
                    ' of the end month still passes when g終了年度 is the 1st. Or evaluates both
                    ' sides, so g終了年度 is parsed even when the start test already excludes the row.
                    ' Any unparseable date throws into the Catch below.
                    If DateTime.Parse(SRTWK(KCNT, 29)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年度).ToString("yyyyMM").ToString Or DateTime.Parse(SRTWK(KCNT, 29)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年度).ToString("yyyyMM").ToString Then
                    Else
                        ' HYOU_SEARCH_FPD's result is used directly as the NENCS row index,
                        ' matched on the KEY fields. When several SRTWK rows share a key, the last
                        ' one in SRTWK order overwrites the others.
                        iTCD = HYOU_SEARCH_FPD("SRTWK", KCNT, "NENCS", KEY)
                        ' Source columns 13 to 27 (15 values) go in order to NENCS columns 106 to
                        ' 120. Each is parsed as Long and written as at least 12 digits: "1234"
                        ' becomes "000000001234" and -5 becomes "-000000000005". A value over 12
                        ' digits keeps its full length. Blank or non-numeric text throws.
                        NENCS(iTCD, 106) = Long.Parse(SRTWK(KCNT, 13)).ToString("000000000000")
                        ' Long.Parse here uses the default integer style and the current culture.
                        ' Surrounding spaces and a leading sign are accepted. A thousands
                        ' separator or a decimal point throws, and so does a value outside the
                        ' Long range. Each target column is the source column plus 93, so source
                        ' 14 lands in 107.
                        NENCS(iTCD, 107) = Long.Parse(SRTWK(KCNT, 14)).ToString("000000000000")
                        NENCS(iTCD, 108) = Long.Parse(SRTWK(KCNT, 15)).ToString("000000000000")
                        NENCS(iTCD, 109) = Long.Parse(SRTWK(KCNT, 16)).ToString("000000000000")
                        NENCS(iTCD, 110) = Long.Parse(SRTWK(KCNT, 17)).ToString("000000000000")
                        NENCS(iTCD, 111) = Long.Parse(SRTWK(KCNT, 18)).ToString("000000000000")
                        NENCS(iTCD, 112) = Long.Parse(SRTWK(KCNT, 19)).ToString("000000000000")
                        NENCS(iTCD, 113) = Long.Parse(SRTWK(KCNT, 20)).ToString("000000000000")
                        NENCS(iTCD, 114) = Long.Parse(SRTWK(KCNT, 21)).ToString("000000000000")
                        NENCS(iTCD, 115) = Long.Parse(SRTWK(KCNT, 22)).ToString("000000000000")
                        NENCS(iTCD, 116) = Long.Parse(SRTWK(KCNT, 23)).ToString("000000000000")
                        NENCS(iTCD, 117) = Long.Parse(SRTWK(KCNT, 24)).ToString("000000000000")
                        NENCS(iTCD, 118) = Long.Parse(SRTWK(KCNT, 25)).ToString("000000000000")
                        NENCS(iTCD, 119) = Long.Parse(SRTWK(KCNT, 26)).ToString("000000000000")
                        ' Column 120 ends item 08's block, and DNCIS09 begins at 121. Widening
                        ' this range would overwrite item 09's values in the same NENCS row.
                        NENCS(iTCD, 120) = Long.Parse(SRTWK(KCNT, 27)).ToString("000000000000")
                    End If
                End If
            Next
        Catch ex As Exception
            ' The method name is prefixed so the failing routine shows in the message, and the
            ' original exception stays as InnerException. Rows already written before the failure
            ' keep their new values.
            Throw New Exception("DNCIS08 " + ex.Message, ex)
        End Try
        ' Every failure is rethrown, so a call that returns at all returns True.
        DNCIS08 = True

    End Function
    ''' <summary>
    ''' Works like DNCIS08 with the same filter, lookup and error wrapping, but for rows whose
    ''' column 5 is "09". Its 15 values land in NENCS at the source column plus 108, so its columns
    ''' do not overlap those of DNCIS08.
    ''' </summary>
    Public Function DNCIS09(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim TCD As String = "C "
        Dim HCD As String = "09"
        Dim iTCD As Integer = 0
        Dim KEY() As String = New String() {"NENDO", "TCD", "HCD", "TUKI"}
        DNCIS09 = False
        Try
            ' The loop bound and SRTWK are both class state, so they must describe the same filled
            ' buffer before this call. Each item method rescans the whole buffer on its own. If
            ' inBufCnt1 is below 0, the body never runs and True is returned with nothing written.
            For KCNT = 0 To inBufCnt1
                ' Any row of another item fails here, so most rows are rejected before any date is
                ' parsed. DSPFLG is consulted only after column 4 and column 5 have matched.
                If TCD = SRTWK(KCNT, 4) AndAlso HCD = SRTWK(KCNT, 5) AndAlso DSPFLG(SRTWK, KCNT) Then
                    ' The bounds are parsed inside the loop, once for each qualifying row. An
                    ' unparseable g開始年度 or g終了年度 therefore throws only when at least one row
                    ' passes the item and DSPFLG tests; with no such row it goes unnoticed and
                    ' True is returned. If the start month is later than the end month, no row can
                    ' pass.
                    If DateTime.Parse(SRTWK(KCNT, 29)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年度).ToString("yyyyMM").ToString Or DateTime.Parse(SRTWK(KCNT, 29)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年度).ToString("yyyyMM").ToString Then
                    Else
                        ' The lookup comes first and the 15 assignments follow one by one. A parse
                        ' failure part-way leaves this NENCS row with some columns new and the
                        ' rest as they were.
                        iTCD = HYOU_SEARCH_FPD("SRTWK", KCNT, "NENCS", KEY)
                        ' Item 09 takes NENCS columns 121 to 135, directly after item 08's block.
                        NENCS(iTCD, 121) = Long.Parse(SRTWK(KCNT, 13)).ToString("000000000000")
                        NENCS(iTCD, 122) = Long.Parse(SRTWK(KCNT, 14)).ToString("000000000000")
                        NENCS(iTCD, 123) = Long.Parse(SRTWK(KCNT, 15)).ToString("000000000000")
                        NENCS(iTCD, 124) = Long.Parse(SRTWK(KCNT, 16)).ToString("000000000000")
                        NENCS(iTCD, 125) = Long.Parse(SRTWK(KCNT, 17)).ToString("000000000000")
                        NENCS(iTCD, 126) = Long.Parse(SRTWK(KCNT, 18)).ToString("000000000000")
                        NENCS(iTCD, 127) = Long.Parse(SRTWK(KCNT, 19)).ToString("000000000000")
                        NENCS(iTCD, 128) = Long.Parse(SRTWK(KCNT, 20)).ToString("000000000000")
                        NENCS(iTCD, 129) = Long.Parse(SRTWK(KCNT, 21)).ToString("000000000000")
                        NENCS(iTCD, 130) = Long.Parse(SRTWK(KCNT, 22)).ToString("000000000000")
                        NENCS(iTCD, 131) = Long.Parse(SRTWK(KCNT, 23)).ToString("000000000000")
                        NENCS(iTCD, 132) = Long.Parse(SRTWK(KCNT, 24)).ToString("000000000000")
                        NENCS(iTCD, 133) = Long.Parse(SRTWK(KCNT, 25)).ToString("000000000000")
                        NENCS(iTCD, 134) = Long.Parse(SRTWK(KCNT, 26)).ToString("000000000000")
                        ' Column 135 closes item 09's block, and item 10 starts at 136.
                        NENCS(iTCD, 135) = Long.Parse(SRTWK(KCNT, 27)).ToString("000000000000")
                    End If
                End If
            Next
        Catch ex As Exception
            ' The wrapper is a plain Exception, so a caller that catches FormatException or
            ' OverflowException directly will not catch it. The specific type survives only as
            ' InnerException, and the message reads "DNCIS09 " followed by the original text.
            Throw New Exception("DNCIS09 " + ex.Message, ex)
        End Try
        ' True is also returned when no row matched, so it does not mean that anything was
        ' written.
        DNCIS09 = True

    End Function
    ''' <summary>
    ''' Handles rows whose column 5 is "10" in the same way as DNCIS08. It writes NENCS at the
    ''' source column plus 123, so source 13 goes to 136 and source 27 goes to 150.
    ''' </summary>
    Public Function DNCIS10(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim TCD As String = "C "
        Dim HCD As String = "10"
        Dim iTCD As Integer = 0
        Dim KEY() As String = New String() {"NENDO", "TCD", "HCD", "TUKI"}
        DNCIS10 = False
        Try
            For KCNT = 0 To inBufCnt1
                ' Rows of every item share SRTWK, and the column 5 test is what keeps each method
                ' to its own rows. Columns 13 to 27 hold the amounts of whichever item the row
                ' belongs to.
                If TCD = SRTWK(KCNT, 4) AndAlso HCD = SRTWK(KCNT, 5) AndAlso DSPFLG(SRTWK, KCNT) Then
                    ' Only year and month are compared. A row dated on the last day of the month
                    ' before g開始年度's month is skipped. A row dated on the first day of g開始年度's
                    ' month passes even when g開始年度 itself names a later day.
                    If DateTime.Parse(SRTWK(KCNT, 29)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年度).ToString("yyyyMM").ToString Or DateTime.Parse(SRTWK(KCNT, 29)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年度).ToString("yyyyMM").ToString Then
                    Else
                        ' The NENCS row found here receives only columns 136 to 150. Columns
                        ' written by the other item methods in the same row stay as they are.
                        iTCD = HYOU_SEARCH_FPD("SRTWK", KCNT, "NENCS", KEY)
                        ' Item 10 takes NENCS columns 136 to 150.
                        NENCS(iTCD, 136) = Long.Parse(SRTWK(KCNT, 13)).ToString("000000000000")
                        NENCS(iTCD, 137) = Long.Parse(SRTWK(KCNT, 14)).ToString("000000000000")
                        NENCS(iTCD, 138) = Long.Parse(SRTWK(KCNT, 15)).ToString("000000000000")
                        NENCS(iTCD, 139) = Long.Parse(SRTWK(KCNT, 16)).ToString("000000000000")
                        NENCS(iTCD, 140) = Long.Parse(SRTWK(KCNT, 17)).ToString("000000000000")
                        NENCS(iTCD, 141) = Long.Parse(SRTWK(KCNT, 18)).ToString("000000000000")
                        NENCS(iTCD, 142) = Long.Parse(SRTWK(KCNT, 19)).ToString("000000000000")
                        NENCS(iTCD, 143) = Long.Parse(SRTWK(KCNT, 20)).ToString("000000000000")
                        NENCS(iTCD, 144) = Long.Parse(SRTWK(KCNT, 21)).ToString("000000000000")
                        NENCS(iTCD, 145) = Long.Parse(SRTWK(KCNT, 22)).ToString("000000000000")
                        NENCS(iTCD, 146) = Long.Parse(SRTWK(KCNT, 23)).ToString("000000000000")
                        NENCS(iTCD, 147) = Long.Parse(SRTWK(KCNT, 24)).ToString("000000000000")
                        NENCS(iTCD, 148) = Long.Parse(SRTWK(KCNT, 25)).ToString("000000000000")
                        NENCS(iTCD, 149) = Long.Parse(SRTWK(KCNT, 26)).ToString("000000000000")
                        ' Column 150 closes item 10's block, and item 11 starts at 151.
                        NENCS(iTCD, 150) = Long.Parse(SRTWK(KCNT, 27)).ToString("000000000000")
                    End If
                End If
            Next
        Catch ex As Exception
            ' The method name is the only part of the message that tells the item methods apart,
            ' because their loops are otherwise identical.
            Throw New Exception("DNCIS10 " + ex.Message, ex)
        End Try
        ' Reached only when every qualifying row was copied without an exception.
        DNCIS10 = True
    End Function
    ''' <summary>
    ''' Handles rows whose column 5 is "11". It writes NENCS at the source column plus 138, so
    ''' source 13 goes to 151 and source 27 goes to 165.
    ''' </summary>
    Public Function DNCIS11(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim TCD As String = "C "
        Dim HCD As String = "11"
        Dim iTCD As Integer = 0
        Dim KEY() As String = New String() {"NENDO", "TCD", "HCD", "TUKI"}
        DNCIS11 = False
        Try
            For KCNT = 0 To inBufCnt1
                If TCD = SRTWK(KCNT, 4) AndAlso HCD = SRTWK(KCNT, 5) AndAlso DSPFLG(SRTWK, KCNT) Then
                    If DateTime.Parse(SRTWK(KCNT, 29)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年度).ToString("yyyyMM").ToString Or DateTime.Parse(SRTWK(KCNT, 29)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年度).ToString("yyyyMM").ToString Then
                    Else
                        ' This is a separate lookup from the other methods. Each method finds its
                        ' own NENCS row index for each qualifying row.
                        iTCD = HYOU_SEARCH_FPD("SRTWK", KCNT, "NENCS", KEY)
                        ' Item 11 takes NENCS columns 151 to 165.
                        NENCS(iTCD, 151) = Long.Parse(SRTWK(KCNT, 13)).ToString("000000000000")
                        NENCS(iTCD, 152) = Long.Parse(SRTWK(KCNT, 14)).ToString("000000000000")
                        NENCS(iTCD, 153) = Long.Parse(SRTWK(KCNT, 15)).ToString("000000000000")
                        NENCS(iTCD, 154) = Long.Parse(SRTWK(KCNT, 16)).ToString("000000000000")
                        NENCS(iTCD, 155) = Long.Parse(SRTWK(KCNT, 17)).ToString("000000000000")
                        NENCS(iTCD, 156) = Long.Parse(SRTWK(KCNT, 18)).ToString("000000000000")
                        NENCS(iTCD, 157) = Long.Parse(SRTWK(KCNT, 19)).ToString("000000000000")
                        NENCS(iTCD, 158) = Long.Parse(SRTWK(KCNT, 20)).ToString("000000000000")
                        NENCS(iTCD, 159) = Long.Parse(SRTWK(KCNT, 21)).ToString("000000000000")
                        NENCS(iTCD, 160) = Long.Parse(SRTWK(KCNT, 22)).ToString("000000000000")
                        NENCS(iTCD, 161) = Long.Parse(SRTWK(KCNT, 23)).ToString("000000000000")
                        NENCS(iTCD, 162) = Long.Parse(SRTWK(KCNT, 24)).ToString("000000000000")
                        NENCS(iTCD, 163) = Long.Parse(SRTWK(KCNT, 25)).ToString("000000000000")
                        NENCS(iTCD, 164) = Long.Parse(SRTWK(KCNT, 26)).ToString("000000000000")
                        ' Column 165 ends item 11's block, and item 12's narrower block begins at
                        ' 166.
                        NENCS(iTCD, 165) = Long.Parse(SRTWK(KCNT, 27)).ToString("000000000000")
                    End If
                End If
            Next
        Catch ex As Exception
            ' Any exception from a parse or from the lookup arrives here wrapped with this
            ' method's name.
            Throw New Exception("DNCIS11 " + ex.Message, ex)
        End Try
        ' Any row of this item that fails the month filter is skipped silently and does not affect
        ' this result.
        DNCIS11 = True
    End Function
    ''' <summary>
    ''' Handles rows whose column 5 is "12". It is narrower than its neighbours: only 12 amounts are
    ''' copied, at the source column plus 153. Source 13 goes to 166 and source 24 goes to 177,
    ''' which leaves NENCS 178 free for item 13.
    ''' </summary>
    Public Function DNCIS12(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim TCD As String = "C "
        Dim HCD As String = "12"
        Dim iTCD As Integer = 0
        Dim KEY() As String = New String() {"NENDO", "TCD", "HCD", "TUKI"}
        DNCIS12 = False
        Try
            For KCNT = 0 To inBufCnt1
                If TCD = SRTWK(KCNT, 4) AndAlso HCD = SRTWK(KCNT, 5) AndAlso DSPFLG(SRTWK, KCNT) Then
                    If DateTime.Parse(SRTWK(KCNT, 29)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年度).ToString("yyyyMM").ToString Or DateTime.Parse(SRTWK(KCNT, 29)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年度).ToString("yyyyMM").ToString Then
                    Else
                        ' The KEY and the source row are the same as in the other methods. Only
                        ' the columns written after this lookup differ.
                        iTCD = HYOU_SEARCH_FPD("SRTWK", KCNT, "NENCS", KEY)
                        ' Item 12 copies 12 source columns, 13 to 24, into NENCS 166 to 177.
                        ' Columns 25 to 27 of these rows are never parsed, so text there cannot
                        ' throw.
                        NENCS(iTCD, 166) = Long.Parse(SRTWK(KCNT, 13)).ToString("000000000000")
                        ' Source 14 plus 153 gives 167.
                        NENCS(iTCD, 167) = Long.Parse(SRTWK(KCNT, 14)).ToString("000000000000")
                        NENCS(iTCD, 168) = Long.Parse(SRTWK(KCNT, 15)).ToString("000000000000")
                        NENCS(iTCD, 169) = Long.Parse(SRTWK(KCNT, 16)).ToString("000000000000")
                        NENCS(iTCD, 170) = Long.Parse(SRTWK(KCNT, 17)).ToString("000000000000")
                        NENCS(iTCD, 171) = Long.Parse(SRTWK(KCNT, 18)).ToString("000000000000")
                        NENCS(iTCD, 172) = Long.Parse(SRTWK(KCNT, 19)).ToString("000000000000")
                        NENCS(iTCD, 173) = Long.Parse(SRTWK(KCNT, 20)).ToString("000000000000")
                        NENCS(iTCD, 174) = Long.Parse(SRTWK(KCNT, 21)).ToString("000000000000")
                        NENCS(iTCD, 175) = Long.Parse(SRTWK(KCNT, 22)).ToString("000000000000")
                        NENCS(iTCD, 176) = Long.Parse(SRTWK(KCNT, 23)).ToString("000000000000")
                        ' Column 177 is item 12's last. Because of the 12-column width, item 13's
                        ' block follows directly at 178 with no gap.
                        NENCS(iTCD, 177) = Long.Parse(SRTWK(KCNT, 24)).ToString("000000000000")
                    End If
                End If
            Next
        Catch ex As Exception
            ' Rows of item 12 that were copied before the failing row keep their new values.
            Throw New Exception("DNCIS12 " + ex.Message, ex)
        End Try
        ' True is returned when the loop ends normally, whether or not any row was written.
        DNCIS12 = True
    End Function
    ''' <summary>
    ''' Handles rows whose column 5 is "13". Its 15 amounts are split: six go into NENCS after item
    ''' 12's block, and nine go into NENCS2 starting at column 6. Each row that passes takes one
    ''' lookup per table.
    ''' </summary>
    Public Function DNCIS13(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim TCD As String = "C "
        Dim HCD As String = "13"
        Dim iTCD As Integer = 0
        Dim KEY() As String = New String() {"NENDO", "TCD", "HCD", "TUKI"}
        DNCIS13 = False
        Try
            For KCNT = 0 To inBufCnt1
                If TCD = SRTWK(KCNT, 4) AndAlso HCD = SRTWK(KCNT, 5) AndAlso DSPFLG(SRTWK, KCNT) Then
                    If DateTime.Parse(SRTWK(KCNT, 29)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年度).ToString("yyyyMM").ToString Or DateTime.Parse(SRTWK(KCNT, 29)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年度).ToString("yyyyMM").ToString Then
                    Else
                        ' This index is valid only for NENCS. It is replaced by the NENCS2 lookup
                        ' below before any NENCS2 column is written.
                        iTCD = HYOU_SEARCH_FPD("SRTWK", KCNT, "NENCS", KEY)
                        ' Item 13 is split across two tables. Source columns 13 to 18 fill NENCS
                        ' 178 to 183, the last columns written in NENCS.
                        NENCS(iTCD, 178) = Long.Parse(SRTWK(KCNT, 13)).ToString("000000000000")
                        ' The target is the source plus 165, so source 14 goes to 179.
                        NENCS(iTCD, 179) = Long.Parse(SRTWK(KCNT, 14)).ToString("000000000000")
                        NENCS(iTCD, 180) = Long.Parse(SRTWK(KCNT, 15)).ToString("000000000000")
                        NENCS(iTCD, 181) = Long.Parse(SRTWK(KCNT, 16)).ToString("000000000000")
                        NENCS(iTCD, 182) = Long.Parse(SRTWK(KCNT, 17)).ToString("000000000000")
                        ' Column 183 is the highest NENCS column written by any of these methods.
                        NENCS(iTCD, 183) = Long.Parse(SRTWK(KCNT, 18)).ToString("000000000000")

                        ' The rest of item 13 goes to NENCS2, which has its own rows, so the row
                        ' is looked up again. The NENCS index found above does not apply to this
                        ' table.
                        iTCD = HYOU_SEARCH_FPD("SRTWK", KCNT, "NENCS2", KEY)
                        ' Source columns 19 to 27 go to NENCS2 columns 6 to 14.
                        NENCS2(iTCD, 6) = Long.Parse(SRTWK(KCNT, 19)).ToString("000000000000")
                        NENCS2(iTCD, 7) = Long.Parse(SRTWK(KCNT, 20)).ToString("000000000000")
                        NENCS2(iTCD, 8) = Long.Parse(SRTWK(KCNT, 21)).ToString("000000000000")
                        NENCS2(iTCD, 9) = Long.Parse(SRTWK(KCNT, 22)).ToString("000000000000")
                        NENCS2(iTCD, 10) = Long.Parse(SRTWK(KCNT, 23)).ToString("000000000000")
                        NENCS2(iTCD, 11) = Long.Parse(SRTWK(KCNT, 24)).ToString("000000000000")
                        NENCS2(iTCD, 12) = Long.Parse(SRTWK(KCNT, 25)).ToString("000000000000")
                        NENCS2(iTCD, 13) = Long.Parse(SRTWK(KCNT, 26)).ToString("000000000000")
                        ' Column 14 ends item 13's share of NENCS2, and DNCIS14 starts at 15.
                        NENCS2(iTCD, 14) = Long.Parse(SRTWK(KCNT, 27)).ToString("000000000000")
                    End If
                End If
            Next
        Catch ex As Exception
            ' If the NENCS2 lookup or one of its parses fails, the message still names DNCIS13 as
            ' a whole, not the table.
            Throw New Exception("DNCIS13 " + ex.Message, ex)
        End Try
        ' Reached only after both tables were updated for every qualifying row.
        DNCIS13 = True
    End Function
    ''' <summary>
    ''' Handles rows whose column 5 is "14" and writes only to NENCS2. The target is the source
    ''' column plus 2, so source 13 goes to 15 and source 27 goes to 29. No NENCS column is touched.
    ''' </summary>
    Public Function DNCIS14(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim TCD As String = "C "
        Dim HCD As String = "14"
        Dim iTCD As Integer = 0
        Dim KEY() As String = New String() {"NENDO", "TCD", "HCD", "TUKI"}
        DNCIS14 = False
        Try
            For KCNT = 0 To inBufCnt1
                If TCD = SRTWK(KCNT, 4) AndAlso HCD = SRTWK(KCNT, 5) AndAlso DSPFLG(SRTWK, KCNT) Then
                    If DateTime.Parse(SRTWK(KCNT, 29)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年度).ToString("yyyyMM").ToString Or DateTime.Parse(SRTWK(KCNT, 29)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年度).ToString("yyyyMM").ToString Then
                    Else
                        ' This uses the same KEY as DNCIS13's NENCS2 lookup, but for rows whose
                        ' column 5 is "14". The columns written here do not overlap item 13's
                        ' columns 6 to 14.
                        iTCD = HYOU_SEARCH_FPD("SRTWK", KCNT, "NENCS2", KEY)
                        ' Item 14 takes NENCS2 columns 15 to 29, directly after item 13's part.
                        NENCS2(iTCD, 15) = Long.Parse(SRTWK(KCNT, 13)).ToString("000000000000")
                        NENCS2(iTCD, 16) = Long.Parse(SRTWK(KCNT, 14)).ToString("000000000000")
                        NENCS2(iTCD, 17) = Long.Parse(SRTWK(KCNT, 15)).ToString("000000000000")
                        NENCS2(iTCD, 18) = Long.Parse(SRTWK(KCNT, 16)).ToString("000000000000")
                        NENCS2(iTCD, 19) = Long.Parse(SRTWK(KCNT, 17)).ToString("000000000000")
                        NENCS2(iTCD, 20) = Long.Parse(SRTWK(KCNT, 18)).ToString("000000000000")
                        NENCS2(iTCD, 21) = Long.Parse(SRTWK(KCNT, 19)).ToString("000000000000")
                        NENCS2(iTCD, 22) = Long.Parse(SRTWK(KCNT, 20)).ToString("000000000000")
                        NENCS2(iTCD, 23) = Long.Parse(SRTWK(KCNT, 21)).ToString("000000000000")
                        NENCS2(iTCD, 24) = Long.Parse(SRTWK(KCNT, 22)).ToString("000000000000")
                        NENCS2(iTCD, 25) = Long.Parse(SRTWK(KCNT, 23)).ToString("000000000000")
                        NENCS2(iTCD, 26) = Long.Parse(SRTWK(KCNT, 24)).ToString("000000000000")
                        NENCS2(iTCD, 27) = Long.Parse(SRTWK(KCNT, 25)).ToString("000000000000")
                        NENCS2(iTCD, 28) = Long.Parse(SRTWK(KCNT, 26)).ToString("000000000000")
                        ' Column 29 ends item 14's block, and item 15 starts at 30.
                        NENCS2(iTCD, 29) = Long.Parse(SRTWK(KCNT, 27)).ToString("000000000000")
                    End If
                End If
            Next
        Catch ex As Exception
            ' Rows already written into NENCS2 before the failure keep their values.
            Throw New Exception("DNCIS14 " + ex.Message, ex)
        End Try
        ' True is also returned when no row of item 14 fell inside the month range.
        DNCIS14 = True
    End Function
    ''' <summary>
    ''' Handles rows whose column 5 is "15" and writes to NENCS2 at the source column plus 17.
    ''' Source 13 goes to 30 and source 27 goes to 44.
    ''' </summary>
    Public Function DNCIS15(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim TCD As String = "C "
        Dim HCD As String = "15"
        Dim iTCD As Integer = 0
        Dim KEY() As String = New String() {"NENDO", "TCD", "HCD", "TUKI"}
        DNCIS15 = False
        Try
            For KCNT = 0 To inBufCnt1
                If TCD = SRTWK(KCNT, 4) AndAlso HCD = SRTWK(KCNT, 5) AndAlso DSPFLG(SRTWK, KCNT) Then
                    If DateTime.Parse(SRTWK(KCNT, 29)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年度).ToString("yyyyMM").ToString Or DateTime.Parse(SRTWK(KCNT, 29)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年度).ToString("yyyyMM").ToString Then
                    Else
                        ' The row is looked up in NENCS2 alone, because item 15 has no NENCS
                        ' columns.
                        iTCD = HYOU_SEARCH_FPD("SRTWK", KCNT, "NENCS2", KEY)
                        ' Item 15 takes NENCS2 columns 30 to 44.
                        NENCS2(iTCD, 30) = Long.Parse(SRTWK(KCNT, 13)).ToString("000000000000")
                        NENCS2(iTCD, 31) = Long.Parse(SRTWK(KCNT, 14)).ToString("000000000000")
                        NENCS2(iTCD, 32) = Long.Parse(SRTWK(KCNT, 15)).ToString("000000000000")
                        NENCS2(iTCD, 33) = Long.Parse(SRTWK(KCNT, 16)).ToString("000000000000")
                        NENCS2(iTCD, 34) = Long.Parse(SRTWK(KCNT, 17)).ToString("000000000000")
                        NENCS2(iTCD, 35) = Long.Parse(SRTWK(KCNT, 18)).ToString("000000000000")
                        NENCS2(iTCD, 36) = Long.Parse(SRTWK(KCNT, 19)).ToString("000000000000")
                        NENCS2(iTCD, 37) = Long.Parse(SRTWK(KCNT, 20)).ToString("000000000000")
                        NENCS2(iTCD, 38) = Long.Parse(SRTWK(KCNT, 21)).ToString("000000000000")
                        NENCS2(iTCD, 39) = Long.Parse(SRTWK(KCNT, 22)).ToString("000000000000")
                        NENCS2(iTCD, 40) = Long.Parse(SRTWK(KCNT, 23)).ToString("000000000000")
                        NENCS2(iTCD, 41) = Long.Parse(SRTWK(KCNT, 24)).ToString("000000000000")
                        NENCS2(iTCD, 42) = Long.Parse(SRTWK(KCNT, 25)).ToString("000000000000")
                        NENCS2(iTCD, 43) = Long.Parse(SRTWK(KCNT, 26)).ToString("000000000000")
                        ' Column 44 ends item 15's block, and item 16 begins at 45.
                        NENCS2(iTCD, 44) = Long.Parse(SRTWK(KCNT, 27)).ToString("000000000000")
                    End If
                End If
            Next
        Catch ex As Exception
            ' The method name is prefixed so that a failing item 15 row can be told apart from the
            ' others.
            Throw New Exception("DNCIS15 " + ex.Message, ex)
        End Try
        ' Reached only when every qualifying row was copied without an exception.
        DNCIS15 = True
    End Function
    ''' <summary>
    ''' Handles rows whose column 5 is "16". It copies 14 amounts into NENCS2 at the source column
    ''' plus 32, so source 13 goes to 45 and source 26 goes to 58.
    ''' </summary>
    Public Function DNCIS16(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim TCD As String = "C "
        Dim HCD As String = "16"
        Dim iTCD As Integer = 0
        Dim KEY() As String = New String() {"NENDO", "TCD", "HCD", "TUKI"}
        DNCIS16 = False
        Try
            For KCNT = 0 To inBufCnt1
                If TCD = SRTWK(KCNT, 4) AndAlso HCD = SRTWK(KCNT, 5) AndAlso DSPFLG(SRTWK, KCNT) Then
                    If DateTime.Parse(SRTWK(KCNT, 29)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年度).ToString("yyyyMM").ToString Or DateTime.Parse(SRTWK(KCNT, 29)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年度).ToString("yyyyMM").ToString Then
                    Else
                        ' The NENCS2 row found here receives only columns 45 to 58. The other
                        ' items' columns in that row stay as they are.
                        iTCD = HYOU_SEARCH_FPD("SRTWK", KCNT, "NENCS2", KEY)
                        ' Item 16 copies 14 source columns, 13 to 26, into NENCS2 45 to 58. Column
                        ' 27 of these rows is never parsed.
                        NENCS2(iTCD, 45) = Long.Parse(SRTWK(KCNT, 13)).ToString("000000000000")
                        ' Source 14 plus 32 gives 46.
                        NENCS2(iTCD, 46) = Long.Parse(SRTWK(KCNT, 14)).ToString("000000000000")
                        NENCS2(iTCD, 47) = Long.Parse(SRTWK(KCNT, 15)).ToString("000000000000")
                        NENCS2(iTCD, 48) = Long.Parse(SRTWK(KCNT, 16)).ToString("000000000000")
                        NENCS2(iTCD, 49) = Long.Parse(SRTWK(KCNT, 17)).ToString("000000000000")
                        NENCS2(iTCD, 50) = Long.Parse(SRTWK(KCNT, 18)).ToString("000000000000")
                        NENCS2(iTCD, 51) = Long.Parse(SRTWK(KCNT, 19)).ToString("000000000000")
                        NENCS2(iTCD, 52) = Long.Parse(SRTWK(KCNT, 20)).ToString("000000000000")
                        NENCS2(iTCD, 53) = Long.Parse(SRTWK(KCNT, 21)).ToString("000000000000")
                        NENCS2(iTCD, 54) = Long.Parse(SRTWK(KCNT, 22)).ToString("000000000000")
                        NENCS2(iTCD, 55) = Long.Parse(SRTWK(KCNT, 23)).ToString("000000000000")
                        NENCS2(iTCD, 56) = Long.Parse(SRTWK(KCNT, 24)).ToString("000000000000")
                        NENCS2(iTCD, 57) = Long.Parse(SRTWK(KCNT, 25)).ToString("000000000000")
                        ' Column 58 is the highest NENCS2 column written by any of these methods.
                        NENCS2(iTCD, 58) = Long.Parse(SRTWK(KCNT, 26)).ToString("000000000000")
                    End If
                End If
            Next
        Catch ex As Exception
            ' Rows of item 16 that were copied before the failing row keep their new values.
            Throw New Exception("DNCIS16 " + ex.Message, ex)
        End Try
        ' True is returned whether or not any row of item 16 qualified.
        DNCIS16 = True
    End Function
    ''' <summary>
    ''' Handles rows whose column 5 is "17" and writes all 15 amounts to NENCS3 at the source column
    ''' minus 7. Source 13 goes to 6 and source 27 goes to 20. It writes neither NENCS nor NENCS2.
    ''' </summary>
    Public Function DNCIS17(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim TCD As String = "C "
        Dim HCD As String = "17"
        Dim iTCD As Integer = 0
        Dim KEY() As String = New String() {"NENDO", "TCD", "HCD", "TUKI"}
        DNCIS17 = False
        Try
            For KCNT = 0 To inBufCnt1
                If TCD = SRTWK(KCNT, 4) AndAlso HCD = SRTWK(KCNT, 5) AndAlso DSPFLG(SRTWK, KCNT) Then
                    If DateTime.Parse(SRTWK(KCNT, 29)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年度).ToString("yyyyMM").ToString Or DateTime.Parse(SRTWK(KCNT, 29)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年度).ToString("yyyyMM").ToString Then
                    Else
                        ' Item 17 is the only item written to NENCS3.
                        iTCD = HYOU_SEARCH_FPD("SRTWK", KCNT, "NENCS3", KEY)
                        ' Source columns 13 to 27 go to NENCS3 columns 6 to 20.
                        NENCS3(iTCD, 6) = Long.Parse(SRTWK(KCNT, 13)).ToString("000000000000")
                        ' Source 14 minus 7 gives 7.
                        NENCS3(iTCD, 7) = Long.Parse(SRTWK(KCNT, 14)).ToString("000000000000")
                        NENCS3(iTCD, 8) = Long.Parse(SRTWK(KCNT, 15)).ToString("000000000000")
                        NENCS3(iTCD, 9) = Long.Parse(SRTWK(KCNT, 16)).ToString("000000000000")
                        NENCS3(iTCD, 10) = Long.Parse(SRTWK(KCNT, 17)).ToString("000000000000")
                        NENCS3(iTCD, 11) = Long.Parse(SRTWK(KCNT, 18)).ToString("000000000000")
                        NENCS3(iTCD, 12) = Long.Parse(SRTWK(KCNT, 19)).ToString("000000000000")
                        NENCS3(iTCD, 13) = Long.Parse(SRTWK(KCNT, 20)).ToString("000000000000")
                        NENCS3(iTCD, 14) = Long.Parse(SRTWK(KCNT, 21)).ToString("000000000000")
                        NENCS3(iTCD, 15) = Long.Parse(SRTWK(KCNT, 22)).ToString("000000000000")
                        NENCS3(iTCD, 16) = Long.Parse(SRTWK(KCNT, 23)).ToString("000000000000")
                        NENCS3(iTCD, 17) = Long.Parse(SRTWK(KCNT, 24)).ToString("000000000000")
                        NENCS3(iTCD, 18) = Long.Parse(SRTWK(KCNT, 25)).ToString("000000000000")
                        NENCS3(iTCD, 19) = Long.Parse(SRTWK(KCNT, 26)).ToString("000000000000")
                        ' Column 20 is the last NENCS3 column written here.
                        NENCS3(iTCD, 20) = Long.Parse(SRTWK(KCNT, 27)).ToString("000000000000")
                    End If
                End If
            Next
        Catch ex As Exception
            ' Because the wrapper keeps the original as InnerException, the parse or lookup
            ' failure can still be inspected by the caller.
            Throw New Exception("DNCIS17 " + ex.Message, ex)
        End Try
        ' Reached only when every qualifying item 17 row was copied, or when none qualified.
        DNCIS17 = True
    End Function
End Class
End Namespace
