Namespace ASP

    ''' <summary>
    ''' The application class that the page's ApplicationInstance names. There is no Global.asax:
    ''' ASP.NET would generate a class of the same name from it.
    ''' </summary>
    Public Class global_asax
        Inherits System.Web.HttpApplication
    End Class

End Namespace
