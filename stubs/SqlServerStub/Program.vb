' Stand-in for Microsoft SQL Server, which can't be had here: the console start of the stand-in.
' Usage: SqlServerStub.exe PORT DATA_FOLDER. It listens on 127.0.0.1:PORT until it is stopped.
Imports System.Threading

Module Program
    Sub Main(args As String())
        Dim stub As New Server(Integer.Parse(args(0)), args(1))
        stub.Start()
        Console.WriteLine("SqlServerStub listening on 127.0.0.1:" & args(0) & ", tables in " & args(1))
        Thread.Sleep(Timeout.Infinite)
    End Sub
End Module
