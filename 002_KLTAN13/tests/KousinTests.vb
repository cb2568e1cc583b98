Imports KLTAN13

''' <summary>
''' 基礎の入力画面（V01画面02・V02画面02・V04画面02・N01画面01）が登録の UPDATE の後、同じトランザクションで
''' New ClsKousin(db) に任せる再計算：差引・合計の欄と、大合計(_05 の DIV 5)・V04_02 の欄。
''' </summary>
Public Class KousinTests
    Inherits TestDb

    Private ReadOnly 年月 As New Date(2019, 4, 1)

    Public Sub New()
        MyBase.New("V01_01", "V01_05", "V02_01", "V03_01", "V04_01", "V04_02", "N01_01", "N01_05", "N02_01", "N04_01", "N04_05")
    End Sub

    Private Function 画面の(ByVal hcd As Integer, ByVal kbn As Integer) As ClsKousin
        ' The calculator gets the test connection, fiscal year 2018, month April 2019, DIV 1, and
        ' kbn as gikbn1.
        Return New ClsKousin(db) With {.gﾈﾝﾄﾞ = New Date(2018, 1, 1), .gﾈﾝｹﾞﾂ = 年月, .gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = TCD,
                                       .gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = hcd, .gdiv = 1, .gikbn1 = kbn}
    End Function

    <Fact>
    Public Sub V4更新02_works_out_V04_01_and_totals_V04_02_from_the_V_forms()
        Const H As Integer = 951
        行("V01_01", "TUKI", 年月, "HCD", H, "DIV", 3, "区分", 0, "VN1_221", 100D)
        行("V01_01", "TUKI", 年月, "HCD", H, "DIV", 1, "区分", 0, "VN1_221", 7777D)      '結・精は V01_05 から
        行("V02_01", "TUKI", 年月, "HCD", H, "DIV", 1, "区分", 0, "VN2_221", 20D)
        行("V03_01", "TUKI", 年月, "HCD", H, "DIV", 2, "区分", 0, "VN3_221", 3D)
        行("V01_05", "TUKI", 年月, "HCD", H, "DIV", 5, "区分", 0, "VN1_501", 1000D)
        行("V04_01", "TUKI", 年月, "HCD", H, "DIV", 1, "区分", 0, "VN4_101", 50D, "VN4_111", 10D, "VN4_102", 40D,
           "VN4_105", 7D, "VN4_115", 2D, "VN4_106", 3D, "VN4_116", 1D, "VN4_107", 4D, "VN4_108", 20D, "VN4_118", 5D,
           "VN4_131", 2D, "VN4_132", 30D, "VN4_135", 5D, "VN4_136", 1D, "VN4_137", 2D, "VN4_138", 3D, "VN4_109", 9D)
        行("V04_01", "TUKI", 年月, "HCD", H, "DIV", 1, "区分", 2, "VN4_102", 99D)
        行("V04_02", "TUKI", 年月, "HCD", H, "DIV", 3, "区分", 0)

        登録(Sub() Assert.True(画面の(H, 0).V4更新02(0)))

        ' v4 reads a column of the 区分 0 row.
        Dim v4 = Function(c As String) CDec(値("V04_01", c, "HCD", H, "区分", 0))
        Assert.Equal(40D, v4("VN4_121"))        '101 - 111
        Assert.Equal(11D, v4("VN4_128"))        '108 - 118 - 107
        Assert.Equal(18D, v4("VN4_123"))        '122 - 125 - 126 - 127 - 128
        Assert.Equal(19D, v4("VN4_133"))        '132 - 135 - 136 - 137 - 138
        Assert.Equal(42D, v4("VN4_221"))
        Assert.Equal(37D, v4("VN4_223"))
        ' VN4_109 was inserted as 9 and must end as 0.
        Assert.Equal(0D, v4("VN4_109"))
        Assert.Equal(0D, CDec(値("V04_01", "VN4_122", "HCD", H, "区分", 2)))   '他の区分は触らない
        Assert.Equal(165D, CDec(値("V04_02", "VN4_631", "HCD", H)))      '100 + 20 + 3 + 42
        Assert.Equal(1165D, CDec(値("V04_02", "VN4_641", "HCD", H)))     '+ 大合計 1000
        Assert.Equal(70D, CDec(値("V04_02", "VN4_632", "HCD", H)))
    End Sub

    <Fact>
    Public Sub N1更新3_nets_each_line_and_puts_the_DIV_1_and_2_totals_in_N01_05()
        Const H As Integer = 952
        行("N01_01", "TUKI", 年月, "HCD", H, "DIV", 1, "区分", 0, "NN1_101", 5D, "NN1_102", 100D, "NN1_104", 30D, "NN1_105", 20D, "NN1_112", 10D)
        行("N01_01", "TUKI", 年月, "HCD", H, "DIV", 2, "区分", 0, "NN1_102", 7D)
        行("N01_01", "TUKI", 年月, "HCD", H, "DIV", 3, "区分", 0, "NN1_102", 1000D)
        行("N01_05", "TUKI", 年月, "HCD", H, "DIV", 5, "区分", 0)

        ' The result is captured outside the lambda because 登録 takes a Sub.
        Dim ret As Boolean
        登録(Sub() ret = 画面の(H, 0).N1更新3(0))

        Assert.True(ret)
        ' 50 equals 100 - 30 - 20 from the inserted NN1_102, NN1_104 and NN1_105.
        Assert.Equal(50D, CDec(値("N01_01", "NN1_103", "HCD", H, "DIV", 1)))
        Assert.Equal(60D, CDec(値("N01_01", "NN1_193", "HCD", H, "DIV", 1)))
        Assert.Equal(110D, CDec(値("N01_01", "NN1_192", "HCD", H, "DIV", 1)))
        ' The DIV 3 row gets NN1_193 equal to its NN1_102 of 1000.
        Assert.Equal(1000D, CDec(値("N01_01", "NN1_193", "HCD", H, "DIV", 3)))
        Assert.Equal(117D, CDec(値("N01_05", "NN1_502", "HCD", H)))      'DIV 1 + 2 だけ
        Assert.Equal(67D, CDec(値("N01_05", "NN1_503", "HCD", H)))
        ' 5 is the NN1_101 of the DIV 1 row.
        Assert.Equal(5D, CDec(値("N01_05", "NN1_501", "HCD", H)))
    End Sub

    <Fact>
    Public Sub V1更新02_puts_the_DIV_1_and_2_totals_in_V01_05()
        Const H As Integer = 953
        行("V01_01", "TUKI", 年月, "HCD", H, "DIV", 1, "区分", 4, "VN1_102", 8D, "VN1_182", 2D)
        行("V01_01", "TUKI", 年月, "HCD", H, "DIV", 2, "区分", 4, "VN1_101", 3D, "VN1_111", 1D)
        行("V01_01", "TUKI", 年月, "HCD", H, "DIV", 4, "区分", 4, "VN1_102", 500D)
        行("V01_05", "TUKI", 年月, "HCD", H, "DIV", 5, "区分", 4, "VN1_502", 999D)

        登録(Sub() 画面の(H, 4).V1更新02(4))

        Assert.Equal(10D, CDec(値("V01_01", "VN1_222", "HCD", H, "DIV", 1)))
        ' The 999 placed there beforehand is replaced, not added to.
        Assert.Equal(10D, CDec(値("V01_05", "VN1_502", "HCD", H)))
        Assert.Equal(10D, CDec(値("V01_05", "VN1_503", "HCD", H)))
        Assert.Equal(2D, CDec(値("V01_05", "VN1_501", "HCD", H)))
    End Sub

    <Fact>
    Public Sub N4更新3_adds_the_N_forms_and_the_N01_05_grand_total_into_N04_05()
        Const H As Integer = 955
        行("N01_01", "TUKI", 年月, "HCD", H, "DIV", 4, "区分", 0, "NN1_191", 1D)
        行("N02_01", "TUKI", 年月, "HCD", H, "DIV", 2, "区分", 0, "NN2_191", 20D)
        行("N01_05", "TUKI", 年月, "HCD", H, "DIV", 5, "区分", 0, "NN1_501", 300D)
        行("N04_01", "TUKI", 年月, "HCD", H, "DIV", 1, "区分", 0, "NN4_101", 4000D, "NN4_102", 50D, "NN4_104", 5D, "NN4_105", 5D)
        行("N04_05", "TUKI", 年月, "HCD", H, "DIV", 5, "区分", 0)

        登録(Sub() 画面の(H, 0).N4更新3(0))

        ' 40 equals 50 - 5 - 5 from NN4_102, NN4_104 and NN4_105.
        Assert.Equal(40D, CDec(値("N04_01", "NN4_103", "HCD", H)))
        Assert.Equal(4021D, CDec(値("N04_05", "NN4_501", "HCD", H)))    '1 + 20 + 4000
        Assert.Equal(4321D, CDec(値("N04_05", "NN4_601", "HCD", H)))    '+ 大合計 300
    End Sub

    <Fact>
    Public Sub A_null_figure_stops_V2更新02_and_the_screen_rolls_back()
        Const H As Integer = 954
        行("V02_01", "TUKI", 年月, "HCD", H, "DIV", 1, "区分", 0, "VN2_102", 5D, "VN2_121", 77D)
        行("V02_01", "TUKI", 年月, "HCD", H, "DIV", 2, "区分", 0)
        ' NULL is set after the row exists, so the DIV 2 row has a null VN2_111.
        db.ExecuteSql5("UPDATE V02_01 SET VN2_111 = NULL WHERE TCD = ? AND HCD = ? AND DIV = 2", New Object() {TCD, H})

        ' Any exception type is accepted; only the message is checked.
        Dim ex = Assert.ThrowsAny(Of Exception)(Sub() 登録(Sub() 画面の(H, 0).V2更新02(0)))

        ' The message starts with the method name followed by a space.
        Assert.StartsWith("V2更新02 ", ex.Message)
        Assert.Equal(77D, CDec(値("V02_01", "VN2_121", "HCD", H, "DIV", 1)))   '先に計算した行も元のまま
    End Sub
End Class
