' Recomputes the 21 presence flags and their total on rows of 月年有無表 for one TCD, a NENDO range and
' DIV '2', optionally narrowed by the SEL column of 保険者マスタ. A SELECT reader yields the target
' rows. For each row, 21 Exist checks on that row's NENDO, TCD and HCD set each FLG column to 1 or
' 0, the count of 1s goes to TOTAL and 削除後TOTAL is reset to 0. One UPDATE keyed on NENDO, TCD, HCD
' and DIV then writes these values back. Two overloads do the same work: the first connects,
' disconnects and disposes the class member db against "kokuho" itself, and the second runs on a
' connection object the caller supplies. Both return True when they finish and rethrow any error
' with the prefix "NS削4 ".
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class NanClass
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Self-contained overload that manages its own connection. gTCD fixes the group, gSYYYY and
    ''' gEYYYY bound NENDO through SQL BETWEEN, which includes both ends, and g選択 chooses whether
    ''' the 保険者マスタ SEL filter applies.
    ''' </summary>
    Function NS削4(
                   ByVal gTCD As Integer,
                   ByVal gSYYYY As Date,
                   ByVal gEYYYY As Date,
                   ByVal g選択 As Integer) _
                          As Boolean

        '----------------------------------------------------------
        ' 月年有無表 過去データqueryCriteria
        '----------------------------------------------------------
        Dim strSQL As String = ""
        ' Holds the SELECT result, read one row at a time while each UPDATE is built from the
        ' current row's NENDO, TCD, HCD and DIV.
        Dim OdrD As System.Data.Odbc.OdbcDataReader = Nothing

        Dim cm As New ClsCommon
        Try
            strSQL = ""
            strSQL = strSQL & " SELECT * FROM 月年有無表 as t1"
            ' AND binds tighter than OR, so the tail reads (g選択 = 0) OR (SEL = 1 AND g選択 = 1).
            ' With g選択 = 0, every row for this TCD, range and DIV '2' is taken. With 1, only rows
            ' whose 保険者マスタ entry for the same TCD and HCD has SEL = 1 are taken. Any other value,
            ' say 2, makes both sides false, so nothing is selected and the method returns True
            ' having changed nothing. The dates go into the text as their string conversion inside
            ' quotes, and g選択 is inlined as a bare number.
            strSQL = strSQL & "  WHERE t1.NENDO " &
                                   "between '" & gSYYYY & "'" &
                                       " AND '" & gEYYYY & "'" &
                                       " AND TCD=" & gTCD &
                                       " AND t1.DIV='2'" &
                                       " AND ((" & g選択 & "  = 0) OR " &
                                                "(SELECT SEL FROM 保険者マスタ " &
                                                  "WHERE TCD=t1.TCD AND HCD=t1.HCD) =1" &
                                              " AND " & g選択 & "=1) "

            ' Connects before the first query. The Finally below disconnects and disposes db on
            ' both success and failure, so each call is one complete connect-use-close cycle.
            db.Connect("kokuho")
            OdrD = db.ExecuteSql2(strSQL, -1)

            ' An empty result skips the loop entirely and leaves the table untouched.
            If OdrD.HasRows = True Then

                Do Until OdrD.Read = False
                    ' Reset for each row so that TOTAL counts only this row's matches. It ends
                    ' between 0 and 21.
                    Dim CreateFLG As Integer = 0

                    ''----------------------------------------------------------
                    ''当年度のデータが存在している場合、更新処理
                    ''----------------------------------------------------------
                    strSQL = ""
                    ' One UPDATE is rebuilt from scratch for each selected row. All 21 flags are
                    ' assigned every time, so a flag that was 1 becomes 0 when its table no longer
                    ' matches.
                    strSQL = strSQL & "UPDATE 月年有無表"

                    strSQL = strSQL & "   SET FLG01 = "
                    ' The condition carries NENDO, TCD and HCD, with HCD also given as a separate
                    ' argument. Rows of the same year and group that differ in HCD therefore get
                    ' their own conditions for every table.
                    If Exist(1, "NENA0", "HCD", "NENDO='" & OdrD("NENDO") & "' AND TCD=" & OdrD("TCD") & " AND HCD=" & OdrD("HCD")) Then
                        strSQL = strSQL & "1"
                        CreateFLG = CreateFLG + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL = strSQL & "   ,FLG02 = "
                    If Exist(1, "NENB0", "HCD", "NENDO='" & OdrD("NENDO") & "' AND TCD=" & OdrD("TCD") & " AND HCD=" & OdrD("HCD")) Then
                        strSQL = strSQL & "1"
                        CreateFLG = CreateFLG + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL = strSQL & "   ,FLG03 = "
                    If Exist(1, "NENB2", "HCD", "NENDO='" & OdrD("NENDO") & "' AND TCD=" & OdrD("TCD") & " AND HCD=" & OdrD("HCD")) Then
                        strSQL = strSQL & "1"
                        CreateFLG = CreateFLG + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL = strSQL & "   ,FLG04 = "
                    If Exist(1, "NENC0", "HCD", "NENDO='" & OdrD("NENDO") & "' AND TCD=" & OdrD("TCD") & " AND HCD=" & OdrD("HCD")) Then
                        strSQL = strSQL & "1"
                        CreateFLG = CreateFLG + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL = strSQL & "   ,FLG05 = "
                    If Exist(1, "NEND0", "HCD", "NENDO='" & OdrD("NENDO") & "' AND TCD=" & OdrD("TCD") & " AND HCD=" & OdrD("HCD")) Then
                        strSQL = strSQL & "1"
                        CreateFLG = CreateFLG + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL = strSQL & "   ,FLG06 = "
                    If Exist(1, "NENE0", "HCD", "NENDO='" & OdrD("NENDO") & "' AND TCD=" & OdrD("TCD") & " AND HCD=" & OdrD("HCD")) Then
                        strSQL = strSQL & "1"
                        CreateFLG = CreateFLG + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL = strSQL & "   ,FLG07 = "
                    If Exist(1, "NENF0", "HCD", "NENDO='" & OdrD("NENDO") & "' AND TCD=" & OdrD("TCD") & " AND HCD=" & OdrD("HCD")) Then
                        strSQL = strSQL & "1"
                        CreateFLG = CreateFLG + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL = strSQL & "   ,FLG08 = "
                    If Exist(1, "NENG0", "HCD", "NENDO='" & OdrD("NENDO") & "' AND TCD=" & OdrD("TCD") & " AND HCD=" & OdrD("HCD")) Then
                        strSQL = strSQL & "1"
                        CreateFLG = CreateFLG + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL = strSQL & "   ,FLG09 = "
                    If Exist(1, "NENB3", "HCD", "NENDO='" & OdrD("NENDO") & "' AND TCD=" & OdrD("TCD") & " AND HCD=" & OdrD("HCD")) Then
                        strSQL = strSQL & "1"
                        CreateFLG = CreateFLG + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL = strSQL & "   ,FLG10 = "
                    If Exist(1, "NENE2", "HCD", "NENDO='" & OdrD("NENDO") & "' AND TCD=" & OdrD("TCD") & " AND HCD=" & OdrD("HCD")) Then
                        strSQL = strSQL & "1"
                        CreateFLG = CreateFLG + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL = strSQL & "   ,FLG11 = "
                    If Exist(1, "NENE3", "HCD", "NENDO='" & OdrD("NENDO") & "' AND TCD=" & OdrD("TCD") & " AND HCD=" & OdrD("HCD")) Then
                        strSQL = strSQL & "1"
                        CreateFLG = CreateFLG + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL = strSQL & "   ,FLG12 = "
                    ' The table assigned to each flag is fixed by position in this sequence, not
                    ' by any naming order. For example, FLG12 to FLG17 use NENC02 to NENF04, and
                    ' FLG21 uses NENB02. Swapping a table name here moves its result into a
                    ' different column.
                    If Exist(1, "NENC02", "HCD", "NENDO='" & OdrD("NENDO") & "' AND TCD=" & OdrD("TCD") & " AND HCD=" & OdrD("HCD")) Then
                        strSQL = strSQL & "1"
                        CreateFLG = CreateFLG + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL = strSQL & "   ,FLG13 = "
                    If Exist(1, "NENC03", "HCD", "NENDO='" & OdrD("NENDO") & "' AND TCD=" & OdrD("TCD") & " AND HCD=" & OdrD("HCD")) Then
                        strSQL = strSQL & "1"
                        CreateFLG = CreateFLG + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL = strSQL & "   ,FLG14 = "
                    If Exist(1, "NENC04", "HCD", "NENDO='" & OdrD("NENDO") & "' AND TCD=" & OdrD("TCD") & " AND HCD=" & OdrD("HCD")) Then
                        strSQL = strSQL & "1"
                        CreateFLG = CreateFLG + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL = strSQL & "   ,FLG15 = "
                    If Exist(1, "NENF02", "HCD", "NENDO='" & OdrD("NENDO") & "' AND TCD=" & OdrD("TCD") & " AND HCD=" & OdrD("HCD")) Then
                        strSQL = strSQL & "1"
                        CreateFLG = CreateFLG + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL = strSQL & "   ,FLG16 = "
                    If Exist(1, "NENF03", "HCD", "NENDO='" & OdrD("NENDO") & "' AND TCD=" & OdrD("TCD") & " AND HCD=" & OdrD("HCD")) Then
                        strSQL = strSQL & "1"
                        CreateFLG = CreateFLG + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL = strSQL & "   ,FLG17 = "
                    If Exist(1, "NENF04", "HCD", "NENDO='" & OdrD("NENDO") & "' AND TCD=" & OdrD("TCD") & " AND HCD=" & OdrD("HCD")) Then
                        strSQL = strSQL & "1"
                        CreateFLG = CreateFLG + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL = strSQL & "   ,FLG18 = "
                    If Exist(1, "NENB4", "HCD", "NENDO='" & OdrD("NENDO") & "' AND TCD=" & OdrD("TCD") & " AND HCD=" & OdrD("HCD")) Then
                        strSQL = strSQL & "1"
                        CreateFLG = CreateFLG + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL = strSQL & "   ,FLG19 = "
                    If Exist(1, "NENC05", "HCD", "NENDO='" & OdrD("NENDO") & "' AND TCD=" & OdrD("TCD") & " AND HCD=" & OdrD("HCD")) Then
                        strSQL = strSQL & "1"
                        CreateFLG = CreateFLG + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL = strSQL & "   ,FLG20 = "
                    If Exist(1, "NENF05", "HCD", "NENDO='" & OdrD("NENDO") & "' AND TCD=" & OdrD("TCD") & " AND HCD=" & OdrD("HCD")) Then
                        strSQL = strSQL & "1"
                        CreateFLG = CreateFLG + 1
                    Else
                        strSQL = strSQL & "0"
                    End If


                    strSQL = strSQL & "   ,FLG21 = "
                    If Exist(1, "NENB02", "HCD", "NENDO='" & OdrD("NENDO") & "' AND TCD=" & OdrD("TCD") & " AND HCD=" & OdrD("HCD")) Then
                        strSQL = strSQL & "1"
                        CreateFLG = CreateFLG + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    ' Worked example: if only NENA0, NENC0 and NENB02 report a match, FLG01, FLG04
                    ' and FLG21 get 1, the other 18 flags get 0, and TOTAL = 3.
                    strSQL = strSQL & "   ,TOTAL = " & CreateFLG
                    ' 削除後TOTAL is written as 0 on every updated row, whatever the flags turned out
                    ' to be.
                    strSQL = strSQL & "   ,削除後TOTAL = " & 0

                    '検索条件
                    strSQL = strSQL & " WHERE NENDO = '" & OdrD("NENDO") & "'"
                    ' The key comes from the row just read, and its DIV is '2' because of the
                    ' SELECT filter. Any other rows sharing the same four key values are
                    ' overwritten with the same flags.
                    strSQL = strSQL & "   AND TCD   = " & OdrD("TCD")
                    strSQL = strSQL & "   AND HCD   = " & OdrD("HCD")
                    strSQL = strSQL & "   AND DIV   = '" & OdrD("DIV") & "'"

                    ' Each UPDATE runs while the reader is still positioned on the current SELECT
                    ' row, before the next Read.
                    db.ExecuteSql5(strSQL, -1)

                Loop

            End If
            ' Releases the reader once every selected row has been processed.
            OdrD.Dispose()

        Catch ex As Exception
            ' A failure in the SELECT, an Exist check or an UPDATE is rethrown with "NS削4 "
            ' prefixed to its message and the original kept as InnerException. This method issues
            ' no rollback for rows already updated.
            Throw New Exception("NS削4 " + ex.Message, ex)
        Finally
            ' Runs whether the Try completed or threw, so every call ends with db disconnected and
            ' disposed.
            db.Disconnect()
            db.Dispose()
        End Try

        ' Only reached when no exception escaped. Failures surface as exceptions, never as False.
        Return True

    End Function

    ''' <summary>
    ''' Overload that works on a caller-supplied connection. VB names are case-insensitive, so the
    ''' parameter Db hides the class member db used by the first overload, and every call here goes
    ''' to the passed object. This overload calls neither Connect nor Disconnect, so the
    ''' connection's lifetime belongs to the caller.
    ''' </summary>
    Function NS削4(ByVal Db As OdbcDbIf,
                   ByVal gTCD As Integer,
                   ByVal gSYYYY As Date,
                   ByVal gEYYYY As Date,
                   ByVal g選択 As Integer) _
                          As Boolean

        '----------------------------------------------------------
        ' 月年有無表 過去データqueryCriteria
        '----------------------------------------------------------
        Dim strSQL As String = ""
        Dim OdrD As System.Data.Odbc.OdbcDataReader = Nothing

        Try
            strSQL = ""
            strSQL = strSQL & " SELECT * FROM 月年有無表 as t1"
            ' Same filter text as the first overload, so both select the same rows for the same
            ' arguments, including the empty result when g選択 is neither 0 nor 1.
            strSQL = strSQL & "  WHERE t1.NENDO " &
                                   "between '" & gSYYYY & "'" &
                                       " AND '" & gEYYYY & "'" &
                                       " AND TCD=" & gTCD &
                                       " AND t1.DIV='2'" &
                                       " AND ((" & g選択 & "  = 0) OR " &
                                                "(SELECT SEL FROM 保険者マスタ " &
                                                  "WHERE TCD=t1.TCD AND HCD=t1.HCD) =1" &
                                              " AND " & g選択 & "=1) "

            ' No Connect precedes this call: the query runs on Db in whatever state the caller
            ' left it.
            OdrD = Db.ExecuteSql2(strSQL, -1)

            ' As in the first overload, an empty result skips all updates and the method still
            ' returns True.
            If OdrD.HasRows = True Then

                Do Until OdrD.Read = False
                    Dim CreateFLG As Integer = 0

                    ''----------------------------------------------------------
                    ''当年度のデータが存在している場合、更新処理
                    ''----------------------------------------------------------
                    strSQL = ""
                    strSQL = strSQL & "UPDATE 月年有無表"

                    strSQL = strSQL & "   SET FLG01 = "
                    ' Here Exist also receives Db, so each of the 21 existence checks goes through
                    ' the caller's connection object rather than the class member.
                    If Exist(Db, 1, "NENA0", "HCD", "NENDO='" & OdrD("NENDO") & "' AND TCD=" & OdrD("TCD") & " AND HCD=" & OdrD("HCD")) Then
                        strSQL = strSQL & "1"
                        CreateFLG = CreateFLG + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL = strSQL & "   ,FLG02 = "
                    If Exist(Db, 1, "NENB0", "HCD", "NENDO='" & OdrD("NENDO") & "' AND TCD=" & OdrD("TCD") & " AND HCD=" & OdrD("HCD")) Then
                        strSQL = strSQL & "1"
                        CreateFLG = CreateFLG + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL = strSQL & "   ,FLG03 = "
                    If Exist(Db, 1, "NENB2", "HCD", "NENDO='" & OdrD("NENDO") & "' AND TCD=" & OdrD("TCD") & " AND HCD=" & OdrD("HCD")) Then
                        strSQL = strSQL & "1"
                        CreateFLG = CreateFLG + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL = strSQL & "   ,FLG04 = "
                    If Exist(Db, 1, "NENC0", "HCD", "NENDO='" & OdrD("NENDO") & "' AND TCD=" & OdrD("TCD") & " AND HCD=" & OdrD("HCD")) Then
                        strSQL = strSQL & "1"
                        CreateFLG = CreateFLG + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL = strSQL & "   ,FLG05 = "
                    If Exist(Db, 1, "NEND0", "HCD", "NENDO='" & OdrD("NENDO") & "' AND TCD=" & OdrD("TCD") & " AND HCD=" & OdrD("HCD")) Then
                        strSQL = strSQL & "1"
                        CreateFLG = CreateFLG + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL = strSQL & "   ,FLG06 = "
                    If Exist(Db, 1, "NENE0", "HCD", "NENDO='" & OdrD("NENDO") & "' AND TCD=" & OdrD("TCD") & " AND HCD=" & OdrD("HCD")) Then
                        strSQL = strSQL & "1"
                        CreateFLG = CreateFLG + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL = strSQL & "   ,FLG07 = "
                    If Exist(Db, 1, "NENF0", "HCD", "NENDO='" & OdrD("NENDO") & "' AND TCD=" & OdrD("TCD") & " AND HCD=" & OdrD("HCD")) Then
                        strSQL = strSQL & "1"
                        CreateFLG = CreateFLG + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL = strSQL & "   ,FLG08 = "
                    If Exist(Db, 1, "NENG0", "HCD", "NENDO='" & OdrD("NENDO") & "' AND TCD=" & OdrD("TCD") & " AND HCD=" & OdrD("HCD")) Then
                        strSQL = strSQL & "1"
                        CreateFLG = CreateFLG + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL = strSQL & "   ,FLG09 = "
                    If Exist(Db, 1, "NENB3", "HCD", "NENDO='" & OdrD("NENDO") & "' AND TCD=" & OdrD("TCD") & " AND HCD=" & OdrD("HCD")) Then
                        strSQL = strSQL & "1"
                        CreateFLG = CreateFLG + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL = strSQL & "   ,FLG10 = "
                    If Exist(Db, 1, "NENE2", "HCD", "NENDO='" & OdrD("NENDO") & "' AND TCD=" & OdrD("TCD") & " AND HCD=" & OdrD("HCD")) Then
                        strSQL = strSQL & "1"
                        CreateFLG = CreateFLG + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL = strSQL & "   ,FLG11 = "
                    If Exist(Db, 1, "NENE3", "HCD", "NENDO='" & OdrD("NENDO") & "' AND TCD=" & OdrD("TCD") & " AND HCD=" & OdrD("HCD")) Then
                        strSQL = strSQL & "1"
                        CreateFLG = CreateFLG + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL = strSQL & "   ,FLG12 = "
                    If Exist(Db, 1, "NENC02", "HCD", "NENDO='" & OdrD("NENDO") & "' AND TCD=" & OdrD("TCD") & " AND HCD=" & OdrD("HCD")) Then
                        strSQL = strSQL & "1"
                        CreateFLG = CreateFLG + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL = strSQL & "   ,FLG13 = "
                    If Exist(Db, 1, "NENC03", "HCD", "NENDO='" & OdrD("NENDO") & "' AND TCD=" & OdrD("TCD") & " AND HCD=" & OdrD("HCD")) Then
                        strSQL = strSQL & "1"
                        CreateFLG = CreateFLG + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL = strSQL & "   ,FLG14 = "
                    If Exist(Db, 1, "NENC04", "HCD", "NENDO='" & OdrD("NENDO") & "' AND TCD=" & OdrD("TCD") & " AND HCD=" & OdrD("HCD")) Then
                        strSQL = strSQL & "1"
                        CreateFLG = CreateFLG + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL = strSQL & "   ,FLG15 = "
                    If Exist(Db, 1, "NENF02", "HCD", "NENDO='" & OdrD("NENDO") & "' AND TCD=" & OdrD("TCD") & " AND HCD=" & OdrD("HCD")) Then
                        strSQL = strSQL & "1"
                        CreateFLG = CreateFLG + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL = strSQL & "   ,FLG16 = "
                    If Exist(Db, 1, "NENF03", "HCD", "NENDO='" & OdrD("NENDO") & "' AND TCD=" & OdrD("TCD") & " AND HCD=" & OdrD("HCD")) Then
                        strSQL = strSQL & "1"
                        CreateFLG = CreateFLG + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL = strSQL & "   ,FLG17 = "
                    If Exist(Db, 1, "NENF04", "HCD", "NENDO='" & OdrD("NENDO") & "' AND TCD=" & OdrD("TCD") & " AND HCD=" & OdrD("HCD")) Then
                        strSQL = strSQL & "1"
                        CreateFLG = CreateFLG + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL = strSQL & "   ,FLG18 = "
                    If Exist(Db, 1, "NENB4", "HCD", "NENDO='" & OdrD("NENDO") & "' AND TCD=" & OdrD("TCD") & " AND HCD=" & OdrD("HCD")) Then
                        strSQL = strSQL & "1"
                        CreateFLG = CreateFLG + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL = strSQL & "   ,FLG19 = "
                    If Exist(Db, 1, "NENC05", "HCD", "NENDO='" & OdrD("NENDO") & "' AND TCD=" & OdrD("TCD") & " AND HCD=" & OdrD("HCD")) Then
                        strSQL = strSQL & "1"
                        CreateFLG = CreateFLG + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL = strSQL & "   ,FLG20 = "
                    If Exist(Db, 1, "NENF05", "HCD", "NENDO='" & OdrD("NENDO") & "' AND TCD=" & OdrD("TCD") & " AND HCD=" & OdrD("HCD")) Then
                        strSQL = strSQL & "1"
                        CreateFLG = CreateFLG + 1
                    Else
                        strSQL = strSQL & "0"
                    End If


                    strSQL = strSQL & "   ,FLG21 = "
                    If Exist(Db, 1, "NENB02", "HCD", "NENDO='" & OdrD("NENDO") & "' AND TCD=" & OdrD("TCD") & " AND HCD=" & OdrD("HCD")) Then
                        strSQL = strSQL & "1"
                        CreateFLG = CreateFLG + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    ' TOTAL is again the count of flags set to 1 in this row, from 0 to 21, and
                    ' 削除後TOTAL is reset to 0.
                    strSQL = strSQL & "   ,TOTAL = " & CreateFLG
                    strSQL = strSQL & "   ,削除後TOTAL = " & 0

                    '検索条件
                    strSQL = strSQL & " WHERE NENDO = '" & OdrD("NENDO") & "'"
                    strSQL = strSQL & "   AND TCD   = " & OdrD("TCD")
                    strSQL = strSQL & "   AND HCD   = " & OdrD("HCD")
                    strSQL = strSQL & "   AND DIV   = '" & OdrD("DIV") & "'"

                    ' Executed through the caller's Db while the reader obtained from the same
                    ' object is still open.
                    Db.ExecuteSql5(strSQL, -1)

                Loop

            End If

        Catch ex As Exception
            ' Errors are wrapped the same way as in the other overload. The Finally closes only
            ' the reader and leaves Db open for the caller.
            Throw New Exception("NS削4 " + ex.Message, ex)
        Finally
            ' The Nothing check matters when ExecuteSql2 throws before OdrD is assigned. Without
            ' it, the Finally would raise a NullReferenceException that replaces the wrapped
            ' error.
            If OdrD IsNot Nothing Then OdrD.Dispose()
        End Try

        ' Reached only after every selected row was updated without an exception.
        Return True

    End Function

End Class
End Namespace
