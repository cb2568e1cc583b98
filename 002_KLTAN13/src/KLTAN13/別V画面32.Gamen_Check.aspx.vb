' Normalises and checks the page's numeric text boxes in a fixed order. Each value is first
' narrowed from full-width to half-width characters and tested with the class's own IsNumeric. It
' is then either rewritten as a grouped integer string or reset to 0. The first failing box in
' check order is remembered, so that after every box has been processed a single message appears
' and focus moves to that box. Three further boxes are passed through cm.StrCut with their
' MaxLength and never count as errors. Gamen_Check returns True only when every numeric box
' parsed, and callers see the rewritten Text values in either case.
Imports System.Math           '数値計算に必要
Imports System.IO             'アップロードに必要
Imports System.Data           'アップロードに必要
Imports System.Data.OleDb     'アップロードに必要
Imports System.Web.UI.Page
Imports System.Drawing.Color

Namespace KLTAN13
Partial Public Class 別V画面32
    Inherits System.Web.UI.Page

    ' Used by Gamen_Check in place of the runtime IsNumeric. It accepts exactly the text that
    ' Decimal.Parse reads with the current culture, so every field that passes can be formatted.
    Private Shared Function IsNumeric(ByVal value As String) As Boolean
        Dim d As Decimal
        ' With no style argument, Decimal.TryParse uses NumberStyles.Number. Surrounding spaces, a
        ' leading or trailing sign, a decimal point and group separators such as "1,234" are
        ' accepted. An empty string, exponents like "1e3", parentheses, or values beyond Decimal's
        ' range return False.
        Return Decimal.TryParse(value, d)
    End Function



    '
    '項目チェック
    '
    Private Function Gamen_Check() As Boolean

        '項目チェック
        Dim sError As Boolean = False 'エラーの有無
        ' Stays Nothing unless a check fails. It is assigned only while sError is still False, so
        ' it ends up holding the first failing box in the order of the checks below, not the
        ' lowest-numbered box.
        Dim oErrorItem As System.Web.UI.WebControls.TextBox = Nothing 'エラー項目


        '' V_12数値チェック
        V_12.Text = StrConv(V_12.Text, vbNarrow)
        ' StrConv with vbNarrow has already turned full-width digits, commas and signs into
        ' half-width ones. For example, "１，２００" arrives here as "1,200" and passes.
        If IsNumeric(V_12.Text) = False Then
            ' A failing box is overwritten with the integer 0, which becomes the text "0", so the
            ' user's entry is lost. An empty box counts as a failure too and shows 0 afterwards.
            V_12.Text = 0
            ' Later failures still reset their own box to 0 but leave oErrorItem pointing at the
            ' first failure.
            If sError = False Then
                sError = True
                ' Assigned together with sError, so whenever sError is True this reference is set
                ' and the Focus call at the end has a target.
                oErrorItem = V_12
            End If
        Else
            ' Worked example: "1234567.6" parses to 1234567.6, and the pattern prints it with no
            ' decimals and with current-culture group separators, giving "1,234,568". That output
            ' parses again to the same integer, so running the check a second time leaves the text
            ' unchanged.
            V_12.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_12.Text))
        End If

        '' V_14数値チェック
        V_14.Text = StrConv(V_14.Text, vbNarrow)
        ' Same steps as for V_12. Each block reads and writes only its own box, so the position of
        ' a block matters only for which failing box receives focus.
        If IsNumeric(V_14.Text) = False Then
            V_14.Text = 0
            If sError = False Then
                sError = True
                oErrorItem = V_14
            End If
        Else
            ' The final 0 placeholder in the pattern keeps zero visible: "0" formats to "0" rather
            ' than to an empty string. A negative entry such as "-2500" becomes "-2,500".
            V_14.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_14.Text))
        End If

        '' V_15数値チェック
        V_15.Text = StrConv(V_15.Text, vbNarrow)
        ' Surrounding spaces are allowed by the parse, so " 300 " passes and is written back as
        ' "300".
        If IsNumeric(V_15.Text) = False Then
            V_15.Text = 0
            If sError = False Then
                sError = True
                oErrorItem = V_15
            End If
        Else
            ' A trailing sign is also accepted, so "500-" parses as -500 and is written back as
            ' "-500".
            V_15.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_15.Text))
        End If

        '' V_16数値チェック
        V_16.Text = StrConv(V_16.Text, vbNarrow)
        If IsNumeric(V_16.Text) = False Then
            V_16.Text = 0
            If sError = False Then
                sError = True
                oErrorItem = V_16
            End If
        Else
            V_16.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_16.Text))
        End If

        '' V_17数値チェック
        V_17.Text = StrConv(V_17.Text, vbNarrow)
        If IsNumeric(V_17.Text) = False Then
            V_17.Text = 0
            If sError = False Then
                sError = True
                oErrorItem = V_17
            End If
        Else
            V_17.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_17.Text))
        End If

        '' V_23数値チェック
        V_23.Text = StrConv(V_23.Text, vbNarrow)
        If IsNumeric(V_23.Text) = False Then
            ' Failure here still forces the box to 0 even when an earlier box already holds the
            ' focus target.
            V_23.Text = 0
            If sError = False Then
                sError = True
                oErrorItem = V_23
            End If
        Else
            ' Fractions are not kept: "0.4" passes the check but is displayed as "0", and the box
            ' no longer shows that it held a fraction.
            V_23.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_23.Text))
        End If

        '' V_25数値チェック
        V_25.Text = StrConv(V_25.Text, vbNarrow)
        If IsNumeric(V_25.Text) = False Then
            V_25.Text = 0
            If sError = False Then
                sError = True
                oErrorItem = V_25
            End If
        Else
            V_25.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_25.Text))
        End If

        '' V_26数値チェック
        V_26.Text = StrConv(V_26.Text, vbNarrow)
        If IsNumeric(V_26.Text) = False Then
            V_26.Text = 0
            If sError = False Then
                sError = True
                oErrorItem = V_26
            End If
        Else
            V_26.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_26.Text))
        End If

        '' V_27数値チェック
        V_27.Text = StrConv(V_27.Text, vbNarrow)
        ' An exponent form such as "1e3" fails the check, so this box would be reset to 0 and
        ' flagged instead of becoming "1,000".
        If IsNumeric(V_27.Text) = False Then
            V_27.Text = 0
            If sError = False Then
                sError = True
                oErrorItem = V_27
            End If
        Else
            V_27.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_27.Text))
        End If

        '' V_28数値チェック
        V_28.Text = StrConv(V_28.Text, vbNarrow)
        If IsNumeric(V_28.Text) = False Then
            V_28.Text = 0
            If sError = False Then
                sError = True
                oErrorItem = V_28
            End If
        Else
            V_28.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_28.Text))
        End If

        '' V_34数値チェック
        V_34.Text = StrConv(V_34.Text, vbNarrow)
        If IsNumeric(V_34.Text) = False Then
            V_34.Text = 0
            If sError = False Then
                sError = True
                oErrorItem = V_34
            End If
        Else
            ' Values with more digits than the pattern's placeholders still print every digit.
            ' "12345678901234" becomes "12,345,678,901,234".
            V_34.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_34.Text))
        End If

        '' V_36数値チェック
        V_36.Text = StrConv(V_36.Text, vbNarrow)
        If IsNumeric(V_36.Text) = False Then
            V_36.Text = 0
            If sError = False Then
                sError = True
                oErrorItem = V_36
            End If
        Else
            V_36.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_36.Text))
        End If

        '' V_37数値チェック
        V_37.Text = StrConv(V_37.Text, vbNarrow)
        If IsNumeric(V_37.Text) = False Then
            V_37.Text = 0
            If sError = False Then
                sError = True
                oErrorItem = V_37
            End If
        Else
            V_37.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_37.Text))
        End If

        '' V_38数値チェック
        V_38.Text = StrConv(V_38.Text, vbNarrow)
        ' A number longer than Decimal can hold fails TryParse, so it is treated like any other
        ' bad entry and reset to 0 instead of raising an error from Decimal.Parse.
        If IsNumeric(V_38.Text) = False Then
            V_38.Text = 0
            If sError = False Then
                sError = True
                oErrorItem = V_38
            End If
        Else
            V_38.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_38.Text))
        End If

        '' V_39数値チェック
        V_39.Text = StrConv(V_39.Text, vbNarrow)
        If IsNumeric(V_39.Text) = False Then
            V_39.Text = 0
            If sError = False Then
                sError = True
                oErrorItem = V_39
            End If
        Else
            V_39.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_39.Text))
        End If

        '' V_45数値チェック
        V_45.Text = StrConv(V_45.Text, vbNarrow)
        If IsNumeric(V_45.Text) = False Then
            V_45.Text = 0
            If sError = False Then
                sError = True
                oErrorItem = V_45
            End If
        Else
            V_45.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_45.Text))
        End If

        '' V_47数値チェック
        V_47.Text = StrConv(V_47.Text, vbNarrow)
        If IsNumeric(V_47.Text) = False Then
            V_47.Text = 0
            If sError = False Then
                sError = True
                oErrorItem = V_47
            End If
        Else
            V_47.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_47.Text))
        End If

        '' V_48数値チェック
        V_48.Text = StrConv(V_48.Text, vbNarrow)
        If IsNumeric(V_48.Text) = False Then
            V_48.Text = 0
            If sError = False Then
                sError = True
                oErrorItem = V_48
            End If
        Else
            V_48.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_48.Text))
        End If

        '' V_49数値チェック
        V_49.Text = StrConv(V_49.Text, vbNarrow)
        ' Parentheses are not part of NumberStyles.Number, so "(500)" fails here and the box is
        ' reset to 0.
        If IsNumeric(V_49.Text) = False Then
            V_49.Text = 0
            If sError = False Then
                sError = True
                oErrorItem = V_49
            End If
        Else
            V_49.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_49.Text))
        End If

        '' V_50数値チェック
        V_50.Text = StrConv(V_50.Text, vbNarrow)
        If IsNumeric(V_50.Text) = False Then
            V_50.Text = 0
            If sError = False Then
                sError = True
                oErrorItem = V_50
            End If
        Else
            V_50.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_50.Text))
        End If

        '' V_61A数値チェック
        V_61A.Text = StrConv(V_61A.Text, vbNarrow)
        ' The V_61A to V_65A boxes follow V_50 in check order, ahead of V_61, so one of them takes
        ' focus before V_61 does.
        If IsNumeric(V_61A.Text) = False Then
            V_61A.Text = 0
            If sError = False Then
                sError = True
                oErrorItem = V_61A
            End If
        Else
            V_61A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_61A.Text))
        End If

        '' V_62A数値チェック
        V_62A.Text = StrConv(V_62A.Text, vbNarrow)
        If IsNumeric(V_62A.Text) = False Then
            V_62A.Text = 0
            If sError = False Then
                sError = True
                oErrorItem = V_62A
            End If
        Else
            V_62A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_62A.Text))
        End If

        '' V_63A数値チェック
        V_63A.Text = StrConv(V_63A.Text, vbNarrow)
        If IsNumeric(V_63A.Text) = False Then
            V_63A.Text = 0
            If sError = False Then
                sError = True
                oErrorItem = V_63A
            End If
        Else
            V_63A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_63A.Text))
        End If

        '' V_64A数値チェック
        V_64A.Text = StrConv(V_64A.Text, vbNarrow)
        If IsNumeric(V_64A.Text) = False Then
            V_64A.Text = 0
            If sError = False Then
                sError = True
                oErrorItem = V_64A
            End If
        Else
            V_64A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_64A.Text))
        End If

        '' V_65A数値チェック
        V_65A.Text = StrConv(V_65A.Text, vbNarrow)
        If IsNumeric(V_65A.Text) = False Then
            V_65A.Text = 0
            If sError = False Then
                sError = True
                oErrorItem = V_65A
            End If
        Else
            V_65A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_65A.Text))
        End If

        '' V_300数値チェック
        V_300.Text = StrConv(V_300.Text, vbNarrow)
        ' V_300 to V_305 are checked between V_65A and V_56. A failure in this group therefore
        ' takes focus ahead of any failure from V_56 through V_94.
        If IsNumeric(V_300.Text) = False Then
            V_300.Text = 0
            If sError = False Then
                sError = True
                oErrorItem = V_300
            End If
        Else
            V_300.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_300.Text))
        End If

        '' V_301数値チェック
        V_301.Text = StrConv(V_301.Text, vbNarrow)
        If IsNumeric(V_301.Text) = False Then
            V_301.Text = 0
            If sError = False Then
                sError = True
                oErrorItem = V_301
            End If
        Else
            V_301.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_301.Text))
        End If

        '' V_302数値チェック
        V_302.Text = StrConv(V_302.Text, vbNarrow)
        If IsNumeric(V_302.Text) = False Then
            V_302.Text = 0
            If sError = False Then
                sError = True
                oErrorItem = V_302
            End If
        Else
            V_302.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_302.Text))
        End If

        '' V_303数値チェック
        V_303.Text = StrConv(V_303.Text, vbNarrow)
        If IsNumeric(V_303.Text) = False Then
            V_303.Text = 0
            If sError = False Then
                sError = True
                oErrorItem = V_303
            End If
        Else
            V_303.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_303.Text))
        End If

        '' V_305数値チェック
        V_305.Text = StrConv(V_305.Text, vbNarrow)
        ' V_304 has no check in this sequence, so this box follows V_303 directly.
        If IsNumeric(V_305.Text) = False Then
            V_305.Text = 0
            If sError = False Then
                sError = True
                oErrorItem = V_305
            End If
        Else
            V_305.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_305.Text))
        End If

        '' V_56数値チェック
        V_56.Text = StrConv(V_56.Text, vbNarrow)
        ' V_56 is checked after the V_300 group even though its number is lower. The check order,
        ' not the numbering, decides focus.
        If IsNumeric(V_56.Text) = False Then
            V_56.Text = 0
            If sError = False Then
                sError = True
                oErrorItem = V_56
            End If
        Else
            V_56.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_56.Text))
        End If

        '' V_58数値チェック
        V_58.Text = StrConv(V_58.Text, vbNarrow)
        If IsNumeric(V_58.Text) = False Then
            V_58.Text = 0
            If sError = False Then
                sError = True
                oErrorItem = V_58
            End If
        Else
            V_58.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_58.Text))
        End If

        '' V_59数値チェック
        V_59.Text = StrConv(V_59.Text, vbNarrow)
        If IsNumeric(V_59.Text) = False Then
            V_59.Text = 0
            If sError = False Then
                sError = True
                oErrorItem = V_59
            End If
        Else
            V_59.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_59.Text))
        End If

        '' V_60数値チェック
        V_60.Text = StrConv(V_60.Text, vbNarrow)
        If IsNumeric(V_60.Text) = False Then
            V_60.Text = 0
            If sError = False Then
                sError = True
                oErrorItem = V_60
            End If
        Else
            V_60.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_60.Text))
        End If

        '' V_61数値チェック
        V_61.Text = StrConv(V_61.Text, vbNarrow)
        If IsNumeric(V_61.Text) = False Then
            V_61.Text = 0
            If sError = False Then
                sError = True
                oErrorItem = V_61
            End If
        Else
            V_61.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_61.Text))
        End If

        '' V_67数値チェック
        V_67.Text = StrConv(V_67.Text, vbNarrow)
        ' Like every block, this one runs regardless of earlier failures, so all numeric boxes are
        ' normalised on every call.
        If IsNumeric(V_67.Text) = False Then
            V_67.Text = 0
            If sError = False Then
                sError = True
                oErrorItem = V_67
            End If
        Else
            V_67.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_67.Text))
        End If

        '' V_69数値チェック
        V_69.Text = StrConv(V_69.Text, vbNarrow)
        If IsNumeric(V_69.Text) = False Then
            V_69.Text = 0
            If sError = False Then
                sError = True
                oErrorItem = V_69
            End If
        Else
            V_69.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_69.Text))
        End If

        '' V_70数値チェック
        V_70.Text = StrConv(V_70.Text, vbNarrow)
        If IsNumeric(V_70.Text) = False Then
            V_70.Text = 0
            If sError = False Then
                sError = True
                oErrorItem = V_70
            End If
        Else
            V_70.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_70.Text))
        End If

        '' V_71数値チェック
        V_71.Text = StrConv(V_71.Text, vbNarrow)
        If IsNumeric(V_71.Text) = False Then
            V_71.Text = 0
            If sError = False Then
                sError = True
                oErrorItem = V_71
            End If
        Else
            V_71.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_71.Text))
        End If

        '' V_72数値チェック
        V_72.Text = StrConv(V_72.Text, vbNarrow)
        If IsNumeric(V_72.Text) = False Then
            V_72.Text = 0
            If sError = False Then
                sError = True
                oErrorItem = V_72
            End If
        Else
            V_72.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_72.Text))
        End If

        '' V_89数値チェック
        V_89.Text = StrConv(V_89.Text, vbNarrow)
        If IsNumeric(V_89.Text) = False Then
            V_89.Text = 0
            If sError = False Then
                sError = True
                oErrorItem = V_89
            End If
        Else
            V_89.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_89.Text))
        End If

        '' V_91数値チェック
        V_91.Text = StrConv(V_91.Text, vbNarrow)
        If IsNumeric(V_91.Text) = False Then
            V_91.Text = 0
            If sError = False Then
                sError = True
                oErrorItem = V_91
            End If
        Else
            V_91.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_91.Text))
        End If

        '' V_92数値チェック
        V_92.Text = StrConv(V_92.Text, vbNarrow)
        If IsNumeric(V_92.Text) = False Then
            V_92.Text = 0
            If sError = False Then
                sError = True
                oErrorItem = V_92
            End If
        Else
            V_92.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_92.Text))
        End If

        '' V_93数値チェック
        V_93.Text = StrConv(V_93.Text, vbNarrow)
        If IsNumeric(V_93.Text) = False Then
            V_93.Text = 0
            If sError = False Then
                sError = True
                oErrorItem = V_93
            End If
        Else
            V_93.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_93.Text))
        End If

        '' V_94数値チェック
        V_94.Text = StrConv(V_94.Text, vbNarrow)
        If IsNumeric(V_94.Text) = False Then
            V_94.Text = 0
            If sError = False Then
                sError = True
                oErrorItem = V_94
            End If
        Else
            ' V_94 is the last numeric box. A failure here receives focus only when no earlier box
            ' failed.
            V_94.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_94.Text))
        End If

        '' V_901文字数チェック
        V_901.Text = cm.StrCut(V_901.Text, V_901.MaxLength)

        '' V_902文字数チェック
        V_902.Text = cm.StrCut(V_902.Text, V_902.MaxLength)

        '' V_903文字数チェック
        V_903.Text = cm.StrCut(V_903.Text, V_903.MaxLength)


        ' This test runs after V_901 to V_903 have been passed through cm.StrCut. Those three
        ' boxes are rewritten on every call whatever the outcome, and they never set sError.
        If sError = True Then
            ' One message covers all failures, and it does not say which boxes were reset to 0.
            JMsgBox("データチェック", "入力内容を確認して下さい。")
            ' Focus goes to the first failing box in check order, which may not be the first box
            ' on the screen.
            oErrorItem.Focus()
            ' Returning False leaves every box already rewritten: failing ones show 0 and passing
            ' ones show formatted integers.
            Return False
        End If

        ' True means every numeric box parsed and now holds a grouped integer string.
        Return True

    End Function

End Class
End Namespace
