Namespace Passwordstate
Public Class Password

    ''' <summary>
    ''' A stored secret is bound to its place: its plain text starts with
    ''' table|keyColumn|keyValue|column|. Returns the secret after that prefix when it names this
    ''' place (without regard to case, as the database compares), else an empty string.
    ''' </summary>
    Public Shared Function ExtractPasswordValue(ByVal table As String, ByVal keyColumn As String, ByVal keyValue As String, ByVal column As String, ByVal decrypted As String) As String
        Dim prefix As String = String.Join("|", table, keyColumn, keyValue, column) & "|"
        If decrypted.StartsWith(prefix, StringComparison.OrdinalIgnoreCase) Then
            Return decrypted.Substring(prefix.Length)
        End If
        Return ""
    End Function

End Class
End Namespace
