' Starts the activation stand-in server (see RefusingActivationServer.vb) on 127.0.0.1.
' Usage: mono ActivationServer.exe [port]   (default port 8765); it runs until the process is ended.
Module Program

    Sub Main(ByVal args As String())
        Dim port As Integer = 8765
        If args.Length > 0 Then port = Integer.Parse(args(0))
        Dim server As New RefusingActivationServer("http://127.0.0.1:" & port & "/")
        server.Start()
        Console.WriteLine("Activation stand-in server on http://127.0.0.1:{0}/ refuses every request.", port)
        System.Threading.Thread.Sleep(System.Threading.Timeout.Infinite)
    End Sub

End Module
