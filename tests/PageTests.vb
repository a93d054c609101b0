Imports Xunit

''' <summary>The page's jobs, driven over HTTP through the served site.</summary>
Public Class PageTests
    Implements IClassFixture(Of Site)

    ''' <summary>
    ''' One served site is shared by every test in the class, so any setting a test changes must be
    ''' put back, which is what the Finally blocks do.
    ''' </summary>
    Private ReadOnly Site As Site

    Public Sub New(ByVal site As Site)
        Me.Site = site
    End Sub

    ''' <summary>
    ''' A new Browser means a new session cookie, so each sign-in starts with its own failure count.
    ''' It loads the form, then posts the second-step button.
    ''' </summary>
    Private Function SignIn(ByVal userID As String, ByVal password As String) As Browser
        Return New Browser(Site.Url).Open().PostBack("LogonButton2", userID, password)
    End Function

    <Fact>
    Public Sub OpenForm()
        Dim page As Browser = New Browser(Site.Url).Open()
        Assert.Equal(200, page.Status)
        Assert.Matches("<title>\s*Sign In\s*</title>", page.Html)
        Assert.Contains("<span id=""DialogTitleLabel"">Directory Sign In</span>", page.Html)
        Assert.Contains("Status: Awaiting Login", page.Html)

        ' MaintenanceMode is read afresh on each load, so the new Browser is redirected at once.
        ' The Finally resets it so later tests on the shared site are not redirected.
        Site.Sql("UPDATE SystemSettings SET MaintenanceMode = 1")
        Try
            Assert.Equal("/error/maintenancemode.aspx", New Browser(Site.Url).Open().Location)
        Finally
            Site.Sql("UPDATE SystemSettings SET MaintenanceMode = 0")
        End Try
    End Sub

    <Fact>
    Public Sub LogonClickAsksForSecondPostBack()
        ' The first button only returns a script that clicks the second button; no sign-in is
        ' tried on this postback.
        Dim page As Browser = New Browser(Site.Url).Open().PostBack("LogonButton", "corp\alice", "Alice-Pass1")
        Assert.Equal(200, page.Status)
        Assert.Contains("clickLogonButton2();", page.Html)
    End Sub

    <Fact>
    Public Sub SignInRoutesToNextStep()
        Assert.Equal("/", SignIn("corp\alice", "Alice-Pass1").Location)
        ' bob's option 4 reads and decrypts his PadPIN before routing.
        Assert.Equal("/logins/scramblead.aspx?", SignIn("CORP\Bob", "Bob-Pass1").Location)
    End Sub

    <Fact>
    Public Sub FailedSignInIsAuditedAndLocksOut()
        ' The first failure stays on the form with the red status and writes exactly one Failed
        ' Login audit row.
        Dim page As Browser = SignIn("corp\carol", "wrong")
        Assert.Matches("<span id=""StatusLabel"" style=""[^""]*color:Red;[^""]*"">Login failed - please check user name or password</span>", page.Html)
        Assert.Equal(1L, Site.Sql("SELECT COUNT(*) FROM Auditing WHERE UserID = 'corp\carol' AND Activity = 'Failed Login'"))
        ' Each PostBack resends the previous response's hidden fields with the same cookie, so the
        ' failures accumulate in one session. The second failure's form is saved here, and the
        ' third posting is redirected to the lockout page.
        Dim form As String = page.PostBack("LogonButton2", "corp\carol", "wrong").Html
        Assert.Equal("/error/bruteforcelockout.aspx", page.PostBack("LogonButton2", "corp\carol", "wrong").Location)
        ' Past the limit, the form posted once more and a fresh load lock out as well.
        page.Html = form
        Assert.Equal("/error/bruteforcelockout.aspx", page.PostBack("LogonButton2", "corp\carol", "wrong").Location)
        Assert.Equal("/error/bruteforcelockout.aspx", page.Open().Location)
    End Sub

    <Fact>
    Public Sub UnknownDomainIsNotAudited()
        ' With no directory lines for this domain, the lookup itself fails. That yields a
        ' different message and, unlike a wrong password, no audit row.
        Dim page As Browser = SignIn("nodomain\user", "x")
        Assert.Contains(">Login failed - error querying Active Directory</span>", page.Html)
        Assert.Equal(0L, Site.Sql("SELECT COUNT(*) FROM Auditing WHERE UserID = 'nodomain\user'"))
    End Sub

    <Fact>
    Public Sub DeniedAddressIsBlocked()
        Site.Sql("UPDATE SystemSettings SET AllowedIPRanges = '10.0.0.1-10.0.0.255'")
        Try
            Assert.Equal("/error/blockedipaddress.aspx", SignIn("corp\alice", "Alice-Pass1").Location)
        Finally
            Site.Sql("UPDATE SystemSettings SET AllowedIPRanges = ''")
        End Try
    End Sub
End Class
