Namespace KLTAN13
Partial Public Class V02画面02
    Inherits System.Web.UI.Page

    ' Used by Gamen_Check in place of the runtime IsNumeric. It accepts exactly the text that
    ' Decimal.Parse reads with the current culture, so every field that passes can be formatted.
    Private Shared Function IsNumeric(ByVal value As String) As Boolean
        Dim d As Decimal
        Return Decimal.TryParse(value, d)
    End Function

    ''' <summary>
    ''' Normalizes every numeric box in place and returns False if any of them held something
    ''' IsNumeric rejects. There is no early exit, so every box is narrowed, reset or reformatted on
    ''' each call. After a failure the user still sees the good values formatted and each bad value
    ''' replaced by 0. The text boxes are only cut to their MaxLength and never count as errors.
    ''' </summary>
    Private Function Gamen_Check() As Boolean
        ' Set by the first invalid box only. Later failures leave it True and leave the focus
        ' target unchanged.
        Dim Err_Foucs As Boolean = False                            'ERRDビ・[ｻｽｼ
        ' Stays Nothing until an error is found, so it is only used when Err_Foucs is True.
        Dim Err_Foucs_obj As System.Web.UI.WebControls.TextBox = Nothing

        '=== [ｼﾛ ===
        VN2_101.Text = StrConv(VN2_101.Text, VbStrConv.Narrow)
        ' The value was narrowed just above, so full-width digits, commas and signs are already
        ' half-width when IsNumeric and Decimal.Parse see them. An empty box fails IsNumeric, so a
        ' blank amount counts as an error and becomes 0 rather than being accepted.
        If Not IsNumeric(VN2_101.Text) Then
            ' The Integer 0 is converted implicitly to the string "0", which relies on Option
            ' Strict being Off for this file.
            VN2_101.Text = 0
            ' Only the first failing box in code order becomes the focus target, so the order of
            ' these blocks decides where the cursor lands.
            If Not Err_Foucs Then
                ' The flag and the target are always set together, so whenever Err_Foucs is True
                ' the target refers to a real box, which the Focus call at the end depends on.
                Err_Foucs = True
                ' The control itself is kept, not its text, so the reset to 0 just above does not
                ' matter. The cursor later lands on the box that now shows 0.
                Err_Foucs_obj = VN2_101
            End If
        Else
            ' The comma in the pattern inserts the current culture's group separator, and the
            ' trailing 0 keeps a lone zero. For example, 1234567 becomes "1,234,567", -5000
            ' becomes "-5,000" and 0 becomes "0". No decimal places are kept, so 1234.5 is rounded
            ' to "1,235". Decimal.Parse accepts group separators, so this formatted text passes
            ' the check again on the next postback.
            VN2_101.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN2_101.Text))
        End If

        ' For this box, full-width "１２，３４５" is narrowed to "12,345", passes, parses to 12345 and
        ' is written back as "12,345". "abc" is unchanged by narrowing, fails and becomes "0".
        VN2_102.Text = StrConv(VN2_102.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_102.Text) Then
            ' The "0" written here passes IsNumeric. If the user posts again without editing, this
            ' box no longer counts as an error and is formatted as "0".
            VN2_102.Text = 0
            ' If VN2_101 already failed, this test is False, so VN2_102 is reset but the focus
            ' target does not move. The single message still covers it.
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_102
            End If
        Else
            ' This longer pattern differs only in its placeholders. Digits beyond them are still
            ' printed with grouping, so neither pattern caps the size of the value: 1234567890
            ' shows as "1,234,567,890" under both.
            VN2_102.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_102.Text))
        End If

        ' Fractions pass the check but are dropped on display. "12.6" shows as "13", and "0.4"
        ' shows as "0" because the last placeholder is a 0 rather than a #.
        VN2_105.Text = StrConv(VN2_105.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_105.Text) Then
            VN2_105.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_105
            End If
        Else
            ' Decimal.Parse with no style argument uses the same NumberStyles.Number and current
            ' culture as the TryParse in IsNumeric, so text that passed above cannot make it throw
            ' here. Giving either call a different style or culture would let an exception escape
            ' from this method.
            VN2_105.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_105.Text))
        End If

        ' Surrounding spaces, as in " 300 ", pass the check and are gone from the reformatted text
        ' "300".
        VN2_106.Text = StrConv(VN2_106.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_106.Text) Then
            VN2_106.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_106
            End If
        Else
            VN2_106.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_106.Text))
        End If

        ' A leading plus sign passes: "+7" parses to 7 and is written back as "7", because the
        ' pattern prints a sign only for negative values.
        VN2_107.Text = StrConv(VN2_107.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_107.Text) Then
            VN2_107.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_107
            End If
        Else
            VN2_107.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_107.Text))
        End If

        ' Parsing and formatting both use the culture of the current request. The round trip
        ' described above therefore holds only while postbacks run under the same culture; text
        ' formatted under one culture can fail or read differently under another.
        VN2_108.Text = StrConv(VN2_108.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_108.Text) Then
            ' The reset discards what the user typed. Only the 0 and the message remain, so the
            ' value for this box has to be entered again.
            VN2_108.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_108
            End If
        Else
            VN2_108.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_108.Text))
        End If

        ' VN2_111 goes back to the shorter pattern. For any value it yields the same text the
        ' longer one would.
        VN2_111.Text = StrConv(VN2_111.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_111.Text) Then
            VN2_111.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_111
            End If
        Else
            VN2_111.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN2_111.Text))
        End If

        ' When two boxes fail, for example VN2_105 and VN2_115, both are reset to 0 and the method
        ' returns False once. The cursor goes to VN2_105 because its block runs first.
        VN2_115.Text = StrConv(VN2_115.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_115.Text) Then
            VN2_115.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_115
            End If
        Else
            VN2_115.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_115.Text))
        End If

        VN2_116.Text = StrConv(VN2_116.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_116.Text) Then
            VN2_116.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_116
            End If
        Else
            VN2_116.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_116.Text))
        End If

        ' The flag is never cleared inside the method. A failure in any earlier box keeps it set
        ' through every block that follows, including all the rows below.
        VN2_118.Text = StrConv(VN2_118.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_118.Text) Then
            VN2_118.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_118
            End If
        Else
            ' After this block, every box checked so far holds either "0" or grouped digits.
            VN2_118.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_118.Text))
        End If

        ' From here the boxes come in rows numbered n0 to n8. n0 is a text box that is only cut to
        ' its MaxLength, n1 uses the shorter pattern, and n2 and n5 to n8 use the longer one. The
        ' cut is done on the server because MaxLength is enforced only by the browser, and a
        ' posted value can be longer. Text boxes are not narrowed and never set the error flag.
        VN2_130.Text = cm.StrCut(VN2_130.Text, VN2_130.MaxLength)
        ' The amount boxes of a row are checked one at a time. Nothing here compares them with
        ' each other, with the row's text box, or with the boxes above.
        VN2_131.Text = StrConv(VN2_131.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_131.Text) Then
            VN2_131.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_131
            End If
        Else
            ' With the shorter pattern, "98765" becomes "98,765" and "-1234.5" becomes "-1,235",
            ' since the midpoint is rounded away from zero.
            VN2_131.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN2_131.Text))
        End If

        VN2_132.Text = StrConv(VN2_132.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_132.Text) Then
            VN2_132.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_132
            End If
        Else
            VN2_132.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_132.Text))
        End If

        VN2_135.Text = StrConv(VN2_135.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_135.Text) Then
            VN2_135.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_135
            End If
        Else
            ' A negative amount keeps its minus sign and gets grouping, so "-2500000" becomes
            ' "-2,500,000".
            VN2_135.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_135.Text))
        End If

        VN2_136.Text = StrConv(VN2_136.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_136.Text) Then
            VN2_136.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_136
            End If
        Else
            VN2_136.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_136.Text))
        End If

        VN2_137.Text = StrConv(VN2_137.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_137.Text) Then
            VN2_137.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_137
            End If
        Else
            VN2_137.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_137.Text))
        End If

        VN2_138.Text = StrConv(VN2_138.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_138.Text) Then
            VN2_138.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_138
            End If
        Else
            VN2_138.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_138.Text))
        End If

        VN2_140.Text = cm.StrCut(VN2_140.Text, VN2_140.MaxLength)
        VN2_141.Text = StrConv(VN2_141.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_141.Text) Then
            VN2_141.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_141
            End If
        Else
            VN2_141.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN2_141.Text))
        End If

        VN2_142.Text = StrConv(VN2_142.Text, VbStrConv.Narrow)
        ' Within the rows, the focus target is still the first failing box in code order. An error
        ' in row 140 wins over any error in rows 150 to 210.
        If Not IsNumeric(VN2_142.Text) Then
            VN2_142.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_142
            End If
        Else
            VN2_142.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_142.Text))
        End If

        VN2_145.Text = StrConv(VN2_145.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_145.Text) Then
            VN2_145.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_145
            End If
        Else
            VN2_145.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_145.Text))
        End If

        VN2_146.Text = StrConv(VN2_146.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_146.Text) Then
            VN2_146.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_146
            End If
        Else
            VN2_146.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_146.Text))
        End If

        VN2_147.Text = StrConv(VN2_147.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_147.Text) Then
            VN2_147.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_147
            End If
        Else
            VN2_147.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_147.Text))
        End If

        VN2_148.Text = StrConv(VN2_148.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_148.Text) Then
            VN2_148.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_148
            End If
        Else
            VN2_148.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_148.Text))
        End If

        VN2_150.Text = cm.StrCut(VN2_150.Text, VN2_150.MaxLength)
        VN2_151.Text = StrConv(VN2_151.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_151.Text) Then
            VN2_151.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_151
            End If
        Else
            VN2_151.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN2_151.Text))
        End If

        VN2_152.Text = StrConv(VN2_152.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_152.Text) Then
            VN2_152.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_152
            End If
        Else
            VN2_152.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_152.Text))
        End If

        ' Large amounts are printed in full. "123456789012" becomes "123,456,789,012", which is
        ' longer than what was typed because each group adds one separator.
        VN2_155.Text = StrConv(VN2_155.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_155.Text) Then
            VN2_155.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_155
            End If
        Else
            VN2_155.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_155.Text))
        End If

        VN2_156.Text = StrConv(VN2_156.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_156.Text) Then
            VN2_156.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_156
            End If
        Else
            VN2_156.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_156.Text))
        End If

        VN2_157.Text = StrConv(VN2_157.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_157.Text) Then
            VN2_157.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_157
            End If
        Else
            VN2_157.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_157.Text))
        End If

        VN2_158.Text = StrConv(VN2_158.Text, VbStrConv.Narrow)
        ' Mixed input such as "１2３" is narrowed to "123" before the check. Mixing full-width and
        ' half-width digits does not by itself cause an error.
        If Not IsNumeric(VN2_158.Text) Then
            VN2_158.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_158
            End If
        Else
            VN2_158.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_158.Text))
        End If

        VN2_160.Text = cm.StrCut(VN2_160.Text, VN2_160.MaxLength)
        VN2_161.Text = StrConv(VN2_161.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_161.Text) Then
            VN2_161.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_161
            End If
        Else
            VN2_161.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN2_161.Text))
        End If

        VN2_162.Text = StrConv(VN2_162.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_162.Text) Then
            VN2_162.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_162
            End If
        Else
            VN2_162.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_162.Text))
        End If

        VN2_165.Text = StrConv(VN2_165.Text, VbStrConv.Narrow)
        ' A failing box loses only its own value. The other amounts in the same row keep what the
        ' user entered, reformatted.
        If Not IsNumeric(VN2_165.Text) Then
            VN2_165.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_165
            End If
        Else
            VN2_165.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_165.Text))
        End If

        VN2_166.Text = StrConv(VN2_166.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_166.Text) Then
            VN2_166.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_166
            End If
        Else
            VN2_166.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_166.Text))
        End If

        VN2_167.Text = StrConv(VN2_167.Text, VbStrConv.Narrow)
        ' Text that mixes digits with letters, such as "12a", fails as a whole. No partial number
        ' is kept, and the box becomes 0.
        If Not IsNumeric(VN2_167.Text) Then
            VN2_167.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_167
            End If
        Else
            VN2_167.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_167.Text))
        End If

        VN2_168.Text = StrConv(VN2_168.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_168.Text) Then
            VN2_168.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_168
            End If
        Else
            VN2_168.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_168.Text))
        End If

        VN2_170.Text = cm.StrCut(VN2_170.Text, VN2_170.MaxLength)
        VN2_171.Text = StrConv(VN2_171.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_171.Text) Then
            VN2_171.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_171
            End If
        Else
            VN2_171.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN2_171.Text))
        End If

        VN2_172.Text = StrConv(VN2_172.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_172.Text) Then
            VN2_172.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_172
            End If
        Else
            VN2_172.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_172.Text))
        End If

        VN2_175.Text = StrConv(VN2_175.Text, VbStrConv.Narrow)
        ' Narrowing again on the next postback is harmless. Text that is already half-width and
        ' grouped, such as "3,000", is left as it is by StrConv and passes again.
        If Not IsNumeric(VN2_175.Text) Then
            VN2_175.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_175
            End If
        Else
            VN2_175.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_175.Text))
        End If

        VN2_176.Text = StrConv(VN2_176.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_176.Text) Then
            VN2_176.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_176
            End If
        Else
            VN2_176.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_176.Text))
        End If

        VN2_177.Text = StrConv(VN2_177.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_177.Text) Then
            VN2_177.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_177
            End If
        Else
            VN2_177.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_177.Text))
        End If

        VN2_178.Text = StrConv(VN2_178.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_178.Text) Then
            VN2_178.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_178
            End If
        Else
            VN2_178.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_178.Text))
        End If

        VN2_180.Text = cm.StrCut(VN2_180.Text, VN2_180.MaxLength)
        VN2_181.Text = StrConv(VN2_181.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_181.Text) Then
            VN2_181.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_181
            End If
        Else
            VN2_181.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN2_181.Text))
        End If

        VN2_182.Text = StrConv(VN2_182.Text, VbStrConv.Narrow)
        ' A lone sign or decimal point, such as "-" or ".", fails the check and is reset to 0,
        ' because TryParse needs at least one digit.
        If Not IsNumeric(VN2_182.Text) Then
            VN2_182.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_182
            End If
        Else
            VN2_182.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_182.Text))
        End If

        VN2_185.Text = StrConv(VN2_185.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_185.Text) Then
            VN2_185.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_185
            End If
        Else
            VN2_185.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_185.Text))
        End If

        VN2_186.Text = StrConv(VN2_186.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_186.Text) Then
            VN2_186.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_186
            End If
        Else
            VN2_186.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_186.Text))
        End If

        VN2_187.Text = StrConv(VN2_187.Text, VbStrConv.Narrow)
        ' A second decimal point, as in "1.2.3", fails. The box is reset rather than partly read.
        If Not IsNumeric(VN2_187.Text) Then
            VN2_187.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_187
            End If
        Else
            VN2_187.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_187.Text))
        End If

        VN2_188.Text = StrConv(VN2_188.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_188.Text) Then
            VN2_188.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_188
            End If
        Else
            VN2_188.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_188.Text))
        End If

        VN2_190.Text = cm.StrCut(VN2_190.Text, VN2_190.MaxLength)
        VN2_191.Text = StrConv(VN2_191.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_191.Text) Then
            VN2_191.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_191
            End If
        Else
            VN2_191.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN2_191.Text))
        End If

        VN2_192.Text = StrConv(VN2_192.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_192.Text) Then
            VN2_192.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_192
            End If
        Else
            VN2_192.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_192.Text))
        End If

        VN2_195.Text = StrConv(VN2_195.Text, VbStrConv.Narrow)
        ' Output is regrouped in threes whatever grouping was typed, so "1234567" and "1,234,567"
        ' both end up as "1,234,567".
        If Not IsNumeric(VN2_195.Text) Then
            VN2_195.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_195
            End If
        Else
            VN2_195.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_195.Text))
        End If

        ' Zero-padded text such as "007" passes and is written back as "7".
        VN2_196.Text = StrConv(VN2_196.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_196.Text) Then
            VN2_196.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_196
            End If
        Else
            VN2_196.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_196.Text))
        End If

        VN2_197.Text = StrConv(VN2_197.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_197.Text) Then
            VN2_197.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_197
            End If
        Else
            VN2_197.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_197.Text))
        End If

        VN2_198.Text = StrConv(VN2_198.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_198.Text) Then
            VN2_198.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_198
            End If
        Else
            VN2_198.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_198.Text))
        End If

        VN2_200.Text = cm.StrCut(VN2_200.Text, VN2_200.MaxLength)
        VN2_201.Text = StrConv(VN2_201.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_201.Text) Then
            VN2_201.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_201
            End If
        Else
            VN2_201.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN2_201.Text))
        End If

        VN2_202.Text = StrConv(VN2_202.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_202.Text) Then
            VN2_202.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_202
            End If
        Else
            VN2_202.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_202.Text))
        End If

        ' Values below one thousand gain no separator: "999" stays "999", while "1000" becomes
        ' "1,000".
        VN2_205.Text = StrConv(VN2_205.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_205.Text) Then
            VN2_205.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_205
            End If
        Else
            VN2_205.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_205.Text))
        End If

        VN2_206.Text = StrConv(VN2_206.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_206.Text) Then
            VN2_206.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_206
            End If
        Else
            VN2_206.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_206.Text))
        End If

        VN2_207.Text = StrConv(VN2_207.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_207.Text) Then
            VN2_207.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_207
            End If
        Else
            VN2_207.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_207.Text))
        End If

        VN2_208.Text = StrConv(VN2_208.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_208.Text) Then
            VN2_208.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_208
            End If
        Else
            VN2_208.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_208.Text))
        End If

        VN2_210.Text = cm.StrCut(VN2_210.Text, VN2_210.MaxLength)
        VN2_211.Text = StrConv(VN2_211.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_211.Text) Then
            VN2_211.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_211
            End If
        Else
            VN2_211.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN2_211.Text))
        End If

        VN2_212.Text = StrConv(VN2_212.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_212.Text) Then
            VN2_212.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_212
            End If
        Else
            VN2_212.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_212.Text))
        End If

        VN2_215.Text = StrConv(VN2_215.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_215.Text) Then
            VN2_215.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_215
            End If
        Else
            VN2_215.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_215.Text))
        End If

        ' Currency marks are rejected. "¥500" or "$500" fails the check and is reset to 0, because
        ' the number style used does not allow a currency symbol.
        VN2_216.Text = StrConv(VN2_216.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_216.Text) Then
            VN2_216.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_216
            End If
        Else
            VN2_216.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_216.Text))
        End If

        VN2_217.Text = StrConv(VN2_217.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_217.Text) Then
            VN2_217.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_217
            End If
        Else
            VN2_217.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_217.Text))
        End If

        ' After this last numeric block, every numeric box on the page holds either "0" or grouped
        ' digits, whether or not the method then returns False.
        VN2_218.Text = StrConv(VN2_218.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN2_218.Text) Then
            VN2_218.Text = 0
            If Not Err_Foucs Then
                Err_Foucs = True
                Err_Foucs_obj = VN2_218
            End If
        Else
            VN2_218.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN2_218.Text))
        End If

        ' The result depends on this flag alone, and only a failed IsNumeric sets it. The boxes
        ' have been rewritten on both paths, so a caller sees normalized text either way.
        If Err_Foucs Then
            ' Shown once however many boxes failed. It appears after every box has been rewritten,
            ' so the corrected values are already on the page.
            JMsgBox("データチェック", "入力内容を確認して下さい。")
            ' Focus on a server control asks the page to place the cursor there when it renders.
            ' Only the first invalid box is chosen.
            Err_Foucs_obj.Focus()
            ' The message and focus are arranged before False is returned. A caller that stops on
            ' False leaves the reset and reformatted values in place for the next render.
            Return False                                            'ERRあるための戻り
        End If

        ' Reached only when every numeric box passed IsNumeric. The text boxes have no failure
        ' path.
        Return True
    End Function

End Class
End Namespace
