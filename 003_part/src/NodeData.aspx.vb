' Loads rows into a SqlDataSource-bound grid, filtered by a time range and a node ID range, and
' lets the user download the grid as an Excel-typed file. On first load the text boxes default to
' the last two hours and node 1, and those values are copied into the data source's select
' parameters. Button1 rebinds the grid. The export rebinds it without paging and writes the
' rendered HTML as the whole response.
Imports System.Web.UI

Partial Public Class NodeData1
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            StartDT_TextBox.Text = System.DateTime.Now.AddHours(-2)
            EndDT_TextBox.Text = System.DateTime.Now
            StartNodeID_TextBox.Text = 1
            EndNodeID_TextBox.Text = 1
            ' These defaults feed the select parameters, so the first bind uses the two-hour,
            ' node-1 window.
            SqlDataSource1.SelectParameters("StartDT").DefaultValue = StartDT_TextBox.Text
            SqlDataSource1.SelectParameters("EndDT").DefaultValue = EndDT_TextBox.Text
            SqlDataSource1.SelectParameters("StartNodeID").DefaultValue = StartNodeID_TextBox.Text
            SqlDataSource1.SelectParameters("EndNodeID").DefaultValue = EndNodeID_TextBox.Text
        End If
    End Sub

    Protected Sub Export_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Export_Button.Click
        ' Paging is turned off so that every matching row is rendered into the export, not just
        ' the current page.
        GridView1.AllowPaging = False
        GridView1.DataBind()
        Response.Clear()
        Response.AddHeader("content-disposition", "attachment;filename=FileName.xls")
        Response.Charset = ""
        Response.ContentType = "application/vnd.xls"
        Dim stringWrite As New System.IO.StringWriter()
        Dim htmlWrite As New HtmlTextWriter(stringWrite)
        GridView1.RenderControl(htmlWrite)
        Response.Write(stringWrite.ToString())
        ' Response.End ends the request here, so the rendered grid is the entire body sent to the
        ' browser.
        Response.End()

        GridView1.AllowPaging = True
    End Sub


    Public Overrides Sub VerifyRenderingInServerForm(ByVal control As Control)
        ' Allows the grid to be rendered on its own for the export
    End Sub

    ''' <summary>
    ''' Rebinding runs the data source query again with its current parameter values.
    ''' </summary>
    Protected Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        GridView1.DataBind()
    End Sub
End Class
