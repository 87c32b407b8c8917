' Drives a time-recording device through the Controlid library's RepCid object: loading connection
' settings, pushing the clock, the employer, employees and biometrics, and pulling records, status
' and templates. Every public operation follows the same pattern: Conectar (up to three
' TentarConectar attempts), then one or more RepCid or REST calls, then Desconectar in a Finally
' block. The outcome is reported as a RetornoComunicacao rather than an exception. Data is
' exchanged with the rest of the program through fixed-width text files under _appPath, the
' BancoDeDados tables and the FuncionariosDigitais helper. Model-specific paths are chosen with
' modPRINCIPAL.EhModeloRepiDClass, and Cancelar sets a flag that the long loops poll.
Imports System.IO
Imports System.Net.Sockets
Imports System.Net
Imports System.Text
Imports System.Drawing
Imports Controlid

''' <summary>
''' One instance serves one equipment number. The settings loaded in the constructor stay in
''' Configuracao and are written back to the database when the NSR changes or the biometric type is
''' detected.
''' </summary>
Public Class Comunicacao

    ''' <summary>
    ''' Cancellation flag set by Cancelar and checked once per item by the send, receive, list and
    ''' delete loops. Most of those loops reset it to False when they start, so for them a Cancelar
    ''' issued before the operation begins is discarded.
    ''' </summary>
    Private m_cancelar As Boolean
    ''' <summary>
    ''' Single device session shared by every method. Each operation opens it through Conectar and
    ''' closes it with Desconectar in its Finally block, so overlapping calls on one instance would
    ''' share and close the same session.
    ''' </summary>
    Private m_comRepIDX As RepCid = New RepCid
    ''' <summary>
    ''' Supplies the SQL fragments for the document column and persists received biometrics through
    ''' SalvarBiometria.
    ''' </summary>
    Private m_funcionariosDigitais As FuncionariosDigitais = New FuncionariosDigitais
    ''' <summary>
    ''' Source and target of the saved configuration (ObterConfiguracao, SalvarConfiguracao) and of
    ''' ad hoc queries. It is created in the constructor before CarregarConfiguracoes can need it as
    ''' a fallback.
    ''' </summary>
    Private m_bancoDados As BancoDeDados
    ''' <summary>
    ''' Active settings. The last NSR and the detected biometric type stored here are saved back
    ''' with SalvarConfiguracao under _numeroEquipamento.
    ''' </summary>
    Public Property Configuracao As Configuracoes
    ''' <summary>
    ''' Set by TentarConectar on success. EnviarDataHora, EnviarEmpresa, EnviarFuncionarios and the
    ''' biometric send methods clear it after disconnecting, and the first three skip Conectar while
    ''' it is True.
    ''' </summary>
    Public Property Conectado As Boolean

    Private ReadOnly Property IpComunicacaoIdClass As String
        Get
            Return String.Format("https://{0}:{1}", Me.Configuracao.IP, Me.Configuracao.Porta)
        End Get
    End Property


    ''' <summary>
    ''' Results of the device connect calls. TentarConectar treats anything but OK as a failure, and
    ''' RetornarMensagemErroConexao turns the code into text, with ErroOutro falling to its generic
    ''' message.
    ''' </summary>
    Public Enum ErrosRep
        OK = 1
        ErroConexao = 2
        ErroAutenticacao = 3
        ErroNaoOcioso = 4
        ErroOutro = 5
    End Enum


    Public Enum TipoComunicacao As Byte
        TCPIP = 0
    End Enum

    ''' <summary>
    ''' Controls how RetornarNumeroLidoRfId reads a card number: FormatoDecimal converts the whole
    ''' string, while FormatoSimples splits it into a high part and a low part.
    ''' </summary>
    Public Enum TipoRfid
        FormatoSimples = 0
        FormatoDecimal = 1
    End Enum

    ''' <summary>
    ''' Values of Configuracao.NumeroProvisorio: whether the employee's provisional number replaces
    ''' the barcode, replaces the RFID number, or is ignored when users are sent.
    ''' </summary>
    Public Enum NProvisorio As Byte
        NaoUtilizar = 0
        EnviarComoBarras = 1
        EnviarComoRFID = 2
    End Enum

    ''' <summary>
    ''' Fingerprint reader chosen by ConsultarConfiguracoesHamster for CapturarDigital and
    ''' JuntarTemplates.
    ''' </summary>
    Public Enum TipoBiometria As Integer
        Futronic = 0
        IdBio = 1
    End Enum

    ''' <summary>
    ''' Biometric kind of the device. NaoInformado is replaced by Facial or Digital on the first
    ''' successful connection, and Facial routes template deletion and user sending through the
    ''' iDClassFacial calls.
    ''' </summary>
    Public Enum TipoBiometriaConfiguracao As Byte
        NaoInformado = 0
        Digital
        Facial
    End Enum

    ''' <summary>
    ''' Result of every public operation: Erro False with an empty MsgErro means success. EstiloMsg
    ''' is filled only for connection failures and for the no-records and cancel cases of
    ''' ReceberRegistros; otherwise callers see its default.
    ''' </summary>
    Public Structure RetornoComunicacao
        Public Erro As Boolean
        Public MsgErro As String
        Public EstiloMsg As MsgBoxStyle
    End Structure

    ''' <summary>
    ''' Connection and sending settings, filled either from the text file read by
    ''' CarregarConfiguracoes or from the database. Properties with initializers hold the defaults a
    ''' fresh instance starts with.
    ''' </summary>
    Public Class Configuracoes
        Public Property IP As String
        Public Property Porta As Integer = 443
        Public Property ChaveComunicacao As UInteger = 1
        Public Property VeraoDataInicio As Date
        Public Property VeraoDataFim As Date
        Public Property ComunicacaoUSB As Boolean
        ''' <summary>
        ''' Maximum barcode length kept by FormatarBarras, which keeps the rightmost BarrasDigitos
        ''' characters.
        ''' </summary>
        Public Property BarrasDigitos As Decimal = 10
        Public Property Usuario As String = "admin"
        Public Property Senha As String = "admin"
        ''' <summary>
        ''' Holds an NProvisorio value as an integer and is cast to that enum wherever users are
        ''' sent.
        ''' </summary>
        Public Property NumeroProvisorio As Integer
        ''' <summary>
        ''' Last record sequence number already received; ReceberRegistros asks the device only for
        ''' records after it.
        ''' </summary>
        Public Property NSR As Integer = 0
        Public Property TipoComunicacao As TipoComunicacao
        Public Property TipoFormatoRFID As TipoRfid
        Public Property BloquearRegistroPorTeclado As Boolean
        Public Property TipoBiometria As TipoBiometriaConfiguracao

    End Class


    ''' <summary>
    ''' Loads the settings at once so Configuracao is ready before any other call. The database
    ''' object must exist first because CarregarConfiguracoes falls back to it.
    ''' </summary>
    Public Sub New(numeroEquipamento As Integer)
        _numeroEquipamento = numeroEquipamento
        m_bancoDados = New BancoDeDados
        Configuracao = CarregarConfiguracoes()
    End Sub

    ''' <summary>
    ''' Prefers the settings text file and uses the database only when the file is missing or
    ''' reading it throws. In that case the error is logged and the database copy is returned
    ''' instead of a partial object. Properties not in the file (communication type, RFID format,
    ''' keyboard lock, biometric type) keep their defaults on the file path.
    ''' </summary>
    Public Function CarregarConfiguracoes() As Configuracoes
        Try
            Dim caminhoArquivo = modPRINCIPAL.RetornaCaminhoArquivoConfigs()

            If File.Exists(caminhoArquivo) Then
                Dim config As New Configuracoes()
                Using leitorConfiguracao As StreamReader = New StreamReader(caminhoArquivo, System.Text.Encoding.Default)
                    ' The file is positional, one value per line, in this order: IP, port, key,
                    ' DST start, DST end, USB flag, barcode digits, user, password and
                    ' provisional-number mode. A missing or misplaced line shifts every later
                    ' value.
                    config.IP = leitorConfiguracao.ReadLine
                    config.Porta = Convert.ToInt32(leitorConfiguracao.ReadLine)
                    config.ChaveComunicacao = Convert.ToUInt32(leitorConfiguracao.ReadLine)

                    Dim dataInicio = leitorConfiguracao.ReadLine()
                    ' A blank or non-date line leaves the date at Nothing, which EnviarConfigs
                    ' treats as no DST window and sends zeros for.
                    config.VeraoDataInicio = If(IsDate(dataInicio), Convert.ToDateTime(dataInicio), Nothing)

                    Dim dataFim = leitorConfiguracao.ReadLine()
                    config.VeraoDataFim = If(IsDate(dataFim), Convert.ToDateTime(dataFim), Nothing)

                    Boolean.TryParse(leitorConfiguracao.ReadLine(), config.ComunicacaoUSB)
                    ' Implicit string-to-Decimal conversion; a non-numeric line throws and sends
                    ' the whole load to the database fallback.
                    config.BarrasDigitos = leitorConfiguracao.ReadLine()
                    config.Usuario = leitorConfiguracao.ReadLine()
                    config.Senha = leitorConfiguracao.ReadLine()
                    Integer.TryParse(leitorConfiguracao.ReadLine(), config.NumeroProvisorio)
                    ' The NSR is not stored in the file; it comes from
                    ' modPRINCIPAL.RetornaUltimoNSR.
                    config.NSR = Convert.ToInt32(modPRINCIPAL.RetornaUltimoNSR)
                    leitorConfiguracao.Close()
                End Using

                Return config
            End If
        Catch ex As Exception
            GravaErro(ex)
        End Try

        ' Reached when the file does not exist, or after a logged exception while reading it.
        Return m_bancoDados.ObterConfiguracao(_numeroEquipamento)
    End Function

    ''' <summary>
    ''' Sets the device clock to the computer's current time, then sends the DST window. Only the
    ''' DST call's result flag is checked.
    ''' </summary>
    Public Function EnviarConfigs() As RetornoComunicacao
        Dim retorno As New RetornoComunicacao
        Try
            retorno = Conectar()

            If retorno.Erro Then Return retorno

            'Enviando data e hora
            m_comRepIDX.GravarDataHora(DateTime.Now)

            'Enviando horário de verão
            Dim retornoIo As Boolean
            ' Nothing is the default Date, so an unset or unparsable start date takes the Else
            ' branch. When a start date exists, the end date is sent as stored.
            If Me.Configuracao.VeraoDataInicio <> Nothing Then
                m_comRepIDX.GravarConfigHVerao(Me.Configuracao.VeraoDataInicio.Year, Me.Configuracao.VeraoDataInicio.Month, Me.Configuracao.VeraoDataInicio.Day, Me.Configuracao.VeraoDataFim.Year, Me.Configuracao.VeraoDataFim.Month, Me.Configuracao.VeraoDataFim.Day, retornoIo)
            Else
                ' All-zero parts send no DST window.
                m_comRepIDX.GravarConfigHVerao(0, 0, 0, 0, 0, 0, retornoIo)
            End If

            ' retornoIo starts False, so a call that does not set it counts as a failure.
            If Not retornoIo Then
                retorno.MsgErro = "Falha ao enviar horário de verão"
                retorno.Erro = True
            End If
        Catch ex As Exception
            retorno.MsgErro = "Houve um erro ao enviar as configurações" & vbNewLine & vbNewLine & "Mensagem: " & ex.Message
            retorno.Erro = True
            GravaErro(ex)
        Finally
            ' Also runs on the early return after a failed Conectar.
            If m_comRepIDX IsNot Nothing Then m_comRepIDX.Desconectar()
        End Try
        Return retorno
    End Function

    ''' <summary>
    ''' Opens its own session, reads the device info block and returns only the current NSR through
    ''' the ByRef argument. The session is closed again in Finally, so ReceberRegistros must
    ''' reconnect afterwards.
    ''' </summary>
    Public Function RetornaUltimoNSREquipamento(ByRef nsr As Integer) As RetornoComunicacao
        Dim retorno As New RetornoComunicacao
        Dim numSerieAtual As String = ""

        Try
            'Conectando
            retorno = Conectar()
            If retorno.Erro Then Return retorno

            Dim tamanhoBobina As UInteger
            Dim restanteBobina As UInteger
            Dim tempoTotalLigado As UInteger
            Dim quantCortes As UInteger
            Dim papelAcumulado As UInteger
            Dim NSRAtual As UInteger

            ' LerInfo fills all seven outputs in one call; only the NSR is used here.
            m_comRepIDX.LerInfo(numSerieAtual, tamanhoBobina, restanteBobina, tempoTotalLigado, quantCortes, papelAcumulado, NSRAtual)

            ' Narrowing from UInteger to Integer; a value above Integer.MaxValue overflows and
            ' lands in the Catch.
            nsr = NSRAtual
        Catch ex As Exception
            retorno.MsgErro = "Houve um erro ao receber o último NSR" & vbNewLine & vbNewLine & "Mensagem: " & ex.Message
            retorno.Erro = True
            GravaErro(ex)
        Finally
            If m_comRepIDX IsNot Nothing Then m_comRepIDX.Desconectar()
        End Try

        Return retorno
    End Function

    ''' <summary>
    ''' Connects once, replaces the caller's table with an empty two-column table (Propriedade,
    ''' Valor) and fills it through one of two readers. The chosen reader closes the session in its
    ''' own Finally.
    ''' </summary>
    Public Function ReceberStatus(ByRef dataTableSTATUS As DataTable) As RetornoComunicacao

        Dim retorno As New RetornoComunicacao

        'Conectando
        retorno = Conectar()
        If retorno.Erro Then Return retorno

        dataTableSTATUS = New DataTable
        dataTableSTATUS.Columns.Add("Propriedade", GetType(String))
        dataTableSTATUS.Columns.Add("Valor", GetType(String))

        ' The REST reader is used only for the iDClass model whose firmware string equals that
        ' exact literal. Every other case, including other iDClass firmware, reads through
        ' LerInfo.
        If modPRINCIPAL.EhModeloRepiDClass AndAlso m_comRepIDX.VersaoFW = "318 - 618" Then
            Return Me.ReceberStatusIdClass(dataTableSTATUS)
        Else
            Return Me.ReceberStatusIdx(dataTableSTATUS)
        End If
    End Function

    ''' <summary>
    ''' Reads the device info block and adds one row per value. It assumes the caller has already
    ''' connected, as ReceberStatus does, and disconnects at the end.
    ''' </summary>
    Public Function ReceberStatusIdx(ByRef dataTableSTATUS As DataTable) As RetornoComunicacao
        Dim retorno As New RetornoComunicacao
        Dim numeroSerialAtual As String = ""
        Try

            Dim tamanhoBobina As UInteger
            Dim restanteBobina As UInteger
            Dim tempoTotalLigado As UInteger
            Dim quantCortes As UInteger
            Dim papelAcumulado As UInteger
            Dim NSRAtual As UInteger

            m_comRepIDX.LerInfo(numeroSerialAtual, tamanhoBobina, restanteBobina, tempoTotalLigado, quantCortes, papelAcumulado, NSRAtual)
            AdicionarLinhaDataTable(dataTableSTATUS, "Número Serial", numeroSerialAtual)
            AdicionarLinhaDataTable(dataTableSTATUS, "Tamanho da Bobina", tamanhoBobina.ToString)
            AdicionarLinhaDataTable(dataTableSTATUS, "Restante da Bobina", restanteBobina.ToString)
            ' The uptime counter is formatted by modPRINCIPAL.HoraMinutos; the other counters are
            ' shown raw.
            AdicionarLinhaDataTable(dataTableSTATUS, "Tempo Total Ligado", modPRINCIPAL.HoraMinutos(tempoTotalLigado))
            AdicionarLinhaDataTable(dataTableSTATUS, "Quantidade de Cortes", quantCortes.ToString)
            AdicionarLinhaDataTable(dataTableSTATUS, "Papel Acumulado", papelAcumulado.ToString)
            AdicionarLinhaDataTable(dataTableSTATUS, "NSR Atual", NSRAtual.ToString)
        Catch ex As Exception
            retorno.MsgErro = "Houve um erro ao enviar as configurações" & vbNewLine & vbNewLine & "Mensagem: " & ex.Message
            retorno.Erro = True
            GravaErro(ex)
        Finally
            If m_comRepIDX IsNot Nothing Then m_comRepIDX.Desconectar()
        End Try

        Return retorno
    End Function


    ''' <summary>
    ''' Queries get_system_information over REST using the session opened by the preceding Conectar,
    ''' so it must run after a successful iDClass connection. The table must already have its two
    ''' columns.
    ''' </summary>
    Public Function ReceberStatusIdClass(ByRef dataTableSTATUS As DataTable) As RetornoComunicacao
        Dim retorno As New RetornoComunicacao
        Try
            Dim resultado As Controlid.iDClass.InfoResult = Controlid.RestJSON.SendJson(Of Controlid.iDClass.InfoResult)(Me.IpComunicacaoIdClass, "get_system_information", m_comRepIDX.iDClassSession, 443, False, Nothing)

            AdicionarLinhaDataTable(dataTableSTATUS, "Usuários Cadastrados", resultado.UserCount.ToString)
            AdicionarLinhaDataTable(dataTableSTATUS, "Digitais Cadastradas", resultado.TemplateCount.ToString)
            AdicionarLinhaDataTable(dataTableSTATUS, "Tempo Ligado (h)", resultado.Ticks.ToString)
            AdicionarLinhaDataTable(dataTableSTATUS, "Tempo Total Ligado (h)", resultado.UpTime.ToString)
            ' Paper lengths arrive as integers with one implied decimal digit.
            ' ConverterUltimoNumeroDecimal inserts the comma, so 1234 becomes 123,4.
            AdicionarLinhaDataTable(dataTableSTATUS, "Restante da Bobina (m)", ConverterUltimoNumeroDecimal(resultado.CoilPaper.ToString))
            AdicionarLinhaDataTable(dataTableSTATUS, "Total Impresso (m)", ConverterUltimoNumeroDecimal(resultado.TotalPaper.ToString))
            AdicionarLinhaDataTable(dataTableSTATUS, "Quantidade de Cortes", resultado.Cuts.ToString)
            AdicionarLinhaDataTable(dataTableSTATUS, "Status Papel", If(resultado.PaperOK, "Ok", "Erro"))
            ' Any non-null LowPaper value, whatever it holds, is reported as Sim.
            AdicionarLinhaDataTable(dataTableSTATUS, "Pouco Papel", If(resultado.LowPaper Is Nothing, "Não", "Sim"))
            AdicionarLinhaDataTable(dataTableSTATUS, "Memória Usada", resultado.UsoMemory.ToString)
            AdicionarLinhaDataTable(dataTableSTATUS, "Uso MRP", resultado.UsoMRP.ToString + "%")
            AdicionarLinhaDataTable(dataTableSTATUS, "NSR Atual", resultado.LastNSR.ToString)

        Catch ex As Exception
            retorno.MsgErro = "Houve um erro ao enviar as configurações" & vbNewLine & vbNewLine & "Mensagem: " & ex.Message
            retorno.Erro = True
            GravaErro(ex)
        Finally
            If m_comRepIDX IsNot Nothing Then m_comRepIDX.Desconectar()
        End Try

        Return retorno
    End Function

    ''' <summary>
    ''' Same dispatch as ReceberStatus, but produces a one-line paper summary in mensagem; the
    ''' chosen reader disconnects.
    ''' </summary>
    Public Function RetornarStatusBobina(ByRef mensagem As String) As RetornoComunicacao
        Dim retorno As New RetornoComunicacao()

        'Conectando
        retorno = Conectar()
        If retorno.Erro Then Return retorno

        If modPRINCIPAL.EhModeloRepiDClass AndAlso m_comRepIDX.VersaoFW = "318 - 618" Then

            retorno = ReceberStatusBobinaIdClass(mensagem)
        Else
            retorno = ReceberStatusBobinaIdx(mensagem)
        End If

        Return retorno

    End Function

    Private Function ReceberStatusBobinaIdClass(ByRef status As String) As RetornoComunicacao
        Dim retorno As New RetornoComunicacao
        Try
            Dim resultado As Controlid.iDClass.InfoResult = Controlid.RestJSON.SendJson(Of Controlid.iDClass.InfoResult)(Me.IpComunicacaoIdClass, "get_system_information", m_comRepIDX.iDClassSession, 443, False, Nothing)
            Dim pouco As String = If(resultado.LowPaper Is Nothing, "", "Pouco Papel,")
            Dim prob As String = If(resultado.PaperOK, "", "Papel com Erro, ")


            ' With low paper, a paper error, 15 cuts and 1234 this gives "Pouco Papel, Papel com
            ' Erro, 15 cortes (123,4 cm.)". When paper is fine, the first two parts are empty and
            ' only the leading space from the format remains.
            status = String.Format("{0} {1}{2} cortes ({3} cm.)", pouco, prob, resultado.Cuts, ConverterUltimoNumeroDecimal(resultado.CoilPaper.ToString))

        Catch ex As Exception
            retorno.MsgErro = "Houve um erro ao enviar as configurações" & vbNewLine & vbNewLine & "Mensagem: " & ex.Message
            retorno.Erro = True
            GravaErro(ex)
        Finally
            If m_comRepIDX IsNot Nothing Then m_comRepIDX.Desconectar()
        End Try

        Return retorno
    End Function

    ''' <summary>
    ''' Summarises cuts and paper from the LerInfo block for the non-REST path, closing the session
    ''' the caller opened.
    ''' </summary>
    Private Function ReceberStatusBobinaIdx(ByRef status As String) As RetornoComunicacao
        Dim retorno As New RetornoComunicacao()
        Dim numeroSerialAtual As String = ""

        Try
            Dim tamanhoBobina As UInteger
            Dim restanteBobina As UInteger
            Dim tempoTotalLigado As UInteger
            Dim quantCortes As UInteger
            Dim papelAcumulado As UInteger
            Dim NSRAtual As UInteger

            m_comRepIDX.LerInfo(numeroSerialAtual, tamanhoBobina, restanteBobina, tempoTotalLigado, quantCortes, papelAcumulado, NSRAtual)

            ' Lengths from LerInfo are in tenths, so 1234 remaining of 3000 shows as 123.4 m of
            ' 300 m. The decimal separator comes from the current culture.
            status = String.Format("{0} cortes ({1} m. de {2} m.)", quantCortes, Convert.ToDouble(restanteBobina) / 10, Convert.ToDouble(tamanhoBobina) / 10)

        Catch ex As Exception
            retorno.MsgErro = "Houve um erro ao enviar as configurações" & vbNewLine & vbNewLine & "Mensagem: " & ex.Message
            retorno.Erro = True
            GravaErro(ex)
        Finally
            If m_comRepIDX IsNot Nothing Then m_comRepIDX.Desconectar()
        End Try

        Return retorno
    End Function

    ''' <summary>
    ''' Pushes the computer's current time. It reuses an open session when Conectado is True, and
    ''' closes the session and clears Conectado in Finally.
    ''' </summary>
    Public Function EnviarDataHora() As RetornoComunicacao
        Dim retorno As New RetornoComunicacao

        Try
            'Conectando
            If Not Me.Conectado Then
                retorno = Conectar()
                If retorno.Erro Then Return retorno
            End If
            'Enviando data e hora
            m_comRepIDX.GravarDataHora(DateTime.Now)
        Catch ex As Exception
            retorno.MsgErro = "Houve um erro ao enviar data e hora " & vbNewLine & vbNewLine & "Mensagem: " & ex.Message
            retorno.Erro = True
            GravaErro(ex)
        Finally
            If m_comRepIDX IsNot Nothing Then
                m_comRepIDX.Desconectar()
                Me.Conectado = False
            End If
        End Try

        Return retorno
    End Function

    ''' <summary>
    ''' Reads the first line of emp_sai.txt, cuts the employer fields out of fixed columns, then
    ''' connects and sends them with GravarEmpregador. The line must be at least 436 characters long
    ''' because the name field ends at column 435; a shorter or missing line throws in Substring and
    ''' comes back as an error result.
    ''' </summary>
    Public Function EnviarEmpresa() As RetornoComunicacao
        Dim retorno As New RetornoComunicacao

        Try
            Dim vTipo As Integer
            Dim vNome As String
            Dim vLogradouro As String
            Dim vCNPJ As String
            Dim vNumero As String
            Dim vRetornoIo As Boolean
            Dim strConteudoArquivoEmpresa As String

            'Lendo arquivo de empresa
            Using StreamReaderEmpresa As StreamReader = New StreamReader(_appPath & "emp_sai.txt", Encoding.Default)
                strConteudoArquivoEmpresa = StreamReaderEmpresa.ReadLine()
                StreamReaderEmpresa.Close()
            End Using

            'Recuperando dados
            If strConteudoArquivoEmpresa.Substring(0, 1) = "0" Then
                ' A 0 in the first column gives type 1; any other character gives type 2.
                vTipo = 1
            Else
                vTipo = 2
            End If
            ' Field columns, zero-based: CNPJ 1-14, address 71-170, number 271-282, name 286-435.
            ' Name and address pass through Tira_Acentos.
            vNome = Tira_Acentos(strConteudoArquivoEmpresa.Substring(286, 150).Trim)
            vLogradouro = Tira_Acentos(strConteudoArquivoEmpresa.Substring(71, 100).Trim)
            vCNPJ = strConteudoArquivoEmpresa.Substring(1, 14).Trim
            vNumero = strConteudoArquivoEmpresa.Substring(271, 12).Trim
            ' A blank or non-numeric number is sent as 0.
            If String.IsNullOrEmpty(vNumero) OrElse Not IsNumeric(vNumero) Then
                vNumero = "0"
            End If

            'Conectando
            If Not Me.Conectado Then
                ' Connection is deferred until the file has been parsed, so a malformed file fails
                ' without touching the device.
                retorno = Conectar()
                If retorno.Erro Then Return retorno
            End If
            'Enviando empresa
            m_comRepIDX.GravarEmpregador(vCNPJ, vTipo, vNumero, vNome, vLogradouro, vRetornoIo)

            If Not vRetornoIo Then
                retorno.MsgErro = "Falha ao enviar empresa"
                retorno.Erro = True
            End If
        Catch ex As Exception
            retorno.MsgErro = "Houve um erro ao enviar empresa " & vbNewLine & vbNewLine & "Mensagem: " & ex.Message
            retorno.Erro = True
            GravaErro(ex)
        Finally
            If m_comRepIDX IsNot Nothing Then
                m_comRepIDX.Desconectar()
                Me.Conectado = False
            End If
        End Try

        Return retorno

    End Function


    ''' <summary>
    ''' Sends or deletes the users listed in fun_sai.txt. When dispositivo is empty they go straight
    ''' to the device; otherwise they go into usuarios.dat at that path prefix without connecting.
    ''' Each processed document is collected and finally written to envio_ok.txt, one per line,
    ''' replacing the file. An early return for bad data or a device failure, or an exception, skips
    ''' writing that file.
    ''' </summary>
    Public Function EnviarFuncionarios(dispositivo As String, codigoEquipamento As Integer) As RetornoComunicacao
        Dim retorno As New RetornoComunicacao
        Dim vNomeFun As String
        Dim vCPF As String
        Dim vNumeroCarta As String
        Dim vRetornoIo As Boolean
        Dim vCod As Integer = 0
        Dim vExclui As String
        Dim vSenha As String
        Dim vValorBarras As String

        ' Documents confirmed as sent or deleted, written to envio_ok.txt at the end.
        Dim lista As New List(Of String)

        ' dispositivo is concatenated directly with the file names, so it must end with a path
        ' separator.
        Dim enviandoPendrive As Boolean = Not String.IsNullOrEmpty(dispositivo)
        ' Users collected in memory for the USB file in pendrive mode.
        Dim listaCidUsuarios = New List(Of Controlid.CidUsuario)
        Try
            'Variavel do botao cancelar
            m_cancelar = False

            'Conectando
            If Not Me.Conectado AndAlso Not enviandoPendrive Then
                retorno = Conectar()
                If retorno.Erro Then Return retorno
            End If

            ' Each line is fixed-width; a line shorter than 105 characters makes Substring throw
            ' and ends the whole run in the Catch.
            Using StreamReaderFun As StreamReader = New StreamReader(_appPath & "fun_sai.txt", Encoding.Default)

                While Not StreamReaderFun.EndOfStream
                    ' Checked before each line, so a cancel stops between users. Users already
                    ' sent stay on the device, and envio_ok.txt is still written for them.
                    If m_cancelar Then
                        Mensagem("Processo cancelado", MsgBoxStyle.Exclamation)
                        Exit While
                    End If

                    Dim linha = StreamReaderFun.ReadLine()
                    ' Columns, zero-based: card number 0-19, name 24-73, document 74-93, flag 94,
                    ' delete marker 95, password 96-101, provisional value from 105 to the end.
                    vNumeroCarta = linha.Substring(0, 20).Trim
                    vNomeFun = Tira_Acentos(linha.Substring(24, 50).Trim)
                    vCPF = Somente_Numeros(linha.Substring(74, 20).Trim)
                    vExclui = linha.Substring(95, 1)
                    vSenha = linha.Substring(96, 6)
                    vValorBarras = linha.Substring(105)

                    ' An S here sets vCod to 1. It is passed in the same argument that
                    ' EnviarFuncionarioDoBanco fills from the master column.
                    Dim aponto = linha.Substring(94, 1).ToUpper

                    If aponto = "S" Then
                        vCod = 1
                    Else
                        vCod = 0
                    End If

                    ' A password of all zeros, such as 000000, is sent empty; any other value goes
                    ' through TiraZerosEsquerda. Integer.Parse throws on non-digits.
                    If Integer.Parse(vSenha) = 0 Then vSenha = String.Empty Else vSenha = TiraZerosEsquerda(vSenha)

                    'Caso a empresa use 671, validar se o cpf/pis é valido
                    If UsaPortaria671 AndAlso Not ValidarCPF(vCPF) Then
                        retorno.MsgErro = "Não foi possível enviar funcionários, pois existem CPFs inválidos."
                        retorno.Erro = True
                        Return retorno
                    End If

                    ' Both document checks stop the whole run at the first offending line, before
                    ' anything is sent for it; users from earlier lines are already on the device.
                    If ConsistirPisNumeroGrande(vCPF) Then
                        retorno.MsgErro = "Pessoas com número PIS maior do que o esperado pelo equipamento: " & vCPF
                        retorno.Erro = True
                        Return retorno
                    End If

                    'Montando cod de barras
                    Dim codigoBarras As String = FormatarBarras(vNumeroCarta)

                    'Verificar o numero identificador
                    If vExclui <> "E" Then

                        ' Only lines without the E marker need a valid identifier; deletion lines
                        ' skip this check.
                        If Not modPRINCIPAL.ValidaNIdentificador(vNumeroCarta) Then
                            retorno.MsgErro = "Não foi possível enviar funcionários. O N° Identificador deve conter somente números positivos, com valor máximo de " & ChrW(&H202D) & "2.147.483.647" & ChrW(&H202C) & "."
                            retorno.Erro = True
                            Return retorno
                        End If

                        'Tratativa do N. Prov
                        ' Padded to 20 like the provisional number below, so a card number of
                        ' fewer than 8 digits still has an 8-digit tail.
                        Dim numeroLidoRfid As UInteger = Me.RetornarNumeroLidoRfId(vNumeroCarta.PadLeft(20, "0"c))

                        ' The RFID and barcode computed above from the card number are the
                        ' defaults. The mode below swaps one of them for the provisional value,
                        ' padded to 20 digits like the card number.
                        Dim tipoNProvisorio As NProvisorio = CType(Me.Configuracao.NumeroProvisorio, NProvisorio)
                        vValorBarras = vValorBarras.PadLeft(20, "0"c)
                        ' NaoUtilizar, or any value not listed, leaves both values as computed.
                        Select Case tipoNProvisorio
                            Case NProvisorio.EnviarComoBarras
                                codigoBarras = FormatarBarras(vValorBarras)
                            Case NProvisorio.EnviarComoRFID
                                numeroLidoRfid = Me.RetornarNumeroLidoRfId(vValorBarras)

                        End Select

                        ' Applied after the barcode and RFID are derived, so those still use the
                        ' real number while the code and identifier sent become 0.
                        If Me.Configuracao.BloquearRegistroPorTeclado Then
                            vNumeroCarta = "0"
                        End If

                        ' Pendrive mode collects the user in memory; nothing reaches the device
                        ' here.
                        If enviandoPendrive Then

                            Dim cidUsu As New Controlid.CidUsuario()

                            ' Document, name and card number must be numeric where converted;
                            ' Convert.ToUInt64 and CUInt throw otherwise.
                            cidUsu.PIS = Convert.ToUInt64(vCPF)
                            cidUsu.Nome = vNomeFun
                            cidUsu.Codigo = CUInt(vNumeroCarta)
                            cidUsu.Senha = vSenha
                            cidUsu.Barras = codigoBarras
                            cidUsu.RFID = numeroLidoRfid
                            cidUsu.Priv = 0

                            listaCidUsuarios.Add(cidUsu)
                        Else

                            ' The iDClass call receives the identifier both as Long and as
                            ' Integer; the other model receives it only as Integer.
                            If modPRINCIPAL.EhModeloRepiDClass Then
                                m_comRepIDX.iDClass_GravarUsuario(Convert.ToInt64(vCPF), vNomeFun, CLng(vNumeroCarta), CInt(vNumeroCarta), vSenha, codigoBarras, numeroLidoRfid, vCod, Nothing, vRetornoIo)
                            Else
                                m_comRepIDX.GravarUsuario(Convert.ToInt64(vCPF), vNomeFun, CInt(vNumeroCarta), vSenha, codigoBarras, numeroLidoRfid, vCod, vRetornoIo)
                            End If


                            ' A failed write closes the session and returns, so envio_ok.txt lists
                            ' none of the users from this run.
                            If Not vRetornoIo Then
                                retorno.MsgErro = "Falha ao enviar funcionários"
                                retorno.Erro = True
                                m_comRepIDX.Desconectar()
                                Conectado = False
                                Return retorno
                            End If
                        End If
                        ' Recorded only after a successful write or collection.
                        lista.Add(vCPF)
                    Else
                        ' In pendrive mode a delete line is only listed; nothing removes the user
                        ' from the USB file or the device.
                        If enviandoPendrive Then
                            lista.Add(vCPF)
                        Else

                            'Verificando se o funcionário está cadastrado. Caso esteja, remove.
                            If m_comRepIDX.LerDadosUsuario(Convert.ToInt64(vCPF), vNomeFun, CInt(vNumeroCarta), vSenha, codigoBarras, CUInt(vNumeroCarta), 0) Then


                                ' Only users the device reports as present are removed and listed;
                                ' absent ones are skipped silently.
                                m_comRepIDX.RemoverUsuario(Convert.ToInt64(vCPF), vRetornoIo)

                                If Not vRetornoIo Then
                                    retorno.MsgErro = "Falha ao apagar funcionários"
                                    retorno.Erro = True
                                    m_comRepIDX.Desconectar()
                                    Conectado = False
                                    Return retorno
                                End If
                                lista.Add(vCPF)
                            End If
                        End If

                    End If
                End While
            End Using


            ' Writes usuarios.dat and digitais.dat through GravarDados, overwriting any existing
            ' files because of FileMode.Create.
            If enviandoPendrive Then

                Dim FileWriter As New FileStream(dispositivo + "usuarios.dat", FileMode.Create)
                Dim WriterUsu As New BinaryWriter(FileWriter)
                Dim FileWriter2 As New FileStream(dispositivo + "digitais.dat", FileMode.Create)
                Dim Writer As New BinaryWriter(FileWriter2)

                ' Closed and deleted in Finally, so a failed write leaves no file on the drive
                ' locked.
                Try
                    RepCidUsbUserManagement.GravarDados(listaCidUsuarios, WriterUsu, Writer)
                Finally
                    WriterUsu.Close()

                    Writer.Close()
                    File.Delete(dispositivo + "digitais.dat")
                End Try
            End If

            ' Overwrites envio_ok.txt with the listed documents, one per line; this is also
            ' reached after a cancel.
            Using StreambWriteOk As StreamWriter = New StreamWriter(_appPath & "envio_ok.txt", False, Encoding.Default)
                For Each nfun In lista
                    StreambWriteOk.WriteLine(nfun)
                Next
            End Using
        Catch ex As Exception
            retorno.MsgErro = "Houve um erro ao enviar funcionários " & vbNewLine & vbNewLine & "Mensagem: " & ex.Message
            retorno.Erro = True
            GravaErro(ex)
        Finally
            If m_comRepIDX IsNot Nothing Then
                m_comRepIDX.Desconectar()
                Conectado = False
            End If
        End Try
        Return retorno
    End Function

    ''' <summary>
    ''' Device-only overload: an empty dispositivo means direct sending, never the USB file.
    ''' </summary>
    Public Function EnviarFuncionarios() As RetornoComunicacao
        Return Me.EnviarFuncionarios(String.Empty, _numeroEquipamento)
    End Function

    ''' <summary>
    ''' Fetches records newer than Configuracao.NSR into registros.txt and advances the stored NSR.
    ''' It opens two sessions in turn, because RetornaUltimoNSREquipamento closes its own before the
    ''' second Conectar.
    ''' </summary>
    Public Function ReceberRegistros() As RetornoComunicacao
        Dim retorno As New RetornoComunicacao

        Dim linha As String = ""
        Dim vDocumento As String = ""
        Dim vNSR As String = ""
        Dim vDataHora As String = ""
        Dim pQuant_Rec As Integer = 0
        Dim vUltimoNSRequipamento As Integer = 0
        ' Snapshot of the starting NSR; the search begins right after it.
        Dim vUltimoNSRcomputadorAntes As Integer = Configuracao.NSR
        Dim ultimoNSRcomputador As String = String.Empty

        Try
            'Para cancelar
            m_cancelar = False

            'Verificar a ultima sequencia do relogio
            retorno = RetornaUltimoNSREquipamento(vUltimoNSRequipamento)
            If retorno.Erro Then Return retorno

            'Conectando
            retorno = Conectar()
            If retorno.Erro Then Return retorno

            'Verificar se há marcações para receber
            If vUltimoNSRcomputadorAntes >= vUltimoNSRequipamento Then
                ' When nothing is new, the stored NSR is set to the device's value even if the
                ' stored one was higher: stored 500 against device 120 becomes 120. The call then
                ' reports an exclamation-style no-records error.
                Configuracao.NSR = vUltimoNSRequipamento
                m_bancoDados.SalvarConfiguracao(_numeroEquipamento, Configuracao)

                retorno.Erro = True
                retorno.MsgErro = "Não há registros a receber"
                retorno.EstiloMsg = MsgBoxStyle.Exclamation
                Return retorno
            End If

            ' registros.txt is overwritten on each run, so the caller must consume it before the
            ' next run.
            Using streamWriterRegistros As StreamWriter = New StreamWriter(_appPath & "registros.txt", False, Encoding.Default)

                'Lendo registros
                m_comRepIDX.BuscarAFD(vUltimoNSRcomputadorAntes + 1, False)

                ' BuscarAFD positions the device at NSR + 1, so a stored 100 starts at 101. LerAFD
                ' then returns one line per call until it reports False.
                While m_comRepIDX.LerAFD(linha)
                    If m_cancelar Then
                        retorno.Erro = True
                        retorno.MsgErro = "Processo cancelado"
                        retorno.EstiloMsg = MsgBoxStyle.Exclamation
                        Exit While
                    End If
                    Dim tipo As String
                    ' Columns 0-8 hold the NSR and column 9 the record type. Only type 3 lines are
                    ' written, as NSR(9) + type(1) + date and time(12) + document(12).
                    tipo = linha.Substring(9, 1)
                    ' Type 3 lines are written; lines of other types are skipped but still advance
                    ' the NSR below.
                    If tipo = "3" Then 'Excluir se quiser buscar outro tipo de registro
                        vNSR = linha.Substring(0, 9)
                        vDataHora = linha.Substring(10, 12)
                        vDocumento = linha.Substring(22, 12)
                        streamWriterRegistros.Write(vNSR)
                        streamWriterRegistros.Write(tipo)
                        streamWriterRegistros.Write(vDataHora)
                        streamWriterRegistros.WriteLine(vDocumento)
                    End If
                    ' Every line read, of any type, moves the last NSR forward.
                    ultimoNSRcomputador = linha.Substring(0, 9)
                    ' Counts all lines read, not only the written ones; any count above zero
                    ' triggers the NSR save.
                    pQuant_Rec += 1
                End While
            End Using

            'Caso tenha registros para atualizar - atualiza o NSR
            If pQuant_Rec > 0 Then
                ' Saved only when at least one line was read. After a cancel this is the last line
                ' processed, so the next run resumes after it while retorno still carries the
                ' cancel error.
                Configuracao.NSR = Convert.ToInt32(TiraZerosEsquerda(ultimoNSRcomputador))
                m_bancoDados.SalvarConfiguracao(_numeroEquipamento, Configuracao)
            End If
        Catch ex As Exception
            retorno.MsgErro = "Houve um erro ao receber marcações " & vbNewLine & vbNewLine & "Mensagem: " & ex.Message
            retorno.Erro = True
            GravaErro(ex)
        Finally
            If m_comRepIDX IsNot Nothing Then m_comRepIDX.Desconectar()
        End Try
        Return retorno
    End Function

    ''' <summary>
    ''' Lists, for every user on the device, the number of fingerprint templates, adding a row only
    ''' for users with at least one. Three columns are added to the caller's table, so it must not
    ''' already have them.
    ''' </summary>
    Public Function ListarDigitais(ByRef tabelaDigitais As DataTable) As RetornoComunicacao
        Dim retorno As New RetornoComunicacao
        Dim NumUsuarios As Integer
        Dim CPF As Long
        Dim Nome As String = ""
        Dim NumeroID As Integer
        Dim Senha As String = ""
        Dim Cartao As String = ""

        Try

            'Conectando
            retorno = Conectar()
            'Para cancelar
            m_cancelar = False
            If retorno.Erro Then Return retorno

            tabelaDigitais.Columns.Add("documento", GetType(String))
            tabelaDigitais.Columns.Add("nome", GetType(String))
            tabelaDigitais.Columns.Add("numeroDigitais", GetType(Integer))

            ' CarregarUsuarios prepares the device's user list; LerUsuario then yields one user
            ' per call until it returns False.
            If m_comRepIDX.CarregarUsuarios(True, NumUsuarios) Then
                Dim CodigoBarras As UInteger
                Dim Perfil As Integer
                Dim Master As Integer
                While m_comRepIDX.LerUsuario(CPF, Nome, NumeroID, Senha, Cartao, CodigoBarras, Perfil, Master)
                    If m_cancelar Then Exit While
                    Dim templates_Carregados As Integer = 0
                    ' Called per user inside the read loop; the count comes back through the ByRef
                    ' argument.
                    m_comRepIDX.CarregarTemplatesUsuario(CPF, templates_Carregados)

                    If templates_Carregados > 0 Then
                        tabelaDigitais.Rows.Add(CStr(CPF), Nome, templates_Carregados)
                    End If
                End While
            End If
        Catch ex As Exception
            retorno.MsgErro = "Houve um erro ao listar biometrias" & vbNewLine & vbNewLine & "Mensagem: " & ex.Message
            retorno.Erro = True
            GravaErro(ex)
        Finally
            If m_comRepIDX IsNot Nothing Then m_comRepIDX.Desconectar()
        End Try
        Return retorno
    End Function

    ''' <summary>
    ''' Same listing for face devices: one row per user whose photo the device returns, with the
    ''' literal Face in the count column and the base64 image in template.
    ''' </summary>
    Public Function ListarFaces(ByRef tabelaDigitais As DataTable) As RetornoComunicacao
        Dim retorno As New RetornoComunicacao
        Dim NumUsuarios As Integer
        Dim vUsuCPF As Long
        Dim vUsuNome As String = ""
        Dim modo As Long
        Dim NumeroID As Integer
        Dim Senha As String = ""
        Dim CodigoBarras As UInteger
        Dim Perfil As Integer
        Dim Master As Boolean
        Dim vImagemBase64 As String = ""


        Try

            'Conectando
            retorno = Conectar()
            'Para cancelar
            m_cancelar = False
            If retorno.Erro Then Return retorno

            tabelaDigitais.Columns.Add("documento", GetType(String))
            tabelaDigitais.Columns.Add("nome", GetType(String))
            tabelaDigitais.Columns.Add("numeroDigitais", GetType(String))
            tabelaDigitais.Columns.Add("template", GetType(String))

            If m_comRepIDX.iDClassFacial_CarregarUsuarios(NumUsuarios) Then
                While m_comRepIDX.iDClassFacial_LerUsuario(vUsuCPF, vUsuNome, modo, NumeroID, Senha, CodigoBarras, Perfil, Master)
                    If m_cancelar Then Exit While

                    Dim retornoFoto As Boolean?
                    m_comRepIDX.iDClassFacial_ResgatarImagemB64(vUsuCPF, vImagemBase64, retornoFoto)
                    ' retornoFoto is nullable; a Nothing or False result skips the user.
                    If retornoFoto Then
                        tabelaDigitais.Rows.Add(CStr(vUsuCPF), vUsuNome, "Face", vImagemBase64)
                    End If


                End While
            End If
        Catch ex As Exception
            retorno.MsgErro = "Houve um erro ao listar biometrias" & vbNewLine & vbNewLine & "Mensagem: " & ex.Message
            retorno.Erro = True
            GravaErro(ex)
        Finally
            If m_comRepIDX IsNot Nothing Then m_comRepIDX.Desconectar()
        End Try
        Return retorno
    End Function

    ''' <summary>
    ''' Downloads every template of each listed document and saves them all together through
    ''' SalvarBiometria at the end. Documents must be numeric. A cancel still saves what was read so
    ''' far, but an exception saves nothing.
    ''' </summary>
    Public Function ReceberDigitais(listaDigitaisReceber As List(Of String)) As RetornoComunicacao
        Dim retorno As New RetornoComunicacao

        Dim qtdTemplates As Integer
        Dim templateStr As String = String.Empty
        Dim template As Byte()
        Dim templatesTable As New DataTable
        templatesTable.Columns.Add("documento", GetType(String))
        templatesTable.Columns.Add("template", GetType(Byte()))
        templatesTable.Columns.Add("dedo", GetType(Integer))

        Try

            'Conectando
            retorno = Conectar()
            m_cancelar = False
            If retorno.Erro Then Return retorno

            For i As Integer = 0 To listaDigitaisReceber.Count - 1
                If m_cancelar Then Exit For

                ' Loading sets qtdTemplates; LerTemplateStr then returns the next loaded template
                ' on each call, so the inner loop calls it exactly that many times.
                m_comRepIDX.CarregarTemplatesUsuario(Convert.ToInt64(listaDigitaisReceber(i).ToString()), qtdTemplates)
                For cont As Integer = 1 To qtdTemplates

                    'Recebendo Templates
                    m_comRepIDX.LerTemplateStr(templateStr)
                    template = Convert.FromBase64String(templateStr)

                    ' dedo receives the template's 1-based position, not a finger code; a document
                    ' with no templates adds no rows.
                    templatesTable.Rows.Add(listaDigitaisReceber(i), template, cont)
                Next
            Next

            'Salvando
            m_funcionariosDigitais.SalvarBiometria(templatesTable)

        Catch ex As Exception
            retorno.MsgErro = "Houve um erro ao receber biometrias" & vbNewLine & vbNewLine & "Mensagem: " & ex.Message
            retorno.Erro = True
            GravaErro(ex)
        Finally
            If m_comRepIDX IsNot Nothing Then m_comRepIDX.Desconectar()
        End Try

        Return retorno

    End Function

    ''' <summary>
    ''' Collects face images: entries that already carry base64 are decoded locally, entries without
    ''' it are fetched from the device, and all are saved in a single SalvarBiometria call.
    ''' </summary>
    Public Function ReceberFaces(listaFacesReceber As List(Of (documento As String, codigoBase64 As String))) As RetornoComunicacao
        Dim templatesTable As New DataTable
        Dim retornoFuncao As New RetornoComunicacao

        templatesTable.Columns.Add("documento", GetType(String))
        templatesTable.Columns.Add("template", GetType(Byte()))
        templatesTable.Columns.Add("dedo", GetType(Integer))

        Try

            m_cancelar = False

            For i As Integer = 0 To listaFacesReceber.Count - 1
                If m_cancelar Then Exit For
                Dim imagemBase64 As String = ""

                ' Conectar runs once per entry that needs fetching, so a list of only pre-filled
                ' images never connects.
                If String.IsNullOrEmpty(listaFacesReceber(i).codigoBase64) Then
                    'Conectando
                    retornoFuncao = Conectar()
                    If retornoFuncao.Erro Then Return retornoFuncao
                    Dim retornoFoto As Boolean?
                    ' A missing photo returns at once, so nothing collected so far is saved.
                    m_comRepIDX.iDClassFacial_ResgatarImagemB64(Convert.ToInt64(listaFacesReceber(i).documento), imagemBase64, retornoFoto)
                    If Not retornoFoto Then
                        retornoFuncao.MsgErro = "Pessoa não possui foto cadastrada no equipamento."
                        retornoFuncao.Erro = True
                        Return retornoFuncao
                    End If
                End If


                Dim template() As Byte


                ' Uses the fetched image when there is one, otherwise the supplied base64; invalid
                ' base64 throws FormatException into the Catch.
                template = Convert.FromBase64String(If(String.IsNullOrEmpty(imagemBase64), listaFacesReceber(i).codigoBase64, imagemBase64))

                ' The finger column gets FuncionariosDigitais.TiposDeDedos.Face for every image.
                templatesTable.Rows.Add(listaFacesReceber(i).documento, template, FuncionariosDigitais.TiposDeDedos.Face)
            Next

            'Salvando
            m_funcionariosDigitais.SalvarBiometria(templatesTable)

        Catch ex As Exception
            retornoFuncao.MsgErro = "Houve um erro ao receber biometrias" & vbNewLine & vbNewLine & "Mensagem: " & ex.Message
            retornoFuncao.Erro = True
            GravaErro(ex)
        Finally
            If m_comRepIDX IsNot Nothing Then m_comRepIDX.Desconectar()
        End Try

        Return retornoFuncao

    End Function

    ''' <summary>
    ''' Deletes all templates of each document, stopping at the first failure; deletions done before
    ''' it are not undone.
    ''' </summary>
    Public Function ApagarDigitais(listaDigitaisApagar As List(Of String)) As RetornoComunicacao
        Dim retorno As New RetornoComunicacao

        Dim Apagou_Templates As Boolean

        Try

            'Conectando
            retorno = Conectar()
            'Para cancelar
            m_cancelar = False
            If retorno.Erro Then Return retorno

            For i As Integer = 0 To listaDigitaisApagar.Count - 1
                If m_cancelar Then Exit For

                m_comRepIDX.ApagarTemplatesUsuario(Convert.ToInt64(listaDigitaisApagar(i).ToString()), Apagou_Templates)
                If Apagou_Templates = False Then
                    retorno.MsgErro = "Falha ao apagar biometrias."
                    retorno.Erro = True
                    Exit For
                End If
            Next
        Catch ex As Exception
            retorno.MsgErro = "Houve um erro ao apagar biometrias" & vbNewLine & vbNewLine & "Mensagem: " & ex.Message
            retorno.Erro = True
            GravaErro(ex)
        Finally
            If m_comRepIDX IsNot Nothing Then m_comRepIDX.Desconectar()
        End Try
        Return retorno
    End Function

    ''' <summary>
    ''' Face counterpart of ApagarDigitais, with the same stop-at-first-failure rule.
    ''' </summary>
    Public Function ApagarFaces(listaFacesApagar As List(Of String)) As RetornoComunicacao
        Dim retorno As New RetornoComunicacao

        Dim Apagou_Templates As Boolean

        Try

            'Conectando
            retorno = Conectar()
            'Para cancelar
            m_cancelar = False
            If retorno.Erro Then Return retorno

            For i As Integer = 0 To listaFacesApagar.Count - 1
                If m_cancelar Then Exit For

                ' The removal result is this call's return value, not a ByRef flag as with
                ' ApagarTemplatesUsuario.
                Apagou_Templates = m_comRepIDX.iDClassFacial_RemoverImagem(Convert.ToInt64(listaFacesApagar(i).ToString))
                If Apagou_Templates = False Then
                    retorno.MsgErro = "Falha ao apagar biometrias."
                    retorno.Erro = True
                    Exit For
                End If
            Next
        Catch ex As Exception
            retorno.MsgErro = "Houve um erro ao apagar biometrias" & vbNewLine & vbNewLine & "Mensagem: " & ex.Message
            retorno.Erro = True
            GravaErro(ex)
        Finally
            If m_comRepIDX IsNot Nothing Then m_comRepIDX.Desconectar()
        End Try
        Return retorno
    End Function


    ''' <summary>
    ''' Uploads fingerprint templates row by row. Any user missing on the device is first sent from
    ''' the database, and a user's old templates are cleared once before the first new one. Rows for
    ''' one document must be adjacent: A, A, B clears A once and keeps both A templates, but A, B, A
    ''' clears A again and loses the first A template.
    ''' </summary>
    Public Function EnviarDigitais(listaDigitaisEnviar As DataTable) As RetornoComunicacao
        Dim retorno As New RetornoComunicacao

        Dim apagarFuncionario As Boolean
        Dim retornoIo As Boolean
        Dim cpf As String = String.Empty
        Dim template As String = String.Empty
        Dim cpfAntigo As String = String.Empty
        Dim nome As String = String.Empty
        Dim numeroId As Integer
        Dim senha As String = String.Empty
        Dim cartao As String = String.Empty

        Try
            'Conectando
            retorno = Conectar()
            If retorno.Erro Then Return retorno

            For Each registro As DataRow In listaDigitaisEnviar.Rows
                cpf = Somente_Numeros(registro("documento"))

                If ConsistirPisNumeroGrande(cpf) Then
                    retorno.MsgErro = "Pessoas com número PIS maior do que o esperado pelo equipamento: " & cpf
                    retorno.Erro = True
                    Return retorno
                End If

                ' Templates already starting with this 8-character prefix are used as stored; any
                ' other value is treated as text and base64-encoded from its ASCII bytes. A value
                ' shorter than 8 characters throws in Substring.
                If registro("template").ToString().Substring(0, 8) = "SUNSUzIx" Then
                    template = registro("template").ToString()
                Else
                    template = Convert.ToBase64String(Encoding.ASCII.GetBytes(registro("template").ToString()))
                End If


                ' A new document arms the deletion; later rows for the same document leave it
                ' False once it has run.
                If cpf <> cpfAntigo Then apagarFuncionario = True

                cpfAntigo = cpf

                If m_cancelar Then Exit For


                Dim cod As UInteger
                Dim vCod As Integer


                'Verificando se o funcionário está cadastrado. Caso não esteja, envia.
                If Not m_comRepIDX.LerDadosUsuario(Convert.ToInt64(cpf), nome, numeroId, senha, cartao, cod, vCod) Then

                    'Se não estiver enviar o funcionário
                    retornoIo = Me.EnviarFuncionarioDoBanco(cpf)

                    ' A failed user upload aborts the run; templates already written for earlier
                    ' documents remain.
                    If retornoIo = False Then
                        retorno.MsgErro = "Falha ao enviar funcionários"
                        retorno.Erro = True
                        m_comRepIDX.Desconectar()
                        Conectado = False
                        Return retorno
                    Else
                        'Caso o funcionário seja enviado, então não precisa apagar as digitais anteriores
                        apagarFuncionario = False
                    End If
                End If

                ' Deletion goes through ApagarBiometriasFuncionario, which picks the facial or
                ' fingerprint call from Configuracao.TipoBiometria.
                If apagarFuncionario Then
                    retorno = Me.ApagarBiometriasFuncionario(cpf)
                    If retorno.Erro Then Return retorno
                    apagarFuncionario = False
                End If

                ' A template the device rejects stops the loop with an error; earlier templates
                ' stay on the device.
                m_comRepIDX.GravarTemplateUsuarioStr(Convert.ToInt64(cpf), template, retornoIo)
                If retornoIo = False Then
                    retorno.MsgErro = "Falha ao enviar biometrias."
                    retorno.Erro = True
                    Exit For
                End If
            Next
        Catch ex As Exception
            retorno.MsgErro = "Houve um erro ao enviar biometrias" & vbNewLine & vbNewLine & "Mensagem: " & ex.Message
            retorno.Erro = True
            GravaErro(ex)
        Finally
            If m_comRepIDX IsNot Nothing Then
                m_comRepIDX.Desconectar()
                Conectado = False
            End If
        End Try
        Return retorno
    End Function

    ''' <summary>
    ''' Uploads one face image per row. Unlike EnviarDigitais, it deletes the user's existing
    ''' biometrics before every row, so only the last row for a document survives on the device.
    ''' </summary>
    Public Function EnviarFaces(listaDigitaisEnviar As DataTable) As RetornoComunicacao
        Dim retorno As New RetornoComunicacao

        Dim cpf As String = String.Empty
        Dim template As String = String.Empty
        Dim nome As String = String.Empty
        Dim modo As Long
        Dim numeroId As Integer
        Dim senha As String = String.Empty

        Try
            'Conectando
            retorno = Conectar()
            If retorno.Erro Then Return retorno

            'Para cancelar
            m_cancelar = False

            For Each registro As DataRow In listaDigitaisEnviar.Rows
                cpf = Somente_Numeros(registro("documento"))

                template = registro("template").ToString()

                If m_cancelar Then Exit For

                Dim codigoBarras As UInteger
                Dim perfil As Integer
                Dim master As Boolean
                Dim cartao As UInteger

                ' Reads the user's card value into cartao, which is passed to the image
                ' registration below; a user missing from the device is first sent from the
                ' database.
                If Not m_comRepIDX.iDClassFacial_LerDadosUsuario(Convert.ToInt64(cpf), nome, modo, numeroId, senha, codigoBarras, perfil, master, cartao) Then
                    'Se não estiver enviar o funcionário
                    If Not EnviarFuncionarioDoBanco(cpf) Then
                        retorno.MsgErro = "Falha ao enviar funcionários"
                        retorno.Erro = True
                        m_comRepIDX.Desconectar()
                        Conectado = False
                        Return retorno
                    End If

                End If

                ' Runs for every row, including right after a fresh upload from the database.
                retorno = ApagarBiometriasFuncionario(cpf)
                If retorno.Erro Then Return retorno

                Dim msgErroAoGravar As String = Nothing
                If Not m_comRepIDX.iDClassFacial_CadastrarImagemB64(Convert.ToInt64(cpf), template, cartao, msgErroAoGravar, False) Then
                    ' Prefers the device's own error text when it provides one.
                    retorno.MsgErro = If(String.IsNullOrEmpty(msgErroAoGravar), "Falha ao enviar biometrias.", msgErroAoGravar)
                    retorno.Erro = True
                    Exit For
                End If
            Next
        Catch ex As Exception
            retorno.MsgErro = "Houve um erro ao enviar biometrias" & vbNewLine & vbNewLine & "Mensagem: " & ex.Message
            retorno.Erro = True
            GravaErro(ex)
        Finally
            If m_comRepIDX IsNot Nothing Then
                m_comRepIDX.Desconectar()
                Conectado = False
            End If
        End Try
        Return retorno
    End Function

    ''' <summary>
    ''' Only sets the flag; a running loop notices it at its next per-item check.
    ''' </summary>
    Public Sub Cancelar()
        m_cancelar = True
    End Sub

    ''' <summary>
    ''' Tries TentarConectar up to three times and returns the first success or the third failure.
    ''' </summary>
    Public Function Conectar() As RetornoComunicacao
        Dim retorno As New RetornoComunicacao

        Dim cont_con As Integer = 1
        Do While cont_con <= 3
            retorno = TentarConectar()
            If Not retorno.Erro Then
                Return retorno
            End If
            cont_con += 1
        Loop

        Return retorno
    End Function

    ''' <summary>
    ''' Captures one fingerprint with the reader chosen in the configs table. Idbio works on its
    ''' own, while the FutronicFS80 path needs a device session because RepCid extracts the
    ''' template. Image, template and quality come back through the ByRef arguments; qualidade is
    ''' set only on the Idbio path and for the iDClass model.
    ''' </summary>
    Public Function CapturarDigital(ByRef template() As Byte, ByRef imagem As Bitmap, ByRef qualidade As Integer) As RetornoComunicacao
        Dim retorno As New RetornoComunicacao
        Try
            If Me.ConsultarConfiguracoesHamster() = TipoBiometria.IdBio Then
                Dim imagemDigital As Idbio.ImagemDigital = Nothing
                Dim idBio As New Idbio()

                ' A missing reader returns an error before any capture is attempted.
                If Not idBio.VerificarDispositivoConectado Then
                    retorno.Erro = True
                    retorno.MsgErro = "Falha ao conectar com o leitor biométrico."
                    Return retorno
                End If

                idBio.CapturarDigital(imagemDigital)

                imagem = idBio.ImageBufferToBitmap(imagemDigital.imageBuf, imagemDigital.largura, imagemDigital.altura)
                ' The Idbio template arrives as base64 and is decoded to bytes.
                template = Convert.FromBase64String(imagemDigital.template)
                qualidade = imagemDigital.qualidade
                idBio.FinalizarScanner()

            Else
                Dim futronic As New FutronicFS80()
                Dim temp() As Byte = Nothing
                Dim dadosDigital As FutronicFS80.ImagemDigital = New FutronicFS80.ImagemDigital

                'Conectando
                retorno = Me.Conectar

                ' The device session is needed only for ExtractTemplate below.
                If retorno.Erro Then Return retorno

                If Not futronic.CapturarDigital(dadosDigital) Then
                    retorno.Erro = True
                    retorno.MsgErro = "Não foi possível capturar digital."
                    Return retorno
                End If

                If Not m_comRepIDX.ExtractTemplate(dadosDigital.Dados, dadosDigital.Largura, dadosDigital.Altura, temp) Then
                    retorno.Erro = True
                    retorno.MsgErro = "Erro ao extrair template."
                    Return retorno
                End If

                ' Templates of 60 bytes or fewer are rejected with the low-quality message.
                If temp.Length <= 60 Then
                    retorno.Erro = True
                    retorno.MsgErro = "Qualidade do template insuficiente."
                    Return retorno
                End If

                imagem = dadosDigital.Imagem
                template = temp
                ' RestJSON.LastQuality is read right after ExtractTemplate; for other models
                ' qualidade is left unchanged.
                If modPRINCIPAL.EhModeloRepiDClass Then
                    qualidade = Controlid.RestJSON.LastQuality
                End If
            End If


        Catch ex As Exception
            retorno.MsgErro = "Houve um erro ao capturar digital" & vbNewLine & vbNewLine & "Mensagem: " & ex.Message
            retorno.Erro = True
            GravaErro(ex)
        Finally
            ' Also after a failed capture or extraction, which return early.
            If m_comRepIDX IsNot Nothing Then m_comRepIDX.Desconectar()
        End Try
        Return retorno
    End Function

    ''' <summary>
    ''' Merges three captures of the same finger into template_juntada, either locally with Idbio or
    ''' on the device through JoinTemplates. A merge refusal gives the same retry message on both
    ''' paths.
    ''' </summary>
    Public Function JuntarTemplates(template1() As Byte, template2() As Byte, template3() As Byte, ByRef template_juntada() As Byte) As RetornoComunicacao
        Dim retorno As New RetornoComunicacao
        Try
            If Me.ConsultarConfiguracoesHamster() = TipoBiometria.IdBio Then
                Dim idBio As New Idbio()
                If Not idBio.MergeTemplates(template1, template2, template3, template_juntada) Then
                    retorno.Erro = True
                    retorno.MsgErro = "As digitais não conferem ou a qualidade está muito baixa. Tente novamente."
                    Return retorno
                End If
            Else
                'Conectando
                retorno = Me.Conectar

                If retorno.Erro Then Return retorno

                If Not m_comRepIDX.JoinTemplates(template1, template2, template3, template_juntada) Then
                    retorno.Erro = True
                    retorno.MsgErro = "As digitais não conferem ou a qualidade está muito baixa. Tente novamente."
                    Return retorno
                End If
            End If

        Catch ex As Exception
            retorno.MsgErro = "Houve um erro ao montar template" & vbNewLine & vbNewLine & "Mensagem: " & ex.Message
            retorno.Erro = True
            GravaErro(ex)
        Finally
            If m_comRepIDX IsNot Nothing Then m_comRepIDX.Desconectar()
        End Try
        Return retorno
    End Function

    ''' <summary>
    ''' Makes one connection attempt. It resolves a host name to its first DNS address, sets the
    ''' iDClass credentials and connects with the model's protocol. On the first success with no
    ''' biometric type stored, it detects the type and saves it. Failures come back as results with
    ''' a Critical style, never as exceptions.
    ''' </summary>
    Private Function TentarConectar() As RetornoComunicacao
        Dim retorno As New RetornoComunicacao

        Dim ipAUtilizar As String = Configuracao.IP

        Try

            ' Cleared first so that a failed attempt leaves Conectado False.
            Conectado = False
            'Verificando se o que foi informado é um nome ou um IP
            Dim IP As String = Configuracao.IP
            Dim ipValido As IPAddress = Nothing

            'Se não for IP
            If Not IPAddress.TryParse(IP, ipValido) Then
                ' Only the non-iDClass connect uses this resolved address; the iDClass path builds
                ' its URL from the configured value. An unresolvable name raises SocketException,
                ' which is reported as an invalid IP.
                ipAUtilizar = Dns.GetHostEntry(Configuracao.IP).AddressList(0).ToString
            End If

            If m_comRepIDX Is Nothing Then
                m_comRepIDX = New RepCid()
                m_comRepIDX.ConnectTimeout = 10000 'Assim caso o equipamento não seja encontrado, espera 10 segundos
            End If

            ' Credentials are copied only when both are non-empty; otherwise the session keeps
            ' whatever login and password it already had.
            If modPRINCIPAL.EhModeloRepiDClass AndAlso Not String.IsNullOrEmpty(Configuracao.Usuario) AndAlso Not String.IsNullOrEmpty(Configuracao.Senha) Then
                m_comRepIDX.iDClassLogin = Configuracao.Usuario
                m_comRepIDX.iDClassPassword = Configuracao.Senha
            End If

            Dim retornoConexao As ErrosRep

            If modPRINCIPAL.EhModeloRepiDClass Then
                ' Passes port 443 explicitly alongside the URL.
                retornoConexao = m_comRepIDX.iDClass_Conectar(Me.IpComunicacaoIdClass, m_comRepIDX.iDClassLogin, m_comRepIDX.iDClassPassword, 443)
            Else
                retornoConexao = m_comRepIDX.Conectar(ipAUtilizar, Configuracao.Porta, Configuracao.ChaveComunicacao)
            End If

            ' Any code other than OK becomes a Critical error with text from
            ' RetornarMensagemErroConexao.
            If Not retornoConexao = ErrosRep.OK Then
                retorno.Erro = True
                retorno.MsgErro = Me.RetornarMensagemErroConexao(retornoConexao)
                retorno.EstiloMsg = MsgBoxStyle.Critical
                Return retorno
            Else
                Conectado = True

                ' Detection runs only while the type is NaoInformado. A null IsFacial counts as
                ' Digital, and the result is saved so later runs skip this step.
                If Configuracao.TipoBiometria = TipoBiometriaConfiguracao.NaoInformado Then
                    If m_comRepIDX.IsFacial.HasValue AndAlso m_comRepIDX.IsFacial.Value Then
                        Configuracao.TipoBiometria = TipoBiometriaConfiguracao.Facial
                    Else
                        Configuracao.TipoBiometria = TipoBiometriaConfiguracao.Digital
                    End If

                    m_bancoDados.SalvarConfiguracao(_numeroEquipamento, Configuracao)
                End If
            End If

        Catch ex As SocketException
            ' Catches DNS and socket failures; other exceptions get a generic message, and neither
            ' kind is logged with GravaErro.
            retorno.Erro = True
            retorno.MsgErro = "IP inválido"
            retorno.EstiloMsg = MsgBoxStyle.Critical

        Catch ex As Exception
            retorno.Erro = True
            retorno.MsgErro = "Houve um erro inesperado"
            retorno.EstiloMsg = MsgBoxStyle.Critical
        End Try

        Return retorno
    End Function

    ''' <summary>
    ''' Sends one employee from the funcionarios table, looked up by document, with the same
    ''' barcode, RFID, provisional-number and keyboard-lock rules as EnviarFuncionarios. Returns the
    ''' device's success flag. An employee missing from the table makes Rows(0) throw, which the
    ''' callers catch as an error result.
    ''' </summary>
    Private Function EnviarFuncionarioDoBanco(documento As String) As Boolean
        ' The document column and the WHERE condition come from FuncionariosDigitais, so the query
        ' matches whichever document type that helper uses.
        Dim sql = String.Format("select {0} as documento, nome, n_identificador, senha_equipamento, master, n_provisorio from funcionarios where {1}",
                                m_funcionariosDigitais.RetornarTipoDocumentoSelect,
                                m_funcionariosDigitais.RetornarCondicaoPorTipoDocumento(documento))

        Dim dataFuncionario = m_bancoDados.RetornaTabela(sql)
        Dim vCPF As Int64 = Convert.ToInt64(Somente_Numeros(dataFuncionario.Rows(0)("documento")))
        Dim vNomeFun As String = dataFuncionario.Rows(0)("nome").ToString()
        Dim vNumIdentificador As String = dataFuncionario.Rows(0)("n_identificador").ToString()
        ' Padded to 20 digits so FormatarBarras and RetornarNumeroLidoRfId see the same width as
        ' on the file-based path; 1234 becomes sixteen zeros followed by 1234.
        vNumIdentificador = vNumIdentificador.PadLeft(20, "0"c)
        Dim codBarras = FormatarBarras(vNumIdentificador)
        Dim vSenha As String = TiraZerosEsquerda(dataFuncionario.Rows(0)("senha_equipamento").ToString())
        Dim vCod As Integer = Convert.ToInt32(dataFuncionario.Rows(0)("master"))
        Dim nProvisorio = dataFuncionario.Rows(0)("n_provisorio").ToString()
        nProvisorio = nProvisorio.PadLeft(20, "0"c)
        ' Computed before the provisional-number switch below, which may replace it.
        Dim numeroLidoRfid = Me.RetornarNumeroLidoRfId(vNumIdentificador)

        Dim tipoNProvisorio As NProvisorio = CType(Me.Configuracao.NumeroProvisorio, NProvisorio)
        Select Case tipoNProvisorio
            Case Comunicacao.NProvisorio.EnviarComoBarras
                codBarras = FormatarBarras(nProvisorio)
            Case Comunicacao.NProvisorio.EnviarComoRFID
                numeroLidoRfid = Me.RetornarNumeroLidoRfId(nProvisorio)
        End Select

        ' Applied after the barcode and RFID are derived, as in EnviarFuncionarios.
        If Me.Configuracao.BloquearRegistroPorTeclado Then
            vNumIdentificador = "0"
        End If

        Dim retorno As Boolean
        ' There are three paths: iDClass facial, iDClass fingerprint and the other model. Each
        ' sets retorno through its ByRef flag.
        If modPRINCIPAL.EhModeloRepiDClass Then
            If Me.Configuracao.TipoBiometria = TipoBiometriaConfiguracao.Facial Then
                Dim mensagemErro As String = Nothing
                Dim retornoImagem As Boolean
                m_comRepIDX.iDClassFacial_GravarUsuario(vCPF, vNomeFun, CInt(vNumIdentificador), vSenha, CLng(vNumIdentificador), numeroLidoRfid,
                                                          vCod, Nothing, 0, False, mensagemErro, retorno, retornoImagem)
            Else

                m_comRepIDX.iDClass_GravarUsuario(vCPF, vNomeFun, CLng(vNumIdentificador), CInt(vNumIdentificador), vSenha, codBarras, numeroLidoRfid,
                                              vCod, Nothing, retorno)
            End If
        Else
            m_comRepIDX.GravarUsuario(vCPF, vNomeFun, Convert.ToInt32(vNumIdentificador), vSenha, codBarras, numeroLidoRfid, vCod, retorno)
        End If


        Return retorno
    End Function

    ''' <summary>
    ''' OK and ErroOutro both fall to the generic message; the authentication text depends on the
    ''' model.
    ''' </summary>
    Private Function RetornarMensagemErroConexao(retornoConexao As ErrosRep) As String

        Select Case retornoConexao
            Case ErrosRep.ErroConexao
                Return "Houve um erro ao conectar com o equipamento."

            Case ErrosRep.ErroAutenticacao
                If modPRINCIPAL.EhModeloRepiDClass Then
                    Return "Erro ao comunicar. Verifique se usuário, senha e chave de comunicação estão corretos."
                Else
                    Return "Erro na chave de comunicação."
                End If

            Case ErrosRep.ErroNaoOcioso
                Return "Não foi possível comunicar com o equipamento, verifique se ele está sendo utilizado."

            Case Else
                Return "Houve um erro na comunicação."
        End Select
    End Function


    ''' <summary>
    ''' Converts a card-number string into the RFID value sent to the device. FormatoDecimal takes
    ''' the whole number. Otherwise the value is high * 65536 + low, taken either from a "high,low"
    ''' pair or from the last 8 digits split 3 + 5. For example, 00000000000012345678 gives 123 and
    ''' 45678, so 123 * 65536 + 45678 = 8106606.
    ''' </summary>
    Private Function RetornarNumeroLidoRfId(nIdentificador As String) As UInteger

        Dim parteAltaRfid As Integer = 0
        Dim parteBaixaRfid As Integer = 0

        ' Empty input returns 0 instead of throwing in CUInt.
        If (Configuracao.TipoFormatoRFID = TipoRfid.FormatoDecimal) Then
            TiraZerosEsquerda(nIdentificador)
            If String.IsNullOrEmpty(nIdentificador) Then
                Return 0
            End If
            Return CUInt(nIdentificador)
        End If

        ' Comma form: the text before the first comma is the high part and the text after it the
        ' low part; any further commas are ignored.
        If nIdentificador.Contains(",") Then
            Dim partePorPartes() As String = nIdentificador.Split(","c)

            parteAltaRfid = CInt(partePorPartes(0))
            parteBaixaRfid = CInt(partePorPartes(1))

        Else

            ' Needs at least 8 characters, which both callers supply by padding to 20.
            nIdentificador = nIdentificador.Substring(nIdentificador.Length - 8)
            parteAltaRfid = CInt(nIdentificador.Substring(0, 3))
            parteBaixaRfid = CInt(nIdentificador.Substring(3))
        End If

        ' Multiplying by 65536 shifts the high part into the upper 16 bits of the result.
        Return CUInt((parteAltaRfid * 65536) + parteBaixaRfid)
    End Function


    ''' <summary>
    ''' Keeps the rightmost BarrasDigitos characters and returns an empty string when they do not
    ''' parse to a non-zero number. With 10 digits, 00000000001234567890 becomes 1234567890, while
    ''' an all-zero or non-numeric value becomes empty.
    ''' </summary>
    Private Function FormatarBarras(barras As String) As String
        If barras.Length > Configuracao.BarrasDigitos Then
            barras = barras.Substring(CInt(barras.Length - Configuracao.BarrasDigitos))
        End If

        Dim codigoBarras As Long
        Long.TryParse(barras, codigoBarras)

        If codigoBarras = 0 Then barras = String.Empty

        Return barras
    End Function

    ''' <summary>
    ''' Removes a user's existing biometrics with the facial or fingerprint call matching
    ''' Configuracao.TipoBiometria. Unlike the public methods, it neither connects nor disconnects,
    ''' so it needs a session already opened by the caller.
    ''' </summary>
    Private Function ApagarBiometriasFuncionario(documento As String) As RetornoComunicacao
        Dim retorno As New RetornoComunicacao

        Try
            Dim retornoIo As Boolean

            If Me.Configuracao.TipoBiometria = TipoBiometriaConfiguracao.Facial Then
                retornoIo = m_comRepIDX.iDClassFacial_RemoverImagem(Convert.ToInt64(documento))
            Else
                m_comRepIDX.ApagarTemplatesUsuario(Convert.ToInt64(documento), retornoIo)
            End If

            If Not retornoIo Then
                retorno.MsgErro = "Houve um erro ao apagar biometrias."
                retorno.Erro = True
            End If

        Catch ex As Exception
            retorno.MsgErro = "Houve um erro ao apagar biometrias" & vbNewLine & vbNewLine & "Mensagem: " & ex.Message
            retorno.Erro = True
            GravaErro(ex)
        End Try

        Return retorno
    End Function


    ''' <summary>
    ''' Inserts a comma before the last digit: 1234 becomes 123,4 and a single digit stays as it is.
    ''' An empty string throws in Substring.
    ''' </summary>
    Private Function ConverterUltimoNumeroDecimal(numero As String) As String
        If numero.Length = 1 Then
            Return numero
        End If
        Dim inicio = numero.Substring(0, numero.Length - 1)
        Dim ultimoNumero = numero.Substring(numero.Length - 1)
        Return inicio & "," & ultimoNumero
    End Function

    ''' <summary>
    ''' Reads the CONTROLIDHAMSTER entry from the configs table, matching the name
    ''' case-insensitively. A value of 1 selects IdBio; a missing row or any other value selects
    ''' Futronic. A non-numeric value throws in Convert.ToInt32.
    ''' </summary>
    Private Function ConsultarConfiguracoesHamster() As TipoBiometria
        Dim dt = m_bancoDados.RetornaTabela("select valor from configs where ucase(nome) = 'CONTROLIDHAMSTER'")
        Dim usaControlIdHamster As Integer
        If dt.Rows.Count <> 0 Then
            usaControlIdHamster = Convert.ToInt32(dt.Rows(0)(0).ToString())
        End If

        If usaControlIdHamster = 1 Then
            Return TipoBiometria.IdBio
        Else
            Return TipoBiometria.Futronic
        End If
    End Function

End Class
