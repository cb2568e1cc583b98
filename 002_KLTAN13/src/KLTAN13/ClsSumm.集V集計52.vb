' Deducts April and May amounts held in 別表V from the matching totals in 別表集V, then writes the
' reduced values back along with recomputed column totals. One query joins the two tables on TCD,
' HCD and 区分 and returns rows sorted so that each TCD,HCD pair arrives as one contiguous run. The
' loop keeps running sums that reset whenever the pair changes. May rows feed twelve of the sums,
' while rows from both months feed the V_97A and V_98A sums. An UPDATE is issued after every row
' from the current sums, so the last row of a pair writes that pair's values with all of its sums
' deducted from the tb1 figures carried in that row.
Option Strict Off
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class ClsSumm

#Region "Summ技術18_15　集V集計#52 4月&5月=>前期AmtV1,V12,V23,V34,V44,V45,V61A,V300,V56,V67,V78,V51A,V56A,V89,V97A,V98A"
    ''' <summary>
    ''' 集V集計#52 4月&5月=>前期AmtV1,V12,V23,V34,V44,V45,V61A,V300,V56,V67,V78,V51A,V56A,V89,V97A,V98A
    ''' </summary>
    ''' <param name="g開始月">作成元テーブルの開始日付(yyyy/MM/dd)</param>
    ''' <param name="g終了月">作成元テーブルの終了日付(yyyy/MM/dd)</param>
    ''' <param name="g区分">作成元テーブルの集計区分</param>
    Public Function 集V集計52(ByVal g開始月 As String, ByVal g終了月 As String, ByVal g区分 As Integer) As Boolean

        ' The reader is declared outside the Try so the Finally block can dispose it, including
        ' when the query itself fails and it is still Nothing.
        Dim r As OdbcDataReader = Nothing
        ' Only set to True after the loop completes, so the method either returns True or throws;
        ' a query with no rows still returns True without any updates.
        Dim ret As Boolean = False
        Dim SQL As String
        '合計変数
        Dim sumV1 As Decimal '差引課税売上割合　A
        Dim sumV12 As Decimal '特定収入割合調整前
        Dim sumV23 As Decimal '特定収入割合
        Dim sumV34 As Decimal '課税売上割合　B
        Dim sumV45 As Decimal '課税売上割合　C
        Dim sumV61A As Decimal '課税売上割合　D
        Dim sumV300 As Decimal '課税売上割合　Ｅ
        Dim sumV56 As Decimal '課税売上割合　E
        Dim sumV67 As Decimal '課税売上割合　F
        Dim sumV51A As Decimal '課税売上割合　G
        Dim sumV56A As Decimal '課税売上割合　H
        Dim sumV89 As Decimal '課税売上割合　I
        Dim sumV97A As Decimal '課税売上割合　J
        Dim sumV98A As Decimal '課税売上割合　K
        ' Starts as Nothing, so the first row always counts as a new pair because its key always
        ' contains a comma.
        Dim prevKey As String = Nothing


        ' Columns from tb1 provide the current totals and the per-column amounts that are summed
        ' into the total fields; columns from tb2 are only the amounts to deduct.
        SQL = "select "
        SQL &= " tb1.NENDO as tb1_NENDO"
        SQL &= ",tb1.TUKI as tb1_TUKI"
        SQL &= ",tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"
        SQL &= ",tb1.DIV as tb1_DIV"
        SQL &= ",tb1.CHKKEY as tb1_CHKKEY"
        SQL &= ",tb1.V_1 as tb1_V_1"
        SQL &= ",tb1.V_3 as tb1_V_3"
        SQL &= ",tb1.V_4 as tb1_V_4"
        SQL &= ",tb1.V_5 as tb1_V_5"
        SQL &= ",tb1.V_111 as tb1_V_111"
        SQL &= ",tb1.V_6 as tb1_V_6"
        SQL &= ",tb1.V_12 as tb1_V_12"
        SQL &= ",tb1.V_14 as tb1_V_14"
        SQL &= ",tb1.V_15 as tb1_V_15"
        SQL &= ",tb1.V_16 as tb1_V_16"
        SQL &= ",tb1.V_113 as tb1_V_113"
        SQL &= ",tb1.V_17 as tb1_V_17"
        SQL &= ",tb1.V_111A as tb1_V_111A"
        SQL &= ",tb1.V_23 as tb1_V_23"
        SQL &= ",tb1.V_25 as tb1_V_25"
        SQL &= ",tb1.V_26 as tb1_V_26"
        SQL &= ",tb1.V_27 as tb1_V_27"
        SQL &= ",tb1.V_115 as tb1_V_115"
        SQL &= ",tb1.V_28 as tb1_V_28"
        SQL &= ",tb1.V_112A as tb1_V_112A"
        SQL &= ",tb1.V_34 as tb1_V_34"
        SQL &= ",tb1.V_36 as tb1_V_36"
        SQL &= ",tb1.V_37 as tb1_V_37"
        SQL &= ",tb1.V_38 as tb1_V_38"
        SQL &= ",tb1.V_117 as tb1_V_117"
        SQL &= ",tb1.V_39 as tb1_V_39"
        SQL &= ",tb1.V_113A as tb1_V_113A"
        SQL &= ",tb1.V_45 as tb1_V_45"
        SQL &= ",tb1.V_47 as tb1_V_47"
        SQL &= ",tb1.V_48 as tb1_V_48"
        SQL &= ",tb1.V_49 as tb1_V_49"
        SQL &= ",tb1.V_119 as tb1_V_119"
        SQL &= ",tb1.V_50 as tb1_V_50"
        SQL &= ",tb1.V_61A as tb1_V_61A"
        SQL &= ",tb1.V_62A as tb1_V_62A"
        SQL &= ",tb1.V_63A as tb1_V_63A"
        SQL &= ",tb1.V_64A as tb1_V_64A"
        SQL &= ",tb1.V_118A as tb1_V_118A"
        SQL &= ",tb1.V_65A as tb1_V_65A"
        SQL &= ",tb1.V_114A as tb1_V_114A"
        SQL &= ",tb1.V_300 as tb1_V_300"
        SQL &= ",tb1.V_301 as tb1_V_301"
        SQL &= ",tb1.V_302 as tb1_V_302"
        SQL &= ",tb1.V_303 as tb1_V_303"
        SQL &= ",tb1.V_304 as tb1_V_304"
        SQL &= ",tb1.V_305 as tb1_V_305"
        SQL &= ",tb1.V_115A as tb1_V_115A"
        SQL &= ",tb1.V_56 as tb1_V_56"
        SQL &= ",tb1.V_58 as tb1_V_58"
        SQL &= ",tb1.V_59 as tb1_V_59"
        SQL &= ",tb1.V_60 as tb1_V_60"
        SQL &= ",tb1.V_121 as tb1_V_121"
        SQL &= ",tb1.V_61 as tb1_V_61"
        SQL &= ",tb1.V_67 as tb1_V_67"
        SQL &= ",tb1.V_69 as tb1_V_69"
        SQL &= ",tb1.V_70 as tb1_V_70"
        SQL &= ",tb1.V_71 as tb1_V_71"
        SQL &= ",tb1.V_123 as tb1_V_123"
        SQL &= ",tb1.V_72 as tb1_V_72"
        SQL &= ",tb1.V_51A as tb1_V_51A"
        SQL &= ",tb1.V_52A as tb1_V_52A"
        SQL &= ",tb1.V_53A as tb1_V_53A"
        SQL &= ",tb1.V_54A as tb1_V_54A"
        SQL &= ",tb1.V_55A as tb1_V_55A"
        SQL &= ",tb1.V_56A as tb1_V_56A"
        SQL &= ",tb1.V_57A as tb1_V_57A"
        SQL &= ",tb1.V_58A as tb1_V_58A"
        SQL &= ",tb1.V_59A as tb1_V_59A"
        SQL &= ",tb1.V_60A as tb1_V_60A"
        SQL &= ",tb1.V_89 as tb1_V_89"
        SQL &= ",tb1.V_91 as tb1_V_91"
        SQL &= ",tb1.V_92 as tb1_V_92"
        SQL &= ",tb1.V_93 as tb1_V_93"
        SQL &= ",tb1.V_127 as tb1_V_127"
        SQL &= ",tb1.V_94 as tb1_V_94"
        SQL &= ",tb1.V_116A as tb1_V_116A"
        SQL &= ",tb1.V_91A as tb1_V_91A"
        SQL &= ",tb1.V_92A as tb1_V_92A"
        SQL &= ",tb1.V_93A as tb1_V_93A"
        SQL &= ",tb1.V_94A as tb1_V_94A"
        SQL &= ",tb1.V_95A as tb1_V_95A"
        SQL &= ",tb1.V_96A as tb1_V_96A"
        SQL &= ",tb1.V_117A as tb1_V_117A"
        SQL &= ",tb1.V_97A as tb1_V_97A"
        SQL &= ",tb1.V_98A as tb1_V_98A"
        SQL &= ",tb1.V_100A as tb1_V_100A"
        ' tb2_TUKI decides whether a row counts as May or only as April. tb2_V_78 is fetched only
        ' to be netted against V_67.
        SQL &= ",tb2.TUKI as tb2_TUKI"
        SQL &= ",tb2.V_1 as tb2_V_1"
        SQL &= ",tb2.V_12 as tb2_V_12"
        SQL &= ",tb2.V_23 as tb2_V_23"
        SQL &= ",tb2.V_34 as tb2_V_34"
        SQL &= ",tb2.V_45 as tb2_V_45"
        SQL &= ",tb2.V_61A as tb2_V_61A"
        SQL &= ",tb2.V_300 as tb2_V_300"
        SQL &= ",tb2.V_56 as tb2_V_56"
        SQL &= ",tb2.V_67 as tb2_V_67"
        SQL &= ",tb2.V_78 as tb2_V_78"
        SQL &= ",tb2.V_51A as tb2_V_51A"
        SQL &= ",tb2.V_56A as tb2_V_56A"
        SQL &= ",tb2.V_89 as tb2_V_89"
        SQL &= ",tb2.V_97A as tb2_V_97A"
        SQL &= ",tb2.V_98A as tb2_V_98A"
        SQL &= " from 別表集V as tb1"
        ' The join has no date condition on tb1, so each 別表集V row of a pair is paired with every
        ' qualifying 別表V row of that pair.
        SQL &= " inner join 別表V as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.区分 =  tb2.区分"
        ' DateAdd converts the yyyy/MM/dd strings to dates and moves both ends back one month;
        ' e.g. "2023/05/01" to "2024/04/01" becomes 2023/04/01 to 2024/03/01. Inside that range,
        ' only April and May rows whose NENDO year differs from the TUKI year are kept. The sort
        ' by TCD, HCD is what keeps each pair contiguous for the reset logic.
        SQL &= "  where " & _
               " tb2.TUKI between '" & DateAdd("m", -1, g開始月) & "' and '" & DateAdd("m", -1, g終了月) & "' and " & _
               " (to_char(tb2.TUKI,'MM') = '04' or to_char(tb2.TUKI,'MM') = '05') " & _
               " and  to_char(tb2.NENDO,'YYYY') <> to_char(tb2.TUKI,'YYYY') " & _
               " and  tb1.区分 =  " & g区分 & _
               " order by tb1.TCD, tb1.HCD, tb2.TUKI"

        Try
            '前期集V集計処理
            r = db.ExecuteSql2(SQL, -1)
            If r.HasRows = True Then
                ' The values read from the reader are Objects that are added to Decimals, which
                ' depends on Option Strict Off for late-bound conversion.
                Do While r.Read
                    ' The pair key joins the two codes with a comma; for example, TCD 12 and HCD 3
                    ' give "12,3".
                    Dim curKey As String = r("tb1_TCD").ToString & "," & r("tb1_HCD").ToString
                    ' Because rows are sorted by TCD and HCD, a change of key means the previous
                    ' pair is finished, so its sums must not carry over.
                    If curKey <> prevKey Then
                        sumV1 = 0 : sumV12 = 0 : sumV23 = 0 : sumV34 = 0 : sumV45 = 0
                        sumV61A = 0 : sumV300 = 0 : sumV56 = 0 : sumV67 = 0 : sumV51A = 0
                        sumV56A = 0 : sumV89 = 0 : sumV97A = 0 : sumV98A = 0
                        prevKey = curKey
                    End If
                    ' Takes two characters from position 5 of the TUKI text, which assumes a
                    ' yyyy/MM prefix; e.g. "2023/05/01 0:00:00" yields "05". Since the query
                    ' admits only months 04 and 05, any other result means an April row.
                    Select Case r("tb2_TUKI").ToString.Substring(5, 2)
                        ' April rows skip this block and add nothing to these twelve sums.
                        Case "05" '5月
                            sumV1 += r("tb2_V_1")
                            sumV12 += r("tb2_V_12")
                            sumV23 += r("tb2_V_23")
                            sumV34 += r("tb2_V_34")
                            sumV45 += r("tb2_V_45")
                            sumV61A += r("tb2_V_61A")
                            sumV300 += r("tb2_V_300")
                            sumV56 += r("tb2_V_56")
                            ' V_78 is netted against V_67 here instead of having its own sum; e.g.
                            ' a May V_67 of 500 with V_78 of 120 adds 380.
                            sumV67 += r("tb2_V_67") - r("tb2_V_78")
                            sumV51A += r("tb2_V_51A")
                            sumV56A += r("tb2_V_56A")
                            sumV89 += r("tb2_V_89")
                    End Select
                    ' These two sums take rows from both April and May, unlike the twelve sums
                    ' above.
                    sumV97A += r("tb2_V_97A")
                    sumV98A += r("tb2_V_98A")

                    ' Each adjusted value is the tb1 figure minus the pair's running sum so far;
                    ' e.g. a tb1 V_1 of 1,000,000 after a May V_1 of 150,000 gives 850,000. Fields
                    ' without a matching sum are copied unchanged and are used only in the totals
                    ' written below.
                    Dim V1 As Decimal = r("tb1_V_1") - sumV1 'V1:一般課税　本則　課税売上額(貸倒回収額を除く。)　差引課税売上割合　A
                    Dim V3 As Decimal = r("tb1_V_3") '主６の２に規定する売上対価の返還等の金額
                    Dim V4 As Decimal = r("tb1_V_4") '主１の（１）及び主８に規定する有価証券等の譲渡金額
                    Dim V5 As Decimal = r("tb1_V_5") '（非課税資産の輸出金額等　＋　海外支店等へ移転した資産の価額）の計（主７）
                    Dim V111 As Decimal = r("tb1_V_111") '（地方税に係る課税資産の譲渡金額等　－　対価の返還等の金額の計）
                    Dim V6 As Decimal = r("tb1_V_6") '　　　　（Ｖ１－Ｖ３－Ｖ４－Ｖ５＋（Ｖ31＋Ｖ32＋Ｖ111）)
                    Dim V12 As Decimal = r("tb1_V_12") - sumV12 '　　　　特定収入の課税売上割合　特定収入割合調整前
                    Dim V14 As Decimal = r("tb1_V_14")
                    Dim V15 As Decimal = r("tb1_V_15")
                    Dim V16 As Decimal = r("tb1_V_16")
                    Dim V113 As Decimal = r("tb1_V_113")
                    Dim V17 As Decimal = r("tb1_V_17")
                    Dim V111A As Decimal = r("tb1_V_111A")
                    Dim V23 As Decimal = r("tb1_V_23") - sumV23 '　　　　特定収入の課税売上割合　特定収入割合
                    Dim V25 As Decimal = r("tb1_V_25")
                    Dim V26 As Decimal = r("tb1_V_26")
                    Dim V27 As Decimal = r("tb1_V_27")
                    Dim V115 As Decimal = r("tb1_V_115")
                    Dim V28 As Decimal = r("tb1_V_28")
                    Dim V112A As Decimal = r("tb1_V_112A")
                    Dim V34 As Decimal = r("tb1_V_34") - sumV34 '　　　　課税売上割合　B
                    Dim V36 As Decimal = r("tb1_V_36")
                    Dim V37 As Decimal = r("tb1_V_37")
                    Dim V38 As Decimal = r("tb1_V_38")
                    Dim V117 As Decimal = r("tb1_V_117")
                    Dim V39 As Decimal = r("tb1_V_39")
                    Dim V113A As Decimal = r("tb1_V_113A")
                    Dim V45 As Decimal = r("tb1_V_45") - sumV45 '　　　　課税売上割合　C
                    Dim V47 As Decimal = r("tb1_V_47")
                    Dim V48 As Decimal = r("tb1_V_48")
                    Dim V49 As Decimal = r("tb1_V_49")
                    Dim V119 As Decimal = r("tb1_V_119")
                    Dim V50 As Decimal = r("tb1_V_50")
                    Dim V61A As Decimal = r("tb1_V_61A") - sumV61A '　　　　課税売上割合　D
                    Dim V62A As Decimal = r("tb1_V_62A")
                    Dim V63A As Decimal = r("tb1_V_63A")
                    Dim V64A As Decimal = r("tb1_V_64A")
                    Dim V118A As Decimal = r("tb1_V_118A")
                    Dim V65A As Decimal = r("tb1_V_65A")
                    Dim V114A As Decimal = r("tb1_V_114A")
                    Dim V300 As Decimal = r("tb1_V_300") - sumV300 '　　　　課税売上割合　Ｅ
                    Dim V301 As Decimal = r("tb1_V_301")
                    Dim V302 As Decimal = r("tb1_V_302")
                    Dim V303 As Decimal = r("tb1_V_303")
                    Dim V304 As Decimal = r("tb1_V_304")
                    Dim V305 As Decimal = r("tb1_V_305")
                    Dim V115A As Decimal = r("tb1_V_115A")
                    Dim V56 As Decimal = r("tb1_V_56") - sumV56 '　　　　課税売上割合　E
                    Dim V58 As Decimal = r("tb1_V_58")
                    Dim V59 As Decimal = r("tb1_V_59")
                    Dim V60 As Decimal = r("tb1_V_60")
                    Dim V121 As Decimal = r("tb1_V_121")
                    Dim V61 As Decimal = r("tb1_V_61")
                    Dim V67 As Decimal = r("tb1_V_67") - sumV67 '　　　　課税売上割合　F
                    Dim V69 As Decimal = r("tb1_V_69")
                    Dim V70 As Decimal = r("tb1_V_70")
                    Dim V71 As Decimal = r("tb1_V_71")
                    Dim V123 As Decimal = r("tb1_V_123")
                    Dim V72 As Decimal = r("tb1_V_72")
                    Dim V51A As Decimal = r("tb1_V_51A") - sumV51A '　　　　課税売上割合　G
                    Dim V52A As Decimal = r("tb1_V_52A")
                    Dim V53A As Decimal = r("tb1_V_53A")
                    Dim V54A As Decimal = r("tb1_V_54A")
                    Dim V55A As Decimal = r("tb1_V_55A")
                    Dim V56A As Decimal = r("tb1_V_56A") - sumV56A '　　　　課税売上割合　H
                    Dim V57A As Decimal = r("tb1_V_57A")
                    Dim V58A As Decimal = r("tb1_V_58A")
                    Dim V59A As Decimal = r("tb1_V_59A")
                    Dim V60A As Decimal = r("tb1_V_60A")
                    Dim V89 As Decimal = r("tb1_V_89") - sumV89 '　　　　課税売上割合　I
                    Dim V91 As Decimal = r("tb1_V_91")
                    Dim V92 As Decimal = r("tb1_V_92")
                    Dim V93 As Decimal = r("tb1_V_93")
                    Dim V127 As Decimal = r("tb1_V_127")
                    Dim V94 As Decimal = r("tb1_V_94")
                    Dim V116A As Decimal = r("tb1_V_116A")
                    Dim V97A As Decimal = r("tb1_V_97A") - sumV97A '　　　　課税売上割合　J
                    Dim V98A As Decimal = r("tb1_V_98A") - sumV98A '　　　　課税売上割合　K
                    '更新
                    SQL = "UPDATE 別表集V SET "
                    ' Decimal values are concatenated straight into the SQL text, so each becomes
                    ' a numeric literal.
                    SQL &= " V_1 =  " & V1
                    SQL &= ",V_12 =  " & V12
                    SQL &= ",V_23 =  " & V23
                    SQL &= ",V_34 =  " & V34
                    SQL &= ",V_45 =  " & V45
                    SQL &= ",V_61A =  " & V61A
                    SQL &= ",V_300 =  " & V300
                    SQL &= ",V_56 =  " & V56
                    SQL &= ",V_67 =  " & V67
                    SQL &= ",V_51A =  " & V51A
                    SQL &= ",V_56A =  " & V56A
                    SQL &= ",V_89 =  " & V89
                    '全部
                    SQL &= ",V_91A =  " & V1 + V12 + V23 + V34 + V45 + V61A + V300 + V56 + V67 + V51A + V56A + V89
                    SQL &= ",V_92A =  " & V3 + V14 + V25 + V36 + V47 + V62A + V301 + V58 + V69 + V52A + V57A + V91
                    SQL &= ",V_93A =  " & V4 + V15 + V26 + V37 + V48 + V63A + V302 + V59 + V70 + V53A + V58A + V92
                    SQL &= ",V_94A =  " & V5 + V16 + V27 + V38 + V49 + V64A + V303 + V60 + V71 + V54A + V59A + V93
                    ' Unlike its neighbours, V_95A adds only ten fields, one per group that
                    ' carries a V1xx amount.
                    SQL &= ",V_95A =  " & V111 + V113 + V115 + V117 + V119 + V118A + V304 + V121 + V123 + V127
                    SQL &= ",V_96A =  " & V6 + V17 + V28 + V39 + V50 + V65A + V305 + V61 + V72 + V55A + V60A + V94
                    ' V_117A adds the six fields with the A suffix in the 111A to 116A range.
                    SQL &= ",V_117A =  " & V111A + V112A + V113A + V114A + V115A + V116A
                    SQL &= ",V_97A =  " & V97A
                    SQL &= ",V_98A =  " & V98A
                    ' The WHERE clause has no NENDO or TUKI condition, so every 別表集V row with this
                    ' TCD, HCD and 区分 gets the same values. It runs once per joined row, and each
                    ' later update for a pair overwrites the earlier ones.
                    SQL += " where TCD = " & r("tb1_TCD") & " And HCD = " & r("tb1_HCD") & " And 区分 = " & g区分 & ";"
                    '更新
                    db.ExecuteSql(SQL, -1)
                Loop
            End If

            ret = True

        Catch ex As Exception
            ' Wraps the failure with the method name in front of the message and keeps the
            ' original exception as the inner exception. Updates already executed before the
            ' failure are not undone here.
            Throw New Exception("集V集計52 " & ex.Message, ex)
        Finally
            If r IsNot Nothing Then
                r.Dispose()
            End If
        End Try

        ' This point is only reached without an exception, so the value returned here is always
        ' True.
        Return ret

    End Function
#End Region

End Class
End Namespace
