Imports System.IO
Imports KLTAN13

' ClsPrint's two jobs: PrintExec renders the rows of a query into a PDF file under PdfPath (the
' report stand-in under stubs/ReportViewer lists them), and Pdf_Add merges such files into one.
' Needs the database of scripts/db (DSN kokuho). PdfPath, which Web.config sets for the site, is
' set here to "pdf" beside the test assembly (the runner reads no App.config under Mono, but
' lets a test set an appSetting).
Public Class ClsPrintTests

    Private Function NewPrint() As ClsPrint
        Dim p As New ClsPrint
        p.gdsn = "kokuho"
        p.gCurrentDir = "/nowhere/"
        p.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 7
        Configuration.ConfigurationManager.AppSettings.Set("PdfPath", "pdf")
        Directory.CreateDirectory("pdf")
        p.Open()
        Return p
    End Function

    Private Function PdfText(ByVal file As String) As String
        Dim psi As New Diagnostics.ProcessStartInfo("pdftotext", """" & file & """ -")
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        psi.StandardOutputEncoding = Text.Encoding.UTF8
        Using pr As Diagnostics.Process = Diagnostics.Process.Start(psi)
            Dim s As String = pr.StandardOutput.ReadToEnd()
            pr.WaitForExit()
            Return s
        End Using
    End Function

    <Fact>
    Public Sub PrintExec_writes_the_selected_rows_as_pdf()
        Dim p As ClsPrint = NewPrint()
        Assert.True(p.PrintExec("別V印刷11", "SELECT 1 AS 番号, '東京都' AS 保険者名 UNION ALL SELECT 2, '大阪府' ORDER BY 1"))
        p.Close()

        Assert.StartsWith("pdf/Pdf007", p.gPdfFile)
        Dim s As String = PdfText(p.gPdfFile)
        Assert.Contains("別V印刷11.rdlc", s)
        Assert.Contains("保険者名=東京都", s)
        Assert.Contains("保険者名=大阪府", s)
        File.Delete(p.gPdfFile)
    End Sub

    <Fact>
    Public Sub PrintExec_writes_no_file_when_no_rows()
        Dim p As ClsPrint = NewPrint()
        Assert.False(p.PrintExec("別V印刷11", "SELECT 1 AS 番号 WHERE false"))
        p.Close()
        Assert.Equal("", p.gPdfFile)
    End Sub

    <Fact>
    Public Sub Pdf_Add_merges_the_files_in_order_and_deletes_them()
        Dim p As ClsPrint = NewPrint()
        p.PrintExec("別V印刷11", "SELECT '一枚目' AS 頁")
        Dim a As String = p.gPdfFile
        Threading.Thread.Sleep(5)
        p.PrintExec("別V印刷12", "SELECT '二枚目' AS 頁")
        Dim b As String = p.gPdfFile

        Assert.True(p.Pdf_Add(New String() {a, b}))
        p.Close()

        Dim s As String = PdfText(p.gPdfFile)
        Assert.Equal(2, s.Split(ChrW(12)).Length - 1)
        Assert.True(s.IndexOf("頁=一枚目") < s.IndexOf("頁=二枚目"))
        Assert.False(File.Exists(a) OrElse File.Exists(b))
        File.Delete(p.gPdfFile)
    End Sub

End Class
