Imports Newtonsoft
Imports System.IO
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Public Class Comunicacao
#Region "Variáveis privadas de constantes"

    Private Const CRIAR_SESSAO As String = "login.fcgi"
    Private Const ENCERRAR_SESSAO As String = "logout.fcgi?session="
    Private Const ENVIAR_CONFIGURACOES As String = "set_system_network.fcgi?session="
    Private Const RECEBER_CONFIGURACOES As String = "system_information.fcgi?session="
    Private Const ENVIAR_DATA_HORA As String = "set_system_time.fcgi?session="
    Private Const OBJETO_PESSOAS As String = "users"
    Private Const OBJETO_CARTOES As String = "cards"
    Private Const OBJETO_ACESSOS As String = "access_logs"
    Private Const OBJETO_DIGITAIS As String = "templates"
    Private Const OBJETO_REGRA_ACESSO As String = "access_rules"
    Private Const OBJETO_REGRA_ACESSO_PESSOA As String = "user_access_rules"
    Private Const OBJETO_REGRA_ACESSO_HORARIO As String = "access_rule_time_zones"
    Private Const OBJETO_REGRA_PRIVILEGIO_USUARIO As String = "user_roles"
    Private Const CRIAR_OBJETO As String = "create_objects.fcgi?session="
    Private Const CARREGAR_OBJETO As String = "load_objects.fcgi?session="
    Private Const ALTERAR_OBJETO As String = "modify_objects.fcgi?session="
    Private Const REMOVER_OBJETO As String = "destroy_objects.fcgi?session="
    Private Const EXTRAIR_TEMPLATE As String = "template_extract.fcgi?session="
    Private Const COMPARAR_TEMPLATE As String = "template_match.fcgi?session="
    Private Const OBJETO_GRUPOS_USUARIOS As String = "user_groups"
    Private Const OBJETO_PORTAIS_REGRAS_ACESSO As String = "portal_access_rules"
    Private Const CRIAR_SENHA_PESSOA As String = "user_hash_password.fcgi?session="
    Private Const USER_DESTROY_IMAGE As String = "user_destroy_image.fcgi?session="
    Private Const USER_GET_IMAGE As String = "user_get_image.fcgi?session="
    Private Const USER_LIST_IMAGES As String = "user_list_images.fcgi?session="
    Private Const USER_SET_IMAGE_LIST As String = "user_set_image_list.fcgi?session="
    Private Const USER_GET_IMAGE_LIST As String = "user_get_image_list.fcgi?session="
    Private Const PRIVILEGIO_MASTER = 1

#End Region

#Region "Enumeradores"

    Private Enum TipoAcessoJson As Integer
        <System.ComponentModel.Description("Equipamento Inválido")>
        EquipamentoInvalido = 1
        <System.ComponentModel.Description("Parâmetros de Regra de Identificação Inválidos")>
        ParametroRegraIdentificarInvalido = 2
        <System.ComponentModel.Description("Não Identificado")>
        NaoIdentificado = 3
        <System.ComponentModel.Description("Identificação Pendente")>
        IdentificacaoPendente = 4
        <System.ComponentModel.Description("Timeout na Identificação")>
        TimeoutIdentificacao = 5
        <System.ComponentModel.Description("Acesso Negado")>
        AcessoNegado = 6
        <System.ComponentModel.Description("Acesso Autorizado")>
        AcessoAutorizado = 7
        <System.ComponentModel.Description("Acesso Pendente")>
        AcessoPendente = 8
    End Enum

    Public Enum TipoModelo As Byte
        IdAccess
        IdFlex
        IdFace
        RepIdx
    End Enum

    ''' <summary>
    ''' Stored in funcionarios_digitais.tipo_biometria; RepIDX keeps its fingerprints as 15 and faces as 16.
    ''' </summary>
    Public Enum enumTipoBiometria As Integer
        Digital_10X = 14
        Digital_1X = 15
        Face = 16
    End Enum

#End Region

#Region "Variáveis Privadas"

    Private m_traducao As New Secullum.Traducao.Traducao
    Private m_registrosOffline As New List(Of Marcacao)
    Private m_bancoDeDados As New BancoDeDados

#End Region

#Region "Classes Públicas"

    Public Class ConfiguracaoIdAccess

        Public Property Ip As String
        Public Property Porta As Integer
        Public Property MascaraSubRede As String
        Public Property Gateway As String
        Public Property Usuario As String
        Public Property Senha As String
        Public Property UltimoIdRegistrosOffline As Long
        Public Property SessaoWebService As String
        Public Property UsarNumeroProvisorio As Boolean

    End Class

    Public Class RetornoComunicacao
        Public Property Erro As Boolean
        Public Property MsgErro As String
    End Class

#End Region

#Region "Classes Privadas"

    Private Class RespostaRequisicao

        Public Sub New(ByVal codigoHttp As Net.HttpStatusCode, ByVal conteudo As String)
            Me.CodigoHttp = codigoHttp
            Me.Conteudo = conteudo
        End Sub

        Public Property CodigoHttp As Net.HttpStatusCode
        Public Property Conteudo As String

    End Class

    Public Class TratarErro
        <JsonProperty("code")>
        Public Property Codigo As Integer
        <JsonProperty("error")>
        Public Property Mensagem As String
    End Class

    Private Class ConfiguracaoEquipamentoJson
        <JsonProperty("uptime")>
        Public Property TempoEmAtividade As TempoAtividadeJson
        <JsonProperty("time")>
        Public Property Tempo As String
        <JsonProperty("memory")>
        Public Property Memoria As MemoriaJson
        <JsonProperty("licence")>
        Public Property Licenca As LicencaJson
        <JsonProperty("network")>
        Public Property ConfiguracoesDeRede As ConfiguracaoRedeJson
        <JsonProperty("serial")>
        Public Property Serial As String
        <JsonProperty("version")>
        Public Property Versao As String
        <JsonProperty("online")>
        Public Property Online As Boolean
    End Class

    Private Class ConfiguracaoRedeJson
        <JsonProperty("mac")>
        Public Property MAC As String
        <JsonProperty("ip")>
        Public Property IP As String
        <JsonProperty("netmask")>
        Public Property Mascara As String
        <JsonProperty("gateway")>
        Public Property Gateway As String
        <JsonProperty("web_server_port")>
        Public Property PortaWebServer As Integer
    End Class

    Private Class LicencaJson
        <JsonProperty("users")>
        Public Property Usuarios As Integer
        <JsonProperty("equipment")>
        Public Property Equipamento As Integer
        <JsonProperty("type")>
        Public Property Tipo As String
    End Class

    Private Class MemoriaJson
        <JsonProperty("disk")>
        Public Property Disco As MemoriaArmazenamentoJson
        <JsonProperty("ram")>
        Public Property MemoriaRAM As MemoriaRamJson
    End Class

    Private Class MemoriaArmazenamentoJson
        <JsonProperty("free")>
        Public Property Livre As String
        <JsonProperty("total")>
        Public Property Total As String
    End Class

    Private Class MemoriaRamJson
        <JsonProperty("free")>
        Public Property Livre As String
        <JsonProperty("total")>
        Public Property Total As String
    End Class

    Private Class TempoAtividadeJson
        <JsonProperty("days")>
        Public Property Dias As Integer
        <JsonProperty("hours")>
        Public Property Horas As Integer
        <JsonProperty("minutes")>
        Public Property Minutos As Integer
        <JsonProperty("seconds")>
        Public Property Segundos As Integer
    End Class

    Private Class SessaoJson
        <JsonProperty("login")>
        Public Property Usuario As String
        <JsonProperty("password")>
        Public Property Senha As String
    End Class

    Private Class PessoaJson
        Inherits SenhaHashPessoaJson
        <JsonProperty("id")>
        Public Property Codigo As Long
        <JsonProperty("registration")>
        Public Property Registro As String
        <JsonProperty("name")>
        Public Property Nome As String
    End Class

    Private Class SenhaHashPessoaJson
        <JsonProperty("password")>
        Public Property Senha As String
        <JsonProperty("salt")>
        Public Property CalculoHash As String
    End Class

    Private Class SenhaPessoaJson
        <JsonProperty("password")>
        Public Property Senha As String
    End Class

    Private Class AlterarPessoaJson(Of T)
        <JsonProperty("object")>
        Public Property Objeto As String
        <JsonProperty("values")>
        Public Property Campos As PessoaJson
        <JsonProperty("where")>
        Public Property Condicao As New CondicaoAlterarPessoaJson
    End Class

    Private Class CondicaoAlterarPessoaJson
        <JsonProperty("users")>
        Public Property Condicoes As New Dictionary(Of String, Dictionary(Of String, Long))
    End Class

    Private Class CondicoesRemoverPessoaJson
        <JsonProperty("users")>
        Public Property Condicoes As New Dictionary(Of String, Long())
    End Class

    Private Class CarregarPessoasJson
        <JsonProperty("users")>
        Public Property Pessoas As List(Of PessoaJson)
    End Class

    Private Class RemoverObjetoPessoaJson
        <JsonProperty("object")>
        Public Property Objeto As String
        <JsonProperty("where")>
        Public Property Condicao As New CondicoesRemoverPessoaJson
    End Class

    Private Class CarregarRegistrosOfflineJson(Of T)
        <JsonProperty("object")>
        Public Property Objeto As String
        <JsonProperty("fields")>
        Public Property Campos As New List(Of T)
        <JsonProperty("where")>
        Public Property Condicao As New CondicoesRegistroOfflineJson
    End Class

    Private Class CondicoesRegistroOfflineJson
        <JsonProperty("access_logs")>
        Public Property Condicoes As New Dictionary(Of String, Dictionary(Of String, Long))
    End Class

    Private Class AcessosJson
        <JsonProperty("access_logs")>
        Public Property Acessos As List(Of AcessoJson)
    End Class

    Private Class AcessoJson
        <JsonProperty("id")>
        Public Property RegistroId As Long
        <JsonProperty("time")>
        Public Property DataHoraUnix As Long
        <JsonProperty("event")>
        Public Property Evento As Int32
        <JsonProperty("equipment_id")>
        Public Property EquipamentoId As Int64
        <JsonProperty("identifier_id")>
        Public Property IdentificadorId As String
        <JsonProperty("user_id")>
        Public Property PessoaId As Int64
    End Class

#End Region

#Region "Objetos Json"

    Public Class DadosFaceEnvioJson
        <JsonProperty("user_id")>
        Public Property Matricula As Long
        <JsonProperty("timestamp")>
        Public Property Timestamp As Integer
        <JsonProperty("image")>
        Public Property Imagem As String
    End Class

    Public Class FacesEnvioJson
        <JsonProperty("user_images")>
        Public Property Lista As List(Of DadosFaceEnvioJson)
    End Class

    Public Class FacesRecebimentoJson
        <JsonProperty("user_images")>
        Public Property Faces As List(Of DadosFaceRecebimentoJson)

        Public Class DadosFaceRecebimentoJson
            <JsonProperty("id")>
            Public Property Matricula As Long
            <JsonProperty("image")>
            Public Property Imagem As String
        End Class
    End Class

    Public Class PessoasComFaceNoEquipamentoJson
        <JsonProperty("user_ids")>
        Public Property Matriculas As List(Of Long)
    End Class

    Public Class CondicaoFaceJson
        <JsonProperty("user_ids")>
        Public Property Matriculas As List(Of Long)
        <JsonProperty("user_id")>
        Public Property Matricula As Long?
        <JsonProperty("all")>
        Public Property Todas As Boolean?
    End Class

    Public Class DigitaisJson
        <JsonProperty("templates")>
        Public Property ListaDigitais As List(Of DadosDigitalJson)
    End Class

    Public Class ListaUltimoId
        <JsonProperty("templates")>
        Public Property ListaDigitaisId As List(Of DadosListaIds)
    End Class

    Public Class DadosDigitalJson
        <JsonProperty("id")>
        Public Property DigitalId As Long
        <JsonProperty("finger_position")>
        Public Property PosicaoDedo As Integer
        <JsonProperty("finger_type")>
        Public Property Panico As Byte
        <JsonProperty("template")>
        Public Property Template As Byte()
        <JsonProperty("user_id")>
        Public Property Matricula As Long

    End Class

    Public Class DadosListaIds
        <JsonProperty("id")>
        Public Property ListaIds As Long

    End Class

    Private Class CarregarDigitaisJson
        <JsonProperty("object")>
        Public Property Objeto As String
        <JsonProperty("fields")>
        Public Property Campos As New List(Of DadosDigitalJson)
        <JsonProperty("where")>
        Public Property Condicao As New CondicaoDigitalJson
    End Class

    Private Class CarregarListaDigitalIds
        <JsonProperty("object")>
        Public Property Objeto As String
        <JsonProperty("fields")>
        Public Property Campo As New List(Of DadosDigitalJson)
    End Class

    Private Class EnviarDigitaisJson
        <JsonProperty("object")>
        Public Property Objeto As String
        <JsonProperty("values")>
        Public Property Valores As New List(Of DadosDigitalJson)
        <JsonProperty("where")>
        Public Property Condicao As New CondicaoDigitalJson

    End Class

    Public Class CondicaoDigitalJson
        <JsonProperty("templates")>
        Public Property Condicoes As New Dictionary(Of String, Long)
    End Class

    Private Class RemoverObjetoDigitalJson
        <JsonProperty("object")>
        Public Property Objeto As String
        <JsonProperty("where")>
        Public Property Condicao As New CondicoesRemoverDigitalJson
    End Class

    Private Class CondicoesRemoverDigitalJson
        <JsonProperty("templates")>
        Public Property Condicoes As New Dictionary(Of String, Long())
    End Class

    Public Class RetornoRegrasDeAcessoId
        <JsonProperty("access_rules")>
        Public Property Lista As New List(Of ListaRegrasDeAcessoId)
    End Class

    Public Class ListaRegrasDeAcessoId
        <JsonProperty("id")>
        Public Property Id As Long
    End Class

    Public Class ResultadoTemplate
        <JsonProperty("quality")>
        Public Property Qualidade As Integer
        <JsonProperty("template")>
        Public Property Template As String
    End Class

    Private Class DataHoraJson
        <JsonProperty("day")>
        Public Property Dia As Integer
        <JsonProperty("month")>
        Public Property Mes As Integer
        <JsonProperty("year")>
        Public Property Ano As Integer
        <JsonProperty("hour")>
        Public Property Hora As Integer
        <JsonProperty("minute")>
        Public Property Minuto As Integer
        <JsonProperty("second")>
        Public Property Segundo As Integer
    End Class

    Private Class CriarObjetoJson(Of T)
        <JsonProperty("object")>
        Public Property Objeto As String
        <JsonProperty("values")>
        Public Property Valores As New List(Of T)
    End Class

    Private Class CarregarObjetoJson(Of T)
        <JsonProperty("object")>
        Public Property Objeto As String
        <JsonProperty("fields")>
        Public Property Campos As New List(Of T)
        <JsonProperty("where")>
        Public Property Condicao As New CondicaoObjetoJson
    End Class

    Private Class RetornoCriacaoObjetoJson
        <JsonProperty("object")>
        Public Property Objeto As String
        <JsonProperty("ids")>
        Public Property Ids As New List(Of Long)
    End Class

    Public Class CondicaoObjetoJson
        <JsonProperty("users")>
        Public Property Condicoes As New Dictionary(Of String, Long)
    End Class

    Private Class RemoverObjetoJson
        <JsonProperty("object")>
        Public Property Objeto As String
    End Class

    Private Class RemoverObjetoPessoaCartaoJson
        <JsonProperty("object")>
        Public Property Objeto As String
        <JsonProperty("where")>
        Public Property Condicao As New CondicoesCartaoJson
    End Class

    Private Class CondicoesCartaoJson
        <JsonProperty("cards")>
        Public Property Condicoes As New Dictionary(Of String, Dictionary(Of String, String))
    End Class

    Private Class CartoesJson
        <JsonProperty("object")>
        Public Property Objeto As String
        <JsonProperty("values")>
        Public Property Cartoes As New List(Of CartaoJson)
    End Class

    Private Class CartaoJson
        <JsonProperty("id")>
        Public Property Id As Long
        <JsonProperty("value")>
        Public Property Numero As UInt64
        <JsonProperty("user_id")>
        Public Property PessoaId As Long
    End Class

    Private Class RegraAcessoJson
        <JsonProperty("name")>
        Public Property Nome As String
        <JsonProperty("priority")>
        Public Property Prioridade As Integer
        <JsonProperty("type")>
        Public Property Tipo As Integer
    End Class

    Private Class RegraPrivilegio
        <JsonProperty("user_id")>
        Public Property PessoaId As Long
        <JsonProperty("role")>
        Public Property Privilegio As Integer
    End Class

    Private Class RegraAcessoPessoaJson
        <JsonProperty("access_rule_id")>
        Public Property RegraAcessoId As Long
        <JsonProperty("user_id")>
        Public Property PessoaId As Long
    End Class

    Private Class RegraAcessoHorarioJson
        <JsonProperty("access_rule_id")>
        Public Property RegraAcessoId As Long
        <JsonProperty("time_zone_id")>
        Public Property HorarioId As Long
    End Class

    Private Class PortalRegraAcessoJson
        <JsonProperty("access_rule_id")>
        Public Property RegraAcessoId As Long
        <JsonProperty("portal_id")>
        Public Property PortalId As Long
    End Class

    Private Class PortalJson
        <JsonProperty("id")>
        Public Property Id As Integer
        <JsonProperty("name")>
        Public Property Nome As String
        <JsonProperty("area_to_id")>
        Public Property AreaParaId As Integer
        <JsonProperty("area_from_id")>
        Public Property AreaDeId As Integer
    End Class

    Private Class AreaJson
        <JsonProperty("id")>
        Public Property Id As Integer
        <JsonProperty("name")>
        Public Property Nome As String
    End Class

    Private Class GrupoPessoaJson
        <JsonProperty("group_id")>
        Public Property GrupoId As Long
        <JsonProperty("user_id")>
        Public Property UsuarioId As Long
    End Class

#End Region

#Region "Rotinas Públicas"

    Public Sub New()
        System.Net.ServicePointManager.Expect100Continue = False
    End Sub

    Public Function EnviarConfiguracoes(ByVal dadosEquipamento As ConfiguracaoIdAccess) As RetornoComunicacao
        Dim retorno As New RetornoComunicacao

        Try
            If Not InicializarSessao(dadosEquipamento) Then
                Return CriarRetornoErroComunicacao("Falha ao conectar com o equipamento")
            End If

            If Not EnviarConfiguracao(dadosEquipamento) Then
                Return CriarRetornoErroComunicacao("Falha ao enviar configuração")
            End If

        Catch ex As Exception
            GravaErro(ex)
            retorno.Erro = True
            retorno.MsgErro = m_traducao.TraduzPalavra("Houve um erro inesperado") & " " & m_traducao.TraduzPalavra("na comunicação") & ": " & ex.Message
        Finally
            FinalizarSessao(dadosEquipamento)
        End Try

        Return retorno
    End Function

    Public Function ReceberConfiguracoes(ByRef dadosEquipamento As ConfiguracaoIdAccess) As RetornoComunicacao
        Dim retorno As New RetornoComunicacao

        Try

            If Not InicializarSessao(dadosEquipamento) Then
                retorno.Erro = True
                retorno.MsgErro = m_traducao.TraduzPalavra("Falha ao conectar com o equipamento")
                Return retorno
            End If

            If Not ReceberConfiguracao(dadosEquipamento) Then
                retorno.Erro = True
                retorno.MsgErro = m_traducao.TraduzPalavra("Falha ao receber configuração")
            End If

        Catch ex As Exception
            GravaErro(ex)
            retorno.Erro = True
            retorno.MsgErro = m_traducao.TraduzPalavra("Houve um erro inesperado") & " " & m_traducao.TraduzPalavra("na comunicação") & ": " & ex.Message
        Finally
            FinalizarSessao(dadosEquipamento)
        End Try

        Return retorno
    End Function

    Public Function EnviarDataHora(ByRef dadosEquipamento As ConfiguracaoIdAccess) As RetornoComunicacao
        Dim retorno As New RetornoComunicacao

        Try

            If Not InicializarSessao(dadosEquipamento) Then
                retorno.Erro = True
                retorno.MsgErro = m_traducao.TraduzPalavra("Falha ao conectar com o equipamento")
                Return retorno
            End If

            If Not EnviarDataHoraEquipamento(dadosEquipamento) Then
                retorno.Erro = True
                retorno.MsgErro = m_traducao.TraduzPalavra("Falha ao enviar data e hora")
            End If

        Catch ex As Exception
            GravaErro(ex)
            retorno.Erro = True
            retorno.MsgErro = m_traducao.TraduzPalavra("Houve um erro inesperado") & " " & m_traducao.TraduzPalavra("na comunicação") & ": " & ex.Message
        Finally
            FinalizarSessao(dadosEquipamento)
        End Try

        Return retorno
    End Function

    Public Function EnviarFuncionarios(ByVal dadosEquipamento As ConfiguracaoIdAccess) As RetornoComunicacao
        Dim retorno As New RetornoComunicacao
        Try
            Dim pessoas As List(Of Funcionario) = BuscarFuncionarios()

            retorno = ConsistirNumeroIdentificador(pessoas, dadosEquipamento.UsarNumeroProvisorio)

            If retorno.Erro Then
                Return retorno
            End If

            If Not InicializarSessao(dadosEquipamento) Then
                Return CriarRetornoErroComunicacao("Falha ao conectar com o equipamento")
            End If

            If pessoas.Count = 0 Then
                Return CriarRetornoErroComunicacao("Não há funcionários com Nº Identificador a serem enviados")
            End If

            Dim resultadoRequisicao As RespostaRequisicao = VerificarFuncionarioSistemaEquipamento(pessoas, dadosEquipamento)

            If resultadoRequisicao.CodigoHttp <> Net.HttpStatusCode.OK Then
                retorno.Erro = True
                retorno.MsgErro = m_traducao.TraduzPalavra("Falha ao enviar funcionários") & Environment.NewLine & resultadoRequisicao.Conteudo
            Else
                SalvarEnvioOK(pessoas)
            End If

        Catch ex As Exception
            GravaErro(ex)
            retorno.Erro = True
            retorno.MsgErro = m_traducao.TraduzPalavra("Houve um erro inesperado") & " " & m_traducao.TraduzPalavra("na comunicação") & ": " & ex.Message
        Finally
            FinalizarSessao(dadosEquipamento)
        End Try

        Return retorno
    End Function

    Public Function EnviarDigitais(ByVal dadosEquipamento As ConfiguracaoIdAccess, ByVal tabelaDigitais As DataTable) As RetornoComunicacao
        Dim retorno As New RetornoComunicacao

        Try

            If Not InicializarSessao(dadosEquipamento) Then
                Return CriarRetornoErroComunicacao("Falha ao conectar com o equipamento")
            End If

            Return EnviarDigitaisEquipamento(dadosEquipamento, tabelaDigitais)

        Catch ex As Exception
            GravaErro(ex)
            retorno.Erro = True
            retorno.MsgErro = m_traducao.TraduzPalavra("Houve um erro inesperado") & " " & m_traducao.TraduzPalavra("na comunicação") & ": " & ex.Message
        Finally
            FinalizarSessao(dadosEquipamento)
        End Try

        Return retorno
    End Function

    Public Function ReceberListaDigitais(ByRef dadosEquipamento As ConfiguracaoIdAccess, ByRef listaDigitais As DataTableListaDigitais) As RetornoComunicacao
        Dim retorno As New RetornoComunicacao

        Try

            If Not InicializarSessao(dadosEquipamento) Then
                Return CriarRetornoErroComunicacao("Falha ao conectar com o equipamento")
            End If

            Return ReceberListaDigitaisEquipamento(dadosEquipamento, listaDigitais)

        Catch ex As Exception
            GravaErro(ex)
            retorno.Erro = True
            retorno.MsgErro = m_traducao.TraduzPalavra("Houve um erro inesperado") & " " & m_traducao.TraduzPalavra("na comunicação") & ": " & ex.Message
        Finally
            FinalizarSessao(dadosEquipamento)
        End Try

        Return retorno
    End Function

    Public Function ReceberListaDigitaisPessoa(ByRef dadosEquipamento As ConfiguracaoIdAccess, identificador As String) As RetornoComunicacao
        Dim retorno As New RetornoComunicacao

        Try

            If Not InicializarSessao(dadosEquipamento) Then
                Return CriarRetornoErroComunicacao("Falha ao conectar com o equipamento")
            End If

            Return ReceberDigitaisEquipamentoPessoa(dadosEquipamento, identificador)

        Catch ex As Exception
            GravaErro(ex)
            retorno.Erro = True
            retorno.MsgErro = m_traducao.TraduzPalavra("Houve um erro inesperado") & " " & m_traducao.TraduzPalavra("na comunicação") & ": " & ex.Message
        Finally
            FinalizarSessao(dadosEquipamento)
        End Try

        Return retorno
    End Function

    Public Function ApagarDigitais(ByRef dadosEquipamento As ConfiguracaoIdAccess, ByVal digitais As IEnumerable(Of String)) As RetornoComunicacao
        Dim retorno As New RetornoComunicacao

        Try

            If Not InicializarSessao(dadosEquipamento) Then
                Return CriarRetornoErroComunicacao("Falha ao conectar com o equipamento")
            End If

            Return ApagarDigitaisEquipamento(dadosEquipamento, digitais)

        Catch ex As Exception
            GravaErro(ex)
            retorno.Erro = True
            retorno.MsgErro = m_traducao.TraduzPalavra("Houve um erro inesperado") & " " & m_traducao.TraduzPalavra("na comunicação") & ": " & ex.Message
        Finally
            FinalizarSessao(dadosEquipamento)
        End Try

        Return retorno
    End Function

    Public Function ApagarTodasDigitais(ByRef dadosEquipamento As ConfiguracaoIdAccess) As RetornoComunicacao
        Dim retorno As New RetornoComunicacao

        Try
            If Not InicializarSessao(dadosEquipamento) Then
                Return CriarRetornoErroComunicacao("Falha ao conectar com o equipamento")
            End If

            Return ApagarTodasDigitaisEquipamento(dadosEquipamento)

        Catch ex As Exception
            GravaErro(ex)
            retorno.Erro = True
            retorno.MsgErro = m_traducao.TraduzPalavra("Houve um erro inesperado") & " " & m_traducao.TraduzPalavra("na comunicação") & ": " & ex.Message
        Finally
            FinalizarSessao(dadosEquipamento)
        End Try

        Return retorno
    End Function

    Public Function CapturarDigital(ByRef dadosEquipamento As ConfiguracaoIdAccess, ByRef template As ResultadoTemplate, ByRef imagem As Bitmap) As RetornoComunicacao
        Dim leitorDigital As New FutronicFS80
        Dim retorno As New RetornoComunicacao
        Dim imagemDigital As New FutronicFS80.ImagemDigital
        Dim templateResultado As New ResultadoTemplate

        Try
            If Not InicializarSessao(dadosEquipamento) Then
                Return CriarRetornoErroComunicacao("Falha ao conectar com o equipamento")
            End If

            If Not leitorDigital.CapturarDigital(imagemDigital) Then
                Return CriarRetornoErroComunicacao("Não foi possível capturar digital")
            End If

            ExtrairTemplate(dadosEquipamento, imagemDigital.Imagem, templateResultado)

        Catch ex As Exception
            retorno.Erro = True
            retorno.MsgErro = m_traducao.TraduzPalavra("Houve um erro inesperado") & " " & m_traducao.TraduzPalavra("na comunicação") & ": " & ex.Message
        Finally
            FinalizarSessao(dadosEquipamento)
        End Try

        template = templateResultado
        imagem = imagemDigital.Imagem
        Return retorno
    End Function

    Public Function ExtrairTemplate(ByRef dadosEquipamento As ConfiguracaoIdAccess, ByVal digital As Bitmap, ByRef templateResultado As ResultadoTemplate) As RetornoComunicacao
        Dim retorno As New RetornoComunicacao

        Try
            If Not InicializarSessao(dadosEquipamento) Then
                Return CriarRetornoErroComunicacao("Falha ao conectar com o equipamento")
            End If

            retorno = ExtrairTemplateEquipamento(dadosEquipamento, digital, templateResultado)

        Catch ex As Exception
            GravaErro(ex)
            retorno.Erro = True
            retorno.MsgErro = m_traducao.TraduzPalavra("Houve um erro inesperado") & " " & m_traducao.TraduzPalavra("na comunicação") & ": " & ex.Message
        Finally
            FinalizarSessao(dadosEquipamento)
        End Try

        Return retorno
    End Function

    Public Function MergeTemplate(ByRef dadosEquipamento As ConfiguracaoIdAccess, ByVal templates As List(Of Byte())) As RetornoComunicacao
        Dim retorno As New RetornoComunicacao
        Try
            If Not InicializarSessao(dadosEquipamento) Then
                Return CriarRetornoErroComunicacao("Falha ao conectar com o equipamento")
            End If

            retorno = MergeTemplateEquipamento(dadosEquipamento, templates)

        Catch ex As Exception
            GravaErro(ex)
            retorno.Erro = True
            retorno.MsgErro = m_traducao.TraduzPalavra("Houve um erro inesperado") & " " & m_traducao.TraduzPalavra("na comunicação") & ": " & ex.Message
        Finally
            FinalizarSessao(dadosEquipamento)
        End Try

        Return retorno
    End Function

    Public Function ReceberRegistros(ByVal dadosEquipamento As ConfiguracaoIdAccess, Optional ByVal naoConectar As Boolean = False) As RetornoComunicacao
        Dim retorno As New RetornoComunicacao

        Try

            If Not InicializarSessao(dadosEquipamento) Then
                retorno.Erro = True
                retorno.MsgErro = m_traducao.TraduzPalavra("Falha ao conectar com o equipamento")
                Return retorno
            End If

            If ReceberRegistrosOffline(dadosEquipamento) Then

                If m_registrosOffline.Count = 0 Then
                    retorno.Erro = True
                    retorno.MsgErro = m_traducao.TraduzPalavra("Não há registros a receber")
                Else
                    GravarArquivoBatidas()
                End If

            Else
                retorno.Erro = True
                retorno.MsgErro = m_traducao.TraduzPalavra("Falha ao receber registros")
            End If

        Catch ex As Exception
            GravaErro(ex)
            retorno.Erro = True
            retorno.MsgErro = m_traducao.TraduzPalavra("Houve um erro inesperado") & " " & m_traducao.TraduzPalavra("na comunicação") & ": " & ex.Message
        Finally
            FinalizarSessao(dadosEquipamento)
        End Try

        Return retorno
    End Function

    Public Function BuscarTemplatePessoa(ByVal codigoTemplate As String) As Byte()
        Dim sql As String = String.Format("SELECT template FROM funcionarios_digitais WHERE template_codigo = '{0}'", Replace(codigoTemplate, "'", "''"))
        Dim template As Byte()

        Using tabela As DataTable = m_bancoDeDados.RetornaTabela(sql)
            template = DirectCast(tabela.Rows.Item(0).Item("template"), Byte())
        End Using

        Return template
    End Function

#End Region

#Region "Rotinas privadas"

    Private Function CriarSessao(ByVal configuracaoIdAccess As ConfiguracaoIdAccess) As SessaoJson
        Dim sessao As New SessaoJson

        sessao.Usuario = configuracaoIdAccess.Usuario
        sessao.Senha = configuracaoIdAccess.Senha

        Return sessao
    End Function

    Private Function InicializarSessao(ByVal configuracaoIdAccess As ConfiguracaoIdAccess) As Boolean
        Dim url As String = CriarUrlServidor(configuracaoIdAccess, CRIAR_SESSAO)
        Dim sessao As SessaoJson = CriarSessao(configuracaoIdAccess)

        Dim resultadoRequisicao As RespostaRequisicao = EnviarRequisicao(url, sessao)

        If resultadoRequisicao.CodigoHttp = Net.HttpStatusCode.OK Then
            Dim resultadoSessao As JObject = JsonConvert.DeserializeObject(resultadoRequisicao.Conteudo)
            configuracaoIdAccess.SessaoWebService = resultadoSessao.GetValue("session").ToString
            Return True
        Else
            Return False
        End If
    End Function

    Private Function FinalizarSessao(ByVal configuracaoIdAccess As ConfiguracaoIdAccess) As Boolean
        Try
            Dim url As String = CriarUrlServidor(configuracaoIdAccess, ENCERRAR_SESSAO) & configuracaoIdAccess.SessaoWebService
            Dim config As ConfiguracaoRedeJson = ConverterConfiguracaoParaJson(configuracaoIdAccess)
            Dim resultadoRequisicao As RespostaRequisicao = EnviarRequisicao(url, config)

            Return resultadoRequisicao.CodigoHttp = Net.HttpStatusCode.OK
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Function CarregarPessoasEquipamento(ByVal configuracao As ConfiguracaoIdAccess) As List(Of PessoaJson)
        Dim configRequisicao As New CarregarObjetoJson(Of PessoaJson)

        configRequisicao.Objeto = OBJETO_PESSOAS
        Dim url As String = CriarUrlServidor(configuracao, CARREGAR_OBJETO) & configuracao.SessaoWebService

        Dim resultadoRequisicao As RespostaRequisicao = EnviarRequisicao(url, configRequisicao)
        Dim resultadoCarregar As CarregarPessoasJson

        resultadoCarregar = JsonConvert.DeserializeObject(Of CarregarPessoasJson)(resultadoRequisicao.Conteudo)

        Return resultadoCarregar.Pessoas
    End Function

    Private Function IncluirPessoas(ByVal pessoas As IEnumerable(Of Funcionario), ByVal configuracao As ConfiguracaoIdAccess) As RespostaRequisicao
        If pessoas.Count = 0 Then
            'Nenhuma pessoa à incluir
            Return RetornarRequisicaoOK()
        End If

        Dim resultadoRequisicao As RespostaRequisicao
        Dim url As String = CriarUrlServidor(configuracao, CRIAR_OBJETO) & configuracao.SessaoWebService
        Dim grupos = pessoas.Select(Function(Value, Index) New With {Key .Valor = Value, Key .Indice = Index}).GroupBy(
            Function(x) x.Indice \ 100).Select(Function(x) x.Select(
            Function(v) v.Valor).ToList)

        For Each pessoasEnvio In grupos
            Dim configRequisicao As New CriarObjetoJson(Of PessoaJson)

            configRequisicao.Objeto = OBJETO_PESSOAS

            For Each funcionario As Funcionario In pessoasEnvio
                configRequisicao.Valores.Add(CarregarDadosPessoaJson(funcionario, configuracao))
            Next

            resultadoRequisicao = EnviarRequisicao(url, configRequisicao)

            If resultadoRequisicao.CodigoHttp <> Net.HttpStatusCode.OK Then
                Return resultadoRequisicao
            End If
        Next

        Return RetornarRequisicaoOK()
    End Function

    Private Function AlterarPessoas(ByVal pessoas As IEnumerable(Of Funcionario), ByVal configuracao As ConfiguracaoIdAccess) As RespostaRequisicao
        If pessoas.Count = 0 Then
            'Nenhuma pessoa à alterar
            Return RetornarRequisicaoOK()
        End If

        Dim resultadoRequisicao As RespostaRequisicao
        Dim url As String = CriarUrlServidor(configuracao, ALTERAR_OBJETO) & configuracao.SessaoWebService

        For Each funcionario As Funcionario In pessoas

            Dim configRequisicao As New AlterarPessoaJson(Of PessoaJson)
            Dim condicoes As New Dictionary(Of String, Long)
            condicoes.Add("=", funcionario.Matricula)

            configRequisicao.Objeto = OBJETO_PESSOAS
            configRequisicao.Campos = CarregarDadosPessoaJson(funcionario, configuracao)
            configRequisicao.Condicao.Condicoes.Add("id", condicoes)

            resultadoRequisicao = EnviarRequisicao(url, configRequisicao)

            If resultadoRequisicao.CodigoHttp <> Net.HttpStatusCode.OK Then
                Return resultadoRequisicao
            End If
        Next

        Return RetornarRequisicaoOK()
    End Function

    Private Function VerificarFuncionarioSistemaEquipamento(ByVal funcionarios As List(Of Funcionario), ByVal configuracao As ConfiguracaoIdAccess) As RespostaRequisicao
        Dim listaFuncionariosEquipamento As List(Of PessoaJson) = CarregarPessoasEquipamento(configuracao)

        'Funcionários que não existem no equipamento.
        Dim cadastrarPessoas As List(Of Funcionario) = funcionarios.FindAll(Function(itemSistema) Not listaFuncionariosEquipamento.Any(Function(itemEquipamento) itemSistema.Matricula = itemEquipamento.Registro))

        'Com existentes no Equipamento.
        Dim pessoasExistentes As List(Of Funcionario) = funcionarios.FindAll(Function(itemSistema) listaFuncionariosEquipamento.Any(Function(itemEquipamento) itemSistema.Matricula = itemEquipamento.Registro))

        'Funcionários no equipamento que não existem no sistema.
        Dim pessoasApagar As List(Of PessoaJson) = listaFuncionariosEquipamento.FindAll(Function(itemEquipamento) Not funcionarios.Any(Function(itemSistema) itemSistema.Matricula = itemEquipamento.Registro) Or cadastrarPessoas.Any(Function(itemIncluir) itemIncluir.Matricula = itemEquipamento.Registro))
        Dim resultadoRequisicao As RespostaRequisicao

        resultadoRequisicao = ApagarPessoasGrupos(configuracao)
        If resultadoRequisicao.CodigoHttp <> Net.HttpStatusCode.OK Then Return resultadoRequisicao

        resultadoRequisicao = ApagarPessoasCartoes(configuracao)
        If resultadoRequisicao.CodigoHttp <> Net.HttpStatusCode.OK Then Return resultadoRequisicao

        resultadoRequisicao = ApagarRegrasDeAcessoHorario(configuracao)
        If resultadoRequisicao.CodigoHttp <> Net.HttpStatusCode.OK Then Return resultadoRequisicao

        resultadoRequisicao = ApagarRegrasDeAcessoPortais(configuracao)
        If resultadoRequisicao.CodigoHttp <> Net.HttpStatusCode.OK Then Return resultadoRequisicao

        resultadoRequisicao = ApagarRegrasDeAcessoPessoas(configuracao)
        If resultadoRequisicao.CodigoHttp <> Net.HttpStatusCode.OK Then Return resultadoRequisicao

        resultadoRequisicao = ApagarRegrasDeAcesso(configuracao)
        If resultadoRequisicao.CodigoHttp <> Net.HttpStatusCode.OK Then Return resultadoRequisicao

        resultadoRequisicao = ApagarRegrasDePrivilegios(configuracao)
        If resultadoRequisicao.CodigoHttp <> Net.HttpStatusCode.OK Then Return resultadoRequisicao

        resultadoRequisicao = ApagarPessoas(pessoasApagar, configuracao)
        If resultadoRequisicao.CodigoHttp <> Net.HttpStatusCode.OK Then Return resultadoRequisicao

        resultadoRequisicao = IncluirPessoas(cadastrarPessoas, configuracao)
        If resultadoRequisicao.CodigoHttp <> Net.HttpStatusCode.OK Then Return resultadoRequisicao

        resultadoRequisicao = AlterarPessoas(pessoasExistentes, configuracao)
        If resultadoRequisicao.CodigoHttp <> Net.HttpStatusCode.OK Then Return resultadoRequisicao

        Dim pessoasModificadas As IEnumerable(Of Funcionario) = cadastrarPessoas.Concat(pessoasExistentes)

        resultadoRequisicao = CriarTodasRelacoes(pessoasModificadas, configuracao)
        If resultadoRequisicao.CodigoHttp <> Net.HttpStatusCode.OK Then Return resultadoRequisicao

        Return EnviarCartoesProximidade(pessoasModificadas, configuracao)
    End Function

    Private Function ApagarPessoasCartoes(ByVal configuracao As ConfiguracaoIdAccess) As RespostaRequisicao

        Dim configRequisicao As New RemoverObjetoPessoaCartaoJson

        configRequisicao.Objeto = OBJETO_CARTOES

        Dim url As String = CriarUrlServidor(configuracao, REMOVER_OBJETO) & configuracao.SessaoWebService
        Return EnviarRequisicao(url, configRequisicao)
    End Function

    Private Function ApagarRegrasDeAcesso(ByVal configuracao As ConfiguracaoIdAccess) As RespostaRequisicao

        Dim configRequisicao As New RemoverObjetoJson

        configRequisicao.Objeto = OBJETO_REGRA_ACESSO

        Dim url As String = CriarUrlServidor(configuracao, REMOVER_OBJETO) & configuracao.SessaoWebService
        Return EnviarRequisicao(url, configRequisicao)
    End Function

    Private Function EnviarConfiguracao(ByVal configuracaoIdAccess As ConfiguracaoIdAccess) As Boolean
        Dim url As String = CriarUrlServidor(configuracaoIdAccess, ENVIAR_CONFIGURACOES) & configuracaoIdAccess.SessaoWebService
        Dim config As ConfiguracaoRedeJson = ConverterConfiguracaoParaJson(configuracaoIdAccess)
        Dim resultadoRequisicao As RespostaRequisicao = EnviarRequisicao(url, config)

        Return resultadoRequisicao.CodigoHttp = Net.HttpStatusCode.OK
    End Function

    Private Function ReceberConfiguracao(ByVal configuracaoIdAccess As ConfiguracaoIdAccess) As Boolean
        Dim url As String = CriarUrlServidor(configuracaoIdAccess, RECEBER_CONFIGURACOES) & configuracaoIdAccess.SessaoWebService
        Dim config As ConfiguracaoRedeJson = ConverterConfiguracaoParaJson(configuracaoIdAccess)
        Dim resultadoRequisicao As RespostaRequisicao = EnviarRequisicao(url, config)

        If resultadoRequisicao.CodigoHttp <> Net.HttpStatusCode.OK Then
            Return False
        End If

        Dim resultadoEquipamento As ConfiguracaoEquipamentoJson = JsonConvert.DeserializeObject(Of ConfiguracaoEquipamentoJson)(resultadoRequisicao.Conteudo)
        configuracaoIdAccess.Ip = resultadoEquipamento.ConfiguracoesDeRede.IP
        configuracaoIdAccess.Porta = resultadoEquipamento.ConfiguracoesDeRede.PortaWebServer
        configuracaoIdAccess.MascaraSubRede = resultadoEquipamento.ConfiguracoesDeRede.Mascara
        configuracaoIdAccess.Gateway = resultadoEquipamento.ConfiguracoesDeRede.Gateway

        Return True
    End Function

    Private Function EnviarDataHoraEquipamento(ByVal configuracaoIdAccess As ConfiguracaoIdAccess) As Boolean
        Dim dataHora As New DataHoraJson

        dataHora.Dia = Now.Day
        dataHora.Mes = Now.Month
        dataHora.Ano = Now.Year
        dataHora.Hora = Now.Hour
        dataHora.Minuto = Now.Minute
        dataHora.Segundo = Now.Second

        Dim url As String = CriarUrlServidor(configuracaoIdAccess, ENVIAR_DATA_HORA) & configuracaoIdAccess.SessaoWebService
        Dim resultadoRequisicao As RespostaRequisicao = EnviarRequisicao(url, dataHora)

        Return resultadoRequisicao.CodigoHttp = Net.HttpStatusCode.OK
    End Function

    Private Function EnviarDigitaisEquipamento(ByVal configuracao As ConfiguracaoIdAccess, ByVal tabelaDigitais As DataTable) As RetornoComunicacao
        Dim url As String = CriarUrlServidor(configuracao, CRIAR_OBJETO) & configuracao.SessaoWebService
        Dim matriculaDigitais As IEnumerable(Of String) = (From digital In tabelaDigitais Select digital.Field(Of String)("template_codigo"))

        ApagarDigitaisEquipamento(configuracao, matriculaDigitais.ToArray)

        Dim listaFuncionarios As List(Of Funcionario) = BuscarFuncionarios()
        Dim listaFuncionariosEquipamento As List(Of PessoaJson) = CarregarPessoasEquipamento(configuracao)

        EnviarFuncionarioDigital(listaFuncionarios, configuracao, listaFuncionariosEquipamento)

        Dim digitaisInvalidos As Boolean = (From digitaisFuncionarios In tabelaDigitais.AsEnumerable Where
                                                  Not listaFuncionariosEquipamento.Any(Function(x) x.Codigo = Convert.ToInt64(digitaisFuncionarios("n_identificador")))).ToList.Any

        If digitaisInvalidos Then
            Return CriarRetornoErroComunicacao(m_traducao.TraduzPalavra("Antes de enviar as digitais, é necessário enviar os funcionários para o equipamento através da tela Enviar e Receber"))
        Else
            If Modelo = TipoModelo.IdFace Then
                url = CriarUrlServidor(configuracao, USER_SET_IMAGE_LIST) & configuracao.SessaoWebService
                Dim listaFaces As New FacesEnvioJson With {
                    .Lista = New List(Of DadosFaceEnvioJson)
                }
                For Each face As DataRow In tabelaDigitais.Rows
                    listaFaces.Lista.Add(New DadosFaceEnvioJson With {
                        .Matricula = face("n_identificador"),
                        .Imagem = face("template")
                    })
                Next

                Dim resultadoRequisicao = EnviarRequisicao(url, listaFaces)

                If resultadoRequisicao.CodigoHttp = Net.HttpStatusCode.OK Then
                    Return CriarRetornoComunicacaoConcluida()
                Else
                    Return CriarRetornoErroComunicacao("Falha ao enviar digital")
                End If

            Else
                Dim tabelaDigitaisBanco As New DataTable
                With tabelaDigitaisBanco.Columns
                    .Add("n_identificador", GetType(String))
                    .Add("template", GetType(Byte()))
                    .Add("dedo", GetType(Integer))
                    .Add("template_codigo", GetType(String))
                    .Add("template_qualidade", GetType(Integer))
                End With

                Dim ultimoIdDigital As Long = RetornarUltimoIdDigitalEquipamento(configuracao)

                For Each digital As DataRow In tabelaDigitais.Rows
                    Dim configRequisicao As New EnviarDigitaisJson
                    Dim objetoDigitalEnvioJson As New DadosDigitalJson

                    ultimoIdDigital += 1
                    objetoDigitalEnvioJson.DigitalId = ultimoIdDigital
                    objetoDigitalEnvioJson.Matricula = Convert.ToInt64(digital("n_identificador"))
                    objetoDigitalEnvioJson.Template = BuscarTemplatePessoa(digital("template_codigo").ToString)

                    configRequisicao.Objeto = OBJETO_DIGITAIS
                    configRequisicao.Valores.Add(objetoDigitalEnvioJson)
                    configRequisicao.Condicao.Condicoes.Add("user_id", Convert.ToInt64(digital("n_identificador")))

                    Dim resultadoRequisicao As RespostaRequisicao = EnviarRequisicao(url, configRequisicao)
                    If resultadoRequisicao.CodigoHttp <> Net.HttpStatusCode.OK Then
                        Return CriarRetornoErroComunicacao("Falha ao enviar digital")
                    Else
                        tabelaDigitaisBanco.Rows.Add(objetoDigitalEnvioJson.Matricula, objetoDigitalEnvioJson.Template, digital("dedo"), objetoDigitalEnvioJson.Matricula & " - " & objetoDigitalEnvioJson.DigitalId, digital("template_qualidade"))
                    End If
                Next

                With New FuncionariosDigitais
                    .ApagarDigitaisBanco(tabelaDigitaisBanco)
                    .SalvaDigital(tabelaDigitaisBanco)
                End With

                Return CriarRetornoComunicacaoConcluida()
            End If
        End If
    End Function

    Private Function EnviarFuncionarioDigital(ByVal funcionarios As List(Of Funcionario), ByVal configuracao As ConfiguracaoIdAccess, ByVal listaFuncionariosEquipamento As List(Of PessoaJson)) As RespostaRequisicao
        Dim resultadoRequisicao As RespostaRequisicao = Nothing

        If funcionarios.Count = 0 Then
            Return resultadoRequisicao
        End If

        Dim cadastrarPessoas As List(Of Funcionario) = funcionarios.FindAll(Function(itemSistema) Not listaFuncionariosEquipamento.Any(Function(itemEquipamento) itemSistema.Matricula = itemEquipamento.Registro))
        resultadoRequisicao = IncluirPessoas(cadastrarPessoas, configuracao)
        If resultadoRequisicao.CodigoHttp <> Net.HttpStatusCode.OK Then
            Return resultadoRequisicao
        End If

        resultadoRequisicao = CriarTodasRelacoes(cadastrarPessoas, configuracao)

        Return resultadoRequisicao
    End Function

    Private Function ApagarPessoas(ByVal pessoas As IEnumerable(Of PessoaJson), ByVal configuracao As ConfiguracaoIdAccess) As RespostaRequisicao
        If pessoas.Count = 0 Then
            'Nenhuma pessoa à apagar
            Return RetornarRequisicaoOK()
        End If

        Dim url As String = CriarUrlServidor(configuracao, REMOVER_OBJETO) & configuracao.SessaoWebService

        Dim grupos = pessoas.Select(Function(x, i) New With {.indice = i, .valor = x}).GroupBy(
            Function(x) x.indice \ 100).Select(Function(x) x.Select(
            Function(v) v.valor).ToList).ToList

        For Each pessoasApagar In grupos
            Dim configRequisicao As New RemoverObjetoPessoaJson

            configRequisicao.Objeto = OBJETO_PESSOAS
            configRequisicao.Condicao.Condicoes.Add("id", (From p In pessoasApagar Select p.Codigo).ToArray)

            Dim resultadoRequisicao As RespostaRequisicao = EnviarRequisicao(url, configRequisicao)
            If resultadoRequisicao.CodigoHttp <> Net.HttpStatusCode.OK Then
                Return resultadoRequisicao
            End If
        Next


        Return RetornarRequisicaoOK()
    End Function

    Private Function ApagarRegrasDeAcessoHorario(ByVal configuracao As ConfiguracaoIdAccess) As RespostaRequisicao

        Dim configRequisicao As New RemoverObjetoJson

        configRequisicao.Objeto = OBJETO_REGRA_ACESSO_HORARIO

        Dim url As String = CriarUrlServidor(configuracao, REMOVER_OBJETO) & configuracao.SessaoWebService
        Return EnviarRequisicao(url, configRequisicao)
    End Function

    Private Function ApagarRegrasDePrivilegios(ByVal configuracao As ConfiguracaoIdAccess) As RespostaRequisicao

        Dim configRequisicao As New RemoverObjetoJson

        configRequisicao.Objeto = OBJETO_REGRA_PRIVILEGIO_USUARIO

        Dim url As String = CriarUrlServidor(configuracao, REMOVER_OBJETO) & configuracao.SessaoWebService
        Return EnviarRequisicao(url, configRequisicao)
    End Function

    Private Function ApagarRegrasDeAcessoPessoas(ByVal configuracao As ConfiguracaoIdAccess) As RespostaRequisicao

        Dim configRequisicao As New RemoverObjetoJson

        configRequisicao.Objeto = OBJETO_REGRA_ACESSO_PESSOA

        Dim url As String = CriarUrlServidor(configuracao, REMOVER_OBJETO) & configuracao.SessaoWebService
        Return EnviarRequisicao(url, configRequisicao)
    End Function

    Private Function ApagarRegrasDeAcessoPortais(ByVal configuracao As ConfiguracaoIdAccess) As RespostaRequisicao

        Dim configRequisicao As New RemoverObjetoJson

        configRequisicao.Objeto = OBJETO_PORTAIS_REGRAS_ACESSO

        Dim url As String = CriarUrlServidor(configuracao, REMOVER_OBJETO) & configuracao.SessaoWebService
        Return EnviarRequisicao(url, configRequisicao)
    End Function

    Private Function ApagarPessoasGrupos(ByVal configuracao As ConfiguracaoIdAccess) As RespostaRequisicao

        Dim configRequisicao As New RemoverObjetoJson

        configRequisicao.Objeto = OBJETO_GRUPOS_USUARIOS

        Dim url As String = CriarUrlServidor(configuracao, REMOVER_OBJETO) & configuracao.SessaoWebService
        Return EnviarRequisicao(url, configRequisicao)
    End Function

    Private Function ReceberRegistrosOffline(ByVal configuracaoIdAccess As ConfiguracaoIdAccess) As Boolean
        Dim configCondicao As New Dictionary(Of String, Long)

        configCondicao.Add(">", configuracaoIdAccess.UltimoIdRegistrosOffline)

        Dim configRequisicao As New CarregarRegistrosOfflineJson(Of AcessoJson)

        configRequisicao.Objeto = OBJETO_ACESSOS
        configRequisicao.Condicao.Condicoes.Add("id", configCondicao)
        Dim url As String = CriarUrlServidor(configuracaoIdAccess, CARREGAR_OBJETO) & configuracaoIdAccess.SessaoWebService

        Dim resultadoRequisicao As RespostaRequisicao = EnviarRequisicao(url, configRequisicao)
        If resultadoRequisicao.CodigoHttp <> Net.HttpStatusCode.OK Then
            Return False
        End If

        Dim resultadoAcessos As AcessosJson = JsonConvert.DeserializeObject(Of AcessosJson)(resultadoRequisicao.Conteudo)

        For Each acesso As AcessoJson In resultadoAcessos.Acessos

            If acesso.PessoaId <> 0 Then
                Dim dataHoraAcesso As DateTime = ConverterUnixTimeParaDateTime(acesso.DataHoraUnix)
                Dim marcacaoOffline As New Marcacao

                marcacaoOffline.Data = dataHoraAcesso.Date
                marcacaoOffline.Hora = dataHoraAcesso.ToString(FORMATO_HORA_MINUTO)
                marcacaoOffline.Identificador = Convert.ToString(acesso.PessoaId)
                marcacaoOffline.Nsr = CInt(acesso.RegistroId)

                m_registrosOffline.Add(marcacaoOffline)
            End If
        Next

        If m_registrosOffline.Count > 0 Then
            configuracaoIdAccess.UltimoIdRegistrosOffline = resultadoAcessos.Acessos.Max(Function(x) x.RegistroId)
            modPRINCIPAL.SalvarUltimoNSR(configuracaoIdAccess.UltimoIdRegistrosOffline.ToString)
        End If

        Return True
    End Function

    Private Function ConverterUnixTimeParaDateTime(ByVal unixTime As Long) As DateTime
        Dim resultado As New DateTime(1970, 1, 1, 0, 0, 0, 0, DateTimeKind.Local)
        Return resultado.AddSeconds(unixTime).ToLocalTime()
    End Function

    Private Sub GravarArquivoBatidas()
        Using sw As New StreamWriter(m_appPath & "registros.txt", False, System.Text.Encoding.Default)


            For Each registro As Marcacao In m_registrosOffline


                sw.Write(registro.Nsr.ToString.PadLeft(10, "0"c))
                sw.Write(registro.Data.ToString("ddMMyyyy"))
                sw.Write(registro.Hora)
                sw.WriteLine(registro.Identificador.PadLeft(12, "0"c))
            Next

        End Using
    End Sub

    Private Function RetornarUltimoIdDigitalEquipamento(ByVal configuracao As ConfiguracaoIdAccess) As Long
        Dim url As String = CriarUrlServidor(configuracao, CARREGAR_OBJETO) & configuracao.SessaoWebService
        Dim configRequisicao As New CarregarListaDigitalIds
        configRequisicao.Objeto = OBJETO_DIGITAIS

        Dim resultadoRequisicao As RespostaRequisicao = EnviarRequisicao(url, configRequisicao)
        If resultadoRequisicao.CodigoHttp <> Net.HttpStatusCode.OK Then
            Return 0
        End If

        Dim resposta = JsonConvert.DeserializeObject(Of ListaUltimoId)(resultadoRequisicao.Conteudo)
        Dim listaUltimoIdDigital As List(Of DadosListaIds) = resposta.ListaDigitaisId

        If listaUltimoIdDigital.Count = 0 Then
            Return 0
        Else
            Return listaUltimoIdDigital.Max(Function(x) x.ListaIds)
        End If
    End Function

    Private Function CriarUrlServidor(ByVal configuracaoIdAccess As ConfiguracaoIdAccess, ByVal acao As String) As String
        Dim url As New System.Text.StringBuilder
        url.Append("http://")
        url.Append(configuracaoIdAccess.Ip)
        url.Append(":")
        url.Append(configuracaoIdAccess.Porta)
        url.Append("/")
        url.Append(acao)

        Return url.ToString
    End Function

    Private Function ConsistirNumeroIdentificador(ByVal pessoas As List(Of Funcionario), ByVal usarNumeroProvisorio As Boolean) As RetornoComunicacao
        Dim retorno As New RetornoComunicacao

        If pessoas.FindAll(Function(x) Len(x.Matricula) > 12).Count > 0 Then
            Return CriarRetornoErroComunicacao("O campo N° Identificador deve possuir no máximo 12 dígitos")
        End If

        If pessoas.FindAll(Function(x) Not ULong.TryParse(x.Matricula, Nothing)).Count > 0 Then
            Return CriarRetornoErroComunicacao("O campo N° Identificador deve conter somente números")
        End If

        If usarNumeroProvisorio Then
            For Each pessoa In pessoas

                Dim MsgErro As String = modPRINCIPAL.ConverterNumeroProvisorioParaEnvio(pessoa.NumeroProvisorio, 0UL)

                If Not String.IsNullOrEmpty(MsgErro) Then
                    Return CriarRetornoErroComunicacao(MsgErro)
                End If

            Next
        End If

        Return retorno
    End Function

    Private Function BuscarFuncionarios() As List(Of Funcionario)
        Dim listaDeFuncionarios As New List(Of Funcionario)

        If Not File.Exists(m_appPath & "fun_sai.txt") Then
            Return listaDeFuncionarios
        End If

        Dim Linha As String
        Using sr As New StreamReader(m_appPath & "fun_sai.txt", System.Text.Encoding.Default)

            While Not sr.EndOfStream
                Linha = sr.ReadLine

                Dim funcionario As New Funcionario

                funcionario.Matricula = TirarZerosEsquerda(Linha.Substring(0, 20).Trim)
                funcionario.Nome = Tira_Acentos(Linha.Substring(24, 50).Trim)
                funcionario.Senha = TiraZerosEsquerda(Linha.Substring(96, 6))
                funcionario.Situacao = Linha.Substring(94, 1)
                funcionario.NumeroProvisorio = Linha.Substring(105)

                If EhZero(funcionario.Matricula) Then Continue While

                listaDeFuncionarios.Add(funcionario)

            End While

            sr.Close()
        End Using

        Return listaDeFuncionarios
    End Function

    Private Function CriarTodasRelacoes(ByVal funcionarios As IEnumerable(Of Funcionario), ByVal configuracao As ConfiguracaoIdAccess) As RespostaRequisicao
        Dim resultadoRequisicao As RespostaRequisicao = CriarRegrasDeAcesso(funcionarios, configuracao)
        If resultadoRequisicao.CodigoHttp <> Net.HttpStatusCode.OK Then Return resultadoRequisicao

        Dim resultadoCriarObjeto As RetornoCriacaoObjetoJson = JsonConvert.DeserializeObject(Of RetornoCriacaoObjetoJson)(resultadoRequisicao.Conteudo)
        Dim listaRegraAcessoId As List(Of Long) = resultadoCriarObjeto.Ids

        resultadoRequisicao = CriarRelacaoRegrasDeAcessoHorarios(funcionarios, listaRegraAcessoId, configuracao)
        If resultadoRequisicao.CodigoHttp <> Net.HttpStatusCode.OK Then Return resultadoRequisicao

        resultadoRequisicao = CriarRelacaoRegrasDeAcessoFuncionarios(funcionarios, listaRegraAcessoId, configuracao)
        If resultadoRequisicao.CodigoHttp <> Net.HttpStatusCode.OK Then Return resultadoRequisicao

        resultadoRequisicao = CriarRelacaoRegrasDeAcessoPortais(listaRegraAcessoId, configuracao)
        If resultadoRequisicao.CodigoHttp <> Net.HttpStatusCode.OK Then Return resultadoRequisicao

        resultadoRequisicao = CriarGrupos(funcionarios, configuracao)
        If resultadoRequisicao.CodigoHttp <> Net.HttpStatusCode.OK Then Return resultadoRequisicao

        resultadoRequisicao = CriarRelacaoRegrasDePrivilegios(funcionarios, configuracao)
        If resultadoRequisicao.CodigoHttp <> Net.HttpStatusCode.OK Then Return resultadoRequisicao

        Return resultadoRequisicao
    End Function

    Private Function CriarRegrasDeAcesso(ByVal funcionarios As IEnumerable(Of Funcionario), ByVal configuracaoIdAccess As ConfiguracaoIdAccess) As RespostaRequisicao
        Dim configRequisicao As New CriarObjetoJson(Of RegraAcessoJson)
        Dim url As String = CriarUrlServidor(configuracaoIdAccess, CRIAR_OBJETO) & configuracaoIdAccess.SessaoWebService

        configRequisicao.Objeto = OBJETO_REGRA_ACESSO

        For Each funcionario As Funcionario In funcionarios
            configRequisicao.Valores.Add(CarregarDadosRegrasDeAcesso(funcionario))
        Next

        Dim resultadoRequisicao As RespostaRequisicao = EnviarRequisicao(url, configRequisicao)
        If resultadoRequisicao.CodigoHttp <> Net.HttpStatusCode.OK Then
            'Falha ao cadastrar regra de acesso
        End If

        Return resultadoRequisicao
    End Function

    Private Function CarregarDadosRegrasDeAcesso(ByVal funcionario As Funcionario) As RegraAcessoJson
        Dim regraAcesso As New RegraAcessoJson

        regraAcesso.Nome = m_traducao.TraduzPalavra("Regra acesso pessoa") & " " & funcionario.Matricula
        regraAcesso.Prioridade = 1
        regraAcesso.Tipo = 1

        Return regraAcesso
    End Function

    Private Function CriarRelacaoRegrasDeAcessoFuncionarios(ByVal funcionarios As IEnumerable(Of Funcionario), ByVal listaRegraAcessoId As List(Of Long), ByVal configuracaoIdAccess As ConfiguracaoIdAccess) As RespostaRequisicao
        Dim resultadoRequisicao As RespostaRequisicao
        Dim url As String = CriarUrlServidor(configuracaoIdAccess, CRIAR_OBJETO) & configuracaoIdAccess.SessaoWebService
        Dim configRequisicao As New CriarObjetoJson(Of RegraAcessoPessoaJson)

        configRequisicao.Objeto = OBJETO_REGRA_ACESSO_PESSOA

        For indice As Integer = 0 To listaRegraAcessoId.Count - 1
            Dim regraAcessoFuncionario As New RegraAcessoPessoaJson

            regraAcessoFuncionario.PessoaId = funcionarios(indice).Matricula
            regraAcessoFuncionario.RegraAcessoId = listaRegraAcessoId(indice)

            configRequisicao.Valores.Add(regraAcessoFuncionario)
        Next

        resultadoRequisicao = EnviarRequisicao(url, configRequisicao)

        Return resultadoRequisicao
    End Function

    Private Function CriarRelacaoRegrasDePrivilegios(ByVal funcionarios As IEnumerable(Of Funcionario), ByVal configuracao As ConfiguracaoIdAccess) As RespostaRequisicao
        Dim configRequisicao As New CriarObjetoJson(Of RegraPrivilegio)
        Dim url As String = CriarUrlServidor(configuracao, CRIAR_OBJETO) & configuracao.SessaoWebService

        configRequisicao.Objeto = OBJETO_REGRA_PRIVILEGIO_USUARIO

        Dim funcionariosMaster As IEnumerable(Of Funcionario) = funcionarios.Where(Function(funcionario) funcionario.Situacao.Equals("S"c))

        If funcionariosMaster.Count = 0 Then
            Return RetornarRequisicaoOK()
        End If

        For Each funcionario In funcionariosMaster
            configRequisicao.Valores.Add(New RegraPrivilegio With {.PessoaId = funcionario.Matricula, .Privilegio = PRIVILEGIO_MASTER})
        Next

        Dim resultadoRequisicao As RespostaRequisicao = EnviarRequisicao(url, configRequisicao)
        If resultadoRequisicao.CodigoHttp <> Net.HttpStatusCode.OK Then
            'Falha ao criar regras de privilégios
        End If
        Return resultadoRequisicao
    End Function

    Private Function CriarRelacaoRegrasDeAcessoHorarios(ByVal pessoas As IEnumerable(Of Funcionario), ByVal listaRegraAcesso As List(Of Long), ByVal configuracao As ConfiguracaoIdAccess) As RespostaRequisicao


        Dim resultadoRequisicao As RespostaRequisicao
        Dim url As String = CriarUrlServidor(configuracao, CRIAR_OBJETO) & configuracao.SessaoWebService
        Dim configRequisicao As New CriarObjetoJson(Of RegraAcessoHorarioJson)

        configRequisicao.Objeto = OBJETO_REGRA_ACESSO_HORARIO

        For index As Integer = 0 To listaRegraAcesso.Count - 1
            Dim regraAcessoHorario As New RegraAcessoHorarioJson

            regraAcessoHorario.HorarioId = 1
            regraAcessoHorario.RegraAcessoId = listaRegraAcesso(index)

            configRequisicao.Valores.Add(regraAcessoHorario)
        Next

        resultadoRequisicao = EnviarRequisicao(url, configRequisicao)


        Return resultadoRequisicao
    End Function

    Private Function CriarRelacaoRegrasDeAcessoPortais(ByVal listaRegraAcesso As List(Of Long), ByVal configuracaoIdAccess As ConfiguracaoIdAccess) As RespostaRequisicao
        Dim url As String = CriarUrlServidor(configuracaoIdAccess, CRIAR_OBJETO) & configuracaoIdAccess.SessaoWebService
        Dim configRequisicao As New CriarObjetoJson(Of PortalRegraAcessoJson)

        configRequisicao.Objeto = OBJETO_PORTAIS_REGRAS_ACESSO

        For index As Integer = 0 To listaRegraAcesso.Count - 1

            Dim regraAcessoPortal As New PortalRegraAcessoJson

            regraAcessoPortal.PortalId = 1 ' Portal de Entrada
            regraAcessoPortal.RegraAcessoId = listaRegraAcesso(index)

            configRequisicao.Valores.Add(
                regraAcessoPortal
            )

            If Modelo = TipoModelo.IdAccess Then
                regraAcessoPortal = New PortalRegraAcessoJson

                regraAcessoPortal.PortalId = 2 ' Portal de Saída
                regraAcessoPortal.RegraAcessoId = listaRegraAcesso(index)

                configRequisicao.Valores.Add(
                    regraAcessoPortal
                )
            End If

        Next

        Return EnviarRequisicao(url, configRequisicao)
    End Function

    Private Function CriarGrupos(ByVal funcionarios As IEnumerable(Of Funcionario), ByVal configuracao As ConfiguracaoIdAccess) As RespostaRequisicao
        Dim url As String = CriarUrlServidor(configuracao, CRIAR_OBJETO) & configuracao.SessaoWebService
        Dim configRequisicao As New CriarObjetoJson(Of GrupoPessoaJson)

        configRequisicao.Objeto = OBJETO_GRUPOS_USUARIOS

        'Id 1 salvo no equipamento é o grupo padrão
        For Each funcionario As Funcionario In funcionarios
            If funcionario.Situacao <> "A"c Then
                configRequisicao.Valores.Add(New GrupoPessoaJson With {.GrupoId = 1, .UsuarioId = funcionario.Matricula})
            End If
        Next

        Return EnviarRequisicao(url, configRequisicao)
    End Function

    Private Function ReceberDigitaisEquipamento(ByVal configuracao As ConfiguracaoIdAccess, ByVal tabelaDigitais As DataTable) As RetornoComunicacao
        Dim localDigitais As New FuncionariosDigitais
        Dim retorno As New RetornoComunicacao
        Try
            Dim agrupamentoFuncionarios = From digital In tabelaDigitais
                                          Group By lista = New With {Key .Matricula = digital.Field(Of String)("n_identificador"), Key .PessoaId = digital.Field(Of String)("pessoa_id")} Into Group
                                          Select Matricula = lista.Matricula, PessoaId = lista.PessoaId

            For Each funcionario In agrupamentoFuncionarios
                Dim dedoFuncionario As Integer = 0
                Dim configRequisicao As New CarregarDigitaisJson

                configRequisicao.Objeto = OBJETO_DIGITAIS
                configRequisicao.Condicao.Condicoes.Add("user_id", Convert.ToInt64(funcionario.Matricula))

                Dim url As String = CriarUrlServidor(configuracao, CARREGAR_OBJETO) & configuracao.SessaoWebService
                Dim resultadoRequisicao As RespostaRequisicao = EnviarRequisicao(url, configRequisicao)

                If resultadoRequisicao.CodigoHttp <> Net.HttpStatusCode.OK Then
                    Return CriarRetornoErroComunicacao("Houve uma falha ao receber digitais")
                End If

                Dim resultadoCarregar As DigitaisJson = JsonConvert.DeserializeObject(Of DigitaisJson)(resultadoRequisicao.Conteudo)
                Dim listaDigitais As List(Of DadosDigitalJson) = resultadoCarregar.ListaDigitais

                For Each digital As DadosDigitalJson In listaDigitais
                    Dim digitaisBancoDados As New FuncionariosDigitais.stDigital
                    digitaisBancoDados.Template = digital.Template
                    digitaisBancoDados.Dedo = dedoFuncionario

                    localDigitais.ExcluirDigital(digitaisBancoDados.ID)
                    localDigitais.IncluirDigital(digitaisBancoDados)

                    dedoFuncionario += 1
                Next

            Next
        Catch ex As Exception
            GravaErro(ex)
            retorno.Erro = True
            retorno.MsgErro = m_traducao.TraduzPalavra("Houve um erro inesperado") & " " & m_traducao.TraduzPalavra("na comunicação") & ": " & ex.Message
        Finally
            FinalizarSessao(configuracao)
        End Try

        Return retorno
    End Function

    Private Function ReceberListaDigitaisEquipamento(ByVal configuracao As ConfiguracaoIdAccess, ByRef tabelaDigitais As DataTableListaDigitais) As RetornoComunicacao
        tabelaDigitais = New DataTableListaDigitais

        If Modelo = TipoModelo.IdFace Then
            Dim url As String = CriarUrlServidor(configuracao, USER_LIST_IMAGES) & configuracao.SessaoWebService
            Dim resultadoRequisicao As RespostaRequisicao = EnviarRequisicao(url, Nothing)
            Dim pessoas = JsonConvert.DeserializeObject(Of PessoasComFaceNoEquipamentoJson)(resultadoRequisicao.Conteudo)

            Dim grupos = pessoas.Matriculas.Select(Function(x, i) New With {.indice = i, .valor = x}).GroupBy(
                Function(x) x.indice \ 100).Select(Function(x) x.Select(
                Function(v) v.valor).ToList).ToList

            For Each grupo In grupos
                url = CriarUrlServidor(configuracao, USER_GET_IMAGE_LIST) & configuracao.SessaoWebService
                resultadoRequisicao = EnviarRequisicao(url, New CondicaoFaceJson With {.Matriculas = grupo})

                If resultadoRequisicao.CodigoHttp <> Net.HttpStatusCode.OK Then
                    Return CriarRetornoErroComunicacao("Houve uma falha ao receber digitais")
                End If

                Dim resultadoFaces = JsonConvert.DeserializeObject(Of FacesRecebimentoJson)(resultadoRequisicao.Conteudo)

                For Each face In resultadoFaces.Faces
                    tabelaDigitais.IncluirLinha(face.Matricula, 10, String.Format("{0} - 0", face.Matricula), Convert.FromBase64String(face.Imagem), TipoBiometria)
                Next
            Next
        Else
            Dim configRequisicao As New CarregarDigitaisJson
            configRequisicao.Objeto = OBJETO_DIGITAIS

            Dim url As String = CriarUrlServidor(configuracao, CARREGAR_OBJETO) & configuracao.SessaoWebService
            Dim resultadoRequisicao As RespostaRequisicao = EnviarRequisicao(url, configRequisicao)

            If resultadoRequisicao.CodigoHttp <> Net.HttpStatusCode.OK Then
                Return CriarRetornoErroComunicacao("Falha ao receber as digitais")
            End If

            Dim resultadoCarregar As DigitaisJson = JsonConvert.DeserializeObject(Of DigitaisJson)(resultadoRequisicao.Conteudo)
            Dim listaDigitais As List(Of DadosDigitalJson) = resultadoCarregar.ListaDigitais

            Dim indice As Integer = 1
            Dim ultimaMatriculaInserida As Long
            For Each itemDigital In (From p In listaDigitais Order By p.Matricula)

                If itemDigital.Matricula = ultimaMatriculaInserida Then
                    indice += 1
                Else
                    indice = 1
                End If

                tabelaDigitais.IncluirLinha(itemDigital.Matricula, indice,
                                            String.Format("{0} - {1}", itemDigital.Matricula, itemDigital.DigitalId),
                                            itemDigital.Template, TipoBiometria)

                ultimaMatriculaInserida = itemDigital.Matricula
            Next
        End If

        Return CriarRetornoComunicacaoConcluida()
    End Function

    Private Function ReceberDigitaisEquipamentoPessoa(ByVal configuracao As ConfiguracaoIdAccess, identificador As String) As RetornoComunicacao
        Dim retorno As New RetornoComunicacao

        Try
            Dim tabelaDigitaisBanco As New DataTable
            With tabelaDigitaisBanco.Columns
                .Add("n_identificador", GetType(String))
                .Add("template", GetType(Byte()))
                .Add("dedo", GetType(Integer))
                .Add("template_codigo", GetType(String))
                .Add("template_qualidade", GetType(Integer))
            End With

            If Modelo = TipoModelo.IdFace Then
                Dim url As String = CriarUrlServidor(configuracao, USER_GET_IMAGE) & configuracao.SessaoWebService & String.Format("&user_id={0}&get_timestamp=1", identificador)
                Dim resultadoRequisicao As RespostaRequisicao = EnviarRequisicao(url, Nothing)

                If resultadoRequisicao.CodigoHttp <> Net.HttpStatusCode.OK Then
                    Return CriarRetornoErroComunicacao("Houve uma falha ao receber digitais")
                Else
                    Dim dedo = 10
                    Dim templateCodigo = String.Format("{0} - 0", identificador)
                    Dim resultadoCarregar As DadosFaceEnvioJson = JsonConvert.DeserializeObject(Of DadosFaceEnvioJson)(resultadoRequisicao.Conteudo)

                    tabelaDigitaisBanco.Rows.Add(identificador, Convert.FromBase64String(resultadoCarregar.Imagem), dedo, templateCodigo)
                End If
            Else
                Dim configRequisicao As New CarregarDigitaisJson
                configRequisicao.Objeto = OBJETO_DIGITAIS
                configRequisicao.Condicao.Condicoes.Add("user_id", Convert.ToInt64(identificador))

                Dim url As String = CriarUrlServidor(configuracao, CARREGAR_OBJETO) & configuracao.SessaoWebService
                Dim resultadoRequisicao As RespostaRequisicao = EnviarRequisicao(url, configRequisicao)

                If resultadoRequisicao.CodigoHttp <> Net.HttpStatusCode.OK Then
                    Return CriarRetornoErroComunicacao("Houve uma falha ao receber digitais")
                End If

                Dim contador As Integer = 0

                Dim resultadoCarregar As DigitaisJson = JsonConvert.DeserializeObject(Of DigitaisJson)(resultadoRequisicao.Conteudo)
                Dim listaDigitais As List(Of DadosDigitalJson) = resultadoCarregar.ListaDigitais

                For Each digital As DadosDigitalJson In listaDigitais
                    contador += 1
                    Dim templateCodigo As String = String.Format("{0} - {1}", digital.Matricula, digital.DigitalId)
                    tabelaDigitaisBanco.Rows.Add(identificador, digital.Template, contador, templateCodigo)
                Next
            End If

            If tabelaDigitaisBanco.Rows.Count > 0 Then
                With New FuncionariosDigitais
                    .ApagarDigitaisBancoFuncionario(tabelaDigitaisBanco)
                    .SalvaDigital(tabelaDigitaisBanco)
                End With
            End If

        Catch ex As Exception
            GravaErro(ex)
            retorno.Erro = True
            retorno.MsgErro = m_traducao.TraduzPalavra("Houve um erro inesperado") & " " & m_traducao.TraduzPalavra("na comunicação") & ": " & ex.Message
        Finally
            FinalizarSessao(configuracao)
        End Try

        Return retorno
    End Function

    Private Function ApagarDigitaisEquipamento(ByVal configuracao As ConfiguracaoIdAccess, ByVal digitais As IEnumerable(Of String)) As RetornoComunicacao
        Dim listaMatriculas As New List(Of Long)

        For Each digital As String In digitais
            listaMatriculas.Add(Convert.ToInt64(digital.Split("-"c)(0)))
        Next

        Dim url As String
        Dim resultadoRequisicao As RespostaRequisicao
        If Modelo = TipoModelo.IdFace Then
            Dim codigoMatriculaApagar As Long = listaMatriculas.First
            Dim pessoas = CarregarPessoasEquipamento(configuracao)

            If Not pessoas.Any(Function(x) x.Codigo = codigoMatriculaApagar) Then
                Return CriarRetornoComunicacaoConcluida()
            End If

            url = CriarUrlServidor(configuracao, USER_DESTROY_IMAGE) & configuracao.SessaoWebService
            resultadoRequisicao = EnviarRequisicao(url, New CondicaoFaceJson With {
                .Matricula = codigoMatriculaApagar
            })
        Else
            Dim configRequisicao As New RemoverObjetoDigitalJson
            configRequisicao.Objeto = OBJETO_DIGITAIS
            configRequisicao.Condicao.Condicoes.Add("user_id", listaMatriculas.ToArray)
            url = CriarUrlServidor(configuracao, REMOVER_OBJETO) & configuracao.SessaoWebService
            resultadoRequisicao = EnviarRequisicao(url, configRequisicao)
        End If

        If resultadoRequisicao.CodigoHttp <> Net.HttpStatusCode.OK Then
            Return CriarRetornoErroComunicacao("Falha ao apagar digitais")
        End If

        Return CriarRetornoComunicacaoConcluida()
    End Function

    Private Function ApagarTodasDigitaisEquipamento(ByVal configuracao As ConfiguracaoIdAccess) As RetornoComunicacao
        Dim resultadoRequisicao As RespostaRequisicao
        If Modelo = TipoModelo.IdFace Then
            Dim url As String = CriarUrlServidor(configuracao, USER_DESTROY_IMAGE) & configuracao.SessaoWebService
            resultadoRequisicao = EnviarRequisicao(url, New CondicaoFaceJson With {.Todas = True})
        Else
            Dim url As String = CriarUrlServidor(configuracao, REMOVER_OBJETO) & configuracao.SessaoWebService
            Dim configRequisicao As New RemoverObjetoDigitalJson
            configRequisicao.Objeto = OBJETO_DIGITAIS
            resultadoRequisicao = EnviarRequisicao(url, configRequisicao)
        End If

        If resultadoRequisicao.CodigoHttp <> Net.HttpStatusCode.OK Then
            Return CriarRetornoErroComunicacao("Falha ao apagar digitais")
        End If

        Return CriarRetornoComunicacaoConcluida()
    End Function

    Private Function ExtrairTemplateEquipamento(ByVal configuracao As ConfiguracaoIdAccess, ByVal digital As Bitmap, ByRef templateResultado As ResultadoTemplate) As RetornoComunicacao
        Dim url As String = CriarUrlServidor(configuracao, EXTRAIR_TEMPLATE) & configuracao.SessaoWebService & "&width=" & digital.Width & "&height=" & digital.Height
        Dim resultadoRequisicao As RespostaRequisicao = EnviarRequisicao(url, GetBytes(digital))

        templateResultado = JsonConvert.DeserializeObject(Of ResultadoTemplate)(resultadoRequisicao.Conteudo)

        If resultadoRequisicao.CodigoHttp <> Net.HttpStatusCode.OK Then
            Return CriarRetornoErroComunicacao("Falha ao extrair template")
        End If

        Return CriarRetornoComunicacaoConcluida()
    End Function

    Private Function MergeTemplateEquipamento(ByVal configuracao As ConfiguracaoIdAccess, ByVal templates As List(Of Byte())) As RetornoComunicacao
        Dim url As String
        Dim resultadoRequisicao As RespostaRequisicao
        Dim templateBytes As New List(Of Byte)

        templateBytes.AddRange(templates(0))
        templateBytes.AddRange(templates(1))
        templateBytes.AddRange(templates(2))

        url = CriarUrlServidor(configuracao, COMPARAR_TEMPLATE) & configuracao.SessaoWebService &
        "&size0=" & templates(0).Length & "&size1=" & templates(1).Length & "&size2=" & templates(2).Length
        resultadoRequisicao = EnviarRequisicao(url, templateBytes.ToArray)

        If resultadoRequisicao.CodigoHttp <> Net.HttpStatusCode.OK Then
            Return CriarRetornoErroComunicacao(resultadoRequisicao.Conteudo)
        End If

        Return CriarRetornoComunicacaoConcluida()
    End Function

    Private Function GetBytes(ByVal digital As Bitmap) As Byte()
        Dim listaBytes As New List(Of Byte)

        For y As Integer = 0 To digital.Height - 1
            For x As Integer = 0 To digital.Width - 1
                listaBytes.Add(digital.GetPixel(x, y).G)
            Next
        Next

        Return listaBytes.ToArray
    End Function

    Private Function CriarRetornoErroComunicacao(ByVal mensagem As String) As RetornoComunicacao
        Dim retorno As New RetornoComunicacao

        retorno.Erro = True
        retorno.MsgErro = m_traducao.TraduzPalavra(mensagem) & "."

        Return retorno
    End Function

    Private Function CriarRetornoComunicacaoConcluida() As RetornoComunicacao
        Dim retorno As New RetornoComunicacao

        retorno.Erro = False
        retorno.MsgErro = String.Empty

        Return retorno
    End Function

    Private Function EnviarRequisicao(ByVal url As String, ByVal conteudo As Object) As RespostaRequisicao
        Dim requisicao As System.Net.HttpWebRequest = DirectCast(Net.WebRequest.Create(url), Net.HttpWebRequest)
        requisicao.Method = "POST"
        requisicao.Timeout = 3000
        requisicao.KeepAlive = False
        requisicao.ProtocolVersion = Net.HttpVersion.Version10

        Try
            If conteudo IsNot Nothing Then
                Using requisicaoStream As IO.Stream = requisicao.GetRequestStream()
                    If conteudo.GetType Is GetType(Byte()) Then
                        requisicao.ContentType = "application/octet-stream"
                        requisicaoStream.Write(conteudo, 0, conteudo.Length)
                    Else
                        requisicao.ContentType = "application/json"

                        Dim configSerialize As New JsonSerializerSettings
                        configSerialize.NullValueHandling = NullValueHandling.Ignore
                        configSerialize.Formatting = Formatting.Indented

                        Using streamWriter As StreamWriter = New StreamWriter(requisicaoStream)
                            streamWriter.Write(JsonConvert.SerializeObject(conteudo, configSerialize))
                        End Using
                    End If
                End Using
            Else
                requisicao.ContentLength = 0
            End If

            Dim resposta As System.Net.HttpWebResponse = DirectCast(requisicao.GetResponse, Net.HttpWebResponse)
            Dim httpResponse As Net.HttpStatusCode

            httpResponse = resposta.StatusCode

            Dim conteudoResposta As String

            Using reader As IO.StreamReader = New IO.StreamReader(resposta.GetResponseStream())
                conteudoResposta = reader.ReadToEnd
            End Using

            Return New RespostaRequisicao(httpResponse, conteudoResposta)
        Catch ex As Net.WebException
            'Se o equipamento não ligar quando transmitir a rede, o retorno da requisição será nulo, dessa forma a aplicação não ficará travada
            If ex.Response Is Nothing Then
                If url.Contains(ENVIAR_CONFIGURACOES) Then
                    Return New RespostaRequisicao(Net.HttpStatusCode.OK, Nothing)
                Else
                    Return New RespostaRequisicao(Net.HttpStatusCode.BadGateway, Nothing)
                End If
            End If

            Dim resposta As System.Net.HttpWebResponse = DirectCast(ex.Response, Net.HttpWebResponse)
            Dim httpResponse As Net.HttpStatusCode

            httpResponse = resposta.StatusCode

            Dim conteudoResposta As String

            Using reader As IO.StreamReader = New IO.StreamReader(resposta.GetResponseStream())
                conteudoResposta = reader.ReadToEnd()
            End Using
            If conteudoResposta.Contains("code") Then
                Return TratarErroComunicacao(conteudoResposta, httpResponse)
            Else
                Return New RespostaRequisicao(httpResponse, conteudoResposta)
            End If

        End Try
    End Function

    Private Function TratarErroComunicacao(ByVal conteudo As String, ByVal codigoRetorno As System.Net.HttpStatusCode) As RespostaRequisicao
        Dim resultadoErro As TratarErro
        Dim msgErro As String = String.Empty
        resultadoErro = JsonConvert.DeserializeObject(Of TratarErro)(conteudo)

        Select Case resultadoErro.Codigo
            Case 1
                If resultadoErro.Mensagem = "Template exists" Then
                    msgErro = "Digital já cadastrada"
                ElseIf resultadoErro.Mensagem = "Different fingerprints" Then
                    msgErro = "Digitais informadas são diferentes"
                ElseIf resultadoErro.Mensagem = "Node or attribute not found. Node path: config->modules->module[name=catra]->param[name=anti_passback]" Then
                    msgErro = "Configuração de catraca não disponível"
                Else
                    msgErro = "Falha na comunicação"
                End If

            Case 2
                msgErro = m_traducao.TraduzPalavra("Limite máximo de usuários atingido") & "."
            Case Else
                msgErro = resultadoErro.Mensagem
        End Select

        Return New RespostaRequisicao(codigoRetorno, msgErro)
    End Function

    Private Function ConverterConfiguracaoParaJson(ByVal configuracaoIdAccess As ConfiguracaoIdAccess) As ConfiguracaoRedeJson
        Dim config As New ConfiguracaoRedeJson

        config.IP = configuracaoIdAccess.Ip
        config.PortaWebServer = configuracaoIdAccess.Porta
        config.Mascara = configuracaoIdAccess.MascaraSubRede
        config.Gateway = configuracaoIdAccess.Gateway

        Return config
    End Function

    Private Function CarregarDadosPessoaJson(ByVal pessoa As Funcionario, ByVal configuracao As ConfiguracaoIdAccess) As PessoaJson
        Dim resultadoHash As SenhaHashPessoaJson = BuscarSenhaHashPessoaJson(pessoa.Senha, configuracao)
        Return New PessoaJson With {
            .Codigo = pessoa.Matricula,
            .Nome = pessoa.Nome,
            .Registro = pessoa.Matricula,
            .Senha = resultadoHash.Senha,
            .CalculoHash = resultadoHash.CalculoHash
        }
    End Function

    Private Function BuscarSenhaHashPessoaJson(ByVal senha As String, ByVal configuracaoIdAccess As ConfiguracaoIdAccess) As SenhaHashPessoaJson
        Dim senhaHash As New SenhaHashPessoaJson With {
            .Senha = String.Empty,
            .CalculoHash = String.Empty
        }

        If String.IsNullOrEmpty(senha) Then
            Return senhaHash
        End If

        Dim url As String = CriarUrlServidor(configuracaoIdAccess, CRIAR_SENHA_PESSOA) & configuracaoIdAccess.SessaoWebService
        Dim objetoSenhaJson As New SenhaPessoaJson With {
            .Senha = senha
        }

        Dim resultadoRequisicao As RespostaRequisicao = EnviarRequisicao(url, objetoSenhaJson)

        If resultadoRequisicao.CodigoHttp <> Net.HttpStatusCode.OK Then
            Return senhaHash
        Else
            senhaHash = JsonConvert.DeserializeObject(Of SenhaHashPessoaJson)(resultadoRequisicao.Conteudo)
            Return senhaHash
        End If
    End Function

    Private Function RetornarRequisicaoOK() As RespostaRequisicao
        Return New RespostaRequisicao(Net.HttpStatusCode.OK, String.Empty)
    End Function

    Private Function EnviarCartoesProximidade(ByVal pessoas As IEnumerable(Of Funcionario), ByVal configuracao As ConfiguracaoIdAccess) As RespostaRequisicao
        Dim url As String = CriarUrlServidor(configuracao, CRIAR_OBJETO) & configuracao.SessaoWebService
        Dim configRequisicao As New CartoesJson

        configRequisicao.Objeto = OBJETO_CARTOES

        'Cartões no equipamento são inteiros de 64 bits sem sinal (valor mínimo = 0)
        For indice As Integer = 0 To pessoas.Count - 1
            Dim pessoaCartao As New CartaoJson
            pessoaCartao.Id = pessoas(indice).Matricula
            pessoaCartao.PessoaId = pessoas(indice).Matricula
            If configuracao.UsarNumeroProvisorio AndAlso Not String.IsNullOrEmpty(pessoas(indice).NumeroProvisorio) Then
                If pessoas(indice).NumeroProvisorio.Contains(",") Then
                    modPRINCIPAL.ConverterNumeroProvisorioParaEnvio(pessoas(indice).NumeroProvisorio, pessoaCartao.Numero)
                Else
                    modPRINCIPAL.ConverterNumeroProvisorioParaEnvio("0," & pessoas(indice).NumeroProvisorio, pessoaCartao.Numero)
                End If
            Else
                pessoaCartao.Numero = System.Convert.ToUInt64(pessoas(indice).Matricula)
            End If

            configRequisicao.Cartoes.Add(pessoaCartao)
        Next

        Return EnviarRequisicao(url, configRequisicao)
    End Function

    Private Sub SalvarEnvioOK(ByVal funcionarios As List(Of Funcionario))
        Dim arquivo As String = String.Format("{0}envio_ok.txt", m_appPath)

        Using sw As New IO.StreamWriter(arquivo, False, System.Text.Encoding.Default)
            For Each funcionario As Funcionario In funcionarios
                sw.WriteLine(funcionario.Matricula)
            Next
            sw.Close()
        End Using
    End Sub

#End Region
End Class
