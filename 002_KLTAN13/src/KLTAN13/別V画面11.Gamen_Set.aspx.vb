' Fills the page's display controls from one row of an ODBC result set. Gamen_Set reads the tb1_
' columns by name. Numeric columns are written as comma-grouped integers and three text columns
' are copied as they are; a null shows as "0" or as an empty string. It then builds the year and
' month headings from the page-level date fields gﾈﾝﾄﾞ and gﾈﾝｹﾞﾂ, giving the treatment month as
' three months before gﾈﾝｹﾞﾂ. Depending on whether gikbn1 is 0 it fills or blanks a block of item
' labels, and last it stores the row's UPDCHK value in session state under "UpdChk".
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports System.Math
Namespace KLTAN13
Partial Public Class 別V画面11
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Expects Rd to be already positioned on a row by an earlier Read, and every column named
    ''' below must exist in the result set, or the indexer throws. The reader is only read here,
    ''' never advanced or closed, so its lifetime stays with the caller.
    ''' </summary>
    Private Function Gamen_Set(ByVal Rd As OdbcDataReader) As Boolean
        ' Each numeric line follows one pattern. A DBNull column shows "0", and any other value
        ' goes through the custom format: the commas group thousands and the final 0 forces at
        ' least one digit, so 1234567 gives "1,234,567", 0 gives "0" and 1234.6 rounds to "1,235".
        ' IIf is a function, so both branches are evaluated before the test is applied; the format
        ' call runs even on a null column and its result is simply dropped.
        V_1.Text = IIf(IsDBNull(Rd("tb1_V_1")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_1")), "0")
        V_3.Text = IIf(IsDBNull(Rd("tb1_V_3")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_3")), "0")
        V_4.Text = IIf(IsDBNull(Rd("tb1_V_4")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_4")), "0")
        V_5.Text = IIf(IsDBNull(Rd("tb1_V_5")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_5")), "0")
        V_111.Text = IIf(IsDBNull(Rd("tb1_V_111")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_111")), "0")
        V_6.Text = IIf(IsDBNull(Rd("tb1_V_6")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_6")), "0")
        V_12.Text = IIf(IsDBNull(Rd("tb1_V_12")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_12")), "0")
        V_14.Text = IIf(IsDBNull(Rd("tb1_V_14")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_14")), "0")
        V_15.Text = IIf(IsDBNull(Rd("tb1_V_15")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_15")), "0")
        V_16.Text = IIf(IsDBNull(Rd("tb1_V_16")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_16")), "0")
        V_113.Text = IIf(IsDBNull(Rd("tb1_V_113")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_113")), "0")
        V_17.Text = IIf(IsDBNull(Rd("tb1_V_17")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_17")), "0")
        V_23.Text = IIf(IsDBNull(Rd("tb1_V_23")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_23")), "0")
        V_25.Text = IIf(IsDBNull(Rd("tb1_V_25")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_25")), "0")
        V_26.Text = IIf(IsDBNull(Rd("tb1_V_26")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_26")), "0")
        V_27.Text = IIf(IsDBNull(Rd("tb1_V_27")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_27")), "0")
        V_115.Text = IIf(IsDBNull(Rd("tb1_V_115")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_115")), "0")
        V_28.Text = IIf(IsDBNull(Rd("tb1_V_28")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_28")), "0")
        V_34.Text = IIf(IsDBNull(Rd("tb1_V_34")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_34")), "0")
        V_36.Text = IIf(IsDBNull(Rd("tb1_V_36")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_36")), "0")
        V_37.Text = IIf(IsDBNull(Rd("tb1_V_37")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_37")), "0")
        V_38.Text = IIf(IsDBNull(Rd("tb1_V_38")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_38")), "0")
        V_117.Text = IIf(IsDBNull(Rd("tb1_V_117")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_117")), "0")
        V_39.Text = IIf(IsDBNull(Rd("tb1_V_39")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_39")), "0")
        V_45.Text = IIf(IsDBNull(Rd("tb1_V_45")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_45")), "0")
        V_47.Text = IIf(IsDBNull(Rd("tb1_V_47")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_47")), "0")
        V_48.Text = IIf(IsDBNull(Rd("tb1_V_48")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_48")), "0")
        V_49.Text = IIf(IsDBNull(Rd("tb1_V_49")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_49")), "0")
        V_119.Text = IIf(IsDBNull(Rd("tb1_V_119")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_119")), "0")
        V_50.Text = IIf(IsDBNull(Rd("tb1_V_50")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_50")), "0")
        V_300.Text = IIf(IsDBNull(Rd("tb1_V_300")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_300")), "0")
        V_301.Text = IIf(IsDBNull(Rd("tb1_V_301")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_301")), "0")
        V_302.Text = IIf(IsDBNull(Rd("tb1_V_302")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_302")), "0")
        V_303.Text = IIf(IsDBNull(Rd("tb1_V_303")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_303")), "0")
        V_304.Text = IIf(IsDBNull(Rd("tb1_V_304")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_304")), "0")
        V_305.Text = IIf(IsDBNull(Rd("tb1_V_305")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_305")), "0")
        V_56.Text = IIf(IsDBNull(Rd("tb1_V_56")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_56")), "0")
        V_58.Text = IIf(IsDBNull(Rd("tb1_V_58")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_58")), "0")
        V_59.Text = IIf(IsDBNull(Rd("tb1_V_59")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_59")), "0")
        V_60.Text = IIf(IsDBNull(Rd("tb1_V_60")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_60")), "0")
        V_121.Text = IIf(IsDBNull(Rd("tb1_V_121")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_121")), "0")
        V_61.Text = IIf(IsDBNull(Rd("tb1_V_61")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_61")), "0")
        V_67.Text = IIf(IsDBNull(Rd("tb1_V_67")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_67")), "0")
        V_69.Text = IIf(IsDBNull(Rd("tb1_V_69")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_69")), "0")
        V_70.Text = IIf(IsDBNull(Rd("tb1_V_70")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_70")), "0")
        V_71.Text = IIf(IsDBNull(Rd("tb1_V_71")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_71")), "0")
        V_123.Text = IIf(IsDBNull(Rd("tb1_V_123")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_123")), "0")
        V_72.Text = IIf(IsDBNull(Rd("tb1_V_72")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_72")), "0")
        ' The A-suffixed columns get the same null-to-"0" formatting. As on every line here, each
        ' control carries the column's name minus the tb1_ prefix, and that pairing is the only
        ' link between a column and the control it fills.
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
        V_89.Text = IIf(IsDBNull(Rd("tb1_V_89")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_89")), "0")
        V_91.Text = IIf(IsDBNull(Rd("tb1_V_91")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_91")), "0")
        V_92.Text = IIf(IsDBNull(Rd("tb1_V_92")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_92")), "0")
        V_93.Text = IIf(IsDBNull(Rd("tb1_V_93")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_93")), "0")
        V_127.Text = IIf(IsDBNull(Rd("tb1_V_127")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_127")), "0")
        V_94.Text = IIf(IsDBNull(Rd("tb1_V_94")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_94")), "0")
        V_91A.Text = IIf(IsDBNull(Rd("tb1_V_91A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_91A")), "0")
        V_92A.Text = IIf(IsDBNull(Rd("tb1_V_92A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_92A")), "0")
        V_93A.Text = IIf(IsDBNull(Rd("tb1_V_93A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_93A")), "0")
        V_94A.Text = IIf(IsDBNull(Rd("tb1_V_94A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_94A")), "0")
        V_95A.Text = IIf(IsDBNull(Rd("tb1_V_95A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_95A")), "0")
        V_96A.Text = IIf(IsDBNull(Rd("tb1_V_96A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_96A")), "0")
        ' These three columns are copied without numeric formatting and become an empty string on
        ' null, so any text or leading zeros in them appear unchanged. IIf returns Object, and the
        ' assignment to Text depends on implicit conversion to String.
        V_901.Text = IIf(IsDBNull(Rd("tb1_V_901")) = False, Rd("tb1_V_901"), "")
        V_902.Text = IIf(IsDBNull(Rd("tb1_V_902")) = False, Rd("tb1_V_902"), "")
        V_903.Text = IIf(IsDBNull(Rd("tb1_V_903")) = False, Rd("tb1_V_903"), "")
        ' Numeric formatting resumes for the last two value columns, which come after the text
        ' columns and keep the same null-to-"0" rule.
        V_97A.Text = IIf(IsDBNull(Rd("tb1_V_97A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_97A")), "0")
        V_98A.Text = IIf(IsDBNull(Rd("tb1_V_98A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_98A")), "0")
        ﾈﾝﾄﾞ.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) + "年度"
        診療月.Text = DateAdd("M", -3, gﾈﾝｹﾞﾂ).ToString.Substring(5, 2)
        年月.Text = "  " + cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) + "年度 : " + cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) + "年" + gﾈﾝｹﾞﾂ.ToString("M月") + " (" & Val(診療月.Text) & "月診療分)"
        ' Unlike the columns above, tb1_TUKI has no null check and no formatting, so its raw value
        ' goes straight into the control.
        TUKI.Text = Rd("tb1_TUKI")
        項目101.Text = If(gikbn1 = 0, "#V_101", "")
        項目102.Text = If(gikbn1 = 0, "#V_102", "")
        項目103.Text = If(gikbn1 = 0, "#V_103", "")
        項目104.Text = If(gikbn1 = 0, "#V_104", "")
        項目105.Text = If(gikbn1 = 0, "#V_105", "")
        項目106.Text = If(gikbn1 = 0, "#V_106", "")
        項目107.Text = If(gikbn1 = 0, "#V_107", "")
        項目108.Text = If(gikbn1 = 0, "#V_108", "")
        項目110.Text = If(gikbn1 = 0, "#V_110", "")
        項目95.Text = If(gikbn1 = 0, "#V_95", "")
        項目96.Text = If(gikbn1 = 0, "#V_96", "#V_95")
        項目97.Text = If(gikbn1 = 0, "#V_97", "")
        項目98.Text = If(gikbn1 = 0, "#V_98", "")

        ' Slot 0 is set to an empty string each time the screen is filled, and slot 1 takes this
        ' row's UPDCHK value. The pair is then put into session state, so it outlives this request
        ' and a later request in the same session can read it under "UpdChk".
        gupdchk(0) = ""
        gupdchk(1) = Rd("tb1_UPDCHK")
        Session("UpdChk") = gupdchk

        ' No path returns False. A missing column or a failed conversion reaches the caller as an
        ' exception rather than as the return value.
        Return True
    End Function

End Class
End Namespace
