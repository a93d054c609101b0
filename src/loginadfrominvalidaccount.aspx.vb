Imports System.Configuration
Imports System.Data.OleDb
Imports System.DirectoryServices
Imports System.Web
Imports System.Web.UI
Imports Passwordstate

Partial Public Class logins_loginadfrominvalidaccount
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Setup runs only on the first request; postbacks from the logon buttons skip it, so the
    ''' redirects and lockout check here never interrupt a submit.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Not Page.IsPostBack Then
            ' Session.Timeout is in minutes, so 1440 keeps the session alive for 24 hours.
            Session.Timeout = 1440
            litHead.Text = Environment.NewLine & Common.ReturnCSSStyling()
            Call SystemSetting.CheckMaintenanceModeStatus(False)

            ' The session value is an Object, and under late-bound comparison a missing key
            ' (Nothing) equals "", so a brand-new session is also sent to the site root.
            If Session("BuildNo") = "" Then
                Response.Redirect("/")
            End If

            ' Lockout applies once the failure count reaches the configured attempt limit.
            If Session("LoginFailureCount") >= Session("BruteForceAttempts") Then
                ' Passing True ends the response, so nothing below runs for a locked-out session.
                HttpContext.Current.Response.Redirect("/error/bruteforcelockout.aspx", True)
            End If

            ' Both titles come from session and are HTML-encoded before they reach the markup.
            Page.Title = HttpUtility.HtmlEncode(Session("PageTitle"))
            DialogTitleLabel.Text = HttpUtility.HtmlEncode(Session("DialogTitle"))

            ' The logo's src is only replaced when a file name is configured; otherwise the image
            ' keeps whatever the page markup sets.
            If Session("DialogLogoFileName").ToString() <> "" Then
                Logo.Attributes("src") = "/images/logos/" & Session("DialogLogoFileName").ToString()
            End If

            UserID.Focus()
        End If
    End Sub

    ''' <summary>
    ''' The first button does not authenticate. It only registers a startup call to
    ''' clickLogonButton2 that runs when the response loads, and authentication happens in
    ''' LogonButton2_Click.
    ''' </summary>
    Protected Sub LogonButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LogonButton.Click
        ScriptManager.RegisterStartupScript(Me, Me.GetType(), "ClickLogonButton2", "clickLogonButton2();", True)
    End Sub

    Protected Sub LogonButton2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LogonButton2.Click
        AuthenticateAD()
    End Sub


    ''' <summary>
    ''' Resolves the LDAP path for the typed domain, verifies the credentials by binding and
    ''' searching, then either hands off to the option routing or shows a failure. A domain that
    ''' cannot be resolved takes a separate branch that sends no failed-login alert and skips the
    ''' lockout recheck.
    ''' </summary>
    Sub AuthenticateAD()

        Dim strADDomain As String = "", strADDomainNetBIOS As String = ""
        Dim strLDAPPath As String = ""
        Dim objDE As DirectoryEntry, objNativeObject As Object, objSearcher As DirectorySearcher = Nothing, objSearchResult As SearchResult
        Dim strName As String
        Dim strNameNoDomain As String
        Dim blnAuthenticated As Boolean
        Dim strErrorMessage As String = ""

        strLDAPPath = ""
        blnAuthenticated = False


        '// extract the text before the backslash in the username, as it's used to query the Domains table -will be array value of 0
        strADDomainNetBIOS = ""
        ' The name is lowercased before splitting, so "CORP\JSmith" gives pieces "corp" and
        ' "jsmith". Any segment after a second backslash is ignored, and with no backslash the
        ' NetBIOS name stays "" and the query looks for a row with an empty NetBIOS value.
        strName = LCase(UserID.Text)
        Dim pieces As String() = strName.Split(New [Char]() {"\"c})
        If pieces.Length > 1 Then
            strNameNoDomain = pieces(1)
            strADDomainNetBIOS = pieces(0)
        Else
            strNameNoDomain = strName
        End If

        strADDomain = ""

        Dim cn As OleDbConnection
        Dim cmd As OleDbCommand = Nothing
        Dim objDomainDataReader As OleDbDataReader = Nothing
        Dim strSQL As String

        ' Each call opens its own connection, and it is disposed once the reader finishes or fails.
        cn = New OleDbConnection("Provider=SQLNCLI11;" & ConfigurationManager.ConnectionStrings("PasswordstateConnectionString").ConnectionString)
        Try
            cn.Open()


            ' When several rows match, the loop below overwrites strADDomain on every row, so the
            ' row sorted last by DefaultDomain supplies the LDAP path.
            strSQL = "SELECT * FROM [ADDomains] WHERE (ADDomainNetBIOS = ?) ORDER BY DefaultDomain ASC"
            cmd = New OleDbCommand(strSQL, cn)
            ' OleDb binds the ? placeholders by position, so the parameter name is ignored and the
            ' order in which parameters are added must match the SQL.
            cmd.Parameters.AddWithValue("@ADDomainNetBIOS", strADDomainNetBIOS)

            objDomainDataReader = cmd.ExecuteReader()
            If objDomainDataReader.HasRows Then
                While objDomainDataReader.Read()
                    strADDomain = objDomainDataReader.Item("ADDomainLDAP")
                End While
            End If
        Finally
            If objDomainDataReader IsNot Nothing Then objDomainDataReader.Dispose()
            If cmd IsNot Nothing Then cmd.Dispose()
            cn.Dispose()
        End Try


        '// Bind to Active Directory to authenticate the user
        strLDAPPath = "LDAP://" & strADDomain

        ' An empty strADDomain means no ADDomains row matched the prefix, so the directory is
        ' never contacted.
        If strADDomain <> "" Then

            ' The bind uses the full typed name, including any domain prefix, while the search
            ' filter below uses the name without the prefix.
            objDE = New DirectoryEntry(strLDAPPath, strName, Password.Text, AuthenticationTypes.Secure)

            Try
                ' Reading NativeObject forces the bind. Bad credentials or an unreachable server
                ' throw here and land in the Catch block.
                objNativeObject = objDE.NativeObject
                objSearcher = New DirectorySearcher(objDE)
                ' The account name is escaped before it goes into the filter, so "a*b" becomes
                ' "a\2ab" and cannot act as a wildcard.
                objSearcher.Filter = "(SAMAccountName=" & EscapeLdapFilterValue(strNameNoDomain) & ")"
                objSearcher.PropertiesToLoad.Add("cn")
                ' FindOne returns Nothing when no entry matches, which counts as a failed login
                ' even though the bind succeeded.
                objSearchResult = objSearcher.FindOne()

                If objSearchResult Is Nothing Then
                    blnAuthenticated = False
                Else
                    blnAuthenticated = True
                End If

            Catch e As Exception

                ' Any exception from the bind or the search is reported with the same
                ' user-name-or-password message.
                Session("Authenticated") = ""
                Session("HomePage_Records") = Nothing

                blnAuthenticated = False
                strErrorMessage = "Login failed - please check user name or password"

            Finally
                ' The searcher is disposed only if it was created, because the bind can throw
                ' before the New DirectorySearcher line runs.
                If objSearcher IsNot Nothing Then objSearcher.Dispose()
                objDE.Dispose()

            End Try

            If blnAuthenticated = True Then

                ' Stores the lowercased typed name, domain prefix included, which the PIN query
                ' and the AD detail lookup later read back from session.
                Session("UserID") = LCase(UserID.Text)

                ' System settings are reloaded before the option routing, which reads
                ' authentication options through the Authenticate helpers.
                Call SystemSetting.QuerySystemSettings()
                Call QueryActualAuthenticationOptionForUser()

            Else

                Session("Authenticated") = ""
                Session("HomePage_Records") = Nothing

                ' The alert receives the lowercased full name together with a label for the login
                ' method.
                Authenticate.SendFailedLoginAttemptAlert(strName, "Active Directory")

                ' The lockout limit is checked again after the alert, using the same comparison as
                ' Page_Load, before the failure message is shown.
                If Session("LoginFailureCount") >= Session("BruteForceAttempts") Then
                    HttpContext.Current.Response.Redirect("/error/bruteforcelockout.aspx", True)
                End If

                StatusLabel.ForeColor = Drawing.Color.Red
                StatusLabel.Text = HttpUtility.HtmlEncode(strErrorMessage)

            End If

        Else

            Session("Authenticated") = ""
            Session("HomePage_Records") = Nothing

            blnAuthenticated = False
            ' This message is shown on the page, and the session is cleared as on a failed bind.
            strErrorMessage = "Login failed - error querying Active Directory"
            StatusLabel.Text = HttpUtility.HtmlEncode(strErrorMessage)


        End If


    End Sub


    ''' <summary>
    ''' Backslash is replaced first, so the backslashes added by the later replacements are not
    ''' escaped again. For example "a(b)" becomes "a\28b\29" and "a\b" becomes "a\5cb".
    ''' </summary>
    Private Shared Function EscapeLdapFilterValue(ByVal value As String) As String
        Return value.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29").Replace(vbNullChar, "\00")
    End Function


    ''' <summary>
    ''' Routes an authenticated user by option code. If the client IP fails the check, the denied-IP
    ''' option picks a redirect first. Otherwise, or when that redirect does not fire, the user's
    ''' own option either completes sign-in (codes 0 and 1) or redirects to the page for codes 2 to
    ''' 16.
    ''' </summary>
    Sub QueryActualAuthenticationOptionForUser()

        Dim strAuthenticateUsingOption As String
        Dim strDeniedIPOption As Object
        ' Option codes are handled as strings "0" to "16"; any other value matches no case in
        ' either Select and causes no redirect.
        strAuthenticateUsingOption = Authenticate.QueryAuthenticationOptions()

        ' The denied-IP option stays an Object and is compared with string literals through late
        ' binding.
        strDeniedIPOption = HttpContext.Current.Session("DeniedIPAuthOption")
        HttpContext.Current.Session("AuthenticateUsingOption") = strAuthenticateUsingOption

        '// PadPIN
        If strAuthenticateUsingOption = "4" Or strAuthenticateUsingOption = "7" Or strDeniedIPOption = "4" Or strDeniedIPOption = "7" Then

            ' Codes 4 and 7 are the ones that lead to the scramble pages below, so the PIN is
            ' loaded whenever either the normal or the denied-IP option could send the user there.
            Dim cn As OleDbConnection
            Dim cmd As OleDbCommand = Nothing
            Dim objUserAuthDetails As OleDbDataReader = Nothing
            Dim strSQL As String

            strSQL = ""

            cn = New OleDbConnection("Provider=SQLNCLI11;" & ConfigurationManager.ConnectionStrings("PasswordstateConnectionString").ConnectionString)
            Try
                cn.Open()

                '// Get the decrypted PadPin for the user - SHOULD BE IN ENCRYPTED FORMAT
                strSQL = "SELECT ScramblePadPin FROM [UserAccounts] WHERE (UserID = ?)"
                cmd = New OleDbCommand(strSQL, cn)
                ' Session("UserID") was set in AuthenticateAD from the lowercased typed name, so
                ' this lookup uses that form.
                cmd.Parameters.AddWithValue("@UserID", HttpContext.Current.Session("UserID"))
                objUserAuthDetails = cmd.ExecuteReader()

                If objUserAuthDetails.HasRows Then
                    While objUserAuthDetails.Read()
                        ' The stored value goes through CheckNullByte, then AES_Decrypt, then
                        ' ExtractPasswordValue, and the result is kept in session for later pages.
                        ' With several rows, the last one read wins.
                        HttpContext.Current.Session("ScramblePadPin") = Passwordstate.Password.ExtractPasswordValue("UserAccounts", "UserID", HttpContext.Current.Session("UserID"), "ScramblePadPin", Crypto.AES_Decrypt(Common.CheckNullByte(objUserAuthDetails.Item("ScramblePadPin"))))
                    End While
                End If

            Finally
                If objUserAuthDetails IsNot Nothing Then objUserAuthDetails.Dispose()
                If cmd IsNot Nothing Then cmd.Dispose()
                cn.Dispose()
            End Try

        End If


        '// We need to see if the user's IP Address is Valid here

        If Common.IsIpAddressValid(Common.GetIPAddress()) = False Then

            ' The session option is overwritten with the denied-IP option for later pages, but the
            ' local strAuthenticateUsingOption is unchanged, so the second Select still routes on
            ' the original option.
            HttpContext.Current.Session("AuthenticateUsingOption") = strDeniedIPOption
            HttpContext.Current.Session("IPAddressValid") = "False"

            '// Response.Redirect to the appropriate page if denied by IP Address
            Select Case strDeniedIPOption

                Case Is = "0"
                    ' Code 0 blocks the request outright, whatever the Authenticated value.
                    HttpContext.Current.Response.Redirect("/error/blockedipaddress.aspx", True)

                Case Is = "1"
                    If HttpContext.Current.Session("Authenticated") = "" Then
                        ' Codes 1 to 16 redirect only while Authenticated is "", and each forwards
                        ' the current query string to the target page.
                        HttpContext.Current.Response.Redirect("/logins/loginad.aspx?" & HttpContext.Current.Request.QueryString.ToString(), True)
                    End If

                Case Is = "2"
                    If HttpContext.Current.Session("Authenticated") = "" Then
                        HttpContext.Current.Response.Redirect("/logins/googlead.aspx?" & HttpContext.Current.Request.QueryString.ToString(), True)
                    End If

                Case Is = "3"
                    If HttpContext.Current.Session("Authenticated") = "" Then
                        HttpContext.Current.Response.Redirect("/logins/securidad.aspx?" & HttpContext.Current.Request.QueryString.ToString(), True)
                    End If

                Case Is = "4"
                    If HttpContext.Current.Session("Authenticated") = "" Then
                        HttpContext.Current.Response.Redirect("/logins/scramblead.aspx?" & HttpContext.Current.Request.QueryString.ToString(), True)
                    End If

                Case Is = "5"
                    If HttpContext.Current.Session("Authenticated") = "" Then
                        HttpContext.Current.Response.Redirect("/logins/google.aspx?" & HttpContext.Current.Request.QueryString.ToString(), True)
                    End If

                Case Is = "6"
                    If HttpContext.Current.Session("Authenticated") = "" Then
                        HttpContext.Current.Response.Redirect("/logins/securid.aspx?" & HttpContext.Current.Request.QueryString.ToString(), True)
                    End If

                Case Is = "7"
                    If HttpContext.Current.Session("Authenticated") = "" Then
                        HttpContext.Current.Response.Redirect("/logins/scramble.aspx?" & HttpContext.Current.Request.QueryString.ToString(), True)
                    End If

                Case Is = "8"
                    If HttpContext.Current.Session("Authenticated") = "" Then
                        HttpContext.Current.Response.Redirect("/logins/password.aspx?" & HttpContext.Current.Request.QueryString.ToString(), True)
                    End If

                Case Is = "9"
                    If HttpContext.Current.Session("Authenticated") = "" Then
                        HttpContext.Current.Response.Redirect("/logins/temppincodead.aspx?" & HttpContext.Current.Request.QueryString.ToString(), True)
                    End If

                Case Is = "10"
                    If HttpContext.Current.Session("Authenticated") = "" Then
                        HttpContext.Current.Response.Redirect("/logins/temppincode.aspx?" & HttpContext.Current.Request.QueryString.ToString(), True)
                    End If

                Case Is = "11"
                    If HttpContext.Current.Session("Authenticated") = "" Then
                        HttpContext.Current.Response.Redirect("/logins/authanvilad.aspx?" & HttpContext.Current.Request.QueryString.ToString(), True)
                    End If

                Case Is = "12"
                    If HttpContext.Current.Session("Authenticated") = "" Then
                        HttpContext.Current.Response.Redirect("/logins/authanvil.aspx?" & HttpContext.Current.Request.QueryString.ToString(), True)
                    End If

                Case Is = "13"
                    If HttpContext.Current.Session("Authenticated") = "" Then
                        HttpContext.Current.Response.Redirect("/logins/duoad.aspx?" & HttpContext.Current.Request.QueryString.ToString(), True)
                    End If

                Case Is = "14"
                    If HttpContext.Current.Session("Authenticated") = "" Then
                        HttpContext.Current.Response.Redirect("/logins/duo.aspx?" & HttpContext.Current.Request.QueryString.ToString(), True)
                    End If

                Case Is = "15"
                    If HttpContext.Current.Session("Authenticated") = "" Then
                        HttpContext.Current.Response.Redirect("/logins/safenetad.aspx?" & HttpContext.Current.Request.QueryString.ToString(), True)
                    End If

                Case Is = "16"
                    If HttpContext.Current.Session("Authenticated") = "" Then
                        HttpContext.Current.Response.Redirect("/logins/safenet.aspx?" & HttpContext.Current.Request.QueryString.ToString(), True)
                    End If

            End Select

        Else
            ' Recorded for later pages; the routing below then follows the user's own option.
            HttpContext.Current.Session("IPAddressValid") = "True"
        End If

        ' Reached when the IP check passed or when the denied-IP branch did not redirect.
        Select Case strAuthenticateUsingOption

            Case Is = "0"
                ' Code 0 completes sign-in unconditionally: it marks the session authenticated,
                ' resets the failure count, loads the user's AD details and returns to the site
                ' root.
                Session("Authenticated") = "True"
                Session("LoginFailureCount") = 0
                Authenticate.QueryADAuthenticationDetails(HttpContext.Current.Session("UserID"), True, True)
                Response.Redirect("/")

            Case Is = "1"
                ' Code 1 completes sign-in the same way as code 0, but only when the session is
                ' not already marked authenticated.
                If HttpContext.Current.Session("Authenticated") = "" Then
                    Session("Authenticated") = "True"
                    Session("LoginFailureCount") = 0
                    Authenticate.QueryADAuthenticationDetails(HttpContext.Current.Session("UserID"), True, True)
                    Response.Redirect("/")
                End If

            Case Is = "2"
                If HttpContext.Current.Session("Authenticated") = "" Then
                    ' Codes 2 to 16 send the user to the same pages as the denied-IP table,
                    ' leaving Authenticated as "", so sign-in is not completed here.
                    HttpContext.Current.Response.Redirect("/logins/googlead.aspx?" & HttpContext.Current.Request.QueryString.ToString(), True)
                End If

            Case Is = "3"
                If HttpContext.Current.Session("Authenticated") = "" Then
                    HttpContext.Current.Response.Redirect("/logins/securidad.aspx?" & HttpContext.Current.Request.QueryString.ToString(), True)
                End If

            Case Is = "4"
                If HttpContext.Current.Session("Authenticated") = "" Then
                    HttpContext.Current.Response.Redirect("/logins/scramblead.aspx?" & HttpContext.Current.Request.QueryString.ToString(), True)
                End If

            Case Is = "5"
                If HttpContext.Current.Session("Authenticated") = "" Then
                    HttpContext.Current.Response.Redirect("/logins/google.aspx?" & HttpContext.Current.Request.QueryString.ToString(), True)
                End If

            Case Is = "6"
                If HttpContext.Current.Session("Authenticated") = "" Then
                    HttpContext.Current.Response.Redirect("/logins/securid.aspx?" & HttpContext.Current.Request.QueryString.ToString(), True)
                End If

            Case Is = "7"
                If HttpContext.Current.Session("Authenticated") = "" Then
                    HttpContext.Current.Response.Redirect("/logins/scramble.aspx?" & HttpContext.Current.Request.QueryString.ToString(), True)
                End If

            Case Is = "8"
                If HttpContext.Current.Session("Authenticated") = "" Then
                    HttpContext.Current.Response.Redirect("/logins/password.aspx?" & HttpContext.Current.Request.QueryString.ToString(), True)
                End If

            Case Is = "9"
                If HttpContext.Current.Session("Authenticated") = "" Then
                    HttpContext.Current.Response.Redirect("/logins/temppincodead.aspx?" & HttpContext.Current.Request.QueryString.ToString(), True)
                End If

            Case Is = "10"
                If HttpContext.Current.Session("Authenticated") = "" Then
                    HttpContext.Current.Response.Redirect("/logins/temppincode.aspx?" & HttpContext.Current.Request.QueryString.ToString(), True)
                End If

            Case Is = "11"
                If HttpContext.Current.Session("Authenticated") = "" Then
                    HttpContext.Current.Response.Redirect("/logins/authanvilad.aspx?" & HttpContext.Current.Request.QueryString.ToString(), True)
                End If

            Case Is = "12"
                If HttpContext.Current.Session("Authenticated") = "" Then
                    HttpContext.Current.Response.Redirect("/logins/authanvil.aspx?" & HttpContext.Current.Request.QueryString.ToString(), True)
                End If

            Case Is = "13"
                If HttpContext.Current.Session("Authenticated") = "" Then
                    HttpContext.Current.Response.Redirect("/logins/duoad.aspx?" & HttpContext.Current.Request.QueryString.ToString(), True)
                End If

            Case Is = "14"
                If HttpContext.Current.Session("Authenticated") = "" Then
                    HttpContext.Current.Response.Redirect("/logins/duo.aspx?" & HttpContext.Current.Request.QueryString.ToString(), True)
                End If

            Case Is = "15"
                If HttpContext.Current.Session("Authenticated") = "" Then
                    HttpContext.Current.Response.Redirect("/logins/safenetad.aspx?" & HttpContext.Current.Request.QueryString.ToString(), True)
                End If

            Case Is = "16"
                If HttpContext.Current.Session("Authenticated") = "" Then
                    HttpContext.Current.Response.Redirect("/logins/safenet.aspx?" & HttpContext.Current.Request.QueryString.ToString(), True)
                End If

        End Select

    End Sub


End Class
