Namespace KLTAN13
Partial Public Class FPDCLASSg


    ''' <summary>
    ''' Writes each filled row of the two-dimensional string array 別表NS into table 別表N as an upsert.
    ''' For each row it builds an UPDATE keyed on NENDO, TUKI, TCD, HCD and 区分, and when that
    ''' changes no row it builds an INSERT with the same values. Both statements are assembled by
    ''' string concatenation from fixed array column positions. Two fields, N_116 and N_900, are
    ''' derived from the date in column 1, and a fixed block of N_ columns is always written as 0.
    ''' Rows are read in order from index 0 until the first row whose column 0 is empty. Any
    ''' exception is rethrown with the method name added, so a returned True only ever means the
    ''' loop finished.
    ''' </summary>
    Public Function FDGNIS09() As Boolean
        ' flag can only become True after the loop completes, because the Catch always rethrows;
        ' callers never receive False, and a failure reaches them as an exception instead.
        Dim flag As Boolean = False

        Try
            ' One string is reused for both the UPDATE and the INSERT of each row, and it is reset
            ' to empty before each build.
            Dim sql As String = ""

            ' GetLength(0) is the number of rows. Each row's fields are read by fixed column index
            ' up to 145, so the second dimension must reach at least that far.
            For x = 0 To 別表NS.GetLength(0) - 1

                ' A blank key in column 0 ends the whole loop, not just this row. Rows after the
                ' first blank one are never written, so filled rows must be contiguous from index
                ' 0.
                If 別表NS(x, 0) = "" Then
                    Exit For
                End If
                ' Column 1 must convert with CDate. A blank or unparsable value throws here and is
                ' reported through the Catch before any SQL for this row is sent. The parsed date
                ' drives the N_116 and N_900 choices below.
                Dim dt = CDate(別表NS(x, 1))

                sql = ""
                sql += "UPDATE 別表N"
                sql += "   SET "
                ' A NENDO or TUKI value that is blank or "0" after trimming is written as SQL
                ' null; any other value is quoted untrimmed.
                sql += "NENDO = " + If(別表NS(x, 0).Trim = "" Or 別表NS(x, 0).Trim = "0", "null", "'" + 別表NS(x, 0) + "'")
                sql += ",TUKI = " + If(別表NS(x, 1).Trim = "" Or 別表NS(x, 1).Trim = "0", "null", "'" + 別表NS(x, 1) + "'")
                ' Numeric fields are spliced in unquoted, so each cell must already hold text that
                ' is valid SQL on its own, such as 12 or 3.5. An empty cell leaves nothing after
                ' the equals sign.
                sql += ",TCD = " + 別表NS(x, 2)
                sql += ",HCD = " + 別表NS(x, 3)
                sql += ",DIV = " + 別表NS(x, 4)
                sql += ",区分 = " + 別表NS(x, 5)
                sql += ",CHKKEY =  '" + 別表NS(x, 6) + "'"
                ' In the N_2 to N_65 groups, field N_k reads array column k+6; for example, N_2
                ' comes from 8 and N_35 from 41. N_82 to N_85 keep the same offset and read 88 to
                ' 91.
                sql += ",N_2 = " + 別表NS(x, 8)
                sql += ",N_3 = " + 別表NS(x, 9)
                sql += ",N_4 = " + 別表NS(x, 10)
                sql += ",N_5 = " + 別表NS(x, 11)
                sql += ",N_12 = " + 別表NS(x, 18)
                sql += ",N_13 = " + 別表NS(x, 19)
                sql += ",N_14 = " + 別表NS(x, 20)
                sql += ",N_15 = " + 別表NS(x, 21)
                sql += ",N_22 = " + 別表NS(x, 28)
                sql += ",N_23 = " + 別表NS(x, 29)
                sql += ",N_24 = " + 別表NS(x, 30)
                sql += ",N_25 = " + 別表NS(x, 31)
                sql += ",N_32 = " + 別表NS(x, 38)
                sql += ",N_33 = " + 別表NS(x, 39)
                sql += ",N_34 = " + 別表NS(x, 40)
                sql += ",N_35 = " + 別表NS(x, 41)
                sql += ",N_42 = " + 別表NS(x, 48)
                sql += ",N_43 = " + 別表NS(x, 49)
                sql += ",N_44 = " + 別表NS(x, 50)
                sql += ",N_45 = " + 別表NS(x, 51)
                sql += ",N_52 = " + 別表NS(x, 58)
                sql += ",N_53 = " + 別表NS(x, 59)
                sql += ",N_54 = " + 別表NS(x, 60)
                sql += ",N_55 = " + 別表NS(x, 61)
                sql += ",N_62 = " + 別表NS(x, 68)
                sql += ",N_63 = " + 別表NS(x, 69)
                sql += ",N_64 = " + 別表NS(x, 70)
                sql += ",N_65 = " + 別表NS(x, 71)
                sql += ",N_82 = " + 別表NS(x, 88)
                sql += ",N_83 = " + 別表NS(x, 89)
                sql += ",N_84 = " + 別表NS(x, 90)
                sql += ",N_85 = " + 別表NS(x, 91)
                ' Free-text fields double every single quote so the value stays one SQL string
                ' literal; for example, ab'c becomes 'ab''c'.
                sql += ",N_200 =  '" + Replace(別表NS(x, 106), "'", "''") + "'"
                ' The +6 offset still holds for N_102 to N_105 (108 to 111). From N_111 it changes
                ' to +1, so N_111 reads 112 and N_116 reads 117.
                sql += ",N_102 = " + 別表NS(x, 108)
                sql += ",N_103 = " + 別表NS(x, 109)
                sql += ",N_104 = " + 別表NS(x, 110)
                sql += ",N_105 = " + 別表NS(x, 111)
                sql += ",N_111 = " + 別表NS(x, 112)
                sql += ",N_112 = " + 別表NS(x, 113)
                sql += ",N_113 = " + 別表NS(x, 114)
                sql += ",N_114 = " + 別表NS(x, 115)
                sql += ",N_115 = " + 別表NS(x, 116)
                ' yyyyMMdd strings sort in the same order as the dates, so a plain string
                ' comparison works as a date test. For a date of 2012-07-15 the text "20120715" is
                ' not below "20120601", so N_116 is written as 0. For 2012-05-31 the text
                ' "20120531" is lower, so column 117 is kept.
                sql &= ",N_116 = " & If(dt.ToString("yyyyMMdd") >= "20120601", 0, 別表NS(x, 117))
                ' The A fields are not in array order. N_41A to N_48A take 122 to 129, N_61A to
                ' N_64A take 130 to 133, N_91A to N_94A come from the earlier columns 118 to 121,
                ' and N_101A to N_107A take 134 to 140. The INSERT value list repeats this exact
                ' order.
                sql += ",N_41A = " + 別表NS(x, 122)
                sql += ",N_42A = " + 別表NS(x, 123)
                sql += ",N_43A = " + 別表NS(x, 124)
                sql += ",N_44A = " + 別表NS(x, 125)
                sql += ",N_45A = " + 別表NS(x, 126)
                sql += ",N_46A = " + 別表NS(x, 127)
                sql += ",N_47A = " + 別表NS(x, 128)
                sql += ",N_48A = " + 別表NS(x, 129)
                sql += ",N_61A = " + 別表NS(x, 130)
                sql += ",N_62A = " + 別表NS(x, 131)
                sql += ",N_63A = " + 別表NS(x, 132)
                sql += ",N_64A = " + 別表NS(x, 133)
                sql += ",N_91A = " + 別表NS(x, 118)
                sql += ",N_92A = " + 別表NS(x, 119)
                sql += ",N_93A = " + 別表NS(x, 120)
                sql += ",N_94A = " + 別表NS(x, 121)
                sql += ",N_101A = " + 別表NS(x, 134)
                sql += ",N_102A = " + 別表NS(x, 135)
                sql += ",N_103A = " + 別表NS(x, 136)
                sql += ",N_104A = " + 別表NS(x, 137)
                sql += ",N_105A = " + 別表NS(x, 138)
                sql += ",N_106A = " + 別表NS(x, 139)
                sql += ",N_107A = " + 別表NS(x, 140)
                ' N_900 is the two-digit month ("MM") of the value HIdukeWA returns for dt. It
                ' uses argument -3 when dt is on or after 2002-06-01 and -2 before that; for
                ' example, a dt of 2002-05-31 takes the -2 branch. The returned string must parse
                ' with DateTime.Parse, and the month text goes in unquoted, such as 03.
                sql += ",N_900 = " + If(dt.ToString("yyyyMMdd") >= "20020601", DateTime.Parse(HIdukeWA(dt, -3, "M")).ToString("MM"), DateTime.Parse(HIdukeWA(dt, -2, "M")).ToString("MM"))
                sql += ",N_901 =  '" + Replace(別表NS(x, 142), "'", "''") + "'"
                sql += ",N_902 =  '" + Replace(別表NS(x, 143), "'", "''") + "'"
                sql += ",N_903 =  '" + Replace(別表NS(x, 144), "'", "''") + "'"
                ' SEL is the last array-fed field. Every field after it is set to 0 regardless of
                ' what the row holds.
                sql += ",SEL = " + 別表NS(x, 145)

                ' These zero assignments run on every update, so an existing row loses whatever it
                ' held in these columns each time this method touches it.
                sql += ",N_1 = 0"
                sql += ",N_6 = 0"
                sql += ",N_7 = 0"
                sql += ",N_8 = 0"
                sql += ",N_9 = 0"
                sql += ",N_10 = 0"
                sql += ",N_11 = 0"
                sql += ",N_16 = 0"
                sql += ",N_17 = 0"
                sql += ",N_18 = 0"
                sql += ",N_19 = 0"
                sql += ",N_20 = 0"
                sql += ",N_21 = 0"
                sql += ",N_26 = 0"
                sql += ",N_27 = 0"
                sql += ",N_28 = 0"
                sql += ",N_29 = 0"
                sql += ",N_30 = 0"
                sql += ",N_31 = 0"
                sql += ",N_36 = 0"
                sql += ",N_37 = 0"
                sql += ",N_38 = 0"
                sql += ",N_39 = 0"
                sql += ",N_40 = 0"
                sql += ",N_41 = 0"
                sql += ",N_46 = 0"
                sql += ",N_47 = 0"
                sql += ",N_48 = 0"
                sql += ",N_49 = 0"
                sql += ",N_50 = 0"
                sql += ",N_51 = 0"
                sql += ",N_56 = 0"
                sql += ",N_57 = 0"
                sql += ",N_58 = 0"
                sql += ",N_59 = 0"
                sql += ",N_60 = 0"
                sql += ",N_61 = 0"
                sql += ",N_66 = 0"
                sql += ",N_67 = 0"
                sql += ",N_68 = 0"
                sql += ",N_69 = 0"
                sql += ",N_70 = 0"
                sql += ",N_71 = 0"
                sql += ",N_72 = 0"
                sql += ",N_73 = 0"
                sql += ",N_74 = 0"
                sql += ",N_75 = 0"
                sql += ",N_76 = 0"
                sql += ",N_77 = 0"
                sql += ",N_78 = 0"
                sql += ",N_79 = 0"
                sql += ",N_80 = 0"
                sql += ",N_81 = 0"
                sql += ",N_86 = 0"
                sql += ",N_87 = 0"
                sql += ",N_88 = 0"
                sql += ",N_89 = 0"
                sql += ",N_90 = 0"
                sql += ",N_91 = 0"
                sql += ",N_92 = 0"
                sql += ",N_93 = 0"
                sql += ",N_94 = 0"
                sql += ",N_95 = 0"
                sql += ",N_96 = 0"
                sql += ",N_97 = 0"
                sql += ",N_98 = 0"
                sql += ",N_99 = 0"
                sql += ",N_100 = 0"
                ' The key uses the raw quoted values of columns 0 and 1 plus columns 2, 3 and 5.
                ' DIV (column 4) is not part of the key, so a matching row with a different DIV is
                ' overwritten rather than a second row being added.
                sql += " WHERE NENDO = '" + 別表NS(x, 0) + "'"
                sql += "   AND TUKI = '" + 別表NS(x, 1) + "'"
                sql += "   AND TCD = " + 別表NS(x, 2)
                sql += "   AND HCD = " + 別表NS(x, 3)
                sql += "   AND 区分 = " + 別表NS(x, 5)

                ' The result of ExecuteSql5 is treated as a count and must convert with CInt. When
                ' it gives 0 or less, no existing row is taken to have matched, and the same
                ' values are inserted instead.
                If CInt(db.ExecuteSql5(sql)) <= 0 Then
                    sql = ""
                    ' The column list must stay in the same order as the value list that follows.
                    ' Adding a field means adding it to the SET clause, to this list and to the
                    ' values, all at matching positions.
                    sql += "Insert Into 別表N"
                    sql += "  ("
                    sql += "NENDO"
                    sql += ",TUKI"
                    sql += ",TCD"
                    sql += ",HCD"
                    sql += ",DIV"
                    sql += ",区分"
                    sql += ",CHKKEY"
                    sql += ",N_2"
                    sql += ",N_3"
                    sql += ",N_4"
                    sql += ",N_5"
                    sql += ",N_12"
                    sql += ",N_13"
                    sql += ",N_14"
                    sql += ",N_15"
                    sql += ",N_22"
                    sql += ",N_23"
                    sql += ",N_24"
                    sql += ",N_25"
                    sql += ",N_32"
                    sql += ",N_33"
                    sql += ",N_34"
                    sql += ",N_35"
                    sql += ",N_42"
                    sql += ",N_43"
                    sql += ",N_44"
                    sql += ",N_45"
                    sql += ",N_52"
                    sql += ",N_53"
                    sql += ",N_54"
                    sql += ",N_55"
                    sql += ",N_62"
                    sql += ",N_63"
                    sql += ",N_64"
                    sql += ",N_65"
                    sql += ",N_82"
                    sql += ",N_83"
                    sql += ",N_84"
                    sql += ",N_85"
                    sql += ",N_200"
                    sql += ",N_102"
                    sql += ",N_103"
                    sql += ",N_104"
                    sql += ",N_105"
                    sql += ",N_111"
                    sql += ",N_112"
                    sql += ",N_113"
                    sql += ",N_114"
                    sql += ",N_115"
                    sql += ",N_116"
                    sql += ",N_41A"
                    sql += ",N_42A"
                    sql += ",N_43A"
                    sql += ",N_44A"
                    sql += ",N_45A"
                    sql += ",N_46A"
                    sql += ",N_47A"
                    sql += ",N_48A"
                    sql += ",N_61A"
                    sql += ",N_62A"
                    sql += ",N_63A"
                    sql += ",N_64A"
                    sql += ",N_91A"
                    sql += ",N_92A"
                    sql += ",N_93A"
                    sql += ",N_94A"
                    sql += ",N_101A"
                    sql += ",N_102A"
                    sql += ",N_103A"
                    sql += ",N_104A"
                    sql += ",N_105A"
                    sql += ",N_106A"
                    sql += ",N_107A"
                    sql += ",N_900"
                    sql += ",N_901"
                    sql += ",N_902"
                    sql += ",N_903"
                    sql += ",SEL"
                    ' Sixty-eight zero-filled columns follow, from N_1 to N_100. They are matched
                    ' one for one by the sixty-eight ",0" entries at the end of the value list.
                    sql += ",N_1"
                    sql += ",N_6"
                    sql += ",N_7"
                    sql += ",N_8"
                    sql += ",N_9"
                    sql += ",N_10"
                    sql += ",N_11"
                    sql += ",N_16"
                    sql += ",N_17"
                    sql += ",N_18"
                    sql += ",N_19"
                    sql += ",N_20"
                    sql += ",N_21"
                    sql += ",N_26"
                    sql += ",N_27"
                    sql += ",N_28"
                    sql += ",N_29"
                    sql += ",N_30"
                    sql += ",N_31"
                    sql += ",N_36"
                    sql += ",N_37"
                    sql += ",N_38"
                    sql += ",N_39"
                    sql += ",N_40"
                    sql += ",N_41"
                    sql += ",N_46"
                    sql += ",N_47"
                    sql += ",N_48"
                    sql += ",N_49"
                    sql += ",N_50"
                    sql += ",N_51"
                    sql += ",N_56"
                    sql += ",N_57"
                    sql += ",N_58"
                    sql += ",N_59"
                    sql += ",N_60"
                    sql += ",N_61"
                    sql += ",N_66"
                    sql += ",N_67"
                    sql += ",N_68"
                    sql += ",N_69"
                    sql += ",N_70"
                    sql += ",N_71"
                    sql += ",N_72"
                    sql += ",N_73"
                    sql += ",N_74"
                    sql += ",N_75"
                    sql += ",N_76"
                    sql += ",N_77"
                    sql += ",N_78"
                    sql += ",N_79"
                    sql += ",N_80"
                    sql += ",N_81"
                    sql += ",N_86"
                    sql += ",N_87"
                    sql += ",N_88"
                    sql += ",N_89"
                    sql += ",N_90"
                    sql += ",N_91"
                    sql += ",N_92"
                    sql += ",N_93"
                    sql += ",N_94"
                    sql += ",N_95"
                    sql += ",N_96"
                    sql += ",N_97"
                    sql += ",N_98"
                    sql += ",N_99"
                    sql += ",N_100"
                    sql += ") Values  ("
                    ' The same null rule as in the UPDATE applies: a blank or "0" NENDO or TUKI
                    ' becomes null.
                    sql += If(別表NS(x, 0).Trim = "" Or 別表NS(x, 0).Trim = "0", "null", "'" + 別表NS(x, 0) + "'")
                    sql += "," + If(別表NS(x, 1).Trim = "" Or 別表NS(x, 1).Trim = "0", "null", "'" + 別表NS(x, 1) + "'")
                    ' Values are joined with & here rather than +, but the result is the same text
                    ' concatenation as in the SET clause.
                    sql += "," & 別表NS(x, 2)
                    sql += "," & 別表NS(x, 3)
                    sql += "," & 別表NS(x, 4)
                    sql += "," & 別表NS(x, 5)
                    sql += ", '" + 別表NS(x, 6) + "'"
                    sql += "," & 別表NS(x, 8)
                    sql += "," & 別表NS(x, 9)
                    sql += "," & 別表NS(x, 10)
                    sql += "," & 別表NS(x, 11)
                    sql += "," & 別表NS(x, 18)
                    sql += "," & 別表NS(x, 19)
                    sql += "," & 別表NS(x, 20)
                    sql += "," & 別表NS(x, 21)
                    sql += "," & 別表NS(x, 28)
                    sql += "," & 別表NS(x, 29)
                    sql += "," & 別表NS(x, 30)
                    sql += "," & 別表NS(x, 31)
                    sql += "," & 別表NS(x, 38)
                    sql += "," & 別表NS(x, 39)
                    sql += "," & 別表NS(x, 40)
                    sql += "," & 別表NS(x, 41)
                    sql += "," & 別表NS(x, 48)
                    sql += "," & 別表NS(x, 49)
                    sql += "," & 別表NS(x, 50)
                    sql += "," & 別表NS(x, 51)
                    sql += "," & 別表NS(x, 58)
                    sql += "," & 別表NS(x, 59)
                    sql += "," & 別表NS(x, 60)
                    sql += "," & 別表NS(x, 61)
                    sql += "," & 別表NS(x, 68)
                    sql += "," & 別表NS(x, 69)
                    sql += "," & 別表NS(x, 70)
                    sql += "," & 別表NS(x, 71)
                    sql += "," & 別表NS(x, 88)
                    sql += "," & 別表NS(x, 89)
                    sql += "," & 別表NS(x, 90)
                    sql += "," & 別表NS(x, 91)
                    ' N_200 is escaped exactly as in the UPDATE, so both paths store identical
                    ' text.
                    sql += ", '" + Replace(別表NS(x, 106), "'", "''") + "'"
                    sql += "," & 別表NS(x, 108)
                    sql += "," & 別表NS(x, 109)
                    sql += "," & 別表NS(x, 110)
                    sql += "," & 別表NS(x, 111)
                    sql += "," & 別表NS(x, 112)
                    sql += "," & 別表NS(x, 113)
                    sql += "," & 別表NS(x, 114)
                    sql += "," & 別表NS(x, 115)
                    sql += "," & 別表NS(x, 116)
                    ' The same date cut-off as in the UPDATE applies: 0 from 2012-06-01 onward,
                    ' otherwise column 117.
                    sql &= "," & If(dt.ToString("yyyyMMdd") >= "20120601", 0, 別表NS(x, 117))
                    sql += "," & 別表NS(x, 122)
                    sql += "," & 別表NS(x, 123)
                    sql += "," & 別表NS(x, 124)
                    sql += "," & 別表NS(x, 125)
                    sql += "," & 別表NS(x, 126)
                    sql += "," & 別表NS(x, 127)
                    sql += "," & 別表NS(x, 128)
                    sql += "," & 別表NS(x, 129)
                    sql += "," & 別表NS(x, 130)
                    sql += "," & 別表NS(x, 131)
                    sql += "," & 別表NS(x, 132)
                    sql += "," & 別表NS(x, 133)
                    ' Columns 118 to 121 appear here, after 133, to line up with N_91A to N_94A in
                    ' the column list.
                    sql += "," & 別表NS(x, 118)
                    sql += "," & 別表NS(x, 119)
                    sql += "," & 別表NS(x, 120)
                    sql += "," & 別表NS(x, 121)
                    sql += "," & 別表NS(x, 134)
                    sql += "," & 別表NS(x, 135)
                    sql += "," & 別表NS(x, 136)
                    sql += "," & 別表NS(x, 137)
                    sql += "," & 別表NS(x, 138)
                    sql += "," & 別表NS(x, 139)
                    sql += "," & 別表NS(x, 140)
                    ' The month for N_900 is derived again exactly as in the UPDATE, using the
                    ' same -3 or -2 rule at 2002-06-01.
                    sql += "," & If(dt.ToString("yyyyMMdd") >= "20020601", DateTime.Parse(HIdukeWA(dt, -3, "M")).ToString("MM"), DateTime.Parse(HIdukeWA(dt, -2, "M")).ToString("MM"))
                    sql += ", '" + Replace(別表NS(x, 142), "'", "''") + "'"
                    sql += ", '" + Replace(別表NS(x, 143), "'", "''") + "'"
                    sql += ", '" + Replace(別表NS(x, 144), "'", "''") + "'"
                    sql += "," & 別表NS(x, 145)
                    ' These zeros fill N_1 through N_100 in column-list order. Their count must
                    ' equal that list, or the database rejects the INSERT.
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    sql += ")"

                    ' The result of the INSERT is not inspected; only an exception from it stops
                    ' the loop.
                    db.ExecuteSql5(sql)

                End If

            Next
        Catch ex As Exception
            ' The original exception is kept as the inner exception, and the message gains this
            ' method's name. Rows written before the failing one were already sent, each in its
            ' own statement, so they are not undone here.
            Throw New Exception(" FDGNIS09 " + ex.Message, ex)
        End Try

        ' This line is reached only after every row up to the first blank key has been written
        ' without an exception.
        flag = True

        Return flag

    End Function

End Class
End Namespace
