Imports System.IO
Imports RepIDX

''' <summary>
''' EnviarFuncionarios from fun_sai.txt, to the clock or to a USB folder, and the rules it checks.
''' </summary>
Public Class RepFuncionariosTests
    Inherits RelogioTeste

    <Fact>
    Public Sub Enviar_ao_relogio_com_exclusoes()
        ' MARIA's identifier is padded to 20 with leading spaces and still arrives as 102. JOSÉ is
        ' sent without the accent.
        EscreverFuncionarios(LinhaFuncionario("101", "JOSÉ", "12345678901", "S", senha:="1234"), LinhaFuncionario("102".PadLeft(20), "MARIA", "10987654321"))
        Assert.False(Com.EnviarFuncionarios().Erro)
        Assert.Equal(102, CInt(NoRelogio("rep_users").Single(Function(u) CLng(u("id")) = 10987654321)("rfid")))
        Dim jose = NoRelogio("rep_users").Single(Function(u) CLng(u("id")) = 12345678901)
        Assert.Equal("JOSE", CStr(jose("name")))
        Assert.Equal(101, CInt(jose("code")))
        Assert.Equal("1234", CStr(jose("password")))
        ' The barcode is the identifier padded to 10 digits, and rfid also takes the identifier.
        Assert.Equal("0000000101", CStr(jose("barcode")))
        Assert.Equal(101, CInt(jose("rfid")))
        Assert.Equal(1, CInt(jose("priv")))

        ' The exclusion line removes JOSE. ANA was never on the clock, causes no error, and does
        ' not appear in envio_ok.txt, which lists only JOSE's document.
        EscreverFuncionarios(LinhaFuncionario("101", "JOSE", "12345678901", exclusao:="E"), LinhaFuncionario("103", "ANA", "55555555555", exclusao:="E"))
        Assert.False(New Comunicacao(1).EnviarFuncionarios().Erro)
        Assert.Equal({10987654321L}, NoRelogio("rep_users").Select(Function(u) CLng(u("id"))))
        Assert.Equal({"12345678901"}, File.ReadAllLines(Pasta & "envio_ok.txt"))
    End Sub

    <Fact>
    Public Sub Provisorio_como_barras_ou_RFID_e_teclado_bloqueado()
        ' Provisional number 12345678 sent as a barcode is padded to "0012345678", while rfid
        ' stays the identifier.
        EscreverFuncionarios(LinhaFuncionario("101", "JOSE", "12345678901", provisorio:="12345678"))
        Com.Configuracao.NumeroProvisorio = Comunicacao.NProvisorio.EnviarComoBarras
        Assert.False(Com.EnviarFuncionarios().Erro)
        Assert.Equal("0012345678", CStr(NoRelogio("rep_users").Single()("barcode")))
        Assert.Equal(101, CInt(NoRelogio("rep_users").Single()("rfid")))

        ' A second send for the same PIS updates the one user instead of adding another.
        Dim outra = New Comunicacao(1)
        outra.Configuracao.NumeroProvisorio = Comunicacao.NProvisorio.EnviarComoRFID
        outra.Configuracao.BloquearRegistroPorTeclado = True
        Assert.False(outra.EnviarFuncionarios().Erro)
        Dim usuario = NoRelogio("rep_users").Single()
        ' Sent as RFID, 12345678 splits into its first three and last five digits, 123 and 45678,
        ' packed as 123 × 65536 + 45678. The barcode falls back to the identifier, and keyboard
        ' blocking sets code 0.
        Assert.Equal(123 * 65536 + 45678, CInt(usuario("rfid")))
        Assert.Equal("0000000101", CStr(usuario("barcode")))
        Assert.Equal(0, CInt(usuario("code")))
    End Sub

    <Theory>
    <InlineData("101", "12345678900", True, "Não foi possível enviar funcionários, pois existem CPFs inválidos.")>
    <InlineData("101", "1234567890123", False, "Pessoas com número PIS maior do que o esperado pelo equipamento: 1234567890123")>
    <InlineData("1A1", "12345678901", False, "Não foi possível enviar funcionários. O N° Identificador deve conter somente números positivos")>
    Public Sub Recusas_de_CPF_documento_e_identificador(identificador As String, documento As String, portaria671 As Boolean, mensagem As String)
        ' The three cases are a CPF whose check fails under portaria 671, a 13-digit PIS, and a
        ' letter in the identifier. Each one refuses the whole send and leaves rep_users empty.
        ' The mixed-case config name still switches CPF checking on.
        If portaria671 Then Inserir("configs", "nome", "UsaPortaria671", "valor", "1")
        EscreverFuncionarios(LinhaFuncionario(identificador, "JOSE", documento))
        Dim retorno = Com.EnviarFuncionarios()
        Assert.True(retorno.Erro)
        Assert.StartsWith(mensagem, retorno.MsgErro)
        Assert.Empty(NoRelogio("rep_users"))
    End Sub

    <Fact>
    Public Sub CPF_valido_sob_a_portaria_671()
        Inserir("configs", "nome", "USAPORTARIA671", "valor", "1")
        ' A formatted CPF is accepted and sent as the user id with digits only.
        EscreverFuncionarios(LinhaFuncionario("101", "JOSE", "529.982.247-25"))
        Assert.False(Com.EnviarFuncionarios().Erro)
        Assert.Equal(52998224725L, CLng(NoRelogio("rep_users").Single()("id")))
    End Sub

    <Fact>
    Public Sub Enviar_para_pendrive()
        Dim pendrive = Pasta & "usb" & Path.DirectorySeparatorChar
        Directory.CreateDirectory(pendrive)
        EscreverFuncionarios(LinhaFuncionario("101", "JOSE", "12345678901"), LinhaFuncionario("102", "MARIA", "10987654321", exclusao:="E"))
        ' Writing to a folder: usuarios.dat starts with a count of 1, since the exclusion line is
        ' not written. Then come the PIS as a UInt64 and the name as a length-prefixed string.
        Assert.False(Com.EnviarFuncionarios(pendrive, 1).Erro)

        Using leitor As New BinaryReader(File.OpenRead(pendrive & "usuarios.dat"))
            Assert.Equal(1, leitor.ReadInt32())
            Assert.Equal(12345678901UL, leitor.ReadUInt64())
            Assert.Equal("JOSE", leitor.ReadString())
        End Using
        ' There are no templates, so no digitais.dat is written. envio_ok.txt still lists both
        ' documents, and the clock is not touched.
        Assert.False(File.Exists(pendrive & "digitais.dat"))
        Assert.Equal({"12345678901", "10987654321"}, File.ReadAllLines(Pasta & "envio_ok.txt"))
        Assert.Empty(NoRelogio("rep_users"))
    End Sub

End Class
