' Stand-in for Control iD's SDK: RepCid, one REP iDX or iDClass time clock. The clock is a device: its
' memory (users by document, templates, faces, punch records numbered by NSR, the employer, the
' daylight-saving period, the clock's time, the paper counters) is kept in the terminal stand-in
' (stubs/Terminal), reached at the IP and port of the settings whatever scheme a URL names. An iDX
' opens its session with the communication key, an iDClass with its login and password.
Imports Newtonsoft.Json.Linq

Public Class RepCid

    Public Enum ErrosRep
        OK = 1
        ErroConexao = 2
        ErroAutenticacao = 3
        ErroNaoOcioso = 4
        ErroOutro = 5
    End Enum

    Public Property ConnectTimeout As Integer = 10000
    Public Property iDClassLogin As String
    Public Property iDClassPassword As String
    Public Property iDClassSession As String
    Public Property VersaoFW As String
    Public Property IsFacial As Boolean?

    Private m_endereco As String
    Private m_usuarios As New Queue(Of JObject)
    Private m_templates As New Queue(Of JObject)
    Private m_registros As New Queue(Of JObject)

#Region "Conexão"

    Public Function Conectar(ip As String, porta As Integer, chave As UInteger) As ErrosRep
        Return Entrar($"http://{ip}:{porta}/", New JObject From {{"key", chave}})
    End Function

    Public Function iDClass_Conectar(url As String, login As String, senha As String, porta As Integer) As ErrosRep
        Dim endereco As New Uri(url)
        Return Entrar($"http://{endereco.Host}:{endereco.Port}/", New JObject From {{"login", login}, {"password", senha}})
    End Function

    Private Function Entrar(endereco As String, credenciais As JObject) As ErrosRep
        m_endereco = endereco
        Try
            iDClassSession = CStr(Requisicao.Enviar(endereco & "login.fcgi", credenciais, ConnectTimeout)("session"))
        Catch ex As Net.WebException When ex.Response IsNot Nothing
            Return ErrosRep.ErroAutenticacao
        Catch ex As Net.WebException
            Return ErrosRep.ErroConexao
        End Try
        VersaoFW = CStr(Chamar("system_information")("version"))
        IsFacial = CBool(Chamar("get_system_information")("Facial"))
        Return ErrosRep.OK
    End Function

    Public Sub Desconectar()
        If iDClassSession Is Nothing Then Return
        Try
            Chamar("logout")
        Catch ex As Net.WebException
        End Try
        iDClassSession = Nothing
    End Sub

#End Region

#Region "Relógio"

    Public Sub GravarDataHora(dataHora As DateTime)
        Chamar("set_system_time", New JObject From {{"day", dataHora.Day}, {"month", dataHora.Month}, {"year", dataHora.Year},
                                                     {"hour", dataHora.Hour}, {"minute", dataHora.Minute}, {"second", dataHora.Second}})
    End Sub

    ''' <summary>
    ''' All zeros clear the daylight-saving period.
    ''' </summary>
    Public Sub GravarConfigHVerao(anoInicio As Integer, mesInicio As Integer, diaInicio As Integer, anoFim As Integer, mesFim As Integer, diaFim As Integer, ByRef sucesso As Boolean)
        Dim inicio = If(anoInicio = 0, Nothing, New Date(anoInicio, mesInicio, diaInicio).ToString("yyyy-MM-dd"))
        Dim fim = If(anoFim = 0, Nothing, New Date(anoFim, mesFim, diaFim).ToString("yyyy-MM-dd"))
        Gravar("rep_config", New JObject From {{"id", 1}, {"dst_start", inicio}, {"dst_end", fim}})
        sucesso = True
    End Sub

    ''' <summary>
    ''' Paper in tenths of a metre, time switched on in minutes, and the last NSR.
    ''' </summary>
    Public Function LerInfo(ByRef serial As String, ByRef tamanhoBobina As UInteger, ByRef restanteBobina As UInteger, ByRef tempoLigado As UInteger,
                            ByRef cortes As UInteger, ByRef papelAcumulado As UInteger, ByRef nsr As UInteger) As Boolean
        Dim info = Chamar("get_system_information")
        serial = CStr(info("Serial"))
        tamanhoBobina = CUInt(info("CoilSize"))
        restanteBobina = CUInt(info("CoilPaper"))
        tempoLigado = CUInt(CLng(info("UpTime")) * 60)
        cortes = CUInt(info("Cuts"))
        papelAcumulado = CUInt(info("TotalPaper"))
        nsr = CUInt(info("LastNSR"))
        Return True
    End Function

    Public Sub GravarEmpregador(documento As String, tipoDocumento As Integer, cei As String, razaoSocial As String, local As String, ByRef sucesso As Boolean)
        Gravar("rep_empregador", New JObject From {{"id", 1}, {"document", documento}, {"type", tipoDocumento}, {"cei", cei}, {"name", razaoSocial}, {"address", local}})
        sucesso = True
    End Sub

    ''' <summary>
    ''' Punch records from nsrInicial on, read one by one by LerAFD.
    ''' </summary>
    Public Sub BuscarAFD(nsrInicial As Integer, comAssinatura As Boolean)
        m_registros = New Queue(Of JObject)(Carregar("rep_afd", New JObject From {{"id", New JObject From {{">=", nsrInicial}}}}).OrderBy(Function(r) CLng(r("id"))))
    End Sub

    ''' <summary>
    ''' One AFD line: NSR (9 digits), type (1), ddMMyyyy, HHmm, document (12 digits).
    ''' </summary>
    Public Function LerAFD(ByRef linha As String) As Boolean
        If m_registros.Count = 0 Then Return False
        Dim registro = m_registros.Dequeue()
        linha = CLng(registro("id")).ToString("000000000") & If(CStr(registro("type")), "3") & CStr(registro("date")) & CStr(registro("hour")) & CStr(registro("pis")).PadLeft(12, "0"c)
        Return True
    End Function

    Public Function ExtractTemplate(imagem As Byte(), largura As Integer, altura As Integer, ByRef template As Byte()) As Boolean
        Try
            Dim resultado = Requisicao.Enviar($"{m_endereco}template_extract.fcgi?session={iDClassSession}&width={largura}&height={altura}", imagem, ConnectTimeout)
            template = Convert.FromBase64String(CStr(resultado("template")))
            RestJSON.LastQuality = CInt(resultado("quality"))
            Return True
        Catch ex As Net.WebException
            Return False
        End Try
    End Function

    Public Function JoinTemplates(template1 As Byte(), template2 As Byte(), template3 As Byte(), ByRef juntado As Byte()) As Boolean
        Try
            Dim resultado = Requisicao.Enviar($"{m_endereco}template_match.fcgi?session={iDClassSession}&size0={template1.Length}&size1={template2.Length}&size2={template3.Length}",
                                              template1.Concat(template2).Concat(template3).ToArray(), ConnectTimeout)
            juntado = Convert.FromBase64String(CStr(resultado("template")))
            Return True
        Catch ex As Net.WebException
            Return False
        End Try
    End Function

#End Region

#Region "Usuários e biometrias"

    Public Sub GravarUsuario(pis As Long, nome As String, codigo As Integer, senha As String, barras As String, rfid As UInteger, privilegio As Integer, ByRef sucesso As Boolean)
        sucesso = GravarPessoa(pis, nome, codigo, senha, barras, rfid, privilegio)
    End Sub

    Public Sub iDClass_GravarUsuario(pis As Long, nome As String, codigo As Long, numeroId As Integer, senha As String, barras As String, rfid As UInteger,
                                     privilegio As Integer, templates As String(), ByRef sucesso As Boolean)
        sucesso = GravarPessoa(pis, nome, codigo, senha, barras, rfid, privilegio)
    End Sub

    Public Sub iDClassFacial_GravarUsuario(pis As Long, nome As String, numeroId As Integer, senha As String, codigo As Long, rfid As UInteger, privilegio As Integer,
                                           imagem As String, dataImagem As Integer, substituir As Boolean, ByRef mensagemErro As String, ByRef sucesso As Boolean, ByRef sucessoImagem As Boolean)
        sucesso = GravarPessoa(pis, nome, codigo, senha, CStr(codigo), rfid, privilegio)
        sucessoImagem = String.IsNullOrEmpty(imagem) OrElse iDClassFacial_CadastrarImagemB64(pis, imagem, rfid, mensagemErro, substituir)
    End Sub

    Private Function GravarPessoa(pis As Long, nome As String, codigo As Long, senha As String, barras As String, rfid As UInteger, privilegio As Integer) As Boolean
        Gravar("rep_users", New JObject From {{"id", pis}, {"name", nome}, {"code", codigo}, {"password", senha}, {"barcode", barras}, {"rfid", rfid}, {"priv", privilegio}})
        Return True
    End Function

    Public Function LerDadosUsuario(pis As Long, ByRef nome As String, ByRef codigo As Integer, ByRef senha As String, ByRef barras As String, ByRef rfid As UInteger, ByRef privilegio As Integer) As Boolean
        Dim usuario = Carregar("rep_users", New JObject From {{"id", pis}}).FirstOrDefault()
        If usuario Is Nothing Then Return False
        nome = CStr(usuario("name"))
        codigo = CInt(usuario("code"))
        senha = CStr(usuario("password"))
        barras = CStr(usuario("barcode"))
        rfid = CUInt(usuario("rfid"))
        privilegio = CInt(usuario("priv"))
        Return True
    End Function

    Public Function iDClassFacial_LerDadosUsuario(pis As Long, ByRef nome As String, ByRef modo As Long, ByRef numeroId As Integer, ByRef senha As String,
                                                  ByRef barras As UInteger, ByRef perfil As Integer, ByRef master As Boolean, ByRef cartao As UInteger) As Boolean
        Dim barrasTexto As String = Nothing
        Dim privilegio As Integer
        If Not LerDadosUsuario(pis, nome, numeroId, senha, barrasTexto, cartao, privilegio) Then Return False
        UInteger.TryParse(barrasTexto, barras)
        master = privilegio = 1
        Return True
    End Function

    Public Sub RemoverUsuario(pis As Long, ByRef sucesso As Boolean)
        sucesso = Apagar("rep_users", New JObject From {{"id", pis}}) > 0
        Apagar("rep_templates", New JObject From {{"pis", pis}})
        Apagar("rep_faces", New JObject From {{"id", pis}})
    End Sub

    Public Function CarregarUsuarios(comDigitais As Boolean, ByRef quantidade As Integer) As Boolean
        m_usuarios = New Queue(Of JObject)(Carregar("rep_users", Nothing))
        quantidade = m_usuarios.Count
        Return True
    End Function

    Public Function LerUsuario(ByRef pis As Long, ByRef nome As String, ByRef codigo As Integer, ByRef senha As String, ByRef cartao As String,
                               ByRef barras As UInteger, ByRef perfil As Integer, ByRef master As Integer) As Boolean
        If m_usuarios.Count = 0 Then Return False
        Dim usuario = m_usuarios.Dequeue()
        pis = CLng(usuario("id"))
        nome = CStr(usuario("name"))
        codigo = CInt(usuario("code"))
        senha = CStr(usuario("password"))
        cartao = CStr(usuario("rfid"))
        UInteger.TryParse(CStr(usuario("barcode")), barras)
        master = CInt(usuario("priv"))
        Return True
    End Function

    Public Function iDClassFacial_CarregarUsuarios(ByRef quantidade As Integer) As Boolean
        Return CarregarUsuarios(False, quantidade)
    End Function

    Public Function iDClassFacial_LerUsuario(ByRef pis As Long, ByRef nome As String, ByRef modo As Long, ByRef numeroId As Integer, ByRef senha As String,
                                            ByRef barras As UInteger, ByRef perfil As Integer, ByRef master As Boolean) As Boolean
        Dim cartao As String = Nothing
        Dim privilegio As Integer
        If Not LerUsuario(pis, nome, numeroId, senha, cartao, barras, perfil, privilegio) Then Return False
        master = privilegio = 1
        Return True
    End Function

    Public Function CarregarTemplatesUsuario(pis As Long, ByRef quantidade As Integer) As Boolean
        m_templates = New Queue(Of JObject)(Carregar("rep_templates", New JObject From {{"pis", pis}}))
        quantidade = m_templates.Count
        Return True
    End Function

    Public Function LerTemplateStr(ByRef template As String) As Boolean
        If m_templates.Count = 0 Then Return False
        template = CStr(m_templates.Dequeue()("template"))
        Return True
    End Function

    Public Sub GravarTemplateUsuarioStr(pis As Long, template As String, ByRef sucesso As Boolean)
        sucesso = Carregar("rep_users", New JObject From {{"id", pis}}).Any()
        If sucesso Then Chamar("create_objects", New JObject From {{"object", "rep_templates"}, {"values", New JArray(New JObject From {{"pis", pis}, {"template", template}})}})
    End Sub

    Public Sub ApagarTemplatesUsuario(pis As Long, ByRef sucesso As Boolean)
        Apagar("rep_templates", New JObject From {{"pis", pis}})
        sucesso = True
    End Sub

    Public Sub iDClassFacial_ResgatarImagemB64(pis As Long, ByRef imagem As String, ByRef sucesso As Boolean?)
        Dim face = Carregar("rep_faces", New JObject From {{"id", pis}}).FirstOrDefault()
        sucesso = face IsNot Nothing
        imagem = If(face Is Nothing, "", CStr(face("image")))
    End Sub

    Public Function iDClassFacial_RemoverImagem(pis As Long) As Boolean
        Apagar("rep_faces", New JObject From {{"id", pis}})
        Return True
    End Function

    Public Function iDClassFacial_CadastrarImagemB64(pis As Long, imagem As String, cartao As UInteger, ByRef mensagemErro As String, substituir As Boolean) As Boolean
        If Not Carregar("rep_users", New JObject From {{"id", pis}}).Any() Then
            mensagemErro = "Usuário não cadastrado no equipamento."
            Return False
        End If
        Gravar("rep_faces", New JObject From {{"id", pis}, {"image", imagem}})
        Return True
    End Function

#End Region

#Region "Chamadas ao relógio"

    Private Function Chamar(metodo As String, Optional corpo As JObject = Nothing) As JObject
        Return Requisicao.Enviar($"{m_endereco}{metodo}.fcgi?session={iDClassSession}", If(corpo, New JObject), ConnectTimeout)
    End Function

    Private Function Carregar(objeto As String, condicao As JObject) As List(Of JObject)
        Dim pedido As New JObject From {{"object", objeto}}
        If condicao IsNot Nothing Then pedido("where") = New JObject From {{objeto, condicao}}
        Return Chamar("load_objects", pedido)(objeto).Children(Of JObject)().ToList()
    End Function

    ''' <summary>
    ''' Creates the object, or changes it when one with its id is there.
    ''' </summary>
    Private Sub Gravar(objeto As String, valores As JObject)
        Dim condicao As New JObject From {{"id", valores("id")}}
        If Carregar(objeto, condicao).Any() Then
            Chamar("modify_objects", New JObject From {{"object", objeto}, {"values", valores}, {"where", New JObject From {{objeto, condicao}}}})
        Else
            Chamar("create_objects", New JObject From {{"object", objeto}, {"values", New JArray(valores)}})
        End If
    End Sub

    Private Function Apagar(objeto As String, condicao As JObject) As Integer
        Return CInt(Chamar("destroy_objects", New JObject From {{"object", objeto}, {"where", New JObject From {{objeto, condicao}}}})("changes"))
    End Function

#End Region

End Class
