' Stand-in for the Jet OLE DB provider (Microsoft.Jet.OLEDB.4.0), which Mono lacks. It hands the work to
' SQLite through Mono.Data.Sqlite: the file named by "Data Source=" is opened as the SQLite database
' standing in for the .mdb, and the queries run on it as they are. Only the members Main.vb calls.
Namespace OleDb

    ''' <summary>The provider's own errors: a missing file, a failing query.</summary>
    Public Class OleDbException
        Inherits System.Data.Common.DbException

        Public Sub New(ByVal message As String, Optional ByVal inner As Exception = Nothing)
            MyBase.New(message, inner)
        End Sub
    End Class

    Public Class OleDbConnection
        Private ReadOnly strPath As String
        Friend Sqlite As Mono.Data.Sqlite.SqliteConnection

        ''' <summary>Only Data Source is taken from the Jet string; the rest (the Jet password too) is not used.</summary>
        Public Sub New(ByVal connectionString As String)
            Dim builder As New System.Data.Common.DbConnectionStringBuilder()
            builder.ConnectionString = connectionString
            If builder.ContainsKey("Data Source") Then strPath = CStr(builder("Data Source"))
        End Sub

        ''' <summary>A file that does not exist is an error, never a new empty database.</summary>
        Public Sub Open()
            If String.IsNullOrEmpty(strPath) OrElse Not System.IO.File.Exists(strPath) Then
                Throw New OleDbException("Could not find file '" & strPath & "'.")
            End If
            Close()
            Dim sb As New Mono.Data.Sqlite.SqliteConnectionStringBuilder()
            sb.DataSource = strPath
            sb.FailIfMissing = True
            Sqlite = New Mono.Data.Sqlite.SqliteConnection(sb.ConnectionString)
            Try
                Sqlite.Open()
            Catch ex As Mono.Data.Sqlite.SqliteException
                Sqlite = Nothing
                Throw New OleDbException(ex.Message, ex)
            End Try
        End Sub

        Public Sub Close()
            If Sqlite IsNot Nothing Then
                Sqlite.Dispose()
                Sqlite = Nothing
            End If
        End Sub
    End Class

    Public Class OleDbCommand
        Public Property Connection As OleDbConnection
        Public Property CommandText As String
        Private cmd As Mono.Data.Sqlite.SqliteCommand

        Public Sub New()
        End Sub

        Public Sub New(ByVal text As String, ByVal connection As OleDbConnection)
            CommandText = text
            Me.Connection = connection
        End Sub

        Private Function NewCommand() As Mono.Data.Sqlite.SqliteCommand
            If Connection Is Nothing OrElse Connection.Sqlite Is Nothing Then
                Throw New InvalidOperationException("ExecuteReader requires an open and available Connection.")
            End If
            Dispose()
            cmd = Connection.Sqlite.CreateCommand()
            cmd.CommandText = CommandText
            Return cmd
        End Function

        ''' <summary>The first column of the first row: a number for Count/Max, DBNull for Max of nothing.</summary>
        Public Function ExecuteScalar() As Object
            Try
                Dim value As Object = NewCommand().ExecuteScalar()
                Return If(value, DBNull.Value)
            Catch ex As Mono.Data.Sqlite.SqliteException
                Throw New OleDbException(ex.Message, ex)
            End Try
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Try
                Return New OleDbDataReader(NewCommand().ExecuteReader())
            Catch ex As Mono.Data.Sqlite.SqliteException
                Throw New OleDbException(ex.Message, ex)
            End Try
        End Function

        Public Sub Dispose()
            If cmd IsNot Nothing Then
                cmd.Dispose()
                cmd = Nothing
            End If
        End Sub
    End Class

    ''' <summary>Values as SQLite gives them: INTEGER as Long, TEXT as String, DATETIME as Date, NULL as DBNull.</summary>
    Public Class OleDbDataReader
        Private ReadOnly rdr As Mono.Data.Sqlite.SqliteDataReader

        Friend Sub New(ByVal reader As Mono.Data.Sqlite.SqliteDataReader)
            rdr = reader
        End Sub

        Public Function Read() As Boolean
            Try
                Return rdr.Read()
            Catch ex As Mono.Data.Sqlite.SqliteException
                Throw New OleDbException(ex.Message, ex)
            End Try
        End Function

        Public ReadOnly Property HasRows As Boolean
            Get
                Return rdr.HasRows
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return rdr(name)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Object
            Get
                Return rdr(index)
            End Get
        End Property

        Public Sub Close()
            rdr.Close()
        End Sub
    End Class

End Namespace
