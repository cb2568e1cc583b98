Imports System.Data.Odbc
Imports iTextSharp.text
Imports iTextSharp.text.pdf

Namespace KLTAN13
Partial Public Class F_02画面2
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Fills every figure on the page from the current row of Rd, so the reader must already be
    ''' positioned on a row. Each column is looked up by name, and an unknown name throws, so
    ''' renamed columns break here. It always returns True and has no False path.
    ''' </summary>
    Private Function Gamen_Set(ByVal Rd As OdbcDataReader) As Boolean

        ' IIf evaluates both branches, so String.Format also runs when the column is NULL; only
        ' the chosen result is shown. Counts use grouping with no decimals, so 1234567 shows as
        ' "1,234,567" and 0 shows as "0".
        FC2_011.Text = IIf(Not IsDBNull(Rd("tb1_FC2_011")), String.Format("{0:###,###,##0}", Rd("tb1_FC2_011")), "0")
        ' The extra # placeholders only allow for wider amounts. Digits beyond them still print
        ' with grouping, so 12345678901234 shows as "12,345,678,901,234".
        FC2_012.Text = IIf(Not IsDBNull(Rd("tb1_FC2_012")), String.Format("{0:###,###,###,##0}", Rd("tb1_FC2_012")), "0")
        ' One-decimal values are rounded, so 1234.56 shows as "1,234.6". A stored 0 shows as
        ' "0.0", but NULL falls back to "0", so the page can tell missing from zero.
        FC2_013.Text = IIf(Not IsDBNull(Rd("tb1_FC2_013")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_013")), "0")
        ' The assignment order here (013, 019, 018, 014) is not numeric. Each line reads its own
        ' column by alias and writes its own box, so the lines can be reordered freely, and the
        ' order of the SELECT list has no effect either.
        FC2_019.Text = IIf(Not IsDBNull(Rd("tb1_FC2_019")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_019")), "0")
        ' If a column arrives as a string rather than a number, String.Format ignores the pattern
        ' and prints the text unchanged, because strings take no numeric format.
        FC2_018.Text = IIf(Not IsDBNull(Rd("tb1_FC2_018")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_018")), "0")
        ' Page_Load makes FC2_014 read-only, but that only blocks posted edits. It is still filled
        ' here like its neighbours, so the stored value is displayed.
        FC2_014.Text = IIf(Not IsDBNull(Rd("tb1_FC2_014")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_014")), "0")
        ' Rounding also hides small values: 0.04 shows as "0.0", the same as a stored zero.
        FC2_015.Text = IIf(Not IsDBNull(Rd("tb1_FC2_015")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_015")), "0")
        ' The pattern has no negative section, so the sign is simply prefixed: -1234.5 shows as
        ' "-1,234.5".
        FC2_016.Text = IIf(Not IsDBNull(Rd("tb1_FC2_016")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_016")), "0")
        ' Text columns are copied without formatting. NULL becomes an empty string rather than
        ' "0", unlike the numeric columns.
        FC2_020.Text = IIf(Not IsDBNull(Rd("tb1_FC2_020")), Rd("tb1_FC2_020"), "")
        ' The same three formats repeat for each block of columns: count, amount, then one-decimal
        ' values. Keep new blocks consistent with the first one.
        FC2_021.Text = IIf(Not IsDBNull(Rd("tb1_FC2_021")), String.Format("{0:###,###,##0}", Rd("tb1_FC2_021")), "0")
        ' For counts and amounts, a stored 0 and a NULL both show as "0". Only the one-decimal
        ' columns keep the two apart.
        FC2_022.Text = IIf(Not IsDBNull(Rd("tb1_FC2_022")), String.Format("{0:###,###,###,##0}", Rd("tb1_FC2_022")), "0")
        ' After a postback, the box sends back this grouped, rounded text, such as "1,234.6", not
        ' the raw column value.
        FC2_023.Text = IIf(Not IsDBNull(Rd("tb1_FC2_023")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_023")), "0")
        FC2_029.Text = IIf(Not IsDBNull(Rd("tb1_FC2_029")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_029")), "0")
        FC2_028.Text = IIf(Not IsDBNull(Rd("tb1_FC2_028")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_028")), "0")
        FC2_024.Text = IIf(Not IsDBNull(Rd("tb1_FC2_024")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_024")), "0")
        FC2_025.Text = IIf(Not IsDBNull(Rd("tb1_FC2_025")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_025")), "0")
        FC2_026.Text = IIf(Not IsDBNull(Rd("tb1_FC2_026")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_026")), "0")
        ' IIf returns Object, so the text column reaches Text through VB's late conversion to
        ' String. A non-string column type would appear with its default formatting.
        FC2_030.Text = IIf(Not IsDBNull(Rd("tb1_FC2_030")), Rd("tb1_FC2_030"), "")
        ' Each block repeats the previous block's column set with the tens digit raised by one.
        ' For example, 031 to 036, 039, 038 and 040 follow 021 to 026, 029, 028 and 030. No block
        ' uses a column ending in 7.
        FC2_031.Text = IIf(Not IsDBNull(Rd("tb1_FC2_031")), String.Format("{0:###,###,##0}", Rd("tb1_FC2_031")), "0")
        FC2_032.Text = IIf(Not IsDBNull(Rd("tb1_FC2_032")), String.Format("{0:###,###,###,##0}", Rd("tb1_FC2_032")), "0")
        FC2_033.Text = IIf(Not IsDBNull(Rd("tb1_FC2_033")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_033")), "0")
        FC2_039.Text = IIf(Not IsDBNull(Rd("tb1_FC2_039")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_039")), "0")
        FC2_038.Text = IIf(Not IsDBNull(Rd("tb1_FC2_038")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_038")), "0")
        FC2_034.Text = IIf(Not IsDBNull(Rd("tb1_FC2_034")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_034")), "0")
        FC2_035.Text = IIf(Not IsDBNull(Rd("tb1_FC2_035")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_035")), "0")
        FC2_036.Text = IIf(Not IsDBNull(Rd("tb1_FC2_036")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_036")), "0")
        FC2_040.Text = IIf(Not IsDBNull(Rd("tb1_FC2_040")), Rd("tb1_FC2_040"), "")
        FC2_041.Text = IIf(Not IsDBNull(Rd("tb1_FC2_041")), String.Format("{0:###,###,##0}", Rd("tb1_FC2_041")), "0")
        FC2_042.Text = IIf(Not IsDBNull(Rd("tb1_FC2_042")), String.Format("{0:###,###,###,##0}", Rd("tb1_FC2_042")), "0")
        FC2_043.Text = IIf(Not IsDBNull(Rd("tb1_FC2_043")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_043")), "0")
        FC2_049.Text = IIf(Not IsDBNull(Rd("tb1_FC2_049")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_049")), "0")
        FC2_048.Text = IIf(Not IsDBNull(Rd("tb1_FC2_048")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_048")), "0")
        FC2_044.Text = IIf(Not IsDBNull(Rd("tb1_FC2_044")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_044")), "0")
        FC2_045.Text = IIf(Not IsDBNull(Rd("tb1_FC2_045")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_045")), "0")
        FC2_046.Text = IIf(Not IsDBNull(Rd("tb1_FC2_046")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_046")), "0")
        FC2_050.Text = IIf(Not IsDBNull(Rd("tb1_FC2_050")), Rd("tb1_FC2_050"), "")
        FC2_051.Text = IIf(Not IsDBNull(Rd("tb1_FC2_051")), String.Format("{0:###,###,##0}", Rd("tb1_FC2_051")), "0")
        FC2_052.Text = IIf(Not IsDBNull(Rd("tb1_FC2_052")), String.Format("{0:###,###,###,##0}", Rd("tb1_FC2_052")), "0")
        FC2_053.Text = IIf(Not IsDBNull(Rd("tb1_FC2_053")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_053")), "0")
        FC2_059.Text = IIf(Not IsDBNull(Rd("tb1_FC2_059")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_059")), "0")
        FC2_058.Text = IIf(Not IsDBNull(Rd("tb1_FC2_058")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_058")), "0")
        FC2_054.Text = IIf(Not IsDBNull(Rd("tb1_FC2_054")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_054")), "0")
        FC2_055.Text = IIf(Not IsDBNull(Rd("tb1_FC2_055")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_055")), "0")
        FC2_056.Text = IIf(Not IsDBNull(Rd("tb1_FC2_056")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_056")), "0")
        FC2_060.Text = IIf(Not IsDBNull(Rd("tb1_FC2_060")), Rd("tb1_FC2_060"), "")
        FC2_061.Text = IIf(Not IsDBNull(Rd("tb1_FC2_061")), String.Format("{0:###,###,##0}", Rd("tb1_FC2_061")), "0")
        FC2_062.Text = IIf(Not IsDBNull(Rd("tb1_FC2_062")), String.Format("{0:###,###,###,##0}", Rd("tb1_FC2_062")), "0")
        FC2_063.Text = IIf(Not IsDBNull(Rd("tb1_FC2_063")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_063")), "0")
        FC2_069.Text = IIf(Not IsDBNull(Rd("tb1_FC2_069")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_069")), "0")
        FC2_068.Text = IIf(Not IsDBNull(Rd("tb1_FC2_068")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_068")), "0")
        FC2_064.Text = IIf(Not IsDBNull(Rd("tb1_FC2_064")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_064")), "0")
        FC2_065.Text = IIf(Not IsDBNull(Rd("tb1_FC2_065")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_065")), "0")
        FC2_066.Text = IIf(Not IsDBNull(Rd("tb1_FC2_066")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_066")), "0")
        ' A column missing from the SELECT, or a misspelt alias, throws at its line and stops the
        ' fill. In the parameterless Data_Set, boxes filled before that point keep their new
        ' values and the rest stay empty.
        FC2_070.Text = IIf(Not IsDBNull(Rd("tb1_FC2_070")), Rd("tb1_FC2_070"), "")
        FC2_071.Text = IIf(Not IsDBNull(Rd("tb1_FC2_071")), String.Format("{0:###,###,##0}", Rd("tb1_FC2_071")), "0")
        FC2_072.Text = IIf(Not IsDBNull(Rd("tb1_FC2_072")), String.Format("{0:###,###,###,##0}", Rd("tb1_FC2_072")), "0")
        FC2_073.Text = IIf(Not IsDBNull(Rd("tb1_FC2_073")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_073")), "0")
        FC2_079.Text = IIf(Not IsDBNull(Rd("tb1_FC2_079")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_079")), "0")
        FC2_078.Text = IIf(Not IsDBNull(Rd("tb1_FC2_078")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_078")), "0")
        FC2_074.Text = IIf(Not IsDBNull(Rd("tb1_FC2_074")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_074")), "0")
        ' FC2_075 sits near the end of the SELECT, away from FC2_015 through FC2_065. Because the
        ' reader is indexed by alias, its place in that list does not affect this line.
        FC2_075.Text = IIf(Not IsDBNull(Rd("tb1_FC2_075")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_075")), "0")
        FC2_076.Text = IIf(Not IsDBNull(Rd("tb1_FC2_076")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_076")), "0")
        FC2_080.Text = IIf(Not IsDBNull(Rd("tb1_FC2_080")), Rd("tb1_FC2_080"), "")
        FC2_081.Text = IIf(Not IsDBNull(Rd("tb1_FC2_081")), String.Format("{0:###,###,##0}", Rd("tb1_FC2_081")), "0")
        FC2_082.Text = IIf(Not IsDBNull(Rd("tb1_FC2_082")), String.Format("{0:###,###,###,##0}", Rd("tb1_FC2_082")), "0")
        FC2_083.Text = IIf(Not IsDBNull(Rd("tb1_FC2_083")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_083")), "0")
        FC2_089.Text = IIf(Not IsDBNull(Rd("tb1_FC2_089")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_089")), "0")
        FC2_088.Text = IIf(Not IsDBNull(Rd("tb1_FC2_088")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_088")), "0")
        FC2_084.Text = IIf(Not IsDBNull(Rd("tb1_FC2_084")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_084")), "0")
        FC2_085.Text = IIf(Not IsDBNull(Rd("tb1_FC2_085")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_085")), "0")
        FC2_086.Text = IIf(Not IsDBNull(Rd("tb1_FC2_086")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_086")), "0")
        FC2_090.Text = IIf(Not IsDBNull(Rd("tb1_FC2_090")), Rd("tb1_FC2_090"), "")
        ' The count pattern has nine placeholders and the amount pattern twelve, but longer counts
        ' still print in full, so 1234567890 shows as "1,234,567,890".
        FC2_091.Text = IIf(Not IsDBNull(Rd("tb1_FC2_091")), String.Format("{0:###,###,##0}", Rd("tb1_FC2_091")), "0")
        FC2_092.Text = IIf(Not IsDBNull(Rd("tb1_FC2_092")), String.Format("{0:###,###,###,##0}", Rd("tb1_FC2_092")), "0")
        FC2_093.Text = IIf(Not IsDBNull(Rd("tb1_FC2_093")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_093")), "0")
        FC2_099.Text = IIf(Not IsDBNull(Rd("tb1_FC2_099")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_099")), "0")
        FC2_098.Text = IIf(Not IsDBNull(Rd("tb1_FC2_098")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_098")), "0")
        FC2_094.Text = IIf(Not IsDBNull(Rd("tb1_FC2_094")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_094")), "0")
        FC2_095.Text = IIf(Not IsDBNull(Rd("tb1_FC2_095")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_095")), "0")
        ' Gamen_Set runs only when the query returns a row. When no record matches, every box here
        ' stays empty rather than showing "0", which differs from a row whose columns are NULL.
        FC2_096.Text = IIf(Not IsDBNull(Rd("tb1_FC2_096")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_096")), "0")
        ' This last block has no text column, unlike the blocks above it.
        FC2_101.Text = IIf(Not IsDBNull(Rd("tb1_FC2_101")), String.Format("{0:###,###,##0}", Rd("tb1_FC2_101")), "0")
        ' Page_Load makes FC2_101 through FC2_109 read-only, so this whole block is display-only:
        ' the values formatted here are the ones the user sees.
        FC2_102.Text = IIf(Not IsDBNull(Rd("tb1_FC2_102")), String.Format("{0:###,###,###,##0}", Rd("tb1_FC2_102")), "0")
        FC2_103.Text = IIf(Not IsDBNull(Rd("tb1_FC2_103")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_103")), "0")
        FC2_109.Text = IIf(Not IsDBNull(Rd("tb1_FC2_109")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_109")), "0")
        FC2_108.Text = IIf(Not IsDBNull(Rd("tb1_FC2_108")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_108")), "0")
        FC2_104.Text = IIf(Not IsDBNull(Rd("tb1_FC2_104")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_104")), "0")
        FC2_105.Text = IIf(Not IsDBNull(Rd("tb1_FC2_105")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_105")), "0")
        ' Every name read in this method must appear as an alias in Sql_Select_Set, which builds
        ' the tb1_ prefix from the table alias tb1. The two lists have to change together.
        FC2_106.Text = IIf(Not IsDBNull(Rd("tb1_FC2_106")), String.Format("{0:#,###,###,##0.0}", Rd("tb1_FC2_106")), "0")

        ﾈﾝﾄﾞ.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度"                   '年度
        ﾈﾝｹﾞﾂ.Text = cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & Val(gﾈﾝｹﾞﾂ.ToString("MM")) & "月"                '年月
        計算.Text = cm.GetWareki(DateAdd("m", -2, gﾈﾝｹﾞﾂ).ToString("yyyyMMdd"))
        年月.Text = "  " & cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度 : " & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & Val(gﾈﾝｹﾞﾂ.ToString("MM")) & "月 (" & 診療月.Text & ")"

        ' Slot 0 is cleared and slot 1 holds this row's update token. The session entry is
        ' replaced on every load, so the token kept is always the one from the most recently shown
        ' record.
        gupdchk(0) = ""
        ' This read has no IsDBNull check, unlike the boxes above, and VB cannot convert DBNull to
        ' String, so a NULL token throws here. Otherwise the Object is converted to String as it
        ' is stored. After a successful update, Data_Update replaces slot 1 with its new
        ' timestamp.
        gupdchk(1) = Rd("tb1_UPDCHK")
        ' Any later step that reads "UpdChk" depends on this array layout, with the token in index
        ' 1.
        Session("UpdChk") = gupdchk
        ' Both Data_Set overloads ignore this result, so failures reach them only as exceptions.
        ' The parameterless overload shows the message through JMsgBox; the other one logs the
        ' error and rethrows it.
        Return True

    End Function
End Class
End Namespace
