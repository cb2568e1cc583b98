Imports System.Web.Configuration
Imports System.Data.SqlClient
Imports System.IO
Imports System.Configuration
Imports System.Web
Imports System.Threading
Namespace KLTAN13
Partial Public Class FDGTMENU3
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Called from MIENAI_SET_FIRST only when the "FDGTMENU3" key exists, after the mode defaults
    ''' and HOUKOKU_CHK have run. The screen choices stored by MIENAI_SAVE therefore replace those
    ''' defaults and rules.
    ''' </summary>
    Private Sub MIENAI_LOAD()

        '*******************************************************************
        '　処理概要　：　セッション定義
        'パラメータ　：　なし
        '戻り値　　　：　なし
        '備考　　　　：　
        '*******************************************************************

        Dim jyoken As New Param_Struct

        ' When the key is missing, a new Param_Struct is used instead, so each control below takes
        ' that empty structure's values rather than being skipped.
        jyoken = If(Session("FDGTMENU3"), New Param_Struct)

        ' Each control is set straight from its matching field. A control added to MIENAI_SAVE
        ' needs a matching line here, or its saved value is lost.
        userid.Value = jyoken.pUserId
        年月.Text = jyoken.p年月
        TCD.Text = jyoken.pTCD
        TNAME.Text = jyoken.pTNAME
        HCD.Text = jyoken.pHCD
        HNAME.Text = jyoken.pHNAME
        圧縮ファイル.Checked = jyoken.p圧縮ファイル
        ﾈｯﾄﾜｰｸ報告.Checked = jyoken.pﾈｯﾄﾜｰｸ報告
        処理1.Text = jyoken.p処理1
        開始年月.Text = jyoken.p開始年月
        終了年月.Text = jyoken.p終了年月
        入出1.Checked = jyoken.p入出1
        入出2.Checked = jyoken.p入出2
        保険者1.Checked = jyoken.p保険者1
        保険者2.Checked = jyoken.p保険者2
        様式1.Checked = jyoken.p様式1
        様式2.Checked = jyoken.p様式2
        月報Ａ表.Checked = jyoken.p月報Ａ表
        月報Ｂ表.Checked = jyoken.p月報Ｂ表
        月報Ｃ表.Checked = jyoken.p月報Ｃ表
        月報Ｄ表.Checked = jyoken.p月報Ｄ表
        月報Ｅ表.Checked = jyoken.p月報Ｅ表
        月報Ｆ表.Checked = jyoken.p月報Ｆ表
        月報Ｖ表.Checked = jyoken.p月報Ｖ表
        月報Ｎ表.Checked = jyoken.p月報Ｎ表
        月報Ｕ表.Checked = jyoken.p月報Ｕ表
        月報Ｗ表.Checked = jyoken.p月報Ｗ表
        状況1.Checked = jyoken.p状況1
        状況2.Checked = jyoken.p状況2

        ' These two overwrite the values MIENAI_SET_FIRST has just read from 運用環境, so the saved
        ' copy wins for this page visit.
        NETREPORT.Value = jyoken.pNETREPORT
        NETWORK.Value = jyoken.pNETWORK
        出力先1.Checked = jyoken.p出力先1
        出力先2.Checked = jyoken.p出力先2
        ' Restoring the saved codes also changes what HOUKOKU_CHK and the name lookup use on later
        ' postbacks, because both read TCD_SV and HCD_SV.
        TCD_SV.Value = jyoken.pTCD_SV
        HCD_SV.Value = jyoken.pHCD_SV

        ' The saved state is removed once it is applied, so a later first load falls back to the
        ' defaults unless MIENAI_SAVE stores it again.
        If Session("FDGTMENU3") IsNot Nothing Then
            Session.Remove("FDGTMENU3")
        End If

    End Sub

    ''' <summary>
    ''' Acts on the hidden 処理 value. "ダウンロード" either reports the prepared file (出力先1) or streams it
    ''' to the browser. The three other values run their own routines. 処理 is cleared at the end
    ''' unless a routine asks for a follow-up download.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click

        ' 処理 is cleared first, so a repeated postback does not run the download a second time.
        If 処理.Value = "ダウンロード" Then
            処理.Value = ""

            If 出力先1.Checked Then
                Dim GS As New LanvotroClass
                Dim TS As New TanClass
                ' Zero-pads the codes, for example "5" becomes "05" and "12" becomes "012".
                ' Decimal.Parse and CInt below turn them back into numbers.
                Dim TTCD As String = Val(TCD.Text).ToString("00")
                Dim HHCD As String = Val(HCD.Text).ToString("000")

                Dim FROM_p As String = ""
                Dim TO_p As String = ""
                Dim ITERATIONS As Integer = 0
                Try
                    ' A 17-character DWNAME names one month. Characters 7 to 10 give the year and
                    ' 11 to 12 the month, so "202404" at those positions yields FROM_p and TO_p of
                    ' "2024/04/01".
                    If Me.DWNAME.Value.Length = 17 Then
                        FROM_p = Me.DWNAME.Value.Substring(7, 4) & "/" & Me.DWNAME.Value.Substring(11, 2) & "/01"
                        TO_p = Me.DWNAME.Value.Substring(7, 4) & "/" & Me.DWNAME.Value.Substring(11, 2) & "/01"
                        Dim ERR_FLG As Boolean = False
                        ' Reporting is blocked unless 状況F has a DIV='G' row for this prefecture,
                        ' insurer and month. The message tells the user to run the check process
                        ' first.
                        If Not cm.Exist(1, vbNull, "状況F", "ﾌﾛｯﾋﾟｨf", "TCD=" & Decimal.Parse(TTCD) & " AND HCD=" & Decimal.Parse(HHCD) & " AND TUKI = '" & FROM_p.Replace("'", "''") & "' AND DIV='G'") Then
                            ERR_FLG = True
                        End If
                        If ERR_FLG Then
                            MSG_STR.Value = "「チェック処理」を行っていません。"
                            MSG_KBN.Value = "1"
                            Exit Sub
                        End If
                    End If

                    '期間範囲内の各月チェック
                    If Me.DWNAME.Value.Length = 23 Then
                        ' A 23-character DWNAME names a range. The end year is at characters 13 to
                        ' 16 and the end month at 17 to 18. If the length is neither 17 nor 23,
                        ' FROM_p and TO_p stay empty.
                        FROM_p = Me.DWNAME.Value.Substring(7, 4) & "/" & Me.DWNAME.Value.Substring(11, 2) & "/01"
                        TO_p = Me.DWNAME.Value.Substring(13, 4) & "/" & Me.DWNAME.Value.Substring(17, 2) & "/01"
                        ' The loop runs from 0 to ITERATIONS inclusive. A result of 2 checks three
                        ' months: FROM_p plus 0, 1 and 2 months.
                        ITERATIONS = GetElapsedMonths(FROM_p, TO_p)
                        Dim ERR_FLG As Boolean = False
                        ' The loop does not stop at the first missing month. ERR_FLG stays True
                        ' once set, so one unchecked month anywhere in the range blocks the whole
                        ' report.
                        For IDX As Integer = 0 To ITERATIONS '計算した月数だけ繰り返し
                            ' DateAdd returns a Date, which is turned into a string in the current
                            ' culture's format when it is stored in 月報処理用月 and placed in the
                            ' condition.
                            Dim 月報処理用月 As String = DateAdd("M", IDX, DateTime.Parse(FROM_p))  '月報処理用月
                            If Not cm.Exist(1, vbNull, "状況F", "ﾌﾛｯﾋﾟｨf", "TCD=" & Decimal.Parse(TTCD) & " AND HCD=" & Decimal.Parse(HHCD) & " AND TUKI = '" & 月報処理用月 & "' AND DIV='G'") Then
                                ERR_FLG = True
                            End If
                        Next
                        If ERR_FLG Then
                            MSG_STR.Value = "範囲内に「チェック処理」を行っていない年月が存在します。"
                            MSG_KBN.Value = "1"
                            Exit Sub
                        End If
                    End If
                    ' Both the copy's source and its target are built by cm.FolderFile from
                    ' configured folder keys. The target file name is DWNAME.
                    Dim LocalDir As String
                    LocalDir = ConfigurationManager.AppSettings("UpPath")

                    ' Overwrite is True, so reporting the same file again replaces the earlier
                    ' copy. If the copy throws, the completion calls below are skipped and the
                    ' Catch writes the failure log.
                    File.Copy(cm.FolderFile("WorkPath", Me.DWPATH.Value), cm.FolderFile("UpPath", LocalDir & "\" & Me.DWNAME.Value), True)

                    ' The completion updates run only after the copy has succeeded, and both
                    ' receive the same date range.
                    GS.GS完(CInt(TTCD), CInt(HHCD), FROM_p, TO_p)
                    TS.TTS完2(FROM_p, TO_p, CInt(TTCD), CInt(HHCD))
                    '履歴処理
                    If FROM_p = TO_p Then
                        cm.Log_Put(Me.userid.Value, Me.年度_SV.Value, FROM_p, Me.HNAME.Text, "事業月報", "都道府県への報告（成功）", "")            '履歴処理
                        Me.終了.OnClientClick = ""
                    Else
                        For IDX As Integer = 0 To ITERATIONS '計算した月数だけ繰り返し
                            Dim 月報処理用月 As String = DateAdd("M", IDX, DateTime.Parse(FROM_p))  '月報処理用月
                            cm.Log_Put(Me.userid.Value, Me.年度_SV.Value, 月報処理用月, Me.HNAME.Text, "事業月報", "都道府県への報告（成功）", "")            '履歴処理

                            Me.終了.OnClientClick = ""
                        Next
                    End If

                    確認MES21.Text = "　　　　　　ネットワーク報告が完了しました。"
                    確認MES22.Text = ""
                    確認番号.Value = CStr(0)
                    終了確認.Show()


                Catch ex As Exception
                    ' The exception text is added to the message. MSG_KBN "1" marks it as an error
                    ' for the page.
                    MSG_STR.Value = "県への報告に失敗しました。" & ex.Message
                    MSG_KBN.Value = "1"
                    ' Only FROM_p is logged here. For a range, the failure is recorded under its
                    ' first month alone.
                    cm.Log_Put(Me.userid.Value, Me.年度_SV.Value, FROM_p, Me.HNAME.Text, "事業月報", "都道府県への報告（失敗）", "")            '履歴処理
                Finally


                End Try
            End If

            ' Without 出力先1 the prepared file is sent to the user's browser, and the 状況F check is
            ' not done first.
            If 出力先1.Checked = False Then

                Try


                    Dim GS As New LanvotroClass
                    Dim TS As New TanClass
                    Dim TTCD As String = Val(TCD.Text).ToString("00")
                    Dim HHCD As String = Val(HCD.Text).ToString("000")

                    Dim FROM_p As String = ""
                    Dim TO_p As String = ""
                    If Me.DWNAME.Value.Length = 17 Then
                        FROM_p = Me.DWNAME.Value.Substring(7, 4) & "/" & Me.DWNAME.Value.Substring(11, 2) & "/01"
                        TO_p = Me.DWNAME.Value.Substring(7, 4) & "/" & Me.DWNAME.Value.Substring(11, 2) & "/01"
                    End If
                    '期間範囲内の各月チェック
                    If Me.DWNAME.Value.Length = 23 Then
                        FROM_p = Me.DWNAME.Value.Substring(7, 4) & "/" & Me.DWNAME.Value.Substring(11, 2) & "/01"
                        TO_p = Me.DWNAME.Value.Substring(13, 4) & "/" & Me.DWNAME.Value.Substring(17, 2) & "/01"
                        Dim ITERATIONS As Integer = GetElapsedMonths(FROM_p, TO_p)
                    End If

                    ' The names are copied before the hidden fields are cleared. Clearing them
                    ' stops a later postback from sending the same file again.
                    Dim FILENM As String = Me.DWNAME.Value
                    Dim PATHNM As String = Me.DWPATH.Value
                    Me.DWNAME.Value = ""
                    Me.DWPATH.Value = ""

                    '***ダウンロード時エラー回避用
                    Response.Clear()
                    ' Clear drops any page output already buffered, so the response holds only the
                    ' file.
                    Response.Buffer = True
                    Response.ContentType = "application/octet-stream"
                    ' The Shift_JIS encoding and the URL-encoded name keep Japanese characters in
                    ' the file name from breaking the header.
                    Response.ContentEncoding = System.Text.Encoding.GetEncoding("shift_jis")
                    Response.AddHeader("content-disposition", "attachment; filename=" & HttpUtility.UrlEncode(FILENM))
                    ' TransmitFile sends the file from disk without loading it into memory.
                    Response.TransmitFile(cm.FolderFile("WorkPath", PATHNM))
                    Response.Flush()
                    ' After Flush, SuppressContent stops the page's own HTML from being added to
                    ' the end of the downloaded file.
                    Response.SuppressContent = True
                    ' The completion updates run only after the file has been flushed to the
                    ' client. A ThreadAbortException is swallowed so it is not shown as a failed
                    ' download.
                    GS.GS完(CInt(TTCD), CInt(HHCD), FROM_p, TO_p)
                    TS.TTS完2(FROM_p, TO_p, CInt(TTCD), CInt(HHCD))
                Catch ex As Threading.ThreadAbortException
                Catch ex As Exception
                    MSG_STR.Value = "ダウンロードに失敗しました。" & ex.Message
                    MSG_KBN.Value = "1"
                End Try
            End If
        End If

        ' When 出力市町村 returns True, 処理 becomes "ダウンロード" and the method exits before the final
        ' clear. The value is kept, so the next Button3 postback runs the download branch.
        If Me.処理.Value = "出力市町村" Then
            If 出力市町村() Then
                実行中.Hide()
                処理.Value = "ダウンロード"
                Exit Sub
            End If
            実行中.Hide()
        End If

        ' These two routines do not request a follow-up step, so 処理 is cleared after them.
        If Me.処理.Value = "入力市町村" Then
            入力市町村()
            実行中.Hide()
        End If

        If Me.処理.Value = "読込処理" Then
            県読込処理()
            実行中.Hide()
        End If
        処理.Value = ""
    End Sub

    ''' <summary>
    ''' Counts the forms the current choices produce. A, C, E, F, V, N, U and W follow their
    ''' checkboxes, while B and D are derived.
    ''' </summary>
    Private Function YOUSIKI_SU() As Integer

        Dim ret As Integer

        Dim 月報A As Integer = 0
        Dim 月報B As Integer = 0
        Dim 月報C As Integer = 0
        Dim 月報D As Integer = 0
        Dim 月報E As Integer = 0
        Dim 月報F As Integer = 0
        Dim 月報V As Integer = 0
        Dim 月報N As Integer = 0
        Dim 月報U As Integer = 0
        Dim 月報W As Integer = 0

        If Me.月報Ａ表.Checked = True Then 月報A = 1
        If Me.月報Ｃ表.Checked = True Then 月報C = 1
        If Me.月報Ｅ表.Checked = True Then 月報E = 1
        If Me.月報Ｆ表.Checked = True Then 月報F = 1
        ' In VB, And binds tighter than Or. B is forced on with 様式1, or with 様式2 plus any of A, C,
        ' E or F.
        If Me.様式1.Checked = True Or (Me.様式2.Checked = True And 月報A + 月報C + 月報E + 月報F > 0) Then
            月報B = 1
        Else
            ' Only when B is not forced does its own checkbox decide.
            If Me.月報Ｂ表.Checked = True Then 月報B = 1
        End If


        ' The Ｄ checkbox is never read. D counts whenever B's rule would hold, with B itself also
        ' counted. Example: 様式2 with only E checked gives E, B and D, so the result is 3. 様式1 with
        ' every other box checked gives 10.
        If Me.様式1.Checked = True Or (Me.様式2.Checked = True And 月報A + 月報B + 月報C + 月報E + 月報F > 0) Then
            月報D = 1
        End If
        If Me.月報Ｖ表.Checked = True Then 月報V = 1
        If Me.月報Ｎ表.Checked = True Then 月報N = 1
        If Me.月報Ｕ表.Checked = True Then 月報U = 1
        If Me.月報Ｗ表.Checked = True Then 月報W = 1
        ret = 月報A + 月報B + 月報C + 月報D + 月報E + 月報F + 月報V + 月報N + 月報U + 月報W
        Return ret
    End Function


    ''' <summary>
    ''' Picks the single line of guidance text shown in 処理1 from the mode in 運用, the 入出 direction
    ''' and the 保険者 choice.
    ''' </summary>
    Private Sub MES_DSP()
        Dim 運用形態 As String = ""
        Dim 市町村_県 As String = ""
        Dim 市町村_保険者1 As String = ""
        Dim 市町村_保険者2 As String = ""
        Dim 県_保険者1 As String = ""
        Dim 県_保険者2 As String = ""
        Dim 県_市町村 As String = ""
        Dim 保険者_市町村 As String = ""

        Dim YOUSIKI_SU_ret As Integer = YOUSIKI_SU()
        '運用形態		市町村		都道府県		県からのデータ読込	検索条件の追加		保険者
        '出力先		圧縮ファイル								保険者ごと		全保険者
        '入出						データの				ネットワーク報告
        '			入出力		作成		入力			入出力		作成	報告		ダウンロード

        運用形態 = 運用.Value
        ' Mode "1" has two messages: one for creating data to submit and one for reading data,
        ' depending on 入出1 or 入出2.
        If 運用形態 = "1" And 入出1.Checked = True Then 市町村_県 = "都道府県への提出データを作成します。"
        If 運用形態 = "1" And 入出2.Checked = True Then 市町村_保険者1 = "データを読み込みます。（報告書形式）"

        ' Modes "2" and "3" share the output message. With 保険者1 it names the insurer shown in
        ' HNAME, and otherwise it covers all insurers.
        If (運用形態 = "2" Or 運用形態 = "3") And 入出1.Checked = True Then
            If Me.保険者1.Checked = True Then
                県_保険者1 = "指定された条件で'" & Me.HNAME.Text & "'のデータを作成します。（報告書形式）"
            Else
                県_保険者1 = "指定された条件で全保険者のデータを作成します。（報告書形式）"
            End If
        End If
        If (運用形態 = "2" Or 運用形態 = "3") And 入出2.Checked = True Then 県_市町村 = "保険者からのデータを読み込みます。（報告書形式）"

        ' The first non-empty candidate wins, in the order the nested checks test them. If none is
        ' set, 処理1 is cleared. Example: mode "2" with 入出2 shows the message for reading insurer
        ' data.
        If 市町村_県 <> "" Then
            処理1.Text = 市町村_県
        Else
            If 市町村_保険者1 <> "" Then
                処理1.Text = 市町村_保険者1
            Else
                If 市町村_保険者2 <> "" Then
                    処理1.Text = 市町村_保険者2
                Else
                    If 県_保険者1 <> "" Then
                        処理1.Text = 県_保険者1
                    Else
                        If 県_保険者2 <> "" Then
                            処理1.Text = 県_保険者2
                        Else
                            If 県_市町村 <> "" Then
                                処理1.Text = 県_市町村
                            Else
                                If 保険者_市町村 <> "" Then
                                    処理1.Text = 保険者_市町村
                                Else
                                    処理1.Text = ""
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

    End Sub

    Protected Sub 終了_Click(sender As Object, e As EventArgs) Handles 終了.Click
        ' menu is set from the session on the first load, so this returns to the menu page that
        ' opened this one.
        Response.Redirect(Me.menu.Value)
    End Sub

    ''' <summary>
    ''' Turns the mode, direction, compressed and network choices into the checked and enabled state
    ''' of the insurer, form and table controls. It always ends with SKIP_FLG False, even when its
    ''' caller had set it True.
    ''' </summary>
    Private Sub HOUKOKU_CHK()

        '報告の運用形態による制約
        '運用形態　為政者　　市町村	　　都道府県
        '①　　　　県のみ　　他の運用なし
        '②　　　　県市町村	  為政者選択可　　　為政者選択可
        '		 	しかない場合
        '③　　　　県市町村　　為政者固定　　　　県市町村どちらかネットワーク
        '	      	ネットワーク	ネットワーク

        'チェック処理による制約
        '		市町村		都道府県	保険者1		保険者2		様式1		様式2
        '		市町村モードにかかわらずチェック後自動変化するもの
        '
        '抽出処理による制約
        '		圧縮ファイル	保険者1		保険者2		様式1		様式2
        '		市町村モードにかかわらず抽出処理選択時に自動変化する
        '		ものでIOモード依存のものは自動変化
        Me.SKIP_FLG = True
        ' Mode "1" always reports a single insurer. Otherwise, output with a compressed file means
        ' a single insurer, and input means all insurers. Any other case keeps the user's choice.
        Dim OPE_JKE As String = 運用.Value

        Dim IO_OUT As Boolean = 入出1.Checked
        Dim IO_IN As Boolean = 入出2.Checked

        'チェック処理による制約
        '保険者1
        If OPE_JKE = "1" Then
            Me.保険者1.Checked = True : Me.保険者2.Checked = False
        ElseIf 圧縮ファイル.Checked And IO_OUT Then
            Me.保険者1.Checked = True : Me.保険者2.Checked = False
        ElseIf IO_IN Then
            Me.保険者1.Checked = False : Me.保険者2.Checked = True
        End If

        '保険者CD表示
        If 保険者1.Checked Then
            ' The insurer code comes from the saved session value, not the text box, for example
            ' "7" becomes "007". With all insurers it is blank.
            HCD.Text = Val(Me.HCD_SV.Value).ToString("000")
        Else
            HCD.Text = ""
        End If
        '保険者名表示
        If 保険者1.Checked Then
            ' The name is looked up with the saved prefecture and insurer codes, the same ones
            ' used for HCD above.
            HNAME.Text = cm.Refer("保険者マスタ", "HNM", "TCD=" & Val(Me.TCD_SV.Value) & " AND HCD=" & Val(Me.HCD_SV.Value), "")
        Else
            HNAME.Text = ""
        End If
        '様式1
        '県ﾈｯﾄﾜｰｸ報告一括の場合様式1のみ
        If (IO_IN Or 圧縮ファイル.Checked Or ﾈｯﾄﾜｰｸ報告.Checked) Then
            ' Input, a compressed file or network reporting allow only 様式1, so 様式2 is cleared
            ' here.
            Me.様式1.Checked = True : Me.様式2.Checked = False
        End If

        '月報A表
        If Me.様式1.Checked = True Then
            ' Under 様式1, tables A, B, C, E and F are checked only for insurer codes 1 to 887 or a
            ' blank code. Val("") is 0, so the blank case needs its own test. For example, "900"
            ' unchecks them, while a blank code (all insurers) checks them.
            If (Val(HCD.Text) >= 1 And Val(HCD.Text) <= 887) Or
                    HCD.Text.Trim = "" Then
                Me.月報Ａ表.Checked = True
            Else
                Me.月報Ａ表.Checked = False
            End If
        Else
            Me.月報Ａ表.Checked = False
        End If
        '月報B表
        If Me.様式1.Checked = True Then
            If (Val(HCD.Text) >= 1 And Val(HCD.Text) <= 887) Or
                    HCD.Text.Trim = "" Then
                Me.月報Ｂ表.Checked = True
            Else
                Me.月報Ｂ表.Checked = False
            End If
        Else
            Me.月報Ｂ表.Checked = False
        End If
        '月報C表
        If Me.様式1.Checked = True Then
            If (Val(HCD.Text) >= 1 And Val(HCD.Text) <= 887) Or
                    HCD.Text.Trim = "" Then
                Me.月報Ｃ表.Checked = True
            Else
                Me.月報Ｃ表.Checked = False
            End If
        Else
            Me.月報Ｃ表.Checked = False
        End If
        '月報D表
        Me.月報Ｄ表.Checked = False
        '月報E表
        If Me.様式1.Checked = True Then
            If (Val(HCD.Text) >= 1 And Val(HCD.Text) <= 887) Or
                    HCD.Text.Trim = "" Then
                Me.月報Ｅ表.Checked = True
            Else
                Me.月報Ｅ表.Checked = False
            End If
        Else
            Me.月報Ｅ表.Checked = False
        End If
        '月報F表
        If Me.様式1.Checked = True Then
            If (Val(HCD.Text) >= 1 And Val(HCD.Text) <= 887) Or
                    HCD.Text.Trim = "" Then
                Me.月報Ｆ表.Checked = True
            Else
                Me.月報Ｆ表.Checked = False
            End If
        Else
            Me.月報Ｆ表.Checked = False
        End If


        '状況票更新区分
        If Me.入出2.Checked = True Or Me.月報Ｅ表.Checked = False Then
            ' Input, or an unchecked table E, forces update type 2. Type 1 can only remain for
            ' output with E checked.
            Me.状況2.Checked = True : Me.状況1.Checked = False
        End If

        '入出力
        If ﾈｯﾄﾜｰｸ報告.Checked = False Or (OPE_JKE = "3" And ﾈｯﾄﾜｰｸ報告.Checked = False) Then
            入出1.Enabled = True : 入出2.Enabled = True
        Else
            入出1.Enabled = False : 入出2.Enabled = False
        End If
        '保険者選択ボタン表示
        If (OPE_JKE = "2" Or OPE_JKE = "3") And 入出1.Checked = True And
                圧縮ファイル.Checked = False Then
            保険者1.Enabled = True : 保険者2.Enabled = True
        Else
            保険者1.Enabled = False : 保険者2.Enabled = False
        End If
        '帳票選択
        If 入出1.Checked = True And 圧縮ファイル.Checked = False And
                ﾈｯﾄﾜｰｸ報告.Checked = False Then
            様式1.Enabled = True : 様式2.Enabled = True
        Else
            様式1.Enabled = False : 様式2.Enabled = False
        End If
        '様式2の場合個々にON
        '月報A
        If Me.様式2.Checked = True And
                       ((Val(HCD.Text) >= 1 And Val(HCD.Text) <= 887) Or
                    HCD.Text.Trim = "") Then
            ' Under 様式2, each table can be toggled only for codes 1 to 887 or a blank code. Under
            ' 様式1 they stay locked to the values set above.
            Me.月報Ａ表.Enabled = True
        Else
            Me.月報Ａ表.Enabled = False
        End If
        '月報B
        If (Me.様式2.Checked = True And
                       ((Val(HCD.Text) >= 1 And Val(HCD.Text) <= 887) Or
                    HCD.Text.Trim = "")) Or
            (Me.様式1.Checked = True And 入出1.Checked = True) Then
            ' B is also enabled for output under 様式1, so it is the one table a user can change
            ' there.
            Me.月報Ｂ表.Enabled = True
        Else
            Me.月報Ｂ表.Enabled = False
        End If
        '月報C
        If Me.様式2.Checked = True And
                       ((Val(HCD.Text) >= 1 And Val(HCD.Text) <= 887) Or
                    HCD.Text.Trim = "") Then
            Me.月報Ｃ表.Enabled = True
        Else
            Me.月報Ｃ表.Enabled = False
        End If
        '月報D
        Me.月報Ｄ表.Enabled = False
        '月報E
        If Me.様式2.Checked = True And
                  ((Val(HCD.Text) >= 1 And Val(HCD.Text) <= 887) Or
                   HCD.Text.Trim = "") Then
            Me.月報Ｅ表.Enabled = True
        Else
            Me.月報Ｅ表.Enabled = False
        End If
        '月報Ｆ
        If Me.様式2.Checked = True And
                  ((Val(HCD.Text) >= 1 And Val(HCD.Text) <= 887) Or
                   HCD.Text.Trim = "") Then
            Me.月報Ｆ表.Enabled = True
        Else
            Me.月報Ｆ表.Enabled = False
        End If

        '状況票更新区分
        If 入出1.Checked = True And 月報Ｅ表.Checked = True Then
            ' Update type can only be changed for output with table E checked, matching the
            ' forcing rule above.
            Me.状況1.Enabled = True : Me.状況2.Enabled = True
        Else
            Me.状況1.Enabled = False : Me.状況2.Enabled = False
        End If


        If Me.様式2.Checked = True And
                  ((Val(HCD.Text) >= 1 And Val(HCD.Text) <= 887) Or
                   HCD.Text.Trim = "") Then
            ' V, N, U and W are not checked here and keep their state. Only their enabled flag
            ' follows the 様式2 and code-range rule.
            Me.月報Ｖ表.Enabled = True : Me.月報Ｎ表.Enabled = True
            Me.月報Ｕ表.Enabled = True : Me.月報Ｗ表.Enabled = True
        Else
            Me.月報Ｖ表.Enabled = False : Me.月報Ｎ表.Enabled = False
            Me.月報Ｕ表.Enabled = False : Me.月報Ｗ表.Enabled = False
        End If

        Me.SKIP_FLG = False
    End Sub

    Protected Sub 圧縮ファイル_CheckedChanged(sender As Object, e As EventArgs) Handles 圧縮ファイル.CheckedChanged
        ' Guarded by SKIP_FLG, so the handler does nothing while another routine holds the flag.
        If Me.SKIP_FLG Then Exit Sub
        Me.SKIP_FLG = True
        Dim OPE_JKE As String = Me.運用.Value
        ' Sets the direction to fit the mode: network reporting in modes "1" and "3" forces
        ' output, and a compressed file in mode "2" forces input. HOUKOKU_CHK then applies the
        ' dependent rules.
        If OPE_JKE = "1" And Me.ﾈｯﾄﾜｰｸ報告.Checked Then
            Me.入出1.Checked = True : Me.入出2.Checked = False
        Else
            If OPE_JKE = "2" And Me.圧縮ファイル.Checked Then
                Me.入出1.Checked = False : Me.入出2.Checked = True
            Else
                If OPE_JKE = "3" And Me.ﾈｯﾄﾜｰｸ報告.Checked Then
                    Me.入出1.Checked = True : Me.入出2.Checked = False
                End If
            End If
        End If
        HOUKOKU_CHK()
        MES_DSP()
        ' HOUKOKU_CHK has already cleared the flag. This line only confirms it for the caller.
        Me.SKIP_FLG = False
    End Sub

    Protected Sub ﾈｯﾄﾜｰｸ報告_CheckedChanged(sender As Object, e As EventArgs) Handles ﾈｯﾄﾜｰｸ報告.CheckedChanged
        If Me.SKIP_FLG Then Exit Sub
        Me.SKIP_FLG = True
        ' Unlike the other handlers, this one does not refresh the 処理1 text.
        HOUKOKU_CHK()
        Me.SKIP_FLG = False
    End Sub

    Protected Sub 入出1_CheckedChanged(sender As Object, e As EventArgs) Handles 入出1.CheckedChanged
        If Me.SKIP_FLG Then Exit Sub
        Me.SKIP_FLG = True
        ' Re-enables the compressed option that choosing input disables in modes other than "1".
        Me.圧縮ファイル.Enabled = True
        HOUKOKU_CHK()
        MES_DSP()
        Me.SKIP_FLG = False
    End Sub

    Protected Sub 入出2_CheckedChanged(sender As Object, e As EventArgs) Handles 入出2.CheckedChanged
        If Me.SKIP_FLG Then Exit Sub
        Me.SKIP_FLG = True
        ' In any mode but "1", input forces a compressed file, locks that choice and turns off
        ' network reporting before the dependent rules run.
        If Me.運用.Value <> 1 Then
            Me.圧縮ファイル.Checked = True
            Me.圧縮ファイル.Enabled = False
            Me.ﾈｯﾄﾜｰｸ報告.Checked = False
        End If
        HOUKOKU_CHK()
        MES_DSP()
        Me.SKIP_FLG = False
    End Sub

    Protected Sub 保険者1_CheckedChanged(sender As Object, e As EventArgs) Handles 保険者1.CheckedChanged
        ' No SKIP_FLG guard here. HOUKOKU_CHK may at once override the click, for example mode "1"
        ' puts 保険者1 back on.
        HOUKOKU_CHK()
        MES_DSP()
    End Sub

    Protected Sub 保険者2_CheckedChanged(sender As Object, e As EventArgs) Handles 保険者2.CheckedChanged
        HOUKOKU_CHK()
        MES_DSP()
    End Sub

    Protected Sub 様式1_CheckedChanged(sender As Object, e As EventArgs) Handles 様式1.CheckedChanged
        If Me.SKIP_FLG Then Exit Sub
        Me.SKIP_FLG = True

        ' 様式1 checks every table except D and locks all but B, so B is the only table that can be
        ' left out.
        Me.月報Ａ表.Checked = True
        Me.月報Ｂ表.Checked = True
        Me.月報Ｃ表.Checked = True
        Me.月報Ｄ表.Checked = False
        Me.月報Ｅ表.Checked = True
        Me.月報Ｆ表.Checked = True

        Me.月報Ｖ表.Checked = True
        Me.月報Ｎ表.Checked = True
        Me.月報Ｕ表.Checked = True
        Me.月報Ｗ表.Checked = True


        Me.月報Ａ表.Enabled = False
        Me.月報Ｂ表.Enabled = True
        Me.月報Ｃ表.Enabled = False
        Me.月報Ｄ表.Enabled = False
        Me.月報Ｅ表.Enabled = False
        Me.月報Ｆ表.Enabled = False

        ' Update type is left enabled here. A later HOUKOKU_CHK still limits it to output with
        ' table E checked.
        Me.状況1.Enabled = True
        Me.状況2.Enabled = True

        Me.月報Ｖ表.Enabled = False
        Me.月報Ｎ表.Enabled = False
        Me.月報Ｕ表.Enabled = False
        Me.月報Ｗ表.Enabled = False
        MES_DSP()
        Me.SKIP_FLG = False
    End Sub

    Protected Sub 様式2_CheckedChanged(sender As Object, e As EventArgs) Handles 様式2.CheckedChanged
        If Me.SKIP_FLG Then Exit Sub
        Me.SKIP_FLG = True

        ' 様式2 clears every table so the user picks them one by one. Update type is fixed to 2
        ' until table E is checked.
        Me.月報Ａ表.Checked = False
        Me.月報Ｂ表.Checked = False
        Me.月報Ｃ表.Checked = False
        Me.月報Ｄ表.Checked = False
        Me.月報Ｅ表.Checked = False
        Me.月報Ｆ表.Checked = False

        Me.月報Ｖ表.Checked = False
        Me.月報Ｎ表.Checked = False
        Me.月報Ｕ表.Checked = False
        Me.月報Ｗ表.Checked = False


        Me.月報Ａ表.Enabled = True
        Me.月報Ｂ表.Enabled = True
        Me.月報Ｃ表.Enabled = True
        Me.月報Ｄ表.Enabled = False
        Me.月報Ｅ表.Enabled = True
        Me.月報Ｆ表.Enabled = True

        Me.状況1.Checked = False
        Me.状況2.Checked = True
        Me.状況1.Enabled = False
        Me.状況2.Enabled = False

        Me.月報Ｖ表.Enabled = True
        Me.月報Ｎ表.Enabled = True
        Me.月報Ｕ表.Enabled = True
        Me.月報Ｗ表.Enabled = True
        MES_DSP()
        Me.SKIP_FLG = False
    End Sub

    Protected Sub 月報Ｅ表_CheckedChanged(sender As Object, e As EventArgs) Handles 月報Ｅ表.CheckedChanged
        ' SKIP_FLG is set without being tested, so this runs even while another handler holds the
        ' flag. It ends False either way.
        Me.SKIP_FLG = True
        ' Only the enabled state follows E here. The checked update type is left to HOUKOKU_CHK.
        If Me.月報Ｅ表.Checked Then
            Me.状況1.Enabled = True : Me.状況2.Enabled = True
        Else
            Me.状況1.Enabled = False : Me.状況2.Enabled = False
        End If
        Me.SKIP_FLG = False
    End Sub


End Class
End Namespace
