' Writes each filled row of the two-dimensional string array 別表MS into table 別表M年, one row at a
' time, by trying an UPDATE and falling back to an INSERT when the UPDATE reports no rows. Before
' building any SQL, FDNMIS09 runs every cell that is spliced unquoted into the statement through
' CheckNumber, so only numbers or the literal null reach those places. Quote wraps the text
' columns. Both statements are executed through db.ExecuteSql5, whose return value picks the
' branch. Any failure stops the whole pass and is rethrown with the method name prefixed.
Imports System.Data.Odbc
Imports System.Globalization
Imports System.Math

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Each array row needs at least 103 columns (0 to 102). Column 6 is never read: CHKKEY is
    ''' rebuilt from columns 0, 2 and 3 instead. Returns True whenever it finishes without throwing;
    ''' every error leaves as an exception, not as False.
    ''' </summary>
    Public Function FDNMIS09() As Boolean
        Dim rn As Boolean = False
        Dim sSql As String = ""
        Try
            ' Rows are visited in array order, and each row is committed by its own statement. If
            ' a later row throws, the rows already written stay in the table.
            For i As Integer = 0 To 別表MS.GetLength(0) - 1
                ' The first row with an empty year cell ends the pass, so rows after a gap are
                ' never written even if they hold data. An all-empty tail of the array is ignored
                ' this way.
                If 別表MS(i, 0) = "" Then Exit For

                ' CDate throws on text it cannot read as a date, so a bad year cell aborts the
                ' pass before any SQL is built for that row. Only the year part of wDate is used
                ' later, for CHKKEY.
                Dim wDate As DateTime = CDate(別表MS(i, 0))
                ' TCD and HCD must be whole numbers here, because Integer.Parse rejects "null" and
                ' decimals even though CheckNumber would accept them. They are padded to fixed
                ' widths of 2 and 3 digits so CHKKEY always has the same length; for example, "5"
                ' becomes "05" and "12" becomes "012".
                Dim w01 As String = Integer.Parse(別表MS(i, 2)).ToString("00")
                Dim w02 As String = Integer.Parse(別表MS(i, 3)).ToString("000")

                ' The checked set is 2 to 5 and 7 to 98, plus 102, which is exactly the set
                ' concatenated without quotes below. Columns 1 and 99 to 101 are excluded because
                ' they go through Quote, and column 6 is unused. An empty numeric cell fails here
                ' with a FormatException rather than producing broken SQL.
                For c As Integer = 2 To 102
                    If (c >= 2 AndAlso c <= 5) OrElse (c >= 7 AndAlso c <= 98) OrElse c = 102 Then
                        CheckNumber(別表MS(i, c))
                    End If
                Next

                sSql = ""
                sSql += "UPDATE 別表M年"
                sSql += "   Set "
                ' An empty or "0" year cell would be written as SQL null, otherwise the cell is
                ' quoted as text. The WHERE clause below always quotes the cell as it is, so the
                ' null branch does not affect which row is matched.
                sSql += "NENDO" & " = " & If(別表MS(i, 0).Trim = "" Or 別表MS(i, 0).Trim = "0", "null", Quote(別表MS(i, 0)))
                ' The month cell gets the same treatment: blank or "0" after trimming becomes
                ' null, any other text is stored quoted.
                sSql += ",TUKI" & " = " & If(別表MS(i, 1).Trim = "" Or 別表MS(i, 1).Trim = "0", "null", Quote(別表MS(i, 1)))
                ' These key and classification cells are inserted verbatim, untrimmed. The earlier
                ' CheckNumber call guarantees they are a number or the word null.
                sSql += ",TCD" & " = " & 別表MS(i, 2)
                sSql += ",HCD" & " = " & 別表MS(i, 3)
                sSql += ",DIV" & " = " & 別表MS(i, 4)
                sSql += ",区分" & " = " & 別表MS(i, 5)
                ' Year digits, then six zeros, then the two-digit TCD, the three-digit HCD and
                ' "00". A year Y with TCD "5" and HCD "12" gives Y & "000000" & "05" & "012" &
                ' "00", 17 characters for a four-digit year.
                sSql += ",CHKKEY" & " =  '" & wDate.ToString("yyyy") & "000000" & w01 & w02 & "00'"

                ' Array columns 7 to 52 map in order onto M_1 to M_46. Each value is the raw cell
                ' text, already checked as numeric or null.
                sSql += ",M_1" & " = " & 別表MS(i, 7)
                sSql += ",M_2" & " = " & 別表MS(i, 8)
                sSql += ",M_3" & " = " & 別表MS(i, 9)
                sSql += ",M_4" & " = " & 別表MS(i, 10)
                sSql += ",M_5" & " = " & 別表MS(i, 11)
                sSql += ",M_6" & " = " & 別表MS(i, 12)
                sSql += ",M_7" & " = " & 別表MS(i, 13)
                sSql += ",M_8" & " = " & 別表MS(i, 14)
                sSql += ",M_9" & " = " & 別表MS(i, 15)
                sSql += ",M_10" & " = " & 別表MS(i, 16)
                sSql += ",M_11" & " = " & 別表MS(i, 17)
                sSql += ",M_12" & " = " & 別表MS(i, 18)
                sSql += ",M_13" & " = " & 別表MS(i, 19)
                sSql += ",M_14" & " = " & 別表MS(i, 20)
                sSql += ",M_15" & " = " & 別表MS(i, 21)
                sSql += ",M_16" & " = " & 別表MS(i, 22)
                sSql += ",M_17" & " = " & 別表MS(i, 23)
                sSql += ",M_18" & " = " & 別表MS(i, 24)
                sSql += ",M_19" & " = " & 別表MS(i, 25)
                sSql += ",M_20" & " = " & 別表MS(i, 26)
                sSql += ",M_21" & " = " & 別表MS(i, 27)
                sSql += ",M_22" & " = " & 別表MS(i, 28)
                sSql += ",M_23" & " = " & 別表MS(i, 29)
                sSql += ",M_24" & " = " & 別表MS(i, 30)
                sSql += ",M_25" & " = " & 別表MS(i, 31)
                sSql += ",M_26" & " = " & 別表MS(i, 32)
                sSql += ",M_27" & " = " & 別表MS(i, 33)
                sSql += ",M_28" & " = " & 別表MS(i, 34)
                sSql += ",M_29" & " = " & 別表MS(i, 35)
                sSql += ",M_30" & " = " & 別表MS(i, 36)
                sSql += ",M_31" & " = " & 別表MS(i, 37)
                sSql += ",M_32" & " = " & 別表MS(i, 38)
                sSql += ",M_33" & " = " & 別表MS(i, 39)
                sSql += ",M_34" & " = " & 別表MS(i, 40)
                sSql += ",M_35" & " = " & 別表MS(i, 41)
                sSql += ",M_36" & " = " & 別表MS(i, 42)
                sSql += ",M_37" & " = " & 別表MS(i, 43)
                sSql += ",M_38" & " = " & 別表MS(i, 44)
                sSql += ",M_39" & " = " & 別表MS(i, 45)
                sSql += ",M_40" & " = " & 別表MS(i, 46)
                sSql += ",M_41" & " = " & 別表MS(i, 47)
                sSql += ",M_42" & " = " & 別表MS(i, 48)
                sSql += ",M_43" & " = " & 別表MS(i, 49)
                sSql += ",M_44" & " = " & 別表MS(i, 50)
                sSql += ",M_45" & " = " & 別表MS(i, 51)
                sSql += ",M_46" & " = " & 別表MS(i, 52)
                ' The column names jump from M_46 to M_61 here while the array index continues
                ' without a gap. Columns 53 to 98 map onto M_61 to M_106, so index = M number − 8
                ' in this range (M_61 ← 53).
                sSql += ",M_61" & " = " & 別表MS(i, 53)
                sSql += ",M_62" & " = " & 別表MS(i, 54)
                sSql += ",M_63" & " = " & 別表MS(i, 55)
                sSql += ",M_64" & " = " & 別表MS(i, 56)
                sSql += ",M_65" & " = " & 別表MS(i, 57)
                sSql += ",M_66" & " = " & 別表MS(i, 58)
                sSql += ",M_67" & " = " & 別表MS(i, 59)
                sSql += ",M_68" & " = " & 別表MS(i, 60)
                sSql += ",M_69" & " = " & 別表MS(i, 61)
                sSql += ",M_70" & " = " & 別表MS(i, 62)
                sSql += ",M_71" & " = " & 別表MS(i, 63)
                sSql += ",M_72" & " = " & 別表MS(i, 64)
                sSql += ",M_73" & " = " & 別表MS(i, 65)
                sSql += ",M_74" & " = " & 別表MS(i, 66)
                sSql += ",M_75" & " = " & 別表MS(i, 67)
                sSql += ",M_76" & " = " & 別表MS(i, 68)
                sSql += ",M_77" & " = " & 別表MS(i, 69)
                sSql += ",M_78" & " = " & 別表MS(i, 70)
                sSql += ",M_79" & " = " & 別表MS(i, 71)
                sSql += ",M_80" & " = " & 別表MS(i, 72)
                sSql += ",M_81" & " = " & 別表MS(i, 73)
                sSql += ",M_82" & " = " & 別表MS(i, 74)
                sSql += ",M_83" & " = " & 別表MS(i, 75)
                sSql += ",M_84" & " = " & 別表MS(i, 76)
                sSql += ",M_85" & " = " & 別表MS(i, 77)
                sSql += ",M_86" & " = " & 別表MS(i, 78)
                sSql += ",M_87" & " = " & 別表MS(i, 79)
                sSql += ",M_88" & " = " & 別表MS(i, 80)
                sSql += ",M_89" & " = " & 別表MS(i, 81)
                sSql += ",M_90" & " = " & 別表MS(i, 82)
                sSql += ",M_91" & " = " & 別表MS(i, 83)
                sSql += ",M_92" & " = " & 別表MS(i, 84)
                sSql += ",M_93" & " = " & 別表MS(i, 85)
                sSql += ",M_94" & " = " & 別表MS(i, 86)
                sSql += ",M_95" & " = " & 別表MS(i, 87)
                sSql += ",M_96" & " = " & 別表MS(i, 88)
                sSql += ",M_97" & " = " & 別表MS(i, 89)
                sSql += ",M_98" & " = " & 別表MS(i, 90)
                sSql += ",M_99" & " = " & 別表MS(i, 91)
                sSql += ",M_100" & " = " & 別表MS(i, 92)
                sSql += ",M_101" & " = " & 別表MS(i, 93)
                sSql += ",M_102" & " = " & 別表MS(i, 94)
                sSql += ",M_103" & " = " & 別表MS(i, 95)
                sSql += ",M_104" & " = " & 別表MS(i, 96)
                sSql += ",M_105" & " = " & 別表MS(i, 97)
                sSql += ",M_106" & " = " & 別表MS(i, 98)
                ' Only the three M_90x values are stored as text. Quote doubles embedded
                ' apostrophes, and a Nothing cell becomes an empty string rather than null.
                sSql += ",M_901" & " =  " & Quote(別表MS(i, 99))
                sSql += ",M_902" & " =  " & Quote(別表MS(i, 100))
                sSql += ",M_903" & " =  " & Quote(別表MS(i, 101))
                ' SEL is the last column in the numeric check, so "null" or any invariant-culture
                ' number is allowed.
                sSql += ",SEL" & " = " & 別表MS(i, 102)

                ' A row is matched on year, TCD, HCD and 区分; the month and DIV are not part of the
                ' match. Two array rows that share these four values therefore write to the same
                ' table row, and the later one wins.
                sSql += " WHERE NENDO = " & Quote(別表MS(i, 0))
                sSql += "   AND TCD = " & 別表MS(i, 2)
                sSql += "   AND HCD = " & 別表MS(i, 3)
                sSql += "   AND 区分 = " & 別表MS(i, 5)

                ' A result of zero or less is taken to mean no row matched, and only then is an
                ' INSERT built. The same values and the same CHKKEY are reused, so both branches
                ' leave the table row in the same state.
                If db.ExecuteSql5(sSql, -1) <= 0 Then
                    ' The UPDATE text is discarded; sSql is rebuilt from empty for the INSERT.
                    sSql = ""
                    sSql += "Insert Into 別表M年"
                    sSql += "  ("
                    sSql += "NENDO"
                    sSql += ",TUKI"
                    sSql += ",TCD"
                    sSql += ",HCD"
                    sSql += ",DIV"
                    sSql += ",区分"
                    sSql += ",CHKKEY"
                    sSql += ",M_1"
                    sSql += ",M_2"
                    sSql += ",M_3"
                    sSql += ",M_4"
                    sSql += ",M_5"
                    sSql += ",M_6"
                    sSql += ",M_7"
                    sSql += ",M_8"
                    sSql += ",M_9"
                    sSql += ",M_10"
                    sSql += ",M_11"
                    sSql += ",M_12"
                    sSql += ",M_13"
                    sSql += ",M_14"
                    sSql += ",M_15"
                    sSql += ",M_16"
                    sSql += ",M_17"
                    sSql += ",M_18"
                    sSql += ",M_19"
                    sSql += ",M_20"
                    sSql += ",M_21"
                    sSql += ",M_22"
                    sSql += ",M_23"
                    sSql += ",M_24"
                    sSql += ",M_25"
                    sSql += ",M_26"
                    sSql += ",M_27"
                    sSql += ",M_28"
                    sSql += ",M_29"
                    sSql += ",M_30"
                    sSql += ",M_31"
                    sSql += ",M_32"
                    sSql += ",M_33"
                    sSql += ",M_34"
                    sSql += ",M_35"
                    sSql += ",M_36"
                    sSql += ",M_37"
                    sSql += ",M_38"
                    sSql += ",M_39"
                    sSql += ",M_40"
                    sSql += ",M_41"
                    sSql += ",M_42"
                    sSql += ",M_43"
                    sSql += ",M_44"
                    sSql += ",M_45"
                    sSql += ",M_46"
                    sSql += ",M_61"
                    sSql += ",M_62"
                    sSql += ",M_63"
                    sSql += ",M_64"
                    sSql += ",M_65"
                    sSql += ",M_66"
                    sSql += ",M_67"
                    sSql += ",M_68"
                    sSql += ",M_69"
                    sSql += ",M_70"
                    sSql += ",M_71"
                    sSql += ",M_72"
                    sSql += ",M_73"
                    sSql += ",M_74"
                    sSql += ",M_75"
                    sSql += ",M_76"
                    sSql += ",M_77"
                    sSql += ",M_78"
                    sSql += ",M_79"
                    sSql += ",M_80"
                    sSql += ",M_81"
                    sSql += ",M_82"
                    sSql += ",M_83"
                    sSql += ",M_84"
                    sSql += ",M_85"
                    sSql += ",M_86"
                    sSql += ",M_87"
                    sSql += ",M_88"
                    sSql += ",M_89"
                    sSql += ",M_90"
                    sSql += ",M_91"
                    sSql += ",M_92"
                    sSql += ",M_93"
                    sSql += ",M_94"
                    sSql += ",M_95"
                    sSql += ",M_96"
                    sSql += ",M_97"
                    sSql += ",M_98"
                    sSql += ",M_99"
                    sSql += ",M_100"
                    sSql += ",M_101"
                    sSql += ",M_102"
                    sSql += ",M_103"
                    sSql += ",M_104"
                    sSql += ",M_105"
                    sSql += ",M_106"
                    sSql += ",M_901"
                    sSql += ",M_902"
                    sSql += ",M_903"
                    sSql += ",SEL"
                    sSql += ") Values  ("
                    ' The VALUES list repeats the SET expressions in the same order as the column
                    ' list above. Adding or moving a column means changing the UPDATE, the column
                    ' list and this list together.
                    sSql += If(別表MS(i, 0).Trim = "" Or 別表MS(i, 0).Trim = "0", "null", Quote(別表MS(i, 0)))
                    sSql += "," & If(別表MS(i, 1).Trim = "" Or 別表MS(i, 1).Trim = "0", "null", Quote(別表MS(i, 1)))
                    sSql += "," & 別表MS(i, 2)
                    sSql += "," & 別表MS(i, 3)
                    sSql += "," & 別表MS(i, 4)
                    sSql += "," & 別表MS(i, 5)
                    ' Same CHKKEY formula as in the UPDATE, built from the already padded w01 and
                    ' w02.
                    sSql += ", '" & wDate.ToString("yyyy") & "000000" & w01 & w02 & "00'"
                    sSql += "," & 別表MS(i, 7)
                    sSql += "," & 別表MS(i, 8)
                    sSql += "," & 別表MS(i, 9)
                    sSql += "," & 別表MS(i, 10)
                    sSql += "," & 別表MS(i, 11)
                    sSql += "," & 別表MS(i, 12)
                    sSql += "," & 別表MS(i, 13)
                    sSql += "," & 別表MS(i, 14)
                    sSql += "," & 別表MS(i, 15)
                    sSql += "," & 別表MS(i, 16)
                    sSql += "," & 別表MS(i, 17)
                    sSql += "," & 別表MS(i, 18)
                    sSql += "," & 別表MS(i, 19)
                    sSql += "," & 別表MS(i, 20)
                    sSql += "," & 別表MS(i, 21)
                    sSql += "," & 別表MS(i, 22)
                    sSql += "," & 別表MS(i, 23)
                    sSql += "," & 別表MS(i, 24)
                    sSql += "," & 別表MS(i, 25)
                    sSql += "," & 別表MS(i, 26)
                    sSql += "," & 別表MS(i, 27)
                    sSql += "," & 別表MS(i, 28)
                    sSql += "," & 別表MS(i, 29)
                    sSql += "," & 別表MS(i, 30)
                    sSql += "," & 別表MS(i, 31)
                    sSql += "," & 別表MS(i, 32)
                    sSql += "," & 別表MS(i, 33)
                    sSql += "," & 別表MS(i, 34)
                    sSql += "," & 別表MS(i, 35)
                    sSql += "," & 別表MS(i, 36)
                    sSql += "," & 別表MS(i, 37)
                    sSql += "," & 別表MS(i, 38)
                    sSql += "," & 別表MS(i, 39)
                    sSql += "," & 別表MS(i, 40)
                    sSql += "," & 別表MS(i, 41)
                    sSql += "," & 別表MS(i, 42)
                    sSql += "," & 別表MS(i, 43)
                    sSql += "," & 別表MS(i, 44)
                    sSql += "," & 別表MS(i, 45)
                    sSql += "," & 別表MS(i, 46)
                    sSql += "," & 別表MS(i, 47)
                    sSql += "," & 別表MS(i, 48)
                    sSql += "," & 別表MS(i, 49)
                    sSql += "," & 別表MS(i, 50)
                    sSql += "," & 別表MS(i, 51)
                    sSql += "," & 別表MS(i, 52)
                    sSql += "," & 別表MS(i, 53)
                    sSql += "," & 別表MS(i, 54)
                    sSql += "," & 別表MS(i, 55)
                    sSql += "," & 別表MS(i, 56)
                    sSql += "," & 別表MS(i, 57)
                    sSql += "," & 別表MS(i, 58)
                    sSql += "," & 別表MS(i, 59)
                    sSql += "," & 別表MS(i, 60)
                    sSql += "," & 別表MS(i, 61)
                    sSql += "," & 別表MS(i, 62)
                    sSql += "," & 別表MS(i, 63)
                    sSql += "," & 別表MS(i, 64)
                    sSql += "," & 別表MS(i, 65)
                    sSql += "," & 別表MS(i, 66)
                    sSql += "," & 別表MS(i, 67)
                    sSql += "," & 別表MS(i, 68)
                    sSql += "," & 別表MS(i, 69)
                    sSql += "," & 別表MS(i, 70)
                    sSql += "," & 別表MS(i, 71)
                    sSql += "," & 別表MS(i, 72)
                    sSql += "," & 別表MS(i, 73)
                    sSql += "," & 別表MS(i, 74)
                    sSql += "," & 別表MS(i, 75)
                    sSql += "," & 別表MS(i, 76)
                    sSql += "," & 別表MS(i, 77)
                    sSql += "," & 別表MS(i, 78)
                    sSql += "," & 別表MS(i, 79)
                    sSql += "," & 別表MS(i, 80)
                    sSql += "," & 別表MS(i, 81)
                    sSql += "," & 別表MS(i, 82)
                    sSql += "," & 別表MS(i, 83)
                    sSql += "," & 別表MS(i, 84)
                    sSql += "," & 別表MS(i, 85)
                    sSql += "," & 別表MS(i, 86)
                    sSql += "," & 別表MS(i, 87)
                    sSql += "," & 別表MS(i, 88)
                    sSql += "," & 別表MS(i, 89)
                    sSql += "," & 別表MS(i, 90)
                    sSql += "," & 別表MS(i, 91)
                    sSql += "," & 別表MS(i, 92)
                    sSql += "," & 別表MS(i, 93)
                    sSql += "," & 別表MS(i, 94)
                    sSql += "," & 別表MS(i, 95)
                    sSql += "," & 別表MS(i, 96)
                    sSql += "," & 別表MS(i, 97)
                    sSql += "," & 別表MS(i, 98)
                    ' Text columns for M_901 to M_903, quoted exactly as in the UPDATE branch.
                    sSql += ", " & Quote(別表MS(i, 99))
                    sSql += ", " & Quote(別表MS(i, 100))
                    sSql += ", " & Quote(別表MS(i, 101))
                    sSql += "," & 別表MS(i, 102)
                    sSql += ")"

                    ' The INSERT's result is ignored. A failure surfaces only if ExecuteSql5
                    ' throws, in which case the catch below rewraps it.
                    db.ExecuteSql5(sSql, -1)
                End If

            Next
        Catch ex As Exception
            ' The message gets the method name as a prefix, and the original exception is kept as
            ' InnerException. This covers parse failures from CDate, Integer.Parse and CheckNumber
            ' as well as database errors.
            Throw New Exception("FDNMIS09 " & ex.Message, ex)
        End Try
        rn = True
        Return rn
    End Function

    ''' <summary>
    ''' Produces a SQL string literal. Each apostrophe is doubled and the result is wrapped in
    ''' apostrophes: a'b becomes 'a''b', and Nothing becomes ''.
    ''' </summary>
    Private Shared Function Quote(ByVal s As String) As String
        Return "'" & If(s, "").Replace("'", "''") & "'"
    End Function

    ''' <summary>
    ''' Accepts the literal word null in any letter case, or a number readable with
    ''' invariant-culture float rules: a sign, a decimal point and an exponent such as 1.5E3 are
    ''' allowed, but thousands separators such as 1,000 are not. Anything else throws.
    ''' </summary>
    Private Shared Sub CheckNumber(ByVal s As String)
        ' Nothing is treated as an empty string, and an empty string then fails the parse, so a
        ' missing numeric cell is rejected.
        Dim t As String = If(s, "").Trim()
        Dim d As Decimal
        ' "null" passes so that the word can be spliced into the SQL as a real NULL value.
        If String.Equals(t, "null", StringComparison.OrdinalIgnoreCase) Then Return
        ' The parsed value in d is discarded, since only whether parsing succeeds matters. The
        ' exception message carries the untrimmed original text so the bad cell can be identified.
        If Not Decimal.TryParse(t, NumberStyles.Float, CultureInfo.InvariantCulture, d) Then
            Throw New FormatException("数値ではありません: " & s)
        End If
    End Sub

End Class
End Namespace
