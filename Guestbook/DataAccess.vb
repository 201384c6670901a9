Namespace Guestbook.DataAccess

    ''' <summary>
    ''' Hands out connections to the new SQL Server database. The login dialog sets the
    ''' connection string.
    ''' </summary>
    Public Class ConnectionManager

        Public Shared ConnectionString As String

        ''' <summary>
        ''' A new connection on ConnectionString, already open.
        ''' </summary>
        Public Shared Function GetConnection() As System.Data.SqlClient.SqlConnection
            Dim connection As New System.Data.SqlClient.SqlConnection(ConnectionString)
            connection.Open()
            Return connection
        End Function

    End Class

End Namespace
