' Builds the server control tree for a login page with user ID and password boxes, two logon
' buttons and a status label, wrapped in static markup. Shared state is loaded once, in the first
' constructor: the page's markup text and its file dependencies. FrameworkInitialize then points
' the page at that text and calls __BuildControlTree, which appends the head and the form in
' document order. Each __BuildControl function creates one control, stores it in the matching
' base-class field, sets its ID and attributes, and returns it so the caller can add it as a
' child. The ajax manager is set so that a postback from either logon button refreshes only
' StatusLabel.
Imports System.Web.UI

Namespace ASP
Public Class logins_loginadfrominvalidaccount_aspx
    Inherits Global.logins_loginadfrominvalidaccount
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Shared by every instance in the application. It is set only after the resource and
    ''' dependencies are loaded, so later constructors skip that work.
    ''' </summary>
    Private Shared __initialized As Boolean

    ''' <summary>
    ''' Holds the page's static markup text. Each CreateResourceBasedLiteralControl call cuts a
    ''' piece from it by offset and length.
    ''' </summary>
    Private Shared __stringResource As Object

    ''' <summary>
    ''' Wraps the .aspx and code-behind paths. FrameworkInitialize adds them to every instance.
    ''' </summary>
    Private Shared __fileDependencies As Object

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()
        ' "~" paths below, such as the favicon and stylesheet Href values, resolve against the
        ' application root.
        Me.AppRelativeVirtualPath = "~/logins/loginadfrominvalidaccount.aspx"
        If Not __initialized Then
            __stringResource = Me.ReadStringResource()
            ' New String(1) allocates two elements, indexes 0 and 1, one for each path below.
            Dim dependencies As String() = New String(1) {}
            dependencies(0) = "~/logins/loginadfrominvalidaccount.aspx"
            dependencies(1) = "~/logins/loginadfrominvalidaccount.aspx.vb"
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            ' Set last, so an exception in the lines above leaves the flag False and the next
            ' constructor tries the loading again.
            __initialized = True
        End If
    End Sub

    ''' <summary>
    ''' Returning False means handlers named by convention, such as Page_Load, are not wired
    ''' automatically. Handlers in the base class must be attached explicitly.
    ''' </summary>
    Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
        Get
            Return False
        End Get
    End Property

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlIconLink() As HtmlControls.HtmlLink
        Dim ctrl As HtmlControls.HtmlLink = New HtmlControls.HtmlLink()
        ' Attributes set through IAttributeAccessor are rendered as written on the link tag.
        CType(ctrl, IAttributeAccessor).SetAttribute("rel", "shortcut icon")
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "image/x-icon")
        ctrl.Href = "~/images/favicon.ico"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlStyleLink() As HtmlControls.HtmlLink
        Dim ctrl As HtmlControls.HtmlLink = New HtmlControls.HtmlLink()
        ctrl.Href = "~/App_Themes/stylesheet-8000.css"
        CType(ctrl, IAttributeAccessor).SetAttribute("rel", "stylesheet")
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "text/css")
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlTitle() As HtmlControls.HtmlTitle
        ' The title starts empty, and no text is set in this file.
        Dim ctrl As HtmlControls.HtmlTitle = New HtmlControls.HtmlTitle()
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllitHead() As WebControls.Literal
        Dim ctrl As WebControls.Literal = New WebControls.Literal()
        ' The field assignment lets the base class set this literal's text at run time; the
        ' literal renders inside the head.
        Me.litHead = ctrl
        ctrl.ID = "litHead"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlRadCodeBlock1() As Telerik.Web.UI.RadCodeBlock
        Dim ctrl As Telerik.Web.UI.RadCodeBlock = New Telerik.Web.UI.RadCodeBlock()
        Me.RadCodeBlock1 = ctrl
        ctrl.ID = "RadCodeBlock1"
        Dim parser As IParserAccessor = CType(ctrl, IParserAccessor)
        ' The first piece of the shared markup: 559 characters starting at offset 0.
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 559, True))
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlHead1() As HtmlControls.HtmlHead
        Dim ctrl As HtmlControls.HtmlHead = New HtmlControls.HtmlHead("head")
        Me.Head1 = ctrl
        ctrl.ID = "Head1"
        Dim iconLink As HtmlControls.HtmlLink = Me.__BuildControlIconLink()
        Dim styleLink As HtmlControls.HtmlLink
        Dim title As HtmlControls.HtmlTitle
        Dim headLiteral As WebControls.Literal
        Dim codeBlock As Telerik.Web.UI.RadCodeBlock
        ' Children render in the order they are added, so the order of AddParsedSubObject calls
        ' below is the order of the head's output.
        Dim parser As IParserAccessor = CType(ctrl, IParserAccessor)
        parser.AddParsedSubObject(iconLink)
        styleLink = Me.__BuildControlStyleLink()
        parser.AddParsedSubObject(styleLink)
        ' The jQuery script tag is emitted before the second library tag, so browsers load and run
        ' them in that order.
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<script type=""text/javascript"" src=""/App_JScript/jquery-1.9.1.min.js""></script>" & vbCrLf & "<script type=""text/javascript"" src=""/App_JScript/cs_library-8136.min.js""></script>" & vbCrLf & "    "))
        title = Me.__BuildControlTitle()
        parser.AddParsedSubObject(title)
        headLiteral = Me.__BuildControllitHead()
        parser.AddParsedSubObject(headLiteral)
        ' Starts at 559, exactly where the first piece ended (0 + 559). Its 631 characters end at
        ' 1190, where the form's first piece begins.
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(559, 631, True))
        codeBlock = Me.__BuildControlRadCodeBlock1()
        parser.AddParsedSubObject(codeBlock)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlRadScriptManager1() As Telerik.Web.UI.RadScriptManager
        Dim ctrl As Telerik.Web.UI.RadScriptManager = New Telerik.Web.UI.RadScriptManager()
        Me.RadScriptManager1 = ctrl
        ctrl.ID = "RadScriptManager1"
        ' 3600 seconds, so async postbacks may run for up to one hour before timing out.
        ctrl.AsyncPostBackTimeout = 3600
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlLogonButtonStatusLabelUpdate() As Telerik.Web.UI.AjaxUpdatedControl
        Dim ctrl As Telerik.Web.UI.AjaxUpdatedControl = New Telerik.Web.UI.AjaxUpdatedControl()
        ' ControlID is matched by ID string at run time. Renaming StatusLabel means updating this
        ' line and its twin in the LogonButton2 setting.
        ctrl.ControlID = "StatusLabel"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlLogonButtonUpdatedControls(ByVal updatedControls As Telerik.Web.UI.AjaxUpdatedControlsCollection)
        Dim updated As Telerik.Web.UI.AjaxUpdatedControl = Me.__BuildControlLogonButtonStatusLabelUpdate()
        updatedControls.Add(updated)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlLogonButtonAjaxSetting() As Telerik.Web.UI.AjaxSetting
        Dim ctrl As Telerik.Web.UI.AjaxSetting = New Telerik.Web.UI.AjaxSetting()
        ' The control whose postback triggers the partial update listed in UpdatedControls.
        ctrl.AjaxControlID = "LogonButton"
        Me.__BuildControlLogonButtonUpdatedControls(ctrl.UpdatedControls)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlLogonButton2StatusLabelUpdate() As Telerik.Web.UI.AjaxUpdatedControl
        Dim ctrl As Telerik.Web.UI.AjaxUpdatedControl = New Telerik.Web.UI.AjaxUpdatedControl()
        ctrl.ControlID = "StatusLabel"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlLogonButton2UpdatedControls(ByVal updatedControls As Telerik.Web.UI.AjaxUpdatedControlsCollection)
        Dim updated As Telerik.Web.UI.AjaxUpdatedControl = Me.__BuildControlLogonButton2StatusLabelUpdate()
        updatedControls.Add(updated)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlLogonButton2AjaxSetting() As Telerik.Web.UI.AjaxSetting
        Dim ctrl As Telerik.Web.UI.AjaxSetting = New Telerik.Web.UI.AjaxSetting()
        ctrl.AjaxControlID = "LogonButton2"
        Me.__BuildControlLogonButton2UpdatedControls(ctrl.UpdatedControls)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlAjaxSettings(ByVal settings As Telerik.Web.UI.AjaxSettingsCollection)
        Dim logonSetting As Telerik.Web.UI.AjaxSetting = Me.__BuildControlLogonButtonAjaxSetting()
        settings.Add(logonSetting)
        Dim logonSetting2 As Telerik.Web.UI.AjaxSetting = Me.__BuildControlLogonButton2AjaxSetting()
        settings.Add(logonSetting2)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlRadAjaxManager1() As Telerik.Web.UI.RadAjaxManager
        Dim ctrl As Telerik.Web.UI.RadAjaxManager = New Telerik.Web.UI.RadAjaxManager()
        Me.RadAjaxManager1 = ctrl
        ' The skin is applied before the properties below are set, so any value set explicitly
        ' afterward overrides the skin's value.
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "RadAjaxManager1"
        ' Set as a raw attribute string rather than a typed property, unlike the script manager's
        ' timeout, which is set as a property.
        CType(ctrl, IAttributeAccessor).SetAttribute("AsyncPostBackTimeout", "3600")
        Me.__BuildControlAjaxSettings(ctrl.AjaxSettings)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlDialogTitleLabel() As WebControls.Label
        Dim ctrl As WebControls.Label = New WebControls.Label()
        Me.DialogTitleLabel = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "DialogTitleLabel"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlLogo() As HtmlControls.HtmlImage
        Dim ctrl As HtmlControls.HtmlImage = New HtmlControls.HtmlImage()
        Me.Logo = ctrl
        ctrl.ID = "Logo"
        ' A root-relative path with no "~", so it is sent to the browser as written.
        ctrl.Src = "/images/logos/dialog_logo.png"
        ctrl.Alt = ""
        ctrl.Border = 0
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlUserID() As WebControls.TextBox
        Dim ctrl As WebControls.TextBox = New WebControls.TextBox()
        Me.UserID = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "UserID"
        ' Both text boxes are 260 pixels wide.
        ctrl.Width = New WebControls.Unit(260.0R, WebControls.UnitType.Pixel)
        ctrl.TextMode = WebControls.TextBoxMode.SingleLine
        ' When Enter (keyCode 13) is pressed in the box, the script calls clickLogonButton and
        ' returns false, which stops the browser's default form submit.
        CType(ctrl, IAttributeAccessor).SetAttribute("onkeydown", "if (event.keyCode == 13) { clickLogonButton(); return false; }")
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlPassword() As WebControls.TextBox
        Dim ctrl As WebControls.TextBox = New WebControls.TextBox()
        Me.Password = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "Password"
        ctrl.Width = New WebControls.Unit(260.0R, WebControls.UnitType.Pixel)
        ctrl.TextMode = WebControls.TextBoxMode.Password
        ' Autocomplete is turned off twice: through the typed property and again through the raw
        ' attribute set below.
        ctrl.AutoCompleteType = WebControls.AutoCompleteType.Disabled
        CType(ctrl, IAttributeAccessor).SetAttribute("autocomplete", "off")
        CType(ctrl, IAttributeAccessor).SetAttribute("onkeydown", "if (event.keyCode == 13) { clickLogonButton(); return false; }")
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlLogonButton() As WebControls.LinkButton
        Dim ctrl As WebControls.LinkButton = New WebControls.LinkButton()
        Me.LogonButton = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "LogonButton"
        ctrl.CssClass = "stLink2"
        ctrl.Text = "Logon"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlStatusLabel() As WebControls.Label
        Dim ctrl As WebControls.Label = New WebControls.Label()
        Me.StatusLabel = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "StatusLabel"
        ctrl.Visible = True
        ' Text is left empty, and the literal child added below supplies the initial status text
        ' shown before any logon attempt.
        ctrl.Text = ""
        Dim parser As IParserAccessor
        ctrl.Height = New WebControls.Unit(15.0R, WebControls.UnitType.Pixel)
        parser = CType(ctrl, IParserAccessor)
        parser.AddParsedSubObject(New LiteralControl("Status: Awaiting Login"))
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlLogonButton2() As WebControls.LinkButton
        Dim ctrl As WebControls.LinkButton = New WebControls.LinkButton()
        Me.LogonButton2 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "LogonButton2"
        ctrl.Text = "Logon"
        ' The inline style hides the button, but it is still rendered, so its postback target and
        ' its ajax setting stay in place.
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "display: none;")
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlform1() As HtmlControls.HtmlForm
        Dim ctrl As HtmlControls.HtmlForm = New HtmlControls.HtmlForm()
        ' Server controls post back only inside a server form, so every input and button below is
        ' added here.
        Me.form1 = ctrl
        ctrl.ID = "form1"
        Dim scriptManager As Telerik.Web.UI.RadScriptManager
        Dim ajaxManager As Telerik.Web.UI.RadAjaxManager
        Dim titleLabel As WebControls.Label
        Dim logoImage As HtmlControls.HtmlImage
        Dim userIdBox As WebControls.TextBox
        Dim passwordBox As WebControls.TextBox
        Dim logonLink As WebControls.LinkButton
        Dim statusText As WebControls.Label
        Dim logonLink2 As WebControls.LinkButton
        Dim parser As IParserAccessor = CType(ctrl, IParserAccessor)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf))
        ' Added first in the form, ahead of the ajax manager and the other controls that rely on
        ' its script support.
        scriptManager = Me.__BuildControlRadScriptManager1()
        parser.AddParsedSubObject(scriptManager)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
        ajaxManager = Me.__BuildControlRadAjaxManager1()
        parser.AddParsedSubObject(ajaxManager)
        ' The offsets chain from piece to piece: 559 + 631 = 1190, 1190 + 518 = 1708, 1708 + 472 =
        ' 2180, 2180 + 1028 = 3208, and 3208 + 266 = 3474. Changing one length shifts every later
        ' offset.
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(1190, 518, True))
        titleLabel = Me.__BuildControlDialogTitleLabel()
        parser.AddParsedSubObject(titleLabel)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(1708, 472, True))
        logoImage = Me.__BuildControlLogo()
        parser.AddParsedSubObject(logoImage)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(2180, 1028, True))
        userIdBox = Me.__BuildControlUserID()
        parser.AddParsedSubObject(userIdBox)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(3208, 266, True))
        passwordBox = Me.__BuildControlPassword()
        parser.AddParsedSubObject(passwordBox)
        parser.AddParsedSubObject(New LiteralControl("&nbsp;" & vbCrLf & "                                                "))
        logonLink = Me.__BuildControlLogonButton()
        parser.AddParsedSubObject(logonLink)
        ' The last resource piece ends at 3474 + 461 = 3935. The inline literals around it are not
        ' part of the resource.
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(3474, 461, True))
        statusText = Me.__BuildControlStatusLabel()
        parser.AddParsedSubObject(statusText)
        ' Closes the tables and divs that were opened inside the resource pieces. Edits to either
        ' part must keep the tags balanced.
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    <br />" & vbCrLf & "                                </td>" & vbCrLf & "                            </tr>" & vbCrLf & "                        </table>" & vbCrLf & "                    </div>" & vbCrLf & "                </td>" & vbCrLf & "            </tr>" & vbCrLf & "        </table>" & vbCrLf & "        "))
        logonLink2 = Me.__BuildControlLogonButton2()
        parser.AddParsedSubObject(logonLink2)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    </div>" & vbCrLf & vbCrLf))
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal page As logins_loginadfrominvalidaccount_aspx)
        ' View state is encrypted on every request, whether or not any control asks for it.
        page.ViewStateEncryptionMode = System.Web.UI.ViewStateEncryptionMode.Always
        ' The culture is set before any control is built, so the controls created below see it.
        Me.InitializeCulture()
        Dim head As HtmlControls.HtmlHead
        Dim form As HtmlControls.HtmlForm
        Dim parser As IParserAccessor = CType(page, IParserAccessor)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf))
        head = Me.__BuildControlHead1()
        parser.AddParsedSubObject(head)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body class=""BaseColor"">" & vbCrLf))
        form = Me.__BuildControlform1()
        parser.AddParsedSubObject(form)
        ' Closes body and html after the form, which completes the markup opened at the start of
        ' this method.
        parser.AddParsedSubObject(New LiteralControl("            " & vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        ' Must come before __BuildControlTree, because every CreateResourceBasedLiteralControl
        ' call reads from this pointer, starting at offset 0.
        Me.SetStringResourcePointer(__stringResource, 0)
        Me.__BuildControlTree(Me)
        ' Registers the .aspx and code-behind paths as dependencies of this page.
        Me.AddWrappedFileDependencies(__fileDependencies)
        ' Request validation is off for this page (web.config: requestValidationMode 2.0 with pages
        ' validateRequest off), so posted values containing markup characters do not raise a
        ' validation exception.
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        Return 1648695560
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        ' The base page runs the whole request lifecycle, and nothing is added here.
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
