Imports System.IO
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports iTextSharp.text
Imports iTextSharp.text.pdf

Namespace KLTAN13
Partial Public Class FDGTMENU3
    Inherits System.Web.UI.Page

    '関数***************************************************************************
    Public Shared Function ErrorMessage_Unlha32(ByVal errCode As Long) As String
        Dim Msg As String   '戻り値の求めたエラーメッセージ

        ' The first matching Case wins, so the fixed codes 0 to 5 are tested before any code
        ' offset from ERROR_DISK_SPACE. Offsets with no Case (4, 5, 6, 12 and 16) fall through to
        ' Case Else. For example, ERROR_DISK_SPACE + 15 returns the broken-archive message.
        Select Case errCode
            Case 0
                Msg = "正常に処理が終了しました。"
            Case 1
                Msg = "'ファイルが見つかりません"
            Case 2
                Msg = "Unlha32.dllがインストールされていません"
            Case 3
                Msg = "DLLが動作中"
            Case 4
                Msg = "対応書庫ではありません"
            Case 5
                Msg = "コマンド引数が正しくない"
            Case ERROR_DISK_SPACE
                Msg = "ディスクの空き容量が足りません。"
            Case ERROR_DISK_SPACE + 1
                Msg = "読込専用の同名ファイルが存在しています。"
            Case ERROR_DISK_SPACE + 2
                Msg = "ユーザによりディレクトリ作成がキャンセルされました。"
            Case ERROR_DISK_SPACE + 3
                Msg = "特殊属性のファイルへ上書きできませんでした。"
            Case ERROR_DISK_SPACE + 7
                Msg = "ファイルのCRCが書庫の情報と異なっています。"
            Case ERROR_DISK_SPACE + 8
                Msg = "ファイルの内部的なオープンエラーです。"
            Case ERROR_DISK_SPACE + 9
                Msg = "展開先に同名のファイルが存在しています。"
            Case ERROR_DISK_SPACE + 10
                Msg = "ファイルが展開先に存在しません｡"
            Case ERROR_DISK_SPACE + 11
                Msg = "同名のファイルが展開先に既に存在しています｡"
            Case ERROR_DISK_SPACE + 13
                Msg = "ディレクトリの作成に失敗しました｡"
            Case ERROR_DISK_SPACE + 14
                Msg = "ファイルの書き込みに失敗しました。"
            Case ERROR_DISK_SPACE + 15
                Msg = "書庫が壊れています｡"
            Case ERROR_DISK_SPACE + 17
                Msg = "ヘッダのCRCが一致しません。"
            Case ERROR_DISK_SPACE + 18
                Msg = "書庫のヘッダが破損しています｡"
            Case ERROR_DISK_SPACE + 19
                Msg = "書庫のオープンに失敗しました。"
            Case ERROR_DISK_SPACE + 20
                Msg = "書庫が指定されていません。"
            Case ERROR_DISK_SPACE + 21
                Msg = "ファイルの読み込みに失敗しました。"
            Case ERROR_DISK_SPACE + 22
                Msg = "このファイルはLZH書庫ではありません。"
            Case ERROR_DISK_SPACE + 23
                Msg = "コマンドに誤りがあります。"
            Case ERROR_DISK_SPACE + 24
                Msg = "作業メモリを確保できませんでした。"
            Case ERROR_DISK_SPACE + 25
                Msg = "処理結果のバッファを確保できませんでした。"
            Case ERROR_DISK_SPACE + 26
                Msg = "UNLHA32.DLL が既に動作中です。"
            Case ERROR_DISK_SPACE + 27
                Msg = "ユーザにより、処理がキャンセルされました。"
            Case ERROR_DISK_SPACE + 28
                Msg = "HARCハンドルが不正です。"
            Case ERROR_DISK_SPACE + 29
                Msg = "書庫の検索に失敗しました。"
            Case ERROR_DISK_SPACE + 30
                Msg = "サポートされていないAPIです。"
            Case ERROR_DISK_SPACE + 31
                Msg = "日時指定に誤りがあります。"
            Case ERROR_DISK_SPACE + 32
                Msg = "作業ファイルが開けません。"
            Case ERROR_DISK_SPACE + 33
                Msg = "パス名が長すぎます。"
            Case ERROR_DISK_SPACE + 34
                Msg = "読込専用の書庫です。"
            Case ERROR_DISK_SPACE + 35
                Msg = "書庫に同じ名前のファイルが存在しています。"
            Case ERROR_DISK_SPACE + 36
                Msg = "指定された書庫ファイルが見つかりません。"
            Case ERROR_DISK_SPACE + 37
                Msg = "レスポンスファイルからの読込に失敗しました。"
            Case ERROR_DISK_SPACE + 38
                Msg = "ファイルが指定されていません｡"
            Case ERROR_DISK_SPACE + 39
                Msg = "作業用書庫へコピーできません。"
            Case ERROR_DISK_SPACE + 40
                Msg = "予期しない箇所でファイルの終わりが検知されたました｡"
            Case ERROR_DISK_SPACE + 41
                Msg = "この書庫は操作できません。"
            Case ERROR_DISK_SPACE + 42
                Msg = "作業中にディスクの空き容量がなくなりました。"
            Case ERROR_DISK_SPACE + 43
                Msg = "ファイルの共有エラーが発生しました。"
            Case ERROR_DISK_SPACE + 44
                Msg = "ファイルが見当たりません。"
            Case ERROR_DISK_SPACE + 45
                Msg = "ログファイルへの書き込みに失敗しました｡"
            Case ERROR_DISK_SPACE + 46
                Msg = "デバイス(ドライブ) にアクセスできません。"
            Case ERROR_DISK_SPACE + 47
                Msg = "ファイルの属性取得に失敗しました｡"
            Case ERROR_DISK_SPACE + 48
                Msg = "ファイルの属性変更に失敗しました。"
            Case ERROR_DISK_SPACE + 49
                Msg = "ファイルの情報取得に失敗しました。"
            Case ERROR_DISK_SPACE + 50
                Msg = "ファイル操作に失敗しました。"
            ' Offsets 50 and 51 share one message, so the code alone cannot tell these two
            ' failures apart.
            Case ERROR_DISK_SPACE + 51
                Msg = "ファイル操作に失敗しました。"
            Case ERROR_DISK_SPACE + 52
                Msg = "タイムスタンプの変換に失敗しました。"
            Case ERROR_DISK_SPACE + 53
                Msg = "タイムスタンプの取得に失敗しました。"
            Case ERROR_DISK_SPACE + 54
                Msg = "タイムスタンプの設定に失敗しました。"
            Case ERROR_DISK_SPACE + 55
                Msg = "ファイルをクローズできませんでした。"
            Case ERROR_DISK_SPACE + 56
                Msg = "ヒープメモリの解放に失敗しました。"
            Case ERROR_DISK_SPACE + 57
                Msg = "FindClose の呼び出しに失敗しました｡"
            Case ERROR_DISK_SPACE + 58
                Msg = "タイムスタンプが不正です。"
            Case ERROR_DISK_SPACE + 59
                Msg = "書庫が正常に作成できませんでした。"
            Case ERROR_DISK_SPACE + 60
                Msg = "パス名が正しく記録できませんでした。"
            Case ERROR_DISK_SPACE + 61
                Msg = "ヘッダ読み込みに失敗しました｡"
            Case ERROR_DISK_SPACE + 62
                Msg = "不正な終了情報が書庫のエンドマークとして記録されています。"
            Case ERROR_DISK_SPACE + 63
                Msg = "他の書庫に格納されている LZH書庫です。"
            Case ERROR_DISK_SPACE + 64
                Msg = "必要な終了情報が書庫のエンドマークとして記録されていません。"
            Case ERROR_DISK_SPACE + 65
                Msg = "不正なヘッダサイズです。"
            Case ERROR_DISK_SPACE + 66
                Msg = "unlha32.DLL で扱えないヘッダ形式です。"
            Case ERROR_DISK_SPACE + 67
                Msg = " 格納ファイルが壊れています。"
            Case ERROR_DISK_SPACE + 68
                Msg = "パスが基準ディレクトリやルートディレクトリを越えています。"
            Case ERROR_DISK_SPACE + 69
                Msg = "ファイルサイズが大きすぎます。"
            Case ERROR_DISK_SPACE + 70
                Msg = "この拡張子は抑止されています。"
            Case ERROR_DISK_SPACE + 71
                Msg = "パラメータの整合性がとれません。"
            Case ERROR_DISK_SPACE + 72
                Msg = "不正なヘッダが見つかりました。"
            ' Any code outside the listed ones, including negative values, gets this general
            ' message instead of an empty string.
            Case Else
                Msg = "登録されていないエラーが発生しました。"
        End Select
        Return Msg
    End Function

    ''' <summary>
    ''' Runs the setup only on the first request. Postbacks skip it, so the user's edits in the
    ''' controls are not reset to the defaults.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Mono finds a control's field in this class by a case-insensitive lookup that lower-cases
        ' the ID (Ａ→ａ) but compares only ASCII letters without case, so IDs with full-width
        ' letters never match: Mono's page gets fields of its own for them and these stay Nothing.
        月報Ａ表 = CType(FindControl("月報Ａ表"), CheckBox) : 月報Ｂ表 = CType(FindControl("月報Ｂ表"), CheckBox)
        月報Ｃ表 = CType(FindControl("月報Ｃ表"), CheckBox) : 月報Ｄ表 = CType(FindControl("月報Ｄ表"), CheckBox)
        月報Ｅ表 = CType(FindControl("月報Ｅ表"), CheckBox) : 月報Ｆ表 = CType(FindControl("月報Ｆ表"), CheckBox)
        月報Ｖ表 = CType(FindControl("月報Ｖ表"), CheckBox) : 月報Ｎ表 = CType(FindControl("月報Ｎ表"), CheckBox)
        月報Ｕ表 = CType(FindControl("月報Ｕ表"), CheckBox) : 月報Ｗ表 = CType(FindControl("月報Ｗ表"), CheckBox)
        If Not Page.IsPostBack = True Then

            '起動時処理
            If Session("Param") Is Nothing Then     'W情報がない場合はﾀｲﾑｱｳﾄとしてログイン画面へ戻す
                ' Response.Redirect with only a URL ends the response, so the lines below never
                ' run without a session. They depend on pm being set.
                Response.Redirect("../KLKYO/login.aspx?mode=timeout")
            Else
                pm = CType(Session("Param"), ClsCommon.Param_Struct)
            End If
            '起動時処理
            '世帯主別

            guserid = pm.guserid
            gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ
            gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ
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
            gopt1 = pm.gopt1

            ' ｽｳﾁ16 and ｽｳﾁ21 copy gikbn1 and gikbn2, so they always hold the same values as those
            ' two fields.
            gｽｳﾁ16 = pm.gikbn1
            gｽｳﾁ21 = pm.gikbn2


            '世帯主別
            Call MIENAI_SET_FIRST()

            ' NET読選G is used once and then removed. Only a request that finds it sets 処理 to start
            ' reading. Without it, any leftover upload files are deleted instead.
            If Not Session("NET読選G") Is Nothing Then
                Session.Remove("NET読選G")
                処理.Value = "読込処理"
            Else
                'FDGTMENU1から戻ってきた時はUPFILEは削除
                If Not Session("月FMENU1_FILE") Is Nothing Then
                    ' A session value of the wrong type makes DirectCast throw, so only
                    ' FDGTMENU3.tag_FILE arrays may be stored under this key.
                    UPFILE = DirectCast(Session("月FMENU1_FILE"), FDGTMENU3.tag_FILE())
                    If Not UPFILE Is Nothing Then
                        For I As Integer = 0 To UPFILE.Length - 1
                            Dim strPath As String = UPFILE(I).PATH & "\" & UPFILE(I).FNAME
                            ' File.Exists also returns False when the directory is gone, so a
                            ' missing file or folder is skipped instead of stopping the page load.
                            If System.IO.File.Exists(strPath) Then
                                System.IO.File.Delete(strPath)
                            End If
                        Next
                    End If
                    ' The key is removed after the deletion pass so the same files are not deleted
                    ' again on a later first load.
                    Session.Remove("月FMENU1_FILE")
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Sets the controls in a fixed order. Lookups and defaults come first, then HOUKOKU_CHK, then
    ''' the saved choices from the session, and MES_DSP comes last. A later step can override what
    ''' an earlier step set.
    ''' </summary>
    Private Sub MIENAI_SET_FIRST()
        Dim wstr As String = ""
        bodyid.Style("background-color") = "#F0F8F1"
        運用.Value = cm.Refer("運用環境", "SYSTEM", "", "")
        ﾈｯﾄ選択.Value = cm.Refer("運用環境", "NETSELECT", "", "")
        ' A value of 1 means network reporting is done.
        NETREPORT.Value = cm.Refer("運用環境", "NETREPORT", "", "")  'ﾈｯﾄﾜｰｸ報告を行う1 
        NETWORK.Value = cm.Refer("運用環境", "NETWORK", "", "")
        TNAME.ReadOnly = True
        HNAME.ReadOnly = True

        ﾈｯﾄﾜｰｸ報告.Visible = False
        ' Any value other than "1", including an empty lookup result, hides the compressed-file
        ' option.
        If NETWORK.Value <> "1" Then
            圧縮ファイル.Visible = False
        End If

        ' Only "1" shows the city upload. Every other value, including an empty one, shows the
        ' prefecture upload.
        If 運用.Value = "1" Then
            FileUp市.Visible = True
            FileUp県.Visible = False
        Else
            FileUp市.Visible = False
            FileUp県.Visible = True
        End If

        開始年月.Attributes.Add("onfocus", "this.select();")
        終了年月.Attributes.Add("onfocus", "this.select();")

        開始年月.Focus()
        ' These hidden fields carry the session values into the page, so postbacks can read them
        ' after Page_Load has skipped setup.
        userid.Value = guserid
        menu.Value = gmenu
        ｽｳﾁ16.Value = gｽｳﾁ16
        ｽｳﾁ21.Value = gｽｳﾁ21

        TCD_SV.Value = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        HCD_SV.Value = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        年度_SV.Value = gﾈﾝﾄﾞ
        opt1.Value = gopt1

        wstr = cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) + "年" + gﾈﾝｹﾞﾂ.ToString("M月")
        wstr = wstr.Substring(0, 2) + wstr.Substring(3, wstr.Length - 1 - 2).Trim
        年月.Text = cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) + "年" + gﾈﾝｹﾞﾂ.ToString("M月")
        開始年月.Text = gﾈﾝｹﾞﾂ.ToString("yyyy/MM")
        終了年月.Text = gﾈﾝｹﾞﾂ.ToString("yyyy/MM")
        ' Pads the code to two digits, for example 5 becomes "05". The master lookup on the next
        ' line uses this text, so this line must run first.
        TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
        TNAME.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
        ' HCD and HNAME are filled only when 運用 is "1". In any other mode they keep the values
        ' from the markup.
        If 運用.Value = "1" Then
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            HNAME.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text + " AND HCD = " + HCD.Text, "")
        End If

        ' SKIP_FLG stays True while the defaults and the saved choices are applied, and it is
        ' cleared before MES_DSP. Any new code that sets controls belongs between these two lines.
        SKIP_FLG = True
        ' Defaults for mode "1". Only this mode sets 出力先, choosing output 2.
        If 運用.Value = "1" Then
            圧縮ファイル.Checked = True
            ﾈｯﾄﾜｰｸ報告.Checked = False
            入出1.Checked = True
            入出2.Checked = False
            出力先1.Checked = False
            出力先2.Checked = True
            保険者1.Checked = True
            保険者2.Checked = False
            様式1.Checked = True
            様式2.Checked = False

            月報Ａ表.Checked = True
            月報Ｂ表.Checked = True
            月報Ｃ表.Checked = True
            月報Ｄ表.Checked = False
            月報Ｅ表.Checked = True
            月報Ｆ表.Checked = True
            月報Ｖ表.Checked = True
            月報Ｎ表.Checked = True
            月報Ｕ表.Checked = True
            月報Ｗ表.Checked = True

            状況1.Checked = False
            状況2.Checked = True
        End If
        ' Defaults for modes "2" and "3". These modes leave 出力先 unchanged and re-enable 圧縮ファイル.
        ' Any other value gets no defaults at all. Table Ｄ starts unchecked in every mode.
        If 運用.Value = "2" Or 運用.Value = "3" Then
            圧縮ファイル.Checked = True
            圧縮ファイル.Enabled = True
            ﾈｯﾄﾜｰｸ報告.Checked = False
            入出1.Checked = False
            入出2.Checked = True
            保険者1.Checked = False
            保険者2.Checked = True
            様式1.Checked = True
            様式2.Checked = False

            月報Ａ表.Checked = True
            月報Ｂ表.Checked = True
            月報Ｃ表.Checked = True
            月報Ｄ表.Checked = False
            月報Ｅ表.Checked = True
            月報Ｆ表.Checked = True
            月報Ｖ表.Checked = True
            月報Ｎ表.Checked = True
            月報Ｕ表.Checked = True
            月報Ｗ表.Checked = True

            状況1.Checked = False
            状況2.Checked = True
        End If
        Call HOUKOKU_CHK()
        ' Choices saved earlier in this session are loaded after the defaults, so they take
        ' priority over them.
        If Not Session("FDGTMENU3") Is Nothing Then
            Call MIENAI_LOAD()
        End If

        SKIP_FLG = False
        Call MES_DSP()
    End Sub
    ''' <summary>
    ''' Stores the current screen choices in the session under "FDGTMENU3". MIENAI_SET_FIRST reads
    ''' them back on the next first load.
    ''' </summary>
    Private Sub MIENAI_SAVE()

        Dim prm As New Param_Struct
        prm.pUserId = userid.Value
        prm.p年月 = 年月.Text
        prm.pTCD = TCD.Text
        prm.pTNAME = TNAME.Text
        prm.pHCD = HCD.Text
        prm.pHNAME = HNAME.Text
        prm.p圧縮ファイル = 圧縮ファイル.Checked
        prm.pﾈｯﾄﾜｰｸ報告 = ﾈｯﾄﾜｰｸ報告.Checked
        prm.p処理1 = 処理1.Text
        prm.p開始年月 = 開始年月.Text
        prm.p終了年月 = 終了年月.Text
        prm.p入出1 = 入出1.Checked
        prm.p入出2 = 入出2.Checked
        prm.p保険者1 = 保険者1.Checked
        prm.p保険者2 = 保険者2.Checked
        prm.p様式1 = 様式1.Checked
        prm.p様式2 = 様式2.Checked

        prm.p月報Ａ表 = 月報Ａ表.Checked
        prm.p月報Ｂ表 = 月報Ｂ表.Checked
        prm.p月報Ｃ表 = 月報Ｃ表.Checked
        prm.p月報Ｄ表 = 月報Ｄ表.Checked
        prm.p月報Ｅ表 = 月報Ｅ表.Checked
        prm.p月報Ｆ表 = 月報Ｆ表.Checked
        prm.p月報Ｖ表 = 月報Ｖ表.Checked
        prm.p月報Ｎ表 = 月報Ｎ表.Checked
        prm.p月報Ｕ表 = 月報Ｕ表.Checked
        prm.p月報Ｗ表 = 月報Ｗ表.Checked

        prm.p状況1 = 状況1.Checked
        prm.p状況2 = 状況2.Checked
        prm.pNETREPORT = NETREPORT.Value
        prm.pNETWORK = NETWORK.Value
        prm.p出力先1 = 出力先1.Checked
        prm.p出力先2 = 出力先2.Checked
        ' The saved codes from the session are stored next to TCD and HCD as shown on screen, so
        ' both can be compared later.
        prm.pTCD_SV = TCD_SV.Value
        prm.pHCD_SV = HCD_SV.Value
        ' Replaces any choices saved earlier, so the key holds only the latest state.
        If Not Session("FDGTMENU3") Is Nothing Then
            Session.Remove("FDGTMENU3")
        End If
        Session.Add("FDGTMENU3", prm)

    End Sub

    '''<summary>
    '''Panel2 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents Panel2 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Panel3 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents Panel3 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Label2 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Panel4 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents Panel4 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''確認MES21 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 確認MES21 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''確認MES22 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 確認MES22 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Button1 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents Button1 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Button2 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents Button2 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Button3 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents Button3 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Button4 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents Button4 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''userid コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents userid As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''menu コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents menu As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''ｽｳﾁ16 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents ｽｳﾁ16 As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''ｽｳﾁ21 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents ｽｳﾁ21 As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''opt1 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents opt1 As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''運用 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 運用 As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''ﾈｯﾄ選択 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents ﾈｯﾄ選択 As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''NETWORK コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents NETWORK As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''NETREPORT コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents NETREPORT As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''処理 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 処理 As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''YES処理 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents YES処理 As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''NO処理 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents NO処理 As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''確認番号 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 確認番号 As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''DWNAME コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents DWNAME As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''DWPATH コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents DWPATH As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''ﾌﾛｯﾋﾟｨF コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents ﾌﾛｯﾋﾟｨF As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''特ﾁｪｯｸF コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 特ﾁｪｯｸF As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''TCD_SV コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents TCD_SV As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''HCD_SV コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents HCD_SV As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''年度_SV コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 年度_SV As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''MSG_STR コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents MSG_STR As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''MSG_KBN コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents MSG_KBN As Global.System.Web.UI.WebControls.HiddenField

End Class

End Namespace
