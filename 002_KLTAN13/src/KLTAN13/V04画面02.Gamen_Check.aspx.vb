Option Strict Off
Imports System.Data.OleDb
Imports System.Data.SqlClient
Namespace KLTAN13
Partial Class V04画面02
    Inherits System.Web.UI.Page

    ' Used by Gamen_Check in place of the runtime IsNumeric. It accepts exactly the text that
    ' Decimal.Parse reads with the current culture, so every field that passes can be formatted.
    Private Shared Function IsNumeric(ByVal value As String) As Boolean
        ' Decimal.TryParse with only a string and an out value reads the text with
        ' NumberStyles.Number and the current culture. Decimal.Parse(String) in the Else branches
        ' uses the same rules, so a field that passes here cannot throw when it is parsed again.
        ' The value left in d is discarded, so each valid field is parsed twice.
        Dim d As Decimal
        ' Some examples under these rules. "1,234" and " 12 " pass, because group separators and
        ' surrounding spaces are allowed, and " 12 " is later shown as "12". "12-" passes with its
        ' trailing sign and is shown as "-12". "1e3" fails, and so does text with a currency sign.
        ' A number beyond the Decimal range makes TryParse return False instead of throwing, so it
        ' is reset to 0 like any other bad entry.
        Return Decimal.TryParse(value, d)
    End Function

    ''************************
    ''チェック処理
    ''************************
    Private Function Gamen_Check() As Boolean
        ' Returns True only when every amount field holds a number. Every field is rewritten
        ' whatever the result: valid amounts are reformatted and invalid ones become 0. So by the
        ' time False is returned, the bad entry is already gone from the screen. FocusSet records
        ' that at least one field failed.
        Dim FocusSet As Boolean = False
        ' Holds the first field that failed, in the order the blocks below run. It stays Nothing
        ' when every field passes and is used only when FocusSet is True.
        Dim FocusCtrl As TextBox = Nothing
        '------------------------------
        '数値チェック
        '翌期繰越
        VN4_101.Text = StrConv(VN4_101.Text, VbStrConv.Narrow)
        ' The narrow conversion above has to run first so that IsNumeric and Decimal.Parse both
        ' see half-width text. An empty or blank field fails IsNumeric, so an amount left empty
        ' counts as an error, is reset to 0 and can take the focus.
        If Not (IsNumeric(VN4_101.Text)) Then
            ' With Option Strict Off the integer 0 becomes the string "0". That is also what the
            ' format below produces for zero, so a reset field looks like a valid zero.
            VN4_101.Text = 0
            ' Only the first failing field takes the focus. Later failures are still reset to 0
            ' but leave FocusCtrl alone, so reordering these blocks changes which field the user
            ' is sent to.
            If FocusSet = False Then
                ' FocusSet only ever moves from False to True within one call, and no later block
                ' clears it. A single failure anywhere therefore decides the return value.
                FocusSet = True
                ' VN4_101 is the first field tested. Whenever it fails, it is the control that
                ' receives the focus, whatever else fails after it.
                FocusCtrl = VN4_101
            End If
        Else
            ' Example: "1234567" becomes "1,234,567" and "-500" stays "-500". The format has no
            ' decimal places, so a fraction is rounded off: "1234.6" is shown as "1,235".
            ' Decimal.Parse accepts group separators, so a value already formatted on an earlier
            ' postback parses back to the same number and is shown unchanged.
            VN4_101.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN4_101.Text))
        End If
        'XT-S
        VN4_102.Text = StrConv(VN4_102.Text, VbStrConv.Narrow)
        ' Every amount field goes through the same three steps: narrow, test, then reset or
        ' reformat. A field added to this check needs all three, and it must set FocusSet and
        ' FocusCtrl in the same way, or its failure will not be reported.
        If Not (IsNumeric(VN4_102.Text)) Then
            ' The rejected text is overwritten here and kept nowhere else in this function. After
            ' the message the user sees "0" in this box, not what was typed, and has to enter the
            ' amount again.
            VN4_102.Text = 0
            ' Worked case: VN4_101 passed and this field fails. FocusSet is still False, so this
            ' field becomes the focus target. If VN4_101 had failed, this branch would be skipped
            ' and the focus would stay on VN4_101.
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_102
            End If
        Else
            ' This longer pattern prints the same text as the shorter one used for the first field
            ' of each group. Digits beyond the # placeholders are still printed and grouped:
            ' 123456789012 gives "123,456,789,012" under either pattern. The pattern length puts
            ' no cap on the amount.
            VN4_102.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_102.Text))
        End If
        ' The numbering jumps from VN4_102 to VN4_105. Only the controls named in this function
        ' are narrowed, tested and reformatted, so this check leaves any other control exactly as
        ' typed.
        VN4_105.Text = StrConv(VN4_105.Text, VbStrConv.Narrow)
        ' Because the narrow step ran first, a full-width entry such as "１２３４" reaches this test
        ' as "1234". It passes and is shown as "1,234".
        If Not (IsNumeric(VN4_105.Text)) Then
            VN4_105.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_105
            End If
        Else
            ' Zero is shown as "0" because the last placeholder is a 0. The leading # positions
            ' print nothing when there is no digit for them, so 5 is shown as "5" with no padding.
            VN4_105.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_105.Text))
        End If
        VN4_106.Text = StrConv(VN4_106.Text, VbStrConv.Narrow)
        ' Full-width signs and commas are narrowed along with the digits, so "－５００" reaches this
        ' test as "-500" and passes.
        If Not (IsNumeric(VN4_106.Text)) Then
            VN4_106.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_106
            End If
        Else
            ' Only the shown text is rounded, but that text replaces the entry. The next time this
            ' check runs it parses the rounded text, so a fraction dropped here cannot be
            ' recovered on a later postback.
            VN4_106.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_106.Text))
        End If
        ' Each block reads and writes only its own control. The blocks are linked only through
        ' FocusSet and FocusCtrl, so one can be moved without changing how another field is
        ' formatted; only the choice of focus target depends on the order.
        VN4_107.Text = StrConv(VN4_107.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_107.Text)) Then
            VN4_107.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_107
            End If
        Else
            ' A negative amount keeps its sign ahead of the grouped digits: -1234567 is shown as
            ' "-1,234,567".
            VN4_107.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_107.Text))
        End If
        VN4_108.Text = StrConv(VN4_108.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_108.Text)) Then
            VN4_108.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_108
            End If
        Else
            VN4_108.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_108.Text))
        End If
        'YT-S
        VN4_111.Text = StrConv(VN4_111.Text, VbStrConv.Narrow)
        ' VN4_111 opens the second group. It has the same role as VN4_101 in the first group and
        ' uses the same shorter pattern. This group checks only VN4_111, VN4_115, VN4_116 and
        ' VN4_118.
        If Not (IsNumeric(VN4_111.Text)) Then
            VN4_111.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_111
            End If
        Else
            VN4_111.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN4_111.Text))
        End If
        VN4_115.Text = StrConv(VN4_115.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_115.Text)) Then
            VN4_115.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_115
            End If
        Else
            VN4_115.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_115.Text))
        End If
        VN4_116.Text = StrConv(VN4_116.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_116.Text)) Then
            VN4_116.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_116
            End If
        Else
            VN4_116.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_116.Text))
        End If
        ' VN4_117 is not among the checked fields, so this group has four amount fields against
        ' six in the first. VN4_118 is its last amount.
        VN4_118.Text = StrConv(VN4_118.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_118.Text)) Then
            VN4_118.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_118
            End If
        Else
            VN4_118.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_118.Text))
        End If
        '------------------------------
        '数値チェック
        'XT-K
        VN4_130.Text = cm.StrCut(VN4_130.Text, VN4_130.MaxLength)
        ' The text field just above is only cut to its MaxLength. It is not tested and never sets
        ' FocusSet, so it cannot make this check fail; the same holds for every such field in the
        ' later groups.
        VN4_131.Text = StrConv(VN4_131.Text, VbStrConv.Narrow)
        ' VN4_131 is the first amount of XT-K. Like VN4_101 and VN4_111 it uses the shorter
        ' pattern, and VN4_132 and VN4_135 to VN4_138 use the longer one. Every group below
        ' repeats this layout, each led by a text field that is only cut.
        If Not (IsNumeric(VN4_131.Text)) Then
            VN4_131.Text = 0
            If FocusSet = False Then
                ' A failure in this group takes the focus only when no field in the two earlier
                ' groups failed. Otherwise FocusSet is already True by this point.
                FocusSet = True
                FocusCtrl = VN4_131
            End If
        Else
            VN4_131.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN4_131.Text))
        End If
        VN4_132.Text = StrConv(VN4_132.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_132.Text)) Then
            VN4_132.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_132
            End If
        Else
            ' In these patterns ',' marks where groups split; it is not a literal comma.
            ' String.Format with no provider uses the current culture's group separator. Under a
            ' culture that groups with periods, the shown text would contain periods.
            VN4_132.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_132.Text))
        End If
        VN4_135.Text = StrConv(VN4_135.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_135.Text)) Then
            VN4_135.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_135
            End If
        Else
            VN4_135.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_135.Text))
        End If
        VN4_136.Text = StrConv(VN4_136.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_136.Text)) Then
            VN4_136.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_136
            End If
        Else
            VN4_136.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_136.Text))
        End If
        VN4_137.Text = StrConv(VN4_137.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_137.Text)) Then
            VN4_137.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_137
            End If
        Else
            VN4_137.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_137.Text))
        End If
        VN4_138.Text = StrConv(VN4_138.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_138.Text)) Then
            VN4_138.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_138
            End If
        Else
            VN4_138.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_138.Text))
        End If
        'YT-K
        VN4_140.Text = cm.StrCut(VN4_140.Text, VN4_140.MaxLength)
        ' YT-K repeats XT-K with every control number raised by ten. VN4_140 is cut, VN4_141 uses
        ' the shorter pattern, and VN4_142 and VN4_145 to VN4_148 use the longer one.
        VN4_141.Text = StrConv(VN4_141.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_141.Text)) Then
            VN4_141.Text = 0
            ' A failure here is reported by focus only if every field of the S groups and of XT-K
            ' passed, because all of those blocks run earlier.
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_141
            End If
        Else
            VN4_141.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN4_141.Text))
        End If
        VN4_142.Text = StrConv(VN4_142.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_142.Text)) Then
            VN4_142.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_142
            End If
        Else
            VN4_142.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_142.Text))
        End If
        VN4_145.Text = StrConv(VN4_145.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_145.Text)) Then
            ' No block compares one amount with another or adds amounts up. Each field is judged
            ' on its own text alone, so a combination of individually valid amounts always passes.
            VN4_145.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_145
            End If
        Else
            VN4_145.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_145.Text))
        End If
        VN4_146.Text = StrConv(VN4_146.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_146.Text)) Then
            VN4_146.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_146
            End If
        Else
            VN4_146.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_146.Text))
        End If
        VN4_147.Text = StrConv(VN4_147.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_147.Text)) Then
            VN4_147.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_147
            End If
        Else
            VN4_147.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_147.Text))
        End If
        VN4_148.Text = StrConv(VN4_148.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_148.Text)) Then
            VN4_148.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_148
            End If
        Else
            VN4_148.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_148.Text))
        End If
        '------------------------------
        '数値チェック
        'XT-M
        VN4_150.Text = cm.StrCut(VN4_150.Text, VN4_150.MaxLength)
        ' XT-M keeps the K layout with numbers raised by twenty. VN4_150 is cut, VN4_151 uses the
        ' shorter pattern, and VN4_152 and VN4_155 to VN4_158 use the longer one.
        VN4_151.Text = StrConv(VN4_151.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_151.Text)) Then
            VN4_151.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_151
            End If
        Else
            VN4_151.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN4_151.Text))
        End If
        VN4_152.Text = StrConv(VN4_152.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_152.Text)) Then
            VN4_152.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_152
            End If
        Else
            VN4_152.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_152.Text))
        End If
        VN4_155.Text = StrConv(VN4_155.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_155.Text)) Then
            VN4_155.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_155
            End If
        Else
            VN4_155.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_155.Text))
        End If
        VN4_156.Text = StrConv(VN4_156.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_156.Text)) Then
            VN4_156.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_156
            End If
        Else
            VN4_156.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_156.Text))
        End If
        VN4_157.Text = StrConv(VN4_157.Text, VbStrConv.Narrow)
        ' No block checks Enabled, Visible or ReadOnly before reading Text. Every listed control
        ' is tested and rewritten whether or not the user could edit it.
        If Not (IsNumeric(VN4_157.Text)) Then
            VN4_157.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_157
            End If
        Else
            VN4_157.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_157.Text))
        End If
        VN4_158.Text = StrConv(VN4_158.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_158.Text)) Then
            VN4_158.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_158
            End If
        Else
            VN4_158.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_158.Text))
        End If
        'YT-M
        VN4_160.Text = cm.StrCut(VN4_160.Text, VN4_160.MaxLength)
        ' YT-M mirrors XT-M ten numbers higher, from VN4_160 to VN4_168, with VN4_161 on the
        ' shorter pattern.
        VN4_161.Text = StrConv(VN4_161.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_161.Text)) Then
            VN4_161.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_161
            End If
        Else
            VN4_161.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN4_161.Text))
        End If
        VN4_162.Text = StrConv(VN4_162.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_162.Text)) Then
            VN4_162.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_162
            End If
        Else
            VN4_162.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_162.Text))
        End If
        VN4_165.Text = StrConv(VN4_165.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_165.Text)) Then
            VN4_165.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_165
            End If
        Else
            VN4_165.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_165.Text))
        End If
        VN4_166.Text = StrConv(VN4_166.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_166.Text)) Then
            VN4_166.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_166
            End If
        Else
            VN4_166.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_166.Text))
        End If
        VN4_167.Text = StrConv(VN4_167.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_167.Text)) Then
            VN4_167.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_167
            End If
        Else
            VN4_167.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_167.Text))
        End If
        VN4_168.Text = StrConv(VN4_168.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_168.Text)) Then
            VN4_168.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_168
            End If
        Else
            VN4_168.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_168.Text))
        End If
        '------------------------------
        '数値チェック
        'XT-P
        VN4_170.Text = cm.StrCut(VN4_170.Text, VN4_170.MaxLength)
        ' XT-P follows the same layout again. VN4_170 is cut, VN4_171 uses the shorter pattern,
        ' and VN4_172 and VN4_175 to VN4_178 use the longer one.
        VN4_171.Text = StrConv(VN4_171.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_171.Text)) Then
            VN4_171.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_171
            End If
        Else
            VN4_171.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN4_171.Text))
        End If
        VN4_172.Text = StrConv(VN4_172.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_172.Text)) Then
            VN4_172.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_172
            End If
        Else
            VN4_172.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_172.Text))
        End If
        VN4_175.Text = StrConv(VN4_175.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_175.Text)) Then
            VN4_175.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_175
            End If
        Else
            VN4_175.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_175.Text))
        End If
        VN4_176.Text = StrConv(VN4_176.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_176.Text)) Then
            VN4_176.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_176
            End If
        Else
            VN4_176.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_176.Text))
        End If
        VN4_177.Text = StrConv(VN4_177.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_177.Text)) Then
            VN4_177.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_177
            End If
        Else
            VN4_177.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_177.Text))
        End If
        VN4_178.Text = StrConv(VN4_178.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_178.Text)) Then
            VN4_178.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_178
            End If
        Else
            VN4_178.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_178.Text))
        End If
        'YT-P
        VN4_180.Text = cm.StrCut(VN4_180.Text, VN4_180.MaxLength)
        ' YT-P mirrors XT-P ten numbers higher, from VN4_180 to VN4_188, with VN4_181 on the
        ' shorter pattern.
        VN4_181.Text = StrConv(VN4_181.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_181.Text)) Then
            VN4_181.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_181
            End If
        Else
            VN4_181.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN4_181.Text))
        End If
        VN4_182.Text = StrConv(VN4_182.Text, VbStrConv.Narrow)
        ' Reformatting also runs on fields the user did not touch. An untouched field holding "0"
        ' is written back as "0", and one holding "1,000" is written back unchanged.
        If Not (IsNumeric(VN4_182.Text)) Then
            VN4_182.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_182
            End If
        Else
            VN4_182.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_182.Text))
        End If
        VN4_185.Text = StrConv(VN4_185.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_185.Text)) Then
            VN4_185.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_185
            End If
        Else
            VN4_185.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_185.Text))
        End If
        VN4_186.Text = StrConv(VN4_186.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_186.Text)) Then
            VN4_186.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_186
            End If
        Else
            VN4_186.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_186.Text))
        End If
        VN4_187.Text = StrConv(VN4_187.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_187.Text)) Then
            VN4_187.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_187
            End If
        Else
            VN4_187.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_187.Text))
        End If
        VN4_188.Text = StrConv(VN4_188.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_188.Text)) Then
            VN4_188.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_188
            End If
        Else
            VN4_188.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_188.Text))
        End If
        '------------------------------
        '数値チェック
        'XT-A1
        VN4_190.Text = cm.StrCut(VN4_190.Text, VN4_190.MaxLength)
        ' XT-A1 uses the same layout for VN4_190 to VN4_198. VN4_190 is cut and VN4_191 uses the
        ' shorter pattern.
        VN4_191.Text = StrConv(VN4_191.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_191.Text)) Then
            VN4_191.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_191
            End If
        Else
            VN4_191.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN4_191.Text))
        End If
        VN4_192.Text = StrConv(VN4_192.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_192.Text)) Then
            VN4_192.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_192
            End If
        Else
            VN4_192.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_192.Text))
        End If
        VN4_195.Text = StrConv(VN4_195.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_195.Text)) Then
            VN4_195.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_195
            End If
        Else
            VN4_195.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_195.Text))
        End If
        VN4_196.Text = StrConv(VN4_196.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_196.Text)) Then
            VN4_196.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_196
            End If
        Else
            VN4_196.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_196.Text))
        End If
        VN4_197.Text = StrConv(VN4_197.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_197.Text)) Then
            VN4_197.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_197
            End If
        Else
            VN4_197.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_197.Text))
        End If
        VN4_198.Text = StrConv(VN4_198.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_198.Text)) Then
            VN4_198.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_198
            End If
        Else
            VN4_198.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_198.Text))
        End If
        'YT-A1
        VN4_200.Text = cm.StrCut(VN4_200.Text, VN4_200.MaxLength)
        ' YT-A1 mirrors XT-A1 ten numbers higher, from VN4_200 to VN4_208, with VN4_201 on the
        ' shorter pattern.
        VN4_201.Text = StrConv(VN4_201.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_201.Text)) Then
            VN4_201.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_201
            End If
        Else
            VN4_201.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN4_201.Text))
        End If
        VN4_202.Text = StrConv(VN4_202.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_202.Text)) Then
            VN4_202.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_202
            End If
        Else
            VN4_202.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_202.Text))
        End If
        VN4_205.Text = StrConv(VN4_205.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_205.Text)) Then
            VN4_205.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_205
            End If
        Else
            VN4_205.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_205.Text))
        End If
        VN4_206.Text = StrConv(VN4_206.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_206.Text)) Then
            VN4_206.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_206
            End If
        Else
            VN4_206.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_206.Text))
        End If
        VN4_207.Text = StrConv(VN4_207.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_207.Text)) Then
            VN4_207.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_207
            End If
        Else
            VN4_207.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_207.Text))
        End If
        VN4_208.Text = StrConv(VN4_208.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_208.Text)) Then
            VN4_208.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_208
            End If
        Else
            VN4_208.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_208.Text))
        End If
        '------------------------------
        '数値チェック
        'XT-A2
        VN4_210.Text = cm.StrCut(VN4_210.Text, VN4_210.MaxLength)
        ' XT-A2 is the last group and uses the same layout for VN4_210 to VN4_218, with VN4_210
        ' cut and VN4_211 on the shorter pattern. Nothing is checked for a YT-A2 group.
        VN4_211.Text = StrConv(VN4_211.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_211.Text)) Then
            VN4_211.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_211
            End If
        Else
            VN4_211.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN4_211.Text))
        End If
        VN4_212.Text = StrConv(VN4_212.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_212.Text)) Then
            VN4_212.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_212
            End If
        Else
            VN4_212.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_212.Text))
        End If
        VN4_215.Text = StrConv(VN4_215.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_215.Text)) Then
            VN4_215.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_215
            End If
        Else
            VN4_215.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_215.Text))
        End If
        VN4_216.Text = StrConv(VN4_216.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_216.Text)) Then
            VN4_216.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_216
            End If
        Else
            VN4_216.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_216.Text))
        End If
        VN4_217.Text = StrConv(VN4_217.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_217.Text)) Then
            VN4_217.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_217
            End If
        Else
            VN4_217.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_217.Text))
        End If
        VN4_218.Text = StrConv(VN4_218.Text, VbStrConv.Narrow)
        If Not (IsNumeric(VN4_218.Text)) Then
            VN4_218.Text = 0
            If FocusSet = False Then
                FocusSet = True
                FocusCtrl = VN4_218
            End If
        Else
            ' VN4_218 is the last field tested. It takes the focus only when every earlier amount
            ' passed.
            VN4_218.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN4_218.Text))
        End If

        ' FocusSet is the only failure signal. A check added to this function has to set it, or
        ' the function will still return True.
        If FocusSet = True Then
            ' One message is shown however many fields failed. It names no field, so the focus
            ' below is what points the user to the first bad one.
            JMsgBox("データチェック", "入力内容を確認して下さい。")
            ' FocusCtrl is not Nothing here, because every block that sets FocusSet assigns
            ' FocusCtrl in the same step.
            FocusCtrl.Focus()
            ' Assigning to the function name sets the return value, and only End If and End
            ' Function follow. The failed fields already hold "0" at this point, and "0" passes
            ' IsNumeric. So a second submit with no edits makes this check return True, with zeros
            ' in place of the rejected entries.
            Gamen_Check = False
        Else
            ' Callers get True only when no amount field failed. The truncated text fields never
            ' change this result.
            Gamen_Check = True
        End If
    End Function
End Class
End Namespace
