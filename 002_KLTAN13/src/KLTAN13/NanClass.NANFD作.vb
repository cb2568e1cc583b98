' Rebuilds rows of 月年有無表 from the rows selected in SRTWKDSP, one target row per selected row. For
' each source row, NANFD作 turns NENDO into a January 1 date using one of two offsets read from
' settings, ranks HCD into 順位, and sets 21 flags from Exist checks against 21 tables that share
' one NENDO, TCD and HCD condition. It first tries an UPDATE keyed on NENDO, TCD, HCD and DIV = 2,
' and only when that returns zero does it build an INSERT with the flags worked out again.
' db.Connect comes before the query, and db.Disconnect and db.Dispose run in Finally, so every
' statement in between depends on that order.
Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class NanClass
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Walks every selected source row and either refreshes or creates its DIV = 2 row, so the
    ''' target ends up with one row per NENDO, TCD and HCD. It returns True whenever it finishes;
    ''' any failure inside the Try is rethrown, never reported as False.
    ''' </summary>
    Public Function NANFD作() As Boolean
        'データセット
        Dim sqlstr As String = ""
        ' Declared outside the Try so that Dispose can reach it after the loop; it is only
        ' assigned once the query runs.
        Dim dr As OdbcDataReader = Nothing
        ' Used only to read the two year offsets below.
        Dim cmCmn As New ClsCommon

        '以下変数
        Dim lwTmp As Long = CLng(cmCmn.Refer("WORK変数", "和暦西暦変換変数", "", ""))  '変換変数(平成だと1988,S都市部0利根3,S都市部0県参5)
        ' Second offset, used for NENDO values below 20; it is also read outside the Try, with the
        ' same failure behaviour as the line above.
        Dim lwTmp2 As Long = CLng(cmCmn.Refer("WORK変数", "和暦西暦変数年", "", "")) '変換変数(平成だと0000'西暦)

        ' Everything from the query to the last INSERT sits in this block, so any error gets the
        ' method-name prefix from the Catch.
        Try
            sqlstr = ""
            ' Only rows with SEL = 1 and YMKIND = '2' are processed; every other source row leaves
            ' 月年有無表 untouched.
            sqlstr += " SELECT * FROM SRTWKDSP"
            sqlstr += "  WHERE SEL=1 AND YMKIND='2'"
            ' The connection name is passed as a literal, and all later Exist checks and
            ' statements run between this call and the Finally block.
            Call db.Connect("kokuho")
            ' The reader stays open while each row's Exist checks and update or insert run inside
            ' the loop.
            dr = db.ExecuteSql2(sqlstr, -1)

            ' With no matching rows the loop is skipped, nothing is written, and the method still
            ' returns True.
            If dr.HasRows Then
                While dr.Read
                    ' Reset for each source row, so TOTAL counts only the flags of the current
                    ' row.
                    Dim lwTotal As Integer = 0
                    Dim daNendo As Date = Nothing

                    ' NENDO is read as text and parsed; a non-integer value throws
                    ' FormatException, which the Catch wraps. The value 20 is the cut-off between
                    ' the two offsets: 20 and above use lwTmp, below 20 use lwTmp2.
                    If Integer.Parse(CStr(dr("NENDO"))) >= 20 Then
                        ' Example: with lwTmp = 1988 and NENDO = 25, the sum 2013 formats as 2013
                        ' and the date becomes 2013/01/01. The "0000" format pads short sums, so a
                        ' sum of 812 gives 0812/01/01.
                        daNendo = Date.Parse((lwTmp + Integer.Parse(CStr(dr("NENDO")))).ToString("0000") + "/" + "01" + "/" + "01")
                    Else
                        ' Example: with lwTmp2 = 2000 and NENDO = 3, the sum 2003 gives
                        ' 2003/01/01. The month and day are always January 1.
                        daNendo = Date.Parse((lwTmp2 + Integer.Parse(CStr(dr("NENDO")))).ToString("0000") + "/" + "01" + "/" + "01")
                    End If

                    '削除完了／対象分をUPDATE
                    sqlstr = ""
                    ' The SET list gives a value for every column the INSERT below fills, so a row
                    ' is written the same way whichever path runs.
                    sqlstr += "UPDATE 月年有無表"
                    ' daNendo is turned into text when it is joined into the string. The same text
                    ' is reused in each Exist condition and in the WHERE clause, so the flags and
                    ' the key always describe the same year.
                    sqlstr += "   SET NENDO = '" + daNendo + "'"
                    sqlstr += "      ,TUKI  = Null"
                    ' TCD and HCD are parsed as integers before being written, so non-numeric
                    ' values throw here rather than reaching the statement.
                    sqlstr += "      ,TCD   = " + Integer.Parse(CStr(dr("TCD"))).ToString
                    ' The rank is derived only from HCD: 0 gives 3, 888 gives 2, 900 to 999 gives
                    ' 1, and anything else gives 0. For example, HCD 950 gives 1 and HCD 1000
                    ' gives 0. The INSERT repeats the same mapping, so a change here must be made
                    ' there too.
                    sqlstr += "      ,順位  = "
                    If dr("HCD") = 0 Then
                        sqlstr += "3"
                    ElseIf dr("HCD") = 888 Then
                        sqlstr += "2"
                    ElseIf dr("HCD") >= 900 And dr("hcd") <= 999 Then
                        sqlstr += "1"
                    Else
                        sqlstr += "0"
                    End If
                    ' HCD is also part of the WHERE key, so this assignment writes back the value
                    ' the row was matched on.
                    sqlstr += "      ,HCD   = " + Integer.Parse(CStr(dr("HCD"))).ToString
                    ' DIV is fixed at 2, matching the DIV = 2 condition in the WHERE clause, so an
                    ' update never moves a row to another DIV.
                    sqlstr += "      ,DIV   = 2"
                    sqlstr += "      ,FLG01 = "
                    ' FLG01 to FLG21 all follow this pattern: a flag becomes 1 and lwTotal goes up
                    ' by one when Exist returns True for the named table, with the row's NENDO,
                    ' TCD and HCD as the condition. Each flag is tied to one fixed table, and the
                    ' INSERT checks the same tables in the same order.
                    If Exist(1, "NENA0", "HCD", "NENDO = '" + daNendo + "' And TCD = " + Integer.Parse(CStr(dr("TCD"))).ToString + " And HCD = " + Integer.Parse(CStr(dr("HCD"))).ToString) = True Then
                        sqlstr += "1"
                        lwTotal += 1
                    Else
                        sqlstr += "0"
                    End If
                    sqlstr += "      ,FLG02 = "
                    ' FLG02 uses the same test and condition against NENB0.
                    If Exist(1, "NENB0", "HCD", "NENDO = '" + daNendo + "' And TCD = " + Integer.Parse(CStr(dr("TCD"))).ToString + " And HCD = " + Integer.Parse(CStr(dr("HCD"))).ToString) = True Then
                        sqlstr += "1"
                        lwTotal += 1
                    Else
                        sqlstr += "0"
                    End If
                    sqlstr += "      ,FLG03 = "
                    ' FLG03 uses the same test against NENB2; the table names do not run in
                    ' alphabetical order, so the flag number, not the name, sets the position.
                    If Exist(1, "NENB2", "HCD", "NENDO = '" + daNendo + "' And TCD = " + Integer.Parse(CStr(dr("TCD"))).ToString + " And HCD = " + Integer.Parse(CStr(dr("HCD"))).ToString) = True Then
                        sqlstr += "1"
                        lwTotal += 1
                    Else
                        sqlstr += "0"
                    End If
                    sqlstr += "      ,FLG04 = "
                    If Exist(1, "NENC0", "HCD", "NENDO = '" + daNendo + "' And TCD = " + Integer.Parse(CStr(dr("TCD"))).ToString + " And HCD = " + Integer.Parse(CStr(dr("HCD"))).ToString) = True Then
                        sqlstr += "1"
                        lwTotal += 1
                    Else
                        sqlstr += "0"
                    End If
                    sqlstr += "      ,FLG05 = "
                    If Exist(1, "NEND0", "HCD", "NENDO = '" + daNendo + "' And TCD = " + Integer.Parse(CStr(dr("TCD"))).ToString + " And HCD = " + Integer.Parse(CStr(dr("HCD"))).ToString) = True Then
                        sqlstr += "1"
                        lwTotal += 1
                    Else
                        sqlstr += "0"
                    End If
                    sqlstr += "      ,FLG06 = "
                    ' FLG06 uses the same test against NENE0.
                    If Exist(1, "NENE0", "HCD", "NENDO = '" + daNendo + "' And TCD = " + Integer.Parse(CStr(dr("TCD"))).ToString + " And HCD = " + Integer.Parse(CStr(dr("HCD"))).ToString) = True Then
                        sqlstr += "1"
                        lwTotal += 1
                    Else
                        sqlstr += "0"
                    End If
                    sqlstr += "      ,FLG07 = "
                    If Exist(1, "NENF0", "HCD", "NENDO = '" + daNendo + "' And TCD = " + Integer.Parse(CStr(dr("TCD"))).ToString + " And HCD = " + Integer.Parse(CStr(dr("HCD"))).ToString) = True Then
                        sqlstr += "1"
                        lwTotal += 1
                    Else
                        sqlstr += "0"
                    End If
                    sqlstr += "      ,FLG08 = "
                    If Exist(1, "NENG0", "HCD", "NENDO = '" + daNendo + "' And TCD = " + Integer.Parse(CStr(dr("TCD"))).ToString + " And HCD = " + Integer.Parse(CStr(dr("HCD"))).ToString) = True Then
                        sqlstr += "1"
                        lwTotal += 1
                    Else
                        sqlstr += "0"
                    End If
                    sqlstr += "      ,FLG09 = "
                    ' FLG09 uses the same test against NENB3, which sits after the NENA0 to NENG0
                    ' group.
                    If Exist(1, "NENB3", "HCD", "NENDO = '" + daNendo + "' And TCD = " + Integer.Parse(CStr(dr("TCD"))).ToString + " And HCD = " + Integer.Parse(CStr(dr("HCD"))).ToString) = True Then
                        sqlstr += "1"
                        lwTotal += 1
                    Else
                        sqlstr += "0"
                    End If
                    sqlstr += "      ,FLG10 = "
                    If Exist(1, "NENE2", "HCD", "NENDO = '" + daNendo + "' And TCD = " + Integer.Parse(CStr(dr("TCD"))).ToString + " And HCD = " + Integer.Parse(CStr(dr("HCD"))).ToString) = True Then
                        sqlstr += "1"
                        lwTotal += 1
                    Else
                        sqlstr += "0"
                    End If
                    sqlstr += "      ,FLG11 = "
                    If Exist(1, "NENE3", "HCD", "NENDO = '" + daNendo + "' And TCD = " + Integer.Parse(CStr(dr("TCD"))).ToString + " And HCD = " + Integer.Parse(CStr(dr("HCD"))).ToString) = True Then
                        sqlstr += "1"
                        lwTotal += 1
                    Else
                        sqlstr += "0"
                    End If
                    sqlstr += "      ,FLG12 = "
                    ' FLG12 to FLG14 use the two-digit tables NENC02, NENC03 and NENC04, in that
                    ' order.
                    If Exist(1, "NENC02", "HCD", "NENDO = '" + daNendo + "' And TCD = " + Integer.Parse(CStr(dr("TCD"))).ToString + " And HCD = " + Integer.Parse(CStr(dr("HCD"))).ToString) = True Then
                        sqlstr += "1"
                        lwTotal += 1
                    Else
                        sqlstr += "0"
                    End If
                    sqlstr += "      ,FLG13 = "
                    If Exist(1, "NENC03", "HCD", "NENDO = '" + daNendo + "' And TCD = " + Integer.Parse(CStr(dr("TCD"))).ToString + " And HCD = " + Integer.Parse(CStr(dr("HCD"))).ToString) = True Then
                        sqlstr += "1"
                        lwTotal += 1
                    Else
                        sqlstr += "0"
                    End If
                    sqlstr += "      ,FLG14 = "
                    If Exist(1, "NENC04", "HCD", "NENDO = '" + daNendo + "' And TCD = " + Integer.Parse(CStr(dr("TCD"))).ToString + " And HCD = " + Integer.Parse(CStr(dr("HCD"))).ToString) = True Then
                        sqlstr += "1"
                        lwTotal += 1
                    Else
                        sqlstr += "0"
                    End If
                    sqlstr += "      ,FLG15 = "
                    ' FLG15 to FLG17 use NENF02, NENF03 and NENF04, in that order.
                    If Exist(1, "NENF02", "HCD", "NENDO = '" + daNendo + "' And TCD = " + Integer.Parse(CStr(dr("TCD"))).ToString + " And HCD = " + Integer.Parse(CStr(dr("HCD"))).ToString) = True Then
                        sqlstr += "1"
                        lwTotal += 1
                    Else
                        sqlstr += "0"
                    End If
                    sqlstr += "      ,FLG16 = "
                    If Exist(1, "NENF03", "HCD", "NENDO = '" + daNendo + "' And TCD = " + Integer.Parse(CStr(dr("TCD"))).ToString + " And HCD = " + Integer.Parse(CStr(dr("HCD"))).ToString) = True Then
                        sqlstr += "1"
                        lwTotal += 1
                    Else
                        sqlstr += "0"
                    End If
                    sqlstr += "      ,FLG17 = "
                    If Exist(1, "NENF04", "HCD", "NENDO = '" + daNendo + "' And TCD = " + Integer.Parse(CStr(dr("TCD"))).ToString + " And HCD = " + Integer.Parse(CStr(dr("HCD"))).ToString) = True Then
                        sqlstr += "1"
                        lwTotal += 1
                    Else
                        sqlstr += "0"
                    End If
                    sqlstr += "      ,FLG18 = "
                    ' FLG18 uses NENB4, and FLG19 and FLG20 then use NENC05 and NENF05.
                    If Exist(1, "NENB4", "HCD", "NENDO = '" + daNendo + "' And TCD = " + Integer.Parse(CStr(dr("TCD"))).ToString + " And HCD = " + Integer.Parse(CStr(dr("HCD"))).ToString) = True Then
                        sqlstr += "1"
                        lwTotal += 1
                    Else
                        sqlstr += "0"
                    End If
                    sqlstr += "      ,FLG19 = "
                    If Exist(1, "NENC05", "HCD", "NENDO = '" + daNendo + "' And TCD = " + Integer.Parse(CStr(dr("TCD"))).ToString + " And HCD = " + Integer.Parse(CStr(dr("HCD"))).ToString) = True Then
                        sqlstr += "1"
                        lwTotal += 1
                    Else
                        sqlstr += "0"
                    End If
                    sqlstr += "      ,FLG20 = "
                    If Exist(1, "NENF05", "HCD", "NENDO = '" + daNendo + "' And TCD = " + Integer.Parse(CStr(dr("TCD"))).ToString + " And HCD = " + Integer.Parse(CStr(dr("HCD"))).ToString) = True Then
                        sqlstr += "1"
                        lwTotal += 1
                    Else
                        sqlstr += "0"
                    End If
                    sqlstr += "      ,FLG21 = "
                    ' FLG21 uses NENB02; it is the last of the 21 checks, so lwTotal is final
                    ' after this block.
                    If Exist(1, "NENB02", "HCD", "NENDO = '" + daNendo + "' And TCD = " + Integer.Parse(CStr(dr("TCD"))).ToString + " And HCD = " + Integer.Parse(CStr(dr("HCD"))).ToString) = True Then
                        sqlstr += "1"
                        lwTotal += 1
                    Else
                        sqlstr += "0"
                    End If
                    ' TOTAL is the number of flags set to 1 and ranges from 0 to 21. Example: if
                    ' only NENA0 and NENC02 match, FLG01 and FLG12 are 1 and TOTAL is 2.
                    sqlstr += "      ,TOTAL = " + lwTotal.ToString
                    ' 削除後TOTAL is reset to 0 on every refresh, whatever it held before.
                    sqlstr += "      ,削除後TOTAL = 0"


                    ' The key is NENDO, TCD, HCD and DIV = 2, built from the same values as the
                    ' SET list, so the statement can only touch this row's own record.
                    sqlstr += " WHERE NENDO = '" + daNendo + "'"
                    sqlstr += "   AND TCD   = " + Integer.Parse(CStr(dr("TCD"))).ToString
                    sqlstr += "   AND HCD   = " + Integer.Parse(CStr(dr("HCD"))).ToString
                    sqlstr += "   AND DIV   = 2"
                    ' The call's result decides the path: zero means the INSERT below is built,
                    ' and any other value ends the work for this row.
                    If db.ExecuteSql5(sqlstr, -1) = 0 Then
                        ' The update path has already added its matches to lwTotal, so without
                        ' this reset every match would be counted twice. For example, 3 matching
                        ' tables would store TOTAL as 6.
                        lwTotal = 0
                        '見つからない場合はINSERT
                        sqlstr = ""
                        ' The column list and the value list below must stay in step: 29 columns
                        ' (6 key and rank columns, FLG01 to FLG21, TOTAL and 削除後TOTAL) and 29
                        ' values, in the same order.
                        sqlstr += "INSERT INTO 月年有無表"
                        sqlstr += "  ("
                        sqlstr += "   NENDO"
                        sqlstr += "   ,TUKI"
                        sqlstr += "   ,TCD"
                        sqlstr += "   ,順位"
                        sqlstr += "   ,HCD"
                        sqlstr += "   ,DIV"
                        sqlstr += "   ,FLG01"
                        sqlstr += "   ,FLG02"
                        sqlstr += "   ,FLG03"
                        sqlstr += "   ,FLG04"
                        sqlstr += "   ,FLG05"
                        sqlstr += "   ,FLG06"
                        sqlstr += "   ,FLG07"
                        sqlstr += "   ,FLG08"
                        sqlstr += "   ,FLG09"
                        sqlstr += "   ,FLG10"
                        sqlstr += "   ,FLG11"
                        sqlstr += "   ,FLG12"
                        sqlstr += "   ,FLG13"
                        sqlstr += "   ,FLG14"
                        sqlstr += "   ,FLG15"
                        sqlstr += "   ,FLG16"
                        sqlstr += "   ,FLG17"
                        sqlstr += "   ,FLG18"
                        sqlstr += "   ,FLG19"
                        sqlstr += "   ,FLG20"
                        sqlstr += "   ,FLG21"
                        sqlstr += "   ,TOTAL"
                        sqlstr += "   ,削除後TOTAL"
                        sqlstr += ") Values  ("
                        ' Same date text as the UPDATE and the Exist conditions, followed by a
                        ' Null for TUKI, matching the UPDATE.
                        sqlstr += "'" + daNendo + "'"
                        sqlstr += ",Null"
                        sqlstr += "," + Integer.Parse(CStr(dr("TCD"))).ToString
                        sqlstr += ","
                        ' The same rank mapping as in the UPDATE: 0 gives 3, 888 gives 2, 900 to
                        ' 999 gives 1, and anything else gives 0.
                        If dr("HCD") = 0 Then
                            sqlstr += "3"
                        ElseIf dr("HCD") = 888 Then
                            sqlstr += "2"
                        ElseIf dr("HCD") >= 900 And dr("hcd") <= 999 Then
                            sqlstr += "1"
                        Else
                            sqlstr += "0"
                        End If
                        sqlstr += "," + Integer.Parse(CStr(dr("HCD"))).ToString
                        ' DIV is 2, so a later run of this method finds this row through the
                        ' UPDATE's DIV = 2 condition.
                        sqlstr += ",2"
                        ' Each flag value carries its own leading comma, because the DIV value
                        ' before it ends without one. The 21 checks repeat the UPDATE's table
                        ' order, so FLG01 gets the NENA0 result and FLG21 the NENB02 result.
                        If Exist(1, "NENA0", "HCD", "NENDO = '" + daNendo + "' And TCD = " + Integer.Parse(CStr(dr("TCD"))).ToString + " And HCD = " + Integer.Parse(CStr(dr("HCD"))).ToString) = True Then
                            sqlstr += ",1"
                            lwTotal += 1
                        Else
                            sqlstr += ",0"
                        End If
                        If Exist(1, "NENB0", "HCD", "NENDO = '" + daNendo + "' And TCD = " + Integer.Parse(CStr(dr("TCD"))).ToString + " And HCD = " + Integer.Parse(CStr(dr("HCD"))).ToString) = True Then
                            sqlstr += ",1"
                            lwTotal += 1
                        Else
                            sqlstr += ",0"
                        End If
                        If Exist(1, "NENB2", "HCD", "NENDO = '" + daNendo + "' And TCD = " + Integer.Parse(CStr(dr("TCD"))).ToString + " And HCD = " + Integer.Parse(CStr(dr("HCD"))).ToString) = True Then
                            sqlstr += ",1"
                            lwTotal += 1
                        Else
                            sqlstr += ",0"
                        End If
                        If Exist(1, "NENC0", "HCD", "NENDO = '" + daNendo + "' And TCD = " + Integer.Parse(CStr(dr("TCD"))).ToString + " And HCD = " + Integer.Parse(CStr(dr("HCD"))).ToString) = True Then
                            sqlstr += ",1"
                            lwTotal += 1
                        Else
                            sqlstr += ",0"
                        End If
                        If Exist(1, "NEND0", "HCD", "NENDO = '" + daNendo + "' And TCD = " + Integer.Parse(CStr(dr("TCD"))).ToString + " And HCD = " + Integer.Parse(CStr(dr("HCD"))).ToString) = True Then
                            sqlstr += ",1"
                            lwTotal += 1
                        Else
                            sqlstr += ",0"
                        End If
                        If Exist(1, "NENE0", "HCD", "NENDO = '" + daNendo + "' And TCD = " + Integer.Parse(CStr(dr("TCD"))).ToString + " And HCD = " + Integer.Parse(CStr(dr("HCD"))).ToString) = True Then
                            sqlstr += ",1"
                            lwTotal += 1
                        Else
                            sqlstr += ",0"
                        End If
                        If Exist(1, "NENF0", "HCD", "NENDO = '" + daNendo + "' And TCD = " + Integer.Parse(CStr(dr("TCD"))).ToString + " And HCD = " + Integer.Parse(CStr(dr("HCD"))).ToString) = True Then
                            sqlstr += ",1"
                            lwTotal += 1
                        Else
                            sqlstr += ",0"
                        End If
                        If Exist(1, "NENG0", "HCD", "NENDO = '" + daNendo + "' And TCD = " + Integer.Parse(CStr(dr("TCD"))).ToString + " And HCD = " + Integer.Parse(CStr(dr("HCD"))).ToString) = True Then
                            sqlstr += ",1"
                            lwTotal += 1
                        Else
                            sqlstr += ",0"
                        End If
                        If Exist(1, "NENB3", "HCD", "NENDO = '" + daNendo + "' And TCD = " + Integer.Parse(CStr(dr("TCD"))).ToString + " And HCD = " + Integer.Parse(CStr(dr("HCD"))).ToString) = True Then
                            sqlstr += ",1"
                            lwTotal += 1
                        Else
                            sqlstr += ",0"
                        End If
                        If Exist(1, "NENE2", "HCD", "NENDO = '" + daNendo + "' And TCD = " + Integer.Parse(CStr(dr("TCD"))).ToString + " And HCD = " + Integer.Parse(CStr(dr("HCD"))).ToString) = True Then
                            sqlstr += ",1"
                            lwTotal += 1
                        Else
                            sqlstr += ",0"
                        End If
                        If Exist(1, "NENE3", "HCD", "NENDO = '" + daNendo + "' And TCD = " + Integer.Parse(CStr(dr("TCD"))).ToString + " And HCD = " + Integer.Parse(CStr(dr("HCD"))).ToString) = True Then
                            sqlstr += ",1"
                            lwTotal += 1
                        Else
                            sqlstr += ",0"
                        End If
                        ' NENC02 here fills FLG12, the same position it holds in the UPDATE.
                        If Exist(1, "NENC02", "HCD", "NENDO = '" + daNendo + "' And TCD = " + Integer.Parse(CStr(dr("TCD"))).ToString + " And HCD = " + Integer.Parse(CStr(dr("HCD"))).ToString) = True Then
                            sqlstr += ",1"
                            lwTotal += 1
                        Else
                            sqlstr += ",0"
                        End If
                        If Exist(1, "NENC03", "HCD", "NENDO = '" + daNendo + "' And TCD = " + Integer.Parse(CStr(dr("TCD"))).ToString + " And HCD = " + Integer.Parse(CStr(dr("HCD"))).ToString) = True Then
                            sqlstr += ",1"
                            lwTotal += 1
                        Else
                            sqlstr += ",0"
                        End If
                        If Exist(1, "NENC04", "HCD", "NENDO = '" + daNendo + "' And TCD = " + Integer.Parse(CStr(dr("TCD"))).ToString + " And HCD = " + Integer.Parse(CStr(dr("HCD"))).ToString) = True Then
                            sqlstr += ",1"
                            lwTotal += 1
                        Else
                            sqlstr += ",0"
                        End If
                        If Exist(1, "NENF02", "HCD", "NENDO = '" + daNendo + "' And TCD = " + Integer.Parse(CStr(dr("TCD"))).ToString + " And HCD = " + Integer.Parse(CStr(dr("HCD"))).ToString) = True Then
                            sqlstr += ",1"
                            lwTotal += 1
                        Else
                            sqlstr += ",0"
                        End If
                        If Exist(1, "NENF03", "HCD", "NENDO = '" + daNendo + "' And TCD = " + Integer.Parse(CStr(dr("TCD"))).ToString + " And HCD = " + Integer.Parse(CStr(dr("HCD"))).ToString) = True Then
                            sqlstr += ",1"
                            lwTotal += 1
                        Else
                            sqlstr += ",0"
                        End If
                        If Exist(1, "NENF04", "HCD", "NENDO = '" + daNendo + "' And TCD = " + Integer.Parse(CStr(dr("TCD"))).ToString + " And HCD = " + Integer.Parse(CStr(dr("HCD"))).ToString) = True Then
                            sqlstr += ",1"
                            lwTotal += 1
                        Else
                            sqlstr += ",0"
                        End If
                        ' NENB4 here fills FLG18, keeping the same position as in the UPDATE.
                        If Exist(1, "NENB4", "HCD", "NENDO = '" + daNendo + "' And TCD = " + Integer.Parse(CStr(dr("TCD"))).ToString + " And HCD = " + Integer.Parse(CStr(dr("HCD"))).ToString) = True Then
                            sqlstr += ",1"
                            lwTotal += 1
                        Else
                            sqlstr += ",0"
                        End If
                        If Exist(1, "NENC05", "HCD", "NENDO = '" + daNendo + "' And TCD = " + Integer.Parse(CStr(dr("TCD"))).ToString + " And HCD = " + Integer.Parse(CStr(dr("HCD"))).ToString) = True Then
                            sqlstr += ",1"
                            lwTotal += 1
                        Else
                            sqlstr += ",0"
                        End If
                        If Exist(1, "NENF05", "HCD", "NENDO = '" + daNendo + "' And TCD = " + Integer.Parse(CStr(dr("TCD"))).ToString + " And HCD = " + Integer.Parse(CStr(dr("HCD"))).ToString) = True Then
                            sqlstr += ",1"
                            lwTotal += 1
                        Else
                            sqlstr += ",0"
                        End If
                        ' The last flag, FLG21, is checked against NENB02, so lwTotal is complete
                        ' once this block ends.
                        If Exist(1, "NENB02", "HCD", "NENDO = '" + daNendo + "' And TCD = " + Integer.Parse(CStr(dr("TCD"))).ToString + " And HCD = " + Integer.Parse(CStr(dr("HCD"))).ToString) = True Then
                            sqlstr += ",1"
                            lwTotal += 1
                        Else
                            sqlstr += ",0"
                        End If


                        ' TOTAL is the recount made after the reset, so it matches the flags in
                        ' this INSERT. The 0 that follows fills 削除後TOTAL.
                        sqlstr += "," + lwTotal.ToString
                        sqlstr += ",0"
                        sqlstr += ")"
                        ' The return value is not checked here; the loop goes on to the next
                        ' source row either way.
                        db.ExecuteSql5(sqlstr, -1)

                    End If
                End While
            End If

            ' Only reached when the loop finishes; after an exception, control goes straight to
            ' the Catch and then to Finally.
            dr.Dispose()

        Catch ex As Exception
            ' The message gets the method name as a prefix, and the original exception is kept as
            ' the inner exception for the caller.
            Throw New Exception("NANFD作 " + ex.Message, ex)
        Finally
            ' Placed in Finally so it runs both after a normal finish and after the rethrow above.
            Call db.Disconnect()
            Call db.Dispose()
        End Try
        ' Reached only when no exception was thrown, so callers can treat True as success and a
        ' thrown exception as failure.
        Return True

    End Function

End Class

End Namespace
