' Keeps per-month status rows in the kokuho database up to date. GS削4 recomputes presence flags
' and a count on each matching 月年有無表 row by probing related tables through Exist, while the other
' methods insert, flag, reset or time-stamp 状況F rows. Most methods share one row filter: with g選択
' = 0 only the given HCD is touched, and with g選択 = 1 every HCD whose 保険者マスタ SEL is 1 is touched.
' GS削4 works on a Db passed in by its caller; every other method connects the class-level db to
' "kokuho" itself and disconnects and disposes it in Finally. GS前 and GS特 handle DIV 'G' rows,
' while the HT methods handle DIV 'B' rows, and HT前, HT画 and HT印 only change DIV 'B' rows that
' already exist, such as those HT作 inserts.
Imports System.Data.Odbc
Imports iTextSharp.text
Imports iTextSharp.text.pdf

Namespace KLTAN13
Partial Public Class LanvotroClass
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Uses the caller's Db without connecting or disconnecting it, and runs each row's UPDATE on
    ''' that same Db while the reader is still open. It returns True or throws.
    ''' </summary>
    Public Function GS削4(ByVal Db As OdbcDbIf, _
                          ByVal gTCD As Integer, _
                           ByVal gSYM As DateTime, _
                           ByVal gEYM As DateTime, _
                          ByVal g選択 As Integer) As Boolean
        Dim sql As String = ""
        Dim ODR As OdbcDataReader = Nothing
        Dim cm As New ClsCommon


        Try
            sql = ""
            sql &= " SELECT * FROM 月年有無表 as t1"
            ' AND binds tighter than OR, so the clause reads g選択 = 0 OR (SEL = 1 AND g選択 = 1). For
            ' example, g選択 = 1 with SEL 0 skips the row. BETWEEN includes both gSYM and gEYM.
            ' Dates enter the SQL through VB string concatenation, so their text follows the
            ' current culture's format.
            sql &= "  WHERE t1.TUKI between '" & gSYM & "' AND '" & gEYM & "' AND TCD=" & gTCD & " AND t1.DIV='1' AND ((" & g選択 & "  = 0) OR (SELECT SEL FROM 保険者マスタ WHERE TCD=t1.TCD AND HCD=t1.HCD) =1 AND " & g選択 & "=1) "
            ODR = Db.ExecuteSql2(sql, -1)

            If ODR.HasRows = True Then
                While ODR.Read

                    Dim TK As DateTime = CDate(ODR.Item("TUKI"))
                    ' gKSYM starts as January 1 of TUKI's year. It becomes the NENDO value for the
                    ' GETUB0, GETUE0 and GETUB02 checks.
                    Dim gKSYM As DateTime = CDate(TK.ToString("yyyy") & "/01/01")
                    Dim CNT As Integer = 0

                    ' Characters 4–5 of "yyyyMMdd" are the two-digit month, so a TUKI in February
                    ' gives "02".
                    Select Case TK.ToString("yyyyMMdd").Substring(4, 2)
                        Case "01", "02", "03"
                            ' For January to March, the base year comes from HIdukeWA(TK, -1, "Y")
                            ' and is then cut back to January 1 of that result's year. These three
                            ' months therefore can take NENDO from a different year than April
                            ' onward.
                            gKSYM = HIdukeWA(TK, -1, "Y")
                            gKSYM = CDate(gKSYM.ToString("yyyy") & "/01/01")

                    End Select
                    ' Each flag is 1 when Exist reports a match in the named table for this TUKI,
                    ' TCD and HCD, and each 1 adds to CNT. TOTAL therefore equals the number of
                    ' flags set, so seven tables found give TOTAL 7.
                    sql = ""
                    sql &= "UPDATE 月年有無表"
                    sql &= "   SET FLG01 = "
                    ' In a single-line If, both statements after Then run only when Exist returns
                    ' True. The flag and CNT therefore always move together. Each Exist call is a
                    ' separate query.
                    If Exist(Db, 1, "GETUA0", "HCD", "TUKI='" & ODR.Item("TUKI") & "' AND TCD=" & ODR.Item("TCD") & " AND HCD=" & ODR.Item("HCD")) = True Then sql &= "1" : CNT += 1 Else sql &= "0"
                    sql &= "   ,FLG02 = "
                    If Exist(Db, 1, "GETUB0", "HCD", "NENDO='" & gKSYM & "' AND TUKI='" & ODR.Item("TUKI") & "' AND TCD=" & ODR.Item("TCD") & " AND HCD=" & ODR.Item("HCD")) = True Then sql &= "1" : CNT += 1 Else sql &= "0"
                    sql &= "   ,FLG03 = "
                    If Exist(Db, 1, "GETUC0", "HCD", "TUKI='" & ODR.Item("TUKI") & "' AND TCD=" & ODR.Item("TCD") & " AND HCD=" & ODR.Item("HCD")) = True Then sql &= "1" : CNT += 1 Else sql &= "0"
                    sql &= "   ,FLG04 = "
                    If Exist(Db, 1, "GETUD0", "HCD", "TUKI='" & ODR.Item("TUKI") & "' AND TCD=" & ODR.Item("TCD") & " AND HCD=" & ODR.Item("HCD")) = True Then sql &= "1" : CNT += 1 Else sql &= "0"
                    sql &= "   ,FLG05 = "
                    If Exist(Db, 1, "GETUE0", "HCD", "NENDO='" & gKSYM & "' AND TUKI='" & ODR.Item("TUKI") & "' AND TCD=" & ODR.Item("TCD") & " AND HCD=" & ODR.Item("HCD")) = True Then sql &= "1" : CNT += 1 Else sql &= "0"
                    sql &= "   ,FLG06 = "
                    If Exist(Db, 1, "GETUF0", "HCD", "TUKI='" & ODR.Item("TUKI") & "' AND TCD=" & ODR.Item("TCD") & " AND HCD=" & ODR.Item("HCD")) = True Then sql &= "1" : CNT += 1 Else sql &= "0"
                    sql &= "   ,FLG07 = "
                    ' FLG07 is checked only for April and May TUKI, against NENDO one HIdukeWA
                    ' step before gKSYM. Other months write 0 without querying.
                    Select Case TK.ToString("yyyyMMdd").Substring(4, 2)
                        Case "04", "05"
                            If Exist(Db, 1, "GETUB0", "HCD", "NENDO='" & HIdukeWA(gKSYM, -1, "Y") & "' AND TUKI='" & ODR.Item("TUKI") & "' AND TCD=" & ODR.Item("TCD") & " AND HCD=" & ODR.Item("HCD")) = True Then sql &= "1" : CNT += 1 Else sql &= "0"
                        Case Else
                            sql &= "0"
                    End Select

                    sql &= "   ,FLG08 = "
                    ' Same April/May-only rule as FLG07, applied to GETUE0.
                    Select Case TK.ToString("yyyyMMdd").Substring(4, 2)
                        Case "04", "05"
                            If Exist(Db, 1, "GETUE0", "HCD", "NENDO='" & HIdukeWA(gKSYM, -1, "Y") & "' AND TUKI='" & ODR.Item("TUKI") & "' AND TCD=" & ODR.Item("TCD") & " AND HCD=" & ODR.Item("HCD")) = True Then sql &= "1" : CNT += 1 Else sql &= "0"
                        Case Else
                            sql &= "0"
                    End Select

                    sql &= "   ,FLG09 = "
                    ' FLG09 to FLG14, FLG17 and FLG18 match on TUKI, TCD and HCD only, with no
                    ' NENDO condition.
                    If Exist(Db, 1, "GETUC02", "HCD", "TUKI='" & ODR.Item("TUKI") & "' AND TCD=" & ODR.Item("TCD") & " AND HCD=" & ODR.Item("HCD")) = True Then sql &= "1" : CNT += 1 Else sql &= "0"
                    sql &= "   ,FLG10 = "
                    If Exist(Db, 1, "GETUC03", "HCD", "TUKI='" & ODR.Item("TUKI") & "' AND TCD=" & ODR.Item("TCD") & " AND HCD=" & ODR.Item("HCD")) = True Then sql &= "1" : CNT += 1 Else sql &= "0"
                    sql &= "   ,FLG11 = "
                    If Exist(Db, 1, "GETUC04", "HCD", "TUKI='" & ODR.Item("TUKI") & "' AND TCD=" & ODR.Item("TCD") & " AND HCD=" & ODR.Item("HCD")) = True Then sql &= "1" : CNT += 1 Else sql &= "0"
                    sql &= "   ,FLG12 = "
                    If Exist(Db, 1, "GETUF02", "HCD", "TUKI='" & ODR.Item("TUKI") & "' AND TCD=" & ODR.Item("TCD") & " AND HCD=" & ODR.Item("HCD")) = True Then sql &= "1" : CNT += 1 Else sql &= "0"
                    sql &= "   ,FLG13 = "
                    If Exist(Db, 1, "GETUF03", "HCD", "TUKI='" & ODR.Item("TUKI") & "' AND TCD=" & ODR.Item("TCD") & " AND HCD=" & ODR.Item("HCD")) = True Then sql &= "1" : CNT += 1 Else sql &= "0"
                    sql &= "   ,FLG14 = "
                    If Exist(Db, 1, "GETUF04", "HCD", "TUKI='" & ODR.Item("TUKI") & "' AND TCD=" & ODR.Item("TCD") & " AND HCD=" & ODR.Item("HCD")) = True Then sql &= "1" : CNT += 1 Else sql &= "0"
                    sql &= "   ,FLG15 = "
                    ' FLG15 uses the same NENDO as FLG02, but checks GETUB02.
                    If Exist(Db, 1, "GETUB02", "HCD", "NENDO='" & gKSYM & "' AND TUKI='" & ODR.Item("TUKI") & "' AND TCD=" & ODR.Item("TCD") & " AND HCD=" & ODR.Item("HCD")) = True Then sql &= "1" : CNT += 1 Else sql &= "0"
                    sql &= "   ,FLG16 = "
                    ' Same April/May-only rule as FLG07, applied to GETUB02.
                    Select Case TK.ToString("yyyyMMdd").Substring(4, 2)
                        Case "04", "05"
                            If Exist(Db, 1, "GETUB02", "HCD", "NENDO='" & HIdukeWA(gKSYM, -1, "Y") & "' AND TUKI='" & ODR.Item("TUKI") & "' AND TCD=" & ODR.Item("TCD") & " AND HCD=" & ODR.Item("HCD")) = True Then sql &= "1" : CNT += 1 Else sql &= "0"
                        Case Else
                            sql &= "0"
                    End Select
                    sql &= "   ,FLG17 = "
                    If Exist(Db, 1, "GETUC05", "HCD", "TUKI='" & ODR.Item("TUKI") & "' AND TCD=" & ODR.Item("TCD") & " AND HCD=" & ODR.Item("HCD")) = True Then sql &= "1" : CNT += 1 Else sql &= "0"
                    sql &= "   ,FLG18 = "
                    If Exist(Db, 1, "GETUF05", "HCD", "TUKI='" & ODR.Item("TUKI") & "' AND TCD=" & ODR.Item("TCD") & " AND HCD=" & ODR.Item("HCD")) = True Then sql &= "1" : CNT += 1 Else sql &= "0"
                    ' FLG19 and FLG20 are always 0. TOTAL can therefore reach at most 18 in April
                    ' and May, and at most 15 in other months, since FLG07, FLG08 and FLG16 are
                    ' fixed at 0 there.
                    sql &= "   ,FLG19 = " & "0"
                    sql &= "   ,FLG20 = " & "0"
                    sql &= "   ,TOTAL = " & CNT
                    ' 削除後TOTAL is reset to 0 on every row this method recomputes.
                    sql &= "   ,削除後TOTAL = 0"
                    ' The key, including DIV, is copied from the row just read. The UPDATE
                    ' therefore targets rows sharing that row's TUKI, TCD, HCD and DIV.
                    sql &= " WHERE TUKI = '" & ODR.Item("TUKI") & "'"
                    sql &= "   AND TCD  = " & ODR.Item("TCD")
                    sql &= "   AND HCD  = " & ODR.Item("HCD")
                    sql &= "   AND DIV  = '" & ODR.Item("DIV") & "'"
                    Call Db.ExecuteSql5(sql, -1)
                End While
            End If
        Catch ex As Exception
            ' Wraps the failure with the method name as a prefix and keeps the original exception
            ' as the inner exception.
            Throw New Exception("GS削4 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure, so the reader is released even when an Exist call
            ' or UPDATE throws.
            If ODR IsNot Nothing Then ODR.Dispose()
        End Try
        ' Also reached when no row matched; in that case nothing is updated.
        Return True
    End Function

    ''' <summary>
    ''' 月の国保チェック実行
    ''' </summary>
    Public Function GS前(ByVal gTCD As Integer, ByVal gHCD As Integer, ByVal gTUKI As DateTime, ByVal g選択 As Integer) As Boolean
        Dim sql As String = ""
        Dim cm As New ClsCommon

        Try
            sql = ""
            sql &= " UPDATE 状況F as t1"
            sql &= "   SET 前処理F = 1"
            sql &= "      ,画面F   = 1"
            ' HCD 0, 888 and 999 are excluded even when their SEL is 1. For example, g選択 = 0 with
            ' gHCD = 888 updates nothing.
            sql &= "  WHERE t1.TUKI = '" & gTUKI & "' AND t1.TCD = " & gTCD & " AND ((t1.HCD = " & gHCD & " AND " & g選択 & "  = 0) OR ((SELECT SEL FROM 保険者マスタ WHERE TCD=t1.TCD AND HCD=t1.HCD)=1 AND " & g選択 & "=1))  AND t1.DIV='G' AND t1.HCD<>0 AND t1.HCD<>888 AND t1.HCD<>999 "
            db.Connect("kokuho")
            Call db.ExecuteSql5(sql, -1)
        Catch ex As Exception
            Throw New Exception("GS前 " & ex.Message, ex)
        Finally
            ' Finally disconnects and disposes db even when Connect or the UPDATE throws.
            db.Disconnect()
            db.Dispose()
        End Try
        Return True
    End Function

    ''' <summary>
    ''' 保険者チェック状況テーブル書き込み
    ''' </summary>
    Public Function HT作(ByVal gTCD As Integer, ByVal gHCD As Integer, ByVal gTUKI As DateTime, ByVal g選択 As Integer) As Boolean
        Dim sql As String = ""
        Dim ODR As OdbcDataReader = Nothing
        Dim cm As New ClsCommon

        Try
            sql = ""
            sql &= " SELECT * FROM 保険者マスタ as t1"
            ' HCD is limited to 300–887 inclusive. NOT EXISTS skips any HCD that already has a DIV
            ' 'B' 状況F row for gTUKI, so repeating the call adds no duplicate rows.
            sql &= "  WHERE t1.TCD = " & gTCD & " AND ((HCD = " & gHCD & " AND " & g選択 & " = 0) Or  (t1.SEL = 1 AND " & g選択 & " = 1)) AND t1.HCD >= 300 AND t1.HCD <= 887 " & _
                   " AND NOT EXISTS(SELECT HCD FROM 状況F WHERE TUKI ='" & gTUKI & "' AND TCD=t1.TCD AND HCD=t1.HCD AND DIV='B')"
            db.Connect("kokuho")
            ODR = db.ExecuteSql2(sql, -1)

            If ODR.HasRows = True Then
                While ODR.Read
                    sql = ""
                    ' The insert has 18 values: NENDO Null, the key with DIV 'B', nine status
                    ' flags at 0, and four date/time columns at Null.
                    sql &= "INSERT INTO 状況F"
                    sql &= "  ("
                    sql &= "   NENDO"
                    sql &= "  ,TUKI"
                    sql &= "  ,TCD"
                    sql &= "  ,HCD"
                    sql &= "  ,DIV"
                    sql &= "  ,前処理F"
                    sql &= "  ,画面F"
                    sql &= "  ,更新F"
                    sql &= "  ,ﾁｪｯｸF"
                    sql &= "  ,ﾁｪｯｸ未F"
                    sql &= "  ,印刷F"
                    sql &= "  ,集計F"
                    sql &= "  ,ﾌﾛｯﾋﾟｨF"
                    sql &= "  ,完了F"
                    sql &= "  ,ﾁｪｯｸ日付"
                    sql &= "  ,ﾁｪｯｸ時間"
                    sql &= "  ,印刷日付"
                    sql &= "  ,印刷時間"
                    sql &= ") Values  ("
                    sql &= "Null"
                    sql &= ",'" & gTUKI & "'"
                    sql &= "," & ODR.Item("TCD")
                    sql &= "," & ODR.Item("HCD")
                    sql &= ",'" & "B" & "'"
                    sql &= "," & "0"
                    sql &= "," & "0"
                    sql &= "," & "0"
                    sql &= "," & "0"
                    sql &= "," & "0"
                    sql &= "," & "0"
                    sql &= "," & "0"
                    sql &= "," & "0"
                    sql &= "," & "0"
                    sql &= "," & "Null"
                    sql &= "," & "Null"
                    sql &= "," & "Null"
                    sql &= "," & "Null"
                    sql &= ")"
                    Call db.ExecuteSql5(sql, -1)
                End While
            End If
            ' Disposes the reader before Finally disconnects db.
            ODR.Dispose()
        Catch ex As Exception
            Throw New Exception("HT作 " & ex.Message, ex)
        Finally
            db.Disconnect()
            db.Dispose()
        End Try
        Return True
    End Function

    ''' <summary>
    ''' HT前処理
    ''' </summary>
    Public Function HT前(ByVal gTCD As Integer, ByVal gHCD As Integer, ByVal gTUKI As DateTime, ByVal g選択 As Integer) As Boolean
        Dim sql As String = ""
        Dim cm As New ClsCommon

        Try
            sql = ""
            sql &= " UPDATE 状況F as t1"
            sql &= "   SET 前処理F = 1"
            sql &= "      ,画面F   = 1"
            ' Uses the same flag update and selection as GS前, but for DIV 'B' rows in the HT作
            ' range of 300–887.
            sql &= "  WHERE t1.TUKI = '" & gTUKI & "' AND t1.TCD = " & gTCD & " AND ((t1.HCD = " & gHCD & " AND " & g選択 & "  = 0) OR ((SELECT SEL FROM 保険者マスタ WHERE TCD=t1.TCD AND HCD=t1.HCD)=1 AND " & g選択 & "=1))  AND t1.DIV='B' AND t1.HCD >=300 AND t1.HCD <= 887 "
            db.Connect("kokuho")
            Call db.ExecuteSql5(sql, -1)
        Catch ex As Exception
            Throw New Exception("HT前 " & ex.Message, ex)
        Finally
            db.Disconnect()
            db.Dispose()
        End Try
        Return True
    End Function

    ''' <summary>
    ''' HT画面消し
    ''' </summary>
    Public Function HT画(ByVal gTCD As Integer, ByVal gHCD As Integer, ByVal gTUKI As DateTime, ByVal gFLG As Integer) As Boolean
        Dim sql As String = ""
        Dim ODR As OdbcDataReader = Nothing
        Dim cm As New ClsCommon

        Try
            sql = ""
            sql &= " SELECT * FROM 状況F as t1"
            ' No g選択 here: only the single gHCD row set is read, with DIV 'B'.
            sql &= "  WHERE TUKI = '" & gTUKI & "' AND TCD=" & gTCD & " AND HCD=" & gHCD & " AND t1.DIV='B'"
            db.Connect("kokuho")
            ODR = db.ExecuteSql2(sql, -1)

            If ODR.HasRows = True Then
                While ODR.Read
                    sql = ""
                    sql &= "UPDATE 状況F"
                    sql &= "   SET 更新F = "
                    ' A flag already at 1 stays 1, and anything else takes gFLG. For example, 更新F
                    ' 0 with gFLG 1 becomes 1, while 更新F 1 with gFLG 0 stays 1.
                    If ODR.Item("更新F") = 1 Then
                        sql &= ODR.Item("更新F")
                    Else
                        sql &= gFLG
                    End If
                    sql &= "   ,ﾁｪｯｸF = "
                    ' ﾁｪｯｸF follows the same keep-if-1 rule as 更新F.
                    If ODR.Item("ﾁｪｯｸF") = 1 Then
                        sql &= ODR.Item("ﾁｪｯｸF")
                    Else
                        sql &= gFLG
                    End If
                    ' Clears print, summary, floppy and completion state and its timestamps, so
                    ' those steps show as not done. ﾁｪｯｸ未F is left unchanged.
                    sql &= "      ,前処理F = 1"
                    sql &= "      ,画面F   = 1"
                    sql &= "      ,印刷F   = 0"
                    sql &= "      ,集計F   = 0"
                    sql &= "      ,ﾌﾛｯﾋﾟｨF = 0"
                    sql &= "      ,完了F   = 0"
                    sql &= "      ,ﾁｪｯｸ日付 = Null"
                    sql &= "      ,ﾁｪｯｸ時間 = Null"
                    sql &= "      ,印刷日付 = Null"
                    sql &= "      ,印刷時間 = Null"
                    sql &= " WHERE TUKI = '" & ODR.Item("TUKI") & "'"
                    sql &= "   AND TCD  = " & ODR.Item("TCD")
                    sql &= "   AND HCD  = " & ODR.Item("HCD")
                    sql &= "   AND DIV  = '" & ODR.Item("DIV") & "'"
                    Call db.ExecuteSql5(sql, -1)
                End While
            End If
            ODR.Dispose()
        Catch ex As Exception
            Throw New Exception("HT画 " & ex.Message, ex)
        Finally
            db.Disconnect()
            db.Dispose()
        End Try
        Return True
    End Function

    ''' <summary>
    ''' HT印刷処理
    ''' </summary>
    Public Function HT印(ByVal gTCD As Integer, ByVal gHCD As Integer, ByVal gTUKI As DateTime, ByVal g選択 As Integer, ByVal gSTRHCD As Integer, ByVal gENDHCD As Integer) As Boolean
        Dim sql As String = ""
        Dim ODR As OdbcDataReader = Nothing
        Dim cm As New ClsCommon

        Try
            sql = ""
            sql &= " SELECT * FROM 状況F as t1"
            ' The HCD bounds are inclusive and apply on top of the g選択 filter. With gSTRHCD
            ' greater than gENDHCD, nothing matches.
            sql &= "  WHERE TUKI = '" & gTUKI & "' AND TCD=" & gTCD & " AND ((HCD=" & gHCD & " AND " & g選択 & "=0) OR ((SELECT SEL FROM 保険者マスタ WHERE TCD=t1.TCD AND HCD=t1.HCD)=1 AND " & g選択 & "=1)) AND t1.DIV='B' AND t1.HCD between " & gSTRHCD & " AND " & gENDHCD
            db.Connect("kokuho")
            ODR = db.ExecuteSql2(sql, -1)

            If ODR.HasRows = True Then
                While ODR.Read
                    sql = ""
                    sql &= "UPDATE 状況F"
                    ' Today and Now are read again for each row, so rows stamped in one call can
                    ' carry different times. Both values are written as culture-formatted strings.
                    sql &= "   SET 印刷日付 = '" & Date.Today & "'"
                    sql &= "      ,印刷時間 = '" & DateTime.Now.ToLongTimeString & "'"
                    sql &= " WHERE TUKI = '" & ODR.Item("TUKI") & "'"
                    sql &= "   AND TCD  = " & ODR.Item("TCD")
                    sql &= "   AND HCD  = " & ODR.Item("HCD")
                    sql &= "   AND DIV  = '" & ODR.Item("DIV") & "'"
                    Call db.ExecuteSql5(sql, -1)
                End While
            End If
            ODR.Dispose()
        Catch ex As Exception
            Throw New Exception("HT印 " & ex.Message, ex)
        Finally
            db.Disconnect()
            db.Dispose()
        End Try
        Return True
    End Function

    ''' <summary>
    ''' 国保集計済み 
    ''' </summary>
    Public Function GS特(ByVal gTCD As Integer, ByVal gHCD As Integer, ByVal gTUKI As DateTime, ByVal g選択 As Integer) As Boolean
        Dim sql As String = ""
        Dim cm As New ClsCommon

        Try
            sql = ""
            sql &= " UPDATE 状況F as t1"
            sql &= "   SET 集計F = 1"
            ' Sets only 集計F, on the same DIV 'G' rows that GS前 selects. No other flag or timestamp
            ' is changed.
            sql &= "  WHERE t1.TUKI = '" & gTUKI & "' AND t1.TCD = " & gTCD & " AND ((t1.HCD = " & gHCD & " AND " & g選択 & "  = 0) OR ((SELECT SEL FROM 保険者マスタ WHERE TCD=t1.TCD AND HCD=t1.HCD)=1 AND " & g選択 & "=1))  AND t1.DIV='G' AND t1.HCD<>0 AND t1.HCD<>888 AND t1.HCD<>999 "
            db.Connect("kokuho")
            Call db.ExecuteSql5(sql, -1)
        Catch ex As Exception
            Throw New Exception("GS特 " & ex.Message, ex)
        Finally
            db.Disconnect()
            db.Dispose()
        End Try
        Return True
    End Function

#Region "Private Function"

#End Region

End Class

End Namespace
