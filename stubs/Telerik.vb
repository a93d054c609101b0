' Stand-in for Telerik.Web.UI, a commercial control library that no registry serves.
' Only the members the page calls: the Ajax manager keeps its settings and renders nothing,
' so the Logon postbacks are full postbacks.
Imports System.Collections.ObjectModel
Imports System.Web.UI

Namespace Telerik.Web.UI

    ''' <summary>The framework's own ScriptManager.</summary>
    Public Class RadScriptManager
        Inherits ScriptManager
    End Class

    ''' <summary>Renders the children parsed into it.</summary>
    Public Class RadCodeBlock
        Inherits Control
    End Class

    Public Class RadAjaxManager
        Inherits WebControls.WebControl

        Public ReadOnly Property AjaxSettings As New AjaxSettingsCollection()

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
        End Sub
    End Class

    Public Class AjaxSettingsCollection
        Inherits Collection(Of AjaxSetting)
    End Class

    Public Class AjaxSetting
        Public Property AjaxControlID As String
        Public ReadOnly Property UpdatedControls As New AjaxUpdatedControlsCollection()
    End Class

    Public Class AjaxUpdatedControlsCollection
        Inherits Collection(Of AjaxUpdatedControl)
    End Class

    Public Class AjaxUpdatedControl
        Public Property ControlID As String
    End Class

End Namespace
