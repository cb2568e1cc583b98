' Locks input fields on the page according to how the month and year of gﾈﾝｹﾞﾂ relate to the year
' of gﾈﾝﾄﾞ. ReadOnlySet first turns those two values into four 0/1 flags. It then runs one block
' per flag, and each block sets BackColor and ReadOnly = True on a fixed list of V_ controls. The
' flags exclude one another, so at most one block acts on a call. No line here ever sets ReadOnly
' back to False, so any control not in the chosen list keeps the state it had before the call.
Imports System.Drawing

Namespace KLTAN13
Partial Public Class 別V画面21
    Inherits System.Web.UI.Page



    ''' <summary>
    ''' 画面設定
    ''' </summary>
    Private Sub ReadOnlySet()

        ' ncnd_year and kcnd_year hold the four-character year strings that are compared below,
        ' and gnen holds the two-character month string. Each of the four flags ends the method at
        ' 0 or 1 and selects at most one of the four locking blocks.
        Dim ncnd_year As String
        Dim kcnd_year As String
        Dim gnen As String
        Dim G_COMFLG As Integer
        Dim G_COMFLG0 As Integer
        Dim G_MAZEFLG As Integer
        Dim G_MAZEFLG0 As Integer

        '年月の設定
        ncnd_year = gﾈﾝﾄﾞ.ToString("yyyy")
        ' Both years are kept as strings, so the "=" and "<" tests below compare text, not
        ' numbers. For two four-digit year strings, text order matches numeric order: "2023" <
        ' "2024" is True.
        kcnd_year = gﾈﾝｹﾞﾂ.ToString("yyyy")

        ' Only the month of gﾈﾝｹﾞﾂ is read here; the month of gﾈﾝﾄﾞ plays no part. Only "04" and
        ' "05" can raise a flag, so for any other month all four flags stay 0 and the method
        ' changes no control.
        gnen = gﾈﾝｹﾞﾂ.ToString("MM")
        ' These starting zeros are not what decides the result, because each of the four If/Else
        ' blocks below assigns its flag on both branches.
        G_COMFLG = 0
        G_COMFLG0 = 0
        G_MAZEFLG = 0
        G_MAZEFLG0 = 0


        ' April of gﾈﾝｹﾞﾂ with both years equal. For example, gﾈﾝﾄﾞ year "2024" and gﾈﾝｹﾞﾂ
        ' "2024-04" give G_COMFLG = 1 and no other flag.
        If gnen = "04" And ncnd_year = kcnd_year Then
            G_COMFLG = 1
        Else
            G_COMFLG = 0
        End If

        ' April of gﾈﾝｹﾞﾂ with the gﾈﾝﾄﾞ year earlier. For example, "2023" against "2024-04" gives
        ' G_COMFLG0 = 1. If the gﾈﾝﾄﾞ year is later, as with "2025" against "2024-04", none of the
        ' four tests passes and nothing is locked.
        If gnen = "04" And ncnd_year < kcnd_year Then
            G_COMFLG0 = 1
        Else
            G_COMFLG0 = 0
        End If

        ' Same test as G_COMFLG but for May. For example, "2024" against "2024-05" sets only
        ' G_MAZEFLG.
        If gnen = "05" And ncnd_year = kcnd_year Then
            G_MAZEFLG = 1
        Else
            G_MAZEFLG = 0
        End If

        ' Same test as G_COMFLG0 but for May. For example, "2023" against "2024-05" sets only
        ' G_MAZEFLG0. A month cannot be both "04" and "05", and a year cannot be both equal and
        ' smaller, so at most one of the four flags is 1.
        If gnen = "05" And ncnd_year < kcnd_year Then
            G_MAZEFLG0 = 1
        Else
            G_MAZEFLG0 = 0
        End If

        '通常処理年月
        If G_COMFLG = 1 Then
            '1.代表者
            V_1.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            ' The April, same-year case locks the widest list of controls in the method. Each
            ' control gets BackColor and ReadOnly = True as a pair, so the colour shows on screen
            ' which fields are locked. A control added to any list should get both assignments to
            ' keep that link.
            V_1.ReadOnly = True

            '3.納税地（上段）
            V_3.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_3.ReadOnly = True

            '3.納税地（下段）
            V_4.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_4.ReadOnly = True

            '3.電話
            V_5.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_5.ReadOnly = True

            '3.FAX
            V_6.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_6.ReadOnly = True

            '3.個人の方は記入しません
            V_111.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_111.ReadOnly = True

            '4.上の税務署処理１段目
            V_12.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_12.ReadOnly = True

            '4.上の税務署処理１段目（西暦）
            V_14.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_14.ReadOnly = True

            '4.上の税務署処理１段目（月）
            V_15.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_15.ReadOnly = True

            '4.上の税務署処理１段目（日）
            V_16.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_16.ReadOnly = True

            '4.上の税務署処理１段目（和暦年）
            V_113.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_113.ReadOnly = True

            '4.上の税務署処理１段目（暦日）
            V_17.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_17.ReadOnly = True

            '4.上の税務署処理２段目
            V_23.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_23.ReadOnly = True

            '4.上の税務署処理２段目（西暦）
            V_25.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_25.ReadOnly = True

            '4.上の税務署処理２段目（月）
            V_26.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_26.ReadOnly = True

            '4.上の税務署処理２段目（日）
            V_27.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_27.ReadOnly = True

            '4.上の税務署処理２段目（和暦年）
            V_115.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_115.ReadOnly = True

            '4.上の税務署処理２段目（暦日）
            V_28.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_28.ReadOnly = True

            '4.上の税務署処理３段目
            V_34.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_34.ReadOnly = True

            '4.上の税務署処理３段目（西暦）
            V_36.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_36.ReadOnly = True

            '4.上の税務署処理３段目（月）
            V_37.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_37.ReadOnly = True

            '4.上の税務署処理３段目（日）
            V_38.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_38.ReadOnly = True

            '4.上の税務署処理３段目（和暦年）
            V_117.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_117.ReadOnly = True

            '4.上の税務署処理３段目（暦日）
            V_39.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_39.ReadOnly = True

            '5.経理事務担当者
            V_45.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_45.ReadOnly = True

            '5.部署名（上段）
            V_47.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_47.ReadOnly = True

            '5.部署（中段）
            V_48.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_48.ReadOnly = True

            '5.部署（下段）
            V_49.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_49.ReadOnly = True

            '5.電話番号
            V_119.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_119.ReadOnly = True

            '6.所轄税務署長名（上段）
            V_50.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_50.ReadOnly = True

            '6.所轄税務署長名（消費税課・個人課税課）
            V_61A.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            ' V_61A is locked here and in the May earlier-year block, but not in the May same-year
            ' block. The same split applies to V_1, V_12, V_23, V_34, V_45, V_300, V_56, V_67,
            ' V_51A, V_56A and V_89.
            V_61A.ReadOnly = True

            '6.所轄税務署長名（法人課税部門）
            V_62A.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_62A.ReadOnly = True

            '6.所轄税務署長名（資産税課）
            V_63A.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_63A.ReadOnly = True

            '6.所轄税務署長名（徴収課）
            V_64A.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_64A.ReadOnly = True

            '6.所轄税務署長名（上段・規模）
            V_118A.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_118A.ReadOnly = True

            '6.所轄税務署長名（下段・規模）
            V_65A.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_65A.ReadOnly = True

            '7.入力項目（1.異動区分・届出区分）
            V_300.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            ' V_300 is locked together with V_301 to V_305 only in this block. The May same-year
            ' block locks V_301 to V_305 but not V_300.
            V_300.ReadOnly = True

            '7.入力項目（2.提出年月日：年）
            V_301.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_301.ReadOnly = True

            '7.入力項目（2.提出年月日：月）
            V_302.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_302.ReadOnly = True

            '7.入力項目（2.提出年月日：日）
            V_303.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_303.ReadOnly = True

            '7.入力項目（3.課税期間）
            V_304.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_304.ReadOnly = True

            '7.入力項目（部門コード）
            V_305.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_305.ReadOnly = True

            '8.資本金
            V_56.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_56.ReadOnly = True

            '8.事業年度／自（西暦の年）
            V_58.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_58.ReadOnly = True

            '8.事業年度／自（月）
            V_59.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_59.ReadOnly = True

            '8.事業年度／自（日）
            V_60.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_60.ReadOnly = True

            '8.事業年度／自（和暦年）
            V_121.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_121.ReadOnly = True

            '8.事業年度／自（暦日）
            V_61.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_61.ReadOnly = True

            '8.事業年度／至（西暦の年）
            V_67.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            ' V_67 belongs to this April list and to the May earlier-year list, and never to the
            ' May same-year list.
            V_67.ReadOnly = True

            '8.事業年度／至（月）
            V_69.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_69.ReadOnly = True

            '8.事業年度／至（日）
            V_70.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_70.ReadOnly = True

            '8.事業年度／至（和暦年）
            V_71.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_71.ReadOnly = True

            '8.事業年度／至
            V_123.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_123.ReadOnly = True

            '8.事業年度／至（暦日）
            V_72.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_72.ReadOnly = True

            '9.フリガナ（上段）
            V_51A.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_51A.ReadOnly = True

            '9.フリガナ（下段）
            V_52A.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_52A.ReadOnly = True

            '9.会社名等（上段）
            V_53A.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_53A.ReadOnly = True

            '9.会社名等（下段）
            V_54A.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_54A.ReadOnly = True

            '9.個人の方は屋号等（上段）
            V_55A.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_55A.ReadOnly = True

            '9.個人の方は屋号等（下段）
            V_56A.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_56A.ReadOnly = True

            '9.フリガナ（下段）
            V_57A.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_57A.ReadOnly = True

            '9.代表者氏名（上段）
            V_58A.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_58A.ReadOnly = True

            '9.代表者氏名（下段）
            V_59A.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_59A.ReadOnly = True

            '9.(電話番号)
            V_60A.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_60A.ReadOnly = True

            '10.信号参照値
            V_89.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_89.ReadOnly = True

            '10.郵便番号（上段）
            V_91.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_91.ReadOnly = True

            '10.郵便番号（下段）
            V_92.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_92.ReadOnly = True

            '10.納税地（上段）
            V_93.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_93.ReadOnly = True

            '10.納税地（下段）
            V_127.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_127.ReadOnly = True

            '10.納税地（電話番号）
            V_94.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            ' Every control in this April list is locked by exactly one of the two May blocks that
            ' follow. A field added to or removed from this list therefore needs the matching
            ' change in one of those May lists if the two May cases are to stay in step with it.
            V_94.ReadOnly = True

        End If
        '1001は処理なし(任意設定)


        '決算期変更年月
        If G_MAZEFLG = 1 Then
            '3は処理なし
            '4は処理なし

            '5.担当者氏名（上段）
            V_3.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            ' The May, same-year case locks a subset of the April same-year list. It leaves out
            ' V_1, V_12, V_23, V_34, V_45, V_61A, V_300, V_56, V_67, V_51A, V_56A and V_89, which
            ' the May earlier-year block locks instead. Because only one flag is set per call,
            ' those twelve controls are left as they were when this block runs.
            V_3.ReadOnly = True

            '5.担当者氏名（下段）
            V_4.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_4.ReadOnly = True

            '5.電話
            V_5.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_5.ReadOnly = True

            '5.個人の方は記入しません。
            V_111.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_111.ReadOnly = True

            '5.FAX
            V_6.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_6.ReadOnly = True

            '6.上の税務署処理１段目
            V_14.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_14.ReadOnly = True

            '6.上の税務署処理１段目（月）
            V_15.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_15.ReadOnly = True

            '6.上の税務署処理１段目（日）
            V_16.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_16.ReadOnly = True

            '6.上の税務署処理１段目（和暦年）
            V_113.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_113.ReadOnly = True

            '6.上の税務署処理１段目（暦日）
            V_17.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_17.ReadOnly = True

            '6.上の税務署処理２段目（西暦）
            V_25.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_25.ReadOnly = True

            '6.上の税務署処理２段目（月）
            V_26.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_26.ReadOnly = True

            '6.上の税務署処理２段目（日）
            V_27.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_27.ReadOnly = True

            '6.上の税務署処理２段目（和暦年）
            V_115.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_115.ReadOnly = True

            '6.上の税務署処理２段目（暦日）
            V_28.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_28.ReadOnly = True

            '6.上の税務署処理３段目
            V_36.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_36.ReadOnly = True

            '6.上の税務署処理３段目（月）
            V_37.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_37.ReadOnly = True

            '6.上の税務署処理３段目（日）
            V_38.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_38.ReadOnly = True

            '6.上の税務署処理３段目（和暦年）
            V_117.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_117.ReadOnly = True

            '6.上の税務署処理３段目（暦日）
            V_39.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_39.ReadOnly = True

            '7.部署名（上段）
            V_47.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_47.ReadOnly = True

            '7.部署（中段）
            V_48.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_48.ReadOnly = True

            '7.部署（下段）
            V_49.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_49.ReadOnly = True

            '7.電話
            V_119.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_119.ReadOnly = True

            '8は処理なし
            '9は処理なし
            '10.所轄税務署長名（上段）
            V_50.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            ' From the tax-office group, this block locks V_50, V_62A to V_64A, V_118A and V_65A,
            ' and omits V_61A.
            V_50.ReadOnly = True

            '10.所轄税務署長名（消費税課・個人課税課）
            V_62A.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_62A.ReadOnly = True

            '10.所轄税務署長名（法人課税部門）
            V_63A.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_63A.ReadOnly = True

            '10.所轄税務署長名（資産税課）
            V_64A.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_64A.ReadOnly = True

            '10.所轄税務署長名（上段・規模）
            V_118A.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_118A.ReadOnly = True

            '10.所轄税務署長名（下段・規模）
            V_65A.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_65A.ReadOnly = True

            'A1.入力項目（2.提出年月日：年）
            V_301.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            ' From the entry group, only V_301 to V_305 are locked here; V_300 stays as it was.
            V_301.ReadOnly = True

            'A1.入力項目（2.提出年月日：月）
            V_302.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_302.ReadOnly = True

            'A1.入力項目（2.提出年月日：日）
            V_303.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_303.ReadOnly = True

            'A1.入力項目（3.課税期間）
            V_304.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_304.ReadOnly = True

            'A1.入力項目（部門コード）
            V_305.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_305.ReadOnly = True

            'A1はここまで
            '12.事業年度／自（西暦の年）
            V_58.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_58.ReadOnly = True

            '12.事業年度／自（月）
            V_59.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_59.ReadOnly = True

            '12.事業年度／自（日）
            V_60.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_60.ReadOnly = True

            '12.事業年度／自（和暦年）
            V_121.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_121.ReadOnly = True

            '12.事業年度／自（暦日）
            V_61.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_61.ReadOnly = True

            '12.事業年度／至（西暦の年）
            V_69.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_69.ReadOnly = True

            '12.事業年度／至（月）
            V_70.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_70.ReadOnly = True

            '12.事業年度／至（日）
            V_71.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_71.ReadOnly = True

            '12.事業年度／至（和暦年）
            V_123.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_123.ReadOnly = True

            '12.事業年度／至（暦日）
            V_72.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_72.ReadOnly = True

            '13.フリガナ（下段）
            V_52A.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            ' From the name group, V_51A and V_56A are left out here, while V_52A to V_55A and
            ' V_57A to V_60A are locked.
            V_52A.ReadOnly = True

            '13.会社名等（上段）
            V_53A.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_53A.ReadOnly = True

            '13.会社名等（下段）
            V_54A.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_54A.ReadOnly = True

            '13.個人の方は屋号等（上段）
            V_55A.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_55A.ReadOnly = True

            '13.個人の方は屋号等（下段）
            V_57A.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_57A.ReadOnly = True

            '13.代表者氏名（上段）
            V_58A.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_58A.ReadOnly = True

            '13.代表者氏名（下段）
            V_59A.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_59A.ReadOnly = True

            '13.(電話番号)
            V_60A.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_60A.ReadOnly = True

            '14.郵便番号（上段）
            V_91.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            ' V_89 is skipped here, while the postcode, address and phone controls V_91, V_92,
            ' V_93, V_127 and V_94 are locked.
            V_91.ReadOnly = True

            '14.郵便番号（下段）
            V_92.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_92.ReadOnly = True

            '14.納税地（上段）
            V_93.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_93.ReadOnly = True

            '14.納税地（下段）
            V_127.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_127.ReadOnly = True

            '14.納税地（電話番号）
            V_94.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_94.ReadOnly = True

        End If
        '1001は処理なし


        '住所・所属変更年月
        If G_MAZEFLG0 = 1 Then
            '1.代表者
            V_1.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            ' The May, earlier-year case locks exactly the twelve controls that the April list has
            ' and the May same-year list lacks, plus V_97A and V_98A. For example, with "2023"
            ' against "2024-05", V_1 is locked here but V_3 is not touched.
            V_1.ReadOnly = True

            '2.主たる業務
            V_12.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_12.ReadOnly = True

            '3.住所、所属（上段・納税地）
            V_23.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_23.ReadOnly = True

            '3.住所、所属（上段・納税地）
            V_34.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_34.ReadOnly = True

            '4.経理事務担当者
            V_45.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_45.ReadOnly = True

            '5は処理なし
            '6.所轄税務署長名（消費税課・個人課税課）
            V_61A.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            ' V_61A is the only one of the tax-office controls this block locks; V_50, V_62A to
            ' V_64A, V_118A and V_65A are handled only by the two same-year blocks.
            V_61A.ReadOnly = True

            '7.入力項目（1.異動区分・届出区分）
            V_300.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_300.ReadOnly = True

            '8.資本金
            V_56.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_56.ReadOnly = True

            '8.事業年度／至（西暦の年）
            V_67.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_67.ReadOnly = True

            '9.フリガナ（上段）
            V_51A.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_51A.ReadOnly = True

            '9.会社名等（上段）
            V_56A.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_56A.ReadOnly = True

            '10.信号参照値
            V_89.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_89.ReadOnly = True

            '11は処理なし
            '12.住所、所属（上段・納税地）
            V_97A.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            ' V_97A and V_98A appear only in the two earlier-year blocks and never in the April or
            ' May same-year blocks. They are therefore locked whenever the gﾈﾝﾄﾞ year is earlier
            ' and the month is "04" or "05".
            V_97A.ReadOnly = True

            '12.住所、所属（上段・納税地）
            V_98A.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_98A.ReadOnly = True

        End If
        '1001は処理なし


        'その他変更年月
        If G_COMFLG0 = 1 Then
            '12.住所、所属（上段・納税地）
            V_97A.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            ' The April, earlier-year case locks only V_97A and V_98A. For example, with "2023"
            ' against "2024-04", every other control keeps whatever ReadOnly and BackColor it had
            ' before this method ran.
            V_97A.ReadOnly = True

            '12.住所、所属（上段・納税地）
            V_98A.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
            V_98A.ReadOnly = True

        End If
        '1001は処理なし

    End Sub
End Class
End Namespace
