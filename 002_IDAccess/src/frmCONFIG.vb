' Edits a device's connection settings, keeping them in a text file with one value per line and
' keeping the last-read record number separately through SalvarUltimoNSR and RetornaUltimoNSR. On
' load, the text boxes are filled from that file. Send and receive first validate and save the
' screen, then run the Comunicacao call on a worker thread while the UI thread pumps messages
' until it ends. m_dadosEquipamento is the shared state: SalvarDados fills it from the screen
' before sending, and after receiving, that same object is written to the file and the screen is
' reloaded on the UI thread. m_alterouDados tracks edits so that closing with Concluir can offer
' to send changes not yet sent.
Imports System.Net
Imports System.IO
Imports System.Text
Imports System.Threading

Public Class frmCONFIG

    Private m_idAccess As Comunicacao = New Comunicacao()
    ''' <summary>
    ''' Settings object that both worker threads pass to Comunicacao; CarregarDados, both
    ''' SalvarDados overloads and the receive path read or write it.
    ''' </summary>
    Private m_dadosEquipamento As Comunicacao.ConfiguracaoIdAccess = New Comunicacao.ConfiguracaoIdAccess()
    ''' <summary>
    ''' Set by the TextChanged handlers below; cleared after loading and after every send or
    ''' receive, so it only reflects edits made since then.
    ''' </summary>
    Private m_alterouDados As Boolean
    Private m_traducao As New Secullum.Traducao.Traducao

    Private Sub frmCONFIG_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Replaces the instance created by the field initializer; Enviar and Receber both use this
        ' one.
        m_idAccess = New Comunicacao

        AjustarTela()
        CarregarDados()
    End Sub

    Private Sub btnENVIAR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnENVIAR.Click
        ' SalvarDados checks the screen, copies it into m_dadosEquipamento and writes the file;
        ' Enviar sends that object, so nothing is sent unless it succeeds.
        If (SalvarDados(True)) Then
            AjustarTelaComunicacao(True)

            ' The handler stays blocked until the worker ends, while DoEvents keeps the form
            ' painting; AjustarTelaComunicacao has already disabled the buttons and fields, so the
            ' user cannot start a second exchange or edit values mid-transfer. The 50 ms sleep
            ' keeps the loop from spinning at full CPU.
            Dim t As Thread = New Thread(New ThreadStart(AddressOf Enviar))
            t.Start()
            While t.IsAlive
                Application.DoEvents()
                Thread.Sleep(50)
            End While

            AjustarTelaComunicacao(False)
            m_alterouDados = False
        End If
    End Sub

    Private Sub btnRECEBER_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRECEBER.Click
        ' Passing False skips the mask and gateway address checks, since those values are about to
        ' come from the device.
        If (SalvarDados(False)) Then
            AjustarTelaComunicacao(True)

            Dim t As Thread = New Thread(New ThreadStart(AddressOf Receber))
            t.Start()
            While t.IsAlive
                Application.DoEvents()
                Thread.Sleep(50)
            End While

            AjustarTelaComunicacao(False)
            m_alterouDados = False
        End If
    End Sub

    Private Sub btnCONCLUIR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCONCLUIR.Click
        ' When validation fails, the message is shown, the field is focused and the form stays
        ' open. Otherwise the screen is saved, and the user is offered a send only if something
        ' was edited since the last load or exchange.
        If (ConsistirDados(True)) Then
            SalvarDados(True)
            If (m_alterouDados) AndAlso Mensagem(m_traducao.TraduzPalavra("Algumas configurações foram alteradas. Deseja enviá-las agora ao equipamento?", False, False), MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                ' Reuses the send handler, which validates and saves again before sending and then
                ' clears m_alterouDados.
                btnENVIAR_Click(Nothing, Nothing)
            End If

            Close()
        End If

    End Sub

    Private Sub btnCANCELAR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelar.Click
        Close()
    End Sub

    Private Sub txtPORTA_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPORTA.TextChanged
        m_alterouDados = True
    End Sub

    Private Sub txtMASCARA_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMASCARA.TextChanged
        m_alterouDados = True
    End Sub

    Private Sub txtGATEWAY_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtGATEWAY.TextChanged
        m_alterouDados = True
    End Sub

    Private Sub txtUSUARIO_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtUSUARIO.TextChanged
        m_alterouDados = True
    End Sub

    Private Sub txtSENHA_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSENHA.TextChanged
        m_alterouDados = True
    End Sub

    Private Sub AjustarTela()
#Region "Tradução"
        m_traducao.TraduzTela(Me, Nothing, False, False)
#End Region
        Dim strModelo As String = "iDAccess"
        ' Any model other than the two listed keeps the "iDAccess" title.
        Select Case Modelo
            Case Comunicacao.TipoModelo.IdFlex
                strModelo = "iDFlex"
            Case Comunicacao.TipoModelo.IdFace
                strModelo = "iDFace"
        End Select
        Text = String.Format("{0} - {1}", m_traducao.TraduzPalavra("Configurações", False, False), strModelo)

        CentralizaObjeto(pnlCOMUNICACAO, Me)
    End Sub

    ''' <summary>
    ''' Passing True locks every input and both action buttons and shows the progress panel; passing
    ''' False reverses each of these.
    ''' </summary>
    Private Sub AjustarTelaComunicacao(ByVal estaComunicando As Boolean)
        btnENVIAR.Enabled = Not estaComunicando
        btnRECEBER.Enabled = Not estaComunicando

        txtIP.Enabled = Not estaComunicando
        txtPORTA.Enabled = Not estaComunicando
        txtMASCARA.Enabled = Not estaComunicando
        txtGATEWAY.Enabled = Not estaComunicando
        txtUSUARIO.Enabled = Not estaComunicando
        txtSENHA.Enabled = Not estaComunicando
        txtULTIMO_REGISTRO_LIDO.Enabled = Not estaComunicando
        chkPERMITIR_NUMERO_PROVISORIO_COM_VIRGULA.Enabled = Not estaComunicando

        btnCONCLUIR.Enabled = Not estaComunicando
        btnCancelar.Enabled = Not estaComunicando

        pnlCOMUNICACAO.Visible = estaComunicando
    End Sub

    ''' <summary>
    ''' Expects seven lines in this order: IP, port, mask, gateway, user, password and the
    ''' provisional-number flag. A missing file leaves the boxes as they are, but the last-record
    ''' field is still loaded.
    ''' </summary>
    Private Sub CarregarDados()
        Try
            Dim caminhoArquivo As String = RetornaCaminhoArquivoConfigs()
            If System.IO.File.Exists(caminhoArquivo) Then
                Using sr As New StreamReader(caminhoArquivo, System.Text.Encoding.Default)
                    m_dadosEquipamento.Ip = sr.ReadLine()
                    m_dadosEquipamento.Porta = CInt(sr.ReadLine())
                    m_dadosEquipamento.MascaraSubRede = sr.ReadLine()
                    m_dadosEquipamento.Gateway = sr.ReadLine()
                    m_dadosEquipamento.Usuario = sr.ReadLine()
                    m_dadosEquipamento.Senha = sr.ReadLine()

                    ' ReadLine returns Nothing past the end, so a file with only six lines loads
                    ' with the flag False instead of failing.
                    Dim usaNumeroProvisorio As String = sr.ReadLine()
                    If (usaNumeroProvisorio IsNot Nothing) Then
                        m_dadosEquipamento.UsarNumeroProvisorio = CBool(usaNumeroProvisorio)
                    Else
                        m_dadosEquipamento.UsarNumeroProvisorio = False
                    End If

                    txtIP.Text = m_dadosEquipamento.Ip
                    txtPORTA.Text = CStr(m_dadosEquipamento.Porta)
                    txtMASCARA.Text = m_dadosEquipamento.MascaraSubRede
                    txtGATEWAY.Text = m_dadosEquipamento.Gateway
                    txtUSUARIO.Text = m_dadosEquipamento.Usuario
                    txtSENHA.Text = m_dadosEquipamento.Senha
                    chkPERMITIR_NUMERO_PROVISORIO_COM_VIRGULA.Checked = m_dadosEquipamento.UsarNumeroProvisorio

                    sr.Close()
                End Using
            End If

            ' A parse error on any line lands in the Catch, which shows the message and logs the
            ' exception through GravaErro.
            txtULTIMO_REGISTRO_LIDO.Text = RetornaUltimoNSR()

            ' Filling the text boxes above fires their TextChanged handlers and sets the flag, so
            ' it is reset here to mean "no user edits yet".
            m_alterouDados = False
        Catch ex As Exception
            Mensagem(m_traducao.TraduzPalavra("Falha ao carregar dados de configuração", False, False), MsgBoxStyle.Critical)
            GravaErro(ex)
        End Try
    End Sub

    Private Function SalvarDados(ByVal estaEnviando As Boolean) As Boolean
        Try
            If Not ConsistirDados(estaEnviando) Then
                Return False
            End If

            ' The file is opened for overwrite (append False). The conversions with CInt and CLng
            ' cannot fail on bad text, because ConsistirDados has already accepted these fields.
            ' The last-record value is not written to this file; SalvarUltimoNSR stores it
            ' instead.
            Using sr As New StreamWriter(RetornaCaminhoArquivoConfigs(), False, System.Text.Encoding.Default)
                m_dadosEquipamento.Ip = txtIP.Text
                m_dadosEquipamento.Porta = CInt(txtPORTA.Text)
                m_dadosEquipamento.MascaraSubRede = txtMASCARA.Text
                m_dadosEquipamento.Gateway = txtGATEWAY.Text
                m_dadosEquipamento.Usuario = txtUSUARIO.Text
                m_dadosEquipamento.Senha = txtSENHA.Text
                m_dadosEquipamento.UltimoIdRegistrosOffline = CLng(txtULTIMO_REGISTRO_LIDO.Text)
                m_dadosEquipamento.UsarNumeroProvisorio = chkPERMITIR_NUMERO_PROVISORIO_COM_VIRGULA.Checked

                sr.WriteLine(m_dadosEquipamento.Ip)
                sr.WriteLine(m_dadosEquipamento.Porta.ToString())
                sr.WriteLine(m_dadosEquipamento.MascaraSubRede)
                sr.WriteLine(m_dadosEquipamento.Gateway)
                sr.WriteLine(m_dadosEquipamento.Usuario)
                sr.WriteLine(m_dadosEquipamento.Senha)
                ' WriteLine of a Boolean writes "True" or "False", which CBool in CarregarDados
                ' reads back.
                sr.WriteLine(m_dadosEquipamento.UsarNumeroProvisorio)
                sr.Close()
            End Using

            SalvarUltimoNSR(txtULTIMO_REGISTRO_LIDO.Text)
        Catch ex As Exception
            Mensagem(m_traducao.TraduzPalavra("Falha ao salvar dados de configuração", False, False), MsgBoxStyle.Critical)
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Used after a receive. It writes the given object rather than the screen, but the validation
    ''' still reads the screen's fields, skipping the mask and gateway checks.
    ''' </summary>
    Private Function SalvarDados(ByVal dadosEquipamento As Comunicacao.ConfiguracaoIdAccess) As Boolean
        Try
            If Not ConsistirDados(False) Then
                Return False
            End If

            Using sr As New StreamWriter(RetornaCaminhoArquivoConfigs(), False, System.Text.Encoding.Default)
                sr.WriteLine(dadosEquipamento.Ip)
                sr.WriteLine(dadosEquipamento.Porta)
                sr.WriteLine(dadosEquipamento.MascaraSubRede)
                sr.WriteLine(dadosEquipamento.Gateway)
                sr.WriteLine(dadosEquipamento.Usuario)
                sr.WriteLine(dadosEquipamento.Senha)
                sr.WriteLine(dadosEquipamento.UsarNumeroProvisorio)
                sr.Close()
            End Using

            SalvarUltimoNSR(CStr(dadosEquipamento.UltimoIdRegistrosOffline))
        Catch ex As Exception
            Mensagem(m_traducao.TraduzPalavra("Falha ao salvar dados de configuração", False, False), MsgBoxStyle.Critical)
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Builds a separate object from the screen without touching m_dadosEquipamento. Convert throws
    ''' FormatException on empty or non-numeric port or last-record text, so the screen must pass
    ''' ConsistirDados first.
    ''' </summary>
    Private Function ObterConfiguracaoDadosTela() As Comunicacao.ConfiguracaoIdAccess
        Dim dadosTela As New Comunicacao.ConfiguracaoIdAccess
        With dadosTela
            .Ip = txtIP.Text
            .Porta = Convert.ToInt32(txtPORTA.Text)
            .MascaraSubRede = txtMASCARA.Text
            .Gateway = txtGATEWAY.Text
            .Usuario = txtUSUARIO.Text
            .Senha = txtSENHA.Text
            .UltimoIdRegistrosOffline = Convert.ToInt64(txtULTIMO_REGISTRO_LIDO.Text)
            .UsarNumeroProvisorio = chkPERMITIR_NUMERO_PROVISORIO_COM_VIRGULA.Checked
        End With
        Return dadosTela
    End Function

    ''' <summary>
    ''' Checks fields in order and stops at the first failure, showing a translated message and
    ''' focusing that field. The IP is only required to be non-blank, not parsed, and the password
    ''' is not checked at all.
    ''' </summary>
    Private Function ConsistirDados(ByVal estaEnviando As Boolean) As Boolean
        If String.IsNullOrEmpty(txtIP.Text.Trim()) = True Then
            Mensagem(m_traducao.TraduzPalavra("Preencha o IP corretamente", False, False), MsgBoxStyle.Exclamation)
            txtIP.Focus()
            Return False
        End If

        If String.IsNullOrEmpty(txtPORTA.Text) = True Then
            Mensagem(m_traducao.TraduzPalavra("Preencha o campo", False, False) & " " & lblPORTA.Text & " " & m_traducao.TraduzPalavra("corretamente", False, False), MsgBoxStyle.Exclamation)
            txtPORTA.Focus()
            Return False
        Else
            Dim portaCorreta As Integer
            ' Example: "80a" fails the parse, while "0" or "70000" parse but fail the 1 to 65535
            ' range; "8080" passes both.
            If Integer.TryParse(txtPORTA.Text, portaCorreta) = False Then
                Mensagem(m_traducao.TraduzPalavra("O campo", False, False) & " " & lblPORTA.Text & " " & m_traducao.TraduzPalavra("deve conter somente números", False, False), MsgBoxStyle.Exclamation)
                txtPORTA.Focus()
                Return False
            ElseIf portaCorreta < 1 OrElse portaCorreta > 65535 Then
                Mensagem(m_traducao.TraduzPalavra("Preencha o campo", False, False) & " " & lblPORTA.Text & " " & m_traducao.TraduzPalavra("corretamente", False, False), MsgBoxStyle.Exclamation)
                txtPORTA.Focus()
                Return False
            End If
        End If

        If (estaEnviando) Then
            Dim ipCorreto As IPAddress = Nothing
            If IPAddress.TryParse(txtMASCARA.Text, ipCorreto) = False Then
                Mensagem(m_traducao.TraduzPalavra("Preencha o campo", False, False) & " " & lblMASCARA.Text & " " & m_traducao.TraduzPalavra("corretamente", False, False), MsgBoxStyle.Exclamation)
                txtMASCARA.Focus()
                Return False
            End If

            ipCorreto = Nothing
            If IPAddress.TryParse(txtGATEWAY.Text, ipCorreto) = False Then
                Mensagem(m_traducao.TraduzPalavra("Preencha o campo", False, False) & " " & lblGATEWAY.Text & " " & m_traducao.TraduzPalavra("corretamente", False, False), MsgBoxStyle.Exclamation)
                txtGATEWAY.Focus()
                Return False
            End If
        End If


        If String.IsNullOrEmpty(txtUSUARIO.Text) = True Then
            Mensagem(m_traducao.TraduzPalavra("Preencha o campo", False, False) & " " & lblUSUARIO.Text & " " & m_traducao.TraduzPalavra("corretamente", False, False), MsgBoxStyle.Exclamation)
            txtUSUARIO.Focus()
            Return False
        End If

        Dim nsrCorreto As Int64 = 0
        ' OrElse short-circuits, so Convert.ToInt64 runs only on text that TryParse already
        ' accepted. "-1" parses but is rejected as negative, while "0" is accepted.
        If (Not Int64.TryParse(txtULTIMO_REGISTRO_LIDO.Text, nsrCorreto)) OrElse Convert.ToInt64(txtULTIMO_REGISTRO_LIDO.Text) < 0 Then
            Mensagem(m_traducao.TraduzPalavra("Preencha o campo", False, False) & " " & lblULTIMO_REGISTRO_LIDO.Text & " " & m_traducao.TraduzPalavra("corretamente", False, False), MsgBoxStyle.Exclamation)
            txtULTIMO_REGISTRO_LIDO.Focus()
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Runs on the worker thread started by btnENVIAR_Click, sending the object that
    ''' SalvarDados(True) has just filled from the screen.
    ''' </summary>
    Private Sub Enviar()
        Dim retorno As Comunicacao.RetornoComunicacao = m_idAccess.EnviarConfiguracoes(m_dadosEquipamento)

        If retorno.Erro = False Then
            Mensagem(m_traducao.TraduzPalavra("Configurações enviadas com êxito", False, False), MsgBoxStyle.Information)
        Else
            Mensagem(retorno.MsgErro, MsgBoxStyle.Critical)
        End If
    End Sub

    Private Sub Receber()
        ' The same settings object is handed to ReceberConfiguracoes and, on success, written out
        ' by the SalvarDados overload.
        Dim retorno As Comunicacao.RetornoComunicacao = m_idAccess.ReceberConfiguracoes(m_dadosEquipamento)
        If retorno.Erro = False Then
            ' CarregarDados touches controls, so it must run on the UI thread. Invoke waits until
            ' the save and reload finish, so the file and screen are up to date before the success
            ' message appears. The reload reads back the last-record value that SalvarDados has
            ' just stored from the received object.
            Invoke(Sub()
                       SalvarDados(m_dadosEquipamento)
                       CarregarDados()
                   End Sub)

            Mensagem(m_traducao.TraduzPalavra("Configurações recebidas com êxito", False, False), MsgBoxStyle.Information)
        Else
            Mensagem(retorno.MsgErro, MsgBoxStyle.Critical)
        End If
    End Sub

End Class
