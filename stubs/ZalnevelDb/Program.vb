' Stands in for the host's SQL Server database, which can't be had here: a small TDS server that
' keeps the data in SQLite, so the Extra's own data layer talks to it through SqlClient.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Module Program

    Function Main(args As String()) As Integer
        If args.Length <> 2 Then
            Console.Error.WriteLine("usage: dotnet ZalnevelDb.dll <port> <database file>")
            Return 2
        End If
        Dim database As New Database(args(1))
        Dim listener As New TcpListener(IPAddress.Loopback, Integer.Parse(args(0)))
        listener.Start()
        Console.WriteLine("ZalnevelDb listening on " & listener.LocalEndpoint.ToString())
        Do
            Dim session As New TdsSession(listener.AcceptTcpClient(), database)
            Dim worker As New Thread(AddressOf session.Run) With {.IsBackground = True}
            worker.Start()
        Loop
    End Function

End Module
