' Reads one status row from 東単状況F for the month, prefecture and insurer held in the page's
' g-fields, and shows how far that row has progressed. It colours four stage labels (状況1–4) and
' three arrow labels (矢1–3) and records the reached stages as 1/0 in g状況f(1..4), which other code
' in the class can read. When no row exists, it is first created through tan.TTS作. Two companion
' routines switch the whole monthly-selection area on or off together: month buttons, their 有無
' markers, 一括処理, the period text boxes and the SEL_nnn checkboxes.
Imports System.Data.Odbc
Imports System.Drawing
Imports System.Web.UI.WebControls

Namespace KLTAN13
Partial Public Class TGMENU
    Inherits System.Web.UI.Page


    '東単状況Ｆ取得
    Private Sub Prs_状況Set()
        ' Dr starts as Nothing so the Finally block can tell whether a reader was ever obtained
        ' before disposing it.
        Dim Dr As OdbcDataReader = Nothing
        Dim SqlTxt As String = ""
        ' One OdbcDbIf instance serves the whole routine and is always disposed in Finally,
        ' whichever path leaves the Try.
        Dim db As New OdbcDbIf    'SQLクラスインスタンス化
        ' dbOpen tracks whether Disconnect is still owed. It stays True on every Exit Sub inside
        ' the Try, so Finally closes the connection on those early exits.
        Dim dbOpen As Boolean = False

        'メニュー情報取得
        SqlTxt = "Select"
        ' Every column is selected because the code below reads the date, time and all four stage
        ' flags by name.
        SqlTxt &= " *"
        SqlTxt &= " From 東単状況F"
        ' TUKI is compared as a quoted string, while TCD and HCD are appended unquoted as numbers.
        ' The values come straight from gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ and gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.
        SqlTxt &= " Where TUKI ='" & gﾈﾝｹﾞﾂ & "'"
        SqlTxt &= "   And TCD =" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        SqlTxt &= "   And HCD =" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        ' DIV is fixed at 2, so only rows of that division are considered. The creation call in
        ' the no-row branch must produce a row this filter matches, or the next visit creates
        ' again.
        SqlTxt &= "   And DIV = 2"
        SqlTxt &= ";"

        ' All eleven slots, 0 to 10, are cleared before the query. Only 1–4 are set later, so slot
        ' 0 and 5–10 always end as 0, and every early-exit or error path leaves all slots at 0.
        For i As Integer = 0 To 10
            g状況f(i) = 0
        Next

        Try
            ' The connection name "kokuho" is passed as-is to OdbcDbIf.Connect.
            db.Connect("kokuho")   'DBオープン
            dbOpen = True
            ' The -1 argument means no skip count, as the trailing note says. Only the first row
            ' is read below, so duplicates for the same key are ignored.
            Dr = db.ExecuteSql2(SqlTxt, -1)     'ｽｷｯﾌﾟは指定なし
            If Dr.HasRows = True Then
                ' A single Read positions on the first row; HasRows already guaranteed it exists.
                Dr.Read()
                ' IsDate guards against a null or non-date value, which leaves the label blank. A
                ' valid date is passed to cm.GetWareki as an eight-digit yyyyMMdd string to get
                ' the Japanese-era year, then joined with "年", the month and day without zero
                ' padding from "M月d日 ", and the raw ﾁｪｯｸ時間 text.
                If IsDate(Dr("ﾁｪｯｸ日付")) = True Then
                    ﾁｪｯｸ日時.Text = cm.GetWareki(Format(Dr("ﾁｪｯｸ日付"), "yyyyMMdd").ToString) & "年" & Format(Dr("ﾁｪｯｸ日付"), "M月d日 ") & Dr("ﾁｪｯｸ時間").ToString
                Else
                    ﾁｪｯｸ日時.Text = ""
                End If
                ' Same display rule as the check date, applied to 印刷日付 and 印刷時間 for the print
                ' timestamp label.
                If IsDate(Dr("印刷日付")) = True Then
                    印刷日時.Text = cm.GetWareki(Format(Dr("印刷日付"), "yyyyMMdd").ToString) & "年" & Format(Dr("印刷日付"), "M月d日 ") & Dr("印刷時間").ToString
                Else
                    印刷日時.Text = ""
                End If
                ' The flags are tested from the furthest stage back: 完了f, then ＦＤf, then ﾁｪｯｸf,
                ' then 画面f. The first flag equal to 1 decides the display. Colour scheme in every
                ' branch: stages already passed get light yellow with dark-red text, the current
                ' stage gets sky blue with blue text, and stages still ahead keep light yellow
                ' with green text. Arrows between passed stages become dark-red "▼"; arrows ahead
                ' stay green "▽".
                If Dr("完了f") = 1 Then
                    状況1.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(237, Byte), CType(169, Byte))
                    状況2.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(237, Byte), CType(169, Byte))
                    状況3.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(237, Byte), CType(169, Byte))
                    状況4.BackColor = System.Drawing.Color.FromArgb(CType(135, Byte), CType(206, Byte), CType(235, Byte))
                    状況1.ForeColor = Color.FromArgb(CType(128, Byte), CType(0, Byte), CType(0, Byte))
                    状況2.ForeColor = Color.FromArgb(CType(128, Byte), CType(0, Byte), CType(0, Byte))
                    状況3.ForeColor = Color.FromArgb(CType(128, Byte), CType(0, Byte), CType(0, Byte))
                    状況4.ForeColor = Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(255, Byte))

                    矢1.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(237, Byte), CType(169, Byte))
                    矢2.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(237, Byte), CType(169, Byte))
                    矢3.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(237, Byte), CType(169, Byte))
                    矢1.ForeColor = Color.FromArgb(CType(128, Byte), CType(0, Byte), CType(0, Byte))
                    矢2.ForeColor = Color.FromArgb(CType(128, Byte), CType(0, Byte), CType(0, Byte))
                    矢3.ForeColor = Color.FromArgb(CType(128, Byte), CType(0, Byte), CType(0, Byte))
                    矢1.Text = "▼"
                    矢2.Text = "▼"
                    矢3.Text = "▼"

                    ' Completion marks all four stages reached, with stage 4 as the highlighted
                    ' one.
                    g状況f(1) = 1
                    g状況f(2) = 1
                    g状況f(3) = 1
                    g状況f(4) = 1
                    ' Exit Sub leaves inside the Try, so the Disconnect below is skipped here.
                    ' Finally does it instead, because dbOpen is still True.
                    Exit Sub

                ElseIf Dr("ＦＤf") = 1 Then
                    状況1.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(237, Byte), CType(169, Byte))
                    状況2.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(237, Byte), CType(169, Byte))
                    状況3.BackColor = System.Drawing.Color.FromArgb(CType(135, Byte), CType(206, Byte), CType(235, Byte))
                    状況4.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(237, Byte), CType(169, Byte))
                    状況1.ForeColor = Color.FromArgb(CType(128, Byte), CType(0, Byte), CType(0, Byte))
                    状況2.ForeColor = Color.FromArgb(CType(128, Byte), CType(0, Byte), CType(0, Byte))
                    状況3.ForeColor = Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(255, Byte))
                    状況4.ForeColor = Color.FromArgb(CType(0, Byte), CType(128, Byte), CType(0, Byte))

                    矢1.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(237, Byte), CType(169, Byte))
                    矢2.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(237, Byte), CType(169, Byte))
                    矢3.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(237, Byte), CType(169, Byte))
                    矢1.ForeColor = Color.FromArgb(CType(128, Byte), CType(0, Byte), CType(0, Byte))
                    矢2.ForeColor = Color.FromArgb(CType(128, Byte), CType(0, Byte), CType(0, Byte))
                    矢3.ForeColor = Color.FromArgb(CType(0, Byte), CType(128, Byte), CType(0, Byte))
                    矢1.Text = "▼"
                    矢2.Text = "▼"
                    矢3.Text = "▽"

                    ' With ＦＤf set, stages 1–3 count as reached and 4 as not. For example,
                    ' g状況f(1..4) becomes 1,1,1,0, and 矢3 switches to a green "▽".
                    g状況f(1) = 1
                    g状況f(2) = 1
                    g状況f(3) = 1
                    g状況f(4) = 0
                    ' Same early exit as the completion branch; Finally closes the connection and
                    ' disposes the reader.
                    Exit Sub

                ElseIf Dr("ﾁｪｯｸf") = 1 Then
                    状況1.BackColor = System.Drawing.Color.FromArgb(CType(135, Byte), CType(206, Byte), CType(235, Byte))
                    状況2.BackColor = System.Drawing.Color.FromArgb(CType(135, Byte), CType(206, Byte), CType(235, Byte))
                    状況3.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(237, Byte), CType(169, Byte))
                    状況4.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(237, Byte), CType(169, Byte))
                    状況1.ForeColor = Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(255, Byte))
                    状況2.ForeColor = Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(255, Byte))
                    状況3.ForeColor = Color.FromArgb(CType(0, Byte), CType(128, Byte), CType(0, Byte))
                    状況4.ForeColor = Color.FromArgb(CType(0, Byte), CType(128, Byte), CType(0, Byte))

                    矢1.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(237, Byte), CType(169, Byte))
                    矢2.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(237, Byte), CType(169, Byte))
                    矢3.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(237, Byte), CType(169, Byte))
                    矢1.ForeColor = Color.FromArgb(CType(128, Byte), CType(0, Byte), CType(0, Byte))
                    矢2.ForeColor = Color.FromArgb(CType(0, Byte), CType(128, Byte), CType(0, Byte))
                    矢3.ForeColor = Color.FromArgb(CType(0, Byte), CType(128, Byte), CType(0, Byte))
                    矢1.Text = "OR"
                    矢2.Text = "▽"
                    矢3.Text = "▽"

                    ' With ﾁｪｯｸf set, stages 1 and 2 are both highlighted in sky blue and recorded
                    ' as reached. 矢1 shows "OR" rather than an arrow, so slots 1..4 become
                    ' 1,1,0,0.
                    g状況f(1) = 1
                    g状況f(2) = 1
                    g状況f(3) = 0
                    g状況f(4) = 0
                    ' If the row matches none of the four branches, for example 画面f holding a
                    ' value other than 0 or 1, nothing here runs. The labels then keep their
                    ' previous colours and g状況f stays all zero.
                    Exit Sub

                ElseIf Dr("画面f") = 1 Or Dr("画面f") = 0 Then
                    状況1.BackColor = System.Drawing.Color.FromArgb(CType(135, Byte), CType(206, Byte), CType(235, Byte))
                    状況2.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(237, Byte), CType(169, Byte))
                    状況3.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(237, Byte), CType(169, Byte))
                    状況4.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(237, Byte), CType(169, Byte))
                    状況1.ForeColor = Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(255, Byte))
                    状況2.ForeColor = Color.FromArgb(CType(0, Byte), CType(128, Byte), CType(0, Byte))
                    状況3.ForeColor = Color.FromArgb(CType(0, Byte), CType(128, Byte), CType(0, Byte))
                    状況4.ForeColor = Color.FromArgb(CType(0, Byte), CType(128, Byte), CType(0, Byte))

                    矢1.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(237, Byte), CType(169, Byte))
                    矢2.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(237, Byte), CType(169, Byte))
                    矢3.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(237, Byte), CType(169, Byte))
                    矢1.ForeColor = Color.FromArgb(CType(0, Byte), CType(128, Byte), CType(0, Byte))
                    矢2.ForeColor = Color.FromArgb(CType(0, Byte), CType(128, Byte), CType(0, Byte))
                    矢3.ForeColor = Color.FromArgb(CType(0, Byte), CType(128, Byte), CType(0, Byte))
                    矢1.Text = "▽"
                    矢2.Text = "▽"
                    矢3.Text = "▽"

                    g状況f(1) = 1
                    g状況f(2) = 0
                    g状況f(3) = 0
                    g状況f(4) = 0
                    ' Early exit again; cleanup happens in Finally.
                    Exit Sub

                End If
            Else
                ' No row was found, so the status row is created for the same prefecture, insurer
                ' and month, passing 0 as the last argument.
                If tan.TTS作(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, 0) = False Then
                    ' When creation fails, the user is told and the routine exits with g状況f all
                    ' zero and the stage labels untouched.
                    JMsgBox("状況ファイル", "作成に失敗しました。")
                    Exit Sub
                End If
                状況1.BackColor = System.Drawing.Color.FromArgb(CType(135, Byte), CType(206, Byte), CType(235, Byte))
                状況2.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(237, Byte), CType(169, Byte))
                状況3.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(237, Byte), CType(169, Byte))
                状況4.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(237, Byte), CType(169, Byte))
                状況1.ForeColor = Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(255, Byte))
                状況2.ForeColor = Color.FromArgb(CType(0, Byte), CType(128, Byte), CType(0, Byte))
                状況3.ForeColor = Color.FromArgb(CType(0, Byte), CType(128, Byte), CType(0, Byte))
                状況4.ForeColor = Color.FromArgb(CType(0, Byte), CType(128, Byte), CType(0, Byte))

                矢1.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(237, Byte), CType(169, Byte))
                矢2.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(237, Byte), CType(169, Byte))
                矢3.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(237, Byte), CType(169, Byte))
                矢1.ForeColor = Color.FromArgb(CType(0, Byte), CType(128, Byte), CType(0, Byte))
                矢2.ForeColor = Color.FromArgb(CType(0, Byte), CType(128, Byte), CType(0, Byte))
                矢3.ForeColor = Color.FromArgb(CType(0, Byte), CType(128, Byte), CType(0, Byte))
                矢1.Text = "▽"
                矢2.Text = "▽"
                矢3.Text = "▽"

                ' A newly created row is shown as the first stage, exactly like the 画面f branch:
                ' slots 1..4 become 1,0,0,0.
                g状況f(1) = 1
                g状況f(2) = 0
                g状況f(3) = 0
                g状況f(4) = 0

            End If
            ' The normal path disconnects here and clears dbOpen. Finally then skips the second
            ' Disconnect and reader Dispose, and only disposes db.
            db.Disconnect()
            dbOpen = False
            ' Dr is non-Nothing here because ExecuteSql2 assigned it before HasRows was read.
            Dr.Dispose()

        Catch ex As Exception
            ' Any exception, from connecting, querying or reading a column, is shown in a message
            ' box instead of propagating. The page then continues with whatever labels and g状況f
            ' values were set before the failure.
            JMsgBox("状況Set", ex.Message)

        Finally
            ' Cleanup is tied to dbOpen: if Connect threw, dbOpen is False and Disconnect is not
            ' attempted. Dr is disposed only together with the disconnect.
            If dbOpen = True Then
                db.Disconnect()
                If Dr IsNot Nothing Then Dr.Dispose()
            End If
            ' db is disposed on every path, including each Exit Sub inside the Try.
            db.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Enables every month button with black text and shows its paired 有無 marker. It also enables
    ''' 一括処理 in navy, makes the 開始月/終了月 boxes editable on a white background, and enables the
    ''' dynamic selection checkboxes. It is the exact counterpart of Prs_ボタンCtrlOff, so a control
    ''' added to one should be added to the other.
    ''' </summary>
    Private Sub Prs_ボタンCtrlOn()
        月VZ.Enabled = True
        月VZ.ForeColor = Color.Black
        有無VZ.Visible = True

        月V.Enabled = True
        月V.ForeColor = Color.Black
        有無V.Visible = True

        月N.Enabled = True
        月N.ForeColor = Color.Black
        有無N.Visible = True

        月U.Enabled = True
        月U.ForeColor = Color.Black
        有無U.Visible = True

        月WZ.Enabled = True
        月WZ.ForeColor = Color.Black
        有無WZ.Visible = True

        月W.Enabled = True
        月W.ForeColor = Color.Black
        有無W.Visible = True

        月K1Z.Enabled = True
        月K1Z.ForeColor = Color.Black
        有無K1Z.Visible = True

        月K2Z.Enabled = True
        月K2Z.ForeColor = Color.Black
        有無K2Z.Visible = True

        月K1.Enabled = True
        月K1.ForeColor = Color.Black
        有無K1.Visible = True

        月K2.Enabled = True
        月K2.ForeColor = Color.Black
        有無K2.Visible = True

        月C1.Enabled = True
        月C1.ForeColor = Color.Black
        有無C1.Visible = True

        月C2.Enabled = True
        月C2.ForeColor = Color.Black
        有無C2.Visible = True

        月C3.Enabled = True
        月C3.ForeColor = Color.Black
        有無C3.Visible = True

        月C4.Enabled = True
        月C4.ForeColor = Color.Black
        有無C4.Visible = True

        月C5.Enabled = True
        月C5.ForeColor = Color.Black
        有無C5.Visible = True

        月C6.Enabled = True
        月C6.ForeColor = Color.Black
        有無C6.Visible = True

        月C7.Enabled = True
        月C7.ForeColor = Color.Black
        有無C7.Visible = True

        月C8.Enabled = True
        月C8.ForeColor = Color.Black
        有無C8.Visible = True

        月FH1.Enabled = True
        月FH1.ForeColor = Color.Black
        有無FH1.Visible = True

        月FH2.Enabled = True
        月FH2.ForeColor = Color.Black
        有無FH2.Visible = True

        月FH3.Enabled = True
        月FH3.ForeColor = Color.Black
        有無FH3.Visible = True

        月FH4.Enabled = True
        月FH4.ForeColor = Color.Black
        有無FH4.Visible = True

        月FH5.Enabled = True
        月FH5.ForeColor = Color.Black
        有無FH5.Visible = True

        月FH6.Enabled = True
        月FH6.ForeColor = Color.Black
        有無FH6.Visible = True

        月FH7.Enabled = True
        月FH7.ForeColor = Color.Black
        有無FH7.Visible = True

        月FH8.Enabled = True
        月FH8.ForeColor = Color.Black
        有無FH8.Visible = True

        月FK1.Enabled = True
        月FK1.ForeColor = Color.Black
        有無FK1.Visible = True

        月FK2.Enabled = True
        月FK2.ForeColor = Color.Black
        有無FK2.Visible = True

        月FK3.Enabled = True
        月FK3.ForeColor = Color.Black
        有無FK3.Visible = True

        月FK4.Enabled = True
        月FK4.ForeColor = Color.Black
        有無FK4.Visible = True

        月FK5.Enabled = True
        月FK5.ForeColor = Color.Black
        有無FK5.Visible = True

        月FK6.Enabled = True
        月FK6.ForeColor = Color.Black
        有無FK6.Visible = True

        月FK7.Enabled = True
        月FK7.ForeColor = Color.Black
        有無FK7.Visible = True

        月FK8.Enabled = True
        月FK8.ForeColor = Color.Black
        有無FK8.Visible = True

        一括処理.Enabled = True 'ﾃﾞﾌｫﾙﾄDisable
        一括処理.ForeColor = Color.Navy

        '対象期間ﾃｷｽﾄボックスオン
        開始月.ReadOnly = False
        終了月.ReadOnly = False
        開始月.BackColor = System.Drawing.Color.White
        終了月.BackColor = System.Drawing.Color.White

        ' Checkbox names are built as "SEL_" plus a three-digit index; for example, I = 7 gives
        ' "SEL_007". Each name from SEL_001 up to SEL_ followed by 選択数 must be found by
        ' Page.FindControl as a CheckBox, or the CType result is Nothing and setting Enabled
        ' throws. When 選択数 is 0 or less, the loop body never runs.
        For I As Integer = 1 To 選択数
            ' Only Enabled is restored here; the Checked state is left as it was, including any
            ' boxes cleared by Prs_ボタンCtrlOff.
            CType(Page.FindControl("SEL_" & I.ToString("000")), CheckBox).Enabled = True
        Next

    End Sub

    ''' <summary>
    ''' Locks the monthly-selection area. Each month button is disabled and greyed, its 有無 marker is
    ''' hidden, 一括処理 is disabled and greyed, and the period boxes become read-only on a pale yellow
    ''' background so they look inactive.
    ''' </summary>
    Private Sub Prs_ボタンCtrlOff()
        月VZ.Enabled = False
        月VZ.ForeColor = Color.Gray      'グレーの文字　白
        有無VZ.Visible = False


        月V.Enabled = False
        月V.ForeColor = Color.Gray      'グレーの文字　白
        有無V.Visible = False

        月N.Enabled = False
        月N.ForeColor = Color.Gray      'グレーの文字　白
        有無N.Visible = False

        月U.Enabled = False
        月U.ForeColor = Color.Gray      'グレーの文字　白
        有無U.Visible = False

        月WZ.Enabled = False
        月WZ.ForeColor = Color.Gray      'グレーの文字　白
        有無WZ.Visible = False

        月W.Enabled = False
        月W.ForeColor = Color.Gray      'グレーの文字　白
        有無W.Visible = False

        月K1Z.Enabled = False
        月K1Z.ForeColor = Color.Gray      'グレーの文字　白
        有無K1Z.Visible = False

        月K2Z.Enabled = False
        月K2Z.ForeColor = Color.Gray      'グレーの文字　白
        有無K2Z.Visible = False

        月K1.Enabled = False
        月K1.ForeColor = Color.Gray      'グレーの文字　白
        有無K1.Visible = False

        月K2.Enabled = False
        月K2.ForeColor = Color.Gray      'グレーの文字　白
        有無K2.Visible = False

        月C1.Enabled = False
        月C1.ForeColor = Color.Gray      'グレーの文字　白
        有無C1.Visible = False

        月C2.Enabled = False
        月C2.ForeColor = Color.Gray      'グレーの文字　白
        有無C2.Visible = False

        月C3.Enabled = False
        月C3.ForeColor = Color.Gray      'グレーの文字　白
        有無C3.Visible = False

        月C4.Enabled = False
        月C4.ForeColor = Color.Gray      'グレーの文字　白
        有無C4.Visible = False

        月C5.Enabled = False
        月C5.ForeColor = Color.Gray      'グレーの文字　白
        有無C5.Visible = False

        月C6.Enabled = False
        月C6.ForeColor = Color.Gray      'グレーの文字　白
        有無C6.Visible = False

        月C7.Enabled = False
        月C7.ForeColor = Color.Gray      'グレーの文字　白
        有無C7.Visible = False

        月C8.Enabled = False
        月C8.ForeColor = Color.Gray      'グレーの文字　白
        有無C8.Visible = False

        月FH1.Enabled = False
        月FH1.ForeColor = Color.Gray      'グレーの文字　白
        有無FH1.Visible = False

        月FH2.Enabled = False
        月FH2.ForeColor = Color.Gray      'グレーの文字　白
        有無FH2.Visible = False

        月FH3.Enabled = False
        月FH3.ForeColor = Color.Gray      'グレーの文字　白
        有無FH3.Visible = False

        月FH4.Enabled = False
        月FH4.ForeColor = Color.Gray      'グレーの文字　白
        有無FH4.Visible = False

        月FH5.Enabled = False
        月FH5.ForeColor = Color.Gray      'グレーの文字　白
        有無FH5.Visible = False

        月FH6.Enabled = False
        月FH6.ForeColor = Color.Gray      'グレーの文字　白
        有無FH6.Visible = False

        月FH7.Enabled = False
        月FH7.ForeColor = Color.Gray      'グレーの文字　白
        有無FH7.Visible = False

        月FH8.Enabled = False
        月FH8.ForeColor = Color.Gray      'グレーの文字　白
        有無FH8.Visible = False

        月FK1.Enabled = False
        月FK1.ForeColor = Color.Gray      'グレーの文字　白
        有無FK1.Visible = False

        月FK2.Enabled = False
        月FK2.ForeColor = Color.Gray      'グレーの文字　白
        有無FK2.Visible = False

        月FK3.Enabled = False
        月FK3.ForeColor = Color.Gray      'グレーの文字　白
        有無FK3.Visible = False

        月FK4.Enabled = False
        月FK4.ForeColor = Color.Gray      'グレーの文字　白
        有無FK4.Visible = False

        月FK5.Enabled = False
        月FK5.ForeColor = Color.Gray      'グレーの文字　白
        有無FK5.Visible = False

        月FK6.Enabled = False
        月FK6.ForeColor = Color.Gray      'グレーの文字　白
        有無FK6.Visible = False

        月FK7.Enabled = False
        月FK7.ForeColor = Color.Gray      'グレーの文字　白
        有無FK7.Visible = False

        月FK8.Enabled = False
        月FK8.ForeColor = Color.Gray      'グレーの文字　白
        有無FK8.Visible = False


        一括処理.Enabled = False
        一括処理.ForeColor = Color.Gray

        '対象期間ﾃｷｽﾄボックスオフ
        開始月.ReadOnly = True
        終了月.ReadOnly = True
        開始月.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))
        終了月.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(255, Byte), CType(192, Byte))

        ' Walks the same SEL_001.. range as Prs_ボタンCtrlOn, with the same requirement that every
        ' checkbox can be found by name.
        For I As Integer = 1 To 選択数
            CType(Page.FindControl("SEL_" & I.ToString("000")), CheckBox).Enabled = False
            ' Selections are cleared only when 処理4 is unchecked. With 処理4 checked, the boxes keep
            ' their ticks but are locked. For example, with 選択数 = 3 and SEL_002 ticked, SEL_002
            ' stays ticked but disabled.
            If 処理4.Checked = False Then
                ' Unticking here means a later Prs_ボタンCtrlOn brings the checkboxes back enabled
                ' but empty.
                CType(Page.FindControl("SEL_" & I.ToString("000")), CheckBox).Checked = False
            End If
        Next

    End Sub

End Class

End Namespace
