' Keeps monthly status rows in 状況F (one per insurer) and 状況県F (the HCD=0 aggregate row), all under
' DIV 'G', as a ladder of 0/1 flags with date and time stamps. Each method opens "kokuho" on the
' shared db field and selects the affected rows with ExecuteSql2. It then issues one UPDATE or
' INSERT per row through ExecuteSql5 while the reader is still open, and disconnects and disposes
' db in Finally. GS作 inserts all-zero rows and GS画 marks the screen step while clearing later
' stages. GS印1 copies 印刷F into ﾌﾛｯﾋﾟｨF and GS完 copies ﾌﾛｯﾋﾟｨF into 完了F, so each stage's flag is
' fed by the one before; GS更 and GSK戻 move rows back by zeroing later flags, and GSK集 upserts the
' aggregate row.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class LanvotroClass : Inherits System.Web.UI.Page

    '----------------------------------------------------------------------------------------
    '   状況県Ｆ集計
    '----------------------------------------------------------------------------------------
    Public Function GSK集(ByVal gTCD As Integer, ByVal gTUKI As Date) As Boolean
        Dim strsql As String = ""
        Dim OdbcDtReader As OdbcDataReader = Nothing
        Dim Kyotu As New ClsCommon
        Dim nntuki As Long
        nntuki = Kyotu.Refer("WORK変数", "和暦西暦変換変数", "", "")

        ' Finally disconnects and disposes db even when a statement fails, so every method here
        ' connects again before it uses db.
        Try
            '保険者定義の取得
            strsql = ""
            strsql += " SELECT * FROM 保険者マスタ"
            ' Only the insurer-master row with HCD=0 for the given TCD is read, and its TCD and
            ' HCD become the key of the 状況県F row written below.
            strsql += "  WHERE TCD=" & gTCD & " AND HCD=0"

            'SQL実行
            db.Connect("kokuho")
            OdbcDtReader = db.ExecuteSql2(strsql, -1)

            If OdbcDtReader.HasRows Then
                '読込み 
                While OdbcDtReader.Read

                    Dim ixx As String
                    ' The two-digit month of gTUKI is taken from characters five and six of its
                    ' yyyyMMdd text; for example 2009-04-15 gives "20090415" and then "04".
                    ixx = gTUKI.ToString("yyyyMMdd").Substring(4, 2)


                    Dim MonthFlg As Integer
                    ' The TOTAL found in 月年有無表 for this month, TCD, HCD=0 and DIV=1 is converted
                    ' to an integer for comparison below; a value that cannot be converted raises
                    ' an exception, which the Catch rethrows.
                    MonthFlg = Convert.ToInt32(Kyotu.Refer2("月年有無表", "TOTAL", "TUKI='" & gTUKI & "' AND TCD=" & gTCD & " AND HCD=0 AND DIV=1", ""))


                    '状況県Ｆの更新 
                    strsql = ""
                    strsql += "UPDATE 状況県F"
                    strsql += "   SET NENDO = Null"
                    strsql += "      ,TUKI  = '" & gTUKI & "'"
                    strsql += "      ,TCD   = " & OdbcDtReader("TCD")
                    strsql += "      ,HCD   = " & OdbcDtReader("HCD")
                    strsql += "      ,DIV   = 'G'"
                    strsql += "      ,保険者F = 1"

                    ' ﾁｪｯｸF becomes 1 only when MonthFlg equals the count expected for the month
                    ' and period, and 0 otherwise.
                    strsql += "      ,ﾁｪｯｸF   = "

                    ' The yyyyMMdd text compares correctly as a string because every part has
                    ' fixed width. From 20080601 on, April and May expect 7 and other months 5;
                    ' before it, April and May expect 8 and other months 6. For example,
                    ' 2010-05-01 with MonthFlg 7 yields 1, but the same month with MonthFlg 5
                    ' yields 0.
                    If gTUKI.ToString("yyyyMMdd") >= "20080601" Then
                        If ixx = "04" Or ixx = "05" Then
                            If MonthFlg = 7 Then
                                strsql += "1"
                            Else
                                strsql += "0"
                            End If
                        Else
                            If MonthFlg = 5 Then
                                strsql += "1"
                            Else
                                strsql += "0"
                            End If
                        End If
                    Else
                        If ixx = "04" Or ixx = "05" Then
                            If MonthFlg = 8 Then
                                strsql += "1"
                            Else
                                strsql += "0"
                            End If
                        Else
                            If MonthFlg = 6 Then
                                strsql += "1"
                            Else
                                strsql += "0"
                            End If
                        End If
                    End If


                    strsql += "      ,ﾁｪｯｸ未F = 0"
                    ' 集計F is set to 1 while the pending, print, floppy and complete flags and all
                    ' four stamps are cleared, so rerunning the aggregation resets every later
                    ' stage of the row.
                    strsql += "      ,集計F   = 1"
                    strsql += "      ,印刷F   = 0"
                    strsql += "      ,ﾌﾛｯﾋﾟｨF = 0"
                    strsql += "      ,完了F   = 0"
                    strsql += "      ,ﾁｪｯｸ日付 = Null"
                    strsql += "      ,ﾁｪｯｸ時間 = Null"
                    strsql += "      ,印刷日付 = Null"
                    strsql += "      ,印刷時間 = Null"
                    strsql += " WHERE TCD  = " & OdbcDtReader("TCD")
                    strsql += "   AND HCD  = " & OdbcDtReader("HCD")
                    strsql += "   AND TUKI = '" & gTUKI & "'"
                    strsql += "   AND DIV  = 'G'"


                    'SQL実行
                    If db.ExecuteSql5(strsql, -1) = 0 Then
                        '状況県Ｆの追加 
                        strsql = ""
                        ' Reached only when the UPDATE reported 0, and the insert writes the same
                        ' values as the update, so both paths leave identical rows.
                        strsql += "INSERT INTO 状況県F"
                        strsql += "  ("
                        strsql += "   NENDO"
                        strsql += "  ,TUKI"
                        strsql += "  ,TCD"
                        strsql += "  ,HCD"
                        strsql += "  ,DIV"
                        strsql += "  ,保険者F"
                        strsql += "  ,ﾁｪｯｸF"
                        strsql += "  ,ﾁｪｯｸ未F"
                        strsql += "  ,集計F"
                        strsql += "  ,印刷F"
                        strsql += "  ,ﾌﾛｯﾋﾟｨF"
                        strsql += "  ,完了F"
                        strsql += "  ,ﾁｪｯｸ日付"
                        strsql += "  ,ﾁｪｯｸ時間"
                        strsql += "  ,印刷日付"
                        strsql += "  ,印刷時間"
                        strsql += ") Values  ("
                        strsql += "Null"
                        strsql += ",'" & gTUKI & "'"
                        strsql += "," & OdbcDtReader("TCD")
                        strsql += "," & OdbcDtReader("HCD")
                        strsql += ",'G'"
                        strsql += ",1"

                        strsql += ","

                        ' ﾁｪｯｸF is worked out by the same rule as in the update; a change to one
                        ' copy must also be made to the other, or inserted and updated rows will
                        ' disagree.
                        If gTUKI.ToString("yyyyMMdd") >= "20080601" Then
                            If ixx = "04" Or ixx = "05" Then
                                If MonthFlg = 7 Then
                                    strsql += "1"
                                Else
                                    strsql += "0"
                                End If
                            Else
                                If MonthFlg = 5 Then
                                    strsql += "1"
                                Else
                                    strsql += "0"
                                End If
                            End If
                        Else
                            If ixx = "04" Or ixx = "05" Then
                                If MonthFlg = 8 Then
                                    strsql += "1"
                                Else
                                    strsql += "0"
                                End If
                            Else
                                If MonthFlg = 6 Then
                                    strsql += "1"
                                Else
                                    strsql += "0"
                                End If
                            End If
                        End If


                        ' The positional values after ﾁｪｯｸF are ﾁｪｯｸ未F 0, 集計F 1, 印刷F 0, ﾌﾛｯﾋﾟｨF 0
                        ' and 完了F 0, then four Null stamps, and their order must match the column
                        ' list above.
                        strsql += ",0"
                        strsql += ",1"
                        strsql += ",0"
                        strsql += ",0"
                        strsql += ",0"
                        strsql += ",Null"
                        strsql += ",Null"
                        strsql += ",Null"
                        strsql += ",Null"
                        strsql += ")"

                        'SQL実行
                        db.ExecuteSql5(strsql, -1)
                    End If
                End While
            End If

            OdbcDtReader.Dispose()

        Catch ex As Exception
            ' The caught exception is kept as the inner exception, and the method name is put in
            ' front of the message so callers can tell which step failed.
            Throw New Exception("GSK集 " + ex.Message, ex)
        Finally
            db.Disconnect()
            db.Dispose()
        End Try

        ' True is returned on every path that does not throw, so failures reach the caller only as
        ' the rethrown exception.
        Return True
    End Function


    '----------------------------------------------------------------------------------------
    '   状況県Ｆ戻し
    '----------------------------------------------------------------------------------------
    Public Function GSK戻(ByVal gTCD As Integer, ByVal gTUKI As Date) As Boolean
        Dim strsql As String = ""
        Dim OdbcDtReader As OdbcDataReader = Nothing
        Dim Kyotu As New ClsCommon

        Try
            '状況県Ｆの情報取得 
            strsql = ""
            strsql += " SELECT * FROM 状況県F"
            ' Only the aggregate row (HCD=0, DIV 'G') for the month and TCD is selected; when none
            ' exists nothing changes and the method still returns True.
            strsql += "  WHERE TUKI = '" & gTUKI & "' AND TCD=" & gTCD & " AND HCD=0 AND DIV='G'"

            'SQL実行
            db.Connect("kokuho")
            OdbcDtReader = db.ExecuteSql2(strsql, -1)

            If OdbcDtReader.HasRows Then
                '読込み 
                While OdbcDtReader.Read
                    '状況県Ｆの更新 
                    strsql = ""
                    strsql += "UPDATE 状況県F"
                    ' Only the print, floppy and complete flags and the check and print stamps are
                    ' cleared; 集計F and ﾁｪｯｸF keep their values, so the row falls back to its state
                    ' just after aggregation.
                    strsql += "   SET 印刷F   = 0"
                    strsql += "      ,ﾌﾛｯﾋﾟｨF = 0"
                    strsql += "      ,完了F   = 0"
                    strsql += "      ,ﾁｪｯｸ日付 = Null"
                    strsql += "      ,ﾁｪｯｸ時間 = Null"
                    strsql += "      ,印刷日付 = Null"
                    strsql += "      ,印刷時間 = Null"
                    ' The key is rebuilt from the values just read, so the update matches exactly
                    ' the selected row.
                    strsql += " WHERE TUKI = '" & OdbcDtReader("TUKI") & "'"
                    strsql += "   AND TCD  = " & OdbcDtReader("TCD")
                    strsql += "   AND HCD  = " & OdbcDtReader("HCD")
                    strsql += "   AND DIV  = '" & OdbcDtReader("DIV") & "'"

                    'SQL実行
                    db.ExecuteSql5(strsql, -1)
                End While
            End If

            OdbcDtReader.Dispose()


        Catch ex As Exception
            Throw New Exception("GSK戻 " + ex.Message, ex)
        Finally
            db.Disconnect()
            db.Dispose()
        End Try

        Return True
    End Function

    '----------------------------------------------------------------------------------------
    '   状況Ｆ印刷日付（一括）
    '----------------------------------------------------------------------------------------
    Public Function GS印1(ByVal gTCD As Integer, _
    ByVal gHCD As Integer, _
    ByVal gTUKI As Date, _
     ByVal g選択 As Integer, _
     ByVal gSTRHCD As Integer, _
     ByVal gENDHCD As Integer) As Boolean

        Dim strsql As String = ""
        Dim OdbcDtReader As OdbcDataReader = Nothing
        Dim Kyotu As New ClsCommon

        Try
            strsql = ""
            strsql += " SELECT * FROM 状況F as t1"
            ' g選択 is embedded as a literal and evaluated by the database. With 0, only the row for
            ' gHCD matches; with 1, every row whose insurer has SEL=1 in 保険者マスタ matches. In both
            ' cases HCD must also lie between gSTRHCD and gENDHCD. For example, g選択=1 with gHCD=5
            ' gives "(HCD=5 AND 1=0) OR (...=1 AND 1=1)", so gHCD plays no part.
            strsql += "  WHERE TUKI = '" & gTUKI & "' AND TCD=" & gTCD & " AND ((HCD=" & gHCD & " AND " & g選択 & "=0) OR ((SELECT SEL FROM 保険者マスタ WHERE TCD=t1.TCD AND HCD=t1.HCD)=1 AND " & g選択 & "=1)) AND t1.DIV='G' AND t1.HCD between " & gSTRHCD & " AND " & gENDHCD

            'SQL実行
            db.Connect("kokuho")
            OdbcDtReader = db.ExecuteSql2(strsql, -1)

            If OdbcDtReader.HasRows Then
                '読込み 
                While OdbcDtReader.Read()
                    '状況Ｆの更新 
                    strsql = ""
                    strsql += "UPDATE 状況F"
                    ' ﾌﾛｯﾋﾟｨF takes the row's own 印刷F, so rows with 印刷F=1 get 1 and the rest get
                    ' 0, while the print date and time are stamped on every selected row.
                    strsql += "   SET ﾌﾛｯﾋﾟｨF  = " & OdbcDtReader("印刷F")
                    ' The date and time are read as each row's statement is built, so rows in one
                    ' run can carry slightly different times.
                    strsql += "      ,印刷日付 = '" & Date.Today & "'"
                    strsql += "      ,印刷時間 = '" & System.DateTime.Now.ToLongTimeString & "'"
                    strsql += " WHERE TUKI = '" & OdbcDtReader("TUKI") & "'"
                    strsql += "   AND TCD  = " & OdbcDtReader("TCD")
                    strsql += "   AND HCD  = " & OdbcDtReader("HCD")
                    strsql += "   AND DIV  = '" & OdbcDtReader("DIV") & "'"

                    'SQL実行
                    db.ExecuteSql5(strsql, -1)

                End While
            End If

            OdbcDtReader.Dispose()

        Catch ex As Exception
            Throw New Exception("GS印1 " + ex.Message, ex)
        Finally
            db.Disconnect()
            db.Dispose()
        End Try

        Return True
    End Function
    '----------------------------------------------------------------------------------------
    '   状況Ｆ印刷日付（単一）
    '----------------------------------------------------------------------------------------
    Public Function GS印2(ByVal gTCD As Integer, _
    ByVal gHCD As Integer, _
    ByVal gTUKI As Date, _
    ByVal g選択 As Integer, _
    ByVal gSTRHCD As Integer, _
     ByVal gENDHCD As Integer) As Boolean

        Dim strsql As String = ""
        Dim OdbcDtReader As OdbcDataReader = Nothing
        Dim Kyotu As New ClsCommon

        Try
            strsql = ""
            strsql += " SELECT * FROM 状況F as t1"
            ' The rows are chosen by the same g選択 switch and HCD bounds as GS印1.
            strsql += "  WHERE TUKI = '" & gTUKI & "' AND TCD=" & gTCD & " AND ((HCD=" & gHCD & " AND " & g選択 & "=0) OR ((SELECT SEL FROM 保険者マスタ WHERE TCD=t1.TCD AND HCD=t1.HCD)=1 AND " & g選択 & "=1)) AND t1.DIV='G' AND t1.HCD between " & gSTRHCD & " AND " & gENDHCD

            'SQL実行
            db.Connect("kokuho")
            OdbcDtReader = db.ExecuteSql2(strsql, -1)

            If OdbcDtReader.HasRows Then
                '読込み 
                While OdbcDtReader.Read()
                    '状況Ｆの更新 
                    strsql = ""
                    strsql += "UPDATE 状況F"
                    ' Unlike GS印1, only the print date and time are stamped, and ﾌﾛｯﾋﾟｨF keeps its
                    ' value.
                    strsql += "   SET 印刷日付 = '" & Date.Today & "'"
                    strsql += "      ,印刷時間 = '" & System.DateTime.Now.ToLongTimeString & "'"
                    strsql += " WHERE TUKI = '" & OdbcDtReader("TUKI") & "'"
                    strsql += "   AND TCD  = " & OdbcDtReader("TCD")
                    strsql += "   AND HCD  = " & OdbcDtReader("HCD")
                    strsql += "   AND DIV  = '" & OdbcDtReader("DIV") & "'"

                    'SQL実行
                    db.ExecuteSql5(strsql, -1)

                End While
            End If

            OdbcDtReader.Dispose()

        Catch ex As Exception
            Throw New Exception("GS印2 " + ex.Message, ex)
        Finally
            db.Disconnect()
            db.Dispose()
        End Try

        Return True
    End Function
    '----------------------------------------------------------------------------------------
    '   状況Ｆ画面実績（一括）
    '----------------------------------------------------------------------------------------
    Public Function GS画(ByVal gTCD As Integer, _
ByVal gHCD As Integer, _
ByVal gTUKI As Date, _
ByVal gFLG As Integer) As Boolean

        Dim strsql As String = ""
        Dim OdbcDtReader As OdbcDataReader = Nothing
        Dim Kyotu As New ClsCommon
        Dim ret As Boolean = False

        Try
            '指定された月が「更新実績有り」に存在する場合は、自動でチェックをつける。

            Dim Param As ClsCommon.Param_Struct
            ' The session's parameter structure decides whether GSKCL runs first for the same TCD,
            ' HCD and month. A False result from it ends this method with False before any change
            ' here, and Finally still runs on that return.
            Param = Session("Param")

            If Param.gken = "1" Then
                If GSKCL(gTCD, gHCD, gTUKI) = False Then
                    ret = False
                    Return ret
                End If
            End If

            strsql = ""
            strsql += " SELECT * FROM 状況F as t1"
            ' Only the single insurer gHCD is touched for the month, with no SEL-based selection.
            strsql += "  WHERE TUKI = '" & gTUKI & "' AND TCD=" & gTCD & " AND HCD=" & gHCD & " AND t1.DIV='G'"

            'SQL実行
            db.Connect("kokuho")
            OdbcDtReader = db.ExecuteSql2(strsql, -1)
            If OdbcDtReader.HasRows Then
                '読込み 
                While OdbcDtReader.Read()
                    '状況Ｆの更新 
                    strsql = ""
                    strsql += "UPDATE 状況F"
                    strsql += "   SET 更新F = "

                    ' A flag already at 1 stays 1, and otherwise it takes gFLG. For example, 更新F 0
                    ' with gFLG 1 becomes 1, while 更新F 1 with gFLG 0 stays 1, so this path can
                    ' raise 更新F and ﾁｪｯｸF but never lower them.
                    If OdbcDtReader("更新F") = 1 Then
                        strsql &= OdbcDtReader("更新F")
                    Else
                        strsql &= gFLG
                    End If

                    strsql += "   ,ﾁｪｯｸF = "

                    If OdbcDtReader("ﾁｪｯｸF") = 1 Then
                        strsql &= OdbcDtReader("ﾁｪｯｸF")
                    Else
                        strsql &= gFLG
                    End If

                    ' 前処理F and 画面F are set while every later flag and all six stamps are cleared,
                    ' so printing, floppy, completion and reporting must be redone after the
                    ' screen step.
                    strsql += "      ,前処理F = 1"
                    strsql += "      ,画面F   = 1"
                    strsql += "      ,印刷F   = 0"
                    strsql += "      ,集計F   = 0"
                    strsql += "      ,ﾌﾛｯﾋﾟｨF = 0"
                    strsql += "      ,完了F   = 0"
                    strsql += "      ,ﾁｪｯｸ日付 = Null"
                    strsql += "      ,ﾁｪｯｸ時間 = Null"
                    strsql += "      ,印刷日付 = Null"
                    strsql += "      ,印刷時間 = Null"

                    strsql += "      ,報告日付 = Null"
                    strsql += "      ,報告時間 = Null"

                    strsql += " WHERE TUKI = '" & OdbcDtReader("TUKI") & "'"
                    strsql += "   AND TCD  = " & OdbcDtReader("TCD")
                    strsql += "   AND HCD  = " & OdbcDtReader("HCD")
                    strsql += "   AND DIV  = '" & OdbcDtReader("DIV") & "'"

                    'SQL実行
                    db.ExecuteSql5(strsql, -1)

                End While
            End If

            OdbcDtReader.Dispose()


            ' Log rows for this month with 業務 事業月報 and the successful-report 動作内容 are deleted; the
            ' filter has no TCD or HCD condition, so it reaches every TCD and insurer for that
            ' month.
            strsql = "Delete From log情報 Where TUKI ='" & gTUKI & "' And 業務 = '事業月報' And 動作内容 = '県への報告（成功）';"
            db.ExecuteSql5(strsql, -1)

        Catch ex As Exception
            Throw New Exception("GS画 " + ex.Message, ex)
        Finally
            db.Disconnect()
            db.Dispose()
        End Try

        ret = True
        Return ret
    End Function
    '----------------------------------------------------------------------------------------
    '   状況Ｆ完了（一括）
    '----------------------------------------------------------------------------------------
    Public Function GS完(ByVal gTCD As Integer, _
    ByVal gHCD As Integer, _
    ByVal gSTUKI As Date, _
    ByVal gETUKI As Date) As Boolean

        Dim strsql As String = ""
        Dim OdbcDtReader As OdbcDataReader = Nothing
        Dim Kyotu As New ClsCommon

        Try

            strsql = ""
            strsql += " Select * FROM 状況F As t1"
            ' Every 状況F row for gHCD whose TUKI lies between gSTUKI and gETUKI inclusive is
            ' selected.
            strsql += "  WHERE t1.TUKI between '" & gSTUKI & "' AND '" & gETUKI & "' AND TCD=" & gTCD & " AND HCD=" & gHCD & " AND t1.DIV='G'"


            'SQL実行
            db.Connect("kokuho")
            OdbcDtReader = db.ExecuteSql2(strsql, -1)
            If OdbcDtReader.HasRows Then
                '読込み 
                While OdbcDtReader.Read()
                    '状況Ｆの更新 
                    strsql = ""
                    strsql += "UPDATE 状況F"
                    ' 完了F copies the row's ﾌﾛｯﾋﾟｨF, so only rows with ﾌﾛｯﾋﾟｨF=1 become complete,
                    ' while the report date and time are stamped on every selected row, including
                    ' those left at 0.
                    strsql += "   SET 完了F = " & OdbcDtReader("ﾌﾛｯﾋﾟｨF")
                    strsql += "      ,報告日付 = '" & Date.Today & "'"
                    strsql += "      ,報告時間 = '" & System.DateTime.Now.ToLongTimeString & "'"
                    strsql += " WHERE TUKI = '" & OdbcDtReader("TUKI") & "'"
                    strsql += "   AND TCD  = " & OdbcDtReader("TCD")
                    strsql += "   AND HCD  = " & OdbcDtReader("HCD")
                    strsql += "   AND DIV  = '" & OdbcDtReader("DIV") & "'"


                    'SQL実行
                    db.ExecuteSql5(strsql, -1)

                End While
            End If

            OdbcDtReader.Dispose()

        Catch ex As Exception
            Throw New Exception("GS完 " + ex.Message, ex)
        Finally
            db.Disconnect()
            db.Dispose()
        End Try

        Return True
    End Function
    '----------------------------------------------------------------------------------------
    '   状況Ｆチェック未（一括）
    '----------------------------------------------------------------------------------------
    Public Function GS更(ByVal gTCD As Integer, _
     ByVal gHCD As Integer, _
     ByVal gSTUKI As Date, _
     ByVal gETUKI As Date, _
     ByVal g選択 As Integer) As Boolean

        Dim strsql As String = ""
        Dim OdbcDtReader As OdbcDataReader = Nothing
        Dim Kyotu As New ClsCommon

        Try
            strsql = ""
            strsql += " SELECT * FROM 状況F as t1"
            ' The rows are chosen by the same g選択 switch as GS印1 across a range of months, but HCD
            ' is fixed to 1 through 887 instead of caller bounds.
            strsql += "  WHERE t1.TUKI between '" & gSTUKI & "' AND '" & gETUKI & "' AND TCD=" & gTCD & " AND ((HCD = " & gHCD & " AND " & g選択 & " = 0) Or ((SELECT SEL FROM 保険者マスタ WHERE TCD=t1.TCD And HCD=t1.HCD) = 1 AND " & g選択 & " = 1)) AND t1.DIV='G' AND t1.HCD between 1 AND 887"

            'SQL実行
            db.Connect("kokuho")
            OdbcDtReader = db.ExecuteSql2(strsql, -1)
            If OdbcDtReader.HasRows Then
                '読込み 
                While OdbcDtReader.Read()
                    '状況Ｆの更新 
                    strsql = ""
                    strsql += "UPDATE 状況F"
                    strsql += "   SET ﾁｪｯｸF ="

                    ' ﾁｪｯｸF is derived again from 更新F, becoming 1 when 更新F is 1 and 0 otherwise,
                    ' which overwrites any earlier check value.
                    If OdbcDtReader("更新F") = 1 Then
                        strsql += "1"
                    Else
                        strsql += "0"
                    End If

                    ' All later flags and all six stamps are reset, while 前処理F, 画面F and 更新F are
                    ' left as they are.
                    strsql += "      ,ﾁｪｯｸ未F = 0"
                    strsql += "      ,印刷F   = 0"
                    strsql += "      ,集計F   = 0"
                    strsql += "      ,ﾌﾛｯﾋﾟｨF = 0"
                    strsql += "      ,完了F   = 0"
                    strsql += "      ,ﾁｪｯｸ日付= Null"
                    strsql += "      ,ﾁｪｯｸ時間= Null"
                    strsql += "      ,印刷日付= Null"
                    strsql += "      ,印刷時間= Null"
                    strsql += "      ,報告日付= Null"
                    strsql += "      ,報告時間= Null"
                    strsql += " WHERE TUKI = '" & OdbcDtReader("TUKI") & "'"
                    strsql += "   AND TCD  = " & OdbcDtReader("TCD")
                    strsql += "   AND HCD  = " & OdbcDtReader("HCD")
                    strsql += "   AND DIV  = '" & OdbcDtReader("DIV") & "'"

                    'SQL実行
                    db.ExecuteSql5(strsql, -1)
                End While
            End If

            OdbcDtReader.Dispose()

        Catch ex As Exception
            Throw New Exception("GS更 " + ex.Message, ex)
        Finally
            db.Disconnect()
            db.Dispose()
        End Try

        Return True
    End Function

    '----------------------------------------------------------------------------------------
    '   状況Ｆ作成（一括）
    '----------------------------------------------------------------------------------------
    Public Function GS作(ByVal gTCD As Integer, _
    ByVal gHCD As Integer, _
    ByVal gTUKI As Date, _
    ByVal g選択 As Integer) As Boolean

        Dim strsql As String = ""
        Dim OdbcDtReader As OdbcDataReader = Nothing
        Dim Kyotu As New ClsCommon

        Try
            '新保険者で該当月に未作成のデータを抽出する
            strsql = ""
            strsql += " SELECT * FROM 保険者マスタ as t1"
            ' Insurers for TCD are picked by the same g選択 switch (gHCD when 0, SEL=1 when 1),
            ' skipping HCD 0, 888 and 999. The NOT EXISTS keeps only those with no DIV 'G' row for
            ' the month, so a repeat call inserts nothing for insurers already created.
            strsql += "  WHERE t1.TCD = " & gTCD & " AND ((HCD = " & gHCD & " AND " & g選択 & " = 0) Or  (t1.SEL = 1 AND " & g選択 & " = 1)) AND t1.HCD <> 0 AND t1.HCD<>888 AND t1.HCD<>999 AND NOT EXISTS(SELECT HCD FROM 状況F WHERE TUKI ='" & gTUKI & "' AND TCD=t1.TCD AND HCD=t1.HCD AND DIV='G')"

            'SQL実行
            db.Connect("kokuho")
            OdbcDtReader = db.ExecuteSql2(strsql, -1)

            If OdbcDtReader.HasRows Then
                '読込み 
                While OdbcDtReader.Read()
                    '状況Ｆの追加 
                    strsql = ""
                    strsql += "INSERT INTO 状況F"
                    strsql += "  ("
                    strsql += "   NENDO"
                    strsql += "  ,TUKI"
                    strsql += "  ,TCD"
                    strsql += "  ,HCD"
                    strsql += "  ,DIV"
                    strsql += "  ,前処理F"
                    strsql += "  ,画面F"
                    strsql += "  ,更新F"
                    strsql += "  ,ﾁｪｯｸF"
                    strsql += "  ,ﾁｪｯｸ未F"
                    strsql += "  ,印刷F"
                    strsql += "  ,集計F"
                    strsql += "  ,ﾌﾛｯﾋﾟｨF"
                    strsql += "  ,完了F"
                    strsql += "  ,ﾁｪｯｸ日付"
                    strsql += "  ,ﾁｪｯｸ時間"
                    strsql += "  ,印刷日付"
                    strsql += "  ,印刷時間"
                    strsql += "  ,報告日付"
                    strsql += "  ,報告時間"
                    strsql += ") Values  ("
                    ' After the key and 'G' come nine zero flags, 前処理F through 完了F, then six Null
                    ' stamps, in the column order listed above.
                    strsql += "Null"
                    strsql += ",'" & gTUKI & "'"
                    strsql += "," & OdbcDtReader("TCD")
                    strsql += "," & OdbcDtReader("HCD")
                    strsql += ",'G'"
                    strsql += ",0"
                    strsql += ",0"
                    strsql += ",0"
                    strsql += ",0"
                    strsql += ",0"
                    strsql += ",0"
                    strsql += ",0"
                    strsql += ",0"
                    strsql += ",0"
                    strsql += ",Null"
                    strsql += ",Null"
                    strsql += ",Null"
                    strsql += ",Null"
                    strsql += ",Null"
                    strsql += ",Null"
                    strsql += ")"

                    'SQL実行
                    db.ExecuteSql5(strsql, -1)
                End While
            End If

            OdbcDtReader.Dispose()

        Catch ex As Exception
            Throw New Exception("GS作 " + ex.Message, ex)
        Finally
            db.Disconnect()
            db.Dispose()
        End Try

        Return True
    End Function

End Class
End Namespace
