' Stand-in for OLE DB, the MSOLEDBSQL driver and the SQL Server behind them, which Mono does not
' have. It holds only the members that the page calls and hands the work on to Mono's SQLite
' provider (Mono.Data.Sqlite): the connection string less its Provider entry opens a SQLite
' database, and the page's SQL runs on it as it is.
Namespace System.Data.OleDb
Public Class OleDbConnection
    Implements IDisposable

    Friend ReadOnly Connection As Global.System.Data.Common.DbConnection

    Public Sub New(ByVal connectionString As String)
        Dim builder As New Global.System.Data.Common.DbConnectionStringBuilder()
        builder.ConnectionString = connectionString
        builder.Remove("Provider")
        Connection = Global.System.Data.Common.DbProviderFactories.GetFactory("Mono.Data.Sqlite").CreateConnection()
        Connection.ConnectionString = builder.ConnectionString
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

    Private ReadOnly Command As Global.System.Data.Common.DbCommand

    Public Sub New(ByVal commandText As String, ByVal connection As OleDbConnection)
        Command = connection.Connection.CreateCommand()
        Command.CommandText = commandText
    End Sub

    Public Function ExecuteReader() As OleDbDataReader
        Return New OleDbDataReader(Command.ExecuteReader())
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Command.Dispose()
    End Sub
End Class

Public Class OleDbDataReader
    Implements IDisposable

    Private ReadOnly Reader As Global.System.Data.Common.DbDataReader

    Friend Sub New(ByVal reader As Global.System.Data.Common.DbDataReader)
        Me.Reader = reader
    End Sub

    Public ReadOnly Property HasRows() As Boolean
        Get
            Return Reader.HasRows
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
