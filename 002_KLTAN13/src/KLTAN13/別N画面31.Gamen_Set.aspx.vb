Imports System.Data.Odbc
Imports System.Math
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace KLTAN13
Partial Public Class 別N画面31
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Fills every display control from the current row of Rd, so Read must already have returned
    ''' True. Each column is looked up by name, so a missing column throws instead of showing a
    ''' default. Returns True whenever it reaches the end.
    ''' </summary>
    Private Function Gamen_Set(ByVal Rd As OdbcDataReader) As Boolean

        ''前月計算
        N_900.Text = IIf(gﾈﾝｹﾞﾂ < CDate("2002/06/01"), DateAdd("M", -2, gﾈﾝｹﾞﾂ), DateAdd("M", -3, gﾈﾝｹﾞﾂ)).ToString.Substring(5, 2)

        ' Counts use group separators and always keep at least one digit. For example, 1234567
        ' shows as "1,234,567" and 0 shows as "0". A DBNull column shows "0". IIf evaluates both
        ' arms, so the format also runs on the DBNull value, and only the chosen result is kept.
        N_2.Text = IIf(Not IsDBNull(Rd("tb1_N_2")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_2")), "0")
        ' Each line in a group reads the column whose name is the control's name with "tb1_" in
        ' front, so renaming either a control or a column means renaming the other too. Each
        ' column is fetched twice, once for the DBNull test and once for formatting.
        N_3.Text = IIf(Not IsDBNull(Rd("tb1_N_3")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_3")), "0")
        ' IIf returns Object, and assigning it to Text relies on implicit conversion to String.
        ' That conversion is a no-op here because both arms are already strings.
        N_4.Text = IIf(Not IsDBNull(Rd("tb1_N_4")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_4")), "0")
        ' The format only applies to values that can be formatted. A column that comes back as
        ' text is shown unchanged, and a fractional value is rounded to a whole number. For
        ' example, 1234.4 shows as "1,234".
        N_5.Text = IIf(Not IsDBNull(Rd("tb1_N_5")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_5")), "0")

        ' The group separator comes from the current culture. A value with more digits than the
        ' pattern still shows in full, so 1234567890123 shows as "1,234,567,890,123". A negative
        ' value keeps its sign, so -1234 shows as "-1,234".
        N_12.Text = IIf(Not IsDBNull(Rd("tb1_N_12")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_12")), "0")
        N_13.Text = IIf(Not IsDBNull(Rd("tb1_N_13")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_13")), "0")
        N_14.Text = IIf(Not IsDBNull(Rd("tb1_N_14")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_14")), "0")
        N_15.Text = IIf(Not IsDBNull(Rd("tb1_N_15")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_15")), "0")

        ' The order of these groups does not change the result, because each assignment stands
        ' alone. The order only decides which missing column throws first.
        N_22.Text = IIf(Not IsDBNull(Rd("tb1_N_22")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_22")), "0")
        N_23.Text = IIf(Not IsDBNull(Rd("tb1_N_23")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_23")), "0")
        N_24.Text = IIf(Not IsDBNull(Rd("tb1_N_24")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_24")), "0")
        N_25.Text = IIf(Not IsDBNull(Rd("tb1_N_25")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_25")), "0")

        ' The same pattern repeats. Adding a count means adding the control, the column in the
        ' query and a line like these.
        N_32.Text = IIf(Not IsDBNull(Rd("tb1_N_32")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_32")), "0")
        N_33.Text = IIf(Not IsDBNull(Rd("tb1_N_33")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_33")), "0")
        N_34.Text = IIf(Not IsDBNull(Rd("tb1_N_34")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_34")), "0")
        N_35.Text = IIf(Not IsDBNull(Rd("tb1_N_35")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_35")), "0")

        ' N_42 here and N_42A further down are different controls fed by different columns.
        N_42.Text = IIf(Not IsDBNull(Rd("tb1_N_42")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_42")), "0")
        N_43.Text = IIf(Not IsDBNull(Rd("tb1_N_43")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_43")), "0")
        N_44.Text = IIf(Not IsDBNull(Rd("tb1_N_44")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_44")), "0")
        N_45.Text = IIf(Not IsDBNull(Rd("tb1_N_45")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_45")), "0")

        ' The "A" suffix is part of both the control name and the column name. It has to match on
        ' both sides.
        N_61A.Text = IIf(Not IsDBNull(Rd("tb1_N_61A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_61A")), "0")
        N_62A.Text = IIf(Not IsDBNull(Rd("tb1_N_62A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_62A")), "0")
        N_63A.Text = IIf(Not IsDBNull(Rd("tb1_N_63A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_63A")), "0")
        N_64A.Text = IIf(Not IsDBNull(Rd("tb1_N_64A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_64A")), "0")

        ' N_102 through N_105 are separate from N_102A through N_105A below, even though the
        ' numbers overlap.
        N_102.Text = IIf(Not IsDBNull(Rd("tb1_N_102")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_102")), "0")
        N_103.Text = IIf(Not IsDBNull(Rd("tb1_N_103")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_103")), "0")
        N_104.Text = IIf(Not IsDBNull(Rd("tb1_N_104")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_104")), "0")
        N_105.Text = IIf(Not IsDBNull(Rd("tb1_N_105")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_105")), "0")

        ' This group sits after the 100-series, but its position has no effect on what is shown.
        N_52.Text = IIf(Not IsDBNull(Rd("tb1_N_52")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_52")), "0")
        N_53.Text = IIf(Not IsDBNull(Rd("tb1_N_53")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_53")), "0")
        N_54.Text = IIf(Not IsDBNull(Rd("tb1_N_54")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_54")), "0")
        N_55.Text = IIf(Not IsDBNull(Rd("tb1_N_55")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_55")), "0")

        ' N_62 through N_65 are distinct from N_62A through N_64A above. Each pair reads its own
        ' column.
        N_62.Text = IIf(Not IsDBNull(Rd("tb1_N_62")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_62")), "0")
        N_63.Text = IIf(Not IsDBNull(Rd("tb1_N_63")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_63")), "0")
        N_64.Text = IIf(Not IsDBNull(Rd("tb1_N_64")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_64")), "0")
        N_65.Text = IIf(Not IsDBNull(Rd("tb1_N_65")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_65")), "0")

        ' This group covers eight columns, N_41A through N_48A, all with the same formatting and
        ' the same "0" default.
        N_41A.Text = IIf(Not IsDBNull(Rd("tb1_N_41A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_41A")), "0")
        N_42A.Text = IIf(Not IsDBNull(Rd("tb1_N_42A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_42A")), "0")
        N_43A.Text = IIf(Not IsDBNull(Rd("tb1_N_43A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_43A")), "0")
        N_44A.Text = IIf(Not IsDBNull(Rd("tb1_N_44A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_44A")), "0")
        N_45A.Text = IIf(Not IsDBNull(Rd("tb1_N_45A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_45A")), "0")
        N_46A.Text = IIf(Not IsDBNull(Rd("tb1_N_46A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_46A")), "0")
        N_47A.Text = IIf(Not IsDBNull(Rd("tb1_N_47A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_47A")), "0")
        N_48A.Text = IIf(Not IsDBNull(Rd("tb1_N_48A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_48A")), "0")

        ' N_111A and N_112A differ from N_111 and N_112 further down, which read columns without
        ' the suffix.
        N_109A.Text = IIf(Not IsDBNull(Rd("tb1_N_109A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_109A")), "0")
        N_110A.Text = IIf(Not IsDBNull(Rd("tb1_N_110A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_110A")), "0")
        N_111A.Text = IIf(Not IsDBNull(Rd("tb1_N_111A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_111A")), "0")
        N_112A.Text = IIf(Not IsDBNull(Rd("tb1_N_112A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_112A")), "0")

        ' The four columns N_113A through N_116A follow the same rule. A DBNull column shows "0"
        ' rather than an empty string.
        N_113A.Text = IIf(Not IsDBNull(Rd("tb1_N_113A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_113A")), "0")
        N_114A.Text = IIf(Not IsDBNull(Rd("tb1_N_114A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_114A")), "0")
        N_115A.Text = IIf(Not IsDBNull(Rd("tb1_N_115A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_115A")), "0")
        N_116A.Text = IIf(Not IsDBNull(Rd("tb1_N_116A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_116A")), "0")

        ' N_82 through N_85 are plain counts with group separators.
        N_82.Text = IIf(Not IsDBNull(Rd("tb1_N_82")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_82")), "0")
        N_83.Text = IIf(Not IsDBNull(Rd("tb1_N_83")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_83")), "0")
        N_84.Text = IIf(Not IsDBNull(Rd("tb1_N_84")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_84")), "0")
        N_85.Text = IIf(Not IsDBNull(Rd("tb1_N_85")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_85")), "0")

        ' N_91A through N_94A use the same format string as every other count in this method.
        N_91A.Text = IIf(Not IsDBNull(Rd("tb1_N_91A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_91A")), "0")
        N_92A.Text = IIf(Not IsDBNull(Rd("tb1_N_92A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_92A")), "0")
        N_93A.Text = IIf(Not IsDBNull(Rd("tb1_N_93A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_93A")), "0")
        N_94A.Text = IIf(Not IsDBNull(Rd("tb1_N_94A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_94A")), "0")

        ' This group has five columns, not four. Each one is still formatted on its own.
        N_111.Text = IIf(Not IsDBNull(Rd("tb1_N_111")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_111")), "0")
        N_112.Text = IIf(Not IsDBNull(Rd("tb1_N_112")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_112")), "0")
        N_113.Text = IIf(Not IsDBNull(Rd("tb1_N_113")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_113")), "0")
        N_114.Text = IIf(Not IsDBNull(Rd("tb1_N_114")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_114")), "0")
        N_115.Text = IIf(Not IsDBNull(Rd("tb1_N_115")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_115")), "0")

        ' The seven columns from N_101A to N_107A are the last ones given the number format.
        ' Everything after them is shown without it.
        N_101A.Text = IIf(Not IsDBNull(Rd("tb1_N_101A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_101A")), "0")
        N_102A.Text = IIf(Not IsDBNull(Rd("tb1_N_102A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_102A")), "0")
        N_103A.Text = IIf(Not IsDBNull(Rd("tb1_N_103A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_103A")), "0")
        N_104A.Text = IIf(Not IsDBNull(Rd("tb1_N_104A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_104A")), "0")
        N_105A.Text = IIf(Not IsDBNull(Rd("tb1_N_105A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_105A")), "0")
        N_106A.Text = IIf(Not IsDBNull(Rd("tb1_N_106A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_106A")), "0")
        N_107A.Text = IIf(Not IsDBNull(Rd("tb1_N_107A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_107A")), "0")

        ' These columns are shown as stored, with no number format. A DBNull column shows an empty
        ' string, not "0".
        N_901.Text = IIf(Not IsDBNull(Rd("tb1_N_901")), Rd("tb1_N_901"), "")
        ' The Object from IIf is turned into text by implicit conversion. A numeric value
        ' therefore shows without group separators, so 1234567 shows as "1234567".
        N_902.Text = IIf(Not IsDBNull(Rd("tb1_N_902")), Rd("tb1_N_902"), "")
        ' N_903 is the last of the three unformatted columns. Its empty-string default differs
        ' from the "0" used for the counts.
        N_903.Text = IIf(Not IsDBNull(Rd("tb1_N_903")), Rd("tb1_N_903"), "")

        ﾈﾝﾄﾞ.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度"
        ﾈﾝｹﾞﾂ.Text = cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & Val(gﾈﾝｹﾞﾂ.ToString("MM")) & "月"

        年月.Text = "  " & cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度 : " & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & gﾈﾝｹﾞﾂ.ToString("M月") & " (" & CStr(Val(N_900.Text)) & "月診療分)"

        ' The date is turned into text with the current culture's format.
        TUKI.Text = gﾈﾝｹﾞﾂ

        ' Slot 0 is cleared and slot 1 gets this row's update marker. The array goes into the
        ' session under "UpdChk", so a later save can check the row against this marker.
        gupdchk(0) = ""
        ' Unlike the display columns, this value has no DBNull check. It is taken exactly as the
        ' reader returns it, and a missing column throws here.
        gupdchk(1) = Rd("tb1_UPDCHK")
        ' The array is stored only after both slots are set, so the session entry never holds a
        ' cleared slot 0 next to an earlier row's marker. The key "UpdChk" must match wherever the
        ' marker is read back.
        Session("UpdChk") = gupdchk

        ' Any failure above throws out of this method instead of returning False.
        Return True
    End Function
End Class
End Namespace
