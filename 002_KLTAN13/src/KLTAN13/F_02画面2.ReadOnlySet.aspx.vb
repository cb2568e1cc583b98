' Locks, tints, hides and relabels a ten-row grid of FC2 input controls according to two
' page-level codes, gikbn1 and gdiv. ReadOnlySet works in four independent passes. When gikbn1 is
' 0, it makes most fields read-only and gives them one fixed background color. It then hides the
' fifth field of every row for certain gdiv or gikbn1 values, and finally hides the ninth field of
' every row and chooses the Text001 caption from gdiv. It only ever sets ReadOnly to True and
' Visible to False, so it cannot undo an earlier lock or hide.
Option Explicit On
Option Strict On
Imports System.Data.SqlClient

Namespace KLTAN13
Partial Public Class F_02画面2

    Inherits System.Web.UI.Page

    '''<summary>
    '''Text001 コントロール。
    '''</summary>
    Protected WithEvents Text001 As Global.System.Web.UI.WebControls.Label

    '2016/4/1 外来対応START
    Private Sub ReadOnlySet()
        ' Only the exact value 0 triggers the lock and tint; any other gikbn1 leaves ReadOnly and
        ' BackColor as they already were. Fields are named FC2_rrc, with rr the row (01 to 10) and
        ' c the position in that row. Positions 1, 2, 3, 4, 6, 8 and 9 are locked unconditionally
        ' here, position 7 is never touched by this method, and position 5 is decided by gdiv
        ' below.
        If gikbn1 = 0 Then
            ' Row 01 starts at position 1, because FC2_010 does not appear in this method; FC2_100
            ' does not appear in row 10 either. So those two positions are neither locked nor
            ' tinted, while rows 02 to 09 also lock their position 0 field.
            Me.FC2_011.ReadOnly = True
            Me.FC2_012.ReadOnly = True
            Me.FC2_013.ReadOnly = True
            Me.FC2_019.ReadOnly = True
            Me.FC2_018.ReadOnly = True

            Me.FC2_014.ReadOnly = True
            Me.FC2_016.ReadOnly = True

            Me.FC2_020.ReadOnly = True
            Me.FC2_021.ReadOnly = True
            Me.FC2_022.ReadOnly = True
            Me.FC2_023.ReadOnly = True
            Me.FC2_029.ReadOnly = True
            Me.FC2_028.ReadOnly = True
            Me.FC2_024.ReadOnly = True
            Me.FC2_026.ReadOnly = True

            Me.FC2_030.ReadOnly = True
            Me.FC2_031.ReadOnly = True
            Me.FC2_032.ReadOnly = True
            Me.FC2_033.ReadOnly = True
            Me.FC2_039.ReadOnly = True
            Me.FC2_038.ReadOnly = True
            Me.FC2_034.ReadOnly = True
            Me.FC2_036.ReadOnly = True

            Me.FC2_040.ReadOnly = True
            Me.FC2_041.ReadOnly = True
            Me.FC2_042.ReadOnly = True
            Me.FC2_043.ReadOnly = True
            Me.FC2_049.ReadOnly = True
            Me.FC2_048.ReadOnly = True
            Me.FC2_044.ReadOnly = True
            Me.FC2_046.ReadOnly = True

            Me.FC2_050.ReadOnly = True
            Me.FC2_051.ReadOnly = True
            Me.FC2_052.ReadOnly = True
            Me.FC2_053.ReadOnly = True
            Me.FC2_059.ReadOnly = True
            Me.FC2_058.ReadOnly = True
            Me.FC2_054.ReadOnly = True
            Me.FC2_056.ReadOnly = True


            Me.FC2_060.ReadOnly = True
            Me.FC2_061.ReadOnly = True
            Me.FC2_062.ReadOnly = True
            Me.FC2_063.ReadOnly = True
            Me.FC2_069.ReadOnly = True
            Me.FC2_068.ReadOnly = True
            Me.FC2_064.ReadOnly = True
            Me.FC2_066.ReadOnly = True

            Me.FC2_070.ReadOnly = True
            Me.FC2_071.ReadOnly = True
            Me.FC2_072.ReadOnly = True
            Me.FC2_073.ReadOnly = True
            Me.FC2_079.ReadOnly = True
            Me.FC2_078.ReadOnly = True
            Me.FC2_074.ReadOnly = True
            Me.FC2_076.ReadOnly = True

            Me.FC2_080.ReadOnly = True
            Me.FC2_081.ReadOnly = True
            Me.FC2_082.ReadOnly = True
            Me.FC2_083.ReadOnly = True
            Me.FC2_089.ReadOnly = True
            Me.FC2_088.ReadOnly = True
            Me.FC2_084.ReadOnly = True
            Me.FC2_086.ReadOnly = True

            Me.FC2_090.ReadOnly = True
            Me.FC2_091.ReadOnly = True
            Me.FC2_092.ReadOnly = True
            Me.FC2_093.ReadOnly = True
            Me.FC2_099.ReadOnly = True
            Me.FC2_098.ReadOnly = True
            Me.FC2_094.ReadOnly = True
            Me.FC2_096.ReadOnly = True

            ' Row 10 continues the row-then-position scheme with three-digit numbers 101 to 109,
            ' following row 09 (FC2_090 to FC2_099).
            Me.FC2_101.ReadOnly = True
            Me.FC2_102.ReadOnly = True
            Me.FC2_103.ReadOnly = True
            Me.FC2_109.ReadOnly = True
            Me.FC2_108.ReadOnly = True
            Me.FC2_104.ReadOnly = True
            Me.FC2_106.ReadOnly = True

            ' Position 5 of each row is locked only when gdiv is 2, 4 or 5. The enclosing If
            ' already guarantees gikbn1 = 0, so gdiv alone decides here. Example: gikbn1 = 0 and
            ' gdiv = 3 locks positions 1 to 4, 6, 8 and 9 in each row but leaves FC2_015 through
            ' FC2_105 editable; the gdiv check further down then hides them.
            If gikbn1 = 0 And (gdiv = 2 Or gdiv = 4 Or gdiv = 5) Then
                Me.FC2_015.ReadOnly = True
                Me.FC2_025.ReadOnly = True
                Me.FC2_035.ReadOnly = True
                Me.FC2_045.ReadOnly = True
                Me.FC2_055.ReadOnly = True
                Me.FC2_065.ReadOnly = True
                Me.FC2_075.ReadOnly = True
                Me.FC2_085.ReadOnly = True
                Me.FC2_095.ReadOnly = True
                Me.FC2_105.ReadOnly = True

            End If

            ' The tint covers the 78 fields locked above plus all ten position-5 fields, whether
            ' or not gdiv locked those, giving 88 assignments of one and the same color literal.
            ' Changing the color therefore means editing every one of these lines.
            Me.FC2_011.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_012.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_013.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_019.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_018.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_014.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_015.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_016.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_020.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_021.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_022.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_023.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_029.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_028.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_024.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_025.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_026.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_030.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_031.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_032.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_033.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_039.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_038.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_034.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_035.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_036.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_040.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_041.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_042.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_043.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_049.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_048.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_044.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_045.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_046.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_050.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_051.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_052.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_053.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_059.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_058.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_054.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_055.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_056.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_060.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_061.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_062.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_063.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_069.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_068.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_064.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_065.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_066.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_070.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_071.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_072.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_073.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_079.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_078.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_074.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_075.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_076.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_080.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_081.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_082.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_083.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_089.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_088.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_084.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_085.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_086.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_090.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_091.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_092.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_093.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_099.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_098.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_094.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_095.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_096.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_101.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_102.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_103.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_109.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_108.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_104.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_105.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            Me.FC2_106.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")

        End If

        ' This pass and the next run regardless of the gikbn1 = 0 block and regardless of each
        ' other. Position 5 in every row is hidden when gdiv is 1, 3, 6, 7 or 8, or when gikbn1 is
        ' 2, 3 or 4, and either condition alone is enough. A control with Visible set to False is
        ' not rendered, so any lock or tint it received above no longer shows. Example: gdiv = 4
        ' with gikbn1 = 0 locks, tints and shows position 5; gdiv = 4 with gikbn1 = 3 leaves it
        ' unlocked, untinted by this method and hidden.
        If gdiv = 1 Or gdiv = 3 Or gdiv = 6 Or gdiv = 7 Or gdiv = 8 Then
            Me.FC2_015.Visible = False
            Me.FC2_025.Visible = False
            Me.FC2_035.Visible = False
            Me.FC2_045.Visible = False
            Me.FC2_055.Visible = False
            Me.FC2_065.Visible = False
            Me.FC2_075.Visible = False
            Me.FC2_085.Visible = False
            Me.FC2_095.Visible = False
            Me.FC2_105.Visible = False
        End If

        ' This test depends only on gikbn1. A gikbn1 of 0, 1 or any value outside 2 to 4 leaves
        ' position 5 visible unless the gdiv test above already hid it.
        If gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 4 Then
            Me.FC2_015.Visible = False
            Me.FC2_025.Visible = False
            Me.FC2_035.Visible = False
            Me.FC2_045.Visible = False
            Me.FC2_055.Visible = False
            Me.FC2_065.Visible = False
            Me.FC2_075.Visible = False
            Me.FC2_085.Visible = False
            Me.FC2_095.Visible = False
            Me.FC2_105.Visible = False
        End If

        ' gdiv 7 and 8 are the only values that switch the caption and hide position 9 of every
        ' row (FC2_019 through FC2_109). Both values are also in the earlier gdiv list, so with 7
        ' or 8 positions 5 and 9 are both hidden in all ten rows.
        If gdiv = 7 Or gdiv = 8 Then
            Me.Text001.Text = "標準負担額"
            ' When gikbn1 is 0, the position 9 fields were already locked and tinted above; hiding
            ' them here removes them from the page regardless of that state.
            Me.FC2_019.Visible = False
            Me.FC2_029.Visible = False
            Me.FC2_039.Visible = False
            Me.FC2_049.Visible = False
            Me.FC2_059.Visible = False
            Me.FC2_069.Visible = False
            Me.FC2_079.Visible = False
            Me.FC2_089.Visible = False
            Me.FC2_099.Visible = False
            Me.FC2_109.Visible = False
        Else
            ' Every gdiv value other than 7 and 8 gets this caption, including values outside 1 to
            ' 8. Because both branches assign Text001.Text, the label never keeps its previous
            ' text once this method has run.
            Me.Text001.Text = "減免金額"
        End If

    End Sub

End Class
End Namespace
