Option Strict Off
Imports System.Web

Namespace KLTAN13
Partial Public Class FPDCLASSg

    '
    '
    ' 別表U作成 
    '    内　容： 交通費の整理
    ' 
    Public Function FDGUIS08( _
                                ByVal g開始年月 As String, _
                                ByVal g終了年月 As String _
                                ) As Boolean                                '1.　交通費等の整理

        ' The False assignment is never what a caller receives: the body either reaches the True
        ' assignment at the end or leaves through the rethrow in the Catch, so a failure shows up
        ' as an exception, not as a False result.
        FDGUIS08 = False

        ' RowCnt1 walks the rows of the shared two-dimensional work array SRTWK. The other locals
        ' hold the two filter values and the key column names handed to the row lookup.
        Dim RowCnt1 As Integer
        Dim wk As String = ""
        Dim wkCode As String = ""
        ' Receives, for each accepted work row, the 別表US row index returned by HYOU_SEARCH_FPD2.
        ' The initial 0 is always overwritten before it is used as an index.
        Dim ROW_SEARCH As Integer
        ' Five slots, indexes 0 to 4, because VB array bounds are inclusive.
        Dim Retsu(4) As String

        '変数初期化
        wk = "U "
        ' Together with wk, which is "U " with its trailing space, this value is compared for
        ' exact string equality with SRTWK columns 4 and 5. A column 4 value of "U" without the
        ' space, or a code of "8" instead of "08", does not match, and that work row is skipped.
        wkCode = "08"                                               '不足金
        ROW_SEARCH = 0
        ' These key column names go to HYOU_SEARCH_FPD2. They are the same five columns (NENDO,
        ' TUKI, TCD, HCD, 区分) that FDGUIS11 and FDGUIS111 use as the WHERE key when they write
        ' 別表US rows back to the table.
        Retsu(0) = "NENDO"
        Retsu(1) = "TUKI"
        Retsu(2) = "TCD"
        Retsu(3) = "HCD"
        ' 区分 sits at index 4 here, while in 別表US it is column 5 and DIV is column 4. DIV is left
        ' out of this key list, just as it is left out of the WHERE clause of the later upserts.
        Retsu(4) = "区分"

        ' Any exception raised in the loop ends the method through the Catch below. Examples are a
        ' date text that DateTime.Parse rejects, a column 18 value that Long.Parse rejects, or an
        ' index outside either array.
        Try

            ' The upper bound is inclusive, so inBufCnt1 must be the last valid row index of
            ' SRTWK, not its row count. Each work row that matches wk and wkCode, is accepted by
            ' DSPFLG and falls inside the month range overwrites column 65 of the 別表US row the
            ' lookup returns. If two accepted work rows resolve to the same 別表US index, the later
            ' row's value replaces the earlier one.
            For RowCnt1 = 0 To inBufCnt1

                ' ワーク内で該当データ検索
                If SRTWK(RowCnt1, 4) = wk AndAlso SRTWK(RowCnt1, 5) = wkCode Then

                    ' DSPFLG receives the whole work array and the current index; only rows it
                    ' returns True for reach the month test. That test parses SRTWK column 30 and
                    ' both parameters as dates and reduces each to a yyyyMM string. Six-digit
                    ' strings of digits order like numbers, so both end months are inclusive. With
                    ' a start in 2023-04 and an end in 2023-06, a row dated 2023-06-15 gives
                    ' "202306" and is kept, while "202307" is dropped. A kept row's column 18 is
                    ' stored as twelve zero-padded digits, so "1500" becomes "000000001500".
                    If DSPFLG(SRTWK, RowCnt1) Then
                        '開始月と終了月に囲まれた範囲内か

                        If (DateTime.Parse(SRTWK(RowCnt1, 30)).ToString("yyyyMM") < DateTime.Parse(g開始年月).ToString("yyyyMM")) Or _
                           (DateTime.Parse(SRTWK(RowCnt1, 30)).ToString("yyyyMM") > DateTime.Parse(g終了年月).ToString("yyyyMM")) Then
                            ' 開始月と終了月に囲まれた範囲外データは作成対象外
                        Else
                            ' 開始月と終了月に囲まれた範囲内データは作成対象
                            ROW_SEARCH = HYOU_SEARCH_FPD2("SRTWK", RowCnt1, "別表US", Retsu)
                            別表US(ROW_SEARCH, 65) = Long.Parse(SRTWK(RowCnt1, 18)).ToString("000000000000")                                           '③差引金額小計

                        End If

                    End If

                End If

            Next

        Catch ex As Exception
            ' The original exception is kept as InnerException, and its message is prefixed with "
            ' FDGUIS08 " so callers can see which step failed. Values already written into 別表US
            ' for earlier rows stay in the array; nothing here resets them.
            Throw New Exception(" FDGUIS08 " + ex.Message, ex)

        End Try

        ' Reached only when every work row up to inBufCnt1 was examined without an exception. That
        ' includes the case where no row matched the filters at all, in which 別表US is left
        ' unchanged.
        FDGUIS08 = True

    End Function

    '
    ' 別表U作成 
    '    内　容： 別表U挿入 
    ' 
    Public Function FDGUIS11() As Boolean

        ' As in FDGUIS08, False is only the starting value; any failure leaves through the rethrow
        ' instead of returning it.
        FDGUIS11 = False

        ' The statement text is rebuilt from scratch for every 別表US row. It is first built as an
        ' UPDATE and, only when that matches nothing, as an INSERT.
        Dim strSQL As String
        Dim CNT1 As Integer
        ' Used only to derive the U_900 value, in both the UPDATE and the INSERT.
        Dim H_EarthDay As DateTime
        Dim RetCnt As Integer

        Try
            ' Rows are processed from index 0 up to the first row whose NENDO cell (column 0)
            ' equals "", which ends the loop. VB string comparison treats Nothing as equal to "",
            ' so an unset cell also stops it. Rows after that first empty one are never written,
            ' even if they are filled. For example, with rows 0 and 1 filled, row 2 empty and row
            ' 3 filled, only two upserts run.
            strSQL = ""
            '件数(別表U)
            For CNT1 = 0 To 別表US.GetLength(0) - 1

                ' 件数(MAX)
                If 別表US(CNT1, 0) = "" Then Exit For
                ' Column 1, the TUKI text, is converted to DateTime implicitly, which Option
                ' Strict Off permits. Text that cannot convert raises an exception that ends the
                ' whole method through the Catch, and later rows are then not processed.
                H_EarthDay = 別表US(CNT1, 1)

                ' The SET list covers every stored column, including the five key columns it also
                ' filters on. For a matching table row those keys are therefore rewritten with the
                ' values they already hold, and DIV is overwritten with column 4.
                strSQL = ""
                strSQL += "UPDATE 別表U"
                strSQL += "   SET "
                strSQL += "NENDO = "
                ' NENDO and TUKI are the only cells with a null rule. A value that is blank or "0"
                ' after trimming becomes SQL null. Any other value is wrapped in single quotes
                ' exactly as stored, untrimmed, so "2023" is written as '2023'.
                If 別表US(CNT1, 0).Trim() = "" Or 別表US(CNT1, 0).Trim() = "0" Then
                    strSQL += "null"
                Else
                    strSQL += "'" & 別表US(CNT1, 0) & "'" ' NENDO,
                End If
                strSQL += ",TUKI = "
                If 別表US(CNT1, 1).Trim() = "" Or 別表US(CNT1, 1).Trim() = "0" Then
                    strSQL += "null"
                Else
                    strSQL += "'" & 別表US(CNT1, 1) & "'" ' TUKI,
                End If
                ' Numeric columns are appended without quotes. Every such 別表US cell must therefore
                ' already hold text that reads as a SQL literal, such as 0 or 1500.
                strSQL += ",TCD = " & 別表US(CNT1, 2)
                strSQL += ",HCD = " & 別表US(CNT1, 3)
                ' DIV takes column 4 and 区分 takes column 5, which is the one-position shift
                ' relative to the Retsu key list in FDGUIS08.
                strSQL += ",DIV = " & 別表US(CNT1, 4)
                strSQL += ",区分 = " & 別表US(CNT1, 5)                                                ' 区分,
                ' CHKKEY is quoted as text, as are U_901 to U_903 further down; the other non-key
                ' columns are appended bare.
                strSQL += ",CHKKEY =  '" & 別表US(CNT1, 6) & "'"                                                ' CHKKEY,
                ' From U_1 on, the SET entries map 別表US columns 7 to 58 in order onto 52 U_
                ' columns whose numbers are not consecutive. The column index, not the U_ number,
                ' is what has to line up with the INSERT values list below.
                strSQL += ",U_1 = " & 別表US(CNT1, 7)                                                ' U_1,
                strSQL += ",U_2 = " & 別表US(CNT1, 8)                                                ' U_2,
                strSQL += ",U_3 = " & 別表US(CNT1, 9)                                                ' U_3,
                strSQL += ",U_4 = " & 別表US(CNT1, 10)                                                ' U_4,
                strSQL += ",U_5 = " & 別表US(CNT1, 11)                                                ' U_5,
                strSQL += ",U_21 = " & 別表US(CNT1, 12)                                                ' U_21,
                strSQL += ",U_26 = " & 別表US(CNT1, 13)                                                ' U_26,
                strSQL += ",U_27 = " & 別表US(CNT1, 14)                                                ' U_27,
                strSQL += ",U_28 = " & 別表US(CNT1, 15)                                                ' U_28,
                strSQL += ",U_29 = " & 別表US(CNT1, 16)                                                ' U_29,
                strSQL += ",U_30 = " & 別表US(CNT1, 17)                                                ' U_30,
                strSQL += ",U_31 = " & 別表US(CNT1, 18)                                                ' U_31,
                strSQL += ",U_32 = " & 別表US(CNT1, 19)                                                ' U_32,
                strSQL += ",U_33 = " & 別表US(CNT1, 20)                                                ' U_33,
                strSQL += ",U_34 = " & 別表US(CNT1, 21)                                                ' U_34,
                strSQL += ",U_35 = " & 別表US(CNT1, 22)                                                ' U_35,
                strSQL += ",U_36 = " & 別表US(CNT1, 23)                                                ' U_36,
                strSQL += ",U_37 = " & 別表US(CNT1, 24)                                                ' U_37,
                strSQL += ",U_38 = " & 別表US(CNT1, 25)                                                ' U_38,
                strSQL += ",U_39 = " & 別表US(CNT1, 26)                                                ' U_39,
                strSQL += ",U_40 = " & 別表US(CNT1, 27)                                                ' U_40,
                strSQL += ",U_41 = " & 別表US(CNT1, 28)                                                ' U_41,
                strSQL += ",U_42 = " & 別表US(CNT1, 29)                                                ' U_42,
                strSQL += ",U_43 = " & 別表US(CNT1, 30)                                                ' U_43,
                strSQL += ",U_44 = " & 別表US(CNT1, 31)                                                ' U_44,
                strSQL += ",U_45 = " & 別表US(CNT1, 32)                                                ' U_45,
                strSQL += ",U_46 = " & 別表US(CNT1, 33)                                                ' U_46,
                strSQL += ",U_47 = " & 別表US(CNT1, 34)                                                ' U_47,
                strSQL += ",U_48 = " & 別表US(CNT1, 35)                                                ' U_48,
                strSQL += ",U_49 = " & 別表US(CNT1, 36)                                                ' U_49,
                strSQL += ",U_50 = " & 別表US(CNT1, 37)                                                ' U_50,
                strSQL += ",U_51 = " & 別表US(CNT1, 38)                                                ' U_51,
                ' The U_ numbers jump here from U_51 to U_55, but the 別表US index simply continues
                ' from 38 to 39.
                strSQL += ",U_55 = " & 別表US(CNT1, 39)                                                ' U_55,
                strSQL += ",U_56 = " & 別表US(CNT1, 40)                                                ' U_56,
                strSQL += ",U_60 = " & 別表US(CNT1, 41)                                                ' U_60,
                strSQL += ",U_61 = " & 別表US(CNT1, 42)                                                ' U_61,
                strSQL += ",U_66 = " & 別表US(CNT1, 43)                                                ' U_66,
                strSQL += ",U_71 = " & 別表US(CNT1, 44)                                                ' U_71,
                strSQL += ",U_72 = " & 別表US(CNT1, 45)                                                ' U_72,
                strSQL += ",U_73 = " & 別表US(CNT1, 46)                                                ' U_73,
                strSQL += ",U_74 = " & 別表US(CNT1, 47)                                                ' U_74,
                strSQL += ",U_75 = " & 別表US(CNT1, 48)                                                ' U_75,
                strSQL += ",U_81 = " & 別表US(CNT1, 49)                                                ' U_81,
                strSQL += ",U_82 = " & 別表US(CNT1, 50)                                                ' U_82,
                strSQL += ",U_83 = " & 別表US(CNT1, 51)                                                ' U_83,
                strSQL += ",U_84 = " & 別表US(CNT1, 52)                                                ' U_84,
                strSQL += ",U_85 = " & 別表US(CNT1, 53)                                                ' U_85,
                strSQL += ",U_91 = " & 別表US(CNT1, 54)                                                ' U_91,
                strSQL += ",U_92 = " & 別表US(CNT1, 55)                                                ' U_92,
                strSQL += ",U_93 = " & 別表US(CNT1, 56)                                                ' U_93,
                strSQL += ",U_94 = " & 別表US(CNT1, 57)                                                ' U_94,
                strSQL += ",U_95 = " & 別表US(CNT1, 58)                                                ' U_95,
                ' U_900 is not taken from a 別表US cell. It comes from H_EarthDay passed through
                ' HIdukeWA with -2 and "M"; whatever that returns must parse as a date. Only its
                ' month is kept, as two digits, and it is appended unquoted, so a parsed date in
                ' March yields 03.
                strSQL += ",U_900 = " & DateTime.Parse(HIdukeWA(H_EarthDay, -2, "M")).ToString("MM")     ' U_900,
                ' Columns 60, 61 and 62 feed U_901 to U_903 as quoted text.
                strSQL += ",U_901 =  '" & 別表US(CNT1, 60) & "'"                                                ' U_901,
                strSQL += ",U_902 =  '" & 別表US(CNT1, 61) & "'"                                                ' U_902,
                strSQL += ",U_903 =  '" & 別表US(CNT1, 62) & "'"                                                ' U_903,
                ' SEL, from column 63, is the last SET entry. The WHERE text that follows starts
                ' with a space, so the two pieces do not run together.
                strSQL += ",SEL = " & 別表US(CNT1, 63)                                                ' SEL,

                ' The key is NENDO, TUKI, TCD, HCD and 区分, the same five names FDGUIS08 passes to
                ' HYOU_SEARCH_FPD2. Unlike the SET list, NENDO and TUKI are always quoted here.
                ' DIV is not part of the key, so two 別表US rows that differ only in DIV target the
                ' same table row, and the later one's values remain.
                strSQL += " WHERE NENDO = '" & 別表US(CNT1, 0) & "'"                                   ' NENDO
                strSQL += "   AND TUKI = '" & 別表US(CNT1, 1) & "'"                                   ' TUKI
                strSQL += "   AND TCD = " & 別表US(CNT1, 2)                                   ' TCD
                strSQL += "   AND HCD = " & 別表US(CNT1, 3)                                   ' HCD
                strSQL += "   AND 区分 = " & 別表US(CNT1, 5)                                   ' 区分

                ' The return value is treated as the number of rows affected. Zero or less means
                ' no row carried this key, and only then is an INSERT built. When the UPDATE
                ' matched, the INSERT is skipped, so each 別表US row results in exactly one update
                ' or one insert.
                If db.ExecuteSql5(strSQL) <= 0 Then                                         ' SQL処理実行（UP/IN/DL)

                    strSQL = ""
                    ' The column list must stay in the same order as the VALUES list built after
                    ' it. It holds 64 columns, NENDO through SEL. Adding a column means adding it
                    ' at the same position here, in the VALUES list and in the SET list above.
                    strSQL += "Insert Into 別表U"
                    strSQL += "  ("
                    strSQL += "NENDO"                                            ' NENDO,
                    strSQL += ",TUKI"                                            ' TUKI,
                    strSQL += ",TCD"                                            ' TCD,
                    strSQL += ",HCD"                                            ' HCD,
                    strSQL += ",DIV"
                    strSQL += ",区分"                                            ' 区分,
                    strSQL += ",CHKKEY"                                            ' CHKKEY,
                    strSQL += ",U_1"                                            ' U_1,
                    strSQL += ",U_2"                                            ' U_2,
                    strSQL += ",U_3"                                            ' U_3,
                    strSQL += ",U_4"                                            ' U_4,
                    strSQL += ",U_5"                                            ' U_5,
                    strSQL += ",U_21"                                            ' U_21,
                    strSQL += ",U_26"                                            ' U_26,
                    strSQL += ",U_27"                                            ' U_27,
                    strSQL += ",U_28"                                            ' U_28,
                    strSQL += ",U_29"                                            ' U_29,
                    strSQL += ",U_30"                                            ' U_30,
                    strSQL += ",U_31"                                            ' U_31,
                    strSQL += ",U_32"                                            ' U_32,
                    strSQL += ",U_33"                                            ' U_33,
                    strSQL += ",U_34"                                            ' U_34,
                    strSQL += ",U_35"                                            ' U_35,
                    strSQL += ",U_36"                                            ' U_36,
                    strSQL += ",U_37"                                            ' U_37,
                    strSQL += ",U_38"                                            ' U_38,
                    strSQL += ",U_39"                                            ' U_39,
                    strSQL += ",U_40"                                            ' U_40,
                    strSQL += ",U_41"                                            ' U_41,
                    strSQL += ",U_42"                                            ' U_42,
                    strSQL += ",U_43"                                            ' U_43,
                    strSQL += ",U_44"                                            ' U_44,
                    strSQL += ",U_45"                                            ' U_45,
                    strSQL += ",U_46"                                            ' U_46,
                    strSQL += ",U_47"                                            ' U_47,
                    strSQL += ",U_48"                                            ' U_48,
                    strSQL += ",U_49"                                            ' U_49,
                    strSQL += ",U_50"                                            ' U_50,
                    strSQL += ",U_51"                                            ' U_51,
                    strSQL += ",U_55"                                            ' U_55,
                    strSQL += ",U_56"                                            ' U_56,
                    strSQL += ",U_60"                                            ' U_60,
                    strSQL += ",U_61"                                            ' U_61,
                    strSQL += ",U_66"                                            ' U_66,
                    strSQL += ",U_71"                                            ' U_71,
                    strSQL += ",U_72"                                            ' U_72,
                    strSQL += ",U_73"                                            ' U_73,
                    strSQL += ",U_74"                                            ' U_74,
                    strSQL += ",U_75"                                            ' U_75,
                    strSQL += ",U_81"                                            ' U_81,
                    strSQL += ",U_82"                                            ' U_82,
                    strSQL += ",U_83"                                            ' U_83,
                    strSQL += ",U_84"                                        ' U_84,
                    strSQL += ",U_85"                                        ' U_85,
                    strSQL += ",U_91"                                        ' U_91,
                    strSQL += ",U_92"                                        ' U_92,
                    strSQL += ",U_93"                                        ' U_93,
                    strSQL += ",U_94"                                        ' U_94,
                    strSQL += ",U_95"                                        ' U_95,
                    ' U_900 comes after U_95 here, matching where its computed value sits in the
                    ' VALUES list.
                    strSQL += ",U_900"                                            ' U_900,
                    strSQL += ",U_901"                                            ' U_901,
                    strSQL += ",U_902"                                            ' U_902,
                    strSQL += ",U_903"                                            ' U_903,
                    strSQL += ",SEL"                                            ' SEL,
                    ' The VALUES list follows, in the same column order as above.
                    strSQL += ") Values  ("
                    '
                    'Values
                    '
                    If 別表US(CNT1, 0).Trim() = "" Or 別表US(CNT1, 0).Trim() = "0" Then
                        ' The first value has no leading comma, while every later value starts
                        ' with one, including the null branch for TUKI. This keeps the list well
                        ' formed whichever branch NENDO and TUKI take.
                        strSQL += "null"
                    Else
                        strSQL += "'" & 別表US(CNT1, 0) & "'" ' NENDO,
                    End If

                    If 別表US(CNT1, 1).Trim() = "" Or 別表US(CNT1, 1).Trim() = "0" Then
                        strSQL += ",null"
                    Else
                        strSQL += ",'" & 別表US(CNT1, 1) & "'" ' TUKI,
                    End If
                    ' From here the values are appended bare, in the same column-index order 2 to
                    ' 58 as the SET list. The same rule applies: each cell must already be valid
                    ' literal text.
                    strSQL += "," & 別表US(CNT1, 2)                                             ' TCD   
                    strSQL += "," & 別表US(CNT1, 3)                                             ' HCD   
                    strSQL += "," & 別表US(CNT1, 4)                                             ' DIV   
                    strSQL += "," & 別表US(CNT1, 5)                                             ' 区分, 
                    ' CHKKEY is quoted here as in the UPDATE; the space after the comma does not
                    ' change the value.
                    strSQL += ", '" & 別表US(CNT1, 6) & "'"                                             ' CHKKEY, 
                    strSQL += "," & 別表US(CNT1, 7)                                             ' U_1, 
                    strSQL += "," & 別表US(CNT1, 8)                                             ' U_2, 
                    strSQL += "," & 別表US(CNT1, 9)                                             ' U_3, 
                    strSQL += "," & 別表US(CNT1, 10)                                             ' U_4, 
                    strSQL += "," & 別表US(CNT1, 11)                                             ' U_5, 
                    strSQL += "," & 別表US(CNT1, 12)                                             ' U_21, 
                    strSQL += "," & 別表US(CNT1, 13)                                             ' U_26, 
                    strSQL += "," & 別表US(CNT1, 14)                                             ' U_27, 
                    strSQL += "," & 別表US(CNT1, 15)                                             ' U_28, 
                    strSQL += "," & 別表US(CNT1, 16)                                             ' U_29, 
                    strSQL += "," & 別表US(CNT1, 17)                                             ' U_30, 
                    strSQL += "," & 別表US(CNT1, 18)                                             ' U_31, 
                    strSQL += "," & 別表US(CNT1, 19)                                             ' U_32, 
                    strSQL += "," & 別表US(CNT1, 20)                                             ' U_33, 
                    strSQL += "," & 別表US(CNT1, 21)                                             ' U_34, 
                    strSQL += "," & 別表US(CNT1, 22)                                             ' U_35, 
                    strSQL += "," & 別表US(CNT1, 23)                                             ' U_36, 
                    strSQL += "," & 別表US(CNT1, 24)                                             ' U_37, 
                    strSQL += "," & 別表US(CNT1, 25)                                             ' U_38, 
                    strSQL += "," & 別表US(CNT1, 26)                                             ' U_39, 
                    strSQL += "," & 別表US(CNT1, 27)                                             ' U_40, 
                    strSQL += "," & 別表US(CNT1, 28)                                             ' U_41, 
                    strSQL += "," & 別表US(CNT1, 29)                                             ' U_42, 
                    strSQL += "," & 別表US(CNT1, 30)                                             ' U_43, 
                    strSQL += "," & 別表US(CNT1, 31)                                             ' U_44, 
                    strSQL += "," & 別表US(CNT1, 32)                                             ' U_45, 
                    strSQL += "," & 別表US(CNT1, 33)                                             ' U_46, 
                    strSQL += "," & 別表US(CNT1, 34)                                             ' U_47, 
                    strSQL += "," & 別表US(CNT1, 35)                                             ' U_48, 
                    strSQL += "," & 別表US(CNT1, 36)                                             ' U_49, 
                    strSQL += "," & 別表US(CNT1, 37)                                             ' U_50, 
                    strSQL += "," & 別表US(CNT1, 38)                                             ' U_51, 
                    strSQL += "," & 別表US(CNT1, 39)                                             ' U_55, 
                    strSQL += "," & 別表US(CNT1, 40)                                             ' U_56, 
                    strSQL += "," & 別表US(CNT1, 41)                                             ' U_60, 
                    strSQL += "," & 別表US(CNT1, 42)                                             ' U_61, 
                    strSQL += "," & 別表US(CNT1, 43)                                             ' U_66, 
                    strSQL += "," & 別表US(CNT1, 44)                                             ' U_71, 
                    strSQL += "," & 別表US(CNT1, 45)                                             ' U_72, 
                    strSQL += "," & 別表US(CNT1, 46)                                             ' U_73, 
                    strSQL += "," & 別表US(CNT1, 47)                                             ' U_74, 
                    strSQL += "," & 別表US(CNT1, 48)                                             ' U_75, 
                    strSQL += "," & 別表US(CNT1, 49)                                             ' U_81, 
                    strSQL += "," & 別表US(CNT1, 50)                                             ' U_82, 
                    strSQL += "," & 別表US(CNT1, 51)                                             ' U_83, 
                    strSQL += "," & 別表US(CNT1, 52)                                         ' U_84, 
                    strSQL += "," & 別表US(CNT1, 53)                                         ' U_85, 
                    strSQL += "," & 別表US(CNT1, 54)                                         ' U_91, 
                    strSQL += "," & 別表US(CNT1, 55)                                         ' U_92, 
                    strSQL += "," & 別表US(CNT1, 56)                                         ' U_93, 
                    strSQL += "," & 別表US(CNT1, 57)                                         ' U_94, 
                    strSQL += "," & 別表US(CNT1, 58)                                         ' U_95, 
                    ' U_900 is recomputed exactly as in the UPDATE, so both paths store the same
                    ' two-digit month for this row.
                    strSQL += "," & DateTime.Parse(HIdukeWA(H_EarthDay, -2, "M")).ToString("MM")              ' U_900, 
                    strSQL += ", '" & 別表US(CNT1, 60) & "'"                                             ' U_901, 
                    strSQL += ", '" & 別表US(CNT1, 61) & "'"                                            ' U_902, 
                    strSQL += ", '" & 別表US(CNT1, 62) & "'"                                            ' U_903, 
                    ' SEL closes the values, and the closing parenthesis follows.
                    strSQL += "," & 別表US(CNT1, 63)                                             ' SEL
                    strSQL += ")"

                    ' The loop moves on to the next 別表US row whatever count this returns. Only an
                    ' exception from ExecuteSql5 ends the method early, through the Catch.
                    RetCnt = db.ExecuteSql5(strSQL)                                     ' SQL処理実行（UP/IN/DL)

                End If

            Next

        Catch ex As Exception
            ' The message is prefixed with " FDGUIS11 " and the original exception is kept inside.
            ' Statements already executed for earlier rows are not undone here.
            Throw New Exception(" FDGUIS11 " + ex.Message, ex)

        End Try
        ' Reached when the loop hits the first empty NENDO cell or the end of the array. If row 0
        ' is already empty, no SQL runs and the method still returns True.
        FDGUIS11 = True
    End Function

    '
    ' 別表U作成 
    '    内　容： 別表U挿入 最小残差
    ' 
    Public Function FDGUIS111() As Boolean

        ' Same convention as FDGUIS11: success returns True, and any failure surfaces as a wrapped
        ' exception.
        FDGUIS111 = False

        ' Each 別表US row is upserted exactly as in FDGUIS11, plus two more columns, U_96 from
        ' column 64 and U_111 from column 65. In this document only FDGUIS08 fills column 65. For
        ' U_111 to carry that figure, FDGUIS08 therefore has to have run over 別表US first.
        Dim strSQL As String
        Dim CNT1 As Integer
        ' Feeds only the U_900 month, derived the same way as in FDGUIS11.
        Dim H_EarthDay As DateTime
        Dim RetCnt As Integer

        Try
            ' The loop again stops at the first row whose column 0 is "" or Nothing, and filled
            ' rows after it are not written.
            strSQL = ""
            '件数(別表U)
            For CNT1 = 0 To 別表US.GetLength(0) - 1

                ' 件数(MAX)
                If 別表US(CNT1, 0) = "" Then Exit For
                ' Implicit conversion of the TUKI text to a date; text that will not convert ends
                ' the method through the Catch.
                H_EarthDay = 別表US(CNT1, 1)

                ' The UPDATE is built first; an INSERT is built only if this UPDATE reports no
                ' affected row.
                strSQL = ""
                strSQL += "UPDATE 別表U"
                strSQL += "   SET "
                strSQL += "NENDO = "
                ' Blank or "0" after trimming becomes null; anything else is quoted as stored.
                If 別表US(CNT1, 0).Trim() = "" Or 別表US(CNT1, 0).Trim() = "0" Then
                    strSQL += "null"
                Else
                    strSQL += "'" & 別表US(CNT1, 0) & "'" ' NENDO,
                End If
                strSQL += ",TUKI = "
                If 別表US(CNT1, 1).Trim() = "" Or 別表US(CNT1, 1).Trim() = "0" Then
                    strSQL += "null"
                Else
                    strSQL += "'" & 別表US(CNT1, 1) & "'" ' TUKI,
                End If
                ' From here numeric cells are appended without quotes and must already read as SQL
                ' literals.
                strSQL += ",TCD = " & 別表US(CNT1, 2)
                strSQL += ",HCD = " & 別表US(CNT1, 3)
                strSQL += ",DIV = " & 別表US(CNT1, 4)
                strSQL += ",区分 = " & 別表US(CNT1, 5)                                                ' 区分,
                strSQL += ",CHKKEY =  '" & 別表US(CNT1, 6) & "'"                                                ' CHKKEY,
                strSQL += ",U_1 = " & 別表US(CNT1, 7)                                                ' U_1,
                strSQL += ",U_2 = " & 別表US(CNT1, 8)                                                ' U_2,
                strSQL += ",U_3 = " & 別表US(CNT1, 9)                                                ' U_3,
                strSQL += ",U_4 = " & 別表US(CNT1, 10)                                                ' U_4,
                strSQL += ",U_5 = " & 別表US(CNT1, 11)                                                ' U_5,
                strSQL += ",U_21 = " & 別表US(CNT1, 12)                                                ' U_21,
                strSQL += ",U_26 = " & 別表US(CNT1, 13)                                                ' U_26,
                strSQL += ",U_27 = " & 別表US(CNT1, 14)                                                ' U_27,
                strSQL += ",U_28 = " & 別表US(CNT1, 15)                                                ' U_28,
                strSQL += ",U_29 = " & 別表US(CNT1, 16)                                                ' U_29,
                strSQL += ",U_30 = " & 別表US(CNT1, 17)                                                ' U_30,
                strSQL += ",U_31 = " & 別表US(CNT1, 18)                                                ' U_31,
                strSQL += ",U_32 = " & 別表US(CNT1, 19)                                                ' U_32,
                strSQL += ",U_33 = " & 別表US(CNT1, 20)                                                ' U_33,
                strSQL += ",U_34 = " & 別表US(CNT1, 21)                                                ' U_34,
                strSQL += ",U_35 = " & 別表US(CNT1, 22)                                                ' U_35,
                strSQL += ",U_36 = " & 別表US(CNT1, 23)                                                ' U_36,
                strSQL += ",U_37 = " & 別表US(CNT1, 24)                                                ' U_37,
                strSQL += ",U_38 = " & 別表US(CNT1, 25)                                                ' U_38,
                strSQL += ",U_39 = " & 別表US(CNT1, 26)                                                ' U_39,
                strSQL += ",U_40 = " & 別表US(CNT1, 27)                                                ' U_40,
                strSQL += ",U_41 = " & 別表US(CNT1, 28)                                                ' U_41,
                strSQL += ",U_42 = " & 別表US(CNT1, 29)                                                ' U_42,
                strSQL += ",U_43 = " & 別表US(CNT1, 30)                                                ' U_43,
                strSQL += ",U_44 = " & 別表US(CNT1, 31)                                                ' U_44,
                strSQL += ",U_45 = " & 別表US(CNT1, 32)                                                ' U_45,
                strSQL += ",U_46 = " & 別表US(CNT1, 33)                                                ' U_46,
                strSQL += ",U_47 = " & 別表US(CNT1, 34)                                                ' U_47,
                strSQL += ",U_48 = " & 別表US(CNT1, 35)                                                ' U_48,
                strSQL += ",U_49 = " & 別表US(CNT1, 36)                                                ' U_49,
                strSQL += ",U_50 = " & 別表US(CNT1, 37)                                                ' U_50,
                strSQL += ",U_51 = " & 別表US(CNT1, 38)                                                ' U_51,
                strSQL += ",U_55 = " & 別表US(CNT1, 39)                                                ' U_55,
                strSQL += ",U_56 = " & 別表US(CNT1, 40)                                                ' U_56,
                strSQL += ",U_60 = " & 別表US(CNT1, 41)                                                ' U_60,
                strSQL += ",U_61 = " & 別表US(CNT1, 42)                                                ' U_61,
                strSQL += ",U_66 = " & 別表US(CNT1, 43)                                                ' U_66,
                strSQL += ",U_71 = " & 別表US(CNT1, 44)                                                ' U_71,
                strSQL += ",U_72 = " & 別表US(CNT1, 45)                                                ' U_72,
                strSQL += ",U_73 = " & 別表US(CNT1, 46)                                                ' U_73,
                strSQL += ",U_74 = " & 別表US(CNT1, 47)                                                ' U_74,
                strSQL += ",U_75 = " & 別表US(CNT1, 48)                                                ' U_75,
                strSQL += ",U_81 = " & 別表US(CNT1, 49)                                                ' U_81,
                strSQL += ",U_82 = " & 別表US(CNT1, 50)                                                ' U_82,
                strSQL += ",U_83 = " & 別表US(CNT1, 51)                                                ' U_83,
                strSQL += ",U_84 = " & 別表US(CNT1, 52)                                                ' U_84,
                strSQL += ",U_85 = " & 別表US(CNT1, 53)                                                ' U_85,
                strSQL += ",U_91 = " & 別表US(CNT1, 54)                                                ' U_91,
                strSQL += ",U_92 = " & 別表US(CNT1, 55)                                                ' U_92,
                strSQL += ",U_93 = " & 別表US(CNT1, 56)                                                ' U_93,
                strSQL += ",U_94 = " & 別表US(CNT1, 57)                                                ' U_94,
                strSQL += ",U_95 = " & 別表US(CNT1, 58)                                                ' U_95,
                ' U_96 and U_111 are placed after U_95, which is column 58, and before U_900.
                ' Their indexes jump to 64 and 65 because columns 60 to 63 feed U_901 to U_903 and
                ' SEL further down.
                strSQL += ",U_96 = " & 別表US(CNT1, 64)                                                ' U_96, 最小残差判定
                ' Column 65 holds twelve-digit text such as 000000001500 from FDGUIS08. It is
                ' appended without quotes, so the leading zeros become part of a bare literal
                ' rather than a quoted string.
                strSQL += ",U_111 = " & 別表US(CNT1, 65)                                                ' U_111, 最小残差
                ' U_900 is the two-digit month of the parsed HIdukeWA result, identical to
                ' FDGUIS11.
                strSQL += ",U_900 = " & DateTime.Parse(HIdukeWA(H_EarthDay, -2, "M")).ToString("MM")     ' U_900,
                strSQL += ",U_901 =  '" & 別表US(CNT1, 60) & "'"                                                ' U_901,
                strSQL += ",U_902 =  '" & 別表US(CNT1, 61) & "'"                                                ' U_902,
                strSQL += ",U_903 =  '" & 別表US(CNT1, 62) & "'"                                                ' U_903,
                strSQL += ",SEL = " & 別表US(CNT1, 63)                                                ' SEL,

                ' The WHERE key is identical to FDGUIS11's, so both methods target the same table
                ' row for a given 別表US row. An UPDATE from FDGUIS11 leaves that row's U_96 and
                ' U_111 as they were, because its SET list omits them.
                strSQL += " WHERE NENDO = '" & 別表US(CNT1, 0) & "'"                                   ' NENDO
                strSQL += "   AND TUKI = '" & 別表US(CNT1, 1) & "'"                                   ' TUKI
                strSQL += "   AND TCD = " & 別表US(CNT1, 2)                                   ' TCD
                strSQL += "   AND HCD = " & 別表US(CNT1, 3)                                   ' HCD
                strSQL += "   AND 区分 = " & 別表US(CNT1, 5)                                   ' 区分

                ' Zero or fewer affected rows means no existing row has this key, so an INSERT
                ' follows; otherwise the row is done.
                If db.ExecuteSql5(strSQL) <= 0 Then                                         ' SQL処理実行（UP/IN/DL)

                    strSQL = ""
                    ' The column list holds 66 columns: FDGUIS11's 64 plus U_96 and U_111,
                    ' inserted after U_95. Their position must match the two extra entries in the
                    ' VALUES list.
                    strSQL += "Insert Into 別表U"
                    strSQL += "  ("
                    strSQL += "NENDO"                                            ' NENDO,
                    strSQL += ",TUKI"                                            ' TUKI,
                    strSQL += ",TCD"                                            ' TCD,
                    strSQL += ",HCD"                                            ' HCD,
                    strSQL += ",DIV"
                    strSQL += ",区分"                                            ' 区分,
                    strSQL += ",CHKKEY"                                            ' CHKKEY,
                    strSQL += ",U_1"                                            ' U_1,
                    strSQL += ",U_2"                                            ' U_2,
                    strSQL += ",U_3"                                            ' U_3,
                    strSQL += ",U_4"                                            ' U_4,
                    strSQL += ",U_5"                                            ' U_5,
                    strSQL += ",U_21"                                            ' U_21,
                    strSQL += ",U_26"                                            ' U_26,
                    strSQL += ",U_27"                                            ' U_27,
                    strSQL += ",U_28"                                            ' U_28,
                    strSQL += ",U_29"                                            ' U_29,
                    strSQL += ",U_30"                                            ' U_30,
                    strSQL += ",U_31"                                            ' U_31,
                    strSQL += ",U_32"                                            ' U_32,
                    strSQL += ",U_33"                                            ' U_33,
                    strSQL += ",U_34"                                            ' U_34,
                    strSQL += ",U_35"                                            ' U_35,
                    strSQL += ",U_36"                                            ' U_36,
                    strSQL += ",U_37"                                            ' U_37,
                    strSQL += ",U_38"                                            ' U_38,
                    strSQL += ",U_39"                                            ' U_39,
                    strSQL += ",U_40"                                            ' U_40,
                    strSQL += ",U_41"                                            ' U_41,
                    strSQL += ",U_42"                                            ' U_42,
                    strSQL += ",U_43"                                            ' U_43,
                    strSQL += ",U_44"                                            ' U_44,
                    strSQL += ",U_45"                                            ' U_45,
                    strSQL += ",U_46"                                            ' U_46,
                    strSQL += ",U_47"                                            ' U_47,
                    strSQL += ",U_48"                                            ' U_48,
                    strSQL += ",U_49"                                            ' U_49,
                    strSQL += ",U_50"                                            ' U_50,
                    strSQL += ",U_51"                                            ' U_51,
                    strSQL += ",U_55"                                            ' U_55,
                    strSQL += ",U_56"                                            ' U_56,
                    strSQL += ",U_60"                                            ' U_60,
                    strSQL += ",U_61"                                            ' U_61,
                    strSQL += ",U_66"                                            ' U_66,
                    strSQL += ",U_71"                                            ' U_71,
                    strSQL += ",U_72"                                            ' U_72,
                    strSQL += ",U_73"                                            ' U_73,
                    strSQL += ",U_74"                                            ' U_74,
                    strSQL += ",U_75"                                            ' U_75,
                    strSQL += ",U_81"                                            ' U_81,
                    strSQL += ",U_82"                                            ' U_82,
                    strSQL += ",U_83"                                            ' U_83,
                    strSQL += ",U_84"                                        ' U_84,
                    strSQL += ",U_85"                                        ' U_85,
                    strSQL += ",U_91"                                        ' U_91,
                    strSQL += ",U_92"                                        ' U_92,
                    strSQL += ",U_93"                                        ' U_93,
                    strSQL += ",U_94"                                        ' U_94,
                    strSQL += ",U_95"                                        ' U_95,
                    ' Kept directly before U_900, in the same place the SET list uses.
                    strSQL += ",U_96"                                        ' U_96,
                    strSQL += ",U_111"                                        ' U_111,
                    strSQL += ",U_900"                                            ' U_900,
                    strSQL += ",U_901"                                            ' U_901,
                    strSQL += ",U_902"                                            ' U_902,
                    strSQL += ",U_903"                                            ' U_903,
                    strSQL += ",SEL"                                            ' SEL,
                    ' Values follow in exactly the column order listed above.
                    strSQL += ") Values  ("
                    '
                    'Values
                    '
                    If 別表US(CNT1, 0).Trim() = "" Or 別表US(CNT1, 0).Trim() = "0" Then
                        ' Only the first value omits the leading comma; TUKI's null branch
                        ' supplies its own comma.
                        strSQL += "null"
                    Else
                        strSQL += "'" & 別表US(CNT1, 0) & "'" ' NENDO,
                    End If

                    If 別表US(CNT1, 1).Trim() = "" Or 別表US(CNT1, 1).Trim() = "0" Then
                        strSQL += ",null"
                    Else
                        strSQL += ",'" & 別表US(CNT1, 1) & "'" ' TUKI,
                    End If
                    ' Bare values in column-index order, each required to be literal text already.
                    strSQL += "," & 別表US(CNT1, 2)                                             ' TCD   
                    strSQL += "," & 別表US(CNT1, 3)                                             ' HCD   
                    strSQL += "," & 別表US(CNT1, 4)                                             ' DIV   
                    strSQL += "," & 別表US(CNT1, 5)                                             ' 区分, 
                    strSQL += ", '" & 別表US(CNT1, 6) & "'"                                             ' CHKKEY, 
                    strSQL += "," & 別表US(CNT1, 7)                                             ' U_1, 
                    strSQL += "," & 別表US(CNT1, 8)                                             ' U_2, 
                    strSQL += "," & 別表US(CNT1, 9)                                             ' U_3, 
                    strSQL += "," & 別表US(CNT1, 10)                                             ' U_4, 
                    strSQL += "," & 別表US(CNT1, 11)                                             ' U_5, 
                    strSQL += "," & 別表US(CNT1, 12)                                             ' U_21, 
                    strSQL += "," & 別表US(CNT1, 13)                                             ' U_26, 
                    strSQL += "," & 別表US(CNT1, 14)                                             ' U_27, 
                    strSQL += "," & 別表US(CNT1, 15)                                             ' U_28, 
                    strSQL += "," & 別表US(CNT1, 16)                                             ' U_29, 
                    strSQL += "," & 別表US(CNT1, 17)                                             ' U_30, 
                    strSQL += "," & 別表US(CNT1, 18)                                             ' U_31, 
                    strSQL += "," & 別表US(CNT1, 19)                                             ' U_32, 
                    strSQL += "," & 別表US(CNT1, 20)                                             ' U_33, 
                    strSQL += "," & 別表US(CNT1, 21)                                             ' U_34, 
                    strSQL += "," & 別表US(CNT1, 22)                                             ' U_35, 
                    strSQL += "," & 別表US(CNT1, 23)                                             ' U_36, 
                    strSQL += "," & 別表US(CNT1, 24)                                             ' U_37, 
                    strSQL += "," & 別表US(CNT1, 25)                                             ' U_38, 
                    strSQL += "," & 別表US(CNT1, 26)                                             ' U_39, 
                    strSQL += "," & 別表US(CNT1, 27)                                             ' U_40, 
                    strSQL += "," & 別表US(CNT1, 28)                                             ' U_41, 
                    strSQL += "," & 別表US(CNT1, 29)                                             ' U_42, 
                    strSQL += "," & 別表US(CNT1, 30)                                             ' U_43, 
                    strSQL += "," & 別表US(CNT1, 31)                                             ' U_44, 
                    strSQL += "," & 別表US(CNT1, 32)                                             ' U_45, 
                    strSQL += "," & 別表US(CNT1, 33)                                             ' U_46, 
                    strSQL += "," & 別表US(CNT1, 34)                                             ' U_47, 
                    strSQL += "," & 別表US(CNT1, 35)                                             ' U_48, 
                    strSQL += "," & 別表US(CNT1, 36)                                             ' U_49, 
                    strSQL += "," & 別表US(CNT1, 37)                                             ' U_50, 
                    strSQL += "," & 別表US(CNT1, 38)                                             ' U_51, 
                    strSQL += "," & 別表US(CNT1, 39)                                             ' U_55, 
                    strSQL += "," & 別表US(CNT1, 40)                                             ' U_56, 
                    strSQL += "," & 別表US(CNT1, 41)                                             ' U_60, 
                    strSQL += "," & 別表US(CNT1, 42)                                             ' U_61, 
                    strSQL += "," & 別表US(CNT1, 43)                                             ' U_66, 
                    strSQL += "," & 別表US(CNT1, 44)                                             ' U_71, 
                    strSQL += "," & 別表US(CNT1, 45)                                             ' U_72, 
                    strSQL += "," & 別表US(CNT1, 46)                                             ' U_73, 
                    strSQL += "," & 別表US(CNT1, 47)                                             ' U_74, 
                    strSQL += "," & 別表US(CNT1, 48)                                             ' U_75, 
                    strSQL += "," & 別表US(CNT1, 49)                                             ' U_81, 
                    strSQL += "," & 別表US(CNT1, 50)                                             ' U_82, 
                    strSQL += "," & 別表US(CNT1, 51)                                             ' U_83, 
                    strSQL += "," & 別表US(CNT1, 52)                                         ' U_84, 
                    strSQL += "," & 別表US(CNT1, 53)                                         ' U_85, 
                    strSQL += "," & 別表US(CNT1, 54)                                         ' U_91, 
                    strSQL += "," & 別表US(CNT1, 55)                                         ' U_92, 
                    strSQL += "," & 別表US(CNT1, 56)                                         ' U_93, 
                    strSQL += "," & 別表US(CNT1, 57)                                         ' U_94, 
                    strSQL += "," & 別表US(CNT1, 58)                                         ' U_95, 
                    ' Columns 64 and 65, in the same order as U_96 and U_111 in the column list.
                    ' Swapping either side would store each value in the other's column.
                    strSQL += "," & 別表US(CNT1, 64)                                         ' U_96, 
                    strSQL += "," & 別表US(CNT1, 65)                                         ' U_111, 
                    ' Same month derivation as in the UPDATE, so insert and update store the same
                    ' U_900.
                    strSQL += "," & DateTime.Parse(HIdukeWA(H_EarthDay, -2, "M")).ToString("MM")              ' U_900, 
                    strSQL += ", '" & 別表US(CNT1, 60) & "'"                                             ' U_901, 
                    strSQL += ", '" & 別表US(CNT1, 61) & "'"                                            ' U_902, 
                    strSQL += ", '" & 別表US(CNT1, 62) & "'"                                            ' U_903, 
                    ' SEL from column 63 is the last value, matching the last name in the column
                    ' list.
                    strSQL += "," & 別表US(CNT1, 63)                                             ' SEL
                    strSQL += ")"

                    ' Whatever count comes back, the loop continues with the next row; only an
                    ' exception stops it.
                    RetCnt = db.ExecuteSql5(strSQL)                                     ' SQL処理実行（UP/IN/DL)

                End If

            Next

        Catch ex As Exception
            ' The message is prefixed with " FDGUIS111 " and the inner exception is kept. Rows
            ' already upserted before the failure stay in the table.
            Throw New Exception(" FDGUIS111 " + ex.Message, ex)

        End Try

        ' Set once the loop ends at the first empty NENDO cell or the array end, including the
        ' case where no row was processed.
        FDGUIS111 = True

    End Function

End Class

End Namespace
