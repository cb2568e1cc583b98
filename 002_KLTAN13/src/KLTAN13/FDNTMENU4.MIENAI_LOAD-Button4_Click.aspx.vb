Imports System.IO
Imports System.Configuration
Imports System.Data.SqlClient

Namespace KLTAN13
Partial Public Class FDNTMENU4
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Restores every control on the page from the Param_Struct kept under the session key
    ''' "NFDMENU4" and then drops that key, so the saved state is applied once only. The hidden
    ''' fields TCD_SV and HCD_SV get the raw codes, and later recalculations in HOUKOKU_CHK rebuild
    ''' the visible codes from them.
    ''' </summary>
    Private Sub MIENAI_LOAD()
        Dim LOAD_DATA As New Param_Struct
        'セッションデータ取得
        LOAD_DATA = Session.Item("NFDMENU4")

        ''ユーザーID'''''''''''''''''''
        userid.Value = LOAD_DATA.pUserId
        ''処理年度'''''''''''''''''''''
        年度.Text = LOAD_DATA.p年度
        ''ユーザーTCD'''''''''''''''''
        TCD.Text = LOAD_DATA.pTCD
        ''ユーザーTNAME'''''''''''''''
        TNAME.Text = LOAD_DATA.pTNAME
        ''ユーザーHCD'''''''''''''''''
        If 入出1.Checked = True Then
            ' Integer.Parse followed by the "000" format pads the code to three digits, so "7"
            ' becomes "007" and "12" becomes "012". Text that is not an integer makes
            ' Integer.Parse throw. The branch reads 入出1 and 入出2 as they stand at this moment,
            ' before the same method copies their saved values in further down. If neither button
            ' is checked, HCD.Text keeps its previous value.
            HCD.Text = Integer.Parse(LOAD_DATA.pHCD).ToString("000")
        ElseIf 入出2.Checked = True Then
            HCD.Text = String.Empty
        End If
        ''ユーザーHNAME'''''''''''''''
        HNAME.Text = LOAD_DATA.pHNAME
        ''圧縮ファイルチェック'''''''''
        圧縮ファイル.Checked = LOAD_DATA.p圧縮ファイル
        ''ﾈｯﾄﾜｰｸ報告チェック'''''''''
        ﾈｯﾄﾜｰｸ報告.Checked = LOAD_DATA.pﾈｯﾄﾜｰｸ報告
        ''処理状況'''''''''''''
        処理1.Text = LOAD_DATA.p処理1
        ''開始年度'''''''''''''''''''''
        開始年度.Text = LOAD_DATA.p開始年度
        ''終了年度'''''''''''''''''''''
        終了年度.Text = LOAD_DATA.p終了年度
        ''入出'''''''''''''''''''''''''
        入出1.Checked = LOAD_DATA.p入出1
        入出2.Checked = LOAD_DATA.p入出2
        ''保険者'''''''''''''''''''''''
        保険者1.Checked = LOAD_DATA.p保険者1
        保険者2.Checked = LOAD_DATA.p保険者2
        ''様式'''''''''''''''''''''''''
        様式1.Checked = LOAD_DATA.p様式1
        様式2.Checked = LOAD_DATA.p様式2
        ''事業年報'''''''''''''''''''''
        年報Ａ表.Checked = LOAD_DATA.p年報Ａ表
        年報Ｂ１表.Checked = LOAD_DATA.p年報Ｂ１表
        年報Ｂ２表.Checked = LOAD_DATA.p年報Ｂ２表
        年報Ｂ３表.Checked = LOAD_DATA.p年報Ｂ３表
        年報Ｂ４表.Checked = LOAD_DATA.p年報Ｂ４表
        年報Ｃ表.Checked = LOAD_DATA.p年報Ｃ表
        年報Ｅ１表.Checked = LOAD_DATA.p年報Ｅ１表
        年報Ｅ２表.Checked = LOAD_DATA.p年報Ｅ２表
        年報Ｅ３表.Checked = LOAD_DATA.p年報Ｅ３表
        年報Ｆ表.Checked = LOAD_DATA.p年報Ｆ表
        年報Ｖ表.Checked = LOAD_DATA.p年報Ｖ表
        年報Ｎ表.Checked = LOAD_DATA.p年報Ｎ表
        年報Ｕ表.Checked = LOAD_DATA.p年報Ｕ表
        年報Ｗ表.Checked = LOAD_DATA.p年報Ｗ表
        年報Ｍ表.Checked = LOAD_DATA.p年報Ｍ表
        '' NETREPORTの取得
        NETREPORT.Value = LOAD_DATA.pNETREPORT
        '' NETWORKの取得
        NETWORK.Value = LOAD_DATA.pNETWORK
        ' Raw, unformatted copies of the codes. HOUKOKU_CHK reads these through Val, so the
        ' visible HCD can be blanked and later restored without losing the value.
        TCD_SV.Value = LOAD_DATA.pTCD
        HCD_SV.Value = LOAD_DATA.pHCD
        ''出力先一時フォルダ出力
        出力先1.Checked = LOAD_DATA.p出力先1
        ''出力先ダウンロード出力
        出力先2.Checked = LOAD_DATA.p出力先2

        ' The entry is removed after use, so a later load cannot reapply stale settings.
        If Session.Item("NFDMENU4") IsNot Nothing Then
            Session.Remove("NFDMENU4")
        End If

    End Sub

    '該当年報数カウント処理
    Private Function YOUSIKI_SU() As Integer
        ' Each counter is 0 or 1 depending on one checkbox, and the function returns their sum.
        ' Fifteen checkboxes feed the counters, so the result ranges from 0 to 15. MES_DSP
        ' compares this result against 6 and 4.
        Dim A_CNT As Integer = 0
        Dim B_CNT1 As Integer = 0
        Dim B_CNT2 As Integer = 0
        Dim B_CNT3 As Integer = 0
        Dim B_CNT4 As Integer = 0
        Dim C_CNT As Integer = 0
        Dim D_CNT As Integer = 0
        Dim E_CNT1 As Integer = 0
        Dim E_CNT2 As Integer = 0
        Dim E_CNT3 As Integer = 0
        Dim F_CNT As Integer = 0
        Dim G_CNT As Integer = 0
        Dim V_CNT As Integer = 0
        Dim N_CNT As Integer = 0
        Dim U_CNT As Integer = 0
        Dim W_CNT As Integer = 0
        Dim M_CNT As Integer = 0

        'A表
        If 年報Ａ表.Checked = True Then
            A_CNT = 1
        End If

        'B表
        If 年報Ｂ１表.Checked = True Then
            B_CNT1 = 1
        End If
        If 年報Ｂ２表.Checked = True Then
            B_CNT2 = 1
        End If
        If 年報Ｂ３表.Checked = True Then
            B_CNT3 = 1
        End If
        If 年報Ｂ４表.Checked = True Then
            B_CNT4 = 1
        End If

        'Ｃ表
        If 年報Ｃ表.Checked = True Then
            C_CNT = 1
        End If

        'Ｅ１表
        If 年報Ｅ１表.Checked = True Then
            E_CNT1 = 1
        End If

        'Ｅ２表
        If 年報Ｅ２表.Checked = True Then
            E_CNT2 = 1
        End If

        'Ｅ３表
        If 年報Ｅ３表.Checked = True Then
            E_CNT3 = 1
        End If

        'Ｆ表
        If 年報Ｆ表.Checked = True Then
            F_CNT = 1
        End If

        'Ｖ表
        If 年報Ｖ表.Checked = True Then
            V_CNT = 1
        End If

        'Ｎ表
        If 年報Ｎ表.Checked = True Then
            N_CNT = 1
        End If

        'Ｕ表
        If 年報Ｕ表.Checked = True Then
            U_CNT = 1
        End If

        'Ｗ表
        If 年報Ｗ表.Checked = True Then
            W_CNT = 1
        End If

        'Ｍ表
        If 年報Ｍ表.Checked = True Then
            M_CNT = 1
        End If

        '◎年報総数の取得 
        YOUSIKI_SU = A_CNT + B_CNT1 + B_CNT2 + B_CNT3 + B_CNT4 + C_CNT + D_CNT _
                     + E_CNT1 + E_CNT2 + E_CNT3 + F_CNT + G_CNT + V_CNT + N_CNT _
                     + U_CNT + W_CNT + M_CNT

    End Function

    ''' <summary>
    ''' Builds one candidate text per case into MES用2 to MES用8, then writes the first non-empty one,
    ''' in that order, into 処理1. If no case produced a text, 処理1 is cleared. The method reads 運用,
    ''' 入出, 保険者, the years, HCD and the ledger count, so callers run it after HOUKOKU_CHK has
    ''' settled those controls.
    ''' </summary>
    Private Sub MES_DSP()
        Dim MES用1 As String = ""
        Dim MES用2 As String = ""
        Dim MES用3 As String = ""
        Dim MES用4 As String = ""
        Dim MES用5 As String = ""
        Dim MES用6 As String = ""
        Dim MES用7 As String = ""
        Dim MES用8 As String = ""
        Dim CNT As Integer = 0

        '該当年報数取得
        CNT = YOUSIKI_SU()

        ' 運用 is a hidden field whose branches below recognise the values "1", "2" and "3".
        MES用1 = 運用.Value

        '１．読込・写し込みなし
        If MES用1 = "1" And 入出1.Checked = True Then
            ' The prefecture-submission text needs a single year, a specific insurer and a
            ' matching ledger count. Val("005") is 5, which lies in 1–299, so exactly 6 ledgers
            ' must be checked. Val("350") is 350, which lies in 300–887, so exactly 4 are needed.
            ' A blank HCD gives 0, fits neither range, and falls to the generic text. The leading
            ' zeros in 0001 and 0299 are just the numbers 1 and 299.
            If 開始年度.Text = 終了年度.Text And 保険者1.Checked = True And ((Val(HCD.Text) >= 0001 And Val(HCD.Text) <= 0299 And CNT = 6) _
            Or (Val(HCD.Text) >= 0300 And Val(HCD.Text) <= 0887 And CNT = 4)) Then
                MES用2 = "都道府県への提出データを作成します。"
            Else
                MES用2 = "指定された条件でデータを作成します。"
            End If

        End If

        '報告書形式用
        '●データ出力ＭＥＳ
        If (MES用1 = "2" Or MES用1 = "3") And 入出1.Checked = True Then
            ' With a specific insurer selected, the text quotes the name already resolved into
            ' HNAME; otherwise it speaks of all insurers.
            If 保険者1.Checked = True Then
                MES用5 = "指定された条件で'" + HNAME.Text + "'のデータを作成します。（報告書形式）"
            Else
                MES用5 = "指定された条件で全保険者のデータを作成します。（報告書形式）"
            End If
        End If

        ''●データ読込ＭＥＳ
        If (MES用1 = "2" Or MES用1 = "3") And 入出2.Checked = True Then
            MES用7 = "保険者からのデータを読み込みます。（報告書形式）"
        End If

        ' Priority chain: the first non-empty candidate wins and the method returns immediately.
        If MES用2 <> "" Then
            処理1.Text = MES用2
            Exit Sub
        End If
        If MES用3 <> "" Then
            処理1.Text = MES用3
            Exit Sub
        End If
        If MES用4 <> "" Then
            処理1.Text = MES用4
            Exit Sub
        End If
        If MES用5 <> "" Then
            処理1.Text = MES用5
            Exit Sub
        End If
        If MES用6 <> "" Then
            処理1.Text = MES用6
            Exit Sub
        End If
        If MES用7 <> "" Then
            処理1.Text = MES用7
            Exit Sub
        End If
        If MES用8 <> "" Then
            処理1.Text = MES用8
            Exit Sub
        End If
        処理1.Text = ""
    End Sub
    '終了処理
    Protected Sub 終了_Click(sender As Object, e As EventArgs) Handles 終了.Click

        ' Returns to the URL held in the hidden field menu.
        Response.Redirect(menu.Value)

    End Sub

    '報告書類チェック処理
    Private Sub HOUKOKU_CHK()
        ' Recomputes the checked and enabled state of the insurer, format and ledger controls from
        ' 運用, 入出, 圧縮ファイル and ﾈｯﾄﾜｰｸ報告. SKIP_FLG is raised for the duration, which makes the
        ' guarded CheckedChanged handlers return at once. The flag is set back to False on exit
        ' whatever the caller had set it to.
        SKIP_FLG = True
        '１．読込・写し込みなし
        '２．データ出力
        If 運用.Value = "1" Then     '運用１の場合
            保険者1.Checked = True
            保険者2.Checked = False
        ElseIf 圧縮ファイル.Checked = True And 入出1.Checked = True Then
            保険者1.Checked = True
            保険者2.Checked = False
        ElseIf 入出2.Checked = True Then                     ''入出２の時は保険者指定を強制解除とする
            保険者1.Checked = False
            保険者2.Checked = True
        End If

        ''保険者ＣＤの表示
        If 保険者1.Checked = True Then
            ' The visible code is rebuilt from the saved raw code, so "12" shows as "012". A
            ' non-numeric saved value becomes Val 0 and shows as "000".
            HCD.Text = Val(HCD_SV.Value).ToString("000")
        Else
            HCD.Text = ""
        End If

        '' '保険者名称の取得
        If 保険者1.Checked = True Then
            ' Looks up HNM in the insurer master using a condition built from numeric Val results,
            ' for example "TCD=13 AND HCD=12". The last argument is passed as an empty string.
            HNAME.Text = cm.Refer("保険者マスタ", "HNM", "TCD=" & Val(TCD_SV.Value) & " AND HCD=" & Val(HCD_SV.Value), "")
        Else
            HNAME.Text = ""
        End If

        ''其の他の項目について
        '入力データ保存の時はデフォルトを"報告書形式"とする
        '保険者データ及び圧縮ファイル処理の時は"報告書形式"を自動設定とする。
        If 入出2.Checked = True Or 圧縮ファイル.Checked = True Or ﾈｯﾄﾜｰｸ報告.Checked = True Then        ''（入出２または圧縮ファイルまたはﾈｯﾄﾜｰｸ報告の時）
            様式1.Checked = True
            様式2.Checked = False
        End If

        ' In report format, ledger A is forced on when the code is 1–887 or blank. For example,
        ' "900" or "000" clears it. The same range test decides the B, C, E and F groups below, so
        ' changing the range means changing every copy.
        If 様式1.Checked = True Then
            If (Val(HCD.Text) >= 0001 And Val(HCD.Text) <= 0887) Or HCD.Text.Trim = "" Then
                年報Ａ表.Checked = True             ''報告書形式関連帳票は自動出力
            Else
                年報Ａ表.Checked = False
            End If
        Else
            年報Ａ表.Checked = False            ''帳票　報告書形式関連帳票は出力しない
        End If

        ' The four B ledgers move together under the same rule as A.
        If 様式1.Checked = True Then
            If (Val(HCD.Text) >= 0001 And Val(HCD.Text) <= 0887) Or HCD.Text.Trim = "" Then
                年報Ｂ１表.Checked = True             ''報告書形式関連帳票は自動出力
                年報Ｂ２表.Checked = True             ''報告書形式関連帳票は自動出力
                年報Ｂ３表.Checked = True             ''報告書形式関連帳票は自動出力
                年報Ｂ４表.Checked = True             ''報告書形式関連帳票は自動出力
            Else
                年報Ｂ１表.Checked = False            ''帳票　報告書形式関連帳票は出力しない
                年報Ｂ２表.Checked = False            ''帳票　報告書形式関連帳票は出力しない
                年報Ｂ３表.Checked = False            ''帳票　報告書形式関連帳票は出力しない
                年報Ｂ４表.Checked = False            ''帳票　報告書形式関連帳票は出力しない
            End If
        Else
            年報Ｂ１表.Checked = False            ''帳票　報告書形式関連帳票は出力しない
            年報Ｂ２表.Checked = False            ''帳票　報告書形式関連帳票は出力しない
            年報Ｂ３表.Checked = False            ''帳票　報告書形式関連帳票は出力しない
            年報Ｂ４表.Checked = False            ''帳票　報告書形式関連帳票は出力しない
        End If

        ' Ledger C follows the same rule.
        If 様式1.Checked = True Then
            If (Val(HCD.Text) >= 0001 And Val(HCD.Text) <= 0887) Or HCD.Text.Trim = "" Then
                年報Ｃ表.Checked = True             ''報告書形式関連帳票は自動出力
            Else
                年報Ｃ表.Checked = False           ''帳票　報告書形式関連帳票は出力しない
            End If
        Else
            年報Ｃ表.Checked = False           ''帳票　報告書形式関連帳票は出力しない
        End If
        ' The three E ledgers move together under the same rule.
        If 様式1.Checked = True Then
            If (Val(HCD.Text) >= 0001 And Val(HCD.Text) <= 0887) Or HCD.Text.Trim = "" Then
                年報Ｅ１表.Checked = True             ''報告書形式関連帳票は自動出力
                年報Ｅ２表.Checked = True            ''報告書形式関連帳票は自動出力
                年報Ｅ３表.Checked = True            ''報告書形式関連帳票は自動出力
            Else
                年報Ｅ１表.Checked = False            ''帳票　報告書形式関連帳票は出力しない
                年報Ｅ２表.Checked = False            ''帳票　報告書形式関連帳票は出力しない
                年報Ｅ３表.Checked = False            ''帳票　報告書形式関連帳票は出力しない
            End If
        Else
            年報Ｅ１表.Checked = False            ''帳票　報告書形式関連帳票は出力しない
            年報Ｅ２表.Checked = False            ''帳票　報告書形式関連帳票は出力しない
            年報Ｅ３表.Checked = False            ''帳票　報告書形式関連帳票は出力しない
        End If
        ' Ledger F follows the same rule. V, N, U, W and M are not touched by report format here.
        If 様式1.Checked = True Then
            If (Val(HCD.Text) >= 0001 And Val(HCD.Text) <= 0887) Or HCD.Text.Trim = "" Then
                年報Ｆ表.Checked = True             ''報告書形式関連帳票は自動出力
            Else
                年報Ｆ表.Checked = False
            End If
        Else
            年報Ｆ表.Checked = False          ''帳票　報告書形式関連帳票は出力しない
        End If

        'ﾈｯﾄﾜｰｸ報告でない時は、入出の活性制御
        If ﾈｯﾄﾜｰｸ報告.Checked = False Or (運用.Value = "3" And ﾈｯﾄﾜｰｸ報告.Checked = False) Then
            入出1.Enabled = True
            入出2.Enabled = True
        Else
            入出1.Enabled = False
            入出2.Enabled = False
        End If

        '保険者制御
        If (運用.Value = "2" Or 運用.Value = "3") And 入出1.Checked = True And 圧縮ファイル.Checked = False Then
            保険者1.Enabled = True
            保険者2.Enabled = True
        Else
            保険者1.Enabled = False
            保険者2.Enabled = False
        End If

        '圧縮ファイル利用の時は入出１（報告データ出力）時のみとしＮＥＴワーク変換の時は入出を設定しない
        If 入出1.Checked = True And 圧縮ファイル.Checked = False And ﾈｯﾄﾜｰｸ報告.Checked = False Then
            様式1.Enabled = True
            様式2.Enabled = True
        Else
            様式1.Enabled = False
            様式2.Enabled = False
        End If
        '様式２が指定されている時は自由に報告書を指定可能とする
        If 様式2.Checked = True Then
            ' In free format, every ledger checkbox is unlocked for the user only when the code is
            ' 1–887 or blank. Any other code locks all fifteen, and their checked state is left as
            ' it was.
            If (Val(HCD.Text) >= 0001 And Val(HCD.Text) <= 0887) Or HCD.Text.Trim = "" Then
                年報Ａ表.Enabled = True
                年報Ｂ１表.Enabled = True
                年報Ｂ２表.Enabled = True
                年報Ｂ３表.Enabled = True
                年報Ｂ４表.Enabled = True
                年報Ｃ表.Enabled = True
                年報Ｅ１表.Enabled = True
                年報Ｅ２表.Enabled = True
                年報Ｅ３表.Enabled = True
                年報Ｆ表.Enabled = True
                年報Ｖ表.Enabled = True
                年報Ｎ表.Enabled = True
                年報Ｕ表.Enabled = True
                年報Ｗ表.Enabled = True
                年報Ｍ表.Enabled = True
            Else
                '保険者別様式
                年報Ａ表.Enabled = False
                年報Ｂ１表.Enabled = False
                年報Ｂ２表.Enabled = False
                年報Ｂ３表.Enabled = False
                年報Ｂ４表.Enabled = False
                年報Ｃ表.Enabled = False
                年報Ｅ１表.Enabled = False
                年報Ｅ２表.Enabled = False
                年報Ｅ３表.Enabled = False
                年報Ｆ表.Enabled = False
                '健保組合
                年報Ｖ表.Enabled = False
                年報Ｎ表.Enabled = False
                年報Ｕ表.Enabled = False
                年報Ｗ表.Enabled = False
                '医療助成
                年報Ｍ表.Enabled = False
            End If
        Else
            年報Ａ表.Enabled = False
            年報Ｂ１表.Enabled = False
            年報Ｂ２表.Enabled = False
            年報Ｂ３表.Enabled = False
            年報Ｂ４表.Enabled = False
            年報Ｃ表.Enabled = False
            年報Ｅ１表.Enabled = False
            年報Ｅ２表.Enabled = False
            年報Ｅ３表.Enabled = False
            年報Ｆ表.Enabled = False
            年報Ｖ表.Enabled = False
            年報Ｎ表.Enabled = False
            年報Ｕ表.Enabled = False
            年報Ｗ表.Enabled = False
            年報Ｍ表.Enabled = False
        End If
        ' Handlers that call this method see SKIP_FLG already False when it returns.
        SKIP_FLG = False
    End Sub

    '圧縮ファイルのチェック
    Protected Sub 圧縮ファイル_CheckedChanged(sender As Object, e As EventArgs) Handles 圧縮ファイル.CheckedChanged
        ' The guard stops this handler from running while another handler or HOUKOKU_CHK holds the
        ' flag.
        If SKIP_FLG = True Then Exit Sub
        SKIP_FLG = True
        ' For 運用 "1" or "3" with network reporting on, output (入出1) is forced. For 運用 "2" with a
        ' compressed file, reading (入出2) is forced.
        If 運用.Value = "1" And ﾈｯﾄﾜｰｸ報告.Checked = True Then
            入出1.Checked = True
            入出2.Checked = False
        ElseIf 運用.Value = "2" And 圧縮ファイル.Checked = True Then
            '運用２（データ送信）での圧縮ファイル時の制御
            ''入出２の時は保険者指定を強制解除とする
            入出1.Checked = False
            入出2.Checked = True
        ElseIf 運用.Value = "3" And ﾈｯﾄﾜｰｸ報告.Checked = True Then
            入出1.Checked = True
            入出2.Checked = False
        ElseIf 運用.Value = "2" Then
        End If
        ' The control states must be recomputed before MES_DSP reads them to choose the status
        ' text.
        Call HOUKOKU_CHK()
        Call MES_DSP()
        SKIP_FLG = False
    End Sub

    'ﾈｯﾄﾜｰｸ報告のﾁｪｯｸ
    Protected Sub ﾈｯﾄﾜｰｸ報告_CheckedChanged(sender As Object, e As EventArgs) Handles ﾈｯﾄﾜｰｸ報告.CheckedChanged
        ' Only the control states are recomputed here, so 処理1 keeps whatever text it showed
        ' before.
        If SKIP_FLG = True Then Exit Sub
        SKIP_FLG = True
        Call HOUKOKU_CHK()
        SKIP_FLG = False
    End Sub

    '出力データのチェック
    Protected Sub 入出1_CheckedChanged(sender As Object, e As EventArgs) Handles 入出1.CheckedChanged
        ' Output mode re-enables the compressed-file checkbox, which the 入出2 handler locks for 運用
        ' other than "1".
        If SKIP_FLG = True Then Exit Sub
        SKIP_FLG = True
        圧縮ファイル.Enabled = True
        Call HOUKOKU_CHK()
        Call MES_DSP()
        SKIP_FLG = False
    End Sub

    ''' <summary>
    ''' For 運用 other than "1", reading mode forces the compressed file on and locks it, and turns
    ''' network reporting off, before the recomputation.
    ''' </summary>
    Protected Sub 入出2_CheckedChanged(sender As Object, e As EventArgs) Handles 入出2.CheckedChanged
        If SKIP_FLG = True Then Exit Sub
        SKIP_FLG = True

        ' 運用.Value is a string compared with the number 1, so the comparison is numeric.
        If 運用.Value <> 1 Then
            '運用２（データ送信）の時の入出２時の制御
            圧縮ファイル.Checked = True
            圧縮ファイル.Enabled = False
            ﾈｯﾄﾜｰｸ報告.Checked = False
        End If

        ' Recompute first, then the status text, as in the other handlers.
        Call HOUKOKU_CHK()
        Call MES_DSP()
        SKIP_FLG = False
    End Sub

    ''' <summary>
    ''' Unlike the other handlers this one has no SKIP_FLG guard, so it runs on every change of the
    ''' insurer choice.
    ''' </summary>
    Protected Sub 保険者1_CheckedChanged(sender As Object, e As EventArgs) Handles 保険者1.CheckedChanged
        Call HOUKOKU_CHK()
        Call MES_DSP()
    End Sub

    ''' <summary>
    ''' Also unguarded; it does the same recomputation as the 保険者1 handler.
    ''' </summary>
    Protected Sub 保険者2_CheckedChanged(sender As Object, e As EventArgs) Handles 保険者2.CheckedChanged
        Call HOUKOKU_CHK()
        Call MES_DSP()
    End Sub

    '報告書形式
    Protected Sub 様式1_CheckedChanged(sender As Object, e As EventArgs) Handles 様式1.CheckedChanged
        ' Report format checks all fifteen ledgers and locks them, so YOUSIKI_SU then returns 15.
        If SKIP_FLG = True Then Exit Sub
        SKIP_FLG = True
        '保険者別様式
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
        年報Ａ表.Enabled = False
        年報Ｂ１表.Enabled = False
        年報Ｂ２表.Enabled = False
        年報Ｂ３表.Enabled = False
        年報Ｂ４表.Enabled = False
        年報Ｃ表.Enabled = False
        年報Ｅ１表.Enabled = False
        年報Ｅ２表.Enabled = False
        年報Ｅ３表.Enabled = False
        年報Ｆ表.Enabled = False
        '健保組合
        年報Ｖ表.Checked = True
        年報Ｎ表.Checked = True
        年報Ｕ表.Checked = True
        年報Ｗ表.Checked = True
        '医療助成
        年報Ｍ表.Checked = True
        年報Ｖ表.Enabled = False
        年報Ｎ表.Enabled = False
        年報Ｕ表.Enabled = False
        年報Ｗ表.Enabled = False
        '医療助成
        年報Ｍ表.Enabled = False

        ' The status text is refreshed because the ledger count has changed.
        MES_DSP()
        SKIP_FLG = False
    End Sub

    '任意様式選択
    Protected Sub 様式2_CheckedChanged(sender As Object, e As EventArgs) Handles 様式2.CheckedChanged
        ' Free format clears all fifteen ledgers and unlocks them, so YOUSIKI_SU returns 0 until
        ' the user ticks some.
        If SKIP_FLG = True Then Exit Sub
        SKIP_FLG = True
        年報Ａ表.Checked = False
        年報Ｂ１表.Checked = False
        年報Ｂ２表.Checked = False
        年報Ｂ３表.Checked = False
        年報Ｂ４表.Checked = False
        年報Ｃ表.Checked = False
        年報Ｅ１表.Checked = False
        年報Ｅ２表.Checked = False
        年報Ｅ３表.Checked = False
        年報Ｆ表.Checked = False
        '保険者別様式
        年報Ａ表.Enabled = True
        年報Ｂ１表.Enabled = True
        年報Ｂ２表.Enabled = True
        年報Ｂ３表.Enabled = True
        年報Ｂ４表.Enabled = True
        年報Ｃ表.Enabled = True
        年報Ｅ１表.Enabled = True
        年報Ｅ２表.Enabled = True
        年報Ｅ３表.Enabled = True
        年報Ｆ表.Enabled = True
        '健保組合
        年報Ｖ表.Checked = False
        年報Ｎ表.Checked = False
        年報Ｕ表.Checked = False
        年報Ｗ表.Checked = False
        '医療助成
        年報Ｍ表.Checked = False
        年報Ｖ表.Enabled = True
        年報Ｎ表.Enabled = True
        年報Ｕ表.Enabled = True
        年報Ｗ表.Enabled = True
        '医療助成
        年報Ｍ表.Enabled = True

        ' The status text is refreshed for the new, empty selection.
        MES_DSP()
        SKIP_FLG = False
    End Sub
    '作成
    Protected Sub Button1_Click(sender As Object, e As EventArgs) Handles 事業年報保険者.Click

        ' Each year is turned into a date string only so IsDate can validate it. For example,
        ' "2023" becomes "2023/01/01".
        Dim S_DATE As String = 開始年度.Text + "/01/01"
        Dim E_DATE As String = 終了年度.Text + "/01/01"

        ' -1 means no uploaded file has been accepted yet. After the loop it holds the last used
        ' index of UPFILE.
        Dim FILECNT As Integer = -1

        ' UPFILE is reset to a single initialised element, so entries from an earlier click are
        ' not carried over.
        ReDim UPFILE(0)
        UPFILE(0).Initialize()

        '年度の入力された場合のみ処理可
        If 開始年度.Text = "" Or 終了年度.Text = "" Then
            ' Each validation failure puts the text into MSG_STR, sets MSG_KBN to "1" and returns
            ' without doing anything else.
            MSG_STR.Value = "処理年度が未入力です。" + vbCrLf + vbCrLf +
                            "事業年報データの作成を中止します。"
            MSG_KBN.Value = "1"
            開始年度.Focus()
            Exit Sub
        ElseIf 開始年度.Text > 終了年度.Text Then
            MSG_STR.Value = "年度エラー" + vbCrLf + vbCrLf +
                            "処理年度の範囲に誤りがあります。"
            MSG_KBN.Value = "1"
            開始年度.Focus()
            Exit Sub
        ElseIf Not IsDate(S_DATE) Then
            MSG_STR.Value = "開始年度に誤りがあります。"
            MSG_KBN.Value = "1"
            開始年度.Focus()
            Exit Sub
        ElseIf Not IsDate(E_DATE) Then
            MSG_STR.Value = "終了年度に誤りがあります。"
            MSG_KBN.Value = "1"
            終了年度.Focus()
            Exit Sub
        End If

        'メッセージのセット
        If 入出1.Checked = True Then            '出力処理
            ' The confirmation dialog opens only when 出力チェック passes. 確認番号 1 later makes 確認処理 set
            ' 処理 to "出力市町村".
            If 出力チェック() = True Then
                確認MES1.Text = "　　　　　　事業年報データの作成を行います。"
                確認MES2.Text = ""

                確認番号.Value = 1
                確認YesNo.Show()
            End If
        ElseIf 運用.Value = "1" Then              '読込処理
            ' 確認番号 2 later makes 確認処理 set 処理 to "読込処理".
            If 入力市町村チェック() = True Then
                確認MES1.Text = "　　　　　　「事業年報」データ入力処理を行います。"
                確認MES2.Text = ""

                確認番号.Value = 2
                確認YesNo.Show()
            End If
        Else

            ' Reached only for reading when 運用 is not "1". MIENAI_SAVE runs before any upload
            ' handling and before the transfer.
            MIENAI_SAVE()

            'UPDATEフォルダーの指定
            Dim UPDAT As String = ConfigurationManager.AppSettings("UpPath")
            ' With no file chosen in FileUp県, the upload step is skipped and the page still
            ' transfers.
            If FileUp県.FileName.Length = 0 Then
            Else
                ' An exception anywhere in the loop shows its message and stops before the
                ' transfer. Files saved before the failure stay in the folder, and the session
                ' list is not written.
                Try
                    ' クライアント側から送信されてきたファイルの集まりを取得
                    Dim hpostfs As System.Web.HttpFileCollection = Request.Files
                    Dim hpostf As System.Web.HttpPostedFile

                    Dim hpostfn As String
                    Dim i As Integer

                    ' Every file posted with the request is examined, not only the one from
                    ' FileUp県.
                    For i = 0 To hpostfs.Count - 1

                        ' hpostfの中から１つを取り出す
                        hpostf = hpostfs(i)
                        ' Only the bare file name is used, so any client-side path is dropped.
                        hpostfn = Path.GetFileName(hpostf.FileName)

                        ''ファイルチェック
                        If hpostfn.Length >= 4 AndAlso _
                           hpostfn.Substring(hpostfn.Length - 4, 4).ToLower = ".lzh" AndAlso _
                           hpostfn.Substring(0, 2).ToLower = "dn" AndAlso _
                           (hpostfn.Length = 15 Or hpostfn.Length = 19) Then
                        Else
                            ' A file is skipped unless its name starts with "dn" and ends in
                            ' ".lzh", both case-insensitive, and is 15 or 19 characters long.
                            Continue For
                        End If

                        ' For a 15-character name the 9 characters after "dn" must be numeric. For
                        ' example, "dn123456789.lzh" is 2+9+4 characters.
                        If hpostfn.Length = 15 AndAlso IsNumeric(hpostfn.Substring(2, 9)) = False Then
                            Continue For
                        End If

                        ' For a 19-character name the 13 characters after "dn" must be numeric
                        ' (2+13+4 characters).
                        If hpostfn.Length = 19 AndAlso IsNumeric(hpostfn.Substring(2, 13)) = False Then
                            Continue For
                        End If

                        ' The file is stored in the folder named by the UpPath setting, under its
                        ' bare name.
                        hpostf.SaveAs(UPDAT + "\" + Path.GetFileName(hpostf.FileName))

                        ' The first accepted file takes index 0, overwriting the placeholder. Each
                        ' later file extends the array by one with ReDim Preserve.
                        FILECNT += 1
                        ReDim Preserve UPFILE(FILECNT)
                        UPFILE(FILECNT).Initialize()
                        UPFILE(FILECNT).PATH = UPDAT
                        UPFILE(FILECNT).FNAME = Path.GetFileName(hpostf.FileName)
                    Next i

                    ' The session list is replaced only when at least one file was accepted.
                    ' Otherwise any earlier list under that key stays in place.
                    If FILECNT > -1 Then
                        'メニューデータをセッションに保存する
                        If Session.Item("年FMENU1_FILE") IsNot Nothing Then
                            Session.Remove("年FMENU1_FILE")
                        End If
                        '変更
                        Session.Add("年FMENU1_FILE", UPFILE)
                    End If

                Catch ex As Exception
                    MSG_STR.Value = ex.Message
                    MSG_KBN.Value = "1"
                    Exit Sub
                End Try
            End If

            ' Execution moves to the next page on the server; the browser URL does not change.
            Server.Transfer("NET読選.aspx")
        End If

    End Sub

    ''' <summary>
    ''' Acts on the hidden field 処理, which 確認処理 or an earlier pass of this handler set. "出力市町村" runs
    ''' the output and, on success, leaves "ダウンロード" for the next call. "ダウンロード" delivers the file
    ''' and "読込処理" runs the read.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' 処理 is cleared first, so a repeated call does not deliver the file again.
        If 処理.Value = "ダウンロード" Then
            処理.Value = ""

            Dim data As String = DWNAME.Value
            Dim PATH As String = DWPATH.Value

            Dim NETCLASS As New FPDCLASSnH30
            ' The temporary-folder branch copies the file into the upload folder instead of
            ' sending it to the browser.
            If 出力先1.Checked = True Then
                Dim cls06 As New NanClass
                Dim cls07 As New TanClass

                ' The codes are zero-padded for the status calls, so TCD "5" becomes "05" and HCD
                ' "12" becomes "012".
                Dim STR_TCD As String = Val(TCD.Text).ToString("00")
                Dim STR_HCD As String = Val(HCD.Text).ToString("000")
                Dim KEY_DATE As String = ""


                Try
                    ' The year is taken from characters 7–10 of the download name and becomes, for
                    ' example, "2023/01/01". A shorter name throws, and the Catch below reports it
                    ' as a failed report.
                    KEY_DATE = DWNAME.Value.Substring(7, 4) & "/01/01"

                    ''＝＝＞チェック処理完了チェック
                    If cm.Exist(1, 1, "状況F", "ﾌﾛｯﾋﾟｨf", "TCD=" & Decimal.Parse(STR_TCD) & " AND HCD=" & Decimal.Parse(STR_HCD) & " AND NENDO = '" & KEY_DATE.Replace("'", "''") & "' AND DIV='N'") = False Then
                        ' Reporting stops unless a completed check is recorded for this TCD, HCD
                        ' and year with DIV 'N'.
                        MSG_STR.Value = "「チェック処理」を行っていません。"
                        MSG_KBN.Value = "1"
                        Exit Sub
                    End If

                    ''UPDATEフォルダーの指定
                    Dim UPDAT As String = ConfigurationManager.AppSettings("UpPath")

                    'ネットワーク報告
                    System.IO.File.Copy(cm.FolderFile("WorkPath", DWPATH.Value), cm.FolderFile("UpPath", UPDAT + "\" + DWNAME.Value), True)
                    'ネットワーク報告
                    Call cls06.NS完(STR_TCD, STR_HCD, KEY_DATE)
                    ' TNS完2 takes the year first, whereas NS完 takes it last; keep the argument
                    ' orders as they are.
                    Call cls07.TNS完2(KEY_DATE, STR_TCD, STR_HCD)

                    ' Success is logged only after the copy and both status calls have finished.
                    Call cm.Log_Put(userid.Value, KEY_DATE, KEY_DATE, HNAME.Text, "事業年報", "都道府県への報告（成功）", "")

                    '終了確認
                    Me.終了.OnClientClick = ""
                    確認MES21.Text = "　　　　　　ネットワーク報告が完了しました。"
                    確認MES22.Text = ""
                    確認番号.Value = 0
                    終了確認.Show()

                Catch ex As Exception
                    ' KEY_DATE may still be empty here if the failure happened while reading the
                    ' year from the name, and the failure log entry then carries that empty value.
                    MSG_STR.Value = "県への報告に失敗しました。" + ex.Message
                    MSG_KBN.Value = "1"

                    Call cm.Log_Put(userid.Value, KEY_DATE, KEY_DATE, HNAME.Text, "事業年報", "都道府県への報告（失敗）", "")

                Finally
                End Try
            End If
            ' The download branch sends the file to the browser.
            If 出力先1.Checked = False Then
                Try
                    Dim cls06 As New NanClass
                    Dim cls07 As New TanClass

                    Dim STR_TCD As String = Val(TCD.Text).ToString("00")
                    Dim STR_HCD As String = Val(HCD.Text).ToString("000")
                    Dim KEY_DATE As String = ""

                    ' The year must be read before DWNAME is cleared on the next line.
                    KEY_DATE = DWNAME.Value.Substring(7, 4) & "/01/01"

                    ' The hidden fields are cleared so a later postback cannot resend the same
                    ' file.
                    DWNAME.Value = ""
                    DWPATH.Value = ""

                    ' The response is replaced by the raw file as an attachment. The file name is
                    ' URL-encoded for the header.
                    With HttpContext.Current.Response
                        .Clear()
                        .Buffer = True

                        .ContentType = "application/octet-stream"

                        .ContentEncoding = System.Text.Encoding.GetEncoding("shift_jis")
                        .AddHeader("content-disposition", "attachment; filename=" + HttpUtility.UrlEncode(data))
                        .TransmitFile(cm.FolderFile("WorkPath", PATH))
                        .Flush()
                        ' SuppressContent stops the page's own markup from being appended after
                        ' the file bytes.
                        .SuppressContent = True
                    End With

                    'ネットワーク報告
                    Call cls06.NS完(STR_TCD, STR_HCD, KEY_DATE)
                    Call cls07.TNS完2(KEY_DATE, STR_TCD, STR_HCD)
                Catch ex As Threading.ThreadAbortException
                Catch ex As Exception
                    MSG_STR.Value = "ダウンロードに失敗しました。" + ex.Message
                    MSG_KBN.Value = "1"
                End Try
            End If
        End If

        ' 実行中 is hidden whatever the result. On success the method returns early so the reset at
        ' the end does not wipe "ダウンロード".
        If 処理.Value = "出力市町村" Then
            'エラーがない場合ダウンロード処理を行う
            Dim RET As Boolean = 出力市町村()
            実行中.Hide()
            If RET = True Then
                処理.Value = "ダウンロード"
                Exit Sub
            End If
        End If

        ' 運用 "1" runs 入力市町村; any other value runs 県読込処理.
        If 処理.Value = "読込処理" Then
            処理.Value = ""
            If 運用.Value = "1" Then              'データ入力（市町村）
                Call 入力市町村()
            Else                                            'データ読込
                Call 県読込処理()
            End If
            ' The return here skips the final reset, which would be redundant because 処理 was
            ' cleared above.
            Exit Sub
        End If

        処理.Value = ""
    End Sub

    ''' <summary>
    ''' Translates the confirmation number set in Button1_Click into the step name that
    ''' Button3_Click dispatches on. Any other number leaves 処理 unchanged.
    ''' </summary>
    Private Sub 確認処理(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        '基本情報データ作成
        If 確認番号.Value = 1 Then
            処理.Value = "出力市町村"
        End If
        If 確認番号.Value = 2 Then
            処理.Value = "読込処理"
        End If
    End Sub
    ''' <summary>
    ''' Deletes the files that Button1_Click saved and listed in the session, then removes the list
    ''' and clears YES処理.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        If Session.Item("年FMENU1_FILE") IsNot Nothing Then
            UPFILE = Session.Item("年FMENU1_FILE")
            If UPFILE IsNot Nothing Then
                '取り込んだデータを削除する
                Dim i01 As Integer
                For i01 = 0 To UPFILE.Length - 1
                    ' The existence check avoids an exception for files that are already gone.
                    If System.IO.File.Exists(UPFILE(i01).PATH + "\" + UPFILE(i01).FNAME) Then
                        System.IO.File.Delete(UPFILE(i01).PATH + "\" + UPFILE(i01).FNAME)
                    End If
                Next
            End If
            ' The entry is removed even when the stored list was Nothing.
            Session.Remove("年FMENU1_FILE")
        End If
        YES処理.Value = ""
    End Sub

End Class
End Namespace
