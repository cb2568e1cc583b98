' Normalizes and validates a fixed set of numeric text boxes on a web form page, then passes three
' free-text boxes through cm.StrCut. Gamen_Check handles each numeric box in one pass. It converts
' the value to half-width characters and tests it with the class's own IsNumeric. A valid value is
' rewritten with thousands separators; an invalid one is reset to 0. The first failing box is held
' in a local variable, so once every box is processed a single message is shown and focus moves to
' that box. The Boolean result is the only pass/fail signal, because the boxes are rewritten in
' place either way.
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html

Namespace KLTAN13
Partial Public Class 別N画面31
    Inherits System.Web.UI.Page

    ' Used by Gamen_Check in place of the runtime IsNumeric. It accepts exactly the text that
    ' Decimal.Parse reads with the current culture, so every field that passes can be formatted.
    Private Shared Function IsNumeric(ByVal value As String) As Boolean
        ' The parsed value is discarded; only success matters here, and Gamen_Check parses the
        ' text again with Decimal.Parse when it formats it.
        Dim d As Decimal
        ' This overload uses NumberStyles.Number: leading or trailing white space, one leading or
        ' trailing sign, a decimal point and group separators are accepted, while currency
        ' symbols, parentheses and exponents are not. So "1,234" and " 12 " pass, "1e3" and ""
        ' fail, and a value beyond the Decimal range also fails rather than throwing.
        Return Decimal.TryParse(value, d)
    End Function

    ''' <summary>
    ''' Returns True only when every numeric box holds a parseable number. Every numeric box is
    ''' processed even after one fails, so a failing call still leaves the valid boxes reformatted
    ''' and the invalid ones showing 0.
    ''' </summary>
    Private Function Gamen_Check() As Boolean
        ' Set once by the first failing box and never cleared. It decides the return value and
        ' also guards ErrCtl, so later failures cannot overwrite the remembered box.
        Dim br As Boolean = False
        ' Stays Nothing unless br becomes True, and it is only used under br = True, so the later
        ' Focus call never sees Nothing.
        Dim ErrCtl As TextBox = Nothing

        ' Converting to half-width first lets entries typed with full-width characters pass the
        ' check, e.g. "１，２３４" becomes "1,234", parses, and is shown as "1,234".
        N_2.Text = StrConv(N_2.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_2.Text) Then
            ' The Integer 0 is converted implicitly to the unformatted text "0". An empty box also
            ' lands here, because TryParse fails on "", so blanks count as errors rather than as
            ' zero. The "0" left behind passes on the next submission.
            N_2.Text = 0
            ' This guard keeps the first failure in ErrCtl; without it focus would end up on the
            ' last failing box instead.
            If br = False Then
                br = True
                ErrCtl = N_2
            End If
        Else
            ' The custom format has no decimal places, so fractions are rounded away: "1234.56"
            ' gives "1,235" and "0.4" gives "0", since the trailing 0 forces one digit. Extra
            ' leading digits are still printed, e.g. 12345678901234 gives "12,345,678,901,234".
            ' Format and parse both use the current culture, so the separated text is accepted
            ' again on the next check.
            N_2.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_2.Text))
        End If
        ' Every block below repeats the same narrow, check, then reset-or-format steps for one
        ' box. A change to the rule has to be made in each block to keep the boxes consistent.
        N_3.Text = StrConv(N_3.Text, VbStrConv.Narrow)
        ' White space around a number is accepted by the check and dropped by the formatting, so "
        ' 12 " comes back as "12".
        If Not IsNumeric(N_3.Text) Then
            N_3.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_3
            End If
        Else
            N_3.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_3.Text))
        End If
        N_4.Text = StrConv(N_4.Text, VbStrConv.Narrow)
        ' A sign is kept through parsing and formatting, and a trailing sign is read as a leading
        ' one: "5-" parses as -5 and is shown as "-5".
        If Not IsNumeric(N_4.Text) Then
            N_4.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_4
            End If
        Else
            N_4.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_4.Text))
        End If
        ' Boxes are checked in the order written here, not by the number in their names. That
        ' order alone decides which failing box receives focus.
        N_12.Text = StrConv(N_12.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_12.Text) Then
            N_12.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_12
            End If
        Else
            N_12.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_12.Text))
        End If
        N_13.Text = StrConv(N_13.Text, VbStrConv.Narrow)
        ' A fractional entry is accepted rather than rejected, but it is stored rounded: "1.6" is
        ' rewritten as "2", so the fraction is lost on the page.
        If Not IsNumeric(N_13.Text) Then
            N_13.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_13
            End If
        Else
            N_13.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_13.Text))
        End If
        N_14.Text = StrConv(N_14.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_14.Text) Then
            N_14.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_14
            End If
        Else
            N_14.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_14.Text))
        End If
        N_15.Text = StrConv(N_15.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_15.Text) Then
            N_15.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_15
            End If
        Else
            N_15.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_15.Text))
        End If
        N_22.Text = StrConv(N_22.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_22.Text) Then
            N_22.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_22
            End If
        Else
            N_22.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_22.Text))
        End If
        N_23.Text = StrConv(N_23.Text, VbStrConv.Narrow)
        ' An entry with a currency symbol or in parentheses fails the check under
        ' NumberStyles.Number, so it is replaced by 0 and, if first, gets focus.
        If Not IsNumeric(N_23.Text) Then
            N_23.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_23
            End If
        Else
            N_23.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_23.Text))
        End If
        N_24.Text = StrConv(N_24.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_24.Text) Then
            N_24.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_24
            End If
        Else
            N_24.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_24.Text))
        End If
        N_25.Text = StrConv(N_25.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_25.Text) Then
            N_25.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_25
            End If
        Else
            N_25.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_25.Text))
        End If
        N_32.Text = StrConv(N_32.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_32.Text) Then
            N_32.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_32
            End If
        Else
            N_32.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_32.Text))
        End If
        N_33.Text = StrConv(N_33.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_33.Text) Then
            N_33.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_33
            End If
        Else
            N_33.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_33.Text))
        End If
        N_34.Text = StrConv(N_34.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_34.Text) Then
            N_34.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_34
            End If
        Else
            N_34.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_34.Text))
        End If
        N_35.Text = StrConv(N_35.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_35.Text) Then
            N_35.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_35
            End If
        Else
            N_35.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_35.Text))
        End If
        ' N_42 is a different box from N_42A, which is checked later; each is validated and
        ' formatted on its own.
        N_42.Text = StrConv(N_42.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_42.Text) Then
            N_42.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_42
            End If
        Else
            N_42.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_42.Text))
        End If
        N_43.Text = StrConv(N_43.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_43.Text) Then
            N_43.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_43
            End If
        Else
            N_43.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_43.Text))
        End If
        N_44.Text = StrConv(N_44.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_44.Text) Then
            N_44.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_44
            End If
        Else
            N_44.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_44.Text))
        End If
        N_45.Text = StrConv(N_45.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_45.Text) Then
            N_45.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_45
            End If
        Else
            N_45.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_45.Text))
        End If
        ' This group comes after N_45 and before N_102, so if N_63A and N_102 both fail, focus
        ' goes to N_63A.
        N_61A.Text = StrConv(N_61A.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_61A.Text) Then
            N_61A.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_61A
            End If
        Else
            N_61A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_61A.Text))
        End If
        N_62A.Text = StrConv(N_62A.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_62A.Text) Then
            N_62A.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_62A
            End If
        Else
            N_62A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_62A.Text))
        End If
        N_63A.Text = StrConv(N_63A.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_63A.Text) Then
            N_63A.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_63A
            End If
        Else
            N_63A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_63A.Text))
        End If
        N_64A.Text = StrConv(N_64A.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_64A.Text) Then
            N_64A.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_64A
            End If
        Else
            N_64A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_64A.Text))
        End If
        ' An entry longer than Decimal can hold, such as a thirty-digit number, fails TryParse
        ' here. It is reset to 0 instead of raising an overflow from Decimal.Parse.
        N_102.Text = StrConv(N_102.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_102.Text) Then
            N_102.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_102
            End If
        Else
            N_102.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_102.Text))
        End If
        N_103.Text = StrConv(N_103.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_103.Text) Then
            N_103.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_103
            End If
        Else
            N_103.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_103.Text))
        End If
        N_104.Text = StrConv(N_104.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_104.Text) Then
            N_104.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_104
            End If
        Else
            N_104.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_104.Text))
        End If
        N_105.Text = StrConv(N_105.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_105.Text) Then
            N_105.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_105
            End If
        Else
            N_105.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_105.Text))
        End If
        ' This group runs after N_105, so when N_105 and N_52 are both invalid, focus lands on
        ' N_105 despite the smaller number in the other name.
        N_52.Text = StrConv(N_52.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_52.Text) Then
            N_52.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_52
            End If
        Else
            N_52.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_52.Text))
        End If
        N_53.Text = StrConv(N_53.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_53.Text) Then
            N_53.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_53
            End If
        Else
            N_53.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_53.Text))
        End If
        N_54.Text = StrConv(N_54.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_54.Text) Then
            N_54.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_54
            End If
        Else
            N_54.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_54.Text))
        End If
        N_55.Text = StrConv(N_55.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_55.Text) Then
            N_55.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_55
            End If
        Else
            N_55.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_55.Text))
        End If
        ' N_62 and N_62A, checked earlier, are separate boxes that must both pass; a failure in
        ' either makes the whole check return False.
        N_62.Text = StrConv(N_62.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_62.Text) Then
            N_62.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_62
            End If
        Else
            N_62.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_62.Text))
        End If
        N_63.Text = StrConv(N_63.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_63.Text) Then
            N_63.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_63
            End If
        Else
            N_63.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_63.Text))
        End If
        N_64.Text = StrConv(N_64.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_64.Text) Then
            N_64.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_64
            End If
        Else
            N_64.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_64.Text))
        End If
        N_65.Text = StrConv(N_65.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_65.Text) Then
            N_65.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_65
            End If
        Else
            N_65.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_65.Text))
        End If
        ' The group ending in A and numbered from 41 runs after N_65, so its failures only get
        ' focus when no earlier box has failed.
        N_41A.Text = StrConv(N_41A.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_41A.Text) Then
            N_41A.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_41A
            End If
        Else
            N_41A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_41A.Text))
        End If
        N_42A.Text = StrConv(N_42A.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_42A.Text) Then
            N_42A.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_42A
            End If
        Else
            N_42A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_42A.Text))
        End If
        N_43A.Text = StrConv(N_43A.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_43A.Text) Then
            N_43A.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_43A
            End If
        Else
            N_43A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_43A.Text))
        End If
        N_44A.Text = StrConv(N_44A.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_44A.Text) Then
            N_44A.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_44A
            End If
        Else
            N_44A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_44A.Text))
        End If
        N_45A.Text = StrConv(N_45A.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_45A.Text) Then
            N_45A.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_45A
            End If
        Else
            N_45A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_45A.Text))
        End If
        N_46A.Text = StrConv(N_46A.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_46A.Text) Then
            N_46A.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_46A
            End If
        Else
            N_46A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_46A.Text))
        End If
        N_47A.Text = StrConv(N_47A.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_47A.Text) Then
            N_47A.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_47A
            End If
        Else
            N_47A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_47A.Text))
        End If
        N_48A.Text = StrConv(N_48A.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_48A.Text) Then
            N_48A.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_48A
            End If
        Else
            N_48A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_48A.Text))
        End If
        ' Separators typed by the user are accepted as long as the current culture parses them:
        ' "1,000,000" passes and is rewritten unchanged.
        N_109A.Text = StrConv(N_109A.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_109A.Text) Then
            N_109A.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_109A
            End If
        Else
            N_109A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_109A.Text))
        End If
        N_110A.Text = StrConv(N_110A.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_110A.Text) Then
            N_110A.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_110A
            End If
        Else
            N_110A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_110A.Text))
        End If
        N_111A.Text = StrConv(N_111A.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_111A.Text) Then
            N_111A.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_111A
            End If
        Else
            N_111A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_111A.Text))
        End If
        N_112A.Text = StrConv(N_112A.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_112A.Text) Then
            N_112A.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_112A
            End If
        Else
            N_112A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_112A.Text))
        End If
        N_113A.Text = StrConv(N_113A.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_113A.Text) Then
            N_113A.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_113A
            End If
        Else
            N_113A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_113A.Text))
        End If
        N_114A.Text = StrConv(N_114A.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_114A.Text) Then
            N_114A.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_114A
            End If
        Else
            N_114A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_114A.Text))
        End If
        N_115A.Text = StrConv(N_115A.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_115A.Text) Then
            N_115A.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_115A
            End If
        Else
            N_115A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_115A.Text))
        End If
        N_116A.Text = StrConv(N_116A.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_116A.Text) Then
            N_116A.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_116A
            End If
        Else
            N_116A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_116A.Text))
        End If
        ' Re-checking an already formatted value gives the same text, e.g. "1,235" stays "1,235",
        ' so running the check on every submission does not drift.
        N_82.Text = StrConv(N_82.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_82.Text) Then
            N_82.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_82
            End If
        Else
            N_82.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_82.Text))
        End If
        N_83.Text = StrConv(N_83.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_83.Text) Then
            N_83.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_83
            End If
        Else
            N_83.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_83.Text))
        End If
        N_84.Text = StrConv(N_84.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_84.Text) Then
            N_84.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_84
            End If
        Else
            N_84.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_84.Text))
        End If
        N_85.Text = StrConv(N_85.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_85.Text) Then
            N_85.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_85
            End If
        Else
            N_85.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_85.Text))
        End If
        ' N_111 is distinct from N_111A, checked earlier in this method; each has its own block,
        ' and both must pass.
        N_111.Text = StrConv(N_111.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_111.Text) Then
            N_111.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_111
            End If
        Else
            N_111.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_111.Text))
        End If
        N_112.Text = StrConv(N_112.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_112.Text) Then
            N_112.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_112
            End If
        Else
            N_112.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_112.Text))
        End If
        N_113.Text = StrConv(N_113.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_113.Text) Then
            N_113.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_113
            End If
        Else
            N_113.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_113.Text))
        End If
        N_114.Text = StrConv(N_114.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_114.Text) Then
            N_114.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_114
            End If
        Else
            N_114.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_114.Text))
        End If
        N_115.Text = StrConv(N_115.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_115.Text) Then
            N_115.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_115
            End If
        Else
            N_115.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_115.Text))
        End If
        ' The last numeric group starts here; like all the others, its boxes can only set ErrCtl
        ' if nothing above has failed.
        N_101A.Text = StrConv(N_101A.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_101A.Text) Then
            N_101A.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_101A
            End If
        Else
            N_101A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_101A.Text))
        End If
        N_102A.Text = StrConv(N_102A.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_102A.Text) Then
            N_102A.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_102A
            End If
        Else
            N_102A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_102A.Text))
        End If
        N_103A.Text = StrConv(N_103A.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_103A.Text) Then
            N_103A.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_103A
            End If
        Else
            N_103A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_103A.Text))
        End If
        N_104A.Text = StrConv(N_104A.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_104A.Text) Then
            N_104A.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_104A
            End If
        Else
            N_104A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_104A.Text))
        End If
        N_105A.Text = StrConv(N_105A.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_105A.Text) Then
            N_105A.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_105A
            End If
        Else
            N_105A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_105A.Text))
        End If
        N_106A.Text = StrConv(N_106A.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_106A.Text) Then
            N_106A.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_106A
            End If
        Else
            N_106A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_106A.Text))
        End If
        ' Last numeric box. After this block br holds the final result of the numeric checks.
        N_107A.Text = StrConv(N_107A.Text, VbStrConv.Narrow)
        If Not IsNumeric(N_107A.Text) Then
            N_107A.Text = 0
            If br = False Then
                br = True
                ErrCtl = N_107A
            End If
        Else
            N_107A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_107A.Text))
        End If
        ' These three boxes are not checked as numbers. Each one's text and its own MaxLength go
        ' to cm.StrCut and the result is written back. They never set br, so they cannot cause
        ' False or take focus, and they are processed whatever the numeric result.
        N_901.Text = cm.StrCut(N_901.Text, N_901.MaxLength)
        N_902.Text = cm.StrCut(N_902.Text, N_902.MaxLength)
        N_903.Text = cm.StrCut(N_903.Text, N_903.MaxLength)

        ' The message is shown once per call, however many boxes failed.
        If br = True Then
            ' The fixed text does not name a box; moving focus is what points the user at the
            ' first failure.
            JMsgBox("データチェック", "入力内容を確認して下さい。")
            ' ErrCtl is never Nothing here, because it is assigned in the same step that first
            ' sets br to True.
            ErrCtl.Focus()
            ' By now every failing box shows 0 in place of the rejected entry, and every passing
            ' box has been reformatted.
            Return False
        End If

        ' Reached only when no numeric box failed, so every numeric box now holds its formatted
        ' form.
        Return True
    End Function
End Class
End Namespace
