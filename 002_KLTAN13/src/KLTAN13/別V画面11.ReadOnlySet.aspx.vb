' Locks page controls of 別V画面11 by making them read-only and giving them one fixed background
' colour. Which controls get locked depends on the year and month of gﾈﾝｹﾞﾂ compared with the year
' of gﾈﾝﾄﾞ, both formatted through ToString with date patterns. ReadOnlySet turns these values
' into four 0/1 flags, and each flag drives one block of assignments. Only months 04 and 05 lock
' anything, and at most one flag is 1 per call. The method only ever sets ReadOnly to True, so any
' control it skips keeps whatever state it already had.
Option Strict On

Namespace KLTAN13
Partial Public Class 別V画面11
    Inherits System.Web.UI.Page

    'ﾈﾝﾌﾟｰ


#Region "ReadOnlySet"
    ''' <summary>
    ''' Reads gﾈﾝﾄﾞ and gﾈﾝｹﾞﾂ as they stand at call time and changes only control properties.
    ''' Calling it again is harmless, because every assignment writes the same colour and True.
    ''' </summary>
    Private Sub ReadOnlySet()

        ' The strings used below are zero-padded: yyyy gives four digits and MM gives two. The
        ' literal tests against "04" and "05" and the ordering test on years both depend on this
        ' padding.
        Dim vﾈﾝ, vﾈﾝｹﾞﾂ, vﾈﾝｹﾞﾂ04, vﾈﾝ04, vﾈﾝｹﾞﾂ05, vﾈﾝ05 As String
        vﾈﾝ = gﾈﾝﾄﾞ.ToString("yyyy")
        ' vﾈﾝｹﾞﾂ and vﾈﾝｹﾞﾂ04 both come from gﾈﾝｹﾞﾂ. The month tested below is therefore always
        ' paired with that value's own year, and only that year is compared with the year of
        ' gﾈﾝﾄﾞ.
        vﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ.ToString("yyyy")
        vﾈﾝｹﾞﾂ04 = gﾈﾝｹﾞﾂ.ToString("MM")

        ' There is one flag per case. ym4 and ym5 mean month 04 or 05 in the same year as vﾈﾝ. y4
        ' and y5 mean month 04 or 05 in a later year than vﾈﾝ.
        Dim ym4, y4, ym5, y5 As Integer

        ' The Else branches below also assign 0, so each flag ends as 0 unless its own condition
        ' holds, whatever happens above.
        ym4 = 0
        y4 = 0
        ym5 = 0
        y5 = 0

        ' And evaluates both sides, but neither side has side effects, so the result matches
        ' AndAlso. For example, if both years format to the same four digits and MM gives "04",
        ' only ym4 becomes 1.
        If vﾈﾝｹﾞﾂ04 = "04" And vﾈﾝ = vﾈﾝｹﾞﾂ Then
            ym4 = 1
        Else
            ym4 = 0
        End If
        ' This compares strings, not numbers. Because both are four-digit strings,
        ' character-by-character order matches numeric order; for example, "0999" < "1000" holds
        ' because '0' sorts before '1'. If gﾈﾝﾄﾞ's year is the later one, no flag is set and
        ' nothing is locked.
        If vﾈﾝｹﾞﾂ04 = "04" And vﾈﾝ < vﾈﾝｹﾞﾂ Then
            y4 = 1
        Else
            y4 = 0
        End If
        ' The month 05 tests mirror the 04 tests. vﾈﾝｹﾞﾂ04 holds a single value, and the years are
        ' either equal or ordered one way, so at most one of the four flags can be 1 and at most
        ' one block below runs.
        If vﾈﾝｹﾞﾂ04 = "05" And vﾈﾝ = vﾈﾝｹﾞﾂ Then
            ym5 = 1
        Else
            ym5 = 0
        End If
        ' A month other than 04 or 05 leaves all four flags at 0, and the method ends without
        ' touching any control.
        If vﾈﾝｹﾞﾂ04 = "05" And vﾈﾝ < vﾈﾝｹﾞﾂ Then
            y5 = 1
        Else
            y5 = 0
        End If

        ' Same-year month 04 locks the widest set. It covers every control that the two month 05
        ' blocks lock between them, except V_97A and V_98A.
        If ym4 = 1 Then
            ' Each control gets the colour first and then ReadOnly. The pair repeats per control
            ' with the same literal, so changing the shade means editing every occurrence in all
            ' four blocks. ColorTranslator.FromHtml parses the string again on each call.
            V_1.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_1.ReadOnly = True
            V_3.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_3.ReadOnly = True
            V_4.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_4.ReadOnly = True
            V_5.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_5.ReadOnly = True
            V_6.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_6.ReadOnly = True
            V_111.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_111.ReadOnly = True
            V_12.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_12.ReadOnly = True
            V_14.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_14.ReadOnly = True
            V_15.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_15.ReadOnly = True
            V_16.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_16.ReadOnly = True
            V_113.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_113.ReadOnly = True
            V_17.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_17.ReadOnly = True
            V_23.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_23.ReadOnly = True
            V_25.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_25.ReadOnly = True
            V_26.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_26.ReadOnly = True
            V_27.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_27.ReadOnly = True
            V_115.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_115.ReadOnly = True
            V_28.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_28.ReadOnly = True
            V_34.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_34.ReadOnly = True
            V_36.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_36.ReadOnly = True
            V_37.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_37.ReadOnly = True
            V_38.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_38.ReadOnly = True
            V_117.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_117.ReadOnly = True
            V_39.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_39.ReadOnly = True
            V_45.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_45.ReadOnly = True
            V_47.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_47.ReadOnly = True
            V_48.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_48.ReadOnly = True
            V_49.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_49.ReadOnly = True
            V_119.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_119.ReadOnly = True
            V_50.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_50.ReadOnly = True
            ' V_300 is locked here and again in the later-year month 05 block. V_301 to V_305 are
            ' locked here and again in the same-year month 05 block. Keep that split if this list
            ' changes.
            V_300.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_300.ReadOnly = True
            V_301.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_301.ReadOnly = True
            V_302.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_302.ReadOnly = True
            V_303.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_303.ReadOnly = True
            V_304.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_304.ReadOnly = True
            V_305.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_305.ReadOnly = True
            V_56.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_56.ReadOnly = True
            V_58.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_58.ReadOnly = True
            V_59.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_59.ReadOnly = True
            V_60.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_60.ReadOnly = True
            V_121.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_121.ReadOnly = True
            V_61.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_61.ReadOnly = True
            V_67.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_67.ReadOnly = True
            V_69.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_69.ReadOnly = True
            V_70.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_70.ReadOnly = True
            V_71.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_71.ReadOnly = True
            V_123.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_123.ReadOnly = True
            V_72.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_72.ReadOnly = True
            ' Of the V_51A to V_60A run, V_51A and V_56A are the two that the same-year month 05
            ' block leaves out and the later-year month 05 block picks up.
            V_51A.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_51A.ReadOnly = True
            V_52A.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_52A.ReadOnly = True
            V_53A.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_53A.ReadOnly = True
            V_54A.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_54A.ReadOnly = True
            V_55A.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_55A.ReadOnly = True
            V_56A.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_56A.ReadOnly = True
            V_57A.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_57A.ReadOnly = True
            V_58A.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_58A.ReadOnly = True
            V_59A.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_59A.ReadOnly = True
            V_60A.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_60A.ReadOnly = True
            V_89.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_89.ReadOnly = True
            V_91.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_91.ReadOnly = True
            V_92.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_92.ReadOnly = True
            V_93.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_93.ReadOnly = True
            V_127.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_127.ReadOnly = True
            V_94.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_94.ReadOnly = True

        End If


        ' Same-year month 05 locks the month 04 list minus eleven controls: V_1, V_12, V_23, V_34,
        ' V_45, V_300, V_56, V_67, V_51A, V_56A and V_89. Those eleven stay as they were. Listing
        ' V_111 before V_6 here makes no difference, since each pair is independent.
        If ym5 = 1 Then
            V_3.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_3.ReadOnly = True
            V_4.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_4.ReadOnly = True
            V_5.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_5.ReadOnly = True
            V_111.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_111.ReadOnly = True
            V_6.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_6.ReadOnly = True
            V_14.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_14.ReadOnly = True
            V_15.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_15.ReadOnly = True
            V_16.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_16.ReadOnly = True
            V_113.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_113.ReadOnly = True
            V_17.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_17.ReadOnly = True
            V_25.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_25.ReadOnly = True
            V_26.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_26.ReadOnly = True
            V_27.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_27.ReadOnly = True
            V_115.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_115.ReadOnly = True
            V_28.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_28.ReadOnly = True
            V_36.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_36.ReadOnly = True
            V_37.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_37.ReadOnly = True
            V_38.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_38.ReadOnly = True
            V_117.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_117.ReadOnly = True
            V_39.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_39.ReadOnly = True
            V_47.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_47.ReadOnly = True
            V_48.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_48.ReadOnly = True
            V_49.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_49.ReadOnly = True
            V_119.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_119.ReadOnly = True
            V_50.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_50.ReadOnly = True
            V_301.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_301.ReadOnly = True
            V_302.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_302.ReadOnly = True
            V_303.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_303.ReadOnly = True
            V_304.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_304.ReadOnly = True
            V_305.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_305.ReadOnly = True
            V_58.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_58.ReadOnly = True
            V_59.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_59.ReadOnly = True
            V_60.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_60.ReadOnly = True
            V_121.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_121.ReadOnly = True
            V_61.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_61.ReadOnly = True
            V_69.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_69.ReadOnly = True
            V_70.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_70.ReadOnly = True
            V_71.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_71.ReadOnly = True
            V_123.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_123.ReadOnly = True
            V_72.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_72.ReadOnly = True
            V_52A.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_52A.ReadOnly = True
            V_53A.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_53A.ReadOnly = True
            V_54A.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_54A.ReadOnly = True
            V_55A.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_55A.ReadOnly = True
            V_57A.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_57A.ReadOnly = True
            V_58A.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_58A.ReadOnly = True
            V_59A.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_59A.ReadOnly = True
            V_60A.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_60A.ReadOnly = True
            V_91.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_91.ReadOnly = True
            V_92.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_92.ReadOnly = True
            V_93.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_93.ReadOnly = True
            V_127.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_127.ReadOnly = True
            V_94.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_94.ReadOnly = True
        End If

        ' Later-year month 05 locks exactly those eleven controls plus V_97A and V_98A. Taken
        ' together, this block and the same-year month 05 block cover every control of the month
        ' 04 block plus those two.
        If y5 = 1 Then
            V_1.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_1.ReadOnly = True
            V_12.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_12.ReadOnly = True
            V_23.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_23.ReadOnly = True
            V_34.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_34.ReadOnly = True
            V_45.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_45.ReadOnly = True
            V_300.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_300.ReadOnly = True
            V_56.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_56.ReadOnly = True
            V_67.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_67.ReadOnly = True
            V_51A.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_51A.ReadOnly = True
            V_56A.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_56A.ReadOnly = True
            V_89.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_89.ReadOnly = True
            ' V_97A and V_98A are locked only when gﾈﾝｹﾞﾂ's year is after gﾈﾝﾄﾞ's year: here for
            ' month 05, and in the next block for month 04. Neither same-year block touches them.
            V_97A.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_97A.ReadOnly = True
            V_98A.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_98A.ReadOnly = True
        End If

        ' Later-year month 04 locks only these two controls. Every other control keeps whatever
        ' ReadOnly state and colour it already had.
        If y4 = 1 Then
            V_97A.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_97A.ReadOnly = True
            V_98A.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_98A.ReadOnly = True
        End If
    End Sub
#End Region

End Class
End Namespace
