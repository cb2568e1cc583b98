Imports System.Data.OleDb
Imports System.Web.UI.WebControls

Namespace KLTAN13
Partial Public Class F_02画面2
    Inherits System.Web.UI.Page

    ' Used by Gamen_Check in place of the runtime IsNumeric. It accepts exactly the text that
    ' Decimal.Parse reads with the current culture, so every field that passes can be formatted.
    Private Shared Function IsNumeric(ByVal value As String) As Boolean
        ' Decimal.TryParse(String, Decimal) reads the text with NumberStyles.Number and the
        ' current culture. White space at either end, a leading or trailing sign, one decimal
        ' point and group separators pass, while exponents, currency symbols, parentheses and
        ' inner spaces do not. So " 12 " passes, while "1E3", "(5)" and "1 234" return False and
        ' end up zeroed. A number beyond the Decimal range also returns False instead of throwing.
        Dim d As Decimal
        ' Only the success flag is returned and d is dropped, so Gamen_Check parses the text a
        ' second time with Decimal.Parse. Both calls use the same default styles and the same
        ' culture, so that second parse cannot throw on text that passed here.
        Return Decimal.TryParse(value, d)
    End Function

    '*******************************************************************************
    '　機能：画面エラーチェック処理
    '　戻り値：正常：true　異常：false
    '*******************************************************************************
    Private Function Gamen_Check() As Boolean
        ' Every field is normalized and rewritten even after an error is found, because the check
        ' never stops early. One call therefore formats all valid entries and zeroes all invalid
        ' ones before the single alert. BlnFlg stays True once set, and from then on objFocasTxt
        ' holds the first failing field.
        Dim BlnFlg As Boolean = False           'エラーフォーカス設定済フラグ
        ' Stays Nothing while every field so far has passed. It is read only after BlnFlg turns
        ' True, so the Nothing value is never used.
        Dim objFocasTxt As TextBox = Nothing    'エラー時フォーカス設定対象テキストボックス
        '**********************************************
        '**　帳票レベル　　****************************
        '**********************************************
        '投票者総数　
        FC2_011.Text = StrConv(FC2_011.Text, VbStrConv.Narrow, 0)
        ' IsNumeric("") is False, so an empty or blank field counts as an error and is forced to 0
        ' like any other non-numeric text. The typed text is overwritten, so after the postback
        ' the user sees 0 instead of what was entered.
        If IsNumeric(FC2_011.Text) = False Then
            ' The integer 0 is turned into the text "0" without formatting. A later call accepts
            ' it and formats it as "0".
            FC2_011.Text = 0
            ' Only the first failure sets the focus target. Later failures still become 0 but
            ' leave objFocasTxt alone. So the cursor goes to the earliest bad field in the order
            ' of this code, not to the field with the lowest number.
            If BlnFlg = False Then
                BlnFlg = True
                ' The box itself is stored, so the final step can call Focus on it without looking
                ' it up again.
                objFocasTxt = FC2_011
            End If
        Else
            ' A comma between placeholders only turns on grouping with the culture's group size,
            ' so this pattern works like "#,##0". For example, 1234567 shows as "1,234,567" and 0
            ' as "0", and a fraction is rounded off, so 1234.6 shows as "1,235". Parsing and
            ' formatting both follow the current culture. Decimal.Parse accepts group separators,
            ' so text formatted by an earlier call passes the check again and comes out the same.
            FC2_011.Text = String.Format("{0:###,###,##0}", Decimal.Parse(FC2_011.Text))
        End If
        '有効投票総数　
        FC2_012.Text = StrConv(FC2_012.Text, VbStrConv.Narrow, 0)
        ' .NET number parsing knows only ASCII digits, so the StrConv call just above matters.
        ' Full-width input such as "１２３４" reaches this test as "1234" and passes, while without
        ' the narrowing it would be zeroed.
        If IsNumeric(FC2_012.Text) = False Then
            FC2_012.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_012
            End If
        Else
            ' The longer pattern gives the same output as the shorter one above, because the extra
            ' # add no digits and no separators.
            FC2_012.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(FC2_012.Text))
        End If
        '投票率　
        FC2_013.Text = StrConv(FC2_013.Text, VbStrConv.Narrow, 0)
        ' Nothing here checks a range, so a value such as 150 or -3 passes and shows as "150.0" or
        ' "-3.0".
        If IsNumeric(FC2_013.Text) = False Then
            ' The 0 written here is not formatted, so a failed one-decimal field shows "0". It
            ' only becomes "0.0" when the check runs again and takes the other branch.
            FC2_013.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_013
            End If
        Else
            ' One decimal place is kept. For example, 65.43 shows as "65.4", 1234.56 as "1,234.6",
            ' and a whole number such as 12 gains ".0".
            FC2_013.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC2_013.Text))
        End If
        ' After 013 the fields go 019, 018, 016. This order, not the numbering, decides which bad
        ' field gets the cursor, so reordering these blocks changes the focus.
        FC2_019.Text = StrConv(FC2_019.Text, VbStrConv.Narrow, 0)
        ' Narrowing also turns a full-width period into ".", so "１２．５" reaches this test as
        ' "12.5".
        If IsNumeric(FC2_019.Text) = False Then
            FC2_019.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_019
            End If
        Else
            ' The 0 placeholder before the point forces a leading digit, and the single 0 after it
            ' forces one decimal. So ".5" shows as "0.5", "7" as "7.0" and 65.46 as "65.5".
            FC2_019.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC2_019.Text))
        End If
        FC2_018.Text = StrConv(FC2_018.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_018.Text) = False Then
            FC2_018.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_018
            End If
        Else
            ' Extra decimals are rounded away rather than rejected, so "12.34" passes and shows as
            ' "12.3". The dropped digit is gone from the box for good.
            FC2_018.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC2_018.Text))
        End If
        FC2_016.Text = StrConv(FC2_016.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_016.Text) = False Then
            FC2_016.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_016
            End If
        Else
            ' Text already in this format, such as "1,234.5", passes the test again and comes out
            ' unchanged, so running the check twice does not alter a valid entry.
            FC2_016.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC2_016.Text))
        End If
        ' This field is not numeric and is not counted as an error. Its text is replaced with what
        ' cm.StrCut returns for the text and the box's MaxLength. TextBox.MaxLength is only
        ' rendered as a browser attribute, so the server does not limit posted text by it.
        FC2_020.Text = cm.StrCut(FC2_020.Text, FC2_020.MaxLength)
        ' From here each block of ten repeats the layout of the first block. Field x1 uses the
        ' shorter integer pattern, x2 uses the longer one, and x3, x9, x8, x4 and x6 use one
        ' decimal place, followed by the text field (x+1)0. A new numeric field must copy the
        ' BlnFlg test as well, or its bad entry is zeroed without being reported and the check can
        ' still return True.
        FC2_021.Text = StrConv(FC2_021.Text, VbStrConv.Narrow, 0)
        ' NumberStyles.Number allows a sign after the digits, so "5-" passes here and the format
        ' below shows it as "-5".
        If IsNumeric(FC2_021.Text) = False Then
            FC2_021.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_021
            End If
        Else
            ' The pattern has no section for negatives, so the culture's negative sign is put in
            ' front. For example, -1234 shows as "-1,234", and "+12" shows as "12".
            FC2_021.Text = String.Format("{0:###,###,##0}", Decimal.Parse(FC2_021.Text))
        End If
        FC2_022.Text = StrConv(FC2_022.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_022.Text) = False Then
            FC2_022.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_022
            End If
        Else
            ' Digits beyond the placeholders are not cut off, and grouping goes on for them, so
            ' 12345678901 shows as "12,345,678,901".
            FC2_022.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(FC2_022.Text))
        End If
        FC2_023.Text = StrConv(FC2_023.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_023.Text) = False Then
            FC2_023.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_023
            End If
        Else
            FC2_023.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC2_023.Text))
        End If
        FC2_029.Text = StrConv(FC2_029.Text, VbStrConv.Narrow, 0)
        ' Grouping in these one-decimal fields applies only to the whole part, so 12345.67 shows
        ' as "12,345.7", with no separator after the point.
        If IsNumeric(FC2_029.Text) = False Then
            FC2_029.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_029
            End If
        Else
            FC2_029.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC2_029.Text))
        End If
        FC2_028.Text = StrConv(FC2_028.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_028.Text) = False Then
            FC2_028.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_028
            End If
        Else
            FC2_028.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC2_028.Text))
        End If
        ' Within one block the focus order is x3, x9, x8, x4, x6. So if both FC2_024 and FC2_029
        ' are bad, the cursor lands on FC2_029, the one tested first.
        FC2_024.Text = StrConv(FC2_024.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_024.Text) = False Then
            FC2_024.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_024
            End If
        Else
            FC2_024.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC2_024.Text))
        End If
        FC2_026.Text = StrConv(FC2_026.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_026.Text) = False Then
            FC2_026.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_026
            End If
        Else
            FC2_026.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC2_026.Text))
        End If
        ' Unlike the numeric boxes, the text boxes get no StrConv narrowing, so full-width
        ' characters in them are kept as typed.
        FC2_030.Text = cm.StrCut(FC2_030.Text, FC2_030.MaxLength)
        FC2_031.Text = StrConv(FC2_031.Text, VbStrConv.Narrow, 0)
        ' Group separators are accepted anywhere in the whole part, not only every three digits,
        ' so "1,2,3" passes as 123 and shows as "123".
        If IsNumeric(FC2_031.Text) = False Then
            FC2_031.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_031
            End If
        Else
            ' Leading zeros vanish in the output, so "007" shows as "7".
            FC2_031.Text = String.Format("{0:###,###,##0}", Decimal.Parse(FC2_031.Text))
        End If
        FC2_032.Text = StrConv(FC2_032.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_032.Text) = False Then
            FC2_032.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_032
            End If
        Else
            ' This field is shown as a whole number, yet a fraction is not an error. For example,
            ' "99.9" passes and shows as "100", so the decimal part is lost without a message.
            FC2_032.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(FC2_032.Text))
        End If
        FC2_033.Text = StrConv(FC2_033.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_033.Text) = False Then
            FC2_033.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_033
            End If
        Else
            FC2_033.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC2_033.Text))
        End If
        FC2_039.Text = StrConv(FC2_039.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_039.Text) = False Then
            FC2_039.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_039
            End If
        Else
            FC2_039.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC2_039.Text))
        End If
        ' Two decimal points, as in "1.2.3", or a letter anywhere, as in "12a", make the test
        ' fail, and the whole entry is replaced with 0.
        FC2_038.Text = StrConv(FC2_038.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_038.Text) = False Then
            FC2_038.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_038
            End If
        Else
            FC2_038.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC2_038.Text))
        End If
        FC2_034.Text = StrConv(FC2_034.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_034.Text) = False Then
            FC2_034.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_034
            End If
        Else
            FC2_034.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC2_034.Text))
        End If
        FC2_036.Text = StrConv(FC2_036.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_036.Text) = False Then
            FC2_036.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_036
            End If
        Else
            FC2_036.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC2_036.Text))
        End If
        ' The length handed over is the MaxLength set on this control, so changing that property
        ' in the markup changes what this call receives.
        FC2_040.Text = cm.StrCut(FC2_040.Text, FC2_040.MaxLength)
        FC2_041.Text = StrConv(FC2_041.Text, VbStrConv.Narrow, 0)
        ' A field that failed on an earlier run now holds "0", which is valid text. On the next
        ' run it passes silently, so a bad entry is reported only once, by the run that zeroed it.
        If IsNumeric(FC2_041.Text) = False Then
            FC2_041.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_041
            End If
        Else
            ' From here on the box holds the formatted text, such as "1,234" for 1234, so any code
            ' that later reads these boxes must parse with group separators allowed.
            FC2_041.Text = String.Format("{0:###,###,##0}", Decimal.Parse(FC2_041.Text))
        End If
        FC2_042.Text = StrConv(FC2_042.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_042.Text) = False Then
            FC2_042.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_042
            End If
        Else
            ' Trailing zeros typed by the user do not survive, because the pattern decides what is
            ' shown, so "12.00" here shows as "12".
            FC2_042.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(FC2_042.Text))
        End If
        FC2_043.Text = StrConv(FC2_043.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_043.Text) = False Then
            FC2_043.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_043
            End If
        Else
            FC2_043.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC2_043.Text))
        End If
        FC2_049.Text = StrConv(FC2_049.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_049.Text) = False Then
            FC2_049.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_049
            End If
        Else
            FC2_049.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC2_049.Text))
        End If
        FC2_048.Text = StrConv(FC2_048.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_048.Text) = False Then
            FC2_048.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_048
            End If
        Else
            FC2_048.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC2_048.Text))
        End If
        ' The pattern, not the digits typed, fixes the count of decimals in these fields, so
        ' "3.0000" shows as "3.0".
        FC2_044.Text = StrConv(FC2_044.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_044.Text) = False Then
            FC2_044.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_044
            End If
        Else
            FC2_044.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC2_044.Text))
        End If
        FC2_046.Text = StrConv(FC2_046.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_046.Text) = False Then
            FC2_046.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_046
            End If
        Else
            FC2_046.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC2_046.Text))
        End If
        ' The x0 text boxes sit between the numeric blocks but never set BlnFlg or objFocasTxt, so
        ' the cursor is never sent to them.
        FC2_050.Text = cm.StrCut(FC2_050.Text, FC2_050.MaxLength)
        FC2_051.Text = StrConv(FC2_051.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_051.Text) = False Then
            FC2_051.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_051
            End If
        Else
            ' A mixed entry such as "1,234.56" in this whole-number field passes and shows as
            ' "1,235".
            FC2_051.Text = String.Format("{0:###,###,##0}", Decimal.Parse(FC2_051.Text))
        End If
        FC2_052.Text = StrConv(FC2_052.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_052.Text) = False Then
            FC2_052.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_052
            End If
        Else
            FC2_052.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(FC2_052.Text))
        End If
        FC2_053.Text = StrConv(FC2_053.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_053.Text) = False Then
            FC2_053.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_053
            End If
        Else
            ' Very small values round to zero, so "0.04" passes and shows as "0.0".
            FC2_053.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC2_053.Text))
        End If
        FC2_059.Text = StrConv(FC2_059.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_059.Text) = False Then
            FC2_059.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_059
            End If
        Else
            FC2_059.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC2_059.Text))
        End If
        FC2_058.Text = StrConv(FC2_058.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_058.Text) = False Then
            FC2_058.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_058
            End If
        Else
            FC2_058.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC2_058.Text))
        End If
        FC2_054.Text = StrConv(FC2_054.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_054.Text) = False Then
            FC2_054.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_054
            End If
        Else
            FC2_054.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC2_054.Text))
        End If
        FC2_056.Text = StrConv(FC2_056.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_056.Text) = False Then
            FC2_056.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_056
            End If
        Else
            FC2_056.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC2_056.Text))
        End If
        FC2_060.Text = cm.StrCut(FC2_060.Text, FC2_060.MaxLength)
        FC2_061.Text = StrConv(FC2_061.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_061.Text) = False Then
            FC2_061.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_061
            End If
        Else
            ' Parsing and output follow one culture. With a culture whose decimal separator is a
            ' comma, "1,5" is read as 1.5 and is written back with that culture's symbols.
            FC2_061.Text = String.Format("{0:###,###,##0}", Decimal.Parse(FC2_061.Text))
        End If
        FC2_062.Text = StrConv(FC2_062.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_062.Text) = False Then
            FC2_062.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_062
            End If
        Else
            FC2_062.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(FC2_062.Text))
        End If
        FC2_063.Text = StrConv(FC2_063.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_063.Text) = False Then
            FC2_063.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_063
            End If
        Else
            ' Only one decimal survives however many are typed, so "0.123456789" passes and shows
            ' as "0.1".
            FC2_063.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC2_063.Text))
        End If
        FC2_069.Text = StrConv(FC2_069.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_069.Text) = False Then
            FC2_069.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_069
            End If
        Else
            FC2_069.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC2_069.Text))
        End If
        FC2_068.Text = StrConv(FC2_068.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_068.Text) = False Then
            FC2_068.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_068
            End If
        Else
            FC2_068.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC2_068.Text))
        End If
        FC2_064.Text = StrConv(FC2_064.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_064.Text) = False Then
            FC2_064.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_064
            End If
        Else
            FC2_064.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC2_064.Text))
        End If
        FC2_066.Text = StrConv(FC2_066.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_066.Text) = False Then
            FC2_066.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_066
            End If
        Else
            FC2_066.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC2_066.Text))
        End If
        ' Each text box passes its own MaxLength, so the same call gets a different limit for each
        ' box.
        FC2_070.Text = cm.StrCut(FC2_070.Text, FC2_070.MaxLength)
        FC2_071.Text = StrConv(FC2_071.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_071.Text) = False Then
            FC2_071.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_071
            End If
        Else
            ' A passing field is written twice, first as narrowed text and then formatted. Only
            ' the formatted text is left in the box when the page renders.
            FC2_071.Text = String.Format("{0:###,###,##0}", Decimal.Parse(FC2_071.Text))
        End If
        FC2_072.Text = StrConv(FC2_072.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_072.Text) = False Then
            FC2_072.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_072
            End If
        Else
            FC2_072.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(FC2_072.Text))
        End If
        FC2_073.Text = StrConv(FC2_073.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_073.Text) = False Then
            FC2_073.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_073
            End If
        Else
            FC2_073.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC2_073.Text))
        End If
        FC2_079.Text = StrConv(FC2_079.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_079.Text) = False Then
            FC2_079.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_079
            End If
        Else
            FC2_079.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC2_079.Text))
        End If
        FC2_078.Text = StrConv(FC2_078.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_078.Text) = False Then
            FC2_078.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_078
            End If
        Else
            FC2_078.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC2_078.Text))
        End If
        FC2_074.Text = StrConv(FC2_074.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_074.Text) = False Then
            FC2_074.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_074
            End If
        Else
            FC2_074.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC2_074.Text))
        End If
        FC2_076.Text = StrConv(FC2_076.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_076.Text) = False Then
            FC2_076.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_076
            End If
        Else
            FC2_076.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC2_076.Text))
        End If
        FC2_080.Text = cm.StrCut(FC2_080.Text, FC2_080.MaxLength)
        ' Within each block the order of steps matters. Narrowing must come before the test, or
        ' full-width digits fail. The test must come before Decimal.Parse, which would throw on
        ' text the test rejects.
        FC2_081.Text = StrConv(FC2_081.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_081.Text) = False Then
            FC2_081.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_081
            End If
        Else
            FC2_081.Text = String.Format("{0:###,###,##0}", Decimal.Parse(FC2_081.Text))
        End If
        ' Zero typed in any form, such as "0", "000" or "0.00", passes and shows as "0" in this
        ' whole-number field.
        FC2_082.Text = StrConv(FC2_082.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_082.Text) = False Then
            FC2_082.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_082
            End If
        Else
            FC2_082.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(FC2_082.Text))
        End If
        FC2_083.Text = StrConv(FC2_083.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_083.Text) = False Then
            FC2_083.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_083
            End If
        Else
            FC2_083.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC2_083.Text))
        End If
        ' A sign or a decimal point on its own, such as "-" or ".", has no digits, so it fails the
        ' test and is zeroed like letters.
        FC2_089.Text = StrConv(FC2_089.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_089.Text) = False Then
            FC2_089.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_089
            End If
        Else
            FC2_089.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC2_089.Text))
        End If
        FC2_088.Text = StrConv(FC2_088.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_088.Text) = False Then
            FC2_088.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_088
            End If
        Else
            FC2_088.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC2_088.Text))
        End If
        FC2_084.Text = StrConv(FC2_084.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_084.Text) = False Then
            FC2_084.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_084
            End If
        Else
            FC2_084.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC2_084.Text))
        End If
        FC2_086.Text = StrConv(FC2_086.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_086.Text) = False Then
            FC2_086.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_086
            End If
        Else
            FC2_086.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC2_086.Text))
        End If
        FC2_090.Text = cm.StrCut(FC2_090.Text, FC2_090.MaxLength)
        FC2_091.Text = StrConv(FC2_091.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_091.Text) = False Then
            FC2_091.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_091
            End If
        Else
            FC2_091.Text = String.Format("{0:###,###,##0}", Decimal.Parse(FC2_091.Text))
        End If
        FC2_092.Text = StrConv(FC2_092.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_092.Text) = False Then
            FC2_092.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_092
            End If
        Else
            FC2_092.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(FC2_092.Text))
        End If
        FC2_093.Text = StrConv(FC2_093.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_093.Text) = False Then
            FC2_093.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_093
            End If
        Else
            FC2_093.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC2_093.Text))
        End If
        FC2_099.Text = StrConv(FC2_099.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_099.Text) = False Then
            FC2_099.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_099
            End If
        Else
            FC2_099.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC2_099.Text))
        End If
        FC2_098.Text = StrConv(FC2_098.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_098.Text) = False Then
            FC2_098.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_098
            End If
        Else
            FC2_098.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC2_098.Text))
        End If
        FC2_094.Text = StrConv(FC2_094.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_094.Text) = False Then
            FC2_094.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_094
            End If
        Else
            FC2_094.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC2_094.Text))
        End If
        FC2_096.Text = StrConv(FC2_096.Text, VbStrConv.Narrow, 0)
        If IsNumeric(FC2_096.Text) = False Then
            FC2_096.Text = 0
            If BlnFlg = False Then
                BlnFlg = True
                objFocasTxt = FC2_096
            End If
        Else
            ' This is the last numeric field, and it comes right before the final test. Unlike the
            ' earlier blocks, no text box follows it.
            FC2_096.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(FC2_096.Text))
        End If
        ' BlnFlg is True only when objFocasTxt was set in the same step, so Focus always has a box
        ' to work on. Focus only asks the page to place the cursor there when the response is
        ' rendered.
        If BlnFlg = True Then
            ' The message is shown once, however many fields failed, and its text names no field.
            ' Only the cursor points the user to the first failing box.
            JMsgBox("データチェック", "入力内容を確認して下さい。")
            objFocasTxt.Focus()
            ' When False is returned, the boxes already hold the zeroed and reformatted text,
            ' because nothing is undone.
            Gamen_Check = False
            ' Exit Function returns the False just assigned and skips the True assignment below.
            ' Without it, control would fall through and report success despite the errors.
            Exit Function
        End If

        ' Reached only when every numeric field passed. The text fields never affect the result.
        Gamen_Check = True
    End Function


End Class
End Namespace
