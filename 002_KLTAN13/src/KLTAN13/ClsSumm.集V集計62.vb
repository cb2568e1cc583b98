Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class ClsSumm

    ''' <summary>
    ''' 集V集計62
    ''' </summary>
    Public Function 集V集計62(ByVal g開始月 As String, ByVal g終了月 As String, ByVal g区分 As Integer) As Boolean
        ' Subtracts the previous period's April/May amounts from each 別表集V record of the given 区分.
        ' It then recomputes the row totals and writes the record back.
        Dim w開始月 As String
        Dim w終了月 As String
        Dim sql As String
        ' dr starts as Nothing so the Finally block can tell whether a reader was ever obtained.
        ' If ExecuteSql2 throws, dr stays Nothing and nothing is disposed.
        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim ret As Boolean = False
        ' These accumulators, together with w地方消費税 and w課税売上高, are running totals for one TCD and
        ' HCD pair. They are not cleared between rows of the same pair, so each UPDATE subtracts
        ' everything read so far for that pair. For example, if both rows read tb1 V_1 as 100 and
        ' two May rows carry V_1 of 10 and 20, the first UPDATE writes 90 and the second writes
        ' 70, which is the value left in place.
        Dim w仮払消費税等_１ As Decimal = 0
        Dim w仮払消費税等_３ As Decimal = 0
        Dim w仮払消費税等_４ As Decimal = 0
        Dim w仮払消費税等_５ As Decimal = 0
        Dim w仮払消費税等_７ As Decimal = 0
        Dim w仮払消費税等_９ As Decimal = 0
        Dim w仮払消費税等_１１ As Decimal = 0
        Dim w仮払消費税等_１２ As Decimal = 0
        Dim w仮払消費税等_１３ As Decimal = 0
        Dim w仮払消費税等_１４ As Decimal = 0
        Dim w仮払消費税等_１５ As Decimal = 0
        Dim w仮受消費税額_１ As Decimal = 0
        Dim w課税売上高 As Decimal = 0
        ' This one has no initializer, but a Decimal local starts at 0. It is also cleared with
        ' the others whenever the key changes, so it never carries a value over from an earlier
        ' pair.
        Dim w地方消費税 As Decimal
        ' Stays Nothing until the first row is read, which forces the reset on that row.
        Dim wKey As String = Nothing

        '開始月,終了月を1ヶ月前にする
        w開始月 = DateAdd("m", -1, g開始月)
        ' DateAdd returns a Date, and assigning it to a String formats it with the current
        ' culture, so the text used in the SQL may differ in form from the input. Moving back by
        ' months clamps the day to the shorter month: an end month of 2021/05/31 becomes
        ' 2021/04/30.
        w終了月 = DateAdd("m", -1, g終了月)

        ' Every selected column carries a tb1_ or tb2_ alias, and the reader lookups in the loop
        ' use those names, so a column renamed here must also be renamed there.
        sql = "select "
        sql += " tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TUKI as tb1_TUKI"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.DIV as tb1_DIV"
        sql += ",tb1.CHKKEY as tb1_CHKKEY"
        sql += ",tb1.V_1 as tb1_V_1"
        sql += ",tb1.V_3 as tb1_V_3"
        sql += ",tb1.V_4 as tb1_V_4"
        sql += ",tb1.V_5 as tb1_V_5"
        sql += ",tb1.V_111 as tb1_V_111"
        sql += ",tb1.V_6 as tb1_V_6"
        sql += ",tb1.V_12 as tb1_V_12"
        sql += ",tb1.V_14 as tb1_V_14"
        sql += ",tb1.V_15 as tb1_V_15"
        sql += ",tb1.V_16 as tb1_V_16"
        sql += ",tb1.V_113 as tb1_V_113"
        sql += ",tb1.V_17 as tb1_V_17"
        sql += ",tb1.V_111A as tb1_V_111A"
        sql += ",tb1.V_23 as tb1_V_23"
        sql += ",tb1.V_25 as tb1_V_25"
        sql += ",tb1.V_26 as tb1_V_26"
        sql += ",tb1.V_27 as tb1_V_27"
        sql += ",tb1.V_115 as tb1_V_115"
        sql += ",tb1.V_28 as tb1_V_28"
        sql += ",tb1.V_112A as tb1_V_112A"
        sql += ",tb1.V_34 as tb1_V_34"
        sql += ",tb1.V_36 as tb1_V_36"
        sql += ",tb1.V_37 as tb1_V_37"
        sql += ",tb1.V_38 as tb1_V_38"
        sql += ",tb1.V_117 as tb1_V_117"
        sql += ",tb1.V_39 as tb1_V_39"
        sql += ",tb1.V_113A as tb1_V_113A"
        sql += ",tb1.V_45 as tb1_V_45"
        sql += ",tb1.V_47 as tb1_V_47"
        sql += ",tb1.V_48 as tb1_V_48"
        sql += ",tb1.V_49 as tb1_V_49"
        sql += ",tb1.V_119 as tb1_V_119"
        sql += ",tb1.V_50 as tb1_V_50"
        sql += ",tb1.V_61A as tb1_V_61A"
        sql += ",tb1.V_62A as tb1_V_62A"
        sql += ",tb1.V_63A as tb1_V_63A"
        sql += ",tb1.V_64A as tb1_V_64A"
        sql += ",tb1.V_118A as tb1_V_118A"
        sql += ",tb1.V_65A as tb1_V_65A"
        sql += ",tb1.V_114A as tb1_V_114A"
        sql += ",tb1.V_300 as tb1_V_300"
        sql += ",tb1.V_301 as tb1_V_301"
        sql += ",tb1.V_302 as tb1_V_302"
        sql += ",tb1.V_303 as tb1_V_303"
        sql += ",tb1.V_304 as tb1_V_304"
        sql += ",tb1.V_305 as tb1_V_305"
        sql += ",tb1.V_115A as tb1_V_115A"
        sql += ",tb1.V_56 as tb1_V_56"
        sql += ",tb1.V_58 as tb1_V_58"
        sql += ",tb1.V_59 as tb1_V_59"
        sql += ",tb1.V_60 as tb1_V_60"
        sql += ",tb1.V_121 as tb1_V_121"
        sql += ",tb1.V_61 as tb1_V_61"
        sql += ",tb1.V_67 as tb1_V_67"
        sql += ",tb1.V_69 as tb1_V_69"
        sql += ",tb1.V_70 as tb1_V_70"
        sql += ",tb1.V_71 as tb1_V_71"
        sql += ",tb1.V_123 as tb1_V_123"
        sql += ",tb1.V_72 as tb1_V_72"
        sql += ",tb1.V_51A as tb1_V_51A"
        sql += ",tb1.V_52A as tb1_V_52A"
        sql += ",tb1.V_53A as tb1_V_53A"
        sql += ",tb1.V_54A as tb1_V_54A"
        sql += ",tb1.V_55A as tb1_V_55A"
        sql += ",tb1.V_56A as tb1_V_56A"
        sql += ",tb1.V_57A as tb1_V_57A"
        sql += ",tb1.V_58A as tb1_V_58A"
        sql += ",tb1.V_59A as tb1_V_59A"
        sql += ",tb1.V_60A as tb1_V_60A"
        sql += ",tb1.V_89 as tb1_V_89"
        sql += ",tb1.V_91 as tb1_V_91"
        sql += ",tb1.V_92 as tb1_V_92"
        sql += ",tb1.V_93 as tb1_V_93"
        sql += ",tb1.V_127 as tb1_V_127"
        sql += ",tb1.V_94 as tb1_V_94"
        sql += ",tb1.V_116A as tb1_V_116A"
        sql += ",tb1.V_91A as tb1_V_91A"
        sql += ",tb1.V_92A as tb1_V_92A"
        sql += ",tb1.V_93A as tb1_V_93A"
        sql += ",tb1.V_94A as tb1_V_94A"
        sql += ",tb1.V_95A as tb1_V_95A"
        sql += ",tb1.V_96A as tb1_V_96A"
        sql += ",tb1.V_117A as tb1_V_117A"
        sql += ",tb1.V_97A as tb1_V_97A"
        sql += ",tb1.V_98A as tb1_V_98A"
        sql += ",tb1.V_100A as tb1_V_100A"
        ' tb2 supplies the month used to tell April from May and the detail amounts that feed the
        ' accumulators. V_78 is read only to be netted against V_67.
        sql += ",tb2.TUKI as tb2_TUKI"
        sql += ",tb2.V_1 as tb2_V_1"
        sql += ",tb2.V_12 as tb2_V_12"
        sql += ",tb2.V_23 as tb2_V_23"
        sql += ",tb2.V_34 as tb2_V_34"
        sql += ",tb2.V_45 as tb2_V_45"
        sql += ",tb2.V_61A as tb2_V_61A"
        sql += ",tb2.V_300 as tb2_V_300"
        sql += ",tb2.V_56 as tb2_V_56"
        sql += ",tb2.V_67 as tb2_V_67"
        sql += ",tb2.V_78 as tb2_V_78"
        sql += ",tb2.V_51A as tb2_V_51A"
        sql += ",tb2.V_56A as tb2_V_56A"
        sql += ",tb2.V_89 as tb2_V_89"
        sql += ",tb2.V_97A as tb2_V_97A"
        sql += ",tb2.V_98A as tb2_V_98A"
        sql += " from 別表集V as tb1"
        ' A summary record is returned once per matching 別表V row, so the same record can be
        ' updated several times, and the last update wins.
        sql += " inner join 別表V as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.区分 =  tb2.区分"
        ' The filter keeps detail rows inside the shifted range whose month is April or May and
        ' whose NENDO year differs from their TUKI year. Ordering by TCD and then HCD puts all
        ' rows of one pair next to each other, and the key check in the loop depends on that. If
        ' rows of one pair were split apart, the accumulators would be reset partway through the
        ' pair.
        sql += "  where " _
                    & " tb2.TUKI between '" & w開始月 & "' and '" & w終了月 &
                    "' and " _
                    & " (to_char(tb2.TUKI,'MM') = '04' or to_char(tb2.TUKI,'MM') = '05') " &
                    " and " _
                    & " to_char(tb2.NENDO,'YYYY') <> to_char(tb2.TUKI,'YYYY') " &
                    " and " _
                    & " tb1.区分 =  " & g区分 &
                    " order by tb1.TCD, tb1.HCD"

        Try
            dr = db.ExecuteSql2(sql, -1)

            '内容を取り出し
            If dr.HasRows Then
                While dr.Read
                    ' The tab between TCD and HCD keeps apart pairs whose plain concatenation
                    ' would match, such as TCD 1 with HCD 23 and TCD 12 with HCD 3.
                    Dim wCurKey As String = dr("tb1_TCD").ToString & vbTab & dr("tb1_HCD").ToString
                    ' A new pair clears every running total before this row is added, so sums
                    ' never carry over from one TCD and HCD pair to the next.
                    If wKey Is Nothing OrElse wCurKey <> wKey Then
                        w仮払消費税等_１ = 0
                        w仮払消費税等_３ = 0
                        w仮払消費税等_４ = 0
                        w仮払消費税等_５ = 0
                        w仮払消費税等_７ = 0
                        w仮払消費税等_９ = 0
                        w仮払消費税等_１１ = 0
                        w仮払消費税等_１２ = 0
                        w仮払消費税等_１３ = 0
                        w仮払消費税等_１４ = 0
                        w仮払消費税等_１５ = 0
                        w仮受消費税額_１ = 0
                        w地方消費税 = 0
                        w課税売上高 = 0
                        wKey = wCurKey
                    End If
                    ' This assumes TUKI's text form holds the month at characters 5-6, as in
                    ' "YYYY/MM/DD". A shorter string throws ArgumentOutOfRangeException.
                    If dr("tb2_TUKI").ToString.Substring(5, 2) = "05" Then
                        ' Only May rows feed these tax accumulators. April rows still reach 97A
                        ' and 98A below.
                        w仮払消費税等_１ += dr("tb2_V_1")
                        w仮払消費税等_３ += dr("tb2_V_12")
                        w仮払消費税等_４ += dr("tb2_V_23")
                        w仮払消費税等_５ += dr("tb2_V_34")
                        w仮払消費税等_７ += dr("tb2_V_45")
                        w仮払消費税等_９ += dr("tb2_V_61A")
                        w仮払消費税等_１１ += dr("tb2_V_300")
                        w仮払消費税等_１２ += dr("tb2_V_56")
                        ' V_67 is taken net of V_78, so this accumulator holds their difference.
                        w仮払消費税等_１３ += dr("tb2_V_67") - dr("tb2_V_78")
                        w仮払消費税等_１４ += dr("tb2_V_51A")
                        w仮払消費税等_１５ += dr("tb2_V_56A")
                        w仮受消費税額_１ += dr("tb2_V_89")
                    End If
                    ' Local tax and taxable sales are taken from April and May rows alike.
                    w地方消費税 += dr("tb2_V_97A")
                    ' Because these two totals also take April rows, a pair that has only April
                    ' rows still reduces V_97A and V_98A. The twelve May-fed columns are then
                    ' written back unchanged, since zero is subtracted from them.
                    w課税売上高 += dr("tb2_V_98A")

                    ' Only V_1, V_12, V_23, V_34, V_45, V_61A, V_300, V_56, V_67, V_51A, V_56A,
                    ' V_89, V_97A and V_98A are reduced. Every other column is read as stored and
                    ' only feeds the totals.
                    Dim wV_1 As Decimal = dr("tb1_V_1") - w仮払消費税等_１
                    ' Each reader value is an Object that is converted to Decimal on assignment. A
                    ' NULL column arrives as DBNull, and converting DBNull to Decimal throws
                    ' InvalidCastException, which the Catch below wraps and rethrows.
                    Dim wV_3 As Decimal = dr("tb1_V_3")
                    Dim wV_4 As Decimal = dr("tb1_V_4")
                    Dim wV_5 As Decimal = dr("tb1_V_5")
                    Dim wV_111 As Decimal = dr("tb1_V_111")
                    Dim wV_6 As Decimal = dr("tb1_V_6")
                    Dim wV_12 As Decimal = dr("tb1_V_12") - w仮払消費税等_３
                    Dim wV_14 As Decimal = dr("tb1_V_14")
                    Dim wV_15 As Decimal = dr("tb1_V_15")
                    Dim wV_16 As Decimal = dr("tb1_V_16")
                    Dim wV_113 As Decimal = dr("tb1_V_113")
                    Dim wV_17 As Decimal = dr("tb1_V_17")
                    Dim wV_23 As Decimal = dr("tb1_V_23") - w仮払消費税等_４
                    Dim wV_25 As Decimal = dr("tb1_V_25")
                    Dim wV_26 As Decimal = dr("tb1_V_26")
                    Dim wV_27 As Decimal = dr("tb1_V_27")
                    Dim wV_115 As Decimal = dr("tb1_V_115")
                    Dim wV_28 As Decimal = dr("tb1_V_28")
                    Dim wV_34 As Decimal = dr("tb1_V_34") - w仮払消費税等_５
                    Dim wV_36 As Decimal = dr("tb1_V_36")
                    Dim wV_37 As Decimal = dr("tb1_V_37")
                    Dim wV_38 As Decimal = dr("tb1_V_38")
                    Dim wV_117 As Decimal = dr("tb1_V_117")
                    Dim wV_39 As Decimal = dr("tb1_V_39")
                    Dim wV_45 As Decimal = dr("tb1_V_45") - w仮払消費税等_７
                    Dim wV_47 As Decimal = dr("tb1_V_47")
                    Dim wV_48 As Decimal = dr("tb1_V_48")
                    Dim wV_49 As Decimal = dr("tb1_V_49")
                    Dim wV_119 As Decimal = dr("tb1_V_119")
                    Dim wV_50 As Decimal = dr("tb1_V_50")
                    Dim wV_61A As Decimal = dr("tb1_V_61A") - w仮払消費税等_９
                    Dim wV_62A As Decimal = dr("tb1_V_62A")
                    Dim wV_63A As Decimal = dr("tb1_V_63A")
                    Dim wV_64A As Decimal = dr("tb1_V_64A")
                    Dim wV_118A As Decimal = dr("tb1_V_118A")
                    Dim wV_65A As Decimal = dr("tb1_V_65A")
                    Dim wV_300 As Decimal = dr("tb1_V_300") - w仮払消費税等_１１
                    Dim wV_301 As Decimal = dr("tb1_V_301")
                    Dim wV_302 As Decimal = dr("tb1_V_302")
                    Dim wV_303 As Decimal = dr("tb1_V_303")
                    Dim wV_304 As Decimal = dr("tb1_V_304")
                    Dim wV_305 As Decimal = dr("tb1_V_305")
                    Dim wV_56 As Decimal = dr("tb1_V_56") - w仮払消費税等_１２
                    Dim wV_58 As Decimal = dr("tb1_V_58")
                    Dim wV_59 As Decimal = dr("tb1_V_59")
                    Dim wV_60 As Decimal = dr("tb1_V_60")
                    Dim wV_121 As Decimal = dr("tb1_V_121")
                    Dim wV_61 As Decimal = dr("tb1_V_61")
                    Dim wV_67 As Decimal = dr("tb1_V_67") - w仮払消費税等_１３
                    Dim wV_69 As Decimal = dr("tb1_V_69")
                    Dim wV_70 As Decimal = dr("tb1_V_70")
                    Dim wV_71 As Decimal = dr("tb1_V_71")
                    Dim wV_123 As Decimal = dr("tb1_V_123")
                    Dim wV_72 As Decimal = dr("tb1_V_72")
                    Dim wV_51A As Decimal = dr("tb1_V_51A") - w仮払消費税等_１４
                    Dim wV_52A As Decimal = dr("tb1_V_52A")
                    Dim wV_53A As Decimal = dr("tb1_V_53A")
                    Dim wV_54A As Decimal = dr("tb1_V_54A")
                    Dim wV_55A As Decimal = dr("tb1_V_55A")
                    Dim wV_56A As Decimal = dr("tb1_V_56A") - w仮払消費税等_１５
                    Dim wV_57A As Decimal = dr("tb1_V_57A")
                    Dim wV_58A As Decimal = dr("tb1_V_58A")
                    Dim wV_59A As Decimal = dr("tb1_V_59A")
                    Dim wV_60A As Decimal = dr("tb1_V_60A")
                    Dim wV_89 As Decimal = dr("tb1_V_89") - w仮受消費税額_１
                    Dim wV_91 As Decimal = dr("tb1_V_91")
                    Dim wV_92 As Decimal = dr("tb1_V_92")
                    Dim wV_93 As Decimal = dr("tb1_V_93")
                    Dim wV_127 As Decimal = dr("tb1_V_127")
                    Dim wV_94 As Decimal = dr("tb1_V_94")
                    Dim wV_97A As Decimal = dr("tb1_V_97A") - w地方消費税
                    Dim wV_98A As Decimal = dr("tb1_V_98A") - w課税売上高

                    ' The SET list writes the twelve reduced columns, the recomputed totals,
                    ' V_97A, V_98A and the A columns cleared to 0. Unreduced columns are never
                    ' written back, so they keep their stored values.
                    sql = "UPDATE 別表集V SET "
                    ' The reduced columns here are all among those that 集V集計70 sets from its
                    ' earlier-window lookups. V_97A and V_98A correspond to its two-month-back
                    ' lookups.
                    sql += " V_1 =  " & wV_1
                    sql += ",V_12 =  " & wV_12
                    ' The A columns set to 0 here are cleared, not recomputed.
                    sql += ",V_111A =  " & "0"
                    sql += ",V_23 =  " & wV_23
                    sql += ",V_112A =  " & "0"
                    sql += ",V_34 =  " & wV_34
                    sql += ",V_113A =  " & "0"
                    sql += ",V_45 =  " & wV_45
                    sql += ",V_61A =  " & wV_61A
                    sql += ",V_114A =  " & "0"
                    sql += ",V_300 =  " & wV_300
                    sql += ",V_115A =  " & "0"
                    sql += ",V_56 =  " & wV_56
                    sql += ",V_67 =  " & wV_67
                    sql += ",V_51A =  " & wV_51A
                    sql += ",V_56A =  " & wV_56A
                    sql += ",V_89 =  " & wV_89
                    sql += ",V_116A =  " & "0"
                    ' V_91A sums the twelve reduced columns. For example, wV_1 = 1,000, wV_12 =
                    ' 200 and the rest 0 give V_91A = 1,200.
                    sql += ",V_91A =  " & wV_1 + wV_12 + wV_23 + wV_34 + wV_45 + wV_61A + wV_300 + wV_56 + wV_67 + wV_51A + wV_56A + wV_89
                    ' V_92A to V_94A and V_96A each sum twelve unreduced columns. V_95A sums ten.
                    sql += ",V_92A =  " & wV_3 + wV_14 + wV_25 + wV_36 + wV_47 + wV_62A + wV_301 + wV_58 + wV_69 + wV_52A + wV_57A + wV_91
                    ' V_93A and V_94A follow the pattern of V_92A, one column further along each
                    ' group. From the first group, V_92A takes V_3, V_93A takes V_4 and V_94A
                    ' takes V_5.
                    sql += ",V_93A =  " & wV_4 + wV_15 + wV_26 + wV_37 + wV_48 + wV_63A + wV_302 + wV_59 + wV_70 + wV_53A + wV_58A + wV_92
                    sql += ",V_94A =  " & wV_5 + wV_16 + wV_27 + wV_38 + wV_49 + wV_64A + wV_303 + wV_60 + wV_71 + wV_54A + wV_59A + wV_93
                    ' The two groups led by V_51A and V_56A have only five columns, so they have
                    ' no member at this position and add nothing here.
                    sql += ",V_95A =  " & wV_111 + wV_113 + wV_115 + wV_117 + wV_119 + wV_118A + wV_304 + wV_121 + wV_123 + wV_127
                    sql += ",V_96A =  " & wV_6 + wV_17 + wV_28 + wV_39 + wV_50 + wV_65A + wV_305 + wV_61 + wV_72 + wV_55A + wV_60A + wV_94
                    sql += ",V_117A =  " & "0"
                    sql += ",V_97A =  " & wV_97A
                    sql += ",V_98A =  " & wV_98A
                    sql += ",V_100A =  " & "0"
                    ' TCD and HCD are pasted without quotes, so their values must be valid SQL
                    ' literals as they stand. Rows are matched on the same three keys as the join.
                    sql += " where TCD = " & dr("tb1_TCD") & " And HCD = " & dr("tb1_HCD") & " And 区分 = " & g区分 & ";"

                    ' One UPDATE runs for each row read, while the reader is still open.
                    Call db.ExecuteSql(sql, -1)
                End While
            End If

            ' This is reached even when no rows matched. In that case nothing is written and the
            ' result is True.
            ret = True

        Catch ex As Exception

            ' Any failure is rethrown with the method name in front. The method therefore returns
            ' True or throws; it never returns False.
            Throw New Exception("集V集計62 " + ex.Message, ex)

        Finally
            ' The reader is disposed on both the success path and the failure path.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        Return ret
    End Function


End Class
End Namespace
