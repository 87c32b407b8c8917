Imports IDAccess

''' <summary>
''' Fingerprint enrolment (caddig: Incluir, Alterar) through Comunicacao as the screen calls it:
''' the reader stand-in reads the finger image that FTRSCAN_IMAGE names.
''' </summary>
Public Class CapturaTests
    Inherits TerminalTeste

    ''' <summary>
    ''' Draws the finger with ImagemDedo into the test folder as a 120 x 160 binary PGM and gives
    ''' back the path that FTRSCAN_IMAGE is to name.
    ''' </summary>
    Private Function Dedo(nome As String, angulo As Double, contraste As Integer) As String
        Return ImagemDedo(Pasta & nome & ".pgm", angulo, contraste)
    End Function

    Private Function Capturar(imagem As String, ByRef bitmap As Bitmap) As Comunicacao.ResultadoTemplate
        Environment.SetEnvironmentVariable("FTRSCAN_IMAGE", imagem)
        Dim template As Comunicacao.ResultadoTemplate = Nothing
        Dim retorno = Com.CapturarDigital(Dados, template, bitmap)
        ' A failed capture stops the test here, with the call's own message as the reason.
        Assert.False(retorno.Erro, retorno.MsgErro)
        Return template
    End Function

    <Fact>
    Public Sub Tres_capturas_do_mesmo_dedo_sao_aceitas()
        Dim imagem = Dedo("polegar", 0.3, 120)
        Dim bitmap As Bitmap = Nothing
        Dim templates As New List(Of Byte())
        For i = 1 To 3
            Dim resultado = Capturar(imagem, bitmap)
            Assert.True(resultado.Qualidade >= 50)
            templates.Add(Convert.FromBase64String(resultado.Template))
        Next
        ' The bitmap keeps the 120 x 160 size that ImagemDedo draws.
        Assert.Equal(New Size(120, 160), bitmap.Size)
        Assert.False(Com.MergeTemplate(Dados, templates).Erro)
    End Sub

    <Fact>
    Public Sub Incluir_salva_a_melhor_das_tres_capturas_que_ficaram()
        Dim forte = Dedo("forte", 0.3, 120), media = Dedo("media", 0.3, 40)
        ' Both images use the same angle, with contrast 120 against 40, so only their quality
        ' differs; Nothing is passed because the bitmap is not checked.
        Dim qualidadeMedia = Capturar(media, Nothing).Qualidade
        Assert.True(qualidadeMedia < Capturar(forte, Nothing).Qualidade)
        EscreverArquivo(Pasta & "000001.cfg", "127.0.0.1", CStr(Dados.Porta), "255.0.0.0", "127.0.0.1", "admin", "admin")
        modPRINCIPAL.FuncionarioIDBio = IncluirFuncionario("JOAO", "101")
        modPRINCIPAL.m_silence = True
        Using tela As New frmFUNCIONARIO_DIGITAIS
            tela.Show()
            tela.btnINCLUIR.PerformClick()
            Environment.SetEnvironmentVariable("FTRSCAN_IMAGE", forte)
            ' This strong capture is wiped by btnAPAGAR_TODAS, so the single row saved must carry
            ' the medium quality; if the strong capture had survived, its higher quality would
            ' show up instead.
            tela.cmdCAPTURAR.PerformClick()
            tela.btnAPAGAR_TODAS.PerformClick()
            Environment.SetEnvironmentVariable("FTRSCAN_IMAGE", media)
            For i = 1 To 3
                tela.cmdCAPTURAR.PerformClick()
            Next
            tela.cmdCAP_OK.PerformClick()
        End Using
        Assert.Equal(qualidadeMedia, CInt(Digitais().Rows.Cast(Of DataRow).Single()("template_qualidade")))
    End Sub

    <Fact>
    Public Sub Dedos_diferentes_imagem_fraca_e_sem_imagem_sao_recusados()
        Dim bitmap As Bitmap = Nothing
        ' Finger b's ridges lie 1.1 radians, about 63 degrees, away from those of a and c, so the
        ' three templates must not merge.
        Dim templates = {Capturar(Dedo("a", 0.3, 120), bitmap), Capturar(Dedo("b", 1.4, 120), bitmap), Capturar(Dedo("c", 0.3, 120), bitmap)}
        Dim retorno = Com.MergeTemplate(Dados, templates.Select(Function(t) Convert.FromBase64String(t.Template)).ToList())
        Assert.True(retorno.Erro)
        Assert.Equal("Digitais informadas são diferentes.", retorno.MsgErro)

        Assert.True(Capturar(Dedo("fraca", 0.3, 10), bitmap).Qualidade < 50)

        ' A path with no file behind it makes the capture itself fail.
        Environment.SetEnvironmentVariable("FTRSCAN_IMAGE", Pasta & "nenhuma.pgm")
        retorno = Com.CapturarDigital(Dados, Nothing, bitmap)
        Assert.Equal("Não foi possível capturar digital.", retorno.MsgErro)
    End Sub

End Class
