Imports RepIDX

''' <summary>
''' RepIDX's FuncionariosDigitais: the database rules that the larger program calls.
''' </summary>
Public Class RepFuncionariosDigitaisTests
    Private ReadOnly m_digitais As New FuncionariosDigitais
    Private ReadOnly m_jose As Integer

    ''' <summary>
    ''' Linking equipment 1 to company 1 lets ListarBiometrias see these employees. JOSE has both a
    ''' PIS and a formatted CPF.
    ''' </summary>
    Public Sub New()
        LimparBanco()
        modPRINCIPAL._numeroEquipamento = 1
        m_jose = IncluirFuncionario("JOSE", "101", pis:="12345678901", cpf:="529.982.247-25")
        IncluirFuncionario("ANA", "102", pis:="10987654321")
        Inserir("equipamentos_empresas", "equipamento", 1, "empresa_id", 1)
    End Sub

    ''' <summary>
    ''' Template bytes are "ICRS21" plus the code, so each code gives distinct bytes.
    ''' </summary>
    Private Function Nova(codigo As String, dedo As Integer) As FuncionariosDigitais.DadosDigital
        Return New FuncionariosDigitais.DadosDigital With {.FuncionarioID = m_jose, .TemplateCodigo = codigo,
            .Dedo = CType(dedo, FuncionariosDigitais.TiposDeDedos), .Template = Text.Encoding.ASCII.GetBytes("ICRS21" & codigo), .Qualidade = 70}
    End Function

    <Fact>
    Public Sub Incluir_alterar_localizar_e_excluir_digitais()
        Assert.Equal(FuncionariosDigitais.ResultadoGravacaoDigital.OK, m_digitais.IncluirDigital(Nova("101 - 1", 1)))
        ' Here the refusal follows the code: the same "101 - 1" with a different finger is still a
        ' duplicate.
        Assert.Equal(FuncionariosDigitais.ResultadoGravacaoDigital.DigitalJaExiste, m_digitais.IncluirDigital(Nova("101 - 1", 2)))
        m_digitais.IncluirDigital(Nova("101 - 2", 2))
        Assert.Equal(2, m_digitais.RetornarUltimaDigital(m_jose))

        ' RetornarID gives the id used below. After the change to finger 3, the record reads back
        ' as IndicadorDireito.
        Dim id = m_digitais.RetornarID()
        Assert.Equal(FuncionariosDigitais.ResultadoGravacaoDigital.OK, m_digitais.AlterarDigital(id, Nova("101 - 3", 3)))
        Dim lida As New FuncionariosDigitais.DadosDigital
        Assert.True(m_digitais.LocalizarDigital(id, lida))
        Assert.Equal(FuncionariosDigitais.TiposDeDedos.IndicadorDireito, lida.Dedo)
        ' id + 1 matches no row.
        Assert.Equal(FuncionariosDigitais.ResultadoGravacaoDigital.RegistroNaoEncontrado, m_digitais.AlterarDigital(id + 1, Nova("x", 1)))

        ' Deleting by code a second time finds nothing, and afterwards the record can no longer be
        ' located.
        Assert.Equal(FuncionariosDigitais.ResultadoExclusaoDigital.OK, m_digitais.ExcluirBiometria("101 - 3", 3))
        Assert.Equal(FuncionariosDigitais.ResultadoExclusaoDigital.RegistroNaoEncontrado, m_digitais.ExcluirBiometria("101 - 3", 3))
        Assert.False(m_digitais.LocalizarDigital(id, lida))
    End Sub

    <Fact>
    Public Sub Salvar_listar_e_excluir_todas_so_digitais()
        Dim tabela As New DataTable
        tabela.Columns.Add("documento", GetType(String))
        tabela.Columns.Add("template", GetType(Byte()))
        tabela.Columns.Add("dedo", GetType(Integer))
        tabela.Rows.Add("12345678901", Text.Encoding.ASCII.GetBytes("texto"), 1)
        tabela.Rows.Add("12345678901", New Byte() {1, 2, 3, 4, 5, 6, 7, 8}, 10)
        tabela.Rows.Add("99999999999", New Byte() {3}, 1)
        ' Rows are matched by document, so 99999999999 has no employee and is skipped. Saving
        ' twice adds no duplicate, since only one fingerprint is listed.
        m_digitais.SalvarBiometria(tabela)
        m_digitais.SalvarBiometria(tabela)

        Dim digitais = m_digitais.ListarBiometrias(False)
        ' The stored bytes come back as text, and finger 1 reads as the letter "A". Finger 10 is
        ' listed among the faces as "Face".
        Assert.Equal({"texto"}, digitais.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("template"))))
        Assert.Equal("A", digitais.Rows(0)("dedoLetra"))
        Assert.Equal("Face", m_digitais.ListarBiometrias(True).Rows(0)("dedoLetra"))

        ' ExcluirTodasDigitais removes fingerprints only; the face stays.
        Assert.Equal(FuncionariosDigitais.ResultadoExclusaoDigital.OK, m_digitais.ExcluirTodasDigitais(CStr(m_jose)))
        Assert.Empty(m_digitais.ListarBiometrias(False).Rows)
        Assert.Single(m_digitais.ListarBiometrias(True).Rows)

        Dim conn = Conexao()
        ' Once the equipment–company links are gone, the face is no longer listed.
        conn.Inicia_Delete("equipamentos_empresas")
        conn.Atualiza()
        Assert.Empty(m_digitais.ListarBiometrias(True).Rows)
    End Sub

    <Fact>
    Public Sub Documento_por_PIS_ou_CPF_da_portaria_671()
        ' Without the portaria 671 setting only the PIS counts as a document; the bare CPF digits
        ' do not.
        Assert.True(m_digitais.VerificarDocumento("12345678901"))
        Assert.Equal(m_jose, m_digitais.RetornarIdFuncionario("12345678901"))
        Assert.False(m_digitais.VerificarDocumento("52998224725"))

        Inserir("configs", "nome", "USAPORTARIA671", "valor", "1")
        ' With the setting on, the bare digits pass the check, yet the id lookup matches only the
        ' CPF as stored, with its punctuation.
        Assert.True(m_digitais.VerificarDocumento("52998224725"))
        Assert.Equal(0, m_digitais.RetornarIdFuncionario("52998224725"))
        Assert.Equal(m_jose, m_digitais.RetornarIdFuncionario("529.982.247-25"))
    End Sub

End Class
