Partial Class Diagnostic
    Inherits System.Web.UI.Page

End Class
