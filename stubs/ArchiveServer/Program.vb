' Stand-in for the archive server and its web client: starts the server from the command line.
Imports System.IO
Imports System.Threading

Module Program
    ''' <summary>args(0): port (default 8080); args(1): data folder (default "data" beside the exe).</summary>
    Sub Main(args As String())
        Dim port As Integer = If(args.Length > 0, CInt(args(0)), 8080)
        Dim exeFolder As String = AppDomain.CurrentDomain.BaseDirectory
        Dim dataFolder As String = If(args.Length > 1, args(1), Path.Combine(exeFolder, "data"))
        Dim server As New Server(port, dataFolder, Path.Combine(exeFolder, "users.txt"))
        server.Start()
        Console.WriteLine(server.RootURL)
        Console.WriteLine("Enter beendet / Enter stops.")
        ' Without a console to read from (stdin closed), run until killed.
        If Console.ReadLine() Is Nothing Then Thread.Sleep(Timeout.Infinite)
        server.Stop()
    End Sub
End Module
