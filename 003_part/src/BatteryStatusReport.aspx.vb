Imports System.Data.SqlClient

Partial Class BatteryStatusReport
    Inherits System.Web.UI.Page

End Class
