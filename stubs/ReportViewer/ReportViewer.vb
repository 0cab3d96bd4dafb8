' Stand-in for Microsoft.Reporting.WebForms.ReportViewer (served by no registry; it shows reports
' from a report server, and none is here). It renders only which report it would show, and where from.
Imports System.Web.UI

Namespace Microsoft.Reporting.WebForms

    Public Class ReportViewer
        Inherits System.Web.UI.WebControls.WebControl

        Public Property ReportPath As String = ""
        Public Property ReportServerUrl As String = ""

        Protected Overrides Sub RenderContents(ByVal writer As HtmlTextWriter)
            writer.WriteEncodedText("Report " & ReportPath & " (report server " & ReportServerUrl & ": not available here)")
        End Sub
    End Class
End Namespace
