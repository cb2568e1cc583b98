' Renders query results to PDF files and merges several PDFs into one, publishing each result as a
' disk path in gPdfFile and a web address in gPdfFileUrl. Open reads the PdfPath and PdfUrl app
' settings and calls db.Connect with gdsn. PrintExec and Pdf_Add build their output locations from
' those settings, so Open must run before either, and Close ends the session. PrintExec fills an
' RDLC report from a SQL query, and Pdf_Add copies the pages of the given files into one new file.
Imports System.Configuration
Imports System.Drawing.Imaging
Imports System.IO
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports Microsoft.Reporting.WebForms
Imports System.Data
Namespace KLTAN13
Partial Public Class ClsPrint
    Inherits System.Web.UI.Page

    Public gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Public gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    Public gﾈﾝｹﾞﾂ As Date
    Public gﾈﾝﾄﾞ As Date
    Public gdiv As Integer
    Public gikbn1 As Integer
    Public gikbn2 As Integer
    Public gikbn3 As Integer
    Public gskbn1 As String
    Public gskbn2 As String
    Public gskbn3 As String
    Public gPdfFile As String
    Public gPdfFileUrl As String
    Public gCurrentDir As String
    Public gdsn As String
    Public g年月1 As Date
    Public g年月2 As Date
    Public g種別 As String

    Private gchkkey As String
    Private cm As New ClsCommon2
    Private db As New OdbcDbIf2
    Private ConFlg As Boolean = False
    Private PdfPath As String
    Private PdfUrl As String

    Public Function Open() As Boolean

        Open = False
        cm.gDsn = gdsn

        Try

            PdfPath = ConfigurationManager.AppSettings("PdfPath")
            PdfUrl = ConfigurationManager.AppSettings("PdfUrl")

            db.Connect(gdsn)
            ConFlg = True

            Open = True

        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner exception.
            Throw New Exception("Open " & ex.Message, ex)
        End Try

    End Function

    Public Function Close() As Boolean

        Close = False

        Try

            db.Disconnect()

            ConFlg = False
            Close = True

        Catch ex As Exception
            Throw New Exception("Close " & ex.Message, ex)
        End Try

    End Function

    Public Function Pdf_Add(ByVal pPdf() As String) As Boolean

        Pdf_Add = False
        Dim pDocument As Document = Nothing
        Dim pCopy As PdfCopy = Nothing
        ' The number is padded to three digits, so a value of 7 gives a name starting Pdfg007,
        ' followed by the time stamp and .pdf.
        Dim PdfFile As String = "Pdfg" & Me.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & Date.Now.ToString("yyyyMMddhhmmssfff") & ".pdf"


        Try

            For i As Integer = 0 To pPdf.Count - 1

                ' The document and copier are created only for the first input, so all pages go
                ' into one file. An empty array skips the loop entirely.
                If i = 0 Then

                    gPdfFile = ""
                    gPdfFileUrl = ""

                    pDocument = New Document
                    pCopy = New PdfCopy(pDocument, New IO.FileStream(PdfPath & "/" & PdfFile, IO.FileMode.Create))

                    pDocument.Open()

                    pDocument.AddKeywords("Keywords")
                    pDocument.AddAuthor("Author")
                    pDocument.AddTitle("Title")
                    pDocument.AddCreator("Creator")
                    pDocument.AddSubject("Subject")
                    pDocument.AddProducer()

                End If

                Dim reader As New PdfReader(pPdf(i))
                Try

                    For ii As Integer = 1 To reader.NumberOfPages
                        Dim page As PdfImportedPage = pCopy.GetImportedPage(reader, ii)
                        pCopy.AddPage(page)
                    Next

                    ' Form fields are carried over only when the source has them.
                    If Not IsNothing(reader.AcroForm) Then
                        pCopy.CopyAcroForm(reader)
                    End If

                Finally
                    reader.Close()
                    reader = Nothing
                End Try

                'ﾌｧｲﾙｷｬｯｼｭ 削除
                IO.File.Delete(pPdf(i))
            Next

            ' pCopy is still Nothing only when the array was empty, so the method returns False
            ' without making a file.
            If IsNothing(pCopy) Then
                gPdfFile = ""
                gPdfFileUrl = ""
                Return Pdf_Add
            End If

            gPdfFile = PdfPath & "/" & PdfFile
            gPdfFileUrl = PdfUrl & "/" & PdfFile

            Pdf_Add = True

        Catch ex As Exception
            Throw New Exception("Pdf_Add " & ex.Message, ex)
        Finally
            ' These close the output even when an error occurs, which completes and releases the
            ' merged file.
            If Not IsNothing(pCopy) Then
                pCopy.Close()
            End If
            If Not IsNothing(pDocument) Then
                pDocument.Close()
            End If
        End Try

    End Function

    Public Function PrintExec(ByVal pFormat As String, ByVal pSql As String) As Boolean
        PrintExec = False

        Dim ds As New DataSet("DataSet1")
        Dim rptDataSource As New ReportDataSource

        ' These are cleared first so that an empty or failed run leaves no path from an earlier
        ' call.
        gPdfFile = ""
        gPdfFileUrl = ""

        Try
            ds = db.ExecuteSql3(pSql, -1)
            ' When no rows are returned, the method returns False and writes no file.
            If ds.Tables(0).Rows.Count = 0 Then
                ds.Dispose()
                Return PrintExec
            End If

            Dim localReport As New LocalReport()

            ' gCurrentDir is joined without a separator, so it must end with one.
            localReport.ReportPath = gCurrentDir & pFormat & ".rdlc"

            ' This name must match the data set name used inside the RDLC file.
            rptDataSource.Name = "DataSet1"
            rptDataSource.Value = ds.Tables(0)
            localReport.DataSources.Add(rptDataSource)
            localReport.Refresh()

            Dim newbytes As Byte() = localReport.Render("PDF")
            ' The "Pdf" prefix keeps these files apart from the merged "Pdfg" files.
            Dim PdfFile As String = "Pdf" & Me.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & Date.Now.ToString("yyyyMMddhhmmssfff") & ".pdf"
            Using newStream As New FileStream(PdfPath & "/" & PdfFile, FileMode.Create)
                newStream.Write(newbytes, 0, newbytes.Length)
            End Using

            gPdfFile = PdfPath & "/" & PdfFile
            gPdfFileUrl = PdfUrl & "/" & PdfFile

            PrintExec = True

        Catch ex As Exception
            Throw New Exception("PrintExec", ex)
        Finally
            rptDataSource = Nothing
            ds.Dispose()
        End Try

    End Function

End Class
End Namespace
