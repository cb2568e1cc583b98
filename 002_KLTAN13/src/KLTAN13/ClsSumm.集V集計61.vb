' Nets the April and May detail amounts out of each summary row and writes the results back to the
' summary table. A single query joins the summary table 別表集V (tb1) to the detail table 別表V (tb2)
' on TCD, HCD and 区分, keeps detail rows in the requested month range whose month is 04 or 05 and
' whose year matches their NENDO year, and sorts them by TCD and HCD. While reading, running
' totals of the detail columns are kept per TCD and HCD key. Each row issues an UPDATE that sets
' every detail column to the summary value minus the running total, recomputes the six cross-group
' total columns, and zeroes a fixed set of other columns.
Imports System.Data.Odbc
Imports iTextSharp.text
Imports iTextSharp.text.html
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html.simpleparser
Imports System.Data.OleDb
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.UI

Namespace KLTAN13
Partial Public Class ClsSumm

    ''' <summary>
    ''' 集V集計61
    ''' </summary>
    ''' <param name="g開始月">開始月</param>
    ''' <param name="g終了月">終了月</param>
    ''' <param name="g区分">区分</param>
    Public Function 集V集計61(g開始月 As String, g終了月 As String, g区分 As Integer) As Boolean

        ' Declared outside the Try so the Finally block can dispose it; it stays Nothing if the
        ' query call throws, which is why the Finally checks it before disposing.
        Dim dr1 As OdbcDataReader = Nothing
        Dim NENDO As String

        ' Per-row results. The unsubtracted columns (V_1, V_12, V_23, V_34, V_45, V_61A, V_300,
        ' V_56, V_67, V_51A, V_56A, V_89) are copied straight from tb1. The others are tb1 minus
        ' the running total. All the ones used are reassigned on every row, so no value carries
        ' over from a previous key.
        Dim V_1 As Decimal
        Dim V_3 As Decimal
        Dim V_4 As Decimal
        Dim V_5 As Decimal
        Dim V_111 As Decimal
        Dim V_6 As Decimal
        Dim V_12 As Decimal
        Dim V_14 As Decimal
        Dim V_15 As Decimal
        Dim V_16 As Decimal
        Dim V_113 As Decimal
        Dim V_17 As Decimal
        Dim V_111A As Decimal
        Dim V_23 As Decimal
        Dim V_25 As Decimal
        Dim V_26 As Decimal
        Dim V_27 As Decimal
        Dim V_115 As Decimal
        Dim V_28 As Decimal
        Dim V_112A As Decimal
        Dim V_34 As Decimal
        Dim V_36 As Decimal
        Dim V_37 As Decimal
        Dim V_38 As Decimal
        Dim V_117 As Decimal
        Dim V_39 As Decimal
        Dim V_113A As Decimal
        Dim V_45 As Decimal
        Dim V_47 As Decimal
        Dim V_48 As Decimal
        Dim V_49 As Decimal
        Dim V_119 As Decimal
        Dim V_50 As Decimal
        Dim V_61A As Decimal
        Dim V_62A As Decimal
        Dim V_63A As Decimal
        Dim V_64A As Decimal
        Dim V_118A As Decimal
        Dim V_65A As Decimal
        Dim V_114A As Decimal
        Dim V_300 As Decimal
        Dim V_301 As Decimal
        Dim V_302 As Decimal
        Dim V_303 As Decimal
        Dim V_304 As Decimal
        Dim V_305 As Decimal
        Dim V_115A As Decimal
        Dim V_56 As Decimal
        Dim V_58 As Decimal
        Dim V_59 As Decimal
        Dim V_60 As Decimal
        Dim V_121 As Decimal
        Dim V_61 As Decimal
        Dim V_67 As Decimal
        Dim V_69 As Decimal
        Dim V_70 As Decimal
        Dim V_71 As Decimal
        Dim V_123 As Decimal
        Dim V_72 As Decimal
        Dim V_51A As Decimal
        Dim V_52A As Decimal
        Dim V_53A As Decimal
        Dim V_54A As Decimal
        Dim V_55A As Decimal
        Dim V_56A As Decimal
        Dim V_57A As Decimal
        Dim V_58A As Decimal
        Dim V_59A As Decimal
        Dim V_60A As Decimal
        Dim V_89 As Decimal
        Dim V_91 As Decimal
        Dim V_92 As Decimal
        Dim V_93 As Decimal
        Dim V_127 As Decimal
        Dim V_94 As Decimal
        Dim V_116A As Decimal
        Dim V_91A As Decimal
        Dim V_92A As Decimal
        Dim V_93A As Decimal
        Dim V_94A As Decimal
        Dim V_95A As Decimal
        Dim V_96A As Decimal
        Dim V_117A As Decimal
        Dim V_97A As Decimal
        Dim V_98A As Decimal
        Dim V_100A As Decimal

        ' These are running totals of the detail columns. They start at zero, go back to zero
        ' whenever the TCD and HCD pair changes, and are added to on every row the reader returns.
        Dim s_V_3 As Decimal
        Dim s_V_4 As Decimal
        Dim s_V_5 As Decimal
        Dim s_V_111 As Decimal
        Dim s_V_6 As Decimal
        Dim s_V_14 As Decimal
        Dim s_V_15 As Decimal
        Dim s_V_16 As Decimal
        Dim s_V_113 As Decimal
        Dim s_V_17 As Decimal
        Dim s_V_25 As Decimal
        Dim s_V_26 As Decimal
        Dim s_V_27 As Decimal
        Dim s_V_115 As Decimal
        Dim s_V_28 As Decimal
        Dim s_V_36 As Decimal
        Dim s_V_37 As Decimal
        Dim s_V_38 As Decimal
        Dim s_V_117 As Decimal
        Dim s_V_39 As Decimal
        Dim s_V_47 As Decimal
        Dim s_V_48 As Decimal
        Dim s_V_49 As Decimal
        Dim s_V_119 As Decimal
        Dim s_V_50 As Decimal
        Dim s_V_62A As Decimal
        Dim s_V_63A As Decimal
        Dim s_V_64A As Decimal
        Dim s_V_118A As Decimal
        Dim s_V_65A As Decimal
        Dim s_V_301 As Decimal
        Dim s_V_302 As Decimal
        Dim s_V_303 As Decimal
        Dim s_V_304 As Decimal
        Dim s_V_305 As Decimal
        Dim s_V_58 As Decimal
        Dim s_V_59 As Decimal
        Dim s_V_60 As Decimal
        Dim s_V_121 As Decimal
        Dim s_V_61 As Decimal
        Dim s_V_69 As Decimal
        Dim s_V_80 As Decimal
        Dim s_V_70 As Decimal
        Dim s_V_81 As Decimal
        Dim s_V_71 As Decimal
        Dim s_V_82 As Decimal
        Dim s_V_123 As Decimal
        Dim s_V_125 As Decimal
        Dim s_V_72 As Decimal
        Dim s_V_83 As Decimal
        Dim s_V_52A As Decimal
        Dim s_V_53A As Decimal
        Dim s_V_54A As Decimal
        Dim s_V_55A As Decimal
        Dim s_V_57A As Decimal
        Dim s_V_58A As Decimal
        Dim s_V_59A As Decimal
        Dim s_V_60A As Decimal
        Dim s_V_91 As Decimal
        Dim s_V_92 As Decimal
        Dim s_V_93 As Decimal
        Dim s_V_127 As Decimal
        Dim s_V_94 As Decimal
        ' Starts as Nothing. VB string comparison treats Nothing like an empty string, and every
        ' key contains a tab, so the first row read always differs and triggers a reset.
        Dim 前キー As String = Nothing

        集V集計61 = False
        Dim strSQL As String
        ' Both tables have columns with the same names (V_3, V_4 and so on), so every column is
        ' aliased with a tb1_ or tb2_ prefix to let the reader tell the summary value from the
        ' detail value.
        strSQL = "Select "

        strSQL &= " tb1.NENDO As tb1_NENDO"
        strSQL &= ", tb1.TUKI As tb1_TUKI"
        strSQL &= ", tb1.TCD As tb1_TCD"
        strSQL &= ", tb1.HCD As tb1_HCD"
        strSQL &= ", tb1.DIV As tb1_DIV"
        strSQL &= ", tb1.CHKKEY As tb1_CHKKEY"
        ' The tb1 block reads the stored summary values. Only some of them are subtracted from.
        ' The rest either pass through into the V_91A total or are selected without being used
        ' further.
        strSQL &= ", tb1.V_1 As tb1_V_1"
        strSQL &= ", tb1.V_3 As tb1_V_3"
        strSQL &= ", tb1.V_4 As tb1_V_4"
        strSQL &= ", tb1.V_5 As tb1_V_5"
        strSQL &= ", tb1.V_111 As tb1_V_111"
        strSQL &= ", tb1.V_6 As tb1_V_6"
        strSQL &= ", tb1.V_12 As tb1_V_12"
        strSQL &= ", tb1.V_14 As tb1_V_14"
        strSQL &= ", tb1.V_15 As tb1_V_15"
        strSQL &= ", tb1.V_16 As tb1_V_16"
        strSQL &= ", tb1.V_113 As tb1_V_113"
        strSQL &= ", tb1.V_17 As tb1_V_17"
        strSQL &= ", tb1.V_111A As tb1_V_111A"
        strSQL &= ", tb1.V_23 As tb1_V_23"
        strSQL &= ", tb1.V_25 As tb1_V_25"
        strSQL &= ", tb1.V_26 As tb1_V_26"
        strSQL &= ", tb1.V_27 As tb1_V_27"
        strSQL &= ", tb1.V_115 As tb1_V_115"
        strSQL &= ", tb1.V_28 As tb1_V_28"
        strSQL &= ", tb1.V_112A As tb1_V_112A"
        strSQL &= ", tb1.V_34 As tb1_V_34"
        strSQL &= ", tb1.V_36 As tb1_V_36"
        strSQL &= ", tb1.V_37 As tb1_V_37"
        strSQL &= ", tb1.V_38 As tb1_V_38"
        strSQL &= ", tb1.V_117 As tb1_V_117"
        strSQL &= ", tb1.V_39 As tb1_V_39"
        strSQL &= ", tb1.V_113A As tb1_V_113A"
        strSQL &= ", tb1.V_45 As tb1_V_45"
        strSQL &= ", tb1.V_47 As tb1_V_47"
        strSQL &= ", tb1.V_48 As tb1_V_48"
        strSQL &= ", tb1.V_49 As tb1_V_49"
        strSQL &= ", tb1.V_119 As tb1_V_119"
        strSQL &= ", tb1.V_50 As tb1_V_50"
        strSQL &= ", tb1.V_61A As tb1_V_61A"
        strSQL &= ", tb1.V_62A As tb1_V_62A"
        strSQL &= ", tb1.V_63A As tb1_V_63A"
        strSQL &= ", tb1.V_64A As tb1_V_64A"
        strSQL &= ", tb1.V_118A As tb1_V_118A"
        strSQL &= ", tb1.V_65A As tb1_V_65A"
        strSQL &= ", tb1.V_114A As tb1_V_114A"
        strSQL &= ", tb1.V_300 As tb1_V_300"
        strSQL &= ", tb1.V_301 As tb1_V_301"
        strSQL &= ", tb1.V_302 As tb1_V_302"
        strSQL &= ", tb1.V_303 As tb1_V_303"
        strSQL &= ", tb1.V_304 As tb1_V_304"
        strSQL &= ", tb1.V_305 As tb1_V_305"
        strSQL &= ", tb1.V_115A As tb1_V_115A"
        strSQL &= ", tb1.V_56 As tb1_V_56"
        strSQL &= ", tb1.V_58 As tb1_V_58"
        strSQL &= ", tb1.V_59 As tb1_V_59"
        strSQL &= ", tb1.V_60 As tb1_V_60"
        strSQL &= ", tb1.V_121 As tb1_V_121"
        strSQL &= ", tb1.V_61 As tb1_V_61"
        strSQL &= ", tb1.V_67 As tb1_V_67"
        strSQL &= ", tb1.V_69 As tb1_V_69"
        strSQL &= ", tb1.V_70 As tb1_V_70"
        strSQL &= ", tb1.V_71 As tb1_V_71"
        strSQL &= ", tb1.V_123 As tb1_V_123"
        strSQL &= ", tb1.V_72 As tb1_V_72"
        strSQL &= ", tb1.V_51A As tb1_V_51A"
        strSQL &= ", tb1.V_52A As tb1_V_52A"
        strSQL &= ", tb1.V_53A As tb1_V_53A"
        strSQL &= ", tb1.V_54A As tb1_V_54A"
        strSQL &= ", tb1.V_55A As tb1_V_55A"
        strSQL &= ", tb1.V_56A As tb1_V_56A"
        strSQL &= ", tb1.V_57A As tb1_V_57A"
        strSQL &= ", tb1.V_58A As tb1_V_58A"
        strSQL &= ", tb1.V_59A As tb1_V_59A"
        strSQL &= ", tb1.V_60A As tb1_V_60A"
        strSQL &= ", tb1.V_89 As tb1_V_89"
        strSQL &= ", tb1.V_91 As tb1_V_91"
        strSQL &= ", tb1.V_92 As tb1_V_92"
        strSQL &= ", tb1.V_93 As tb1_V_93"
        strSQL &= ", tb1.V_127 As tb1_V_127"
        strSQL &= ", tb1.V_94 As tb1_V_94"
        strSQL &= ", tb1.V_116A As tb1_V_116A"
        strSQL &= ", tb1.V_91A As tb1_V_91A"
        strSQL &= ", tb1.V_92A As tb1_V_92A"
        strSQL &= ", tb1.V_93A As tb1_V_93A"
        strSQL &= ", tb1.V_94A As tb1_V_94A"
        strSQL &= ", tb1.V_95A As tb1_V_95A"
        strSQL &= ", tb1.V_96A As tb1_V_96A"
        strSQL &= ", tb1.V_117A As tb1_V_117A"
        strSQL &= ", tb1.V_97A As tb1_V_97A"
        strSQL &= ", tb1.V_98A As tb1_V_98A"
        strSQL &= ", tb1.V_100A As tb1_V_100A"
        ' The tb2 block holds only the detail columns that are subtracted, plus V_80, V_81, V_82,
        ' V_125 and V_83, which are netted into other totals further down rather than summed on
        ' their own.
        strSQL &= ", tb2.V_3 As tb2_V_3"
        strSQL &= ", tb2.V_4 As tb2_V_4"
        strSQL &= ", tb2.V_5 As tb2_V_5"
        strSQL &= ", tb2.V_111 As tb2_V_111"
        strSQL &= ", tb2.V_6 As tb2_V_6"
        strSQL &= ", tb2.V_14 As tb2_V_14"
        strSQL &= ", tb2.V_15 As tb2_V_15"
        strSQL &= ", tb2.V_16 As tb2_V_16"
        strSQL &= ", tb2.V_113 As tb2_V_113"
        strSQL &= ", tb2.V_17 As tb2_V_17"
        strSQL &= ", tb2.V_25 As tb2_V_25"
        strSQL &= ", tb2.V_26 As tb2_V_26"
        strSQL &= ", tb2.V_27 As tb2_V_27"
        strSQL &= ", tb2.V_115 As tb2_V_115"
        strSQL &= ", tb2.V_28 As tb2_V_28"
        strSQL &= ", tb2.V_36 As tb2_V_36"
        strSQL &= ", tb2.V_37 As tb2_V_37"
        strSQL &= ", tb2.V_38 As tb2_V_38"
        strSQL &= ", tb2.V_117 As tb2_V_117"
        strSQL &= ", tb2.V_39 As tb2_V_39"
        strSQL &= ", tb2.V_47 As tb2_V_47"
        strSQL &= ", tb2.V_48 As tb2_V_48"
        strSQL &= ", tb2.V_49 As tb2_V_49"
        strSQL &= ", tb2.V_119 As tb2_V_119"
        strSQL &= ", tb2.V_50 As tb2_V_50"
        strSQL &= ", tb2.V_62A As tb2_V_62A"
        strSQL &= ", tb2.V_63A As tb2_V_63A"
        strSQL &= ", tb2.V_64A As tb2_V_64A"
        strSQL &= ", tb2.V_118A As tb2_V_118A"
        strSQL &= ", tb2.V_65A As tb2_V_65A"
        strSQL &= ", tb2.V_301 As tb2_V_301"
        strSQL &= ", tb2.V_302 As tb2_V_302"
        strSQL &= ", tb2.V_303 As tb2_V_303"
        strSQL &= ", tb2.V_304 As tb2_V_304"
        strSQL &= ", tb2.V_305 As tb2_V_305"
        strSQL &= ", tb2.V_58 As tb2_V_58"
        strSQL &= ", tb2.V_59 As tb2_V_59"
        strSQL &= ", tb2.V_60 As tb2_V_60"
        strSQL &= ", tb2.V_121 As tb2_V_121"
        strSQL &= ", tb2.V_61 As tb2_V_61"
        strSQL &= ", tb2.V_69 As tb2_V_69"
        strSQL &= ", tb2.V_80 As tb2_V_80"
        strSQL &= ", tb2.V_70 As tb2_V_70"
        strSQL &= ", tb2.V_81 As tb2_V_81"
        strSQL &= ", tb2.V_71 As tb2_V_71"
        strSQL &= ", tb2.V_82 As tb2_V_82"
        strSQL &= ", tb2.V_123 As tb2_V_123"
        strSQL &= ", tb2.V_125 As tb2_V_125"
        strSQL &= ", tb2.V_72 As tb2_V_72"
        strSQL &= ", tb2.V_83 As tb2_V_83"
        strSQL &= ", tb2.V_52A As tb2_V_52A"
        strSQL &= ", tb2.V_53A As tb2_V_53A"
        strSQL &= ", tb2.V_54A As tb2_V_54A"
        strSQL &= ", tb2.V_55A As tb2_V_55A"
        strSQL &= ", tb2.V_57A As tb2_V_57A"
        strSQL &= ", tb2.V_58A As tb2_V_58A"
        strSQL &= ", tb2.V_59A As tb2_V_59A"
        strSQL &= ", tb2.V_60A As tb2_V_60A"
        strSQL &= ", tb2.V_91 As tb2_V_91"
        strSQL &= ", tb2.V_92 As tb2_V_92"
        strSQL &= ", tb2.V_93 As tb2_V_93"
        strSQL &= ", tb2.V_127 As tb2_V_127"
        strSQL &= ", tb2.V_94 as tb2_V_94"
        strSQL &= " from 別表集V as tb1"
        ' An inner join, so a summary row with no matching detail row in the filtered months
        ' produces no output and is not updated at all. A summary row with several matching detail
        ' rows appears once per detail row.
        strSQL &= " inner join 別表V as tb2 on tb1.TCD =  tb2.TCD And tb1.HCD =  tb2.HCD And tb1.区分 =  tb2.区分"

        ' Single quotes in the month bounds are doubled so they stay inside the string literals,
        ' and BETWEEN includes both bounds. Only detail rows whose TUKI month is 04 or 05 and
        ' whose TUKI year equals their NENDO year pass. g区分 is an Integer, so it is concatenated
        ' as plain digits.
        strSQL &= " " & " where " & " tb2.TUKI" & " between '" & Replace(g開始月, "'", "''") & "' and '" & Replace(g終了月, "'", "''") & "'" &
            " and " & " (to_char(tb2.TUKI,'MM') = '04' or to_char(tb2.TUKI,'MM') = '05') " &
            " and " & " to_char(tb2.NENDO,'YYYY') = to_char(tb2.TUKI,'YYYY') " &
            " and " & " tb1.区分 =  " & g区分
        ' The reset logic depends on this ordering. If rows for the same TCD and HCD were not
        ' adjacent, a key would be reset partway through and its totals would be undercounted.
        strSQL &= " order by tb1.TCD, tb1.HCD"


        Try
            ' The returned reader is read forward only, once. Each row's UPDATE is issued while
            ' this reader is still open.
            dr1 = db.ExecuteSql2(strSQL, -1)

            ' With no matching rows, nothing is updated and the method still returns True.
            If dr1.HasRows = True Then
                While dr1.Read

                    ' The tab between TCD and HCD keeps pairs such as "1","23" and "12","3" from
                    ' producing the same key. 区分 is left out of the key because the query already
                    ' fixes it to g区分.
                    Dim キー As String = dr1("tb1_TCD").ToString() & vbTab & dr1("tb1_HCD").ToString()
                    ' A new key starts a fresh set of running totals. Inside one key, the totals
                    ' keep growing across its April and May rows.
                    If キー <> 前キー Then
                        s_V_3 = 0 : s_V_4 = 0 : s_V_5 = 0 : s_V_111 = 0 : s_V_6 = 0 : s_V_14 = 0 : s_V_15 = 0 : s_V_16 = 0
                        s_V_113 = 0 : s_V_17 = 0 : s_V_25 = 0 : s_V_26 = 0 : s_V_27 = 0 : s_V_115 = 0 : s_V_28 = 0 : s_V_36 = 0
                        s_V_37 = 0 : s_V_38 = 0 : s_V_117 = 0 : s_V_39 = 0 : s_V_47 = 0 : s_V_48 = 0 : s_V_49 = 0 : s_V_119 = 0
                        s_V_50 = 0 : s_V_62A = 0 : s_V_63A = 0 : s_V_64A = 0 : s_V_118A = 0 : s_V_65A = 0 : s_V_301 = 0 : s_V_302 = 0
                        s_V_303 = 0 : s_V_304 = 0 : s_V_305 = 0 : s_V_58 = 0 : s_V_59 = 0 : s_V_60 = 0 : s_V_121 = 0 : s_V_61 = 0
                        s_V_69 = 0 : s_V_70 = 0 : s_V_71 = 0 : s_V_123 = 0 : s_V_72 = 0 : s_V_52A = 0 : s_V_53A = 0 : s_V_54A = 0
                        s_V_55A = 0 : s_V_57A = 0 : s_V_58A = 0 : s_V_59A = 0 : s_V_60A = 0 : s_V_91 = 0 : s_V_92 = 0 : s_V_93 = 0
                        s_V_127 = 0 : s_V_94 = 0
                        前キー = キー
                    End If
                    ' Adds this detail row to the key's running totals before the subtraction
                    ' below, so the current row is already included in what gets subtracted.
                    s_V_3 += dr1("tb2_V_3")
                    s_V_4 += dr1("tb2_V_4")
                    s_V_5 += dr1("tb2_V_5")
                    s_V_111 += dr1("tb2_V_111")
                    s_V_6 += dr1("tb2_V_6")
                    s_V_14 += dr1("tb2_V_14")
                    s_V_15 += dr1("tb2_V_15")
                    s_V_16 += dr1("tb2_V_16")
                    s_V_113 += dr1("tb2_V_113")
                    s_V_17 += dr1("tb2_V_17")
                    s_V_25 += dr1("tb2_V_25")
                    s_V_26 += dr1("tb2_V_26")
                    s_V_27 += dr1("tb2_V_27")
                    s_V_115 += dr1("tb2_V_115")
                    s_V_28 += dr1("tb2_V_28")
                    s_V_36 += dr1("tb2_V_36")
                    s_V_37 += dr1("tb2_V_37")
                    s_V_38 += dr1("tb2_V_38")
                    s_V_117 += dr1("tb2_V_117")
                    s_V_39 += dr1("tb2_V_39")
                    s_V_47 += dr1("tb2_V_47")
                    s_V_48 += dr1("tb2_V_48")
                    s_V_49 += dr1("tb2_V_49")
                    s_V_119 += dr1("tb2_V_119")
                    s_V_50 += dr1("tb2_V_50")
                    s_V_62A += dr1("tb2_V_62A")
                    s_V_63A += dr1("tb2_V_63A")
                    s_V_64A += dr1("tb2_V_64A")
                    s_V_118A += dr1("tb2_V_118A")
                    s_V_65A += dr1("tb2_V_65A")

                    s_V_301 += dr1("tb2_V_301")
                    s_V_302 += dr1("tb2_V_302")
                    s_V_303 += dr1("tb2_V_303")
                    s_V_304 += dr1("tb2_V_304")
                    s_V_305 += dr1("tb2_V_305")

                    s_V_58 += dr1("tb2_V_58")
                    s_V_59 += dr1("tb2_V_59")
                    s_V_60 += dr1("tb2_V_60")
                    s_V_121 += dr1("tb2_V_121")
                    s_V_61 += dr1("tb2_V_61")
                    ' These five totals take each detail value minus its paired column. For
                    ' example, tb2 V_69 = 50 with tb2 V_80 = 20 adds 30 to s_V_69. With tb1 V_69 =
                    ' 200 on that first row, V_69 becomes 170.
                    s_V_69 += dr1("tb2_V_69") - dr1("tb2_V_80")
                    s_V_70 += dr1("tb2_V_70") - dr1("tb2_V_81")
                    s_V_71 += dr1("tb2_V_71") - dr1("tb2_V_82")
                    s_V_123 += dr1("tb2_V_123") - dr1("tb2_V_125")
                    s_V_72 += dr1("tb2_V_72") - dr1("tb2_V_83")
                    s_V_52A += dr1("tb2_V_52A")
                    s_V_53A += dr1("tb2_V_53A")
                    s_V_54A += dr1("tb2_V_54A")
                    s_V_55A += dr1("tb2_V_55A")
                    s_V_57A += dr1("tb2_V_57A")
                    s_V_58A += dr1("tb2_V_58A")
                    s_V_59A += dr1("tb2_V_59A")
                    s_V_60A += dr1("tb2_V_60A")
                    s_V_91 += dr1("tb2_V_91")
                    s_V_92 += dr1("tb2_V_92")
                    s_V_93 += dr1("tb2_V_93")
                    s_V_127 += dr1("tb2_V_127")
                    s_V_94 += dr1("tb2_V_94")

                    ' The unsubtracted columns are read as-is. They are not written back, and they
                    ' are used only in the V_91A sum.
                    V_1 = dr1("tb1_V_1")
                    ' The running total is subtracted, not just this row's value. Take tb1 V_3
                    ' read as 1000 on two rows with tb2 V_3 of 300 and then 200. The first UPDATE
                    ' writes 700 and the second writes 1000 − 500 = 500, so the key's last row
                    ' leaves the net of all its detail rows.
                    V_3 = (dr1("tb1_V_3") - s_V_3)
                    V_4 = (dr1("tb1_V_4") - s_V_4)
                    V_5 = (dr1("tb1_V_5") - s_V_5)
                    V_111 = (dr1("tb1_V_111") - s_V_111)
                    V_6 = (dr1("tb1_V_6") - s_V_6)
                    V_12 = dr1("tb1_V_12")
                    V_14 = (dr1("tb1_V_14") - s_V_14)
                    V_15 = (dr1("tb1_V_15") - s_V_15)
                    V_16 = (dr1("tb1_V_16") - s_V_16)
                    V_113 = (dr1("tb1_V_113") - s_V_113)
                    V_17 = (dr1("tb1_V_17") - s_V_17)
                    V_23 = dr1("tb1_V_23")
                    V_25 = (dr1("tb1_V_25") - s_V_25)
                    V_26 = (dr1("tb1_V_26") - s_V_26)
                    V_27 = (dr1("tb1_V_27") - s_V_27)
                    V_115 = (dr1("tb1_V_115") - s_V_115)
                    V_28 = (dr1("tb1_V_28") - s_V_28)
                    V_34 = dr1("tb1_V_34")
                    V_36 = (dr1("tb1_V_36") - s_V_36)
                    V_37 = (dr1("tb1_V_37") - s_V_37)
                    V_38 = (dr1("tb1_V_38") - s_V_38)
                    V_117 = (dr1("tb1_V_117") - s_V_117)
                    V_39 = (dr1("tb1_V_39") - s_V_39)
                    V_45 = dr1("tb1_V_45")
                    V_47 = (dr1("tb1_V_47") - s_V_47)
                    V_48 = (dr1("tb1_V_48") - s_V_48)
                    V_49 = (dr1("tb1_V_49") - s_V_49)
                    V_119 = (dr1("tb1_V_119") - s_V_119)
                    V_50 = (dr1("tb1_V_50") - s_V_50)
                    V_61A = dr1("tb1_V_61A")
                    V_62A = (dr1("tb1_V_62A") - s_V_62A)
                    V_63A = (dr1("tb1_V_63A") - s_V_63A)
                    V_64A = (dr1("tb1_V_64A") - s_V_64A)
                    V_118A = (dr1("tb1_V_118A") - s_V_118A)
                    V_65A = (dr1("tb1_V_65A") - s_V_65A)
                    V_300 = dr1("tb1_V_300")
                    V_301 = (dr1("tb1_V_301") - s_V_301)
                    V_302 = (dr1("tb1_V_302") - s_V_302)
                    V_303 = (dr1("tb1_V_303") - s_V_303)
                    V_304 = (dr1("tb1_V_304") - s_V_304)
                    V_305 = (dr1("tb1_V_305") - s_V_305)
                    V_56 = dr1("tb1_V_56")
                    V_58 = (dr1("tb1_V_58") - s_V_58)
                    V_59 = (dr1("tb1_V_59") - s_V_59)
                    V_60 = (dr1("tb1_V_60") - s_V_60)
                    V_121 = (dr1("tb1_V_121") - s_V_121)
                    V_61 = (dr1("tb1_V_61") - s_V_61)
                    V_67 = dr1("tb1_V_67")
                    V_69 = (dr1("tb1_V_69") - s_V_69)
                    V_70 = (dr1("tb1_V_70") - s_V_70)
                    V_71 = (dr1("tb1_V_71") - s_V_71)
                    V_123 = (dr1("tb1_V_123") - s_V_123)
                    V_72 = (dr1("tb1_V_72") - s_V_72)

                    V_51A = dr1("tb1_V_51A")
                    V_52A = (dr1("tb1_V_52A") - s_V_52A)
                    V_53A = (dr1("tb1_V_53A") - s_V_53A)
                    V_54A = (dr1("tb1_V_54A") - s_V_54A)
                    V_55A = (dr1("tb1_V_55A") - s_V_55A)
                    V_56A = dr1("tb1_V_56A")
                    V_57A = (dr1("tb1_V_57A") - s_V_57A)
                    V_58A = (dr1("tb1_V_58A") - s_V_58A)
                    V_59A = (dr1("tb1_V_59A") - s_V_59A)
                    V_60A = (dr1("tb1_V_60A") - s_V_60A)
                    V_89 = dr1("tb1_V_89")
                    V_91 = (dr1("tb1_V_91") - s_V_91)
                    V_92 = (dr1("tb1_V_92") - s_V_92)
                    V_93 = (dr1("tb1_V_93") - s_V_93)
                    V_127 = (dr1("tb1_V_127") - s_V_127)
                    V_94 = (dr1("tb1_V_94") - s_V_94)

                    ' The column values are Decimal locals concatenated straight into the SQL
                    ' text, without quotes.
                    Dim sqlupdate1 As String = "UPDATE 別表集V SET "
                    sqlupdate1 &= " V_3" & " =  " & V_3
                    sqlupdate1 &= ",V_4" & " =  " & V_4
                    sqlupdate1 &= ",V_5" & " =  " & V_5
                    sqlupdate1 &= ",V_111" & " =  " & V_111
                    sqlupdate1 &= ",V_6" & " =  " & V_6
                    sqlupdate1 &= ",V_14" & " =  " & V_14
                    sqlupdate1 &= ",V_15" & " =  " & V_15
                    sqlupdate1 &= ",V_16" & " =  " & V_16
                    sqlupdate1 &= ",V_113" & " =  " & V_113
                    sqlupdate1 &= ",V_17" & " =  " & V_17
                    ' V_111A, V_112A, V_113A, V_114A, V_115A and V_116A are written as 0 on every
                    ' update, whatever they held before.
                    sqlupdate1 &= ",V_111A" & " =  " & 0

                    sqlupdate1 &= ",V_25" & " =  " & V_25
                    sqlupdate1 &= ",V_26" & " =  " & V_26
                    sqlupdate1 &= ",V_27" & " =  " & V_27
                    sqlupdate1 &= ",V_115" & " =  " & V_115
                    sqlupdate1 &= ",V_28" & " =  " & V_28
                    sqlupdate1 &= ",V_112A" & " =  " & 0

                    sqlupdate1 &= ",V_36" & " =  " & V_36
                    sqlupdate1 &= ",V_37" & " =  " & V_37
                    sqlupdate1 &= ",V_38" & " =  " & V_38
                    sqlupdate1 &= ",V_117" & " =  " & V_117

                    sqlupdate1 &= ",V_39" & " =  " & V_39
                    sqlupdate1 &= ",V_113A" & " =  " & 0

                    sqlupdate1 &= ",V_47" & " =  " & V_47
                    sqlupdate1 &= ",V_48" & " =  " & V_48
                    sqlupdate1 &= ",V_49" & " =  " & V_49
                    sqlupdate1 &= ",V_119" & " =  " & V_119
                    sqlupdate1 &= ",V_50" & " =  " & V_50

                    sqlupdate1 &= ",V_62A" & " =  " & V_62A
                    sqlupdate1 &= ",V_63A" & " =  " & V_63A
                    sqlupdate1 &= ",V_64A" & " =  " & V_64A
                    sqlupdate1 &= ",V_118A" & " =  " & V_118A
                    sqlupdate1 &= ",V_65A" & " =  " & V_65A
                    sqlupdate1 &= ",V_114A" & " =  " & 0

                    sqlupdate1 &= ",V_301" & " =  " & V_301
                    sqlupdate1 &= ",V_302" & " =  " & V_302
                    sqlupdate1 &= ",V_303" & " =  " & V_303
                    sqlupdate1 &= ",V_304" & " =  " & V_304
                    sqlupdate1 &= ",V_305" & " =  " & V_305
                    sqlupdate1 &= ",V_115A" & " =  " & 0

                    sqlupdate1 &= ",V_58" & " =  " & V_58
                    sqlupdate1 &= ",V_59" & " =  " & V_59
                    sqlupdate1 &= ",V_60" & " =  " & V_60
                    sqlupdate1 &= ",V_121" & " =  " & V_121
                    sqlupdate1 &= ",V_61" & " =  " & V_61
                    sqlupdate1 &= ",V_69" & " =  " & V_69
                    sqlupdate1 &= ",V_70" & " =  " & V_70
                    sqlupdate1 &= ",V_71" & " =  " & V_71
                    sqlupdate1 &= ",V_123" & " =  " & V_123
                    sqlupdate1 &= ",V_72" & " =  " & V_72

                    sqlupdate1 &= ",V_52A" & " =  " & V_52A
                    sqlupdate1 &= ",V_53A" & " =  " & V_53A
                    sqlupdate1 &= ",V_54A" & " =  " & V_54A
                    sqlupdate1 &= ",V_55A" & " =  " & V_55A
                    sqlupdate1 &= ",V_57A" & " =  " & V_57A
                    sqlupdate1 &= ",V_58A" & " =  " & V_58A
                    sqlupdate1 &= ",V_59A" & " =  " & V_59A
                    sqlupdate1 &= ",V_60A" & " =  " & V_60A
                    sqlupdate1 &= ",V_91" & " =  " & V_91
                    sqlupdate1 &= ",V_92" & " =  " & V_92
                    sqlupdate1 &= ",V_93" & " =  " & V_93
                    sqlupdate1 &= ",V_127" & " =  " & V_127
                    sqlupdate1 &= ",V_94" & " =  " & V_94
                    sqlupdate1 &= ",V_116A" & " =  " & 0

                    ' Each of the twelve column groups contributes its first column to V_91A. All
                    ' twelve are the unsubtracted tb1 values. For example, V_1 = 100, V_12 = 50
                    ' and zeros elsewhere give V_91A = 150.
                    sqlupdate1 &= ",V_91A" & " =  " & (V_1 + V_12 + V_23 + V_34 + V_45 + V_61A + V_300 + V_56 + V_67 + V_51A + V_56A + V_89)
                    ' V_92A, V_93A and V_94A each add up the matching position (second, third,
                    ' fourth) of the twelve groups, using the netted values computed above.
                    sqlupdate1 &= ",V_92A" & " =  " & (V_3 + V_14 + V_25 + V_36 + V_47 + V_62A + V_301 + V_58 + V_69 + V_52A + V_57A + V_91)
                    sqlupdate1 &= ",V_93A" & " =  " & (V_4 + V_15 + V_26 + V_37 + V_48 + V_63A + V_302 + V_59 + V_70 + V_53A + V_58A + V_92)
                    sqlupdate1 &= ",V_94A" & " =  " & (V_5 + V_16 + V_27 + V_38 + V_49 + V_64A + V_303 + V_60 + V_71 + V_54A + V_59A + V_93)
                    ' V_95A has only ten terms, because the V_51A and V_56A groups have no fifth
                    ' column. V_96A then adds up the last column of all twelve groups.
                    sqlupdate1 &= ",V_95A" & " =  " & (V_111 + V_113 + V_115 + V_117 + V_119 + V_118A + V_304 + V_121 + V_123 + V_127)
                    sqlupdate1 &= ",V_96A" & " =  " & (V_6 + V_17 + V_28 + V_39 + V_50 + V_65A + V_305 + V_61 + V_72 + V_55A + V_60A + V_94)
                    ' V_117A and V_100A are also forced to 0. V_97A and V_98A are selected but
                    ' never written, so their stored values stay as they are.
                    sqlupdate1 &= ",V_117A" & " =  " & 0
                    sqlupdate1 &= ",V_100A" & " =  " & 0

                    ' The target row is chosen by the TCD and HCD read on this row, inserted
                    ' without quotes, plus g区分. Every summary row with that key and 区分 receives
                    ' the same values.
                    sqlupdate1 += " where " & "TCD = " & dr1("tb1_TCD") & " And " & "HCD = " & dr1("tb1_HCD") & " And " & "区分 = " & g区分 & ";"

                    ' Runs once per detail row, so a key is updated several times. The update from
                    ' its last row is the one that remains.
                    db.ExecuteSql(sqlupdate1, -1)

                End While

            End If

            集V集計61 = True

            ' Leaving from inside the Try still runs the Finally block, so the reader is disposed
            ' on success too.
            Exit Function

        Catch ex As Exception
            ' Any failure, whether in the query, a cast or an UPDATE, is rethrown with the method
            ' name prepended. The original exception is kept as the inner exception. Updates
            ' already executed for earlier rows are not undone here.
            Throw New Exception("集V集計61 " & ex.Message, ex)
        Finally
            ' Runs on both the success and the failure path, so the reader is released even when
            ' an UPDATE throws partway through.
            If dr1 IsNot Nothing Then
                dr1.Dispose()
            End If
        End Try


    End Function


End Class
End Namespace
