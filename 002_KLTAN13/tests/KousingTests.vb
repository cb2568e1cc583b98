Imports KLTAN13

''' <summary>
''' 月報の入力画面（F_02画面2・別V画面11・C_01画面2）が登録の UPDATE の後、同じトランザクションで
''' New ClsKousing(db) に任せる再計算と写し。
''' </summary>
Public Class KousingTests
    Inherits TestDb

    Private ReadOnly 年月 As New Date(2019, 5, 1)

    Public Sub New()
        MyBase.New("FC_02", "CC_01", "別表V", "CC_01W", "FC_02W")
    End Sub

    ''' <summary>
    ''' The fiscal year is passed in separately because the tests use both 2018 and 2019 for the
    ''' same month.
    ''' </summary>
    Private Function 画面の(ByVal hcd As Integer, ByVal 年度 As Date) As ClsKousing
        Return New ClsKousing(db) With {.gﾈﾝﾄﾞ = 年度, .gﾈﾝｹﾞﾂ = 年月, .gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = TCD, .gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = hcd}
    End Function

    <Fact>
    Public Sub F_02更新2_rounds_derives_column_4_and_totals_like_the_F_02_screen()
        Const H As Integer = 961
        ' Identical rows for DIV 3 and 7 let the two ways of deriving column 4 be compared on the
        ' same figures.
        For Each d As Integer In {3, 7}
            行("FC_02", "TUKI", 年月, "HCD", H, "DIV", d, "区分", 1, "FC2_011", 1.5D, "FC2_021", 2D, "FC2_013", 500.4D,
               "FC2_015", 2.5D, "FC2_017", 9D, "FC2_018", 120D, "FC2_019", 30D, "FC2_014", 1D, "FC2_025", 4D)
        Next
        行("FC_02", "TUKI", 年月, "HCD", H, "DIV", 3, "区分", 2, "FC2_017", 9D)

        登録(Sub() 画面の(H, New Date(2019, 1, 1)).F_02更新2(1))

        Dim f = Function(c As String, d As Integer) CDec(値("FC_02", c, "HCD", H, "DIV", d, "区分", 1))
        Assert.Equal(150D, f("FC2_014", 3))       'DIV 6 以下：18 + 19
        Assert.Equal(380D, f("FC2_014", 7))       'それ以外：13 - 18
        ' 500.4 rounds to 500.
        Assert.Equal(500D, f("FC2_013", 3))
        ' 2.5 comes out as 3.
        Assert.Equal(3D, f("FC2_015", 3))
        ' FC2_017 is cleared to 0.
        Assert.Equal(0D, f("FC2_017", 3))
        Assert.Equal(3.5D, f("FC2_101", 3))       '1・2 列は丸めずに合計
        Assert.Equal(7D, f("FC2_105", 3))
        Assert.Equal(150D, f("FC2_104", 3))
        ' The 区分 2 row is left alone because F_02更新2 was called with 1.
        Assert.Equal(9D, CDec(値("FC_02", "FC2_017", "HCD", H, "区分", 2)))
    End Sub

    <Fact>
    Public Sub 別V更新11_clears_by_period_and_category_and_rebuilds_the_totals()
        Const H As Integer = 962
        ' 5 月・前年度の行（前期）：各組の先頭の欄が 0
        行("別表V", "NENDO", New Date(2018, 1, 1), "TUKI", 年月, "HCD", H, "DIV", 0, "区分", 0,
           "V_1", 100D, "V_3", 10D, "V_12", 5D, "V_56", 7D, "V_51A", 3D, "V_52A", 4D, "V_304", 6D, "V_61A", 50D,
           "V_97A", 8D, "V_111A", 9D)
        ' 5 月・同年度（当期）の区分 2 の行：先頭以外が 0、区分 2 では V_1 の組と V_56 の組は全部 0
        行("別表V", "NENDO", New Date(2019, 1, 1), "TUKI", 年月, "HCD", H, "DIV", 0, "区分", 2,
           "V_1", 100D, "V_3", 10D, "V_12", 5D, "V_14", 2D, "V_56", 7D, "V_89", 1D, "V_97A", 8D)

        登録(Sub()
               画面の(H, New Date(2018, 1, 1)).別V更新11(0)
               画面の(H, New Date(2019, 1, 1)).別V更新11(2)
           End Sub)

        ' v reads a column of the row with the given 区分.
        Dim v = Function(c As String, k As Integer) CDec(値("別表V", c, "HCD", H, "区分", k))
        Assert.Equal(0D, v("V_1", 0))
        Assert.Equal(10D, v("V_3", 0))
        Assert.Equal(0D, v("V_12", 0))
        Assert.Equal(0D, v("V_91A", 0))
        Assert.Equal(14D, v("V_92A", 0))          'V_3 + V_52A
        Assert.Equal(6D, v("V_95A", 0))           'V_304
        Assert.Equal(50D, v("V_61A", 0))          'この様式に無い欄は触らない
        Assert.Equal(0D, v("V_97A", 0))
        Assert.Equal(0D, v("V_111A", 0))

        Assert.Equal(0D, v("V_1", 2))
        ' In the 区分 2 row, V_12 is kept and V_14 is cleared.
        Assert.Equal(5D, v("V_12", 2))
        Assert.Equal(0D, v("V_14", 2))
        Assert.Equal(0D, v("V_56", 2))
        Assert.Equal(6D, v("V_91A", 2))           'V_12 + V_89
        Assert.Equal(8D, v("V_97A", 2))
    End Sub

    <Fact>
    Public Sub C_01COPY_copies_the_notes_of_category_1_into_the_total_row()
        Const H As Integer = 963
        行("CC_01", "TUKI", 年月, "HCD", H, "DIV", 1, "区分", 1, "CC_020", "病院A", "CC_090", "診療所B")
        行("CC_01", "TUKI", 年月, "HCD", H, "DIV", 1, "区分", 0, "CC_020", "古い", "CC_011", 4D)
        行("CC_01", "TUKI", 年月, "HCD", H, "DIV", 2, "区分", 0, "CC_020", "古い")

        登録(Sub() Assert.True(画面の(H, New Date(2019, 1, 1)).C_01COPY()))

        ' The notes of 区分 1 land in the 区分 0 row of the same DIV.
        Assert.Equal("病院A", 値("CC_01", "CC_020", "HCD", H, "DIV", 1, "区分", 0))
        Assert.Equal("診療所B", 値("CC_01", "CC_090", "HCD", H, "DIV", 1, "区分", 0))
        ' CC_011 is not a note and keeps its 4.
        Assert.Equal(4D, CDec(値("CC_01", "CC_011", "HCD", H, "DIV", 1, "区分", 0)))
        Assert.Equal("", 値("CC_01", "CC_020", "HCD", H, "DIV", 2, "区分", 0))   '一般の行が無い DIV は空に
    End Sub

    <Fact>
    Public Sub F_02COPY_reads_category_1_inside_the_screen_transaction()
        Const H As Integer = 964
        行("FC_02", "TUKI", 年月, "HCD", H, "DIV", 1, "区分", 1, "FC2_020", "古い")
        行("FC_02", "TUKI", 年月, "HCD", H, "DIV", 1, "区分", 0)

        登録(Sub()
               ' The name contains a quote, doubled inside the SQL literal, and is written in the
               ' same callback before F_02COPY, so the copy must see this update.
               db.ExecuteSql5("UPDATE FC_02 SET FC2_020 = 'O''Hara医院' WHERE TCD = ? AND HCD = ? AND 区分 = 1", New Object() {TCD, H})
               画面の(H, New Date(2019, 1, 1)).F_02COPY()
           End Sub)

        ' The apostrophe must survive the copy.
        Assert.Equal("O'Hara医院", 値("FC_02", "FC2_020", "HCD", H, "区分", 0))
    End Sub
    <Fact>
    Public Sub C_01_save_sums_categories_1_to_4_into_the_total_row()
        Const H As Integer = 864                  'TAN前_調 が総計行を作る範囲（1～887）
        ' Five categories are inserted, but the save covers only 1 to 4.
        For Each k As Integer In {1, 2, 3, 4, 5}
            行("CC_01", "NENDO", New Date(2018, 1, 1), "TUKI", 年月, "HCD", H, "DIV", 2, "区分", k,
               "CC_011", CDec(k), "CC_013", 10.4D * k, "CC_018", 3D, "CC_019", 2D, "CC_020", "名" & k)
        Next

        ' C_01画面2 の登録：区分ごとの C_01更新2 の後、集1～集3 と（一般なら）COPY
        登録(Sub()
               Dim c As ClsKousing = 画面の(H, New Date(2018, 1, 1))
               For k As Integer = 1 To 4
                   c.C_01更新2(k)
               Next
               c.C_01集1(2)
               c.C_01集2(2)
               c.C_01集3(2)
               c.C_01COPY()
           End Sub)

        Dim f = Function(col As String) 値("CC_01", col, "HCD", H, "DIV", 2, "区分", 0)
        ' 1 + 2 + 3 + 4 = 10.
        Assert.Equal(10D, CDec(f("CC_011")))     '区分 5 は入らない
        ' 10.4 * (1 + 2 + 3 + 4) = 104.
        Assert.Equal(104D, CDec(f("CC_013")))
        ' 20 matches four rows of CC_018 3 plus CC_019 2.
        Assert.Equal(20D, CDec(f("CC_014")))
        ' The note comes from 区分 1 through C_01COPY.
        Assert.Equal("名1", f("CC_020"))
    End Sub

    <Fact>
    Public Sub F_02_save_sums_categories_1_to_4_into_the_total_row()
        Const H As Integer = 265                  '（1～299）
        For Each k As Integer In {1, 2, 3, 4, 5}
            行("FC_02", "NENDO", New Date(2018, 1, 1), "TUKI", 年月, "HCD", H, "DIV", 7, "区分", k,
               "FC2_011", CDec(k), "FC2_013", 100D, "FC2_018", 30D)
        Next

        登録(Sub()
               Dim c As ClsKousing = 画面の(H, New Date(2018, 1, 1))
               For k As Integer = 1 To 4
                   c.F_02更新2(k)
               Next
               c.F_02集1(7)
               c.F_02集2(7)
               c.F_02集3(7)
           End Sub)

        Dim f = Function(col As String) CDec(値("FC_02", col, "HCD", H, "DIV", 7, "区分", 0))
        ' 1 + 2 + 3 + 4 = 10, with 区分 5 left out.
        Assert.Equal(10D, f("FC2_011"))
        ' For DIV 7, column 4 is 100 - 30 = 70 per row, and four rows give 280.
        Assert.Equal(280D, f("FC2_014"))
        Assert.Equal(280D, f("FC2_104"))
    End Sub
End Class
