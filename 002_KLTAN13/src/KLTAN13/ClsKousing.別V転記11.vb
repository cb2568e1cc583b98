' Recomputes the stored figures of 別表V for the rows that match the gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ,
' gﾈﾝｹﾞﾂ and gﾈﾝﾄﾞ globals and the 区分 value the caller passes in. For each selected row it derives
' three period flags from gﾈﾝｹﾞﾂ and gﾈﾝﾄﾞ. It then fetches each figure through Refer2 from
' V02_01, V03_01, V04_01, V01_01 or V01_05, unless a flag or the 区分 value forces that figure to
' zero. All figures, the row totals V_91A to V_96A built from them, and the carried-over V_901 to
' V_903 text go back in one UPDATE keyed on that row's PKSEQ. Each UPDATE runs while the reader is
' still open on the select, and the reader is disposed in Finally on both success and failure.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class ClsKousing

#Region "別V"
    ''' <summary>
    ''' 別表V
    ''' </summary>
    Public Function 別V転記11(ByVal gikbn1 As Integer) As Boolean
        ' Starts as Nothing so that Finally can tell whether ExecuteSql2 ever returned a reader
        ' before disposing it.
        Dim dr As OdbcDataReader = Nothing
        ' Set to True only after every selected row has been updated. Any failure is rethrown, so
        ' a normal return always yields True.
        Dim flag As Boolean = False

        Dim strsql As String
        ' Every column is aliased with a tb1_ prefix, and the loop reads values back by these
        ' aliases. Renaming an alias here means changing the matching dr("tb1_...") lookup too.
        strsql = "select "
        strsql &= " tb1.PKSEQ as tb1_PKSEQ"
        strsql &= ",tb1.TUKI as tb1_TUKI"
        strsql &= ",tb1.TCD as tb1_TCD"
        strsql &= ",tb1.HCD as tb1_HCD"
        strsql &= ",tb1.V_1 as tb1_V_1"
        strsql &= ",tb1.V_3 as tb1_V_3"
        strsql &= ",tb1.V_4 as tb1_V_4"
        strsql &= ",tb1.V_5 as tb1_V_5"
        strsql &= ",tb1.V_111 as tb1_V_111"
        strsql &= ",tb1.V_6 as tb1_V_6"
        strsql &= ",tb1.V_12 as tb1_V_12"
        strsql &= ",tb1.V_14 as tb1_V_14"
        strsql &= ",tb1.V_15 as tb1_V_15"
        strsql &= ",tb1.V_16 as tb1_V_16"
        strsql &= ",tb1.V_113 as tb1_V_113"
        strsql &= ",tb1.V_17 as tb1_V_17"
        strsql &= ",tb1.V_111A as tb1_V_111A"
        strsql &= ",tb1.V_23 as tb1_V_23"
        strsql &= ",tb1.V_25 as tb1_V_25"
        strsql &= ",tb1.V_26 as tb1_V_26"
        strsql &= ",tb1.V_27 as tb1_V_27"
        strsql &= ",tb1.V_115 as tb1_V_115"
        strsql &= ",tb1.V_28 as tb1_V_28"
        strsql &= ",tb1.V_112A as tb1_V_112A"
        strsql &= ",tb1.V_34 as tb1_V_34"
        strsql &= ",tb1.V_36 as tb1_V_36"
        strsql &= ",tb1.V_37 as tb1_V_37"
        strsql &= ",tb1.V_38 as tb1_V_38"
        strsql &= ",tb1.V_117 as tb1_V_117"
        strsql &= ",tb1.V_39 as tb1_V_39"
        strsql &= ",tb1.V_113A as tb1_V_113A"
        strsql &= ",tb1.V_45 as tb1_V_45"
        strsql &= ",tb1.V_47 as tb1_V_47"
        strsql &= ",tb1.V_48 as tb1_V_48"
        strsql &= ",tb1.V_49 as tb1_V_49"
        strsql &= ",tb1.V_119 as tb1_V_119"
        strsql &= ",tb1.V_50 as tb1_V_50"
        strsql &= ",tb1.V_114A as tb1_V_114A"
        strsql &= ",tb1.V_300 as tb1_V_300"
        strsql &= ",tb1.V_301 as tb1_V_301"
        strsql &= ",tb1.V_302 as tb1_V_302"
        strsql &= ",tb1.V_303 as tb1_V_303"
        strsql &= ",tb1.V_304 as tb1_V_304"
        strsql &= ",tb1.V_305 as tb1_V_305"
        strsql &= ",tb1.V_115A as tb1_V_115A"
        strsql &= ",tb1.V_56 as tb1_V_56"
        strsql &= ",tb1.V_58 as tb1_V_58"
        strsql &= ",tb1.V_59 as tb1_V_59"
        strsql &= ",tb1.V_60 as tb1_V_60"
        strsql &= ",tb1.V_121 as tb1_V_121"
        strsql &= ",tb1.V_61 as tb1_V_61"
        strsql &= ",tb1.V_67 as tb1_V_67"
        strsql &= ",tb1.V_69 as tb1_V_69"
        strsql &= ",tb1.V_70 as tb1_V_70"
        strsql &= ",tb1.V_71 as tb1_V_71"
        strsql &= ",tb1.V_123 as tb1_V_123"
        strsql &= ",tb1.V_72 as tb1_V_72"
        strsql &= ",tb1.V_51A as tb1_V_51A"
        strsql &= ",tb1.V_52A as tb1_V_52A"
        strsql &= ",tb1.V_53A as tb1_V_53A"
        strsql &= ",tb1.V_54A as tb1_V_54A"
        strsql &= ",tb1.V_55A as tb1_V_55A"
        strsql &= ",tb1.V_56A as tb1_V_56A"
        strsql &= ",tb1.V_57A as tb1_V_57A"
        strsql &= ",tb1.V_58A as tb1_V_58A"
        strsql &= ",tb1.V_59A as tb1_V_59A"
        strsql &= ",tb1.V_60A as tb1_V_60A"
        strsql &= ",tb1.V_89 as tb1_V_89"
        strsql &= ",tb1.V_91 as tb1_V_91"
        strsql &= ",tb1.V_92 as tb1_V_92"
        strsql &= ",tb1.V_93 as tb1_V_93"
        strsql &= ",tb1.V_127 as tb1_V_127"
        strsql &= ",tb1.V_94 as tb1_V_94"
        strsql &= ",tb1.V_116A as tb1_V_116A"
        strsql &= ",tb1.V_91A as tb1_V_91A"
        strsql &= ",tb1.V_92A as tb1_V_92A"
        strsql &= ",tb1.V_93A as tb1_V_93A"
        strsql &= ",tb1.V_94A as tb1_V_94A"
        strsql &= ",tb1.V_95A as tb1_V_95A"
        strsql &= ",tb1.V_96A as tb1_V_96A"
        strsql &= ",tb1.V_117A as tb1_V_117A"

        strsql &= ",tb1.V_901 as tb1_V_901"
        strsql &= ",tb1.V_902 as tb1_V_902"
        strsql &= ",tb1.V_903 as tb1_V_903"

        strsql &= " from 別表V as tb1"
        ' The filter values are spliced in as text. TCD, HCD and 区分 go in unquoted as numbers,
        ' while TUKI and NENDO go in quoted, using the default string conversion of gﾈﾝｹﾞﾂ and
        ' gﾈﾝﾄﾞ.
        strsql &= "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString
        strsql &= "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString
        strsql &= "   and   tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'"
        strsql &= "   and   tb1.NENDO =  '" & gﾈﾝﾄﾞ & "'"
        strsql &= "   and   tb1.区分 =  " & gikbn1.ToString

        Try

            dr = db.ExecuteSql2(strsql)
            ' With no matching rows the loop is skipped, nothing is updated, and the function
            ' still returns True.
            If dr.HasRows Then
                While dr.Read
                    ' These implicit conversions from the reader values throw if a column holds
                    ' DBNull. The Catch below then wraps that exception with the method name.
                    Dim myTUKI As Date = dr("tb1_TUKI")
                    Dim myTCD As Decimal = dr("tb1_TCD")
                    Dim myHCD As Decimal = dr("tb1_HCD")
                    ' The three flags read the month as characters 5-6 of gﾈﾝｹﾞﾂ's default text,
                    ' which is the month when that text begins yyyy/MM, and they compare the first
                    ' four characters of gﾈﾝﾄﾞ and gﾈﾝｹﾞﾂ as strings. Example: gﾈﾝｹﾞﾂ 2024/05 with
                    ' gﾈﾝﾄﾞ 2023 gives V_90_5=1; gﾈﾝﾄﾞ 2024 gives V_93_5=1; gﾈﾝｹﾞﾂ 2024/04 with
                    ' gﾈﾝﾄﾞ 2024 gives V_96_5=1. Any other month leaves all three at 0.
                    Dim V_90_5 As Decimal = If((gﾈﾝｹﾞﾂ.ToString.Substring(5, 2) = "05") And (gﾈﾝﾄﾞ.ToString.Substring(0, 4) < gﾈﾝｹﾞﾂ.ToString.Substring(0, 4)), 1, 0)
                    Dim V_93_5 As Decimal = If((gﾈﾝｹﾞﾂ.ToString.Substring(5, 2) = "05") And (gﾈﾝﾄﾞ.ToString.Substring(0, 4) = gﾈﾝｹﾞﾂ.ToString.Substring(0, 4)), 1, 0)
                    Dim V_96_5 As Decimal = If((gﾈﾝｹﾞﾂ.ToString.Substring(5, 2) = "04") And (gﾈﾝﾄﾞ.ToString.Substring(0, 4) = gﾈﾝｹﾞﾂ.ToString.Substring(0, 4)), 1, 0)

                    ' Within each six-figure group, the first figure (the 226+227 sum) is zeroed
                    ' by V_90_5 and the rest by V_93_5, and V_96_5 zeroes them all. This DIV=1
                    ' group of V02_01 is also zeroed whenever gikbn1 is not 0. If()
                    ' short-circuits, so Refer2 is only called for figures that are not forced to
                    ' zero.
                    Dim V_1 As Decimal = If((V_96_5 = 1) Or (V_90_5 = 1) Or gikbn1 <> 0, 0, Refer2("V02_01", "VN2_226+VN2_227", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_3 As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1) Or gikbn1 <> 0, 0, Refer2("V02_01", "VN2_222", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_4 As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1) Or gikbn1 <> 0, 0, Refer2("V02_01", "VN2_223", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_5 As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1) Or gikbn1 <> 0, 0, Refer2("V02_01", "VN2_225+VN2_226+VN2_227", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_111 As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1) Or gikbn1 <> 0, 0, Refer2("V02_01", "VN2_224", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_6 As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1) Or gikbn1 <> 0, 0, Refer2("V02_01", "VN2_228", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", ""))

                    ' The DIV=2 group of V02_01 is zeroed only by the period flags, not by gikbn1.
                    ' Example: in the V_90_5 case, V_12 becomes 0 while V_14 to V_17 are still
                    ' fetched.
                    Dim V_12 As Decimal = If((V_96_5 = 1) Or (V_90_5 = 1), 0, Refer2("V02_01", "VN2_226+VN2_227", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_14 As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1), 0, Refer2("V02_01", "VN2_222", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_15 As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1), 0, Refer2("V02_01", "VN2_223", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_16 As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1), 0, Refer2("V02_01", "VN2_225+VN2_226+VN2_227", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_113 As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1), 0, Refer2("V02_01", "VN2_224", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_17 As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1), 0, Refer2("V02_01", "VN2_228", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", ""))

                    ' The DIV=3 group of V02_01 follows the same flag pattern as DIV=2 and feeds
                    ' V_23 to V_28.
                    Dim V_23 As Decimal = If((V_96_5 = 1) Or (V_90_5 = 1), 0, Refer2("V02_01", "VN2_226+VN2_227", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_25 As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1), 0, Refer2("V02_01", "VN2_222", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_26 As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1), 0, Refer2("V02_01", "VN2_223", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_27 As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1), 0, Refer2("V02_01", "VN2_225+VN2_226+VN2_227", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_115 As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1), 0, Refer2("V02_01", "VN2_224", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_28 As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1), 0, Refer2("V02_01", "VN2_228", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", ""))

                    ' The DIV=1 group of V03_01 applies the same period gating, using VN3_
                    ' expressions in place of VN2_. It is not restricted by gikbn1.
                    Dim V_34 As Decimal = If((V_96_5 = 1) Or (V_90_5 = 1), 0, Refer2("V03_01", "VN3_226+VN3_227", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_36 As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1), 0, Refer2("V03_01", "VN3_222", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_37 As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1), 0, Refer2("V03_01", "VN3_223", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_38 As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1), 0, Refer2("V03_01", "VN3_225+VN3_226+VN3_227", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_117 As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1), 0, Refer2("V03_01", "VN3_224", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_39 As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1), 0, Refer2("V03_01", "VN3_228", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", ""))

                    ' The DIV=2 group of V03_01 is gated the same way and feeds V_45 to V_50.
                    Dim V_45 As Decimal = If((V_96_5 = 1) Or (V_90_5 = 1), 0, Refer2("V03_01", "VN3_226+VN3_227", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_47 As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1), 0, Refer2("V03_01", "VN3_222", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_48 As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1), 0, Refer2("V03_01", "VN3_223", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_49 As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1), 0, Refer2("V03_01", "VN3_225+VN3_226+VN3_227", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_119 As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1), 0, Refer2("V03_01", "VN3_224", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_50 As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1), 0, Refer2("V03_01", "VN3_228", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", ""))

                    ' The DIV=3 group of V03_01 fills V_300 to V_305, which the UPDATE writes
                    ' under those same column names.
                    Dim V_300 As Decimal = If((V_96_5 = 1) Or (V_90_5 = 1), 0, Refer2("V03_01", "VN3_226+VN3_227", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_301 As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1), 0, Refer2("V03_01", "VN3_222", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_302 As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1), 0, Refer2("V03_01", "VN3_223", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_303 As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1), 0, Refer2("V03_01", "VN3_225+VN3_226+VN3_227", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_304 As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1), 0, Refer2("V03_01", "VN3_224", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_305 As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1), 0, Refer2("V03_01", "VN3_228", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", ""))

                    ' The DIV=1 group of V04_01 is additionally zeroed when gikbn1 is 2, 3 or 5.
                    ' Example: with gikbn1=2, V_56 to V_61 are written as 0 in every month.
                    Dim V_56 As Decimal = If((V_96_5 = 1) Or (V_90_5 = 1) Or gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5, 0, Refer2("V04_01", "VN4_226+VN4_227", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_58 As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1) Or gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5, 0, Refer2("V04_01", "VN4_222", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_59 As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1) Or gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5, 0, Refer2("V04_01", "VN4_223", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_60 As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1) Or gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5, 0, Refer2("V04_01", "VN4_225+VN4_226+VN4_227", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_121 As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1) Or gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5, 0, Refer2("V04_01", "VN4_224", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_61 As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1) Or gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5, 0, Refer2("V04_01", "VN4_228", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", ""))

                    ' The DIV=2 group of V04_01 uses the same 2/3/5 exclusion as DIV=1 and feeds
                    ' V_67 to V_72.
                    Dim V_67 As Decimal = If((V_96_5 = 1) Or (V_90_5 = 1) Or gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5, 0, Refer2("V04_01", "VN4_226+VN4_227", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_69 As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1) Or gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5, 0, Refer2("V04_01", "VN4_222", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_70 As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1) Or gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5, 0, Refer2("V04_01", "VN4_223", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_71 As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1) Or gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5, 0, Refer2("V04_01", "VN4_225+VN4_226+VN4_227", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_123 As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1) Or gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5, 0, Refer2("V04_01", "VN4_224", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_72 As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1) Or gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5, 0, Refer2("V04_01", "VN4_228", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", ""))

                    ' The DIV=3 group of V01_01 has five figures and no VN1_224 term, and, like
                    ' the V02_01 DIV=1 group, is zeroed unless gikbn1 is 0. Because of this, the
                    ' V_95A total has no term from V01_01.
                    Dim V_51A As Decimal = If((V_96_5 = 1) Or (V_90_5 = 1) Or gikbn1 <> 0, 0, Refer2("V01_01", "VN1_226+VN1_227", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_52A As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1) Or gikbn1 <> 0, 0, Refer2("V01_01", "VN1_222", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_53A As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1) Or gikbn1 <> 0, 0, Refer2("V01_01", "VN1_223", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_54A As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1) Or gikbn1 <> 0, 0, Refer2("V01_01", "VN1_225+VN1_226+VN1_227", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_55A As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1) Or gikbn1 <> 0, 0, Refer2("V01_01", "VN1_228", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", ""))

                    ' The DIV=4 group of V01_01 has the same five figures and the same gikbn1=0
                    ' restriction, and it fills V_56A to V_60A.
                    Dim V_56A As Decimal = If((V_96_5 = 1) Or (V_90_5 = 1) Or gikbn1 <> 0, 0, Refer2("V01_01", "VN1_226+VN1_227", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 4 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_57A As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1) Or gikbn1 <> 0, 0, Refer2("V01_01", "VN1_222", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 4 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_58A As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1) Or gikbn1 <> 0, 0, Refer2("V01_01", "VN1_223", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 4 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_59A As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1) Or gikbn1 <> 0, 0, Refer2("V01_01", "VN1_225+VN1_226+VN1_227", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 4 And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_60A As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1) Or gikbn1 <> 0, 0, Refer2("V01_01", "VN1_228", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And DIV = 4 And 区分 = '" & gikbn1 & "'", ""))

                    ' The V01_05 lookups carry no DIV condition and use the VN1_50x expressions.
                    ' The first figure still follows the V_90_5 gating and the rest follow V_93_5.
                    Dim V_89 As Decimal = If((V_96_5 = 1) Or (V_90_5 = 1), 0, Refer2("V01_05", "VN1_506+VN1_507", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_91 As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1), 0, Refer2("V01_05", "VN1_502", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_92 As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1), 0, Refer2("V01_05", "VN1_503", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_93 As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1), 0, Refer2("V01_05", "VN1_505+VN1_506+VN1_507", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_94 As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1), 0, Refer2("V01_05", "VN1_504", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And 区分 = '" & gikbn1 & "'", ""))
                    Dim V_95 As Decimal = If((V_96_5 = 1) Or (V_93_5 = 1), 0, Refer2("V01_05", "VN1_508", "TCD = " & myTCD & " And HCD = " & myHCD & " And TUKI = '" & myTUKI & "' And 区分 = '" & gikbn1 & "'", ""))

                    ' The whole UPDATE text is rebuilt into strsql for each row. The select text
                    ' is no longer needed at this point, because the reader was already opened
                    ' with it.
                    strsql = "UPDATE 別表V SET "
                    strsql &= " V_1 =  " & V_1
                    strsql &= ",V_3 =  " & V_3
                    strsql &= ",V_4 =  " & V_4
                    strsql &= ",V_5 =  " & V_5
                    strsql &= ",V_111 =  " & V_111
                    strsql &= ",V_6 =  " & V_6
                    strsql &= ",V_12 =  " & V_12
                    strsql &= ",V_14 =  " & V_14
                    strsql &= ",V_15 =  " & V_15
                    strsql &= ",V_16 =  " & V_16
                    strsql &= ",V_113 =  " & V_113
                    strsql &= ",V_17 =  " & V_17
                    ' V_111A, V_112A, V_113A, V_114A, V_115A, V_116A and V_117A are always written
                    ' as 0 here, whatever the lookups return.
                    strsql &= ",V_111A =  " & 0
                    strsql &= ",V_23 =  " & V_23
                    strsql &= ",V_25 =  " & V_25
                    strsql &= ",V_26 =  " & V_26
                    strsql &= ",V_27 =  " & V_27
                    strsql &= ",V_115 =  " & V_115
                    strsql &= ",V_28 =  " & V_28
                    strsql &= ",V_112A =  " & 0
                    strsql &= ",V_34 =  " & V_34
                    strsql &= ",V_36 =  " & V_36
                    strsql &= ",V_37 =  " & V_37
                    strsql &= ",V_38 =  " & V_38
                    strsql &= ",V_117 =  " & V_117
                    strsql &= ",V_39 =  " & V_39
                    strsql &= ",V_113A =  " & 0
                    strsql &= ",V_45 =  " & V_45
                    strsql &= ",V_47 =  " & V_47
                    strsql &= ",V_48 =  " & V_48
                    strsql &= ",V_49 =  " & V_49
                    strsql &= ",V_119 =  " & V_119
                    strsql &= ",V_50 =  " & V_50
                    strsql &= ",V_114A =  " & 0
                    strsql &= ",V_300 =  " & V_300
                    strsql &= ",V_301 =  " & V_301
                    strsql &= ",V_302 =  " & V_302
                    strsql &= ",V_303 =  " & V_303
                    strsql &= ",V_304 =  " & V_304
                    strsql &= ",V_305 =  " & V_305
                    strsql &= ",V_115A =  " & 0
                    strsql &= ",V_56 =  " & V_56
                    strsql &= ",V_58 =  " & V_58
                    strsql &= ",V_59 =  " & V_59
                    strsql &= ",V_60 =  " & V_60
                    strsql &= ",V_121 =  " & V_121
                    strsql &= ",V_61 =  " & V_61
                    strsql &= ",V_67 =  " & V_67
                    strsql &= ",V_69 =  " & V_69
                    strsql &= ",V_70 =  " & V_70
                    strsql &= ",V_71 =  " & V_71
                    strsql &= ",V_123 =  " & V_123
                    strsql &= ",V_72 =  " & V_72
                    strsql &= ",V_51A =  " & V_51A
                    strsql &= ",V_52A =  " & V_52A
                    strsql &= ",V_53A =  " & V_53A
                    strsql &= ",V_54A =  " & V_54A
                    strsql &= ",V_55A =  " & V_55A
                    strsql &= ",V_56A =  " & V_56A
                    strsql &= ",V_57A =  " & V_57A
                    strsql &= ",V_58A =  " & V_58A
                    strsql &= ",V_59A =  " & V_59A
                    strsql &= ",V_60A =  " & V_60A
                    strsql &= ",V_89 =  " & V_89
                    strsql &= ",V_91 =  " & V_91
                    strsql &= ",V_92 =  " & V_92
                    strsql &= ",V_93 =  " & V_93
                    ' The column names here do not match the local names one-to-one. Column V_127
                    ' receives the local V_94 (the VN1_504 value), and column V_94 receives the
                    ' local V_95 (the VN1_508 value).
                    strsql &= ",V_127 =  " & V_94
                    strsql &= ",V_94 =  " & V_95
                    strsql &= ",V_116A =  " & 0
                    ' + binds tighter than &, so each total is summed as a Decimal before being
                    ' appended. Example: V_1=100, V_12=50 and every other term 0 appends 150, not
                    ' 10050. Each total adds the same-position figure from all eleven groups.
                    strsql &= ",V_91A =  " & V_1 + V_12 + V_23 + V_34 + V_45 + V_300 + V_56 + V_67 + V_51A + V_56A + V_89
                    strsql &= ",V_92A =  " & V_3 + V_14 + V_25 + V_36 + V_47 + V_301 + V_58 + V_69 + V_52A + V_57A + V_91
                    strsql &= ",V_93A =  " & V_4 + V_15 + V_26 + V_37 + V_48 + V_302 + V_59 + V_70 + V_53A + V_58A + V_92
                    strsql &= ",V_94A =  " & V_5 + V_16 + V_27 + V_38 + V_49 + V_303 + V_60 + V_71 + V_54A + V_59A + V_93
                    ' V_95A adds nine terms, because the V01_01 groups have no figure in this
                    ' position. Its V01_05 term is the local V_94, which is also the value written
                    ' to column V_127.
                    strsql &= ",V_95A =  " & V_111 + V_113 + V_115 + V_117 + V_119 + V_304 + V_121 + V_123 + V_94
                    ' V_96A takes the last figure of each group, ending with the local V_95, which
                    ' is the value written to column V_94.
                    strsql &= ",V_96A =  " & V_6 + V_17 + V_28 + V_39 + V_50 + V_305 + V_61 + V_72 + V_55A + V_60A + V_95
                    strsql &= ",V_117A =  " & 0
                    ' Notes are carried over. In June they are cleared to blank. In every other
                    ' month they are copied from the 別表V row one month earlier, matched on TCD,
                    ' HCD, 区分 and month. Example: for 2024/07 the value is read from 2024/06, and
                    ' for 2024/06 it becomes ''. The month here comes from explicit yyyyMMdd text
                    ' at offset 4, unlike the default-text read used by the period flags.
                    strsql &= ",V_901 =  '" & SqlLiteral(If(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd").ToString.Substring(4, 2) = "06", "", Refer("別表V", "V_901", "TCD = " & myTCD & " And HCD = " & myHCD & " And 区分 = " & gikbn1.ToString & " And TUKI = '" & DateAdd("m", -1, gﾈﾝｹﾞﾂ) & "'", ""))) & "'"
                    strsql &= ",V_902 =  '" & SqlLiteral(If(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd").ToString.Substring(4, 2) = "06", "", Refer("別表V", "V_902", "TCD = " & myTCD & " And HCD = " & myHCD & " And 区分 = " & gikbn1.ToString & " And TUKI = '" & DateAdd("m", -1, gﾈﾝｹﾞﾂ) & "'", ""))) & "'"
                    strsql &= ",V_903 =  '" & SqlLiteral(If(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd").ToString.Substring(4, 2) = "06", "", Refer("別表V", "V_903", "TCD = " & myTCD & " And HCD = " & myHCD & " And 区分 = " & gikbn1.ToString & " And TUKI = '" & DateAdd("m", -1, gﾈﾝｹﾞﾂ) & "'", ""))) & "'"


                    ' Restricts the update to the one row just read, identified by its PKSEQ from
                    ' the reader.
                    strsql += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    ' Each row is written as soon as its values are built, while the select reader
                    ' is still open, so rows already updated stay updated if a later row fails.
                    db.ExecuteSql(strsql)
                End While
            End If
            ' Reached only after the loop finishes, or after HasRows was false.
            flag = True
        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original exception as the
            ' inner exception, so the caller sees which step failed.
            Throw New Exception("別V転記11 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure. The Nothing check covers the case where
            ' ExecuteSql2 threw before a reader was assigned.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
        ' Always True here, because every failure path leaves by the rethrow in Catch.
        Return flag
    End Function
#End Region

End Class

End Namespace
