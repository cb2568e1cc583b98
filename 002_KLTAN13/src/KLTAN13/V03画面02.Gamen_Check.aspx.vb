Imports itextsharp.text
Imports itextsharp.text.pdf
Imports System.Drawing.Printing
Imports Microsoft.Reporting.WebForms
Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic.DateAndTime

Imports System.Data.SqlClient

Imports iTextSharp.text.pdf.security.DigestAlgorithms

Namespace KLTAN13
Partial Public Class V03画面02
    Inherits System.Web.UI.Page

    ' Used by Gamen_Check in place of the runtime IsNumeric. It accepts exactly the text that
    ' Decimal.Parse reads with the current culture, so every field that passes can be formatted.
    Private Shared Function IsNumeric(ByVal value As String) As Boolean
        ' d only receives the parsed number because TryParse needs somewhere to write it. The
        ' function returns just the success flag and throws the value away, so Gamen_Check parses
        ' the same text a second time when it formats it.
        Dim d As Decimal
        ' TryParse uses the same number style as Decimal.Parse(String). Surrounding spaces, a
        ' leading or trailing sign, group separators and one decimal point are allowed. An
        ' exponent such as 1e3, an empty string or Nothing gives False. Text beyond the Decimal
        ' range, such as a run of 30 nines, also gives False instead of an overflow, so that entry
        ' is reset to 0 rather than throwing in the Decimal.Parse that follows.
        Return Decimal.TryParse(value, d)
    End Function

#Region "項目チェック"
    ''' <summary>
    ''' Returns True only when every amount field holds a numeric value. Either way it rewrites the
    ''' fields' Text: amounts become half-width and grouped, and bad ones become 0. So a failing
    ''' call still leaves the page showing the rewritten values.
    ''' </summary>
    Private Function Gamen_Check() As Boolean

        ' Result stays False through every field block. Only the final If decides it, from v_Error
        ' alone.
        Dim Result As Boolean = False
        ' v_Error starts False on every call and is only ever set to True, never back. It is a
        ' local, so a failure from an earlier postback does not carry into this check, and each
        ' call judges only the text now in the boxes.
        Dim v_Error As Boolean = False
        ' v_Focus_Obj holds the box that will receive focus. It is typed as TextBox and is
        ' assigned only inside amount blocks, so a note box is never stored in it.
        Dim v_Focus_Obj As TextBox = Nothing

        ' *****************************************************************
        ' ＊項目設定
        ' *****************************************************************
        VN3_101.Text = StrConv(VN3_101.Text, VbStrConv.Narrow)
        ' The half-width conversion runs first so that IsNumeric and Decimal.Parse see the
        ' converted text. An empty field fails IsNumeric, so a blank amount also counts as an
        ' error and is reset to 0.
        If Not IsNumeric(VN3_101.Text) Then
            ' The Integer 0 is converted to the text 0, so a rejected entry such as abc is lost
            ' and the field shows 0 after the check.
            VN3_101.Text = 0
            ' Only the first failing field, in the order checked here, is kept for focus. Later
            ' fields are still converted, reset or formatted, so one call rewrites every field.
            If v_Error = False Then
                ' Setting v_Error here makes every later failing block skip its own focus
                ' assignment, because each block tests v_Error before it writes v_Focus_Obj.
                v_Error = True
                ' v_Focus_Obj keeps a reference to the control itself, so the later Focus call
                ' still finds the right box even though its Text has since been replaced by 0.
                v_Focus_Obj = VN3_101
            End If
        Else
            ' Both patterns here, ###,###,##0 and the longer ###,###,###,##0, group every three
            ' digits by the current culture and print every digit. So they give the same text and
            ' neither caps the size, e.g. 1234567 shows as 1,234,567 and 0 shows as 0. There is no
            ' decimal place, so a fraction is not kept, e.g. 1234.4 shows as 1,234.
            VN3_101.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN3_101.Text))
        End If
        ' Worked example for the half-width step: a full-width entry such as １，２３４ becomes 1,234
        ' after StrConv, passes IsNumeric, parses as 1234 and is written back as 1,234. Without
        ' the StrConv call the full-width digits would fail the check, and the box would be reset
        ' to 0.
        VN3_102.Text = StrConv(VN3_102.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_102.Text) Then
            ' After a failed check the box holds 0, which is numeric. If the user submits again
            ' without editing it, the check passes and the box then carries 0.
            VN3_102.Text = 0
            ' The test is on v_Error, not on v_Focus_Obj. Both are set together, so either test
            ' would pick the same box.
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_102
            End If
        Else
            ' Already formatted text such as 1,234,567 passes IsNumeric and Decimal.Parse again. A
            ' repost of the page therefore re-formats a valid amount to the same text.
            VN3_102.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_102.Text))
        End If
        ' Field 105 follows 102 directly. Fields 103 and 104 are not narrowed, checked or
        ' formatted by this method, so their text stays exactly as typed.
        VN3_105.Text = StrConv(VN3_105.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_105.Text) Then
            VN3_105.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_105
            End If
        Else
            ' Decimal.Parse cannot fail here, because the same text has just passed TryParse with
            ' the same number style and culture.
            VN3_105.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_105.Text))
        End If
        ' A negative amount is accepted. For example -1234567 passes IsNumeric and shows as
        ' -1,234,567, because the pattern has no separate section for negatives and simply puts
        ' the sign in front.
        VN3_106.Text = StrConv(VN3_106.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_106.Text) Then
            VN3_106.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_106
            End If
        Else
            ' Leading zeros are dropped by the pattern, so 000123 passes and shows as 123.
            VN3_106.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_106.Text))
        End If
        VN3_107.Text = StrConv(VN3_107.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_107.Text) Then
            VN3_107.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_107
            End If
        Else
            VN3_107.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_107.Text))
        End If
        VN3_108.Text = StrConv(VN3_108.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_108.Text) Then
            VN3_108.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_108
            End If
        Else
            VN3_108.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_108.Text))
        End If
        ' Every amount field whose number ends in 1 (101, 111, 131 and so on up to 211) uses the
        ' shorter ###,###,##0 pattern, and all the others use the longer one. The two patterns
        ' print the same text, so this choice changes nothing on screen.
        VN3_111.Text = StrConv(VN3_111.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_111.Text) Then
            VN3_111.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_111
            End If
        Else
            ' For example 12345678 typed here shows as 12,345,678. The shorter pattern still
            ' prints all eight digits, because extra digits are added on the left with the same
            ' grouping.
            VN3_111.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN3_111.Text))
        End If
        ' Fields 112 to 114 are skipped. After 116 the check jumps to 118, so 117 is not touched
        ' either.
        VN3_115.Text = StrConv(VN3_115.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_115.Text) Then
            VN3_115.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_115
            End If
        Else
            VN3_115.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_115.Text))
        End If
        VN3_116.Text = StrConv(VN3_116.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_116.Text) Then
            VN3_116.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_116
            End If
        Else
            VN3_116.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_116.Text))
        End If
        ' 118 is the last amount before the note fields begin. Nothing numbered 119 to 129 is
        ' handled here.
        VN3_118.Text = StrConv(VN3_118.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_118.Text) Then
            VN3_118.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_118
            End If
        Else
            VN3_118.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_118.Text))
        End If
        ' Note fields take no part in the error flag; their text is replaced with the result of
        ' cm.StrCut for the field's MaxLength.
        VN3_130.Text = cm.StrCut(VN3_130.Text, VN3_130.MaxLength)
        ' From 130 to 210 each group of ten has the same shape. The note box ending in 0 goes
        ' through cm.StrCut, then the amounts ending in 1, 2, 5, 6, 7 and 8 are checked in that
        ' order. Fields ending in 3, 4 and 9 are not handled here.
        VN3_131.Text = StrConv(VN3_131.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_131.Text) Then
            VN3_131.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_131
            End If
        Else
            ' Zero shows as 0, not as a blank, because the last placeholder in the pattern is 0
            ' rather than #.
            VN3_131.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN3_131.Text))
        End If
        VN3_132.Text = StrConv(VN3_132.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_132.Text) Then
            VN3_132.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_132
            End If
        Else
            VN3_132.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_132.Text))
        End If
        VN3_135.Text = StrConv(VN3_135.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_135.Text) Then
            VN3_135.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_135
            End If
        Else
            VN3_135.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_135.Text))
        End If
        VN3_136.Text = StrConv(VN3_136.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_136.Text) Then
            VN3_136.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_136
            End If
        Else
            VN3_136.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_136.Text))
        End If
        VN3_137.Text = StrConv(VN3_137.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_137.Text) Then
            VN3_137.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_137
            End If
        Else
            VN3_137.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_137.Text))
        End If
        VN3_138.Text = StrConv(VN3_138.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_138.Text) Then
            VN3_138.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_138
            End If
        Else
            VN3_138.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_138.Text))
        End If
        ' Note boxes skip StrConv, so full-width text in them stays full-width. Their only step is
        ' cm.StrCut.
        VN3_140.Text = cm.StrCut(VN3_140.Text, VN3_140.MaxLength)
        ' The number style also allows a trailing sign, so an entry of 500- passes and shows as
        ' -500.
        VN3_141.Text = StrConv(VN3_141.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_141.Text) Then
            VN3_141.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_141
            End If
        Else
            VN3_141.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN3_141.Text))
        End If
        VN3_142.Text = StrConv(VN3_142.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_142.Text) Then
            VN3_142.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_142
            End If
        Else
            VN3_142.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_142.Text))
        End If
        VN3_145.Text = StrConv(VN3_145.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_145.Text) Then
            VN3_145.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_145
            End If
        Else
            VN3_145.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_145.Text))
        End If
        VN3_146.Text = StrConv(VN3_146.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_146.Text) Then
            VN3_146.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_146
            End If
        Else
            VN3_146.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_146.Text))
        End If
        VN3_147.Text = StrConv(VN3_147.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_147.Text) Then
            VN3_147.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_147
            End If
        Else
            VN3_147.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_147.Text))
        End If
        VN3_148.Text = StrConv(VN3_148.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_148.Text) Then
            VN3_148.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_148
            End If
        Else
            VN3_148.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_148.Text))
        End If
        ' Notes sit between amount groups in the check order. They never set v_Error, so a note
        ' never receives focus and never makes the method return False.
        VN3_150.Text = cm.StrCut(VN3_150.Text, VN3_150.MaxLength)
        VN3_151.Text = StrConv(VN3_151.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_151.Text) Then
            VN3_151.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_151
            End If
        Else
            VN3_151.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN3_151.Text))
        End If
        VN3_152.Text = StrConv(VN3_152.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_152.Text) Then
            VN3_152.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_152
            End If
        Else
            VN3_152.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_152.Text))
        End If
        VN3_155.Text = StrConv(VN3_155.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_155.Text) Then
            VN3_155.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_155
            End If
        Else
            VN3_155.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_155.Text))
        End If
        VN3_156.Text = StrConv(VN3_156.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_156.Text) Then
            VN3_156.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_156
            End If
        Else
            VN3_156.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_156.Text))
        End If
        VN3_157.Text = StrConv(VN3_157.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_157.Text) Then
            VN3_157.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_157
            End If
        Else
            VN3_157.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_157.Text))
        End If
        VN3_158.Text = StrConv(VN3_158.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_158.Text) Then
            VN3_158.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_158
            End If
        Else
            VN3_158.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_158.Text))
        End If
        VN3_160.Text = cm.StrCut(VN3_160.Text, VN3_160.MaxLength)
        ' A fraction is rounded to whole units, not cut. With a culture whose decimal point is a
        ' period, 1234.6 passes and shows as 1,235. The box then holds the rounded text, so any
        ' later read of it gives 1235, not 1234.6.
        VN3_161.Text = StrConv(VN3_161.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_161.Text) Then
            VN3_161.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_161
            End If
        Else
            VN3_161.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN3_161.Text))
        End If
        ' Formatting also removes a leading plus sign, so +500 passes and shows as 500.
        VN3_162.Text = StrConv(VN3_162.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_162.Text) Then
            VN3_162.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_162
            End If
        Else
            VN3_162.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_162.Text))
        End If
        VN3_165.Text = StrConv(VN3_165.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_165.Text) Then
            VN3_165.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_165
            End If
        Else
            VN3_165.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_165.Text))
        End If
        VN3_166.Text = StrConv(VN3_166.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_166.Text) Then
            VN3_166.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_166
            End If
        Else
            VN3_166.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_166.Text))
        End If
        VN3_167.Text = StrConv(VN3_167.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_167.Text) Then
            VN3_167.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_167
            End If
        Else
            VN3_167.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_167.Text))
        End If
        VN3_168.Text = StrConv(VN3_168.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_168.Text) Then
            VN3_168.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_168
            End If
        Else
            VN3_168.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_168.Text))
        End If
        ' The order of these blocks, not where the boxes sit on the page, decides which failing
        ' box gets focus. Moving a block changes that choice.
        VN3_170.Text = cm.StrCut(VN3_170.Text, VN3_170.MaxLength)
        VN3_171.Text = StrConv(VN3_171.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_171.Text) Then
            VN3_171.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_171
            End If
        Else
            VN3_171.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN3_171.Text))
        End If
        VN3_172.Text = StrConv(VN3_172.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_172.Text) Then
            VN3_172.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_172
            End If
        Else
            VN3_172.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_172.Text))
        End If
        VN3_175.Text = StrConv(VN3_175.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_175.Text) Then
            VN3_175.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_175
            End If
        Else
            VN3_175.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_175.Text))
        End If
        VN3_176.Text = StrConv(VN3_176.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_176.Text) Then
            VN3_176.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_176
            End If
        Else
            VN3_176.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_176.Text))
        End If
        VN3_177.Text = StrConv(VN3_177.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_177.Text) Then
            VN3_177.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_177
            End If
        Else
            VN3_177.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_177.Text))
        End If
        VN3_178.Text = StrConv(VN3_178.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_178.Text) Then
            VN3_178.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_178
            End If
        Else
            VN3_178.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_178.Text))
        End If
        VN3_180.Text = cm.StrCut(VN3_180.Text, VN3_180.MaxLength)
        VN3_181.Text = StrConv(VN3_181.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_181.Text) Then
            VN3_181.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_181
            End If
        Else
            VN3_181.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN3_181.Text))
        End If
        VN3_182.Text = StrConv(VN3_182.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_182.Text) Then
            VN3_182.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_182
            End If
        Else
            VN3_182.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_182.Text))
        End If
        VN3_185.Text = StrConv(VN3_185.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_185.Text) Then
            VN3_185.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_185
            End If
        Else
            VN3_185.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_185.Text))
        End If
        VN3_186.Text = StrConv(VN3_186.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_186.Text) Then
            VN3_186.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_186
            End If
        Else
            VN3_186.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_186.Text))
        End If
        VN3_187.Text = StrConv(VN3_187.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_187.Text) Then
            VN3_187.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_187
            End If
        Else
            VN3_187.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_187.Text))
        End If
        VN3_188.Text = StrConv(VN3_188.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_188.Text) Then
            VN3_188.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_188
            End If
        Else
            VN3_188.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_188.Text))
        End If
        ' An entry that mixes digits and letters, such as 12a, fails IsNumeric as a whole. Its
        ' digits are lost too, and the box shows 0.
        VN3_190.Text = cm.StrCut(VN3_190.Text, VN3_190.MaxLength)
        VN3_191.Text = StrConv(VN3_191.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_191.Text) Then
            VN3_191.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_191
            End If
        Else
            ' A value longer than nine digits, such as 1234567890123, still shows in full as
            ' 1,234,567,890,123 with this shorter pattern.
            VN3_191.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN3_191.Text))
        End If
        VN3_192.Text = StrConv(VN3_192.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_192.Text) Then
            VN3_192.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_192
            End If
        Else
            VN3_192.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_192.Text))
        End If
        VN3_195.Text = StrConv(VN3_195.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_195.Text) Then
            VN3_195.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_195
            End If
        Else
            VN3_195.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_195.Text))
        End If
        VN3_196.Text = StrConv(VN3_196.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_196.Text) Then
            VN3_196.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_196
            End If
        Else
            VN3_196.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_196.Text))
        End If
        VN3_197.Text = StrConv(VN3_197.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_197.Text) Then
            VN3_197.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_197
            End If
        Else
            VN3_197.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_197.Text))
        End If
        VN3_198.Text = StrConv(VN3_198.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_198.Text) Then
            VN3_198.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_198
            End If
        Else
            VN3_198.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_198.Text))
        End If
        ' A box holding only spaces fails like an empty one, since TryParse finds no digits, and
        ' it is reset to 0.
        VN3_200.Text = cm.StrCut(VN3_200.Text, VN3_200.MaxLength)
        VN3_201.Text = StrConv(VN3_201.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_201.Text) Then
            VN3_201.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_201
            End If
        Else
            VN3_201.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN3_201.Text))
        End If
        VN3_202.Text = StrConv(VN3_202.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_202.Text) Then
            VN3_202.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_202
            End If
        Else
            VN3_202.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_202.Text))
        End If
        VN3_205.Text = StrConv(VN3_205.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_205.Text) Then
            VN3_205.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_205
            End If
        Else
            VN3_205.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_205.Text))
        End If
        VN3_206.Text = StrConv(VN3_206.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_206.Text) Then
            VN3_206.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_206
            End If
        Else
            VN3_206.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_206.Text))
        End If
        VN3_207.Text = StrConv(VN3_207.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_207.Text) Then
            VN3_207.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_207
            End If
        Else
            VN3_207.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_207.Text))
        End If
        VN3_208.Text = StrConv(VN3_208.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_208.Text) Then
            VN3_208.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_208
            End If
        Else
            VN3_208.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_208.Text))
        End If
        ' 210 is the last note box handled here. Its group's amounts, 211 to 218, end the check,
        ' and nothing numbered above 218 is rewritten.
        VN3_210.Text = cm.StrCut(VN3_210.Text, VN3_210.MaxLength)
        VN3_211.Text = StrConv(VN3_211.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_211.Text) Then
            VN3_211.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_211
            End If
        Else
            VN3_211.Text = String.Format("{0:###,###,##0}", Decimal.Parse(VN3_211.Text))
        End If
        VN3_212.Text = StrConv(VN3_212.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_212.Text) Then
            VN3_212.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_212
            End If
        Else
            VN3_212.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_212.Text))
        End If
        VN3_215.Text = StrConv(VN3_215.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_215.Text) Then
            VN3_215.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_215
            End If
        Else
            VN3_215.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_215.Text))
        End If
        VN3_216.Text = StrConv(VN3_216.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_216.Text) Then
            VN3_216.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_216
            End If
        Else
            VN3_216.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_216.Text))
        End If
        VN3_217.Text = StrConv(VN3_217.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_217.Text) Then
            VN3_217.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_217
            End If
        Else
            VN3_217.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_217.Text))
        End If
        ' A new amount box needs its own block placed before the final If. A box without a block
        ' is neither checked nor formatted, and bad text in it cannot make this method return
        ' False.
        VN3_218.Text = StrConv(VN3_218.Text, VbStrConv.Narrow)
        If Not IsNumeric(VN3_218.Text) Then
            VN3_218.Text = 0
            If v_Error = False Then
                v_Error = True
                v_Focus_Obj = VN3_218
            End If
        Else
            VN3_218.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(VN3_218.Text))
        End If

        ' v_Error and v_Focus_Obj are always set together, so v_Focus_Obj is not Nothing here. The
        ' message is shown once, however many fields failed.
        If v_Error = True Then
            ' The boxes keep their rewritten values, so the user sees this message next to the 0s
            ' that replaced the bad entries.
            JMsgBox("データチェック", "入力内容を確認して下さい。")
            ' Focus goes to the first failing field in check order, not to the last one reset.
            v_Focus_Obj.Focus()
            ' False tells the caller that at least one amount box failed. By this point every box,
            ' good or bad, has already been rewritten.
            Result = False
        Else
            ' True only when no amount block failed. Note boxes cannot change this outcome.
            Result = True
        End If
        ' Result always equals Not v_Error. It is the only value this method returns.
        Return Result
    End Function
#End Region

End Class
End Namespace
