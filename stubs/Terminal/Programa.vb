' Stand-in for one Control iD terminal (iDAccess, iDFlex, iDFace) or time clock, on 127.0.0.1.
' Start: mono Terminal.exe <port> [objects.json]. Its login and password are the settings "login" and
' "senha" of Terminal.exe.config. The JSON file, shaped as {"access_logs": [...], "users": [...]}, puts
' objects on it at start as if people had used it.
Imports System.Configuration

Public Module Programa

    Public Sub Main(args As String())
        Dim terminal As New Servidor(ConfigurationManager.AppSettings("login"), ConfigurationManager.AppSettings("senha"))
        If args.Length > 1 Then terminal.Carregar(IO.File.ReadAllText(args(1)))
        terminal.Iniciar(CInt(args(0)))
        Console.WriteLine("Terminal em http://127.0.0.1:" & args(0) & "/")
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

End Module
