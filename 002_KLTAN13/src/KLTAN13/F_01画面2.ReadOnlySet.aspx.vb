' Locks, colours and hides input controls on this page according to two page-level values, gikbn1
' and gdiv, and sets the caption of one label. The controls form ten groups named by a group
' prefix and a column digit, so one column repeats across groups; column 5, for example, runs
' FC1_015, FC1_025 up to FC1_105. ReadOnlySet only switches things off: it sets ReadOnly to True
' and Visible to False and never sets them back, so anything that must become editable or visible
' again has to be reset outside this method before it runs. Imports System.Drawing supplies
' ColorTranslator for the background colour.
Imports System.Drawing
Namespace KLTAN13
Partial Public Class F_01画面2
    Inherits System.Web.UI.Page




    ''' <summary>
    ''' Runs independent checks in sequence: the gikbn1 = 0 lock-and-colour block, two separate
    ''' rules that hide column 5, and the gdiv 7/8 rule for the caption and column 9. Because they
    ''' are separate If blocks, several can apply in one call. For example, gikbn1 = 0 with gdiv = 7
    ''' locks the main columns, leaves column 5 unlocked but coloured and then hidden, hides the
    ''' already locked column 9, and sets the caption to 標準負担額.
    ''' </summary>
    Private Sub ReadOnlySet()
        ' Only gikbn1 = 0 locks or colours anything; for any other value every control keeps the
        ' ReadOnly state and colour it already had.
        If gikbn1 = 0 Then '異動不可、退職は一旦保留、一覧が不可になり非活性がはずされるたびにコントロールを初期化するため
            ' Locks columns 1, 2, 3, 9, 8, 4 and 6 in every group, plus the 0 cell of groups 2 to
            ' 9. Column 5 is handled separately below because its lock also depends on gdiv.
            FC1_011.ReadOnly = True
            FC1_012.ReadOnly = True
            FC1_013.ReadOnly = True
            FC1_019.ReadOnly = True
            FC1_018.ReadOnly = True
            FC1_014.ReadOnly = True
            FC1_016.ReadOnly = True
            FC1_020.ReadOnly = True
            FC1_021.ReadOnly = True
            FC1_022.ReadOnly = True
            FC1_023.ReadOnly = True
            FC1_029.ReadOnly = True
            FC1_028.ReadOnly = True
            FC1_024.ReadOnly = True
            FC1_026.ReadOnly = True
            FC1_030.ReadOnly = True
            FC1_031.ReadOnly = True
            FC1_032.ReadOnly = True
            FC1_033.ReadOnly = True
            FC1_039.ReadOnly = True
            FC1_038.ReadOnly = True
            FC1_034.ReadOnly = True
            FC1_036.ReadOnly = True
            FC1_040.ReadOnly = True
            FC1_041.ReadOnly = True
            FC1_042.ReadOnly = True
            FC1_043.ReadOnly = True
            FC1_049.ReadOnly = True
            FC1_048.ReadOnly = True
            FC1_044.ReadOnly = True
            FC1_046.ReadOnly = True
            FC1_050.ReadOnly = True
            FC1_051.ReadOnly = True
            FC1_052.ReadOnly = True
            FC1_053.ReadOnly = True
            FC1_059.ReadOnly = True
            FC1_058.ReadOnly = True
            FC1_054.ReadOnly = True
            FC1_056.ReadOnly = True
            FC1_060.ReadOnly = True
            FC1_061.ReadOnly = True
            FC1_062.ReadOnly = True
            FC1_063.ReadOnly = True
            FC1_069.ReadOnly = True
            FC1_068.ReadOnly = True
            FC1_064.ReadOnly = True
            FC1_066.ReadOnly = True
            FC1_070.ReadOnly = True
            FC1_071.ReadOnly = True
            FC1_072.ReadOnly = True
            FC1_073.ReadOnly = True
            FC1_079.ReadOnly = True
            FC1_078.ReadOnly = True
            FC1_074.ReadOnly = True
            FC1_076.ReadOnly = True
            FC1_080.ReadOnly = True
            FC1_081.ReadOnly = True
            FC1_082.ReadOnly = True
            FC1_083.ReadOnly = True
            FC1_089.ReadOnly = True
            FC1_088.ReadOnly = True
            FC1_084.ReadOnly = True
            FC1_086.ReadOnly = True
            FC1_090.ReadOnly = True
            FC1_091.ReadOnly = True
            FC1_092.ReadOnly = True
            FC1_093.ReadOnly = True
            FC1_099.ReadOnly = True
            FC1_098.ReadOnly = True
            FC1_094.ReadOnly = True
            FC1_096.ReadOnly = True
            ' Group 10 uses the prefix 10, so its cells are FC1_101 to FC1_109, listed in the same
            ' column order as the other groups.
            FC1_101.ReadOnly = True
            FC1_102.ReadOnly = True
            FC1_103.ReadOnly = True
            FC1_109.ReadOnly = True
            FC1_108.ReadOnly = True
            FC1_104.ReadOnly = True
            FC1_106.ReadOnly = True

            ' Inside this block gikbn1 is already 0, so only gdiv decides here. With gdiv 2, 4 or
            ' 5, column 5 is locked too; with any other gdiv it stays editable.
            If gikbn1 = 0 And (gdiv = 2 Or gdiv = 4 Or gdiv = 5) Then
                FC1_015.ReadOnly = True
                FC1_025.ReadOnly = True
                FC1_035.ReadOnly = True
                FC1_045.ReadOnly = True
                FC1_055.ReadOnly = True
                FC1_065.ReadOnly = True
                FC1_075.ReadOnly = True
                FC1_085.ReadOnly = True
                FC1_095.ReadOnly = True
                FC1_105.ReadOnly = True
            End If

            '入力不可コントロールの色変更
            FC1_011.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            ' From FC1_011 above through FC1_106, every control locked above and column 5 of every
            ' group get the same background colour string. Column 5 is therefore coloured even
            ' when gdiv leaves it editable, so the colour alone does not show whether a cell
            ' accepts input.
            FC1_012.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_013.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_019.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_018.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_014.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_015.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_016.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_020.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_021.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_022.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_023.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_029.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_028.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_024.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_025.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_026.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_030.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_031.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_032.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_033.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_039.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_038.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_034.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_035.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_036.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_040.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_041.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_042.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_043.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_049.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_048.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_044.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_045.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_046.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_050.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_051.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_052.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_053.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_059.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_058.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_054.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_055.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_056.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_060.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_061.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_062.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_063.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_069.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_068.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_064.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_065.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_066.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_070.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_071.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_072.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_073.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_079.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_078.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_074.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_075.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_076.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_080.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_081.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_082.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_083.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_089.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_088.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_084.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_085.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_086.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_090.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_091.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_092.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_093.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_099.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_098.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_094.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_095.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_096.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_101.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_102.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_103.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_109.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_108.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_104.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_105.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            FC1_106.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
        End If
        ' gdiv 1, 3, 6, 7 or 8 hides column 5 in all ten groups. Hiding does not undo the ReadOnly
        ' state or colour set above; the controls are just not rendered.
        If gdiv = 1 Or gdiv = 3 Or gdiv = 6 Or gdiv = 7 Or gdiv = 8 Then
            FC1_015.Visible = False
            FC1_025.Visible = False
            FC1_035.Visible = False
            FC1_045.Visible = False
            FC1_055.Visible = False
            FC1_065.Visible = False
            FC1_075.Visible = False
            FC1_085.Visible = False
            FC1_095.Visible = False
            FC1_105.Visible = False
        End If
        ' gikbn1 2 or 3 hides the same column 5 cells regardless of gdiv. Together with the rule
        ' above, this method leaves column 5 visible only when gdiv is not 1, 3, 6, 7 or 8 and
        ' gikbn1 is neither 2 nor 3. With gdiv = 2 and gikbn1 = 0, for example, it stays visible
        ' but locked.
        If gikbn1 = 2 Or gikbn1 = 3 Then
            FC1_015.Visible = False
            FC1_025.Visible = False
            FC1_035.Visible = False
            FC1_045.Visible = False
            FC1_055.Visible = False
            FC1_065.Visible = False
            FC1_075.Visible = False
            FC1_085.Visible = False
            FC1_095.Visible = False
            FC1_105.Visible = False
        End If
        ' Text001 is rewritten on every call by one branch or the other, so its caption always
        ' follows the current gdiv. gdiv 7 or 8 also hides column 9 in all groups; with gikbn1 = 0
        ' those cells were already locked and coloured above.
        If gdiv = 7 Or gdiv = 8 Then
            Text001.Text = "標準負担額"
            FC1_019.Visible = False
            FC1_029.Visible = False
            FC1_039.Visible = False
            FC1_049.Visible = False
            FC1_059.Visible = False
            FC1_069.Visible = False
            FC1_079.Visible = False
            FC1_089.Visible = False
            FC1_099.Visible = False
            FC1_109.Visible = False

        Else
            ' Every other gdiv gets this caption, including 1, 3 and 6, which hide column 5.
            ' Column 9 visibility is not touched on this path.
            Text001.Text = "減免金額"
        End If

    End Sub

End Class
End Namespace
