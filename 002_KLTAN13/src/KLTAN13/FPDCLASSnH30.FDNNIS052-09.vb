' Fills the shared in-memory table 別表NS from rows of the work buffer SRTWK, then saves that table
' to the database table 別表N年. Each of the three fill routines scans SRTWK and keeps a row only if
' it meets four tests: an N-type report class, its own code in column 5, a True result from
' DSPFLG, and a column 29 date inside the given start/end range. Each kept row's amounts are
' written as zero-padded text into fixed columns of the 別表NS row that HYOU_SEARCH_FPD2 returns.
' FDNNIS09 then walks 別表NS from the top until it reaches an empty NENDO. For each row it issues an
' UPDATE keyed on NENDO, TCD, HCD and 区分, and an INSERT when the UPDATE reports no row. The fill
' routines must run before FDNNIS09 for their columns to reach the database.
Option Explicit On
Option Strict Off

Imports System.Data.Odbc
Imports System.IO     '     StreamWriter
Imports System.Runtime.InteropServices       '   DllImport
Imports System.Text.Encoding
Imports System.Math
Imports System.Web.HttpServerUtility
Namespace KLTAN13
Partial Public Class FPDCLASSnH30


    ''' <summary>
    ''' Copies four amounts from each qualifying SRTWK row into columns 130 to 133 of a 別表NS row,
    ''' which FDNNIS09 later saves as N_61A to N_64A. Both parameters must be text that Date.Parse
    ''' accepts under the current culture, and they bound the date range inclusively at day
    ''' precision.
    ''' </summary>
    Public Function FDNNIS052(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Const rtn_name As String = "FDNNIS052"
        ' Only rows whose column 5 holds exactly "05" are taken; this is a plain string match, so
        ' "5" or " 05" does not qualify.
        Dim spcode As String = "05"
        ' Reassigned on every qualifying row before any write, so its zero start value is never
        ' used as a target row.
        Dim ix As Integer = 0
        ' Column names handed to HYOU_SEARCH_FPD2 with each lookup; all three fill routines here
        ' pass the same list.
        Dim key() As String = {"NENDO", "TUKI", "TCD", "HCD", "区分"}

        ' Presetting False has no effect the caller can see: the Catch always rethrows, so the
        ' function either returns True or raises an exception.
        FDNNIS052 = False
        ' The first value that fails to parse ends the whole pass at that row; 別表NS rows already
        ' written in this call keep their new values.
        Try
            '初期処理
            '【処理】
            For gh As Integer = 0 To inBufCnt1
                ' The loop bound is inclusive, so inBufCnt1 must be the last valid row index of
                ' SRTWK, not its row count.
                Select Case SRTWK(gh, 4)                                          '← 帳票区分でのスイッチング
                    ' "N " carries a trailing space and is matched exactly, so a bare "N" is a
                    ' different value and falls through with no action.
                    Case "N ", "N2", "N3", "N4", "N5"
                        If spcode = SRTWK(gh, 5) Then
                            ' Rows rejected by DSPFLG are skipped before any date parsing, so
                            ' their column 29 need not hold a valid date.
                            If DSPFLG(SRTWK, gh) Then
                                ' Both sides are reduced to yyyyMMdd text, so string comparison
                                ' follows calendar order and any time of day is dropped. For
                                ' example, a row dated 2024/03/31 gives "20240331", which sorts
                                ' below a start of "20240401", so the row is skipped; a row dated
                                ' on the end date itself is kept. Or does not short-circuit, so
                                ' all three Date.Parse calls run and any unparseable value throws.
                                If Not (Date.Parse(SRTWK(gh, 29)).ToString("yyyyMMdd") < Date.Parse(g開始年度).ToString("yyyyMMdd") Or Date.Parse(SRTWK(gh, 29)).ToString("yyyyMMdd") > Date.Parse(g終了年度).ToString("yyyyMMdd")) Then
                                    ' The returned index picks the 別表NS row filled below. Each
                                    ' amount goes through Long.Parse and the custom format
                                    ' "000000000000", giving at least 12 digits: "1234" becomes
                                    ' "000000001234", -5 becomes "-000000000005", and longer
                                    ' values are kept whole. Empty or decimal text makes
                                    ' Long.Parse throw. Cells are assigned, not added to, so when
                                    ' two qualifying rows reach the same ix, the later row's
                                    ' values win.
                                    ix = HYOU_SEARCH_FPD2("SRTWK", gh, "別表NS", key)
                                    別表NS(ix, 130) = Long.Parse(SRTWK(gh, 13)).ToString("000000000000")                                        'N_61A
                                    別表NS(ix, 131) = Long.Parse(SRTWK(gh, 14)).ToString("000000000000")                                        'N_62A
                                    別表NS(ix, 132) = Long.Parse(SRTWK(gh, 15)).ToString("000000000000")                                        'N_63A
                                    別表NS(ix, 133) = Long.Parse(SRTWK(gh, 16)).ToString("000000000000")                                        'N_64A
                                End If
                            End If
                        End If
                End Select
            Next gh
        Catch oExcept As Exception
            ' The original exception is kept as InnerException, and its message is prefixed with
            ' the routine name so a caller can tell which routine failed.
            Throw New Exception(rtn_name & " " & oExcept.Message, oExcept)
        End Try
        '終了処理
        FDNNIS052 = True
    End Function

    ''' <summary>
    ''' For code "07", copies nine amounts. SRTWK columns 13 to 16 go to 別表NS columns 118 to 121,
    ''' saved as N_91A to N_94A. Columns 23 to 27 go to columns 134 to 138, saved as N_101A to
    ''' N_105A. Row selection and number formatting are the same as in FDNNIS052.
    ''' </summary>
    Public Function FDNNIS075(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Const rtn_name As String = "FDNNIS075"
        ' Only rows whose column 5 is exactly "07" are copied by this routine.
        Dim spcode As String = "07"
        Dim ix As Integer = 0
        Dim key() As String = {"NENDO", "TUKI", "TCD", "HCD", "区分"}

        FDNNIS075 = False
        Try
            '初期処理
            '【処理】
            For gh As Integer = 0 To inBufCnt1
                Select Case SRTWK(gh, 4)                                          '← 帳票区分でのスイッチング
                    Case "N ", "N2", "N3", "N4", "N5"
                        If spcode = SRTWK(gh, 5) Then
                            If DSPFLG(SRTWK, gh) Then
                                ' If the end date falls before the start date, no row can pass
                                ' this test and 別表NS is left unchanged.
                                If Not (Date.Parse(SRTWK(gh, 29)).ToString("yyyyMMdd") < Date.Parse(g開始年度).ToString("yyyyMMdd") Or Date.Parse(SRTWK(gh, 29)).ToString("yyyyMMdd") > Date.Parse(g終了年度).ToString("yyyyMMdd")) Then
                                    ' The columns assigned here do not overlap those written by
                                    ' FDNNIS052 or FDNNIS084, so the three routines do not
                                    ' overwrite one another's values whatever order they run in.
                                    ' All nine source columns must hold integer text for a
                                    ' qualifying row, or Long.Parse throws.
                                    ix = HYOU_SEARCH_FPD2("SRTWK", gh, "別表NS", key)
                                    別表NS(ix, 118) = Long.Parse(SRTWK(gh, 13)).ToString("000000000000")                                        'N_91A
                                    別表NS(ix, 119) = Long.Parse(SRTWK(gh, 14)).ToString("000000000000")                                        'N_92A
                                    別表NS(ix, 120) = Long.Parse(SRTWK(gh, 15)).ToString("000000000000")                                        'N_93A
                                    別表NS(ix, 121) = Long.Parse(SRTWK(gh, 16)).ToString("000000000000")                                        'N_94A
                                    別表NS(ix, 134) = Long.Parse(SRTWK(gh, 23)).ToString("000000000000")                                        'N_101A
                                    別表NS(ix, 135) = Long.Parse(SRTWK(gh, 24)).ToString("000000000000")                                        'N_102A
                                    別表NS(ix, 136) = Long.Parse(SRTWK(gh, 25)).ToString("000000000000")                                        'N_103A
                                    別表NS(ix, 137) = Long.Parse(SRTWK(gh, 26)).ToString("000000000000")                                        'N_104A
                                    別表NS(ix, 138) = Long.Parse(SRTWK(gh, 27)).ToString("000000000000")                                        'N_105A
                                End If
                            End If
                        End If
                End Select
            Next gh
        Catch oExcept As Exception
            Throw New Exception(rtn_name & " " & oExcept.Message, oExcept)
        End Try
        '終了処理
        FDNNIS075 = True
    End Function

    ''' <summary>
    ''' For code "08", copies only SRTWK columns 13 and 14 into 別表NS columns 139 and 140, which
    ''' FDNNIS09 saves as N_106A and N_107A. Source columns 15 and 16 are not read here.
    ''' </summary>
    Public Function FDNNIS084(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Const rtn_name As String = "FDNNIS084"
        Dim spcode As String = "08"
        Dim ix As Integer = 0
        Dim key() As String = {"NENDO", "TUKI", "TCD", "HCD", "区分"}

        FDNNIS084 = False
        Try
            '初期処理
            '【処理】
            For gh As Integer = 0 To inBufCnt1
                Select Case SRTWK(gh, 4)                                          '← 帳票区分でのスイッチング
                    Case "N ", "N2", "N3", "N4", "N5"
                        If spcode = SRTWK(gh, 5) Then
                            If DSPFLG(SRTWK, gh) Then
                                If Not (Date.Parse(SRTWK(gh, 29)).ToString("yyyyMMdd") < Date.Parse(g開始年度).ToString("yyyyMMdd") Or Date.Parse(SRTWK(gh, 29)).ToString("yyyyMMdd") > Date.Parse(g終了年度).ToString("yyyyMMdd")) Then
                                    ' Only columns 13 and 14 are parsed in this routine, so only
                                    ' those two must hold integer text for a qualifying row.
                                    ix = HYOU_SEARCH_FPD2("SRTWK", gh, "別表NS", key)
                                    別表NS(ix, 139) = Long.Parse(SRTWK(gh, 13)).ToString("000000000000")                                        'N_106A
                                    別表NS(ix, 140) = Long.Parse(SRTWK(gh, 14)).ToString("000000000000")                                        'N_107A
                                End If
                            End If
                        End If
                End Select
            Next gh
        Catch oExcept As Exception
            Throw New Exception(rtn_name & " " & oExcept.Message, oExcept)
        End Try
        '終了処理
        FDNNIS084 = True
    End Function

    ''' <summary>
    ''' Saves each filled 別表NS row to 別表N年, regardless of which fill routine touched it. Values are
    ''' spliced into the SQL text as literals, so numeric cells must already hold text the database
    ''' reads as a number. Text cells are quoted with embedded quotes doubled.
    ''' </summary>
    Public Function FDNNIS09() As Boolean
        Const rtn_name As String = "FDNNIS09"
        ' Holds one SQL statement at a time; it is cleared before each UPDATE and again before the
        ' fallback INSERT.
        Dim wrk_str As String = ""
        ' Used only to supply the four-digit year inside CHKKEY.
        Dim wrk_date As Date
        ' wrk_tcd and wrk_hcd are zero-padded forms of TCD and HCD used only inside CHKKEY; the
        ' SET, VALUES and WHERE parts use the raw cell text.
        Dim wrk_tcd As String
        Dim wrk_hcd As String

        FDNNIS09 = False

        Try
            wrk_str = ""
            ' GetLength(0) is the row count of the first dimension, so the loop can cover every
            ' row, but it normally ends earlier at the first blank NENDO.
            For gh As Integer = 0 To 別表NS.GetLength(0) - 1
                ' No row after the first one whose column 0 is empty is saved. An element that
                ' was never assigned is Nothing, which also equals "" in VB and stops the loop.
                If 別表NS(gh, 0) = "" Then Exit For
                ' With Option Strict Off, the text converts to a Date implicitly. A NENDO that
                ' will not convert raises an exception that ends the save, and earlier rows stay
                ' written.
                wrk_date = 別表NS(gh, 0)
                ' Integer.Parse followed by "00" pads TCD to at least two digits, so "5" gives
                ' "05"; a value of 100 or more stays longer and lengthens CHKKEY.
                wrk_tcd = Integer.Parse(別表NS(gh, 2)).ToString("00")
                ' HCD is padded to at least three digits, so "12" gives "012".
                wrk_hcd = Integer.Parse(別表NS(gh, 3)).ToString("000")

                wrk_str = ""
                wrk_str = wrk_str & "UPDATE 別表N年"
                wrk_str = wrk_str & "   SET "
                ' NENDO and TUKI are sent as quoted text, but a value that trims to blank or to
                ' "0" becomes SQL null instead; a TUKI of " 0 ", for example, is sent as null.
                wrk_str = wrk_str & "NENDO = " & If(別表NS(gh, 0).Trim = "" Or 別表NS(gh, 0).Trim = "0", "null", "'" & 別表NS(gh, 0) & "'")
                wrk_str = wrk_str & ",TUKI = " & If(別表NS(gh, 1).Trim = "" Or 別表NS(gh, 1).Trim = "0", "null", "'" & 別表NS(gh, 1) & "'")
                ' TCD, HCD, DIV and 区分 are written unquoted, exactly as stored.
                wrk_str = wrk_str & ",TCD = " & 別表NS(gh, 2)
                wrk_str = wrk_str & ",HCD = " & 別表NS(gh, 3)
                wrk_str = wrk_str & ",DIV = " & 別表NS(gh, 4)
                wrk_str = wrk_str & ",区分 = " & 別表NS(gh, 5)
                ' Built from the year, six zeros, two-digit TCD, three-digit HCD and two zeros.
                ' With NENDO 2024/04/01, TCD 5 and HCD 12, the result is '20240000000501200', 17
                ' characters.
                wrk_str = wrk_str & ",CHKKEY =  '" & wrk_date.ToString("yyyy") & "000000" & wrk_tcd & wrk_hcd & "00'"
                ' In this block N_k reads 別表NS column k+6, taken in groups of four (8–11, 18–21
                ' and so on up to 88–91). For example, N_42 reads column 48. The columns between
                ' the groups are not saved by this routine.
                wrk_str = wrk_str & ",N_2 = " & 別表NS(gh, 8)
                wrk_str = wrk_str & ",N_3 = " & 別表NS(gh, 9)
                wrk_str = wrk_str & ",N_4 = " & 別表NS(gh, 10)
                wrk_str = wrk_str & ",N_5 = " & 別表NS(gh, 11)
                wrk_str = wrk_str & ",N_12 = " & 別表NS(gh, 18)
                wrk_str = wrk_str & ",N_13 = " & 別表NS(gh, 19)
                wrk_str = wrk_str & ",N_14 = " & 別表NS(gh, 20)
                wrk_str = wrk_str & ",N_15 = " & 別表NS(gh, 21)
                wrk_str = wrk_str & ",N_22 = " & 別表NS(gh, 28)
                wrk_str = wrk_str & ",N_23 = " & 別表NS(gh, 29)
                wrk_str = wrk_str & ",N_24 = " & 別表NS(gh, 30)
                wrk_str = wrk_str & ",N_25 = " & 別表NS(gh, 31)
                wrk_str = wrk_str & ",N_32 = " & 別表NS(gh, 38)
                wrk_str = wrk_str & ",N_33 = " & 別表NS(gh, 39)
                wrk_str = wrk_str & ",N_34 = " & 別表NS(gh, 40)
                wrk_str = wrk_str & ",N_35 = " & 別表NS(gh, 41)
                wrk_str = wrk_str & ",N_42 = " & 別表NS(gh, 48)
                wrk_str = wrk_str & ",N_43 = " & 別表NS(gh, 49)
                wrk_str = wrk_str & ",N_44 = " & 別表NS(gh, 50)
                wrk_str = wrk_str & ",N_45 = " & 別表NS(gh, 51)
                wrk_str = wrk_str & ",N_52 = " & 別表NS(gh, 58)
                wrk_str = wrk_str & ",N_53 = " & 別表NS(gh, 59)
                wrk_str = wrk_str & ",N_54 = " & 別表NS(gh, 60)
                wrk_str = wrk_str & ",N_55 = " & 別表NS(gh, 61)
                wrk_str = wrk_str & ",N_62 = " & 別表NS(gh, 68)
                wrk_str = wrk_str & ",N_63 = " & 別表NS(gh, 69)
                wrk_str = wrk_str & ",N_64 = " & 別表NS(gh, 70)
                wrk_str = wrk_str & ",N_65 = " & 別表NS(gh, 71)
                wrk_str = wrk_str & ",N_82 = " & 別表NS(gh, 88)
                wrk_str = wrk_str & ",N_83 = " & 別表NS(gh, 89)
                wrk_str = wrk_str & ",N_84 = " & 別表NS(gh, 90)
                wrk_str = wrk_str & ",N_85 = " & 別表NS(gh, 91)
                ' Each single quote in the text is doubled, so a value such as it's is sent as
                ' 'it''s' and does not end the literal early; N_901 to N_903 below are handled the
                ' same way.
                wrk_str = wrk_str & ",N_200 =  '" & Replace(別表NS(gh, 106), "'", "''") & "'"
                ' N_102 to N_116 read 別表NS columns 108 to 117 in order without gaps.
                wrk_str = wrk_str & ",N_102 = " & 別表NS(gh, 108)
                wrk_str = wrk_str & ",N_103 = " & 別表NS(gh, 109)
                wrk_str = wrk_str & ",N_104 = " & 別表NS(gh, 110)
                wrk_str = wrk_str & ",N_105 = " & 別表NS(gh, 111)
                wrk_str = wrk_str & ",N_111 = " & 別表NS(gh, 112)
                wrk_str = wrk_str & ",N_112 = " & 別表NS(gh, 113)
                wrk_str = wrk_str & ",N_113 = " & 別表NS(gh, 114)
                wrk_str = wrk_str & ",N_114 = " & 別表NS(gh, 115)
                wrk_str = wrk_str & ",N_115 = " & 別表NS(gh, 116)
                wrk_str = wrk_str & ",N_116 = " & 別表NS(gh, 117)
                ' The A columns read cells that are filled elsewhere. N_41A to N_48A come from
                ' columns 122 to 129, which none of the three fill routines here writes. N_61A to
                ' N_64A come from FDNNIS052, N_91A to N_94A and N_101A to N_105A from FDNNIS075,
                ' and N_106A to N_107A from FDNNIS084.
                wrk_str = wrk_str & ",N_41A = " & 別表NS(gh, 122)
                wrk_str = wrk_str & ",N_42A = " & 別表NS(gh, 123)
                wrk_str = wrk_str & ",N_43A = " & 別表NS(gh, 124)
                wrk_str = wrk_str & ",N_44A = " & 別表NS(gh, 125)
                wrk_str = wrk_str & ",N_45A = " & 別表NS(gh, 126)
                wrk_str = wrk_str & ",N_46A = " & 別表NS(gh, 127)
                wrk_str = wrk_str & ",N_47A = " & 別表NS(gh, 128)
                wrk_str = wrk_str & ",N_48A = " & 別表NS(gh, 129)
                wrk_str = wrk_str & ",N_61A = " & 別表NS(gh, 130)
                wrk_str = wrk_str & ",N_62A = " & 別表NS(gh, 131)
                wrk_str = wrk_str & ",N_63A = " & 別表NS(gh, 132)
                wrk_str = wrk_str & ",N_64A = " & 別表NS(gh, 133)
                ' N_91A to N_94A come after N_64A even though they read the lower columns 118 to
                ' 121. The INSERT lists them in the same position, and the two statements must
                ' stay in step.
                wrk_str = wrk_str & ",N_91A = " & 別表NS(gh, 118)
                wrk_str = wrk_str & ",N_92A = " & 別表NS(gh, 119)
                wrk_str = wrk_str & ",N_93A = " & 別表NS(gh, 120)
                wrk_str = wrk_str & ",N_94A = " & 別表NS(gh, 121)
                wrk_str = wrk_str & ",N_101A = " & 別表NS(gh, 134)
                wrk_str = wrk_str & ",N_102A = " & 別表NS(gh, 135)
                wrk_str = wrk_str & ",N_103A = " & 別表NS(gh, 136)
                wrk_str = wrk_str & ",N_104A = " & 別表NS(gh, 137)
                wrk_str = wrk_str & ",N_105A = " & 別表NS(gh, 138)
                wrk_str = wrk_str & ",N_106A = " & 別表NS(gh, 139)
                wrk_str = wrk_str & ",N_107A = " & 別表NS(gh, 140)
                wrk_str = wrk_str & ",N_901 =  '" & Replace(別表NS(gh, 142), "'", "''") & "'"
                wrk_str = wrk_str & ",N_902 =  '" & Replace(別表NS(gh, 143), "'", "''") & "'"
                wrk_str = wrk_str & ",N_903 =  '" & Replace(別表NS(gh, 144), "'", "''") & "'"
                ' SEL reads column 145; column 141 is never saved.
                wrk_str = wrk_str & ",SEL = " & 別表NS(gh, 145)
                ' N_1 through N_900 below are forced to 0 on every save, so an UPDATE overwrites
                ' whatever 別表N年 held in them.
                wrk_str = wrk_str & ",N_1  = 0"
                wrk_str = wrk_str & ",N_6  = 0"
                wrk_str = wrk_str & ",N_7  = 0"
                wrk_str = wrk_str & ",N_8  = 0"
                wrk_str = wrk_str & ",N_9  = 0"
                wrk_str = wrk_str & ",N_10 = 0"
                wrk_str = wrk_str & ",N_11 = 0"
                wrk_str = wrk_str & ",N_16 = 0"
                wrk_str = wrk_str & ",N_17 = 0"
                wrk_str = wrk_str & ",N_18 = 0"
                wrk_str = wrk_str & ",N_19 = 0"
                wrk_str = wrk_str & ",N_20 = 0"
                wrk_str = wrk_str & ",N_21 = 0"
                wrk_str = wrk_str & ",N_26 = 0"
                wrk_str = wrk_str & ",N_27 = 0"
                wrk_str = wrk_str & ",N_28 = 0"
                wrk_str = wrk_str & ",N_29 = 0"
                wrk_str = wrk_str & ",N_30 = 0"
                wrk_str = wrk_str & ",N_31 = 0"
                wrk_str = wrk_str & ",N_36 = 0"
                wrk_str = wrk_str & ",N_37 = 0"
                wrk_str = wrk_str & ",N_38 = 0"
                wrk_str = wrk_str & ",N_39 = 0"
                wrk_str = wrk_str & ",N_40 = 0"
                wrk_str = wrk_str & ",N_41 = 0"
                wrk_str = wrk_str & ",N_46 = 0"
                wrk_str = wrk_str & ",N_47 = 0"
                wrk_str = wrk_str & ",N_48 = 0"
                wrk_str = wrk_str & ",N_49 = 0"
                wrk_str = wrk_str & ",N_50 = 0"
                wrk_str = wrk_str & ",N_51 = 0"
                wrk_str = wrk_str & ",N_56 = 0"
                wrk_str = wrk_str & ",N_57 = 0"
                wrk_str = wrk_str & ",N_58 = 0"
                wrk_str = wrk_str & ",N_59 = 0"
                wrk_str = wrk_str & ",N_60 = 0"
                wrk_str = wrk_str & ",N_61 = 0"
                wrk_str = wrk_str & ",N_66 = 0"
                wrk_str = wrk_str & ",N_67 = 0"
                wrk_str = wrk_str & ",N_68 = 0"
                wrk_str = wrk_str & ",N_69 = 0"
                wrk_str = wrk_str & ",N_70 = 0"
                wrk_str = wrk_str & ",N_71 = 0"
                wrk_str = wrk_str & ",N_72 = 0"
                wrk_str = wrk_str & ",N_73 = 0"
                wrk_str = wrk_str & ",N_74 = 0"
                wrk_str = wrk_str & ",N_75 = 0"
                wrk_str = wrk_str & ",N_76 = 0"
                wrk_str = wrk_str & ",N_77 = 0"
                wrk_str = wrk_str & ",N_78 = 0"
                wrk_str = wrk_str & ",N_79 = 0"
                wrk_str = wrk_str & ",N_80 = 0"
                wrk_str = wrk_str & ",N_81 = 0"
                wrk_str = wrk_str & ",N_86 = 0"
                wrk_str = wrk_str & ",N_87 = 0"
                wrk_str = wrk_str & ",N_88 = 0"
                wrk_str = wrk_str & ",N_89 = 0"
                wrk_str = wrk_str & ",N_90 = 0"
                wrk_str = wrk_str & ",N_91 = 0"
                wrk_str = wrk_str & ",N_92 = 0"
                wrk_str = wrk_str & ",N_93 = 0"
                wrk_str = wrk_str & ",N_94 = 0"
                wrk_str = wrk_str & ",N_95 = 0"
                wrk_str = wrk_str & ",N_96 = 0"
                wrk_str = wrk_str & ",N_97 = 0"
                wrk_str = wrk_str & ",N_98 = 0"
                wrk_str = wrk_str & ",N_99 = 0"
                wrk_str = wrk_str & ",N_100 = 0"
                wrk_str = wrk_str & ",N_900 = 0"
                ' Rows are matched on NENDO, TCD, HCD and 区分 only. TUKI and DIV are overwritten
                ' rather than matched, and every existing row that shares the four keys receives
                ' the same values.
                wrk_str = wrk_str & " WHERE NENDO = '" & 別表NS(gh, 0) & "'"
                wrk_str = wrk_str & "   AND TCD = " & 別表NS(gh, 2)
                wrk_str = wrk_str & "   AND HCD = " & 別表NS(gh, 3)
                wrk_str = wrk_str & "   AND 区分 = " & 別表NS(gh, 5)
                ' A result of zero or below from ExecuteSql5 is taken to mean no existing row was
                ' changed, which leads to the INSERT.
                If db.ExecuteSql5(wrk_str, -1) <= 0 Then
                    ' Builds the INSERT with its columns in the same order as the SET list above,
                    ' so both paths store the same cells under the same names.
                    wrk_str = ""
                    wrk_str = wrk_str & "Insert Into 別表N年"
                    wrk_str = wrk_str & "  ("
                    wrk_str = wrk_str & "NENDO"
                    wrk_str = wrk_str & ",TUKI"
                    wrk_str = wrk_str & ",TCD"
                    wrk_str = wrk_str & ",HCD"
                    wrk_str = wrk_str & ",DIV"
                    wrk_str = wrk_str & ",区分"
                    wrk_str = wrk_str & ",CHKKEY"
                    wrk_str = wrk_str & ",N_2"
                    wrk_str = wrk_str & ",N_3"
                    wrk_str = wrk_str & ",N_4"
                    wrk_str = wrk_str & ",N_5"
                    wrk_str = wrk_str & ",N_12"
                    wrk_str = wrk_str & ",N_13"
                    wrk_str = wrk_str & ",N_14"
                    wrk_str = wrk_str & ",N_15"
                    wrk_str = wrk_str & ",N_22"
                    wrk_str = wrk_str & ",N_23"
                    wrk_str = wrk_str & ",N_24"
                    wrk_str = wrk_str & ",N_25"
                    wrk_str = wrk_str & ",N_32"
                    wrk_str = wrk_str & ",N_33"
                    wrk_str = wrk_str & ",N_34"
                    wrk_str = wrk_str & ",N_35"
                    wrk_str = wrk_str & ",N_42"
                    wrk_str = wrk_str & ",N_43"
                    wrk_str = wrk_str & ",N_44"
                    wrk_str = wrk_str & ",N_45"
                    wrk_str = wrk_str & ",N_52"
                    wrk_str = wrk_str & ",N_53"
                    wrk_str = wrk_str & ",N_54"
                    wrk_str = wrk_str & ",N_55"
                    wrk_str = wrk_str & ",N_62"
                    wrk_str = wrk_str & ",N_63"
                    wrk_str = wrk_str & ",N_64"
                    wrk_str = wrk_str & ",N_65"
                    wrk_str = wrk_str & ",N_82"
                    wrk_str = wrk_str & ",N_83"
                    wrk_str = wrk_str & ",N_84"
                    wrk_str = wrk_str & ",N_85"
                    wrk_str = wrk_str & ",N_200"
                    wrk_str = wrk_str & ",N_102"
                    wrk_str = wrk_str & ",N_103"
                    wrk_str = wrk_str & ",N_104"
                    wrk_str = wrk_str & ",N_105"
                    wrk_str = wrk_str & ",N_111"
                    wrk_str = wrk_str & ",N_112"
                    wrk_str = wrk_str & ",N_113"
                    wrk_str = wrk_str & ",N_114"
                    wrk_str = wrk_str & ",N_115"
                    wrk_str = wrk_str & ",N_116"
                    wrk_str = wrk_str & ",N_41A"
                    wrk_str = wrk_str & ",N_42A"
                    wrk_str = wrk_str & ",N_43A"
                    wrk_str = wrk_str & ",N_44A"
                    wrk_str = wrk_str & ",N_45A"
                    wrk_str = wrk_str & ",N_46A"
                    wrk_str = wrk_str & ",N_47A"
                    wrk_str = wrk_str & ",N_48A"
                    wrk_str = wrk_str & ",N_61A"
                    wrk_str = wrk_str & ",N_62A"
                    wrk_str = wrk_str & ",N_63A"
                    wrk_str = wrk_str & ",N_64A"
                    wrk_str = wrk_str & ",N_91A"
                    wrk_str = wrk_str & ",N_92A"
                    wrk_str = wrk_str & ",N_93A"
                    wrk_str = wrk_str & ",N_94A"
                    wrk_str = wrk_str & ",N_101A"
                    wrk_str = wrk_str & ",N_102A"
                    wrk_str = wrk_str & ",N_103A"
                    wrk_str = wrk_str & ",N_104A"
                    wrk_str = wrk_str & ",N_105A"
                    wrk_str = wrk_str & ",N_106A"
                    wrk_str = wrk_str & ",N_107A"
                    wrk_str = wrk_str & ",N_901"
                    wrk_str = wrk_str & ",N_902"
                    wrk_str = wrk_str & ",N_903"
                    wrk_str = wrk_str & ",SEL"
                    wrk_str = wrk_str & ",N_1"
                    wrk_str = wrk_str & ",N_6"
                    wrk_str = wrk_str & ",N_7"
                    wrk_str = wrk_str & ",N_8"
                    wrk_str = wrk_str & ",N_9"
                    wrk_str = wrk_str & ",N_10"
                    wrk_str = wrk_str & ",N_11"
                    wrk_str = wrk_str & ",N_16"
                    wrk_str = wrk_str & ",N_17"
                    wrk_str = wrk_str & ",N_18"
                    wrk_str = wrk_str & ",N_19"
                    wrk_str = wrk_str & ",N_20"
                    wrk_str = wrk_str & ",N_21"
                    wrk_str = wrk_str & ",N_26"
                    wrk_str = wrk_str & ",N_27"
                    wrk_str = wrk_str & ",N_28"
                    wrk_str = wrk_str & ",N_29"
                    wrk_str = wrk_str & ",N_30"
                    wrk_str = wrk_str & ",N_31"
                    wrk_str = wrk_str & ",N_36"
                    wrk_str = wrk_str & ",N_37"
                    wrk_str = wrk_str & ",N_38"
                    wrk_str = wrk_str & ",N_39"
                    wrk_str = wrk_str & ",N_40"
                    wrk_str = wrk_str & ",N_41"
                    wrk_str = wrk_str & ",N_46"
                    wrk_str = wrk_str & ",N_47"
                    wrk_str = wrk_str & ",N_48"
                    wrk_str = wrk_str & ",N_49"
                    wrk_str = wrk_str & ",N_50"
                    wrk_str = wrk_str & ",N_51"
                    wrk_str = wrk_str & ",N_56"
                    wrk_str = wrk_str & ",N_57"
                    wrk_str = wrk_str & ",N_58"
                    wrk_str = wrk_str & ",N_59"
                    wrk_str = wrk_str & ",N_60"
                    wrk_str = wrk_str & ",N_61"
                    wrk_str = wrk_str & ",N_66"
                    wrk_str = wrk_str & ",N_67"
                    wrk_str = wrk_str & ",N_68"
                    wrk_str = wrk_str & ",N_69"
                    wrk_str = wrk_str & ",N_70"
                    wrk_str = wrk_str & ",N_71"
                    wrk_str = wrk_str & ",N_72"
                    wrk_str = wrk_str & ",N_73"
                    wrk_str = wrk_str & ",N_74"
                    wrk_str = wrk_str & ",N_75"
                    wrk_str = wrk_str & ",N_76"
                    wrk_str = wrk_str & ",N_77"
                    wrk_str = wrk_str & ",N_78"
                    wrk_str = wrk_str & ",N_79"
                    wrk_str = wrk_str & ",N_80"
                    wrk_str = wrk_str & ",N_81"
                    wrk_str = wrk_str & ",N_86"
                    wrk_str = wrk_str & ",N_87"
                    wrk_str = wrk_str & ",N_88"
                    wrk_str = wrk_str & ",N_89"
                    wrk_str = wrk_str & ",N_90"
                    wrk_str = wrk_str & ",N_91"
                    wrk_str = wrk_str & ",N_92"
                    wrk_str = wrk_str & ",N_93"
                    wrk_str = wrk_str & ",N_94"
                    wrk_str = wrk_str & ",N_95"
                    wrk_str = wrk_str & ",N_96"
                    wrk_str = wrk_str & ",N_97"
                    wrk_str = wrk_str & ",N_98"
                    wrk_str = wrk_str & ",N_99"
                    wrk_str = wrk_str & ",N_100"
                    wrk_str = wrk_str & ",N_900"
                    ' Values must line up with the column list one for one: the seven key columns,
                    ' the saved 別表NS cells, SEL, then one zero for each column from N_1 through
                    ' N_900.
                    wrk_str = wrk_str & ") Values  ("
                    wrk_str = wrk_str & If(別表NS(gh, 0).Trim = "" Or 別表NS(gh, 0).Trim = "0", "null", "'" & 別表NS(gh, 0) & "'")
                    wrk_str = wrk_str & "," & If(別表NS(gh, 1).Trim = "" Or 別表NS(gh, 1).Trim = "0", "null", "'" & 別表NS(gh, 1) & "'")
                    wrk_str = wrk_str & "," & 別表NS(gh, 2)
                    wrk_str = wrk_str & "," & 別表NS(gh, 3)
                    wrk_str = wrk_str & "," & 別表NS(gh, 4)
                    wrk_str = wrk_str & "," & 別表NS(gh, 5)
                    ' CHKKEY is built exactly as in the UPDATE, so a row gets the same key
                    ' whichever path saves it.
                    wrk_str = wrk_str & ", '" & wrk_date.ToString("yyyy") & "000000" & wrk_tcd & wrk_hcd & "00'"
                    wrk_str = wrk_str & "," & 別表NS(gh, 8)
                    wrk_str = wrk_str & "," & 別表NS(gh, 9)
                    wrk_str = wrk_str & "," & 別表NS(gh, 10)
                    wrk_str = wrk_str & "," & 別表NS(gh, 11)
                    wrk_str = wrk_str & "," & 別表NS(gh, 18)
                    wrk_str = wrk_str & "," & 別表NS(gh, 19)
                    wrk_str = wrk_str & "," & 別表NS(gh, 20)
                    wrk_str = wrk_str & "," & 別表NS(gh, 21)
                    wrk_str = wrk_str & "," & 別表NS(gh, 28)
                    wrk_str = wrk_str & "," & 別表NS(gh, 29)
                    wrk_str = wrk_str & "," & 別表NS(gh, 30)
                    wrk_str = wrk_str & "," & 別表NS(gh, 31)
                    wrk_str = wrk_str & "," & 別表NS(gh, 38)
                    wrk_str = wrk_str & "," & 別表NS(gh, 39)
                    wrk_str = wrk_str & "," & 別表NS(gh, 40)
                    wrk_str = wrk_str & "," & 別表NS(gh, 41)
                    wrk_str = wrk_str & "," & 別表NS(gh, 48)
                    wrk_str = wrk_str & "," & 別表NS(gh, 49)
                    wrk_str = wrk_str & "," & 別表NS(gh, 50)
                    wrk_str = wrk_str & "," & 別表NS(gh, 51)
                    wrk_str = wrk_str & "," & 別表NS(gh, 58)
                    wrk_str = wrk_str & "," & 別表NS(gh, 59)
                    wrk_str = wrk_str & "," & 別表NS(gh, 60)
                    wrk_str = wrk_str & "," & 別表NS(gh, 61)
                    wrk_str = wrk_str & "," & 別表NS(gh, 68)
                    wrk_str = wrk_str & "," & 別表NS(gh, 69)
                    wrk_str = wrk_str & "," & 別表NS(gh, 70)
                    wrk_str = wrk_str & "," & 別表NS(gh, 71)
                    wrk_str = wrk_str & "," & 別表NS(gh, 88)
                    wrk_str = wrk_str & "," & 別表NS(gh, 89)
                    wrk_str = wrk_str & "," & 別表NS(gh, 90)
                    wrk_str = wrk_str & "," & 別表NS(gh, 91)
                    wrk_str = wrk_str & ", '" & Replace(別表NS(gh, 106), "'", "''") & "'"
                    wrk_str = wrk_str & "," & 別表NS(gh, 108)
                    wrk_str = wrk_str & "," & 別表NS(gh, 109)
                    wrk_str = wrk_str & "," & 別表NS(gh, 110)
                    wrk_str = wrk_str & "," & 別表NS(gh, 111)
                    wrk_str = wrk_str & "," & 別表NS(gh, 112)
                    wrk_str = wrk_str & "," & 別表NS(gh, 113)
                    wrk_str = wrk_str & "," & 別表NS(gh, 114)
                    wrk_str = wrk_str & "," & 別表NS(gh, 115)
                    wrk_str = wrk_str & "," & 別表NS(gh, 116)
                    wrk_str = wrk_str & "," & 別表NS(gh, 117)
                    wrk_str = wrk_str & "," & 別表NS(gh, 122)
                    wrk_str = wrk_str & "," & 別表NS(gh, 123)
                    wrk_str = wrk_str & "," & 別表NS(gh, 124)
                    wrk_str = wrk_str & "," & 別表NS(gh, 125)
                    wrk_str = wrk_str & "," & 別表NS(gh, 126)
                    wrk_str = wrk_str & "," & 別表NS(gh, 127)
                    wrk_str = wrk_str & "," & 別表NS(gh, 128)
                    wrk_str = wrk_str & "," & 別表NS(gh, 129)
                    wrk_str = wrk_str & "," & 別表NS(gh, 130)
                    wrk_str = wrk_str & "," & 別表NS(gh, 131)
                    wrk_str = wrk_str & "," & 別表NS(gh, 132)
                    wrk_str = wrk_str & "," & 別表NS(gh, 133)
                    wrk_str = wrk_str & "," & 別表NS(gh, 118)
                    wrk_str = wrk_str & "," & 別表NS(gh, 119)
                    wrk_str = wrk_str & "," & 別表NS(gh, 120)
                    wrk_str = wrk_str & "," & 別表NS(gh, 121)
                    wrk_str = wrk_str & "," & 別表NS(gh, 134)
                    wrk_str = wrk_str & "," & 別表NS(gh, 135)
                    wrk_str = wrk_str & "," & 別表NS(gh, 136)
                    wrk_str = wrk_str & "," & 別表NS(gh, 137)
                    wrk_str = wrk_str & "," & 別表NS(gh, 138)
                    wrk_str = wrk_str & "," & 別表NS(gh, 139)
                    wrk_str = wrk_str & "," & 別表NS(gh, 140)
                    wrk_str = wrk_str & ", '" & Replace(別表NS(gh, 142), "'", "''") & "'"
                    wrk_str = wrk_str & ", '" & Replace(別表NS(gh, 143), "'", "''") & "'"
                    wrk_str = wrk_str & ", '" & Replace(別表NS(gh, 144), "'", "''") & "'"
                    ' The 69 zeros that follow match the 69 columns from N_1 to N_900 in the list
                    ' above; adding or removing a column there needs a matching zero here.
                    wrk_str = wrk_str & "," & 別表NS(gh, 145)               'SEL
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ",0"
                    wrk_str = wrk_str & ")"
                    ' The INSERT's return value is discarded, so the loop moves on to the next row
                    ' whatever it reports.
                    db.ExecuteSql5(wrk_str, -1)

                End If
            Next
        Catch oExcept As Exception
            ' Wrapped with the routine name like the fill routines. Nothing in this routine undoes
            ' statements already run, so rows saved before the failing one remain in 別表N年.
            Throw New Exception(rtn_name & " " & oExcept.Message, oExcept)
        End Try
        '終了処理
        FDNNIS09 = True
    End Function
End Class
End Namespace
