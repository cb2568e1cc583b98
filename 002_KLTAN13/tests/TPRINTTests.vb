Imports System.IO
Imports KLTAN13

''' <summary>
''' TPRINT（メニューの印刷で別窓に開く）のページのコード：Session("PriSel") で選ばれた様式（P=ERR2 はチェック結果 ERR様 の選ぶ ERR の行）を
''' ClsPrint で PDF にし、一つにまとめたファイルの URL へ移る。行は TCD 99・HCD 851/852/853（見本データに無い保険者。印刷の SQL は HCD 1～887 だけを読みます）に作り、終わりに消します。
''' PDF は "pdf"（テストの置き場所の下）に書かれます。
''' </summary>
Public Class TPRINTTests
    Private Const TCD As Integer = 99

    ' メニューが置くのと同じ Session("Param") と Session("PriSel") で TPRINT.aspx?P=... を開き、まとめた PDF の文字を返す
    Private Function 印刷(ByVal p As String, ByVal hcd As Integer, ByVal tuki As Date, ByVal nendo As Date, ByVal sel() As Integer) As String
        ' Builds the Param a menu would leave, with gikbn1 = 0. sel is indexed by form number, and
        ' a 1 selects that form.
        Dim pm As New ClsCommon.Param_Struct
        pm.guserid = "test"
        pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = TCD
        pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = hcd
        pm.gﾈﾝｹﾞﾂ = tuki
        pm.gﾈﾝﾄﾞ = nendo
        pm.gikbn1 = 0
        Dim ps As New ClsCommon.PriSel_Struct
        ps.Sel = sel
        Return 印刷(p, pm, ps)
    End Function

    ' 渡された Session("Param") と Session("PriSel") で TPRINT.aspx?P=... を開き、まとめた PDF の文字を返す
    Private Function 印刷(ByVal p As String, ByVal pm As ClsCommon.Param_Struct, ByVal ps As ClsCommon.PriSel_Struct) As String
        Dim hcd As Integer = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        ' Every print is a new request with its own session, and the page is opened with query
        ' "P=" plus the menu code.
        Dim ctx As Web.HttpContext = PageHarness.NewSession("http://localhost/KLTAN13/TPRINT.aspx", "P=" & p)
        Configuration.ConfigurationManager.AppSettings.Set("PdfPath", "pdf")
        Configuration.ConfigurationManager.AppSettings.Set("PdfUrl", "/pdf")
        Directory.CreateDirectory("pdf")
        ctx.Session("Param") = pm
        ctx.Session("PriSel") = ps
        Dim pg As TPRINT = PageHarness.NewPage(Of TPRINT)()
        ' The context is cleared even if Page_Load throws, but ctx still holds the response for
        ' the checks below.
        Try
            PageHarness.Invoke(pg, "Page_Load", pg, EventArgs.Empty)
        Finally
            Web.HttpContext.Current = Nothing
        End Try

        ' まとめた一つだけが残り（様式ごとの PDF は消える）、その URL へ移る
        Assert.Empty(Directory.GetFiles("pdf", "Pdf" & hcd.ToString("d3") & "*.pdf"))
        ' For HCD 851 the patterns are "Pdf851*.pdf" and "Pdfg851*.pdf". A merged file such as
        ' "Pdfg851…" does not match the first pattern, because "g" follows "Pdf". So no per-form
        ' file may remain, and exactly one merged file must exist.
        Dim files() As String = Directory.GetFiles("pdf", "Pdfg" & hcd.ToString("d3") & "*.pdf")
        Assert.Single(files)
        Dim name As String = Path.GetFileName(files(0))
        Assert.Equal("/pdf/" & name, ctx.Response.RedirectLocation)
        Try
            ' pdftotext must be on the PATH. The "-" argument sends the text to standard output,
            ' and the path is quoted in case it holds spaces.
            Dim psi As New Diagnostics.ProcessStartInfo("pdftotext", """" & files(0) & """ -")
            psi.UseShellExecute = False
            psi.RedirectStandardOutput = True
            psi.StandardOutputEncoding = Text.Encoding.UTF8
            Using pr As Diagnostics.Process = Diagnostics.Process.Start(psi)
                Dim s As String = pr.StandardOutput.ReadToEnd()
                ' Output is read to the end before waiting, so a full pipe cannot block the child
                ' process.
                pr.WaitForExit()
                Return s
            End Using
        Finally
            ' The merged PDF is deleted even when reading its text fails, so the next test's
            ' single-file check starts clean.
            File.Delete(files(0))
        End Try
    End Function

    <Fact>
    Public Sub 年報で選んだ二つの様式が一つのPDFになる()
        Const HCD As Integer = 851
        Using db As New OdbcDbIf
            db.Connect("kokuho")
            Try
                ' Both annual rows use fiscal year 2019 and 区分 0.
                db.ExecuteSql5("INSERT INTO 別表V年 (NENDO, TCD, HCD, 区分, V_1) VALUES (?, ?, ?, 0, 1234)", New Object() {#1/1/2019#, TCD, HCD})
                db.ExecuteSql5("INSERT INTO 別表M年 (NENDO, TCD, HCD, 区分, M_1) VALUES (?, ?, ?, 0, 5678)", New Object() {#1/1/2019#, TCD, HCD})

                ' TNMENU の選択印刷：別表Ｖ年（1）と別表Ｍ年（5）
                Dim s As String = 印刷("T3", HCD, #4/1/2019#, #1/1/2019#, New Integer() {0, 1, 0, 0, 0, 1})

                ' pdftotext ends each page with a form feed (ChrW(12)), so two form feeds mean two
                ' pages.
                Assert.Equal(2, s.Split(ChrW(12)).Length - 1)
                ' The two report template names appear in the order of their form numbers, 1
                ' before 5.
                Assert.True(s.IndexOf("別V印刷年21.rdlc") < s.IndexOf("別M印刷年2.rdlc"))
                Assert.Contains("tb1_v_1=1234", s)
                Assert.Contains("tb1_m_1=5678", s)
            Finally
                db.ExecuteSql5("DELETE FROM 別表V年 WHERE TCD = ? AND HCD = ?", New Object() {TCD, HCD})
                db.ExecuteSql5("DELETE FROM 別表M年 WHERE TCD = ? AND HCD = ?", New Object() {TCD, HCD})
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub 月報の一括印刷は前年分を前年度の行で刷る()
        Const HCD As Integer = 852
        Using db As New OdbcDbIf
            db.Connect("kokuho")
            Try
                ' 2023/05 の別表Ｖ：前年分（年度 2022）と当年分（年度 2023）
                db.ExecuteSql5("INSERT INTO 別表V (NENDO, TUKI, TCD, HCD, DIV, 区分, V_1) VALUES (?, ?, ?, ?, 0, 0, 111)", New Object() {#1/1/2022#, #5/1/2023#, TCD, HCD})
                db.ExecuteSql5("INSERT INTO 別表V (NENDO, TUKI, TCD, HCD, DIV, 区分, V_1) VALUES (?, ?, ?, ?, 0, 0, 222)", New Object() {#1/1/2023#, #5/1/2023#, TCD, HCD})

                ' TGMENU の一括印刷：34 様式すべて、年度は Prs_ParamSet("") の 2023
                Dim sel(34) As Integer
                ' sel(34) has indices 0 to 34; index 0 stays 0 and forms 1 to 34 are selected.
                For i As Integer = 1 To 34
                    sel(i) = 1
                Next
                Dim s As String = 印刷("T2", HCD, #5/1/2023#, #1/1/2023#, sel)

                ' 前年分は年度 2022（制度変更前の様式）、当年分は年度 2023 の行
                Assert.Equal(2, s.Split(ChrW(12)).Length - 1)
                ' The 21 template comes before the 31 template. The text between them must hold
                ' the fiscal-2022 value 111, and the text after must hold 222.
                Dim p1 As Integer = s.IndexOf("別V印刷21.rdlc")
                Dim p2 As Integer = s.IndexOf("別V印刷31.rdlc")
                Assert.True(p1 >= 0 AndAlso p1 < p2)
                Assert.Contains("tb1_v_1=111", s.Substring(p1, p2 - p1))
                Assert.Contains("tb1_v_1=222", s.Substring(p2))
            Finally
                db.ExecuteSql5("DELETE FROM 別表V WHERE TCD = ? AND HCD = ?", New Object() {TCD, HCD})
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub チェック結果の詳細は一つの様式を全エラー2はバツの行だけを刷る()
        Const HCD As Integer = 853
        Using db As New OdbcDbIf
            db.Connect("kokuho")
            Try
                ' 2024/07 の月報はチェック済み（東単状況F の DIV 2 が ﾁｪｯｸF = 1）、ERR に 給付別表Ｖ表（１）の × と入所老人Ｗ表の ○・×
                db.ExecuteSql5("INSERT INTO 東単状況F (NENDO, TUKI, TCD, HCD, DIV, ﾁｪｯｸF) VALUES (?, ?, ?, ?, 2, 1)", New Object() {#1/1/2024#, #7/1/2024#, TCD, HCD})
                ' Each entry is KBN, 様式, ERRCD and 正誤. The result page is expected to list
                ' 給付別表Ｖ表（１） (KBN 1) before 入所老人Ｗ表 (KBN 20).
                For Each r() As Object In {New Object() {1, "給付別表Ｖ表（１）", "EV00001", "×"}, New Object() {20, "入所老人Ｗ表", "EW00001", "○"}, New Object() {20, "入所老人Ｗ表", "EW00002", "×"}}
                    db.ExecuteSql5("INSERT INTO ERR (NENDO, TUKI, TCD, HCD, KBN, 様式, ERRCD, 正誤) VALUES (?, ?, ?, ?, ?, ?, ?, ?)", New Object() {#1/1/2024#, #7/1/2024#, TCD, HCD, r(0), r(1), r(2), r(3)})
                Next

                ' TCHECK が置く pm（月報 G）で ERR様 を開く：様式ごとに一つ、KBN の順
                Dim pm As New ClsCommon.Param_Struct
                pm.guserid = "test"
                pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = TCD
                pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = HCD
                pm.gﾈﾝｹﾞﾂ = #7/1/2024#
                pm.gﾈﾝﾄﾞ = #1/1/2024#
                ' gskbn1 "G" marks the check as monthly, so the page matches the 東単状況F row with
                ' DIV 2.
                pm.gskbn1 = "G"
                ' ctx keeps the ERR様 session after 印刷 sets HttpContext.Current to Nothing, because
                ' the page holds its own context.
                Dim ctx As Web.HttpContext = PageHarness.NewSession("http://localhost/KLTAN13/ERR様.aspx")
                ctx.Session("Param") = pm
                Dim pg As ERR様 = PageHarness.NewPage(Of ERR様)()
                PageHarness.Invoke(pg, "Page_Load", pg, EventArgs.Empty)
                ' The second slot shows 入所老人Ｗ表, which confirms the KBN ordering: 1 first, then 20.
                Assert.Equal("入所老人Ｗ表", CType(pg.FindControl("様式02"), Web.UI.WebControls.TextBox).Text)

                ' 詳細（二つ目の様式）は入所老人Ｗ表の行だけ、全エラー2 は × の行だけ
                PageHarness.Invoke(pg, "詳細_Click", pg.FindControl("詳細02"), EventArgs.Empty)
                ' Param is read back from the session because the click changes it. The empty
                ' PriSel shows that ERR2 output depends on Param alone.
                Dim s As String = 印刷("ERR2", CType(ctx.Session("Param"), ClsCommon.Param_Struct), New ClsCommon.PriSel_Struct)
                Assert.Contains("EW00001", s)
                Assert.Contains("EW00002", s)
                Assert.DoesNotContain("EV00001", s)
                ' 全エラー2 changes the same session Param again before the second print.
                PageHarness.Invoke(pg, "全エラー2_Click", pg, EventArgs.Empty)
                s = 印刷("ERR2", CType(ctx.Session("Param"), ClsCommon.Param_Struct), New ClsCommon.PriSel_Struct)
                Assert.Contains("EV00001", s)
                Assert.Contains("EW00002", s)
                Assert.DoesNotContain("EW00001", s)
            Finally
                ' Only rows keyed by TCD 99 and HCD 853 are removed.
                db.ExecuteSql5("DELETE FROM 東単状況F WHERE TCD = ? AND HCD = ?", New Object() {TCD, HCD})
                db.ExecuteSql5("DELETE FROM ERR WHERE TCD = ? AND HCD = ?", New Object() {TCD, HCD})
            End Try
        End Using
    End Sub

End Class
