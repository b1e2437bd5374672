' SqlServerStandIn: a stand-in for the destination SQL Server that hands the work to SQLite.
' It speaks enough of the TDS protocol on a loopback port for System.Data.SqlClient (logins are
' accepted unchecked: it is no security boundary) and keeps one SQLite file per database in a
' data folder; a new database gets the destination schema script run into it.
' Usage: SqlServerStandIn PORT DATADIR SCHEMA.sql
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Module Program
    Friend DataDir As String
    Friend SchemaPath As String
    Friend ReadOnly CreateLock As New Object

    Sub Main(args As String())
        If args.Length <> 3 Then
            Console.Error.WriteLine("usage: SqlServerStandIn PORT DATADIR SCHEMA.sql")
            Environment.Exit(2)
        End If
        DataDir = Path.GetFullPath(args(1))
        SchemaPath = Path.GetFullPath(args(2))
        Directory.CreateDirectory(DataDir)
        Dim listener As New TcpListener(IPAddress.Loopback, Integer.Parse(args(0)))
        listener.Start()
        Console.WriteLine("listening on 127.0.0.1," & args(0) & ", data in " & DataDir)
        Do
            Dim session As New Session(listener.AcceptTcpClient())
            Dim worker As New Thread(AddressOf session.Run) With {.IsBackground = True}
            worker.Start()
        Loop
    End Sub
End Module
