Imports System.Data.OleDb
Imports System.Web

Namespace Passwordstate
Public Class SystemSetting

    ''' <summary>Puts each column of the SystemSettings row into the session under its own name.</summary>
    Public Shared Sub QuerySystemSettings()
        Using cn As OleDbConnection = Common.OpenConnection(), cmd As New OleDbCommand("SELECT * FROM [SystemSettings]", cn), reader As OleDbDataReader = cmd.ExecuteReader()
            If reader.Read() Then
                For i As Integer = 0 To reader.FieldCount - 1
                    HttpContext.Current.Session(reader.GetName(i)) = reader.Item(reader.GetName(i))
                Next
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Reads MaintenanceMode afresh; while it is on, a caller that may not bypass it is sent to the
    ''' maintenance page.
    ''' </summary>
    Public Shared Sub CheckMaintenanceModeStatus(ByVal blnBypassMaintenance As Boolean)
        Dim maintenanceMode As Boolean = False
        Using cn As OleDbConnection = Common.OpenConnection(), cmd As New OleDbCommand("SELECT MaintenanceMode FROM [SystemSettings]", cn), reader As OleDbDataReader = cmd.ExecuteReader()
            If reader.Read() AndAlso Not IsDBNull(reader.Item("MaintenanceMode")) Then
                maintenanceMode = CBool(reader.Item("MaintenanceMode"))
            End If
        End Using
        If maintenanceMode AndAlso Not blnBypassMaintenance Then
            HttpContext.Current.Response.Redirect("/error/maintenancemode.aspx", True)
        End If
    End Sub

End Class
End Namespace
