Imports RepIDX

''' <summary>
''' Fingerprints and faces between the clock and the database, and capture, through RepIDX's calls.
''' </summary>
Public Class RepDigitaisTests
    Inherits RelogioTeste

    Private ReadOnly m_digitais As New FuncionariosDigitais
    ''' <summary>
    ''' Base64 of an ASCII text, used as the template on the clock and compared against what gets
    ''' stored.
    ''' </summary>
    Private Shared ReadOnly Template As String = Convert.ToBase64String(Text.Encoding.ASCII.GetBytes("ICRS21abcdef"))

    ''' <summary>
    ''' JOSE's PIS is his clock user id. Linking equipment 1 to company 1 is what the database
    ''' biometric listings depend on.
    ''' </summary>
    Public Sub New()
        IncluirFuncionario("JOSE", "101", pis:="12345678901")
        Inserir("equipamentos_empresas", "equipamento", 1, "empresa_id", 1)
    End Sub

    <Fact>
    Public Sub Digitais_listadas_recebidas_enviadas_e_apagadas()
        ' Doubled braces are literal JSON braces in the interpolated string. The template is tied
        ' to the user by pis.
        Carregar($"{{'rep_users':[{{'id':12345678901,'name':'JOSE','code':101,'password':'','barcode':'','rfid':0,'priv':0}}],'rep_templates':[{{'pis':12345678901,'template':'{Template}'}}]}}")
        Dim lista As New DataTable
        Assert.False(Com.ListarDigitais(lista).Erro)
        Assert.Equal({"12345678901", "JOSE", "1"}, lista.Rows(0).ItemArray.Select(Function(v) v.ToString()))

        ' Receiving by PIS stores the template. ListarBiometrias(False) returns it as the same
        ' Base64 text, coded "PIS - 1".
        Assert.False(Com.ReceberDigitais(New List(Of String) From {"12345678901"}).Erro)
        Dim biometrias = m_digitais.ListarBiometrias(False)
        Assert.Equal(Template, biometrias.Rows.Cast(Of DataRow).Single()("template"))
        Assert.Equal("12345678901 - 1", biometrias.Rows(0)("template_codigo"))

        Assert.False(Com.ApagarDigitais(New List(Of String) From {"12345678901"}).Erro)
        Assert.Empty(NoRelogio("rep_templates"))
        ' Users are cleared too, so EnviarDigitais has to recreate JOSE, with code 101 from his
        ' identifier, along with the template.
        NoRelogio("rep_users").Clear()

        Assert.False(Com.EnviarDigitais(biometrias).Erro)
        Assert.Equal(101, CInt(NoRelogio("rep_users").Single()("code")))
        Assert.Equal(Template, CStr(NoRelogio("rep_templates").Single()("template")))
    End Sub

    <Fact>
    Public Sub Cancelar_interrompe_a_lista()
        ' 500 users with one template each make the listing run long enough to be cancelled part
        ' way.
        For pis = 1 To 500
            NoRelogio("rep_users").Add(New Newtonsoft.Json.Linq.JObject From {{"id", pis}, {"name", "P" & pis}, {"code", pis}, {"password", ""}, {"barcode", ""}, {"rfid", 0}, {"priv", 0}})
            NoRelogio("rep_templates").Add(New Newtonsoft.Json.Linq.JObject From {{"id", pis}, {"pis", pis}, {"template", Template}})
        Next
        Dim lista As New DataTable
        ' ListarDigitais runs on another task. The loop waits until that task has added a first
        ' row or has finished.
        Dim listagem = Threading.Tasks.Task.Run(Function() Com.ListarDigitais(lista))
        While lista.Rows.Count = 0 AndAlso Not listagem.IsCompleted
            Threading.Thread.Sleep(5)
        End While
        ' Cancelling is not an error: the call returns normally with a partial list of between 1
        ' and 499 rows.
        Com.Cancelar()
        Assert.False(listagem.Result.Erro)
        Assert.InRange(lista.Rows.Count, 1, 499)
    End Sub

    <Fact>
    Public Sub Faces_no_iDClass_facial()
        modPRINCIPAL.EhModeloRepiDClass = True
        ' The clock reports facial in its config, and after EnviarFaces the saved configuration of
        ' equipment 1 reads Facial.
        Carregar("{'rep_config':[{'id':1,'facial':true}]}")
        Dim foto = Convert.ToBase64String({1, 2, 3, 4})
        Dim envio As New DataTable
        envio.Columns.Add("documento", GetType(String))
        envio.Columns.Add("template", GetType(String))
        envio.Rows.Add("12345678901", foto)
        Assert.False(Com.EnviarFaces(envio).Erro)
        Assert.Equal(Comunicacao.TipoBiometriaConfiguracao.Facial, New BancoDeDados().ObterConfiguracao(1).TipoBiometria)

        Dim lista As New DataTable
        Assert.False(Com.ListarFaces(lista).Erro)
        ' Faces are listed as document, name, "Face" and the Base64 image.
        Assert.Equal({"12345678901", "JOSE", "Face", foto}, lista.Rows(0).ItemArray.Select(Function(v) v.ToString()))

        ' The first entry's image is fetched from the clock; the second brings its own.
        IncluirFuncionario("CARLA", "102", pis:="23456789012")
        Dim lidas As New List(Of (documento As String, codigoBase64 As String)) From {("12345678901", ""), ("23456789012", Convert.ToBase64String({5, 6}))}
        ' Both entries are stored as facial rows holding the decoded bytes.
        Assert.False(Com.ReceberFaces(lidas).Erro)
        Dim faces = Digitais().Rows.Cast(Of DataRow)
        Assert.All(faces, Sub(face) Assert.Equal(FuncionariosDigitais.BIOMETRIA_FACIAL, CInt(face("tipo_biometria"))))
        Assert.Equal({New Byte() {1, 2, 3, 4}, New Byte() {5, 6}}, faces.Select(Function(face) CType(face("template"), Byte())))

        ' Deleting by document empties rep_faces.
        Assert.False(Com.ApagarFaces(New List(Of String) From {"12345678901"}).Erro)
        Assert.Empty(NoRelogio("rep_faces"))
    End Sub

    <Fact>
    Public Sub Captura_no_FS80_com_o_relogio_e_no_iDBio()
        Dim template As Byte() = Nothing, imagem As Bitmap = Nothing, qualidade As Integer
        Dim templates As New List(Of Byte())
        ' Two captures of the same generated image at angle 0.3 and one at 1.4. FTRSCAN_IMAGE
        ' points the reader at each file.
        For Each angulo In {0.3, 0.3, 1.4}
            Environment.SetEnvironmentVariable("FTRSCAN_IMAGE", ImagemDedo(Pasta & "dedo.pgm", angulo, 120))
            Assert.False(Com.CapturarDigital(template, imagem, qualidade).Erro)
            templates.Add(template)
        Next
        Dim juntado As Byte() = Nothing
        ' Merging captures 0, 1 and 0 succeeds and yields templates(0) unchanged. Bringing in the
        ' 1.4 capture makes the merge fail.
        Assert.False(Com.JuntarTemplates(templates(0), templates(1), templates(0), juntado).Erro)
        Assert.Equal(templates(0), juntado)
        Assert.True(Com.JuntarTemplates(templates(0), templates(1), templates(2), juntado).Erro)

        ' The same image with a last argument of 10 is rejected for quality.
        Environment.SetEnvironmentVariable("FTRSCAN_IMAGE", ImagemDedo(Pasta & "fraco.pgm", 0.3, 10))
        Assert.Equal("Qualidade do template insuficiente.", Com.CapturarDigital(template, imagem, qualidade).MsgErro)

        ' ControlIdHamster = 1 switches capture to the iDBio reader, which reads the file named by
        ' IDBIO_IMAGE. A missing file reports a reader connection failure.
        Inserir("configs", "nome", "ControlIdHamster", "valor", "1")
        Environment.SetEnvironmentVariable("IDBIO_IMAGE", Pasta & "nenhum.pgm")
        Assert.Equal("Falha ao conectar com o leitor biométrico.", Com.CapturarDigital(template, imagem, qualidade).MsgErro)
        Environment.SetEnvironmentVariable("IDBIO_IMAGE", Pasta & "dedo.pgm")
        ' A good iDBio capture gives quality 50 or more, a 120 × 160 image, and a template that
        ' merges with itself.
        Assert.False(Com.CapturarDigital(template, imagem, qualidade).Erro)
        Assert.True(qualidade >= 50)
        Assert.Equal(New Size(120, 160), imagem.Size)
        Assert.False(Com.JuntarTemplates(template, template, template, juntado).Erro)
    End Sub

End Class
