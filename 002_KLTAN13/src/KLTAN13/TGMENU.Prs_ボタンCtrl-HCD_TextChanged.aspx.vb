' Decides which report-option controls on the TGMENU page are shown and enabled. It works from the
' selected 処理 and 被保 options, the working month gﾈﾝｹﾞﾂ and the per-item flags in g有無f1. Each
' change to a 処理 or 被保 option, and each edit of the HCD number, ends in Prs_ボタンCtrl, which
' rebuilds the whole layout instead of adjusting only what changed. HCD_TextChanged first
' normalises the number and stores it in the page field, in pm and in the session, then refreshes
' the name in HNM and reruns the two Set routines before that layout pass. The controls come in
' parallel families that share a suffix: 有無X sets visibility, 月X sets enablement, and SEL_nnn is a
' selection checkbox whose nnn matches the g有無f1 index tested before enabling it.
Imports System.Drawing
Imports System.Web.UI.WebControls

Namespace KLTAN13
Partial Public Class TGMENU
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Upper bound of the clearing loop in Prs_ボタンCtrl, which scans SEL_001 through SEL_034. Each
    ''' number in that range must have a matching CheckBox on the page.
    ''' </summary>
    Private Const 選択数 As Integer = 34


    ''' <summary>
    ''' Rebuilds visibility, enablement, the two month text boxes and the 一括処理 button from the
    ''' current selections. Apart from 有無W and 有無WZ, every assignment below only shows or enables a
    ''' control, so switching controls off is left to the two calls at the start.
    ''' </summary>
    Private Sub Prs_ボタンCtrl()
        ' Reused for each SEL_nnn checkbox fetched by name in the 処理4 loop.
        Dim ch As CheckBox

        Prs_ボタンCtrlOff()
        Prs_ClientCtrl()

        ' When HCD is blank, it is filled from the stored number padded to three digits (7 becomes
        ' "007"), and HNM is looked up in 保険者マスタ by prefecture number and that HCD. The result is
        ' that the code and the name are always shown together.
        If HCD.Text = "" Then
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " And HCD = " & HCD.Text, "")
        End If

        ' 処理1, 2 and 3 show the full families C1–C8, FH1–FH8 and FK1–FK8. 処理4 shows only members 1
        ' and 5 of each family, and any other choice shows only member 1.
        If 処理1.Checked = True Or 処理2.Checked = True Or 処理3.Checked = True Then

            ' V and N belong to 被保1, 3, 4, 5 and 6 but not to 被保2.
            If 被保1.Checked = True Or 被保3.Checked = True Or 被保4.Checked = True Or 被保5.Checked = True Or 被保6.Checked = True Then
                有無V.Visible = True : 有無N.Visible = True
                ' And binds tighter than Or, so this reads as (被保1 and April) or May. With 被保3
                ' checked, 有無VZ appears in May but not in April, while with 被保1 it appears in both
                ' months.
                If 被保1.Checked = True And gﾈﾝｹﾞﾂ.ToString("MM") = "04" Or gﾈﾝｹﾞﾂ.ToString("MM") = "05" Then
                    有無VZ.Visible = True
                End If
            End If
            If 被保1.Checked = True Then
                有無U.Visible = True
                ' From April 2021 onward 有無W is hidden; for a month such as 2021/03/01 it is
                ' shown.
                If gﾈﾝｹﾞﾂ >= CDate("2021/04/01") Then
                    有無W.Visible = False
                Else
                    有無W.Visible = True
                End If
                有無K1.Visible = True : 有無K2.Visible = True
                ' The Z variants (WZ, K1Z, K2Z) appear only when the working month is April or
                ' May. WZ is subject to the same April 2021 cutoff as W.
                If gﾈﾝｹﾞﾂ.ToString("MM") = "04" Or gﾈﾝｹﾞﾂ.ToString("MM") = "05" Then
                    If gﾈﾝｹﾞﾂ >= CDate("2021/04/01") Then
                        有無WZ.Visible = False
                    Else
                        有無WZ.Visible = True
                    End If
                    有無K1Z.Visible = True : 有無K2Z.Visible = True
                End If
            End If
            有無C1.Visible = True : 有無C2.Visible = True : 有無C3.Visible = True : 有無C4.Visible = True
            有無C5.Visible = True : 有無C6.Visible = True : 有無C7.Visible = True : 有無C8.Visible = True
            If 被保1.Checked = True Or 被保2.Checked = True Or 被保4.Checked = True Or 被保5.Checked = True Then
                有無FH1.Visible = True : 有無FH2.Visible = True : 有無FH3.Visible = True : 有無FH4.Visible = True
                有無FH5.Visible = True : 有無FH6.Visible = True : 有無FH7.Visible = True : 有無FH8.Visible = True
            End If
            If 被保1.Checked = True Or 被保2.Checked = True Or 被保4.Checked = True Or 被保5.Checked = True Or 被保6.Checked = True Then
                有無FK1.Visible = True : 有無FK2.Visible = True : 有無FK3.Visible = True : 有無FK4.Visible = True
                有無FK5.Visible = True : 有無FK6.Visible = True : 有無FK7.Visible = True : 有無FK8.Visible = True
            End If

        ElseIf 処理4.Checked = True Then

            If 被保1.Checked = True Or 被保3.Checked = True Or 被保4.Checked = True Or 被保5.Checked = True Or 被保6.Checked = True Then
                有無V.Visible = True : 有無N.Visible = True
                If 被保1.Checked = True And gﾈﾝｹﾞﾂ.ToString("MM") = "04" Or gﾈﾝｹﾞﾂ.ToString("MM") = "05" Then
                    有無VZ.Visible = True
                End If
            End If
            If 被保1.Checked = True Then
                有無U.Visible = True
                If gﾈﾝｹﾞﾂ >= CDate("2021/04/01") Then
                    有無W.Visible = False
                Else
                    有無W.Visible = True
                End If
                有無K1.Visible = True : 有無K2.Visible = True
                If gﾈﾝｹﾞﾂ.ToString("MM") = "04" Or gﾈﾝｹﾞﾂ.ToString("MM") = "05" Then
                    If gﾈﾝｹﾞﾂ >= CDate("2021/04/01") Then
                        有無WZ.Visible = False
                    Else
                        有無WZ.Visible = True
                    End If
                    有無K1Z.Visible = True : 有無K2Z.Visible = True
                End If
            End If
            有無C1.Visible = True : 有無C5.Visible = True
            If 被保1.Checked = True Or 被保2.Checked = True Or 被保4.Checked = True Or 被保5.Checked = True Then
                有無FH1.Visible = True : 有無FH5.Visible = True
            End If
            If 被保1.Checked = True Or 被保2.Checked = True Or 被保4.Checked = True Or 被保5.Checked = True Or 被保6.Checked = True Then
                有無FK1.Visible = True : 有無FK5.Visible = True
            End If

        Else

            ' This branch covers 処理5 or no 処理 at all. It has no Z variants, no K2, and only the
            ' first member of each family.
            If 被保1.Checked = True Or 被保3.Checked = True Or 被保4.Checked = True Or 被保5.Checked = True Or 被保6.Checked = True Then
                有無V.Visible = True : 有無N.Visible = True
            End If
            If 被保1.Checked = True Then
                有無U.Visible = True
                If gﾈﾝｹﾞﾂ >= CDate("2021/04/01") Then
                    有無W.Visible = False
                Else
                    有無W.Visible = True
                End If
                有無K1.Visible = True
            End If
            有無C1.Visible = True
            If 被保1.Checked = True Or 被保2.Checked = True Or 被保4.Checked = True Or 被保5.Checked = True Then
                有無FH1.Visible = True
            End If
            If 被保1.Checked = True Or 被保2.Checked = True Or 被保4.Checked = True Or 被保5.Checked = True Or 被保6.Checked = True Then
                有無FK1.Visible = True
            End If

        End If

        ' Under 処理1 with 被保1, April enables only 月VZ, May enables both 月VZ and 月V, and any other
        ' month enables 月V. With 被保3–6, April gives 月V instead. If both 被保1 and 被保3 are checked in
        ' April, 月VZ and 月V both end up enabled.
        If 処理1.Checked = True Then
            If 被保1.Checked = True Then
                If gﾈﾝｹﾞﾂ.ToString("MM") = "04" Then
                    月VZ.Enabled = True : 月VZ.ForeColor = Color.Black
                ElseIf gﾈﾝｹﾞﾂ.ToString("MM") = "05" Then
                    月VZ.Enabled = True : 月VZ.ForeColor = Color.Black
                    月V.Enabled = True : 月V.ForeColor = Color.Black
                Else
                    月V.Enabled = True : 月V.ForeColor = Color.Black
                End If
            End If
            If 被保3.Checked = True Or 被保4.Checked = True Or 被保5.Checked = True Or 被保6.Checked = True Then
                If gﾈﾝｹﾞﾂ.ToString("MM") = "04" Then
                    月V.Enabled = True : 月V.ForeColor = Color.Black
                ElseIf gﾈﾝｹﾞﾂ.ToString("MM") = "05" Then
                    月VZ.Enabled = True : 月VZ.ForeColor = Color.Black
                    月V.Enabled = True : 月V.ForeColor = Color.Black
                Else
                    月V.Enabled = True : 月V.ForeColor = Color.Black
                End If
            End If
            If 被保1.Checked = True Or 被保3.Checked = True Or 被保4.Checked = True Or 被保5.Checked = True Or 被保6.Checked = True Then
                月N.Enabled = True : 月N.ForeColor = Color.Black
            End If

        End If

        ' 処理2 enables every month control that the 処理1–3 branch above made visible, using the same
        ' option and date conditions.
        If 処理2.Checked = True Then
            If 被保1.Checked = True Or 被保3.Checked = True Or 被保4.Checked = True Or 被保5.Checked = True Or 被保6.Checked = True Then
                月V.Enabled = True : 月V.ForeColor = Color.Black
                月N.Enabled = True : 月N.ForeColor = Color.Black
                If 被保1.Checked = True And gﾈﾝｹﾞﾂ.ToString("MM") = "04" Or gﾈﾝｹﾞﾂ.ToString("MM") = "05" Then
                    月VZ.Enabled = True : 月VZ.ForeColor = Color.Black
                End If

            End If
            If 被保1.Checked = True Then
                月U.Enabled = True : 月U.ForeColor = Color.Black
                ' 月W is enabled only before April 2021, in line with 有無W being hidden from that
                ' month on.
                If gﾈﾝｹﾞﾂ < CDate("2021/04/01") Then
                    月W.Enabled = True : 月W.ForeColor = Color.Black
                End If
                月K1.Enabled = True : 月K1.ForeColor = Color.Black
                月K2.Enabled = True : 月K2.ForeColor = Color.Black
                If gﾈﾝｹﾞﾂ.ToString("MM") = "04" Or gﾈﾝｹﾞﾂ.ToString("MM") = "05" Then
                    If gﾈﾝｹﾞﾂ < CDate("2021/04/01") Then
                        月WZ.Enabled = True : 月WZ.ForeColor = Color.Black
                    End If
                    月K1Z.Enabled = True : 月K1Z.ForeColor = Color.Black
                    月K2Z.Enabled = True : 月K2Z.ForeColor = Color.Black
                End If
            End If
            月C1.Enabled = True : 月C1.ForeColor = Color.Black : 月C2.Enabled = True : 月C2.ForeColor = Color.Black
            月C3.Enabled = True : 月C3.ForeColor = Color.Black : 月C4.Enabled = True : 月C4.ForeColor = Color.Black
            月C5.Enabled = True : 月C5.ForeColor = Color.Black : 月C6.Enabled = True : 月C6.ForeColor = Color.Black
            月C7.Enabled = True : 月C7.ForeColor = Color.Black : 月C8.Enabled = True : 月C8.ForeColor = Color.Black
            If 被保1.Checked = True Or 被保2.Checked = True Or 被保4.Checked = True Or 被保5.Checked = True Then
                月FH1.Enabled = True : 月FH1.ForeColor = Color.Black : 月FH2.Enabled = True : 月FH2.ForeColor = Color.Black
                月FH3.Enabled = True : 月FH3.ForeColor = Color.Black : 月FH4.Enabled = True : 月FH4.ForeColor = Color.Black
                月FH5.Enabled = True : 月FH5.ForeColor = Color.Black : 月FH6.Enabled = True : 月FH6.ForeColor = Color.Black
                月FH7.Enabled = True : 月FH7.ForeColor = Color.Black : 月FH8.Enabled = True : 月FH8.ForeColor = Color.Black
            End If
            If 被保1.Checked = True Or 被保2.Checked = True Or 被保4.Checked = True Or 被保5.Checked = True Or 被保6.Checked = True Then
                月FK1.Enabled = True : 月FK1.ForeColor = Color.Black : 月FK2.Enabled = True : 月FK2.ForeColor = Color.Black
                月FK3.Enabled = True : 月FK3.ForeColor = Color.Black : 月FK4.Enabled = True : 月FK4.ForeColor = Color.Black
                月FK5.Enabled = True : 月FK5.ForeColor = Color.Black : 月FK6.Enabled = True : 月FK6.ForeColor = Color.Black
                月FK7.Enabled = True : 月FK7.ForeColor = Color.Black : 月FK8.Enabled = True : 月FK8.ForeColor = Color.Black
            End If

        End If

        ' Under 処理4 each month control is enabled only when its g有無f1 flag equals 1, and the SEL
        ' checkbox with the same number is enabled with it. For example, g有無f1(2) = 1 enables 月V
        ' and SEL_002.
        If 処理4.Checked = True Then
            If 被保1.Checked = True Or 被保3.Checked = True Or 被保4.Checked = True Or 被保5.Checked = True Or 被保6.Checked = True Then
                If g有無f1(2) = 1 Then
                    月V.Enabled = True : 月V.ForeColor = Color.Black
                    SEL_002.Enabled = True
                End If
                If g有無f1(3) = 1 Then
                    月N.Enabled = True : 月N.ForeColor = Color.Black
                    SEL_003.Enabled = True
                End If
                If 被保1.Checked = True And gﾈﾝｹﾞﾂ.ToString("MM") = "04" Or gﾈﾝｹﾞﾂ.ToString("MM") = "05" Then
                    If g有無f1(1) = 1 Then
                        月VZ.Enabled = True : 月VZ.ForeColor = Color.Black
                        SEL_001.Enabled = True
                    End If
                End If

            End If
            If 被保1.Checked = True Then
                If g有無f1(4) = 1 Then
                    月U.Enabled = True : 月U.ForeColor = Color.Black
                    SEL_004.Enabled = True
                End If
                ' Unlike 処理2, there is no April 2021 cutoff here: the flag alone decides 月W and
                ' SEL_006.
                If g有無f1(6) = 1 Then
                    月W.Enabled = True : 月W.ForeColor = Color.Black
                    SEL_006.Enabled = True
                End If
                If g有無f1(9) = 1 Then
                    月K1.Enabled = True : 月K1.ForeColor = Color.Black
                    SEL_009.Enabled = True
                End If
                If g有無f1(10) = 1 Then
                    月K2.Enabled = True : 月K2.ForeColor = Color.Black
                    SEL_010.Enabled = True
                End If
                If gﾈﾝｹﾞﾂ.ToString("MM") = "04" Or gﾈﾝｹﾞﾂ.ToString("MM") = "05" Then
                    If g有無f1(5) = 1 Then
                        月WZ.Enabled = True : 月WZ.ForeColor = Color.Black
                        SEL_005.Enabled = True
                    End If
                    If g有無f1(7) = 1 Then
                        月K1Z.Enabled = True : 月K1Z.ForeColor = Color.Black
                        SEL_007.Enabled = True
                    End If
                    If g有無f1(8) = 1 Then
                        月K2Z.Enabled = True : 月K2Z.ForeColor = Color.Black
                        SEL_008.Enabled = True
                    End If
                End If
            End If
            ' The C, FH and FK families are limited to members 1 and 5, which are flags 11, 15,
            ' 19, 23, 27 and 31, following the visibility set by the 処理4 branch.
            If g有無f1(11) = 1 Then
                月C1.Enabled = True : 月C1.ForeColor = Color.Black
                SEL_011.Enabled = True
            End If
            If g有無f1(15) = 1 Then
                月C5.Enabled = True : 月C5.ForeColor = Color.Black
                SEL_015.Enabled = True
            End If
            If 被保1.Checked = True Or 被保2.Checked = True Or 被保4.Checked = True Or 被保5.Checked = True Then
                If g有無f1(19) = 1 Then
                    月FH1.Enabled = True : 月FH1.ForeColor = Color.Black
                    SEL_019.Enabled = True
                End If
                If g有無f1(23) = 1 Then
                    月FH5.Enabled = True : 月FH5.ForeColor = Color.Black
                    SEL_023.Enabled = True
                End If
            End If
            If 被保1.Checked = True Or 被保2.Checked = True Or 被保4.Checked = True Or 被保5.Checked = True Or 被保6.Checked = True Then
                If g有無f1(27) = 1 Then
                    月FK1.Enabled = True : 月FK1.ForeColor = Color.Black
                    SEL_027.Enabled = True
                End If
                If g有無f1(31) = 1 Then
                    月FK5.Enabled = True : 月FK5.ForeColor = Color.Black
                    SEL_031.Enabled = True
                End If
            End If
            ' Clears any SEL checkbox left disabled so that a tick from an earlier selection
            ' cannot survive on a box the user can no longer change. If a name in the range has no
            ' control, or the control is not a CheckBox, the lookup or cast fails and the method
            ' throws.
            For i As Integer = 1 To 選択数
                ch = CType(Page.FindControl("SEL_" & i.ToString("000")), CheckBox)
                If ch.Enabled = False Then ch.Checked = False
            Next
        End If

        ' 処理5 uses the same flags as 処理4 but only for the first member of each family, and it
        ' enables no SEL checkboxes. It is the only branch that makes 開始月 and 終了月 editable.
        If 処理5.Checked = True Then
            If 被保1.Checked = True Or 被保3.Checked = True Or 被保4.Checked = True Or 被保5.Checked = True Or 被保6.Checked = True Then
                If g有無f1(2) = 1 Then
                    月V.Enabled = True : 月V.ForeColor = Color.Black
                End If
                If g有無f1(3) = 1 Then
                    月N.Enabled = True : 月N.ForeColor = Color.Black
                End If
            End If
            If 被保1.Checked = True Then
                If g有無f1(4) = 1 Then
                    月U.Enabled = True : 月U.ForeColor = Color.Black
                End If
                If g有無f1(6) = 1 Then
                    月W.Enabled = True : 月W.ForeColor = Color.Black
                End If
                If g有無f1(9) = 1 Then
                    月K1.Enabled = True : 月K1.ForeColor = Color.Black
                End If
            End If
            If g有無f1(11) = 1 Then
                月C1.Enabled = True : 月C1.ForeColor = Color.Black
            End If
            If 被保1.Checked = True Or 被保2.Checked = True Or 被保4.Checked = True Or 被保5.Checked = True Then
                If g有無f1(19) = 1 Then
                    月FH1.Enabled = True : 月FH1.ForeColor = Color.Black
                End If
            End If
            If 被保1.Checked = True Or 被保2.Checked = True Or 被保4.Checked = True Or 被保5.Checked = True Or 被保6.Checked = True Then
                If g有無f1(27) = 1 Then
                    月FK1.Enabled = True : 月FK1.ForeColor = Color.Black
                End If
            End If
            開始月.ReadOnly = False : 終了月.ReadOnly = False
            開始月.BackColor = Color.White : 終了月.BackColor = Color.White
        End If

        ' The 一括処理 button is enabled, in navy, only for 処理1, 3 or 4.
        If 処理1.Checked = True Or 処理3.Checked = True Or 処理4.Checked = True Then
            一括処理.Enabled = True : 一括処理.ForeColor = Color.Navy
        End If

        ' The caption is set on every pass, even when the button stays disabled.
        If SelStatus() = True Then
            一括処理.Text = "選択処理"
        Else
            一括処理.Text = "一括処理"
        End If

    End Sub

    ''' <summary>
    ''' Each 処理 and 被保 handler below just reruns the full layout pass, so every combination is
    ''' recomputed from scratch.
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

    Protected Sub 処理5_CheckedChanged(sender As Object, e As EventArgs) Handles 処理5.CheckedChanged
        Prs_ボタンCtrl()

    End Sub
    ''' <summary>
    ''' 被保 changes go through the same full recomputation as 処理 changes.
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

    Protected Sub 被保6_CheckedChanged(sender As Object, e As EventArgs) Handles 被保6.CheckedChanged
        Prs_ボタンCtrl()

    End Sub
    Protected Sub HCD_TextChanged(sender As Object, e As EventArgs) Handles HCD.TextChanged
        ' Non-numeric input, or a number outside the Integer range, is replaced by the current
        ' number so CInt below does not fail.
        ' IsNumeric also accepts forms such as "12.5", which CInt rounds to 12.
        If IsNumeric(HCD.Text) = False OrElse Math.Round(CDbl(HCD.Text)) > Integer.MaxValue OrElse Math.Round(CDbl(HCD.Text)) < Integer.MinValue Then
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        End If
        ' The page field and the copy in pm are both updated, and pm is written back to the
        ' session so the new number carries over to later requests for this user.
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = CInt(HCD.Text)
        pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = CInt(HCD.Text)
        Session("Param") = pm

        ' The "000" format sets a minimum width of three: 5 becomes "005", while 1234 stays
        ' "1234". The padded text is what the HNM lookup on the next line uses.
        HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
        HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " And HCD = " & HCD.Text, "")

        ' The two Set routines run before Prs_ボタンCtrl so that the layout pass sees whatever they
        ' update for the new number.
        Prs_有無Set()   ' --- 帳票出力確定（存在有無チェック）
        Prs_状況Set()
        Prs_ボタンCtrl()
    End Sub


End Class
End Namespace
