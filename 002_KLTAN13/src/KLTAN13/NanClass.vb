' Maintains the DIV = 2 rows of 月年有無表 for one year (NENDO), one TCD and one or more HCD values,
' over the ODBC connection "kokuho". NAN作成 and NAN作成ALL insert zero-filled rows for insurers that
' have no row for that year yet. NAN更新 only rewrites rows that already exist, so rows from a
' creation method are what it can fill in. It recomputes FLG01 to FLG21 from Exist checks and
' stores their count in TOTAL. Each method connects the shared db field, reads candidates through
' an OdbcDataReader, and runs one statement per row read. It disconnects and disposes db in
' Finally, returns True on success and rethrows any error with its own name prefixed.
Option Explicit On

Imports System
Imports System.Data.Odbc
Imports System.Runtime.InteropServices.Marshal
Imports System.Web
Imports System.Windows.Forms

Namespace KLTAN13
Partial Public Class NanClass
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Shared connection wrapper for all three methods; each one connects it to "kokuho" before
    ''' querying and calls Disconnect and Dispose on it in its Finally block, whether the work
    ''' succeeded or threw.
    ''' </summary>
    Dim db As New OdbcDbIf

    ''' <summary>
    ''' g選択 = 0 restricts the run to the single insurer gHCD; any other value takes every HCD whose
    ''' 保険者マスタ row for the same TCD has SEL = 1, and gHCD is then ignored. Only existing DIV = 2
    ''' rows of gNENDO are touched; missing rows are not created here.
    ''' </summary>
    Public Function NAN更新(ByVal g選択 As Integer, ByVal gNENDO As Date, ByVal gTCD As Integer, ByVal gHCD As Integer) As Boolean

        Dim sSQL As String = ""
        Dim dr As OdbcDataReader = Nothing
        Dim ClsCom As New ClsCommon

        Try

            sSQL = ""
            sSQL += " SELECT * FROM 月年有無表 as t1"
            ' The Date is concatenated through VB's default Date-to-String conversion and quoted
            ' as a literal; every NENDO comparison in this class is built the same way.
            sSQL += "  WHERE NENDO = '" & gNENDO & "'"
            sSQL += "    AND TCD  = " & gTCD
            sSQL += "    AND DIV  = 2"
            If g選択 = 0 Then
                sSQL += "    AND HCD  = " & gHCD
            Else
                ' The correlated subquery looks up the 保険者マスタ row with the same TCD and HCD; if
                ' there is none it yields NULL, the comparison with 1 is not true, and the row is
                ' not selected.
                sSQL += "    AND (SELECT SEL FROM 保険者マスタ WHERE TCD = t1.TCD and HCD = t1.HCD)=1"
            End If
            ' HCD 0, 888 and 999 are excluded whatever g選択 is, so even a call with g選択 = 0 and
            ' gHCD = 888 selects nothing and updates nothing.
            sSQL += "    AND HCD <> 0"
            sSQL += "    AND HCD <> 888"
            sSQL += "    AND HCD <> 999"

            Call db.Connect("kokuho")
            ' The returned reader stays open while the loop below runs further statements through
            ' the same db object.
            dr = db.ExecuteSql2(sSQL, -1)

            ' When nothing matches, the method goes straight to Dispose and still returns True.
            If dr.HasRows Then
                While dr.Read
                    ' Declared with an initializer inside the loop, so it restarts at 0 for each
                    ' row; it counts how many of the 21 checks below set a flag to 1.
                    Dim sCount As Integer = 0

                    ' Used only in the Exist filters; the UPDATE's WHERE clause reads dr("NENDO")
                    ' again instead.
                    Dim NENDO As Date = dr("nendo")


                    '該当月年を更新
                    '--------------------------------------------------------------------
                    sSQL = ""
                    sSQL += "UPDATE 月年有無表"
                    sSQL += "   SET "
                    '古い年度順
                    sSQL += "   FLG01 = "
                    ' Each flag is 1 when Exist(1, table, "HCD", filter) returns True for that
                    ' table name, with the filter built from this row's NENDO, TCD and HCD, and 0
                    ' otherwise. Every True also adds one to sCount. The table names map in a
                    ' fixed order onto FLG01 to FLG21, so inserting a check in the middle means
                    ' renumbering the flags after it.
                    If Exist(1, "NENA0", "HCD", "NENDO = '" & NENDO & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")) Then
                        sSQL += "1" : sCount += 1
                    Else
                        sSQL += "0"
                    End If
                    '二審料
                    sSQL += "      ,FLG02 = "
                    If Exist(1, "NENB0", "HCD", "NENDO = '" & NENDO & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")) Then
                        sSQL += "1" : sCount += 1
                    Else
                        sSQL += "0"
                    End If
                    '二審料口座
                    sSQL += "      ,FLG03 = "
                    If Exist(1, "NENB2", "HCD", "NENDO = '" & NENDO & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")) Then
                        sSQL += "1" : sCount += 1
                    Else
                        sSQL += "0"
                    End If
                    '年度訓練料
                    sSQL += "      ,FLG04 = "
                    If Exist(1, "NENC0", "HCD", "NENDO = '" & NENDO & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")) Then
                        sSQL += "1" : sCount += 1
                    Else
                        sSQL += "0"
                    End If
                    '佐保食券(一次)
                    sSQL += "      ,FLG05 = "
                    If Exist(1, "NEND0", "HCD", "NENDO = '" & NENDO & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")) Then
                        sSQL += "1" : sCount += 1
                    Else
                        sSQL += "0"
                    End If
                    '障害者給単票
                    sSQL += "      ,FLG06 = "
                    If Exist(1, "NENE0", "HCD", "NENDO = '" & NENDO & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")) Then
                        sSQL += "1" : sCount += 1
                    Else
                        sSQL += "0"
                    End If
                    '障害者給請総括
                    sSQL += "      ,FLG07 = "
                    If Exist(1, "NENF0", "HCD", "NENDO = '" & NENDO & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")) Then
                        sSQL += "1" : sCount += 1
                    Else
                        sSQL += "0"
                    End If
                    '障害者給振込依頼
                    sSQL += "      ,FLG08 = "
                    If Exist(1, "NENG0", "HCD", "NENDO = '" & NENDO & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")) Then
                        sSQL += "1" : sCount += 1
                    Else
                        sSQL += "0"
                    End If
                    '海老手票
                    sSQL += "      ,FLG09 = "
                    If Exist(1, "NENB3", "HCD", "NENDO = '" & NENDO & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")) Then
                        sSQL += "1" : sCount += 1
                    Else
                        sSQL += "0"
                    End If
                    '住所地特例者総括
                    sSQL += "      ,FLG10 = "
                    If Exist(1, "NENE2", "HCD", "NENDO = '" & NENDO & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")) Then
                        sSQL += "1" : sCount += 1
                    Else
                        sSQL += "0"
                    End If
                    '報酬通知及び口座情報
                    sSQL += "      ,FLG11 = "
                    If Exist(1, "NENE3", "HCD", "NENDO = '" & NENDO & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")) Then
                        sSQL += "1" : sCount += 1
                    Else
                        sSQL += "0"
                    End If
                    '報酬給報告
                    sSQL += "      ,FLG12 = "
                    If Exist(1, "NENC02", "HCD", "NENDO = '" & NENDO & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")) Then
                        sSQL += "1" : sCount += 1
                    Else
                        sSQL += "0"
                    End If
                    '内訳
                    sSQL += "      ,FLG13 = "
                    If Exist(1, "NENC03", "HCD", "NENDO = '" & NENDO & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")) Then
                        sSQL += "1" : sCount += 1
                    Else
                        sSQL += "0"
                    End If
                    '海老手票
                    sSQL += "      ,FLG14 = "
                    If Exist(1, "NENC04", "HCD", "NENDO = '" & NENDO & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")) Then
                        sSQL += "1" : sCount += 1
                    Else
                        sSQL += "0"
                    End If
                    '総括
                    sSQL += "      ,FLG15 = "
                    If Exist(1, "NENF02", "HCD", "NENDO = '" & NENDO & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")) Then
                        sSQL += "1" : sCount += 1
                    Else
                        sSQL += "0"
                    End If
                    '振込依頼書
                    sSQL += "      ,FLG16 = "
                    If Exist(1, "NENF03", "HCD", "NENDO = '" & NENDO & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")) Then
                        sSQL += "1" : sCount += 1
                    Else
                        sSQL += "0"
                    End If
                    '概算地
                    sSQL += "      ,FLG17 = "
                    If Exist(1, "NENF04", "HCD", "NENDO = '" & NENDO & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")) Then
                        sSQL += "1" : sCount += 1
                    Else
                        sSQL += "0"
                    End If
                    '通所給
                    sSQL += "      ,FLG18 = "
                    If Exist(1, "NENB4", "HCD", "NENDO = '" & NENDO & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")) Then
                        sSQL += "1" : sCount += 1
                    Else
                        sSQL += "0"
                    End If
                    '食事用
                    sSQL += "      ,FLG19 = "
                    If Exist(1, "NENC05", "HCD", "NENDO = '" & NENDO & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")) Then
                        sSQL += "1" : sCount += 1
                    Else
                        sSQL += "0"
                    End If
                    '食事用
                    sSQL += "      ,FLG20 = "
                    If Exist(1, "NENF05", "HCD", "NENDO = '" & NENDO & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")) Then
                        sSQL += "1" : sCount += 1
                    Else
                        sSQL += "0"
                    End If

                    '新報酬請求書 Add by 2021/04/09 No.958
                    sSQL += "      ,FLG21 = "
                    ' FLG21 is the last flag set here; FLG22 to FLG30 keep whatever the row
                    ' already holds and never count toward TOTAL.
                    If Exist(1, "NENB02", "HCD", "NENDO = '" & NENDO & "' And TCD = " & dr("TCD") & " And HCD = " & dr("HCD")) Then
                        sSQL += "1" : sCount += 1
                    Else
                        sSQL += "0"
                    End If

                    ' Worked example: if only NENA0, NENB0 and NENB02 return True, FLG01, FLG02
                    ' and FLG21 become 1, the other 18 flags become 0, and TOTAL = 3.
                    sSQL += "      ,TOTAL = " & sCount
                    ' Reset to 0 on every recalculation, whatever value it held before.
                    sSQL += "      ,削除後TOTAL = 0"
                    ' The WHERE repeats the key of the row just read (NENDO, TCD, HCD and DIV =
                    ' 2), so the update targets the rows sharing that key.
                    sSQL += " WHERE NENDO = '" & dr("NENDO") & "'"
                    sSQL += "   AND TCD   = " & dr("TCD")
                    sSQL += "   AND HCD   = " & dr("HCD")
                    sSQL += "   AND DIV   = 2"

                    ' One UPDATE runs per row read, immediately; nothing in this method rolls back
                    ' rows already updated if a later row throws.
                    Call db.ExecuteSql5(sSQL, -1)
                End While
            End If
            dr.Dispose()

        Catch ex As Exception
            ' Any failure is rethrown with the method name prefixed and the original kept as
            ' InnerException, so callers see an exception rather than a False result.
            Throw New Exception("NAN更新 " & ex.Message, ex)

        Finally
            '切断
            Call db.Disconnect()
            ' db is disposed after every call, on success and on failure alike.
            Call db.Dispose()
        End Try

        ' True is the only value returned; failure is signalled only by the exception above.
        Return (True)

    End Function

    ''' <summary>
    ''' Inserts a zero-filled DIV = 2 row for gNENDO for each insurer of gTCD in 保険者マスタ that lacks
    ''' one: just gHCD when g選択 = 0, otherwise every insurer with SEL = 1.
    ''' </summary>
    Public Function NAN作成(ByVal g選択 As Integer, ByVal gNENDO As Date, ByVal gTCD As Integer, ByVal gHCD As Integer) As Boolean

        Dim sSQL As String = ""
        Dim dr As OdbcDataReader = Nothing
        Dim ClsCom As New ClsCommon

        Try

            sSQL = ""
            sSQL += " SELECT * FROM 保険者マスタ t1"
            sSQL += "  WHERE TCD = " & gTCD
            ' Same selection rule as NAN更新, but read directly from 保険者マスタ, so an insurer is picked
            ' even though it has no 月年有無表 row yet.
            If g選択 = 0 Then
                sSQL += " AND HCD = " & gHCD
            Else
                sSQL += " AND SEL = 1"
            End If
            sSQL += " AND HCD <> 0"
            sSQL += " AND HCD <> 888"
            sSQL += " AND HCD <> 999"
            ' Only insurers with no DIV = 2 row for this year pass, so calling again for the same
            ' NENDO, TCD and HCD adds no second row.
            sSQL += " AND NOT EXISTS(SELECT HCD FROM 月年有無表 WHERE NENDO='" & gNENDO & "' AND TCD=t1.TCD AND HCD=t1.HCD AND DIV=2)"

            Call db.Connect("kokuho")
            dr = db.ExecuteSql2(sSQL, -1)

            If dr.HasRows Then
                While dr.Read

                    '該当月年を作成
                    '--------------------------------------------------------------------
                    sSQL = ""
                    sSQL += "INSERT INTO 月年有無表"
                    sSQL += "  ("
                    sSQL += "   NENDO"
                    sSQL += "   ,TUKI"
                    sSQL += "   ,TCD"
                    sSQL += "   ,順位"
                    sSQL += "   ,HCD"
                    sSQL += "   ,DIV"
                    sSQL += "   ,FLG01"
                    sSQL += "   ,FLG02"
                    sSQL += "   ,FLG03"
                    sSQL += "   ,FLG04"
                    sSQL += "   ,FLG05"
                    sSQL += "   ,FLG06"
                    sSQL += "   ,FLG07"
                    sSQL += "   ,FLG08"
                    sSQL += "   ,FLG09"
                    sSQL += "   ,FLG10"
                    sSQL += "   ,FLG11"
                    sSQL += "   ,FLG12"
                    sSQL += "   ,FLG13"
                    sSQL += "   ,FLG14"
                    sSQL += "   ,FLG15"
                    sSQL += "   ,FLG16"
                    sSQL += "   ,FLG17"
                    sSQL += "   ,FLG18"
                    sSQL += "   ,FLG19"
                    sSQL += "   ,FLG20"
                    sSQL += "   ,FLG21"
                    sSQL += "   ,FLG22"
                    sSQL += "   ,FLG23"
                    sSQL += "   ,FLG24"
                    sSQL += "   ,FLG25"
                    sSQL += "   ,FLG26"
                    sSQL += "   ,FLG27"
                    sSQL += "   ,FLG28"
                    sSQL += "   ,FLG29"
                    sSQL += "   ,FLG30"
                    sSQL += "   ,TOTAL"
                    sSQL += "   ,削除後TOTAL"
                    sSQL += ") Values  ("
                    ' The row takes the gNENDO argument rather than a value from the reader, and
                    ' TUKI is stored as NULL.
                    sSQL += "'" & gNENDO & "'"
                    sSQL += ",Null"
                    sSQL += "," & dr("TCD")
                    sSQL += ","
                    ' 順位 is 3 for HCD 0, 2 for 888, 1 for 900 to 999 and 0 otherwise. Because the
                    ' query already excludes 0, 888 and 999, the values 3 and 2 cannot occur here.
                    ' For example, HCD 901 gets 1 and HCD 123 gets 0.
                    If dr("HCD") = 0 Then
                        sSQL += "3"
                    ElseIf dr("HCD") = 888 Then
                        sSQL += "2"
                    ElseIf dr("HCD") >= 900 And dr("hcd") <= 999 Then
                        sSQL += "1"
                    Else
                        sSQL += "0"
                    End If
                    sSQL += "," & dr("HCD")
                    ' DIV is fixed at 2, matching the filter used by NAN更新 and by the NOT EXISTS
                    ' checks.
                    sSQL += ",2"
                    ' Thirty-two zeros follow: FLG01 to FLG30, then TOTAL and 削除後TOTAL, in the
                    ' same order as the column list. A new column needs its value added at the
                    ' matching position.
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ")"

                    ' Each insert runs on its own. Rows inserted before a failure stay in place,
                    ' and a rerun skips them through the NOT EXISTS filter.
                    Call db.ExecuteSql5(sSQL, -1)

                End While
            End If
            dr.Dispose()

        Catch ex As Exception
            Throw New Exception("NAN作成 " & ex.Message, ex)

        Finally
            '切断
            Call db.Disconnect()
            Call db.Dispose()
        End Try

        Return (True)

    End Function

    ''' <summary>
    ''' Performs the same insert as NAN作成, but candidates come from 保険者マスタ joined to 報告マスタ on TCD
    ''' and HCD with N_ADD = 1. g選択 and gHCD are accepted but not used in the query.
    ''' </summary>
    Public Function NAN作成ALL(ByVal g選択 As Integer, ByVal gNENDO As Date, ByVal gTCD As Integer, ByVal gHCD As Integer) As Boolean

        Dim sSQL As String = ""
        Dim dr As OdbcDataReader = Nothing
        Dim ClsCom As New ClsCommon

        Try

            sSQL = ""
            sSQL += " SELECT"
            ' The columns are aliased t1_TCD and t1_HCD, and the loop reads them by exactly these
            ' names.
            sSQL += " t1.TCD as t1_TCD"
            sSQL += ",t1.HCD as t1_HCD"
            sSQL += " FROM 保険者マスタ as t1"
            ' The inner join drops any insurer that has no matching 報告マスタ row.
            sSQL += " INNER JOIN 報告マスタ as t2"
            sSQL += " ON t1.TCD = t2.TCD AND t1.HCD = t2.HCD"
            sSQL += " WHERE t1.TCD = " & gTCD
            ' 000 is the number 0, so this excludes the same three codes as the other methods.
            sSQL += " AND t1.HCD <> 000"
            sSQL += " AND t1.HCD <> 888"
            sSQL += " AND t1.HCD <> 999"
            sSQL += " AND t2.N_ADD = 1"
            ' The existence test uses the gNENDO argument and DIV = 2, the same key the INSERT
            ' below writes.
            sSQL += " AND NOT EXISTS(SELECT HCD FROM 月年有無表 WHERE NENDO ='" & gNENDO & "' AND TCD=t1.TCD AND HCD=t1.HCD AND DIV=2)"
            sSQL += ";"

            Call db.Connect("kokuho")
            dr = db.ExecuteSql2(sSQL, -1)

            If dr.HasRows Then
                While dr.Read

                    '該当月年を作成
                    '--------------------------------------------------------------------
                    sSQL = ""
                    sSQL += "INSERT INTO 月年有無表"
                    sSQL += "  ("
                    sSQL += "   NENDO"
                    sSQL += "   ,TUKI"
                    sSQL += "   ,TCD"
                    sSQL += "   ,順位"
                    sSQL += "   ,HCD"
                    sSQL += "   ,DIV"
                    sSQL += "   ,FLG01"
                    sSQL += "   ,FLG02"
                    sSQL += "   ,FLG03"
                    sSQL += "   ,FLG04"
                    sSQL += "   ,FLG05"
                    sSQL += "   ,FLG06"
                    sSQL += "   ,FLG07"
                    sSQL += "   ,FLG08"
                    sSQL += "   ,FLG09"
                    sSQL += "   ,FLG10"
                    sSQL += "   ,FLG11"
                    sSQL += "   ,FLG12"
                    sSQL += "   ,FLG13"
                    sSQL += "   ,FLG14"
                    sSQL += "   ,FLG15"
                    sSQL += "   ,FLG16"
                    sSQL += "   ,FLG17"
                    sSQL += "   ,FLG18"
                    sSQL += "   ,FLG19"
                    sSQL += "   ,FLG20"
                    sSQL += "   ,FLG21"
                    sSQL += "   ,FLG22"
                    sSQL += "   ,FLG23"
                    sSQL += "   ,FLG24"
                    sSQL += "   ,FLG25"
                    sSQL += "   ,FLG26"
                    sSQL += "   ,FLG27"
                    sSQL += "   ,FLG28"
                    sSQL += "   ,FLG29"
                    sSQL += "   ,FLG30"
                    sSQL += "   ,TOTAL"
                    sSQL += "   ,削除後TOTAL"
                    sSQL += ") Values  ("
                    sSQL += "'" & gNENDO & "'"
                    sSQL += ",Null"
                    ' Values are read through the aliases, not the bare TCD and HCD names used by
                    ' NAN作成.
                    sSQL += "," & dr("t1_TCD")
                    sSQL += ","
                    ' Same 順位 mapping as NAN作成; with 0, 888 and 999 already excluded, HCD 900 to
                    ' 998 gives 1 and everything else gives 0.
                    If dr("t1_HCD") = 0 Then
                        sSQL += "3"
                    ElseIf dr("t1_HCD") = 888 Then
                        sSQL += "2"
                    ElseIf dr("t1_HCD") >= 900 And dr("t1_HCD") <= 999 Then
                        sSQL += "1"
                    Else
                        sSQL += "0"
                    End If
                    sSQL += "," & dr("t1_HCD")
                    ' DIV 2 followed by 32 zeros, laid out exactly as in NAN作成, so the two column
                    ' lists must stay in step.
                    sSQL += ",2"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ",0"
                    sSQL += ")"

                    Call db.ExecuteSql5(sSQL, -1)

                End While
            End If
            dr.Dispose()

        Catch ex As Exception
            ' Failures are wrapped the same way as in the other two methods, with this method's
            ' name as the prefix.
            Throw New Exception("NAN作成ALL " & ex.Message, ex)

        Finally
            '切断
            Call db.Disconnect()
            Call db.Dispose()
        End Try

        ' Reaching this line means every insert succeeded or there was nothing to insert.
        Return (True)

    End Function

End Class
End Namespace
