Partial Class New_readings
    Inherits System.Web.UI.Page

End Class
