Option Strict Off
Option Explicit On

Namespace __ASP
''' <summary>
''' Creates the page object without any constructor arguments.
''' </summary>
Friend Class FastObjectFactory_app_web_loginadfrominvalidaccount_aspx_a7963fb3

    Private Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Each call returns a new page, so no instance is shared between requests.
    ''' </summary>
    Public Shared Function [Create_ASP_logins_loginadfrominvalidaccount_aspx]() As Object
        Return New ASP.logins_loginadfrominvalidaccount_aspx()
    End Function
End Class
End Namespace
