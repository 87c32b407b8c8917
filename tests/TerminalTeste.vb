Imports IDAccess

''' <summary>
''' Each test gets an empty database, a new folder for the program's files and a terminal stand-in
''' on a free port, with login admin / admin, as the settings file would point at it.
''' </summary>
Public MustInherit Class TerminalTeste
    Implements IDisposable

    Protected ReadOnly Terminal As Terminal.Servidor
    Protected ReadOnly Dados As Comunicacao.ConfiguracaoIdAccess
    Protected ReadOnly Com As New Comunicacao
    Protected ReadOnly Pasta As String

    Protected Sub New()
        LimparBanco()
        Pasta = NovaPasta()
        modPRINCIPAL.m_appPath = Pasta
        modPRINCIPAL.m_numeroEquipamento = 1
        modPRINCIPAL.m_silence = False
        modPRINCIPAL.Modelo = Comunicacao.TipoModelo.IdAccess
        Dim porta = PortaLivre()
        Terminal = New Terminal.Servidor("admin", "admin")
        Terminal.Iniciar(porta)
        Dados = New Comunicacao.ConfiguracaoIdAccess With {.Ip = "127.0.0.1", .Porta = porta, .Usuario = "admin", .Senha = "admin",
            .MascaraSubRede = "255.255.255.0", .Gateway = "127.0.0.1"}
    End Sub

    Protected Function NoTerminal(objeto As String) As List(Of Newtonsoft.Json.Linq.JObject)
        Return Terminal.Objetos(objeto)
    End Function

    Protected Sub EscreverFuncionarios(ParamArray linhas As String())
        EscreverArquivo(Pasta & "fun_sai.txt", linhas)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Terminal.Parar()
    End Sub

End Class
