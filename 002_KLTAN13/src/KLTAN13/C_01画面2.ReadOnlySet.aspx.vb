' Decides which numbered entry controls on this page can be edited or seen, and which caption
' Text001 shows, using the values gikbn1 and gdiv, which the method reads but never changes.
' ReadOnlySet only ever switches controls to read-only or hidden and never back, so any control it
' skips keeps whatever state the markup or earlier code gave it. The gikbn1 check decides locking
' and tinting. Both gikbn1 and gdiv decide whether the controls ending in 5 are hidden, and gdiv
' alone decides whether they are locked. The closing gdiv check hides the controls ending in 9 and
' chooses between two caption texts.
Namespace KLTAN13
Partial Public Class C_01画面2
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' When gikbn1 is 0, locks and tints the fields. Hides the CC_xx5 controls for several gikbn1
    ''' and gdiv values. For gdiv 7 or 8 it also hides the CC_xx9 controls and leaves early with its
    ''' own caption. For example, gikbn1 = 0 with gdiv = 3 makes every listed field read-only and
    ''' tinted, then hides the CC_xx5 set, and ends with Text001 showing 減免金額.
    ''' </summary>
    Private Sub ReadOnlySet()
        ' Only gikbn1 = 0 locks and colours fields. Any other value, including 2 to 5, skips every
        ' read-only and colour change here, so those fields stay as the markup left them.
        If gikbn1 = 0 Then
            ' The CC_xx5 controls are not in this list because their lock depends on gdiv just
            ' below. Every other control named in this block is locked whenever gikbn1 is 0.
            CC_011.ReadOnly = True
            CC_012.ReadOnly = True
            CC_013.ReadOnly = True
            CC_019.ReadOnly = True
            CC_018.ReadOnly = True
            CC_014.ReadOnly = True
            CC_016.ReadOnly = True
            CC_020.ReadOnly = True
            CC_021.ReadOnly = True
            CC_022.ReadOnly = True
            CC_023.ReadOnly = True
            CC_029.ReadOnly = True
            CC_028.ReadOnly = True
            CC_024.ReadOnly = True
            CC_026.ReadOnly = True
            CC_030.ReadOnly = True
            CC_031.ReadOnly = True
            CC_032.ReadOnly = True
            CC_033.ReadOnly = True
            CC_039.ReadOnly = True
            CC_038.ReadOnly = True
            CC_034.ReadOnly = True
            CC_036.ReadOnly = True
            CC_040.ReadOnly = True
            CC_041.ReadOnly = True
            CC_042.ReadOnly = True
            CC_043.ReadOnly = True
            CC_049.ReadOnly = True
            CC_048.ReadOnly = True
            CC_044.ReadOnly = True
            CC_046.ReadOnly = True
            CC_050.ReadOnly = True
            CC_051.ReadOnly = True
            CC_052.ReadOnly = True
            CC_053.ReadOnly = True
            CC_059.ReadOnly = True
            CC_058.ReadOnly = True
            CC_054.ReadOnly = True
            CC_056.ReadOnly = True
            CC_060.ReadOnly = True
            CC_061.ReadOnly = True
            CC_062.ReadOnly = True
            CC_063.ReadOnly = True
            CC_069.ReadOnly = True
            CC_068.ReadOnly = True
            CC_064.ReadOnly = True
            CC_066.ReadOnly = True
            CC_070.ReadOnly = True
            CC_071.ReadOnly = True
            CC_072.ReadOnly = True
            CC_073.ReadOnly = True
            CC_079.ReadOnly = True
            CC_078.ReadOnly = True
            CC_074.ReadOnly = True
            CC_076.ReadOnly = True
            CC_080.ReadOnly = True
            CC_081.ReadOnly = True
            CC_082.ReadOnly = True
            CC_083.ReadOnly = True
            CC_089.ReadOnly = True
            CC_088.ReadOnly = True
            CC_084.ReadOnly = True
            CC_086.ReadOnly = True
            CC_090.ReadOnly = True
            CC_091.ReadOnly = True
            CC_092.ReadOnly = True
            CC_093.ReadOnly = True
            CC_099.ReadOnly = True
            CC_098.ReadOnly = True
            CC_094.ReadOnly = True
            CC_096.ReadOnly = True
            ' The last group runs CC_101 to CC_109 in the same order as the groups before it.
            CC_101.ReadOnly = True
            CC_102.ReadOnly = True
            CC_103.ReadOnly = True
            CC_109.ReadOnly = True
            CC_108.ReadOnly = True
            CC_104.ReadOnly = True
            CC_106.ReadOnly = True

            ' Inside this block gikbn1 is already 0, so only gdiv decides here. gdiv 2, 4 or 5
            ' locks the CC_xx5 fields, and these are exactly the values the later gdiv check does
            ' not hide. With any other gdiv the CC_xx5 fields stay editable.
            If gikbn1 = 0 And (gdiv = 2 Or gdiv = 4 Or gdiv = 5) Then
                CC_015.ReadOnly = True
                CC_025.ReadOnly = True
                CC_035.ReadOnly = True
                CC_045.ReadOnly = True
                CC_055.ReadOnly = True
                CC_065.ReadOnly = True
                CC_075.ReadOnly = True
                CC_085.ReadOnly = True
                CC_095.ReadOnly = True
                CC_105.ReadOnly = True
            End If

            ' Every field this block handles gets the same background from one repeated colour
            ' string. That includes the CC_xx5 ones, whether or not gdiv locked them, so the tint
            ' also lands on CC_xx5 fields left editable. Changing the colour means changing each
            ' of these lines.
            CC_011.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_012.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_013.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_019.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_018.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_014.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_015.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_016.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_020.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_021.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_022.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_023.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_029.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_028.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_024.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_025.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_026.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_030.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_031.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_032.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_033.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_039.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_038.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_034.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_035.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_036.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_040.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_041.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_042.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_043.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_049.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_048.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_044.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_045.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_046.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_050.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_051.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_052.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_053.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_059.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_058.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_054.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_055.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_056.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_060.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_061.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_062.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_063.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_069.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_068.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_064.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_065.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_066.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_070.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_071.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_072.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_073.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_079.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_078.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_074.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_075.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_076.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_080.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_081.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_082.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_083.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_089.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_088.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_084.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_085.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_086.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_090.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_091.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_092.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_093.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_099.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_098.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_094.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_095.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_096.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_101.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_102.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_103.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_109.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_108.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_104.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_105.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            CC_106.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
        End If

        ' Hides the CC_xx5 controls for gikbn1 values 2 to 5. This check and the gdiv check below
        ' are independent, so either one is enough, and the method never makes a hidden control
        ' visible again. Example: gikbn1 = 2 with gdiv = 2 hides them here even though gdiv alone
        ' would keep them shown.
        If gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 4 Or gikbn1 = 5 Then
            CC_015.Visible = False
            CC_025.Visible = False
            CC_035.Visible = False
            CC_045.Visible = False
            CC_055.Visible = False
            CC_065.Visible = False
            CC_075.Visible = False
            CC_085.Visible = False
            CC_095.Visible = False
            CC_105.Visible = False
        End If

        ' For gdiv 1, 3, 6, 7 or 8 the same CC_xx5 set is hidden whatever gikbn1 is. So with
        ' gikbn1 = 0 and gdiv = 3, the fields just tinted above end up not visible. gdiv values
        ' not named in either check, such as 0, leave them shown unless gikbn1 hid them.
        If gdiv = 1 Or gdiv = 3 Or gdiv = 6 Or gdiv = 7 Or gdiv = 8 Then
            CC_015.Visible = False
            CC_025.Visible = False
            CC_035.Visible = False
            CC_045.Visible = False
            CC_055.Visible = False
            CC_065.Visible = False
            CC_075.Visible = False
            CC_085.Visible = False
            CC_095.Visible = False
            CC_105.Visible = False
        End If

        ' gdiv 7 or 8 has already hidden the CC_xx5 controls above. Here the CC_xx9 set is hidden
        ' as well, and the caption changes.
        If gdiv = 7 Or gdiv = 8 Then
            ' Caption used only for gdiv 7 or 8. It is set before the early exit so the default
            ' caption at the end of the method cannot overwrite it.
            Text001.Text = "標準負担額"
            CC_019.Visible = False
            CC_029.Visible = False
            CC_039.Visible = False
            CC_049.Visible = False
            CC_059.Visible = False
            CC_069.Visible = False
            CC_079.Visible = False
            CC_089.Visible = False
            CC_099.Visible = False
            CC_109.Visible = False

            ' Returning here is what keeps 標準負担額 on Text001. Without it, the next line would
            ' replace the caption with 減免金額.
            Exit Sub

        End If
        ' Caption for every gdiv other than 7 or 8, including values no check above names. Because
        ' one of the two captions is always assigned, Text001 never keeps text from the markup
        ' after this method runs.
        Text001.Text = "減免金額"

    End Sub

    '------------------
    '明細画面用
    '------------------
End Class
End Namespace
