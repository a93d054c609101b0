Imports Passwordstate

Namespace ASP
''' <summary>
''' The application class, registered with the host as the precompiled site's /global.asax.
''' </summary>
Public Class global_asax
    Inherits System.Web.HttpApplication

    ''' <summary>
    ''' A new session starts with the system settings loaded (Page_Load needs BuildNo) and no
    ''' failed sign-ins.
    ''' </summary>
    Protected Sub Session_Start(ByVal sender As Object, ByVal e As EventArgs)
        SystemSetting.QuerySystemSettings()
        Session("LoginFailureCount") = 0
    End Sub
End Class
End Namespace
