' Start of the OmniData stand-in server (see COmniDataServer):
'   mono OmniDataServer.exe <port> <users file> <bars CSV> [host name, localhost when left out]
Module modServer

    Sub Main(ByVal asArgs() As String)
        If asArgs.Length < 3 Then
            Console.WriteLine("OmniDataServer <port> <users file> <bars CSV> [host name]")
            Environment.Exit(1)
        End If
        Dim oServer As New COmniDataServer(If(asArgs.Length > 3, asArgs(3), "localhost"), Integer.Parse(asArgs(0)), asArgs(1), asArgs(2))
        oServer.Start()
        Console.WriteLine("OmniData stand-in listening on loopback port {0}.", oServer.Port)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

End Module
