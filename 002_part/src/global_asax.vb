Namespace ASP
    ''' <summary>
    ''' The application class the pages' designer files name. The site has no Global.asax, so this
    ''' plain HttpApplication is the one ASP.NET runs.
    ''' </summary>
    Public Class global_asax
        Inherits System.Web.HttpApplication
    End Class
End Namespace
