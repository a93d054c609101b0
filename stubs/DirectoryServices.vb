' Stand-in for an Active Directory domain (System.DirectoryServices): no directory can be had
' here, and Mono's DirectoryEntry.NativeObject throws. Only the members the site calls. Its
' accounts come from a plain data file named by the DirectoryDataFile setting (relative to the
' site root), one account a line: domain's LDAP name, account name, password, split by tabs.
Imports System.Collections.Specialized
Imports System.Configuration
Imports System.IO
Imports System.Text.RegularExpressions

Namespace System.DirectoryServices

    Public Enum AuthenticationTypes
        Secure = 1
    End Enum

    Public Class DirectoryEntry
        Inherits ComponentModel.Component

        Friend ReadOnly Domain As String
        Private ReadOnly UserName As String
        Private ReadOnly Password As String

        Public Sub New(ByVal path As String, ByVal username As String, ByVal password As String, ByVal authenticationType As AuthenticationTypes)
            Domain = path.Substring("LDAP://".Length)
            Me.UserName = username
            Me.Password = password
        End Sub

        ''' <summary>Reading it binds: the account part of NETBIOS\name must be in this domain, with this password.</summary>
        Public ReadOnly Property NativeObject As Object
            Get
                Dim account As String = UserName.Substring(UserName.LastIndexOf("\"c) + 1)
                If Not Accounts(Domain).Any(Function(a) String.Equals(a(1), account, StringComparison.OrdinalIgnoreCase) AndAlso a(2) = Password) Then
                    Throw New Runtime.InteropServices.COMException("The user name or password is incorrect.")
                End If
                Return Me
            End Get
        End Property

        ''' <summary>Each line of the data file split into domain, account and password, for one domain.</summary>
        Friend Shared Function Accounts(ByVal domain As String) As IEnumerable(Of String())
            Dim file As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ConfigurationManager.AppSettings("DirectoryDataFile"))
            Return From line In IO.File.ReadAllLines(file)
                   Let fields = line.Split(New Char() {ControlChars.Tab}, 3)
                   Where fields.Length = 3 AndAlso String.Equals(fields(0), domain, StringComparison.OrdinalIgnoreCase)
                   Select fields
        End Function
    End Class

    Public Class DirectorySearcher
        Inherits ComponentModel.Component

        Private ReadOnly SearchRoot As DirectoryEntry

        Public Property Filter As String
        Public ReadOnly Property PropertiesToLoad As New StringCollection()

        Public Sub New(ByVal searchRoot As DirectoryEntry)
            Me.SearchRoot = searchRoot
        End Sub

        ''' <summary>Answers (sAMAccountName=value) filters, LDAP escapes decoded, from the bound domain.</summary>
        Public Function FindOne() As SearchResult
            Dim match As Match = Regex.Match(Filter, "^\(sAMAccountName=(.*)\)$", RegexOptions.IgnoreCase)
            If Not match.Success Then Throw New NotSupportedException("Unsupported filter: " & Filter)
            Dim name As String = Regex.Replace(match.Groups(1).Value, "\\([0-9a-fA-F]{2})", Function(m) ChrW(Convert.ToInt32(m.Groups(1).Value, 16)))
            Dim bound As Object = SearchRoot.NativeObject
            If DirectoryEntry.Accounts(SearchRoot.Domain).Any(Function(a) String.Equals(a(1), name, StringComparison.OrdinalIgnoreCase)) Then
                Return New SearchResult()
            End If
            Return Nothing
        End Function
    End Class

    Public Class SearchResult
        Friend Sub New()
        End Sub
    End Class

End Namespace
