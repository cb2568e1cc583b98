' Code-behind for a report menu page that, on its first load, checks for a login parameter in the
' session, copies its values into page fields, builds the form from environment settings and
' deletes files left over from an earlier upload. MIENAI_SET_FIRST fills labels and hidden fields
' and picks default checkbox states from the 運用 setting. When a saved form exists under the
' session key NFDMENU4, it lets MIENAI_LOAD restore that form. MIENAI_SAVE writes that same key,
' so form state round-trips through the session. ErrorMessage_Unlha32 is a stateless lookup from
' an archive library return code to a Japanese message.
Imports System.IO
Imports My.Resources.Resource

Imports System.Web.UI.WebControls
Imports KLTAN13.ClsCommon

Namespace KLTAN13
Partial Public Class FDNTMENU4
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Maps a return code to a fixed Japanese message. Codes 0 to 5 match exactly, and larger codes
    ''' are matched as offsets from ERROR_DISK_SPACE, so the table follows whatever value that
    ''' constant has. Offsets that are not listed (4, 5, 6, 12 and 16) and any other number fall to
    ''' Case Else, which gives the unregistered-error message. Example: ERROR_DISK_SPACE + 15
    ''' returns the message saying the archive is corrupt.
    ''' </summary>
    Public Shared Function ErrorMessage_Unlha32(ByVal errCode As Long) As String

        Dim p_msg As String

        Select Case errCode
            Case 0
                p_msg = "正常に処理が終了しました。"
            Case 1
                p_msg = "'ファイルが見つかりません"
            Case 2
                p_msg = "Unlha32.dllがインストールされていません"
            Case 3
                p_msg = "DLLが動作中"
            Case 4
                p_msg = "対応書庫ではありません"
            Case 5
                p_msg = "コマンド引数が正しくない"
            ' Select Case takes the first case that matches, from top to bottom, so the small
            ' fixed codes above are tested before any offset case.
            Case ERROR_DISK_SPACE
                p_msg = "ディスクの空き容量が足りません。"
            Case ERROR_DISK_SPACE + 1
                p_msg = "読込専用の同名ファイルが存在しています。"
            Case ERROR_DISK_SPACE + 2
                p_msg = "ユーザによりディレクトリ作成がキャンセルされました。"
            Case ERROR_DISK_SPACE + 3
                p_msg = "特殊属性のファイルへ上書きできませんでした。"
            Case ERROR_DISK_SPACE + 7
                p_msg = "ファイルのCRCが書庫の情報と異なっています。"
            Case ERROR_DISK_SPACE + 8
                p_msg = "ファイルの内部的なオープンエラーです。"
            Case ERROR_DISK_SPACE + 9
                p_msg = "展開先に同名のファイルが存在しています。"
            Case ERROR_DISK_SPACE + 10
                p_msg = "ファイルが展開先に存在しません｡"
            Case ERROR_DISK_SPACE + 11
                p_msg = "同名のファイルが展開先に既に存在しています｡"
            Case ERROR_DISK_SPACE + 13
                p_msg = "ディレクトリの作成に失敗しました｡"
            Case ERROR_DISK_SPACE + 14
                p_msg = "ファイルの書き込みに失敗しました。"
            Case ERROR_DISK_SPACE + 15
                p_msg = "書庫が壊れています｡"
            Case ERROR_DISK_SPACE + 17
                p_msg = "ヘッダのCRCが一致しません。"
            Case ERROR_DISK_SPACE + 18
                p_msg = "書庫のヘッダが破損しています｡"
            Case ERROR_DISK_SPACE + 19
                p_msg = "書庫のオープンに失敗しました。"
            Case ERROR_DISK_SPACE + 20
                p_msg = "書庫が指定されていません。"
            Case ERROR_DISK_SPACE + 21
                p_msg = "ファイルの読み込みに失敗しました。"
            Case ERROR_DISK_SPACE + 22
                p_msg = "このファイルはLZH書庫ではありません。"
            Case ERROR_DISK_SPACE + 23
                p_msg = "コマンドに誤りがあります。"
            Case ERROR_DISK_SPACE + 24
                p_msg = "作業メモリを確保できませんでした。"
            Case ERROR_DISK_SPACE + 25
                p_msg = "処理結果のバッファを確保できませんでした。"
            Case ERROR_DISK_SPACE + 26
                p_msg = "UNLHA32.DLL が既に動作中です。"
            Case ERROR_DISK_SPACE + 27
                p_msg = "ユーザにより、処理がキャンセルされました。"
            Case ERROR_DISK_SPACE + 28
                p_msg = "HARCハンドルが不正です。"
            Case ERROR_DISK_SPACE + 29
                p_msg = "書庫の検索に失敗しました。"
            Case ERROR_DISK_SPACE + 30
                p_msg = "サポートされていないAPIです。"
            Case ERROR_DISK_SPACE + 31
                p_msg = "日時指定に誤りがあります。"
            Case ERROR_DISK_SPACE + 32
                p_msg = "作業ファイルが開けません。"
            Case ERROR_DISK_SPACE + 33
                p_msg = "パス名が長すぎます。"
            Case ERROR_DISK_SPACE + 34
                p_msg = "読込専用の書庫です。"
            Case ERROR_DISK_SPACE + 35
                p_msg = "書庫に同じ名前のファイルが存在しています。"
            Case ERROR_DISK_SPACE + 36
                p_msg = "指定された書庫ファイルが見つかりません。"
            Case ERROR_DISK_SPACE + 37
                p_msg = "レスポンスファイルからの読込に失敗しました。"
            Case ERROR_DISK_SPACE + 38
                p_msg = "ファイルが指定されていません｡"
            Case ERROR_DISK_SPACE + 39
                p_msg = "作業用書庫へコピーできません。"
            Case ERROR_DISK_SPACE + 40
                p_msg = "予期しない箇所でファイルの終わりが検知されたました｡"
            Case ERROR_DISK_SPACE + 41
                p_msg = "この書庫は操作できません。"
            Case ERROR_DISK_SPACE + 42
                p_msg = "作業中にディスクの空き容量がなくなりました。"
            Case ERROR_DISK_SPACE + 43
                p_msg = "ファイルの共有エラーが発生しました。"
            Case ERROR_DISK_SPACE + 44
                p_msg = "ファイルが見当たりません。"
            Case ERROR_DISK_SPACE + 45
                p_msg = "ログファイルへの書き込みに失敗しました｡"
            Case ERROR_DISK_SPACE + 46
                p_msg = "デバイス(ドライブ) にアクセスできません。"
            Case ERROR_DISK_SPACE + 47
                p_msg = "ファイルの属性取得に失敗しました｡"
            Case ERROR_DISK_SPACE + 48
                p_msg = "ファイルの属性変更に失敗しました。"
            Case ERROR_DISK_SPACE + 49
                p_msg = "ファイルの情報取得に失敗しました。"
            Case ERROR_DISK_SPACE + 50
                p_msg = "ファイル操作に失敗しました。"
            Case ERROR_DISK_SPACE + 51
                p_msg = "ファイル操作に失敗しました。"
            Case ERROR_DISK_SPACE + 52
                p_msg = "タイムスタンプの変換に失敗しました。"
            Case ERROR_DISK_SPACE + 53
                p_msg = "タイムスタンプの取得に失敗しました。"
            Case ERROR_DISK_SPACE + 54
                p_msg = "タイムスタンプの設定に失敗しました。"
            Case ERROR_DISK_SPACE + 55
                p_msg = "ファイルをクローズできませんでした。"
            Case ERROR_DISK_SPACE + 56
                p_msg = "ヒープメモリの解放に失敗しました。"
            Case ERROR_DISK_SPACE + 57
                p_msg = "FindClose の呼び出しに失敗しました｡"
            Case ERROR_DISK_SPACE + 58
                p_msg = "タイムスタンプが不正です。"
            Case ERROR_DISK_SPACE + 59
                p_msg = "書庫が正常に作成できませんでした。"
            Case ERROR_DISK_SPACE + 60
                p_msg = "パス名が正しく記録できませんでした。"
            Case ERROR_DISK_SPACE + 61
                p_msg = "ヘッダ読み込みに失敗しました｡"
            Case ERROR_DISK_SPACE + 62
                p_msg = "不正な終了情報が書庫のエンドマークとして記録されています。"
            Case ERROR_DISK_SPACE + 63
                p_msg = "他の書庫に格納されている LZH書庫です。"
            Case ERROR_DISK_SPACE + 64
                p_msg = "必要な終了情報が書庫のエンドマークとして記録されていません。"
            Case ERROR_DISK_SPACE + 65
                p_msg = "不正なヘッダサイズです。"
            Case ERROR_DISK_SPACE + 66
                p_msg = "unlha32.DLL で扱えないヘッダ形式です。"
            Case ERROR_DISK_SPACE + 67
                p_msg = " 格納ファイルが壊れています。"
            Case ERROR_DISK_SPACE + 68
                p_msg = "パスが基準ディレクトリやルートディレクトリを越えています。"
            Case ERROR_DISK_SPACE + 69
                p_msg = "ファイルサイズが大きすぎます。"
            Case ERROR_DISK_SPACE + 70
                p_msg = "この拡張子は抑止されています。"
            Case ERROR_DISK_SPACE + 71
                p_msg = "パラメータの整合性がとれません。"
            Case ERROR_DISK_SPACE + 72
                p_msg = "不正なヘッダが見つかりました。"
            Case Else
                p_msg = "登録されていないエラーが発生しました。"
        End Select

        ' Every branch, including Case Else, assigns p_msg, so the function never returns Nothing.
        Return p_msg
    End Function

    ''' <summary>
    ''' Does its work only when the request is not a postback. A postback runs the control lookups
    ''' at the top and then nothing else here.
    ''' </summary>
    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Mono finds a control's field in this class by a case-insensitive lookup that lower-cases
        ' the ID (Ａ→ａ) but compares only ASCII letters without case, so IDs with full-width
        ' letters never match: Mono's page gets fields of its own for them and these stay Nothing.
        年報Ａ表 = CType(FindControl("年報Ａ表"), CheckBox) : 年報Ｂ１表 = CType(FindControl("年報Ｂ１表"), CheckBox) : 年報Ｂ２表 = CType(FindControl("年報Ｂ２表"), CheckBox)
        年報Ｂ３表 = CType(FindControl("年報Ｂ３表"), CheckBox) : 年報Ｂ４表 = CType(FindControl("年報Ｂ４表"), CheckBox) : 年報Ｃ表 = CType(FindControl("年報Ｃ表"), CheckBox)
        年報Ｅ１表 = CType(FindControl("年報Ｅ１表"), CheckBox) : 年報Ｅ２表 = CType(FindControl("年報Ｅ２表"), CheckBox) : 年報Ｅ３表 = CType(FindControl("年報Ｅ３表"), CheckBox)
        年報Ｆ表 = CType(FindControl("年報Ｆ表"), CheckBox) : 年報Ｖ表 = CType(FindControl("年報Ｖ表"), CheckBox) : 年報Ｎ表 = CType(FindControl("年報Ｎ表"), CheckBox)
        年報Ｕ表 = CType(FindControl("年報Ｕ表"), CheckBox) : 年報Ｗ表 = CType(FindControl("年報Ｗ表"), CheckBox) : 年報Ｍ表 = CType(FindControl("年報Ｍ表"), CheckBox)
        If IsPostBack = False Then
            If Session("Param") Is Nothing Then
                ' Without a session parameter the user is sent to the login page in timeout mode.
                ' Redirect with one argument ends the response, so the copies below are not
                ' reached.
                Response.Redirect("../KLKYO/login.aspx?mode=timeout")
            Else
                ' Fills the class-level pm. MIENAI_SAVE declares its own local pm of the same
                ' type, so saving does not change this one.
                pm = CType(Session("Param"), ClsCommon.Param_Struct)
            End If

            guserid = pm.guserid
            gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ
            gdiv = pm.gdiv
            gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ

            gmenu = pm.gmenu
            gikbn1 = pm.gikbn1
            gikbn2 = pm.gikbn2
            gikbn3 = pm.gikbn3
            gskbn1 = pm.gskbn1
            gskbn2 = pm.gskbn2
            gskbn3 = pm.gskbn3

            ' ｽｳﾁ16 and ｽｳﾁ18 take the same values as gikbn1 and gikbn2. MIENAI_SET_FIRST later
            ' pushes them to hidden fields of the same names.
            gｽｳﾁ16 = pm.gikbn1
            gｽｳﾁ18 = pm.gikbn2
            '初期処理
            MIENAI_SET_FIRST()
            ' The NET読選 marker is consumed once: it is removed here and turned into the 処理 hidden
            ' value 読込処理. Only when the marker is absent are earlier upload files cleaned up.
            If Session("NET読選") IsNot Nothing Then
                Session.Remove("NET読選")
                処理.Value = "読込処理"
            Else
                If Session("年FMENU1_FILE") IsNot Nothing Then

                    ' The session holds an array of tag_FILE entries, and each entry's PATH and
                    ' FNAME together name one uploaded file.
                    UPFILE = CType(Session("年FMENU1_FILE"), tag_FILE())
                    If UPFILE IsNot Nothing Then
                        For i As Integer = 0 To UPFILE.Length - 1

                            ' The full path is PATH, a backslash, then FNAME. For example, PATH up
                            ' and FNAME a.lzh give up\a.lzh. Only files still present are deleted.
                            If IO.File.Exists(UPFILE(i).PATH & "\" & UPFILE(i).FNAME) Then
                                IO.File.Delete(UPFILE(i).PATH & "\" & UPFILE(i).FNAME)

                            End If
                        Next
                    End If
                    ' Removing the key stops a later first load from running the deletion again.
                    Session.Remove("年FMENU1_FILE")
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds the first view of the form. Environment values are read first because visibility and
    ''' defaults depend on them. SKIP_FLG stays True while defaults, HOUKOKU_CHK and a possible
    ''' MIENAI_LOAD change the controls, and it is cleared just before MES_DSP.
    ''' </summary>
    Private Sub MIENAI_SET_FIRST()
        bodyid.Style("background-color") = "#F0F8F1"
        運用.Value = cm.Refer("運用環境", "SYSTEM", "", "")
        ﾈｯﾄ選択.Value = cm.Refer("運用環境", "NETSELECT", "", "")

        'ネットワークから報告する　value=1  しない value=""
        NETREPORT.Value = cm.Refer("運用環境", "NETREPORT", "", "")

        'ネットワーク 報告　URL value=1  
        NETWORK.Value = cm.Refer("運用環境", "NETWORK", "", "")


        ' The names are looked up from the codes below, so the name boxes are read-only.
        TNAME.ReadOnly = True
        HNAME.ReadOnly = True
        ﾈｯﾄﾜｰｸ報告.Visible = False

        ' The compressed-file option is shown only when NETWORK is exactly "1"; an empty or any
        ' other value hides it.
        If NETWORK.Value <> "1" Then 圧縮ファイル.Visible = False

        ' 運用 "1" shows the city upload control, and every other value, including empty, shows the
        ' prefecture one.
        If 運用.Value = "1" Then
            FileUp市.Visible = True
            FileUp県.Visible = False
        Else                    '運用環境　2 3
            FileUp市.Visible = False
            FileUp県.Visible = True
        End If

        開始年度.Attributes.Add("onfocus", "this.select();")
        終了年度.Attributes.Add("onfocus", "this.select();")
        開始年度.Focus()

        ' Copies the session values into hidden fields so they travel with the page on postback.
        userid.Value = guserid
        menu.Value = gmenu
        ｽｳﾁ16.Value = gｽｳﾁ16
        ｽｳﾁ18.Value = gｽｳﾁ18

        ' The _SV hidden fields keep the raw, unpadded numbers while TCD and HCD show padded text.
        ' For example, 7 is kept as "7" but shown as "007" in HCD.
        TCD_SV.Value = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        HCD_SV.Value = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ

        年度.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度"

        開始年度.Text = gﾈﾝﾄﾞ.ToString("yyyy")
        終了年度.Text = gﾈﾝﾄﾞ.ToString("yyyy")
        ' Pads to two digits, so 5 becomes "05", and the padded text goes into the lookup
        ' condition, giving TCD = 05.
        TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
        TNAME.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
        ' The insurer code and name are filled only for 運用 "1"; otherwise HCD and HNAME keep their
        ' markup values.
        If 運用.Value = "1" Then
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            HNAME.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text & " AND HCD = " & HCD.Text, "")
        End If

        'パラメータチェックスキップ　TRUE  MES-DSPでスキップを解除　FALSE
        SKIP_FLG = True
        ' Defaults for 運用 "1": compressed output on, 入出1 and 保険者1 selected, and every annual table
        ' ticked.
        If 運用.Value = "1" Then

            圧縮ファイル.Checked = True
            ﾈｯﾄﾜｰｸ報告.Checked = False

            出力先1.Checked = False       'ｻｰﾊﾞｰ
            出力先2.Checked = True       '仮想
            入出1.Checked = True
            入出2.Checked = False

            保険者1.Checked = True
            保険者2.Checked = False

            様式1.Checked = True
            様式2.Checked = False

            年報Ａ表.Checked = True
            年報Ｂ１表.Checked = True
            年報Ｂ２表.Checked = True
            年報Ｂ３表.Checked = True
            年報Ｂ４表.Checked = True
            年報Ｃ表.Checked = True
            年報Ｅ１表.Checked = True
            年報Ｅ２表.Checked = True
            年報Ｅ３表.Checked = True
            年報Ｆ表.Checked = True

            年報Ｖ表.Checked = True
            年報Ｎ表.Checked = True
            年報Ｕ表.Checked = True
            年報Ｗ表.Checked = True
            年報Ｍ表.Checked = True

        End If
        ' Defaults for 運用 "2" or "3" differ by selecting 入出2 and 保険者2 and by locking the
        ' compressed option on. With any other 運用 value neither block runs, and the controls keep
        ' their markup state.
        If 運用.Value = "2" Or 運用.Value = "3" Then

            圧縮ファイル.Checked = True
            圧縮ファイル.Enabled = False
            ﾈｯﾄﾜｰｸ報告.Checked = False

            出力先1.Checked = False       'ｻｰﾊﾞｰ
            出力先2.Checked = True       '仮想
            入出1.Checked = False
            入出2.Checked = True

            保険者1.Checked = False       'サーバー
            保険者2.Checked = True       '仮想

            様式1.Checked = True
            様式2.Checked = False

            年報Ａ表.Checked = True
            年報Ｂ１表.Checked = True
            年報Ｂ２表.Checked = True
            年報Ｂ３表.Checked = True
            年報Ｂ４表.Checked = True
            年報Ｃ表.Checked = True
            年報Ｅ１表.Checked = True
            年報Ｅ２表.Checked = True
            年報Ｅ３表.Checked = True
            年報Ｆ表.Checked = True

            年報Ｖ表.Checked = True
            年報Ｎ表.Checked = True
            年報Ｕ表.Checked = True
            年報Ｗ表.Checked = True
            年報Ｍ表.Checked = True

        End If

        ' HOUKOKU_CHK runs after the defaults are set and before any saved state is restored.
        HOUKOKU_CHK()


        ' A form saved by MIENAI_SAVE overrides the defaults just set, because it is applied last.
        If Session("NFDMENU4") IsNot Nothing Then
            MIENAI_LOAD()
        End If

        SKIP_FLG = False

        MES_DSP()
    End Sub
    ''' <summary>
    ''' Captures the current form into a new Param_Struct and stores it under NFDMENU4, replacing
    ''' any earlier entry. MIENAI_SET_FIRST hands that key to MIENAI_LOAD on the next first load.
    ''' </summary>
    Private Sub MIENAI_SAVE()
        Dim pm As New Param_Struct
        pm.pUserId = userid.Value
        pm.p年度 = 年度.Text
        pm.pTCD = TCD.Text
        pm.pTNAME = TNAME.Text
        ' The insurer code comes from HCD_SV, the unpadded number, not from the HCD text box.
        pm.pHCD = HCD_SV.Value
        pm.pHNAME = HNAME.Text

        pm.p圧縮ファイル = 圧縮ファイル.Checked
        pm.pﾈｯﾄﾜｰｸ報告 = ﾈｯﾄﾜｰｸ報告.Checked
        ' Stores the text of 処理1 along with the checkbox states, so a restore can show the same
        ' processing label.
        pm.p処理1 = 処理1.Text

        pm.p開始年度 = 開始年度.Text
        pm.p終了年度 = 終了年度.Text

        pm.p入出1 = 入出1.Checked
        pm.p入出2 = 入出2.Checked
        pm.p保険者1 = 保険者1.Checked
        pm.p保険者2 = 保険者2.Checked
        pm.p様式1 = 様式1.Checked
        pm.p様式2 = 様式2.Checked

        pm.p年報Ａ表 = 年報Ａ表.Checked
        pm.p年報Ｂ１表 = 年報Ｂ１表.Checked
        pm.p年報Ｂ２表 = 年報Ｂ２表.Checked
        pm.p年報Ｂ３表 = 年報Ｂ３表.Checked
        pm.p年報Ｂ４表 = 年報Ｂ４表.Checked
        pm.p年報Ｃ表 = 年報Ｃ表.Checked
        pm.p年報Ｅ１表 = 年報Ｅ１表.Checked
        pm.p年報Ｅ２表 = 年報Ｅ２表.Checked
        pm.p年報Ｅ３表 = 年報Ｅ３表.Checked
        pm.p年報Ｆ表 = 年報Ｆ表.Checked
        pm.p年報Ｖ表 = 年報Ｖ表.Checked
        pm.p年報Ｎ表 = 年報Ｎ表.Checked
        pm.p年報Ｕ表 = 年報Ｕ表.Checked
        pm.p年報Ｗ表 = 年報Ｗ表.Checked
        pm.p年報Ｍ表 = 年報Ｍ表.Checked
        pm.pNETREPORT = NETREPORT.Value
        pm.pNETWORK = NETWORK.Value
        pm.p出力先1 = 出力先1.Checked
        pm.p出力先2 = 出力先2.Checked

        ' Drops the old entry so that only this capture remains under the key.
        If Session("NFDMENU4") IsNot Nothing Then
            Session.Remove("NFDMENU4")
        End If
        Session.Add("NFDMENU4", pm)
    End Sub
End Class
End Namespace
