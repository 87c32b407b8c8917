Imports System.IO
Imports IDAccess
Imports Newtonsoft.Json.Linq

''' <summary>
''' IDAccess's jobs through Comunicacao's public calls, as its screens call them, against the
''' terminal stand-in.
''' </summary>
Public Class ComunicacaoTests
    Inherits TerminalTeste

    <Fact>
    Public Sub Config_envia_e_recebe_a_rede()
        ' Only the mask and gateway change; the read-back object below starts with just the
        ' address, port and login, so these two values can only come from the terminal.
        Dados.MascaraSubRede = "255.255.0.0"
        Dados.Gateway = "10.1.1.1"
        Assert.False(Com.EnviarConfiguracoes(Dados).Erro)

        Dim recebido As New Comunicacao.ConfiguracaoIdAccess With {.Ip = Dados.Ip, .Porta = Dados.Porta, .Usuario = "admin", .Senha = "admin"}
        Assert.False(Com.ReceberConfiguracoes(recebido).Erro)
        Assert.Equal("255.255.0.0", recebido.MascaraSubRede)
        Assert.Equal("10.1.1.1", recebido.Gateway)
        Assert.Equal(Dados.Porta, recebido.Porta)
    End Sub

    <Fact>
    Public Sub Config_carrega_confere_e_salva_no_Concluir()
        ' The cfg lines are IP, port, mask, gateway, user, password and a flag; True here shows up
        ' as the comma checkbox.
        EscreverArquivo(Pasta & "000001.cfg", "127.0.0.1", "8080", "255.0.0.0", "127.0.0.1", "admin", "admin", "True")
        modPRINCIPAL.m_silence = True
        Using tela As New frmCONFIG
            tela.Show()
            Assert.Equal("8080", tela.txtPORTA.Text)
            Assert.True(tela.chkPERMITIR_NUMERO_PROVISORIO_COM_VIRGULA.Checked)
            ' A letter in the port is refused; because m_silence is set, the test looks for the
            ' message in log.txt.
            tela.txtPORTA.Text = "80a"
            tela.btnCONCLUIR.PerformClick()
            Assert.Contains("O campo Porta deve conter somente números", File.ReadAllText(Pasta & "log.txt"))
            tela.txtPORTA.Text = "9090"
            tela.txtULTIMO_REGISTRO_LIDO.Text = "15"
            tela.btnCONCLUIR.PerformClick()
        End Using
        ' The port is the cfg's second line, and the last record read comes back through
        ' RetornaUltimoNSR.
        Assert.Equal("9090", File.ReadAllLines(Pasta & "000001.cfg")(1))
        Assert.Equal("15", modPRINCIPAL.RetornaUltimoNSR())
    End Sub

    <Fact>
    Public Sub DataHora_e_login_recusado()
        Assert.False(Com.EnviarDataHora(Dados).Erro)

        ' The terminal refuses the login, and the program reports that as a failure to connect,
        ' not as a wrong password.
        Dados.Senha = "errada"
        Dim retorno = Com.EnviarDataHora(Dados)
        Assert.True(retorno.Erro)
        Assert.Equal("Falha ao conectar com o equipamento", retorno.MsgErro)
    End Sub

    <Fact>
    Public Sub Funcionarios_enviados_e_os_que_sairam_removidos()
        ' Only JOAO is written with situação S and a password; MARIA keeps the defaults N and 0.
        EscreverFuncionarios(LinhaFuncionario("101", "JOAO", "12345678901", "S", senha:="1234"),
                             LinhaFuncionario("102", "MARIA", "10987654321"))
        Assert.False(Com.EnviarFuncionarios(Dados).Erro)

        Dim joao = NoTerminal("users").Single(Function(u) CLng(u("id")) = 101)
        Assert.Equal("JOAO", CStr(joao("name")))
        ' The terminal keeps a hash and a salt, not the typed password.
        Assert.NotEqual("1234", CStr(joao("password")))
        Assert.NotEmpty(CStr(joao("salt")))
        ' Only JOAO, the S line, gets a user_roles row, and each card's value is the employee's
        ' identifier.
        Assert.Equal({101L}, NoTerminal("user_roles").Select(Function(r) CLng(r("user_id"))))
        Assert.Equal({101L, 102L}, NoTerminal("cards").Select(Function(c) CLng(c("value"))))
        ' Two users and four portal rules means two rules each here; the iDFlex test below gets
        ' one rule per user.
        Assert.Equal(4, NoTerminal("portal_access_rules").Count)
        ' envio_ok.txt lists the identifiers sent, one per line.
        Assert.Equal({"101", "102"}, File.ReadAllLines(Pasta & "envio_ok.txt"))

        ' Sending again without JOAO removes his user, and with it his card and role, which hang
        ' on his user_id.
        EscreverFuncionarios(LinhaFuncionario("102", "MARIA", "10987654321"))
        Assert.False(Com.EnviarFuncionarios(Dados).Erro)
        Assert.Equal({102L}, NoTerminal("users").Select(Function(u) CLng(u("id"))))
        Assert.Equal({102L}, NoTerminal("cards").Select(Function(c) CLng(c("user_id"))))
        Assert.Empty(NoTerminal("user_roles"))
    End Sub

    <Fact>
    Public Sub Funcionarios_portal_de_saida_so_no_iDAccess_e_cartao_pelo_provisorio()
        modPRINCIPAL.Modelo = Comunicacao.TipoModelo.IdFlex
        Dados.UsarNumeroProvisorio = True
        ' With UsarNumeroProvisorio on, the provisional number becomes the card value instead of
        ' the identifier.
        EscreverFuncionarios(LinhaFuncionario("101", "JOAO", "1", provisorio:="3456, 204"), LinhaFuncionario("102", "MARIA", "2", provisorio:="77"))
        Assert.False(Com.EnviarFuncionarios(Dados).Erro)

        ' On iDFlex each user gets a single rule, on portal 1.
        Assert.Equal({1L, 1L}, NoTerminal("portal_access_rules").Select(Function(p) CLng(p("portal_id"))))
        ' 3456 × 4294967296 + 204 = 14843406975180, so the part before the comma fills the upper
        ' 32 bits and the part after it the lower ones; 77, with no comma, stays as it is.
        Assert.Equal({14843406975180D, 77D}, NoTerminal("cards").Select(Function(c) CDec(c("value"))))
    End Sub

    ''' <summary>
    ''' Each row breaks one rule: a letter in the identifier, 13 digits against a limit of 12, a
    ''' provisional number ending in a comma, and a provisional number too large; the last two rows
    ''' turn UsarNumeroProvisorio on.
    ''' </summary>
    <Theory>
    <InlineData("10A", "", False, "O campo N° Identificador deve conter somente números.")>
    <InlineData("1234567890123", "", False, "O campo N° Identificador deve possuir no máximo 12 dígitos.")>
    <InlineData("101", "12,", True, "Número provisório inválido..")>
    <InlineData("101", "99999999999999999999999", True, "Número provisório inválido..")>
    Public Sub Funcionarios_identificador_e_provisorio_recusados(identificador As String, provisorio As String, usarProvisorio As Boolean, mensagem As String)
        Dados.UsarNumeroProvisorio = usarProvisorio
        EscreverFuncionarios(LinhaFuncionario(identificador, "JOAO", "1", provisorio:=provisorio))
        Dim retorno = Com.EnviarFuncionarios(Dados)
        Assert.True(retorno.Erro)
        Assert.Equal(mensagem, retorno.MsgErro)
        ' A refused line stops the send before any user reaches the terminal.
        Assert.Empty(NoTerminal("users"))
    End Sub

    <Fact>
    Public Sub Env_silencioso_escreve_no_log()
        EscreverArquivo(Pasta & "000001.cfg", "127.0.0.1", CStr(Dados.Porta), "255.0.0.0", "127.0.0.1", "admin", "admin", "False")
        EscreverFuncionarios(LinhaFuncionario("101", "JOAO", "1"))
        modPRINCIPAL.m_silence = True
        ' These flags make frmENVIAR run its date-time and list jobs as soon as it is shown; they
        ' live in a shared module, so the Finally clears them for the tests that follow.
        modPRINCIPAL.m_agendaDataHora = True
        modPRINCIPAL.m_agendaLista = True
        Try
            Using tela As New frmENVIAR
                tela.Show()
            End Using
        Finally
            modPRINCIPAL.m_agendaDataHora = False
            modPRINCIPAL.m_agendaLista = False
        End Try

        Dim log = File.ReadAllText(Pasta & "log.txt")
        Assert.Contains("Data e hora enviadas com sucesso", log)
        Assert.Contains("Funcionários enviados com sucesso", log)
        Assert.Single(NoTerminal("users"))
    End Sub

    <Fact>
    Public Sub Env_cancelado_devolve_os_links_so_quando_o_envio_acaba()
        EscreverArquivo(Pasta & "000001.cfg", "127.0.0.1", CStr(Dados.Porta), "255.0.0.0", "127.0.0.1", "admin", "admin", "False")
        ' A thousand employees keep the send busy long enough for the cancel click to land while
        ' it runs.
        EscreverFuncionarios(Enumerable.Range(1, 1000).Select(Function(i) LinhaFuncionario(CStr(i), "PESSOA", CStr(i))).ToArray())
        Using tela As New frmENVIAR
            tela.Show()
            modPRINCIPAL.m_silence = True
            ' The timer clicks Cancel once the send pumps messages; the reflection call raises the
            ' link click as a user would, because OnLinkClicked is protected.
            ClicarLogo(tela.btnCANCELAR_COMU)
            GetType(LinkLabel).GetMethod("OnLinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                Invoke(tela.lnkFUNCIONARIOS, {New LinkLabelLinkClickedEventArgs(tela.lnkFUNCIONARIOS.Links(0))})
            ' The link comes back enabled only with the send finished: all 1000 users are on the
            ' terminal and envio_ok.txt is written.
            Assert.True(tela.lnkFUNCIONARIOS.Enabled)
            Assert.True(File.Exists(Pasta & "envio_ok.txt"))
            Assert.Equal(1000, NoTerminal("users").Count)
        End Using
        ' No log.txt means nothing was reported.
        Assert.False(File.Exists(Pasta & "log.txt"))
    End Sub

    <Fact>
    Public Sub Registros_depois_do_ultimo_numero_e_numero_avancado()
        ' Logs 4 to 6 are preloaded; with 4 as the last one read, 5 and 6 are new, and log 5, with
        ' user_id 0, yields no line.
        Terminal.Carregar("{""access_logs"":[{""id"":4,""time"":1765800000,""user_id"":101},{""id"":5,""time"":1765803600,""user_id"":0},{""id"":6,""time"":1765807200,""user_id"":102}]}")
        Dados.UltimoIdRegistrosOffline = 4
        Assert.False(Com.ReceberRegistros(Dados).Erro)

        ' A line holds the record number in 10 digits, the date as day, month and four-digit year,
        ' the hour and minute taken straight from the Unix seconds with no time-zone shift, and
        ' the user id in 12 digits.
        Assert.Equal({"000000000615122025" & New DateTime(1970, 1, 1).AddSeconds(1765807200).ToString("HHmm") & "000000000102"}, File.ReadAllLines(Pasta & "registros.txt"))
        ' The last number moves to 6, the highest id read, even though log 5 wrote nothing.
        Assert.Equal("6", modPRINCIPAL.RetornaUltimoNSR())

        ' No log lies past 6, so the call fails with its own message.
        Dados.UltimoIdRegistrosOffline = 6
        Dim retorno = New Comunicacao().ReceberRegistros(Dados)
        Assert.True(retorno.Erro)
        Assert.Equal("Não há registros a receber", retorno.MsgErro)
    End Sub

End Class
