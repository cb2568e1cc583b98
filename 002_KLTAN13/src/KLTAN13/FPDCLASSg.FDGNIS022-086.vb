' Copies amounts from the work table SRTWK into the output table 別表NS, with one Public function
' per section code. Each function walks SRTWK rows 0 through inBufCnt1 and keeps a row only when
' all of these hold: column 4 is one of five two-character codes, column 5 equals the function's
' section code, DSPFLG returns True, and the column-30 date falls in the caller's month range. For
' each kept row, HYOU_SEARCH_FPD2 yields a 別表NS row from five key column names, and fixed SRTWK
' columns are written into fixed 別表NS columns as 12-digit zero-padded text. SRTWK, inBufCnt1 and
' 別表NS are shared class state, so SRTWK must be filled before any of these run, and the results
' stay in 別表NS. FDGNIS085 and FDGNIS086 both select section "08" and write 別表NS columns 139 and
' 140 from the same source columns.
Option Strict Off
Imports System.Data.SqlClient

Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Handles section "02": each kept row copies SRTWK column 13 to 別表NS column 41, columns 14 to
    ''' 17 to 48 to 51, columns 18 to 21 to 108 to 111, columns 22 to 25 to 58 to 61, and columns 26
    ''' and 27 to 68 and 69.
    ''' </summary>
    Public Function FDGNIS022(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        '/* *************** */
        '/*   管理科目  */
        '/* *************** */

        '/* データチェック */
        Dim SENM As String = "02"
        Dim hynum As Integer = 0
        ' Five column names in the fixed order NENDO, TUKI, TCD, HCD, 区分 are handed to
        ' HYOU_SEARCH_FPD2 together with the row index; every function here builds this array
        ' identically.
        Dim KEYNMA(4) As String
        KEYNMA(0) = "NENDO"
        KEYNMA(1) = "TUKI"
        KEYNMA(2) = "TCD"
        KEYNMA(3) = "HCD"
        KEYNMA(4) = "区分"

        ' The False assigned here is never what callers receive: a completed scan reaches Return
        ' True, and every failure leaves through the Throw in the Catch block, so the result is
        ' True or an exception.
        FDGNIS022 = False
        Try

            ' inBufCnt1 is used as the last index, not as a count: with inBufCnt1 = 2, rows 0, 1
            ' and 2 are read, and with -1 the loop body never runs.
            For i As Integer = 0 To inBufCnt1
                ' Rows whose column 4 matches none of the listed codes fall through the Select
                ' without any write.
                Select Case SRTWK(i, 4)


                    ' The first code is "N" followed by a space, so matching is on exact
                    ' two-character text; a bare "N" or "N1" is not selected.
                    Case "N ", "N2", "N3", "N4", "N5"

                        ' AndAlso means DSPFLG is called only for rows already in this section,
                        ' and both conditions must hold before any date parsing happens.
                        If SENM = SRTWK(i, 5) AndAlso DSPFLG(SRTWK, i) Then

                            ' Both sides are "yyyyMM" strings compared as text, which Option
                            ' Strict Off allows. With six fixed-width digits, text order equals
                            ' month order; month 12 of one year sorts before month 01 of the next
                            ' because the year digits come first. Both bounds are inclusive and
                            ' the day is ignored. DateTime.Parse uses the current culture and
                            ' throws on text it cannot read, which lands in the Catch.
                            If System.DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM") < System.DateTime.Parse(g開始年月).ToString("yyyyMM") Or
                                System.DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM") > System.DateTime.Parse(g終了年月).ToString("yyyyMM") Then
                                ' Exit Select leaves only the Case body, so the loop moves to the
                                ' next row with nothing written for this one.
                                Exit Select
                            End If

                            ' The returned index is the 別表NS row for every write below. Values are
                            ' assigned, not added, so if two kept rows resolve to the same index,
                            ' the later row's amounts replace the earlier ones. Each value goes
                            ' through Long.Parse and the custom format "000000000000": 1234
                            ' becomes "000000001234", -1234 becomes "-000000001234", and a value
                            ' longer than twelve digits is written in full. Empty or non-numeric
                            ' text throws.
                            hynum = HYOU_SEARCH_FPD2("SRTWK", i, "別表NS", KEYNMA)

                            '前期残高 ｶﾝｼﾞｮｳｷﾏｴ
                            別表NS(hynum, 41) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")

                            '借方当期発生額 ｶﾘｶﾀﾄｳｷﾊｯｾｲｶﾞｸ 
                            別表NS(hynum, 48) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")

                            '貸方当期発生額
                            別表NS(hynum, 49) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")

                            '差引翌期繰越額
                            別表NS(hynum, 50) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")

                            '（増減事由） 
                            別表NS(hynum, 51) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")

                            '備考
                            別表NS(hynum, 108) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")
                            別表NS(hynum, 109) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")
                            別表NS(hynum, 110) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")
                            別表NS(hynum, 111) = Long.Parse(SRTWK(i, 21)).ToString("000000000000")

                            '（１）当期の損金経理をした納税充当金の額 
                            別表NS(hynum, 58) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")

                            '（２）前期の損金経理をした納税充当金の取崩し額 
                            別表NS(hynum, 59) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")

                            '（３）損金経理をした納税充当金（18）から
                            '（19）の額を減算した金額（（17）の金額）
                            別表NS(hynum, 60) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")

                            '（４）当期における納税充当金から支出した事業税等の金額 
                            別表NS(hynum, 61) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")

                            '（５）期中仮払い額 
                            別表NS(hynum, 68) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")

                            '（６）翌期の損金経理をした納税充当金の額 
                            別表NS(hynum, 69) = Long.Parse(SRTWK(i, 27)).ToString("000000000000")

                        End If
                End Select
            Next


        Catch ex As Exception
            ' The function name is prefixed to the message and the original exception is kept as
            ' InnerException. 別表NS cells written before the failure stay written, since nothing is
            ' undone.
            Throw New Exception(" FDGNIS022 " & ex.Message, ex)
        End Try
        Return True

    End Function


    ''' <summary>
    ''' Handles section "03" with the same row filter and key as FDGNIS022. It writes column 13 to
    ''' 70 and 14 to 71, then columns 19 to 22 to 88 to 91, and columns 23 to 27 to 122 to 126;
    ''' SRTWK columns 15 to 18 are never read.
    ''' </summary>
    Public Function FDGNIS033(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        '/* *************** */
        '/*  ８－２　報酬金  */
        '/* *************** */

        '/* データチェック */
        Dim SENM As String = "03"
        Dim hynum As Integer = 0
        Dim KEYNMA(4) As String
        KEYNMA(0) = "NENDO"
        KEYNMA(1) = "TUKI"
        KEYNMA(2) = "TCD"
        KEYNMA(3) = "HCD"
        KEYNMA(4) = "区分"

        FDGNIS033 = False
        Try

            For i As Integer = 0 To inBufCnt1
                Select Case SRTWK(i, 4)


                    Case "N ", "N2", "N3", "N4", "N5"
                        If SENM = SRTWK(i, 5) AndAlso DSPFLG(SRTWK, i) Then

                            ' This is the same inclusive month window as FDGNIS022; a row outside
                            ' it is skipped before HYOU_SEARCH_FPD2 is called, so no 別表NS row is
                            ' looked up for it.
                            If System.DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM") < System.DateTime.Parse(g開始年月).ToString("yyyyMM") Or
                                    System.DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM") > System.DateTime.Parse(g終了年月).ToString("yyyyMM") Then
                                Exit Select
                            End If

                            hynum = HYOU_SEARCH_FPD2("SRTWK", i, "別表NS", KEYNMA)

                            ' 損金経理 
                            '差引翌期繰越額
                            別表NS(hynum, 70) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")

                            '一般売上債権に係る当期末繰入貸倒引当金の額
                            別表NS(hynum, 71) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")

                            '前期末の一般売上債権に係る貸倒引当金の額
                            別表NS(hynum, 88) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")

                            '前期末の一般売上債権に係る貸倒引当金のうち（12）以外の金額に達するまでの金額
                            別表NS(hynum, 89) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")

                            '（15）のうち前期に（10）の金額としてに加算した金額
                            別表NS(hynum, 90) = Long.Parse(SRTWK(i, 21)).ToString("000000000000")

                            '（11）－（12）－（13）－（15）を減算した金額
                            別表NS(hynum, 91) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")

                            '前期末の一般売上債権以外に係る貸倒引当金の額
                            別表NS(hynum, 122) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")

                            '（17）のうち
                            '前期の貸倒れ等による損金経理をした貸倒引当金の取崩し額
                            別表NS(hynum, 123) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")

                            '（17）のうち前期確の（11）の金額としてに加算した金額
                            別表NS(hynum, 124) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")

                            '（14）－（17）－（18）を減算した金額
                            別表NS(hynum, 125) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")

                            '（10）－（11）を減算した金額
                            別表NS(hynum, 126) = Long.Parse(SRTWK(i, 27)).ToString("000000000000")


                        End If
                End Select
            Next

        Catch ex As Exception
            ' The " FDGNIS033 " prefix is what tells this loop's failures apart from those of the
            ' otherwise identical loops in this class.
            Throw New Exception(" FDGNIS033 " & ex.Message, ex)
        End Try
        Return True

    End Function


    ''' <summary>
    ''' Handles section "04": column 13 goes to 127, 14 to 128, 15 to 129, then columns 18 to 23 go
    ''' to 112 to 117, and columns 16 and 17 are unused. The targets are not in ascending order, so
    ''' each source and target pair has to be kept as written rather than shifted by a common
    ''' offset.
    ''' </summary>
    Public Function FDGNIS044(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        '/* *************** */
        '/* ８－３　返品調整引当金繰入 */
        '/* *************** */
        '/* データチェック */
        Dim SENM As String = "04"
        Dim hynum As Integer = 0
        Dim KEYNMA(4) As String
        KEYNMA(0) = "NENDO"
        KEYNMA(1) = "TUKI"
        KEYNMA(2) = "TCD"
        KEYNMA(3) = "HCD"
        KEYNMA(4) = "区分"

        FDGNIS044 = False
        Try

            For i As Integer = 0 To inBufCnt1
                Select Case SRTWK(i, 4)


                    Case "N ", "N2", "N3", "N4", "N5"
                        ' As in each function here, only the section code compared against column
                        ' 5 differs; the row-type codes, DSPFLG check and key names are the same.
                        If SENM = SRTWK(i, 5) AndAlso DSPFLG(SRTWK, i) Then

                            If System.DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM") < System.DateTime.Parse(g開始年月).ToString("yyyyMM") Or
                                System.DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM") > System.DateTime.Parse(g終了年月).ToString("yyyyMM") Then
                                Exit Select
                            End If

                            ' The row index found here serves all nine writes below, so every
                            ' amount from one SRTWK row lands in the same 別表NS row.
                            hynum = HYOU_SEARCH_FPD2("SRTWK", i, "別表NS", KEYNMA)

                            '9差引翌期繰越額
                            別表NS(hynum, 127) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")

                            '当期売上でその返品率から推計して
                            '利益に計上した金額（当期売上×返品率×売上総利益率）
                            別表NS(hynum, 128) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")

                            '当期売上でその売上割戻率から推計して
                            '利益に計上した金額（当期売上×返品率×売上総利益率）
                            別表NS(hynum, 129) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")

                            '期末帳簿価額
                            別表NS(hynum, 112) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")

                            '当期損金経理額（当期売上×返品率）
                            別表NS(hynum, 113) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")

                            '（6）のうち同額以下であった出荷分		
                            別表NS(hynum, 114) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")

                            '（12）－（13）を減算した金額		
                            別表NS(hynum, 115) = Long.Parse(SRTWK(i, 21)).ToString("000000000000")

                            '返品率から推計し益金に算入した金額×損金算入限度額割合		
                            別表NS(hynum, 116) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")

                            '売上割戻率から推計し益金に算入した金額×損金算入限度額割合		
                            別表NS(hynum, 117) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")


                        End If
                End Select
            Next

        Catch ex As Exception
            ' As in the other functions, a failure wraps the message with the function name and
            ' keeps the cause as InnerException.
            Throw New Exception(" FDGNIS044 " & ex.Message, ex)
        End Try
        Return True

    End Function


    ''' <summary>
    ''' Handles section "05", the shortest contiguous mapping: columns 13 to 16 go to 別表NS columns
    ''' 130 to 133 in order, so column 15, for example, goes to 132.
    ''' </summary>
    Public Function FDGNIS052(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        '/* *************** */
        '/* ８－４　返品調整引当金繰入 */
        '/* *************** */

        '/* データチェック */
        Dim SENM As String = "05"
        Dim hynum As Integer = 0
        Dim KEYNMA(4) As String
        KEYNMA(0) = "NENDO"
        KEYNMA(1) = "TUKI"
        KEYNMA(2) = "TCD"
        KEYNMA(3) = "HCD"
        KEYNMA(4) = "区分"

        FDGNIS052 = False
        Try

            For i As Integer = 0 To inBufCnt1
                Select Case SRTWK(i, 4)


                    Case "N ", "N2", "N3", "N4", "N5"
                        If SENM = SRTWK(i, 5) AndAlso DSPFLG(SRTWK, i) Then

                            If System.DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM") < System.DateTime.Parse(g開始年月).ToString("yyyyMM") Or
                                System.DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM") > System.DateTime.Parse(g終了年月).ToString("yyyyMM") Then
                                Exit Select
                            End If

                            ' Only four values are written; 別表NS columns outside 130 to 133 keep
                            ' whatever they held before this call.
                            hynum = HYOU_SEARCH_FPD2("SRTWK", i, "別表NS", KEYNMA)

                            '保証期間及び保証関係費を同じくする製品の種類ごとに
                            '区分した分類
                            別表NS(hynum, 130) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")

                            '製品保証費に充てるため、損金経理により
                            '引当金勘定に繰り入れた金額
                            別表NS(hynum, 131) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")

                            '引当金勘定から取り崩して損金経理に含めた金額
                            別表NS(hynum, 132) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")

                            '当期末繰入額（請求期間対応620）	
                            別表NS(hynum, 133) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")

                        End If
                End Select
            Next

        Catch ex As Exception
            Throw New Exception(" FDGNIS052 " & ex.Message, ex)
        End Try
        Return True

    End Function


    ''' <summary>
    ''' Handles section "07": columns 13 to 16 go to 118 to 121 and columns 23 to 27 go to 134 to
    ''' 138, while columns 17 to 22 are skipped.
    ''' </summary>
    Public Function FDGNIS073(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        '/* *************** */
        '/* ８－７　賞与引当金繰入 */
        '/* *************** */

        '/* データチェック */

        Dim SENM As String = "07"
        Dim hynum As Integer = 0
        Dim KEYNMA(4) As String
        KEYNMA(0) = "NENDO"
        KEYNMA(1) = "TUKI"
        KEYNMA(2) = "TCD"
        KEYNMA(3) = "HCD"
        KEYNMA(4) = "区分"

        FDGNIS073 = False
        Try

            For i As Integer = 0 To inBufCnt1
                Select Case SRTWK(i, 4)


                    Case "N ", "N2", "N3", "N4", "N5"
                        ' DSPFLG receives the whole SRTWK table plus the row index, and its
                        ' result, together with column 5 equal to "07", decides whether the row is
                        ' considered.
                        If SENM = SRTWK(i, 5) AndAlso DSPFLG(SRTWK, i) Then


                            If System.DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM") < System.DateTime.Parse(g開始年月).ToString("yyyyMM") Or
                                System.DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM") > System.DateTime.Parse(g終了年月).ToString("yyyyMM") Then
                                Exit Select
                            End If

                            ' Nine cells of the found row are overwritten; a malformed amount in
                            ' any of them throws partway, leaving the earlier cells of that row
                            ' already updated.
                            hynum = HYOU_SEARCH_FPD2("SRTWK", i, "別表NS", KEYNMA)

                            '賞与引当金
                            '前期分
                            別表NS(hynum, 118) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")
                            'うち当期にか支給されることが明らかなものの金額
                            別表NS(hynum, 119) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")
                            '差引計
                            別表NS(hynum, 120) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")
                            '当期分のうち損金経理により引当金勘定に繰り入れた金額
                            別表NS(hynum, 121) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")

                            '損金算入限度額
                            別表NS(hynum, 134) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")
                            '大２４条の２第１項の適用がある場合の特例分
                            別表NS(hynum, 135) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")
                            '計
                            別表NS(hynum, 136) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")
                            '超過額又は不足額
                            別表NS(hynum, 137) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")
                            '翌期に繰り越す額
                            別表NS(hynum, 138) = Long.Parse(SRTWK(i, 27)).ToString("000000000000")


                        End If
                End Select
            Next

        Catch ex As Exception
            Throw New Exception(" FDGNIS073 " & ex.Message, ex)
        End Try
        Return True

    End Function




    ''' <summary>
    ''' Selects section "08" and writes only columns 13 and 14 into 別表NS columns 139 and 140.
    ''' </summary>
    Public Function FDGNIS085(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        '/* ****************** */
        '/* ８－８　役員退職給与引当金繰入 */
        '/* ****************** */


        '/* データチェック */

        Dim SENM As String = "08"
        Dim hynum As Integer = 0
        Dim KEYNMA(4) As String
        KEYNMA(0) = "NENDO"
        KEYNMA(1) = "TUKI"
        KEYNMA(2) = "TCD"
        KEYNMA(3) = "HCD"
        KEYNMA(4) = "区分"

        FDGNIS085 = False
        Try

            For i As Integer = 0 To inBufCnt1
                Select Case SRTWK(i, 4)


                    Case "N ", "N2", "N3", "N4", "N5"
                        If SENM = SRTWK(i, 5) AndAlso DSPFLG(SRTWK, i) Then

                            If System.DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM") < System.DateTime.Parse(g開始年月).ToString("yyyyMM") Or
                                System.DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM") > System.DateTime.Parse(g終了年月).ToString("yyyyMM") Then
                                Exit Select
                            End If

                            ' FDGNIS086 copies the same two columns into the same targets under
                            ' the same filter, so if both run, these cells are written again by
                            ' whichever runs later.
                            hynum = HYOU_SEARCH_FPD2("SRTWK", i, "別表NS", KEYNMA)

                            '退任役員
                            '期首現在の役員退職給与引当金の額
                            別表NS(hynum, 139) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")
                            '当期の損金経理により引当金勘定に繰り入れた金額
                            別表NS(hynum, 140) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")

                        End If
                End Select
            Next

        Catch ex As Exception
            Throw New Exception(" FDGNIS085 " & ex.Message, ex)
        End Try
        Return True

    End Function


    ''' <summary>
    ''' Also selects section "08": it repeats FDGNIS085's copy of columns 13 and 14 to 139 and 140,
    ''' then copies columns 16 to 23 to 146 to 153, skipping column 15.
    ''' </summary>
    Public Function FDGNIS086(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        '/* ****************** */
        '/* ８－８　役員退職給与引当金繰入 */
        '/* ****************** */


        '/* データチェック */

        Dim SENM As String = "08"
        Dim hynum As Integer = 0
        Dim KEYNMA(4) As String
        KEYNMA(0) = "NENDO"
        KEYNMA(1) = "TUKI"
        KEYNMA(2) = "TCD"
        KEYNMA(3) = "HCD"
        KEYNMA(4) = "区分"

        FDGNIS086 = False
        Try

            For i As Integer = 0 To inBufCnt1
                Select Case SRTWK(i, 4)


                    Case "N ", "N2", "N3", "N4", "N5"
                        If SENM = SRTWK(i, 5) AndAlso DSPFLG(SRTWK, i) Then

                            ' The bounds g開始年月 and g終了年月 must be text DateTime.Parse accepts; only
                            ' their year and month enter the comparison, so a bound naming any day
                            ' of a month admits that whole month.
                            If System.DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM") < System.DateTime.Parse(g開始年月).ToString("yyyyMM") Or
                                System.DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM") > System.DateTime.Parse(g終了年月).ToString("yyyyMM") Then
                                Exit Select
                            End If

                            ' All ten writes below use this one row; source columns 16 to 23 map
                            ' one-to-one onto 146 to 153.
                            hynum = HYOU_SEARCH_FPD2("SRTWK", i, "別表NS", KEYNMA)

                            '退任役員
                            '期首現在の役員退職給与引当金の額
                            別表NS(hynum, 139) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")
                            '当期の損金経理により引当金勘定に繰り入れた金額
                            別表NS(hynum, 140) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")

                            '使用人							
                            '期首現在の役員退職給与引当金の額
                            別表NS(hynum, 146) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")
                            '当期の損金経理により引当金勘定に繰り入れた金額
                            別表NS(hynum, 147) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")
                            '計
                            別表NS(hynum, 148) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")
                            '法定組入れ額
                            別表NS(hynum, 149) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")
                            '適用年金資産額
                            別表NS(hynum, 150) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")
                            '計
                            別表NS(hynum, 151) = Long.Parse(SRTWK(i, 21)).ToString("000000000000")
                            '超過額又は不足額
                            別表NS(hynum, 152) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")
                            '翌期に繰り越す額
                            別表NS(hynum, 153) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")

                        End If
                End Select
            Next

        Catch ex As Exception
            ' The outer exception's message starts with this function's name, which separates its
            ' failures from those of FDGNIS085 even though both select the same section.
            Throw New Exception(" FDGNIS086 " & ex.Message, ex)
        End Try
        Return True

    End Function


End Class
End Namespace
