' Rebuilds, for one insurer key (TCD, HCD) and one year, the 月年有無表 row with DIV 2 that records
' which of a fixed set of year tables hold data for that key. It reads the matching 保険者マスタ rows.
' For each row it asks Exist about one source per flag, writes FLG01–FLG21 as 1 or 0, counts the
' 1s into TOTAL and derives a 順位 rank from HCD. The row is first updated in place, and when that
' update returns 0 the same values are inserted instead. For dates from 2018 on and HCD 0 only,
' three flags read the 県 sources in place of their usual ones.
Imports System.Data.Odbc
Imports iTextSharp.text
Imports iTextSharp.text.pdf

Namespace KLTAN13
Partial Public Class NanClass
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' gTCD and gHCD pick the 保険者マスタ rows to process, and gNENDO is both the NENDO key written to
    ''' 月年有無表 and the year filter passed to every Exist call. The result is True whenever the method
    ''' finishes. Any failure reaches the caller as an exception, never as False.
    ''' </summary>
    Public Function NAN集作(ByVal gTCD As Integer, ByVal gHCD As Integer, ByVal gNENDO As Date) As Boolean

        Dim strSQL As String = ""
        ' The reader is read row by row while further statements are executed through the same db
        ' object inside the loop.
        Dim r As OdbcDataReader = Nothing
        Dim cm As New ClsCommon
        ' One Try block covers the master read, every UPDATE and INSERT and all Exist calls. A
        ' failure at any point stops processing of the rows that remain, and the Finally block
        ' still closes the connection.
        Try
            strSQL = ""
            strSQL += " SELECT * FROM 保険者マスタ as t1"
            ' gTCD and gHCD are joined into the SQL text unquoted, so both columns are compared as
            ' numbers. Because the filter uses both keys, every row read has HCD equal to gHCD.
            strSQL += "  WHERE TCD  = " & gTCD
            strSQL += "    AND HCD  = " & gHCD

            ' The connection has to be opened before ExecuteSql2 and is released only in the
            ' Finally block at the end.
            Call db.Connect("kokuho")
            r = db.ExecuteSql2(strSQL, -1)
            ' If no master row matches, nothing is written to 月年有無表 and the method still returns
            ' True.
            If r.HasRows Then
                Do While r.Read
                    ' i counts how many flags are set to 1 for the current master row and becomes
                    ' TOTAL. It starts at 0 for each row because it is declared inside the loop.
                    Dim i = 0

                    Dim NENDO As Date = gNENDO

                    strSQL = ""
                    strSQL += "UPDATE 月年有無表"
                    strSQL += "   SET "
                    ' Joining a Date to a String converts it with the current culture's date
                    ' format. The same conversion is used in every NENDO literal below, both here
                    ' and in the Exist conditions.
                    strSQL += "   NENDO = '" & gNENDO & "'"
                    ' TUKI is cleared to Null because this is the yearly summary row and holds no
                    ' month.
                    strSQL += "  ,TUKI  = Null"
                    strSQL += "  ,TCD   = " & r("TCD")
                    ' 順位 is derived from HCD. 0 gives 3, 888 gives 2, any value from 900 to 999
                    ' gives 1, and anything else gives 0. For example, HCD 950 fails the first two
                    ' tests and passes the range test, so it gives 1. HCD 1000 gives 0.
                    strSQL += "  ,順位  = "
                    If r("HCD") = 0 Then
                        strSQL += "3"
                    ElseIf r("HCD") = 888 Then
                        strSQL += "2"
                    ElseIf r("HCD") >= 900 And r("hcd") <= 999 Then
                        strSQL += "1"
                    Else
                        strSQL += "0"
                    End If
                    strSQL += "   ,HCD   = " & r("HCD")
                    ' DIV is fixed at 2 here, in the WHERE clause and in the INSERT, so this
                    ' method only touches DIV 2 rows.
                    strSQL += "   ,DIV   = 2"
                    strSQL += "      ,FLG01 = "

                    ' Each FLGnn is 1 when Exist returns True for its source with the same NENDO,
                    ' TCD and HCD condition, and 0 otherwise. Every 1 also adds one to i.
                    If Exist(1, "NENA0", "HCD", "NENDO  = '" & NENDO & "' And TCD = " & r("TCD") & " And HCD = " & r("HCD")) = True Then
                        strSQL += "1"
                        i += 1
                    Else
                        strSQL += "0"
                    End If
                    '20180413
                    If gNENDO >= "2018/01/01" And gHCD = 0 Then
                        ' The string "2018/01/01" is converted to a Date for this comparison. The
                        ' test uses the parameter gHCD, which equals r("HCD") because of the
                        ' master query filter. When it holds, FLG02 checks NENB県 instead of NENB0.
                        strSQL += "      ,FLG02 = "
                        If Exist(1, "NENB県", "HCD", "NENDO = '" & NENDO & "' And TCD = " & r("TCD") & " And HCD = " & r("HCD")) = True Then
                            strSQL += "1"
                            i += 1
                        Else
                            strSQL += "0"
                        End If
                    Else
                        ' Before 2018, or for any HCD other than 0, FLG02 keeps its usual NENB0
                        ' source.
                        strSQL += "      ,FLG02 = "
                        If Exist(1, "NENB0", "HCD", "NENDO = '" & NENDO & "' And TCD = " & r("TCD") & " And HCD = " & r("HCD")) = True Then
                            strSQL += "1"
                            i += 1
                        Else
                            strSQL += "0"
                        End If
                    End If

                    strSQL += "      ,FLG03 = "
                    If Exist(1, "NENB2", "HCD", "NENDO = '" & NENDO & "' And TCD = " & r("TCD") & " And HCD = " & r("HCD")) = True Then
                        strSQL += "1"
                        i += 1
                    Else
                        strSQL += "0"
                    End If
                    strSQL += "      ,FLG04 = "
                    If Exist(1, "NENC0", "HCD", "NENDO = '" & NENDO & "' And TCD = " & r("TCD") & " And HCD = " & r("HCD")) = True Then
                        strSQL += "1"
                        i += 1
                    Else
                        strSQL += "0"
                    End If
                    strSQL += "      ,FLG05 = "
                    If Exist(1, "NEND0", "HCD", "NENDO = '" & NENDO & "' And TCD = " & r("TCD") & " And HCD = " & r("HCD")) = True Then
                        strSQL += "1"
                        i += 1
                    Else
                        strSQL += "0"
                    End If

                    '20180413
                    If gNENDO >= "2018/01/01" And gHCD = 0 Then
                        ' The same date-and-HCD switch makes FLG06 check NENE県 instead of NENE0.
                        strSQL += "      ,FLG06 = "
                        If Exist(1, "NENE県", "HCD", "NENDO = '" & NENDO & "' And TCD = " & r("TCD") & " And HCD = " & r("HCD")) = True Then
                            strSQL += "1"
                            i += 1
                        Else
                            strSQL += "0"
                        End If
                    Else
                        strSQL += "      ,FLG06 = "
                        If Exist(1, "NENE0", "HCD", "NENDO = '" & NENDO & "' And TCD = " & r("TCD") & " And HCD = " & r("HCD")) = True Then
                            strSQL += "1"
                            i += 1
                        Else
                            strSQL += "0"
                        End If

                    End If


                    ' FLG07 through FLG20 each check one fixed source, whatever the date or HCD.
                    strSQL += "      ,FLG07 = "
                    If Exist(1, "NENF0", "HCD", "NENDO = '" & NENDO & "' And TCD = " & r("TCD") & " And HCD = " & r("HCD")) = True Then
                        strSQL += "1"
                        i += 1
                    Else
                        strSQL += "0"
                    End If
                    strSQL += "      ,FLG08 = "
                    If Exist(1, "NENG0", "HCD", "NENDO = '" & NENDO & "' And TCD = " & r("TCD") & " And HCD = " & r("HCD")) = True Then
                        strSQL += "1"
                        i += 1
                    Else
                        strSQL += "0"
                    End If
                    strSQL += "      ,FLG09 = "
                    If Exist(1, "NENB3", "HCD", "NENDO = '" & NENDO & "' And TCD = " & r("TCD") & " And HCD = " & r("HCD")) = True Then
                        strSQL += "1"
                        i += 1
                    Else
                        strSQL += "0"
                    End If
                    strSQL += "      ,FLG10 = "
                    If Exist(1, "NENE2", "HCD", "NENDO = '" & NENDO & "' And TCD = " & r("TCD") & " And HCD = " & r("HCD")) = True Then
                        strSQL += "1"
                        i += 1
                    Else
                        strSQL += "0"
                    End If
                    strSQL += "      ,FLG11 = "
                    If Exist(1, "NENE3", "HCD", "NENDO = '" & NENDO & "' And TCD = " & r("TCD") & " And HCD = " & r("HCD")) = True Then
                        strSQL += "1"
                        i += 1
                    Else
                        strSQL += "0"
                    End If
                    strSQL += "      ,FLG12 = "
                    If Exist(1, "NENC02", "HCD", "NENDO = '" & NENDO & "' And TCD = " & r("TCD") & " And HCD = " & r("HCD")) = True Then
                        strSQL += "1"
                        i += 1
                    Else
                        strSQL += "0"
                    End If
                    strSQL += "      ,FLG13 = "
                    If Exist(1, "NENC03", "HCD", "NENDO = '" & NENDO & "' And TCD = " & r("TCD") & " And HCD = " & r("HCD")) = True Then
                        strSQL += "1"
                        i += 1
                    Else
                        strSQL += "0"
                    End If
                    strSQL += "      ,FLG14 = "
                    If Exist(1, "NENC04", "HCD", "NENDO = '" & NENDO & "' And TCD = " & r("TCD") & " And HCD = " & r("HCD")) = True Then
                        strSQL += "1"
                        i += 1
                    Else
                        strSQL += "0"
                    End If
                    strSQL += "      ,FLG15 = "
                    If Exist(1, "NENF02", "HCD", "NENDO = '" & NENDO & "' And TCD = " & r("TCD") & " And HCD = " & r("HCD")) = True Then
                        strSQL += "1"
                        i += 1
                    Else
                        strSQL += "0"
                    End If
                    strSQL += "      ,FLG16 = "
                    If Exist(1, "NENF03", "HCD", "NENDO = '" & NENDO & "' And TCD = " & r("TCD") & " And HCD = " & r("HCD")) = True Then
                        strSQL += "1"
                        i += 1
                    Else
                        strSQL += "0"
                    End If
                    strSQL += "      ,FLG17 = "
                    If Exist(1, "NENF04", "HCD", "NENDO = '" & NENDO & "' And TCD = " & r("TCD") & " And HCD = " & r("HCD")) = True Then
                        strSQL += "1"
                        i += 1
                    Else
                        strSQL += "0"
                    End If
                    strSQL += "      ,FLG18 = "
                    If Exist(1, "NENB4", "HCD", "NENDO = '" & NENDO & "' And TCD = " & r("TCD") & " And HCD = " & r("HCD")) = True Then
                        strSQL += "1"
                        i += 1
                    Else
                        strSQL += "0"
                    End If
                    strSQL += "      ,FLG19 = "
                    If Exist(1, "NENC05", "HCD", "NENDO = '" & NENDO & "' And TCD = " & r("TCD") & " And HCD = " & r("HCD")) = True Then
                        strSQL += "1"
                        i += 1
                    Else
                        strSQL += "0"
                    End If

                    strSQL += "      ,FLG20 = "
                    If Exist(1, "NENF05", "HCD", "NENDO = '" & NENDO & "' And TCD = " & r("TCD") & " And HCD = " & r("HCD")) = True Then
                        strSQL += "1"
                        i += 1
                    Else
                        strSQL += "0"
                    End If

                    '20180413
                    If gNENDO >= "2018/01/01" And gHCD = 0 Then
                        ' Under the switch, FLG21 checks NENB県, the same source as FLG02. In that
                        ' case both flags are always equal, and a hit adds 2 to TOTAL.
                        strSQL += "      ,FLG21 = "
                        If Exist(1, "NENB県", "HCD", "NENDO = '" & NENDO & "' And TCD = " & r("TCD") & " And HCD = " & r("HCD")) = True Then
                            strSQL += "1"
                            i += 1
                        Else
                            strSQL += "0"
                        End If
                    Else
                        ' Otherwise FLG21 checks NENB02.
                        strSQL += "      ,FLG21 = "
                        If Exist(1, "NENB02", "HCD", "NENDO = '" & NENDO & "' And TCD = " & r("TCD") & " And HCD = " & r("HCD")) = True Then
                            strSQL += "1"
                            i += 1
                        Else
                            strSQL += "0"
                        End If
                    End If

                    ' TOTAL is the count of flags set to 1 among FLG01–FLG21. For example, if only
                    ' the NENA0 and NENC0 checks succeed, i is 2, so TOTAL is 2.
                    strSQL += "      ,TOTAL = " & i
                    ' 削除後TOTAL is reset to 0 on every rebuild, whatever value it held before.
                    strSQL += "      ,削除後TOTAL = 0"
                    ' The UPDATE targets the row identified by NENDO, TCD, HCD and DIV 2. The same
                    ' four values are written in the INSERT, so a later run finds the inserted
                    ' row.
                    strSQL += " WHERE NENDO = '" & NENDO & "'"
                    strSQL += "   AND TCD  = " & r("TCD")
                    strSQL += "   AND HCD  = " & r("HCD")
                    strSQL += "   AND DIV  = 2"
                    ' A return value of 0 from the UPDATE leads to the INSERT branch, which
                    ' creates the row with the same values.
                    If db.ExecuteSql5(strSQL, -1) = 0 Then
                        ' i has to be reset because the UPDATE pass has already counted the flags.
                        ' With 5 flags set, skipping the reset would make the INSERT write TOTAL
                        ' 10 instead of 5.
                        i = 0
                        strSQL = ""
                        ' The column list names FLG01–FLG30, while only FLG01–FLG21 get computed
                        ' values. The Values list must stay in exactly this order.
                        strSQL += "INSERT INTO 月年有無表"
                        strSQL += "  ("
                        strSQL += "   NENDO"
                        strSQL += "   ,TUKI"
                        strSQL += "   ,TCD"
                        strSQL += "   ,順位"
                        strSQL += "   ,HCD"
                        strSQL += "   ,DIV"
                        strSQL += "   ,FLG01"
                        strSQL += "   ,FLG02"
                        strSQL += "   ,FLG03"
                        strSQL += "   ,FLG04"
                        strSQL += "   ,FLG05"
                        strSQL += "   ,FLG06"
                        strSQL += "   ,FLG07"
                        strSQL += "   ,FLG08"
                        strSQL += "   ,FLG09"
                        strSQL += "   ,FLG10"
                        strSQL += "   ,FLG11"
                        strSQL += "   ,FLG12"
                        strSQL += "   ,FLG13"
                        strSQL += "   ,FLG14"
                        strSQL += "   ,FLG15"
                        strSQL += "   ,FLG16"
                        strSQL += "   ,FLG17"
                        strSQL += "   ,FLG18"
                        strSQL += "   ,FLG19"
                        strSQL += "   ,FLG20"
                        strSQL += "   ,FLG21"
                        strSQL += "   ,FLG22"
                        strSQL += "   ,FLG23"
                        strSQL += "   ,FLG24"
                        strSQL += "   ,FLG25"
                        strSQL += "   ,FLG26"
                        strSQL += "   ,FLG27"
                        strSQL += "   ,FLG28"
                        strSQL += "   ,FLG29"
                        strSQL += "   ,FLG30"
                        strSQL += "   ,TOTAL"
                        strSQL += "   ,削除後TOTAL"
                        strSQL += ") Values  ("
                        ' The Values list follows the column order above: NENDO, then TUKI as
                        ' Null, TCD, 順位, HCD and DIV 2, then the flags.
                        strSQL += "'" & NENDO & "'"
                        strSQL += ",Null"
                        strSQL += "," & r("TCD")
                        strSQL += ","
                        ' 順位 is computed again with the same HCD rules as in the UPDATE, so both
                        ' paths store the same rank.
                        If r("HCD") = 0 Then
                            strSQL += "3"
                        ElseIf r("HCD") = 888 Then
                            strSQL += "2"
                        ElseIf r("HCD") >= 900 And r("hcd") <= 999 Then
                            strSQL += "1"
                        Else
                            strSQL += "0"
                        End If
                        strSQL += "," & r("HCD")
                        strSQL += ",2"
                        ' Each flag is checked again with a new Exist call rather than reused from
                        ' the UPDATE pass, so every master row that reaches the INSERT makes up to
                        ' 42 Exist calls.
                        If Exist(1, "NENA0", "HCD", "NENDO  = '" & NENDO & "' And TCD = " & r("TCD") & " And HCD = " & r("HCD")) = True Then
                            strSQL += ",1"
                            i += 1
                        Else
                            strSQL += ",0"
                        End If
                        ' An inline If picks the same source as the FLG02 switch in the UPDATE:
                        ' NENB県 from 2018 when gHCD is 0, otherwise NENB0.
                        If Exist(1, If(gNENDO >= "2018/01/01" And gHCD = 0, "NENB県", "NENB0"), "HCD", "NENDO = '" & NENDO & "' And TCD = " & r("TCD") & " And HCD = " & r("HCD")) = True Then
                            strSQL += ",1"
                            i += 1
                        Else
                            strSQL += ",0"
                        End If
                        If Exist(1, "NENB2", "HCD", "NENDO = '" & NENDO & "' And TCD = " & r("TCD") & " And HCD = " & r("HCD")) = True Then
                            strSQL += ",1"
                            i += 1
                        Else
                            strSQL += ",0"
                        End If
                        If Exist(1, "NENC0", "HCD", "NENDO = '" & NENDO & "' And TCD = " & r("TCD") & " And HCD = " & r("HCD")) = True Then
                            strSQL += ",1"
                            i += 1
                        Else
                            strSQL += ",0"
                        End If
                        If Exist(1, "NEND0", "HCD", "NENDO = '" & NENDO & "' And TCD = " & r("TCD") & " And HCD = " & r("HCD")) = True Then
                            strSQL += ",1"
                            i += 1
                        Else
                            strSQL += ",0"
                        End If
                        ' This inline If mirrors the FLG06 switch, choosing between NENE県 and
                        ' NENE0.
                        If Exist(1, If(gNENDO >= "2018/01/01" And gHCD = 0, "NENE県", "NENE0"), "HCD", "NENDO = '" & NENDO & "' And TCD = " & r("TCD") & " And HCD = " & r("HCD")) = True Then
                            strSQL += ",1"
                            i += 1
                        Else
                            strSQL += ",0"
                        End If
                        If Exist(1, "NENF0", "HCD", "NENDO = '" & NENDO & "' And TCD = " & r("TCD") & " And HCD = " & r("HCD")) = True Then
                            strSQL += ",1"
                            i += 1
                        Else
                            strSQL += ",0"
                        End If
                        If Exist(1, "NENG0", "HCD", "NENDO = '" & NENDO & "' And TCD = " & r("TCD") & " And HCD = " & r("HCD")) = True Then
                            strSQL += ",1"
                            i += 1
                        Else
                            strSQL += ",0"
                        End If
                        If Exist(1, "NENB3", "HCD", "NENDO = '" & NENDO & "' And TCD = " & r("TCD") & " And HCD = " & r("HCD")) = True Then
                            strSQL += ",1"
                            i += 1
                        Else
                            strSQL += ",0"
                        End If
                        If Exist(1, "NENE2", "HCD", "NENDO = '" & NENDO & "' And TCD = " & r("TCD") & " And HCD = " & r("HCD")) = True Then
                            strSQL += ",1"
                            i += 1
                        Else
                            strSQL += ",0"
                        End If
                        If Exist(1, "NENE3", "HCD", "NENDO = '" & NENDO & "' And TCD = " & r("TCD") & " And HCD = " & r("HCD")) = True Then
                            strSQL += ",1"
                            i += 1
                        Else
                            strSQL += ",0"
                        End If
                        If Exist(1, "NENC02", "HCD", "NENDO = '" & NENDO & "' And TCD = " & r("TCD") & " And HCD = " & r("HCD")) = True Then
                            strSQL += ",1"
                            i += 1
                        Else
                            strSQL += ",0"
                        End If
                        If Exist(1, "NENC03", "HCD", "NENDO = '" & NENDO & "' And TCD = " & r("TCD") & " And HCD = " & r("HCD")) = True Then
                            strSQL += ",1"
                            i += 1
                        Else
                            strSQL += ",0"
                        End If
                        If Exist(1, "NENC04", "HCD", "NENDO = '" & NENDO & "' And TCD = " & r("TCD") & " And HCD = " & r("HCD")) = True Then
                            strSQL += ",1"
                            i += 1
                        Else
                            strSQL += ",0"
                        End If
                        If Exist(1, "NENF02", "HCD", "NENDO = '" & NENDO & "' And TCD = " & r("TCD") & " And HCD = " & r("HCD")) = True Then
                            strSQL += ",1"
                            i += 1
                        Else
                            strSQL += ",0"
                        End If
                        If Exist(1, "NENF03", "HCD", "NENDO = '" & NENDO & "' And TCD = " & r("TCD") & " And HCD = " & r("HCD")) = True Then
                            strSQL += ",1"
                            i += 1
                        Else
                            strSQL += ",0"
                        End If
                        If Exist(1, "NENF04", "HCD", "NENDO = '" & NENDO & "' And TCD = " & r("TCD") & " And HCD = " & r("HCD")) = True Then
                            strSQL += ",1"
                            i += 1
                        Else
                            strSQL += ",0"
                        End If
                        If Exist(1, "NENB4", "HCD", "NENDO = '" & NENDO & "' And TCD = " & r("TCD") & " And HCD = " & r("HCD")) = True Then
                            strSQL += ",1"
                            i += 1
                        Else
                            strSQL += ",0"
                        End If
                        If Exist(1, "NENC05", "HCD", "NENDO = '" & NENDO & "' And TCD = " & r("TCD") & " And HCD = " & r("HCD")) = True Then
                            strSQL += ",1"
                            i += 1
                        Else
                            strSQL += ",0"
                        End If
                        If Exist(1, "NENF05", "HCD", "NENDO = '" & NENDO & "' And TCD = " & r("TCD") & " And HCD = " & r("HCD")) = True Then
                            strSQL += ",1"
                            i += 1
                        Else
                            strSQL += ",0"
                        End If
                        ' This mirrors the FLG21 switch. From 2018 with gHCD 0 it checks NENB県
                        ' again, as FLG02 did.
                        If Exist(1, If(gNENDO >= "2018/01/01" And gHCD = 0, "NENB県", "NENB02"), "HCD", "NENDO = '" & NENDO & "' And TCD = " & r("TCD") & " And HCD = " & r("HCD")) = True Then
                            strSQL += ",1"
                            i += 1
                        Else
                            strSQL += ",0"
                        End If
                        ' These nine zeros fill FLG22–FLG30, which the UPDATE path leaves
                        ' unchanged.
                        strSQL += ",0"
                        strSQL += ",0"
                        strSQL += ",0"
                        strSQL += ",0"
                        strSQL += ",0"
                        strSQL += ",0"
                        strSQL += ",0"
                        strSQL += ",0"
                        strSQL += ",0"
                        ' i now holds only the count from this INSERT pass and becomes TOTAL. The
                        ' final 0 after it is 削除後TOTAL.
                        strSQL += "," & i
                        strSQL += ",0"
                        strSQL += ")"
                        ' The return value of the INSERT is not checked, and this row's processing
                        ' ends with it.
                        db.ExecuteSql5(strSQL, -1)
                    End If
                Loop
            End If
            ' The reader is disposed only on the success path. If an exception is thrown, it is
            ' left to the Finally block's disconnect.
            r.Dispose()

        Catch ex As Exception
            ' The original exception is kept as the inner exception, and the method name is added
            ' to the front of its message so the caller can tell where it failed.
            Throw New Exception("NAN集作 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure, so db is disconnected and disposed every time this
            ' method exits.
            Call db.Disconnect()
            Call db.Dispose()
        End Try
        ' Reached only when no exception was thrown.
        Return True
    End Function
End Class
End Namespace
