' Stand-in for SQL Server: a small TDS 7.4 server on 127.0.0.1 that Mono's System.Data.SqlClient
' connects to. It answers the sign-in without encryption and accepts any user, then hands every
' SQL batch, sp_executesql call, stored procedure call (parameters matched by name) and SqlBulkCopy
' load to MariaDB through MySqlConnector, translating the few T-SQL forms MariaDB lacks (TSql.vb),
' and returns MariaDB's result sets, row counts and errors as SQL Server would.
'
' Settings (environment variables):
'   SQLSERVER_PORT   TDS port on 127.0.0.1 (default 1433)
'   MARIADB_SOCKET   unix socket of the MariaDB server; the database is the one named at sign-in
'                    (default rpes), user root without password
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Module Program

    Sub Main()
        ' Varchar values travel in code page 1252 (the Latin1 collation the server announces).
        Encoding.RegisterProvider(CodePagesEncodingProvider.Instance)

        Dim port As Integer = CInt(If(Environment.GetEnvironmentVariable("SQLSERVER_PORT"), "1433"))
        Dim socketPath As String = If(Environment.GetEnvironmentVariable("MARIADB_SOCKET"), "/run/mysqld/mysqld.sock")

        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine($"SQL Server stand-in listening on 127.0.0.1:{port}, MariaDB at {socketPath}")

        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim session As New TdsSession(client, socketPath)
            Dim worker As New Thread(AddressOf session.Run) With {.IsBackground = True}
            worker.Start()
        Loop
    End Sub

End Module
