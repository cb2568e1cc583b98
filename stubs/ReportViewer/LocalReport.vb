' Stands in for Microsoft.Reporting.WebForms.LocalReport, ReportDataSource and Warning, which
' cannot be had here. Render reads no .rdlc layout: it writes a plain PDF that names the report
' (the file name of ReportPath) and lists every row of each data table it was handed, column by
' column, in a Japanese font (fonts-japanese-gothic.ttf from Debian's fonts-ipafont-gothic).
Imports System.IO
Imports System.Collections.ObjectModel
Imports iTextSharp.text
Imports iTextSharp.text.pdf

Namespace Microsoft.Reporting.WebForms
    Public Class LocalReport

        Private Const FontFile As String = "/usr/share/fonts/truetype/fonts-japanese-gothic.ttf"

        Public Property ReportPath As String

        Public ReadOnly Property DataSources As New Collection(Of ReportDataSource)

        Public Sub Refresh()
        End Sub

        Public Function Render(ByVal format As String) As Byte()
            Return Render(format, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        End Function

        Public Function Render(ByVal format As String, ByVal deviceInfo As String, ByRef mimeType As String, ByRef encoding As String,
                               ByRef fileNameExtension As String, ByRef streams As String(), ByRef warnings As Warning()) As Byte()
            mimeType = "application/pdf"
            encoding = Nothing
            fileNameExtension = "pdf"
            streams = New String() {}
            warnings = New Warning() {}

            Dim ms As New MemoryStream
            Dim doc As New Document(PageSize.A4.Rotate(), 28, 28, 28, 28)
            PdfWriter.GetInstance(doc, ms)
            doc.Open()
            Dim bf As BaseFont = BaseFont.CreateFont(FontFile, BaseFont.IDENTITY_H, BaseFont.EMBEDDED)
            Dim body As New Font(bf, 8)
            doc.Add(New Paragraph(Path.GetFileName(("" & ReportPath).Replace("\"c, "/"c)), New Font(bf, 12)))

            For Each rds As ReportDataSource In DataSources
                Dim tbl As DataTable = CType(rds.Value, DataTable)
                doc.Add(New Paragraph(rds.Name & "  " & tbl.Rows.Count & "行", body))
                For i As Integer = 0 To tbl.Rows.Count - 1
                    Dim line As New Text.StringBuilder((i + 1) & ":")
                    For Each col As DataColumn In tbl.Columns
                        line.Append("  " & col.ColumnName & "=" & Convert.ToString(tbl.Rows(i)(col)))
                    Next
                    doc.Add(New Paragraph(line.ToString(), body))
                Next
            Next

            doc.Close()
            Return ms.ToArray()
        End Function
    End Class

    Public Class ReportDataSource
        Public Property Name As String
        Public Property Value As Object
    End Class

    ''' <summary>A message of a render; this stand-in never gives one.</summary>
    Public Class Warning
    End Class
End Namespace
