Imports System.Data.SqlClient
Imports System.Math
Imports System.Web.UI.WebControls

Namespace KLTAN13
Partial Public Class 別V画面年21
    Inherits System.Web.UI.Page

    ' Used by Gamen_Check in place of the runtime IsNumeric. It accepts exactly the text that
    ' Decimal.Parse reads with the current culture, so every field that passes can be formatted.
    Private Shared Function IsNumeric(ByVal value As String) As Boolean
        ' Checks and normalises every amount box on the page, then recomputes the six column
        ' totals. Gamen_Check narrows each box's text with StrConv and tests it with the IsNumeric
        ' defined here. An invalid box is rewritten as 0 and the first failure is remembered; a
        ' valid one is reformatted with digit grouping. The three V_90x text boxes only go through
        ' cm.StrCut. Once every summed box holds parseable text, the totals V_91A to V_96A are
        ' rebuilt by parsing and adding each column. If any box failed, a single message is shown
        ' and the first bad box gets focus. The method then returns whether all the boxes passed.
        Dim d As Decimal
        ' Decimal.TryParse with no style argument uses NumberStyles.Number and the current
        ' culture. It allows surrounding spaces, a leading or trailing sign, group separators and
        ' one decimal point. It rejects currency symbols, parentheses and exponents. Nothing,
        ' empty text, and a lone "." or "-" all give False.
        Return Decimal.TryParse(value, d)
    End Function

    ''' <summary>
    ''' 画面入力チェック
    ''' </summary>
    Private Function Gamen_Check() As Boolean
        '-------------------------------------------------
        '【機能】画面入力チェック
        '【引数】なし
        '【戻値】エラーの場合、False
        '-------------------------------------------------
        Dim er As Boolean = False
        ' Holds the first invalid field in the order the blocks below run, so moving a block
        ' changes which field gets focus.
        Dim focus1 As TextBox = Nothing

        ' Full-width digits, commas and signs typed in Japanese input mode become half-width here
        ' so that IsNumeric and Decimal.Parse can read them.
        V_1.Text = StrConv(V_1.Text, vbNarrow)
        ' A blank field fails this test as well, so an empty amount is reset to 0 and counted as
        ' an input error.
        If IsNumeric(V_1.Text) = False Then
            ' The field is set to "0" so that the totals further down can parse every field
            ' without a separate check for invalid text.
            V_1.Text = 0
            ' Only the first invalid field is recorded for focus. Later invalid fields are still
            ' reset to 0 but do not move the focus.
            If er = False Then
                er = True
                focus1 = V_1
            End If
        Else
            ' Formats with grouping and no decimals, for example 1234567 becomes "1,234,567" and 0
            ' becomes "0". The commas repeat past twelve digits, so 1234567890123 becomes
            ' "1,234,567,890,123". The formatted text parses back to the same value, so running
            ' this check again on a posted-back page leaves the field unchanged.
            V_1.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_1.Text))
        End If

        ' V_1, V_3, V_4, V_5, V_111 and V_6 form one row, and each column feeds a different total:
        ' V_91A, V_92A, V_93A, V_94A, V_95A and V_96A in that order. The rows that follow keep the
        ' same column order.
        V_3.Text = StrConv(V_3.Text, vbNarrow)
        ' For example, １２３ typed in full-width form reaches this test as 123 after StrConv. It
        ' passes and is shown as "123". Text that still holds letters after narrowing fails and
        ' becomes 0.
        If IsNumeric(V_3.Text) = False Then
            V_3.Text = 0
            If er = False Then
                er = True
                focus1 = V_3
            End If
        Else
            ' The format has no decimal places, so any fraction is rounded away in the shown text:
            ' 1.4 becomes "1" and 1.6 becomes "2". The totals below parse these rounded texts, not
            ' what was typed.
            V_3.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_3.Text))
        End If

        V_4.Text = StrConv(V_4.Text, vbNarrow)
        ' A trailing sign is accepted, so 100- passes and is shown as "-100". Negatives keep the
        ' minus sign in front of the grouped digits, so -1234567 becomes "-1,234,567".
        If IsNumeric(V_4.Text) = False Then
            V_4.Text = 0
            If er = False Then
                er = True
                focus1 = V_4
            End If
        Else
            ' The text (100) fails because the default style does not allow parentheses. An
            ' accounting-style negative is therefore reset to 0 and flagged, not read as -100.
            V_4.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_4.Text))
        End If

        V_5.Text = StrConv(V_5.Text, vbNarrow)
        ' Leading and trailing spaces pass the test and disappear in the formatted result, so "
        ' 500 " is shown as "500".
        If IsNumeric(V_5.Text) = False Then
            V_5.Text = 0
            If er = False Then
                er = True
                focus1 = V_5
            End If
        Else
            ' The position of group separators is not checked, so a mistyped 12,34 is read as 1234
            ' and comes back as "1,234".
            V_5.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_5.Text))
        End If


        ' The fifth column (V_111, V_113, V_115, V_117, V_119, V_118A, V_304, V_121, V_123, V_127)
        ' is totalled into V_95A.
        V_111.Text = StrConv(V_111.Text, vbNarrow)
        If IsNumeric(V_111.Text) = False Then
            ' Assigning the Integer 0 to a String property compiles only with Option Strict off.
            ' The value is converted to the text "0".
            V_111.Text = 0
            If er = False Then
                er = True
                focus1 = V_111
            End If
        Else
            ' The grouped format of zero is also "0". A box reset after failing and a box where 0
            ' was typed therefore hold the same text, and the totals treat them alike.
            V_111.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_111.Text))
        End If

        ' V_6 closes the first row and is added only into V_96A.
        V_6.Text = StrConv(V_6.Text, vbNarrow)
        If IsNumeric(V_6.Text) = False Then
            V_6.Text = 0
            If er = False Then
                er = True
                focus1 = V_6
            End If
        Else
            V_6.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_6.Text))
        End If

        ' Start of the second row, made up of V_12, V_14, V_15, V_16, V_113 and V_17.
        V_12.Text = StrConv(V_12.Text, vbNarrow)
        ' Checks run row by row in the order shown. If V_17 and V_12 are both invalid, V_12 is
        ' checked first and gets the focus.
        If IsNumeric(V_12.Text) = False Then
            V_12.Text = 0
            If er = False Then
                er = True
                focus1 = V_12
            End If
        Else
            V_12.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_12.Text))
        End If

        V_14.Text = StrConv(V_14.Text, vbNarrow)
        If IsNumeric(V_14.Text) = False Then
            V_14.Text = 0
            If er = False Then
                er = True
                focus1 = V_14
            End If
        Else
            V_14.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_14.Text))
        End If

        V_15.Text = StrConv(V_15.Text, vbNarrow)
        If IsNumeric(V_15.Text) = False Then
            V_15.Text = 0
            If er = False Then
                er = True
                focus1 = V_15
            End If
        Else
            V_15.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_15.Text))
        End If

        V_16.Text = StrConv(V_16.Text, vbNarrow)
        If IsNumeric(V_16.Text) = False Then
            V_16.Text = 0
            If er = False Then
                er = True
                focus1 = V_16
            End If
        Else
            V_16.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_16.Text))
        End If

        V_113.Text = StrConv(V_113.Text, vbNarrow)
        ' V_113 is the second row's fifth-column entry and goes only into V_95A.
        If IsNumeric(V_113.Text) = False Then
            V_113.Text = 0
            If er = False Then
                er = True
                focus1 = V_113
            End If
        Else
            V_113.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_113.Text))
        End If

        V_17.Text = StrConv(V_17.Text, vbNarrow)
        If IsNumeric(V_17.Text) = False Then
            V_17.Text = 0
            If er = False Then
                er = True
                focus1 = V_17
            End If
        Else
            V_17.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_17.Text))
        End If

        ' The third row is V_23, V_25, V_26, V_27, V_115 and V_28, feeding V_91A to V_96A in that
        ' order.
        V_23.Text = StrConv(V_23.Text, vbNarrow)
        If IsNumeric(V_23.Text) = False Then
            V_23.Text = 0
            If er = False Then
                er = True
                focus1 = V_23
            End If
        Else
            V_23.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_23.Text))
        End If

        V_25.Text = StrConv(V_25.Text, vbNarrow)
        If IsNumeric(V_25.Text) = False Then
            V_25.Text = 0
            If er = False Then
                er = True
                focus1 = V_25
            End If
        Else
            V_25.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_25.Text))
        End If

        V_26.Text = StrConv(V_26.Text, vbNarrow)
        If IsNumeric(V_26.Text) = False Then
            ' Valid boxes after a failure are still reformatted, so one call corrects every box at
            ' once rather than stopping at the first error.
            V_26.Text = 0
            If er = False Then
                er = True
                focus1 = V_26
            End If
        Else
            V_26.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_26.Text))
        End If

        V_27.Text = StrConv(V_27.Text, vbNarrow)
        If IsNumeric(V_27.Text) = False Then
            V_27.Text = 0
            If er = False Then
                er = True
                focus1 = V_27
            End If
        Else
            V_27.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_27.Text))
        End If

        V_115.Text = StrConv(V_115.Text, vbNarrow)
        If IsNumeric(V_115.Text) = False Then
            V_115.Text = 0
            If er = False Then
                er = True
                focus1 = V_115
            End If
        Else
            V_115.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_115.Text))
        End If

        V_28.Text = StrConv(V_28.Text, vbNarrow)
        If IsNumeric(V_28.Text) = False Then
            V_28.Text = 0
            If er = False Then
                er = True
                focus1 = V_28
            End If
        Else
            V_28.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_28.Text))
        End If

        ' The fourth row is V_34, V_36, V_37, V_38, V_117 and V_39.
        V_34.Text = StrConv(V_34.Text, vbNarrow)
        If IsNumeric(V_34.Text) = False Then
            V_34.Text = 0
            If er = False Then
                er = True
                focus1 = V_34
            End If
        Else
            V_34.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_34.Text))
        End If


        V_36.Text = StrConv(V_36.Text, vbNarrow)
        If IsNumeric(V_36.Text) = False Then
            V_36.Text = 0
            If er = False Then
                er = True
                focus1 = V_36
            End If
        Else
            V_36.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_36.Text))
        End If

        V_37.Text = StrConv(V_37.Text, vbNarrow)
        If IsNumeric(V_37.Text) = False Then
            V_37.Text = 0
            If er = False Then
                er = True
                focus1 = V_37
            End If
        Else
            V_37.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_37.Text))
        End If

        V_38.Text = StrConv(V_38.Text, vbNarrow)
        If IsNumeric(V_38.Text) = False Then
            V_38.Text = 0
            If er = False Then
                er = True
                focus1 = V_38
            End If
        Else
            V_38.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_38.Text))
        End If

        V_117.Text = StrConv(V_117.Text, vbNarrow)
        If IsNumeric(V_117.Text) = False Then
            V_117.Text = 0
            If er = False Then
                er = True
                focus1 = V_117
            End If
        Else
            V_117.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_117.Text))
        End If

        V_39.Text = StrConv(V_39.Text, vbNarrow)
        If IsNumeric(V_39.Text) = False Then
            V_39.Text = 0
            If er = False Then
                er = True
                focus1 = V_39
            End If
        Else
            V_39.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_39.Text))
        End If

        ' The fifth row is V_45, V_47, V_48, V_49, V_119 and V_50.
        V_45.Text = StrConv(V_45.Text, vbNarrow)
        If IsNumeric(V_45.Text) = False Then
            V_45.Text = 0
            If er = False Then
                er = True
                focus1 = V_45
            End If
        Else
            V_45.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_45.Text))
        End If

        V_47.Text = StrConv(V_47.Text, vbNarrow)
        If IsNumeric(V_47.Text) = False Then
            V_47.Text = 0
            If er = False Then
                er = True
                focus1 = V_47
            End If
        Else
            V_47.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_47.Text))
        End If

        V_48.Text = StrConv(V_48.Text, vbNarrow)
        If IsNumeric(V_48.Text) = False Then
            V_48.Text = 0
            If er = False Then
                er = True
                focus1 = V_48
            End If
        Else
            V_48.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_48.Text))
        End If

        V_49.Text = StrConv(V_49.Text, vbNarrow)
        If IsNumeric(V_49.Text) = False Then
            V_49.Text = 0
            If er = False Then
                er = True
                focus1 = V_49
            End If
        Else
            V_49.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_49.Text))
        End If

        V_119.Text = StrConv(V_119.Text, vbNarrow)
        If IsNumeric(V_119.Text) = False Then
            ' er is only ever set to True inside this method, so a later valid box never clears a
            ' True set by an earlier block.
            V_119.Text = 0
            If er = False Then
                er = True
                focus1 = V_119
            End If
        Else
            V_119.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_119.Text))
        End If

        V_50.Text = StrConv(V_50.Text, vbNarrow)
        If IsNumeric(V_50.Text) = False Then
            V_50.Text = 0
            If er = False Then
                er = True
                focus1 = V_50
            End If
        Else
            V_50.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_50.Text))
        End If

        ' The row V_61A to V_65A uses V_118A as its fifth-column field, which is checked between
        ' V_64A and V_65A.
        V_61A.Text = StrConv(V_61A.Text, vbNarrow)
        If IsNumeric(V_61A.Text) = False Then
            V_61A.Text = 0
            If er = False Then
                er = True
                focus1 = V_61A
            End If
        Else
            V_61A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_61A.Text))
        End If

        V_62A.Text = StrConv(V_62A.Text, vbNarrow)
        If IsNumeric(V_62A.Text) = False Then
            V_62A.Text = 0
            If er = False Then
                er = True
                focus1 = V_62A
            End If
        Else
            V_62A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_62A.Text))
        End If

        V_63A.Text = StrConv(V_63A.Text, vbNarrow)
        If IsNumeric(V_63A.Text) = False Then
            V_63A.Text = 0
            If er = False Then
                er = True
                focus1 = V_63A
            End If
        Else
            V_63A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_63A.Text))
        End If


        V_64A.Text = StrConv(V_64A.Text, vbNarrow)
        If IsNumeric(V_64A.Text) = False Then
            V_64A.Text = 0
            If er = False Then
                er = True
                focus1 = V_64A
            End If
        Else
            V_64A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_64A.Text))
        End If

        ' V_118A is checked before V_65A. If both fail and nothing earlier did, V_118A gets the
        ' focus.
        V_118A.Text = StrConv(V_118A.Text, vbNarrow)
        If IsNumeric(V_118A.Text) = False Then
            V_118A.Text = 0
            If er = False Then
                er = True
                focus1 = V_118A
            End If
        Else
            V_118A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_118A.Text))
        End If

        V_65A.Text = StrConv(V_65A.Text, vbNarrow)
        If IsNumeric(V_65A.Text) = False Then
            V_65A.Text = 0
            If er = False Then
                er = True
                focus1 = V_65A
            End If
        Else
            V_65A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_65A.Text))
        End If


        ' The row V_300 to V_305 keeps the column order: V_300 feeds V_91A and V_305 feeds V_96A.
        V_300.Text = StrConv(V_300.Text, vbNarrow)
        If IsNumeric(V_300.Text) = False Then
            V_300.Text = 0
            If er = False Then
                er = True
                focus1 = V_300
            End If
        Else
            V_300.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_300.Text))
        End If

        V_301.Text = StrConv(V_301.Text, vbNarrow)
        ' V_301 is this row's second-column entry and is added into V_92A.
        If IsNumeric(V_301.Text) = False Then
            V_301.Text = 0
            If er = False Then
                er = True
                focus1 = V_301
            End If
        Else
            V_301.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_301.Text))
        End If

        V_302.Text = StrConv(V_302.Text, vbNarrow)
        If IsNumeric(V_302.Text) = False Then
            V_302.Text = 0
            If er = False Then
                er = True
                focus1 = V_302
            End If
        Else
            V_302.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_302.Text))
        End If

        V_303.Text = StrConv(V_303.Text, vbNarrow)
        If IsNumeric(V_303.Text) = False Then
            V_303.Text = 0
            If er = False Then
                er = True
                focus1 = V_303
            End If
        Else
            V_303.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_303.Text))
        End If
        ' V_304 holds this row's fifth-column slot and is added into V_95A.
        V_304.Text = StrConv(V_304.Text, vbNarrow)
        If IsNumeric(V_304.Text) = False Then
            V_304.Text = 0
            If er = False Then
                er = True
                focus1 = V_304
            End If
        Else
            V_304.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_304.Text))
        End If
        V_305.Text = StrConv(V_305.Text, vbNarrow)
        If IsNumeric(V_305.Text) = False Then
            V_305.Text = 0
            If er = False Then
                er = True
                focus1 = V_305
            End If
        Else
            V_305.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_305.Text))
        End If

        ' V_56 starts the row V_56, V_58, V_59, V_60, V_121 and V_61. These are separate controls
        ' from V_56A to V_60A, which are checked later, although V_56 and V_56A both end up in
        ' V_91A.
        V_56.Text = StrConv(V_56.Text, vbNarrow)
        If IsNumeric(V_56.Text) = False Then
            V_56.Text = 0
            If er = False Then
                er = True
                focus1 = V_56
            End If
        Else
            V_56.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_56.Text))
        End If

        V_58.Text = StrConv(V_58.Text, vbNarrow)
        If IsNumeric(V_58.Text) = False Then
            V_58.Text = 0
            If er = False Then
                er = True
                focus1 = V_58
            End If
        Else
            V_58.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_58.Text))
        End If

        V_59.Text = StrConv(V_59.Text, vbNarrow)
        ' StrConv with vbNarrow also turns full-width letters and spaces into half-width ones.
        ' Letters still fail IsNumeric, so only digits, signs, commas, spaces and points can pass
        ' as numbers.
        If IsNumeric(V_59.Text) = False Then
            V_59.Text = 0
            If er = False Then
                er = True
                focus1 = V_59
            End If
        Else
            V_59.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_59.Text))
        End If


        V_60.Text = StrConv(V_60.Text, vbNarrow)
        If IsNumeric(V_60.Text) = False Then
            V_60.Text = 0
            If er = False Then
                er = True
                focus1 = V_60
            End If
        Else
            V_60.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_60.Text))
        End If

        V_121.Text = StrConv(V_121.Text, vbNarrow)
        If IsNumeric(V_121.Text) = False Then
            V_121.Text = 0
            If er = False Then
                er = True
                focus1 = V_121
            End If
        Else
            V_121.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_121.Text))
        End If

        V_61.Text = StrConv(V_61.Text, vbNarrow)
        If IsNumeric(V_61.Text) = False Then
            V_61.Text = 0
            If er = False Then
                er = True
                focus1 = V_61
            End If
        Else
            V_61.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_61.Text))
        End If

        ' The row V_67, V_69, V_70, V_71, V_123 and V_72 is the last six-box row before the two
        ' five-box rows.
        V_67.Text = StrConv(V_67.Text, vbNarrow)
        If IsNumeric(V_67.Text) = False Then
            V_67.Text = 0
            If er = False Then
                er = True
                focus1 = V_67
            End If
        Else
            V_67.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_67.Text))
        End If

        V_69.Text = StrConv(V_69.Text, vbNarrow)
        If IsNumeric(V_69.Text) = False Then
            V_69.Text = 0
            If er = False Then
                er = True
                focus1 = V_69
            End If
        Else
            V_69.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_69.Text))
        End If

        V_70.Text = StrConv(V_70.Text, vbNarrow)
        ' V_70 is the third-column entry of its row and goes into V_93A.
        If IsNumeric(V_70.Text) = False Then
            V_70.Text = 0
            If er = False Then
                er = True
                focus1 = V_70
            End If
        Else
            V_70.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_70.Text))
        End If

        V_71.Text = StrConv(V_71.Text, vbNarrow)
        If IsNumeric(V_71.Text) = False Then
            V_71.Text = 0
            If er = False Then
                er = True
                focus1 = V_71
            End If
        Else
            V_71.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_71.Text))
        End If
        V_123.Text = StrConv(V_123.Text, vbNarrow)
        If IsNumeric(V_123.Text) = False Then
            V_123.Text = 0
            If er = False Then
                er = True
                focus1 = V_123
            End If
        Else
            V_123.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_123.Text))
        End If

        V_72.Text = StrConv(V_72.Text, vbNarrow)
        If IsNumeric(V_72.Text) = False Then
            V_72.Text = 0
            If er = False Then
                er = True
                focus1 = V_72
            End If
        Else
            V_72.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_72.Text))
        End If

        ' The rows that start at V_51A and V_56A have only five fields and no fifth-column field,
        ' so they add nothing to V_95A. V_55A and V_60A feed V_96A.
        V_51A.Text = StrConv(V_51A.Text, vbNarrow)
        If IsNumeric(V_51A.Text) = False Then
            V_51A.Text = 0
            If er = False Then
                er = True
                focus1 = V_51A
            End If
        Else
            V_51A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_51A.Text))
        End If

        ' In this five-box row, V_51A, V_52A, V_53A and V_54A feed V_91A, V_92A, V_93A and V_94A.
        V_52A.Text = StrConv(V_52A.Text, vbNarrow)
        If IsNumeric(V_52A.Text) = False Then
            V_52A.Text = 0
            If er = False Then
                er = True
                focus1 = V_52A
            End If
        Else
            V_52A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_52A.Text))
        End If

        V_53A.Text = StrConv(V_53A.Text, vbNarrow)
        If IsNumeric(V_53A.Text) = False Then
            V_53A.Text = 0
            If er = False Then
                er = True
                focus1 = V_53A
            End If
        Else
            V_53A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_53A.Text))
        End If

        V_54A.Text = StrConv(V_54A.Text, vbNarrow)
        If IsNumeric(V_54A.Text) = False Then
            V_54A.Text = 0
            If er = False Then
                er = True
                focus1 = V_54A
            End If
        Else
            V_54A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_54A.Text))
        End If

        V_55A.Text = StrConv(V_55A.Text, vbNarrow)
        If IsNumeric(V_55A.Text) = False Then
            V_55A.Text = 0
            If er = False Then
                er = True
                focus1 = V_55A
            End If
        Else
            V_55A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_55A.Text))
        End If

        V_56A.Text = StrConv(V_56A.Text, vbNarrow)
        If IsNumeric(V_56A.Text) = False Then
            V_56A.Text = 0
            If er = False Then
                er = True
                focus1 = V_56A
            End If
        Else
            V_56A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_56A.Text))
        End If

        ' V_56A to V_59A likewise feed V_91A to V_94A, so V_57A ends up in V_92A alongside V_3 and
        ' V_14.
        V_57A.Text = StrConv(V_57A.Text, vbNarrow)
        If IsNumeric(V_57A.Text) = False Then
            V_57A.Text = 0
            If er = False Then
                er = True
                focus1 = V_57A
            End If
        Else
            V_57A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_57A.Text))
        End If

        V_58A.Text = StrConv(V_58A.Text, vbNarrow)
        If IsNumeric(V_58A.Text) = False Then
            V_58A.Text = 0
            If er = False Then
                er = True
                focus1 = V_58A
            End If
        Else
            V_58A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_58A.Text))
        End If

        V_59A.Text = StrConv(V_59A.Text, vbNarrow)
        ' A number too large for Decimal, beyond about 29 digits, fails TryParse like any other
        ' bad input. It is reset to 0 and flagged, so Decimal.Parse never sees it.
        If IsNumeric(V_59A.Text) = False Then
            V_59A.Text = 0
            If er = False Then
                er = True
                focus1 = V_59A
            End If
        Else
            ' A negative such as -2500 passes and is shown as "-2,500". It then lowers the V_94A
            ' total rather than being rejected.
            V_59A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_59A.Text))
        End If

        V_60A.Text = StrConv(V_60A.Text, vbNarrow)
        If IsNumeric(V_60A.Text) = False Then
            V_60A.Text = 0
            If er = False Then
                er = True
                focus1 = V_60A
            End If
        Else
            V_60A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_60A.Text))
        End If

        ' Last row, made up of V_89, V_91, V_92, V_93, V_127 and V_94.
        V_89.Text = StrConv(V_89.Text, vbNarrow)
        ' V_89 is the first-column entry of the last row and is added into V_91A.
        If IsNumeric(V_89.Text) = False Then
            V_89.Text = 0
            If er = False Then
                er = True
                focus1 = V_89
            End If
        Else
            V_89.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_89.Text))
        End If

        V_91.Text = StrConv(V_91.Text, vbNarrow)
        If IsNumeric(V_91.Text) = False Then
            V_91.Text = 0
            If er = False Then
                er = True
                focus1 = V_91
            End If
        Else
            V_91.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_91.Text))
        End If

        V_92.Text = StrConv(V_92.Text, vbNarrow)
        If IsNumeric(V_92.Text) = False Then
            V_92.Text = 0
            If er = False Then
                er = True
                focus1 = V_92
            End If
        Else
            V_92.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_92.Text))
        End If

        V_93.Text = StrConv(V_93.Text, vbNarrow)
        If IsNumeric(V_93.Text) = False Then
            V_93.Text = 0
            If er = False Then
                er = True
                focus1 = V_93
            End If
        Else
            V_93.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_93.Text))
        End If

        ' V_127 is the last of the ten fifth-column boxes. The two five-box rows have no fifth
        ' entry, so V_95A sums ten terms while the other totals sum twelve.
        V_127.Text = StrConv(V_127.Text, vbNarrow)
        If IsNumeric(V_127.Text) = False Then
            V_127.Text = 0
            If er = False Then
                er = True
                focus1 = V_127
            End If
        Else
            V_127.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_127.Text))
        End If

        V_94.Text = StrConv(V_94.Text, vbNarrow)
        If IsNumeric(V_94.Text) = False Then
            V_94.Text = 0
            If er = False Then
                er = True
                focus1 = V_94
            End If
        Else
            ' V_94 is the last box added into V_96A. It shares its number with the V_94A total,
            ' but it feeds a different total.
            V_94.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_94.Text))
        End If
        ' These three text fields get no numeric check and never set the error flag.
        V_901.Text = cm.StrCut(V_901.Text, V_901.MaxLength)
        V_902.Text = cm.StrCut(V_902.Text, V_902.MaxLength)
        V_903.Text = cm.StrCut(V_903.Text, V_903.MaxLength)

        ' V_97A and V_98A are checked and formatted like the amount fields, but they are not added
        ' into any of the totals below.
        V_97A.Text = StrConv(V_97A.Text, vbNarrow)
        ' V_97A and V_98A are checked last, so an error in one of them gets the focus only when
        ' every earlier amount box passed.
        If IsNumeric(V_97A.Text) = False Then
            V_97A.Text = 0
            If er = False Then
                er = True
                focus1 = V_97A
            End If
        Else
            V_97A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_97A.Text))
        End If

        ' This is the last numeric check before the totals. After it, every box summed below holds
        ' grouped digits or 0, which Decimal.Parse reads with the same culture that produced them,
        ' so the sums do not throw. For example, V_1 "1,000", V_12 "2,500" and the other ten
        ' first-column boxes "0" give V_91A "3,500". A first-column box reset to 0 simply drops
        ' out of that sum.
        V_98A.Text = StrConv(V_98A.Text, vbNarrow)
        If IsNumeric(V_98A.Text) = False Then
            V_98A.Text = 0
            If er = False Then
                er = True
                focus1 = V_98A
            End If
        Else
            V_98A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_98A.Text))
        End If


        '雇用保険料控除額
        V_91A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_1.Text) + Decimal.Parse(V_12.Text) +
                       Decimal.Parse(V_23.Text) + Decimal.Parse(V_34.Text) + Decimal.Parse(V_45.Text) +
                       Decimal.Parse(V_61A.Text) + Decimal.Parse(V_300.Text) + Decimal.Parse(V_56.Text) +
                       Decimal.Parse(V_67.Text) + Decimal.Parse(V_51A.Text) +
                       Decimal.Parse(V_56A.Text) + Decimal.Parse(V_89.Text))

        'この間課税分の雇用保険料控除額
        V_92A.Text = String.Format("{0:###,###,###,##0}",
                                   Decimal.Parse(V_3.Text) + Decimal.Parse(V_14.Text) +
                       Decimal.Parse(V_25.Text) + Decimal.Parse(V_36.Text) + Decimal.Parse(V_47.Text) +
                       Decimal.Parse(V_62A.Text) + Decimal.Parse(V_301.Text) + Decimal.Parse(V_58.Text) +
                       Decimal.Parse(V_69.Text) + Decimal.Parse(V_52A.Text) +
                       Decimal.Parse(V_57A.Text) + Decimal.Parse(V_91.Text))

        'この間非課税分の雇用保険料控除額 
        V_93A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_4.Text) + Decimal.Parse(V_15.Text) +
                       Decimal.Parse(V_26.Text) + Decimal.Parse(V_37.Text) + Decimal.Parse(V_48.Text) +
                       Decimal.Parse(V_63A.Text) + Decimal.Parse(V_302.Text) + Decimal.Parse(V_59.Text) +
                       Decimal.Parse(V_70.Text) + Decimal.Parse(V_53A.Text) +
                       Decimal.Parse(V_58A.Text) + Decimal.Parse(V_92.Text))

        'この間非課税分の控除対象特定（景品等）
        V_94A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_5.Text) + Decimal.Parse(V_16.Text) +
                       Decimal.Parse(V_27.Text) + Decimal.Parse(V_38.Text) + Decimal.Parse(V_49.Text) +
                       Decimal.Parse(V_64A.Text) + Decimal.Parse(V_303.Text) + Decimal.Parse(V_60.Text) +
                       Decimal.Parse(V_71.Text) + Decimal.Parse(V_54A.Text) +
                       Decimal.Parse(V_59A.Text) + Decimal.Parse(V_93.Text))
        'この間非課税分（譲渡対価の1／２）
        V_95A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_111.Text) + Decimal.Parse(V_113.Text) +
                       Decimal.Parse(V_115.Text) + Decimal.Parse(V_117.Text) + Decimal.Parse(V_119.Text) +
                       Decimal.Parse(V_118A.Text) + Decimal.Parse(V_304.Text) + Decimal.Parse(V_121.Text) +
                       Decimal.Parse(V_123.Text) + Decimal.Parse(V_127.Text))
        'この間非課税分の輸出物品販売場における譲渡対価
        V_96A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_6.Text) + Decimal.Parse(V_17.Text) +
                       Decimal.Parse(V_28.Text) + Decimal.Parse(V_39.Text) + Decimal.Parse(V_50.Text) +
                       Decimal.Parse(V_65A.Text) + Decimal.Parse(V_305.Text) + Decimal.Parse(V_61.Text) +
                       Decimal.Parse(V_72.Text) + Decimal.Parse(V_55A.Text) +
                       Decimal.Parse(V_60A.Text) + Decimal.Parse(V_94.Text))

        ' By this point every field has been rewritten and the totals recalculated, with 0 in
        ' place of each invalid entry. So the page shows partial totals next to the warning, and
        ' the caller gets False.
        If er = True Then
            ' The message is raised once per call, however many fields failed.
            JMsgBox("データチェック", "入力内容を確認して下さい。")
            ' focus1 is set in the same step that sets er to True, so it is never Nothing when
            ' this line runs.
            focus1.Focus()
            ' Assigning to the function name sets the return value without leaving the method.
            ' Both branches assign it, so the result is always the opposite of er.
            Gamen_Check = False
        Else
            ' On success the boxes have still been rewritten in grouped form and the totals
            ' refreshed. Code that reads them after this call sees the formatted text, not what
            ' was typed.
            Gamen_Check = True
        End If
    End Function
End Class
End Namespace
