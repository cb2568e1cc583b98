' Builds one checklist column for each 別表U年 row that matches the given year and the prefecture and
' insurer numbers, and appends it to the ERRCHK array. One query joins each row to NENC05 to fetch
' N0C598. The reader loop then increments OUTCNT, grows ERRCHK by one column and fills it. In each
' column, rows 0 to 5 hold header values and rows 6 to 32 hold the check codes EU00001 to EU00027.
' A code at row k has its left value at k+64, its right value at k+128 and its ○/× verdict at
' k+192. ERRCHK and OUTCNT are not local, so earlier calls' columns stay in place and new ones
' follow them.
#Region "Imports"
Imports System
Imports System.Math
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient

Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.Odbc

#End Region

Namespace KLTAN13
Partial Public Class ClsCheckTan

    ''' <summary>
    ''' ﾁｪｯｸﾘｽﾄ作成(別表U年ﾃﾞｰﾀ)
    ''' </summary>
    ''' <param name="gﾈﾝﾄﾞ">年度</param>
    ''' <param name="gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ">道府県番号</param>
    ''' <param name="gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ">保険者番号</param>
    ''' <returns>True:正常終了</returns>
    Public Function 別UCHK年(ByVal gﾈﾝﾄﾞ As String,
                          ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer,
                          ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer) As Boolean

        ' Declared before the Try so the Finally block can still dispose the reader when the query
        ' or the loop throws.
        Dim da As Odbc.OdbcDataReader = Nothing

        '============================ 変数 ==============================

        Dim strSQL As String = "" 'SQL 

        '============================ ＳＱＬ文============================

        'ＳＱＬの生成

        strSQL = "SELECT "
        ' Each column gets a tb1_ or tb2_ alias, and the loop reads fields only by these aliases,
        ' so renaming an alias here means changing every matching da("...") lookup below.
        strSQL &= " tb1.NENDO   As tb1_NENDO"
        strSQL &= ", tb1.TUKI   As tb1_TUKI"
        strSQL &= ", tb1.TCD    As tb1_TCD"
        strSQL &= ", tb1.HCD    As tb1_HCD"

        ' These are the amount columns used in the first set of checks, from EU00001 to EU00010,
        ' where one column is compared with one other column or with the sum of two.
        strSQL &= ", tb1.U_1    As tb1_U_1"
        strSQL &= ", tb1.U_2    As tb1_U_2"
        strSQL &= ", tb1.U_5    As tb1_U_5"
        strSQL &= ", tb1.U_26   As tb1_U_26"
        strSQL &= ", tb1.U_27   As tb1_U_27"
        strSQL &= ", tb1.U_30   As tb1_U_30"
        strSQL &= ", tb1.U_31   As tb1_U_31"
        strSQL &= ", tb1.U_32   As tb1_U_32"
        strSQL &= ", tb1.U_35   As tb1_U_35"
        strSQL &= ", tb1.U_36   As tb1_U_36"
        strSQL &= ", tb1.U_37   As tb1_U_37"
        strSQL &= ", tb1.U_40   As tb1_U_40"
        strSQL &= ", tb1.U_41   As tb1_U_41"
        strSQL &= ", tb1.U_42   As tb1_U_42"
        strSQL &= ", tb1.U_45   As tb1_U_45"
        strSQL &= ", tb1.U_46   As tb1_U_46"
        strSQL &= ", tb1.U_47   As tb1_U_47"
        strSQL &= ", tb1.U_50   As tb1_U_50"
        strSQL &= ", tb1.U_51   As tb1_U_51"
        strSQL &= ", tb1.U_55   As tb1_U_55"
        strSQL &= ", tb1.U_56   As tb1_U_56"
        strSQL &= ", tb1.U_60   As tb1_U_60"
        strSQL &= ", tb1.U_71   As tb1_U_71"
        strSQL &= ", tb1.U_72   As tb1_U_72"
        strSQL &= ", tb1.U_75   As tb1_U_75"

        ' These columns are the pairs whose sum must not exceed their parent column in EU00011 to
        ' EU00017, for example U_3 plus U_4 against U_2.
        strSQL &= ", tb1.U_3    As tb1_U_3"
        strSQL &= ", tb1.U_4    As tb1_U_4"
        strSQL &= ", tb1.U_28   As tb1_U_28"
        strSQL &= ", tb1.U_29   As tb1_U_29"
        strSQL &= ", tb1.U_33   As tb1_U_33"
        strSQL &= ", tb1.U_34   As tb1_U_34"
        strSQL &= ", tb1.U_38   As tb1_U_38"
        strSQL &= ", tb1.U_39   As tb1_U_39"
        strSQL &= ", tb1.U_43   As tb1_U_43"
        strSQL &= ", tb1.U_44   As tb1_U_44"
        strSQL &= ", tb1.U_48   As tb1_U_48"
        strSQL &= ", tb1.U_49   As tb1_U_49"
        strSQL &= ", tb1.U_73   As tb1_U_73"
        strSQL &= ", tb1.U_74   As tb1_U_74"

        ' U_91 is checked against the sum of eleven columns in EU00018; U_21, U_61 and U_66 appear
        ' only in that sum.
        strSQL &= ", tb1.U_91   As tb1_U_91"
        strSQL &= ", tb1.U_21   As tb1_U_21"
        strSQL &= ", tb1.U_61   As tb1_U_61"
        strSQL &= ", tb1.U_66   As tb1_U_66"

        ' U_92 to U_95 are totals that are each compared with a sum of columns in EU00019 to
        ' EU00022, and with U_2 to U_5 in EU00024 to EU00027.
        strSQL &= ", tb1.U_92   As tb1_U_92"
        strSQL &= ", tb1.U_93   As tb1_U_93"

        strSQL &= ", tb1.U_94   As tb1_U_94"
        strSQL &= ", tb1.U_95   As tb1_U_95"

        ' N0C598 is the only value taken from NENC05 and feeds the equality check EU00001.
        strSQL &= ", tb2.N0C598 As tb2_N0C598"

        strSQL &= " FROM 別表U年 As tb1 "
        ' A LEFT JOIN keeps every 別表U年 row even when NENC05 has no row with the same NENDO, TCD
        ' and HCD; N0C598 is then DBNull and the loop falls back to "0".
        strSQL &= " LEFT JOIN NENC05 As tb2"
        strSQL &= " ON(tb2.NENDO=tb1.NENDO AND tb2.TCD=tb1.TCD AND tb2.HCD=tb1.HCD)"
        ' The year goes in as a quoted literal with each single quote doubled, so a value such as
        ' 2020'A becomes '2020''A'. The two numbers are Integer parameters, so ToString gives
        ' plain digits.
        strSQL &= " where tb1.NENDO='" & Replace(gﾈﾝﾄﾞ, "'", "''") & "' AND tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " AND tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString

        '==========================================================================

        '-----------------------------------------------------------------------
        '       対象データの読み込み
        '-----------------------------------------------------------------------

        '================
        ' 変数宣言
        '================
        別UCHK年 = False

        '===========================
        ' 受診者情報の読み込み
        '===========================
        Try
            ' The reader returned here is the one the loop reads, and is disposed on both the
            ' normal and the exception path.
            da = dbj.ExecuteSql2(strSQL)
            If (da.HasRows()) Then
                While da.Read

                    Dim A_元号年 As Date = da.Item("tb1_NENDO")

                    '===========================
                    ' データセット
                    '===========================
                    Dim aa(1) As String
                    ' int_21 holds the N0C598 value as a number for the EU00001 comparison and its
                    ' display column.
                    Dim int_21 As Decimal

                    'デフォルト値を設定する
                    For i As Integer = 0 To 1
                        ' Both slots start as "0", so a missing or null N0C598 is treated as zero
                        ' rather than left empty; only aa(0) is filled from the data.
                        aa(i) = "0"
                    Next

                    If da.HasRows AndAlso Not IsDBNull(da("tb2_N0C598")) Then
                        aa(0) = da("tb2_N0C598")
                    End If

                    ' Val turns the text into a Double, which is then narrowed into the Decimal;
                    ' the default "0" gives 0.
                    int_21 = Val(aa(0)) + 0

                    ' OUTCNT is bumped before use, so the new row goes in the column at the new
                    ' count, and earlier columns stay below it.
                    OUTCNT = OUTCNT + 1

                    ' Preserve lets only the last dimension change, so the first bound must match
                    ' 400 whenever ERRCHK already exists, or the ReDim fails.
                    ReDim Preserve ERRCHK(400, OUTCNT)

                    ' NENDO is parsed as a date and printed as yyyy/MM/dd; a value that Date.Parse
                    ' cannot read throws and ends the whole call through the Catch.
                    ERRCHK(0, OUTCNT) = Date.Parse(da("tb1_NENDO")).ToString("yyyy/MM/dd") '元号.YYYY年MM月整理番号()

                    ' TUKI may be null, so that header cell becomes an empty string instead of a
                    ' parsed date.
                    If Not IsDBNull(da("tb1_TUKI")) Then
                        ERRCHK(1, OUTCNT) = Date.Parse(da("tb1_TUKI")).ToString("yyyy/MM/dd") '元号.YYYY年MM月整理番号()
                    Else
                        ERRCHK(1, OUTCNT) = "" '元号.YYYY年MM月整理番号()
                    End If

                    ' Rows 2 and 3 copy TCD and HCD straight from the data, not from the
                    ' parameters, although the WHERE clause makes them equal.
                    ERRCHK(2, OUTCNT) = da("tb1_TCD") '都道府県番号()
                    ERRCHK(3, OUTCNT) = da("tb1_HCD") '保険者番号()
                    ERRCHK(4, OUTCNT) = "給付別表Ｕ表" '()
                    ' Row 5 is a fixed 11 on every column this method writes.
                    ERRCHK(5, OUTCNT) = 11 '()
                    ERRCHK(6, OUTCNT) = "EU00001" '()
                    ' The "#,0" format adds thousands separators and drops decimals, so 1234567
                    ' shows as 1,234,567.
                    ERRCHK(70, OUTCNT) = Val(da("tb1_U_1")).ToString("#,0") '(1)医科･計_社旧国保_Ａ_診療費()
                    ERRCHK(134, OUTCNT) = int_21.ToString("#,0") '(1)医科･計_社旧国保_件数()
                    ' EU00001 requires U_1 to equal N0C598 exactly. For example, U_1 = 1500 with
                    ' no NENC05 match gives int_21 = 0 and a verdict of ×.
                    ERRCHK(198, OUTCNT) = If(da("tb1_U_1") = int_21, "○", "×") '(1)医科･計_社旧国保_件数()判定

                    ERRCHK(7, OUTCNT) = "EU00002" '()
                    ERRCHK(71, OUTCNT) = Val(da("tb1_U_1")).ToString("#,0") '(1)医科･計_社旧国保_Ａ_診療費(1)医科･計_社旧国保_Ｂ_療養の給付(再掲)_Ａ_診療費()
                    ' The two fields are added before Val, so the displayed value is their sum:
                    ' U_2 = 800 and U_5 = 200 show as 1,000.
                    ERRCHK(135, OUTCNT) = Val(da("tb1_U_2") + da("tb1_U_5")).ToString("#,0") '(1)医科･計_社旧国保_Ｂ_療養の支給(再掲)_Ｂ_療養の給付()
                    ' EU00002 passes when U_1 is at least U_2 plus U_5. With U_1 = 1000, U_2 = 800
                    ' and U_5 = 200, the sum is 1000 and the verdict is ○; with U_1 = 999 it is ×.
                    ERRCHK(199, OUTCNT) = If(da("tb1_U_1") >= da("tb1_U_2") + da("tb1_U_5"), "○", "×") '(1)医科･計_社旧国保_Ｂ_療養の支給(再掲)_Ｂ_療養の給付()判定


                    ERRCHK(8, OUTCNT) = "EU00003" '()
                    ERRCHK(72, OUTCNT) = Val(da("tb1_U_26")).ToString("#,0") '(2)医科･計_退被_Ａ_診療費(2)医科･計_退被_Ｂ_療養の給付(再掲)_Ａ_診療費()
                    ERRCHK(136, OUTCNT) = Val(da("tb1_U_27") + da("tb1_U_30")).ToString("#,0") '(2)医科･計_退被_Ｂ_療養の支給(再掲)_Ｂ_療養の給付()
                    ERRCHK(200, OUTCNT) = If(da("tb1_U_26") >= da("tb1_U_27") + da("tb1_U_30"), "○", "×") '(2)医科･計_退被_Ｂ_療養の支給(再掲)_Ｂ_療養の給付()判定

                    ERRCHK(9, OUTCNT) = "EU00004" '()
                    ERRCHK(73, OUTCNT) = Val(da("tb1_U_31")).ToString("#,0") '(3)医科･計_退被家_Ａ_診療費(3)医科･計_退被家_Ｂ_療養の給付(再掲)_Ａ_診療費()
                    ERRCHK(137, OUTCNT) = Val(da("tb1_U_32") + da("tb1_U_35")).ToString("#,0") '(3)医科･計_退被家_Ｂ_療養の支給(再掲)_Ｂ_療養の給付()
                    ERRCHK(201, OUTCNT) = If(da("tb1_U_31") >= da("tb1_U_32") + da("tb1_U_35"), "○", "×") '(3)医科･計_退被家_Ｂ_療養の支給(再掲)_Ｂ_療養の給付()判定

                    ERRCHK(10, OUTCNT) = "EU00005" '()
                    ERRCHK(74, OUTCNT) = Val(da("tb1_U_36")).ToString("#,0") '(4)医科･計_後期_Ａ_診療費(4)医科･計_後期_Ｂ_療養の給付(再掲)_Ａ_診療費()
                    ERRCHK(138, OUTCNT) = Val(da("tb1_U_37") + da("tb1_U_40")).ToString("#,0") '(4)医科･計_後期_Ｂ_療養の支給(再掲)_Ｂ_療養の給付()
                    ERRCHK(202, OUTCNT) = If(da("tb1_U_36") >= da("tb1_U_37") + da("tb1_U_40"), "○", "×") '(4)医科･計_後期_Ｂ_療養の支給(再掲)_Ｂ_療養の給付()判定

                    ERRCHK(11, OUTCNT) = "EU00006" '()
                    ERRCHK(75, OUTCNT) = Val(da("tb1_U_41")).ToString("#,0") '(5)医科･計_前高_Ａ_診療費(5)医科･計_前高_Ｂ_療養の給付(再掲)_Ａ_診療費()
                    ERRCHK(139, OUTCNT) = Val(da("tb1_U_42") + da("tb1_U_45")).ToString("#,0") '(5)医科･計_前高_Ｂ_療養の支給(再掲)_Ｂ_療養の給付()
                    ERRCHK(203, OUTCNT) = If(da("tb1_U_41") >= da("tb1_U_42") + da("tb1_U_45"), "○", "×") '(5)医科･計_前高_Ｂ_療養の支給(再掲)_Ｂ_療養の給付()判定

                    ERRCHK(12, OUTCNT) = "EU00007" '()
                    ERRCHK(76, OUTCNT) = Val(da("tb1_U_46")).ToString("#,0") '(6)医科･計_公利_Ａ_診療費(6)医科･計_公利_Ｂ_療養の給付(再掲)_Ａ_診療費()
                    ERRCHK(140, OUTCNT) = Val(da("tb1_U_47") + da("tb1_U_50")).ToString("#,0") '(6)医科･計_公利_Ｂ_療養の支給(再掲)_Ｂ_療養の給付()
                    ERRCHK(204, OUTCNT) = If(da("tb1_U_46") >= da("tb1_U_47") + da("tb1_U_50"), "○", "×") '(6)医科･計_公利_Ｂ_療養の支給(再掲)_Ｂ_療養の給付()判定

                    ERRCHK(13, OUTCNT) = "EU00008" '()
                    ERRCHK(77, OUTCNT) = Val(da("tb1_U_51")).ToString("#,0") '(7)医科･計_国保一般_Ａ_診療費(7)医科･計_国保一般_Ｂ_療養の給付(再掲)_Ａ_診療費()
                    ' EU00008 and EU00009 compare against a single column, unlike the other checks
                    ' in this set, which add two columns.
                    ERRCHK(141, OUTCNT) = Val(da("tb1_U_55")).ToString("#,0") '(7)医科･計_国保一般_Ｂ_療養の支給(再掲)_Ｂ_療養の給付()
                    ERRCHK(205, OUTCNT) = If(da("tb1_U_51") >= da("tb1_U_55"), "○", "×") '(7)医科･計_国保一般_Ｂ_療養の支給(再掲)_Ｂ_療養の給付()判定

                    ERRCHK(14, OUTCNT) = "EU00009" '()
                    ERRCHK(78, OUTCNT) = Val(da("tb1_U_56")).ToString("#,0") '(8)医科･計_国保退職_Ａ_診療費(8)医科･計_国保退職_Ｂ_療養の給付(再掲)_Ａ_診療費()
                    ERRCHK(142, OUTCNT) = Val(da("tb1_U_60")).ToString("#,0") '(8)医科･計_国保退職_Ｂ_療養の支給(再掲)_Ｂ_療養の給付()
                    ERRCHK(206, OUTCNT) = If(da("tb1_U_56") >= da("tb1_U_60"), "○", "×") '(8)医科･計_国保退職_Ｂ_療養の支給(再掲)_Ｂ_療養の給付()判定

                    ERRCHK(15, OUTCNT) = "EU00010" '()
                    ERRCHK(79, OUTCNT) = Val(da("tb1_U_71")).ToString("#,0") '(10)医科･計_老人_Ａ_診療費(10)医科･計_老人_Ｂ_療養の給付(再掲)_Ａ_診療費()
                    ERRCHK(143, OUTCNT) = Val(da("tb1_U_72") + da("tb1_U_75")).ToString("#,0") '(10)医科･計_老人_Ｂ_療養の支給(再掲)_Ｂ_療養の給付()
                    ERRCHK(207, OUTCNT) = If(da("tb1_U_71") >= da("tb1_U_72") + da("tb1_U_75"), "○", "×") '(10)医科･計_老人_Ｂ_療養の支給(再掲)_Ｂ_療養の給付()判定

                    ' EU00011 to EU00017 take a column used as a part in the first set and require
                    ' it to be at least the sum of the next two columns. For example, U_2 = 800
                    ' passes when U_3 + U_4 is 800 or less.
                    ERRCHK(16, OUTCNT) = "EU00011" '()
                    ERRCHK(80, OUTCNT) = Val(da("tb1_U_2")).ToString("#,0") '(1)医科･計_社旧国保_Ｂ_療養の支給(再掲)_Ｂ_療養の給付()
                    ERRCHK(144, OUTCNT) = Val(da("tb1_U_3") + da("tb1_U_4")).ToString("#,0") '(1-1)医科･計_社旧国保_本人_本人()
                    ERRCHK(208, OUTCNT) = If(da("tb1_U_2") >= da("tb1_U_3") + da("tb1_U_4"), "○", "×") '(1-1)医科･計_社旧国保_本人_本人()判定

                    ERRCHK(17, OUTCNT) = "EU00012" '()
                    ERRCHK(81, OUTCNT) = Val(da("tb1_U_27")).ToString("#,0") '(2)医科･計_退被_Ｂ_療養の支給(再掲)_Ｂ_療養の給付()
                    ERRCHK(145, OUTCNT) = Val(da("tb1_U_28") + da("tb1_U_29")).ToString("#,0") '(2-1)医科･計_退被_本人_本人()
                    ERRCHK(209, OUTCNT) = If(da("tb1_U_27") >= da("tb1_U_28") + da("tb1_U_29"), "○", "×") '(2-1)医科･計_退被_本人_本人()判定

                    ERRCHK(18, OUTCNT) = "EU00013" '()
                    ERRCHK(82, OUTCNT) = Val(da("tb1_U_32")).ToString("#,0") '(3)医科･計_退被家_Ｂ_療養の支給(再掲)_Ｂ_療養の給付()
                    ERRCHK(146, OUTCNT) = Val(da("tb1_U_33") + da("tb1_U_34")).ToString("#,0") '(3-1)医科･計_退被家_本人_本人()
                    ERRCHK(210, OUTCNT) = If(da("tb1_U_32") >= da("tb1_U_33") + da("tb1_U_34"), "○", "×") '(3-1)医科･計_退被家_本人_本人()判定

                    ERRCHK(19, OUTCNT) = "EU00014" '()
                    ERRCHK(83, OUTCNT) = Val(da("tb1_U_37")).ToString("#,0") '(4)医科･計_後期_Ｂ_療養の支給(再掲)_Ｂ_療養の給付()
                    ERRCHK(147, OUTCNT) = Val(da("tb1_U_38") + da("tb1_U_39")).ToString("#,0") '(4-1)医科･計_後期_本人_本人()
                    ERRCHK(211, OUTCNT) = If(da("tb1_U_37") >= da("tb1_U_38") + da("tb1_U_39"), "○", "×") '(4-1)医科･計_後期_本人_本人()判定

                    ERRCHK(20, OUTCNT) = "EU00015" '()
                    ERRCHK(84, OUTCNT) = Val(da("tb1_U_42")).ToString("#,0") '(5)医科･計_前高_Ｂ_療養の支給(再掲)_Ｂ_療養の給付()
                    ERRCHK(148, OUTCNT) = Val(da("tb1_U_43") + da("tb1_U_44")).ToString("#,0") '(5-1)医科･計_前高_本人_本人()
                    ERRCHK(212, OUTCNT) = If(da("tb1_U_42") >= da("tb1_U_43") + da("tb1_U_44"), "○", "×") '(5-1)医科･計_前高_本人_本人()判定

                    ERRCHK(21, OUTCNT) = "EU00016" '()
                    ERRCHK(85, OUTCNT) = Val(da("tb1_U_47")).ToString("#,0") '(6)医科･計_公利_Ｂ_療養の支給(再掲)_Ｂ_療養の給付()
                    ERRCHK(149, OUTCNT) = Val(da("tb1_U_48") + da("tb1_U_49")).ToString("#,0") '(6-1)医科･計_公利_本人_本人()
                    ERRCHK(213, OUTCNT) = If(da("tb1_U_47") >= da("tb1_U_48") + da("tb1_U_49"), "○", "×") '(6-1)医科･計_公利_本人_本人()判定

                    ERRCHK(22, OUTCNT) = "EU00017" '()
                    ERRCHK(86, OUTCNT) = Val(da("tb1_U_72")).ToString("#,0") '(10)医科･計_老人_Ｂ_療養の支給(再掲)_Ｂ_療養の給付()
                    ERRCHK(150, OUTCNT) = Val(da("tb1_U_73") + da("tb1_U_74")).ToString("#,0") '(10-1)医科･計_老人_本人_本人()
                    ERRCHK(214, OUTCNT) = If(da("tb1_U_72") >= da("tb1_U_73") + da("tb1_U_74"), "○", "×") '(10-1)医科･計_老人_本人_本人()判定

                    ' EU00018 has no trailing comments; its right value is the sum of U_21, U_26,
                    ' U_31, U_36, U_41, U_46, U_51, U_56, U_61, U_66 and U_71.
                    ERRCHK(23, OUTCNT) = "EU00018"
                    ERRCHK(87, OUTCNT) = Val(da("tb1_U_91")).ToString("#,0")
                    ERRCHK(151, OUTCNT) = Val(da("tb1_U_21") + da("tb1_U_26") + da("tb1_U_31") + da("tb1_U_36") + da("tb1_U_41") + _
                                              da("tb1_U_46") + da("tb1_U_51") + da("tb1_U_56") + da("tb1_U_61") + da("tb1_U_66") + da("tb1_U_71")).ToString("#,0")
                    ' The total checks EU00018 to EU00022 use equality, not ≥, so any difference
                    ' in either direction, even one unit, gives ×.
                    ERRCHK(215, OUTCNT) = If(da("tb1_U_91") = da("tb1_U_21") + da("tb1_U_26") + da("tb1_U_31") + da("tb1_U_36") + da("tb1_U_41") + _
                                             da("tb1_U_46") + da("tb1_U_51") + da("tb1_U_56") + da("tb1_U_61") + da("tb1_U_66") + da("tb1_U_71"), "○", "×")

                    ' EU00019 to EU00021 each add the same six categories, taken at offsets 1, 2
                    ' and 3 from the category base columns 26, 31, 36, 41, 46 and 71.
                    ERRCHK(24, OUTCNT) = "EU00019"
                    ERRCHK(88, OUTCNT) = Val(da("tb1_U_92")).ToString("#,0") '計_Ｂ_療養の給付()
                    ERRCHK(152, OUTCNT) = Val(da("tb1_U_27") + da("tb1_U_32") + da("tb1_U_37") + da("tb1_U_42") + da("tb1_U_47") + da("tb1_U_72")).ToString("#,0") '計_Ｂ_療養の支給(再掲)_Ｂ_療養の給付()
                    ERRCHK(216, OUTCNT) = If(da("tb1_U_92") = da("tb1_U_27") + da("tb1_U_32") + da("tb1_U_37") + da("tb1_U_42") + da("tb1_U_47") + da("tb1_U_72"), "○", "×") '計_Ｂ_療養の支給(再掲)_Ｂ_療養の給付()判定

                    ERRCHK(25, OUTCNT) = "EU00020" '()
                    ERRCHK(89, OUTCNT) = Val(da("tb1_U_93")).ToString("#,0") '計_Ｂ_本人()
                    ERRCHK(153, OUTCNT) = Val(da("tb1_U_28") + da("tb1_U_33") + da("tb1_U_38") + da("tb1_U_43") + da("tb1_U_48") + da("tb1_U_73")).ToString("#,0") '計_Ｂ_本人_本人()
                    ERRCHK(217, OUTCNT) = If(da("tb1_U_93") = da("tb1_U_28") + da("tb1_U_33") + da("tb1_U_38") + da("tb1_U_43") + da("tb1_U_48") + da("tb1_U_73"), "○", "×") '計_Ｂ_本人_本人()判定

                    ERRCHK(26, OUTCNT) = "EU00021" '()
                    ERRCHK(90, OUTCNT) = Val(da("tb1_U_94")).ToString("#,0") '計_Ｂ_家族()
                    ERRCHK(154, OUTCNT) = Val(da("tb1_U_29") + da("tb1_U_34") + da("tb1_U_39") + da("tb1_U_44") + da("tb1_U_49") + da("tb1_U_74")).ToString("#,0") '計_Ｂ_家族_家族()
                    ERRCHK(218, OUTCNT) = If(da("tb1_U_94") = da("tb1_U_29") + da("tb1_U_34") + da("tb1_U_39") + da("tb1_U_44") + da("tb1_U_49") + da("tb1_U_74"), "○", "×") '計_Ｂ_家族_家族()判定

                    ' EU00022 adds eight columns, and unlike the three checks before it, it
                    ' includes U_55 and U_60 from the two single-column checks.
                    ERRCHK(27, OUTCNT) = "EU00022"
                    ERRCHK(91, OUTCNT) = Val(da("tb1_U_95")).ToString("#,0")
                    ERRCHK(155, OUTCNT) = Val(da("tb1_U_30") + da("tb1_U_35") + da("tb1_U_40") + da("tb1_U_45") + da("tb1_U_50") + da("tb1_U_55") + da("tb1_U_60") + da("tb1_U_75")).ToString("#,0")
                    ERRCHK(219, OUTCNT) = If(da("tb1_U_95") = da("tb1_U_30") + da("tb1_U_35") + da("tb1_U_40") + da("tb1_U_45") + da("tb1_U_50") + da("tb1_U_55") + da("tb1_U_60") + da("tb1_U_75"), "○", "×")

                    ' EU00023 to EU00027 compare U_1 to U_5 in order with U_91 to U_95, and each
                    ' passes when the left column is greater than or equal to the right.
                    ERRCHK(28, OUTCNT) = "EU00023"
                    ERRCHK(92, OUTCNT) = Val(da("tb1_U_1")).ToString("#,0")
                    ERRCHK(156, OUTCNT) = Val(da("tb1_U_91")).ToString("#,0")
                    ERRCHK(220, OUTCNT) = If(da("tb1_U_1") >= da("tb1_U_91"), "○", "×")

                    ERRCHK(29, OUTCNT) = "EU00024"
                    ERRCHK(93, OUTCNT) = Val(da("tb1_U_2")).ToString("#,0")
                    ERRCHK(157, OUTCNT) = Val(da("tb1_U_92")).ToString("#,0")
                    ERRCHK(221, OUTCNT) = If(da("tb1_U_2") >= da("tb1_U_92"), "○", "×")

                    ERRCHK(30, OUTCNT) = "EU00025"
                    ERRCHK(94, OUTCNT) = Val(da("tb1_U_3")).ToString("#,0")
                    ERRCHK(158, OUTCNT) = Val(da("tb1_U_93")).ToString("#,0")
                    ERRCHK(222, OUTCNT) = If(da("tb1_U_3") >= da("tb1_U_93"), "○", "×")

                    ERRCHK(31, OUTCNT) = "EU00026"
                    ERRCHK(95, OUTCNT) = Val(da("tb1_U_4")).ToString("#,0")
                    ERRCHK(159, OUTCNT) = Val(da("tb1_U_94")).ToString("#,0")
                    ERRCHK(223, OUTCNT) = If(da("tb1_U_4") >= da("tb1_U_94"), "○", "×")

                    ERRCHK(32, OUTCNT) = "EU00027"
                    ERRCHK(96, OUTCNT) = Val(da("tb1_U_5")).ToString("#,0")
                    ERRCHK(160, OUTCNT) = Val(da("tb1_U_95")).ToString("#,0")
                    ' EU00027 is the last check, so row 224 is the highest row this method writes
                    ' in ERRCHK.
                    ERRCHK(224, OUTCNT) = If(da("tb1_U_5") >= da("tb1_U_95"), "○", "×")

                End While
            End If

            ' Setting da to Nothing after disposing means the Finally block skips a second Dispose
            ' on the normal path.
            da.Dispose()
            da = Nothing

            別UCHK年 = True
        Catch ex As Exception
            ' The new exception keeps the original as InnerException and puts the method name in
            ' front of its message. Failures therefore reach the caller as exceptions, never as a
            ' False result.
            Throw New Exception("別UCHK年 " & ex.Message, ex)
        Finally
            ' This only does work when an exception occurred before the reader was cleared above.
            If Not da Is Nothing Then
                da.Dispose()
            End If
        End Try
    End Function


End Class
End Namespace
