' Stand-in for the Jet/ACE OLE DB provider, which Mono lacks: only the members that fMain calls.
' The database file is an SQLite file, read and written through Mono.Data.Sqlite, which returns a
' boolean column as Boolean, a datetime column as DateTime and an empty value as DBNull.
Imports System.Data.Common
Imports System.IO
Imports Mono.Data.Sqlite

Namespace System.Data.OleDb

    Public Class OleDbConnection

        Friend ReadOnly Sqlite As SqliteConnection
        Private ReadOnly FileName As String

        ''' <summary>
        ''' Takes the file from "Data Source", whatever the provider. Backslashes become the
        ''' system's separator, since native SQLite sees no MONO_IOMAP.
        ''' </summary>
        Public Sub New(connectionString As String)
            Dim parts As New DbConnectionStringBuilder With {.ConnectionString = connectionString}
            FileName = CStr(parts("Data Source")).Replace("\"c, Path.DirectorySeparatorChar)
            Sqlite = New SqliteConnection(New SqliteConnectionStringBuilder With {.DataSource = FileName}.ToString)
        End Sub

        ''' <summary>
        ''' Fails on a file that does not exist, as Jet does, where SQLite would create it.
        ''' </summary>
        Public Sub Open()
            If Not File.Exists(FileName) Then Throw New FileNotFoundException("Could not find file '" & FileName & "'.", FileName)
            Sqlite.Open()
        End Sub

        Public Sub Close()
            Sqlite.Close()
        End Sub

    End Class

    Public Class OleDbCommand

        Private ReadOnly Command As SqliteCommand

        Public Sub New(sql As String, connection As OleDbConnection)
            Command = New SqliteCommand(sql, connection.Sqlite)
        End Sub

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(Command.ExecuteReader())
        End Function

        Public Function ExecuteNonQuery() As Integer
            Return Command.ExecuteNonQuery()
        End Function

    End Class

    Public Class OleDbDataReader

        Private ReadOnly Reader As SqliteDataReader

        Friend Sub New(reader As SqliteDataReader)
            Me.Reader = reader
        End Sub

        Public ReadOnly Property HasRows As Boolean
            Get
                Return Reader.HasRows
            End Get
        End Property

        Default Public ReadOnly Property Item(name As String) As Object
            Get
                Return Reader(name)
            End Get
        End Property

        Public Function Read() As Boolean
            Return Reader.Read()
        End Function

        Public Sub Close()
            Reader.Close()
        End Sub

    End Class

End Namespace
