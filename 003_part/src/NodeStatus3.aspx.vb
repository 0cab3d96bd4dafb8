' Colors status grid rows as they are created: pink for rows reporting errors that have a battery
' status, gray for rows with no battery status.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class NodeStatus3
    Inherits System.Web.UI.Page

    Protected Sub GridView1_RowCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles GridView1.RowCreated
        If e.Row.RowType = DataControlRowType.DataRow Then
            Dim strStatus As String

            ' Rows whose Errors value is Nothing keep their default color.
            If DataBinder.Eval(e.Row.DataItem, "Errors") Is Nothing Then
                Exit Sub
            Else
                strStatus = DataBinder.Eval(e.Row.DataItem, "Errors").ToString()
            End If

            ' For example, Errors "0x04" with BatteryStatus "OK" turns pink, while "0x00" leaves
            ' the row uncolored.
            If Not (strStatus = "0x00") And Not (DataBinder.Eval(e.Row.DataItem, "BatteryStatus").ToString() = "") Then
                e.Row.BackColor = Drawing.Color.LightPink
            End If

            ' An empty BatteryStatus gives gray whatever Errors holds.
            If DataBinder.Eval(e.Row.DataItem, "BatteryStatus").ToString() = "" Then
                e.Row.BackColor = Drawing.Color.LightGray
            End If
        End If
    End Sub
End Class
