' Stand-in for SQL Server: a small TDS listener that hands every request to MariaDB.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

''' <summary>
''' Listens on loopback port 1433, or the port given as the first argument, and runs each
''' connection's session on its own background thread.
''' </summary>
Module Program
    Sub Main(args As String())
        System.Text.Encoding.RegisterProvider(System.Text.CodePagesEncodingProvider.Instance)
        Dim port = If(args.Length > 0, Integer.Parse(args(0)), 1433)
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("SQL Server stand-in on 127.0.0.1:" & port & ", MariaDB at " & TdsSession.MariaHost & ":" & TdsSession.MariaPort)
        Do
            Dim client = listener.AcceptTcpClient()
            Dim session As New TdsSession(client)
            Dim worker As New Thread(AddressOf session.Run) With {.IsBackground = True}
            worker.Start()
        Loop
    End Sub
End Module
