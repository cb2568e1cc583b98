' Copies one already-positioned OdbcDataReader row into this page's controls and records that
' row's update-check value in session state. Numeric columns are shown with thousands separators,
' and DBNull is shown as "0". Three text columns are copied unformatted, with DBNull shown as an
' empty string. Header labels are built from gﾈﾝﾄﾞ and gﾈﾝｹﾞﾂ through cm.GetWareki, and 診療月 comes
' from gﾈﾝｹﾞﾂ moved back three months. The 項目 labels get "#V_…" markers only when gikbn1 is 0 and
' are blank otherwise, except 項目96, which shows "#V_95" in that case.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class 別V画面21
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Rd must already be on a row, because every column is read with no Read or HasRows check. The
    ''' indexer throws if a named column is missing from the result set, and this stops the method
    ''' partway, leaving earlier controls filled and later ones untouched.
    ''' </summary>
    Private Function Gamen_Set(ByVal Rd As OdbcDataReader) As Boolean
        ' Each assignment uses the same pattern: when the column is not DBNull, it is formatted
        ' with "###,###,###,##0", otherwise the text is "0". The trailing "0" in the format keeps
        ' zero visible as "0" rather than blank. For example, 1234567 becomes "1,234,567", 999
        ' stays "999" and -4500 becomes "-4,500". IIf is a function, so both branches are
        ' evaluated and each column is read from Rd twice.
        V_1.Text = IIf(Not IsDBNull(Rd("tb1_V_1")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_1")), "0") : V_3.Text = IIf(Not IsDBNull(Rd("tb1_V_3")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_3")), "0") : V_4.Text = IIf(Not IsDBNull(Rd("tb1_V_4")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_4")), "0") : V_5.Text = IIf(Not IsDBNull(Rd("tb1_V_5")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_5")), "0") : V_111.Text = IIf(Not IsDBNull(Rd("tb1_V_111")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_111")), "0")
        V_6.Text = IIf(Not IsDBNull(Rd("tb1_V_6")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_6")), "0") : V_12.Text = IIf(Not IsDBNull(Rd("tb1_V_12")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_12")), "0") : V_14.Text = IIf(Not IsDBNull(Rd("tb1_V_14")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_14")), "0") : V_15.Text = IIf(Not IsDBNull(Rd("tb1_V_15")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_15")), "0") : V_16.Text = IIf(Not IsDBNull(Rd("tb1_V_16")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_16")), "0")
        V_113.Text = IIf(Not IsDBNull(Rd("tb1_V_113")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_113")), "0") : V_17.Text = IIf(Not IsDBNull(Rd("tb1_V_17")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_17")), "0") : V_23.Text = IIf(Not IsDBNull(Rd("tb1_V_23")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_23")), "0") : V_25.Text = IIf(Not IsDBNull(Rd("tb1_V_25")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_25")), "0") : V_26.Text = IIf(Not IsDBNull(Rd("tb1_V_26")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_26")), "0")
        V_27.Text = IIf(Not IsDBNull(Rd("tb1_V_27")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_27")), "0") : V_115.Text = IIf(Not IsDBNull(Rd("tb1_V_115")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_115")), "0") : V_28.Text = IIf(Not IsDBNull(Rd("tb1_V_28")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_28")), "0") : V_34.Text = IIf(Not IsDBNull(Rd("tb1_V_34")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_34")), "0") : V_36.Text = IIf(Not IsDBNull(Rd("tb1_V_36")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_36")), "0")
        V_37.Text = IIf(Not IsDBNull(Rd("tb1_V_37")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_37")), "0") : V_38.Text = IIf(Not IsDBNull(Rd("tb1_V_38")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_38")), "0") : V_117.Text = IIf(Not IsDBNull(Rd("tb1_V_117")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_117")), "0") : V_39.Text = IIf(Not IsDBNull(Rd("tb1_V_39")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_39")), "0") : V_45.Text = IIf(Not IsDBNull(Rd("tb1_V_45")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_45")), "0")
        V_47.Text = IIf(Not IsDBNull(Rd("tb1_V_47")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_47")), "0") : V_48.Text = IIf(Not IsDBNull(Rd("tb1_V_48")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_48")), "0") : V_49.Text = IIf(Not IsDBNull(Rd("tb1_V_49")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_49")), "0") : V_119.Text = IIf(Not IsDBNull(Rd("tb1_V_119")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_119")), "0") : V_50.Text = IIf(Not IsDBNull(Rd("tb1_V_50")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_50")), "0")
        ' The "A"-suffixed columns, such as tb1_V_61A and tb1_V_118A, follow the same rule as the
        ' plain ones. Each control name must match its column name with the "tb1_" prefix removed,
        ' so a renamed column needs both sides changed.
        V_61A.Text = IIf(Not IsDBNull(Rd("tb1_V_61A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_61A")), "0") : V_62A.Text = IIf(Not IsDBNull(Rd("tb1_V_62A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_62A")), "0") : V_63A.Text = IIf(Not IsDBNull(Rd("tb1_V_63A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_63A")), "0") : V_64A.Text = IIf(Not IsDBNull(Rd("tb1_V_64A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_64A")), "0") : V_118A.Text = IIf(Not IsDBNull(Rd("tb1_V_118A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_118A")), "0")
        ' tb1_V_300 through tb1_V_305 are contiguous here and on the next line. They use the same
        ' DBNull-to-"0" fallback as the other numeric columns.
        V_65A.Text = IIf(Not IsDBNull(Rd("tb1_V_65A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_65A")), "0") : V_300.Text = IIf(Not IsDBNull(Rd("tb1_V_300")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_300")), "0") : V_301.Text = IIf(Not IsDBNull(Rd("tb1_V_301")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_301")), "0") : V_302.Text = IIf(Not IsDBNull(Rd("tb1_V_302")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_302")), "0") : V_303.Text = IIf(Not IsDBNull(Rd("tb1_V_303")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_303")), "0")
        V_304.Text = IIf(Not IsDBNull(Rd("tb1_V_304")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_304")), "0") : V_305.Text = IIf(Not IsDBNull(Rd("tb1_V_305")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_305")), "0") : V_56.Text = IIf(Not IsDBNull(Rd("tb1_V_56")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_56")), "0") : V_58.Text = IIf(Not IsDBNull(Rd("tb1_V_58")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_58")), "0") : V_59.Text = IIf(Not IsDBNull(Rd("tb1_V_59")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_59")), "0")
        V_60.Text = IIf(Not IsDBNull(Rd("tb1_V_60")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_60")), "0") : V_121.Text = IIf(Not IsDBNull(Rd("tb1_V_121")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_121")), "0") : V_61.Text = IIf(Not IsDBNull(Rd("tb1_V_61")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_61")), "0") : V_67.Text = IIf(Not IsDBNull(Rd("tb1_V_67")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_67")), "0") : V_69.Text = IIf(Not IsDBNull(Rd("tb1_V_69")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_69")), "0")
        V_70.Text = IIf(Not IsDBNull(Rd("tb1_V_70")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_70")), "0") : V_71.Text = IIf(Not IsDBNull(Rd("tb1_V_71")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_71")), "0") : V_123.Text = IIf(Not IsDBNull(Rd("tb1_V_123")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_123")), "0") : V_72.Text = IIf(Not IsDBNull(Rd("tb1_V_72")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_72")), "0") : V_51A.Text = IIf(Not IsDBNull(Rd("tb1_V_51A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_51A")), "0")
        ' The tb1_V_51A to tb1_V_60A block spans this line and the next, with no gaps in the
        ' numbering.
        V_52A.Text = IIf(Not IsDBNull(Rd("tb1_V_52A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_52A")), "0") : V_53A.Text = IIf(Not IsDBNull(Rd("tb1_V_53A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_53A")), "0") : V_54A.Text = IIf(Not IsDBNull(Rd("tb1_V_54A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_54A")), "0") : V_55A.Text = IIf(Not IsDBNull(Rd("tb1_V_55A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_55A")), "0") : V_56A.Text = IIf(Not IsDBNull(Rd("tb1_V_56A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_56A")), "0")
        V_57A.Text = IIf(Not IsDBNull(Rd("tb1_V_57A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_57A")), "0") : V_58A.Text = IIf(Not IsDBNull(Rd("tb1_V_58A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_58A")), "0") : V_59A.Text = IIf(Not IsDBNull(Rd("tb1_V_59A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_59A")), "0") : V_60A.Text = IIf(Not IsDBNull(Rd("tb1_V_60A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_60A")), "0") : V_89.Text = IIf(Not IsDBNull(Rd("tb1_V_89")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_89")), "0")
        V_91.Text = IIf(Not IsDBNull(Rd("tb1_V_91")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_91")), "0") : V_92.Text = IIf(Not IsDBNull(Rd("tb1_V_92")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_92")), "0") : V_93.Text = IIf(Not IsDBNull(Rd("tb1_V_93")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_93")), "0") : V_127.Text = IIf(Not IsDBNull(Rd("tb1_V_127")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_127")), "0") : V_94.Text = IIf(Not IsDBNull(Rd("tb1_V_94")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_94")), "0")
        V_91A.Text = IIf(Not IsDBNull(Rd("tb1_V_91A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_91A")), "0") : V_92A.Text = IIf(Not IsDBNull(Rd("tb1_V_92A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_92A")), "0") : V_93A.Text = IIf(Not IsDBNull(Rd("tb1_V_93A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_93A")), "0") : V_94A.Text = IIf(Not IsDBNull(Rd("tb1_V_94A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_94A")), "0") : V_95A.Text = IIf(Not IsDBNull(Rd("tb1_V_95A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_95A")), "0")
        ' tb1_V_901, tb1_V_902 and tb1_V_903 are treated as text. The raw value goes into Text
        ' through implicit conversion with no number format, and DBNull gives "" instead of "0". A
        ' numeric value in these columns would therefore appear without separators.
        V_96A.Text = IIf(Not IsDBNull(Rd("tb1_V_96A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_96A")), "0") : V_901.Text = IIf(Not IsDBNull(Rd("tb1_V_901")), Rd("tb1_V_901"), "") : V_902.Text = IIf(Not IsDBNull(Rd("tb1_V_902")), Rd("tb1_V_902"), "") : V_903.Text = IIf(Not IsDBNull(Rd("tb1_V_903")), Rd("tb1_V_903"), "") : V_97A.Text = IIf(Not IsDBNull(Rd("tb1_V_97A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_97A")), "0")
        ' tb1_V_98A is the last numeric column. The code after it fills labels from the g-prefixed
        ' values rather than from Rd, apart from TUKI and the update-check column.
        V_98A.Text = IIf(Not IsDBNull(Rd("tb1_V_98A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_98A")), "0")
        ﾈﾝﾄﾞ.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度"
        診療月.Text = DateAdd("M", -3, gﾈﾝｹﾞﾂ).ToString.Substring(5, 2)
        年月.Text = "  " & cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度 : " & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & gﾈﾝｹﾞﾂ.ToString("M月") & " (" & Val(診療月.Text) & "月診療分)"
        ' tb1_TUKI is assigned straight from Rd through implicit string conversion, without the
        ' IsDBNull fallback used for the columns above.
        TUKI.Text = Rd("tb1_TUKI")

        項目101.Text = If(gikbn1 = 0, "#V_101", "")
        項目102.Text = If(gikbn1 = 0, "#V_102", "")
        項目103.Text = If(gikbn1 = 0, "#V_103", "")
        項目104.Text = If(gikbn1 = 0, "#V_104", "")
        項目105.Text = If(gikbn1 = 0, "#V_105", "")
        項目118A.Text = If(gikbn1 = 0, "#V_118A", "")
        項目106.Text = If(gikbn1 = 0, "#V_106", "")
        項目107.Text = If(gikbn1 = 0, "#V_107", "")
        項目108.Text = If(gikbn1 = 0, "#V_108", "")
        項目110.Text = If(gikbn1 = 0, "#V_110", "")
        項目95.Text = If(gikbn1 = 0, "#V_95", "")
        項目96.Text = If(gikbn1 = 0, "#V_96", "#V_95")
        項目97.Text = If(gikbn1 = 0, "#V_97", "")
        項目98.Text = If(gikbn1 = 0, "#V_98", "")

        ' Slot 0 of gupdchk is cleared and slot 1 receives this row's tb1_UPDCHK, so the array
        ' holds only the value from the row just displayed.
        gupdchk(0) = ""
        ' CStr converts the column to a string. It does not turn DBNull into a string, so a null
        ' tb1_UPDCHK ends the method here with an exception, after every control above has already
        ' been filled.
        gupdchk(1) = CStr(Rd("tb1_UPDCHK"))
        ' The whole gupdchk array is stored under the session key "UpdChk". Later requests in the
        ' same session can then read the update-check value that belonged to the row shown on this
        ' page.
        Session("UpdChk") = gupdchk
        ' Every path that reaches the end returns True, so a caller cannot use the result to
        ' detect failure. Problems show up only as exceptions thrown from the column reads or
        ' conversions above.
        Return True
    End Function

End Class
End Namespace
