' Checks and normalizes the numeric entry boxes on this Web Forms page, then tells the caller
' whether the page can go on. Gamen_Check handles each box in a fixed order. It converts
' full-width characters to half-width and tests the text with the shadowing IsNumeric. A box that
' parses is rewritten as a whole number with group separators, and a box that doesn't parse is
' reset to 0. Three text boxes are only passed through cm.StrCut. If any numeric box failed, a
' message is shown, focus moves to the first failing box, and the function returns False.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.Configuration
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Microsoft.Reporting.WebForms

Namespace KLTAN13
Partial Public Class 別V画面21
    Inherits System.Web.UI.Page

    ' Used by Gamen_Check in place of the runtime IsNumeric. It accepts exactly the text that
    ' Decimal.Parse reads with the current culture, so every field that passes can be formatted.
    Private Shared Function IsNumeric(ByVal value As String) As Boolean
        ' TryParse here uses NumberStyles.Number and the current culture. It accepts surrounding
        ' whitespace, a leading sign, a decimal point and group separators, but not currency
        ' symbols or parentheses. Text this page has already formatted, such as "1,234", therefore
        ' passes again on a later check.
        Dim d As Decimal
        Return Decimal.TryParse(value, d)
    End Function

    ''' <summary>
    ''' Returns True only when every numeric box parses. Either way it rewrites every box's text, so
    ''' the caller sees normalized values afterwards. Running it twice on the same input gives the
    ''' same text, because its formatted output parses back to the same number.
    ''' </summary>
    Private Function Gamen_Check() As Boolean

        ' Error flag; it starts False, and once it is set to True nothing resets it. While it is
        ' False, each failing block knows it is the first failure and claims Errbox.
        Dim Ret As Boolean = False
        ' Holds the first box that failed, in the order the blocks run. It stays Nothing unless
        ' Ret is True, which is why the Focus call at the end sits inside the Ret check.
        Dim Errbox As TextBox = Nothing

        ' Narrowing is needed before parsing because Decimal.TryParse reads only ASCII digits, so
        ' a full-width entry would otherwise always fail. For example, full-width "１，２００" becomes
        ' "1,200" and then parses as 1200.
        V_1.Text = StrConv(V_1.Text, vbNarrow)
        ' An empty box fails here because TryParse rejects an empty string. A cleared field
        ' therefore counts as an error and comes back as "0".
        If Not IsNumeric(V_1.Text) Then
            ' The Integer 0 is converted implicitly to the string "0". The user's invalid text is
            ' discarded rather than left in the box for correction.
            V_1.Text = 0
            ' Only the first failure is recorded. Later invalid boxes are still reset to 0, but
            ' they don't change which box gets focus.
            If Ret = False Then
                Ret = True
                Errbox = V_1
            End If
        Else
            ' The custom pattern has no fractional part, so the value is rounded to a whole number
            ' and group separators are added. For example, 1234567.6 gives "1,234,568", -1234
            ' gives "-1,234", and 0 gives "0" from the final 0 placeholder. Numbers longer than
            ' the pattern still print all their integer digits.
            V_1.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_1.Text))
        End If
        ' Every numeric box repeats the same narrow, test, reset-or-format steps. A new box needs
        ' its own copy of the block, and its position in this sequence decides its priority for
        ' focus.
        V_3.Text = StrConv(V_3.Text, vbNarrow)
        If Not IsNumeric(V_3.Text) Then
            V_3.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_3
            End If
        Else
            V_3.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_3.Text))
        End If
        V_4.Text = StrConv(V_4.Text, vbNarrow)
        If Not IsNumeric(V_4.Text) Then
            V_4.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_4
            End If
        Else
            V_4.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_4.Text))
        End If
        V_5.Text = StrConv(V_5.Text, vbNarrow)
        If Not IsNumeric(V_5.Text) Then
            V_5.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_5
            End If
        Else
            V_5.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_5.Text))
        End If
        ' Boxes are checked in this listed order, not by number. If both V_111 and V_6 are
        ' invalid, focus ends on V_111 because its block runs first.
        V_111.Text = StrConv(V_111.Text, vbNarrow)
        If Not IsNumeric(V_111.Text) Then
            V_111.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_111
            End If
        Else
            V_111.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_111.Text))
        End If
        V_6.Text = StrConv(V_6.Text, vbNarrow)
        If Not IsNumeric(V_6.Text) Then
            V_6.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_6
            End If
        Else
            V_6.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_6.Text))
        End If
        V_12.Text = StrConv(V_12.Text, vbNarrow)
        If Not IsNumeric(V_12.Text) Then
            V_12.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_12
            End If
        Else
            V_12.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_12.Text))
        End If
        V_14.Text = StrConv(V_14.Text, vbNarrow)
        If Not IsNumeric(V_14.Text) Then
            V_14.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_14
            End If
        Else
            V_14.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_14.Text))
        End If
        V_15.Text = StrConv(V_15.Text, vbNarrow)
        If Not IsNumeric(V_15.Text) Then
            V_15.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_15
            End If
        Else
            V_15.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_15.Text))
        End If
        V_16.Text = StrConv(V_16.Text, vbNarrow)
        If Not IsNumeric(V_16.Text) Then
            V_16.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_16
            End If
        Else
            V_16.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_16.Text))
        End If
        V_113.Text = StrConv(V_113.Text, vbNarrow)
        If Not IsNumeric(V_113.Text) Then
            V_113.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_113
            End If
        Else
            V_113.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_113.Text))
        End If
        V_17.Text = StrConv(V_17.Text, vbNarrow)
        If Not IsNumeric(V_17.Text) Then
            V_17.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_17
            End If
        Else
            V_17.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_17.Text))
        End If
        ' No minimum or maximum is applied to any box. A value like "-300" passes and is shown as
        ' "-300".
        V_23.Text = StrConv(V_23.Text, vbNarrow)
        If Not IsNumeric(V_23.Text) Then
            V_23.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_23
            End If
        Else
            V_23.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_23.Text))
        End If
        V_25.Text = StrConv(V_25.Text, vbNarrow)
        If Not IsNumeric(V_25.Text) Then
            V_25.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_25
            End If
        Else
            V_25.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_25.Text))
        End If
        V_26.Text = StrConv(V_26.Text, vbNarrow)
        If Not IsNumeric(V_26.Text) Then
            V_26.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_26
            End If
        Else
            V_26.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_26.Text))
        End If
        V_27.Text = StrConv(V_27.Text, vbNarrow)
        If Not IsNumeric(V_27.Text) Then
            V_27.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_27
            End If
        Else
            V_27.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_27.Text))
        End If
        V_115.Text = StrConv(V_115.Text, vbNarrow)
        If Not IsNumeric(V_115.Text) Then
            V_115.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_115
            End If
        Else
            V_115.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_115.Text))
        End If
        V_28.Text = StrConv(V_28.Text, vbNarrow)
        If Not IsNumeric(V_28.Text) Then
            V_28.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_28
            End If
        Else
            V_28.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_28.Text))
        End If
        V_34.Text = StrConv(V_34.Text, vbNarrow)
        If Not IsNumeric(V_34.Text) Then
            V_34.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_34
            End If
        Else
            V_34.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_34.Text))
        End If
        V_36.Text = StrConv(V_36.Text, vbNarrow)
        If Not IsNumeric(V_36.Text) Then
            V_36.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_36
            End If
        Else
            V_36.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_36.Text))
        End If
        V_37.Text = StrConv(V_37.Text, vbNarrow)
        If Not IsNumeric(V_37.Text) Then
            V_37.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_37
            End If
        Else
            V_37.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_37.Text))
        End If
        V_38.Text = StrConv(V_38.Text, vbNarrow)
        If Not IsNumeric(V_38.Text) Then
            V_38.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_38
            End If
        Else
            V_38.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_38.Text))
        End If
        V_117.Text = StrConv(V_117.Text, vbNarrow)
        If Not IsNumeric(V_117.Text) Then
            V_117.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_117
            End If
        Else
            V_117.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_117.Text))
        End If
        V_39.Text = StrConv(V_39.Text, vbNarrow)
        If Not IsNumeric(V_39.Text) Then
            V_39.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_39
            End If
        Else
            V_39.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_39.Text))
        End If
        V_45.Text = StrConv(V_45.Text, vbNarrow)
        If Not IsNumeric(V_45.Text) Then
            V_45.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_45
            End If
        Else
            V_45.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_45.Text))
        End If
        V_47.Text = StrConv(V_47.Text, vbNarrow)
        If Not IsNumeric(V_47.Text) Then
            V_47.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_47
            End If
        Else
            V_47.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_47.Text))
        End If
        V_48.Text = StrConv(V_48.Text, vbNarrow)
        If Not IsNumeric(V_48.Text) Then
            V_48.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_48
            End If
        Else
            V_48.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_48.Text))
        End If
        V_49.Text = StrConv(V_49.Text, vbNarrow)
        If Not IsNumeric(V_49.Text) Then
            V_49.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_49
            End If
        Else
            V_49.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_49.Text))
        End If
        V_119.Text = StrConv(V_119.Text, vbNarrow)
        If Not IsNumeric(V_119.Text) Then
            V_119.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_119
            End If
        Else
            V_119.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_119.Text))
        End If
        V_50.Text = StrConv(V_50.Text, vbNarrow)
        If Not IsNumeric(V_50.Text) Then
            V_50.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_50
            End If
        Else
            V_50.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_50.Text))
        End If
        ' V_61A and V_61 are separate controls, each checked by its own block; V_61's block comes
        ' much later in the sequence.
        V_61A.Text = StrConv(V_61A.Text, vbNarrow)
        If Not IsNumeric(V_61A.Text) Then
            V_61A.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_61A
            End If
        Else
            V_61A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_61A.Text))
        End If
        V_62A.Text = StrConv(V_62A.Text, vbNarrow)
        If Not IsNumeric(V_62A.Text) Then
            V_62A.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_62A
            End If
        Else
            V_62A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_62A.Text))
        End If
        V_63A.Text = StrConv(V_63A.Text, vbNarrow)
        If Not IsNumeric(V_63A.Text) Then
            V_63A.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_63A
            End If
        Else
            V_63A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_63A.Text))
        End If
        V_64A.Text = StrConv(V_64A.Text, vbNarrow)
        If Not IsNumeric(V_64A.Text) Then
            V_64A.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_64A
            End If
        Else
            V_64A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_64A.Text))
        End If
        V_118A.Text = StrConv(V_118A.Text, vbNarrow)
        If Not IsNumeric(V_118A.Text) Then
            V_118A.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_118A
            End If
        Else
            V_118A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_118A.Text))
        End If
        V_65A.Text = StrConv(V_65A.Text, vbNarrow)
        If Not IsNumeric(V_65A.Text) Then
            V_65A.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_65A
            End If
        Else
            V_65A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_65A.Text))
        End If
        V_300.Text = StrConv(V_300.Text, vbNarrow)
        If Not IsNumeric(V_300.Text) Then
            V_300.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_300
            End If
        Else
            V_300.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_300.Text))
        End If
        V_301.Text = StrConv(V_301.Text, vbNarrow)
        If Not IsNumeric(V_301.Text) Then
            V_301.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_301
            End If
        Else
            V_301.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_301.Text))
        End If
        V_302.Text = StrConv(V_302.Text, vbNarrow)
        If Not IsNumeric(V_302.Text) Then
            V_302.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_302
            End If
        Else
            V_302.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_302.Text))
        End If
        V_303.Text = StrConv(V_303.Text, vbNarrow)
        If Not IsNumeric(V_303.Text) Then
            V_303.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_303
            End If
        Else
            V_303.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_303.Text))
        End If
        V_304.Text = StrConv(V_304.Text, vbNarrow)
        If Not IsNumeric(V_304.Text) Then
            V_304.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_304
            End If
        Else
            V_304.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_304.Text))
        End If
        V_305.Text = StrConv(V_305.Text, vbNarrow)
        If Not IsNumeric(V_305.Text) Then
            V_305.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_305
            End If
        Else
            V_305.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_305.Text))
        End If
        ' A decimal entry is accepted but loses its fraction when formatted. For example, "12.4"
        ' is stored back as "12", so the fraction is gone on the next postback too.
        V_56.Text = StrConv(V_56.Text, vbNarrow)
        If Not IsNumeric(V_56.Text) Then
            V_56.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_56
            End If
        Else
            V_56.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_56.Text))
        End If
        V_58.Text = StrConv(V_58.Text, vbNarrow)
        If Not IsNumeric(V_58.Text) Then
            V_58.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_58
            End If
        Else
            V_58.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_58.Text))
        End If
        V_59.Text = StrConv(V_59.Text, vbNarrow)
        If Not IsNumeric(V_59.Text) Then
            V_59.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_59
            End If
        Else
            V_59.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_59.Text))
        End If
        V_60.Text = StrConv(V_60.Text, vbNarrow)
        If Not IsNumeric(V_60.Text) Then
            V_60.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_60
            End If
        Else
            V_60.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_60.Text))
        End If
        V_121.Text = StrConv(V_121.Text, vbNarrow)
        If Not IsNumeric(V_121.Text) Then
            V_121.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_121
            End If
        Else
            V_121.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_121.Text))
        End If
        V_61.Text = StrConv(V_61.Text, vbNarrow)
        If Not IsNumeric(V_61.Text) Then
            V_61.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_61
            End If
        Else
            V_61.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_61.Text))
        End If
        V_67.Text = StrConv(V_67.Text, vbNarrow)
        If Not IsNumeric(V_67.Text) Then
            V_67.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_67
            End If
        Else
            V_67.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_67.Text))
        End If
        V_69.Text = StrConv(V_69.Text, vbNarrow)
        If Not IsNumeric(V_69.Text) Then
            V_69.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_69
            End If
        Else
            V_69.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_69.Text))
        End If
        V_70.Text = StrConv(V_70.Text, vbNarrow)
        If Not IsNumeric(V_70.Text) Then
            V_70.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_70
            End If
        Else
            V_70.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_70.Text))
        End If
        V_71.Text = StrConv(V_71.Text, vbNarrow)
        If Not IsNumeric(V_71.Text) Then
            V_71.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_71
            End If
        Else
            V_71.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_71.Text))
        End If
        V_123.Text = StrConv(V_123.Text, vbNarrow)
        If Not IsNumeric(V_123.Text) Then
            V_123.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_123
            End If
        Else
            V_123.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_123.Text))
        End If
        V_72.Text = StrConv(V_72.Text, vbNarrow)
        If Not IsNumeric(V_72.Text) Then
            V_72.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_72
            End If
        Else
            V_72.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_72.Text))
        End If
        ' A value too large for Decimal, such as a 30-digit number, makes TryParse fail. It is
        ' then reset to 0 and flagged, just like non-numeric text.
        V_51A.Text = StrConv(V_51A.Text, vbNarrow)
        If Not IsNumeric(V_51A.Text) Then
            V_51A.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_51A
            End If
        Else
            V_51A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_51A.Text))
        End If
        V_52A.Text = StrConv(V_52A.Text, vbNarrow)
        If Not IsNumeric(V_52A.Text) Then
            V_52A.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_52A
            End If
        Else
            V_52A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_52A.Text))
        End If
        V_53A.Text = StrConv(V_53A.Text, vbNarrow)
        If Not IsNumeric(V_53A.Text) Then
            V_53A.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_53A
            End If
        Else
            V_53A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_53A.Text))
        End If
        V_54A.Text = StrConv(V_54A.Text, vbNarrow)
        If Not IsNumeric(V_54A.Text) Then
            V_54A.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_54A
            End If
        Else
            V_54A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_54A.Text))
        End If
        V_55A.Text = StrConv(V_55A.Text, vbNarrow)
        If Not IsNumeric(V_55A.Text) Then
            V_55A.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_55A
            End If
        Else
            V_55A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_55A.Text))
        End If
        V_56A.Text = StrConv(V_56A.Text, vbNarrow)
        If Not IsNumeric(V_56A.Text) Then
            V_56A.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_56A
            End If
        Else
            V_56A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_56A.Text))
        End If
        V_57A.Text = StrConv(V_57A.Text, vbNarrow)
        If Not IsNumeric(V_57A.Text) Then
            V_57A.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_57A
            End If
        Else
            V_57A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_57A.Text))
        End If
        V_58A.Text = StrConv(V_58A.Text, vbNarrow)
        If Not IsNumeric(V_58A.Text) Then
            V_58A.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_58A
            End If
        Else
            V_58A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_58A.Text))
        End If
        V_59A.Text = StrConv(V_59A.Text, vbNarrow)
        If Not IsNumeric(V_59A.Text) Then
            V_59A.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_59A
            End If
        Else
            V_59A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_59A.Text))
        End If
        V_60A.Text = StrConv(V_60A.Text, vbNarrow)
        If Not IsNumeric(V_60A.Text) Then
            V_60A.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_60A
            End If
        Else
            V_60A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_60A.Text))
        End If
        V_89.Text = StrConv(V_89.Text, vbNarrow)
        If Not IsNumeric(V_89.Text) Then
            V_89.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_89
            End If
        Else
            V_89.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_89.Text))
        End If
        V_91.Text = StrConv(V_91.Text, vbNarrow)
        If Not IsNumeric(V_91.Text) Then
            V_91.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_91
            End If
        Else
            V_91.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_91.Text))
        End If
        ' A box that was formatted on an earlier postback, such as "9,876", parses again
        ' unchanged, so it keeps its text and raises no error.
        V_92.Text = StrConv(V_92.Text, vbNarrow)
        If Not IsNumeric(V_92.Text) Then
            V_92.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_92
            End If
        Else
            V_92.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_92.Text))
        End If
        V_93.Text = StrConv(V_93.Text, vbNarrow)
        If Not IsNumeric(V_93.Text) Then
            V_93.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_93
            End If
        Else
            V_93.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_93.Text))
        End If
        V_127.Text = StrConv(V_127.Text, vbNarrow)
        If Not IsNumeric(V_127.Text) Then
            V_127.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_127
            End If
        Else
            V_127.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_127.Text))
        End If
        ' V_94 is the last box in this run of numeric checks before the three text fields.
        V_94.Text = StrConv(V_94.Text, vbNarrow)
        If Not IsNumeric(V_94.Text) Then
            V_94.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_94
            End If
        Else
            V_94.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_94.Text))
        End If

        ' V_901 to V_903 get no numeric test, no narrowing and no error flag. Each box's text is
        ' replaced by what cm.StrCut returns for that box's own MaxLength, so these three can
        ' never become Errbox.
        V_901.Text = cm.StrCut(V_901.Text, V_901.MaxLength)
        V_902.Text = cm.StrCut(V_902.Text, V_902.MaxLength)
        V_903.Text = cm.StrCut(V_903.Text, V_903.MaxLength)
        ' Numeric checks resume after the text fields. V_97A and V_98A are checked last, so either
        ' one gets focus only when every earlier numeric box parsed.
        V_97A.Text = StrConv(V_97A.Text, vbNarrow)
        If Not IsNumeric(V_97A.Text) Then
            V_97A.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_97A
            End If
        Else
            V_97A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_97A.Text))
        End If
        V_98A.Text = StrConv(V_98A.Text, vbNarrow)
        If Not IsNumeric(V_98A.Text) Then
            V_98A.Text = 0
            If Ret = False Then
                Ret = True
                Errbox = V_98A
            End If
        Else
            V_98A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_98A.Text))
        End If

        ' Ret is True only if some block set Errbox, so Errbox is not Nothing inside this branch.
        If Ret = True Then
            ' The title means "Data check" and the body asks the user to check what they entered.
            ' It is shown once, however many boxes failed.
            JMsgBox("データチェック", "入力内容を確認して下さい。")
            ' Focus goes to the first failing box in check order, even though every invalid box
            ' now shows 0.
            Errbox.Focus()
            ' The result is set by assigning to the function name. Exit Function then returns
            ' False without reaching the True assignment below.
            Gamen_Check = False
            Exit Function
        End If
        ' Reached only when no numeric box failed. At this point every numeric box holds
        ' group-separated whole-number text.
        Gamen_Check = True
    End Function

End Class
End Namespace
