Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports iTextSharp.text.pdf
Imports iTextSharp.text
Imports System.Math
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.HttpBrowserCapabilities

Namespace KLTAN13
Partial Public Class F_01画面2
    Inherits System.Web.UI.Page

    'フィールド読込メソッド
    Private Function Gamen_Set(ByVal Rd As OdbcDataReader) As Boolean
        ' Fills the screen from the row Rd is on now, so the caller must have called Read and got
        ' True first. Every column named here must be in the result set, or Item throws
        ' IndexOutOfRangeException.
        FC1_011.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_011")), String.Format("{0:###,###,##0}", Rd.Item("tb1_FC1_011")), "0")
        ' Amount fields use one more group of #, which changes nothing in the output, e.g.
        ' 12345678901 -> "12,345,678,901".
        FC1_012.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_012")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_FC1_012")), "0")
        ' Ratio fields round to one decimal, e.g. 1234.56 -> "1,234.6" and 0 -> "0.0". A NULL
        ' column shows "0" with no decimal, so the same screen can show both "0" and "0.0" for
        ' zero.
        FC1_013.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_013")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_013")), "0")
        ' Within every group the six ratio fields are filled in last-digit order 3, 9, 8, 4, 5, 6.
        ' Each line writes only its own control, so the order of these lines can change without
        ' effect.
        FC1_019.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_019")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_019")), "0")
        ' Fields ending in 9 get their value on every screen, including screens 7 and 8. On those
        ' screens ReadOnlySet runs after this and hides them, so the Text is set but not rendered.
        FC1_018.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_018")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_018")), "0")
        ' Page_Load makes FC1_014 read-only before Data_Set calls this, so on that load its value
        ' is for display only. On a postback, ASP.NET ignores the posted value of a read-only
        ' TextBox.
        FC1_014.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_014")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_014")), "0")
        ' Fields ending in 5 are filled even where ReadOnlySet hides them afterwards: screens 1,
        ' 3, 6, 7 and 8, and change types 2 and 3.
        FC1_015.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_015")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_015")), "0")
        ' No column ending in 7 is read in any group. Each group runs 1, 2, 3, 9, 8, 4, 5, 6 and
        ' then takes the text field ending in 0 of the next ten, as FC1_020 closes the FC1_01x
        ' group.
        FC1_016.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_016")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_016")), "0")
        ' Text fields are copied as they are, with no formatting, and a NULL column becomes an
        ' empty string rather than "0".
        FC1_020.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_020")), Rd.Item("tb1_FC1_020"), "")
        ' From here the FC1_01x pattern repeats unchanged for tens 2 to 9. The field ending in 1
        ' uses the count pattern, the one ending in 2 uses the amount pattern, and the other six
        ' use the one-decimal ratio pattern.
        FC1_021.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_021")), String.Format("{0:###,###,##0}", Rd.Item("tb1_FC1_021")), "0")
        ' The integer patterns round any fraction, so an amount of 1234.6 shows "1,235". A
        ' negative value keeps its sign, so -5000 shows "-5,000".
        FC1_022.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_022")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_FC1_022")), "0")
        ' IIf evaluates both of its arguments, so String.Format also runs for a NULL column. With
        ' DBNull it yields an empty string, which IIf then discards in favour of "0".
        FC1_023.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_023")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_023")), "0")
        ' The ratio pattern adds a decimal place to whole numbers too, so an integer column
        ' holding 5 shows "5.0".
        FC1_029.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_029")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_029")), "0")
        FC1_028.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_028")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_028")), "0")
        FC1_024.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_024")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_024")), "0")
        FC1_025.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_025")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_025")), "0")
        FC1_026.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_026")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_026")), "0")
        ' IIf returns Object, so a text column reaches Text through late-bound conversion. A
        ' numeric value stored there would show in its plain ToString form, with no grouping.
        FC1_030.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_030")), Rd.Item("tb1_FC1_030"), "")
        ' Each lookup uses the alias given in Sql_Select_Set, so renaming an alias in only one of
        ' the two places makes Item throw for that field.
        FC1_031.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_031")), String.Format("{0:###,###,##0}", Rd.Item("tb1_FC1_031")), "0")
        FC1_032.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_032")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_FC1_032")), "0")
        FC1_033.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_033")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_033")), "0")
        FC1_039.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_039")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_039")), "0")
        FC1_038.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_038")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_038")), "0")
        FC1_034.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_034")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_034")), "0")
        FC1_035.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_035")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_035")), "0")
        FC1_036.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_036")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_036")), "0")
        ' An empty string and a NULL in a text column both show as an empty box, so the screen
        ' cannot tell the two apart.
        FC1_040.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_040")), Rd.Item("tb1_FC1_040"), "")
        ' The count and amount texts carry group separators, so reading one back with Val stops at
        ' the first comma: Val("1,234") gives 1.
        FC1_041.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_041")), String.Format("{0:###,###,##0}", Rd.Item("tb1_FC1_041")), "0")
        FC1_042.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_042")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_FC1_042")), "0")
        FC1_043.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_043")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_043")), "0")
        FC1_049.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_049")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_049")), "0")
        FC1_048.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_048")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_048")), "0")
        FC1_044.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_044")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_044")), "0")
        FC1_045.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_045")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_045")), "0")
        FC1_046.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_046")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_046")), "0")
        FC1_050.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_050")), Rd.Item("tb1_FC1_050"), "")
        ' The count pattern ends in a 0 placeholder, so a zero shows as "0" rather than an empty
        ' string. The # placeholders add no padding, so 7 shows as "7".
        FC1_051.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_051")), String.Format("{0:###,###,##0}", Rd.Item("tb1_FC1_051")), "0")
        FC1_052.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_052")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_FC1_052")), "0")
        FC1_053.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_053")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_053")), "0")
        FC1_059.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_059")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_059")), "0")
        FC1_058.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_058")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_058")), "0")
        FC1_054.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_054")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_054")), "0")
        FC1_055.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_055")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_055")), "0")
        FC1_056.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_056")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_056")), "0")
        ' Each text field takes the whole column value, and nothing here trims or shortens it.
        FC1_060.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_060")), Rd.Item("tb1_FC1_060"), "")
        FC1_061.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_061")), String.Format("{0:###,###,##0}", Rd.Item("tb1_FC1_061")), "0")
        FC1_062.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_062")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_FC1_062")), "0")
        FC1_063.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_063")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_063")), "0")
        FC1_069.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_069")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_069")), "0")
        FC1_068.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_068")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_068")), "0")
        FC1_064.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_064")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_064")), "0")
        FC1_065.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_065")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_065")), "0")
        FC1_066.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_066")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_066")), "0")
        FC1_070.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_070")), Rd.Item("tb1_FC1_070"), "")
        FC1_071.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_071")), String.Format("{0:###,###,##0}", Rd.Item("tb1_FC1_071")), "0")
        FC1_072.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_072")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_FC1_072")), "0")
        FC1_073.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_073")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_073")), "0")
        FC1_079.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_079")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_079")), "0")
        FC1_078.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_078")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_078")), "0")
        FC1_074.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_074")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_074")), "0")
        FC1_075.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_075")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_075")), "0")
        FC1_076.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_076")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_076")), "0")
        FC1_080.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_080")), Rd.Item("tb1_FC1_080"), "")
        FC1_081.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_081")), String.Format("{0:###,###,##0}", Rd.Item("tb1_FC1_081")), "0")
        FC1_082.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_082")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_FC1_082")), "0")
        FC1_083.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_083")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_083")), "0")
        FC1_089.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_089")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_089")), "0")
        FC1_088.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_088")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_088")), "0")
        FC1_084.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_084")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_084")), "0")
        FC1_085.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_085")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_085")), "0")
        FC1_086.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_086")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_086")), "0")
        ' FC1_090 is the last text field read. No FC1_100 column is selected or filled, so the
        ' FC1_10x group below has no text field.
        FC1_090.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_090")), Rd.Item("tb1_FC1_090"), "")
        ' The count pattern has nine digit places, but longer numbers still print every digit, so
        ' 1234567890 shows "1,234,567,890".
        FC1_091.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_091")), String.Format("{0:###,###,##0}", Rd.Item("tb1_FC1_091")), "0")
        FC1_092.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_092")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_FC1_092")), "0")
        FC1_093.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_093")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_093")), "0")
        FC1_099.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_099")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_099")), "0")
        FC1_098.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_098")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_098")), "0")
        FC1_094.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_094")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_094")), "0")
        FC1_095.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_095")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_095")), "0")
        ' The ratio pattern keeps one decimal and rounds the rest, so 0.96 shows "1.0" and 12.34
        ' shows "12.3".
        FC1_096.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_096")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_096")), "0")
        ' This group has the same count, amount and ratio layout as the ones above, but it has no
        ' text field.
        FC1_101.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_101")), String.Format("{0:###,###,##0}", Rd.Item("tb1_FC1_101")), "0")
        ' Page_Load locks all eight FC1_10x fields on the first load, whatever gikbn1 and gdiv
        ' are, so on that load their values cannot be typed over.
        FC1_102.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_102")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_FC1_102")), "0")
        FC1_103.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_103")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_103")), "0")
        FC1_109.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_109")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_109")), "0")
        FC1_108.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_108")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_108")), "0")
        FC1_104.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_104")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_104")), "0")
        FC1_105.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_105")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_105")), "0")
        ' Apart from tb1_UPDCHK below, this method never reads the selected columns tb1_NENDO,
        ' tb1_DIV, tb1_区分, tb1_TCD and tb1_HCD.
        FC1_106.Text = IIf(Not IsDBNull(Rd.Item("tb1_FC1_106")), String.Format("{0:#,###,###,##0.0}", Rd.Item("tb1_FC1_106")), "0")

        ﾈﾝﾄﾞ.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度"
        ﾈﾝｹﾞﾂ.Text = cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & Val(gﾈﾝｹﾞﾂ.ToString("MM")) & "月"
        計算.Text = cm.GetWareki(DateAdd("m", -2, gﾈﾝｹﾞﾂ).ToString("yyyyMMdd"))

        年月.Text = "  " & cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度" & " : " & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & Val(gﾈﾝｹﾞﾂ.ToString("MM")) & "月 (" & 診療月.Text & ")"

        ' Element 0 is reset here on every load, so nothing left from an earlier load stays in it.
        gupdchk(0) = ""
        ' The change stamp of the row shown is kept so that a later save can check it against the
        ' stored record.
        gupdchk(1) = Rd.Item("tb1_UPDCHK")
        ' The array goes into session under "UpdChk", so it outlives this request. It must be set
        ' after the stamp is read, or the session would hold the previous row's value.
        Session("UpdChk") = gupdchk

        ' This is the only exit, so the result is always True, and a bad or missing column shows
        ' up as an exception.
        Return True
    End Function


End Class
End Namespace
