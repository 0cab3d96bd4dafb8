' Stand-in for Microsoft.Reporting.WebForms.ReportViewer (served by no registry; it shows reports
' from a report server, and none is here). Only what the markup sets: ProcessingMode and the inner
' ServerReport element's ReportPath and ReportServerUrl. It renders only which report it would show,
' and where from.
Imports System.ComponentModel
Imports System.Web.UI

Namespace Microsoft.Reporting.WebForms

    Public Enum ProcessingMode
        Local
        Remote
    End Enum

    Public Class ServerReport
        Public Property ReportPath As String = ""
        Public Property ReportServerUrl As Uri
    End Class

    Public Class ReportViewer
        Inherits System.Web.UI.WebControls.WebControl

        Public Property ProcessingMode As ProcessingMode = ProcessingMode.Local

        <PersistenceMode(PersistenceMode.InnerProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
        Public ReadOnly Property ServerReport As New ServerReport

        Protected Overrides Sub RenderContents(ByVal writer As HtmlTextWriter)
            writer.WriteEncodedText("Report " & ServerReport.ReportPath & " (" & ProcessingMode.ToString().ToLowerInvariant() & " processing, report server " & Convert.ToString(ServerReport.ReportServerUrl) & ": not available here)")
        End Sub
    End Class
End Namespace
