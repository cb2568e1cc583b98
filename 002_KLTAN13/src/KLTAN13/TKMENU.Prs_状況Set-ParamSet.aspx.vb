' Builds the insurer-menu screen state: it reads one status row for the current month, prefecture
' and insurer, colors the three status panels and two arrows, and records progress in g状況f. It
' also enables or disables the per-item buttons, presence labels, SEL_nnn checkboxes and
' month-range boxes according to the selected processing mode. Each radio change and each
' insurer-code change passes through Prs_ボタンCtrl, which first disables everything and then
' re-enables only what the mode allows. Prs_ParamSet packs the screen selections into pm, stores
' it in Session("Param"), and copies it back into the page fields.
Imports System.Data.Odbc
Imports System.Drawing
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace KLTAN13
Partial Public Class TKMENU
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Finds the progress stage of the current month, prefecture and insurer and shows it on the
    ''' three status panels and two arrows. The row flags are tested in a fixed order: 完了f first,
    ''' then 更新f, then 画面f. g状況f(1..3) ends up as 1,1,1 or 1,1,0 or 1,0,0. When no row exists, one
    ''' is requested from tan.TKS作 and the first-stage display is shown.
    ''' </summary>
    Private Sub Prs_状況Set()

        Dim OdbcDS As OdbcDataReader = Nothing
        Dim wSel As String = ""
        Dim odbc As New OdbcDbIf
        ' True while the connection is open and not yet closed on the normal path, so the Finally
        ' block knows whether it still has to disconnect and dispose the reader.
        Dim wAtoCls As Boolean = False
        Dim i As Integer

        ' Only rows with DIV = 1 are read. The month is quoted and the two codes are inserted as
        ' bare numbers. When several rows match, only the first one read is used.
        wSel = "Select"
        wSel = wSel & " *"
        wSel = wSel & " From 東単状況F"
        wSel = wSel & " Where TUKI ='" & gﾈﾝｹﾞﾂ & "'"
        wSel = wSel & "   And TCD =" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        wSel = wSel & "   And HCD =" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        wSel = wSel & "   And DIV = 1"
        wSel = wSel & ";"

        ' Clears all eleven entries, 0 through 10, so no stage left from an earlier insurer or
        ' month survives. Only entries 1 to 3 are set again below.
        For i = 0 To 10
            g状況f(i) = 0
        Next

        Try
            odbc.Connect("kokuho")
            wAtoCls = True
            ' The reader is assigned before anything can throw on the result, so the Finally block
            ' can dispose it. If ExecuteSql2 itself throws, OdbcDS stays Nothing and the Finally
            ' block skips it.
            OdbcDS = odbc.ExecuteSql2(wSel, -1)
            If OdbcDS.HasRows Then
                ' Only the first row is read. The three branches below all read flags from it.
                OdbcDS.Read()

                ' The check timestamp is shown only when the column holds a parsable date. The
                ' date is passed to cm.GetWareki as a yyyyMMdd string, and the result is followed
                ' by 年, the month and day, and the raw time column. Any other value blanks the
                ' label.
                If IsDate(OdbcDS("ﾁｪｯｸ日付")) Then
                    ﾁｪｯｸ日時.Text = "" & cm.GetWareki(Format(OdbcDS("ﾁｪｯｸ日付"), "yyyyMMdd").ToString) & "年" & Format(OdbcDS("ﾁｪｯｸ日付"), "M月d日 ") & OdbcDS("ﾁｪｯｸ時間").ToString
                Else
                    ﾁｪｯｸ日時.Text = ""
                End If
                ' Same formatting as the check timestamp, applied to the print date and time
                ' columns. A missing or invalid date blanks the label.
                If IsDate(OdbcDS("印刷日付")) Then
                    印刷日時.Text = "" & cm.GetWareki(Format(OdbcDS("印刷日付"), "yyyyMMdd").ToString) & "年" & Format(OdbcDS("印刷日付"), "M月d日 ") & OdbcDS("印刷時間").ToString
                Else
                    印刷日時.Text = ""
                End If

                ' 完了f takes priority: a completed row shows the final-stage colors even if 更新f or
                ' 画面f are also set.
                If OdbcDS("完了f") = 1 Then
                    状況1.BackColor = System.Drawing.Color.FromArgb(255, 237, 169)
                    状況2.BackColor = System.Drawing.Color.FromArgb(255, 237, 169)
                    状況3.BackColor = System.Drawing.Color.FromArgb(135, 206, 235)
                    状況1.ForeColor = System.Drawing.Color.FromArgb(128, 0, 0)
                    状況2.ForeColor = System.Drawing.Color.FromArgb(128, 0, 0)
                    状況3.ForeColor = System.Drawing.Color.FromArgb(0, 0, 255)
                    矢1.BackColor = System.Drawing.Color.FromArgb(255, 237, 169)
                    矢2.BackColor = System.Drawing.Color.FromArgb(255, 237, 169)
                    矢1.ForeColor = System.Drawing.Color.FromArgb(128, 0, 0)
                    矢2.ForeColor = System.Drawing.Color.FromArgb(128, 0, 0)
                    矢1.Text = "▼"
                    矢2.Text = "▼"

                    ' Marks all three stages reached. The Exit Sub skips the normal-path
                    ' Disconnect, so the Finally block closes the connection because wAtoCls is
                    ' still True.
                    g状況f(1) = 1
                    g状況f(2) = 1
                    g状況f(3) = 1
                    Exit Sub

                ElseIf OdbcDS("更新f") = 1 Then
                    状況1.BackColor = System.Drawing.Color.FromArgb(135, 206, 235)
                    状況2.BackColor = System.Drawing.Color.FromArgb(135, 206, 235)
                    状況3.BackColor = System.Drawing.Color.FromArgb(255, 237, 169)
                    状況1.ForeColor = System.Drawing.Color.FromArgb(0, 0, 255)
                    状況2.ForeColor = System.Drawing.Color.FromArgb(0, 0, 255)
                    状況3.ForeColor = System.Drawing.Color.FromArgb(0, 128, 0)
                    矢1.BackColor = System.Drawing.Color.FromArgb(255, 237, 169)
                    矢2.BackColor = System.Drawing.Color.FromArgb(255, 237, 169)
                    矢1.ForeColor = System.Drawing.Color.FromArgb(128, 0, 0)
                    矢2.ForeColor = System.Drawing.Color.FromArgb(0, 128, 0)
                    矢1.Text = "OR"
                    矢2.Text = "▽"

                    ' Marks stages 1 and 2 reached. The Exit Sub leaves cleanup to the Finally
                    ' block, as in the completed case.
                    g状況f(1) = 1
                    g状況f(2) = 1
                    g状況f(3) = 0
                    Exit Sub

                ElseIf OdbcDS("画面f") = 1 Or OdbcDS("画面f") = 0 Then
                    状況1.BackColor = System.Drawing.Color.FromArgb(135, 206, 235)
                    状況2.BackColor = System.Drawing.Color.FromArgb(255, 237, 169)
                    状況3.BackColor = System.Drawing.Color.FromArgb(255, 237, 169)
                    状況1.ForeColor = System.Drawing.Color.FromArgb(0, 0, 255)
                    状況2.ForeColor = System.Drawing.Color.FromArgb(0, 128, 0)
                    状況3.ForeColor = System.Drawing.Color.FromArgb(0, 128, 0)
                    矢1.BackColor = System.Drawing.Color.FromArgb(255, 237, 169)
                    矢2.BackColor = System.Drawing.Color.FromArgb(255, 237, 169)
                    矢1.ForeColor = System.Drawing.Color.FromArgb(0, 128, 0)
                    矢2.ForeColor = System.Drawing.Color.FromArgb(0, 128, 0)
                    矢1.Text = "▽"
                    矢2.Text = "▽"


                    ' Marks only the first stage. A 画面f value of either 0 or 1 lands here. Any
                    ' other value matches no branch, so the panels keep their previous colors and
                    ' g状況f stays all zero before the normal-path cleanup runs.
                    g状況f(1) = 1
                    g状況f(2) = 0
                    g状況f(3) = 0
                    Exit Sub

                End If

            Else
                ' With no status row, a row is requested from tan.TKS作 with a final argument of 0.
                ' If that returns False, a message is shown and the method leaves, with the
                ' Finally block closing the connection.
                If Not tan.TKS作(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, 0) Then
                    JMsgBox("状況ファイル", "作成に失敗しました。")
                    Exit Sub
                End If

                状況1.BackColor = System.Drawing.Color.FromArgb(135, 206, 235)
                状況2.BackColor = System.Drawing.Color.FromArgb(255, 237, 169)
                状況3.BackColor = System.Drawing.Color.FromArgb(255, 237, 169)
                状況1.ForeColor = System.Drawing.Color.FromArgb(0, 0, 255)
                状況2.ForeColor = System.Drawing.Color.FromArgb(0, 128, 0)
                状況3.ForeColor = System.Drawing.Color.FromArgb(0, 128, 0)
                矢1.BackColor = System.Drawing.Color.FromArgb(255, 237, 169)
                矢2.BackColor = System.Drawing.Color.FromArgb(255, 237, 169)
                矢1.ForeColor = System.Drawing.Color.FromArgb(0, 128, 0)
                矢2.ForeColor = System.Drawing.Color.FromArgb(0, 128, 0)
                矢1.Text = "▽"
                矢2.Text = "▽"

                ' Sets the same stage flags as the 画面f branch, so a freshly created row behaves as
                ' first stage only.
                g状況f(1) = 1
                g状況f(2) = 0
                g状況f(3) = 0

            End If
            ' Normal-path cleanup. Clearing wAtoCls afterwards stops the Finally block from
            ' disconnecting and disposing a second time.
            odbc.Disconnect()
            wAtoCls = False
            OdbcDS.Dispose()

        Catch ex As Exception
            ' Errors are not rethrown: the message is shown and the panels keep whatever was set
            ' before the failure.
            JMsgBox("状況Set", ex.Message)

        Finally
            ' Runs only when an Exit Sub or an exception left the connection open. The reader may
            ' still be Nothing if the query failed.
            If wAtoCls Then
                odbc.Disconnect()
                If OdbcDS IsNot Nothing Then OdbcDS.Dispose()
            End If
            ' The ODBC wrapper is disposed on every path, including the early exits.
            odbc.Dispose()

        End Try

    End Sub

    ''' <summary>
    ''' Enables every 様 button in black, shows every 有無 label, and enables the 一括処理 button. It also
    ''' makes the month range editable and enables all checkboxes SEL_001 through SEL_ followed by
    ''' 選択数 as three digits.
    ''' </summary>
    Private Sub Prs_ボタンCtrlOn()

        様V10.Enabled = True
        様V10.ForeColor = System.Drawing.Color.Black
        有無V10.Visible = True
        様V21.Enabled = True
        様V21.ForeColor = System.Drawing.Color.Black
        有無V21.Visible = True
        様V88A.Enabled = True
        様V88A.ForeColor = System.Drawing.Color.Black
        有無V88A.Visible = True
        様V88N.Enabled = True
        様V88N.ForeColor = System.Drawing.Color.Black
        有無V88N.Visible = True
        様V41.Enabled = True
        様V41.ForeColor = System.Drawing.Color.Black
        有無V41.Visible = True
        様V51.Enabled = True
        様V51.ForeColor = System.Drawing.Color.Black
        有無V51.Visible = True
        様V80.Enabled = True
        様V80.ForeColor = System.Drawing.Color.Black
        有無V80.Visible = True
        様V81.Enabled = True
        様V81.ForeColor = System.Drawing.Color.Black
        有無V81.Visible = True
        様V82N.Enabled = True
        様V82N.ForeColor = System.Drawing.Color.Black
        有無V82N.Visible = True
        様V82A.Enabled = True
        様V82A.ForeColor = System.Drawing.Color.Black
        有無V82A.Visible = True
        様V86.Enabled = True
        様V86.ForeColor = System.Drawing.Color.Black
        有無V86.Visible = True
        様V87.Enabled = True
        様V87.ForeColor = System.Drawing.Color.Black
        有無V87.Visible = True
        様V88.Enabled = True
        様V88.ForeColor = System.Drawing.Color.Black
        有無V88.Visible = True
        様V89A.Enabled = True
        様V89A.ForeColor = System.Drawing.Color.Black
        有無V89A.Visible = True
        様V89N.Enabled = True
        様V89N.ForeColor = System.Drawing.Color.Black
        有無V89N.Visible = True
        様N10.Enabled = True
        様N10.ForeColor = System.Drawing.Color.Black
        有無N10.Visible = True
        様N21.Enabled = True
        様N21.ForeColor = System.Drawing.Color.Black
        有無N21.Visible = True
        様N88A.Enabled = True
        様N88A.ForeColor = System.Drawing.Color.Black
        有無N88A.Visible = True
        様N88N.Enabled = True
        様N88N.ForeColor = System.Drawing.Color.Black
        有無N88N.Visible = True
        様N41.Enabled = True
        様N41.ForeColor = System.Drawing.Color.Black
        有無N41.Visible = True
        様N51.Enabled = True
        様N51.ForeColor = System.Drawing.Color.Black
        有無N51.Visible = True
        様N80.Enabled = True
        様N80.ForeColor = System.Drawing.Color.Black
        有無N80.Visible = True
        様N81.Enabled = True
        様N81.ForeColor = System.Drawing.Color.Black
        有無N81.Visible = True
        様N82N.Enabled = True
        様N82N.ForeColor = System.Drawing.Color.Black
        有無N82N.Visible = True
        様N82A.Enabled = True
        様N82A.ForeColor = System.Drawing.Color.Black
        有無N82A.Visible = True
        様N86.Enabled = True
        様N86.ForeColor = System.Drawing.Color.Black
        有無N86.Visible = True
        様N87.Enabled = True
        様N87.ForeColor = System.Drawing.Color.Black
        有無N87.Visible = True
        様N88.Enabled = True
        様N88.ForeColor = System.Drawing.Color.Black
        有無N88.Visible = True
        様N89A.Enabled = True
        様N89A.ForeColor = System.Drawing.Color.Black
        有無N89A.Visible = True
        様N89N.Enabled = True
        様N89N.ForeColor = System.Drawing.Color.Black
        有無N89N.Visible = True
        一括処理.Enabled = True
        一括処理.ForeColor = System.Drawing.Color.Navy

        開始月.ReadOnly = False
        終了月.ReadOnly = False
        開始月.BackColor = Color.White
        終了月.BackColor = Color.White

        Dim i As Integer
        ' Each checkbox is located by a zero-padded name, so for i = 7 it looks up SEL_007. Every
        ' name up to 選択数 must exist on the page for the CType cast to yield a control.
        For i = 1 To 選択数
            CType(Me.Page.FindControl("SEL_" & i.ToString("000")), CheckBox).Enabled = True
        Next


    End Sub
    ''' <summary>
    ''' Mirror of Prs_ボタンCtrlOn. It disables and grays every 様 button and hides every 有無 label. It
    ''' also makes the month boxes read-only with a pale yellow background and disables every
    ''' checkbox. Prs_ボタンCtrl calls it first as a baseline.
    ''' </summary>
    Private Sub Prs_ボタンCtrlOff()

        様V10.Enabled = False
        様V10.ForeColor = System.Drawing.Color.Gray
        有無V10.Visible = False
        様V21.Enabled = False
        様V21.ForeColor = System.Drawing.Color.Gray
        有無V21.Visible = False
        様V88A.Enabled = False
        様V88A.ForeColor = System.Drawing.Color.Gray
        有無V88A.Visible = False
        様V88N.Enabled = False
        様V88N.ForeColor = System.Drawing.Color.Gray
        有無V88N.Visible = False
        様V41.Enabled = False
        様V41.ForeColor = System.Drawing.Color.Gray
        有無V41.Visible = False
        様V51.Enabled = False
        様V51.ForeColor = System.Drawing.Color.Gray
        有無V51.Visible = False
        様V80.Enabled = False
        様V80.ForeColor = System.Drawing.Color.Gray
        有無V80.Visible = False
        様V81.Enabled = False
        様V81.ForeColor = System.Drawing.Color.Gray
        有無V81.Visible = False
        様V82N.Enabled = False
        様V82N.ForeColor = System.Drawing.Color.Gray
        有無V82N.Visible = False
        様V82A.Enabled = False
        様V82A.ForeColor = System.Drawing.Color.Gray
        有無V82A.Visible = False
        様V86.Enabled = False
        様V86.ForeColor = System.Drawing.Color.Gray
        有無V86.Visible = False
        様V87.Enabled = False
        様V87.ForeColor = System.Drawing.Color.Gray
        有無V87.Visible = False
        様V88.Enabled = False
        様V88.ForeColor = System.Drawing.Color.Gray
        有無V88.Visible = False
        様V89A.Enabled = False
        様V89A.ForeColor = System.Drawing.Color.Gray
        有無V89A.Visible = False
        様V89N.Enabled = False
        様V89N.ForeColor = System.Drawing.Color.Gray
        有無V89N.Visible = False
        様N10.Enabled = False
        様N10.ForeColor = System.Drawing.Color.Gray
        有無N10.Visible = False
        様N21.Enabled = False
        様N21.ForeColor = System.Drawing.Color.Gray
        有無N21.Visible = False
        様N88A.Enabled = False
        様N88A.ForeColor = System.Drawing.Color.Gray
        有無N88A.Visible = False
        様N88N.Enabled = False
        様N88N.ForeColor = System.Drawing.Color.Gray
        有無N88N.Visible = False
        様N41.Enabled = False
        様N41.ForeColor = System.Drawing.Color.Gray
        有無N41.Visible = False
        様N51.Enabled = False
        様N51.ForeColor = System.Drawing.Color.Gray
        有無N51.Visible = False
        様N80.Enabled = False
        様N80.ForeColor = System.Drawing.Color.Gray
        有無N80.Visible = False
        様N81.Enabled = False
        様N81.ForeColor = System.Drawing.Color.Gray
        有無N81.Visible = False
        様N82N.Enabled = False
        様N82N.ForeColor = System.Drawing.Color.Gray
        有無N82N.Visible = False
        様N82A.Enabled = False
        様N82A.ForeColor = System.Drawing.Color.Gray
        有無N82A.Visible = False
        様N86.Enabled = False
        様N86.ForeColor = System.Drawing.Color.Gray
        有無N86.Visible = False
        様N87.Enabled = False
        様N87.ForeColor = System.Drawing.Color.Gray
        有無N87.Visible = False
        様N88.Enabled = False
        様N88.ForeColor = System.Drawing.Color.Gray
        有無N88.Visible = False
        様N89A.Enabled = False
        様N89A.ForeColor = System.Drawing.Color.Gray
        有無N89A.Visible = False
        様N89N.Enabled = False
        様N89N.ForeColor = System.Drawing.Color.Gray
        有無N89N.Visible = False
        一括処理.Enabled = False
        一括処理.ForeColor = System.Drawing.Color.Gray

        開始月.ReadOnly = True
        終了月.ReadOnly = True
        開始月.BackColor = Color.FromArgb(255, 255, 192)
        終了月.BackColor = Color.FromArgb(255, 255, 192)

        Dim i As Integer
        ' All checkboxes are disabled, but their ticks are cleared only when 処理3 is not selected.
        ' This keeps the user's selection in that mode, so Prs_ボタンCtrl can re-enable the allowed
        ' ones with their ticks intact.
        For i = 1 To 選択数
            CType(Me.Page.FindControl("SEL_" & i.ToString("000")), CheckBox).Enabled = False
            If Not 処理3.Checked Then
                CType(Me.Page.FindControl("SEL_" & i.ToString("000")), CheckBox).Checked = False
            End If
        Next


    End Sub
    ''' <summary>
    ''' Recomputes the whole control state from the selected mode. It starts from the all-off
    ''' baseline and applies Prs_ClientCtrl. Then it turns back on only what the 処理 radios and the
    ''' g有無f1 flags permit, and finally sets the caption of the bulk button from SelStatus.
    ''' </summary>
    Private Sub Prs_ボタンCtrl()

        Prs_ボタンCtrlOff()
        Prs_ClientCtrl()    'クライアントコントロール

        ' An empty insurer code box is filled from the current insurer number, zero-padded to
        ' three digits (5 becomes 005). The matching name is then looked up in 保険者マスタ for the
        ' current prefecture.
        If HCD.Text = "" Then
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " And HCD = " & HCD.Text, "")
        End If

        ' 処理1 and 処理2 show every presence label. 処理3 and 処理4 show only the eight labels also
        ' handled in the g有無f1 block below.
        If 処理1.Checked Or 処理2.Checked Then '一括データ登録
            '有無文字色変更'組合と単組両方を対象とするので、全項目赤字とする
            有無V10.Visible = True
            有無V21.Visible = True
            有無V88A.Visible = True
            有無V88N.Visible = True
            有無V41.Visible = True
            有無V51.Visible = True
            有無V80.Visible = True
            有無V81.Visible = True
            有無V82N.Visible = True
            有無V82A.Visible = True
            有無V86.Visible = True
            有無V87.Visible = True
            有無V88.Visible = True
            ' The 89A and 89N labels appear only from a fixed month onward. The N-side check at
            ' the matching line below uses a later threshold than this V-side one.
            If gﾈﾝｹﾞﾂ >= "2023/05/01" Then
                有無V89A.Visible = True
                有無V89N.Visible = True
            End If
            有無N10.Visible = True
            有無N21.Visible = True
            有無N88A.Visible = True
            有無N88N.Visible = True
            有無N41.Visible = True
            有無N51.Visible = True
            有無N80.Visible = True
            有無N81.Visible = True
            有無N82N.Visible = True
            有無N82A.Visible = True
            有無N86.Visible = True
            有無N87.Visible = True
            有無N88.Visible = True
            If gﾈﾝｹﾞﾂ >= "2023/06/01" Then
                有無N89A.Visible = True
                有無N89N.Visible = True
            End If
        Else
            '有無文字色設定
            '単独処理の時点で組合の設定をマスクすると不都合な状態が発生するので中途半端な設定とする
            '（組合データを確認中に単組データが確定して再入力可能と見なされれば）
            有無V10.Visible = True
            有無V41.Visible = True
            有無V81.Visible = True
            有無V87.Visible = True

            有無N10.Visible = True
            有無N41.Visible = True
            有無N82N.Visible = True
            有無N88.Visible = True
        End If

        ' Only 処理1 re-enables the individual 様 buttons. 処理2 leaves them all disabled and enables
        ' only the bulk button.
        If 処理1.Checked Then
            様V10.Enabled = True
            様V10.ForeColor = System.Drawing.Color.Black
            様V21.Enabled = True
            様V21.ForeColor = System.Drawing.Color.Black
            様V88A.Enabled = True
            様V88A.ForeColor = System.Drawing.Color.Black
            様V88N.Enabled = True
            様V88N.ForeColor = System.Drawing.Color.Black
            様V41.Enabled = True
            様V41.ForeColor = System.Drawing.Color.Black
            様V51.Enabled = True
            様V51.ForeColor = System.Drawing.Color.Black
            様V80.Enabled = True
            様V80.ForeColor = System.Drawing.Color.Black
            様V81.Enabled = True
            様V81.ForeColor = System.Drawing.Color.Black
            様V82N.Enabled = True
            様V82N.ForeColor = System.Drawing.Color.Black
            様V82A.Enabled = True
            様V82A.ForeColor = System.Drawing.Color.Black
            様V86.Enabled = True
            様V86.ForeColor = System.Drawing.Color.Black
            様V87.Enabled = True
            様V87.ForeColor = System.Drawing.Color.Black
            様V88.Enabled = True
            様V88.ForeColor = System.Drawing.Color.Black
            ' The same month threshold as the V-side labels, so the 89A and 89N buttons become
            ' usable exactly when their labels appear.
            If gﾈﾝｹﾞﾂ >= "2023/05/01" Then
                様V89A.Enabled = True
                様V89A.ForeColor = System.Drawing.Color.Black
                様V89N.Enabled = True
                様V89N.ForeColor = System.Drawing.Color.Black
            End If
            様N10.Enabled = True
            様N10.ForeColor = System.Drawing.Color.Black
            様N21.Enabled = True
            様N21.ForeColor = System.Drawing.Color.Black
            様N88A.Enabled = True
            様N88A.ForeColor = System.Drawing.Color.Black
            様N88N.Enabled = True
            様N88N.ForeColor = System.Drawing.Color.Black
            様N41.Enabled = True
            様N41.ForeColor = System.Drawing.Color.Black
            様N51.Enabled = True
            様N51.ForeColor = System.Drawing.Color.Black
            様N80.Enabled = True
            様N80.ForeColor = System.Drawing.Color.Black
            様N81.Enabled = True
            様N81.ForeColor = System.Drawing.Color.Black
            様N82N.Enabled = True
            様N82N.ForeColor = System.Drawing.Color.Black
            様N82A.Enabled = True
            様N82A.ForeColor = System.Drawing.Color.Black
            様N86.Enabled = True
            様N86.ForeColor = System.Drawing.Color.Black
            様N87.Enabled = True
            様N87.ForeColor = System.Drawing.Color.Black
            様N88.Enabled = True
            様N88.ForeColor = System.Drawing.Color.Black
            ' Uses the later N-side threshold, matching the N-side labels.
            If gﾈﾝｹﾞﾂ >= "2023/06/01" Then
                様N89A.Enabled = True
                様N89A.ForeColor = System.Drawing.Color.Black
                様N89N.Enabled = True
                様N89N.ForeColor = System.Drawing.Color.Black
            End If
        End If

        ' In 処理3 and 処理4 each of the eight items is enabled only when its g有無f1 entry is 1. Its
        ' SEL_ checkbox is enabled as well, but only in 処理3.
        If 処理3.Checked Or 処理4.Checked Then
            If g有無f1(1) = 1 Then
                様V10.Enabled = True
                様V10.ForeColor = System.Drawing.Color.Black
                ' The checkbox number matches the g有無f1 index tested above, as in SEL_001 with
                ' entry 1. The same pairing holds for each item below.
                If 処理3.Checked Then
                    SEL_001.Enabled = True
                End If
            End If
            If g有無f1(5) = 1 Then
                様V41.Enabled = True
                様V41.ForeColor = System.Drawing.Color.Black
                If 処理3.Checked Then
                    SEL_005.Enabled = True
                End If
            End If
            If g有無f1(8) = 1 Then
                様V81.Enabled = True
                様V81.ForeColor = System.Drawing.Color.Black
                If 処理3.Checked Then
                    SEL_008.Enabled = True
                End If
            End If
            If g有無f1(12) = 1 Then
                様V87.Enabled = True
                様V87.ForeColor = System.Drawing.Color.Black
                If 処理3.Checked Then
                    SEL_012.Enabled = True
                End If
            End If
            If g有無f1(14) = 1 Then
                様N10.Enabled = True
                様N10.ForeColor = System.Drawing.Color.Black
                If 処理3.Checked Then
                    SEL_014.Enabled = True
                End If
            End If
            If g有無f1(18) = 1 Then
                様N41.Enabled = True
                様N41.ForeColor = System.Drawing.Color.Black
                If 処理3.Checked Then
                    SEL_018.Enabled = True
                End If
            End If
            If g有無f1(22) = 1 Then
                様N82N.Enabled = True
                様N82N.ForeColor = System.Drawing.Color.Black
                If 処理3.Checked Then
                    SEL_022.Enabled = True
                End If
            End If
            If g有無f1(26) = 1 Then
                様N88.Enabled = True
                様N88.ForeColor = System.Drawing.Color.Black
                If 処理3.Checked Then
                    SEL_026.Enabled = True
                End If
            End If

            ' Clears the tick on any checkbox that is still disabled after the flag checks. A
            ' selection kept by Prs_ボタンCtrlOff then survives only for items that are currently
            ' allowed.
            Dim i As Integer
            For i = 1 To 選択数
                If Not CType(Me.Page.FindControl("SEL_" & i.ToString("000")), CheckBox).Enabled Then
                    CType(Me.Page.FindControl("SEL_" & i.ToString("000")), CheckBox).Checked = False
                End If
            Next

        End If

        ' The bulk button is usable only in 処理2 and 処理3. The baseline leaves it disabled in 処理1
        ' and 処理4.
        If 処理2.Checked Or 処理3.Checked Then
            一括処理.Enabled = True
            一括処理.ForeColor = System.Drawing.Color.Navy
        End If
        ' Only 処理4 makes the start and end month boxes editable again.
        If 処理4.Checked Then
            開始月.ReadOnly = False
            終了月.ReadOnly = False
            開始月.BackColor = Color.White
            終了月.BackColor = Color.White
        End If


        ' SelStatus decides the caption: when it returns True the same button reads 選択処理,
        ' otherwise 一括処理.
        If SelStatus() Then                     '選択状態確認
            一括処理.Text = "選択処理"
        Else
            一括処理.Text = "一括処理"
        End If

    End Sub

#Region " ラジオボタン制御 "
    ''' <summary>
    ''' Each of the four mode radios and five 被保 radios only triggers a full recomputation. None of
    ''' them changes the state on its own, so Prs_ボタンCtrl alone defines what each mode shows.
    ''' </summary>
    Protected Sub 処理1_CheckedChanged(sender As Object, e As EventArgs) Handles 処理1.CheckedChanged
        Prs_ボタンCtrl()
    End Sub

    Protected Sub 処理2_CheckedChanged(sender As Object, e As EventArgs) Handles 処理2.CheckedChanged
        Prs_ボタンCtrl()
    End Sub
    Protected Sub 処理3_CheckedChanged(sender As Object, e As EventArgs) Handles 処理3.CheckedChanged
        Prs_ボタンCtrl()
    End Sub
    Protected Sub 処理4_CheckedChanged(sender As Object, e As EventArgs) Handles 処理4.CheckedChanged
        Prs_ボタンCtrl()
    End Sub

    ''' <summary>
    ''' The 被保 radios also redraw, although Prs_ボタンCtrl does not read them. Their choice is consumed
    ''' later by Prs_ParamSet as pm.gikbn1.
    ''' </summary>
    Protected Sub 被保1_CheckedChanged(sender As Object, e As EventArgs) Handles 被保1.CheckedChanged
        Prs_ボタンCtrl()
    End Sub
    Protected Sub 被保2_CheckedChanged(sender As Object, e As EventArgs) Handles 被保2.CheckedChanged
        Prs_ボタンCtrl()
    End Sub
    Protected Sub 被保3_CheckedChanged(sender As Object, e As EventArgs) Handles 被保3.CheckedChanged
        Prs_ボタンCtrl()
    End Sub
    Protected Sub 被保4_CheckedChanged(sender As Object, e As EventArgs) Handles 被保4.CheckedChanged
        Prs_ボタンCtrl()
    End Sub
    Protected Sub 被保5_CheckedChanged(sender As Object, e As EventArgs) Handles 被保5.CheckedChanged
        Prs_ボタンCtrl()
    End Sub
#End Region

    ''' <summary>
    ''' Applies a newly typed insurer code. The code is checked, stored in the page field and in
    ''' Session("Param"), and shown in padded form with its name. The presence and status data are
    ''' then reloaded and the controls redrawn.
    ''' </summary>
    Protected Sub HCD_TextChanged(sender As Object, e As EventArgs) Handles HCD.TextChanged

        ' Non-numeric input, or a number outside the Integer range, falls back to the current
        ' insurer number instead of failing at CInt.
        If Not IsNumeric(HCD.Text) OrElse Math.Round(CDbl(HCD.Text)) > Integer.MaxValue OrElse Math.Round(CDbl(HCD.Text)) < Integer.MinValue Then
            ' The fallback writes the current number back as text, so CInt below always receives a
            ' value inside the Integer range.
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        End If
        ' CInt rounds half to even, so 7.5 becomes 8 and 8.5 also becomes 8. The range check above
        ' uses Math.Round, which rounds the same way.
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = CInt(HCD.Text)
        pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = CInt(HCD.Text)
        ' Both the page field and pm get the new code, so the next page load from Session sees the
        ' same insurer.
        Session("Param") = pm
        ' Reformats the box to three digits, so 7 is shown as 007. This padded text is also what
        ' the name lookup on the next line uses.
        HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
        HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " And HCD = " & HCD.Text, "")

        ' Presence and status are reloaded before Prs_ボタンCtrl, which reads g有無f1 to decide which
        ' items to enable.
        Prs_有無Set()
        Prs_状況Set()
        Prs_ボタンCtrl()

    End Sub

    ''' <summary>
    ''' Fills pm with the selections for the next screen and saves it to Session. It then copies the
    ''' values back into the page fields, so both stay consistent. The caller passes the division
    ''' code as wDIV.
    ''' </summary>
    Private Sub Prs_ParamSet(ByVal wDIV As Integer)

        Dim wTukiCode As String

        ' Derives the year-start from the month: months 01 to 05 belong to the previous year, 06
        ' to 12 to the current one. For example, a March value in year Y gives (Y-1)/01/01, and a
        ' June value gives Y/01/01. Plain string comparison works because MM is always two digits.
        wTukiCode = pm.gﾈﾝｹﾞﾂ.ToString("MM")
        If wTukiCode >= "01" AndAlso wTukiCode <= "05" Then
            pm.gﾈﾝﾄﾞ = CStr(CDbl(Left(pm.gﾈﾝｹﾞﾂ, 4)) - 1) & "/01/01"
        ElseIf wTukiCode >= "06" AndAlso wTukiCode <= "12" Then
            pm.gﾈﾝﾄﾞ = Left(pm.gﾈﾝｹﾞﾂ, 4) & "/01/01"
        End If

        ' Maps the 被保 radios to codes 0, 5, 2, 3 and 4 in that order. If none is checked, gikbn1
        ' keeps its earlier value.
        If 被保1.Checked Then
            pm.gikbn1 = 0
        ElseIf 被保2.Checked Then
            pm.gikbn1 = 5
        ElseIf 被保3.Checked Then
            pm.gikbn1 = 2
        ElseIf 被保4.Checked Then
            pm.gikbn1 = 3
        ElseIf 被保5.Checked Then
            pm.gikbn1 = 4
        End If


        pm.gdiv = wDIV

        ' Records this page in gmenu and clears the three sub-menu entries and the remaining code
        ' fields, so no values left from an earlier screen are carried forward.
        pm.gmenu = "TKMENU.aspx"
        pm.gmenu1 = ""
        pm.gmenu2 = ""
        pm.gmenu3 = ""

        pm.gikbn2 = 0
        pm.gikbn3 = 0
        pm.gskbn1 = ""
        pm.gskbn2 = ""
        pm.gskbn3 = ""

        ' Session is written before the fields are copied back, so the page fields always match
        ' what was stored.
        Session("Param") = pm

        ' Every value carried in pm is mirrored into the page's own fields, including gﾈﾝﾄﾞ, which
        ' was just derived above.
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ
        gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ
        gdiv = pm.gdiv
        gikbn1 = pm.gikbn1
        gikbn2 = pm.gikbn2
        gikbn3 = pm.gikbn3
        gskbn1 = pm.gskbn1
        gskbn2 = pm.gskbn2
        gskbn3 = pm.gskbn3

    End Sub

End Class
End Namespace
