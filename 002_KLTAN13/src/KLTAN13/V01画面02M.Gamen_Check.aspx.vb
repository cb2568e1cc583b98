' Normalizes and validates the input fields of the V01画面02M page, all inside Gamen_Check. Each
' numeric text box is converted from full-width to half-width characters and tested with the
' class's own IsNumeric. A box that passes is rewritten in grouped-thousands form; one that fails
' is reset to 0 and marked as an error. The free-text boxes are instead passed with their
' MaxLength to cm.StrCut. Fields are handled in one fixed order, and the first failing box in that
' order receives focus after a single JMsgBox message; the caller gets True only when every
' numeric field parsed.
Imports System.Data.SqlClient

Namespace KLTAN13
Partial Public Class V01画面02M : Inherits System.Web.UI.Page

	' Used by Gamen_Check in place of the runtime IsNumeric. It accepts exactly the text that
	' Decimal.Parse reads with the current culture, so every field that passes can be formatted.
	Private Shared Function IsNumeric(ByVal value As String) As Boolean
		Dim d As Decimal
		' Decimal.TryParse without a style argument uses NumberStyles.Number. That accepts leading
		' and trailing white space, a leading or trailing sign, one decimal point and group
		' separators, but not currency symbols, exponents or parentheses. An empty string, or a
		' value beyond Decimal's range, returns False.
		Return Decimal.TryParse(value, d)
	End Function

#Region "〓〓〓 変数／定数 〓〓〓"
#End Region

#Region "〓〓〓 画面チェック 〓〓〓"
	''' <summary>
	''' 画面の整合性チェック
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Function Gamen_Check() As Boolean
		' Errflg and ErrTextBox are set together, and only by the first field that fails. Later
		' failures still reset their own box to 0 but never move the focus target. On return,
		' Errflg = True guarantees that ErrTextBox is not Nothing.
		Dim Errflg As Boolean = False
		Dim ErrTextBox As TextBox = Nothing

		' StrConv with 8 (VbStrConv.Narrow) turns full-width digits, commas and signs into
		' half-width ones before parsing, so input such as １２３４ is read as 1234. The converted
		' text is written back to the box even when it then fails the check.
		VN1_101.Text = StrConv(VN1_101.Text, 8)
		If IsNumeric(VN1_101.Text) = False Then
			' A failing field is not left as typed: it is overwritten with "0", so after an error
			' the user sees 0 rather than the original text. Blank boxes also land here, because
			' TryParse rejects an empty string, so leaving a numeric field empty counts as an
			' error.
			VN1_101.Text = CStr(0)
            ' Both assignments after the colon belong to the single-line If, so the flag and the
            ' focus target are only taken by the first failing field.
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_101
		Else
			' The pattern has no decimal point, so any fraction is rounded to a whole number. The
			' comma inserts the current culture's group separator every three digits: 1234567
			' becomes 1,234,567 and 1234.6 becomes 1,235. Because TryParse accepts group
			' separators, text already formatted this way passes again unchanged on a later check.
			VN1_101.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN1_101.Text))
		End If
		VN1_102.Text = StrConv(VN1_102.Text, 8)
		If IsNumeric(VN1_102.Text) = False Then
			VN1_102.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_102
		Else
			' This longer pattern yields the same text as the shorter one used for VN1_101. Custom
			' numeric formats still print every integer digit beyond the placeholders, so
			' 12345678901 gives 12,345,678,901 under either pattern. A negative value keeps its
			' sign: -5000 becomes -5,000.
			VN1_102.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_102.Text))
		End If
		VN1_105.Text = StrConv(VN1_105.Text, 8)
		If IsNumeric(VN1_105.Text) = False Then
			VN1_105.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_105
		Else
			VN1_105.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_105.Text))
		End If
		VN1_106.Text = StrConv(VN1_106.Text, 8)
		If IsNumeric(VN1_106.Text) = False Then
			VN1_106.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_106
		Else
			VN1_106.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_106.Text))
		End If
		VN1_107.Text = StrConv(VN1_107.Text, 8)
		If IsNumeric(VN1_107.Text) = False Then
			VN1_107.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_107
		Else
			VN1_107.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_107.Text))
		End If
		VN1_108.Text = StrConv(VN1_108.Text, 8)
		If IsNumeric(VN1_108.Text) = False Then
			VN1_108.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_108
		Else
			VN1_108.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_108.Text))
		End If
		VN1_111.Text = StrConv(VN1_111.Text, 8)
		If IsNumeric(VN1_111.Text) = False Then
			VN1_111.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_111
		Else
			VN1_111.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN1_111.Text))
		End If
		VN1_115.Text = StrConv(VN1_115.Text, 8)
		If IsNumeric(VN1_115.Text) = False Then
			VN1_115.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_115
		Else
			VN1_115.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_115.Text))
		End If
		VN1_116.Text = StrConv(VN1_116.Text, 8)
		If IsNumeric(VN1_116.Text) = False Then
			VN1_116.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_116
		Else
			VN1_116.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_116.Text))
		End If
		VN1_118.Text = StrConv(VN1_118.Text, 8)
		If IsNumeric(VN1_118.Text) = False Then
			VN1_118.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_118
		Else
			VN1_118.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_118.Text))
		End If
		' Text fields are not validated. Their content is handed with the box's own MaxLength to
		' cm.StrCut and replaced by the result, and they never set Errflg or become the focus
		' target.
		VN1_130.Text = cm.StrCut(VN1_130.Text, Me.VN1_130.MaxLength)
		' From here the fields run in groups that repeat through VN1_190: one text field ending in
		' 0, then numeric fields ending in 1, 2, 5, 6, 7 and 8. The field ending in 1 uses the
		' shorter format pattern.
		VN1_131.Text = StrConv(VN1_131.Text, 8)
		If IsNumeric(VN1_131.Text) = False Then
			VN1_131.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_131
		Else
			VN1_131.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN1_131.Text))
		End If
		VN1_132.Text = StrConv(VN1_132.Text, 8)
		If IsNumeric(VN1_132.Text) = False Then
			VN1_132.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_132
		Else
			VN1_132.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_132.Text))
		End If
		VN1_135.Text = StrConv(VN1_135.Text, 8)
		If IsNumeric(VN1_135.Text) = False Then
			VN1_135.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_135
		Else
			VN1_135.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_135.Text))
		End If
		VN1_136.Text = StrConv(VN1_136.Text, 8)
		If IsNumeric(VN1_136.Text) = False Then
			VN1_136.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_136
		Else
			VN1_136.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_136.Text))
		End If
		VN1_137.Text = StrConv(VN1_137.Text, 8)
		If IsNumeric(VN1_137.Text) = False Then
			VN1_137.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_137
		Else
			VN1_137.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_137.Text))
		End If
		VN1_138.Text = StrConv(VN1_138.Text, 8)
		If IsNumeric(VN1_138.Text) = False Then
			VN1_138.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_138
		Else
			VN1_138.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_138.Text))
		End If
		VN1_140.Text = cm.StrCut(VN1_140.Text, Me.VN1_140.MaxLength)
		VN1_141.Text = StrConv(VN1_141.Text, 8)
		If IsNumeric(VN1_141.Text) = False Then
			VN1_141.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_141
		Else
			VN1_141.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN1_141.Text))
		End If
		VN1_142.Text = StrConv(VN1_142.Text, 8)
		If IsNumeric(VN1_142.Text) = False Then
			VN1_142.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_142
		Else
			VN1_142.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_142.Text))
		End If
		VN1_145.Text = StrConv(VN1_145.Text, 8)
		If IsNumeric(VN1_145.Text) = False Then
			VN1_145.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_145
		Else
			VN1_145.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_145.Text))
		End If
		VN1_146.Text = StrConv(VN1_146.Text, 8)
		If IsNumeric(VN1_146.Text) = False Then
			VN1_146.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_146
		Else
			VN1_146.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_146.Text))
		End If
		VN1_147.Text = StrConv(VN1_147.Text, 8)
		If IsNumeric(VN1_147.Text) = False Then
			VN1_147.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_147
		Else
			VN1_147.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_147.Text))
		End If
		VN1_148.Text = StrConv(VN1_148.Text, 8)
		If IsNumeric(VN1_148.Text) = False Then
			VN1_148.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_148
		Else
			VN1_148.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_148.Text))
		End If
		' Each group is independent; a failure here neither skips nor changes the handling of
		' later fields, which are still converted and formatted.
		VN1_150.Text = cm.StrCut(VN1_150.Text, Me.VN1_150.MaxLength)
		VN1_151.Text = StrConv(VN1_151.Text, 8)
		If IsNumeric(VN1_151.Text) = False Then
			VN1_151.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_151
		Else
			VN1_151.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN1_151.Text))
		End If
		VN1_152.Text = StrConv(VN1_152.Text, 8)
		If IsNumeric(VN1_152.Text) = False Then
			VN1_152.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_152
		Else
			VN1_152.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_152.Text))
		End If
		VN1_155.Text = StrConv(VN1_155.Text, 8)
		If IsNumeric(VN1_155.Text) = False Then
			VN1_155.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_155
		Else
			VN1_155.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_155.Text))
		End If
		VN1_156.Text = StrConv(VN1_156.Text, 8)
		If IsNumeric(VN1_156.Text) = False Then
			VN1_156.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_156
		Else
			VN1_156.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_156.Text))
		End If
		VN1_157.Text = StrConv(VN1_157.Text, 8)
		If IsNumeric(VN1_157.Text) = False Then
			VN1_157.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_157
		Else
			VN1_157.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_157.Text))
		End If
		VN1_158.Text = StrConv(VN1_158.Text, 8)
		If IsNumeric(VN1_158.Text) = False Then
			VN1_158.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_158
		Else
			VN1_158.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_158.Text))
		End If
		VN1_160.Text = cm.StrCut(VN1_160.Text, Me.VN1_160.MaxLength)
		VN1_161.Text = StrConv(VN1_161.Text, 8)
		If IsNumeric(VN1_161.Text) = False Then
			VN1_161.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_161
		Else
			VN1_161.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN1_161.Text))
		End If
		VN1_162.Text = StrConv(VN1_162.Text, 8)
		If IsNumeric(VN1_162.Text) = False Then
			VN1_162.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_162
		Else
			VN1_162.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_162.Text))
		End If
		VN1_165.Text = StrConv(VN1_165.Text, 8)
		If IsNumeric(VN1_165.Text) = False Then
			VN1_165.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_165
		Else
			VN1_165.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_165.Text))
		End If
		VN1_166.Text = StrConv(VN1_166.Text, 8)
		If IsNumeric(VN1_166.Text) = False Then
			VN1_166.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_166
		Else
			VN1_166.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_166.Text))
		End If
		VN1_167.Text = StrConv(VN1_167.Text, 8)
		If IsNumeric(VN1_167.Text) = False Then
			VN1_167.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_167
		Else
			VN1_167.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_167.Text))
		End If
		VN1_168.Text = StrConv(VN1_168.Text, 8)
		If IsNumeric(VN1_168.Text) = False Then
			VN1_168.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_168
		Else
			VN1_168.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_168.Text))
		End If
		VN1_170.Text = cm.StrCut(VN1_170.Text, Me.VN1_170.MaxLength)
		' Checks run top to bottom, so a bad value in this group gets focus only if every numeric
		' field above it, from VN1_101 on, parsed.
		VN1_171.Text = StrConv(VN1_171.Text, 8)
		If IsNumeric(VN1_171.Text) = False Then
			VN1_171.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_171
		Else
			VN1_171.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN1_171.Text))
		End If
		VN1_172.Text = StrConv(VN1_172.Text, 8)
		If IsNumeric(VN1_172.Text) = False Then
			VN1_172.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_172
		Else
			VN1_172.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_172.Text))
		End If
		VN1_175.Text = StrConv(VN1_175.Text, 8)
		If IsNumeric(VN1_175.Text) = False Then
			VN1_175.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_175
		Else
			VN1_175.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_175.Text))
		End If
		VN1_176.Text = StrConv(VN1_176.Text, 8)
		If IsNumeric(VN1_176.Text) = False Then
			VN1_176.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_176
		Else
			VN1_176.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_176.Text))
		End If
		VN1_177.Text = StrConv(VN1_177.Text, 8)
		If IsNumeric(VN1_177.Text) = False Then
			VN1_177.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_177
		Else
			VN1_177.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_177.Text))
		End If
		VN1_178.Text = StrConv(VN1_178.Text, 8)
		If IsNumeric(VN1_178.Text) = False Then
			VN1_178.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_178
		Else
			VN1_178.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_178.Text))
		End If
		VN1_180.Text = cm.StrCut(VN1_180.Text, Me.VN1_180.MaxLength)
		VN1_181.Text = StrConv(VN1_181.Text, 8)
		If IsNumeric(VN1_181.Text) = False Then
			VN1_181.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_181
		Else
			VN1_181.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN1_181.Text))
		End If
		VN1_182.Text = StrConv(VN1_182.Text, 8)
		If IsNumeric(VN1_182.Text) = False Then
			VN1_182.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_182
		Else
			VN1_182.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_182.Text))
		End If
		VN1_185.Text = StrConv(VN1_185.Text, 8)
		If IsNumeric(VN1_185.Text) = False Then
			VN1_185.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_185
		Else
			VN1_185.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_185.Text))
		End If
		VN1_186.Text = StrConv(VN1_186.Text, 8)
		If IsNumeric(VN1_186.Text) = False Then
			VN1_186.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_186
		Else
			VN1_186.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_186.Text))
		End If
		VN1_187.Text = StrConv(VN1_187.Text, 8)
		If IsNumeric(VN1_187.Text) = False Then
			VN1_187.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_187
		Else
			VN1_187.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_187.Text))
		End If
		VN1_188.Text = StrConv(VN1_188.Text, 8)
		If IsNumeric(VN1_188.Text) = False Then
			VN1_188.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_188
		Else
			VN1_188.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_188.Text))
		End If
		' This is the last group of the repeating pattern; its numeric fields are the final ones
		' that can set Errflg.
		VN1_190.Text = cm.StrCut(VN1_190.Text, Me.VN1_190.MaxLength)
		VN1_191.Text = StrConv(VN1_191.Text, 8)
		If IsNumeric(VN1_191.Text) = False Then
			VN1_191.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_191
		Else
			VN1_191.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN1_191.Text))
		End If
		VN1_192.Text = StrConv(VN1_192.Text, 8)
		If IsNumeric(VN1_192.Text) = False Then
			VN1_192.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_192
		Else
			VN1_192.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_192.Text))
		End If
		VN1_195.Text = StrConv(VN1_195.Text, 8)
		If IsNumeric(VN1_195.Text) = False Then
			VN1_195.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_195
		Else
			VN1_195.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_195.Text))
		End If
		VN1_196.Text = StrConv(VN1_196.Text, 8)
		If IsNumeric(VN1_196.Text) = False Then
			VN1_196.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_196
		Else
			VN1_196.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_196.Text))
		End If
		VN1_197.Text = StrConv(VN1_197.Text, 8)
		If IsNumeric(VN1_197.Text) = False Then
			VN1_197.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_197
		Else
			VN1_197.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_197.Text))
		End If
		VN1_198.Text = StrConv(VN1_198.Text, 8)
		If IsNumeric(VN1_198.Text) = False Then
			VN1_198.Text = CStr(0)
            If Errflg = False Then Errflg = True : ErrTextBox = VN1_198
		Else
			VN1_198.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN1_198.Text))
		End If
		' VN1_200 and VN1_210 close the sequence as text fields only, so they can never fail the
		' check or receive focus.
		VN1_200.Text = cm.StrCut(VN1_200.Text, Me.VN1_200.MaxLength)
		VN1_210.Text = cm.StrCut(VN1_210.Text, Me.VN1_210.MaxLength)

		' Every field has been normalized before the result is decided. Even on failure, each box
		' already shows its converted, formatted or zeroed text when the page is sent back.
		If Errflg = True Then
			JMsgBox("データチェック", "入力内容を確認して下さい。")
			' Focus is reached only when Errflg is True, which is exactly when ErrTextBox was
			' assigned, so the cursor lands on the earliest failing numeric box.
			ErrTextBox.Focus()
			' Assigning to the function name sets the return value without leaving the function.
			' False is returned whenever at least one numeric field was rejected, regardless of
			' how many.
			Gamen_Check = False
		Else
			' True means every numeric box now holds a formatted number; the text fields play no
			' part in the result.
			Gamen_Check = True
		End If
	End Function

#End Region

End Class
End Namespace
