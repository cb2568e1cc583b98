' Validates and normalises the numeric entry boxes on the page before the caller acts on them, and
' passes the remaining free-text boxes through cm.StrCut with their MaxLength. Each numeric box is
' first converted to narrow characters, then checked by the page's own IsNumeric, which shadows
' the runtime one. A box that passes is rewritten as a grouped whole number. A box that fails is
' reset to zero, and the first such box in the fixed check order is remembered. Every box is
' processed even after an error. The method then reports once, puts focus on the remembered box
' and returns False, or returns True when all boxes passed.
Imports System.Web.UI.WebControls

Namespace KLTAN13
Partial Public Class V01画面02
    Inherits System.Web.UI.Page

    ' Used by Gamen_Check in place of the runtime IsNumeric. It accepts exactly the text that
    ' Decimal.Parse reads with the current culture, so every field that passes can be formatted.
    Private Shared Function IsNumeric(ByVal value As String) As Boolean
        Dim d As Decimal
        ' TryParse here uses NumberStyles.Number and the current culture, so a leading sign, a
        ' decimal point, group separators and surrounding spaces are accepted. For example,
        ' "1,234" and " -5 " pass. An empty box, exponent forms such as "1e3" and full-width
        ' digits fail.
        Return Decimal.TryParse(value, d)
    End Function

    ''' <summary>
    ''' Returns True only when every numeric box parsed. As a side effect, it rewrites the Text of
    ''' every box it touches, whether the result is True or False, so the caller sees the normalised
    ''' values either way.
    ''' </summary>
    Private Function Gamen_Check() As Boolean
        ' Set once at the end from flgError, and not assigned before that.
        Dim rtn As Boolean
        ' Becomes True on the first failing box and never goes back, so it also marks whether
        ' txtObj has been filled.
        Dim flgError As Boolean = False
        ' Holds the first failing box in check order. It is set in the same step that raises
        ' flgError, so it is never Nothing when flgError is True at the end.
        Dim txtObj As TextBox = Nothing

        ' Full-width digits, signs and commas typed through an input method editor are not read by
        ' Decimal.TryParse, so narrowing is done first and written back into the box. The narrowed
        ' text also becomes the displayed value if the box later fails.
        VN1_101.Text = StrConv(VN1_101.Text, VbStrConv.Narrow)
        ' This calls the shadowing IsNumeric defined above, not the runtime function, so
        ' acceptance matches exactly what Decimal.Parse reads below.
        If Not IsNumeric(VN1_101.Text) Then
            ' The Integer 0 is converted implicitly to the text "0", which relies on Option Strict
            ' being off. The user therefore sees 0 in the bad box, and "0" passes the check on the
            ' next run of this method.
            VN1_101.Text = 0
            ' This guard keeps only the earliest failure. A later bad box is still reset to 0 but
            ' does not take the focus target.
            If flgError = False Then
                flgError = True
                txtObj = VN1_101
            End If
        Else
            ' The custom pattern drops the fraction and inserts the culture's group separator. For
            ' example, "1234567" becomes "1,234,567", "1234.4" becomes "1,234", "-1234" becomes
            ' "-1,234", and "0" stays "0" because of the trailing 0 placeholder. The separator
            ' comes from the same culture that TryParse uses, so this output passes the check
            ' again on a later postback.
            VN1_101.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN1_101.Text))
        End If

        VN1_102.Text = StrConv(VN1_102.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN1_102.Text) Then
            VN1_102.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_102
            End If
        Else
            ' The longer pattern gives the same result as the shorter one at 28. Digits beyond the
            ' leftmost placeholder are still written and grouping continues, so 1234567890 shows
            ' as "1,234,567,890" under either pattern.
            VN1_102.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_102.Text))
        End If

        VN1_105.Text = StrConv(VN1_105.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN1_105.Text) Then
            VN1_105.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_105
            End If
        Else
            ' The same steps as the box above: narrow, parse, then either regroup the value or
            ' reset it to 0 and record the box if it is the first failure.
            VN1_105.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_105.Text))
        End If

        VN1_106.Text = StrConv(VN1_106.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN1_106.Text) Then
            VN1_106.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_106
            End If
        Else
            VN1_106.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_106.Text))
        End If

        VN1_107.Text = StrConv(VN1_107.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN1_107.Text) Then
            VN1_107.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_107
            End If
        Else
            VN1_107.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_107.Text))
        End If

        VN1_108.Text = StrConv(VN1_108.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN1_108.Text) Then
            VN1_108.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_108
            End If
        Else
            VN1_108.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_108.Text))
        End If

        VN1_111.Text = StrConv(VN1_111.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN1_111.Text) Then
            VN1_111.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_111
            End If
        Else
            ' This box uses the shorter pattern, like 101. Its output is identical, so switching
            ' patterns would not change what is displayed.
            VN1_111.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN1_111.Text))
        End If

        VN1_115.Text = StrConv(VN1_115.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN1_115.Text) Then
            VN1_115.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_115
            End If
        Else
            VN1_115.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_115.Text))
        End If

        VN1_116.Text = StrConv(VN1_116.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN1_116.Text) Then
            VN1_116.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_116
            End If
        Else
            VN1_116.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_116.Text))
        End If

        VN1_118.Text = StrConv(VN1_118.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN1_118.Text) Then
            VN1_118.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_118
            End If
        Else
            VN1_118.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_118.Text))
        End If

        ' This box gets no numeric check. Its text is passed with its own MaxLength to cm.StrCut
        ' and the result replaces it, so it can never set flgError.
        VN1_130.Text = cm.StrCut(VN1_130.Text, VN1_130.MaxLength)
        ' From here the layout repeats in runs. One box uses the shorter pattern, then five use
        ' the longer one, then a cm.StrCut box starts the next run. Each numeric box follows the
        ' same narrow, parse, regroup or reset-to-zero steps.
        VN1_131.Text = StrConv(VN1_131.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN1_131.Text) Then
            VN1_131.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_131
            End If
        Else
            VN1_131.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN1_131.Text))
        End If

        VN1_132.Text = StrConv(VN1_132.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN1_132.Text) Then
            VN1_132.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_132
            End If
        Else
            VN1_132.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_132.Text))
        End If

        VN1_135.Text = StrConv(VN1_135.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN1_135.Text) Then
            VN1_135.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_135
            End If
        Else
            VN1_135.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_135.Text))
        End If

        VN1_136.Text = StrConv(VN1_136.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN1_136.Text) Then
            VN1_136.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_136
            End If
        Else
            VN1_136.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_136.Text))
        End If

        ' A failure here only becomes the focus target if every box checked before it in this
        ' method passed. Checks run strictly top to bottom.
        VN1_137.Text = StrConv(VN1_137.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN1_137.Text) Then
            VN1_137.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_137
            End If
        Else
            VN1_137.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_137.Text))
        End If

        VN1_138.Text = StrConv(VN1_138.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN1_138.Text) Then
            VN1_138.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_138
            End If
        Else
            VN1_138.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_138.Text))
        End If

        ' This is the second box in the sequence handled only by cm.StrCut. Like 130, it is
        ' truncated against its MaxLength property, so changing MaxLength in markup changes what
        ' is kept here.
        VN1_140.Text = cm.StrCut(VN1_140.Text, VN1_140.MaxLength)
        VN1_141.Text = StrConv(VN1_141.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN1_141.Text) Then
            VN1_141.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_141
            End If
        Else
            ' This value is regrouped before the following boxes are read, but no box's value
            ' depends on another. Reordering the blocks would only change which failure receives
            ' focus.
            VN1_141.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN1_141.Text))
        End If

        VN1_142.Text = StrConv(VN1_142.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN1_142.Text) Then
            VN1_142.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_142
            End If
        Else
            VN1_142.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_142.Text))
        End If

        VN1_145.Text = StrConv(VN1_145.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN1_145.Text) Then
            VN1_145.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_145
            End If
        Else
            VN1_145.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_145.Text))
        End If

        VN1_146.Text = StrConv(VN1_146.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN1_146.Text) Then
            VN1_146.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_146
            End If
        Else
            VN1_146.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_146.Text))
        End If

        VN1_147.Text = StrConv(VN1_147.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN1_147.Text) Then
            VN1_147.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_147
            End If
        Else
            VN1_147.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_147.Text))
        End If

        VN1_148.Text = StrConv(VN1_148.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN1_148.Text) Then
            VN1_148.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_148
            End If
        Else
            VN1_148.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_148.Text))
        End If

        ' This is a pass-through box like 130 and 197. It runs even after an earlier numeric
        ' failure, because no step in this method exits early.
        VN1_150.Text = cm.StrCut(VN1_150.Text, VN1_150.MaxLength)
        VN1_151.Text = StrConv(VN1_151.Text, VbStrConv.Narrow)
        ' An empty box fails TryParse, so a blank entry here is treated as an error and shown as
        ' 0, not left empty.
        If Not IsNumeric(VN1_151.Text) Then
            VN1_151.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_151
            End If
        Else
            VN1_151.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN1_151.Text))
        End If

        VN1_152.Text = StrConv(VN1_152.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN1_152.Text) Then
            VN1_152.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_152
            End If
        Else
            VN1_152.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_152.Text))
        End If

        VN1_155.Text = StrConv(VN1_155.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN1_155.Text) Then
            VN1_155.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_155
            End If
        Else
            VN1_155.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_155.Text))
        End If

        ' Because narrowing runs before the check, a full-width "１２３" becomes "123" and passes,
        ' ending up as "123".
        VN1_156.Text = StrConv(VN1_156.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN1_156.Text) Then
            VN1_156.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_156
            End If
        Else
            VN1_156.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_156.Text))
        End If

        VN1_157.Text = StrConv(VN1_157.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN1_157.Text) Then
            VN1_157.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_157
            End If
        Else
            VN1_157.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_157.Text))
        End If

        VN1_158.Text = StrConv(VN1_158.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN1_158.Text) Then
            VN1_158.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_158
            End If
        Else
            VN1_158.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_158.Text))
        End If

        ' The StrCut pass-through step for this run. Its result is written back even when the
        ' method eventually returns False.
        VN1_160.Text = cm.StrCut(VN1_160.Text, VN1_160.MaxLength)
        VN1_161.Text = StrConv(VN1_161.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN1_161.Text) Then
            VN1_161.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_161
            End If
        Else
            VN1_161.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN1_161.Text))
        End If

        VN1_162.Text = StrConv(VN1_162.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN1_162.Text) Then
            VN1_162.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_162
            End If
        Else
            VN1_162.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_162.Text))
        End If

        VN1_165.Text = StrConv(VN1_165.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN1_165.Text) Then
            VN1_165.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_165
            End If
        Else
            VN1_165.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_165.Text))
        End If

        ' Text already formatted on an earlier postback, such as "12,345", passes again and is
        ' rewritten unchanged.
        VN1_166.Text = StrConv(VN1_166.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN1_166.Text) Then
            VN1_166.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_166
            End If
        Else
            VN1_166.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_166.Text))
        End If

        VN1_167.Text = StrConv(VN1_167.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN1_167.Text) Then
            VN1_167.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_167
            End If
        Else
            VN1_167.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_167.Text))
        End If

        VN1_168.Text = StrConv(VN1_168.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN1_168.Text) Then
            VN1_168.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_168
            End If
        Else
            VN1_168.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_168.Text))
        End If

        ' The StrCut pass-through step for this run, done before its numeric boxes just as in the
        ' runs above.
        VN1_170.Text = cm.StrCut(VN1_170.Text, VN1_170.MaxLength)
        VN1_171.Text = StrConv(VN1_171.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN1_171.Text) Then
            VN1_171.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_171
            End If
        Else
            VN1_171.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN1_171.Text))
        End If

        VN1_172.Text = StrConv(VN1_172.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN1_172.Text) Then
            VN1_172.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_172
            End If
        Else
            VN1_172.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_172.Text))
        End If

        VN1_175.Text = StrConv(VN1_175.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN1_175.Text) Then
            VN1_175.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_175
            End If
        Else
            VN1_175.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_175.Text))
        End If

        VN1_176.Text = StrConv(VN1_176.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN1_176.Text) Then
            VN1_176.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_176
            End If
        Else
            VN1_176.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_176.Text))
        End If

        VN1_177.Text = StrConv(VN1_177.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN1_177.Text) Then
            VN1_177.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_177
            End If
        Else
            VN1_177.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_177.Text))
        End If

        VN1_178.Text = StrConv(VN1_178.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN1_178.Text) Then
            VN1_178.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_178
            End If
        Else
            VN1_178.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_178.Text))
        End If

        VN1_180.Text = cm.StrCut(VN1_180.Text, VN1_180.MaxLength)
        VN1_181.Text = StrConv(VN1_181.Text, VbStrConv.Narrow)
        ' A value with a fraction passes validation but loses its fraction in display. For
        ' example, "10.2" is accepted and shown as "10".
        If Not IsNumeric(VN1_181.Text) Then
            VN1_181.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_181
            End If
        Else
            VN1_181.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN1_181.Text))
        End If

        VN1_182.Text = StrConv(VN1_182.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN1_182.Text) Then
            VN1_182.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_182
            End If
        Else
            VN1_182.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_182.Text))
        End If

        VN1_185.Text = StrConv(VN1_185.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN1_185.Text) Then
            VN1_185.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_185
            End If
        Else
            VN1_185.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_185.Text))
        End If

        VN1_186.Text = StrConv(VN1_186.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN1_186.Text) Then
            VN1_186.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_186
            End If
        Else
            VN1_186.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_186.Text))
        End If

        VN1_187.Text = StrConv(VN1_187.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN1_187.Text) Then
            VN1_187.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_187
            End If
        Else
            VN1_187.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_187.Text))
        End If

        VN1_188.Text = StrConv(VN1_188.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN1_188.Text) Then
            VN1_188.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_188
            End If
        Else
            VN1_188.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_188.Text))
        End If

        ' This is the last run's pass-through box. After this run come two more pass-through boxes
        ' with no numeric partner.
        VN1_190.Text = cm.StrCut(VN1_190.Text, VN1_190.MaxLength)
        VN1_191.Text = StrConv(VN1_191.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN1_191.Text) Then
            VN1_191.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_191
            End If
        Else
            VN1_191.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN1_191.Text))
        End If

        VN1_192.Text = StrConv(VN1_192.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN1_192.Text) Then
            VN1_192.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_192
            End If
        Else
            VN1_192.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_192.Text))
        End If

        VN1_195.Text = StrConv(VN1_195.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN1_195.Text) Then
            VN1_195.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_195
            End If
        Else
            VN1_195.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_195.Text))
        End If

        VN1_196.Text = StrConv(VN1_196.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN1_196.Text) Then
            VN1_196.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_196
            End If
        Else
            VN1_196.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_196.Text))
        End If

        VN1_197.Text = StrConv(VN1_197.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN1_197.Text) Then
            VN1_197.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_197
            End If
        Else
            VN1_197.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_197.Text))
        End If

        ' This is the final numeric box. If it is the only failure, it receives focus. If an
        ' earlier box failed, this box is still reset to 0 but keeps no focus.
        VN1_198.Text = StrConv(VN1_198.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN1_198.Text) Then
            VN1_198.Text = 0
            If flgError = False Then
                flgError = True
                txtObj = VN1_198
            End If
        Else
            VN1_198.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_198.Text))
        End If

        ' This and the next box are only handled by cm.StrCut. No result from either one affects
        ' the return value.
        VN1_200.Text = cm.StrCut(VN1_200.Text, VN1_200.MaxLength)

        ' This is the last normalisation step. Everything is written back before the error report
        ' below, so the message appears over already corrected boxes.
        VN1_210.Text = cm.StrCut(VN1_210.Text, VN1_210.MaxLength)

        ' The check is made once after all boxes are processed, so one message covers any number
        ' of failures.
        If flgError = True Then
            ' The message is called with a data-check title and a request to review the input. It
            ' is shown once, no matter how many boxes were reset.
            JMsgBox("データチェック", "入力内容を確認して下さい。")
            ' txtObj is set whenever flgError is True, so this call has a box to focus. The box is
            ' the first failure in check order, not necessarily the first on screen.
            txtObj.Focus()
            ' A False result tells the caller that at least one box was reset to 0 during this
            ' call.
            rtn = False
        Else
            rtn = True
        End If
        ' The single exit point. Every path above runs all box updates before reaching it.
        Return rtn
    End Function

End Class
End Namespace
