Imports IDAccess

''' <summary>
''' The database rules that the caddig and mandig screens rest on.
''' </summary>
Public Class FuncionariosDigitaisTests

    Private ReadOnly m_digitais As New FuncionariosDigitais
    Private ReadOnly m_funcionario As Integer

    ''' <summary>
    ''' Each test gets a fresh database and the IdAccess model, since the model decides which
    ''' biometric type new rows get.
    ''' </summary>
    Public Sub New()
        LimparBanco()
        modPRINCIPAL.Modelo = Comunicacao.TipoModelo.IdAccess
        m_funcionario = IncluirFuncionario("JOAO", "101")
    End Sub

    ''' <summary>
    ''' Builds a finger record for JOAO whose code is "101 - " plus the finger number, so a repeated
    ''' finger also repeats the code.
    ''' </summary>
    Private Function Nova(dedo As Integer, template As String) As FuncionariosDigitais.stDigital
        Return New FuncionariosDigitais.stDigital With {.FuncionarioID = m_funcionario, .Dedo = CType(dedo, FuncionariosDigitais.TiposDeDedos),
            .Template = Text.Encoding.ASCII.GetBytes(template), .TemplateCodigo = "101 - " & dedo, .Qualidade = 80}
    End Function

    <Fact>
    Public Sub IncluirDigital_grava_e_recusa_o_mesmo_dedo()
        Dim digital = Nova(1, "AAAA")
        Assert.Equal(FuncionariosDigitais.ResultadoGravacaoDigital.OK, m_digitais.IncluirDigital(digital))
        ' A second template for finger 1 is refused and the first row is kept, as the Single below
        ' shows.
        Assert.Equal(FuncionariosDigitais.ResultadoGravacaoDigital.DigitalJaExiste, m_digitais.IncluirDigital(Nova(1, "BBBB")))

        Dim linha = Digitais().Rows.Cast(Of DataRow).Single()
        ' IncluirDigital writes the new row's id back into the value it was given.
        Assert.Equal(CInt(linha("id")), digital.ID)
        Assert.Equal("101 - 1", linha("template_codigo"))
        ' Under IdAccess the row is typed Digital_10X.
        Assert.Equal(CInt(Comunicacao.enumTipoBiometria.Digital_10X), CInt(linha("tipo_biometria")))
        Assert.Equal(80, CInt(linha("template_qualidade")))
    End Sub

    <Fact>
    Public Sub AlterarDigital_substitui_e_diz_quando_nao_existe()
        m_digitais.IncluirDigital(Nova(1, "AAAA"))
        Dim id = CInt(Digitais().Rows(0)("id"))

        Assert.Equal(FuncionariosDigitais.ResultadoGravacaoDigital.OK, m_digitais.AlterarDigital(id, Nova(1, "CCCC")))
        Assert.Equal("CCCC", Text.Encoding.ASCII.GetString(CType(Digitais().Rows(0)("template"), Byte())))
        ' An id one past the only row has no match, so nothing is changed.
        Assert.Equal(FuncionariosDigitais.ResultadoGravacaoDigital.RegistroNaoEncontrado, m_digitais.AlterarDigital(id + 1, Nova(2, "DDDD")))
    End Sub

    <Fact>
    Public Sub Excluir_a_ultima_ou_todas_do_tipo_atual()
        m_digitais.IncluirDigital(Nova(1, "AAAA"))
        m_digitais.IncluirDigital(Nova(2, "BBBB"))
        ' The face is stored under the IdFace model and then IdAccess is restored, so the calls
        ' below act on fingerprints only.
        modPRINCIPAL.Modelo = Comunicacao.TipoModelo.IdFace
        m_digitais.IncluirDigital(Nova(10, "FACE"))
        modPRINCIPAL.Modelo = Comunicacao.TipoModelo.IdAccess

        ' The highest finger of the current type is 2. The face's finger 10 does not count.
        Assert.Equal(2, m_digitais.RetornarUltimaDigital(m_funcionario))
        Assert.Equal(FuncionariosDigitais.ResultadoExclusaoDigital.OK, m_digitais.ExcluirDigital("101 - 2"))
        ' Deleting the same code a second time reports it as not found.
        Assert.Equal(FuncionariosDigitais.ResultadoExclusaoDigital.RegistroNaoEncontrado, m_digitais.ExcluirDigital("101 - 2"))
        Assert.Equal(1, m_digitais.RetornarUltimaDigital(m_funcionario))

        ' Removes only the current type's rows. The face row "101 - 10" stays, and a second call
        ' finds nothing to delete.
        Assert.Equal(FuncionariosDigitais.ResultadoExclusaoDigital.OK, m_digitais.ExcluirTodasDigitais(CStr(m_funcionario)))
        Assert.Equal(0, m_digitais.RetornarUltimaDigital(m_funcionario))
        Assert.Equal("101 - 10", Digitais().Rows.Cast(Of DataRow).Single()("template_codigo"))
        Assert.Equal(FuncionariosDigitais.ResultadoExclusaoDigital.RegistroNaoEncontrado, m_digitais.ExcluirTodasDigitais(CStr(m_funcionario)))
    End Sub

    <Fact>
    Public Sub SalvaDigital_substitui_pelo_codigo_e_pula_quem_nao_existe()
        Dim lista As New DataTable
        lista.Columns.Add("n_identificador", GetType(String))
        lista.Columns.Add("template", GetType(Byte()))
        lista.Columns.Add("dedo", GetType(Integer))
        lista.Columns.Add("template_codigo", GetType(String))
        lista.Columns.Add("template_qualidade", GetType(Integer))
        lista.Rows.Add("101", New Byte() {1, 2}, 1, "101 - 7", 60)
        lista.Rows.Add("999", New Byte() {3, 4}, 1, "999 - 1", 60)

        ' The 999 row has no employee and is skipped. The second call replaces the 101 row by its
        ' code instead of adding one, and a DBNull quality is stored as null.
        m_digitais.SalvaDigital(lista)
        lista.Rows(0)("template") = New Byte() {5, 6}
        lista.Rows(0)("template_qualidade") = DBNull.Value
        m_digitais.SalvaDigital(lista)

        Dim linha = Digitais().Rows.Cast(Of DataRow).Single()
        Assert.Equal(m_funcionario, CInt(linha("funcionario_id")))
        Assert.Equal(New Byte() {5, 6}, CType(linha("template"), Byte()))
        Assert.True(IsDBNull(linha("template_qualidade")))
    End Sub

End Class
