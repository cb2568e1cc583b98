' Fills this page's labels from the current row of an ODBC data reader. Numeric columns are shown
' with thousands separators, and three text columns are copied unchanged. Header labels are built
' from gﾈﾝﾄﾞ and gﾈﾝｹﾞﾂ through cm.GetWareki, and the treatment-month label takes the month of
' gﾈﾝｹﾞﾂ shifted back three months. The row's update-check value goes into slot 1 of gupdchk, and
' that array is put into Session under "UpdChk". Rd must already be positioned on a row, because
' every column is read from the current row without calling Read here.
Imports System.Data.Odbc
Imports KLTAN13.InsCalendarTable

Namespace KLTAN13
Partial Public Class 別V画面32
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Always returns True when it reaches the end. A column name missing from the result set, or a
    ''' value that cannot be converted, raises an exception instead, so callers never see False from
    ''' this method.
    ''' </summary>
    Private Function Gamen_Set(ByVal Rd As System.Data.Odbc.OdbcDataReader) As Boolean
        ' The pattern "###,###,###,##0" groups digits in threes and forces at least one digit, so
        ' 1234567 shows as "1,234,567" and 0 shows as "0". It has no decimal places, so 12.6 is
        ' rounded to "13". A NULL column also shows "0", which means NULL and zero look the same
        ' on screen. IIf evaluates both branches, so String.Format still runs on DBNull values,
        ' but its result is then discarded.
        V_1.Text = IIf(IsDBNull(Rd("tb1_V_1")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_1")), "0")
        V_3.Text = IIf(IsDBNull(Rd("tb1_V_3")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_3")), "0")
        V_4.Text = IIf(IsDBNull(Rd("tb1_V_4")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_4")), "0")
        V_5.Text = IIf(IsDBNull(Rd("tb1_V_5")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_5")), "0")
        V_6.Text = IIf(IsDBNull(Rd("tb1_V_6")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_6")), "0")
        V_12.Text = IIf(IsDBNull(Rd("tb1_V_12")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_12")), "0")
        V_14.Text = IIf(IsDBNull(Rd("tb1_V_14")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_14")), "0")
        V_15.Text = IIf(IsDBNull(Rd("tb1_V_15")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_15")), "0")
        V_16.Text = IIf(IsDBNull(Rd("tb1_V_16")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_16")), "0")
        V_17.Text = IIf(IsDBNull(Rd("tb1_V_17")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_17")), "0")
        V_23.Text = IIf(IsDBNull(Rd("tb1_V_23")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_23")), "0")
        V_25.Text = IIf(IsDBNull(Rd("tb1_V_25")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_25")), "0")
        V_26.Text = IIf(IsDBNull(Rd("tb1_V_26")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_26")), "0")
        V_27.Text = IIf(IsDBNull(Rd("tb1_V_27")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_27")), "0")
        V_28.Text = IIf(IsDBNull(Rd("tb1_V_28")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_28")), "0")
        ' Every label name is its column name with the "tb1_" prefix removed. Adding a field means
        ' adding both the control and the column under that pairing.
        V_34.Text = IIf(IsDBNull(Rd("tb1_V_34")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_34")), "0")
        V_36.Text = IIf(IsDBNull(Rd("tb1_V_36")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_36")), "0")
        V_37.Text = IIf(IsDBNull(Rd("tb1_V_37")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_37")), "0")
        V_38.Text = IIf(IsDBNull(Rd("tb1_V_38")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_38")), "0")
        V_39.Text = IIf(IsDBNull(Rd("tb1_V_39")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_39")), "0")
        V_45.Text = IIf(IsDBNull(Rd("tb1_V_45")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_45")), "0")
        V_47.Text = IIf(IsDBNull(Rd("tb1_V_47")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_47")), "0")
        V_48.Text = IIf(IsDBNull(Rd("tb1_V_48")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_48")), "0")
        V_49.Text = IIf(IsDBNull(Rd("tb1_V_49")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_49")), "0")
        V_50.Text = IIf(IsDBNull(Rd("tb1_V_50")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_50")), "0")
        ' The A-suffixed columns follow the same NULL-to-"0" and grouping rule as the plain ones.
        ' Their order among these lines does not matter, because each line reads only its own
        ' column.
        V_61A.Text = IIf(IsDBNull(Rd("tb1_V_61A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_61A")), "0")
        V_62A.Text = IIf(IsDBNull(Rd("tb1_V_62A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_62A")), "0")
        V_63A.Text = IIf(IsDBNull(Rd("tb1_V_63A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_63A")), "0")
        V_64A.Text = IIf(IsDBNull(Rd("tb1_V_64A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_64A")), "0")
        V_65A.Text = IIf(IsDBNull(Rd("tb1_V_65A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_65A")), "0")
        V_300.Text = IIf(IsDBNull(Rd("tb1_V_300")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_300")), "0")
        V_301.Text = IIf(IsDBNull(Rd("tb1_V_301")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_301")), "0")
        V_302.Text = IIf(IsDBNull(Rd("tb1_V_302")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_302")), "0")
        V_303.Text = IIf(IsDBNull(Rd("tb1_V_303")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_303")), "0")
        V_305.Text = IIf(IsDBNull(Rd("tb1_V_305")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_305")), "0")
        ' This block repeats the same per-column formatting. None of these lines depends on a
        ' label set earlier in the method.
        V_56.Text = IIf(IsDBNull(Rd("tb1_V_56")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_56")), "0")
        V_58.Text = IIf(IsDBNull(Rd("tb1_V_58")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_58")), "0")
        V_59.Text = IIf(IsDBNull(Rd("tb1_V_59")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_59")), "0")
        V_60.Text = IIf(IsDBNull(Rd("tb1_V_60")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_60")), "0")
        V_61.Text = IIf(IsDBNull(Rd("tb1_V_61")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_61")), "0")
        V_67.Text = IIf(IsDBNull(Rd("tb1_V_67")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_67")), "0")
        V_69.Text = IIf(IsDBNull(Rd("tb1_V_69")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_69")), "0")
        V_70.Text = IIf(IsDBNull(Rd("tb1_V_70")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_70")), "0")
        V_71.Text = IIf(IsDBNull(Rd("tb1_V_71")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_71")), "0")
        V_72.Text = IIf(IsDBNull(Rd("tb1_V_72")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_72")), "0")
        V_51A.Text = IIf(IsDBNull(Rd("tb1_V_51A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_51A")), "0")
        V_52A.Text = IIf(IsDBNull(Rd("tb1_V_52A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_52A")), "0")
        V_53A.Text = IIf(IsDBNull(Rd("tb1_V_53A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_53A")), "0")
        V_54A.Text = IIf(IsDBNull(Rd("tb1_V_54A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_54A")), "0")
        V_55A.Text = IIf(IsDBNull(Rd("tb1_V_55A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_55A")), "0")
        V_56A.Text = IIf(IsDBNull(Rd("tb1_V_56A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_56A")), "0")
        V_57A.Text = IIf(IsDBNull(Rd("tb1_V_57A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_57A")), "0")
        V_58A.Text = IIf(IsDBNull(Rd("tb1_V_58A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_58A")), "0")
        V_59A.Text = IIf(IsDBNull(Rd("tb1_V_59A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_59A")), "0")
        V_60A.Text = IIf(IsDBNull(Rd("tb1_V_60A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_60A")), "0")
        ' The 121A to 130A labels are filled exactly like the ones above. A missing column among
        ' them stops the method before the header labels and the update-check value are set.
        V_121A.Text = IIf(IsDBNull(Rd("tb1_V_121A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_121A")), "0")
        V_122A.Text = IIf(IsDBNull(Rd("tb1_V_122A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_122A")), "0")
        V_123A.Text = IIf(IsDBNull(Rd("tb1_V_123A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_123A")), "0")
        V_124A.Text = IIf(IsDBNull(Rd("tb1_V_124A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_124A")), "0")
        V_125A.Text = IIf(IsDBNull(Rd("tb1_V_125A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_125A")), "0")
        V_126A.Text = IIf(IsDBNull(Rd("tb1_V_126A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_126A")), "0")
        V_127A.Text = IIf(IsDBNull(Rd("tb1_V_127A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_127A")), "0")
        V_128A.Text = IIf(IsDBNull(Rd("tb1_V_128A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_128A")), "0")
        V_129A.Text = IIf(IsDBNull(Rd("tb1_V_129A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_129A")), "0")
        V_130A.Text = IIf(IsDBNull(Rd("tb1_V_130A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_130A")), "0")
        ' These are the last numeric columns to be formatted before the plain text columns.
        V_89.Text = IIf(IsDBNull(Rd("tb1_V_89")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_89")), "0")
        V_91.Text = IIf(IsDBNull(Rd("tb1_V_91")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_91")), "0")
        V_92.Text = IIf(IsDBNull(Rd("tb1_V_92")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_92")), "0")
        V_93.Text = IIf(IsDBNull(Rd("tb1_V_93")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_93")), "0")
        V_94.Text = IIf(IsDBNull(Rd("tb1_V_94")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_94")), "0")
        V_91A.Text = IIf(IsDBNull(Rd("tb1_V_91A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_91A")), "0")
        V_92A.Text = IIf(IsDBNull(Rd("tb1_V_92A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_92A")), "0")
        V_93A.Text = IIf(IsDBNull(Rd("tb1_V_93A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_93A")), "0")
        V_94A.Text = IIf(IsDBNull(Rd("tb1_V_94A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_94A")), "0")
        V_96A.Text = IIf(IsDBNull(Rd("tb1_V_96A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_96A")), "0")

        ' The three text columns are assigned without number formatting, and NULL becomes an empty
        ' string instead of "0". IIf returns Object, so the value is converted to String when it
        ' is assigned to Text.
        V_901.Text = IIf(IsDBNull(Rd("tb1_V_901")) = False, Rd("tb1_V_901"), "")
        V_902.Text = IIf(IsDBNull(Rd("tb1_V_902")) = False, Rd("tb1_V_902"), "")
        V_903.Text = IIf(IsDBNull(Rd("tb1_V_903")) = False, Rd("tb1_V_903"), "")

        ﾈﾝﾄﾞ.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度"
        診療月.Text = DateAdd("M", -3, gﾈﾝｹﾞﾂ).ToString.Substring(5, 2)
        年月.Text = "  " & cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度 : " _
                    & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & gﾈﾝｹﾞﾂ.ToString("M月") & " (" & Val(診療月.Text) & "月診療分)"

        ' Unlike the columns above, tb1_TUKI has no DBNull check. This line succeeds only when the
        ' column holds a value that converts to String, and a NULL would raise a cast exception.
        TUKI.Text = Rd("tb1_TUKI")

        ' Slot 0 is cleared on every fill, so a value left there by an earlier load does not
        ' travel with the new row's check value.
        gupdchk(0) = ""
        ' The raw tb1_UPDCHK value is stored unformatted and without a DBNull check. That keeps it
        ' exactly as read from the row, so a later request can compare it against the database.
        gupdchk(1) = Rd("tb1_UPDCHK")
        ' Putting the array into Session keeps it available to later requests from the same user
        ' under the key "UpdChk". It must run after slot 1 is set, or those requests would see the
        ' previous row's value.
        Session("UpdChk") = gupdchk

        ' Reaching this line means every label, the header texts and the session value were all
        ' set from the same row.
        Return True
    End Function

End Class
End Namespace
