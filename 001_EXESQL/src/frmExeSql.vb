' A Windows Forms tool that runs every SQL script file in a folder against an ODBC data source and
' writes timestamped logs. On load, the DSN comes from the first command-line argument, and the
' script and log folders come from defaults that the ini file can override. The execute button
' opens a log and an error log, then calls SetSQL for the chosen DSN. It calls SetSQL again for
' the fixed DSN "klkyo" with the klkyosql folder when that folder holds files. Failures set the
' shared ErrFlg instead of stopping the run, and the error log is deleted at the end when ErrFlg
' stays False.
Imports System.IO
Imports System.Data
Imports System.Data.Odbc
Imports System.Text


Public Class frmExeSql

    ''' <summary>
    ''' Con and SQLCm are shared: SetSQL and GetHokenMst open them, Exec_Sql and ExecuteSql use
    ''' them, and the opener closes them.
    ''' </summary>
    Dim Con As OdbcConnection 'ODBC接続
    Dim SQLCm As OdbcCommand  'SQL出力変数
    Dim Cn_txt As String = ""

    ''' <summary>
    ''' Starts with a backslash because it is appended straight onto Application.StartupPath.
    ''' </summary>
    Private iniFile As String = "\ExeSql.ini"
    Private SqlPath As String = ""
    Private LogPath As String = ""
   
    ''' <summary>
    ''' Scripts in this folder run against the DSN "klkyo" after the main run, and only if the
    ''' folder holds files.
    ''' </summary>
    Private KlkyoSql As String = ""

    ''' <summary>
    ''' Both writers are opened per run by btnExe_Click, and OutPutLog writes through them, so every
    ''' logging method needs them open first.
    ''' </summary>
    Private swLog As StreamWriter = Nothing
    Private swErr As StreamWriter = Nothing
    ''' <summary>
    ''' Reset at the start of each run and set by any failing step; at the end it decides whether
    ''' the error log is kept.
    ''' </summary>
    Private ErrFlg As Boolean = False

    Private Sub frmExeSql_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        txtDSN.Text = ""
        txtSQL.Text = ""
        txtLOG.Text = ""
        lblDSN.Text = ""
        lblSQL.Text = ""
        lblMess.Text = ""

        Dim cmds() As String
        cmds = System.Environment.GetCommandLineArgs

        '引数１にDSNが指定されていればdsnへセット
        If cmds.Count >= 2 Then
            ' Element 0 of GetCommandLineArgs is the program path, so cmds(1) is the first real
            ' argument; the box is then locked.
            txtDSN.Text = cmds(1)
            txtDSN.Enabled = False
        End If

        'パスセット
        SqlPath = Application.StartupPath & "\sql"
        ' These are defaults; Init_set runs next and replaces them with any non-empty ini values
        ' before the boxes are filled.
        LogPath = System.IO.Path.GetTempPath()

        KlkyoSql = Application.StartupPath & "\klkyosql"
        Init_set()

        txtSQL.Text = SqlPath
        txtLOG.Text = LogPath
    End Sub

    Private Function Init_set() As Boolean
        ' Always returns True; only the two path fields are changed.
        Init_set = True

        Dim Tmp As String = ""

        'Iniファイルからパス取得
        Tmp = Inifile_Read(Application.StartupPath & iniFile, "SET", "SQL_PATH")
        ' An empty result keeps the default set in the Load handler.
        If Tmp <> "" Then
            SqlPath = Tmp

        End If
        Tmp = Inifile_Read(Application.StartupPath & iniFile, "SET", "LOG_PATH")
        If Tmp <> "" Then
            LogPath = Tmp

        End If

    End Function

    Private Sub btnExe_Click(sender As Object, e As EventArgs) Handles btnExe.Click
        ' Fourteen digits from year to second; the same stamp is reused at the end to find and
        ' delete this run's error log.
        Dim Dates As String = DateTime.Now.ToString("yyyyMMdd") & DateTime.Now.ToString("HHmmss")
        Dim LogMsg As String = ""

        '初期化
        ErrFlg = False

        'ＤＳＮ未入力
        If txtDSN.Text = "" Then
            MessageBox.Show("DSN名を入力してください。", "SQL実行", MessageBoxButtons.OK, MessageBoxIcon.Error)
            txtDSN.Focus()
            Exit Sub
        End If

        ' Both files are created with overwrite (append False) before the folder checks, so those
        ' checks can already write to them.
        swErr = New StreamWriter(txtLOG.Text & "\SQL実行_ErrLog_" & Dates & ".txt", False, System.Text.Encoding.GetEncoding("utf-8"))
        swLog = New StreamWriter(txtLOG.Text & "\SQL実行_Log_" & Dates & ".txt", False, System.Text.Encoding.GetEncoding("utf-8"))

        LogMsg = "処理開始"
        OutPutLog(0, LogMsg, swLog)

        ' GetFiles looks only at the top level of the folder, while SetSQL later also searches
        ' subfolders. The early exits return before the cursor and button are changed.
        If DirectoryExists(txtSQL.Text) Then
            If Directory.GetFiles(txtSQL.Text).Length = 0 Then
                LogMsg = "SQLファイルが存在しません"
                MsgBox(LogMsg)

                OutPutLog(0, LogMsg, swLog)
                OutPutLog(0, LogMsg, swErr)
                LogMsg = "処理終了"
                OutPutLog(0, LogMsg, swLog)
                Exit Sub
            End If
        Else
            LogMsg = "SQLフォルダが存在しません"
            MsgBox(LogMsg)

            OutPutLog(0, LogMsg, swLog)
            OutPutLog(0, LogMsg, swErr)
            LogMsg = "処理終了"
            OutPutLog(0, LogMsg, swLog)
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor
        btnExe.Enabled = False

        ' Saved because the klkyo run overwrites both boxes; the Finally block puts them back.
        Dim OrgDsn As String = txtDSN.Text
        Dim OrgSql As String = txtSQL.Text
        Try
            Dim Strdsn As String

            ' ErrFlg was just reset, so this branch always runs.
            If ErrFlg = False Then
                Strdsn = txtDSN.Text


                lblMess.Text = " 実行！"
                lblMess.Refresh()

                LogMsg = "対象DB ：" & Strdsn
                OutPutLog(0, LogMsg, swLog)

                SetSQL(Strdsn)

                System.Windows.Forms.Application.DoEvents()
                LogMsg = "SQL実行 終了"
                OutPutLog(0, LogMsg, swLog)
            End If

            'SQLフォルダのチェック（klkyoの処理は後で実行）
            Dim KlkyoFlg As Boolean = True
            ' A missing or empty klkyosql folder skips the second run without logging anything.
            If DirectoryExists(KlkyoSql) Then
                If Directory.GetFiles(KlkyoSql).Length = 0 Then
                    KlkyoFlg = False
                End If
            Else
                KlkyoFlg = False
            End If

            'klkyoDB処理実行
            If KlkyoFlg = True Then
                'SQL用パスセット
                txtDSN.Text = "klkyo"
                ' SetSQL takes its folder from txtSQL rather than a parameter, so this must be set
                ' before the call. Both boxes get the user's values back after the run.
                txtSQL.Text = KlkyoSql

                lblMess.Text = " 実行！"
                lblMess.Refresh()

                LogMsg = "対象DB ：" & txtDSN.Text
                OutPutLog(0, LogMsg, swLog)
                SetSQL(txtDSN.Text)

                System.Windows.Forms.Application.DoEvents()
                LogMsg = "SQL実行 終了"
                OutPutLog(0, LogMsg, swLog)
            End If


        Catch ex As Exception
            ' Catches whatever SetSQL does not handle itself; the run then continues to the
            ' cleanup below.
            OutPutLog(1, ex.ToString, swErr)
            ErrFlg = True
        Finally
            txtDSN.Text = OrgDsn
            txtSQL.Text = OrgSql
            ' The error writer is closed here so the file is no longer held open when DeleteFile
            ' removes it.
            swErr.Close()
        End Try

        Me.Cursor = Cursors.Default
        btnExe.Enabled = True

        lblDSN.Text = ""
        lblSQL.Text = ""
        lblMess.Text = " 実行 終了！"

        'エラーログがある場合表示してからログ処理（エラーログ削除）
        If ErrFlg = True Then
            LogMsg = txtLOG.Text & "\SQL実行_ErrLog_" & Dates & ".txt を確認してください。"
            MsgBox(LogMsg)
            OutPutLog(0, LogMsg, swLog)
        Else
            ' When no step failed, the error log received no lines, so it is removed.
            DeleteFile(txtLOG.Text & "\SQL実行_ErrLog_" & Dates & ".txt")
        End If

        LogMsg = "処理完了"
        OutPutLog(0, LogMsg, swLog)

        swLog.Close()

    End Sub

    ''' <summary>
    ''' The picker starts at the process's current directory; cancelling leaves the box unchanged.
    ''' </summary>
    Private Sub btnSel1_Click(sender As Object, e As EventArgs) Handles btnSel1.Click
        'フォルダダイアログオブジェクトの作成

        Dim fbDialog As FolderBrowserDialog = New FolderBrowserDialog()
        Dim defaultFolderPath As String = System.IO.Directory.GetCurrentDirectory()

        ' ダイアログの説明文を設定する
        fbDialog.Description = "フォルダを指定してください。"

        'ルートフォルダの設定
        fbDialog.RootFolder = System.Environment.SpecialFolder.Desktop
        '選択されているフォルダの設定
        fbDialog.SelectedPath = defaultFolderPath

        '新しいフォルダの作成ボタンを表示するかどうか設定
        fbDialog.ShowNewFolderButton = True

        'ダイアログの表示
        If (fbDialog.ShowDialog(Me) = DialogResult.OK) Then
            '選択された場所を取得
            txtSQL.Text = fbDialog.SelectedPath
        End If
    End Sub

    Private Sub btnSel2_Click(sender As Object, e As EventArgs) Handles btnSel2.Click
        'フォルダダイアログオブジェクトの作成
        Dim fbDialog As FolderBrowserDialog = New FolderBrowserDialog()
        Dim defaultFolderPath As String = System.IO.Directory.GetCurrentDirectory()

        ' ダイアログの説明文を設定する
        fbDialog.Description = "フォルダを指定してください。"

        'ルートフォルダの設定
        fbDialog.RootFolder = System.Environment.SpecialFolder.Desktop
        '選択されているフォルダの設定
        fbDialog.SelectedPath = defaultFolderPath

        '新しいフォルダの作成ボタンを表示するかどうか設定
        fbDialog.ShowNewFolderButton = True

        'ダイアログの表示 
        If (fbDialog.ShowDialog(Me) = DialogResult.OK) Then
            '選択された場所を取得
            txtLOG.Text = fbDialog.SelectedPath
        End If
    End Sub

    Private Sub btnEnd_Click(sender As Object, e As EventArgs) Handles btnEnd.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Connects to the fixed DSN kl000 and reads the whole 保険者マスタ table ordered by tcd and hcd
    ''' through ExecuteSql; on failure it logs, sets ErrFlg and returns Nothing.
    ''' </summary>
    Private Function GetHokenMst() As DataTable
        Dim SqlTxt As String = ""
        GetHokenMst = Nothing

        Try
            Cn_txt = "DSN=" & "kl000" & ";"
            Con = New OdbcConnection(Cn_txt)
            Con.Open()
            SQLCm = Con.CreateCommand()

            'SQLテキスト作成
            SqlTxt = "SELECT * "
            SqlTxt = SqlTxt & " FROM 保険者マスタ "
            SqlTxt = SqlTxt & " ORDER BY tcd , hcd "

            GetHokenMst = ExecuteSql(SqlTxt)
        Catch ex As Exception
            Dim LogMsg As String = ""

            LogMsg = "保険者マスタ情報の取得ができませんでした。"
            OutPutLog(1, LogMsg, swLog)
            OutPutLog(1, LogMsg, swErr)
            OutPutLog(1, ex.ToString, swErr)

            ErrFlg = True
        Finally
            If Not Con Is Nothing Then
                Con.Close()
                Con.Dispose()
                SQLCm.Dispose()
            End If
        End Try

    End Function

    ''' <summary>
    ''' One connection serves every file found under txtSQL, including subfolders, and each file is
    ''' read, substituted and executed in turn.
    ''' </summary>
    Private Sub SetSQL(strDSN As String)
        Dim LogMsg As String = ""

        ' Only the DSN changes between runs; the user and password are the DSN's. If the connection
        ' fails, no file runs for this DSN, ErrFlg is set, and the caller goes on.
        Cn_txt = "DSN=" & strDSN & ";"


        Try
            Con = New OdbcConnection(Cn_txt)
            Con.Open()
            SQLCm = Con.CreateCommand()

        Catch ex As Exception
            Dim LogMsg2 As String = ""

            LogMsg2 = strDSN & "に接続できませんでした。"
            OutPutLog(1, LogMsg2, swLog)
            OutPutLog(1, LogMsg2, swErr)
            OutPutLog(1, ex.ToString, swErr)

            ErrFlg = True

            Exit Sub
        End Try


        '対象ファイル読み込み
        Dim foundFiles As System.Collections.ObjectModel.ReadOnlyCollection(Of String) =
            My.Computer.FileSystem.FindInFiles(
        txtSQL.Text, "", False, Microsoft.VisualBasic.FileIO.SearchOption.SearchAllSubDirectories)

        ' A failing file does not stop later ones, because Sql_Read and Exec_Sql catch their own
        ' errors and only set ErrFlg.
        For Each foundFile As String In foundFiles
            lblSQL.Text = Path.GetFileName(foundFile)
            lblSQL.Refresh()

            LogMsg = lblSQL.Text
            OutPutLog(0, LogMsg, swLog)

            LogMsg = "SQLファイルを読み込み"
            OutPutLog(0, LogMsg, swLog)
            Dim SqlTxt As String = Sql_Read(foundFile)

            '接続先DBの病院コードにSQLパラメータをセット
            SqlTxt = SqlTxt.Replace("@@HCD", strDSN.Replace("kl", ""))

            ' The text is empty when the file held only blank or comment lines or could not be
            ' read; such files are skipped.
            If SqlTxt <> "" Then
                LogMsg = "SQL実行"
                OutPutLog(0, LogMsg, swLog)

                Exec_Sql(SqlTxt, foundFile, strDSN)
            End If


            System.Windows.Forms.Application.DoEvents()
        Next


        If Not Con Is Nothing Then
            Con.Close()
            Con.Dispose()
            SQLCm.Dispose()
        End If
    End Sub

    'ファイル読み込み
    Private Function Sql_Read(ByVal Sql_File As String) As String
        Dim SqlTxt As String = ""
        Dim FileObj As StreamReader = Nothing
        Dim FileOpen As Boolean = False
        Dim LogMsg As String = ""

        Dim scLine As Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        Sql_Read = ""

        '読み込みフラグ
        Dim RFlg As Boolean = False

        Try
            'ファイル読み込み
            FileObj = New StreamReader(Sql_File, scLine)
            'シートオープン済み
            FileOpen = True

            Do Until FileObj.EndOfStream
                SqlTxt = FileObj.ReadLine()

                If SqlTxt <> "" Then
                    If SqlTxt.IndexOf("/*") = 0 Then
                        RFlg = True
                    End If

                    If RFlg = False Then
                        ' Every kept line ends with CRLF, so the script keeps its line breaks when
                        ' sent to the driver.
                        Sql_Read = Sql_Read & SqlTxt & vbCrLf
                    End If

                    If SqlTxt.IndexOf("*/") >= 0 Then
                        RFlg = False
                    End If
                End If
            Loop

            '終了処理
            If FileOpen = True Then
                FileObj.Close()
                ' Clearing the flag keeps the Finally block from closing the reader a second time.
                FileOpen = False
            End If

        Catch ex As FileNotFoundException
            LogMsg = "SQLファイルを読み込みエラー"
            OutPutLog(1, LogMsg, swLog)
            OutPutLog(1, LogMsg, swErr)
            OutPutLog(1, ex.ToString, swErr)

            ErrFlg = True
        Catch ex As Exception
            LogMsg = "SQLファイルを読み込みエラー"
            OutPutLog(1, LogMsg, swLog)
            OutPutLog(1, LogMsg, swErr)
            OutPutLog(1, ex.ToString, swErr)

            ErrFlg = True
        Finally
            'エラー発生時終了処理
            If FileOpen = True Then
                FileObj.Close()
                FileOpen = False
            End If
        End Try
    End Function

    'SQL実行
    Private Sub Exec_Sql(SQL As String, SqlF As String, strDsnMsg As String)
        Try

            SQLCm = Con.CreateCommand()
            SQLCm.CommandText = SQL
            SQLCm.ExecuteNonQuery()
            'SQL実行
        Catch OpeEx As InvalidOperationException
            OutPutLog(1, "SQL実行エラー", swLog)
            OutPutLog(1, "SQL実行エラー", swErr)
            OutPutLog(1, strDsnMsg, swErr)
            OutPutLog(1, SqlF, swErr)
            OutPutLog(1, OpeEx.Message, swErr)

            ErrFlg = True
        Catch ex As Exception
            OutPutLog(1, "SQL実行エラー", swLog)
            OutPutLog(1, "SQL実行エラー", swErr)
            OutPutLog(1, strDsnMsg, swErr)
            OutPutLog(1, SqlF, swErr)
            OutPutLog(1, ex.Message, swErr)

            ErrFlg = True
        End Try
    End Sub

    ''' <summary>
    ''' Fills a new DataTable through an adapter on Con; a ctm of -1 keeps the driver's default
    ''' timeout. Errors set ErrFlg and are rethrown as a plain Exception.
    ''' </summary>
    Public Function ExecuteSql(sql As String, Optional ctm As Integer = -1) As DataTable
        ExecuteSql = New DataTable

        Try
            Dim cmd As New OdbcCommand(sql, Con)
            'コマンドタイムアウトが指定されていれば
            If ctm > -1 Then
                cmd.CommandTimeout = ctm
            End If
            Dim da As New OdbcDataAdapter(cmd)

            ' データセットを作成する
            da.Fill(ExecuteSql)

            da.Dispose()
            cmd.Dispose()
        Catch odbce As OdbcException
            'エラーコードが返されたとき（ODBCから返されるエラーなど検知）
            Dim str As String = ""
            ErrFlg = True
            ' ODBC errors are turned into a plain Exception that carries the driver's message
            ' text.
            For iloop As Integer = 0 To odbce.Errors.Count - 1
                str = str + odbce.Errors(iloop).Message + " "
                Throw New Exception(str)
            Next
        Catch ex As Exception
            ErrFlg = True
            Throw New Exception("ExecuteSql Error " + ex.Message, ex)
        End Try
    End Function

    'ログファイル書き込み
    Private Sub OutPutLog(ErrLv As Integer,
                          Msg As String,
                          LOG As StreamWriter)

        Dim Msgs As String = ""
        ' ErrLv indexes this array, so it must be 0 (INFO) or 1 (ERROR).
        Dim Err_msg() As String = {"INFO", "ERROR"}

        'ログ本文作成（「出力日付」 + 「出力時間」 + 「警告レベル」 + 「メッセージ」）
        Msgs = DateTime.Now.ToString("yyyy/MM/dd") & " " & DateTime.Now.ToString("HH:mm:ss")
        Msgs = Msgs & " , "

        '警告レベル書き込み用メッセージ作成
        Msgs = Msgs & Err_msg(ErrLv)
        Msgs = Msgs & " , "

        'メッセージ設定
        Msgs = Msgs & Msg

        '書込み
        LOG.Write(Msgs & vbCrLf)

        ' Flushing after every line keeps the log on disk even if the run stops partway.
        LOG.Flush()
    End Sub

    Private Sub Label3_Click(sender As Object, e As EventArgs) Handles Label3.Click

    End Sub

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles txtDSN.TextChanged

    End Sub
End Class
