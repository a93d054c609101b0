' Stand-in for SQL Server and its OLE DB provider, which cannot be had here (Mono's own
' OleDbConnection throws on construction). Only the members the site calls; each call hands on
' to SQLite through Mono.Data.Sqlite.
Imports Mono.Data.Sqlite

Namespace System.Data.OleDb

    Public Class OleDbConnection
        Implements IDisposable

        Friend ReadOnly Connection As SqliteConnection

        ''' <summary>The Provider part names SQL Server's driver and is dropped; the rest is SQLite's.</summary>
        Public Sub New(ByVal connectionString As String)
            Dim parts = connectionString.Split(";"c).Where(Function(p) Not p.Trim().StartsWith("Provider=", StringComparison.OrdinalIgnoreCase))
            Connection = New SqliteConnection(String.Join(";", parts))
        End Sub

        Public Sub Open()
            Connection.Open()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Connection.Dispose()
        End Sub
    End Class

    Public Class OleDbCommand
        Implements IDisposable

        Private ReadOnly Command As SqliteCommand

        Public ReadOnly Property Parameters As OleDbParameterCollection

        Public Sub New(ByVal sql As String, ByVal connection As OleDbConnection)
            Command = New SqliteCommand(sql, connection.Connection)
            Parameters = New OleDbParameterCollection(Command)
        End Sub

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(Command.ExecuteReader())
        End Function

        Public Function ExecuteNonQuery() As Integer
            Return Command.ExecuteNonQuery()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Command.Dispose()
        End Sub
    End Class

    ''' <summary>As in OLE DB, the names are ignored: values bind to the ? placeholders in the order added.</summary>
    Public Class OleDbParameterCollection
        Private ReadOnly Command As SqliteCommand

        Friend Sub New(ByVal command As SqliteCommand)
            Me.Command = command
        End Sub

        Public Sub AddWithValue(ByVal parameterName As String, ByVal value As Object)
            Command.Parameters.Add(New SqliteParameter() With {.Value = value})
        End Sub
    End Class

    Public Class OleDbDataReader
        Implements IDisposable

        Private ReadOnly Reader As SqliteDataReader

        Friend Sub New(ByVal reader As SqliteDataReader)
            Me.Reader = reader
        End Sub

        Public ReadOnly Property HasRows As Boolean
            Get
                Return Reader.HasRows
            End Get
        End Property

        Public ReadOnly Property FieldCount As Integer
            Get
                Return Reader.FieldCount
            End Get
        End Property

        Public Function GetName(ByVal ordinal As Integer) As String
            Return Reader.GetName(ordinal)
        End Function

        Default Public ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return Reader(name)
            End Get
        End Property

        Public Function Read() As Boolean
            Return Reader.Read()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Reader.Dispose()
        End Sub
    End Class

End Namespace
