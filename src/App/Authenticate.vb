Imports System.Data.OleDb
Imports System.Web

Namespace Passwordstate
''' <summary>
''' Shared helpers for the sign-in flow. Each method opens its own connection through
''' Common.OpenConnection and reads or writes the current request's session, so every call needs a
''' live HttpContext that has session state.
''' </summary>
Public Class Authenticate

    ''' <summary>
    ''' The AuthenticationOption of the session user's account, or the system-wide setting where
    ''' the account has none.
    ''' </summary>
    Public Shared Function QueryAuthenticationOptions() As String
        Dim strOption As String = ""
        ' OLE DB placeholders bind by position, so the one AddWithValue below fills the single ?
        ' whatever name it is given.
        Using cn As OleDbConnection = Common.OpenConnection(), cmd As New OleDbCommand("SELECT AuthenticationOption FROM [UserAccounts] WHERE (UserID = ?)", cn)
            ' The account is looked up by the session's UserID, not by a value passed in, so the
            ' session must already hold it.
            cmd.Parameters.AddWithValue("@UserID", HttpContext.Current.Session("UserID"))
            Using reader As OleDbDataReader = cmd.ExecuteReader()
                ' Only the first row is read. A database null passes through Convert.ToString as
                ' an empty string, which sends control to the fallback below.
                If reader.Read() Then strOption = Convert.ToString(reader.Item("AuthenticationOption"))
            End Using
        End Using
        ' Falls back to the system-wide value that QuerySystemSettings copied into the session. A
        ' missing row, a null and an empty option all land here; for example, an account option of
        ' "" and a setting of 4 return "4".
        If strOption = "" Then strOption = Convert.ToString(HttpContext.Current.Session("AuthenticationOption"))
        Return strOption
    End Function

    ''' <summary>
    ''' Puts the account's display name and e-mail into the session; optionally stamps its
    ''' LastLoginDate and audits the successful sign-in.
    ''' </summary>
    Public Shared Sub QueryADAuthenticationDetails(ByVal strUserID As String, ByVal blnUpdateLastLogin As Boolean, ByVal blnAuditLogin As Boolean)
        Using cn As OleDbConnection = Common.OpenConnection()
            Using cmd As New OleDbCommand("SELECT DisplayName, EmailAddress FROM [UserAccounts] WHERE (UserID = ?)", cn)
                cmd.Parameters.AddWithValue("@UserID", strUserID)
                Using reader As OleDbDataReader = cmd.ExecuteReader()
                    If reader.Read() Then
                        HttpContext.Current.Session("DisplayName") = reader.Item("DisplayName")
                        HttpContext.Current.Session("EmailAddress") = reader.Item("EmailAddress")
                    End If
                End Using
            End Using
            ' This runs only after the reader above is disposed, reusing the same open connection
            ' for the update.
            If blnUpdateLastLogin Then
                Using cmd As New OleDbCommand("UPDATE [UserAccounts] SET LastLoginDate = ? WHERE (UserID = ?)", cn)
                    ' The stamp is local server time, the same clock AddAuditRecord uses.
                    cmd.Parameters.AddWithValue("@LastLoginDate", DateTime.Now)
                    cmd.Parameters.AddWithValue("@UserID", strUserID)
                    cmd.ExecuteNonQuery()
                End Using
            End If
        End Using
        ' The audit comes after this method's connection is disposed, because AddAuditRecord opens
        ' a connection of its own.
        If blnAuditLogin Then
            AddAuditRecord(strUserID, "Successful Login", "Successful Active Directory login.")
        End If
    End Sub

    ''' <summary>Counts one more failed sign-in in the session and audits it.</summary>
    Public Shared Sub SendFailedLoginAttemptAlert(ByVal strUserName As String, ByVal strSignInType As String)
        ' Session_Start seeds the count at 0, so the first failure in a session makes it 1.
        HttpContext.Current.Session("LoginFailureCount") += 1
        ' The description embeds the sign-in type; for example, "AD" yields "Failed AD login
        ' attempt.".
        AddAuditRecord(strUserName, "Failed Login", "Failed " & strSignInType & " login attempt.")
    End Sub

    ''' <summary>
    ''' Writes one Auditing row stamped with the client's address and the local time. The five
    ''' values bind in order to the five ? placeholders, so the order of the AddWithValue calls must
    ''' follow the column list.
    ''' </summary>
    Private Shared Sub AddAuditRecord(ByVal strUserID As String, ByVal strActivity As String, ByVal strDescription As String)
        Using cn As OleDbConnection = Common.OpenConnection(), cmd As New OleDbCommand("INSERT INTO [Auditing] (UserID, Activity, Description, IPAddress, [DateTime]) VALUES (?, ?, ?, ?, ?)", cn)
            cmd.Parameters.AddWithValue("@UserID", strUserID)
            cmd.Parameters.AddWithValue("@Activity", strActivity)
            cmd.Parameters.AddWithValue("@Description", strDescription)
            cmd.Parameters.AddWithValue("@IPAddress", Common.GetIPAddress())
            cmd.Parameters.AddWithValue("@DateTime", DateTime.Now)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

End Class
End Namespace
