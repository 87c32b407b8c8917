Imports IDAccess
Imports Newtonsoft.Json.Linq

''' <summary>
''' The templates jobs (mandig and caddig's Comunicar) through Comunicacao, as the screens call them.
''' </summary>
Public Class DigitaisTests
    Inherits TerminalTeste

    Private ReadOnly m_joao As Integer
    Private ReadOnly m_digitais As New FuncionariosDigitais

    ''' <summary>
    ''' Every test starts with JOAO (101) and MARIA (102) already sent to the terminal.
    ''' EnviarDigitais refuses people the terminal lacks, as the ANA test shows, so this send has to
    ''' succeed first.
    ''' </summary>
    Public Sub New()
        m_joao = IncluirFuncionario("JOAO", "101")
        IncluirFuncionario("MARIA", "102")
        EscreverFuncionarios(LinhaFuncionario("101", "JOAO", "1"), LinhaFuncionario("102", "MARIA", "2"))
        Assert.False(Com.EnviarFuncionarios(Dados).Erro)
    End Sub

    ''' <summary>
    ''' The rows that the mandig screen sends: template as text, identifier, finger.
    ''' </summary>
    Private Function Selecao(ParamArray linhas As Object()()) As DataTable
        ' Each ParamArray row is added by position, so values go in this column order: code,
        ' template text, identifier, finger, quality.
        Dim tabela As New DataTable
        tabela.Columns.Add("template_codigo", GetType(String))
        tabela.Columns.Add("template", GetType(String))
        tabela.Columns.Add("n_identificador", GetType(String))
        tabela.Columns.Add("dedo", GetType(Integer))
        tabela.Columns.Add("template_qualidade", GetType(Integer))
        For Each linha In linhas
            tabela.Rows.Add(linha)
        Next
        Return tabela
    End Function

    ''' <summary>
    ''' Stores a template directly in the database with a fixed quality of 90, without going through
    ''' the terminal.
    ''' </summary>
    Private Sub GravarNoBanco(funcionario As Integer, codigo As String, dedo As Integer, template As Byte())
        m_digitais.IncluirDigital(New FuncionariosDigitais.stDigital With {.FuncionarioID = funcionario, .TemplateCodigo = codigo,
            .Dedo = CType(dedo, FuncionariosDigitais.TiposDeDedos), .Template = template, .Qualidade = 90})
    End Sub

    <Fact>
    Public Sub Mandig_envia_lista_recebe_e_apaga_digitais()
        GravarNoBanco(m_joao, "101 - 1", 1, {1, 2, 3})
        GravarNoBanco(m_joao, "101 - 2", 2, {4, 5, 6})
        ' The terminal does not receive the selection's template texts "x" and "y". It gets the
        ' stored bytes {1,2,3} and {4,5,6} in Base64, so EnviarDigitais reads the database by
        ' template code.
        Assert.False(Com.EnviarDigitais(Dados, Selecao({"101 - 1", "x", "101", 1, 90}, {"101 - 2", "y", "101", 2, 90})).Erro)
        Assert.Equal({"AQID", "BAUG"}, NoTerminal("templates").Select(Function(t) CStr(t("template"))))
        Assert.Equal({"101 - 1", "101 - 2"}, Digitais().Rows.Cast(Of DataRow).Select(Function(r) CStr(r("template_codigo"))))

        ' A template whose user_id 555 matches no employee still appears in the list, with an
        ' empty nome.
        NoTerminal("templates").Add(New JObject From {{"id", 9}, {"user_id", 555}, {"template", "BwgJ"}})
        Dim lista As DataTableListaDigitais = Nothing
        Assert.False(Com.ReceberListaDigitais(Dados, lista).Erro)
        Assert.Equal({"JOAO", "JOAO", ""}, lista.Rows.Cast(Of DataRow).Select(Function(r) r("nome").ToString()))
        Assert.Equal({"1", "2", "1"}, lista.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("dedo"))))

        ' Removes JOAO's rows, then rebuilds them from the listed rows that have a name. The fifth
        ' value is left out, so quality goes in as DBNull.
        m_digitais.ExcluirTodasDigitais(CStr(m_joao))
        Dim recebidas As New DataTable
        recebidas.Columns.Add("n_identificador", GetType(String))
        recebidas.Columns.Add("template_codigo", GetType(String))
        recebidas.Columns.Add("template", GetType(Byte()))
        recebidas.Columns.Add("dedo", GetType(String))
        recebidas.Columns.Add("template_qualidade", GetType(Integer))
        For Each linha In lista.Rows.Cast(Of DataRow).Where(Function(r) r("nome").ToString() <> "")
            recebidas.Rows.Add(linha("n_identificador"), linha("template_codigo"), linha("template"), linha("dedo"))
        Next
        ' The codes come back as "101 - 1" and "101 - 2", so the listed rows carry the database
        ' template codes through the round trip.
        m_digitais.ApagarDigitaisBanco(recebidas)
        m_digitais.SalvaDigital(recebidas)
        Assert.Equal({"101 - 1", "101 - 2"}, Digitais().Rows.Cast(Of DataRow).Select(Function(r) CStr(r("template_codigo"))))

        ' Deleting code "101 - 2" removes both of user 101's templates from the terminal, not only
        ' the second finger, and leaves the 555 one. ApagarTodasDigitais then clears the rest.
        Assert.False(Com.ApagarDigitais(Dados, {"101 - 2"}).Erro)
        Assert.Equal({555L}, NoTerminal("templates").Select(Function(t) CLng(t("user_id"))))
        Assert.False(Com.ApagarTodasDigitais(Dados).Erro)
        Assert.Empty(NoTerminal("templates"))
    End Sub

    <Fact>
    Public Sub Mandig_cancelado_devolve_os_botoes_so_quando_o_envio_acaba()
        Dim linhas As New List(Of String)
        ' 50 people × 4 fingers gives the 200 templates checked at the end. The config file below
        ' points the screen at this test's terminal port.
        For pessoa = 201 To 250
            Dim id = IncluirFuncionario("PESSOA", CStr(pessoa))
            linhas.Add(LinhaFuncionario(CStr(pessoa), "PESSOA", CStr(pessoa)))
            For dedo = 1 To 4
                GravarNoBanco(id, pessoa & " - " & dedo, dedo, {CByte(dedo)})
            Next
        Next
        EscreverFuncionarios(linhas.ToArray())
        Assert.False(Com.EnviarFuncionarios(Dados).Erro)
        EscreverArquivo(Pasta & "000001.cfg", "127.0.0.1", CStr(Dados.Porta), "255.0.0.0", "127.0.0.1", "admin", "admin")
        modPRINCIPAL.m_silence = True
        Using tela As New frmMANUTENCAO_BIOMETRIA
            tela.Show()
            tela.btnMARCAR_LOCAL.PerformClick()
            ' With the cancel click arranged through ClicarLogo, the send below still delivers all
            ' 200 templates, and btnENVIAR is enabled again once PerformClick returns.
            ClicarLogo(tela.btnCANCELAR_COMU)
            tela.btnENVIAR.PerformClick()
            Assert.True(tela.btnENVIAR.Enabled)
            Assert.Equal(200, NoTerminal("templates").Count)
        End Using
    End Sub

    <Fact>
    Public Sub Mandig_recusa_digital_de_quem_nao_esta_no_terminal()
        IncluirFuncionario("ANA", "103")
        ' ANA exists only in the database and was not sent in the constructor, so the send fails
        ' and its message asks for the employees to be sent first.
        Dim retorno = Com.EnviarDigitais(Dados, Selecao({"103 - 1", "x", "103", 1, 90}))
        Assert.True(retorno.Erro)
        Assert.StartsWith("Antes de enviar as digitais", retorno.MsgErro)
    End Sub

    <Fact>
    Public Sub Caddig_comunicar_recebe_as_digitais_da_pessoa()
        ' Two people's templates are on the terminal, and only 101's may be taken. Its code is
        ' built from the identifier and the terminal template id, giving "101 - 7".
        NoTerminal("templates").Add(New JObject From {{"id", 7}, {"user_id", 101}, {"template", "AQID"}})
        NoTerminal("templates").Add(New JObject From {{"id", 8}, {"user_id", 102}, {"template", "BAUG"}})
        Assert.False(Com.ReceberListaDigitaisPessoa(Dados, "101").Erro)

        Dim linha = Digitais().Rows.Cast(Of DataRow).Single()
        Assert.Equal("101 - 7", linha("template_codigo"))
        ' The Base64 text "AQID" is stored as its decoded bytes.
        Assert.Equal(New Byte() {1, 2, 3}, CType(linha("template"), Byte()))
        Assert.Equal(m_joao, CInt(linha("funcionario_id")))
    End Sub

    <Fact>
    Public Sub Faces_no_iDFace_enviadas_listadas_recebidas_e_apagadas()
        ' Under the IdFace model the selection row's template is the Base64 photo itself, with
        ' finger 10 and quality 0. It comes back in the list decoded to {9,9,9}.
        modPRINCIPAL.Modelo = Comunicacao.TipoModelo.IdFace
        Dim foto = Convert.ToBase64String({9, 9, 9})
        Assert.False(Com.EnviarDigitais(Dados, Selecao({"101 - 0", foto, "101", 10, 0})).Erro)

        Dim lista As DataTableListaDigitais = Nothing
        Assert.False(Com.ReceberListaDigitais(Dados, lista).Erro)
        Dim face = lista.Rows.Cast(Of DataRow).Single()
        Assert.Equal("JOAO", face("nome"))
        Assert.Equal(New Byte() {9, 9, 9}, CType(face("template"), Byte()))

        Assert.False(Com.ReceberListaDigitaisPessoa(Dados, "101").Erro)
        ' A per-person receive on IdFace tags the stored row as a face.
        Assert.Equal(CInt(Comunicacao.enumTipoBiometria.Face), CInt(Digitais().Rows(0)("tipo_biometria")))

        ' Deleting the face by its code leaves the terminal list empty.
        Assert.False(Com.ApagarDigitais(Dados, {"101 - 0"}).Erro)
        Assert.False(Com.ReceberListaDigitais(Dados, lista).Erro)
        Assert.Empty(lista.Rows)
    End Sub

End Class
