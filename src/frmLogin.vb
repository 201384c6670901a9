''' <summary>
''' Logs in to the new SQL Server database before the conversion writes to it.
''' </summary>
Public Class frmLogin

    ''' <summary>
    ''' Builds the connection string from the boxes and opens a connection to check it. A refused
    ''' login or an unreachable server is shown and the dialog stays open.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim builder As New SqlClient.SqlConnectionStringBuilder
        builder.DataSource = txtServer.Text
        builder.InitialCatalog = txtDatabase.Text
        builder.UserID = txtUserName.Text
        builder.Password = txtPassword.Text
        Main.Converter.ConnectionString = builder.ConnectionString
        Guestbook.DataAccess.ConnectionManager.ConnectionString = builder.ConnectionString
        Try
            Using connection As SqlClient.SqlConnection = Guestbook.DataAccess.ConnectionManager.GetConnection()
            End Using
            DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

End Class
