' Stand-in for one Control iD terminal (iDAccess, iDFlex, iDFace) or time clock, on 127.0.0.1.
' Start: mono Terminal.exe <port> [objects.json]. Its login and password are the settings "login" and
' "senha" of Terminal.exe.config, and a clock's communication key the setting "chave". The JSON file,
' shaped as {"access_logs": [...], "users": [...]}, puts objects on it at start as if people had used it;
' a clock keeps its memory in objects named rep_users, rep_templates, rep_faces, rep_afd (punch records,
' id = NSR), rep_empregador and rep_config.
Imports System.Configuration

Public Module Programa

    Public Sub Main(args As String())
        Dim terminal As New Servidor(ConfigurationManager.AppSettings("login"), ConfigurationManager.AppSettings("senha"), ConfigurationManager.AppSettings("chave"))
        If args.Length > 1 Then terminal.Carregar(IO.File.ReadAllText(args(1)))
        terminal.Iniciar(CInt(args(0)))
        Console.WriteLine("Terminal em http://127.0.0.1:" & args(0) & "/")
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

End Module
