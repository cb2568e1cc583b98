Imports System.IO
Imports System.Net.Mail
Imports iTextSharp.text.pdf
Imports iTextSharp.text

Namespace KLTAN13
Partial Public Class FDGTMENU3
    Inherits System.Web.UI.Page



    ''' <summary>
    ''' Deletes each uploaded file listed in the session under "月FMENU1_FILE" (PATH and FNAME joined
    ''' with a backslash), then removes that session entry, so the list is cleaned up even when it
    ''' holds no array.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click

        If Session("月FMENU1_FILE") IsNot Nothing Then

            UPFILE = CType(Session("月FMENU1_FILE"), tag_FILE())

            If UPFILE IsNot Nothing Then

                For k = 0 To UPFILE.Length - 1
                    ' The existence test lets files that are already gone be skipped instead of
                    ' failing the delete.
                    If File.Exists(UPFILE(k).PATH & "\" & UPFILE(k).FNAME) Then
                        File.Delete(UPFILE(k).PATH & "\" & UPFILE(k).FNAME)
                    End If
                Next k

            End If

            Session.Remove("月FMENU1_FILE")
        End If

        YES処理.Value = ""     '' 起動時ロジック停止

        Exit Sub

    End Sub

    ''' <summary>
    ''' Turns the 確認番号 set by Button1_Click into the 処理 text. 1 means output and 2 means input; any
    ''' other value leaves 処理 unchanged.
    ''' </summary>
    Private Sub 確認処理(sender As Object, e As EventArgs) Handles Button2.Click

        If 確認番号.Value = 1 Then
            処理.Value = "出力市町村"
        End If

        If 確認番号.Value = 2 Then
            処理.Value = "入力市町村"
        End If

        Exit Sub

    End Sub

    Protected Sub Button1_Click(sender As Object, e As EventArgs) Handles 事業月報保険者.Click

        Dim kaisi As String
        Dim owari As String
        Dim sw_flg As Integer

        ' Appending "/01" turns a yyyy/MM entry into a full date string that IsDate can check.
        kaisi = Me.開始年月.Text & "/" & "01"
        owari = Me.終了年月.Text & "/" & "01"

        ' sw_flg holds the last filled index of UPFILE; -1 means no file has been saved yet.
        sw_flg = -1

        ReDim UPFILE(0)    '' 初期化
        UPFILE(0).Initialize()

        If Me.開始年月.Text = "" Or Me.終了年月.Text = "" Then
            Me.MSG_STR.Value = "処理年月が未入力です。" & vbCrLf & vbCrLf & "事業月報データの作成を中止します。"
            Me.MSG_KBN.Value = "1"
            Me.開始年月.Focus()
            Exit Sub
        End If

        ' This compares strings, so the order is right only when both entries use the same
        ' zero-padded yyyy/MM format. It runs before the IsDate checks.
        If Me.開始年月.Text > Me.終了年月.Text Then
            Me.MSG_STR.Value = "年月エラー" & vbCrLf & vbCrLf & "処理年月の範囲に誤りがあります。"
            Me.MSG_KBN.Value = "1"
            Me.開始年月.Focus()
            Exit Sub
        End If

        If Not IsDate(kaisi) Then
            Me.MSG_STR.Value = "開始年月に誤りがあります。"
            Me.MSG_KBN.Value = "1"
            Me.開始年月.Focus()
            Exit Sub
        End If

        If Not IsDate(owari) Then
            Me.MSG_STR.Value = "終了年月に誤りがあります。"
            Me.MSG_KBN.Value = "1"
            Me.終了年月.Focus()
            Exit Sub
        End If

        If 入出1.Checked = True Then

            If 出力チェック() = True Then

                確認MES1.Text = "　　　　　　事業月報データの作成を行います。"
                確認MES2.Text = ""
                確認番号.Value = 1
                確認YesNo.Show()

            End If

        Else

            ' When 運用 is "1", input runs 入力市町村チェック and a confirmation. For any other value, the
            ' uploaded files are saved and the request moves to NET読選G.aspx.
            If 運用.Value = "1" Then

                If 入力市町村チェック() = True Then

                    確認MES1.Text = "　　　　　　「事業月報」データ入力処理を行います。"
                    確認MES2.Text = ""
                    確認番号.Value = 2
                    確認YesNo.Show()
                End If

            Else

                Call MIENAI_SAVE()

                Dim UpPath As String = System.Configuration.ConfigurationManager.AppSettings("UpPath")

                If FileUp県.FileName.Length <> 0 Then
                    Try
                        ' Every posted file in the request is saved under UpPath by its bare file
                        ' name, not only FileUp県, so a file with the same name is overwritten.
                        ' Each saved file grows UPFILE by one.
                        For i As Integer = 0 To Request.Files.Count - 1
                            Dim ff As System.Web.HttpPostedFile = Request.Files(i)
                            ff.SaveAs(UpPath & "\" & System.IO.Path.GetFileName(ff.FileName))
                            sw_flg = sw_flg + 1
                            ReDim Preserve UPFILE(sw_flg)
                            UPFILE(sw_flg).Initialize()
                            UPFILE(sw_flg).PATH = UpPath
                            UPFILE(sw_flg).FNAME = System.IO.Path.GetFileName(ff.FileName)
                        Next

                        ' The session list is replaced rather than merged, and only when at least
                        ' one file was saved.
                        If sw_flg > -1 Then

                            If Session("月FMENU1_FILE") IsNot Nothing Then
                                Session.Remove("月FMENU1_FILE")
                            End If
                            Session.Add("月FMENU1_FILE", UPFILE)

                        End If

                    Catch ex As Exception

                        ' A save error shows its message and stops before the transfer, and files
                        ' saved before the error are not recorded in the session.
                        MSG_STR.Value = ex.Message
                        MSG_KBN.Value = "1"
                        Exit Sub

                    End Try
                End If

                Server.Transfer("NET読選G.aspx")

            End If
        End If

        Exit Sub

    End Sub

    ''' <summary>
    ''' Returns True only when output may proceed. It walks each month from start to end, and any
    ''' month whose status flag reads "0" sets ﾌﾛｯﾋﾟｨF to "0". When compressed output is chosen, a
    ''' month with no report flags stops the check with a message. The final tests use ﾌﾛｯﾋﾟｨF and
    ''' the options.
    ''' </summary>
    Private Function 出力チェック() As Boolean

        Dim kaisi As String
        Dim owari As String
        Dim tuki As String
        Dim sValue As String

        Dim TC As String
        Dim HC As String

        Dim cm As ClsCommon

        cm = New ClsCommon

        出力チェック = False

        ' Pads the codes, for example TCD "5" gives "05" and HCD "12" gives "012". A zero or blank
        ' HCD becomes "", and the JP02 loop then skips its lookups.
        TC = Val(TCD.Text).ToString("00")
        HC = Val(HCD.Text).ToString("000")

        If HC = "000" Then HC = ""

        kaisi = Me.開始年月.Text & "/" & "01"
        owari = Me.終了年月.Text & "/" & "01"

        tuki = kaisi

        ﾌﾛｯﾋﾟｨF.Value = "1"

        If YOUSIKI_SU() = 0 Then
            Me.MSG_STR.Value = "出力する様式を選択して下さい。"
            Me.MSG_KBN.Value = "1"
            出力チェック = False
            Exit Function
        End If

        ' With 運用 "1", the JP01 loop uses TCD.Text as typed. Otherwise control jumps to the JP05
        ' test, which drives the JP02 loop with the padded TC and HC.
        If 運用.Value <> "1" Then GoTo JP05

JP01:

        ' Both values are yyyy/MM/dd strings, so string order matches calendar order.
        If tuki > owari Then '終了年月まで繰り返し
            GoTo JP04
        End If

        ' One month checks the ﾌﾛｯﾋﾟｨF column and a range checks 印刷F. Only an exact "0" clears the
        ' flag; an empty result leaves it at "1".
        If Me.開始年月.Text = Me.終了年月.Text Then

            '入力進行状況ﾌﾗｸﾞの取得
            sValue = cm.Refer("状況F", "ﾌﾛｯﾋﾟｨF", "TUKI='" & tuki & "' AND TCD=" & TCD.Text & " AND HCD=" & Val(HCD.Text) & " AND DIV='G'", "")

            If sValue = "0" Then

                ﾌﾛｯﾋﾟｨF.Value = "0"

            End If

        Else

            sValue = cm.Refer("状況F", "印刷F", "TUKI='" & tuki & "' AND TCD=" & TCD.Text & " AND HCD=" & Val(HCD.Text) & " AND DIV='G'", "")

            If sValue = "0" Then

                ﾌﾛｯﾋﾟｨF.Value = "0"

            End If

            If 圧縮ファイル.Checked = True Then

                ' The FLG sum is an expression, so Refer treats it as numeric and returns "0" both
                ' when the flags add to zero and when no row matches.
                sValue = cm.Refer("月年有無表", "(FLG01+FLG02+FLG03+FLG04+FLG05+FLG06+FLG07+FLG08)", "TUKI='" & tuki & "' AND TCD=" & TCD.Text & " AND HCD=" & Val(HCD.Text) & " AND DIV=1", "")

                If sValue = "0" Then

                    Me.MSG_STR.Value = cm.GetWareki(tuki) & "年" & tuki.Substring(5, 2) & "月月報が存在しません。" & vbCrLf & vbCrLf & "事業月報データの作成を中止します。"
                    Me.MSG_KBN.Value = "1"
                    出力チェック = False
                    Exit Function

                End If

            End If

        End If

        ' The HIdukeWA result is reformatted to yyyy/MM/dd so that the tuki > owari test keeps
        ' comparing like strings.
        tuki = DateTime.Parse(HIdukeWA(tuki, 1, "M")).ToString("yyyy/MM/dd")

        GoTo JP01

JP02:

        ' Without an HCD the lookups are skipped, but tuki still moves on at JP03, so the loop
        ' still ends.
        If HC = "" Or HC = "000" Then GoTo JP03

        sValue = cm.Refer("状況F", "印刷F", "TUKI='" & tuki & "' AND TCD=" & TC & " AND HCD=" & HC & " AND DIV='G'", "")
        If sValue = "0" Then
            ﾌﾛｯﾋﾟｨF.Value = "0"

        End If

        If 圧縮ファイル.Checked = True Then

            sValue = cm.Refer("月年有無表", "(FLG01+FLG02+FLG03+FLG04+FLG05+FLG06+FLG07+FLG08)", "TUKI='" & tuki & "' AND TCD=" & TC & " AND HCD=" & HC & " AND DIV=1", "")

            If sValue = "0" Then
                Me.MSG_STR.Value = cm.GetWareki(tuki) & "年" & tuki.Substring(5, 2) & "月月報が存在しません。" & vbCrLf & vbCrLf & "事業月報データの作成を中止します。"
                Me.MSG_KBN.Value = "1"
                出力チェック = False
                Exit Function
            End If

        End If
JP03:

        tuki = DateTime.Parse(HIdukeWA(tuki, 1, "M")).ToString("yyyy/MM/dd")

JP05:

        If tuki <= owari Then GoTo JP02

JP04:

        ' Network reporting is refused for a range of months. This runs after the loops, so the
        ' month checks above can fail first.
        If ﾈｯﾄﾜｰｸ報告.Checked = True And Me.開始年月.Text <> Me.終了年月.Text Then
            Me.MSG_STR.Value = "複数年月指定の「ネットワーク報告」は行えません。" & vbCrLf & vbCrLf &
                                       "正しい「処理対象年月」を入力してください。"
            Me.MSG_KBN.Value = "1"
            出力チェック = False
            Exit Function
        End If

        ' An incomplete month blocks only 運用 "1" output with compressed or network output. The
        ' message depends on whether one month or a range was given.
        If 運用.Value = "1" And 入出1.Checked = True And (圧縮ファイル.Checked = True Or ﾈｯﾄﾜｰｸ報告.Checked = True) And ﾌﾛｯﾋﾟｨF.Value = "0" Then
            If Me.開始年月.Text = Me.終了年月.Text Then
                Me.MSG_STR.Value = "処理対象年月の「事業月報」が完成されていません。" & vbCrLf & vbCrLf &
                                       "「処理進行状況」を確認して下さい。"
                Me.MSG_KBN.Value = "1"
                出力チェック = False
                Exit Function
            ElseIf Me.開始年月.Text <> Me.終了年月.Text Then    '範囲指定
                Me.MSG_STR.Value = "範囲内に「チェック処理」を行っていない年月が存在します。"
                Me.MSG_KBN.Value = "1"
                出力チェック = False
                Exit Function
            End If
        End If

        出力チェック = True
        Exit Function

    End Function

End Class
End Namespace
