Option Explicit On

Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic
Namespace KLTAN13
Partial Public Class KB_1画面
    Inherits System.Web.UI.Page

    ' Used by Gamen_Check in place of the runtime IsNumeric. It accepts exactly the text that
    ' Decimal.Parse reads with the current culture, so every field that passes can be formatted.
    Private Shared Function IsNumeric(ByVal value As String) As Boolean
        ' Because this function is a member of the class, the unqualified IsNumeric calls in
        ' Gamen_Check find it before the IsNumeric function brought in by Imports
        ' Microsoft.VisualBasic.
        Dim d As Decimal
        ' TryParse reads the text with the current culture and the default number style. That
        ' style allows leading and trailing spaces, a leading or trailing sign, one decimal point
        ' and group separators. It does not allow currency symbols, percent signs, parentheses or
        ' exponents. The parsed value in d is thrown away; only success matters. A Nothing string
        ' simply gives False.
        Return Decimal.TryParse(value, d)
    End Function

    ''' <summary>
    ''' 入力エラーチェック用
    ''' </summary>
    Private Function Gamen_Check() As Boolean
        ' Every amount field is converted, checked and rewritten in place, and the whole list is
        ' always checked, even after an error has been found. Ret starts False and turns True at
        ' the first bad field. Nothing sets it back, so True means at least one field failed.
        Dim Ret As Boolean = False  'エラーがある場合Ｔｒｕｅ
        ' InpCtl is only ever set together with Ret, so it holds a control whenever Ret is True.
        ' It stays Nothing when every field passes.
        Dim InpCtl As TextBox = Nothing
        ' The conversion to half-width has to come before IsNumeric. That way full-width digits
        ' such as "１２３" become "123" and are accepted rather than reset.
        KB_102.Text = StrConv(KB_102.Text, VbStrConv.Narrow, 0)
        ' IsNumeric("") is False, so a blank field counts as an error and becomes 0. Text that
        ' already carries separators, such as "1,234", passes. A value formatted by an earlier
        ' check therefore passes again unchanged.
        If Not IsNumeric(KB_102.Text) Then
            ' The Integer 0 is converted to the string "0" on assignment. What the user typed is
            ' discarded, so the box shows 0 after the check.
            KB_102.Text = 0
            ' Only the first failing field in block order is recorded for focus. Later failures
            ' are still reset to 0 but do not move the focus. Reordering the blocks changes which
            ' field the user is sent to.
            If Ret = False Then
                ' Ret and InpCtl change only inside this guard, so after the first failure neither
                ' changes again. For example, if KB_112 and KB_245 both hold bad text, both are
                ' reset to "0", but focus goes to KB_112.
                Ret = True
                ' InpCtl keeps a reference to the box itself rather than to its text, so the Focus
                ' call at the end acts on the same control that was just reset.
                InpCtl = KB_102
            End If
        Else
            ' The formatted text replaces the input. In a culture that groups with commas, 1234567
            ' becomes "1,234,567" and -1234 becomes "-1,234". The final 0 makes zero show as "0"
            ' rather than an empty string. There are no decimal places, so fractions are rounded
            ' away: 1234.5 becomes "1,235". Grouping continues past the width of the pattern, so a
            ' 14-digit value is still grouped in threes.
            KB_102.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_102.Text))
        End If
        ' This block and each one after it repeat the same steps for a single field. Their order
        ' is the order used to pick the field that gets focus.
        KB_105.Text = StrConv(KB_105.Text, VbStrConv.Narrow, 0)
        ' Of the six-box rows declared for the page, only columns 2 and 5 are checked here:
        ' KB_102, KB_105, KB_112, KB_115, KB_122 and KB_125. Boxes such as KB_101, KB_103, KB_104
        ' and KB_106, and their counterparts in the other rows, are never narrowed, parsed or
        ' formatted by this method.
        If Not IsNumeric(KB_105.Text) Then
            KB_105.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_105
            End If
        Else
            ' Decimal.Parse cannot fail here. It uses the same current culture and the same
            ' default style as the TryParse that just succeeded on this exact text, so it reads
            ' back the same value.
            KB_105.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_105.Text))
        End If
        KB_112.Text = StrConv(KB_112.Text, VbStrConv.Narrow, 0)
        ' A trailing sign is accepted as well as a leading one, so "500-" passes and is rewritten
        ' as "-500". There is no range check, so zero and negative amounts are as valid as
        ' positive ones.
        If Not IsNumeric(KB_112.Text) Then
            KB_112.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_112
            End If
        Else
            ' The round trip through Decimal drops leading zeros, a plus sign and trailing decimal
            ' zeros. "+007" becomes "7", and "100.00" becomes "100".
            KB_112.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_112.Text))
        End If
        KB_115.Text = StrConv(KB_115.Text, VbStrConv.Narrow, 0)
        ' Group separators are not checked for position, so "1,2,3" parses as 123 and comes back
        ' as "123". Text with two decimal points, such as "1.2.3", fails and is reset to 0.
        If Not IsNumeric(KB_115.Text) Then
            KB_115.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_115
            End If
        Else
            KB_115.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_115.Text))
        End If
        KB_122.Text = StrConv(KB_122.Text, VbStrConv.Narrow, 0)
        ' A box that holds only spaces fails just like a blank one and is reset to 0. This
        ' includes a full-width space, which StrConv narrows to an ordinary space.
        If Not IsNumeric(KB_122.Text) Then
            KB_122.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_122
            End If
        Else
            ' The pattern is applied to the parsed Decimal, not to the typed text, so spacing and
            ' sign position in the input are replaced by the standard form. " 42 " comes back as
            ' "42".
            KB_122.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_122.Text))
        End If
        KB_125.Text = StrConv(KB_125.Text, VbStrConv.Narrow, 0)
        ' Text beyond Decimal's range fails the parse and does not raise an error. Any whole
        ' number above 79,228,162,514,264,337,593,543,950,335, such as thirty nines in a row, is
        ' reset to 0.
        If Not IsNumeric(KB_125.Text) Then
            KB_125.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_125
            End If
        Else
            ' After this line the box holds grouped text such as "1,234" rather than the digits
            ' that were typed, so anything that reads its Text after the check gets the grouped
            ' form.
            KB_125.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_125.Text))
        End If
        KB_132.Text = StrConv(KB_132.Text, VbStrConv.Narrow, 0)
        ' The separators that TryParse reads and the ones String.Format writes both come from the
        ' current culture. The grouped output is therefore read back correctly on the next check,
        ' provided the culture is the same for both requests.
        If Not IsNumeric(KB_132.Text) Then
            KB_132.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_132
            End If
        Else
            KB_132.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_132.Text))
        End If
        KB_135.Text = StrConv(KB_135.Text, VbStrConv.Narrow, 0)
        ' Each block writes the narrowed text back to the box before testing it. That text is then
        ' overwritten by either "0" or the formatted number, so the narrowed form alone is never
        ' left in the box.
        If Not IsNumeric(KB_135.Text) Then
            KB_135.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_135
            End If
        Else
            KB_135.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_135.Text))
        End If
        KB_142.Text = StrConv(KB_142.Text, VbStrConv.Narrow, 0)
        ' Ret is never cleared, but that does not stop later blocks from formatting their own
        ' valid input. KB_142 holding "２０００" still becomes "2,000" even when KB_102 has already
        ' failed.
        If Not IsNumeric(KB_142.Text) Then
            KB_142.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_142
            End If
        Else
            KB_142.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_142.Text))
        End If
        KB_145.Text = StrConv(KB_145.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_145.Text) Then
            KB_145.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_145
            End If
        Else
            KB_145.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_145.Text))
        End If
        KB_152.Text = StrConv(KB_152.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_152.Text) Then
            KB_152.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_152
            End If
        Else
            KB_152.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_152.Text))
        End If
        KB_155.Text = StrConv(KB_155.Text, VbStrConv.Narrow, 0)
        ' Text that mixes digits with other characters fails as a whole, and no digits are pulled
        ' out of it. "12a" and "12 345" are both reset to 0.
        If Not IsNumeric(KB_155.Text) Then
            KB_155.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_155
            End If
        Else
            KB_155.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_155.Text))
        End If
        KB_162.Text = StrConv(KB_162.Text, VbStrConv.Narrow, 0)
        ' Every whole digit that Decimal holds is kept. A 20-digit value such as
        ' 12345678901234567890 passes and is written as "12,345,678,901,234,567,890".
        If Not IsNumeric(KB_162.Text) Then
            KB_162.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_162
            End If
        Else
            KB_162.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_162.Text))
        End If
        KB_165.Text = StrConv(KB_165.Text, VbStrConv.Narrow, 0)
        ' Narrowing applies to the whole string, so "１，２３４" with full-width digits and comma
        ' becomes "1,234" before the test. It then passes and is written back unchanged.
        If Not IsNumeric(KB_165.Text) Then
            KB_165.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_165
            End If
        Else
            KB_165.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_165.Text))
        End If
        KB_172.Text = StrConv(KB_172.Text, VbStrConv.Narrow, 0)
        ' A currency symbol in front of valid digits makes the whole text fail, because the parse
        ' style does not allow one, so the box is reset to 0.
        If Not IsNumeric(KB_172.Text) Then
            KB_172.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_172
            End If
        Else
            KB_172.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_172.Text))
        End If
        KB_175.Text = StrConv(KB_175.Text, VbStrConv.Narrow, 0)
        ' A percent sign or any other trailing unit also fails, so "50%" is reset to 0 rather than
        ' read as 50.
        If Not IsNumeric(KB_175.Text) Then
            KB_175.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_175
            End If
        Else
            KB_175.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_175.Text))
        End If
        KB_182.Text = StrConv(KB_182.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_182.Text) Then
            KB_182.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_182
            End If
        Else
            KB_182.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_182.Text))
        End If
        KB_185.Text = StrConv(KB_185.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_185.Text) Then
            KB_185.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_185
            End If
        Else
            KB_185.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_185.Text))
        End If
        KB_192.Text = StrConv(KB_192.Text, VbStrConv.Narrow, 0)
        ' A box is handled only if it has a block of its own here. A box with no block is never
        ' narrowed, reset or formatted, and can never become the focus target, so a new amount box
        ' needs a full block in the right position in the order.
        If Not IsNumeric(KB_192.Text) Then
            KB_192.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_192
            End If
        Else
            KB_192.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_192.Text))
        End If
        KB_195.Text = StrConv(KB_195.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_195.Text) Then
            KB_195.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_195
            End If
        Else
            KB_195.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_195.Text))
        End If
        KB_202.Text = StrConv(KB_202.Text, VbStrConv.Narrow, 0)
        ' Parentheses are not read as a negative sign. "(300)" fails and becomes 0, while "-300"
        ' passes as "-300".
        If Not IsNumeric(KB_202.Text) Then
            KB_202.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_202
            End If
        Else
            KB_202.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_202.Text))
        End If
        KB_205.Text = StrConv(KB_205.Text, VbStrConv.Narrow, 0)
        ' Exponent notation is not allowed, so "1E3" is reset to 0 rather than read as 1000.
        If Not IsNumeric(KB_205.Text) Then
            KB_205.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_205
            End If
        Else
            KB_205.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_205.Text))
        End If
        KB_212.Text = StrConv(KB_212.Text, VbStrConv.Narrow, 0)
        ' The output is always grouped in threes, whatever grouping was typed. "12,34,567" parses
        ' as 1234567 and is rewritten as "1,234,567".
        If Not IsNumeric(KB_212.Text) Then
            KB_212.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_212
            End If
        Else
            KB_212.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_212.Text))
        End If
        KB_215.Text = StrConv(KB_215.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_215.Text) Then
            KB_215.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_215
            End If
        Else
            KB_215.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_215.Text))
        End If
        KB_222.Text = StrConv(KB_222.Text, VbStrConv.Narrow, 0)
        ' Only the whole part is shown, after rounding half away from zero. "0.49" becomes "0" and
        ' "0.5" becomes "1".
        If Not IsNumeric(KB_222.Text) Then
            KB_222.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_222
            End If
        Else
            KB_222.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_222.Text))
        End If
        KB_225.Text = StrConv(KB_225.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_225.Text) Then
            KB_225.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_225
            End If
        Else
            KB_225.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_225.Text))
        End If
        KB_232.Text = StrConv(KB_232.Text, VbStrConv.Narrow, 0)
        ' Decimal.Parse reads the box's current, already narrowed Text rather than a saved copy,
        ' so it parses exactly the string that IsNumeric just accepted.
        If Not IsNumeric(KB_232.Text) Then
            KB_232.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_232
            End If
        Else
            KB_232.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_232.Text))
        End If
        KB_235.Text = StrConv(KB_235.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_235.Text) Then
            KB_235.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_235
            End If
        Else
            KB_235.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_235.Text))
        End If
        KB_242.Text = StrConv(KB_242.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_242.Text) Then
            KB_242.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_242
            End If
        Else
            KB_242.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_242.Text))
        End If
        KB_245.Text = StrConv(KB_245.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_245.Text) Then
            KB_245.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_245
            End If
        Else
            KB_245.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_245.Text))
        End If
        ' The field numbers are not evenly spaced from here on; the check order is simply the
        ' order of these blocks.
        KB_248.Text = StrConv(KB_248.Text, VbStrConv.Narrow, 0)
        ' Within a group, the box ending in 5 is checked before the one ending in 8. When KB_245
        ' and KB_248 both fail, focus goes to KB_245.
        If Not IsNumeric(KB_248.Text) Then
            KB_248.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_248
            End If
        Else
            KB_248.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_248.Text))
        End If
        KB_252.Text = StrConv(KB_252.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_252.Text) Then
            KB_252.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_252
            End If
        Else
            KB_252.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_252.Text))
        End If
        KB_255.Text = StrConv(KB_255.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_255.Text) Then
            KB_255.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_255
            End If
        Else
            KB_255.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_255.Text))
        End If
        KB_258.Text = StrConv(KB_258.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_258.Text) Then
            KB_258.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_258
            End If
        Else
            KB_258.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_258.Text))
        End If
        KB_262.Text = StrConv(KB_262.Text, VbStrConv.Narrow, 0)
        ' No earlier block writes to this box, so the text tested here is exactly what KB_262 held
        ' when the method started.
        If Not IsNumeric(KB_262.Text) Then
            KB_262.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_262
            End If
        Else
            KB_262.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_262.Text))
        End If
        KB_265.Text = StrConv(KB_265.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_265.Text) Then
            KB_265.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_265
            End If
        Else
            KB_265.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_265.Text))
        End If
        KB_268.Text = StrConv(KB_268.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_268.Text) Then
            KB_268.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_268
            End If
        Else
            KB_268.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_268.Text))
        End If
        KB_272.Text = StrConv(KB_272.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_272.Text) Then
            KB_272.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_272
            End If
        Else
            KB_272.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_272.Text))
        End If
        KB_275.Text = StrConv(KB_275.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_275.Text) Then
            KB_275.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_275
            End If
        Else
            KB_275.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_275.Text))
        End If
        KB_278.Text = StrConv(KB_278.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_278.Text) Then
            KB_278.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_278
            End If
        Else
            KB_278.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_278.Text))
        End If
        KB_282.Text = StrConv(KB_282.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_282.Text) Then
            KB_282.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_282
            End If
        Else
            KB_282.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_282.Text))
        End If
        KB_285.Text = StrConv(KB_285.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_285.Text) Then
            KB_285.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_285
            End If
        Else
            KB_285.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_285.Text))
        End If
        KB_288.Text = StrConv(KB_288.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_288.Text) Then
            KB_288.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_288
            End If
        Else
            KB_288.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_288.Text))
        End If
        KB_292.Text = StrConv(KB_292.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_292.Text) Then
            KB_292.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_292
            End If
        Else
            KB_292.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_292.Text))
        End If
        KB_295.Text = StrConv(KB_295.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_295.Text) Then
            KB_295.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_295
            End If
        Else
            KB_295.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_295.Text))
        End If
        KB_298.Text = StrConv(KB_298.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_298.Text) Then
            KB_298.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_298
            End If
        Else
            KB_298.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_298.Text))
        End If
        KB_302.Text = StrConv(KB_302.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_302.Text) Then
            KB_302.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_302
            End If
        Else
            KB_302.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_302.Text))
        End If
        KB_305.Text = StrConv(KB_305.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_305.Text) Then
            KB_305.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_305
            End If
        Else
            KB_305.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_305.Text))
        End If
        KB_308.Text = StrConv(KB_308.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_308.Text) Then
            KB_308.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_308
            End If
        Else
            KB_308.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_308.Text))
        End If
        KB_312.Text = StrConv(KB_312.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_312.Text) Then
            KB_312.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_312
            End If
        Else
            KB_312.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_312.Text))
        End If
        KB_315.Text = StrConv(KB_315.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_315.Text) Then
            KB_315.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_315
            End If
        Else
            KB_315.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_315.Text))
        End If
        KB_318.Text = StrConv(KB_318.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_318.Text) Then
            KB_318.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_318
            End If
        Else
            KB_318.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_318.Text))
        End If
        ' Blank counts as a failure, so the first submit of an all-blank form returns False with
        ' every amount box set to "0" and focus on KB_102. A second submit with no edits then
        ' returns True, because "0" parses and is kept.
        KB_325.Text = StrConv(KB_325.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_325.Text) Then
            KB_325.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_325
            End If
        Else
            KB_325.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_325.Text))
        End If
        KB_328.Text = StrConv(KB_328.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_328.Text) Then
            KB_328.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_328
            End If
        Else
            KB_328.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_328.Text))
        End If
        KB_335.Text = StrConv(KB_335.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_335.Text) Then
            KB_335.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_335
            End If
        Else
            KB_335.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_335.Text))
        End If
        KB_338.Text = StrConv(KB_338.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_338.Text) Then
            KB_338.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_338
            End If
        Else
            KB_338.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_338.Text))
        End If
        ' A decimal point with digits on only one side is accepted. ".5" is read as 0.5 and rounds
        ' like it, and "5." is read as 5 and written as "5".
        KB_345.Text = StrConv(KB_345.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_345.Text) Then
            KB_345.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_345
            End If
        Else
            KB_345.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_345.Text))
        End If
        KB_348.Text = StrConv(KB_348.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_348.Text) Then
            KB_348.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_348
            End If
        Else
            KB_348.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_348.Text))
        End If
        KB_355.Text = StrConv(KB_355.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_355.Text) Then
            KB_355.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_355
            End If
        Else
            KB_355.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_355.Text))
        End If
        KB_358.Text = StrConv(KB_358.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_358.Text) Then
            KB_358.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_358
            End If
        Else
            KB_358.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_358.Text))
        End If
        KB_365.Text = StrConv(KB_365.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_365.Text) Then
            KB_365.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_365
            End If
        Else
            KB_365.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_365.Text))
        End If
        KB_368.Text = StrConv(KB_368.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_368.Text) Then
            KB_368.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_368
            End If
        Else
            KB_368.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_368.Text))
        End If
        ' A sign or decimal point with no digits, such as "-" or ".", fails and is reset to 0.
        KB_375.Text = StrConv(KB_375.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_375.Text) Then
            KB_375.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_375
            End If
        Else
            KB_375.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_375.Text))
        End If
        KB_378.Text = StrConv(KB_378.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_378.Text) Then
            KB_378.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_378
            End If
        Else
            KB_378.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_378.Text))
        End If
        KB_385.Text = StrConv(KB_385.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_385.Text) Then
            KB_385.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_385
            End If
        Else
            KB_385.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_385.Text))
        End If
        KB_388.Text = StrConv(KB_388.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_388.Text) Then
            KB_388.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_388
            End If
        Else
            KB_388.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_388.Text))
        End If
        KB_395.Text = StrConv(KB_395.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_395.Text) Then
            KB_395.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_395
            End If
        Else
            KB_395.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_395.Text))
        End If
        KB_398.Text = StrConv(KB_398.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_398.Text) Then
            KB_398.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_398
            End If
        Else
            KB_398.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_398.Text))
        End If
        KB_405.Text = StrConv(KB_405.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_405.Text) Then
            KB_405.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_405
            End If
        Else
            KB_405.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_405.Text))
        End If
        KB_408.Text = StrConv(KB_408.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_408.Text) Then
            KB_408.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_408
            End If
        Else
            KB_408.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_408.Text))
        End If
        KB_415.Text = StrConv(KB_415.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_415.Text) Then
            KB_415.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_415
            End If
        Else
            KB_415.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_415.Text))
        End If
        KB_418.Text = StrConv(KB_418.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_418.Text) Then
            KB_418.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_418
            End If
        Else
            KB_418.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_418.Text))
        End If
        KB_425.Text = StrConv(KB_425.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_425.Text) Then
            KB_425.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_425
            End If
        Else
            KB_425.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_425.Text))
        End If
        KB_428.Text = StrConv(KB_428.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_428.Text) Then
            KB_428.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_428
            End If
        Else
            KB_428.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_428.Text))
        End If
        KB_435.Text = StrConv(KB_435.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_435.Text) Then
            KB_435.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_435
            End If
        Else
            KB_435.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_435.Text))
        End If
        KB_438.Text = StrConv(KB_438.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(KB_438.Text) Then
            KB_438.Text = 0
            If Ret = False Then
                Ret = True
                InpCtl = KB_438
            End If
        Else
            ' This is the last amount box. After it, Ret reflects every listed box, so the
            ' text-field cuts that follow cannot change the result.
            KB_438.Text = String.Format("{0:##,###,###,##0}", Decimal.Parse(KB_438.Text))
        End If
        'サイズオーバーならカット
        KB_901.Text = cm.StrCut(KB_901.Text, KB_901.MaxLength)
        ' These text fields are cut to each control's own MaxLength, so the limit follows the
        ' control setting. They never set Ret, so overlong text is shortened without being
        ' reported as an error.
        KB_902.Text = cm.StrCut(KB_902.Text, KB_902.MaxLength)
        ' StrCut receives each control's current MaxLength, so the length set on the control
        ' decides the cut. The amount boxes above get no such cut, and their formatted text can be
        ' longer than what was typed: "1234567" grows to "1,234,567".
        KB_903.Text = cm.StrCut(KB_903.Text, KB_903.MaxLength)
        ' The text fields are cut before this decision, so they are shortened even when the method
        ' returns False.
        If Ret Then
            '入力エラーあり
            JMsgBox("データチェック", "入力内容を確認して下さい。")
            ' InpCtl cannot be Nothing here, because it was set in the same step that made Ret
            ' True. Focus goes to the first field that failed, not the last one.
            InpCtl.Focus()
            ' On failure the bad fields keep the 0 they were reset to, and the good fields keep
            ' their formatted values. The user sees the corrected form along with the message.
            Return False
        Else
            ' Every amount field now holds text that passed IsNumeric and was rewritten as a
            ' rounded, grouped whole number. The text fields are within their MaxLength.
            Return True
        End If
    End Function

End Class
End Namespace
