' Validates and normalizes the numeric entry boxes of this page. Gamen_Check walks a fixed
' sequence of text boxes and converts each one's full-width characters to half-width. It then
' either rewrites a parseable value as a grouped integer, or resets an unparseable one to 0 and
' remembers the first such box. Three free-text reason boxes are only passed through cm.StrCut. At
' the end it shows a message, focuses the first bad box and returns False, or it returns True when
' every numeric box parsed; Option Strict Off lets the integer 0 be assigned straight to a Text
' property.
Option Strict Off
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls

Namespace KLTAN13
Partial Public Class 別V画面31
    Inherits System.Web.UI.Page

    ' Used by Gamen_Check in place of the runtime IsNumeric. It accepts exactly the text that
    ' Decimal.Parse reads with the current culture, so every field that passes can be formatted.
    Private Shared Function IsNumeric(ByVal value As String) As Boolean
        ' The parsed value is thrown away here; only whether parsing succeeded matters, and
        ' Gamen_Check parses the text again when it formats it.
        Dim d As Decimal
        ' This overload uses NumberStyles.Number, so it accepts leading or trailing spaces, a
        ' leading or trailing sign, thousands separators and a decimal point. It rejects currency
        ' symbols, exponents and values outside the Decimal range: " 1,200 " and "-35" pass, while
        ' "1E3" and "¥100" fail. Empty text also fails, so a blank box counts as an error in
        ' Gamen_Check.
        Return Decimal.TryParse(value, d)
    End Function

    'データチェック
    Private Function Gamen_Check() As Boolean
        ' Set by the first failed box and never cleared, so it ends True if any numeric box
        ' failed.
        Dim flg As Boolean = False
        ' Assigned in the same statement as flg, so it is Nothing only while flg is False, and
        ' after that it holds the first failed box in check order.
        Dim FocusCon As TextBox = Nothing

        '河川合同溝渠_南大沢_平成23年ずれ込み
        V_1.Text = StrConv(V_1.Text, VbStrConv.Narrow) '半角
        ' A box left empty fails here and is handled like any other unparseable entry.
        If Not IsNumeric(V_1.Text) Then
            ' With Option Strict Off the integer 0 is converted to the text "0". That text parses,
            ' so a reset box passes if it is resubmitted unchanged.
            V_1.Text = 0
            ' In a single-line If, every statement after Then joined by a colon belongs to the
            ' condition. Both the flag and the focus target are therefore set only by the first
            ' failure, and later failures change neither.
            If flg = False Then flg = True : FocusCon = V_1
        Else
            ' The pattern prints an integer with thousands grouping and at least one digit, and
            ' rounds any fraction: "1234567" becomes "1,234,567", "0" stays "0" and "1234.6"
            ' becomes "1,235". The output uses the same current-culture separators that IsNumeric
            ' accepts, so running the check again on formatted text leaves it unchanged.
            V_1.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_1.Text))
        End If
        '国土交通省_南大沢_平成23年ずれ込み
        V_3.Text = StrConv(V_3.Text, VbStrConv.Narrow) '半角
        ' The order of these blocks sets focus priority: if both V_1 and V_3 fail, focus goes to
        ' V_1, because its block ran first and already set flg.
        If Not IsNumeric(V_3.Text) Then
            V_3.Text = 0
            If flg = False Then flg = True : FocusCon = V_3
        Else
            V_3.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_3.Text))
        End If
        '国土交通省_南大沢_平成24年
        V_4.Text = StrConv(V_4.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_4.Text) Then
            V_4.Text = 0
            If flg = False Then flg = True : FocusCon = V_4
        Else
            V_4.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_4.Text))
        End If
        '国土交通省_南大沢_26年単価設定
        V_5.Text = StrConv(V_5.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_5.Text) Then
            V_5.Text = 0
            If flg = False Then flg = True : FocusCon = V_5
        Else
            V_5.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_5.Text))
        End If
        '小字付帯工_南大沢_平成26年
        V_111.Text = StrConv(V_111.Text, VbStrConv.Narrow) '半角
        ' Check order follows the position of each block in the source, not the number in the
        ' control name, so V_111 ranks ahead of V_6 for focus.
        If Not IsNumeric(V_111.Text) Then
            V_111.Text = 0
            If flg = False Then flg = True : FocusCon = V_111
        Else
            V_111.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_111.Text))
        End If

        '河川合同溝渠_戸吹１号１工区_平成23年ずれ込み
        V_6.Text = StrConv(V_6.Text, VbStrConv.Narrow) '半角
        ' Checking carries on after a failure, so one call resets every bad box on the page to 0,
        ' not only the first one.
        If Not IsNumeric(V_6.Text) Then
            V_6.Text = 0
            If flg = False Then flg = True : FocusCon = V_6
        Else
            V_6.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_6.Text))
        End If
        '国土交通省_戸吹１号１工区_平成23年ずれ込み
        V_12.Text = StrConv(V_12.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_12.Text) Then
            V_12.Text = 0
            If flg = False Then flg = True : FocusCon = V_12
        Else
            V_12.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_12.Text))
        End If
        '河川合同溝渠_戸吹１号１工区_平成26年
        V_14.Text = StrConv(V_14.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_14.Text) Then
            V_14.Text = 0
            If flg = False Then flg = True : FocusCon = V_14
        Else
            V_14.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_14.Text))
        End If
        '国土交通省_戸吹１号１工区_平成26年
        V_15.Text = StrConv(V_15.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_15.Text) Then
            V_15.Text = 0
            If flg = False Then flg = True : FocusCon = V_15
        Else
            V_15.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_15.Text))
        End If
        '河川計
        V_16.Text = StrConv(V_16.Text, VbStrConv.Narrow) '半角
        ' Total boxes such as this one are validated and formatted like ordinary inputs. This
        ' method computes no sums and does not compare totals with the boxes they cover.
        If Not IsNumeric(V_16.Text) Then
            V_16.Text = 0
            If flg = False Then flg = True : FocusCon = V_16
        Else
            V_16.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_16.Text))
        End If
        '国土交通省計
        V_113.Text = StrConv(V_113.Text, VbStrConv.Narrow) '半角
        ' Each block reads and writes only its own box plus the shared flg and FocusCon.
        ' Reordering blocks therefore changes nothing except which failed box receives focus.
        If Not IsNumeric(V_113.Text) Then
            V_113.Text = 0
            If flg = False Then flg = True : FocusCon = V_113
        Else
            V_113.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_113.Text))
        End If
        'その他（国土交通省）
        V_17.Text = StrConv(V_17.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_17.Text) Then
            V_17.Text = 0
            If flg = False Then flg = True : FocusCon = V_17
        Else
            V_17.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_17.Text))
        End If

        '小字付帯工_戸吹１号１工区_平成23年
        V_23.Text = StrConv(V_23.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_23.Text) Then
            V_23.Text = 0
            If flg = False Then flg = True : FocusCon = V_23
        Else
            V_23.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_23.Text))
        End If
        '小字付帯工_戸吹１号１工区_平成24年
        V_25.Text = StrConv(V_25.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_25.Text) Then
            V_25.Text = 0
            If flg = False Then flg = True : FocusCon = V_25
        Else
            V_25.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_25.Text))
        End If
        '小字付帯工_戸吹１号１工区_平成25年
        V_26.Text = StrConv(V_26.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_26.Text) Then
            V_26.Text = 0
            If flg = False Then flg = True : FocusCon = V_26
        Else
            V_26.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_26.Text))
        End If
        '小字付帯工_戸吹１号１工区_26年単価設定
        V_27.Text = StrConv(V_27.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_27.Text) Then
            V_27.Text = 0
            If flg = False Then flg = True : FocusCon = V_27
        Else
            V_27.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_27.Text))
        End If
        '小字付帯工_戸吹１号１工区_平成26年
        V_115.Text = StrConv(V_115.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_115.Text) Then
            V_115.Text = 0
            If flg = False Then flg = True : FocusCon = V_115
        Else
            V_115.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_115.Text))
        End If

        '河川合同溝渠_戸吹１号２工区_平成23年
        V_28.Text = StrConv(V_28.Text, VbStrConv.Narrow) '半角
        ' To add a numeric box, repeat this block with the new control. Where the block is placed
        ' decides its rank for focus, and without the narrowing step full-width input for that box
        ' would fail.
        If Not IsNumeric(V_28.Text) Then
            V_28.Text = 0
            If flg = False Then flg = True : FocusCon = V_28
        Else
            V_28.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_28.Text))
        End If
        '国土交通省_戸吹１号２工区_平成23年
        V_34.Text = StrConv(V_34.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_34.Text) Then
            V_34.Text = 0
            If flg = False Then flg = True : FocusCon = V_34
        Else
            V_34.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_34.Text))
        End If
        '河川合同溝渠_戸吹１号２工区_平成26年
        V_36.Text = StrConv(V_36.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_36.Text) Then
            V_36.Text = 0
            If flg = False Then flg = True : FocusCon = V_36
        Else
            V_36.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_36.Text))
        End If
        '国土交通省_戸吹１号２工区_平成26年
        V_37.Text = StrConv(V_37.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_37.Text) Then
            V_37.Text = 0
            If flg = False Then flg = True : FocusCon = V_37
        Else
            V_37.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_37.Text))
        End If
        '河川計
        V_38.Text = StrConv(V_38.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_38.Text) Then
            V_38.Text = 0
            If flg = False Then flg = True : FocusCon = V_38
        Else
            V_38.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_38.Text))
        End If
        '国土交通省計
        V_117.Text = StrConv(V_117.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_117.Text) Then
            V_117.Text = 0
            If flg = False Then flg = True : FocusCon = V_117
        Else
            V_117.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_117.Text))
        End If

        '小字付帯工_戸吹１号２工区_平成23年
        V_39.Text = StrConv(V_39.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_39.Text) Then
            V_39.Text = 0
            If flg = False Then flg = True : FocusCon = V_39
        Else
            V_39.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_39.Text))
        End If
        '小字付帯工_戸吹１号２工区_平成24年
        V_45.Text = StrConv(V_45.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_45.Text) Then
            V_45.Text = 0
            If flg = False Then flg = True : FocusCon = V_45
        Else
            V_45.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_45.Text))
        End If
        '小字付帯工_戸吹１号２工区_平成25年
        V_47.Text = StrConv(V_47.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_47.Text) Then
            V_47.Text = 0
            If flg = False Then flg = True : FocusCon = V_47
        Else
            V_47.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_47.Text))
        End If
        '小字付帯工_戸吹１号２工区_26年単価設定
        V_48.Text = StrConv(V_48.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_48.Text) Then
            V_48.Text = 0
            If flg = False Then flg = True : FocusCon = V_48
        Else
            V_48.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_48.Text))
        End If
        ' V_49 goes through the same narrowing, validation and formatting as its neighbours.
        V_49.Text = StrConv(V_49.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_49.Text) Then
            V_49.Text = 0
            If flg = False Then flg = True : FocusCon = V_49
        Else
            V_49.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_49.Text))
        End If
        '小字付帯工_戸吹１号２工区_平成26年
        V_119.Text = StrConv(V_119.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_119.Text) Then
            V_119.Text = 0
            If flg = False Then flg = True : FocusCon = V_119
        Else
            V_119.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_119.Text))
        End If

        '河川合同溝渠_戸吹４号３工区_平成26年
        V_50.Text = StrConv(V_50.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_50.Text) Then
            V_50.Text = 0
            If flg = False Then flg = True : FocusCon = V_50
        Else
            V_50.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_50.Text))
        End If
        '国土交通省_戸吹４号１工区_平成23年ずれ込み
        V_61A.Text = StrConv(V_61A.Text, VbStrConv.Narrow) '半角
        ' A fraction passes validation and is lost only in formatting: "0.4" is stored back as "0"
        ' without setting flg.
        If Not IsNumeric(V_61A.Text) Then
            V_61A.Text = 0
            If flg = False Then flg = True : FocusCon = V_61A
        Else
            V_61A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_61A.Text))
        End If
        '国土交通省_戸吹４号２工区_平成23年ずれ込み
        V_62A.Text = StrConv(V_62A.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_62A.Text) Then
            V_62A.Text = 0
            If flg = False Then flg = True : FocusCon = V_62A
        Else
            V_62A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_62A.Text))
        End If

        '河川合同溝渠_戸吹５号１工区_平成23年ずれ込み
        V_63A.Text = StrConv(V_63A.Text, VbStrConv.Narrow) '半角
        ' Parentheses are not part of NumberStyles.Number, so an entry written as "(500)" fails
        ' and is reset to 0.
        If Not IsNumeric(V_63A.Text) Then
            V_63A.Text = 0
            If flg = False Then flg = True : FocusCon = V_63A
        Else
            V_63A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_63A.Text))
        End If
        '国土交通省_戸吹５号１工区_平成23年ずれ込み
        V_64A.Text = StrConv(V_64A.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_64A.Text) Then
            V_64A.Text = 0
            If flg = False Then flg = True : FocusCon = V_64A
        Else
            V_64A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_64A.Text))
        End If
        '国土交通省_戸吹５号１工区_平成26年
        V_118A.Text = StrConv(V_118A.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_118A.Text) Then
            V_118A.Text = 0
            If flg = False Then flg = True : FocusCon = V_118A
        Else
            V_118A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_118A.Text))
        End If
        '河川合同溝渠_戸吹５号２工区_平成23年ずれ込み
        V_65A.Text = StrConv(V_65A.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_65A.Text) Then
            V_65A.Text = 0
            If flg = False Then flg = True : FocusCon = V_65A
        Else
            V_65A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_65A.Text))
        End If
        '国土交通省_戸吹５号２工区_平成23年ずれ込み
        V_300.Text = StrConv(V_300.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_300.Text) Then
            V_300.Text = 0
            If flg = False Then flg = True : FocusCon = V_300
        Else
            V_300.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_300.Text))
        End If

        '河川合同溝渠_戸吹５号２工区_平成24年
        V_301.Text = StrConv(V_301.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_301.Text) Then
            V_301.Text = 0
            If flg = False Then flg = True : FocusCon = V_301
        Else
            V_301.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_301.Text))
        End If
        '国土交通省_戸吹５号２工区_平成24年
        V_302.Text = StrConv(V_302.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_302.Text) Then
            V_302.Text = 0
            If flg = False Then flg = True : FocusCon = V_302
        Else
            V_302.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_302.Text))
        End If
        '河川合同溝渠_戸吹５号２工区_平成25年
        V_303.Text = StrConv(V_303.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_303.Text) Then
            V_303.Text = 0
            If flg = False Then flg = True : FocusCon = V_303
        Else
            V_303.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_303.Text))
        End If
        '国土交通省_戸吹５号２工区_平成25年
        V_304.Text = StrConv(V_304.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_304.Text) Then
            V_304.Text = 0
            If flg = False Then flg = True : FocusCon = V_304
        Else
            V_304.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_304.Text))
        End If
        '村のみ_平成26年
        V_305.Text = StrConv(V_305.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_305.Text) Then
            V_305.Text = 0
            If flg = False Then flg = True : FocusCon = V_305
        Else
            V_305.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_305.Text))
        End If
        '河川合同溝渠_戸吹１号１工区_平成23年補正
        V_56.Text = StrConv(V_56.Text, VbStrConv.Narrow) '半角
        ' A value too large for Decimal, such as a thirty-digit number, fails IsNumeric. It is
        ' reset to 0 and flagged, so Decimal.Parse never sees it.
        If Not IsNumeric(V_56.Text) Then
            V_56.Text = 0
            If flg = False Then flg = True : FocusCon = V_56
        Else
            V_56.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_56.Text))
        End If
        '国土交通省_戸吹１号１工区_平成23年補正
        V_58.Text = StrConv(V_58.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_58.Text) Then
            V_58.Text = 0
            If flg = False Then flg = True : FocusCon = V_58
        Else
            V_58.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_58.Text))
        End If
        '小字付帯工_戸吹１号１工区_平成23年補正
        V_59.Text = StrConv(V_59.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_59.Text) Then
            V_59.Text = 0
            If flg = False Then flg = True : FocusCon = V_59
        Else
            V_59.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_59.Text))
        End If
        '小字付帯工_戸吹１号１工区_平成26年
        V_60.Text = StrConv(V_60.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_60.Text) Then
            V_60.Text = 0
            If flg = False Then flg = True : FocusCon = V_60
        Else
            V_60.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_60.Text))
        End If
        '河川合同溝渠_戸吹１号２工区_平成23年補正
        V_121.Text = StrConv(V_121.Text, VbStrConv.Narrow) '半角
        ' A trailing sign is accepted by the parse and moved to the front by the formatting:
        ' "500-" is stored back as "-500".
        If Not IsNumeric(V_121.Text) Then
            V_121.Text = 0
            If flg = False Then flg = True : FocusCon = V_121
        Else
            V_121.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_121.Text))
        End If
        '国土交通省_戸吹１号２工区_平成23年補正
        V_61.Text = StrConv(V_61.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_61.Text) Then
            V_61.Text = 0
            If flg = False Then flg = True : FocusCon = V_61
        Else
            V_61.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_61.Text))
        End If
        '小字付帯工_戸吹１号２工区_平成23年補正
        V_67.Text = StrConv(V_67.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_67.Text) Then
            V_67.Text = 0
            If flg = False Then flg = True : FocusCon = V_67
        Else
            V_67.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_67.Text))
        End If
        '河川合同溝渠_戸吹４号３工区_平成26年
        V_69.Text = StrConv(V_69.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_69.Text) Then
            V_69.Text = 0
            If flg = False Then flg = True : FocusCon = V_69
        Else
            V_69.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_69.Text))
        End If
        '国土交通省_戸吹４号３工区_平成26年
        V_70.Text = StrConv(V_70.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_70.Text) Then
            V_70.Text = 0
            If flg = False Then flg = True : FocusCon = V_70
        Else
            V_70.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_70.Text))
        End If
        '河川合同溝渠_戸吹４号４・５工区_平成26年
        V_71.Text = StrConv(V_71.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_71.Text) Then
            V_71.Text = 0
            If flg = False Then flg = True : FocusCon = V_71
        Else
            V_71.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_71.Text))
        End If
        '小字付帯工_戸吹４号４・５工区_平成26年
        V_123.Text = StrConv(V_123.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_123.Text) Then
            V_123.Text = 0
            If flg = False Then flg = True : FocusCon = V_123
        Else
            V_123.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_123.Text))
        End If
        '小字付帯工_戸吹４号４・５工区_平成26年
        V_72.Text = StrConv(V_72.Text, VbStrConv.Narrow) '半角
        ' Whitespace around a number is accepted by the parse and dropped by the formatting: " 500
        ' " is stored back as "500".
        If Not IsNumeric(V_72.Text) Then
            V_72.Text = 0
            If flg = False Then flg = True : FocusCon = V_72
        Else
            V_72.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_72.Text))
        End If
        '小字付帯工_戸吹５号２工区_平成23年ずれ込み
        V_51A.Text = StrConv(V_51A.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_51A.Text) Then
            V_51A.Text = 0
            If flg = False Then flg = True : FocusCon = V_51A
        Else
            V_51A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_51A.Text))
        End If
        '小字付帯工_戸吹１１号工区_平成23年ずれ込み
        V_52A.Text = StrConv(V_52A.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_52A.Text) Then
            V_52A.Text = 0
            If flg = False Then flg = True : FocusCon = V_52A
        Else
            V_52A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_52A.Text))
        End If
        '国土交通省_戸吹５号２工区_平成25年
        V_53A.Text = StrConv(V_53A.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_53A.Text) Then
            V_53A.Text = 0
            If flg = False Then flg = True : FocusCon = V_53A
        Else
            V_53A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_53A.Text))
        End If
        '小字付帯工_戸吹５号工区_平成26年
        V_54A.Text = StrConv(V_54A.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_54A.Text) Then
            V_54A.Text = 0
            If flg = False Then flg = True : FocusCon = V_54A
        Else
            V_54A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_54A.Text))
        End If
        '小字付帯工_戸吹１１号平成23年補正
        V_55A.Text = StrConv(V_55A.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_55A.Text) Then
            V_55A.Text = 0
            If flg = False Then flg = True : FocusCon = V_55A
        Else
            V_55A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_55A.Text))
        End If

        '河川合同溝渠_戸吹４号１工区_平成23年ずれ込み
        V_56A.Text = StrConv(V_56A.Text, VbStrConv.Narrow) '半角
        ' Group separators are not required to sit every three digits when parsing. The formatting
        ' then regroups the value correctly, so "12,34,567" is stored back as "1,234,567".
        If Not IsNumeric(V_56A.Text) Then
            V_56A.Text = 0
            If flg = False Then flg = True : FocusCon = V_56A
        Else
            V_56A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_56A.Text))
        End If
        '国土交通省_戸吹４号１工区_平成23年ずれ込み
        V_57A.Text = StrConv(V_57A.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_57A.Text) Then
            V_57A.Text = 0
            If flg = False Then flg = True : FocusCon = V_57A
        Else
            V_57A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_57A.Text))
        End If
        '小字付帯工_戸吹４号２工区_平成23年ずれ込み
        V_58A.Text = StrConv(V_58A.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_58A.Text) Then
            V_58A.Text = 0
            If flg = False Then flg = True : FocusCon = V_58A
        Else
            V_58A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_58A.Text))
        End If
        '小字付帯工_戸吹５号１工区_平成23年ずれ込み
        V_59A.Text = StrConv(V_59A.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_59A.Text) Then
            V_59A.Text = 0
            If flg = False Then flg = True : FocusCon = V_59A
        Else
            V_59A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_59A.Text))
        End If
        '小字付帯工_戸吹５号２工区_平成23年ずれ込み
        V_60A.Text = StrConv(V_60A.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_60A.Text) Then
            V_60A.Text = 0
            If flg = False Then flg = True : FocusCon = V_60A
        Else
            V_60A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_60A.Text))
        End If
        '小字付帯工_戸吹４号１工区_平成26年
        V_121A.Text = StrConv(V_121A.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_121A.Text) Then
            V_121A.Text = 0
            If flg = False Then flg = True : FocusCon = V_121A
        Else
            V_121A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_121A.Text))
        End If
        '小字付帯工_戸吹４号２工区_平成26年
        V_122A.Text = StrConv(V_122A.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_122A.Text) Then
            V_122A.Text = 0
            If flg = False Then flg = True : FocusCon = V_122A
        Else
            V_122A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_122A.Text))
        End If
        '小字付帯工_戸吹５号１工区_平成26年
        V_123A.Text = StrConv(V_123A.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_123A.Text) Then
            V_123A.Text = 0
            If flg = False Then flg = True : FocusCon = V_123A
        Else
            V_123A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_123A.Text))
        End If
        '小字付帯工_戸吹１号１工区_平成24年補正
        V_124A.Text = StrConv(V_124A.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_124A.Text) Then
            V_124A.Text = 0
            If flg = False Then flg = True : FocusCon = V_124A
        Else
            V_124A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_124A.Text))
        End If
        '小字付帯工_戸吹１号２工区_平成24年補正
        V_125A.Text = StrConv(V_125A.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_125A.Text) Then
            V_125A.Text = 0
            If flg = False Then flg = True : FocusCon = V_125A
        Else
            V_125A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_125A.Text))
        End If
        '小字付帯工_戸吹４号１工区_平成23年
        V_126A.Text = StrConv(V_126A.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_126A.Text) Then
            V_126A.Text = 0
            If flg = False Then flg = True : FocusCon = V_126A
        Else
            V_126A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_126A.Text))
        End If
        '小字付帯工_戸吹４号２工区_平成23年ずれ込み
        V_127A.Text = StrConv(V_127A.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_127A.Text) Then
            V_127A.Text = 0
            If flg = False Then flg = True : FocusCon = V_127A
        Else
            V_127A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_127A.Text))
        End If
        '小字付帯工_戸吹５号２工区_平成23年ずれ込み
        V_128A.Text = StrConv(V_128A.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_128A.Text) Then
            V_128A.Text = 0
            If flg = False Then flg = True : FocusCon = V_128A
        Else
            V_128A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_128A.Text))
        End If
        '小字付帯工_戸吹１号２工区_平成24年補正
        V_129A.Text = StrConv(V_129A.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_129A.Text) Then
            V_129A.Text = 0
            If flg = False Then flg = True : FocusCon = V_129A
        Else
            V_129A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_129A.Text))
        End If
        '小字付帯工_戸吹１号１工区_平成24年
        V_130A.Text = StrConv(V_130A.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_130A.Text) Then
            V_130A.Text = 0
            If flg = False Then flg = True : FocusCon = V_130A
        Else
            V_130A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_130A.Text))
        End If

        '施行地区
        V_89.Text = StrConv(V_89.Text, VbStrConv.Narrow) '半角
        ' After this method runs, these boxes hold display text with separators. Code that reads
        ' them afterwards receives strings such as "1,234", not plain digits.
        If Not IsNumeric(V_89.Text) Then
            V_89.Text = 0
            If flg = False Then flg = True : FocusCon = V_89
        Else
            V_89.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_89.Text))
        End If
        '平成２３年３月末増減
        V_91.Text = StrConv(V_91.Text, VbStrConv.Narrow) '半角
        ' Signed values pass, so decreases can be entered: "-1500" is stored as "-1,500", and that
        ' text passes again on the next check.
        If Not IsNumeric(V_91.Text) Then
            V_91.Text = 0
            If flg = False Then flg = True : FocusCon = V_91
        Else
            V_91.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_91.Text))
        End If
        '１４年度末増減
        V_92.Text = StrConv(V_92.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_92.Text) Then
            V_92.Text = 0
            If flg = False Then flg = True : FocusCon = V_92
        Else
            V_92.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_92.Text))
        End If
        '１５年度末増減
        V_93.Text = StrConv(V_93.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_93.Text) Then
            V_93.Text = 0
            If flg = False Then flg = True : FocusCon = V_93
        Else
            V_93.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_93.Text))
        End If
        '２５年度末増減
        V_127.Text = StrConv(V_127.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_127.Text) Then
            V_127.Text = 0
            If flg = False Then flg = True : FocusCon = V_127
        Else
            V_127.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_127.Text))
        End If
        '２６年度末増減
        V_94.Text = StrConv(V_94.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_94.Text) Then
            V_94.Text = 0
            If flg = False Then flg = True : FocusCon = V_94
        Else
            V_94.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_94.Text))
        End If
        '増減理由
        V_901.Text = cm.StrCut(V_901.Text, V_901.MaxLength)
        V_902.Text = cm.StrCut(V_902.Text, V_902.MaxLength)
        V_903.Text = cm.StrCut(V_903.Text, V_903.MaxLength)

        '【参考】始めに戻った箇所から、近隣地区①までの工事費
        V_97A.Text = StrConv(V_97A.Text, VbStrConv.Narrow) '半角
        ' These two numeric boxes are checked after the reason boxes, so they rank last for focus.
        If Not IsNumeric(V_97A.Text) Then
            V_97A.Text = 0
            If flg = False Then flg = True : FocusCon = V_97A
        Else
            V_97A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_97A.Text))
        End If
        '【参考】近隣地区①の工事費
        V_98A.Text = StrConv(V_98A.Text, VbStrConv.Narrow) '半角
        If Not IsNumeric(V_98A.Text) Then
            V_98A.Text = 0
            If flg = False Then flg = True : FocusCon = V_98A
        Else
            V_98A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_98A.Text))
        End If

        ' flg is True only if some numeric box failed. FocusCon was set in the same statement, so
        ' at this point it refers to a box.
        If flg = True Then
            ' One message is raised per call however many boxes failed; each failed box already
            ' reads 0.
            JMsgBox("データチェック", "入力内容を確認して下さい。")
            ' Focus goes to the first failed box in check order, even when later boxes failed too.
            FocusCon.Focus()
            ' Assigning to the function name sets the return value without leaving, so execution
            ' continues to End Function. The boxes keep their rewritten text, including the 0
            ' placed in each failed one.
            Gamen_Check = False
        Else
            ' True means every numeric box parsed, so at this point each one holds grouped integer
            ' text such as "12,345".
            Gamen_Check = True
        End If

    End Function

End Class
End Namespace
