' Normalizes and validates the numeric entries on a page form, rewriting each text box in place.
' Gamen_Check walks the boxes in a fixed order. For each one it narrows full-width characters and
' tests the result with the local IsNumeric. A number is then reformatted with group separators,
' while anything else is replaced with 0 and the box is remembered if it is the first failure.
' Name boxes between the numeric groups are only shortened to their MaxLength through cm.StrCut.
' After the pass, any failure shows one message and focuses the first failing box, and the Boolean
' result tells the caller whether every numeric box parsed.
Imports System.Data.OleDb
Imports System.Web
Imports System.Web.Optimization
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace KLTAN13
Partial Public Class C_01画面2
    Inherits System.Web.UI.Page

    ' Used by Gamen_Check in place of the runtime IsNumeric. It accepts exactly the text that
    ' Decimal.Parse reads with the current culture, so every field that passes can be formatted.
    Private Shared Function IsNumeric(ByVal value As String) As Boolean
        ' TryParse with no style argument uses NumberStyles.Number and the current culture. Signs,
        ' one decimal point, group separators and surrounding spaces are allowed, while empty
        ' text, currency symbols and exponents fail: "1,234.5" passes, but "" and "1e3" do not.
        Dim d As Decimal
        ' The parsed value in d is discarded, so each caller parses the same text a second time to
        ' get the number.
        Return Decimal.TryParse(value, d)
    End Function

    ''' <summary>
    ''' Returns True only when every checked numeric box parsed. The pass continues after a failure,
    ''' so every box is normalized on each call, and the boxes keep their rewritten values and zeros
    ''' even when False is returned.
    ''' </summary>
    Private Function Gamen_Check() As Boolean
        ' Turns True on the first failure and is never reset during the pass, so it records
        ' whether any box failed.
        Dim bErFlg As Boolean = False
        ' Holds only the first failing box; it stays Nothing when every box passes, and the final
        ' branch reads it only when bErFlg is True.
        Dim bErTextBox As Web.UI.WebControls.TextBox = Nothing
        '入力項目の半角変換
        CC_011.Text = StrConv(CC_011.Text, vbNarrow) '項目名：棚位置
        '型数字のチェック
        If Not IsNumeric(CC_011.Text) Then
            ' Invalid text, including an empty box, is overwritten with the Integer 0, which VB
            ' converts to the string "0"; unlike a formatted valid entry it gets no decimal place.
            CC_011.Text = 0
            ' In a single-line If, every colon-separated statement after Then belongs to the Then
            ' part, so the flag and the box are set together only on the first failure and later
            ' failures cannot replace the box to be focused.
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_011
        Else
            ' The integer pattern rounds away any fraction and groups by thousands, so 1234.6
            ' becomes "1,235" and " 42 " becomes "42". The grouped text parses again on the next
            ' call and formats to the same string, so repeated checks keep the value stable.
            CC_011.Text = String.Format("{0:###,###,##0}", Decimal.Parse(CC_011.Text))
        End If
        '入力項目の半角変換
        CC_012.Text = StrConv(CC_012.Text, vbNarrow) '項目名：Y座標
        '型数字のチェック
        If Not IsNumeric(CC_012.Text) Then
            ' Narrowing runs before the test, so full-width digits such as "１２３" reach TryParse as
            ' "123" and pass; text that still fails after narrowing is replaced here, so its
            ' narrowed form is not kept.
            CC_012.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_012
        Else
            ' This longer integer pattern prints the same as the shorter one, because extra #
            ' placeholders never cap the digit count and grouping follows the culture: 12345678901
            ' becomes "12,345,678,901" under either.
            CC_012.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(CC_012.Text))
        End If
        '入力項目の半角変換
        CC_013.Text = StrConv(CC_013.Text, vbNarrow)
        '型数字のチェック
        If Not IsNumeric(CC_013.Text) Then
            CC_013.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_013
        Else
            ' The one-decimal pattern rounds to a single fraction digit and always prints it, so
            ' 12345.67 becomes "12,345.7", 5 becomes "5.0" and 0.04 becomes "0.0".
            CC_013.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(CC_013.Text))
        End If
        '入力項目の半角変換
        CC_019.Text = StrConv(CC_019.Text, vbNarrow) '項目名：長さ(L01)
        '型数字のチェック
        If Not IsNumeric(CC_019.Text) Then
            CC_019.Text = 0
            ' Within a group the boxes are visited as x1, x2, x3, x9, x8 and then the
            ' lower-numbered ones, so the check order, not the number, decides which box gets
            ' focus: with bad text in both CC_016 and CC_019, CC_019 is checked first and is the
            ' one focused.
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_019
        Else
            CC_019.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(CC_019.Text))
        End If
        '入力項目の半角変換
        CC_018.Text = StrConv(CC_018.Text, vbNarrow) '項目名：幅(W01)
        '型数字のチェック
        If Not IsNumeric(CC_018.Text) Then
            CC_018.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_018
        Else
            CC_018.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(CC_018.Text))
        End If
        '入力項目の半角変換
        CC_016.Text = StrConv(CC_016.Text, vbNarrow) '項目名：高さ(H01)
        '型数字のチェック
        If Not IsNumeric(CC_016.Text) Then
            CC_016.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_016
        Else
            CC_016.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(CC_016.Text))
        End If
        'データをカット
        CC_020.Text = cm.StrCut(CC_020.Text, CC_020.MaxLength) '項目名：荷置場所名称名（棚符号(1)から切り出しの値）
        '入力項目の半角変換
        CC_021.Text = StrConv(CC_021.Text, vbNarrow) '項目名：棚位置
        '型数字のチェック
        If Not IsNumeric(CC_021.Text) Then
            ' The name box filled just before this group is only shortened to its MaxLength by
            ' cm.StrCut and never tested, so it can neither set bErFlg nor receive focus.
            CC_021.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_021
        Else
            ' Every group applies the same pattern at the same position: the x1 box uses the
            ' shorter integer pattern, the x2 box the longer integer pattern, and the remaining
            ' boxes the one-decimal pattern. A format change at one position has to be repeated in
            ' each group to keep them alike.
            CC_021.Text = String.Format("{0:###,###,##0}", Decimal.Parse(CC_021.Text))
        End If
        '入力項目の半角変換
        CC_022.Text = StrConv(CC_022.Text, vbNarrow) '項目名：Y座標
        '型数字のチェック
        If Not IsNumeric(CC_022.Text) Then
            CC_022.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_022
        Else
            CC_022.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(CC_022.Text))
        End If
        '入力項目の半角変換
        CC_023.Text = StrConv(CC_023.Text, vbNarrow)
        '型数字のチェック
        If Not IsNumeric(CC_023.Text) Then
            CC_023.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_023
        Else
            ' Decimal.Parse cannot throw on text that passed IsNumeric, because both read the same
            ' culture and the default Number style.
            CC_023.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(CC_023.Text))
        End If
        '入力項目の半角変換
        CC_029.Text = StrConv(CC_029.Text, vbNarrow) '項目名：長さ(L02)
        '型数字のチェック
        If Not IsNumeric(CC_029.Text) Then
            CC_029.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_029
        Else
            CC_029.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(CC_029.Text))
        End If
        '入力項目の半角変換
        CC_028.Text = StrConv(CC_028.Text, vbNarrow) '項目名：幅(W02)
        '型数字のチェック
        If Not IsNumeric(CC_028.Text) Then
            CC_028.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_028
        Else
            CC_028.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(CC_028.Text))
        End If
        '入力項目の半角変換
        CC_024.Text = StrConv(CC_024.Text, vbNarrow) '項目名：高さ(H02)
        '型数字のチェック
        If Not IsNumeric(CC_024.Text) Then
            CC_024.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_024
        Else
            CC_024.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(CC_024.Text))
        End If
        '入力項目の半角変換
        CC_026.Text = StrConv(CC_026.Text, vbNarrow)
        '型数字のチェック
        If Not IsNumeric(CC_026.Text) Then
            CC_026.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_026
        Else
            CC_026.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(CC_026.Text))
        End If
        'データをカット
        CC_030.Text = cm.StrCut(CC_030.Text, CC_030.MaxLength) '項目名：荷置場所名称名（棚符号(2)から切り出しの値）
        '入力項目の半角変換
        CC_031.Text = StrConv(CC_031.Text, vbNarrow) '項目名：棚位置
        '型数字のチェック
        If Not IsNumeric(CC_031.Text) Then
            CC_031.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_031
        Else
            ' Formatting also follows the current culture, so where the group separator is a
            ' period and the decimal separator a comma, 1234.5 is shown as "1.234,5", and that
            ' text parses back under the same culture.
            CC_031.Text = String.Format("{0:###,###,##0}", Decimal.Parse(CC_031.Text))
        End If
        '入力項目の半角変換
        CC_032.Text = StrConv(CC_032.Text, vbNarrow) '項目名：Y座標
        '型数字のチェック
        If Not IsNumeric(CC_032.Text) Then
            CC_032.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_032
        Else
            CC_032.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(CC_032.Text))
        End If
        '入力項目の半角変換
        CC_033.Text = StrConv(CC_033.Text, vbNarrow)
        '型数字のチェック
        If Not IsNumeric(CC_033.Text) Then
            CC_033.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_033
        Else
            CC_033.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(CC_033.Text))
        End If
        '入力項目の半角変換
        CC_039.Text = StrConv(CC_039.Text, vbNarrow) '項目名：長さ(L03)
        '型数字のチェック
        If Not IsNumeric(CC_039.Text) Then
            CC_039.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_039
        Else
            CC_039.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(CC_039.Text))
        End If
        '入力項目の半角変換
        CC_038.Text = StrConv(CC_038.Text, vbNarrow) '項目名：幅(W03)
        '型数字のチェック
        If Not IsNumeric(CC_038.Text) Then
            CC_038.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_038
        Else
            CC_038.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(CC_038.Text))
        End If
        '入力項目の半角変換
        CC_034.Text = StrConv(CC_034.Text, vbNarrow) '項目名：高さ(H03)
        '型数字のチェック
        If Not IsNumeric(CC_034.Text) Then
            CC_034.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_034
        Else
            CC_034.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(CC_034.Text))
        End If
        '入力項目の半角変換
        CC_036.Text = StrConv(CC_036.Text, vbNarrow)
        '型数字のチェック
        If Not IsNumeric(CC_036.Text) Then
            CC_036.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_036
        Else
            CC_036.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(CC_036.Text))
        End If
        'データをカット
        CC_040.Text = cm.StrCut(CC_040.Text, CC_040.MaxLength) '項目名：荷置場所名称名（棚符号(3)から切り出しの値）
        '入力項目の半角変換
        CC_041.Text = StrConv(CC_041.Text, vbNarrow) '項目名：棚位置
        '型数字のチェック
        If Not IsNumeric(CC_041.Text) Then
            CC_041.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_041
        Else
            CC_041.Text = String.Format("{0:###,###,##0}", Decimal.Parse(CC_041.Text))
        End If
        '入力項目の半角変換
        CC_042.Text = StrConv(CC_042.Text, vbNarrow) '項目名：Y座標
        '型数字のチェック
        If Not IsNumeric(CC_042.Text) Then
            CC_042.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_042
        Else
            CC_042.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(CC_042.Text))
        End If
        '入力項目の半角変換
        CC_043.Text = StrConv(CC_043.Text, vbNarrow)
        '型数字のチェック
        If Not IsNumeric(CC_043.Text) Then
            CC_043.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_043
        Else
            CC_043.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(CC_043.Text))
        End If
        '入力項目の半角変換
        CC_049.Text = StrConv(CC_049.Text, vbNarrow) '項目名：長さ(L04)
        '型数字のチェック
        If Not IsNumeric(CC_049.Text) Then
            CC_049.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_049
        Else
            CC_049.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(CC_049.Text))
        End If
        '入力項目の半角変換
        CC_048.Text = StrConv(CC_048.Text, vbNarrow) '項目名：幅(W04)
        '型数字のチェック
        If Not IsNumeric(CC_048.Text) Then
            CC_048.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_048
        Else
            CC_048.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(CC_048.Text))
        End If
        '入力項目の半角変換
        CC_044.Text = StrConv(CC_044.Text, vbNarrow) '項目名：高さ(H04)
        '型数字のチェック
        If Not IsNumeric(CC_044.Text) Then
            CC_044.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_044
        Else
            CC_044.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(CC_044.Text))
        End If
        '入力項目の半角変換
        CC_046.Text = StrConv(CC_046.Text, vbNarrow)
        '型数字のチェック
        If Not IsNumeric(CC_046.Text) Then
            CC_046.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_046
        Else
            CC_046.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(CC_046.Text))
        End If
        'データをカット
        CC_050.Text = cm.StrCut(CC_050.Text, CC_050.MaxLength) '項目名：荷置場所名称名（棚符号(4)から切り出しの値）
        '入力項目の半角変換
        CC_051.Text = StrConv(CC_051.Text, vbNarrow) '項目名：棚位置
        '型数字のチェック
        If Not IsNumeric(CC_051.Text) Then
            CC_051.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_051
        Else
            ' Negative values pass, since NumberStyles.Number allows a leading or trailing sign,
            ' and they format with a leading minus: "-12.34" becomes "-12.3" and "12-" becomes
            ' "-12".
            CC_051.Text = String.Format("{0:###,###,##0}", Decimal.Parse(CC_051.Text))
        End If
        '入力項目の半角変換
        CC_052.Text = StrConv(CC_052.Text, vbNarrow) '項目名：Y座標
        '型数字のチェック
        If Not IsNumeric(CC_052.Text) Then
            CC_052.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_052
        Else
            CC_052.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(CC_052.Text))
        End If
        '入力項目の半角変換
        CC_053.Text = StrConv(CC_053.Text, vbNarrow)
        '型数字のチェック
        If Not IsNumeric(CC_053.Text) Then
            CC_053.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_053
        Else
            CC_053.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(CC_053.Text))
        End If
        '入力項目の半角変換
        CC_059.Text = StrConv(CC_059.Text, vbNarrow) '項目名：長さ(L05)
        '型数字のチェック
        If Not IsNumeric(CC_059.Text) Then
            CC_059.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_059
        Else
            CC_059.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(CC_059.Text))
        End If
        '入力項目の半角変換
        CC_058.Text = StrConv(CC_058.Text, vbNarrow) '項目名：幅(W05)
        '型数字のチェック
        If Not IsNumeric(CC_058.Text) Then
            CC_058.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_058
        Else
            CC_058.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(CC_058.Text))
        End If
        '入力項目の半角変換
        CC_054.Text = StrConv(CC_054.Text, vbNarrow) '項目名：高さ(H05)
        '型数字のチェック
        If Not IsNumeric(CC_054.Text) Then
            CC_054.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_054
        Else
            CC_054.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(CC_054.Text))
        End If
        '入力項目の半角変換
        CC_056.Text = StrConv(CC_056.Text, vbNarrow)
        '型数字のチェック
        If Not IsNumeric(CC_056.Text) Then
            CC_056.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_056
        Else
            CC_056.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(CC_056.Text))
        End If
        'データをカット
        CC_060.Text = cm.StrCut(CC_060.Text, CC_060.MaxLength) '項目名：荷置場所名称名（棚符号(5)から切り出しの値）
        '入力項目の半角変換
        CC_061.Text = StrConv(CC_061.Text, vbNarrow) '項目名：棚位置
        '型数字のチェック
        If Not IsNumeric(CC_061.Text) Then
            CC_061.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_061
        Else
            ' A digit string beyond Decimal.MaxValue makes TryParse return False instead of
            ' overflowing, so it is zeroed like any other invalid entry.
            CC_061.Text = String.Format("{0:###,###,##0}", Decimal.Parse(CC_061.Text))
        End If
        '入力項目の半角変換
        CC_062.Text = StrConv(CC_062.Text, vbNarrow) '項目名：Y座標
        '型数字のチェック
        If Not IsNumeric(CC_062.Text) Then
            CC_062.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_062
        Else
            CC_062.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(CC_062.Text))
        End If
        '入力項目の半角変換
        CC_063.Text = StrConv(CC_063.Text, vbNarrow)
        '型数字のチェック
        If Not IsNumeric(CC_063.Text) Then
            CC_063.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_063
        Else
            CC_063.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(CC_063.Text))
        End If
        '入力項目の半角変換
        CC_069.Text = StrConv(CC_069.Text, vbNarrow) '項目名：長さ(L06)
        '型数字のチェック
        If Not IsNumeric(CC_069.Text) Then
            CC_069.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_069
        Else
            CC_069.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(CC_069.Text))
        End If
        '入力項目の半角変換
        CC_068.Text = StrConv(CC_068.Text, vbNarrow) '項目名：幅(W06)
        '型数字のチェック
        If Not IsNumeric(CC_068.Text) Then
            CC_068.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_068
        Else
            CC_068.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(CC_068.Text))
        End If
        '入力項目の半角変換
        CC_064.Text = StrConv(CC_064.Text, vbNarrow) '項目名：高さ(H06)
        '型数字のチェック
        If Not IsNumeric(CC_064.Text) Then
            CC_064.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_064
        Else
            CC_064.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(CC_064.Text))
        End If
        '入力項目の半角変換
        CC_066.Text = StrConv(CC_066.Text, vbNarrow)
        '型数字のチェック
        If Not IsNumeric(CC_066.Text) Then
            CC_066.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_066
        Else
            CC_066.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(CC_066.Text))
        End If
        'データをカット
        CC_070.Text = cm.StrCut(CC_070.Text, CC_070.MaxLength) '項目名：荷置場所名称名（棚符号(6)から切り出しの値）
        '入力項目の半角変換
        CC_071.Text = StrConv(CC_071.Text, vbNarrow) '項目名：棚位置
        '型数字のチェック
        If Not IsNumeric(CC_071.Text) Then
            CC_071.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_071
        Else
            CC_071.Text = String.Format("{0:###,###,##0}", Decimal.Parse(CC_071.Text))
        End If
        '入力項目の半角変換
        CC_072.Text = StrConv(CC_072.Text, vbNarrow) '項目名：Y座標
        '型数字のチェック
        If Not IsNumeric(CC_072.Text) Then
            CC_072.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_072
        Else
            CC_072.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(CC_072.Text))
        End If
        '入力項目の半角変換
        CC_073.Text = StrConv(CC_073.Text, vbNarrow)
        '型数字のチェック
        If Not IsNumeric(CC_073.Text) Then
            CC_073.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_073
        Else
            CC_073.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(CC_073.Text))
        End If
        '入力項目の半角変換
        CC_079.Text = StrConv(CC_079.Text, vbNarrow) '項目名：長さ(L07)
        '型数字のチェック
        If Not IsNumeric(CC_079.Text) Then
            ' A zero written here passes on the next call and is then shown as "0.0", so a failure
            ' makes only the current call return False and the box does not flag again on a later
            ' submit.
            CC_079.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_079
        Else
            CC_079.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(CC_079.Text))
        End If
        '入力項目の半角変換
        CC_078.Text = StrConv(CC_078.Text, vbNarrow) '項目名：幅(W07)
        '型数字のチェック
        If Not IsNumeric(CC_078.Text) Then
            CC_078.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_078
        Else
            CC_078.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(CC_078.Text))
        End If
        '入力項目の半角変換
        CC_074.Text = StrConv(CC_074.Text, vbNarrow) '項目名：高さ(H07)
        '型数字のチェック
        If Not IsNumeric(CC_074.Text) Then
            CC_074.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_074
        Else
            CC_074.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(CC_074.Text))
        End If
        '入力項目の半角変換
        CC_076.Text = StrConv(CC_076.Text, vbNarrow)
        '型数字のチェック
        If Not IsNumeric(CC_076.Text) Then
            CC_076.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_076
        Else
            CC_076.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(CC_076.Text))
        End If
        'データをカット
        CC_080.Text = cm.StrCut(CC_080.Text, CC_080.MaxLength) '項目名：荷置場所名称名（棚符号(7)から切り出しの値）
        '入力項目の半角変換
        CC_081.Text = StrConv(CC_081.Text, vbNarrow) '項目名：棚位置
        '型数字のチェック
        If Not IsNumeric(CC_081.Text) Then
            CC_081.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_081
        Else
            CC_081.Text = String.Format("{0:###,###,##0}", Decimal.Parse(CC_081.Text))
        End If
        '入力項目の半角変換
        CC_082.Text = StrConv(CC_082.Text, vbNarrow) '項目名：Y座標
        '型数字のチェック
        If Not IsNumeric(CC_082.Text) Then
            CC_082.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_082
        Else
            ' No range is enforced on any box: zero, negative and very large values all pass as
            ' long as they parse.
            CC_082.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(CC_082.Text))
        End If
        '入力項目の半角変換
        CC_083.Text = StrConv(CC_083.Text, vbNarrow)
        '型数字のチェック
        If Not IsNumeric(CC_083.Text) Then
            CC_083.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_083
        Else
            CC_083.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(CC_083.Text))
        End If
        '入力項目の半角変換
        CC_089.Text = StrConv(CC_089.Text, vbNarrow) '項目名：長さ(L08)
        '型数字のチェック
        If Not IsNumeric(CC_089.Text) Then
            CC_089.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_089
        Else
            CC_089.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(CC_089.Text))
        End If
        '入力項目の半角変換
        CC_088.Text = StrConv(CC_088.Text, vbNarrow) '項目名：幅(W08)
        '型数字のチェック
        If Not IsNumeric(CC_088.Text) Then
            CC_088.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_088
        Else
            CC_088.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(CC_088.Text))
        End If
        '入力項目の半角変換
        CC_084.Text = StrConv(CC_084.Text, vbNarrow) '項目名：高さ(H08)
        '型数字のチェック
        If Not IsNumeric(CC_084.Text) Then
            CC_084.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_084
        Else
            CC_084.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(CC_084.Text))
        End If
        '入力項目の半角変換
        CC_086.Text = StrConv(CC_086.Text, vbNarrow)
        '型数字のチェック
        If Not IsNumeric(CC_086.Text) Then
            CC_086.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_086
        Else
            CC_086.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(CC_086.Text))
        End If
        'データをカット
        CC_090.Text = cm.StrCut(CC_090.Text, CC_090.MaxLength) '項目名：荷置場所名称名（棚符号(8)から切り出しの値）
        '入力項目の半角変換
        CC_091.Text = StrConv(CC_091.Text, vbNarrow) '項目名：棚位置
        '型数字のチェック
        If Not IsNumeric(CC_091.Text) Then
            CC_091.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_091
        Else
            CC_091.Text = String.Format("{0:###,###,##0}", Decimal.Parse(CC_091.Text))
        End If
        '入力項目の半角変換
        CC_092.Text = StrConv(CC_092.Text, vbNarrow) '項目名：Y座標
        '型数字のチェック
        If Not IsNumeric(CC_092.Text) Then
            CC_092.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_092
        Else
            CC_092.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(CC_092.Text))
        End If
        '入力項目の半角変換
        CC_093.Text = StrConv(CC_093.Text, vbNarrow)
        '型数字のチェック
        If Not IsNumeric(CC_093.Text) Then
            CC_093.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_093
        Else
            CC_093.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(CC_093.Text))
        End If
        '入力項目の半角変換
        CC_099.Text = StrConv(CC_099.Text, vbNarrow) '項目名：長さ(L09)
        '型数字のチェック
        If Not IsNumeric(CC_099.Text) Then
            CC_099.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_099
        Else
            CC_099.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(CC_099.Text))
        End If
        '入力項目の半角変換
        CC_098.Text = StrConv(CC_098.Text, vbNarrow) '項目名：幅(W09)
        '型数字のチェック
        If Not IsNumeric(CC_098.Text) Then
            CC_098.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_098
        Else
            CC_098.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(CC_098.Text))
        End If
        '入力項目の半角変換
        CC_094.Text = StrConv(CC_094.Text, vbNarrow) '項目名：高さ(H09)
        '型数字のチェック
        If Not IsNumeric(CC_094.Text) Then
            CC_094.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_094
        Else
            CC_094.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(CC_094.Text))
        End If
        '入力項目の半角変換
        CC_096.Text = StrConv(CC_096.Text, vbNarrow)
        '型数字のチェック
        If Not IsNumeric(CC_096.Text) Then
            CC_096.Text = 0
            If Not bErFlg Then bErFlg = True : bErTextBox = CC_096
        Else
            ' No name box follows the CC_09x group, so the pass ends with this numeric box.
            CC_096.Text = String.Format("{0:#,###,###,##0.0}", Decimal.Parse(CC_096.Text))
        End If

        ' The result is decided only after every box has been visited, so the whole form is
        ' normalized and the user gets a single message however many boxes failed.
        If bErFlg Then
            ' JMsgBox receives a title and a message, and then Focus marks the first failing box
            ' for focus when the page renders. bErTextBox cannot be Nothing here because it is
            ' always assigned together with bErFlg.
            JMsgBox("データチェック", "入力内容を確認して下さい。") : bErTextBox.Focus() : Return False
        Else
            ' Reached only when no box failed, so every numeric box now holds formatted text that
            ' Decimal.Parse reads under the current culture.
            Return True
        End If
    End Function

End Class
End Namespace
