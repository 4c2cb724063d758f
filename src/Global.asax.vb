Namespace ASP
    '=================================================================
    ' Class       : global_asax
    ' Description : The application class of the site
    '-----------------------------------------------------------------
    Public Class global_asax
        Inherits System.Web.HttpApplication
    End Class
End Namespace
