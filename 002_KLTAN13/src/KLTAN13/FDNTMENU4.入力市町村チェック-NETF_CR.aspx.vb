' Imports the 事業年報 data into the kokuho database, either from one file the user uploads or from
' every archive already registered in ﾈｯﾄﾜｰｸＦ for the saved TCD and year range. 入力市町村チェック
' validates and saves the upload under WorkPath and puts its location in session key 年FMENU1_FILE.
' 入力市町村 must run after it, because it takes that entry, unpacks or checks the file and loads it.
' 県読込処理 instead extracts the registered archives into one merged work file and loads that. Both
' loaders run the same FPDCLASSnH30 sequence inside one transaction, then build the report outputs
' after disconnecting, and report results through MSG_STR and MSG_KBN.
Imports System.Data.Odbc
Imports System.IO
Imports System.IO.Compression
Imports System.Text
Imports System.Web
Imports KLTAN13.NanClass

Namespace KLTAN13
Partial Public Class FDNTMENU4
    Inherits System.Web.UI.Page


    'Structure 定義

    Private Function 入力市町村チェック() As Boolean

        Dim MCD As String = ""
        Dim HCD As String = ""
        Dim WK_UPFILE As String = ""
        ' Starts at -1 so the single increment on either path gives index 0; each call therefore
        ' stores exactly one UPFILE entry.
        Dim I_CNT As Integer = -1
        Dim WK_NENDO1 As String = ""
        Dim WK_NENDO2 As String = ""

        入力市町村チェック = False

        ' MCD and HCD are zero-padded codes used only in the saved file name; TCD "2" and HCD "15"
        ' give "02" and "015", so the name starts /DATA_02015_.
        MCD = Val(TCD.Text).ToString("00")
        HCD = Val(Me.HCD.Text).ToString("000")
        WK_NENDO1 = 開始年度.Text & "/01/01"
        WK_NENDO2 = 終了年度.Text & "/01/01"

        ' WorkPath holds the saved upload; 入力市町村 later reads the same folder back from
        ' UPFILE(0).PATH.
        Dim WORKPATH As String = System.Configuration.ConfigurationManager.AppSettings("WorkPath")

        Try

            ' An empty FileName means no file was chosen. Each rejection sets MSG_KBN to "1" and
            ' returns False without saving anything.
            If Me.FileUp市.FileName.Length = 0 Then
                MSG_STR.Value = "入力ファイルを選択して下さい。"
                MSG_KBN.Value = "1"
                入力市町村チェック = False
                Exit Function
            End If

            ' Names shorter than four characters are rejected first because the extension tests
            ' take the last four characters with Substring, which would throw for them.
            If Me.FileUp市.FileName.Length < 4 Then
                MSG_STR.Value = "正しい入力ファイルを選択して下さい。"
                MSG_KBN.Value = "1"
                入力市町村チェック = False
                Exit Function
            End If

            If 圧縮ファイル.Checked = True Then

                If Me.FileUp市.FileName.Substring(Me.FileUp市.FileName.Length - 4, 4).ToLower <> ".lzh" And Me.FileUp市.FileName.Substring(Me.FileUp市.FileName.Length - 4, 4).ToLower <> ".zip" Then
                    MSG_STR.Value = "圧縮ファイルを選択して下さい。"
                    MSG_KBN.Value = "1"
                    入力市町村チェック = False
                    Exit Function
                End If
                If Me.FileUp市.FileName.Substring(0, 2).ToLower <> "dn" Then
                    MSG_STR.Value = "正しいファイルを選択して下さい。"
                    MSG_KBN.Value = "1"
                    入力市町村チェック = False
                    Exit Function
                End If
                ' Accepted archive names are "dn" plus 9 or 13 digits plus a four-character
                ' extension: 2+9+4 = 15 and 2+13+4 = 19. For example, dn123456789.lzh has length
                ' 15.
                If (Me.FileUp市.FileName.Length <> 15) And (Me.FileUp市.FileName.Length <> 19) Then
                    MSG_STR.Value = "正しいファイルを選択して下さい。"
                    MSG_KBN.Value = "1"
                    入力市町村チェック = False
                    Exit Function
                End If
                If Me.FileUp市.FileName.Length = 15 Then
                    ' Substring(2, 9) is the block between "dn" and the extension for a
                    ' 15-character name, and Substring(2, 13) is that block for a 19-character
                    ' name.
                    If IsNumeric(Me.FileUp市.FileName.Substring(2, 9)) = False Then
                        MSG_STR.Value = "正しいファイルを選択して下さい。"
                        MSG_KBN.Value = "1"
                        入力市町村チェック = False
                        Exit Function
                    End If
                End If
                If Me.FileUp市.FileName.Length = 19 Then
                    If IsNumeric(Me.FileUp市.FileName.Substring(2, 13)) = False Then
                        MSG_STR.Value = "正しいファイルを選択して下さい。"
                        MSG_KBN.Value = "1"
                        入力市町村チェック = False
                        Exit Function
                    End If
                End If

                ' The server name adds the current date and time plus three millisecond digits,
                ' then up.zip or up.lzh. This keeps the .zip/.lzh ending that 入力市町村 tests to
                ' choose an extractor.
                Dim wk_FILE As String = "/DATA_" & MCD & HCD & "_" & System.DateTime.Now.ToString("yyyyMMdd") & "_" & System.DateTime.Now.ToString("HHmmss") & System.DateTime.Now.Millisecond.ToString("000")
                If Me.FileUp市.FileName.Substring(Me.FileUp市.FileName.Length - 4, 4).ToLower.Equals(".zip") Then
                    wk_FILE &= "up.zip"
                Else
                    wk_FILE &= "up.lzh"
                End If
                Try
                    ' The file is saved first; the UPFILE entry and session value are recorded
                    ' only if SaveAs succeeds.
                    Me.FileUp市.PostedFile.SaveAs(WORKPATH & wk_FILE)
                    I_CNT += 1
                    ReDim Preserve UPFILE(I_CNT)
                    UPFILE(I_CNT).Initialize()
                    UPFILE(I_CNT).PATH = WORKPATH
                    UPFILE(I_CNT).FNAME = wk_FILE
                    UPFILE(I_CNT).MOTO = Me.FileUp市.FileName
                    If (I_CNT > -1) Then
                        '   セッション変数へ
                        If Not (Session("年FMENU1_FILE") Is Nothing) Then
                            Session.Remove("年MENU1_FILE")
                        End If
                        ' The whole UPFILE array goes into the session; 入力市町村 reads element 0 from
                        ' it and removes the key.
                        Session.Add("年FMENU1_FILE", UPFILE)
                    End If
                Catch ex As Exception
                    MSG_STR.Value = "サーバーへのファイルアップロードに失敗しました。"
                    MSG_KBN.Value = "1"
                    入力市町村チェック = False
                    Exit Function
                End Try

            Else
                ' Without the archive option the file must be named exactly DATA, in any letter
                ' case.
                If Me.FileUp市.FileName.ToLower <> "data" Then
                    MSG_STR.Value = "ＤＡＴＡファイルを選択して下さい。"
                    MSG_KBN.Value = "1"
                    入力市町村チェック = False
                    Exit Function
                End If
                ' This name has no millisecond part and no extension. 入力市町村 handles it as plain
                ' data because the checkbox is unchecked, not because of the name.
                Dim wk_File As String = "/DATA_" & MCD & HCD & "_" & System.DateTime.Now.ToString("yyyyMMdd") & "_" & System.DateTime.Now.ToString("HHmmss") & "up"
                I_CNT += 1
                ReDim Preserve UPFILE(I_CNT)
                UPFILE(I_CNT).Initialize()
                UPFILE(I_CNT).PATH = WORKPATH
                UPFILE(I_CNT).FNAME = wk_File
                UPFILE(I_CNT).MOTO = Me.FileUp市.FileName
                If (I_CNT > -1) Then
                    '   セッション変数へ
                    If Not (Session("年FMENU1_FILE") Is Nothing) Then
                        Session.Remove("年FMENU1_FILE")
                    End If
                    Session.Add("年FMENU1_FILE", UPFILE)
                End If
                Try
                    Me.FileUp市.PostedFile.SaveAs(WORKPATH & wk_File)
                Catch ex As Exception
                    MSG_STR.Value = "サーバーへのファイルアップロードに失敗しました。"
                    MSG_KBN.Value = "1"
                    入力市町村チェック = False
                    Exit Function
                End Try

            End If

            入力市町村チェック = True

        Catch ex As Exception
            ' Any other exception shows its message and leaves the result False.
            MSG_STR.Value = "ERR:" & ex.Message
            MSG_KBN.Value = "1"
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Takes the saved upload from the session and turns it into a plain data file. It then loads
    ''' that file into the database in one transaction and builds the report outputs.
    ''' </summary>
    Private Function 入力市町村() As Boolean

        Dim TCD As String = ""
        Dim HCD As String = ""
        Dim NENDO1 As String = ""
        Dim NENDO2 As String = ""
        Dim WK_UPFILE As String = ""
        Dim EXEC1 As String = ""
        Dim EXEC2 As String = ""
        Dim EXEC3 As String = ""
        Dim FPDC As New FPDCLASSnH30
        Dim NANC As New NanClass
        Dim CONNECT_SW As Boolean = False
        Dim TRANSACTION_SW As Boolean = False
        Dim TRANSACTION_ROLLFORWARD_SW As Boolean = False

        入力市町村 = False

        Dim WORKPATH As String = ""
        Dim FILENAME As String = ""
        Dim MOTOFILENAME As String = ""

        ' The year boxes become "<year>/01/01" strings. They serve as the NENDO key for NETF_CR
        ' and as the range passed to IN_TENKAI.
        NENDO1 = 開始年度.Text & "/01/01"
        NENDO2 = 終了年度.Text & "/01/01"

        TCD = Val(Me.TCD.Text).ToString("00")
        HCD = Val(Me.HCD.Text).ToString("000")

        ' HCD "000" is blanked only for the renamed work file below; NETF_CR still receives the
        ' three-digit form.
        If (HCD = "000") Then
            HCD = ""
        End If

        '   バックアップファイルコピー　-->　復帰時削除
        ReDim UPFILE(0)
        UPFILE(0).Initialize()
        ' The session entry is consumed here, so a repeated post without a new check fails with
        ' the Nothing-session message.
        If Not (Session("年FMENU1_FILE") Is Nothing) Then
            UPFILE = Session("年FMENU1_FILE")
            Session.Remove("年FMENU1_FILE")
        Else
            MSG_STR.Value = "ERR : Nothing Session '年FMENU1_FILE'"
            MSG_KBN.Value = "1"
            入力市町村 = False
            Exit Function
        End If

        ' Only element 0 is read, matching the single entry 入力市町村チェック stores.
        WORKPATH = UPFILE(0).PATH
        '   拡張子がZIPの場合
        FILENAME = UPFILE(0).FNAME
        Try
            ' The checkbox decides whether to unpack, and the stored name's extension then picks
            ' LHA or ZIP.
            If 圧縮ファイル.Checked = True Then
                MOTOFILENAME = UPFILE(0).MOTO
                If FILENAME.Substring(FILENAME.Length - 4, 4).ToLower.Equals(".lzh") Then
                    Dim param_A As String
                    param_A = """e"""
                    ' LHA32.EXE from the site's bin folder runs with command "e", fixed switches,
                    ' the archive path and WorkPath as destination. WaitForExit blocks the request
                    ' until it ends.
                    Dim param_B As String = """-a1 -r2 -jp0 -c1 -m1 -n1"""
                    Dim param_C As String = """" & WORKPATH & FILENAME & """"
                    Dim param_D As String = """" & WORKPATH & """"

                    Dim largs As String = param_A & " " & param_B & " " & param_C & " " & param_D

                    Dim p As System.Diagnostics.Process = System.Diagnostics.Process.Start(HttpContext.Current.Server.MapPath("./") & "/bin/LHA32.EXE", largs)
                    p.WaitForExit()

                    ' A non-zero exit code is logged with the original file name and ends the
                    ' import before any database work.
                    If (CInt(p.ExitCode) <> 0) Then
                        cm.Log_Put(userid.Value, NENDO1, NENDO2, HNAME.Text, "事業年報", "データ入力：LHA解凍エラー:" & MOTOFILENAME, "")
                        MSG_STR.Value = "ファイルの解凍に失敗しました。"
                        MSG_KBN.Value = "1"
                        入力市町村 = False
                        Exit Function
                    End If
                End If
                If FILENAME.Substring(FILENAME.Length - 4, 4).ToLower.Equals(".zip") Then
                    '展開処理
                    Dim wk_FNAME As String = WORKPATH & FILENAME
                    Dim wk_OUTPATH As String = WORKPATH
                    ' ZIP entry names are decoded as Shift_JIS. ExtractToDirectory throws if a
                    ' file of the same name already exists in WorkPath, and the outer Catch
                    ' reports that.
                    ZipFile.ExtractToDirectory(wk_FNAME, wk_OUTPATH, Encoding.GetEncoding("shift_jis"))

                End If
                '   ZIPファイル削除
                File.Delete(WORKPATH & FILENAME)

                ' Either extractor is expected to leave WorkPath/DATA. It is moved to a
                ' timestamped name, and File.Move throws if DATA is absent.
                FILENAME = "\DATA_" & TCD & HCD & "_" & System.DateTime.Now.ToString("yyyyMMdd") & "_" & System.DateTime.Now.ToString("HHmmss") & System.DateTime.Now.Millisecond.ToString("000") & "up"

                '   DATA --> 中間圧縮ファイル
                File.Move(WORKPATH & "/DATA", WORKPATH & FILENAME)
            Else
                '   レコード長チェック  それ以外　-->　DB更新後削除
                Dim EncSJIS = Encoding.GetEncoding(932)
                ' The whole file is read as Shift_JIS (code page 932) only to check its first
                ' record.
                Dim sr As New StreamReader(WORKPATH & FILENAME, EncSJIS)
                Dim line As String = sr.ReadToEnd()
                sr.Close()

                Dim line_sp() As String
                ' Records are split on CRLF and only the first must be exactly 256 characters. A
                ' 255-character first line fails, and so does an LF-only file, whose whole text
                ' becomes line_sp(0). The archive branch skips this check.
                line_sp = Split(line, vbCrLf)
                If (Len(line_sp(0)) <> 256) Then
                    MSG_STR.Value = "入力ファイルのレコード長異常"
                    MSG_KBN.Value = "1"
                    入力市町村 = False
                    Exit Function
                End If
            End If

            ' All database work from here runs in one transaction on "kokuho". The flags let Catch
            ' roll back and Finally disconnect only what was actually opened.
            FPDC.db.Connect("kokuho")
            CONNECT_SW = True

            FPDC.db.BeginTransaction()
            TRANSACTION_SW = True

            TCD = Val(Me.TCD.Text).ToString("00")

            FPDC.DCNT = 0
            FPDC.WORK_SET()

            ' Marks or creates the ﾈｯﾄﾜｰｸＦ row inside the same transaction, so a later failure
            ' rolls it back too.
            NETF_CR(FPDC, TCD, Val(Me.HCD.Text).ToString("000"), NENDO1)

            ' DCNT is reset before WORK_SET and DIWKTXT; a DCNT still at 0 afterwards is treated
            ' below as nothing to load.
            FPDC.DIWKTXT(WORKPATH & FILENAME, 2)

            FPDC.SRTWKYM()
            FPDC.SRTDPYM()

            '   地域包括のみ

            Dim Q_FIND As Boolean = False

            ' If any sorted row already has "999" in column 3, all rows are kept as read;
            ' otherwise every row is rewritten.
            For I As Integer = 0 To FPDC.SRTWK.GetLength(0) - 1
                If (FPDC.SRTWK(I, 3) = "999") Then
                    Q_FIND = True
                    Exit For
                End If
            Next I
            If (Q_FIND = False) Then
                For I As Integer = 0 To FPDC.SRTWK.GetLength(0) - 1

                    ' Column 2 is forced to the page's TCD. In column 3, "000" becomes "9" plus
                    ' the two-digit TCD (TCD 2 gives "902"), and other values are padded to three
                    ' digits ("5" gives "005").
                    FPDC.SRTWK(I, 2) = Val(Me.TCD.Text).ToString("00")

                    If (FPDC.SRTWK(I, 3) = "000") Then
                        '   SRTWK.HCD = 000 --> 999902,999903
                        FPDC.SRTWK(I, 3) = "9" & Val(FPDC.SRTWK(I, 2)).ToString("00")
                    Else
                        FPDC.SRTWK(I, 3) = Val(FPDC.SRTWK(I, 3)).ToString("000")
                    End If

                Next I
            End If

            '   追加
            If (FPDC.DCNT > 0) Then
                ' IN_TENKAI and SRTWKDSP_CRT run while the transaction is still open.
                IN_TENKAI(FPDC, NENDO1, NENDO2)

                FPDC.SRTWKDSP_CRT()

                If (TRANSACTION_SW = True) Then
                    ' The commit and disconnect come before the report builders. Clearing the
                    ' flags stops Catch and Finally from rolling back or disconnecting a second
                    ' time.
                    FPDC.db.CommitTransaction()
                    TRANSACTION_SW = False
                End If
                If (CONNECT_SW = True) Then
                    CONNECT_SW = False
                    FPDC.db.Disconnect()
                End If

                '   コラム 事業年報申請データ作成
                NANC.NANFD作()

                FDNTAN作4()

                Dim MY_TEST As Integer = 0
                Dim MY_NENCODE As Integer = 0

                MY_TEST = 1

                NANC.NSF作(MY_TEST)

                FDNTS作2()

                ' NSKCLF runs only when the hidden 運用 value is not "1".
                If (運用.Value <> "1") Then
                    NANC.NSKCLF(TCD)
                End If

            Else
                ' With no records loaded the import stops here; this path issues no commit, and
                ' Finally disconnects and deletes the work files.
                MSG_STR.Value = "処理を中断しました。"
                MSG_KBN.Value = "1"
                入力市町村 = False
                Exit Function
            End If


            ' Completion is shown only by the message and the log; every path leaves this
            ' function's result False.
            cm.Log_Put(userid.Value, NENDO1, NENDO2, HNAME.Text, "事業年報", "データ入力処理（正常終了）", "")
            MSG_STR.Value = "「事業年報」データ入力処理が完了しました。"
            MSG_KBN.Value = "1"
            入力市町村 = False

        Catch ex As Exception


            ' Only a transaction still marked open is rolled back, so errors raised after the
            ' commit leave the loaded data in place.
            If (TRANSACTION_SW = True) Then
                TRANSACTION_SW = False
                FPDC.db.RollbackTransaction()
            End If

            MSG_STR.Value = "ERR:" & ex.Message
            MSG_KBN.Value = "1"
            入力市町村 = False
            Exit Function
        Finally
            ' On success or failure, Finally removes any leftover WorkPath/DATA and the work file,
            ' then hides 実行中.
            If (CONNECT_SW = True) Then
                FPDC.db.Disconnect()
            End If
            If File.Exists(WORKPATH & "/DATA") = True Then
                File.Delete(WORKPATH & "/DATA")
            End If
            If File.Exists(WORKPATH & FILENAME) = True Then
                File.Delete(WORKPATH & FILENAME)
            End If
            実行中.Hide()
        End Try

    End Function

    ''' <summary>
    ''' Collects every archive recorded in ﾈｯﾄﾜｰｸＦ with 読込Ｆ = 1 for the saved TCD and years and
    ''' extracts each into a temporary folder. Their DATA contents are appended into one merged
    ''' file, which is loaded by the same FPDCLASSnH30 sequence. Archives that extracted are then
    ''' moved from UpPath to CompPath.
    ''' </summary>
    Private Function 県読込処理() As Boolean

        Dim EXEC1 As String = ""

        Dim WK_UPFILE As String = ""

        Dim TCD As String = ""
        Dim HCD As String = ""

        Dim WK_NENDO1 As String = ""
        Dim WK_NENDO2 As String = ""

        '   共通クラス
        Dim NANC As New NanClass
        Dim FPDC As New FPDCLASSnH30
        ' Counts archives whose extraction failed; they are skipped and logged, and the count
        ' changes the final message.
        Dim LHA_ERROR_CNT As Integer = 0
        Dim 波書込ファイル As StreamWriter = Nothing
        Dim 波書込パス As String = ""

        Dim CONNECT_SW As Boolean = False
        Dim TRANSACTION_SW1 As Boolean = False

        県読込処理 = False

        Try

            ' Codes come from the hidden TCD_SV/HCD_SV fields; HCD only enters the work file name,
            ' not the query.
            TCD = Val(Me.TCD_SV.Value).ToString("00")
            HCD = Val(HCD_SV.Value).ToString("000")

            WK_NENDO1 = 開始年度.Text & "/01/01"
            WK_NENDO2 = 終了年度.Text & "/01/01"

            ' UpPath holds the registered archives and CompPath receives them after a load.
            ' WorkPath holds the merged file and the extraction folder.
            Dim UPFILE_PATH As String = System.Configuration.ConfigurationManager.AppSettings("UpPath")
            Dim COMP_FILE_PATH As String = System.Configuration.ConfigurationManager.AppSettings("CompPath")
            Dim WORKPATH As String = System.Configuration.ConfigurationManager.AppSettings("WorkPath")


            Dim FNAME As String
            FNAME = "/DATA_" & TCD & HCD & "_" & System.DateTime.Now.ToString("yyyyMMdd") & "_" & System.DateTime.Now.ToString("HHmmss") & System.DateTime.Now.Millisecond.ToString("000")


            ' LHA_FILES lists archive names extracted so far and LHA_CNT is its last index, -1
            ' while empty. It also bounds the final move loop.
            Dim LHA_FILES() As String = Nothing
            Dim LHA_CNT As Integer = -1

            ReDim LHA_FILES(0)

            Dim Enc = Encoding.GetEncoding(932)

            波書込パス = WORKPATH & FNAME
            波書込ファイル = New StreamWriter(波書込パス, True, Enc)

            ' The connection and transaction stay open through the whole archive loop, and each
            ' extraction waits on LHA32.EXE.
            FPDC.db.Connect("kokuho")

            CONNECT_SW = True

            FPDC.db.BeginTransaction()

            TRANSACTION_SW1 = True

            Dim dr As OdbcDataReader = Nothing

            EXEC1 = ""
            ' Selects this TCD's rows with HCD 1 to 887, NENDO in the year range, DIV 'N' and 読込Ｆ
            ' = 1, the flag NETF_CR sets. Ordering by HCD then TUKI fixes the order in which DATA
            ' contents are appended.
            EXEC1 &= "SELECT * FROM ﾈｯﾄﾜｰｸＦ"
            EXEC1 &= " WHERE TCD = " & TCD
            EXEC1 &= " AND HCD >= 1 AND HCD <= 887"
            EXEC1 &= " AND NENDO BETWEEN '" & Replace(WK_NENDO1, "'", "''") & "' AND '" & Replace(WK_NENDO2, "'", "''") & "'"
            EXEC1 &= " AND DIV='N'"
            EXEC1 &= " AND 読込Ｆ = 1"
            EXEC1 &= " ORDER BY HCD ASC,TUKI ASC"

            dr = FPDC.db.ExecuteSql2(EXEC1, -1)

            If (dr.HasRows) Then
                ' The extraction folder is the merged file's name plus _X, so it is unique per
                ' run.
                Dim 解凍先 As String = WORKPATH & FNAME & "_X"
                Directory.CreateDirectory(解凍先)
                While dr.Read()

                    '   重複するファイル名がある場合skip
                    If (LHA_CNT <> -1) Then
                        ' Rows that share an archive name extract it once. Only successful names
                        ' are recorded, so a failed archive is tried again if it appears again.
                        ' The LHA_CNT guard skips the search while LHA_FILES(0) is still empty.
                        For I As Integer = 0 To UBound(LHA_FILES)
                            If (LHA_FILES(I) = dr("圧縮ファイル")) Then
                                GoTo SKIP
                            End If
                        Next I
                    End If
                    Dim param_A As String
                    param_A = """e"""
                    Dim param_B As String = """-a1 -r2 -jp0 -c1 -m1 -n1"""
                    Dim param_C As String = """" & UPFILE_PATH & "\" & dr("圧縮ファイル") & """"
                    Dim param_D As String = """" & 解凍先 & """"


                    Dim largs As String = param_A & " " & param_B & " " & param_C & " " & param_D

                    Dim p As System.Diagnostics.Process = System.Diagnostics.Process.Start(HttpContext.Current.Server.MapPath("./") & "/bin/LHA32.EXE", largs)

                    p.WaitForExit()
                    ' The exit code is read before Dispose releases the process.
                    Dim p終了 As Integer = p.ExitCode
                    p.Dispose()

                    If (p終了 <> 0) Then
                        LHA_ERROR_CNT += 1
                        cm.Log_Put(userid.Value, WK_NENDO1, WK_NENDO2, TNAME.Text, "事業年報", "データ入力：LHA解凍エラー:" & dr("圧縮ファイル"), "")
                        GoTo SKIP
                    End If

                    LHA_CNT += 1

                    ReDim Preserve LHA_FILES(LHA_CNT)
                    ' An archive is recorded only after a zero exit code, so only these names are
                    ' moved to CompPath at the end.
                    LHA_FILES(LHA_CNT) = dr("圧縮ファイル")

                    ' Every archive extracts to this run's folder as DATA. It is read and deleted
                    ' before the next extraction so contents from two archives never mix. Write
                    ' adds no separator between files.
                    If (File.Exists(解凍先 & "/DATA")) Then

                        Dim sr As New StreamReader(解凍先 & "/DATA", Enc)
                        Dim line As String = sr.ReadToEnd()
                        sr.Close()

                        File.Delete(解凍先 & "/DATA")


                        波書込ファイル.Write(line)

                    End If
SKIP:
                End While
                ' The reader and writer are closed before the load because DIWKTXT reads the
                ' merged file from disk, and closing the writer flushes it. The extraction folder
                ' is then removed with its contents.
                dr.Close()
                波書込ファイル.Close()
                Directory.Delete(解凍先, True)

            Else
                ' No matching rows means nothing to extract; Finally still disconnects and deletes
                ' the empty merged file.
                MSG_STR.Value = "保険者を選択して下さい。"
                MSG_KBN.Value = "1"
                県読込処理 = False
                Exit Function
            End If

            Dim MCD As String = Val(Me.TCD.Text).ToString("00")

            FPDC.DCNT = 0

            FPDC.WORK_SET()

            FPDC.DIWKTXT(WORKPATH & FNAME, 2)

            FPDC.SRTWKYM()
            FPDC.SRTDPYM()

            '   地域包括のみ

            Dim Q_FIND As Boolean = False

            ' Same column 3 rule as in 入力市町村: with no "999" present and TCD 2, "000" becomes
            ' "902".
            For I As Integer = 0 To FPDC.SRTWK.GetLength(0) - 1
                If (FPDC.SRTWK(I, 3) = "999") Then
                    Q_FIND = True
                    Exit For
                End If
            Next I
            If (Q_FIND = False) Then
                For I As Integer = 0 To FPDC.SRTWK.GetLength(0) - 1

                    FPDC.SRTWK(I, 2) = Val(Me.TCD.Text).ToString("00")

                    If (FPDC.SRTWK(I, 3) = "000") Then
                        '   SRTWK.HCD = 000 --> 999902,999903
                        FPDC.SRTWK(I, 3) = "9" & Val(FPDC.SRTWK(I, 2)).ToString("00")
                    Else
                        FPDC.SRTWK(I, 3) = Val(FPDC.SRTWK(I, 3)).ToString("000")
                    End If

                Next I
            End If
            ' The merged file is deleted right after IN_TENKAI; Finally deletes it too if it is
            ' still present.
            If (FPDC.DCNT > 0) Then
                IN_TENKAI(FPDC, WK_NENDO1, WK_NENDO2)
                File.Delete(WORKPATH & FNAME)

                FPDC.SRTWKDSP_CRT()
                FPDC.db.CommitTransaction()
                TRANSACTION_SW1 = False

                If (CONNECT_SW = True) Then
                    CONNECT_SW = False
                    FPDC.db.Disconnect()
                End If

                '   コラム 事業年報申請データ作成
                NANC.NANFD作()

                FDNTAN作4()

                Dim MY_TEST As Integer = 0
                Dim MY_NENCODE As Integer = 0

                MY_TEST = 1

                NANC.NSF作(MY_TEST)

                FDNTS作2()

                If (運用.Value <> "1") Then
                    NANC.NSKCLF(TCD)
                End If

            Else
                ' Zero records loaded: the message separates extraction failures from empty data.
                ' Neither path commits, and Finally disconnects.
                If (LHA_ERROR_CNT > 0) Then
                    MSG_STR.Value = "読込に失敗しました。"
                    MSG_KBN.Value = "1"
                    県読込処理 = False
                    Exit Function
                Else
                    MSG_STR.Value = "処理を中断しました。"
                    MSG_KBN.Value = "1"
                End If
                県読込処理 = False
                Exit Function
            End If
            ' Archives move only after the load and builders succeed: each is copied to CompPath,
            ' overwriting any same name, then deleted from UpPath. Failed archives, or all of them
            ' after an exception, stay in UpPath.
            For I As Integer = 0 To LHA_CNT
                Dim filename As String = LHA_FILES(I)
                '２次置き場へコピー --> LHAファイル削除
                File.Copy(UPFILE_PATH & "\" & filename, COMP_FILE_PATH & "\" & filename, True)
                File.Delete(UPFILE_PATH & "\" & filename)

            Next
            ' Any failed extraction turns the finish into a partial-success message and an
            ' error-flagged log entry.
            If (LHA_ERROR_CNT > 0) Then
                MSG_STR.Value = "読込に失敗した報告データがあります。" & vbCrLf & "「事業年報」データ入力処理が完了しました。"
                MSG_KBN.Value = "1"
                cm.Log_Put(userid.Value, WK_NENDO1, WK_NENDO2, TNAME.Text, "事業年報", "データ入力処理（エラー有）", "")
            Else
                cm.Log_Put(userid.Value, WK_NENDO1, WK_NENDO2, TNAME.Text, "事業年報", "データ入力処理（正常終了）", "")
                MSG_STR.Value = "「事業年報」データ入力処理が完了しました。"
                MSG_KBN.Value = "1"
            End If
            県読込処理 = True

        Catch ex As Exception

            If (TRANSACTION_SW1 = True) Then
                TRANSACTION_SW1 = False

                FPDC.db.RollbackTransaction()

            End If

            MSG_STR.Value = "ERR:" & ex.Message
            MSG_KBN.Value = "1"
            県読込処理 = False
            Exit Function
        Finally
            ' Finally disconnects if still connected, disposes the writer (already closed on the
            ' normal path), deletes the merged file and hides 実行中.
            If (CONNECT_SW = True) Then
                FPDC.db.Disconnect()
            End If
            If 波書込ファイル IsNot Nothing Then
                波書込ファイル.Dispose()
            End If
            If 波書込パス <> "" AndAlso File.Exists(波書込パス) Then
                File.Delete(波書込パス)
            End If
            実行中.Hide()
        End Try


    End Function


    '   賞汎用データ領域処理
    Private Function NETF_CR(ByVal FD As FPDCLASSnH30, ByVal TCD As String, ByVal HCD As String, ByVal NENDO As String) As Boolean
        ' Sets 読込Ｆ = 1 on the ﾈｯﾄﾜｰｸＦ row keyed by TCD, HCD, NENDO and DIV 'N', inserting that row
        ' when the UPDATE changes none.
        Dim EXEC1 As String = ""
        NETF_CR = False
        Try
            EXEC1 = ""
            EXEC1 &= "UPDATE ﾈｯﾄﾜｰｸＦ"
            EXEC1 &= "  SET 読込Ｆ = 1"
            ' Decimal.Parse turns the padded codes back into numbers ("02" becomes 2, "015"
            ' becomes 15); non-numeric text throws.
            EXEC1 &= " WHERE TCD = " & Decimal.Parse(TCD)
            EXEC1 &= "   AND HCD = " & Decimal.Parse(HCD)
            EXEC1 &= "   AND NENDO = '" & Replace(NENDO, "'", "''") & "'"
            EXEC1 &= "   AND DIV   = 'N'"
            ' A return of zero or less from ExecuteSql5 is taken to mean no matching row.
            If (FD.db.ExecuteSql5(EXEC1, -1) <= 0) Then

                EXEC1 = ""
                ' The new row gets 存在有無 1, an empty 圧縮ファイル, 圧縮有無 0, 読込Ｆ 1, 読込seq 0 and empty
                ' nendow/tukiw, so it carries the same 読込Ｆ flag as an updated row.
                EXEC1 &= "INSERT INTO ﾈｯﾄﾜｰｸＦ("
                EXEC1 &= " NENDO"
                EXEC1 &= ",TCD"
                EXEC1 &= ",HCD"
                EXEC1 &= ",DIV"
                EXEC1 &= ",存在有無"
                EXEC1 &= ",圧縮ファイル"
                EXEC1 &= ",圧縮有無"
                EXEC1 &= ",読込Ｆ"
                EXEC1 &= ",読込seq"
                EXEC1 &= ",nendow"
                EXEC1 &= ",tukiw"
                EXEC1 &= ") VALUES ("
                EXEC1 &= "'" & Replace(NENDO, "'", "''") & "'"
                EXEC1 &= "," & Decimal.Parse(TCD)
                EXEC1 &= "," & Decimal.Parse(HCD)
                EXEC1 &= ",'N'"
                EXEC1 &= ",1"
                EXEC1 &= ",''"
                EXEC1 &= ",0"
                EXEC1 &= ",1"
                EXEC1 &= ",0"
                EXEC1 &= ",''"
                EXEC1 &= ",''"
                EXEC1 &= ")"

                Call FD.db.ExecuteSql5(EXEC1, -1)
            End If
        Catch ex As Exception
            ' Errors are rethrown with the prefix NETF_CR and the original as inner exception, so
            ' the caller's Catch rolls back and shows the text.
            Throw New Exception("NETF_CR" & ex.Message, ex)
        End Try

        ' True is returned only when neither statement threw.
        NETF_CR = True
    End Function


End Class

End Namespace
