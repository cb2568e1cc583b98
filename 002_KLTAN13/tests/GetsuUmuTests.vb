Imports KLTAN13

''' <summary>
''' 月報データ入力（FDGTMENU3）の読込の後の LanvotroClass.GANFD作：取り込んだ月ごとに月報の表の有無を
''' 月年有無表（DIV 1）へ。ClsCheckTan.WORK_SET の保険者マスタ読込。
''' </summary>
Public Class GetsuUmuTests
    Inherits TestDb

    Public Sub New()
        ' These are the tables the tests below write.
        MyBase.New("SRTWKDSP", "月年有無表", "GETUA0", "GETUB0", "保険者マスタ")
    End Sub

    <Fact>
    Public Sub GANFD作_records_which_monthly_tables_hold_the_loaded_month()
        Const H As Integer = 971
        Dim 年月 As New Date(2019, 4, 1)                                  '"3104" + 198800（WORK変数）
        行("SRTWKDSP", "NENDO", "31", "TUKI", "3104", "HCD", H.ToString, "YMKIND", "1", "SEL", 1)
        行("SRTWKDSP", "NENDO", "31", "TUKI", "3105", "HCD", H.ToString, "YMKIND", "1", "SEL", 0)   '選ばれていない月
        行("GETUA0", "TUKI", 年月, "HCD", H)
        行("GETUB0", "NENDO", New Date(2019, 1, 1), "TUKI", 年月, "HCD", H)
        行("GETUB0", "NENDO", New Date(2018, 1, 1), "TUKI", 年月, "HCD", H)   '4 月は前年度分も見る（FLG07）

        ' GANFD作 must report success.
        Assert.True(New LanvotroClass().GANFD作(年月))

        ' f reads one column of the DIV 1 row for H as an Integer.
        Dim f = Function(c As String) CInt(値("月年有無表", c, "HCD", H, "DIV", 1))
        Assert.Equal(1, f("FLG01"))
        Assert.Equal(1, f("FLG02"))
        Assert.Equal(1, f("FLG07"))
        Assert.Equal(0, f("FLG03"))
        Assert.Equal(0, f("FLG08"))               '4 月の前年度の高額療養費見込表は無い
        ' TOTAL 3 matches the three flags set to 1 (FLG01, FLG02 and FLG07).
        Assert.Equal(3, f("TOTAL"))
        Assert.Equal(1, f("順位"))                 'HCD 900～999
        ' NENDO is left null in the DIV 1 row.
        Assert.True(IsDBNull(値("月年有無表", "NENDO", "HCD", H, "DIV", 1)))

        ' 読み直し：同じ行を更新します
        db.ExecuteSql5("DELETE FROM GETUA0 WHERE TCD = ?", New Object() {TCD})
        ' With the GETUA0 row gone, a second run must clear FLG01 and drop TOTAL to 2 in the row f
        ' still finds.
        Call New LanvotroClass().GANFD作(年月)
        Assert.Equal(0, f("FLG01"))
        Assert.Equal(2, f("TOTAL"))
    End Sub

    <Fact>
    Public Sub WORK_SET_reads_the_insurers_of_the_prefecture_into_保険者マスタ()
        行("保険者マスタ", "HCD", 973, "HNM", "見本村", "SEL", 1)
        行("保険者マスタ", "HCD", 972, "HNM", "見本町", "OLDHCD", 5)

        Dim chk As New ClsCheckTan With {.dbj = db, .gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = TCD}
        ' WORK_SET must report success.
        Assert.True(chk.WORK_SET())

        ' Upper bounds 17 and 1 mean 18 fields for each of the two insurers; the first index is
        ' the field and the second is the insurer.
        Assert.Equal(17, chk.保険者マスタ.GetUpperBound(0))
        Assert.Equal(1, chk.保険者マスタ.GetUpperBound(1))
        Assert.Equal("972", chk.保険者マスタ(1, 0))      'HCD 順
        Assert.Equal("見本町", chk.保険者マスタ(7, 0))   'HNM
        Assert.Equal("5", chk.保険者マスタ(15, 0))       'OLDHCD
        Assert.Equal("見本村", chk.保険者マスタ(7, 1))
        Assert.Equal("", chk.保険者マスタ(11, 0))        'SEL が Null
    End Sub
End Class
