Imports RepIDX
Imports Newtonsoft.Json.Linq

''' <summary>
''' RepIDX's tests: an empty database, a new folder as the exe's, and a clock (the terminal stand-in)
''' on a free port with communication key 7 and login admin / admin, saved as equipment 1's settings.
''' </summary>
Public MustInherit Class RelogioTeste
    Implements IDisposable

    Protected ReadOnly Relogio As Terminal.Servidor
    Protected ReadOnly Pasta As String
    Protected Com As Comunicacao

    Protected Sub New()
        LimparBanco()
        Pasta = NovaPasta()
        modPRINCIPAL._appPath = Pasta
        modPRINCIPAL.EhModeloRepiDClass = False
        Dim porta = PortaLivre()
        Relogio = New Terminal.Servidor("admin", "admin", "7")
        Relogio.Iniciar(porta)
        Dim config As New Comunicacao.Configuracoes With {.IP = "127.0.0.1", .Porta = porta, .ChaveComunicacao = 7}
        Call New BancoDeDados().SalvarConfiguracao(1, config)
        Com = New Comunicacao(1)
    End Sub

    Protected Function NoRelogio(objeto As String) As List(Of JObject)
        Return Relogio.Objetos(objeto)
    End Function

    Protected Sub Carregar(json As String)
        Relogio.Carregar(json.Replace("'", """"))
    End Sub

    Protected Sub EscreverFuncionarios(ParamArray linhas As String())
        EscreverArquivo(Pasta & "fun_sai.txt", linhas)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Relogio.Parar()
    End Sub

End Class
