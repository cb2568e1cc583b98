' Loads monthly report data for one insurer over a range of months. Matching archive rows are read
' from ﾈｯﾄﾜｰｸＦ, each archive is unpacked with LHA32.EXE, and the contents of each unpacked DATA
' file are appended to one timestamped work file. That file is then loaded into FPDCLASSg, its
' SRTWK code columns are normalized and it is processed by IN_TENKAI's fixed sequence of routines,
' all inside one transaction that is committed before the LanvotroClass steps run. Successfully
' unpacked archives are then moved from the upload folder to the completed folder, and the outcome
' is reported through MSG_STR/MSG_KBN and the log. The remaining members are standalone helpers
' for date arithmetic, row-existence checks and single-value queries over an OdbcDbIf connection.
Imports System.IO
Imports System.Data.Odbc
Imports System.Text
Imports KLTAN13.modString

Namespace KLTAN13
Partial Public Class FDGTMENU3
    Inherits System.Web.UI.Page


#Region "データ入力処理"
    ''' <summary>
    ''' Returns True only after the data was loaded and committed and the archives were moved. Every
    ''' early exit and every caught exception leaves it False, with MSG_STR/MSG_KBN set for the
    ''' page. The transaction opens before the archive query and is committed after IN_TENKAI, so an
    ''' exception thrown before the commit is rolled back in the Catch.
    ''' </summary>
    Private Function 県読込処理() As Boolean
        Dim dbsql As String = ""
        Dim 保険者 As String = ""
        Dim 保険者番号 As String = ""
        Dim pa As String = ""
        Dim pb As String = ""
        Dim pWK As String = ""

        ' Appending writer for the combined work file. It is declared outside Try so that Finally
        ' can dispose it on any exit.
        Dim sw As StreamWriter = Nothing
        Dim dbread As OdbcDataReader = Nothing
        ' 介護 counts archives whose extraction returned a non-zero exit code. It decides between
        ' the failure message and the partial-success message.
        Dim 介護 As Integer = 0

        ' OpenTran and DBOpen record what is still open. Catch rolls back only a live transaction,
        ' and Finally closes only a connection that was not already disconnected after the commit.
        Dim OpenTran As Boolean = False
        Dim DBOpen As Boolean = False

        Dim ClsComD As New ClsCommon
        Dim GYM As New LanvotroClass
        Dim FD_DB As New FPDCLASSg

        県読込処理 = False

        ' The insurer codes come from the hidden TCD_SV and HCD_SV values, passed through Val and
        ' zero-padded, so "7" becomes "07" and "13" becomes "013". Non-numeric text gives 0, which
        ' becomes "00" or "000".
        Try

            '処理 県
            保険者番号 = Val(TCD_SV.Value()).ToString("00")
            保険者 = Val(HCD_SV.Value()).ToString("000")

            ' pa and pb append "/01" to the month fields. They bound the TUKI BETWEEN filter and
            ' are also passed to IN_TENKAI, the log and CDate.
            pa = 開始年月.Text & "/01"
            pb = 終了年月.Text & "/01"


            YOUSIKI_SU()

            ' UpPath holds the uploaded archives. CompPath receives them after a successful load.
            ' WorkPath holds the combined work file and the temporary extraction folder.
            Dim pXMLPATH As String = System.Configuration.ConfigurationManager.AppSettings("UpPath")
            Dim pCompPath As String = System.Configuration.ConfigurationManager.AppSettings("CompPath")
            Dim pWORKPATH As String = System.Configuration.ConfigurationManager.AppSettings("WorkPath")

            ' The work file name is unique per run down to the millisecond. With codes "07" and
            ' "013" it starts "/DATA_07013_", followed by the date, the time and three millisecond
            ' digits. The leading slash is joined directly onto WorkPath.
            pWK = "/DATA" & "_" & 保険者番号 & 保険者 & "_" & DateTime.Now.ToString("yyyyMMdd") & "_" & DateTime.Now.ToString("HHmmss") & DateTime.Now.Millisecond.ToString("000")

            Dim Files As String() = Nothing
            ' iX is the last used index in Files, and -1 means no archive has been extracted yet.
            ' ReDim Files(0) leaves a single empty slot, which the first success overwrites.
            Dim iX As Integer = -1
            ReDim Files(0)


            Dim enc As Encoding
            ' Code page 932 is used both to write the work file and to read each extracted DATA
            ' file, so both sides use the same encoding.
            enc = Encoding.GetEncoding(932)
            sw = New StreamWriter(pWORKPATH & pWK, True, enc)


            ' The connection is opened and the transaction begun before the query. Each flag is
            ' set on the same line as its call, so a failure immediately afterwards is still
            ' cleaned up.
            FD_DB.Open() : DBOpen = True

            FD_DB.db.BeginTransaction() : OpenTran = True

            dbsql = ""

            ' Selects this insurer's read-flagged 'G' rows with HCD from 1 to 887 and TUKI within
            ' the month range. Rows are sorted by HCD then TUKI, so archives are extracted and
            ' appended in that order. Only the month strings get quote doubling; the code is
            ' numeric text produced by Val.
            dbsql = dbsql & "SELECT * FROM ﾈｯﾄﾜｰｸＦ" & " WHERE TCD = " & 保険者番号 & " AND HCD >= 1 AND HCD <= 887" & " AND TUKI BETWEEN " & "'" & pa.Replace("'", "''") & "'" & " AND " & "'" & pb.Replace("'", "''") & "'" & " AND DIV='G'" & " AND 読込Ｆ = 1" & " ORDER BY HCD ASC,TUKI ASC"


            dbread = DirectCast(FD_DB.db.ExecuteSql2(dbsql), OdbcDataReader)

            ' If no rows match, the run ends below with a prompt to choose an insurer and a False
            ' result, before anything is extracted.
            If dbread.HasRows Then
                ' The extraction folder is the work file name plus "_X", so each run extracts into
                ' its own folder.
                Dim pEXTPATH As String = pWORKPATH & pWK & "_X"
                Directory.CreateDirectory(pEXTPATH)
                While dbread.Read

                    ' Skips a row whose archive name was already extracted successfully in this
                    ' run. The check waits until iX is not -1 because the only slot before then is
                    ' empty. A name whose extraction failed is never recorded, so a repeated
                    ' failing name is retried and counted again.
                    If iX <> -1 Then
                        For i As Integer = 0 To UBound(Files)
                            If Files(i) = dbread("圧縮ファイル") Then Continue While
                        Next
                    End If

                    ' Arguments for LHA32.EXE are the command, a fixed switch set, the archive
                    ' path under UpPath and the extraction folder. Each is wrapped in double
                    ' quotes so it stays a single argument even if it contains spaces.
                    Dim t_Arg1 As String = """e"""
                    Dim t_Arg2 As String = """-a1 -r2 -jp0 -c1 -m1 -n1"""
                    Dim t_Arg3 As String = """" & pXMLPATH & "\" & dbread("圧縮ファイル") & """"
                    Dim t_Arg4 As String = """" & pEXTPATH & """"

                    'LHAの実行
                    Using proc As Process = Process.Start(Web.HttpContext.Current.Server.MapPath("./") & "/bin/LHA32.EXE", t_Arg1 & " " & t_Arg2 & " " & t_Arg3 & " " & t_Arg4)
                    'プロセス終了まで待機する
                    proc.WaitForExit()

                    ' WaitForExit makes each extraction finish before its DATA file is read. A
                    ' non-zero exit code counts one failure and logs the archive name, and the
                    ' loop continues with the next row.
                    If proc.ExitCode <> 0 Then
                        介護 = 介護 + 1
                        ClsComD.Log_Put(userid.Value, pa, pb, TNAME.Text, "事業月報", "データ入力：LHA解凍エラー:" & dbread("圧縮ファイル"), "")
                    Else
                        ' Only successfully extracted archives are recorded here. This list drives
                        ' the duplicate skip above and limits the later move to CompPath to these
                        ' files.
                        iX += 1
                        ReDim Preserve Files(iX)
                        Files(iX) = dbread("圧縮ファイル")

                        ' The unpacked content is read from a file named DATA in this run's extraction folder
                        ' and deleted right after copying, so the next archive's DATA is never
                        ' appended twice.
                        If File.Exists(pEXTPATH & "/DATA") = True Then
                            Dim sr As New StreamReader(pEXTPATH & "/DATA", enc)
                            Dim tx As String = sr.ReadToEnd()
                            sr.Close()
                            File.Delete(pEXTPATH & "/DATA")
                            'Write to the file.
                            sw.Write(tx)
                        End If

                    End If
                    End Using
                End While

                ' The writer is closed before DIWKTXT loads the work file, so all appended text is
                ' flushed first. The extraction folder is then deleted together with anything left
                ' in it.
                dbread.Close()
                sw.Close()
                Directory.Delete(pEXTPATH, True)

            Else
                MSG_STR.Value = "保険者を選択して下さい。"
                MSG_KBN.Value = "1"
                県読込処理 = False
                Exit Function
            End If

            '事業月報作成処理
            Dim 保険者ｺｰﾄﾞ As String = Val(TCD.Text()).ToString("00")

            ' DCNT is set to 0 before the load. After the load steps, DCNT > 0 is the test for
            ' whether any data was read.
            FD_DB.DCNT = 0
            ' WORK_SET, DIWKTXT on the combined work file and the two sort steps run in this
            ' order, before SRTWK is inspected below.
            FD_DB.WORK_SET()
            '県民生
            FD_DB.DIWKTXT(pWORKPATH & pWK, 1)

            FD_DB.SRTWKYM()
            FD_DB.SRTDPYM()


            ' If any SRTWK row has "999" in column 3, the rows are left as loaded. Otherwise every
            ' row is rewritten by the next loop.
            Dim f999 As Boolean = False
            For i As Integer = 0 To FD_DB.SRTWK.GetLength(0) - 1
                If FD_DB.SRTWK(i, 3) = "999" Then
                    f999 = True
                    Exit For
                End If
            Next

            If f999 = False Then
                ' Column 2 takes the code from TCD.Text, not from TCD_SV used in the query, padded
                ' to two digits. A column 3 value of "000" becomes "9" plus that code, so TCD "5"
                ' gives "905". Any other value is re-padded to three digits, so "12" becomes
                ' "012".
                For i As Integer = 0 To FD_DB.SRTWK.GetLength(0) - 1
                    FD_DB.SRTWK(i, 2) = Val(TCD.Text()).ToString("00") '保険者ｺｰﾄﾞ
                    If FD_DB.SRTWK(i, 3) = "000" Then
                        FD_DB.SRTWK(i, 3) = "9" & Val(FD_DB.SRTWK(i, 2)).ToString("00")
                    Else
                        FD_DB.SRTWK(i, 3) = Val(FD_DB.SRTWK(i, 3)).ToString("000")
                    End If
                Next
            End If

            ' With data loaded, IN_TENKAI runs inside the transaction, so an exception from it is
            ' rolled back by the Catch. The work file is deleted and SRTWKDSP_CRT runs before the
            ' commit.
            If FD_DB.DCNT > 0 Then
                IN_TENKAI(FD_DB, pa, pb)
                File.Delete(pWORKPATH & pWK)
                FD_DB.SRTWKDSP_CRT()
                ' After the commit OpenTran is False, so a later exception undoes nothing. The
                ' connection is disconnected here, so Finally skips FD_DB.Close.
                FD_DB.db.CommitTransaction() : OpenTran = False
                If DBOpen = True Then
                    DBOpen = False : FD_DB.db.Disconnect()
                End If


                ' The LanvotroClass steps and FDGTAN作/FDTTS作 run after the commit and disconnect,
                ' with CDate(pa) as the month passed in and 区分 set to 1.
                GYM.GANFD作(CDate(pa))
                '事業月報
                Dim 区分 As Integer = 0
                区分 = 1
                GYM.GSF作(区分)
                FDGTAN作()
                FDTTS作()

                ' GSKCLF receives the insurer code as an integer and runs only when 運用 is not "1".
                If 運用.Value <> "1" Then
                    GYM.GSKCLF(CInt(保険者番号))
                End If

            Else
                ' When DCNT is 0, a run with extraction failures reports a read failure and a run
                ' without them reports that processing was stopped. Both return False without
                ' committing.
                If 介護 > 0 Then
                    MSG_STR.Value = "読込に失敗しました。"
                    MSG_KBN.Value = "1"
                    県読込処理 = False
                    Exit Function
                Else
                    MSG_STR.Value = "処理を中断しました。"
                    MSG_KBN.Value = "1"
                    県読込処理 = False
                    Exit Function
                End If

            End If
            Dim fcnt As Integer = 0

            ' Moves each recorded archive from UpPath to CompPath by copying with overwrite and
            ' then deleting the original, so an archive of the same name already in CompPath is
            ' replaced. Archives that failed extraction stay in UpPath.
            For i As Integer = 0 To iX
                fcnt = i
                File.Copy(pXMLPATH & "\" & Files(fcnt), pCompPath & "\" & Files(fcnt), True)
                File.Delete(pXMLPATH & "\" & Files(fcnt))
            Next

            ' Any extraction failure produces a combined message and an error-flagged log entry,
            ' even though the load itself finished.
            If 介護 > 0 Then
                MSG_STR.Value = "読込に失敗した報告データがあります。" & vbCrLf & "「" & "事業月報" & "」" & "データ入力処理が完了しました。"
                MSG_KBN.Value = "1"
                ClsComD.Log_Put(userid.Value, pa, pb, TNAME.Text, "事業月報", "データ入力処理（エラー有）", "")
            Else
                ClsComD.Log_Put(userid.Value, pa, pb, TNAME.Text, "事業月報", "データ入力処理（正常終了）", "")
                MSG_STR.Value = "「" & "事業月報" & "」" & "データ入力処理が完了しました。"
                MSG_KBN.Value = "1"
            End If

            県読込処理 = True

            Exit Function

        Catch ex As System.Threading.ThreadAbortException

            '処理なし

        Catch ex As Exception

            ' Rolls back only while the transaction is still open; after the commit the flag is
            ' False and nothing is undone. The page then shows "ERR:" followed by the exception
            ' message.
            If OpenTran = True Then
                OpenTran = False
                FD_DB.db.RollbackTransaction()
            End If
            Dim EraseFlg As Integer

            If 入出1.Checked = True Then EraseFlg = 1
            If 入出2.Checked = True Then EraseFlg = 2

            MSG_STR.Value = "ERR:" & ex.Message
            MSG_KBN.Value = "1"


        Finally
            ' Runs on every exit, including the early Exit Function paths. It disposes the reader
            ' and writer if they were created and closes the connection only if it was not
            ' disconnected after the commit.
            If dbread IsNot Nothing Then dbread.Dispose()
            If sw IsNot Nothing Then sw.Dispose()
            If DBOpen = True Then
                FD_DB.Close()
            End If

        End Try

    End Function

    '伝送予定一覧表表 
    Private Function IN_TENKAI(FD As FPDCLASSg, STUKI As String, ETUKI As String) As Boolean
        ' Runs FPDCLASSg routines in a fixed order over the range STUKI to ETUKI; some take no
        ' arguments. It never returns False: any exception is rethrown with "IN_TENKAI" prefixed
        ' directly to its message, which makes the caller roll back.
        Dim Rtn As Boolean = False

        Try
            FD.DGAIS01(STUKI, ETUKI)
            FD.DGAIS02(STUKI, ETUKI)
            FD.DGAIS03(STUKI, ETUKI)
            FD.DGAIS04(STUKI, ETUKI)
            FD.DGAIS05(STUKI, ETUKI)
            FD.DGAIS06(STUKI, ETUKI)
            FD.DGAIS07(STUKI, ETUKI)
            FD.DGAIS08(STUKI, ETUKI)
            FD.DGAIS09(STUKI, ETUKI)
            FD.DGAIS10(STUKI, ETUKI)
            FD.DGAIS11(STUKI, ETUKI)
            FD.DGAIS12(STUKI, ETUKI)
            FD.DGAIS13(STUKI, ETUKI)
            FD.DGASIA0()
            FD.DGBIS001(STUKI, ETUKI)
            FD.DGBIS002(STUKI, ETUKI)
            FD.DGBIS01(STUKI, ETUKI)
            FD.DGBIS02(STUKI, ETUKI)
            FD.DGBIS03(STUKI, ETUKI)
            FD.DGBIS04(STUKI, ETUKI)
            FD.DGBIS05(STUKI, ETUKI)
            FD.DGBIS06(STUKI, ETUKI)
            FD.DGBIS07(STUKI, ETUKI)
            FD.DGBIS08(STUKI, ETUKI)
            FD.DGBIS09(STUKI, ETUKI)
            FD.DGBIS10(STUKI, ETUKI)
            FD.DGBIS11(STUKI, ETUKI)
            FD.DGBIS12(STUKI, ETUKI)
            FD.DGBIS13(STUKI, ETUKI)
            FD.DGBIS14(STUKI, ETUKI)
            FD.DGBIS15(STUKI, ETUKI)
            FD.DGBIS16(STUKI, ETUKI)
            FD.DGBIS17(STUKI, ETUKI)
            FD.DGBIS18(STUKI, ETUKI)
            FD.DGBIS19(STUKI, ETUKI)
            FD.DGBIS20(STUKI, ETUKI)
            FD.DGBIS21(STUKI, ETUKI)
            FD.DGBIS22(STUKI, ETUKI)
            FD.DGBIS23(STUKI, ETUKI)
            FD.DGBIS32(STUKI, ETUKI)
            FD.DGBSIB0()
            FD.DGBSIB2()
            FD.DGCIS001(STUKI, ETUKI)
            FD.DGCIS002(STUKI, ETUKI)
            FD.DGCIS003(STUKI, ETUKI)
            FD.DGCIS004(STUKI, ETUKI)
            FD.DGCIS005(STUKI, ETUKI)
            FD.DGCIS01(STUKI, ETUKI)
            FD.DGCIS02(STUKI, ETUKI)
            FD.DGCIS03(STUKI, ETUKI)
            FD.DGCIS04(STUKI, ETUKI)
            FD.DGCIS05(STUKI, ETUKI)
            FD.DGCIS06(STUKI, ETUKI)
            FD.DGCIS07(STUKI, ETUKI)
            FD.DGCIS08(STUKI, ETUKI)
            FD.DGCIS09(STUKI, ETUKI)
            FD.DGCIS10(STUKI, ETUKI)
            FD.DGCIS11(STUKI, ETUKI)
            FD.DGCIS12(STUKI, ETUKI)
            FD.DGCIS13(STUKI, ETUKI)
            FD.DGCIS14(STUKI, ETUKI)
            FD.DGCIS15(STUKI, ETUKI)
            FD.DGCIS16(STUKI, ETUKI)
            FD.DGCIS17(STUKI, ETUKI)
            FD.DGCIS18(STUKI, ETUKI)
            FD.DGCIS19(STUKI, ETUKI)
            FD.DGCIS20(STUKI, ETUKI)
            FD.DGCIS21(STUKI, ETUKI)
            FD.DGCIS22(STUKI, ETUKI)
            FD.DGCIS23(STUKI, ETUKI)
            FD.DGCIS24(STUKI, ETUKI)
            FD.DGCIS25(STUKI, ETUKI)
            FD.DGCIS26(STUKI, ETUKI)
            FD.DGCIS27(STUKI, ETUKI)
            FD.DGCIS28(STUKI, ETUKI)
            FD.DGCIS29(STUKI, ETUKI)
            FD.DGCIS30(STUKI, ETUKI)
            FD.DGCIS31(STUKI, ETUKI)
            FD.DGCIS32(STUKI, ETUKI)
            FD.DGCIS33(STUKI, ETUKI)
            FD.DGCIS34(STUKI, ETUKI)
            FD.DGCIS35(STUKI, ETUKI)
            FD.DGCIS36(STUKI, ETUKI)
            FD.DGCIS37(STUKI, ETUKI)
            FD.DGCIS38(STUKI, ETUKI)
            FD.DGCIS39(STUKI, ETUKI)
            FD.DGCIS40(STUKI, ETUKI)
            FD.DGCIS41(STUKI, ETUKI)
            FD.DGCIS42(STUKI, ETUKI)
            FD.DGCIS43(STUKI, ETUKI)
            FD.DGCSIC0()
            FD.DGCSIC2()
            FD.DGCSIC3()
            FD.DGCSIC4()
            FD.DGCSIC5()
            FD.DGEIS01(STUKI, ETUKI)
            FD.DGEIS02(STUKI, ETUKI)
            FD.DGEIS03(STUKI, ETUKI)
            FD.DGEIS04(STUKI, ETUKI)
            FD.DGEIS05(STUKI, ETUKI)
            FD.DGEIS06(STUKI, ETUKI)
            FD.DGEIS09(STUKI, ETUKI)
            FD.DGEIS10(STUKI, ETUKI)
            FD.DGEIS11(STUKI, ETUKI)
            FD.DGEIS12(STUKI, ETUKI)
            FD.DGEIS13(STUKI, ETUKI)
            FD.DGESIE0()
            FD.DGFIS001(STUKI, ETUKI)
            FD.DGFIS002(STUKI, ETUKI)
            FD.DGFIS003(STUKI, ETUKI)
            FD.DGFIS004(STUKI, ETUKI)
            FD.DGFIS005(STUKI, ETUKI)
            FD.DGFIS01(STUKI, ETUKI)
            FD.DGFIS02(STUKI, ETUKI)
            FD.DGFIS03(STUKI, ETUKI)
            FD.DGFIS04(STUKI, ETUKI)
            FD.DGFIS05(STUKI, ETUKI)
            FD.DGFIS06(STUKI, ETUKI)
            FD.DGFIS07(STUKI, ETUKI)
            FD.DGFIS08(STUKI, ETUKI)
            FD.DGFIS09(STUKI, ETUKI)
            FD.DGFIS10(STUKI, ETUKI)
            FD.DGFIS11(STUKI, ETUKI)
            FD.DGFIS12(STUKI, ETUKI)
            FD.DGFIS13(STUKI, ETUKI)
            FD.DGFIS14(STUKI, ETUKI)
            FD.DGFIS15(STUKI, ETUKI)
            FD.DGFIS16(STUKI, ETUKI)
            FD.DGFIS17(STUKI, ETUKI)
            FD.DGFIS18(STUKI, ETUKI)
            FD.DGFIS19(STUKI, ETUKI)
            FD.DGFIS20(STUKI, ETUKI)
            FD.DGFIS21(STUKI, ETUKI)
            FD.DGFIS22(STUKI, ETUKI)
            FD.DGFIS23(STUKI, ETUKI)
            FD.DGFIS24(STUKI, ETUKI)
            FD.DGFIS25(STUKI, ETUKI)
            FD.DGFIS26(STUKI, ETUKI)
            FD.DGFIS27(STUKI, ETUKI)
            FD.DGFIS28(STUKI, ETUKI)
            FD.DGFIS29(STUKI, ETUKI)
            FD.DGFIS30(STUKI, ETUKI)
            FD.DGFIS31(STUKI, ETUKI)
            FD.DGFIS32(STUKI, ETUKI)
            FD.DGFIS33(STUKI, ETUKI)
            FD.DGFIS34(STUKI, ETUKI)
            FD.DGFIS35(STUKI, ETUKI)
            FD.DGFIS36(STUKI, ETUKI)
            FD.DGFIS37(STUKI, ETUKI)
            FD.DGFIS38(STUKI, ETUKI)
            FD.DGFIS39(STUKI, ETUKI)
            FD.DGFSIF0()
            FD.DGFSIF2()
            FD.DGFSIF3()
            FD.DGFSIF4()
            FD.DGFSIF5()


            FD.FDGVIS012(STUKI, ETUKI)
            FD.FDGVIS022(STUKI, ETUKI)
            FD.FDGVIS032(STUKI, ETUKI)
            FD.FDGVIS043(STUKI, ETUKI)
            FD.FDGVIS052(STUKI, ETUKI)
            FD.FDGVIS074(STUKI, ETUKI)
            FD.FDGVIS084(STUKI, ETUKI)
            ' The start month chooses between routine versions by string comparison against a
            ' fixed first-of-month value. The order is right only if STUKI uses the same
            ' zero-padded year/month/day form. The V group switches one month earlier than the N
            ' and U groups below.
            If STUKI >= "2023/05/01" Then
                FD.FDGVIS091(STUKI, ETUKI) '2023/04
                FD.FDGVIS105()
            Else
                FD.FDGVIS104()
            End If

            FD.FDGNIS012(STUKI, ETUKI)
            FD.FDGNIS022(STUKI, ETUKI)
            FD.FDGNIS033(STUKI, ETUKI)
            FD.FDGNIS044(STUKI, ETUKI)
            FD.FDGNIS052(STUKI, ETUKI)
            FD.FDGNIS073(STUKI, ETUKI)
            ' The N group switches at a threshold one month later than the V group.
            If STUKI >= "2023/06/01" Then
                FD.FDGNIS086(STUKI, ETUKI)
                FD.FDGNIS091()
            Else
                FD.FDGNIS085(STUKI, ETUKI)
                FD.FDGNIS09()
            End If


            FD.FDGWIS01(STUKI, ETUKI)
            FD.FDGWIS02(STUKI, ETUKI)
            FD.FDGWIS03(STUKI, ETUKI)
            FD.FDGWIS04(STUKI, ETUKI)
            FD.FDGWIS061(STUKI, ETUKI)
            FD.FDGWIS09(STUKI, ETUKI)
            FD.FDGWIS11()

            FD.FDGUIS01(STUKI, ETUKI)
            FD.FDGUIS02(STUKI, ETUKI)
            FD.FDGUIS03(STUKI, ETUKI)
            FD.FDGUIS04(STUKI, ETUKI)
            FD.FDGUIS05(STUKI, ETUKI)
            FD.FDGUIS06(STUKI, ETUKI)
            ' The U group uses the same threshold as the N group, choosing
            ' FDGUIS071/FDGUIS08/FDGUIS111 or FDGUIS07/FDGUIS11.
            If STUKI >= "2023/06/01" Then
                FD.FDGUIS071(STUKI, ETUKI)
                FD.FDGUIS08(STUKI, ETUKI)
                '2021/08
                FD.FDGUIS111()
            Else
                FD.FDGUIS07(STUKI, ETUKI)
                '2021/08
                FD.FDGUIS11()
            End If

            Rtn = True

        Catch ex As Exception
            Throw New Exception("IN_TENKAI" & ex.Message, ex)
        Finally
        End Try
        Return Rtn
    End Function


    ''' <summary>
    ''' Shifts a date string by KAZU years, months or days, chosen by pYM "Y", "M" or "D". An empty
    ''' string comes back unchanged. Otherwise the result is DateTime.ToString() in the current
    ''' culture, including the time, rather than the input's format. Any other pYM returns the
    ''' parsed date unshifted in that same format.
    ''' </summary>
    Public Function HIdukeWA(pDate As String, KAZU As String, pYM As String) As String
        Dim Expr As String
        Dim work As DateTime
        HIdukeWA = pDate
        Expr = pDate
        Try
            If pDate = "" Then
                HIdukeWA = Expr
                Exit Function
            End If

            ' An 8-character value is treated as digits without separators and split 4-2-2 with
            ' slashes so DateTime.Parse accepts it. Values of other lengths are parsed as given.
            If Len(pDate) = 8 Then
                pDate = Mid(pDate, 1, 4) & "/" & Mid(pDate, 5, 2) & "/" & Mid(pDate, 7, 2)
            End If

            work = DateTime.Parse(pDate)

            If pYM = "Y" Then
                ' KAZU is converted implicitly for AddYears and AddMonths and with CInt for
                ' AddDays; non-numeric text throws and is rewrapped with "HizukeWa ". AddMonths
                ' clamps to the month end, so adding one month to the 31st gives the 30th when the
                ' next month has 30 days.
                work = work.AddYears(KAZU)
            End If

            If pYM = "M" Then
                work = work.AddMonths(KAZU)
            End If

            If pYM = "D" Then
                work = work.AddDays(CInt(KAZU))
            End If

            Expr = work.ToString()
            HIdukeWA = Expr

        Catch ex As Exception
            Throw New Exception("HizukeWa " & ex.Message, ex)
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Counts whole months from baseDay to day, returning 0 if day is earlier. A month is complete
    ''' when day's day-of-month reaches baseDay's, or when day is the last day of its month.
    ''' Example: base day 31 and the 30th of a 30-day month one month later gives months = 1; the
    ''' first test fails, the month-end test passes, and the result is 1. Base day 15 and the 14th
    ''' three months later gives 3 - 1 = 2.
    ''' </summary>
    Private Function GetElapsedMonths(baseDay As DateTime, day As DateTime) As Integer

        If day < baseDay Then
            Return 0
        End If

        Dim months = (day.Year - baseDay.Year) * 12 + (day.Month - baseDay.Month)

        '通常
        If baseDay.Day <= day.Day Then
            Return months
        End If

        If day.Day = DateTime.DaysInMonth(day.Year, day.Month) AndAlso
           day.Day <= baseDay.Day Then
            Return months
        End If

        Return months - 1

    End Function


    ''' <summary>
    ''' Whole years are whole months divided by 12 with integer division, so 23 months gives 1.
    ''' </summary>
    Private Function GetElapsedYears(baseDay As DateTime, day As DateTime) As Integer
        Return GetElapsedMonths(baseDay, day) \ 12
    End Function

    '####################################################################################################
    '機能：指定した項目・テーブルの存在チェックを行う 
    '      
    '引数：DBC                 IN     OdbcDbIf          DBクラス
    '      pKbn                IN     String            検索文字列
    '      pItem               IN     String            項目名
    '      pTable              IN     String            テーブル名
    '      pCond               IN     String            検索条件
    '      
    '機能説明：
    '      
    '戻り値：True   存在する
    '      ：False  存在しない
    '      
    '備考：
    '####################################################################################################
    Public Function Exist(ByRef DBC As OdbcDbIf, ByVal pKbn As Integer, ByVal pData As String, ByVal pTable As String, _
                          ByVal pItem As String, Optional ByVal pCond As String = "") As Boolean

        ' With pKbn 1 this returns True when at least one row matches. Any other pKbn inverts the
        ' result, returning True only when no row matches. pItem and pTable go into the SQL as
        ' given, pData is quoted with single quotes doubled, and pCond is appended after AND
        ' unchanged.
        Exist = False

        Dim dbRead As OdbcDataReader = Nothing
        Dim dbSql As String = ""

        dbSql = "SELECT " & pItem & " FROM " & pTable & " Where " & pItem & "= '" & Replace(pData, "'", "''") & "'"

        If pCond <> "" Then
            dbSql = dbSql & " AND " & pCond
        End If

        dbSql = dbSql & ";"

        Try

            dbRead = DBC.ExecuteSql2(dbSql)

            If dbRead.HasRows Then
                dbRead.Read()

                If pKbn = 1 Then
                    Exist = True
                Else
                    Exist = False
                End If

            Else

                If pKbn = 1 Then
                    Exist = False
                Else
                    Exist = True
                End If

            End If

        Catch ex As Exception
            ' Errors are rethrown with "Exist1 " prefixed, and Finally disposes the reader either
            ' way.
            Throw New Exception("Exist1 " & ex.Message, ex)
        Finally
            If dbRead IsNot Nothing Then dbRead.Dispose()
        End Try

    End Function

    '####################################################################################################
    '機能：指定した項目・テーブルの存在チェックを行う 
    '      
    '引数：DBC                 IN     OdbcDbIf          DBクラス
    '      pKbn                IN     String            検索文字列
    '      pItem               IN     String            項目名
    '      pTable              IN     String            テーブル名
    '      pCond               IN     String            検索条件
    '      
    '機能説明：
    '      
    '戻り値：True   存在する
    '      ：False  存在しない
    '      
    '備考：
    '####################################################################################################
    Public Function Exist(ByRef DBC As OdbcDbIf, ByVal pKbn As Integer, ByVal pData As Long, ByVal pTable As String, _
                          ByVal pItem As String, Optional ByVal pCond As String = "") As Boolean

        ' Same logic as the string overload, but pData is inserted unquoted as a number. Errors
        ' are prefixed "Exist2 ".
        Exist = False

        Dim dbRead As OdbcDataReader = Nothing
        Dim dbSql As String = ""

        dbSql = "SELECT " & pItem & " FROM " & pTable & " Where " & pItem & "= " & pData

        If pCond <> "" Then
            dbSql = dbSql & " AND " & pCond
        End If

        dbSql = dbSql & ";"

        Try

            dbRead = DBC.ExecuteSql2(dbSql)

            If dbRead.HasRows Then
                dbRead.Read()

                If pKbn = 1 Then
                    Exist = True
                Else
                    Exist = False
                End If

            Else

                If pKbn = 1 Then
                    Exist = False
                Else
                    Exist = True
                End If

            End If

        Catch ex As Exception
            Throw New Exception("Exist2 " & ex.Message, ex)
        Finally
            If dbRead IsNot Nothing Then dbRead.Dispose()
        End Try

    End Function

    '####################################################################################################
    '機能：指定した項目・テーブルの存在チェックを行う 
    '      
    '引数：DBC                 IN     OdbcDbIf          DBクラス
    '      pKbn                IN     String            検索文字列
    '      pItem               IN     String            項目名
    '      pTable              IN     String            テーブル名
    '      pCond               IN     String            検索条件
    '      
    '機能説明：
    '      
    '戻り値：True   存在する
    '      ：False  存在しない
    '      
    '備考：
    '####################################################################################################
    Public Function Exist(ByRef DBC As OdbcDbIf, ByVal pKbn As Integer, ByVal pData As Decimal, ByVal pTable As String, _
                          ByVal pItem As String, Optional ByVal pCond As String = "") As Boolean

        ' Decimal overload with the same logic. pData is turned into text by string concatenation
        ' and inserted unquoted, and errors are prefixed "Exist3 ".
        Exist = False

        Dim dbRead As OdbcDataReader = Nothing
        Dim dbSql As String = ""

        dbSql = "SELECT " & pItem & " FROM " & pTable & " Where " & pItem & "= " & pData

        If pCond <> "" Then
            dbSql = dbSql & " AND " & pCond
        End If

        dbSql = dbSql & ";"

        Try

            dbRead = DBC.ExecuteSql2(dbSql)

            If dbRead.HasRows Then
                dbRead.Read()

                If pKbn = 1 Then
                    Exist = True
                Else
                    Exist = False
                End If

            Else

                If pKbn = 1 Then
                    Exist = False
                Else
                    Exist = True
                End If

            End If

        Catch ex As Exception
            Throw New Exception("Exist3 " & ex.Message, ex)
        Finally
            If dbRead IsNot Nothing Then dbRead.Dispose()
        End Try

    End Function

    '####################################################################################################
    '機能：	数式単位に検索する
    '      
    '引数： db                IN     OdbcDbIf        DBクラス
    '       pTABLE            IN     String          検索するテーブル
    '       pITEM             IN     String          項目名
    '       pCOND             IN     String          検索条件
    '      
    '機能説明：
    '       数式単位に検索する
    '      
    '戻り値：取得した対象数値
    '       
    '備考：
    '####################################################################################################
    Public Function Refer2(ByRef db As OdbcDbIf, ByVal pTable As String, ByVal pItem As String, Optional ByVal pCond As String = "") As Decimal

        Dim dbRead As OdbcDataReader = Nothing
        Dim dbSql As String = ""

        ' Refer2 starts as Nothing, which for Decimal is 0, so a query that returns no rows yields
        ' 0.
        Refer2 = Nothing

        ' An item containing "+", "-", "* " or "/ " gets the alias "item", so "A + B" becomes
        ' "SELECT A + B As item FROM ...". "*" and "/" count only when followed by a space, so
        ' "A*B" is left unaliased, while any "-" adds the alias.
        If pItem.IndexOf("+") >= 0 Or pItem.IndexOf("-") >= 0 Or pItem.IndexOf("* ") >= 0 Or pItem.IndexOf("/ ") >= 0 Then
            pItem = pItem & " As item"
        End If

        dbSql = "SELECT " & pItem & " FROM " & pTable

        ' pCond, when given, is appended after WHERE exactly as written.
        If pCond <> "" Then
            dbSql = dbSql & " Where " & pCond
        End If

        dbSql = dbSql & ";"

        Try

            dbRead = db.ExecuteSql2(dbSql)

            If dbRead.HasRows Then

                dbRead.Read()

                ' Only the first column of the first row is returned. A value that cannot be
                ' converted to Decimal, such as NULL, raises an error that is rewrapped with
                ' "Refer2 ".
                Refer2 = dbRead(0)

            End If

        Catch ex As Exception
            Throw New Exception("Refer2 " & ex.Message, ex)
        Finally
            If dbRead IsNot Nothing Then dbRead.Dispose()
        End Try

    End Function



    ''' <summary>
    ''' String fields of a Structure start as Nothing; Initialize sets all three to "" so they hold
    ''' empty strings instead.
    ''' </summary>
    Private Structure tag_FILE
        Dim PATH As String
        Dim FNAME As String
        Dim MOTO As String

        Public Sub Initialize()
            PATH = ""
            FNAME = ""
            MOTO = ""
        End Sub
    End Structure
#End Region

    ''' <summary>
    ''' Being a Structure, assigning it copies every field. Its strings are Nothing and its Booleans
    ''' False until they are set.
    ''' </summary>
    Public Structure Param_Struct
        Dim pUserId As String   'ログインユーザーＩＤ
        Dim p年月 As String     '処理年月

        Dim pTCD As String      '保険者番号
        Dim pTNAME As String    '保険者名称

        Dim pHCD As String     '事業所番号
        Dim pHNAME As String   '事業所名称

        Dim p圧縮ファイル As Boolean    'チェックボックス（圧縮ファイル)ON/OFF
        Dim pﾈｯﾄﾜｰｸ報告 As Boolean     'チェックボックス（ﾈｯﾄﾜｰｸ報告)ON/OFF

        Dim p処理1 As String    '処理（選択項目）

        Dim p開始年月 As String           '開始年月
        Dim p終了年月 As String           '終了年月

        Dim p入出1 As Boolean           '入出校正（追加）
        Dim p入出2 As Boolean           '入出校正（削除）

        Dim p保険者1 As Boolean          '保険者処理
        Dim p保険者2 As Boolean          '保険者処理

        Dim p様式1 As Boolean             '事業月報
        Dim p様式2 As Boolean             '様式未入力事業所一覧表

        Dim p月報Ａ表 As Boolean             'チェックボックス Ａ表
        Dim p月報Ｂ表 As Boolean             'チェックボックス Ｂ表
        Dim p月報Ｃ表 As Boolean             'チェックボックス Ｃ表
        Dim p月報Ｄ表 As Boolean             'チェックボックス Ｄ表
        Dim p月報Ｅ表 As Boolean             'チェックボックス Ｅ表
        Dim p月報Ｆ表 As Boolean             'チェックボックス Ｆ表
        Dim p月報Ｖ表 As Boolean             'チェックボックス Ｖ表
        Dim p月報Ｎ表 As Boolean             'チェックボックス Ｎ表
        Dim p月報Ｕ表 As Boolean             'チェックボックス Ｕ表
        Dim p月報Ｗ表 As Boolean             'チェックボックス Ｗ表
        Dim p状況1 As Boolean             'チェックボックス 状況１
        Dim p状況2 As Boolean             'チェックボックス 状況２30年4月

        Dim pNETREPORT As String
        Dim pNETWORK As String

        Dim p出力先1 As Boolean     '出力先プリンター
        Dim p出力先2 As Boolean     '出力先Excel

        Dim pTCD_SV As String      '保険者番号名称SV
        Dim pHCD_SV As String      '事業所番号SV

    End Structure

End Class
End Namespace
