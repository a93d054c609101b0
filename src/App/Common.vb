Imports System.Configuration
Imports System.Data.OleDb
Imports System.Net
Imports System.Web

Namespace Passwordstate
Public Class Common

    ''' <summary>
    ''' A style element giving the body's BaseColor class the BaseColour setting as its background,
    ''' or an empty string when no colour is set.
    ''' </summary>
    Public Shared Function ReturnCSSStyling() As String
        Dim colour As String = Convert.ToString(HttpContext.Current.Session("BaseColour"))
        If colour = "" Then Return ""
        Return "<style type=""text/css"">" & Environment.NewLine & "    body.BaseColor { background-color: " & colour & "; }" & Environment.NewLine & "</style>"
    End Function

    Public Shared Function GetIPAddress() As String
        Return HttpContext.Current.Request.UserHostAddress
    End Function

    ''' <summary>
    ''' True when the AllowedIPRanges setting is empty, or when the address equals one of its
    ''' entries or lies in one of its first-last IPv4 ranges (entries separated by ;).
    ''' </summary>
    Public Shared Function IsIpAddressValid(ByVal address As String) As Boolean
        Dim ranges As String = Convert.ToString(HttpContext.Current.Session("AllowedIPRanges")).Trim()
        If ranges = "" Then Return True
        Dim value As Long = IPv4Value(address)
        For Each entry As String In ranges.Split(";"c)
            Dim bounds As String() = entry.Trim().Split("-"c)
            If bounds.Length = 1 AndAlso bounds(0) = address Then Return True
            If bounds.Length = 2 Then
                If value >= 0 AndAlso IPv4Value(bounds(0)) <= value AndAlso value <= IPv4Value(bounds(1)) Then Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>The address as a number, or -1 when it is not an IPv4 address.</summary>
    Private Shared Function IPv4Value(ByVal address As String) As Long
        Dim parsed As IPAddress = Nothing
        If Not IPAddress.TryParse(address.Trim(), parsed) OrElse parsed.AddressFamily <> Sockets.AddressFamily.InterNetwork Then Return -1
        Dim bytes As Byte() = parsed.GetAddressBytes()
        Return (CLng(bytes(0)) << 24) Or (CLng(bytes(1)) << 16) Or (CLng(bytes(2)) << 8) Or bytes(3)
    End Function

    ''' <summary>The bytes of a binary column; an empty array for a database null.</summary>
    Public Shared Function CheckNullByte(ByVal value As Object) As Byte()
        If value Is Nothing OrElse IsDBNull(value) Then Return New Byte() {}
        Return CType(value, Byte())
    End Function

    ''' <summary>An open connection to the site's database, as the page opens it.</summary>
    Friend Shared Function OpenConnection() As OleDbConnection
        Dim cn As New OleDbConnection("Provider=SQLNCLI11;" & ConfigurationManager.ConnectionStrings("PasswordstateConnectionString").ConnectionString)
        cn.Open()
        Return cn
    End Function

End Class
End Namespace
