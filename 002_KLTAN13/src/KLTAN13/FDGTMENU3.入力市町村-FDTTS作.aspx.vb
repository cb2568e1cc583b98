' Imports an uploaded monthly report file into the database and then refreshes the status tables
' that depend on it. 入力市町村 takes the upload details from session and either extracts an archive
' (LZH through LHA32.EXE, or ZIP) or checks a plain Shift_JIS text file. It then loads the file
' through FPDCLASSg inside one transaction, normalises the loaded work rows and expands them with
' IN_TENKAI. After commit and disconnect, it runs the monthly follow-up steps, including FDGTAN作
' and FDTTS作. Those two re-read the SRTWKDSP rows built during the import, each over its own ODBC
' connection.
Imports System.Data.Odbc
Imports System.IO
Imports System.Text
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Drawing
Imports System.Data.OleDb

Imports System.Data.SqlClient
Imports System
Imports System.DateTime
Imports System.Security.Cryptography

Imports System.Web.Configuration
Imports System.IO.Compression

Namespace KLTAN13
Partial Public Class FDGTMENU3
    Inherits System.Web.UI.Page

#Region " 入力データでTANテーブル他に更新する処理 "
    ''' <summary>
    ''' 入力市町村
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function 入力市町村() As Boolean
        '
        Dim tcode As String = ""
        ' hcode, st and ed are filled inside the Try and reused for directory names, log entries
        ' and the date range passed to IN_TENKAI and GANFD作.
        Dim hcode As String = ""
        Dim st As String = ""
        Dim ed As String = ""

        Dim cls_cm As New ClsCommon
        Dim cls_g As New LanvotroClass
        Dim cls_fg As New FPDCLASSg

        ' CN_ON and TN_ON record whether the connection and the transaction are still open, so
        ' Catch rolls back only an open transaction and Finally closes only an open connection.
        Dim CN_ON As Boolean = False
        Dim TN_ON As Boolean = False

        入力市町村 = False
        Dim zipfilepath As String = ""
        Dim zipfilename As String = ""

        Try

            'コードの取得
            tcode = CDbl(Val(Me.TCD.Text)).ToString("00")
            ' Val makes blank or non-numeric text 0, so TCD "5" gives "05" and HCD "12" gives
            ' "012"; a blank HCD gives "000", which is cleared below so names carry only the TCD
            ' part.
            hcode = CDbl(Val(Me.HCD.Text)).ToString("000")
            If hcode = "000" Then
                hcode = ""
            End If

            ' UPFILE is reset to a single element first, so on the error path no earlier array is
            ' left in place.
            ReDim UPFILE(0)
            UPFILE(0).Initialize()

            'セッションにセットされているファイル情報を取得する
            If Session("月FMENU1_FILE") IsNot Nothing Then
                ' The session entry is removed as soon as it is read, so a second call in the same
                ' session takes the error branch unless a new upload is stored; only element 0 is
                ' used afterwards.
                UPFILE = CType(Session("月FMENU1_FILE"), tag_FILE())
                Session.Remove("月FMENU1_FILE")
            Else
                ' Every failure path reports through MSG_STR and MSG_KBN rather than the return
                ' value.
                MSG_STR.Value = "ERR : Nothing Session '月FMENU1_FILE'"
                MSG_KBN.Value = "1"
                入力市町村 = False
                Exit Function
            End If

            ' PATH and FNAME are joined by plain concatenation below, so PATH must already end
            ' with a separator.
            zipfilepath = UPFILE(0).PATH
            zipfilename = UPFILE(0).FNAME


            ' The year-month text gets "/01" appended, giving first-of-month strings used for
            ' logging and passed to IN_TENKAI and GANFD作.
            st = Me.開始年月.Text & "/01"
            ed = Me.終了年月.Text & "/01"

            '格納先パス
            Dim newpath As String = "" '格納先

            Dim dir_path As String = "/IN_" & tcode & hcode & "_" & DateTime.Now.ToString("yyyyMMdd") & "_" & DateTime.Now.ToString("HHmmss") & DateTime.Now.Millisecond.ToString("000")

            '格納先選択
            If Me.圧縮ファイル.Checked = True Then
                'ZIP解凍
                newpath = UPFILE(0).MOTO     '解凍後ファイル格納先
                ' The extension is taken as the last four characters; a name shorter than four
                ' characters throws here and ends in the Catch message. Only ".lzh" and ".zip" are
                ' extracted, but the delete and rename below run for any extension.
                Dim fext As String = zipfilename.Substring(zipfilename.Length - 4, 4)
                If fext.ToLower.Equals(".lzh") Then
                    'lzh形式は、システム標準ライブラリにない為、lha32.exeでアップロード先に解凍する
                    'lha32.exeのパスは、./bin に配置する
                    Dim comm01 = """e"""
                    ' Each argument is wrapped in double quotes so paths containing spaces reach
                    ' LHA32.EXE as single arguments.
                    Dim comm02 = """-a1 -r2 -jp0 -c1 -m1 -n1"""
                    Dim comm03 = """" & zipfilepath & zipfilename & """"
                    Dim comm04 = """" & zipfilepath & """"
                    '
                    Using myPro As Process = Process.Start(System.Web.HttpContext.Current.Server.MapPath("./") + "/bin/LHA32.EXE", comm01 & " " & comm02 & " " & comm03 & " " & comm04)
                    '
                    myPro.WaitForExit()
                    ' A nonzero exit code is treated as failure; Exit Function inside Using still
                    ' disposes the process object.
                    If myPro.ExitCode <> 0 Then
                        cls_cm.Log_Put(Me.userid.Value, st, ed, Me.HNAME.Text, "事業月報", "データ入力：LHA解凍エラー:" & newpath, "")
                        MSG_STR.Value = "ファイルの解凍に失敗しました。"
                        MSG_KBN.Value = "1"
                        入力市町村 = False
                        Exit Function
                    End If
                    End Using
                End If
                If fext.ToLower.Equals(".zip") Then
                    ' ExtractToDirectory writes into the upload folder itself, using Shift_JIS for
                    ' entry names; in .NET Framework it throws if an extracted file already exists
                    ' there.
                    Dim ofn As String = zipfilepath & zipfilename
                    Dim dfn As String = zipfilepath
                    System.IO.Compression.ZipFile.ExtractToDirectory(ofn, dfn, System.Text.Encoding.GetEncoding("shift_jis"))

                End If

                ' The archive is deleted once its contents are in the folder.
                System.IO.File.Delete(zipfilepath & zipfilename)

                ' The archive is expected to contain a file named DATA, which is renamed to a
                ' unique timestamped name such as "\DATA_05_yyyyMMdd_HHmmssfffup". DIWKTXT then
                ' reads it through zipfilepath & zipfilename.
                zipfilename = "\DATA_" & tcode & hcode & "_" & DateTime.Now.ToString("yyyyMMdd") & "_" & DateTime.Now.ToString("HHmmss") & DateTime.Now.Millisecond.ToString("000") & "up"
                System.IO.File.Move(zipfilepath & "/DATA", zipfilepath & zipfilename)


            Else
                ' Code page 932 is Shift_JIS.
                Dim ws As Encoding = Encoding.GetEncoding(932)
                Dim sr As System.IO.StreamReader = New System.IO.StreamReader(zipfilepath & zipfilename, ws)
                Dim ss As String = sr.ReadToEnd()
                sr.Close()
                ' Only the first CRLF-separated line is checked, and its Length counts characters,
                ' not bytes, so each full-width character counts as one.
                Dim rowdata() As String = Split(ss, vbCrLf)
                If rowdata(0).Length <> 256 Then
                    MSG_STR.Value = "入力ファイルのレコード長異常"
                    MSG_KBN.Value = "1"
                    入力市町村 = False
                    Exit Function
                End If

            End If
            '
            'DBコネクトオープン
            cls_fg.Open()
            ' CN_ON is set only after Open succeeds, so a failed Open leaves Finally with nothing
            ' to close.
            CN_ON = True
            'トランザクションスタート
            cls_fg.db.BeginTransaction()

            TN_ON = True

            Dim intLoop As Integer = 0


            'TTAN・Tintax・Tjigyoutbl・Tjigyokih作成---------------------------------------------------
            tcode = CDbl(Val(Me.TCD.Text)).ToString("00")
            ' DCNT is reset before loading and tested further down; a zero count after loading
            ' aborts with the interrupt message.
            cls_fg.DCNT = 0

            '作成済みWK・ＴＴ削除
            cls_fg.WORK_SET()

            'データ入力
            cls_fg.DIWKTXT(zipfilepath & zipfilename, 1)
            'INSERT終了後にソート
            '受領ｺｰﾄﾞ順にソートする
            cls_fg.SRTWKYM()

            'その月に計画を作成しているか？※月計画対象外自治体もある為
            cls_fg.SRTDPYM()

            ' If any work row already has "999" in column 3, the whole normalisation pass below is
            ' skipped.
            Dim UMUFLG As Boolean = False
            For intLoop = 0 To cls_fg.SRTWK.GetLength(0) - 1
                If cls_fg.SRTWK(intLoop, 3) = "999" Then
                    UMUFLG = True
                    Exit For
                End If
            Next

            If UMUFLG = False Then
                ' Column 2 of every row is overwritten with the entered TCD. A "000" in column 3
                ' becomes "9" plus that two-digit code, so TCD 5 gives "905", while "12" is padded
                ' to "012".
                For intLoop = 0 To cls_fg.SRTWK.GetLength(0) - 1
                    cls_fg.SRTWK(intLoop, 2) = CDbl(Val(Me.TCD.Text)).ToString("00")
                    If cls_fg.SRTWK(intLoop, 3) = "000" Then
                        cls_fg.SRTWK(intLoop, 3) = "9" & CDbl(Val(cls_fg.SRTWK(intLoop, 2))).ToString("00")
                    Else
                        cls_fg.SRTWK(intLoop, 3) = CDbl(Val(cls_fg.SRTWK(intLoop, 3))).ToString("000")
                    End If
                Next intLoop
            End If

            ' The normalised SRTWK rows are expanded here by IN_TENKAI, which runs after the sorts
            ' above and inside the same transaction.
            If cls_fg.DCNT > 0 Then
                'FDTBL更新
                IN_TENKAI(cls_fg, st, ed)


                'T単票状況
                cls_fg.SRTWKDSP_CRT()


                'トランザクション
                If TN_ON Then
                    ' Commit and disconnect happen before the follow-up steps, so a failure in
                    ' GANFD作, GSF作, FDGTAN作, FDTTS作 or GSKCLF cannot roll the import back. Because
                    ' both flags are already False, Catch and Finally skip the transaction and the
                    ' connection.
                    cls_fg.db.CommitTransaction()
                    TN_ON = False
                End If
                'コネクト切断
                If CN_ON = True Then
                    CN_ON = False
                    cls_fg.db.Disconnect()
                End If

                '月計画
                cls_g.GANFD作(st)

                Dim ans As Integer = 0
                ' GSF作 is called with the value 1.
                ans = 1

                'テーブルイベントログ作成
                cls_g.GSF作(ans)

                'FDGTAN作成
                FDGTAN作()
                'FDTTS作成
                FDTTS作()

                '月報運用実績管理
                If Me.運用.Value <> "1" Then
                    ' GSKCLF runs only when the hidden 運用 field is not "1".
                    cls_g.GSKCLF(tcode)
                End If

            Else
                ' This path returns without a commit or an explicit rollback; Finally closes the
                ' connection because CN_ON is still True.
                MSG_STR.Value = "処理を中断しました。"
                MSG_KBN.Value = "1"
                入力市町村 = False
                Exit Function
            End If
            'ログ作成-------------------------------------------------------------------------------------

            cls_cm.Log_Put(Me.userid.Value, st, ed, Me.HNAME.Text, "事業月報", "データ入力処理（正常終了）", "")
            ' The function result is False on every path, including success, so callers must rely
            ' on MSG_STR and MSG_KBN.
            MSG_STR.Value = "「事業月報」データ入力処理が完了しました。"
            MSG_KBN.Value = "1"
            入力市町村 = False
            Exit Function
            '-------------------------------------------------------------------------------------------
        Catch ex As Exception
            ' TN_ON is cleared before RollbackTransaction, so a failing rollback is not attempted
            ' again.
            If TN_ON Then
                TN_ON = False
                cls_fg.db.RollbackTransaction()
            End If

            Dim FiSet As Boolean = Me.入出1.Checked
            Dim ImSet As Boolean = Me.入出2.Checked
            MSG_STR.Value = "ERR:" & ex.Message
            MSG_KBN.Value = "1"
            Exit Function
        Finally
            ' Close runs only when the connection was opened and not already disconnected after
            ' commit.
            If CN_ON Then
                cls_fg.Close()
            End If
        End Try

    End Function
#End Region

    ''' <summary>
    ''' FDGTAN作
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FDGTAN作() As Boolean
        ' A separate ODBC connection to "kokuho" is used, independent of the cls_fg connection
        ' that 入力市町村 has already closed.
        Dim odbc As New OdbcDbIf
        Dim dr As OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim cls_tan As New TanClass
        ' Both offsets are read before the Try, so a non-numeric setting makes CLng throw without
        ' the "FDGTAN作" prefix.
        Dim wareki_you As Long = CLng(cm.Refer("WORK変数", "和暦西暦変数月用", "", ""))
        Dim wareki As Long = CLng(cm.Refer("WORK変数", "和暦西暦変数月", "", ""))

        Try
            SQL = ""
            ' Reads the SRTWKDSP rows produced by SRTWKDSP_CRT during the import, limited to SEL=1
            ' and YMKIND='1'.
            SQL &= " SELECT * FROM SRTWKDSP"
            SQL &= "  WHERE SEL=1 AND YMKIND='1'"
            odbc.Connect("kokuho")
            dr = odbc.ExecuteSql2(SQL, -1)
            If dr.HasRows Then
                Do While dr.Read()
                    Dim DATA(99) As String
                    Dim strTuki As String = ""
                    Dim dtTuki As DateTime = DateTime.MinValue
                    ' TUKI values of 2104 or more use the 和暦西暦変数月用 offset, and lower values use
                    ' 和暦西暦変数月. The sum is formatted with "0000/00", so a sum of 202104 becomes
                    ' "2021/04" and then "2021/04/01".
                    If Long.Parse(CStr(dr("TUKI"))) >= 2104 Then
                        dtTuki = DateTime.Parse((wareki_you + Long.Parse(CStr(dr("TUKI")))).ToString("0000/00") & "/01")
                    Else
                        dtTuki = DateTime.Parse((wareki + Long.Parse(CStr(dr("TUKI")))).ToString("0000/00") & "/01")
                    End If
                    strTuki = dtTuki.ToString("yyyy/MM/dd")

                    '年度開始日
                    Dim strMM As String = DateTime.Parse(strTuki).ToString("MM")
                    Dim strNendo As String
                    If strMM = "01" OrElse strMM = "02" OrElse strMM = "03" OrElse strMM = "04" OrElse strMM = "05" Then
                        strNendo = DateTime.Parse(CStr(DateAdd("Y", -1, strTuki))).ToString("yyyy") & "/01/01"
                    Else
                        strNendo = DateTime.Parse(strTuki).ToString("yyyy") & "/01/01"
                    End If

                    'TTAN更新
                    cls_tan.TTAN更新2(0, CDate(strTuki), CInt(dr("TCD")), CInt(dr("HCD")), 20, 0)
                    ' With the call above, six calls update DIV 20 through 25 for the same month,
                    ' TCD and HCD, matching the six divisions FDTTS作 checks.
                    cls_tan.TTAN更新2(0, CDate(strTuki), CInt(dr("TCD")), CInt(dr("HCD")), 21, 0)
                    cls_tan.TTAN更新2(0, CDate(strTuki), CInt(dr("TCD")), CInt(dr("HCD")), 22, 0)
                    cls_tan.TTAN更新2(0, CDate(strTuki), CInt(dr("TCD")), CInt(dr("HCD")), 23, 0)
                    cls_tan.TTAN更新2(0, CDate(strTuki), CInt(dr("TCD")), CInt(dr("HCD")), 24, 0)
                    cls_tan.TTAN更新2(0, CDate(strTuki), CInt(dr("TCD")), CInt(dr("HCD")), 25, 0)
                Loop
            End If
            ' The reader is disposed only on success; Finally disconnects either way.
            dr.Dispose()
        Catch ex As Exception
            ' Wraps the error with the method name and keeps the original as the inner exception,
            ' so the caller's message shows where it failed.
            Throw New Exception("FDGTAN作 " & ex.Message, ex)
        Finally
            odbc.Disconnect()
            odbc.Dispose()
        End Try

        Return True
    End Function

    ''' <summary>
    ''' FDTTS作
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FDTTS作() As Boolean
        Dim odbc As New OdbcDbIf
        Dim dr As OdbcDataReader = Nothing
        Dim SQL As String = ""
        ' These offsets and the TUKI-to-date conversion match FDGTAN作, so both methods derive the
        ' same month string for a row.
        Dim wareki_you As Long = CLng(cm.Refer("WORK変数", "和暦西暦変数月用", "", ""))
        Dim wareki As Long = CLng(cm.Refer("WORK変数", "和暦西暦変数月", "", ""))

        Try
            SQL = ""
            SQL &= " SELECT * FROM SRTWKDSP"
            SQL &= "  WHERE SEL=1 AND YMKIND='1'"
            odbc.Connect("kokuho")
            dr = odbc.ExecuteSql2(SQL, -1)
            If dr.HasRows Then
                Do While dr.Read()
                    Dim DATA(99) As String
                    Dim strTuki As String = ""
                    Dim dtTuki As DateTime = DateTime.MinValue
                    If Long.Parse(CStr(dr("TUKI"))) >= 2104 Then
                        dtTuki = DateTime.Parse((wareki_you + Long.Parse(CStr(dr("TUKI")))).ToString("0000/00") & "/01")
                    Else
                        dtTuki = DateTime.Parse((wareki + Long.Parse(CStr(dr("TUKI")))).ToString("0000/00") & "/01")
                    End If
                    strTuki = dtTuki.ToString("yyyy/MM/dd")

                    '東単有無表にデータがある場合のみ状況を更新する
                    If Not (Refer2(odbc, "東単有無表", "TOTAL", "TUKI='" & strTuki & "' AND TCD=" & dr("tcd") & " AND HCD=" & dr("hcd") & " AND DIV=20") = 0 _
                        And Refer2(odbc, "東単有無表", "TOTAL", "TUKI='" & strTuki & "' AND TCD=" & dr("tcd") & " AND HCD=" & dr("hcd") & " AND DIV=21") = 0 _
                        And Refer2(odbc, "東単有無表", "TOTAL", "TUKI='" & strTuki & "' AND TCD=" & dr("tcd") & " AND HCD=" & dr("hcd") & " AND DIV=22") = 0 _
                        And Refer2(odbc, "東単有無表", "TOTAL", "TUKI='" & strTuki & "' AND TCD=" & dr("tcd") & " AND HCD=" & dr("hcd") & " AND DIV=23") = 0 _
                        And Refer2(odbc, "東単有無表", "TOTAL", "TUKI='" & strTuki & "' AND TCD=" & dr("tcd") & " AND HCD=" & dr("hcd") & " AND DIV=24") = 0 _
                        And Refer2(odbc, "東単有無表", "TOTAL", "TUKI='" & strTuki & "' AND TCD=" & dr("tcd") & " AND HCD=" & dr("hcd") & " AND DIV=25") = 0) Then

                        ' Reached when at least one of the six Refer2 lookups for DIV 20–25 is not
                        ' 0. With And instead of AndAlso, all six lookups run for every row.
                        SQL = ""
                        SQL &= "UPDATE 東単状況F"
                        SQL &= "   SET NENDO = Null"
                        SQL = SQL & "  ,TUKI='" & strTuki & "'"
                        SQL = SQL & "  ,TCD =" & dr("TCD")
                        SQL = SQL & "  ,HCD =" & dr("hcd")
                        SQL &= "  ,DIV=02"
                        SQL &= "  ,前処理F=1"
                        SQL &= "  ,画面F=1"
                        SQL &= "  ,更新F=1"
                        SQL &= "  ,ﾁｪｯｸF=1"
                        SQL &= "  ,ﾁｪｯｸ未F=0"
                        SQL &= "  ,印刷F=1"
                        SQL &= "  ,集計F=1"
                        SQL &= "  ,ＦＤF=1"
                        SQL &= "  ,完了F=1"
                        ' CStr(DateTime.Today) and ToLongTimeString follow the server's current
                        ' culture, so the stored text depends on regional settings.
                        SQL = SQL & "  ,ﾁｪｯｸ日付='" & CStr(DateTime.Today) & "'"
                        SQL = SQL & "  ,ﾁｪｯｸ時間='" & DateTime.Now.ToLongTimeString() & "'"
                        SQL = SQL & "  ,印刷日付='" & CStr(DateTime.Today) & "'"
                        SQL = SQL & "  ,印刷時間='" & DateTime.Now.ToLongTimeString() & "'"
                        SQL = SQL & "  WHERE TUKI='" & strTuki & "'"
                        SQL = SQL & "    AND TCD =" & dr("TCD")
                        SQL = SQL & "    AND HCD =" & dr("hcd")
                        SQL &= "    AND DIV=02"
                        ' This is an update-then-insert: a row is inserted only when the UPDATE
                        ' reports zero affected rows for that TUKI, TCD, HCD and DIV 02.
                        If odbc.ExecuteSql5(SQL, -1) = 0 Then
                            SQL = ""
                            SQL &= "INSERT INTO 東単状況F"
                            SQL &= "  ("
                            SQL &= "   NENDO"
                            SQL &= "  ,TUKI"
                            SQL &= "  ,TCD"
                            SQL &= "  ,HCD"
                            SQL &= "  ,DIV"
                            SQL &= "  ,前処理F"
                            SQL &= "  ,画面F"
                            SQL &= "  ,更新F"
                            SQL &= "  ,ﾁｪｯｸF"
                            SQL &= "  ,ﾁｪｯｸ未F"
                            SQL &= "  ,印刷F"
                            SQL &= "  ,集計F"
                            SQL &= "  ,ＦＤF"
                            SQL &= "  ,完了F"
                            SQL &= "  ,ﾁｪｯｸ日付"
                            SQL &= "  ,ﾁｪｯｸ時間"
                            SQL &= "  ,印刷日付"
                            SQL &= "  ,印刷時間"
                            SQL &= ") Values  ("
                            ' Inserted values match the UPDATE above: NENDO Null, DIV 02, every
                            ' flag 1 except ﾁｪｯｸ未F, which is 0, and the current date and time.
                            SQL &= "Null"
                            SQL = SQL & ",'" & strTuki & "'"
                            SQL = SQL & "," & dr("TCD")
                            SQL = SQL & "," & dr("hcd")
                            SQL &= ",02"
                            SQL &= ",1"
                            SQL &= ",1"
                            SQL &= ",1"
                            SQL &= ",1"
                            SQL &= ",0"
                            SQL &= ",1"
                            SQL &= ",1"
                            SQL &= ",1"
                            SQL &= ",1"
                            SQL = SQL & ",'" & CStr(DateTime.Today) & "'"
                            SQL = SQL & ",'" & DateTime.Now.ToLongTimeString() & "'"
                            SQL = SQL & ",'" & CStr(DateTime.Today) & "'"
                            SQL = SQL & ",'" & DateTime.Now.ToLongTimeString() & "'"
                            SQL &= ")"
                            ' The insert's result is not checked.
                            odbc.ExecuteSql5(SQL, -1)
                        End If
                    End If
                Loop
            End If
            dr.Dispose()
        Catch ex As Exception
            ' Exceptions are rethrown with the method name, so the caller's Catch in 入力市町村 shows
            ' them. By then the import is already committed, so nothing is rolled back.
            Throw New Exception(" FDTTS作 " & ex.Message, ex)
        Finally
            odbc.Disconnect()
            odbc.Dispose()
        End Try

        ' Returns True only when every row was processed; any failure leaves by the exception
        ' above.
        Return True
    End Function

End Class
End Namespace
