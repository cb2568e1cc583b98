' Validates and normalizes the numeric text boxes of this page, then derives six column totals
' from them. Gamen_Check walks a fixed sequence of boxes: each one is narrowed to half-width
' characters and tested with the class's own IsNumeric. A box that fails is reset to 0; a box that
' passes is rewritten with group separators. Three free-text boxes are only passed through
' cm.StrCut. Because every checked box holds parseable text once its step has run, the six sums at
' the end can call Decimal.Parse without a format failure. If any check failed, the method shows
' one message, moves focus to the first failing box and returns False; otherwise it returns True.
' It rewrites the controls in both cases.
Namespace KLTAN13
Partial Public Class 別V画面年11
    Inherits System.Web.UI.Page

    ' Used by Gamen_Check in place of the runtime IsNumeric. It accepts exactly the text that
    ' Decimal.Parse reads with the current culture, so every field that passes can be formatted.
    Private Shared Function IsNumeric(ByVal value As String) As Boolean
        Dim d As Decimal
        ' Decimal.TryParse with its default number style accepts surrounding blanks, a leading or
        ' trailing sign, one decimal point and group separators, so "1,234" and " -5 " pass. Empty
        ' text, Nothing, letters and values outside the Decimal range return False.
        Return Decimal.TryParse(value, d)
    End Function

    '------------------------------------------------------------------------------
    '    Function：チェック処理                                                   【在籍データのチェック】
    '------------------------------------------------------------------------------
    '   引数　　：
    '   戻り値　：True  --> 正常
    '　　　　　：False --> 異常あり
    '------------------------------------------------------------------------------


    Private Function Gamen_Check() As Boolean

        ' Set only by the first box that fails. Later failures leave both this flag and HErrCtrl
        ' alone, so the box that receives focus is the earliest one in the check order below.
        Dim HErrFlag As Boolean = False          ' エラーフラグ（エラー時にTrueを設定）
        ' Stays Nothing while HErrFlag is False, which is why it is only used inside the error
        ' branch at the end.
        Dim HErrCtrl As TextBox = Nothing        ' エラーを起こした項目インスタンス

        ' StrConv with vbNarrow turns full-width characters into half-width ones, so digits typed
        ' in full width, such as １２３, become 123 and then pass the numeric test. The same narrow,
        ' test, then reset-or-format step is repeated for each numeric box below.
        V_1.Text = StrConv(V_1.Text, vbNarrow)
        ' Empty text fails this test, so a blank box is treated as an error and set to 0 rather
        ' than accepted.
        If Not IsNumeric(V_1.Text) Then
            ' Assigning the integer 0 stores the text "0". The totals at the end need every
            ' checked box to hold parseable text, and this reset gives failed boxes that text, so
            ' they count as zero in the sums.
            V_1.Text = 0
            ' A single-line If with a colon puts both assignments under the condition, so HErrCtrl
            ' changes only when no earlier box has failed.
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_1
        Else
            ' The pattern has no decimal places, so fractions are rounded away: 1234567.6 becomes
            ' "1,234,568". The final 0 placeholder makes a zero show as "0". The result uses the
            ' current culture's group separator, which IsNumeric and Decimal.Parse accept, so
            ' checking the same page again gives the same text.
            V_1.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_1.Text))
        End If
        ' V_1, V_3, V_4, V_5, V_111 and V_6 are the first members of the six sums at the end, in
        ' that order. The k-th box of each later group of six goes to the k-th of the sums V_91A
        ' to V_96A.
        V_3.Text = StrConv(V_3.Text, vbNarrow)
        If Not IsNumeric(V_3.Text) Then
            V_3.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_3
        Else
            V_3.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_3.Text))
        End If
        V_4.Text = StrConv(V_4.Text, vbNarrow)
        If Not IsNumeric(V_4.Text) Then
            V_4.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_4
        Else
            V_4.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_4.Text))
        End If
        V_5.Text = StrConv(V_5.Text, vbNarrow)
        If Not IsNumeric(V_5.Text) Then
            V_5.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_5
        Else
            V_5.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_5.Text))
        End If
        ' V_111 and the boxes in the same position of later groups (V_113, V_115, V_117, V_119,
        ' V_304, V_121, V_123, V_127) feed only V_95A.
        V_111.Text = StrConv(V_111.Text, vbNarrow)
        If Not IsNumeric(V_111.Text) Then
            V_111.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_111
        Else
            V_111.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_111.Text))
        End If
        V_6.Text = StrConv(V_6.Text, vbNarrow)
        If Not IsNumeric(V_6.Text) Then
            V_6.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_6
        Else
            V_6.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_6.Text))
        End If
        ' This group of six starts with V_12 and follows the same positional pattern as the first
        ' group.
        V_12.Text = StrConv(V_12.Text, vbNarrow)
        If Not IsNumeric(V_12.Text) Then
            V_12.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_12
        Else
            V_12.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_12.Text))
        End If
        V_14.Text = StrConv(V_14.Text, vbNarrow)
        If Not IsNumeric(V_14.Text) Then
            V_14.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_14
        Else
            V_14.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_14.Text))
        End If
        V_15.Text = StrConv(V_15.Text, vbNarrow)
        If Not IsNumeric(V_15.Text) Then
            V_15.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_15
        Else
            V_15.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_15.Text))
        End If
        V_16.Text = StrConv(V_16.Text, vbNarrow)
        If Not IsNumeric(V_16.Text) Then
            V_16.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_16
        Else
            V_16.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_16.Text))
        End If
        V_113.Text = StrConv(V_113.Text, vbNarrow)
        If Not IsNumeric(V_113.Text) Then
            V_113.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_113
        Else
            V_113.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_113.Text))
        End If
        V_17.Text = StrConv(V_17.Text, vbNarrow)
        If Not IsNumeric(V_17.Text) Then
            V_17.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_17
        Else
            V_17.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_17.Text))
        End If
        V_23.Text = StrConv(V_23.Text, vbNarrow)
        If Not IsNumeric(V_23.Text) Then
            V_23.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_23
        Else
            V_23.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_23.Text))
        End If
        V_25.Text = StrConv(V_25.Text, vbNarrow)
        If Not IsNumeric(V_25.Text) Then
            V_25.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_25
        Else
            V_25.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_25.Text))
        End If
        V_26.Text = StrConv(V_26.Text, vbNarrow)
        If Not IsNumeric(V_26.Text) Then
            V_26.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_26
        Else
            V_26.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_26.Text))
        End If
        V_27.Text = StrConv(V_27.Text, vbNarrow)
        If Not IsNumeric(V_27.Text) Then
            V_27.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_27
        Else
            V_27.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_27.Text))
        End If
        V_115.Text = StrConv(V_115.Text, vbNarrow)
        If Not IsNumeric(V_115.Text) Then
            V_115.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_115
        Else
            V_115.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_115.Text))
        End If
        V_28.Text = StrConv(V_28.Text, vbNarrow)
        If Not IsNumeric(V_28.Text) Then
            V_28.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_28
        Else
            V_28.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_28.Text))
        End If
        V_34.Text = StrConv(V_34.Text, vbNarrow)
        If Not IsNumeric(V_34.Text) Then
            V_34.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_34
        Else
            V_34.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_34.Text))
        End If
        V_36.Text = StrConv(V_36.Text, vbNarrow)
        If Not IsNumeric(V_36.Text) Then
            V_36.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_36
        Else
            V_36.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_36.Text))
        End If
        V_37.Text = StrConv(V_37.Text, vbNarrow)
        If Not IsNumeric(V_37.Text) Then
            V_37.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_37
        Else
            V_37.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_37.Text))
        End If
        V_38.Text = StrConv(V_38.Text, vbNarrow)
        If Not IsNumeric(V_38.Text) Then
            V_38.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_38
        Else
            V_38.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_38.Text))
        End If
        V_117.Text = StrConv(V_117.Text, vbNarrow)
        If Not IsNumeric(V_117.Text) Then
            V_117.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_117
        Else
            V_117.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_117.Text))
        End If
        V_39.Text = StrConv(V_39.Text, vbNarrow)
        If Not IsNumeric(V_39.Text) Then
            V_39.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_39
        Else
            V_39.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_39.Text))
        End If
        V_45.Text = StrConv(V_45.Text, vbNarrow)
        If Not IsNumeric(V_45.Text) Then
            V_45.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_45
        Else
            V_45.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_45.Text))
        End If
        V_47.Text = StrConv(V_47.Text, vbNarrow)
        If Not IsNumeric(V_47.Text) Then
            V_47.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_47
        Else
            V_47.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_47.Text))
        End If
        V_48.Text = StrConv(V_48.Text, vbNarrow)
        If Not IsNumeric(V_48.Text) Then
            V_48.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_48
        Else
            V_48.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_48.Text))
        End If
        V_49.Text = StrConv(V_49.Text, vbNarrow)
        If Not IsNumeric(V_49.Text) Then
            V_49.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_49
        Else
            V_49.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_49.Text))
        End If
        V_119.Text = StrConv(V_119.Text, vbNarrow)
        If Not IsNumeric(V_119.Text) Then
            V_119.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_119
        Else
            V_119.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_119.Text))
        End If
        V_50.Text = StrConv(V_50.Text, vbNarrow)
        If Not IsNumeric(V_50.Text) Then
            V_50.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_50
        Else
            V_50.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_50.Text))
        End If
        ' V_300 to V_305 are numbered consecutively, unlike the other groups, but they are still
        ' placed by position into V_91A to V_96A.
        V_300.Text = StrConv(V_300.Text, vbNarrow)
        If Not IsNumeric(V_300.Text) Then
            V_300.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_300
        Else
            V_300.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_300.Text))
        End If
        V_301.Text = StrConv(V_301.Text, vbNarrow)
        If Not IsNumeric(V_301.Text) Then
            V_301.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_301
        Else
            V_301.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_301.Text))
        End If
        V_302.Text = StrConv(V_302.Text, vbNarrow)
        If Not IsNumeric(V_302.Text) Then
            V_302.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_302
        Else
            V_302.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_302.Text))
        End If
        V_303.Text = StrConv(V_303.Text, vbNarrow)
        If Not IsNumeric(V_303.Text) Then
            V_303.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_303
        Else
            V_303.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_303.Text))
        End If
        V_304.Text = StrConv(V_304.Text, vbNarrow)
        If Not IsNumeric(V_304.Text) Then
            V_304.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_304
        Else
            V_304.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_304.Text))
        End If
        V_305.Text = StrConv(V_305.Text, vbNarrow)
        If Not IsNumeric(V_305.Text) Then
            V_305.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_305
        Else
            V_305.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_305.Text))
        End If
        ' V_56, V_58, V_59 and V_60 are separate boxes from V_56A, V_58A, V_59A and V_60A below,
        ' and they do not always feed the same sum. V_58 goes to V_92A while V_58A goes to V_93A.
        V_56.Text = StrConv(V_56.Text, vbNarrow)
        If Not IsNumeric(V_56.Text) Then
            V_56.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_56
        Else
            V_56.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_56.Text))
        End If
        V_58.Text = StrConv(V_58.Text, vbNarrow)
        If Not IsNumeric(V_58.Text) Then
            V_58.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_58
        Else
            V_58.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_58.Text))
        End If
        V_59.Text = StrConv(V_59.Text, vbNarrow)
        If Not IsNumeric(V_59.Text) Then
            V_59.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_59
        Else
            V_59.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_59.Text))
        End If
        V_60.Text = StrConv(V_60.Text, vbNarrow)
        If Not IsNumeric(V_60.Text) Then
            V_60.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_60
        Else
            V_60.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_60.Text))
        End If
        V_121.Text = StrConv(V_121.Text, vbNarrow)
        If Not IsNumeric(V_121.Text) Then
            V_121.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_121
        Else
            V_121.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_121.Text))
        End If
        V_61.Text = StrConv(V_61.Text, vbNarrow)
        If Not IsNumeric(V_61.Text) Then
            V_61.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_61
        Else
            V_61.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_61.Text))
        End If
        V_67.Text = StrConv(V_67.Text, vbNarrow)
        If Not IsNumeric(V_67.Text) Then
            V_67.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_67
        Else
            V_67.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_67.Text))
        End If
        V_69.Text = StrConv(V_69.Text, vbNarrow)
        If Not IsNumeric(V_69.Text) Then
            V_69.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_69
        Else
            V_69.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_69.Text))
        End If
        V_70.Text = StrConv(V_70.Text, vbNarrow)
        If Not IsNumeric(V_70.Text) Then
            V_70.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_70
        Else
            V_70.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_70.Text))
        End If
        V_71.Text = StrConv(V_71.Text, vbNarrow)
        If Not IsNumeric(V_71.Text) Then
            V_71.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_71
        Else
            V_71.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_71.Text))
        End If
        V_123.Text = StrConv(V_123.Text, vbNarrow)
        If Not IsNumeric(V_123.Text) Then
            V_123.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_123
        Else
            V_123.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_123.Text))
        End If
        V_72.Text = StrConv(V_72.Text, vbNarrow)
        If Not IsNumeric(V_72.Text) Then
            V_72.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_72
        Else
            V_72.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_72.Text))
        End If
        ' V_51A to V_55A, and V_56A to V_60A, are groups of five with no member for the fifth sum.
        ' As a result, V_95A adds nine boxes while each of the other five sums adds eleven.
        V_51A.Text = StrConv(V_51A.Text, vbNarrow)
        If Not IsNumeric(V_51A.Text) Then
            V_51A.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_51A
        Else
            V_51A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_51A.Text))
        End If
        V_52A.Text = StrConv(V_52A.Text, vbNarrow)
        If Not IsNumeric(V_52A.Text) Then
            V_52A.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_52A
        Else
            V_52A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_52A.Text))
        End If
        V_53A.Text = StrConv(V_53A.Text, vbNarrow)
        If Not IsNumeric(V_53A.Text) Then
            V_53A.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_53A
        Else
            V_53A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_53A.Text))
        End If
        V_54A.Text = StrConv(V_54A.Text, vbNarrow)
        If Not IsNumeric(V_54A.Text) Then
            V_54A.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_54A
        Else
            V_54A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_54A.Text))
        End If
        V_55A.Text = StrConv(V_55A.Text, vbNarrow)
        If Not IsNumeric(V_55A.Text) Then
            V_55A.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_55A
        Else
            V_55A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_55A.Text))
        End If
        V_56A.Text = StrConv(V_56A.Text, vbNarrow)
        If Not IsNumeric(V_56A.Text) Then
            V_56A.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_56A
        Else
            V_56A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_56A.Text))
        End If
        V_57A.Text = StrConv(V_57A.Text, vbNarrow)
        If Not IsNumeric(V_57A.Text) Then
            V_57A.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_57A
        Else
            V_57A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_57A.Text))
        End If
        V_58A.Text = StrConv(V_58A.Text, vbNarrow)
        If Not IsNumeric(V_58A.Text) Then
            V_58A.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_58A
        Else
            V_58A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_58A.Text))
        End If
        V_59A.Text = StrConv(V_59A.Text, vbNarrow)
        If Not IsNumeric(V_59A.Text) Then
            V_59A.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_59A
        Else
            V_59A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_59A.Text))
        End If
        V_60A.Text = StrConv(V_60A.Text, vbNarrow)
        If Not IsNumeric(V_60A.Text) Then
            V_60A.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_60A
        Else
            V_60A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_60A.Text))
        End If
        ' V_89 to V_94 form the last group of six that feeds the sums, with V_127 in the position
        ' that goes to V_95A.
        V_89.Text = StrConv(V_89.Text, vbNarrow)
        If Not IsNumeric(V_89.Text) Then
            V_89.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_89
        Else
            V_89.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_89.Text))
        End If
        ' V_91, V_92, V_93 and V_94 are input boxes, separate from the totals V_91A to V_94A
        ' computed at the end. V_91 feeds V_92A, not V_91A.
        V_91.Text = StrConv(V_91.Text, vbNarrow)
        If Not IsNumeric(V_91.Text) Then
            V_91.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_91
        Else
            V_91.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_91.Text))
        End If
        V_92.Text = StrConv(V_92.Text, vbNarrow)
        If Not IsNumeric(V_92.Text) Then
            V_92.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_92
        Else
            V_92.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_92.Text))
        End If
        V_93.Text = StrConv(V_93.Text, vbNarrow)
        If Not IsNumeric(V_93.Text) Then
            V_93.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_93
        Else
            V_93.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_93.Text))
        End If
        V_127.Text = StrConv(V_127.Text, vbNarrow)
        If Not IsNumeric(V_127.Text) Then
            V_127.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_127
        Else
            V_127.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_127.Text))
        End If
        V_94.Text = StrConv(V_94.Text, vbNarrow)
        If Not IsNumeric(V_94.Text) Then
            V_94.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_94
        Else
            V_94.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_94.Text))
        End If

        ' These three boxes are passed with their MaxLength to cm.StrCut, and the result is
        ' written back. They get no numeric check, never set the error flag and take no part in
        ' the sums.
        V_901.Text = cm.StrCut(V_901.Text, V_901.MaxLength)
        V_902.Text = cm.StrCut(V_902.Text, V_902.MaxLength)
        V_903.Text = cm.StrCut(V_903.Text, V_903.MaxLength)

        ' V_97A and V_98A are checked and formatted like the others, and a failure here can still
        ' become the focused error box. However, neither box is added into any of the sums below.
        V_97A.Text = StrConv(V_97A.Text, vbNarrow)
        If Not IsNumeric(V_97A.Text) Then
            V_97A.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_97A
        Else
            V_97A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_97A.Text))
        End If
        V_98A.Text = StrConv(V_98A.Text, vbNarrow)
        If Not IsNumeric(V_98A.Text) Then
            V_98A.Text = 0
            If HErrFlag = False Then HErrFlag = True : HErrCtrl = V_98A
        Else
            V_98A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_98A.Text))
        End If


        ' Runs after every numeric box has been rewritten, so each Decimal.Parse here reads either
        ' "0" or text already accepted above. The sums use the rounded values now shown, not the
        ' raw input: two boxes holding 1.4 display 1 and 1, so their contribution is 2, not 3. A
        ' total beyond the Decimal range raises OverflowException.
        V_91A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_1.Text) + Decimal.Parse(V_12.Text) + Decimal.Parse(V_23.Text) + Decimal.Parse(V_34.Text) + Decimal.Parse(V_45.Text) + Decimal.Parse(V_300.Text) + Decimal.Parse(V_56.Text) + Decimal.Parse(V_67.Text) + Decimal.Parse(V_51A.Text) + Decimal.Parse(V_56A.Text) + Decimal.Parse(V_89.Text))
        ' Second sum: the second box of each group plus V_52A and V_57A, eleven values in all.
        V_92A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_3.Text) + Decimal.Parse(V_14.Text) + Decimal.Parse(V_25.Text) + Decimal.Parse(V_36.Text) + Decimal.Parse(V_47.Text) + Decimal.Parse(V_301.Text) + Decimal.Parse(V_58.Text) + Decimal.Parse(V_69.Text) + Decimal.Parse(V_52A.Text) + Decimal.Parse(V_57A.Text) + Decimal.Parse(V_91.Text))
        ' Third sum: the third box of each group plus V_53A and V_58A, eleven values in all.
        V_93A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_4.Text) + Decimal.Parse(V_15.Text) + Decimal.Parse(V_26.Text) + Decimal.Parse(V_37.Text) + Decimal.Parse(V_48.Text) + Decimal.Parse(V_302.Text) + Decimal.Parse(V_59.Text) + Decimal.Parse(V_70.Text) + Decimal.Parse(V_53A.Text) + Decimal.Parse(V_58A.Text) + Decimal.Parse(V_92.Text))
        ' Fourth sum: the fourth box of each group plus V_54A and V_59A, eleven values in all.
        V_94A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_5.Text) + Decimal.Parse(V_16.Text) + Decimal.Parse(V_27.Text) + Decimal.Parse(V_38.Text) + Decimal.Parse(V_49.Text) + Decimal.Parse(V_303.Text) + Decimal.Parse(V_60.Text) + Decimal.Parse(V_71.Text) + Decimal.Parse(V_54A.Text) + Decimal.Parse(V_59A.Text) + Decimal.Parse(V_93.Text))
        ' Nine values only, because no A-suffixed box contributes to this total.
        V_95A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_111.Text) + Decimal.Parse(V_113.Text) + Decimal.Parse(V_115.Text) + Decimal.Parse(V_117.Text) + Decimal.Parse(V_119.Text) + Decimal.Parse(V_304.Text) + Decimal.Parse(V_121.Text) + Decimal.Parse(V_123.Text) + Decimal.Parse(V_127.Text))
        ' Sixth sum: the last box of each group plus V_55A and V_60A. V_95A is therefore the only
        ' total that the five-box groups skip.
        V_96A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_6.Text) + Decimal.Parse(V_17.Text) + Decimal.Parse(V_28.Text) + Decimal.Parse(V_39.Text) + Decimal.Parse(V_50.Text) + Decimal.Parse(V_305.Text) + Decimal.Parse(V_61.Text) + Decimal.Parse(V_72.Text) + Decimal.Parse(V_55A.Text) + Decimal.Parse(V_60A.Text) + Decimal.Parse(V_94.Text))

        ' Reached even when a check failed. The failed boxes already show 0 and are counted as
        ' zero in the totals before the message appears.
        If HErrFlag = True Then
            ' One message is shown per call, no matter how many boxes failed. Failures after the
            ' first are visible only through their reset value of 0.
            Call JMsgBox("データチェック", "入力内容を確認して下さい。")
            ' HErrCtrl is not Nothing here, because the same statement that set HErrFlag also set
            ' it.
            HErrCtrl.Focus()
            ' False tells the caller that the input needs correcting. The rewritten texts and the
            ' totals stay on the page either way.
            Return False
        End If

        ' True means every numeric box held text that Decimal.TryParse accepted. It says nothing
        ' about V_901 to V_903.
        Return True

    End Function


End Class
End Namespace
