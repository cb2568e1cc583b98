Imports System.Data.Odbc
Imports System.Drawing
Imports System.Web
Imports System.Web.UI

Namespace KLTAN13
Partial Public Class C_01画面2
    Inherits System.Web.UI.Page

#Region "データに画面をセット"

    ''' <summary>
    ''' データに画面をセット
    ''' </summary>
    ''' <param name="Rd">セット元レコード</param>
    ''' <returns>処理結果(True:正常,False:例外エラー)</returns>
    ''' <remarks></remarks>
    Private Function Gamen_Set(ByVal Rd As OdbcDataReader) As Boolean
        '------------- 一覧項目 Start -------------
        CC_011.Text = IIf(Not IsDBNull(Rd("tb1_CC_011")), String.Format("{0:###,###,##0}", Rd("tb1_CC_011")), "0")
        ' The longer pattern only adds '#' placeholders and does not limit the width. Any value
        ' prints with all its digits and comma groups, e.g. 12345678901 gives "12,345,678,901".
        CC_012.Text = IIf(Not IsDBNull(Rd("tb1_CC_012")), String.Format("{0:###,###,###,##0}", Rd("tb1_CC_012")), "0")
        ' Shows one decimal place with comma groups, e.g. 1234.56 gives "1,234.6". A null value
        ' shows "0", not "0.0", so blank rows are narrower than filled ones.
        CC_013.Text = IIf(Not IsDBNull(Rd("tb1_CC_013")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_013")), "0")
        ' The columns go 3, 9, 8, 4, 5, 6 within each group. Each assignment is independent, so
        ' keep the reader column name paired with its control when reordering.
        CC_019.Text = IIf(Not IsDBNull(Rd("tb1_CC_019")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_019")), "0")
        ' The reader must already be on a row: both Data_Set overloads check HasRows and call Read
        ' before calling this method. Each name passed to Rd must match an alias built in
        ' Sql_Select_Set, or the lookup throws. The parameterless Data_Set then shows the message
        ' and returns False, while the other overload logs and rethrows. Boxes filled before the
        ' failing line keep their new text.
        CC_018.Text = IIf(Not IsDBNull(Rd("tb1_CC_018")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_018")), "0")
        ' CC_014 is the only box in this first group that Page_Load itself marks read-only. The
        ' other boxes of the group stay editable unless ReadOnlySet changes them after this method
        ' runs.
        CC_014.Text = IIf(Not IsDBNull(Rd("tb1_CC_014")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_014")), "0")
        ' IIf evaluates both arms before choosing, so String.Format also runs when the value is
        ' null. Formatting DBNull gives an empty string, which is then discarded, so a null column
        ' raises no error here. IIf returns Object, and the assignment converts it to String for
        ' Text.
        CC_015.Text = IIf(Not IsDBNull(Rd("tb1_CC_015")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_015")), "0")
        ' String.Format is called without a format provider, so the separators come from the
        ' current thread culture. Under a culture whose group mark is a period and whose decimal
        ' mark is a comma, 1234.56 shows as "1.234,6".
        CC_016.Text = IIf(Not IsDBNull(Rd("tb1_CC_016")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_016")), "0")
        ' The x0 column is not formatted and shows blank when null, unlike the numeric columns,
        ' which show "0". The reader value goes to Text through implicit conversion.
        CC_020.Text = IIf(Not IsDBNull(Rd("tb1_CC_020")), Rd("tb1_CC_020"), "")
        ' Every group of ten follows the same layout: x1 is a plain integer, x2 uses the wider
        ' integer pattern, x3 to x9 have one decimal, and x0 is text.
        CC_021.Text = IIf(Not IsDBNull(Rd("tb1_CC_021")), String.Format("{0:###,###,##0}", Rd("tb1_CC_021")), "0")
        ' The integer pattern drops any fraction by rounding, so a stored 12.7 shows "13" and
        ' -1234 shows "-1,234". A stored 0 shows "0", which is the same text a null column gets,
        ' so the two cannot be told apart on screen.
        CC_022.Text = IIf(Not IsDBNull(Rd("tb1_CC_022")), String.Format("{0:###,###,###,##0}", Rd("tb1_CC_022")), "0")
        CC_023.Text = IIf(Not IsDBNull(Rd("tb1_CC_023")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_023")), "0")
        ' The "0" before the decimal point keeps a leading zero for small values, so 0.04 shows
        ' "0.0" and 0.96 shows "1.0".
        CC_029.Text = IIf(Not IsDBNull(Rd("tb1_CC_029")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_029")), "0")
        CC_028.Text = IIf(Not IsDBNull(Rd("tb1_CC_028")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_028")), "0")
        CC_024.Text = IIf(Not IsDBNull(Rd("tb1_CC_024")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_024")), "0")
        CC_025.Text = IIf(Not IsDBNull(Rd("tb1_CC_025")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_025")), "0")
        CC_026.Text = IIf(Not IsDBNull(Rd("tb1_CC_026")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_026")), "0")
        CC_030.Text = IIf(Not IsDBNull(Rd("tb1_CC_030")), Rd("tb1_CC_030"), "")
        CC_031.Text = IIf(Not IsDBNull(Rd("tb1_CC_031")), String.Format("{0:###,###,##0}", Rd("tb1_CC_031")), "0")
        CC_032.Text = IIf(Not IsDBNull(Rd("tb1_CC_032")), String.Format("{0:###,###,###,##0}", Rd("tb1_CC_032")), "0")
        CC_033.Text = IIf(Not IsDBNull(Rd("tb1_CC_033")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_033")), "0")
        CC_039.Text = IIf(Not IsDBNull(Rd("tb1_CC_039")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_039")), "0")
        CC_038.Text = IIf(Not IsDBNull(Rd("tb1_CC_038")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_038")), "0")
        CC_034.Text = IIf(Not IsDBNull(Rd("tb1_CC_034")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_034")), "0")
        CC_035.Text = IIf(Not IsDBNull(Rd("tb1_CC_035")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_035")), "0")
        CC_036.Text = IIf(Not IsDBNull(Rd("tb1_CC_036")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_036")), "0")
        ' Page_Load itself marks none of the boxes in groups 2 to 9 read-only. Any read-only
        ' setting for them comes from ReadOnlySet, which Page_Load calls after Data_Set has filled
        ' them here.
        CC_040.Text = IIf(Not IsDBNull(Rd("tb1_CC_040")), Rd("tb1_CC_040"), "")
        CC_041.Text = IIf(Not IsDBNull(Rd("tb1_CC_041")), String.Format("{0:###,###,##0}", Rd("tb1_CC_041")), "0")
        CC_042.Text = IIf(Not IsDBNull(Rd("tb1_CC_042")), String.Format("{0:###,###,###,##0}", Rd("tb1_CC_042")), "0")
        CC_043.Text = IIf(Not IsDBNull(Rd("tb1_CC_043")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_043")), "0")
        CC_049.Text = IIf(Not IsDBNull(Rd("tb1_CC_049")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_049")), "0")
        CC_048.Text = IIf(Not IsDBNull(Rd("tb1_CC_048")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_048")), "0")
        CC_044.Text = IIf(Not IsDBNull(Rd("tb1_CC_044")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_044")), "0")
        CC_045.Text = IIf(Not IsDBNull(Rd("tb1_CC_045")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_045")), "0")
        CC_046.Text = IIf(Not IsDBNull(Rd("tb1_CC_046")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_046")), "0")
        ' Columns are found by alias, not by position, so the SELECT list can keep its own
        ' different order. Adding a box needs both a matching alias in Sql_Select_Set and a line
        ' here, or the lookup fails at run time.
        CC_050.Text = IIf(Not IsDBNull(Rd("tb1_CC_050")), Rd("tb1_CC_050"), "")
        CC_051.Text = IIf(Not IsDBNull(Rd("tb1_CC_051")), String.Format("{0:###,###,##0}", Rd("tb1_CC_051")), "0")
        CC_052.Text = IIf(Not IsDBNull(Rd("tb1_CC_052")), String.Format("{0:###,###,###,##0}", Rd("tb1_CC_052")), "0")
        CC_053.Text = IIf(Not IsDBNull(Rd("tb1_CC_053")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_053")), "0")
        CC_059.Text = IIf(Not IsDBNull(Rd("tb1_CC_059")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_059")), "0")
        CC_058.Text = IIf(Not IsDBNull(Rd("tb1_CC_058")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_058")), "0")
        CC_054.Text = IIf(Not IsDBNull(Rd("tb1_CC_054")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_054")), "0")
        CC_055.Text = IIf(Not IsDBNull(Rd("tb1_CC_055")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_055")), "0")
        CC_056.Text = IIf(Not IsDBNull(Rd("tb1_CC_056")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_056")), "0")
        ' A string value in an x0 column is shown exactly as stored, including any leading or
        ' trailing spaces, because nothing on this path trims or pads it.
        CC_060.Text = IIf(Not IsDBNull(Rd("tb1_CC_060")), Rd("tb1_CC_060"), "")
        CC_061.Text = IIf(Not IsDBNull(Rd("tb1_CC_061")), String.Format("{0:###,###,##0}", Rd("tb1_CC_061")), "0")
        CC_062.Text = IIf(Not IsDBNull(Rd("tb1_CC_062")), String.Format("{0:###,###,###,##0}", Rd("tb1_CC_062")), "0")
        CC_063.Text = IIf(Not IsDBNull(Rd("tb1_CC_063")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_063")), "0")
        CC_069.Text = IIf(Not IsDBNull(Rd("tb1_CC_069")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_069")), "0")
        CC_068.Text = IIf(Not IsDBNull(Rd("tb1_CC_068")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_068")), "0")
        CC_064.Text = IIf(Not IsDBNull(Rd("tb1_CC_064")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_064")), "0")
        CC_065.Text = IIf(Not IsDBNull(Rd("tb1_CC_065")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_065")), "0")
        CC_066.Text = IIf(Not IsDBNull(Rd("tb1_CC_066")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_066")), "0")
        CC_070.Text = IIf(Not IsDBNull(Rd("tb1_CC_070")), Rd("tb1_CC_070"), "")
        ' Once assigned, Text holds the formatted string with grouping commas, not the raw number.
        ' For example, 1234567 becomes "1,234,567".
        CC_071.Text = IIf(Not IsDBNull(Rd("tb1_CC_071")), String.Format("{0:###,###,##0}", Rd("tb1_CC_071")), "0")
        CC_072.Text = IIf(Not IsDBNull(Rd("tb1_CC_072")), String.Format("{0:###,###,###,##0}", Rd("tb1_CC_072")), "0")
        CC_073.Text = IIf(Not IsDBNull(Rd("tb1_CC_073")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_073")), "0")
        CC_079.Text = IIf(Not IsDBNull(Rd("tb1_CC_079")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_079")), "0")
        CC_078.Text = IIf(Not IsDBNull(Rd("tb1_CC_078")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_078")), "0")
        CC_074.Text = IIf(Not IsDBNull(Rd("tb1_CC_074")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_074")), "0")
        CC_075.Text = IIf(Not IsDBNull(Rd("tb1_CC_075")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_075")), "0")
        CC_076.Text = IIf(Not IsDBNull(Rd("tb1_CC_076")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_076")), "0")
        ' A negative figure keeps its sign in front of the grouped digits, so -1234.5 gives
        ' "-1,234.5" under a culture that uses commas for grouping.
        CC_080.Text = IIf(Not IsDBNull(Rd("tb1_CC_080")), Rd("tb1_CC_080"), "")
        CC_081.Text = IIf(Not IsDBNull(Rd("tb1_CC_081")), String.Format("{0:###,###,##0}", Rd("tb1_CC_081")), "0")
        CC_082.Text = IIf(Not IsDBNull(Rd("tb1_CC_082")), String.Format("{0:###,###,###,##0}", Rd("tb1_CC_082")), "0")
        CC_083.Text = IIf(Not IsDBNull(Rd("tb1_CC_083")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_083")), "0")
        CC_089.Text = IIf(Not IsDBNull(Rd("tb1_CC_089")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_089")), "0")
        CC_088.Text = IIf(Not IsDBNull(Rd("tb1_CC_088")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_088")), "0")
        CC_084.Text = IIf(Not IsDBNull(Rd("tb1_CC_084")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_084")), "0")
        CC_085.Text = IIf(Not IsDBNull(Rd("tb1_CC_085")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_085")), "0")
        CC_086.Text = IIf(Not IsDBNull(Rd("tb1_CC_086")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_086")), "0")
        ' Each line looks the column up twice by alias, once for the null check and once for the
        ' value, so both lookups must use the same name.
        CC_090.Text = IIf(Not IsDBNull(Rd("tb1_CC_090")), Rd("tb1_CC_090"), "")
        CC_091.Text = IIf(Not IsDBNull(Rd("tb1_CC_091")), String.Format("{0:###,###,##0}", Rd("tb1_CC_091")), "0")
        CC_092.Text = IIf(Not IsDBNull(Rd("tb1_CC_092")), String.Format("{0:###,###,###,##0}", Rd("tb1_CC_092")), "0")
        CC_093.Text = IIf(Not IsDBNull(Rd("tb1_CC_093")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_093")), "0")
        CC_099.Text = IIf(Not IsDBNull(Rd("tb1_CC_099")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_099")), "0")
        CC_098.Text = IIf(Not IsDBNull(Rd("tb1_CC_098")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_098")), "0")
        CC_094.Text = IIf(Not IsDBNull(Rd("tb1_CC_094")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_094")), "0")
        CC_095.Text = IIf(Not IsDBNull(Rd("tb1_CC_095")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_095")), "0")
        CC_096.Text = IIf(Not IsDBNull(Rd("tb1_CC_096")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_096")), "0")
        ' The last group has only numeric columns and no text column, so there is no CC_110 to
        ' fill.
        CC_101.Text = IIf(Not IsDBNull(Rd("tb1_CC_101")), String.Format("{0:###,###,##0}", Rd("tb1_CC_101")), "0")
        ' Unlike groups 1 to 9, every box in this last group, CC_101 through CC_109, is marked
        ' read-only by Page_Load on the first request.
        CC_102.Text = IIf(Not IsDBNull(Rd("tb1_CC_102")), String.Format("{0:###,###,###,##0}", Rd("tb1_CC_102")), "0")
        CC_103.Text = IIf(Not IsDBNull(Rd("tb1_CC_103")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_103")), "0")
        CC_109.Text = IIf(Not IsDBNull(Rd("tb1_CC_109")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_109")), "0")
        CC_108.Text = IIf(Not IsDBNull(Rd("tb1_CC_108")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_108")), "0")
        CC_104.Text = IIf(Not IsDBNull(Rd("tb1_CC_104")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_104")), "0")
        CC_105.Text = IIf(Not IsDBNull(Rd("tb1_CC_105")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_105")), "0")
        ' After the list, the header lines read gﾈﾝｹﾞﾂ, gﾈﾝﾄﾞ and 診療月.Text, all of which Page_Load
        ' sets before it calls Data_Set, so this method only works after those steps. It also
        ' rewrites 年月. When a row is found, the text built here, with half-width spaces, colon and
        ' parentheses, replaces the full-width version Page_Load built. When no row is found,
        ' Page_Load's text stays and this method does not write Session("UpdChk").
        CC_106.Text = IIf(Not IsDBNull(Rd("tb1_CC_106")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_CC_106")), "0")
        '------------- 一覧項目 End -------------

        '------------- ヘッダ項目 Start -------------
        計算.Text = cm.GetWareki(DateAdd("m", -2, gﾈﾝｹﾞﾂ).ToString("yyyyMMdd"))

        ﾈﾝﾄﾞ.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度"
        ﾈﾝｹﾞﾂ.Text = cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & Val(gﾈﾝｹﾞﾂ.ToString("MM")) & "月"
        年月.Text = "  " & cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度 : " & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & Val(gﾈﾝｹﾞﾂ.ToString("MM")) & "月 (" & 診療月.Text & ")"

        '------------- Hidden項目 Start -------------
        gupdchk(0) = "" '空白セット(更新時 tb3_UPDCHK)

        ' The stamp is taken from the same row as the values shown above. A later save can then
        ' check whether the row changed after it was displayed.
        gupdchk(1) = Rd("tb1_UPDCHK") '現在値セット(更新時 tb1_UPDCHK)

        ' Kept in Session so the stamps are still there on postback when the update runs. Slot 0
        ' stays blank and slot 1 holds the current tb1 stamp.
        Session("UpdChk") = gupdchk
        '------------- Hidden項目 End -------------

        Return True
    End Function

#End Region

End Class
End Namespace
