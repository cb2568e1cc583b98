Imports System.Web
Imports KLTAN13

''' <summary>
''' TTENKI（データ転記・集計）をメニューが開くとおりに開いたときのページのコード：調整下表から月報の別表への転記
''' （P=T2,2、一括の P=T2,9）と年報の別表への集計（P=T3,9）、状況の画面済み、メニューへの戻り。
''' 行は TCD 99（見本データに無い都道府県）・HCD 831（メニューと集計は HCD 1～887 だけを扱います）に作り、前後で消します。
''' </summary>
Public Class TTENKITests
    Implements IDisposable

    Private Const TCD As Integer = 99
    Private Const HCD As Integer = 831
    ''' <summary>
    ''' Every table the tests write or the page fills; 片付け clears each one, so a table newly touched
    ''' by a test must be listed here or its rows survive into the next run.
    ''' </summary>
    Private ReadOnly 表() As String = {"別表V", "別表N", "V02_01", "N02_01", "別表V年", "別表N年", "東単状況F"}
    ''' <summary>
    ''' One connection per test instance; xUnit builds a new instance for each test, so the cleanup
    ''' in the constructor and in Dispose brackets every test.
    ''' </summary>
    Private ReadOnly db As New OdbcDbIf

    Public Sub New()
        db.Connect("kokuho")
        片付け()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Drops the page context left by 開く before the cleanup runs, so no later test runs against
        ' this test's session.
        HttpContext.Current = Nothing
        片付け()
        db.Dispose()
    End Sub

    Private Sub 片付け()
        For Each t As String In 表
            ' Matches only TCD and HCD, so rows of every month and year for this insurer are
            ' removed, including those the page or ClsMae created.
            db.ExecuteSql5("DELETE FROM " & t & " WHERE TCD = ? AND HCD = ?", New Object() {TCD, HCD})
        Next
    End Sub

    ''' <summary>表に 1 行：列, 値, 列, 値 …（TCD・HCD は入れます）</summary>
    Private Sub 行(ByVal t As String, ParamArray cv() As Object)
        ' TCD and HCD always lead, so callers pass only the other columns; for example 行("T", "A",
        ' 1) runs INSERT INTO T (TCD,HCD,A) VALUES (?,?,?) with 99, 831 and 1.
        Dim cols As New List(Of String) From {"TCD", "HCD"}
        Dim vals As New List(Of Object) From {TCD, HCD}
        For i As Integer = 0 To cv.Length - 1 Step 2
            ' Reads cv as name/value pairs; an odd count makes cv(i + 1) run past the end of the
            ' array and throw.
            cols.Add(CStr(cv(i))) : vals.Add(cv(i + 1))
        Next
        db.ExecuteSql5("INSERT INTO " & t & " (" & String.Join(",", cols) & ") VALUES (" & String.Join(",", cols.Select(Function(c) "?")) & ")", vals.ToArray())
    End Sub

    ''' <summary>
    ''' The ? placeholders in cond are bound after TCD and HCD, in the order of vals; the assert
    ''' fails on zero or several matches, so a step that duplicated a row is caught.
    ''' </summary>
    Private Function 値(ByVal t As String, ByVal col As String, ByVal cond As String, ParamArray vals() As Object) As Object
        Dim dt As DataTable = db.ExecuteSql("SELECT " & col & " FROM " & t & " WHERE TCD = ? AND HCD = ? AND " & cond,
                                            New Object() {TCD, HCD}.Concat(vals).ToArray())
        Assert.Equal(1, dt.Rows.Count)
        Return dt.Rows(0)(0)
    End Function

    ''' <summary>メニューの残した Param で TTENKI.aspx?P=… を開きます（Page_Load）。戻り先を返します。</summary>
    Private Function 開く(ByVal p As String, ByVal gmenu As String, ByVal nendo As Date, ByVal tuki As Date, ByVal ikbn1 As Integer) As String
        Dim pm As New ClsCommon.Param_Struct
        pm.guserid = "test"
        pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = TCD
        pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = HCD
        pm.gﾈﾝｹﾞﾂ = tuki
        pm.gﾈﾝﾄﾞ = nendo
        pm.gikbn1 = ikbn1
        pm.gmenu = gmenu
        ' The Param goes into the fresh session before the page is built, because Page_Load takes
        ' it from there.
        Dim ctx As HttpContext = PageHarness.NewSession("http://localhost/KLTAN13/TTENKI.aspx", "P=" & p)
        ctx.Session("Param") = pm
        Dim pg As TTENKI = PageHarness.NewPage(Of TTENKI)()
        PageHarness.Invoke(pg, "Page_Load", pg, EventArgs.Empty)
        ' The redirect target is the menu the page sends the user back to; the tests check only
        ' its ending.
        Return ctx.Response.RedirectLocation
    End Function

    <Fact>
    Public Sub 別表Vの転記は調整下表から別表Vを埋め状況を画面済みにしてTGMENUへ戻る()
        ' TGMENU の 月V（転記）：ClsMae が当月の行を作ってから P=T2,2
        Dim mae As New ClsMae
        mae.Open()
        ' Creates the month's 別表V rows that the transfer then fills; the range 1 to 887 includes
        ' HCD 831.
        mae.TAN前_別月("別表V", #1/1/2024#, #6/1/2024#, TCD, HCD, 0, 0, 0, 1, 887)
        mae.Close()
        行("V02_01", "TUKI", #6/1/2024#, "DIV", 1, "区分", 0, "VN2_222", 5D, "VN2_226", 10D, "VN2_227", 20D)
        行("東単状況F", "TUKI", #6/1/2024#, "DIV", 2, "画面F", 0, "印刷F", 1)

        Assert.EndsWith("/TGMENU.aspx", 開く("T2,2", "TGMENU.aspx", #1/1/2024#, #6/1/2024#, 0))

        Dim 当月 As String = "TUKI = ? AND 区分 = 0"
        ' Expected values: V_1 = VN2_226 + VN2_227 = 10 + 20 = 30 and V_3 = VN2_222 = 5, and the
        ' totals V_91A and V_92A repeat 30 and 5.
        Assert.Equal(30D, 値("別表V", "V_1", 当月, #6/1/2024#))
        Assert.Equal(5D, 値("別表V", "V_3", 当月, #6/1/2024#))
        Assert.Equal(30D, 値("別表V", "V_91A", 当月, #6/1/2024#))
        Assert.Equal(5D, 値("別表V", "V_92A", 当月, #6/1/2024#))
        ' The status row was inserted with 画面F 0 and 印刷F 1; after the transfer 画面F is 1 and 印刷F is
        ' back to 0.
        Assert.Equal(1, CInt(値("東単状況F", "画面F", "TUKI = ? AND DIV = 2", #6/1/2024#)))
        Assert.Equal(0, CInt(値("東単状況F", "印刷F", "TUKI = ? AND DIV = 2", #6/1/2024#)))
    End Sub

    <Fact>
    Public Sub 別表Vの転記は前月の同じ区分の行から備考を引き継ぐ()
        ' 7 月の転記：備考（V_901）は 6 月の同じ区分の行から、引用符もそのまま
        Dim mae As New ClsMae
        mae.Open()
        mae.TAN前_別月("別表V", #1/1/2024#, #7/1/2024#, TCD, HCD, 0, 0, 0, 1, 887)
        mae.Close()
        行("別表V", "NENDO", #1/1/2024#, "TUKI", #6/1/2024#, "区分", 1, "V_901", "区分1の備考")
        行("別表V", "NENDO", #1/1/2024#, "TUKI", #6/1/2024#, "区分", 0, "V_901", "O'Hara")
        行("V02_01", "TUKI", #7/1/2024#, "DIV", 1, "区分", 0)
        行("東単状況F", "TUKI", #7/1/2024#, "DIV", 2, "画面F", 0, "印刷F", 1)

        ' The 区分 1 row was inserted before the 区分 0 row, so the copy must pick the previous
        ' month's row by 区分, not take whichever row comes first.
        Assert.EndsWith("/TGMENU.aspx", 開く("T2,2", "TGMENU.aspx", #1/1/2024#, #7/1/2024#, 0))
        ' The apostrophe checks that the note passes through unchanged, neither cut nor doubled.
        Assert.Equal("O'Hara", 値("別表V", "V_901", "TUKI = ? AND 区分 = 0", #7/1/2024#))
    End Sub

    <Fact>
    Public Sub 一括の転記は5月の前年度と当年度の別表Vと別表Nを転記する()
        ' TGMENU の 一括処理（転記）の作る 5 月の行：別表Ｖは前年度（前年分）と当年度、別表Ｎは前年度
        行("別表V", "NENDO", #1/1/2023#, "TUKI", #5/1/2024#, "DIV", 0, "区分", 0)
        行("別表V", "NENDO", #1/1/2024#, "TUKI", #5/1/2024#, "DIV", 0, "区分", 0)
        行("別表N", "NENDO", #1/1/2023#, "TUKI", #5/1/2024#, "DIV", 0, "区分", 0)
        行("V02_01", "TUKI", #5/1/2024#, "DIV", 1, "区分", 0, "VN2_222", 5D, "VN2_226", 10D, "VN2_227", 20D)
        行("N02_01", "TUKI", #5/1/2024#, "DIV", 1, "区分", 0, "NN2_192", 7D)

        ' The year passed is the previous one, yet both the previous-year and the current-year 別表V
        ' rows of that month are filled.
        Assert.EndsWith("/TGMENU.aspx", 開く("T2,9", "TGMENU.aspx", #1/1/2023#, #5/1/2024#, 0))

        ' 5 月の前年度の行は 222 の欄だけ、当年度の行は 226+227 の欄だけを持ちます
        Assert.Equal(0D, 値("別表V", "V_1", "NENDO = ?", #1/1/2023#))
        Assert.Equal(5D, 値("別表V", "V_3", "NENDO = ?", #1/1/2023#))
        Assert.Equal(30D, 値("別表V", "V_1", "NENDO = ?", #1/1/2024#))
        Assert.Equal(0D, 値("別表V", "V_3", "NENDO = ?", #1/1/2024#))
        ' N_2 takes NN2_192, 7, into the previous-year 別表N row.
        Assert.Equal(7D, 値("別表N", "N_2", "NENDO = ?", #1/1/2023#))
    End Sub

    <Fact>
    Public Sub 年報の集計は当年度の月報だけを別表V年と別表N年へ足してTNMENUへ戻る()
        ' TNMENU の 一括処理（集計）：ClsMae が年度の行を作ってから P=T3,9
        Dim mae As New ClsMae
        mae.Open()
        ' Creates the year rows in 別表V年 and 別表N年 that the total then fills.
        mae.TAN前_別年("別表V年", #1/1/2024#, TCD, HCD, 0, 0, 0, 1, 887)
        mae.TAN前_別年("別表N年", #1/1/2024#, TCD, HCD, 0, 0, 0, 1, 887)
        mae.Close()
        行("別表V", "NENDO", #1/1/2024#, "TUKI", #6/1/2024#, "DIV", 0, "区分", 0, "V_1", 10D, "V_3", 1D, "V_97A", 3D)
        行("別表V", "NENDO", #1/1/2024#, "TUKI", #7/1/2024#, "DIV", 0, "区分", 0, "V_1", 20D, "V_3", 2D, "V_97A", 4D)
        行("別表V", "NENDO", #1/1/2023#, "TUKI", #5/1/2024#, "DIV", 0, "区分", 0, "V_1", 100D, "V_3", 100D, "V_97A", 100D)
        行("別表N", "NENDO", #1/1/2024#, "TUKI", #6/1/2024#, "DIV", 0, "区分", 0, "N_2", 5D)
        行("別表N", "NENDO", #1/1/2024#, "TUKI", #5/1/2025#, "DIV", 0, "区分", 0, "N_2", 6D)

        Assert.EndsWith("/TNMENU.aspx", 開く("T3,9", "TNMENU.aspx", #1/1/2024#, #6/1/2024#, 0))

        Dim 年度 As String = "NENDO = ? AND 区分 = 0"
        ' Worked sums: V_1 = 10 + 20 = 30 and V_3 = 1 + 2 = 3 from the two current-year rows, with
        ' the previous-year row's 100s left out; V_97A = 3 + 4 = 7; N_2 = 5 + 6 = 11, where the
        ' row whose TUKI falls in the next calendar year still counts because its NENDO is the
        ' current year.
        Assert.Equal(30D, 値("別表V年", "V_1", 年度, #1/1/2024#))
        Assert.Equal(30D, 値("別表V年", "V_91A", 年度, #1/1/2024#))
        Assert.Equal(3D, 値("別表V年", "V_3", 年度, #1/1/2024#))
        Assert.Equal(3D, 値("別表V年", "V_92A", 年度, #1/1/2024#))
        Assert.Equal(7D, 値("別表V年", "V_97A", 年度, #1/1/2024#))
        Assert.Equal(11D, 値("別表N年", "N_2", 年度, #1/1/2024#))
    End Sub

End Class
