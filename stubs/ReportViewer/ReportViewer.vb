' Stands in for Microsoft.Reporting.WebForms.ReportViewer (the ReportViewer web control), which
' cannot be had here. The pages only use it to reach its LocalReport and render that to PDF, so
' it shows nothing itself.
Imports System.Web.UI.WebControls

Namespace Microsoft.Reporting.WebForms
    Public Class ReportViewer
        Inherits WebControl

        Private m_LocalReport As New LocalReport

        Public ReadOnly Property LocalReport As LocalReport
            Get
                Return m_LocalReport
            End Get
        End Property

        ''' <summary>Drops the report path and data sources of an earlier report.</summary>
        Public Sub Reset()
            m_LocalReport = New LocalReport
        End Sub
    End Class
End Namespace
