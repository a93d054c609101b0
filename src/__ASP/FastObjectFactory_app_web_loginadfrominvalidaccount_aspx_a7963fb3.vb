' Acts as the handler factory for the login page. GetHandler creates a new page through the shared
' Create method on each call, and ReleaseHandler does nothing, so no page object is pooled or
' reused.
Option Strict Off
Option Explicit On

Namespace __ASP
Friend Class FastObjectFactory_app_web_loginadfrominvalidaccount_aspx_a7963fb3
    Implements System.Web.IHttpHandlerFactory

    Private Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Shared, so it can create a page without an instance of this class.
    ''' </summary>
    Public Shared Function [Create_ASP_logins_loginadfrominvalidaccount_aspx]() As Object
        Return New ASP.logins_loginadfrominvalidaccount_aspx()
    End Function

    ''' <summary>
    ''' The host asks web.config's handler for the page's path, so each request's page comes from here.
    ''' </summary>
    Public Function GetHandler(ByVal context As System.Web.HttpContext, ByVal requestType As String, ByVal url As String, ByVal pathTranslated As String) As System.Web.IHttpHandler Implements System.Web.IHttpHandlerFactory.GetHandler
        Return [Create_ASP_logins_loginadfrominvalidaccount_aspx]()
    End Function

    ''' <summary>
    ''' Empty because each page object is used for one request and then dropped.
    ''' </summary>
    Public Sub ReleaseHandler(ByVal handler As System.Web.IHttpHandler) Implements System.Web.IHttpHandlerFactory.ReleaseHandler
    End Sub
End Class
End Namespace
