' Normalizes and validates the numeric text boxes of this page in one server-side pass, before the
' caller uses their values. Gamen_Check walks the boxes in a fixed order. Each numeric box is
' narrowed from full-width to half-width and tested with the class's own IsNumeric, then rewritten
' in grouped-digit form or reset to "0"; the boxes ending in 0 from VN3_130 onward go through
' Cm.StrCut instead. A flag and a control reference shared by all blocks remember the first
' failure, and only after every box is processed does the method show one message, move focus and
' return the result.
Imports System.Data.OleDb
Imports Microsoft.Ajax.Utilities
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace KLTAN13
Partial Public Class V03画面03
    Inherits System.Web.UI.Page

    ' Used by Gamen_Check in place of the runtime IsNumeric. It accepts exactly the text that
    ' Decimal.Parse reads with the current culture, so every field that passes can be formatted.
    Private Shared Function IsNumeric(ByVal value As String) As Boolean
        ' Decimal.TryParse(String, Decimal) reads with NumberStyles.Number, so it allows leading
        ' and trailing white space, a leading or trailing sign, one decimal point and group
        ' separators. It rejects an empty string, exponents such as "1e3", currency symbols and
        ' values beyond the Decimal range. The parsed value in d is discarded and only the outcome
        ' is used.
        Dim d As Decimal
        ' Because group separators are allowed, a value this page already formatted, such as
        ' "1,234,567", passes again and formats to the same text, so running Gamen_Check twice on
        ' the same data leaves valid boxes unchanged.
        Return Decimal.TryParse(value, d)
    End Function


    '----------------------------------------------------------------------------------
    '入力チェック
    '----------------------------------------------------------------------------------
    Private Function Gamen_Check() As Boolean
        ' Err_Flg turns True at the first failing box and is never reset. No block exits early, so
        ' every remaining box is still narrowed, checked and rewritten, and all invalid boxes show
        ' "0" after a single pass.
        Dim Err_Flg As Boolean = False
        ' Err_Ctl keeps only the first box that failed, in the order the blocks appear below. It
        ' is assigned in the same branch that sets Err_Flg, so it is never Nothing when the final
        ' Focus call runs.
        Dim Err_Ctl As TextBox = Nothing

        '数字チェック
        VN3_101.Text = StrConv(VN3_101.Text, VbStrConv.Narrow, 0)   '全角→半角
        ' Worked example: "１２，３４５" is narrowed to "12,345" by the StrConv above, passes the check
        ' and is rewritten as "12,345". An empty box fails the check and is handled as
        ' non-numeric, so a box left blank counts as an error.
        If Not IsNumeric(VN3_101.Text) Then           '数字チェック
            ' The Integer 0 is converted to the string "0" on assignment. The rejected input is
            ' discarded, so when the page renders back the user sees 0 in that box rather than
            ' what was typed.
            VN3_101.Text = 0                            '数字でない場合、ゼロ
            ' Only the first failure sets the flag and the control. Later failures skip this
            ' guard, but the line above has already zeroed them.
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_101
            End If
        Else
            ' The pattern has no decimal section, so any fraction is rounded to a whole number,
            ' e.g. "1234567.4" becomes "1,234,567". Digits are grouped in threes with the current
            ' culture's separator, and the final 0 placeholder makes a zero value display as "0"
            ' instead of an empty string.
            VN3_101.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN3_101.Text))
        End If

        VN3_102.Text = StrConv(VN3_102.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_102.Text) Then           '数字チェック
            VN3_102.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_102
            End If
        Else
            ' The # placeholders do not limit the number of digits, so this longer pattern and the
            ' shorter one used for VN3_101 give identical text for any value: 1234567890 becomes
            ' "1,234,567,890" with either.
            VN3_102.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_102.Text))
        End If

        '数字チェック
        VN3_105.Text = StrConv(VN3_105.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_105.Text) Then           '数字チェック
            ' A digit string too large for Decimal, such as one with 30 digits, fails TryParse
            ' just as letters would. It is replaced by "0" and flagged rather than reaching
            ' Decimal.Parse.
            VN3_105.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_105
            End If
        Else
            ' Signs are accepted: "-1500" becomes "-1,500", and "1500-" also parses to -1500, so a
            ' negative amount passes the check.
            VN3_105.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_105.Text))
        End If

        '数字チェック
        VN3_106.Text = StrConv(VN3_106.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_106.Text) Then           '数字チェック
            ' Text that mixes digits with anything TryParse does not allow, such as "12a" or
            ' "1e3", is rejected whole. No partial number is kept, and the box becomes "0".
            VN3_106.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_106
            End If
        Else
            VN3_106.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_106.Text))
        End If
        VN3_107.Text = StrConv(VN3_107.Text, VbStrConv.Narrow, 0)   '全角→半角
        ' White space around the digits is allowed: " 42 " passes and is rewritten as "42", so
        ' stray spaces never raise an error.
        If Not IsNumeric(VN3_107.Text) Then           '数字チェック
            VN3_107.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_107
            End If
        Else
            VN3_107.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_107.Text))
        End If
        VN3_108.Text = StrConv(VN3_108.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_108.Text) Then           '数字チェック
            VN3_108.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_108
            End If
        Else
            VN3_108.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_108.Text))
        End If

        '数字チェック
        VN3_111.Text = StrConv(VN3_111.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_111.Text) Then           '数字チェック
            VN3_111.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_111
            End If
        Else
            ' VN3_111, and each box that directly follows a text box below (VN3_131, VN3_141 and
            ' so on up to VN3_211), uses the shorter pattern. The rest use the longer one, with
            ' the same output as described for VN3_102.
            VN3_111.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN3_111.Text))
        End If
        VN3_115.Text = StrConv(VN3_115.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_115.Text) Then           '数字チェック
            VN3_115.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_115
            End If
        Else
            VN3_115.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_115.Text))
        End If
        VN3_116.Text = StrConv(VN3_116.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_116.Text) Then           '数字チェック
            VN3_116.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_116
            End If
        Else
            VN3_116.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_116.Text))
        End If
        VN3_118.Text = StrConv(VN3_118.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_118.Text) Then           '数字チェック
            VN3_118.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_118
            End If
        Else
            VN3_118.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_118.Text))
        End If


        ' The result of Cm.StrCut, given the box's own MaxLength, replaces the text of VN3_130.
        ' This box and the other boxes ending in 0 below get no numeric check, so they never set
        ' Err_Flg and can never receive focus from this method.
        VN3_130.Text = Cm.StrCut(VN3_130.Text, VN3_130.MaxLength)
        '数字チェック
        VN3_131.Text = StrConv(VN3_131.Text, VbStrConv.Narrow, 0)   '全角→半角
        ' From here each group repeats one layout: a text box ending in 0, then numeric boxes
        ' ending in 1, 2, 5, 6, 7 and 8. The groups run from VN3_130 to VN3_210 in steps of ten,
        ' and their order decides which failing box gets focus.
        If Not IsNumeric(VN3_131.Text) Then           '数字チェック
            VN3_131.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_131
            End If
        Else
            ' Apart from the Decimal range, there is no lower or upper bound on what passes, so a
            ' box can hold a negative or very large amount after a True result.
            VN3_131.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN3_131.Text))
        End If

        '数字チェック
        VN3_132.Text = StrConv(VN3_132.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_132.Text) Then           '数字チェック
            VN3_132.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_132
            End If
        Else
            VN3_132.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_132.Text))
        End If

        VN3_135.Text = StrConv(VN3_135.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_135.Text) Then           '数字チェック
            VN3_135.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_135
            End If
        Else
            VN3_135.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_135.Text))
        End If

        '数字チェック
        VN3_136.Text = StrConv(VN3_136.Text, VbStrConv.Narrow, 0)   '全角→半角
        ' Order example: if VN3_136 and VN3_205 are both invalid, focus goes to VN3_136 because
        ' its block runs first. Moving a block changes which box the user is sent to.
        If Not IsNumeric(VN3_136.Text) Then           '数字チェック
            VN3_136.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_136
            End If
        Else
            VN3_136.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_136.Text))
        End If
        VN3_137.Text = StrConv(VN3_137.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_137.Text) Then           '数字チェック
            VN3_137.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_137
            End If
        Else
            VN3_137.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_137.Text))
        End If
        VN3_138.Text = StrConv(VN3_138.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_138.Text) Then           '数字チェック
            VN3_138.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_138
            End If
        Else
            VN3_138.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_138.Text))
        End If

        ' Adding a box means copying a whole block and changing the control name in every place:
        ' StrConv source and target, IsNumeric, the zero assignment, Err_Ctl and the Format call.
        ' A name left unchanged would test one box but write to or focus another.
        VN3_140.Text = Cm.StrCut(VN3_140.Text, VN3_140.MaxLength)
        '数字チェック
        VN3_141.Text = StrConv(VN3_141.Text, VbStrConv.Narrow, 0)   '全角→半角
        ' Valid boxes are rewritten even when another box has failed, so after a failed check the
        ' page shows the zeros and the reformatted values together.
        If Not IsNumeric(VN3_141.Text) Then           '数字チェック
            VN3_141.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_141
            End If
        Else
            VN3_141.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN3_141.Text))
        End If
        VN3_142.Text = StrConv(VN3_142.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_142.Text) Then           '数字チェック
            VN3_142.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_142
            End If
        Else
            VN3_142.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_142.Text))
        End If
        VN3_145.Text = StrConv(VN3_145.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_145.Text) Then           '数字チェック
            VN3_145.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_145
            End If
        Else
            VN3_145.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_145.Text))
        End If
        VN3_146.Text = StrConv(VN3_146.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_146.Text) Then           '数字チェック
            VN3_146.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_146
            End If
        Else
            VN3_146.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_146.Text))
        End If
        VN3_147.Text = StrConv(VN3_147.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_147.Text) Then           '数字チェック
            VN3_147.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_147
            End If
        Else
            VN3_147.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_147.Text))
        End If
        VN3_148.Text = StrConv(VN3_148.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_148.Text) Then           '数字チェック
            VN3_148.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_148
            End If
        Else
            VN3_148.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_148.Text))
        End If

        ' Because each box's text is replaced in place, what the caller reads after a True result
        ' is the formatted string with separators, not the user's raw input. Code that converts it
        ' back must accept group separators.
        VN3_150.Text = Cm.StrCut(VN3_150.Text, VN3_150.MaxLength)
        '数字チェック
        VN3_151.Text = StrConv(VN3_151.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_151.Text) Then           '数字チェック
            VN3_151.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_151
            End If
        Else
            VN3_151.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN3_151.Text))
        End If

        '数字チェック
        VN3_152.Text = StrConv(VN3_152.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_152.Text) Then           '数字チェック
            VN3_152.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_152
            End If
        Else
            VN3_152.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_152.Text))
        End If

        VN3_155.Text = StrConv(VN3_155.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_155.Text) Then           '数字チェック
            VN3_155.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_155
            End If
        Else
            VN3_155.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_155.Text))
        End If

        '数字チェック
        VN3_156.Text = StrConv(VN3_156.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_156.Text) Then           '数字チェック
            VN3_156.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_156
            End If
        Else
            VN3_156.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_156.Text))
        End If
        VN3_157.Text = StrConv(VN3_157.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_157.Text) Then           '数字チェック
            VN3_157.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_157
            End If
        Else
            VN3_157.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_157.Text))
        End If
        VN3_158.Text = StrConv(VN3_158.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_158.Text) Then           '数字チェック
            VN3_158.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_158
            End If
        Else
            VN3_158.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_158.Text))
        End If

        VN3_160.Text = Cm.StrCut(VN3_160.Text, VN3_160.MaxLength)
        '数字チェック
        VN3_161.Text = StrConv(VN3_161.Text, VbStrConv.Narrow, 0)   '全角→半角
        ' A value between 0 and 1 passes the check but displays as "0" after rounding, e.g. "0.4".
        ' Such a box is not flagged as an error.
        If Not IsNumeric(VN3_161.Text) Then           '数字チェック
            VN3_161.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_161
            End If
        Else
            VN3_161.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN3_161.Text))
        End If
        VN3_162.Text = StrConv(VN3_162.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_162.Text) Then           '数字チェック
            VN3_162.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_162
            End If
        Else
            VN3_162.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_162.Text))
        End If
        VN3_165.Text = StrConv(VN3_165.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_165.Text) Then           '数字チェック
            VN3_165.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_165
            End If
        Else
            VN3_165.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_165.Text))
        End If
        VN3_166.Text = StrConv(VN3_166.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_166.Text) Then           '数字チェック
            VN3_166.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_166
            End If
        Else
            VN3_166.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_166.Text))
        End If
        VN3_167.Text = StrConv(VN3_167.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_167.Text) Then           '数字チェック
            VN3_167.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_167
            End If
        Else
            VN3_167.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_167.Text))
        End If
        VN3_168.Text = StrConv(VN3_168.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_168.Text) Then           '数字チェック
            VN3_168.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_168
            End If
        Else
            VN3_168.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_168.Text))
        End If

        VN3_170.Text = Cm.StrCut(VN3_170.Text, VN3_170.MaxLength)
        '数字チェック
        VN3_171.Text = StrConv(VN3_171.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_171.Text) Then           '数字チェック
            VN3_171.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_171
            End If
        Else
            VN3_171.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN3_171.Text))
        End If

        '数字チェック
        VN3_172.Text = StrConv(VN3_172.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_172.Text) Then           '数字チェック
            VN3_172.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_172
            End If
        Else
            VN3_172.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_172.Text))
        End If

        ' Leading zeros are dropped by formatting: "007" passes and becomes "7".
        VN3_175.Text = StrConv(VN3_175.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_175.Text) Then           '数字チェック
            VN3_175.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_175
            End If
        Else
            VN3_175.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_175.Text))
        End If

        '数字チェック
        VN3_176.Text = StrConv(VN3_176.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_176.Text) Then           '数字チェック
            VN3_176.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_176
            End If
        Else
            VN3_176.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_176.Text))
        End If
        VN3_177.Text = StrConv(VN3_177.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_177.Text) Then           '数字チェック
            VN3_177.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_177
            End If
        Else
            VN3_177.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_177.Text))
        End If
        VN3_178.Text = StrConv(VN3_178.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_178.Text) Then           '数字チェック
            VN3_178.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_178
            End If
        Else
            VN3_178.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_178.Text))
        End If

        VN3_180.Text = Cm.StrCut(VN3_180.Text, VN3_180.MaxLength)
        '数字チェック
        VN3_181.Text = StrConv(VN3_181.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_181.Text) Then           '数字チェック
            VN3_181.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_181
            End If
        Else
            VN3_181.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN3_181.Text))
        End If
        VN3_182.Text = StrConv(VN3_182.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_182.Text) Then           '数字チェック
            VN3_182.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_182
            End If
        Else
            VN3_182.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_182.Text))
        End If
        VN3_185.Text = StrConv(VN3_185.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_185.Text) Then           '数字チェック
            VN3_185.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_185
            End If
        Else
            VN3_185.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_185.Text))
        End If
        VN3_186.Text = StrConv(VN3_186.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_186.Text) Then           '数字チェック
            VN3_186.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_186
            End If
        Else
            VN3_186.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_186.Text))
        End If
        VN3_187.Text = StrConv(VN3_187.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_187.Text) Then           '数字チェック
            VN3_187.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_187
            End If
        Else
            VN3_187.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_187.Text))
        End If
        VN3_188.Text = StrConv(VN3_188.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_188.Text) Then           '数字チェック
            VN3_188.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_188
            End If
        Else
            VN3_188.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_188.Text))
        End If

        ' Repeated decimal points or doubled signs, such as "1.2.3" or "--5", fail TryParse, so
        ' they are zeroed and flagged like any other non-number.
        VN3_190.Text = Cm.StrCut(VN3_190.Text, VN3_190.MaxLength)
        '数字チェック
        VN3_191.Text = StrConv(VN3_191.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_191.Text) Then           '数字チェック
            VN3_191.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_191
            End If
        Else
            VN3_191.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN3_191.Text))
        End If

        '数字チェック
        VN3_192.Text = StrConv(VN3_192.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_192.Text) Then           '数字チェック
            VN3_192.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_192
            End If
        Else
            VN3_192.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_192.Text))
        End If

        VN3_195.Text = StrConv(VN3_195.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_195.Text) Then           '数字チェック
            VN3_195.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_195
            End If
        Else
            VN3_195.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_195.Text))
        End If

        '数字チェック
        VN3_196.Text = StrConv(VN3_196.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_196.Text) Then           '数字チェック
            VN3_196.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_196
            End If
        Else
            VN3_196.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_196.Text))
        End If
        VN3_197.Text = StrConv(VN3_197.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_197.Text) Then           '数字チェック
            VN3_197.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_197
            End If
        Else
            VN3_197.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_197.Text))
        End If
        VN3_198.Text = StrConv(VN3_198.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_198.Text) Then           '数字チェック
            VN3_198.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_198
            End If
        Else
            VN3_198.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_198.Text))
        End If

        VN3_200.Text = Cm.StrCut(VN3_200.Text, VN3_200.MaxLength)
        '数字チェック
        VN3_201.Text = StrConv(VN3_201.Text, VbStrConv.Narrow, 0)   '全角→半角
        ' Group separators do not have to sit in the usual places: "1,2,3" is accepted by TryParse
        ' because thousands separators are allowed, and it is formatted as "123".
        If Not IsNumeric(VN3_201.Text) Then           '数字チェック
            VN3_201.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_201
            End If
        Else
            VN3_201.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN3_201.Text))
        End If
        VN3_202.Text = StrConv(VN3_202.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_202.Text) Then           '数字チェック
            VN3_202.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_202
            End If
        Else
            ' Each block reads and writes only its own box, so blocks can be reordered or removed
            ' independently. The only behaviour affected is which failing box receives focus.
            VN3_202.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_202.Text))
        End If
        VN3_205.Text = StrConv(VN3_205.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_205.Text) Then           '数字チェック
            VN3_205.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_205
            End If
        Else
            VN3_205.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_205.Text))
        End If
        VN3_206.Text = StrConv(VN3_206.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_206.Text) Then           '数字チェック
            VN3_206.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_206
            End If
        Else
            VN3_206.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_206.Text))
        End If
        VN3_207.Text = StrConv(VN3_207.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_207.Text) Then           '数字チェック
            VN3_207.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_207
            End If
        Else
            VN3_207.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_207.Text))
        End If
        VN3_208.Text = StrConv(VN3_208.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_208.Text) Then           '数字チェック
            VN3_208.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_208
            End If
        Else
            VN3_208.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_208.Text))
        End If

        ' VN3_210 opens the final group. Like the other text boxes, it is processed even when
        ' earlier boxes failed, since nothing in this method stops early.
        VN3_210.Text = Cm.StrCut(VN3_210.Text, VN3_210.MaxLength)
        '数字チェック
        VN3_211.Text = StrConv(VN3_211.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_211.Text) Then           '数字チェック
            VN3_211.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_211
            End If
        Else
            VN3_211.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN3_211.Text))
        End If

        '数字チェック
        VN3_212.Text = StrConv(VN3_212.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_212.Text) Then           '数字チェック
            VN3_212.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_212
            End If
        Else
            VN3_212.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_212.Text))
        End If

        VN3_215.Text = StrConv(VN3_215.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_215.Text) Then           '数字チェック
            VN3_215.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_215
            End If
        Else
            VN3_215.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_215.Text))
        End If

        '数字チェック
        VN3_216.Text = StrConv(VN3_216.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_216.Text) Then           '数字チェック
            VN3_216.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_216
            End If
        Else
            VN3_216.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_216.Text))
        End If
        VN3_217.Text = StrConv(VN3_217.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_217.Text) Then           '数字チェック
            VN3_217.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_217
            End If
        Else
            VN3_217.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_217.Text))
        End If
        VN3_218.Text = StrConv(VN3_218.Text, VbStrConv.Narrow, 0)   '全角→半角
        If Not IsNumeric(VN3_218.Text) Then           '数字チェック
            VN3_218.Text = 0                            '数字でない場合、ゼロ
            If Err_Flg = False Then
                Err_Flg = True
                Err_Ctl = VN3_218
            End If
        Else
            ' This is the last box checked, so it receives focus only if every earlier numeric box
            ' was valid.
            VN3_218.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_218.Text))
        End If

        '最後にエラーがあった場合
        If Err_Flg = True Then
            ' The message is shown once, however many boxes failed, and does not name them. The
            ' focused box is the only pointer to where the first problem is.
            Call JMsgBox("データチェック", "入力内容を確認して下さい。")
            ' Focus on a server TextBox registers that box to receive the input cursor when the
            ' page is rendered back to the browser.
            Err_Ctl.Focus()
            ' False tells the caller the input was rejected. Since every bad box now holds "0",
            ' submitting again without editing passes the check with those zeros.
            Return False
        Else
            ' True means every numeric box passed and now holds its formatted text, and every text
            ' box holds the Cm.StrCut result.
            Return True
        End If
    End Function

End Class
End Namespace
