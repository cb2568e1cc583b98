' Makes a fixed group of input controls on the 別V画面31 page read-only and gives each one the same
' background color. Which group is locked depends on the month of gﾈﾝｹﾞﾂ and on how the year of
' gﾈﾝﾄﾞ compares with the year of gﾈﾝｹﾞﾂ. ReadOnlySet first turns these values into four 0/1
' flags: April or May, each with gﾈﾝﾄﾞ's year either equal to or earlier than gﾈﾝｹﾞﾂ's year. It
' then runs one block of assignments per flag. The month has one value and the two year tests
' cannot both be true, so at most one flag is set and at most one block runs per call.
Namespace KLTAN13
Partial Public Class 別V画面31
    Inherits System.Web.UI.Page



    ''' <summary>
    ''' Only sets ReadOnly to True and never to False, so any control outside the chosen block keeps
    ''' whatever ReadOnly and BackColor it already had. If the month is neither April nor May, or
    ''' gﾈﾝﾄﾞ's year is later than gﾈﾝｹﾞﾂ's year, every flag stays 0 and no control is touched.
    ''' Across the blocks, the 80 controls of the April same-year block split into the 66 of the May
    ''' same-year block and 14 that are locked in May only when gﾈﾝﾄﾞ's year is earlier.
    ''' </summary>
    Private Sub ReadOnlySet()

        ' Both years are kept as strings from ToString("yyyy"), which writes at least four digits.
        ' The later "<" tests therefore compare equal-length digit strings, and character order
        ' then matches numeric order: when gﾈﾝﾄﾞ's year is one lower than gﾈﾝｹﾞﾂ's, its string
        ' sorts first and "<" is true.
        Dim nendo, nendoThisMonth As String
        nendo = gﾈﾝﾄﾞ.ToString("yyyy")
        nendoThisMonth = gﾈﾝｹﾞﾂ.ToString("yyyy")
        ' "MM" pads the month to two digits, so April comes out as "04", not "4". The literal
        ' comparisons with "04" and "05" below depend on that padding.
        Dim mm As String = gﾈﾝｹﾞﾂ.ToString("MM")

        ' Each flag is assigned in both branches of its If below, so all four are definitely 0 or
        ' 1 before the locking blocks run, whatever these initial values are.
        Dim Thisyear, Lastyear As Integer
        Dim Thisyear2, Lastyear2 As Integer

        Thisyear = 0
        Lastyear = 0
        Thisyear2 = 0
        Lastyear2 = 0

        ' April with the same year in both values. `And` evaluates both comparisons, which is
        ' harmless here because neither has side effects.
        If mm = "04" And nendo = nendoThisMonth Then
            Thisyear = 1
        Else
            Thisyear = 0
        End If

        ' April with gﾈﾝﾄﾞ's year earlier than gﾈﾝｹﾞﾂ's year. When gﾈﾝﾄﾞ's year is later, neither
        ' this flag nor Thisyear is set.
        If mm = "04" And nendo < nendoThisMonth Then
            Lastyear = 1
        Else
            Lastyear = 0
        End If

        ' May with the same year in both values. This selects a subset of the controls that the
        ' April same-year case locks.
        If mm = "05" And nendo = nendoThisMonth Then
            Thisyear2 = 1
        Else
            Thisyear2 = 0
        End If

        ' May with gﾈﾝﾄﾞ's year earlier than gﾈﾝｹﾞﾂ's year. This selects the controls that the May
        ' same-year case leaves editable, plus V_97A and V_98A.
        If mm = "05" And nendo < nendoThisMonth Then
            Lastyear2 = 1
        Else
            Lastyear2 = 0
        End If

        ' April same-year case: locks 80 controls, the widest set. This is every control in the
        ' May same-year block plus the 14 controls that are locked in May only when gﾈﾝﾄﾞ's year
        ' is earlier. V_97A and V_98A are not part of it.
        If Thisyear = 1 Then

            ' Each control gets the same two assignments, the background from FromHtml with the
            ' same string and then ReadOnly. They set separate properties, so their order within a
            ' pair does not affect the result.
            V_1.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_1.ReadOnly = True
            V_3.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_3.ReadOnly = True
            V_4.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_4.ReadOnly = True
            V_5.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_5.ReadOnly = True
            V_6.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_6.ReadOnly = True
            V_111.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_111.ReadOnly = True
            V_12.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_12.ReadOnly = True
            V_14.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_14.ReadOnly = True
            V_15.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_15.ReadOnly = True
            V_16.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_16.ReadOnly = True
            V_113.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_113.ReadOnly = True
            V_17.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_17.ReadOnly = True
            V_23.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_23.ReadOnly = True
            V_25.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_25.ReadOnly = True
            V_26.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_26.ReadOnly = True
            V_27.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_27.ReadOnly = True
            V_115.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_115.ReadOnly = True
            V_28.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_28.ReadOnly = True
            V_34.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_34.ReadOnly = True
            V_36.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_36.ReadOnly = True
            V_37.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_37.ReadOnly = True
            V_38.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_38.ReadOnly = True
            V_117.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_117.ReadOnly = True
            V_39.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_39.ReadOnly = True
            V_45.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_45.ReadOnly = True
            V_47.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_47.ReadOnly = True
            V_48.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_48.ReadOnly = True
            V_49.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_49.ReadOnly = True
            V_119.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_119.ReadOnly = True
            V_50.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_50.ReadOnly = True
            ' V_61A is the only control of the V_61A to V_65A run that the May same-year block
            ' skips. It is locked in May only under Lastyear2.
            V_61A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_61A.ReadOnly = True
            V_62A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_62A.ReadOnly = True
            V_63A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_63A.ReadOnly = True
            V_64A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_64A.ReadOnly = True
            V_118A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_118A.ReadOnly = True
            V_65A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_65A.ReadOnly = True
            ' V_300 is likewise outside the May same-year block, unlike V_301 through V_305.
            V_300.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_300.ReadOnly = True
            V_301.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_301.ReadOnly = True
            V_302.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_302.ReadOnly = True
            V_303.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_303.ReadOnly = True
            V_304.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_304.ReadOnly = True
            V_305.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_305.ReadOnly = True
            ' V_56 and, further down, V_67 also belong to the 14 controls that move to the
            ' Lastyear2 block in May.
            V_56.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_56.ReadOnly = True
            V_58.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_58.ReadOnly = True
            V_59.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_59.ReadOnly = True
            V_60.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_60.ReadOnly = True
            V_121.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_121.ReadOnly = True
            V_61.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_61.ReadOnly = True
            V_67.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_67.ReadOnly = True
            V_69.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_69.ReadOnly = True
            V_70.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_70.ReadOnly = True
            V_71.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_71.ReadOnly = True
            V_123.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_123.ReadOnly = True
            V_72.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_72.ReadOnly = True
            ' From this run, V_51A and V_56A are the ones the May same-year block leaves out.
            V_51A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_51A.ReadOnly = True
            V_52A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_52A.ReadOnly = True
            V_53A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_53A.ReadOnly = True
            V_54A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_54A.ReadOnly = True
            V_55A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_55A.ReadOnly = True
            V_56A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_56A.ReadOnly = True
            V_57A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_57A.ReadOnly = True
            V_58A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_58A.ReadOnly = True
            V_59A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_59A.ReadOnly = True
            V_60A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_60A.ReadOnly = True
            ' V_121A and V_126A are the ones of this run the May same-year block leaves out. The
            ' rest also appear there.
            V_121A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_121A.ReadOnly = True
            V_122A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_122A.ReadOnly = True
            V_123A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_123A.ReadOnly = True
            V_124A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_124A.ReadOnly = True
            V_125A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_125A.ReadOnly = True
            V_126A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_126A.ReadOnly = True
            V_127A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_127A.ReadOnly = True
            V_128A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_128A.ReadOnly = True
            V_129A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_129A.ReadOnly = True
            V_130A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_130A.ReadOnly = True
            ' V_89 is the last of the 14 controls that the May same-year block skips.
            V_89.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_89.ReadOnly = True
            V_91.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_91.ReadOnly = True
            V_92.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_92.ReadOnly = True
            V_93.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_93.ReadOnly = True
            V_127.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_127.ReadOnly = True
            V_94.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_94.ReadOnly = True
        End If

        ' May same-year case: locks 66 controls, every one of which is also locked in the April
        ' same-year block. Adding a control here without adding it to the April same-year block
        ' would make May lock something that April leaves open.
        If Thisyear2 = 1 Then

            V_3.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_3.ReadOnly = True
            V_4.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_4.ReadOnly = True
            V_5.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_5.ReadOnly = True
            V_111.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_111.ReadOnly = True
            V_6.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_6.ReadOnly = True
            V_14.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_14.ReadOnly = True
            V_15.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_15.ReadOnly = True
            V_16.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_16.ReadOnly = True
            V_113.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_113.ReadOnly = True
            V_17.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_17.ReadOnly = True
            V_25.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_25.ReadOnly = True
            V_26.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_26.ReadOnly = True
            V_27.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_27.ReadOnly = True
            V_115.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_115.ReadOnly = True
            V_28.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_28.ReadOnly = True
            V_36.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_36.ReadOnly = True
            V_37.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_37.ReadOnly = True
            V_38.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_38.ReadOnly = True
            V_117.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_117.ReadOnly = True
            V_39.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_39.ReadOnly = True
            V_47.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_47.ReadOnly = True
            V_48.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_48.ReadOnly = True
            V_49.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_49.ReadOnly = True
            V_119.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_119.ReadOnly = True
            V_50.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_50.ReadOnly = True
            ' This run starts at V_62A because V_61A is handled under Lastyear2 in May.
            V_62A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_62A.ReadOnly = True
            V_63A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_63A.ReadOnly = True
            V_64A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_64A.ReadOnly = True
            V_118A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_118A.ReadOnly = True
            V_65A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_65A.ReadOnly = True
            ' The run starts at V_301 because V_300 is among the controls locked in May only under
            ' Lastyear2.
            V_301.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_301.ReadOnly = True
            V_302.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_302.ReadOnly = True
            V_303.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_303.ReadOnly = True
            V_304.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_304.ReadOnly = True
            V_305.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_305.ReadOnly = True
            V_58.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_58.ReadOnly = True
            V_59.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_59.ReadOnly = True
            V_60.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_60.ReadOnly = True
            V_121.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_121.ReadOnly = True
            V_61.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_61.ReadOnly = True
            V_69.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_69.ReadOnly = True
            V_70.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_70.ReadOnly = True
            V_71.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_71.ReadOnly = True
            V_123.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_123.ReadOnly = True
            V_72.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_72.ReadOnly = True
            ' Again skips V_51A and V_56A, which belong to the Lastyear2 block.
            V_52A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_52A.ReadOnly = True
            V_53A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_53A.ReadOnly = True
            V_54A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_54A.ReadOnly = True
            V_55A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_55A.ReadOnly = True
            V_57A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_57A.ReadOnly = True
            V_58A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_58A.ReadOnly = True
            V_59A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_59A.ReadOnly = True
            V_60A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_60A.ReadOnly = True
            ' Skips V_121A and V_126A, which belong to the Lastyear2 block.
            V_122A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_122A.ReadOnly = True
            V_123A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_123A.ReadOnly = True
            V_124A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_124A.ReadOnly = True
            V_125A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_125A.ReadOnly = True
            V_127A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_127A.ReadOnly = True
            V_128A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_128A.ReadOnly = True
            V_129A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_129A.ReadOnly = True
            V_130A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_130A.ReadOnly = True
            ' Starts at V_91 because V_89 is locked in May only under Lastyear2.
            V_91.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_91.ReadOnly = True
            V_92.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_92.ReadOnly = True
            V_93.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_93.ReadOnly = True
            V_127.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_127.ReadOnly = True
            V_94.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_94.ReadOnly = True
        End If

        ' May with gﾈﾝﾄﾞ's year earlier than gﾈﾝｹﾞﾂ's year: locks exactly the 14 controls the May
        ' same-year block skips, plus V_97A and V_98A. Together with the May same-year list, the
        ' 14 make up the April same-year list, so a control added to one of these lists needs a
        ' matching change to keep that split.
        If Lastyear2 = 1 Then

            V_1.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_1.ReadOnly = True
            V_12.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_12.ReadOnly = True
            V_23.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_23.ReadOnly = True
            V_34.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_34.ReadOnly = True
            V_45.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_45.ReadOnly = True
            V_61A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_61A.ReadOnly = True
            V_300.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_300.ReadOnly = True
            V_56.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_56.ReadOnly = True
            V_67.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_67.ReadOnly = True
            V_51A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_51A.ReadOnly = True
            V_56A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_56A.ReadOnly = True
            V_121A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_121A.ReadOnly = True
            V_126A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_126A.ReadOnly = True
            V_89.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_89.ReadOnly = True
            ' V_97A and V_98A are locked only in the two cases where gﾈﾝﾄﾞ's year is earlier. Both
            ' same-year blocks leave them as they were.
            V_97A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_97A.ReadOnly = True
            V_98A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_98A.ReadOnly = True
        End If

        ' April with gﾈﾝﾄﾞ's year earlier than gﾈﾝｹﾞﾂ's year: only V_97A and V_98A are locked, and
        ' every other control keeps its existing state.
        If Lastyear = 1 Then

            V_97A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_97A.ReadOnly = True
            V_98A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_98A.ReadOnly = True

        End If

    End Sub


End Class
End Namespace
