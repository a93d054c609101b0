Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

''' <summary>
''' A copy of the built site with a database and directory data of its own, served by serve.sh
''' (fastcgi-mono-server4 behind nginx) on a free loopback port until disposed.
''' </summary>
Public Class Site
    Implements IDisposable

    Private Shared ReadOnly Root As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../.."))
    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "site-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Server As Process
    Public ReadOnly Url As String

    Public Sub New()
        For Each file As String In Directory.GetFiles(Path.Combine(Root, "site"), "*", SearchOption.AllDirectories).Where(Function(f) Not f.Contains("/App_Data/"))
            Dim target As String = Path.Combine(Folder, file.Substring(Root.Length + "/site/".Length))
            Directory.CreateDirectory(Path.GetDirectoryName(target))
            IO.File.Copy(file, target, True)
        Next
        Directory.CreateDirectory(Path.Combine(Folder, "App_Data"))
        IO.File.Copy(Path.Combine(Root, "stubs/directory.txt"), Path.Combine(Folder, "App_Data/directory.txt"), True)
        Sql(IO.File.ReadAllText(Path.Combine(Root, "src/schema.sql")) & IO.File.ReadAllText(Path.Combine(Root, "stubs/sample.sql")))

        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Url = "http://127.0.0.1:" & port & "/logins/loginadfrominvalidaccount.aspx"
        Server = Process.Start(New ProcessStartInfo("bash", String.Format("""{0}/serve.sh"" ""{1}"" {2}", Root, Folder, port)) With {.UseShellExecute = False})
        ' nginx answers 502 until the FastCGI server is up.
        For attempt As Integer = 1 To 120
            Try
                If New Browser(Url).Open().Status <> 502 Then Return
            Catch ex As WebException
            End Try
            Threading.Thread.Sleep(500)
        Next
        Dispose()
        Throw New TimeoutException("The site did not start at " & Url)
    End Sub

    ''' <summary>Runs SQL on the site's database; returns the first column of the first row.</summary>
    Public Function Sql(ByVal statement As String) As Object
        Using cn As New SqliteConnection("Data Source=" & Path.Combine(Folder, "App_Data/site.db")), cmd As New SqliteCommand(statement, cn)
            cn.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' serve.sh ends nginx and the FastCGI server that it started when it gets TERM.
        Process.Start("kill", Server.Id.ToString()).WaitForExit()
        Server.WaitForExit(30000)
        Directory.Delete(Folder, True)
    End Sub
End Class

''' <summary>
''' Keeps the session cookie and posts back the hidden fields of the previous response, as a
''' browser does; follows no redirect.
''' </summary>
Public Class Browser
    Private ReadOnly Url As String
    Private ReadOnly Cookies As New CookieContainer()
    Public Status As Integer
    Public Location As String
    Public Html As String

    Public Sub New(ByVal url As String)
        Me.Url = url
    End Sub

    Public Function Open() As Browser
        Return Send(Nothing)
    End Function

    ''' <summary>A click on the link button named target, with the form's two boxes filled in.</summary>
    Public Function PostBack(ByVal target As String, ByVal userID As String, ByVal password As String) As Browser
        Dim fields = Regex.Matches(Html, "<input type=""hidden"" name=""([^""]+)"" id=""[^""]+"" value=""([^""]*)""").Cast(Of Match)().
            Where(Function(m) m.Groups(1).Value <> "__EVENTTARGET").
            Select(Function(m) m.Groups(1).Value & "=" & Uri.EscapeDataString(WebUtility.HtmlDecode(m.Groups(2).Value)))
        Return Send(String.Join("&", fields) & "&__EVENTTARGET=" & target & "&UserID=" & Uri.EscapeDataString(userID) & "&Password=" & Uri.EscapeDataString(password))
    End Function

    Private Function Send(ByVal form As String) As Browser
        Dim request As HttpWebRequest = CType(WebRequest.Create(Url), HttpWebRequest)
        request.CookieContainer = Cookies
        request.AllowAutoRedirect = False
        If form IsNot Nothing Then
            request.Method = "POST"
            request.ContentType = "application/x-www-form-urlencoded"
            Using writer As New StreamWriter(request.GetRequestStream())
                writer.Write(form)
            End Using
        End If
        Dim response As HttpWebResponse
        Try
            response = CType(request.GetResponse(), HttpWebResponse)
        Catch ex As WebException When ex.Response IsNot Nothing
            response = CType(ex.Response, HttpWebResponse)
        End Try
        Using response
            Status = response.StatusCode
            Location = response.Headers("Location")
            Html = New StreamReader(response.GetResponseStream()).ReadToEnd()
        End Using
        Return Me
    End Function
End Class
