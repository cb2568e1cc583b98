Imports System.Web.UI.WebControls.WebControl
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.Configuration
Imports System.Data.SqlClient '←追加

Namespace KLTAN13
Partial Public Class F_01画面2
    Inherits System.Web.UI.Page

    ' Used by Gamen_Check in place of the runtime IsNumeric. It accepts exactly the text that
    ' Decimal.Parse reads with the current culture, so every field that passes can be formatted.
    Private Shared Function IsNumeric(ByVal value As String) As Boolean
        ' The value parsed into d is thrown away, so a field that passes is parsed again by
        ' Decimal.Parse in its Else branch; both calls read the same text with the same rules and
        ' culture, so that second parse cannot throw.
        Dim d As Decimal
        ' This overload uses NumberStyles.Number: outer spaces, a leading or trailing sign, one
        ' decimal point and group separators are accepted, while text such as "1e3", "$5" or "(5)"
        ' is rejected. It returns False rather than throwing, and it also returns False for a
        ' value beyond Decimal's range.
        Return Decimal.TryParse(value, d)
    End Function

    ''' <summary>
    ''' 画面の入力項目をチェックする
    ''' </summary>
    ''' <returns>OK=True,NG=False</returns>
    ''' <remarks></remarks>
    Private Function Gamen_Check() As Boolean
        ' Every numeric field is checked in one pass with no early exit. Each field is rewritten
        ' to either its formatted value or 0 before any warning, so the page always comes back
        ' normalized.
        Dim Wc_ERR As Boolean = False                    'エラー状態退避
        ' Holds the first failing field in check order. It stays Nothing when every field passes.
        Dim Wc_Focus As TextBox = Nothing                'フォーカス設定対象

        '01_国名
        '******************************************
        '***   数値項目は、カンマを取り除く
        '******************************************
        FC1_011.Text = StrConv(FC1_011.Text, VbStrConv.Narrow)     '半角変換
        ' This check runs after narrowing, so full-width digits typed through an IME are accepted.
        ' Blank text is not numeric, so an empty field counts as an error and becomes 0. Text such
        ' as "1,234" left by an earlier pass also passes here and parses again below.
        If IsNumeric(Me.FC1_011.Text) = False Then
            ' The integer 0 is implicitly converted to the string "0". The bad entry is discarded
            ' and the user sees 0 in its place.
            Me.FC1_011.Text = 0
            ' This guard keeps the focus target on the first failure. Later failures are still
            ' reset to 0, but they never move the target.
            If Wc_ERR = False Then
                ' Wc_ERR is local, so every call starts clean; it is only ever set and never
                ' cleared, so one failure anywhere fixes the result at False.
                Wc_ERR = True
                ' FC1_011 is checked first, so if it fails it keeps the focus however many fields
                ' fail after it.
                Wc_Focus = FC1_011
            End If
        Else
            ' Both the parse and the format use the current culture, so the separators written
            ' here are the ones the parse accepts on the next pass. With no decimal places,
            ' "1234567" gives "1,234,567", "12.5" rounds to "13", and 0 gives "0". The trailing 0
            ' placeholder guarantees at least one digit.
            FC1_011.Text = String.Format("{0:###,###,##0}", Decimal.Parse(FC1_011.Text))
        End If

        ' The first two fields of each row are shown as whole numbers. The rest are shown with one
        ' decimal place.
        FC1_012.Text = StrConv(FC1_012.Text, VbStrConv.Narrow)     '半角変換
        ' Example: a 30-digit entry overflows Decimal, so this test fails and the field is reset
        ' to 0, just as it would be for letters.
        If IsNumeric(Me.FC1_012.Text) = False Then
            ' In a whole-number field the "0" written here is the same text that a valid zero
            ' formats to, so after the call a reset field cannot be told apart from a typed 0.
            Me.FC1_012.Text = 0
            ' Example: if FC1_011 parsed and FC1_012 did not, Wc_ERR is still False when this test
            ' runs, so FC1_012 becomes the focus target.
            If Wc_ERR = False Then
                Wc_ERR = True
                ' Wc_Focus holds a reference to the control itself, so the Focus call at the end
                ' targets the same text box that this block has just set to 0.
                Wc_Focus = FC1_012
            End If
        Else
            ' The extra # placeholders do not cap the digit count or change the grouping. A given
            ' value prints the same here as in the ###,###,##0 fields, for example
            ' "12345678901234" gives "12,345,678,901,234".
            FC1_012.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(FC1_012.Text))
        End If

        ' Full-width digits and punctuation become ASCII here, so "１２３．４" reaches the test as
        ' "123.4" and is written back as "123.4".
        FC1_013.Text = StrConv(FC1_013.Text, VbStrConv.Narrow)     '半角変換
        If IsNumeric(Me.FC1_013.Text) = False Then
            ' A failed one-decimal field is set to "0", not the "0.0" that a valid zero shows. On
            ' the next call "0" parses and becomes "0.0", so the two forms differ only until the
            ' page is checked again.
            Me.FC1_013.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_013
            End If
        Else
            ' One decimal place is always shown. "1234.56" gives "1,234.6", "5" gives "5.0" and 0
            ' gives "0.0".
            FC1_013.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC1_013.Text))
        End If

        ' Within every row, fields are checked in the order 1, 2, 3, 9, 8, 4, 6 by last digit, not
        ' in numeric order. Because the focus target is the first failure in this order, moving
        ' these blocks changes which field receives focus.
        FC1_019.Text = StrConv(FC1_019.Text, VbStrConv.Narrow)     '半角変換
        ' Field 9 is tested before field 8, so if FC1_019 and FC1_018 both fail, FC1_019 gets the
        ' focus even though its number is higher.
        If IsNumeric(Me.FC1_019.Text) = False Then
            Me.FC1_019.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_019
            End If
        Else
            ' The pattern has one section, so a negative value keeps its sign: "-3.21" gives
            ' "-3.2" and "-1234" gives "-1,234.0".
            FC1_019.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC1_019.Text))
        End If

        ' In row 01 no field ending in 4 is checked, so FC1_018 leads straight to FC1_016; every
        ' later row tests a field ending in 4 between those two.
        FC1_018.Text = StrConv(FC1_018.Text, VbStrConv.Narrow)     '半角変換
        If IsNumeric(Me.FC1_018.Text) = False Then
            Me.FC1_018.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_018
            End If
        Else
            ' Digits past the first decimal place are lost here: "0.04" becomes "0.0", and later
            ' calls parse the rounded text, so the dropped digit never returns.
            FC1_018.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC1_018.Text))
        End If

        ' No field whose number ends in 5 or 7 is read or written by this method, so whatever
        ' those fields hold is left as it was.
        FC1_016.Text = StrConv(FC1_016.Text, VbStrConv.Narrow)     '半角変換
        If IsNumeric(Me.FC1_016.Text) = False Then
            Me.FC1_016.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                ' In row 01 this is the last field that can take the focus. If all six numeric
                ' fields of the row passed, any focus target comes from a later row.
                Wc_Focus = FC1_016
            End If
        Else
            ' Formatted text is stable: "12,345.6" left by an earlier call parses to 12345.6 and
            ' prints as "12,345.6" again, so checking an unchanged page twice leaves passing
            ' fields as they are.
            FC1_016.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC1_016.Text))
        End If

        '******************************************
        '***   文字型項目は、最大長を超えるものをカットする
        '******************************************
        FC1_020.Text = cm.StrCut(FC1_020.Text, FC1_020.MaxLength)

        '02_国名
        '******************************************
        '***   数値項目は、カンマを取り除く
        '******************************************
        FC1_021.Text = StrConv(FC1_021.Text, VbStrConv.Narrow)     '半角変換
        ' Rows are checked from 01 to 09. A failure in an earlier row keeps the focus there even
        ' when a later row also fails. Each row repeats row 01's layout: two whole-number fields,
        ' five one-decimal fields, then a text field cut to its MaxLength.
        If IsNumeric(Me.FC1_021.Text) = False Then
            ' Example: with all of row 01 valid and "abc" in FC1_021, this field reads "0" after
            ' the call and gets the focus; a later failure in row 02 or below cannot take the
            ' focus from it.
            Me.FC1_021.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_021
            End If
        Else
            ' Same whole-number format as row 01. For example, "1234567" gives "1,234,567".
            FC1_021.Text = String.Format("{0:###,###,##0}", Decimal.Parse(FC1_021.Text))
        End If

        ' MaxLength is read only for the text fields, so formatted numeric text may be longer than
        ' what was typed: "1234567" (7 characters) becomes "1,234,567" (9 characters).
        FC1_022.Text = StrConv(FC1_022.Text, VbStrConv.Narrow)     '半角変換
        If IsNumeric(Me.FC1_022.Text) = False Then
            Me.FC1_022.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_022
            End If
        Else
            ' Formatting drops a plus sign and leading zeros, so "+0012" is written back as "12".
            FC1_022.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(FC1_022.Text))
        End If

        ' Outer spaces pass the test and are removed by the rewrite: " 42 " comes back as "42.0".
        FC1_023.Text = StrConv(FC1_023.Text, VbStrConv.Narrow)     '半角変換
        If IsNumeric(Me.FC1_023.Text) = False Then
            Me.FC1_023.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_023
            End If
        Else
            ' Same one-decimal format as row 01. For example, "1234.56" gives "1,234.6".
            FC1_023.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC1_023.Text))
        End If

        ' If FC1_023 failed just above, the guard below is skipped when FC1_029 also fails, so
        ' FC1_023 keeps the focus.
        FC1_029.Text = StrConv(FC1_029.Text, VbStrConv.Narrow)     '半角変換
        If IsNumeric(Me.FC1_029.Text) = False Then
            Me.FC1_029.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_029
            End If
        Else
            ' A trailing sign is also allowed, so "5-" parses as -5 and is written back as "-5.0".
            FC1_029.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC1_029.Text))
        End If

        FC1_028.Text = StrConv(FC1_028.Text, VbStrConv.Narrow)     '半角変換
        If IsNumeric(Me.FC1_028.Text) = False Then
            Me.FC1_028.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_028
            End If
        Else
            ' A lone "." or "-" holds no digit, so it fails the test and the field becomes 0.
            FC1_028.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC1_028.Text))
        End If

        ' From row 02 on, field 4 comes after fields 9 and 8, so a row with failures in both
        ' FC1_024 and FC1_028 gives the focus to FC1_028.
        FC1_024.Text = StrConv(FC1_024.Text, VbStrConv.Narrow)     '半角変換
        If IsNumeric(Me.FC1_024.Text) = False Then
            Me.FC1_024.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_024
            End If
        Else
            ' A fraction without a leading digit still parses: ".5" is written back as "0.5",
            ' because the last integer placeholder in the pattern is 0.
            FC1_024.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC1_024.Text))
        End If

        ' FC1_026 closes row 02's numeric checks. The text-field line after it does not touch
        ' Wc_ERR, so this is the row's last chance to set the focus.
        FC1_026.Text = StrConv(FC1_026.Text, VbStrConv.Narrow)     '半角変換
        If IsNumeric(Me.FC1_026.Text) = False Then
            Me.FC1_026.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_026
            End If
        Else
            ' Group separators in typed text need not sit in the usual places: "1,2,3,4" parses as
            ' 1234 and comes back as "1,234.0".
            FC1_026.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC1_026.Text))
        End If

        '******************************************
        '***   文字型項目は、最大長を超えるものをカットする
        '******************************************
        FC1_030.Text = cm.StrCut(FC1_030.Text, FC1_030.MaxLength)

        '03_国名
        '******************************************
        '***   数値項目は、カンマを取り除く
        '******************************************
        FC1_031.Text = StrConv(FC1_031.Text, VbStrConv.Narrow)     '半角変換
        ' Row 03 starts here. If rows 01 and 02 both passed, a failure in this row is the first
        ' one and takes the focus; otherwise the guard below stays shut.
        If IsNumeric(Me.FC1_031.Text) = False Then
            Me.FC1_031.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_031
            End If
        Else
            ' A whole-number field rounds any fraction away, so "7.9" is written back as "8" and
            ' the fraction is gone from the page.
            FC1_031.Text = String.Format("{0:###,###,##0}", Decimal.Parse(FC1_031.Text))
        End If

        FC1_032.Text = StrConv(FC1_032.Text, VbStrConv.Narrow)     '半角変換
        If IsNumeric(Me.FC1_032.Text) = False Then
            Me.FC1_032.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_032
            End If
        Else
            ' Separators are recomputed on every pass, so "12345" and "12,345" typed into this
            ' field both end up as "12,345".
            FC1_032.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(FC1_032.Text))
        End If

        ' StrConv narrows the whole string, letters included, so full-width letters become ASCII
        ' letters here and still fail the test.
        FC1_033.Text = StrConv(FC1_033.Text, VbStrConv.Narrow)     '半角変換
        If IsNumeric(Me.FC1_033.Text) = False Then
            Me.FC1_033.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_033
            End If
        Else
            FC1_033.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC1_033.Text))
        End If

        FC1_039.Text = StrConv(FC1_039.Text, VbStrConv.Narrow)     '半角変換
        If IsNumeric(Me.FC1_039.Text) = False Then
            Me.FC1_039.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_039
            End If
        Else
            ' Rounding can carry into the integer part: "2.96" becomes "3.0" and "999.96" becomes
            ' "1,000.0".
            FC1_039.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC1_039.Text))
        End If

        FC1_038.Text = StrConv(FC1_038.Text, VbStrConv.Narrow)     '半角変換
        If IsNumeric(Me.FC1_038.Text) = False Then
            Me.FC1_038.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_038
            End If
        Else
            ' FC1_038 is the fifth check of row 03. It can take the focus only if the four checks
            ' before it in this row and all 13 numeric fields of rows 01 and 02 passed.
            FC1_038.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC1_038.Text))
        End If

        FC1_034.Text = StrConv(FC1_034.Text, VbStrConv.Narrow)     '半角変換
        If IsNumeric(Me.FC1_034.Text) = False Then
            Me.FC1_034.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_034
            End If
        Else
            ' Negative fractions keep both the sign and a leading zero: "-.5" is read as -0.5 and
            ' printed as "-0.5".
            FC1_034.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC1_034.Text))
        End If

        FC1_036.Text = StrConv(FC1_036.Text, VbStrConv.Narrow)     '半角変換
        If IsNumeric(Me.FC1_036.Text) = False Then
            Me.FC1_036.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_036
            End If
        Else
            FC1_036.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC1_036.Text))
        End If

        '******************************************
        '***   文字型項目は、最大長を超えるものをカットする
        '******************************************
        FC1_040.Text = cm.StrCut(FC1_040.Text, FC1_040.MaxLength)

        '04_国名
        '******************************************
        '***   数値項目は、カンマを取り除く
        '******************************************
        FC1_041.Text = StrConv(FC1_041.Text, VbStrConv.Narrow)     '半角変換
        ' Trace: with rows 01 to 03 valid and FC1_041 left blank, the test fails, the field
        ' becomes "0" and FC1_041 is the focus target; the remaining fields are still rewritten
        ' before the warning.
        If IsNumeric(Me.FC1_041.Text) = False Then
            Me.FC1_041.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_041
            End If
        Else
            FC1_041.Text = String.Format("{0:###,###,##0}", Decimal.Parse(FC1_041.Text))
        End If

        FC1_042.Text = StrConv(FC1_042.Text, VbStrConv.Narrow)     '半角変換
        If IsNumeric(Me.FC1_042.Text) = False Then
            Me.FC1_042.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_042
            End If
        Else
            ' Example: "9876543210" is written back as "9,876,543,210", and the same string comes
            ' back unchanged if the page is checked again.
            FC1_042.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(FC1_042.Text))
        End If

        FC1_043.Text = StrConv(FC1_043.Text, VbStrConv.Narrow)     '半角変換
        If IsNumeric(Me.FC1_043.Text) = False Then
            Me.FC1_043.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_043
            End If
        Else
            ' An integer typed here gains the decimal place: "100" comes back as "100.0".
            FC1_043.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC1_043.Text))
        End If

        FC1_049.Text = StrConv(FC1_049.Text, VbStrConv.Narrow)     '半角変換
        If IsNumeric(Me.FC1_049.Text) = False Then
            Me.FC1_049.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_049
            End If
        Else
            FC1_049.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC1_049.Text))
        End If

        FC1_048.Text = StrConv(FC1_048.Text, VbStrConv.Narrow)     '半角変換
        If IsNumeric(Me.FC1_048.Text) = False Then
            Me.FC1_048.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_048
            End If
        Else
            ' Example: "1,234.54" parses to 1234.54 and is written back as "1,234.5".
            FC1_048.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC1_048.Text))
        End If

        FC1_044.Text = StrConv(FC1_044.Text, VbStrConv.Narrow)     '半角変換
        If IsNumeric(Me.FC1_044.Text) = False Then
            Me.FC1_044.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_044
            End If
        Else
            FC1_044.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC1_044.Text))
        End If

        FC1_046.Text = StrConv(FC1_046.Text, VbStrConv.Narrow)     '半角変換
        If IsNumeric(Me.FC1_046.Text) = False Then
            Me.FC1_046.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_046
            End If
        Else
            FC1_046.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC1_046.Text))
        End If

        '******************************************
        '***   文字型項目は、最大長を超えるものをカットする
        '******************************************
        FC1_050.Text = cm.StrCut(FC1_050.Text, FC1_050.MaxLength)

        '05_国名
        '******************************************
        '***   数値項目は、カンマを取り除く
        '******************************************
        FC1_051.Text = StrConv(FC1_051.Text, VbStrConv.Narrow)     '半角変換
        ' FC1_051 is the 28th numeric check. It can take the focus only if all 27 checks before
        ' it, across rows 01 to 04, passed.
        If IsNumeric(Me.FC1_051.Text) = False Then
            Me.FC1_051.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_051
            End If
        Else
            FC1_051.Text = String.Format("{0:###,###,##0}", Decimal.Parse(FC1_051.Text))
        End If

        ' When the culture groups with commas, a decimal comma typed as "3,5" is read as a group
        ' separator, so the test passes and the field becomes "35".
        FC1_052.Text = StrConv(FC1_052.Text, VbStrConv.Narrow)     '半角変換
        If IsNumeric(Me.FC1_052.Text) = False Then
            Me.FC1_052.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_052
            End If
        Else
            ' Example: "1000000" gives "1,000,000", and "1000000.0" gives the same text because
            ' its fraction rounds away.
            FC1_052.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(FC1_052.Text))
        End If

        FC1_053.Text = StrConv(FC1_053.Text, VbStrConv.Narrow)     '半角変換
        If IsNumeric(Me.FC1_053.Text) = False Then
            Me.FC1_053.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_053
            End If
        Else
            FC1_053.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC1_053.Text))
        End If

        FC1_059.Text = StrConv(FC1_059.Text, VbStrConv.Narrow)     '半角変換
        If IsNumeric(Me.FC1_059.Text) = False Then
            ' After the reset Text holds "0", which the next call accepts, so this field fails
            ' again only if the user types new bad text.
            Me.FC1_059.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_059
            End If
        Else
            FC1_059.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC1_059.Text))
        End If

        FC1_058.Text = StrConv(FC1_058.Text, VbStrConv.Narrow)     '半角変換
        If IsNumeric(Me.FC1_058.Text) = False Then
            Me.FC1_058.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_058
            End If
        Else
            FC1_058.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC1_058.Text))
        End If

        ' Example: "12.34" becomes "12.3" here, while the whole-number fields of this row would
        ' give "12" for the same text.
        FC1_054.Text = StrConv(FC1_054.Text, VbStrConv.Narrow)     '半角変換
        If IsNumeric(Me.FC1_054.Text) = False Then
            Me.FC1_054.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_054
            End If
        Else
            FC1_054.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC1_054.Text))
        End If

        FC1_056.Text = StrConv(FC1_056.Text, VbStrConv.Narrow)     '半角変換
        If IsNumeric(Me.FC1_056.Text) = False Then
            Me.FC1_056.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_056
            End If
        Else
            FC1_056.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC1_056.Text))
        End If

        '******************************************
        '***   文字型項目は、最大長を超えるものをカットする
        '******************************************
        FC1_060.Text = cm.StrCut(FC1_060.Text, FC1_060.MaxLength)

        '06_国名
        '******************************************
        '***   数値項目は、カンマを取り除く
        '******************************************
        FC1_061.Text = StrConv(FC1_061.Text, VbStrConv.Narrow)     '半角変換
        ' Row 06 is the sixth of nine rows. A failure here becomes the focus target only if every
        ' numeric field in rows 01 to 05 passed.
        If IsNumeric(Me.FC1_061.Text) = False Then
            Me.FC1_061.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_061
            End If
        Else
            ' Example: full-width "３０００" was narrowed above to "3000" and is written back as
            ' "3,000", so a field that passes never keeps full-width digits.
            FC1_061.Text = String.Format("{0:###,###,##0}", Decimal.Parse(FC1_061.Text))
        End If

        FC1_062.Text = StrConv(FC1_062.Text, VbStrConv.Narrow)     '半角変換
        If IsNumeric(Me.FC1_062.Text) = False Then
            Me.FC1_062.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_062
            End If
        Else
            FC1_062.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(FC1_062.Text))
        End If

        FC1_063.Text = StrConv(FC1_063.Text, VbStrConv.Narrow)     '半角変換
        If IsNumeric(Me.FC1_063.Text) = False Then
            Me.FC1_063.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_063
            End If
        Else
            FC1_063.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC1_063.Text))
        End If

        FC1_069.Text = StrConv(FC1_069.Text, VbStrConv.Narrow)     '半角変換
        If IsNumeric(Me.FC1_069.Text) = False Then
            Me.FC1_069.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_069
            End If
        Else
            FC1_069.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC1_069.Text))
        End If

        FC1_068.Text = StrConv(FC1_068.Text, VbStrConv.Narrow)     '半角変換
        ' Mixed text such as "12abc" fails as a whole; no digits are salvaged, and the field is
        ' set to 0.
        If IsNumeric(Me.FC1_068.Text) = False Then
            Me.FC1_068.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_068
            End If
        Else
            FC1_068.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC1_068.Text))
        End If

        ' The placeholders set no upper limit on a large value, so "123456789012" prints as
        ' "123,456,789,012.0".
        FC1_064.Text = StrConv(FC1_064.Text, VbStrConv.Narrow)     '半角変換
        If IsNumeric(Me.FC1_064.Text) = False Then
            Me.FC1_064.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_064
            End If
        Else
            FC1_064.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC1_064.Text))
        End If

        FC1_066.Text = StrConv(FC1_066.Text, VbStrConv.Narrow)     '半角変換
        If IsNumeric(Me.FC1_066.Text) = False Then
            Me.FC1_066.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_066
            End If
        Else
            FC1_066.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC1_066.Text))
        End If

        '******************************************
        '***   文字型項目は、最大長を超えるものをカットする
        '******************************************
        FC1_070.Text = cm.StrCut(FC1_070.Text, FC1_070.MaxLength)

        '07_国名
        '******************************************
        '***   数値項目は、カンマを取り除く
        '******************************************
        FC1_071.Text = StrConv(FC1_071.Text, VbStrConv.Narrow)     '半角変換
        ' A valid entry here is still reformatted even after an earlier failure; Wc_ERR decides
        ' only the focus, never whether a field is rewritten.
        If IsNumeric(Me.FC1_071.Text) = False Then
            Me.FC1_071.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_071
            End If
        Else
            FC1_071.Text = String.Format("{0:###,###,##0}", Decimal.Parse(FC1_071.Text))
        End If

        FC1_072.Text = StrConv(FC1_072.Text, VbStrConv.Narrow)     '半角変換
        If IsNumeric(Me.FC1_072.Text) = False Then
            Me.FC1_072.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_072
            End If
        Else
            FC1_072.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(FC1_072.Text))
        End If

        FC1_073.Text = StrConv(FC1_073.Text, VbStrConv.Narrow)     '半角変換
        If IsNumeric(Me.FC1_073.Text) = False Then
            Me.FC1_073.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_073
            End If
        Else
            FC1_073.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC1_073.Text))
        End If

        FC1_079.Text = StrConv(FC1_079.Text, VbStrConv.Narrow)     '半角変換
        If IsNumeric(Me.FC1_079.Text) = False Then
            Me.FC1_079.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_079
            End If
        Else
            FC1_079.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC1_079.Text))
        End If

        FC1_078.Text = StrConv(FC1_078.Text, VbStrConv.Narrow)     '半角変換
        If IsNumeric(Me.FC1_078.Text) = False Then
            Me.FC1_078.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_078
            End If
        Else
            FC1_078.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC1_078.Text))
        End If

        FC1_074.Text = StrConv(FC1_074.Text, VbStrConv.Narrow)     '半角変換
        If IsNumeric(Me.FC1_074.Text) = False Then
            Me.FC1_074.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_074
            End If
        Else
            ' Example: "0.26" becomes "0.3" and "0.94" becomes "0.9"; positive values below 0.05
            ' print as "0.0".
            FC1_074.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC1_074.Text))
        End If

        FC1_076.Text = StrConv(FC1_076.Text, VbStrConv.Narrow)     '半角変換
        If IsNumeric(Me.FC1_076.Text) = False Then
            Me.FC1_076.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_076
            End If
        Else
            FC1_076.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC1_076.Text))
        End If

        '******************************************
        '***   文字型項目は、最大長を超えるものをカットする
        '******************************************
        FC1_080.Text = cm.StrCut(FC1_080.Text, FC1_080.MaxLength)

        '08_国名
        '******************************************
        '***   数値項目は、カンマを取り除く
        '******************************************
        FC1_081.Text = StrConv(FC1_081.Text, VbStrConv.Narrow)     '半角変換
        ' A failure in row 08 becomes the focus target only if none of the 48 numeric fields in
        ' rows 01 to 07 failed.
        If IsNumeric(Me.FC1_081.Text) = False Then
            Me.FC1_081.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_081
            End If
        Else
            FC1_081.Text = String.Format("{0:###,###,##0}", Decimal.Parse(FC1_081.Text))
        End If

        ' Full-width spaces around the digits are narrowed to ordinary spaces here, and the test
        ' then accepts them.
        FC1_082.Text = StrConv(FC1_082.Text, VbStrConv.Narrow)     '半角変換
        If IsNumeric(Me.FC1_082.Text) = False Then
            Me.FC1_082.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_082
            End If
        Else
            FC1_082.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(FC1_082.Text))
        End If

        FC1_083.Text = StrConv(FC1_083.Text, VbStrConv.Narrow)     '半角変換
        If IsNumeric(Me.FC1_083.Text) = False Then
            Me.FC1_083.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_083
            End If
        Else
            FC1_083.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC1_083.Text))
        End If

        FC1_089.Text = StrConv(FC1_089.Text, VbStrConv.Narrow)     '半角変換
        If IsNumeric(Me.FC1_089.Text) = False Then
            Me.FC1_089.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_089
            End If
        Else
            FC1_089.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC1_089.Text))
        End If

        ' FC1_088 is checked after FC1_089 and before FC1_084, so when all three fail, FC1_089
        ' takes the focus.
        FC1_088.Text = StrConv(FC1_088.Text, VbStrConv.Narrow)     '半角変換
        If IsNumeric(Me.FC1_088.Text) = False Then
            Me.FC1_088.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_088
            End If
        Else
            FC1_088.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC1_088.Text))
        End If

        ' Example in row 08: with FC1_083 valid, "x" in FC1_084 and "y" in FC1_086 both become
        ' "0", and FC1_084 gets the focus unless an earlier field failed.
        FC1_084.Text = StrConv(FC1_084.Text, VbStrConv.Narrow)     '半角変換
        If IsNumeric(Me.FC1_084.Text) = False Then
            Me.FC1_084.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_084
            End If
        Else
            FC1_084.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC1_084.Text))
        End If

        FC1_086.Text = StrConv(FC1_086.Text, VbStrConv.Narrow)     '半角変換
        If IsNumeric(Me.FC1_086.Text) = False Then
            Me.FC1_086.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_086
            End If
        Else
            FC1_086.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC1_086.Text))
        End If

        '******************************************
        '***   文字型項目は、最大長を超えるものをカットする
        '******************************************
        FC1_090.Text = cm.StrCut(FC1_090.Text, FC1_090.MaxLength)

        '09_国名
        '******************************************
        '***   数値項目は、カンマを取り除く
        '******************************************
        FC1_091.Text = StrConv(FC1_091.Text, VbStrConv.Narrow)     '半角変換
        ' Row 09 is the last row. Its fields become the focus target only when all 55 numeric
        ' fields of rows 01 to 08 passed.
        If IsNumeric(Me.FC1_091.Text) = False Then
            Me.FC1_091.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_091
            End If
        Else
            FC1_091.Text = String.Format("{0:###,###,##0}", Decimal.Parse(FC1_091.Text))
        End If

        FC1_092.Text = StrConv(FC1_092.Text, VbStrConv.Narrow)     '半角変換
        If IsNumeric(Me.FC1_092.Text) = False Then
            Me.FC1_092.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_092
            End If
        Else
            ' Example: "-12345" is written back as "-12,345".
            FC1_092.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(FC1_092.Text))
        End If

        FC1_093.Text = StrConv(FC1_093.Text, VbStrConv.Narrow)     '半角変換
        ' Example: full-width "５０．７" is narrowed to "50.7" and printed as "50.7"; the same entry
        ' in FC1_091 would give "51".
        If IsNumeric(Me.FC1_093.Text) = False Then
            Me.FC1_093.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_093
            End If
        Else
            FC1_093.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC1_093.Text))
        End If

        FC1_099.Text = StrConv(FC1_099.Text, VbStrConv.Narrow)     '半角変換
        If IsNumeric(Me.FC1_099.Text) = False Then
            Me.FC1_099.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_099
            End If
        Else
            ' Example: "99.99" rounds up to "100.0".
            FC1_099.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC1_099.Text))
        End If

        FC1_098.Text = StrConv(FC1_098.Text, VbStrConv.Narrow)     '半角変換
        If IsNumeric(Me.FC1_098.Text) = False Then
            Me.FC1_098.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_098
            End If
        Else
            FC1_098.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC1_098.Text))
        End If

        FC1_094.Text = StrConv(FC1_094.Text, VbStrConv.Narrow)     '半角変換
        If IsNumeric(Me.FC1_094.Text) = False Then
            Me.FC1_094.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                Wc_Focus = FC1_094
            End If
        Else
            FC1_094.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC1_094.Text))
        End If

        ' After FC1_096 the method goes straight to the verdict; no text field follows in this
        ' row.
        FC1_096.Text = StrConv(FC1_096.Text, VbStrConv.Narrow)     '半角変換
        If IsNumeric(Me.FC1_096.Text) = False Then
            Me.FC1_096.Text = 0
            If Wc_ERR = False Then
                Wc_ERR = True
                ' FC1_096 is the 62nd and last numeric check, so it becomes the focus target only
                ' if all 61 earlier checks passed.
                Wc_Focus = FC1_096
            End If
        Else
            ' This is the last change to the page. The verdict below reads only Wc_ERR and
            ' Wc_Focus, not any field's Text.
            FC1_096.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC1_096.Text))
        End If


        '判定
        If Wc_ERR = True Then
            ' The warning is shown once, however many fields failed. By this point every bad field
            ' already reads 0, so the user must re-enter those values rather than correct the
            ' original text.
            JMsgBox("データチェック", "入力内容を確認して下さい。")
            ' Wc_Focus is assigned in the same step that sets Wc_ERR, so it is never Nothing here.
            Wc_Focus.Focus()
            ' Per the method's doc, False means the input is not fit to save. The normalized
            ' values stay in the text boxes.
            Return False
        End If

        ' This line is reached only when every numeric field parsed. The text fields are cut to
        ' their MaxLength but never count as an error, so over-long text alone does not trigger
        ' the warning.
        Return True

    End Function

End Class
End Namespace
