' Shades grid rows light gray when their TimeStamp value is an empty string, and logs entry into
' the page's Load and LoadComplete events through a CGlobal instance kept by each page object.
Imports CGlobal
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class NodeStatus_ST
    Inherits System.Web.UI.Page

    Dim globalObject As New CGlobal

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        globalObject.Log("Enter Page_Load()", "WGRWebApp", "NodeStatus.aspx.vb")
    End Sub

    Protected Sub GridView1_RowCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles GridView1.RowCreated
        If e.Row.RowType = DataControlRowType.DataRow Then
            ' A TimeStamp of Nothing is skipped and leaves the row uncolored; only a non-null
            ' value whose text is empty grays it.
            If DataBinder.Eval(e.Row.DataItem, "TimeStamp") IsNot Nothing Then
                If DataBinder.Eval(e.Row.DataItem, "TimeStamp").ToString = "" Then
                    e.Row.BackColor = Drawing.Color.LightGray
                End If
            End If
        End If
    End Sub

    Protected Sub Page_LoadComplete(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LoadComplete
        globalObject.Log("Enter Page_LoadComplete()", "WGRWebApp", "NodeStatus.aspx.vb")
    End Sub
End Class
