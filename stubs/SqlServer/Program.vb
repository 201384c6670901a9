' Stand-in for Microsoft SQL Server (TDS over SQLite) for a machine without SQL Server.
' Usage: mono SqlServerStandIn.exe <sqlite database file> <user> <password> [port]
' Listens on 127.0.0.1 only and serves each TDS connection on its own thread until killed.
Module Program
    Public DbFile As String
    Public LoginUser As String
    Public LoginPassword As String

    Function Main(args As String()) As Integer
        If args.Length < 3 Then
            Console.Error.WriteLine("usage: mono SqlServerStandIn.exe <sqlite database file> <user> <password> [port]")
            Return 2
        End If
        DbFile = Path.GetFullPath(args(0))
        LoginUser = args(1)
        LoginPassword = args(2)
        Dim port As Integer = If(args.Length > 3, Integer.Parse(args(3)), 1433)
        If Not File.Exists(DbFile) Then
            Try
                SqlBridge.CreateDatabase(DbFile, Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Guestbook.sql"))
            Catch ex As Exception
                Console.Error.WriteLine("cannot create " & DbFile & ": " & ex.Message)
                If File.Exists(DbFile) Then File.Delete(DbFile)
                Return 1
            End Try
        End If
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("listening on 127.0.0.1:" & port)
        Console.Out.Flush()
        Do
            Dim session As New TdsSession(listener.AcceptTcpClient())
            Dim t As New Thread(AddressOf session.Run)
            t.IsBackground = True
            t.Start()
        Loop
    End Function
End Module
