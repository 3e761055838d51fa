' Stand-in for SQL Server Express, which can't be had here: SQLite keeps the Netrudder database.
' App.config beside this file registers SqliteStandInFactory under its own invariant name and points
' the Netrudder connection string at it, so LinqSettingsProvider opens its DataContext on these
' connections.

Public NotInheritable Class SqliteStandInFactory
    Inherits DbProviderFactory

    Public Shared ReadOnly Instance As New SqliteStandInFactory()

    Public Overrides Function CreateConnection() As DbConnection
        Return New SqliteStandInConnection()
    End Function

End Class

''' <summary>
''' Keeps the database in the file that the connection string names, resolved against the program's
''' folder. Each Open opens an empty main database and attaches that file as dbo, the schema in which
''' LINQ to SQL looks for [dbo].[Settings]; a file that does not exist yet gets the table and rows of
''' Netrudder.sql.
''' </summary>
Public Class SqliteStandInConnection
    Inherits SqliteConnection

    Private given As String

    Private databaseFile As String

    Public Overrides Property ConnectionString() As String
        Get
            Return given
        End Get
        Set(ByVal value As String)
            given = value
            databaseFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, New SqliteConnectionStringBuilder(value).DataSource)
            ' Without pooling, Close really closes, so no reused connection has dbo attached already.
            MyBase.ConnectionString = "Data Source=:memory:;Pooling=False"
        End Set
    End Property

    Public Overrides Sub Open()
        Dim isNew = Not File.Exists(databaseFile)
        MyBase.Open()

        Using attach = CreateCommand()
            attach.CommandText = "ATTACH DATABASE @file AS dbo"
            attach.Parameters.AddWithValue("@file", databaseFile)
            attach.ExecuteNonQuery()
        End Using

        If isNew Then
            Using schema = CreateCommand()
                schema.CommandText = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Netrudder.sql"))
                schema.ExecuteNonQuery()
            End Using
        End If
    End Sub

End Class
