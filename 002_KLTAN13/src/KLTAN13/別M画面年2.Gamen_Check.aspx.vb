Imports System.Data.SqlClient

Namespace KLTAN13
Partial Class 別M画面年2
    Inherits System.Web.UI.Page

    ' Used by Gamen_Check in place of the runtime IsNumeric. It accepts exactly the text that
    ' Decimal.Parse reads with the current culture, so every field that passes can be formatted.
    Private Shared Function IsNumeric(ByVal value As String) As Boolean
        ' The value placed in d is thrown away, and the caller parses the text again with
        ' Decimal.Parse. This overload applies NumberStyles.Number under the current culture.
        ' Leading and trailing white space, one leading or trailing sign, a decimal point and
        ' group separators are allowed. Exponents such as "1E3", currency symbols and parentheses
        ' make the check fail.
        Dim d As Decimal
        ' TryParse returns False instead of throwing for Nothing, empty text or a magnitude beyond
        ' the Decimal range, so the check itself never raises an exception. For example, " 1,200 "
        ' returns True, and "12-" also returns True and is read as -12.
        Return Decimal.TryParse(value, d)
    End Function

#Region "フォーカス移動"
    'サーバーで精度の高いデータチェックをするため
    Private Function Gamen_Check() As Boolean

        ' Checks and rewrites every figure field in place, cuts the three text fields to length,
        ' then rebuilds the month and year totals. An invalid field is reset to 0 rather than left
        ' as typed, so the totals below get a value they can read. The result is False if any
        ' figure field failed. Once flg_error is set it stays True for the rest of the method.
        Dim flg_error As Boolean = False
        ' Holds only the first invalid field in check order, M_1 to M_38 and then M_61 to M_98. It
        ' is set in the same step that first sets flg_error, so it is never Nothing when flg_error
        ' is True.
        Dim focus_ctrl As System.Web.UI.WebControls.TextBox = Nothing

        '全てのテキストボックスに入力されたデータを数値チェック
        M_1.Text = StrConv(M_1.Text, VbStrConv.Narrow)
        ' StrConv with Narrow runs first so that full-width digits, commas and minus signs pass
        ' the check. For example, "１，２００" becomes "1,200". IsNumeric also accepts the grouped form
        ' this method writes back, so a field formatted on an earlier postback checks as valid
        ' again. An empty or blank field is not numeric and counts as an error.
        If Not IsNumeric(M_1.Text) Then
            ' The Integer 0 is stored as the text "0". Zeroing the field keeps it readable by the
            ' Decimal.Parse calls in the totals, and the user sees 0 in place of the rejected
            ' entry when the page returns.
            M_1.Text = 0
            ' Only the first failure picks the focus target. Later failures are still zeroed but
            ' do not change it.
            If Not flg_error Then
                ' flg_error is still False only for the first failing field of the call, so this
                ' pair of assignments runs at most once per call. Every later failing block finds
                ' the flag already set and skips it.
                flg_error = True
                ' The control itself is kept rather than its ID, so the error branch at the end
                ' can call Focus on it directly. M_1 is first in the check order, so an invalid
                ' M_1 receives focus whatever else fails.
                focus_ctrl = M_1
            End If
        Else
            ' Rewrites the value with thousands separators and no decimals, because the custom
            ' format rounds to a whole number. For example, 1234567.6 shows as "1,234,568". Zero
            ' shows as "0" because of the final 0 placeholder, and -1500 shows as "-1,500". The
            ' totals below add these rounded figures, not the typed ones, so 0.4 typed into two
            ' fields gives two "0" fields and a total of 0. The separator follows the current
            ' culture, the same culture Decimal.Parse uses when it reads the text back.
            M_1.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_1.Text))
        End If

        ' Same steps as M_1. The fields are handled one after another in this fixed order, and
        ' that order decides which field gets focus when several are invalid.
        M_2.Text = StrConv(M_2.Text, VbStrConv.Narrow)
        ' Text such as "abc", "1.2.3" or an empty box fails here and becomes "0". If the form is
        ' submitted with every figure box blank, they are all filled with 0, M_1 gets focus and
        ' the method returns False.
        If Not IsNumeric(M_2.Text) Then
            M_2.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_2
            End If
        Else
            ' Decimal.Parse cannot throw here, because the check above read the same text with the
            ' same parser and culture. Midpoints round away from zero in the custom format, so 2.5
            ' shows as "3" and -2.5 as "-3".
            M_2.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_2.Text))
        End If

        M_3.Text = StrConv(M_3.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_3.Text) Then
            M_3.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_3
            End If
        Else
            ' After this assignment M_3 holds only digits, group separators and possibly a sign,
            ' with no decimals. A later postback that checks it again reads back the rounded
            ' value, not the text first typed.
            M_3.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_3.Text))
        End If

        ' M_4 follows the same steps. An invalid M_4 gets focus only when M_1, M_2 and M_3 all
        ' passed.
        M_4.Text = StrConv(M_4.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_4.Text) Then
            M_4.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_4
            End If
        Else
            M_4.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_4.Text))
        End If

        ' Narrow also turns full-width letters into narrow letters, but they are still not
        ' numeric. "ＡＢＣ" therefore fails here and M_5 is reset to "0".
        M_5.Text = StrConv(M_5.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_5.Text) Then
            M_5.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_5
            End If
        Else
            M_5.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_5.Text))
        End If

        ' M_6 is the last field of the first unsummed block. Its value reaches the page only
        ' through its own formatted text, never through M_39 to M_46.
        M_6.Text = StrConv(M_6.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_6.Text) Then
            M_6.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_6
            End If
        Else
            M_6.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_6.Text))
        End If

        ' M_7 to M_38 are four groups of eight fields that feed the month totals M_39 to M_46. M_1
        ' to M_6 are checked and formatted but take part in no total.
        M_7.Text = StrConv(M_7.Text, VbStrConv.Narrow)
        ' An invalid M_7 is zeroed here before M_39 reads it, so in that case the first addend of
        ' M_39 is 0.
        If Not IsNumeric(M_7.Text) Then
            M_7.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_7
            End If
        Else
            ' Because the totals add these rounded strings, typing 1234.5 here makes M_7 show
            ' "1,235" and contribute 1,235 to M_39, not 1234.5.
            M_7.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_7.Text))
        End If

        M_8.Text = StrConv(M_8.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_8.Text) Then
            M_8.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_8
            End If
        Else
            M_8.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_8.Text))
        End If

        ' M_9 is the third position of the first group of eight, so it is summed into M_41
        ' together with M_17, M_25 and M_33.
        M_9.Text = StrConv(M_9.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_9.Text) Then
            M_9.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_9
            End If
        Else
            M_9.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_9.Text))
        End If

        ' M_10 goes into M_42 together with M_18, M_26 and M_34. Its place among the checks
        ' affects only the focus order, not the total.
        M_10.Text = StrConv(M_10.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_10.Text) Then
            M_10.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_10
            End If
        Else
            M_10.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_10.Text))
        End If

        ' M_11 is summed into M_43 with M_19, M_27 and M_35.
        M_11.Text = StrConv(M_11.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_11.Text) Then
            M_11.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_11
            End If
        Else
            M_11.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_11.Text))
        End If

        ' M_12 is summed into M_44 with M_20, M_28 and M_36.
        M_12.Text = StrConv(M_12.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_12.Text) Then
            M_12.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_12
            End If
        Else
            M_12.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_12.Text))
        End If

        ' M_13 is summed into M_45 with M_21, M_29 and M_37.
        M_13.Text = StrConv(M_13.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_13.Text) Then
            M_13.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_13
            End If
        Else
            M_13.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_13.Text))
        End If

        ' M_14 closes the first group of eight and is summed into M_46 with M_22, M_30 and M_38.
        M_14.Text = StrConv(M_14.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_14.Text) Then
            M_14.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_14
            End If
        Else
            M_14.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_14.Text))
        End If

        ' M_15 opens the second group of eight, so it is the second addend of M_39, after M_7.
        M_15.Text = StrConv(M_15.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_15.Text) Then
            M_15.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_15
            End If
        Else
            M_15.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_15.Text))
        End If

        M_16.Text = StrConv(M_16.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_16.Text) Then
            M_16.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_16
            End If
        Else
            M_16.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_16.Text))
        End If

        ' M_17 is the third position of the second group and the second addend of M_41.
        M_17.Text = StrConv(M_17.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_17.Text) Then
            M_17.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_17
            End If
        Else
            M_17.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_17.Text))
        End If

        ' M_18 is the fourth position of the second group and is summed into M_42.
        M_18.Text = StrConv(M_18.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_18.Text) Then
            M_18.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_18
            End If
        Else
            M_18.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_18.Text))
        End If

        M_19.Text = StrConv(M_19.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_19.Text) Then
            M_19.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_19
            End If
        Else
            M_19.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_19.Text))
        End If

        M_20.Text = StrConv(M_20.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_20.Text) Then
            M_20.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_20
            End If
        Else
            M_20.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_20.Text))
        End If

        M_21.Text = StrConv(M_21.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_21.Text) Then
            M_21.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_21
            End If
        Else
            M_21.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_21.Text))
        End If

        M_22.Text = StrConv(M_22.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_22.Text) Then
            M_22.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_22
            End If
        Else
            M_22.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_22.Text))
        End If

        ' M_23 opens the third group and is the third addend of M_39.
        M_23.Text = StrConv(M_23.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_23.Text) Then
            M_23.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_23
            End If
        Else
            M_23.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_23.Text))
        End If

        M_24.Text = StrConv(M_24.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_24.Text) Then
            M_24.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_24
            End If
        Else
            M_24.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_24.Text))
        End If

        M_25.Text = StrConv(M_25.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_25.Text) Then
            M_25.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_25
            End If
        Else
            M_25.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_25.Text))
        End If

        M_26.Text = StrConv(M_26.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_26.Text) Then
            M_26.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_26
            End If
        Else
            M_26.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_26.Text))
        End If

        M_27.Text = StrConv(M_27.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_27.Text) Then
            M_27.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_27
            End If
        Else
            M_27.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_27.Text))
        End If

        M_28.Text = StrConv(M_28.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_28.Text) Then
            M_28.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_28
            End If
        Else
            M_28.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_28.Text))
        End If

        M_29.Text = StrConv(M_29.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_29.Text) Then
            M_29.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_29
            End If
        Else
            M_29.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_29.Text))
        End If

        M_30.Text = StrConv(M_30.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_30.Text) Then
            M_30.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_30
            End If
        Else
            M_30.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_30.Text))
        End If

        ' M_31 opens the fourth group and is the last addend of M_39.
        M_31.Text = StrConv(M_31.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_31.Text) Then
            M_31.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_31
            End If
        Else
            M_31.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_31.Text))
        End If

        M_32.Text = StrConv(M_32.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_32.Text) Then
            M_32.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_32
            End If
        Else
            M_32.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_32.Text))
        End If

        M_33.Text = StrConv(M_33.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_33.Text) Then
            M_33.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_33
            End If
        Else
            M_33.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_33.Text))
        End If

        M_34.Text = StrConv(M_34.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_34.Text) Then
            M_34.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_34
            End If
        Else
            M_34.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_34.Text))
        End If

        M_35.Text = StrConv(M_35.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_35.Text) Then
            M_35.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_35
            End If
        Else
            M_35.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_35.Text))
        End If

        M_36.Text = StrConv(M_36.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_36.Text) Then
            M_36.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_36
            End If
        Else
            M_36.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_36.Text))
        End If

        M_37.Text = StrConv(M_37.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_37.Text) Then
            M_37.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_37
            End If
        Else
            M_37.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_37.Text))
        End If

        ' M_38 is the last field checked before the second set begins. It is the final addend of
        ' M_46, so if it is rejected, M_46 equals M_14 + M_22 + M_30.
        M_38.Text = StrConv(M_38.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_38.Text) Then
            M_38.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_38
            End If
        Else
            M_38.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_38.Text))
        End If

        ' The month totals M_39 to M_46 are not checked here because they are overwritten further
        ' down. The second set of checked fields starts at M_61.
        M_61.Text = StrConv(M_61.Text, VbStrConv.Narrow)
        ' M_61 comes after M_38 in the check order, so an invalid M_61 receives focus only when
        ' M_1 to M_38 all passed.
        If Not IsNumeric(M_61.Text) Then
            M_61.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_61
            End If
        Else
            ' The second set uses the same pattern as the first, so both sets show the same
            ' separators and the same rounding.
            M_61.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_61.Text))
        End If

        M_62.Text = StrConv(M_62.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_62.Text) Then
            M_62.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_62
            End If
        Else
            M_62.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_62.Text))
        End If

        M_63.Text = StrConv(M_63.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_63.Text) Then
            M_63.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_63
            End If
        Else
            M_63.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_63.Text))
        End If

        ' M_64 affects only the focus order and its own display, because no total reads it.
        M_64.Text = StrConv(M_64.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_64.Text) Then
            M_64.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_64
            End If
        Else
            M_64.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_64.Text))
        End If

        M_65.Text = StrConv(M_65.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_65.Text) Then
            M_65.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_65
            End If
        Else
            M_65.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_65.Text))
        End If

        ' M_66 ends the second unsummed block. Like M_6, it only shows its own formatted value.
        M_66.Text = StrConv(M_66.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_66.Text) Then
            M_66.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_66
            End If
        Else
            M_66.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_66.Text))
        End If

        ' M_67 to M_98 feed the year totals M_99 to M_106. M_61 to M_66, like M_1 to M_6, are
        ' checked and formatted but not summed.
        M_67.Text = StrConv(M_67.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_67.Text) Then
            M_67.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_67
            End If
        Else
            M_67.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_67.Text))
        End If

        M_68.Text = StrConv(M_68.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_68.Text) Then
            M_68.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_68
            End If
        Else
            M_68.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_68.Text))
        End If

        ' M_69 is the third position of the first year group and is summed into M_101 with M_77,
        ' M_85 and M_93.
        M_69.Text = StrConv(M_69.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_69.Text) Then
            M_69.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_69
            End If
        Else
            M_69.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_69.Text))
        End If

        M_70.Text = StrConv(M_70.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_70.Text) Then
            M_70.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_70
            End If
        Else
            M_70.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_70.Text))
        End If

        M_71.Text = StrConv(M_71.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_71.Text) Then
            M_71.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_71
            End If
        Else
            M_71.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_71.Text))
        End If

        ' M_72 is summed into M_104 with M_80, M_88 and M_96.
        M_72.Text = StrConv(M_72.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_72.Text) Then
            M_72.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_72
            End If
        Else
            M_72.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_72.Text))
        End If

        M_73.Text = StrConv(M_73.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_73.Text) Then
            M_73.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_73
            End If
        Else
            M_73.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_73.Text))
        End If

        M_74.Text = StrConv(M_74.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_74.Text) Then
            M_74.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_74
            End If
        Else
            M_74.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_74.Text))
        End If

        ' M_75 opens the second group of the year set and is the second addend of M_99.
        M_75.Text = StrConv(M_75.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_75.Text) Then
            M_75.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_75
            End If
        Else
            M_75.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_75.Text))
        End If

        M_76.Text = StrConv(M_76.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_76.Text) Then
            M_76.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_76
            End If
        Else
            M_76.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_76.Text))
        End If

        M_77.Text = StrConv(M_77.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_77.Text) Then
            M_77.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_77
            End If
        Else
            M_77.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_77.Text))
        End If

        ' M_78 is summed into M_102 with M_70, M_86 and M_94.
        M_78.Text = StrConv(M_78.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_78.Text) Then
            M_78.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_78
            End If
        Else
            M_78.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_78.Text))
        End If

        M_79.Text = StrConv(M_79.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_79.Text) Then
            M_79.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_79
            End If
        Else
            M_79.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_79.Text))
        End If

        M_80.Text = StrConv(M_80.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_80.Text) Then
            M_80.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_80
            End If
        Else
            M_80.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_80.Text))
        End If

        ' M_81 is summed into M_105 with M_73, M_89 and M_97.
        M_81.Text = StrConv(M_81.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_81.Text) Then
            M_81.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_81
            End If
        Else
            M_81.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_81.Text))
        End If

        M_82.Text = StrConv(M_82.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_82.Text) Then
            M_82.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_82
            End If
        Else
            M_82.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_82.Text))
        End If

        M_83.Text = StrConv(M_83.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_83.Text) Then
            M_83.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_83
            End If
        Else
            M_83.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_83.Text))
        End If

        ' M_84 is summed into M_100 with M_68, M_76 and M_92.
        M_84.Text = StrConv(M_84.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_84.Text) Then
            M_84.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_84
            End If
        Else
            M_84.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_84.Text))
        End If

        M_85.Text = StrConv(M_85.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_85.Text) Then
            M_85.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_85
            End If
        Else
            M_85.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_85.Text))
        End If

        M_86.Text = StrConv(M_86.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_86.Text) Then
            M_86.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_86
            End If
        Else
            M_86.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_86.Text))
        End If

        ' M_87 is summed into M_103 with M_71, M_79 and M_95.
        M_87.Text = StrConv(M_87.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_87.Text) Then
            M_87.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_87
            End If
        Else
            M_87.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_87.Text))
        End If

        M_88.Text = StrConv(M_88.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_88.Text) Then
            M_88.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_88
            End If
        Else
            M_88.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_88.Text))
        End If

        M_89.Text = StrConv(M_89.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_89.Text) Then
            M_89.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_89
            End If
        Else
            M_89.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_89.Text))
        End If

        ' M_90 is summed into M_106 with M_74, M_82 and M_98.
        M_90.Text = StrConv(M_90.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_90.Text) Then
            M_90.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_90
            End If
        Else
            M_90.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_90.Text))
        End If

        M_91.Text = StrConv(M_91.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_91.Text) Then
            M_91.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_91
            End If
        Else
            M_91.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_91.Text))
        End If

        M_92.Text = StrConv(M_92.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_92.Text) Then
            M_92.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_92
            End If
        Else
            M_92.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_92.Text))
        End If

        M_93.Text = StrConv(M_93.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_93.Text) Then
            M_93.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_93
            End If
        Else
            M_93.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_93.Text))
        End If

        M_94.Text = StrConv(M_94.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_94.Text) Then
            M_94.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_94
            End If
        Else
            M_94.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_94.Text))
        End If

        M_95.Text = StrConv(M_95.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_95.Text) Then
            M_95.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_95
            End If
        Else
            M_95.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_95.Text))
        End If

        M_96.Text = StrConv(M_96.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_96.Text) Then
            M_96.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_96
            End If
        Else
            M_96.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_96.Text))
        End If

        M_97.Text = StrConv(M_97.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_97.Text) Then
            M_97.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_97
            End If
        Else
            M_97.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_97.Text))
        End If

        ' M_98 is the final figure field checked, so it gets focus only if every earlier field in
        ' both sets passed. It is the last addend of M_106.
        M_98.Text = StrConv(M_98.Text, VbStrConv.Narrow)
        If Not IsNumeric(M_98.Text) Then
            M_98.Text = 0
            If Not flg_error Then
                flg_error = True
                focus_ctrl = M_98
            End If
        Else
            ' This is the last rewrite of a checked field. From here on, every field the totals
            ' read holds text that Decimal.Parse accepts, either a formatted number or "0".
            M_98.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_98.Text))
        End If


        '****************************************
        'データ長チェック ※最大長を超えた場合、強制的に最大長にする
        '****************************************
        M_901.Text = cm.StrCut(M_901.Text, M_901.MaxLength)
        ' Each limit is the control's own MaxLength, so changing MaxLength in the markup changes
        ' where these fields are cut. These three fields never set flg_error.
        M_902.Text = cm.StrCut(M_902.Text, M_902.MaxLength)
        ' The length cuts run after all figure checks and before the totals, whether or not a
        ' figure failed. The three cuts do not depend on one another, so their order among
        ' themselves has no effect on the result.
        M_903.Text = cm.StrCut(M_903.Text, M_903.MaxLength)

        '****************************
        '計
        '****************************
        '月
        M_39.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_7.Text) + Decimal.Parse(M_15.Text) + Decimal.Parse(M_23.Text) + Decimal.Parse(M_31.Text))
        ' Each month total adds the same position from the four groups, which sit eight fields
        ' apart. M_39 above takes M_7, M_15, M_23 and M_31, and this line takes M_8, M_16, M_24
        ' and M_32. For example, 1,000 + 2,500 + 0 + 300 gives "3,800". These lines must stay
        ' after the checks above, because they rely on every source field holding either a
        ' formatted number or 0. Whatever was typed into a total field is replaced.
        M_40.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_8.Text) + Decimal.Parse(M_16.Text) + Decimal.Parse(M_24.Text) + Decimal.Parse(M_32.Text))
        ' M_41 adds the third position of each group. For example, "1,200", "0", "350" and "-50"
        ' give 1,500, shown as "1,500".
        M_41.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_9.Text) + Decimal.Parse(M_17.Text) + Decimal.Parse(M_25.Text) + Decimal.Parse(M_33.Text))
        ' M_42 adds M_10, M_18, M_26 and M_34. Four fields of "250,000" give 1,000,000, shown as
        ' "1,000,000".
        M_42.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_10.Text) + Decimal.Parse(M_18.Text) + Decimal.Parse(M_26.Text) + Decimal.Parse(M_34.Text))
        ' M_43 adds the fifth position of each group. If M_11 and M_19 were each typed as 0.6,
        ' both now show "1", so M_43 counts 2, not 1.2 rounded to 1.
        M_43.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_11.Text) + Decimal.Parse(M_19.Text) + Decimal.Parse(M_27.Text) + Decimal.Parse(M_35.Text))
        ' M_44 adds the sixth position of each group, and a negative addend lowers it. For
        ' example, "500" and "-800" with two zeros give "-300".
        M_44.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_12.Text) + Decimal.Parse(M_20.Text) + Decimal.Parse(M_28.Text) + Decimal.Parse(M_36.Text))
        ' M_45 adds M_13, M_21, M_29 and M_37. Each Decimal.Parse uses the same culture group
        ' separator that String.Format wrote, so "1,234" is read as 1234, not as a fraction.
        M_45.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_13.Text) + Decimal.Parse(M_21.Text) + Decimal.Parse(M_29.Text) + Decimal.Parse(M_37.Text))
        ' M_46 closes the month totals. Decimal addition throws OverflowException if a running sum
        ' goes past the Decimal range of about 7.9 × 10^28, even when each addend fits on its own.
        M_46.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_14.Text) + Decimal.Parse(M_22.Text) + Decimal.Parse(M_30.Text) + Decimal.Parse(M_38.Text))

        '累計
        M_99.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_67.Text) + Decimal.Parse(M_75.Text) + Decimal.Parse(M_83.Text) + Decimal.Parse(M_91.Text))
        ' Year totals use the same layout over M_67 to M_98. M_99 above takes M_67, M_75, M_83 and
        ' M_91, and this line takes M_68, M_76, M_84 and M_92. Totals are rebuilt even when a
        ' field was invalid, so the zeroed fields count as 0 in what the page shows.
        M_100.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_68.Text) + Decimal.Parse(M_76.Text) + Decimal.Parse(M_84.Text) + Decimal.Parse(M_92.Text))
        ' M_101 adds M_69, M_77, M_85 and M_93. For example, "10", "20", "30" and "40" give "100".
        M_101.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_69.Text) + Decimal.Parse(M_77.Text) + Decimal.Parse(M_85.Text) + Decimal.Parse(M_93.Text))
        ' M_102 adds the fourth position of each year group. The year totals read only M_67 to
        ' M_98, so M_39 to M_46 never feed into them.
        M_102.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_70.Text) + Decimal.Parse(M_78.Text) + Decimal.Parse(M_86.Text) + Decimal.Parse(M_94.Text))
        ' M_103 adds M_71, M_79, M_87 and M_95. If all four were rejected and zeroed, it shows
        ' "0".
        M_103.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_71.Text) + Decimal.Parse(M_79.Text) + Decimal.Parse(M_87.Text) + Decimal.Parse(M_95.Text))
        ' M_104 adds the sixth position of each year group. "999,999" in each of its four sources
        ' gives 3,999,996, shown as "3,999,996".
        M_104.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_72.Text) + Decimal.Parse(M_80.Text) + Decimal.Parse(M_88.Text) + Decimal.Parse(M_96.Text))
        ' M_105 adds M_73, M_81, M_89 and M_97. Any text typed into M_105 before the postback is
        ' discarded, because it is never checked and is overwritten here.
        M_105.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_73.Text) + Decimal.Parse(M_81.Text) + Decimal.Parse(M_89.Text) + Decimal.Parse(M_97.Text))
        ' M_106 is the last total. It is computed before the error branch below, so the page shows
        ' it even when the method returns False.
        M_106.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(M_74.Text) + Decimal.Parse(M_82.Text) + Decimal.Parse(M_90.Text) + Decimal.Parse(M_98.Text))

        'エラーの場合のフォーカス処理
        If flg_error Then
            ' The message is shown once, however many fields failed.
            Call JMsgBox("データチェック", "入力内容を確認して下さい。")
            ' Focus goes to the first invalid field only. The other zeroed fields get no marker.
            focus_ctrl.Focus()
            ' By this point the invalid fields already show 0 and the totals are recomputed, so
            ' returning False does not undo those changes on the page.
            Return False
        End If
        ' Reached only when every figure field passed. The fields and totals now hold their
        ' formatted values.
        Return True
    End Function

#End Region

End Class
End Namespace
