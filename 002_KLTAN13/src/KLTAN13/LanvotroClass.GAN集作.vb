' Builds or refreshes one presence row in 月年有無表 (DIV 1) for each 保険者マスタ row that matches a given
' TCD and HCD, for the month gTUKI. For every master row read, it works out a year-start date,
' then asks Exist whether matching rows are present in a series of GETU* tables and turns each
' answer into a 0/1 flag. It first tries an UPDATE keyed on TCD, HCD, TUKI and DIV 1. Only when
' that UPDATE reports 0 does it run the same checks again and INSERT a new row. The shared db
' connection is opened before the read, and it is closed and disposed in Finally on every path.
Option Explicit On
Option Strict Off

Imports Microsoft.VisualBasic
Imports System
Imports System.Web.Mail
Imports System.Data.Odbc
Imports Microsoft.ReportingServices.RdlExpressions.ExpressionHostObjectModel

Namespace KLTAN13
Partial Public Class LanvotroClass
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Returns True after every matched master row has been written. No path returns False, so any
    ''' failure reaches the caller as an exception that carries the method name.
    ''' </summary>
    Public Function GAN集作(gTCD As Integer, gHCD As Integer, gTUKI As Date) As Boolean
        Dim wSQL As String = ""
        Dim wDbRead As OdbcDataReader = Nothing
        Dim cm As ClsCommon = New ClsCommon
        Dim wSeireki As Long = cm.Refer("WORK変数", "和暦西暦変換変数", "", "")

        Try
            wSQL = ""
            ' The two numeric keys are written straight into the SQL text. The query may return
            ' zero, one or several master rows, and each one gets its own write pass below.
            wSQL &= " SELECT * FROM 保険者マスタ as t1"
            wSQL &= "  WHERE TCD  = " & gTCD
            wSQL &= "    AND HCD  = " & gHCD
            ' The connection opened here also serves the writes inside the loop, and those writes
            ' run while this reader is still being iterated.
            db.Connect("kokuho")
            wDbRead = db.ExecuteSql2(wSQL, -1)
            ' With no matching master rows, nothing is written and the method still returns True.
            If wDbRead.HasRows = True Then
                Do While wDbRead.Read()

                    '取得フラグセット
                    Dim wTotalCnt As Integer = 0
                    ' These dates depend only on gTUKI, so every master row in the loop gets the
                    ' same values.
                    Dim wTuki As Date = gTUKI
                    Dim wNendo As Date

                    ' The starting value is January 1 of the month's own year, e.g. a gTUKI of
                    ' 2024/05/01 gives 2024/01/01.
                    wNendo = CDate(wTuki.ToString("yyyy") & "/01/01")

                    ' Characters 4–5 of "yyyyMMdd" are the two-digit month. For January, February
                    ' or March, the year is instead taken from what HIdukeWA returns for -1 and
                    ' "Y", and is again set to January 1.
                    Select Case wTuki.ToString("yyyyMMdd").Substring(4, 2)
                        Case "01", "02", "03"
                            wNendo = HIdukeWA(wTuki, -1, "Y")
                            wNendo = CDate(wNendo.ToString("yyyy") & "/01/01")
                    End Select

                    ' The UPDATE runs first so an existing row for this TCD/HCD/month is
                    ' overwritten in place. The INSERT below runs only if this statement reports
                    ' no affected rows.
                    wSQL = ""
                    wSQL &= "UPDATE 月年有無表"
                    wSQL &= "   SET "
                    wSQL &= "   NENDO = NULL"
                    wSQL &= "  ,TUKI  = '" & gTUKI & "'"
                    wSQL &= "  ,TCD   = " & wDbRead("TCD")
                    ' 順位 comes from the master's HCD: 0 gives 3, 888 gives 2, 900 through 999
                    ' gives 1, and anything else gives 0. For example, HCD 950 gives 1 and HCD 100
                    ' gives 0. The INSERT repeats the same ladder, so the two must be kept in
                    ' step.
                    wSQL &= "  ,順位  = "
                    If wDbRead("HCD") = 0 Then
                        wSQL &= "3"
                    ElseIf wDbRead("HCD") = 888 Then
                        wSQL &= "2"
                    ElseIf wDbRead("HCD") >= 900 And wDbRead("hcd") <= 999 Then
                        wSQL &= "1"
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= "   ,HCD   = " & wDbRead("HCD")
                    wSQL &= "   ,DIV   = " & 1
                    ' Each FLGnn is 1 when Exist reports a match in its table for this TCD, HCD
                    ' and month, and 0 otherwise. Only FLG01 through FLG08 add to wTotalCnt.
                    wSQL &= "      ,FLG01 = "
                    If Exist(1, "GETUA0", "HCD", "TUKI  = '" & wTuki & "' And TCD = " & wDbRead("TCD") & " And HCD = " & wDbRead("HCD")) = True Then
                        wSQL &= "1"
                        wTotalCnt += 1
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= "      ,FLG02 = "
                    ' FLG02 and FLG05 also filter on NENDO, using the year-start date worked out
                    ' above.
                    If Exist(1, "GETUB0", "HCD", "NENDO = '" & wNendo & "' And TUKI = '" & wTuki & "' And TCD = " & wDbRead("TCD") & " And HCD = " & wDbRead("HCD")) = True Then
                        wSQL &= "1"
                        wTotalCnt += 1
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= "      ,FLG03 = "
                    If Exist(1, "GETUC0", "HCD", "TUKI = '" & wTuki & "' And TCD = " & wDbRead("TCD") & " And HCD = " & wDbRead("HCD")) = True Then
                        wSQL &= "1"
                        wTotalCnt += 1
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= "      ,FLG04 = "
                    If Exist(1, "GETUD0", "HCD", "TUKI = '" & wTuki & "' And TCD = " & wDbRead("TCD") & " And HCD = " & wDbRead("HCD")) = True Then
                        wSQL &= "1"
                        wTotalCnt += 1
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= "      ,FLG05 = "
                    If Exist(1, "GETUE0", "HCD", "NENDO = '" & wNendo & "' And TUKI = '" & wTuki & "' And TCD = " & wDbRead("TCD") & " And HCD = " & wDbRead("HCD")) = True Then
                        wSQL &= "1"
                        wTotalCnt += 1
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= "      ,FLG06 = "
                    If Exist(1, "GETUF0", "HCD", "TUKI  = '" & wTuki & "' And TCD = " & wDbRead("TCD") & " And HCD = " & wDbRead("HCD")) = True Then
                        wSQL &= "1"
                        wTotalCnt += 1
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= "      ,FLG07 = "
                    ' FLG07 and FLG08 check the same tables as FLG02 and FLG05, but with NENDO set
                    ' to the value HIdukeWA returns for wNendo with -1 and "Y".
                    If Exist(1, "GETUB0", "HCD", "NENDO = '" & HIdukeWA(wNendo, -1, "Y") & "' And TUKI = '" & wTuki & "' And TCD = " & wDbRead("TCD") & " And HCD = " & wDbRead("HCD")) = True Then
                        wSQL &= "1"
                        wTotalCnt += 1
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= "      ,FLG08 = "
                    If Exist(1, "GETUE0", "HCD", "NENDO = '" & HIdukeWA(wNendo, -1, "Y") & "' And TUKI = '" & wTuki & "' And TCD = " & wDbRead("TCD") & " And HCD = " & wDbRead("HCD")) = True Then
                        wSQL &= "1"
                        wTotalCnt += 1
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= "      ,FLG09 = "
                    ' From FLG09 on, a hit sets the flag but leaves wTotalCnt unchanged, so TOTAL
                    ' counts only the first eight checks.
                    If Exist(1, "GETUC02", "HCD", "TUKI  = '" & wTuki & "' And TCD = " & wDbRead("TCD") & " And HCD = " & wDbRead("HCD")) = True Then
                        wSQL &= "1"
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= "      ,FLG10 = "
                    If Exist(1, "GETUC03", "HCD", "TUKI  = '" & wTuki & "' And TCD = " & wDbRead("TCD") & " And HCD = " & wDbRead("HCD")) = True Then
                        wSQL &= "1"
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= "      ,FLG11 = "
                    If Exist(1, "GETUC04", "HCD", "TUKI  = '" & wTuki & "' And TCD = " & wDbRead("TCD") & " And HCD = " & wDbRead("HCD")) = True Then
                        wSQL &= "1"
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= "      ,FLG12 = "
                    If Exist(1, "GETUF02", "HCD", "TUKI  = '" & wTuki & "' And TCD = " & wDbRead("TCD") & " And HCD = " & wDbRead("HCD")) = True Then
                        wSQL &= "1"
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= "      ,FLG13 = "
                    If Exist(1, "GETUF03", "HCD", "TUKI  = '" & wTuki & "' And TCD = " & wDbRead("TCD") & " And HCD = " & wDbRead("HCD")) = True Then
                        wSQL &= "1"
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= "      ,FLG14 = "
                    If Exist(1, "GETUF04", "HCD", "TUKI  = '" & wTuki & "' And TCD = " & wDbRead("TCD") & " And HCD = " & wDbRead("HCD")) = True Then
                        wSQL &= "1"
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= "      ,FLG15 = "
                    ' FLG15 and FLG16 test GETUB02 with the two NENDO values used by FLG02 and
                    ' FLG07.
                    If Exist(1, "GETUB02", "HCD", "NENDO = '" & wNendo & "' And TUKI = '" & wTuki & "' And TCD = " & wDbRead("TCD") & " And HCD = " & wDbRead("HCD")) = True Then
                        wSQL &= "1"
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= "      ,FLG16 = "
                    If Exist(1, "GETUB02", "HCD", "NENDO = '" & HIdukeWA(wNendo, -1, "Y") & "' And TUKI = '" & wTuki & "' And TCD = " & wDbRead("TCD") & " And HCD = " & wDbRead("HCD")) = True Then
                        wSQL &= "1"
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= "      ,FLG17 = "
                    If Exist(1, "GETUC05", "HCD", "TUKI  = '" & wTuki & "' And TCD = " & wDbRead("TCD") & " And HCD = " & wDbRead("HCD")) = True Then
                        wSQL &= "1"
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= "      ,FLG18 = "
                    If Exist(1, "GETUF05", "HCD", "TUKI  = '" & wTuki & "' And TCD = " & wDbRead("TCD") & " And HCD = " & wDbRead("HCD")) = True Then
                        wSQL &= "1"
                    Else
                        wSQL &= "0"
                    End If
                    ' FLG19 and FLG20 are forced to 0. FLG21 through FLG30 are not in this SET
                    ' list, so an existing row keeps its values for them.
                    wSQL &= "      ,FLG19 = 0"
                    wSQL &= "      ,FLG20 = 0"
                    ' TOTAL can range from 0 to 8. For example, hits in GETUA0 and GETUC02 only
                    ' give FLG01 = 1 and FLG09 = 1, but TOTAL = 1.
                    wSQL &= "      ,TOTAL = " & wTotalCnt
                    wSQL &= "      ,削除後TOTAL = 0"
                    ' The WHERE keys come from the master row, plus gTUKI and DIV 1. This update
                    ' therefore touches only the DIV 1 row for this month, and the SET clause
                    ' leaves all four key values as they were.
                    wSQL &= " WHERE TCD  = " & wDbRead("TCD")
                    wSQL &= "   AND HCD  = " & wDbRead("HCD")
                    wSQL &= "   AND TUKI = '" & gTUKI & "'"
                    wSQL &= "   AND DIV  = 1"

                    ' The INSERT path depends on the return value of ExecuteSql5 being the
                    ' affected-row count: 0 means no row exists yet for these keys.
                    If db.ExecuteSql5(wSQL, -1) = 0 Then

                        '取得フラグセット
                        wTotalCnt = 0
                        wSQL = ""
                        ' Values are matched to this column list by position. Adding, dropping or
                        ' reordering a flag here means changing the value list below in the same
                        ' place.
                        wSQL &= "INSERT INTO 月年有無表"
                        wSQL &= "  ("
                        wSQL &= "   NENDO"
                        wSQL &= "   ,TUKI"
                        wSQL &= "   ,TCD"
                        wSQL &= "   ,順位"
                        wSQL &= "   ,HCD"
                        wSQL &= "   ,DIV"
                        wSQL &= "   ,FLG01"
                        wSQL &= "   ,FLG02"
                        wSQL &= "   ,FLG03"
                        wSQL &= "   ,FLG04"
                        wSQL &= "   ,FLG05"
                        wSQL &= "   ,FLG06"
                        wSQL &= "   ,FLG07"
                        wSQL &= "   ,FLG08"
                        wSQL &= "   ,FLG09"
                        wSQL &= "   ,FLG10"
                        wSQL &= "   ,FLG11"
                        wSQL &= "   ,FLG12"
                        wSQL &= "   ,FLG13"
                        wSQL &= "   ,FLG14"
                        wSQL &= "   ,FLG15"
                        wSQL &= "   ,FLG16"
                        wSQL &= "   ,FLG17"
                        wSQL &= "   ,FLG18"
                        wSQL &= "   ,FLG19"
                        wSQL &= "   ,FLG20"
                        wSQL &= "   ,FLG21"
                        wSQL &= "   ,FLG22"
                        wSQL &= "   ,FLG23"
                        wSQL &= "   ,FLG24"
                        wSQL &= "   ,FLG25"
                        wSQL &= "   ,FLG26"
                        wSQL &= "   ,FLG27"
                        wSQL &= "   ,FLG28"
                        wSQL &= "   ,FLG29"
                        wSQL &= "   ,FLG30"
                        wSQL &= "   ,TOTAL"
                        wSQL &= "   ,削除後TOTAL"
                        wSQL &= ") Values  ("
                        ' NENDO is stored as NULL, as in the UPDATE, and TUKI uses wTuki, which
                        ' holds the same date as gTUKI.
                        wSQL &= "Null"
                        wSQL &= ",'" & wTuki & "'"
                        wSQL &= "," & wDbRead("TCD")
                        wSQL &= ","
                        ' Same 順位 ladder as in the UPDATE, applied to the master row's HCD.
                        If wDbRead("HCD") = 0 Then
                            wSQL &= "3"
                        ElseIf wDbRead("HCD") = 888 Then
                            wSQL &= "2"
                        ElseIf wDbRead("HCD") >= 900 And wDbRead("hcd") <= 999 Then
                            wSQL &= "1"
                        Else
                            wSQL &= "0"
                        End If
                        wSQL &= "," & wDbRead("HCD")
                        wSQL &= ",1"
                        ' These checks run in the same order and with the same filters as the
                        ' UPDATE, giving FLG01 through FLG18 in turn. The leading comma on each
                        ' value continues the list after DIV's 1.
                        If Exist(1, "GETUA0", "HCD", "TUKI  = '" & wTuki & "' And TCD = " & wDbRead("TCD") & " And HCD = " & wDbRead("HCD")) = True Then
                            wSQL &= ",1"
                            wTotalCnt += 1
                        Else
                            wSQL &= ",0"
                        End If
                        If Exist(1, "GETUB0", "HCD", "NENDO = '" & wNendo & "' And TUKI = '" & wTuki & "' And TCD = " & wDbRead("TCD") & " And HCD = " & wDbRead("HCD")) = True Then
                            wSQL &= ",1"
                            wTotalCnt += 1
                        Else
                            wSQL &= ",0"
                        End If
                        If Exist(1, "GETUC0", "HCD", "TUKI = '" & wTuki & "' And TCD = " & wDbRead("TCD") & " And HCD = " & wDbRead("HCD")) = True Then
                            wSQL &= ",1"
                            wTotalCnt += 1
                        Else
                            wSQL &= ",0"
                        End If
                        If Exist(1, "GETUD0", "HCD", "TUKI = '" & wTuki & "' And TCD = " & wDbRead("TCD") & " And HCD = " & wDbRead("HCD")) = True Then
                            wSQL &= ",1"
                            wTotalCnt += 1
                        Else
                            wSQL &= ",0"
                        End If
                        If Exist(1, "GETUE0", "HCD", "NENDO = '" & wNendo & "' And TUKI = '" & wTuki & "' And TCD = " & wDbRead("TCD") & " And HCD = " & wDbRead("HCD")) = True Then
                            wSQL &= ",1"
                            wTotalCnt += 1
                        Else
                            wSQL &= ",0"
                        End If
                        If Exist(1, "GETUF0", "HCD", "TUKI  = '" & wTuki & "' And TCD = " & wDbRead("TCD") & " And HCD = " & wDbRead("HCD")) = True Then
                            wSQL &= ",1"
                            wTotalCnt += 1
                        Else
                            wSQL &= ",0"
                        End If
                        ' FLG07 and FLG08 again use the NENDO value derived from wNendo with
                        ' HIdukeWA.
                        If Exist(1, "GETUB0", "HCD", "NENDO = '" & HIdukeWA(wNendo, -1, "Y") & "' And TUKI = '" & wTuki & "' And TCD = " & wDbRead("TCD") & " And HCD = " & wDbRead("HCD")) = True Then
                            wSQL &= ",1"
                            wTotalCnt += 1
                        Else
                            wSQL &= ",0"
                        End If
                        If Exist(1, "GETUE0", "HCD", "NENDO = '" & HIdukeWA(wNendo, -1, "Y") & "' And TUKI = '" & wTuki & "' And TCD = " & wDbRead("TCD") & " And HCD = " & wDbRead("HCD")) = True Then
                            wSQL &= ",1"
                            wTotalCnt += 1
                        Else
                            wSQL &= ",0"
                        End If
                        ' From here to FLG18, hits add to the flags only and not to wTotalCnt,
                        ' matching the UPDATE.
                        If Exist(1, "GETUC02", "HCD", "TUKI  = '" & wTuki & "' And TCD = " & wDbRead("TCD") & " And HCD = " & wDbRead("HCD")) = True Then
                            wSQL &= ",1"
                        Else
                            wSQL &= ",0"
                        End If
                        If Exist(1, "GETUC03", "HCD", "TUKI  = '" & wTuki & "' And TCD = " & wDbRead("TCD") & " And HCD = " & wDbRead("HCD")) = True Then
                            wSQL &= ",1"
                        Else
                            wSQL &= ",0"
                        End If
                        If Exist(1, "GETUC04", "HCD", "TUKI  = '" & wTuki & "' And TCD = " & wDbRead("TCD") & " And HCD = " & wDbRead("HCD")) = True Then
                            wSQL &= ",1"
                        Else
                            wSQL &= ",0"
                        End If
                        If Exist(1, "GETUF02", "HCD", "TUKI  = '" & wTuki & "' And TCD = " & wDbRead("TCD") & " And HCD = " & wDbRead("HCD")) = True Then
                            wSQL &= ",1"
                        Else
                            wSQL &= ",0"
                        End If
                        If Exist(1, "GETUF03", "HCD", "TUKI  = '" & wTuki & "' And TCD = " & wDbRead("TCD") & " And HCD = " & wDbRead("HCD")) = True Then
                            wSQL &= ",1"
                        Else
                            wSQL &= ",0"
                        End If
                        If Exist(1, "GETUF04", "HCD", "TUKI  = '" & wTuki & "' And TCD = " & wDbRead("TCD") & " And HCD = " & wDbRead("HCD")) = True Then
                            wSQL &= ",1"
                        Else
                            wSQL &= ",0"
                        End If
                        If Exist(1, "GETUB02", "HCD", "NENDO = '" & wNendo & "' And TUKI = '" & wTuki & "' And TCD = " & wDbRead("TCD") & " And HCD = " & wDbRead("HCD")) = True Then
                            wSQL &= ",1"
                        Else
                            wSQL &= ",0"
                        End If
                        If Exist(1, "GETUB02", "HCD", "NENDO = '" & HIdukeWA(wNendo, -1, "Y") & "' And TUKI = '" & wTuki & "' And TCD = " & wDbRead("TCD") & " And HCD = " & wDbRead("HCD")) = True Then
                            wSQL &= ",1"
                        Else
                            wSQL &= ",0"
                        End If
                        If Exist(1, "GETUC05", "HCD", "TUKI  = '" & wTuki & "' And TCD = " & wDbRead("TCD") & " And HCD = " & wDbRead("HCD")) = True Then
                            wSQL &= ",1"
                        Else
                            wSQL &= ",0"
                        End If
                        If Exist(1, "GETUF05", "HCD", "TUKI  = '" & wTuki & "' And TCD = " & wDbRead("TCD") & " And HCD = " & wDbRead("HCD")) = True Then
                            wSQL &= ",1"
                        Else
                            wSQL &= ",0"
                        End If
                        ' Twelve literal zeros fill FLG19 through FLG30. Their count must match
                        ' the twelve flag columns listed after FLG18.
                        wSQL &= ",0"
                        wSQL &= ",0"
                        wSQL &= ",0"
                        wSQL &= ",0"
                        wSQL &= ",0"
                        wSQL &= ",0"
                        wSQL &= ",0"
                        wSQL &= ",0"
                        wSQL &= ",0"
                        wSQL &= ",0"
                        wSQL &= ",0"
                        wSQL &= ",0"
                        ' TOTAL receives the count of hits among FLG01 through FLG08, and 削除後TOTAL
                        ' starts at 0.
                        wSQL &= "," & wTotalCnt
                        wSQL &= ",0"
                        wSQL &= ")"
                        ' The result of this INSERT is not checked, and the loop moves on to the
                        ' next master row either way.
                        db.ExecuteSql5(wSQL, -1)
                    End If
                Loop
            End If
            ' This is reached when the master query returned no rows or every row has been
            ' written.
            Return True
        Catch ex As Exception
            ' The original exception is kept as InnerException, and its message is prefixed with
            ' the method name so callers can tell where it came from.
            Throw New Exception("GAN集作 " & ex.Message, ex)
        Finally
            ' Finally runs on success and on failure alike. The reader is disposed before db is
            ' disconnected and disposed.
            If wDbRead IsNot Nothing Then wDbRead.Dispose()
            db.Disconnect()
            db.Dispose()
        End Try
    End Function

End Class
End Namespace
